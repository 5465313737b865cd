' Builds and maintains a tree of folders and files under a start directory, and links checked
' nodes to map controls. A node's disk path is always the start path joined to its FullPath, so
' the path properties keep a trailing backslash to make that join line up. Folders are added with
' a DUMMY child so they show an expander before their contents are read. LookForNode maps a disk
' path back to a node, and AddNode and RemoveNode use it to follow file changes. Option Compare
' Text makes the string "=" comparisons here ignore case.
Option Compare Text
Imports Structures
Imports System.Drawing.Drawing2D
Imports BruTile.Desktop

Partial Public Class ucDataTree
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents UploadBoundarytoSelleToToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem


    ''' <summary>
    ''' Turns the tree back on so its nodes can be clicked and checked again.
    ''' </summary>
    Private Sub tsbUnlockTree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbUnlockTree.Click
        Me.TreeView1.Enabled = True
    End Sub
#Region "Properties"
    ''' <summary>
    ''' Optional second map. ClearMap checks it for Nothing before clearing it.
    ''' </summary>
    Public Property SecondaryMap() As MapDisplayControl
        Get
            Return _SecondaryMap
        End Get
        Set(ByVal value As MapDisplayControl)
            _SecondaryMap = value
        End Set
    End Property
    ''' <summary>
    ''' ClearMap calls this control without a Nothing check, so it must be set before ClearMap runs.
    ''' </summary>
    Public Property DestMapControl() As MapDisplayControl
        Get
            Return _DestMapControl
        End Get
        Set(ByVal value As MapDisplayControl)
            _DestMapControl = value
        End Set
    End Property
    ''' <summary>
    ''' The getter adds a missing trailing backslash and stores it, and returns "" while unset.
    ''' Setting Nothing is ignored. For example, "C:\Data" becomes "C:\Data\", so "C:\Data\" &amp;
    ''' "Roads" gives a real folder path.
    ''' </summary>
    Public Property TreeStartPath() As String
        Get
            If _TreeStartPath IsNot Nothing Then
                If Not _TreeStartPath.EndsWith("\") Then _TreeStartPath += "\"
                Return _TreeStartPath
            Else : Return ""
            End If
        End Get
        Set(ByVal value As String)
            If value IsNot Nothing Then
                If Not value.EndsWith("\") Then value += "\"
                _TreeStartPath = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same trailing-backslash rule as TreeStartPath, and the same handling of Nothing.
    ''' </summary>
    Public Property AppendedDataPath() As String
        Get
            If _AppendedDataPath IsNot Nothing Then
                If Not _AppendedDataPath.EndsWith("\") Then _AppendedDataPath += "\"
                Return _AppendedDataPath
            Else : Return ""
            End If
        End Get
        Set(ByVal value As String)
            If value IsNot Nothing Then
                If Not value.EndsWith("\") Then value += "\"
                _AppendedDataPath = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same trailing-backslash rule as TreeStartPath, and the same handling of Nothing.
    ''' </summary>
    Public Property GeneralDataPath() As String
        Get
            If _GeneralDataPath IsNot Nothing Then
                If Not _GeneralDataPath.EndsWith("\") Then _GeneralDataPath += "\"
                Return _GeneralDataPath
            Else : Return ""
            End If
        End Get
        Set(ByVal value As String)
            If value IsNot Nothing Then
                If Not value.EndsWith("\") Then value += "\"
                _GeneralDataPath = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The grid-creation menu item is shown and enabled only while this flag is True.
    ''' </summary>
    Public Property GridEnabled() As Boolean
        Get
            Return _GridEnabled
        End Get
        Set(ByVal value As Boolean)
            _GridEnabled = value
            CreateGridFromPointsToolStripMenuItem.Visible = value
            CreateGridFromPointsToolStripMenuItem.Enabled = value
        End Set
    End Property

    Public Property MappingService() As WebMapPlugin
        Get
            Return _webMapPlugin
        End Get
        Set(ByVal value As WebMapPlugin)
            _webMapPlugin = value
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Has an event-handler signature so it can be wired to a button or menu. Layers are unchecked
    ''' before the maps are cleared.
    ''' </summary>
    Public Sub ClearMap(ByVal sender As Object, ByVal e As EventArgs)
        UncheckAllLayers()
        _DestMapControl.ClearMap()
        If Not _SecondaryMap Is Nothing Then _SecondaryMap.ClearMap()
    End Sub
    ''' <summary>
    ''' LayerName must be the full disk path, for example "C:\Data\" &amp; "Roads\Main.shp". Every
    ''' matching node is set, not just the first, and case is ignored.
    ''' </summary>
    Public Sub ChangeCheckStatus(ByVal LayerName As String, ByVal Checked As Boolean)
        For Each n As TreeNode In TreeView1.Nodes
            If _TreeStartPath & n.FullPath = LayerName Then n.Checked = Checked
            ChangeCheckSubNodes(n, LayerName, Checked)
        Next
    End Sub
    Public Sub ChangeCheckSubNodes(ByVal n As TreeNode, ByVal LayerName As String, ByVal Checked As Boolean)
        For Each subn As TreeNode In n.Nodes
            ' "*" matches every descendant. It is tested only here, so root nodes passed to
            ' ChangeCheckStatus are never matched by "*".
            If _TreeStartPath & subn.FullPath = LayerName Or LayerName = "*" Then subn.Checked = Checked
            ChangeCheckSubNodes(subn, LayerName, Checked)
        Next
    End Sub
    ''' <summary>
    ''' Only the first match in root order is removed. Collapsing and then expanding the parent
    ''' redraws its children. A removed root has no parent to refresh.
    ''' </summary>
    Private Sub RemoveNode(ByVal NodeName As String)
        Dim FoundNod As TreeNode = Nothing
        Dim P As TreeNode
        For Each N As TreeNode In TreeView1.Nodes
            FoundNod = LookForNode(N, NodeName)
            If FoundNod IsNot Nothing Then Exit For
        Next
        If FoundNod IsNot Nothing Then
            P = FoundNod.Parent
            FoundNod.Remove()
            If P IsNot Nothing Then
                P.Collapse()
                P.Expand()
            End If
        End If
    End Sub
    Private Sub AddNode(ByVal FilePath As String)

        Dim DirName As String = System.IO.Path.GetDirectoryName(FilePath)
        ' GetDirectoryName returns "C:\Data" for "C:\Data\a.shp". Adding "\" lets it match the
        ' normalized start path, so the file belongs at root level.
        If (DirName & "\") = _TreeStartPath Then
            Dim FoundNod As TreeNode
            FoundNod = LookForNode(FilePath)

            If FoundNod Is Nothing Then
                'skip folders that end with _DB
                If Not FilePath.EndsWith("_DB") And Not FilePath.EndsWith(".svn") Then AddRootFileAsNode(FilePath)
            End If
        Else
            Dim FoundNod As TreeNode
            FoundNod = LookForNode(DirName)
            ' A change inside a folder that is not yet in the tree is ignored.
            If FoundNod IsNot Nothing Then
                ' The folder's children, including any DUMMY, are discarded and rebuilt with
                ' AddFiles, and the folder is expanded to show them.
                FoundNod.Nodes.Clear()
                AddFiles(FoundNod)
                FoundNod.Expand()
            End If
        End If
    End Sub
    Private Function LookForNode(ByVal SelPath As String) As TreeNode
        ' A "|" in the path is treated as "\" so that both separators find the same node.
        SelPath = SelPath.Replace("|", "\")
        For Each nod As TreeNode In TreeView1.Nodes
            Dim FoundNod As TreeNode
            Dim NewPath As String = nod.FullPath
            ' Path.Combine on a start path that ends in "\" gives the same text as the
            ' concatenation used by the overload.
            If System.IO.Path.Combine(_TreeStartPath, NewPath) = SelPath Then Return nod
            If nod.GetNodeCount(True) > 0 Then
                For Each subnod As TreeNode In nod.Nodes
                    FoundNod = LookForNode(subnod, SelPath)
                    If FoundNod IsNot Nothing Then Return FoundNod
                Next
            Else
                'one last check for single roots
                NewPath = nod.FullPath
                If System.IO.Path.Combine(_TreeStartPath, NewPath) = SelPath Then Return nod
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Depth-first search that returns the first node whose start path plus FullPath equals
    ''' NodeName, with both sides uppercased.
    ''' </summary>
    Private Function LookForNode(ByVal Nod As TreeNode, ByVal NodeName As String) As TreeNode
        Dim Path As String = Nod.FullPath.ToUpper
        If (_TreeStartPath.ToUpper & Path) = NodeName.ToUpper Then
            Return Nod
        End If
        For Each subn As TreeNode In Nod.Nodes
            Path = subn.FullPath.ToUpper
            If (_TreeStartPath.ToUpper & Path) = NodeName.ToUpper Then
                Return subn
            End If
            Dim FoundNod As TreeNode = LookForNode(subn, NodeName)
            If FoundNod IsNot Nothing Then Return FoundNod
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Roots are unchecked here because ChangeCheckSubNodes only reaches their descendants.
    ''' Clearing stays True for the whole pass.
    ''' </summary>
    Public Sub UncheckAllLayers()
        Clearing = True
        For Each n As TreeNode In TreeView1.Nodes
            n.Checked = False
            ChangeCheckSubNodes(n, "*", False)
        Next
        Clearing = False
    End Sub
    ''' <summary>
    ''' A Nothing or missing StartPath leaves the tree unchanged. BeginUpdate and EndUpdate hold off
    ''' repainting while the nodes are rebuilt.
    ''' </summary>
    Public Sub LoadTreeView(ByVal StartPath As String)
        Dim NormalizedPath As String = StartPath
        If StartPath IsNot Nothing AndAlso New System.IO.DirectoryInfo(StartPath).Exists Then
            Loading = True
            TreeStartPath = StartPath
            TreeView1.BeginUpdate()
            TreeView1.Nodes.Clear()
            TreeView1.ShowRootLines = True
            TreeStartPath = StartPath
            ' Files directly under the start path go in before the folders.
            AddRootFiles(StartPath)
            ' NormalizedPath is just StartPath, so folders are read from the path as passed. They
            ' are sorted by name.
            Dim Dirs() As String = System.IO.Directory.GetDirectories(NormalizedPath)
            System.Array.Sort(Dirs)
            For Each f As String In Dirs
                ' Folders ending in "_DB" or ".svn" are skipped. EndsWith here compares with case.
                If Not (f.EndsWith("_DB") Or f.EndsWith(".svn")) Then
                    Dim Nod As TreeNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(f))
                    Nod.Tag = LayerSource.Directory
                    ' The DUMMY child gives the folder an expander before its contents are read.
                    Nod.Nodes.Add(DUMMY)
                    Nod.ImageIndex = 11
                End If
            Next
            TreeView1.EndUpdate()
            Loading = False
        End If
    End Sub
    ''' <summary>
    ''' Adds the subfolders of nod's disk folder, with the same filter and DUMMY placeholder.
    ''' Existing children of nod are kept, and nothing is added if the folder no longer exists.
    ''' </summary>
    Private Sub AddFolders(ByVal nod As System.Windows.Forms.TreeNode)

        Dim NormalizedPath As String = System.IO.Path.Combine(_TreeStartPath, nod.FullPath)
        If System.IO.Directory.Exists(NormalizedPath) Then
            Dim DirsOrFiles() As String = System.IO.Directory.GetDirectories(NormalizedPath)
            System.Array.Sort(DirsOrFiles)
            For Each f As String In DirsOrFiles
                If Not (f.EndsWith("_DB") Or f.EndsWith(".svn")) Then
                    Dim NewNod As TreeNode = nod.Nodes.Add(System.IO.Path.GetFileName(f))
                    NewNod.Tag = LayerSource.Directory
                    NewNod.Nodes.Add(DUMMY)
                    NewNod.ImageIndex = 11
                End If
            Next
        End If
    End Sub

#End Region


End Class
