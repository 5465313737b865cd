' Draws a GPS position cursor as a 128 by 128 bitmap. GetIcon uses CalcOffsetPos to place four
' polygon points around the centre (64, 64) and fills the canvas white. It then fills the polygon
' with FillColor, draws a black cross at the centre and, when DrawWidth is above zero, outlines
' the polygon with PenColor. IconSize sets how far the arrow reaches from the centre, and Rotation
' turns the whole shape clockwise in degrees.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Partial Public Class GPSCursor
    Dim mIconSize As Integer
    Dim DW As Single
    Dim PCol As Color
    Dim FCol As Color

    Public Property IconSize() As Integer
        Get
            Return mIconSize
        End Get
        Set(ByVal value As Integer)
            mIconSize = value
        End Set
    End Property

    Public Property DrawWidth() As Single
        Get
            Return DW
        End Get
        Set(ByVal value As Single)
            DW = value
        End Set
    End Property

    Public Property PenColor() As Color
        Get
            Return PCol
        End Get
        Set(ByVal value As Color)
            PCol = value
        End Set
    End Property

    Public Property FillColor() As Color
        Get
            Return FCol
        End Get
        Set(ByVal value As Color)
            FCol = value
        End Set
    End Property

    Public Function GetIcon(ByVal Rotation As Single) As Image
        Dim PPoints(3) As PointF
        Dim G1 As Graphics

        '# First Point
        With Me
            ' The tip lies 0.7 × IconSize from the centre along Rotation; IconSize 40 and Rotation
            ' 0 put it at (64, 36).
            .CalcOffsetPos(64, 64, mIconSize * 0.7, 0, Rotation, _
                           PPoints(0).Y, PPoints(0).X)
        End With

        '# Second Point
        With Me
            ' The two base corners sit half an IconSize out at 140° and 220°, mirror images about
            ' the pointing axis; with IconSize 40 and Rotation 0 the 140° corner is about (76.9,
            ' 79.3).
            .CalcOffsetPos(64, 64, mIconSize * 0.5, 140, Rotation, _
                           PPoints(1).Y, PPoints(1).X)
        End With


        '# Third Point
        With Me
            .CalcOffsetPos(64, 64, mIconSize * 0.5, 220, Rotation, _
                           PPoints(2).Y, PPoints(2).X)
        End With

        '# Fourth Point
        With Me
            ' Repeats the tip, so the point list ends where it starts.
            .CalcOffsetPos(64, 64, mIconSize * 0.7, 0, Rotation, _
                           PPoints(3).Y, PPoints(3).X)
        End With

        Dim ARGBBM As New Bitmap(128, 128, Imaging.PixelFormat.Format32bppRgb)

        G1 = Graphics.FromImage(ARGBBM)

        '# Draw The 'Target' Middle
        G1.FillRectangle(Brushes.White, New Rectangle(0, 0, 128, 128))

        '# Draw The Cursor
        G1.FillPolygon(New SolidBrush(FCol), PPoints)

        ' Each cross arm runs IconSize / 8 either side of the centre and is drawn after the fill
        ' so it shows on top; IconSize 40 gives 59 to 69.
        G1.DrawLine(New Pen(Color.Black), _
                    Convert.ToInt32(64 - (mIconSize / 8)), 64, _
                    Convert.ToInt32(64 + (mIconSize / 8)), 64)

        G1.DrawLine(New Pen(Color.Black), _
                    64, _
                    Convert.ToInt32(64 + (mIconSize / 8)), _
                    64, _
                    Convert.ToInt32(64 - (mIconSize / 8)))

        ' A width of zero or less leaves the polygon without an outline.
        If DW > 0 Then G1.DrawPolygon(New Pen(PCol, DW), PPoints)

        Return ARGBBM

    End Function

    ''' <summary>
    ''' Point at Distance pixels from StartY, StartX on the icon canvas, in the direction Rotation +
    ''' OffsetAngle (degrees clockwise from up). Canvas Y grows downward, so up is -Y. Y comes first.
    ''' </summary>
    Private Sub CalcOffsetPos(ByVal StartY As Double, ByVal StartX As Double, ByVal Distance As Double, ByVal OffsetAngle As Double, ByVal Rotation As Double, ByRef OutY As Single, ByRef OutX As Single)
        ' Sine gives the X step and cosine the upward Y step, so Rotation 90, OffsetAngle 0 and
        ' Distance 10 land at (74, 64).
        Dim Rads As Double = (Rotation + OffsetAngle) / 180 * Math.PI
        OutX = Convert.ToSingle(StartX + Math.Sin(Rads) * Distance)
        OutY = Convert.ToSingle(StartY - Math.Cos(Rads) * Distance)
    End Sub
End Class
