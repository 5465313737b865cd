' Context-menu actions for the data tree, each working on the layer named by mActiveLayer and
' handing the real work to the map control (_DestMapControl, also reached through DestMapControl),
' to dialogs, or to the GDAL wrappers. Several handlers follow one pattern: derive an output path
' beside the source or under the field folder, make it unique with
' HandleDuplicateFileNameByNumberedAppendages, run the operation, then reload or redraw the map.
' ReprojectRaster warps a raster's bitmap into the zone held in mUTMZone and renames the layer to
' match. The basemap handlers save the tagged basemap as a GeoTIFF, load it, and pass it to one of
' the Extract routines, which build a grid inside the selected boundary, trim, smooth and save it.
' Option Compare Text makes "=" string comparisons in this file, such as the path check in the
' upload handler, case-insensitive.
Option Compare Text

Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports OSGeo.GDAL
Imports OSGeo.OGR

Imports DevComponents.DotNetBar


Partial Public Class ucDataTree
    Inherits System.Windows.Forms.UserControl

#Region "Reproject Raster"
    ''' <summary>
    ''' Moves a raster from CurrentUTMZone into mUTMZone by warping its bitmap. The four corners are
    ''' converted, their bounding box is taken, and the old image is drawn into a new bitmap of that
    ''' size as a parallelogram. The layer is then renamed, reloaded and saved under the new name.
    ''' Pixel size (XResolution, YResolution) is kept, so only the extent and pixel counts change.
    ''' </summary>
    Public Sub ReprojectRaster(ByVal CurrentUTMZone As Integer, _
                               ByVal InpRas As GK_RasterLayer)

        Dim OrigWidth As Integer
        Dim OrigHeight As Integer
        Dim NewWidth As Integer
        Dim NewHeight As Integer
        Dim UL_X As Double = InpRas.UpperLeftX
        Dim UL_Y As Double = InpRas.UpperLeftY
        ' The four corners of the axis-aligned extent: lower-left reuses the left X, and
        ' upper-right reuses the right X, before conversion.
        Dim LL_X As Double = InpRas.UpperLeftX
        Dim LL_Y As Double = InpRas.LowerRightY
        Dim LR_X As Double = InpRas.LowerRightX
        Dim LR_Y As Double = InpRas.LowerRightY
        Dim UR_X As Double = InpRas.LowerRightX
        Dim UR_Y As Double = InpRas.UpperLeftY
        Dim NewBMap As Bitmap
        Dim NewGraphic As Graphics
        Dim SrcPixelFormat As System.Drawing.Imaging.PixelFormat
        Dim DestRect As System.Drawing.Rectangle
        Dim DestPoints(2) As Point

        SrcPixelFormat = InpRas.emBitmap.PixelFormat
        OrigWidth = InpRas.emBitmap.Width
        OrigHeight = InpRas.emBitmap.Height

        'Reproject a layer into another UTM zone
        ChangeUTMZone(UL_X, UL_Y, CurrentUTMZone, mUTMZone)
        ' Each corner pair is converted separately, because after a zone change the rectangle
        ' becomes a rotated quadrilateral and no single pair describes it.
        ChangeUTMZone(LL_X, LL_Y, CurrentUTMZone, mUTMZone)
        ChangeUTMZone(LR_X, LR_Y, CurrentUTMZone, mUTMZone)
        ChangeUTMZone(UR_X, UR_Y, CurrentUTMZone, mUTMZone)

        ' The bounding box takes the outermost converted value on each side, so the whole warped
        ' image fits.
        Dim tmpTop As Double = Math.Max(UL_Y, UR_Y)
        Dim tmpLft As Double = Math.Min(UL_X, LL_X)
        Dim tmpRgt As Double = Math.Max(UR_X, LR_X)
        Dim tmpBot As Double = Math.Min(LR_Y, LL_Y)

        ' Extent divided by pixel size gives the pixel count, and assigning the Double to Integer
        ' rounds it. For example, a top of 5000100 and a bottom of 5000000 with YResolution 2 give
        ' a height of 50.
        NewHeight = (tmpTop - tmpBot) / InpRas.YResolution
        NewWidth = ((tmpRgt - tmpLft) / InpRas.XResolution)
        NewBMap = New Bitmap(NewWidth, NewHeight, SrcPixelFormat)
        NewGraphic = Graphics.FromImage(NewBMap)
        ' The black fill is what remains in the corners of the new bitmap that the warped image
        ' does not cover.
        NewGraphic.FillRectangle(Brushes.Black, New Rectangle(0, 0, NewWidth, NewHeight))

        ' The source rectangle is the whole original bitmap, and DrawImage maps it onto the three
        ' destination points below.
        DestRect = New Rectangle(0, 0, OrigWidth, OrigHeight)
        'Set dest Points
        DestPoints(0).X = CType(Math.Floor((UL_X - tmpLft) / InpRas.XResolution), Integer)
        ' GDI+ takes three destination points in the order upper-left, upper-right, lower-left.
        DestPoints(0).Y = CType(-Math.Floor((UL_Y - tmpTop) / InpRas.YResolution), Integer)
        DestPoints(1).X = CType(Math.Floor((UR_X - tmpLft) / InpRas.XResolution), Integer)
        DestPoints(1).Y = CType(-Math.Floor((UR_Y - tmpTop) / InpRas.YResolution), Integer)
        DestPoints(2).X = CType(Math.Floor((LL_X - tmpLft) / InpRas.XResolution), Integer)
        DestPoints(2).Y = CType(-Math.Floor((LL_Y - tmpTop) / InpRas.YResolution), Integer)
        ' Bicubic interpolation resamples the pixels that the affine warp moves off the grid.
        NewGraphic.InterpolationMode = Drawing2D.InterpolationMode.Bicubic
        Try
            NewGraphic.DrawImage(InpRas.emBitmap, DestPoints, DestRect, GraphicsUnit.Pixel)
            InpRas.UpperLeftX = tmpLft
            InpRas.UpperLeftY = tmpTop
            ' The lower-right corner is rebuilt from the whole-pixel size, not from tmpRgt and
            ' tmpBot, so the extent matches the bitmap exactly.
            InpRas.LowerRightX = InpRas.UpperLeftX + (NewWidth * InpRas.XResolution)
            InpRas.LowerRightY = InpRas.UpperLeftY - (NewHeight * InpRas.YResolution)
            ' The old bitmap is disposed only after the layer holds the new one, so the layer
            ' never refers to a disposed image.
            Dim OldBMap As Bitmap = InpRas.emBitmap
            InpRas.emBitmap = NewBMap
            OldBMap.Dispose()
            InpRas.RasterHeight = InpRas.emBitmap.Height
            InpRas.RasterWidth = InpRas.emBitmap.Width
            ' The source type is set before saving because it is passed to SaveBitmapChangesToFile
            ' below.
            InpRas.RasterSource = Structures.LayerSource.MB_TIFFile
            ' The layer is removed under its old name before LayerName changes, since RemoveLayer
            ' looks the layer up by name.
            _DestMapControl.RemoveLayer(InpRas.LayerName)
            Dim Ext As String = Path.GetExtension(InpRas.LayerName)
            Dim dirPath As String = Path.GetDirectoryName(InpRas.LayerName)
            Dim NewName As String = Path.GetFileNameWithoutExtension(InpRas.LayerName)
            If Not dirPath.EndsWith("\") Then dirPath &= "\"
            ' The zone is appended before the extension. For example, "C:\Maps\field.tif" moved
            ' into zone 15 becomes "C:\Maps\field_Z15.tif", and the file is written under that
            ' name.
            InpRas.LayerName = dirPath & NewName & "_Z" & mUTMZone & Ext
            _DestMapControl.AddRasterLayer(InpRas)
            _DestMapControl.ZoomToLayer(InpRas.LayerName)
            InpRas.SaveBitmapChangesToFile(InpRas.LayerName, InpRas.RasterSource)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            ' The Graphics object is released whether or not the drawing succeeded.
            NewGraphic.Dispose()
        End Try
    End Sub
#End Region

#Region "Updating Routines"
    Private Function UpdateProg(ByVal cbData As IntPtr) As Boolean

    End Function
#End Region

#Region "Vectorize a single Raster"
    ''' <summary>
    ''' Turns the active raster into polygons. The grid is first decimated into a temporary
    ''' "-Dec.grd" grid, which is polygonized into a shapefile beside the source. Polygons whose
    ''' value is Integer.MaxValue are then deleted, and the temporary grid is removed from the map,
    ''' the tree and the disk.
    ''' </summary>
    Private Sub CreateContourPolygonsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateContourPolygonsToolStripMenuItem.Click
        Dim saveShapeNm As String = Path.ChangeExtension(mActiveLayer, ".shp")
        Dim RecodedShapeNmBase As String = Path.GetDirectoryName(mActiveLayer) & "\" & Path.GetFileNameWithoutExtension(mActiveLayer)
        ' The base path has no extension and is only offered to the dialog. It is replaced by the
        ' dialog's FilePath when the user confirms.
        RecodedShapeNmBase = HandleDuplicateFileNameByNumberedAppendages(RecodedShapeNmBase)

        Dim dBIVFile As New dBaseIV
        Dim dbFieldNm As String = Path.GetFileNameWithoutExtension(mActiveLayer)
        ' A dBASE field name is limited to 10 characters and must not begin with a digit. The "N"
        ' is added before truncation, so "2019 Yield Map" becomes "N2019 Yiel" before illegal
        ' characters are replaced.
        If IsNumeric(dbFieldNm.Substring(0, 1)) Then
            dbFieldNm = "N" & dbFieldNm
        End If
        If dbFieldNm.Length > 10 Then
            dbFieldNm = dbFieldNm.Substring(0, 10)
        End If
        dbFieldNm = dBIVFile.ReplaceIllegalDBFFieldChars(dbFieldNm)

        Dim dlg As New DialogGenContours(RecodedShapeNmBase, dbFieldNm)
        dlg.TopMost = True
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            RecodedShapeNmBase = dlg.FilePath & "-Dec.grd"
            ' The name typed in the dialog is truncated and cleaned again, but it is not given the
            ' "N" prefix.
            If dlg.DBFieldName.Length > 10 Then
                dbFieldNm = dlg.DBFieldName.Substring(0, 10)
            Else
                dbFieldNm = dlg.DBFieldName
            End If
            dbFieldNm = dBIVFile.ReplaceIllegalDBFFieldChars(dbFieldNm)
            Dim UseAve As Integer = dlg.MinMeanMax
            ' Decimation is expected to produce the "-Dec.grd" grid named above, which
            ' PolygonizeRaster reads next.
            _DestMapControl.RasterDecimate(mActiveLayer, UseAve)
            _DestMapControl.GetAccessToRaster(RecodedShapeNmBase)
            Dim GdalFunc As New GK_GDAL.GDAL_Functions
            Dim GdalErr As Integer
            GdalErr = GdalFunc.PolygonizeRaster(RecodedShapeNmBase, saveShapeNm, _
                                                dbFieldNm, -1, 1)
            ' A return of 0 means success; any other value skips loading and filtering, but the
            ' temporary grid is still cleaned up below.
            If GdalErr = 0 Then
                _DestMapControl.LoadSHP(saveShapeNm)
                Dim tmpShp As GK_DrawingLayer
                tmpShp = DestMapControl.GetAccessToDrawing(saveShapeNm)
                Dim deletionList As New List(Of Integer)
                If Not tmpShp Is Nothing Then
                    ' Indexes are collected first and deleted in one call afterwards, so removing
                    ' objects cannot shift positions while the rows are still being read.
                    For Each r As DataRow In tmpShp.LayerDataTable.Rows
                        If r(dbFieldNm) = Integer.MaxValue Then
                            deletionList.Add(r("GKT_IDX"))
                        End If
                    Next
                End If
                For Each idx As Integer In deletionList
                    ' GKT_IDX is one-based while the layer's indexer is zero-based, hence the -1.
                    tmpShp(idx - 1).Selected = True
                Next
                tmpShp.DeleteSelectedObjects(_DestMapControl.DrawingParameters)
                ' The filtered layer is written back over the same shapefile it was loaded from.
                _DestMapControl.SaveLayerAsSHP(saveShapeNm, saveShapeNm, False, False)
            End If
            DestMapControl.RemoveLayer(RecodedShapeNmBase)
            RemoveNode(RecodedShapeNmBase)
            DestMapControl.SendSurferGridSetToRecycleBin(RecodedShapeNmBase)
            DestMapControl.DrawMap()
        End If
    End Sub
#End Region

#Region "Google SHP to KMZ"
    Private Sub GoogleEarthKMZToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoogleEarthKMZToolStripMenuItem.Click
        Dim dlg As New DialogExpRasterToKMZ
        dlg.SourceMapControl = _DestMapControl
        dlg.DefaultKMLOutputPath = _DestMapControl.FieldFolder
        ' Grower and field names are taken from the last folder name in each folder path.
        dlg.GrowerName = GetLastItemInPath(_DestMapControl.GrowerFolder)
        dlg.FieldName = GetLastItemInPath(_DestMapControl.FieldFolder)
        dlg.SourceLayerName = System.IO.Path.GetFileNameWithoutExtension(mActiveLayer)
        dlg.ShowDialog()
    End Sub

    ''' <summary>
    ''' Returns the second-to-last element of a backslash split. This is the last folder name when
    ''' the path ends in "\": "C:\Data\Smith\" splits into {"C:", "Data", "Smith", ""} and gives
    ''' "Smith". A string with no backslash gives index -1, which throws and returns Nothing.
    ''' </summary>
    Private Function GetLastItemInPath(ByVal InString As String) As String
        Try
            Dim ParsedString() As String = InString.Split("\")
            Return ParsedString(ParsedString.Count - 2)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

#End Region

#Region "Buffer Selected Items"
    ''' <summary>
    ''' Buffers the selected objects of the active layer into a new polygon shapefile. The default
    ''' is "&lt;name&gt;-BufferPoly.shp" beside the source, made unique, and the dialog supplies the
    ''' distance and the final path.
    ''' </summary>
    Private Sub BufferSelectedPolygonsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BufferSelectedPolygonsToolStripMenuItem.Click
        Dim DefaultOutShapeFile As String = Path.GetDirectoryName(mActiveLayer) _
                                            & "\" & Path.GetFileNameWithoutExtension(mActiveLayer) _
                                            & "-BufferPoly.shp"
        Dim dlg As New DialogBufferSettings
        dlg.OutFileName = HandleDuplicateFileNameByNumberedAppendages(DefaultOutShapeFile)
        dlg.LabelPath.Text = Path.GetDirectoryName(mActiveLayer) & "\"
        dlg.TextBoxFileName.Text = Path.GetFileNameWithoutExtension(mActiveLayer) _
                                            & "-BufferPoly.shp"
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            DestMapControl.BufferSelectedItems(mActiveLayer, dlg.BufferDistance, dlg.OutFileName)
            DestMapControl.DrawMap()
        End If
    End Sub
#End Region

#Region "Export Commands"
#Region "Yield Export"
    Private Sub tsYieldExportToSHP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsYieldExportToSHP.Click
        ' Writes the active layer to a shapefile of the same name beside it, replacing only the
        ' extension.
        _DestMapControl.SaveLayerAsSHP(mActiveLayer, Path.ChangeExtension(mActiveLayer, ".shp"), False, False)
    End Sub
#End Region
#Region "Remove Menu Item"
    Private Sub UnloadLayerToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UnloadLayerToolStripMenuItem1.Click
        _DestMapControl.RemoveLayer(mActiveLayer)
        _DestMapControl.DrawMap()
    End Sub
#End Region

#End Region

#Region "Convert Point SHP into Grid"
#Region "From Polygon SHP"
    Private Sub FromPolygonsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FromPolygonsToolStripMenuItem.Click
        ' Grid creation is not done here. The event hands the active layer name to whichever
        ' handler is attached to it.
        RaiseEvent CreateGridFromPolygons(mActiveLayer)
    End Sub
#End Region
#Region "From Point SHP"
    Private Sub FromPointsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FromPointsToolStripMenuItem.Click
        RaiseEvent CreateGridFromPoints(mActiveLayer)
    End Sub
#End Region
#End Region
#Region "Merge All Visible SHPs"

    ''' <summary>
    ''' Merges every visible drawing layer into one binary yield file, then replaces the source
    ''' layers on the map with the merged one. If nothing is visible, it does nothing.
    ''' </summary>
    Private Sub MergeAllVisibleBYFToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MergeAllVisibleBYFToolStripMenuItem.Click

        Dim LyrList As List(Of String) = _DestMapControl.GetDrawingLayerList
        Dim DrawList As New List(Of String)

        For Each l As String In LyrList
            Dim tmpDraw As GK_DrawingLayer
            tmpDraw = _DestMapControl.GetAccessToDrawing(l)
            If Not tmpDraw Is Nothing Then
                ' Names that do not resolve to a drawing layer are skipped.
                If tmpDraw.Visible Then DrawList.Add(l)
            End If
        Next

        If DrawList.Count = 0 Then Exit Sub
        'Setting merged filename
        Dim tmpPath = Path.GetDirectoryName(DrawList.Item(0))
        If Not tmpPath.EndsWith("\") Then tmpPath &= "\"

        Dim tmpName = Path.GetFileNameWithoutExtension(DrawList.Item(0))
        ' The last two space-separated words of the first layer's name are cut off. "Smith North
        ' 2019 Corn" becomes "Smith North", and the file becomes "Smith North Merged.byf". A name
        ' with fewer than two spaces makes LastIndexOf return -1, and Substring then throws.
        tmpName = tmpName.Substring(0, tmpName.LastIndexOf(" "))
        tmpName = tmpName.Substring(0, tmpName.LastIndexOf(" "))

        Dim saveFile = tmpPath & tmpName & " Merged.byf"
        saveFile = HandleDuplicateFileNameByNumberedAppendages(saveFile)

        Dim YE As New YieldEditor
        YE.MergeBYFFiles(DrawList, saveFile)
        ' The source layers are removed only after MergeBYFFiles has run, since it reads them by
        ' name.
        For Each l As String In DrawList
            _DestMapControl.RemoveLayer(l)
        Next
        _DestMapControl.LoadBinaryYieldSitesFile(saveFile)
        _DestMapControl.DrawMap()

    End Sub

#End Region

#Region "Concave Hull"
    ''' <summary>
    ''' Opens the concave-hull dialog without blocking, over the active layer. SetDefaults runs
    ''' after BoundMap and PtLayer are assigned, so it has both to work with.
    ''' </summary>
    Private Sub ConcaveHullToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConcaveHullToolStripMenuItem.Click
        Dim dlg As New DialogConcaveHull
        dlg.BoundMap = _DestMapControl
        dlg.PtLayer = _DestMapControl.GetAccessToDrawing(mActiveLayer)
        dlg.SetDefaults()
        dlg.TopMost = True
        dlg.Show()
    End Sub

#End Region

    ''' <summary>
    ''' Same dialog and setup as the concave-hull menu item, reached from the boundary entry shown
    ''' only for point layers.
    ''' </summary>
    Private Sub GenerateBoundaryToolStripToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenerateBoundaryToolStripToolStripMenuItem.Click
        Dim dlg As New DialogConcaveHull
        dlg.BoundMap = _DestMapControl
        dlg.PtLayer = _DestMapControl.GetAccessToDrawing(mActiveLayer)
        dlg.SetDefaults()
        dlg.TopMost = True
        dlg.Show()
    End Sub
    ''' <summary>
    ''' Shows the boundary item only when the active layer's first object is a Point or PointZ,
    ''' judging the whole layer by that first object. If the layer is missing or empty, the item
    ''' keeps the visibility it had the last time the menu opened.
    ''' </summary>
    Private Sub ContextMenuStripDrawing_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripDrawing.Opening
        Dim draw As GK_DrawingLayer = _DestMapControl.GetAccessToDrawing(mActiveLayer)
        If Not draw Is Nothing Then
            If draw.Count > 0 Then
                If ((draw(0).ObjType = Structures.DrawObjectType.Point) _
                        Or (draw(0).ObjType = Structures.DrawObjectType.PointZ)) Then
                    GenerateBoundaryToolStripToolStripMenuItem.Visible = True
                Else
                    GenerateBoundaryToolStripToolStripMenuItem.Visible = False
                End If
            End If
        End If
    End Sub

#Region "Agri ImaGIS Option"
    ''' <summary>
    ''' Prepares the selected boundary for upload. It buffers the selection into a copy, labels each
    ''' record with the field name, saves it, and raises OpenAgriImagis with the folder names and
    ''' the new file. The event is raised only if the buffered layer holds objects.
    ''' </summary>
    Private Sub UploadBoundarytoAgriImaGISToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadBoundarytoAgriImaGISToolStripMenuItem.Click

        Dim tmp As String = Nothing
        ' The extra leading folder name is filled in only for the consultant package when the
        ' appended data path differs from the general one; otherwise it stays Nothing.
        If _DestMapControl.IsConsultantPackage = True Then
            If _AppendedDataPath = _GeneralDataPath Then
                tmp = Nothing
            Else
                ' Two GetDirectoryName calls reach the folder above the grower. With
                ' "C:\Data\Cons\Grower\", the first call strips the trailing "\" and the second
                ' gives "C:\Data\Cons", so the result is "Cons".
                tmp = System.IO.Path.GetFileName(System.IO.Path.GetDirectoryName(System.IO.Path.GetDirectoryName(mGrowerFolder)))
            End If
        End If

        ' With a trailing "\", GetDirectoryName only strips it, so GetFileName returns the
        ' folder's own name. The same holds for the farm and field folders.
        Dim grower As String = Path.GetFileName(Path.GetDirectoryName(mGrowerFolder))
        Dim co As String = Path.GetFileName(Path.GetDirectoryName(mFarmFolder))
        Dim field As String = Path.GetFileName(Path.GetDirectoryName(mFieldFolder))

        Dim shapeFile As String = Path.GetDirectoryName(mActiveLayer) & "\" _
                          & Path.GetFileNameWithoutExtension(mActiveLayer) _
                          & "-Satshot" & ".shp"
        ' The buffer output is checked for existence next; if nothing was written, the handler
        ' ends silently.
        DestMapControl.BufferSelectedItems(mActiveLayer, 0.05, shapeFile)
        Dim outShapeFile As String = shapeFile
        If New FileInfo(outShapeFile).Exists Then
            Dim tmpDLayer As GK_DrawingLayer = _DestMapControl.GetAccessToDrawing(outShapeFile)
            Dim dt As DataTable = tmpDLayer.LayerDataTable
            ' The column is added once, with a 30-character limit, and each row's value is cut
            ' with Strings.Left to fit it.
            If Not dt.Columns.Contains("AINAME") Then
                Dim dc As New DataColumn("AINAME", _
                                         System.Type.GetType("System.String"))
                dc.MaxLength = 30
                dt.Columns.Add(dc)
            End If
            For Each r As DataRow In dt.Rows
                r("AINAME") = Strings.Left(field, 30)
            Next
            ' Changes are committed before SaveLayerAsSHP writes the table back over the same
            ' file.
            dt.AcceptChanges()
            _DestMapControl.SaveLayerAsSHP(outShapeFile, outShapeFile, False, False)
            DestMapControl.DrawMap()
            If tmpDLayer.Count > 0 Then
                RaiseEvent OpenAgriImagis(tmp, grower, co, field, outShapeFile, mFieldFolder)
            Else 'tmpDLayer.Count = 0
                MessageBox.Show("Something Failed in SHP Preparation, Sorry")
            End If
        End If
    End Sub
#End Region

    Private Sub ToolStripMenuItemRecycleBin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemRecycleBin.Click
        SendToRecycleBin()
    End Sub

    Private Sub ToolStripMenuItemExBmp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemExBmp.Click
        ' The selected tree node's text is used as the layer name for the saved image.
        WebMap.SaveBasemap.SaveWebmap(DestMapControl, TreeView1.SelectedNode.Text, ".bmp", False)
    End Sub

    Private Sub ToolStripMenuItemExJpg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemExJpg.Click
        WebMap.SaveBasemap.SaveWebmap(DestMapControl, TreeView1.SelectedNode.Text, ".jpg", False)
    End Sub

    Private Sub KMLFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KMLFileToolStripMenuItem.Click
        ' Nothing as the second argument writes a new KML; the handler below passes an existing
        ' file chosen by the user instead.
        GK_GDAL.GdalVector.ShpToKml(mActiveLayer, Nothing)
    End Sub

    Private Sub AddToExistingKMLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToExistingKMLToolStripMenuItem.Click
        Dim dlg As New OpenFileDialog
        dlg.InitialDirectory = DestMapControl.FieldFolder
        dlg.Filter = "KML Files (*.kml)|*.kml"

        Dim kmlFile As String = ""
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            kmlFile = dlg.FileName
        Else
            ' Cancelling the file dialog ends the handler before any export.
            Exit Sub
        End If

        GK_GDAL.GdalVector.ShpToKml(mActiveLayer, kmlFile)
    End Sub

    Private Sub SummarizeAnotherLayerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SummarizeAnotherLayerToolStripMenuItem.Click
        ' The dialog opens only when the active layer is a drawing layer. It receives both the
        ' drawing and data-raster lists, so another layer of either kind can be chosen.
        If Not _DestMapControl.GetAccessToDrawing(mActiveLayer) Is Nothing Then
            Dim dlg As New DialogSummarizeLayer
            dlg.SrcGeoLayer = _DestMapControl.GetAccessToDrawing(mActiveLayer)
            dlg.SrcMap = _DestMapControl
            dlg.DrawingList = _DestMapControl.GetDrawingLayerList
            dlg.RasterList = _DestMapControl.GetDataRasterList
            dlg.ShowDialog()
        End If

    End Sub

#Region "Write a Basemap out to a Geotiff and then extract the RGB values to 3 separate grids"

    Private Sub ToolStripMenuItemExTif_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemExTif.Click
        WebMap.SaveBasemap.SaveWebmap(DestMapControl, TreeView1.SelectedNode.Text, ".tif", False)
    End Sub

#Region "Extract Single Basemap Bands to grids"
    Private Sub RGBTifWithVISVIToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RGBTifWithVISVIToolStripMenuItem.Click
        Dim tmpBasemap As GK_RasterLayer
        If DestMapControl.GetAccessToRasterByTag("BasemapLayer") Is Nothing Then
            tmpBasemap = Nothing
            Exit Sub
        Else
            tmpBasemap = DestMapControl.GetAccessToRasterByTag("BasemapLayer")
        End If
        ' A layer tagged "BasemapLayer" must be loaded; without one the handler returns without
        ' exporting.
        Dim tmpTifnm As String = WebMap.SaveBasemap.SaveWebmap(DestMapControl, tmpBasemap.LayerName, ".tif", False)

        ' The saved GeoTIFF is loaded before extraction, since ExtractRasterFromRGBBitmap reads it
        ' by file name.
        DestMapControl.LoadGeoTIF(tmpTifnm)
        ExtractRGBVI(tmpTifnm)

        ' The layer-added event is raised for the GeoTIFF after the index grid has been extracted
        ' and raised.
        DestMapControl.ExtCallToRaiseLayerAddedEvent(tmpTifnm)
    End Sub

    Private Sub RGBTifWithRedBandToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RGBTifWithRedBandToolStripMenuItem.Click
        Dim tmpBasemap As GK_RasterLayer
        If DestMapControl.GetAccessToRasterByTag("BasemapLayer") Is Nothing Then
            tmpBasemap = Nothing
            Exit Sub
        Else
            tmpBasemap = DestMapControl.GetAccessToRasterByTag("BasemapLayer")
        End If
        ' Unlike the VI and NDVI handlers, the red and NIR handlers pass True as the last
        ' SaveWebmap argument.
        Dim tmpTifnm As String = WebMap.SaveBasemap.SaveWebmap(DestMapControl, tmpBasemap.LayerName, ".tif", True)

        DestMapControl.LoadGeoTIF(tmpTifnm)
        Me.ExtractSingleBand(tmpTifnm, Structures.BandID.RED)
    End Sub
    Private Sub NRGTifWithNIRBandToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NRGTifWithNIRBandToolStripMenuItem.Click
        Dim tmpBasemap As GK_RasterLayer
        If DestMapControl.GetAccessToRasterByTag("BasemapLayer") Is Nothing Then
            tmpBasemap = Nothing
            Exit Sub
        Else
            tmpBasemap = DestMapControl.GetAccessToRasterByTag("BasemapLayer")
        End If
        Dim tmpTifnm As String = WebMap.SaveBasemap.SaveWebmap(DestMapControl, tmpBasemap.LayerName, ".tif", True)

        DestMapControl.LoadGeoTIF(tmpTifnm)
        Me.ExtractSingleBand(tmpTifnm, Structures.BandID.NIR)
    End Sub

    Private Sub NRGTifToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NRGTifToolStripMenuItem.Click
        Dim tmpBasemap As GK_RasterLayer
        If DestMapControl.GetAccessToRasterByTag("BasemapLayer") Is Nothing Then
            tmpBasemap = Nothing
            Exit Sub
        Else
            tmpBasemap = DestMapControl.GetAccessToRasterByTag("BasemapLayer")
        End If
        ' Only the GeoTIFF is written here; nothing is loaded or extracted.
        WebMap.SaveBasemap.SaveWebmap(DestMapControl, tmpBasemap.LayerName, ".tif", False)

    End Sub
#End Region
#Region "Extract and Store NDVIR and NDVIG grids as SG6"
    Private Sub NRGTifWiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NRGTifWithNDVIRToolStripMenuItem.Click
        Dim tmpBasemap As GK_RasterLayer
        If DestMapControl.GetAccessToRasterByTag("BasemapLayer") Is Nothing Then
            tmpBasemap = Nothing
            Exit Sub
        Else
            tmpBasemap = DestMapControl.GetAccessToRasterByTag("BasemapLayer")
        End If
        Dim tmpTifnm As String = WebMap.SaveBasemap.SaveWebmap(DestMapControl, tmpBasemap.LayerName, ".tif", False)

        DestMapControl.LoadGeoTIF(tmpTifnm)
        ExtractNDVIR(tmpTifnm)

    End Sub

    Private Sub NRGTifWithGreenNDVIToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NRGTifWithGreenNDVIToolStripMenuItem.Click
        Dim tmpBasemap As GK_RasterLayer
        If DestMapControl.GetAccessToRasterByTag("BasemapLayer") Is Nothing Then
            tmpBasemap = Nothing
            Exit Sub
        Else
            tmpBasemap = DestMapControl.GetAccessToRasterByTag("BasemapLayer")
        End If
        Dim tmpTifnm As String = WebMap.SaveBasemap.SaveWebmap(DestMapControl, tmpBasemap.LayerName, ".tif", False)

        DestMapControl.LoadGeoTIF(tmpTifnm)
        ExtractNDVIG(tmpTifnm)

    End Sub
#End Region

#Region "Image Extraction Routines"
    ''' <summary>
    ''' Extracts one band of a saved basemap GeoTIFF into a Surfer grid under "&lt;field
    ''' folder&gt;\Images". The steps are: extract within the selection, trim at three standard
    ''' deviations, smooth once, then save and activate. A selection must exist; otherwise only a
    ''' message is shown.
    ''' </summary>
    Private Sub ExtractSingleBand(ByVal SrcTif As String, ByVal BandToExtract As Structures.BandID)
        If Not DestMapControl.GetSelectedObjects Is Nothing Then
            Dim tmpParsedString As String = Path.GetFileNameWithoutExtension(SrcTif)
            Dim tmpSplitString As String()
            tmpSplitString = tmpParsedString.Split("_")
            Dim NewFile As String
            Dim tmpName As String
            Dim saveDir As String = DestMapControl.FieldFolder
            saveDir = Path.Combine(saveDir, "Images")
            Dim tmpDir As New DirectoryInfo(saveDir)
            If Not tmpDir.Exists Then
                tmpDir.Create()
            End If

            If Not saveDir.EndsWith("\") Then saveDir &= "\"
            Dim tmpBand As String = BandToExtract.ToString
            ' Names with an underscore keep their first two parts. "Base_123_x" with band RED
            ' gives "Base_123__RED.grd", with a doubled underscore, while "Base" gives
            ' "Base_RED.grd".
            If tmpSplitString.Length > 1 Then
                tmpName = tmpSplitString(0) & "_" & tmpSplitString(1) & "_"
                NewFile = saveDir & tmpName & "_" & tmpBand & ".grd"
            Else
                NewFile = saveDir & tmpParsedString & "_" & tmpBand & ".grd"
            End If

            ' Extraction type and band are set on the map control first, because
            ' ExtractRasterFromRGBBitmap reads them from there.
            DestMapControl.ImageExtractionType = Structures.ImageExtractionType.SINGLEBAND
            DestMapControl.SingleBandToExtract = BandToExtract
            DestMapControl.ExtractRasterFromRGBBitmap(NewFile, SrcTif, DestMapControl.RasterInterpolationMode(SrcTif))
            'Trim 3sd
            TrimMinMaxValAt3SD(NewFile)
            Dim img As GK_RasterLayer = DestMapControl.GetAccessToRaster(NewFile)
            If Not img Is Nothing Then
                img.LowPass5x5()
                ' The smoothed surface is saved over the file it was extracted to.
                DestMapControl.SaveSurfaceAsSurferGrid(NewFile, NewFile)
                ' Unlike the three routines below, this one raises no layer-added event.
                DestMapControl.SetActiveLayer(NewFile, Structures.LayerSource.Surfer6Grid)
            End If
            DestMapControl.DrawMap()
        Else
            MessageBox.Show("No Boundary Selected")
        End If
    End Sub


    ''' <summary>
    ''' Builds an RGB vegetation-index grid from a saved basemap GeoTIFF, following the same steps
    ''' as ExtractSingleBand. It also ensures an "Xtra Images" subfolder exists and raises the
    ''' layer-added event for the new grid.
    ''' </summary>
    Private Sub ExtractRGBVI(ByVal SrcRGBTif As String)

        If Not DestMapControl.GetSelectedObjects Is Nothing Then
            Dim tmpParsedString As String = Path.GetFileNameWithoutExtension(SrcRGBTif)
            Dim tmpSplitString As String()
            tmpSplitString = tmpParsedString.Split("_")
            Dim NewFile As String
            Dim tmpName As String
            Dim saveDir As String = DestMapControl.FieldFolder
            saveDir = Path.Combine(saveDir, "Images")
            Dim tmpDir As New DirectoryInfo(saveDir)
            If Not tmpDir.Exists Then
                tmpDir.Create()
            End If
            Dim tmpDirXtra As New DirectoryInfo(Path.Combine(saveDir, "Xtra Images"))
            If Not tmpDirXtra.Exists Then
                tmpDirXtra.Create()
            End If
            If Not saveDir.EndsWith("\") Then saveDir &= "\"
            ' "Base_123_x" gives "Base_123_RGB_VI.grd", and a name without an underscore gives
            ' "Base_RGB_VI.grd".
            If tmpSplitString.Length > 1 Then
                tmpName = tmpSplitString(0) & "_" & tmpSplitString(1) & "_"
                NewFile = saveDir & tmpName & "RGB_VI.grd"
            Else
                NewFile = saveDir & tmpParsedString & "_RGB_VI.grd"
            End If

            DestMapControl.ImageExtractionType = Structures.ImageExtractionType.VISVI
            DestMapControl.ExtractRasterFromRGBBitmap(NewFile, SrcRGBTif, DestMapControl.RasterInterpolationMode(SrcRGBTif))
            'Trim 3sd
            TrimMinMaxValAt3SD(NewFile)
            Dim img As GK_RasterLayer = DestMapControl.GetAccessToRaster(NewFile)
            ' The RGB index grid is smoothed twice, unlike the single-band and NDVI grids, which
            ' are smoothed once. The extraction leaves no grid when the selection holds no polygon.
            If Not img Is Nothing Then
                img.LowPass5x5()
                img.LowPass5x5()
                DestMapControl.SaveSurfaceAsSurferGrid(NewFile, NewFile)
                DestMapControl.SetActiveLayer(NewFile, Structures.LayerSource.Surfer6Grid)
                DestMapControl.ExtCallToRaiseLayerAddedEvent(NewFile)
            End If
            DestMapControl.DrawMap()
        Else
            MessageBox.Show("No Boundary Selected")
        End If
    End Sub
    ''' <summary>
    ''' Builds the red NDVI grid from a saved GeoTIFF. The steps match ExtractRGBVI, with one
    ''' smoothing pass and a "NDVI_Red" suffix.
    ''' </summary>
    Private Sub ExtractNDVIR(ByVal SrcNRGTif As String)
        If Not DestMapControl.GetSelectedObjects Is Nothing Then
            Dim tmpParsedString As String = Path.GetFileNameWithoutExtension(SrcNRGTif)
            Dim tmpSplitString As String()
            tmpSplitString = tmpParsedString.Split("_")
            Dim NewFile As String
            Dim tmpName As String
            Dim saveDir As String = DestMapControl.FieldFolder
            saveDir = Path.Combine(saveDir, "Images")
            Dim tmpDir As New DirectoryInfo(saveDir)
            If Not tmpDir.Exists Then
                tmpDir.Create()
            End If
            Dim tmpDirXtra As New DirectoryInfo(Path.Combine(saveDir, "Xtra Images"))
            If Not tmpDirXtra.Exists Then
                tmpDirXtra.Create()
            End If
            If Not saveDir.EndsWith("\") Then saveDir &= "\"
            If tmpSplitString.Length > 1 Then
                tmpName = tmpSplitString(0) & "_" & tmpSplitString(1) & "_"
                NewFile = saveDir & tmpName & "NDVI_Red.grd"
            Else
                NewFile = saveDir & tmpParsedString & "_NDVI_Red.grd"
            End If

            ' The extraction type must be set before ExtractRasterFromRGBBitmap, which reads it
            ' from the map control.
            DestMapControl.ImageExtractionType = Structures.ImageExtractionType.NDVIR
            DestMapControl.ExtractRasterFromRGBBitmap(NewFile, SrcNRGTif, DestMapControl.RasterInterpolationMode(SrcNRGTif))
            'Trim 3sd
            TrimMinMaxValAt3SD(NewFile)
            Dim img As GK_RasterLayer = DestMapControl.GetAccessToRaster(NewFile)
            If Not img Is Nothing Then
                img.LowPass5x5()
                DestMapControl.SaveSurfaceAsSurferGrid(NewFile, NewFile)
                DestMapControl.SetActiveLayer(NewFile, Structures.LayerSource.Surfer6Grid)
                DestMapControl.ExtCallToRaiseLayerAddedEvent(NewFile)

            End If
            DestMapControl.DrawMap()
        Else
            MessageBox.Show("No Boundary Selected")
        End If
    End Sub

    ''' <summary>
    ''' Builds the green NDVI grid the same way as ExtractNDVIR, using the NDVIG extraction type and
    ''' a "NDVI_Green" suffix.
    ''' </summary>
    Private Sub ExtractNDVIG(ByVal SrcNRGTif As String)
        If Not DestMapControl.GetSelectedObjects Is Nothing Then

            Dim tmpParsedString As String = Path.GetFileNameWithoutExtension(SrcNRGTif)
            Dim tmpSplitString As String()
            tmpSplitString = tmpParsedString.Split("_")
            Dim NewFile As String
            Dim tmpName As String
            Dim saveDir As String = DestMapControl.FieldFolder
            saveDir = Path.Combine(saveDir, "Images")
            Dim tmpDir As New DirectoryInfo(saveDir)
            If Not tmpDir.Exists Then
                tmpDir.Create()
            End If
            Dim tmpDirXtra As New DirectoryInfo(Path.Combine(saveDir, "Xtra Images"))
            If Not tmpDirXtra.Exists Then
                tmpDirXtra.Create()
            End If
            If Not saveDir.EndsWith("\") Then saveDir &= "\"
            If tmpSplitString.Length > 1 Then
                tmpName = tmpSplitString(0) & "_" & tmpSplitString(1) & "_"
                NewFile = saveDir & tmpName & "NDVI_Green.grd"
            Else
                NewFile = saveDir & tmpParsedString & "_NDVI_Green.grd"
            End If

            DestMapControl.ImageExtractionType = Structures.ImageExtractionType.NDVIG
            DestMapControl.ExtractRasterFromRGBBitmap(NewFile, SrcNRGTif, DestMapControl.RasterInterpolationMode(SrcNRGTif))
            'Trim 3sd
            TrimMinMaxValAt3SD(NewFile)
            Dim img As GK_RasterLayer = DestMapControl.GetAccessToRaster(NewFile)
            If Not img Is Nothing Then
                img.LowPass5x5()
                DestMapControl.SaveSurfaceAsSurferGrid(NewFile, NewFile)
                DestMapControl.SetActiveLayer(NewFile, Structures.LayerSource.Surfer6Grid)
                DestMapControl.ExtCallToRaiseLayerAddedEvent(NewFile)
            End If
            DestMapControl.DrawMap()
        Else
            MessageBox.Show("No Boundary Selected")
        End If
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Opens Grower.docx in the grower folder with its default program, first creating it through
    ''' OpenWordDoc if it does not exist. The title takes the second-to-last split element, which is
    ''' the grower folder's name when the path ends in "\".
    ''' </summary>
    Private Sub ToolStripMenuGrowerDoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuGrowerDoc.Click
        Dim tmpFile As String = Path.Combine(mGrowerFolder, "Grower.docx")
        Dim fiDoc As New FileInfo(tmpFile)
        If fiDoc.Exists = False Then
            Dim tmpName = mGrowerFolder.Split("\")
            OpenWordDoc(tmpFile, "Grower Level Documentation for " & tmpName(tmpName.Count - 2))
        End If
        System.Diagnostics.Process.Start(tmpFile)
    End Sub

    ''' <summary>
    ''' Opens or first creates Farm.docx the same way. With "C:\Data\Smith\North\", the split has 5
    ''' elements, and indexes 2 and 3 give the title suffix "Smith-North".
    ''' </summary>
    Private Sub ToolStripMenuIFarmDoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuIFarmDoc.Click
        Dim tmpFile As String = Path.Combine(mFarmFolder, "Farm.docx")
        Dim fiDoc As New FileInfo(tmpFile)
        If fiDoc.Exists = False Then
            Dim tmpName = mFarmFolder.Split("\")
            OpenWordDoc(tmpFile, "Farm Level Documentation for " & tmpName(tmpName.Count - 3) & "-" & tmpName(tmpName.Count - 2))
        End If
        ' Here the path is wrapped in quotes before being passed to Process.Start, unlike in the
        ' grower handler.
        System.Diagnostics.Process.Start("""" & tmpFile & """")
    End Sub

End Class
