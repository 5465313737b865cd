Partial Class ucDataTree
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucDataTree))
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.ImageFileType = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenuStripRaster = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UnloadRasterMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomToThisLayerMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BringToFrontMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SendToBackMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Filt3x3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Filt5x5ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MedianToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TrimEndValsMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertNullValsMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateContoursMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PerformMathOperationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReProjectToNewUTMZoneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DecimateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateContourPolygonsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CropNullAreasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AppearanceToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AttributesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ThematicColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadColorThemeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveColorThemeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BMPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.JPGWithWorldToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TiffWithWorldToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LatLonGeoTiffToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GeoTiffToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Surfer6GridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Surfer7GridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ESRIFloatGridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GKRasterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GoogleEarthKMZToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RasterRecycleMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsYieldExportToSHP = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsYieldLoadInEditor = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuYield = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UnloadLayerToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateGridToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.FromPointsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FromPolygonsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SurfaceKrigingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MergeAllVisibleBYFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResetAllFlaggedPointsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConcaveHullToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsbRefresh = New System.Windows.Forms.ToolStripButton()
        Me.tsbExplore = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbCreateSHPFromTemplate = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsbNewFolder = New System.Windows.Forms.ToolStripButton()
        Me.tsbNewSHP = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripMenuGrowerDoc = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuIFarmDoc = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuFieldDoc = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbUnlockTree = New System.Windows.Forms.ToolStripButton()
        Me.CreateNewFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStripFolder = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CreateSHPFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExploreThisFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteThisFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FBD1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.SFD1 = New System.Windows.Forms.SaveFileDialog()
        Me.ContextMenuMBRaster = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuUnloadMBRaster = New System.Windows.Forms.ToolStripMenuItem()
        Me.MBRasterBringToFront = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMBRasToFront = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMBRasToBack = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMBZoom2Layer = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuExpBMP = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuExpJPG = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuExpTIF = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReProjectToThisUTMZoneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMBRasterAttributes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBandSel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExtractCurrView = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExtractFromTIF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRecycleMBRaster = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStripDrawing = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UnloadLayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomToThisLayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OrderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BringToFrontToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SendToBackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AppearanceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditLabelsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ColorAndFillToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StandardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ThematicColoringToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateGridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateGridFromPolygonsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateGridFromPointsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SurfaceKrigingToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.UtilitiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConvertPointSHPToPathToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MergeSHPFilesWithZAdjustToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MergeAllVisibleSHPsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AdjustGeoReferenceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportPointFileToLocalProjectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AdjustPointOffsetByHeadingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BufferSelectedPolygonsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenInYieldEditorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SummarizeAnotherLayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UploadBoundarytoAgriImaGISToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GenerateBoundaryToolStripToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GKDrawingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SHPFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KMLFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddToExistingKMLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SendToRecycleBinToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStripWMS = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemExTif = New System.Windows.Forms.ToolStripMenuItem()
        Me.RGBTifWithVISVIToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RGBTifWithRedBandToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NRGTifToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NRGTifWithNIRBandToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NRGTifWithNDVIRToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NRGTifWithGreenNDVIToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemExBmp = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemExJpg = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemRecycleBin = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStripRaster.SuspendLayout()
        Me.ContextMenuYield.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.ContextMenuStripFolder.SuspendLayout()
        Me.ContextMenuMBRaster.SuspendLayout()
        Me.ContextMenuStripDrawing.SuspendLayout()
        Me.ContextMenuStripWMS.SuspendLayout()
        Me.SuspendLayout()
        'TreeView1
        Me.TreeView1.AllowDrop = True
        Me.TreeView1.CheckBoxes = True
        Me.TreeView1.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.FullRowSelect = True
        Me.TreeView1.HideSelection = False
        Me.TreeView1.HotTracking = True
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.ImageList = Me.ImageFileType
        Me.TreeView1.ItemHeight = 18
        Me.TreeView1.LabelEdit = True
        Me.TreeView1.Location = New System.Drawing.Point(0, 0)
        Me.TreeView1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 6)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.Size = New System.Drawing.Size(389, 576)
        Me.TreeView1.Sorted = True
        Me.TreeView1.TabIndex = 21
        'ImageFileType
        Me.ImageFileType.ImageStream = CType(resources.GetObject("ImageFileType.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageFileType.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageFileType.Images.SetKeyName(0, "BMPImage.ICO")
        Me.ImageFileType.Images.SetKeyName(1, "JPEGIMAGE.ICO")
        Me.ImageFileType.Images.SetKeyName(2, "TIFImage.ICO")
        Me.ImageFileType.Images.SetKeyName(3, "RXIIcon.ICO")
        Me.ImageFileType.Images.SetKeyName(4, "SidImage.ICO")
        Me.ImageFileType.Images.SetKeyName(5, "SurferG.ICO")
        Me.ImageFileType.Images.SetKeyName(6, "CompressedImage.ICO")
        Me.ImageFileType.Images.SetKeyName(7, "ECWImage.ICO")
        Me.ImageFileType.Images.SetKeyName(8, "zshppoint.ico")
        Me.ImageFileType.Images.SetKeyName(9, "zshpline.ico")
        Me.ImageFileType.Images.SetKeyName(10, "zSHPPoly.ICO")
        Me.ImageFileType.Images.SetKeyName(11, "CLSDFOLD.ICO")
        Me.ImageFileType.Images.SetKeyName(12, "zshppointz.ico")
        Me.ImageFileType.Images.SetKeyName(13, "zshplinez.ico")
        Me.ImageFileType.Images.SetKeyName(14, "GKYld.ico")
        Me.ImageFileType.Images.SetKeyName(15, "MIF.ICO")
        Me.ImageFileType.Images.SetKeyName(16, "TAB.ICO")
        Me.ImageFileType.Images.SetKeyName(17, "Table.ICO")
        Me.ImageFileType.Images.SetKeyName(18, "AccessIcon.bmp")
        Me.ImageFileType.Images.SetKeyName(19, "j2k.ICO")
        Me.ImageFileType.Images.SetKeyName(20, "OPENFOLD.ICO")
        'ContextMenuStripRaster
        Me.ContextMenuStripRaster.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextMenuStripRaster.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UnloadRasterMenuItem4, Me.ZoomToThisLayerMenuItem, Me.ToolStripMenuItem1, Me.ToolStripMenuItem6, Me.CropNullAreasToolStripMenuItem, Me.AppearanceToolStripMenuItem1, Me.ExportToolStripMenuItem, Me.RasterRecycleMenuItem5})
        Me.ContextMenuStripRaster.Name = "ContextMenuStripRaster"
        Me.ContextMenuStripRaster.Size = New System.Drawing.Size(221, 242)
        'UnloadRasterMenuItem4
        Me.UnloadRasterMenuItem4.Image = My.Resources.Resources.W95MBX01
        Me.UnloadRasterMenuItem4.Name = "UnloadRasterMenuItem4"
        Me.UnloadRasterMenuItem4.Size = New System.Drawing.Size(220, 30)
        Me.UnloadRasterMenuItem4.Text = "Unload Layer"
        'ZoomToThisLayerMenuItem
        Me.ZoomToThisLayerMenuItem.Image = My.Resources.Resources.zoomLayer
        Me.ZoomToThisLayerMenuItem.Name = "ZoomToThisLayerMenuItem"
        Me.ZoomToThisLayerMenuItem.Size = New System.Drawing.Size(220, 30)
        Me.ZoomToThisLayerMenuItem.Text = "Zoom To This Layer"
        'ToolStripMenuItem1
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BringToFrontMenuItem2, Me.SendToBackMenuItem3})
        Me.ToolStripMenuItem1.Image = My.Resources.Resources.Layers
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(220, 30)
        Me.ToolStripMenuItem1.Text = "Order"
        'BringToFrontMenuItem2
        Me.BringToFrontMenuItem2.Image = My.Resources.Resources.layerToFront
        Me.BringToFrontMenuItem2.Name = "BringToFrontMenuItem2"
        Me.BringToFrontMenuItem2.Size = New System.Drawing.Size(175, 26)
        Me.BringToFrontMenuItem2.Text = "Bring to Front"
        'SendToBackMenuItem3
        Me.SendToBackMenuItem3.Image = My.Resources.Resources.layerToBack
        Me.SendToBackMenuItem3.Name = "SendToBackMenuItem3"
        Me.SendToBackMenuItem3.Size = New System.Drawing.Size(175, 26)
        Me.SendToBackMenuItem3.Text = "Send To Back"
        'ToolStripMenuItem6
        Me.ToolStripMenuItem6.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem8, Me.TrimEndValsMenuItem11, Me.InsertNullValsMenuItem7, Me.CreateContoursMenuItem9, Me.PerformMathOperationToolStripMenuItem, Me.ReProjectToNewUTMZoneToolStripMenuItem, Me.DecimateToolStripMenuItem, Me.CreateContourPolygonsToolStripMenuItem})
        Me.ToolStripMenuItem6.Image = My.Resources.Resources.WRENCH
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(220, 30)
        Me.ToolStripMenuItem6.Text = "Utilities"
        'ToolStripMenuItem8
        Me.ToolStripMenuItem8.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Filt3x3ToolStripMenuItem, Me.Filt5x5ToolStripMenuItem, Me.MedianToolStripMenuItem})
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(274, 26)
        Me.ToolStripMenuItem8.Text = "Filters"
        'Filt3x3ToolStripMenuItem
        Me.Filt3x3ToolStripMenuItem.Name = "Filt3x3ToolStripMenuItem"
        Me.Filt3x3ToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.Filt3x3ToolStripMenuItem.Text = "3x3 Filter"
        'Filt5x5ToolStripMenuItem
        Me.Filt5x5ToolStripMenuItem.Name = "Filt5x5ToolStripMenuItem"
        Me.Filt5x5ToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.Filt5x5ToolStripMenuItem.Text = "5x5 Filter"
        'MedianToolStripMenuItem
        Me.MedianToolStripMenuItem.Name = "MedianToolStripMenuItem"
        Me.MedianToolStripMenuItem.Size = New System.Drawing.Size(171, 26)
        Me.MedianToolStripMenuItem.Text = "Median Filter"
        'TrimEndValsMenuItem11
        Me.TrimEndValsMenuItem11.Name = "TrimEndValsMenuItem11"
        Me.TrimEndValsMenuItem11.Size = New System.Drawing.Size(274, 26)
        Me.TrimEndValsMenuItem11.Text = "Trim End Values"
        'InsertNullValsMenuItem7
        Me.InsertNullValsMenuItem7.Name = "InsertNullValsMenuItem7"
        Me.InsertNullValsMenuItem7.Size = New System.Drawing.Size(274, 26)
        Me.InsertNullValsMenuItem7.Text = "Insert Null Value"
        'CreateContoursMenuItem9
        Me.CreateContoursMenuItem9.Name = "CreateContoursMenuItem9"
        Me.CreateContoursMenuItem9.Size = New System.Drawing.Size(274, 26)
        Me.CreateContoursMenuItem9.Text = "Create Contours"
        Me.CreateContoursMenuItem9.Visible = False
        'PerformMathOperationToolStripMenuItem
        Me.PerformMathOperationToolStripMenuItem.Image = My.Resources.Resources.LayerMath
        Me.PerformMathOperationToolStripMenuItem.Name = "PerformMathOperationToolStripMenuItem"
        Me.PerformMathOperationToolStripMenuItem.Size = New System.Drawing.Size(274, 26)
        Me.PerformMathOperationToolStripMenuItem.Text = "Intra Layer Math"
        'ReProjectToNewUTMZoneToolStripMenuItem
        Me.ReProjectToNewUTMZoneToolStripMenuItem.Image = My.Resources.Resources.W95MBX04
        Me.ReProjectToNewUTMZoneToolStripMenuItem.Name = "ReProjectToNewUTMZoneToolStripMenuItem"
        Me.ReProjectToNewUTMZoneToolStripMenuItem.Size = New System.Drawing.Size(274, 26)
        Me.ReProjectToNewUTMZoneToolStripMenuItem.Text = "Re-Project to This UTM Zone"
        'DecimateToolStripMenuItem
        Me.DecimateToolStripMenuItem.Image = My.Resources.Resources.RGBFlat
        Me.DecimateToolStripMenuItem.Name = "DecimateToolStripMenuItem"
        Me.DecimateToolStripMenuItem.Size = New System.Drawing.Size(274, 26)
        Me.DecimateToolStripMenuItem.Text = "Decimate"
        Me.DecimateToolStripMenuItem.ToolTipText = "Updates the Raster to reduce the number of unique values to the  Number of Colors " & _
    "Displayed"
        'CreateContourPolygonsToolStripMenuItem
        Me.CreateContourPolygonsToolStripMenuItem.Name = "CreateContourPolygonsToolStripMenuItem"
        Me.CreateContourPolygonsToolStripMenuItem.Size = New System.Drawing.Size(274, 26)
        Me.CreateContourPolygonsToolStripMenuItem.Text = "Create Contour Polygons"
        'CropNullAreasToolStripMenuItem
        Me.CropNullAreasToolStripMenuItem.Image = My.Resources.Resources.cropnulls
        Me.CropNullAreasToolStripMenuItem.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CropNullAreasToolStripMenuItem.Name = "CropNullAreasToolStripMenuItem"
        Me.CropNullAreasToolStripMenuItem.Padding = New System.Windows.Forms.Padding(0)
        Me.CropNullAreasToolStripMenuItem.Size = New System.Drawing.Size(220, 28)
        Me.CropNullAreasToolStripMenuItem.Text = "Crop Null Areas"
        'AppearanceToolStripMenuItem1
        Me.AppearanceToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AttributesToolStripMenuItem, Me.ThematicColorToolStripMenuItem, Me.LoadColorThemeToolStripMenuItem, Me.SaveColorThemeToolStripMenuItem})
        Me.AppearanceToolStripMenuItem1.Image = My.Resources.Resources.properties
        Me.AppearanceToolStripMenuItem1.Name = "AppearanceToolStripMenuItem1"
        Me.AppearanceToolStripMenuItem1.Size = New System.Drawing.Size(220, 30)
        Me.AppearanceToolStripMenuItem1.Text = "Appearance"
        'AttributesToolStripMenuItem
        Me.AttributesToolStripMenuItem.Image = My.Resources.Resources.properties
        Me.AttributesToolStripMenuItem.Name = "AttributesToolStripMenuItem"
        Me.AttributesToolStripMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.AttributesToolStripMenuItem.Text = "Attributes"
        'ThematicColorToolStripMenuItem
        Me.ThematicColorToolStripMenuItem.Image = My.Resources.Resources.ICO00003
        Me.ThematicColorToolStripMenuItem.Name = "ThematicColorToolStripMenuItem"
        Me.ThematicColorToolStripMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.ThematicColorToolStripMenuItem.Text = "Color By Value"
        'LoadColorThemeToolStripMenuItem
        Me.LoadColorThemeToolStripMenuItem.Image = My.Resources.Resources.ColorBar
        Me.LoadColorThemeToolStripMenuItem.Name = "LoadColorThemeToolStripMenuItem"
        Me.LoadColorThemeToolStripMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.LoadColorThemeToolStripMenuItem.Text = "Load Color Theme"
        'SaveColorThemeToolStripMenuItem
        Me.SaveColorThemeToolStripMenuItem.Name = "SaveColorThemeToolStripMenuItem"
        Me.SaveColorThemeToolStripMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.SaveColorThemeToolStripMenuItem.Text = "Save Color Theme"
        'ExportToolStripMenuItem
        Me.ExportToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BMPToolStripMenuItem, Me.JPGWithWorldToolStripMenuItem, Me.TiffWithWorldToolStripMenuItem, Me.LatLonGeoTiffToolStripMenuItem, Me.GeoTiffToolStripMenuItem, Me.Surfer6GridToolStripMenuItem, Me.Surfer7GridToolStripMenuItem, Me.ESRIFloatGridToolStripMenuItem, Me.GKRasterToolStripMenuItem, Me.GoogleEarthKMZToolStripMenuItem})
        Me.ExportToolStripMenuItem.Image = My.Resources.Resources.DISK06
        Me.ExportToolStripMenuItem.Name = "ExportToolStripMenuItem"
        Me.ExportToolStripMenuItem.Size = New System.Drawing.Size(220, 30)
        Me.ExportToolStripMenuItem.Text = "Save As"
        'BMPToolStripMenuItem
        Me.BMPToolStripMenuItem.Name = "BMPToolStripMenuItem"
        Me.BMPToolStripMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.BMPToolStripMenuItem.Text = "BMP with World"
        'JPGWithWorldToolStripMenuItem
        Me.JPGWithWorldToolStripMenuItem.Name = "JPGWithWorldToolStripMenuItem"
        Me.JPGWithWorldToolStripMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.JPGWithWorldToolStripMenuItem.Text = "JPG with World"
        'TiffWithWorldToolStripMenuItem
        Me.TiffWithWorldToolStripMenuItem.Name = "TiffWithWorldToolStripMenuItem"
        Me.TiffWithWorldToolStripMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.TiffWithWorldToolStripMenuItem.Text = "TIF with World"
        Me.TiffWithWorldToolStripMenuItem.Visible = False
        'LatLonGeoTiffToolStripMenuItem
        Me.LatLonGeoTiffToolStripMenuItem.Name = "LatLonGeoTiffToolStripMenuItem"
        Me.LatLonGeoTiffToolStripMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.LatLonGeoTiffToolStripMenuItem.Text = "Lat Lon GeoTiff"
        'GeoTiffToolStripMenuItem
        Me.GeoTiffToolStripMenuItem.Name = "GeoTiffToolStripMenuItem"
        Me.GeoTiffToolStripMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.GeoTiffToolStripMenuItem.Text = "UTM GeoTiff"
        'Surfer6GridToolStripMenuItem
        Me.Surfer6GridToolStripMenuItem.Name = "Surfer6GridToolStripMenuItem"
        Me.Surfer6GridToolStripMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.Surfer6GridToolStripMenuItem.Text = "Surfer 6 Grid"
        'Surfer7GridToolStripMenuItem
        Me.Surfer7GridToolStripMenuItem.Name = "Surfer7GridToolStripMenuItem"
        Me.Surfer7GridToolStripMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.Surfer7GridToolStripMenuItem.Text = "Surfer 7 Grid"
        Me.Surfer7GridToolStripMenuItem.Visible = False
        'ESRIFloatGridToolStripMenuItem
        Me.ESRIFloatGridToolStripMenuItem.Enabled = False
        Me.ESRIFloatGridToolStripMenuItem.Name = "ESRIFloatGridToolStripMenuItem"
        Me.ESRIFloatGridToolStripMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.ESRIFloatGridToolStripMenuItem.Text = "ESRI Float Grid"
        Me.ESRIFloatGridToolStripMenuItem.Visible = False
        'GKRasterToolStripMenuItem
        Me.GKRasterToolStripMenuItem.Name = "GKRasterToolStripMenuItem"
        Me.GKRasterToolStripMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.GKRasterToolStripMenuItem.Text = "GK Raster"
        Me.GKRasterToolStripMenuItem.Visible = False
        'GoogleEarthKMZToolStripMenuItem
        Me.GoogleEarthKMZToolStripMenuItem.Name = "GoogleEarthKMZToolStripMenuItem"
        Me.GoogleEarthKMZToolStripMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.GoogleEarthKMZToolStripMenuItem.Text = "Google Earth KMZ"
        'RasterRecycleMenuItem5
        Me.RasterRecycleMenuItem5.Image = CType(resources.GetObject("RasterRecycleMenuItem5.Image"), System.Drawing.Image)
        Me.RasterRecycleMenuItem5.Name = "RasterRecycleMenuItem5"
        Me.RasterRecycleMenuItem5.Size = New System.Drawing.Size(220, 30)
        Me.RasterRecycleMenuItem5.Text = "Send To Recycle Bin"
        'tsYieldExportToSHP
        Me.tsYieldExportToSHP.Image = My.Resources.Resources.DISK06
        Me.tsYieldExportToSHP.Name = "tsYieldExportToSHP"
        Me.tsYieldExportToSHP.Size = New System.Drawing.Size(247, 30)
        Me.tsYieldExportToSHP.Text = "Export SHP File"
        'tsYieldLoadInEditor
        Me.tsYieldLoadInEditor.Image = My.Resources.Resources.TRANSFRM
        Me.tsYieldLoadInEditor.Name = "tsYieldLoadInEditor"
        Me.tsYieldLoadInEditor.Size = New System.Drawing.Size(247, 30)
        Me.tsYieldLoadInEditor.Text = "Load In Yield Editor"
        'ContextMenuYield
        Me.ContextMenuYield.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextMenuYield.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UnloadLayerToolStripMenuItem1, Me.tsYieldLoadInEditor, Me.tsYieldExportToSHP, Me.CreateGridToolStripMenuItem1, Me.MergeAllVisibleBYFToolStripMenuItem, Me.ResetAllFlaggedPointsToolStripMenuItem, Me.ConcaveHullToolStripMenuItem})
        Me.ContextMenuYield.Name = "ContextMenuYield"
        Me.ContextMenuYield.Size = New System.Drawing.Size(248, 214)
        'UnloadLayerToolStripMenuItem1
        Me.UnloadLayerToolStripMenuItem1.Image = My.Resources.Resources.RedX
        Me.UnloadLayerToolStripMenuItem1.Name = "UnloadLayerToolStripMenuItem1"
        Me.UnloadLayerToolStripMenuItem1.Size = New System.Drawing.Size(247, 30)
        Me.UnloadLayerToolStripMenuItem1.Text = "Unload Layer"
        'CreateGridToolStripMenuItem1
        Me.CreateGridToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FromPointsToolStripMenuItem, Me.FromPolygonsToolStripMenuItem, Me.SurfaceKrigingToolStripMenuItem})
        Me.CreateGridToolStripMenuItem1.Image = My.Resources.Resources.SurferG
        Me.CreateGridToolStripMenuItem1.Name = "CreateGridToolStripMenuItem1"
        Me.CreateGridToolStripMenuItem1.Size = New System.Drawing.Size(247, 30)
        Me.CreateGridToolStripMenuItem1.Text = "Create Grid"
        'FromPointsToolStripMenuItem
        Me.FromPointsToolStripMenuItem.Name = "FromPointsToolStripMenuItem"
        Me.FromPointsToolStripMenuItem.Size = New System.Drawing.Size(185, 26)
        Me.FromPointsToolStripMenuItem.Text = "From Points"
        'FromPolygonsToolStripMenuItem
        Me.FromPolygonsToolStripMenuItem.Name = "FromPolygonsToolStripMenuItem"
        Me.FromPolygonsToolStripMenuItem.Size = New System.Drawing.Size(185, 26)
        Me.FromPolygonsToolStripMenuItem.Text = "From Polygons"
        'SurfaceKrigingToolStripMenuItem
        Me.SurfaceKrigingToolStripMenuItem.Name = "SurfaceKrigingToolStripMenuItem"
        Me.SurfaceKrigingToolStripMenuItem.Size = New System.Drawing.Size(185, 26)
        Me.SurfaceKrigingToolStripMenuItem.Text = "Surface Kriging"
        Me.SurfaceKrigingToolStripMenuItem.Visible = False
        'MergeAllVisibleBYFToolStripMenuItem
        Me.MergeAllVisibleBYFToolStripMenuItem.Image = My.Resources.Resources.cropnulls
        Me.MergeAllVisibleBYFToolStripMenuItem.Name = "MergeAllVisibleBYFToolStripMenuItem"
        Me.MergeAllVisibleBYFToolStripMenuItem.Size = New System.Drawing.Size(247, 30)
        Me.MergeAllVisibleBYFToolStripMenuItem.Text = "Merge All Visible BYF"
        'ResetAllFlaggedPointsToolStripMenuItem
        Me.ResetAllFlaggedPointsToolStripMenuItem.Image = CType(resources.GetObject("ResetAllFlaggedPointsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ResetAllFlaggedPointsToolStripMenuItem.Name = "ResetAllFlaggedPointsToolStripMenuItem"
        Me.ResetAllFlaggedPointsToolStripMenuItem.Size = New System.Drawing.Size(247, 30)
        Me.ResetAllFlaggedPointsToolStripMenuItem.Text = "Reset All Flagged Points"
        'ConcaveHullToolStripMenuItem
        Me.ConcaveHullToolStripMenuItem.Image = My.Resources.Resources.measurepoly
        Me.ConcaveHullToolStripMenuItem.Name = "ConcaveHullToolStripMenuItem"
        Me.ConcaveHullToolStripMenuItem.Size = New System.Drawing.Size(247, 30)
        Me.ConcaveHullToolStripMenuItem.Text = "Generate a Boundary"
        'ToolStrip1
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStrip1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbRefresh, Me.tsbExplore, Me.toolStripSeparator, Me.tsbCreateSHPFromTemplate, Me.tsbNewFolder, Me.tsbNewSHP, Me.toolStripSeparator1, Me.ToolStripDropDownButton1, Me.tsbUnlockTree})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 576)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(389, 39)
        Me.ToolStrip1.TabIndex = 22
        Me.ToolStrip1.Text = "ToolStrip1"
        'tsbRefresh
        Me.tsbRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbRefresh.Image = My.Resources.Resources.Refresh
        Me.tsbRefresh.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.tsbRefresh.ImageTransparentColor = System.Drawing.Color.Silver
        Me.tsbRefresh.Name = "tsbRefresh"
        Me.tsbRefresh.Size = New System.Drawing.Size(36, 36)
        Me.tsbRefresh.ToolTipText = "Refresh Tree"
        'tsbExplore
        Me.tsbExplore.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbExplore.Image = My.Resources.Resources.EXPLORER
        Me.tsbExplore.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbExplore.Name = "tsbExplore"
        Me.tsbExplore.Size = New System.Drawing.Size(36, 36)
        Me.tsbExplore.ToolTipText = "Explore This Folder"
        'toolStripSeparator
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 39)
        'tsbCreateSHPFromTemplate
        Me.tsbCreateSHPFromTemplate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCreateSHPFromTemplate.Image = My.Resources.Resources.NewFile
        Me.tsbCreateSHPFromTemplate.ImageTransparentColor = System.Drawing.Color.Silver
        Me.tsbCreateSHPFromTemplate.Name = "tsbCreateSHPFromTemplate"
        Me.tsbCreateSHPFromTemplate.Size = New System.Drawing.Size(46, 36)
        Me.tsbCreateSHPFromTemplate.Text = "ToolStripButton2"
        Me.tsbCreateSHPFromTemplate.ToolTipText = "Create New Layer From Template"
        'tsbNewFolder
        Me.tsbNewFolder.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbNewFolder.Image = My.Resources.Resources.FOLDER03
        Me.tsbNewFolder.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbNewFolder.Name = "tsbNewFolder"
        Me.tsbNewFolder.Size = New System.Drawing.Size(36, 36)
        Me.tsbNewFolder.Text = "&Copy"
        Me.tsbNewFolder.ToolTipText = "Create New Folder"
        'tsbNewSHP
        Me.tsbNewSHP.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbNewSHP.Image = My.Resources.Resources.NewSHP
        Me.tsbNewSHP.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbNewSHP.Name = "tsbNewSHP"
        Me.tsbNewSHP.Size = New System.Drawing.Size(36, 36)
        Me.tsbNewSHP.ToolTipText = "Create New SHP File"
        'toolStripSeparator1
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        'ToolStripDropDownButton1
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuGrowerDoc, Me.ToolStripMenuIFarmDoc, Me.ToolStripMenuFieldDoc})
        Me.ToolStripDropDownButton1.Image = CType(resources.GetObject("ToolStripDropDownButton1.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(46, 36)
        Me.ToolStripDropDownButton1.Text = "ToolStripDropDownButton1"
        'ToolStripMenuGrowerDoc
        Me.ToolStripMenuGrowerDoc.Name = "ToolStripMenuGrowerDoc"
        Me.ToolStripMenuGrowerDoc.Size = New System.Drawing.Size(196, 26)
        Me.ToolStripMenuGrowerDoc.Text = "Grower Document"
        'ToolStripMenuIFarmDoc
        Me.ToolStripMenuIFarmDoc.Name = "ToolStripMenuIFarmDoc"
        Me.ToolStripMenuIFarmDoc.Size = New System.Drawing.Size(196, 26)
        Me.ToolStripMenuIFarmDoc.Text = "Farm Document"
        'ToolStripMenuFieldDoc
        Me.ToolStripMenuFieldDoc.Name = "ToolStripMenuFieldDoc"
        Me.ToolStripMenuFieldDoc.Size = New System.Drawing.Size(196, 26)
        Me.ToolStripMenuFieldDoc.Text = "Field Document"
        'tsbUnlockTree
        Me.tsbUnlockTree.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbUnlockTree.Image = My.Resources.Resources.SECUR02A
        Me.tsbUnlockTree.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbUnlockTree.Name = "tsbUnlockTree"
        Me.tsbUnlockTree.Size = New System.Drawing.Size(36, 36)
        Me.tsbUnlockTree.Text = "ToolStripButton1"
        Me.tsbUnlockTree.ToolTipText = "If the Tree is greyed out because a layer load failed for some reason, this will " & _
    "unlock it."
        'CreateNewFolderToolStripMenuItem
        Me.CreateNewFolderToolStripMenuItem.Name = "CreateNewFolderToolStripMenuItem"
        Me.CreateNewFolderToolStripMenuItem.Size = New System.Drawing.Size(219, 26)
        Me.CreateNewFolderToolStripMenuItem.Text = "Create New Folder"
        'ContextMenuStripFolder
        Me.ContextMenuStripFolder.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextMenuStripFolder.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CreateNewFolderToolStripMenuItem, Me.CreateSHPFileToolStripMenuItem, Me.ExploreThisFolderToolStripMenuItem, Me.DeleteThisFolderToolStripMenuItem})
        Me.ContextMenuStripFolder.Name = "ContextMenuStripFolder"
        Me.ContextMenuStripFolder.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ContextMenuStripFolder.Size = New System.Drawing.Size(220, 108)
        'CreateSHPFileToolStripMenuItem
        Me.CreateSHPFileToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Silver
        Me.CreateSHPFileToolStripMenuItem.Name = "CreateSHPFileToolStripMenuItem"
        Me.CreateSHPFileToolStripMenuItem.Size = New System.Drawing.Size(219, 26)
        Me.CreateSHPFileToolStripMenuItem.Text = "Create New SHP File"
        'ExploreThisFolderToolStripMenuItem
        Me.ExploreThisFolderToolStripMenuItem.Name = "ExploreThisFolderToolStripMenuItem"
        Me.ExploreThisFolderToolStripMenuItem.Size = New System.Drawing.Size(219, 26)
        Me.ExploreThisFolderToolStripMenuItem.Text = "Explore This Folder"
        'DeleteThisFolderToolStripMenuItem
        Me.DeleteThisFolderToolStripMenuItem.Name = "DeleteThisFolderToolStripMenuItem"
        Me.DeleteThisFolderToolStripMenuItem.Size = New System.Drawing.Size(219, 26)
        Me.DeleteThisFolderToolStripMenuItem.Text = "Delete this Folder"
        'ContextMenuMBRaster
        Me.ContextMenuMBRaster.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextMenuMBRaster.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUnloadMBRaster, Me.MBRasterBringToFront, Me.mnuMBZoom2Layer, Me.MenuItem1, Me.ToolStripMenuItem2, Me.MenuItem9, Me.mnuExtractCurrView, Me.mnuExtractFromTIF, Me.mnuRecycleMBRaster})
        Me.ContextMenuMBRaster.Name = "ContextMenuMBRaster"
        Me.ContextMenuMBRaster.Size = New System.Drawing.Size(282, 274)
        'mnuUnloadMBRaster
        Me.mnuUnloadMBRaster.Image = My.Resources.Resources.W95MBX01
        Me.mnuUnloadMBRaster.Name = "mnuUnloadMBRaster"
        Me.mnuUnloadMBRaster.Size = New System.Drawing.Size(281, 30)
        Me.mnuUnloadMBRaster.Text = "Unload"
        'MBRasterBringToFront
        Me.MBRasterBringToFront.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMBRasToFront, Me.mnuMBRasToBack})
        Me.MBRasterBringToFront.Image = My.Resources.Resources.layerToFront
        Me.MBRasterBringToFront.Name = "MBRasterBringToFront"
        Me.MBRasterBringToFront.Size = New System.Drawing.Size(281, 30)
        Me.MBRasterBringToFront.Text = "Order"
        'mnuMBRasToFront
        Me.mnuMBRasToFront.Name = "mnuMBRasToFront"
        Me.mnuMBRasToFront.Size = New System.Drawing.Size(177, 26)
        Me.mnuMBRasToFront.Text = "Bring To Front"
        'mnuMBRasToBack
        Me.mnuMBRasToBack.Name = "mnuMBRasToBack"
        Me.mnuMBRasToBack.Size = New System.Drawing.Size(177, 26)
        Me.mnuMBRasToBack.Text = "Send To Back"
        'mnuMBZoom2Layer
        Me.mnuMBZoom2Layer.Image = My.Resources.Resources.zoomLayer
        Me.mnuMBZoom2Layer.Name = "mnuMBZoom2Layer"
        Me.mnuMBZoom2Layer.Size = New System.Drawing.Size(281, 30)
        Me.mnuMBZoom2Layer.Text = "Zoom To This Layer"
        'MenuItem1
        Me.MenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuExpBMP, Me.MenuExpJPG, Me.MenuExpTIF})
        Me.MenuItem1.Image = CType(resources.GetObject("MenuItem1.Image"), System.Drawing.Image)
        Me.MenuItem1.Name = "MenuItem1"
        Me.MenuItem1.Size = New System.Drawing.Size(281, 30)
        Me.MenuItem1.Text = "Export"
        'MenuExpBMP
        Me.MenuExpBMP.Image = My.Resources.Resources.BMPImage
        Me.MenuExpBMP.Name = "MenuExpBMP"
        Me.MenuExpBMP.Size = New System.Drawing.Size(172, 26)
        Me.MenuExpBMP.Text = "BMP  / World"
        'MenuExpJPG
        Me.MenuExpJPG.Image = My.Resources.Resources.JPEGIMAGE
        Me.MenuExpJPG.Name = "MenuExpJPG"
        Me.MenuExpJPG.Size = New System.Drawing.Size(172, 26)
        Me.MenuExpJPG.Text = "JPG  / World"
        'MenuExpTIF
        Me.MenuExpTIF.Image = My.Resources.Resources.TIFImage
        Me.MenuExpTIF.Name = "MenuExpTIF"
        Me.MenuExpTIF.Size = New System.Drawing.Size(172, 26)
        Me.MenuExpTIF.Text = "TIF / World"
        Me.MenuExpTIF.Visible = False
        'ToolStripMenuItem2
        Me.ToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ReProjectToThisUTMZoneToolStripMenuItem})
        Me.ToolStripMenuItem2.Image = My.Resources.Resources.WRENCH
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(281, 30)
        Me.ToolStripMenuItem2.Text = "Utility"
        'ReProjectToThisUTMZoneToolStripMenuItem
        Me.ReProjectToThisUTMZoneToolStripMenuItem.Name = "ReProjectToThisUTMZoneToolStripMenuItem"
        Me.ReProjectToThisUTMZoneToolStripMenuItem.Size = New System.Drawing.Size(274, 26)
        Me.ReProjectToThisUTMZoneToolStripMenuItem.Text = "Re-Project to This UTM Zone"
        'MenuItem9
        Me.MenuItem9.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMBRasterAttributes, Me.mnuBandSel})
        Me.MenuItem9.Image = My.Resources.Resources.properties
        Me.MenuItem9.Name = "MenuItem9"
        Me.MenuItem9.Size = New System.Drawing.Size(281, 30)
        Me.MenuItem9.Text = "Settings"
        'mnuMBRasterAttributes
        Me.mnuMBRasterAttributes.Image = My.Resources.Resources.properties1
        Me.mnuMBRasterAttributes.Name = "mnuMBRasterAttributes"
        Me.mnuMBRasterAttributes.Size = New System.Drawing.Size(171, 26)
        Me.mnuMBRasterAttributes.Text = "Attributes"
        'mnuBandSel
        Me.mnuBandSel.Image = My.Resources.Resources.Layers
        Me.mnuBandSel.Name = "mnuBandSel"
        Me.mnuBandSel.Size = New System.Drawing.Size(171, 26)
        Me.mnuBandSel.Text = "Band Display"
        'mnuExtractCurrView
        Me.mnuExtractCurrView.Image = My.Resources.Resources.j2k
        Me.mnuExtractCurrView.Name = "mnuExtractCurrView"
        Me.mnuExtractCurrView.Size = New System.Drawing.Size(281, 30)
        Me.mnuExtractCurrView.Text = "Extract Current View(SID/JP2)"
        'mnuExtractFromTIF
        Me.mnuExtractFromTIF.Image = My.Resources.Resources.TIFImage
        Me.mnuExtractFromTIF.Name = "mnuExtractFromTIF"
        Me.mnuExtractFromTIF.Size = New System.Drawing.Size(281, 30)
        Me.mnuExtractFromTIF.Text = "Extract From TIF"
        'mnuRecycleMBRaster
        Me.mnuRecycleMBRaster.Image = CType(resources.GetObject("mnuRecycleMBRaster.Image"), System.Drawing.Image)
        Me.mnuRecycleMBRaster.Name = "mnuRecycleMBRaster"
        Me.mnuRecycleMBRaster.Size = New System.Drawing.Size(281, 30)
        Me.mnuRecycleMBRaster.Text = "Send To Recycle Bin"
        'ContextMenuStripDrawing
        Me.ContextMenuStripDrawing.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextMenuStripDrawing.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UnloadLayerToolStripMenuItem, Me.ZoomToThisLayerToolStripMenuItem, Me.OrderToolStripMenuItem, Me.AppearanceToolStripMenuItem, Me.CreateGridToolStripMenuItem, Me.UtilitiesToolStripMenuItem, Me.UploadBoundarytoAgriImaGISToolStripMenuItem, Me.GenerateBoundaryToolStripToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.SendToRecycleBinToolStripMenuItem})
        Me.ContextMenuStripDrawing.Name = "ContextMenuStripDrawing"
        Me.ContextMenuStripDrawing.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ContextMenuStripDrawing.Size = New System.Drawing.Size(298, 304)
        'UnloadLayerToolStripMenuItem
        Me.UnloadLayerToolStripMenuItem.Image = My.Resources.Resources.W95MBX01
        Me.UnloadLayerToolStripMenuItem.Name = "UnloadLayerToolStripMenuItem"
        Me.UnloadLayerToolStripMenuItem.Size = New System.Drawing.Size(297, 30)
        Me.UnloadLayerToolStripMenuItem.Text = "Unload Layer"
        'ZoomToThisLayerToolStripMenuItem
        Me.ZoomToThisLayerToolStripMenuItem.Image = My.Resources.Resources.zoomLayer
        Me.ZoomToThisLayerToolStripMenuItem.Name = "ZoomToThisLayerToolStripMenuItem"
        Me.ZoomToThisLayerToolStripMenuItem.Size = New System.Drawing.Size(297, 30)
        Me.ZoomToThisLayerToolStripMenuItem.Text = "Zoom to This Layer"
        'OrderToolStripMenuItem
        Me.OrderToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BringToFrontToolStripMenuItem, Me.SendToBackToolStripMenuItem})
        Me.OrderToolStripMenuItem.Image = My.Resources.Resources.Layers
        Me.OrderToolStripMenuItem.Name = "OrderToolStripMenuItem"
        Me.OrderToolStripMenuItem.Size = New System.Drawing.Size(297, 30)
        Me.OrderToolStripMenuItem.Text = "Order"
        'BringToFrontToolStripMenuItem
        Me.BringToFrontToolStripMenuItem.Image = My.Resources.Resources.layerToFront
        Me.BringToFrontToolStripMenuItem.Name = "BringToFrontToolStripMenuItem"
        Me.BringToFrontToolStripMenuItem.Size = New System.Drawing.Size(175, 26)
        Me.BringToFrontToolStripMenuItem.Text = "Bring to Front"
        'SendToBackToolStripMenuItem
        Me.SendToBackToolStripMenuItem.Image = My.Resources.Resources.layerToBack
        Me.SendToBackToolStripMenuItem.Name = "SendToBackToolStripMenuItem"
        Me.SendToBackToolStripMenuItem.Size = New System.Drawing.Size(175, 26)
        Me.SendToBackToolStripMenuItem.Text = "Send To Back"
        'AppearanceToolStripMenuItem
        Me.AppearanceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditLabelsToolStripMenuItem, Me.ColorAndFillToolStripMenuItem})
        Me.AppearanceToolStripMenuItem.Image = My.Resources.Resources.properties
        Me.AppearanceToolStripMenuItem.Name = "AppearanceToolStripMenuItem"
        Me.AppearanceToolStripMenuItem.Size = New System.Drawing.Size(297, 30)
        Me.AppearanceToolStripMenuItem.Text = "Appearance"
        'EditLabelsToolStripMenuItem
        Me.EditLabelsToolStripMenuItem.Image = My.Resources.Resources.FONT02
        Me.EditLabelsToolStripMenuItem.Name = "EditLabelsToolStripMenuItem"
        Me.EditLabelsToolStripMenuItem.Size = New System.Drawing.Size(172, 26)
        Me.EditLabelsToolStripMenuItem.Text = "Edit Labels"
        'ColorAndFillToolStripMenuItem
        Me.ColorAndFillToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StandardToolStripMenuItem, Me.ThematicColoringToolStripMenuItem})
        Me.ColorAndFillToolStripMenuItem.Image = My.Resources.Resources.ICO00002
        Me.ColorAndFillToolStripMenuItem.Name = "ColorAndFillToolStripMenuItem"
        Me.ColorAndFillToolStripMenuItem.Size = New System.Drawing.Size(172, 26)
        Me.ColorAndFillToolStripMenuItem.Text = "Color and Fill"
        'StandardToolStripMenuItem
        Me.StandardToolStripMenuItem.Image = My.Resources.Resources.ICO00002
        Me.StandardToolStripMenuItem.Name = "StandardToolStripMenuItem"
        Me.StandardToolStripMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.StandardToolStripMenuItem.Text = "Standard"
        'ThematicColoringToolStripMenuItem
        Me.ThematicColoringToolStripMenuItem.Image = My.Resources.Resources.ICO00003
        Me.ThematicColoringToolStripMenuItem.Name = "ThematicColoringToolStripMenuItem"
        Me.ThematicColoringToolStripMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.ThematicColoringToolStripMenuItem.Text = "Thematic Coloring"
        'CreateGridToolStripMenuItem
        Me.CreateGridToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CreateGridFromPolygonsToolStripMenuItem, Me.CreateGridFromPointsToolStripMenuItem, Me.SurfaceKrigingToolStripMenuItem1})
        Me.CreateGridToolStripMenuItem.Image = My.Resources.Resources.SurferG
        Me.CreateGridToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CreateGridToolStripMenuItem.Name = "CreateGridToolStripMenuItem"
        Me.CreateGridToolStripMenuItem.Size = New System.Drawing.Size(297, 30)
        Me.CreateGridToolStripMenuItem.Text = "Create Grid"
        'CreateGridFromPolygonsToolStripMenuItem
        Me.CreateGridFromPolygonsToolStripMenuItem.Image = My.Resources.Resources.zSHPPoly
        Me.CreateGridFromPolygonsToolStripMenuItem.Name = "CreateGridFromPolygonsToolStripMenuItem"
        Me.CreateGridFromPolygonsToolStripMenuItem.Size = New System.Drawing.Size(260, 26)
        Me.CreateGridFromPolygonsToolStripMenuItem.Text = "Create Grid From Polygons"
        'CreateGridFromPointsToolStripMenuItem
        Me.CreateGridFromPointsToolStripMenuItem.Image = My.Resources.Resources.zshppoint
        Me.CreateGridFromPointsToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.CreateGridFromPointsToolStripMenuItem.Name = "CreateGridFromPointsToolStripMenuItem"
        Me.CreateGridFromPointsToolStripMenuItem.Size = New System.Drawing.Size(260, 26)
        Me.CreateGridFromPointsToolStripMenuItem.Text = "Create Grid from Points"
        'SurfaceKrigingToolStripMenuItem1
        Me.SurfaceKrigingToolStripMenuItem1.Name = "SurfaceKrigingToolStripMenuItem1"
        Me.SurfaceKrigingToolStripMenuItem1.Size = New System.Drawing.Size(260, 26)
        Me.SurfaceKrigingToolStripMenuItem1.Text = "Surface Kriging"
        Me.SurfaceKrigingToolStripMenuItem1.Visible = False
        'UtilitiesToolStripMenuItem
        Me.UtilitiesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConvertPointSHPToPathToolStripMenuItem, Me.MergeSHPFilesWithZAdjustToolStripMenuItem, Me.MergeAllVisibleSHPsToolStripMenuItem, Me.AdjustGeoReferenceToolStripMenuItem, Me.ExportPointFileToLocalProjectionToolStripMenuItem, Me.AdjustPointOffsetByHeadingToolStripMenuItem, Me.BufferSelectedPolygonsToolStripMenuItem, Me.OpenInYieldEditorToolStripMenuItem, Me.SummarizeAnotherLayerToolStripMenuItem})
        Me.UtilitiesToolStripMenuItem.Image = My.Resources.Resources.WRENCH
        Me.UtilitiesToolStripMenuItem.Name = "UtilitiesToolStripMenuItem"
        Me.UtilitiesToolStripMenuItem.Size = New System.Drawing.Size(297, 30)
        Me.UtilitiesToolStripMenuItem.Text = "Utilities"
        'ConvertPointSHPToPathToolStripMenuItem
        Me.ConvertPointSHPToPathToolStripMenuItem.Name = "ConvertPointSHPToPathToolStripMenuItem"
        Me.ConvertPointSHPToPathToolStripMenuItem.Size = New System.Drawing.Size(319, 26)
        Me.ConvertPointSHPToPathToolStripMenuItem.Text = "Convert Point SHP to Path"
        'MergeSHPFilesWithZAdjustToolStripMenuItem
        Me.MergeSHPFilesWithZAdjustToolStripMenuItem.Name = "MergeSHPFilesWithZAdjustToolStripMenuItem"
        Me.MergeSHPFilesWithZAdjustToolStripMenuItem.Size = New System.Drawing.Size(319, 26)
        Me.MergeSHPFilesWithZAdjustToolStripMenuItem.Text = "Merge SHP Files with Z Adjust"
        'MergeAllVisibleSHPsToolStripMenuItem
        Me.MergeAllVisibleSHPsToolStripMenuItem.Name = "MergeAllVisibleSHPsToolStripMenuItem"
        Me.MergeAllVisibleSHPsToolStripMenuItem.Size = New System.Drawing.Size(319, 26)
        Me.MergeAllVisibleSHPsToolStripMenuItem.Text = "Merge All Visible SHP's"
        'AdjustGeoReferenceToolStripMenuItem
        Me.AdjustGeoReferenceToolStripMenuItem.Name = "AdjustGeoReferenceToolStripMenuItem"
        Me.AdjustGeoReferenceToolStripMenuItem.Size = New System.Drawing.Size(319, 26)
        Me.AdjustGeoReferenceToolStripMenuItem.Text = "Adjust Geo-Reference"
        'ExportPointFileToLocalProjectionToolStripMenuItem
        Me.ExportPointFileToLocalProjectionToolStripMenuItem.Name = "ExportPointFileToLocalProjectionToolStripMenuItem"
        Me.ExportPointFileToLocalProjectionToolStripMenuItem.Size = New System.Drawing.Size(319, 26)
        Me.ExportPointFileToLocalProjectionToolStripMenuItem.Text = "Export Point File to Local Projection"
        'AdjustPointOffsetByHeadingToolStripMenuItem
        Me.AdjustPointOffsetByHeadingToolStripMenuItem.Name = "AdjustPointOffsetByHeadingToolStripMenuItem"
        Me.AdjustPointOffsetByHeadingToolStripMenuItem.Size = New System.Drawing.Size(319, 26)
        Me.AdjustPointOffsetByHeadingToolStripMenuItem.Text = "Offset Points By Heading"
        'BufferSelectedPolygonsToolStripMenuItem
        Me.BufferSelectedPolygonsToolStripMenuItem.Name = "BufferSelectedPolygonsToolStripMenuItem"
        Me.BufferSelectedPolygonsToolStripMenuItem.Size = New System.Drawing.Size(319, 26)
        Me.BufferSelectedPolygonsToolStripMenuItem.Text = "Buffer Selected Items"
        'OpenInYieldEditorToolStripMenuItem
        Me.OpenInYieldEditorToolStripMenuItem.Name = "OpenInYieldEditorToolStripMenuItem"
        Me.OpenInYieldEditorToolStripMenuItem.Size = New System.Drawing.Size(319, 26)
        Me.OpenInYieldEditorToolStripMenuItem.Text = "Open In Yield Editor"
        Me.OpenInYieldEditorToolStripMenuItem.Visible = False
        'SummarizeAnotherLayerToolStripMenuItem
        Me.SummarizeAnotherLayerToolStripMenuItem.Name = "SummarizeAnotherLayerToolStripMenuItem"
        Me.SummarizeAnotherLayerToolStripMenuItem.Size = New System.Drawing.Size(319, 26)
        Me.SummarizeAnotherLayerToolStripMenuItem.Text = "Summarize Another Layer"
        'UploadBoundarytoAgriImaGISToolStripMenuItem
        Me.UploadBoundarytoAgriImaGISToolStripMenuItem.Name = "UploadBoundarytoAgriImaGISToolStripMenuItem"
        Me.UploadBoundarytoAgriImaGISToolStripMenuItem.Size = New System.Drawing.Size(297, 30)
        Me.UploadBoundarytoAgriImaGISToolStripMenuItem.Text = "Upload this Field to AgriImaGIS"
        'GenerateBoundaryToolStripToolStripMenuItem
        Me.GenerateBoundaryToolStripToolStripMenuItem.Image = My.Resources.Resources.measurepoly
        Me.GenerateBoundaryToolStripToolStripMenuItem.Name = "GenerateBoundaryToolStripToolStripMenuItem"
        Me.GenerateBoundaryToolStripToolStripMenuItem.Size = New System.Drawing.Size(297, 30)
        Me.GenerateBoundaryToolStripToolStripMenuItem.Text = "Generate Boundary"
        'SaveAsToolStripMenuItem
        Me.SaveAsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GKDrawingToolStripMenuItem, Me.SHPFileToolStripMenuItem, Me.KMLFileToolStripMenuItem, Me.AddToExistingKMLToolStripMenuItem})
        Me.SaveAsToolStripMenuItem.Image = My.Resources.Resources.DISK06
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(297, 30)
        Me.SaveAsToolStripMenuItem.Text = "Save As"
        'GKDrawingToolStripMenuItem
        Me.GKDrawingToolStripMenuItem.Name = "GKDrawingToolStripMenuItem"
        Me.GKDrawingToolStripMenuItem.Size = New System.Drawing.Size(220, 26)
        Me.GKDrawingToolStripMenuItem.Text = "GK Drawing"
        'SHPFileToolStripMenuItem
        Me.SHPFileToolStripMenuItem.Name = "SHPFileToolStripMenuItem"
        Me.SHPFileToolStripMenuItem.Size = New System.Drawing.Size(220, 26)
        Me.SHPFileToolStripMenuItem.Text = "SHP File"
        'KMLFileToolStripMenuItem
        Me.KMLFileToolStripMenuItem.Name = "KMLFileToolStripMenuItem"
        Me.KMLFileToolStripMenuItem.Size = New System.Drawing.Size(220, 26)
        Me.KMLFileToolStripMenuItem.Text = "KML File"
        'AddToExistingKMLToolStripMenuItem
        Me.AddToExistingKMLToolStripMenuItem.Name = "AddToExistingKMLToolStripMenuItem"
        Me.AddToExistingKMLToolStripMenuItem.Size = New System.Drawing.Size(220, 26)
        Me.AddToExistingKMLToolStripMenuItem.Text = "Add To Existing KML"
        'SendToRecycleBinToolStripMenuItem
        Me.SendToRecycleBinToolStripMenuItem.Image = CType(resources.GetObject("SendToRecycleBinToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SendToRecycleBinToolStripMenuItem.Name = "SendToRecycleBinToolStripMenuItem"
        Me.SendToRecycleBinToolStripMenuItem.Size = New System.Drawing.Size(297, 30)
        Me.SendToRecycleBinToolStripMenuItem.Text = "Send To Recycle Bin"
        'ContextMenuStripWMS
        Me.ContextMenuStripWMS.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextMenuStripWMS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem3, Me.ToolStripMenuItemRecycleBin})
        Me.ContextMenuStripWMS.Name = "ContextMenuStripWMS"
        Me.ContextMenuStripWMS.Size = New System.Drawing.Size(221, 64)
        'ToolStripMenuItem3
        Me.ToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemExTif, Me.RGBTifWithVISVIToolStripMenuItem, Me.RGBTifWithRedBandToolStripMenuItem, Me.NRGTifToolStripMenuItem, Me.NRGTifWithNIRBandToolStripMenuItem, Me.NRGTifWithNDVIRToolStripMenuItem, Me.NRGTifWithGreenNDVIToolStripMenuItem, Me.ToolStripMenuItemExBmp, Me.ToolStripMenuItemExJpg})
        Me.ToolStripMenuItem3.Image = CType(resources.GetObject("ToolStripMenuItem3.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(220, 30)
        Me.ToolStripMenuItem3.Text = "Export"
        'ToolStripMenuItemExTif
        Me.ToolStripMenuItemExTif.Image = My.Resources.Resources.TIFImage
        Me.ToolStripMenuItemExTif.Name = "ToolStripMenuItemExTif"
        Me.ToolStripMenuItemExTif.Size = New System.Drawing.Size(249, 26)
        Me.ToolStripMenuItemExTif.Text = "RGB Tif"
        'RGBTifWithVISVIToolStripMenuItem
        Me.RGBTifWithVISVIToolStripMenuItem.Image = My.Resources.Resources.VI
        Me.RGBTifWithVISVIToolStripMenuItem.Name = "RGBTifWithVISVIToolStripMenuItem"
        Me.RGBTifWithVISVIToolStripMenuItem.Size = New System.Drawing.Size(249, 26)
        Me.RGBTifWithVISVIToolStripMenuItem.Text = "RGB Tif with VIS VI"
        Me.RGBTifWithVISVIToolStripMenuItem.ToolTipText = "Requires a Selected Boundary"
        'RGBTifWithRedBandToolStripMenuItem
        Me.RGBTifWithRedBandToolStripMenuItem.Image = My.Resources.Resources.SNG
        Me.RGBTifWithRedBandToolStripMenuItem.Name = "RGBTifWithRedBandToolStripMenuItem"
        Me.RGBTifWithRedBandToolStripMenuItem.Size = New System.Drawing.Size(249, 26)
        Me.RGBTifWithRedBandToolStripMenuItem.Text = "RGB Tif With Red Band"
        Me.RGBTifWithRedBandToolStripMenuItem.ToolTipText = "Requires a Selected Boundary"
        'NRGTifToolStripMenuItem
        Me.NRGTifToolStripMenuItem.Image = My.Resources.Resources.TIFImage
        Me.NRGTifToolStripMenuItem.Name = "NRGTifToolStripMenuItem"
        Me.NRGTifToolStripMenuItem.Size = New System.Drawing.Size(249, 26)
        Me.NRGTifToolStripMenuItem.Text = "NRG Tif"
        'NRGTifWithNIRBandToolStripMenuItem
        Me.NRGTifWithNIRBandToolStripMenuItem.Image = My.Resources.Resources.NIR
        Me.NRGTifWithNIRBandToolStripMenuItem.Name = "NRGTifWithNIRBandToolStripMenuItem"
        Me.NRGTifWithNIRBandToolStripMenuItem.Size = New System.Drawing.Size(249, 26)
        Me.NRGTifWithNIRBandToolStripMenuItem.Text = "NRG Tif with NIR Band"
        'NRGTifWithNDVIRToolStripMenuItem
        Me.NRGTifWithNDVIRToolStripMenuItem.Image = My.Resources.Resources.NDVI
        Me.NRGTifWithNDVIRToolStripMenuItem.Name = "NRGTifWithNDVIRToolStripMenuItem"
        Me.NRGTifWithNDVIRToolStripMenuItem.Size = New System.Drawing.Size(249, 26)
        Me.NRGTifWithNDVIRToolStripMenuItem.Text = "NRG Tif with Red NDVI"
        Me.NRGTifWithNDVIRToolStripMenuItem.ToolTipText = "Requires a Selected Boundary"
        'NRGTifWithGreenNDVIToolStripMenuItem
        Me.NRGTifWithGreenNDVIToolStripMenuItem.Image = My.Resources.Resources.GNDVI
        Me.NRGTifWithGreenNDVIToolStripMenuItem.Name = "NRGTifWithGreenNDVIToolStripMenuItem"
        Me.NRGTifWithGreenNDVIToolStripMenuItem.Size = New System.Drawing.Size(249, 26)
        Me.NRGTifWithGreenNDVIToolStripMenuItem.Text = "NRG Tif with Green NDVI"
        Me.NRGTifWithGreenNDVIToolStripMenuItem.ToolTipText = "Requires a Selected Boundary"
        'ToolStripMenuItemExBmp
        Me.ToolStripMenuItemExBmp.Image = My.Resources.Resources.BMPImage
        Me.ToolStripMenuItemExBmp.Name = "ToolStripMenuItemExBmp"
        Me.ToolStripMenuItemExBmp.Size = New System.Drawing.Size(249, 26)
        Me.ToolStripMenuItemExBmp.Text = "BMP  w World"
        'ToolStripMenuItemExJpg
        Me.ToolStripMenuItemExJpg.Image = My.Resources.Resources.JPEGIMAGE
        Me.ToolStripMenuItemExJpg.Name = "ToolStripMenuItemExJpg"
        Me.ToolStripMenuItemExJpg.Size = New System.Drawing.Size(249, 26)
        Me.ToolStripMenuItemExJpg.Text = "JPG  w World"
        'ToolStripMenuItemRecycleBin
        Me.ToolStripMenuItemRecycleBin.Image = CType(resources.GetObject("ToolStripMenuItemRecycleBin.Image"), System.Drawing.Image)
        Me.ToolStripMenuItemRecycleBin.Name = "ToolStripMenuItemRecycleBin"
        Me.ToolStripMenuItemRecycleBin.Size = New System.Drawing.Size(220, 30)
        Me.ToolStripMenuItemRecycleBin.Text = "Send To Recycle Bin"
        'ucDataTree
        Me.AutoScaleDimensions = New System.Drawing.SizeF(120.0!, 120.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "ucDataTree"
        Me.Size = New System.Drawing.Size(389, 615)
        Me.ContextMenuStripRaster.ResumeLayout(False)
        Me.ContextMenuYield.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ContextMenuStripFolder.ResumeLayout(False)
        Me.ContextMenuMBRaster.ResumeLayout(False)
        Me.ContextMenuStripDrawing.ResumeLayout(False)
        Me.ContextMenuStripWMS.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
