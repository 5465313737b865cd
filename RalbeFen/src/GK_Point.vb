' A single-vertex map point drawn as a circle, square, triangle or cross hair, with optional
' square edit handles that let the mouse drag its vertex. Draw rebuilds the handle regions from
' the current screen position whenever Editing is on. HitTestHandle searches those regions for the
' vertex under the cursor and records it in _VertToEdit, and MoveVertice converts the cursor back
' to map units and writes that vertex. MouseMove ties these steps together, so handles exist only
' after a Draw in editing mode.
Option Strict On
Imports System.Drawing
Imports System
Imports System.Windows.Forms

<Serializable()>
Public Class GK_Point
    Inherits GK_DrawingObject
    Implements ICloneable

#Region "Variables"
    Private _PointStyle As Structures.PointStyleEnum = Structures.PointStyleEnum.Circle
    Private _PointSize As Single = 10.0F
    ''' <summary>
    ''' Holds the Editing flag as a number: the setter stores CInt(True), which is -1, or 0, and the
    ''' getter tests for non-zero.
    ''' </summary>
    Private _Editing As Single
    Private _MovingVertice As Boolean
    ''' <summary>
    ''' Index chosen by the last HitTestHandle, or -1 when no handle was hit; it is 0 until the
    ''' first hit test.
    ''' </summary>
    Private _VertToEdit As Integer
    ''' <summary>
    ''' One 6 by 6 pixel region per screen vertex, replaced on each Draw while editing.
    ''' </summary>
    Private _EditHandles As List(Of System.Drawing.Region)
#End Region

#Region "Constructor"
    Public Sub New()
        Me.FillColor = Drawing.Color.Green
        Me.LineColor = Drawing.Color.Red
        Me.PenWidth = 1.0F

        ' GK_Label.Draw keeps caller offsets for point owners, so an OffsetY of -8 starts the text
        ' 8 pixels below the point.
        Me.Label.OffsetX = 0
        Me.Label.OffsetY = -8
    End Sub

#End Region

#Region "Properties"
    Public Property MovingVertice() As Boolean
        Get
            Return _MovingVertice
        End Get
        Set(ByVal value As Boolean)
            _MovingVertice = value
        End Set
    End Property

    Public Property Editing() As Boolean
        Get
            Return (_Editing <> 0)
        End Get
        Set(ByVal value As Boolean)
            _Editing = CInt(value)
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

    Public Property PointStyle() As Structures.PointStyleEnum
        Get
            Return _PointStyle
        End Get
        Set(ByVal value As Structures.PointStyleEnum)
            _PointStyle = value
        End Set
    End Property

    ''' <summary>
    ''' Every bound reads and writes the one vertex, so setting any X bound moves the point
    ''' horizontally and any Y bound moves it vertically.
    ''' </summary>
    Public Overrides Property UpperLeftX() As Double
        Get
            Return Me.Vertices(0).X
        End Get
        Set(ByVal value As Double)
            Me.Vertices(0).X = value
        End Set
    End Property
    Public Overrides Property LowerRightX() As Double
        Get
            Return Me.Vertices(0).X
        End Get
        Set(ByVal value As Double)
            Me.Vertices(0).X = value
        End Set
    End Property
    Public Overrides Property UpperLeftY() As Double
        Get
            Return Me.Vertices(0).Y
        End Get
        Set(ByVal value As Double)
            Me.Vertices(0).Y = value
        End Set
    End Property
    Public Overrides Property LowerRightY() As Double
        Get
            Return Me.Vertices(0).Y
        End Get
        Set(ByVal value As Double)
            Me.Vertices(0).Y = value
        End Set
    End Property
    Public ReadOnly Property VertToEdit() As Integer
        Get
            Return _VertToEdit
        End Get
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' The drag step uses the _VertToEdit left by the previous call, and the new hit test then
    ''' updates it. When a vertex moves, MoveVertice redraws, which in editing mode rebuilds the
    ''' handles at the new position before the hit test runs. The cursor shape is set to match the
    ''' result.
    ''' </summary>
    Public Function MouseMove(ByVal X As Integer, ByVal Y As Integer, ByVal DP As drawParameters) As Integer
        If _MovingVertice = True Then
            MoveVertice(X, Y, DP)
        End If
        Dim Handle As Integer = Me.HitTestHandle(X, Y)

        If Handle < 0 Then
            Cursor.Current = Cursors.Default
            Return Handle
        Else
            Cursor.Current = Cursors.SizeAll
            Return Handle
        End If

    End Function
    ''' <summary>
    ''' Inverts the screen mapping. X pixels are divided by MetersPerGraphicsPixX and added to the
    ''' left edge, and Y pixels are divided and subtracted from the top because screen Y grows
    ''' downward. With grScaleLeft 1000, grScaleTop 5000, a factor of 2 and a cursor at 50,40, the
    ''' vertex moves to 1025,4980. Nothing moves while _VertToEdit is -1.
    ''' </summary>
    Public Sub MoveVertice(ByVal X As Integer, ByVal Y As Integer, ByVal DP As drawParameters)
        If _VertToEdit <> -1 Then
            Dim ReX As Double = DP.grScaleLeft + (X) / DP.MetersPerGraphicsPixX
            Dim ReY As Double = DP.grScaleTop - ((Y) / DP.MetersPerGraphicsPixY)
            Me.Vertices(_VertToEdit).X = ReX
            Me.Vertices(_VertToEdit).Y = ReY
            Me.Draw(DP)
        End If
    End Sub

    ''' <summary>
    ''' A 4 by 4 probe centred on the cursor is tested against each handle, and the first region it
    ''' touches wins. Since the handles span 6 pixels around each vertex, the cursor must be within
    ''' about 5 pixels on each axis. Outside edit mode, or before any Draw has built handles, the
    ''' result is -1.
    ''' </summary>
    Public Function HitTestHandle(ByVal X As Integer, ByVal Y As Integer) As Integer

        Dim HandleIndex As Integer = 0
        If _Editing <> 0 AndAlso _EditHandles IsNot Nothing Then
            For Each Handle In _EditHandles
                If _EditHandles(HandleIndex).IsVisible(New Rectangle(X - 2, Y - 2, 4, 4)) = True Then
                    _VertToEdit = HandleIndex
                    Return HandleIndex
                End If
                HandleIndex += 1
            Next
        End If
        _VertToEdit = -1
        Return -1
    End Function
    Public Overrides Sub Draw(ByVal DrawParam As drawParameters)
        Dim Pts() As System.Drawing.Point
        Dim PntSize As Single = _PointSize
        Dim SavedPointSize As Single = PntSize
        ' The zero clamp affects only PointWidth; the offsets still use the original size.
        ' PointSize 10 draws a 20-pixel shape from X-10 to X+10, while PointSize 0 draws a 2-pixel
        ' shape whose corner sits on the vertex.
        If PntSize = 0.0F Then PntSize = 1.0F
        Dim PointWidth As Single = PntSize * 2.0F
        Dim DrawingPen As Pen
        Dim DrawingBrush As Brush

        ' Selected points use the shared selection colour, with a hatch brush whose background is
        ' fully transparent so the map shows through.
        If Me.Selected = True Then
            DrawingPen = New Pen(CommonFunctions.SelectionColor, Me.PenWidth)
            DrawingBrush = New Drawing2D.HatchBrush(CommonFunctions.SelectionFillStyle, CommonFunctions.SelectionColor, Color.FromArgb(0, 0, 0, 0))
        Else
            DrawingPen = New Pen(Me.LineColor, Me.PenWidth)
            DrawingBrush = New SolidBrush(Me.FillColor)
        End If
        ' A grScaleHeight of negative infinity skips the shape and handles, but the label below is
        ' still drawn.
        If Double.IsNegativeInfinity(DrawParam.grScaleHeight) = False Then
            Pts = CommonFunctions.ConvertToScreenCoord(Me.Vertices, DrawParam)
            If Pts IsNot Nothing Then
                If _Editing <> 0 Then
                    If _EditHandles IsNot Nothing Then
                        ' Old regions are disposed before the list is replaced, since each Region
                        ' holds a GDI+ handle.
                        For Each oldReg As Region In _EditHandles
                            oldReg.Dispose()
                        Next
                    End If
                    _EditHandles = New List(Of Region)()
                    For Each pt As Drawing.Point In Pts
                        Dim r As New Rectangle(pt.X - 3, pt.Y - 3, 6, 6)
                        Dim reg As New Region(r)
                        _EditHandles.Add(reg)
                        DrawParam.DestGraphics.DrawRectangle(Pens.Black, r)
                    Next
                End If
                Select Case _PointStyle
                    Case Is = Structures.PointStyleEnum.Circle '--Circle
                        DrawParam.DestGraphics.FillEllipse(DrawingBrush, Pts(0).X - SavedPointSize, Pts(0).Y - SavedPointSize, PointWidth, PointWidth)
                        DrawParam.DestGraphics.DrawEllipse(DrawingPen, Pts(0).X - SavedPointSize, Pts(0).Y - SavedPointSize, PointWidth, PointWidth)
                    Case Is = Structures.PointStyleEnum.Square ' ---Square
                        DrawParam.DestGraphics.FillRectangle(DrawingBrush, Pts(0).X - SavedPointSize, Pts(0).Y - SavedPointSize, PointWidth, PointWidth)
                        DrawParam.DestGraphics.DrawRectangle(DrawingPen, Pts(0).X - SavedPointSize, Pts(0).Y - SavedPointSize, PointWidth, PointWidth)
                    Case Is = Structures.PointStyleEnum.Triangle ' ---Triangle
                        ' Apex above the point and base below: for size 10 at 100,100 the corners
                        ' are 100,90, then 110,110, then 90,110.
                        Dim Tri(0 To 2) As Drawing.Point
                        With Tri(0)
                            .X = Pts(0).X
                            .Y = CInt(Pts(0).Y - SavedPointSize)
                        End With
                        With Tri(1)
                            .X = CInt(Pts(0).X + SavedPointSize)
                            .Y = CInt(Pts(0).Y + SavedPointSize)
                        End With
                        With Tri(2)
                            .X = CInt(Pts(0).X - SavedPointSize)
                            .Y = CInt(Pts(0).Y + SavedPointSize)
                        End With
                        DrawParam.DestGraphics.FillPolygon(DrawingBrush, Tri)
                        DrawParam.DestGraphics.DrawPolygon(DrawingPen, Tri)
                    ' Two lines, each twice the size long, cross at the vertex, and no fill is
                    ' drawn.
                    Case Is = Structures.PointStyleEnum.CrossHair  '--Cross Hair
                        DrawParam.DestGraphics.DrawLine(DrawingPen, Pts(0).X - SavedPointSize, Pts(0).Y, Pts(0).X + SavedPointSize, Pts(0).Y)
                        DrawParam.DestGraphics.DrawLine(DrawingPen, Pts(0).X, Pts(0).Y - SavedPointSize, Pts(0).X, Pts(0).Y + SavedPointSize)
                End Select
            End If
        End If
        If Me.Label.Visible = True Then Me.Label.Draw(DrawParam, Structures.DrawObjectType.Point)


        DrawingPen.Dispose()
        DrawingBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Array.Clone copies the vertex array shallowly. Label is a class instance, so the clone
    ''' shares the same label object. PointStyle and PointSize are copied with the colours.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim NewPt As New GK_Point()
        ' Vertices must be assigned before the bounds below, because those setters write into
        ' Vertices(0) of the new point.
        NewPt.Vertices = DirectCast(Me.Vertices.Clone, Structures.PointZ())
        NewPt.Parent = Me.Parent
        NewPt.ObjectName = Me.ObjectName
        NewPt.Selected = Me.Selected
        NewPt.ObjType = Me.ObjType
        NewPt.Index = Me.Index
        NewPt.UpperLeftX = Me.UpperLeftX
        NewPt.LowerRightY = Me.LowerRightY
        NewPt.LowerRightX = Me.LowerRightX
        NewPt.UpperLeftY = Me.UpperLeftY
        NewPt.LineColor = Me.LineColor
        NewPt.FillColor = Me.FillColor
        NewPt.PenWidth = Me.PenWidth
        NewPt.Value = Me.Value
        NewPt.FillPolys = Me.FillPolys
        NewPt.PenWidth = Me.PenWidth
        NewPt.PointStyle = Me.PointStyle
        NewPt.PointSize = Me.PointSize
        NewPt.Label = Me.Label
        Return NewPt
    End Function
#End Region

End Class
