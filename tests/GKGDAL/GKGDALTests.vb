Imports System.IO
Imports System.Drawing.Imaging
Imports Xunit
Imports OSGeo.GDAL
Imports OSGeo.OSR
Imports GK_GDAL

''' <summary>
''' GK_GDAL's jobs on small rasters and shapefiles each test makes in its own temp folder, with GDAL set up by
''' GdalHelper.Configure as the program does.
''' </summary>
Public Class GKGDALTests
    Implements IDisposable

    ''' <summary>
    ''' A GUID-named folder per test instance, so rasters and shapefiles from different tests never
    ''' share a path.
    ''' </summary>
    Private ReadOnly TempFolder As String = Path.Combine(Path.GetTempPath(), "GKGDALTests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(TempFolder)
        ' Called before each test's first GDAL call, with the test's own folder.
        GdalHelper.Configure(TempFolder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(TempFolder, True)
    End Sub

    ' Writes one band from Values (row, column) through GK_GDAL, with the top left corner and a square cell size.
    Private Function MakeRaster(ByVal Name As String, ByVal Values(,) As Single, ByVal EPSG As Integer, ByVal X As Double, ByVal Y As Double, ByVal Res As Double) As String
        ' Values is indexed (row, column), so GetLength(1) gives the columns and GetLength(0) the
        ' rows.
        Dim FileName As String = Path.Combine(TempFolder, Name)
        Dim Cols As Integer = Values.GetLength(1), Rows As Integer = Values.GetLength(0)
        ' The geotransform {X, Res, 0, Y, 0, -Res} is north-up: cell (r, c) starts at X + Res·c, Y
        ' − Res·r. With Res 30 from (500000, 4000000), cell (2, 3) starts at (500090, 3999940).
        GdalRaster.WriteRasterFromArray(FileName, 0, 0, Cols, Rows, Values, Cols, Rows, 1, New Double() {X, Res, 0, Y, 0, -Res}, EPSG)
        Return FileName
    End Function

    Private Shared Function ReadBand(ByVal FileName As String, ByVal BandNumber As Integer) As Single()
        Dim DS As Dataset = Gdal.Open(FileName, Access.GA_ReadOnly)
        Dim B As Band = DS.GetRasterBand(BandNumber)
        ' The band is read into one flat array in row order, so cell (row, col) is at row·XSize +
        ' col, as in the index 18 * 30 + 15 below.
        Dim Values(B.XSize * B.YSize - 1) As Single
        ' Pixel and line spacing of 0 tell GDAL to pack the values tightly, one row after another.
        B.ReadRaster(0, 0, B.XSize, B.YSize, Values, B.XSize, B.YSize, 0, 0)
        DS.Dispose()
        Return Values
    End Function

    ' Geotransform, size and EPSG code of a raster (0 when it has no projection).
    Private Shared Function Describe(ByVal FileName As String, ByRef XSize As Integer, ByRef YSize As Integer, ByRef EPSG As Integer) As Double()
        Dim DS As Dataset = Gdal.Open(FileName, Access.GA_ReadOnly)
        Dim GT(5) As Double
        DS.GetGeoTransform(GT)
        XSize = DS.RasterXSize : YSize = DS.RasterYSize
        Dim Wkt As String = DS.GetProjection()
        Dim SRS As New SpatialReference("")
        SRS.ImportFromWkt(Wkt)
        ' GetAuthorityCode(Nothing) reads the root authority code. It gives Nothing when there is
        ' none, which becomes 0.
        EPSG = CInt(If(SRS.GetAuthorityCode(Nothing), "0"))
        SRS.Dispose()
        DS.Dispose()
        Return GT
    End Function

    <Fact>
    Public Sub WriteRasterFromArray_WritesValuesProjectionAndTransform()
        Dim Values(2, 3) As Single
        For R As Integer = 0 To 2
            For C As Integer = 0 To 3
                ' Each cell holds 10·row + col, so its value shows where it came from. For
                ' example, (2, 3) holds 23.
                Values(R, C) = R * 10 + C
            Next
        Next
        Dim FileName As String = MakeRaster("grid.tif", Values, 32614, 500000, 4000000, 30)

        ' Read back in row order, the values are 0–3, 10–13, 20–23.
        Assert.Equal(New Single() {0, 1, 2, 3, 10, 11, 12, 13, 20, 21, 22, 23}, ReadBand(FileName, 1))
        Dim XSize, YSize, EPSG As Integer
        Assert.Equal(New Double() {500000, 30, 0, 4000000, 0, -30}, Describe(FileName, XSize, YSize, EPSG))
        Assert.Equal(32614, EPSG)
    End Sub

    <Fact>
    Public Sub ReprojectRaster_Wgs84ToUtmAtGivenCellSize()
        Dim Values(9, 9) As Single
        For R As Integer = 0 To 9
            For C As Integer = 0 To 9
                Values(R, C) = 7
            Next
        Next
        ' A 10 x 10 grid of 0.001° cells from (-99, 36.01) covers the area to (-98.99, 36), every
        ' cell 7.
        Dim Src As String = MakeRaster("wgs84.tif", Values, 4326, -99, 36.01, 0.001)
        Dim Dst As String = Path.Combine(TempFolder, "utm.tif")

        ' The output cell size is 30 m with nearest-neighbour resampling. The returned affine is
        ' checked against what the written file reports.
        Dim Affine As Double() = GdalRaster.ReprojectRaster(Src, Dst, 4326, 32614, AddressOf GdalRaster.Progress, False, 30, GdalRaster.resample_type.NearestNeightbor)

        ' (-99, 36.01) is (500000, 3985057.60) in UTM zone 14; the far corner (-98.99, 36) is (500901.28, 3983948.50).
        Assert.Equal(500000, Affine(0), 2)
        Assert.Equal(3985057.6, Affine(3), 1)
        Dim XSize, YSize, EPSG As Integer
        Assert.Equal(Affine, Describe(Dst, XSize, YSize, EPSG))
        ' The extent from the corners in the comment above is 901.28 m by 1109.1 m. Divided by 30
        ' that is about 30.04 by 36.97, in line with the 30 x 37 asserted.
        Assert.Equal({30, 37, 32614}, {XSize, YSize, EPSG})
        ' Index 18 * 30 + 15 is row 18, column 15, inside the source's footprint, where nearest
        ' neighbour keeps the value 7.
        Assert.Equal(7.0F, ReadBand(Dst, 1)(18 * 30 + 15))
    End Sub

    <Fact>
    Public Sub DefineRasterProjection_SetsProjectionAndTransformInPlace()
        Dim FileName As String = Path.Combine(TempFolder, "plain.tif")
        ' A 2 x 2 GTiff with no georeferencing. It is disposed at once so the file is written and
        ' closed before the projection is set.
        Gdal.GetDriverByName("GTiff").Create(FileName, 2, 2, 1, DataType.GDT_Byte, Nothing).Dispose()

        ' The origin pair and the x and y cell sizes, with the y size negative. The file is
        ' changed in place, and the return value reports success.
        Assert.True(GdalRaster.DefineRasterProjection(FileName, 32614, New Double() {500000, 4000000}, 30, -30))

        Dim XSize, YSize, EPSG As Integer
        Assert.Equal(New Double() {500000, 30, 0, 4000000, 0, -30}, Describe(FileName, XSize, YSize, EPSG))
        Assert.Equal(32614, EPSG)
    End Sub

    <Fact>
    Public Sub ReprojectPoints_Wgs84LonLatToUtm()
        ' Longitude first: 97.5 W 36 N lies in UTM zone 14 at 635196.249 E, 3984988.804 N.
        Dim P As Double() = GdalVector.ReprojectPoints(-97.5, 36, 4326, 32614)

        ' Both coordinates are compared to 2 decimal places, within a centimetre.
        Assert.Equal(635196.249, P(0), 2)
        Assert.Equal(3984988.804, P(1), 2)
        ' An unknown code is the caller's error to handle, not the end of the process.
        Assert.ThrowsAny(Of Exception)(Function() GdalVector.ReprojectPoints(-97.5, 36, 4326, 999999))
    End Sub

    <Fact>
    Public Sub ShpToKml_WritesTheShapesBesideTheShapefile()
        Dim Shp As String = Path.Combine(TempFolder, "zones.shp")
        Dim Grid As String = MakeRaster("zones.tif", New Single(,) {{1, 2}}, 4326, -97.5, 36, 0.01)
        ' A 1 x 2 grid of 1 and 2 at 0.01° cells. It is polygonized into zones.shp with a ZONE
        ' field, and 0 means success.
        Assert.Equal(0, New GDAL_Functions().PolygonizeRaster(Grid, Shp, "ZONE", -1, 1))

        ClosingShownWindows(Sub() Assert.True(GdalVector.ShpToKml(Shp)))

        Dim Kml As String = File.ReadAllText(Path.ChangeExtension(Shp, ".kml"))
        ' Splitting on "<Placemark>" gives one more piece than there are occurrences, so the two
        ' zones give two placemarks.
        Assert.Equal(2, Kml.Split(New String() {"<Placemark>"}, StringSplitOptions.None).Length - 1)
        Assert.Contains("<SimpleData name=""ZONE"">2</SimpleData>", Kml)
        ' KML lists longitude before latitude. -97.5 + 0.01 = -97.49 is the east edge of the first
        ' cell, and 36.0 is the grid's top.
        Assert.Contains("-97.49,36.0", Kml)
    End Sub

    <Fact>
    Public Sub ConvertTiffToGeoTiffGDAL_ThenConvertTiffUTMNorthToWgs84()
        ' A plain TIFF as the map control saves one, tagged in UTM zone 14 and then taken to WGS84 lat/long.
        Dim Tif As String = Path.Combine(TempFolder, "layer.tif")
        Using Bmp As New Bitmap(8, 8)
            ' GDI+ writes a plain TIFF with no geotags, so the georeferencing below has to come
            ' from ConvertTiffToGeoTiffGDAL.
            Bmp.Save(Tif, ImageFormat.Tiff)
        End Using
        Dim GeoTif As String = Path.Combine(TempFolder, "layer_utm.tif")
        Dim Wgs84Tif As String = Path.Combine(TempFolder, "layer_wgs84.tif")
        Dim Tool As New GDAL_Functions

        ' Both cell sizes are passed as 30, yet the transform read back below has -30 for y, so
        ' the image is stored north-up.
        Assert.Equal(0, Tool.ConvertTiffToGeoTiffGDAL(Tif, GeoTif, 32614, 500000, 4000000, 30, 30))
        Dim XSize, YSize, EPSG As Integer
        Assert.Equal(New Double() {500000, 30, 0, 4000000, 0, -30}, Describe(GeoTif, XSize, YSize, EPSG))
        Assert.Equal(32614, EPSG)

        Assert.Equal(0, Tool.ConvertTiffUTMNorthToWgs84(GeoTif, Wgs84Tif, 14))
        Dim GT As Double() = Describe(Wgs84Tif, XSize, YSize, EPSG)
        ' 500000 E, 4000000 N in zone 14 is 99 W, 36.1447 N.
        Assert.Equal(4326, EPSG)
        Assert.Equal(-99, GT(0), 6)
        ' Six decimal places of a degree is about 0.1 m.
        Assert.Equal(36.1447181, GT(3), 6)
    End Sub

    <Fact>
    Public Sub PolygonizeRaster_WritesOnePolygonPerRunOfEqualCells()
        ' The 1s form one connected run of five cells, the 2s a column of three, and the 3 a
        ' single cell: three runs, so three polygons.
        Dim Grid As String = MakeRaster("dec.grd", New Single(,) {{1, 1, 2}, {1, 1, 2}, {3, 1, 2}}, 32614, 500000, 4000000, 10)
        Dim Shp As String = Path.Combine(TempFolder, "dec.shp")

        Assert.Equal(0, New GDAL_Functions().PolygonizeRaster(Grid, Shp, "YIELD", -1, 1))

        ' The dBase header holds the record count at byte 4 and the first field's name at byte 32.
        Dim Dbf As Byte() = File.ReadAllBytes(Path.ChangeExtension(Shp, ".dbf"))
        ' dBase stores the record count as a little-endian Int32.
        Assert.Equal(3, BitConverter.ToInt32(Dbf, 4))
        ' Field descriptors start after the 32-byte header, with the name in each descriptor's
        ' first bytes.
        Assert.Equal("YIELD", Text.Encoding.ASCII.GetString(Dbf, 32, 5))
    End Sub

    <Fact>
    Public Sub UnstackBands_WritesOneGridPerBandWithZerosAsNoData()
        Dim Src As String = Path.Combine(TempFolder, "agi.tif")
        Dim DS As Dataset = Gdal.GetDriverByName("GTiff").Create(Src, 2, 2, 4, DataType.GDT_Float32, Nothing)
        DS.SetGeoTransform(New Double() {500000, 1, 0, 4000000, 0, -1})
        ' The buffer runs band after band. Band 1 is 0.5–3.5, and bands 2–4 each start with a 0
        ' followed by 10–30, 11–31 and 12–32.
        DS.WriteRaster(0, 0, 2, 2, New Single() {0.5, 1.5, 2.5, 3.5, 0, 10, 20, 30, 0, 11, 21, 31, 0, 12, 22, 32}, 2, 2, 4, New Integer() {1, 2, 3, 4}, 0, 0, 0)
        DS.Dispose()

        ' The names are matched to the bands in order. The files go into the "out" folder, and
        ' ".tif" is the extension for bands that keep their type.
        GdalRaster.UnstackBands(Path.Combine(TempFolder, "out"), Src, New String() {"fieldB", "fieldNIR", "fieldRE", "fieldNDVI"}, ".tif")

        ' A band of another name keeps its type and the given extension; names ending in NIR, RE or NDVI
        ' become .grd grids, zero cells holding the no-data sentinel.
        Dim Out As String = Path.Combine(TempFolder, "out")
        Assert.Equal(New Single() {0.5, 1.5, 2.5, 3.5}, ReadBand(Path.Combine(Out, "fieldB.tif"), 1))
        ' Band 3's first cell was 0, so it reads back as SingleNullVal. The other three keep their
        ' values.
        Assert.Equal(New Single() {RalbeFen.CommonFunctions.SingleNullVal, 11, 21, 31}, ReadBand(Path.Combine(Out, "fieldRE.grd"), 1))
        Assert.True(File.Exists(Path.Combine(Out, "fieldNDVI.grd")))
        Dim XSize, YSize, EPSG As Integer
        ' The split-off grid keeps the source's geotransform.
        Assert.Equal(New Double() {500000, 1, 0, 4000000, 0, -1}, Describe(Path.Combine(Out, "fieldNIR.grd"), XSize, YSize, EPSG))
    End Sub

    <Fact>
    Public Sub CropNullValuesAGIMultiBand_CropsToTheDataPlusFourCells()
        Dim Values(19, 19) As Single
        ' Only a 4 x 4 block, rows and columns 8 to 11, holds data. The rest of the 20 x 20 grid
        ' is 0.
        For R As Integer = 8 To 11
            For C As Integer = 8 To 11
                Values(R, C) = R * 100 + C
            Next
        Next
        Dim Grid As String = MakeRaster("crop.grd", Values, 32614, 0, 20, 1)

        GdalRaster.CropNullValuesAGIMultiBand(Grid)

        Dim XSize, YSize, EPSG As Integer
        Dim GT As Double() = Describe(Grid, XSize, YSize, EPSG)
        ' Here 11 = (11 − 8) + 2 × 4. The origin moves 8 − 4 = 4 cells in, giving x = 0 + 4 and y
        ' = 20 − 4 = 16.
        Assert.Equal({11, 11}, {XSize, YSize})
        Assert.Equal({4.0, 16.0}, {GT(0), GT(3)})
        Dim Cropped As Single() = ReadBand(Grid, 1)
        ' Cell (8, 8), value 808, now sits at row 4, column 4. Cell 0 is padding and stays 0.
        Assert.Equal(808.0F, Cropped(4 * 11 + 4))
        Assert.Equal(0.0F, Cropped(0))

        ' Data one cell from the top left and on the bottom right corner of a 6 x 6 grid: the padding
        ' past the edges is zero and the cells keep their places.
        Dim Edge(5, 5) As Single
        ' Data at (1, 1) and (5, 5), so the padding reaches past the grid on the top left.
        Edge(1, 1) = 11 : Edge(5, 5) = 55
        Grid = MakeRaster("edge.grd", Edge, 32614, 0, 6, 1)
        GdalRaster.CropNullValuesAGIMultiBand(Grid)
        GT = Describe(Grid, XSize, YSize, EPSG)
        Assert.Equal({12, 12}, {XSize, YSize})
        ' The span is 4 cells, so 4 + 8 = 12. The origin is one cell minus four: x = 1 − 4 = −3
        ' and y = 6 + 3 = 9.
        Assert.Equal({-3.0, 9.0}, {GT(0), GT(3)})
        Cropped = ReadBand(Grid, 1)
        Assert.Equal(11.0F, Cropped(4 * 12 + 4))
        Assert.Equal(55.0F, Cropped(8 * 12 + 8))
        ' Only the two data cells are nonzero. Cells outside the old grid hold 0.
        Assert.Equal(2, Cropped.Count(Function(V) V <> 0))
    End Sub

    <Fact>
    Public Sub CropNullValuesAGIMultiBandNew_CropsAsItsTwinAndMarksTheZerosAsNoData()
        Dim Values(19, 19) As Single
        For R As Integer = 8 To 11
            ' Five columns, 8 to 12, over four rows gives 20 data cells.
            For C As Integer = 8 To 12
                Values(R, C) = R * 100 + C
            Next
        Next
        Dim Grid As String = MakeRaster("crop.tif", Values, 32614, 0, 20, 1)

        GdalRaster.CropNullValuesAGIMultiBandNew(Grid)

        ' As CropNullValuesAGIMultiBand gives for this grid: 12 x 11 from (4, 16), all 20 data cells kept.
        Dim XSize, YSize, EPSG As Integer
        Assert.Equal(New Double() {4, 1, 0, 16, 0, -1}, Describe(Grid, XSize, YSize, EPSG))
        Assert.Equal({12, 11}, {XSize, YSize})
        Dim Cropped As Single() = ReadBand(Grid, 1)
        ' Cell (11, 12), value 1112, lands at row 11 − 4 = 7, column 12 − 4 = 8 of the
        ' 12-cell-wide result.
        Assert.Equal(1112.0F, Cropped(7 * 12 + 8))
        Assert.Equal(20, Cropped.Count(Function(V) V <> RalbeFen.CommonFunctions.SingleNullVal))
        Dim DS As Dataset = Gdal.Open(Grid, Access.GA_ReadOnly)
        Dim NoData As Double, HasNoData As Integer
        ' HasNoData is 1 only when the band has a no-data value set.
        DS.GetRasterBand(1).GetNoDataValue(NoData, HasNoData)
        DS.Dispose()
        Assert.Equal(1, HasNoData)
        Assert.Equal(RalbeFen.CommonFunctions.SingleNullVal, CSng(NoData))
    End Sub

    <Fact>
    Public Sub ReadRasterBand_GivesTheValuesOfAByteBand()
        Dim DS As Dataset = Gdal.GetDriverByName("GTiff").Create(Path.Combine(TempFolder, "byte.tif"), 3, 2, 1, DataType.GDT_Byte, Nothing)
        ' The Single buffer is converted to bytes on writing. 255 fits, so no value is clipped.
        DS.WriteRaster(0, 0, 3, 2, New Single() {1, 2, 3, 40, 50, 255}, 3, 2, 1, New Integer() {1}, 0, 0, 0)

        ' The values come back as Doubles in row order. The dataset is disposed only afterwards,
        ' because the band belongs to it.
        Assert.Equal(New Double() {1, 2, 3, 40, 50, 255}, GdalRaster.ReadRasterBand(DS.GetRasterBand(1)))
        DS.Dispose()
    End Sub

    <Fact>
    Public Sub ResampleRaster_WritesTheGridAtTheNewCellSize()
        ' 20 x 15 cells of 10 m, 1 in the west half and 9 in the east half, resampled to 5 m.
        Dim Values(14, 19) As Single
        For R As Integer = 0 To 14
            For C As Integer = 0 To 19
                Values(R, C) = If(C < 10, 1, 9)
            Next
        Next
        ' Halving the cell size doubles each side, from 20 x 15 to 40 x 30.
        Dim Src As String = MakeRaster("10m.tif", Values, 32614, 500000, 4000000, 10)
        Dim Dst As String = Path.Combine(TempFolder, "5m.tif")

        Assert.True(GdalRaster.ResampleRaster(Src, Dst, 32614, 5))

        Dim XSize, YSize, EPSG As Integer
        Assert.Equal(New Double() {500000, 5, 0, 4000000, 0, -5}, Describe(Dst, XSize, YSize, EPSG))
        Assert.Equal({40, 30, 32614}, {XSize, YSize, EPSG})
        Dim Cells As Single() = ReadBand(Dst, 1)
        ' Column 5 is x 500025, in the west half. Column 34 is x 500170, past the boundary at
        ' 500100 (column 20), so it holds 9.
        Assert.Equal(1.0, Cells(15 * 40 + 5), 4)
        Assert.Equal(9.0, Cells(15 * 40 + 34), 4)
    End Sub

    <Fact>
    Public Sub CreateContours_WritesTheContourLinesBesideTheGrid()
        ' Rising 10 a column from 5 to 105, west to east.
        Dim Values(9, 10) As Single
        For R As Integer = 0 To 9
            For C As Integer = 0 To 10
                Values(R, C) = C * 10 + 5
            Next
        Next
        ' Eleven columns rise from 5 to 105.
        Dim Grid As String = MakeRaster("dem.tif", Values, 32614, 500000, 4000000, 10)

        GdalRaster.CreateContours(Grid)

        ' The contours are written beside the grid as "<name>-Contours". Their .dbf holds one
        ' record per line, ten here.
        Dim Dbf As Byte() = File.ReadAllBytes(Path.Combine(TempFolder, "dem-Contours.dbf"))
        Assert.Equal(10, BitConverter.ToInt32(Dbf, 4))
        ' The second field's descriptor starts at 32 + 32 = 64.
        Assert.Equal("ELEV", Text.Encoding.ASCII.GetString(Dbf, 64, 4))
    End Sub

    <Fact>
    Public Sub PaintChannelsToBitmap_PutsTheThreeBandsIntoTheThumbnail()
        Dim Src As String = Path.Combine(TempFolder, "rgb.tif")
        Dim DS As Dataset = Gdal.GetDriverByName("GTiff").Create(Src, 2, 2, 3, DataType.GDT_Byte, Nothing)
        ' The buffer runs band after band: band 1 is {1, 2, 3, 4}, band 2 is {10, 20, 30, 40} and
        ' band 3 is {100, 200, 250, 5}.
        DS.WriteRaster(0, 0, 2, 2, New Single() {1, 2, 3, 4, 10, 20, 30, 40, 100, 200, 250, 5}, 2, 2, 3, New Integer() {1, 2, 3}, 0, 0, 0)
        DS.Dispose()

        ' The bands of BandMap(0), (1) and (2) land in the red, green and blue of each pixel.
        Using Bmp As Bitmap = GdalRaster.PaintChannelsToBitmap(Src, New Integer() {0, 1, 2})
            Assert.Equal(Color.FromArgb(1, 10, 100).ToArgb(), Bmp.GetPixel(0, 0).ToArgb())
            ' Pixel (1, 1) is index 3 of each band, giving (4, 40, 5).
            Assert.Equal(Color.FromArgb(4, 40, 5).ToArgb(), Bmp.GetPixel(1, 1).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub ConvertTiffToGeoTiffGDAL_OnAFileThatIsNoRaster_ReturnsAnErrorAndGdalsMessage()
        Dim NotRaster As String = Path.Combine(TempFolder, "notes.tif")
        File.WriteAllText(NotRaster, "field notes, not an image")
        Dim Dst As String = Path.Combine(TempFolder, "notes_geo.tif")

        ' A text file with a .tif name: the call returns -1.
        Assert.Equal(-1, New GDAL_Functions().ConvertTiffToGeoTiffGDAL(NotRaster, Dst, 32614, 500000, 4000000, 30, 30))

        Assert.False(File.Exists(Dst))
        ' The assertion expects a newly made GdalException to carry GDAL's message about the file.
        Assert.Contains("not recognized as a supported file format", New GdalException().Message)
    End Sub

End Class
