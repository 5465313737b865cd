Imports System.IO
Imports System.Text
Imports Xunit
Imports RalbeFen

''' <summary>
''' RalbeFen's readers and writers of its file formats, each on a small file the test makes itself (by hand, or
''' with gdal_translate where the format is GDAL's own). Coordinates are UTM zone 14 metres.
''' </summary>
<Collection("RalbeFen readers")>
Public Class ReadersTests
    Implements IDisposable

    ''' <summary>
    ''' Cells that hold no data come back from every reader tested here as this value, checked with
    ''' exact equality: the -9999 cells of the ESRI ASCII, Float32 GeoTIFF and Surfer grids, and the
    ''' LAS grid cell that no chosen point falls in.
    ''' </summary>
    Private Const NullCell As Single = 1.70141E+38F
    ''' <summary>
    ''' Each instance makes its own folder under the temp path, named with a new GUID in "N" form
    ''' (32 hex digits, no dashes). xUnit builds a new instance for every Fact, so no two tests
    ''' share files.
    ''' </summary>
    Private ReadOnly TempFolder As String = Path.Combine(Path.GetTempPath(), "ReadersTests_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Runs before every Fact. The readers and CommonFunctions.ConvertGeotoUTM below work from this
    ''' shared state: zone 14, a unit converter and a geodetic calculator. Because that state is
    ''' shared, the class sits in a named collection, and xUnit never runs the tests of one
    ''' collection in parallel with one another.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(TempFolder)
        CommonFunctions.mUTMZone = 14
        CommonFunctions.UOMConvert = New UOM
        CommonFunctions.GP = New Geodesy.GeodeticCalculator
    End Sub

    ''' <summary>
    ''' Runs after every Fact and deletes the folder recursively. An IOException, such as one from a
    ''' file still held open, is swallowed so that this case never fails the test; the folder is
    ''' then left behind.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(TempFolder, True)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>
    ''' Every file a test writes is named through here, so Dispose removes it with the folder.
    ''' </summary>
    Private Function TempFile(ByVal Name As String) As String
        Return Path.Combine(TempFolder, Name)
    End Function

    ' Raw bytes with an ESRI .hdr, turned into a GeoTIFF in EPSG:32614 whose upper left corner is (500000, 4000020)
    ' and whose cells are 10 m.
    Private Function MakeGeoTiff(ByVal Name As String, ByVal Width As Integer, ByVal Height As Integer, ByVal Bands As Byte()()) As String
        ' The bands are joined one after another (band-sequential), so each Byte() must hold Width
        ' * Height values, top row first. For the 4 x 2 grey image, {10, 20, 30, 40} is the top
        ' row and {50, 60, 70, 80} the bottom.
        Dim RawFile As String = TempFile(Name & ".bsq")
        Dim TifFile As String = TempFile(Name & ".tif")
        Dim Data As New List(Of Byte)
        For Each Band In Bands
            Data.AddRange(Band)
        Next
        File.WriteAllBytes(RawFile, Data.ToArray())
        ' The .hdr shares the .bsq's base name, which is how GDAL's ESRI header driver finds it;
        ' NBITS 8 makes every sample one byte.
        File.WriteAllText(Path.ChangeExtension(RawFile, ".hdr"), "NROWS " & Height & vbLf & "NCOLS " & Width & vbLf & "NBANDS " & Bands.Length & vbLf & "NBITS 8" & vbLf & "LAYOUT BSQ" & vbLf)
        ' -a_ullr takes the upper left corner, then the lower right, so a 4 x 2 image spans 500000
        ' to 500040 and 4000020 down to 4000000. PHOTOMETRIC=RGB is asked for only with three
        ' bands, leaving a single band grey. Both paths are quoted because the temp path may hold
        ' spaces.
        RunGdal("gdal_translate", "-q -of GTiff " & If(Bands.Length = 3, "-co PHOTOMETRIC=RGB ", "") & "-a_srs EPSG:32614 -a_ullr 500000 4000020 " & (500000 + Width * 10) & " " & (4000020 - Height * 10) & " """ & RawFile & """ """ & TifFile & """")
        Return TifFile
    End Function

    ' A grid of 10 m cells from (500000, 4000000), its rows (top first, -9999 for no data) written as ESRI ASCII and
    ' turned by gdal_translate with the options given into the file named.
    Private Function GdalGrid(ByVal Name As String, ByVal Rows As String(), ByVal Options As String) As String
        ' ncols is the count of single-space-separated values in the first row, so every row must
        ' have that many. yllcorner is the lower edge, so two rows reach up to 4000020 and one row
        ' to 4000010.
        Dim SrcFile As String = TempFile(Name & ".src.asc")
        File.WriteAllText(SrcFile, "ncols " & Rows(0).Split(" "c).Length & vbLf & "nrows " & Rows.Length & vbLf & "xllcorner 500000" & vbLf &
                          "yllcorner 4000000" & vbLf & "cellsize 10" & vbLf & "NODATA_value -9999" & vbLf & String.Join(vbLf, Rows) & vbLf)
        ' The format, cell type and projection come only from Options; the ESRI source stays in
        ' the folder beside the output.
        RunGdal("gdal_translate", "-q " & Options & " """ & SrcFile & """ """ & TempFile(Name) & """")
        Return TempFile(Name)
    End Function

    ' The value a map reports at a world point of one of its raster layers (as its status bar shows it).
    Private Shared Function ValueAt(ByVal Map As MapDisplayControl, ByVal Layer As String, ByVal X As Double, ByVal Y As Double) As Single
        ' Only the returned Single is used. The other variables are handed to GetRasterValue, and
        ' nothing here reads them afterwards.
        Dim Name As String = Nothing, Units As String = Nothing, Bands As Single() = Nothing
        Return Map.GetAccessToRaster(Layer).GetRasterValue(X, Y, Name, Units, Imaging.PixelFormat.Undefined, Bands)
    End Function

    ''' <summary>
    ''' Builds the ring counter-clockwise from the lower left corner (X, Y), without repeating the
    ''' first vertex; Square(500300, 3999800, 50) spans 500300 to 500350 and 3999800 to 3999850. The
    ''' extents are computed only after all four vertices are set.
    ''' </summary>
    Private Shared Function Square(ByVal X As Double, ByVal Y As Double, ByVal Size As Double) As GK_Polygon
        Dim Poly As New GK_Polygon
        Poly.Vertices = New Structures.PointZ() {
            New Structures.PointZ With {.X = X, .Y = Y},
            New Structures.PointZ With {.X = X + Size, .Y = Y},
            New Structures.PointZ With {.X = X + Size, .Y = Y + Size},
            New Structures.PointZ With {.X = X, .Y = Y + Size}}
        Poly.CalcDrawingObjectExtents()
        Return Poly
    End Function

    <Fact>
    Public Sub PolygonShapefileWrittenRecordByRecordLoadsBackWithItsTableAndBoundingBox()
        Dim ShpFile As String = TempFile("fields.shp")
        Dim Writer As New SHPFileOps
        ' The four parallel arrays describe the table: NAME is character, width 10, no decimals;
        ' RATE is numeric, width 8, 2 decimals. Shape type 5 is the shapefile polygon type.
        Writer.CreateSHPFile(ShpFile, 5, New String() {"NAME", "RATE"}, New dbaseDataTypes() {dbaseDataTypes.xCharacter, dbaseDataTypes.xNumeric},
                             New Integer() {10, 8}, New Integer() {0, 2}, True, 14)
        ' OpenSHPFile returns 0 on success; the records below are written only after it has opened
        ' the files.
        Assert.Equal(0, Writer.OpenSHPFile(ShpFile, 14, True))
        Writer.WritePolygon(Square(500000, 4000000, 100), New String() {"NAME", "RATE"}, New Object() {"North", 12.5})
        Writer.WritePolygon(Square(500300, 3999800, 50), New String() {"NAME", "RATE"}, New Object() {"South", 7.25})
        ' The files are read back only after CloseSHPFiles, and through new SHPFileOps instances,
        ' so nothing held by the writer carries into the checks.
        Writer.CloseSHPFiles()

        ' The file's box takes in both records (BoundFile), not only the last one.
        Using BR As New BinaryReader(File.OpenRead(ShpFile))
            Dim Header As SHPFileOps.SHPMainHeader = (New SHPFileOps).ReadSHPMainHeader(BR)
            Assert.Equal(5, Header.ShapeType)
            ' Worked: X runs from 500000 (first square) to 500300 + 50 = 500350 (second), and Y
            ' runs from 3999800 (second) to 4000000 + 100 = 4000100 (first). The last record alone
            ' would give XMin 500300 and YMax 3999850.
            Assert.Equal(500000, Header.XMin, 3)
            Assert.Equal(3999800, Header.YMin, 3)
            Assert.Equal(500350, Header.XMax, 3)
            Assert.Equal(4000100, Header.YMax, 3)
        End Using

        Dim Layer As GK_DrawingLayer = (New SHPFileOps).LoadSHP(ShpFile, New DrawingAttributes, 14, New frmProgress)
        ' Rows come back in record order, North then South, and RATE 7.25 survives its 2 decimals.
        Assert.Equal(2, Layer.Count)
        Dim Table As DataTable = Layer.LayerDataTable
        Assert.Equal("North", Table.Rows(0)("NAME"))
        Assert.Equal(7.25, Convert.ToDouble(Table.Rows(1)("RATE")), 3)
        ' GKT_Area was not among the written fields, so the loader adds it.
        Assert.True(Table.Columns.Contains("GKT_Area"))
        Assert.Equal(500300, Layer(1).Vertices.Min(Function(v) v.X), 3)
        ' The open square's first and last vertices share X; only Y shows the ring is open, and it is written closed.
        Assert.Equal(5, Layer(0).Vertices.Length)
        Assert.Equal(Layer(0).Vertices(0), Layer(0).Vertices(4))
    End Sub

    <Fact>
    Public Sub PointShapefileIndexGivesTheRecordsContentLength()
        Dim ShpFile As String = TempFile("marks.shp")
        Dim Writer As New SHPFileOps
        Writer.CreateSHPFile(ShpFile, 1, New String() {"NAME"}, New dbaseDataTypes() {dbaseDataTypes.xCharacter}, New Integer() {10}, New Integer() {0}, True, 14)
        Writer.OpenSHPFile(ShpFile, 14, True)
        ' Only the geometry is written; no field names or values are passed for NAME.
        Writer.WritePoint(New GK_Point With {.Vertices = {New Structures.PointZ With {.X = 500000, .Y = 4000000}}})
        Writer.CloseSHPFiles()

        ' The index entry after the 100-byte header: offset 50 and 10 words (shape type, X and Y), big-endian.
        Dim Shx As Byte() = File.ReadAllBytes(Path.ChangeExtension(ShpFile, ".shx"))
        ' Worked: an offset of 50 words is 100 bytes, so the first record starts right after the
        ' header. Its content is a 4-byte shape type plus two 8-byte doubles, 20 bytes or 10
        ' words.
        Assert.Equal(New Byte() {0, 0, 0, 50, 0, 0, 0, 10}, Shx.Skip(100).Take(8).ToArray())
    End Sub

    <Fact>
    Public Sub DBaseIVTableSavedFromDataTableReadsBackWithCDLNFields()
        Dim DbfFile As String = TempFile("table.dbf")
        Dim Source As New DataTable("table")
        Source.Columns.Add(New DataColumn("NAME", GetType(String)) With {.MaxLength = 12})
        Source.Columns.Add("COUNT", GetType(Integer))
        Source.Columns.Add("RATE", GetType(Double))
        Source.Columns.Add("SAMPLED", GetType(DateTime))
        Source.Columns.Add("OK", GetType(Boolean))
        ' GKT_IDX is in the source, yet the file is expected to hold five fields, so the writer
        ' leaves it out. The rest map String to C, Integer and Double to N, DateTime to D and
        ' Boolean to L.
        Source.Columns.Add("GKT_IDX", GetType(Integer))
        ' An accented name keeps the record length: it is written one byte a letter.
        Source.Rows.Add("Maïs", 42, 3.125, New DateTime(2024, 3, 15), True, 1)
        Source.Rows.Add("Wheat", -7, 0.5, New DateTime(2023, 12, 1), False, 2)

        ' SaveDataTableToDBaseIV reports success by returning True.
        Assert.True((New dBaseIV).SaveDataTableToDBaseIV(DbfFile, Source, True))

        ' The descriptors hold the C/N/N/D/L codes at byte 11 of each 32-byte slot after the 32-byte header.
        Dim Bytes As Byte() = File.ReadAllBytes(DbfFile)
        ' Byte 0 is the dBase version byte, expected to be 3.
        Assert.Equal(3, Bytes(0))
        ' Worked: the header is 32 bytes and each descriptor 32, so the type bytes sit at 32 + 11
        ' = 43, then at 75, 107, 139 and 171, one per field in column order.
        Assert.Equal("CNNDL", Encoding.ASCII.GetString(New Byte() {Bytes(43), Bytes(75), Bytes(107), Bytes(139), Bytes(171)}))

        Dim Db As New dBaseIV
        ' OpenDatabase returns 0 when the file opens.
        Assert.Equal(0, Db.OpenDatabase(DbfFile))
        Assert.Equal(5, Db.Fields.Count)
        Assert.Equal(dbaseDataTypes.xNumeric, Db.Fields("RATE").FieldDataType)
        ' A Double column is written with 8 decimal digits, so 3.125 reads back within 6 places.
        Assert.Equal(8S, Db.Fields("RATE").DecimalDigits)
        Assert.Equal(dbaseDataTypes.xDate, Db.Fields("SAMPLED").FieldDataType)
        ' The expected values are compared with the cells as objects, so COUNT, SAMPLED and OK
        ' must come back typed rather than as text. Rows keep their file order.
        Dim Table As DataTable = Db.GetDataTable(True)
        Assert.Equal(2, Table.Rows.Count)
        Assert.Equal("Wheat", Table.Rows(1)("NAME"))
        Assert.Equal(-7, Table.Rows(1)("COUNT"))
        Assert.Equal(3.125, CDbl(Table.Rows(0)("RATE")), 6)
        Assert.Equal(New DateTime(2024, 3, 15), Table.Rows(0)("SAMPLED"))
        Assert.Equal(True, Table.Rows(0)("OK"))
        Assert.Equal(False, Table.Rows(1)("OK"))
    End Sub

    <Fact>
    Public Sub DBaseIVRecordMarkedDeletedKeepsItsPlaceInTheTable()
        Dim DbfFile As String = TempFile("marked.dbf")
        Dim Source As New DataTable("marked")
        Source.Columns.Add(New DataColumn("NAME", GetType(String)) With {.MaxLength = 8})
        For Each Name As String In {"North", "Middle", "South"}
            Source.Rows.Add(Name)
        Next
        Assert.True((New dBaseIV).SaveDataTableToDBaseIV(DbfFile, Source, True))
        ' The second record's flag, after the header (length at byte 8) and one record (length at byte 10), becomes "*".
        Dim Bytes As Byte() = File.ReadAllBytes(DbfFile)
        ' Worked: the header length plus one record length is the offset of the second record's
        ' first byte, its deletion flag. Both Int16 fields are read with BitConverter, which
        ' matches the file's little-endian order on a little-endian machine.
        Bytes(BitConverter.ToInt16(Bytes, 8) + BitConverter.ToInt16(Bytes, 10)) = Asc("*")
        File.WriteAllBytes(DbfFile, Bytes)

        Dim Db As New dBaseIV
        Assert.Equal(0, Db.OpenDatabase(DbfFile))
        ' Even with the flag set, all three rows come back in file order. GKT_IDX numbers them 1
        ' to 3 by position, so the marked row keeps index 2 and South keeps 3. Trim drops any
        ' padding of the fixed-width character field.
        Dim Table As DataTable = Db.GetDataTable(False)
        Assert.Equal({"North", "Middle", "South"}, Table.Rows.Cast(Of DataRow).Select(Function(R) CStr(R("NAME")).Trim))
        Assert.Equal({1, 2, 3}, Table.Rows.Cast(Of DataRow).Select(Function(R) CInt(R("GKT_IDX"))))
    End Sub

    <Fact>
    Public Sub MultiBandImageHeaderReadsBackIntoAFreshImage()
        Dim MbiFile As String = TempFile("two.GKT_MBI")
        Dim Written As New GK_MBImage
        ' New Byte(1, 2) is a 2 x 3 array, so each band holds 6 cells.
        Written.AddBand("7", Nothing, New Byte(1, 2) {})
        Written.AddBand("9", Nothing, New Byte(1, 2) {})
        Written.WriteToDisk(MbiFile)

        ' The second image is given only the file name, so BandCount, the IDs and the offsets can
        ' come only from the header on disk. Worked offsets: band 0 starts at 4096, and band 1 at
        ' 4096 + 200 + 6 = 4302.
        Dim Read As New GK_MBImage With {.FileName = MbiFile}
        Read.ReadHeaderFromStream()
        Assert.Equal(2, Read.BandCount)
        Assert.Equal({7, 9}, {Read.BandID(0), Read.BandID(1)})
        ' Each band is a 200-byte record and its 6 cells, after the 4096-byte header.
        Assert.Equal({4096, 4302}, {Read.BandOffset(0), Read.BandOffset(1)})
    End Sub

    <Fact>
    Public Sub BuiltInTiffReaderLoadsGreyGeoTiffAsValueRaster()
        Dim TifFile As String = MakeGeoTiff("grey", 4, 2, New Byte()() {New Byte() {10, 20, 30, 40, 50, 60, 70, 80}})
        Dim Tiff As New TiffReader.TiffFunctions
        Assert.Equal(1, Tiff.GetTifInfo(TifFile).BandCount)
        ' Once its tags are read, the file is free for others.
        Using Exclusive As New FileStream(TifFile, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
        End Using
        ' EPSG:32614 in the geokey directory gives the WGS 84 UTM block and zone 14; a geographic file gives neither.
        Assert.Equal({32600, 14}, {Tiff.GetTifInfo(TifFile).PCSType, Tiff.GetTifInfo(TifFile).UTMZone})
        ' Worked for the check above: 32614 is 32600 + 14. The geographic case is a 1 x 2 Byte
        ' grid placed at longitude -99 to -98 and latitude 34 to 35 in EPSG:4326, and its UTMZone
        ' comes back 0.
        Assert.Equal(0, (New TiffReader.TiffFunctions).GetTifInfo(GdalGrid("geo.tif", {"1 2"}, "-ot Byte -a_srs EPSG:4326 -a_ullr -99 35 -98 34")).UTMZone)

        ' A fresh TiffFunctions reads the pixels, so nothing from the GetTifInfo calls is reused.
        Dim Ras As GK_RasterLayer = (New TiffReader.TiffFunctions).ReadTif(TifFile)
        Assert.NotNull(Ras)
        Assert.Equal(Structures.LayerSource.TIFFile, Ras.RasterSource)
        Assert.Equal(4, Ras.RasterWidth)
        Assert.Equal(2, Ras.RasterHeight)
        Assert.Equal(500000, Ras.UpperLeftX, 6)
        Assert.Equal(4000020, Ras.UpperLeftY, 6)
        ' LowerRightY is 4000020 - 2 * 10 for the two rows.
        Assert.Equal(4000000, Ras.LowerRightY, 6)
        ' RasterVals is indexed (column, row): cell (2, 1) is byte 1 * 4 + 2 = 6 counting from
        ' zero, which is 70. The bitmap shows the raw byte as grey, so pixel (1, 0) has red 20.
        Assert.Equal(70.0F, Ras.RasterVals(2, 1))
        Assert.Equal(20, Ras.emBitmap.GetPixel(1, 0).R)
    End Sub

    <Fact>
    Public Sub BuiltInTiffReaderLoadsRgbGeoTiffAndExtractsTheAreaAskedFor()
        Dim Red As Byte() = {200, 201, 202, 203, 204, 205, 206, 207}
        Dim Green As Byte() = {100, 101, 102, 103, 104, 105, 106, 107}
        Dim Blue As Byte() = {10, 11, 12, 13, 14, 15, 16, 17}
        Dim TifFile As String = MakeGeoTiff("rgb", 4, 2, New Byte()() {Red, Green, Blue})
        Assert.Equal(3, (New TiffReader.TiffFunctions).GetTifInfo(TifFile).BandCount)

        Dim Ras As GK_RasterLayer = (New TiffReader.TiffFunctions).ReadTif(TifFile)
        Assert.Equal(Structures.LayerSource.MB_TIFFile, Ras.RasterSource)
        ' Worked: pixel (2, 1) is sample 6 of each band (red 206, green 106, blue 16), so the
        ' bands land in file order.
        Assert.Equal(Color.FromArgb(206, 106, 16).ToArgb(), Ras.emBitmap.GetPixel(2, 1).ToArgb())

        ' The right half of the top row: pixels (2, 0) and (3, 0).
        Dim Part As GK_RasterLayer = (New TiffReader.TiffFunctions).ExtractRasterFromTIF(TifFile, New Extents(500020, 4000020, 500040, 4000010), Structures.VegIndexSelection.NDVIRed)
        Assert.Equal(2, Part.RasterWidth)
        Assert.Equal(1, Part.RasterHeight)
        Assert.Equal(500020, Part.UpperLeftX, 6)
        Assert.Equal(Color.FromArgb(203, 103, 13).ToArgb(), Part.emBitmap.GetPixel(1, 0).ToArgb())
    End Sub

    <Fact>
    Public Sub GeoTiffsLoadedThroughGdalWithoutWorldFileReadBackTheirCells()
        ' -a_nodata none leaves the Byte and UInt16 grids without a no-data value, while the
        ' Float32 grid keeps the source's -9999.
        Dim ByteTif As String = GdalGrid("byte.tif", {"23 100 200", "0 7 254"}, "-ot Byte -a_nodata none -a_srs EPSG:32614")
        Dim UIntTif As String = GdalGrid("uint.tif", {"2500 1000 2540", "1500 0 2000"}, "-ot UInt16 -a_nodata none -a_srs EPSG:32614")
        Dim FloatTif As String = GdalGrid("float.tif", {"3.5 1 3.54", "1.5 2.5 -9999"}, "-ot Float32 -a_srs EPSG:32614")
        Dim HighTif As String = GdalGrid("high.tif", {"40000 0"}, "-ot UInt16 -a_nodata none -a_srs EPSG:32614")
        ' Gdal.AllRegister registers GDAL's drivers, which must happen before GDAL can open any of
        ' these files.
        OSGeo.GDAL.Gdal.AllRegister()
        Using Map As New MapDisplayControl
            For Each TifFile In {ByteTif, UIntTif, FloatTif, HighTif}
                Map.LoadGeoTIFWithGDAL(TifFile)
            Next
            Assert.Equal(500000, Map.GetAccessToRaster(ByteTif).UpperLeftX, 6)
            ' A world point falls in column floor((X - 500000) / 10) and row floor((top - Y) /
            ' 10). So (500005, 4000015) is cell (0, 0), holding 23, and (500025, 4000005) is cell
            ' (2, 1), holding 254.
            Assert.Equal(23.0F, ValueAt(Map, ByteTif, 500005, 4000015))
            Assert.Equal(254.0F, ValueAt(Map, ByteTif, 500025, 4000005))
            ' 16-bit and float cells read back to one of 254 steps of their range.
            Assert.Equal(2500.0F, ValueAt(Map, UIntTif, 500005, 4000015), 1)
            ' Without a no-data value, a 0 cell is a value.
            Assert.Equal(0.0F, ValueAt(Map, UIntTif, 500015, 4000005), 1)
            ' 16-bit cells above 32767 are values too.
            Assert.Equal(40000.0F, ValueAt(Map, HighTif, 500005, 4000005), 1)
            ' Worked steps: the UInt16 grid spans 0 to 2540, so 254 steps are 10 apart and 2500
            ' sits on one. HighTif's single row has its top at 4000010, so its first cell, 40000,
            ' is also its range's top. The Float32 values span 1 to 3.54, steps of 0.01, so 3.5 at
            ' cell (0, 0) and 1 at cell (1, 0) read back within 3 places.
            Assert.Equal(3.5F, ValueAt(Map, FloatTif, 500005, 4000015), 3)
            Assert.Equal(1.0F, ValueAt(Map, FloatTif, 500015, 4000015), 3)
            ' Cell (2, 1) of the float grid is the -9999 source cell, that file's no-data value.
            Assert.Equal(NullCell, ValueAt(Map, FloatTif, 500025, 4000005))
        End Using
    End Sub

    <Fact>
    Public Sub RgbGeoTiffLoadedThroughGdalTakesTheBandsChosenInItsDialog()
        Dim TifFile As String = MakeGeoTiff("gdalrgb", 4, 2, New Byte()() {New Byte() {200, 201, 202, 203, 204, 205, 206, 207},
                                                                         New Byte() {100, 101, 102, 103, 104, 105, 106, 107},
                                                                         New Byte() {10, 11, 12, 13, 14, 15, 16, 17}})
        ' Without a world file the map asks for the bands in its dialog: blue, green, red here.
        Dim Label As String = Nothing
        ' The handler stands in for the user. Once the band dialog is visible, it records the band
        ' count label, sets red to band 3 and blue to band 1, and presses Apply. Green is left
        ' alone and comes out as band 2 in the check below.
        Dim Answer As EventHandler = Sub(s, e)
                                         Dim D As DialogBandSel = Application.OpenForms.OfType(Of DialogBandSel).FirstOrDefault(Function(F) F.Visible)
                                         ' Idle fires again and again. The Label check makes the
                                         ' handler answer only the first visible dialog, and it
                                         ' returns at once while no dialog is shown.
                                         If D Is Nothing OrElse Label IsNot Nothing Then Return
                                         Label = D.Controls.Find("lblBandCount", True)(0).Text
                                         D.Controls.Find("cmbRed", True)(0).Text = "3"
                                         D.Controls.Find("cmbBlue", True)(0).Text = "1"
                                         CType(D.Controls.Find("btnApply", True)(0), Button).PerformClick()
                                     End Sub
        ' Application.Idle is a shared event, so the handler is removed in Finally; left attached,
        ' it would keep answering dialogs in later tests of the same process.
        AddHandler Application.Idle, Answer
        OSGeo.GDAL.Gdal.AllRegister()
        Try
            Using Map As New MapDisplayControl
                Map.LoadGeoTIFWithGDAL(TifFile)
                ' Label stays Nothing if no dialog was shown, failing this check.
                Assert.Equal("Number of Bands=3", Label)
                Dim Ras As GK_RasterLayer = Map.GetAccessToRaster(TifFile)
                Assert.Equal(Structures.LayerSource.MB_TIFFile, Ras.RasterSource)
                ' Worked: pixel (2, 1) takes sample 6 of each band. With red from band 3 and blue
                ' from band 1 it is (16, 106, 206), the built-in reader's colours with red and
                ' blue swapped.
                Assert.Equal(Color.FromArgb(16, 106, 206).ToArgb(), Ras.emBitmap.GetPixel(2, 1).ToArgb())
            End Using
        Finally
            RemoveHandler Application.Idle, Answer
        End Try
    End Sub

    <Fact>
    Public Sub TiffLibraryReaderLoadsSixteenBitRgbAndTiledFloatImages()
        ' One 16-bit RGB pixel of red 40000, green 20000 and blue 60000, stored band after band.
        Dim RawFile As String = TempFile("rgb16.bsq")
        File.WriteAllBytes(RawFile, New UShort() {40000, 20000, 60000}.SelectMany(Function(V) BitConverter.GetBytes(V)).ToArray())
        File.WriteAllText(Path.ChangeExtension(RawFile, ".hdr"), "BYTEORDER I" & vbLf & "NROWS 1" & vbLf & "NCOLS 1" & vbLf & "NBANDS 3" & vbLf & "NBITS 16" & vbLf & "LAYOUT BSQ" & vbLf)
        RunGdal("gdal_translate", "-q -co PHOTOMETRIC=RGB """ & RawFile & """ """ & TempFile("rgb16.tif") & """")
        ' Worked: 40000 * 255 / 65536 is 155.6, 20000 gives 77.8 and 60000 gives 233.4, which
        ' round to 156, 78 and 233.
        Using Img As Bitmap = CType(New imgLibTiffDotNet().ReadTif(TempFile("rgb16.tif")), Bitmap)
            ' Each sample keeps its share of 65536 in 255 steps.
            Assert.Equal(Color.FromArgb(156, 78, 233).ToArgb(), Img.GetPixel(0, 0).ToArgb())
        End Using

        ' A tiled Float32 image of 10 to 80, its range in the statistics gdalinfo leaves beside it.
        Dim FloatTif As String = GdalGrid("tiled.tif", {"10 20 30 40", "50 60 70 80"}, "-ot Float32 -co TILED=YES -co BLOCKXSIZE=16 -co BLOCKYSIZE=16")
        ' gdalinfo -stats computes a minimum of 10 and a maximum of 80 and stores them in an
        ' .aux.xml file beside the image.
        RunGdal("gdalinfo", "-stats """ & FloatTif & """")
        Using Img As Bitmap = CType(New imgLibTiffDotNet().ReadTif(FloatTif), Bitmap)
            ' Worked: each value maps to (V - 10) / 70 * 255, rounded: 20 gives 36.4, so 36; 50
            ' gives 145.7, so 146; 70 gives 218.6, so 219. The 16 x 16 tile holds the whole 4 x 2
            ' image, so both rows come from one tile.
            Assert.Equal(36, Img.GetPixel(1, 0).R)
            ' The last row is read too.
            Assert.Equal(146, Img.GetPixel(0, 1).R)
            Assert.Equal(219, Img.GetPixel(2, 1).R)
        End Using
    End Sub

    <Fact>
    Public Sub BilFileWithGdalHeaderReadsItsSixteenBitCells()
        ' The .hdr lines end in LF and pad their keys with spaces, as GDAL writes them.
        Dim BilFile As String = GdalGrid("dem.bil", {"1 2 3", "4 5 600"}, "-of EHdr -ot Int16")
        Using Map As New MapDisplayControl
            Map.LoadBILFile(BilFile, "")
            Dim Ras As GK_RasterLayer = Map.GetAccessToRaster(BilFile)
            Assert.Equal(3, Ras.RasterWidth)
            ' The corners are the ESRI source's: 3 columns of 10 m from 500000, and 2 rows up from
            ' 4000000.
            Assert.Equal({500000.0, 4000020.0, 500030.0, 4000000.0}, {Ras.UpperLeftX, Ras.UpperLeftY, Ras.LowerRightX, Ras.LowerRightY})
            ' RasterVals is (column, row): 600 is the last cell of the bottom row, and 2 the
            ' middle of the top row. A value of 600 needs both bytes of the Int16.
            Assert.Equal(600.0F, Ras.RasterVals(2, 1))
            Assert.Equal(2.0F, Ras.RasterVals(1, 0))
        End Using
    End Sub

    <Fact>
    Public Sub EsriAsciiGridWrittenByGdalReadsWithNoDataCells()
        ' AAIGrid keeps the -9999 no-data value of the source grid.
        Dim AscFile As String = GdalGrid("grid.asc", {"-9999 12.5 12.5", "7 7 7"}, "-of AAIGrid")
        Using Map As New MapDisplayControl
            Assert.True(Map.LoadESRI_ASCIIGrid(AscFile))
            Dim Ras As GK_RasterLayer = Map.GetAccessToRaster(AscFile)
            Assert.Equal(3, Ras.RasterWidth)
            Assert.Equal(4000020, Ras.UpperLeftY, 6)
            ' Worked: the top row "-9999 12.5 12.5" gives cell (0, 0) as no data and (1, 0) as
            ' 12.5; cell (2, 1) is from the bottom row of sevens.
            Assert.Equal(NullCell, Ras.RasterVals(0, 0))
            Assert.Equal(12.5F, Ras.RasterVals(1, 0))
            Assert.Equal(7.0F, Ras.RasterVals(2, 1))
            ' A minimum of 7 shows the -9999 cell did not count as a value.
            Assert.Equal(7.0, Ras.MinValue, 6)
        End Using
    End Sub

    <Fact>
    Public Sub SurferGridsLoadIntoAnEmptyMapAtTheirNodesAndSaveWhereGdalFindsThem()
        Dim Rows As String() = {"1 2 3", "4 5 -9999"}
        ' GSBG and GS7BG are GDAL's Surfer 6 and Surfer 7 binary grid formats. Both copies hold
        ' the same rows, with the last cell as no data.
        Dim Grids As String() = {GdalGrid("six.grd", Rows, "-of GSBG"), GdalGrid("seven.grd", Rows, "-of GS7BG")}
        Using Map As New MapDisplayControl
            ' The palette folder and default colour table are set before the first load into the
            ' empty map, and that load is expected to scale the map.
            Map.PalettePath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Color Tables")
            Map.DefaultColorTable = "Rainbow.COL_TAB"
            Assert.True(Map.LoadSurferGrid(Grids(0)))
            Assert.True(Map.IsMapScaled)
            Assert.True(Map.LoadSurferGrid(Grids(1)))
            ' The files hold the first and last cell centres.
            For Each GrdFile In Grids
                Dim Ras As GK_RasterLayer = Map.GetAccessToRaster(GrdFile)
                ' Worked: with centres running from 500005 to 500025 and from 4000005 to 4000015,
                ' half a 10 m cell on each side gives the edges 500000, 500030, 4000000 and
                ' 4000020 checked here.
                Assert.Equal({500000.0, 4000020.0, 500030.0, 4000000.0, 10.0}, {Ras.UpperLeftX, Ras.UpperLeftY, Ras.LowerRightX, Ras.LowerRightY, Ras.XResolution})
                ' Cell (2, 1), -9999 in the source, comes back as NullCell in both formats.
                Assert.Equal({1.0F, 3.0F, 5.0F, NullCell}, {Ras.RasterVals(0, 0), Ras.RasterVals(2, 0), Ras.RasterVals(1, 1), Ras.RasterVals(2, 1)})
            Next

            Dim Saved As String = TempFile("saved.grd")
            ' The first grid's layer is looked up by its file name and saved. GDAL then opens the
            ' saved file on its own.
            Map.SaveSurfaceAsSurferGrid(Grids(0), Saved)
            OSGeo.GDAL.Gdal.AllRegister()
            Using DS As OSGeo.GDAL.Dataset = OSGeo.GDAL.Gdal.Open(Saved, OSGeo.GDAL.Access.GA_ReadOnly)
                Dim GT(5) As Double
                DS.GetGeoTransform(GT)
                ' GDAL's geotransform holds the top-left corner in GT(0) and GT(3) and the cell
                ' size in GT(1) and GT(5), which is negative for rows running down. So the saved
                ' file leads GDAL to the same edges the map loaded.
                Assert.Equal({500000.0, 10.0, 4000020.0, -10.0}, {GT(0), GT(1), GT(3), GT(5)})
            End Using

            ' Saved as Surfer 7, its tagged sections read back in GDAL and in the map.
            Dim Saved7 As String = TempFile("saved7.grd")
            ' SaveSurfer7Grid takes the layer and its value array separately, both from the loaded
            ' Surfer 7 grid, and reports success as True.
            Assert.True((New SurferOperations.SurferLib).SaveSurfer7Grid(Map.GetAccessToRaster(Grids(1)), Map.GetAccessToRaster(Grids(1)).RasterVals, Saved7))
            Using DS As OSGeo.GDAL.Dataset = OSGeo.GDAL.Gdal.Open(Saved7, OSGeo.GDAL.Access.GA_ReadOnly)
                Dim GT(5) As Double
                DS.GetGeoTransform(GT)
                Assert.Equal({500000.0, 10.0, 4000020.0, -10.0}, {GT(0), GT(1), GT(3), GT(5)})
            End Using
            ' Loading the saved file into the same map adds a layer keyed by the new path, and its
            ' corners and cells must match the source's.
            Assert.True(Map.LoadSurferGrid(Saved7))
            Dim Ras7 As GK_RasterLayer = Map.GetAccessToRaster(Saved7)
            Assert.Equal({500000.0, 4000020.0, 500030.0, 4000000.0}, {Ras7.UpperLeftX, Ras7.UpperLeftY, Ras7.LowerRightX, Ras7.LowerRightY})
            Assert.Equal({1.0F, 3.0F, 5.0F, NullCell}, {Ras7.RasterVals(0, 0), Ras7.RasterVals(2, 0), Ras7.RasterVals(1, 1), Ras7.RasterVals(2, 1)})
        End Using
    End Sub

    ' A LAS 1.2 file of point format 0 with scale 0.01 and offset (500000, 4000000, 0), bounds 500000..500020 and
    ' 4000000..4000020. Each point is (x, y, z, class).
    Private Function MakeLas(ByVal Name As String, ByVal Points As Double()()) As String
        ' BinaryWriter writes every field little-endian, in the header's order. Worked: the field
        ' sizes add up to 227 bytes, the header size and point offset written below, so the points
        ' follow the header directly with no variable-length records.
        Dim LasFile As String = TempFile(Name)
        Using BW As New BinaryWriter(File.Create(LasFile))
            BW.Write(Encoding.ASCII.GetBytes("LASF"))
            BW.Write(CUShort(0)) : BW.Write(CUShort(0)) : BW.Write(0) : BW.Write(CUShort(0)) : BW.Write(CUShort(0))
            BW.Write(New Byte(7) {})
            BW.Write(CByte(1)) : BW.Write(CByte(2))
            BW.Write(New Byte(63) {})
            BW.Write(CUShort(1)) : BW.Write(CUShort(2024)) : BW.Write(CUShort(227))
            ' A point offset of 227 equals the header size written just above, and 20 is each
            ' point's record length.
            BW.Write(227) : BW.Write(0) : BW.Write(CByte(0)) : BW.Write(CUShort(20))
            ' The point count is written twice: once as the legacy total, then as the first of
            ' five counts by return.
            BW.Write(Points.Length)
            BW.Write(Points.Length) : BW.Write(0) : BW.Write(0) : BW.Write(0) : BW.Write(0)
            ' Scales, then offsets, then the maximum and minimum of X, Y and Z, maximum first.
            ' These are fixed, so every point given must lie within 500000 to 500020 and 4000000
            ' to 4000020.
            For Each D As Double In {0.01, 0.01, 0.01, 500000, 4000000, 0, 500020, 500000, 4000020, 4000000, 1000, 0}
                BW.Write(D)
            Next
            For Each P In Points
                ' Each coordinate is stored as (value - offset) / scale: X 500002 becomes 200 and
                ' Y 4000018 becomes 1800. Z has offset 0, so 100 becomes 10000.
                BW.Write(CInt((P(0) - 500000) / 0.01)) : BW.Write(CInt((P(1) - 4000000) / 0.01)) : BW.Write(CInt(P(2) / 0.01))
                ' Worked: three 4-byte integers, then 2 + 1 + 1 + 1 + 1 + 2 bytes, make the
                ' 20-byte record. The class is the second of the single bytes.
                BW.Write(CUShort(0)) : BW.Write(CByte(9)) : BW.Write(CByte(P(3))) : BW.Write(CByte(0)) : BW.Write(CByte(0)) : BW.Write(CUShort(0))
            Next
        End Using
        Return LasFile
    End Function

    <Fact>
    Public Sub LasPointsOfTheChosenClassesAreGriddedAsCellMeans()
        Dim LasFile As String = MakeLas("ground.las", New Double()() {
            New Double() {500002, 4000018, 100, 2}, New Double() {500004, 4000016, 104, 2},
            New Double() {500015, 4000005, 50, 2}, New Double() {500015, 4000015, 999, 7}, New Double() {500012, 4000012, 80, 2}})
        Dim Ground As New List(Of Integer) From {2}

        ' Worked: 10 m cells over the 20 m bounds give a 2 x 2 grid. The class 2 points at
        ' (500002, 4000018) and (500004, 4000016) share cell (0, 0), with mean (100 + 104) / 2 =
        ' 102. The point at (500012, 4000012) is cell (1, 0), 80, and the one at (500015, 4000005)
        ' is cell (1, 1), 50.
        Dim Ras As GK_RasterLayer = (New imgLASTools).ReadLASToRaster(New String() {LasFile}, TempFile("ground.grd"), 10, Ground, False)
        Assert.Equal(2, Ras.RasterWidth)
        Assert.Equal(2, Ras.RasterHeight)
        Assert.Equal(500000, Ras.UpperLeftX, 6)
        Assert.Equal(4000020, Ras.UpperLeftY, 6)
        ' The class 7 point at (500015, 4000015) also falls in cell (1, 0). Had it counted, the
        ' mean there would be (80 + 999) / 2 rather than 80.
        Assert.Equal(102.0F, Ras.RasterVals(0, 0), 3)
        Assert.Equal(50.0F, Ras.RasterVals(1, 1), 3)
        Assert.Equal(80.0F, Ras.RasterVals(1, 0), 3)
        ' No class 2 point lies in the lower left cell, so it is no data.
        Assert.Equal(NullCell, Ras.RasterVals(0, 1))

        ' The right column only, in feet.
        Dim Part As GK_RasterLayer = (New imgLASTools).ExtractRasterByExtentsFromLASFiles(New String() {LasFile}, TempFile("part.grd"), New Extents(500010, 4000020, 500020, 4000000), 10, Ground, True)
        ' The extents keep only the column from 500010 to 500020, in both rows. With True as the
        ' last argument, values come in feet: 80 m becomes 80 * 3.280839895, about 262.47.
        Assert.Equal(1, Part.RasterWidth)
        Assert.Equal(2, Part.RasterHeight)
        Assert.Equal(500010, Part.UpperLeftX, 6)
        Assert.Equal(80 * 3.280839895, Part.RasterVals(0, 0), 2)
        Assert.Equal(50 * 3.280839895, Part.RasterVals(0, 1), 2)
    End Sub

    <Fact>
    Public Sub WinMobileYieldLogGivesOnePointPerInnerRecord()
        Dim LogFile As String = TempFile("field.GKT_YLD")
        Using BW As New BinaryWriter(File.Create(LogFile))
            For I As Integer = 0 To 7
                ' Five stray bytes break the fifth record; reading goes on from the sixth.
                If I = 4 Then BW.Write(New Byte() {1, 2, 3, 4, 5})
                BW.Write(35.2 + I * 0.0001) : BW.Write(-97.5)
                BW.Write(4.5F) : BW.Write(90.0F) : BW.Write(300.0) : BW.Write(CLng(1700000000 + I)) : BW.Write(0.9F) : BW.Write(True)
                BW.Write(500.0F) : BW.Write(1200) : BW.Write(1) : BW.Write("L1") : BW.Write(CSng(150 + I)) : BW.Write(3.5F) : BW.Write(6.0F) : BW.Write(360) : BW.Write(1.0F)
            Next
        End Using

        Dim Layer As GK_DrawingLayer = (New LorleVelObjects.WinMobileYieldLogReader).ReadYieldFile(LogFile, False, 0, 0, New Panel)
        ' With no delay the first and last records give no point.
        Assert.Equal({151.0F, 152, 153, 155, 156}, Layer.LayerDataTable.Rows.Cast(Of DataRow).Select(Function(R) CSng(R("Yield"))))
        ' Row 3 is record 5, since records 0, 4 and 7 give no rows. Its altitude is the 300.0
        ' written fifth in each record.
        Assert.Equal(300.0F, CSng(Layer.LayerDataTable.Rows(3)("Altitude")))
        Dim X As Double = -97.5, Y As Double = 35.2001
        CommonFunctions.ConvertGeotoUTM(X, Y, 14)
        ' Layer(0) is record 1, at latitude 35.2001. ConvertGeotoUTM converts X and Y in place to
        ' zone 14, and they are compared to whole metres.
        Assert.Equal(Y, Layer(0).Vertices(0).Y, 0)
        Assert.Equal(X, Layer(0).Vertices(0).X, 0)
        ' The sites handed to the yield editor take the same records.
        Dim Sites As List(Of YieldEditor.BinaryYieldSite) = (New LorleVelObjects.WinMobileYieldLogReader).GetBinaryYieldSites(LogFile)
        ' The sites keep records 0 and 7 and drop only the broken record 4, whose time would have
        ' been 1700000004.
        Assert.Equal({1700000000, 1700000001, 1700000002, 1700000003, 1700000005, 1700000006, 1700000007}, Sites.Select(Function(S) S.Time1970))
    End Sub

    <Fact>
    Public Sub MapInfoInterchangeFileLoadsAsUtmLayerWithItsTable()
        Dim MifFile As String = TempFile("wells.mif")
        ' The points are written longitude first, then latitude. The .mid below holds one row per
        ' object, in the same order.
        File.WriteAllText(MifFile, String.Join(vbLf, "Version 300", "Charset ""Neutral""", "Delimiter "","" ", "CoordSys Earth Projection 1, 104",
                                               "Columns 1", "  Name Char(10)", "Data", "", "Point -97.5 35.2", "Point -97.4 35.3") & vbLf)
        File.WriteAllText(Path.ChangeExtension(MifFile, ".mid"), """Well1""" & vbLf & """Well2""" & vbLf)

        ' Worked: Well2 pairs with the second point. The first point, converted to zone 14 the
        ' same way, is compared to whole metres.
        Dim Layer As GK_DrawingLayer = (New MapInfo.MapInfoApi).ReadMapInfoFile(MifFile, 14, New frmProgress)
        Assert.Equal(2, Layer.Count)
        Assert.Equal(Structures.LayerSource.MAPINFOMidMif, Layer.LayerSource)
        Assert.Equal("Well2", Layer.LayerDataTable.Rows(1)("Name"))
        Dim X As Double = -97.5, Y As Double = 35.2
        CommonFunctions.ConvertGeotoUTM(X, Y, 14)
        Assert.Equal(X, Layer(0).Vertices(0).X, 0)
        Assert.Equal(Y, Layer(0).Vertices(0).Y, 0)
    End Sub

    ' An 8 x 8 JPEG with an EXIF APP1 segment holding only a GPS IFD: 35° 12' N, 97° 30' W.
    Private Function MakeGeotaggedJpeg(ByVal Name As String) As String
        Dim Plain As Byte()
        ' A new 8 x 8 bitmap is blank, and saved as JPEG it comes out dark, which the drawing
        ' check below relies on.
        Using Bmp As New Bitmap(8, 8), MS As New MemoryStream
            Bmp.Save(MS, Imaging.ImageFormat.Jpeg)
            Plain = MS.ToArray()
        End Using
        Dim Tiff As New MemoryStream
        ' leaveOpen True keeps the MemoryStream usable after the writer is disposed, so its bytes
        ' can be read below.
        Using BW As New BinaryWriter(Tiff, Encoding.ASCII, True)
            ' "II" marks the TIFF block little-endian, matching BinaryWriter. 42 is the TIFF magic
            ' number, and 8 is the offset of IFD0, right after this header.
            BW.Write(Encoding.ASCII.GetBytes("II")) : BW.Write(CUShort(42)) : BW.Write(8)
            ' IFD0: one entry pointing at the GPS IFD at offset 26.
            BW.Write(CUShort(1)) : BW.Write(CUShort(&H8825)) : BW.Write(CUShort(4)) : BW.Write(1) : BW.Write(26) : BW.Write(0)
            ' GPS IFD: 4 entries, rationals after it at 80 and 104.
            BW.Write(CUShort(4))
            ' Worked offsets: IFD0 takes 2 + 12 + 4 = 18 bytes from 8, ending at 26. The GPS IFD
            ' takes 2 + 4 * 12 + 4 = 54, ending at 80, where the three 8-byte latitude rationals
            ' run to 104. Tags 1 and 3 hold the N and W references inline; tags 2 and 4 point to
            ' the rational triples.
            BW.Write(CUShort(1)) : BW.Write(CUShort(2)) : BW.Write(2) : BW.Write(Encoding.ASCII.GetBytes("N" & ChrW(0) & ChrW(0) & ChrW(0)))
            BW.Write(CUShort(2)) : BW.Write(CUShort(5)) : BW.Write(3) : BW.Write(80)
            BW.Write(CUShort(3)) : BW.Write(CUShort(2)) : BW.Write(2) : BW.Write(Encoding.ASCII.GetBytes("W" & ChrW(0) & ChrW(0) & ChrW(0)))
            BW.Write(CUShort(4)) : BW.Write(CUShort(5)) : BW.Write(3) : BW.Write(104)
            ' A next-IFD offset of 0 ends the GPS IFD.
            BW.Write(0)
            ' Six rationals, each a numerator and a denominator: 35/1, 12/1, 0/1 is 35 + 12/60 =
            ' 35.2 degrees, and 97/1, 30/1, 0/1 with W is -97.5.
            For Each R As Integer In {35, 1, 12, 1, 0, 1, 97, 1, 30, 1, 0, 1}
                BW.Write(R)
            Next
        End Using
        ' Offsets inside the block count from the "II", so the six-byte "Exif" header placed
        ' before it does not shift them.
        Dim Exif As Byte() = Encoding.ASCII.GetBytes("Exif" & ChrW(0) & ChrW(0)).Concat(Tiff.ToArray()).ToArray()
        ' The APP1 length is big-endian and counts its own two bytes but not the marker. Worked:
        ' the TIFF block is 8 + 18 + 54 + 48 = 128 bytes, Exif is 134, and the length is 136,
        ' written as the bytes 0 and 136.
        Dim Out As New List(Of Byte) From {&HFF, &HD8, &HFF, &HE1, CByte((Exif.Length + 2) \ 256), CByte((Exif.Length + 2) Mod 256)}
        Out.AddRange(Exif)
        ' Skipping the saved JPEG's first two bytes, its start-of-image marker, puts APP1 straight
        ' after the marker written above.
        Out.AddRange(Plain.Skip(2))
        Dim JpgFile As String = TempFile(Name)
        File.WriteAllBytes(JpgFile, Out.ToArray())
        Return JpgFile
    End Function

    <Fact>
    Public Sub GeotaggedPhotoIsPlacedAtItsGpsPositionInUtm()
        ' The constructor is given only the file, so the position must come from its GPS IFD; it
        ' is compared to 0.1 m.
        Dim Photo As New GK_GeoTagPhoto(MakeGeotaggedJpeg("photo.jpg"))
        Dim X As Double = -97.5, Y As Double = 35.2
        CommonFunctions.ConvertGeotoUTM(X, Y, 14)
        Assert.Equal(X, Photo.Vertices(0).X, 1)
        Assert.Equal(Y, Photo.Vertices(0).Y, 1)
        Assert.Equal(100, Photo.ThumnailImage.Width)
        ' Drawn at a metre a pixel, its 100 x 100 thumbnail is centred across the point and starts half its height below.
        Using Canvas As New Bitmap(300, 300), G As Graphics = Graphics.FromImage(Canvas)
            G.Clear(Color.White)
            ' Worked: at 1 m a pixel, a left edge of X - 150 and a top of Y + 100 put the photo's
            ' point at pixel (150, 100). Centred across it, the thumbnail covers columns 100 to
            ' 199, and starting 50 below, rows 150 to 249.
            Photo.Draw(New drawParameters With {.DestGraphics = G, .grScaleLeft = X - 150, .grScaleTop = Y + 100, .MetersPerGraphicsPixX = 1, .MetersPerGraphicsPixY = 1})
            ' (150, 200) lies inside the thumbnail, dark from the blank image, while (150, 120)
            ' lies above it and stays white.
            Assert.True(Canvas.GetPixel(150, 200).R < 50)
            Assert.Equal(Color.White.ToArgb, Canvas.GetPixel(150, 120).ToArgb)
        End Using
    End Sub

    <Fact>
    Public Sub Kml22RegionLodReadsAPixelLimitAbove127()
        ' 128 is one more than 127, the largest SByte. The placemark's coordinates are held as a
        ' single string.
        Dim Xml As String = "<kml xmlns=""http://www.opengis.net/kml/2.2""><Document><Folder><GroundOverlay><Region><Lod>" &
            "<minLodPixels>128</minLodPixels><maxLodPixels>1024</maxLodPixels></Lod></Region></GroundOverlay></Folder>" &
            "<Placemark><name>Row 1</name><LineString><coordinates>-97.5,35.2,0 -97.4,35.2,0</coordinates></LineString></Placemark></Document></kml>"
        Dim Ser As New Xml.Serialization.XmlSerializer(GetType(KMZFile2.kml))
        ' XmlSerializer throws when an element's text does not fit its field's type, so reaching
        ' the checks shows minLodPixels 128 was read.
        Dim Doc As KMZFile2.kml = DirectCast(Ser.Deserialize(New StringReader(Xml)), KMZFile2.kml)
        Assert.Equal(1024, Doc.Document.Folder.GroundOverlay.Region.Lod.maxLodPixels)
        Assert.Equal("-97.5,35.2,0 -97.4,35.2,0", Doc.Document.Placemark.LineString.coordinates)
        ' The placemark is written back in the 2.2 namespace too, so it reads again.
        Dim Written As New StringWriter
        ' Serializing, then deserializing the written text, checks that the placemark survives the
        ' round trip.
        Ser.Serialize(Written, Doc)
        Assert.Equal("Row 1", DirectCast(Ser.Deserialize(New StringReader(Written.ToString())), KMZFile2.kml).Document.Placemark.name)
    End Sub
End Class
