Imports System.IO
Imports Xunit
Imports RalbeFen
Imports RalbeFen.GeoStatisticalTool

''' <summary>
''' RalbeFen's analysis jobs on small inputs made here: kriging, inverse-distance and TIN grids, hulls, the
''' correlation matrix, geodesy, depression filling, contours and a map-math script. Coordinates are UTM metres.
''' </summary>
<Collection("RalbeFen readers")>
Public Class AnalysisTests
    Implements IDisposable

    Private Const NullCell As Single = 1.70141E+38F
    Private ReadOnly TempFolder As String = Path.Combine(Path.GetTempPath(), "AnalysisTests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(TempFolder)
        CommonFunctions.mUTMZone = 14
        CommonFunctions.UOMConvert = New UOM
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(TempFolder, True)
        Catch ex As IOException
        End Try
    End Sub

    ' A point layer with a "Yield" column: one point per (x, y, value).
    Private Shared Function PointLayer(ByVal Samples As Double(,)) As GK_DrawingLayer
        Dim Layer As New GK_DrawingLayer("points.shp")
        Dim Table As New DataTable
        Table.Columns.Add("Yield", GetType(Double))
        Layer.LayerDataTable = Table
        For i As Integer = 0 To Samples.GetUpperBound(0)
            Dim Pt As New GK_Point
            Pt.ObjType = Structures.DrawObjectType.Point
            Pt.Vertices = {New Structures.PointZ With {.X = Samples(i, 0), .Y = Samples(i, 1), .Z = Samples(i, 2)}}
            Pt.CalcDrawingObjectExtents()
            Layer.Add(Pt)
            Table.Rows.Add(Samples(i, 2))
        Next
        Return Layer
    End Function

    ' A 7 x 7 grid of samples 20 m apart rising 1 per 10 m to the east, with a bump in the middle.
    Private Shared Function FieldSamples() As Double(,)
        Dim S(48, 2) As Double
        For i As Integer = 0 To 48
            S(i, 0) = 500000 + (i Mod 7) * 20
            S(i, 1) = 4000000 + (i \ 7) * 20
            S(i, 2) = 100 + (S(i, 0) - 500000) / 10 + If(i = 24, 5, 0)
        Next
        Return S
    End Function

    <Fact>
    Public Sub KrigingFitsTheSemivariogramCrossValidatesAndWritesTheGrid()
        Dim Check As New CheckDataInput(PointLayer(FieldSamples()), "Yield", "None")
        Dim Output As String() = Check.LoadPoints()
        Assert.Null(Output(0))
        Dim Krig As New Kriging(Check.DataLayer, KrigingType.OrdinaryKriging)
        Dim Spatial As New SpatialContinuity(Krig.GetDataSource)
        Assert.True(Spatial.GetSemivariancesValues().Length > 3)
        Dim Theoretical As New TheoreticalModel(Spatial)
        Dim Model As IKrigingModel = Theoretical.GetFunctionDefault()
        Assert.True(Model.Range > 0 AndAlso Model.C1 > 0)
        Krig.SetKrigingModel(Model)
        Krig.GetSearch.SetAniso(0, Model.Range, Model.Range)

        ' A sample on the spot is reproduced; halfway between two samples the rise is followed.
        Assert.Equal(112.0, Krig.Interpolate(500120, 4000020, True)(0), 3)
        Assert.InRange(Krig.Interpolate(500010, 4000010, True)(0), 100.5, 101.5)
        Dim Errors As Double() = Krig.CrossValidation()
        Assert.InRange(Errors(0), 0.0, 2.0)

        OSGeo.GDAL.Gdal.AllRegister()
        Dim GridPath As String = Path.Combine(TempFolder, "yield.tif")
        Dim Grid As GK_RasterLayer = CType(Krig, IKriging).Surface(New Extents(500000, 4000120, 500120, 4000000), 10, 10, "32614", -32768, GridPath)
        Assert.NotNull(Grid)
        Assert.True(File.Exists(GridPath))
        ' The grid's corner is the padded extent's, 50 m west and north of the one asked for.
        Using DS As OSGeo.GDAL.Dataset = OSGeo.GDAL.Gdal.Open(GridPath, OSGeo.GDAL.Access.GA_ReadOnly)
            Dim GT(5) As Double
            DS.GetGeoTransform(GT)
            Assert.Equal({499950.0, 4000170.0}, {GT(0), GT(3)})
        End Using
    End Sub

    <Fact>
    Public Sub InverseDistanceGridWeighsTheNearestSamples()
        Dim Idw As New GKSurfacing.InverseDistance
        Dim Ras As GK_RasterLayer = Idw.GridDataInverseDistance("idw", 500000, 4000040, 500040, 4000000, 10,
                                                                {500005.0, 500035.0}, {4000035.0, 4000035.0}, {10.0, 40.0}, 2, "Yield", "bu/ac", 1)
        Assert.Equal(4, Ras.RasterWidth)
        Assert.Equal(4, Ras.RasterHeight)
        Assert.Equal(10.0F, Ras.RasterVals(0, 0))
        Assert.Equal(40.0F, Ras.RasterVals(3, 0))
        ' Cell (1, 0) is 10 m from the first sample and 20 m from the second: (10/100 + 40/400) / (1/100 + 1/400) = 16.
        Assert.Equal(16.0F, Ras.RasterVals(1, 0), 3)
    End Sub

    <Fact>
    Public Sub TinGridFollowsThePlaneInsideTheHullAndIsNullOutside()
        Dim Pts As Structures.PointZ() = {
            New Structures.PointZ With {.X = 500000, .Y = 4000000, .Z = 0},
            New Structures.PointZ With {.X = 500100, .Y = 4000000, .Z = 100},
            New Structures.PointZ With {.X = 500000, .Y = 4000100, .Z = 200},
            New Structures.PointZ With {.X = 500100, .Y = 4000100, .Z = 300},
            New Structures.PointZ With {.X = 500040, .Y = 4000060, .Z = 160}}
        Dim Tin As New GKSurfacing.Triangulation
        Dim Ras As GK_RasterLayer = Tin.CreateTriangulationSurface(Path.Combine(TempFolder, "tin.grd"), Pts, 500000, 4000110, 500110, 4000000, 10, 10, "ft", 2, False)
        Assert.Equal(11, Ras.RasterWidth)
        ' Cell (2, 5) has its centre at (500025, 4000055): z = x + 2y = 25 + 110.
        Assert.Equal(135.0F, Ras.RasterVals(2, 5), 3)
        ' Row 0 lies north of the samples.
        Assert.Equal(NullCell, Ras.RasterVals(2, 0))
        Assert.Equal(4, Tin.SaveTINLayer("tin.shp", 5, 5).Count)
    End Sub

    <Fact>
    Public Sub ConvexHullLeavesOutTheInnerPoint()
        Dim Pts As Structures.PointZ() = {
            New Structures.PointZ With {.X = 0, .Y = 0}, New Structures.PointZ With {.X = 10, .Y = 0},
            New Structures.PointZ With {.X = 10, .Y = 10}, New Structures.PointZ With {.X = 0, .Y = 10},
            New Structures.PointZ With {.X = 5, .Y = 5}}
        Dim Hull As Structures.PointZ() = New NetTopologyInterface().GetConvexHull(Pts)
        Assert.Equal(5, Hull.Length)
        Assert.DoesNotContain(Hull, Function(P) P.X = 5 AndAlso P.Y = 5)
    End Sub

    <Fact>
    Public Sub GeodesicDistanceAndBearingOnWgs84()
        CommonFunctions.GP = New Geodesy.GeodeticCalculator
        Dim Feet As Double, Course As Double
        ' Flinders Peak to Buninyong: 54972.271 m on a bearing of 306 deg 52' 05.37".
        CommonFunctions.CalcDistanceandBearingGeodesy(144 + 25 / 60 + 29.5244 / 3600, -(37 + 57 / 60 + 3.7203 / 3600),
                                                      143 + 55 / 60 + 35.3839 / 3600, -(37 + 39 / 60 + 10.1561 / 3600), Feet, Course)
        Assert.Equal(54972.271 / 0.3048, Feet, 1)
        Assert.Equal(306 + 52 / 60 + 5.37 / 3600, Course, 4)
    End Sub

    <Fact>
    Public Sub FillDepressionsRaisesThePitToItsRim()
        Dim Dem(6, 6) As Single
        For C As Integer = 0 To 6
            For R As Integer = 0 To 6
                Dem(C, R) = 10 + C
            Next
        Next
        Dem(3, 3) = 5
        Dem(3, 1) = 20
        GreyPalette(TempFolder)
        Using Map As New MapDisplayControl
            Map.AddRasterLayer(GridOf("dem.grd", Dem))
            Map.CreateDepressionLayers("dem.grd", 1, "depless.grd", "dep.grd", "hills.grd", "topo.grd")
            ' The pit drains west over the 12 m cell beside it.
            Assert.InRange(Map.GetAccessToRaster("depless.grd").RasterVals(3, 3), 12.0F, 12.01F)
            Assert.InRange(Map.GetAccessToRaster("dep.grd").RasterVals(3, 3), 7.0F, 7.01F)
            ' Cells outside any depression are null.
            Assert.Equal(NullCell, Map.GetAccessToRaster("dep.grd").RasterVals(1, 1))
            ' The topographic features give the pit as a negative depth and a plain cell as 0.
            Assert.InRange(Map.GetAccessToRaster("topo.grd").RasterVals(3, 3), -7.01F, -7.0F)
            Assert.Equal(0.0F, Map.GetAccessToRaster("topo.grd").RasterVals(1, 1))
            ' Flipped, the knoll beside the first row is a pit that spills east over the 14 m cell
            ' beside it: 6 m high.
            Assert.InRange(Map.GetAccessToRaster("hills.grd").RasterVals(3, 1), 6.0F, 6.01F)
        End Using
    End Sub

    ' A raster whose value rises Sign per 10 m cell to the east.
    Private Shared Function EastRamp(ByVal Name As String, ByVal Sign As Single) As GK_RasterLayer
        Dim Vals(5, 5) As Single
        For C As Integer = 0 To 5
            For R As Integer = 0 To 5
                Vals(C, R) = Sign * C
            Next
        Next
        Return GridOf(Name, Vals)
    End Function

    <Fact>
    Public Sub ContoursCrossTheRampAtTheBreak()
        Dim Name As String = "ramp-Contours.shp"
        Dim Lines As GK_DrawingLayer = New Vectorize().CreateContours(EastRamp("ramp.grd", 1), Name, 1, {2.5F})
        Assert.NotEmpty(Lines)
        For Each Segment As GK_DrawingObject In Lines
            For Each V As Structures.PointZ In Segment.Vertices
                ' Contouring puts each value on its cell's upper left corner, x = 500000 + 10·value.
                Assert.Equal(500025.0, V.X, 3)
            Next
        Next
    End Sub

    <Fact>
    Public Sub CorrelationMatrixOfARampAndItsMirror()
        Dim Layers As New RasterLayers(Nothing)
        Layers.Add(EastRamp("a.grd", 1))
        Layers.Add(EastRamp("b.grd", -1))
        Dim Matrix As Object(,) = New Correlation().CalcCorrelationMatrix({"a.grd", "b.grd"}, Layers)
        Assert.Equal("b", Matrix(0, 2))
        Assert.Equal(1.0, CDbl(Matrix(1, 1)), 6)
        Assert.Equal(-1.0, CDbl(Matrix(1, 2)), 6)
    End Sub

    <Fact>
    Public Sub MapMathScriptOnOneRasterCompilesAndRuns()
        GreyPalette(TempFolder)
        Using Map As New MapDisplayControl
            Map.AddRasterLayer(EastRamp("ramp.grd", 1))
            ' Outputs of an earlier session, which the runs below replace.
            Dim OutPath As String = Path.Combine(TempFolder, "Map Math Output.grd"), QuickPath As String = TempFolder & "\QuickMath Output.grd"
            Map.AddRasterLayer(EastRamp(OutPath, -1))
            Map.AddRasterLayer(EastRamp(QuickPath, -1))
            Using Frm As New frmMapMathSng
                Frm.BoundMapControl = Map
                Frm.MapExtents = New Extents(500000, 4000060, 500060, 4000000)
                Frm.Show()
                Frm.InitForm(TempFolder & Path.DirectorySeparatorChar)
                Dim Editor As Object = Member(Frm, "SyntaxEdit1")
                Dim Script As String = CStr(Editor.Text)
                Editor.Text = Script.Replace("Public Shared Function MainFunction() As Single" & vbCrLf, "Public Shared Function MainFunction() As Single" & vbCrLf & "Return Rasters(""ramp"").Value * 2" & vbCrLf)
                CType(Member(Frm, "btnCompile"), Button).PerformClick()
                Dim Messages As ListBox = CType(Member(Frm, "lbErrors"), ListBox)
                Assert.Contains("The Script Compiled without errors! :-)", Messages.Items.Cast(Of Object).Select(Function(I) I.ToString()))

                CType(Member(Frm, "cmbResolution"), ComboBox).Text = "10"
                CType(Member(Frm, "cmbMasterLayer"), ComboBox).SelectedIndex = 1
                CType(Member(Frm, "btnRun"), Button).PerformClick()
                Assert.Single(Map.GetDataRasterList(), OutPath)
                ' The run samples each cell's upper left corner: column 3 of the ramp holds 3.
                Assert.Equal(6.0F, Map.GetAccessToRaster(OutPath).RasterVals(3, 2))

                ' Saved as a quick script, as Save Quick Script does less its file dialog, and run on the field folder, which the map ends with a backslash.
                GetType(frmMapMathSng).GetMethod("CompileScript", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Frm, {True})
                Dim Dll As String = Path.Combine(TempFolder, "double.dll")
                File.Copy(CType(Member(Frm, "mAssembly"), Reflection.Assembly).Location, Dll)
                Map.FieldFolder = TempFolder
                Map.RunQuickScript(Dll)
                Assert.Single(Map.GetDataRasterList(), QuickPath)
                ' On 3 m cells column 5 starts at 500015, in the ramp's column 1.
                Assert.Equal(2.0F, Map.GetAccessToRaster(QuickPath).RasterVals(5, 1))

                ' Edited into an error and checked again, the script is no longer there to run or save.
                Editor.Text = CStr(Editor.Text).Replace("Return Rasters(""ramp"").Value * 2", "Return Rasters(""ramp"").Value *")
                CType(Member(Frm, "btnCompile"), Button).PerformClick()
                Assert.Null(Member(Frm, "mAssembly"))
                CType(Member(Frm, "cmbMasterLayer"), ComboBox).SelectedIndex = 1
                Assert.Equal({"Script Needs to Be Checked before Running"}, Answered(Sub() CType(Member(Frm, "btnRun"), Button).PerformClick()))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub KrigingFormGridsTheChosenFieldIntoTheMap()
        GreyPalette(TempFolder)
        OSGeo.GDAL.Gdal.AllRegister()
        Dim Layer As GK_DrawingLayer = PointLayer(FieldSamples())
        Layer.LayerName = Path.Combine(TempFolder, "points.shp")
        Using Map As New MapDisplayControl
            Map.AddDrawingLayer(Layer)
            Using Frm As New frmKriging(Map, Layer.LayerName)
                Frm.Show()
                ' Choosing the field computes the semivariogram, fits the model and cross-validates.
                CType(Member(Frm, "ListView1"), ListView).Items(0).Selected = True
                Assert.Contains("RMS prediction errors", CType(Member(Frm, "uxErrorResult"), TextBox).Text)
                CType(Member(Frm, "ComboBoxPixRes"), ComboBox).Text = "10"
                CType(Member(Frm, "ButtonCreateGrid"), Button).PerformClick()
                Dim Waited As Stopwatch = Stopwatch.StartNew()
                Do While Map.GetDataRasterList().Count = 0 AndAlso Waited.ElapsedMilliseconds < 60000
                    Application.DoEvents()
                    Threading.Thread.Sleep(50)
                Loop
                Assert.Equal(Path.Combine(TempFolder, "points_Yield_Kriging.grd"), Map.GetDataRasterList()(0))
                ' Kriged at the Kriging Resolution (30 m by default) and written at the Output Resolution.
                Assert.Equal(10.0, Map.GetAccessToRaster(Map.GetDataRasterList()(0)).XResolution, 3)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AutoZoneOfAnNrgImageIsItsSmoothedNdvi()
        ' A 12 x 10 image of 10 m cells, bands NIR (100 + 10 x column), red (50) and green, named so in its world file.
        Dim Raw As New List(Of Byte)
        For Band As Integer = 0 To 2
            For I As Integer = 0 To 119
                Raw.Add(CByte({100 + 10 * (I Mod 12), 50, 0}(Band)))
            Next
        Next
        File.WriteAllBytes(Path.Combine(TempFolder, "nrg.bsq"), Raw.ToArray())
        File.WriteAllText(Path.Combine(TempFolder, "nrg.hdr"), "NROWS 10" & vbLf & "NCOLS 12" & vbLf & "NBANDS 3" & vbLf & "NBITS 8" & vbLf & "LAYOUT BSQ" & vbLf)
        Using P As Process = Process.Start(New ProcessStartInfo("gdal_translate", "-q -co PHOTOMETRIC=RGB -a_ullr 500000 4000100 500120 4000000 nrg.bsq nrg.tif") With {.UseShellExecute = False, .WorkingDirectory = TempFolder})
            P.WaitForExit()
        End Using
        Dim Tif As String = Path.Combine(TempFolder, "nrg.tif")
        Call (New WorldFileSubs).CreateWorldFile24(Path.ChangeExtension(Tif, ".tfw"), 4000100, 500000, 10, 10, {1, 2, 3}, {"NIR", "RED", "GREEN"})
        GreyPalette(TempFolder)
        Using Map As New MapDisplayControl
            Map.LoadGeoTIF(Tif)
            Dim Zones As GK_RasterLayer = Map.ExtractAutoZoneFromRGBBitmap("zones.grd", Tif, New Extents(500000, 4000100, 500120, 4000000), 10, 5, Structures.VegIndexSelection.NDVIRed)
            ' Cell (5, 5) takes the mean of 100 x (NIR - red) / (NIR + red) over columns 3 to 7.
            Assert.Equal(Enumerable.Range(3, 5).Average(Function(C) 100 * (50.0 + 10 * C) / (150 + 10 * C)), Zones.RasterVals(5, 5), 2)
        End Using
    End Sub

    <Fact>
    Public Sub TrimAt3SDClampsTheOutlierToTheMeanPlusThreeDeviations()
        ' 12 x 10 cells holding column + 10 x row, with 5000 in the first.
        Dim Vals As Single(,) = Ramp(12, 10)
        Vals(0, 0) = 5000
        GreyPalette(TempFolder)
        Using Map As New MapDisplayControl
            Map.AddRasterLayer(GridOf("yield.grd", Vals))
            CommonFunctions.TrimMinMaxValAt3SD(Map, "yield.grd")
            ' Mean 92.167 plus three sample standard deviations of 452.696.
            Assert.Equal(1450.254, Map.GetAccessToRaster("yield.grd").RasterVals(0, 0), 2)
            Assert.Equal(101.0F, Map.GetAccessToRaster("yield.grd").RasterVals(11, 9))
        End Using
    End Sub

    <Fact>
    Public Sub CloneBitmapCopiesA32BitArgbBitmapAndUnlocksBoth()
        Using Src As New Bitmap(3, 2, Imaging.PixelFormat.Format32bppArgb)
            Src.SetPixel(2, 1, Color.FromArgb(128, 10, 20, 30))
            Using Copy As Bitmap = CommonFunctions.CloneBitmap(Src)
                Assert.Equal(Color.FromArgb(128, 10, 20, 30), Copy.GetPixel(2, 1))
                Src.SetPixel(0, 0, Color.Red)
            End Using
        End Using
        ' A 4-bit indexed copy keeps the palette of its source.
        Using Src As New Bitmap(2, 1, Imaging.PixelFormat.Format4bppIndexed)
            Dim Pal As Imaging.ColorPalette = Src.Palette
            Pal.Entries(0) = Color.FromArgb(255, 1, 2, 3)
            Src.Palette = Pal
            Assert.Equal(Pal.Entries(0), CommonFunctions.CloneBitmap(Src).Palette.Entries(0))
        End Using
    End Sub

    <Fact>
    Public Sub CalcPointsInCircleWithPointFScreenPointsPutsEveryPointOnTheCircle()
        Dim View As New drawParameters
        View.CalcDrawParameters(200, 200, 0, 200, 200, 200)
        Dim Xs() As Double = Nothing, Ys() As Double = Nothing
        Dim Scr() As PointF = Nothing, ScrF() As PointF = Nothing
        CommonFunctions.CalcPointsInCircle(100, 100, 50, Xs, Ys, Scr, ScrF, View)
        Assert.Equal(181, Xs.Length)
        For i As Integer = 0 To Xs.GetUpperBound(0)
            Assert.Equal(50, Math.Sqrt((Xs(i) - 100) ^ 2 + (Ys(i) - 100) ^ 2), 6)
            Assert.Equal(50, Math.Sqrt((ScrF(i).X - 100) ^ 2 + (ScrF(i).Y - 100) ^ 2), 3)
        Next
    End Sub

    <Fact>
    Public Sub TinGridFromALayerNotInTheMapSaysSo()
        Dim Messages As New List(Of String)
        Dim Closer As EventHandler = Sub(s, e)
                                         For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
                                             If f.Visible AndAlso f.GetType.Name = "MessageBoxForm" Then
                                                 Messages.Add(CStr(f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                                                 f.Close()
                                             End If
                                         Next
                                     End Sub
        AddHandler Application.Idle, Closer
        Try
            Using Map As New MapDisplayControl
                Map.CreateGridFromTriangluation(Path.Combine(TempFolder, "none.shp"), Path.Combine(TempFolder, "tin.grd"), 10, 0, 2, "ft", "grey")
            End Using
        Finally
            RemoveHandler Application.Idle, Closer
        End Try
        Assert.Equal({"Specified Input Drawing Layer Not Found"}, Messages)
    End Sub

    <Fact>
    Public Sub TinGridFromAPointLayerLeavesOutItsPolyline()
        GreyPalette(TempFolder)
        Dim Layer As GK_DrawingLayer = PointLayer({{500000, 4000000, 0}, {500100, 4000000, 100}, {500000, 4000100, 200}, {500100, 4000100, 300}})
        Layer.LayerName = Path.Combine(TempFolder, "points.shp")
        Using Map As New MapDisplayControl
            Map.AddDrawingLayer(Layer)
            Map.AddPolyLine(Layer.LayerName, {New Structures.PointZ With {.X = 500020, .Y = 4000050}, New Structures.PointZ With {.X = 500080, .Y = 4000050}}, Color.Black, Color.Black, 1)
            Map.CreateGridFromTriangluation(Layer.LayerName, Path.Combine(TempFolder, "tin.grd"), 10, 0, 2, "ft", "grey")
            Dim Ras As GK_RasterLayer = Map.GetAccessToRaster(Map.GetDataRasterList()(0))
            ' The grid starts 50 m west and north of the samples: cell (7, 9) has its centre at (500025, 4000055).
            Assert.Equal(135.0F, Ras.RasterVals(7, 9), 3)
            ' Row 19 lies south of the samples.
            Assert.Equal(NullCell, Ras.RasterVals(5, 19))
        End Using
    End Sub

    <Fact>
    Public Sub ConcaveHullFollowsTheNotchOfAnLShapedField()
        ' Points every 10 m over 100 x 100 m, less the 50 x 50 m north-east corner.
        Dim Samples As New List(Of Double())
        For X As Integer = 0 To 10
            For Y As Integer = 0 To 10
                If X <= 5 OrElse Y <= 5 Then Samples.Add({500000 + X * 10, 4000000 + Y * 10, 1})
            Next
        Next
        Dim S(Samples.Count - 1, 2) As Double
        For I As Integer = 0 To Samples.Count - 1
            S(I, 0) = Samples(I)(0) : S(I, 1) = Samples(I)(1) : S(I, 2) = Samples(I)(2)
        Next
        Dim Layer As GK_DrawingLayer = PointLayer(S)
        ' The hull also writes a check file to C:\GKData, which is made under the temp folder here.
        Dim OldDir As String = Environment.CurrentDirectory
        Directory.CreateDirectory(Path.Combine(TempFolder, "C:", "GKData"))
        Environment.CurrentDirectory = TempFolder
        Try
            Using Map As New MapDisplayControl
                Map.AddDrawingLayer(Layer)
                Dim HullName As String = Path.Combine(TempFolder, "hull.shp")
                Map.MakeConcaveHull(Layer.LayerName, HullName, 3, 1)
                Dim Hull As GK_Polygon = CType(Map.GetAccessToDrawing(HullName)(0), GK_Polygon)
                Assert.Equal(7500.0, Hull.Area, 3)
            End Using
        Finally
            Environment.CurrentDirectory = OldDir
        End Try
    End Sub
End Class
