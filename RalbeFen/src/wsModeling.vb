Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class wsModeling

    ''' <summary>
    ''' WithEvents is needed for the Handles clause on depFill_Progress.
    ''' </summary>
    Dim WithEvents depFill As wsFillDepressions

#Region "Declarations"
    ''' <summary>
    ''' ProcessProgress is the percentage within the current stage. TotalProgress is the overall
    ''' stage marker, from 10 to 70.
    ''' </summary>
    Public Event Progress(ByVal ProcessDescription As String, ByVal ProcessProgress As Integer, ByVal TotalProgress As Integer)
    Dim TotalProg As Integer
    Dim CurrentProcess As String
#End Region

    Public Sub RunWatershedModel(ByVal InputTopoLayer As GK_RasterLayer, ByVal InputUnits As Structures.TopoZUnit, ByVal FlowPathScaleFactor As Single, ByVal OutputPath As String, ByRef Depressions(,) As Single, ByRef Hills(,) As Single, ByRef TopoFeatures(,) As Single, ByRef FlowDirs(,) As Single, ByRef FlowAccums(,) As Single, ByRef Watersheds(,) As Single, ByRef SlopeLayer(,) As Single, ByRef Aspect(,) As Single)

        Dim FilledTopoLayer(,) As Single = Nothing
        Dim ThresholdTopoLayer(,) As Single = Nothing
        Dim FillValue, MinZ, MaxZ, ZMultiplier As Single
        Dim ExitPoints() As Point = Nothing
        Dim OutputLayer As New GK_DrawingLayer
        Dim InputCorrectionFactor As Double

        OutputLayer.LayerSource = Structures.LayerSource.SHPFile

        'First set up some factors related to to the input data
        InputCorrectionFactor = 4046.8564224 / (InputTopoLayer.XResolution * InputTopoLayer.YResolution)  'Converts raw layer cell values to acres

        'Instantiate an object to fill the depressions.
        depFill = New wsFillDepressions

        'Now determine the Z multiplier factor. If the Units of the topo layer are feet, the ZFactor
        'must be set to 0.3048 so that slope results are return in cm/cm and not some strange value.
        Select Case InputUnits
            Case Structures.TopoZUnit.Meters
                ZMultiplier = 1

            Case Structures.TopoZUnit.Feet
                ZMultiplier = 0.3048

        End Select

        'Copy some needed properties from the InputTopoLayer
        MinZ = InputTopoLayer.MinValue
        MaxZ = InputTopoLayer.MaxValue
        FilledTopoLayer = InputTopoLayer.RasterVals

        'Find all of the topo anomalies
        'Find Depressions
        TotalProg = 10
        CurrentProcess = "Finding Depressions"
        RaiseEvent Progress("Finding Depressions", 0, TotalProg)
        Application.DoEvents()
        ' Besides Depressions, this call fills ThresholdTopoLayer and FillValue. The flow steps
        ' below read ThresholdTopoLayer, so this call must run first.
        depFill.CreateDepressionsLayers(FilledTopoLayer, 0.001, ThresholdTopoLayer, Depressions, FillValue)
        'Find Hills
        TotalProg = 20
        CurrentProcess = "Finding Hills"
        RaiseEvent Progress(CurrentProcess, 0, TotalProg)
        Application.DoEvents()
        depFill.CreateHillsLayer(FilledTopoLayer, MaxZ, Hills)
        'Create a single features layer
        TotalProg = 30
        CurrentProcess = "Creating Features Layer"
        RaiseEvent Progress(CurrentProcess, 0, TotalProg)
        Application.DoEvents()
        ' Depressions and Hills must both exist before they are merged into TopoFeatures.
        depFill.CreateTopoFeaturesLayer(FilledTopoLayer, Depressions, Hills, TopoFeatures)

        'Calculate Flow Directions
        TotalProg = 40
        CurrentProcess = "Calculating Flow Directions"
        RaiseEvent Progress(CurrentProcess, 0, TotalProg)
        Application.DoEvents()

        ' Flow directions use the threshold layer from CreateDepressionsLayers rather than the raw
        ' raster, and they must be computed before the accumulations that read FlowDirs.
        FlowDirs = CalculateD8FlowDirections(ThresholdTopoLayer, MinZ - 1)

        'Calculate Slope and Aspect
        TotalProg = 50
        CurrentProcess = "Calculating Slope and Aspect"
        RaiseEvent Progress(CurrentProcess, 0, TotalProg)
        Application.DoEvents()

        ' Slope and aspect read the raw raster values, not the threshold layer used for flow.
        CalculateSlopeAndAspect(InputTopoLayer.RasterVals, ZMultiplier, InputTopoLayer.XResolution, InputTopoLayer.YResolution, MinZ - 1, SlopeLayer, Aspect)

        'Calculate Flow Accumulations
        TotalProg = 60
        CurrentProcess = "Calculating Flow Accumulations"
        RaiseEvent Progress(CurrentProcess, 0, TotalProg)
        Application.DoEvents()

        ' ExitPoints and Watersheds are filled here as ByRef outputs. ExitPoints index k holds the
        ' terminal cell of basin k.
        FlowAccums = CalculateD8FlowAccumulations(ThresholdTopoLayer, FlowDirs, Watersheds, ExitPoints, FlowPathScaleFactor, InputCorrectionFactor)

        TotalProg = 70
        CurrentProcess = "Calculating Flow Accumulations"
        RaiseEvent Progress(CurrentProcess, 0, TotalProg)
        Application.DoEvents()

    End Sub

    Private Sub CalculateSlopeAndAspect(ByVal FilledTopoLayer(,) As Single, ByVal ZMultiplier As Double, ByVal Xresolution As Single, ByVal YResolution As Single, ByVal MinZ As Single, ByRef SlopeLayer(,) As Single, ByRef AspectLayer(,) As Single)
        'Creates Slope and Aspect layers from the input TopoLayer, using the 
        'Evans-Young general polynomial method, which corresponds effectively 
        'to the 3rd order finite difference method.

        Dim EMatrix(,) As Single
        Dim i, j As Integer
        Dim Slope, Gradient, Direction As Double
        Dim upX, upY As Integer

        upX = FilledTopoLayer.GetUpperBound(0)
        upY = FilledTopoLayer.GetUpperBound(1)
        ReDim SlopeLayer(upX, upY), AspectLayer(upX, upY)

        For j = 0 To upY
            For i = 0 To upX
                ' 1.70141E+38 marks NoData throughout this class. NoData cells carry it through to
                ' the outputs unchanged.
                If FilledTopoLayer(i, j) = SingleNullVal Then
                    AspectLayer(i, j) = SingleNullVal
                    SlopeLayer(i, j) = SingleNullVal
                Else
                    EMatrix = FillMatrix(i, j, upX, upY, FilledTopoLayer, MinZ)
                    CalcSlopeAndAspect(EMatrix, Xresolution, YResolution, ZMultiplier, Slope, Gradient, Direction)
                    AspectLayer(i, j) = Direction
                    ' Direction goes into the Single array by implicit narrowing, and Slope is
                    ' narrowed explicitly.
                    SlopeLayer(i, j) = CType(Slope, Single)
                End If
            Next i

            If j Mod 10 <> 0 Then
                Dim ProgVal As Integer = j / upY * 100
                RaiseEvent Progress("Calculating Slope and Aspect", ProgVal, TotalProg)
            End If

        Next j
    End Sub

    ''' <summary>
    ''' Evans-Young slope of a 3x3 window (EMat(column, row), row 0 to the north): Gradient is the
    ''' rise over run, Slope its angle in degrees and Direction the downhill azimuth in degrees
    ''' (0 = North, 90 = East), or -1 on a flat cell.
    ''' </summary>
    Private Sub CalcSlopeAndAspect(ByVal EMat(,) As Single, ByVal XRes As Double, ByVal YRes As Double, ByVal ZMult As Double, ByRef Slope As Double, ByRef Gradient As Double, ByRef Direction As Double)
        Dim p As Double = (CDbl(EMat(2, 0)) + EMat(2, 1) + EMat(2, 2) - EMat(0, 0) - EMat(0, 1) - EMat(0, 2)) * ZMult / (6 * XRes)
        Dim q As Double = (CDbl(EMat(0, 0)) + EMat(1, 0) + EMat(2, 0) - EMat(0, 2) - EMat(1, 2) - EMat(2, 2)) * ZMult / (6 * YRes)
        Gradient = Math.Sqrt(p * p + q * q)
        Slope = Math.Atan(Gradient) * 180 / Math.PI
        If Gradient = 0 Then
            Direction = -1
        Else
            Direction = Math.Atan2(-p, -q) * 180 / Math.PI
            If Direction < 0 Then Direction += 360
        End If
    End Sub

    Private Function CalculateD8FlowDirections(ByVal FilledTopoLayer(,) As Single, ByVal MinZ As Single) As Single(,)

        Dim AspectLayer(,) As Single
        Dim EMatrix(,) As Single
        Dim i, j As Integer
        Dim upX, upY As Integer

        upX = FilledTopoLayer.GetUpperBound(0)
        upY = FilledTopoLayer.GetUpperBound(1)
        ReDim AspectLayer(upX, upY)

        For j = 0 To upY
            For i = 0 To upX
                If FilledTopoLayer(i, j) = SingleNullVal Then
                    AspectLayer(i, j) = SingleNullVal
                Else
                    EMatrix = FillMatrix(i, j, upX, upY, FilledTopoLayer, MinZ)
                    ' The Integer code is stored as Single, so FlowDirs holds whole numbers 0 to 8
                    ' or NoData.
                    AspectLayer(i, j) = GetD8Aspect(EMatrix)
                End If
            Next i

            If j Mod 10 <> 0 Then
                Dim ProgVal As Integer = j / upY * 100
                RaiseEvent Progress("Calculating Flow Directions", ProgVal, TotalProg)
            End If

        Next j

        CalculateD8FlowDirections = AspectLayer

    End Function

    ''' <summary>
    ''' Returns 0 when no neighbour is strictly lower (a pit or flat). Otherwise it returns 1 to 8,
    ''' one code per (dx, dy) step. These codes must stay in step with the Select Case in
    ''' CalculateD8FlowAccumulations: 1 = (+1,0), 2 = (+1,-1), 3 = (0,-1), 4 = (-1,-1), 5 = (-1,0),
    ''' 6 = (-1,+1), 7 = (0,+1), 8 = (+1,+1).
    ''' </summary>
    Private Function GetD8Aspect(ByVal EMat(,) As Single) As Integer
