Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports RalbeFen

''' <summary>
''' The map's layer, drawing and editing jobs and the dialog jobs the data tree and the map run on
''' their objects, on a MapDisplayControl hosted on a shown form with no licence key (the views
''' come from ScaleToExtents only). Modal dialogs are answered from Application.Idle, as a user
''' would. Coordinates are UTM zone 14 metres.
''' </summary>
<Collection("RalbeFen map")>
Public Class MapObjectJobsTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own folder under the temp path, made unique by a GUID, so files from one
    ''' test never meet another's and Dispose can delete the folder whole.
    ''' </summary>
    Private ReadOnly TempFolder As String = Path.Combine(Path.GetTempPath(), "MapObjectJobsTests_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Host As Form
    Private ReadOnly Map As MapDisplayControl

    ''' <summary>
    ''' xUnit builds a new instance for every test, so this runs before each one. The
    ''' CommonFunctions settings are shared state, which is why the Collection attribute keeps these
    ''' tests from running in parallel.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(TempFolder)
        ' Zone 14 matches the UTM coordinates every test uses. The white back colour is what the
        ' unfilled-polygon test reads back through the map image.
        CommonFunctions.mUTMZone = 14
        CommonFunctions.mDefBackColor = Color.White
        CommonFunctions.UOMConvert = New UOM
        Host = New Form With {.ClientSize = New Size(400, 300), .ShowInTaskbar = False}
        Map = New MapDisplayControl With {.Dock = DockStyle.Fill}
        Host.Controls.Add(Map)
        ' The form is shown and pending messages are processed so the map has its handles and
        ' layout before a test scales, draws or reads pixels.
        Host.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A dialog answer that was registered but never used would otherwise stay on
        ' Application.Idle and fire during a later test.
        If IdleHandler IsNot Nothing Then RemoveHandler Application.Idle, IdleHandler
        Host.Close()
        Host.Dispose()
        ' An IOException, such as a file still held open, leaves the folder behind instead of
        ' failing the test.
        Try
            Directory.Delete(TempFolder, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Function TempFile(ByVal Name As String) As String
        Return Path.Combine(TempFolder, Name)
    End Function

    ' A mouse event on the map's picture, as the user's button gives it.
    Private Sub Mouse(ByVal Handler As String, ByVal Button As MouseButtons, ByVal X As Integer, ByVal Y As Integer)
        ' The handler is looked up on Control as a nonpublic instance method. Invoking a virtual
        ' method through reflection runs the override of the picture's real type, so the map
        ' handles the event as it would a real one. The click count is 1 and the wheel delta is 0.
        Dim Picture As Control = Find(Of Control)(Map, "MapPicture")
        GetType(Control).GetMethod(Handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Picture, {New MouseEventArgs(Button, 1, X, Y, 0)})
    End Sub

    Private Function ScreenPt(ByVal Easting As Double, ByVal Northing As Double) As Point
        ' This uses the map's current DrawParam, so the result only means something after
        ' ScaleToExtents.
        Return CommonFunctions.ConvertToScreenCoord(Easting, Northing, Map.DrawParam)
    End Function

    Private Function PixelAt(ByVal Easting As Double, ByVal Northing As Double) As Color
        Dim P As Point = ScreenPt(Easting, Northing)
        ' Reads the last rendered bitmap, so callers must draw after their last change. A point
        ' outside the image would make GetPixel throw.
        Return Map.MapImage.GetPixel(P.X, P.Y)
    End Function

    ''' <summary>
    ''' Five corners, the last repeating the first, so the ring is closed. The order runs
    ''' bottom-left, bottom-right, top-right, top-left, which is counter-clockwise with northing
    ''' upward. Index 2 is the north-east corner, which the vertex-drag test relies on.
    ''' </summary>
    Private Shared Function Square(ByVal Left As Double, ByVal Bottom As Double, ByVal Side As Double) As Structures.PointZ()
        Return {New Structures.PointZ With {.X = Left, .Y = Bottom},
                New Structures.PointZ With {.X = Left + Side, .Y = Bottom},
                New Structures.PointZ With {.X = Left + Side, .Y = Bottom + Side},
                New Structures.PointZ With {.X = Left, .Y = Bottom + Side},
                New Structures.PointZ With {.X = Left, .Y = Bottom}}
    End Function

    ' A filled square polygon layer named Name with one table row.
    Private Sub AddSquareLayer(ByVal Name As String, ByVal Left As Double, ByVal Bottom As Double, ByVal Side As Double, ByVal Fill As Color)
        Map.AddDrawingLayer(Name)
        Map.AddPolygon(Name, Square(Left, Bottom, Side), Color.Black, Fill, 1)
        Dim Layer As GK_DrawingLayer = Map.GetAccessToDrawing(Name)
        ' Fill is switched on both for the layer and for its single object, because the drawing
        ' tests read the fill colour back from the image.
        Layer.FillPolys = True
        Layer(0).FillPolys = True
        ' One empty row keeps the table in step with the single object, so row i belongs to object
        ' i.
        Layer.LayerDataTable.Rows.Add()
    End Sub

    ' A point layer of (easting, northing, elevation) rows with an Elev column.
    Private Function AddPointLayer(ByVal Name As String, ByVal Points As Double(,)) As GK_DrawingLayer
        Map.AddDrawingLayer(Name)
        Dim Layer As GK_DrawingLayer = Map.GetAccessToDrawing(Name)
        Layer.LayerDataTable.Columns.Add("Elev", GetType(Double))
        ' Each row of Points is (easting, northing, elevation). Each point is drawn at size 3 and
        ' gets a table row holding its elevation in Elev, so object i and row i match.
        For i As Integer = 0 To Points.GetUpperBound(0)
            Map.AddPoint(Name, Points(i, 0), Points(i, 1), Color.Black, Color.Black, 3)
            Layer.LayerDataTable.Rows.Add(Points(i, 2))
        Next
        Return Layer
    End Function

#Region "Layers"
    <Fact>
    Public Sub LayersAreReorderedHiddenMadeActiveAndClearedTogether()
        ' Red covers 500000 to 500300 in both directions and blue covers 500100 to 500400, so both
        ' cover (500200, 4000200). The pixel there shows whichever layer is drawn last.
        AddSquareLayer("red", 500000, 4000000, 300, Color.Red)
        AddSquareLayer("blue", 500100, 4000100, 300, Color.Blue)
        Map.ScaleToExtents()

        ' The pixel is read straight after each reorder, with no DrawMap call, so these calls must
        ' redraw the map themselves.
        Map.DrawingBringToFront("red")
        Assert.Equal(Color.Red.ToArgb, PixelAt(500200, 4000200).ToArgb)
        Map.DrawingBringToFront("blue")
        Assert.Equal(Color.Blue.ToArgb, PixelAt(500200, 4000200).ToArgb)
        ' Sending blue to the back puts red on top again at the overlap.
        Map.DrawingSendToBack("blue")
        Assert.Equal(Color.Red.ToArgb, PixelAt(500200, 4000200).ToArgb)

        Map.SetObjectVisible("red", False)
        ' Here an explicit DrawMap comes before the pixel is read. With red hidden, the overlap
        ' shows blue.
        Map.DrawMap()
        Assert.False(Map.IsLayerSetToVisible("red"))
        Assert.Equal(Color.Blue.ToArgb, PixelAt(500200, 4000200).ToArgb)

        Dim Active As String = Nothing
        ' The handler reads ActiveLayer at the moment the event fires, so the assertion shows the
        ' event comes after the layer has changed.
        AddHandler Map.ActiveLayerChanged, Sub() Active = Map.ActiveLayer
        Map.SetActiveLayer("blue", Structures.LayerSource.SHPFile)
        Assert.Equal("blue", Active)

        ' Saved layers: nothing to ask on removal.
        Map.GetAccessToDrawing("red").IsDirty = False
        Map.GetAccessToDrawing("blue").IsDirty = False
        Dim Removed As New List(Of String)
        AddHandler Map.LayerRemoved, Sub(Name) Removed.Add(Name)
        ' The removal order is not checked, so the names are sorted before the comparison.
        ' Clearing also leaves the map unscaled.
        Map.ClearMap()
        Assert.Empty(Map.GetDrawingLayerList())
        Assert.Equal({"blue", "red"}, Removed.OrderBy(Function(N) N).ToArray)
        Assert.False(Map.IsMapScaled)
    End Sub
#End Region

#Region "Drawing and editing with the mouse"
    <Fact>
    Public Sub APolygonDrawnByClicksJoinsTheDestinationLayerWithItsRow()
        Dim Dest As String = TempFile("drawn.shp")
        ' A layer made by AddDrawingLayer, without the columns a loaded shapefile has.
        AddSquareLayer(Dest, 500000, 4000000, 400, Color.Yellow)
        Map.AreaMeasure = UOM.AreaMeasureUnit.SquareMeters
        File.WriteAllText(Dest, "")
        Map.ScaleToExtents()
        Map.DrawMap()
        ' AddObjectOnDraw, DrawingDestLayer and DrawingType decide where a finished shape goes and
        ' what kind it is. Setting bDrawing starts taking clicks.
        Map.AddObjectOnDraw = True
        Map.DrawingDestLayer = Dest
        Map.DrawingType = Structures.DrawObjectType.Polygon
        Map.bDrawing = True

        ' Each left click adds a vertex at the screen point of a map coordinate. The right click
        ' that follows, anywhere (here at 10, 10), finishes the polygon and turns bDrawing off.
        For Each Corner As Point In {ScreenPt(500100, 4000100), ScreenPt(500300, 4000100), ScreenPt(500200, 4000300)}
            Mouse("OnMouseDown", MouseButtons.Left, Corner.X, Corner.Y)
        Next
        Mouse("OnMouseDown", MouseButtons.Right, 10, 10)

        Dim Layer As GK_DrawingLayer = Map.GetAccessToDrawing(Dest)
        Assert.False(Map.bDrawing)
        ' Two objects are expected: the square plus the drawn triangle, which also gets its own
        ' table row.
        Assert.Equal(2, Layer.Count)
        Assert.Equal(2, Layer.LayerDataTable.Rows.Count)
        Dim Drawn As GK_DrawingObject = Layer(1)
        Assert.Equal(Structures.DrawObjectType.Polygon, Drawn.ObjType)
        ' Three clicks, closed: four vertices, the last on the first, the corners within a pixel of the clicks.
        Assert.Equal(4, Drawn.Vertices.Length)
        Assert.Equal(Drawn.Vertices(0).X, Drawn.Vertices(3).X)
        ' The code divides a pixel distance by MetersPerGraphicsPixX to get metres (see the
        ' vertex-drag test), so Tol is 1.5 pixels expressed in metres, covering clicks rounded to
        ' whole pixels. For the area, each of the two 200 m dimensions may be off by about Tol, so
        ' 200 × 200 = 20000 is allowed 400 × Tol either way.
        Dim Tol As Double = 1.5 / Map.DrawParam.MetersPerGraphicsPixX
        Assert.InRange(Drawn.Vertices.Min(Function(V) V.X), 500100 - Tol, 500100 + Tol)
        Assert.InRange(Drawn.Vertices.Max(Function(V) V.X), 500300 - Tol, 500300 + Tol)
        Assert.InRange(Drawn.Vertices.Max(Function(V) V.Y), 4000300 - Tol, 4000300 + Tol)
        ' Its row holds its area, 200 m base by 200 m height.
        Assert.InRange(CDbl(Layer.LayerDataTable.Rows(1)("GKT_Area")), 20000 - 400 * Tol, 20000 + 400 * Tol)
    End Sub

    <Fact>
    Public Sub DraggingAVertexOfTheEditedPolygonMovesIt()
        AddSquareLayer("field", 500000, 4000000, 300, Color.Yellow)
        Map.ScaleToExtents()
        Map.DrawMap()
        ' This selects object 0 of the layer. SelectDrawingObjectForEdit then exposes that object
        ' as EditPolygon.
        Map.UpdateSelectedObjects("field", 0, 0)
        Map.SelectDrawingObjectForEdit(True)
        Dim Poly As GK_Polygon = Map.EditPolygon
        Assert.NotNull(Poly)
        ' Before is a separate array taken before the drag, for comparison with the corners
        ' afterwards.
        Dim Before As Structures.PointZ() = CType(Poly.Vertices.Clone, Structures.PointZ())

        ' Point at the north-east corner, press, drag 30 pixels left and 20 down, release.
        Dim Corner As Point = ScreenPt(500300, 4000300)
        Mouse("OnMouseMove", MouseButtons.None, Corner.X, Corner.Y)
        ' Hovering with no button pressed already picks vertex 2, the north-east corner in
        ' Square's order. The press and drag that follow move that vertex.
        Assert.Equal(2, Poly.VertToEdit)
        Mouse("OnMouseDown", MouseButtons.Left, Corner.X, Corner.Y)
        Mouse("OnMouseMove", MouseButtons.Left, Corner.X - 30, Corner.Y + 20)
        Mouse("OnMouseUp", MouseButtons.Left, Corner.X - 30, Corner.Y + 20)

        Dim DP As drawParameters = Map.DrawParam
        Dim V As Structures.PointZ = Map.GetAccessToDrawing("field")(0).Vertices(2)
        ' Screen to map: easting = grScaleLeft + x / MetersPerGraphicsPixX and northing =
        ' grScaleTop − y / MetersPerGraphicsPixY. Screen y grows downward, so dragging 20 pixels
        ' down lowers the northing. Both are compared to 3 decimals.
        Assert.Equal(DP.grScaleLeft + (Corner.X - 30) / DP.MetersPerGraphicsPixX, V.X, 3)
        Assert.Equal(DP.grScaleTop - (Corner.Y + 20) / DP.MetersPerGraphicsPixY, V.Y, 3)
        ' The other corners stay.
        Assert.Equal({Before(0), Before(1), Before(3)}, {Poly.Vertices(0), Poly.Vertices(1), Poly.Vertices(3)})
    End Sub

    <Fact>
    Public Sub SelectedObjectsMoveWithTheMouseByTheDrag()
        AddSquareLayer("field", 500000, 4000000, 300, Color.Yellow)
        AddSquareLayer("other", 500400, 4000000, 100, Color.Blue)
        Map.ScaleToExtents()
        Map.DrawMap()
        ' IsDirty is cleared first so the later assertion shows that the move itself marked the
        ' layer.
        Map.GetAccessToDrawing("field").IsDirty = False
        Map.UpdateSelectedObjects("field", 0, 0)
        ' With this flag set, a left-button drag starting on the selection moves the selected
        ' objects.
        Map.MoveSelectedObjectWithMouse = True

        Dim From As Point = ScreenPt(500150, 4000150)
        Mouse("OnMouseDown", MouseButtons.Left, From.X, From.Y)
        ' The drag goes 24 pixels right and 10 up. Up lowers screen y, so easting grows by 24 /
        ' MetersPerGraphicsPixX and northing by 10 / MetersPerGraphicsPixY. At 1 pixel per metre,
        ' corner 0 would reach easting 500024 and corner 2 northing 4000310.
        Mouse("OnMouseMove", MouseButtons.Left, From.X + 24, From.Y - 10)
        Mouse("OnMouseUp", MouseButtons.Left, From.X + 24, From.Y - 10)

        Dim Field As GK_DrawingLayer = Map.GetAccessToDrawing("field")
        Dim DP As drawParameters = Map.DrawParam
        Assert.Equal(500000 + 24 / DP.MetersPerGraphicsPixX, Field(0).Vertices(0).X, 3)
        Assert.Equal(4000300 + 10 / DP.MetersPerGraphicsPixY, Field(0).Vertices(2).Y, 3)
        Assert.Equal(500300 + 24 / DP.MetersPerGraphicsPixX, Field(0).LowerRightX, 3)
        Assert.True(Field.IsDirty)
        ' The unselected layer's square keeps its original easting.
        Assert.Equal(500400, Map.GetAccessToDrawing("other")(0).Vertices(0).X)
    End Sub

    <Fact>
    Public Sub AnObjectSelectedAfterARemovalIsKept()
        ' Entries are keyed by layer and object name. After removing "a" and adding "d" the
        ' collection must hold b, c and d. Sorting makes the order of insertion irrelevant.
        Dim Sel As New SelectedDrawingsCollection
        For Each ObjName As String In {"a", "b", "c"}
            Sel.Add(New SelectedDrawingObject With {.LayerName = "field", .ObjectName = ObjName}, "field", ObjName)
        Next
        Sel.Remove("field", "a")
        Sel.Add(New SelectedDrawingObject With {.LayerName = "field", .ObjectName = "d"}, "field", "d")
        Assert.Equal({"b", "c", "d"}, Sel.Values.Select(Function(O) O.ObjectName).OrderBy(Function(N) N).ToArray)
    End Sub
#End Region

#Region "Labels and styles"
    <Fact>
    Public Sub TheLabelDialogLabelsEachObjectWithItsRowOfTheChosenField()
        Dim Name As String = TempFile("wells.shp")
        ' The two elevations, 101 and 99, are what the labels must show.
        Dim Layer As GK_DrawingLayer = AddPointLayer(Name, {{500000, 4000000, 101}, {500100, 4000100, 99}})
        Map.ScaleToExtents()
        ' The answer is registered before the call that opens the dialog, because that call only
        ' returns once the dialog has closed.
        WhenShown(Of DialogSetLabels)(Sub(d)
                                          Find(Of CheckBox)(d, "chkLabelVis").Checked = True
                                          Find(Of ComboBox)(d, "cmbDBFields").SelectedItem = "Elev"
                                          Find(Of Button)(d, "btnApply").PerformClick()
                                      End Sub)

        Map.UI_ChangeLabelAppearance(Name)

        Assert.Equal("Elev", Layer.LabelColumn)
        ' The text is trimmed before comparing, which allows for padding around the value.
        Assert.Equal("101", Layer(0).Label.LabelText.Trim)
        Assert.Equal("99", Layer(1).Label.LabelText.Trim)
        Dim Saved As New DrawingAttributes
        ' Reading the attributes back from the layer's path shows the label setting was also
        ' written to disk, not only kept in memory.
        Saved.GetFromFile(Name)
        Assert.True(Saved.DrawLabels)
    End Sub

    <Fact>
    Public Sub TheStyleDialogSetsTheLineWidthAndFillOfEveryObject()
        Dim Name As String = TempFile("zones.shp")
        AddSquareLayer(Name, 500000, 4000000, 300, Color.Red)
        ' The second square is added without a table row, and the style must still reach it.
        Map.AddPolygon(Name, Square(500400, 4000000, 100), Color.Black, Color.Red, 1)
        Map.ScaleToExtents()
        WhenShown(Of DialogChangeDrawStyle)(Sub(d)
                                                Find(Of CheckBox)(d, "chkFillPolys").Checked = False
                                                Find(Of ComboBox)(d, "cmbLineWidth").Text = "4"
                                                Find(Of Button)(d, "btnApplySettings").PerformClick()
                                            End Sub)

        Map.UI_ChangeDrawLayAppearance(Name)

        Dim Layer As GK_DrawingLayer = Map.GetAccessToDrawing(Name)
        ' Range(0, 2) indexes both objects: the first square and the one added above.
        Assert.All(Enumerable.Range(0, 2), Sub(i)
                                               Assert.Equal(4.0F, Layer(i).PenWidth)
                                               Assert.False(Layer(i).FillPolys)
                                           End Sub)
        ' Inside the first square the background shows through.
        Assert.Equal(Color.White.ToArgb, PixelAt(500150, 4000150).ToArgb)
    End Sub

    <Fact>
    Public Sub AClonedPointKeepsItsStyleAndSize()
        ' Each clone must keep the subtype's own style and size. DirectCast throws if Clone
        ' returns a different type.
        Dim Pt As New GK_Point With {.PointStyle = Structures.PointStyleEnum.Triangle, .PointSize = 4}
        Pt.Vertices = {New Structures.PointZ With {.X = 500000, .Y = 4000000}}
        Dim Copy As GK_Point = DirectCast(Pt.Clone, GK_Point)
        Assert.Equal(Structures.PointStyleEnum.Triangle, Copy.PointStyle)
        Assert.Equal(4.0F, Copy.PointSize)
        Dim PtZ As New GK_PointZ With {.PointStyle = Structures.PointStyleEnum.CrossHair, .PointSize = 6}
        PtZ.Vertices = {New Structures.PointZ With {.X = 500000, .Y = 4000000}}
        Dim CopyZ As GK_PointZ = DirectCast(PtZ.Clone, GK_PointZ)
        Assert.Equal(Structures.PointStyleEnum.CrossHair, CopyZ.PointStyle)
        Assert.Equal(6.0F, CopyZ.PointSize)
    End Sub
#End Region

#Region "Raster display"
    <Fact>
    Public Sub RasterEqualizeSpreadsTheImageBandsOverTheFullRange()
        ' A dull image, grey levels 100 to 103.
        Dim Bmp As String = MakeImage("photo.bmp", {100, 101, 102, 103})
        ' The image is loaded together with the .bpw world file that MakeImage writes beside it.
        Map.LoadGeoBMP(Bmp)
        Dim Ras As GK_RasterLayer = Map.GetAccessToRaster(Bmp)

        ' Four grey levels spread evenly over 0 to 255 give 100 → 0, 101 → about 85 (255 / 3) and
        ' 103 → 255. With MakeImage's layout, (0, 0) holds 100, (1, 0) holds 101 and (1, 1) holds
        ' 103. The pixels are grey, so reading R, G or B is equivalent. The range 80 to 90 allows
        ' for rounding.
        Map.RasterEqualize(Bmp)

        Assert.Equal(0, Ras.emBitmap.GetPixel(0, 0).R)
        Assert.Equal(255, Ras.emBitmap.GetPixel(1, 1).G)
        Assert.InRange(CInt(Ras.emBitmap.GetPixel(1, 0).B), 80, 90)
        ' Changing the image in memory marks the raster layer dirty.
        Assert.True(Ras.IsDirty)
    End Sub

    ' A 2 x 2 24-bit image with 10 m cells, upper left corner (500000, 4000020), and its world file.
    Private Function MakeImage(ByVal Name As String, ByVal Levels As Integer()) As String
        Dim Bmp As String = TempFile(Name)
        Using Img As New Bitmap(2, 2, PixelFormat.Format24bppRgb)
            For i As Integer = 0 To 3
                ' i Mod 2 is the column and i \ 2 the row, so Levels are given in reading order:
                ' top row first, then bottom row.
                Img.SetPixel(i Mod 2, i \ 2, Color.FromArgb(Levels(i), Levels(i), Levels(i)))
            Next
            Img.Save(Bmp, ImageFormat.Bmp)
        End Using
        ' The world-file lines are: x cell size, two rotation terms, negative y cell size (rows
        ' run south), then the easting and northing of the upper-left cell's centre. That centre
        ' is half a cell (5 m) in from the corner, so the corner is (500000, 4000020).
        File.WriteAllLines(Path.ChangeExtension(Bmp, ".bpw"), {"10", "0", "0", "-10", "500005", "4000015"})
        Return Bmp
    End Function

    <Fact>
    Public Sub TheRasterAttributesDialogMovesTheImageByACellAndRewritesItsWorldFile()
        Dim Bmp As String = MakeImage("photo.bmp", {10, 20, 30, 40})
        Map.LoadGeoBMP(Bmp)
        Dim Ras As GK_RasterLayer = Map.GetAccessToRaster(Bmp)
        Dim Before As Double = Ras.UpperLeftX

        ' This call returns while its dialog is still open, so the test finds the dialog in
        ' OpenForms, clicks the move-right button and closes it.
        Map.SetRasterAttributes(Bmp)
        Dim Dlg As Form = Application.OpenForms.OfType(Of DialogRasterAtts).Single
        Find(Of Button)(Dlg, "btnMoveRight").PerformClick()
        Dlg.Close()

        ' One cell is 10 m, so moving right by a cell adds 10 to the easting in memory and in the
        ' rewritten world file.
        Assert.Equal(Before + 10, Ras.UpperLeftX, 6)
        Dim Wfs As New WorldFileSubs
        Dim N, E, XRes, YRes, MinV, MaxV As Double, Units As String = Nothing, Dec As Integer
        ' ReadWorldFile fills the variables passed to it by reference. E holds the easting read
        ' back from the file.
        Wfs.ReadWorldFile(Wfs.GetWorldFileName(Bmp), N, E, XRes, YRes, MinV, MaxV, Units, Dec)
        Assert.Equal(Before + 10, E, 6)
        Assert.Equal(10.0, XRes, 6)
    End Sub

    <Fact>
    Public Sub PointsAreMovedAlongTheirHeadingColumnByTheOffsetDistance()
        Dim Name As String = TempFile("samples.shp")
        ' The Heading column is added after the rows exist, so each row's value is set afterwards.
        ' 90 means east and 0 means north.
        Dim Layer As GK_DrawingLayer = AddPointLayer(Name, {{500000, 4000000, 0}, {500100, 4000000, 0}})
        Layer.LayerDataTable.Columns.Add("Heading", GetType(Double))
        Layer.LayerDataTable.Rows(0)("Heading") = 90.0
        Layer.LayerDataTable.Rows(1)("Heading") = 0.0
        WhenShown(Of DialogPointOffsetByHead)(Sub(d)
                                                  Find(Of ComboBox)(d, "cboDBFields").Text = "Heading"
                                                  Find(Of CheckBox)(d, "chkCalcfromData").Checked = False
                                                  Find(Of NumericUpDown)(d, "nudOffsetDist").Value = 100
                                                  Find(Of Button)(d, "btnApplyOffset").PerformClick()
                                              End Sub)

        Map.AdjustPointOffsetByHeading(Name)

        ' 100 ft = 30.48 m: the first point east, the second north.
        Assert.InRange(Layer(0).Vertices(0).X, 500030.2, 500030.8)
        Assert.InRange(Layer(0).Vertices(0).Y, 3999999.7, 4000000.3)
        Assert.InRange(Layer(1).Vertices(0).Y, 4000030.2, 4000030.8)
        Assert.InRange(Layer(1).Vertices(0).X, 500099.7, 500100.3)
        Assert.True(Layer.IsDirty)
    End Sub
#End Region

#Region "Dialog jobs"
    <Fact>
    Public Sub LANDRAINExportFromTheDataTreeGivesEachPointItsOffsetFromTheBasePoint()
        Dim Tree As New ucDataTree With {.Dock = DockStyle.Left}
        Host.Controls.Add(Tree)
        ' The tree is placed on the form and pointed at Map, so its menu jobs act on this map.
        Tree.DestMapControl = Map
        Dim Name As String = TempFile("survey.shp")
        ' The first point is the base. The second lies 100 m north of it at elevation 101.25, the
        ' third 100 m east at 99.5.
        AddPointLayer(Name, {{500000, 4000000, 100.0}, {500000, 4000100, 101.25}, {500100, 4000000, 99.5}})
        Map.UpdateSelectedObjects(Name, 0, 0)
        ' The tree job works on the selected objects of the active layer, which is held in shared
        ' CommonFunctions state.
        CommonFunctions.mActiveLayer = Name
        Dim Out As String = TempFile("survey-base.txt")
        WhenShown(Of frmLANDRAIN)(Sub(d)
                                      Find(Of TextBox)(d, "txtFalseNorthing").Text = "1000"
                                      Find(Of TextBox)(d, "txtFalseEasting").Text = "2000"
                                      Find(Of TextBox)(d, "txtFalseElevation").Text = "500"
                                      Find(Of CheckBox)(d, "chkLANDDRAIN").Checked = True
                                      Find(Of TextBox)(d, "txtFileName").Text = Out
                                      Find(Of Button)(d, "OK_Button").PerformClick()
                                  End Sub)

        MenuItem(Tree, "ExportPointFileToLocalProjectionToolStripMenuItem").PerformClick()

        ' Northing, easting (feet from the base point on the local plane), elevation from the base
        ' point's plus the false elevation, point type; 100 m is 328.2 ft on the ground here.
        Dim Lines As String()() = File.ReadAllLines(Out).Select(Function(L) L.Split(vbTab(0))).ToArray
        ' The base point takes exactly the false northing, easting and elevation.
        Assert.Equal({"1000", "2000", "500", "TP"}, Lines(0))
        ' The second point is 100 m north: northing 1000 + about 328.2 = 1328.2, easting unchanged
        ' at 2000, and elevation 101.25 − 100 + 500 = 501.25, written as text.
        Assert.InRange(CDbl(Lines(1)(0)), 1328, 1328.4)
        Assert.InRange(CDbl(Lines(1)(1)), 1999.9, 2000.1)
        Assert.Equal("501.25", Lines(1)(2))
        ' The third point is 100 m east: easting 2000 + about 328.2 = 2328.2, northing unchanged
        ' at 1000.
        Assert.InRange(CDbl(Lines(2)(0)), 999.9, 1000.1)
        Assert.InRange(CDbl(Lines(2)(1)), 2328, 2328.4)
    End Sub

    <Fact>
    Public Sub BufferFromTheDataTreeWritesABufferPolygonShapefile()
        Dim Tree As New ucDataTree With {.Dock = DockStyle.Left}
        Host.Controls.Add(Tree)
        Tree.DestMapControl = Map
        ' Named as the data tree names its files: folder, backslash, file.
        Dim Name As String = TempFolder & "\pivot.shp"
        AddSquareLayer(Name, 500000, 4000000, 100, Color.Green)
        Map.UpdateSelectedObjects(Name, 0, 0)
        CommonFunctions.mActiveLayer = Name
        WhenShown(Of DialogBufferSettings)(Sub(d)
                                               Find(Of TextBox)(d, "txtBufferDistance").Text = "20"
                                               Find(Of Button)(d, "OK_Button").PerformClick()
                                           End Sub)

        MenuItem(Tree, "BufferSelectedPolygonsToolStripMenuItem").PerformClick()

        ' The output is written beside the source, with -BufferPoly added to its base name.
        Dim Out As String = TempFolder & "\pivot-BufferPoly.shp"
        Assert.True(File.Exists(Out))
        Dim Buffer As GK_DrawingLayer = Map.GetAccessToDrawing(Out)
        Assert.Equal(1, Buffer.Count)
        Dim Ext As Extents = Buffer.LayerExtents
        ' The 100 m square with its corner at (500000, 4000000), grown by 20 m, reaches 499980 on
        ' the west and 3999980 on the south.
        Assert.InRange(Ext.UpperLeftX, 499979.9, 499980.1)
        Assert.InRange(Ext.LowerRightY, 3999979.9, 3999980.1)
        ' Area = square 10000 + four 100 × 20 side strips 8000 + four corner pieces. The corner
        ' pieces together make at most a circle of radius 20 (π × 400 ≈ 1256.6). A polygon
        ' approximation of the corners falls below that, and the lower bound of 3 × 400 = 1200
        ' allows for coarse arcs. The total therefore lies between 19200 and about 19256.6.
        Assert.InRange(CType(Buffer(0), GK_Polygon).Area, 100 * 100 + 4 * 100 * 20 + 3.0 * 400, 100 * 100 + 4 * 100 * 20 + Math.PI * 400)
    End Sub

    <Fact>
    Public Sub UploadingABoundaryNamesItByTheFieldFolderCutToThirtyCharacters()
        Dim Tree As New ucDataTree With {.Dock = DockStyle.Left}
        Host.Controls.Add(Tree)
        Tree.DestMapControl = Map
        Dim Name As String = TempFolder & "\pivot.shp"
        AddSquareLayer(Name, 500000, 4000000, 100, Color.Green)
        Map.UpdateSelectedObjects(Name, 0, 0)
        CommonFunctions.mActiveLayer = Name
        CommonFunctions.mGrowerFolder = TempFolder & "\Grower\"
        CommonFunctions.mFarmFolder = TempFolder & "\Grower\Farm\"
        ' The last folder name is 35 characters long, which is longer than the 30 the name is cut
        ' to.
        CommonFunctions.mFieldFolder = TempFolder & "\Grower\Farm\North Pivot By The Old Windmill Road\"
        Dim Uploaded As String = Nothing
        ' The handler keeps only the shapefile path the event passes. The other arguments are
        ' ignored.
        AddHandler Tree.OpenAgriImagis, Sub(Client, Grower, Farm, Field, SHPFile, OutPath) Uploaded = SHPFile

        MenuItem(Tree, "UploadBoundarytoAgriImaGISToolStripMenuItem").PerformClick()

        Assert.Equal(TempFolder & "\pivot-Satshot.shp", Uploaded)
        ' The first 30 characters of the field folder name end at "Windmil". The name is stored in
        ' AINAME of the uploaded layer's first row.
        Assert.Equal("North Pivot By The Old Windmil", Map.GetAccessToDrawing(Uploaded).LayerDataTable.Rows(0)("AINAME"))
    End Sub

    <Fact>
    Public Sub ExtractingABasemapBandWithNoBasemapLoadedLeavesTheMapAsItWas()
        Dim Tree As New ucDataTree With {.Dock = DockStyle.Left}
        Host.Controls.Add(Tree)
        Tree.DestMapControl = Map

        ' With no raster loaded, running the job must leave the raster list empty.
        MenuItem(Tree, "NRGTifWithNIRBandToolStripMenuItem").PerformClick()

        Assert.Empty(Map.GetDisplayRasterList())
    End Sub

    ' A menu item of the data tree, reached by its name, as the tree holds it.
    Private Shared Function MenuItem(ByVal Tree As ucDataTree, ByVal Name As String) As ToolStripMenuItem
        ' Both NonPublic and Public flags are passed, so the member is found whatever its access
        ' level.
        Return CType(GetType(ucDataTree).GetProperty(Name, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public).GetValue(Tree), ToolStripMenuItem)
    End Function

    <Fact>
    Public Sub ContourPolygonsFromTheDataTreeOutlineTheRasterClasses()
        Dim AppFolder As String = AppDomain.CurrentDomain.BaseDirectory
        ' GDAL is configured from the test's output folder, and palettes are read from its Color
        ' Tables subfolder.
        GK_GDAL.GdalHelper.Configure(AppFolder)
        Map.PalettePath = Path.Combine(AppFolder, "Color Tables")
        Dim Tree As New ucDataTree With {.Dock = DockStyle.Left}
        Host.Controls.Add(Tree)
        Tree.DestMapControl = Map
        ' A 10 x 10 grid of 10 m cells, low (10) in its west half and high (90) in its east half.
        Dim Name As String = TempFolder & "\elev.asc"
        ' The header describes a 10 × 10 grid with its lower-left corner at (500000, 4000000) and
        ' 10 m cells, so it reaches 500100 and 4000100.
        Dim Grid As New System.Text.StringBuilder("ncols 10" & vbLf & "nrows 10" & vbLf & "xllcorner 500000" & vbLf & "yllcorner 4000000" & vbLf & "cellsize 10" & vbLf & "NODATA_value -9999" & vbLf)
        Grid.Append(Space(150) & vbLf)
        For Row As Integer = 0 To 9
            ' Columns 0 to 4 hold 10 and columns 5 to 9 hold 90, the same in every row, so the
            ' grid has just two classes.
            Grid.AppendLine(String.Join(" ", Enumerable.Range(0, 10).Select(Function(Col) If(Col < 5, "10", "90"))))
        Next
        File.WriteAllText(Name, Grid.ToString)
        Assert.True(Map.LoadESRI_ASCIIGrid(Name))
        CommonFunctions.mActiveLayer = Name
        WhenShown(Of DialogGenContours)(Sub(d)
                                            Find(Of RadioButton)(d, "radMax").Checked = True
                                            Find(Of Button)(d, "OK_Button").PerformClick()
                                        End Sub)

        MenuItem(Tree, "CreateContourPolygonsToolStripMenuItem").PerformClick()

        ' The contour shapefile takes the grid's path and base name with a .shp extension.
        Dim Shp As String = Path.ChangeExtension(Name, ".shp")
        Assert.True(File.Exists(Shp))
        Dim Contours As GK_DrawingLayer = Map.GetAccessToDrawing(Shp)
        Assert.NotNull(Contours)
        ' The distinct elev values across all rows must be exactly the grid's two classes.
        Dim Values As Double() = Contours.LayerDataTable.Rows.Cast(Of DataRow).Select(Function(R) CDbl(R("elev"))).Distinct.OrderBy(Function(V) V).ToArray
        Assert.Equal({10.0, 90.0}, Values)
        ' The decimated grid was only a step.
        Assert.Empty(Map.GetDataRasterList.Where(Function(L) L.EndsWith("-Dec.grd")))
    End Sub

    <Fact>
    Public Sub AGeoTiffInLatLonIsReprojectedToTheMapZoneOnLoad()
        Dim AppFolder As String = AppDomain.CurrentDomain.BaseDirectory
        GK_GDAL.GdalHelper.Configure(AppFolder)
        ' A 10 x 10 grid of 0.001 degree cells at 99 W, 36 N.
        Dim Asc As String = TempFile("ll.asc")
        ' With 10 cells of 0.001°, the grid spans −99.005 to −98.995, centred on 99 W, and 36.000
        ' to 36.010 N.
        Dim Grid As New System.Text.StringBuilder("ncols 10" & vbLf & "nrows 10" & vbLf & "xllcorner -99.005" & vbLf & "yllcorner 36" & vbLf & "cellsize 0.001" & vbLf)
        For Row As Integer = 0 To 9
            ' Cell values are Row × 10 + Col, from 0 to 99, so they fit the Byte type requested
            ' below.
            Grid.AppendLine(String.Join(" ", Enumerable.Range(0, 10).Select(Function(Col) CStr(Row * 10 + Col))))
        Next
        File.WriteAllText(Asc, Grid.ToString)
        Dim Tif As String = TempFile("ll.tif")
        ' gdal_translate writes a GeoTIFF and -a_srs EPSG:4326 tags it as WGS 84 latitude and
        ' longitude.
        RunGdal("gdal_translate", "-q -of GTiff -ot Byte -a_srs EPSG:4326 """ & Asc & """ """ & Tif & """")
        WhenShown(Of DialogReProjectRaster)(Sub(d)
                                                ' The dialog asks for 10 m output cells, which the
                                                ' resolution assertion checks.
                                                Find(Of TextBox)(d, "txtResolution").Text = "10"
                                                Find(Of Button)(d, "OK_Button").PerformClick()
                                            End Sub)

        Map.LoadGeoTIFWithGDAL(Tif)

        ' The output name carries 32614, the EPSG code of WGS 84 UTM zone 14 north.
        Dim Out As String = TempFile("ll_32614.tif")
        Assert.True(File.Exists(Out))
        Dim Ras As GK_RasterLayer = Map.GetAccessToRaster(Out)
        Assert.NotNull(Ras)
        ' 99 W is the zone's central meridian (easting 500000); 36 N lies near northing 3984000.
        Assert.InRange(Ras.UpperLeftX, 499400, 499600)
        Assert.InRange(Ras.UpperLeftY, 3985000, 3985200)
        Assert.Equal(10.0, Ras.XResolution, 3)
    End Sub

    <Fact>
    Public Sub ACSVTickedInTheDataTreeLoadsItsPointsFromTheChosenXYZColumns()
        Dim Csv As String = TempFile("samples.csv")
        File.WriteAllLines(Csv, {"Name,East,North,Yield", "a,500000.5,4000000.5,180", "b,500100.5,4000050.5,210"})
        Dim Tree As New ucDataTree With {.Dock = DockStyle.Left}
        Host.Controls.Add(Tree)
        Tree.DestMapControl = Map
        ' Pointing the tree at the temp folder lists the CSV as a node.
        Tree.TreeStartPath = TempFolder
        Tree.LoadTreeView(TempFolder)
        WhenShown(Of DialogCSVSetup)(Sub(d)
                                         Find(Of ComboBox)(d, "cboXColumn").SelectedItem = "East"
                                         Find(Of ComboBox)(d, "cboYColumn").SelectedItem = "North"
                                         Find(Of ComboBox)(d, "cboZColumn").SelectedItem = "Yield"
                                         Find(Of Button)(d, "OK_Button").PerformClick()
                                     End Sub)

        Dim View As TreeView = Find(Of TreeView)(Tree, "TreeView1")
        ' Checking the node is what starts the load, which opens the CSV dialog answered above.
        View.Nodes.Cast(Of TreeNode).Single(Function(N) N.Text = "samples.csv").Checked = True

        ' Single requires that exactly one layer was loaded.
        Dim Layer As GK_DrawingLayer = Map.GetAccessToDrawing(Map.GetDrawingLayerList.Single)
        Assert.Equal(2, Layer.Count)
        Assert.Equal(500100.5, Layer(1).Vertices(0).X, 3)
        Assert.Equal(4000050.5, Layer(1).Vertices(0).Y, 3)
        Assert.Equal(210.0, CDbl(Layer.LayerDataTable.Rows(1)("Yield")))
        Dim Vaf As New DrawingAttributes
        ' The chosen columns are saved beside the CSV, in a file with the .GKT_VAF extension.
        Vaf.GetFromFile(Path.ChangeExtension(Csv, ".GKT_VAF"))
        Assert.Equal({"East", "North", "Yield"}, {Vaf.XCoordField, Vaf.YCoordField, Vaf.ThematicColumn})
    End Sub

    <Fact>
    Public Sub SavingTheSelectionToANewLayerLeavesTheSourceLayerAsItWas()
        Dim Name As String = TempFile("wells.shp")
        ' Six points. Only indices 2 and 4 (eastings 500200 and 500400) lie at northing 4000100;
        ' the rest lie at 4000000.
        Dim Layer As GK_DrawingLayer = AddPointLayer(Name, {{500000, 4000000, 1}, {500100, 4000000, 2}, {500200, 4000100, 3}, {500300, 4000000, 4}, {500400, 4000100, 5}, {500500, 4000000, 6}})
        Layer.LayerDataTable.Columns.Add("GKT_IDX", GetType(Integer))
        Map.ScaleToExtents()
        ' The square spans 499950 to 500550 in easting and 4000050 to 4000650 in northing, so it
        ' encloses only the two points at 4000100.
        Map.SelectObjectInPolygon(Name, New GK_Polygon With {.Vertices = Square(499950, 4000050, 600)})
        Dim Out As String = TempFile("wells-north.shp")

        Assert.True(Map.SaveSelectedObjectsToNewSHP(Out))

        ' Saving must leave the source objects' indices 0 to 5 unchanged.
        Assert.Equal({0, 1, 2, 3, 4, 5}, Layer.Cast(Of GK_DrawingObject).Select(Function(O) O.Index).ToArray)
        Dim Saved As GK_DrawingLayer = Map.GetAccessToDrawing(Out)
        Assert.Equal({500200.0, 500400.0}, Saved.Cast(Of GK_DrawingObject).Select(Function(O) O.Vertices(0).X).ToArray)
        ' Inverting must leave five of the six selected, so exactly one object is selected before
        ' the inversion.
        Map.UpdateSelectedObjects(Name, 0, 0)
        CommonFunctions.mActiveLayer = Name
        Map.InvertSelectedObjects()
        Assert.Equal(5, Map.GetSelectedObjectIdsInLayer(Name).Count)
    End Sub

    <Fact>
    Public Sub MergingTheVisibleLayersKeepsTheHiddenOnes()
        Dim Names As String() = {TempFile("a.shp"), TempFile("b.shp"), TempFile("hidden.shp")}
        For i As Integer = 0 To 2
            ' Layer i lies at easting 500000 + 100i and holds two points, both with elevation i.
            AddPointLayer(Names(i), {{500000 + i * 100, 4000000, i}, {500000 + i * 100, 4000100, i}})
            ' As in the layer test, the layers are marked saved, so there is nothing to ask when
            ' the merge removes them.
            Map.GetAccessToDrawing(Names(i)).IsDirty = False
        Next
        Map.GetAccessToDrawing(Names(2)).Visible = False
        Dim Out As String = TempFile("merged.shp")

        Map.MergeAllVisibleIdenticalSHPS(Out)

        ' The two visible layers are removed and replaced by the merged layer, which holds their 2
        ' + 2 = 4 points. The hidden layer stays in place.
        Assert.Equal({Names(2), Out}, Map.GetDrawingLayerList.ToArray)
        Assert.Equal(4, Map.GetAccessToDrawing(Out).Count)
        ' The first layer of the list alone visible.
        Map.GetAccessToDrawing(Names(2)).Visible = True
        Map.GetAccessToDrawing(Out).Visible = False
        Map.MergeAllVisibleIdenticalSHPS(TempFile("merged2.shp"))
        Assert.Equal({Out, TempFile("merged2.shp")}, Map.GetDrawingLayerList.ToArray)
    End Sub

    <Fact>
    Public Sub MergingPointsIntoAPointZLayerCopiesTheirTextColumns()
        Dim Source As GK_DrawingLayer = AddPointLayer("levels", {{500000, 4000000, 7}, {500100, 4000000, 8}})
        Source.LayerDataTable.Columns.Add("Site", GetType(String))
        Source.LayerDataTable.Rows(1)("Site") = "North bank"
        Dim Out As String = TempFile("merged.shp")

        Map.MergePointSHPFilesToPointZSHP(Out, "levels", "X", "Y", "Elev", 0, True, False, False, "", "", "", "", 0, False, False, False, 1)

        Dim Rows As DataRowCollection = Map.GetAccessToDrawing(Out).LayerDataTable.Rows
        Assert.Equal({7.0, 8.0}, Rows.Cast(Of DataRow).Select(Function(R) CDbl(R("Elev"))).ToArray)
        ' DataTable looks up column names without regard to case when no two columns differ only
        ' in case, so "SITE" finds the copied column whatever case it was given.
        Assert.Equal("North bank", Rows(1)("SITE"))
    End Sub

    <Fact>
    Public Sub SwathPolygonsConvertToPointsWithAndWithoutAZColumn()
        Dim Name As String = TempFile("swaths.shp")
        Map.AddDrawingLayer(Name)
        Dim Layer As GK_DrawingLayer = Map.GetAccessToDrawing(Name)
        For Each C As String In {"X", "Y", "Z"}
            Layer.LayerDataTable.Columns.Add(C, GetType(Double))
        Next
        For i As Integer = 0 To 19
            ' Twenty adjacent 10 m squares run east along the same northing.
            Map.AddPolygon(Name, Square(500000 + i * 10, 4000000, 10), Color.Black, Color.Green, 1)
        Next

        Map.ConvertSwathPolygonsToSHPPointLayer(Name, TempFile("points.shp"), "X", "Y", "Z", True, True)
        ' IsDirty is reset between the two runs, so the assertion applies only to the run without
        ' a Z column.
        Layer.IsDirty = False
        Map.ConvertSwathPolygonsToSHPPointLayer(Name, TempFile("points.shp"), "X", "Y", "", True, False)

        Assert.True(Layer.IsDirty)
    End Sub

    <Fact>
    Public Sub TheNewLayerDialogWritesAndLoadsAPolygonShapefileInAFreshSettingsFolder()
        ' The settings folder is a path that does not exist yet.
        Map.SettingsFolder = TempFile("settings")
        CommonFunctions.mFieldFolder = TempFolder
        WhenShown(Of DialogCreateNewSHP)(Sub(d)
                                             Find(Of TextBox)(d, "txtNewLayerName").Text = "zones"
                                             Find(Of RadioButton)(d, "radArea").Checked = True
                                             ' The field is added straight through the dialog's
                                             ' AddField before the create button is clicked.
                                             d.AddField("Yield", dbaseDataTypes.xNumeric, 10, 2)
                                             Find(Of Button)(d, "btnCreateLayer").PerformClick()
                                         End Sub)

        Map.UI_CreateNewSHPFile()

        Dim Layer As GK_DrawingLayer = Map.GetAccessToDrawing(Map.GetDrawingLayerList.Single)
        Assert.True(File.Exists(TempFile("zones.SHP")))
        Assert.Equal(Structures.DrawObjectType.Polygon, Map.GetSHPType(TempFile("zones.SHP")))
        ' Also while another reader holds the file open for reading only.
        Using Other As New FileStream(TempFile("zones.SHP"), FileMode.Open, FileAccess.Read, FileShare.Read)
            Assert.Equal(Structures.DrawObjectType.Polygon, Map.GetSHPType(TempFile("zones.SHP")))
        End Using
        Assert.True(Layer.LayerDataTable.Columns.Contains("Yield"))
    End Sub

    <Fact>
    Public Sub APolyPolygonTakesItsPenAndFillAndExplodesInANewLayer()
        Map.AreaMeasure = UOM.AreaMeasureUnit.SquareMeters
        Map.AddDrawingLayer("parts")
        ' Two clockwise rings, 300 m and 100 m squares.
        Dim Rings As Structures.PointZ() = Square(500000, 4000000, 300).Reverse.Concat(Square(500400, 4000000, 100).Reverse).ToArray
        Dim Idx As Integer = Map.AddPolyPolygon("parts", Rings, New Pen(Color.Blue, 3), True, Color.Green, Color.White)
        Dim Layer As GK_DrawingLayer = Map.GetAccessToDrawing("parts")
        Dim Parts As GK_PolyPolygon = CType(Layer(Idx), GK_PolyPolygon)
        ' These are the ring start offsets within Rings: the first ring at 0 and the second at 5.
        Parts.NumPointsPerPoly = {0, 5}
        Layer.LayerDataTable.Rows.Add()
        Map.ScaleToExtents()
        Map.DrawMap()
        Assert.Equal({Color.Blue.ToArgb, Color.Green.ToArgb}, {Parts.LineColor.ToArgb, Parts.FillColor.ToArgb})
        Assert.Equal(3.0F, Parts.PenWidth)
        ' The inside of the larger ring is drawn in the fill colour.
        Assert.Equal(Color.Green.ToArgb, PixelAt(500150, 4000150).ToArgb)

        Map.UpdateSelectedObjects("parts", 0, 0)
        ' Exploding replaces the selected object with its two rings as separate polygons in the
        ' same layer, each with its own row.
        Assert.True(Map.ExplodePolyPolygonToSameLayer())

        Assert.Equal(2, Layer.Count)
        Assert.All(Layer.Cast(Of GK_DrawingObject), Sub(O) Assert.Equal(Structures.DrawObjectType.Polygon, O.ObjType))
        ' The areas are 300² = 90000 and 100² = 10000, in the square metres set at the start.
        Assert.Equal({90000.0, 10000.0}, Layer.LayerDataTable.Rows.Cast(Of DataRow).Select(Function(R) CDbl(R("GKT_Area"))).ToArray)
    End Sub
#End Region

#Region "GPS"
    <Fact>
    Public Sub TheBoomLiesAcrossTheHeading()
        ' The two points frame the view around the receiver position at (500000, 4000000).
        AddPointLayer("points", {{499900, 3999900, 0}, {500100, 4000100, 0}})
        Map.ScaleToExtents()
        Map.DrawMap()
        Map.DrawBoomsWithGPSCursor = True
        Map.BoomWidthsFeet = {400}
        Dim Fix As New MapDisplayControl.PositionObject With {.GPSEasting = 500000, .GPSNorthing = 4000000, .Heading = 90,
                                                              .PositionMeetsQualityCriteria = True, .GoodGPS = True}
        ' ConvertUTMtoGEO converts the two variables in place. They go in as easting and northing
        ' and come out as longitude and latitude for the fix.
        Dim Lon As Double = 500000, Lat As Double = 4000000
        CommonFunctions.ConvertUTMtoGEO(Lon, Lat, 14)
        Fix.GPSLon = Lon : Fix.GPSLat = Lat

        ' The assertions read the map image straight after this assignment, so setting Position
        ' must draw the cursor and its boom.
        Map.Position = Fix

        ' Heading east: the 400 ft boom runs 61 m north and south of the receiver.
        Assert.Equal(Color.Red.ToArgb, PixelAt(500000, 4000040).ToArgb)
        Assert.Equal(Color.Red.ToArgb, PixelAt(500000, 3999960).ToArgb)
        ' 40 m east lies along the heading rather than across it, so it is off the boom.
        Assert.NotEqual(Color.Red.ToArgb, PixelAt(500040, 4000000).ToArgb)
    End Sub
#End Region

End Class
