Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit
Imports RalbeFen

''' <summary>
''' The map's own core on a MapDisplayControl hosted on a shown form, with no licence key set (the
''' check stays in force, so nothing here zooms or pans through ScaleMapDisplay): draw layers and
''' fit the view, selection, drawing objects, measure line, GPS cursor, point tools, palettes.
''' Coordinates are UTM metres in zone 14.
''' </summary>
<Collection("RalbeFen map")>
Public Class MapCoreTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own uniquely named scratch folder, which Dispose deletes. The
    ''' constructor also sets shared CommonFunctions fields, and the xUnit collection keeps these
    ''' tests from running in parallel with the rest of their collection.
    ''' </summary>
    Private ReadOnly TempFolder As String = Path.Combine(Path.GetTempPath(), "MapCoreTests_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Host As Form
    Private ReadOnly Map As MapDisplayControl

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts with a fresh form, map and
    ''' folder.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(TempFolder)
        CommonFunctions.mUTMZone = 14
        CommonFunctions.mDefBackColor = Color.White
        Host = New Form With {.ClientSize = New Size(400, 300), .ShowInTaskbar = False}
        Map = New MapDisplayControl With {.Dock = DockStyle.Fill}
        Host.Controls.Add(Map)
        ' The form is shown and DoEvents runs so that handle creation and Dock layout give the map
        ' its real client size before any drawing.
        Host.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Close()
        Host.Dispose()
        ' Only IOException is swallowed, so a file still held open does not fail a test that has
        ' already passed.
        Try
            Directory.Delete(TempFolder, True)
        Catch ex As IOException
        End Try
    End Sub

    ' A point layer named Name with one black point per (easting, northing) pair.
    Private Sub AddPoints(ByVal Name As String, ByVal Coords As Double(,))
        ' Each point gets one empty data-table row, which keeps row i matched to object i in the
        ' layer.
        Map.AddDrawingLayer(Name)
        For i As Integer = 0 To Coords.GetUpperBound(0)
            Map.AddPoint(Name, Coords(i, 0), Coords(i, 1), Color.Black, Color.Black, 3)
            Map.GetAccessToDrawing(Name).LayerDataTable.Rows.Add()
        Next
    End Sub

    ''' <summary>
    ''' This is valid only after DrawMap has filled MapImage. The point must land inside the image,
    ''' or GetPixel throws.
    ''' </summary>
    Private Function PixelAt(ByVal Easting As Double, ByVal Northing As Double) As Color
        Dim P As Point = CommonFunctions.ConvertToScreenCoord(Easting, Northing, Map.DrawParam)
        Return Map.MapImage.GetPixel(P.X, P.Y)
    End Function

    <Fact>
    Public Sub ScaleToExtentsFitsEveryLayerAndDrawMapPaintsTheirObjects()
        ' This is a closed 400 by 300 m rectangle whose last vertex repeats the first.
        Dim Poly As Structures.PointZ() = {New Structures.PointZ With {.X = 500000, .Y = 4000000},
                                           New Structures.PointZ With {.X = 500400, .Y = 4000000},
                                           New Structures.PointZ With {.X = 500400, .Y = 4000300},
                                           New Structures.PointZ With {.X = 500000, .Y = 4000300},
                                           New Structures.PointZ With {.X = 500000, .Y = 4000000}}
        Map.AddDrawingLayer("field")
        Map.AddPolygon("field", Poly, Color.Blue, Color.Red, 1)
        ' Fill is switched on for both the layer and its single object.
        Map.GetAccessToDrawing("field").FillPolys = True
        Map.GetAccessToDrawing("field")(0).FillPolys = True
        AddPoints("points", {{500600, 4000500}})

        Assert.False(Map.IsMapScaled)
        Map.ScaleToExtents()
        Map.DrawMap()

        Assert.True(Map.IsMapScaled)
        Dim DP As drawParameters = Map.DrawParam
        ' The view holds both layers, with one scale for both axes.
        Assert.True(DP.grScaleLeft <= 500000 And DP.grScaleRight >= 500600)
        Assert.True(DP.grScaleBottom <= 4000000 And DP.grScaleTop >= 4000500)
        Assert.Equal(DP.MetersPerGraphicsPixX, DP.MetersPerGraphicsPixY, 6)
        ' Inside the polygon the fill colour, outside the data the background.
        Assert.Equal(Color.Red.ToArgb, PixelAt(500200, 4000150).ToArgb)
        Assert.Equal(Color.White.ToArgb, PixelAt(500500, 4000100).ToArgb)
    End Sub

    <Fact>
    Public Sub APolyPolygonIslandIsLeftUnfilled()
        ' The outer ring spans 500000 to 500300 and the island spans 500100 to 500200 in both
        ' axes.
        Dim Outer As Structures.PointZ() = Square(500000, 4000000, 300)
        Dim Inner As Structures.PointZ() = Square(500100, 4000100, 100)
        Map.AddDrawingLayer("donut")
        Dim Donut As New GK_PolyPolygon With {.ObjType = Structures.DrawObjectType.PolyPolygon, .FillPolys = True,
                                              .FillColor = Color.Green, .LineColor = Color.Black, .PenWidth = 1}
        Donut.Vertices = Outer.Concat(Inner).ToArray
        ' The values 0 and 5 are where each ring begins in the concatenated Vertices array.
        Donut.NumPointsPerPoly = {0, Outer.Length}
        ' The object is added directly rather than through AddPolygon, so its extents are computed
        ' here for ScaleToExtents to fit.
        Donut.CalcDrawingObjectExtents()
        Map.GetAccessToDrawing("donut").Add(Donut)
        Map.ScaleToExtents()
        Map.DrawMap()

        ' (500050, 4000050) is inside the outer ring only. (500150, 4000150) lies in the island,
        ' which must show the background.
        Assert.Equal(Color.Green.ToArgb, PixelAt(500050, 4000050).ToArgb)
        Assert.Equal(Color.White.ToArgb, PixelAt(500150, 4000150).ToArgb)
    End Sub

    Private Shared Function Square(ByVal Left As Double, ByVal Bottom As Double, ByVal Side As Double) As Structures.PointZ()
        Return {New Structures.PointZ With {.X = Left, .Y = Bottom},
                New Structures.PointZ With {.X = Left + Side, .Y = Bottom},
                New Structures.PointZ With {.X = Left + Side, .Y = Bottom + Side},
                New Structures.PointZ With {.X = Left, .Y = Bottom + Side},
                New Structures.PointZ With {.X = Left, .Y = Bottom}}
    End Function

    <Fact>
    Public Sub InvertSelectedObjectsSwapsTheSelectionOfTheActiveLayer()
        AddPoints("points", {{500000, 4000000}, {500100, 4000000}, {500200, 4000000}})
        AddPoints("other", {{500000, 4000100}})
        Map.ScaleToExtents()
        Map.DrawMap()
        ' This leaves point 1 selected in "points", as the inverted result {0, 2} confirms.
        Map.UpdateSelectedObjects("points", 0, 1)
        Map.SelectedObjectsAddAllFromLayer("other")
        Dim Reported As Integer = -1
        AddHandler Map.SelectedObjectsChanged, Sub(Count) Reported = Count
        ' This shared field decides which layer InvertSelectedObjects works on. The "other"
        ' selection must come through untouched.
        CommonFunctions.mActiveLayer = "points"

        Map.InvertSelectedObjects()

        Assert.Equal(New List(Of Integer) From {0, 2}, Map.GetSelectedObjectIdsInLayer("points"))
        Assert.Equal(New List(Of Integer) From {0}, Map.GetSelectedObjectIdsInLayer("other"))
        ' The event reports the total across layers: 2 in "points" plus 1 in "other" gives 3.
        Assert.Equal(3, Reported)
    End Sub

    <Fact>
    Public Sub IsPointInPolygonTellsInsideFromOutside()
        Dim Poly As New GK_Polygon
        ' The triangle is (0,0), (10,0), (5,10). At y = 9 it spans only x 4.5 to 5.5, so (9, 9)
        ' falls outside.
        Poly.Vertices = {New Structures.PointZ With {.X = 0, .Y = 0}, New Structures.PointZ With {.X = 10, .Y = 0},
                         New Structures.PointZ With {.X = 5, .Y = 10}}
        Assert.True(Poly.IsPointInPolygon(5, 3))
        Assert.False(Poly.IsPointInPolygon(9, 9))
    End Sub

    <Fact>
    Public Sub ANewPolygonHasItsCentroid()
        ' Setting Vertices alone must yield the centroid, with no separate calculation call. The
        ' square from 0 to 10 centres on (5, 5).
        Dim Poly As New GK_Polygon With {.Vertices = Square(0, 0, 10)}
        Assert.Equal(5.0, Poly.Centroid.X, 9)
        Assert.Equal(5.0, Poly.Centroid.Y, 9)
    End Sub

    <Fact>
    Public Sub PolygonsAreClippedToTheFieldBoundaryInANewLayer()
        Map.AddDrawingLayer("field")
        Map.AddPolygon("field", Square(500000, 4000000, 100), Color.Black, Color.Red, 1)
        Map.AddDrawingLayer("zones")
        ' This zone overlaps the 0 to 100 field on 50 to 100 in both axes, giving 2500 m². The
        ' next square, starting at 500200, misses the field.
        Map.AddPolygon("zones", Square(500050, 4000050, 100), Color.Black, Color.Red, 1)
        Map.AddPolygon("zones", Square(500200, 4000000, 50), Color.Black, Color.Red, 1)
        Dim Zones As GK_DrawingLayer = Map.GetAccessToDrawing("zones")
        ' Rows are added in object order so each clipped polygon can carry its source row.
        Zones.LayerDataTable.Columns.Add("Zone")
        Zones.LayerDataTable.Rows.Add("inside")
        Zones.LayerDataTable.Rows.Add("outside")

        Dim Clipped As GK_DrawingLayer = New NetTopologyInterface().PolygonsClipToFieldBoundary(Map.GetAccessToDrawing("field"), Zones)

        ' Only the overlap, the 50 m square at the field's north-east corner, with its row.
        Assert.Equal(1, Clipped.Count)
        ' Taking the absolute value keeps the check independent of the sign of the area.
        Assert.Equal(2500, Math.Abs(CType(Clipped(0), GK_Polygon).Area), 6)
        ' The order is min X, max X, min Y, max Y.
        Assert.Equal({500050.0, 500100.0, 4000050.0, 4000100.0}, {Clipped(0).UpperLeftX, Clipped(0).LowerRightX, Clipped(0).LowerRightY, Clipped(0).UpperLeftY})
        Assert.Equal("inside", Clipped.LayerDataTable.Rows(0)("Zone"))
    End Sub

    <Fact>
    Public Sub DegreesMinutesSecondsGoBothWaysAndLeaveTheCallersValue()
        ' 0.5125 degrees is 30.75 minutes, which gives 30 minutes and 0.75 × 60 = 45 seconds. The
        ' sign stays on the degrees, giving -93.
        Dim Lon As Double = -93.5125
        Dim DMS As Double() = CommonFunctions.degtodegminsec(Lon)
        ' This confirms the conversion does not write back into the caller's variable.
        Assert.Equal(-93.5125, Lon)
        Assert.Equal({-93.0, 30.0}, {DMS(0), DMS(1)})
        Assert.Equal(45.0, DMS(2), 6)
        Assert.Equal(-93.5125, CommonFunctions.degminsectodeg(DMS), 9)
    End Sub

    <Fact>
    Public Sub AMeasureLineKeepsItsLengthAndExtents()
        Dim Line As New GK_XYZLine(Map.DrawParam)
        ' The unit is set to metres so Length is reported in metres.
        Map.LinearMeasure = UOM.LinearMeasureUnit.Meter
        Line.AddVertice(Map.DrawParam, 500000, 4000000, 10)
        Line.AddVertice(Map.DrawParam, 500300, 4000400, 30)
        Line.AddVertice(Map.DrawParam, 500300, 4000500, 20)

        ' The segments measure 500 m (a 300, 400, 500 triangle) and 100 m, totalling 600. Z is
        ' ignored, because a 3D first segment would exceed 500.
        Assert.Equal(600, Line.Length, 6)
        ' The Z values 10, 30 and 20 give MaxZ 30. MinY comes from the first vertex.
        Assert.Equal(500300, Line.MaxX, 6)
        Assert.Equal(4000000, Line.MinY, 6)
        Assert.Equal(30, Line.MaxZ, 6)
        ' Geodesic distance of the last segment, about 100 m.
        Assert.InRange(Line.LastSegmentLength, 99, 101)
    End Sub

    <Fact>
    Public Sub AGPSFixOffTheViewMovesTheViewAndDrawsTheCursorThere()
        AddPoints("points", {{500000, 4000000}, {500100, 4000100}})
        Map.ScaleToExtents()
        Map.DrawMap()
        ' This choice makes a fix outside the view rescale the map to include it.
        Map.GPSIndMovingOffScreenOperation = Structures.MovingOffScreenOp.ZoomToExtentsOfMap
        Map.GPSIsRunning = True

        Dim Fix As New MapDisplayControl.PositionObject
        ' The fix sits well beyond the drawn extent of 500000 to 500100.
        Fix.GPSEasting = 501000 : Fix.GPSNorthing = 4000800
        ' Both quality flags are set so the fix is treated as good.
        Fix.PositionMeetsQualityCriteria = True : Fix.GoodGPS = True
        Map.Position = Fix
        ' Pending window messages, including repaints, are processed before the image is read.
        Application.DoEvents()

        Assert.True(Map.DrawParam.grScaleRight > 501000 And Map.DrawParam.grScaleTop > 4000800)
        ' The cursor icon is filled LimeGreen a few pixels ahead (north) of the fix.
        Dim P As Point = CommonFunctions.ConvertToScreenCoord(501000.0, 4000800.0, Map.DrawParam)
        ' Screen Y grows downward, so 4 pixels up on screen is north of the fix.
        Assert.Equal(Color.LimeGreen.ToArgb, Map.MapImage.GetPixel(P.X, P.Y - 4).ToArgb)
    End Sub

    <Fact>
    Public Sub ConvertPointSHPToLinesBreaksTheLineAtLongGaps()
        ' The gaps are 10, 10, 480 and 10 m. With a 50 m limit only the 480 m gap breaks the line,
        ' leaving 3 and 2 vertices.
        AddPoints("pts", {{500000, 4000000}, {500010, 4000000}, {500020, 4000000}, {500500, 4000000}, {500510, 4000000}})
        ' The output goes into the scratch folder, which Dispose removes.
        Dim LinesFile As String = Path.Combine(TempFolder, "pts-Lines.shp")

        Map.ConvertPointSHPToLines("pts", LinesFile, 50)

        ' The new line layer is registered under the output file path.
        Dim Lines As GK_DrawingLayer = Map.GetAccessToDrawing(LinesFile)
        Assert.Equal(2, Lines.Count)
        Assert.Equal(3, Lines(0).Vertices.Length)
        Assert.Equal(2, Lines(1).Vertices.Length)
        Assert.True(File.Exists(LinesFile))
    End Sub

    <Fact>
    Public Sub TheRainbowColourTableStartsBlueAndEndsRed()
        Dim Theme As New LiveThematicLayer With {.ColorCount = 2}
        Theme.GenerateColorByValItemsByFixedRange(0, 100)
        ' The stored integer eColor is turned back into a Color for comparison.
        Assert.Equal(Color.Blue.ToArgb, WinAPI.IntegerToColor(Theme.ColorByValueItems(0).eColor).ToArgb)
        ' The table is read from the "Color Tables" folder beside the test binaries.
        Dim Table As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Color Tables", "Rainbow.COL_TAB")
        Dim Bytes As Byte() = File.ReadAllBytes(Table)
        ' The first four bytes hold an Int32 entry count.
        Assert.Equal(256, BitConverter.ToInt32(Bytes, 0))
        ' This skips the 4-byte count and 254 four-byte entries (1020 bytes) and reads the first
        ' three bytes of entry 254.
        Assert.Equal({CByte(255), CByte(0), CByte(0)}, Bytes.Skip(4 + 254 * 4).Take(3).ToArray)
    End Sub

End Class
