' Handles selection and expansion in the data tree, and the context-menu commands that act on the
' selected layer. On selection, GetIconIndexAndTag classifies the node's file path into a
' LayerSource stored in the node Tag. The handler then picks the node icon and context menu, and
' enables the menu items according to whether the map control's GetLayerInfo succeeds for that
' path. The handlers share state: mActiveLayer, _SelItemPath, SelShpType and SelItemLaySource. The
' menu handlers act on mActiveLayer, so they depend on AfterSelect or BeforeExpand having set it.
' Most raster commands are repeated on _SecondaryMap when one is attached.
Option Compare Text

Imports System.IO
Imports RalbeFen.Structures
Imports RalbeFen.Global_Utils
Imports RalbeFen.GK_Toolbox
Imports RalbeFen.GalleryGlobals
Imports RalbeFen.GK_Toolbox.ucAttributeTable


Partial Public Class ucDataTree
    Inherits System.Windows.Forms.UserControl

#Region "Handles"


    ''' <summary>
    ''' Runs on every node selection. It rebuilds mActiveLayer, the node's Tag and icon,
    ''' _SelItemPath, the tree's context menu and SelShpType, in that order, and finally
    ''' SelItemLaySource.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim mFileName As String = ""
        Dim selectedNodeTag As Integer
        Dim ShapeType As DrawObjectType = DrawObjectType.NotSet
        ' Reset first, so any selection that is not a shapefile of a handled type leaves
        ' SelShpType as NotSet.
        SelShpType = DrawObjectType.NotSet

        ' Example: with _TreeStartPath "C:\Farm\" and a node FullPath of "Field1\yield.shp",
        ' mActiveLayer becomes "C:\Farm\Field1\yield.shp".
        mActiveLayer = Path.Combine(_TreeStartPath, e.Node.FullPath)
        Dim mLayInfo As New LayerSource
        If TreeView1 Is Nothing Then Exit Sub

        'check if use shift key for adding layers
        Dim mIconIndex As Integer
        Dim mLayerTypeSource As LayerSource '= 1 .xml /7 .gkg /11 .jpg /1 .Directory /255 .drive
        ' Both variables are filled by this call from the path. The icon set here remains in
        ' effect for any case below that does not overwrite ImageIndex.
        GetIconIndexAndTag(mActiveLayer, mIconIndex, mLayerTypeSource)
        With e.Node
            .Tag = mLayerTypeSource
            .ImageIndex = mIconIndex
            ' Tag now holds the LayerSource value, so selectedNodeTag is its numeric value and the
            ' Select below compares it against LayerSource members.
            selectedNodeTag = .Tag
            ' Removes the older-style ContextMenu, so the ContextMenuStrip chosen below is the
            ' menu the tree uses.
            TreeView1.ContextMenu = Nothing

            ' The event fires before the icon, menu and SelItemLaySource are updated. Handlers
            ' therefore receive the new path and tag but still see the previous SelItemLaySource.
            RaiseEvent SelectedItemChanged(mActiveLayer, selectedNodeTag)
            DestMapControl.ActiveLayer = mActiveLayer
            ' For a folder, _SelItemPath is the folder itself. For any other node, it is the
            ' folder that contains the file.
            If selectedNodeTag = LayerSource.Directory Then
                'selected item is a direcory
                _SelItemPath = mActiveLayer
                'Set ContextMenu
                TreeView1.ContextMenuStrip = ContextMenuStripFolder

            Else
                'selected item not a directoty
                _SelItemPath = System.IO.Path.GetDirectoryName(mActiveLayer)
            End If

            ' Guarantees a trailing separator, so callers can append a file name directly. For
            ' example, "C:\Farm\Field1" becomes "C:\Farm\Field1\".
            If Not _SelItemPath.EndsWith("\") Then _SelItemPath &= "\"
            ' Each case sets the icon and chooses a menu strip. When GetLayerInfo returns Failure,
            ' every item in that strip is disabled, and then some cases re-enable a recycle item.
            ' When it succeeds, every item is enabled.
            Select Case selectedNodeTag

                Case LayerSource.WMSLayer 'WMS
                    .ImageIndex = 4
                    .SelectedImageIndex = 4
                    ' A checked WMS node gets layer-specific items. Example: a file name
                    ' containing "CIR" shows the three NRG items and hides the three RGB items.
                    ' String.Contains is case-sensitive, so "cir" does not count. An unchecked
                    ' node gets the same strip, with item visibility left as the last checked
                    ' selection set it.
                    If e.Node.Checked Then
                        TreeView1.ContextMenuStrip = ContextMenuStripWMS
                        Dim IsCIR As Boolean = System.IO.Path.GetFileName(mActiveLayer).Contains("CIR")
                        Me.ToolStripMenuItemExTif.Visible = Not IsCIR
                        Me.RGBTifWithVISVIToolStripMenuItem.Visible = Not IsCIR
                        Me.RGBTifWithRedBandToolStripMenuItem.Visible = Not IsCIR
                        Me.NRGTifToolStripMenuItem.Visible = IsCIR
                        Me.NRGTifWithNDVIRToolStripMenuItem.Visible = IsCIR
                        Me.NRGTifWithGreenNDVIToolStripMenuItem.Visible = IsCIR
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuStripWMS
                    End If

                Case LayerSource.JPGFile '4 MBTiles, MBRaster
                    .ImageIndex = 1
                    .SelectedImageIndex = 1
                    'ContextMenu
                    If _DestMapControl.GetLayerInfo(mActiveLayer, mFileName, mLayInfo) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each item As ToolStripMenuItem In Me.ContextMenuMBRaster.Items
                            item.Enabled = False
                        Next
                        Me.mnuRecycleMBRaster.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each item As ToolStripMenuItem In Me.ContextMenuMBRaster.Items
                            item.Enabled = True
                        Next
                    End If

                Case LayerSource.BMPFile 'RASTER ' 7 .tif
                    .ImageIndex = 0
                    .SelectedImageIndex = 0
                    ' Set Context Menu
                    If _DestMapControl.GetLayerInfo(mActiveLayer, mFileName, mLayInfo) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each item As ToolStripItem In Me.ContextMenuStripRaster.Items
                            item.Enabled = False
                        Next
                        RasterRecycleMenuItem5.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each item As ToolStripItem In Me.ContextMenuStripRaster.Items
                            item.Enabled = True
                        Next
                    End If

                Case LayerSource.MB_BMPFile 'RASTER ' 8 .gkg archive
                    .ImageIndex = 0
                    .SelectedImageIndex = 0
                    ' Set Context Menu
                    If _DestMapControl.GetLayerInfo(mActiveLayer, mFileName, mLayInfo) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each item As ToolStripMenuItem In Me.ContextMenuMBRaster.Items
                            item.Enabled = False
                        Next
                        mnuRecycleMBRaster.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each item As ToolStripMenuItem In Me.ContextMenuMBRaster.Items
                            item.Enabled = True
                        Next
                    End If

                Case LayerSource.Surfer6Grid, LayerSource.Surfer7Grid 'Image
                    .ImageIndex = 5
                    .SelectedImageIndex = 5
                    'ContextMenu
                    If _DestMapControl.GetLayerInfo(mActiveLayer, mFileName, mLayInfo) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each item As ToolStripItem In Me.ContextMenuStripRaster.Items
                            item.Enabled = False
                        Next
                        RasterRecycleMenuItem5.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each item As ToolStripItem In Me.ContextMenuStripRaster.Items
                            item.Enabled = True
                        Next
                    End If


                ' This case sets only the selected-state image. The normal image stays as chosen
                ' by GetIconIndexAndTag.
                Case Is = LayerSource.ESRI_ASC_GRID, LayerSource.ESRIFLT 'aIMage
                    .SelectedImageIndex = 5
                    'ContextMenu
                    If _DestMapControl.GetLayerInfo(mActiveLayer, mFileName, mLayInfo) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each item As ToolStripItem In Me.ContextMenuStripRaster.Items
                            item.Enabled = False
                        Next
                        RasterRecycleMenuItem5.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each item As ToolStripItem In Me.ContextMenuStripRaster.Items
                            item.Enabled = True
                        Next
                    End If

                ' Uses the raster menu strip and its recycle item, the same way the image cases
                ' do.
                Case LayerSource.ARXFile 'DB
                    .ImageIndex = 3
                    .SelectedImageIndex = 3
                    'ContextMenu
                    If _DestMapControl.GetLayerInfo(mActiveLayer, mFileName, mLayInfo) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each item As ToolStripItem In Me.ContextMenuStripRaster.Items
                            item.Enabled = False
                        Next
                        RasterRecycleMenuItem5.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each item As ToolStripItem In Me.ContextMenuStripRaster.Items
                            item.Enabled = True
                        Next
                    End If

                ' Handled through the MBRaster strip with the same enable/disable rule as the
                ' other MBRaster cases.
                Case LayerSource.ECWFile  'ExtractFromDB
                    .ImageIndex = 7
                    .SelectedImageIndex = 7
                    'ContextMenu
                    If _DestMapControl.GetLayerInfo(mActiveLayer, mFileName, mLayInfo) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each item As ToolStripMenuItem In Me.ContextMenuMBRaster.Items
                            item.Enabled = False
                        Next
                        mnuRecycleMBRaster.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each item As ToolStripMenuItem In Me.ContextMenuMBRaster.Items
                            item.Enabled = True
                        Next
                    End If

                Case LayerSource.JPEG2000
                    .ImageIndex = 19
                    .SelectedImageIndex = 19

                    'ContextMenu
                    If _DestMapControl.GetLayerInfo(mActiveLayer, mFileName, mLayInfo) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each item As ToolStripMenuItem In Me.ContextMenuMBRaster.Items
                            item.Enabled = False
                        Next
                        mnuRecycleMBRaster.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each item As ToolStripMenuItem In Me.ContextMenuMBRaster.Items
                            item.Enabled = True
                        Next
                    End If

                Case LayerSource.MAPINFOMidMif
                    .ImageIndex = 15
                    .SelectedImageIndex = 15
                    'ContextMenu
                    If _DestMapControl.GetLayerInfo(mActiveLayer, mFileName, mLayInfo) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuStripDrawing
                        For Each item As ToolStripItem In Me.ContextMenuStripDrawing.Items
                            item.Enabled = False
                        Next
                        SendToRecycleBinToolStripMenuItem.Enabled = False
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuStripDrawing
                        For Each item As ToolStripItem In Me.ContextMenuStripDrawing.Items
                            item.Enabled = True
                        Next
                    End If

                Case LayerSource.MAPINFOTab
                    .ImageIndex = 16
                    .SelectedImageIndex = 16
                    'ContextMenu
                    If _DestMapControl.GetLayerInfo(mActiveLayer, mFileName, mLayInfo) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuStripDrawing
                        For Each item As ToolStripItem In Me.ContextMenuStripDrawing.Items
                            item.Enabled = False
                        Next
                        SendToRecycleBinToolStripMenuItem.Enabled = False
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuStripDrawing
                        For Each item As ToolStripItem In Me.ContextMenuStripDrawing.Items
                            item.Enabled = True
                        Next
                    End If

                Case LayerSource.DBFFile
                    .ImageIndex = 17
                    .SelectedImageIndex = 17
                    'ContextMenu
                    If _DestMapControl.GetLayerInfo(mActiveLayer, mFileName, mLayInfo) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuStripDrawing
                        For Each item As ToolStripItem In Me.ContextMenuStripDrawing.Items
                            item.Enabled = False
                        Next
                        SendToRecycleBinToolStripMenuItem.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuStripDrawing
                        For Each item As ToolStripItem In Me.ContextMenuStripDrawing.Items
                            item.Enabled = True
                        Next
                    End If

                ' CSV shares the DBF icon (17) and the same enable rule, with recycle kept
                ' available on failure.
                Case Is = LayerSource.CSVFile
                    .ImageIndex = 17
                    .SelectedImageIndex = 17
                    'ContextMenu
                    If _DestMapControl.GetLayerInfo(mActiveLayer, mFileName, mLayInfo) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuStripDrawing
                        For Each item As ToolStripItem In Me.ContextMenuStripDrawing.Items
                            item.Enabled = False
                        Next
                        SendToRecycleBinToolStripMenuItem.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuStripDrawing
                        For Each item As ToolStripItem In Me.ContextMenuStripDrawing.Items
                            item.Enabled = True
                        Next
                    End If

                Case LayerSource.YieldFile
                    .ImageIndex = 14
                    .SelectedImageIndex = 14
                    'ContextMenu
                    If _DestMapControl.GetLayerInfo(mActiveLayer, mFileName, mLayInfo) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuYield
                        For Each item As ToolStripItem In Me.ContextMenuYield.Items
                            item.Enabled = False
                        Next
                        SendToRecycleBinToolStripMenuItem.Enabled = False
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuYield
                        For Each item As ToolStripItem In Me.ContextMenuYield.Items
                            item.Enabled = True
                        Next
                    End If


                Case LayerSource.SHPFile 'Shp
                    ' Plain concatenation is used here rather than Path.Combine. It relies on
                    ' _TreeStartPath already ending in "\", which BeforeExpand ensures.
                    ShapeType = _DestMapControl.GetSHPType(_TreeStartPath & e.Node.FullPath)
                    ' The icon is chosen by geometry: point 8, line and polyline 9, polygon and
                    ' polygonZ 10, pointZ 12, polylineZ 13. Any other type keeps the icon from
                    ' GetIconIndexAndTag.
                    Select Case ShapeType
                        Case DrawObjectType.Point
                            .ImageIndex = 8
                            .SelectedImageIndex = 8
                        Case DrawObjectType.Line
                            .ImageIndex = 9
                            .SelectedImageIndex = 9
                        Case DrawObjectType.PolyLine
                            .ImageIndex = 9
                            .SelectedImageIndex = 9
                        Case DrawObjectType.Polygon, DrawObjectType.PolygonZ
                            .ImageIndex = 10
                            .SelectedImageIndex = 10
                        Case DrawObjectType.PointZ
                            .ImageIndex = 12
                            .SelectedImageIndex = 12
                        Case DrawObjectType.PolyLineZ
                            .ImageIndex = 13
                            .SelectedImageIndex = 13
                    End Select

                    'ContextMenu
                    If _DestMapControl.GetLayerInfo(mActiveLayer, mFileName, mLayInfo) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuStripDrawing
                        For Each item As ToolStripItem In Me.ContextMenuStripDrawing.Items
                            item.Enabled = False
                        Next
                        SendToRecycleBinToolStripMenuItem.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuStripDrawing
                        For Each item As ToolStripItem In Me.ContextMenuStripDrawing.Items
                            item.Enabled = True
                        Next
                    End If

                    ' Records the geometry for other code through SelShpType. PolyLine is folded
                    ' into Line. PointZ, PolygonZ and unlisted types leave the NotSet value
                    ' assigned at the start.
                    Select Case ShapeType
                        Case DrawObjectType.Point
                            SelShpType = DrawObjectType.Point
                        Case DrawObjectType.Line
                            SelShpType = DrawObjectType.Line
                        Case DrawObjectType.PolyLine
                            SelShpType = DrawObjectType.Line
                        Case DrawObjectType.PolyLineZ
                            SelShpType = DrawObjectType.PolyLineZ
                        Case DrawObjectType.Polygon
                            SelShpType = DrawObjectType.Polygon
                    End Select


                ' Plain TIFF images use icon 2 and the raster strip, with only the recycle item
                ' enabled when the lookup fails.
                Case LayerSource.TIFFile ' Image
                    .ImageIndex = 2
                    .SelectedImageIndex = 2
                    If _DestMapControl.GetLayerInfo(mActiveLayer, mFileName, mLayInfo) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each item As ToolStripItem In Me.ContextMenuStripRaster.Items
                            item.Enabled = False
                        Next
                        RasterRecycleMenuItem5.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each item As ToolStripItem In Me.ContextMenuStripRaster.Items
                            item.Enabled = True
                        Next
                    End If

                ' MB TIFF shares icon 2 with plain TIFF but uses the MBRaster strip and its
                ' recycle item.
                Case LayerSource.MB_TIFFile 'Image - MBRaster
                    .ImageIndex = 2
                    .SelectedImageIndex = 2
                    'ContextMenu
                    If _DestMapControl.GetLayerInfo(mActiveLayer, mFileName, mLayInfo) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each item As ToolStripMenuItem In Me.ContextMenuMBRaster.Items
                            item.Enabled = False
                        Next
                        mnuRecycleMBRaster.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each item As ToolStripMenuItem In Me.ContextMenuMBRaster.Items
                            item.Enabled = True
                        Next
                    End If

                ' SID files use icon 4 and the MBRaster strip with the usual failure rule.
                Case LayerSource.SIDFile 'MBRaster - IMG
                    .ImageIndex = 4
                    .SelectedImageIndex = 4
                    ' Set Context Menu
                    If _DestMapControl.GetLayerInfo(mActiveLayer, mFileName, mLayInfo) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each item As ToolStripMenuItem In Me.ContextMenuMBRaster.Items
                            item.Enabled = False
                        Next
                        mnuRecycleMBRaster.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each item As ToolStripMenuItem In Me.ContextMenuMBRaster.Items
                            item.Enabled = True
                        Next
                    End If

                ' Folders get icon 11. Their context menu was already set to
                ' ContextMenuStripFolder before this Select.
                Case LayerSource.Directory 'Folder
                    .ImageIndex = 11
                    .SelectedImageIndex = 11
                    Dim mMapFolder As New System.IO.DirectoryInfo(_TreeStartPath & .FullPath)
            End Select
        End With

        ' Saved last, so it matches the Tag written at the start of this handler.
        SelItemLaySource = selectedNodeTag
    End Sub

    ''' <summary>
    ''' Fills a node's children on demand. The existing children are cleared and rebuilt from disk
    ''' on every expansion, so the tree reflects the current folder contents.
    ''' </summary>
    Private Sub TreeView1_BeforeExpand(sender As Object, e As TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        ' Keeps the trailing separator that the concatenation in AfterSelect and the file-name
        ' checks rely on.
        If Not _TreeStartPath.EndsWith("\") Then _TreeStartPath &= "\"
        mActiveLayer = Path.Combine(_TreeStartPath, e.Node.FullPath)
        ' Clearing first prevents duplicate children when a node is expanded more than once.
        e.Node.Nodes.Clear()
        Dim mFolder As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(mActiveLayer)
        If mFolder.Exists Then
            ' Convert.ToInt32 turns a Nothing Tag into 0. An untagged node is therefore treated as
            ' a non-folder, and _SelItemPath becomes its parent directory.
            If Convert.ToInt32(e.Node.Tag) = Convert.ToInt32(LayerSource.Directory) Then
                _SelItemPath = mActiveLayer
            Else
                _SelItemPath = System.IO.Path.GetDirectoryName(mActiveLayer)
            End If

            ' Repainting is suspended while AddFolders and then AddFiles add the child nodes, so
            ' folders are listed before files.
            TreeView1.BeginUpdate()
            AddFolders(e.Node)
            AddFiles(e.Node)
            TreeView1.EndUpdate()
        End If

        ' A file node can also expand. Access databases are opened to list their qualifying tables
        ' as child nodes.
        Dim mFile As New System.IO.FileInfo(mActiveLayer)
        If mFile.Exists Then

            ' Lower-casing makes ".MDB" and ".mdb" both match.
            If Path.GetExtension(mActiveLayer).ToLower = ".mdb" Then
                Dim mMDBUtils As New MDBUtils
                Dim mTables As List(Of String) = mMDBUtils.GetTableListFromAccess(mActiveLayer)
                ' Both tables must be present, and List.Contains compares case-sensitively.
                If mTables.Contains("Trucks") And mTables.Contains("Varieties") Then
                    For Each _item In mTables
                        ' Only tables whose names end in "TCYM" and hold at least one record are
                        ' listed. Example: table "FieldTCYM" in C:\Farm\harvest.mdb becomes a node
                        ' keyed "C:\Farm\harvest.mdb|FieldTCYM", shown as "FieldTCYM" with image
                        ' 17 and tagged AccessFile.
                        If _item.EndsWith("TCYM") Then
                            If mMDBUtils.GetRecordCount(mActiveLayer, _item) > 0 Then
                                Dim mNode As TreeNode = e.Node.Nodes.Add(mActiveLayer & "|" & _item, _item, 17)
                                mNode.Tag = LayerSource.AccessFile
                            End If
                        End If
                    Next
                End If
            End If

            TreeView1.EndUpdate()
        End If

    End Sub

    ''' <summary>
    ''' Opens the selected binary yield file in the yield editor, then reloads it into the map. Only
    ''' the ".BYF" extension does any work; the other two cases do nothing.
    ''' </summary>
    Private Sub tsYieldLoadInEditor_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles tsYieldLoadInEditor.Click
        Dim mLayerFile = mActiveLayer
        Dim foLayerFile = New System.IO.FileInfo(mLayerFile)
        ' The extension is upper-cased, and Option Compare Text also makes Select Case compare
        ' strings case-insensitively.
        Dim mExt As String = foLayerFile.Extension.ToUpper
        Select Case mExt
            Case ".BYF"
                Dim mEditor As New YieldEditor
                Dim mTempFile As String = System.IO.Path.GetTempPath & System.IO.Path.GetFileName(mLayerFile)

                'Check for default.set file
                Dim mSetFile As New System.IO.FileInfo(_DestMapControl.FarmFolder & "Default.set")
                ' If the farm has no Default.set, one is written from the embedded resource, with
                ' FileMode.Create creating the file.
                If Not mSetFile.Exists Then
                    Dim myDefaultSet() As Byte = My.Resources._Default.ToArray
                    Dim FS As System.IO.FileStream
                    FS = New System.IO.FileStream(mSetFile.FullName, IO.FileMode.Create)
                    FS.Write(myDefaultSet, 0, myDefaultSet.Length)
                    FS.Close()
                End If

                mTempFile = Path.ChangeExtension(mTempFile, ".byf")

                ' The layer file and the set file are each passed twice. Execution continues with
                ' the reload only after this call returns.
                mEditor.OpenYieldEditor(mLayerFile, mLayerFile, mSetFile.FullName, mSetFile.FullName)
                ' The drawing is marked not dirty before it is removed. It is then loaded again
                ' from the same file and the map redrawn, so the map reflects the file's current
                ' content.
                _DestMapControl.GetAccessToDrawing(mLayerFile).IsDirty = False
                _DestMapControl.RemoveLayer(mLayerFile)
                _DestMapControl.LoadBinaryYieldSitesFile(mLayerFile)
                _DestMapControl.DrawMap()

            Case "GKT_YLD"

            Case "GKT_BYF"

        End Select

    End Sub

    ''' <summary>
    ''' Unchecks the node, then removes the layer from the main map and, if present, the secondary
    ''' map.
    ''' </summary>
    Private Sub UnloadRasterMenuItem4_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles UnloadRasterMenuItem4.Click
        ChangeCheckStatus(mActiveLayer, False)
        _DestMapControl.RemoveLayer(mActiveLayer)
        If _SecondaryMap IsNot Nothing Then
            _SecondaryMap.RemoveLayer(mActiveLayer)
        End If
    End Sub

    ''' <summary>
    ''' Used from the MBRaster menu: raises the layer's drawing order in both maps.
    ''' </summary>
    Private Sub MBRasterBringToFront_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles MBRasterBringToFront.Click
        _DestMapControl.RasterBringToFront(mActiveLayer)
        If _SecondaryMap IsNot Nothing Then
            _SecondaryMap.RasterBringToFront(mActiveLayer)
        End If
    End Sub

    ''' <summary>
    ''' Same operation as the MBRaster handler, wired to the raster menu item.
    ''' </summary>
    Private Sub BringToFrontMenuItem2_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles BringToFrontMenuItem2.Click
        _DestMapControl.RasterBringToFront(mActiveLayer)
        If _SecondaryMap IsNot Nothing Then
            _SecondaryMap.RasterBringToFront(mActiveLayer)
        End If
    End Sub

    ''' <summary>
    ''' Lowers the layer's drawing order in the main map and, if attached, the secondary map.
    ''' </summary>
    Private Sub SendToBackMenuItem3_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles SendToBackMenuItem3.Click
        _DestMapControl.RasterSendToBack(mActiveLayer)
        If _SecondaryMap IsNot Nothing Then
            _SecondaryMap.RasterSendToBack(mActiveLayer)
        End If
    End Sub

    ''' <summary>
    ''' The filter runs on the main map's raster and the main map is redrawn. It then runs
    ''' separately on the secondary map's own raster, only if that map holds a layer at the same
    ''' path.
    ''' </summary>
    Private Sub Filt3x3ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Filt3x3ToolStripMenuItem.Click
        Dim mRaster As GK_RasterLayer = _DestMapControl.GetAccessToRaster(mActiveLayer)
        If mRaster IsNot Nothing Then
            mRaster.LowPass3x3()
            _DestMapControl.DrawMap()
            If _SecondaryMap IsNot Nothing AndAlso _SecondaryMap.GetAccessToRaster(mActiveLayer) IsNot Nothing Then
                _SecondaryMap.GetAccessToRaster(mActiveLayer).LowPass3x3()
                _SecondaryMap.DrawMap()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the 3x3 filter, using the 5x5 low-pass.
    ''' </summary>
    Private Sub Filt5x5ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Filt5x5ToolStripMenuItem.Click
        Dim mRaster As GK_RasterLayer = _DestMapControl.GetAccessToRaster(mActiveLayer)
        If mRaster IsNot Nothing Then
            mRaster.LowPass5x5()
            _DestMapControl.DrawMap()
            If _SecondaryMap IsNot Nothing AndAlso _SecondaryMap.GetAccessToRaster(mActiveLayer) IsNot Nothing Then
                _SecondaryMap.GetAccessToRaster(mActiveLayer).LowPass5x5()
                _SecondaryMap.DrawMap()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns early when the main map has no raster for this path, so the secondary map is then
    ''' left unchanged.
    ''' </summary>
    Private Sub MedianToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MedianToolStripMenuItem.Click
        Dim mRaster As GK_RasterLayer = _DestMapControl.GetAccessToRaster(mActiveLayer)
        If mRaster Is Nothing Then Exit Sub
        mRaster.MedianFilter5x5()
        _DestMapControl.DrawMap()
        If _SecondaryMap IsNot Nothing AndAlso _SecondaryMap.GetAccessToRaster(mActiveLayer) IsNot Nothing Then
            _SecondaryMap.GetAccessToRaster(mActiveLayer).MedianFilter5x5()
            _SecondaryMap.DrawMap()
        End If
    End Sub

    ''' <summary>
    ''' Delegates entirely to the main map's threshold UI; this handler neither redraws nor touches
    ''' the secondary map.
    ''' </summary>
    Private Sub TrimEndValsMenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrimEndValsMenuItem11.Click
        _DestMapControl.UIApplyThreshold(mActiveLayer)
    End Sub


    ''' <summary>
    ''' Runs the main map's math-operation UI on the active raster, then redraws the main map only.
    ''' </summary>
    Private Sub PerformMathOperationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PerformMathOperationToolStripMenuItem.Click
        _DestMapControl.UI_PerformMathOperationToRaster(mActiveLayer)
        _DestMapControl.DrawMap()
    End Sub

#End Region

End Class
