' Shows one row of a DataTable as a list of column name and value pairs, with one field at a time
' edited in a text box and copied back into the list. The next and previous buttons move through
' the table's rows and keep the bound map's selection in step. Saving writes the list values into
' the row and closes the dialog. Option Compare Text makes the string comparisons and Select Case
' tests here case-insensitive.
Option Compare Text

Public Class DialogDBDisplayRec

    ''' <summary>
    ''' Map that highlights the current row; it must be set before the next or previous buttons are
    ''' used.
    ''' </summary>
    Private WithEvents _BoundMap As MapDisplayControl
    Public Property BoundMap() As MapDisplayControl
        Get
            Return _BoundMap
        End Get
        Set(ByVal value As MapDisplayControl)
            _BoundMap = value
        End Set
    End Property

    ''' <summary>
    ''' Layer name passed to the map when the selection moves from one row index to another.
    ''' </summary>
    Private _BoundLayer As String
    Public Property BoundLayer() As String
        Get
            Return _BoundLayer
        End Get
        Set(ByVal value As String)
            _BoundLayer = value
        End Set
    End Property
    Dim DataTab As DataTable
    ''' <summary>
    ''' Set by any key press on a picked field and cleared by loading or saving.
    ''' </summary>
    Dim DataChanged As Boolean = False
    Dim Loading As Boolean
    ''' <summary>
    ''' Index of the list item being edited; it equals the column index because items are added in
    ''' column order.
    ''' </summary>
    Dim focItem As Integer
    ''' <summary>
    ''' focDType holds the edited column's DataType name and picks the key filter in
    ''' txtEdit_KeyPress.
    ''' </summary>
    Dim focText, focDType As String

    Dim CurrDataRow As DataRow
    Dim CurrentIndex As Integer

    Private Sub tsbSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSave.Click
        SaveChanges()
    End Sub

    Private Sub tsbNextRec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbNextRec.Click
        ' On the last row, for example index 4 of 5 rows, nothing happens.
        If CurrentIndex < DataTab.Rows.Count - 1 Then
            ' The map is updated before reloading because it needs both the old and the new row
            ' index.
            UpdateMapWithSelectedObject(CurrentIndex, CurrentIndex + 1)
            LoadGridForEdit(DataTab, CurrentIndex + 1)
        End If
    End Sub

    Private Sub tsbPrevRec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPrevRec.Click
        If CurrentIndex > 0 Then
            UpdateMapWithSelectedObject(CurrentIndex, CurrentIndex - 1)
            LoadGridForEdit(DataTab, CurrentIndex - 1)
        End If
    End Sub

    Private Sub UpdateMapWithSelectedObject(ByVal PrevIndex As Integer, ByVal NewIndex As Integer)
        ' The selection is moved first, then the map is redrawn, and the highlighted objects are
        ' drawn with SelectingFromGrid set only for that call.
        BoundMap.UpdateSelectedObjects(_BoundLayer, PrevIndex, NewIndex)
        BoundMap.DrawMap()
        BoundMap.SelectingFromGrid = True
        BoundMap.DrawSelectedObjects()
        BoundMap.SelectingFromGrid = False
    End Sub

    ''' <summary>
    ''' Adds one list item per column, holding the column name with the row value as its subitem,
    ''' and resets CurrentIndex and the edit flags.
    ''' </summary>
    Public Sub LoadGrid(ByRef DT As DataTable, ByVal Index As Integer)
        DataTab = DT
        Dim DR As DataRow = DT.Rows(Index)
        CurrDataRow = DR
        Dim strData As String
        Dim I As ListViewItem
        Dim lvLI As ListViewItem.ListViewSubItem
        ListView1.Items.Clear()

        Dim DC As DataColumn
        CurrentIndex = Index
        For Each DC In DT.Columns
            I = New ListViewItem(DC.ColumnName)
            ' Non-null values are converted to text as they are assigned to the String variable.
            If DR.IsNull(DC) Then strData = Nothing Else strData = DR.Item(DC.ColumnName)
            If strData Is Nothing Then
                'set up default values for not
                'all are null if writen correctly
                Select Case DC.DataType.ToString
                    Case "System.String" : strData = ""
                    ' A null field shows placeholder text that is written back on save, so a null
                    ' Double becomes 0 and a null date becomes 01/01/2000.
                    Case "System.DateTime" : strData = "01/01/2000"
                    Case "System.Single", "System.Double" : strData = "0"
                    Case "System.Boolean" : strData = "False"
                    Case Else : strData = ""
                End Select
            End If

            lvLI = New ListViewItem.ListViewSubItem
            lvLI.Text = strData.ToString
            I.SubItems.Add(lvLI)
            ListView1.Items.Add(I)
        Next
        Loading = False
        DataChanged = False
    End Sub

    ''' <summary>
    ''' Works like LoadGrid, but it reads the value as an Object and has no Case Else, so a null in
    ''' another type, such as Int32, stays DBNull and shows as empty text.
    ''' </summary>
    Public Sub LoadGridForEdit(ByVal DT As DataTable, ByVal Index As Integer)
        DataTab = DT
        Dim DR As DataRow = DT.Rows(Index)
        CurrDataRow = DR
        Dim strData As Object
        Dim I As ListViewItem
        Dim lvLI As ListViewItem.ListViewSubItem
        ListView1.Items.Clear()
        Dim DC As DataColumn
        CurrentIndex = Index
        For Each DC In DT.Columns
            I = New ListViewItem(DC.ColumnName)
            strData = DR.Item(DC.ColumnName)

            ' DBNull is detected by comparing the value's runtime type.
            If strData Is Nothing Or strData.GetType Is System.Type.GetType("System.DBNull") Then
                'set up default values for not
                'all are null if writen correctly
                Select Case DC.DataType.ToString
                    Case "System.String" : strData = ""
                    Case "System.DateTime" : strData = "01/01/2000"
                    Case "System.Single", "System.Double" : strData = "0"
                    Case "System.Boolean" : strData = "False"
                End Select
            End If

            lvLI = New ListViewItem.ListViewSubItem
            lvLI.Text = strData.ToString
            I.SubItems.Add(lvLI)
            ListView1.Items.Add(I)
        Next
        ListView1.Refresh()
        ' A non-empty label means a field was picked on an earlier row, so the same field stays in
        ' the editor after the move.
        If lblEditField.Text <> "" Then txtEdit.Text = ListView1.Items(focItem).SubItems(1).Text
        Loading = False
        DataChanged = False
    End Sub

    Private Sub txtEdit_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEdit.TextChanged
        ' Each edit is copied into the value cell at once, because SaveChanges reads the list and
        ' not the text box.
        ListView1.Items(focItem).SubItems(1).Text = txtEdit.Text.ToString
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        Dim DC As DataColumn = DataTab.Columns(focItem)
        If Not Loading Then
            If Not ListView1.FocusedItem Is Nothing Then
                ' The focused item decides which column is edited, and its type and name are
                ' stored for key filtering and the label.
                focItem = ListView1.FocusedItem.Index
                DC = DataTab.Columns(focItem)
                focText = ListView1.Items(focItem).SubItems.Item(1).Text.ToString
                focDType = DC.DataType.ToString
                If focDType = "System.Date" Then

                End If
                lblEditField.Text = DC.ColumnName
                ' Setting this raises TextChanged, which writes the same text back to the list.
                txtEdit.Text = focText
            End If
        End If
        txtEdit.Focus()
    End Sub

    Private Sub ListView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Click
        ' Clicking the item that is already selected raises no selection change, so the handler is
        ' run by hand to load it into the editor.
        ListView1_SelectedIndexChanged(sender, e)
        txtEdit.Focus()
    End Sub


    Private Sub txtEdit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtEdit.KeyPress

        If Not lblEditField.Text = "" Then

            DataChanged = True

            Select Case focDType
                Case "System.String" : CharsInTextBoxFocusToNextControl(txtEdit, e, ListView1)
                Case "System.DateTime" : DateOnlyInTextBoxFocusToNextControl(txtEdit, e, ListView1)
                ' Boolean fields, and any type not listed, accept every key.
                Case "System.Boolean"
                Case "System.Single", "System.Double", "System.Int32", "System.Int16" : NumbersOnlyInTextBoxFocusToNextControl(txtEdit, e, ListView1)
            End Select
        End If
    End Sub

    Public Sub NumbersOnlyInTextBoxFocusToNextControl(ByVal txtBoxCtrl As TextBox, ByVal e As System.Windows.Forms.KeyPressEventArgs, ByVal NextCtrl As Control)

        ' InStr returns 0 when the key is not in the allowed set, so the key is suppressed; Enter
        ' (13) and Backspace (8) are in the set so they pass, and typing "a" is blocked.
        If InStr("-.1234567890" & Chr(13) & Chr(8), e.KeyChar) = 0 Then e.Handled = True
        If e.KeyChar = Chr(13) Then
            'Pass Focus to NextCtrl
            NextCtrl.Focus()
            'Simulate Inactive KeyCode value
            e.Handled = True
        End If
    End Sub

    Public Sub DateOnlyInTextBoxFocusToNextControl(ByVal txtBoxCtrl As TextBox, ByVal e As System.Windows.Forms.KeyPressEventArgs, ByVal NextCtrl As Control)

        ' Allows digits, "/", "-", Enter and Backspace, so "12/31/2000" can be typed and letters
        ' cannot.
        If InStr("/-1234567890" & Chr(13) & Chr(8), e.KeyChar) = 0 Then e.Handled = True
        If e.KeyChar = Chr(13) Then
            'Pass Focus to NextCtrl
            NextCtrl.Focus()
            'Simulate Inactive KeyCode value
            e.Handled = True
        End If
    End Sub

    Public Sub CharsInTextBoxFocusToNextControl(ByVal txtBoxCtrl As TextBox, ByVal e As System.Windows.Forms.KeyPressEventArgs, ByVal NextCtrl As Control)
        ' Text fields take every character, and only Enter is caught to move focus back to the
        ' list.
        If e.KeyChar = Chr(13) Then
            'Pass Focus to NextCtrl
            NextCtrl.Focus()
            'Simulate Inactive KeyCode value
            e.Handled = True
        End If
    End Sub
    Private Sub frmNewRec_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate


    End Sub
    Private Sub SaveChanges()

        ' BeginEdit and EndEdit group the per-column writes into one edit of the row.
        CurrDataRow.BeginEdit()
        Dim lvItem As ListViewItem
        For Each lvItem In ListView1.Items
            Dim ItmValue As String = lvItem.SubItems(1).Text
            ' The list text is the column name, and the value is assigned as a string, or as null
            ' when empty in a non-string column. A text the column type cannot take makes the
            ' assignment throw.
            If ItmValue = "" AndAlso CurrDataRow.Table.Columns(lvItem.Text).DataType IsNot GetType(String) Then
                CurrDataRow.Item(lvItem.Text) = DBNull.Value
            Else
                CurrDataRow.Item(lvItem.Text) = ItmValue
            End If
        Next
        CurrDataRow.EndEdit()
        ' AcceptChanges marks every pending change in the whole table as accepted, so the rows no
        ' longer show as modified.
        DataTab.AcceptChanges()
        DataChanged = False
        Me.Close()
    End Sub
End Class
