' Keeps the folder tree in step with the map control and runs the tree's context-menu and toolbar
' commands. Most commands act on the current layer path (mActiveLayer) or the tree root
' (_TreeStartPath). When the map control raises LayerAdded, the path is placed under matching
' folder nodes, and any missing folder nodes are created from the root down. Many handlers simply
' pass mActiveLayer to a _DestMapControl method and, where a secondary map is set, repeat the call
' on it. Template-based shape creation needs a fixed order: ReadTemplateFile fills shared fields
' (SHPType, colors, fill style, line width and flds through AddField), and CreateFiles then builds
' the files from them. Option Compare Text makes the = and Select Case string comparisons here
' ignore case.
Option Compare Text

Imports System.IO

Partial Public Class ucDataTree
    Inherits System.Windows.Forms.UserControl

    '----------------------------------------------------------------------------

    Sub mDestMapControl_LayerAdded(ByVal LayerName As String) Handles _DestMapControl.LayerAdded
        'This sub will create a place for files not already in the treeview
        'and one that is either as a top level extant project or it is
        'a subpath to the current project.

        Dim tIconIndex As Integer
        Dim tn As TreeNode
        Dim currentNode As Integer
        Dim tLayerType As RalbeFen.Structures.LayerSource
        Dim tPaths() As String
        Dim ExistsAsFile As Boolean
        ' IsDirectory stays False unless the path turns out to be an existing folder; it decides
        ' whether a root-level node gets the folder icon or a layer icon.
        Dim IsDirectory As Boolean = False
        'First decide whether the LayerName is in the treeView as a file name
        'or just a directory path

        Me.TreeView1.BeginUpdate()
        'Both file and path
        If _TreeStartPath Is Nothing Then
        Else
            ' Nothing and paths outside the root are ignored. StartsWith is a method call, so
            ' unlike = it is not made case-insensitive by Option Compare Text.
            If LayerName Is Nothing Then
            ElseIf LayerName.StartsWith(_TreeStartPath) = False Then
            Else
                Dim fi As New FileInfo(LayerName)
                ' Paths that exist neither as a file nor as a folder skip all tree work, and only
                ' the BeginUpdate/EndUpdate pair runs.
                ExistsAsFile = fi.Exists

                Dim di As New DirectoryInfo(LayerName)

                ' An existing folder is also counted as existing, so folders take the same path as
                ' files, with IsDirectory marking them.
                If di.Exists = True Then
                    ExistsAsFile = True
                    IsDirectory = True
                End If



                If ExistsAsFile Then
                    ' An existing node only has its check box synced with the map's visibility for
                    ' the layer. WMS layers, and layers for which GetIconIndexAndTag returns -1,
                    ' keep their current check state.
                    tn = LookForNode(LayerName)
                    If Not tn Is Nothing Then
                        'Lets set the check state based on the LayerSource enumeration for layer type
                        currentNode = GetIconIndexAndTag(LayerName, tIconIndex, tLayerType)
                        If tLayerType = RalbeFen.Structures.LayerSource.WMSLayer Then
                        ElseIf currentNode > -1 Then

                            If Me._DestMapControl.IsLayerSetToVisible(LayerName) Then
                                tn.Checked = True
                            Else
                                tn.Checked = False
                            End If

                        End If
                    Else
                        'Not Getting the right node with the selectednode approach
                        tn = Me.LookForNode(Path.GetDirectoryName(LayerName))


                        ' The bare file name is used only in the last branch, to detect a
                        ' duplicate among the parent node's direct children.
                        Dim tJustFN As String = Path.GetFileName(LayerName)
                        If tn Is Nothing Then

                            'make sure the directory is added into the tree
                            'always add a new node to the detected path
                            'this is the parent to this current filename
                            Dim di1 As New System.IO.DirectoryInfo(System.IO.Path.GetDirectoryName(LayerName))
                            ' The parent folder is given a trailing backslash so its length and
                            ' text line up with TreeStartPath, which the comparisons below treat
                            ' as ending in a backslash.
                            Dim tLayerNamePath As String = di1.FullName
                            If tLayerNamePath.EndsWith("\") Then
                            Else
                                tLayerNamePath = tLayerNamePath & "\"
                            End If

                            Dim TreeStartLen As Integer = TreeStartPath.Length
                            Dim FileStartLen As Integer = tLayerNamePath.Length

                            ' Because the path already starts with the root, equal lengths mean
                            ' the parent folder is the root itself. Example: with root "C:\Data\"
                            ' (8 chars), layer "C:\Data\a.shp" has parent "C:\Data\", also 8
                            ' chars, so the difference is 0.
                            If (FileStartLen - TreeStartLen = 0) Then
                                'The filename is in the treestartpath directory
                                Dim tDirPath As String = System.IO.Path.GetDirectoryName(LayerName)
                                If tDirPath.EndsWith("\") Then
                                Else
                                    tDirPath = tDirPath & "\"
                                End If

                                ' This equality ignores case under Option Compare Text. Entries at
                                ' root level go straight into TreeView1.Nodes: folders get image
                                ' 11 and a Directory tag, and files get the icon and type from
                                ' GetIconIndexAndTag.
                                If TreeStartPath = tDirPath Then
                                    'the layer belongs in the base directory
                                    Dim iTest As TreeNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(LayerName))
                                    If IsDirectory Then
                                        iTest.Tag = RalbeFen.Structures.LayerSource.Directory
                                        iTest.ImageIndex = 11
                                    Else
                                        currentNode = GetIconIndexAndTag(LayerName, tIconIndex, tLayerType)
                                        iTest.Tag = tLayerType
                                        iTest.ImageIndex = tIconIndex
                                    End If

                                    iTest = Nothing
                                End If
                            Else
                                'The filename is not in the startdirectory

                                tPaths = di1.FullName.Substring(TreeStartLen, (FileStartLen - TreeStartLen) - 1).Split("\"c)


                                ' tPaths was cut from the parent path by dropping the root prefix
                                ' and the trailing backslash. Example: root "C:\Data\" (8) and
                                ' parent "C:\Data\Farm\Field1\" (20) give Substring(8, 11) =
                                ' "Farm\Field1", which splits into "Farm" and "Field1".
                                Dim tn2 As TreeNode 'temp node
                                Dim tn3 As TreeNode 'parent to tn2
                                Dim TempPath As String


                                ' TempPath grows by one folder name per pass, and tn3 holds the
                                ' node reached so far, so each missing folder is hung under the
                                ' one before it.
                                tn2 = Nothing
                                TempPath = TreeStartPath
                                tn3 = Nothing
                                For Each tLabel As String In tPaths

                                    TempPath = Path.Combine(TempPath, tLabel)
                                    ' Path.Combine with a single element returns that element, so
                                    ' the lookup key is simply TempPath.
                                    tn2 = LookForNode(Path.Combine(New String() {TempPath}))

                                    ' A missing folder is created under the previous node, or at
                                    ' the root when this is the first name in the chain. It gets
                                    ' the same image 11 and Directory tag as root-level folders.
                                    If tn2 Is Nothing Then
                                        'Look for node failed, look in the parent for an existing node by this name.

                                        'if the parent is nothing, divert this to an add to root of the 
                                        'treeview.nodes collection
                                        If tn3 Is Nothing Then
                                            ' This overload of Nodes.Add takes a key (empty here),
                                            ' the display text and an image index.
                                            tn2 = TreeView1.Nodes.Add("", tLabel, 11)
                                            tn2.Tag = RalbeFen.Structures.LayerSource.Directory
                                            tn3 = tn2
                                        Else
                                            tn2 = tn3.Nodes.Add("", tLabel, 11)
                                            tn2.Tag = RalbeFen.Structures.LayerSource.Directory
                                            tn3 = tn2
                                        End If
                                    Else

                                        'we already have this node
                                        tn3 = tn2
                                    End If
                                Next


                                'finally, make sure that the folder that contained the output file is created and add it.
                                tn = LookForNode(di1.FullName)

                                ' Once the chain exists, the file's own parent is looked up again,
                                ' and the icon and type are fetched once for whichever branch adds
                                ' the file.
                                currentNode = GetIconIndexAndTag(LayerName, tIconIndex, tLayerType)
                                ' If the parent still cannot be found, the file goes at root level
                                ' when its folder is the root; otherwise the file is added only if
                                ' a lookup by folder name succeeds. Nodes added on these paths do
                                ' not have their check box set from the map.
                                If tn Is Nothing Then
                                    Dim tParentPath As String = System.IO.Path.GetDirectoryName(LayerName)
                                    If tParentPath.EndsWith("\") Then
                                    Else
                                        tParentPath = tParentPath & "\"
                                    End If

                                    If TreeStartPath = tParentPath Then
                                        'the layer belongs in the base directory
                                        Dim tBaseNode As TreeNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(LayerName))
                                        tBaseNode.Tag = tLayerType
                                        tBaseNode.ImageIndex = tIconIndex
                                    Else
                                        tn = LookForNode(System.IO.Path.GetDirectoryName(LayerName))
                                        If tn Is Nothing Then
                                        Else
                                            Dim tFileNode As TreeNode = tn.Nodes.Add(System.IO.Path.GetFileName(LayerName))
                                            tFileNode.Tag = tLayerType
                                            tFileNode.ImageIndex = tIconIndex

                                        End If
                                    End If
                                Else
                                    ' A parent whose text ends in ".wms" gets no child nodes. This
                                    ' EndsWith call is case-sensitive.
                                    If tn.Text.EndsWith(".wms") Then
                                    Else
                                        ' The TreeNode constructor takes the text, image index and
                                        ' selected-image index. The check box starts out matching
                                        ' the map's visibility for the layer.
                                        tn.Nodes.Add(New TreeNode(Path.GetFileName(LayerName), tIconIndex, tIconIndex) With {
                                            .Checked = Me._DestMapControl.IsLayerSetToVisible(LayerName),
                                            .Tag = tLayerType,
                                            .ImageIndex = tIconIndex})
                                    End If

                                End If
                            End If
                        Else
                            'Only add if it is not already in the tree
                            Dim ItemPresent As Boolean
                            ' The duplicate check scans only direct children, and its text
                            ' comparison ignores case under Option Compare Text. A file already
                            ' listed is skipped, and no second node is made.
                            ItemPresent = False
                            For Each tTestMe As TreeNode In tn.Nodes
                                If tTestMe.Text = tJustFN Then
                                    ItemPresent = True
                                End If
                            Next
                            currentNode = GetIconIndexAndTag(LayerName, tIconIndex, tLayerType)
                            If ItemPresent Then
                            Else
                                'add the file name to the node
                                tn.Nodes.Add(New TreeNode(Path.GetFileName(LayerName), tIconIndex, tIconIndex) With {
                                    .Checked = Me._DestMapControl.IsLayerSetToVisible(LayerName),
                                    .Tag = tLayerType,
                                    .ImageIndex = tIconIndex})
                            End If

                        End If

                    End If
                End If
            End If
        End If
        ' No branch above returns early, so every input reaches this call, which balances the
        ' BeginUpdate at the top.
        Me.TreeView1.EndUpdate()
    End Sub


    Private Sub MenuExpBMP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuExpBMP.Click

        ' The BMP, JPG and TIF export handlers pass identical arguments and differ only in which
        ' save method of the map control they call.
        _DestMapControl.SaveImageAsBMP(mActiveLayer, "NotSet", Nothing, Nothing)

    End Sub

    Private Sub MenuExpJPG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuExpJPG.Click
        _DestMapControl.SaveImageAsJPG(mActiveLayer, "NotSet", Nothing, Nothing)
    End Sub

    Private Sub MenuExpTIF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuExpTIF.Click
        _DestMapControl.SaveImageAsTIFW(mActiveLayer, "NotSet", Nothing, Nothing)
    End Sub

    Private Sub CreateNewFolderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewFolderToolStripMenuItem.Click
        'Handle makes a dialog box ask for the directory name.
        Dim frm As New DialogInputBox
        Dim NewDir As String
        frm.Text = "Enter Folder Name"
        ' The dialog is filled from mActiveLayer, which this handler treats as a folder path.
        frm.lblCaption.Text = "Create New Folder In " & vbCrLf & Path.GetDirectoryName(mActiveLayer)

        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then

            NewDir = frm.Value
            If Not NewDir Is Nothing Then
                ' The typed name is passed through ReplaceIllegalChars before it is used as a
                ' folder name.
                NewDir = ReplaceIllegalChars(NewDir)
                Dim di As New DirectoryInfo(mActiveLayer)
                ' The subfolder is made only when the active path is an existing folder. The
                ' combined path is passed to ExtCallToRaiseLayerAddedEvent in either case.
                If di.Exists Then
                    'let's add this directory if possible.
                    di.CreateSubdirectory(NewDir)
                End If
                frm.Close()
                _DestMapControl.ExtCallToRaiseLayerAddedEvent(IO.Path.Combine(di.FullName, NewDir))
            End If
        End If



    End Sub

    Private Sub CreateSHPFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateSHPFileToolStripMenuItem.Click
        ' The active folder becomes the map control's FieldFolder before its new-shape-file dialog
        ' opens.
        Me.DestMapControl.FieldFolder = mActiveLayer
        DestMapControl.UI_CreateNewSHPFile()
    End Sub


    Private Sub ExploreThisFolderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExploreThisFolderToolStripMenuItem.Click
        ' Chr(34) wraps the path in double quotes so a path containing spaces reaches Explorer as
        ' one argument. The False argument means Shell does not wait for Explorer to exit.
        Shell("Explorer.exe " & Chr(34) & mActiveLayer & Chr(34), AppWinStyle.NormalFocus, False)
    End Sub



    Private Sub DeleteThisFolderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteThisFolderToolStripMenuItem.Click
        Dim DeletionCandidate As String
        Dim tn As TreeNode
        ' The path is kept in DeletionCandidate so the node lookup after recycling still uses the
        ' original folder path. Layers loaded from the folder are unloaded from the map before the
        ' folder is recycled.
        DeletionCandidate = mActiveLayer
        Me._DestMapControl.UnloadAllFilesLoadedFromPath(mActiveLayer)
        RecycleFolder(DeletionCandidate)

        tn = LookForNode(DeletionCandidate)
        Me.TreeView1.Nodes.Remove(tn)

    End Sub

    Private Sub UnloadLayerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UnloadLayerToolStripMenuItem.Click
        Dim TargDrawing As String
        TargDrawing = mActiveLayer

        ' The node is unchecked before the layer leaves the main map and, if one is set, the
        ' secondary map.
        ChangeCheckStatus(TargDrawing, False)

        _DestMapControl.RemoveLayer(TargDrawing)

        If Not SecondaryMap Is Nothing Then
            Me._SecondaryMap.RemoveLayer(TargDrawing)
        End If

    End Sub


    Private Sub ZoomToThisLayerToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZoomToThisLayerToolStripMenuItem.Click
        ' The zoom, bring-to-front and send-to-back handlers act on the main map first and repeat
        ' the same call on SecondaryMap only when one is assigned.
        _DestMapControl.ZoomToLayer(mActiveLayer)
        If Not Me.SecondaryMap Is Nothing Then
            Me._SecondaryMap.ZoomToLayer(mActiveLayer)
        End If

    End Sub

    Private Sub BringToFrontToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BringToFrontToolStripMenuItem.Click
        Me._DestMapControl.DrawingBringToFront(mActiveLayer)
        If Not Me.SecondaryMap Is Nothing Then
            Me._SecondaryMap.DrawingBringToFront(mActiveLayer)
        End If
    End Sub

    Private Sub SendToBackToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendToBackToolStripMenuItem.Click
        Me._DestMapControl.DrawingSendToBack(mActiveLayer)
        If Not Me.SecondaryMap Is Nothing Then
            Me._SecondaryMap.DrawingSendToBack(mActiveLayer)
        End If
    End Sub

    Private Sub EditLabelsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditLabelsToolStripMenuItem.Click

        Me._DestMapControl.UI_ChangeLabelAppearance(mActiveLayer)
    End Sub

    Private Sub StandardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StandardToolStripMenuItem.Click

        Me._DestMapControl.UI_ChangeDrawLayAppearance(mActiveLayer)
    End Sub

    Private Sub ThematicColoringToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThematicColoringToolStripMenuItem.Click
        Me._DestMapControl.UI_SetDrawingColorByValues(mActiveLayer)
        ' The map is redrawn so the new thematic colours show at once.
        Me._DestMapControl.DrawMap()
    End Sub

    Private Sub ConvertPointSHPToPathToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConvertPointSHPToPathToolStripMenuItem.Click

        Dim NewName As String
        Dim da As New DrawingAttributes
        Dim UserVal2 As DialogInputBox
        Dim BreakInstance As Double

        UserVal2 = New DialogInputBox

        ' The distance box opens pre-filled with "50".
        DirectCast(UserVal2.txtOut, System.Windows.Forms.TextBox).Text = "50"
        UserVal2.Text = "Line Break Radius"
        UserVal2.lblCaption.Text = "Enter a Line Break Distance"

        If UserVal2.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The entry is divided by 3.2808 feet per metre, so the default 50 gives about 15.24.
            ' Convert.ToSingle throws on input that is not a number.
            BreakInstance = Convert.ToSingle(UserVal2.Value) / 3.2808
            ' The output is written beside the source with "-Lines" added. Example:
            ' "C:\Data\pts.shp" becomes "C:\Data\pts-Lines.SHP".
            NewName = Path.GetDirectoryName(mActiveLayer) & "\" & Path.GetFileNameWithoutExtension(mActiveLayer) & "-Lines.SHP"
            _DestMapControl.ConvertPointSHPToLines(mActiveLayer, NewName, BreakInstance)
            ' A fresh DrawingAttributes with its default values is applied to the new line layer
            ' before the map is redrawn.
            _DestMapControl.ChangeDrawingAppearance(NewName, da, True)
            _DestMapControl.DrawMap()

        End If

    End Sub

    Private Sub MergeAllVisibleSHPsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MergeAllVisibleSHPsToolStripMenuItem.Click

        Dim NewName As String

        Dim sfd As SaveFileDialog
        ' SFD1 is a dialog held by the control and reused between calls. Sources other than SHP
        ' and CSV therefore keep whatever DefaultExt, FilterIndex and Title the dialog last had.
        sfd = SFD1
        sfd.InitialDirectory = _SelItemPath
        sfd.AddExtension = True
        sfd.CheckPathExists = True
        sfd.Filter = "SHP files (*.shp)|*.shp|CSV Files (*.csv)|*.csv"
        sfd.AutoUpgradeEnabled = True
        Select Case SelItemLaySource

            Case RalbeFen.Structures.LayerSource.SHPFile
                sfd.DefaultExt = "shp"
                sfd.FilterIndex = 1
                sfd.Title = "Save Merged Layer to SHP File"
            Case RalbeFen.Structures.LayerSource.CSVFile
                sfd.DefaultExt = "csv"
                sfd.FilterIndex = 2
                sfd.Title = "Save Merged Layer to CSV File"
        End Select


        If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
            NewName = sfd.FileName
            _DestMapControl.MergeAllVisibleIdenticalSHPS(NewName)
        End If


        ' Only the local reference is cleared; SFD1 itself remains for later use.
        sfd = Nothing

    End Sub

    Private Sub MergeSHPFilesWithZAdjustToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MergeSHPFilesWithZAdjustToolStripMenuItem.Click
        _DestMapControl.UI_MergePointSHPFiles()
    End Sub

    Private Sub AdjustGeoReferenceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdjustGeoReferenceToolStripMenuItem.Click
        _DestMapControl.UI_AdjustDrawingGeoReference(mActiveLayer)
    End Sub

    Private Sub ExportPointFileToLocalProjectionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportPointFileToLocalProjectionToolStripMenuItem.Click
        Me._DestMapControl.ExportPointDrawingToBasePointFile(mActiveLayer)
    End Sub

    Private Sub GKDrawingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GKDrawingToolStripMenuItem.Click
        ' The drawing is always written to the same fixed file, C:\TestDraw.GKT_DRW, from the
        ' active layer.
        _DestMapControl.SaveDrawingToGKT_DRW("C:\TestDraw.GKT_DRW", mActiveLayer, False)
    End Sub

    Private Sub CreateGridFromPolygonsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateGridFromPolygonsToolStripMenuItem.Click
        ' The grid-creation requests are raised as events carrying the layer path, so the host
        ' that handles them does the work.
        RaiseEvent CreateGridFromPolygons(mActiveLayer)
    End Sub

    Private Sub CreateGridFromPointsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateGridFromPointsToolStripMenuItem.Click
        RaiseEvent CreateGridFromPoints(mActiveLayer)
    End Sub

    Private Sub SurfaceKrigingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurfaceKrigingToolStripMenuItem.Click
        ' Both kriging menu items open the same form modally, passing the map control and the
        ' active layer.
        Dim IDW As New GeoStatisticalTool.frmKriging(_DestMapControl, mActiveLayer)
        IDW.ShowDialog()
    End Sub

    Private Sub SurfaceKrigingToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurfaceKrigingToolStripMenuItem1.Click
        Dim IDW As New GeoStatisticalTool.frmKriging(_DestMapControl, mActiveLayer)
        IDW.ShowDialog()
    End Sub

    Private Sub SendToRecycleBinToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendToRecycleBinToolStripMenuItem.Click
        Dim tLayerFile As String
        Dim tExtension As String
        tLayerFile = mActiveLayer
        tExtension = Path.GetExtension(tLayerFile)
        ' The layer leaves the map before its files are recycled. Extensions other than SHP, CSV
        ' and DBF are removed from the map but stay on disk and in the tree.
        _DestMapControl.RemoveLayer(tLayerFile)
        Select Case tExtension.ToUpper
            Case ".SHP"
                'add It to the recycle Bin
                _DestMapControl.SendSHPFileSetToRecycleBin(tLayerFile, True)
                'Dont clear the map object because we dont want to deal with associated names
                RemoveNode(tLayerFile)
            Case ".CSV"
                'add It to the recycle Bin
                _DestMapControl.SendCSVFileSetToRecycleBin(tLayerFile, True)
                'Dont clear the map object because we dont want to deal with associated names
                RemoveNode(tLayerFile)
            Case ".DBF"
                'add It to the recycle Bin
                _DestMapControl.SendDBFFileSetToRecycleBin(tLayerFile, True)
                'Dont clear the map object because we dont want to deal with associated names
                RemoveNode(tLayerFile)
        End Select
    End Sub

    Private Sub mnuExtractFromTIF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExtractFromTIF.Click
        'Creates a small area extraction for faster tif exploration.
        'the raster that is returned may then be added to the layer collection
        Dim ThisPath As String
        Dim CameraExtent As Extents
        Dim ExtMultiplier As Extents


        Dim tRaster As GK_RasterLayer
        ' This path comes from the selected node's FullPath appended to the root, not from
        ' mActiveLayer, so a node must be selected. FullPath joins node texts with the tree's
        ' PathSeparator.
        ThisPath = _TreeStartPath & TreeView1.SelectedNode.FullPath

        CameraExtent = _DestMapControl.GetExtentsOfSelectedObjects
        ExtMultiplier = CameraExtent
        ' The extent of the selected objects is padded by 240 units (120 * 2) on every side, with
        ' Y treated as growing upward. Example: UpperLeftX 1000 becomes 760 and LowerRightX 2000
        ' becomes 2240.
        CameraExtent.UpperLeftX = ExtMultiplier.UpperLeftX - 120 * 2
        CameraExtent.UpperLeftY = ExtMultiplier.UpperLeftY + 120 * 2
        CameraExtent.LowerRightX = ExtMultiplier.LowerRightX + 120 * 2
        CameraExtent.LowerRightY = ExtMultiplier.LowerRightY - 120 * 2

        tRaster = _DestMapControl.ExtractFromTIFFile(ThisPath, CameraExtent, Structures.VegIndexSelection.NDVIRed)

        ' If extraction returns no raster, nothing is added to the map.
        If tRaster Is Nothing Then
        Else
            ' The extracted raster is made visible, added, set as the active layer and drawn, in
            ' that order.
            tRaster.Visible = True
            _DestMapControl.AddRasterLayer(tRaster)
            _DestMapControl.SetActiveLayer(tRaster.LayerName, Structures.LayerSource.MB_TIFFile)
            _DestMapControl.DrawMap()
        End If


    End Sub

    Private Sub tsbRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbRefresh.Click
        ' The whole tree is rebuilt from the root path.
        LoadTreeView(_TreeStartPath)

    End Sub

    Private Sub tsbExplore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbExplore.Click

        If TreeStartPath Is Nothing Then
        Else
            Dim UsedPath As String
            ' A trailing backslash is removed before the path goes to Explorer. Example:
            ' "C:\Data\" becomes "C:\Data".
            If _TreeStartPath.EndsWith("\") Then
                UsedPath = _TreeStartPath.Substring(0, (_TreeStartPath.Length - 1))

            Else
                UsedPath = _TreeStartPath
            End If

            Shell("Explorer.exe " & Chr(34) & UsedPath & Chr(34), AppWinStyle.NormalFocus, False)

        End If
    End Sub

    Private Sub tsbNewFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbNewFolder.Click
        'Handle makes a dialog box ask for the directory name.

        Dim frm As New DialogInputBox

        Dim NewDir As String

        frm.Text = "Enter Folder Name"
        ' Works like the context-menu new-folder handler, but the new folder is created under the
        ' tree root instead of the active layer path.
        frm.lblCaption.Text = "Create New Folder In " & vbCrLf & Path.GetDirectoryName(_TreeStartPath)

        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then

            NewDir = frm.Value
            If Not NewDir Is Nothing Then
                NewDir = ReplaceIllegalChars(NewDir)
                Dim di As New DirectoryInfo(_TreeStartPath)
                If di.Exists Then
                    'let's add this directory if possible.
                    di.CreateSubdirectory(NewDir)
                End If
                frm.Close()
                _DestMapControl.ExtCallToRaiseLayerAddedEvent(IO.Path.Combine(di.FullName, NewDir))
            End If
        End If
    End Sub

    Private Sub tsbCreateSHP_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsbCreateSHPFromTemplate.DropDownItemClicked
        Dim TemplateFolder As String
        Dim di As DirectoryInfo
        ' Templates are kept in a "Templates" folder under SettingsFolder, which is created when
        ' missing.
        TemplateFolder = DestMapControl.SettingsFolder & "Templates\"
        di = New DirectoryInfo(TemplateFolder)
        If di.Exists Then

        Else
            di.Create()
        End If
        Dim TFE As String = ".GKT_TPL"
        Dim TFile As String

        Dim MyName As String
        ' The clicked item's text is the template's base name. The new shape file takes that name
        ' in the root folder and is made unique by HandleDuplicateFileNameByNumberedAppendages.
        MyName = Path.Combine(_TreeStartPath, Path.GetFileNameWithoutExtension(e.ClickedItem.Text) & ".shp")
        MyName = HandleDuplicateFileNameByNumberedAppendages(MyName)

        TFile = Path.Combine(TemplateFolder, e.ClickedItem.Text & TFE)


        ' The files are created and loaded only when ReadTemplateFile returns 0, which it does
        ' once the template has been read.
        If ReadTemplateFile(TFile) = 0 Then
            CreateFiles(MyName)
            DestMapControl.LoadSHP(MyName)
        End If
        ' This block runs whether or not the template was read, using whatever LineCol, FillCol
        ' and LineWidth are held. It overwrites the attributes CreateFiles wrote for the file,
        ' with fill turned off.
        Dim da As New DrawingAttributes
        da.DrawingLineColor = IntegerToRGBQuad(LineCol)
        da.DrawingFillColor = IntegerToRGBQuad(FillCol)
        da.FillPolygon = False
        da.DrawingLineWidth = LineWidth
        da.WriteToFile(MyName)

    End Sub

    ''' <summary>
    ''' TemplateName is a template file path, and its base name names a new shape file in the tree
    ''' root. Returns 1 once the layer is made, or 0 when the template cannot be read.
    ''' </summary>
    Public Function CreateLayerFromTemplate(ByVal TemplateName As String) As Integer
        Dim SHPPath As String
        ' Unlike the drop-down handler, TemplateName here is already a full template path, and
        ' only its base name is used for the shape file.
        SHPPath = Path.Combine(_TreeStartPath, Path.GetFileNameWithoutExtension(TemplateName) & ".shp")
        SHPPath = HandleDuplicateFileNameByNumberedAppendages(SHPPath)
        If ReadTemplateFile(TemplateName) = 0 Then
            CreateFiles(SHPPath)
            Me.DestMapControl.LoadSHP(SHPPath)
            Return 1
        Else
            Return 0
        End If
    End Function

    Private Sub tsbCreateSHP_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbCreateSHPFromTemplate.DropDownOpening
        Dim TemplateFolder As String
        'Creates a template dropdown for new shape files
        'Gets a list of template files in the .GKT_TPL extension
        'Creates a menu Item for each on the menu item
        Dim ThisBaseName As String
        ' The drop-down is rebuilt on each opening, so templates added or removed on disk show up.
        ' CreateDirectory does nothing if the folder already exists.
        TemplateFolder = DestMapControl.SettingsFolder & "Templates"
        Dim TFE As String = ".GKT_TPL"

        tsbCreateSHPFromTemplate.DropDownItems.Clear()
        Directory.CreateDirectory(TemplateFolder)
        For Each TFile As String In Directory.GetFiles(TemplateFolder)
            Dim tFi As New FileInfo(TFile)
            ' Under Option Compare Text this extension match ignores case, so ".gkt_tpl" is listed
            ' too.
            If tFi.Extension = TFE Then
                ThisBaseName = Path.GetFileNameWithoutExtension(TFile)
                tsbCreateSHPFromTemplate.DropDownItems.Add(ThisBaseName)
            End If
        Next
    End Sub

    Private Function ReadTemplateFile(ByVal FileName As String) As Integer
        ' Template layout: five Int32 values (shape type, field count, line colour, fill colour,
        ' fill style); then, for each field, a length-prefixed string from BinaryReader.ReadString
        ' and three Int32 values (type, width, decimals); then an optional Int32 line width.
        Dim tFi As New FileInfo(FileName)
        flds = Nothing
        ' flds is replaced with a new Collection on each read, so fields from an earlier template
        ' do not build up.
        flds = New Collection
        Dim fs As FileStream
        Dim rdr As BinaryReader

        If tFi.Exists Then

            ' The file's existence was checked above, so OpenOrCreate opens the existing file
            ' here.
            fs = New FileStream(FileName, FileMode.OpenOrCreate)
            rdr = New BinaryReader(fs)
            Try

            SHPType = rdr.ReadInt32
            Dim fieldcount As Integer
            fieldcount = rdr.ReadInt32
            LineCol = rdr.ReadInt32
            FillCol = rdr.ReadInt32
            FillStyle = rdr.ReadInt32
            Dim tfld As String
            Dim tfldType As dbaseDataTypes
            Dim tfldWid As Int32
            Dim tfldDec As Int32


            Dim i As Integer

            For i = 0 To fieldcount - 1
                tfld = rdr.ReadString
                tfldType = CType(rdr.ReadInt32, dbaseDataTypes)
                tfldWid = rdr.ReadInt32
                tfldDec = rdr.ReadInt32
                AddField(tfld, tfldType, tfldWid, tfldDec)
            Next
            ' A template that ends right after its fields gets a line width of 1.
            If fs.Length > rdr.BaseStream.Position Then
                LineWidth = rdr.ReadInt32
            Else
                LineWidth = 1
            End If
            Finally
            ' The Finally block closes the reader and stream even if a read throws, and the
            ' exception still reaches the caller.
            rdr.Close()
            fs.Close()
            End Try
            rdr = Nothing
            fs = Nothing

            Return 0
        Else
            MessageBox.Show("Template Not Found at " & FileName)
            ' A missing template shows a message and returns -1, which callers treat as failure
            ' because they test for 0.
            Return -1
        End If

    End Function

    Public Sub AddField(ByVal FieldName As String, ByVal DataType As dbaseDataTypes, ByVal FieldWidth As Integer, ByVal DecPoints As Integer)
        'The add field Subroutine will take all the passed in variables
        'And add them to the field dBaseField, visual list view and field collection
        'Variables in the FieldDataType Column
        ' 0 Date
        ' 1 Character
        ' 2 Logical
        ' 3 Numeric
        Dim tFld As New dBaseField
        Dim li As New ListViewItem
        Dim liFld As New ListViewItem.ListViewSubItem
        Dim liWid As New ListViewItem.ListViewSubItem
        Dim liDec As New ListViewItem.ListViewSubItem
        ' Data types outside the four named cases leave the label empty.
        Dim sDT As String = ""

        Select Case DataType
            Case dbaseDataTypes.xDate
                sDT = "Date"
            Case dbaseDataTypes.xCharacter
                sDT = "Character"
            Case dbaseDataTypes.xLogical
                sDT = "True/False"
            Case dbaseDataTypes.xNumeric
                sDT = "Number"
        End Select
        tFld.FieldName = FieldName
        tFld.FieldDataType = DataType
        ' Convert.ToInt16 throws OverflowException for widths or decimal counts above 32767.
        tFld.FieldWidth = Convert.ToInt16(FieldWidth)
        tFld.DecimalDigits = Convert.ToInt16(DecPoints)

        li.Text = FieldName
        liFld.Text = sDT
        liWid.Text = FieldWidth.ToString
        liDec.Text = DecPoints.ToString
        li.SubItems.Add(liFld)
        li.SubItems.Add(liWid)
        li.SubItems.Add(liDec)
        ' The field is keyed by its name, so a template that repeats a field name makes
        ' Collection.Add throw.
        flds.Add(tFld, FieldName)
    End Sub

    Private Sub CreateFiles(ByVal NewFileName As String)
        'Create the SHP Files
        'Create the DBF File, inserting some Dbase Specials
        'Create the PRJ File
        Dim tFld As New dBaseField
        Dim ShpIO As New SHPFileOps
        Dim FieldCount As Integer
        Dim FName As String

        ' SHPType 0 is treated as no shape type chosen, and no files are written.
        If SHPType = 0 Then
            MessageBox.Show("SHP Type Not Selected", "Cannot Create Files")
            Return
        End If
        ' FieldCount is the upper bound, not the count, so the arrays get one slot per field.
        ' Example: 3 fields give FieldCount 2 and indices 0 to 2. With no fields, FieldCount is -1
        ' and the arrays are empty.
        FieldCount = flds.Count - 1
        Dim FNames(FieldCount) As String
        Dim tDT() As dbaseDataTypes
        Dim tFW() As Integer
        Dim tDW() As Integer
        Dim myFld As dBaseField
        Dim MyIndex As Integer

        ReDim tDT(FieldCount)
        ReDim tFW(FieldCount)
        ReDim tDW(FieldCount)


        ' MyIndex starts at 0 by default, so the arrays follow the order in which AddField stored
        ' the fields.
        For Each myFld In flds
            FNames(MyIndex) = myFld.FieldName
            tDT(MyIndex) = myFld.FieldDataType
            tFW(MyIndex) = myFld.FieldWidth
            tDW(MyIndex) = myFld.DecimalDigits
            MyIndex += 1
        Next

        FName = NewFileName

        ' The shape file is created using the control's current UTM zone, mUTMZone.
        ShpIO.CreateSHPFile(FName, SHPType, FNames, tDT, tFW, tDW, False, mUTMZone)

        Dim tda As New DrawingAttributes
        ' A line width of 0 is raised to 1 before the attributes are written.
        If LineWidth = 0 Then LineWidth = 1
        ' Any non-zero FillStyle from the template turns polygon fill on.
        tda.FillPolygon = Convert.ToBoolean(FillStyle)
        tda.DrawLabels = False
        tda.DrawThematic = False
        tda.DrawingFillColor = IntegerToRGBQuad(FillCol)
        tda.DrawingLineColor = IntegerToRGBQuad(LineCol)
        tda.DrawingLineWidth = LineWidth
        tda.PointStyle = _DestMapControl.DefaultNewPointStyle
        tda.DrawWithWorldSize = False
        tda.PointWorldSize = 2
        tda.WriteToFile(FName)

    End Sub

    Private Sub tsbNewSHP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbNewSHP.Click
        Me.DestMapControl.FieldFolder = DestMapControl.FieldFolder
        DestMapControl.UI_CreateNewSHPFile()
    End Sub

    Private Sub mnuExtract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExtractCurrView.Click
        Dim tExt As String
        Dim NewName As String
        Dim tPath As String
        ' Only .SID and .JP2 layers are extracted; other extensions fall through and nothing
        ' happens.
        tExt = Path.GetExtension(mActiveLayer).ToUpper
        Select Case tExt

            Case ".SID", ".JP2"
                ' The output goes to FieldFolder\Images\NAIP under the layer's base name with a
                ' .tif extension.
                tPath = IO.Path.Combine(DestMapControl.FieldFolder, "Images", "NAIP")
                NewName = Path.GetFileNameWithoutExtension(mActiveLayer) & ".tif"
                NewName = Path.Combine(tPath, NewName)
                With Me.DestMapControl
                    ' The current view bounds are passed as left, top, right (left + width) and
                    ' bottom (top - height), with Y growing upward.
                    .ExtractFromSid(mActiveLayer, NewName, .ScaleLeft, .ScaleTop, (.ScaleLeft + .ScaleWidth), (.ScaleTop - .ScaleHeight), 1)
                End With
            Case Else

        End Select

    End Sub

    Private Sub JPGWithWorldToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles JPGWithWorldToolStripMenuItem.Click
        _DestMapControl.SaveImageAsJPG(mActiveLayer, "NotSet", Nothing, Nothing)

    End Sub

    Private Sub SHPFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SHPFileToolStripMenuItem.Click
        'Save into a shp, Change the raster into a tbl, and add it as a point file
        Dim sfd As New SaveFileDialog
        sfd.Filter = "SHP files (*.shp)|*.shp"
        sfd.FilterIndex = 0
        ' The save dialog opens in the active layer's folder, and the chosen name is passed to
        ' SaveLayerAsSHP.
        sfd.InitialDirectory = Path.GetDirectoryName(mActiveLayer)

        If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then

            _DestMapControl.SaveLayerAsSHP(mActiveLayer, sfd.FileName, False, False)

        End If

    End Sub


    Private Sub CropNullAreasToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CropNullAreasToolStripMenuItem.Click
        'The sent value must be a raster, we cannot nullify nonraster items
        Dim myRaster As GK_RasterLayer
        Dim tExt As String
        myRaster = _DestMapControl.GetAccessToRaster(mActiveLayer)
        ' Layers that are not rasters return Nothing here, and the handler stops.
        If myRaster Is Nothing Then Return
        myRaster.CropNullAreas()
        tExt = Path.GetExtension(myRaster.LayerName).ToUpper

        ' tExt is upper case, but Option Compare Text lets Select Case match ".grd" and ".bmp"
        ' anyway. Only these two types are saved back over the same file after cropping.
        Select Case tExt
            Case ".grd"
                _DestMapControl.SaveSurfaceAsSurferGrid(myRaster.LayerName, myRaster.LayerName)
            Case ".bmp"
                _DestMapControl.SaveSurfaceAsBMP(myRaster.LayerName, myRaster.LayerName)
            Case Else
                MessageBox.Show("Layer Not Saved Automatically")


        End Select
    End Sub

    Private Sub DecimateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DecimateToolStripMenuItem.Click
        'The sent value must be a raster, we cannot decimate nonraster items
        _DestMapControl.RasterDecimate(mActiveLayer, 1)
    End Sub

    Private Sub DragScroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragOver
        ' The cursor position is converted to tree coordinates to test whether a drag is near the
        ' top or bottom edge.
        Dim p As Point = TreeView1.PointToClient(Windows.Forms.Cursor.Position)
        If p.Y + 20.0F > TreeView1.Height Then
            ' &H115 is WM_VSCROLL. A wParam of 1 scrolls down one line when the cursor is within
            ' 20 pixels of the bottom, and 0 scrolls up one line within 20 pixels of the top.
            SendMessage(TreeView1.Handle, &H115, 1, 1)
        ElseIf p.Y < 20.0F Then
            SendMessage(TreeView1.Handle, &H115, 0, 1)
        End If
    End Sub

    Private Sub mnuMBZoom2Layer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMBZoom2Layer.Click
        _DestMapControl.ZoomToLayer(mActiveLayer)
    End Sub

    Private Sub AdjustPointOffsetByHeadingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdjustPointOffsetByHeadingToolStripMenuItem.Click
        _DestMapControl.AdjustPointOffsetByHeading(mActiveLayer)
    End Sub

    Private Sub ReProjectToThisUTMZoneToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReProjectToThisUTMZoneToolStripMenuItem.Click
        Dim StartingZone As Integer
        Dim UserBox As DialogInputBox
        UserBox = New DialogInputBox
        Dim myRaster As GK_RasterLayer
        myRaster = _DestMapControl.GetAccessToRaster(mActiveLayer)
        UserBox.TopMost = True
        ' The input box is pre-filled with the current project zone, mUTMZone.
        UserBox.SetCaptions("Enter The Zone that the data is currently projected" & vbCrLf & "The current project is in Zone " & mUTMZone.ToString, "ReProject Raster", mUTMZone.ToString, True, False)
        If UserBox.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Convert.ToInt32 throws if the entry is not a whole number.
            StartingZone = Convert.ToInt32(UserBox.Value)
            ' Reprojection runs only when the layer is a raster and the zone is positive. It
            ' receives the object returned by myRaster.Clone, not myRaster itself.
            If (Not myRaster Is Nothing And StartingZone > 0) Then
                ReprojectRaster(StartingZone, DirectCast(myRaster.Clone, GK_RasterLayer))
            End If
        End If

    End Sub


End Class
