Namespace Geodesy
''' <summary>
''' A geodetic curve plus the change of elevation; PointToPointDistance joins both in metres.
''' </summary>
<Serializable()>
Public Structure GeodeticMeasurement
    Private ReadOnly mCurve As GeodeticCurve
    Private ReadOnly mElevationChange As Double
    Private ReadOnly mP2P As Double

    Public Sub New(ByVal averageCurve As GeodeticCurve, ByVal elevationChange As Double)
        mCurve = averageCurve
        mElevationChange = elevationChange
        Dim ellDist As Double = averageCurve.EllipsoidalDistance
        ' The stored curve length and the elevation change are treated as the two legs of a right
        ' triangle, so the result is a straight-line distance computed once here. For example, 300
        ' m along the ellipsoid with a 400 m climb gives Sqrt(90000 + 160000) = 500 m. Because all
        ' three fields are ReadOnly, the value cannot fall out of step with the curve.
        mP2P = Math.Sqrt(ellDist * ellDist + elevationChange * elevationChange)
    End Sub

    Public ReadOnly Property AverageCurve() As GeodeticCurve
        Get
            Return mCurve
        End Get
    End Property
    ''' <summary>
    ''' Azimuth and ReverseAzimuth below also read straight from the stored curve, so they take no
    ''' part in the elevation.
    ''' </summary>
    Public ReadOnly Property EllipsoidalDistance() As Double
        Get
            Return mCurve.EllipsoidalDistance
        End Get
    End Property
    Public ReadOnly Property Azimuth() As Angle
        Get
            Return mCurve.Azimuth
        End Get
    End Property
    Public ReadOnly Property ReverseAzimuth() As Angle
        Get
            Return mCurve.ReverseAzimuth
        End Get
    End Property
    Public ReadOnly Property ElevationChange() As Double
        Get
            Return mElevationChange
        End Get
    End Property
    Public ReadOnly Property PointToPointDistance() As Double
        Get
            Return mP2P
        End Get
    End Property
End Structure
End Namespace
