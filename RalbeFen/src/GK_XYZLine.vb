Imports System.Drawing.Drawing2D
Imports RalbeFen.CommonFunctions
Imports RalbeFen.Structures

''' <summary>
''' Class for storing polyline information and values.
''' </summary>
<Serializable()> _
Partial Public Class GK_XYZLine

  Private _GradeLinePercent As Single

  Private _GradeLineOffset As Single

  Private _GradelineVisible As Boolean

  Private mMaxX As Double
  Private mMinX As Double
  Private mMaxY As Double
  Private mMinY As Double
  Private mMaxZ As Double
  Private mMinZ As Double

  Private mLength As Double

  Private mMeterPerPixelX As Double
  Private mMeterPerPixelY As Double
  Private mScaleLeft As Double
  Private mScaleTop As Double
  Private mScaleWidth As Double
  Private mScaleHeight As Double
  Private mScreenPoints() As Point
  Private mProfilePoints() As PointF
  Private mScreenPointsF() As PointF

  Private mxVertices() As Double
  Private myVertices() As Double
  Private mzVertices() As Double

  Private mGradeLinePoints() As PointZ

  Private mInstalledPoints() As PointZ

  Private mPen As Pen

  Private _LastSegmentBearing As Double
  Private _LastSegmentLength As Double

  Private _BearingToFirstPoint As Double
  Private _DistanceToFirstPoint As Double

  Private mDestGraph As Graphics
  Private mDestWidth As Integer
  Private mDestHeight As Integer
  Private mProfileTop As Double
  Private mProfileBottom As Double
  Private mProfileLeft As Double
  Private mProfileRight As Double
  Private mProfileFeetPerPixelX As Double
  Private mProfileFeetPerPixelY As Double
  Private mProfileBitmap As Bitmap
  Private _ProfileForTile As Boolean
  Private _GradeLineDirection As GradeDirection

  Private GradeLineOffestFeet As Single

  Public Sub New(ByVal DrawParam As drawParameters)

    With DrawParam

      mDestWidth = .DestGraphicsWidth
      mDestHeight = .DestGraphicsHeight
      mScaleLeft = .grScaleLeft
      mScaleTop = .grScaleTop
      mScaleWidth = .grScaleWidth
      mScaleHeight = .grScaleHeight
      ' Destination pixels divided by world width. Example: 800 over 400 gives 2.
      mMeterPerPixelX = .DestGraphicsWidth / mScaleWidth
      mMeterPerPixelY = .DestGraphicsHeight / mScaleHeight
      mDestGraph = .DestGraphics

    End With

    mPen = New Pen(Color.Cyan)
    mPen.Width = 1

  End Sub

  Public Sub New(ByVal DestWidth As Integer, ByVal DestHeight As Integer, _
                 ByVal MeterPerPixelX As Double, ByVal MeterPerPixelY As Double, _
                 ByVal ScaleLeft As Double, ByVal ScaleTop As Double, _
                 ByVal ScaleWidth As Double, ByVal ScaleHeight As Double)

    ' No pen is created here, so Draw and PenColor are usable only on objects built with the
    ' drawParameters constructor.
    mDestWidth = DestWidth
    mDestHeight = DestHeight
    mMeterPerPixelX = MeterPerPixelX
    mMeterPerPixelY = MeterPerPixelY
    mScaleLeft = ScaleLeft
    mScaleTop = ScaleTop
    mScaleWidth = ScaleWidth
    mScaleHeight = ScaleHeight

  End Sub

  Public Sub ChangeScalingFactors(ByVal DrawParam As drawParameters)

    With DrawParam

      mDestWidth = .DestGraphicsWidth
      mDestHeight = .DestGraphicsHeight
      mScaleLeft = .grScaleLeft
      mScaleTop = .grScaleTop
      mScaleWidth = .grScaleWidth
      mScaleHeight = .grScaleHeight
      mMeterPerPixelX = .DestGraphicsWidth / mScaleWidth
      mMeterPerPixelY = .DestGraphicsHeight / mScaleHeight

    End With

    RecalcScreenPoints(DrawParam)

  End Sub

  Public Sub AddVertice(ByVal DrawParam As drawParameters, ByVal xCoord As Double, ByVal yCoord As Double, Optional ByVal zCoord As Double = 0)


    If mxVertices Is Nothing Then

      ReDim mxVertices(0)
      ReDim myVertices(0)
      ReDim mzVertices(0)

      mxVertices(0) = xCoord
      myVertices(0) = yCoord
      mzVertices(0) = zCoord

    Else

      ' In VB the new upper bound equals the old length, so each array grows by one. Example:
      ' length 3 becomes 4.
      ReDim Preserve mxVertices(mxVertices.Length)
      ReDim Preserve myVertices(myVertices.Length)
      ReDim Preserve mzVertices(mzVertices.Length)

      mxVertices(mxVertices.Length - 1) = xCoord
      myVertices(myVertices.Length - 1) = yCoord
      mzVertices(mzVertices.Length - 1) = zCoord

    End If

    ' Both are refreshed on every edit so Draw and the statistics follow the vertex arrays.
    RecalcScreenPoints(DrawParam)
    CalcStats()

  End Sub

  ''' <summary>
  ''' Requires at least one vertex.
  ''' </summary>
  Public Sub ReplaceLastVertice(ByVal DrawParam As drawParameters, ByVal xCoord As Double, ByVal yCoord As Double, Optional ByVal zCoord As Double = 0)

    mxVertices(mxVertices.Length - 1) = xCoord
    myVertices(myVertices.Length - 1) = yCoord
    mzVertices(mzVertices.Length - 1) = zCoord

    RecalcScreenPoints(DrawParam)
    CalcStats()

  End Sub

  Public Sub DeleteLastVertice(ByVal DrawParam As drawParameters)

    ' Keeps the first n-1 vertices. A single vertex leaves empty arrays, and Nothing throws.
    Dim newX(mxVertices.GetUpperBound(0) - 1) As Double
    Dim newY(mxVertices.GetUpperBound(0) - 1) As Double
    Dim newZ(mxVertices.GetUpperBound(0) - 1) As Double

    Array.Copy(mxVertices, newX, newX.Length)
    Array.Copy(myVertices, newY, newX.Length)
    Array.Copy(mzVertices, newZ, newX.Length)
    mxVertices = newX
    myVertices = newY
    mzVertices = newZ

    RecalcScreenPoints(DrawParam)
    CalcStats()

  End Sub

  ''' <summary>
  ''' Appends a copy of the first vertex. Unlike the other edits, it does not recalculate screen
  ''' points or statistics, and each call appends another copy.
  ''' </summary>
  Public Sub ClosePolyline()

    ReDim Preserve mxVertices(mxVertices.Length)
    ReDim Preserve myVertices(myVertices.Length)
    ReDim Preserve mzVertices(mzVertices.Length)

    mxVertices(mxVertices.Length - 1) = mxVertices(0)
    myVertices(myVertices.Length - 1) = myVertices(0)
    mzVertices(mzVertices.Length - 1) = mzVertices(0)

  End Sub

  ''' <summary>
  '''  This function draws the elevation profile for the line and returns it to the 
  ''' calling procedure as a bitmap. It is also imbeded in the GK_XYZLine object.
  ''' </summary>
  ''' <param name="VerticalScaleFactor">
  ''' This determines the vertical exaggeration of the profile compared to its height. It is done by
  ''' changing the vertical limits of the elevation profile being drawn. The greater the factor the
  ''' more flattened the line will appear. A factor of 10 means that vertical scale is exaggerated by
  ''' 10X so the width of the profile will need to be 10X greater than the height to prevent
  ''' distortion. VerticalScaleFactor equals the ratio of the vertical limits (elevation span) to the
  ''' elevation span of the line. So if the elevation span is 100' and the VerticalScaleFacoort is 2
  ''' then the vertical limits will be plotted as 50' from the center point of the line in either
  ''' direction. If the vertical limits of the line (bottom of line to top of line) were stated as
  ''' (0' to 1000') then the vertical limits of the plotted profile would be 475' to 525'.
  ''' </param>
  ''' <param name="StartGradePt">
  '''   A reference to the location in the returning bitmap at which the grade line will start. This can
  '''   be used to draw grade line info on the bitmap.
  ''' </param>
  ''' <param name="EndGradePt">
  '''   A reference to the location in the returning bitmap at which the grade line will end. This can
  '''   be used to draw grade line info on the bitmap.
  ''' </param>
  ''' <param name="ProfileWidth">The desired width of the returned bitmap object</param>
  ''' <param name="ProfileHeight">The desired height of the returned rbitmap object</param>
  ''' <returns>A System.Drawing.Bitmap object that is the elevation profile.</returns>
  ''' <remarks>The returned bitmap object can really be used for anything. It will, at the very least,
  ''' be the elevation profile.</remarks>
  Public Function GenerateProfileBitmap(ByVal VerticalScaleFactor As Double, ByRef StartGradePt As PointF, _
                                        ByRef EndGradePt As PointF, ByVal ProfileWidth As Integer, _
                                        ByVal ProfileHeight As Integer, ByVal MinDepth As Single, ByVal MaxDepth As Single) As Bitmap

    Dim ResultBitmap As Bitmap
    Dim PW As Pen
    Dim SB As SolidBrush
    Dim TextSize As SizeF
    Dim X As Integer
    Dim Y As Integer
    Dim I As Integer
    Dim VerticalRange As Double
    Dim ElevationSpan As Double
    Dim VerticalScaleFactor1 As Double
    Dim DistanceSoFar As Double
    Dim CurrentDistance As Double
    Dim BorderThick As Single
    Dim DG As Graphics
    Dim Txt As String

    Dim GradeLineLength As Single

    ' Returns Nothing when either size is zero or exactly one of them is negative.
    If ProfileWidth * ProfileHeight <= 0 Then Return Nothing

    ' The font size comes from the stored destination width, not ProfileWidth. For example, 1200
    ' gives a 10-pixel font.
    BorderThick = ProfileBitmapWidth / 120

    ResultBitmap = New Bitmap(ProfileWidth, ProfileHeight, System.Drawing.Imaging.PixelFormat.Format32bppRgb)

    DG = Graphics.FromImage(ResultBitmap)

    SB = New SolidBrush(Color.YellowGreen)

    PW = New Pen(Color.Black)

    Dim BackgrndBrush2 As New SolidBrush(Color.White)

    ' Forcing this to True means GenerateProfileBitmap always takes the depth-band branches below,
    ' whatever ProfileForTile was set to beforehand.
    _ProfileForTile = True

    VerticalScaleFactor1 = VerticalScaleFactor

    CalcStats()

    ' Upper bound is vertex count + 2. Slot 0 is the bottom-left corner, slots 1..n are the
    ' vertices, n+1 is bottom-right, and n+2 repeats bottom-left to close the polygon. For
    ' example, 4 vertices gives 7 points.
    ReDim mProfilePoints(mxVertices.Length + 2)

    mProfilePoints(0).X = 0
    mProfilePoints(0).Y = ProfileHeight
    GradeLineLength = Length * _GradeLinePercent

    If ProfileForTile = True Then

      ' The bottom leaves room for the deepest band, and the top sits 10% of the elevation span
      ' above MinZ. Example: MinZ 100, MaxZ 120, MaxDepth 6 gives bottom 94 and top 122.
      mProfileBottom = MinZ - MaxDepth
      mProfileTop = (mMaxZ - mMinZ) * 1.1 + mMinZ
      VerticalRange = ((mProfileTop - mProfileBottom) / 2) + mMinZ


    Else

      ' Centres the range on the mid elevation and stretches it by the factor. Example: MinZ 0,
      ' MaxZ 100, factor 2 gives centre 50, top 150, bottom -50.
      VerticalRange = ((mMaxZ - mMinZ) / 2) + mMinZ
      ElevationSpan = (mMaxZ - mMinZ) * VerticalScaleFactor1
      mProfileTop = VerticalRange + (ElevationSpan / 2)
      mProfileBottom = VerticalRange - (ElevationSpan / 2)

    End If

    mProfileLeft = 0
    mProfileRight = mLength

    ' A zero length makes the X conversion below divide by zero, and Convert.ToInt32 then throws
    ' on NaN.
    mProfileFeetPerPixelX = mLength / ProfileWidth
    mProfileFeetPerPixelY = (mProfileTop - mProfileBottom) / ProfileHeight

    For I = 0 To mxVertices.Length - 1

      ' Y positions are scaled by ProfileBitmapHeight (mDestHeight), while feet-per-pixel uses
      ' ProfileHeight. Depth offsets and Y positions line up only when the two heights are equal.
      Y = YPixelLocationFromElevation(CSng(mzVertices(I)))

      If I > 0 Then

        CurrentDistance = DistancePythag(mxVertices(I), myVertices(I), mxVertices(I - 1), myVertices(I - 1))
        ' Each segment is converted separately, so DistanceSoFar is in the same unit as mLength.
        CurrentDistance = Convert.ToDouble(UOMConvert.ConvertLinear(CurrentDistance, UOM.LinearMeasureUnit.Meter, mLinearMeasureUnit))
        DistanceSoFar += CurrentDistance

      Else

        X = 0

      End If

      ' Example: a vertex 250 along a 1000 line on an 800-wide bitmap lands at X 200.
      X = Convert.ToInt32(DistanceSoFar / mLength * ProfileWidth)
      mProfilePoints(I + 1).X = X
      mProfilePoints(I + 1).Y = Y

    Next

    'Bottom Right and Bottom left points
    mProfilePoints(mProfilePoints.Length - 2).X = ProfileWidth
    mProfilePoints(mProfilePoints.Length - 2).Y = ProfileHeight
    mProfilePoints(mProfilePoints.Length - 1).X = 0
    mProfilePoints(mProfilePoints.Length - 1).Y = ProfileHeight

    If ProfileForTile = True Then

      DG.FillRectangle(BackgrndBrush2, 0, 0, ProfileWidth, ProfileHeight)

      DG.FillPolygon(Brushes.Yellow, mProfilePoints, FillMode.Alternate)
      DG.DrawPolygon(PW, mProfilePoints)

      ' The same outline is shifted down by MinDepth in pixels. Drawn after the yellow fill, it
      ' leaves yellow only between the surface and MinDepth. Example: MinDepth 3 at 0.1 per pixel
      ' gives a 30-pixel shift.
      Dim TopProfilePoints(mProfilePoints.GetUpperBound(0)) As PointF
      Dim Yoff As Single = CSng(MinDepth / mProfileFeetPerPixelY)
      TopProfilePoints(0).X = 0
      TopProfilePoints(0).Y = ProfileHeight

      For I = 1 To mProfilePoints.GetUpperBound(0) - 2
        TopProfilePoints(I).X = mProfilePoints(I).X
        TopProfilePoints(I).Y = mProfilePoints(I).Y + Yoff
      Next
      TopProfilePoints(mProfilePoints.Length - 2).X = ProfileWidth
      TopProfilePoints(mProfilePoints.Length - 2).Y = ProfileHeight
      TopProfilePoints(mProfilePoints.Length - 1).X = 0
      TopProfilePoints(mProfilePoints.Length - 1).Y = ProfileHeight

      DG.FillPolygon(Brushes.YellowGreen, TopProfilePoints, FillMode.Alternate)
      DG.DrawPolygon(PW, TopProfilePoints)

      ' Drawn last, this covers the green band below MaxDepth. The three fills must stay in this
      ' order.
      Dim BottomProfilePoints(mProfilePoints.GetUpperBound(0)) As PointF
      Yoff = CSng(MaxDepth / mProfileFeetPerPixelY)
      BottomProfilePoints(0).X = 0
      BottomProfilePoints(0).Y = ProfileHeight

      For I = 1 To mProfilePoints.GetUpperBound(0) - 2
        BottomProfilePoints(I).X = mProfilePoints(I).X
        BottomProfilePoints(I).Y = mProfilePoints(I).Y + Yoff
      Next
      BottomProfilePoints(mProfilePoints.Length - 2).X = ProfileWidth
      BottomProfilePoints(mProfilePoints.Length - 2).Y = ProfileHeight
      BottomProfilePoints(mProfilePoints.Length - 1).X = 0
      BottomProfilePoints(mProfilePoints.Length - 1).Y = ProfileHeight

      DG.FillPolygon(Brushes.Orange, BottomProfilePoints, FillMode.Alternate)
      DG.DrawPolygon(PW, BottomProfilePoints)

    Else

      DG.FillRectangle(BackgrndBrush2, 0, 0, ProfileWidth, ProfileHeight)

      DG.FillPolygon(Brushes.Khaki, mProfilePoints, FillMode.Alternate)
      DG.DrawPolygon(PW, mProfilePoints)

    End If

    Dim NumberFont As Font

    NumberFont = New Font("Verdana", BorderThick, FontStyle.Regular, GraphicsUnit.Pixel, 0)

    DrawGridLines(0.25, NumberFont, DG)

    Txt = "Profile Length: " & Math.Round(mLength, 0) & "'"

    TextSize = DG.MeasureString(Txt, NumberFont)
    X = CInt((ProfileWidth / 2) - (TextSize.Width / 2))
    DG.DrawString(Txt, NumberFont, Brushes.Black, X, 2)

    Txt = CStr(mxVertices.Length) & "-Points"
    TextSize = DG.MeasureString(Txt, NumberFont)
    X = CInt(ProfileWidth - (TextSize.Width + 2))

    DG.DrawString(Txt, NumberFont, Brushes.Black, X, 0)

    ' StartGradePt and EndGradePt are only assigned when the grade line is visible; otherwise the
    ' caller's values are left unchanged.
    If _GradelineVisible = True Then

      DrawGradeLineTile(DG, mProfileBottom + (mProfileTop - mProfileBottom) / 2, _
                    _GradeLinePercent, _GradeLineDirection, StartGradePt, EndGradePt)

    End If

    NumberFont.Dispose()
    BackgrndBrush2.Dispose()
    PW.Dispose()
    SB.Dispose()
    DG.Dispose()

    mProfileBitmap = ResultBitmap
    Return ResultBitmap

  End Function

  ''' <summary>
  ''' Fills mGradeLinePoints with one point per vertex: the vertex XY, with Z on the sloped grade.
  ''' These are the points exposed by InstallPoints.
  ''' </summary>
  Private Sub DrawGradeLineTile(ByVal DG As Graphics, ByVal StartElevation As Double, ByVal GradeAmount _
                                As Single, ByVal Direction As GradeDirection, _
                                    ByRef StartGradePoint As PointF, ByRef EndGradePoint As PointF)

    Dim I As Integer
    Dim CurrentDistance As Double
    Dim MeasureLinear As New UOM
    Dim LinearDistance As Double
    Dim VertCount As Integer

    VertCount = mxVertices.GetUpperBound(0)
    ReDim mGradeLinePoints(VertCount)

    Select Case Direction

      Case GradeDirection.LeftToRight

        'Beginning and ending of grade line

        Dim TopElevation As Double
        Dim BottomElevation As Double

        TopElevation = StartElevation + GradeLineOffestFeet
        ' Total drop over the whole line. Example: length 500 at 2% gives a 10-unit drop.
        LinearDistance = mLength * (_GradeLinePercent / 100)
        BottomElevation = TopElevation - LinearDistance

        CurrentDistance = 0
        StartGradePoint.X = 0
        StartGradePoint.Y = YPixelLocationFromElevation(CSng(TopElevation))
        EndGradePoint.X = mDestWidth
        EndGradePoint.Y = YPixelLocationFromElevation(CSng(BottomElevation))

        DG.DrawLine(Pens.Red, StartGradePoint, EndGradePoint)

        Dim NewLength As Double


        For I = 0 To VertCount

          mGradeLinePoints(I).X = mxVertices(I)
          mGradeLinePoints(I).Y = myVertices(I)


          If I = 0 Then

            NewLength = 0

          Else

            ' Segment lengths here are always converted to feet, while mLength uses the current
            ' linear unit. The grade line matches the drawn end points only when that unit is
            ' feet.
            NewLength = DistancePythag(mGradeLinePoints(I - 1), mGradeLinePoints(I))
            NewLength = Convert.ToDouble(MeasureLinear.ConvertLinear(NewLength, UOM.LinearMeasureUnit.Meter, _
                                                                UOM.LinearMeasureUnit.Foot))

          End If

          CurrentDistance += NewLength
          ' Z falls by the grade percent of the distance walked from the first vertex.
          mGradeLinePoints(I).Z = TopElevation - (CurrentDistance * (_GradeLinePercent / 100))

        Next

        Dim FinalElevation As Single = _
             CSng(mGradeLinePoints(mGradeLinePoints.Count - 1).Z)
        Dim Diff As Single
        Diff = CSng(FinalElevation - BottomElevation)


      Case GradeDirection.RightToLeft


        'Beginning and ending of grade line

        Dim TopElevation As Double
        Dim BottomElevation As Double

        TopElevation = StartElevation + GradeLineOffestFeet
        LinearDistance = mLength * (_GradeLinePercent / 100)
        BottomElevation = TopElevation - LinearDistance

        CurrentDistance = 0
        ' The drawn line starts high at the right edge and falls toward the left.
        StartGradePoint.X = mDestWidth
        StartGradePoint.Y = YPixelLocationFromElevation(CSng(TopElevation))
        EndGradePoint.X = 0
        EndGradePoint.Y = YPixelLocationFromElevation(CSng(BottomElevation))

        DG.DrawLine(Pens.Red, StartGradePoint, EndGradePoint)

        Dim NewLength As Double

        mGradeLinePoints(VertCount).X = mxVertices(VertCount)
        mGradeLinePoints(VertCount).Y = myVertices(VertCount)
        mGradeLinePoints(VertCount).Z = TopElevation

        ' Vertices are walked from last to first, so distance accumulates from the right-hand end.
        For I = VertCount To 1 Step -1

          mGradeLinePoints(I - 1).X = mxVertices(I - 1)
          mGradeLinePoints(I - 1).Y = myVertices(I - 1)


          If I = 0 Then

            NewLength = 0

          Else

            NewLength = DistancePythag(mGradeLinePoints(I), mGradeLinePoints(I - 1))
            NewLength = Convert.ToDouble(MeasureLinear.ConvertLinear(NewLength, UOM.LinearMeasureUnit.Meter, _
                                                                UOM.LinearMeasureUnit.Foot))

          End If

          CurrentDistance += NewLength
          mGradeLinePoints(I - 1).Z = TopElevation - (CurrentDistance * (_GradeLinePercent / 100))

        Next

        Dim FinalElevation As Single = _
             CSng(mGradeLinePoints(mGradeLinePoints.Count - 1).Z)
        Dim Diff As Single
        Diff = CSng(FinalElevation - BottomElevation)

    End Select

  End Sub

  ''' <summary>
  ''' Draws horizontal elevation grid lines with their values along the left side of the profile,
  ''' and vertical distance grid lines with their values along the bottom of the profile.
  ''' The intervals are chosen from the elevation span and the length of the line.
  ''' </summary>
  Private Sub DrawGridLines(ByVal Interval As Single, ByVal NumberFont As Font, ByVal DG As Graphics)

    Dim X As Single
    Dim Y As Single
    Dim X1 As Single
    Dim Y1 As Single
    Dim VTextSize As SizeF
    Dim FontHeight As Single = NumberFont.Size
    Dim PG As New Pen(Color.Blue, 1)
    Dim DashValues() As Single = {1, 3}
    PG.DashPattern = DashValues
    Dim TotalElevationDifference As Double
    Dim ScaledInterval As Double

    TotalElevationDifference = (mProfileTop - mProfileBottom)

    ' The Interval argument is replaced here, so the passed value has no effect. Example: a span
    ' of 12 gives 2.
    Select Case TotalElevationDifference

      Case Is < 0.5

        Interval = 0.1

      Case Is < 1.0

        Interval = 0.25

      Case Is < 5.0

        Interval = 0.5

      Case Is < 10

        Interval = 1.0

      Case Is < 20

        Interval = 2.0

      Case Is >= 20

        Interval = 5.0

    End Select


    ' Rounds the bottom down to a multiple of the interval. Example: 94.3 with interval 2 gives
    ' 94.
    Y = CSng(Math.Floor(mProfileBottom / Interval) * Interval)


    X1 = Y
    Do While X1 < mProfileTop

      Y1 = YPixelLocationFromElevation(X1)

      DG.DrawString(CStr(Math.Round(X1, 2)), NumberFont, _
                              Brushes.Black, 1, Y1 - (FontHeight / 2))
      VTextSize = DG.MeasureString(CStr(Math.Round(X1, 2)), NumberFont)
      DG.DrawLine(PG, New Point(CInt(VTextSize.Width + 2), CInt(Y1)), _
                     New Point(mDestWidth, CInt(Y1)))

      X1 += Interval
    Loop

    X1 = Y - Interval
    Do While X1 > mProfileBottom
      Y1 = YPixelLocationFromElevation(X1)

      DG.DrawString(CStr(Math.Round(X1, 2)), NumberFont, _
                  Brushes.Black, 1, Y1 - (FontHeight / 2))

      DG.DrawLine(PG, New Point(CInt(VTextSize.Width + 2), CInt(Y1)), _
                                    New Point(mDestWidth, CInt(Y1)))

      X1 -= Interval
    Loop

    ' Example: length 800 gives 8 and an interval of 50. At 25000 or more no case matches, so
    ' Interval keeps the elevation step chosen above.
    ScaledInterval = mLength / 100

    Select Case ScaledInterval

      Case Is < 2.5

        Interval = 10

      Case Is < 5

        Interval = 20

      Case Is < 12.5

        Interval = 50

      Case Is < 25

        Interval = 100

      Case Is < 50

        Interval = 200

      Case Is < 125

        Interval = 500

      Case Is < 250

        Interval = 1000

    End Select

    X = Interval
    Do While X < mProfileRight

      ' Example: 50 at 0.5 per pixel gives pixel 100. Labels start at one interval, so 0 is not
      ' labelled.
      X1 = CSng(X / ProfileFeetPerPixelX)
      VTextSize = DG.MeasureString(CStr(Math.Round(X, 2)), NumberFont)
      DG.DrawString(CStr(Math.Round(X, 2)), NumberFont, _
                              Brushes.Black, X1 - (VTextSize.Width / 2), mDestHeight - (3 + FontHeight))

      DG.DrawLine(PG, New Point(CInt(X1), CInt(mDestHeight - (FontHeight + 2))), _
                                    New Point(CInt(X1), 0))

      X += Interval
    Loop

    PG.Dispose()

  End Sub

  'Note, Sub changes conversions from feet dimensions to pixels
  Private Function YPixelLocationFromElevation(ByVal Elevation As Single) As Integer


    ' The bottom maps to mDestHeight and the top maps to 0. Example: bottom 90, top 130, height
    ' 400, elevation 110 gives 200. Equal top and bottom divides by zero.
    YPixelLocationFromElevation = mDestHeight - CInt(((Elevation - mProfileBottom) / _
                                             (mProfileTop - mProfileBottom)) * mDestHeight)


  End Function

  ''' <summary>
  ''' Inverse of the profile's vertical mapping: pixel 0 is mProfileTop.
  ''' </summary>
  Public Function ElevationFromYPixelLocation(ByVal YLocation As Integer) As Double

    'There are "ProfileFeetPerPixelY" feet in one pixel vertically

    ElevationFromYPixelLocation = mProfileTop - (YLocation * mProfileFeetPerPixelY)

  End Function

  Public Function GetWorldCoordinatesFromProfileBitmapPositon(ByVal X As Double, ByVal Y As Double, _
                                                              ByRef CurrentVertice As Integer) As PointZ

    Dim xDiff As Double

    xDiff = X * mProfileFeetPerPixelX

    ' The vertex index is proportional to the fraction of the total length, not to the distance
    ' actually walked, so it is the nearest vertex only when vertices are evenly spaced. Example:
    ' 5 vertices at 60% gives CInt(2.4) = 2. CInt rounds halves to even, and an X beyond the
    ' bitmap width overruns the arrays.
    CurrentVertice = CInt((xDiff / mLength) * (mxVertices.Length - 1))

    Dim yDiff As Double

    yDiff = Y * mProfileFeetPerPixelY
    Dim ElevationAtCursor As Double

    ElevationAtCursor = mProfileTop - yDiff

    GetWorldCoordinatesFromProfileBitmapPositon.X = mxVertices(CurrentVertice)
    GetWorldCoordinatesFromProfileBitmapPositon.Y = myVertices(CurrentVertice)
    GetWorldCoordinatesFromProfileBitmapPositon.Z = mzVertices(CurrentVertice)

  End Function

  ' Refreshes the extents of the line (X, Y, Z), its length and the segment bearings.
  Private Sub CalcStats()

    If mxVertices Is Nothing Then Exit Sub

    mMinX = Double.MaxValue : mMaxX = Double.MinValue
    mMinY = Double.MaxValue : mMaxY = Double.MinValue
    mMinZ = Double.MaxValue : mMaxZ = Double.MinValue
    For I As Integer = 0 To mxVertices.GetUpperBound(0)
      mMinX = Math.Min(mMinX, mxVertices(I)) : mMaxX = Math.Max(mMaxX, mxVertices(I))
      mMinY = Math.Min(mMinY, myVertices(I)) : mMaxY = Math.Max(mMaxY, myVertices(I))
      mMinZ = Math.Min(mMinZ, mzVertices(I)) : mMaxZ = Math.Max(mMaxZ, mzVertices(I))
    Next

    CalcLength()
    CalcBearings()

  End Sub

  Private Sub CalcLength()

    mLength = 0

    ' Planar distances are summed in metres and converted to the current unit once. With fewer
    ' than two vertices the length is 0.
    For I As Integer = 1 To mxVertices.Length - 1
      Dim TSeg As Double
      TSeg = DistancePythag(mxVertices(I), myVertices(I), _
                            mxVertices(I - 1), myVertices(I - 1))
      mLength += TSeg
    Next

    mLength = Convert.ToDouble(UOMConvert.ConvertLinear(mLength, UOM.LinearMeasureUnit.Meter, mLinearMeasureUnit))

  End Sub

  Private Sub CalcBearings()

    ' Holds the first, second-to-last and last vertices. With two vertices, slots 0 and 1 are the
    ' same point.
    Dim ptsTemp(2) As PointZ

    Dim intVertexCount As Integer
    intVertexCount = mxVertices.GetUpperBound(0)

    'Calculate last bearing and distance of polyline
    intVertexCount = mxVertices.GetUpperBound(0)

    ' With a single vertex, the bearings and distances keep their previous values.
    If intVertexCount > 0 Then

      ptsTemp(0).X = mxVertices(0)
      ptsTemp(0).Y = myVertices(0)
      ptsTemp(1).X = mxVertices(intVertexCount - 1)
      ptsTemp(1).Y = myVertices(intVertexCount - 1)
      ptsTemp(2).X = mxVertices(intVertexCount)
      ptsTemp(2).Y = myVertices(intVertexCount)

      ' The geodesic calls need geographic coordinates, so the UTM points are converted in
      ' mUTMZone first.
      ConvertUTMtoGEO(ptsTemp, mUTMZone)

      CalcDistanceandBearingGeodesy(ptsTemp(1).X, ptsTemp(1).Y, _
                                    ptsTemp(2).X, ptsTemp(2).Y, _
                                    _LastSegmentLength, _LastSegmentBearing)

      CalcDistanceandBearingGeodesy(ptsTemp(2).X, ptsTemp(2).Y, _
                                    ptsTemp(0).X, ptsTemp(0).Y, _
                                    _DistanceToFirstPoint, _BearingToFirstPoint)

      ' Geodesic distances are treated as feet and converted to the current unit.
      _LastSegmentLength = Convert.ToDouble(UOMConvert.ConvertLinear(_LastSegmentLength, UOM.LinearMeasureUnit.Foot, mLinearMeasureUnit))
      _DistanceToFirstPoint = Convert.ToDouble(UOMConvert.ConvertLinear(_DistanceToFirstPoint, UOM.LinearMeasureUnit.Foot, mLinearMeasureUnit))

    End If
  End Sub

  Private Sub RecalcScreenPoints(ByVal DrawParam As drawParameters)

    mScreenPoints = ConvertToScreenCoord(mxVertices, myVertices, DrawParam)

    mScreenPointsF = ConvertToScreenCoordF(mxVertices, myVertices, DrawParam)

  End Sub

  Public Sub Draw(ByVal DestinationGraphics As Graphics)

    ' DrawLines needs at least two points. It uses the screen points from the last recalculation.
    If mxVertices.Length > 1 Then

      DestinationGraphics.DrawLines(mPen, mScreenPoints)

    End If

  End Sub

  Public Property ProfileForTile() As Boolean


    Get

      Return _ProfileForTile

    End Get
    Set(ByVal value As Boolean)

      _ProfileForTile = value

    End Set
  End Property

  ''' <summary>
  ''' Gets or Sets the points that constitutes the X-Members of the polylines vertices.
  ''' </summary>
  ''' <value>Points X-Coordinate values in UTM-NAD83 meters.</value>
  ''' <returns>X-Coordinate values in UTM-NAD83 meters.</returns>
  ''' <remarks>The number of points in this array MUST match the value given by polyLines.PointCount</remarks>
  Public Property xVertices() As Double()


    Get

      xVertices = mxVertices

    End Get
    Set(ByVal value() As Double)

      ' Assigning arrays directly skips RecalcScreenPoints and CalcStats, so screen points and
      ' statistics stay stale until the next edit.
      mxVertices = value

    End Set
  End Property

  ''' <summary>
  ''' Gets or sets the points that constitutes the Y-Members of the polylines vertices.
  ''' </summary>
  ''' <value>Points Y-Coordinate values in UTM-NAD83 meters.</value>
  ''' <returns>Y-Coordinate values in UTM-NAD83 meters.</returns>
  ''' <remarks>The number of points in this array MUST match the value given by polyLines.PointCount</remarks>
  Public Property yVertices() As Double()


    Get

      yVertices = myVertices

    End Get
    Set(ByVal value() As Double)

      myVertices = value

    End Set
  End Property

  ''' <summary>
  ''' Gets or sets the z-Values for polyline vertices.
  ''' </summary>
  ''' <value>Array of z-values</value>
  ''' <returns>Return stored z-values or nothing if there are no z-values.</returns>
  ''' <remarks>The number of zpoints MUST match the number of vertices for the polyline.
  ''' If the polyline has no z-values, then this property should be set to nothing.</remarks>
  Public Property zVertices() As Double()
    Get

      zVertices = mzVertices

    End Get
    Set(ByVal value() As Double)

      mzVertices = value

    End Set
  End Property

  Public Property ScreenPoints() As Point()
    Get

      ScreenPoints = mScreenPoints

    End Get
    Set(ByVal value() As Point)

      mScreenPoints = value

    End Set
  End Property

  ''' <summary>
  ''' Returns the points computed as the profile grade lines in world coordinates (UTM-NAD83)
  ''' </summary>
  ''' <returns>An Array of Points.</returns>
  ''' <remarks>Nothing is returned if no grade line points have been computed.
  ''' </remarks>
  Public Property InstallPoints() As PointZ()
    Get

      Return mGradeLinePoints
    End Get
    Set(ByVal value() As PointZ)
      mGradeLinePoints = value
    End Set

  End Property

  ''' <summary>
  ''' Enumeration of possible grade line directions.
  ''' </summary>
  Public Enum GradeDirection

    LeftToRight = 1
    RightToLeft = 2

  End Enum

  ''' <summary>
  ''' Gets or sets the grade line direction enumeration.
  ''' </summary>
  ''' <returns>One of the GradeDirection enumeration values.</returns>
  Public Property GradeLineDirection() As GradeDirection

    Get
      GradeLineDirection = _GradeLineDirection
    End Get
    Set(ByVal Value As GradeDirection)
      _GradeLineDirection = Value
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets the grade line percent value: passed or returns floating point values in percent.
  ''' </summary>
  ''' <returns>Floating point values in percent.</returns>
  Public Property GradeLinePercent() As Single
    Get
      GradeLinePercent = _GradeLinePercent
    End Get
    Set(ByVal Value As Single)
      _GradeLinePercent = Value
    End Set
  End Property

  ''' <summary>
  '''  Percent of the vertical axis.
  ''' </summary>
  ''' <returns> Floating point value in percentages</returns>
  Public Property GradeLineOffset() As Single
    Get
      GradeLineOffset = _GradeLineOffset
    End Get
    Set(ByVal Value As Single)

      ' The offset is converted using the profile range in effect now. If it is set before any
      ' profile has been generated, the range is still zero and the offset becomes 0 feet.
      GradeLineOffestFeet = CSng((mProfileTop - mProfileBottom) * (Value / 100))

      _GradeLineOffset = Value

    End Set
  End Property


  Public Property GradeLineVisible() As Boolean
    Get
      GradeLineVisible = _GradelineVisible
    End Get
    Set(ByVal Value As Boolean)

      _GradelineVisible = Value

    End Set
  End Property

  ''' <summary>
  ''' Gets or Sets the GDI+ PointF array used for display purposes on the screen.
  ''' </summary>
  ''' <value>A GDI+ Ponit array in the same screen coordinates system as displaye.</value>
  ''' <returns>A System.Drawing.PointF array.</returns>
  Public Property ScreenPointsF() As PointF()
    Get

      ScreenPointsF = mScreenPointsF

    End Get
    Set(ByVal Value() As PointF)

      mScreenPointsF = Value

    End Set
  End Property

  Public ReadOnly Property ProfileFeetPerPixelX() As Double

    Get

      Return mProfileFeetPerPixelX
    End Get

  End Property

  Public ReadOnly Property ProfileFeetPerPixelY() As Double

    Get

      Return mProfileFeetPerPixelY
    End Get

  End Property
  ''' <summary>
  ''' Gets the point defined in the requested array index. Since the points are stored
  ''' in a System.Drawing.Point array, the access routines are made available for compatability
  ''' sake.
  ''' </summary>
  ''' <param name="Index">Defines the required point</param>
  ''' <value>Index value is required for all accessing</value>
  ''' <returns>GDI+ Point of the requested Index.</returns>
  Default Public ReadOnly Property ScreenPoint(ByVal Index As Integer) As PointF
    Get

      ' The integer Point is widened to PointF on return.
      ScreenPoint = mScreenPoints(Index)

    End Get
  End Property

  Public ReadOnly Property ProfilePoint(ByVal Index As Integer) As PointF
    Get

      ProfilePoint = mProfilePoints(Index)

    End Get
  End Property

  ''' <summary>
  ''' Gets the number of points stored in the polyline object.
  ''' </summary>
  ''' <value>The array MUST be resized before a new point is added</value>
  ''' <returns>The number of points as an integer.</returns>
  Public ReadOnly Property PointCount() As Integer
    Get

      ' An empty line reports 0 rather than throwing.
      If mxVertices Is Nothing Then

        PointCount = 0

      Else

        Return mxVertices.Length

      End If

    End Get
  End Property

  ''' <summary>
  ''' Gets the length of the polyline in the current linear unit of measure.
  ''' </summary>
  ''' <returns>The length value as a double</returns>
  Public ReadOnly Property Length() As Double
    Get

      Return mLength

    End Get
  End Property

  Public ReadOnly Property MaxX() As Double

    Get

      Return mMaxX

    End Get

  End Property

  Public ReadOnly Property MinX() As Double

    Get

      Return mMinX

    End Get

  End Property

  Public ReadOnly Property MinY() As Double
    Get

      Return mMinY

    End Get

  End Property

  Public ReadOnly Property MaxY() As Double
    Get

      Return mMaxY

    End Get

  End Property

  Public ReadOnly Property MinZ() As Double
    Get

      Return mMinZ

    End Get

  End Property

  Public ReadOnly Property MaxZ() As Double
    Get

      Return mMaxZ

    End Get

  End Property

  Public ReadOnly Property ProfileMinY() As Double

    Get

      Return mProfileBottom

    End Get

  End Property

  Public ReadOnly Property ProfileMaxY() As Double

    Get

      Return mProfileTop

    End Get

  End Property

  ''' <summary>
  ''' Returns the System.Drawing.Color used to draw this object.
  ''' </summary>
  ''' <value>A System.Drawing.Color value.</value>
  ''' <returns>System.Darwing.Color value</returns>
  Public Property PenColor() As Color
    Get

      Return mPen.Color

    End Get
    Set(ByVal Value As Color)

      mPen.Color = Value

    End Set
  End Property

  Public Property ProfileBitmapWidth() As Integer

    Get

      Return mDestWidth

    End Get

    Set(ByVal Value As Integer)

      ' Shares the field used for map drawing. Changing it also moves the grade line end and
      ' changes the profile font size.
      mDestWidth = Value

    End Set

  End Property

  Public Property ProfileBitmapHeight() As Integer
    Get

      Return mDestHeight

    End Get

    Set(ByVal Value As Integer)

      mDestHeight = Value

    End Set

  End Property

  Public ReadOnly Property ProfileBitmap() As Bitmap
    Get

      Return mProfileBitmap

    End Get
  End Property

  Public ReadOnly Property LastSegmentBearing() As Double
    Get

      LastSegmentBearing = _LastSegmentBearing

    End Get
  End Property

  Public ReadOnly Property BearingToFirstPoint() As Double
    Get

      BearingToFirstPoint = _BearingToFirstPoint

    End Get
  End Property

  Public ReadOnly Property LastSegmentLength() As Double
    Get

      LastSegmentLength = _LastSegmentLength

    End Get
  End Property

  Public ReadOnly Property DistanceToFirstPoint() As Double
    Get

      DistanceToFirstPoint = _DistanceToFirstPoint

    End Get
  End Property

End Class
