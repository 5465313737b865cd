Option Compare Text

Imports System.Configuration
Imports BruTile
Imports BruTile.Cache
Imports BruTile.Predefined
Imports BruTile.Web

Namespace WebMap
    ''' <summary>
    ''' Builds the basemap providers. The tile services and their URLs come from the settings:
    ''' the "serviceProviders" section of the program's configuration (ServiceConfigurationSection),
    ''' one add element per service with Key (the name shown), Url (a tile URL holding {x}, {y}
    ''' and {z}) and Ignore. WMS providers take their server from a .wms file (SaveAndLoadWMS).
    ''' </summary>
    Public Class ServiceProviderFactory

        Private Const SectionName As String = "serviceProviders"

        ''' <summary>The last provider made here under each name, so GetServiceByName finds it again.</summary>
        Private Shared ReadOnly _created As New List(Of ServiceProvider)

        ''' <summary>
        ''' One tile provider per service of the settings that is not ignored; none when the
        ''' program's configuration has no such section.
        ''' </summary>
        Public Shared Function GetDefaultServiceProviders() As List(Of ServiceProvider)
            Dim providers As New List(Of ServiceProvider)
            Dim section As Configuration.ServiceConfigurationSection = TryCast(ConfigurationManager.GetSection(SectionName), Configuration.ServiceConfigurationSection)
            If section IsNot Nothing Then
                For Each element As Configuration.ServiceProviderElement In section.Services
                    If Not element.Ignore Then
                        providers.Add(Create(element.Key, element.Url))
                    End If
                Next
            End If
            Return providers
        End Function

        ''' <summary>
        ''' A tile provider named name fetching web mercator tiles from url. A url of Nothing is
        ''' looked up in the settings by name; without one the provider has no source.
        ''' </summary>
        Public Shared Function Create(ByVal name As String, ByVal url As String) As ServiceProvider
            If url Is Nothing Then
                Dim section As Configuration.ServiceConfigurationSection = TryCast(ConfigurationManager.GetSection(SectionName), Configuration.ServiceConfigurationSection)
                If section IsNot Nothing Then
                    For Each element As Configuration.ServiceProviderElement In section.Services
                        If element.Key = name Then url = element.Url
                    Next
                End If
            End If

            Dim provider As ServiceProvider
            If url Is Nothing Then
                provider = New ServiceProvider(name)
            Else
                provider = New BrutileServiceProvider(name, New TileSource(New WebTileProvider(url), New GlobalSphericalMercator()), New MemoryCache(Of Byte()))
            End If
            Register(provider)
            Return provider
        End Function

        ''' <summary>
        ''' A WMS provider whose server is picked, when it is selected, from the .wms files under
        ''' countyPath.
        ''' </summary>
        Public Shared Function CreateWMS(ByVal name As String, ByVal countyPath As String) As WMS.WmsServiceProvider
            Dim provider As New WMS.WmsServiceProvider(name) With {.NeedConfigure = True}
            provider.Configure = Function()
                                     Using dlg As New OpenFileDialog With {.InitialDirectory = countyPath, .Filter = "WMS server (*.wms)|*.wms"}
                                         If dlg.ShowDialog() <> DialogResult.OK Then
                                             Return False
                                         End If
                                         provider.Data = SaveAndLoadWMS.ReadWMSservers(dlg.FileName)
                                         Return provider.Data IsNot Nothing
                                     End Using
                                 End Function
            Register(provider)
            Return provider
        End Function

        ''' <summary>A WMS provider over a server already read from a .wms file.</summary>
        Public Shared Function GetSavedtWMSServiceProviders(ByVal name As String, ByVal wmsInfo As WMS.WmsInfo) As WMS.WmsServiceProvider
            Dim provider As New WMS.WmsServiceProvider(name) With {.Data = wmsInfo}
            Register(provider)
            Return provider
        End Function

        ''' <summary>
        ''' The provider of that name among the services of the settings, else the last one made
        ''' here with that name; Nothing when there is none.
        ''' </summary>
        Public Shared Function GetServiceByName(ByVal name As String) As ServiceProvider
            For Each provider As ServiceProvider In GetDefaultServiceProviders()
                If provider.Name = name Then Return provider
            Next
            SyncLock _created
                Return _created.LastOrDefault(Function(p) p.Name = name)
            End SyncLock
        End Function

        Private Shared Sub Register(ByVal provider As ServiceProvider)
            SyncLock _created
                _created.RemoveAll(Function(p) p.Name = provider.Name)
                _created.Add(provider)
            End SyncLock
        End Sub

    End Class
End Namespace
