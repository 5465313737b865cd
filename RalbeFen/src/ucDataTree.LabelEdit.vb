' Renames items of the data tree in place and keeps the files on disk and the map's layers in step
' with the new names. It also shows or hides a photo layer built from a folder's JPEG files. When
' a label edit ends, the node's Tag (a layer type) picks the path. A folder node is moved on disk,
' and each loaded drawing, display-raster or data-raster layer whose file sat directly in it is
' re-pointed. A file node has its file set renamed by the map control under a type-fixed
' extension, is announced through SelectedItemChanged and becomes the active layer, while other
' types are refused. Disk paths come from _TreeStartPath joined with the node's tree path, and
' Option Compare Text makes the = path comparisons below case-insensitive.
Option Compare Text
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.IO
Partial Public Class ucDataTree
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Runs after the user finishes editing a node label. e.Label is Nothing when the edit was
    ''' cancelled or the text left unchanged, so that case touches neither disk nor map. A non-empty
    ''' label goes through one branch per layer type. An empty label falls through its branch
    ''' without any action and reaches only the common EndEdit and Refresh at the end.
    ''' </summary>
    Private Sub TreeView1_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.AfterLabelEdit
        Dim FileName As String
        Dim PathName As String
        Dim InvalidChars() As Char
        If e.Node IsNot Nothing Then


            ' The Tag holds the node's layer type, set where the node was created; it is converted
            ' implicitly here and decides which rename routine runs.
            Dim NodeType As Structures.LayerSource
            NodeType = e.Node.Tag

            Dim FullPathName As String
            ' FullPath joins the texts of the node and its ancestors with the tree's path
            ' separator, so a start path C:\Data\ and a node path Maps\Old give C:\Data\Maps\Old.
            ' The result is a real path only if the tree's texts mirror the folder layout under
            ' the start path.
            FullPathName = _TreeStartPath + e.Node.FullPath
            Dim OldName As String
            ' Kept so a rejected name can be put back on the node.
            OldName = e.Node.Text
            If e.Label Is Nothing Then
                ' No need to change the Tree
            Else
                ' Folder nodes are moved with their contents; every file type follows a shared
                ' rename pattern; anything else is refused.
                Select Case NodeType
                    Case Structures.LayerSource.Directory

                        ' An empty folder name is ignored: nothing is moved and the node is left
                        ' to the closing EndEdit below.
                        If e.Label.Length > 0 Then
                            ' GetInvalidFileNameChars includes the path separators, so an accepted
                            ' label holds no backslash and can only name a sibling of the old
                            ' folder.
                            InvalidChars = Path.GetInvalidFileNameChars()
                            If (e.Label.IndexOfAny(InvalidChars) = -1) Then
                                ' change Tree and moves files to new location
                                Dim OldLoc As String
                                Dim NewLoc As String
                                Dim di As DirectoryInfo
                                OldLoc = FullPathName
                                ' The new folder sits beside the old one: C:\Data\Maps\Old renamed
                                ' to New gives C:\Data\Maps\New. GetDirectoryName returns a root
                                ' such as C:\ with its backslash already present, which is why the
                                ' separator is added only when missing.
                                NewLoc = Path.GetDirectoryName(FullPathName)
                                If (Not NewLoc.EndsWith("\")) Then
                                    NewLoc += "\"
                                End If
                                NewLoc += e.Label
                                ' DirectoryInfo.MoveTo renames the folder together with everything
                                ' in it and throws, for example, when the target already exists,
                                ' which the Catch below turns into a cancelled edit.
                                di = New DirectoryInfo(OldLoc)
                                Try

                                    ' A failed move shows a message, keeps the old label and ends the method.
                                    di.MoveTo(NewLoc)
                                Catch ex As System.Exception
                                    MessageBox.Show("Move Failed")
                                    e.CancelEdit = True
                                    Exit Sub

                                End Try
                                ' Layers already loaded still point at files under the old folder,
                                ' so each of the map's three layer lists is scanned and matching
                                ' entries are renamed to the same file name under the new folder.
                                ' A list that comes back as Nothing is skipped.
                                Dim fnLst As List(Of String) = DestMapControl.GetDrawingLayerList
                                If fnLst IsNot Nothing Then
                                    For Each fn In fnLst
                                        ' Only files sitting directly in the moved folder match; a
                                        ' layer in a subfolder has a deeper directory name and is
                                        ' not renamed here. Through Option Compare Text,
                                        ' C:\DATA\Maps\Old matches C:\Data\Maps\Old.
                                        If Path.GetDirectoryName(fn) = OldLoc Then
                                            Dim F As String
                                            F = Path.GetFileName(fn)
                                            ' The label holds no backslash, so NewLoc lacks one
                                            ' until the first match appends it. Later matches in
                                            ' this and the next lists reuse it, giving for example
                                            ' C:\Data\Maps\New\roads.shp.
                                            If (Not NewLoc.EndsWith("\")) Then
                                                NewLoc += "\"
                                            End If
                                            DestMapControl.RenameDrawingLayer(fn, NewLoc + F)


                                        End If
                                    Next
                                End If
                                ' Display rasters from the moved folder are re-pointed the same
                                ' way, through the raster rename method.
                                fnLst = DestMapControl.GetDisplayRasterList
                                If fnLst IsNot Nothing Then
                                    For Each fn In fnLst
                                        If Path.GetDirectoryName(fn) = OldLoc Then
                                            Dim F As String
                                            F = Path.GetFileName(fn)
                                            If (Not NewLoc.EndsWith("\")) Then
                                                NewLoc += "\"
                                            End If
                                            DestMapControl.RenameRasterLayer(fn, NewLoc + F)


                                        End If
                                    Next
                                End If
                                ' Data rasters also go through RenameRasterLayer, the same method
                                ' used for display rasters.
                                fnLst = DestMapControl.GetDataRasterList
                                If fnLst IsNot Nothing Then
                                    For Each fn In fnLst
                                        If Path.GetDirectoryName(fn) = OldLoc Then
                                            Dim F As String
                                            F = Path.GetFileName(fn)
                                            If (Not NewLoc.EndsWith("\")) Then
                                                NewLoc += "\"
                                            End If
                                            DestMapControl.RenameRasterLayer(fn, NewLoc + F)


                                        End If
                                    Next
                                End If
                                ' Once the edit is accepted the node shows the new name. FullPath
                                ' is built from ancestor texts, so child nodes then resolve to
                                ' paths under the new folder as well.
                                e.Node.EndEdit(True)

                            Else
                                ' A rejected name leaves disk and map untouched: the edit is
                                ' cancelled and the old text put back.
                                MessageBox.Show("The proposed file name contained illegal characters for a Directory.", "Edit Canceled")
                                e.CancelEdit = True
                                e.Node.Text = OldName
                                e.Node.EndEdit(True)
                            End If


                        End If


                    ' Each file case keeps the old file's folder, takes the label's name without
                    ' its extension and appends the type's own extension. It then lets the map
                    ' control rename the file set from the old full path to the new one.
                    Case Structures.LayerSource.SHPFile
                        If e.Label.Length > 0 Then
                            InvalidChars = Path.GetInvalidFileNameChars()
                            If (e.Label.IndexOfAny(InvalidChars) = -1) Then
                                ' change Tree and rename files
                                PathName = Path.GetDirectoryName(FullPathName)

                                If (Not PathName.EndsWith("\")) Then
                                    PathName += "\"
                                End If
                                ' Whatever extension the user types is replaced: in folder
                                ' C:\Data\ the label roads.txt becomes C:\Data\roads.shp, and a
                                ' label a.b.c keeps only a.b before .shp is added.
                                FileName = Path.GetFileNameWithoutExtension(e.Label)
                                FileName += ".shp"
                                FileName = PathName + FileName
                                ' RenameSHPFileSet receives the old full path of the node and the
                                ' new full path built above.
                                DestMapControl.RenameSHPFileSet(FullPathName, FileName)
                                ' After the rename, the new full path is announced with the node's
                                ' type and set as the map's active layer, so the selection follows
                                ' the renamed file and not the old path.
                                RaiseEvent SelectedItemChanged(FileName, NodeType)
                                DestMapControl.ActiveLayer = FileName
                                e.Node.EndEdit(True)

                            Else
                                MessageBox.Show("The proposed file name contained illegal characters for a FileName.", "Edit Canceled")
                                e.CancelEdit = True
                                e.Node.Text = OldName
                                e.Node.EndEdit(True)
                            End If
                        End If

                    ' Both BMP layer types share the .bmp extension and the same rename routine.
                    Case Structures.LayerSource.BMPFile, Structures.LayerSource.MB_BMPFile
                        If e.Label.Length > 0 Then
                            InvalidChars = Path.GetInvalidFileNameChars()
                            If (e.Label.IndexOfAny(InvalidChars) = -1) Then
                                ' change Tree and rename files
                                PathName = Path.GetDirectoryName(FullPathName)

                                If (Not PathName.EndsWith("\")) Then
                                    PathName += "\"
                                End If
                                FileName = Path.GetFileNameWithoutExtension(e.Label)
                                FileName += ".bmp"
                                FileName = PathName + FileName
                                DestMapControl.RenameBMPFileSet(FullPathName, FileName)
                                RaiseEvent SelectedItemChanged(FileName, NodeType)
                                DestMapControl.ActiveLayer = FileName
                                e.Node.EndEdit(True)
                            Else
                                MessageBox.Show("The proposed file name contained illegal characters for a FileName.", "Edit Canceled")
                                e.CancelEdit = True
                                e.Node.Text = OldName
                                e.Node.EndEdit(True)
                            End If
                        End If

                    ' Both Surfer grid types are renamed to .grd through one routine.
                    Case Structures.LayerSource.Surfer6Grid, Structures.LayerSource.Surfer7Grid
                        If e.Label.Length > 0 Then
                            InvalidChars = Path.GetInvalidFileNameChars()
                            If (e.Label.IndexOfAny(InvalidChars) = -1) Then
                                ' change Tree and rename files
                                PathName = Path.GetDirectoryName(FullPathName)

                                If (Not PathName.EndsWith("\")) Then
                                    PathName += "\"
                                End If
                                FileName = Path.GetFileNameWithoutExtension(e.Label)
                                FileName += ".grd"
                                FileName = PathName + FileName
                                DestMapControl.RenameSurferGridFileSet(FullPathName, FileName)
                                RaiseEvent SelectedItemChanged(FileName, NodeType)
                                DestMapControl.ActiveLayer = FileName
                                e.Node.EndEdit(True)
                            Else
                                MessageBox.Show("The proposed file name contained illegal characters for a FileName.", "Edit Canceled")
                                e.CancelEdit = True
                                e.Node.Text = OldName
                                e.Node.EndEdit(True)
                            End If
                        End If

                    ' Both TIF layer types end up with the .tif extension.
                    Case Structures.LayerSource.TIFFile, Structures.LayerSource.MB_TIFFile
                        If e.Label.Length > 0 Then
                            InvalidChars = Path.GetInvalidFileNameChars()
                            If (e.Label.IndexOfAny(InvalidChars) = -1) Then
                                ' change Tree and rename files
                                PathName = Path.GetDirectoryName(FullPathName)

                                If (Not PathName.EndsWith("\")) Then
                                    PathName += "\"
                                End If
                                FileName = Path.GetFileNameWithoutExtension(e.Label)
                                FileName += ".tif"
                                FileName = PathName + FileName
                                DestMapControl.RenameTIFFileSet(FullPathName, FileName)
                                RaiseEvent SelectedItemChanged(FileName, NodeType)
                                DestMapControl.ActiveLayer = FileName
                                e.Node.EndEdit(True)
                            Else
                                MessageBox.Show("The proposed file name contained illegal characters for a FileName.", "Edit Canceled")
                                e.CancelEdit = True
                                e.Node.Text = OldName
                                e.Node.EndEdit(True)
                            End If
                        End If

                    Case Structures.LayerSource.JPGFile
                        If e.Label.Length > 0 Then
                            InvalidChars = Path.GetInvalidFileNameChars()
                            If (e.Label.IndexOfAny(InvalidChars) = -1) Then
                                ' change Tree and rename files
                                PathName = Path.GetDirectoryName(FullPathName)

                                If (Not PathName.EndsWith("\")) Then
                                    PathName += "\"
                                End If
                                FileName = Path.GetFileNameWithoutExtension(e.Label)
                                FileName += ".jpg"
                                FileName = PathName + FileName
                                DestMapControl.RenameJPGFileSet(FullPathName, FileName)
                                RaiseEvent SelectedItemChanged(FileName, NodeType)
                                DestMapControl.ActiveLayer = FileName
                                e.Node.EndEdit(True)
                            Else
                                MessageBox.Show("The proposed file name contained illegal characters for a FileName.", "Edit Canceled")
                                e.CancelEdit = True
                                e.Node.Text = OldName
                                e.Node.EndEdit(True)
                            End If
                        End If

                    Case Structures.LayerSource.SIDFile
                        If e.Label.Length > 0 Then
                            InvalidChars = Path.GetInvalidFileNameChars()
                            If (e.Label.IndexOfAny(InvalidChars) = -1) Then
                                ' change Tree and rename files
                                PathName = Path.GetDirectoryName(FullPathName)

                                If (Not PathName.EndsWith("\")) Then
                                    PathName += "\"
                                End If
                                FileName = Path.GetFileNameWithoutExtension(e.Label)
                                FileName += ".sid"
                                FileName = PathName + FileName
                                DestMapControl.RenameSIDFileSet(FullPathName, FileName)
                                RaiseEvent SelectedItemChanged(FileName, NodeType)
                                DestMapControl.ActiveLayer = FileName
                                e.Node.EndEdit(True)
                            Else
                                MessageBox.Show("The proposed file name contained illegal characters for a FileName.", "Edit Canceled")
                                e.CancelEdit = True
                                e.Node.EndEdit(True)
                                e.Node.Text = OldName
                            End If
                        End If

                    Case Structures.LayerSource.JPEG2000
                        If e.Label.Length > 0 Then
                            InvalidChars = Path.GetInvalidFileNameChars()
                            If (e.Label.IndexOfAny(InvalidChars) = -1) Then
                                ' change Tree and rename files
                                PathName = Path.GetDirectoryName(FullPathName)

                                If (Not PathName.EndsWith("\")) Then
                                    PathName += "\"
                                End If
                                FileName = Path.GetFileNameWithoutExtension(e.Label)
                                FileName += ".jp2"
                                FileName = PathName + FileName
                                DestMapControl.RenameJP2FileSet(FullPathName, FileName)
                                RaiseEvent SelectedItemChanged(FileName, NodeType)
                                DestMapControl.ActiveLayer = FileName
                                e.Node.EndEdit(True)
                            Else
                                MessageBox.Show("The proposed file name contained illegal characters for a FileName.", "Edit Canceled")
                                e.CancelEdit = True
                                e.Node.EndEdit(True)
                                e.Node.Text = OldName
                            End If
                        End If

                    Case Structures.LayerSource.ECWFile
                        If e.Label.Length > 0 Then
                            InvalidChars = Path.GetInvalidFileNameChars()
                            If (e.Label.IndexOfAny(InvalidChars) = -1) Then
                                ' change Tree and rename files
                                PathName = Path.GetDirectoryName(FullPathName)

                                If (Not PathName.EndsWith("\")) Then
                                    PathName += "\"
                                End If
                                FileName = Path.GetFileNameWithoutExtension(e.Label)
                                FileName += ".ecw"
                                FileName = PathName + FileName
                                DestMapControl.RenameECWFileSet(FullPathName, FileName)
                                RaiseEvent SelectedItemChanged(FileName, NodeType)
                                DestMapControl.ActiveLayer = FileName
                                e.Node.EndEdit(True)
                            Else
                                MessageBox.Show("The proposed file name contained illegal characters for a FileName.", "Edit Canceled")
                                e.CancelEdit = True
                                e.Node.Text = OldName
                                e.Node.EndEdit(True)
                            End If

                        End If
                    ' CSV tables are renamed like the image files, only with the .csv extension
                    ' and their own routine.
                    Case Structures.LayerSource.CSVFile
                        If e.Label.Length > 0 Then
                            InvalidChars = Path.GetInvalidFileNameChars()
                            If (e.Label.IndexOfAny(InvalidChars) = -1) Then
                                ' change Tree and rename files
                                PathName = Path.GetDirectoryName(FullPathName)

                                If (Not PathName.EndsWith("\")) Then
                                    PathName += "\"
                                End If
                                FileName = Path.GetFileNameWithoutExtension(e.Label)
                                FileName += ".csv"
                                FileName = PathName + FileName
                                DestMapControl.RenameCSVFileSet(FullPathName, FileName)
                                RaiseEvent SelectedItemChanged(FileName, NodeType)
                                DestMapControl.ActiveLayer = FileName
                                e.Node.EndEdit(True)
                            Else
                                MessageBox.Show("The proposed file name contained illegal characters for a FileName.", "Edit Canceled")
                                e.CancelEdit = True
                                e.Node.Text = OldName
                                e.Node.EndEdit(True)
                            End If
                        End If
                    ' DBF tables follow the same pattern with the .dbf extension.
                    Case Structures.LayerSource.DBFFile
                        If e.Label.Length > 0 Then
                            InvalidChars = Path.GetInvalidFileNameChars()
                            If (e.Label.IndexOfAny(InvalidChars) = -1) Then
                                ' change Tree and rename files
                                PathName = Path.GetDirectoryName(FullPathName)

                                If (Not PathName.EndsWith("\")) Then
                                    PathName += "\"
                                End If
                                FileName = Path.GetFileNameWithoutExtension(e.Label)
                                FileName += ".dbf"
                                FileName = PathName + FileName
                                DestMapControl.RenameDBFFileSet(FullPathName, FileName)
                                RaiseEvent SelectedItemChanged(FileName, NodeType)
                                DestMapControl.ActiveLayer = FileName
                                e.Node.EndEdit(True)
                            Else
                                MessageBox.Show("The proposed file name contained illegal characters for a FileName.", "Edit Canceled")
                                e.CancelEdit = True
                                e.Node.Text = OldName
                                e.Node.EndEdit(True)
                            End If
                        End If
                    ' ESRI ASCII grids take the .asc extension.
                    Case Structures.LayerSource.ESRI_ASC_GRID
                        If e.Label.Length > 0 Then
                            InvalidChars = Path.GetInvalidFileNameChars()
                            If (e.Label.IndexOfAny(InvalidChars) = -1) Then
                                ' change Tree and rename files
                                PathName = Path.GetDirectoryName(FullPathName)

                                If (Not PathName.EndsWith("\")) Then
                                    PathName += "\"
                                End If
                                FileName = Path.GetFileNameWithoutExtension(e.Label)
                                FileName += ".asc"
                                FileName = PathName + FileName
                                DestMapControl.RenameASCFileSet(FullPathName, FileName)
                                RaiseEvent SelectedItemChanged(FileName, NodeType)
                                DestMapControl.ActiveLayer = FileName
                                e.Node.EndEdit(True)
                            Else
                                MessageBox.Show("The proposed file name contained illegal characters for a FileName.", "Edit Canceled")
                                e.CancelEdit = True
                                e.Node.Text = OldName
                                e.Node.EndEdit(True)
                            End If
                        End If
                    ' No other layer type can be renamed from the tree: the edit is cancelled and
                    ' the old text restored, after which the common EndEdit and Refresh still run.
                    Case Else
                        e.CancelEdit = True
                        e.Node.Text = OldName
                        e.Node.EndEdit(True)

                End Select
                ' Reached for every edit but a failed folder move, including a cancelled one, so the
                ' edit is closed and the tree repainted.
                e.Node.EndEdit(True)
                TreeView1.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the geotagged photos of a folder as a drawing layer keyed by the folder path. The
    ''' layer is built only on the first call, one GK_GeoTagPhoto per *.jpg file in the folder.
    ''' Later calls find it and only make it visible, so photos added to the folder afterwards are
    ''' not picked up. The map is redrawn in both cases.
    ''' </summary>
    Private Sub ShowGeoTagPhotos(ByVal PathName As String)
        Dim GL As GK_DrawingLayer
        ' GetAccessToDrawing returns Nothing when no drawing layer is registered under this path,
        ' and that decides whether the photo layer must be built.
        GL = _DestMapControl.GetAccessToDrawing(PathName)
        If GL Is Nothing Then
            _DestMapControl.AddDrawingLayer(PathName)
            ' After adding, the layer is looked up again by the same path to get the instance just
            ' created, which is then filled.
            GL = _DestMapControl.GetAccessToDrawing(PathName)
            GL.Visible = True
            Dim di As DirectoryInfo
            di = New DirectoryInfo(PathName)
            Dim fi0() As FileInfo
            ' GetFiles with a pattern searches only the top folder, so photos in subfolders are
            ' not loaded.
            fi0 = di.GetFiles("*.jpg")

            For Each fs As FileInfo In fi0


                Dim GTP As GK_GeoTagPhoto
                GTP = New GK_GeoTagPhoto(fs.FullName)
                GL.Add(GTP)
            Next
        Else
            GL.Visible = True
        End If

        DestMapControl.DrawMap()


    End Sub
    ''' <summary>
    ''' Hides the folder's photo layer if one exists, keeping its photos for the next
    ''' ShowGeoTagPhotos call; a folder never shown is ignored. Unlike showing, no redraw is
    ''' requested here.
    ''' </summary>
    Private Sub HideGeoTagPhotos(ByVal PathName As String)
        Dim GL As GK_DrawingLayer
        GL = _DestMapControl.GetAccessToDrawing(PathName)
        If GL IsNot Nothing Then
            GL.Visible = False
        End If
    End Sub

End Class
