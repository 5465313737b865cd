Imports System.Math
''' <summary>
''' Holds every ring in one Vertices array, back to back. _StartingVertIndexOfPoly holds where each
''' ring starts. A ring with negative area is treated as an island (hole) and the others as exterior
''' rings.
''' </summary>
<Serializable()> Public Class GK_PolyPolygonZ
    Inherits GK_DrawingObject
    Implements ICloneable
    Private _Area As Double
    Private _Circumference As Double
    Private _ObjectCount As Integer
    ''' <summary>
    ''' Starting index of each ring in Vertices, in ascending order. The last ring runs to the end
    ''' of Vertices.
    ''' </summary>
    Private _StartingVertIndexOfPoly() As Integer
    ''' <summary>
    ''' One flag per ring. Draw, GetRegion and the Get*Polys functions rebuild it with ReDim on
    ''' every call, from the sign of each ring's area.
    ''' </summary>
    Private _Island() As Boolean
    Private _IslandBrushColor As Color
    Private _CenterPoint As PointZ
    Private _Centroid As PointZ
    Public Sub New()
        MyBase.New()

    End Sub

    'Editing functions
    Private _MovingVertice As Boolean
    Private _VertToEdit As Integer
    Private _Editing As Boolean
    Private _Vertices() As Point
    Private _EditHandles As List(Of Region)
    Public ReadOnly Property VertToEdit() As Integer
        Get
            Return _VertToEdit
        End Get
    End Property
    Public Property Editing() As Boolean
        Get
            Return _Editing
        End Get
        Set(ByVal value As Boolean)
            _Editing = value
        End Set
    End Property
    Public Property MovingVertice() As Boolean
        'if false, each mouse move event displays the edit handles if the cursor is over a vertice
        '   if true, then the vertice moves with the move event
        Get
            Return _MovingVertice
        End Get
        Set(ByVal value As Boolean)
            _MovingVertice = value
        End Set
    End Property
    ''' <summary>
    ''' Moving first matters: MoveVertice calls Draw, which rebuilds _EditHandles at the new
    ''' position, so the hit test below sees the moved handle. Returns the hit vertex index, or -1.
    ''' </summary>
    Public Function MouseMove(ByVal X As Integer, ByVal Y As Integer, ByVal DP As drawParameters) As Integer
        'this function enables the edit handles and moves the vertice being edited
        If _MovingVertice Then
            MoveVertice(X, Y, DP)
        End If
        Dim VNum As Integer
        VNum = HitTestHandle(X, Y)
        If VNum >= 0 Then
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.SizeAll
        Else
            Windows.Forms.Cursor.Current = Cursors.Default
        End If
        Return VNum
    End Function
    ''' <summary>
    ''' Needs Draw to have run with Editing on, because _EditHandles is only created there. Sets
    ''' _VertToEdit as a side effect and returns -1 whenever Editing is off.
    ''' </summary>
    Public Function HitTestHandle(ByVal X As Integer, ByVal Y As Integer) As Integer
        Dim V As Integer = 0
        If _Editing = True Then
            'check for hits over vertices 
            For Each i In _EditHandles
                ' Handle V was built from screen point V in Draw, and those points come from
                ' Vertices in order, so V indexes Vertices directly.
                If _EditHandles.Item(V).IsVisible(New Rectangle(X - 1, Y - 1, 2, 2)) Then 'this creates a tolerance that is used to find hit points
                    _VertToEdit = V
                    Return V 'return the index of the Vertice hit in the _vertices array of points
                End If
                V += 1
            Next
        End If
        _VertToEdit = -1
        Return -1


    End Function


    Public Sub MoveVertice(ByVal X As Integer, ByVal Y As Integer, ByVal DP As drawParameters)
        If _VertToEdit <> -1 Then
            'convert the X,Y to world space
            Dim MapX As Double = DP.grScaleLeft + X / DP.MetersPerGraphicsPixX
            Dim MapY As Double = DP.grScaleTop - Y / DP.MetersPerGraphicsPixY
            Vertices(_VertToEdit).X = MapX
            Vertices(_VertToEdit).Y = MapY
            Draw(DP)
        End If
    End Sub
    ''' <summary>
    ''' Midpoint of the bounding box. Example: UpperLeftX 100 and LowerRightX 300 give X 200. Also
    ''' refreshes _CenterPoint, which Draw reads for the label.
    ''' </summary>
    Public ReadOnly Property CenterPoint() As PointZ
        Get
            _CenterPoint.X = UpperLeftX + (LowerRightX - UpperLeftX) / 2
            _CenterPoint.Y = LowerRightY + (UpperLeftY - LowerRightY) / 2

            Return _CenterPoint

        End Get

    End Property
    ''' <summary>
    ''' Only updated when Area is read. Before that it holds the default point.
    ''' </summary>
    Public ReadOnly Property Centroid() As PointZ
        Get
            Return _Centroid

        End Get
    End Property
    Public Property IslandBrushColor() As Color
        Get
            Return _IslandBrushColor
        End Get
        Set(ByVal value As Color)
            _IslandBrushColor = value
        End Set
    End Property
    Public ReadOnly Property Circumference() As Double
        Get
            _Circumference = CalcSegmentLength(Vertices)
            Return _Circumference
        End Get
    End Property
    ''' <summary>
    ''' Reading Area is what refreshes _Centroid. Centroid and the label point rely on this read.
    ''' </summary>
    Public ReadOnly Property Area() As Double
        Get
            Dim AreaCentroid As PointZ
            _Area = CalcPolyPolygonArea(Vertices, _StartingVertIndexOfPoly, AreaCentroid)
            _Centroid.X = AreaCentroid.X
            _Centroid.Y = AreaCentroid.Y
            Return _Area
        End Get
    End Property
    Public Property ObjectCount() As Integer
        Get
            Return _ObjectCount
        End Get
        Set(ByVal value As Integer)
            _ObjectCount = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the starting vertex index of ring Index, not a point count.
    ''' </summary>
    Default Public Property PointsPerPoly(ByVal Index As Integer) As Integer
        Get
            Return _StartingVertIndexOfPoly(Index)
        End Get
        Set(ByVal value As Integer)
            _StartingVertIndexOfPoly(Index) = value
        End Set
    End Property
    ''' <summary>
    ''' Stores and returns the array reference itself. Clone shares it with the copy.
    ''' </summary>
    Public Property NumPointsPerPoly() As Integer()
        Get
            Return _StartingVertIndexOfPoly
        End Get
        Set(ByVal value As Integer())
            _StartingVertIndexOfPoly = value
        End Set
    End Property
    Public Property LoadIslands() As Boolean()
        Get
            Return _Island
        End Get
        Set(ByVal value As Boolean())
            _Island = value
        End Set
    End Property
    Public Property Island(ByVal Index As Integer) As Boolean
        Get
            Return _Island(Index)
        End Get
        Set(ByVal Value As Boolean)
            _Island(Index) = Value
        End Set

    End Property
    ''' <summary>
    ''' Exterior rings are added before holes. The new layer gets an empty DataTable with no rows.
    ''' </summary>
    Public Function Explode() As GK_DrawingLayer
        Dim DrwLayer As New GK_DrawingLayer
        Dim ExtPolys As List(Of GK_Polygon) = GetExteriorPolysFromPolyPolygon()
        Dim IntPolys As List(Of GK_Polygon) = GetInteriorPolysFromPolyPolygon()

        DrwLayer.LayerDataTable = New DataTable
        For Each p As GK_Polygon In ExtPolys 'first add the ext polys
            DrwLayer.Add(p)
        Next
        For Each p As GK_Polygon In IntPolys 'second add the interior polys
            DrwLayer.Add(p)
        Next
        Return DrwLayer
    End Function
    ''' <summary>
    ''' Needs a row at this object's Index in ParentLayer.LayerDataTable, plus columns GKT_IDX,
    ''' GKT_Area and GKT_Length. Each ring gets a copy of that row.
    ''' </summary>
    Public Sub ExplodeToCurrentLayer(ByVal ParentLayer As GK_DrawingLayer)
        Dim ExtPolys As List(Of GK_Polygon) = GetExteriorPolysFromPolyPolygon()
        Dim IntPolys As List(Of GK_Polygon) = GetInteriorPolysFromPolyPolygon()
        Dim DR As DataRow = ParentLayer.LayerDataTable.Rows.Item(Index)
        For Each p As GK_Polygon In ExtPolys 'first add the ext polys
            Dim NewDR As DataRow = ParentLayer.LayerDataTable.NewRow
            p.LineColor = LineColor
            p.PenWidth = PenWidth
            ParentLayer.Add(p)
            NewDR.ItemArray = DR.ItemArray
            ' Taken before Rows.Add, so it is the 1-based position of the new row. Example: 10
            ' rows already present gives 11.
            NewDR.Item("GKT_IDX") = ParentLayer.LayerDataTable.Rows.Count + 1
            ' Holes have negative area, so Abs stores every ring's area as positive. Converted
            ' from square meters and rounded to 1 decimal.
            NewDR.Item("GKT_Area") = Math.Round(UOMConvert.ConvertArea(Math.Abs(CalcPolygonArea(p.Vertices, p.Centroid)), UOM.AreaMeasureUnit.SquareMeters, mAreaMeasureUnit), 1)
            NewDR.Item("GKT_Length") = Math.Round(UOMConvert.ConvertLinear(CalcSegmentLength(p.Vertices), UOM.LinearMeasureUnit.Meter, mLinearMeasureUnit), 1)
            ParentLayer.LayerDataTable.Rows.Add(NewDR)

        Next
        For Each p As GK_Polygon In IntPolys 'second add the interior polys
            Dim NewDR As DataRow = ParentLayer.LayerDataTable.NewRow
            p.LineColor = LineColor
            p.PenWidth = PenWidth
            ParentLayer.Add(p)
            NewDR.ItemArray = DR.ItemArray
            NewDR.Item("GKT_IDX") = ParentLayer.LayerDataTable.Rows.Count + 1
            NewDR.Item("GKT_Area") = Math.Round(UOMConvert.ConvertArea(Math.Abs(CalcPolygonArea(p.Vertices, p.Centroid)), UOM.AreaMeasureUnit.SquareMeters, mAreaMeasureUnit), 1)
            NewDR.Item("GKT_Length") = Math.Round(UOMConvert.ConvertLinear(CalcSegmentLength(p.Vertices), UOM.LinearMeasureUnit.Meter, mLinearMeasureUnit), 1)
            ParentLayer.LayerDataTable.Rows.Add(NewDR)
        Next
    End Sub
    ''' <summary>
    ''' While Selected, filling is forced on with a hatch in the selection color. FillPolys is put
    ''' back at the end.
    ''' </summary>
    Public Overrides Sub Draw(ByVal DrawParam As drawParameters)
        Dim DestGraphics As New drwExtGraphics(DrawParam.DestGraphics)
        Dim LocCenterPoint As PointZ
        Dim LatestPoly As Integer
        Dim MaxVert As Integer
        Dim LastVert As Integer
        Dim Area As Double
        Dim A() As Point
        Dim ALen As Integer
        Dim Temp As PointZ()
        Dim CentroidPoint As PointZ
        Dim AreaCentroid As PointZ
        Dim OldFill As Boolean
        ' Selected overrides FillPolys for this draw only. This copy restores it.
        OldFill = FillPolys 'store the fill polys boolean in case it changed
        Dim PolyB As Brush
        Dim PolyP As Pen
        If Selected = True Then
            FillPolys = True
            PolyP = New Pen(SelectionColor, PenWidth)
            ' The background color has alpha 0, so the gaps between hatch lines stay transparent.
            PolyB = New Drawing2D.HatchBrush(SelectionFillStyle, SelectionColor, Color.FromArgb(0, 0, 0, 0))

        Else
            PolyP = New Pen(LineColor, PenWidth)
            PolyB = New SolidBrush(FillColor)
        End If
        _Area = CalcPolygonArea(Vertices, AreaCentroid)

        LocCenterPoint = CenterPoint
        LastVert = _StartingVertIndexOfPoly.GetUpperBound(0)
        MaxVert = Vertices.GetUpperBound(0)
        ' From here _Area sums the signed ring areas. It stays 0 until the first ring's area is
        ' added, which the test at the label step relies on.
        _Area = 0

        ReDim _Island(LastVert)
        Dim PolyPts() As Integer 'contains the number of points for each poly
        ReDim PolyPts(LastVert)
        ' Ring lengths come from start indices. Example: starts {0, 5, 9} with Vertices upper
        ' bound 12 give lengths 5, 4, 4.
        For LatestPoly = 0 To LastVert
            If LatestPoly = LastVert Then 'last polygon so the end of the array of coords is at the End
                ALen = MaxVert - _StartingVertIndexOfPoly(LatestPoly) + 1
                PolyPts(LatestPoly) = ALen
            Else
                ALen = _StartingVertIndexOfPoly(LatestPoly + 1) - _StartingVertIndexOfPoly(LatestPoly)
                PolyPts(LatestPoly) = ALen
            End If
            ReDim Temp(ALen - 1)

            Array.Copy(Vertices, _StartingVertIndexOfPoly(LatestPoly), Temp, 0, ALen)
            Area = CalcPolygonArea(Temp, LocCenterPoint)
            ' Only the sign decides hole versus exterior. A zero-area ring counts as exterior.
            If Area < 0 Then
                _Island(LatestPoly) = True
            Else
                _Island(LatestPoly) = False
                If _Area = 0 Then 'first time, so get the center of the polygon
                    CentroidPoint.X = _CenterPoint.X
                    CentroidPoint.Y = _CenterPoint.Y
                Else
                    'If we ever return to add more holes, i.e, load from disk, then the label point shall go to the centroid of the first exterior ring
                    CentroidPoint.X = _Centroid.X
                    CentroidPoint.Y = _Centroid.Y
                End If
                ' The point does not depend on the ring, so every exterior ring sets the same
                ' label point.
                Label.LabelPoint = CentroidPoint 'set the centroid point of the polyplygon

            End If
            _Area += Area
            Area = 0
            ReDim A(0)
        Next


        ' All rings are converted in one array. PolyPts must hold a length for every ring, and
        ' those lengths must sum to A's length so GDI can split the rings.
        A = ConvertToScreenCoord(Vertices, DrawParam)
        If Not _Editing Then
            If FillPolys Then
                DestGraphics.FillPolyPolygon(PolyP, PolyB, A, PolyPts)
            Else
                DestGraphics.DrawPolyPolygon(PolyP, A, PolyPts)
            End If
            'When editing, we must draw vertice handles
        Else
            If FillPolys Then
                DestGraphics.FillPolyPolygon(PolyP, PolyB, A, PolyPts)

            Else
                DestGraphics.DrawPolyPolygon(PolyP, A, PolyPts)
            End If
            'build edit handles collection that will track the selected polygon points
            If _EditHandles IsNot Nothing Then
                For Each oldRg As Region In _EditHandles
                    oldRg.Dispose()
                Next
            End If
            _EditHandles = New List(Of Region)
            ' Edit handles are 6x6 pixel squares centred on each screen vertex, rebuilt on every
            ' draw while editing.
            For Each pt As Point In A
                Dim r As New Rectangle(pt.X - 3, pt.Y - 3, 6, 6)
                Dim rg As New Region(r)
                _EditHandles.Add(rg)
                DrawParam.DestGraphics.DrawRectangle(Pens.Black, r)
            Next

        End If
        If Label.Visible Then Label.Draw(DrawParam, DrawObjectType.PolyPolygon)
        FillPolys = OldFill 'reset the fill polys bolean
        ' A new pen and brush are created on each draw, so both are disposed here.
        PolyP.Dispose()
        PolyB.Dispose()


    End Sub
    Public Function GetExteriorPolysFromPolyPolygon(ByVal DrawParam As drawParameters) As List(Of GK_Polygon)
        'This functions creates a GK_polygon object for each exterior ring in the Polypolygon

        Dim DestGraphics As New drwExtGraphics(DrawParam.DestGraphics)
        Dim LatestPoly As Integer
        Dim MaxVert As Integer
        Dim LastVert As Integer
        Dim Area As Double
        Dim A() As Point
        Dim ALen As Integer
        Dim Temp() As PointZ
        Dim PolyPolyCentroid As PointZ
        Dim PolyList As List(Of GK_Polygon) = New List(Of GK_Polygon)
        LastVert = _StartingVertIndexOfPoly.GetUpperBound(0)
        MaxVert = Vertices.GetUpperBound(0)
        _Area = 0

        ReDim _Island(LastVert)
        Dim PolyPts() As Integer
        ReDim PolyPts(LastVert)
        'loop through all rings and add only exterior polys to the list
        For LatestPoly = 0 To LastVert 'loop through each ring
            If LatestPoly = LastVert Then 'last polygon so the end of the array of coords is at the End
                ALen = MaxVert - _StartingVertIndexOfPoly(LatestPoly) + 1
                PolyPts(LatestPoly) = ALen
            Else
                ALen = _StartingVertIndexOfPoly(LatestPoly + 1) - _StartingVertIndexOfPoly(LatestPoly)
                PolyPts(LatestPoly) = ALen 'store the number of points in this ring in the array for the gdi.fillpolypolygon call
            End If
            ReDim Temp(ALen - 1)

            Array.Copy(Vertices, _StartingVertIndexOfPoly(LatestPoly), Temp, 0, ALen)
            Area = CalcPolygonArea(Temp, PolyPolyCentroid)

            If Area < 0 Then
                _Island(LatestPoly) = True
            Else
                _Island(LatestPoly) = False
                Dim G As GK_Polygon = PolygonBuilder(Temp) 'converts the ring into a Polygon class so that it can be added to the output [List]
                PolyList.Add(G)

            End If
            _Area += Area
            Area = 0
            ReDim A(0)
        Next


        Return PolyList

    End Function
    ''' <summary>
    ''' Returns a new GK_Polygon for each ring with non-negative area. As side effects it rewrites
    ''' _Island and leaves _Area as the sum of the signed ring areas.
    ''' </summary>
    Public Function GetExteriorPolysFromPolyPolygon() As List(Of GK_Polygon)
        'This functions creates a GK_polygon object for each exterior ring in the Polypolygon

        Dim LatestPoly As Integer
        Dim MaxVert As Integer
        Dim LastVert As Integer
        Dim Area As Double
        Dim A() As Point
        Dim ALen As Integer
        Dim Temp() As PointZ
        Dim Centroid As PointZ
        Dim PolyList As List(Of GK_Polygon) = New List(Of GK_Polygon)
        LastVert = _StartingVertIndexOfPoly.GetUpperBound(0)
        MaxVert = Vertices.GetUpperBound(0)
        _Area = 0

        ReDim _Island(LastVert)
        Dim PolyPts() As Integer
        ReDim PolyPts(LastVert)
        'loop through all rings and add only exterior polys to the list
        For LatestPoly = 0 To LastVert 'loop through each ring
            If LatestPoly = LastVert Then 'last polygon so the end of the array of coords is at the End
                ALen = MaxVert - _StartingVertIndexOfPoly(LatestPoly) + 1
                PolyPts(LatestPoly) = ALen
            Else
                ALen = _StartingVertIndexOfPoly(LatestPoly + 1) - _StartingVertIndexOfPoly(LatestPoly)
                PolyPts(LatestPoly) = ALen 'store the number of points in this ring in the array for the gdi.fillpolypolygon call
            End If
            ReDim Temp(ALen - 1)

            Array.Copy(Vertices, _StartingVertIndexOfPoly(LatestPoly), Temp, 0, ALen)
            Area = CalcPolygonArea(Temp, Centroid)

            If Area < 0 Then
                _Island(LatestPoly) = True
            Else
                _Island(LatestPoly) = False
                Dim G As GK_Polygon = PolygonBuilder(Temp) 'converts the ring into a Polygon class so that it can be added to the output [List]
                PolyList.Add(G)

            End If
            _Area += Area
            Area = 0
            ReDim A(0)
        Next


        Return PolyList

    End Function
    ''' <summary>
    ''' Mirrors the exterior version but keeps only rings with negative area, so together the two
    ''' cover every ring exactly once.
    ''' </summary>
    Public Function GetInteriorPolysFromPolyPolygon() As List(Of GK_Polygon)
        'This functions creates a GK_polygon object for each interior ring in the Polypolygon

        Dim LatestPoly As Integer
        Dim MaxVert As Integer
        Dim LastVert As Integer
        Dim Area As Double
        Dim A() As Point
        Dim ALen As Integer
        Dim Temp() As PointZ
        Dim IntCentroid As PointZ
        Dim PolyList As List(Of GK_Polygon) = New List(Of GK_Polygon)
        LastVert = _StartingVertIndexOfPoly.GetUpperBound(0)
        MaxVert = Vertices.GetUpperBound(0)
        _Area = 0

        ReDim _Island(LastVert)
        Dim PolyPts() As Integer
        ReDim PolyPts(LastVert)
        'loop through all rings and add only interior polys to the list
        For LatestPoly = 0 To LastVert 'loop through each ring
            If LatestPoly = LastVert Then 'last polygon so the end of the array of coords is at the End
                ALen = MaxVert - _StartingVertIndexOfPoly(LatestPoly) + 1
                PolyPts(LatestPoly) = ALen
            Else
                ALen = _StartingVertIndexOfPoly(LatestPoly + 1) - _StartingVertIndexOfPoly(LatestPoly)
                PolyPts(LatestPoly) = ALen 'store the number of points in this ring in the array for the gdi.fillpolypolygon call
            End If
            ReDim Temp(ALen - 1)

            Array.Copy(Vertices, _StartingVertIndexOfPoly(LatestPoly), Temp, 0, ALen)
            Area = CalcPolygonArea(Temp, IntCentroid)

            If Area < 0 Then
                _Island(LatestPoly) = True
                Dim G As GK_Polygon = PolygonBuilder(Temp) 'converts the ring into a Polygon class so that it can be added to the output [List]
                PolyList.Add(G)

            Else
                _Island(LatestPoly) = False

            End If
            _Area += Area
            Area = 0
            ReDim A(0)
        Next


        Return PolyList

    End Function
    ''' <summary>
    ''' PointArray must not be empty. When the first and last points differ, the first point is appended
    ''' to close the ring, for example 4 points become 5.
    ''' </summary>
    Private Function PolygonBuilder(ByVal PointArray() As PointZ) As GK_Polygon
        Dim Poly As New GK_Polygon
        Dim LastPoint As Integer = PointArray.GetLength(0)
        If PointArray(0).X <> PointArray(LastPoint - 1).X OrElse PointArray(0).Y <> PointArray(LastPoint - 1).Y Then
            ReDim Preserve PointArray(LastPoint)
            PointArray(LastPoint) = PointArray(0)
        End If

        Poly.Vertices = PointArray
        Poly.ObjType = DrawObjectType.Polygon
        Poly.CalcDrawingObjectExtents()
        Return Poly

    End Function
    ''' <summary>
    ''' Walks consecutive screen points across the whole Vertices array: N points give N-1 segments.
    ''' </summary>
    Private Function GetPointsUnderPolygonRing(ByVal DrawParam As drawParameters) As ArrayList

        Dim A() As Point
        Dim ALen As Integer
        Dim PtsUnderPoly As ArrayList
        Dim FinalPtList As ArrayList = New ArrayList


        A = ConvertToScreenCoord(Vertices, DrawParam)


        For ALen = 0 To A.GetUpperBound(0) - 1  'ring len is from vertice to vertice
            PtsUnderPoly = LineDDAInteger(A(ALen).X, A(ALen).Y, A(ALen + 1).X, A(ALen + 1).Y, 1, 1)
            PtsUnderPoly.TrimToSize()
            FinalPtList.AddRange(PtsUnderPoly)
        Next

        Return FinalPtList

    End Function
    ''' <summary>
    ''' Adds only exterior rings to one path, so the final Region covers all of them with holes not
    ''' removed. Returns Nothing when no ring is exterior.
    ''' </summary>
    Public Function GetRegion(ByVal DrawParam As drawParameters) As Region
        Dim DestGraphics As New drwExtGraphics(DrawParam.DestGraphics)
        Dim LatestPoly As Integer
        Dim MaxVert As Integer
        Dim LastVert As Integer
        Dim Area As Double
        Dim A() As Point
        Dim ALen As Integer
        Dim Temp() As PointZ
        Dim PolyCentroid As PointZ
        Dim mRegion As Region = Nothing
        LastVert = _StartingVertIndexOfPoly.GetUpperBound(0)
        MaxVert = Vertices.GetUpperBound(0)
        _Area = 0

        ReDim _Island(LastVert)
        Dim PolyPts() As Integer
        ReDim PolyPts(LastVert)
        Dim GP As New Drawing2D.GraphicsPath
        'loop through all rings and add only exterior rings to the path
        For LatestPoly = 0 To LastVert 'loop through each ring
            If LatestPoly = LastVert Then 'last polygon so the end of the array of coords is at the End
                ALen = MaxVert - _StartingVertIndexOfPoly(LatestPoly) + 1
                PolyPts(LatestPoly) = ALen
            Else
                ALen = _StartingVertIndexOfPoly(LatestPoly + 1) - _StartingVertIndexOfPoly(LatestPoly)
                PolyPts(LatestPoly) = ALen 'store the number of points in this ring in the array for the gdi.fillpolypolygon call
            End If
            ReDim Temp(ALen - 1)

            Array.Copy(Vertices, _StartingVertIndexOfPoly(LatestPoly), Temp, 0, ALen)
            Area = CalcPolygonArea(Temp, PolyCentroid)

            If Area < 0 Then
                _Island(LatestPoly) = True
            Else
                _Island(LatestPoly) = False
                Dim RingPts() As Point = ConvertToScreenCoord(Temp, DrawParam)
                GP.AddPolygon(RingPts)
                If mRegion IsNot Nothing Then mRegion.Dispose()
                mRegion = New Region(GP)

            End If
            _Area += Area
            Area = 0
            ReDim A(0)
        Next
        GP.Dispose()


        Return mRegion

    End Function


    ''' <summary>
    ''' Vertices gets a new array through Clone. The start-index and island arrays are assigned, so
    ''' the copy shares them with the original. _Editing and _EditHandles are not copied.
    ''' </summary>
    Public Function Clone() Implements ICloneable.Clone
        Dim gk2 As New GK_PolyPolygonZ
        gk2.Parent = Parent
        gk2.Selected = Selected
        gk2.ObjectName = ObjectName
        gk2.ObjType = ObjType
        gk2.Index = Index
        gk2.UpperLeftX = UpperLeftX
        gk2.LowerRightY = LowerRightY
        gk2.LowerRightX = LowerRightX
        gk2.UpperLeftY = UpperLeftY
        gk2.LineColor = LineColor
        gk2.FillColor = FillColor
        gk2.PenWidth = PenWidth
        gk2.Value = Value
        gk2.Vertices = CType(Vertices.Clone, PointZ())
        gk2.FillPolys = FillPolys
        gk2.PenWidth = PenWidth
        gk2.Label = Label
        gk2._ObjectCount = ObjectCount
        gk2.NumPointsPerPoly = _StartingVertIndexOfPoly
        gk2.LoadIslands = _Island
        gk2.IslandBrushColor = _IslandBrushColor

        Return gk2
    End Function
    Public Function PointInPolygon(ByVal X As Double, ByVal Y As Double) As Boolean
        'pass in the middle of the label, return value indicates whether label is in polygon or not
        'loop through each vertice and get the angle subtends to the reqested point
        '   the sum of the angles = 2pi if point is inside the polygon
        Dim PtAngle As Single
        Dim I As Integer
        Dim MaxVert As Integer = Vertices.Count - 1
        Dim Hits As Integer = 0
        For Each item As GK_Polygon In GetExteriorPolysFromPolyPolygon()
            Dim RingVerts() As PointZ = item.Vertices
            MaxVert = RingVerts.GetUpperBound(0)
            PtAngle = GetAngle(RingVerts(MaxVert).X, RingVerts(MaxVert).Y, X, Y, _
                                RingVerts(1).X, RingVerts(1).Y)
            For I = 1 To MaxVert - 1
                PtAngle += GetAngle(RingVerts(I).X, RingVerts(I).Y, X, Y, _
                                        RingVerts(I + 1).X, RingVerts(I + 1).Y)
            Next
            ' The threshold π sits between an angle sum of 0 (outside) and 2π (inside). One pass
            ' over the threshold makes the result True.
            If Math.Abs(PtAngle) > Math.PI Then
                Hits += 1
            End If
        Next
        If Hits > 0 Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Every point is converted with the same UTMZone. Vertices, centroid, extents and label point
    ''' are all handled so they stay in one coordinate system.
    ''' </summary>
    Public Sub ConvertToLatLon(ByVal UTMZone As Integer)
        For I As Integer = 0 To Vertices.GetUpperBound(0)
            'call the function from the geo_est document
            ConvertUTMtoGEO(Vertices(I).X, Vertices(I).Y, UTMZone)
        Next
        'Convert the centroid point
        ConvertUTMtoGEO(_Centroid.X, _Centroid.Y, UTMZone)
        'Convert the extents points
        ConvertUTMtoGEO(LowerRightX, LowerRightY, UTMZone)
        ConvertUTMtoGEO(UpperLeftX, UpperLeftY, UTMZone)
        'Convert the label point
        Dim LP As PointZ = Label.LabelPoint
        ConvertUTMtoGEO(LP.X, LP.Y, UTMZone)
        Label.LabelPoint = LP
    End Sub
    ''' <summary>
    ''' Reverse of ConvertToLatLon, with the same single-zone rule.
    ''' </summary>
    Public Sub ConvertToUTM(ByVal UTMZone As Integer)
        For I As Integer = 0 To Vertices.GetUpperBound(0)
            'call the function from the geo_est document
            ConvertGeotoUTM(Vertices(I).X, Vertices(I).Y, UTMZone)
        Next
        'Convert the centroid point
        ConvertGeotoUTM(_Centroid.X, _Centroid.Y, UTMZone)
        'Convert the extents points
        ConvertGeotoUTM(LowerRightX, LowerRightY, UTMZone)
        ConvertGeotoUTM(UpperLeftX, UpperLeftY, UTMZone)
        'Convert the label point
        Dim LP As PointZ = Label.LabelPoint
        ConvertGeotoUTM(LP.X, LP.Y, UTMZone)
        Label.LabelPoint = LP
    End Sub
End Class