#Region "Direction Key"
        '  Direction Key
        '
        '      NOTE: Topo layer in projected coordinate sys
        '  
        '               6   7   8       NW    N    NE
        '                 \ | /           \   |   /
        '               5 -- 4          W -- Cell   E
        '                 / | \           /   |   \
        '               3   2   1       SW    S    SE
#End Region

        Dim MaxLow, DeltaZ As Single
        Dim Aspect, MaxI, MaxJ, i, j As Integer
        '
        ' Find the direction of steepest descent
        '
        MaxI = -1
        MaxJ = -1
        MaxLow = 0
        For j = 0 To 2
            For i = 0 To 2
                DeltaZ = EMat(1, 1) - EMat(i, j)
                ' The comparison is strict, so on equal drops the first neighbour in scan order
                ' (j, then i) wins. The centre cell gives DeltaZ = 0 and is never picked.
                If (DeltaZ > 0) And (DeltaZ > MaxLow) Then
                    MaxLow = DeltaZ
                    MaxI = i
                    MaxJ = j
                End If
            Next
        Next
        If (MaxI = -1) And (MaxJ = -1) Then
            Aspect = 0
        ElseIf (MaxI = 2) And (MaxJ = 1) Then
            Aspect = 1
        ElseIf (MaxI = 2) And (MaxJ = 0) Then
            Aspect = 2
        ElseIf (MaxI = 1) And (MaxJ = 0) Then
            Aspect = 3
        ElseIf (MaxI = 0) And (MaxJ = 0) Then
            Aspect = 4
        ElseIf (MaxI = 0) And (MaxJ = 1) Then
            Aspect = 5
        ElseIf (MaxI = 0) And (MaxJ = 2) Then
            Aspect = 6
        ElseIf (MaxI = 1) And (MaxJ = 2) Then
            Aspect = 7
        ElseIf (MaxI = 2) And (MaxJ = 2) Then
            Aspect = 8
        Else
            Aspect = 0
        End If
        Return Aspect
    End Function

    ''' <summary>
    ''' SubMat(i, j) holds the cell at offset (i - 1, j - 1) from (X, Y), and the result is always 3
    ''' x 3. MaxX and MaxY are inclusive upper bounds.
    ''' </summary>
    Private Function FillMatrix(ByVal X As Integer, ByVal Y As Integer, ByVal MaxX As Integer, ByVal MaxY As Integer, ByRef Source(,) As Single, ByVal NoDataVal As Single) As Single(,)

        'Given a center cell location in the source matrix, this function returns
        'a 3x3 matrix centered on that cell location with 9 total elements
        '
        'Function handles boundaries by reusing the edge cells, and replaces
        'NoData neighbours with the center value.

        Dim i, j, Ai, Aj, Am, An As Integer
        Dim SubMat(2, 2) As Single

        Ai = -1
        Aj = -1
        Am = 1
        An = 1

        If X = 0 Then Ai = 0
        If Y = 0 Then Aj = 0
        ' X > MaxX - 1 holds only at X = MaxX. Setting Am to 0 then repeats the centre column in
        ' place of the missing right column.
        If X > MaxX - 1 Then Am = 0
        If Y > MaxY - 1 Then An = 0

        SubMat(0, 0) = Source(X + Ai, Y + Aj)
        SubMat(0, 1) = Source(X + Ai, Y)
        SubMat(0, 2) = Source(X + Ai, Y + An)
        SubMat(1, 0) = Source(X, Y + Aj)
        SubMat(1, 1) = Source(X, Y)
        SubMat(1, 2) = Source(X, Y + An)
        SubMat(2, 0) = Source(X + Am, Y + Aj)
        SubMat(2, 1) = Source(X + Am, Y)
        SubMat(2, 2) = Source(X + Am, Y + An)

        For j = 0 To 2
            For i = 0 To 2
                ' A NoData neighbour takes the centre value, so its drop is 0. It then can never
                ' be picked as a descent direction and it adds no gradient.
                If SubMat(i, j) = SingleNullVal Then SubMat(i, j) = SubMat(1, 1)
            Next
        Next

        Return SubMat

    End Function

    ''' <summary>
    ''' Each cell starts a walk downstream along FlowDirs, and every step adds 1 to the cell
    ''' entered. A cell's count is therefore the number of upstream cells whose walks pass through
    ''' it; the start cell itself is not counted. Cells whose walks end at the same terminal cell
    ''' share one basin ID.
    ''' </summary>
    Private Function CalculateD8FlowAccumulations(ByVal TopoLayer(,) As Single, ByVal FlowDirs(,) As Single, ByRef Watersheds(,) As Single, ByRef ExitPoint() As Point, ByVal ScaleFac As Single, ByVal AreaFactor As Double) As Single(,)
        'Calculates the Flow Accumulations (i.e., the number of upstream cells that flow through a given cell)
        'from the input TopoLayer
        '
        'Flow direction is returned encoded with the following scheme:

        '  Direction Key
        '
        '      NOTE: Topo layer in projected coordinate sys
        '
        '               6   7   8       NW    N    NE
        '                 \ | /           \   |   /
        '               5 -- 4          W -- Cell   E
        '                 / | \           /   |   \
        '               3   2   1       SW    S    SE

        Dim FlowAccums(,) As Single
        Dim BasinAssignments(,) As Integer
        Dim X, Y, XI, YI, CurrentBasinID As Integer
        Dim ChangeVal As Single
        Dim FinishedFlag As Boolean = True
        Dim AddFlag As Boolean
        Dim upX, upY, NumPixels, TruncVal As Integer

        upX = TopoLayer.GetUpperBound(0)
        upY = TopoLayer.GetUpperBound(1)
        ' ExitPoint(0) is left at its default. Basin IDs start at 1, so ExitPoint(ID) lines up
        ' with the basin of that ID.
        ReDim FlowAccums(upX, upY), Watersheds(upX, upY), BasinAssignments(upX, upY), ExitPoint(0)

        CurrentBasinID = 0

        For Y = 0 To upY
            For X = 0 To upX
                '  Begin processing from this location.
                XI = X
                YI = Y
                'Flow until done
                While FinishedFlag = True
                    ' A walk ends on direction 0 or NoData, or when IsInMap reports the next cell
                    ' as outside the map or NoData.
                    ChangeVal = FlowDirs(XI, YI)
                    If ChangeVal = SingleNullVal Then
                        FlowAccums(XI, YI) = SingleNullVal
                        FinishedFlag = False
                    Else
                        Select Case ChangeVal
                            Case 0  'Located at a peak, so break loop, nothing else to do
                                FinishedFlag = False
                            Case 1
                                XI = XI + 1
                                ' CheckXI clamps XI back inside the raster so the array access
                                ' below stays in range. It reports True when it had to clamp.
                                AddFlag = CheckXI(XI, upX)
                                FinishedFlag = IsInMap(XI, YI, upX, upY, TopoLayer)
                                If FinishedFlag = True Or AddFlag = True Then
                                    FlowAccums(XI, YI) += 1
                                End If
                            Case 2
                                YI = YI - 1
                                'need to check x  as well, since it might have 
                                'changed on the last pass
                                XI = XI + 1
                                AddFlag = CheckXI(XI, upX)
                                AddFlag = CheckYI(YI, upY)
                                FinishedFlag = IsInMap(XI, YI, upX, upY, TopoLayer)
                                If FinishedFlag = True Or AddFlag = True Then
                                    FlowAccums(XI, YI) += 1
                                End If
                            Case 3
                                YI = YI - 1
                                AddFlag = CheckYI(YI, upY)
                                FinishedFlag = IsInMap(XI, YI, upX, upY, TopoLayer)
                                If FinishedFlag = True Or AddFlag = True Then
                                    FlowAccums(XI, YI) += 1
                                End If
                            Case 4
                                YI = YI - 1
                                XI = XI - 1
                                AddFlag = CheckXI(XI, upX)
                                AddFlag = CheckYI(YI, upY)
                                FinishedFlag = IsInMap(XI, YI, upX, upY, TopoLayer)
                                If FinishedFlag = True Or AddFlag = True Then
                                    FlowAccums(XI, YI) += 1
                                End If
                            Case 5
                                XI = XI - 1
                                AddFlag = CheckXI(XI, upX)
                                FinishedFlag = IsInMap(XI, YI, upX, upY, TopoLayer)
                                If FinishedFlag = True Or AddFlag = True Then
                                    FlowAccums(XI, YI) += 1
                                End If
                            Case 6
                                YI = YI + 1
                                XI = XI - 1
                                AddFlag = CheckXI(XI, upX)
                                AddFlag = CheckYI(YI, upY)
                                FinishedFlag = IsInMap(XI, YI, upX, upY, TopoLayer)
                                If FinishedFlag = True Or AddFlag = True Then
                                    FlowAccums(XI, YI) += 1
                                End If
                            Case 7
                                YI = YI + 1
                                AddFlag = CheckYI(YI, upY)
                                FinishedFlag = IsInMap(XI, YI, upX, upY, TopoLayer)
                                If FinishedFlag = True Or AddFlag = True Then
                                    FlowAccums(XI, YI) += 1
                                End If
                            Case 8
                                YI = YI + 1
                                XI = XI + 1
                                AddFlag = CheckXI(XI, upX)
                                AddFlag = CheckYI(YI, upY)
                                FinishedFlag = IsInMap(XI, YI, upX, upY, TopoLayer)
                                If FinishedFlag = True Or AddFlag = True Then
                                    FlowAccums(XI, YI) += 1
                                End If
                        End Select
                    End If
                End While
                'Assign Watersheds here based on XI and YI
                If TopoLayer(X, Y) <> SingleNullVal Then
                    ' A BasinAssignments value of 0 means this terminal cell has no basin yet.
                    If BasinAssignments(XI, YI) = 0 Then
                        CurrentBasinID += 1
                        BasinAssignments(XI, YI) = CurrentBasinID
                        'Store Exit Point Here
                        ReDim Preserve ExitPoint(ExitPoint.GetUpperBound(0) + 1)
                        ExitPoint(ExitPoint.GetUpperBound(0)).X = XI
                        ExitPoint(ExitPoint.GetUpperBound(0)).Y = YI
                        Watersheds(X, Y) = CurrentBasinID
                    Else
                        Watersheds(X, Y) = BasinAssignments(XI, YI)
                    End If
                Else
                    Watersheds(X, Y) = SingleNullVal
                End If
                'Begin next cell
                FinishedFlag = True
            Next 'x
            If Y Mod 10 <> 0 Then
                Dim progVal As Integer = Y / upY * 100
                RaiseEvent Progress("Calculating Flow Accumulations", progVal, TotalProg)
            End If
        Next 'y

        NumPixels = upY * upX
        ' TruncVal is a cell count, compared before the acre conversion below. Example: a 1000 x
        ' 1000 raster gives upX = upY = 999 and NumPixels = 998001. With ScaleFac = 1 the divisor
        ' is 10000 * 0.01 = 100, so TruncVal = 9980 and any cell with fewer than 9980 upstream
        ' visits becomes NoData. ScaleFac = 0 makes the quotient infinite, and converting that to
        ' Integer throws an OverflowException.
        TruncVal = NumPixels / (10000 * (ScaleFac / 100)) 'Truncate everything but the largest scalefac % cells

        'Remember, the beta parameter has been chosen which defines the threshold at 90% of the data, so Tupper = beta*10^5,
        'which means we can use the ScaleFac to select these larger values based on this fraction
        For Y = 0 To upY
            For X = 0 To upX
                If FlowAccums(X, Y) < TruncVal Then FlowAccums(X, Y) = SingleNullVal
                ' NoData cells hold 1.70141E+38, which is never below TruncVal, so they pass the
                ' first test unchanged and are skipped here. AreaFactor is cells per acre, so
                ' dividing a count by it gives acres.
                If FlowAccums(X, Y) <> SingleNullVal Then FlowAccums(X, Y) = FlowAccums(X, Y) / AreaFactor  'convert to acres
            Next
        Next

        Return FlowAccums

    End Function

    ''' <summary>
    ''' Clamps XI to 0..i in place and returns True only if it changed it.
    ''' </summary>
    Private Function CheckXI(ByRef XI As Integer, ByVal i As Integer) As Boolean
        CheckXI = False
        If XI < 0 Then XI = 0 : CheckXI = True
        If XI > i Then XI = i : CheckXI = True
    End Function

    ''' <summary>
    ''' Clamps YI to 0..j in place and returns True only if it changed it.
    ''' </summary>
    Private Function CheckYI(ByRef YI As Integer, ByVal j As Integer) As Boolean
        CheckYI = False
        If YI < 0 Then YI = 0 : CheckYI = True
        If YI > j Then YI = j : CheckYI = True
    End Function

    ''' <summary>
    ''' Directions here are azimuths in degrees, with -1 marking a sink. Select Case takes the first
    ''' Case that matches, so a boundary value such as 22.5 or 67.5 goes to the earlier range.
    ''' </summary>
    Private Function CalculateFlowAccumulations(ByVal TopoLayer(,) As Single, ByVal Aspect(,) As Single, ByVal Watersheds(,) As Single) As Single(,)
        'Calculates the Flow Accumulations (i.e., the number of upstream cells that flow through a given cell)
        'from the input TopoLayer
        '
        'Flow direction is returned as azimuth bearing values: e.g., 0 = North 180 = South

        Dim FlowAccums(,) As Single
        Dim Wval As Single = 1
        Dim x, y, XI, YI, upX, upY As Integer
        Dim ChangeVal As Single
        Dim FinishedFlag As Boolean = True

        upX = TopoLayer.GetUpperBound(0)
        upY = TopoLayer.GetUpperBound(1)
        ReDim FlowAccums(upX, upY), Watersheds(upX, upY)

        For y = 0 To upY
            For x = 0 To upX
                '  Begin processing from this location.
                XI = x
                YI = y
                'Flow until done
                While FinishedFlag = True
                    ChangeVal = Aspect(XI, YI)
                    If ChangeVal = SingleNullVal Then
                        FlowAccums(XI, YI) = SingleNullVal
                        Watersheds(XI, YI) = SingleNullVal
                        FinishedFlag = False
                    Else
                        Select Case ChangeVal
                            Case Is = -1    'Cell is a sink, so break loop, nothing else to do
                                FinishedFlag = False
                            Case Is <= 22.5
                                YI = YI + 1
                                FinishedFlag = IsInMap(XI, YI, upX, upY, TopoLayer)
                                If FinishedFlag = True Then FlowAccums(XI, YI) += 1 : Watersheds(XI, YI) = Wval
                            Case 22.5 To 67.5
                                YI = YI + 1 : XI = XI + 1
                                FlowAccums(XI, YI) += 1
                                FinishedFlag = IsInMap(XI, YI, upX, upY, TopoLayer)
                                If FinishedFlag = True Then FlowAccums(XI, YI) += 1 : Watersheds(XI, YI) = Wval
                            Case 67.5 To 112.5
                                XI = XI + 1
                                FinishedFlag = IsInMap(XI, YI, upX, upY, TopoLayer)
                                If FinishedFlag = True Then FlowAccums(XI, YI) += 1 : Watersheds(XI, YI) = Wval
                            Case 112.5 To 157.5
                                YI = YI - 1 : XI = XI + 1
                                FlowAccums(XI, YI) += 1
                                FinishedFlag = IsInMap(XI, YI, upX, upY, TopoLayer)
                                If FinishedFlag = True Then FlowAccums(XI, YI) += 1 : Watersheds(XI, YI) = Wval
                            Case 157.5 To 202.5
                                YI = YI - 1
                                FlowAccums(XI, YI) += 1
                                FinishedFlag = IsInMap(XI, YI, upX, upY, TopoLayer)
                                If FinishedFlag = True Then FlowAccums(XI, YI) += 1 : Watersheds(XI, YI) = Wval
                            Case 202.5 To 247.5
                                YI = YI - 1 : XI = XI - 1
                                FlowAccums(XI, YI) += 1
                                FinishedFlag = IsInMap(XI, YI, upX, upY, TopoLayer)
                                If FinishedFlag = True Then FlowAccums(XI, YI) += 1 : Watersheds(XI, YI) = Wval
                            Case 247.5 To 292.5
                                XI = XI - 1
                                FinishedFlag = IsInMap(XI, YI, upX, upY, TopoLayer)
                                If FinishedFlag = True Then FlowAccums(XI, YI) += 1 : Watersheds(XI, YI) = Wval
                            Case 292.5 To 337.5
                                YI = YI + 1 : XI = XI - 1
                                FinishedFlag = IsInMap(XI, YI, upX, upY, TopoLayer)
                                If FinishedFlag = True Then FlowAccums(XI, YI) += 1 : Watersheds(XI, YI) = Wval
                            Case Is > 337.5
                                YI = YI + 1
                                FinishedFlag = IsInMap(XI, YI, upX, upY, TopoLayer)
                                If FinishedFlag = True Then FlowAccums(XI, YI) += 1 : Watersheds(XI, YI) = Wval
                        End Select
                    End If
                End While
                'Begin next cell
                FinishedFlag = True
            Next 'x
            If y Mod 10 <> 0 Then
                Dim progVal As Integer = y / upY * 100
                RaiseEvent Progress("Calculating Flow Accumulations", progVal, TotalProg)
            End If
        Next 'y

        For y = 0 To upY
            For x = 0 To upX
                ' A cell no walk entered keeps 0 and becomes NoData here.
                If FlowAccums(x, y) < 1 Then FlowAccums(x, y) = SingleNullVal
            Next
        Next

        Return FlowAccums

    End Function

    ''' <summary>
    ''' Width and Height are inclusive upper bounds. A cell counts as in the map only if it is
    ''' inside the bounds and not NoData, so a walk stops on NoData as well as at the edge.
    ''' </summary>
    Private Function IsInMap(ByVal X As Integer, ByVal Y As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal TopoLayer(,) As Single) As Boolean
        'Check if the current cell exists within the bounds of the map based
        'on the current X,Y value

        Select Case X
            Case Is < 0
                Return False
            Case Is > Width
                Return False
            Case Else
                Select Case Y
                    Case Is < 0
                        Return False
                    Case Is > Height
                        Return False
                    Case Else
                        If TopoLayer(X, Y) <> SingleNullVal Then
                            Return True
                        Else
                            Return False
                        End If
                End Select
        End Select


    End Function

    Private Function CreateFlowPathPolyLines(ByVal TopoInput As GK_RasterLayer, ByVal StoredExitPoints() As Point, ByVal FlowAccums(,) As Single) As GK_DrawingLayer
        'Goes through each of the stored ExitPoints and determines the flow path to its origin
        'The ExitPoints array stores the path of the cells when no ambiguity exists, so we only need
        'trace those paths which are ambiguous.

        Dim OutputPolyLines As New GK_DrawingLayer
        Dim OutputTable As New DataTable
        Dim newColumn As DataColumn
        Dim TotalPoints, CurrentPt As Integer

        OutputTable = New DataTable("dtb_Topo")
        newColumn = New DataColumn("Strahler", Type.GetType("System.Int32"))
        OutputTable.Columns.Add(newColumn)
        newColumn = New DataColumn("FlowThru", Type.GetType("System.Int32"))
        OutputTable.Columns.Add(newColumn)

        OutputPolyLines.LayerName = "FlowPaths.shp"
        OutputPolyLines.LayerDataTable = OutputTable
        OutputPolyLines.LayerSource = Structures.LayerSource.SHPFile

        TotalPoints = StoredExitPoints.Length
        ' TracePath marks the cells it has traced as NoData, in a copy, so the caller's grid is kept.
        FlowAccums = CType(FlowAccums.Clone(), Single(,))

        ' Each stored exit point starts its own trace into the same output layer.
        For Each pt As Point In StoredExitPoints
            'Call the recursive Tracepath function to handle the current polyline
            TracePath(pt, FlowAccums, OutputPolyLines)

            'Report progress here
            Dim ProgVal As Integer = CurrentPt / TotalPoints * 100
            RaiseEvent Progress("Drawing Flow Paths", ProgVal, TotalProg)
            CurrentPt += 1
        Next

        Return OutputPolyLines

    End Function

    ''' <summary>
    ''' Ptlist(0) is a slot that is never a candidate, so its upper bound equals the number of
    ''' candidate neighbours. With 0 candidates the trace ends, keeping a polyline of more than one
    ''' vertex. With 1 it extends the current polyline. With more than 1 it closes the polyline,
    ''' recurses once per candidate and ends, so recursion depth grows with the number of branch
    ''' points. Each traced cell is set to NoData in FlowAccums, so no trace comes back to it.
    ''' </summary>
    Private Sub TracePath(ByVal StartPoint As Point, ByVal FlowAccums(,) As Single, ByVal DestDrawLayer As GK_DrawingLayer)
        'Creates polyline objects from the StartPoint by going in both directions
        Dim Ptlist(0) As Point
        Dim PL As GK_PolyLine
        Dim HitEnd As Boolean = False
        Dim XV, YV, X, Y, MaxX, MaxY As Integer
        Dim LastXV, LastYV As Integer

        PL = New GK_PolyLine
        ReDim PL.Vertices(0)

        'seed point
        MaxX = FlowAccums.GetUpperBound(0)
        MaxY = FlowAccums.GetUpperBound(1)
        'Add X,Y to list
        PL.Vertices(0).X = StartPoint.X
        PL.Vertices(0).Y = StartPoint.Y
        X = StartPoint.X
        Y = StartPoint.Y

        'Check for endpoint, or existence in a watershed
        LastXV = X
        LastYV = Y
        PL.Vertices = New Structures.PointZ(0) {}
        PL.Vertices(PL.Vertices.GetUpperBound(0)).X = LastXV
        PL.Vertices(PL.Vertices.GetUpperBound(0)).Y = LastYV
        'Find surrounding lowers, only examine if not first

        While HitEnd = False
            ReDim Ptlist(0)
            FlowAccums(X, Y) = SingleNullVal

            'Check surroundings for surrounding lowest
            For YV = Y - 1 To Y + 1
                For XV = X - 1 To X + 1
                    ' The bounds test comes first through AndAlso, so FlowAccums is only indexed
                    ' inside the raster.
                    If XV >= 0 And XV <= MaxX AndAlso YV >= 0 And YV <= MaxY Then  'within layer
                        If FlowAccums(XV, YV) <> SingleNullVal And (XV <> LastXV Or YV <> LastYV) Then  'not a NoData point and not just checked
                            ReDim Preserve Ptlist(Ptlist.GetUpperBound(0) + 1)
                            Ptlist(Ptlist.GetUpperBound(0)).X = XV
                            Ptlist(Ptlist.GetUpperBound(0)).Y = YV
                        End If
                    End If
                Next
            Next
            'Now we have a list of LPixels. Let's see how many we have to check
            Select Case Ptlist.GetUpperBound(0)
                Case Is = 0
                    HitEnd = True
                    If PL.Vertices.Length > 1 Then DestDrawLayer.Add(PL)
                Case Is = 1
                    'Only one start point, so just move to the next one
                    With PL
                        ReDim Preserve .Vertices(.Vertices.GetUpperBound(0) + 1)
                        .Vertices(.Vertices.GetUpperBound(0)).X = Ptlist(1).X
                        .Vertices(.Vertices.GetUpperBound(0)).Y = Ptlist(1).Y
                    End With
                    LastXV = Ptlist(1).X
                    LastYV = Ptlist(1).Y
                    X = Ptlist(1).X
                    Y = Ptlist(1).Y
                Case Is > 1
                    With PL
                        ReDim Preserve .Vertices(.Vertices.GetUpperBound(0) + 1)
                        .Vertices(.Vertices.GetUpperBound(0)).X = X
                        .Vertices(.Vertices.GetUpperBound(0)).Y = Y
                        DestDrawLayer.Add(PL)
                    End With
                    LastXV = X
                    LastYV = Y
                    'More than one point, so start a new trace for each cell flowing into current cell
                    Ptlist(0).X = X
                    Ptlist(0).Y = Y
                    LastXV = X
                    LastYV = Y
                    For t As Integer = 1 To Ptlist.GetUpperBound(0)
                        TracePath(Ptlist(t), FlowAccums, DestDrawLayer)
                    Next
                    HitEnd = True
            End Select
        End While

    End Sub

    ''' <summary>
    ''' Forwards depFill progress under the stage name in CurrentProcess, so CurrentProcess must be
    ''' set before each depFill call.
    ''' </summary>
    Private Sub depFill_Progress(ByVal ProcessProgress As Integer) Handles depFill.Progress
        'Pass the progress report up the chain, adding object-level details

        RaiseEvent Progress(CurrentProcess, ProcessProgress, TotalProg)

    End Sub

End Class
