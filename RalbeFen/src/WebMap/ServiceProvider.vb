Namespace WebMap
    ''' <summary>
    ''' A basemap service as listed in the service combo (its text is the Name). The base class
    ''' fetches nothing; tile and WMS providers override GetBitmap. Providers that need setup
    ''' before use (a WMS server file to pick) set NeedConfigure and a Configure action that
    ''' returns True when the setup succeeded.
    ''' </summary>
    Public Class ServiceProvider

        Public Configure As Func(Of Boolean)

        Private Shared ReadOnly _drawLock As New Object

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Public Property Name As String

        ''' <summary>The WMS server and layer for WMS providers; Nothing for the others.</summary>
        Public Property Data As WMS.WmsInfo

        Public Property NeedConfigure As Boolean

        ''' <summary>
        ''' The image of tile x, y at zoom, covering envelope. Nothing when the provider has no
        ''' source.
        ''' </summary>
        Public Overridable Function GetBitmap(ByVal x As Integer, ByVal y As Integer, ByVal envelope As Extents, ByVal zoom As Integer) As Drawing.Bitmap
            Return Nothing
        End Function

        Public Overrides Function ToString() As String
            Return Name
        End Function

        ''' <summary>
        ''' A white image of the given size with the error message written on it, drawn in place
        ''' of a tile that could not be fetched.
        ''' </summary>
        Protected Shared Function ExceptionToBitmap(ByVal ex As Exception, ByVal width As Integer, ByVal height As Integer) As Drawing.Bitmap
            Dim bm As New Drawing.Bitmap(width, height)
            ' Tiles fail on parallel threads, and libgdiplus's text drawing (Pango) is not thread-safe.
            SyncLock _drawLock
                Using g As Graphics = Graphics.FromImage(bm)
                    g.Clear(Color.White)
                    Using f As New Font(FontFamily.GenericSansSerif, 8)
                        g.DrawString(ex.Message, f, Brushes.Red, New RectangleF(0, 0, width, height))
                    End Using
                End Using
            End SyncLock
            Return bm
        End Function

    End Class
End Namespace
