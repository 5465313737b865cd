''' <summary>
''' Draws one map vertex as a square, circle, triangle or crosshair marker, and lets it be dragged
''' while editing. The four bounding-box properties all report vertex 0 and discard assigned values,
''' so the box is that single point. With Editing on, Draw rebuilds a 6-pixel hit region for each
''' screen vertex. HitTestHandle probes those regions and records the hit index in _VertToEdit.
''' MoveVertice then uses that index to turn a pixel position back into map coordinates and redraw.
''' MouseMove runs these steps on each mouse event: it moves first when MovingVertice is set, then
''' re-tests to choose the cursor.
''' </summary>
<Serializable()> Public Class GK_PointZ
    Inherits GK_DrawingObject
    Implements ICloneable

    Private _PointStyle As Structures.PointStyleEnum = Structures.PointStyleEnum.Square
    ''' <summary>
    ''' Half the marker's extent in pixels, since every style spans from the vertex minus this value
    ''' to the vertex plus it; a new instance starts at 0.
    ''' </summary>
    Private _PointSize As Single
    Private _Editing As Boolean
    Private _MovingVertice As Boolean
    ''' <summary>
    ''' Index into Vertices of the handle last hit, or -1 after a miss; it holds 0 until
    ''' HitTestHandle first runs, and MoveVertice acts only when it is not -1.
    ''' </summary>
    Private _VertToEdit As Integer
    ''' <summary>
    ''' Pixel regions, one per converted vertex in order, rebuilt only by Draw while Editing is
    ''' true; HitTestHandle reads this list, so Draw must have run in edit mode first.
    ''' </summary>
    Private _EditHandles As List(Of Region)

    Public Sub New()
        MyBase.New()
        Me.FillColor = Color.Green
        Me.LineColor = Color.Red
        Me.PenWidth = 1
        Me.Label.OffsetX = 0 'put around the center of the point
        Me.Label.OffsetY = -8
    End Sub

    Public Property MovingVertice() As Boolean
        Get
            MovingVertice = _MovingVertice
        End Get
        Set(ByVal value As Boolean)
            _MovingVertice = value
        End Set
    End Property

    Public Property Editing() As Boolean
        Get
            Return _Editing
        End Get
        Set(ByVal value As Boolean)
            _Editing = value
        End Set
    End Property

    Public Property PointStyle() As Structures.PointStyleEnum
        Get
            Return _PointStyle
        End Get
        Set(ByVal value As Structures.PointStyleEnum)
            _PointStyle = value
        End Set
    End Property

    Public Property PointSize() As Single
        Get
            Return _PointSize
        End Get
        Set(ByVal value As Single)
            _PointSize = value
        End Set
    End Property

    ''' <summary>
    ''' These four setters ignore the value, so Clone's assignments to them change nothing and the
    ''' box keeps following vertex 0.
    ''' </summary>
    Public Overrides Property UpperLeftX() As Double
        Get
            Return MyBase.Vertices(0).X
        End Get
        Set(ByVal value As Double)
            'do nothing
        End Set
    End Property

    Public Overrides Property LowerRightX() As Double
        Get
            Return MyBase.Vertices(0).X
        End Get
        Set(ByVal value As Double)
            'do nothing
        End Set
    End Property

    Public Overrides Property UpperLeftY() As Double
        Get
            Return MyBase.Vertices(0).Y
        End Get
        Set(ByVal value As Double)
            'do nothing
        End Set
    End Property

    Public Overrides Property LowerRightY() As Double
        Get
            Return MyBase.Vertices(0).Y
        End Get
        Set(ByVal value As Double)
            'do nothing
        End Set
    End Property

    Public ReadOnly Property VertToEdit() As Integer
        Get
            Return _VertToEdit
        End Get
    End Property

    ''' <summary>
    ''' Moving comes before the hit test because MoveVertice redraws, which rebuilds the handle at
    ''' its new spot, so the test that follows finds it under the cursor again and keeps SizeAll
    ''' showing; returns the hit index or -1.
    ''' </summary>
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

    ''' <summary>
    ''' Inverts the screen mapping from the view origin and scale: with grScaleLeft 1000,
    ''' MetersPerGraphicsPixX 2 and X 50, X2 = 1000 + 50 / 2 = 1025; Y is subtracted from grScaleTop
    ''' because pixel rows grow downward.
    ''' </summary>
    Public Sub MoveVertice(ByVal X As Integer, ByVal Y As Integer, ByVal DP As drawParameters)
        Dim X2 As Double
        Dim Y2 As Double

        If _VertToEdit <> -1 Then

            X2 = DP.grScaleLeft + (X / DP.MetersPerGraphicsPixX)
            Y2 = DP.grScaleTop - (Y / DP.MetersPerGraphicsPixY)
            Me.Vertices(_VertToEdit).X = X2
            Me.Vertices(_VertToEdit).Y = Y2
            Me.Draw(DP)
        End If
    End Sub

    ''' <summary>
    ''' Probes a 4x4 square at the cursor against each 6x6 handle and returns the first overlapping
    ''' index, so a handle at x=100 is hit for cursor x from 96 to 104; a miss, or Editing off,
    ''' stores -1.
    ''' </summary>
    Public Function HitTestHandle(ByVal X As Integer, ByVal Y As Integer) As Integer
        Dim Found As Integer
        Dim foundIndex As Integer = 0

        If _Editing Then
            For Each EditHandle In _EditHandles
                If _EditHandles(foundIndex).IsVisible(New Rectangle(X - 2, Y - 2, 4, 4)) Then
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

    Public Overrides Sub Draw(ByVal DrawParam As drawParameters)
        Dim VerticesInPixels() As Point
        Dim PointBrush As Brush
        Dim Pen As Pen
        Dim PointSize, PointSize2 As Single

        ' Full side length; shapes start at vertex minus _PointSize so they are centred, e.g.
        ' PointSize 3 at pixel (50,40) fills a 6x6 box from (47,37).
        PointSize2 = _PointSize * 2

        'get pen and bursh for selected or deselected point
        If Selected Then
            Pen = New Pen(SelectionColor, Me.PenWidth)
            ' An alpha of 0 in the background colour leaves the gaps in the hatch transparent.
            PointBrush = New Drawing2D.HatchBrush(SelectionFillStyle, SelectionColor, Color.FromArgb(0, 0, 0, 0))
        Else
            Pen = New Pen(LineColor, Me.PenWidth)
            PointBrush = New SolidBrush(FillColor)
        End If

        If Double.IsNegativeInfinity(DrawParam.grScaleHeight) Then Exit Sub

        VerticesInPixels = ConvertToScreenCoord(MyBase.Vertices, DrawParam)

        ' A Nothing result from the conversion ends drawing with neither marker nor label.
        If VerticesInPixels Is Nothing Then Exit Sub

        If _Editing Then
            'determine the location of the hit test boxes
            _EditHandles = New List(Of Region)
            Dim DrawEditHandle As Rectangle
            Dim EditRegion As Region
            For Each Vert In VerticesInPixels
                ' Each handle is a 6x6 box centred on the vertex pixel and outlined in black, so
                ' what the user sees is exactly the region stored for hit testing.
                DrawEditHandle = New Rectangle(Vert.X - 3, Vert.Y - 3, 6, 6)
                EditRegion = New Region(DrawEditHandle)
                _EditHandles.Add(EditRegion)
                DrawParam.DestGraphics.DrawRectangle(Pens.Black, DrawEditHandle)
            Next
        End If

        ' Only vertex 0 becomes the marker; a style outside these four draws no marker but still
        ' draws the label.
        Select Case _PointStyle

            Case Is = Structures.PointStyleEnum.Square
                DrawParam.DestGraphics.FillRectangle(PointBrush, VerticesInPixels(0).X - _PointSize, VerticesInPixels(0).Y - _PointSize, PointSize2, PointSize2)
                DrawParam.DestGraphics.DrawRectangle(Pen, VerticesInPixels(0).X - _PointSize, VerticesInPixels(0).Y - _PointSize, PointSize2, PointSize2)

            Case Is = Structures.PointStyleEnum.Circle

                DrawParam.DestGraphics.FillEllipse(PointBrush, VerticesInPixels(0).X - _PointSize, VerticesInPixels(0).Y - _PointSize, PointSize2, PointSize2)
                DrawParam.DestGraphics.DrawEllipse(Pen, VerticesInPixels(0).X - _PointSize, VerticesInPixels(0).Y - _PointSize, PointSize2, PointSize2)

            Case Is = Structures.PointStyleEnum.Triangle
                Dim triangle(2) As Point

                ' Apex sits _PointSize above the vertex and the base _PointSize below it, giving
                ' an upward triangle 2 * _PointSize wide.
                triangle(0).X = VerticesInPixels(0).X
                triangle(0).Y = VerticesInPixels(0).Y - _PointSize

                triangle(1).X = VerticesInPixels(0).X + _PointSize
                triangle(1).Y = VerticesInPixels(0).Y + _PointSize

                triangle(2).X = VerticesInPixels(0).X - _PointSize
                triangle(2).Y = VerticesInPixels(0).Y + _PointSize

                DrawParam.DestGraphics.FillPolygon(PointBrush, triangle)
                DrawParam.DestGraphics.DrawPolygon(Pen, triangle)

            ' Two unfilled lines crossing at the vertex, each 2 * _PointSize long.
            Case Is = Structures.PointStyleEnum.CrossHair

                DrawParam.DestGraphics.DrawLine(Pen, VerticesInPixels(0).X - _PointSize, VerticesInPixels(0).Y, VerticesInPixels(0).X + _PointSize, VerticesInPixels(0).Y)
                DrawParam.DestGraphics.DrawLine(Pen, VerticesInPixels(0).X, VerticesInPixels(0).Y - _PointSize, VerticesInPixels(0).X, VerticesInPixels(0).Y + _PointSize)

                Pen.Dispose()
                PointBrush.Dispose()

        End Select

        'draw the annotation label text
        If Me.Label.Visible Then
            Me.Label.Draw(DrawParam, Structures.DrawObjectType.Point)
        End If
    End Sub

    ''' <summary>
    ''' Builds a fresh point and copies the shared settings; Vertices gets a new array through
    ''' Array.Clone, while edit state and handles start empty in the copy.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Initialize a new object.
        Dim objTGt As New GK_PointZ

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
        objTGt.PointStyle = Me.PointStyle
        objTGt.PointSize = Me.PointSize
        objTGt.Label = Me.Label
        Return objTGt

    End Function

End Class
