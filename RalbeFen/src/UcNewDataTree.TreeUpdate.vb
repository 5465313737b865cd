' Rebuilds a tree view of the folder in _TreeStartPath, showing its root files and its sorted
' top-level subfolders, then restores expansion. UpdateTree clears and refills the nodes between
' BeginUpdate and EndUpdate, keeps Loading True meanwhile, and passes each node that has children
' to ExpandNodes.
Imports System.IO
Imports System.Object

Partial Public Class UcNewDataTree
    Inherits UserControl

    'Enabled
    Private _GridEnabled As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Releases the license when the control is disposed, and setting it to Nothing keeps a second
    ''' call from disposing it again.
    ''' </summary>
    Private Sub UcNewDataTree_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If Not license Is Nothing Then
            license.Dispose()
            license = Nothing
        End If
    End Sub


    'Verzeichnis
    'event

    Public Sub UpdateTree()
        Dim TreeStartPath As String = _TreeStartPath
        Dim ThisPath As String
        Dim PrevTree As TreeNodeCollection
        PrevTree = TreeView1.Nodes

        'now show actual data
        If _TreeStartPath Is Nothing OrElse Not New DirectoryInfo(_TreeStartPath).Exists Then Exit Sub
        Loading = True
        TreeView1.BeginUpdate()

        TreeView1.Nodes.Clear()
        TreeView1.ShowRootLines = True

        AddRootFiles(_TreeStartPath)

        ' All paths share one prefix, so sorting the full paths orders the folders by name.
        Dim DirectoryCollection As String() = Directory.GetDirectories(TreeStartPath)
        Array.Sort(DirectoryCollection)

        For Each ThisPath In DirectoryCollection
            If ThisPath.EndsWith("_DB") Then Continue For
            If ThisPath.EndsWith(".svn") Then Continue For

            Dim NewDirNode As TreeNode

            NewDirNode = TreeView1.Nodes.Add(Path.GetFileName(ThisPath), Path.GetFileName(ThisPath))
            NewDirNode.Tag = Structures.LayerSource.Directory
            ' Each folder gets a DUMMY child so the node shows an expand marker before its
            ' contents are read.
            NewDirNode.Nodes.Add(DUMMY)
            NewDirNode.ImageIndex = 11
            NewDirNode.SelectedImageIndex = 11

        Next


        'verhindert Flackern :-)

        For Each TN As TreeNode In TreeView1.Nodes
            If TN.GetNodeCount(True) > 0 Then
                ExpandNodes(TN, PrevTree)
            End If
        Next

        TreeView1.EndUpdate()

        Loading = False

    End Sub

    Private Sub ExpandNodes(ByVal DestNode As TreeNode, ByVal PrevTree As TreeNodeCollection)


        ' Expands DestNode when any direct child is expanded, then recurses into each child that
        ' has nodes of its own.
        If Not PrevTree.Find(DestNode.Text, True) Is Nothing Then
            For Each ChNode As TreeNode In DestNode.Nodes
                If ChNode.IsExpanded Then DestNode.Expand()
                If ChNode.GetNodeCount(True) > 0 Then ExpandNodes(ChNode, PrevTree)
            Next
        End If

    End Sub




    Dim WithEvents _DestMapControl As MapDisplayControl
    Dim WithEvents _SecondaryMap As MapDisplayControl = Nothing


End Class
