''' <summary>
''' Serializable holder that pairs a field name with its type and format string.
''' </summary>
<Serializable()> _
Public Class DBFieldAttributes

    Public Property FieldName As String
    Public Property FieldDataType As Type
    Public Property Format As String
End Class
