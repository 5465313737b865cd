Namespace WebMap.WMS
    ''' <summary>
    ''' A WMS server and the layer drawn from it, as read from a .wms file and the server's
    ''' capabilities document (SaveAndLoadWMS.ReadWMSservers).
    ''' </summary>
    Public Class WmsInfo
        ''' <summary>The server's address, to which the WMS request parameters are added.</summary>
        Public Property ServerUrl As String
        ''' <summary>The layer, with the bounding boxes the server lists for it.</summary>
        Public Property Layer As BruTile.Web.Wms.Layer
        ''' <summary>The CRS the map is requested in, e.g. "EPSG:26917".</summary>
        Public Property CRS As String
        ''' <summary>The image format requested, e.g. "image/png".</summary>
        Public Property Format As String
        ''' <summary>The .wms file the server was read from.</summary>
        Public Property Filename As String
    End Class
End Namespace
