Imports System.Globalization
Imports System.Net
Imports System.Xml.Linq

Namespace WebMap
    ''' <summary>
    ''' Reads a .wms file, which names a WMS server and a layer of it:
    ''' &lt;WMSServers&gt;&lt;Server Url="..." Layer="..." CRS="EPSG:26917" Format="image/png" /&gt;&lt;/WMSServers&gt;
    ''' (CRS and Format may be left out), and asks the server for its capabilities to get the
    ''' layer's bounding boxes.
    ''' </summary>
    Public Class SaveAndLoadWMS

        ''' <summary>
        ''' The first server of the file, with the layer's bounding boxes from the server's
        ''' GetCapabilities answer (the layer's own, else those of the nearest layer above it).
        ''' Without a CRS in the file, the CRS of the first bounding box is used.
        ''' </summary>
        Public Shared Function ReadWMSservers(ByVal xmlFile As String) As WMS.WmsInfo
            Dim server As XElement = XDocument.Load(xmlFile).Descendants("Server").First()
            Dim info As New WMS.WmsInfo With {
                .ServerUrl = CStr(server.Attribute("Url")),
                .CRS = CStr(server.Attribute("CRS")),
                .Format = If(CStr(server.Attribute("Format")), "image/png"),
                .Filename = xmlFile,
                .Layer = New BruTile.Web.Wms.Layer With {.Name = CStr(server.Attribute("Layer"))}}

            Dim capabilitiesUrl As String = info.ServerUrl & If(info.ServerUrl.Contains("?"), "&", "?") & "SERVICE=WMS&REQUEST=GetCapabilities&VERSION=1.1.1"
            Dim capabilities As XDocument
            Using client As New WebClient
                capabilities = XDocument.Parse(client.DownloadString(capabilitiesUrl))
            End Using

            Dim layerElement As XElement = capabilities.Descendants().FirstOrDefault(
                Function(e) e.Name.LocalName = "Layer" AndAlso
                    e.Elements().Any(Function(n) n.Name.LocalName = "Name" AndAlso n.Value = info.Layer.Name))
            If layerElement IsNot Nothing Then
                info.Layer.Title = layerElement.Elements().Where(Function(n) n.Name.LocalName = "Title").Select(Function(n) n.Value).FirstOrDefault()
                For Each level As XElement In layerElement.AncestorsAndSelf().Where(Function(e) e.Name.LocalName = "Layer")
                    For Each box As XElement In level.Elements().Where(Function(e) e.Name.LocalName = "BoundingBox" OrElse e.Name.LocalName = "LatLonBoundingBox")
                        info.Layer.BoundingBox.Add(New BruTile.Web.Wms.BoundingBox With {
                            .CRS = If(box.Name.LocalName = "LatLonBoundingBox", "CRS:84", If(CStr(box.Attribute("CRS")), CStr(box.Attribute("SRS")))),
                            .MinX = Double.Parse(CStr(box.Attribute("minx")), CultureInfo.InvariantCulture),
                            .MinY = Double.Parse(CStr(box.Attribute("miny")), CultureInfo.InvariantCulture),
                            .MaxX = Double.Parse(CStr(box.Attribute("maxx")), CultureInfo.InvariantCulture),
                            .MaxY = Double.Parse(CStr(box.Attribute("maxy")), CultureInfo.InvariantCulture)})
                    Next
                    If info.Layer.BoundingBox.Count > 0 Then Exit For
                Next
            End If

            If info.CRS Is Nothing AndAlso info.Layer.BoundingBox.Count > 0 Then
                info.CRS = info.Layer.BoundingBox(0).CRS
            End If
            Return info
        End Function

    End Class
End Namespace
