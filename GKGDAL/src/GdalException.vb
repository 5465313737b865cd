' Exception type for GDAL failures; the parameterless form takes its message from GDAL's most
' recent error.
Imports OSGeo.GDAL
Public Class GdalException
    Inherits ApplicationException
    Public Sub New()
        MyBase.New(Gdal.GetLastErrorMsg())
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class
