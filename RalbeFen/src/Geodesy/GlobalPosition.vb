Namespace Geodesy
''' <summary>
''' Global coordinates with an elevation in metres above the ellipsoid.
''' </summary>
<Serializable()>
Public Structure GlobalPosition
    Private mCoordinates As GlobalCoordinates
    Private mElevation As Double

    Public Sub New(ByVal coords As GlobalCoordinates)
        ' The elevation defaults to 0.0 metres.
        Me.New(coords, 0.0)
    End Sub

    Public Sub New(ByVal coords As GlobalCoordinates, ByVal elevation As Double)
        mCoordinates = coords
        mElevation = elevation
    End Sub

    Public Property Coordinates() As GlobalCoordinates
        Get
            Return mCoordinates
        End Get
        Set(ByVal value As GlobalCoordinates)
            mCoordinates = value
        End Set
    End Property

    Public Property Latitude() As Angle
        Get
            Return mCoordinates.Latitude
        End Get
        Set(ByVal value As Angle)
            ' mCoordinates is a structure field, so this changes the stored value in place and
            ' runs its Canonicalize. A latitude past a pole also turns the longitude by 180
            ' degrees: setting 100 while the longitude is 10 leaves 80 and -170.
            mCoordinates.Latitude = value
        End Set
    End Property

    Public Property Longitude() As Angle
        Get
            Return mCoordinates.Longitude
        End Get
        Set(ByVal value As Angle)
            ' The value is wrapped into -180..180 on the stored coordinates.
            mCoordinates.Longitude = value
        End Set
    End Property

    Public Property Elevation() As Double
        Get
            Return mElevation
        End Get
        Set(ByVal value As Double)
            mElevation = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' The coordinate text already ends in ";", so the elevation follows it directly, for
        ' example "...E;12.5m".
        Return mCoordinates.ToString() & mElevation.ToString() & "m"
    End Function
End Structure
End Namespace
