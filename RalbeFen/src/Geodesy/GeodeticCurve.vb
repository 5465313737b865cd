Namespace Geodesy
''' <summary>
''' Result of the inverse problem on the ellipsoid: distance in metres and the azimuths at both ends.
''' </summary>
<Serializable()>
Public Structure GeodeticCurve
    Private ReadOnly mEllipsoidalDistance As Double
    Private ReadOnly mAzimuth As Angle
    Private ReadOnly mReverseAzimuth As Angle

    Public Sub New(ByVal ellipsoidalDistance As Double, ByVal azimuth As Angle, ByVal reverseAzimuth As Angle)
        mEllipsoidalDistance = ellipsoidalDistance
        mAzimuth = azimuth
        mReverseAzimuth = reverseAzimuth
    End Sub

    Public ReadOnly Property EllipsoidalDistance() As Double
        Get
            Return mEllipsoidalDistance
        End Get
    End Property
    Public ReadOnly Property Azimuth() As Angle
        Get
            Return mAzimuth
        End Get
    End Property
    Public ReadOnly Property ReverseAzimuth() As Angle
        Get
            Return mReverseAzimuth
        End Get
    End Property
End Structure
End Namespace
