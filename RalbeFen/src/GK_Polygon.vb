' Models a closed map polygon that answers point-in-polygon queries, measures area, perimeter,
' bounding-box centre and centroid, draws itself with fill and label, and exports well-known text.
' During editing, Draw rebuilds pixel hit regions per vertex and HitTestHandle stores the hit
' index in _VertToEdit. MoveVertice, DeleteVertice and InsertVertice act on that index and redraw.
' Area, centroid and centre are cached in fields but recomputed by their properties on each read.
' Draw fills the area cache only while it is 0.
<Serializable()> Partial Public Class GK_Polygon
    Inherits GK_DrawingObject
    Implements ICloneable

    Private _Area As Double 'in square meters
    Private _Circumference As Double
    Private _CenterPoint As Structures.PointZ
    Private _Centroid As Structures.PointZ
    Private _MovingVertice As Boolean
    ''' <summary>
    ''' Index of the last hit vertex, or -1 after a miss; it holds 0 until HitTestHandle first runs,
    ''' and all three vertex edits use it.
    ''' </summary>
    Private _VertToEdit As Integer
    Private _Editing As Boolean
    Private _Vertices As System.Drawing.Point()
    ''' <summary>
    ''' One 6x6 pixel region per converted vertex, rebuilt by Draw while editing.
    ''' </summary>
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
        Get
            MovingVertice = _MovingVertice
        End Get
        Set(ByVal value As Boolean)
            _MovingVertice = value
        End Set
    End Property

    'checks if a point (in lan/lon coordinates) is inside of this polygon
    Public Function IsPointInPolygon(ByVal X As Double, ByVal Y As Double) As Boolean
        Dim Pt As Structures.PointZ

        Pt.X = X
        Pt.Y = Y

        Return Contains(Pt)

    End Function

    Public Function IsPointInPolygon(ByVal Pt As Structures.PointZ) As Boolean

        Return Contains(Pt)

    End Function

    ''' <summary>
    ''' Probes a 2x2 square at the cursor, so a handle centred at x=100 is hit for x from 97 to 103;
    ''' stores and returns the first overlapping index, else -1.
    ''' </summary>
    Public Function HitTestHandle(ByVal X As Integer, ByVal Y As Integer) As Integer
        Dim Found As Integer
        Dim foundIndex As Integer = 0

        If _Editing Then
            For Each EditHandle In _EditHandles
                If _EditHandles(foundIndex).IsVisible(New Rectangle(X - 1, Y - 1, 2, 2)) Then
                    Found = foundIndex
                    _VertToEdit = foundIndex
                    Return foundIndex
                Else
                    foundIndex += 1
                End If
            Next
        End If

        _VertToEdit = -1
        Return -1

    End Function

    Public Function MouseMove(ByVal X As Integer, ByVal Y As Integer, ByVal DP As drawParameters) As Integer
        Dim hitHandle As Integer
        'first check to see if the mouse cursor is moving over one of the vertices hit handles
        If _MovingVertice Then MoveVertice(X, Y, DP)

        hitHandle = HitTestHandle(X, Y)
        If hitHandle < 0 Then
            System.Windows.Forms.Cursor.Current = Cursors.Default
        Else
            System.Windows.Forms.Cursor.Current = Cursors.SizeAll
        End If

        Return hitHandle
    End Function

    Public Sub MoveVertice(ByVal X As Integer, ByVal Y As Integer, ByVal DP As drawParameters)
        Dim X2 As Double
        Dim Y2 As Double

        If _VertToEdit <> -1 Then

            ' Same mapping in reverse as drawing uses: with grScaleTop 5000, MetersPerGraphicsPixY
            ' 4 and Y 80, Y2 = 5000 - 20 = 4980, the subtraction undoing downward pixel rows.
            X2 = DP.grScaleLeft + (X / DP.MetersPerGraphicsPixX)
            Y2 = DP.grScaleTop - (Y / DP.MetersPerGraphicsPixY)
            Me.Vertices(_VertToEdit).X = X2
            Me.Vertices(_VertToEdit).Y = Y2
            Me.Draw(DP)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds Vertices without the selected index, e.g. A,B,C,D with index 1 becomes A,C,D;
    ''' _VertToEdit keeps its value, so a second call removes C, which has moved into that slot.
    ''' </summary>
    Public Sub DeleteVertice(ByVal DP As drawParameters)
        Dim I As Integer
        Dim verts As New List(Of Structures.PointZ)

        If _VertToEdit <> -1 Then
            For Each v In Me.Vertices
                If I <> _VertToEdit Then verts.Add(v)
                I += 1
            Next
            Me.Vertices = verts.ToArray
            Me.Draw(DP)
        End If
    End Sub

    ''' <summary>
    ''' Duplicates the selected vertex right after itself, e.g. A,B,C with index 1 becomes A,B,B,C,
    ''' leaving the shape unchanged until one copy is dragged apart.
    ''' </summary>
    Public Sub InsertVertice(ByVal DP As drawParameters)
        Dim verts As New List(Of Structures.PointZ)

        If _VertToEdit <> -1 Then
            For Each v In Me.Vertices
                verts.Add(v)
            Next
            verts.Insert(_VertToEdit + 1, verts(_VertToEdit))

            Me.Vertices = verts.ToArray
            Me.Draw(DP)
        End If
    End Sub

    Public ReadOnly Property CenterPoint() As Structures.PointZ
        Get
            _CenterPoint.X = UpperLeftX + ((LowerRightX - UpperLeftX) / 2)
            _CenterPoint.Y = LowerRightY + ((UpperLeftY - LowerRightY) / 2)
            Return _CenterPoint
        End Get
    End Property

    ''' <summary>
    ''' Recomputed on every read, with the area of the vertices as they stand.
    ''' </summary>
    Public ReadOnly Property Centroid() As Structures.PointZ
        Get
            _Centroid = PolygonCentroid(Me.Vertices.Count, Me.Vertices, Area)
            Return _Centroid
        End Get
    End Property

    Public ReadOnly Property Circumference() As Double
        Get
            _Circumference = CalcSegmentLength(Me.Vertices)
            Return _Circumference
        End Get
    End Property

    Public ReadOnly Property Area() As Double
        Get
            Dim centroidPt As Structures.PointZ

            ' centroidPt is a local handed to CalcPolygonArea and then dropped; only the returned
            ' area is kept.
            _Area = CalcPolygonArea(Me.Vertices, centroidPt)
            Return _Area
        End Get
    End Property

    Public Overrides Sub Draw(ByVal DrawParam As drawParameters)
        Dim verts As Point()
        Dim center As New Structures.PointZ
        Dim cent As Structures.PointZ
        Dim FillBrush As Brush
        Dim PolyPen As Pen


        If Selected = True Then
            PolyPen = New Pen(SelectionColor, Me.PenWidth)
            FillBrush = New Drawing2D.HatchBrush(SelectionFillStyle, SelectionColor, Color.FromArgb(0, 0, 0, 0))
        Else
            PolyPen = New Pen(Me.LineColor, Me.PenWidth)
            FillBrush = New SolidBrush(Me.FillColor)
        End If

        verts = ConvertToScreenCoord(Me.Vertices, DrawParam)


        ' The area cache is filled only while it is 0; the Centroid read on the next line
        ' recomputes from a fresh Area, and the assignment repeats with _Area only when that X is
        ' 0.
        If _Area = 0 Then _Area = CalcPolygonArea(Me.Vertices, cent)  'calculate polygon area
        If Centroid.X = 0 Then _Centroid = PolygonCentroid(Me.Vertices.Count, Me.Vertices, _Area)

        ' Reading CenterPoint refreshes the _CenterPoint field, which places the label below.
        cent = CenterPoint

        If verts Is Nothing Then FillBrush.Dispose() : PolyPen.Dispose() : Exit Sub
        If Me.FillPolys Then DrawParam.DestGraphics.FillPolygon(FillBrush, verts)

        If Not _Editing Then
            DrawParam.DestGraphics.DrawPolygon(PolyPen, verts)
        Else
            DrawParam.DestGraphics.DrawPolygon(PolyPen, verts)

            'determine the location of the hit test boxes
            If _EditHandles IsNot Nothing Then
                ' Regions hold GDI+ resources, so the previous set is disposed before a new list
                ' replaces it.
                For Each oldRegion As Region In _EditHandles
                    oldRegion.Dispose()
                Next
            End If
            _EditHandles = New List(Of Region)
            Dim DrawEditHandle As Rectangle
            Dim EditRegion As Region
            For Each Vert In verts
                ' Handles follow the order ConvertToScreenCoord returns, which the edit methods
                ' then use as a Vertices index.
                DrawEditHandle = New Rectangle(Vert.X - 3, Vert.Y - 3, 6, 6)
                EditRegion = New Region(DrawEditHandle)
                _EditHandles.Add(EditRegion)
                DrawParam.DestGraphics.DrawRectangle(Pens.Black, DrawEditHandle)
            Next
        End If


        If _Area = 0 Then
            center.X = _CenterPoint.X
            center.Y = _CenterPoint.Y

        Else
            center.X = _CenterPoint.X
            center.Y = _CenterPoint.Y
        End If


        With Me.Label
            .LabelPoint = center
            .LabelPoint = _CenterPoint
            If .Visible Then Me.Label.Draw(DrawParam, Structures.DrawObjectType.Polygon)
        End With

        FillBrush.Dispose()
        PolyPen.Dispose()

    End Sub

    ''' <summary>
    ''' Collects LineDDAInteger's pixels for each consecutive vertex pair, 0-1 up to the last two;
    ''' no segment joins the last vertex back to the first, so the ring closes only if the last
    ''' vertex repeats the first.
    ''' </summary>
    Public Function GetPointsUnderPolygonRing(ByVal DrawParam As drawParameters) As ArrayList
        Dim I As Integer
        Dim verts() As Point
        Dim ListOfPointsAlongTheSegment As ArrayList
        Dim ListOfPointsUnderPolygonRing As New ArrayList

        verts = ConvertToScreenCoord(MyBase.Vertices, DrawParam)

        For I = 0 To verts.GetUpperBound(0) - 1
            ListOfPointsAlongTheSegment = LineDDAInteger(verts(I).X, verts(I).Y, verts(I + 1).X, verts(I + 1).Y, 1, 1)
            ListOfPointsAlongTheSegment.TrimToSize()
            'add current line segment so it can be used in filling the polygon
            ListOfPointsUnderPolygonRing.AddRange(ListOfPointsAlongTheSegment)
        Next

        Return ListOfPointsUnderPolygonRing
    End Function

    ''' <summary>
    ''' Converts a cloned array with the module's zone so Me.Vertices is left as is, and formats
    ''' with invariant culture so decimals use a dot, e.g. (1.5, 2) and (3, 4) give POLYGON ((1.5 2,
    ''' 3 4)).
    ''' </summary>
    Public Function GetOpenGIS_WKT() As String

        Dim ring As String = ""
        Dim pointstring As String
        Dim Verts As Structures.PointZ() = MyBase.Vertices.Clone

        CommonFunctions.ConvertUTMtoGEO(Verts, CommonFunctions.mUTMZone)

        For Each v In Verts
            pointstring = v.X.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & v.Y.ToString(System.Globalization.CultureInfo.InvariantCulture)
            If ring <> "" Then ring &= ", "
            ring &= pointstring
        Next
        Return "POLYGON ((" & ring & "))"
    End Function

    ''' <summary>
    ''' The copy starts with _Area at 0 and no edit state, so its first Draw recomputes the area
    ''' cache.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Initialize a new object.
        Dim objTGt As New GK_Polygon

        objTGt.Parent = Me.Parent
        objTGt.ObjectName = Me.ObjectName
        objTGt.Selected = Me.Selected
        objTGt.ObjType = Me.ObjType
        objTGt.Index = Index
        objTGt.UpperLeftX = Me.UpperLeftX
        objTGt.LowerRightY = Me.LowerRightY
        objTGt.LowerRightX = Me.LowerRightX
        objTGt.UpperLeftY = Me.UpperLeftY
        objTGt.LineColor = Me.LineColor
        objTGt.FillColor = Me.FillColor
        objTGt.PenWidth = Me.PenWidth
        objTGt.Value = Me.Value
        objTGt.Vertices = Me.Vertices.Clone
        objTGt.FillPolys = Me.FillPolys
        objTGt.PenWidth = Me.PenWidth
        objTGt.Label = Me.Label
        Return objTGt

    End Function

    Private Function PolygonCentroid(ByVal N As Integer, ByVal Points() As Structures.PointZ, ByVal area As Double) As Structures.PointZ
        'N is the number of points, the Points array can either be
        'ordered clockwise or counter-clockwise.
        Dim j As Integer
        Dim Cent As Structures.PointZ
        Dim cp As Double

        Dim U As Integer = Points.GetUpperBound(0)

        'if the polygon isn't closed then close it
        If Not (Points(0).X = Points(U).Y And Points(0).Y = Points(U).Y) Then
            'Reallocate an extra point In the Points arrary.
            ReDim Preserve Points(U + 1)
            Points(U + 1) = Points(0)
        End If

        Cent.X = 0
        Cent.Y = 0


        ' Sums over each edge i to (i + 1) Mod N, so the last edge wraps to point 0; for
        ' (0,0),(2,0),(2,2),(0,2) both sums come to 24.
        For i As Integer = 0 To N - 1
            j = (i + 1) Mod N
            cp = Points(i).X * Points(j).Y - Points(j).X * Points(i).Y
            Cent.X = Cent.X + (Points(i).X + Points(j).X) * cp
            Cent.Y = Cent.Y + (Points(i).Y + Points(j).Y) * cp
        Next

        ' Dividing by 6 times the given area and negating lets the area's sign decide the result:
        ' for that square, area -4 gives (1,1) and area +4 gives (-1,-1).
        Cent.X = Cent.X / (6 * area) * -1
        Cent.Y = Cent.Y / (6 * area) * -1

        Return Cent

    End Function
    Public Sub ConvertToLatLon(ByVal UTMZone As Integer)
        'convert each vertice of the polygon
        For I As Integer = 0 To Me.Vertices.GetUpperBound(0)
            CommonFunctions.ConvertUTMtoGEO(Me.Vertices(I).X, Me.Vertices(I).Y, UTMZone)
        Next

        'convert the centroid
        CommonFunctions.ConvertUTMtoGEO(Me.Centroid.X, Me.Centroid.Y, UTMZone)

        'convert the bounds
        CommonFunctions.ConvertUTMtoGEO(Me.LowerRightX, Me.LowerRightY, UTMZone)
        CommonFunctions.ConvertUTMtoGEO(Me.UpperLeftX, Me.UpperLeftY, UTMZone)

        'convert the label
        CommonFunctions.ConvertUTMtoGEO(Me.Label.LabelPoint.X, Me.Label.LabelPoint.Y, UTMZone)

    End Sub
    ''' <summary>
    ''' Same steps and order as ConvertToLatLon, through ConvertGeotoUTM.
    ''' </summary>
    Public Sub ConvertToUTM(ByVal UTMZone As Integer)
        'convert each vertice of the polygon
        For I As Integer = 0 To Me.Vertices.GetUpperBound(0)
            CommonFunctions.ConvertGeotoUTM(Me.Vertices(I).X, Me.Vertices(I).Y, UTMZone)
        Next

        'convert the centroid
        CommonFunctions.ConvertGeotoUTM(Me.Centroid.X, Me.Centroid.Y, UTMZone)

        'convert the bounds
        CommonFunctions.ConvertGeotoUTM(Me.LowerRightX, Me.LowerRightY, UTMZone)
        CommonFunctions.ConvertGeotoUTM(Me.UpperLeftX, Me.UpperLeftY, UTMZone)

        'convert the label
        CommonFunctions.ConvertGeotoUTM(Me.Label.LabelPoint.X, Me.Label.LabelPoint.Y, UTMZone)

    End Sub

    ''' <summary>
    ''' Even-odd ray test of the point against the polygon's vertices (map coordinates). The ring is
    ''' closed from the last vertex back to the first.
    ''' </summary>
    Private Function Contains(ByVal Pt As Structures.PointZ) As Boolean
        Dim V As Structures.PointZ() = MyBase.Vertices
        Dim Inside As Boolean = False
        If V Is Nothing Then Return False
        ' J starts at the last vertex, so the first edge tested is the closing one from last to
        ' first.
        Dim J As Integer = V.Length - 1
        For I As Integer = 0 To V.Length - 1
            ' The first test keeps only edges whose ends lie on opposite sides of the horizontal
            ' line through Pt, and AndAlso runs the division only then, when the two Y values
            ' differ. The second asks whether the crossing lies right of Pt; for the square
            ' (0,0),(2,0),(2,2),(0,2) and Pt (1,1), only the crossing at x=2 qualifies, one
            ' toggle, so inside.
            If ((V(I).Y > Pt.Y) <> (V(J).Y > Pt.Y)) AndAlso
               (Pt.X < (V(J).X - V(I).X) * (Pt.Y - V(I).Y) / (V(J).Y - V(I).Y) + V(I).X) Then Inside = Not Inside
            J = I
        Next
        Return Inside
    End Function
End Class
