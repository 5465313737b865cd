''' <summary>
''' The view transform of the map: the graphics drawn on, its size in pixels, and the world box
''' (grScaleLeft/Top/Width/Height, map units) it shows. MetersPerGraphicsPixX/Y hold, despite the
''' name, pixels per map unit: screen x = (x - grScaleLeft) * MetersPerGraphicsPixX and
''' screen y = (grScaleTop - y) * MetersPerGraphicsPixY (see CommonFunctions.ConvertToScreenCoord).
''' </summary>
Public Class drawParameters
    Implements ICloneable

    Public DestGraphics As Graphics
    Public DestGraphicsWidth As Integer
    Public DestGraphicsHeight As Integer

    Public grScaleLeft As Double
    Public grScaleTop As Double
    Public grScaleRight As Double
    Public grScaleBottom As Double
    Public grScaleWidth As Double
    Public grScaleHeight As Double

    Public MetersPerGraphicsPixX As Double
    Public MetersPerGraphicsPixY As Double

    ''' <summary>
    ''' Shows the world box with its upper-left corner at ScaleLeft, ScaleTop and the size
    ''' WorldWidth x WorldHeight on a graphics of GraphicsWidth x GraphicsHeight pixels.
    ''' </summary>
    Public Sub CalcDrawParameters(ByVal GraphicsWidth As Integer, ByVal GraphicsHeight As Integer, ByVal ScaleLeft As Double, ByVal ScaleTop As Double, ByVal WorldWidth As Double, ByVal WorldHeight As Double)
        DestGraphicsWidth = GraphicsWidth
        DestGraphicsHeight = GraphicsHeight
        grScaleLeft = ScaleLeft
        grScaleTop = ScaleTop
        grScaleWidth = WorldWidth
        grScaleHeight = WorldHeight
        grScaleRight = ScaleLeft + WorldWidth
        grScaleBottom = ScaleTop - WorldHeight
        MetersPerGraphicsPixX = GraphicsWidth / WorldWidth
        MetersPerGraphicsPixY = GraphicsHeight / WorldHeight
    End Sub

    ''' <summary>
    ''' Fits the world rectangle (X = left, Y = top, map units) into DestGraphicsWidth x
    ''' DestGraphicsHeight, centred, with one scale for both axes. Margin 1.2 leaves the data a
    ''' little smaller than the view.
    ''' </summary>
    Public Sub ScaleMapToRect(ByVal WorldRect As RectangleF, ByVal Margin As Single)
        Dim W As Double = Math.Max(WorldRect.Width * Margin, 0.000001)
        Dim H As Double = Math.Max(WorldRect.Height * Margin, 0.000001)
        Dim Scale As Double = Math.Min(DestGraphicsWidth / W, DestGraphicsHeight / H)
        Dim CenterX As Double = WorldRect.X + WorldRect.Width / 2
        Dim CenterY As Double = WorldRect.Y - WorldRect.Height / 2
        Dim ViewW As Double = DestGraphicsWidth / Scale
        Dim ViewH As Double = DestGraphicsHeight / Scale
        CalcDrawParameters(DestGraphicsWidth, DestGraphicsHeight, CenterX - ViewW / 2, CenterY + ViewH / 2, ViewW, ViewH)
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

End Class
