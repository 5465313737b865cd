' Turns scattered XYZ points into a raster surface by Delaunay triangulation and planar
' interpolation, and can export the same triangles as a polygon layer. CreateTriangulationSurface
' removes duplicate positions, sorts the points by X and grows the triangulation in one sweep. It
' then rasterises each finished triangle and leaves the vertices and triangles in the Vertex and
' Triangle buffers. SaveTINLayer only reads those buffers, so it must be called after
' CreateTriangulationSurface on the same instance. While it runs, the Progress event reports a
' stage name and a percentage.
Namespace GKSurfacing

    Public Class Triangulation

        Public Event Progress(ByVal [Process] As String, ByVal Progress As Integer)

        Structure dVertex
            Dim x As Integer
            Dim y As Integer
            Dim z As Single
        End Structure

        Structure dTriangle
            Dim vv0 As Integer
            Dim vv1 As Integer
            Dim vv2 As Integer
        End Structure

        Dim MaxVertices As Integer = 400000
        Dim MaxTriangles As Integer = 800000

        Private Vertex() As dVertex
        Private Triangle() As dTriangle


        ''' <summary>
        ''' Emits one polygon for each Triangle slot from 1 to NumberofTriangles - 1, plus a data
        ''' row in the same order holding the mean Z of its corners; corners at 10, 20 and 30 give
        ''' AvgHeight 20.
        ''' </summary>
        Public Function SaveTINLayer(ByVal NewDrawingName As String, ByVal NumberOfVertices As Integer, ByVal NumberofTriangles As Integer) As GK_DrawingLayer

            Dim i As Integer
            Dim Item As GK_Polygon
            Dim SHPOutput As New GK_DrawingLayer
            ' The table takes the drawing name with a .dbf extension, so "tin.shp" names it
            ' "tin.dbf".
            Dim VectorDataTable As New System.Data.DataTable(IO.Path.ChangeExtension(NewDrawingName, ".dbf"))

            VectorDataTable.Columns.Add("AvgHeight", System.Type.GetType("System.Double"))

            SHPOutput.LayerSource = LayerSource.SHPFile
            SHPOutput.LayerDataTable = VectorDataTable

            Dim NewRow As System.Data.DataRow

            'Save Triangle Layer

            For i = 1 To NumberofTriangles - 1
                Item = New GK_Polygon
                ReDim Item.Vertices(2)

                ' Vertex X and Y were rounded to Integer when the buffer was filled, so polygon
                ' corners are whole numbers even when the input points were not.
                Item.Vertices(0).X = Me.Vertex(Triangle(i).vv0).x
                Item.Vertices(0).Y = Me.Vertex(Triangle(i).vv0).y
                Item.Vertices(0).Z = Me.Vertex(Triangle(i).vv0).z

                Item.Vertices(1).X = Me.Vertex(Triangle(i).vv1).x
                Item.Vertices(1).Y = Me.Vertex(Triangle(i).vv1).y
                Item.Vertices(1).Z = Me.Vertex(Triangle(i).vv1).z

                Item.Vertices(2).X = Me.Vertex(Triangle(i).vv2).x
                Item.Vertices(2).Y = Me.Vertex(Triangle(i).vv2).y
                Item.Vertices(2).Z = Me.Vertex(Triangle(i).vv2).z


                Item.Index = i
                SHPOutput.Add(Item)

                NewRow = VectorDataTable.NewRow
                NewRow.Item(0) = (Item.Vertices(0).Z + Item.Vertices(1).Z + Item.Vertices(2).Z) / 3
                SHPOutput.LayerDataTable.Rows.Add(NewRow)
            Next

            Return SHPOutput


        End Function

        ''' <summary>
        ''' Delaunay triangulation of the points (Bowyer-Watson, points taken in order of X), then
        ''' each cell centre inside a triangle gets the value of the triangle's plane. Cells outside
        ''' every triangle are null. The triangles stay in the Vertex and Triangle buffers for
        ''' SaveTINLayer. With RaiseProgress the Progress event reports each stage.
        ''' </summary>
        Public Function CreateTriangulationSurface(ByVal OutputGridPath As String, ByVal Points() As Structures.PointZ, _
                                                   ByVal ULX As Double, ByVal ULY As Double, ByVal LRX As Double, ByVal LRY As Double, _
                                                   ByVal CellSizeX As Double, ByVal CellSizeY As Double, ByVal Units As String, _
                                                   ByVal DecimalPrecision As Integer, ByVal RaiseProgress As Boolean) As GK_RasterLayer
            ' Repeated positions keep their first value.
            Dim Seen As New HashSet(Of String)
            Dim Pts As New List(Of Structures.PointZ)
            For Each p As Structures.PointZ In Points
                ' The key uses round-trip formatting, so two points merge only when both
                ' coordinates are the very same Double.
                If Seen.Add(p.X.ToString("R") & "|" & p.Y.ToString("R")) Then Pts.Add(p)
            Next
            Pts.Sort(Function(a, b) a.X.CompareTo(b.X))
            Dim n As Integer = Pts.Count
            ' Slots n to n + 2 are kept for the corners of the enclosing triangle.
            Dim px(n + 2) As Double, py(n + 2) As Double, pz(n + 2) As Double
            Dim minX As Double = Double.MaxValue, minY As Double = Double.MaxValue, maxX As Double = Double.MinValue, maxY As Double = Double.MinValue
            For i As Integer = 0 To n - 1
                px(i) = Pts(i).X : py(i) = Pts(i).Y : pz(i) = Pts(i).Z
                minX = Math.Min(minX, px(i)) : maxX = Math.Max(maxX, px(i))
                minY = Math.Min(minY, py(i)) : maxY = Math.Max(maxY, py(i))
            Next
            ' A triangle far around all points starts the triangulation; triangles touching its
            ' corners (indexes n to n + 2) are dropped at the end.
            Dim dMax As Double = Math.Max(Math.Max(maxX - minX, maxY - minY), 1)
            ' Because dMax is floored at 1, the enclosing triangle has a size even for no points,
            ' one point or points on a line. For points spanning 0 to 10 on both axes, dMax is 10
            ' and the corners are (-195, -5), (5, 205) and (205, -5).
            Dim midX As Double = (minX + maxX) / 2, midY As Double = (minY + maxY) / 2
            px(n) = midX - 20 * dMax : py(n) = midY - dMax
            px(n + 1) = midX : py(n + 1) = midY + 20 * dMax
            px(n + 2) = midX + 20 * dMax : py(n + 2) = midY - dMax

            Dim Open As New List(Of Double()) ' v0, v1, v2, circumcentre x, y, radius squared
            Dim Done As New List(Of Double())
            Open.Add(Circum(n, n + 1, n + 2, px, py))
            ' Each point removes every open triangle whose circumcircle holds it. The boundary
            ' edges of the resulting cavity are then joined to the point as new open triangles.
            For i As Integer = 0 To n - 1
                Dim Edges As New Dictionary(Of Long, Integer())
                Dim k As Integer = 0
                While k < Open.Count
                    Dim t As Double() = Open(k)
                    Dim dx As Double = px(i) - t(3)
                    ' Points come in order of X, so a circle wholly left of this point is final.
                    If dx > 0 AndAlso dx * dx > t(5) Then
                        Done.Add(t)
                        Open.RemoveAt(k)
                        Continue While
                    End If
                    Dim dy As Double = py(i) - t(4)
                    ' A collinear triangle from Circum carries radius squared Double.MaxValue. It
                    ' is never retired by the test above, and for any finite offset the next point
                    ' finds it inside and removes it.
                    If dx * dx + dy * dy <= t(5) Then
                        For e As Integer = 0 To 2
                            Dim a As Integer = CInt(t(e)), b As Integer = CInt(t((e + 1) Mod 3))
                            ' Each undirected edge gets a single key because both indexes are
                            ' below n + 3; with n = 5, edge (2, 7) or (7, 2) is 2 × 8 + 7 = 23. An
                            ' edge shared by two removed triangles is seen twice and cancels, so
                            ' only the cavity boundary survives.
                            Dim key As Long = CLng(Math.Min(a, b)) * (n + 3) + Math.Max(a, b)
                            If Edges.ContainsKey(key) Then Edges.Remove(key) Else Edges.Add(key, {a, b})
                        Next
                        Open.RemoveAt(k)
                        Continue While
                    End If
                    k += 1
                End While
                For Each e As Integer() In Edges.Values
                    Open.Add(Circum(e(0), e(1), i, px, py))
                Next
                ' Reports at every thousandth point, starting with the first; with n = 2500, point
                ' 2000 reports 80.
                If RaiseProgress AndAlso i Mod 1000 = 0 Then RaiseEvent Progress("Triangulating", CInt(i / n * 100))
            Next
            ' Triangles still open after the last point are final too. After that, any triangle
            ' that uses a corner of the enclosing triangle is discarded.
            Done.AddRange(Open)
            Done.RemoveAll(Function(t) t(0) >= n OrElse t(1) >= n OrElse t(2) >= n)

            ' The buffers SaveTINLayer reads: vertices from 0, triangles from 1.
            ReDim Vertex(Math.Max(n - 1, 0))
            For i As Integer = 0 To n - 1
                ' CInt rounds half to even, so 12.5 is stored as 12 and 13.5 as 14. The
                ' rasterising below still uses the unrounded px and py.
                Vertex(i).x = CInt(px(i)) : Vertex(i).y = CInt(py(i)) : Vertex(i).z = CSng(pz(i))
            Next
            ' Slot 0 stays empty, matching SaveTINLayer's loop, which starts at 1.
            ReDim Triangle(Done.Count)
            For t As Integer = 0 To Done.Count - 1
                Triangle(t + 1).vv0 = CInt(Done(t)(0)) : Triangle(t + 1).vv1 = CInt(Done(t)(1)) : Triangle(t + 1).vv2 = CInt(Done(t)(2))
            Next

            ' Math.Round also rounds half to even, so a 105-wide extent with 10-unit cells gives
            ' 10 columns. Vals is indexed (column, row), with row 0 at ULY.
            Dim Cols As Integer = Math.Max(1, CInt(Math.Round((LRX - ULX) / CellSizeX)))
            Dim Rows As Integer = Math.Max(1, CInt(Math.Round((ULY - LRY) / CellSizeY)))
            Dim Vals(Cols - 1, Rows - 1) As Single
            For c As Integer = 0 To Cols - 1
                For r As Integer = 0 To Rows - 1
                    Vals(c, r) = SingleNullVal
                Next
            Next
            Dim Count As Integer = 0
            For Each t As Double() In Done
                Dim a As Integer = CInt(t(0)), b As Integer = CInt(t(1)), d As Integer = CInt(t(2))
                ' det is twice the signed area of the triangle. Zero means the three points are
                ' collinear, and such a triangle covers no cell centre.
                Dim det As Double = (py(b) - py(d)) * (px(a) - px(d)) + (px(d) - px(b)) * (py(a) - py(d))
                If det = 0 Then Continue For
                ' The centre of cell c lies at ULX + (c + 0.5) × CellSizeX, hence the half cell
                ' subtracted here. With ULX 0, 10-wide cells and a leftmost corner at 23, 2.3 −
                ' 0.5 floors to column 1. An extra edge cell may be included, which the test below
                ' rejects, and the range is clamped to the grid.
                Dim c0 As Integer = Math.Max(0, CInt(Math.Floor((Math.Min(px(a), Math.Min(px(b), px(d))) - ULX) / CellSizeX - 0.5)))
                Dim c1 As Integer = Math.Min(Cols - 1, CInt(Math.Ceiling((Math.Max(px(a), Math.Max(px(b), px(d))) - ULX) / CellSizeX - 0.5)))
                Dim r0 As Integer = Math.Max(0, CInt(Math.Floor((ULY - Math.Max(py(a), Math.Max(py(b), py(d)))) / CellSizeY - 0.5)))
                Dim r1 As Integer = Math.Min(Rows - 1, CInt(Math.Ceiling((ULY - Math.Min(py(a), Math.Min(py(b), py(d)))) / CellSizeY - 0.5)))
                For c As Integer = c0 To c1
                    Dim x As Double = ULX + (c + 0.5) * CellSizeX
                    For r As Integer = r0 To r1
                        Dim y As Double = ULY - (r + 0.5) * CellSizeY
                        ' l1, l2 and l3 are the barycentric weights of the cell centre; at corner
                        ' a they are 1, 0 and 0, so the value there is pz(a). The tolerance keeps
                        ' centres that lie on an edge despite rounding. A centre on a shared edge
                        ' is written twice with the same value, because along an edge only that
                        ' edge's two end heights count.
                        Dim l1 As Double = ((py(b) - py(d)) * (x - px(d)) + (px(d) - px(b)) * (y - py(d))) / det
                        Dim l2 As Double = ((py(d) - py(a)) * (x - px(d)) + (px(a) - px(d)) * (y - py(d))) / det
                        Dim l3 As Double = 1 - l1 - l2
                        If l1 >= -0.000000001 AndAlso l2 >= -0.000000001 AndAlso l3 >= -0.000000001 Then
                            Vals(c, r) = CSng(l1 * pz(a) + l2 * pz(b) + l3 * pz(d))
                        End If
                    Next
                Next
                ' Degenerate triangles skip this counter, so Count tracks only rasterised
                ' triangles.
                Count += 1
                If RaiseProgress AndAlso Count Mod 1000 = 0 Then RaiseEvent Progress("Surfacing", CInt(Count / Done.Count * 100))
            Next
            If RaiseProgress Then RaiseEvent Progress("", 0)

            Return SurfaceGrid.BuildRasterLayer(OutputGridPath, ULX, ULY, CellSizeX, CellSizeY, Vals, Units, DecimalPrecision)
        End Function

        ''' <summary>
        ''' Triangle a, b, c with its circumcircle: {a, b, c, centre x, centre y, radius squared}.
        ''' </summary>
        Private Shared Function Circum(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer, ByVal px() As Double, ByVal py() As Double) As Double()
            ' Works relative to corner a: d is twice the cross product of ab and ac, and is zero
            ' when they are collinear. For a (0,0), b (2,0) and c (0,2), d = 8 and the centre is
            ' (1, 1) with radius squared 2.
            Dim ax As Double = px(a), ay As Double = py(a)
            Dim bx As Double = px(b) - ax, by As Double = py(b) - ay
            Dim cx As Double = px(c) - ax, cy As Double = py(c) - ay
            Dim d As Double = 2 * (bx * cy - by * cx)
            If d = 0 Then Return {a, b, c, ax, ay, Double.MaxValue}
            Dim ux As Double = (cy * (bx * bx + by * by) - by * (cx * cx + cy * cy)) / d
            Dim uy As Double = (bx * (cx * cx + cy * cy) - cx * (bx * bx + by * by)) / d
            Return {a, b, c, ax + ux, ay + uy, ux * ux + uy * uy}
        End Function

    End Class

End Namespace
