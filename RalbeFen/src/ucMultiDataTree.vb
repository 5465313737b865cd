''' <summary>
''' A user control that shows three data trees (field data, county data and satellite images) on one
''' tab control and re-raises their layer, selection, grid and AgriImagis events as its own, so a
''' host subscribes in one place. Map controls, the grid flag and start paths set here are passed
''' down to the child trees. Layer added and removed notices from the destination map go back to
''' each tree whose start path begins the layer name. Setting the county start path builds a web map
''' plugin tied to the web services combo box. A change of selection there unchecks the county
''' tree's ".wms" nodes before handing the choice to the plugin.
''' </summary>
Public Class ucMultiDataTree
    Public Event CreateGridFromPoints(ByVal SelectedItem As String)
    Public Event CreateGridFromPolygons(ByVal SelectedItem As String)

    Public Event LayerAdded(ByVal LayerName As String)
    Public Event LayerRemoved(ByVal LayerName As String)
    Public Event SelectedItemChanged(ByVal SelectedItem As String, ByVal SelTag As Structures.LayerSource)

    Public Event OpenAgriImagis(ByVal Client As String, ByVal Grower As String, ByVal Farm As String, ByVal Field As String, ByVal SHPFile As String)

    Private _SmallFormat As Boolean
    Private _GridEnabled As Boolean = False

    Dim SelItemLaySource As Structures.LayerSource
    Private _FieldTreeStartPath As String
    Private _CountyDataTreeStartPath As String
    Private _SatelliteImageTreeStartPath As String

    Private _SelItemPath As String
    ''' <summary>
    ''' Stays Nothing until CountyDataTreeStartPath is set to a non-Nothing value. The combo box
    ''' handler that uses it is only attached inside LoadWebMap, after it is created.
    ''' </summary>
    Dim MappingService As WebMapPlugin

    ''' <summary>
    ''' The handler is detached while the combo box is cleared and the plugin, which is given the
    ''' combo box, is built, so the changes to its items and selection made then do not fire
    ''' cb_WebServices_SelectedIndexChanged. Removing first also keeps repeated calls from attaching
    ''' the handler twice.
    ''' </summary>
    Private Sub LoadWebMap(ByVal filepath As String)
        RemoveHandler cb_WebServices.SelectedIndexChanged, AddressOf cb_WebServices_SelectedIndexChanged
        cb_WebServices.Items.Clear()
        MappingService = New RalbeFen.WebMapPlugin(_DestMapControl, cb_WebServices, filepath)
        ' The county tree and this control share one plugin instance.
        CountyDataTree.MappingService = MappingService
        AddHandler cb_WebServices.SelectedIndexChanged, AddressOf cb_WebServices_SelectedIndexChanged
    End Sub

#Region "These are my events"

    Private Sub FieldDataTree_CreateGridFromPoints(ByVal SelectedItem As String) Handles FieldDataTree.CreateGridFromPoints
        RaiseEvent CreateGridFromPoints(SelectedItem)
    End Sub

    Private Sub FieldDataTree_CreateGridFromPolygons(ByVal SelectedItem As String) Handles FieldDataTree.CreateGridFromPolygons
        RaiseEvent CreateGridFromPolygons(SelectedItem)
    End Sub

    Private Sub FieldDataTree_LayerAdded(ByVal LayerName As String) Handles FieldDataTree.LayerAdded
        RaiseEvent LayerAdded(LayerName)
    End Sub

    Private Sub FieldDataTree_LayerRemoved(ByVal LayerName As String) Handles FieldDataTree.LayerRemoved
        RaiseEvent LayerRemoved(LayerName)
    End Sub

    ''' <summary>
    ''' The child's OutputPath argument is dropped because this control's event has no such
    ''' parameter.
    ''' </summary>
    Private Sub FieldDataTree_OpenAgriImagis(ByVal Client As String, ByVal Grower As String, ByVal Farm As String, ByVal Field As String, ByVal SHPFile As String, ByVal OutputPath As String) Handles FieldDataTree.OpenAgriImagis
        RaiseEvent OpenAgriImagis(Client, Grower, Farm, Field, SHPFile)
    End Sub

    Private Sub FieldDataTree_SelectedItemChanged(ByVal SelectedItem As String, ByVal SelTag As RalbeFen.Structures.LayerSource) Handles FieldDataTree.SelectedItemChanged
        RaiseEvent SelectedItemChanged(SelectedItem, SelTag)
    End Sub

    Private Sub CountyDataTree_LayerAdded(ByVal LayerName As String) Handles CountyDataTree.LayerAdded
        RaiseEvent LayerAdded(LayerName)
    End Sub

    Private Sub CountyDataTree_LayerRemoved(ByVal LayerName As String) Handles CountyDataTree.LayerRemoved
        RaiseEvent LayerRemoved(LayerName)
    End Sub

    Private Sub CountyDataTree_SelectedItemChanged(ByVal SelectedItem As String, ByVal SelTag As RalbeFen.Structures.LayerSource) Handles CountyDataTree.SelectedItemChanged
        RaiseEvent SelectedItemChanged(SelectedItem, SelTag)
    End Sub

    Private Sub SatelliteImageTree_LayerAdded(ByVal LayerName As String) Handles SatelliteImageTree.LayerAdded
        RaiseEvent LayerAdded(LayerName)
    End Sub

    Private Sub SatelliteImageTree_LayerRemoved(ByVal LayerName As String) Handles SatelliteImageTree.LayerRemoved
        RaiseEvent LayerRemoved(LayerName)
    End Sub

    Private Sub SatelliteImageTree_SelectedItemChanged(ByVal SelectedItem As String, ByVal SelTag As RalbeFen.Structures.LayerSource) Handles SatelliteImageTree.SelectedItemChanged
        RaiseEvent SelectedItemChanged(SelectedItem, SelTag)
    End Sub

#End Region

#Region "These are subscriptions to the events from the map display control"

    Private WithEvents _DestMapControl As RalbeFen.MapDisplayControl
    Private WithEvents _SecondaryMap As RalbeFen.MapDisplayControl

    ''' <summary>
    ''' Each tree is tested on its own rather than with ElseIf. A name that starts with more than
    ''' one start path, for example when one path is a prefix of another, reaches every matching
    ''' tree. A tree whose start path is Nothing receives nothing.
    ''' </summary>
    Private Sub DestMapControl_LayerAdded(ByVal LayerName As String) Handles _DestMapControl.LayerAdded
        If Not LayerName Is Nothing Then
            If Not FieldDataTree.TreeStartPath Is Nothing Then
                If LayerName.StartsWith(FieldDataTree.TreeStartPath) Then FieldDataTree.mDestMapControl_LayerAdded(LayerName)
            End If
            If Not CountyDataTree.TreeStartPath Is Nothing Then
                If LayerName.StartsWith(CountyDataTree.TreeStartPath) Then CountyDataTree.mDestMapControl_LayerAdded(LayerName)
            End If
            If Not SatelliteImageTree.TreeStartPath Is Nothing Then
                If LayerName.StartsWith(SatelliteImageTree.TreeStartPath) Then SatelliteImageTree.mDestMapControl_LayerAdded(LayerName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Routes the name by the same prefix rule as DestMapControl_LayerAdded.
    ''' </summary>
    Private Sub DestMapControl_LayerRemoved(ByVal LayerName As String) Handles _DestMapControl.LayerRemoved
        If Not FieldDataTree.TreeStartPath Is Nothing Then
            If LayerName.StartsWith(FieldDataTree.TreeStartPath) Then FieldDataTree.mDestMapControl_LayerRemoved(LayerName)
        End If
        If Not CountyDataTree.TreeStartPath Is Nothing Then
            If LayerName.StartsWith(CountyDataTree.TreeStartPath) Then CountyDataTree.mDestMapControl_LayerRemoved(LayerName)
        End If
        If Not SatelliteImageTree.TreeStartPath Is Nothing Then
            If LayerName.StartsWith(SatelliteImageTree.TreeStartPath) Then SatelliteImageTree.mDestMapControl_LayerRemoved(LayerName)
        End If
    End Sub
#End Region

    Public Property SmallFormat() As Boolean
        Get
            Return _SmallFormat
        End Get
        Set(ByVal value As Boolean)
            _SmallFormat = value
            ' Sets the tab header height to 36 in normal format and 24 in small format. The width
            ' of 100 holds only until the next Resize, which recomputes it from the control's
            ' width.
            If Not value Then TabControl1.ItemSize = New Size(100, 36) Else TabControl1.ItemSize = New Size(100, 24)
        End Set
    End Property

    Public Property GridEnabled() As Boolean
        Get
            Return _GridEnabled
        End Get
        Set(ByVal value As Boolean)
            _GridEnabled = value
            ' The same value goes to all three trees. The stored field only serves the getter.
            FieldDataTree.GridEnabled = value
            CountyDataTree.GridEnabled = value
            SatelliteImageTree.GridEnabled = value
        End Set
    End Property

    Public Property DestMapControl() As RalbeFen.MapDisplayControl
        Get
            Return _DestMapControl
        End Get
        Set(ByVal value As RalbeFen.MapDisplayControl)
            ' Because the field is declared WithEvents, assigning it moves the Handles
            ' subscriptions above to the new map control.
            _DestMapControl = value
            FieldDataTree.DestMapControl = value
            CountyDataTree.DestMapControl = value
            SatelliteImageTree.DestMapControl = value
        End Set
    End Property

    Public Property SecondaryMap() As RalbeFen.MapDisplayControl
        Get
            Return _SecondaryMap
        End Get
        Set(ByVal value As RalbeFen.MapDisplayControl)
            _SecondaryMap = value
            FieldDataTree.SecondaryMap = value
            CountyDataTree.SecondaryMap = value
            SatelliteImageTree.SecondaryMap = value
        End Set
    End Property

    Public Property FieldTreeStartPath() As String
        Get
            Return _FieldTreeStartPath
        End Get
        Set(ByVal value As String)
            _FieldTreeStartPath = value
            FieldDataTree.TreeStartPath = value
        End Set
    End Property

    Public Property CountyDataTreeStartPath() As String
        Get
            Return _CountyDataTreeStartPath
        End Get
        Set(ByVal value As String)
            _CountyDataTreeStartPath = value
            CountyDataTree.TreeStartPath = value
            ' Each non-Nothing value rebuilds the web map plugin and reloads the combo box from
            ' the new path. Setting Nothing leaves any earlier plugin in place.
            If _CountyDataTreeStartPath IsNot Nothing Then LoadWebMap(value)
        End Set
    End Property

    Public Property SatelliteImageTreeStartPath() As String
        Get
            Return _SatelliteImageTreeStartPath
        End Get
        Set(ByVal value As String)
            _SatelliteImageTreeStartPath = value
            SatelliteImageTree.TreeStartPath = value
        End Set
    End Property


    Private Sub ucMultiDataTree_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Divides by 3.2 so that three tabs fit with some space to spare. For example, a width of
        ' 320 gives 100, and 321 gives 100.3125, which rounds to 100.
        Dim wid As Integer = CInt(TabControl1.Width / 3.2)
        ' Unlike the SmallFormat setter, the width here follows the control's size, while the
        ' height still depends on the format flag.
        Dim sz As New Size(wid, If(_SmallFormat, 24, 36))
        TabControl1.ItemSize = sz
    End Sub

    Private Sub cb_WebServices_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The items are taken to be the service provider objects placed in the combo box by the
        ' plugin.
        MappingService.CurrentProvider = CType(cb_WebServices.SelectedItem, RalbeFen.WebMap.ServiceProvider)
        ' Points the plugin at the current destination map again, since DestMapControl may have
        ' been replaced after the plugin was created in LoadWebMap.
        MappingService.Map = _DestMapControl

        ' Only the top-level nodes of the county tree are examined. Any checked ".wms" entry is
        ' cleared before the provider switch.
        For Each itm As TreeNode In CountyDataTree.TreeView1.Nodes
            If itm.Text.EndsWith(".wms") Then
                If itm.Checked Then itm.Checked = False
            End If
        Next

        ' Passes the combo box itself as the sender to the plugin.
        Me.MappingService.ServiceSelected(sender)
    End Sub


    ''' <summary>
    ''' InitializeComponent creates the tab control and the three child trees that the property
    ''' setters write to, so those setters only work after construction.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub
End Class
