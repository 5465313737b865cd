' Map an XML document rooted at PAMDataset to objects for XmlSerializer, with no namespace on any
' element. The root holds a list of Metadata elements, each carrying a domain attribute and a
' single MDI item, plus one PAMRasterBand element. That band carries a band number attribute, a
' Histograms element with one HistItem, and a Metadata element that wraps a list of MDI items. The
' classes only hold values; nothing here parses or checks them beyond the conversions the
' serializer applies to each property type.
Imports System.Xml.Serialization

<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)> _
<System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=false)> _
Public Class PAMDataset

    Private metadataField() As PAMDatasetMetadata

    Private pAMRasterBandField As PAMDatasetPAMRasterBand

    ''' <summary>
    ''' XmlElement on an array writes each entry as its own sibling Metadata element directly under
    ''' the root, with no wrapping element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Metadata")> _
    Public Property Metadata() As PAMDatasetMetadata()
        Get
            Return Me.metadataField
        End Get
        Set(ByVal value As PAMDatasetMetadata())
            Me.metadataField = value
        End Set
    End Property

    ''' <summary>
    ''' Only one PAMRasterBand child is mapped, so the object graph can hold one band.
    ''' </summary>
    Public Property PAMRasterBand() As PAMDatasetPAMRasterBand
        Get
            Return Me.pAMRasterBandField
        End Get
        Set(ByVal value As PAMDatasetPAMRasterBand)
            Me.pAMRasterBandField = value
        End Set
    End Property
End Class

<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)> _
Public Class PAMDatasetMetadata

    Private mDIField As PAMDatasetMetadataMDI

    Private domainField As String

    ''' <summary>
    ''' Holds one MDI child, unlike the band's Metadata property, which is a list.
    ''' </summary>
    Public Property MDI() As PAMDatasetMetadataMDI
        Get
            Return Me.mDIField
        End Get
        Set(ByVal value As PAMDatasetMetadataMDI)
            ' VB names ignore case, so Value here is the setter parameter and the argument is
            ' stored.
            Me.mDIField = Value
        End Set
    End Property

    ''' <summary>
    ''' Written as an attribute of Metadata; a null domain leaves the attribute out.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property domain() As String
        Get
            Return Me.domainField
        End Get
        Set(ByVal value As String)
            Me.domainField = Value
        End Set
    End Property
End Class

<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)> _
Public Class PAMDatasetPAMRasterBand

    Private histogramsField As PAMDatasetPAMRasterBandHistograms

    Private metadataField() As PAMDatasetPAMRasterBandMDI

    Private bandField As Byte

    ''' <summary>
    ''' Histograms maps a single HistItem, so the graph holds one histogram per band.
    ''' </summary>
    Public Property Histograms() As PAMDatasetPAMRasterBandHistograms
        Get
            Return Me.histogramsField
        End Get
        Set(ByVal value As PAMDatasetPAMRasterBandHistograms)
            Me.histogramsField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlArrayItem makes Metadata a wrapper element with one MDI child per entry; with IsNullable
    ''' false, null entries are not written as nil elements.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("MDI", IsNullable:=false)> _
    Public Property Metadata() As PAMDatasetPAMRasterBandMDI()
        Get
            Return Me.metadataField
        End Get
        Set(ByVal value As PAMDatasetPAMRasterBandMDI())
            Me.metadataField = Value
        End Set
    End Property

    ''' <summary>
    ''' As a Byte the band attribute must be an integer from 0 to 255, or reading the document
    ''' fails.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property band() As Byte
        Get
            Return Me.bandField
        End Get
        Set(ByVal value As Byte)
            Me.bandField = Value
        End Set
    End Property
End Class

<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)> _
Public Class PAMDatasetPAMRasterBandHistograms

    Private histItemField As PAMDatasetPAMRasterBandHistogramsHistItem

    Public Property HistItem() As PAMDatasetPAMRasterBandHistogramsHistItem
        Get
            Return Me.histItemField
        End Get
        Set(ByVal value As PAMDatasetPAMRasterBandHistogramsHistItem)
            Me.histItemField = Value
        End Set
    End Property
End Class

''' <summary>
''' The serializer writes these properties as child elements in declaration order: HistMin, HistMax,
''' BucketCount, IncludeOutOfRange, Approximate, HistCounts.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class PAMDatasetPAMRasterBandHistogramsHistItem

    Private histMinField As Decimal

    Private histMaxField As Decimal

    Private bucketCountField As Short

    Private includeOutOfRangeField As Byte

    Private approximateField As Byte

    Private histCountsField As String

    ''' <summary>
    ''' Decimal values are read and written in the XML invariant number format, for example -0.5.
    ''' </summary>
    Public Property HistMin() As Decimal
        Get
            Return Me.histMinField
        End Get
        Set(ByVal value As Decimal)
            Me.histMinField = Value
        End Set
    End Property

    Public Property HistMax() As Decimal
        Get
            Return Me.histMaxField
        End Get
        Set(ByVal value As Decimal)
            Me.histMaxField = Value
        End Set
    End Property

    ''' <summary>
    ''' Short caps the bucket count at 32767; larger text fails to parse.
    ''' </summary>
    Public Property BucketCount() As Short
        Get
            Return Me.bucketCountField
        End Get
        Set(ByVal value As Short)
            Me.bucketCountField = Value
        End Set
    End Property

    ''' <summary>
    ''' These flags are Byte, so the document must hold numbers such as 0 or 1; text such as true
    ''' would fail to parse.
    ''' </summary>
    Public Property IncludeOutOfRange() As Byte
        Get
            Return Me.includeOutOfRangeField
        End Get
        Set(ByVal value As Byte)
            Me.includeOutOfRangeField = Value
        End Set
    End Property

    Public Property Approximate() As Byte
        Get
            Return Me.approximateField
        End Get
        Set(ByVal value As Byte)
            Me.approximateField = Value
        End Set
    End Property

    ''' <summary>
    ''' The counts are kept as one raw string and are never split or checked against BucketCount
    ''' here.
    ''' </summary>
    Public Property HistCounts() As String
        Get
            Return Me.histCountsField
        End Get
        Set(ByVal value As String)
            Me.histCountsField = Value
        End Set
    End Property
End Class

''' <summary>
''' One metadata item, written as &lt;MDI key="…"&gt;text&lt;/MDI&gt;.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class PAMDatasetMetadataMDI

    Private keyField As String

    Private valueField As String

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property key() As String
        Get
            Return Me.keyField
        End Get
        Set(ByVal value As String)
            Me.keyField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlText maps this property to the element's text content rather than to a child element.
    ''' </summary>
    <System.Xml.Serialization.XmlTextAttribute()> _
    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As String)
            ' The parameter named value hides the property Value inside this setter, so the
            ' argument is what gets stored.
            Me.valueField = value
        End Set
    End Property
End Class

''' <summary>
''' One band metadata item, written as &lt;MDI key="…"&gt;text&lt;/MDI&gt; inside the band's
''' Metadata element.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class PAMDatasetPAMRasterBandMDI

    Private keyField As String

    Private valueField As String

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property key() As String
        Get
            Return Me.keyField
        End Get
        Set(ByVal value As String)
            Me.keyField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlTextAttribute()> _
    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As String)
            Me.valueField = value
        End Set
    End Property
End Class
