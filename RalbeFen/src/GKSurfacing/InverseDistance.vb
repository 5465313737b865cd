Namespace GKSurfacing

    ''' <summary>
    ''' Grids scattered x, y, z samples by inverse distance weighting: each cell centre takes the
    ''' weighted mean of its nearest samples, weights 1 / distance ^ power. A sample on a cell centre
    ''' gives its own value.
    ''' </summary>
    Public Class InverseDistance

        Public Event GridProgress(ByVal Process As String, ByVal Progress As Integer)

        Private Const Neighbours As Integer = 12

        Public Function GridDataInverseDistance(ByVal NewLayerName As String, ByVal NWX As Double, ByVal NWY As Double, _
                                                ByVal SEX As Double, ByVal SEY As Double, ByVal DesiredPixRes As Double, _
                                                ByVal xArray() As Double, ByVal yArray() As Double, ByVal zArray() As Double, _
                                                ByVal IDPower As Single, ByVal DataName As String, ByVal Units As String, _
                                                ByVal DecPoints As Integer) As GK_RasterLayer
            Dim Cols As Integer = Math.Max(1, CInt(Math.Ceiling((SEX - NWX) / DesiredPixRes)))
            Dim Rows As Integer = Math.Max(1, CInt(Math.Ceiling((NWY - SEY) / DesiredPixRes)))
            ' Values are indexed (column, row), with row 0 on the north edge, the same order
            ' BuildRasterLayer expects.
            Dim Vals(Cols - 1, Rows - 1) As Single
            ' Only the first N samples are used, N being the shortest of the three arrays, so
            ' extra entries in a longer array are ignored.
            Dim N As Integer = Math.Min(xArray.Length, Math.Min(yArray.Length, zArray.Length))

            ' Samples are put in square buckets holding about four samples each, and each cell
            ' searches rings of buckets outwards until its nearest samples are certain.
            Dim BucketSize As Double = Math.Max(DesiredPixRes, Math.Sqrt(Math.Abs((SEX - NWX) * (NWY - SEY)) / Math.Max(1, N / 4)))
            ' Buckets are keyed by integer bucket column and row counted from the NW corner. For
            ' example, a 100 x 100 extent with 400 samples and a pixel size of 1 gives a bucket
            ' size of sqrt(10000 / 100) = 10.
            Dim Buckets As New Dictionary(Of Long, List(Of Integer))
            For i As Integer = 0 To N - 1
                ' Row indices grow southwards. Samples outside the extent get negative or large
                ' indices and are still stored.
                Dim key As Long = BucketKey(CInt(Math.Floor((xArray(i) - NWX) / BucketSize)), CInt(Math.Floor((NWY - yArray(i)) / BucketSize)))
                If Not Buckets.ContainsKey(key) Then Buckets.Add(key, New List(Of Integer))
                Buckets(key).Add(i)
            Next
            ' The ring search stops at this ring even if fewer than Neighbours samples were found.
            ' The cell then uses whatever samples it gathered.
            Dim MaxRing As Integer = CInt(Math.Ceiling(Math.Max(SEX - NWX, NWY - SEY) / BucketSize)) + 2
            ' One list serves every cell and is cleared before each search. Key is the squared
            ' distance and Value is the sample index.
            Dim Nearest As New List(Of KeyValuePair(Of Double, Integer))

            For r As Integer = 0 To Rows - 1
                ' Cell values are taken at cell centres, half a pixel in from the cell's north and
                ' west edges.
                Dim cy As Double = NWY - (r + 0.5) * DesiredPixRes
                Dim by As Integer = CInt(Math.Floor((NWY - cy) / BucketSize))
                For c As Integer = 0 To Cols - 1
                    Dim cx As Double = NWX + (c + 0.5) * DesiredPixRes
                    Dim bx As Integer = CInt(Math.Floor((cx - NWX) / BucketSize))
                    Nearest.Clear()
                    For ring As Integer = 0 To MaxRing
                        For ix As Integer = bx - ring To bx + ring
                            For iy As Integer = by - ring To by + ring
                                ' Only buckets on the ring's border are visited, because inner
                                ' buckets were read on earlier rings. This way each sample is
                                ' added once per cell.
                                If Math.Abs(ix - bx) <> ring AndAlso Math.Abs(iy - by) <> ring Then Continue For
                                Dim bucket As List(Of Integer) = Nothing
                                If Buckets.TryGetValue(BucketKey(ix, iy), bucket) Then
                                    For Each i As Integer In bucket
                                        Nearest.Add(New KeyValuePair(Of Double, Integer)((xArray(i) - cx) ^ 2 + (yArray(i) - cy) ^ 2, i))
                                    Next
                                End If
                            Next
                        Next
                        ' Samples beyond this ring lie at least ring bucket widths away.
                        If Nearest.Count >= Neighbours Then
                            Nearest.Sort(Function(a, b) a.Key.CompareTo(b.Key))
                            ' With a bucket size of 10, if the 12th nearest sample is 15 away, the
                            ' search stops at ring 2 (limit 20) but not at ring 1 (limit 10).
                            If Math.Sqrt(Nearest(Neighbours - 1).Key) <= ring * BucketSize Then Exit For
                        End If
                    Next
                    ' This sort covers searches that ended at MaxRing with fewer than Neighbours
                    ' samples, which skipped the sort inside the loop.
                    Nearest.Sort(Function(a, b) a.Key.CompareTo(b.Key))
                    Vals(c, r) = Weighted(Nearest, zArray, IDPower)
                Next
                ' Progress is reported once per row, for example row index 49 of 200 rows gives
                ' 25.
                RaiseEvent GridProgress("Gridding " & DataName, CInt((r + 1) / Rows * 100))
            Next
            RaiseEvent GridProgress("", 0)

            Return SurfaceGrid.BuildRasterLayer(NewLayerName, NWX, NWY, DesiredPixRes, DesiredPixRes, Vals, Units, DecPoints)
        End Function

        Private Shared Function BucketKey(ByVal ix As Integer, ByVal iy As Integer) As Long
            ' ix fills the high 32 bits. iy is masked to the low 32 bits so a negative iy does not
            ' sign-extend over ix. For example, (1, -1) gives &H1FFFFFFFF.
            Return (CLng(ix) << 32) Xor (iy And &HFFFFFFFFL)
        End Function

        Private Shared Function Weighted(ByVal Nearest As List(Of KeyValuePair(Of Double, Integer)), ByVal z() As Double, ByVal Power As Single) As Single
            ' A cell with no samples found gets the null value.
            If Nearest.Count = 0 Then Return SingleNullVal
            Dim SumW As Double = 0, SumWZ As Double = 0
            For k As Integer = 0 To Math.Min(Neighbours, Nearest.Count) - 1
                ' Sorting puts a zero distance first, so a sample lying on the centre returns its
                ' z directly and the division by zero below never happens.
                If Nearest(k).Key = 0 Then Return CSng(z(Nearest(k).Value))
                ' Key is a squared distance, so its square root is the distance. For example,
                ' distance 2 with power 2 gives a weight of 0.25.
                Dim w As Double = 1 / Math.Pow(Math.Sqrt(Nearest(k).Key), Power)
                SumW += w
                SumWZ += w * z(Nearest(k).Value)
            Next
            Return CSng(SumWZ / SumW)
        End Function

    End Class

End Namespace
