' Handles a mouse click on a node of the data tree. It builds the node's full path, announces the
' new selection through SelectedItemChanged, makes that path the destination map control's active
' layer, and records the folder that holds the selection. The node's integer Tag then picks the
' node's icon and the context menu strip the tree shows. For most layer tags, GetLayerInfo on the
' map control sets the menu state: on failure every item is disabled and a few entries are turned
' back on, and on success every item is enabled. The clicked shapefile's geometry kind and the
' clicked tag are left in SelShpType and SelItemLaySource for other members to read.
Imports RalbeFen.Structures

Partial Public Class ucDataTree
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' NodeMouseClick is raised for any mouse button, so a right-click runs the same selection and
    ''' menu preparation as a left-click.
    ''' </summary>
    Private Sub TreeView1_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        Dim clickedNodeTag As Integer
        ' Only filled in the Shapefile case, where it picks both the icon and SelShpType.
        Dim shpType As RalbeFen.Structures.DrawObjectType
        ' These two are only passed to GetLayerInfo; this handler reads nothing but the call's
        ' result code.
        Dim pLayerNickName As String = ""
        Dim pLaySource As LayerSource

        ' Reset first, so a click on anything but a point, line or polygon shapefile leaves the
        ' shape kind as NotSet.
        SelShpType = Structures.DrawObjectType.NotSet

        ' Path.Combine joins the tree root and the node path, for example "C:\Maps" and
        ' "Roads\roads.shp" give "C:\Maps\Roads\roads.shp"; if FullPath were rooted, Combine would
        ' return it alone.
        mActiveLayer = System.IO.Path.Combine(_TreeStartPath, e.Node.FullPath)
        With e.Node
            ' Tag is an Object that is converted to Integer here; a node with no Tag (Nothing)
            ' converts to 0.
            clickedNodeTag = .Tag
            ' Only the older ContextMenu property is cleared. ContextMenuStrip keeps the previous
            ' click's strip until a branch below replaces it, so a tag with no matching case that
            ' is not a directory keeps the earlier strip.
            Me.TreeView1.ContextMenu = Nothing
            ' Subscribers receive the new path and tag before the map control's ActiveLayer, the
            ' node icon and the menus are updated.
            RaiseEvent SelectedItemChanged(mActiveLayer, clickedNodeTag)

            DestMapControl.ActiveLayer = mActiveLayer
            ' A Directory tag makes the clicked entry itself the selection folder. For any other tag
            ' the entry's parent directory is used.
            If clickedNodeTag = LayerSource.Directory Then
                _SelItemPath = mActiveLayer
                ' If a case in the Select below matches the same tag value, that case assigns its
                ' own strip and replaces this one.
                TreeView1.ContextMenuStrip = ContextMenuStripFolder
            Else
                _SelItemPath = IO.Path.GetDirectoryName(mActiveLayer)
            End If
            ' Guarantees a trailing separator. For example, "C:\Maps\Roads\roads.shp" gives the
            ' directory "C:\Maps\Roads", which becomes "C:\Maps\Roads\".
            If _SelItemPath.EndsWith("\") = False Then _SelItemPath = _SelItemPath & "\"

            ' Cases mix enuItemType and LayerSource members and compare by their integer values;
            ' Select Case runs only the first case whose value matches the tag.
            Select Case clickedNodeTag
                ' Bounding rasters use the multiband raster menu. Each layer case below follows
                ' the same pattern: set the icon, choose a strip, then enable or disable its items
                ' by the GetLayerInfo result.
                Case enuItemType.RasterBounding
                    .SelectedImageIndex = enuTreeItemType.BoundingRaster
                    .ImageIndex = enuTreeItemType.BoundingRaster

                    ' When the map control cannot report layer info for this path, the whole menu
                    ' is greyed out except for the entries re-enabled after the loop.
                    If _DestMapControl.GetLayerInfo(mActiveLayer, pLayerNickName, pLaySource) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each item As ToolStripMenuItem In ContextMenuMBRaster.Items
                            item.Enabled = False
                        Next
                        ' Set after the loop so the disabling pass does not switch it off again,
                        ' and the recycle action stays available when layer info fails.
                        mnuRecycleMBRaster.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each item As ToolStripMenuItem In ContextMenuMBRaster.Items
                            item.Enabled = True
                        Next
                    End If
                   
                ' ECW images use icon 1 when unselected and icon 0 when selected, so the node's
                ' picture changes when it is selected.
                Case enuItemType.EcwCompressedImage
                    .ImageIndex = 1
                    .SelectedImageIndex = 0
                    ' ECW images use the general raster strip, whose recycle entry is
                    ' RasterRecycleMenuItem5.
                    If _DestMapControl.GetLayerInfo(mActiveLayer, pLayerNickName, pLaySource) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each item As ToolStripItem In ContextMenuStripRaster.Items
                            item.Enabled = False
                        Next

                        RasterRecycleMenuItem5.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each item As ToolStripItem In ContextMenuStripRaster.Items
                            item.Enabled = True
                        Next
                    End If
                

                ' Pour point rasters use icon 0 in both states and the multiband raster menu.
                Case enuItemType.PourointRaster
                    .ImageIndex = 0
                    .SelectedImageIndex = 0
                    If _DestMapControl.GetLayerInfo(mActiveLayer, pLayerNickName, pLaySource) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each item As ToolStripItem In ContextMenuMBRaster.Items
                            item.Enabled = False
                        Next

                        mnuRecycleMBRaster.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each item As ToolStripItem In ContextMenuMBRaster.Items
                            item.Enabled = True
                        Next
                    End If
                ' Surfer 6 and 7 grids share icon 5 and the raster menu.
                Case LayerSource.Surfer6Grid, LayerSource.Surfer7Grid
                    .ImageIndex = 5
                    .SelectedImageIndex = 5
                    If _DestMapControl.GetLayerInfo(mActiveLayer, pLayerNickName, pLaySource) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each item As ToolStripItem In ContextMenuStripRaster.Items
                            item.Enabled = False
                        Next

                        RasterRecycleMenuItem5.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each item As ToolStripItem In ContextMenuStripRaster.Items
                            item.Enabled = True
                        Next
                    End If
                ' ESRI float and ASCII grids use the same icon and menu as the Surfer grids.
                Case LayerSource.ESRIFLT, LayerSource.ESRI_ASC_GRID
                    .ImageIndex = 5
                    .SelectedImageIndex = 5
                    If _DestMapControl.GetLayerInfo(mActiveLayer, pLayerNickName, pLaySource) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each item As ToolStripItem In ContextMenuStripRaster.Items
                            item.Enabled = False
                        Next

                        RasterRecycleMenuItem5.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each item As ToolStripItem In ContextMenuStripRaster.Items
                            item.Enabled = True
                        Next
                    End If
                ' DEM rasters take the DEM icon but the general raster strip rather than the
                ' multiband one.
                Case enuItemType.DEM
                    .ImageIndex = enuTreeItemType.DEMRaster
                    .SelectedImageIndex = enuTreeItemType.DEMRaster
                    If _DestMapControl.GetLayerInfo(mActiveLayer, pLayerNickName, pLaySource) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each item As ToolStripItem In ContextMenuStripRaster.Items
                            item.Enabled = False
                        Next

                        RasterRecycleMenuItem5.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each item As ToolStripItem In ContextMenuStripRaster.Items
                            item.Enabled = True
                        Next
                    End If
                ' Basin and watershed DEM results use the multiband raster menu, with its recycle
                ' entry kept on when layer info fails.
                Case enuItemType.DEMBasin
                    .ImageIndex = enuTreeItemType.DEMBasinRaster
                    .SelectedImageIndex = enuTreeItemType.DEMBasinRaster
                    If _DestMapControl.GetLayerInfo(mActiveLayer, pLayerNickName, pLaySource) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each item As ToolStripMenuItem In ContextMenuMBRaster.Items
                            item.Enabled = False
                        Next

                        mnuRecycleMBRaster.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each item As ToolStripMenuItem In ContextMenuMBRaster.Items
                            item.Enabled = True
                        Next
                    End If
                Case enuItemType.DEMWatershped
                    .ImageIndex = enuTreeItemType.DEMWatershedded
                    .SelectedImageIndex = enuTreeItemType.DEMWatershedded
                    If _DestMapControl.GetLayerInfo(mActiveLayer, pLayerNickName, pLaySource) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each item As ToolStripMenuItem In ContextMenuMBRaster.Items
                            item.Enabled = False
                        Next

                        mnuRecycleMBRaster.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each item As ToolStripMenuItem In ContextMenuMBRaster.Items
                            item.Enabled = True
                        Next
                    End If

                ' Shapefiles take their icon from the file's geometry kind rather than from the
                ' tag.
                Case enuItemType.Shapefile
                    ' Asks the map control for the geometry kind of the file under the tree root.
                    shpType = _DestMapControl.GetSHPType(_TreeStartPath & e.Node.FullPath)
                    ' Point 8, line or polyline 9, PolyLineZ 13, polygon or PolygonZ 10, PointZ
                    ' 12. Any other kind leaves the node's icon as it was.
                    Select Case shpType
                        Case Structures.DrawObjectType.Point
                            .ImageIndex = 8
                            .SelectedImageIndex = 8
                        Case Structures.DrawObjectType.Line, Structures.DrawObjectType.PolyLine
                            .ImageIndex = 9
                            .SelectedImageIndex = 9
                        Case DrawObjectType.PolyLineZ
                            .ImageIndex = 13
                            .SelectedImageIndex = 13
                        Case Structures.DrawObjectType.Polygon, Structures.DrawObjectType.PolygonZ
                            .ImageIndex = 10
                            .SelectedImageIndex = 10
                        Case Structures.DrawObjectType.PointZ
                            .ImageIndex = 12
                            .SelectedImageIndex = 12

                    End Select
                    ' Shapefiles and the drawing items below use the drawing strip, whose recycle
                    ' entry is SendToRecycleBinToolStripMenuItem.
                    If _DestMapControl.GetLayerInfo(mActiveLayer, pLayerNickName, pLaySource) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuStripDrawing
                        For Each item As ToolStripItem In ContextMenuStripDrawing.Items
                            item.Enabled = False
                        Next

                        SendToRecycleBinToolStripMenuItem.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuStripDrawing
                        For Each item As ToolStripItem In ContextMenuStripDrawing.Items
                            item.Enabled = True
                        Next
                    End If
                    ' Reduces the geometry to the kinds other code reads from SelShpType: PolyLine
                    ' is stored as Line. PointZ and PolygonZ match no case here, so they keep the
                    ' NotSet set at the start even though they got icons above.
                    Select Case shpType
                        Case Structures.DrawObjectType.Point
                            SelShpType = DrawObjectType.Point
                        Case Structures.DrawObjectType.Line, Structures.DrawObjectType.PolyLine
                            SelShpType = DrawObjectType.Line
                        Case Structures.DrawObjectType.PolyLineZ
                            SelShpType = DrawObjectType.PolyLineZ
                        Case Structures.DrawObjectType.Polygon
                            SelShpType = DrawObjectType.Polygon

                    End Select


                ' Arc grids use their own icon and the general raster strip.
                Case enuItemType.ArcGrid

                    .ImageIndex = enuTreeItemType.ArcGrid
                    .SelectedImageIndex = enuTreeItemType.ArcGrid
                    If _DestMapControl.GetLayerInfo(mActiveLayer, pLayerNickName, pLaySource) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each item As ToolStripItem In ContextMenuStripRaster.Items
                            item.Enabled = False
                        Next

                        RasterRecycleMenuItem5.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each item As ToolStripItem In ContextMenuStripRaster.Items
                            item.Enabled = True
                        Next
                    End If

                ' Multiband rasters reuse the ArcGrid icon. The strip is assigned before the If,
                ' so both branches work on the multiband raster menu.
                Case enuItemType.MultibandRaster
                    .ImageIndex = enuTreeItemType.ArcGrid
                    .SelectedImageIndex = enuTreeItemType.ArcGrid
                    TreeView1.ContextMenuStrip = ContextMenuMBRaster
                    If _DestMapControl.GetLayerInfo(mActiveLayer, pLayerNickName, pLaySource) = eResult.Failure Then

                        For Each item As ToolStripMenuItem In ContextMenuMBRaster.Items
                            item.Enabled = False
                        Next

                        mnuRecycleMBRaster.Enabled = True
                        ' On failure, the TIF extraction entry is also turned back on along with
                        ' recycle.
                        mnuExtractFromTIF.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each item As ToolStripMenuItem In ContextMenuMBRaster.Items
                            item.Enabled = True
                        Next
                    End If

                ' WMTS layers use the WMTS icon and the multiband raster menu.
                Case enuItemType.WMTS
                    .ImageIndex = enuTreeItemType.WMTSImage
                    .SelectedImageIndex = enuTreeItemType.WMTSImage
                    If _DestMapControl.GetLayerInfo(mActiveLayer, pLayerNickName, pLaySource) = eResult.Failure Then
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each item As ToolStripMenuItem In ContextMenuMBRaster.Items
                            item.Enabled = False
                        Next

                        mnuRecycleMBRaster.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each item As ToolStripMenuItem In ContextMenuMBRaster.Items
                            item.Enabled = True
                        Next
                    End If
                ' Leaves the node's icon unchanged. On failure the recycle entry is also switched
                ' off, so every drawing menu item stays disabled.
                Case Structures.enuItemType.ShapeNoFild
                    If _DestMapControl.GetLayerInfo(mActiveLayer, pLayerNickName, pLaySource) = eResult.Failure Then
                        Me.TreeView1.ContextMenuStrip = Me.ContextMenuStripDrawing
                        For Each item As ToolStripItem In ContextMenuStripDrawing.Items
                            item.Enabled = False
                        Next

                        SendToRecycleBinToolStripMenuItem.Enabled = False
                    Else
                        Me.TreeView1.ContextMenuStrip = Me.ContextMenuStripDrawing
                        For Each item As ToolStripItem In ContextMenuStripDrawing.Items
                            item.Enabled = True
                        Next
                    End If
                ' Single-point shapefiles behave like ShapeNoFild: the icon is not changed, and
                ' every drawing menu item, recycle included, is disabled when layer info fails.
                Case Structures.enuItemType.ShapeFile_SinglePoint
                    If _DestMapControl.GetLayerInfo(mActiveLayer, pLayerNickName, pLaySource) = eResult.Failure Then
                        Me.TreeView1.ContextMenuStrip = Me.ContextMenuStripDrawing
                        For Each item As ToolStripItem In ContextMenuStripDrawing.Items
                            item.Enabled = False
                        Next

                        SendToRecycleBinToolStripMenuItem.Enabled = False
                    Else
                        Me.TreeView1.ContextMenuStrip = Me.ContextMenuStripDrawing
                        For Each item As ToolStripItem In ContextMenuStripDrawing.Items
                            item.Enabled = True
                        Next
                    End If

                ' CHANGING items and both layout template tags share icon 17 and the drawing
                ' strip, and recycle is re-enabled when layer info fails.
                Case Structures.enuItemType.CHANGING
                    .ImageIndex = 17
                    .SelectedImageIndex = 17
                    If _DestMapControl.GetLayerInfo(mActiveLayer, pLayerNickName, pLaySource) = eResult.Failure Then
                        Me.TreeView1.ContextMenuStrip = Me.ContextMenuStripDrawing
                        For Each item As ToolStripItem In ContextMenuStripDrawing.Items
                            item.Enabled = False
                        Next

                        SendToRecycleBinToolStripMenuItem.Enabled = True
                    Else
                        Me.TreeView1.ContextMenuStrip = Me.ContextMenuStripDrawing
                        For Each item As ToolStripItem In ContextMenuStripDrawing.Items
                            item.Enabled = True
                        Next
                    End If
                ' Landscape layout templates are handled the same way as CHANGING items.
                Case Structures.enuItemType.LayoutTemplate_Landscape
                    .ImageIndex = 17
                    .SelectedImageIndex = 17
                    If _DestMapControl.GetLayerInfo(mActiveLayer, pLayerNickName, pLaySource) = eResult.Failure Then
                        Me.TreeView1.ContextMenuStrip = Me.ContextMenuStripDrawing
                        For Each item As ToolStripItem In ContextMenuStripDrawing.Items
                            item.Enabled = False
                        Next

                        SendToRecycleBinToolStripMenuItem.Enabled = True
                    Else
                        Me.TreeView1.ContextMenuStrip = Me.ContextMenuStripDrawing
                        For Each item As ToolStripItem In ContextMenuStripDrawing.Items
                            item.Enabled = True
                        Next
                    End If
                ' Portrait layout templates follow the same icon 17 and drawing strip pattern.
                Case Structures.enuItemType.LayoutTemplate_Portrait
                    .ImageIndex = 17
                    .SelectedImageIndex = 17
                    If _DestMapControl.GetLayerInfo(mActiveLayer, pLayerNickName, pLaySource) = eResult.Failure Then
                        Me.TreeView1.ContextMenuStrip = Me.ContextMenuStripDrawing
                        For Each item As ToolStripItem In ContextMenuStripDrawing.Items
                            item.Enabled = False
                        Next

                        SendToRecycleBinToolStripMenuItem.Enabled = True
                    Else
                        Me.TreeView1.ContextMenuStrip = Me.ContextMenuStripDrawing
                        For Each item As ToolStripItem In ContextMenuStripDrawing.Items
                            item.Enabled = True
                        Next
                    End If

                ' Folders only receive the workspace folder icon; no context menu strip is
                ' assigned in this case.
                Case Structures.enuItemType.Folder
                    .ImageIndex = enuTreeItemType.WorkspaceFolder
                    .SelectedImageIndex = enuTreeItemType.WorkspaceFolder
                    Dim dirInfo As New System.IO.DirectoryInfo(_TreeStartPath & .FullPath)

            End Select
        End With
        ' Stored after every branch has run, so SelItemLaySource holds this click's raw tag value,
        ' including tags that matched no case.
        SelItemLaySource = clickedNodeTag

    End Sub

End Class
