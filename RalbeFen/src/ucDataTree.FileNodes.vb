' Lists the files of a folder as nodes of TreeView1, one node per recognised extension, and
' records which file the user clicked. AddRootFiles fills the top level from a given root path.
' AddFiles turns a folder node back into a disk path through _TreeStartPath and the node's
' FullPath, then hands each file to AddFileWithMetaData. Both builders tag each node with a
' Structures.LayerSource value, pick an icon from the tree's image list, and ask _DestMapControl
' whether the file is an opened layer, so the check box mirrors its visibility.
' TreeView1_MouseDown reads that tag back and rebuilds the full path into mActiveLayer.
Option Compare Text

Imports DevComponents.DotNetBar


Partial Public Class ucDataTree
    Inherits System.Windows.Forms.UserControl


#Region "TreView1 Events"

    ''' <summary>
    ''' Adds top-level nodes for the files directly inside RootPath. Subfolders are not walked, and
    ''' a missing folder adds nothing. Nodes are appended to whatever TreeView1 already holds.
    ''' Unlike AddFileWithMetaData, every .TIF here is tagged TIFFile without reading its band
    ''' count, and .MDB files get table sub-nodes and a Checked update.
    ''' </summary>
    Private Sub AddRootFiles(ByVal RootPath As String)
        Dim filePath As String
        Dim ext As String
        ' LS and tmp are passed to GetLayerInfo for each matched file, but every decision in this
        ' method rests only on the returned index.
        Dim LS As Structures.LayerSource
        Dim tmp As String = ""
        ' Index returned by GetLayerInfo. The value -1 is taken to mean the file is not an opened
        ' layer; any other value lets IsLayerSetToVisible decide the check box.
        Dim layerIndex As Integer

        If System.IO.Directory.Exists(RootPath) Then
            Dim fileE = System.IO.Directory.GetFiles(RootPath)
            ' Sorted so nodes appear in file-name order rather than the order the file system
            ' returns them, e.g. fields.shp before roads.tif.
            Array.Sort(fileE)

            ' A file whose extension matches no case below adds no node. This includes a file with
            ' no extension, for which GetExtension returns an empty string.
            For Each filePath In fileE
                'Filters
                ext = System.IO.Path.GetExtension(filePath)

                ' Under Option Compare Text, the string matches in this Select Case are
                ' case-insensitive anyway, so .shp and .SHP land in the same branch. Only the last
                ' dotted part counts: field.gkt_yld gives .GKT_YLD, while data.shp.bak gives .BAK
                ' and is skipped.
                Select Case ext.ToUpper
                    Case ".WMS"
                        ' The node text is the bare file name. TreeView1_MouseDown rebuilds the
                        ' disk path by joining _TreeStartPath with FullPath, which for a top-level
                        ' node is just this name.
                        Dim fileNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(filePath))
                        fileNode.Tag = Structures.LayerSource.WMSLayer
                        fileNode.ImageIndex = 4

                        ' The opened-layer lookup is keyed by the full file path, not the node
                        ' text. When it returns -1, the node keeps its default unchecked state.
                        layerIndex = _DestMapControl.GetLayerInfo(filePath, tmp, LS)

                        If layerIndex <> -1 Then   'Layer is opened
                            fileNode.Checked = _DestMapControl.IsLayerSetToVisible(filePath)
                        End If
                    Case ".ASC"
                        Dim fileNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(filePath))
                        fileNode.Tag = Structures.LayerSource.ESRI_ASC_GRID
                        fileNode.ImageIndex = 5

                        layerIndex = _DestMapControl.GetLayerInfo(filePath, tmp, LS)

                        If layerIndex <> -1 Then   'Layer is opened
                            fileNode.Checked = _DestMapControl.IsLayerSetToVisible(filePath)
                        End If
                    ' GRD grids share icon 5 with ASC grids, so only the Tag separates the two
                    ' formats.
                    Case ".GRD"
                        Dim fileNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(filePath))
                        fileNode.Tag = Structures.LayerSource.Surfer6Grid
                        fileNode.ImageIndex = 5

                        layerIndex = _DestMapControl.GetLayerInfo(filePath, tmp, LS)

                        If layerIndex <> -1 Then   'Layer is opened
                            fileNode.Checked = _DestMapControl.IsLayerSetToVisible(filePath)
                        End If
                    Case ".MIF"
                        Dim fileNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(filePath))
                        fileNode.Tag = Structures.LayerSource.MAPINFOMidMif
                        fileNode.ImageIndex = 15

                        layerIndex = _DestMapControl.GetLayerInfo(filePath, tmp, LS)

                        If layerIndex <> -1 Then   'Layer is opened
                            fileNode.Checked = _DestMapControl.IsLayerSetToVisible(filePath)
                        End If
                    Case ".TAB"
                        Dim fileNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(filePath))
                        fileNode.Tag = Structures.LayerSource.MAPINFOTab
                        fileNode.ImageIndex = 16

                        layerIndex = _DestMapControl.GetLayerInfo(filePath, tmp, LS)

                        If layerIndex <> -1 Then   'Layer is opened
                            fileNode.Checked = _DestMapControl.IsLayerSetToVisible(filePath)
                        End If
                    Case ".SHP"
                        Dim fileNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(filePath))
                        fileNode.Tag = Structures.LayerSource.SHPFile

                        ' The icon follows the geometry reported by GetSHPType. Lines and
                        ' polylines share 9, and polygons and PolygonZ share 10. A type with no
                        ' matching case keeps the node's default image index, so it shows the
                        ' tree's default icon.
                        Select Case _DestMapControl.GetSHPType(filePath)
                            Case Structures.DrawObjectType.Point
                                fileNode.ImageIndex = 8
                            Case Structures.DrawObjectType.Line
                                fileNode.ImageIndex = 9
                            Case Structures.DrawObjectType.PolyLine
                                fileNode.ImageIndex = 9
                            Case Structures.DrawObjectType.Polygon
                                fileNode.ImageIndex = 10
                            Case Structures.DrawObjectType.PolygonZ
                                fileNode.ImageIndex = 10
                            Case Structures.DrawObjectType.PointZ
                                fileNode.ImageIndex = 12
                            Case Structures.DrawObjectType.PolyLineZ
                                fileNode.ImageIndex = 13
                            ' These numeric cases compare the GetSHPType result directly with 12
                            ' and 14 and assign nothing, so such files end up with the default
                            ' icon like any other unmatched type.
                            Case 12 'Multipoint file - Can't handle, so no symbol.
                            Case 14 'Multipatch
                        End Select

                        layerIndex = _DestMapControl.GetLayerInfo(filePath, tmp, LS)

                        If layerIndex <> -1 Then   'Layer is opened
                            fileNode.Checked = _DestMapControl.IsLayerSetToVisible(filePath)
                        End If

                    ' ChangeExtension swaps only the last extension, so C:\Data\roads.dbf is
                    ' tested as C:\Data\roads.shp. If that file exists, the .dbf gets no node; a
                    ' stand-alone .dbf is listed as a DBFFile.
                    Case ".DBF"
                        'Just add DBF file if they don't have a shape file so it doesn't show up twice.
                        If Not System.IO.File.Exists(System.IO.Path.ChangeExtension(filePath, ".shp")) Then '-> We don't add them like attributes 
                            Dim fileNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(filePath))
                            fileNode.Tag = Structures.LayerSource.DBFFile
                            fileNode.ImageIndex = 17

                            layerIndex = _DestMapControl.GetLayerInfo(filePath, tmp, LS)

                            If layerIndex <> -1 Then   'Layer is opened
                                fileNode.Checked = _DestMapControl.IsLayerSetToVisible(filePath)
                            End If
                        End If
                    ' CSV, DBF and PFR_LOG nodes all use image 17, so the icon alone does not tell
                    ' these sources apart; the Tag does.
                    Case ".CSV"
                        Dim fileNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(filePath))
                        fileNode.Tag = Structures.LayerSource.CSVFile
                        fileNode.ImageIndex = 17
                        layerIndex = _DestMapControl.GetLayerInfo(filePath, tmp, LS)
                        If layerIndex <> -1 Then   'Layer is opened
                            fileNode.Checked = _DestMapControl.IsLayerSetToVisible(filePath)
                        End If

                    Case ".PFR_LOG"
                        Dim fileNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(filePath))
                        fileNode.Tag = Structures.LayerSource.PFR_LOG
                        fileNode.ImageIndex = 17
                        layerIndex = _DestMapControl.GetLayerInfo(filePath, tmp, LS)
                        If layerIndex <> -1 Then   'Layer is opened
                            fileNode.Checked = _DestMapControl.IsLayerSetToVisible(filePath)
                        End If

                    ' A .GKT_LOG file is tagged SHPFile, the same LayerSource as a real shapefile,
                    ' so code reading only the Tag cannot tell the two apart. Only the icon (14)
                    ' differs.
                    Case ".GKT_LOG"
                        Dim fileNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(filePath))
                        fileNode.Tag = Structures.LayerSource.SHPFile
                        fileNode.ImageIndex = 14
                        layerIndex = _DestMapControl.GetLayerInfo(filePath, tmp, LS)
                        If layerIndex <> -1 Then   'Layer is opened
                            fileNode.Checked = _DestMapControl.IsLayerSetToVisible(filePath)
                        End If
                    ' GKT_YLD, BYF and GKT_BYF all map to YieldFile with icon 14. Pinning
                    ' SelectedImageIndex to 14 stops the icon from switching to the tree's
                    ' selected image when the node is selected.
                    Case ".GKT_YLD"
                        Dim fileNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(filePath))
                        fileNode.Tag = Structures.LayerSource.YieldFile
                        fileNode.ImageIndex = 14
                        fileNode.SelectedImageIndex = 14
                        layerIndex = _DestMapControl.GetLayerInfo(filePath, tmp, LS)
                        If layerIndex <> -1 Then   'Layer is opened
                            fileNode.Checked = _DestMapControl.IsLayerSetToVisible(filePath)
                        End If
                    Case ".BYF", ".GKT_BYF"
                        Dim fileNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(filePath))
                        fileNode.Tag = Structures.LayerSource.YieldFile
                        fileNode.ImageIndex = 14
                        fileNode.SelectedImageIndex = 14
                        layerIndex = _DestMapControl.GetLayerInfo(filePath, tmp, LS)
                        If layerIndex <> -1 Then   'Layer is opened
                            fileNode.Checked = _DestMapControl.IsLayerSetToVisible(filePath)
                        End If

                    ' JPG nodes also pin SelectedImageIndex. Other image types leave it unset and
                    ' fall back to the tree-wide selected image.
                    Case ".JPG"
                        Dim fileNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(filePath))
                        fileNode.Tag = Structures.LayerSource.JPGFile
                        fileNode.ImageIndex = 1
                        fileNode.SelectedImageIndex = 1

                        layerIndex = _DestMapControl.GetLayerInfo(filePath, tmp, LS)

                        If layerIndex <> -1 Then   'Layer is opened
                            fileNode.Checked = _DestMapControl.IsLayerSetToVisible(filePath)
                        End If

                    Case ".ECW"
                        Dim fileNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(filePath))
                        fileNode.Tag = Structures.LayerSource.ECWFile
                        fileNode.ImageIndex = 7

                        layerIndex = _DestMapControl.GetLayerInfo(filePath, tmp, LS)

                        If layerIndex <> -1 Then   'Layer is opened
                            fileNode.Checked = _DestMapControl.IsLayerSetToVisible(filePath)
                        End If
                    Case ".JP2"
                        Dim fileNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(filePath))
                        fileNode.Tag = Structures.LayerSource.JPEG2000
                        fileNode.ImageIndex = 19

                        layerIndex = _DestMapControl.GetLayerInfo(filePath, tmp, LS)

                        If layerIndex <> -1 Then   'Layer is opened
                            fileNode.Checked = _DestMapControl.IsLayerSetToVisible(filePath)
                        End If
                    Case ".BMP"
                        Dim fileNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(filePath))
                        fileNode.Tag = Structures.LayerSource.BMPFile
                        fileNode.ImageIndex = 0

                        layerIndex = _DestMapControl.GetLayerInfo(filePath, tmp, LS)

                        If layerIndex <> -1 Then   'Layer is opened
                            fileNode.Checked = _DestMapControl.IsLayerSetToVisible(filePath)
                        End If

                    ' Top-level .TIF files are always tagged TIFFile. The band-count test that can
                    ' yield MB_TIFFile runs only in AddFileWithMetaData.
                    Case ".TIF"
                        Dim fileNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(filePath))
                        fileNode.Tag = Structures.LayerSource.TIFFile
                        fileNode.ImageIndex = 2

                        layerIndex = _DestMapControl.GetLayerInfo(filePath, tmp, LS)

                        If layerIndex <> -1 Then   'Layer is opened
                            fileNode.Checked = _DestMapControl.IsLayerSetToVisible(filePath)
                        End If

                    ' SID nodes reuse image 4, the same icon as WMS nodes, while keeping their own
                    ' SIDFile tag.
                    Case ".SID"
                        Dim fileNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(filePath))
                        fileNode.Tag = Structures.LayerSource.SIDFile
                        fileNode.ImageIndex = 4

                        layerIndex = _DestMapControl.GetLayerInfo(filePath, tmp, LS)

                        If layerIndex <> -1 Then   'Layer is opened
                            fileNode.Checked = _DestMapControl.IsLayerSetToVisible(filePath)
                        End If

                    Case ".ARX"
                        Dim fileNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(filePath))
                        fileNode.Tag = Structures.LayerSource.ARXFile
                        fileNode.ImageIndex = 3

                        layerIndex = _DestMapControl.GetLayerInfo(filePath, tmp, LS)

                        If layerIndex <> -1 Then   'Layer is opened
                            fileNode.Checked = _DestMapControl.IsLayerSetToVisible(filePath)
                        End If

                    ' GKT_DRW gets its own tag but shares image 3 with .ARX and the RCD/EVP/JOB
                    ' group.
                    Case ".GKT_DRW"
                        Dim fileNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(filePath))
                        fileNode.Tag = Structures.LayerSource.GKT_DRW
                        fileNode.ImageIndex = 3

                        layerIndex = _DestMapControl.GetLayerInfo(filePath, tmp, LS)

                        If layerIndex <> -1 Then   'Layer is opened
                            fileNode.Checked = _DestMapControl.IsLayerSetToVisible(filePath)
                        End If

                    ' Three extensions share one branch. The inner test splits .JOB
                    ' (SATLOC_JOBFILE) from .RCD and .EVP, which both become MIDTECH_RCDFile.
                    Case ".RCD", ".EVP", ".JOB"
                        'Yield data
                        Dim fileNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(filePath))
                        If ext.ToUpper = ".JOB" Then
                            fileNode.Tag = Structures.LayerSource.SATLOC_JOBFILE
                        Else
                            fileNode.Tag = Structures.LayerSource.MIDTECH_RCDFile
                        End If
                        fileNode.ImageIndex = 3

                        layerIndex = _DestMapControl.GetLayerInfo(filePath, tmp, LS)

                        If layerIndex <> -1 Then   'Layer is opened
                            fileNode.Checked = _DestMapControl.IsLayerSetToVisible(filePath)
                        End If

                    Case ".MDB"
                        'Access file
                        Dim fileNode = TreeView1.Nodes.Add(System.IO.Path.GetFileName(filePath))
                        fileNode.Tag = Structures.LayerSource.AccessFile
                        fileNode.ImageIndex = 18

                        ' The layer index is fetched before the table scan, but it is only applied
                        ' to Checked after any sub-nodes have been added.
                        layerIndex = _DestMapControl.GetLayerInfo(filePath, tmp, LS)

                        'Try to add Variety Sublayers
                        Dim mdbu As New MDBUtils
                        ' Table sub-nodes are added only when the database has both a Trucks and a
                        ' Varieties table. Option Compare Text covers VB operators and Select Case
                        ' but not List.Contains or String.EndsWith, so these tests are
                        ' case-sensitive. Example: tables Trucks, Varieties, FieldATCYM and Notes
                        ' give one child node, FieldATCYM.
                        Dim mdblist As List(Of String) = mdbu.GetTableListFromAccess(filePath)
                        If mdblist.Contains("Trucks") And mdblist.Contains("Varieties") Then
                            For Each tablename In mdblist
                                'Add tcymmmm
                                If tablename.EndsWith("TCYM") Then
                                    ' This Add overload takes key, text and image index. Every
                                    ' table node gets the whole .mdb path as its key, so sibling
                                    ' keys repeat and a table is told apart only by its text.
                                    ' These child nodes get no Tag.
                                    fileNode.Nodes.Add(filePath, tablename, 17)
                                End If
                            Next
                        End If

                        If layerIndex <> -1 Then   'Layer is opened
                            fileNode.Checked = _DestMapControl.IsLayerSetToVisible(filePath)
                        End If

                End Select

            Next
        End If
    End Sub


    ''' <summary>
    ''' Fills a folder node with nodes for the files in the matching disk folder, keeping Loading
    ''' raised while they are added. Loading is cleared on both branches, including when the folder
    ''' no longer exists. Subfolders are not added here.
    ''' </summary>
    Private Sub AddFiles(ByVal nod As TreeNode)
        ' FullPath joins node texts from the top node down with the tree's path separator. With
        ' _TreeStartPath C:\Data and a node path Farm\North, this reads C:\Data\Farm\North.
        Dim TPath As String = System.IO.Path.Combine(_TreeStartPath, nod.FullPath)
        Loading = True
        If System.IO.Directory.Exists(TPath) Then
            Dim fileE = System.IO.Directory.GetFiles(TPath)
            ' Sorted so child nodes follow file-name order, matching AddRootFiles.
            Array.Sort(fileE)

            For Each filePath As String In fileE
                ' Every file goes through the same extension switch, and files with an
                ' unrecognised extension add nothing.
                AddFileWithMetaData(nod, filePath)
            Next
            Loading = False
        Else
            Loading = False
        End If
    End Sub

    ''' <summary>
    ''' Adds one child under Nod for FileName when its extension is recognised, mirroring
    ''' AddRootFiles with a few differences. Here .TIF files are split by band count, .GKT_YLD
    ''' leaves SelectedImageIndex unset, and .MDB files get neither table sub-nodes nor a Checked
    ''' update.
    ''' </summary>
    Private Sub AddFileWithMetaData(ByVal Nod As TreeNode, ByVal FileName As String)
        Dim ext As String
        Dim LS As Structures.LayerSource
        Dim tmp As String = ""
        Dim layerIndex As Integer

        'Filters
        ext = System.IO.Path.GetExtension(FileName)
        Select Case ext.ToUpper
            Case ".WMS"
                ' FileName is the full path built by AddFiles. Only the file name becomes node
                ' text, while the full path is what GetLayerInfo and IsLayerSetToVisible are
                ' queried with.
                Dim fileNode = Nod.Nodes.Add(System.IO.Path.GetFileName(FileName))
                fileNode.Tag = Structures.LayerSource.WMSLayer
                fileNode.ImageIndex = 4

                layerIndex = _DestMapControl.GetLayerInfo(FileName, tmp, LS)

                If layerIndex <> -1 Then   'Layer is opened
                    fileNode.Checked = _DestMapControl.IsLayerSetToVisible(FileName)
                End If
            Case ".ASC"
                Dim fileNode = Nod.Nodes.Add(System.IO.Path.GetFileName(FileName))
                fileNode.Tag = Structures.LayerSource.ESRI_ASC_GRID
                fileNode.ImageIndex = 5

                layerIndex = _DestMapControl.GetLayerInfo(FileName, tmp, LS)

                If layerIndex <> -1 Then   'Layer is opened
                    fileNode.Checked = _DestMapControl.IsLayerSetToVisible(FileName)
                End If
            Case ".GRD"
                Dim fileNode = Nod.Nodes.Add(System.IO.Path.GetFileName(FileName))
                fileNode.Tag = Structures.LayerSource.Surfer6Grid
                fileNode.ImageIndex = 5

                layerIndex = _DestMapControl.GetLayerInfo(FileName, tmp, LS)

                If layerIndex <> -1 Then   'Layer is opened
                    fileNode.Checked = _DestMapControl.IsLayerSetToVisible(FileName)
                End If
            Case ".MIF"
                Dim fileNode = Nod.Nodes.Add(System.IO.Path.GetFileName(FileName))
                fileNode.Tag = Structures.LayerSource.MAPINFOMidMif
                fileNode.ImageIndex = 15

                layerIndex = _DestMapControl.GetLayerInfo(FileName, tmp, LS)

                If layerIndex <> -1 Then   'Layer is opened
                    fileNode.Checked = _DestMapControl.IsLayerSetToVisible(FileName)
                End If
            Case ".TAB"
                Dim fileNode = Nod.Nodes.Add(System.IO.Path.GetFileName(FileName))
                fileNode.Tag = Structures.LayerSource.MAPINFOTab
                fileNode.ImageIndex = 16

                layerIndex = _DestMapControl.GetLayerInfo(FileName, tmp, LS)

                If layerIndex <> -1 Then   'Layer is opened
                    fileNode.Checked = _DestMapControl.IsLayerSetToVisible(FileName)
                End If
            Case ".SHP"
                Dim fileNode = Nod.Nodes.Add(System.IO.Path.GetFileName(FileName))
                fileNode.Tag = Structures.LayerSource.SHPFile

                ' Same geometry-to-icon mapping as in AddRootFiles. Types with no matching case,
                ' including the numeric ones, keep the default icon.
                Select Case _DestMapControl.GetSHPType(FileName)
                    Case Structures.DrawObjectType.Point
                        fileNode.ImageIndex = 8
                    Case Structures.DrawObjectType.Line
                        fileNode.ImageIndex = 9
                    Case Structures.DrawObjectType.PolyLine
                        fileNode.ImageIndex = 9
                    Case Structures.DrawObjectType.Polygon
                        fileNode.ImageIndex = 10
                    Case Structures.DrawObjectType.PolygonZ
                        fileNode.ImageIndex = 10
                    Case Structures.DrawObjectType.PointZ
                        fileNode.ImageIndex = 12
                    Case Structures.DrawObjectType.PolyLineZ
                        fileNode.ImageIndex = 13
                    Case 12 'Multipoint file - Can't handle, so no symbol.
                    Case 14 'Multipatch
                End Select

                layerIndex = _DestMapControl.GetLayerInfo(FileName, tmp, LS)

                If layerIndex <> -1 Then   'Layer is opened
                    fileNode.Checked = _DestMapControl.IsLayerSetToVisible(FileName)
                End If

            Case ".DBF"
                'Just add DBF file if they don't have a shape file so it doesn't show up twice.
                If Not System.IO.File.Exists(System.IO.Path.ChangeExtension(FileName, ".shp")) Then '-> We don't add them like attributes 
                    Dim fileNode = Nod.Nodes.Add(System.IO.Path.GetFileName(FileName))
                    fileNode.Tag = Structures.LayerSource.DBFFile
                    fileNode.ImageIndex = 17

                    layerIndex = _DestMapControl.GetLayerInfo(FileName, tmp, LS)

                    If layerIndex <> -1 Then   'Layer is opened
                        fileNode.Checked = _DestMapControl.IsLayerSetToVisible(FileName)
                    End If
                End If
            Case ".CSV"
                Dim fileNode = Nod.Nodes.Add(System.IO.Path.GetFileName(FileName))
                fileNode.Tag = Structures.LayerSource.CSVFile
                fileNode.ImageIndex = 17
                layerIndex = _DestMapControl.GetLayerInfo(FileName, tmp, LS)
                If layerIndex <> -1 Then   'Layer is opened
                    fileNode.Checked = _DestMapControl.IsLayerSetToVisible(FileName)
                End If
            Case ".PFR_LOG"
                Dim fileNode = Nod.Nodes.Add(System.IO.Path.GetFileName(FileName))
                fileNode.Tag = Structures.LayerSource.PFR_LOG
                fileNode.ImageIndex = 17
                layerIndex = _DestMapControl.GetLayerInfo(FileName, tmp, LS)
                If layerIndex <> -1 Then   'Layer is opened
                    fileNode.Checked = _DestMapControl.IsLayerSetToVisible(FileName)
                End If
            Case ".GKT_LOG"
                Dim fileNode = Nod.Nodes.Add(System.IO.Path.GetFileName(FileName))
                fileNode.Tag = Structures.LayerSource.SHPFile
                fileNode.ImageIndex = 14
                layerIndex = _DestMapControl.GetLayerInfo(FileName, tmp, LS)
                If layerIndex <> -1 Then   'Layer is opened
                    fileNode.Checked = _DestMapControl.IsLayerSetToVisible(FileName)
                End If
            ' Unlike the top-level branch and the .BYF case, SelectedImageIndex is not set here.
            ' Selecting this node therefore shows the tree's selected image instead of icon 14.
            Case ".GKT_YLD"
                Dim fileNode = Nod.Nodes.Add(System.IO.Path.GetFileName(FileName))
                fileNode.Tag = Structures.LayerSource.YieldFile
                fileNode.ImageIndex = 14
                layerIndex = _DestMapControl.GetLayerInfo(FileName, tmp, LS)
                If layerIndex <> -1 Then   'Layer is opened
                    fileNode.Checked = _DestMapControl.IsLayerSetToVisible(FileName)
                End If
            Case ".BYF", ".GKT_BYF"
                Dim fileNode = Nod.Nodes.Add(System.IO.Path.GetFileName(FileName))
                fileNode.Tag = Structures.LayerSource.YieldFile
                fileNode.ImageIndex = 14
                fileNode.SelectedImageIndex = 14
                layerIndex = _DestMapControl.GetLayerInfo(FileName, tmp, LS)
                If layerIndex <> -1 Then   'Layer is opened
                    fileNode.Checked = _DestMapControl.IsLayerSetToVisible(FileName)
                End If

            Case ".JPG"
                Dim fileNode = Nod.Nodes.Add(System.IO.Path.GetFileName(FileName))
                fileNode.Tag = Structures.LayerSource.JPGFile
                fileNode.ImageIndex = 1

                layerIndex = _DestMapControl.GetLayerInfo(FileName, tmp, LS)

                If layerIndex <> -1 Then   'Layer is opened
                    fileNode.Checked = _DestMapControl.IsLayerSetToVisible(FileName)
                End If
            Case ".ECW"
                Dim fileNode = Nod.Nodes.Add(System.IO.Path.GetFileName(FileName))
                fileNode.Tag = Structures.LayerSource.ECWFile
                fileNode.ImageIndex = 7

                layerIndex = _DestMapControl.GetLayerInfo(FileName, tmp, LS)

                If layerIndex <> -1 Then   'Layer is opened
                    fileNode.Checked = _DestMapControl.IsLayerSetToVisible(FileName)
                End If
            Case ".JP2"
                Dim fileNode = Nod.Nodes.Add(System.IO.Path.GetFileName(FileName))
                fileNode.Tag = Structures.LayerSource.JPEG2000
                fileNode.ImageIndex = 19

                layerIndex = _DestMapControl.GetLayerInfo(FileName, tmp, LS)

                If layerIndex <> -1 Then   'Layer is opened
                    fileNode.Checked = _DestMapControl.IsLayerSetToVisible(FileName)
                End If

            Case ".BMP"
                Dim fileNode = Nod.Nodes.Add(System.IO.Path.GetFileName(FileName))
                fileNode.Tag = Structures.LayerSource.BMPFile
                fileNode.ImageIndex = 0
                layerIndex = _DestMapControl.GetLayerInfo(FileName, tmp, LS)

                If layerIndex <> -1 Then   'Layer is opened
                    fileNode.Checked = _DestMapControl.IsLayerSetToVisible(FileName)
                End If

            Case ".TIF"
                ' GetTifInfo is called for each .TIF while the folder is filled, before its node
                ' is added, so large folders of TIFFs cost one header read per file.
                Dim tiffFunctions As New TiffReader.TiffFunctions
                Dim tifInfo = tiffFunctions.GetTifInfo(FileName)

                Dim fileNode = Nod.Nodes.Add(System.IO.Path.GetFileName(FileName))
                ' The band count picks the LayerSource: 1 gives TIFFile and 2 or more gives
                ' MB_TIFFile, both with image 2. A count of 0, or a negative count, assigns
                ' nothing, leaving a node with no Tag and the default icon.
                Select Case tifInfo.BandCount
                    Case 1
                        fileNode.Tag = Structures.LayerSource.TIFFile
                        fileNode.ImageIndex = 2
                    Case 0
                    Case Is > 1
                        fileNode.Tag = Structures.LayerSource.MB_TIFFile
                        fileNode.ImageIndex = 2
                End Select

                layerIndex = _DestMapControl.GetLayerInfo(FileName, tmp, LS)

                If layerIndex <> -1 Then   'Layer is opened
                    fileNode.Checked = _DestMapControl.IsLayerSetToVisible(FileName)
                End If

            Case ".SID"
                Dim fileNode = Nod.Nodes.Add(System.IO.Path.GetFileName(FileName))
                fileNode.Tag = Structures.LayerSource.SIDFile
                fileNode.ImageIndex = 4

                layerIndex = _DestMapControl.GetLayerInfo(FileName, tmp, LS)

                If layerIndex <> -1 Then   'Layer is opened
                    fileNode.Checked = _DestMapControl.IsLayerSetToVisible(FileName)
                End If

            Case ".ARX"
                Dim fileNode = Nod.Nodes.Add(System.IO.Path.GetFileName(FileName))
                fileNode.Tag = Structures.LayerSource.ARXFile
                fileNode.ImageIndex = 3

                layerIndex = _DestMapControl.GetLayerInfo(FileName, tmp, LS)

                If layerIndex <> -1 Then   'Layer is opened
                    fileNode.Checked = _DestMapControl.IsLayerSetToVisible(FileName)
                End If

            Case ".GKT_DRW"
                Dim fileNode = Nod.Nodes.Add(System.IO.Path.GetFileName(FileName))
                fileNode.Tag = Structures.LayerSource.GKT_DRW
                fileNode.ImageIndex = 3

                layerIndex = _DestMapControl.GetLayerInfo(FileName, tmp, LS)

                If layerIndex <> -1 Then   'Layer is opened
                    fileNode.Checked = _DestMapControl.IsLayerSetToVisible(FileName)
                End If

            Case ".RCD", ".EVP", ".JOB"
                'Yield data
                Dim fileNode = Nod.Nodes.Add(System.IO.Path.GetFileName(FileName))
                If ext.ToUpper = ".JOB" Then
                    fileNode.Tag = Structures.LayerSource.SATLOC_JOBFILE
                Else
                    fileNode.Tag = Structures.LayerSource.MIDTECH_RCDFile
                End If
                fileNode.ImageIndex = 3

                layerIndex = _DestMapControl.GetLayerInfo(FileName, tmp, LS)

                If layerIndex <> -1 Then   'Layer is opened
                    fileNode.Checked = _DestMapControl.IsLayerSetToVisible(FileName)
                End If
            Case ".MDB"
                'MDB
                Dim fileNode = Nod.Nodes.Add(System.IO.Path.GetFileName(FileName))
                fileNode.Tag = Structures.LayerSource.AccessFile
                fileNode.ImageIndex = 18
                layerIndex = _DestMapControl.GetLayerInfo(FileName, tmp, LS)

        End Select
    End Sub


    ''' <summary>
    ''' Records what the user clicked. Blank space makes the root folder mActiveLayer, while a node
    ''' gives its disk path and publishes its LayerSource in Me.Tag. Only a right-click on blank
    ''' space opens a menu here.
    ''' </summary>
    Private Sub TreeView1_MouseDown(sender As Object, e As MouseEventArgs) Handles TreeView1.MouseDown
        Dim loc_clic As New Point
        loc_clic.X = e.X
        loc_clic.Y = e.Y

        ' e.X and e.Y are client coordinates of TreeView1, which is what GetNodeAt expects. A
        ' click below the last node returns Nothing.
        Dim clickedNode = TreeView1.GetNodeAt(loc_clic)
        ' With a node hit, the else branch builds mActiveLayer as _TreeStartPath joined with
        ' FullPath, e.g. C:\Data with Farm\roads.shp gives C:\Data\Farm\roads.shp. For an .mdb
        ' table node, the path ends in the table name under the .mdb file.
        If clickedNode Is Nothing Then
            ' The root becomes active only when a start path is set and still exists on disk.
            ' Otherwise mActiveLayer and Me.Tag keep their previous values, and Me.Tag is left
            ' unchanged on any blank-space click.
            If _TreeStartPath IsNot Nothing Then
                If New System.IO.DirectoryInfo(_TreeStartPath).Exists Then

                    'Root Folder
                    mActiveLayer = _TreeStartPath
                    If e.Button = MouseButtons.Right Then
                        ' The strip is assigned to TreeView1 and also shown at once at the click
                        ' point. The assignment stays in place after this click.
                        TreeView1.ContextMenuStrip = ContextMenuStripFolder
                        ContextMenuStripFolder.Show(TreeView1, loc_clic)
                    End If
                End If
            End If
        Else
            'Find and fill tag + mactivelayer
            mActiveLayer = System.IO.Path.Combine(_TreeStartPath, clickedNode.FullPath)
            ' Tag is converted to LayerSource. A node with no Tag, such as an .mdb table node or a
            ' zero-band TIF, converts to the enum's zero value rather than failing.
            Me.Tag = CType(clickedNode.Tag, Structures.LayerSource)
        End If
    End Sub

#End Region

End Class
