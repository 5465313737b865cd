''' <summary>
''' Turns a raster grid of heights into contour segments and returns them as a drawing layer.
''' CreateContours builds the layer and its attribute table, converts column and row indices into
''' map X and Y coordinates, and hands the grid and the ascending break levels to Conrec. Conrec
''' splits each grid cell into four triangles around the cell centre and finds where each break
''' level crosses them. It passes every segment it finds to VecOut, which adds the segment to the
''' shared layer DestDraw as a two-point polyline with a ZVal row. VecOutCombine and the nested
''' CPolygon class instead chain segments whose ends meet into longer vertex lists held in
''' CPolygons.
''' </summary>
Public Class Vectorize

    ''' <summary>
    ''' Layer being filled by the current CreateContours call; VecOut appends to it, so it is
    ''' replaced at the start of each run.
    ''' </summary>
    Dim DestDraw As GK_DrawingLayer
    ''' <summary>
    ''' Chains of joined segments built by VecOutCombine; nothing in this class clears it, so chains
    ''' accumulate across calls.
    ''' </summary>
    Dim CPolygons As New List(Of CPolygon)
    ''' <summary>
    ''' A growing chain of contour vertices at one level: StartNew seeds it with a segment, and
    ''' CheckForConnection decides whether another segment continues it.
    ''' </summary>
    Private Class CPolygon
        Dim _ZLevel As Single
        Dim _Vertices As List(Of Structures.PointZ)
        Dim _IsClosed As Boolean
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Must be called before Vertices or CheckForConnection are used, because the vertex list
        ''' is only created here; it also sets the closed flag to False.
        ''' </summary>
        Public Sub StartNew(ByVal V1 As Structures.PointZ, ByVal V2 As Structures.PointZ)
            _IsClosed = False
            _Vertices = New List(Of Structures.PointZ)
            _Vertices.Add(V1)
            _Vertices.Add(V2)
        End Sub
        ''' <summary>
        ''' The backing field is Single, so a Double assigned here is narrowed, and
        ''' CheckForConnection compares point Z values against that narrowed value.
        ''' </summary>
        Public Property ZLevel() As Double
            Get
                Return _ZLevel
            End Get
            Set(ByVal value As Double)
                _ZLevel = value
            End Set
        End Property
        Public ReadOnly Property IsClosed() As Boolean
            Get
                Return _IsClosed
            End Get
        End Property
        Public Property Vertices() As List(Of Structures.PointZ)
            Get
                Return _Vertices
            End Get
            Set(ByVal value As List(Of Structures.PointZ))
                _Vertices = value
            End Set
        End Property
        ''' <summary>
        ''' Returns 0 when the new segment does not continue this chain and 1 when its start point
        ''' meets the chain's last vertex and its Z equals ZLevel. It returns 2 when, in addition,
        ''' its end point meets the chain's first vertex at the same Z, which would close the ring.
        ''' </summary>
        Public Function CheckForConnection(ByVal NewPoint1 As Structures.PointZ, ByVal NewPoint2 As Structures.PointZ) As Integer
            ' X and Y are matched within this tolerance rather than exactly, since segment ends
            ' come from separate interpolations; for a last vertex at (5, 5), a start point at
            ' (5.0004, 5) differs by 0.0004 on X and counts as a match.
            Dim Tolerence As Single = 0.001
            Dim ReturnVal As Integer = 0
            Dim FirstPoint As Structures.PointZ = _Vertices(0)
            Dim LastPt As Structures.PointZ = _Vertices(_Vertices.Count - 1)
            Dim Test1 As Double = Math.Abs(NewPoint1.X - LastPt.X)
            Dim Test2 As Double = Math.Abs(NewPoint1.Y - LastPt.Y)
            Dim NewPointMatchesLast As Boolean = Test1 < Tolerence And Test2 < Tolerence
            Test1 = Math.Abs(NewPoint2.X - FirstPoint.X)
            Test2 = Math.Abs(NewPoint2.Y - FirstPoint.Y)
            Dim NewPointMatchesFirst As Boolean = Test1 < Tolerence And Test2 < Tolerence
            ' Z is compared exactly, not within the tolerance, so only segments from the same
            ' level join; the closing test is reached only after the start point has matched.
            If NewPointMatchesLast And NewPoint1.Z = _ZLevel Then
                ReturnVal = 1
                If NewPointMatchesFirst And NewPoint2.Z = _ZLevel Then
                    ReturnVal = 2
                End If
            End If
            Return ReturnVal
        End Function

    End Class



    ''' <summary>
    ''' The first NumberOfBreaks entries of BreakPoints are the contour levels. They must be
    ''' strictly ascending, or Conrec shows an error and the returned layer stays empty.
    ''' OutputDrawing becomes the layer name.
    ''' </summary>
    Public Function CreateContours(ByVal InputRaster As GK_RasterLayer, ByRef OutputDrawing As String, ByVal NumberOfBreaks As Integer, ByVal BreakPoints() As Single) As GK_DrawingLayer

        Dim I As Integer
        Dim X(), Y() As Double
        Dim MaxX, MaxY As Integer
        Dim TLX, TLY As Double
        Dim XRes, YRes As Double

        DestDraw = New GK_DrawingLayer
        Dim NewDt As New DataTable
        Dim NewColumn As DataColumn
        Dim colPk(0) As DataColumn
        Dim NewColType As Type

        ' Each segment gets one attribute row: ZVal holds its contour level, and GKT_IDX, the
        ' read-only primary key, ties the row to its drawing object.
        NewColumn = New DataColumn()
        NewColumn.ColumnName = "ZVal"
        NewColumn.ReadOnly = False
        NewColType = Type.GetType("System.Single")
        NewColumn.DataType = NewColType
        NewDt.Columns.Add(NewColumn)

        NewColumn = New DataColumn()
        NewColumn.ColumnName = "GKT_IDX"
        NewColumn.ReadOnly = True
        NewColType = Type.GetType("System.Int32")
        NewColumn.DataType = NewColType
        NewDt.Columns.Add(NewColumn)
        colPk(0) = NewColumn
        NewDt.PrimaryKey = colPk

        DestDraw.LayerDataTable = NewDt
        DestDraw.LayerName = OutputDrawing
        DestDraw.Visible = True
        DestDraw.LayerSource = Structures.LayerSource.SHPFile
        TLX = InputRaster.UpperLeftX
        TLY = InputRaster.UpperLeftY
        XRes = InputRaster.XResolution
        YRes = InputRaster.YResolution
        ' Grid nodes run from 0 to width-1 and from 0 to height-1. These maxima become Conrec's
        ' cell counts, so a 100 by 80 raster gives 99 by 79 cells.
        MaxX = InputRaster.RasterWidth - 1
        MaxY = InputRaster.RasterHeight - 1

        ReDim X(MaxX)
        ReDim Y(MaxY)
        ' Node X grows east from the upper-left corner by one resolution step per column.
        For I = 0 To MaxX
            X(I) = TLX + (I * XRes)
        Next

        ' Node Y decreases downward from the upper edge; with an upper-left Y of 500 and a Y
        ' resolution of 10, row 3 lies at 470.
        For I = 0 To MaxY
            Y(I) = TLY - (I * YRes)
        Next

        ' The raster values are indexed by column, then row, matching the X and Y arrays.
        Conrec(InputRaster.RasterVals, MaxX, MaxY, X, Y, BreakPoints, NumberOfBreaks, BreakPoints(0))
        Return DestDraw
    End Function
    ''' <summary>
    ''' Stores one contour segment as its own two-vertex polyline in DestDraw and adds its attribute
    ''' row. Segments are not joined here, so a closed contour becomes many short objects.
    ''' </summary>
    Private Sub VecOut(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal Z As Single)

        Dim NewPLine As New GK_PolyLine
        Dim Testpt(1) As Structures.PointZ
        Dim NumPtsPerPoly(0) As Integer

        Testpt(0).X = x1
        Testpt(0).Y = y1
        Testpt(1).X = x2
        Testpt(1).Y = y2
        NewPLine.ObjectCount = 1
        NewPLine.Vertices = Testpt
        NewPLine.Parent = DestDraw.LayerName
        NewPLine.ObjType = Structures.DrawObjectType.PolyLine
        NewPLine.ObjectCount = 1
        NumPtsPerPoly(0) = 0
        NewPLine.LoadNumPointsPerPoly = NumPtsPerPoly
        NewPLine.Vertices = Testpt
        NewPLine.CalcDrawingObjectExtents()
        NewPLine.LineColor = Drawing.Color.Black
        DestDraw.Add(NewPLine)
        ' The key comes from the layer's object count read just after the add, so each row follows
        ' the object it describes; keys stay distinct as long as each add raises the count.
        Dim NewDataRow = DestDraw.LayerDataTable.NewRow
        NewDataRow.Item("ZVal") = Z
        NewDataRow.Item("GKT_IDX") = DestDraw.Count
        DestDraw.LayerDataTable.Rows.Add(NewDataRow)
    End Sub
    ''' <summary>
    ''' Alternative to VecOut: appends the segment to an existing chain in CPolygons when its start
    ''' meets a chain's end, or starts a new chain otherwise.
    ''' </summary>
    Private Sub VecOutCombine(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal Z As Single, ByVal LoopX As Integer, ByVal LoopY As Integer)


        Dim NewValue As Integer
        Dim NewPoint1 As Structures.PointZ
        Dim NewPoint2 As Structures.PointZ
        NewPoint1.X = x1
        NewPoint1.Y = y1
        NewPoint1.Z = Z
        NewPoint2.X = x2
        NewPoint2.Y = y2
        NewPoint2.Z = Z
        Dim I As Integer


        ' The first segment seeds the list and sets the chain's level from the segment's Z.
        If CPolygons.Count = 0 Then
            Dim NewCPoly As New CPolygon
            NewCPoly.StartNew(NewPoint1, NewPoint2)
            NewCPoly.ZLevel = NewPoint1.Z
            CPolygons.Add(NewCPoly)
            Exit Sub
        End If

        I = 0
        For Each MultiPol As CPolygon In CPolygons
            NewValue = MultiPol.CheckForConnection(NewPoint1, NewPoint2)
            If NewValue > 0 Then Exit For
            I += 1
        Next

        Select Case NewValue
            Case 0
                'start a new polygon.
                Dim NewCPoly As New CPolygon
                NewCPoly.StartNew(NewPoint1, NewPoint2)
                CPolygons.Add(NewCPoly)

            Case 1
                'add vertex at the end of current polygon
                CPolygons(I).Vertices.Add(NewPoint2)

            ' A closing segment is appended the same way as in case 1; IsClosed is not changed
            ' here.
            Case 2
                'This one connects polygons together
                CPolygons(I).Vertices.Add(NewPoint2)
            Case Else
                Exit Sub
        End Select

    End Sub




    ''' <summary>
    ''' Marches across the grid cell by cell. d holds node values indexed (column, row), and Wid and
    ''' High are cell counts, so d, x and y need Wid+1 and High+1 entries. z holds nc ascending
    ''' contour levels, and each crossing found is passed straight to VecOut.
    ''' </summary>
    Private Sub Conrec(ByVal d(,) As Single, ByVal Wid As Integer, ByVal High As Integer, ByVal x() As Double, ByVal y() As Double, ByVal z() As Single, ByVal nc As Integer, ByVal NoDataVal As Single)

        Dim m1, m2, m3, case_value As Integer
        Dim h(4) As Single
        Dim sh(4) As Single
        Dim xh(4) As Single
        Dim yh(4) As Single
        ' Column and row offsets of corners 1 to 4 from the cell's lower-index node: corner 1 is
        ' (m, j), 2 is (m+1, j), 3 is (m+1, j+1) and 4 is (m, j+1).
        Dim im() As Single = {0, 1, 1, 0}
        Dim jm() As Single = {0, 0, 1, 1}
        ' Drawing case looked up from the sign codes of a triangle's vertices (m1, centre m2, m3),
        ' each 0 below, 1 on or 2 above the level. Case 0 draws nothing, and cases 1 to 3 draw a
        ' side lying on the level. Cases 4 to 6 join a vertex on the level to a crossing on the
        ' opposite side, and cases 7 to 9 join two side crossings.
        Dim castab(0 To 2, 0 To 2, 0 To 2) As Integer
        Dim bError As Boolean

        castab(0, 0, 0) = 0
        castab(0, 0, 1) = 0
        castab(0, 0, 2) = 8
        castab(0, 1, 0) = 0
        castab(0, 1, 1) = 2
        castab(0, 1, 2) = 5
        castab(0, 2, 0) = 7
        castab(0, 2, 1) = 6
        castab(0, 2, 2) = 9
        castab(1, 0, 0) = 0
        castab(1, 0, 1) = 3
        castab(1, 0, 2) = 4
        castab(1, 1, 0) = 1
        castab(1, 1, 1) = 3
        castab(1, 1, 2) = 1
        castab(1, 2, 0) = 4
        castab(1, 2, 1) = 3
        castab(1, 2, 2) = 0
        castab(2, 0, 0) = 9
        castab(2, 0, 1) = 6
        castab(2, 0, 2) = 7
        castab(2, 1, 0) = 5
        castab(2, 1, 1) = 2
        castab(2, 1, 2) = 0
        castab(2, 2, 0) = 8
        castab(2, 2, 1) = 0
        castab(2, 2, 2) = 0
        Dim j, k, m As Integer
        Dim corner, tri As Integer
        bError = False

        'check for errors in the input parameters

        If (Wid <= 0 Or High <= 0) Then bError = True
        If (nc <= 0) Then bError = True

        Dim Zmin, Zmax As Double

        ' Levels must be strictly ascending, which the per-cell range tests below rely on; for
        ' example, {10, 20, 20} is rejected because the third value is not above the second.
        For k = 1 To nc - 1
            If (z(k) <= z(k - 1)) Then bError = True
        Next

        If (bError) Then
            MessageBox.Show("Error in input parameters")
            Return
        End If
        ' The progress form is shown, and DoEvents lets it paint before the long loop, which runs
        ' on the UI thread.
        Dim frm As New frmProgress
        frm.Label1.Text = "Creating Contour Lines"
        frm.Show()
        System.Windows.Forms.Application.DoEvents()
        ' process the cells one by one

        Dim X1 As Double, X2 As Double, Y1 As Double, Y2 As Double
        Dim Pct As Integer
        For j = High - 1 To 0 Step -1
            ' Progress climbs from 0 towards 50 as rows are processed from the top index down;
            ' with High 10, at j = 4 it is (10 - 4 - 1) / 10 * 50 = 25.
            Pct = (High - j - 1) / (High) * 50
            frm.ProgressBar1.Value = Pct

            For m = 0 To Wid - 1
                ' Zmin and Zmax become the lowest and highest of the cell's four node values.
                If (d(m, j) < d(m, j + 1)) Then
                    Zmin = d(m, j)
                Else
                    Zmin = d(m, j + 1)
                End If
                If (d(m + 1, j) < Zmin) Then Zmin = d(m + 1, j)
                If (d(m + 1, j + 1) < Zmin) Then Zmin = d(m + 1, j + 1)
                If (d(m, j) > d(m, j + 1)) Then
                    Zmax = d(m, j)
                Else
                    Zmax = d(m, j + 1)
                End If
                If (d(m + 1, j) > Zmax) Then Zmax = d(m + 1, j)
                If (d(m + 1, j + 1) > Zmax) Then Zmax = d(m + 1, j + 1)
                ' A cell lying wholly below the lowest level or above the highest cannot hold any
                ' contour, so it is skipped before any triangles are built.
                If (Zmax < z(0) Or Zmin > z(nc - 1)) Then Continue For

                For k = 0 To nc - 1
                    ' Only levels within this cell's value range are traced.
                    If (z(k) < Zmin Or z(k) > Zmax) Then Continue For

                    ' Counting down fills corners 4 to 1 before the centre, whose height, X and Y
                    ' are averages of those four corners.
                    For corner = 4 To 0 Step -1
                        If (corner > 0) Then

                            ' Heights are stored relative to the level, so the contour lies where
                            ' h is zero.
                            h(corner) = d(m + im(corner - 1), j + jm(corner - 1)) - z(k)
                            xh(corner) = CSng(x(m + im(corner - 1)))
                            yh(corner) = CSng(y(j + jm(corner - 1)))
                        Else
                            h(0) = (h(1) + h(2) + h(3) + h(4)) / 4.0F
                            xh(0) = CType((x(m) + x(m + 1)) / 2.0, Single)
                            yh(0) = CType((y(j) + y(j + 1)) / 2.0, Single)
                        End If
                        If (h(corner) > 0.0) Then
                            sh(corner) = 2
                        ElseIf (h(corner) < 0.0) Then
                            sh(corner) = 0
                        Else
                            sh(corner) = 1
                        End If
                    Next


                    'Note: at this stage the relative heights of the corners and the
                    'centre are in the h array, and the corresponding coordinates are
                    'in the xh and yh arrays. The centre of the box is indexed by 0
                    'and the 4 corners by 1 to 4 as shown below.
                    'Each triangle is then indexed by the parameter tri, and the 3
                    'vertices of each triangle are indexed by parameters m1,m2,and
                    'm3.
                    'It is assumed that the centre of the box is always vertex 2
                    'though this is important only when all 3 vertices lie exactly on
                    'the same contour level, in which case only the side of the box
                    'is drawn.


                    '      vertex of triangle tri
                    'III IV  3 
                    '  \  /
                    '  \0/    2 - 0
                    '  /  \  
                    'I  / II  
                    '1 _   2
                    '
                    'Scan each triangle in the box 

                    For tri = 1 To 4
                        ' Triangle tri uses corner tri, the centre and the next corner; m3 works
                        ' out to 2, 3, 4 and 1 for tri 1 to 4.
                        m1 = tri
                        m2 = 0
                        If (tri Mod 4 + 1 = 5) Then
                            m3 = 1
                        Else
                            m3 = tri Mod 4 + 1
                        End If
                        ' sh holds the Single codes 0, 1 or 2, which are converted to integers to
                        ' index castab.
                        case_value = castab(sh(m1), sh(m2), sh(m3))

                        Select Case case_value

                                '** Case 0 
                                '* Case of no lines, nothing needs to be drawn

                            Case 1
                                ' Cases 1 to 3 draw the triangle side whose two ends both lie on
                                ' the level.
                                X1 = xh(m1)
                                Y1 = yh(m1)
                                X2 = xh(m2)
                                Y2 = yh(m2)

                            Case 2
                                X1 = xh(m2)
                                Y1 = yh(m2)
                                X2 = xh(m3)
                                Y2 = yh(m3)

                            Case 3
                                X1 = xh(m3)
                                Y1 = yh(m3)
                                X2 = xh(m1)
                                Y2 = yh(m1)


                                '* Case 4.
                            Case 4

                                X1 = xh(m1)
                                Y1 = yh(m1)
                                ' The crossing on side m2-m3 comes from linear interpolation of h
                                ' to zero: with h(m2) = -1 at x = 0 and h(m3) = 3 at x = 4, X2 =
                                ' (3*0 - (-1)*4) / (3 - (-1)) = 1. The opposite signs this case
                                ' requires keep the divisor non-zero.
                                X2 = CType((h(m3) * xh(m2) - h(m2) * xh(m3)) / (h(m3) - h(m2)), Single)
                                Y2 = CType((h(m3) * yh(m2) - h(m2) * yh(m3)) / (h(m3) - h(m2)), Single)
                            Case 5
                                X1 = xh(m2)
                                Y1 = yh(m2)
                                X2 = CType((h(m1) * xh(m3) - h(m3) * xh(m1)) / (h(m1) - h(m3)), Single)
                                Y2 = CType((h(m1) * yh(m3) - h(m3) * yh(m1)) / (h(m1) - h(m3)), Single)

                            Case 6
                                X1 = xh(m3)
                                Y1 = yh(m3)
                                X2 = CType((h(m2) * xh(m1) - h(m1) * xh(m2)) / (h(m2) - h(m1)), Single)
                                Y2 = CType((h(m2) * yh(m1) - h(m1) * yh(m2)) / (h(m2) - h(m1)), Single)

                            ' Cases 7 to 9 have no vertex on the level. The odd vertex (m2 for 7,
                            ' m3 for 8, m1 for 9) lies on the other side from the two others, so
                            ' the segment joins the crossings on the odd vertex's two sides.
                            Case 7

                                X1 = CType((h(m2) * xh(m1) - h(m1) * xh(m2)) / (h(m2) - h(m1)), Single)
                                Y1 = CType((h(m2) * yh(m1) - h(m1) * yh(m2)) / (h(m2) - h(m1)), Single)

                                X2 = CType((h(m3) * xh(m2) - h(m2) * xh(m3)) / (h(m3) - h(m2)), Single)
                                Y2 = CType((h(m3) * yh(m2) - h(m2) * yh(m3)) / (h(m3) - h(m2)), Single)
                            Case 8

                                X1 = CType((h(m3) * xh(m2) - h(m2) * xh(m3)) / (h(m3) - h(m2)), Single)
                                Y1 = CType((h(m3) * yh(m2) - h(m2) * yh(m3)) / (h(m3) - h(m2)), Single)

                                X2 = CType((h(m1) * xh(m3) - h(m3) * xh(m1)) / (h(m1) - h(m3)), Single)
                                Y2 = CType((h(m1) * yh(m3) - h(m3) * yh(m1)) / (h(m1) - h(m3)), Single)

                            Case 9


                                X1 = CType((h(m1) * xh(m3) - h(m3) * xh(m1)) / (h(m1) - h(m3)), Single)
                                Y1 = CType((h(m1) * yh(m3) - h(m3) * yh(m1)) / (h(m1) - h(m3)), Single)

                                X2 = CType((h(m2) * xh(m1) - h(m1) * xh(m2)) / (h(m2) - h(m1)), Single)
                                Y2 = CType((h(m2) * yh(m1) - h(m1) * yh(m2)) / (h(m2) - h(m1)), Single)

                        End Select
                        ' Case 0 leaves X1 to Y2 holding the previous triangle's values, so only
                        ' non-zero cases may be emitted; each segment is tagged with the current
                        ' level.
                        If (case_value > 0 And case_value < 10) Then
                            VecOut(X1, Y1, X2, Y2, z(k))
                        End If
                    Next
                Next k
            Next m

        Next j

        ' Reached only on the normal path; the error return above happens before the form is
        ' created.
        frm.Close()
    End Sub

End Class
