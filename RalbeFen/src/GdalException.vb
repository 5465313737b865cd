Public Class GdalException
    Inherits ApplicationException

    Public Sub New()
        ' Takes GDAL's last error message, so construct it right after the failing GDAL call,
        ' before another call replaces it.
        MyBase.New(OSGeo.GDAL.Gdal.GetLastErrorMsg())
    End Sub
    ''' <param name="message">The message to pass to this instance.</param>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    ''' <param name="message">The error message that explains the reason for the exception.</param>
    ''' <param name="innerException">The exception that is the cause of the current exception. If innerException is not null, the current exception is raised in a catch block that handles the inner exception. </param>
    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

End Class
