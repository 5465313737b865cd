''' <summary>
''' frmExpRastersAsSHP with a lowest and highest rate per surface
''' (MapDisplayControl.UI_SaveRastersAsSHPWithMinMax): InitForm takes the limits keyed by the
''' surface's layer name (or its file name without extension); they show in the MinRate and
''' MaxRate columns, can be edited there, and rates outside them are set to the limit.
''' </summary>
Public Class frmExpRastersAsSHPWithMinMax
    Inherits frmExpRastersAsSHP

    Public Sub InitForm(ByVal MinMaxCollection As Dictionary(Of String, Structures.MinMax))
        If MinMaxCollection Is Nothing Then
            MinMaxRates = New Dictionary(Of String, Structures.MinMax)
        Else
            MinMaxRates = MinMaxCollection
        End If
        Me.Text = "Export Rasters as SHP with Rate Limits"
    End Sub

End Class
