''' <summary>
''' Lets the user pick one raster from a list of file paths. It shows the bare file names and, when
''' Button1 closes the dialog, returns the chosen full path through CommonFunctions.TempString.
''' </summary>
Public Class DialogRasterPick
    Dim LayersIn() As String
    Sub FillLayerList(ByVal Layers() As String, ByRef Raster As String)
        cboRasLayers.Items.Clear()
        If Layers.Length > 0 Then
            Dim X As Integer = 0
            For X = 0 To Layers.Length - 1
                cboRasLayers.Items.Add(IO.Path.GetFileNameWithoutExtension(Layers(X)))
            Next
            ' Combo items are added in the same order as Layers, so a combo index also indexes
            ' LayersIn to recover the full path.
            LayersIn = Layers
            cboRasLayers.SelectedIndex = 0
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' With an empty list nothing is selected, so TempString keeps its earlier value.
        If cboRasLayers.SelectedIndex > -1 Then
            CommonFunctions.TempString = LayersIn(cboRasLayers.SelectedIndex)
        End If


        Me.Close()
    End Sub
End Class
