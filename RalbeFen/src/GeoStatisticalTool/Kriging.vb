Imports System.ComponentModel

Namespace GeoStatisticalTool
Public Enum KrigingType
    OrdinaryKriging
End Enum

''' <summary>
''' Parameters of an interpolator; the interpolators here have none to hand over.
''' </summary>
Public Class ParameterInterpolator
End Class

Public Interface IInterpolator
    ''' <summary>
    ''' (0) is the value at x, y; kriging adds its variance in (1). A sample lying on x, y is used
    ''' only when include is True.
    ''' </summary>
    Function Interpolate(ByVal x As Double, ByVal y As Double, ByVal include As Boolean) As Double()
    Function CrossValidation() As Double()
End Interface

Public Interface IKriging
    Inherits IInterpolator
    Function GetDataSource() As DataSourceInterpolators
    Function GetSearch() As SearchData
    Sub SetKrigingModel(ByVal model As IKrigingModel)
    Function GetMaxValuesZ() As Double()
    Function Surface(ByVal inExtents As Extents, ByVal cellSize As Double, ByVal resampleSize As Double, ByVal projection As String, ByVal noDataValue As Double, ByVal outGridPath As String, Optional ByVal bw As BackgroundWorker = Nothing) As GK_RasterLayer
End Interface

''' <summary>
''' The sample points of a layer: the first vertex of each object with the value of column
''' idField, their extent (min X, min Y, max X, max Y), the Z range (min, max) and a quadtree.
''' </summary>
Public Class DataSourceInterpolators
    Protected npoints As Integer
    Protected extentZ As Double() = {0, 0}
    Protected m_extent As Double() = {0, 0, 0, 0}
    Protected m_kpoints As New List(Of Kpoint)
    Protected m_quadTree As QuadTree
    Protected m_layer As GK_DrawingLayer

    Public Sub New(ByVal shapeLayer As GK_DrawingLayer, ByVal idField As Integer)
        m_layer = shapeLayer
        Dim minX As Double = Double.MaxValue, minY As Double = Double.MaxValue
        Dim maxX As Double = Double.MinValue, maxY As Double = Double.MinValue
        Dim minZ As Double = Double.MaxValue, maxZ As Double = Double.MinValue
        For i As Integer = 0 To shapeLayer.Count - 1
            Dim obj As GK_DrawingObject = shapeLayer(i)
            If obj.Vertices Is Nothing OrElse obj.Vertices.Length = 0 Then Continue For
            Dim v As Object = shapeLayer.LayerDataTable.Rows(i).Item(idField)
            If IsDBNull(v) OrElse Not IsNumeric(v) Then Continue For
            Dim k As New Kpoint(obj.Vertices(0).X, obj.Vertices(0).Y, Convert.ToDouble(v), i)
            m_kpoints.Add(k)
            minX = Math.Min(minX, k.X) : maxX = Math.Max(maxX, k.X)
            minY = Math.Min(minY, k.Y) : maxY = Math.Max(maxY, k.Y)
            minZ = Math.Min(minZ, k.Z) : maxZ = Math.Max(maxZ, k.Z)
        Next
        npoints = m_kpoints.Count
        If npoints > 0 Then
            m_extent = {minX, minY, maxX, maxY}
            extentZ = {minZ, maxZ}
        End If
        m_quadTree = New QuadTree(m_extent(0), m_extent(1), m_extent(2), m_extent(3))
        For Each k As Kpoint In m_kpoints
            m_quadTree.Insert(k)
        Next
    End Sub

    Public ReadOnly Property Kpoints() As List(Of Kpoint)
        Get
            Return m_kpoints
        End Get
    End Property

    Public ReadOnly Property Extent() As Double()
        Get
            Return m_extent
        End Get
    End Property

    Public ReadOnly Property Layer() As GK_DrawingLayer
        Get
            Return m_layer
        End Get
    End Property
End Class

''' <summary>
''' Ordinary kriging of the layer's "Used" column with the semivariogram model set by
''' SetKrigingModel and the neighbours SearchData picks.
''' </summary>
Public Class Kriging
    Inherits AbstractInterpolator
    Implements IKriging

    Private m_model As IKrigingModel = New ModelSpherical
    Private m_search As SearchData
    Private m_type As KrigingType

    Public Sub New(ByVal shapeLayer As GK_DrawingLayer, ByVal type As KrigingType)
        MyBase.New(shapeLayer, shapeLayer.LayerDataTable.Columns.IndexOf("Used"))
        m_type = type
        method = "Ordinary Kriging"
        m_search = New SearchData(m_kpoints, m_quadTree, m_extent)
    End Sub

    Public Function GetDataSource() As DataSourceInterpolators Implements IKriging.GetDataSource
        Return Me
    End Function

    Public Function GetSearch() As SearchData Implements IKriging.GetSearch
        Return m_search
    End Function

    Public Sub SetKrigingModel(ByVal model As IKrigingModel) Implements IKriging.SetKrigingModel
        m_model = model
    End Sub

    Private Function GetMaxValuesZK() As Double() Implements IKriging.GetMaxValuesZ
        Return GetMaxValuesZ()
    End Function

    Private Function SurfaceK(ByVal inExtents As Extents, ByVal cellSize As Double, ByVal resampleSize As Double, ByVal projection As String, ByVal noDataValue As Double, ByVal outGridPath As String, Optional ByVal bw As BackgroundWorker = Nothing) As GK_RasterLayer Implements IKriging.Surface
        Return Surface(inExtents, cellSize, resampleSize, projection, noDataValue, outGridPath, bw)
    End Function

    ''' <summary>
    ''' Solves the ordinary kriging system in semivariances, with the Lagrange row that makes the
    ''' weights sum to 1. Returns the estimate and the kriging variance; with no neighbours both
    ''' are NaN, and a singular system gives the neighbours' mean and a NaN variance.
    ''' </summary>
    Public Overrides Function Interpolate(ByVal x As Double, ByVal y As Double, ByVal include As Boolean) As Double() Implements IInterpolator.Interpolate
        Dim center As New Kpoint(x, y)
        Dim pts As List(Of Kpoint) = m_search.SearchPoints(center, include)
        Dim n As Integer = pts.Count
        If n = 0 Then Return {Double.NaN, Double.NaN}
        Dim a(n, n) As Double
        Dim b(n) As Double
        For i As Integer = 0 To n - 1
            For j As Integer = i + 1 To n - 1
                Dim g As Double = m_model.GetValue(pts(i).Distance(pts(j)))
                a(i, j) = g
                a(j, i) = g
            Next
            a(i, n) = 1
            a(n, i) = 1
            b(i) = m_model.GetValue(pts(i).Distance(center))
        Next
        b(n) = 1
        Dim rhs As Double() = CType(b.Clone, Double())
        Dim w As Double() = Solve(a, rhs)
        If w Is Nothing Then
            Dim mean As Double = 0
            For Each p As Kpoint In pts
                mean += p.Z
            Next
            Return {mean / n, Double.NaN}
        End If
        Dim est As Double = 0, var As Double = w(n)
        For i As Integer = 0 To n - 1
            est += w(i) * pts(i).Z
            var += w(i) * b(i)
        Next
        Return {est, var}
    End Function

    ''' <summary>
    ''' Gaussian elimination with partial pivoting; Nothing when the matrix is singular.
    ''' </summary>
    Private Shared Function Solve(ByVal a As Double(,), ByVal b As Double()) As Double()
        Dim n As Integer = b.Length
        For c As Integer = 0 To n - 1
            Dim piv As Integer = c
            For r As Integer = c + 1 To n - 1
                If Math.Abs(a(r, c)) > Math.Abs(a(piv, c)) Then piv = r
            Next
            If Math.Abs(a(piv, c)) < 0.000000000001 Then Return Nothing
            If piv <> c Then
                For k As Integer = 0 To n - 1
                    Dim t As Double = a(c, k) : a(c, k) = a(piv, k) : a(piv, k) = t
                Next
                Dim tb As Double = b(c) : b(c) = b(piv) : b(piv) = tb
            End If
            For r As Integer = c + 1 To n - 1
                Dim f As Double = a(r, c) / a(c, c)
                If f = 0 Then Continue For
                For k As Integer = c To n - 1
                    a(r, k) -= f * a(c, k)
                Next
                b(r) -= f * b(c)
            Next
        Next
        Dim x(n - 1) As Double
        For r As Integer = n - 1 To 0 Step -1
            Dim s As Double = b(r)
            For k As Integer = r + 1 To n - 1
                s -= a(r, k) * x(k)
            Next
            x(r) = s / a(r, r)
        Next
        Return x
    End Function

    ''' <summary>
    ''' Leave-one-out: each point is kriged from the others. Returns the RMS error, mean error,
    ''' mean kriging standard error, mean standardized error and RMS standardized error.
    ''' </summary>
    Public Overrides Function CrossValidation() As Double() Implements IInterpolator.CrossValidation
        Dim sumE, sumE2, sumStd, sumSE, sumSE2 As Double
        Dim cnt, cntS As Integer
        For Each p As Kpoint In m_kpoints
            Dim r As Double() = Interpolate(p.X, p.Y, False)
            If Double.IsNaN(r(0)) Then Continue For
            Dim e As Double = r(0) - p.Z
            sumE += e
            sumE2 += e * e
            cnt += 1
            If Not Double.IsNaN(r(1)) AndAlso r(1) > 0 Then
                Dim sd As Double = Math.Sqrt(r(1))
                sumStd += sd
                sumSE += e / sd
                sumSE2 += (e / sd) ^ 2
                cntS += 1
            End If
        Next
        If cnt = 0 Then Return {0, 0, 0, 0, 0}
        Return {Math.Sqrt(sumE2 / cnt), sumE / cnt, If(cntS = 0, 0, sumStd / cntS), If(cntS = 0, 0, sumSE / cntS), If(cntS = 0, 0, Math.Sqrt(sumSE2 / cntS))}
    End Function
End Class

''' <summary>
''' First-order trend surface z = a + b·x + c·y fitted by least squares to the layer's column.
''' </summary>
Public Class Trend
    Inherits AbstractInterpolator

    Private m_coef As Double() = {0, 0, 0}

    Public Sub New(ByVal shapeLayer As GK_DrawingLayer, ByVal idField As Integer)
        MyBase.New(shapeLayer, idField)
        method = "Trend"
        ' Normal equations in coordinates taken from the extent's corner, which keeps them well
        ' conditioned for UTM values.
        Dim m(2, 2) As Double, r(2) As Double
        For Each p As Kpoint In m_kpoints
            Dim v As Double() = {1, p.X - m_extent(0), p.Y - m_extent(1)}
            For i As Integer = 0 To 2
                For j As Integer = 0 To 2
                    m(i, j) += v(i) * v(j)
                Next
                r(i) += v(i) * p.Z
            Next
        Next
        Dim det As Double = Det3(m)
        If Math.Abs(det) < 0.000000000001 Then
            If npoints > 0 Then m_coef(0) = r(0) / npoints
            Return
        End If
        For k As Integer = 0 To 2
            Dim mk(2, 2) As Double
            For i As Integer = 0 To 2
                For j As Integer = 0 To 2
                    mk(i, j) = If(j = k, r(i), m(i, j))
                Next
            Next
            m_coef(k) = Det3(mk) / det
        Next
    End Sub

    Private Shared Function Det3(ByVal m As Double(,)) As Double
        Return m(0, 0) * (m(1, 1) * m(2, 2) - m(1, 2) * m(2, 1)) - m(0, 1) * (m(1, 0) * m(2, 2) - m(1, 2) * m(2, 0)) + m(0, 2) * (m(1, 0) * m(2, 1) - m(1, 1) * m(2, 0))
    End Function

    Public Overrides Function Interpolate(ByVal x As Double, ByVal y As Double, ByVal include As Boolean) As Double()
        Return {m_coef(0) + m_coef(1) * (x - m_extent(0)) + m_coef(2) * (y - m_extent(1))}
    End Function

    ''' <summary>
    ''' RMS and mean of the residuals of the fitted plane.
    ''' </summary>
    Public Overrides Function CrossValidation() As Double()
        Dim sumE, sumE2 As Double
        For Each p As Kpoint In m_kpoints
            Dim e As Double = Interpolate(p.X, p.Y, True)(0) - p.Z
            sumE += e
            sumE2 += e * e
        Next
        If npoints = 0 Then Return {0, 0, 0, 0, 0}
        Return {Math.Sqrt(sumE2 / npoints), sumE / npoints, 0, 0, 0}
    End Function
End Class
End Namespace
