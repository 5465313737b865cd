' User control that lists a web map service's layers in a combo box and switches the map display
' to the chosen one. Setting ImageryPath builds a new WebMapPlugin from the map control, the combo
' box and the path, and hands it to the bound data tree, so DestMapControl and BoundDataTree must
' be set first.
Imports System.Windows.Forms

Public Class ucWebMaps

    Dim _ImageryPath As String
    Dim _DestMapControl As MapDisplayControl
    Private MappingService As WebMapPlugin
    Dim _BoundMapTree As ucDataTree

    ''' <summary>
    ''' Keeps the combo box 100 pixels from the left edge and 20 from the right.
    ''' </summary>
    Private Sub ucWebMaps_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ComboBoxWebLayers.Left = 100
        ComboBoxWebLayers.Width = Me.Width - 120
    End Sub
    Public Property DestMapControl() As MapDisplayControl
        Get
            Return _DestMapControl
        End Get
        Set(ByVal value As MapDisplayControl)
            _DestMapControl = value
        End Set
    End Property

    Public Property ImageryPath() As String
        Get
            Return _ImageryPath
        End Get
        Set(ByVal value As String)
            _ImageryPath = value
            LoadWebMap(value)
        End Set
    End Property

    Public Property BoundDataTree() As ucDataTree
        Get
            Return _BoundMapTree
        End Get
        Set(ByVal value As ucDataTree)
            _BoundMapTree = value
        End Set
    End Property

    Private Sub LoadWebMap(ByVal filepath As String)
        ' The handler is detached while the list is cleared and the plugin is built, so selection
        ' changes during the rebuild do not run it.
        RemoveHandler ComboBoxWebLayers.SelectedIndexChanged, AddressOf ComboBoxWebLayers_SelectedIndexChanged
        ComboBoxWebLayers.Items.Clear()

        MappingService = New WebMapPlugin(_DestMapControl, ComboBoxWebLayers, filepath)
        BoundDataTree.MappingService = MappingService

        AddHandler ComboBoxWebLayers.SelectedIndexChanged, AddressOf ComboBoxWebLayers_SelectedIndexChanged

    End Sub

    Private Sub ComboBoxWebLayers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        MappingService.CurrentProvider = ComboBoxWebLayers.SelectedItem
        MappingService.Map = _DestMapControl

        ' Unchecks every checked .wms node in the tree before the newly selected service is
        ' applied.
        For Each map As TreeNode In _BoundMapTree.TreeView1.Nodes
            If map.Text.EndsWith(".wms") Then
                If map.Checked = True Then
                    map.Checked = False
                End If
            End If
        Next

        MappingService.ServiceSelected(sender)

    End Sub

End Class
