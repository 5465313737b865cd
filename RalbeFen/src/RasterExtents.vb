Imports System.IO
''' <summary>
''' Georeferenced bounds, pixel size and raster size. It is serialized as six Doubles then two Int32
''' values, 56 bytes. PCSType and UTMZone are not written.
''' </summary>
Public Class RasterExtents

    ''' <summary>
    ''' Until set, the box is inverted: upper-left X is larger than lower-right X, and upper-left Y
    ''' is smaller than lower-right Y. Both resolutions start at Double.MinValue.
    ''' </summary>
    Private _UpperLeftX As Double = Double.MaxValue
    Private _UpperLeftY As Double = Double.MinValue
    Private _LowerRightX As Double = Double.MinValue
    Private _LowerRightY As Double = Double.MaxValue
    Private _XResolution As Double = Double.MinValue
    Private _YResolution As Double = Double.MinValue
    Private _Height As Int32
    Private _Width As Int32
    Private _PCSType As Int32
    Private _UTMZone As Int32

    Public Sub New()
        'Empty For Now
    End Sub

    ''' <summary>
    ''' LowerRightY comes before LowerRightX in this parameter list. Height, Width, PCSType and
    ''' UTMZone stay 0.
    ''' </summary>
    Public Sub New(ByVal UpperLeftX As Double, ByVal UpperLeftY As Double, ByVal LowerRightY As Double, ByVal LowerRightX As Double, ByVal XResolution As Double, ByVal YResolution As Double)
        _UpperLeftX = UpperLeftX
        _LowerRightY = LowerRightY
        _UpperLeftY = UpperLeftY
        _LowerRightX = LowerRightX
        _XResolution = XResolution
        _YResolution = YResolution
    End Sub

    'Reads raster extents from File Stream
    Public Sub ReadFromStream(ByVal BinR As BinaryReader)
        ' The field order must match WriteToStream exactly. A mismatch shifts every later value in
        ' the header.
        _UpperLeftX = BinR.ReadDouble
        _UpperLeftY = BinR.ReadDouble
        _LowerRightX = BinR.ReadDouble
        _LowerRightY = BinR.ReadDouble
        _XResolution = BinR.ReadDouble
        _YResolution = BinR.ReadDouble
        _Height = BinR.ReadInt32
        _Width = BinR.ReadInt32
    End Sub

    'Writes raster extents to File Stream
    Public Sub WriteToStream(ByVal BinW As BinaryWriter)
        BinW.Write(_UpperLeftX)
        BinW.Write(_UpperLeftY)
        BinW.Write(_LowerRightX)
        BinW.Write(_LowerRightY)
        BinW.Write(_XResolution)
        BinW.Write(_YResolution)
        BinW.Write(_Height)
        BinW.Write(_Width)
    End Sub

    'Returns or sets the X resolution
    Public Property XResolution() As Double
        Get
            Return _XResolution
        End Get
        Set(ByVal value As Double)
            _XResolution = value
        End Set
    End Property

    'Returns or Sets the Y resolution of the image
    Public Property YResolution() As Double
        Get
            Return _YResolution
        End Get
        Set(ByVal value As Double)
            _YResolution = value
        End Set
    End Property

    'Returns or sets the upperleft X
    Public Property UpperLeftX() As Double
        Get
            Return _UpperLeftX
        End Get
        Set(ByVal value As Double)
            _UpperLeftX = value
        End Set
    End Property

    'Returns or sets the upperleft Y
    Public Property UpperLeftY() As Double
        Get
            Return _UpperLeftY
        End Get
        Set(ByVal value As Double)
            _UpperLeftY = value
        End Set
    End Property

    'Returns or sets the lowerright X
    Public Property LowerRightX() As Double
        Get
            Return _LowerRightX
        End Get
        Set(ByVal value As Double)
            _LowerRightX = value
        End Set
    End Property

    'Returns or sets the lowerright Y
    Public Property LowerRightY() As Double
        Get
            Return _LowerRightY
        End Get
        Set(ByVal value As Double)
            _LowerRightY = value
        End Set
    End Property

    'Returns or sets the image height
    Public Property Height() As Integer
        Get
            Return _Height
        End Get
        Set(ByVal value As Integer)
            _Height = value
        End Set
    End Property

    'Returns or set the image width
    Public Property Width() As Integer
        Get
            Return _Width
        End Get
        Set(ByVal value As Integer)
            _Width = value
        End Set
    End Property

    'Returns or sets the coordinate system
    Public Property PCSType() As Int64
        Get
            Return _PCSType
        End Get
        Set(ByVal value As Int64)
            ' The value is stored in an Int32 field. Anything outside the Int32 range throws
            ' OverflowException here.
            _PCSType = value
        End Set
    End Property

    'Returns or sets the UTM zone
    Public Property UTMZone() As Integer
        Get
            Return _UTMZone
        End Get
        Set(ByVal value As Integer)
            _UTMZone = value
        End Set
    End Property

End Class
