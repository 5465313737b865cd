Imports System.Globalization
Imports System.IO
Imports System.Net

Namespace WebMap.WMS
    ''' <summary>
    ''' A basemap from a WMS server (Data): each tile or view is one GetMap request for its
    ''' envelope in Data.CRS.
    ''' </summary>
    Public Class WmsServiceProvider
        Inherits ServiceProvider

        Public Sub New(ByVal name As String)
            MyBase.New(name)
        End Sub

        Public Overrides Function GetBitmap(ByVal x As Integer, ByVal y As Integer, ByVal envelope As Extents, ByVal zoom As Integer) As Drawing.Bitmap
            Return GetBitmapBySize(Me.Data, envelope, New Rectangle(0, 0, 256, 256))
        End Function

        ''' <summary>
        ''' The server's image of envelope (in info.CRS) at the pixel size of bounds. A failed
        ''' request throws WebException.
        ''' </summary>
        Public Shared Function GetBitmapBySize(ByVal info As WmsInfo, ByVal envelope As Extents, ByVal bounds As Rectangle) As Drawing.Bitmap
            Dim url As String = info.ServerUrl & If(info.ServerUrl.Contains("?"), "&", "?") &
                String.Format(CultureInfo.InvariantCulture, "SERVICE=WMS&VERSION=1.1.1&REQUEST=GetMap&LAYERS={0}&STYLES=&SRS={1}&BBOX={2},{3},{4},{5}&WIDTH={6}&HEIGHT={7}&FORMAT={8}",
                              Uri.EscapeDataString(info.Layer.Name), info.CRS, envelope.MinX, envelope.MinY, envelope.MaxX, envelope.MaxY,
                              bounds.Width, bounds.Height, info.Format)
            Using client As New WebClient
                Dim bytes() As Byte = client.DownloadData(url)
                ' The stream stays open because GDI+ reads from it for the bitmap's lifetime.
                Return New Drawing.Bitmap(New MemoryStream(bytes))
            End Using
        End Function

    End Class
End Namespace
