Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Text
Imports System.Windows.Forms
Imports Xunit
Imports RalbeFen

''' <summary>
''' The map's readers and writers as the data tree calls them, on a MapDisplayControl hosted on a shown form with no
''' licence key: ARX, world-file bitmaps, CSV and DBF points, NEZ survey text, MidTech job files, GKT yield files,
''' application logs, 16-bit grey GeoTIFFs (built-in reader and GDAL), text PFR logs, the BeeLine, AutoFarm, Veris and
''' SurveyPro imports, the advanced yield text exports, and saving a raster and a shapefile back through the map. Each test makes its small input file itself. Coordinates are UTM zone 14 metres.
''' </summary>
<Collection("RalbeFen map")>
Public Class ReaderJobsTests
    Implements IDisposable

    Private Const NullCell As Single = 1.70141E+38F
    Private ReadOnly TempFolder As String = Path.Combine(Path.GetTempPath(), "ReaderJobsTests_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Host As Form
    Private ReadOnly Map As MapDisplayControl
    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly IdleHandler As EventHandler

    Public Sub New()
        Directory.CreateDirectory(TempFolder)
        CommonFunctions.mUTMZone = 14
        CommonFunctions.UOMConvert = New UOM
        CommonFunctions.mDefBackColor = Color.White
        Host = New Form With {.ClientSize = New Size(400, 300), .ShowInTaskbar = False}
        Map = New MapDisplayControl With {.Dock = DockStyle.Fill}
        Host.Controls.Add(Map)
        Map.PalettePath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Color Tables")
        Map.DefaultColorTable = "Rainbow.COL_TAB"
        Map.UTMZone = 14
        Host.Show()
        Application.DoEvents()
        ' A message box the map shows is noted (Mono keeps its text in msgbox_text) and closed, as a user would.
        IdleHandler = Sub(s, e)
                          For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
                              If f.Visible AndAlso f.GetType.Name = "MessageBoxForm" Then
                                  Dim Field As Reflection.FieldInfo = f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                  Messages.Add(If(Field Is Nothing, f.Text, CStr(Field.GetValue(f))))
                                  f.Close()
                              End If
                          Next
                      End Sub
        AddHandler Application.Idle, IdleHandler
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler Application.Idle, IdleHandler
        Host.Close()
        Host.Dispose()
        Try
            Directory.Delete(TempFolder, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Function TempFile(ByVal Name As String) As String
        Return Path.Combine(TempFolder, Name)
    End Function

    Private Shared Function Utm(ByVal Lon As Double, ByVal Lat As Double) As Double()
        CommonFunctions.ConvertGeotoUTM(Lon, Lat, 14)
        Return {Lon, Lat}
    End Function

    ' The value the map reports at a world point of a raster layer.
    Private Function ValueAt(ByVal Layer As String, ByVal X As Double, ByVal Y As Double) As Single
        Dim Name As String = Nothing, Units As String = Nothing, Bands As Single() = Nothing
        Return Map.GetAccessToRaster(Layer).GetRasterValue(X, Y, Name, Units, PixelFormat.Undefined, Bands)
    End Function

    ' Ticks a file of the temp folder in a data tree bound to the map, as a user does; the tree names the layer
    ' by its start folder, a backslash and the file.
    Private Function Tick(ByVal Name As String) As String
        Dim Tree As New ucDataTree With {.Dock = DockStyle.Left}
        Host.Controls.Add(Tree)
        Tree.DestMapControl = Map
        Tree.TreeStartPath = TempFolder
        Tree.LoadTreeView(TempFolder)
        CType(Tree.Controls.Find("TreeView1", True).Single, TreeView).Nodes.Cast(Of TreeNode).Single(Function(N) N.Text = Name).Checked = True
        Return TempFolder & "\" & Name
    End Function

    <Fact>
    Public Sub ArxRateMapLoadsOneValueLayerPerChannel()
        ' One channel of 3 x 2 cells of 10 m from (500000, 4000020); cell indexes 0, 1, 2 hold the rates 10, 20, 30.
        Dim ArxFile As String = TempFile("rates.ARX")
        Using MS As New MemoryStream, BW As New BinaryWriter(MS)
            BW.Write(CShort(1)) : BW.Write(CByte(0)) : BW.Write(CByte(1)) : BW.Write(32614) : BW.Write(CByte(1)) : BW.Write(13)
            Dim Offsets As Long = MS.Position + 1
            BW.Write(CByte(1)) : BW.Write(0) : BW.Write(0) : BW.Write(0)
            BW.Write(15.0) : BW.Write(1) : BW.Write(4000020.0) : BW.Write(500000.0) : BW.Write(3) : BW.Write(2) : BW.Write(10.0) : BW.Write(10.0)
            BW.Write(CByte(5)) : BW.Write(Encoding.ASCII.GetBytes("RATE")) : BW.Write(CByte(0))
            BW.Write(CByte(6)) : BW.Write(Encoding.ASCII.GetBytes("lb/ac")) : BW.Write(CByte(0))
            Dim ColTab As Integer = CInt(MS.Position)
            For i As Integer = 0 To 254
                BW.Write(New Byte() {CByte(i), CByte(255 - i), 0})
            Next
            Dim Rates As Integer = CInt(MS.Position)
            For i As Integer = 0 To 254
                BW.Write(If(i < 3, (i + 1) * 10.0, 0.0))
            Next
            Dim Bits As Integer = CInt(MS.Position)
            BW.Write(New Byte() {0, 1, 2, 2, 0, 0})
            MS.Position = Offsets
            BW.Write(ColTab) : BW.Write(Rates) : BW.Write(Bits)
            File.WriteAllBytes(ArxFile, MS.ToArray)
        End Using

        Map.Load_ARX(ArxFile)

        Dim Layer As String = ArxFile & "-RATE"
        Dim Ras As GK_RasterLayer = Map.GetAccessToRaster(Layer)
        Assert.Equal(Structures.LayerSource.ARXFile, Ras.RasterSource)
        Assert.Equal({500000.0, 4000020.0, 500030.0, 4000000.0}, {Ras.UpperLeftX, Ras.UpperLeftY, Ras.LowerRightX, Ras.LowerRightY})
        Assert.Equal(10.0, Ras.MinValue)
        Assert.Equal(30.0, Ras.MaxValue)
        Assert.Equal("lb/ac", Ras.Units)
        Assert.Equal(20.0F, ValueAt(Layer, 500015, 4000015))
        Assert.Equal(30.0F, ValueAt(Layer, 500005, 4000005))
    End Sub

    <Fact>
    Public Sub WorldFileBitmapLoadsAsValueRasterAtItsWorldFilePlace()
        ' 4 x 2 grey indexes; the .bpw maps index 0..254 onto 100..354 and puts the corner at (500000, 4000020).
        Dim BmpFile As String = TempFile("soil.bmp")
        Using Bmp As New Bitmap(4, 2, PixelFormat.Format8bppIndexed)
            Dim Data As BitmapData = Bmp.LockBits(New Rectangle(0, 0, 4, 2), ImageLockMode.WriteOnly, PixelFormat.Format8bppIndexed)
            Runtime.InteropServices.Marshal.Copy(New Byte() {0, 10, 20, 30}, 0, Data.Scan0, 4)
            Runtime.InteropServices.Marshal.Copy(New Byte() {40, 50, 60, 255}, 0, Data.Scan0 + Data.Stride, 4)
            Bmp.UnlockBits(Data)
            Bmp.Save(BmpFile, ImageFormat.Bmp)
        End Using
        Call (New WorldFileSubs).CreateWorldFile(Path.ChangeExtension(BmpFile, ".bpw"), 4000020, 500000, 10, 10, 100, 354, "ppm", 1)

        Map.LoadGeoBMP(BmpFile)

        Assert.Empty(Messages)
        Dim Ras As GK_RasterLayer = Map.GetAccessToRaster(BmpFile)
        Assert.Equal(Structures.LayerSource.BMPFile, Ras.RasterSource)
        Assert.Equal({500000.0, 4000020.0, 500040.0, 4000000.0}, {Ras.UpperLeftX, Ras.UpperLeftY, Ras.LowerRightX, Ras.LowerRightY})
        Assert.Equal({500020.0, 4000010.0}, {Ras.CenterX, Ras.CenterY})
        Assert.Equal("ppm", Ras.Units)
        Assert.Equal(120.0F, ValueAt(BmpFile, 500025, 4000015))
        Assert.Equal(150.0F, ValueAt(BmpFile, 500015, 4000005))
        Assert.Equal(NullCell, ValueAt(BmpFile, 500035, 4000005))

        ' A palette change saved back lands in the file itself.
        Dim Pal As ColorPalette = Ras.emBitmap.Palette
        Pal.Entries(10) = Color.Red
        Ras.emBitmap.Palette = Pal
        Ras.SaveBitmapChangesToFile(BmpFile, Ras.RasterSource)
        Using Back As New Bitmap(New MemoryStream(File.ReadAllBytes(BmpFile)))
            Assert.Equal(Color.Red.ToArgb(), Back.GetPixel(1, 0).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub CsvPointsInDegreesLoadInUtmWithTheirColumnsAndAYieldTheme()
        Dim CsvFile As String = TempFile("harvest.csv")
        File.WriteAllText(CsvFile, "Lon,Lat,Yield,Name" & vbLf & "-97.5,35.2,150.5,""A""" & vbLf & vbLf & "-97.499,35.201,160,""B""" & vbLf)
        Dim Types As Type() = {GetType(Double), GetType(Double), GetType(Single), GetType(String)}

        ' As a host calls it, with no .GKT_VAF beside the file.
        Map.LoadCSVFileAsPoints(CsvFile, {"Lon", "Lat", "Yield", "Name"}, Types, {8, 8, 1, 0}, 0, 1, 2, True)

        Dim Layer As GK_DrawingLayer = Map.GetAccessToDrawing(CsvFile)
        Assert.Equal(2, Layer.Count)
        Assert.Equal(Utm(-97.499, 35.201), {Layer(1).Vertices(0).X, Layer(1).Vertices(0).Y})
        Assert.Equal(150.5F, Layer.LayerDataTable.Rows(0)("Yield"))
        Assert.Equal("B", Layer.LayerDataTable.Rows(1)("Name"))
        Assert.Equal(2, Layer.LayerDataTable.Rows(1)("GKT_IDX"))
        ' With no sidecar the layer's style is written: themed by Yield.
        Dim Vaf As New DrawingAttributes
        Vaf.GetFromFile(Path.ChangeExtension(CsvFile, ".GKT_VAF"))
        Assert.True(Vaf.DrawThematic)
        Assert.Equal("Yield", Vaf.ThematicColumn)

        ' Removed and ticked in the data tree, it loads again by the columns that style names.
        Map.RemoveLayer(CsvFile)
        Assert.Equal(2, Map.GetAccessToDrawing(Tick("harvest.csv")).Count)
    End Sub

    <Fact>
    Public Sub DbfTableWithLatLonColumnsLoadsAsUtmPoints()
        Dim DbfFile As String = TempFile("samples.dbf")
        Dim Table As New DataTable("samples")
        Table.Columns.Add(New DataColumn("SAMPLE", GetType(String)) With {.MaxLength = 8})
        Table.Columns.Add("LAT", GetType(Double))
        Table.Columns.Add("LON", GetType(Double))
        Table.Rows.Add("S1", 35.2, -97.5)
        Table.Rows.Add("S2", 35.21, -97.49)
        Assert.True((New dBaseIV).SaveDataTableToDBaseIV(DbfFile, Table, True))

        Dim Layer As GK_DrawingLayer = Map.GetAccessToDrawing(Tick("samples.dbf"))
        Assert.Equal(2, Layer.Count)
        ' The empty map is fitted to the points.
        Assert.True(Map.IsMapScaled)
        Assert.InRange(Layer(1).Vertices(0).X, Map.DrawParam.grScaleLeft, Map.DrawParam.grScaleRight)
        ' The table's numbers pass through Single, which holds degrees to about 0.2 m here.
        Dim Expected As Double() = Utm(-97.49, 35.21)
        Assert.InRange(Layer(1).Vertices(0).X, Expected(0) - 0.5, Expected(0) + 0.5)
        Assert.InRange(Layer(1).Vertices(0).Y, Expected(1) - 0.5, Expected(1) + 0.5)
        Assert.Equal("S2", Layer.LayerDataTable.Rows(1)("SAMPLE"))

        ' Saved to another file, the source stays.
        Map.SaveLayerToDBF(Layer.LayerName, TempFile("copy.dbf"))
        Assert.True(File.Exists(DbfFile))
        Assert.True(Map.LoadDBFFileAsPoints(TempFile("copy.dbf"), Nothing, Nothing, Nothing))
        Assert.Equal(2, Map.GetAccessToDrawing(TempFile("copy.dbf")).Count)
    End Sub

    <Fact>
    Public Sub EditedCsvLayerIsWrittenBackThroughTheMapsSave()
        Dim CsvFile As String = TempFile("rates.csv")
        File.WriteAllText(CsvFile, "Lon,Lat,Rate" & vbLf & "-97.5,35.2,10" & vbLf)
        Map.LoadCSVFileAsPoints(CsvFile, {"Lon", "Lat", "Rate"}, {GetType(Double), GetType(Double), GetType(Integer)}, {8, 8, 0}, 0, 1, 2, True)
        Dim Layer As GK_DrawingLayer = Map.GetAccessToDrawing(CsvFile)
        Layer.LayerDataTable.Rows(0)("Rate") = 12
        Layer.IsDirty = True

        Map.SaveDrawingLayerGeneric(Layer)

        Assert.Equal({"Lon,Lat,Rate", "-97.5,35.2,12"}, File.ReadAllLines(CsvFile))
    End Sub

    <Fact>
    Public Sub NezSurveyInUsFeetBecomesAPointZShapefileInMetres()
        ' Fixed columns: number 0-7, northing 8-22, easting 23-39, altitude 40-51, attribute from 52.
        Dim NezFile As String = TempFile("survey.txt")
        Dim Line As String = "1".PadRight(8) & "13123333.3333".PadRight(15) & "1640416.6667".PadRight(17) & "328.0833".PadRight(12) & "CORNER"
        ' A trailing blank line holds no record.
        File.WriteAllText(NezFile, Line & vbCrLf & vbCrLf)

        ' An empty file before it gives an empty layer and the import goes on.
        Dim EmptyFile As String = TempFile("empty.txt")
        File.WriteAllText(EmptyFile, "")

        Call (New AGPSFileIO.AGPS_NEZFile).Import_NEZ({EmptyFile, NezFile}, TempFolder, AGPSFileIO.AGPSCoordUnit.USSurvFeet, 14, False)

        ' The map keeps its zone for the imports that follow.
        Assert.Equal(14, Map.UTMZone)

        Dim ShpFile As String = TempFile("survey.shp")
        Map.LoadSHP(ShpFile)
        Dim Layer As GK_DrawingLayer = Map.GetAccessToDrawing(ShpFile)
        Assert.Equal(1, Layer.Count)
        Assert.Equal(Structures.DrawObjectType.PointZ, Layer(0).ObjType)
        Assert.Equal(500000.0, Layer(0).Vertices(0).X, 2)
        Assert.Equal(4000000.0, Layer(0).Vertices(0).Y, 2)
        Assert.Equal(100.0, Layer(0).Vertices(0).Z, 3)
        Assert.Equal("CORNER", Layer.LayerDataTable.Rows(0)("Attribute"))
    End Sub

    <Fact>
    Public Sub MidTechJobFileLoadsItsSprayLineAndMarkedPoint()
        Dim RcdFile As String = TempFile("job.RCD")
        File.WriteAllText(RcdFile, String.Join(vbCrLf,
            "$FH___,""Springhill RCD File"",",
            "$FV___,3",
            "$SPL__,1,""WATER"",""13""",
            "$PL___,35.2,-97.5,0,1",
            "$PL___,35.201,-97.5,0,1",
            "$PT___,35.2005,-97.4995,12.5,7,0.00,x,""ROCK""") & vbCrLf)

        Dim Added As New List(Of String)
        AddHandler Map.LayerAdded, Sub(Name) Added.Add(Name)

        Dim Layer As GK_DrawingLayer = Map.GetAccessToDrawing(Tick("job.RCD"))
        Assert.Equal({TempFolder & "\job.RCD"}, Added)
        Assert.Equal(2, Layer.Count)
        Assert.Equal(Structures.DrawObjectType.PointZ, Layer(0).ObjType)
        Assert.Equal(Utm(-97.4995, 35.2005), {Layer(0).Vertices(0).X, Layer(0).Vertices(0).Y})
        Assert.Equal(Structures.DrawObjectType.PolyLine, Layer(1).ObjType)
        Assert.Equal(Utm(-97.5, 35.201), {Layer(1).Vertices(1).X, Layer(1).Vertices(1).Y})
        Assert.Equal({"WATER", "ROCK"}, Layer.LayerDataTable.Rows.Cast(Of DataRow).Select(Function(R) CStr(R("Attribute"))).ToArray)
        Assert.Equal("13", Layer.LayerDataTable.Rows(0)("SprayWidth"))
        ' A host's call fits an empty map to the job.
        Dim Other As New MapDisplayControl
        Other.Load_MidTech_RCDFile(RcdFile)
        Assert.True(Other.IsMapScaled)
    End Sub

    <Fact>
    Public Sub GktBinaryYieldFileReadsBackItsHeaderLoadsAndRecords()
        Dim ByfFile As String = TempFile("field.GKT_BYF")
        Dim Out As New LorleVelObjects.GKT_BinaryYieldFile
        Out.YieldFileInfo.FieldName = "North 40"
        Out.YieldFileInfo.LoadCount = 1
        Out.LoadsInfo.Add(New LorleVelObjects.GKT_BinaryYieldFile.GKT_Load With {.LoadID = 7, .LoadWeight = 5200})
        For i As Integer = 0 To 2
            Out.YldRecs.Add(New LorleVelObjects.GKT_BinaryYieldFile.GKT_BinaryYieldSite With {
                .Latitude = 35.2 + i * 0.0001, .Longitude = -97.5, .Yield = 150.25F + i, .Moisture = 15, .Swath = 9.1F, .LoadID = "7",
                .TimeOfFix = New DateTime(2024, 9, 1, 10, 0, i)})
        Next
        Out.WriteToFile(ByfFile)

        Dim Back As New LorleVelObjects.GKT_BinaryYieldFile
        Back.ReadFromFile(ByfFile)
        Assert.Equal("North 40", Back.YieldFileInfo.FieldName)
        Assert.Equal(5200.0F, Back.LoadsInfo.Single.LoadWeight)
        Assert.Equal(3, Back.YldRecs.Count)
        Assert.Equal(35.2002, Back.YldRecs(2).Latitude, 6)
        Assert.Equal(152.25F, Back.YldRecs(2).Yield)
        Assert.Equal(9.1F, Back.YldRecs(0).Swath, 3)

        ' The map's entry draws a point and a row a record.
        Dim Added As New List(Of String)
        AddHandler Map.LayerAdded, Sub(Name) Added.Add(Name)
        Map.LoadBinaryYieldSitesFile(ByfFile)
        Assert.Equal({ByfFile}, Added)
        Dim Layer As GK_DrawingLayer = Map.GetAccessToDrawing(ByfFile)
        Assert.Equal(3, Layer.Count)
        Assert.Equal(Utm(-97.5, 35.2002), {Layer(2).Vertices(0).X, Layer(2).Vertices(0).Y})
        Assert.Equal(152.25, Layer.LayerDataTable.Rows(2)("WetYield"))
        Assert.Equal("7", Layer.LayerDataTable.Rows(2)("LoadID"))
        ' Saving fewer records over the file leaves none of the old ones to be read back.
        Out.YldRecs.RemoveAt(2)
        Out.WriteToFile(ByfFile)
        Back.ReadFromFile(ByfFile)
        Assert.Equal(2, Back.YldRecs.Count)
    End Sub

    <Fact>
    Public Sub ApplicationLogWrittenWhileSprayingIsReadBackOntoAMap()
        ' Written as a sprayer writes it: a vehicle with two booms, then one fix a second with the left boom on.
        Dim LogFile As String = TempFile("spray.GKT_LOG")
        Dim Writer As New AppLogFile With {.DestinationFolder = TempFolder, .FileName = "spray.GKT_LOG"}
        Writer.Open(New MapDisplayControl)
        Dim Vehicle As New AppLogFile.ALF_Vehicle With {.VehicleName = "Sprayer", .VehicleBoomCount = 2}
        Vehicle.BoomSectionStarts(0) = -240 : Vehicle.BoomSectionEnds(0) = 0
        Vehicle.BoomSectionStarts(1) = 0 : Vehicle.BoomSectionEnds(1) = 240
        Writer.VehicleRecordWrite(Vehicle)
        Dim Booms(29) As Boolean
        Booms(0) = True
        For i As Integer = 0 To 3
            Dim Rec As New AppLogFile.ALF_AppLogRecord With {.Latitude = 35.2 + i * 0.0001, .Longitude = -97.5, .Heading = 0, .Speed = 5,
                                                             .RecDateTime = New DateTime(2024, 5, 1, 10, 0, i), .BoomStatus = Booms}
            Writer.AppLogRecordWrite(Rec, New MapDisplayControl.PositionObject, Nothing)
        Next
        Writer.Close()

        ' As the data tree opens it.
        Dim Reader As New AppLogFile With {.FileName = LogFile}
        Reader.Open(Map)
        Reader.ReadFileToMap(Map)

        Dim Layer As GK_DrawingLayer = Map.GetAccessToDrawing(LogFile)
        Assert.Equal(Structures.LayerSource.GKT_LOG, Layer.LayerSource)
        Dim Tracks As GK_DrawingObject() = Layer.Cast(Of GK_DrawingObject).Where(Function(O) O.LineColor.ToArgb = Color.LimeGreen.ToArgb).ToArray
        Dim BoomLines As GK_DrawingObject() = Layer.Cast(Of GK_DrawingObject).Where(Function(O) O.LineColor.ToArgb = Color.Red.ToArgb).ToArray
        Assert.Equal(Layer.Count, Layer.LayerDataTable.Rows.Count)
        Assert.Equal(3, Tracks.Length)
        Assert.Equal(4, BoomLines.Length)
        ' The first track runs north from the first fix; the left boom reaches 240 in (20 US survey feet) west of it.
        Dim First As Double() = Utm(-97.5, 35.2)
        Assert.Equal(First(0), Tracks(0).Vertices(0).X, 1)
        Assert.Equal(First(1), Tracks(0).Vertices(0).Y, 1)
        Assert.Equal(First(0) - 20 * 1200 / 3937, BoomLines(0).Vertices(0).X, 1)
        Assert.Equal(First(0), BoomLines(0).Vertices(1).X, 1)
        Assert.Equal("10", Layer.LayerDataTable.Rows(0)("BoomsOn"))
        Assert.True(Map.IsMapScaled)
    End Sub

    ' A 4 x 2 UInt16 GeoTIFF in EPSG:32614 with 10 m cells from (500000, 4000020).
    Private Function MakeGrey16Tiff(ByVal Name As String, ByVal Cells As UShort()) As String
        Dim RawFile As String = TempFile(Name & ".bil")
        File.WriteAllBytes(RawFile, Cells.SelectMany(Function(C) BitConverter.GetBytes(C)).ToArray)
        File.WriteAllText(Path.ChangeExtension(RawFile, ".hdr"), "BYTEORDER I" & vbLf & "LAYOUT BIL" & vbLf & "NROWS 2" & vbLf & "NCOLS 4" & vbLf & "NBANDS 1" & vbLf & "NBITS 16" & vbLf)
        Dim TifFile As String = TempFile(Name & ".tif")
        RunGdal("gdal_translate", "-q -of GTiff -ot UInt16 -a_srs EPSG:32614 -a_ullr 500000 4000020 500040 4000000 """ & RawFile & """ """ & TifFile & """")
        Return TifFile
    End Function

    <Fact>
    Public Sub SixteenBitGreyGeoTiffLoadsThroughTheBuiltInReader()
        Dim TifFile As String = MakeGrey16Tiff("dem", {1000, 1100, 1200, 1300, 1400, 1500, 1600, 1700})

        Map.LoadGeoTIF(TifFile)

        Assert.Empty(Messages)
        Dim Ras As GK_RasterLayer = Map.GetAccessToRaster(TifFile)
        Assert.NotNull(Ras.emBitmap)
        Assert.Equal(Structures.LayerSource.TIFFile, Ras.RasterSource)
        Assert.Equal({500000.0, 4000020.0, 500040.0, 4000000.0}, {Ras.UpperLeftX, Ras.UpperLeftY, Ras.LowerRightX, Ras.LowerRightY})
        Assert.Equal(4, Ras.emBitmap.Width)
        ' Higher cells show brighter, and a cell reads back its value to one of 254 steps of the range.
        Assert.True(Ras.emBitmap.GetPixel(3, 1).R > Ras.emBitmap.GetPixel(0, 0).R)
        Assert.InRange(ValueAt(TifFile, 500025, 4000005), 1600 - 2.8F, 1600 + 2.8F)
    End Sub

    <Fact>
    Public Sub SixteenBitGreyGeoTiffLoadsThroughGdalAsValueRaster()
        Dim TifFile As String = MakeGrey16Tiff("dem", {1000, 1100, 1200, 1300, 1400, 1500, 1600, 1700})
        ' This reader takes the value range from the world file's extra lines, as the map writes them.
        Call (New WorldFileSubs).CreateWorldFile(Path.ChangeExtension(TifFile, ".tfw"), 4000020, 500000, 10, 10, 1000, 1700, "m", 0)
        OSGeo.GDAL.Gdal.AllRegister()

        Map.LoadGeoTIFWithGDAL(TifFile)

        Assert.Empty(Messages)
        Dim Ras As GK_RasterLayer = Map.GetAccessToRaster(TifFile)
        Assert.NotNull(Ras)
        Assert.Equal(Structures.LayerSource.TIFFile, Ras.RasterSource)
        Assert.Equal(500040.0, Ras.LowerRightX, 6)
        Assert.True(Ras.emBitmap.GetPixel(3, 1).R > Ras.emBitmap.GetPixel(0, 0).R)
        Assert.InRange(ValueAt(TifFile, 500025, 4000005), 1600 - 2.8F, 1600 + 2.8F)
    End Sub

    <Fact>
    Public Sub EsriAsciiGridSavedThroughTheMapAsSurferGridReadsBackItsCells()
        ' The ASCII reader takes its header from the first 141 characters, so the first row begins after them.
        Dim AscFile As String = TempFile("yield.asc")
        File.WriteAllText(AscFile, "ncols 3" & vbLf & "nrows 2" & vbLf & "xllcorner 500000" & vbLf & "yllcorner 4000000" & vbLf & "cellsize 10" & vbLf &
                          "NODATA_value -9999" & vbLf & Space(150) & "10 20 30" & vbLf & "40 50 -9999" & vbLf)
        Assert.True(Map.LoadESRI_ASCIIGrid(AscFile))
        Dim GrdFile As String = TempFile("yield.grd")

        Map.SaveSurfaceAsSurferGrid(AscFile, GrdFile)

        Assert.True(File.Exists(Path.ChangeExtension(GrdFile, ".gdw")))
        Dim Back As New MapDisplayControl
        Assert.True(Back.LoadSurferGrid(GrdFile))
        Dim Ras As GK_RasterLayer = Back.GetAccessToRaster(GrdFile)
        Assert.Equal(3, Ras.RasterWidth)
        Assert.Equal(500000.0, Ras.UpperLeftX, 6)
        Assert.Equal(4000020.0, Ras.UpperLeftY, 6)
        Assert.Equal(20.0F, Ras.RasterVals(1, 0), 3)
        Assert.Equal(50.0F, Ras.RasterVals(1, 1), 3)
        Assert.Equal(NullCell, Ras.RasterVals(2, 1))
    End Sub

    <Fact>
    Public Sub EditedShapefileIsWrittenBackThroughTheMapsSave()
        Dim Csv As String = TempFile("fields.csv")
        File.WriteAllText(Csv, "WKT,Name,Rate" & vbLf &
                          """POLYGON((500000 4000000,500100 4000000,500100 4000100,500000 4000100,500000 4000000))"",North,12.5" & vbLf &
                          """POLYGON((500200 4000000,500300 4000000,500300 4000050,500200 4000050,500200 4000000))"",South,7" & vbLf)
        Dim ShpFile As String = TempFile("fields.shp")
        RunGdal("ogr2ogr", "-q -f ""ESRI Shapefile"" -a_srs EPSG:32614 -oo GEOM_POSSIBLE_NAMES=WKT -oo KEEP_GEOM_COLUMNS=NO -oo AUTODETECT_TYPE=YES """ & ShpFile & """ """ & Csv & """")
        Map.LoadSHP(ShpFile)
        Dim Layer As GK_DrawingLayer = Map.GetAccessToDrawing(ShpFile)
        Layer.LayerDataTable.Rows(1)("Name") = "Dry"
        Layer(1).Vertices(2).Y = 4000080
        Layer.IsDirty = True

        ' The save the map runs for a dirty shapefile layer.
        Map.SaveDrawingLayerGeneric(Layer)

        Assert.Empty(Messages)
        ' It is written in degrees and read back in UTM, to about a centimetre.
        Dim Back As New MapDisplayControl
        Back.LoadSHP(ShpFile)
        Dim Saved As GK_DrawingLayer = Back.GetAccessToDrawing(ShpFile)
        Assert.Equal(2, Saved.Count)
        Assert.Equal("Dry", Saved.LayerDataTable.Rows(1)("Name"))
        Assert.Equal(12.5, Convert.ToDouble(Saved.LayerDataTable.Rows(0)("Rate")), 6)
        Assert.Equal(4000080.0, Saved(1).Vertices.Max(Function(V) V.Y), 1)
        Assert.Equal(500300.0, Saved(1).Vertices.Max(Function(V) V.X), 1)
    End Sub

    <Fact>
    Public Sub SavedDrawingIsListedInTheDataTreeAndLoadsWhenTicked()
        Map.AddDrawingLayer("marks")
        Map.AddPoint("marks", 500000, 4000000, Color.Black, Color.Red, 1)
        Map.SaveDrawingToGKT_DRW(TempFile("marks.GKT_DRW"), "marks", False)
        Map.RemoveLayer("marks")

        Dim Layer As GK_DrawingLayer = Map.GetAccessToDrawing(Tick("marks.GKT_DRW"))
        Assert.Equal(1, Layer.Count)
        Assert.Equal(4000000.0, Layer(0).Vertices(0).Y)
    End Sub

    <Fact>
    Public Sub TextLogsAndImportsKeepTheirLastRecords()
        ' A text PFR log of five fixes 11 m apart gives four segments, the last ending at the fifth fix.
        Dim LogFile As String = TempFile("track.PFR_LOG")
        File.WriteAllLines(LogFile, {"Longitude,Latitude,Altitude,Time,Status,HDOP,PDOP,VDOP"}.Concat(
                           Enumerable.Range(0, 5).Select(Function(I) "-97.5,35.200" & I & ",300,2024-05-01 10:00:0" & I & ",2,0.9,1.5,1.2")))
        Map.LoadPFRLogFile(LogFile, True, True, Nothing)
        Dim Track As GK_DrawingLayer = Map.GetAccessToDrawing(LogFile)
        Assert.Equal(4, Track.Count)
        Dim Last As Double() = Utm(-97.5, 35.2004)
        Assert.Equal(Last(1), Track(3).Vertices(1).Y, 3)

        ' Five BeeLine P records and a blank line, and an AutoFarm log of four points below its header line.
        Dim BeeFile As String = TempFile("bee.txt"), FarmFile As String = TempFile("farm.txt")
        File.WriteAllLines(BeeFile, {"HH,Lat,Lon"}.Concat(Enumerable.Range(0, 5).Select(Function(I) "P,35.2" & I & ",-97.5,300,0.1,0.1,0.2,2300,36000,0,10,240,1")).Concat({""}))
        File.WriteAllLines(FarmFile, {"Lat Lon Alt North East"}.Concat(Enumerable.Range(0, 4).Select(Function(I) "35.2" & I & "  -97.5 300 0 0")))
        Call (New dataImportText.BeeLineImport).ReadBeelineTextToSHP({BeeFile}, TempFolder, True, 1)
        ' A log of its header line alone comes first and gives an empty layer.
        File.WriteAllLines(TempFile("farm0.txt"), {"Lat Lon Alt North East"})
        Call (New dataImportText.AutoFarm).Import_DataLogText({TempFile("farm0.txt"), FarmFile}, TempFolder)

        Map.LoadSHP(TempFile("bee.shp"))
        Map.LoadSHP(TempFile("farm.shp"))
        Assert.Equal(5, Map.GetAccessToDrawing(TempFile("bee.shp")).Count)
        Assert.Equal(4, Map.GetAccessToDrawing(TempFile("farm.shp")).Count)
        Assert.Equal(Utm(-97.5, 35.23)(1), Map.GetAccessToDrawing(TempFile("farm.shp"))(3).Vertices(0).Y, 2)
    End Sub

    <Fact>
    Public Sub VerisFileWithAHeaderGivesEachReadingOnce()
        Dim VerisFile As String = TempFile("ec.txt")
        File.WriteAllLines(VerisFile, {"Long" & vbTab & "Lat" & vbTab & "EC_SH" & vbTab & "EC_DP"}.Concat(
                           Enumerable.Range(0, 5).Select(Function(I) "-97.5" & vbTab & "35.2" & I & vbTab & (10 + I) & vbTab & "20")))
        ' A second file without a header, whose fifth column is the altitude in feet.
        File.WriteAllLines(TempFile("ec2.txt"), {"-97.5" & vbTab & "35.25" & vbTab & "15" & vbTab & "20" & vbTab & "328.084"})

        Call (New dataImportText.VerisImport).ReadVerisFileToSHPFile({VerisFile, TempFile("ec2.txt")}, TempFile("ec.shp"))

        Map.LoadSHP(TempFile("ec.shp"))
        Dim Layer As GK_DrawingLayer = Map.GetAccessToDrawing(TempFile("ec.shp"))
        Assert.Equal({10.0, 11.0, 12.0, 13.0, 14.0, 15.0}, Layer.LayerDataTable.Rows.Cast(Of DataRow).Select(Function(R) CDbl(R("Surface"))).ToArray)
        Assert.Equal(100.0, CDbl(Layer.LayerDataTable.Rows(5)("Altitude")), 1)
        Assert.Equal(Utm(-97.5, 35.24)(1), Layer(4).Vertices(0).Y, 1)

        ' An empty file gives an empty table whose field list stays whole.
        File.WriteAllText(TempFile("none.txt"), "")
        Call (New dataImportText.VerisImport).ReadVerisFileToSHPFile({TempFile("none.txt")}, TempFile("none.shp"))
        Dim Db As New dBaseIV
        Assert.Equal(0, Db.OpenDatabase(TempFile("none.dbf")))
        Assert.Equal(0, Db.RecordCount)
        Assert.Equal(7, Db.Fields.Count)
        Db.CloseDatabase()
    End Sub

    <Fact>
    Public Sub SurveyProLonLatPointsLandAtTheirPlace()
        ' Point number, longitude, latitude, altitude, attribute.
        Dim SpFile As String = TempFile("survey.txt")
        File.WriteAllLines(SpFile, {"1,-97.5,35.2,300,GATE", "2,-97.499,35.201,301,WELL"})

        Call (New dataImportText.SurveyProImport).Import_LLXYHHMMSSSS_Data(SpFile, TempFile("survey.shp"), False, ",")

        Assert.Equal({"2 Points Imported"}, Messages)
        Map.LoadSHP(TempFile("survey.shp"))
        Dim Layer As GK_DrawingLayer = Map.GetAccessToDrawing(TempFile("survey.shp"))
        Dim Expected As Double() = Utm(-97.499, 35.201)
        Assert.Equal(Expected(0), Layer(1).Vertices(0).X, 2)
        Assert.Equal(Expected(1), Layer(1).Vertices(0).Y, 2)
    End Sub

    <Fact>
    Public Sub YieldSitesAreWrittenAsAgLeaderAdvancedText()
        Dim TxtFile As String = TempFile("north.txt")
        Dim Site As New YieldEditor.BinaryYieldSite With {.Longitude = -97.5, .Latitude = 35.2, .Flow = 12.5, .Time1970 = 1700000000, .Duration = 1,
            .Distance = 70, .Swath = 360, .Moisture = 15.5, .Pass = 3, .LoadVar = "L7", .Elevation = 300}

        Call (New YieldEditor).WriteYieldSitesAglAdvTextFormat(TxtFile, New List(Of YieldEditor.BinaryYieldSite) From {Site, Site})

        Assert.Equal(Enumerable.Repeat("-97.5,35.2,12.5,1700000000,1,70,360,15.5,33,3,20030000,""F1:north"",""L1:L7"",""Sugarbeets"",7,0,300", 2), File.ReadAllLines(TxtFile))
    End Sub

    <Fact>
    Public Sub LegacyYieldFileIsExportedAsAgLeaderAdvancedText()
        Const Delay As Integer = 2
        ' Four records, each with its position, time and flow 10 + I; the export pairs a position with the flow Delay
        ' records on, up to the last record, and names the field from the file name before its "_".
        Directory.CreateDirectory(TempFile("my_fields"))
        Dim YldFile As String = TempFile("my_fields/north20_2024.YLD")
        Using BW As New BinaryWriter(File.Create(YldFile))
            For I As Integer = 0 To 3
                BW.Write(35.2 + I * 0.0001) : BW.Write(-97.5) : BW.Write(4.5F) : BW.Write(0.0F) : BW.Write(300.0) : BW.Write(CLng(1700000000 + I)) : BW.Write(0.9F) : BW.Write(True)
                BW.Write(500.0F) : BW.Write(1200) : BW.Write(1) : BW.Write("L1") : BW.Write(150.0F) : BW.Write(CSng(10 + I)) : BW.Write(70.0F) : BW.Write(CShort(360)) : BW.Write(0.0F)
            Next
        End Using
        ' Each export replaces a longer earlier file whole.
        For Each Name As String In {"north.txt", "plain.txt"} : File.WriteAllLines(TempFile(Name), Enumerable.Repeat(New String("0"c, 99), 9)) : Next
        Dim Reader As New LorleVelObjects.GKLegacyYieldReader With {.LorleVelFileName = YldFile, .OutputFileName = TempFile("north.txt"), .StartOfPassDelay = Delay}

        Reader.ExportGKTYLDFIletoALAdvancedTxt()

        Dim Lines As String() = File.ReadAllLines(TempFile("north.txt"))
        Assert.Equal(Enumerable.Range(10 + Delay, 4 - Delay).Select(Function(F) CStr(F)), Lines.Select(Function(L) L.Split(","c)(2)))
        Assert.Equal({"-97.5", "35.2", CStr(10 + Delay), "1700000000"}, Lines(0).Split(","c).Take(4))
        Assert.All(Lines, Sub(L) Assert.Equal("""F1:north20""", L.Split(","c)(11)))
        ' The plain text export (a header, then a line a pair) and the point layer pair the same records, also from the
        ' same reader again.
        Reader.OutputFileName = TempFile("plain.txt")
        Reader.ExportGKTYLDFIletoTxt()
        Dim Plain As String() = File.ReadAllLines(TempFile("plain.txt"))
        Assert.Equal(5 - Delay, Plain.Length)
        Assert.Equal("""north20""", Plain(1).Split(","c)(12))
        Assert.Equal(4 - Delay, (New LorleVelObjects.GKLegacyYieldReader With {.StartOfPassDelay = Delay}).GetPointLayer(YldFile).Count)
        Assert.Equal(4 - Delay, Reader.GetPointLayer(YldFile).Count)
    End Sub

End Class
