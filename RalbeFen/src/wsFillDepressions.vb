''' <summary>
''' Fills the depressions of a single-precision elevation grid and reports each cell's fill depth.
''' CreateDepressionsLayers starts from an interior surface raised above every elevation. It then
''' sweeps the interior in eight alternating raster directions, lowering each cell toward its lowest
''' neighbour plus a small slope. When a cell reaches its own ground, DryAndClimb drains the uphill
''' cells that connect to it. CreateHillsLayer inverts the grid so hills become pits for the same
''' routine, and CreateTopoFeaturesLayer merges hill heights and negated depression depths into one
''' signed grid. The grids, bounds and scan tables are instance fields that CreateDepressionsLayers
''' sets before DryAndClimb and nextCell read them, so one instance runs one fill at a time.
''' </summary>
Friend Class wsFillDepressions
    Public Event Progress(ProcessProgress As Integer)
    ' FastFill variables:
    Dim MaxDepth As Integer = 10000
    ''' <summary>
    ''' Depth is the current DryAndClimb recursion depth; at MaxDepth a cell is still dried but its
    ''' neighbours aren't climbed from it, which bounds stack use.
    ''' </summary>
    Dim Depth As Integer
    ''' <summary>
    ''' InternalDEM is the working ground grid, with interior nulls replaced by one below the
    ''' minimum elevation.
    ''' </summary>
    Dim InternalDEM(,) As Single
    ''' <summary>
    ''' DepLessElev is the surface being lowered, which ends as the filled elevation grid.
    ''' </summary>
    Dim DepLessElev(,) As Single
    ' FastFill grid attributes:
    Dim nx As Integer
    ''' <summary>
    ''' nx and ny hold upper bounds, not counts: a 100 by 50 grid gives nx 99 and ny 49.
    ''' </summary>
    Dim ny As Integer
    ''' <summary>
    ''' For each of the eight scans, x0 and y0 give the start corner, dx and dy the step, and px and
    ''' py the jump that wraps to the next line.
    ''' </summary>
    Dim x0(7) As Integer
    Dim y0(7) As Integer
    Dim dx(7) As Integer
    Dim dy(7) As Integer
    Dim px(7) As Integer
    Dim py(7) As Integer
    ''' <summary>
    ''' These bound the interior, which excludes the outer ring of cells; L and P are the interior
    ''' width and height.
    ''' </summary>
    Dim Top As Integer
    Dim Bottom As Integer
    Dim RightS As Integer
    Dim LeftS As Integer
    Dim L As Integer
    Dim P As Integer
    ''' <summary>
    ''' EpsilonActual is scratch shared by the sweep and DryAndClimb; the diagonal slope is epsilon
    ''' times the square root of two, to match the longer step.
    ''' </summary>
    Dim EpsilonActual As Double
    Dim EpsilonDiagonal As Double
    Dim EpsilonMedian As Double

    ''' <summary>
    ''' Mapping each value to 2 * DEM_Max - value turns hills into pits: with a maximum of 100, a
    ''' 100 peak becomes 100 and a 90 cell becomes 110. Filling then measures hill heights. Only
    ''' extDepressions is handed back, while the filled grid and the range are discarded.
    ''' </summary>
    Public Sub CreateHillsLayer(ByVal DEM(,) As Single,
                                ByVal DEM_Max As Double,
                                ByRef extDepressions(,) As Single)

        Dim i As Integer
        Dim j As Integer

        nx = DEM.GetUpperBound(0)
        ny = DEM.GetUpperBound(1)

        ReDim InternalDEM(nx, ny)
        Dim DepressionsOut(nx, ny) As Single
        Array.Copy(DEM, InternalDEM, DEM.Length)

        Dim SingleSCCRangeOut As Single
        For i = 0 To nx
            For j = 0 To ny
                If Not InternalDEM(i, j) = SingleNullVal Then
                    InternalDEM(i, j) = Convert.ToSingle(InternalDEM(i, j) * -1.0 + DEM_Max * 2.0)
                End If
            Next
        Next
        Call CreateDepressionsLayers(InternalDEM, 0.00001, DepressionsOut, extDepressions, SingleSCCRangeOut)
    End Sub

    ''' <summary>
    ''' All four grids must share bounds. A hill value overrides a depression value, a depression
    ''' becomes negative, and a valid cell with neither is 0: a 0.3 depression alone gives -0.3.
    ''' </summary>
    Public Sub CreateTopoFeaturesLayer(ByVal TopoIn(,) As Single,
                                       ByVal DepressionsIn(,) As Single,
                                       ByVal HillsIn(,) As Single,
                                       ByRef TopoFeats(,) As Single)
        Dim i As Integer
        Dim j As Integer
        nx = TopoIn.GetUpperBound(0)
        ny = TopoIn.GetUpperBound(1)
        ReDim TopoFeats(nx, ny)
        For j = 0 To ny
            For i = 0 To nx
                If TopoIn(i, j) <> SingleNullVal Then
                    TopoFeats(i, j) = 0.0
                    If DepressionsIn(i, j) <> SingleNullVal Then TopoFeats(i, j) = DepressionsIn(i, j) * -1.0
                    If HillsIn(i, j) <> SingleNullVal Then TopoFeats(i, j) = HillsIn(i, j)
                Else
                    TopoFeats(i, j) = SingleNullVal
                End If
            Next
        Next
    End Sub

    Public Sub CreateDepressionsLayers(ByVal DEM(,) As Single,
                                       ByRef epsilon As Single,
                                       ByRef extDepLessDEM(,) As Single,
                                       ByRef extDepressions(,) As Single,
                                       ByRef SSCRange As Single)
        ' This function identifies and fills depressions in a DEM

        Dim i As Integer
        Dim col As Integer
        Dim row As Integer
        Dim n As Integer
        Dim flag As Boolean
        ' The minimum and maximum skip null cells; they set the starting height and the value that
        ' replaces interior nulls.
        Dim MinElev As Single = Single.MaxValue
        Dim MaxElev As Single = Single.MinValue
        Dim N2 As Double
        Dim SumDepressions As Double
        EpsilonMedian = epsilon
        EpsilonDiagonal = epsilon * Math.Sqrt(2.0)
        Depth = 0

        nx = DEM.GetUpperBound(0)
        ny = DEM.GetUpperBound(1)

        For y As Integer = 0 To ny
            For x As Integer = 0 To nx
                If DEM(x, y) <> SingleNullVal Then
                    MaxElev = Math.Max(MaxElev, DEM(x, y))
                    MinElev = Math.Min(MinElev, DEM(x, y))
                End If
            Next
        Next

        ' N2 lies above any filled value, because no path inside the grid climbs more than (nx +
        ' ny) diagonal slopes: a maximum of 100 with nx + ny = 150 and epsilon 0.00001 gives about
        ' 100.0021.
        N2 = MaxElev + (nx + ny) * EpsilonDiagonal
        ReDim DepLessElev(nx, ny)
        ReDim InternalDEM(nx, ny)
        Array.Copy(DEM, InternalDEM, DEM.Length)
        Array.Copy(DEM, DepLessElev, DEM.Length)

        ' Only interior cells are raised, so the outer ring keeps its ground value in both grids.
        For row = 1 To ny - 1
            For col = 1 To nx - 1
                If InternalDEM(col, row) = SingleNullVal Then
                    InternalDEM(col, row) = MinElev - 1
                End If
                DepLessElev(col, row) = N2
            Next
        Next

        Top = 1
        Bottom = ny - 1
        P = Bottom - Top + 1
        LeftS = 1
        RightS = nx - 1
        L = RightS - LeftS + 1

        x0(0) = LeftS
        x0(1) = LeftS
        x0(2) = RightS
        x0(3) = RightS
        x0(4) = RightS
        x0(5) = RightS
        x0(6) = LeftS
        x0(7) = LeftS
        y0(0) = Top
        y0(1) = Top
        y0(2) = Top
        y0(3) = Top
        y0(4) = Bottom
        y0(5) = Bottom
        y0(6) = Bottom
        y0(7) = Bottom
        dx(0) = 1
        dx(1) = 0
        dx(2) = -1
        dx(3) = 0
        dx(4) = -1
        dx(5) = 0
        dx(6) = 1
        dx(7) = 0
        dy(0) = 0
        dy(1) = 1
        dy(2) = 0
        dy(3) = 1
        dy(4) = 0
        dy(5) = -1
        dy(6) = 0
        dy(7) = -1
        px(0) = -1
        px(1) = 1
        px(2) = L
        px(3) = -1
        px(4) = L
        px(5) = -1
        px(6) = -L
        px(7) = 1
        py(0) = 1
        py(1) = -P
        py(2) = 1
        py(3) = -P
        py(4) = -1
        py(5) = P
        py(6) = -1
        py(7) = P

        For x As Integer = 0 To nx
            For y As Integer = 0 To ny Step ny - 1
                DryAndClimb(x, y)
            Next
        Next

        For x As Integer = 0 To nx Step nx - 1
            For y As Integer = 0 To ny
                DryAndClimb(x, y)
            Next
        Next
        i = 0
        Do
            ' Each pass starts at scan i's corner, and nextCell walks every interior cell in that
            ' scan's order.
            col = x0(i)
            row = y0(i)
            flag = False
            Do
                ' Only cells still above their ground are examined. The centre offset never
                ' qualifies, because the cell can't sit above itself.
                If DepLessElev(col, row) > InternalDEM(col, row) Then
                    For r As Integer = -1 To 1
                        For c As Integer = -1 To 1

                            If (r = 0 Or c = 0) Then
                                EpsilonActual = epsilon
                            Else
                                EpsilonActual = EpsilonDiagonal
                            End If
                            ' A neighbour low enough to drain this cell to its ground drops the
                            ' cell to ground, and the neighbour loop is left at once.
                            If DepLessElev(col + c, row + r) + EpsilonActual <= InternalDEM(col, row) Then
                                DryAndClimb(col, row)
                                flag = True
                                GoTo Label1
                            ElseIf DepLessElev(col + c, row + r) + EpsilonActual < DepLessElev(col, row) Then
                                DepLessElev(col, row) = DepLessElev(col + c, row + r) + EpsilonActual
                                flag = True
                            End If
                        Next
                    Next
                End If
Label1:
            Loop While nextCell(col, row, i)
            ' The scans rotate through the eight directions. The loop stops after a scan that
            ' changes nothing, or after 33 scans, when Progress reaches 100.
            i = (i + 1) Mod 8
            n = n + 1
            RaiseEvent Progress(CInt((n / 33.0) * 100))
            If n > 32 Then
                flag = False
            End If
        Loop While flag
        extDepLessDEM = CType(DepLessElev.Clone(), Single(,))
        extDepressions = CType(DepLessElev.Clone(), Single(,))

        For y As Integer = 0 To ny
            For x As Integer = 0 To nx
                ' Null cells stay null in both outputs, and unfilled cells get a null depth and
                ' keep their ground value: a 10.0 cell filled to 10.4 gets depth 0.4 and a filled
                ' value of 10.4.
                If DEM(x, y) = SingleNullVal Then
                    extDepressions(x, y) = SingleNullVal
                    extDepLessDEM(x, y) = SingleNullVal
                Else
                    If DepLessElev(x, y) - DEM(x, y) = 0 Then
                        extDepressions(x, y) = SingleNullVal
                        extDepLessDEM(x, y) = DEM(x, y)
                    Else
                        extDepressions(x, y) = DepLessElev(x, y) - DEM(x, y)
                        extDepLessDEM(x, y) = extDepressions(x, y) + DEM(x, y)
                    End If
                    SumDepressions += extDepressions(x, y)
                End If
            Next
        Next

        SumDepressions = 0
        If SumDepressions = 0 Then
            For x As Integer = 0 To nx
                For y As Integer = 0 To ny
                    ' The sum takes every cell's surface minus ground, the outer ring included.
                    SumDepressions = SumDepressions + (DepLessElev(x, y) - InternalDEM(x, y))
                Next
            Next
        End If

        ' A total of 50 with nx 99 and ny 49 gives 50 / 99 / 49, about 0.0103.
        SSCRange = SumDepressions / nx / ny

    End Sub
    ''' <summary>
    ''' Drops a cell to its ground and recurses into each neighbour whose ground is higher by more
    ''' than the slope, so everything draining into this cell is released. A neighbour already at
    ''' ground returns at once, which keeps repeat visits cheap.
    ''' </summary>
    Private Sub DryAndClimb(ByRef X As Integer,
                            ByRef Y As Integer)
        Dim x2 As Integer
        Dim y2 As Integer
        Depth += 1
        If DepLessElev(X, Y) <> InternalDEM(X, Y) Then
            DepLessElev(X, Y) = InternalDEM(X, Y)
            If Depth < MaxDepth Then
                For x2 = X - 1 To X + 1
                    For y2 = Y - 1 To Y + 1
                        If x2 = X Then
                            EpsilonActual = EpsilonMedian
                        ElseIf y2 = Y Then
                            EpsilonActual = EpsilonMedian
                        Else
                            EpsilonActual = EpsilonDiagonal
                        End If
                        If InternalDEM(x2, y2) > InternalDEM(X, Y) + EpsilonActual Then
                            DryAndClimb(x2, y2)
                        End If
                    Next
                Next
            End If
        End If
        ' Depth falls on every path, so it always equals the number of active frames.
        Depth -= 1
    End Sub

    ''' <summary>
    ''' Steps the cell one place in scan direction scan. On leaving the interior it wraps by px and
    ''' py; if the wrap also lands outside, the scan is complete. With LeftS 1 and RightS 5, scan 2
    ''' stepping left from x 1 to 0 wraps to x 5 on the next row.
    ''' </summary>
    Private Function nextCell(ByRef X As Integer,
                              ByRef Y As Integer,
                              ByRef scan As Integer) As Boolean
        X = X + dx(scan)
        Y = Y + dy(scan)
        If X < LeftS Or X > RightS Or Y < Top Or Y > Bottom Then
            ' wrap the cell
            X = X + px(scan)
            Y = Y + py(scan)
        End If
        If X < LeftS Or X > RightS Or Y < Top Or Y > Bottom Then
            Return False
        Else
            Return True
        End If
    End Function
End Class
