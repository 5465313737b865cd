' Declares the configuration section that lists web map services. Its Services collection takes
' add, clear and remove entries, and each entry is a ServiceProviderElement with a required Key,
' an optional Url and an optional Ignore flag. The collection creates entries through
' CreateNewElement and identifies them by Key, so Key is what remove entries and lookups match
' against.
Imports System.Configuration

Namespace WebMap.Configuration
Public Class ServiceProviderElement
    Inherits ConfigurationElement

    ''' <summary>
    ''' Key is both required and the element's identity within the collection.
    ''' </summary>
    <ConfigurationProperty("Key", IsRequired:=True, IsKey:=True)>
    Public Property Key() As String
        Get
            Return DirectCast(Me("Key"), String)
        End Get
        Set(value As String)
            Me("Key") = value
        End Set
    End Property

    <ConfigurationProperty("Url", IsRequired:=False)>
    Public Property Url() As String
        Get
            Return DirectCast(Me("Url"), String)
        End Get
        Set(value As String)
            Me("Url") = value
        End Set
    End Property

    <ConfigurationProperty("Ignore", IsRequired:=False)>
    Public Property Ignore() As Boolean
        Get
            ' Reads the stored attribute value; with no DefaultValue declared, a missing Ignore
            ' attribute reads as False.
            Return CBool(Me("Ignore"))
        End Get
        Set(value As Boolean)
            Me("Ignore") = value
        End Set
    End Property
End Class

Public Class ServiceProviderElementCollection
    Inherits ConfigurationElementCollection

    Protected Overrides Function CreateNewElement() As ConfigurationElement
        Return New ServiceProviderElement()
    End Function

    Protected Overrides Function GetElementKey(element As ConfigurationElement) As Object
        ' The base collection calls this to get each element's identity, which is its Key string.
        Return DirectCast(element, ServiceProviderElement).Key
    End Function

    Public Sub Add(serviceConfig As ServiceProviderElement)
        BaseAdd(serviceConfig)
    End Sub

    Public Sub Clear()
        BaseClear()
    End Sub
End Class

Public Class ServiceConfigurationSection
    Inherits ConfigurationSection

    ''' <summary>
    ''' The ConfigurationCollection attribute sets the child element names used in the config file:
    ''' add, clear and remove.
    ''' </summary>
    <ConfigurationProperty("Services", IsDefaultCollection:=False)>
    <ConfigurationCollection(GetType(ServiceProviderElementCollection), AddItemName:="add", ClearItemsName:="clear", RemoveItemName:="remove")>
    Public ReadOnly Property Services() As ServiceProviderElementCollection
        Get
            Return DirectCast(Me("Services"), ServiceProviderElementCollection)
        End Get
    End Property
End Class
End Namespace
