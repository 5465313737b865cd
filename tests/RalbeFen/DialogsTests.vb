Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports Xunit
Imports RalbeFen

''' <summary>
''' RalbeFen's dialogs, each run by its caller as the program runs it where the caller exists in RalbeFen. A modal
''' dialog is answered from Application.Idle, as a user would: fill its fields, press its button. Coordinates are
''' UTM zone 14 metres; the maps are never scaled, so no test passes the licence check.
''' </summary>
<Collection("RalbeFen dialogs")>
Public Class DialogsTests
    Implements IDisposable

    ''' <summary>
    ''' Value that marks a cell with no data: MakeSurface writes it as -9999, the grid's
    ''' NODATA_value, and the math test expects such a cell to come back with this same value.
    ''' </summary>
    Private Const NullCell As Single = 1.70141E+38F
    ''' <summary>
    ''' Each instance gets its own folder under the temp path, named with a fresh GUID in "N" form
    ''' (32 hex digits, no dashes), so the files of one test never meet another's.
    ''' </summary>
    Private ReadOnly TempFolder As String = Path.Combine(Path.GetTempPath(), "DialogsTests_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' xUnit makes a new instance for every test, so this runs before each one and resets the zone
    ''' and unit converter shared through CommonFunctions; the Collection attribute keeps these
    ''' tests from running alongside others in the same collection on that shared state.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(TempFolder)
        CommonFunctions.mUTMZone = 14
        CommonFunctions.UOMConvert = New UOM
    End Sub

    ''' <summary>
    ''' Drops any idle handler an export answer left registered, so it cannot fire into a later
    ''' test; the delete swallows only IOException, so a file still held open leaves the folder
    ''' behind without failing the test, while any other exception still does.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If IdleHandler IsNot Nothing Then RemoveHandler Application.Idle, IdleHandler
        Try
            Directory.Delete(TempFolder, True)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>
    ''' Every file a test writes goes through here into the instance's folder, which Dispose
    ''' removes.
    ''' </summary>
    Private Function TempFile(ByVal Name As String) As String
        Return Path.Combine(TempFolder, Name)
    End Function

    ' A data surface of Values (column, line) with its upper left corner at (500000, 4000040) and 10 m cells, read as
    ' the tree reads an ESRI ASCII grid (NullCell is written as no data). The reader takes the header from the first
    ' 141 characters, so the first data line is padded past them.
    Private Function MakeSurface(ByVal Name As String, ByVal Values(,) As Single) As GK_RasterLayer
        ' Values is indexed (column, line), so dimension 0 is the column count: {{1, 2}, {3,
        ' NullCell}} is two columns of two lines, with Values(0, 1) = 2 and Values(1, 0) = 3.
        Dim Cols As Integer = Values.GetLength(0), Lines As Integer = Values.GetLength(1)
        Dim Asc As New System.Text.StringBuilder
        ' The header names the lower left corner, so yllcorner is moved down by the grid's height:
        ' two lines of 10 m give 4000040 - 20 = 4000020, which keeps the upper edge at 4000040
        ' whatever the size.
        Asc.Append("ncols " & Cols & vbLf & "nrows " & Lines & vbLf & "xllcorner 500000" & vbLf & "yllcorner " & (4000040 - Lines * 10) & vbLf & "cellsize 10" & vbLf & "NODATA_value -9999" & vbLf)
        ' 150 spaces leave a margin past the 141 characters the reader takes for the header, so no
        ' value of the first line falls inside them.
        Asc.Append(Space(150))
        ' Lines are written top first, each listing its columns in order; for {{1, 2}, {3,
        ' NullCell}} the text is "1 3" and then "2 -9999".
        For Line As Integer = 0 To Lines - 1
            For Col As Integer = 0 To Cols - 1
                ' The invariant culture keeps the decimal point a dot whatever the machine's
                ' culture, so values such as 2.5 are written the same everywhere.
                Asc.Append(If(Values(Col, Line) = NullCell, "-9999", Values(Col, Line).ToString(Globalization.CultureInfo.InvariantCulture)) & " ")
            Next
            Asc.Append(vbLf)
        Next
        Dim AscFile As String = TempFile(Name)
        File.WriteAllText(AscFile, Asc.ToString())
        ' The layer comes from the same reader that opens a grid from disk, so the surface takes
        ' the normal load path.
        Return (New imgBILSupport).Read_ESRI_ASCIIGridToRaster(AscFile)
    End Function

    ''' <summary>
    ''' (X, Y) is the upper left corner, and the ring runs east, south, west and back, repeating its
    ''' first vertex to close; Box(500000, 4000040, 10, 20, 0) spans eastings 500000 to 500010 and
    ''' northings 4000020 to 4000040.
    ''' </summary>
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
        ' Extents are computed only after the vertices and the type are set, so they come from the
        ' finished ring.
        Poly.CalcDrawingObjectExtents()
        Return Poly
    End Function

    <Fact>
    Public Sub RemovingAnUnsavedLayer_AsksWithItsName_AndNoDropsIt()
        Dim Map As New MapDisplayControl
        Dim Layer As New GK_DrawingLayer(TempFile("rows.shp"))
        Layer.LayerDataTable = New DataTable
        Map.AddDrawingLayer(Layer)
        ' The flag is set after AddDrawingLayer, so it is the state RemoveLayer finds when it asks
        ' about unsaved changes.
        Layer.IsDirty = True
        Dim Question As String = Nothing
        ' The answer is registered before RemoveLayer because the dialog is modal: RemoveLayer
        ' does not return until the Cancel press closes it, and the label is read while the dialog
        ' is still open.
        WhenShown(Of DialogNotSaved)(Sub(d)
                                         Question = Find(Of Label)(d, "LabelQuestion").Text
                                         Find(Of Button)(d, "Cancel_Button").PerformClick()
                                     End Sub)

        Map.RemoveLayer(Layer.LayerName)

        Assert.Contains("rows.shp", Question)
        ' Once the dialog is answered, looking the layer up by name on the map gives Nothing.
        Assert.Null(Map.GetAccessToDrawing(Layer.LayerName))
    End Sub

    <Fact>
    Public Sub RasterMath_AppliesTheChosenOperatorAndValue_AndLeavesNullCells()
        Dim Map As New MapDisplayControl
        ' A grid just loaded, as the tree loads it: nothing has read its histogram yet.
        Dim Ras As GK_RasterLayer = MakeSurface("n.asc", New Single(,) {{1, 2}, {3, NullCell}})
        Map.AddRasterLayer(Ras)
        ' Both operators run on the same raster, so Replace starts from the Multiply results;
        ' Replace sets every valued cell to 2.5, so its expected values do not depend on that
        ' order.
        For Each Op As Structures.MathOperator In {Structures.MathOperator.Multiply, Structures.MathOperator.Replace}
            WhenShown(Of DialogIntraLayerMath)(Sub(d)
                                                   ' The operator is chosen by index, which relies on
                                                   ' the combo listing its items in the order of the
                                                   ' MathOperator values.
                                                   Find(Of ComboBox)(d, "cboOperator").SelectedIndex = Op
                                                   Find(Of TextBox)(d, "txtValue").Text = "2.5"
                                                   Find(Of Button)(d, "OK_Button").PerformClick()
                                               End Sub)

            ' Blocks while the dialog is shown; the answer registered above fills it and presses
            ' OK.
            Map.UI_PerformMathOperationToRaster(Ras.LayerName)

            ' The chosen operator is also kept in the shared CommonFunctions.CurrentMathOp.
            Assert.Equal(Op, CommonFunctions.CurrentMathOp)
            ' With 2.5 as the value, Multiply turns 1, 2 and 3 into 2.5, 5 and 7.5, and Replace
            ' makes each of them 2.5.
            Dim Expected As Single() = If(Op = Structures.MathOperator.Multiply, {2.5F, 5.0F, 7.5F}, {2.5F, 2.5F, 2.5F})
            ' Cells are read as RasterVals(column, line), the order MakeSurface uses, so (0, 1) is
            ' the cell that held 2 and (1, 0) the one that held 3.
            Assert.Equal(Expected, New Single() {Ras.RasterVals(0, 0), Ras.RasterVals(0, 1), Ras.RasterVals(1, 0)})
            Assert.Equal(NullCell, Ras.RasterVals(1, 1))
            ' The range and the histogram follow the new values.
            Assert.Equal(CDbl(Expected.Max), Ras.HistogramData.MaxValue, 3)
        Next
    End Sub

    <Fact>
    Public Sub ColumnMath_FillsANewColumnFromAnExpression_AndRefusesABadOne()
        Dim Map As New MapDisplayControl
        Dim Layer As New GK_DrawingLayer(TempFile("soil.shp"))
        Layer.LayerDataTable = New DataTable
        Layer.LayerDataTable.Columns.Add("N", GetType(Double))
        Layer.LayerDataTable.Columns.Add("P", GetType(Integer))
        Layer.LayerDataTable.Rows.Add(10.0, 3)
        Layer.LayerDataTable.Rows.Add(4.5, 1)
        Map.AddDrawingLayer(Layer)
        ' Cleared after adding, so the final IsDirty check shows that applying the expression is
        ' what marked the layer changed.
        Layer.IsDirty = False
        ' The dialog is never shown: InitForm binds it to the layer by name, and ApplyExpression
        ' is called directly.
        Dim Dlg As New DialogColumnMath
        Dlg.InitForm(Layer.LayerName, Map)

        ' An empty string means success; with bracketed column names the rows give 10 * 2 + 3 = 23
        ' and 4.5 * 2 + 1 = 10.
        Assert.Equal("", Dlg.ApplyExpression("[N] * 2 + [P]", "NP"))
        ' A malformed expression returns a non-empty message instead of throwing, and the column
        ' count below shows that no BAD column is left behind.
        Assert.NotEqual("", Dlg.ApplyExpression("[N] *", "BAD"))

        ' The values are compared boxed, so the new column must hold Doubles: an Integer 23 would
        ' not equal the Double 23.0.
        Assert.Equal(New Object() {23.0, 10.0}, New Object() {Layer.LayerDataTable.Rows(0)("NP"), Layer.LayerDataTable.Rows(1)("NP")})
        ' N, P and NP: the three columns.
        Assert.Equal(3, Layer.LayerDataTable.Columns.Count)
        Assert.True(Layer.IsDirty)
    End Sub

    <Fact>
    Public Sub LayerList_ShowsImagesAndSurfacesEachInTheirOwnList()
        Dim Map As New MapDisplayControl
        Map.AddRasterLayer(MakeSurface("elev.asc", New Single(,) {{1, 2}, {3, 4}}))
        Dim Photo As GK_RasterLayer = MakeSurface("photo.asc", New Single(,) {{1, 2}, {3, 4}})
        ' With CanGetValue off, the layer is expected in the image list instead of the surface
        ' list; the two grids are otherwise alike.
        Photo.CanGetValue = False
        Map.AddRasterLayer(Photo)
        Dim Dlg As New DialogLayList
        Dlg.InitForm(Map)

        ' Layers are listed by name without the file extension, so "photo.asc" shows as "photo".
        Assert.Equal({"photo"}, Find(Of ListBox)(Dlg, "listMBRas").Items.Cast(Of String))
        Assert.Equal({"elev"}, Find(Of ListBox)(Dlg, "listDataRas").Items.Cast(Of String))
    End Sub

    ' A point layer on Map holding Values in its Yield column, which it is drawn by.
    Private Function YieldPoints(ByVal Map As MapDisplayControl, ByVal Values As IEnumerable(Of Integer)) As GK_DrawingLayer
        Dim Layer As New GK_DrawingLayer(TempFile("yield.shp"))
        Layer.LayerDataTable = New DataTable
        Layer.LayerDataTable.Columns.Add("Yield", GetType(Double))
        For Each V As Integer In Values
            ' Each point's Index is its position in the layer, which is also the row of its Yield
            ' value, so point i carries the i-th entry of Values.
            Dim Pt As New GK_Point With {.ObjType = Structures.DrawObjectType.Point, .Index = Layer.Count}
            ' Points step 1 m east along northing 4000000, so each one has its own location.
            Pt.Vertices = {New Structures.PointZ With {.X = 500000 + Layer.Count, .Y = 4000000}}
            Pt.CalcDrawingObjectExtents()
            Layer.Add(Pt)
            Layer.LayerDataTable.Rows.Add(V)
        Next
        Map.AddDrawingLayer(Layer)
        ' The attributes are written under the layer's name, and the tests read the saved ranges
        ' back with GetFromFile on that same name.
        Call New DrawingAttributes With {.DrawThematic = True, .ThematicColumn = "Yield"}.WriteToFile(Layer.LayerName)
        GreyPalette(TempFolder)
        Return Layer
    End Function

    <Fact>
    Public Sub ThematicDrawing_98PercentZones_SpanTheStretchNotTheFullRange()
        Dim Map As New MapDisplayControl
        ' Points valued 1 to 100: the stretch leaves out the lowest and the highest.
        Dim Layer As GK_DrawingLayer = YieldPoints(Map, Enumerable.Range(1, 100))
        Dim Dlg As New DialogThematicDrawing
        Dlg.SetInputLayer(Layer, Map)

        ' Four ranges over the central 98% of the Yield column, coloured from the named colour
        ' table.
        Dlg.Set98PercZones("Yield", 4, "grey.COL_TAB")

        Dim Ranges As Structures.ColorByValItemWin() = New DrawingAttributes().GetFromFile(Layer.LayerName).ThemeRanges
        ' With values 1 to 100, the first range starts at 2 and the fourth ends at 99, not at 1
        ' and 100.
        Assert.Equal({2.0, 99.0}, {Ranges(0).MinVal, Ranges(3).MaxVal})
    End Sub

    <Fact>
    Public Sub ThematicDrawing_KMeansOnEqualValues_GivesTheOneBreakItFinds()
        Dim Map As New MapDisplayControl
        Using Dlg As New DialogThematicDrawing
            Dlg.SetInputLayer(YieldPoints(Map, Enumerable.Repeat(5, 30)), Map)
            ' Shown first, so the radio button's change is handled as it is on screen.
            Dlg.Show()
            ' 19 clusters for the 20 ranges, all but one empty: ranges below and above 5.
            Find(Of RadioButton)(Dlg, "radNaturalBreaks").Checked = True
            ' Thirty points at 5 leave one break, at 5, so only two rows remain.
            Assert.Equal(2, Find(Of ListView)(Dlg, "lstColorEntries").Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ThematicDrawing_AChipEditedByDoubleClick_IsWhatApplySaves()
        Dim Map As New MapDisplayControl
        Using Dlg As New DialogThematicDrawing
            Dim Layer As GK_DrawingLayer = YieldPoints(Map, Enumerable.Range(1, 100))
            Dlg.SetInputLayer(Layer, Map)
            Dlg.Show()
            ' Row 1 of 4 equal ranges, 25.75 to 50.5, turns red and ends at 40.
            Find(Of NumericUpDown)(Dlg, "nupdnRangeCountSelect").Value = 4
            Dim List As ListView = Find(Of ListView)(Dlg, "lstColorEntries")
            List.Items(1).Selected = True
            ' Registered before the double-click, which opens the entry dialog modally; the answer
            ' sets the colour chip and the new upper bound and presses Apply.
            WhenShown(Of DialogSelColorEntry)(Sub(d)
                                                  Find(Of Label)(d, "lblColor").BackColor = Color.Red
                                                  Find(Of TextBox)(d, "txtMaxRangeVal").Text = "40"
                                                  Find(Of Button)(d, "btnApply").PerformClick()
                                              End Sub)
            ' OnDoubleClick is protected on Control, so it is invoked through reflection on the
            ' list while row 1 is selected.
            GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(List, {EventArgs.Empty})
            ' The main dialog's Apply then writes the ranges, and the reads below take them from
            ' the layer's saved attributes.
            Find(Of Button)(Dlg, "btnApply").PerformClick()

            Dim Ranges As Structures.ColorByValItemWin() = New DrawingAttributes().GetFromFile(Layer.LayerName).ThemeRanges
            ' The colour is saved as an integer; IntegerToColor turns it back, and ARGB values are
            ' compared so a colour's name does not matter.
            Assert.Equal(Color.Red.ToArgb(), WinAPI.IntegerToColor(Ranges(1).eColor).ToArgb())
            ' Moving row 1's upper bound to 40 also moves row 2's lower bound to 40, so adjacent
            ' ranges still meet.
            Assert.Equal({40.0, 40.0}, {Ranges(1).MaxVal, Ranges(2).MinVal})
        End Using
    End Sub

    <Fact>
    Public Sub ThematicDrawing_SavedRangesReopened_AreWhatApplySaves()
        Dim Map As New MapDisplayControl
        Dim Layer As GK_DrawingLayer = YieldPoints(Map, Enumerable.Range(1, 100))
        ' Three ranges saved by an earlier Apply.
        Dim Saved As DrawingAttributes = New DrawingAttributes().GetFromFile(Layer.LayerName)
        ' The attributes YieldPoints wrote are read back first, so only the ranges are replaced
        ' and the thematic column stays.
        Saved.ThemeRanges = {New Structures.ColorByValItemWin With {.eColor = 255, .MinVal = 1, .MaxVal = 30.5},
                             New Structures.ColorByValItemWin With {.eColor = 65280, .MinVal = 30.5, .MaxVal = 60},
                             New Structures.ColorByValItemWin With {.eColor = 16711680, .MinVal = 60, .MaxVal = 100}}
        Saved.WriteToFile(Layer.LayerName)
        Using Dlg As New DialogThematicDrawing
            Dlg.SetInputLayer(Layer, Map)
            Dlg.Show()
            ' Opening the dialog lists the three saved ranges rather than building new ones.
            Assert.Equal(3, Find(Of ListView)(Dlg, "lstColorEntries").Items.Count)
            Find(Of Button)(Dlg, "btnApply").PerformClick()
        End Using

        Dim Ranges As Structures.ColorByValItemWin() = New DrawingAttributes().GetFromFile(Layer.LayerName).ThemeRanges
        ' An Apply with no edits writes back the same three ranges, colours and bounds included.
        Assert.Equal(Saved.ThemeRanges, Ranges)
    End Sub

    <Fact>
    Public Sub ThematicRaster_RangesFollowTheCount_AndCoverEveryCell()
        GreyPalette(TempFolder)
        Dim Map As New MapDisplayControl
        Dim Ras As GK_RasterLayer = MakeSurface("zones.asc", Ramp(6, 6))
        Map.AddRasterLayer(Ras)
        Using Dlg As New DialogThematicRasterNew
            Dlg.SetSourceRaster(Ras, Map)
            Dlg.Show()
            ' Equal interval, as the dialog opens, then k-means; each count recolours the raster, and the next rebuild
            ' reads its ranges.
            For Each Count As Integer In {2, 5, 3, 0, 2, 5}
                ' In a one-line If, every statement after Then runs only when the condition holds:
                ' a count of 0 switches to k-means and skips setting a count.
                If Count = 0 Then Find(Of RadioButton)(Dlg, "radNaturalBreaks").Checked = True : Continue For
                ' Each new count rebuilds the ranges, and the list must then hold exactly Count
                ' rows, both before and after the switch to k-means.
                Member(Dlg, "IntegerInputRangeCountSelect").Value = Count
                Assert.Equal(Count, Find(Of ListView)(Dlg, "lstColorEntries").Items.Count)
            Next
            ' Equal area sorts all 36 values, 0 to 55.
            Find(Of RadioButton)(Dlg, "RadEqualArea").Checked = True
            Dim Rows As ListView.ListViewItemCollection = Find(Of ListView)(Dlg, "lstColorEntries").Items
            ' With the last count, 5, the first row's minimum (sub-item 1) is 0 and the fifth
            ' row's maximum (sub-item 2) is 55, so the five ranges cover every cell.
            Assert.Equal({"0", "55"}, {Rows(0).SubItems(1).Text, Rows(4).SubItems(2).Text})
        End Using
    End Sub

    <Fact>
    Public Sub CSVSetup_OffersNumericColumnsForXY_AndPicksTheFirstThree()
        Dim Dlg As New DialogCSVSetup
        ' Double and Integer are numeric and String is not, so of the four columns only East,
        ' North and Yield qualify.
        Dlg.SetupInput(New String() {"Name", "East", "North", "Yield"}, New Type() {GetType(String), GetType(Double), GetType(Double), GetType(Integer)}, New Integer() {0, 2, 2, 0})

        ' The X list offers just those three numeric columns; Name is left out.
        Assert.Equal(3, Find(Of ComboBox)(Dlg, "cboXColumn").Items.Count)
        ' In column order, the first numeric column becomes X, the second Y and the third Z.
        Assert.Equal(New String() {"East", "North", "Yield"}, New String() {Dlg.XColumn, Dlg.YColumn, Dlg.ZColumn})
    End Sub

    <Fact>
    Public Sub RasterToKMZ_WritesAGroundOverlayOverTheLayer_AndItsImage()
        Dim Map As New MapDisplayControl
        Dim Ras As GK_RasterLayer = MakeSurface("yield.asc", New Single(,) {{1, 2}, {3, 4}})
        Map.AddRasterLayer(Ras)
        Dim Dlg As New DialogExpRasterToKMZ
        Dlg.SourceMapControl = Map
        ' The layer is named by its file name without the extension.
        Dlg.SourceLayerName = "yield"
        Dim KMZ As String = TempFile("yield.kmz")

        ' ExportKMZ returns "" on success and a message otherwise.
        Assert.Equal("", Dlg.ExportKMZ(KMZ))

        ' A KMZ is a zip archive; the image is stored as files/<layer>.png beside doc.kml.
        Using Zip As New ICSharpCode.SharpZipLib.Zip.ZipFile(KMZ)
            Assert.NotNull(Zip.GetEntry("files/yield.png"))
            Dim Doc As KMZFile.kml
            Using s As Stream = Zip.GetInputStream(Zip.GetEntry("doc.kml"))
                ' The KML is read back with the KMZFile.kml classes through XmlSerializer, so its
                ' element names must match those classes.
                Doc = DirectCast(New Xml.Serialization.XmlSerializer(GetType(KMZFile.kml)).Deserialize(s), KMZFile.kml)
            End Using
            Dim Bounds As KMZFile.kmlDocumentGroundOverlayLatLonBox = Doc.Document.GroundOverlay.LatLonBox
            ' Easting 500000 is the zone 14 central meridian, 99 W; northing 4000040 lies near 36.1 N.
            Assert.Equal("files/yield.png", Doc.Document.GroundOverlay.Icon.href)
            ' The left edge lies on easting 500000, the central meridian, so west falls within
            ' 0.001 degree of -99.
            Assert.InRange(CDbl(Bounds.west), -99.001, -98.999)
            Assert.InRange(CDbl(Bounds.north), 36.1, 36.2)
            ' North must lie above south and east beyond west, so the box is not degenerate.
            Assert.True(Bounds.south < Bounds.north And Bounds.east > Bounds.west)
        End Using
    End Sub

    <Fact>
    Public Sub AddingARecord_ThroughTheRecordDialog_AppendsItToTheDBF()
        Dim DBFFile As String = TempFile("rates.dbf")
        Dim db As New dBaseIV
        ' A 10-character text field and a numeric field 8 wide with 2 decimals, which holds 12.5.
        db.Fields.AddField("NAME", dbaseDataTypes.xCharacter, 10, 0)
        db.Fields.AddField("RATE", dbaseDataTypes.xNumeric, 8, 2)
        ' The file is created and then opened on the same instance, which UI_AddNew writes to.
        db.CreateDatabase(DBFFile)
        db.OpenDatabase(DBFFile)
        ' Registered before UI_AddNew, which shows the record dialog modally; rows 0 and 1 of its
        ' list are the fields in the order they were added, and sub-item 1 holds the value typed.
        WhenShown(Of DialogNewRec)(Sub(d)
                                       Dim List As ListView = Find(Of ListView)(d, "ListView1")
                                       List.Items(0).SubItems(1).Text = "Corn"
                                       List.Items(1).SubItems(1).Text = "12.5"
                                       ' Save is a ToolStrip button, not a Form button, so it is
                                       ' found among the strip's Items by name.
                                       DirectCast(Find(Of ToolStrip)(d, "ToolStrip1").Items("tsbSave"), ToolStripButton).PerformClick()
                                   End Sub)

        db.UI_AddNew()
        ' Closed before a second instance opens the same file to read the record back.
        db.CloseDatabase()

        Dim Check As New dBaseIV
        Check.OpenDatabase(DBFFile)
        Dim Table As DataTable = Check.GetDataTable(True)
        Check.CloseDatabase()
        Assert.Equal(1, Table.Rows.Count)
        ' dBase character fields are padded with spaces to their width, so the value is trimmed
        ' before comparing.
        Assert.Equal("Corn", Table.Rows(0)("NAME").ToString.Trim)
        Assert.Equal(12.5, CDbl(Table.Rows(0)("RATE")))
    End Sub

    <Fact>
    Public Sub SummarizingARasterUnderPolygons_WritesCountMeanAndMaxPerPolygon()
        Dim Map As New MapDisplayControl
        ' Four 10 m cells; the first polygon covers the left column (2 and 6), the second lies off the surface.
        Dim Ras As GK_RasterLayer = MakeSurface("elev.asc", New Single(,) {{2, 6}, {100, 100}})
        Map.AddRasterLayer(Ras)
        Dim Polys As New GK_DrawingLayer(TempFile("zones.shp"))
        Polys.LayerDataTable = New DataTable
        Polys.LayerDataTable.Columns.Add("ID", GetType(Integer))
        ' Box 0 spans eastings 500000 to 500010 and northings 4000020 to 4000040: the left column
        ' of cells, values 2 and 6.
        Polys.Add(Box(500000, 4000040, 10, 20, 0))
        Polys.LayerDataTable.Rows.Add(1)
        ' Box 1 lies 100 km east of the surface, so no cell falls inside it.
        Polys.Add(Box(600000, 4000040, 10, 20, 1))
        Polys.LayerDataTable.Rows.Add(2)
        Map.AddDrawingLayer(Polys)
        Dim Dlg As New DialogSummarizeLayer
        Dlg.SrcGeoLayer = Polys
        Dlg.SrcMap = Map
        ' The dialog's layer lists come from the map and are given before Show.
        Dlg.DrawingList = Map.GetDrawingLayerList
        Dlg.RasterList = Map.GetDataRasterList
        Dlg.Show()
        ' Statistics are taken from a raster, and entry 0 is elev, the map's only data raster.
        Find(Of RadioButton)(Dlg, "RadioButtonRaster").Checked = True
        Find(Of ComboBox)(Dlg, "ComboBoxRasters").SelectedIndex = 0
        Find(Of CheckBox)(Dlg, "CheckBoxCount").Checked = True
        Find(Of CheckBox)(Dlg, "CheckBoxMean").Checked = True
        Find(Of CheckBox)(Dlg, "CheckBoxMax").Checked = True

        ' OK writes the chosen statistics into new columns of Polys' table.
        Find(Of Button)(Dlg, "OK_Button").PerformClick()

        Dim Row0 As DataRow = Polys.LayerDataTable.Rows(0), Row1 As DataRow = Polys.LayerDataTable.Rows(1)
        ' Columns are named from the raster's name and a statistic code: 2 cells, mean (2 + 6) / 2
        ' = 4, maximum 6.
        Assert.Equal(New Double() {2, 4, 6}, New Double() {Row0("elevCNT"), Row0("elevAVG"), Row0("elevMAX")})
        ' The polygon off the surface still gets a value: a count of 0.
        Assert.Equal(0.0, CDbl(Row1("elevCNT")))
    End Sub

    ' Answers the export window as a user does: ticks the one surface as master, presses Save and types SHP in the
    ' save dialog (Mono's file dialog, reached through its form's owner).
    Private Sub AnswerExportWindow(ByVal SHP As String)
        ' The save dialog's parts are private fields, read through reflection with these flags.
        Dim Flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        ' Runs when the export window opens; row 0 is the one surface, ticked both for export and
        ' as master.
        WhenShown(Of frmExpRastersAsSHP)(Sub(d)
                                             Dim Row As DataRow = CType(Find(Of DataGrid)(d, "DataGrid1").DataSource, DataTable).Rows(0)
                                             Row("Export") = True
                                             Row("Master") = True
                                             ' The save dialog opens only when Button1 is pressed,
                                             ' so its answer is hooked to Application.Idle before
                                             ' that press and waits until a visible form of type
                                             ' DialogForm exists.
                                             IdleHandler = Sub(s, e)
                                                               Dim Dlg As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.GetType.Name = "DialogForm")
                                                               If Dlg Is Nothing Then Return
                                                               ' The handler removes itself before acting, so it
                                                               ' answers a single save dialog, and clears the field
                                                               ' so Dispose has nothing left to remove.
                                                               RemoveHandler Application.Idle, IdleHandler
                                                               IdleHandler = Nothing
                                                               ' The visible form's private owner field holds the
                                                               ' FileDialog, whose private fileNameComboBox and
                                                               ' openSaveButton take the name and the press as
                                                               ' typing and clicking would.
                                                               Dim Owner As Object = Dlg.GetType.GetField("owner", Flags).GetValue(Dlg)
                                                               CType(GetType(FileDialog).GetField("fileNameComboBox", Flags).GetValue(Owner), ComboBox).Text = SHP
                                                               CType(GetType(FileDialog).GetField("openSaveButton", Flags).GetValue(Owner), Button).PerformClick()
                                                           End Sub
                                             AddHandler Application.Idle, IdleHandler
                                             Find(Of Button)(d, "Button1").PerformClick()
                                         End Sub)
    End Sub

    <Fact>
    Public Sub RastersToSHP_GroupsCellsIntoRateZones_WithTheirMeanRate_ThenWithRateLimits()
        Dim Map As New MapDisplayControl
        ' Left column low rates, right column high: two zones, the low one first.
        Dim Ras As GK_RasterLayer = MakeSurface("nrate.asc", New Single(,) {{100, 110}, {200, 210}})
        Map.AddRasterLayer(Ras)
        Dim SHP As String = TempFile("nrate-Rx.shp")
        ' Set up before the export call, which shows the window modally.
        AnswerExportWindow(SHP)

        Map.UI_SaveRastersAsSHP(2, 10)

        Dim Out As GK_DrawingLayer = Map.GetAccessToDrawing(SHP)
        ' Two zones, the low one in row 0: its mean lies between 100 and 160, the high one's
        ' between 160 and 210.
        Assert.Equal(2, Out.Count)
        Dim Low As Double = Out.LayerDataTable.Rows(0)("nrate"), High As Double = Out.LayerDataTable.Rows(1)("nrate")
        Assert.InRange(Low, 100, 160)
        Assert.InRange(High, 160, 210)
        ' The zones lie on the surface in the map (UTM) and, in the file, near 99 W, 36.1 N.
        Assert.InRange(Out(0).UpperLeftX, 499980, 500020)
        Assert.InRange(Out(1).LowerRightY, 3999990, 4000040)
        ' A shapefile's header holds its bounding box as four little-endian doubles (Xmin, Ymin,
        ' Xmax, Ymax) from byte 36; rounded to 0.1 degree they read -99.0 and 36.1, since the
        ' zones span only 20 m.
        Dim Header As Byte() = File.ReadAllBytes(SHP)
        Assert.Equal(New Double() {-99.0, 36.1, -99.0, 36.1}, Enumerable.Range(0, 4).Select(Function(I) Math.Round(BitConverter.ToDouble(Header, 36 + 8 * I), 1)).ToArray())

        ' Again with rates limited to 120 to 180, to the same file: its old copy goes, so no overwrite question.
        File.Delete(SHP)
        ' The same answers are set up again, since the second export opens the window anew.
        AnswerExportWindow(SHP)
        ' Limits are keyed by the raster's name; MinAppRate 120 and MaxAppRate 180 bound every
        ' zone's rate.
        Map.UI_SaveRastersAsSHPWithMinMax(2, 10, New Dictionary(Of String, Structures.MinMax) From {{"nrate", New Structures.MinMax With {.MinAppRate = 120, .MaxAppRate = 180}}})

        Dim Check As New dBaseIV
        ' The rates are read from the .dbf written beside the .shp.
        Check.OpenDatabase(Path.ChangeExtension(SHP, ".dbf"))
        Dim Table As DataTable = Check.GetDataTable(True)
        Check.CloseDatabase()
        ' The unlimited zones' high rate was above 200.
        Assert.Equal(2, Table.Rows.Count)
        ' Every zone, including the high one, now has its rate between 120 and 180.
        Assert.All(Table.Rows.Cast(Of DataRow), Sub(R) Assert.InRange(CDbl(R("nrate")), 120, 180))
    End Sub

    <Fact>
    Public Sub SelectingATreeNode_GivesItTheMenuOfItsFileType()
        For Each Name As String In New String() {"base.wms", "photo.jpg", "elev.asc", "points.csv", "pass.byf"}
            ' The files are empty; only their names and extensions differ.
            File.WriteAllText(TempFile(Name), "")
        Next
        Directory.CreateDirectory(TempFile("Field1"))
        Dim Tree As New ucDataTree
        Tree.DestMapControl = New MapDisplayControl
        Dim Host As New Form
        Host.Controls.Add(Tree)
        ' The tree sits on a shown form while it loads the folder and its nodes are selected.
        Host.Show()
        Tree.LoadTreeView(TempFolder)
        Dim View As TreeView = Find(Of TreeView)(Tree, "TreeView1")
        Dim Menus As New Dictionary(Of String, String)
        For Each Node As TreeNode In View.Nodes
            ' Selecting a node sets the tree's context menu, whose Name is recorded under the
            ' node's text.
            View.SelectedNode = Node
            Menus(Node.Text) = View.ContextMenuStrip.Name
        Next
        Host.Close()

        Assert.Equal("ContextMenuStripWMS", Menus("base.wms"))
        Assert.Equal("ContextMenuMBRaster", Menus("photo.jpg"))
        Assert.Equal("ContextMenuStripRaster", Menus("elev.asc"))
        Assert.Equal("ContextMenuStripDrawing", Menus("points.csv"))
        Assert.Equal("ContextMenuYield", Menus("pass.byf"))
        Assert.Equal("ContextMenuStripFolder", Menus("Field1"))
    End Sub

End Class
