''' <summary>
''' Lets the user pick one table of a database or spreadsheet (DataAccWrapper.SelectTable).
''' SetTables fills the list; after OK, TableName holds the picked name.
''' </summary>
Public Class DialogSelTable

    Private _TableName As String = ""

    Public ReadOnly Property TableName() As String
        Get
            Return _TableName
        End Get
    End Property

    Public Sub SetTables(ByVal Tables As List(Of String))
        ListBoxTables.Items.Clear()
        For Each t As String In Tables
            ListBoxTables.Items.Add(t)
        Next
        ' The first table is preselected, so OK alone opens it.
        If ListBoxTables.Items.Count > 0 Then ListBoxTables.SelectedIndex = 0
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If ListBoxTables.SelectedItem Is Nothing Then Exit Sub
        _TableName = ListBoxTables.SelectedItem.ToString
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ListBoxTables_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxTables.DoubleClick
        OK_Button_Click(sender, e)
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
