Public Class dlgCorrelationMatDisp

    Dim DT As DataTable

    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click
        Dim DIO As dataImportText = New dataImportText()

        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The chosen path is split into folder and file name because SaveDataTableToCSV takes
            ' them as separate arguments.
            DIO.SaveDataTableToCSV(DT, IO.Path.GetDirectoryName(SaveFileDialog1.FileName), IO.Path.GetFileName(SaveFileDialog1.FileName))
        End If
    End Sub

    Private Sub RichTextBox1_TextChanged(sender As Object, e As EventArgs) Handles RichTextBox1.TextChanged

    End Sub
End Class
