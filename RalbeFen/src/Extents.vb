''' <summary>
''' A world-coordinate box: upper-left and lower-right corners in map units (UTM metres or feet, or
''' degrees). Y grows to the north, so UpperLeftY is the larger northing. A new Extents is empty
''' (inverted, the same unset values as RasterExtents) so that UnionOfExtents skips it.
''' </summary>
<Serializable()>
Public Class Extents

    Private _UpperLeftX As Double = Double.MaxValue
    Private _UpperLeftY As Double = Double.MinValue
    Private _LowerRightX As Double = Double.MinValue
    Private _LowerRightY As Double = Double.MaxValue

    Public Sub New()
        'Empty until set
    End Sub

    Public Sub New(ByVal UpperLeftX As Double, ByVal UpperLeftY As Double, ByVal LowerRightX As Double, ByVal LowerRightY As Double)
        _UpperLeftX = UpperLeftX
        _UpperLeftY = UpperLeftY
        _LowerRightX = LowerRightX
        _LowerRightY = LowerRightY
    End Sub

    Public Property UpperLeftX() As Double
        Get
            Return _UpperLeftX
        End Get
        Set(ByVal value As Double)
            _UpperLeftX = value
        End Set
    End Property

    Public Property UpperLeftY() As Double
        Get
            Return _UpperLeftY
        End Get
        Set(ByVal value As Double)
            _UpperLeftY = value
        End Set
    End Property

    Public Property LowerRightX() As Double
        Get
            Return _LowerRightX
        End Get
        Set(ByVal value As Double)
            _LowerRightX = value
        End Set
    End Property

    Public Property LowerRightY() As Double
        Get
            Return _LowerRightY
        End Get
        Set(ByVal value As Double)
            _LowerRightY = value
        End Set
    End Property

    'Width of the box in map units
    <Xml.Serialization.XmlIgnore()>
    Public ReadOnly Property Width() As Double
        Get
            Return _LowerRightX - _UpperLeftX
        End Get
    End Property

    'Height of the box in map units (north minus south)
    <Xml.Serialization.XmlIgnore()>
    Public ReadOnly Property Height() As Double
        Get
            Return _UpperLeftY - _LowerRightY
        End Get
    End Property

    'The same box by minimum and maximum coordinates
    <Xml.Serialization.XmlIgnore()>
    Public Property MinX() As Double
        Get
            Return _UpperLeftX
        End Get
        Set(ByVal value As Double)
            _UpperLeftX = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()>
    Public Property MaxX() As Double
        Get
            Return _LowerRightX
        End Get
        Set(ByVal value As Double)
            _LowerRightX = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()>
    Public Property MinY() As Double
        Get
            Return _LowerRightY
        End Get
        Set(ByVal value As Double)
            _LowerRightY = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()>
    Public Property MaxY() As Double
        Get
            Return _UpperLeftY
        End Get
        Set(ByVal value As Double)
            _UpperLeftY = value
        End Set
    End Property

End Class
