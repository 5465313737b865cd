' Base for every drawable shape: it carries the shape's vertices in map coordinates, its style,
' selection flag, Value, label and its Index within the owning layer, while each subclass supplies
' Draw. The three HitTest overloads share one pattern. Each converts the vertices to screen points
' with ConvertToScreenCoord and builds a GDI+ Region for the shape: a small square for points, a
' widened path for lines, the filled outline for polygons, or a PolyPolygon's own region. It tests
' that region against a pixel, a rectangle or a polygon, disposes it and returns Index or -1. The
' layer depends on Index matching list position and on IsInViewPort to skip off-screen objects.
Imports BruTile

<Serializable()> Partial Public MustInherit Class GK_DrawingObject
    ''' <summary>
    ''' Position in the owning layer's list, assigned by the layer's Add and ReIndex; HitTest
    ''' returns it on a hit.
    ''' </summary>
    Private _Index As Integer
    Private _Selected As Boolean
    Private _Parent As String
    Private _ObjectName As String
    Private _ObjType As Structures.DrawObjectType
    ''' <summary>
    ''' Stored bounding box with Y growing upward; CalcDrawingObjectExtents fills it and the layer's
    ''' CalcLayerExtents reads it.
    ''' </summary>
    Private _UpperLeftX As Double
    Private _LowerRightY As Double
    Private _LowerRightX As Double
    Private _UpperLeftY As Double
    Private _LineColor As Color
    Private _FillColor As Color
    Private _LineWidth As Integer
    Private _FillPolys As Boolean
    Private _PenWidth As Single
    ''' <summary>
    ''' Numeric value the layer folds into its zMin/zMax range.
    ''' </summary>
    Private _Value As Double
    Private _Vertices() As Structures.PointZ
    ''' <summary>
    ''' Each object starts with its own hidden label.
    ''' </summary>
    Private _Label As GK_Label = New GK_Label With {.Visible = False}

    ''' <summary>
    ''' Each concrete shape draws itself; the layer calls this when rendering and after clearing the
    ''' selection.
    ''' </summary>
    Public Overloads MustOverride Sub Draw(ByVal DrawParams As drawParameters)
    Public Sub New()
        MyBase.New()

    End Sub
    ''' <summary>
    ''' Resets the bounds to inverted sentinels and folds in every vertex: vertices (2,5) and (8,1)
    ''' give UpperLeftX 2, UpperLeftY 5, LowerRightX 8 and LowerRightY 1. An empty array has upper
    ''' bound -1, so the loop is skipped and the sentinels remain, which the layer's
    ''' CalcLayerExtents then ignores. Vertices must not be Nothing.
    ''' </summary>
    Public Sub CalcDrawingObjectExtents()
        ' Calculates the drawing extents.
        '------------------------------------------------
        Me._UpperLeftX = System.Double.MaxValue
        Me._LowerRightX = System.Double.MinValue
        Me._LowerRightY = System.Double.MaxValue
        Me._UpperLeftY = System.Double.MinValue

        For i As Integer = 0 To Me.Vertices.GetUpperBound(0)
            Me._UpperLeftY = _
                Math.Max(Me._Vertices(i).Y, Me._UpperLeftY)
            Me._UpperLeftX = _
                Math.Min(Me._Vertices(i).X, Me._UpperLeftX)
            Me._LowerRightX = _
                Math.Max(Me._Vertices(i).X, Me._LowerRightX)
            Me._LowerRightY = _
                Math.Min(Me._Vertices(i).Y, Me._LowerRightY)
        Next

    End Sub
    ''' <summary>
    ''' Even-odd crossing test. Each edge from vertex j to vertex i that straddles the horizontal
    ''' line through testy, and crosses it to the right of testx, flips c. j starts at nvert - 1, so
    ''' the closing edge is included. The straddle check also keeps horizontal edges, whose Y values
    ''' are equal, out of the division. Example: for the square (0,0),(4,0),(4,4),(0,4) and test
    ''' point (1,1), only the edge at x = 4 crosses to the right, so c ends True.
    ''' </summary>
    Public Function PtInPoly( _
       ByVal nvert As Integer, _
       ByVal vertx() As Double, _
       ByVal verty() As Double, _
       ByVal testx As Single, _
       ByVal testy As Single) As Boolean
        Dim i, j As Integer
        Dim c As Boolean
        c = False
        j = nvert - 1
        For i = 0 To nvert - 1

            If ((verty(i) > testy) <> (verty(j) > testy)) _
               AndAlso (testx < ((vertx(j) - vertx(i)) _
               * (testy - verty(i)) / (verty(j) - verty(i)) _
               + vertx(i))) Then c = Not c
            j = i
        Next
        Return c
    End Function
    ''' <summary>
    ''' Point hit test in screen pixels. Points count as a 12 by 12 square around the vertex, lines
    ''' as their path widened by a 6-pixel pen, Polygon as its filled outline, and PolyPolygon as
    ''' the region GetRegion returns. Any other type builds no region and gives -1.
    ''' </summary>
    Public Overloads Function HitTest(ByVal X As Integer, ByVal Y As Integer, _
    ByVal DrawParams As drawParameters) As Integer

        Dim ScreenVerts() As Point
        Dim PerimGP As System.Drawing.Drawing2D.GraphicsPath
        Dim GPRPen As Pen
        Dim ptIso As Region = Nothing
        Dim RetIdx As Integer
        Select Case Me._ObjType
            Case Structures.DrawObjectType.PointZ, Structures.DrawObjectType.Point

                ScreenVerts = ConvertToScreenCoord(Me.Vertices, DrawParams)
                With ScreenVerts(0)
                    Dim pt As New Rectangle(.X - 6, .Y - 6, 12, 12)
                    ptIso = New Region(pt)
                End With
            Case Structures.DrawObjectType.PolyLine, Structures.DrawObjectType.Line, Structures.DrawObjectType.PolyLineZ
                ScreenVerts = ConvertToScreenCoord(Me.Vertices, DrawParams)
                ' When CalcSegmentLength reports 0 for the screen points, the square around the
                ' first vertex is used instead of a widened path.
                If CalcSegmentLength(ScreenVerts) > 0 Then
                    PerimGP = New System.Drawing.Drawing2D.GraphicsPath
                    PerimGP.AddLines(ScreenVerts)
                    GPRPen = New Pen(Color.Black, 6)
                    PerimGP.Widen(GPRPen)
                    ptIso = New Region(PerimGP)
                    GPRPen.Dispose()
                    PerimGP.Dispose()
                Else
                    With ScreenVerts(0)
                        Dim pt As New Rectangle(.X - 6, .Y - 6, 12, 12)
                        ptIso = New Region(pt)
                    End With
                End If

            Case Structures.DrawObjectType.Polygon
                Dim PolyGP As System.Drawing.Drawing2D.GraphicsPath
                PolyGP = New System.Drawing.Drawing2D.GraphicsPath
                ScreenVerts = ConvertToScreenCoord(Me.Vertices, DrawParams)
                PolyGP.AddPolygon(ScreenVerts)
                ptIso = New Region(PolyGP)
                PolyGP.Dispose()
            Case Structures.DrawObjectType.PolyPolygon
                With CType(Me, GK_PolyPolygon)
                    ptIso = .GetRegion(DrawParams)
                End With
        End Select
        RetIdx = -1
        ' The region is disposed on both outcomes. A hit returns the stored Index rather than a
        ' fresh list lookup, so it is only as current as the last ReIndex.
        If Not ptIso Is Nothing Then
            If ptIso.IsVisible(X, Y) Then
                ptIso.Dispose()
                ptIso = Nothing
                RetIdx = Me.Index
            Else
                ptIso.Dispose()
                ptIso = Nothing
                RetIdx = -1
            End If
        End If
        Return RetIdx
    End Function
    ''' <summary>
    ''' Rectangle hit test with tighter shapes: points become a 4 by 4 square and lines are widened
    ''' by a 4-pixel pen. Region.IsVisible(Rectangle) counts any overlap as a hit. PolyLineZ has no
    ''' case here and returns -1.
    ''' </summary>
    Public Overloads Function HitTest(ByVal RectRegion As Rectangle, ByVal DrawParams As drawParameters) As Integer
        Dim ptIso As Region = Nothing
        Dim ScreenVerts() As Point
        Dim PerimGP As System.Drawing.Drawing2D.GraphicsPath
        Dim GPRPen As Pen
        Dim RetIdx As Integer
        Select Case Me._ObjType
            Case Structures.DrawObjectType.Point, Structures.DrawObjectType.PointZ
                ScreenVerts = ConvertToScreenCoord(Me.Vertices, DrawParams)
                With ScreenVerts(0)
                    Dim pt As New Rectangle(.X - 2, .Y - 2, 4, 4)
                    ptIso = New Region(pt)
                End With
            Case Structures.DrawObjectType.Line, Structures.DrawObjectType.PolyLine
                ScreenVerts = ConvertToScreenCoord(Me.Vertices, DrawParams)
                If CalcSegmentLength(ScreenVerts) > 0 Then
                    PerimGP = New System.Drawing.Drawing2D.GraphicsPath
                    PerimGP.AddLines(ScreenVerts)
                    GPRPen = New Pen(Color.Black, 4)
                    PerimGP.Widen(GPRPen)
                    ptIso = New Region(PerimGP)
                    GPRPen.Dispose()
                    PerimGP.Dispose()
                Else
                    With ScreenVerts(0)
                        Dim pt As New Rectangle(.X - 2, .Y - 2, 4, 4)
                        ptIso = New Region(pt)
                    End With
                End If

            Case Structures.DrawObjectType.Polygon
                Dim PolyGP As System.Drawing.Drawing2D.GraphicsPath
                PolyGP = New System.Drawing.Drawing2D.GraphicsPath
                ScreenVerts = ConvertToScreenCoord(Me.Vertices, DrawParams)
                PolyGP.AddPolygon(ScreenVerts)
                ptIso = New Region(PolyGP)
                PolyGP.Dispose()

            Case Structures.DrawObjectType.PolyPolygon

                With CType(Me, GK_PolyPolygon)
                    ptIso = .GetRegion(DrawParams)
                End With
        End Select
        RetIdx = -1
        If Not ptIso Is Nothing Then
            If ptIso.IsVisible(RectRegion) Then
                ptIso.Dispose()
                ptIso = Nothing
                RetIdx = Me.Index
            Else
                ptIso.Dispose()
                ptIso = Nothing
                RetIdx = -1
            End If
        End If
        Return RetIdx
    End Function
    ''' <summary>
    ''' Polygon hit test. PolyPoints, which must be in screen pixels like the converted vertices,
    ''' become a test region, and the shape counts as hit when its region's intersection with that
    ''' test region is not empty. Points use a 4 by 4 square while lines use a 6-pixel pen. IsEmpty
    ''' needs DrawParams.DestGraphics, and TestRegion is disposed before returning.
    ''' </summary>
    Public Overloads Function HitTest(ByVal PolyPoints() As PointF, ByVal DrawParams As drawParameters) As Integer
        Dim ptIso As Region = Nothing
        Dim ScreenVerts() As Point
        Dim PerimGP As System.Drawing.Drawing2D.GraphicsPath
        Dim GPRPen As Pen
        Dim RetIdx As Integer

        Dim PolyGPTest As New System.Drawing.Drawing2D.GraphicsPath
        Dim TestRegion As Region = Nothing

        PolyGPTest.AddPolygon(PolyPoints)
        TestRegion = New Region(PolyGPTest)
        PolyGPTest.Dispose()

        Select Case Me._ObjType
            Case Structures.DrawObjectType.Point, Structures.DrawObjectType.PointZ
                ScreenVerts = ConvertToScreenCoord(Me.Vertices, DrawParams)
                With ScreenVerts(0)
                    Dim pt As New Rectangle(.X - 2, .Y - 2, 4, 4)
                    ptIso = New Region(pt)
                End With
            Case Structures.DrawObjectType.Line, Structures.DrawObjectType.PolyLine

                ScreenVerts = ConvertToScreenCoord(Me.Vertices, DrawParams)
                If CalcSegmentLength(ScreenVerts) > 0 Then
                    PerimGP = New System.Drawing.Drawing2D.GraphicsPath
                    PerimGP.AddLines(ScreenVerts)
                    GPRPen = New Pen(Color.Black, 6)
                    PerimGP.Widen(GPRPen)
                    ptIso = New Region(PerimGP)
                    GPRPen.Dispose()
                    PerimGP.Dispose()
                Else
                    With ScreenVerts(0)
                        Dim pt As New Rectangle(.X - 2, .Y - 2, 4, 4)
                        ptIso = New Region(pt)
                    End With
                End If

            Case Structures.DrawObjectType.Polygon
                Dim PolyGP As System.Drawing.Drawing2D.GraphicsPath
                PolyGP = New System.Drawing.Drawing2D.GraphicsPath
                ScreenVerts = ConvertToScreenCoord(Me.Vertices, DrawParams)
                PolyGP.AddPolygon(ScreenVerts)
                ptIso = New Region(PolyGP)
                PolyGP.Dispose()
            Case Structures.DrawObjectType.PolyPolygon
                With CType(Me, GK_PolyPolygon)
                    ptIso = .GetRegion(DrawParams)
                End With
        End Select
        RetIdx = -1
        If Not ptIso Is Nothing Then
            ' Intersect changes ptIso in place; it is disposed right after the test.
            ptIso.Intersect(TestRegion)
            If Not ptIso.IsEmpty(DrawParams.DestGraphics) Then
                ptIso.Dispose()
                ptIso = Nothing
                RetIdx = Me.Index
            Else
                ptIso.Dispose()
                ptIso = Nothing
                RetIdx = -1
            End If
        End If
        TestRegion.Dispose()
        Return RetIdx
    End Function

    ''' <summary>
    ''' Read by the layer's delete routines to choose which objects to remove or flag, and cleared
    ''' by ClearSelectedObjects.
    ''' </summary>
    Public Property Selected As Boolean
        Get
            Return _Selected
        End Get
        Set(value As Boolean)
            _Selected = value
        End Set
    End Property


    Public Property Label As GK_Label
        Get
            Return _Label
        End Get
        Set(ByVal Val As GK_Label)
            _Label = Val
        End Set
    End Property


    Public Property Parent As String
        Get
            Return _Parent
        End Get
        Set(value As String)
            _Parent = value
        End Set
    End Property
    Public Overridable Property Index As Integer
        Get
            Return _Index
        End Get
        Set(value As Integer)
            _Index = value
        End Set
    End Property
    Public Property FillPolys As Boolean
        Get
            Return _FillPolys
        End Get
        Set(value As Boolean)
            _FillPolys = value
        End Set
    End Property
    Public Overridable Property PenWidth As Single
        Get
            Return _PenWidth
        End Get
        Set(value As Single)
            _PenWidth = value
        End Set
    End Property
    Public Overridable Property FillColor As Color
        Get
            Return _FillColor
        End Get
        Set(value As Color)
            _FillColor = value
        End Set
    End Property
    Public Overridable Property LineColor As Color
        Get
            Return _LineColor
        End Get
        Set(value As Color)
            _LineColor = value
        End Set
    End Property
    Public Overridable Property ObjType As Structures.DrawObjectType
        Get
            Return _ObjType
        End Get
        Set(value As Structures.DrawObjectType)
            _ObjType = value
        End Set
    End Property
    ''' <summary>
    ''' The property returns and stores the array itself; HitTest and IsInViewPort read it on every
    ''' call, so edited vertices take effect on the next call without recomputing the stored bounds.
    ''' </summary>
    Public Overridable Property Vertices As RalbeFen.Structures.PointZ()
        Get
            Return _Vertices
        End Get
        Set(value As RalbeFen.Structures.PointZ())
            _Vertices = value
        End Set
    End Property
    Public Overridable Property Value As Double
        Get
            Return _Value
        End Get
        Set(value As Double)
            _Value = value
        End Set
    End Property
    Public Overridable Property UpperLeftX As Double
        Get
            Return _UpperLeftX
        End Get
        Set(value As Double)
            _UpperLeftX = value
        End Set
    End Property
    Public Overridable Property LowerRightX As Double
        Get
            Return _LowerRightX
        End Get
        Set(value As Double)
            _LowerRightX = value
        End Set
    End Property
    Public Overridable Property LowerRightY As Double
        Get
            Return _LowerRightY
        End Get
        Set(value As Double)
            _LowerRightY = value
        End Set
    End Property
    Public Overridable Property UpperLeftY As Double
        Get
            Return _UpperLeftY
        End Get
        Set(value As Double)
            _UpperLeftY = value
        End Set
    End Property
    Public Overridable Property ObjectName As String
        Get
            Return _ObjectName
        End Get
        Set(value As String)
            _ObjectName = value
        End Set
    End Property

    ''' <summary>
    ''' True when the box around the object's vertices overlaps the view of DrawParams. The box is
    ''' taken from the vertices on each call, since edits do not refresh the stored bounds. An object
    ''' without vertices is left to its Draw.
    ''' </summary>
    Public Function IsInViewPort(ByVal DrawParams As drawParameters) As Boolean
        Dim V As Structures.PointZ() = Me.Vertices
        If V Is Nothing OrElse V.Length = 0 Then Return True
        Dim MinX As Double = Double.MaxValue, MaxX As Double = Double.MinValue
        Dim MinY As Double = Double.MaxValue, MaxY As Double = Double.MinValue
        For I As Integer = 0 To V.Length - 1
            MinX = Math.Min(MinX, V(I).X) : MaxX = Math.Max(MaxX, V(I).X)
            MinY = Math.Min(MinY, V(I).Y) : MaxY = Math.Max(MaxY, V(I).Y)
        Next
        ' Example: vertices spanning Y 10..20 against a view with grScaleBottom 25 give MaxY 20 <
        ' 25, so the object is out of view. The comparisons are strict, so a box that only touches
        ' the view's edge counts as in view.
        Return Not (MaxX < DrawParams.grScaleLeft Or MinX > DrawParams.grScaleRight Or MaxY < DrawParams.grScaleBottom Or MinY > DrawParams.grScaleTop)
    End Function
End Class
