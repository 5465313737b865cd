' Renders a semivariogram chart into a bitmap: the empirical semivariances as red dots and a
' kriging model as a polyline, over ticked and labelled axes. Drawing helpers take chart
' coordinates whose origin is the lower-left corner of the plot area, inset by XSlice and YSlice,
' and convert them to pixels. CreateGraphicPar sets the layout and scales and calls
' InitializeGraph, which creates the bitmap and the shared Graphics. DrawCurve then samples the
' model, draws lines and then points, and GetGraph adds ticks and returns the bitmap. Every
' drawing call needs objGraphics from InitializeGraph, and all scaling uses 50 pixels per axis
' step rounded by Multip.
Namespace GeoStatisticalTool
Public Class GraphicSemivariogram
    '#Region "v ATTRIBUDES -> private"
    Dim widthGraph As Integer = 550
    Dim heightGraph As Integer = 200
    Dim graphXAxis As Double()
    Dim graphYAxis As Double()
    Dim graphx1Axis As Double()
    Dim graphy1Axis As Double()
    Dim graphColorL As Color = Color.Red
    ''' <summary>
    ''' Margin in pixels between the bitmap edge and the plot area on each side, so the plot area is
    ''' Width - 2*XSlice by Height - 2*YSlice.
    ''' </summary>
    Dim graphXSlice As Single = 1
    Dim graphYSlice As Single = 1
    Dim objGraphics As Graphics
    Dim objBitmap As Bitmap
    Dim graphXAxisText As String = "Distances m"
    Dim graphYAxisText As String = "Semivariogram"
    Dim graphTitle As String = "Line Graph"
    Dim graphTitleBackColor As Color = Color.White
    Dim graphTitleForeColor As Color = Color.Black
    ''' <summary>
    ''' Raw data units per 50 pixels on each axis, before Multip rounds them to a tick step.
    ''' </summary>
    Dim graphYrealValue As Single = 10
    Dim graphXrealValue As Single = 10
    ''' <summary>
    ''' Pixels per data unit, recomputed by SetPoints and SetPixels as 50 / Multip(real value).
    ''' </summary>
    Dim graphXprop As Single = 1
    Dim graphYprop As Single = 1
    ' #End Region

    ' #Region "v PROPERTIES -> public"
    Private m_spatial As ISpatialContinuityData
    Public Property Spatial() As ISpatialContinuityData
        Get
            Return m_spatial
        End Get
        Set(ByVal value As ISpatialContinuityData)
            m_spatial = value
        End Set
    End Property
    ''' <summary>
    ''' Values of 200 or less are ignored and the previous width is kept; Height behaves the same
    ''' way.
    ''' </summary>
    Public Property Width() As Integer
        Get
            Return widthGraph
        End Get
        Set(ByVal Value As Integer)
            If Value > 200 Then
                widthGraph = Value
            End If
        End Set
    End Property
    Public Property Height() As Integer
        Get
            Return heightGraph
        End Get
        Set(ByVal Value As Integer)
            If Value > 200 Then
                heightGraph = Value
            End If
        End Set
    End Property
    Public Property XAxis() As Double()
        Get
            Return graphXAxis
        End Get
        Set(ByVal value As Double())
            graphXAxis = value
        End Set
    End Property
    Public Property YAxis() As Double()
        Get
            Return graphYAxis
        End Get
        Set(ByVal value As Double())
            graphYAxis = value
        End Set
    End Property
    Public Property X1Axis() As Double()
        Get
            Return graphx1Axis
        End Get
        Set(ByVal value As Double())
            graphx1Axis = value
        End Set
    End Property
    Public Property Y1Axis() As Double()
        Get
            Return graphy1Axis
        End Get
        Set(ByVal value As Double())
            graphy1Axis = value
        End Set
    End Property
    Public Property GraphColor() As Color
        Get
            Return graphColorL
        End Get
        Set(ByVal value As Color)
            graphColorL = value
        End Set
    End Property
    Public Property XSlice() As Single
        Get
            Return graphXSlice
        End Get
        Set(ByVal value As Single)
            graphXSlice = value
        End Set
    End Property
    Public Property YSlice() As Single
        Get
            Return graphYSlice
        End Get
        Set(ByVal value As Single)
            graphYSlice = value
        End Set
    End Property
    Public Property XAxisText() As String
        Get
            Return graphXAxisText
        End Get
        Set(ByVal value As String)
            graphXAxisText = value
        End Set
    End Property
    Public Property YAxisText() As String
        Get
            Return graphYAxisText
        End Get
        Set(ByVal value As String)
            graphYAxisText = value
        End Set
    End Property
    Public Property Title() As String
        Get
            Return graphTitle
        End Get
        Set(ByVal value As String)
            graphTitle = value
        End Set
    End Property
    Public Property TitleBackColor() As Color
        Get
            Return graphTitleBackColor
        End Get
        Set(ByVal value As Color)
            graphTitleBackColor = value
        End Set
    End Property
    Public Property TitleForeColor() As Color
        Get
            Return graphTitleForeColor
        End Get
        Set(ByVal value As Color)
            graphTitleForeColor = value
        End Set
    End Property
    Public Property XrealValue() As Single
        Get
            Return graphXrealValue
        End Get
        Set(ByVal value As Single)
            graphXrealValue = value
        End Set
    End Property
    Public Property YrealValue() As Single
        Get
            Return graphYrealValue
        End Get
        Set(ByVal value As Single)
            graphYrealValue = value
        End Set
    End Property
    ' #End Region

    ' #Region "v CONSTRUCTOR -> public"
    Public Sub New()

    End Sub
    Public Sub New(ByVal spatial As SpatialContinuity)

        m_spatial = spatial
    End Sub
    ' #End Region

    ' #Region "v DRAWING FUNCTIONS -> public"
    Public Sub DrawLine(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)

        ' Converts chart coordinates to pixels: x shifts right by the margin and y is flipped so
        ' it grows upward. E.g. with Height 200 and YSlice 35, y = 0 maps to pixel row 165.
        x1 += XSlice
        x2 += XSlice
        y1 = Height - YSlice - y1
        y2 = Height - YSlice - y2
        Using linePen As New Pen(Color.Black, 1)
            objGraphics.DrawLine(linePen, x1, y1, x2, y2)
        End Using
    End Sub
    ''' <summary>
    ''' Uses the same transform as DrawLine, so the given point becomes the text's top-left corner.
    ''' </summary>
    Public Sub DrawText(ByVal x1 As Single, ByVal y1 As Single, ByVal text As String, ByVal size As Integer)

        x1 += XSlice
        y1 = Height - YSlice - y1
        Using textFont As New Font("Verdana", size), textBrush As New SolidBrush(Color.Black)
            objGraphics.DrawString(text, textFont, textBrush, x1, y1)
        End Using
    End Sub
    ''' <summary>
    ''' After the same transform, (x1, y1) becomes the top-left of the dot's bounding box; the dot
    ''' is always drawn in red.
    ''' </summary>
    Public Sub DrawPoint(ByVal x1 As Single, ByVal y1 As Single, ByVal size As Integer)

        x1 += XSlice
        y1 = Height - YSlice - y1
        Using pointBrush As New SolidBrush(Color.Red), pointPen As New Pen(Color.Red)
            objGraphics.FillEllipse(pointBrush, x1, y1, size, size)
            objGraphics.DrawEllipse(pointPen, x1, y1, size, size)
        End Using
    End Sub
    ' #End Region

    '	#Region "v FUNCTIONS -> public"
    Public Sub InitializeGraph()

        ' Each call starts a fresh bitmap and Graphics, discarding anything drawn before.
        objBitmap = New Bitmap(Width, Height)
        objGraphics = Graphics.FromImage(objBitmap)
        Using backBrush As New SolidBrush(Color.White)
            objGraphics.FillRectangle(backBrush, 0, 0, Width, Height)
        End Using
        ' Axes run from the plot origin to the far edge of the plot area, which is 480 by 130
        ' pixels with the CreateGraphicPar layout.
        DrawLine(0, 0, Width - (2 * XSlice), 0)
        DrawLine(0, 0, 0, Height - (2 * YSlice))
        SetAxisText(objGraphics)
        CreateTitle(objGraphics)
    End Sub
    Public Sub CreateGraph(ByVal graphColor As Color)

        Me.GraphColor = graphColor
        SetPoints(objGraphics)
    End Sub
    Public Sub CreateLines()

        SetPixels(objGraphics)
    End Sub
    Public Function GetGraph() As Bitmap

        ' Ticks and labels go on last, so they are drawn over the curve and the points.
        SetXAxis(objGraphics, Multip(XrealValue))
        SetYAxis(objGraphics, Multip(YrealValue))
        Return objBitmap
    End Function
    ''' <summary>
    ''' Rounds a positive number to one significant digit, giving the axis step used for tick labels
    ''' and scaling. For values up to 1 it counts how many times multiplying by 10 reaches 1, then
    ''' rounds to that many decimals: 0.034 needs two steps and gives 0.03. Above 1 it divides by 10
    ''' until the value drops below 1 and rounds that mantissa to one decimal: 347 becomes 0.347,
    ''' then 0.3, then 300.
    ''' </summary>
    Private Function Multip(ByVal number As Single) As Single
        Dim acum As Single = 0
        If number <= 1 Then
            acum = number
            Dim mult As Integer = 1
            Dim cent As Integer = 0
            ' The loop only ends once the scaled value reaches 1, so the input must be positive.
            While number < 1
                mult *= 10
                cent += 1
                number = acum * mult
            End While

            acum = Math.Round(acum, cent)
            Return acum
        Else
            acum = number
            Dim mult As Integer = 1
            Dim cent As Integer = 0
            While number >= 1
                mult *= 10
                cent += 1
                number = acum / mult
            End While
            acum /= mult
            ' Rounding to one decimal can carry up: 960 gives a mantissa of 0.96, which rounds to
            ' 1.0, so the result is 1000.
            acum = Math.Round(acum, 1)
            Return acum * mult
        End If
    End Function
    Private Sub SetXAxis(ByRef objGraphics As Graphics, ByVal islices As Single)

        Dim x1 As Single = 0
        Dim y1 As Single = 3
        Dim x2 As Single = 0
        Dim y2 As Single = -3
        Dim counter As Integer = 0
        Dim real As Integer = 1
        ' Puts a tick every 10 pixels along the plot width. The counter makes every fifth tick
        ' after the first long (±3 px) and labelled, at 50, 100, 150 px with labels islices × 1,
        ' 2, 3, which matches the 50 pixels-per-step scale. The other ticks span ±1 px.
        For i As Integer = 0 To Width - (2 * XSlice) Step 10
            If counter = 5 Then
                DrawLine(x1 + i, y1, x2 + i, y2)
                DrawText(x1 + i - 10, y2, Convert.ToString(islices * real), 6)
                counter = 0
                real += 1
            Else
                DrawLine(x1 + i, y1 - 2, x2 + i, y2 + 2)
            End If
            counter += 1
        Next
    End Sub
    Private Sub SetYAxis(ByRef objGraphics As Graphics, ByVal islices As Single)

        Dim x1 As Single = 3
        Dim y1 As Single = 0
        Dim x2 As Single = -3
        Dim y2 As Single = 0
        Dim counter As Integer = 0
        Dim real As Integer = 1
        ' Same tick pattern up the plot height; labels sit 18 px left of the axis and 6 px higher,
        ' so they line up beside their tick.
        For i As Integer = 0 To Height - (2 * YSlice) Step 10
            If counter = 5 Then
                DrawLine(x1, y1 + i, x2, y2 + i)
                DrawText(x1 - 18, y2 + i + 6, Convert.ToString(islices * real), 6)
                counter = 0
                real += 1
            Else
                DrawLine(x1 - 2, y1 + i, x2 + 2, y2 + i)
            End If
            counter += 1
        Next
    End Sub
    Private Sub SetPixels(ByRef objGraphics As Graphics)

        ' Uses the same scale as SetPoints, so the model curve and the dots share axes.
        graphXprop = 50 / Multip(XrealValue)
        graphYprop = 50 / Multip(YrealValue)
        ' Both arrays need at least one element. The curve is drawn only when they have the same
        ' length, as segments between consecutive scaled points.
        Dim xx As Single = Single.Parse(graphx1Axis(0).ToString()) * graphXprop
        Dim yy As Single = Single.Parse(graphy1Axis(0).ToString()) * graphYprop
        If graphx1Axis.Count() = graphy1Axis.Count() Then

            Dim i As Integer = 0
            Dim j As Integer = 0
            While i < graphx1Axis.Count() - 1 AndAlso j < graphy1Axis.Count() - 1
                DrawLine(xx, yy, Single.Parse(graphx1Axis(i + 1).ToString()) * graphXprop, Single.Parse(graphy1Axis(j + 1).ToString()) * graphYprop)
                xx = Single.Parse(graphx1Axis(i + 1).ToString()) * graphXprop
                yy = Single.Parse(graphy1Axis(j + 1).ToString()) * graphYprop
                i += 1
                j += 1
            End While
        End If
    End Sub
    Private Sub SetPoints(ByRef objGraphics As Graphics)

        graphXprop = 50 / Multip(XrealValue)
        graphYprop = 50 / Multip(YrealValue)
        Dim xx As Single = Single.Parse(XAxis(0).ToString())
        Dim yy As Single = Single.Parse(YAxis(0).ToString())
        ' Points are drawn only when both arrays have the same length; XAxis must not be empty,
        ' since its first element is read first.
        If XAxis.Count() = YAxis.Count() Then

            For i As Integer = 0 To XAxis.Count() - 1
                ' Each point is shifted 1.5 px left and up after scaling, then drawn as a
                ' 3 px dot.
                DrawPoint(Single.Parse(XAxis(i).ToString()) * graphXprop - 1.5F, Single.Parse(YAxis(i).ToString()) * graphYprop + 1.5F, 3)
            Next
        End If
    End Sub
    Private Sub SetAxisText(ByRef objGraphics As Graphics)

        Using textFont As New Font("Verdana", 7), textBrush As New SolidBrush(Color.Black)
            ' Draws directly in pixel coordinates rather than through DrawText; with the
            ' CreateGraphicPar layout, the x label starts at (240, 185).
            objGraphics.DrawString(XAxisText, textFont, textBrush, Width \ 2 - XSlice, Height - YSlice + 20)
            Dim x As Integer = 2
            Dim y As Integer = CInt(Math.Truncate(Height \ 2 - YSlice))

            ' The y label is written vertically, one character every 8 px downward, starting 65 px
            ' from the top with the default layout.
            For j As Integer = 0 To YAxisText.Length - 1
                objGraphics.DrawString(YAxisText(j).ToString(), textFont, textBrush, x, y)
                y += 8
            Next
        End Using
    End Sub
    Private Sub CreateTitle(ByRef objGraphics As Graphics)

        Using backBrush As New SolidBrush(TitleBackColor)
            ' The title band starts at x = Width\2 - XSlice, 10 px from the top, and is YSlice
            ' high; the title text wraps inside titleRect.
            objGraphics.FillRectangle(backBrush, Width \ 2 - XSlice, 10, Width - (2 * XSlice), YSlice)
        End Using
        Dim titleRect As New Rectangle(CInt(Math.Truncate(Width \ 2 - XSlice)), 10, CInt(Math.Truncate(Width - (2 * XSlice))), CInt(Math.Truncate(YSlice)))
        Using titleFont As New Font("Verdana", 8), titleBrush As New SolidBrush(TitleForeColor)
            objGraphics.DrawString(Title, titleFont, titleBrush, titleRect)
        End Using

    End Sub
    '  #End Region

    ' 	#Region "v PARTICULAR FUNCTION (FOR NOW) -> public"
    Public Function CreateGraphicPar(ByVal method As IKrigingModel) As Bitmap

        ' Fixed layout: a 480 × 130 pixel plot area inside 35 px margins.
        Height = 200
        Width = 550
        XSlice = 35
        YSlice = 35
        XAxisText = "Distance (m)"
        YAxisText = "Semivariance"
        Title = "Semivariogram"
        TitleBackColor = Color.White
        TitleForeColor = Color.Black
        ' Spatial must be set, and both arrays must be non-empty for Max to work.
        Dim distanceValues As Double() = Spatial.GetDistancesValues()
        Dim semivarianceValues As Double() = Spatial.GetSemivariancesValues()
        ' Scales the axes so the largest value spans about the plot size, at 50 px per step over
        ' 480 px (x) and 130 px (y). E.g. a maximum distance of 1000 gives 104.17, which Multip
        ' rounds to 100, so the scale is 0.5 px per metre.
        XrealValue = CSng((distanceValues.Max() * 50)) / 480
        YrealValue = CSng((semivarianceValues.Max() * 50)) / 130
        XAxis = distanceValues
        YAxis = semivarianceValues
        InitializeGraph()
        Return DrawCurve(method)
    End Function
    ''' <summary>
    ''' Needs InitializeGraph to have run first, which CreateGraphicPar does. Samples the model at
    ''' 150 evenly spaced distances from 0 up to just below the largest distance; e.g. a maximum of
    ''' 1500 gives a 10 m step and samples from 0 to 1490.
    ''' </summary>
    Public Function DrawCurve(ByVal method As IKrigingModel) As Bitmap

        Dim distanceStat As Stat = Spatial.GetDistanceStatistic()
        Dim step1 As Double = distanceStat.Max / 150
        Dim distances As Double() = New Double(149) {}
        Dim values As Double() = New Double(149) {}
        For i As Integer = 0 To 149 Step 1
            distances(i) = i * step1
            values(i) = method.GetValue(distances(i))
        Next
        X1Axis = distances
        Y1Axis = values
        ' The curve is drawn before the points, so the dots sit on top of it.
        CreateLines()
        CreateGraph(Color.Red)
        Return GetGraph()
    End Function
    ' #End Region
End Class
End Namespace
