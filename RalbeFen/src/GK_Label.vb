' Draws a text label whose height is given in feet. It scales a 20-point reference font of the
' chosen face until the text height matches the requested size in graphics pixels. Draw converts
' the label point to screen coordinates. For line and polygon owners it then recomputes the
' offsets from the measured text, turning the text vertical when the heading exceeds 45. For any
' other owner it uses OffsetX and OffsetY as they were set.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
<Serializable()>
Public Class GK_Label

#Region "Private Variables"
    Dim _Height As Double
    Dim _LabelText As String
    Dim _LabelPoint As Structures.PointZ
    Dim _Align As Structures.LabelAlign
    Dim _Visible As Boolean
    Dim _Font As String
    Dim _FontColor As Drawing.Color
    Dim _OffsetX As Integer
    Dim _OffsetY As Integer
    Dim _LabelHeading As Single
    Dim _LabelPrecision As Integer

    Public Sub New()

    End Sub
#End Region

    Public Sub Draw(ByVal DrawParams As drawParameters, ByVal ObjectType As Structures.DrawObjectType)
        'Perform Draw Actions
        Dim PointX(0) As Double
        Dim PointY(0) As Double

        Dim p As New Pen(Color.Black)
        ' Reference font at size 20; its pixel height on the target graphics is the yardstick for
        ' the size calculation below.
        Dim myFont As Font = New Font(_Font, 20)
        Dim fontHeight As Single
        Dim FontSize As Single
        Dim ph As Single
        ' Numeric text is rounded to LabelPrecision places and written back into _LabelText, so
        ' LabelText holds the rounded string after the first draw. Math.Round throws if the
        ' precision lies outside 0 to 15.
        If CommonFunctions.IsNumeric(_LabelText) = True Then
            _LabelText = CStr(Math.Round(Convert.ToSingle(_LabelText), _LabelPrecision))
        End If

        '-- _Height is in Feet, Convert to pixels
        fontHeight = myFont.GetHeight(DrawParams.DestGraphics)
        ' Feet are divided by 3.28083989 to give meters, then multiplied by MetersPerGraphicsPixY.
        ' For example, 10 feet is 3.048 meters, and a factor of 2 gives ph 6.096. If the reference
        ' font is 30 pixels high, FontSize becomes 6.096 / 30 * 20, about 4.06.
        ph = Convert.ToSingle((_Height / 3.28083989) * DrawParams.MetersPerGraphicsPixY)
        FontSize = ((ph / fontHeight) * 20) ' This is a hack but it is the only way I could get the _FontSize to line up with the physical size

        ' A zero Height gives ph 0, and then nothing is drawn. Any other result is raised to at
        ' least 1 point, because the Font constructor rejects sizes of zero or less.
        If ph <> 0.0F Then
            If FontSize < 1.0F Then FontSize = 1.0F
            PointX(0) = _LabelPoint.X
            PointY(0) = _LabelPoint.Y

            Dim Pt() As PointF = CommonFunctions.ConvertToScreenCoordF(PointX, PointY, DrawParams)
            Dim TextBrush As New SolidBrush(_FontColor)
            Dim DrawFont As Font = New Font(_Font, FontSize)

            Dim Rect As System.Drawing.SizeF = DrawParams.DestGraphics.MeasureString(_LabelText, DrawFont)
            Dim StrFormat As New StringFormat
            Select Case ObjectType
                Case Is = Structures.DrawObjectType.Line, Structures.DrawObjectType.PolyLine, Structures.DrawObjectType.PolyLineZ, Structures.DrawObjectType.Polygon
                    ' For line-like owners the computed offsets overwrite OffsetX and OffsetY on
                    ' every draw. Vertical text is shifted left by its full measured height and up
                    ' by half its width, while horizontal text is centred on the point.
                    If _LabelHeading > 45.0F Then
                        StrFormat.FormatFlags = StringFormatFlags.DirectionVertical
                        _OffsetX = CInt(Rect.Height)
                        _OffsetY = CInt(Rect.Width / 2.0F)
                    Else
                        _OffsetY = CInt(Rect.Height / 2.0F)
                        _OffsetX = CInt(Rect.Width / 2.0F)
                        StrFormat.FormatFlags = StringFormatFlags.NoClip
                    End If
                Case Else
                    StrFormat.FormatFlags = StringFormatFlags.NoClip
            End Select
            ' Offsets are subtracted from the screen point, so positive values move the text left
            ' and up.
            Dim LabelPoint As New System.Drawing.PointF(Pt(0).X - _OffsetX, Pt(0).Y - _OffsetY)

            ' An exception from DrawString is discarded so that the disposals below still run.
            Try
                DrawParams.DestGraphics.DrawString(_LabelText, DrawFont, TextBrush, LabelPoint, StrFormat)
            Catch ex As Exception
            End Try
            DrawFont.Dispose()
            TextBrush.Dispose()
            StrFormat.Dispose()
        End If
        myFont.Dispose()
        p.Dispose()
    End Sub
    Public Property FontColor() As Drawing.Color
        Get
            Return _FontColor
        End Get
        Set(ByVal value As Drawing.Color)
            _FontColor = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a Double in feet, exposed as a Single.
    ''' </summary>
    Public Property Height() As Single
        Get
            Return CSng(_Height)
        End Get
        Set(ByVal value As Single)
            _Height = value
        End Set
    End Property

    Public Property LabelText() As String
        Get
            Return _LabelText
        End Get
        Set(ByVal value As String)
            _LabelText = value
        End Set
    End Property
    Public Property LabelHeading() As Single
        Get
            Return (_LabelHeading)
        End Get
        Set(ByVal value As Single)
            _LabelHeading = value
        End Set
    End Property
    Public Property LabelPrecision() As Integer
        Get
            Return (_LabelPrecision)
        End Get
        Set(ByVal value As Integer)
            _LabelPrecision = value
        End Set
    End Property
    Public Property Font() As String
        Get
            Return _Font
        End Get
        Set(ByVal value As String)
            _Font = value
        End Set
    End Property

    Public Property LabelPoint() As Structures.PointZ
        Get
            Return _LabelPoint
        End Get
        Set(ByVal value As Structures.PointZ)
            _LabelPoint = value
        End Set
    End Property

    Public Property Align() As Structures.LabelAlign
        Get
            Return _Align
        End Get
        Set(ByVal value As Structures.LabelAlign)
            _Align = value
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return _Visible
        End Get
        Set(ByVal value As Boolean)
            _Visible = value
        End Set
    End Property
    Public Property OffsetX() As Integer
        Get
            Return _OffsetX
        End Get
        Set(ByVal value As Integer)
            _OffsetX = value
        End Set
    End Property
    Public Property OffsetY() As Integer
        Get
            Return _OffsetY
        End Get
        Set(ByVal value As Integer)
            _OffsetY = value
        End Set
    End Property
End Class
