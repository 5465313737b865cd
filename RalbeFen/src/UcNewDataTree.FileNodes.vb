' Fills a WinForms TreeView with a browser of map data: folders under a start path, plus the files
' whose extensions the control recognises. AddRootFiles lists the files directly under a root path
' as top-level nodes. AddFolders adds subfolder nodes under a given node, each with a placeholder
' child. AddFiles lists the files of the folder that a node stands for. Folder paths are rebuilt
' as _TreeStartPath plus the node's FullPath, so node texts must equal directory names. File nodes
' carry a layer kind in Tag and an icon index, and _DestMapControl sets their check box when it
' already knows the file as a layer.
Option Compare Text
Imports System.IO
Partial Public Class UcNewDataTree
	Inherits System.Windows.Forms.UserControl


	''' <summary>
	''' Adds one top-level node per recognised file in RootPath and ignores files with any other
	''' extension; no subfolders are read here. Unlike AddFiles, this method does not set Loading,
	''' and it tags every TIF as single-band.
	''' </summary>
	Private Sub AddRootFiles(ByVal RootPath As String)
		Dim FilePath As String
		Dim FileExt As String
		' StoredMapName and StoredLayerSource only receive whatever GetLayerInfo writes back and
		' are reused for every file; only the call's return value is tested below.
		Dim StoredMapName As String = ""
		Dim StoredLayerSource As Structures.LayerSource
		' A missing root directory adds nothing and raises no error.
		If Directory.Exists(RootPath) Then
			Dim myfiles As String() = Directory.GetFiles(RootPath)
			' Sorting the full paths orders the nodes by file name, because all the paths share
			' the same directory prefix.
			Array.Sort(myfiles)
			For Each FilePath In myfiles
				FileExt = Path.GetExtension(FilePath)
				' GetExtension keeps only the last dot part, so "field.gkt_log" gives ".gkt_log",
				' and ToUpper makes it match ".GKT_LOG". An extension such as ".TIFF" has no case
				' here, so that file gets no node.
				Select Case FileExt.ToUpper
					Case ".ASC"
						' The file name is both the node key and its text. The node is added
						' before the layer lookup, so it stays in the tree even when the lookup
						' fails.
						With TreeView1.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.ESRI_ASC_GRID
							.ImageIndex = 5
							.SelectedImageIndex = .ImageIndex
							' A return of -1 means the map control does not hold this file as a
							' layer. Continue For leaves the node unchecked and moves to the next
							' file, skipping the visibility query.
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".GRD"
						With TreeView1.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.Surfer6Grid
							.ImageIndex = 5
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".MIF"
						With TreeView1.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.MAPINFOMidMif
							.ImageIndex = 15
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".TAB"
						With TreeView1.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.MAPINFOTab
							.ImageIndex = 16
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".SHP"
						With TreeView1.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.SHPFile

							' The shape type read from the file picks the icon: 8 for points, 9
							' for lines, 10 for polygons, 12 for PointZ and 13 for PolyLineZ.
							Dim DrawObjectType As Structures.DrawObjectType = _DestMapControl.GetSHPType(FilePath)
							Select Case DrawObjectType
								Case Structures.DrawObjectType.Point
									.ImageIndex = 8
								Case Structures.DrawObjectType.Line
									.ImageIndex = 9
								Case Structures.DrawObjectType.PolyLine
									.ImageIndex = 9
								Case Structures.DrawObjectType.Polygon
									.ImageIndex = 10
								Case Structures.DrawObjectType.PolygonZ
									.ImageIndex = 10
								Case Structures.DrawObjectType.PointZ
									.ImageIndex = 12
								Case Structures.DrawObjectType.PolyLineZ
									.ImageIndex = 13
								' These empty cases leave ImageIndex at its default, and the line
								' after the Select copies that default into SelectedImageIndex.
								Case Structures.DrawObjectType.Unknown
								Case Structures.DrawObjectType.Tin
								Case Structures.DrawObjectType.Multipatch
								Case Structures.DrawObjectType.PolygonM
								Case Structures.DrawObjectType.PolylineM
								Case Structures.DrawObjectType.PointM
							End Select
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".DBF"
						' A .dbf file is listed only when no same-named .shp file sits beside it.
						' For example, "roads.dbf" is hidden when "roads.shp" exists, since the
						' shapefile node already represents that data.
						If Not File.Exists(Path.ChangeExtension(FilePath, ".shp")) Then
							With TreeView1.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
								.Tag = Structures.LayerSource.DBFFile
								.ImageIndex = 17
								.SelectedImageIndex = .ImageIndex
								If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
								.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
							End With
						End If
					Case ".CSV"
						With TreeView1.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.CSVFile
							.ImageIndex = 17
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					' Both log formats share the SHPFile tag with real shapefiles, but they use
					' log icon 14 instead of a shape-type icon.
					Case ".PFR_LOG" ' Precision_Farming_Resources
						With TreeView1.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.SHPFile
							.ImageIndex = 14
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".GKT_LOG"
						With TreeView1.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.SHPFile
							.ImageIndex = 14
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					' .GKT_YLD, .BYF and .GKT_BYF all map to YieldFile with icon 14; only the tag
					' separates them from the log cases above.
					Case ".GKT_YLD"
						With TreeView1.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.YieldFile
							.ImageIndex = 14
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".BYF", ".GKT_BYF"
						With TreeView1.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.YieldFile
							.ImageIndex = 14
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".JPG"
						With TreeView1.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.JPGFile
							.ImageIndex = 1
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".ECW"
						With TreeView1.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.ECWFile
							.ImageIndex = 7
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".JP2"
						With TreeView1.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.JPEG2000
							.ImageIndex = 19
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".BMP"
						With TreeView1.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.BMPFile
							.ImageIndex = 0
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					' At root level every TIF gets the TIFFile tag, with no band count read.
					' AddFiles instead opens the file and tells single-band from multi-band
					' images.
					Case ".TIF" 'tiff-bild
						With TreeView1.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.TIFFile
							.ImageIndex = 2
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".SID"
						With TreeView1.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.SIDFile
							.ImageIndex = 4
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".ARX"
						With TreeView1.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.ARXFile
							.ImageIndex = 3
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					' The three extensions share one node shape and icon 3 (the same as .ARX);
					' only the tag differs.
					Case ".RCD", ".EVP", ".JOB"
						With TreeView1.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							' FileExt is uppercased here as well, and Option Compare Text would
							' make this comparison case-insensitive anyway.
							If FileExt.ToUpper = ".JOB" Then
								.Tag = Structures.LayerSource.SATLOC_JOBFILE
							Else
								.Tag = Structures.LayerSource.MIDTECH_RCDFile
							End If
							.ImageIndex = 3
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With

				End Select

			Next
		End If

	End Sub

	''' <summary>
	''' Adds one child node per subfolder of the directory that nod stands for. Each folder node
	''' gets a placeholder child, so the tree shows an expand glyph before that folder's contents
	''' are read.
	''' </summary>
	Private Sub AddFolders(ByVal nod As TreeNode)
		Dim FolderPath As String
		Dim DirPath As String
		' This step changes the field itself, so the trailing backslash stays for later calls.
		' AddFiles relies on it when it joins the start path to a node path.
		If Not _TreeStartPath.EndsWith("\") Then _TreeStartPath &= "\"

		' FullPath joins the texts of the node and its ancestors with the TreeView's path
		' separator. For example, start path "C:\Data\" and FullPath "Fields\North" give
		' "C:\Data\Fields\North".
		DirPath = _TreeStartPath & nod.FullPath
		' The trailing backslash is appended only when missing, for example after an empty
		' FullPath.
		If Not DirPath.EndsWith("\") Then DirPath &= "\"

		If Directory.Exists(DirPath) Then
			Dim myfiles As String() = Directory.GetDirectories(DirPath)
			' Folders are added in sorted full-path order, which here equals sorting by folder
			' name.
			Array.Sort(myfiles)
			For Each FolderPath In myfiles
				' EndsWith is a method call, so Option Compare Text does not apply: the test is
				' case-sensitive, and a folder ending in "_db" is still shown.
				If FolderPath.EndsWith("_DB") Then Continue For 'Dont Show mapdatabase files 
				If FolderPath.EndsWith(".svn") Then Continue For
				' The folder name serves as both key and text. Because of this, a later FullPath
				' of the new node rebuilds the real directory path.
				With nod.Nodes.Add(Path.GetFileName(FolderPath), Path.GetFileName(FolderPath))
					.Tag = Structures.LayerSource.Directory
					' The DUMMY child exists only so the node can be expanded; it is not a real
					' file or folder.
					.Nodes.Add(DUMMY)
					.ImageIndex = 11
					.SelectedImageIndex = .ImageIndex
				End With
			Next
		End If
	End Sub

	''' <summary>
	''' Adds the recognised files of the folder that nod stands for as its children. The
	''' per-extension rules match AddRootFiles, except that TIF files are checked for band count
	''' here.
	''' </summary>
	Private Sub AddFiles(ByVal nod As TreeNode)
		Dim FilePath As String
		Dim DirPath As String
		Dim FileExt As String
		Dim StoredMapName As String = ""
		Dim StoredLayerSource As Structures.LayerSource
		' Loading stays True while nodes are created and their Checked values set; the Finally
		' block resets it even if an exception escapes.
		Loading = True
		Try

		' No separator is inserted here, so this path is only correct once _TreeStartPath ends
		' with a backslash, as AddFolders enforces. With "C:\Data" and "Fields", the result would
		' be "C:\DataFields".
		DirPath = _TreeStartPath & nod.FullPath

		' A node whose folder no longer exists gets no file children, and no error is raised.
		If System.IO.Directory.Exists(DirPath) Then
			Dim myfiles As String() = Directory.GetFiles(DirPath)
			Array.Sort(myfiles)
			For Each FilePath In myfiles
				FileExt = Path.GetExtension(FilePath)
				Select Case FileExt.ToUpper
					Case ".ASC"
						With nod.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.ESRI_ASC_GRID
							.ImageIndex = 5
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".GRD"
						With nod.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.Surfer6Grid
							.ImageIndex = 5
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".MIF"
						With nod.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.MAPINFOMidMif
							.ImageIndex = 15
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".TAB"
						With nod.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.MAPINFOTab
							.ImageIndex = 16
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".SHP"
						With nod.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.SHPFile
							' Here each handled shape type sets SelectedImageIndex inside its own
							' case. The unhandled types below therefore leave both indexes at
							' their defaults.
							Dim DrawObjectType As Structures.DrawObjectType = _DestMapControl.GetSHPType(FilePath)
							Select Case DrawObjectType
								Case Structures.DrawObjectType.Point
									.ImageIndex = 8
									.SelectedImageIndex = .ImageIndex
								Case Structures.DrawObjectType.Line
									.ImageIndex = 9
									.SelectedImageIndex = .ImageIndex
								Case Structures.DrawObjectType.PolyLine
									.ImageIndex = 9
									.SelectedImageIndex = .ImageIndex
								Case Structures.DrawObjectType.Polygon
									.ImageIndex = 10
									.SelectedImageIndex = .ImageIndex
								Case Structures.DrawObjectType.PolygonZ
									.ImageIndex = 10
									.SelectedImageIndex = .ImageIndex
								Case Structures.DrawObjectType.PointZ
									.ImageIndex = 12
									.SelectedImageIndex = .ImageIndex
								Case Structures.DrawObjectType.PolyLineZ
									.ImageIndex = 13
									.SelectedImageIndex = .ImageIndex
								' Unknown, Tin, Multipatch and the M-variant types get no icon,
								' but the node is still added, tagged and given a check state.
								Case Structures.DrawObjectType.Unknown
								Case Structures.DrawObjectType.Tin
								Case Structures.DrawObjectType.Multipatch
								Case Structures.DrawObjectType.PolygonM
								Case Structures.DrawObjectType.PolylineM
								Case Structures.DrawObjectType.PointM
							End Select
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".DBF"
						' The same rule as at root level: a .dbf is hidden when a matching .shp
						' exists in the same folder.
						If Not File.Exists(Path.ChangeExtension(FilePath, ".shp")) Then
							With nod.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
								.Tag = Structures.LayerSource.DBFFile
								.ImageIndex = 17
								.SelectedImageIndex = .ImageIndex
								If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
								.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
							End With
						End If
					Case ".CSV"
						With nod.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.CSVFile
							.ImageIndex = 17
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".PFR_LOG" ' Precision_Farming_Resources
						With nod.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.SHPFile
							.ImageIndex = 14
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".GKT_LOG"
						With nod.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.SHPFile
							.ImageIndex = 14
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".GKT_YLD"
						With nod.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.YieldFile
							.ImageIndex = 14
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".BYF", ".GKT_BYF"
						With nod.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.YieldFile
							.ImageIndex = 14
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".JPG"
						With nod.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.JPGFile
							.ImageIndex = 1
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".ECW"
						With nod.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.ECWFile
							.ImageIndex = 7
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".JP2"
						With nod.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.JPEG2000
							.ImageIndex = 19
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".BMP"
						With nod.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.BMPFile
							.ImageIndex = 0
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".TIF" 'tiff-bild
						' A new TiffFunctions object opens each TIF as it is listed, so expanding
						' a folder with many TIFs reads each file's header once.
						Dim TiffFuncs As New TiffReader.TiffFunctions

						Dim tifInfo As TiffReader.TiffFunctions.TifInfo = TiffFuncs.GetTifInfo(FilePath)

						With nod.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							' A band count of 1 gives TIFFile and more than 1 gives MB_TIFFile,
							' both with icon 2. A count of 0 or less leaves Tag as Nothing and the
							' icons at their defaults.
							Dim bc As Integer = tifInfo.BandCount
							If (bc = 1) Then
								.Tag = Structures.LayerSource.TIFFile
								.ImageIndex = 2
								.SelectedImageIndex = .ImageIndex
							ElseIf bc > 1 Then
								.Tag = Structures.LayerSource.MB_TIFFile
								.ImageIndex = 2
								.SelectedImageIndex = .ImageIndex
							End If

							' The layer lookup and check state are applied whatever tag the band
							' count produced, including the untagged case.
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".SID"
						With nod.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.SIDFile
							.ImageIndex = 4
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					Case ".ARX"
						With nod.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							.Tag = Structures.LayerSource.ARXFile
							.ImageIndex = 3
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
					' As at root level, .JOB becomes SATLOC_JOBFILE, while .RCD and .EVP both
					' become MIDTECH_RCDFile.
					Case ".RCD", ".EVP", ".JOB"
						With nod.Nodes.Add(Path.GetFileName(FilePath), Path.GetFileName(FilePath))
							If FileExt.ToUpper = ".JOB" Then
								.Tag = Structures.LayerSource.SATLOC_JOBFILE
							Else
								.Tag = Structures.LayerSource.MIDTECH_RCDFile
							End If
							.ImageIndex = 3
							.SelectedImageIndex = .ImageIndex
							If _DestMapControl.GetLayerInfo(FilePath, StoredMapName, StoredLayerSource) = -1 Then Continue For
							.Checked = _DestMapControl.IsLayerSetToVisible(FilePath)
						End With
				End Select
			Next
		End If
		Finally
			' Cleared on every exit from this sub.
			Loading = False
		End Try
	End Sub
End Class
