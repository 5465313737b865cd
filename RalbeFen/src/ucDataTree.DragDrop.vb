' Context-menu handlers and drag-and-drop support for a tree of map data files under the root
' folder held in _TreeStartPath. Menu handlers act on the layer path in mActiveLayer, passing it
' to _DestMapControl and, when one exists, to the secondary map as well, so both maps stay in
' step. Dragging a node starts in ItemDrag, DragOver limits drops to directory nodes or empty
' space, and DragDrop hands the work to CopyDragDropFileList for files dropped from outside, or to
' MoveNode/CopyNode for tree nodes. The tree node is changed only after those report success on
' disk. Option Compare Text makes every VB string comparison below, such as the directory match in
' MoveNode, ignore case.
Option Compare Text
Imports System.IO
Imports RalbeFen.Structures


Partial Public Class ucDataTree
    Inherits UserControl

    Private Sub InsertNullValsMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertNullValsMenuItem7.Click
        ' Cancel leaves the map untouched. OK only arms the map: it sets the target layer and
        ' raises the LookForNewNullVal flag, and the message tells the user a left click on a
        ' color picks the new null value.
        If MessageBox.Show("This feature changes the Null or Transparent value in a source raster." + vbCrLf + _
                        "Use with care!, Left Click on the color to set to transparent." + vbCrLf + _
                        "To Make Permanent Save to a New File?", "Set Null Value", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then Exit Sub
        ' The target must be set before the flag is raised, so the flag never refers to a
        ' previously targeted layer.
        _DestMapControl.TargetImage = mActiveLayer
        _DestMapControl.LookForNewNullVal = True

    End Sub

    Private Sub CreateContoursMenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateContoursMenuItem9.Click
        _DestMapControl.UI_CreateContourLines(mActiveLayer)
    End Sub

    Private Sub AttributesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttributesToolStripMenuItem.Click
        _DestMapControl.SetRasterAttributes(mActiveLayer)
    End Sub


    Private Sub ThematicColorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThematicColorToolStripMenuItem.Click
        _DestMapControl.UI_SetRasterColorByValues(mActiveLayer)
    End Sub

    Private Sub LoadColorThemeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadColorThemeToolStripMenuItem.Click
        ' The map is redrawn straight after the palette is applied so the new colors show without
        ' waiting for another repaint.
        _DestMapControl.UI_SetColorPalette(mActiveLayer)
        _DestMapControl.DrawMap()
    End Sub

    Private Sub SaveColorThemeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveColorThemeToolStripMenuItem.Click
        Dim FullPalFilename As String
        ' Color tables live in a "Color Tables" folder under the application path, which is
        ' created here on first use before the dialog opens in it.
        Dim ColorFilePath As String = AppPath() & "Color Tables"

        With SFD1
            .InitialDirectory = ColorFilePath
            'Set up the color directory
            Dim ColorDir As New DirectoryInfo(ColorFilePath)
            If Not ColorDir.Exists Then
                ColorDir.Create()
            End If
            .DefaultExt = "COL_PAL"
            .Filter = "Palette Files (*.COL_TAB)|*.COL_TAB"
            .FilterIndex = 0
            ' Cancelling the dialog exits without saving anything.
            If .ShowDialog() <> DialogResult.OK Then Exit Sub
            FullPalFilename = .FileName
        End With

        _DestMapControl.SaveColorPalette(FullPalFilename, mActiveLayer)
    End Sub

    Private Sub BMPToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BMPToolStripMenuItem.Click
        ' Save as bmp
        _DestMapControl.SaveSurfaceAsBMP(mActiveLayer, "NotSet")
    End Sub

    Private Sub Surfer6GridToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Surfer6GridToolStripMenuItem.Click
        ' Save as Surfer V6 Grid
        _DestMapControl.SaveSurfaceAsSurferGrid(mActiveLayer, "NotSet")
    End Sub


    Private Sub TiffWithWorldToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TiffWithWorldToolStripMenuItem.Click
        ' The last code is built as 32600 plus the project's UTM zone, e.g. zone 17 gives 32617,
        ' the EPSG pattern for WGS 84 UTM north zones.
        _DestMapControl.SaveSurfaceAsGeoTiff(mActiveLayer, 8, True, 32600 + mUTMZone, "NotSet")
    End Sub


    Private Sub GKRasterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GKRasterToolStripMenuItem.Click
        ' Writes to the fixed file name shown, not to a name chosen by the user.
        _DestMapControl.SaveRasterToGKT_RAS("C:\TestRas.GKT_RAS", mActiveLayer, False)
    End Sub


    Private Sub LatLonGeoTiffToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LatLonGeoTiffToolStripMenuItem.Click
        ' Uses 4326, the EPSG code for WGS 84 latitude/longitude, in place of the zone-based code
        ' used by the other GeoTiff saves.
        _DestMapControl.SaveSurfaceAsGeoTiff(mActiveLayer, 32, True, 4326, "NotSet")
    End Sub

    Private Sub GeoTiffToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GeoTiffToolStripMenuItem.Click
        _DestMapControl.SaveSurfaceAsGeoTiff(mActiveLayer, 8, True, 32600 + mUTMZone, "NotSet")
    End Sub

    Private Sub ZoomToThisLayerMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomToThisLayerMenuItem.Click
        ' The secondary map, when present, zooms to the same layer so both views show the same
        ' extent.
        _DestMapControl.ZoomToLayer(mActiveLayer)
        If SecondaryMap IsNot Nothing Then
            _SecondaryMap.ZoomToLayer(mActiveLayer)
        End If
    End Sub

    Private Sub RasterRecycleMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RasterRecycleMenuItem5.Click
        ' The path is copied first so the dialog text and every step below use the same layer even
        ' if the selection changes.
        Dim SelPath As String = mActiveLayer

        If MessageBox.Show("Are you sure you want to send " & Path.GetFileName(SelPath) & " to the Recycle Bin?", "Delete File?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

            ' Only the four listed file sources are recycled; any other source leaves the file and
            ' its node in place after the user says Yes.
            Select Case SelItemLaySource

                Case LayerSource.BMPFile

                    ' In each case the layer leaves both maps before its file set is recycled and
                    ' its tree node removed.
                    _DestMapControl.RemoveLayer(SelPath)
                    If SecondaryMap IsNot Nothing Then _SecondaryMap.RemoveLayer(SelPath)

                    _DestMapControl.SendBMPFileSetToRecycleBin(SelPath)
                    RemoveNode(SelPath)

                Case LayerSource.TIFFile
                    _DestMapControl.RemoveLayer(SelPath)
                    If SecondaryMap IsNot Nothing Then _SecondaryMap.RemoveLayer(SelPath)

                    _DestMapControl.SendTIFFileSetToRecycleBin(SelPath)
                    RemoveNode(SelPath)

                Case LayerSource.Surfer6Grid

                    If SecondaryMap IsNot Nothing Then _SecondaryMap.RemoveLayer(SelPath)
                    _DestMapControl.RemoveLayer(SelPath)
                    _DestMapControl.SendSurferGridSetToRecycleBin(SelPath)
                    RemoveNode(SelPath)

                Case LayerSource.Surfer7Grid

                    _DestMapControl.RemoveLayer(SelPath)
                    If SecondaryMap IsNot Nothing Then _SecondaryMap.RemoveLayer(SelPath)
                    _DestMapControl.SendSurferGridSetToRecycleBin(SelPath)
                    RemoveNode(SelPath)

                Case Else
                    Exit Sub
            End Select
        End If
    End Sub

    Private Sub ReProjectToNewUTMZoneToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReProjectToNewUTMZoneToolStripMenuItem.Click

        ' The dialog is prefilled with the current project zone so OK without editing passes the
        ' project's own zone.
        Dim TxtBox As New DialogInputBox
        ' The raster is fetched before the dialog opens; it can be Nothing when the active layer
        ' has no raster behind it.
        Dim SelRas As GK_RasterLayer = _DestMapControl.GetAccessToRaster(mActiveLayer)

        TxtBox.TopMost = True

        TxtBox.SetCaptions("Enter The Zone that the data is currently projected" & vbCrLf & _
                           "The current project is in Zone " & mUTMZone.ToString, "ReProject Raster", _
                           mUTMZone.ToString, True, False)

        If TxtBox.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Convert.ToInt32 throws on text that is not a whole number, and nothing here catches
            ' it.
            Dim NewVal As Integer = Convert.ToInt32(TxtBox.Value)
            ' A zone of zero or less skips the reprojection, but the map still zooms to the layer
            ' below.
            If SelRas IsNot Nothing And NewVal > 0 Then SelRas.ReprojectDataRaster(NewVal, True)
            _DestMapControl.ZoomToLayer(mActiveLayer)
        End If


    End Sub

    Private Sub mnuMBRasToFront_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMBRasToFront.Click
        ' Both maps reorder the same layer so their draw orders stay the same.
        _DestMapControl.RasterBringToFront(mActiveLayer)
        If SecondaryMap IsNot Nothing Then _SecondaryMap.RasterBringToFront(mActiveLayer)

    End Sub

    Private Sub mnuMBRasToBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMBRasToBack.Click
        _DestMapControl.RasterSendToBack(mActiveLayer)
        If SecondaryMap IsNot Nothing Then _SecondaryMap.RasterSendToBack(mActiveLayer)

    End Sub

    Private Sub mnuUnloadMBRaster_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUnloadMBRaster.Click
        ' The node is unchecked first, then the layer is removed from the main map and, if
        ' present, the secondary map.
        ChangeCheckStatus(mActiveLayer, False)
        _DestMapControl.RemoveLayer(mActiveLayer)
        If SecondaryMap IsNot Nothing Then _SecondaryMap.RemoveLayer(mActiveLayer)

    End Sub

    Private Sub mnuRecycleMBRaster_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRecycleMBRaster.Click
        SendToRecycleBin()
    End Sub
    ''' <summary>
    ''' Recycles the active layer by its source type: each listed case removes the layer from both
    ''' maps, sends its file set to the Recycle Bin and removes its tree node. Sources not listed do
    ''' nothing.
    ''' </summary>
    Private Sub SendToRecycleBin()
        Dim sellayer As String = mActiveLayer
        Select Case SelItemLaySource
            Case LayerSource.JPEG2000
                _DestMapControl.RemoveLayer(sellayer)
                If SecondaryMap IsNot Nothing Then _SecondaryMap.RemoveLayer(sellayer)

                _DestMapControl.SendJP2FileSetToRecycleBin(sellayer)
                RemoveNode(sellayer)

            Case LayerSource.MB_BMPFile
                _DestMapControl.RemoveLayer(sellayer)
                If SecondaryMap IsNot Nothing Then _SecondaryMap.RemoveLayer(sellayer)

                _DestMapControl.SendBMPFileSetToRecycleBin(sellayer)
                RemoveNode(sellayer)

            Case LayerSource.MB_TIFFile
                _DestMapControl.RemoveLayer(sellayer)
                If SecondaryMap IsNot Nothing Then _SecondaryMap.RemoveLayer(sellayer)

                _DestMapControl.SendTIFFileSetToRecycleBin(sellayer)
                ' mActiveLayer holds the same path as sellayer here, as sellayer was copied from
                ' it at the start.
                RemoveNode(mActiveLayer)

            Case LayerSource.ECWFile
                _DestMapControl.RemoveLayer(sellayer)
                If SecondaryMap IsNot Nothing Then _SecondaryMap.RemoveLayer(sellayer)

                _DestMapControl.SendECWFileSetToRecycleBin(sellayer)
                RemoveNode(sellayer)

            Case LayerSource.JPGFile
                _DestMapControl.RemoveLayer(sellayer)
                If SecondaryMap IsNot Nothing Then _SecondaryMap.RemoveLayer(sellayer)

                _DestMapControl.SendJPGFileSetToRecycleBin(sellayer)
                RemoveNode(sellayer)

            Case LayerSource.SIDFile 'SID Compressed raster
                _DestMapControl.RemoveLayer(sellayer)
                If SecondaryMap IsNot Nothing Then _SecondaryMap.RemoveLayer(sellayer)

                _DestMapControl.SendSIDFileSetToRecycleBin(sellayer)
                RemoveNode(sellayer)

            Case LayerSource.WMSLayer
                ' The WMS case skips the map removal done in the other cases and goes straight to
                ' the recycle call and node removal.
                _DestMapControl.SendSIDFileSetToRecycleBin(sellayer)
                RemoveNode(sellayer)

            Case Else
                Exit Sub
        End Select

    End Sub
    ' Drag And Drop Code


    Private Sub CopyAll(ByVal source As DirectoryInfo, _
                          ByVal target As DirectoryInfo)
        ' Check if the target directory exists. If not, create it.
        If Not Directory.Exists(target.FullName) Then
            Directory.CreateDirectory(target.FullName)
        End If

        ' Copy each file into it's new directory.
        Dim fi As FileInfo
        For Each fi In source.GetFiles()
            Console.WriteLine("Copying {0}\{1}", target.FullName, fi.Name)
            fi.CopyTo(System.IO.Path.Combine(target.ToString(), fi.Name), True)
        Next fi

        ' Copy each subdirectory.
        Dim sourceSubDir As DirectoryInfo
        For Each sourceSubDir In source.GetDirectories()
            Dim targetSubDir As DirectoryInfo = target.CreateSubdirectory(sourceSubDir.Name)
            CopyAll(sourceSubDir, targetSubDir)
        Next sourceSubDir
    End Sub

    ''' <summary>
    ''' Copies files and folders dropped from outside the program into the folder of the target
    ''' node, or into the tree root when the target path is empty, then reloads the whole tree once
    ''' at the end.
    ''' </summary>
    Private Sub CopyDragDropFileList(ByVal FileList() As String, ByVal TargetNodeFullPath As String)
        ' The wait cursor stays until the tree reload below finishes.
        Cursor.Current = Cursors.WaitCursor
        For Each s As String In FileList
            Dim destDir As DirectoryInfo
            'Directories First
            Dim tmpDir As New DirectoryInfo(s)
            ' Each path is tried as a directory first, then as a file; a path that is neither is
            ' skipped with no message.
            If tmpDir.Exists Then
                ' The folder name is the last segment after splitting on backslashes, e.g.
                ' "D:\maps\Area1" dropped on node "Projects" copies to
                ' _TreeStartPath\Projects\Area1.
                Dim tmpstr() As String = s.Split("\"c)
                Dim dName As String = tmpstr(tmpstr.Count - 1)
                ' An empty target path means the drop landed on blank tree space, so the folder
                ' goes directly under the root.
                If TargetNodeFullPath = "" Then
                    destDir = New DirectoryInfo(_TreeStartPath & "\" & dName)
                Else
                    destDir = New DirectoryInfo(_TreeStartPath & "\" & TargetNodeFullPath & "\" & dName)

                End If
                If destDir.Exists Then

                    ' AllDialogs shows the Windows progress and overwrite dialogs, and
                    ' UICancelOption.DoNothing makes a user cancel end the copy without throwing.
                    My.Computer.FileSystem.CopyDirectory(tmpDir.FullName, destDir.FullName, FileIO.UIOption.AllDialogs, FileIO.UICancelOption.DoNothing)
                Else
                    ' When the target folder does not exist it is created first, and the same copy
                    ' then runs as in the branch above.
                    destDir.Create()
                    My.Computer.FileSystem.CopyDirectory(tmpDir.FullName, destDir.FullName, FileIO.UIOption.AllDialogs, FileIO.UICancelOption.DoNothing)
                End If

            Else  'then try files
                Dim tmpFile As New FileInfo(s)
                If tmpFile.Exists Then
                    ' Dropped files keep their file name and go into the target node's folder
                    ' under the root.
                    destDir = New DirectoryInfo(_TreeStartPath & "\" & TargetNodeFullPath)
                    Dim NewFullName As String = destDir.FullName & "\" & Path.GetFileName(s)
                    ' The same dialog and cancel options as the folder copy apply, so the user is
                    ' asked before a file is overwritten.
                    My.Computer.FileSystem.CopyFile(tmpFile.FullName, NewFullName, FileIO.UIOption.AllDialogs, FileIO.UICancelOption.DoNothing)
                End If
            End If

        Next
        ' The tree is rebuilt from disk so the newly copied items appear as nodes.
        LoadTreeView(_TreeStartPath)
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Handles both kinds of drop in one event: a file list from outside the program is copied
    ''' first, then any dragged TreeNode is moved or copied, under a directory node or, when dropped
    ''' on blank space, to the tree's top level.
    ''' </summary>
    Private Sub TreeView1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragDrop
        ' Check for move or copy.
        Dim draggedNode As TreeNode = Nothing
        ' Each payload format is read inside its own Try, and a failed read leaves the variable as
        ' Nothing so that branch is skipped.
        Dim FileList() As String = Nothing
        ' Get cursor location.
        Dim destinationPoint As Point = TreeView1.PointToClient(New Point(e.X, e.Y))
        ' Get destination node.
        Dim destinationNode As TreeNode = TreeView1.GetNodeAt(destinationPoint)
        'See if this is a file No Node
        Try
            FileList = CType(e.Data.GetData(DataFormats.FileDrop), String())
        Catch ex As Exception
        End Try
        ' A drop on blank space passes an empty path, which CopyDragDropFileList treats as the
        ' tree root.
        If FileList IsNot Nothing Then CopyDragDropFileList(FileList, If(destinationNode Is Nothing, "", destinationNode.FullPath))
        ' Check for a node.
        Try
            draggedNode = CType(e.Data.GetData(GetType(TreeNode)), TreeNode)
        Catch ex As Exception
        End Try

        ' DragOver sets no effect over non-directory nodes, so a drop that reaches here normally
        ' lands on a directory node or on blank space.
        If draggedNode IsNot Nothing Then
            If Not destinationNode Is Nothing Then
                ' Tag holds the node's LayerSource value; only directory nodes can take a dragged
                ' node as a child.
                If CInt(destinationNode.Tag) = LayerSource.Directory Then
                    ' A node was dragged and dropped from one TreeView
                    ' control to another. Move the dragged node to become 
                    ' a child of the destination node.
                    If Not draggedNode.Equals(destinationNode) AndAlso Not ContainsNode(draggedNode, destinationNode) Then
                        ' The effect comes from ItemDrag: a left-button drag is a move and a
                        ' right-button drag is a copy.
                        If e.Effect = DragDropEffects.Move Then
                            ' Dragged node move from treeview1 to treeview2.
                            If MoveNode(draggedNode, destinationNode) Then
                                draggedNode.Remove()
                                destinationNode.Nodes.Add(draggedNode)
                                Dim FullName As String = Path.Combine(_TreeStartPath, draggedNode.FullPath)
                                ' The node's full path has changed, so its checkbox is set again
                                ' from the map's visibility for the path under its new parent.
                                Dim LayerVis As Boolean = _DestMapControl.IsLayerSetToVisible(FullName)
                                draggedNode.Checked = LayerVis
                            End If
                        Else
                            If (e.Effect = DragDropEffects.Copy) Then
                                ' Dragged node copy from treeview1 to treeview2. 
                                If CopyNode(draggedNode, destinationNode) Then
                                    ' A clone is added so the original node stays in its old place
                                    ' alongside the copy.
                                    destinationNode.Nodes.Add(CType(draggedNode.Clone(), TreeNode))
                                    Dim FullName As String = Path.Combine(_TreeStartPath, draggedNode.FullPath)
                                    Dim LayerVis As Boolean = _DestMapControl.IsLayerSetToVisible(FullName)
                                    draggedNode.Checked = LayerVis

                                End If
                            End If
                        End If

                        ' The destination node is expanded even when the move or copy failed.
                        destinationNode.Expand()
                    End If
                End If
            End If
        End If
        ' A drop on blank space moves or copies the node to the top level of the tree.
        If destinationNode Is Nothing Then
            ' Get dragged node.
            draggedNode = CType(e.Data.GetData(GetType(TreeNode)), TreeNode)
            ' A file-only drop has no TreeNode payload, so this check skips it.
            If Not draggedNode Is Nothing Then
                ' Check that destination is not a child node of dragged, and
                ' that dragged node is not destination.
                If Not draggedNode.Equals(destinationNode) AndAlso Not ContainsNode(draggedNode, destinationNode) Then
                    If e.Effect = DragDropEffects.Move Then

                        ' MoveNode with Nothing as the destination builds paths directly under the
                        ' tree root.
                        If MoveNode(draggedNode, destinationNode) Then

                            ' Dragged node move from treeview1 to treeview2.
                            draggedNode.Remove()
                            ' Top-level placement mirrors the root folder the files were moved
                            ' into.
                            TreeView1.Nodes.Add(draggedNode)

                            Dim FullName As String = Path.Combine(_TreeStartPath, draggedNode.FullPath)
                            Dim LayerVis As Boolean = _DestMapControl.IsLayerSetToVisible(FullName)
                            draggedNode.Checked = LayerVis
                        End If

                    Else
                        If (e.Effect = DragDropEffects.Copy) Then
                            ' Dragged node copy from treeview1 to treeview2. 
                            If CopyNode(draggedNode, destinationNode) Then
                                ' The clone is added at the top level, matching the copy made
                                ' under the root.
                                TreeView1.Nodes.Add(CType(draggedNode.Clone(), TreeNode))
                                Dim FullName As String = Path.Combine(_TreeStartPath, draggedNode.FullPath)
                                Dim LayerVis As Boolean = _DestMapControl.IsLayerSetToVisible(FullName)
                                draggedNode.Checked = LayerVis
                            End If

                        End If
                    End If

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' While dragging, the node under the cursor becomes the selected node, giving the user
    ''' feedback on the drop target.
    ''' </summary>
    Private Sub TreeView1_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragOver
        ' Get cursor location.
        Dim destinationPoint As Point = TreeView1.PointToClient(New Point(e.X, e.Y))
        ' Get destination node.
        TreeView1.SelectedNode = TreeView1.GetNodeAt(destinationPoint)
        If TreeView1.SelectedNode IsNot Nothing Then
            ' Over a directory node any allowed effect is accepted; over a file node the effect is
            ' None, so Windows shows a no-drop cursor and DragDrop does not fire there.
            If CInt(TreeView1.SelectedNode.Tag) = LayerSource.Directory Then
                e.Effect = e.AllowedEffect
            Else
                e.Effect = DragDropEffects.None
            End If
        Else
            ' Blank space accepts the drop, which DragDrop treats as the tree root.
            e.Effect = e.AllowedEffect
        End If

    End Sub

    ''' <summary>
    ''' The dragged TreeNode itself is the drag data, which DragDrop reads back with
    ''' GetData(GetType(TreeNode)).
    ''' </summary>
    Private Sub TreeView1_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles TreeView1.ItemDrag
        ' Set node now dragging from treeview1.
        If e.Button = Windows.Forms.MouseButtons.Left Then ' if left move
            ' The left button starts a move and the right button starts a copy; the allowed effect
            ' chosen here is what DragOver passes on and DragDrop checks.
            DoDragDrop(e.Item, DragDropEffects.Move)
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then ' if right copy
            DoDragDrop(e.Item, DragDropEffects.Copy)
        End If
    End Sub

    Private Sub TreeView1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragEnter
        ' See if there is a drag and drop from outside th program.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' This effect is overwritten by the line below, so the allowed effect is used either
            ' way.
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
        ' See if there is a drag and drop from the treeview
        e.Effect = e.AllowedEffect
    End Sub
    ''' <summary>
    ''' Moves the files behind SourceNode on disk into DestNode's folder, or the root when DestNode
    ''' is Nothing, and returns True on success. Sources not listed return the default False, so the
    ''' caller leaves the node in place.
    ''' </summary>
    Private Function MoveNode(ByVal SourceNode As TreeNode, ByVal DestNode As TreeNode) As Boolean
        Dim DrawList, DataList As List(Of String)

        ' The node's Tag carries its LayerSource, which picks the move routine below.
        Dim tLDSource As LayerSource = CType(SourceNode.Tag, LayerSource)
        ' Paths join _TreeStartPath and the node's FullPath with no separator between them, so
        ' they depend on the form of _TreeStartPath.
        Dim JustName As String = Path.GetFileName(_TreeStartPath & SourceNode.FullPath)
        Dim NewNodePath As String
        If DestNode Is Nothing Then
            NewNodePath = _TreeStartPath & JustName
        Else
            ' Example: root "C:\Data\", destination "Maps" and file "a.shp" give
            ' "C:\Data\Maps\a.shp".
            NewNodePath = _TreeStartPath & DestNode.FullPath & "\" & JustName
        End If
        Select Case tLDSource
            Case LayerSource.Directory
                'Actually Move the directory
                Dim PreviousDirName As String = _TreeStartPath & SourceNode.FullPath
                Dim NewDirName As String
                If DestNode Is Nothing Then
                    NewDirName = _TreeStartPath
                Else
                    NewDirName = _TreeStartPath & DestNode.FullPath
                End If
                If Not NewDirName.EndsWith("\") Then NewDirName = NewDirName & "\"
                ' Example: root "C:\Data\", source "Old" and destination "New" give "C:\Data\Old"
                ' moved to "C:\Data\New\Old".
                NewDirName = NewDirName & SourceNode.Text
                Dim DirInfo As New DirectoryInfo(PreviousDirName)
                Try
                    ' DirectoryInfo.MoveTo throws if the target already exists; the error is shown
                    ' and False is returned with nothing renamed.
                    DirInfo.MoveTo(NewDirName)
                Catch ex As Exception
                    MessageBox.Show(ex.Message)

                    MoveNode = False
                    Exit Function
                End Try

                'Move Displayed Layer Location
                DrawList = DestMapControl.GetDrawingLayerList()

                If Not DrawList Is Nothing Then
                    For Each LayerFileName In DrawList
                        ' Only layers whose folder is exactly the old directory are renamed:
                        ' "C:\Data\Old\a.tif" becomes "C:\Data\New\Old\a.tif", but
                        ' "C:\Data\Old\Sub\b.tif" keeps its old path. The match ignores case under
                        ' Option Compare Text.
                        If Path.GetDirectoryName(LayerFileName) = PreviousDirName Then
                            Dim LayerShortName As String = Path.GetFileName(LayerFileName)
                            ' The first matching layer adds the trailing backslash; later layers
                            ' find it already there.
                            If Not NewDirName.EndsWith("\") Then NewDirName = NewDirName & "\"
                            DestMapControl.RenameDrawingLayer(LayerFileName, NewDirName & LayerShortName)
                        End If
                    Next

                End If
                ' The display rasters and the data rasters are two separate lists, and each gets
                ' the same renaming pass as the drawing layers.
                DataList = DestMapControl.GetDisplayRasterList()
                If Not DataList Is Nothing Then
                    For Each LayerFileName In DataList
                        If Path.GetDirectoryName(LayerFileName) = PreviousDirName Then
                            Dim LayerShortName As String = Path.GetFileName(LayerFileName)
                            If Not NewDirName.EndsWith("\") Then NewDirName = NewDirName & "\"
                            DestMapControl.RenameRasterLayer(LayerFileName, NewDirName & LayerShortName)
                        End If
                    Next
                End If
                DataList = DestMapControl.GetDataRasterList()
                If Not DataList Is Nothing Then
                    For Each LayerFileName In DataList
                        If Path.GetDirectoryName(LayerFileName) = PreviousDirName Then
                            Dim LayerShortName As String = Path.GetFileName(LayerFileName)
                            If Not NewDirName.EndsWith("\") Then NewDirName = NewDirName & "\"
                            DestMapControl.RenameRasterLayer(LayerFileName, NewDirName & LayerShortName)
                        End If
                    Next
                End If

                ' True is returned only after the folder move has succeeded and the layer paths
                ' have been updated.
                MoveNode = True


            Case LayerSource.SHPFile
                ' Each file type moves through its own map routine, which returns the success flag
                ' passed back to DragDrop.
                MoveNode = DestMapControl.MoveSHPFileSet(_TreeStartPath & SourceNode.FullPath, NewNodePath)

            Case LayerSource.JPGFile
                MoveNode = DestMapControl.MoveJPGFileSet(_TreeStartPath & SourceNode.FullPath, NewNodePath)

            Case LayerSource.ECWFile
                MoveNode = DestMapControl.MoveECWFileSet(_TreeStartPath & SourceNode.FullPath, NewNodePath)

            Case LayerSource.BMPFile, LayerSource.MB_BMPFile
                MoveNode = DestMapControl.MoveBMPFileSet(_TreeStartPath & SourceNode.FullPath, NewNodePath)

            Case LayerSource.CSVFile
                MoveNode = DestMapControl.MoveCSVFileSet(_TreeStartPath & SourceNode.FullPath, NewNodePath)

            Case LayerSource.DBFFile
                MoveNode = DestMapControl.MoveDBFFileSet(_TreeStartPath & SourceNode.FullPath, NewNodePath)

            Case LayerSource.TIFFile, LayerSource.MB_TIFFile
                MoveNode = DestMapControl.MoveTIFFileSet(_TreeStartPath & SourceNode.FullPath, NewNodePath)

            Case LayerSource.Surfer6Grid
                MoveNode = DestMapControl.MoveSurferGridFileSet(_TreeStartPath & SourceNode.FullPath, NewNodePath)

            Case LayerSource.SIDFile
                MoveNode = DestMapControl.MoveSIDFileSet(_TreeStartPath & SourceNode.FullPath, NewNodePath)

            ' These sources have no move routine here, so MoveNode returns False and the tree is
            ' left unchanged.
            Case LayerSource.TXTFile
            Case LayerSource.ARXFile
            Case LayerSource.PDFFile
            Case LayerSource.ExcelFile
            Case LayerSource.AccessFile
            Case LayerSource.Surfer7Grid

        End Select
    End Function
    ''' <summary>
    ''' Copies the files behind SourceNode into DestNode's folder, or into the root when DestNode is
    ''' Nothing, under the same name. Layer types not listed return the default False, so the
    ''' caller adds no node.
    ''' </summary>
    Private Function CopyNode(ByVal SourceNode As TreeNode, ByVal DestNode As TreeNode) As Boolean
        ' The Tag holds the node's LayerSource value, the same as in MoveNode.
        Dim TLDSource As LayerSource = CType(SourceNode.Tag, LayerSource)
        ' The file-set routines take the new file's full name, built as in MoveNode.
        Dim JustName As String = Path.GetFileName(_TreeStartPath & SourceNode.FullPath)
        Dim NewNodePath As String
        If DestNode Is Nothing Then
            NewNodePath = _TreeStartPath & JustName
        Else
            NewNodePath = _TreeStartPath & DestNode.FullPath & "\" & JustName
        End If
        Select Case TLDSource
            Case LayerSource.Directory
                'Copy the directory under its own name; the loaded layers keep the source's paths
                Try
                    ' CopyDirectory throws if a file of the folder already exists at the target.
                    My.Computer.FileSystem.CopyDirectory(_TreeStartPath & SourceNode.FullPath, NewNodePath)
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                    ' Exiting here returns the default False, so DragDrop adds no cloned node.
                    Exit Function
                End Try

                ' True is returned only after the whole directory copy has finished without an
                ' exception.
                CopyNode = True

            Case LayerSource.SHPFile
                ' Each file type copies through its own map routine, whose result decides whether
                ' a cloned node is added.
                CopyNode = DestMapControl.CopySHPFileSet(_TreeStartPath & SourceNode.FullPath, NewNodePath)

            Case LayerSource.CSVFile
                CopyNode = DestMapControl.CopyCSVFileSet(_TreeStartPath & SourceNode.FullPath, NewNodePath)

            Case LayerSource.DBFFile
                CopyNode = DestMapControl.CopyDBFFileSet(_TreeStartPath & SourceNode.FullPath, NewNodePath)

            Case LayerSource.JPGFile
                CopyNode = DestMapControl.CopyJPGFileSet(_TreeStartPath & SourceNode.FullPath, NewNodePath)

            Case LayerSource.ECWFile
                CopyNode = DestMapControl.CopyECWFileSet(_TreeStartPath & SourceNode.FullPath, NewNodePath)

            Case LayerSource.Surfer7Grid
                CopyNode = DestMapControl.CopySurferGridFileSet(_TreeStartPath & SourceNode.FullPath, NewNodePath)

            Case LayerSource.BMPFile
                CopyNode = DestMapControl.CopyBMPFileSet(_TreeStartPath & SourceNode.FullPath, NewNodePath)

            Case LayerSource.Surfer6Grid
                CopyNode = DestMapControl.CopySurferGridFileSet(_TreeStartPath & SourceNode.FullPath, NewNodePath)

            Case LayerSource.SIDFile
                CopyNode = DestMapControl.CopySIDFileSet(_TreeStartPath & SourceNode.FullPath, NewNodePath)

        End Select
    End Function
    ''' <summary>
    ''' Returns True when node1 is an ancestor of node2, found by walking up node2's parents, e.g.
    ''' for A &gt; B &gt; C, ContainsNode(A, C) checks C's parent B, then B's parent A, and returns
    ''' True.
    ''' </summary>
    Private Function ContainsNode(ByVal node1 As TreeNode, _
        ByVal node2 As TreeNode) As Boolean
        ' Check the parent node of the second node.
        If node2 Is Nothing Or node1 Is Nothing Then Return False
        ' Reaching a top-level node without meeting node1 means node1 is not an ancestor.
        If node2.Parent Is Nothing Then Return False
        If node2.Parent.Equals(node1) Then Return True

        ' If the parent node is not null or equal to the first node, 
        ' call the ContainsNode method recursively using the parent of 
        ' the second node.
        Return ContainsNode(node1, node2.Parent)
    End Function
    ''' <summary>
    ''' Keeps the tree in step with the map: when the map removes a layer that lies under the tree
    ''' root, that layer's node is unchecked.
    ''' </summary>
    Public Sub mDestMapControl_LayerRemoved(ByVal LayerName As String) Handles _DestMapControl.LayerRemoved
        If _TreeStartPath IsNot Nothing Then
            ' String.StartsWith is a .NET method, so Option Compare Text does not apply to it;
            ' layers outside the root are ignored.
            If LayerName.StartsWith(_TreeStartPath) Then
                Dim LayerNode As TreeNode = LookForNode(LayerName)
                ' Clearing is True only while this handler changes the checkbox, and it is set
                ' back to False even when no node is found.
                Clearing = True
                If LayerNode IsNot Nothing Then
                    LayerNode.Checked = False
                End If
                Clearing = False
            End If
        End If
    End Sub

End Class
