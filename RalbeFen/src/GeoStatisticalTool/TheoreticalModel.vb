Namespace GeoStatisticalTool
''' <summary>
''' The model fitted to the experimental semivariogram of a SpatialContinuity (or AnisotropyValues).
''' Fitting is weighted least squares over the lags, weighted by the pair count of each lag: for
''' each trial range the nugget and sill are solved linearly, and the best range is kept.
''' </summary>
Public Class TheoreticalModel
    Implements ICloneable

    Private m_spatial As ISpatialContinuityData
    Private m_model As IKrigingModel

    Public Event ChangedKriginParameter As EventHandler

    Public Sub New(ByVal spatial As ISpatialContinuityData)
        m_spatial = spatial
    End Sub

    Public Property Spatial() As ISpatialContinuityData
        Get
            Return m_spatial
        End Get
        Set(ByVal value As ISpatialContinuityData)
            m_spatial = value
        End Set
    End Property

    ''' <summary>
    ''' Setting the model raises ChangedKriginParameter.
    ''' </summary>
    Public Property KrigingModel() As IKrigingModel
        Get
            Return m_model
        End Get
        Set(ByVal value As IKrigingModel)
            m_model = value
            RaiseEvent ChangedKriginParameter(Me, EventArgs.Empty)
        End Set
    End Property

    Public Shared Function SelectModel(ByVal type As Model) As IKrigingModel
        Select Case type
            Case Model.Circular
                Return New ModelCircular
            Case Model.Exponential
                Return New ModelExponential
            Case Model.Gaussian
                Return New ModelGaussian
            Case Model.Linear
                Return New ModelLineal
            Case Else
                Return New ModelSpherical
        End Select
    End Function

    ''' <summary>
    ''' The default: a spherical model with nugget, sill and range all fitted.
    ''' </summary>
    Public Function GetFunctionDefault() As IKrigingModel
        m_model = SelectModel(Model.Spherical)
        Fit(m_model, True, True, True)
        RaiseEvent ChangedKriginParameter(Me, EventArgs.Empty)
        Return m_model
    End Function

    ''' <summary>
    ''' A model of the given type with the given values, which becomes the current model.
    ''' </summary>
    Public Function GetFunction(ByVal type As Model, ByVal c1 As Double, ByVal range As Double, ByVal c0 As Double) As IKrigingModel
        Dim m As IKrigingModel = SelectModel(type)
        m.C1 = c1
        m.Range = range
        m.C0 = c0
        KrigingModel = m
        Return m
    End Function

    ''' <summary>
    ''' Fits the current model in place; the values whose flag is False stay as they are.
    ''' </summary>
    Public Sub FitValues(ByVal calSill As Boolean, ByVal calMajorRange As Boolean, ByVal calNugget As Boolean)
        If m_model Is Nothing Then m_model = SelectModel(Model.Spherical)
        Fit(m_model, calSill, calMajorRange, calNugget)
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim t As New TheoreticalModel(m_spatial)
        If m_model IsNot Nothing Then
            t.m_model = SelectModel(m_model.ModelType)
            t.m_model.C0 = m_model.C0
            t.m_model.C1 = m_model.C1
            t.m_model.Range = m_model.Range
        End If
        Return t
    End Function

    ''' <summary>
    ''' Fits model to the semivariogram of data. The range is searched over 200 steps up to 1.5
    ''' times the largest lag distance; nugget and sill come from a weighted linear fit and are
    ''' kept at zero or above.
    ''' </summary>
    Friend Shared Sub Fit(ByVal model As IKrigingModel, ByVal data As ISpatialContinuityData, ByVal calSill As Boolean, ByVal calRange As Boolean, ByVal calNugget As Boolean)
        Dim h As Double() = data.GetDistancesValues()
        Dim g As Double() = data.GetSemivariancesValues()
        Dim w As Double() = data.GetPairCounts()
        If h.Length = 0 Then Return
        Dim maxH As Double = h.Max()
        If maxH <= 0 Then Return

        Dim bestErr As Double = Double.MaxValue
        Dim bestRange As Double = model.Range, bestC0 As Double = model.C0, bestC1 As Double = model.C1
        Dim origC0 As Double = model.C0, origC1 As Double = model.C1
        Dim steps As Integer = If(calRange, 200, 1)
        For s As Integer = 1 To steps
            Dim range As Double = If(calRange, maxH * 1.5 * s / steps, model.Range)
            ' The shape of the model with nugget 0 and sill 1 at each lag distance.
            model.Range = range
            model.C0 = 0
            model.C1 = 1
            Dim f(h.Length - 1) As Double
            For i As Integer = 0 To h.Length - 1
                f(i) = model.GetValue(h(i))
            Next
            Dim c0 As Double = origC0, c1 As Double = origC1
            SolveNuggetSill(f, g, w, calNugget, calSill, c0, c1)
            Dim err As Double = 0
            For i As Integer = 0 To h.Length - 1
                Dim d As Double = g(i) - (c0 + c1 * f(i))
                err += w(i) * d * d
            Next
            If err < bestErr Then
                bestErr = err
                bestRange = range
                bestC0 = c0
                bestC1 = c1
            End If
        Next
        model.Range = bestRange
        model.C0 = bestC0
        model.C1 = bestC1
    End Sub

    Private Sub Fit(ByVal model As IKrigingModel, ByVal calSill As Boolean, ByVal calRange As Boolean, ByVal calNugget As Boolean)
        Fit(model, m_spatial, calSill, calRange, calNugget)
    End Sub

    ''' <summary>
    ''' Weighted least squares of g = c0 + c1·f for the free ones of c0 and c1 (the others keep
    ''' their value).
    ''' </summary>
    Private Shared Sub SolveNuggetSill(ByVal f As Double(), ByVal g As Double(), ByVal w As Double(), ByVal calNugget As Boolean, ByVal calSill As Boolean, ByRef c0 As Double, ByRef c1 As Double)
        Dim sw, swf, swg, swff, swfg As Double
        For i As Integer = 0 To f.Length - 1
            sw += w(i) : swf += w(i) * f(i) : swg += w(i) * g(i)
            swff += w(i) * f(i) * f(i) : swfg += w(i) * f(i) * g(i)
        Next
        If calNugget AndAlso calSill Then
            Dim det As Double = sw * swff - swf * swf
            If Math.Abs(det) > 0 Then
                c1 = (sw * swfg - swf * swg) / det
                c0 = (swg - c1 * swf) / sw
            End If
            If c0 < 0 Then
                c0 = 0
                If swff > 0 Then c1 = swfg / swff
            End If
            If c1 < 0 Then
                c1 = 0
                c0 = swg / sw
            End If
        ElseIf calSill Then
            If swff > 0 Then c1 = Math.Max(0, (swfg - c0 * swf) / swff)
        ElseIf calNugget Then
            If sw > 0 Then c0 = Math.Max(0, (swg - c1 * swf) / sw)
        End If
    End Sub
End Class

''' <summary>
''' The model fitted along the anisotropy direction and across it: the longer range is the major
''' range and its direction the azimuth (radians from north, as SearchData takes it).
''' </summary>
Public Class TheoreticalModelAnisotropy
    Private m_theoretical As TheoreticalModel
    Private m_anisotropy As AnisotropyValues
    Private m_major, m_minor, m_azimuth As Double

    Public Sub New(ByVal theoretical As TheoreticalModel, ByVal anisotropy As AnisotropyValues)
        m_theoretical = theoretical
        m_anisotropy = anisotropy
        Dim type As Model = If(theoretical.KrigingModel Is Nothing, Model.Spherical, theoretical.KrigingModel.ModelType)
        Dim along As IKrigingModel = TheoreticalModel.SelectModel(type)
        Dim across As IKrigingModel = TheoreticalModel.SelectModel(type)
        TheoreticalModel.Fit(along, anisotropy, True, True, True)
        Dim perpendicular As AnisotropyValues = CType(anisotropy.Clone, AnisotropyValues)
        perpendicular.Azimuth = anisotropy.Azimuth + 90
        TheoreticalModel.Fit(across, perpendicular, True, True, True)
        If along.Range >= across.Range Then
            m_major = along.Range : m_minor = across.Range : m_azimuth = anisotropy.Azimuth
        Else
            m_major = across.Range : m_minor = along.Range : m_azimuth = anisotropy.Azimuth + 90
        End If
        m_azimuth = m_azimuth * Math.PI / 180
    End Sub

    Public Function GetMajorRange() As Double
        Return m_major
    End Function
    Public Function GetMinorRange() As Double
        Return m_minor
    End Function
    Public Function GetAzimuth() As Double
        Return m_azimuth
    End Function
End Class
End Namespace
