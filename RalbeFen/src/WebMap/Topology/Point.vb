Namespace WebMap.Topology
    ''' <summary>
    ''' A position in map units or tile/pixel numbers. It is a class, so a copy of a variable
    ''' refers to the same point (SaveBasemapGeo converts TL in place through such a copy).
    ''' </summary>
    Public Class Point
        Public X As Double
        Public Y As Double

        Public Sub New()
        End Sub

        Public Sub New(ByVal x As Double, ByVal y As Double)
            Me.X = x
            Me.Y = y
        End Sub
    End Class

    ''' <summary>
    ''' A longitude/latitude or projected coordinate: X is the longitude or easting, Y the
    ''' latitude or northing.
    ''' </summary>
    Public Class Coordinate
        Public X As Double
        Public Y As Double

        Public Sub New()
        End Sub

        Public Sub New(ByVal x As Double, ByVal y As Double)
            Me.X = x
            Me.Y = y
        End Sub
    End Class
End Namespace
