' Handles selection and drag-and-drop in a tree whose node paths, appended to _TreeStartPath, name
' folders and layer files on disk. Selecting a node makes that path the shared active layer in
' CommonFunctions and on DestMapControl and raises SelectedItemChanged. It then picks the node
' icon and context menu from the LayerSource code kept in the node's Tag. ItemDrag starts a move
' on a left-button drag and a copy on a right-button one. DragOver lets drops through only onto
' directory nodes or empty space, and DragDrop then copies dropped Explorer files into that folder
' on disk or relocates dragged nodes through MoveNode and CopyNode.
Option Compare Text
Imports RalbeFen.Structures
Imports System.IO
Partial Public Class UcNewDataTree
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Runs on every selection change, including those DragOver causes by setting SelectedNode
    ''' while a drag hovers, so hovering also moves the active layer. It leaves
    ''' CommonFunctions.mActiveLayer, _SelItemPath (ending in a backslash), SelShpType and
    ''' SelItemLaySource describing the selected node.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim ItmIdx As Integer, ItmName As String
        Dim DObjType As DrawObjectType

        ItmName = ""
        ' Reset first, so any node other than a shapefile of a recognised geometry leaves NotSet
        ' behind.
        SelShpType = Structures.DrawObjectType.NotSet

        ' mActiveLayer auf Treenodepath setzen
        CommonFunctions.mActiveLayer = _TreeStartPath & e.Node.FullPath
        ' Passed to GetLayerInfo together with ItmName in every layer branch; only GetLayerInfo's
        ' return value is tested in this handler.
        Dim laySource As LayerSource

        If Not TreeView1 Is Nothing Then

            Dim tn As TreeNode
            tn = e.Node
            ' The Tag holds the node's LayerSource code, converted implicitly to Integer; the
            ' directory test and the Select Case below both switch on it.
            ItmIdx = tn.Tag

            ' Clears the older-style ContextMenu property; every menu chosen below is assigned
            ' through ContextMenuStrip instead.
            TreeView1.ContextMenu = Nothing
            ' Listeners are notified before _SelItemPath, the menu and SelItemLaySource are
            ' updated for this selection, so they see the previous values of those.
            RaiseEvent SelectedItemChanged(CommonFunctions.mActiveLayer, ItmIdx)
            DestMapControl.ActiveLayer = CommonFunctions.mActiveLayer

            ' Example: with _TreeStartPath "C:\Maps\" and node path "Soil\a.tif", mActiveLayer is
            ' "C:\Maps\Soil\a.tif" and _SelItemPath becomes "C:\Maps\Soil\". Selecting the folder
            ' node "Soil" gives "C:\Maps\Soil" here, and the trailing backslash is added below.
            If ItmIdx = LayerSource.Directory Then
                _SelItemPath = CommonFunctions.mActiveLayer
                TreeView1.ContextMenuStrip = ContextMenuStripFolder
            Else
                _SelItemPath = Path.GetDirectoryName(CommonFunctions.mActiveLayer)


            End If
            ' GetDirectoryName returns no trailing separator except on a root, and tree paths
            ' carry none, so one is appended here. The check avoids doubling it for a root result
            ' such as "C:\".
            If _SelItemPath.EndsWith("\") = False Then
                _SelItemPath += "\"
            End If


            ' TreeNode-Symbol entsprechend Objektart setzen:
            '//////////////////////////////////////////////////
            Select Case ItmIdx

                    '-------------------------------------------
                Case LayerSource.JPGFile
                    ' Pattern shared by every layer branch: when GetLayerInfo returns -1 for the
                    ' path, the branch's menu is shown with all entries disabled and only its
                    ' recycle entry switched back as set after the loop; any other result enables
                    ' every entry.
                    tn.SelectedImageIndex = 1


                    If _DestMapControl.GetLayerInfo(CommonFunctions.mActiveLayer, ItmName, laySource) = -1 Then
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        ' This menu is iterated as ToolStripMenuItem, so it must contain only menu
                        ' items for the loop variable's cast to succeed. The raster, drawing and
                        ' yield menus are iterated as ToolStripItem.
                        For Each MItm As ToolStripMenuItem In ContextMenuMBRaster.Items
                            MItm.Enabled = False
                        Next
                        ' Set after the blanket disable so that recycling stays available on the
                        ' -1 path.
                        mnuRecycleMBRaster.Enabled = True
                    Else
                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each MItm As ToolStripMenuItem In ContextMenuMBRaster.Items
                            MItm.Enabled = True
                        Next
                    End If
                    '-------------------------------------------
                Case LayerSource.BMPFile
                    ' Plain BMP, Surfer and ESRI grids, ARX and TIF use ContextMenuStripRaster
                    ' with RasterRecycleMenuItem5 as the surviving entry. JPG, the MB_ formats,
                    ' ECW, JPEG2000 and SID use ContextMenuMBRaster with mnuRecycleMBRaster.
                    tn.SelectedImageIndex = 0
                    If _DestMapControl.GetLayerInfo(CommonFunctions.mActiveLayer, ItmName, laySource) = -1 Then

                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each Itm As ToolStripItem In ContextMenuStripRaster.Items
                            Itm.Enabled = False
                        Next
                        RasterRecycleMenuItem5.Enabled = True


                    Else

                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each Itm As ToolStripItem In ContextMenuStripRaster.Items
                            Itm.Enabled = True
                        Next
                    End If


                    '-------------------------------------------
                Case LayerSource.MB_BMPFile
                    tn.SelectedImageIndex = 0
                    If _DestMapControl.GetLayerInfo(CommonFunctions.mActiveLayer, ItmName, laySource) = -1 Then

                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each MItm As ToolStripMenuItem In ContextMenuMBRaster.Items
                            MItm.Enabled = False
                        Next
                        mnuRecycleMBRaster.Enabled = True


                    Else

                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each MItm As ToolStripMenuItem In ContextMenuMBRaster.Items
                            MItm.Enabled = True
                        Next
                    End If
                    '-------------------------------------------
                Case LayerSource.Surfer6Grid, LayerSource.Surfer7Grid
                    ' Surfer 6 and 7 grids share icon 5 with the ESRI float and ASCII grids.
                    tn.SelectedImageIndex = 5

                    If _DestMapControl.GetLayerInfo(CommonFunctions.mActiveLayer, ItmName, laySource) = -1 Then

                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each Itm As ToolStripItem In ContextMenuStripRaster.Items
                            Itm.Enabled = False
                        Next
                        RasterRecycleMenuItem5.Enabled = True


                    Else

                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each Itm As ToolStripItem In ContextMenuStripRaster.Items
                            Itm.Enabled = True
                        Next
                    End If
                    '-------------------------------------------
                Case LayerSource.ESRIFLT, LayerSource.ESRI_ASC_GRID
                    tn.SelectedImageIndex = 5

                    If _DestMapControl.GetLayerInfo(CommonFunctions.mActiveLayer, ItmName, laySource) = -1 Then

                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each Itm As ToolStripItem In ContextMenuStripRaster.Items
                            Itm.Enabled = False
                        Next
                        RasterRecycleMenuItem5.Enabled = True


                    Else

                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each Itm As ToolStripItem In ContextMenuStripRaster.Items
                            Itm.Enabled = True
                        Next
                    End If
                    '-------------------------------------------
                Case LayerSource.ARXFile
                    tn.SelectedImageIndex = 3

                    If _DestMapControl.GetLayerInfo(CommonFunctions.mActiveLayer, ItmName, laySource) = -1 Then

                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each Itm As ToolStripItem In ContextMenuStripRaster.Items
                            Itm.Enabled = False
                        Next
                        RasterRecycleMenuItem5.Enabled = True


                    Else

                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each Itm As ToolStripItem In ContextMenuStripRaster.Items
                            Itm.Enabled = True
                        Next
                    End If
                    '-------------------------------------------
                Case LayerSource.ECWFile
                    tn.SelectedImageIndex = 7
                    If _DestMapControl.GetLayerInfo(CommonFunctions.mActiveLayer, ItmName, laySource) = -1 Then

                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each MItm As ToolStripMenuItem In ContextMenuMBRaster.Items
                            MItm.Enabled = False
                        Next
                        mnuRecycleMBRaster.Enabled = True
                    Else


                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each MItm As ToolStripMenuItem In ContextMenuMBRaster.Items
                            MItm.Enabled = True
                        Next
                    End If
                    '-------------------------------------------
                Case LayerSource.JPEG2000
                    tn.SelectedImageIndex = 19
                    If _DestMapControl.GetLayerInfo(CommonFunctions.mActiveLayer, ItmName, laySource) = -1 Then

                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each MItm As ToolStripMenuItem In ContextMenuMBRaster.Items
                            MItm.Enabled = False
                        Next
                        mnuRecycleMBRaster.Enabled = True
                    Else

                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each MItm As ToolStripMenuItem In ContextMenuMBRaster.Items
                            MItm.Enabled = True
                        Next
                    End If

                    '-------------------------------------------
                Case LayerSource.MAPINFOMidMif
                    ' In both MapInfo branches the recycle entry is set to False on the -1 path,
                    ' unlike the DBF, CSV and SHP branches, which set it to True.
                    tn.SelectedImageIndex = 15
                    If _DestMapControl.GetLayerInfo(CommonFunctions.mActiveLayer, ItmName, laySource) = -1 Then

                        TreeView1.ContextMenuStrip = ContextMenuStripDrawing
                        For Each Itm As ToolStripItem In ContextMenuStripDrawing.Items
                            Itm.Enabled = False
                        Next
                        SendToRecycleBinToolStripMenuItem.Enabled = False

                    Else

                        TreeView1.ContextMenuStrip = ContextMenuStripDrawing
                        For Each Itm As ToolStripItem In ContextMenuStripDrawing.Items
                            Itm.Enabled = True
                        Next
                    End If
                    '-------------------------------------------
                Case LayerSource.MAPINFOTab
                    tn.SelectedImageIndex = 16

                    If _DestMapControl.GetLayerInfo(CommonFunctions.mActiveLayer, ItmName, laySource) = -1 Then

                        TreeView1.ContextMenuStrip = ContextMenuStripDrawing
                        For Each Itm As ToolStripItem In ContextMenuStripDrawing.Items
                            Itm.Enabled = False
                        Next
                        SendToRecycleBinToolStripMenuItem.Enabled = False

                    Else

                        TreeView1.ContextMenuStrip = ContextMenuStripDrawing
                        For Each Itm As ToolStripItem In ContextMenuStripDrawing.Items
                            Itm.Enabled = True
                        Next
                    End If




                    '-------------------------------------------

                Case LayerSource.DBFFile
                    ' DBF, CSV and yield files share icon 17. The first two use the drawing menu,
                    ' while yield files get ContextMenuYield.
                    tn.SelectedImageIndex = 17

                    If _DestMapControl.GetLayerInfo(CommonFunctions.mActiveLayer, ItmName, laySource) = -1 Then

                        TreeView1.ContextMenuStrip = ContextMenuStripDrawing
                        For Each Itm As ToolStripItem In ContextMenuStripDrawing.Items
                            Itm.Enabled = False
                        Next
                        SendToRecycleBinToolStripMenuItem.Enabled = True


                    Else

                        TreeView1.ContextMenuStrip = ContextMenuStripDrawing
                        For Each Itm As ToolStripItem In ContextMenuStripDrawing.Items
                            Itm.Enabled = True
                        Next
                    End If

                Case LayerSource.CSVFile
                    tn.SelectedImageIndex = 17

                    If _DestMapControl.GetLayerInfo(CommonFunctions.mActiveLayer, ItmName, laySource) = -1 Then

                        TreeView1.ContextMenuStrip = ContextMenuStripDrawing
                        For Each Itm As ToolStripItem In ContextMenuStripDrawing.Items
                            Itm.Enabled = False
                        Next
                        SendToRecycleBinToolStripMenuItem.Enabled = True


                    Else

                        TreeView1.ContextMenuStrip = ContextMenuStripDrawing
                        For Each Itm As ToolStripItem In ContextMenuStripDrawing.Items
                            Itm.Enabled = True
                        Next
                    End If

                Case LayerSource.YieldFile
                    tn.SelectedImageIndex = 17

                    If _DestMapControl.GetLayerInfo(CommonFunctions.mActiveLayer, ItmName, laySource) = -1 Then

                        TreeView1.ContextMenuStrip = ContextMenuYield
                        For Each Itm As ToolStripItem In ContextMenuYield.Items
                            Itm.Enabled = False
                        Next
                        SendToRecycleBinToolStripMenuItem.Enabled = False


                    Else

                        TreeView1.ContextMenuStrip = ContextMenuYield
                        For Each Itm As ToolStripItem In ContextMenuYield.Items
                            Itm.Enabled = True
                        Next
                    End If

                Case LayerSource.SHPFile

                    ' The geometry is read from the same path that was stored in mActiveLayer. It
                    ' drives both the icon chosen here and SelShpType further down.
                    DObjType = _DestMapControl.GetSHPType(_TreeStartPath & e.Node.FullPath)

                    ' PolyLine shares icon 9 with Line, and PolygonZ shares icon 10 with Polygon.
                    ' Geometries not listed keep whatever SelectedImageIndex the node already had.
                    Select Case DObjType
                        Case DrawObjectType.Point
                            tn.SelectedImageIndex = 8
                        Case DrawObjectType.Line
                            tn.SelectedImageIndex = 9
                        Case DrawObjectType.PolyLine
                            tn.SelectedImageIndex = 9
                        Case DrawObjectType.Polygon, DrawObjectType.PolygonZ
                            tn.SelectedImageIndex = 10
                        Case DrawObjectType.PointZ
                            tn.SelectedImageIndex = 12
                        Case DrawObjectType.PolyLineZ
                            tn.SelectedImageIndex = 13
                        Case 12
                        Case 14
                    End Select


                    If _DestMapControl.GetLayerInfo(CommonFunctions.mActiveLayer, ItmName, laySource) = -1 Then

                        TreeView1.ContextMenuStrip = ContextMenuStripDrawing
                        For Each Itm As ToolStripItem In ContextMenuStripDrawing.Items
                            Itm.Enabled = False
                        Next
                        SendToRecycleBinToolStripMenuItem.Enabled = True
                    Else

                        TreeView1.ContextMenuStrip = ContextMenuStripDrawing
                        For Each Itm As ToolStripItem In ContextMenuStripDrawing.Items
                            Itm.Enabled = True
                        Next

                    End If

                    ' PolyLine is reduced to Line, so readers of SelShpType see one line kind for
                    ' both. PointZ, PolygonZ and any geometry not listed stay at the NotSet
                    ' assigned at the top.
                    Select Case DObjType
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

                    '-------------------------------------------
                Case LayerSource.TIFFile
                    tn.SelectedImageIndex = 2
                    If _DestMapControl.GetLayerInfo(CommonFunctions.mActiveLayer, ItmName, laySource) = -1 Then

                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each Itm As ToolStripItem In ContextMenuStripRaster.Items
                            Itm.Enabled = False
                        Next
                        RasterRecycleMenuItem5.Enabled = True

                    Else

                        TreeView1.ContextMenuStrip = ContextMenuStripRaster
                        For Each Itm As ToolStripItem In ContextMenuStripRaster.Items
                            Itm.Enabled = True
                        Next
                    End If

                    '-------------------------------------------
                Case LayerSource.MB_TIFFile
                    tn.SelectedImageIndex = 2
                    If _DestMapControl.GetLayerInfo(CommonFunctions.mActiveLayer, ItmName, laySource) = -1 Then

                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each MItm As ToolStripMenuItem In ContextMenuMBRaster.Items
                            MItm.Enabled = False
                        Next
                        mnuRecycleMBRaster.Enabled = True

                    Else

                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each MItm As ToolStripMenuItem In ContextMenuMBRaster.Items
                            MItm.Enabled = True
                        Next
                    End If


                    '-------------------------------------------
                Case LayerSource.SIDFile
                    tn.SelectedImageIndex = 4
                    If _DestMapControl.GetLayerInfo(CommonFunctions.mActiveLayer, ItmName, laySource) = -1 Then

                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each MItm As ToolStripMenuItem In ContextMenuMBRaster.Items
                            MItm.Enabled = False
                        Next
                        mnuRecycleMBRaster.Enabled = True

                    Else

                        TreeView1.ContextMenuStrip = ContextMenuMBRaster
                        For Each MItm As ToolStripMenuItem In ContextMenuMBRaster.Items
                            MItm.Enabled = True
                        Next
                    End If

                ' Directory nodes already received ContextMenuStripFolder before the Select Case;
                ' this branch only sets the folder icon.
                Case LayerSource.Directory
                    tn.SelectedImageIndex = 11

                    Dim di As DirectoryInfo = New DirectoryInfo(_TreeStartPath & tn.FullPath)
            End Select


            tn = Nothing
            ' Records the raw LayerSource code, including codes no branch handles. For those codes
            ' the icon and ContextMenuStrip keep whatever they were before.
            SelItemLaySource = ItmIdx
        End If


    End Sub


    ''' <summary>
    ''' Handles two kinds of drop in turn. An Explorer file list is copied on disk under the target
    ''' node's folder. A dragged TreeNode is moved or copied with MoveNode or CopyNode, and the tree
    ''' itself changes only when that call returns True.
    ''' </summary>
    Private Sub TreeView1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragDrop
        Dim DraggedNode As TreeNode = Nothing
        Dim files() As String = Nothing


        ' Retrieve the client coordinates of the drop location.
        Dim targetPoint As Point = TreeView1.PointToClient(New Point(e.X, e.Y))

        ' Retrieve the node at the drop location.
        Dim targetNode As TreeNode = TreeView1.GetNodeAt(targetPoint)

        'Files dropped
        Try
            ' GetData yields Nothing when the drop carries no file list, and exceptions from the
            ' lookup are swallowed; either way files stays Nothing and the disk copy is skipped.
            files = e.Data.GetData(DataFormats.FileDrop)

        Catch ex As Exception
        End Try

        If Not files Is Nothing Then
            Dim targetString As String
            ' A drop on empty space passes an empty target, which CopyDragDropFileList resolves to
            ' the _TreeStartPath root.
            If targetNode Is Nothing Then
                targetString = ""
            Else
                targetString = targetNode.FullPath
            End If

            CopyDragDropFileList(files, targetString)

        End If

        Try
            ' DraggedNode is Nothing for a file drop from outside.
            DraggedNode = e.Data.GetData(GetType(TreeNode))
        Catch ex As Exception

        End Try
        If Not DraggedNode Is Nothing Then
            ' The target must be a directory node, must not be the dragged node itself, and must
            ' not be rejected by ContainsNode(DraggedNode, targetNode). AndAlso short-circuits, so
            ' Tag is never read on a missing target.
            If Not targetNode Is Nothing AndAlso CInt(targetNode.Tag) = LayerSource.Directory AndAlso Not DraggedNode.Equals(targetNode) AndAlso Not ContainsNode(DraggedNode, targetNode) Then
                ' Move comes from a left-button drag and Copy from a right-button drag (see
                ' ItemDrag). The node is detached and reattached under the target only after
                ' MoveNode returns True.
                If e.Effect = DragDropEffects.Move Then
                    If MoveNode(DraggedNode, targetNode) Then
                        DraggedNode.Remove()
                        targetNode.Nodes.Add(DraggedNode)
                    End If
                ElseIf e.Effect = DragDropEffects.Copy Then
                    If CopyNode(DraggedNode, targetNode) Then
                        ' TreeNode.Clone copies the node together with its child nodes, so a
                        ' copied folder node shows its whole subtree under the target.
                        targetNode.Nodes.Add(DirectCast(DraggedNode.Clone(), TreeNode))
                    End If
                End If
                ' Ensure that the target node is expanded.
                targetNode.Expand()
            End If
        End If
        ' A drop on empty space: the dragged node goes to the tree's top level under the same move
        ' and copy rules, with Nothing passed to MoveNode and CopyNode as the target.
        If targetNode Is Nothing Then
            DraggedNode = e.Data.GetData(GetType(TreeNode))
            ' DraggedNode.Equals(Nothing) is always False here, so beyond the null check only
            ' ContainsNode, called with a Nothing target, decides.
            If Not DraggedNode Is Nothing AndAlso Not DraggedNode.Equals(targetNode) AndAlso Not ContainsNode(DraggedNode, targetNode) Then

                If e.Effect = DragDropEffects.Move Then
                    If MoveNode(DraggedNode, targetNode) Then
                        DraggedNode.Remove()
                        TreeView1.Nodes.Add(DraggedNode)
                    End If

                ElseIf e.Effect = DragDropEffects.Copy Then
                    If CopyNode(DraggedNode, targetNode) Then
                        TreeView1.Nodes.Add(DirectCast(DraggedNode.Clone(), TreeNode))
                    End If
                End If
                Return
            End If
        End If
    End Sub


    ''' <summary>
    ''' Assigning SelectedNode raises AfterSelect, so during a drag the active layer, menus and
    ''' SelectedItemChanged follow the pointer. Directory nodes accept the drop, other nodes refuse
    ''' it, and empty space accepts whatever the source allows, which DragDrop maps to the top
    ''' level.
    ''' </summary>
    Private Sub TreeView1_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragOver
        Dim targetPoint As Point = TreeView1.PointToClient(New Point(e.X, e.Y))

        ' Select the node under the mouse pointer.
        TreeView1.SelectedNode = TreeView1.GetNodeAt(targetPoint)
        If Not TreeView1.SelectedNode Is Nothing Then
            If CInt(TreeView1.SelectedNode.Tag) = LayerSource.Directory Then ' Allow drop only the Directory
                e.Effect = e.AllowedEffect
            Else
                e.Effect = DragDropEffects.None
            End If

            ' Shows the hovered node's Tag, its LayerSource code, as feedback while dragging.
            Label1.Text = TreeView1.SelectedNode.Tag
        Else
            e.Effect = e.AllowedEffect
        End If
    End Sub

    ''' <summary>
    ''' Passes the TreeNode itself as drag data, which DragDrop reads back with
    ''' GetData(GetType(TreeNode)). Buttons other than left and right start no drag.
    ''' </summary>
    Private Sub TreeView1_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles TreeView1.ItemDrag
        'If ItemDrag event is bound to the TreeView control's 
        ' DoDragDrop method passing e.Item and DragDropEffects.Copy 
        ' or DragDropEffects.Move as e.Button dictates, the default 
        ' ItemDrag behavior is achieved.

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            DoDragDrop(e.Item, DragDropEffects.Move)
        ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
            DoDragDrop(e.Item, DragDropEffects.Copy)
        End If
    End Sub

    ''' <summary>
    ''' The effect this handler leaves is e.AllowedEffect in every case, because the last assignment
    ''' overrides the file-drop test; DragOver then narrows it for each hovered node.
    ''' </summary>
    Private Sub TreeView1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
        e.Effect = e.AllowedEffect
    End Sub

    ''' <summary>
    ''' Copies recursively: it creates the target if needed and copies the source's files with
    ''' overwrite of same-named files, then, for each subfolder, gets a matching target subfolder
    ''' from CreateSubdirectory and recurses. Example: source "A" holding "x.dbf" and "B\y.shp"
    ''' copied to "T" yields "T\x.dbf" and "T\B\y.shp".
    ''' </summary>
    Private Sub CopyAll(ByVal source As DirectoryInfo, ByVal target As DirectoryInfo)
        ' Check if the target directory exists, if not, create it.
        If Not Directory.Exists(target.FullName) Then
            Directory.CreateDirectory(target.FullName)
        End If

        ' Copy each file into it's new directory.
        For Each fi As FileInfo In source.GetFiles()
            Console.WriteLine("Copying {0}\{1}", target.FullName, fi.Name)
            fi.CopyTo(Path.Combine(target.ToString(), fi.Name), True)
        Next fi

        ' Copy each subdirectory using recursion.
        For Each diSourceSubDir As DirectoryInfo In source.GetDirectories()
            Dim nextTargetSubDir As DirectoryInfo = target.CreateSubdirectory(diSourceSubDir.Name)
            CopyAll(diSourceSubDir, nextTargetSubDir)
        Next diSourceSubDir
    End Sub

    ''' <summary>
    ''' Copies each dropped path into the tree's folder on disk. A folder arrives as a same-named
    ''' subfolder of the target, and a file lands directly in the target folder; paths that are
    ''' neither an existing folder nor an existing file are skipped. TargetNodeFullPath is relative
    ''' to _TreeStartPath, and empty means the root.
    ''' </summary>
    Private Sub CopyDragDropFileList(ByVal FileList() As String, ByVal TargetNodeFullPath As String)
        Cursor.Current = Cursors.WaitCursor
        Dim TargetFilePath As DirectoryInfo
        For Each tFilepath As String In FileList
            Dim duDir As DirectoryInfo = New DirectoryInfo(tFilepath.ToString)
            If duDir.Exists Then
                ' The last backslash-separated segment is taken as the folder name. For example,
                ' "D:\Import\Flights" dropped on node "Soil" targets _TreeStartPath\Soil\Flights;
                ' a path ending in a backslash gives an empty name and copies into the target
                ' folder itself.
                Dim dirns As String() = tFilepath.Split("\")
                Dim dirname As String = dirns(dirns.Count - 1)
                If TargetNodeFullPath = "" Then
                    TargetFilePath = New DirectoryInfo(_TreeStartPath & "\" & dirname)
                Else
                    TargetFilePath = New DirectoryInfo(_TreeStartPath & "\" & TargetNodeFullPath & "\" & dirname)
                End If
                ' Both branches copy with the Windows shell dialogs, so an existing target folder
                ' is merged with the user asked about conflicting files. UICancelOption.DoNothing
                ' makes a cancel return without an exception.
                If TargetFilePath.Exists Then
                    'Verzeichnis existiert, Dialog
                    My.Computer.FileSystem.CopyDirectory(duDir.FullName, TargetFilePath.FullName, FileIO.UIOption.AllDialogs, FileIO.UICancelOption.DoNothing)
                Else
                    'Verzeichnis existiert nicht, neu anlegen und kopieren
                    TargetFilePath.Create()
                    My.Computer.FileSystem.CopyDirectory(duDir.FullName, TargetFilePath.FullName, FileIO.UIOption.AllDialogs, FileIO.UICancelOption.DoNothing)
                End If
            Else
                Dim fuDir As FileInfo = New FileInfo(tFilepath.ToString)
                If fuDir.Exists Then
                    ' With an empty node path this is _TreeStartPath plus a backslash, so the file
                    ' lands in the root folder under its own file name.
                    TargetFilePath = New DirectoryInfo(_TreeStartPath & "\" & TargetNodeFullPath)
                    Dim TargetFileStr As String = TargetFilePath.FullName & "\" & Path.GetFileName(tFilepath.ToString)
                    My.Computer.FileSystem.CopyFile(fuDir.FullName, TargetFileStr, FileIO.UIOption.AllDialogs, FileIO.UICancelOption.DoNothing)
                End If
            End If
        Next
        ' Restores the default cursor after the wait cursor that was set on entry.
        Cursor.Current = Cursors.Default
    End Sub


End Class
