''' <summary>
''' Fills the Loads rows for the current FieldID on load and repairs each row whose GrossWeight is
''' zero or unreadable: it derives that weight from Weight and the tare percent, recomputes the
''' average yield and saves the row at once. The save button writes the grid's edits back to the
''' database.
''' </summary>
Public Class frmLoads

    Private Sub frmLoads_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim TarePerc As Single
        Dim ILoad As YieldMonDataSet.LoadsRow
        Dim GW As Integer

        'Check for Errors in GrossWeight Values
        If Not FieldID Is Nothing Then
            TarePerc = YMSet.TarePercent
            LoadsTableAdapter.FillByFieldID(YieldMonDataSet.Loads, FieldID)
            For Each ILoad In YieldMonDataSet.Loads.Rows
                Try
                    ' A GrossWeight that cannot be read throws here and is treated as 0.
                    GW = ILoad.GrossWeight
                Catch ex As Exception
                    GW = 0
                    'Ignore this error
                End Try
                'If there are blank GrossWeight values, calculate the value.
                If GW = 0 Then
                    ' For example, Weight 20 with a 5 percent tare gives 20 * 2000 * 1.05 = 42000.
                    GW = ILoad.Weight * 2000 * (1 + TarePerc / 100)
                    ILoad.BeginEdit()
                    ' For example, 42003 becomes 4200.3, then 4200, then 42000.
                    ILoad.GrossWeight = Convert.ToInt32(GW / 10) * 10  'Round to the nearest 10
                    If ILoad.Area > 0 Then
                        ILoad.LoadAverageYld = ILoad.Weight / ILoad.Area
                    Else
                        ILoad.LoadAverageYld = 0
                    End If
                    ILoad.EndEdit()
                    LoadsTableAdapter.Update(ILoad)
                End If
            Next
        Else
            MessageBox.Show("No Field Selected")
        End If

    End Sub

    Private Sub LoadsBindingNavigatorSaveItem_Click_1(sender As Object, e As EventArgs) Handles LoadsBindingNavigatorSaveItem.Click
        ' Validate and EndEdit run first so that pending grid edits are included in the Update.
        Me.Validate()
        Me.LoadsBindingSource.EndEdit()
        Me.LoadsTableAdapter.Update(Me.YieldMonDataSet.Loads)
    End Sub
End Class
