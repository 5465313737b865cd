''' <summary>
''' Status bar control that shows readouts from the MapDisplayControl assigned through BoundMap. Its
''' handlers for that map's events write into fixed labels: cursor coordinates go to 1 and 2,
''' measure segment and total values to 3–6, circle radius to 5, pixel value to 3, and scale width
''' in miles to 7 after each redraw. Labels 3 and 5 are shared by more than one event, so whichever
''' event fires last sets their text. No map events are handled until a map is assigned. BackColor
''' is passed through to the inner status strip.
''' </summary>
Public Class ucStatusBar
    Private WithEvents _BoundMap As MapDisplayControl

    Private Sub _BoundMap_MeasureOutPut(ByVal MeasureLine As GK_XYZLine) Handles _BoundMap.MeasureOutPut

        ' Lengths get one decimal place and the map's linear unit name; bearings get two decimal
        ' places and no unit.
        Me.ToolStripStatusLabel3.Text = FormatNumberCommasAndDecimals(MeasureLine.LastSegmentLength, 1, "SegLen:", Me._BoundMap.LinearMeasure.ToString)
        Me.ToolStripStatusLabel4.Text = FormatNumberCommasAndDecimals(MeasureLine.LastSegmentBearing, 2, "SegBear:", "")
        Me.ToolStripStatusLabel5.Text = FormatNumberCommasAndDecimals(MeasureLine.Length, 1, "TotLen:", Me._BoundMap.LinearMeasure.ToString)
        Me.ToolStripStatusLabel6.Text = FormatNumberCommasAndDecimals(MeasureLine.BearingToFirstPoint, 2, "FPtBear:", "")

    End Sub

    Private Sub _BoundMap_MouseMove(ByVal Northing As Double, ByVal Easting As Double, ByVal XPixel As Integer, ByVal YPixel As Integer, ByVal FormattedNorth As String, ByVal FormattedEast As String) Handles _BoundMap.MouseMove
       
        Me.ToolStripStatusLabel1.Text = FormattedNorth
        Me.ToolStripStatusLabel2.Text = FormattedEast
        ' Labels 4–6 are cleared only when no measure, profile, circle or drawing mode is active,
        ' so tool readouts stay visible while the cursor moves. Label 3 is left alone because
        ' pixel-value lookups also write to it.
        If _BoundMap.Measure = False And _BoundMap.Profile = False And _BoundMap.DrawCircle = False And _BoundMap.bDrawing = False Then
            Me.ToolStripStatusLabel4.Text = ""
            Me.ToolStripStatusLabel5.Text = ""
            Me.ToolStripStatusLabel6.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' While a circle is drawn, label 5 shows its radius in the map's linear measure unit, as the
    ''' measure line shows its total length there. The map sends 0 when the circle is finished.
    ''' </summary>
    Private Sub _BoundMap_CircleRadius(ByVal Radius As Double) Handles _BoundMap.CircleRadius
        Me.ToolStripStatusLabel5.Text = FormatNumberCommasAndDecimals(Radius, 1, "Radius:", Me._BoundMap.LinearMeasure.ToString)
    End Sub

    Private Sub Map_FoundPixVal(ByVal RasterName As String, ByVal Value As Double, ByVal FormattedValue As String, ByVal Units As String) Handles _BoundMap.FoundPixVal
        Me.ToolStripStatusLabel3.Text = FormattedValue
    End Sub

#Region "properties"
    Public Property BoundMap() As MapDisplayControl
        Get
            Return _BoundMap
        End Get
        Set(ByVal value As MapDisplayControl)
            ' Because the field is WithEvents, assigning a map here attaches the Handles methods
            ' to it and detaches them from any map assigned before.
            _BoundMap = value

        End Set
    End Property

#End Region

    ''' <summary>
    ''' Builds a Format pattern with a thousands separator. For example, DecimalPoints 2 takes ".00"
    ''' from the template, giving "##,###,##0.00", and 12345.678 becomes "12,345.68". DecimalPoints
    ''' can be at most 9 because the template holds nine zeros. A space is always added before
    ''' Suffix, even when Suffix is empty.
    ''' </summary>
    Private Function FormatNumberCommasAndDecimals(ByVal Value As Double, ByVal DecimalPoints As Integer, ByVal Prefix As String, ByVal Suffix As String) As String
        Dim FormattedNumber As String = "##,###,##0"
        Dim DecString As String
        If DecimalPoints > 0 Then
            DecString = ".000000000".Substring(0, (DecimalPoints + 1))
            FormattedNumber &= DecString
        End If
        Return Prefix & Format(Value, FormattedNumber) & " " & Suffix
    End Function
    Public Overrides Property BackColor As System.Drawing.Color
        Get
            Return StatusStrip1.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            StatusStrip1.BackColor = value
        End Set
    End Property
    Private Sub _BoundMap_MapRedrawn(ByVal TopMostVisibleDataRaster As String, ByVal TopMostVisibleMultiBandRaster As String) Handles _BoundMap.MapRedrawn

        ' A NaN scale width leaves label 7 showing its previous value.
        If Double.IsNaN(_BoundMap.ScaleWidth) Then Exit Sub
        ' ScaleWidth is treated as meters and converted to US statute miles. The "##0.##" pattern
        ' shows up to two decimals, for example 1.5 shows as "1.5 Miles".
        Dim miles As Double = CommonFunctions.UOMConvert.ConvertLinear(_BoundMap.ScaleWidth, UOM.LinearMeasureUnit.Meter, UOM.LinearMeasureUnit.US_Stat_Mile)
        Me.ToolStripStatusLabel7.Text = Format(miles, "##0.##") & " Miles"
    End Sub

End Class
