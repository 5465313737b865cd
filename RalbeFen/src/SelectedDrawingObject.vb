''' <summary>
''' Serializable record identifying a selected drawing by index, layer and name.
''' </summary>
<Serializable()> Public Class SelectedDrawingObject
    Public Index As Integer
    Public LayerName As String
    Public DrawingIndex As Integer
    Public ObjectName As String

End Class
