' Finds the neighbour points around a centre inside an ellipse turned by an azimuth and split into
' equal angular sectors. SearchPoints runs passes that reset the sector lists through the Type
' setter, place the foci with ConfigEllipse, size a query box with zone and ask the quadtree for
' candidates. Conditions then files each candidate into a sector through CheckSector, which reads
' the foci, and decides whether the ellipse must grow by mult. ConfigEllipse must run before
' CheckSector in every pass.
Namespace GeoStatisticalTool
Public Class SearchData
    Private m_kpoints As List(Of Kpoint)
    Private m_selectedPoints As List(Of Kpoint)
    Private m_quadTreeValues As QuadTree
    Private m_initialDistanceSearch As Double
    ''' <summary>
    ''' Number of angular sectors. The Type setter sizes ListToCheck from it.
    ''' </summary>
    Private m_type As Integer = 1
    Private m_azimuth As Double = 0
    Private majorRadio, minorRadio As Double
    Private minPointsPerSector, maxPointsPerSector As Integer
    ''' <summary>
    ''' Growth factor for the radii: 0 on the first pass and 0.5 more on each later pass, so the
    ''' radii scale by 1, 1.5, 2 and so on.
    ''' </summary>
    Private mult As Double
    ''' <summary>
    ''' ConfigEllipse writes the two foci and the distance sum; CheckSector only reads them.
    ''' </summary>
    Private focu1 As Kpoint
    Private focu2 As Kpoint
    Private distConst As Double

    Public Property SelectedPoints As List(Of Kpoint)
        Get
            Return m_selectedPoints
        End Get
        Set(ByVal value As List(Of Kpoint))
            m_selectedPoints = value
        End Set
    End Property
    Public Property InitialDistanceSearch As Double
        Get
            Return m_initialDistanceSearch
        End Get
        Set(ByVal value As Double)
            m_initialDistanceSearch = value
        End Set
    End Property
    Public Property Type As Integer
        Get
            Return m_type
        End Get
        Set(ByVal value As Integer)
            Me.m_type = value
            ' ReDim discards the old lists, so assigning Type, even to its current value, empties
            ' every sector. For example, Type = 4 gives ListToCheck(0) to ListToCheck(3).
            ReDim ListToCheck(m_type - 1)
            For j As Integer = 0 To m_type - 1
                ListToCheck(j) = New List(Of KDistance)
            Next
        End Set
    End Property

    ''' <summary>
    ''' A minimum of 0 turns off growth, because Conditions then always returns False.
    ''' </summary>
    Public Sub SetParameters(minPointsPerSector As Integer, maxPointsPerSector As Integer)
        Me.minPointsPerSector = minPointsPerSector
        Me.maxPointsPerSector = maxPointsPerSector
    End Sub

    ''' <summary>
    ''' The azimuth is in radians, since it is added to Math.PI / 2 and compared with Atan2 results.
    ''' </summary>
    Public Sub SetAniso(azimuth As Double, minRadius As Double, maxRadius As Double)
        Me.m_azimuth = azimuth
        Me.minorRadio = minRadius
        Me.majorRadio = maxRadius
    End Sub

    Public Property Kpoints As List(Of Kpoint)
        Get
            Return m_kpoints
        End Get
        Set(ByVal value As List(Of Kpoint))
            m_kpoints = value
        End Set
    End Property

    Public Property QuadTreeValues As QuadTree
        Get
            Return m_quadTreeValues
        End Get
        Set(ByVal value As QuadTree)
            m_quadTreeValues = value
        End Set
    End Property

    Public Property Azimuth As Double
        Get
            Return m_azimuth
        End Get
        Set(ByVal value As Double)
            m_azimuth = value
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(points As List(Of Kpoint), quadTree As QuadTree, extent As Double())
        Me.m_quadTreeValues = quadTree
        m_kpoints = points
        minPointsPerSector = 10
        maxPointsPerSector = 12
        Me.Type = 1
        ' Half the difference between elements 2 and 0 of extent; 0 and 100 give 50. Both radii
        ' take this value, so the first ellipse is a circle.
        Me.InitialDistanceSearch = (extent(2) - extent(0)) * 1 / 2
        majorRadio = m_initialDistanceSearch
        minorRadio = m_initialDistanceSearch
    End Sub

    ''' <summary>
    ''' Returns True when another, wider pass is needed. The test uses the total kept across all
    ''' sectors, not each sector. With a minimum of 10 and 4 sectors, 40 are needed: 35 candidates
    ''' give True, and 50 candidates with 38 inside the ellipse also give True.
    ''' </summary>
    Private Function Conditions(ByVal center As Kpoint, ByVal points As List(Of Kpoint), include As Boolean) As Boolean
        Dim out As New List(Of Kpoint)
        For Each K As Kpoint In points
            CheckSector(center, K, include)
        Next
        Dim param As Integer = 0
        For i As Integer = 0 To m_type - 1
            param = param + ListToCheck(i).Count
            ' Sorting here decides which entries SearchPoints takes first from each sector.
            ListToCheck(i).Sort()
        Next
        If minPointsPerSector = 0 Then
            Return False
        Else
            If points.Count < (minPointsPerSector * m_type) Then
                Return True
            Else
                If param >= (minPointsPerSector * m_type) Then
                    Return False
                Else
                    Return True
                End If
            End If
        End If
    End Function

#Region "getPionts"

    ''' <summary>
    ''' Gives how many points a sector should yield. On the first pass, or when the minimum is 0,
    ''' this is the found count capped at the maximum. On later passes it is the minimum. With min
    ''' 10 and max 12: pass 1 with 15 found gives 12, and pass 2 with 15 found gives 10.
    ''' </summary>
    Private Function evaluteNumPoints([loop] As Integer, numPointFoundPerSector As Integer) As Integer
        If minPointsPerSector = 0 AndAlso numPointFoundPerSector >= maxPointsPerSector Then
            Return maxPointsPerSector
        End If
        If minPointsPerSector = 0 AndAlso numPointFoundPerSector <= maxPointsPerSector Then
            Return numPointFoundPerSector
        End If
        If [loop] = 1 AndAlso numPointFoundPerSector <= maxPointsPerSector Then
            Return numPointFoundPerSector
        ElseIf [loop] = 1 AndAlso numPointFoundPerSector >= maxPointsPerSector Then
            Return maxPointsPerSector
        ElseIf [loop] > 1 AndAlso numPointFoundPerSector >= minPointsPerSector AndAlso numPointFoundPerSector <= maxPointsPerSector Then
            Return minPointsPerSector
        ElseIf [loop] > 1 Then
            Dim num As Integer = numPointFoundPerSector
            Dim max As Integer = maxPointsPerSector
            Return minPointsPerSector
        Else
            Return minPointsPerSector
        End If
    End Function

    ''' <summary>
    ''' Returns the X and Y spans of the box around the four corners of the rectangle that encloses
    ''' the ellipse at the unscaled radii.
    ''' </summary>
    Private Function zone(ByVal center As Kpoint) As Double()
        Dim p As Kpoint = Utils.AzimuthDist(center, m_azimuth, majorRadio)
        Dim p1 As Kpoint = Utils.AzimuthDist(p, (Math.PI / 2) + m_azimuth, minorRadio)
        Dim p2 As Kpoint = Utils.AzimuthDist(p, -(Math.PI / 2) + m_azimuth, minorRadio)

        Dim cp As Kpoint = Utils.AzimuthDist(center, m_azimuth, -majorRadio)
        Dim cp1 As Kpoint = Utils.AzimuthDist(cp, (Math.PI / 2) + m_azimuth, minorRadio)
        Dim cp2 As Kpoint = Utils.AzimuthDist(cp, -(Math.PI / 2) + m_azimuth, minorRadio)

        Dim statx As New Stat(False)
        statx += New Stat(p1.X)
        statx += New Stat(p2.X)
        statx += New Stat(cp1.X)
        statx += New Stat(cp2.X)

        Dim staty As New Stat(False)
        staty += New Stat(p1.Y)
        staty += New Stat(p2.Y)
        staty += New Stat(cp1.Y)
        staty += New Stat(cp2.Y)
        Return {statx.Max - statx.Min, staty.Max - staty.Min}
    End Function

    Private Sub ConfigEllipse(ByVal center As Kpoint)
        ' The semi-axes grow with mult. c = √(a² − b²) needs the major radius to be at least the
        ' minor one. With a = 5 and b = 3, c = 4 and distConst = 10; with mult 0.5, a = 7.5, b =
        ' 4.5, c = 6 and distConst = 15.
        Dim mayor As Double = majorRadio * (1 + mult)
        Dim minor As Double = minorRadio * (1 + mult)
        Dim c As Double = Math.Sqrt(mayor * mayor - minor * minor)
        focu1 = Utils.AzimuthDist(center, m_azimuth, c)
        focu2 = Utils.AzimuthDist(center, m_azimuth, -c)
        distConst = 2 * mayor
    End Sub

    ''' <summary>
    ''' Puts k into its sector's list when it lies inside the search ellipse (the sum of its distances
    ''' to the foci is no more than the major axis). Sectors are equal angles clockwise from the
    ''' azimuth. A point lying on the centre is taken only when include is True.
    ''' </summary>
    Private Sub CheckSector(ByVal center As Kpoint, ByVal k As Kpoint, ByVal include As Boolean)
        Dim d As Double = center.Distance(k)
        If d = 0 AndAlso Not include Then Return
        If focu1.Distance(k) + focu2.Distance(k) > distConst Then Return
        Dim sector As Integer = 0
        If m_type > 1 Then
            ' Atan2(dx, dy) measures the bearing from the +Y axis. For 4 sectors and azimuth 0, a
            ' point due +X gives π/2, which falls in sector 1.
            Dim ang As Double = Math.Atan2(k.X - center.X, k.Y - center.Y) - m_azimuth
            ' Mod keeps the sign, so this brings negative angles into the range 0 to 2π.
            ang = ((ang Mod (2 * Math.PI)) + 2 * Math.PI) Mod (2 * Math.PI)
            ' Math.Min stops rounding at exactly 2π from giving an index equal to m_type.
            sector = Math.Min(m_type - 1, CInt(Math.Floor(ang / (2 * Math.PI / m_type))))
        End If
        ListToCheck(sector).Add(New KDistance(k, d))
    End Sub

    ''' <summary>
    ''' The neighbours of center: candidates from the quadtree inside the ellipse's box, widened by
    ''' half the radii each pass until Conditions has enough; each sector then gives its nearest
    ''' evaluteNumPoints.
    ''' </summary>
    Public Function SearchPoints(ByVal center As Kpoint, ByVal include As Boolean) As List(Of Kpoint)
        ' Counts passes and tells evaluteNumPoints whether the first pass succeeded.
        Dim [loop] As Integer = 0
        mult = 0
        Do
            [loop] += 1
            ' Empties the sector lists so that a point found again in a wider pass is not counted
            ' twice.
            Me.Type = m_type
            ConfigEllipse(center)
            Dim z As Double() = zone(center)
            ' The half-sizes are scaled by (1 + mult) here, because zone works from the unscaled
            ' radii.
            Dim halfX As Double = z(0) / 2 * (1 + mult)
            Dim halfY As Double = z(1) / 2 * (1 + mult)
            Dim candidates As List(Of Kpoint) = m_quadTreeValues.Query(New Interval(center.X - halfX, center.X + halfX), New Interval(center.Y - halfY, center.Y + halfY))
            ' The search stops when the sectors hold enough, when the query returns as many points
            ' as the whole set, or after 50 passes, where mult is 24.5.
            If Not Conditions(center, candidates, include) OrElse candidates.Count >= m_kpoints.Count OrElse [loop] >= 50 Then Exit Do
            mult += 0.5
        Loop
        m_selectedPoints = New List(Of Kpoint)
        For i As Integer = 0 To m_type - 1
            ' Math.Min caps the request at what the sector actually holds; min 10 with 7 found
            ' takes 7.
            Dim take As Integer = Math.Min(ListToCheck(i).Count, evaluteNumPoints([loop], ListToCheck(i).Count))
            For j As Integer = 0 To take - 1
                m_selectedPoints.Add(ListToCheck(i)(j).Point)
            Next
        Next
        Return m_selectedPoints
    End Function

    ''' <summary>
    ''' One list per sector, rebuilt by the Type setter and filled by CheckSector.
    ''' </summary>
    Private ListToCheck As List(Of KDistance)()

#End Region
End Class
End Namespace
