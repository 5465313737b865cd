' Lets the user pick a source and a destination drawing layer and choose field names from the
' source layer's data table. Both combo boxes are filled from CurrDrawDataLayers in list order, so
' a combo index maps straight back to a full layer path. CurrDrawDataLayers and CurrMapCtrl must
' be set, and InitForm called, before the combos hold anything. Run stores the choices in the
' public fields and returns an OK result.
Option Compare Text
Imports System.IO
Public Class DialogSpatialAttribTrans
    Public SrcLayerName As String
    Public DestLayerName As String
    Public AttributeNames As List(Of String)
    Public CurrMapCtrl As MapDisplayControl
    Public CurrDrawDataLayers As List(Of String)

    Private Sub frmSpatialAttribTrans_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    Public Sub InitForm()
        FillComboWithDrawingList(cboDest)
        FillComboWithDrawingList(cboSource)

    End Sub
    Public Sub FillComboWithDrawingList(ByVal DestCombo As System.Windows.Forms.ComboBox)
        If CurrDrawDataLayers Is Nothing Then
            Exit Sub
        End If
        Dim selTxt As String
        If DestCombo.SelectedIndex > -1 Then

            selTxt = CurrDrawDataLayers(DestCombo.SelectedIndex)
        End If


        DestCombo.Items.Clear()
        For Each dln As String In CurrDrawDataLayers

            ' Null paths still get an empty entry so the combo indexes stay aligned with
            ' CurrDrawDataLayers.
            If dln IsNot Nothing Then
                DestCombo.Items.Add(Path.GetFileNameWithoutExtension(dln))
            Else
                DestCombo.Items.Add(String.Empty)
            End If

        Next

    End Sub

    Private Sub cboSource_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSource.SelectedIndexChanged
        Dim sname As String = CurrDrawDataLayers.Item(Me.cboSource.SelectedIndex)
        Dim sLayer As GK_DrawingLayer
        sLayer = Me.CurrMapCtrl.GetAccessToDrawing(sname)
        Me.lstFieldNames.Items.Clear()
        If sLayer IsNot Nothing Then
            For Each col As DataColumn In sLayer.LayerDataTable.Columns
                ' The GKT_IDX column is left out, so it cannot be chosen for transfer.
                If col.ColumnName <> "GKT_IDX" Then
                    Me.lstFieldNames.Items.Add(col.ColumnName)
                End If
            Next
        End If

    End Sub

    Private Sub btnRun_Click(sender As Object, e As EventArgs) Handles btnRun.Click
        If Me.cboSource.SelectedIndex < 0 OrElse Me.cboDest.SelectedIndex < 0 Then
            Exit Sub
        End If
        Me.SrcLayerName = Me.CurrDrawDataLayers(Me.cboSource.SelectedIndex)
        Me.DestLayerName = Me.CurrDrawDataLayers(Me.cboDest.SelectedIndex)
        Me.AttributeNames = New List(Of String)
        For Each Obj In Me.lstFieldNames.SelectedItems

            Me.AttributeNames.Add(Obj.ToString)
        Next
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' Hiding rather than closing keeps the stored choices reachable on this instance.
        Me.Hide()
    End Sub

End Class
