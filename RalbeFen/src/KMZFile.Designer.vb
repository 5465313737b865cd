Imports System.Xml.Serialization

Public Class KMZFile

    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://earth.google.com/kml/2.1"), _
    System.Xml.Serialization.XmlRootAttribute(Namespace:="http://earth.google.com/kml/2.1", IsNullable:=False)> _
    Public Class kml

        Private documentField As kmlDocument

        Public Property Document() As kmlDocument
            Get
                Return Me.documentField
            End Get
            Set(ByVal value As kmlDocument)
                Me.documentField = value
            End Set
        End Property
    End Class

    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://earth.google.com/kml/2.1")> _
    Public Class kmlDocument

        Private nameField As String

        Private regionField As kmlDocumentRegion

        Private groundOverlayField As kmlDocumentGroundOverlay

        Private placemarkField As kmlDocumentPlacemark

        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        Public Property Region() As kmlDocumentRegion
            Get
                Return Me.regionField
            End Get
            Set(ByVal value As kmlDocumentRegion)
                Me.regionField = value
            End Set
        End Property

        Public Property GroundOverlay() As kmlDocumentGroundOverlay
            Get
                Return Me.groundOverlayField
            End Get
            Set(ByVal value As kmlDocumentGroundOverlay)
                Me.groundOverlayField = value
            End Set
        End Property

        Public Property Placemark() As kmlDocumentPlacemark
            Get
                Return Me.placemarkField
            End Get
            Set(ByVal value As kmlDocumentPlacemark)
                Me.placemarkField = value
            End Set
        End Property
    End Class

    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://earth.google.com/kml/2.1")> _
    Public Class kmlDocumentRegion

        Private latLonAltBoxField As kmlDocumentRegionLatLonAltBox

        Private lodField As kmlDocumentRegionLod

        Public Property LatLonAltBox() As kmlDocumentRegionLatLonAltBox
            Get
                Return Me.latLonAltBoxField
            End Get
            Set(ByVal value As kmlDocumentRegionLatLonAltBox)
                Me.latLonAltBoxField = value
            End Set
        End Property

        Public Property Lod() As kmlDocumentRegionLod
            Get
                Return Me.lodField
            End Get
            Set(ByVal value As kmlDocumentRegionLod)
                Me.lodField = value
            End Set
        End Property
    End Class

    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://earth.google.com/kml/2.1")> _
    Public Class kmlDocumentRegionLatLonAltBox

        Private northField As Decimal

        Private southField As Decimal

        Private eastField As Decimal

        Private westField As Decimal

        Public Property north() As Decimal
            Get
                Return Me.northField
            End Get
            Set(ByVal value As Decimal)
                Me.northField = value
            End Set
        End Property

        Public Property south() As Decimal
            Get
                Return Me.southField
            End Get
            Set(ByVal value As Decimal)
                Me.southField = value
            End Set
        End Property

        Public Property east() As Decimal
            Get
                Return Me.eastField
            End Get
            Set(ByVal value As Decimal)
                Me.eastField = value
            End Set
        End Property

        Public Property west() As Decimal
            Get
                Return Me.westField
            End Get
            Set(ByVal value As Decimal)
                Me.westField = value
            End Set
        End Property
    End Class

    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://earth.google.com/kml/2.1")> _
    Public Class kmlDocumentRegionLod

        Private minLodPixelsField As Byte

        Public Property minLodPixels() As Byte
            Get
                Return Me.minLodPixelsField
            End Get
            Set(ByVal value As Byte)
                Me.minLodPixelsField = value
            End Set
        End Property
    End Class

    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://earth.google.com/kml/2.1")> _
    Public Class kmlDocumentGroundOverlay

        Private nameField As String

        Private iconField As kmlDocumentGroundOverlayIcon

        Private latLonBoxField As kmlDocumentGroundOverlayLatLonBox

        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        Public Property Icon() As kmlDocumentGroundOverlayIcon
            Get
                Return Me.iconField
            End Get
            Set(ByVal value As kmlDocumentGroundOverlayIcon)
                Me.iconField = value
            End Set
        End Property

        Public Property LatLonBox() As kmlDocumentGroundOverlayLatLonBox
            Get
                Return Me.latLonBoxField
            End Get
            Set(ByVal value As kmlDocumentGroundOverlayLatLonBox)
                Me.latLonBoxField = value
            End Set
        End Property
    End Class

    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://earth.google.com/kml/2.1")> _
    Public Class kmlDocumentGroundOverlayIcon

        Private hrefField As String

        Public Property href() As String
            Get
                Return Me.hrefField
            End Get
            Set(ByVal value As String)
                Me.hrefField = value
            End Set
        End Property
    End Class

    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://earth.google.com/kml/2.1")> _
    Public Class kmlDocumentGroundOverlayLatLonBox

        Private northField As Decimal

        Private southField As Decimal

        Private eastField As Decimal

        Private westField As Decimal

        Public Property north() As Decimal
            Get
                Return Me.northField
            End Get
            Set(ByVal value As Decimal)
                Me.northField = value
            End Set
        End Property

        Public Property south() As Decimal
            Get
                Return Me.southField
            End Get
            Set(ByVal value As Decimal)
                Me.southField = value
            End Set
        End Property

        Public Property east() As Decimal
            Get
                Return Me.eastField
            End Get
            Set(ByVal value As Decimal)
                Me.eastField = value
            End Set
        End Property

        Public Property west() As Decimal
            Get
                Return Me.westField
            End Get
            Set(ByVal value As Decimal)
                Me.westField = value
            End Set
        End Property
    End Class

    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://earth.google.com/kml/2.1")> _
    Public Class kmlDocumentPlacemark

        Private nameField As String

        Private lineStringField As kmlDocumentPlacemarkLineString

        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        Public Property LineString() As kmlDocumentPlacemarkLineString
            Get
                Return Me.lineStringField
            End Get
            Set(ByVal value As kmlDocumentPlacemarkLineString)
                Me.lineStringField = value
            End Set
        End Property
    End Class

    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://earth.google.com/kml/2.1")> _
    Public Class kmlDocumentPlacemarkLineString

        Private tessellateField As Byte

        Private coordinatesField As String

        Public Property tessellate() As Byte
            Get
                Return Me.tessellateField
            End Get
            Set(ByVal value As Byte)
                Me.tessellateField = value
            End Set
        End Property

        Public Property coordinates() As String
            Get
                Return Me.coordinatesField
            End Get
            Set(ByVal value As String)
                Me.coordinatesField = value
            End Set
        End Property
    End Class
End Class
