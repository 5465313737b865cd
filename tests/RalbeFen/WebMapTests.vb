Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports Xunit
Imports RalbeFen
Imports RalbeFen.WebMap

''' <summary>
''' RalbeFen's web basemaps against a tile and WMS server this test starts on 127.0.0.1: a tile service picked
''' for the map's view, a WMS layer read from a .wms file, and an extent saved as a georeferenced image. The server
''' answers every tile and map with one solid colour and records each request. The map sits on a shown form and
''' is fitted with ScaleToExtents (no licence key is set). Coordinates are UTM zone 14 metres.
''' </summary>
<Collection("RalbeFen map")>
Public Class WebMapTests
    Implements IDisposable

    Private Shared ReadOnly TileColour As Color = Color.FromArgb(30, 120, 200)
    Private Shared ReadOnly WmsColour As Color = Color.FromArgb(200, 60, 40)

    Private ReadOnly TempFolder As String = Path.Combine(Path.GetTempPath(), "WebMapTests_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Host As Form
    Private ReadOnly Map As MapDisplayControl
    Private ReadOnly Server As New LocalServer

    Public Sub New()
        Directory.CreateDirectory(TempFolder)
        CommonFunctions.mUTMZone = 14
        CommonFunctions.mDefBackColor = Color.White
        ' GDAL's drivers, as the program registers them at its start.
        OSGeo.GDAL.Gdal.AllRegister()
        Host = New Form With {.ClientSize = New Size(400, 300), .ShowInTaskbar = False, .Text = "WebMapTests"}
        Map = New MapDisplayControl With {.Dock = DockStyle.Fill}
        Host.Controls.Add(Map)
        Host.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Dispose()
        Host.Close()
        Host.Dispose()
        Try
            Directory.Delete(TempFolder, True)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>
    ''' Serves /tiles/{z}/{x}/{y}.png and /wms (GetCapabilities: the Capabilities text; GetMap: an image of the
    ''' asked WIDTH and HEIGHT, or of MapHeight rows when that is set, or status 500 while FailMaps is set), each
    ''' in its solid colour, and keeps every request's path and query.
    ''' </summary>
    Private Class LocalServer
        Implements IDisposable

        Public ReadOnly Url As String
        Public ReadOnly Requests As New List(Of Uri)
        Public Capabilities As String
        Public FailMaps As Boolean
        Public MapHeight As Integer
        Private ReadOnly Listener As New HttpListener

        Public Sub New()
            Dim Probe As New TcpListener(IPAddress.Loopback, 0)
            Probe.Start()
            Dim Port As Integer = CType(Probe.LocalEndpoint, IPEndPoint).Port
            Probe.Stop()
            Url = "http://127.0.0.1:" & Port & "/"
            Listener.Prefixes.Add(Url)
            Listener.Start()
            Listener.BeginGetContext(AddressOf Answer, Nothing)
        End Sub

        Public Function RequestsOf(ByVal Part As String) As List(Of Uri)
            SyncLock Requests
                Return Requests.Where(Function(r) r.AbsoluteUri.Contains(Part)).ToList()
            End SyncLock
        End Function

        Private Sub Answer(ByVal Result As IAsyncResult)
            Dim Context As HttpListenerContext
            Try
                Context = Listener.EndGetContext(Result)
                Listener.BeginGetContext(AddressOf Answer, Nothing)
            Catch ex As Exception
                Exit Sub
            End Try
            Dim Req As HttpListenerRequest = Context.Request
            SyncLock Requests
                Requests.Add(Req.Url)
            End SyncLock
            Dim Body() As Byte
            If Req.Url.AbsolutePath.StartsWith("/tiles/") Then
                Body = Png(256, 256, TileColour)
            ElseIf Req.QueryString("REQUEST") = "GetCapabilities" Then
                Body = System.Text.Encoding.UTF8.GetBytes(Capabilities)
            ElseIf FailMaps Then
                Context.Response.StatusCode = 500
                Body = {}
            Else
                Body = Png(CInt(Req.QueryString("WIDTH")), If(MapHeight > 0, MapHeight, CInt(Req.QueryString("HEIGHT"))), WmsColour)
            End If
            Context.Response.OutputStream.Write(Body, 0, Body.Length)
            Context.Response.Close()
        End Sub

        Private Shared Function Png(ByVal Width As Integer, ByVal Height As Integer, ByVal Fill As Color) As Byte()
            Using B As New Bitmap(Width, Height), G As Graphics = Graphics.FromImage(B), M As New MemoryStream
                G.Clear(Fill)
                B.Save(M, ImageFormat.Png)
                Return M.ToArray()
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Listener.Close()
        End Sub
    End Class

    ' A point layer named Name with one black point per (easting, northing) pair.
    Private Sub AddPoints(ByVal Name As String, ByVal Coords As Double(,))
        Map.AddDrawingLayer(Name)
        For i As Integer = 0 To Coords.GetUpperBound(0)
            Map.AddPoint(Name, Coords(i, 0), Coords(i, 1), Color.Black, Color.Black, 3)
            Map.GetAccessToDrawing(Name).LayerDataTable.Rows.Add()
        Next
    End Sub

    ' Pumps the form's messages (the basemap worker reports and completes through them) until Done holds.
    Private Sub WaitFor(ByVal Done As Func(Of Boolean))
        Dim Until As Date = Date.Now.AddSeconds(60)
        Do Until Done()
            Assert.True(Date.Now < Until, "timed out")
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Private Function PixelAt(ByVal Easting As Double, ByVal Northing As Double) As Color
        Dim P As Point = CommonFunctions.ConvertToScreenCoord(Easting, Northing, Map.DrawParam)
        Return Map.MapImage.GetPixel(P.X, P.Y)
    End Function

    Private Shared Sub AssertColour(ByVal Expected As Color, ByVal Actual As Color)
        Assert.InRange(Math.Abs(CInt(Actual.R) - Expected.R) + Math.Abs(CInt(Actual.G) - Expected.G) + Math.Abs(CInt(Actual.B) - Expected.B), 0, 6)
    End Sub

    ' A .wms file naming layer "fields" of the local server, whose capabilities give it a box in EPSG:26914.
    Private Function WriteWmsFile() As String
        Server.Capabilities =
            "<?xml version=""1.0""?><WMT_MS_Capabilities version=""1.1.1""><Capability><Layer><Title>Farm</Title>" &
            "<Layer><Name>fields</Name><Title>Fields</Title>" &
            "<LatLonBoundingBox minx=""-99.02"" miny=""36.13"" maxx=""-98.98"" maxy=""36.16"" />" &
            "<BoundingBox SRS=""EPSG:26914"" minx=""498000"" miny=""3998000"" maxx=""503000"" maxy=""4003000"" />" &
            "</Layer></Layer></Capability></WMT_MS_Capabilities>"
        Dim WmsFile As String = Path.Combine(TempFolder, "fields.wms")
        File.WriteAllText(WmsFile, "<WMSServers><Server Url=""" & Server.Url & "wms"" Layer=""fields"" CRS=""EPSG:26914"" /></WMSServers>")
        Return WmsFile
    End Function

    Private Shared Function QueryOf(ByVal U As Uri) As Dictionary(Of String, String)
        Return U.Query.TrimStart("?"c).Split("&"c).Select(Function(p) p.Split("="c)).ToDictionary(Function(p) p(0), Function(p) Uri.UnescapeDataString(p(1)))
    End Function

    ' Tile numbers of a longitude/latitude at zoom Z, by the web mercator formula.
    Private Shared Function TileOf(ByVal Lon As Double, ByVal Lat As Double, ByVal Z As Integer) As Point
        Dim N As Double = 2 ^ Z
        Dim R As Double = Lat * Math.PI / 180
        Return New Point(CInt(Math.Floor((Lon + 180) / 360 * N)), CInt(Math.Floor((1 - Math.Log(Math.Tan(R) + 1 / Math.Cos(R)) / Math.PI) / 2 * N)))
    End Function

    ' Shows the two-point field.shp, picks a tile service under Path on the test server and waits for its basemap.
    Private Sub PickTileService(ByVal Name As String, ByVal Path As String)
        AddPoints("field.shp", {{500000, 4000000}, {500400, 4000300}})
        Map.ScaleToExtents()
        Dim Combo As New ComboBox
        Dim Plugin As New WebMapPlugin(Map, Combo, TempFolder)
        Dim Provider As ServiceProvider = ServiceProviderFactory.Create(Name, Server.Url & Path & "/{z}/{x}/{y}.png")
        Combo.Items.Add(Provider)
        Plugin.CurrentProvider = Provider
        Plugin.ServiceSelected(Combo)
        WaitFor(Function() Map.GetTagRasterList.Contains("BasemapLayer"))
    End Sub

    <Fact>
    Public Sub PickingATileBasemapDrawsTheViewsTilesUnderTheLayersAndRefetchesWhenTheViewMoves()
        PickTileService("Local tiles", "tiles")

        ' Exactly the tiles over the view's corners are fetched, at the first zoom with at least a tile pixel
        ' per screen pixel.
        Dim View As drawParameters = Map.ScreenExtents
        Dim TL() As Double = GK_GDAL.GdalVector.ReprojectPoints(View.grScaleLeft, View.grScaleTop, 32614, 4326)
        Dim BR() As Double = GK_GDAL.GdalVector.ReprojectPoints(View.grScaleRight, View.grScaleBottom, 32614, 4326)
        Dim Tiles = Server.RequestsOf("/tiles/").Select(Function(u) u.AbsolutePath.Split("/"c)).ToList()
        Dim Z As Integer = CInt(Tiles(0)(2))
        Assert.True(2 ^ Z * 256 * (BR(0) - TL(0)) / 360 >= Map.Bounds.Width)
        Assert.True(2 ^ (Z - 1) * 256 * (BR(0) - TL(0)) / 360 < Map.Bounds.Width)
        Dim First As Point = TileOf(TL(0), TL(1), Z), Last As Point = TileOf(BR(0), BR(1), Z)
        Dim Expected As New List(Of String)
        For X As Integer = First.X To Last.X
            For Y As Integer = First.Y To Last.Y
                Expected.Add(Z & "/" & X & "/" & Y & ".png")
            Next
        Next
        Assert.Equal(Expected.OrderBy(Function(s) s), Tiles.Select(Function(p) p(2) & "/" & p(3) & "/" & p(4)).OrderBy(Function(s) s))

        ' The basemap, warped to UTM, covers the view and shows under the points.
        Dim Basemap As GK_RasterLayer = Map.GetAccessToRasterByTag("BasemapLayer")
        Assert.True(Basemap.UpperLeftX <= View.grScaleLeft AndAlso Basemap.LowerRightX >= View.grScaleRight)
        Assert.True(Basemap.UpperLeftY >= View.grScaleTop AndAlso Basemap.LowerRightY <= View.grScaleBottom)
        Map.DrawMap()
        AssertColour(TileColour, PixelAt(500200, 4000150))
        Assert.Equal(Color.Black.ToArgb(), PixelAt(500400, 4000300).ToArgb())

        ' Moving the view fetches the tiles of the new view.
        Dim Before As Integer = Tiles.Count
        AddPoints("far.shp", {{503000, 4002000}})
        Map.ScaleToExtents()
        WaitFor(Function() Map.GetTagRasterList.Contains("BasemapLayer") AndAlso Server.RequestsOf("/tiles/").Count > Before)
        Assert.True(Map.GetAccessToRasterByTag("BasemapLayer").LowerRightX >= 503000)
    End Sub

    <Fact>
    Public Sub LoadingAWmsFileAddsItsLayerFetchedTileByTileInTheServersCrs()
        Dim WmsFile As String = WriteWmsFile()
        AddPoints("field.shp", {{500000, 4000000}, {500400, 4000300}})
        Map.ScaleToExtents()
        Dim Plugin As New WebMapPlugin(Map, New ComboBox, TempFolder)
        Plugin.LoadWMSLayer(Map, WmsFile)
        WaitFor(Function() Map.GetTagRasterList.Contains("BasemapLayer"))

        ' 256-pixel GetMap tiles at the view's own resolution, laid from its top-left corner.
        Dim View As drawParameters = Map.ScreenExtents
        Dim Res As Double = View.grScaleWidth / Map.Bounds.Width
        Assert.Single(Server.RequestsOf("GetCapabilities"))
        Dim Boxes = Server.RequestsOf("GetMap").Select(Function(u) QueryOf(u)).ToList()
        Assert.Equal(CInt(Math.Ceiling(Map.Bounds.Width / 256.0)) * CInt(Math.Ceiling(Map.Bounds.Height / 256.0)), Boxes.Count)
        Assert.All(Boxes, Sub(q)
                              Assert.Equal("fields", q("LAYERS"))
                              Assert.Equal("EPSG:26914", q("SRS"))
                              Assert.Equal("256", q("WIDTH"))
                          End Sub)
        Dim MinX As Double = Boxes.Min(Function(q) Double.Parse(q("BBOX").Split(","c)(0), Globalization.CultureInfo.InvariantCulture))
        Dim MaxY As Double = Boxes.Max(Function(q) Double.Parse(q("BBOX").Split(","c)(3), Globalization.CultureInfo.InvariantCulture))
        Assert.Equal(View.grScaleLeft, MinX, 3)
        Assert.Equal(View.grScaleTop, MaxY, 3)

        Dim Basemap As GK_RasterLayer = Map.GetAccessToRasterByTag("BasemapLayer")
        Assert.Equal(WmsFile, Basemap.LayerName)
        Assert.Equal(View.grScaleLeft, Basemap.UpperLeftX, 3)
        Assert.Equal(Res, Basemap.XResolution, 6)
        Map.DrawMap()
        AssertColour(WmsColour, PixelAt(500200, 4000150))
    End Sub

    <Fact>
    Public Sub AWmsLayerWhoseImagesComeBackHalfAsHighSpansItsTilesNorthToSouth()
        Dim WmsFile As String = WriteWmsFile()
        Server.MapHeight = 128
        AddPoints("field.shp", {{500000, 4000000}, {500400, 4000300}})
        Map.ScaleToExtents()
        Dim Plugin As New WebMapPlugin(Map, New ComboBox, TempFolder)
        Plugin.LoadWMSLayer(Map, WmsFile)
        WaitFor(Function() Map.GetTagRasterList.Contains("BasemapLayer"))

        ' Each pixel spans twice the view's resolution north to south, and the layer ends where the last row of
        ' GetMap tiles ends.
        Dim Res As Double = Map.ScreenExtents.grScaleWidth / Map.Bounds.Width
        Dim MinY As Double = Server.RequestsOf("GetMap").Min(Function(u) Double.Parse(QueryOf(u)("BBOX").Split(","c)(1), Globalization.CultureInfo.InvariantCulture))
        Dim Basemap As GK_RasterLayer = Map.GetAccessToRasterByTag("BasemapLayer")
        Assert.Equal(2 * Res, Basemap.YResolution, 6)
        Assert.Equal(MinY, Basemap.LowerRightY, 3)
    End Sub

    <Fact>
    Public Sub AMapTheWmsServerFailsToGiveIsDrawnAsTheNoDataTile()
        Dim WmsFile As String = WriteWmsFile()
        Server.FailMaps = True
        AddPoints("field.shp", {{500000, 4000000}, {500400, 4000300}})
        Map.ScaleToExtents()
        Dim Plugin As New WebMapPlugin(Map, New ComboBox, TempFolder)
        Plugin.LoadWMSLayer(Map, WmsFile)
        WaitFor(Function() Map.GetTagRasterList.Contains("BasemapLayer"))

        ' The nodata tile is light grey crossed by darker diagonals every 16 pixels.
        Dim Basemap As GK_RasterLayer = Map.GetAccessToRasterByTag("BasemapLayer")
        AssertColour(Color.FromArgb(235, 235, 235), CType(Basemap.emBitmap, Bitmap).GetPixel(1, 0))
        AssertColour(Color.FromArgb(200, 200, 200), CType(Basemap.emBitmap, Bitmap).GetPixel(16, 0))
    End Sub

    <Fact>
    Public Sub TilesTheServerFailsToGiveAreDrawnAsWhiteTilesWithTheErrorInRed()
        Server.FailMaps = True
        PickTileService("Broken tiles", "missing")

        ' The tiles, fetched in parallel and all failed, are white with the server's error written in red.
        Assert.True(Server.RequestsOf("/missing/").Count > 1)
        Dim Basemap As Bitmap = CType(Map.GetAccessToRasterByTag("BasemapLayer").emBitmap, Bitmap)
        Dim Pixels = Enumerable.Range(0, Basemap.Width).SelectMany(Function(X) Enumerable.Range(0, Basemap.Height).Select(Function(Y) Basemap.GetPixel(X, Y)))
        Assert.Contains(Pixels, Function(c) c.ToArgb() = Color.White.ToArgb())
        Assert.Contains(Pixels, Function(c) c.R > 200 AndAlso c.G < 60 AndAlso c.B < 60)
    End Sub

    <Fact>
    Public Sub SavingTheWmsBasemapOfTheViewTwiceWritesAGeoreferencedImage()
        Dim WmsFile As String = WriteWmsFile()
        AddPoints("field.shp", {{500000, 4000000}, {500400, 4000300}})
        Map.ScaleToExtents()
        Map.FieldFolder = TempFolder
        CommonFunctions.mActiveLayer = WmsFile
        Dim View As drawParameters = Map.ScreenExtents
        ' Each save asks the cell size: 2 m, then OK.
        Dim Answer As EventHandler = Sub(s, e)
                                         For Each F As frmResampleCellSize In Application.OpenForms.OfType(Of frmResampleCellSize)().Where(Function(d) d.Visible).ToList()
                                             F.Controls.Find("txtCellSize", True)(0).Text = "2"
                                             CType(F.Controls.Find("OK_Button", True)(0), Button).PerformClick()
                                         Next
                                     End Sub
        AddHandler Application.Idle, Answer
        Dim Saved As String = SaveBasemap.SaveWebmap(Map, WmsFile, ".tif", False)
        ' The same view saved again replaces the image and its world file.
        Assert.Equal(Saved, SaveBasemap.SaveWebmap(Map, WmsFile, ".tif", False))
        RemoveHandler Application.Idle, Answer

        ' The view at 2 m, widened to whole 256-pixel GetMap tiles, written as a GeoTIFF in UTM zone 14 (WGS 84)
        ' with its world file.
        Dim DS As OSGeo.GDAL.Dataset = OSGeo.GDAL.Gdal.Open(Saved, OSGeo.GDAL.Access.GA_ReadOnly)
        Dim GT(5) As Double
        DS.GetGeoTransform(GT)
        Assert.Equal({View.grScaleLeft, 2.0, 0.0, View.grScaleTop, 0.0, -2.0}, GT)
        Assert.Equal(256 * CInt(Math.Ceiling(View.grScaleWidth / 512)), DS.RasterXSize)
        Assert.Contains("32614", DS.GetProjectionRef())
        DS.Dispose()
        Assert.True(File.Exists(Path.Combine(TempFolder, "Images", "Webmaps", "fields.tfw")))
        Using B As New Bitmap(Path.Combine(TempFolder, "Images", "Webmaps", "fields.tif"))
            AssertColour(WmsColour, B.GetPixel(100, 100))
        End Using

        ' The data tree's entry for an RGB image with its visible index saves the loaded basemap as
        ' well; with only a point selected it says so and makes no grid.
        Dim Plugin As New WebMapPlugin(Map, New ComboBox, TempFolder)
        Plugin.LoadWMSLayer(Map, WmsFile)
        WaitFor(Function() Map.GetTagRasterList.Contains("BasemapLayer"))
        Map.UpdateSelectedObjects("field.shp", 0, 0)
        AddHandler Application.Idle, Answer
        Dim Shown As List(Of String) = Answered(Sub() CType(Member(New ucDataTree With {.DestMapControl = Map}, "RGBTifWithVISVIToolStripMenuItem"), ToolStripMenuItem).PerformClick())
        RemoveHandler Application.Idle, Answer
        Assert.Equal({"No Polygons Selected"}, Shown)
        Assert.False(File.Exists(Path.Combine(TempFolder, "Images", "fields_RGB_VI.grd")))
    End Sub

End Class
