' Collects one new database field definition (name, type, width and decimal places) and hands it
' to whichever of four calling forms registered itself through a SetCallForm method. The type
' combo fills default widths and decides which boxes can be edited. The field is added either by
' the save button or by answering Yes to the prompt shown when the dialog is closed any other way.
' Option Compare Text makes the string comparisons below, including the DestForm cases and the
' empty-name check, case-insensitive.
Option Compare Text
Imports System.Windows.Forms
Public Class DialogDBFieldDef
    ''' <summary>
    ''' Starts True so that every close not made through the save button raises the save prompt in
    ''' the Closing handler.
    ''' </summary>
    Private bDirty As Boolean = True
    ''' <summary>
    ''' Holds a tag naming the caller that was set. If no setter was called, no case matches on
    ''' save, no field is added, and the dialog still closes.
    ''' </summary>
    Private DestForm As String
    Private CallFormSHPCreate As DialogCreateNewSHP
    Private CallForm_dbfEdit As frmDBEdit
    Private CallForm_dbfEditQ As frmDBEditQDock
    Private CallForm_UserControlDB As ucDBEdit
    Private FieldName As String
    Private DType As Integer
    Private FieldWidth As Integer
    Private DecPoints As Integer

    ''' <summary>
    ''' Each setter stores its own caller and overwrites the tag, so the most recent call decides
    ''' where AddField goes.
    ''' </summary>
    Public Sub SetCallForm(ByVal CallingForm As DialogCreateNewSHP)
        CallFormSHPCreate = CallingForm
        DestForm = "SHP"
    End Sub
    Public Sub SetCallForm_DBFEdit(ByVal CallingForm As frmDBEdit)
        CallForm_dbfEdit = CallingForm
        DestForm = "STD"
    End Sub
    Public Sub SetCallForm_DBFEditQDock(ByVal CallingForm As frmDBEditQDock)
        CallForm_dbfEditQ = CallingForm
        DestForm = "Dock"
    End Sub
    Public Sub SetCallForm_UserControlDB(ByVal CallingForm As ucDBEdit)
        CallForm_UserControlDB = CallingForm
        DestForm = "UserControl"
    End Sub
    Private Sub frmDBFieldDef_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyClass.FormClosing
        ' Any close that did not set OK, including the Yes and No prompt paths, is reported to the
        ' caller as Cancel.
        If DialogResult <> DialogResult.OK Then DialogResult = DialogResult.Cancel
    End Sub
    Private Sub frmDBFieldDef_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtColWidth.Enabled = False
        txtDecPoints.Enabled = False
        Label3.Enabled = False
        Label4.Enabled = False

        ' Setting the index raises SelectedIndexChanged, which fills the width and decimal boxes;
        ' the save paths read both as whole numbers.
        cmbColType.SelectedIndex = 1

    End Sub

    Private Sub txtColName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtColName.KeyPress
        ' KeyPress runs before the typed character is inserted, so this cleans the existing text
        ' and the new character is checked on the next key press.
        txtColName.Text = ReplaceIllegalChars(txtColName.Text)
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        FieldName = txtColName.Text.ToString
        ' An empty or non-numeric box fails TryParse and keeps the dialog open. The numbers are
        ' checked before the name.
        If Not Integer.TryParse(txtDecPoints.Text, DecPoints) OrElse Not Integer.TryParse(txtColWidth.Text, FieldWidth) Then
            MessageBox.Show("Check the Values that you Entered")
            Exit Sub
        End If
        Dim DBType As New dbaseDataTypes
        ' Combo indexes 0 to 3 map to type values 1 to 4. For example, index 3 passes 4.
        DBType = cmbColType.SelectedIndex + 1
        If FieldName = "" Then
            MessageBox.Show("Check the Values that you Entered")
            Exit Sub
        End If
        Select Case DestForm
            Case "SHP"
                CallFormSHPCreate.AddField(FieldName, DBType, FieldWidth, DecPoints)
            Case "STD"
                CallForm_dbfEdit.AddField(FieldName, DBType, FieldWidth, DecPoints)
            Case "Dock"
                CallForm_dbfEditQ.AddField(FieldName, DBType, FieldWidth, DecPoints)
            Case "UserControl"
                CallForm_UserControlDB.AddField(FieldName, DBType, FieldWidth, DecPoints)
        End Select
        ' Clearing the flag before Close stops the Closing handler from prompting again.
        bDirty = False
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmbColType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbColType.SelectedIndexChanged
        ' Each type sets fixed defaults. Index 0 gives width 8, index 1 gives an editable width of
        ' 15, and index 2 gives width 1, with decimals held at 0 in each.
        Select Case cmbColType.SelectedIndex
            Case 0
                txtColWidth.Enabled = False
                txtDecPoints.Enabled = False
                Label3.Enabled = False
                Label4.Enabled = False
                txtColWidth.Text = "8"
                txtDecPoints.Text = "0"
            Case 1
                txtColWidth.Enabled = True
                txtDecPoints.Enabled = False
                Label3.Enabled = False
                Label4.Enabled = False
                txtColWidth.Text = "15"
                txtDecPoints.Text = "0"
            Case 2
                txtColWidth.Enabled = False
                txtDecPoints.Enabled = False
                Label3.Enabled = False
                Label4.Enabled = False
                txtColWidth.Text = "1"
                txtDecPoints.Text = "0"
            ' Only this type lets decimals be edited and turns on both labels. Its width starts at
            ' 10.
            Case 3
                txtColWidth.Enabled = True
                txtDecPoints.Enabled = True
                txtColWidth.Text = "10"
                txtDecPoints.Text = "0"
                Label3.Enabled = True
                Label4.Enabled = True
        End Select
    End Sub

    Private Sub txtDecPoints_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDecPoints.KeyPress
        ' The save button is passed as the control that follows this box.
        NumbersOnlyInTextBoxFocusToNextControl(txtDecPoints, e, btnSave)
    End Sub

    Private Sub txtColWidth_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtColWidth.KeyPress
        ' The decimals box is passed as the control that follows the width box.
        NumbersOnlyInTextBoxFocusToNextControl(txtColWidth, e, txtDecPoints)
    End Sub

    Private Sub frmDBFieldDef_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyClass.Closing
        ' The Yes path repeats the save button's checks and dispatch.
        If bDirty = True Then
            Dim Response As DialogResult
            Response = MessageBox.Show("Save Changes?", "Add Field?", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

            Select Case Response
                Case DialogResult.Yes
                    FieldName = txtColName.Text
                    If Not Integer.TryParse(txtDecPoints.Text, DecPoints) OrElse Not Integer.TryParse(txtColWidth.Text, FieldWidth) Then
                        MessageBox.Show("Check the Values that you Entered")
                        ' Cancelling the close keeps the dialog open so the values can be
                        ' corrected.
                        e.Cancel = True
                        Exit Sub
                    End If
                    Dim DBType As New dbaseDataTypes
                    DBType = cmbColType.SelectedIndex + 1
                    If FieldName = "" Then
                        MessageBox.Show("Check the Values that you Entered")
                        e.Cancel = True
                        Exit Sub
                    End If
                    Select Case DestForm
                        Case "SHP"
                            CallFormSHPCreate.AddField(FieldName, DBType, FieldWidth, DecPoints)
                        Case "STD"
                            CallForm_dbfEdit.AddField(FieldName, DBType, FieldWidth, DecPoints)
                        Case "Dock"
                            CallForm_dbfEditQ.AddField(FieldName, DBType, FieldWidth, DecPoints)
                        Case "UserControl"
                            CallForm_UserControlDB.AddField(FieldName, DBType, FieldWidth, DecPoints)
                    End Select
                    ' The Yes path leaves DialogResult unchanged, so the FormClosing handler
                    ' reports Cancel even though the field was added.
                    bDirty = False
                    Me.Close()
                Case DialogResult.No
                    ' No discards the input and clears the flag so the close goes ahead without
                    ' another prompt.
                    bDirty = False
                    Me.Close()
            End Select

        End If


    End Sub
End Class
