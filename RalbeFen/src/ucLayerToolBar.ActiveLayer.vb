' Keeps a map layer toolbar in step with the layer that is active in a MapDisplayControl and sends
' toolbar button actions back to that control. When the control raises ActiveLayerChanged, the
' handler stores the layer name in mActiveLayer. UpdateLayerBox then reads the layer's source
' type, visibility, color matrix, interpolation mode and band list, and shows the sub-toolbars for
' that kind of layer. The click handlers act on mActiveLayer. Bring to front, send to back and
' save choose their path from the sub-toolbars that UpdateLayerBox left visible, so those Visible
' flags work as shared state. Option Compare Text makes "=" string comparisons in this file
' case-insensitive.
Option Compare Text

Imports RalbeFen.WebMap

Partial Public Class ucLayerToolBar
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Only the JPEG2000, SIDFile and ECWFile branch of UpdateLayerBox reads this value. There,
    ''' True shows ToolStripButtonExtractSID. Every other refresh hides that button again.
    ''' </summary>
    Public Property IsConsultantPackage() As Boolean
        Get
            Return _IsConsultantPackage
        End Get
        Set(ByVal value As Boolean)
            _IsConsultantPackage = value
        End Set
    End Property

    ''' <summary>
    ''' Because of the Handles clause on mDestMapControl_ActiveLayerChanged, the backing field has
    ''' to be WithEvents. Assigning a new control here therefore moves the ActiveLayerChanged
    ''' subscription to that control. All handlers below dereference the field, so it must be set
    ''' before the buttons are used.
    ''' </summary>
    Public Property DestMapControl() As MapDisplayControl
        Get
            Return mDestMapControl
        End Get
        Set(ByVal value As MapDisplayControl)
            mDestMapControl = value
        End Set
    End Property

    ''' <summary>
    ''' Read only for MB_TIFFile and MB_BMPFile layers. JPG layers hide the extract buttons whatever
    ''' this holds.
    ''' </summary>
    Public Property ShowExtractButtons() As Boolean
        Get
            Return mShowExtractButtons
        End Get
        Set(ByVal value As Boolean)
            mShowExtractButtons = value
        End Set
    End Property

    Private Sub ucLayerToolBar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This runs on Load, so a False assigned to ShowExtractButtons before the control loads is
        ' overwritten here.
        ShowExtractButtons = True ' Set to true for Consultant
    End Sub

    Private Sub mDestMapControl_ActiveLayerChanged(ByVal LayerName As String) Handles mDestMapControl.ActiveLayerChanged

        Dim pLayerType As Structures.LayerSource
        Dim pOwner As String = ""

        ' Stored first because UpdateLayerBox and every button handler take the layer name from
        ' mActiveLayer rather than from an argument.
        mActiveLayer = LayerName

        mDestMapControl.GetLayerInfo(LayerName, pOwner, pLayerType)

        UpdateLayerBox(pLayerType)

        ' The label is updated after UpdateLayerBox, so it shows the map control's description
        ' once the toolbar state is settled.
        tsActiveLayerLabel.Text = mDestMapControl.CurrentLayerInfo

    End Sub

    ''' <summary>
    ''' Rebuilds the toolbar for mActiveLayer in stages. It resets the save and SID defaults. If the
    ''' map control knows the layer, it sets the eye image and picks one branch by source type to
    ''' show sub-toolbars and seed controls from the layer's settings. Finally it shows or hides the
    ''' table button. Each branch changes only the controls it names, so anything an earlier layer
    ''' set stays as it was unless the new branch resets it.
    ''' </summary>
    Sub UpdateLayerBox(ByVal SelectedItem As Structures.LayerSource)
        '----
        Dim pOwner As String = ""

        'Default State...
        'Saving will only become enabled if we define it
        tsbButtonSave.Enabled = True

        ' Hidden on every refresh. Only the JPEG2000, SIDFile and ECWFile branch can show it
        ' again.
        ToolStripButtonExtractSID.Visible = False

        'Set Layer Visiblitiy Button and determine if Layer is visible
        '-------------------------------------------------------
        Dim pLayerType As Structures.LayerSource

        ' If there is no map control, or GetLayerInfo returns -1 for an unknown layer, only the
        ' two defaults above change. The sub-toolbars keep the state left by the previous layer.
        If Not mDestMapControl Is Nothing Then
            Dim pIndex As Integer = mDestMapControl.GetLayerInfo(mActiveLayer, pOwner, pLayerType)
            If pIndex <> -1 Then
                ' The eye image follows the layer's visible flag: True gives EyeVisTrue and False
                ' gives EyeVisFalse.
                Dim pVis As Boolean = mDestMapControl.IsLayerSetToVisible(mActiveLayer)
                If pVis = True Then
                    Me.tsbLayerVis.Image = My.Resources.EyeVisTrue
                ElseIf pVis = False Then
                    Me.tsbLayerVis.Image = My.Resources.EyeVisFalse
                End If

                ' Clipping and filtering button.
                '-------------------------------------------------------
                Select Case pLayerType
                    ' Grid and single-surface rasters get the surface toolbar, which has its own
                    ' transparency and interpolation controls, separate from the image controls
                    ' used by the RGB branches.
                    Case LayerSource.ARXFile, _
                    LayerSource.TIFFile, _
                     LayerSource.BMPFile, _
                    LayerSource.Surfer6Grid, _
                    LayerSource.Surfer7Grid, _
                    LayerSource.ESRI_ASC_GRID, _
                    LayerSource.TIFFloatSurface
                        cboTransparencySurf.Visible = True
                        cmbInterpSurf.Visible = True
                        ' The condition names the same seven sources as this Case, so inside this
                        ' branch tsbFilters is always shown.
                        If (pLayerType = LayerSource.Surfer7Grid Or pLayerType = LayerSource.Surfer6Grid Or pLayerType = LayerSource.ESRI_ASC_GRID Or pLayerType = LayerSource.ARXFile Or pLayerType = LayerSource.BMPFile Or pLayerType = LayerSource.TIFFile Or pLayerType = LayerSource.TIFFloatSurface) Then tsbFilters.Visible = True Else tsbFilters.Visible = False

                        ' Set transparency without invoking any events.
                        ' If you don't do this before setting Visible = True then
                        ' the textbox will display "False".
                        ' Note that the preceding If block only shows the surface
                        ' toolbar if the image is a Surfer, ARC-ASCII, or SpyGlass grid file, or a georeferenced BMP (.tab file). It won't
                        ' show up if it's some other georeferenced image type, such as
                        ' Global Mapper. In that case the user will have to use the extract
                        ' method to transparency adjust the image. (That is how it worked
                        ' before I got involved with this project.)
                        Loading = True

                        ' Transparency is shown as a percentage: Matrix33 (the alpha scale) times
                        ' 100, rounded by Convert.ToInt32, which rounds halves to even. An alpha
                        ' of 0.75 displays as "75". A Nothing matrix leaves the previous text in
                        ' the box.
                        Dim colorMatrix As System.Drawing.Imaging.ColorMatrix = Me.mDestMapControl.RasterColorMatrix(mActiveLayer)
                        If Not colorMatrix Is Nothing Then
                            cboTransparencySurf.Text = CStr(Convert.ToInt32(colorMatrix.Matrix33 * 100))
                        End If


                        ' Set interpolation mode without invoking any events.
                        Select Case mDestMapControl.RasterInterpolationMode(mActiveLayer)
                            ' Only three modes have list positions: NearestNeighbor is 0,
                            ' HighQualityBilinear is 1 and HighQualityBicubic is 2. Any other mode
                            ' leaves SelectedIndex as it was.
                            Case Drawing2D.InterpolationMode.NearestNeighbor
                                cmbInterpSurf.SelectedIndex = 0
                            Case Drawing2D.InterpolationMode.HighQualityBilinear
                                cmbInterpSurf.SelectedIndex = 1
                            Case Drawing2D.InterpolationMode.HighQualityBicubic
                                cmbInterpSurf.SelectedIndex = 2
                        End Select
                        ' Loading is cleared only after both the transparency text and the
                        ' interpolation index are written, so both programmatic changes happen
                        ' while Loading is True.
                        Loading = False

                        ' Set toolbar visibility
                        tsLayer.Visible = True
                        cboTransparencySurf.Visible = True
                        cmbInterpSurf.Visible = True
                        ' Of the four type-specific toolbars, only the surface toolbar stays
                        ' visible for these sources.
                        tsSurface.Visible = True
                        tsRGBImage.Visible = False
                        tsDrawing.Visible = False
                        tsWMS.Visible = False

                    ' Multi-band images use the RGB image toolbar. A plain JPG still gets
                    ' transparency and interpolation controls, but never the extract buttons.
                    Case LayerSource.JPGFile, LayerSource.MB_TIFFile, LayerSource.MB_BMPFile
                        cboTransparencyImg.Visible = True
                        cmbInterpImg.Visible = True

                        ' Set transparency without invoking any events.
                        ' If you don't do this before setting Visible = True then
                        ' the textbox will display "False".

                        Dim colorMatrix As System.Drawing.Imaging.ColorMatrix = Me.mDestMapControl.RasterColorMatrix(mActiveLayer)

                        ' Loading is raised after the color matrix is read. It stays True through
                        ' the band listing and until the interpolation index has been set below.
                        Loading = True
                        If Not colorMatrix Is Nothing Then
                            cboTransparencyImg.Text = CStr(Convert.ToInt32(colorMatrix.Matrix33 * 100))
                        End If

                        ' Get the interpolation mode.
                        Dim interpMode As Drawing2D.InterpolationMode = mDestMapControl.RasterInterpolationMode(mActiveLayer)

                        ' Populate Extract button's dropdown items with
                        ' band-dataType pairs.
                        tbbExtractSingle.DropDownItems.Clear()
                        ' Each dropdown entry pairs a band's order number with its data label.
                        ' BandOrder(0) = 1 and BandData(0) = "RED" give the entry "1-RED".
                        Dim Raster As GK_RasterLayer = Nothing
                        Raster = mDestMapControl.GetAccessToRaster(mActiveLayer)
                        ' VB evaluates the For limit once, from BandOrder's upper bound when the
                        ' loop starts. Arrays enlarged in the Catch therefore add no extra passes.
                        For bandIndex As Integer = 0 To Raster.BandOrder.GetUpperBound(0)
                            Try
                                Dim bandDType As String = CStr(Raster.BandOrder(bandIndex)) & "-" & Raster.BandData(bandIndex)
                                tbbExtractSingle.DropDownItems.Add(bandDType)
                            Catch ex As Exception
                                ' This is a poor-man's fix. Some image files have incomplete
                                ' info in their tab files.  This should probably give a 
                                ' warning to the user and disable the Extract buttons.
                                If Raster.BandOrder Is Nothing OrElse Raster.BandOrder.Length < bandIndex + 3 Then ReDim Preserve Raster.BandOrder(bandIndex + 2)
                                ' When building an entry fails, the Catch pads both arrays so that
                                ' indexes bandIndex to bandIndex + 2 exist, then writes 1-RED,
                                ' 2-GREEN, 3-BLUE there. The failed index gets no dropdown entry.
                                ' Indexes still inside the original bound are listed on the passes
                                ' that follow.
                                If Raster.BandData Is Nothing OrElse Raster.BandData.Length < bandIndex + 3 Then ReDim Preserve Raster.BandData(bandIndex + 2)
                                Raster.BandOrder(bandIndex) = 1
                                Raster.BandOrder(bandIndex + 1) = 2
                                Raster.BandOrder(bandIndex + 2) = 3
                                Raster.BandData(bandIndex) = "RED"
                                Raster.BandData(bandIndex + 1) = "GREEN"
                                Raster.BandData(bandIndex + 2) = "BLUE"
                            End Try
                        Next
                        ' Set visibility of extract buttons.
                        If Raster.BandData.Contains("NIR") Then
                            ' A "NIR" entry anywhere in BandData switches the vegetation-index
                            ' menu to the red and green NDVI items. Without one, only the
                            ' visible-band VI item shows.
                            RedNDVIToolStripMenuItem.Visible = True
                            GreenNDVIToolStripMenuItem.Visible = True
                            VisibleVIToolStripMenuItem.Visible = False
                        Else
                            RedNDVIToolStripMenuItem.Visible = False
                            GreenNDVIToolStripMenuItem.Visible = False
                            VisibleVIToolStripMenuItem.Visible = True
                        End If

                        ' Set the interpolation mode without invoking any events.
                        Select Case interpMode
                            Case Drawing2D.InterpolationMode.NearestNeighbor
                                cmbInterpImg.SelectedIndex = 0
                            Case Drawing2D.InterpolationMode.HighQualityBilinear
                                cmbInterpImg.SelectedIndex = 1
                            Case Drawing2D.InterpolationMode.HighQualityBicubic
                                cmbInterpImg.SelectedIndex = 2
                        End Select
                        ' Clearing Loading here ends the programmatic changes for this branch,
                        ' after both image controls have been set.
                        Loading = False

                        ' Set toolbar visibility
                        If pLayerType = LayerSource.JPGFile Then
                            ' JPG layers never show extraction, whatever ShowExtractButtons holds.
                            tbbExtractSingle.Visible = False
                            tbbExtractRedNDVI.Visible = False
                            tsbAutoZone.Visible = False
                        Else
                            ' Load sets ShowExtractButtons to True. MB_TIFFile and MB_BMPFile
                            ' layers therefore show the single-band extract, red NDVI and
                            ' auto-zone buttons unless the property is set to False after loading.
                            If mShowExtractButtons = True Then
                                tbbExtractSingle.Visible = True
                                tbbExtractRedNDVI.Visible = True
                                tsbAutoZone.Visible = True
                            Else
                                tbbExtractSingle.Visible = False
                                tbbExtractRedNDVI.Visible = False
                                tsbAutoZone.Visible = False
                            End If
                        End If

                        tsLayer.Visible = True
                        cboTransparencyImg.Visible = True
                        cmbInterpImg.Visible = True
                        tsSurface.Visible = False
                        ' The RGB image toolbar takes the place of the surface toolbar for these
                        ' sources.
                        tsRGBImage.Visible = True
                        tsDrawing.Visible = False
                        tsWMS.Visible = False
                    ' WMS layers reuse the image transparency and interpolation controls, but show
                    ' the WMS toolbar in place of the RGB image toolbar.
                    Case LayerSource.WMSLayer
                        ' Set toolbar visibility
                        tsLayer.Visible = True
                        cboTransparencyImg.Visible = True
                        cmbInterpImg.Visible = True
                        tsSurface.Visible = False
                        tsRGBImage.Visible = False
                        tsDrawing.Visible = False
                        tsWMS.Visible = True

                        ' Now customize it for the WMS file.
                        Dim isCIR As Boolean = System.IO.Path.GetFileName(mActiveLayer).Contains("CIR")

                        ' String.Contains compares ordinally, so Option Compare Text does not
                        ' apply. Only an uppercase "CIR" in the file name, as in "field_CIR.tif",
                        ' shows the NRG and NDVI items. Any other name shows the RGB and
                        ' visible-VI items.
                        tsWMSExtractRGB.Visible = Not isCIR
                        tsWMSExtractRGBAndVisVI.Visible = Not isCIR

                        tsWMSExtractNRG.Visible = isCIR
                        tsWMSExtractNRGandNDVIR.Visible = isCIR
                        tsWMSExtractNRGandNDVIG.Visible = isCIR

                    ' These sources show the RGB image toolbar with its extract menu items, but
                    ' keep the toolbar extract buttons hidden. The SID extract button appears only
                    ' when IsConsultantPackage is True.
                    Case LayerSource.JPEG2000, LayerSource.SIDFile, LayerSource.ECWFile
                        If _IsConsultantPackage = True Then
                            ToolStripButtonExtractSID.Visible = True
                        End If

                        ' Get the interpolation mode.
                        Dim interpMode As Drawing2D.InterpolationMode = mDestMapControl.RasterInterpolationMode(mActiveLayer)

                        ' Here Loading stays True for the whole branch: band listing,
                        ' interpolation and transparency. It is cleared only after the
                        ' transparency text is written.
                        Loading = True

                        ' Populate Extract button's dropdown items with
                        ' band-dataType pairs.
                        tbbExtractSingle.DropDownItems.Clear()
                        Dim Raster As GK_RasterLayer = Nothing
                        Raster = mDestMapControl.GetAccessToRaster(mActiveLayer)
                        ' The band listing and Catch padding follow the same rules as the
                        ' multi-band image branch. The NIR test, however, runs inside each
                        ' successful pass, so the menu layout reflects BandData as it stands on
                        ' the last pass that reached it.
                        For bandIndex As Integer = 0 To Raster.BandOrder.GetUpperBound(0)
                            Try
                                Dim bandDType As String = CStr(Raster.BandOrder(bandIndex)) & "-" & Raster.BandData(bandIndex)
                                tbbExtractSingle.DropDownItems.Add(bandDType)

                                ' Add "Extract NIR", "Extract CIR", and "Extract GNDVI" buttons??
                                ' OK, here goes...
                                If Raster.BandData.Contains("NIR") Then
                                    ' With an NIR band, the Band1 items are relabelled for NIR and
                                    ' their tooltips are reversed compared with the red case:
                                    ' plain extract is for vegetation and invert is for bare soil.
                                    ' The CIR and both NDVI items appear, and the RGB and VisVI
                                    ' items hide.
                                    ExtractRGBImageToolStripMenuItem.Visible = False
                                    ExtractVisVIToolStripMenuItem.Visible = False
                                    ExtractBand1ToolStripMenuItem.Visible = True
                                    ExtractBand1ToolStripMenuItem.Text = "Extract NIR"
                                    ExtractBand1ToolStripMenuItem.ToolTipText = "Use This Method if the Input Image is of Vegetation"
                                    ExtractBand1AndInvertToolStripMenuItem.Visible = True
                                    ExtractBand1AndInvertToolStripMenuItem.Text = "Extract NIR and Invert"
                                    ExtractBand1AndInvertToolStripMenuItem.ToolTipText = "Use This Method if the Input Image is of Bare Soils"
                                    ExtractCIRImageToolStripMenuItem.Visible = True
                                    ExtractRedNDVIToolStripMenuItem.Visible = True
                                    ExtractGreenNDVIToolStripMenuItem.Visible = True
                                Else
                                    ' Without NIR, Band1 means red: plain extract is for bare soil
                                    ' and invert is for vegetation. Only the RGB-based items are
                                    ' offered.
                                    ExtractRGBImageToolStripMenuItem.Visible = True
                                    ExtractVisVIToolStripMenuItem.Visible = True
                                    ExtractBand1ToolStripMenuItem.Visible = True
                                    ExtractBand1ToolStripMenuItem.Text = "Extract Red"
                                    ExtractBand1ToolStripMenuItem.ToolTipText = "Use This Method if the Input Image is of Bare Soils"
                                    ExtractBand1AndInvertToolStripMenuItem.Visible = True
                                    ExtractBand1AndInvertToolStripMenuItem.Text = "Extract Red and Invert"
                                    ExtractBand1AndInvertToolStripMenuItem.ToolTipText = "Use This Method if the Input Image is of Vegetation"
                                    ExtractCIRImageToolStripMenuItem.Visible = False
                                    ExtractRedNDVIToolStripMenuItem.Visible = False
                                    ExtractGreenNDVIToolStripMenuItem.Visible = False
                                End If
                            Catch ex As Exception
                                ' This is a poor-man's fix. Some image files have incomplete
                                ' info in their tab files.  This should probably give a 
                                ' warning to the user and disable the Extract buttons.
                                If Raster.BandOrder Is Nothing OrElse Raster.BandOrder.Length < bandIndex + 3 Then ReDim Preserve Raster.BandOrder(bandIndex + 2)
                                ' Same padding to bandIndex + 2 and the same RED, GREEN, BLUE
                                ' defaults as in the multi-band image branch.
                                If Raster.BandData Is Nothing OrElse Raster.BandData.Length < bandIndex + 3 Then ReDim Preserve Raster.BandData(bandIndex + 2)
                                Raster.BandOrder(bandIndex) = 1
                                Raster.BandOrder(bandIndex + 1) = 2
                                Raster.BandOrder(bandIndex + 2) = 3
                                Raster.BandData(bandIndex) = "RED"
                                Raster.BandData(bandIndex + 1) = "GREEN"
                                Raster.BandData(bandIndex + 2) = "BLUE"
                            End Try
                        Next

                        ' Set the interpolation mode.
                        Select Case interpMode
                            Case Drawing2D.InterpolationMode.NearestNeighbor
                                cmbInterpImg.SelectedIndex = 0
                            Case Drawing2D.InterpolationMode.HighQualityBilinear
                                cmbInterpImg.SelectedIndex = 1
                            Case Drawing2D.InterpolationMode.HighQualityBicubic
                                cmbInterpImg.SelectedIndex = 2
                        End Select

                        ' Set the transparency value.
                        cboTransparencyImg.Visible = True
                        cmbInterpImg.Visible = True
                        ' Set transparency without invoking any events.
                        ' If you don't do this before setting Visible = True then
                        ' the textbox will display "False".
                        Dim colorMatrix As System.Drawing.Imaging.ColorMatrix
                        ' Transparency is read last in this branch and scaled the same way:
                        ' Matrix33 times 100, rounded.
                        colorMatrix = Me.mDestMapControl.RasterColorMatrix(mActiveLayer)
                        If Not colorMatrix Is Nothing Then
                            cboTransparencyImg.Text = CStr(Convert.ToInt32(colorMatrix.Matrix33 * 100))
                        End If
                        Loading = False

                        ' Set toolbar visibility
                        tbbExtractSingle.Visible = False
                        ' The dropdown filled above stays on its hidden button. For these sources
                        ' the toolbar extract, NDVI and auto-zone buttons are always hidden.
                        tbbExtractRedNDVI.Visible = False
                        tsbAutoZone.Visible = False
                        tsSurface.Visible = False
                        tsDrawing.Visible = False
                        tsRGBImage.Visible = True
                        tsLayer.Visible = True
                        cboTransparencyImg.Visible = True

                        tsWMS.Visible = False
                    ' Vector and log layers get the drawing toolbar. The draw button's image and
                    ' the map's DrawingType follow the layer's shape type.
                    Case LayerSource.SHPFile, _
                        LayerSource.MAPINFOMidMif, _
                        LayerSource.MAPINFOTab, _
                        LayerSource.PFR_LOG

                        'Drawing  Toolbar Items are only specific to SHP files
                        'though we need to be carefull when setting them visible to remove
                        'them when selecting another layer since the group bar will stay present

                        'Update Visibility
                        tsLayer.Visible = True
                        tsSurface.Visible = False
                        tsRGBImage.Visible = False
                        tsWMS.Visible = False
                        tsDrawing.Visible = True

                        tsbMultiPoint.Visible = False
                        tsbDrawObject.Visible = True
                        ' The explode button is hidden here and shown again only for polygon
                        ' layers below. Save stays enabled only for SHPFile; PFR_LOG and both
                        ' MapInfo sources disable it.
                        ToolStripButtonExplodePolyPolygon.Visible = False
                        'Skip SHP Saving, if we are working with a Log File
                        If LayerSource.PFR_LOG = pLayerType Or LayerSource.MAPINFOMidMif = pLayerType Or LayerSource.MAPINFOTab = pLayerType Then tsbButtonSave.Enabled = False

                        'Set Drawing Type
                        Dim pDrawType As Structures.DrawObjectType = mDestMapControl.GetSHPType(mActiveLayer)
                        ' DrawingDestLayer points at the active layer before the type is chosen.
                        ' New shapes therefore go to this layer even when pDrawType matches no
                        ' case and DrawingType keeps its earlier value.
                        mDestMapControl.DrawingDestLayer = mActiveLayer
                        Select Case pDrawType
                            Case DrawObjectType.PolyLine
                                tsbDrawCircle.Visible = False
                                tsbDrawObject.Image = My.Resources.zshpline
                                mDestMapControl.DrawingType = DrawObjectType.PolyLine
                            ' Single line layers are drawn with the PolyLine drawing type.
                            Case DrawObjectType.Line
                                tsbDrawCircle.Visible = False
                                tsbDrawObject.Image = My.Resources.zshpline
                                mDestMapControl.DrawingType = DrawObjectType.PolyLine
                            ' Both polygon variants draw as plain Polygon, and only polygons offer
                            ' the circle and explode buttons.
                            Case DrawObjectType.Polygon, DrawObjectType.PolygonZ
                                ToolStripButtonExplodePolyPolygon.Visible = True
                                tsbDrawCircle.Visible = True

                                tsbDrawObject.Image = My.Resources.zSHPPoly
                                mDestMapControl.DrawingType = DrawObjectType.Polygon
                            ' Point layers keep their Z form: Point draws as Point and PointZ as
                            ' PointZ. The multipoint button is offered only here.
                            Case DrawObjectType.Point, DrawObjectType.PointZ

                                tsbDrawCircle.Visible = False
                                tsbDrawObject.Image = My.Resources.zshppoint
                                tsbMultiPoint.Visible = True

                                'Set Default to point always, if we can
                                If pDrawType = DrawObjectType.Point Then mDestMapControl.DrawingType = DrawObjectType.Point
                                If pDrawType = DrawObjectType.PointZ Then mDestMapControl.DrawingType = DrawObjectType.PointZ
                        End Select

                    ' For GKT_LOG the drawing toolbar is shown without the circle or draw buttons.
                    ' DrawingType is forced to Point and Save As is shown.
                    Case LayerSource.GKT_LOG
                        tsbDrawCircle.Visible = False
                        tsbDrawObject.Visible = False
                        mDestMapControl.DrawingType = DrawObjectType.Point
                        tsbSaveAs.Visible = True
                        'Update Visibility
                        tsLayer.Visible = True
                        tsSurface.Visible = False
                        tsRGBImage.Visible = False
                        tsDrawing.Visible = True
                        tsWMS.Visible = False
                    ' DBF and CSV layers draw points and expose Save As. The save handler writes
                    ' them back in their own format.
                    Case LayerSource.DBFFile, LayerSource.CSVFile
                        tsbDrawCircle.Visible = False
                        tsbDrawObject.Visible = True
                        tsbDrawObject.Image = My.Resources.zshppoint
                        mDestMapControl.DrawingType = DrawObjectType.Point
                        tsbSaveAs.Visible = True
                        'Update Visibility
                        tsLayer.Visible = True
                        tsSurface.Visible = False
                        tsRGBImage.Visible = False
                        tsDrawing.Visible = True
                        tsWMS.Visible = False
                    ' Yield files draw points like DBF and CSV, but this branch does not change
                    ' Save As.
                    Case LayerSource.YieldFile
                        tsbDrawCircle.Visible = False
                        tsbDrawObject.Visible = True
                        tsbDrawObject.Image = My.Resources.zshppoint
                        mDestMapControl.DrawingType = DrawObjectType.Point
                        'Update Visibility
                        tsLayer.Visible = True
                        tsSurface.Visible = False
                        tsRGBImage.Visible = False
                        tsDrawing.Visible = True
                    ' For MIDTECH_RCDFile the drawing toolbar is shown with both draw buttons
                    ' hidden, and DrawingType is left untouched.
                    Case LayerSource.MIDTECH_RCDFile
                        tsLayer.Visible = True
                        tsSurface.Visible = False
                        tsRGBImage.Visible = False
                        tsDrawing.Visible = True
                        tsbDrawCircle.Visible = False
                        tsbDrawObject.Visible = False
                        tsbSaveAs.Visible = True
                    ' Any other source hides the layer, surface, RGB and drawing toolbars.
                    Case Else
                        tsLayer.Visible = False
                        tsSurface.Visible = False
                        tsRGBImage.Visible = False
                        tsDrawing.Visible = False
                End Select


                ' Runs for every layer the map control knows. The table button is hidden whenever
                ' the map control uses an external attribute grid.
                If Me.mDestMapControl.UseExternalDBGrid = True Then
                    tsbShowTable.Visible = False
                Else
                    tsbShowTable.Visible = True
                End If

            End If
        End If
    End Sub

    Private Sub tsbRemoveLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbRemoveLayer.Click
        ' Remove and zoom act on the layer last reported through ActiveLayerChanged.
        mDestMapControl.RemoveLayer(mActiveLayer)
    End Sub

    Private Sub tsbZoomToLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbZoomToLayer.Click

        mDestMapControl.ZoomToLayer(mActiveLayer)

    End Sub

    Private Sub tsbBringFront_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbBringFront.Click
        ' tsDrawing's visibility decides the layer kind. Layers whose branch showed the drawing
        ' toolbar are reordered through the drawing calls; all others through the raster calls.
        If tsDrawing.Visible Then
            mDestMapControl.DrawingBringToFront(mActiveLayer)
        Else
            mDestMapControl.RasterBringToFront(mActiveLayer)
        End If
    End Sub

    Private Sub tsbSendToBack_Click(sender As System.Object, e As System.EventArgs) Handles tsbSendToBack.Click
        If tsDrawing.Visible Then
            ' Uses the same drawing-or-raster test as bring to front.
            mDestMapControl.DrawingSendToBack(mActiveLayer)
        Else
            mDestMapControl.RasterSendToBack(mActiveLayer)
        End If
    End Sub

    ''' <summary>
    ''' A layer whose name is an existing file is saved in place, in a format chosen by the visible
    ''' sub-toolbar. Any other name is passed to Save As.
    ''' </summary>
    Private Sub tsbButtonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbButtonSave.Click
        Dim mFile As New IO.FileInfo(mActiveLayer)

        ' If mFile exists, then the layer is an existing file rather than an
        ' output of an analysis.
        If mFile.Exists = True Then
            ' The four visibility checks are separate If blocks, so the save for every visible
            ' toolbar runs. UpdateLayerBox normally leaves only one of them visible.
            If tsDrawing.Visible = True Then
                ' Save drawing object
                Dim pLayerType As Structures.LayerSource
                Dim pOwner As String = ""

                mDestMapControl.GetLayerInfo(mActiveLayer, pOwner, pLayerType)

                Select Case pLayerType
                    Case Structures.LayerSource.SHPFile
                        ' SHPFile and GKT_LOG layers are written as shapefiles beside the source
                        ' with the extension changed: a layer named field.txt goes to field.shp.
                        ' The MapInfo sources have no case here, so nothing is saved for them.
                        mDestMapControl.SaveLayerAsSHP(mActiveLayer, IO.Path.ChangeExtension(mActiveLayer, ".shp"), False, False)
                    Case Structures.LayerSource.PFR_LOG
                        MessageBox.Show("Saving Changes to a Log File is not supported")
                        ' Exit Sub leaves the whole handler, so the surface, image and WMS checks
                        ' below are skipped.
                        Exit Sub
                    Case Structures.LayerSource.GKT_LOG
                        mDestMapControl.SaveLayerAsSHP(mActiveLayer, IO.Path.ChangeExtension(mActiveLayer, ".shp"), False, False)
                    Case Structures.LayerSource.CSVFile
                        mDestMapControl.SaveLayerToCSV(mActiveLayer, mActiveLayer)
                    Case Structures.LayerSource.DBFFile
                        mDestMapControl.SaveLayerToDBF(mActiveLayer, mActiveLayer)
                End Select

            End If

            If tsSurface.Visible = True Then
                ' Save surface
                Dim extension As String = IO.Path.GetExtension(mActiveLayer).ToUpper()
                ' The upper-cased extension picks the writer. Source and destination are both
                ' mActiveLayer, so the file is overwritten. Extensions other than these three save
                ' nothing.
                If extension = ".BMP" Then
                    mDestMapControl.SaveSurfaceAsBMP(mActiveLayer, mActiveLayer)
                ElseIf extension = ".GRD" Then
                    mDestMapControl.SaveSurfaceAsSurferGrid(mActiveLayer, mActiveLayer)
                ElseIf extension = ".TIF" Then
                    ' The fourth argument is 32600 plus the shared UTM zone, so zone 14 gives
                    ' 32614.
                    mDestMapControl.SaveSurfaceAsGeoTiff(mActiveLayer, _
                                                         8, _
                                                         True, _
                                          32600 + CommonFunctions.mUTMZone, _
                                          mActiveLayer)
                End If
            End If

            If tsRGBImage.Visible = True Then
                ' Save image
                Dim raster As GK_RasterLayer = Nothing
                raster = DestMapControl.GetAccessToRaster(mActiveLayer)

                ' Only MB_TIFFile rasters are written back, to their own LayerName. Other rasters
                ' on the RGB toolbar are not saved here.
                If raster.RasterSource = LayerSource.MB_TIFFile Then
                    raster.SaveBitmapChangesToFile(raster.LayerName, Structures.LayerSource.MB_TIFFile)
                End If
            End If

            If tsWMS.Visible = True Then
                ' Save WMS image
                Dim BasemapLayerObject As GK_RasterLayer = If(DestMapControl.GetAccessToRasterByTag("BasemapLayer") Is Nothing, Nothing, DestMapControl.GetAccessToRasterByTag("BasemapLayer"))
                If BasemapLayerObject IsNot Nothing Then SaveBasemap.SaveWebmap(DestMapControl, BasemapLayerObject.LayerName, ".tif", False)
            End If
        Else
            ' Layers whose name is not an existing file path go to Save As, which receives the
            ' same sender and event arguments.
            tsbSaveAs_Click(sender, e)
        End If
    End Sub
End Class
