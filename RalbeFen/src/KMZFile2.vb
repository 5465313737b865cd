''' <summary>
''' Describes one fixed shape of KML 2.2 document as a tree of plain classes that
''' System.Xml.Serialization.XmlSerializer maps to and from XML in the KML namespace. The root kml
''' holds one Document, which holds one Style, one StyleMap, one Folder and one Placemark. The
''' Folder carries one ScreenOverlay and one GroundOverlay, and the GroundOverlay carries its camera
''' view, region, image link and bounding box. Each class only stores values behind get/set
''' properties with no logic, so the serializer fills them while reading and takes them back out
''' when writing. Element and attribute names come from the property names as spelled and cased, so
''' renaming a property changes the XML it matches.
''' </summary>
Public Class KMZFile2

    ''' <summary>
    ''' Root type for the serializer. XmlRoot makes it match a top-level kml element in the KML 2.2
    ''' namespace, so a serializer built on this type throws an InvalidOperationException on a file
    ''' whose root has another name or no namespace. With IsNullable False, no xsi:nil root is
    ''' written.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2"), _
    System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.opengis.net/kml/2.2", IsNullable:=False)> _
    Public Class kml

        ''' <summary>
        ''' Only child of the root. When it is null, no Document element is written, and a file
        ''' without one reads back with this left null, so callers must check it before going
        ''' deeper.
        ''' </summary>
        Private documentField As kmlDocument

        ''' <summary>
        ''' The serializer uses only public members, so this property's name, not the private field,
        ''' gives the element name Document.
        ''' </summary>
        Public Property Document() As kmlDocument
            Get
                Return Me.documentField
            End Get
            Set(ByVal value As kmlDocument)
                Me.documentField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds the single set of document-level children. AnonymousType means these classes have no
    ''' named schema type, so only element names taken from properties appear in the XML and the
    ''' class names never do.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2")> _
    Public Class kmlDocument

        ''' <summary>
        ''' Lowercase to match KML's name element; a property spelled Name would not match on read
        ''' and would stay null.
        ''' </summary>
        Private nameField As String

        ''' <summary>
        ''' As a Byte, the open element must hold a whole number from 0 to 255, and KML uses 0 or 1.
        ''' Being a value type, it is always written, and it is written as 0 when never set.
        ''' </summary>
        Private openField As Byte

        ''' <summary>
        ''' A single Style, not an array like StyleMap.Pair, so repeated Style elements in a file
        ''' are not gathered into a list.
        ''' </summary>
        Private styleField As kmlDocumentStyle

        ''' <summary>
        ''' One StyleMap, which links style states to styles by URL strings only; nothing here
        ''' resolves those links.
        ''' </summary>
        Private styleMapField As kmlDocumentStyleMap

        ''' <summary>
        ''' One folder holding both overlays. When it is null, neither overlay is written.
        ''' </summary>
        Private folderField As kmlDocumentFolder

        ''' <summary>
        ''' The placemark's only geometry here is a LineString. A placemark with a Point or Polygon
        ''' reads with LineString left null, and that geometry is dropped.
        ''' </summary>
        Private placemarkField As kmlDocumentPlacemark

        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        Public Property open() As Byte
            Get
                Return Me.openField
            End Get
            Set(ByVal value As Byte)
                Me.openField = value
            End Set
        End Property

        Public Property Style() As kmlDocumentStyle
            Get
                Return Me.styleField
            End Get
            Set(ByVal value As kmlDocumentStyle)
                Me.styleField = value
            End Set
        End Property

        Public Property StyleMap() As kmlDocumentStyleMap
            Get
                Return Me.styleMapField
            End Get
            Set(ByVal value As kmlDocumentStyleMap)
                Me.styleMapField = value
            End Set
        End Property

        Public Property Folder() As kmlDocumentFolder
            Get
                Return Me.folderField
            End Get
            Set(ByVal value As kmlDocumentFolder)
                Me.folderField = value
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

    ''' <summary>
    ''' A style with an id attribute. StyleMap pairs can point to it through styleUrl, which in KML
    ''' is "#" followed by this id. The match is by string only, so changing the id without changing
    ''' those URLs breaks the link in viewers.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2")> _
    Public Class kmlDocumentStyle

        ''' <summary>
        ''' When null, no IconStyle element is written, and scale and hotSpot go with it.
        ''' </summary>
        Private iconStyleField As kmlDocumentStyleIconStyle

        Private idField As String

        Public Property IconStyle() As kmlDocumentStyleIconStyle
            Get
                Return Me.iconStyleField
            End Get
            Set(ByVal value As kmlDocumentStyleIconStyle)
                Me.iconStyleField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlAttribute writes id as an attribute on Style rather than as a child element. A null
        ''' id omits the attribute altogether.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set(ByVal value As String)
                Me.idField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Icon styling: a scale factor, an image link and the point of the image that sits on the
    ''' location.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2")> _
    Public Class kmlDocumentStyleIconStyle

        ''' <summary>
        ''' Decimal keeps the scale's digits as written, so 1.1 reads and writes back as 1.1 with no
        ''' binary rounding. Because it is a value type, 0 is written when it was never set.
        ''' </summary>
        Private scaleField As Decimal

        Private iconField As kmlDocumentStyleIconStyleIcon

        ''' <summary>
        ''' Lowercase hotSpot matches KML's element name; a capitalised property would not match on
        ''' read.
        ''' </summary>
        Private hotSpotField As kmlDocumentStyleIconStyleHotSpot

        Public Property scale() As Decimal
            Get
                Return Me.scaleField
            End Get
            Set(ByVal value As Decimal)
                Me.scaleField = value
            End Set
        End Property

        Public Property Icon() As kmlDocumentStyleIconStyleIcon
            Get
                Return Me.iconField
            End Get
            Set(ByVal value As kmlDocumentStyleIconStyleIcon)
                Me.iconField = value
            End Set
        End Property

        Public Property hotSpot() As kmlDocumentStyleIconStyleHotSpot
            Get
                Return Me.hotSpotField
            End Get
            Set(ByVal value As kmlDocumentStyleIconStyleHotSpot)
                Me.hotSpotField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Link to the icon image, kept apart from the ground overlay's Icon type even though both hold
    ''' only href.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2")> _
    Public Class kmlDocumentStyleIconStyleIcon

        ''' <summary>
        ''' The image location is stored as plain text, relative or absolute, with no check that it
        ''' exists or resolves.
        ''' </summary>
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

    ''' <summary>
    ''' Anchor point of the icon image. All four members are attributes on one hotSpot element, for
    ''' example x="16" y="0" xunits="pixels" yunits="pixels".
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2")> _
    Public Class kmlDocumentStyleIconStyleHotSpot

        ''' <summary>
        ''' Byte holds only whole numbers from 0 to 255. A fractional hotspot such as x="0.5" with
        ''' xunits="fraction" makes deserialization throw an InvalidOperationException, while pixel
        ''' offsets up to 255 fit.
        ''' </summary>
        Private xField As Byte

        Private yField As Byte

        ''' <summary>
        ''' Stored as text with no validation. KML defines pixels, fraction and insetPixels, and any
        ''' other string passes through unchanged.
        ''' </summary>
        Private xunitsField As String

        Private yunitsField As String

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property x() As Byte
            Get
                Return Me.xField
            End Get
            Set(ByVal value As Byte)
                Me.xField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property y() As Byte
            Get
                Return Me.yField
            End Get
            Set(ByVal value As Byte)
                Me.yField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property xunits() As String
            Get
                Return Me.xunitsField
            End Get
            Set(ByVal value As String)
                Me.xunitsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property yunits() As String
            Get
                Return Me.yunitsField
            End Get
            Set(ByVal value As String)
                Me.yunitsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Maps style states to styles. It has its own id attribute so that placemarks can point to the
    ''' map instead of to one Style.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2")> _
    Public Class kmlDocumentStyleMap

        ''' <summary>
        ''' An array, so each Pair element read becomes one entry. XmlElement("Pair") puts the
        ''' entries directly under StyleMap with no wrapping element, which is how KML lays them
        ''' out.
        ''' </summary>
        Private pairField() As kmlDocumentStyleMapPair

        Private idField As String

        <System.Xml.Serialization.XmlElementAttribute("Pair")> _
        Public Property Pair() As kmlDocumentStyleMapPair()
            Get
                Return Me.pairField
            End Get
            Set(ByVal value As kmlDocumentStyleMapPair())
                Me.pairField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as an attribute of StyleMap. Note that both this id and Style's id sit in the
        ''' same document, and nothing here keeps them distinct.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set(ByVal value As String)
                Me.idField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One state-to-style entry. Both members are child elements, not attributes.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2")> _
    Public Class kmlDocumentStyleMapPair

        ''' <summary>
        ''' State name as text. KML uses normal and highlight, but any string is accepted.
        ''' </summary>
        Private keyField As String

        ''' <summary>
        ''' Reference to a style, usually "#" plus a Style id. It is kept as plain text and never
        ''' looked up here.
        ''' </summary>
        Private styleUrlField As String

        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set(ByVal value As String)
                Me.keyField = value
            End Set
        End Property

        Public Property styleUrl() As String
            Get
                Return Me.styleUrlField
            End Get
            Set(ByVal value As String)
                Me.styleUrlField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Folder holding one screen overlay and one ground overlay. Further overlays of either kind in
    ''' a read file are not collected into a list.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2")> _
    Public Class kmlDocumentFolder

        ''' <summary>
        ''' Same rule as Document.open: a whole number from 0 to 255, written as 0 when unset.
        ''' </summary>
        Private openField As Byte

        ''' <summary>
        ''' An image fixed to the screen. When it is null, its whole element is left out on write.
        ''' </summary>
        Private screenOverlayField As kmlDocumentFolderScreenOverlay

        ''' <summary>
        ''' An image draped on the ground by a bounding box. When it is null, it is left out on
        ''' write.
        ''' </summary>
        Private groundOverlayField As kmlDocumentFolderGroundOverlay

        Public Property open() As Byte
            Get
                Return Me.openField
            End Get
            Set(ByVal value As Byte)
                Me.openField = value
            End Set
        End Property

        Public Property ScreenOverlay() As kmlDocumentFolderScreenOverlay
            Get
                Return Me.screenOverlayField
            End Get
            Set(ByVal value As kmlDocumentFolderScreenOverlay)
                Me.screenOverlayField = value
            End Set
        End Property

        Public Property GroundOverlay() As kmlDocumentFolderGroundOverlay
            Get
                Return Me.groundOverlayField
            End Get
            Set(ByVal value As kmlDocumentFolderGroundOverlay)
                Me.groundOverlayField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' An image pinned to the viewer's screen. overlayXY, screenXY, rotationXY and size each have
    ''' their own class with the same four attributes, differing only in the numeric type of x and
    ''' y.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2")> _
    Public Class kmlDocumentFolderScreenOverlay

        Private nameField As String

        Private iconField As kmlDocumentFolderScreenOverlayIcon

        ''' <summary>
        ''' This point in the image is laid on screenXY. Its class uses Integer, while screenXY,
        ''' rotationXY and size use Byte, so only this one accepts values outside 0 to 255.
        ''' </summary>
        Private overlayXYField As kmlDocumentFolderScreenOverlayOverlayXY

        Private screenXYField As kmlDocumentFolderScreenOverlayScreenXY

        Private rotationXYField As kmlDocumentFolderScreenOverlayRotationXY

        Private sizeField As kmlDocumentFolderScreenOverlaySize

        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        Public Property Icon() As kmlDocumentFolderScreenOverlayIcon
            Get
                Return Me.iconField
            End Get
            Set(ByVal value As kmlDocumentFolderScreenOverlayIcon)
                Me.iconField = value
            End Set
        End Property

        Public Property overlayXY() As kmlDocumentFolderScreenOverlayOverlayXY
            Get
                Return Me.overlayXYField
            End Get
            Set(ByVal value As kmlDocumentFolderScreenOverlayOverlayXY)
                Me.overlayXYField = value
            End Set
        End Property

        Public Property screenXY() As kmlDocumentFolderScreenOverlayScreenXY
            Get
                Return Me.screenXYField
            End Get
            Set(ByVal value As kmlDocumentFolderScreenOverlayScreenXY)
                Me.screenXYField = value
            End Set
        End Property

        Public Property rotationXY() As kmlDocumentFolderScreenOverlayRotationXY
            Get
                Return Me.rotationXYField
            End Get
            Set(ByVal value As kmlDocumentFolderScreenOverlayRotationXY)
                Me.rotationXYField = value
            End Set
        End Property

        Public Property size() As kmlDocumentFolderScreenOverlaySize
            Get
                Return Me.sizeField
            End Get
            Set(ByVal value As kmlDocumentFolderScreenOverlaySize)
                Me.sizeField = value
            End Set
        End Property
    End Class

    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2")> _
    Public Class kmlDocumentFolderScreenOverlayIcon

        ''' <summary>
        ''' Source image of the screen overlay, kept as text.
        ''' </summary>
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

    ''' <summary>
    ''' Point in the overlay image, given as x and y attributes with their unit strings.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2")> _
    Public Class kmlDocumentFolderScreenOverlayOverlayXY

        ''' <summary>
        ''' Integer accepts whole numbers such as -10 or 300. As with Byte, a fractional value like
        ''' 0.5 fails to parse on read.
        ''' </summary>
        Private xField As Integer

        Private yField As Integer

        ''' <summary>
        ''' Unit strings are stored unchecked, and they decide how a viewer reads x and y.
        ''' </summary>
        Private xunitsField As String

        Private yunitsField As String

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property x() As Integer
            Get
                Return Me.xField
            End Get
            Set(ByVal value As Integer)
                Me.xField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property y() As Integer
            Get
                Return Me.yField
            End Get
            Set(ByVal value As Integer)
                Me.yField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property xunits() As String
            Get
                Return Me.xunitsField
            End Get
            Set(ByVal value As String)
                Me.xunitsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property yunits() As String
            Get
                Return Me.yunitsField
            End Get
            Set(ByVal value As String)
                Me.yunitsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Screen position where the overlay point is placed.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2")> _
    Public Class kmlDocumentFolderScreenOverlayScreenXY

        ''' <summary>
        ''' Byte limits the position to whole numbers from 0 to 255. An input of 300 pixels, or of
        ''' 0.5 as a fraction, fails on read, and assigning 300 from code needs a CByte conversion
        ''' that throws OverflowException.
        ''' </summary>
        Private xField As Byte

        Private yField As Byte

        Private xunitsField As String

        Private yunitsField As String

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property x() As Byte
            Get
                Return Me.xField
            End Get
            Set(ByVal value As Byte)
                Me.xField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property y() As Byte
            Get
                Return Me.yField
            End Get
            Set(ByVal value As Byte)
                Me.yField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property xunits() As String
            Get
                Return Me.xunitsField
            End Get
            Set(ByVal value As String)
                Me.xunitsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property yunits() As String
            Get
                Return Me.yunitsField
            End Get
            Set(ByVal value As String)
                Me.yunitsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Pivot point for rotating the screen overlay, with the same attribute layout and Byte range
    ''' as screenXY.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2")> _
    Public Class kmlDocumentFolderScreenOverlayRotationXY

        ''' <summary>
        ''' Whole numbers from 0 to 255 only; a fractional pivot such as 0.5 cannot be read.
        ''' </summary>
        Private xField As Byte

        Private yField As Byte

        Private xunitsField As String

        Private yunitsField As String

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property x() As Byte
            Get
                Return Me.xField
            End Get
            Set(ByVal value As Byte)
                Me.xField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property y() As Byte
            Get
                Return Me.yField
            End Get
            Set(ByVal value As Byte)
                Me.yField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property xunits() As String
            Get
                Return Me.xunitsField
            End Get
            Set(ByVal value As String)
                Me.xunitsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property yunits() As String
            Get
                Return Me.yunitsField
            End Get
            Set(ByVal value As String)
                Me.yunitsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Displayed size of the screen overlay. Because x and y are value types, they are written as 0
    ''' when unset.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2")> _
    Public Class kmlDocumentFolderScreenOverlaySize

        ''' <summary>
        ''' Byte rejects negative values, so an input of x="-1" fails to parse, and so does any
        ''' width above 255.
        ''' </summary>
        Private xField As Byte

        Private yField As Byte

        Private xunitsField As String

        Private yunitsField As String

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property x() As Byte
            Get
                Return Me.xField
            End Get
            Set(ByVal value As Byte)
                Me.xField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property y() As Byte
            Get
                Return Me.yField
            End Get
            Set(ByVal value As Byte)
                Me.yField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property xunits() As String
            Get
                Return Me.xunitsField
            End Get
            Set(ByVal value As String)
                Me.xunitsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property yunits() As String
            Get
                Return Me.yunitsField
            End Get
            Set(ByVal value As String)
                Me.yunitsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A ground overlay: a name, a suggested view, a visibility region, an image link and the box
    ''' the image is stretched over.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2")> _
    Public Class kmlDocumentFolderGroundOverlay

        Private nameField As String

        ''' <summary>
        ''' When null, no LookAt is written and a viewer chooses its own view.
        ''' </summary>
        Private lookAtField As kmlDocumentFolderGroundOverlayLookAt

        ''' <summary>
        ''' Region controls when the overlay is shown. When it is null, the Region element and its
        ''' level-of-detail limits are left out.
        ''' </summary>
        Private regionField As kmlDocumentFolderGroundOverlayRegion

        Private iconField As kmlDocumentFolderGroundOverlayIcon

        ''' <summary>
        ''' Corners that the image is fitted to. Region.LatLonAltBox is a separate box and may
        ''' differ from this one.
        ''' </summary>
        Private latLonBoxField As kmlDocumentFolderGroundOverlayLatLonBox

        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        Public Property LookAt() As kmlDocumentFolderGroundOverlayLookAt
            Get
                Return Me.lookAtField
            End Get
            Set(ByVal value As kmlDocumentFolderGroundOverlayLookAt)
                Me.lookAtField = value
            End Set
        End Property

        Public Property Region() As kmlDocumentFolderGroundOverlayRegion
            Get
                Return Me.regionField
            End Get
            Set(ByVal value As kmlDocumentFolderGroundOverlayRegion)
                Me.regionField = value
            End Set
        End Property

        Public Property Icon() As kmlDocumentFolderGroundOverlayIcon
            Get
                Return Me.iconField
            End Get
            Set(ByVal value As kmlDocumentFolderGroundOverlayIcon)
                Me.iconField = value
            End Set
        End Property

        Public Property LatLonBox() As kmlDocumentFolderGroundOverlayLatLonBox
            Get
                Return Me.latLonBoxField
            End Get
            Set(ByVal value As kmlDocumentFolderGroundOverlayLatLonBox)
                Me.latLonBoxField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Camera placement for viewing the overlay. The mixed numeric types set the rules: Decimal for
    ''' position and range, Double for heading, and Byte for altitude and tilt.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2")> _
    Public Class kmlDocumentFolderGroundOverlayLookAt

        ''' <summary>
        ''' Decimal keeps coordinate digits exactly as read, so 12.345678 writes back with the same
        ''' digits.
        ''' </summary>
        Private longitudeField As Decimal

        Private latitudeField As Decimal

        ''' <summary>
        ''' Byte allows only whole values from 0 to 255, so an altitude of 10.5 or 300 makes the
        ''' read fail.
        ''' </summary>
        Private altitudeField As Byte

        ''' <summary>
        ''' Double is the only type here that takes fractional and negative angles, such as -12.5,
        ''' without a read failure.
        ''' </summary>
        Private headingField As Double

        ''' <summary>
        ''' Whole numbers from 0 to 255 only. KML tilt runs from 0 to 90, and values up to 255 still
        ''' pass this type.
        ''' </summary>
        Private tiltField As Byte

        ''' <summary>
        ''' Distance from the look-at point, kept as Decimal so that fractional values read in
        ''' without rounding.
        ''' </summary>
        Private rangeField As Decimal

        ''' <summary>
        ''' Stored as text with no validation; KML defines values such as clampToGround and
        ''' relativeToGround.
        ''' </summary>
        Private altitudeModeField As String

        Public Property longitude() As Decimal
            Get
                Return Me.longitudeField
            End Get
            Set(ByVal value As Decimal)
                Me.longitudeField = value
            End Set
        End Property

        Public Property latitude() As Decimal
            Get
                Return Me.latitudeField
            End Get
            Set(ByVal value As Decimal)
                Me.latitudeField = value
            End Set
        End Property

        Public Property altitude() As Byte
            Get
                Return Me.altitudeField
            End Get
            Set(ByVal value As Byte)
                Me.altitudeField = value
            End Set
        End Property

        Public Property heading() As Double
            Get
                Return Me.headingField
            End Get
            Set(ByVal value As Double)
                Me.headingField = value
            End Set
        End Property

        Public Property tilt() As Byte
            Get
                Return Me.tiltField
            End Get
            Set(ByVal value As Byte)
                Me.tiltField = value
            End Set
        End Property

        Public Property range() As Decimal
            Get
                Return Me.rangeField
            End Get
            Set(ByVal value As Decimal)
                Me.rangeField = value
            End Set
        End Property

        Public Property altitudeMode() As String
            Get
                Return Me.altitudeModeField
            End Get
            Set(ByVal value As String)
                Me.altitudeModeField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The visibility region for the overlay: a bounding box plus level-of-detail pixel limits.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2")> _
    Public Class kmlDocumentFolderGroundOverlayRegion

        Private latLonAltBoxField As kmlDocumentFolderGroundOverlayRegionLatLonAltBox

        Private lodField As kmlDocumentFolderGroundOverlayRegionLod

        Public Property LatLonAltBox() As kmlDocumentFolderGroundOverlayRegionLatLonAltBox
            Get
                Return Me.latLonAltBoxField
            End Get
            Set(ByVal value As kmlDocumentFolderGroundOverlayRegionLatLonAltBox)
                Me.latLonAltBoxField = value
            End Set
        End Property

        Public Property Lod() As kmlDocumentFolderGroundOverlayRegionLod
            Get
                Return Me.lodField
            End Get
            Set(ByVal value As kmlDocumentFolderGroundOverlayRegionLod)
                Me.lodField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Bounding box with altitude limits. Nothing checks that north is at least south or that
    ''' minAltitude is at most maxAltitude.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2")> _
    Public Class kmlDocumentFolderGroundOverlayRegionLatLonAltBox

        ''' <summary>
        ''' Decimal edges keep the digits as written. All four edges are written even when unset, so
        ''' a box never assigned comes out as 0 on every side.
        ''' </summary>
        Private northField As Decimal

        Private southField As Decimal

        Private eastField As Decimal

        Private westField As Decimal

        ''' <summary>
        ''' Byte limits both altitudes to whole numbers from 0 to 255, so a higher or fractional
        ''' altitude in a file fails the read.
        ''' </summary>
        Private minAltitudeField As Byte

        Private maxAltitudeField As Byte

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

        Public Property minAltitude() As Byte
            Get
                Return Me.minAltitudeField
            End Get
            Set(ByVal value As Byte)
                Me.minAltitudeField = value
            End Set
        End Property

        Public Property maxAltitude() As Byte
            Get
                Return Me.maxAltitudeField
            End Get
            Set(ByVal value As Byte)
                Me.maxAltitudeField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Level-of-detail limits for showing the region, based on how many screen pixels it covers.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2")> _
    Public Class kmlDocumentFolderGroundOverlayRegionLod

        ''' <summary>
        ''' Byte, so the minimum is a whole number from 0 to 255, for example 128.
        ''' </summary>
        Private minLodPixelsField As Byte

        ''' <summary>
        ''' Integer, unlike the other members, so -1 fits; in KML, -1 means no upper limit.
        ''' </summary>
        Private maxLodPixelsField As Integer

        ''' <summary>
        ''' Fade extents are Byte, so each is a whole number from 0 to 255 and 0 is written when
        ''' unset.
        ''' </summary>
        Private minFadeExtentField As Byte

        Private maxFadeExtentField As Byte

        Public Property minLodPixels() As Byte
            Get
                Return Me.minLodPixelsField
            End Get
            Set(ByVal value As Byte)
                Me.minLodPixelsField = value
            End Set
        End Property

        Public Property maxLodPixels() As Integer
            Get
                Return Me.maxLodPixelsField
            End Get
            Set(ByVal value As Integer)
                Me.maxLodPixelsField = value
            End Set
        End Property

        Public Property minFadeExtent() As Byte
            Get
                Return Me.minFadeExtentField
            End Get
            Set(ByVal value As Byte)
                Me.minFadeExtentField = value
            End Set
        End Property

        Public Property maxFadeExtent() As Byte
            Get
                Return Me.maxFadeExtentField
            End Get
            Set(ByVal value As Byte)
                Me.maxFadeExtentField = value
            End Set
        End Property
    End Class

    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2")> _
    Public Class kmlDocumentFolderGroundOverlayIcon

        ''' <summary>
        ''' Image for the ground overlay. It is stored as text, with no check that the path exists.
        ''' </summary>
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

    ''' <summary>
    ''' Box that the ground image is stretched over. No rotation element is declared, so a rotation
    ''' in the input is skipped on read and is missing when written back.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2")> _
    Public Class kmlDocumentFolderGroundOverlayLatLonBox

        ''' <summary>
        ''' Decimal keeps edge digits exactly. Each edge is always written, and an edge never set is
        ''' written as 0.
        ''' </summary>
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

    ''' <summary>
    ''' A named placemark whose only geometry here is a line.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2")> _
    Public Class kmlDocumentPlacemark

        Private nameField As String

        ''' <summary>
        ''' When null, the placemark is written with a name and no geometry.
        ''' </summary>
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

    ''' <summary>
    ''' A line made of a coordinate list, plus a flag asking viewers to follow the terrain.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.opengis.net/kml/2.2")> _
    Public Class kmlDocumentPlacemarkLineString

        ''' <summary>
        ''' Byte holding KML's 0 or 1. Like the other value types, it is written as 0 when unset.
        ''' </summary>
        Private tessellateField As Byte

        ''' <summary>
        ''' The whole coordinate list as one string, such as "10.5,45.2,0 10.6,45.3,0". Tuples are
        ''' neither split nor checked here, so callers must format and parse the lon,lat,alt groups
        ''' themselves.
        ''' </summary>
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
