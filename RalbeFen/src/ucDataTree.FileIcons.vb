' Maps files and folders to tree-view icon indexes and LayerSource tags for the data tree control.
' GetIconIndexAndTag classifies a path and hands back an icon and a tag through ByRef arguments
' plus a status code. AddRootFileAsNode adds a top-level TreeView1 node for a file, and ticks it
' when the map control in _DestMapControl already knows the layer and reports it visible. Both
' methods ask _DestMapControl for a shapefile's geometry type to pick its icon. They keep separate
' extension tables that agree for most types but differ for .ARX, .JOB, .TIF and .DBF, so a change
' to one table may need the other. Option Compare Text makes the string comparisons in Select Case
' and "=" here ignore case.
Option Compare Text

Imports RalbeFen.Structures
Imports System.Windows.Forms
Imports System.IO


Partial Public Class ucDataTree
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns 0 when the path is an existing directory or has a listed extension, and -1
    ''' otherwise. On -1, neither ByRef argument is written, so the caller's values survive. For a
    ''' shapefile whose geometry type is not listed, FileTag is set but ImageIndex keeps the
    ''' caller's value and 0 is still returned.
    ''' </summary>
    Private Function GetIconIndexAndTag(FileName As String, ByRef ImageIndex As Integer, ByRef FileTag As LayerSource) As Integer

        ' Only the text before the first "|" is treated as the path, so "C:\maps\field.shp|extra"
        ' is classified as "C:\maps\field.shp".
        If FileName.Contains("|") Then
            Dim arrFileInfo() As String = FileName.Split("|"c)
            FileName = arrFileInfo(0)
        End If


        Dim dirInfo As New DirectoryInfo(FileName)

        ' Existing folders are checked before the extension, so a folder named "area.shp" still
        ' gets icon 11 and the Directory tag.
        If dirInfo.Exists Then 'addying a folder
            ImageIndex = 11
            FileTag = LayerSource.Directory
            GetIconIndexAndTag = 0
            Exit Function
        End If

        ' Path.GetExtension returns only the last extension with its dot, so "run.gkt_byf" is
        ' matched as ".GKT_BYF". A name with no listed extension falls to Case Else.
        Select Case Path.GetExtension(FileName).ToUpper
            Case ".WMS"
                FileTag = LayerSource.WMSLayer
                ImageIndex = 4
            Case ".ASC"
                FileTag = LayerSource.ESRI_ASC_GRID
                ImageIndex = 5
            Case ".GRD"
                FileTag = LayerSource.Surfer6Grid
                ImageIndex = 5
            Case ".MIF"
                FileTag = LayerSource.MAPINFOMidMif
                ImageIndex = 15
            Case ".TAB"
                FileTag = LayerSource.MAPINFOTab
                ImageIndex = 16
            Case ".SHP"
                FileTag = LayerSource.SHPFile
                ' The icon depends on the geometry type that the map control reads from the
                ' shapefile. Line and PolyLine share icon 9, and Polygon and PolygonZ share icon
                ' 10.
                Select Case _DestMapControl.GetSHPType(FileName)
                    Case DrawObjectType.Point
                        ImageIndex = 8
                    Case DrawObjectType.Line
                        ImageIndex = 9
                    Case DrawObjectType.PolyLine
                        ImageIndex = 9
                    Case DrawObjectType.Polygon
                        ImageIndex = 10
                    Case DrawObjectType.PolygonZ
                        ImageIndex = 10
                    Case DrawObjectType.PointZ
                        ImageIndex = 12
                    Case DrawObjectType.PolyLineZ
                        ImageIndex = 13
                    ' Unlisted geometry types leave ImageIndex as the caller passed it.
                    Case Else
                End Select
            Case ".DBF"
                FileTag = LayerSource.DBFFile
                ImageIndex = 17
            Case ".CSV"
                FileTag = LayerSource.CSVFile
                ImageIndex = 17
            Case ".PFR_LOG"
                FileTag = LayerSource.PFR_LOG
                ImageIndex = 17
            Case ".GKT_LOG"
                ' .GKT_LOG and .GKT_YLD get the SHPFile tag, but icon 14 is the one used for yield
                ' files.
                FileTag = LayerSource.SHPFile
                ImageIndex = 14
            Case ".GKT_YLD"
                FileTag = LayerSource.SHPFile
                ImageIndex = 14
            Case ".BYF", ".GKT_BYF"
                FileTag = LayerSource.YieldFile
                ImageIndex = 14
            Case ".JPG"
                FileTag = LayerSource.JPGFile
                ImageIndex = 1
            Case ".ECW"
                FileTag = LayerSource.ECWFile
                ImageIndex = 7
            Case ".JP2"
                FileTag = LayerSource.JPEG2000
                ImageIndex = 19
            Case ".BMP"
                FileTag = LayerSource.BMPFile
                ImageIndex = 0
            Case ".TIF"
                FileTag = LayerSource.TIFFile
                ImageIndex = 2
            Case ".SID"
                FileTag = LayerSource.SIDFile
                ' .SID files reuse icon 4, which is also the WMS icon.
                ImageIndex = 4
            ' Here .JOB is tagged MIDTECH_RCDFile, whereas AddRootFileAsNode tags .JOB as
            ' SATLOC_JOBFILE.
            Case ".RCD", ".EVP", ".JOB"
                FileTag = LayerSource.MIDTECH_RCDFile
                ImageIndex = 3
            Case ".MDB"
                FileTag = LayerSource.AccessFile
                ImageIndex = 17
            Case Else
                Return -1
        End Select
        GetIconIndexAndTag = 0
    End Function

    ''' <summary>
    ''' The node text is the bare file name without its folder. An extension not listed below adds
    ''' no node at all. Every added node gets its check mark from the same pattern: GetLayerInfo
    ''' must return something other than -1 before IsLayerSetToVisible is asked. The key and source
    ''' written by GetLayerInfo are not used afterwards. Only yield files set SelectedImageIndex.
    ''' </summary>
    Private Sub AddRootFileAsNode(ByVal StrFile As String)

        Dim OBJNode As TreeNode
        Dim objLayerSource As LayerSource
        Dim StrFullVisibleKey As String = ""
        ' strExt keeps the original case, and each comparison below applies ToUpper to it.
        Dim strExt As String = Path.GetExtension(StrFile)
        Dim ShapeType As Structures.DrawObjectType

        Select Case strExt.ToUpper
            Case ".WMS"
                OBJNode = TreeView1.Nodes.Add(Path.GetFileName(StrFile))
                OBJNode.Tag = LayerSource.WMSLayer
                OBJNode.ImageIndex = 4
                ' Checked is assigned only when the map control recognizes the layer. Otherwise
                ' the node keeps the default unchecked state.
                If _DestMapControl.GetLayerInfo(StrFile, StrFullVisibleKey, objLayerSource) <> -1 Then OBJNode.Checked = _DestMapControl.IsLayerSetToVisible(StrFile)
            Case ".ASC"
                OBJNode = TreeView1.Nodes.Add(Path.GetFileName(StrFile))
                OBJNode.Tag = LayerSource.ESRI_ASC_GRID
                OBJNode.ImageIndex = 5
                If _DestMapControl.GetLayerInfo(StrFile, StrFullVisibleKey, objLayerSource) <> -1 Then OBJNode.Checked = _DestMapControl.IsLayerSetToVisible(StrFile)
            Case ".GRD"
                OBJNode = TreeView1.Nodes.Add(Path.GetFileName(StrFile))
                OBJNode.Tag = LayerSource.Surfer6Grid
                OBJNode.ImageIndex = 5
                If _DestMapControl.GetLayerInfo(StrFile, StrFullVisibleKey, objLayerSource) <> -1 Then OBJNode.Checked = _DestMapControl.IsLayerSetToVisible(StrFile)
            Case ".MIF"
                OBJNode = TreeView1.Nodes.Add(Path.GetFileName(StrFile))
                OBJNode.Tag = LayerSource.MAPINFOMidMif
                OBJNode.ImageIndex = 15
                If _DestMapControl.GetLayerInfo(StrFile, StrFullVisibleKey, objLayerSource) <> -1 Then OBJNode.Checked = _DestMapControl.IsLayerSetToVisible(StrFile)
            Case ".TAB"
                OBJNode = TreeView1.Nodes.Add(Path.GetFileName(StrFile))
                OBJNode.Tag = LayerSource.MAPINFOTab
                OBJNode.ImageIndex = 16
                If _DestMapControl.GetLayerInfo(StrFile, StrFullVisibleKey, objLayerSource) <> -1 Then OBJNode.Checked = _DestMapControl.IsLayerSetToVisible(StrFile)
            Case ".SHP"
                OBJNode = TreeView1.Nodes.Add(Path.GetFileName(StrFile))
                OBJNode.Tag = LayerSource.SHPFile
                ShapeType = _DestMapControl.GetSHPType(StrFile)
                Select Case ShapeType
                    Case DrawObjectType.Point
                        OBJNode.ImageIndex = 8
                    Case DrawObjectType.Line
                        OBJNode.ImageIndex = 9
                    Case DrawObjectType.PolyLine
                        OBJNode.ImageIndex = 9
                    Case DrawObjectType.Polygon
                        OBJNode.ImageIndex = 10
                    Case DrawObjectType.PolygonZ
                        OBJNode.ImageIndex = 10
                    Case DrawObjectType.PointZ
                        OBJNode.ImageIndex = 12
                    Case DrawObjectType.PolyLineZ
                        OBJNode.ImageIndex = 13
                    Case Else
                End Select
                If _DestMapControl.GetLayerInfo(StrFile, StrFullVisibleKey, objLayerSource) <> -1 Then OBJNode.Checked = _DestMapControl.IsLayerSetToVisible(StrFile)
            Case ".DBF"
                ' A .dbf is skipped when a .shp with the same base name sits beside it, because a
                ' shapefile stores its attributes in that .dbf. For example, "fields.dbf" next to
                ' "fields.shp" adds no node, while a lone "fields.dbf" gets icon 17.
                If Not File.Exists(System.IO.Path.ChangeExtension(StrFile, ".shp")) Then
                    OBJNode = TreeView1.Nodes.Add(Path.GetFileName(StrFile))
                    OBJNode.Tag = LayerSource.DBFFile
                    OBJNode.ImageIndex = 17
                    If _DestMapControl.GetLayerInfo(StrFile, StrFullVisibleKey, objLayerSource) <> -1 Then OBJNode.Checked = _DestMapControl.IsLayerSetToVisible(StrFile)
                End If
            Case ".CSV"
                OBJNode = TreeView1.Nodes.Add(Path.GetFileName(StrFile))
                OBJNode.Tag = LayerSource.CSVFile
                OBJNode.ImageIndex = 17
                If _DestMapControl.GetLayerInfo(StrFile, StrFullVisibleKey, objLayerSource) <> -1 Then OBJNode.Checked = _DestMapControl.IsLayerSetToVisible(StrFile)
            Case ".PFR_LOG"
                OBJNode = TreeView1.Nodes.Add(Path.GetFileName(StrFile))
                OBJNode.Tag = LayerSource.PFR_LOG
                OBJNode.ImageIndex = 17
                If _DestMapControl.GetLayerInfo(StrFile, StrFullVisibleKey, objLayerSource) <> -1 Then OBJNode.Checked = _DestMapControl.IsLayerSetToVisible(StrFile)
            Case ".GKT_LOG"
                OBJNode = TreeView1.Nodes.Add(Path.GetFileName(StrFile))
                OBJNode.Tag = LayerSource.SHPFile
                OBJNode.ImageIndex = 14
                If _DestMapControl.GetLayerInfo(StrFile, StrFullVisibleKey, objLayerSource) <> -1 Then OBJNode.Checked = _DestMapControl.IsLayerSetToVisible(StrFile)
            Case ".GKT_YLD"
                OBJNode = TreeView1.Nodes.Add(Path.GetFileName(StrFile))
                OBJNode.Tag = LayerSource.SHPFile
                OBJNode.ImageIndex = 14
                If _DestMapControl.GetLayerInfo(StrFile, StrFullVisibleKey, objLayerSource) <> -1 Then OBJNode.Checked = _DestMapControl.IsLayerSetToVisible(StrFile)
            Case ".BYF", ".GKT_BYF"
                OBJNode = TreeView1.Nodes.Add(Path.GetFileName(StrFile))
                OBJNode.Tag = LayerSource.YieldFile
                OBJNode.ImageIndex = 14
                ' Setting SelectedImageIndex keeps icon 14 showing while the node is selected. The
                ' other types use the tree's default selected image.
                OBJNode.SelectedImageIndex = 14
                If _DestMapControl.GetLayerInfo(StrFile, StrFullVisibleKey, objLayerSource) <> -1 Then OBJNode.Checked = _DestMapControl.IsLayerSetToVisible(StrFile)
            Case ".JPG"
                OBJNode = TreeView1.Nodes.Add(Path.GetFileName(StrFile))
                OBJNode.Tag = LayerSource.JPGFile
                OBJNode.ImageIndex = 1
                If _DestMapControl.GetLayerInfo(StrFile, StrFullVisibleKey, objLayerSource) <> -1 Then OBJNode.Checked = _DestMapControl.IsLayerSetToVisible(StrFile)
            Case ".ECW"
                OBJNode = TreeView1.Nodes.Add(Path.GetFileName(StrFile))
                OBJNode.Tag = LayerSource.ECWFile
                OBJNode.ImageIndex = 7
                If _DestMapControl.GetLayerInfo(StrFile, StrFullVisibleKey, objLayerSource) <> -1 Then OBJNode.Checked = _DestMapControl.IsLayerSetToVisible(StrFile)
            Case ".JP2"
                OBJNode = TreeView1.Nodes.Add(Path.GetFileName(StrFile))
                OBJNode.Tag = LayerSource.JPEG2000
                OBJNode.ImageIndex = 19
                If _DestMapControl.GetLayerInfo(StrFile, StrFullVisibleKey, objLayerSource) <> -1 Then OBJNode.Checked = _DestMapControl.IsLayerSetToVisible(StrFile)
            Case ".BMP"
                OBJNode = TreeView1.Nodes.Add(Path.GetFileName(StrFile))
                OBJNode.Tag = LayerSource.BMPFile
                OBJNode.ImageIndex = 0
                If _DestMapControl.GetLayerInfo(StrFile, StrFullVisibleKey, objLayerSource) <> -1 Then OBJNode.Checked = _DestMapControl.IsLayerSetToVisible(StrFile)
            Case ".TIF"
                OBJNode = TreeView1.Nodes.Add(Path.GetFileName(StrFile))

                ' The band count decides the tag. A single-band TIFF becomes TIFFile, while a
                ' 3-band RGB TIFF becomes MB_TIFFile, and both use icon 2. A count below 1 sets
                ' neither Tag nor ImageIndex, so the node keeps its defaults.
                Dim Tiffunct As New TiffReader.TiffFunctions
                Dim number_bands As Integer = Tiffunct.GetTifInfo(StrFile).BandCount
                If number_bands = 1 Then
                    OBJNode.Tag = LayerSource.TIFFile
                    OBJNode.ImageIndex = 2
                ElseIf number_bands > 1 Then
                    OBJNode.Tag = LayerSource.MB_TIFFile
                    OBJNode.ImageIndex = 2
                End If

                If _DestMapControl.GetLayerInfo(StrFile, StrFullVisibleKey, objLayerSource) <> -1 Then OBJNode.Checked = _DestMapControl.IsLayerSetToVisible(StrFile)
            Case ".SID"
                OBJNode = TreeView1.Nodes.Add(Path.GetFileName(StrFile))
                OBJNode.Tag = LayerSource.SIDFile
                OBJNode.ImageIndex = 4
                If _DestMapControl.GetLayerInfo(StrFile, StrFullVisibleKey, objLayerSource) <> -1 Then OBJNode.Checked = _DestMapControl.IsLayerSetToVisible(StrFile)
            ' .ARX is recognized only here. GetIconIndexAndTag returns -1 for it.
            Case ".ARX"
                OBJNode = TreeView1.Nodes.Add(Path.GetFileName(StrFile))
                OBJNode.Tag = LayerSource.ARXFile
                OBJNode.ImageIndex = 3
                If _DestMapControl.GetLayerInfo(StrFile, StrFullVisibleKey, objLayerSource) <> -1 Then OBJNode.Checked = _DestMapControl.IsLayerSetToVisible(StrFile)
            Case ".RCD", ".EVP", ".JOB"
                ' Under Option Compare Text this comparison ignores case anyway. A .JOB file gets
                ' SATLOC_JOBFILE, and .RCD and .EVP get MIDTECH_RCDFile, all with icon 3.
                If strExt.ToUpper = ".JOB" Then
                    OBJNode = TreeView1.Nodes.Add(Path.GetFileName(StrFile))
                    OBJNode.Tag = LayerSource.SATLOC_JOBFILE
                    OBJNode.ImageIndex = 3
                    If _DestMapControl.GetLayerInfo(StrFile, StrFullVisibleKey, objLayerSource) <> -1 Then OBJNode.Checked = _DestMapControl.IsLayerSetToVisible(StrFile)

                Else
                    OBJNode = TreeView1.Nodes.Add(Path.GetFileName(StrFile))
                    OBJNode.Tag = LayerSource.MIDTECH_RCDFile
                    OBJNode.ImageIndex = 3
                    If _DestMapControl.GetLayerInfo(StrFile, StrFullVisibleKey, objLayerSource) <> -1 Then OBJNode.Checked = _DestMapControl.IsLayerSetToVisible(StrFile)

                End If
        End Select

    End Sub


End Class
