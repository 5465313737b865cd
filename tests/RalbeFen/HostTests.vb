Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports RalbeFen

''' <summary>
''' RalbeFen's controls joined as a host joins them (examples/MapHost): a MapDisplayControl with a
''' ucDataTree, ucWebMaps, ucLayerToolBar, ucMapToolBar and ucStatusBar bound to it, GDAL configured
''' and the host settings made, with no licence key; some tests add the new data tree or the field
''' chooser. The data folder holds a polygon shapefile and a grey GeoTIFF in UTM zone 14 made with
''' GDAL's tools.
''' </summary>
<Collection("RalbeFen map")>
Public Class HostTests
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets its own folder named with a fresh GUID; the data sit in a data subfolder,
    ''' so the CSV and ASCII sources made beside it stay out of the tree.
    ''' </summary>
    Private ReadOnly TempFolder As String = Path.Combine(Path.GetTempPath(), "HostTests_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly DataFolder As String = Path.Combine(TempFolder, "data")
    ' Named as the data tree names them: its start folder, a backslash, the file.
    Private ReadOnly ShpFile As String = DataFolder & "\fields.shp"
    Private ReadOnly TifFile As String = DataFolder & "\elevation.tif"
    Private ReadOnly Host As Form
    Private ReadOnly Map As MapDisplayControl
    Private ReadOnly Tree As ucDataTree
    Private ReadOnly LayerBar As ucLayerToolBar
    Private ReadOnly StatusBar As ucStatusBar

    ''' <summary>
    ''' Runs before every test, since xUnit makes a new instance for each: the data files are made
    ''' with GDAL's command-line tools, then the controls are built, bound to the map and shown.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(DataFolder)
        ' Two fields between (500050, 4000050) and (500350, 4000380); a 40 x 40 grid of 10 m cells
        ' from (500000, 4000000) to (500400, 4000400).
        Dim Csv As String = Path.Combine(TempFolder, "fields.csv")
        ' Each row carries its polygon as quoted WKT in the first column; ogr2ogr takes it as the
        ' geometry through GEOM_POSSIBLE_NAMES and drops the text column with
        ' KEEP_GEOM_COLUMNS=NO, leaving Name as the only attribute.
        File.WriteAllText(Csv, "WKT,Name" & vbLf &
                          """POLYGON((500050 4000050,500350 4000050,500350 4000250,500050 4000250,500050 4000050))"",North" & vbLf &
                          """POLYGON((500050 4000270,500350 4000270,500350 4000380,500050 4000380,500050 4000270))"",South" & vbLf)
        ' EPSG:32614 is WGS 84 / UTM zone 14N, the zone the map is set to below.
        RunGdal("ogr2ogr", "-q -f ""ESRI Shapefile"" -a_srs EPSG:32614 -oo GEOM_POSSIBLE_NAMES=WKT -oo KEEP_GEOM_COLUMNS=NO """ & Path.Combine(DataFolder, "fields.shp") & """ """ & Csv & """")
        Dim Asc As String = Path.Combine(TempFolder, "elevation.asc")
        ' No NODATA_value line is written, so every cell holds data.
        Dim Grid As New Text.StringBuilder("ncols 40" & vbLf & "nrows 40" & vbLf & "xllcorner 500000" & vbLf & "yllcorner 4000000" & vbLf & "cellsize 10" & vbLf)
        For Row As Integer = 0 To 39
            ' Row 0 is the northern row; a cell holds 10 + 4 * row + 2 * column, so values run
            ' from 10 at the north west corner to 10 + 156 + 78 = 244 at the south east, inside
            ' the 0 to 255 of the Byte type asked for below.
            Grid.AppendLine(String.Join(" ", Enumerable.Range(0, 40).Select(Function(Col) CStr(10 + Row * 4 + Col * 2))))
        Next
        File.WriteAllText(Asc, Grid.ToString)
        RunGdal("gdal_translate", "-q -of GTiff -ot Byte -a_srs EPSG:32614 """ & Asc & """ """ & Path.Combine(DataFolder, "elevation.tif") & """")

        Host = New Form With {.ClientSize = New Size(900, 600), .ShowInTaskbar = False, .Text = "HostTests"}
        Map = New MapDisplayControl With {.Dock = DockStyle.Fill}
        Tree = New ucDataTree With {.Dock = DockStyle.Left}
        LayerBar = New ucLayerToolBar With {.Dock = DockStyle.Top}
        Dim MapBar As New ucMapToolBar With {.Dock = DockStyle.Top}
        StatusBar = New ucStatusBar With {.Dock = DockStyle.Bottom}
        Dim WebMaps As New ucWebMaps With {.Dock = DockStyle.Top}
        ' Docking works from the last control in the collection to the first, so the map, added
        ' first, is docked last and fills what the bars and the tree leave.
        Host.Controls.AddRange({Map, Tree, WebMaps, LayerBar, MapBar, StatusBar})

        Dim AppFolder As String = AppDomain.CurrentDomain.BaseDirectory
        ' GDAL is configured from the test's own folder before any raster is loaded.
        GK_GDAL.GdalHelper.Configure(AppFolder)
        ' Settings go under the instance folder, so each test starts without settings saved by
        ' another.
        Map.SettingsFolder = Path.Combine(TempFolder, "settings")
        Map.PalettePath = Path.Combine(AppFolder, "Color Tables")
        Map.UTMZone = 14
        ' Every control is bound to the map before the tree lists the folder.
        Tree.DestMapControl = Map
        LayerBar.DestMapControl = Map
        MapBar.DestMapControl = Map
        StatusBar.BoundMap = Map
        ' The start path is set before LoadTreeView, and ShpFile and TifFile are built from the
        ' same folder.
        Tree.TreeStartPath = DataFolder
        Tree.LoadTreeView(DataFolder)
        WebMaps.DestMapControl = Map
        WebMaps.BoundDataTree = Tree
        WebMaps.ImageryPath = DataFolder
        ' The form is shown and pending messages are run, so the controls have their handles and
        ' sizes before a test begins.
        Host.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Closing and disposing the form releases the controls before the folder is deleted; an
    ''' IOException from the delete is swallowed, any other exception fails the test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Close()
        Host.Dispose()
        Try
            Directory.Delete(TempFolder, True)
        Catch ex As IOException
        End Try
    End Sub

    ' The controls' parts are Friend to RalbeFen: reach them by name, as the form holds them.
    Private Shared Function Part(Of T As Control)(ByVal Owner As Control, ByVal Name As String) As T
        ' Controls.Find searches every descendant, and Single throws when the name matches none or
        ' several, so a renamed part fails the test at once.
        Return CType(Owner.Controls.Find(Name, True).Single, T)
    End Function

    Private Function StatusText(ByVal Name As String) As String
        ' The label is looked up by name among the items of the status bar's strip.
        Return Part(Of StatusStrip)(StatusBar, "StatusStrip1").Items(Name).Text
    End Function

    ' A three-band image of the grid, its bands (near infrared, red, green) named in its world file.
    Private Sub WritePhoto(ByVal Name As String)
        ' "-b 1" three times copies the grid's one band into each of the three, so all bands hold
        ' the same values.
        RunGdal("gdal_translate", "-q -b 1 -b 1 -b 1 -co PHOTOMETRIC=RGB """ & Path.Combine(DataFolder, "elevation.tif") & """ """ & Path.Combine(DataFolder, Name & ".tif") & """")
        ' Upper left at northing 4000400 and easting 500000 with 10 m cells, the grid's own
        ' placement; bands 1, 2 and 3 are named in that order.
        Call (New WorldFileSubs).CreateWorldFile24(Path.Combine(DataFolder, Name & ".tfw"), 4000400, 500000, 10, 10, {1, 2, 3}, {"NIR", "RED", "GREEN"})
    End Sub

    Private Sub Mouse(ByVal Handler As String, ByVal X As Integer, ByVal Y As Integer)
        Dim Picture As Control = Part(Of Control)(Map, "MapPicture")
        ' The picture's protected mouse handlers are invoked through reflection with a left-button
        ' event at pixel (X, Y).
        GetType(Control).GetMethod(Handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Picture, {New MouseEventArgs(MouseButtons.Left, 1, X, Y, 0)})
    End Sub

    <Fact>
    Public Sub TheExampleHostFitsTheReadmesScreen()
        ' The example host is given the data folder and zone 14.
        Using Example As New MapHost.MapHostForm(DataFolder, 14)
            Example.Show()
            ' Each side must stay within 1280 by 1024.
            Assert.InRange(Example.Width, 1, 1280)
            Assert.InRange(Example.Height, 1, 1024)
        End Using
    End Sub

    <Fact>
    Public Sub TheExampleHostNamesTheActiveLayerAndMakesARedNdviGridOfTheSelectedField()
        ' A three-band image of the grid: near infrared, red at half of it and green, named in its world file.
        RunGdal("gdal_translate", "-q -b 1 -b 1 -b 1 -scale_2 0 254 0 127 -co PHOTOMETRIC=RGB """ & Path.Combine(DataFolder, "elevation.tif") & """ """ & Path.Combine(DataFolder, "photo.tif") & """")
        ' Band 2 was rescaled above from 0..254 to 0..127, so at each cell red is half the near
        ' infrared; band 3 keeps the grid's values.
        Call (New WorldFileSubs).CreateWorldFile24(Path.Combine(DataFolder, "photo.tfw"), 4000400, 500000, 10, 10, {1, 2, 3}, {"NIR", "RED", "GREEN"})
        Using Example As New MapHost.MapHostForm(DataFolder, 14)
            Example.Show()
            Dim ExampleMap As MapDisplayControl = Part(Of MapDisplayControl)(Example, "MapDisplayControl1")
            ' Ticking every node loads the shapefile, the grid and the image.
            For Each N As TreeNode In Part(Of TreeView)(Example, "TreeView1").Nodes
                N.Checked = True
            Next

            ExampleMap.ActiveLayer = ShpFile
            ' The label names the active layer by its file name.
            Assert.Equal("Field:   Layer: fields.shp", Part(Of StatusStrip)(Example, "StatusStripCurrLayer").Items("tsActiveLayerLabel").Text)

            ' The north field selected, the image made active, Red NDVI from the toolbar.
            ExampleMap.UpdateSelectedObjects(ShpFile, 0, 0)
            ' The image is made active after object 0 of the shapefile, the North field, is
            ' selected.
            ExampleMap.ActiveLayer = DataFolder & "\photo.tif"
            ' The Red NDVI entry sits in the drop-down of the image strip's extract button.
            CType(Part(Of ToolStrip)(Example, "tsRGBImage").Items("tbbExtractRedNDVI"), ToolStripDropDownButton).DropDownItems("RedNDVIToolStripMenuItem").PerformClick()
            ' The new grid becomes the active layer, so it is read by the active layer's name.
            Dim Ndvi As GK_RasterLayer = ExampleMap.GetAccessToRaster(ExampleMap.ActiveLayer)
            Assert.Equal(3.0, Ndvi.XResolution, 6)
            ' A grid of 3 m cells, in hundredths of the NDVI: (2r - r) / (2r + r) = 1/3.
            Assert.Equal(100 / 3, Ndvi.RasterVals(Ndvi.RasterWidth \ 2, Ndvi.RasterHeight \ 2), 0)
        End Using
    End Sub

    <Fact>
    Public Sub TheMapLoadsAShapefileAndAGeoTiffWithTheirExtents()
        Map.LoadSHP(ShpFile)
        Map.LoadGeoTIFWithGDAL(TifFile)
        ' Fits the view to all loaded layers.
        Map.ScaleToExtents()

        Assert.Equal({ShpFile}, Map.GetDrawingLayerList())
        Assert.Equal(2, Map.GetAccessToDrawing(ShpFile).Count)
        Dim Fields As Extents = Map.GetAccessToDrawing(ShpFile).LayerExtents
        ' The fields' outer corners: west 500050, north 4000380, east 500350, south 4000050.
        Assert.Equal({500050.0, 4000380.0, 500350.0, 4000050.0}, {Fields.UpperLeftX, Fields.UpperLeftY, Fields.LowerRightX, Fields.LowerRightY})
        Dim Raster As GK_RasterLayer = Map.GetAccessToRaster(TifFile)
        ' The GeoTIFF keeps the 40 x 40 grid of 10 m cells: 400 m on each side from (500000,
        ' 4000000).
        Assert.Equal({500000.0, 4000400.0, 500400.0, 4000000.0}, {Raster.UpperLeftX, Raster.UpperLeftY, Raster.LowerRightX, Raster.LowerRightY})
        ' The view holds the grid, which holds the fields.
        Assert.True(Map.IsMapScaled)
        Assert.True(Map.DrawParam.grScaleLeft <= 500000 And Map.DrawParam.grScaleRight >= 500400)
        Assert.True(Map.DrawParam.grScaleBottom <= 4000000 And Map.DrawParam.grScaleTop >= 4000400)
    End Sub

    <Fact>
    Public Sub TheDataTreeListsTheFolderAndLoadsAFileWhenItIsTicked()
        CommonFunctions.mDefBackColor = Color.Empty ' No background colour set, as in MapHost.
        Dim View As TreeView = Part(Of TreeView)(Tree, "TreeView1")
        ' The shapefile's .shx, .dbf and .prj are not listed: only the .shp and the GeoTIFF
        ' appear, and fields.shp is node 1.
        Assert.Equal({"elevation.tif", "fields.shp"}, View.Nodes.Cast(Of TreeNode).Select(Function(N) N.Text).ToArray)

        ' Ticking the node loads the file as a drawing layer, makes it active and scales the map.
        View.Nodes(1).Checked = True

        Assert.Equal({ShpFile}, Map.GetDrawingLayerList())
        Assert.Equal(ShpFile, Map.ActiveLayer)
        Assert.True(Map.IsMapScaled)
        ' The GeoTIFF, left unticked, stays off the map.
        Assert.Empty(Map.GetDataRasterList().Concat(Map.GetDisplayRasterList()))
        ' Unticked, the fields' west edge is drawn over with the map's background (white).
        View.Nodes(1).Checked = False
        ' (500050, 4000150) lies on the North field's west edge, turned into a pixel of the map
        ' image with its current draw parameters.
        Dim Edge As Point = CommonFunctions.ConvertToScreenCoord(500050, 4000150, Map.DrawParam)
        Assert.Equal(Color.White.ToArgb, Map.MapImage.GetPixel(Edge.X, Edge.Y).ToArgb)
    End Sub

    <Fact>
    Public Sub ALayerTheMapLoadsFromTheTreesFolderTicksItsNode()
        Dim View As TreeView = Part(Of TreeView)(Tree, "TreeView1")

        ' Loaded through the map, not through the tree.
        Map.LoadSHP(ShpFile)

        Assert.Equal({"elevation.tif", "fields.shp"}, View.Nodes.Cast(Of TreeNode).Select(Function(N) N.Text).ToArray)
        ' The tree follows the map: the node list is unchanged and the shapefile's node is ticked.
        Assert.True(View.Nodes(1).Checked)
    End Sub

    <Fact>
    Public Sub AFileNameWithAnIllegalCharacterLeavesTheNodesLabelAsItWas()
        Dim View As TreeView = Part(Of TreeView)(Tree, "TreeView1")
        Dim Node As TreeNode = View.Nodes(1)

        ' BeginEdit opens the label's edit box, which the tree holds as its one TextBox child.
        Node.BeginEdit()
        View.Controls.OfType(Of TextBox).Single.Text = "north/south.shp"
        ' EndEdit(False) commits the edit rather than cancelling it, and the messages shown during
        ' it are collected.
        Dim Messages As List(Of String) = Answered(Sub() Node.EndEdit(False))

        Assert.Equal({"The proposed file name contained illegal characters for a FileName."}, Messages)
        Assert.Equal("fields.shp", Node.Text)
        ' The file keeps its name on disk.
        Assert.True(File.Exists(ShpFile))
    End Sub

    <Fact>
    Public Sub TickingAWmsFileInTheTreeLoadsItsLayerThroughTheWebMaps()
        ' A WMS server of one's own on 127.0.0.1: layer "fields" in EPSG:32614, every map blank.
        Dim Probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        ' Port 0 lets the system pick a free port; the probe is stopped once it has one, and the
        ' HTTP listener takes that port.
        Probe.Start()
        Dim Url As String = "http://127.0.0.1:" & CType(Probe.LocalEndpoint, Net.IPEndPoint).Port & "/wms/"
        Probe.Stop()
        Using Server As New Net.HttpListener
            Server.Prefixes.Add(Url)
            Server.Start()
            Dim Answer As AsyncCallback = Nothing
            ' The callback takes one request and rearms BeginGetContext before answering, so every
            ' later request is served as well.
            Answer = Sub(Result)
                         ' Every error is swallowed: once the Using closes the listener, the
                         ' pending EndGetContext throws, and that call must not end the run.
                         Try
                             Dim C As Net.HttpListenerContext = Server.EndGetContext(Result)
                             Server.BeginGetContext(Answer, Nothing)
                             ' Every request but GetMap gets this capabilities document: one
                             ' layer, fields, bounded in EPSG:32614 around the grid.
                             Dim Body As Byte() = Text.Encoding.UTF8.GetBytes("<WMT_MS_Capabilities><Capability><Layer><Name>fields</Name><BoundingBox SRS=""EPSG:32614"" minx=""499000"" miny=""3999000"" maxx=""501000"" maxy=""4001000"" /></Layer></Capability></WMT_MS_Capabilities>")
                             ' GetMap gets a blank 256 x 256 PNG instead.
                             If C.Request.QueryString("REQUEST") = "GetMap" Then
                                 Using B As New Bitmap(256, 256), M As New MemoryStream
                                     B.Save(M, Imaging.ImageFormat.Png)
                                     Body = M.ToArray
                                 End Using
                             End If
                             C.Response.OutputStream.Write(Body, 0, Body.Length)
                             C.Response.Close()
                         Catch ex As Exception
                         End Try
                     End Sub
            Server.BeginGetContext(Answer, Nothing)
            ' The .wms file names the server, layer and CRS; the tree is then reloaded so it lists
            ' the new file.
            File.WriteAllText(Path.Combine(DataFolder, "fields.wms"), "<WMSServers><Server Url=""" & Url & """ Layer=""fields"" CRS=""EPSG:32614"" /></WMSServers>")
            Tree.LoadTreeView(DataFolder)
            Dim View As TreeView = Part(Of TreeView)(Tree, "TreeView1")
            ' The shapefile is ticked first, which scales the map to the fields before the web map
            ' is ticked.
            View.Nodes.Cast(Of TreeNode).Single(Function(N) N.Text = "fields.shp").Checked = True

            View.Nodes.Cast(Of TreeNode).Single(Function(N) N.Text = "fields.wms").Checked = True

            ' The basemap can arrive after the tick returns, so messages are pumped for up to 30
            ' seconds until a raster tagged BasemapLayer appears.
            Dim Until As Date = Now.AddSeconds(30)
            While Not Map.GetTagRasterList.Contains("BasemapLayer") AndAlso Now < Until
                Application.DoEvents()
            End While
        End Using
        ' The basemap layer is named by the .wms file's path.
        Assert.Equal(DataFolder & "\fields.wms", Map.GetAccessToRasterByTag("BasemapLayer").LayerName)
    End Sub

    <Fact>
    Public Sub TheLayerToolBarRemovesTheActiveLayer()
        Map.LoadSHP(ShpFile)
        Map.LoadGeoTIFWithGDAL(TifFile)
        Map.ActiveLayer = ShpFile
        Dim Removed As String = Nothing
        ' Records the name the map reports when it removes a layer.
        AddHandler Map.LayerRemoved, Sub(Name) Removed = Name

        ' The button removes the active layer, the shapefile; the GeoTIFF stays.
        Part(Of ToolStrip)(LayerBar, "tsLayer").Items("tsbRemoveLayer").PerformClick()

        Assert.Equal(ShpFile, Removed)
        Assert.Empty(Map.GetDrawingLayerList())
        Assert.NotNull(Map.GetAccessToRaster(TifFile))
    End Sub

    <Fact>
    Public Sub TheWebMapExtractButtonsDoNothingWhileNoRasterIsTheBasemap()
        Map.LoadGeoTIFWithGDAL(TifFile)
        Dim Extract As ToolStripDropDownButton = CType(Part(Of ToolStrip)(LayerBar, "tsWMS").Items("ToolStripMBImageAndVegIndex"), ToolStripDropDownButton)

        ' No raster is the basemap, so none of these extracts may add a layer.
        For Each Button As ToolStripItem In Extract.DropDownItems
            Button.PerformClick()
        Next
        ' The data tree's menu entries for the same extracts.
        For Each Name As String In {"RGBTifWithVISVI", "RGBTifWithRedBand", "NRGTifWithNIRBand", "NRGTif", "NRGTifWithNDVIR", "NRGTifWithGreenNDVI"}
            ' Each name gets ToolStripMenuItem appended, e.g. NRGTif becomes
            ' NRGTifToolStripMenuItem.
            CType(Member(Tree, Name & "ToolStripMenuItem"), ToolStripMenuItem).PerformClick()
        Next

        ' Only the GeoTIFF remains on the map.
        Assert.Equal({TifFile}, Map.GetDataRasterList().Concat(Map.GetDisplayRasterList()))
    End Sub

    <Fact>
    Public Sub TheLayerToolBarShowsTheActiveLayersTable()
        Map.LoadSHP(ShpFile)
        Map.ActiveLayer = ShpFile

        Part(Of ToolStrip)(LayerBar, "tsDrawing").Items("tsbShowTable").PerformClick()

        ' The table form is owned by the host form, so it is found among OwnedForms; Single fails
        ' on none or several.
        Dim Table As frmDBEdit = Host.OwnedForms.OfType(Of frmDBEdit).Single
        Assert.True(Table.Visible)
        Dim Rows As DataGridViewRowCollection = Part(Of DataGridView)(Table, "DataGridView1").Rows
        ' The rows hold the fields' names in the order the shapefile stores them.
        Assert.Equal({"North", "South"}, Rows.Cast(Of DataGridViewRow).Select(Function(R) CStr(R.Cells("Name").Value)).ToArray)
        Table.Close()
    End Sub

    <Fact>
    Public Sub TheAttributeGridShowsNoAreaTotalForALineLayerAfterAPolygonLayer()
        Dim Csv As String = Path.Combine(TempFolder, "lanes.csv")
        File.WriteAllText(Csv, "WKT,Name" & vbLf & """LINESTRING(500050 4000050,500350 4000050)"",Lane" & vbLf)
        RunGdal("ogr2ogr", "-q -f ""ESRI Shapefile"" -a_srs EPSG:32614 -oo GEOM_POSSIBLE_NAMES=WKT -oo KEEP_GEOM_COLUMNS=NO """ & Path.Combine(DataFolder, "lanes.shp") & """ """ & Csv & """")
        Map.LoadSHP(ShpFile)
        Map.LoadSHP(DataFolder & "\lanes.shp")
        Dim Grid As New ucDBEdit With {.Dock = DockStyle.Bottom, .BoundMap = Map}
        Host.Controls.Add(Grid)
        Dim Table As DataGridView = Part(Of DataGridView)(Grid, "DataGridView1")
        ' A click on the GKT_Length header, as the user gives it.
        Dim ClickLength As Action = Sub() GetType(DataGridView).GetMethod("OnColumnHeaderMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Table, {New DataGridViewCellMouseEventArgs(Table.Columns("GKT_Length").Index, -1, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))})

        Grid.BoundLayer = ShpFile
        ' ClickLength reads GKT_Length's index at each call and gives row index -1 for the header,
        ' so after rebinding it clicks the line layer's own column.
        ClickLength()
        Assert.Equal("Total Area:", Part(Of Label)(Grid, "lblGISStat").Text)
        ' Rebound to the line layer; its total label must not keep the polygon layer's area total.
        Grid.BoundLayer = DataFolder & "\lanes.shp"
        ClickLength()

        Assert.Equal("", Part(Of Label)(Grid, "lblGISTot").Text)
    End Sub

    <Fact>
    Public Sub TheLayerToolBarOffersDrawingOnAShapefileAfterALogLayer()
        ' A copy of the fields taken as a GKT log layer, which has no draw button.
        Dim LogFile As String = DataFolder & "\track.shp"
        ' The .shp is copied with its companion files under the new name.
        Map.CopySHPFileSet(ShpFile, LogFile)
        Map.LoadSHP(ShpFile)
        Map.LoadSHP(LogFile)
        ' Set after loading, so it replaces the source the loader gave the copy.
        Map.GetAccessToDrawing(LogFile).LayerSource = Structures.LayerSource.GKT_LOG
        Dim DrawObject As ToolStripItem = Part(Of ToolStrip)(LayerBar, "tsDrawing").Items("tsbDrawObject")
        Map.ActiveLayer = LogFile
        ' With the log layer active, the draw button is hidden.
        Assert.False(DrawObject.Available)

        Map.ActiveLayer = ShpFile

        ' With a plain shapefile active again, the draw button returns.
        Assert.True(DrawObject.Available)
    End Sub

    <Fact>
    Public Sub CancellingSaveAsOfATableLayerKeepsItTheActiveLayer()
        Dim Csv As String = Path.Combine(TempFolder, "points.csv")
        File.WriteAllText(Csv, "EAST,NORTH" & vbLf & "500100,4000100" & vbLf)
        Dim DbfFile As String = DataFolder & "\points.dbf"
        ' AUTODETECT_TYPE makes EAST and NORTH numeric columns.
        RunGdal("ogr2ogr", "-q -f ""ESRI Shapefile"" -oo AUTODETECT_TYPE=YES """ & Path.Combine(DataFolder, "points.dbf") & """ """ & Csv & """")
        ' Points are built from the table's columns.
        Map.LoadDBFFileAsPoints(DbfFile)
        Map.ActiveLayer = DbfFile
        ' The save dialog is closed as a user cancels it.
        Dim Cancel As EventHandler = Sub(s, e) Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.GetType.Name = "DialogForm")?.Close()
        ' Each idle pass closes any visible DialogForm, the save dialog, so Save As returns as if
        ' the user had cancelled.
        AddHandler Application.Idle, Cancel

        Part(Of ToolStrip)(LayerBar, "tsLayer").Items("tsbSaveAs").PerformClick()

        ' Removed, so the handler cannot close dialogs in later tests.
        RemoveHandler Application.Idle, Cancel
        ' After the cancel, the table is still the active layer.
        Assert.Equal(DbfFile, Map.ActiveLayer)
    End Sub

    <Fact>
    Public Sub TheShapefileSetIsNotCopiedRenamedOrMovedFromAMissingSource()
        Dim Missing As String = Path.Combine(DataFolder, "gone.shp"), Dest As String = Path.Combine(TempFolder, "dest.shp")

        ' Each of the three returns False when the source is missing.
        Assert.False(Map.CopySHPFileSet(Missing, Dest))
        Assert.False(Map.RenameSHPFileSet(Missing, Dest))
        Assert.False(Map.MoveSHPFileSet(Missing, Dest))
        ' With a real source the copy succeeds and brings the .dbf along.
        Assert.True(Map.CopySHPFileSet(Path.Combine(DataFolder, "fields.shp"), Dest))
        Assert.True(File.Exists(Path.ChangeExtension(Dest, ".dbf")))
    End Sub

    <Fact>
    Public Sub AMovedDbfFileSetTakesItsValueAttributeFileAlong()
        Dim Dbf As String = Path.Combine(TempFolder, "yield.dbf"), Dest As String = Path.Combine(DataFolder, "yield.dbf")
        ' Empty files suffice; only the names matter here.
        File.WriteAllText(Dbf, "")
        File.WriteAllText(Path.ChangeExtension(Dbf, ".GKT_VAF"), "")

        ' The .dbf is moved together with its same-named .GKT_VAF.
        Map.MoveDBFFileSet(Dbf, Dest)

        Assert.True(File.Exists(Path.ChangeExtension(Dest, ".GKT_VAF")))
    End Sub

    ' Drops Node on Target (Nothing: the tree's empty lower edge) as a left (move) or right (copy) drag gives it.
    Private Shared Sub DropOnTree(ByVal View As TreeView, ByVal Node As TreeNode, ByVal Target As TreeNode, ByVal Effect As DragDropEffects)
        ' DragEventArgs takes screen coordinates, so the point in the view is converted: 5 pixels
        ' in from the node's corner, or 5 above the bottom for the empty edge.
        Dim At As Point = View.PointToScreen(If(Target Is Nothing, New Point(5, View.ClientSize.Height - 5), Target.Bounds.Location + New Size(5, 5)))
        ' OnDragDrop is protected, so it is invoked through reflection; the DataObject carries the
        ' dragged node, and the effect, given as both allowed and chosen, picks copy or move.
        GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(View, {New DragEventArgs(New DataObject(Node), 0, At.X, At.Y, Effect, Effect)})
    End Sub

    <Fact>
    Public Sub AFileOrFolderCopiedInTheDataTreeLandsUnderItsNameOnAFolderOrOnTheEmptySpace()
        Directory.CreateDirectory(Path.Combine(DataFolder, "archive"))
        Directory.CreateDirectory(Path.Combine(DataFolder, "sub"))
        File.WriteAllText(Path.Combine(DataFolder, "sub", "yield.csv"), "X,Y" & vbLf & "1,2" & vbLf)
        Tree.LoadTreeView(DataFolder)
        Dim View As TreeView = Part(Of TreeView)(Tree, "TreeView1")
        Dim Folder As Func(Of String, TreeNode) = Function(Name) View.Nodes.Cast(Of TreeNode).Single(Function(N) N.Text = Name)
        ' Expanded, so the folder's child nodes exist.
        Folder("sub").Expand()
        Dim Csv As TreeNode = Folder("sub").Nodes.Cast(Of TreeNode).Single(Function(N) N.Text = "yield.csv")

        ' Dropped onto the archive folder, the file lands there under its own name.
        DropOnTree(View, Csv, Folder("archive"), DragDropEffects.Copy)
        ' Dropped onto empty space, the file lands in the tree's start folder.
        DropOnTree(View, Csv, Nothing, DragDropEffects.Copy)
        ' A folder dropped on archive is copied whole, with its file.
        DropOnTree(View, Folder("sub"), Folder("archive"), DragDropEffects.Copy)

        Assert.True(File.Exists(Path.Combine(DataFolder, "archive", "yield.csv")))
        Assert.True(File.Exists(Path.Combine(DataFolder, "yield.csv")))
        ' The tree lists the copy at its top level.
        Assert.Contains("yield.csv", View.Nodes.Cast(Of TreeNode).Select(Function(N) N.Text))
        ' A folder copy leaves the folder where it was.
        Assert.True(File.Exists(Path.Combine(DataFolder, "sub", "yield.csv")))
        ' The folder's copy sits under archive with its own name, sub.
        Assert.True(File.Exists(Path.Combine(DataFolder, "archive", "sub", "yield.csv")))
    End Sub

    <Fact>
    Public Sub UnloadingAFolderKeepsTheLayersOfASiblingFolderWhoseNameItBegins()
        ' The sibling folder's path begins with DataFolder's text but does not lie inside it.
        Dim Sibling As String = DataFolder & "2\fields.shp"
        Directory.CreateDirectory(DataFolder & "2")
        Map.CopySHPFileSet(ShpFile, Sibling)
        Map.LoadSHP(ShpFile)
        Map.LoadSHP(Sibling)

        ' Unloads the layers whose files lie in DataFolder.
        Map.UnloadAllFilesLoadedFromPath(DataFolder)

        ' The sibling's layer alone remains.
        Assert.Equal({Sibling}, Map.GetDrawingLayerList())
    End Sub

    <Fact>
    Public Sub AResizedScaledMapShowsTheLicenceMessageAndRedrawsOnZoomExtents()
        Map.LoadSHP(ShpFile)
        Map.ScaleToExtents()
        ' Drawn once at the view's size before the resize.
        Map.DrawMap()
        Dim Picture As PictureBox = Part(Of PictureBox)(Map, "MapPicture")
        ' The licence message is closed from the message loop, which repaints the map meanwhile.
        Assert.Equal({"Incorrect Control Licence"}, Answered(Sub() Tree.Width = 100))
        ' The map paints again (a disposed image would throw here), and Zoom Extents redraws it at its new size.
        Picture.DrawToBitmap(New Bitmap(Picture.Width, Picture.Height), Picture.ClientRectangle)
        ' The Zoom Extents button of the host's one map toolbar.
        Part(Of ToolStrip)(Host.Controls.OfType(Of ucMapToolBar).Single, "ToolStrip1").Items("ToolStripZoomExtents").PerformClick()
        Assert.True(Map.IsMapScaled)
        ' The map image is remade at the picture's new size.
        Assert.Equal(Picture.Size, Picture.Image.Size)
    End Sub

    <Fact>
    Public Sub ChoosingAFieldWritesItsFieldInfoWithTheBoundary()
        ' The chooser reads a base, client, farm and field folder tree; here there is one of each.
        Dim FieldFolder As String = Path.Combine(TempFolder, "base", "Client1", "Farm1", "Field1")
        Directory.CreateDirectory(FieldFolder)
        ' The field's boundary is a copy of the fields shapefile, two polygons.
        RunGdal("ogr2ogr", "-q """ & Path.Combine(FieldFolder, "Boundary.shp") & """ """ & Path.Combine(DataFolder, "fields.shp") & """")
        Dim Chooser As New ucClientFarmField With {.Dock = DockStyle.Top, .BoundMap = Map, .BaseFolder = Path.Combine(TempFolder, "base") & "\"}
        Host.Controls.Add(Chooser)

        ' With a single farm and field under the client, choosing the client ends on Field1.
        Chooser.LoadClientCombo()
        Part(Of ComboBox)(Chooser, "cmbClient").SelectedIndex = 0

        Assert.Equal("Field1", Chooser.FieldInfoDoc.FieldName)
        ' FieldInfo.xml is read back from the field folder, apart from the chooser's own document.
        Dim Saved As RalbeFen.FieldInfo = New RalbeFen.FieldInfo().ReadFromFile(Path.Combine(FieldFolder, "FieldInfo.xml"))
        Assert.Equal({"Client1", "Farm1", "Field1"}, {Saved.GrowerName, Saved.FarmName, Saved.FieldName})
        ' The GUID saved in the file matches the one in the chooser's document.
        Assert.Equal(Chooser.FieldInfoDoc.FieldGUID, Saved.FieldGUID)
        ' Both boundary polygons are stored.
        Assert.Equal(2, Saved.BoundaryPolygons.Count)
    End Sub

    <Fact>
    Public Sub TheBoundaryChooserReadsTheFieldInfoOfTheChosenField()
        Dim FieldFolder As String = Path.Combine(TempFolder, "base", "Client1", "Farm1", "Field1")
        Directory.CreateDirectory(FieldFolder)
        Map.LoadSHP(ShpFile)
        ' The written document holds the map's two polygons and a known GUID.
        Dim Written As New RalbeFen.FieldInfo With {.FieldName = "Field1", .FieldGUID = Guid.NewGuid, .BoundaryPolygons = Map.GetAccessToDrawing(ShpFile).Cast(Of GK_Polygon).ToList}
        Written.SaveToFile(Path.Combine(FieldFolder, "FieldInfo.xml"))
        Dim Chooser As New ucClientFarmFieldBdy With {.Dock = DockStyle.Top, .BoundMap = Map, .BaseFolder = Path.Combine(TempFolder, "base") & "\"}
        Host.Controls.Add(Chooser)

        Chooser.LoadClientCombo()
        Part(Of ComboBox)(Chooser, "cmbClient").SelectedIndex = 0

        Assert.Equal("Field1", Chooser.FieldInfoDoc.FieldName)
        ' The chooser's document is the file that was written: the GUID matches.
        Assert.Equal(Written.FieldGUID, Chooser.FieldInfoDoc.FieldGUID)
        Assert.Equal(2, Chooser.FieldInfoDoc.BoundaryPolygons.Count)
    End Sub

    <Fact>
    Public Sub TheBoundaryChoosersAllFieldsEntryWritesNoFieldInfoInTheFarmFolder()
        Dim FarmFolder As String = Path.Combine(TempFolder, "base", "Client1", "Farm1")
        Directory.CreateDirectory(Path.Combine(FarmFolder, "Field1"))
        Dim Chooser As New ucClientFarmFieldBdy With {.Dock = DockStyle.Top, .BoundMap = Map, .BaseFolder = Path.Combine(TempFolder, "base") & "\"}
        Host.Controls.Add(Chooser)
        Chooser.LoadClientCombo()
        Part(Of ComboBox)(Chooser, "cmbClient").SelectedIndex = 0

        Dim Fields As ComboBox = Part(Of ComboBox)(Chooser, "cmbField")
        ' The all-fields entry is found by its text.
        Fields.SelectedIndex = Fields.Items.IndexOf("Z All Fields")

        ' Choosing it writes no FieldInfo.xml at the farm level.
        Assert.False(File.Exists(Path.Combine(FarmFolder, "FieldInfo.xml")))
    End Sub

    <Fact>
    Public Sub TheLayerToolBarsAutoZoneButtonShowsForAnImageAndSavesItsZoneGrid()
        ' A three-band image of the grid.
        RunGdal("gdal_translate", "-q -b 1 -b 1 -b 1 -co PHOTOMETRIC=RGB """ & Path.Combine(DataFolder, "elevation.tif") & """ """ & Path.Combine(DataFolder, "photo.tif") & """")
        ' Reloaded, so the tree lists photo.tif.
        Tree.LoadTreeView(DataFolder)
        ' Its bands named in its world file (near infrared, red, green), ticked in the tree.
        Call (New WorldFileSubs).CreateWorldFile24(Path.Combine(DataFolder, "photo.tfw"), 4000400, 500000, 10, 10, {1, 2, 3}, {"NIR", "RED", "GREEN"})
        ' Ticking the node loads the image after its world file names its bands.
        Part(Of TreeView)(Tree, "TreeView1").Nodes.Cast(Of TreeNode).Single(Function(N) N.Text = "photo.tif").Checked = True

        Dim AutoZone As ToolStripItem = Part(Of ToolStrip)(LayerBar, "tsRGBImage").Items("tsbAutoZone")
        ' The button is available for the ticked image.
        Assert.True(AutoZone.Available)
        ' The zone grid is saved in the map's field folder, set here to the data folder.
        Map.FieldFolder = DataFolder
        AutoZone.PerformClick()
        ' The zone grid of the view is extracted at 3 m and saved in the field folder.
        Assert.Equal(Structures.ImageExtractionType.AUTOZONE, Map.ImageExtractionType)
        ' The grid is named from the image, photo_AutoZone.grd, beside it.
        Dim Zones As GK_RasterLayer = Map.GetAccessToRaster(DataFolder & "\photo_AutoZone.grd")
        Assert.Equal(3.0, Zones.XResolution, 6)
        Assert.True(File.Exists(Path.Combine(DataFolder, "photo_AutoZone.grd")))
    End Sub

    <Fact>
    Public Sub TheLayerToolBarsVisibleIndexOfAnImageMakesNoGridWhenNoPolygonIsSelected()
        ' A three-band image of the grid and a point selected.
        WritePhoto("photo")
        Map.LoadGeoTIFWithGDAL(DataFolder & "\photo.tif")
        ' The drawing layer is made by name, not from a file.
        Map.AddDrawingLayer("post.shp")
        Map.AddPoint("post.shp", 500200, 4000200, Color.Black, Color.Black, 3)
        ' The selection is object 0 of post.shp, a point.
        Map.UpdateSelectedObjects("post.shp", 0, 0)
        Map.FieldFolder = DataFolder
        Map.ActiveLayer = DataFolder & "\photo.tif"

        Dim Messages As List(Of String) = Answered(Sub() CType(Part(Of ToolStrip)(LayerBar, "tsRGBImage").Items("tbbExtractRedNDVI"), ToolStripDropDownButton).DropDownItems("VisibleVIToolStripMenuItem").PerformClick())

        Assert.Equal({"No Polygons Selected"}, Messages)
        ' No grid is added; the image is the only raster.
        Assert.Equal({DataFolder & "\photo.tif"}, Map.GetDataRasterList().Concat(Map.GetDisplayRasterList()))
    End Sub

    <Fact>
    Public Sub ReprojectingAThreeBandImageAddsItUnderTheMapZone()
        WritePhoto("rgb")
        Map.LoadGeoTIFWithGDAL(DataFolder & "\rgb.tif")
        ' The tree's Re-Project entry hands on a clone of the loaded image.
        Answered(Sub() Tree.ReprojectRaster(13, CType(Map.GetAccessToRaster(DataFolder & "\rgb.tif").Clone, GK_RasterLayer)))
        ' The reprojected image is added under its new name, which carries the map's zone as _Z14.
        Assert.Equal({DataFolder & "\rgb_Z14-123.TIF"}, Map.GetDataRasterList().Concat(Map.GetDisplayRasterList()))
    End Sub

    <Fact>
    Public Sub TheFieldOptionButtonsKeepTheBoundaryBackgroundAndDefaultViewOfTheField()
        Dim FieldFolder As String = Path.Combine(TempFolder, "base", "Client1", "Farm1", "Field1")
        Directory.CreateDirectory(FieldFolder)
        ' The field options toolbar is shown.
        Dim Chooser As New ucClientFarmField With {.Dock = DockStyle.Top, .BoundMap = Map, .BaseFolder = Path.Combine(TempFolder, "base") & "\", .FieldOptionsToolBarVisible = True}
        Host.Controls.Add(Chooser)
        Chooser.LoadClientCombo()
        Part(Of ComboBox)(Chooser, "cmbClient").SelectedIndex = 0
        Dim Buttons As ToolStripItemCollection = Part(Of ToolStrip)(Chooser, "ToolStripFieldOptions").Items
        Map.LoadSHP(ShpFile)
        Map.LoadGeoTIFWithGDAL(TifFile)
        Map.ScaleToExtents()

        ' Both polygons of the fields are selected.
        Map.SelectedObjectsAddAllFromLayer(ShpFile)
        ' The selected polygons become the field's boundary.
        Buttons("tsbSetActiveBoundary").PerformClick()
        Map.ActiveLayer = TifFile
        ' With the GeoTIFF active, it becomes the background image.
        Buttons("tsbSetBackgroundImage").PerformClick()
        ' The loaded layers and the view are saved as the field's default.
        Buttons("tsbSaveDefaultView").PerformClick()

        ' Choosing the field again reads what the buttons wrote.
        Dim Again As New ucClientFarmField With {.BoundMap = Map, .BaseFolder = Chooser.BaseFolder}
        ' A second chooser reads the field again from disk.
        Host.Controls.Add(Again)
        Again.LoadClientCombo()
        Part(Of ComboBox)(Again, "cmbClient").SelectedIndex = 0
        Dim Saved As RalbeFen.FieldInfo = Again.FieldInfoDoc
        Assert.Equal("Field1", Saved.FieldName)
        Assert.Equal(2, Saved.BoundaryPolygons.Count)
        ' The background's north west corner and cell size are the GeoTIFF's: (500000, 4000400)
        ' and 10 m.
        Assert.Equal({500000.0, 4000400.0, 10.0, 10.0}, {Saved.ExtNAIPNWX, Saved.ExtNAIPNWY, Saved.ExtNAIPResX, Saved.ExtNAIPResY})
        ' The default layers are listed in load order.
        Assert.Equal({ShpFile, TifFile}, Saved.DefaultLayerList)

        ' The default view loads the layers again (its view stays behind the licence check).
        Map.RemoveLayer(ShpFile)
        ' Both are removed, so the default view must bring them back.
        Map.RemoveLayer(TifFile)
        Assert.Equal({"Incorrect Control Licence"}, Answered(Sub() Buttons("tsbLoadDefaultView").PerformClick()))
        Assert.Equal({ShpFile}, Map.GetDrawingLayerList())
        Assert.NotNull(Map.GetAccessToRaster(TifFile))
        ' A file of thematic ranges in the layout's place is refused.
        Map.SaveThematicRangeToFile(Path.Combine(FieldFolder, "DefaultView.GKT_MAP"), New ThematicRanges)
        ' The layout file's place now holds a thematic range file instead.
        Assert.Equal({"Error Loading Layout"}, Answered(Sub() Buttons("tsbLoadDefaultView").PerformClick()))
    End Sub

    <Fact>
    Public Sub TheStatusBarShowsTheCursorCoordinatesAndTheCircleRadius()
        Map.LoadSHP(ShpFile)
        Map.ScaleToExtents()
        Map.DrawMap()
        Map.LinearMeasure = UOM.LinearMeasureUnit.Meter
        ' The draw parameters from the draw above give the expected figures.
        Dim DP As drawParameters = Map.DrawParam
        ' Expected coordinates at pixel (100, 80), counted from the view's left and top edges.
        Dim Easting As Double = DP.grScaleLeft + 100 / DP.MetersPerGraphicsPixX
        Dim Northing As Double = DP.grScaleTop - 80 / DP.MetersPerGraphicsPixY

        Mouse("OnMouseMove", 100, 80)

        ' "#,###,###.00" groups thousands and keeps two decimals, e.g. 4000123.4 becomes
        ' "4,000,123.40".
        Assert.Equal("N: " & Format(Northing, "#,###,###.00"), StatusText("ToolStripStatusLabel1"))
        Assert.Equal("E: " & Format(Easting, "#,###,###.00"), StatusText("ToolStripStatusLabel2"))
        ' Each figure fits on its label's one line.
        For Each Label As ToolStripItem In {"ToolStripStatusLabel1", "ToolStripStatusLabel2"}.Select(Function(N) Part(Of StatusStrip)(StatusBar, "StatusStrip1").Items(N))
            ' MeasureText gives the text's width in the label's font, which must not exceed the
            ' label's width.
            Assert.InRange(TextRenderer.MeasureText(Label.Text, Label.Font).Width, 0, Label.Width)
        Next

        ' The circle tool of the layer toolbar (shown for the polygon layer): press at the centre,
        ' move 60 pixels right.
        Map.ActiveLayer = ShpFile
        ' The circle tool sits on the drawing strip.
        Part(Of ToolStrip)(LayerBar, "tsDrawing").Items("tsbDrawCircle").PerformClick()
        Mouse("OnMouseDown", 100, 80)
        Mouse("OnMouseMove", 160, 80)

        ' A move of 60 pixels gives the radius, in metres since LinearMeasure is Meter.
        Dim Radius As Double = 60 / DP.MetersPerGraphicsPixX
        ' "##,###,##0.0" keeps one decimal and a leading zero.
        Assert.Equal("Radius:" & Format(Radius, "##,###,##0.0") & " " & UOM.LinearMeasureUnit.Meter.ToString, StatusText("ToolStripStatusLabel5"))
    End Sub

    ' The new tree in the old one's place; it names a file by its start folder and the node's path.
    Private Function NewTreeInTheOldOnesPlace() As UcNewDataTree
        ' The old tree is taken off the form and unbound, so it no longer acts on the map.
        Host.Controls.Remove(Tree)
        Tree.DestMapControl = Nothing
        Dim NewTree As New UcNewDataTree With {.Dock = DockStyle.Left, .DestMapControl = Map}
        Host.Controls.Add(NewTree)
        ' The start path ends with "/", so files are named like DataFolder & "/fields.shp".
        NewTree.TreeStartPath = DataFolder & "/"
        ' UpdateTree lists the start folder.
        NewTree.UpdateTree()
        Return NewTree
    End Function

    <Fact>
    Public Sub TheNewDataTreePlacesAFixedLayoutCsvByItsLongitudeAndLatitude()
        ' One row of the twelve-column layout: longitude, latitude, yield and the other values.
        File.WriteAllText(Path.Combine(DataFolder, "yield.csv"), "-99.0,36.0,150.5,15.2,30,120,20.5,1000,1,A,1000,X" & vbLf)
        Dim NewTree As UcNewDataTree = NewTreeInTheOldOnesPlace()

        ' Ticking loads the CSV as points placed by its first two columns, longitude and latitude.
        Part(Of TreeView)(NewTree, "TreeView1").Nodes.Cast(Of TreeNode).Single(Function(N) N.Text = "yield.csv").Checked = True

        ' 99° W is zone 14's central meridian; 36° N lies about 3985 km north.
        Dim P As Structures.PointZ = Map.GetAccessToDrawing(DataFolder & "/yield.csv")(0).Vertices(0)
        ' The easting must fall within 0.5 m of 500000.
        Assert.Equal(500000.0, P.X, 0)
        Assert.InRange(P.Y, 3980000.0, 3990000.0)
    End Sub

    <Fact>
    Public Sub TheNewDataTreeListsTheFolderOnceAndLoadsTheTickedFiles()
        Dim NewTree As UcNewDataTree = NewTreeInTheOldOnesPlace()
        Dim View As TreeView = Part(Of TreeView)(NewTree, "TreeView1")
        ' The node objects are kept to compare their identity later.
        Dim Listed As TreeNode() = View.Nodes.Cast(Of TreeNode).ToArray

        ' fields.shp is ticked before elevation.tif.
        View.Nodes(1).Checked = True
        View.Nodes(0).Checked = True
        ' The folder watcher's events (the files read, the layer's settings written) come in.
        Dim Until As Date = Now.AddSeconds(2)
        While Now < Until
            Application.DoEvents()
        End While

        ' TreeNode does not override Equals, so the arrays match only when the tree kept the same
        ' nodes instead of listing the folder again.
        Assert.Equal(Listed, View.Nodes.Cast(Of TreeNode).ToArray)
        Assert.Equal({"elevation.tif", "fields.shp"}, Listed.Select(Function(N) N.Text).ToArray)
        ' The layer is named with "/", as the new tree names it.
        Assert.Equal({DataFolder & "/fields.shp"}, Map.GetDrawingLayerList())
        Assert.NotNull(Map.GetAccessToRaster(DataFolder & "/elevation.tif"))
    End Sub

End Class
