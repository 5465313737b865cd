Namespace WebMap.Resources
    
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend Class WMResources
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '<summary>
    '  Returns the cached ResourceManager instance used by this class.
    '</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("RalbeFen.WMResources", GetType(WMResources).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '<summary>
    '  Overrides the current thread's CurrentUICulture property for all
    '  resource lookups using this strongly typed resource class.
    '</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    Friend Shared ReadOnly Property BingAerial() As String
        Get
            Return ResourceManager.GetString("BingAerial", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property BingHybrid() As String
        Get
            Return ResourceManager.GetString("BingHybrid", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property BingRoads() As String
        Get
            Return ResourceManager.GetString("BingRoads", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property EsriShadedRelief() As String
        Get
            Return ResourceManager.GetString("EsriShadedRelief", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property EsriWorldHydroBasemap() As String
        Get
            Return ResourceManager.GetString("EsriWorldHydroBasemap", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property EsriWorldImagery() As String
        Get
            Return ResourceManager.GetString("EsriWorldImagery", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property EsriWorldStreetMap() As String
        Get
            Return ResourceManager.GetString("EsriWorldStreetMap", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property EsriWorldTopo() As String
        Get
            Return ResourceManager.GetString("EsriWorldTopo", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GoogleLabels() As String
        Get
            Return ResourceManager.GetString("GoogleLabels", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GoogleMap() As String
        Get
            Return ResourceManager.GetString("GoogleMap", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GoogleSatellite() As String
        Get
            Return ResourceManager.GetString("GoogleSatellite", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property GoogleTerrain() As String
        Get
            Return ResourceManager.GetString("GoogleTerrain", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Legend_Title() As String
        Get
            Return ResourceManager.GetString("Legend_Title", resourceCulture)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend Shared ReadOnly Property nodata() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("nodata", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property None() As String
        Get
            Return ResourceManager.GetString("None", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Opacity_Box_Text() As String
        Get
            Return ResourceManager.GetString("Opacity_Box_Text", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Opacity_Box_ToolTip() As String
        Get
            Return ResourceManager.GetString("Opacity_Box_ToolTip", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property OpenStreetMap() As String
        Get
            Return ResourceManager.GetString("OpenStreetMap", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Panel_Name() As String
        Get
            Return ResourceManager.GetString("Panel_Name", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Service_Box_ToolTip() As String
        Get
            Return ResourceManager.GetString("Service_Box_ToolTip", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property WMSMap() As String
        Get
            Return ResourceManager.GetString("WMSMap", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property YahooHybrid() As String
        Get
            Return ResourceManager.GetString("YahooHybrid", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property YahooNormal() As String
        Get
            Return ResourceManager.GetString("YahooNormal", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property YahooSatellite() As String
        Get
            Return ResourceManager.GetString("YahooSatellite", resourceCulture)
        End Get
    End Property
End Class
End Namespace
