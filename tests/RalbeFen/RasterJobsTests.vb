Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit
Imports RalbeFen

''' <summary>
''' The raster jobs of the map, each run through the MapDisplayControl member its menu or toolbar
''' calls, on small rasters and drawing layers made here: rasterise a drawing, threshold, map math
''' on several rasters and a quick script, query masks, crop to polygons, the boundary buffer,
''' decimate by class, watersheds, a profile and buffers. Coordinates are UTM zone 14 metres.
''' </summary>
<Collection("RalbeFen readers")>
Public Class RasterJobsTests
    Implements IDisposable

    Private Const NullCell As Single = 1.70141E+38F
    Private ReadOnly TempFolder As String = Path.Combine(Path.GetTempPath(), "RasterJobsTests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(TempFolder)
        CommonFunctions.mUTMZone = 14
        CommonFunctions.UOMConvert = New UOM
        GreyPalette()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If IdleHandler IsNot Nothing Then RemoveHandler Application.Idle, IdleHandler
        Try
            Directory.Delete(TempFolder, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Function TempFile(ByVal Name As String) As String
        Return Path.Combine(TempFolder, Name)
    End Function

    ' New layers take the default palette, found in the palette folder: a grey one here.
    Private Sub GreyPalette()
        WritePalette("grey.COL_TAB", Function(I) Color.FromArgb(I, I, I))
        CommonFunctions.mPalPath = TempFolder & Path.DirectorySeparatorChar
        CommonFunctions.mDefColorTable = TempFile("grey.COL_TAB")
    End Sub

    Private Sub WritePalette(ByVal Name As String, ByVal Entry As Func(Of Integer, Color))
        Dim Pal As New List(Of Byte)(BitConverter.GetBytes(256))
        For I As Integer = 0 To 255
            Dim C As Color = Entry(I)
            Pal.AddRange({C.R, C.G, C.B, CByte(0)})
        Next
        File.WriteAllBytes(TempFile(Name), Pal.ToArray())
    End Sub

    Private Shared Sub Invoke(ByVal Owner As Object, ByVal Name As String, ParamArray Args() As Object)
        Owner.GetType().GetMethod(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Owner, Args)
    End Sub

    ' A Size x Size raster whose value is Offset + the column.
    Private Function EastRamp(ByVal Name As String, Optional ByVal Size As Integer = 6, Optional ByVal Offset As Single = 0) As GK_RasterLayer
        Dim Vals(Size - 1, Size - 1) As Single
        For C As Integer = 0 To Size - 1
            For R As Integer = 0 To Size - 1
                Vals(C, R) = Offset + C
            Next
        Next
        Return GridOf(TempFile(Name), Vals)
    End Function

    Private Shared Function Box(ByVal X As Double, ByVal Y As Double, ByVal Width As Double, ByVal Height As Double, ByVal Index As Integer) As GK_Polygon
        Dim Poly As New GK_Polygon
        Poly.Vertices = New Structures.PointZ() {
            New Structures.PointZ With {.X = X, .Y = Y},
            New Structures.PointZ With {.X = X + Width, .Y = Y},
            New Structures.PointZ With {.X = X + Width, .Y = Y - Height},
            New Structures.PointZ With {.X = X, .Y = Y - Height},
            New Structures.PointZ With {.X = X, .Y = Y}}
        Poly.ObjType = Structures.DrawObjectType.Polygon
        Poly.Index = Index
        Poly.CalcDrawingObjectExtents()
        Return Poly
    End Function

    ' A drawing layer of the given objects with a "Rate" column, one row per object.
    Private Function DrawingOf(ByVal Name As String, ByVal Objs As GK_DrawingObject(), ByVal Rates As Double()) As GK_DrawingLayer
        Dim Layer As New GK_DrawingLayer(TempFile(Name))
        Layer.LayerSource = Structures.LayerSource.SHPFile
        Layer.LayerDataTable = New DataTable
        Layer.LayerDataTable.Columns.Add("Rate", GetType(Double))
        For I As Integer = 0 To Objs.Length - 1
            Layer.Add(Objs(I))
            Layer.LayerDataTable.Rows.Add(Rates(I))
        Next
        Return Layer
    End Function

    ' The value of the cell holding (E, N).
    Private Shared Function CellAt(ByVal Ras As GK_RasterLayer, ByVal E As Double, ByVal N As Double) As Single
        Return Ras.RasterVals(CInt(Math.Floor((E - Ras.UpperLeftX) / Ras.XResolution)), CInt(Math.Floor((Ras.UpperLeftY - N) / Ras.YResolution)))
    End Function

    ' A Surfer 6 grid of 10 m cells from (500000, 4000000), its rows (top first) made by gdal_translate.
    Private Function SurferGrid(ByVal Name As String, ByVal Rows As String()) As String
        File.WriteAllText(TempFile(Name & ".asc"), "ncols " & Rows(0).Split(" "c).Length & vbLf & "nrows " & Rows.Length & vbLf & "xllcorner 500000" & vbLf & "yllcorner 4000000" & vbLf & "cellsize 10" & vbLf & String.Join(vbLf, Rows) & vbLf)
        RunGdal("gdal_translate", "-q -of GSBG """ & TempFile(Name & ".asc") & """ """ & TempFile(Name) & """")
        Return TempFile(Name)
    End Function

    <Fact>
    Public Sub RasterisingADrawing_FillsEachPolygonWithItsRate()
        Using Map As New MapDisplayControl
            Dim Layer As GK_DrawingLayer = DrawingOf("zones.shp", {Box(500000, 4000100, 50, 100, 0), Box(500050, 4000100, 50, 100, 1)}, {10, 20})
            Map.AddDrawingLayer(Layer)
            Dim GridName As String = TempFile("zones.grd")

            Assert.Equal(GridName, Map.CreateGridFromDrawing(Layer.LayerName, GridName, 10, "Rate", 1, "gal", "grey"))

            Dim Grid As GK_RasterLayer = Map.GetAccessToRaster(GridName)
            Assert.Equal(10.0F, CellAt(Grid, 500025, 4000050))
            Assert.Equal(20.0F, CellAt(Grid, 500075, 4000050))
            Assert.Equal(NullCell, CellAt(Grid, 500130, 4000050))
            Assert.True(File.Exists(GridName))
        End Using
    End Sub

    <Fact>
    Public Sub GriddingPointsWithSurfer_PutsNodesOfTheResolutionAtTheCellCentres()
        Using Map As New MapDisplayControl
            Dim Points As New GK_DrawingLayer(TempFile("wells.shp"))
            For Each P As Double() In {New Double() {500005, 4000015, 1.5}, New Double() {500105, 4000115, 9.5}}
                Dim Pt As New GK_PointZ With {.ObjType = Structures.DrawObjectType.PointZ, .Vertices = {New Structures.PointZ With {.X = P(0), .Y = P(1), .Z = P(2)}}}
                Pt.CalcDrawingObjectExtents()
                Points.Add(Pt)
            Next
            Map.AddDrawingLayer(Points)
            Dim GridName As String = TempFile("wells.grd")

            Map.CreateGridWithSurfer(Points.LayerName, GridName, 10, 0, 1, "m", Surfer.SrfGridAlgorithm.srfInverseDistance)

            ' The grid reaches 50 m past the points on every side; GDAL reads its nodes at the same places.
            Dim Grid As GK_RasterLayer = Map.GetAccessToRaster(GridName)
            Assert.Equal({499955.0, 4000165.0, 10.0}, {Grid.UpperLeftX, Grid.UpperLeftY, Grid.XResolution})
            OSGeo.GDAL.Gdal.AllRegister()
            Using DS As OSGeo.GDAL.Dataset = OSGeo.GDAL.Gdal.Open(GridName, OSGeo.GDAL.Access.GA_ReadOnly)
                Dim GT(5) As Double
                DS.GetGeoTransform(GT)
                Assert.Equal({499955.0, 10.0, 4000165.0, -10.0}, {GT(0), GT(1), GT(3), GT(5)})
            End Using

            ' Under a comma locale the grid's values still lie between the points' 1.5 and 9.5, not between 1 and 9.
            Dim Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Try
                Map.CreateGridWithSurfer(Points.LayerName, TempFile("decimals.grd"), 10, 0, 1, "m", Surfer.SrfGridAlgorithm.srfInverseDistance)
            Finally
                Threading.Thread.CurrentThread.CurrentCulture = Culture
            End Try
            Dim Vals As Single() = Map.GetAccessToRaster(TempFile("decimals.grd")).RasterVals.Cast(Of Single).Where(Function(V) V <> NullCell).ToArray
            Assert.InRange(Vals.Min, 1.5F, 2.0F)
            Assert.InRange(Vals.Max, 9.0F, 9.5F)
        End Using
    End Sub

    <Fact>
    Public Sub ThresholdDialog_DeletesTheCellsAboveTheValue()
        Using Map As New MapDisplayControl
            Dim Ras As GK_RasterLayer = EastRamp("ramp.grd")
            Map.AddRasterLayer(Ras)
            WhenShown(Of DialogApplyThreshold)(Sub(d)
                                                   CType(Member(d, "txtThreshVal"), TextBox).Text = "3"
                                                   CType(Member(d, "CheckBox1"), CheckBox).Checked = True
                                                   CType(Member(d, "btnApply"), Button).PerformClick()
                                                   d.Close()
                                               End Sub)

            Map.UIApplyThreshold(Ras.LayerName)

            Assert.Equal(3.0F, Ras.RasterVals(3, 2))
            Assert.Equal(NullCell, Ras.RasterVals(4, 2))
            Assert.Equal(3.0, Ras.MaxValue, 3)
        End Using
    End Sub

    <Fact>
    Public Sub ThresholdDialog_LeavesTheRasterWhenTheValueIsALoneMinusSign()
        Using Map As New MapDisplayControl
            Dim Ras As GK_RasterLayer = EastRamp("ramp.grd")
            Map.AddRasterLayer(Ras)
            Dim Failure As Exception = Nothing
            ' The key filter lets a lone "-" into the box.
            WhenShown(Of DialogApplyThreshold)(Sub(d)
                                                   CType(Member(d, "txtThreshVal"), TextBox).Text = "-"
                                                   Try
                                                       CType(Member(d, "btnApply"), Button).PerformClick()
                                                   Catch ex As Exception
                                                       Failure = ex
                                                   End Try
                                                   d.Close()
                                               End Sub)

            Map.UIApplyThreshold(Ras.LayerName)

            Assert.Null(Failure)
            Assert.Equal(4.0F, Ras.RasterVals(4, 2))
        End Using
    End Sub

    ' Opens the multi-raster map math window on the map as its toolbar does, with Body put before the script's Return.
    Private Function MultMathForm(ByVal Map As MapDisplayControl, ByVal Body As String) As frmMapMathMult
        ' The window keeps its recent scripts under the settings folder.
        Map.SettingsFolder = TempFolder
        Dim Frm As New frmMapMathMult
        Frm.BoundMapControl = Map
        Frm.MapExtents = Map.GetExtents()
        Frm.Show()
        Frm.InitForm(TempFolder & Path.DirectorySeparatorChar)
        Dim Editor As Object = Member(Frm, "SyntaxEdit1")
        Editor.Text = CStr(Editor.Text).Replace(vbTab & "Return OutVal", Body & vbCrLf & vbTab & "Return OutVal")
        Return Frm
    End Function

    <Fact>
    Public Sub MapMathOnTwoRasters_WritesTheirSum()
        Using Map As New MapDisplayControl
            Map.AddRasterLayer(EastRamp("a.grd"))
            Map.AddRasterLayer(EastRamp("b.grd", 6, 10))
            Using Frm As frmMapMathMult = MultMathForm(Map, "OutVal(0) = Rasters(""a"").Value + Rasters(""b"").Value")
                CType(Member(Frm, "btnCompile"), Button).PerformClick()
                Assert.Contains("The Script Compiled without errors! :-)", CType(Member(Frm, "lbErrors"), ListBox).Items.Cast(Of Object).Select(Function(I) I.ToString()))
                CType(Member(Frm, "cmbResolution"), ComboBox).Text = "10"
                CType(Member(Frm, "btnRun"), Button).PerformClick()
            End Using
            Dim Output As GK_RasterLayer = Map.GetAccessToRaster(Map.GetDataRasterList().Single(Function(N) N.EndsWith("NewLayerName.grd")))
            ' The run samples each cell's upper left corner, so column 3 reads 3 and 13.
            Assert.Equal(16.0F, Output.RasterVals(3, 2))
        End Using
    End Sub

    <Fact>
    Public Sub QuickScript_RunsASavedMapMathDll()
        Dim Dll As String = TempFile("double.dll")
        Using Map As New MapDisplayControl
            Map.AddRasterLayer(EastRamp("a.grd"))
            Using Frm As frmMapMathMult = MultMathForm(Map, "OutVal(0) = Rasters(""a"").Value * 2")
                ' As Save Quick Script does, less its file dialog: compile to a file and copy it.
                Invoke(Frm, "CompileScript", True)
                File.Copy(CType(Member(Frm, "mAssembly"), Reflection.Assembly).Location, Dll)
            End Using
            Map.FieldFolder = TempFolder

            Map.RunQuickScript(Dll)

            Dim Output As GK_RasterLayer = Map.GetAccessToRaster(Map.GetDataRasterList().Single(Function(N) N.EndsWith("NewLayerName.grd")))
            ' A quick script runs on 3 m cells: column 5 starts at 500015, in the ramp's column 1.
            Assert.Equal(3.0, Output.XResolution)
            Assert.Equal(2.0F, Output.RasterVals(5, 1))
        End Using
    End Sub

    <Fact>
    Public Sub QueryMask_MarksTheCellsThatPass_AndSavesThemAsAMaskGrid()
        Using Map As New MapDisplayControl
            Dim Vals As Single(,) = Ramp(12, 10)
            Dim Ras As GK_RasterLayer = GridOf(TempFile("ramp.grd"), Vals)
            Map.AddRasterLayer(Ras)

            ' Passing cells hold 0 in the mask, the others null; the mask has the raster's size.
            Assert.True(Map.CreateMaskRasterFromRasQuery(Ras.LayerName, 30.5, ">"))
            Assert.Equal({12, 10}, {Map.MaskRaster.RasterVals.GetLength(0), Map.MaskRaster.RasterVals.GetLength(1)})
            Dim W, H As Integer, Min, Max As Double, Units As String = Nothing
            Map.GetRasterInfo(Ras.LayerName, W, H, Min, Max, Units)
            Assert.Equal({12, 10}, {W, H})
            Assert.Equal(New Single() {NullCell, 0, 0}, New Single() {Map.MaskRaster.RasterVals(0, 3), Map.MaskRaster.RasterVals(1, 3), Map.MaskRaster.RasterVals(11, 9)})
            ' Both clauses must hold; the saved mask grid gives the passing cells the value asked for.
            ' The view is drawn with the masked raster over the mask: cell (5, 4), value 45, shows its own grey.
            Dim Shown As Bitmap = CType(Member(Map, "OSB"), Bitmap)
            Map.ScreenExtents.CalcDrawParameters(Shown.Width, Shown.Height, 500000, 4000100, 120, 100)
            Assert.True(Map.CreateMaskRasterFromRasQuery(Ras.LayerName, 30.5, ">", 59.5, "<"))
            Assert.InRange(Shown.GetPixel(CInt(Shown.Width * 55 / 120), CInt(Shown.Height * 45 / 100)).R, 1, 254)
            Assert.Equal({12, 10}, {Map.MaskRaster.RasterVals.GetLength(0), Map.MaskRaster.RasterVals.GetLength(1)})
            Map.SaveMaskRaster(1, TempFile("mask.grd"), False)
            Dim Saved As GK_RasterLayer = (New SurferOperations.SurferLib).LoadSurferGrid(TempFile("mask.grd"))
            For C As Integer = 0 To 11
                For R As Integer = 0 To 9
                    Assert.Equal(If(Vals(C, R) > 30.5 AndAlso Vals(C, R) < 59.5, 1.0F, NullCell), Saved.RasterVals(C, R))
                Next
            Next
        End Using
    End Sub

    <Fact>
    Public Sub CropToSelectedPolygons_NullsTheCellsOutside_AndTrimsTheRaster()
        Using Map As New MapDisplayControl
            Dim Ras As GK_RasterLayer = EastRamp("ramp.grd", 10)
            Map.AddRasterLayer(Ras)
            Dim Field As GK_DrawingLayer = DrawingOf("field.shp", {Box(500020, 4000080, 40, 40, 0)}, {1})
            Map.AddDrawingLayer(Field)
            Map.SelectedObjectsAddAllFromLayer(Field.LayerName)

            Map.CropDataRasterToSelectedPolys(Ras.LayerName)

            ' The null cells around the field are trimmed off. The field's outline, drawn one pixel
            ' wide, also takes the cells its east and south edges touch: 5 x 5 cells from column 2.
            Dim Cropped As GK_RasterLayer = Map.GetAccessToRaster(Ras.LayerName)
            Assert.Equal(New Double() {500020, 4000080, 5, 5}, New Double() {Cropped.UpperLeftX, Cropped.UpperLeftY, Cropped.RasterWidth, Cropped.RasterHeight})
            Assert.Equal(New Single() {2, 3, 4, 5, 6}, Enumerable.Range(0, 5).Select(Function(C) Cropped.RasterVals(C, 4)).ToArray())
            ' A raster name not on the map is answered with the message, not a crash.
            ClosingShownWindows(Sub() Map.CropDataRasterToPolys("missing.grd", Field.LayerName, {0}))
        End Using
    End Sub

    <Fact>
    Public Sub BoundaryBuffer_GivesTheStripInsideTheBoundaryTheValueFoundFurtherIn()
        ' A ramp cropped to the field (columns 2 to 9, lines 2 to 9); the cells outside are null.
        Dim Vals(11, 11) As Single
        For C As Integer = 0 To 11
            For R As Integer = 0 To 11
                Vals(C, R) = If(C >= 2 AndAlso C <= 9 AndAlso R >= 2 AndAlso R <= 9, C, NullCell)
            Next
        Next
        Using Map As New MapDisplayControl
            Dim Ras As GK_RasterLayer = GridOf(TempFile("ramp.grd"), Vals)
            Map.AddRasterLayer(Ras)
            ' The field is selected with a point inside it, which the buffer passes over.
            Dim Post As New GK_PointZ With {.ObjType = Structures.DrawObjectType.PointZ, .Vertices = {New Structures.PointZ With {.X = 500060, .Y = 4000060}}}
            Post.CalcDrawingObjectExtents()
            Dim Field As GK_DrawingLayer = DrawingOf("field.shp", {Box(500020, 4000100, 80, 80, 0), Post}, {1, 2})
            Map.AddDrawingLayer(Field)
            Map.SelectedObjectsAddAllFromLayer(Field.LayerName)
            Map.BoundaryBufferDistance = 20

            Map.RasterBufferWithBoundary(Map.GetAccessToRaster(Ras.LayerName), Nothing)

            ' Across each edge, the cells within 20 m take the value two cells inside it.
            Assert.Equal(New Single() {NullCell, NullCell, 4, 4, 4, 5, 6, 7, 8, 8, NullCell, NullCell}, Enumerable.Range(0, 12).Select(Function(C) Ras.RasterVals(C, 5)).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub DecimateByClass_GivesEachCellTheMeanOfItsColourClass()
        ' Two colour classes: palette entries up to 127 red, the rest blue.
        WritePalette("twoclass.COL_TAB", Function(I) If(I < 128, Color.Red, Color.Blue))
        Using Map As New MapDisplayControl
            Dim Ras As GK_RasterLayer = EastRamp("ramp.grd", 6, 1)
            Map.AddRasterLayer(Ras)
            Map.LoadColorPalette(TempFile("twoclass.COL_TAB"), Ras.LayerName)

            Dim DecName As String = Map.RasterDecimate(Ras.LayerName, 1)

            ' Values 1 to 3 are red and 4 to 6 blue; each class's mean lies below its maximum.
            Dim Classes As List(Of ThemeRange) = Map.GetThematicRangesFromRaster(Ras).Ranges
            Assert.True(Classes(0).RangeStats.Mean < Classes(0).RangeStats.MaximumValue - 0.5)
            Dim Dec As GK_RasterLayer = Map.GetAccessToRaster(DecName)
            Assert.Equal(CSng(Classes(0).RangeStats.Mean), Dec.RasterVals(0, 0), 3)
            Assert.Equal(CSng(Classes(1).RangeStats.Mean), Dec.RasterVals(4, 0), 3)
            Assert.True(File.Exists(DecName))
        End Using
    End Sub

    <Fact>
    Public Sub ThematicRanges_ReadBackFromTheirFileAndAFileOfAnotherTypeIsRefused()
        Using Map As New MapDisplayControl
            Dim Ras As GK_RasterLayer = EastRamp("ramp.grd", 6, 1)
            Map.AddRasterLayer(Ras)
            Dim Ranges As ThematicRanges = Map.GetThematicRangesFromRaster(Ras)
            Map.SaveThematicRangeToFile(TempFile("ranges.thm"), Ranges)

            Dim Back As ThematicRanges = Map.ReadThematicRangeFromFile(TempFile("ranges.thm"))
            Assert.Equal(Ranges.Ranges.Select(Function(R) R.RangeStats.MaximumValue), Back.Ranges.Select(Function(R) R.RangeStats.MaximumValue))
            Assert.Equal(Ranges.LayerStats.Mean, Back.LayerStats.Mean)
            ' A map layout file, picked in its place, is not read.
            Map.SaveMapLayout(TempFile("layout"))
            Assert.Throws(Of Runtime.Serialization.SerializationException)(Function() Map.ReadThematicRangeFromFile(TempFile("layout.GKT_MAP")))
        End Using
    End Sub

    <Fact>
    Public Sub Watersheds_SplitTwoBasinsAtTheirRidge()
        ' Two valleys running south, with a ridge in column 4 between them.
        Dim Dem(8, 8) As Single
        For C As Integer = 0 To 8
            For R As Integer = 0 To 8
                Dem(C, R) = 100 + 3 * If(C < 4, Math.Abs(C - 2), If(C > 4, Math.Abs(C - 6), 4)) - R
            Next
        Next
        Using Map As New MapDisplayControl
            Map.AddRasterLayer(GridOf(TempFile("dem.grd"), Dem))
            ' Cells twice as long north to south halve the slope down the valleys.
            Map.GetAccessToRaster(TempFile("dem.grd")).YResolution = 20

            Map.CreateWatershedsLayers(TempFile("dem.grd"), Structures.TopoZUnit.Feet, TempFolder, 1)

            ' The layers are written in the output folder under their fixed names.
            Dim Sheds As GK_RasterLayer = Map.GetAccessToRaster(TempFolder & "\Watersheds.grd")
            Dim Row As Single() = Enumerable.Range(0, 9).Select(Function(C) Sheds.RasterVals(C, 4)).ToArray()
            Assert.Equal(1, Row.Take(4).Distinct().Count())
            Assert.Equal(1, Row.Skip(5).Distinct().Count())
            Assert.NotEqual(Row(0), Row(8))
            Assert.True(File.Exists(TempFolder & "\FlowAccumulation.grd"))
            Assert.Equal(Math.Atan(0.3048 / 20) * 180 / Math.PI, Map.GetAccessToRaster(TempFolder & "\Slope.grd").RasterVals(2, 4), 3)
        End Using
    End Sub

    <Fact>
    Public Sub BufferingASelectedPoint_SavesACircleOfTheRadius()
        Using Map As New MapDisplayControl
            Dim Pt As New GK_Point
            Pt.ObjType = Structures.DrawObjectType.Point
            Pt.Vertices = {New Structures.PointZ With {.X = 500050, .Y = 4000050}}
            Pt.CalcDrawingObjectExtents()
            Dim Points As GK_DrawingLayer = DrawingOf("well.shp", {Pt}, {1})
            Map.AddDrawingLayer(Points)
            Map.SelectedObjectsAddAllFromLayer(Points.LayerName)
            Dim OutName As String = TempFile("well-buffer.shp")

            ' Saving the shapefile shows its progress window.
            ClosingShownWindows(Sub() Map.BufferSelectedItems(Points.LayerName, 10, OutName))

            Dim Ring As GK_Polygon = CType(Map.GetAccessToDrawing(OutName).Single(), GK_Polygon)
            ' A circle drawn with straight segments: a little under pi r squared.
            Assert.InRange(Ring.Area, 300.0, Math.PI * 100)
            Assert.InRange(Ring.UpperLeftX, 500039.9, 500040.1)
            Assert.True(File.Exists(OutName))
        End Using
    End Sub

    <Fact>
    Public Sub Profile_ReadsTheRasterAlongTheClickedLine()
        Using Host As New Form With {.ClientSize = New Size(400, 300), .ShowInTaskbar = False}
            Dim Map As New MapDisplayControl With {.Dock = DockStyle.Fill}
            Host.Controls.Add(Map)
            Host.Show()
            Application.DoEvents()
            Dim Ras As GK_RasterLayer = EastRamp("ramp.grd", 10)
            Map.AddRasterLayer(Ras)
            Map.ScaleToExtents()
            Map.DrawMap()
            Dim Profile As GK_XYZLine = Nothing
            AddHandler Map.ProfilePathCompleted, Sub(Line As GK_XYZLine, ByRef StartPt As PointF, ByRef EndPt As PointF) Profile = Line
            Map.ProfileLayer = Ras.LayerName
            Map.Profile = True

            ' Click the two ends of a line across the ramp from west to east, then right click to finish.
            Dim Picture As Object = Member(Map, "MapPicture")
            For Each Click As Object() In {New Object() {MouseButtons.Left, 500005.0}, New Object() {MouseButtons.Left, 500095.0}, New Object() {MouseButtons.Right, 500095.0}}
                Dim P As Point = CommonFunctions.ConvertToScreenCoord(CDbl(Click(1)), 4000050.0, Map.DrawParam)
                Invoke(Map, "MapPicture_MouseDown", Picture, New MouseEventArgs(CType(Click(0), MouseButtons), 1, P.X, P.Y, 0))
            Next

            Assert.NotNull(Profile)
            Assert.True(Profile.PointCount >= 10)
            Assert.Equal(0.0, Profile.zVertices(0), 3)
            Assert.Equal(9.0, Profile.zVertices(Profile.PointCount - 1), 3)
            For I As Integer = 1 To Profile.PointCount - 1
                Assert.True(Profile.zVertices(I) >= Profile.zVertices(I - 1))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SavingAnEightBitRasterAsGeoTiff_WritesItInTheMapZone()
        GK_GDAL.GdalHelper.Configure(AppDomain.CurrentDomain.BaseDirectory)
        Using Map As New MapDisplayControl
            Dim Ras As GK_RasterLayer = EastRamp("ramp.grd")
            Map.AddRasterLayer(Ras)
            Dim Tif As String = TempFile("ramp.tif")

            Map.SaveSurfaceAsGeoTiff(Ras.LayerName, 8, True, 32614, Tif)

            Using DS As OSGeo.GDAL.Dataset = OSGeo.GDAL.Gdal.Open(Tif, OSGeo.GDAL.Access.GA_ReadOnly)
                Dim GT(5) As Double
                DS.GetGeoTransform(GT)
                Assert.Equal({500000.0, 10.0, 0.0, 4000060.0, 0.0, -10.0}, GT)
                Assert.Contains("32614", DS.GetProjectionRef())
                Assert.Equal(1, DS.RasterCount)
                Assert.Equal(OSGeo.GDAL.DataType.GDT_Byte, DS.GetRasterBand(1).DataType)
            End Using
            ' In WGS84, cells of 10 m x 20 m give a footprint 60 m wide and 120 m high: at 36 degrees north, 0.62 as wide as high in degrees.
            Ras.YResolution = 20
            Map.SaveSurfaceAsGeoTiff(Ras.LayerName, 8, True, 4326, TempFile("wgs84.tif"))
            Using DS As OSGeo.GDAL.Dataset = OSGeo.GDAL.Gdal.Open(TempFile("wgs84.tif"), OSGeo.GDAL.Access.GA_ReadOnly)
                Dim GT(5) As Double
                DS.GetGeoTransform(GT)
                Assert.InRange(GT(1) * DS.RasterXSize / (-GT(5) * DS.RasterYSize), 0.55, 0.7)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SavingAsBIPFloatGrid_WritesEachCellAtTheOriginOfItsInfoFile()
        Dim Vals As Single(,) = Ramp(6, 6)
        Using Map As New MapDisplayControl
            Dim Ras As GK_RasterLayer = GridOf(TempFile("grid.grd"), Vals)
            Map.AddRasterLayer(Ras)
            Dim Flt As String = TempFile("grid.flt")

            Map.SaveRastersAsBIPFloatGrid({Ras.LayerName}, {"grid"}, Flt, 10, 10, MapDisplayControl.CellMergeMethod.Minimum)

            Dim Info As String() = File.ReadAllLines(Path.ChangeExtension(Flt, ".txt"))
            Assert.Contains("UpperLeft Y=4000060", Info)
            Assert.Contains("UpperLeft X=500000", Info)
            ' 7 values a line; with Minimum, each cell takes its own value (its corners reach the cells east and south).
            Dim Bytes As Byte() = File.ReadAllBytes(Flt)
            Assert.Equal(New Single() {20, 21, 22, 23, 24, 25}, Enumerable.Range(0, 6).Select(Function(C) BitConverter.ToSingle(Bytes, (2 * 7 + C) * 4)).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub SavingRastersToFODDPolygons_GivesEachCellOnePolygonWithItsValue()
        Using Map As New MapDisplayControl
            Dim Grd As String = SurferGrid("rx.grd", {"1 2 3 4", "11 12 13 14", "21 22 23 24"})
            Map.LoadSurferGrid(Grd)
            Dim Products As List(Of String) = Nothing, Polys As List(Of String) = Nothing, Rates As List(Of List(Of Single)) = Nothing

            Map.SaveRastersToFODDRxWKTPolys({Grd}, {"rx"}, 10, 10, MapDisplayControl.CellMergeMethod.Minimum, Products, Polys, Rates)

            ' With Minimum, each cell takes its own value (its corners reach the cells east and south); none lies outside.
            Assert.Equal(New Single() {1, 2, 3, 4, 11, 12, 13, 14, 21, 22, 23, 24}, Rates(0).ToArray())
            Assert.Equal(12, Polys.Count)
        End Using
    End Sub

    <Fact>
    Public Sub RasterAttributesApply_MovesTheLayerToTheTypedCorner()
        Using Map As New MapDisplayControl
            Dim Ras As GK_RasterLayer = EastRamp("ramp.grd")
            Map.AddRasterLayer(Ras)
            ' The dialog works on a grid saved with its world file.
            Map.SaveRasterLayerGeneric(Ras)
            Map.SetRasterAttributes(Ras.LayerName)
            Dim Dlg As Form = Application.OpenForms.OfType(Of DialogRasterAtts).Single
            CType(Member(Dlg, "txtEasting"), TextBox).Text = "500100"
            CType(Member(Dlg, "txtNorthing"), TextBox).Text = "4000200"

            CType(Member(Dlg, "btnApply"), Button).PerformClick()

            Assert.Equal(New Double() {500100, 4000200, 500160, 4000140}, New Double() {Ras.UpperLeftX, Ras.UpperLeftY, Ras.LowerRightX, Ras.LowerRightY})
            Assert.Equal(5.0F, CellAt(Map.GetAccessToRaster(Ras.LayerName), 500155, 4000145))
            ' The grid's header moved with it: loaded again, it lies at the same place.
            Map.RemoveLayer(Ras.LayerName)
            Map.LoadSurferGrid(Ras.LayerName)
            Dim Again As GK_RasterLayer = Map.GetAccessToRaster(Ras.LayerName)
            Assert.Equal(New Double() {500100, 4000200, 500160, 4000140}, New Double() {Again.UpperLeftX, Again.UpperLeftY, Again.LowerRightX, Again.LowerRightY})
        End Using
    End Sub

    <Fact>
    Public Sub ReadingAFloatTif_StretchesItsRangeToGrey_FromAHistogramOrFromStatisticsAlone()
        ' 4 x 2 Float32 cells of 10 to 70 and a no-data cell (-9999) in the lower right.
        File.WriteAllText(TempFile("f.asc"), "ncols 4" & vbLf & "nrows 2" & vbLf & "xllcorner 500000" & vbLf & "yllcorner 4000000" & vbLf & "cellsize 10" & vbLf & "NODATA_value -9999" & vbLf & "10 20 30 40" & vbLf & "50 60 70 -9999" & vbLf)
        For Each Opt As String In {"-hist", "-stats"}
            Dim Tif As String = TempFile("f" & Opt & ".tif")
            RunGdal("gdal_translate", "-q -ot Float32 """ & TempFile("f.asc") & """ """ & Tif & """")
            ' gdalinfo leaves the band's histogram, or its statistics alone, in the .tif.aux.xml.
            RunGdal("gdalinfo", Opt & " """ & Tif & """")

            Using Img As Bitmap = CType(New imgLibTiffDotNet().ReadTif(Tif), Bitmap)
                Assert.InRange(Img.GetPixel(0, 0).R, 0, 1)
                Assert.InRange(Img.GetPixel(3, 0).R, 126, 129)
                Assert.InRange(Img.GetPixel(2, 1).R, 253, 255)
                Assert.Equal(255, Img.GetPixel(3, 1).R)
            End Using
        Next
    End Sub

    ' A 3-band GeoTIFF of Cols x Rows cells of Cell metres from (500000, 4000000 + Rows * Cell), Interleave PIXEL or
    ' BAND; band b (1 to 3) holds 10 * b + the pixel's index along the lines.
    Private Function ThreeBandTif(ByVal Interleave As String, ByVal Cols As Integer, ByVal Rows As Integer, ByVal Cell As Integer) As String
        Dim Raw As String = TempFile("rgb.bsq"), Tif As String = TempFile("rgb-" & Interleave & ".tif")
        File.WriteAllBytes(Raw, Enumerable.Range(0, 3 * Cols * Rows).Select(Function(I) CByte(10 * (I \ (Cols * Rows) + 1) + I Mod (Cols * Rows))).ToArray())
        File.WriteAllText(Path.ChangeExtension(Raw, ".hdr"), "NROWS " & Rows & vbLf & "NCOLS " & Cols & vbLf & "NBANDS 3" & vbLf & "NBITS 8" & vbLf & "LAYOUT BSQ" & vbLf)
        RunGdal("gdal_translate", "-q -co BLOCKYSIZE=3 -co INTERLEAVE=" & Interleave & " -a_srs EPSG:32614 -a_ullr 500000 " & (4000000 + Rows * Cell) & " " & (500000 + Cols * Cell) & " 4000000 """ & Raw & """ """ & Tif & """")
        Return Tif
    End Function

    <Fact>
    Public Sub MultiBandTifToMBImage_WritesTheHeaderAndEachBand()
        For Each Interleave As String In {"PIXEL", "BAND"}
            Dim Tif As String = ThreeBandTif(Interleave, 4, 2, 10)
            Using Map As New MapDisplayControl
                Map.GK_MBImageCreateFromMultiBandTif(Tif)
            End Using

            ' The 4096-byte header: band count at byte 8, then from byte 88 each band's ID, content and offset. A band
            ' is a 200-byte record and its cells, column index fastest, over bounds 0 to 4 and 0 to 2.
            Dim Bytes As Byte() = File.ReadAllBytes(Path.ChangeExtension(Tif, ".GKT_MBI"))
            Assert.Equal(3, BitConverter.ToInt32(Bytes, 8))
            For B As Integer = 0 To 2
                Dim Offset As Integer = BitConverter.ToInt32(Bytes, 88 + 12 * B + 8)
                Assert.Equal(4096 + B * (200 + 15), Offset)
                Assert.Equal(New Byte() {CByte(10 * B + 10), CByte(10 * B + 13), CByte(10 * B + 14)}, New Byte() {Bytes(Offset + 200), Bytes(Offset + 203), Bytes(Offset + 205)})
            Next
            Assert.Equal(4096 + 3 * 215, Bytes.Length)
        Next
    End Sub

    <Fact>
    Public Sub ExtractFromTifInTheTree_CutsTheAreaAroundTheSelection_FromEitherInterleave()
        Using Host As New Form With {.ClientSize = New Size(400, 300), .ShowInTaskbar = False}
            Dim Map As New MapDisplayControl With {.Dock = DockStyle.Fill}
            Dim Tree As New ucDataTree With {.Dock = DockStyle.Left, .DestMapControl = Map}
            Host.Controls.AddRange({Map, Tree})
            Host.Show()
            ' The tree widens the selection's extents by 240 m: a box of 100 m from (500400, 4000600) takes cells 1 to 7.
            Dim Field As GK_DrawingLayer = DrawingOf("field.shp", {Box(500400, 4000600, 100, 100, 0)}, {1})
            Map.AddDrawingLayer(Field)
            Map.SelectedObjectsAddAllFromLayer(Field.LayerName)
            For Each Interleave As String In {"PIXEL", "BAND"}
                ' 10 x 10 cells of 100 m, from (500000, 4001000).
                Dim Tif As String = ThreeBandTif(Interleave, 10, 10, 100)
                Tree.LoadTreeView(TempFolder)
                Tree.TreeStartPath = TempFolder
                Dim View As TreeView = CType(Member(Tree, "TreeView1"), TreeView)
                View.SelectedNode = View.Nodes.Cast(Of TreeNode).Single(Function(N) N.Text = Path.GetFileName(Tif))

                CType(Member(Tree, "mnuExtractFromTIF"), ToolStripMenuItem).PerformClick()

                Dim Cut As GK_RasterLayer = Map.GetAccessToRaster(Map.GetDisplayRasterList().Single(Function(N) N.EndsWith(Interleave & "_Extract.tif")))
                Assert.Equal(New Double() {500100, 4000900, 7, 7}, New Double() {Cut.UpperLeftX, Cut.UpperLeftY, Cut.emBitmap.Width, Cut.emBitmap.Height})
                ' Its pixel (0, 0) is the image's (1, 1), index 11; (6, 6) is (7, 7), index 77.
                Assert.Equal(Color.FromArgb(21, 31, 41).ToArgb, Cut.emBitmap.GetPixel(0, 0).ToArgb)
                Assert.Equal(Color.FromArgb(87, 97, 107).ToArgb, Cut.emBitmap.GetPixel(6, 6).ToArgb)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SettingTheNullValueByClickingACell_NullsTheCellsOfItsValue()
        Using Host As New Form With {.ClientSize = New Size(400, 300), .ShowInTaskbar = False}
            Dim Map As New MapDisplayControl With {.Dock = DockStyle.Fill}
            Host.Controls.Add(Map)
            Host.Show()
            ' Loaded as the tree's tick loads it; then the tree's Set Null Value and a click on cell (2, 2).
            Dim Grd As String = SurferGrid("nulls.grd", {"1 2 3 4", "0.75 2 3 4", "1 2 3.5 3.5"})
            Map.LoadSurferGrid(Grd)
            Map.DrawMap()
            Map.TargetImage = Grd
            Map.LookForNewNullVal = True
            Dim P As Point = CommonFunctions.ConvertToScreenCoord(500025.0, 4000005.0, Map.DrawParam)
            Invoke(Map, "MapPicture_MouseDown", Member(Map, "MapPicture"), New MouseEventArgs(MouseButtons.Left, 1, P.X, P.Y, 0))

            Dim Ras As GK_RasterLayer = Map.GetAccessToRaster(Grd)
            Assert.Equal({NullCell, NullCell, 0.75F}, {Ras.RasterVals(2, 2), Ras.RasterVals(3, 2), Ras.RasterVals(0, 1)})
        End Using
    End Sub

    <Fact>
    Public Sub ExtractFromGrid_CutsTheCellsOfTheAreaAndNoMore()
        Dim Vals As Single(,) = Ramp(12, 10)
        Using Map As New MapDisplayControl
            Dim Ras As GK_RasterLayer = GridOf(TempFile("ramp.grd"), Vals)
            Map.AddRasterLayer(Ras)

            Dim Cut As GK_RasterLayer = Map.ExtractFromGrid(Ras.LayerName, "ext", 500020, 4000080, 500070, 4000030)
            Dim All As GK_RasterLayer = Map.ExtractFromGrid(Ras.LayerName, "all", 500000, 4000100, 500120, 4000000)

            ' Columns and rows 2 to 6, in the values and the bitmap; the whole grid keeps its last column and row.
            Assert.Equal(New Single() {5, 5, 5, 5, 5, 22, 66}, New Single() {Cut.RasterWidth, Cut.RasterHeight, Cut.RasterVals.GetLength(0), Cut.RasterVals.GetLength(1), Cut.emBitmap.Width, Cut.RasterVals(0, 0), Cut.RasterVals(4, 4)})
            Assert.Equal(New Integer() {12, 10, 12, 10}, New Integer() {All.RasterWidth, All.RasterHeight, All.RasterVals.GetLength(0), All.RasterVals.GetLength(1)})
        End Using
    End Sub

    <Fact>
    Public Sub ExtractFromImage_ReadsTheBandsOfTheGivenNames()
        Using Map As New MapDisplayControl
            ' 10 x 10 cells of 10 m from (500000, 4000100); red, green and blue hold 200, 100 and 50.
            Dim Bmp As New Bitmap(10, 10, Imaging.PixelFormat.Format24bppRgb)
            Using G As Graphics = Graphics.FromImage(Bmp)
                G.Clear(Color.FromArgb(200, 100, 50))
            End Using
            Dim Img As New GK_RasterLayer With {.LayerName = TempFile("img.tif"), .emBitmap = Bmp, .RasterWidth = 10, .RasterHeight = 10, .XResolution = 10, .YResolution = 10,
                .UpperLeftX = 500000, .UpperLeftY = 4000100, .LowerRightX = 500100, .LowerRightY = 4000000, .BandCount = 3, .BandData = {"FAR_IR", "RED", "MID_IR"}}
            Map.AddRasterLayer(Img)
            Map.ImageExtractionResolution = 10
            Dim Field As GK_DrawingLayer = DrawingOf("field.shp", {Box(500020, 4000080, 60, 60, 0)}, {1})
            Map.AddDrawingLayer(Field)
            Map.SelectedObjectsAddAllFromLayer(Field.LayerName)
            Map.ImageExtractionType = Structures.ImageExtractionType.SINGLEBAND
            Dim Band As Func(Of Structures.BandID, Single) = Function(B)
                                                                  Map.SingleBandToExtract = B
                                                                  Dim Name As String = Nothing
                                                                  ClosingShownWindows(Sub() Name = Map.ExtractRasterFromRGBBitmap(TempFile(B.ToString & ".grd"), Img.LayerName, Drawing2D.InterpolationMode.NearestNeighbor))
                                                                  Return CellAt(Map.GetAccessToRaster(Name), 500050, 4000050)
                                                              End Function

            Assert.Equal(New Single() {50, 200}, New Single() {Band(Structures.BandID.MID_IR), Band(Structures.BandID.FAR_IR)})
            ' The red NDVI of a rectangle, with red holding the near infrared: 100 x (200 - 100) / (200 + 100).
            Img.BandData = {"NIR", "RED", "GREEN"}
            Map.ImageExtractionType = Structures.ImageExtractionType.NDVIR
            Dim Ndvi As String = Map.ExtractRasterFromRGBBitmap(TempFile("ndvi.grd"), Img.LayerName, 500020, 4000080, 500080, 4000020, Drawing2D.InterpolationMode.NearestNeighbor)
            Assert.Equal(100 / 3, CellAt(Map.GetAccessToRaster(Ndvi), 500050, 4000050), 3)
        End Using
    End Sub

    <Fact>
    Public Sub ConvexHull_OfAPointLayerHoldingAPolygon_SpansThePointsAlone()
        Using Map As New MapDisplayControl
            Dim Objs As New List(Of GK_DrawingObject)
            For Each P As Double() In {New Double() {500000, 4000000}, New Double() {500100, 4000000}, New Double() {500050, 4000100}}
                Dim Pt As New GK_PointZ With {.ObjType = Structures.DrawObjectType.PointZ, .Vertices = {New Structures.PointZ With {.X = P(0), .Y = P(1)}}}
                Pt.CalcDrawingObjectExtents()
                Objs.Add(Pt)
            Next
            Objs.Add(Box(500040, 4000060, 20, 20, 3))
            Dim Points As GK_DrawingLayer = DrawingOf("pts.shp", Objs.ToArray, {0, 0, 0, 0})
            Map.AddDrawingLayer(Points)

            Assert.Equal(0, Map.MakeConvexHull(Points.LayerName, TempFile("hull.shp")))

            Dim Hull As GK_DrawingObject = Map.GetAccessToDrawing(TempFile("hull.shp")).Item(0)
            Assert.Equal(New Double() {500000, 4000100, 500100, 4000000}, New Double() {Hull.UpperLeftX, Hull.UpperLeftY, Hull.LowerRightX, Hull.LowerRightY})
            ' A point layer that is not loaded gives the error code.
            Assert.Equal(-1, Map.MakeConvexHull(TempFile("none.shp"), TempFile("hull2.shp")))
        End Using
    End Sub

    <Fact>
    Public Sub AreaMappedValue_WeighsTheNextColumnByTheEastFractionAndTheNextRowByTheSouthFraction()
        ' Column + 10 x row on 2 x 2 cells, read 0.3 of a cell east and 0.6 south of the first cell's corner.
        Dim Ras As GK_RasterLayer = GridOf(TempFile("ramp.grd"), Ramp(2, 2))
        Dim Value As Object = GetType(GK_RasterLayer).GetMethod("AreaMappedDataValue", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Ras, New Object() {500003.0, 4000014.0, 10})
        Assert.Equal(0.3 + 6, CSng(Value), 3)
    End Sub

    <Fact>
    Public Sub ChangingTheBandOrder_KeepsTheBrightnessOfTheWorldFile()
        ' A three-band image of 10 m cells, its bands named in its world file with a brightness of 15.
        File.WriteAllText(TempFile("img.asc"), "ncols 4" & vbLf & "nrows 4" & vbLf & "xllcorner 500000" & vbLf & "yllcorner 4000000" & vbLf & "cellsize 10" & vbLf & String.Join(vbLf, Enumerable.Repeat("10 20 30 40", 4)) & vbLf)
        RunGdal("gdal_translate", "-q -ot Byte -b 1 -b 1 -b 1 -co PHOTOMETRIC=RGB """ & TempFile("img.asc") & """ """ & TempFile("img.tif") & """")
        Call (New WorldFileSubs).CreateWorldFile24(TempFile("img.tfw"), 4000040, 500000, 10, 10, {1, 2, 3}, {"NIR", "RED", "GREEN"}, False, 0, 15)
        OSGeo.GDAL.Gdal.AllRegister()
        Using Map As New MapDisplayControl
            Map.LoadGeoTIFWithGDAL(TempFile("img.tif"))
            WhenShown(Of DialogBandSel)(Sub(D) D.Close())
            Answered(Sub() Map.ChangeBandOrder(TempFile("img.tif")))
            Dim Brightness As Single
            Call (New WorldFileSubs).ReadWorldFile24(TempFile("img.tfw"), 0, 0, 0, 0, Nothing, Nothing, False, 0, Brightness)
            Assert.Equal(15.0F, Brightness)
        End Using
    End Sub
End Class
