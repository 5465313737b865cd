''' <summary>
''' Accumulates statistics for values grouped by display colour, recolours drawing objects by those
''' groups, and carries a small k-means clustering toolkit nested inside Stats. AddData routes each
''' non-zero value both to the ThemeRange with the same colour and to a layer-wide Stats. ApplyTheme
''' then paints each drawing object whose Value falls within a range's gathered minimum and maximum.
''' Stats keeps a running count, area, sums and extremes, and setting IgnoreZeros is what seeds the
''' extremes, so it must come before the first AddValue. KMeansVB seeds clusters from random rows
''' and repeats nearest-mean passes until no cluster mean moves.
''' </summary>
<Serializable()> _
Public Class ThematicRanges

    ''' <summary>
    ''' Created on the first AddData call, so ApplyTheme and CoeffiecentOfVariation need at least
    ''' one AddData call before them.
    ''' </summary>
    Public Ranges As List(Of ThemeRange)
    Public LayerStats As Stats

    Public Sub AddData(ByVal ThemeColor As System.Drawing.Color, ByVal DataVal As Double, ByVal ItemArea As Double, Optional ByVal ItemCount As Integer = 1)
        If Ranges Is Nothing Then
            Ranges = New List(Of ThemeRange)
        End If
        If LayerStats Is Nothing Then
            LayerStats = New Stats
            ' Setting IgnoreZeros also resets the min and max sentinels. Without that, a fresh
            ' Stats starts both at 0, and the minimum of positive values would stay 0.
            LayerStats.IgnoreZeros = True
        End If
        If DataVal <> 0 Then 'no need to add values that are zeros
            'Find the Thematic Range
            Dim RangeIndex, i As Integer
            Dim FoundItem As Boolean = False
            'Look through the ranges until we find a match or run out of labels
            For Each ItemRange As ThemeRange In Ranges
                ' Colours are compared in their integer form; i counts the ranges passed before
                ' the match.
                If ItemRange.ThemeColor = WinAPI.ColorToInteger(ThemeColor) Then
                    RangeIndex = i
                    FoundItem = True
                    Exit For
                Else
                    i += 1
                End If
            Next
            If Not FoundItem Then 'create a new item if it hasn't been found yet
                Dim NewRange As New ThemeRange
                NewRange.RangeStats = New Stats
                ' Setting this also seeds the min and max sentinels for the new range.
                NewRange.RangeStats.IgnoreZeros = False 'because we check for DataVal <> 0 above
                NewRange.ThemeColor = WinAPI.ColorToInteger(ThemeColor)
                Ranges.Add(NewRange)
                RangeIndex = Ranges.Count - 1
            End If
            'Add values
            With Ranges.Item(RangeIndex)
                ' The value is added ItemCount times, each time with the full ItemArea, so
                ' ItemCount 3 and area 2 add 3 to the count and 6 to the area. An ItemCount of 0
                ' or below still adds the value once.
                If ItemCount > 1 Then
                    For i = 1 To ItemCount
                        .RangeStats.AddValue(DataVal, ItemArea)
                        LayerStats.AddValue(DataVal, ItemArea)
                    Next
                Else
                    .RangeStats.AddValue(DataVal, ItemArea)
                    LayerStats.AddValue(DataVal, ItemArea)
                End If
            End With
        End If
    End Sub
    Public Sub ApplyTheme(ByVal DrawLayer As GK_DrawingLayer)
        Dim FillColor As System.Drawing.Color
        Dim MinVal, MaxVal As Double
        'Loop through the ranges
        For Each ThemeRange As ThemeRange In Ranges
            FillColor = WinAPI.IntegerToColor(ThemeRange.ThemeColor)
            MinVal = ThemeRange.RangeStats.MinimumValue
            MaxVal = ThemeRange.RangeStats.MaximumValue
            'loop through all the entities in the drawing layer
            For Each item As GK_DrawingObject In DrawLayer
                ' The upper bound is exclusive, so an object equal to a range's maximum is not
                ' painted by that range. Ranges are visited in list order, and a later match
                ' overwrites an earlier colour.
                If item.Value >= MinVal AndAlso item.Value < MaxVal Then
                    item.LineColor = FillColor
                    item.FillColor = FillColor
                End If
            Next
        Next
    End Sub

    Public Function CoeffiecentOfVariation() As Double
        Dim SumDataVals As Double
        Dim SumArea As Double
        'Loop through the ranges
        For Each ThemeRange As ThemeRange In Ranges
            ' Area-weighted mean of the ranges' coefficients: CV 10 over area 1 and CV 40 over
            ' area 3 give (10 + 120) / 4 = 32.5. With no ranges or zero total area, the result is
            ' 0 / 0, which is NaN.
            SumDataVals += ThemeRange.RangeStats.CoeffiecentOfVariation * ThemeRange.RangeStats.Area
            SumArea += ThemeRange.RangeStats.Area
        Next
        Return SumDataVals / SumArea
    End Function

End Class
<Serializable()> _
Partial Public Class ThemeRange
    Implements System.Collections.IComparer

    Public ThemeColor As Integer 'rgb color value
    Public RangeStats As Stats

    Public Function DotNetColor() As System.Drawing.Color
        Return WinAPI.IntegerToColor(ThemeColor)
    End Function

    'Orders ranges by their lowest value
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        ' Lets an array or ArrayList sort ThemeRange objects through this IComparer. Both
        ' arguments must be ThemeRange, or CType throws InvalidCastException.
        Return CType(x, ThemeRange).RangeStats.MinimumValue.CompareTo(CType(y, ThemeRange).RangeStats.MinimumValue)
    End Function
End Class
<Serializable()> Public Class Stats

    Private mArea As Double, mCount As Long, mSumX, mSumX2, mMaxVal, mMinVal, mWeightedAverageSum As Double
    Private mIgnoreZeros As Boolean

    Property IgnoreZeros() As Boolean
        Get
            Return mIgnoreZeros
        End Get
        Set(ByVal value As Boolean)
            ' The minimum starts at Double.MaxValue and the maximum at Double.MinValue, so the
            ' first AddValue replaces both. This reset also discards any extremes already
            ' gathered.
            mMaxVal = Double.MinValue
            mMinVal = Double.MaxValue
            mIgnoreZeros = value
        End Set
    End Property
    Public Sub AddValue(ByVal Value As Double, ByVal WeightingArea As Double)
        ' Zeros are skipped only when IgnoreZeros is set; any other value updates every running
        ' total.
        If Value <> 0 Or mIgnoreZeros = False Then
            mCount += 1
            mArea += WeightingArea
            mSumX += Value
            mSumX2 += Math.Pow(Value, 2)
            mWeightedAverageSum += Value * WeightingArea
            mMaxVal = Math.Max(mMaxVal, Value)
            mMinVal = Math.Min(mMinVal, Value)
        End If
    End Sub
    ReadOnly Property Area() As Double
        Get
            Return mArea
        End Get
    End Property
    Public Function Sum() As Double
        If mCount > 0 Then
            Return mSumX
        Else
            Return 0
        End If
    End Function
    Public Function WeightedAverage() As Double
        ' Σ(value × area) / Σarea: 10 over area 1 and 20 over area 3 give 70 / 4 = 17.5. With zero
        ' total area the result is NaN or an infinity.
        Return mWeightedAverageSum / mArea
    End Function
    Public Function StdDev() As Double
        ' Sample standard deviation from the running sums: 2, 4 and 6 give (3 × 56 − 144) / (3 ×
        ' 2) = 4, so the result is 2. With a single value both parts are 0, and the result is NaN.
        Return Math.Sqrt((mCount * mSumX2 - mSumX * mSumX) / (mCount * (mCount - 1)))
    End Function
    Public Function Mean() As Double
        Return (mSumX / Convert.ToDouble(mCount))
    End Function
    Public Function CoeffiecentOfVariation() As Double
        ' Expressed as a percentage of the mean, so 2, 4 and 6 give 100 × 2 / 4 = 50.
        Return (100 * (StdDev() / Mean()))
    End Function
    ''' <summary>
    ''' The setters overwrite the tracked extreme directly, and later AddValue calls compare against
    ''' the new value.
    ''' </summary>
    Public Property MinimumValue() As Double
        Set(ByVal value As Double)
            mMinVal = value
        End Set
        Get
            Return mMinVal
        End Get
    End Property
    Public Property MaximumValue() As Double
        Set(ByVal value As Double)
            mMaxVal = value
        End Set
        Get
            Return mMaxVal
        End Get
    End Property
    Public Function WeightedTotal() As Double
        Return mWeightedAverageSum
    End Function

    Partial Public Class KMeansVB

        Public Shared Function EuclideanDistance(ByVal X() As Double, ByVal Y() As Double) As Double
            Dim result As Double
            Dim n As Integer = 0
            Dim Dist As Double = 0
            ' If either array is Nothing the result is 0 rather than an error, while arrays of
            ' unequal length throw. For example, (0, 0) and (3, 4) are 5 apart.
            If (X IsNot Nothing) And (Y IsNot Nothing) Then
                If Not X.GetUpperBound(0) = Y.GetUpperBound(0) Then
                    Throw New ArgumentException( _
                               "the number of elements in X must match the number of elements in Y")
                End If
                n = X.Length
                For i As Integer = 0 To n - 1
                    Dist += Math.Pow(Math.Abs(X(i) - Y(i)), 2)
                Next
                result = System.Math.Sqrt(Dist)
            Else
                result = 0
            End If

            Return result
        End Function

        Public Function ManhattanDistance(ByVal X() As Double, ByVal Y() As Double) As Double
            Dim n As Integer = 0
            Dim dist As Double = 0
            ' Both arrays must be non-null here; (0, 0) and (3, 4) are 7 apart.
            If Not X.GetUpperBound(0) = Y.GetUpperBound(0) Then
                Throw New ArgumentException( _
                           "the number of elements in X must match the number of elements in Y")
            End If
            n = X.Length
            For i As Integer = 0 To n - 1
                dist += Math.Abs(X(i) - Y(i))
            Next
            Return dist
        End Function

        Public Function ClusterMean(ByVal cluster As Double()()) As Double()
            ' Computes column means over all rows. The cluster must hold at least one row, and the
            ' first row's length sets the number of columns.
            Dim npoints As Integer = cluster.Length
            Dim nvalues As Integer = cluster(0).Length
            Dim sums As Double() = New Double(nvalues - 1) {}
            Dim means As Double() = New Double(nvalues - 1) {}

            For i As Integer = 0 To nvalues - 1
                For j As Integer = 0 To npoints - 1
                    sums(i) = sums(i) + cluster(j)(i)
                Next
                means(i) = sums(i) / npoints
            Next

            Return means
        End Function

        ''' <param name="clusterCount">number of clusters to expect </param>
        ''' <param name="data">data to be clustered in 2 dimensional array format</param>
        ''' <returns>collection of clusters</returns>
        Public Shared Function ClusterDataSet(ByVal clusterCount As Integer, ByVal data As Double(,)) As ClusterCollection
            Dim i As Integer = 0
            'number of records
            Dim rows As Integer = data.GetUpperBound(0) + 1
            Dim cols As Integer = data.GetUpperBound(1) + 1
            Dim clusterSumCount As Integer = 0
            Dim count As Integer = 0
            Dim randomGen As New Random
            Dim clusterInfo As Cluster = Nothing
            Dim clusterAssignments As ClusterCollection
            Dim clusters As New ClusterCollection
            Dim clusterIndexList As New ArrayList(clusterCount)

            ' Draws distinct random row indexes until there are clusterCount single-row seed
            ' clusters, with Random.Next's upper bound exclusive. clusterCount must not exceed the
            ' row count, or the drawing never finishes. The Random is unseeded, so the seeds
            ' differ between runs.
            While clusterIndexList.Count < clusterCount
                'get a random number from the range 
                i = randomGen.Next(0, rows)
                'if the number has not already been added
                If Not clusterIndexList.Contains(i) Then
                    clusterInfo = New Cluster
                    clusterIndexList.Add(i)
                    Dim rowValues As Double() = New Double(cols - 1) {}
                    'assign the row values to the newly created array 
                    For j As Integer = 0 To cols - 1
                        rowValues.SetValue(data(i, j), j)
                    Next
                    'add the array to the cluster
                    clusterInfo.Add(rowValues)
                    clusters.Add(clusterInfo)
                End If
            End While
            'compare the clusters until they do not change 
            'each record is compared to each cluster 
            While clusterSumCount <> clusters.Count
                clusterSumCount = 0
                clusterAssignments = KMeansVB.ClusterDataSet(clusters, data)
                For j As Integer = 0 To clusters.Count - 1
                    If EuclideanDistance(clusterAssignments(j).ClusterMean, clusters(j).ClusterMean) = 0 Then clusterSumCount += 1
                Next
                count += 1
                'a clustre has been created and the values have not changed, but records 
                'may have moved to other clusters
                clusters = clusterAssignments
            End While

            Return clusters

        End Function

        ''' <summary>
        ''' One k-means pass: each record joins the cluster whose mean is nearest; clusters that are
        ''' empty take no records. Returns the new clusters in the same order.
        ''' </summary>
        Public Shared Function ClusterDataSet(ByVal clusters As ClusterCollection, ByVal data As Double(,)) As ClusterCollection
            Dim rows As Integer = data.GetUpperBound(0) + 1
            Dim cols As Integer = data.GetUpperBound(1) + 1
            Dim newClusters As New ClusterCollection
            Dim means(clusters.Count - 1)() As Double
            For c As Integer = 0 To clusters.Count - 1
                newClusters.Add(New Cluster)
                means(c) = clusters(c).ClusterMean
                ' ClusterMean returns the cluster's own buffer, which every read rewrites in
                ' place, so a copy freezes the mean used for this pass.
                If means(c) IsNot Nothing Then means(c) = CType(means(c).Clone, Double())
            Next
            For i As Integer = 0 To rows - 1
                Dim rowValues As Double() = New Double(cols - 1) {}
                For j As Integer = 0 To cols - 1
                    rowValues(j) = data(i, j)
                Next
                Dim nearest As Integer = -1
                Dim nearestDist As Double = Double.MaxValue
                For c As Integer = 0 To clusters.Count - 1
                    If means(c) IsNot Nothing Then
                        Dim dist As Double = EuclideanDistance(rowValues, means(c))
                        ' Because the test is strict, ties go to the lowest cluster index. A row
                        ' with no non-empty cluster to join is dropped.
                        If dist < nearestDist Then nearestDist = dist : nearest = c
                    End If
                Next
                If nearest >= 0 Then newClusters(nearest).Add(rowValues)
            Next
            Return newClusters
        End Function

        ''' <summary>
        ''' function to convert a data table to a two dimensional array
        ''' we assume that the data in the cells can be converted to doubles
        ''' </summary>
        ''' <param name="table">data table to turned into a 2 dimensional array of doubles</param>
        ''' <returns>the table array holding the database values converted to double</returns>
        Public Shared Function ConvertDataTableToArray(ByVal table As DataTable) As Double(,)
            Dim rows As Integer = table.Rows.Count
            Dim cols As Integer = table.Columns.Count
            Dim dbl As Double = 0
            Dim array As Double(,) = New Double(rows - 1, cols - 1) {}
            For i As Integer = 0 To rows - 1
                Dim row As DataRow = table.Rows(i)
                For j As Integer = 0 To cols - 1
                    Try
                        ' Double.Parse uses the current culture. A DBNull cell becomes an empty
                        ' string and fails to parse, and any failure is rethrown as
                        ' InvalidCastException naming the zero-based row and column.
                        dbl = Double.Parse(row(j).ToString)
                    Catch ex As Exception
                        Throw New InvalidCastException("Invalid row at " + i.ToString + " and field " + j.ToString, ex)
                    End Try
                    array(i, j) = dbl
                Next
            Next
            Return array
        End Function

    End Class

    <Serializable()> Public Class Cluster
        Inherits System.Collections.CollectionBase
        ''' <summary>
        ''' Running per-column sum of all added records, sized by the first record.
        ''' </summary>
        Private _clusterSum() As Double
        Private _clusterMean() As Double

        Public ReadOnly Property ClusterSum() As Double()
            Get
                Return _clusterSum
            End Get
        End Property
        Public ReadOnly Property ClusterMean() As Double()
            Get
                Try
                    'calculate means for each dimension ie column
                    If List.Count > 0 Then
                        ' Recomputed on each read from the running sums, so sums (6, 9) over 3
                        ' records give (2, 3). An empty cluster, or any exception, gives Nothing.
                        For i As Integer = 0 To Me(0).GetLength(0) - 1
                            _clusterMean(i) = _clusterSum(i) / List.Count
                        Next
                        Return _clusterMean
                    Else
                        Return Nothing
                    End If
                Catch e As Exception
                    Return Nothing
                End Try
            End Get
        End Property

        Public Overridable Sub Add(ByVal data As Double())
            List.Add(data)
            'allocate memory on the first record creation
            If List.Count = 1 Then
                'create an array for the current cluster
                _clusterSum = New Double(data.Length - 1) {}
                _clusterMean = New Double(data.Length - 1) {}
            End If
            'sum the data for each dimension ie column
            For i As Integer = 0 To data.Length - 1
                _clusterSum(i) += data(i)
            Next
        End Sub

        Default Public Overridable ReadOnly Property Item(ByVal Index As Integer) As Double()
            Get
                ' An empty cluster returns Nothing for any index; otherwise an out-of-range index
                ' throws.
                If Me.Count > 0 Then
                    Return CType(List(Index), Double())
                Else
                    Return Nothing
                End If
            End Get
        End Property
    End Class

    <Serializable()> Public Class ClusterCollection
        Inherits System.Collections.CollectionBase

        ''' <summary>
        ''' Keeps clusters in insertion order, which ClusterDataSet relies on to pair each old
        ''' cluster with its new one by index.
        ''' </summary>
        Public Overridable Sub Add(ByVal cluster As Cluster)
            List.Add(cluster)
        End Sub

        Default Public Overridable ReadOnly Property Item(ByVal Index As Integer) As Cluster
            Get
                Return CType(List(Index), Cluster)
            End Get
        End Property

    End Class

End Class
