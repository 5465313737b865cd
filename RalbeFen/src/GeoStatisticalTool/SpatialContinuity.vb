Namespace GeoStatisticalTool
''' <summary>
''' An experimental semivariogram: mean lag distance, semivariance and pair count of each lag
''' that holds pairs.
''' </summary>
Public Interface ISpatialContinuityData
    Function GetDistancesValues() As Double()
    Function GetSemivariancesValues() As Double()
    Function GetPairCounts() As Double()
    Function GetDistanceStatistic() As Stat
End Interface

''' <summary>
''' Lag settings: the width of a lag, how many lags, and how far from a lag's centre a pair may lie.
''' </summary>
<Serializable()>
Public Class LagValues
    Public lagSize As Double
    Public numberOfLags As Integer
    Public tolerance As Double
End Class

''' <summary>
''' The omnidirectional semivariogram of the data source's points. Lag k is centred on
''' (k + 0.5)·LagSize; a pair counts in it when its distance lies within the tolerance of that
''' centre. The semivariance of a lag is the sum of (zi - zj)² over its pairs divided by twice the
''' pair count.
''' </summary>
Public Class SpatialContinuity
    Implements ISpatialContinuityData

    Private m_points As List(Of Kpoint)
    Private m_lag As New LagValues
    Private m_distances As Double() = {}
    Private m_semivariances As Double() = {}
    Private m_counts As Double() = {}

    Public Event ChangedLagParameter As EventHandler

    ''' <summary>
    ''' Starts with 12 lags covering half the diagonal of the points' extent, tolerance half a lag.
    ''' </summary>
    Public Sub New(ByVal dataSource As DataSourceInterpolators)
        m_points = dataSource.Kpoints
        Dim ext As Double() = dataSource.Extent
        Dim diag As Double = Math.Sqrt((ext(2) - ext(0)) ^ 2 + (ext(3) - ext(1)) ^ 2)
        m_lag.numberOfLags = 12
        m_lag.lagSize = If(diag > 0, diag / 2 / m_lag.numberOfLags, 1)
        m_lag.tolerance = m_lag.lagSize / 2
        Calculate()
    End Sub

    Public ReadOnly Property Points() As List(Of Kpoint)
        Get
            Return m_points
        End Get
    End Property

    Public ReadOnly Property NumberOfLags() As Integer
        Get
            Return m_lag.numberOfLags
        End Get
    End Property

    Public ReadOnly Property LagSize() As Double
        Get
            Return m_lag.lagSize
        End Get
    End Property

    Public ReadOnly Property LagValue() As LagValues
        Get
            Return m_lag
        End Get
    End Property

    ''' <summary>
    ''' New lag settings: recomputes the semivariogram and raises ChangedLagParameter.
    ''' </summary>
    Public Sub SetLagParameters(ByVal numberOfLags As Integer, ByVal lagSize As Double, ByVal tolerance As Double)
        m_lag.numberOfLags = numberOfLags
        m_lag.lagSize = lagSize
        m_lag.tolerance = tolerance
        Calculate()
        RaiseEvent ChangedLagParameter(Me, EventArgs.Empty)
    End Sub

    Private Sub Calculate()
        Semivariogram(m_points, m_lag, Double.NaN, 0, m_distances, m_semivariances, m_counts)
    End Sub

    ''' <summary>
    ''' Bins every pair of points by lag. With an azimuth (degrees from north) only pairs whose
    ''' direction lies within angleTolerance of it, either way, are taken.
    ''' </summary>
    Friend Shared Sub Semivariogram(ByVal points As List(Of Kpoint), ByVal lag As LagValues, ByVal azimuth As Double, ByVal angleTolerance As Double, ByRef distances As Double(), ByRef semivariances As Double(), ByRef counts As Double())
        Dim n As Integer = lag.numberOfLags
        Dim sumD(n - 1) As Double, sumG(n - 1) As Double, cnt(n - 1) As Double
        Dim maxDist As Double = n * lag.lagSize
        For i As Integer = 0 To points.Count - 2
            Dim pi As Kpoint = points(i)
            For j As Integer = i + 1 To points.Count - 1
                Dim pj As Kpoint = points(j)
                Dim dx As Double = pj.X - pi.X
                Dim dy As Double = pj.Y - pi.Y
                Dim d As Double = Math.Sqrt(dx * dx + dy * dy)
                If d > maxDist OrElse d = 0 Then Continue For
                Dim k As Integer = CInt(Math.Floor(d / lag.lagSize))
                If k >= n Then k = n - 1
                If Math.Abs(d - (k + 0.5) * lag.lagSize) > lag.tolerance Then Continue For
                If Not Double.IsNaN(azimuth) Then
                    Dim dir As Double = Math.Atan2(dx, dy) * 180 / Math.PI
                    Dim diff As Double = Math.Abs(((dir - azimuth) Mod 180 + 180) Mod 180)
                    If Math.Min(diff, 180 - diff) > angleTolerance Then Continue For
                End If
                sumD(k) += d
                sumG(k) += (pi.Z - pj.Z) ^ 2
                cnt(k) += 1
            Next
        Next
        Dim dl As New List(Of Double), gl As New List(Of Double), cl As New List(Of Double)
        For k As Integer = 0 To n - 1
            If cnt(k) > 0 Then
                dl.Add(sumD(k) / cnt(k))
                gl.Add(sumG(k) / (2 * cnt(k)))
                cl.Add(cnt(k))
            End If
        Next
        distances = dl.ToArray
        semivariances = gl.ToArray
        counts = cl.ToArray
    End Sub

    Public Function GetDistancesValues() As Double() Implements ISpatialContinuityData.GetDistancesValues
        Return m_distances
    End Function

    Public Function GetSemivariancesValues() As Double() Implements ISpatialContinuityData.GetSemivariancesValues
        Return m_semivariances
    End Function

    Public Function GetPairCounts() As Double() Implements ISpatialContinuityData.GetPairCounts
        Return m_counts
    End Function

    Public Function GetDistanceStatistic() As Stat Implements ISpatialContinuityData.GetDistanceStatistic
        Dim st As New Stat(False)
        For Each d As Double In m_distances
            st += New Stat(d)
        Next
        Return st
    End Function
End Class

''' <summary>
''' The directional semivariogram along Azimuth (degrees from north) within AngleTolerance,
''' on the lags of its SpatialContinuity.
''' </summary>
Public Class AnisotropyValues
    Implements ISpatialContinuityData, ICloneable

    Private m_spatial As SpatialContinuity
    Private m_azimuth As Double = 0
    Private m_angleTolerance As Double = 22.5
    Private m_distances As Double() = {}
    Private m_semivariances As Double() = {}
    Private m_counts As Double() = {}

    Public Event ChangedAnisotropyParameter As EventHandler

    Public Sub New(ByVal spatial As SpatialContinuity)
        m_spatial = spatial
        Calculate()
    End Sub

    Public Property Azimuth() As Double
        Get
            Return m_azimuth
        End Get
        Set(ByVal value As Double)
            m_azimuth = value
            Calculate()
        End Set
    End Property

    Public Property AngleTolerance() As Double
        Get
            Return m_angleTolerance
        End Get
        Set(ByVal value As Double)
            m_angleTolerance = value
            Calculate()
        End Set
    End Property

    ''' <summary>
    ''' New direction and tolerance: recomputes and raises ChangedAnisotropyParameter.
    ''' </summary>
    Public Sub SetAnisotropy(ByVal azimuth As Double, ByVal angleTolerance As Double)
        m_azimuth = azimuth
        m_angleTolerance = angleTolerance
        Calculate()
        RaiseEvent ChangedAnisotropyParameter(Me, EventArgs.Empty)
    End Sub

    Private Sub Calculate()
        SpatialContinuity.Semivariogram(m_spatial.Points, m_spatial.LagValue, m_azimuth, m_angleTolerance, m_distances, m_semivariances, m_counts)
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim a As New AnisotropyValues(m_spatial)
        a.m_azimuth = m_azimuth
        a.m_angleTolerance = m_angleTolerance
        a.Calculate()
        Return a
    End Function

    Public Function GetDistancesValues() As Double() Implements ISpatialContinuityData.GetDistancesValues
        Return m_distances
    End Function

    Public Function GetSemivariancesValues() As Double() Implements ISpatialContinuityData.GetSemivariancesValues
        Return m_semivariances
    End Function

    Public Function GetPairCounts() As Double() Implements ISpatialContinuityData.GetPairCounts
        Return m_counts
    End Function

    Public Function GetDistanceStatistic() As Stat Implements ISpatialContinuityData.GetDistanceStatistic
        Dim st As New Stat(False)
        For Each d As Double In m_distances
            st += New Stat(d)
        Next
        Return st
    End Function
End Class
End Namespace
