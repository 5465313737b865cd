''' <summary>
''' Plain data holder for a layer's names, units, DecPrec and ColorByValTable.
''' </summary>
Public Class LayerInfo
    Public ShortName As String
    Public FullName As String
    Public Units As String 'Acres, Count, Pounds...etc
    Public DecPrec As Integer
    Public ColorByValTable As String
End Class
