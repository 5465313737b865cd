Imports System.IO

''' <summary>
''' The host's part of RalbeFen: a MapDisplayControl with a data tree, the web basemap picker, the
''' layer and map toolbars and the status bar bound to it, GDAL configured once and the map's host
''' settings made. The licence key is not set, so zooming and panning stay behind the map's licence
''' check.
''' Start: MapHost.exe [data folder] [UTM zone]
''' </summary>
Public Class MapHostForm

    Public Shared Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        Dim DataFolder As String = If(args.Length > 0, Path.GetFullPath(args(0)), Environment.CurrentDirectory)
        Dim Zone As Integer = If(args.Length > 1, CInt(args(1)), 14)
        Application.Run(New MapHostForm(DataFolder, Zone))
    End Sub

    Public Sub New(ByVal DataFolder As String, ByVal Zone As Integer)
        ' This call is required by the designer.
        InitializeComponent()

        Dim AppFolder As String = AppDomain.CurrentDomain.BaseDirectory
        ' Once, before the first GeoTIFF is loaded through GDAL.
        GK_GDAL.GdalHelper.Configure(AppFolder)

        ' Settings\ (map units, quick math scripts) lives under the user's application data; the
        ' palettes ship in "Color Tables" beside RalbeFen.dll. Lat/lon data is converted to this
        ' UTM zone. The data folder is the base folder the layer names are read below and the field
        ' folder the toolbar's grids go to; images are extracted to grids of 3 m cells.
        MapDisplayControl1.SettingsFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "MapHost")
        MapDisplayControl1.PalettePath = Path.Combine(AppFolder, "Color Tables")
        MapDisplayControl1.UTMZone = Zone
        MapDisplayControl1.BaseFolder = DataFolder
        MapDisplayControl1.FieldFolder = DataFolder
        MapDisplayControl1.ImageExtractionResolution = 3

        ucDataTree1.DestMapControl = MapDisplayControl1
        ucLayerToolBar1.DestMapControl = MapDisplayControl1
        ucMapToolBar1.DestMapControl = MapDisplayControl1
        ucStatusBar1.BoundMap = MapDisplayControl1

        ' The tree lists the data folder; ticking a file loads it on the map.
        ucDataTree1.TreeStartPath = DataFolder
        ucDataTree1.LoadTreeView(DataFolder)
        ' The basemap picker, bound to the map and the tree before its path is set: setting it gives
        ' the tree its web-map link, which a ticked .wms file loads through. Its WMS entry offers
        ' the .wms files of the data folder.
        ucWebMaps1.DestMapControl = MapDisplayControl1
        ucWebMaps1.BoundDataTree = ucDataTree1
        ucWebMaps1.ImageryPath = DataFolder
        ' The web basemap names its snapshot file after the map's parent's text: the folder's name
        ' stands there, not its path.
        Me.Text = "MapHost - " & Path.GetFileName(DataFolder)
    End Sub

End Class
