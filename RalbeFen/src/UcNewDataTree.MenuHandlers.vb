' Implements the tree's move, copy, lookup and check-state helpers and the handlers for its
' context menus, where each node stands for a folder or file under _TreeStartPath. A node's disk
' path is always _TreeStartPath followed by TreeNode.FullPath, and the same string names the layer
' in the map controls, so lookups and layer calls agree only while the two stay in step. MoveNode
' and CopyNode read the LayerSource kept in a node's Tag and hand each file type to a matching
' DestMapControl file-set method. Most menu handlers act on the shared
' CommonFunctions.mActiveLayer path, first on the main map and then, when one is set, on the
' secondary map. Option Compare Text makes every = and Select Case string comparison in this file
' case-insensitive.
Option Compare Text

Partial Public Class UcNewDataTree
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Moves the folder or file set behind SourceNode into DestNode's folder and returns True when
    ''' the move is reported done; a DestNode of Nothing means the tree root. Paths are built by
    ''' plain concatenation, so _TreeStartPath is expected to end with a separator.
    ''' </summary>
    Private Function MoveNode(ByVal SourceNode As Windows.Forms.TreeNode, ByVal DestNode As System.Windows.Forms.TreeNode) As Boolean

        Dim SourceFullPath As String
        Dim DestFullPath As String

        Dim LaySource As RalbeFen.Structures.LayerSource

        LaySource = CType(SourceNode.Tag, RalbeFen.Structures.LayerSource)

        Dim mCopy As Boolean

        ' Example: _TreeStartPath "C:\Data\", SourceNode.FullPath "Site\a.shp" and
        ' DestNode.FullPath "Other" give SelFileName "a.shp" and FullDestPath
        ' "C:\Data\Other\a.shp".
        Dim SelFileName As String = IO.Path.GetFileName(Me._TreeStartPath & SourceNode.FullPath)

        Dim FullDestPath As String

        If DestNode Is Nothing Then
            FullDestPath = Me._TreeStartPath & SelFileName
        Else
            FullDestPath = Me._TreeStartPath & DestNode.FullPath & "\" & SelFileName
        End If


        ' A folder is moved here and its loaded layers are re-pointed, while file types go to the
        ' map control's file-set movers; the types with empty cases, and any type without a case,
        ' leave mCopy False.
        Select Case LaySource


            Case RalbeFen.Structures.LayerSource.Directory

                SourceFullPath = Me._TreeStartPath & SourceNode.FullPath
                If DestNode Is Nothing Then
                    DestFullPath = Me._TreeStartPath
                Else

                    DestFullPath = Me._TreeStartPath & DestNode.FullPath
                End If

                ' DestFullPath becomes the target folder plus the source folder's name, e.g.
                ' "C:\Data\Other" plus "Site" gives "C:\Data\Other\Site", so MoveTo gives the
                ' moved folder its old name.
                If DestFullPath.EndsWith("\") = False Then
                    DestFullPath &= "\"
                End If
                DestFullPath &= SourceNode.Text


                Dim someDir As System.IO.DirectoryInfo
                someDir = New System.IO.DirectoryInfo(SourceFullPath)

                ' On failure the message is shown and False is returned before any layer is
                ' renamed, so the maps keep their old paths, which still match the disk.
                Try
                    someDir.MoveTo(DestFullPath)
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                    Return False
                End Try

                Dim ImageStack As Generic.List(Of String)
                Dim DrawStack As Generic.List(Of String)

                'Get List of Layer Names
                DrawStack = DestMapControl.GetDrawingLayerList
                ' A layer is renamed only when its own folder equals the moved folder
                ' (case-insensitive here), e.g. "C:\Data\Site\a.shp" becomes
                ' "C:\Data\Other\Site\a.shp"; the Is Nothing check covers a map that returns no
                ' list.
                If DrawStack Is Nothing = False Then
                    For Each LayName As String In DrawStack

                        If System.IO.Path.GetDirectoryName(LayName) = SourceFullPath Then
                            Dim LayFileName As String = System.IO.Path.GetFileName(LayName)

                            ' The separator is added only on the first match, because EndsWith is
                            ' True from then on; later matches reuse the same prefix.
                            If DestFullPath.EndsWith("\") = False Then
                                DestFullPath = DestFullPath & "\"
                            End If

                            Me.DestMapControl.RenameDrawingLayer(LayName, DestFullPath & LayFileName)

                        End If

                    Next
                End If


                'Get List of Layer Names
                ImageStack = DestMapControl.GetDisplayRasterList
                If ImageStack Is Nothing = False Then
                    For Each ImageName As String In ImageStack

                        If System.IO.Path.GetDirectoryName(ImageName) = SourceFullPath Then
                            Dim LayFileName As String = System.IO.Path.GetFileName(ImageName)

                            If DestFullPath.EndsWith("\") = False Then
                                DestFullPath = DestFullPath & "\"
                            End If

                            Me.DestMapControl.RenameRasterLayer(ImageName, DestFullPath & LayFileName)

                        End If
                    Next
                End If

                ' Data rasters are re-pointed with RenameRasterLayer too, using the same folder
                ' match as the display rasters above.
                ImageStack = DestMapControl.GetDataRasterList
                If ImageStack Is Nothing = False Then
                    For Each ImageName As String In ImageStack

                        If System.IO.Path.GetDirectoryName(ImageName) = SourceFullPath Then
                            Dim LayFileName As String = System.IO.Path.GetFileName(ImageName)

                            If DestFullPath.EndsWith("\") = False Then
                                DestFullPath = DestFullPath & "\"
                            End If

                            Me.DestMapControl.RenameRasterLayer(ImageName, DestFullPath & LayFileName)

                        End If
                    Next
                End If


                ' The folder move succeeded, so True is returned whether or not any loaded layer
                ' matched.
                mCopy = True

            Case RalbeFen.Structures.LayerSource.SHPFile

                ' Each file-set mover receives the full source file name and the full new file
                ' name, and its Boolean result becomes this method's result.
                mCopy = Me.DestMapControl.MoveSHPFileSet(Me._TreeStartPath & SourceNode.FullPath, FullDestPath)


            Case RalbeFen.Structures.LayerSource.JPGFile

                mCopy = Me.DestMapControl.MoveJPGFileSet(Me._TreeStartPath & SourceNode.FullPath, FullDestPath)

            Case RalbeFen.Structures.LayerSource.ECWFile

                mCopy = Me.DestMapControl.MoveECWFileSet(Me._TreeStartPath & SourceNode.FullPath, FullDestPath)

            ' Both BMP sources share one mover, as both TIF sources do further down.
            Case RalbeFen.Structures.LayerSource.MB_BMPFile, RalbeFen.Structures.LayerSource.BMPFile


                mCopy = Me.DestMapControl.MoveBMPFileSet(Me._TreeStartPath & SourceNode.FullPath, FullDestPath)

            Case RalbeFen.Structures.LayerSource.CSVFile

                mCopy = Me.DestMapControl.MoveCSVFileSet(Me._TreeStartPath & SourceNode.FullPath, FullDestPath)

            Case RalbeFen.Structures.LayerSource.DBFFile

                mCopy = Me.DestMapControl.MoveDBFFileSet(Me._TreeStartPath & SourceNode.FullPath, FullDestPath)


            Case RalbeFen.Structures.LayerSource.TIFFile, RalbeFen.Structures.LayerSource.MB_TIFFile


                mCopy = Me.DestMapControl.MoveTIFFileSet(Me._TreeStartPath & SourceNode.FullPath, FullDestPath)

            Case RalbeFen.Structures.LayerSource.Surfer6Grid


                mCopy = Me.DestMapControl.MoveSurferGridFileSet(Me._TreeStartPath & SourceNode.FullPath, FullDestPath)

            Case RalbeFen.Structures.LayerSource.SIDFile

                mCopy = Me.DestMapControl.MoveSIDFileSet(Me._TreeStartPath & SourceNode.FullPath, FullDestPath)

            ' These sources have no mover, so mCopy keeps its default False and the node is
            ' reported as not moved.
            Case RalbeFen.Structures.LayerSource.TXTFile

            Case RalbeFen.Structures.LayerSource.ARXFile

            Case RalbeFen.Structures.LayerSource.PDFFile

            Case RalbeFen.Structures.LayerSource.ExcelFile

            Case RalbeFen.Structures.LayerSource.AccessFile

            Case RalbeFen.Structures.LayerSource.Surfer7Grid

        End Select

        Return mCopy

    End Function


    ''' <summary>
    ''' Copies the file set behind SourceNode into the folder of DestNode under the same name. A
    ''' DestNode of Nothing means the tree root. Source types without a case return False.
    ''' </summary>
    Private Function CopyNode(ByVal SourceNode As System.Windows.Forms.TreeNode, ByVal DestNode As System.Windows.Forms.TreeNode) As Boolean

        Dim LaySource As RalbeFen.Structures.LayerSource

        LaySource = CType(SourceNode.Tag, RalbeFen.Structures.LayerSource)

        Dim SourceFullPath As String
        Dim DestFullPath As String

        Dim mCopy As Boolean

        ' The file-set calls take the new file's full name, built as in MoveNode.
        Dim SelFileName As String = IO.Path.GetFileName(Me._TreeStartPath & SourceNode.FullPath)

        If DestNode Is Nothing Then
            DestFullPath = Me._TreeStartPath & SelFileName
        Else
            DestFullPath = Me._TreeStartPath & DestNode.FullPath & "\" & SelFileName
        End If


        Select Case LaySource

            ' DestFullPath already ends with the source folder's own name, so CopyDirectory
            ' creates that folder inside the target. Map layers are left alone because the
            ' originals stay where they are.
            Case RalbeFen.Structures.LayerSource.Directory

                SourceFullPath = Me._TreeStartPath & SourceNode.FullPath

                Dim SourceDir As System.IO.DirectoryInfo

                SourceDir = New System.IO.DirectoryInfo(SourceFullPath)

                ' This method does not catch exceptions from CopyDirectory, so they reach the caller.
                Microsoft.VisualBasic.FileIO.FileSystem.CopyDirectory(SourceFullPath, DestFullPath)

                mCopy = True

            Case RalbeFen.Structures.LayerSource.SHPFile

                mCopy = Me.DestMapControl.CopySHPFileSet(Me._TreeStartPath & SourceNode.FullPath, DestFullPath)


            Case RalbeFen.Structures.LayerSource.CSVFile

                mCopy = Me.DestMapControl.CopyCSVFileSet(Me._TreeStartPath & SourceNode.FullPath, DestFullPath)

            Case RalbeFen.Structures.LayerSource.DBFFile

                mCopy = Me.DestMapControl.CopyDBFFileSet(Me._TreeStartPath & SourceNode.FullPath, DestFullPath)


            Case RalbeFen.Structures.LayerSource.JPGFile

                mCopy = Me.DestMapControl.CopyJPGFileSet(Me._TreeStartPath & SourceNode.FullPath, DestFullPath)

            Case RalbeFen.Structures.LayerSource.ECWFile

                mCopy = Me.DestMapControl.CopyECWFileSet(Me._TreeStartPath & SourceNode.FullPath, DestFullPath)

            ' Surfer 7 and Surfer 6 grids both go through CopySurferGridFileSet. Unlike MoveNode,
            ' no TIF or MB_ source has a case here, so those return False.
            Case RalbeFen.Structures.LayerSource.Surfer7Grid

                mCopy = Me.DestMapControl.CopySurferGridFileSet(Me._TreeStartPath & SourceNode.FullPath, DestFullPath)

            Case RalbeFen.Structures.LayerSource.BMPFile

                mCopy = Me.DestMapControl.CopyBMPFileSet(Me._TreeStartPath & SourceNode.FullPath, DestFullPath)

            Case RalbeFen.Structures.LayerSource.Surfer6Grid

                mCopy = Me.DestMapControl.CopySurferGridFileSet(Me._TreeStartPath & SourceNode.FullPath, DestFullPath)

            Case RalbeFen.Structures.LayerSource.SIDFile

                mCopy = Me.DestMapControl.CopySIDFileSet(Me._TreeStartPath & SourceNode.FullPath, DestFullPath)

        End Select


        Return mCopy

    End Function


    ''' <summary>
    ''' Returns True when node1 is an ancestor of node2 at any depth, by walking node2's Parent
    ''' chain until it reaches node1 or a root. Example: with A &gt; B &gt; C, ContainsNode(A, C)
    ''' checks C.Parent = B, then B.Parent = A, and returns True. A node does not count as
    ''' containing itself, and Nothing for either argument gives False.
    ''' </summary>
    Private Function ContainsNode(ByVal node1 As Windows.Forms.TreeNode, ByVal node2 As Windows.Forms.TreeNode) As Boolean

        If (node2 Is Nothing Or node1 Is Nothing) Then
            Return False
        ElseIf (node2.Parent Is Nothing) Then  '// Parent is null
            Return False
        ElseIf (node2.Parent.Equals(node1)) Then
            Return True
            '// Recurse through the parents
        Else
            Return ContainsNode(node1, node2.Parent)
        End If

    End Function

    ''' <summary>
    ''' Removes the first node whose _TreeStartPath-prefixed full path equals NodeName, searching
    ''' each root in order with the two-argument LookForNode. A matching root has no parent, so it
    ''' is removed with no collapse or expand.
    ''' </summary>
    Private Sub RemoveNode(ByVal NodeName As String)
        Dim Nod As TreeNode
        Dim NodeBefore As TreeNode

        Dim FoundNode As TreeNode = Nothing

        For Each Nod In Me.TreeView1.Nodes
            FoundNode = LookForNode(Nod, NodeName)
            If FoundNode IsNot Nothing Then
                Exit For
            End If
        Next

        If FoundNode Is Nothing = False Then
            ' The parent is saved before Remove, because the removed node no longer reaches it
            ' afterwards.
            NodeBefore = FoundNode.Parent

            FoundNode.Remove()

            If NodeBefore Is Nothing = False Then
                ' Collapse then Expand leaves the former parent expanded and raises the tree's
                ' collapse and expand events for it once more.
                NodeBefore.Collapse()
                NodeBefore.Expand()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Searches the whole tree for the node whose _TreeStartPath-prefixed full path equals SelPath,
    ''' comparing in upper case. Roots are checked in order, and below a root the search runs
    ''' depth-first through the two-argument overload. The first match wins, and Nothing is returned
    ''' when none matches.
    ''' </summary>
    Private Function LookForNode(ByVal SelPath As String) As System.Windows.Forms.TreeNode

        For Each nod As Windows.Forms.TreeNode In Me.TreeView1.Nodes

            Dim nodePath As String = nod.FullPath.ToUpper

            Dim mNode As Windows.Forms.TreeNode
            Dim mToNode As Windows.Forms.TreeNode

            ' Example: _TreeStartPath "C:\Data\" and root "Site" give "C:\DATA\SITE", which
            ' matches a SelPath of "c:\data\site".
            If _TreeStartPath.ToUpper + nodePath.ToUpper = SelPath.ToUpper Then
                Return nod
            Else
                If nod.GetNodeCount(True) > 0 Then

                    For Each toNod As Windows.Forms.TreeNode In nod.Nodes
                        mToNode = LookForNode(toNod, SelPath)

                        If mToNode IsNot Nothing Then
                            Return mToNode
                        End If
                    Next
                Else

                    nodePath = nod.FullPath.ToUpper

                    If _TreeStartPath.ToUpper + nodePath.ToUpper = SelPath.ToUpper Then
                        Return nod
                    End If
                End If

            End If

        Next

        Return Nothing

    End Function


    ''' <summary>
    ''' Depth-first, pre-order search from Nod: Nod is checked first, then each child in turn, and a
    ''' child's subtree is searched before the next child is tried. Both sides are upper-cased, so
    ''' case does not matter.
    ''' </summary>
    Private Function LookForNode(ByVal Nod As TreeNode, ByVal NodeName As String) As System.Windows.Forms.TreeNode

        Dim nodePath As String = Nod.FullPath.ToUpper

        Dim mNode As Windows.Forms.TreeNode

        If _TreeStartPath.ToUpper + nodePath.ToUpper = NodeName.ToUpper Then
            Return Nod
        Else

            For Each ChldNode As Windows.Forms.TreeNode In Nod.Nodes

                nodePath = ChldNode.FullPath.ToUpper

                If _TreeStartPath.ToUpper + nodePath.ToUpper = NodeName.ToUpper Then
                    Return ChldNode
                End If

                mNode = LookForNode(ChldNode, NodeName)

                If mNode IsNot Nothing Then
                    Return mNode
                End If
            Next

        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Sets Checked on every node, at any depth, whose prefixed full path equals LayerName, and
    ''' does not stop at the first match. Setting Checked in code still raises the TreeView's
    ''' BeforeCheck and AfterCheck events for each node it touches.
    ''' </summary>
    Public Sub ChangeCheckStatus(ByVal LayerName As String, ByVal Checked As Boolean)

        For Each nod As Windows.Forms.TreeNode In TreeView1.Nodes

            ' Root nodes are tested only against the exact path; the "*" wildcard is honoured only
            ' by ChangeCheckSubNodes, below the roots.
            If _TreeStartPath & nod.FullPath = LayerName Then
                nod.Checked = Checked
            End If

            Call Me.ChangeCheckSubNodes(nod, LayerName, Checked)

        Next

    End Sub


    ''' <summary>
    ''' Recursively sets Checked on all descendants of n that match LayerName, or on every
    ''' descendant when LayerName is "*". n itself is never changed; for example, ("*", False) on a
    ''' root unchecks everything under it but leaves the root as it was.
    ''' </summary>
    Public Sub ChangeCheckSubNodes(ByVal n As TreeNode, ByVal LayerName As String, ByVal Checked As Boolean)

        For Each nod As TreeNode In n.Nodes

            If _TreeStartPath & nod.FullPath = LayerName Or LayerName = "*" Then
                nod.Checked = Checked
            End If

            Call ChangeCheckSubNodes(nod, LayerName, Checked)

        Next

    End Sub

    ''' <summary>
    ''' The same layer path is moved in front on the main map and, when a secondary map exists, on
    ''' that map too, so both keep the same stacking.
    ''' </summary>
    Private Sub mnuMBRasToFront_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMBRasToFront.Click

        Me._DestMapControl.RasterBringToFront(CommonFunctions.mActiveLayer)
        If Not Me.SecondaryMap Is Nothing Then
            Me._SecondaryMap.RasterBringToFront(CommonFunctions.mActiveLayer)
        End If

    End Sub

    Private Sub mnuMBRasToBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMBRasToBack.Click

        Me._DestMapControl.RasterSendToBack(CommonFunctions.mActiveLayer)
        If Not Me.SecondaryMap Is Nothing Then
            Me._SecondaryMap.RasterSendToBack(CommonFunctions.mActiveLayer)
        End If

    End Sub

    ''' <summary>
    ''' The node is unchecked before the layer is removed from each map, so the tree no longer shows
    ''' the layer as loaded.
    ''' </summary>
    Private Sub mnuUnloadMBRaster_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUnloadMBRaster.Click

        Call Me.ChangeCheckStatus(CommonFunctions.mActiveLayer, False)
        Me._DestMapControl.RemoveLayer(CommonFunctions.mActiveLayer)
        If Not Me.SecondaryMap Is Nothing Then
            Me._SecondaryMap.RemoveLayer(CommonFunctions.mActiveLayer)
        End If

    End Sub

    ''' <summary>
    ''' Chooses the recycling action from SelItemLaySource, not from the path's extension. For each
    ''' handled type the layer leaves both maps first, then its file set goes to the recycle bin,
    ''' and finally its node is removed. TIF, BMP and all other sources do nothing.
    ''' </summary>
    Private Sub mnuRecycleMBRaster_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRecycleMBRaster.Click

        Dim FullPath As String = CommonFunctions.mActiveLayer

        Select Case Me.SelItemLaySource

            Case RalbeFen.Structures.LayerSource.MB_BMPFile

                Me._DestMapControl.RemoveLayer(FullPath)
                If Not Me.SecondaryMap Is Nothing Then
                    Me._SecondaryMap.RemoveLayer(FullPath)
                End If
                Me._DestMapControl.SendBMPFileSetToRecycleBin(FullPath)
                RemoveNode(FullPath)

            Case RalbeFen.Structures.LayerSource.MB_TIFFile

                Me._DestMapControl.RemoveLayer(FullPath)
                If Not Me.SecondaryMap Is Nothing Then
                    Me._SecondaryMap.RemoveLayer(FullPath)
                End If
                Me._DestMapControl.SendTIFFileSetToRecycleBin(FullPath)
                RemoveNode(CommonFunctions.mActiveLayer)


            Case RalbeFen.Structures.LayerSource.ECWFile

                Me._DestMapControl.RemoveLayer(FullPath)
                If Not Me.SecondaryMap Is Nothing Then
                    Me._SecondaryMap.RemoveLayer(FullPath)
                End If
                Me._DestMapControl.SendECWFileSetToRecycleBin(FullPath)
                RemoveNode(FullPath)

            Case RalbeFen.Structures.LayerSource.JPEG2000

                Me._DestMapControl.RemoveLayer(FullPath)
                If Not Me.SecondaryMap Is Nothing Then
                    Me._SecondaryMap.RemoveLayer(FullPath)
                End If
                Me._DestMapControl.SendJP2FileSetToRecycleBin(FullPath)
                RemoveNode(FullPath)


            Case RalbeFen.Structures.LayerSource.JPGFile

                Me._DestMapControl.RemoveLayer(FullPath)
                If Not Me.SecondaryMap Is Nothing Then
                    Me._SecondaryMap.RemoveLayer(FullPath)
                End If
                Me._DestMapControl.SendJPGFileSetToRecycleBin(FullPath)
                RemoveNode(FullPath)

            Case RalbeFen.Structures.LayerSource.TIFFile, RalbeFen.Structures.LayerSource.BMPFile

        End Select

    End Sub

    Private Sub CreateNewFolderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewFolderToolStripMenuItem.Click

        Dim DiagValue As String
        Dim OpenDialog As DialogInputBox = New DialogInputBox

        OpenDialog.Text = "Enter Folder Name"
        ' The active path is taken as the folder to create in; the caption shows its parent
        ' folder, from GetDirectoryName.
        OpenDialog.lblCaption.Text = "Create New Folder In " + vbCrLf + IO.Path.GetDirectoryName(CommonFunctions.mActiveLayer)

        If OpenDialog.ShowDialog() = DialogResult.OK Then

            DiagValue = OpenDialog.Value

            If Not DiagValue Is Nothing Then

                ' The typed name has illegal characters replaced before use. The subfolder is
                ' created only when the active path is an existing directory, and no tree node is
                ' added here.
                DiagValue = CommonFunctions.ReplaceIllegalChars(DiagValue)
                Dim SelDir As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(CommonFunctions.mActiveLayer)

                If SelDir.Exists Then
                    SelDir.CreateSubdirectory(DiagValue)
                End If

                OpenDialog.Close()

            End If

        End If


    End Sub

    Private Sub CreateSHPFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateSHPFileToolStripMenuItem.Click

        ' The active path is set as FieldFolder before the map control's new-SHP dialog is
        ' started.
        DestMapControl.FieldFolder = CommonFunctions.mActiveLayer


        DestMapControl.UI_CreateNewSHPFile()

    End Sub

    Private Sub ExploreThisFolderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExploreThisFolderToolStripMenuItem.Click
        ' The path is wrapped in quotes so that a folder name with spaces reaches Explorer as a
        ' single argument.
        Shell("Explorer.exe """ & CommonFunctions.mActiveLayer & """", AppWinStyle.NormalFocus)

    End Sub

    Private Sub DeleteThisFolderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteThisFolderToolStripMenuItem.Click

        Dim SelFolder As String = CommonFunctions.mActiveLayer

        ' Every layer loaded from this folder is unloaded from the main map before the folder goes
        ' to the recycle bin. The secondary map and the tree node are left untouched here.
        Me._DestMapControl.UnloadAllFilesLoadedFromPath(CommonFunctions.mActiveLayer)

        WinAPI.RecycleFolder(SelFolder)

    End Sub

    Private Sub UnloadLayerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UnloadLayerToolStripMenuItem.Click
        Dim FullPath As String = CommonFunctions.mActiveLayer

        ' Same sequence as the raster unload: uncheck the node, then remove the layer from the
        ' main map and, if one is set, the secondary map.
        Call Me.ChangeCheckStatus(FullPath, False)
        Me._DestMapControl.RemoveLayer(FullPath)
        If Not Me.SecondaryMap Is Nothing Then
            Me._SecondaryMap.RemoveLayer(FullPath)
        End If

    End Sub

    Private Sub ZoomToThisLayerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomToThisLayerToolStripMenuItem.Click
        Me._DestMapControl.ZoomToLayer(CommonFunctions.mActiveLayer)
        If Not Me.SecondaryMap Is Nothing Then
            Me._SecondaryMap.ZoomToLayer(CommonFunctions.mActiveLayer)
        End If

    End Sub

    Private Sub BringToFrontToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BringToFrontToolStripMenuItem.Click

        ' These drawing-layer calls mirror the raster bring-to-front and send-to-back handlers,
        ' and are repeated on the secondary map when one is set.
        Me._DestMapControl.DrawingBringToFront(CommonFunctions.mActiveLayer)
        If Not Me.SecondaryMap Is Nothing Then
            Me._SecondaryMap.DrawingBringToFront(CommonFunctions.mActiveLayer)
        End If

    End Sub

    Private Sub SendToBackToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendToBackToolStripMenuItem.Click

        Me._DestMapControl.DrawingSendToBack(CommonFunctions.mActiveLayer)
        If Not Me.SecondaryMap Is Nothing Then
            Me._SecondaryMap.DrawingSendToBack(CommonFunctions.mActiveLayer)
        End If

    End Sub

    Private Sub EditLabelsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditLabelsToolStripMenuItem.Click
        Me._DestMapControl.UI_ChangeLabelAppearance(CommonFunctions.mActiveLayer)

    End Sub

    Private Sub StandardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StandardToolStripMenuItem.Click

        Me._DestMapControl.UI_ChangeDrawLayAppearance(CommonFunctions.mActiveLayer)

    End Sub

    Private Sub ThematicColoringToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThematicColoringToolStripMenuItem.Click

        Me._DestMapControl.UI_SetDrawingColorByValues(CommonFunctions.mActiveLayer)
        ' The map is redrawn so the new thematic colours show; the label and standard appearance
        ' handlers above do not redraw here.
        Me._DestMapControl.DrawMap()

    End Sub

    Private Sub ConvertPointSHPToPathToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConvertPointSHPToPathToolStripMenuItem.Click

        Dim SaveAttributes As New RalbeFen.DrawingAttributes

        Dim DialogBox As New DialogInputBox
        Dim Buff As Double

        ' The dialog opens with 50 filled in. The value is read as Single, stored as Double, then
        ' divided by 3.2808, so 50 becomes about 15.24 before it is passed on.
        DialogBox.txtOut.Text = "50"
        DialogBox.Text = "Line Break Radius"
        DialogBox.lblCaption.Text = "Enter a Line Break Distance"

        If DialogBox.ShowDialog() = DialogResult.OK Then

            Buff = Convert.ToSingle(DialogBox.Value)

            Buff /= 3.2808

            Dim NewFilename As String

            ' The new file sits beside the source with "-Lines.SHP" added to its base name, e.g.
            ' "C:\Data\pts.shp" gives "C:\Data\pts-Lines.SHP".
            NewFilename = IO.Path.GetDirectoryName(CommonFunctions.mActiveLayer) + "\" + IO.Path.GetFileNameWithoutExtension(CommonFunctions.mActiveLayer) + "-Lines.SHP"

            Me._DestMapControl.ConvertPointSHPToLines(CommonFunctions.mActiveLayer, NewFilename, Buff)
            ' A newly constructed DrawingAttributes is applied to the new lines layer, and the map
            ' is redrawn afterwards.
            Me._DestMapControl.ChangeDrawingAppearance(NewFilename, SaveAttributes, True)

            Me._DestMapControl.DrawMap()

        End If

    End Sub

    Private Sub MergeAllVisibleSHPsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MergeAllVisibleSHPsToolStripMenuItem.Click

        Dim SaveFileName As String

        ' SFD1 is shared with the colour-theme save, so its settings carry over. Filter is always
        ' reset here, but DefaultExt, FilterIndex (1-based) and Title are set only for SHP or CSV
        ' sources; other sources keep whatever the last use left.
        With SFD1

            .InitialDirectory = _SelItemPath
            .AddExtension = True
            .CheckPathExists = True

            .Filter = "SHP files (*.shp)|*.shp|CSV Files (*.csv)|*.csv"
            .AutoUpgradeEnabled = True

            Select Case SelItemLaySource

                Case RalbeFen.Structures.LayerSource.SHPFile
                    .DefaultExt = "shp"
                    .FilterIndex = 1
                    .Title = "Save Merged Layer to SHP File"

                Case RalbeFen.Structures.LayerSource.CSVFile
                    .DefaultExt = "csv"
                    .FilterIndex = 2
                    .Title = "Save Merged Layer to CSV File"
            End Select

            If .ShowDialog() = DialogResult.OK Then

                SaveFileName = .FileName

                ' The chosen file name goes to MergeAllVisibleIdenticalSHPS whichever of the two
                ' filters was picked; cancelling the dialog merges nothing.
                Me._DestMapControl.MergeAllVisibleIdenticalSHPS(SaveFileName)

            End If

        End With

    End Sub


    Private Sub MergeSHPFilesWithZAdjustToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MergeSHPFilesWithZAdjustToolStripMenuItem.Click
        Me._DestMapControl.UI_MergePointSHPFiles()

    End Sub

    Private Sub AdjustGeoReferenceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdjustGeoReferenceToolStripMenuItem.Click

        Me._DestMapControl.UI_AdjustDrawingGeoReference(CommonFunctions.mActiveLayer)

    End Sub

    Private Sub ExportPointFileToLocalProjectionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportPointFileToLocalProjectionToolStripMenuItem.Click

        Me._DestMapControl.ExportPointDrawingToBasePointFile(CommonFunctions.mActiveLayer)

    End Sub

    Private Sub GKDrawingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GKDrawingToolStripMenuItem.Click

        ' The output file name is a fixed path, and the active layer supplies the drawing to save.
        Me._DestMapControl.SaveDrawingToGKT_DRW("C:\TestDraw.GKT_DRW", CommonFunctions.mActiveLayer, False)

    End Sub

    Private Sub CreateGridFromPolygonsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateGridFromPolygonsToolStripMenuItem.Click

        ' This handler does no grid work itself; it raises the event with the active layer path
        ' for a subscriber to handle, as the points variant below does.
        RaiseEvent CreateGridFromPolygons(CommonFunctions.mActiveLayer)

    End Sub

    Private Sub CreateGridFromPointsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateGridFromPointsToolStripMenuItem.Click

        RaiseEvent CreateGridFromPoints(CommonFunctions.mActiveLayer)

    End Sub

    Private Sub SendToRecycleBinToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendToRecycleBinToolStripMenuItem.Click

        Dim FullPath As String = CommonFunctions.mActiveLayer

        ' The layer leaves only the main map. The recycling is then chosen by extension, compared
        ' in upper case; for any other extension the files and the tree node stay.
        Me._DestMapControl.RemoveLayer(FullPath)

        Select Case IO.Path.GetExtension(FullPath).ToUpper

            Case ".SHP"
                Me._DestMapControl.SendSHPFileSetToRecycleBin(FullPath, True)
                RemoveNode(FullPath)

            Case ".CSV"
                Me._DestMapControl.SendCSVFileSetToRecycleBin(FullPath, True)
                RemoveNode(FullPath)

            Case ".DBF"
                Me._DestMapControl.SendDBFFileSetToRecycleBin(FullPath, True)
                RemoveNode(FullPath)

        End Select

    End Sub

    ''' <summary>
    ''' Same sequence as mnuUnloadMBRaster_Click: uncheck the node, remove the layer from the main
    ''' map, then from the secondary map when one is set.
    ''' </summary>
    Private Sub UnloadRasterMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UnloadRasterMenuItem4.Click

        Call Me.ChangeCheckStatus(CommonFunctions.mActiveLayer, False)
        Me._DestMapControl.RemoveLayer(CommonFunctions.mActiveLayer)
        If Me._SecondaryMap Is Nothing = False Then
            Me._SecondaryMap.RemoveLayer(CommonFunctions.mActiveLayer)
        End If

    End Sub

    Private Sub MBRasterBringToFront_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MBRasterBringToFront.Click

        Me._DestMapControl.RasterBringToFront(CommonFunctions.mActiveLayer)
        If Me._SecondaryMap Is Nothing = False Then
            Me._SecondaryMap.RasterBringToFront(CommonFunctions.mActiveLayer)
        End If

    End Sub

    ''' <summary>
    ''' Duplicates MBRasterBringToFront_Click for a different menu item; both act on the main map
    ''' and then the secondary map.
    ''' </summary>
    Private Sub BringToFrontMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BringToFrontMenuItem2.Click
        Me._DestMapControl.RasterBringToFront(CommonFunctions.mActiveLayer)
        If Me._SecondaryMap Is Nothing = False Then
            Me._SecondaryMap.RasterBringToFront(CommonFunctions.mActiveLayer)
        End If
    End Sub

    Private Sub SendToBackMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendToBackMenuItem3.Click
        Me._DestMapControl.RasterSendToBack(CommonFunctions.mActiveLayer)
        If Me._SecondaryMap Is Nothing = False Then
            Me._SecondaryMap.RasterSendToBack(CommonFunctions.mActiveLayer)
        End If

    End Sub

    Private Sub Filt3x3ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Filt3x3ToolStripMenuItem.Click

        Dim mRaster As RalbeFen.GK_RasterLayer

        ' GetAccessToRaster returns Nothing when no raster by this path is loaded, and then
        ' neither map is filtered.
        mRaster = Me._DestMapControl.GetAccessToRaster(CommonFunctions.mActiveLayer)

        If mRaster Is Nothing = False Then

            mRaster.LowPass3x3()
            Me._DestMapControl.DrawMap()

            ' The secondary map's own copy of the raster is looked up by the same path and
            ' filtered separately, so each map filters its own data. This happens only when the
            ' main map held the raster.
            If Me._SecondaryMap Is Nothing = False Then

                If Me._SecondaryMap.GetAccessToRaster(CommonFunctions.mActiveLayer) Is Nothing = False Then
                    Me._SecondaryMap.GetAccessToRaster(CommonFunctions.mActiveLayer).LowPass3x3()
                    Me._SecondaryMap.DrawMap()
                End If

            End If

        End If

    End Sub

    Private Sub Filt5x5ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Filt5x5ToolStripMenuItem.Click


        Dim mRaster As RalbeFen.GK_RasterLayer

        mRaster = Me._DestMapControl.GetAccessToRaster(CommonFunctions.mActiveLayer)

        If mRaster Is Nothing = False Then

            ' Same pattern as the 3x3 filter: filter and redraw the main map, then filter and
            ' redraw the secondary map's copy if it has one.
            mRaster.LowPass5x5()
            Me._DestMapControl.DrawMap()

            If Me._SecondaryMap Is Nothing = False Then

                If Me._SecondaryMap.GetAccessToRaster(CommonFunctions.mActiveLayer) Is Nothing = False Then
                    Me._SecondaryMap.GetAccessToRaster(CommonFunctions.mActiveLayer).LowPass5x5()
                    Me._SecondaryMap.DrawMap()
                End If

            End If

        End If



    End Sub

    Private Sub MedianToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MedianToolStripMenuItem.Click

        Dim mRaster As RalbeFen.GK_RasterLayer

        mRaster = Me._DestMapControl.GetAccessToRaster(CommonFunctions.mActiveLayer)

        If mRaster Is Nothing = False Then

            ' Same pattern again with the 5x5 median filter.
            mRaster.MedianFilter5x5()
            Me._DestMapControl.DrawMap()

            If Me._SecondaryMap Is Nothing = False Then

                If Me._SecondaryMap.GetAccessToRaster(CommonFunctions.mActiveLayer) Is Nothing = False Then
                    Me._SecondaryMap.GetAccessToRaster(CommonFunctions.mActiveLayer).MedianFilter5x5()
                    Me._SecondaryMap.DrawMap()
                End If

            End If

        End If


    End Sub

    Private Sub TrimEndValsMenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrimEndValsMenuItem11.Click

        ' Threshold trimming runs through the main map's own UI, and this handler does not touch
        ' the secondary map.
        Me._DestMapControl.UIApplyThreshold(CommonFunctions.mActiveLayer)

    End Sub

    Private Sub PerformMathOperationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PerformMathOperationToolStripMenuItem.Click

        Me._DestMapControl.UI_PerformMathOperationToRaster(CommonFunctions.mActiveLayer)
        ' A redraw follows the math operation so the changed raster values show.
        Me._DestMapControl.DrawMap()

    End Sub

    Private Sub InsertNullValsMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertNullValsMenuItem7.Click

        ' Choosing Cancel leaves everything unchanged. On OK this handler only sets TargetImage
        ' and LookForNewNullVal; as the prompt says, the colour is then picked with a left click.
        If MessageBox.Show("This feature changes the Null or Transparent value in a source raster." & vbCrLf & _
                        "Use with care!, Left Click on the color to set to transparent." & vbCrLf & _
                        "To Make Permanent Save to a New File?",
                        "Set Null Value", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then Exit Sub

        Me._DestMapControl.TargetImage = CommonFunctions.mActiveLayer
        Me._DestMapControl.LookForNewNullVal = True

    End Sub

    Private Sub CreateContoursMenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateContoursMenuItem9.Click
        _DestMapControl.UI_CreateContourLines(mActiveLayer)
    End Sub

    Private Sub AttributesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttributesToolStripMenuItem.Click

        ' Raster attributes are edited through the main map only.
        Me._DestMapControl.SetRasterAttributes(CommonFunctions.mActiveLayer)

    End Sub

    Private Sub ThematicColorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThematicColorToolStripMenuItem.Click

        Me._DestMapControl.UI_SetRasterColorByValues(CommonFunctions.mActiveLayer)

    End Sub

    Private Sub LoadColorThemeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadColorThemeToolStripMenuItem.Click
        ' A redraw follows loading the palette; the thematic-colour handler just above issues
        ' none.
        Me._DestMapControl.UI_SetColorPalette(CommonFunctions.mActiveLayer)
        Me._DestMapControl.DrawMap()


    End Sub

    Private Sub SaveColorThemeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveColorThemeToolStripMenuItem.Click
        Dim DefaultColorFolder As String
        Dim SelectedFileName As String
        Dim ThemeFolder As System.IO.DirectoryInfo

        ' AppPath is joined directly to "Color Tables", so it is expected to end with a separator.
        ' The folder is created when missing so the dialog can open in it.
        DefaultColorFolder = CommonFunctions.AppPath & "Color Tables"

        With SFD1

            .InitialDirectory = DefaultColorFolder

            ThemeFolder = New System.IO.DirectoryInfo(DefaultColorFolder)

            If ThemeFolder.Exists = False Then
                ThemeFolder.Create()
            End If

            .DefaultExt = "COL_PAL"
            .Filter = "Palette Files (*.COL_TAB)|*.COL_TAB"
            .FilterIndex = 0

            ' Cancelling the dialog exits before anything is saved.
            If .ShowDialog() <> DialogResult.OK Then
                Exit Sub
            End If

            SelectedFileName = .FileName

        End With

        ' The palette of the active layer is written to the chosen file by the main map.
        Me._DestMapControl.SaveColorPalette(SelectedFileName, CommonFunctions.mActiveLayer)

    End Sub

    Private Sub BMPToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BMPToolStripMenuItem.Click

        ' Saves the active layer's surface as a BMP through the main map only.
        Me._DestMapControl.SaveSurfaceAsBMP(CommonFunctions.mActiveLayer, "NotSet")

    End Sub


End Class
