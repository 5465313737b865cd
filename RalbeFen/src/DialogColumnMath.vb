Option Compare Text

''' <summary>
''' Fills an attribute column of a drawing layer from an expression over its other columns
''' (ucLayerToolBar: Column Math). The expression uses the DataTable expression syntax, with
''' column names in brackets, e.g. [Yield] * 1.12 or [N] + [P]. A result column that does not
''' exist is added as a Double column. The layer is marked dirty, so it is offered for saving.
''' </summary>
Public Class DialogColumnMath

    Private _LayerName As String
    Private _Map As MapDisplayControl

    Public Sub InitForm(ByVal LayerName As String, ByVal Map As MapDisplayControl)
        _LayerName = LayerName
        _Map = Map
        lstColumns.Items.Clear()
        cboTargetColumn.Items.Clear()
        Dim Draw As GK_DrawingLayer = Map.GetAccessToDrawing(LayerName)
        If Draw IsNot Nothing AndAlso Draw.LayerDataTable IsNot Nothing Then
            For Each dc As DataColumn In Draw.LayerDataTable.Columns
                lstColumns.Items.Add(dc.ColumnName)
                cboTargetColumn.Items.Add(dc.ColumnName)
            Next
        End If
        Me.Text = "Column Math - " & System.IO.Path.GetFileName(LayerName)
    End Sub

    Private Sub lstColumns_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstColumns.DoubleClick
        If lstColumns.SelectedItem Is Nothing Then Exit Sub
        txtExpression.SelectedText = "[" & lstColumns.SelectedItem.ToString & "]"
        txtExpression.Focus()
    End Sub

    ''' <summary>
    ''' Evaluates the expression for every row. Returns "" on success, else the reason.
    ''' </summary>
    Public Function ApplyExpression(ByVal Expression As String, ByVal TargetColumn As String) As String
        Dim Draw As GK_DrawingLayer = _Map.GetAccessToDrawing(_LayerName)
        If Draw Is Nothing OrElse Draw.LayerDataTable Is Nothing Then Return "The Layer has no Attribute Table"
        Dim DT As DataTable = Draw.LayerDataTable
        ' The expression is evaluated by a temporary computed column, which is removed again.
        Dim CalcCol As New DataColumn("GKT_CALC_TMP", GetType(Double))
        Try
            CalcCol.Expression = Expression
            DT.Columns.Add(CalcCol)
        Catch ex As Exception
            Return "The Expression is not Valid: " & ex.Message
        End Try
        Try
            If Not DT.Columns.Contains(TargetColumn) Then DT.Columns.Add(TargetColumn, GetType(Double))
            For Each r As DataRow In DT.Rows
                r.Item(TargetColumn) = r.Item(CalcCol)
            Next
        Catch ex As Exception
            Return ex.Message
        Finally
            DT.Columns.Remove(CalcCol)
        End Try
        Draw.IsDirty = True
        Return ""
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim Target As String = cboTargetColumn.Text.Trim
        If Target = "" Or txtExpression.Text.Trim = "" Then
            MessageBox.Show("Enter an Expression and a Result Column")
            Exit Sub
        End If
        Dim Result As String = ApplyExpression(txtExpression.Text.Trim, Target)
        If Result <> "" Then
            MessageBox.Show(Result)
            Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
