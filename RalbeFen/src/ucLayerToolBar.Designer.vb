Partial Class ucLayerToolBar
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucLayerToolBar))
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.tsLayer = New System.Windows.Forms.ToolStrip()
        Me.tsbRemoveLayer = New System.Windows.Forms.ToolStripButton()
        Me.tsbZoomToLayer = New System.Windows.Forms.ToolStripButton()
        Me.tsbBringFront = New System.Windows.Forms.ToolStripButton()
        Me.tsbSendToBack = New System.Windows.Forms.ToolStripButton()
        Me.tsbSaveAs = New System.Windows.Forms.ToolStripButton()
        Me.tsbButtonSave = New System.Windows.Forms.ToolStripButton()
        Me.tsbLayerVis = New System.Windows.Forms.ToolStripButton()
        Me.tsSurface = New System.Windows.Forms.ToolStrip()
        Me.tsbSurfColorTheme = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsbSurfThematicColor = New System.Windows.Forms.ToolStripButton()
        Me.tsbFixedTheme = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsbFilters = New System.Windows.Forms.ToolStripDropDownButton()
        Me.X3LowPassToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.X5LowPassToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbFill = New System.Windows.Forms.ToolStripDropDownButton()
        Me.X3FillToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.X5FillToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbReplacePixels = New System.Windows.Forms.ToolStripButton()
        Me.tsbThreshold = New System.Windows.Forms.ToolStripButton()
        Me.tsbProperties = New System.Windows.Forms.ToolStripButton()
        Me.tsbCropRaster = New System.Windows.Forms.ToolStripDropDownButton()
        Me.AllVisibleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.JustThisLayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbReduceBoundaryEffect = New System.Windows.Forms.ToolStripDropDownButton()
        Me.mnuBordEff10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBordEff20 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBordEff30 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBordEff45 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBordEff60 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBordEff75 = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnInvertAndMakePositive = New System.Windows.Forms.ToolStripButton()
        Me.tsbIntraLayerMath = New System.Windows.Forms.ToolStripButton()
        Me.tsbCorrelation = New System.Windows.Forms.ToolStripButton()
        Me.tsbCropNulls = New System.Windows.Forms.ToolStripButton()
        Me.cmbInterpSurf = New System.Windows.Forms.ToolStripComboBox()
        Me.cboTransparencySurf = New System.Windows.Forms.ToolStripComboBox()
        Me.tsDrawing = New System.Windows.Forms.ToolStrip()
        Me.tsbDrawStyle = New System.Windows.Forms.ToolStripButton()
        Me.tsbThemeDraw = New System.Windows.Forms.ToolStripButton()
        Me.tsbDrawLabelSettings = New System.Windows.Forms.ToolStripButton()
        Me.tsbDrawObject = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonMoveSelectedObjects = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonExplodePolyPolygon = New System.Windows.Forms.ToolStripButton()
        Me.tsbMultiPoint = New System.Windows.Forms.ToolStripButton()
        Me.tsbVertEdit = New System.Windows.Forms.ToolStripButton()
        Me.tsbDrawCircle = New System.Windows.Forms.ToolStripButton()
        Me.tsbShowTable = New System.Windows.Forms.ToolStripButton()
        Me.tsbDrawProperties = New System.Windows.Forms.ToolStripButton()
        Me.tsbColumnMath = New System.Windows.Forms.ToolStripButton()
        Me.tsbDeleteSelected = New System.Windows.Forms.ToolStripButton()
        Me.tsRGBImage = New System.Windows.Forms.ToolStrip()
        Me.tsbRGBProperties = New System.Windows.Forms.ToolStripButton()
        Me.tsbArrangeLayers = New System.Windows.Forms.ToolStripButton()
        Me.tsbImageEqualize = New System.Windows.Forms.ToolStripButton()
        Me.tsbResetColorBalance = New System.Windows.Forms.ToolStripButton()
        Me.tsbDarken = New System.Windows.Forms.ToolStripButton()
        Me.tsbBrighten = New System.Windows.Forms.ToolStripButton()
        Me.tbbExtractSingle = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tbbExtractRedNDVI = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsbAutoZone = New System.Windows.Forms.ToolStripButton()
        Me.RedNDVIToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GreenNDVIToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VisibleVIToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButtonExtractSID = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ExtractRGBImageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExtractCIRImageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExtractVisVIToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExtractBand1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExtractBand1AndInvertToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExtractRedNDVIToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExtractGreenNDVIToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmbInterpImg = New System.Windows.Forms.ToolStripComboBox()
        Me.cboTransparencyImg = New System.Windows.Forms.ToolStripComboBox()
        Me.tsWMS = New System.Windows.Forms.ToolStrip()
        Me.ToolStripWMSSingleBand = New System.Windows.Forms.ToolStripDropDownButton()
        Me.Band1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Band2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Band3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMBImageAndVegIndex = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsWMSExtractRGB = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsWMSExtractRGBAndVisVI = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsWMSExtractNRG = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsWMSExtractNRGandNDVIR = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsWMSExtractNRGandNDVIG = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStripCurrLayer = New System.Windows.Forms.StatusStrip()
        Me.tsActiveLayerLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.tsLayer.SuspendLayout()
        Me.tsSurface.SuspendLayout()
        Me.tsDrawing.SuspendLayout()
        Me.tsRGBImage.SuspendLayout()
        Me.tsWMS.SuspendLayout()
        Me.StatusStripCurrLayer.SuspendLayout()
        Me.SuspendLayout()
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.AutoSize = True
        Me.FlowLayoutPanel1.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.FlowLayoutPanel1.Controls.Add(Me.tsLayer)
        Me.FlowLayoutPanel1.Controls.Add(Me.tsSurface)
        Me.FlowLayoutPanel1.Controls.Add(Me.tsDrawing)
        Me.FlowLayoutPanel1.Controls.Add(Me.tsRGBImage)
        Me.FlowLayoutPanel1.Controls.Add(Me.tsWMS)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.BottomUp
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 78)
        Me.FlowLayoutPanel1.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(2236, 38)
        Me.FlowLayoutPanel1.TabIndex = 18
        '
        'tsLayer
        '
        Me.tsLayer.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tsLayer.ImageScalingSize = New System.Drawing.Size(28, 28)
        Me.tsLayer.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbRemoveLayer, Me.tsbZoomToLayer, Me.tsbBringFront, Me.tsbSendToBack, Me.tsbSaveAs, Me.tsbButtonSave, Me.tsbLayerVis})
        Me.tsLayer.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.tsLayer.Location = New System.Drawing.Point(0, 0)
        Me.tsLayer.Name = "tsLayer"
        Me.tsLayer.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.tsLayer.Size = New System.Drawing.Size(300, 38)
        Me.tsLayer.TabIndex = 1
        '
        'tsbRemoveLayer
        '
        Me.tsbRemoveLayer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbRemoveLayer.Image = My.Resources.Resources.W95MBX01
        Me.tsbRemoveLayer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbRemoveLayer.Name = "tsbRemoveLayer"
        Me.tsbRemoveLayer.Size = New System.Drawing.Size(32, 35)
        Me.tsbRemoveLayer.ToolTipText = "Remove Layer"
        '
        'tsbZoomToLayer
        '
        Me.tsbZoomToLayer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbZoomToLayer.Image = My.Resources.Resources.zoomLayer
        Me.tsbZoomToLayer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbZoomToLayer.Name = "tsbZoomToLayer"
        Me.tsbZoomToLayer.Size = New System.Drawing.Size(32, 35)
        Me.tsbZoomToLayer.ToolTipText = "Zoom To Layer"
        '
        'tsbBringFront
        '
        Me.tsbBringFront.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbBringFront.Image = My.Resources.Resources.layerToFront
        Me.tsbBringFront.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbBringFront.Name = "tsbBringFront"
        Me.tsbBringFront.Size = New System.Drawing.Size(32, 35)
        Me.tsbBringFront.ToolTipText = "Bring to Front"
        '
        'tsbSendToBack
        '
        Me.tsbSendToBack.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSendToBack.Image = My.Resources.Resources.layerToBack
        Me.tsbSendToBack.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSendToBack.Name = "tsbSendToBack"
        Me.tsbSendToBack.Size = New System.Drawing.Size(32, 35)
        Me.tsbSendToBack.ToolTipText = "Send To Back"
        '
        'tsbSaveAs
        '
        Me.tsbSaveAs.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSaveAs.Image = My.Resources.Resources.DISK061
        Me.tsbSaveAs.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSaveAs.Name = "tsbSaveAs"
        Me.tsbSaveAs.Size = New System.Drawing.Size(32, 35)
        Me.tsbSaveAs.ToolTipText = "Save As"
        '
        'tsbButtonSave
        '
        Me.tsbButtonSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbButtonSave.Image = My.Resources.Resources.DISK06
        Me.tsbButtonSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbButtonSave.Name = "tsbButtonSave"
        Me.tsbButtonSave.Size = New System.Drawing.Size(32, 35)
        Me.tsbButtonSave.Text = "Save Changes"
        '
        'tsbLayerVis
        '
        Me.tsbLayerVis.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbLayerVis.Image = My.Resources.Resources.EyeVisTrue
        Me.tsbLayerVis.ImageTransparentColor = System.Drawing.Color.WhiteSmoke
        Me.tsbLayerVis.Name = "tsbLayerVis"
        Me.tsbLayerVis.Size = New System.Drawing.Size(32, 35)
        Me.tsbLayerVis.ToolTipText = "Layer Visible On/Off"
        '
        'tsSurface
        '
        Me.tsSurface.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tsSurface.ImageScalingSize = New System.Drawing.Size(28, 28)
        Me.tsSurface.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbSurfColorTheme, Me.tsbSurfThematicColor, Me.tsbFixedTheme, Me.tsbFilters, Me.tsbFill, Me.tsbReplacePixels, Me.tsbThreshold, Me.tsbProperties, Me.tsbCropRaster, Me.tsbReduceBoundaryEffect, Me.btnInvertAndMakePositive, Me.tsbIntraLayerMath, Me.tsbCorrelation, Me.tsbCropNulls, Me.cmbInterpSurf, Me.cboTransparencySurf})
        Me.tsSurface.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.tsSurface.Location = New System.Drawing.Point(316, 0)
        Me.tsSurface.Name = "tsSurface"
        Me.tsSurface.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.tsSurface.Size = New System.Drawing.Size(1111, 47)
        Me.tsSurface.TabIndex = 3
        Me.tsSurface.Text = "ToolStrip3"
        Me.tsSurface.Visible = False
        '
        'tsbSurfColorTheme
        '
        Me.tsbSurfColorTheme.Image = My.Resources.Resources.ColorBar
        Me.tsbSurfColorTheme.Name = "tsbSurfColorTheme"
        Me.tsbSurfColorTheme.Size = New System.Drawing.Size(50, 44)
        Me.tsbSurfColorTheme.ToolTipText = "Change Color Theme"
        '
        'tsbSurfThematicColor
        '
        Me.tsbSurfThematicColor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSurfThematicColor.Image = My.Resources.Resources.rainbowico
        Me.tsbSurfThematicColor.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSurfThematicColor.Name = "tsbSurfThematicColor"
        Me.tsbSurfThematicColor.Size = New System.Drawing.Size(32, 44)
        Me.tsbSurfThematicColor.ToolTipText = "Thematic Color"
        '
        'tsbFixedTheme
        '
        Me.tsbFixedTheme.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbFixedTheme.Image = My.Resources.Resources.FixedTheme
        Me.tsbFixedTheme.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbFixedTheme.Name = "tsbFixedTheme"
        Me.tsbFixedTheme.Size = New System.Drawing.Size(50, 44)
        Me.tsbFixedTheme.ToolTipText = "Load Fixed Thematic Table"
        '
        'tsbFilters
        '
        Me.tsbFilters.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbFilters.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.X3LowPassToolStripMenuItem, Me.X5LowPassToolStripMenuItem})
        Me.tsbFilters.Image = My.Resources.Resources.Filter
        Me.tsbFilters.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbFilters.Name = "tsbFilters"
        Me.tsbFilters.Size = New System.Drawing.Size(50, 44)
        Me.tsbFilters.ToolTipText = "Smoothing Filters"
        '
        'X3LowPassToolStripMenuItem
        '
        Me.X3LowPassToolStripMenuItem.Name = "X3LowPassToolStripMenuItem"
        Me.X3LowPassToolStripMenuItem.Size = New System.Drawing.Size(252, 38)
        Me.X3LowPassToolStripMenuItem.Text = "3x3 Low Pass"
        '
        'X5LowPassToolStripMenuItem
        '
        Me.X5LowPassToolStripMenuItem.Name = "X5LowPassToolStripMenuItem"
        Me.X5LowPassToolStripMenuItem.Size = New System.Drawing.Size(252, 38)
        Me.X5LowPassToolStripMenuItem.Text = "5x5 Low Pass"
        '
        'tsbFill
        '
        Me.tsbFill.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbFill.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.X3FillToolStripMenuItem, Me.X5FillToolStripMenuItem})
        Me.tsbFill.Image = My.Resources.Resources.Fill
        Me.tsbFill.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbFill.Name = "tsbFill"
        Me.tsbFill.Size = New System.Drawing.Size(50, 44)
        Me.tsbFill.ToolTipText = "Fill Filters"
        '
        'X3FillToolStripMenuItem
        '
        Me.X3FillToolStripMenuItem.Name = "X3FillToolStripMenuItem"
        Me.X3FillToolStripMenuItem.Size = New System.Drawing.Size(189, 38)
        Me.X3FillToolStripMenuItem.Text = "3x3 Fill"
        '
        'X5FillToolStripMenuItem
        '
        Me.X5FillToolStripMenuItem.Name = "X5FillToolStripMenuItem"
        Me.X5FillToolStripMenuItem.Size = New System.Drawing.Size(189, 38)
        Me.X5FillToolStripMenuItem.Text = "5x5 Fill"
        '
        'tsbReplacePixels
        '
        Me.tsbReplacePixels.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbReplacePixels.Image = My.Resources.Resources.wand
        Me.tsbReplacePixels.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbReplacePixels.Name = "tsbReplacePixels"
        Me.tsbReplacePixels.Size = New System.Drawing.Size(32, 44)
        Me.tsbReplacePixels.Text = "Apply Mod to Selected Polygons"
        '
        'tsbThreshold
        '
        Me.tsbThreshold.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbThreshold.Image = My.Resources.Resources.Thresh
        Me.tsbThreshold.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbThreshold.Name = "tsbThreshold"
        Me.tsbThreshold.Size = New System.Drawing.Size(32, 44)
        Me.tsbThreshold.ToolTipText = "Trim End Values"
        '
        'tsbProperties
        '
        Me.tsbProperties.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbProperties.Image = My.Resources.Resources.properties1
        Me.tsbProperties.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbProperties.Name = "tsbProperties"
        Me.tsbProperties.Size = New System.Drawing.Size(32, 44)
        Me.tsbProperties.ToolTipText = "Surface Properties"
        '
        'tsbCropRaster
        '
        Me.tsbCropRaster.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCropRaster.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AllVisibleToolStripMenuItem, Me.JustThisLayerToolStripMenuItem})
        Me.tsbCropRaster.Image = My.Resources.Resources.ICO00003
        Me.tsbCropRaster.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCropRaster.Name = "tsbCropRaster"
        Me.tsbCropRaster.Size = New System.Drawing.Size(50, 44)
        Me.tsbCropRaster.ToolTipText = "Crop Raster to Selected Polygon"
        '
        'AllVisibleToolStripMenuItem
        '
        Me.AllVisibleToolStripMenuItem.Name = "AllVisibleToolStripMenuItem"
        Me.AllVisibleToolStripMenuItem.Size = New System.Drawing.Size(264, 38)
        Me.AllVisibleToolStripMenuItem.Text = "All Visible"
        '
        'JustThisLayerToolStripMenuItem
        '
        Me.JustThisLayerToolStripMenuItem.Name = "JustThisLayerToolStripMenuItem"
        Me.JustThisLayerToolStripMenuItem.Size = New System.Drawing.Size(264, 38)
        Me.JustThisLayerToolStripMenuItem.Text = "Just this Layer"
        '
        'tsbReduceBoundaryEffect
        '
        Me.tsbReduceBoundaryEffect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbReduceBoundaryEffect.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBordEff10, Me.mnuBordEff20, Me.mnuBordEff30, Me.mnuBordEff45, Me.mnuBordEff60, Me.mnuBordEff75})
        Me.tsbReduceBoundaryEffect.Image = My.Resources.Resources.BoundaryBrush
        Me.tsbReduceBoundaryEffect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbReduceBoundaryEffect.Name = "tsbReduceBoundaryEffect"
        Me.tsbReduceBoundaryEffect.Size = New System.Drawing.Size(50, 44)
        Me.tsbReduceBoundaryEffect.ToolTipText = "Reduce Boundary Effect"
        '
        'mnuBordEff10
        '
        Me.mnuBordEff10.Name = "mnuBordEff10"
        Me.mnuBordEff10.Size = New System.Drawing.Size(141, 38)
        Me.mnuBordEff10.Text = "10"
        '
        'mnuBordEff20
        '
        Me.mnuBordEff20.Name = "mnuBordEff20"
        Me.mnuBordEff20.Size = New System.Drawing.Size(141, 38)
        Me.mnuBordEff20.Text = "20"
        '
        'mnuBordEff30
        '
        Me.mnuBordEff30.Name = "mnuBordEff30"
        Me.mnuBordEff30.Size = New System.Drawing.Size(141, 38)
        Me.mnuBordEff30.Text = "30"
        '
        'mnuBordEff45
        '
        Me.mnuBordEff45.Name = "mnuBordEff45"
        Me.mnuBordEff45.Size = New System.Drawing.Size(141, 38)
        Me.mnuBordEff45.Text = "45"
        '
        'mnuBordEff60
        '
        Me.mnuBordEff60.Name = "mnuBordEff60"
        Me.mnuBordEff60.Size = New System.Drawing.Size(141, 38)
        Me.mnuBordEff60.Text = "60"
        '
        'mnuBordEff75
        '
        Me.mnuBordEff75.Name = "mnuBordEff75"
        Me.mnuBordEff75.Size = New System.Drawing.Size(141, 38)
        Me.mnuBordEff75.Text = "75"
        '
        'btnInvertAndMakePositive
        '
        Me.btnInvertAndMakePositive.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnInvertAndMakePositive.Image = My.Resources.Resources.Invert1
        Me.btnInvertAndMakePositive.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnInvertAndMakePositive.Name = "btnInvertAndMakePositive"
        Me.btnInvertAndMakePositive.Size = New System.Drawing.Size(32, 44)
        Me.btnInvertAndMakePositive.ToolTipText = "Invert"
        '
        'tsbIntraLayerMath
        '
        Me.tsbIntraLayerMath.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbIntraLayerMath.Image = My.Resources.Resources.LayerMath
        Me.tsbIntraLayerMath.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbIntraLayerMath.Name = "tsbIntraLayerMath"
        Me.tsbIntraLayerMath.Size = New System.Drawing.Size(32, 44)
        Me.tsbIntraLayerMath.ToolTipText = "Intra-Layer Math"
        '
        'tsbCorrelation
        '
        Me.tsbCorrelation.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCorrelation.Image = My.Resources.Resources.TableSearch
        Me.tsbCorrelation.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCorrelation.Name = "tsbCorrelation"
        Me.tsbCorrelation.Size = New System.Drawing.Size(32, 44)
        Me.tsbCorrelation.Text = "Correlation"
        Me.tsbCorrelation.ToolTipText = "Calculate Correlation Matrix"
        '
        'tsbCropNulls
        '
        Me.tsbCropNulls.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCropNulls.Image = My.Resources.Resources.cropnulls
        Me.tsbCropNulls.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCropNulls.Name = "tsbCropNulls"
        Me.tsbCropNulls.Size = New System.Drawing.Size(32, 44)
        Me.tsbCropNulls.ToolTipText = "Crop Null Values"
        '
        'cmbInterpSurf
        '
        Me.cmbInterpSurf.DropDownHeight = 100
        Me.cmbInterpSurf.DropDownWidth = 40
        Me.cmbInterpSurf.IntegralHeight = False
        Me.cmbInterpSurf.Items.AddRange(New Object() {"NNeigh", "Bilinear", "Cubic "})
        Me.cmbInterpSurf.Name = "cmbInterpSurf"
        Me.cmbInterpSurf.Size = New System.Drawing.Size(167, 47)
        Me.cmbInterpSurf.ToolTipText = "Interpolation Mode"
        '
        'cboTransparencySurf
        '
        Me.cboTransparencySurf.Items.AddRange(New Object() {"100", "95", "90", "85", "80", "75", "70", "65", "60", "55", "50", "45", "40", "35", "30", "25", "20", "15", "10", "5", "4", "3", "2", "1", "0"})
        Me.cboTransparencySurf.Name = "cboTransparencySurf"
        Me.cboTransparencySurf.Size = New System.Drawing.Size(145, 47)
        '
        'tsDrawing
        '
        Me.tsDrawing.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tsDrawing.ImageScalingSize = New System.Drawing.Size(28, 28)
        Me.tsDrawing.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbDrawStyle, Me.tsbThemeDraw, Me.tsbDrawLabelSettings, Me.tsbDrawObject, Me.ToolStripButtonMoveSelectedObjects, Me.ToolStripButtonExplodePolyPolygon, Me.tsbMultiPoint, Me.tsbVertEdit, Me.tsbDrawCircle, Me.tsbShowTable, Me.tsbDrawProperties, Me.tsbColumnMath, Me.tsbDeleteSelected})
        Me.tsDrawing.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.tsDrawing.Location = New System.Drawing.Point(316, 0)
        Me.tsDrawing.Name = "tsDrawing"
        Me.tsDrawing.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.tsDrawing.Size = New System.Drawing.Size(633, 47)
        Me.tsDrawing.TabIndex = 5
        Me.tsDrawing.Text = "ToolStrip2"
        Me.tsDrawing.Visible = False
        '
        'tsbDrawStyle
        '
        Me.tsbDrawStyle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDrawStyle.Image = My.Resources.Resources.ICO00002
        Me.tsbDrawStyle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDrawStyle.Name = "tsbDrawStyle"
        Me.tsbDrawStyle.Size = New System.Drawing.Size(32, 44)
        Me.tsbDrawStyle.ToolTipText = "Change Draw Style"
        '
        'tsbThemeDraw
        '
        Me.tsbThemeDraw.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbThemeDraw.Image = My.Resources.Resources.rainbowico
        Me.tsbThemeDraw.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbThemeDraw.Name = "tsbThemeDraw"
        Me.tsbThemeDraw.Size = New System.Drawing.Size(32, 44)
        Me.tsbThemeDraw.ToolTipText = "Thematic Draw Settings"
        '
        'tsbDrawLabelSettings
        '
        Me.tsbDrawLabelSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDrawLabelSettings.Image = My.Resources.Resources.FONT02
        Me.tsbDrawLabelSettings.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDrawLabelSettings.Name = "tsbDrawLabelSettings"
        Me.tsbDrawLabelSettings.Size = New System.Drawing.Size(32, 44)
        Me.tsbDrawLabelSettings.ToolTipText = "Change Label Settings"
        '
        'tsbDrawObject
        '
        Me.tsbDrawObject.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDrawObject.Image = My.Resources.Resources.zSHPPoly
        Me.tsbDrawObject.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDrawObject.Name = "tsbDrawObject"
        Me.tsbDrawObject.Size = New System.Drawing.Size(32, 44)
        Me.tsbDrawObject.ToolTipText = "Draw A New Object"
        '
        'ToolStripButtonMoveSelectedObjects
        '
        Me.ToolStripButtonMoveSelectedObjects.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonMoveSelectedObjects.Image = CType(resources.GetObject("ToolStripButtonMoveSelectedObjects.Image"), System.Drawing.Image)
        Me.ToolStripButtonMoveSelectedObjects.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonMoveSelectedObjects.Name = "ToolStripButtonMoveSelectedObjects"
        Me.ToolStripButtonMoveSelectedObjects.Size = New System.Drawing.Size(32, 44)
        Me.ToolStripButtonMoveSelectedObjects.ToolTipText = "Move Selected Objects with Mouse "
        Me.ToolStripButtonMoveSelectedObjects.Visible = False
        '
        'ToolStripButtonExplodePolyPolygon
        '
        Me.ToolStripButtonExplodePolyPolygon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonExplodePolyPolygon.Image = My.Resources.Resources.shape_ungroup
        Me.ToolStripButtonExplodePolyPolygon.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonExplodePolyPolygon.Name = "ToolStripButtonExplodePolyPolygon"
        Me.ToolStripButtonExplodePolyPolygon.Size = New System.Drawing.Size(32, 44)
        Me.ToolStripButtonExplodePolyPolygon.ToolTipText = "Decompose a selected PolyPolygon to its component Polygons"
        '
        'tsbMultiPoint
        '
        Me.tsbMultiPoint.CheckOnClick = True
        Me.tsbMultiPoint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbMultiPoint.Image = My.Resources.Resources.icoMultiPoint
        Me.tsbMultiPoint.ImageTransparentColor = System.Drawing.Color.Silver
        Me.tsbMultiPoint.Name = "tsbMultiPoint"
        Me.tsbMultiPoint.Size = New System.Drawing.Size(32, 44)
        Me.tsbMultiPoint.ToolTipText = "Draw Multiple Points Attributed from a Surface"
        '
        'tsbVertEdit
        '
        Me.tsbVertEdit.CheckOnClick = True
        Me.tsbVertEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbVertEdit.Image = My.Resources.Resources.VertexEdit
        Me.tsbVertEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbVertEdit.Name = "tsbVertEdit"
        Me.tsbVertEdit.Size = New System.Drawing.Size(32, 44)
        Me.tsbVertEdit.ToolTipText = "Move Vertices of a Selected Object"
        '
        'tsbDrawCircle
        '
        Me.tsbDrawCircle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDrawCircle.Image = My.Resources.Resources.brighter
        Me.tsbDrawCircle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDrawCircle.Name = "tsbDrawCircle"
        Me.tsbDrawCircle.Size = New System.Drawing.Size(32, 44)
        Me.tsbDrawCircle.ToolTipText = "Draw a Circle"
        '
        'tsbShowTable
        '
        Me.tsbShowTable.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbShowTable.Image = My.Resources.Resources.Table
        Me.tsbShowTable.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbShowTable.Name = "tsbShowTable"
        Me.tsbShowTable.Size = New System.Drawing.Size(32, 44)
        Me.tsbShowTable.ToolTipText = "Show Table"
        '
        'tsbDrawProperties
        '
        Me.tsbDrawProperties.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDrawProperties.Image = My.Resources.Resources.properties1
        Me.tsbDrawProperties.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDrawProperties.Name = "tsbDrawProperties"
        Me.tsbDrawProperties.Size = New System.Drawing.Size(32, 44)
        Me.tsbDrawProperties.ToolTipText = "Drawing Properties"
        '
        'tsbColumnMath
        '
        Me.tsbColumnMath.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbColumnMath.Image = My.Resources.Resources.LayerMath
        Me.tsbColumnMath.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbColumnMath.Name = "tsbColumnMath"
        Me.tsbColumnMath.Size = New System.Drawing.Size(32, 44)
        Me.tsbColumnMath.ToolTipText = "Perform a Math operation on a Column"
        '
        'tsbDeleteSelected
        '
        Me.tsbDeleteSelected.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDeleteSelected.Image = My.Resources.Resources.Delete
        Me.tsbDeleteSelected.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDeleteSelected.Name = "tsbDeleteSelected"
        Me.tsbDeleteSelected.Size = New System.Drawing.Size(32, 44)
        Me.tsbDeleteSelected.ToolTipText = "Delete Selected Objects"
        '
        'tsRGBImage
        '
        Me.tsRGBImage.ImageScalingSize = New System.Drawing.Size(28, 28)
        Me.tsRGBImage.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbRGBProperties, Me.tsbArrangeLayers, Me.tsbImageEqualize, Me.tsbResetColorBalance, Me.tsbDarken, Me.tsbBrighten, Me.tbbExtractSingle, Me.tbbExtractRedNDVI, Me.tsbAutoZone, Me.ToolStripButtonExtractSID, Me.cmbInterpImg, Me.cboTransparencyImg})
        Me.tsRGBImage.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.tsRGBImage.Location = New System.Drawing.Point(238, 0)
        Me.tsRGBImage.Name = "tsRGBImage"
        Me.tsRGBImage.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.tsRGBImage.Size = New System.Drawing.Size(736, 40)
        Me.tsRGBImage.TabIndex = 4
        Me.tsRGBImage.Visible = False
        '
        'tsbRGBProperties
        '
        Me.tsbRGBProperties.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbRGBProperties.Image = My.Resources.Resources.properties1
        Me.tsbRGBProperties.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbRGBProperties.Name = "tsbRGBProperties"
        Me.tsbRGBProperties.Size = New System.Drawing.Size(32, 37)
        Me.tsbRGBProperties.ToolTipText = "Image Properties"
        '
        'tsbArrangeLayers
        '
        Me.tsbArrangeLayers.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbArrangeLayers.Image = My.Resources.Resources.Layers
        Me.tsbArrangeLayers.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbArrangeLayers.Name = "tsbArrangeLayers"
        Me.tsbArrangeLayers.Size = New System.Drawing.Size(32, 37)
        Me.tsbArrangeLayers.ToolTipText = "Multi-Band Layer Display"
        '
        'tsbImageEqualize
        '
        Me.tsbImageEqualize.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbImageEqualize.Image = My.Resources.Resources.RGBFlat
        Me.tsbImageEqualize.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbImageEqualize.Name = "tsbImageEqualize"
        Me.tsbImageEqualize.Size = New System.Drawing.Size(32, 37)
        Me.tsbImageEqualize.ToolTipText = "Equalize Image Display"
        '
        'tsbResetColorBalance
        '
        Me.tsbResetColorBalance.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbResetColorBalance.Image = My.Resources.Resources.RGB
        Me.tsbResetColorBalance.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbResetColorBalance.Name = "tsbResetColorBalance"
        Me.tsbResetColorBalance.Size = New System.Drawing.Size(32, 37)
        Me.tsbResetColorBalance.ToolTipText = "Reset Color Adjustments"
        '
        'tsbDarken
        '
        Me.tsbDarken.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDarken.Image = My.Resources.Resources.darker
        Me.tsbDarken.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDarken.Name = "tsbDarken"
        Me.tsbDarken.Size = New System.Drawing.Size(32, 37)
        Me.tsbDarken.ToolTipText = "Darken"
        '
        'tsbBrighten
        '
        Me.tsbBrighten.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbBrighten.Image = My.Resources.Resources.brighter
        Me.tsbBrighten.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbBrighten.Name = "tsbBrighten"
        Me.tsbBrighten.Size = New System.Drawing.Size(32, 37)
        Me.tsbBrighten.ToolTipText = "Brighten"
        '
        'tbbExtractSingle
        '
        Me.tbbExtractSingle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbbExtractSingle.Image = My.Resources.Resources.SNG
        Me.tbbExtractSingle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbbExtractSingle.Name = "tbbExtractSingle"
        Me.tbbExtractSingle.Size = New System.Drawing.Size(50, 37)
        Me.tbbExtractSingle.ToolTipText = "Extract NIR Surface"
        '
        'tbbExtractRedNDVI
        '
        Me.tbbExtractRedNDVI.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbbExtractRedNDVI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RedNDVIToolStripMenuItem, Me.GreenNDVIToolStripMenuItem, Me.VisibleVIToolStripMenuItem})
        Me.tbbExtractRedNDVI.Image = My.Resources.Resources.VI
        Me.tbbExtractRedNDVI.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbbExtractRedNDVI.Name = "tbbExtractRedNDVI"
        Me.tbbExtractRedNDVI.Size = New System.Drawing.Size(50, 37)
        Me.tbbExtractRedNDVI.ToolTipText = "Extract Veg Index Surface"
        '
        'tsbAutoZone
        '
        Me.tsbAutoZone.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAutoZone.Image = My.Resources.Resources.EVI
        Me.tsbAutoZone.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAutoZone.Name = "tsbAutoZone"
        Me.tsbAutoZone.Size = New System.Drawing.Size(32, 37)
        Me.tsbAutoZone.ToolTipText = "Extract Auto Zone Surface"
        '
        'RedNDVIToolStripMenuItem
        '
        Me.RedNDVIToolStripMenuItem.Name = "RedNDVIToolStripMenuItem"
        Me.RedNDVIToolStripMenuItem.Size = New System.Drawing.Size(241, 38)
        Me.RedNDVIToolStripMenuItem.Text = "Red NDVI"
        '
        'GreenNDVIToolStripMenuItem
        '
        Me.GreenNDVIToolStripMenuItem.Name = "GreenNDVIToolStripMenuItem"
        Me.GreenNDVIToolStripMenuItem.Size = New System.Drawing.Size(241, 38)
        Me.GreenNDVIToolStripMenuItem.Text = "Green NDVI"
        '
        'VisibleVIToolStripMenuItem
        '
        Me.VisibleVIToolStripMenuItem.Name = "VisibleVIToolStripMenuItem"
        Me.VisibleVIToolStripMenuItem.Size = New System.Drawing.Size(241, 38)
        Me.VisibleVIToolStripMenuItem.Text = "RGB VI"
        '
        'ToolStripButtonExtractSID
        '
        Me.ToolStripButtonExtractSID.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonExtractSID.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExtractRGBImageToolStripMenuItem, Me.ExtractCIRImageToolStripMenuItem, Me.ExtractVisVIToolStripMenuItem, Me.ExtractBand1ToolStripMenuItem, Me.ExtractBand1AndInvertToolStripMenuItem, Me.ExtractRedNDVIToolStripMenuItem, Me.ExtractGreenNDVIToolStripMenuItem})
        Me.ToolStripButtonExtractSID.Image = My.Resources.Resources.Orgchart
        Me.ToolStripButtonExtractSID.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonExtractSID.Name = "ToolStripButtonExtractSID"
        Me.ToolStripButtonExtractSID.Size = New System.Drawing.Size(50, 37)
        '
        'ExtractRGBImageToolStripMenuItem
        '
        Me.ExtractRGBImageToolStripMenuItem.Name = "ExtractRGBImageToolStripMenuItem"
        Me.ExtractRGBImageToolStripMenuItem.Size = New System.Drawing.Size(449, 38)
        Me.ExtractRGBImageToolStripMenuItem.Text = "Extract RGB Image"
        Me.ExtractRGBImageToolStripMenuItem.ToolTipText = "Extract as a Color Image"
        '
        'ExtractCIRImageToolStripMenuItem
        '
        Me.ExtractCIRImageToolStripMenuItem.Name = "ExtractCIRImageToolStripMenuItem"
        Me.ExtractCIRImageToolStripMenuItem.Size = New System.Drawing.Size(449, 38)
        Me.ExtractCIRImageToolStripMenuItem.Text = "Extract CIR Image"
        Me.ExtractCIRImageToolStripMenuItem.ToolTipText = "Use This Method if the Image is a NIR"
        '
        'ExtractVisVIToolStripMenuItem
        '
        Me.ExtractVisVIToolStripMenuItem.Name = "ExtractVisVIToolStripMenuItem"
        Me.ExtractVisVIToolStripMenuItem.Size = New System.Drawing.Size(449, 38)
        Me.ExtractVisVIToolStripMenuItem.Text = "Extract Visible Vegetation Index"
        Me.ExtractVisVIToolStripMenuItem.ToolTipText = "Use This Method if the Image is an RGB Vegetation and you want a Classification o" & _
    "f Vegetation"
        '
        'ExtractBand1ToolStripMenuItem
        '
        Me.ExtractBand1ToolStripMenuItem.Name = "ExtractBand1ToolStripMenuItem"
        Me.ExtractBand1ToolStripMenuItem.Size = New System.Drawing.Size(449, 38)
        Me.ExtractBand1ToolStripMenuItem.Text = "Extract Band 1"
        Me.ExtractBand1ToolStripMenuItem.ToolTipText = "Use This Method if the Image is Bare Soils"
        '
        'ExtractBand1AndInvertToolStripMenuItem
        '
        Me.ExtractBand1AndInvertToolStripMenuItem.Name = "ExtractBand1AndInvertToolStripMenuItem"
        Me.ExtractBand1AndInvertToolStripMenuItem.Size = New System.Drawing.Size(449, 38)
        Me.ExtractBand1AndInvertToolStripMenuItem.Text = "Extract Band 1 and Invert"
        Me.ExtractBand1AndInvertToolStripMenuItem.ToolTipText = "Use This Method if the Image is Vegetation and you want a RED Band Inverted"
        '
        'ExtractRedNDVIToolStripMenuItem
        '
        Me.ExtractRedNDVIToolStripMenuItem.Name = "ExtractRedNDVIToolStripMenuItem"
        Me.ExtractRedNDVIToolStripMenuItem.Size = New System.Drawing.Size(449, 38)
        Me.ExtractRedNDVIToolStripMenuItem.Text = "Extract Red NDVI "
        '
        'ExtractGreenNDVIToolStripMenuItem
        '
        Me.ExtractGreenNDVIToolStripMenuItem.Name = "ExtractGreenNDVIToolStripMenuItem"
        Me.ExtractGreenNDVIToolStripMenuItem.Size = New System.Drawing.Size(449, 38)
        Me.ExtractGreenNDVIToolStripMenuItem.Text = "Extract Green NDVI "
        '
        'cmbInterpImg
        '
        Me.cmbInterpImg.Items.AddRange(New Object() {"NNeigh", "Bilinear", "Cubic "})
        Me.cmbInterpImg.Name = "cmbInterpImg"
        Me.cmbInterpImg.Size = New System.Drawing.Size(167, 40)
        '
        'cboTransparencyImg
        '
        Me.cboTransparencyImg.Items.AddRange(New Object() {"100", "95", "90", "85", "80", "75", "70", "65", "60", "55", "50", "45", "40", "35", "30", "25", "20", "15", "10", "5", "4", "3", "2", "1", "0"})
        Me.cboTransparencyImg.Name = "cboTransparencyImg"
        Me.cboTransparencyImg.Size = New System.Drawing.Size(145, 40)
        '
        'tsWMS
        '
        Me.tsWMS.ImageScalingSize = New System.Drawing.Size(28, 28)
        Me.tsWMS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripWMSSingleBand, Me.ToolStripMBImageAndVegIndex})
        Me.tsWMS.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.tsWMS.Location = New System.Drawing.Point(316, 0)
        Me.tsWMS.Name = "tsWMS"
        Me.tsWMS.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.tsWMS.Size = New System.Drawing.Size(201, 47)
        Me.tsWMS.TabIndex = 21
        Me.tsWMS.Visible = False
        '
        'ToolStripWMSSingleBand
        '
        Me.ToolStripWMSSingleBand.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripWMSSingleBand.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Band1ToolStripMenuItem, Me.Band2ToolStripMenuItem, Me.Band3ToolStripMenuItem})
        Me.ToolStripWMSSingleBand.Image = My.Resources.Resources.SNG
        Me.ToolStripWMSSingleBand.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripWMSSingleBand.Name = "ToolStripWMSSingleBand"
        Me.ToolStripWMSSingleBand.Size = New System.Drawing.Size(50, 44)
        Me.ToolStripWMSSingleBand.ToolTipText = "Extract NIR Surface"
        Me.ToolStripWMSSingleBand.Visible = False
        '
        'Band1ToolStripMenuItem
        '
        Me.Band1ToolStripMenuItem.Name = "Band1ToolStripMenuItem"
        Me.Band1ToolStripMenuItem.Size = New System.Drawing.Size(189, 38)
        Me.Band1ToolStripMenuItem.Text = "Band 1"
        '
        'Band2ToolStripMenuItem
        '
        Me.Band2ToolStripMenuItem.Name = "Band2ToolStripMenuItem"
        Me.Band2ToolStripMenuItem.Size = New System.Drawing.Size(189, 38)
        Me.Band2ToolStripMenuItem.Text = "Band 2"
        '
        'Band3ToolStripMenuItem
        '
        Me.Band3ToolStripMenuItem.Name = "Band3ToolStripMenuItem"
        Me.Band3ToolStripMenuItem.Size = New System.Drawing.Size(189, 38)
        Me.Band3ToolStripMenuItem.Text = "Band 3"
        '
        'ToolStripMBImageAndVegIndex
        '
        Me.ToolStripMBImageAndVegIndex.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripMBImageAndVegIndex.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsWMSExtractRGB, Me.tsWMSExtractRGBAndVisVI, Me.tsWMSExtractNRG, Me.tsWMSExtractNRGandNDVIR, Me.tsWMSExtractNRGandNDVIG})
        Me.ToolStripMBImageAndVegIndex.Image = My.Resources.Resources.Orgchart
        Me.ToolStripMBImageAndVegIndex.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripMBImageAndVegIndex.Name = "ToolStripMBImageAndVegIndex"
        Me.ToolStripMBImageAndVegIndex.Size = New System.Drawing.Size(50, 44)
        Me.ToolStripMBImageAndVegIndex.Text = "Extract NIR and Invert"
        '
        'tsWMSExtractRGB
        '
        Me.tsWMSExtractRGB.Name = "tsWMSExtractRGB"
        Me.tsWMSExtractRGB.Size = New System.Drawing.Size(427, 38)
        Me.tsWMSExtractRGB.Text = "Extract Image"
        Me.tsWMSExtractRGB.ToolTipText = "Extract as a Color Image"
        '
        'tsWMSExtractRGBAndVisVI
        '
        Me.tsWMSExtractRGBAndVisVI.Name = "tsWMSExtractRGBAndVisVI"
        Me.tsWMSExtractRGBAndVisVI.Size = New System.Drawing.Size(427, 38)
        Me.tsWMSExtractRGBAndVisVI.Text = "Extract RGB and VIS VI"
        Me.tsWMSExtractRGBAndVisVI.Visible = False
        '
        'tsWMSExtractNRG
        '
        Me.tsWMSExtractNRG.Name = "tsWMSExtractNRG"
        Me.tsWMSExtractNRG.Size = New System.Drawing.Size(427, 38)
        Me.tsWMSExtractNRG.Text = "Extract NRG Image"
        Me.tsWMSExtractNRG.Visible = False
        '
        'tsWMSExtractNRGandNDVIR
        '
        Me.tsWMSExtractNRGandNDVIR.Name = "tsWMSExtractNRGandNDVIR"
        Me.tsWMSExtractNRGandNDVIR.Size = New System.Drawing.Size(427, 38)
        Me.tsWMSExtractNRGandNDVIR.Text = "Extract NRG and Red NDVI "
        Me.tsWMSExtractNRGandNDVIR.Visible = False
        '
        'tsWMSExtractNRGandNDVIG
        '
        Me.tsWMSExtractNRGandNDVIG.Name = "tsWMSExtractNRGandNDVIG"
        Me.tsWMSExtractNRGandNDVIG.Size = New System.Drawing.Size(427, 38)
        Me.tsWMSExtractNRGandNDVIG.Text = "Extract NRG and Green NDVI "
        Me.tsWMSExtractNRGandNDVIG.Visible = False
        '
        'StatusStripCurrLayer
        '
        Me.StatusStripCurrLayer.AutoSize = False
        Me.StatusStripCurrLayer.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.StatusStripCurrLayer.Dock = System.Windows.Forms.DockStyle.Top
        Me.StatusStripCurrLayer.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusStripCurrLayer.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.StatusStripCurrLayer.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsActiveLayerLabel})
        Me.StatusStripCurrLayer.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.StatusStripCurrLayer.Location = New System.Drawing.Point(0, 0)
        Me.StatusStripCurrLayer.Name = "StatusStripCurrLayer"
        Me.StatusStripCurrLayer.Padding = New System.Windows.Forms.Padding(3, 0, 28, 0)
        Me.StatusStripCurrLayer.Size = New System.Drawing.Size(2236, 44)
        Me.StatusStripCurrLayer.SizingGrip = False
        Me.StatusStripCurrLayer.TabIndex = 19
        Me.StatusStripCurrLayer.Text = "StatusStrip2"
        '
        'tsActiveLayerLabel
        '
        Me.tsActiveLayerLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsActiveLayerLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsActiveLayerLabel.ForeColor = System.Drawing.Color.Red
        Me.tsActiveLayerLabel.Name = "tsActiveLayerLabel"
        Me.tsActiveLayerLabel.Size = New System.Drawing.Size(161, 30)
        Me.tsActiveLayerLabel.Spring = True
        Me.tsActiveLayerLabel.Text = "Active Layer:"
        Me.tsActiveLayerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsActiveLayerLabel.ToolTipText = "Active Layer Information"
        '
        'ucLayerToolBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(192.0!, 192.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.StatusStripCurrLayer)
        Me.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.Name = "ucLayerToolBar"
        Me.Size = New System.Drawing.Size(2236, 116)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.tsLayer.ResumeLayout(False)
        Me.tsLayer.PerformLayout()
        Me.tsSurface.ResumeLayout(False)
        Me.tsSurface.PerformLayout()
        Me.tsDrawing.ResumeLayout(False)
        Me.tsDrawing.PerformLayout()
        Me.tsRGBImage.ResumeLayout(False)
        Me.tsRGBImage.PerformLayout()
        Me.tsWMS.ResumeLayout(False)
        Me.tsWMS.PerformLayout()
        Me.StatusStripCurrLayer.ResumeLayout(False)
        Me.StatusStripCurrLayer.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
