Namespace Geodesy
''' <summary>
''' Reference ellipsoid given by its semi-major axis (metres) and flattening.
''' </summary>
<Serializable()>
Public Structure Ellipsoid
    ''' <summary>
    ''' All four fields are read-only, so an ellipsoid cannot change after it is built.
    ''' </summary>
    Private ReadOnly mSemiMajorAxis As Double
    Private ReadOnly mSemiMinorAxis As Double
    Private ReadOnly mFlattening As Double
    Private ReadOnly mInverseFlattening As Double

    ''' <summary>
    ''' The constructor is private, so instances come from FromAAndInverseF, which derives the minor
    ''' axis and flattening from the same two inputs.
    ''' </summary>
    Private Sub New(ByVal semiMajor As Double, ByVal semiMinor As Double, ByVal flattening As Double, ByVal inverseFlattening As Double)
        mSemiMajorAxis = semiMajor
        mSemiMinorAxis = semiMinor
        mFlattening = flattening
        mInverseFlattening = inverseFlattening
    End Sub

    ''' <summary>
    ''' Both ellipsoids share the same semi-major axis and differ only in inverse flattening.
    ''' </summary>
    Public Shared ReadOnly WGS84 As Ellipsoid = FromAAndInverseF(6378137.0, 298.257223563)
    Public Shared ReadOnly GRS80 As Ellipsoid = FromAAndInverseF(6378137.0, 298.257222101)

    Public Shared Function FromAAndInverseF(ByVal semiMajor As Double, ByVal inverseFlattening As Double) As Ellipsoid
        Dim f As Double = 1.0 / inverseFlattening
        ' The semi-minor axis is b = (1 − f)·a. For WGS84, f is about 0.0033528, so b is about
        ' 6356752.314 metres.
        Return New Ellipsoid(semiMajor, (1.0 - f) * semiMajor, f, inverseFlattening)
    End Function

    Public ReadOnly Property SemiMajorAxis() As Double
        Get
            Return mSemiMajorAxis
        End Get
    End Property
    Public ReadOnly Property SemiMinorAxis() As Double
        Get
            Return mSemiMinorAxis
        End Get
    End Property
    Public ReadOnly Property Flattening() As Double
        Get
            Return mFlattening
        End Get
    End Property
    Public ReadOnly Property InverseFlattening() As Double
        Get
            Return mInverseFlattening
        End Get
    End Property
End Structure
End Namespace
