' Toolbar button and menu handlers that act on the layer named by mActiveLayer, mostly by passing
' it to mDestMapControl and then calling DrawMap to repaint. Most rasters are reached through
' GetAccessToRaster, and many handlers skip their work when it returns Nothing. Save As picks a
' file format from whichever tool strip is visible and from the layer's source or extension.
' Several handlers temporarily change a map-control setting and then restore it afterwards. Option
' Compare Text makes every string = and string Select Case in this file case-insensitive, so
' extension checks such as ".COL_TAB" also match lower-case files.
Option Compare Text

Imports System.IO

Partial Public Class ucLayerToolBar
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Each visible tool strip (drawing, surface, RGB image, WMS) is tested with its own If rather
    ''' than ElseIf, so if more than one is visible, each of their saves runs in turn during one
    ''' click.
    ''' </summary>
    Private Sub tsbSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSaveAs.Click
        If tsDrawing.Visible Then
            Dim sPath As String = ""
            Dim eLayerSource As Structures.LayerSource
            ' GetLayerInfo fills sPath and eLayerSource through its ByRef arguments, and the
            ' Select Case below branches on the returned source type.
            mDestMapControl.GetLayerInfo(mActiveLayer, sPath, eLayerSource)
            Select Case eLayerSource
                ' Shapefile and the two log sources can only be written back out as a shapefile,
                ' so their dialog offers just the .shp filter.
                Case Structures.LayerSource.SHPFile, Structures.LayerSource.GKT_LOG, Structures.LayerSource.PFR_LOG
                    Dim sSavePath As String = ""
                    Dim dlgSaveFileDest As New SaveFileDialog
                    dlgSaveFileDest.Filter = "SHP files (*.shp)|*.shp"
                    dlgSaveFileDest.AddExtension = True
                    ' Path.GetDirectoryName gives "" for a bare layer name and Nothing for a root
                    ' path, and VB treats Nothing = "" as True, so both cases fall back to the
                    ' field folder.
                    dlgSaveFileDest.InitialDirectory = Path.GetDirectoryName(mActiveLayer)
                    If dlgSaveFileDest.InitialDirectory = "" Then
                        dlgSaveFileDest.InitialDirectory = DestMapControl.FieldFolder
                    End If
                    ' The layer's own name, without its extension, is offered as the default, so
                    ' accepting the dialog unchanged overwrites the original after the overwrite
                    ' prompt.
                    dlgSaveFileDest.FileName() = Path.GetFileNameWithoutExtension(mActiveLayer)
                    dlgSaveFileDest.OverwritePrompt = True
                    If dlgSaveFileDest.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        sSavePath = dlgSaveFileDest.FileName
                        mDestMapControl.SaveLayerAsSHP(mActiveLayer, sSavePath, False, False)
                    End If
                ' Table-type sources can be exported as shapefile, CSV or DBF; the extension the
                ' user ends up with decides the writer, not the source type.
                Case Structures.LayerSource.CSVFile
                    Dim sSavePath As String = ""
                    Dim dlgSaveFileDest As New SaveFileDialog
                    dlgSaveFileDest.Filter = "SHP File|*.shp|Comma Seperated Vals|*.csv|DBaseIV Files|*.dbf"
                    ' FilterIndex is 1-based, so 2 preselects the "Comma Seperated Vals" entry;
                    ' for example, saving "plots" with that filter and AddExtension on yields
                    ' "plots.csv".
                    If eLayerSource = Structures.LayerSource.CSVFile Then dlgSaveFileDest.FilterIndex = 2
                    dlgSaveFileDest.AddExtension = True
                    dlgSaveFileDest.InitialDirectory = Path.GetDirectoryName(mActiveLayer)
                    If dlgSaveFileDest.InitialDirectory = "" Then
                        dlgSaveFileDest.InitialDirectory = DestMapControl.FieldFolder
                    End If
                    dlgSaveFileDest.FileName() = Path.GetFileNameWithoutExtension(mActiveLayer)
                    dlgSaveFileDest.OverwritePrompt = True
                    Dim res As DialogResult = dlgSaveFileDest.ShowDialog()
                    sSavePath = dlgSaveFileDest.FileName
                    If res = Windows.Forms.DialogResult.OK Then
                        ' ToUpper plus Option Compare Text means ".Csv" and ".csv" both reach the
                        ' CSV writer. A name whose extension matches none of the three cases saves
                        ' nothing.
                        Select Case Path.GetExtension(sSavePath).ToUpper
                            Case ".SHP"
                                mDestMapControl.SaveLayerAsSHP(mActiveLayer, sSavePath, False, False)
                            Case ".CSV"
                                mDestMapControl.SaveLayerToCSV(mActiveLayer, sSavePath)
                            Case ".DBF"
                                mDestMapControl.SaveLayerToDBF(mActiveLayer, sSavePath)
                        End Select
                    End If

                ' Handled like the CSV branch, with CSV also preselected, but this branch also
                ' repoints the active layer at the new file after a successful save.
                Case Structures.LayerSource.DBFFile
                    Dim sSavePath As String = ""
                    Dim dlgSaveFileDest As New SaveFileDialog
                    dlgSaveFileDest.Filter = "SHP File|*.shp|Comma Seperated Vals|*.csv|DBaseIV Files|*.dbf"
                    dlgSaveFileDest.FilterIndex = 2
                    dlgSaveFileDest.AddExtension = True
                    dlgSaveFileDest.InitialDirectory = Path.GetDirectoryName(mActiveLayer)
                    If dlgSaveFileDest.InitialDirectory = "" Then
                        dlgSaveFileDest.InitialDirectory = DestMapControl.FieldFolder
                    End If
                    dlgSaveFileDest.FileName() = Path.GetFileNameWithoutExtension(mActiveLayer)

                    dlgSaveFileDest.OverwritePrompt = True
                    Dim res As DialogResult = dlgSaveFileDest.ShowDialog()
                    sSavePath = dlgSaveFileDest.FileName
                    If res = Windows.Forms.DialogResult.OK Then
                        Select Case Path.GetExtension(sSavePath).ToUpper
                            Case ".SHP"
                                mDestMapControl.SaveLayerAsSHP(mActiveLayer, sSavePath, False, False)
                            Case ".CSV"
                                mDestMapControl.SaveLayerToCSV(mActiveLayer, sSavePath)
                            Case ".DBF"
                                mDestMapControl.SaveLayerToDBF(mActiveLayer, sSavePath)
                        End Select
                    End If
                    ' Only the DBF branch updates mActiveLayer, so later toolbar actions act on
                    ' the newly written file. The other branches keep the original path as the
                    ' active layer.
                    If res = Windows.Forms.DialogResult.OK Then mActiveLayer = sSavePath
            End Select

        End If

        ' Surface layers are written as grid or image files. The current extension of the layer
        ' only decides which filter is preselected, and the user can still pick another one.
        If tsSurface.Visible Then
            Dim sSavePath As String = ""
            Dim dlgSaveFileDest As New SaveFileDialog
            dlgSaveFileDest.Filter = "Surfer 6 GRD files (*.grd)|*.grd|Windows BMP files (*.bmp)|*.bmp|Tif Files (*.tif)|*.tif|JPG Files (*.jpg)|*.jpg"
            dlgSaveFileDest.AddExtension = True
            dlgSaveFileDest.InitialDirectory = Path.GetDirectoryName(mActiveLayer)
            If dlgSaveFileDest.InitialDirectory = "" Then
                dlgSaveFileDest.InitialDirectory = DestMapControl.FieldFolder
            End If
            dlgSaveFileDest.FileName() = Path.GetFileNameWithoutExtension(mActiveLayer)
            dlgSaveFileDest.OverwritePrompt = True
            ' ToUpper together with text comparison lets ".grd", ".Grd" and ".GRD" all select the
            ' grid filter.
            Dim sExt As String = Path.GetExtension(mActiveLayer).ToUpper
            Dim res As DialogResult
            ' ASCII grids have no matching filter entry, so they default to the grid filter at
            ' index 1. Any other extension shows no dialog at all, leaving res at its default
            ' value, DialogResult.None, so nothing is saved.
            If sExt = ".GRD" OrElse sExt = ".ASC" Then
                With dlgSaveFileDest
                    .DefaultExt = ".grd"
                    .AddExtension = True
                    .FilterIndex = 1
                    res = .ShowDialog()
                    If res = Windows.Forms.DialogResult.OK Then
                        sSavePath = dlgSaveFileDest.FileName
                    End If
                End With
            ElseIf sExt = ".BMP" Then
                With dlgSaveFileDest
                    .DefaultExt = ".bmp"
                    .AddExtension = True
                    .FilterIndex = 2
                    res = .ShowDialog()
                    If res = Windows.Forms.DialogResult.OK Then
                        sSavePath = dlgSaveFileDest.FileName
                    End If
                End With
            ElseIf sExt = ".TIF" Then
                With dlgSaveFileDest
                    .DefaultExt = ".tif"
                    .AddExtension = True
                    .FilterIndex = 3
                    res = .ShowDialog()
                    If res = Windows.Forms.DialogResult.OK Then
                        sSavePath = dlgSaveFileDest.FileName
                    End If
                End With
            ElseIf sExt = ".JPG" Then
                With dlgSaveFileDest
                    .DefaultExt = ".jpg"
                    .AddExtension = True
                    .FilterIndex = 4
                    res = .ShowDialog()
                    If res = Windows.Forms.DialogResult.OK Then
                        sSavePath = dlgSaveFileDest.FileName
                    End If
                End With
            End If

            ' The writer is chosen from the extension of the path the user accepted, which may
            ' differ from the preselected filter; for example, a .grd layer saved as "x.bmp" goes
            ' through SaveSurfaceAsBMP.
            If res = Windows.Forms.DialogResult.OK Then
                Select Case Path.GetExtension(sSavePath).ToUpper
                    Case ".BMP"
                        Dim TempRaster As GK_RasterLayer = DestMapControl.GetAccessToRaster(mActiveLayer)
                        If Not (TempRaster Is Nothing) Then
                            mDestMapControl.SaveSurfaceAsBMP(mActiveLayer, sSavePath)
                            ' After saving, the in-memory raster is renamed to the new path so
                            ' later saves and lookups refer to the written file rather than the
                            ' old one.
                            TempRaster.LayerName = sSavePath
                        End If
                    Case ".GRD"
                        Dim TempRaster As GK_RasterLayer = DestMapControl.GetAccessToRaster(mActiveLayer)
                        If Not (TempRaster Is Nothing) Then
                            mDestMapControl.SaveSurfaceAsSurferGrid(mActiveLayer, sSavePath)
                            TempRaster.LayerName = sSavePath
                        End If
                    Case ".TIF"
                        Dim TempRaster As GK_RasterLayer = DestMapControl.GetAccessToRaster(mActiveLayer)
                        If Not (TempRaster Is Nothing) Then

                            ' The integer argument is 32600 plus mUTMZone; for example, zone 15
                            ' gives 32615. The active layer's name is passed as the last argument.
                            mDestMapControl.SaveSurfaceAsGeoTiff(mActiveLayer, sSavePath, True, 32600 + mUTMZone, mActiveLayer)
                            TempRaster.LayerName = sSavePath
                        End If
                    Case ".JPG"
                        Dim TempRaster As GK_RasterLayer = DestMapControl.GetAccessToRaster(mActiveLayer)
                        If Not (TempRaster Is Nothing) Then
                            mDestMapControl.SaveImageAsJPG(mActiveLayer, sSavePath, Nothing, Nothing)
                            TempRaster.LayerName = sSavePath
                        End If
                End Select
            End If

        End If

        ' RGB images are saved back to their own file under their current LayerName, and only when
        ' their source is a multi-band TIFF; other RGB sources are left unsaved.
        If tsRGBImage.Visible Then
            Dim TempRaster As GK_RasterLayer = DestMapControl.GetAccessToRaster(mActiveLayer)
            If (TempRaster.RasterSource = Structures.LayerSource.MB_TIFFile) Then
                TempRaster.SaveBitmapChangesToFile(TempRaster.LayerName, Structures.LayerSource.MB_TIFFile)
            End If
        End If

        ' The basemap layer is found by its "BasemapLayer" tag rather than by the active layer,
        ' and is saved as a .tif when present.
        If tsWMS.Visible Then
            Dim BasemapLayer As GK_RasterLayer = If(DestMapControl.GetAccessToRasterByTag("BasemapLayer") Is Nothing, Nothing, DestMapControl.GetAccessToRasterByTag("BasemapLayer"))
            If BasemapLayer IsNot Nothing Then WebMap.SaveBasemap.SaveWebmap(DestMapControl, BasemapLayer.LayerName, ".tif", False)
        End If

    End Sub

    ''' <summary>
    ''' Toggles visibility of the active layer: a visible layer is hidden and gets the closed-eye
    ''' icon, a hidden one is shown with the open-eye icon, and each change redraws the map.
    ''' </summary>
    Private Sub tsbLayerVis_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbLayerVis.Click
        Dim bVisible As Boolean = True
        Dim bState As Boolean = mDestMapControl.IsLayerSetToVisible(mActiveLayer)
        If bState = True Then
            If bState = bVisible Then
                Me.tsbLayerVis.Image = My.Resources.EyeVisFalse
                mDestMapControl.SetObjectVisible(mActiveLayer, False)
                mDestMapControl.DrawMap()
            End If
        Else
            Me.tsbLayerVis.Image = My.Resources.EyeVisTrue
            mDestMapControl.SetObjectVisible(mActiveLayer, True)
            mDestMapControl.DrawMap()
        End If
    End Sub

    Private Sub tsbDrawStyle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDrawStyle.Click
        mDestMapControl.UI_ChangeDrawLayAppearance(CommonFunctions.mActiveLayer)
    End Sub

    Private Sub tsbThemeDraw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbThemeDraw.Click
        mDestMapControl.UI_SetDrawingColorByValues(CommonFunctions.mActiveLayer)
        mDestMapControl.DrawMap()
    End Sub

    ''' <summary>
    ''' The button's Checked state, already toggled by the click, is passed straight through as the
    ''' on/off flag for vertex editing.
    ''' </summary>
    Private Sub tsbVertEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbVertEdit.Click
        If Me.tsbVertEdit.Checked Then
            mDestMapControl.SelectDrawingObjectForEdit(True)
        Else
            mDestMapControl.SelectDrawingObjectForEdit(False)
        End If
    End Sub

    Private Sub tsbDrawLabelSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDrawLabelSettings.Click
        mDestMapControl.UI_ChangeLabelAppearance(CommonFunctions.mActiveLayer)
    End Sub

    ''' <summary>
    ''' Clearing SetFindDrawing before setting bDrawing switches the map control from picking
    ''' existing objects to drawing a new one.
    ''' </summary>
    Private Sub tsbDrawObject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDrawObject.Click
        mDestMapControl.SetFindDrawing = False
        mDestMapControl.bDrawing = True
    End Sub

    ''' <summary>
    ''' Type and circle mode are set before bDrawing is enabled, so the new drawing session starts
    ''' as a circular polygon.
    ''' </summary>
    Private Sub tsbDrawCircle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDrawCircle.Click
        mDestMapControl.SetFindDrawing = False
        mDestMapControl.DrawingType = Structures.DrawObjectType.Polygon
        mDestMapControl.DrawCircle = True
        mDestMapControl.bDrawing = True
    End Sub

    Private Sub tsbShowTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbShowTable.Click
        mDestMapControl.UI_ShowLinkedTable(CommonFunctions.mActiveLayer)
    End Sub

    Private Sub tsbDeleteSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDeleteSelected.Click
        mDestMapControl.DeleteSelectedObjects()
    End Sub

    Private Sub tsbSurfThematicColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSurfThematicColor.Click
        mDestMapControl.UI_SetRasterColorByValues(mActiveLayer)
        mDestMapControl.DrawMap()
    End Sub

    Private Sub tsbThreshold_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbThreshold.Click
        mDestMapControl.UIApplyThreshold(CommonFunctions.mActiveLayer)
    End Sub

    Private Sub tsbProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbProperties.Click
        mDestMapControl.SetRasterAttributes(CommonFunctions.mActiveLayer)
    End Sub

    Private Sub tsbReplacePixels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbReplacePixels.Click
        mDestMapControl.UpdateSurfacePixelsUnderSelectedPolys(CommonFunctions.mActiveLayer)
    End Sub

    Private Sub tsbIntraLayerMath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbIntraLayerMath.Click
        mDestMapControl.UI_PerformMathOperationToRaster(CommonFunctions.mActiveLayer)
        mDestMapControl.DrawMap()
    End Sub

    Private Sub JustThisLayerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles JustThisLayerToolStripMenuItem.Click
        mDestMapControl.CropDataRasterToSelectedPolys(CommonFunctions.mActiveLayer)
    End Sub

    ''' <summary>
    ''' Crops every visible data raster to the selected polygons, then saves each one over its own
    ''' file when it is a BMP, GRD or TIF. Rasters with other extensions are cropped only in memory.
    ''' </summary>
    Private Sub AllVisibleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllVisibleToolStripMenuItem.Click
        Dim sRasterNames As List(Of String) = mDestMapControl.GetDataRasterList()
        For Each rastLayer As String In sRasterNames
            ' Hidden rasters are skipped entirely, so they are neither cropped nor saved.
            If Not mDestMapControl.GetAccessToRaster(rastLayer).Visible Then Continue For
            mDestMapControl.CropDataRasterToSelectedPolys(rastLayer)
            Dim ext As String = Path.GetExtension(rastLayer).ToUpper
            If ext = ".BMP" Then
                If Not (DestMapControl.GetAccessToRaster(rastLayer) Is Nothing) Then
                    mDestMapControl.SaveSurfaceAsBMP(rastLayer, rastLayer)
                End If
            ElseIf ext = ".GRD" Then
                If Not (DestMapControl.GetAccessToRaster(rastLayer) Is Nothing) Then
                    mDestMapControl.SaveSurfaceAsSurferGrid(rastLayer, rastLayer)
                End If
            ElseIf ext = ".TIF" Then
                If Not (DestMapControl.GetAccessToRaster(rastLayer) Is Nothing) Then

                    mDestMapControl.SaveSurfaceAsGeoTiff(rastLayer, 8, True, 32600 + mUTMZone, rastLayer)
                End If
            End If

        Next

    End Sub

    Private Sub tsbArrangeLayers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbArrangeLayers.Click
        mDestMapControl.ChangeBandOrder(CommonFunctions.mActiveLayer)
    End Sub

    ''' <summary>
    ''' The equalized raster is followed by an UpdateWorldFile call with 0 and True, in the same way
    ''' the brightness handlers below report their change.
    ''' </summary>
    Private Sub tsbImageEqualize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbImageEqualize.Click
        mDestMapControl.RasterEqualize(CommonFunctions.mActiveLayer)
        mDestMapControl.UpdateWorldFile(CommonFunctions.mActiveLayer, 0, True)
    End Sub

    ''' <summary>
    ''' Sets the red, green and blue scale terms (Matrix00, Matrix11, Matrix22) of the layer's
    ''' ColorMatrix back to 1, removing any brighten or darken steps applied before.
    ''' </summary>
    Private Sub tsbResetColorBalance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbResetColorBalance.Click
        ' The map control's default indexed property, keyed by layer name, gets and sets the
        ' layer's ColorMatrix; the matrix is written back below even when it was Nothing.
        Dim ThisColorMatrix As Imaging.ColorMatrix = mDestMapControl(CommonFunctions.mActiveLayer)
        If Not ThisColorMatrix Is Nothing Then
            ThisColorMatrix.Matrix00 = 1
            ThisColorMatrix.Matrix11 = 1
            ThisColorMatrix.Matrix22 = 1
        End If
        mDestMapControl(CommonFunctions.mActiveLayer) = ThisColorMatrix
        mDestMapControl.UpdateWorldFile(CommonFunctions.mActiveLayer, 1000, False)
        mDestMapControl.DrawMap()
    End Sub

    ''' <summary>
    ''' Each click lowers the three color scale terms by 0.2, so one click from the neutral 1.0
    ''' gives 0.8 and two clicks give 0.6. The same -0.2 is passed to UpdateWorldFile.
    ''' </summary>
    Private Sub tsbDarken_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDarken.Click
        Dim ThisColorMatrix As Imaging.ColorMatrix = mDestMapControl(CommonFunctions.mActiveLayer)
        If Not ThisColorMatrix Is Nothing Then
            ThisColorMatrix.Matrix00 -= 0.2
            ThisColorMatrix.Matrix11 -= 0.2
            ThisColorMatrix.Matrix22 -= 0.2

        End If
        mDestMapControl(CommonFunctions.mActiveLayer) = ThisColorMatrix
        mDestMapControl.UpdateWorldFile(CommonFunctions.mActiveLayer, -0.2, False)
        mDestMapControl.DrawMap()
    End Sub

    ''' <summary>
    ''' The inverse of darken: each click adds 0.2 to the red, green and blue scales (1.0 becomes
    ''' 1.2), redraws, and passes 0.2 to UpdateWorldFile.
    ''' </summary>
    Private Sub tsbBrighten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbBrighten.Click
        Dim ThisColorMatrix As Imaging.ColorMatrix = mDestMapControl(CommonFunctions.mActiveLayer)
        If Not ThisColorMatrix Is Nothing Then
            ThisColorMatrix.Matrix00 += 0.2
            ThisColorMatrix.Matrix11 += 0.2
            ThisColorMatrix.Matrix22 += 0.2
        End If

        mDestMapControl(CommonFunctions.mActiveLayer) = ThisColorMatrix
        mDestMapControl.UpdateWorldFile(CommonFunctions.mActiveLayer, 0.2, False)
        mDestMapControl.DrawMap()
    End Sub

    'Extract a grid from image colors to bring out vegetative characteristics.
    Private Sub tsbAutoZone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbAutoZone.Click
        ' Builds the output grid name from the active image's name and extracts the zone grid for
        ' the area currently on screen.
        Dim ext As New Extents
        Dim SamplePrefix As String
        Dim sLayerName As String = Path.GetFileNameWithoutExtension(mActiveLayer)
        Dim sLayerParts() As String
        ' The prefix keeps the first two underscore-separated parts; for example, "North_Plot_A"
        ' gives "North_Plot_", while a name with no underscore such as "Block7" gives "Block7_".
        sLayerParts = sLayerName.Split("_"c)
        If sLayerParts.Length > 1 Then
            SamplePrefix = sLayerParts(0) & "_" & sLayerParts(1) & "_"
        Else
            SamplePrefix = sLayerName & "_"
        End If
        ' FieldFolder is concatenated directly with the file name, so it must end with a path
        ' separator for the grid to land inside that folder.
        Dim layerName As String = mDestMapControl.FieldFolder & SamplePrefix & "AutoZone.grd"
        'Extract the auto zone layer.
        mDestMapControl.ImageExtractionType = Structures.ImageExtractionType.AUTOZONE
        ' The extents are the visible map window; Y decreases downward, so a top of 500 with a
        ' height of 200 gives a lower-right Y of 300.
        ext.UpperLeftX = mDestMapControl.ScaleLeft
        ext.UpperLeftY = mDestMapControl.ScaleTop
        ext.LowerRightX = mDestMapControl.ScaleLeft + mDestMapControl.ScaleWidth
        ext.LowerRightY = mDestMapControl.ScaleTop - mDestMapControl.ScaleHeight
        mDestMapControl.ExtractAutoZoneFromRGBBitmap(layerName, mActiveLayer, ext, 3, 5, Structures.VegIndexSelection.NDVIRed)
        ' Extreme values are trimmed before the grid is written, so the saved file holds the
        ' trimmed data.
        TrimMinMaxValAt3SD(layerName)
        mDestMapControl.SaveSurfaceAsSurferGrid(layerName, layerName)
        mDestMapControl.DrawMap()
    End Sub

    ''' <summary>
    ''' The dialog receives both the map control and the raster layer before it opens; the raster
    ''' may be Nothing if the active layer is not a raster.
    ''' </summary>
    Private Sub tsbRGBProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbRGBProperties.Click
        Dim TempRasterLayer As RalbeFen.GK_RasterLayer = mDestMapControl.GetAccessToRaster(CommonFunctions.mActiveLayer)
        Dim dlgImgAttributes As New DialogImageAttributes
        dlgImgAttributes.BoundMap = mDestMapControl
        dlgImgAttributes.RasterLayer = TempRasterLayer
        dlgImgAttributes.ShowDialog()

    End Sub

    ''' <summary>
    ''' Keeps the control 31 pixels, scaled by DPI, taller than its flow panel.
    ''' </summary>
    Private Sub ucLayerToolBar_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim DpiX As Single
        Using g As System.Drawing.Graphics = CreateGraphics()
            DpiX = g.DpiX
        End Using
        Dim controlHeight As Integer
        ' At 144 DPI the extra space is 31 × 1.5 = 46.5, so a 60-pixel panel gives 106.5. CType
        ' then rounds half to even, giving 106.
        controlHeight = CType(Me.FlowLayoutPanel1.Height + ((31) * (DpiX / 96)), Integer)
        Me.Height = controlHeight
    End Sub

    ''' <summary>
    ''' Runs after every map redraw, refreshing the layer box for the active layer's source type and
    ''' updating the label with the current layer info.
    ''' </summary>
    Private Sub mDestMapControl_MapRedrawn(ByVal TopMostVisibleDataRaster As String, ByVal TopMostVisibleMultiBandRaster As String) Handles mDestMapControl.MapRedrawn
        Dim sPath As String = ""
        Dim eLayerSource As Structures.LayerSource
        mDestMapControl.GetLayerInfo(mDestMapControl.ActiveLayer, sPath, eLayerSource)
        UpdateLayerBox(eLayerSource)
        tsActiveLayerLabel.Text = mDestMapControl.CurrentLayerInfo
    End Sub

    ''' <summary>
    ''' The two "Fill" items run the low-pass filters on the grid data with both flags set, while
    ''' the two plain low-pass items below call the parameterless versions.
    ''' </summary>
    Private Sub X3FillToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X3FillToolStripMenuItem.Click
        Dim tempRaster As GK_RasterLayer = mDestMapControl.GetAccessToRaster(CommonFunctions.mActiveLayer)
        If Not tempRaster Is Nothing Then
            tempRaster.LowPass3x3OnGridData(True, True)
            mDestMapControl.DrawMap()
        End If
    End Sub

    Private Sub X5FillToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X5FillToolStripMenuItem.Click
        Dim tempRaster As GK_RasterLayer = mDestMapControl.GetAccessToRaster(CommonFunctions.mActiveLayer)
        If Not tempRaster Is Nothing Then
            tempRaster.LowPass5x5OnGridData(True, True)
            mDestMapControl.DrawMap()
        End If
    End Sub

    Private Sub X3LowPassToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X3LowPassToolStripMenuItem.Click
        Dim tempRaster As GK_RasterLayer = mDestMapControl.GetAccessToRaster(CommonFunctions.mActiveLayer)
        If Not tempRaster Is Nothing Then
            tempRaster.LowPass3x3()
            mDestMapControl.DrawMap()
        End If
    End Sub

    Private Sub X5LowPassToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X5LowPassToolStripMenuItem.Click
        Dim tempRaster As GK_RasterLayer = mDestMapControl.GetAccessToRaster(CommonFunctions.mActiveLayer)
        If Not tempRaster Is Nothing Then
            tempRaster.LowPass5x5()
            mDestMapControl.DrawMap()
        End If
    End Sub


    ''' <summary>
    ''' The dialog is given the active layer and the map control before it is shown modally and on
    ''' top.
    ''' </summary>
    Private Sub tsbColumnMath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbColumnMath.Click
        Dim dlg As New DialogColumnMath
        dlg.TopMost = True
        dlg.InitForm(mActiveLayer, mDestMapControl)
        dlg.ShowDialog()
    End Sub

    ''' <summary>
    ''' Flips the raster's values end to end: each value v becomes -v + (max + min). With min 2 and
    ''' max 10, 2 becomes 10 and 10 becomes 2, so the range stays the same but is reversed.
    ''' </summary>
    Private Sub btnInvertAndMakePositive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInvertAndMakePositive.Click
        Dim TempLayer As GK_RasterLayer = mDestMapControl.GetAccessToRaster(CommonFunctions.mActiveLayer)
        If (Not TempLayer Is Nothing) AndAlso (Not TempLayer Is Nothing) Then
            ' Min and max are read before the first operation because multiplying by -1 changes
            ' them, and the offset needs the original pair.
            Dim lowVal As Single = CType(TempLayer.MinValue, Single)
            Dim highVal As Single = CType(TempLayer.MaxValue, Single)
            TempLayer.PerformMathOperationOnLayer(Structures.MathOperator.Multiply, -1)
            TempLayer.PerformMathOperationOnLayer(Structures.MathOperator.Add, highVal + lowVal)
            ' IsDirty marks the raster as changed in memory; it is not saved here.
            TempLayer.IsDirty = True
        End If
        mDestMapControl.DrawMap()
    End Sub

    ''' <summary>
    ''' Removes null border areas and, for GRD and BMP layers only, saves the result over the
    ''' layer's own file; other types stay changed only in memory, and a message tells the user so.
    ''' </summary>
    Private Sub tsbCropNulls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbCropNulls.Click
        Dim tempRaster As GK_RasterLayer = mDestMapControl.GetAccessToRaster(mActiveLayer)
        If Not tempRaster Is Nothing Then
            tempRaster.CropNullAreas()
        Else
            Exit Sub
        End If
        Dim ext As String = Path.GetExtension(tempRaster.LayerName).ToUpper
        If ext = ".GRD" Then
            mDestMapControl.SaveSurfaceAsSurferGrid(tempRaster.LayerName, tempRaster.LayerName)
        ElseIf ext = ".BMP" Then
            mDestMapControl.SaveSurfaceAsBMP(tempRaster.LayerName, tempRaster.LayerName)
        Else
            MessageBox.Show("Layer Not Saved Automatically")
        End If
    End Sub

    ''' <summary>
    ''' Each border-effect item temporarily sets the buffer distance (10, 20, 30, 45, 60 or 75) and
    ''' buffers the active raster against the boundary.
    ''' </summary>
    Private Sub mnuBordEff10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBordEff10.Click
        Dim oldBoundaryDistance As Integer
        ' The previous distance is kept so it can be put back after the buffer, leaving the map
        ' control's setting as it was for other operations.
        oldBoundaryDistance = CType(mDestMapControl.BoundaryBufferDistance, Integer)
        mDestMapControl.BoundaryBufferDistance = 10
        Dim tempRaster As GK_RasterLayer = mDestMapControl.GetAccessToRaster(CommonFunctions.mActiveLayer)
        mDestMapControl.RasterBufferWithBoundary(tempRaster, Nothing)
        mDestMapControl.DrawMap()
        ' Restoring the distance comes after DrawMap, so the redraw still runs with the temporary
        ' value.
        mDestMapControl.BoundaryBufferDistance = oldBoundaryDistance
    End Sub

    Private Sub mnuBordEff20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBordEff20.Click
        Dim oldBoundaryDistance As Integer
        oldBoundaryDistance = CType(mDestMapControl.BoundaryBufferDistance, Integer)
        mDestMapControl.BoundaryBufferDistance = 20
        Dim tempRaster As GK_RasterLayer = mDestMapControl.GetAccessToRaster(CommonFunctions.mActiveLayer)
        mDestMapControl.RasterBufferWithBoundary(tempRaster, Nothing)
        mDestMapControl.DrawMap()
        mDestMapControl.BoundaryBufferDistance = oldBoundaryDistance
    End Sub

    Private Sub mnuBordEff30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBordEff30.Click
        Dim oldBoundaryDistance As Integer
        oldBoundaryDistance = CType(mDestMapControl.BoundaryBufferDistance, Integer)
        mDestMapControl.BoundaryBufferDistance = 30
        Dim tempRaster As GK_RasterLayer = mDestMapControl.GetAccessToRaster(CommonFunctions.mActiveLayer)
        mDestMapControl.RasterBufferWithBoundary(tempRaster, Nothing)
        mDestMapControl.DrawMap()
        mDestMapControl.BoundaryBufferDistance = oldBoundaryDistance
    End Sub

    Private Sub mnuBordEff45_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBordEff45.Click
        Dim oldBoundaryDistance As Integer
        oldBoundaryDistance = CType(mDestMapControl.BoundaryBufferDistance, Integer)
        mDestMapControl.BoundaryBufferDistance = 45
        Dim tempRaster As GK_RasterLayer = mDestMapControl.GetAccessToRaster(CommonFunctions.mActiveLayer)
        mDestMapControl.RasterBufferWithBoundary(tempRaster, Nothing)
        mDestMapControl.DrawMap()
        mDestMapControl.BoundaryBufferDistance = oldBoundaryDistance
    End Sub

    Private Sub mnuBordEff60_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBordEff60.Click
        Dim oldBoundaryDistance As Integer
        oldBoundaryDistance = CType(mDestMapControl.BoundaryBufferDistance, Integer)
        mDestMapControl.BoundaryBufferDistance = 60
        Dim tempRaster As GK_RasterLayer = mDestMapControl.GetAccessToRaster(CommonFunctions.mActiveLayer)
        mDestMapControl.RasterBufferWithBoundary(tempRaster, Nothing)
        mDestMapControl.DrawMap()
        mDestMapControl.BoundaryBufferDistance = oldBoundaryDistance
    End Sub

    Private Sub mnuBordEff75_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBordEff75.Click
        Dim oldBoundaryDistance As Integer
        oldBoundaryDistance = CType(mDestMapControl.BoundaryBufferDistance, Integer)
        mDestMapControl.BoundaryBufferDistance = 75
        Dim tempRaster As GK_RasterLayer = mDestMapControl.GetAccessToRaster(CommonFunctions.mActiveLayer)
        mDestMapControl.RasterBufferWithBoundary(tempRaster, Nothing)
        mDestMapControl.DrawMap()
        mDestMapControl.BoundaryBufferDistance = oldBoundaryDistance
    End Sub

    ''' <summary>
    ''' Multi-point drawing follows the button's check state after the click.
    ''' </summary>
    Private Sub tsbMultiPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbMultiPoint.Click
        If Me.tsbMultiPoint.CheckState = CheckState.Checked Then
            mDestMapControl.DrawMultiPoint = True
        Else
            mDestMapControl.DrawMultiPoint = False
        End If
    End Sub

    ''' <summary>
    ''' The selection is cleared after the explode step, so the exploded parts are not left
    ''' selected.
    ''' </summary>
    Private Sub ToolStripButtonExplodePolyPolygon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonExplodePolyPolygon.Click
        mDestMapControl.ExplodePolyPolygonToSameLayer()
        mDestMapControl.ClearSelectedObjects()
    End Sub

    ''' <summary>
    ''' The clicked item's text is the palette file name without its extension; PalettePath is
    ''' concatenated directly, so it needs a trailing separator.
    ''' </summary>
    Private Sub tsbSurfColorTheme_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsbSurfColorTheme.DropDownItemClicked
        Dim tablePath As String
        tablePath = DestMapControl.PalettePath & e.ClickedItem.Text & ".COL_TAB"
        DestMapControl.LoadColorPalette(tablePath, CommonFunctions.mActiveLayer)
    End Sub

    ''' <summary>
    ''' Rebuilds the palette list every time the menu opens, so files added or removed in the
    ''' palette folder show up without a restart.
    ''' </summary>
    Private Sub tsbSurfColorTheme_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbSurfColorTheme.DropDownOpening
        Dim ColorTableFolder As New DirectoryInfo(DestMapControl.PalettePath)
        If ColorTableFolder.Exists Then
            Dim oFiles() As FileInfo = ColorTableFolder.GetFiles()
            tsbSurfColorTheme.DropDownItems.Clear()

            For Each fileFound As FileInfo In oFiles
                ' With Option Compare Text this also matches ".col_tab", so lower-case palette
                ' files are listed too.
                If fileFound.Extension = ".COL_TAB" Then
                    tsbSurfColorTheme.DropDownItems.Add(Path.GetFileNameWithoutExtension(fileFound.Name))
                End If
            Next
        Else
            ' When the palette folder is missing, it is created, and the menu items are left as
            ' they were.
            ColorTableFolder.Create()
        End If
    End Sub

    ''' <summary>
    ''' Computes a correlation matrix over all data rasters and shows it in a separate, non-modal
    ''' window.
    ''' </summary>
    Private Sub tsbCorrelation_Click(sender As System.Object, e As System.EventArgs) Handles tsbCorrelation.Click
        Dim corrLayer As Correlation = New Correlation
        Dim lsrList As List(Of String) = DestMapControl.GetDataRasterList()
        ' Layers are added in the same order as lsrList, and that list is passed alongside them to
        ' CalcCorrelationMatrix.
        Dim rastLayers As RasterLayers = New RasterLayers(DestMapControl)
        For Each lsr As String In lsrList
            Dim rast As GK_RasterLayer = DestMapControl.GetAccessToRaster(lsr)

            rastLayers.Add(rast)
        Next
        Dim corrMat As Object(,) = corrLayer.CalcCorrelationMatrix(lsrList.ToArray, rastLayers)
        Dim dispMatrixForm As New dlgCorrelationMatDisp
        dispMatrixForm.TopMost = True
        dispMatrixForm.DisplayMatrix(corrMat)
        ' Show rather than ShowDialog lets the user keep working on the map while the matrix
        ' window stays open on top.
        dispMatrixForm.Show()
    End Sub

    ''' <summary>
    ''' Loads a fixed color theme from an XML ".THM_TAB" file in the palette folder and applies its
    ''' value ranges to the active raster.
    ''' </summary>
    Private Sub tsbFixedTheme_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsbFixedTheme.DropDownItemClicked
        Dim tablePath As String
        tablePath = DestMapControl.PalettePath & e.ClickedItem.Text & ".THM_TAB"
        Dim TempRaster As GK_RasterLayer = DestMapControl.GetAccessToRaster(CommonFunctions.mActiveLayer)
        ' With no active raster, the theme file is not opened at all.
        If TempRaster Is Nothing Then Exit Sub
        Dim loadedThemes As New ThematicRanges
        Using xmlTextReader As New StreamReader(tablePath)
            Dim xmlSerialize As New Xml.Serialization.XmlSerializer(loadedThemes.GetType())
            Dim xmlSettings As New Xml.XmlReaderSettings
            ' DTD processing is prohibited and no resolver is set, so a theme file containing a
            ' document-type declaration fails to load and no external resources are fetched while
            ' reading.
            xmlSettings.DtdProcessing = Xml.DtdProcessing.Prohibit
            xmlSettings.XmlResolver = Nothing
            Using themeReader As Xml.XmlReader = Xml.XmlReader.Create(xmlTextReader, xmlSettings)
                loadedThemes = CType(xmlSerialize.Deserialize(themeReader), ThematicRanges)
            End Using
        End Using
        ' The array is sized to the range count; a theme with zero ranges gives an empty array,
        ' and each range's color, minimum and maximum are copied into the element at the same
        ' index.
        Dim tempThemes(loadedThemes.Ranges.Count - 1) As Structures.ColorByValItemWin
        For i As Integer = 0 To loadedThemes.Ranges.Count - 1
            tempThemes(i).eColor = loadedThemes.Ranges.Item(i).ThemeColor
            tempThemes(i).MinVal = loadedThemes.Ranges.Item(i).RangeStats.MinimumValue
            tempThemes(i).MaxVal = loadedThemes.Ranges.Item(i).RangeStats.MaximumValue
        Next
        TempRaster.LoadColorByValueTheme(tempThemes)
        DestMapControl.DrawMap()
    End Sub

    ''' <summary>
    ''' Works the same way as the color-palette menu, but lists the ".THM_TAB" theme files and
    ''' creates the folder when it is missing.
    ''' </summary>
    Private Sub tsbFixedTheme_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbFixedTheme.DropDownOpening
        Dim ColorTableFolder As New DirectoryInfo(DestMapControl.PalettePath)
        If ColorTableFolder.Exists Then
            Dim oFiles() As FileInfo = ColorTableFolder.GetFiles()
            tsbFixedTheme.DropDownItems.Clear()
            For Each fileFound As FileInfo In oFiles
                If fileFound.Extension = ".THM_TAB" Then
                    tsbFixedTheme.DropDownItems.Add(Path.GetFileNameWithoutExtension(fileFound.Name))
                End If
            Next
        Else
            ColorTableFolder.Create()
        End If
    End Sub
End Class
