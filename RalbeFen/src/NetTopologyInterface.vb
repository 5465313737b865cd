' Converts the program's drawing objects into NetTopologySuite geometries, runs NTS operations on
' them (intersection, buffer, convex hull), and converts the results back into vertex arrays or
' drawing objects. The objects handled are points, polylines, polygons and poly-polygons, where a
' poly-polygon keeps one shared vertex array and NumPointsPerPoly holds the start index of each
' ring in it. Clipping and poly-polygon buffering both convert through
' ConvertGKDrawObjectToGeometry or ConvertGKPolyPolygonToGeometry, then flatten the NTS rings back
' into that start-offset layout. The class keeps no state and each method makes its own
' GeometryFactory, so the methods can be called in any order. Option Compare Text also makes the
' geometry type names in GetBufferPolygonFromPolyPolygon match without regard to case.
Option Compare Text
Imports NetTopologySuite
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.Algorithm
Imports System.Collections.Generic

Public Class NetTopologyInterface
    '-------------------------------------------------------------------
    ''' <summary>
    ''' Each polygon to clip, intersected with each boundary polygon, becomes one object of a new
    ''' layer with a copy of its row: a polygon when one ring is left, a poly-polygon when the
    ''' intersection has more rings (parts or holes). Polygons outside the boundary are left out.
    ''' </summary>
    Public Function PolygonsClipToFieldBoundary(ByVal FieldBoundaryLayer As GK_DrawingLayer, ByVal PolygonsToClip As GK_DrawingLayer) As GK_DrawingLayer
        ' The result layer starts empty, and its data table gets the columns of the clipped layer
        ' but no rows, so rows are added only for pieces that survive the clip.
        Dim ClippedLayer As New GK_DrawingLayer
        ClippedLayer.LayerSource = Structures.LayerSource.SHPFile
        ClippedLayer.LayerDataTable = PolygonsToClip.LayerDataTable.Clone
        ' Each boundary is tested against each polygon, so a polygon that crosses two boundaries
        ' yields two objects and two copies of its row.
        For Each FieldBoundaryPoly As GK_DrawingObject In FieldBoundaryLayer
            Dim Boundary As Geometry = ConvertGKDrawObjectToGeometry(FieldBoundaryPoly)
            For Each PolyToClip As GK_DrawingObject In PolygonsToClip
                ' The intersection may be a Polygon, a MultiPolygon, an empty geometry or a
                ' collection that also holds lines or points where edges only touch.
                Dim Clipped As Geometry = ConvertGKDrawObjectToGeometry(PolyToClip).Intersection(Boundary)
                ' Every ring of every polygon part, shell before holes; NumPointsPerPoly holds
                ' the start of each ring.
                Dim Verts As New List(Of Structures.PointZ)
                Dim Starts As New List(Of Integer)
                For PartIdx As Integer = 0 To Clipped.NumGeometries - 1
                    ' Parts that are not polygons, such as touching edges or corners, are dropped
                    ' by the TryCast, and empty parts are skipped.
                    Dim Part As Polygon = TryCast(Clipped.GetGeometryN(PartIdx), Polygon)
                    If Part Is Nothing OrElse Part.IsEmpty Then Continue For
                    For Each Ring As LineString In New LineString() {Part.Shell}.Concat(Part.Holes)
                        ' The offset is recorded before the ring is added, so it is the ring's
                        ' first index. For example, two separate closed five-point pieces give
                        ' Starts {0, 5}.
                        Starts.Add(Verts.Count)
                        ' Intersection results can carry NaN Z values where the input had none, so
                        ' those become 0.
                        Verts.AddRange(Ring.Coordinates.Select(Function(c) New Structures.PointZ With {.X = c.X, .Y = c.Y, .Z = If(Double.IsNaN(c.Z), 0, c.Z)}))
                    Next
                Next
                ' When nothing is left of the polygon inside this boundary, no object and no row
                ' are added.
                If Starts.Count = 0 Then Continue For
                Dim ClippedObj As GK_DrawingObject
                ' A single ring becomes a plain polygon. A piece with a hole has two rings and so
                ' becomes a poly-polygon, just as two separate pieces do.
                If Starts.Count = 1 Then
                    ClippedObj = New GK_Polygon With {.ObjType = Structures.DrawObjectType.Polygon}
                Else
                    ClippedObj = New GK_PolyPolygon With {.ObjType = Structures.DrawObjectType.PolyPolygon, .NumPointsPerPoly = Starts.ToArray}
                End If
                With ClippedObj
                    .Vertices = Verts.ToArray
                    .LineColor = PolyToClip.LineColor
                    .FillColor = PolyToClip.FillColor
                    .PenWidth = PolyToClip.PenWidth
                    .FillPolys = PolyToClip.FillPolys
                    ' Extents are computed after Vertices is set, because they are taken from the
                    ' vertices.
                    .CalcDrawingObjectExtents()
                End With
                ClippedLayer.Add(ClippedObj)
                ' The row is looked up by the source object's Index, so Index must match that
                ' object's row position in the source table.
                ClippedLayer.LayerDataTable.ImportRow(PolygonsToClip.LayerDataTable.Rows(PolyToClip.Index))
            Next
        Next
        Return ClippedLayer
    End Function
    ''' <summary>
    ''' Chooses the converter by ObjType. Any type not listed, such as a Z poly-polygon, gives
    ''' Nothing, and callers that use the result directly will then fail.
    ''' </summary>
    Public Function ConvertGKDrawObjectToGeometry(ByVal DrawObjectIn As GK_DrawingObject) As Geometry
        Dim TempVertices() As Structures.PointZ = DrawObjectIn.Vertices
        Select Case DrawObjectIn.ObjType
            Case Structures.DrawObjectType.Point, Structures.DrawObjectType.PointZ 'Point type draw objects
                Return ConvertGKPointToGeometry(DrawObjectIn)
            Case Structures.DrawObjectType.PolyLine, Structures.DrawObjectType.PolyLineZ 'PolyLine type draw objects
                Return ConvertGKPolylineToGeometry(DrawObjectIn)
            Case Structures.DrawObjectType.Polygon, Structures.DrawObjectType.PolygonZ 'Polygon type draw objects
                Return ConvertGKPolygonToGeometry(DrawObjectIn)
            Case Structures.DrawObjectType.PolyPolygon 'PolyPolygon type draw objects
                Return ConvertGKPolyPolygonToGeometry(DrawObjectIn)
            Case Else
                Return Nothing
        End Select


    End Function
    ''' <summary>
    ''' Only the first vertex is used, and any further vertices are ignored.
    ''' </summary>
    Public Function ConvertGKPointToGeometry(ByVal DrawObjectIn As GK_Polygon) As NetTopologySuite.Geometries.Point
        Dim TopologyCoordinate As New CoordinateZ
        TopologyCoordinate.X = DrawObjectIn.Vertices(0).X
        TopologyCoordinate.Y = DrawObjectIn.Vertices(0).Y
        TopologyCoordinate.Z = DrawObjectIn.Vertices(0).Z
        Return New GeometryFactory().CreatePoint(TopologyCoordinate)
    End Function
    ''' <summary>
    ''' Copies every vertex in order into a new coordinate array of the same length.
    ''' </summary>
    Public Function ConvertGKPolylineToGeometry(ByVal DrawObjectIn As GK_Polygon) As LineString
        Dim Counter As Integer = 0
        Dim TopologyCoordinates(DrawObjectIn.Vertices.GetUpperBound(0)) As CoordinateZ
        For Each pt As Structures.PointZ In DrawObjectIn.Vertices
            TopologyCoordinates(Counter) = New CoordinateZ
            TopologyCoordinates(Counter).X = pt.X
            TopologyCoordinates(Counter).Y = pt.Y
            TopologyCoordinates(Counter).Z = pt.Z
            Counter += 1
        Next
        Return New GeometryFactory().CreateLineString(TopologyCoordinates)
    End Function
    ''' <summary>
    ''' The vertices are used exactly as given, with no closing point added, so they must already
    ''' form a closed ring of at least four points, or NTS will refuse to build the ring.
    ''' </summary>
    Public Function ConvertGKPolygonToGeometry(ByVal DrawObjectIn As GK_Polygon) As Polygon
        Dim Counter As Integer = 0
        Dim TopologyCoordinates(DrawObjectIn.Vertices.GetUpperBound(0)) As CoordinateZ
        For Each pt As Structures.PointZ In DrawObjectIn.Vertices
            TopologyCoordinates(Counter) = New CoordinateZ
            TopologyCoordinates(Counter).X = pt.X
            TopologyCoordinates(Counter).Y = pt.Y
            TopologyCoordinates(Counter).Z = pt.Z
            Counter += 1
        Next
        Return New GeometryFactory().CreatePolygon(TopologyCoordinates)
    End Function
    ''' <summary>
    ''' Each ring named in NumPointsPerPoly becomes its own polygon in the result, with no holes. A
    ''' ring that lies inside another is therefore a separate overlapping polygon, not a hole.
    ''' </summary>
    Public Function ConvertGKPolyPolygonToGeometry(ByVal DrawObjectIn As GK_PolyPolygon) As MultiPolygon
        Dim Counter As Integer
        Dim NumPointsVar As Integer
        Dim NumPointsPerPolyLocal() As Integer = DrawObjectIn.NumPointsPerPoly
        Dim NumIndividualPolys As Integer = NumPointsPerPolyLocal.Count
        Dim TopologyPolygons As New List(Of Polygon)
        Dim TotalNumberOfPoints As Integer = DrawObjectIn.Vertices.Count
        Dim TempPointCounter As Integer = 0
        For Counter = 0 To NumIndividualPolys - 1
            ' NumPointsPerPoly holds start offsets, so a ring's length is the next start minus its
            ' own start. The last ring runs to the end of the vertex array. For example, starts
            ' {0, 5} with 12 vertices give rings of 5 and 7 points.
            If Counter = NumIndividualPolys - 1 Then
                NumPointsVar = TotalNumberOfPoints - NumPointsPerPolyLocal(Counter)
            Else
                NumPointsVar = NumPointsPerPolyLocal(Counter + 1) - NumPointsPerPolyLocal(Counter)
            End If

            Dim TempPoints((NumPointsVar - 1)) As Structures.PointZ
            Array.Copy(sourceArray:=DrawObjectIn.Vertices, sourceIndex:=NumPointsPerPolyLocal(Counter), destinationArray:=TempPoints, destinationIndex:=0, length:=NumPointsVar)
            'Make sure polygon is closed
            If Not (TempPoints(TempPoints.GetUpperBound(0)).X = TempPoints(0).X And TempPoints(TempPoints.GetUpperBound(0)).Y = TempPoints(0).Y) Then
                ' ReDim to the old Count grows the array by one slot, and that slot receives the
                ' first point to close the ring. Only X and Y are compared for this.
                ReDim Preserve TempPoints(TempPoints.Count)
                TempPoints(TempPoints.GetUpperBound(0)) = TempPoints(0)
            End If

            Dim TopologyCoordinates(TempPoints.GetUpperBound(0)) As CoordinateZ
            TempPointCounter = 0
            For Each pt As Structures.PointZ In TempPoints
                TopologyCoordinates(TempPointCounter) = New CoordinateZ
                TopologyCoordinates(TempPointCounter).X = pt.X
                TopologyCoordinates(TempPointCounter).Y = pt.Y
                TopologyCoordinates(TempPointCounter).Z = pt.Z
                TempPointCounter += 1
            Next
            ' Each closed ring becomes a polygon shell, and the polygons are collected into one
            ' MultiPolygon.
            Dim TempPoly As Polygon = New GeometryFactory().CreatePolygon(TopologyCoordinates)
            TopologyPolygons.Add(TempPoly)
        Next
        Return New GeometryFactory().CreateMultiPolygon(TopologyPolygons.ToArray)
    End Function
    '------------------------------------------------------------------
    Public Function GetBufferPolygonFromPoint(ByVal PointIn As Structures.PointZ, ByVal BufferMeters As Double) As Structures.PointZ()
        Dim TopologyCoordinate As New CoordinateZ
        TopologyCoordinate.X = PointIn.X
        TopologyCoordinate.Y = PointIn.Y
        TopologyCoordinate.Z = PointIn.Z
        Dim TempPoint As Point = New GeometryFactory().CreatePoint(TopologyCoordinate)
        Dim BufferedPoly As Geometries.Polygon = TempPoint.Buffer(BufferMeters)

        Dim BufferPoints(BufferedPoly.Coordinates.GetUpperBound(0)) As Structures.PointZ
        Dim BufferPointsCounter As Integer = 0

        BufferPointsCounter = 0
        For Each pt As Coordinate In BufferedPoly.Coordinates
            ' PointZ is filled field by field in the pre-sized array, one entry per buffer
            ' coordinate.
            BufferPoints(BufferPointsCounter).X = pt.X
            BufferPoints(BufferPointsCounter).Y = pt.Y
            BufferPoints(BufferPointsCounter).Z = pt.Z
            BufferPointsCounter += 1
        Next
        Return BufferPoints
    End Function
    ''' <summary>
    ''' The line is buffered on both sides by the distance. The returned array is the polygon's
    ''' Coordinates, so any holes come after the shell, with no marker of where each begins.
    ''' </summary>
    Public Function GetBufferPolygonFromLine(ByVal OuterPoints() As Structures.PointZ, ByVal BufferMeters As Double) As Structures.PointZ()
        Dim Counter As Integer = 0
        Dim TopologyCoordinates(OuterPoints.GetUpperBound(0)) As CoordinateZ
        For Each pt As Structures.PointZ In OuterPoints
            TopologyCoordinates(Counter) = New CoordinateZ
            TopologyCoordinates(Counter).X = pt.X
            TopologyCoordinates(Counter).Y = pt.Y
            TopologyCoordinates(Counter).Z = pt.Z
            Counter += 1
        Next
        Dim TempLine As LineString = New GeometryFactory().CreateLineString(TopologyCoordinates)
        Dim BufferedPoly As Geometries.Polygon = TempLine.Buffer(BufferMeters)

        Dim BufferPoints(BufferedPoly.Coordinates.GetUpperBound(0)) As Structures.PointZ
        Dim BufferPointsCounter As Integer = 0

        BufferPointsCounter = 0
        For Each pt As Coordinate In BufferedPoly.Coordinates
            BufferPoints(BufferPointsCounter).X = pt.X
            BufferPoints(BufferPointsCounter).Y = pt.Y
            BufferPoints(BufferPointsCounter).Z = pt.Z
            BufferPointsCounter += 1
        Next
        Return BufferPoints
    End Function
    ''' <summary>
    ''' The input must be a closed ring, because it goes straight to CreatePolygon. A negative
    ''' distance shrinks the polygon instead of growing it.
    ''' </summary>
    Public Function GetBufferPolygonFromPolygon(ByVal OuterPoints() As Structures.PointZ, ByVal BufferMeters As Double) As Structures.PointZ()
        Dim Counter As Integer = 0
        Dim TopologyCoordinates(OuterPoints.GetUpperBound(0)) As CoordinateZ
        For Each pt As Structures.PointZ In OuterPoints
            TopologyCoordinates(Counter) = New CoordinateZ
            TopologyCoordinates(Counter).X = pt.X
            TopologyCoordinates(Counter).Y = pt.Y
            TopologyCoordinates(Counter).Z = pt.Z
            Counter += 1
        Next
        Dim TempPoly As Polygon = New GeometryFactory().CreatePolygon(TopologyCoordinates)
        Dim BufferedPoly As Geometries.Polygon = TempPoly.Buffer(BufferMeters)

        Dim BufferPoints(BufferedPoly.Coordinates.GetUpperBound(0)) As Structures.PointZ
        Dim BufferPointsCounter As Integer = 0

        BufferPointsCounter = 0
        For Each pt As Coordinate In BufferedPoly.Coordinates
            BufferPoints(BufferPointsCounter).X = pt.X
            BufferPoints(BufferPointsCounter).Y = pt.Y
            BufferPoints(BufferPointsCounter).Z = pt.Z
            BufferPointsCounter += 1
        Next
        Return BufferPoints
    End Function
    Public Function GetBufferPolygonFromPolyPolygon(ByVal PolyPolyIn As GK_PolyPolygon, ByVal BufferMeters As Double) As GK_DrawingObject
        Dim Counter As Integer = 0
        Dim NumPointsVar As Integer = 0
        Dim ThisGeometryFactory As New GeometryFactory
        Dim TopologyPolygons As New List(Of Polygon)
        ' The input is converted first, with each ring as its own polygon, and the whole
        ' multipolygon is buffered at once, so parts that overlap after growing are merged.
        Dim TempMultiPoly As MultiPolygon = ConvertGKPolyPolygonToGeometry(PolyPolyIn)
        Dim BufferedPolyGeometry = DirectCast(TempMultiPoly, Geometry).Buffer(BufferMeters)
        ' The type name decides the output: one polygon becomes a GK_Polygon, several become a
        ' GK_PolyPolygon, and anything else, such as an empty result, gives Nothing.
        Select Case BufferedPolyGeometry.GeometryType
            Case "Polygon" ' A single polygon was created
                Dim BufferedPoly = DirectCast(BufferedPolyGeometry, Polygon)
                Dim BufferPoints(BufferedPoly.Coordinates.GetUpperBound(0)) As Structures.PointZ
                Dim BufferPointsCounter As Integer = 0
                BufferPointsCounter = 0
                ' A polygon's Coordinates list the shell and then any holes, so the holes end up
                ' in the same single vertex array.
                For Each pt As Coordinate In BufferedPoly.Coordinates
                    BufferPoints(BufferPointsCounter).X = pt.X
                    BufferPoints(BufferPointsCounter).Y = pt.Y
                    BufferPoints(BufferPointsCounter).Z = pt.Z
                    BufferPointsCounter += 1
                Next
                Dim ReturnPoly As New GK_Polygon
                With ReturnPoly
                    .ObjType = Structures.DrawObjectType.Polygon
                    .Vertices = BufferPoints
                    .CalcDrawingObjectExtents()
                    Dim TempCircum As Double = .Circumference
                    Dim TempArea As Double = .Area
                    If .Area < 0 Then ' Shapefile specifications require all polygons are oriented clockwise.
                        ' Reversing the vertices flips the sign of the area. Extents need no
                        ' update, because the set of points is unchanged.
                        Array.Reverse(.Vertices)
                        TempArea = .Area
                    End If
                End With
                Return ReturnPoly
            Case "MultiPolygon" ' More than one polygon was created
                Dim BufferedMultiPoly = DirectCast(BufferedPolyGeometry, MultiPolygon)
                Dim NumIndividualPolys As Integer = BufferedMultiPoly.Count 'Get the number of polygons created by the buffer process
                Dim Geoms As Integer = BufferedMultiPoly.NumGeometries 'Get the number of polygons created by the buffer process
                Dim TopologyPolyCoords(DirectCast(BufferedMultiPoly, GeometryCollection).Coordinates.GetUpperBound(0)) As Structures.PointZ
                Dim NumPointsPerPolyLocal As New List(Of Integer)
                Dim BufferPointsCounter As Integer = 0
                ' All coordinates of all polygons are flattened into one array in polygon order,
                ' which is the order the offsets below assume.
                For Each pt As Coordinate In DirectCast(BufferedMultiPoly, GeometryCollection).Coordinates
                    TopologyPolyCoords(BufferPointsCounter).X = pt.X
                    TopologyPolyCoords(BufferPointsCounter).Y = pt.Y
                    TopologyPolyCoords(BufferPointsCounter).Z = pt.Z
                    BufferPointsCounter += 1
                Next
                Dim ReturnPolyPoly As New GK_PolyPolygon
                NumPointsPerPolyLocal.Add(0)
                For Each Poly As Geometry In DirectCast(BufferedMultiPoly, GeometryCollection).Geometries
                    ' Each entry is the previous entry plus the size of the current polygon, which
                    ' gives running totals. For example, polygons of 33 and 17 coordinates give
                    ' {0, 33, 50}.
                    NumPointsPerPolyLocal.Add(NumPointsPerPolyLocal(NumPointsPerPolyLocal.Count - 1) + Poly.Coordinates.Count)
                Next
                NumIndividualPolys = NumPointsPerPolyLocal.Count - 1
                ' The final entry, the total count, is removed, which leaves the start offsets {0,
                ' 33}. Offsets are kept per polygon, not per ring, so a polygon's holes stay
                ' inside its range.
                NumPointsPerPolyLocal.RemoveAt(NumIndividualPolys)
                With ReturnPolyPoly
                    .ObjType = Structures.DrawObjectType.PolyPolygon
                    .Vertices = TopologyPolyCoords
                    .NumPointsPerPoly = NumPointsPerPolyLocal.ToArray
                    .CalcDrawingObjectExtents()
                    Dim TempCircum As Double = .Circumference
                    Dim TempArea As Double = .Area
                End With
                Return ReturnPolyPoly
            Case Else
                Return Nothing
        End Select
    End Function
    Public Function GetConvexHull(ByVal PointsIn() As Structures.PointZ) As Structures.PointZ()
        Dim Counter As Integer = 0
        Dim TopologyCoordinates(PointsIn.GetUpperBound(0)) As CoordinateZ
        For Each pt As Structures.PointZ In PointsIn
            TopologyCoordinates(Counter) = New CoordinateZ
            TopologyCoordinates(Counter).X = pt.X
            TopologyCoordinates(Counter).Y = pt.Y
            TopologyCoordinates(Counter).Z = pt.Z
            Counter += 1
        Next
        ' The Z value of each point is carried into the multipoint, but the hull only looks at X
        ' and Y.
        Dim tempMultiPt As MultiPoint = New GeometryFactory().CreateMultiPointFromCoords(TopologyCoordinates)

        ' NTS gives the hull as a closed ring.
        Return New ConvexHull(tempMultiPt).GetConvexHull().Coordinates.Select(Function(c) New Structures.PointZ With {.X = c.X, .Y = c.Y, .Z = c.Z}).ToArray

    End Function
End Class
