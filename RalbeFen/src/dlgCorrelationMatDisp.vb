''' <summary>
''' Shows a correlation matrix in a grid by copying it into a DataTable, and saves that same table
''' as CSV when Save is chosen. DisplayMatrix must run first, since DT stays Nothing until it does.
''' </summary>
Public Class dlgCorrelationMatDisp

    Dim DT As DataTable

    ''' <summary>
    ''' Shows the matrix CalcCorrelationMatrix returns: row 0 and column 0 hold the layer names, the
    ''' rest the coefficients. The same table is what Save writes.
    ''' </summary>
    Public Sub DisplayMatrix(ByVal Matrix As Object(,))
        DT = New DataTable("Correlation")
        DT.Columns.Add("Layer", GetType(String))
        ' Column names come from row 0, so two equal names make the Add call throw
        ' DuplicateNameException.
        For ColIndex As Integer = 1 To Matrix.GetUpperBound(1)
            DT.Columns.Add(CStr(Matrix(0, ColIndex)), GetType(Object))
        Next
        For RowIndex As Integer = 1 To Matrix.GetUpperBound(0)
            Dim Row As DataRow = DT.NewRow
            For ColIndex As Integer = 0 To Matrix.GetUpperBound(1)
                ' Nothing cells become DBNull.Value, the DataTable's null marker.
                Row(ColIndex) = If(Matrix(RowIndex, ColIndex), DBNull.Value)
            Next
            DT.Rows.Add(Row)
        Next
        DataGridView1.DataSource = DT
    End Sub

    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click
        Dim DIO As dataImportText = New dataImportText()

        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' SaveDataTableToCSV takes the folder and the file name separately, so the dialog path
            ' is split in two.
            DIO.SaveDataTableToCSV(DT, IO.Path.GetDirectoryName(SaveFileDialog1.FileName), IO.Path.GetFileName(SaveFileDialog1.FileName))
        End If
    End Sub

    Private Sub RichTextBox1_TextChanged(sender As Object, e As EventArgs) Handles RichTextBox1.TextChanged

    End Sub
End Class
