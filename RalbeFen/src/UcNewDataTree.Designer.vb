Partial Class UcNewDataTree
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UcNewDataTree))
        Me.ContextMenuStripFolder = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CreateNewFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CreateSHPFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExploreThisFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteThisFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImageFileType = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.tsbRefresh = New System.Windows.Forms.ToolStripButton
        Me.tsbExplore = New System.Windows.Forms.ToolStripButton
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.tsbCreateSHP = New System.Windows.Forms.ToolStripDropDownButton
        Me.tsbNewFolder = New System.Windows.Forms.ToolStripButton
        Me.tsbNewSHP = New System.Windows.Forms.ToolStripButton
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbUnlockTree = New System.Windows.Forms.ToolStripButton
        Me.SFD1 = New System.Windows.Forms.SaveFileDialog
        Me.FBD1 = New System.Windows.Forms.FolderBrowserDialog
        Me.ContextMenuMBRaster = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuUnloadMBRaster = New System.Windows.Forms.ToolStripMenuItem
        Me.MBRasterBringToFront = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMBRasToFront = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMBRasToBack = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMBZoom2Layer = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuExpBMP = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuExpJPG = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuExpTIF = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ReProjectToThisUTMZoneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuItem9 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMBRasterAttributes = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBandSel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExtractCurrView = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExtractFromTIF = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRecycleMBRaster = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStripRaster = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UnloadRasterMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.ZoomToThisLayerMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.BringToFrontMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.SendToBackMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem
        Me.Filt3x3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Filt5x5ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MedianToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TrimEndValsMenuItem11 = New System.Windows.Forms.ToolStripMenuItem
        Me.InsertNullValsMenuItem7 = New System.Windows.Forms.ToolStripMenuItem
        Me.CreateContoursMenuItem9 = New System.Windows.Forms.ToolStripMenuItem
        Me.PerformMathOperationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ReProjectToNewUTMZoneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DecimateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CropNullAreasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AppearanceToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.AttributesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ThematicColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LoadColorThemeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveColorThemeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BMPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.JPGWithWorldToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TiffWithWorldToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Surfer6GridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Surfer7GridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ESRIFloatGridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GKRasterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RasterRecycleMenuItem5 = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStripDrawing = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UnloadLayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ZoomToThisLayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OrderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BringToFrontToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SendToBackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AppearanceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditLabelsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ColorAndFillToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.StandardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ThematicColoringToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CreateGridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CreateGridFromPolygonsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CreateGridFromPointsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UtilitiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ConvertPointSHPToPathToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MergeSHPFilesWithZAdjustToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MergeAllVisibleSHPsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AdjustGeoReferenceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportPointFileToLocalProjectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AdjustPointOffsetByHeadingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ConvertSHPToKMLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GKDrawingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SHPFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SendToRecycleBinToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuYield = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsYieldReload = New System.Windows.Forms.ToolStripMenuItem
        Me.tsYieldLoadInEditor = New System.Windows.Forms.ToolStripMenuItem
        Me.tsYieldExportToSHP = New System.Windows.Forms.ToolStripMenuItem
        Me.FileSystemWatcher1 = New System.IO.FileSystemWatcher
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.Label1 = New System.Windows.Forms.Label
        Me.ContextMenuStripFolder.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.ContextMenuMBRaster.SuspendLayout()
        Me.ContextMenuStripRaster.SuspendLayout()
        Me.ContextMenuStripDrawing.SuspendLayout()
        Me.ContextMenuYield.SuspendLayout()
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ContextMenuStripFolder
        '
        Me.ContextMenuStripFolder.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextMenuStripFolder.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CreateNewFolderToolStripMenuItem, Me.CreateSHPFileToolStripMenuItem, Me.ExploreThisFolderToolStripMenuItem, Me.DeleteThisFolderToolStripMenuItem})
        Me.ContextMenuStripFolder.Name = "ContextMenuStripFolder"
        Me.ContextMenuStripFolder.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ContextMenuStripFolder.Size = New System.Drawing.Size(244, 124)
        '
        'CreateNewFolderToolStripMenuItem
        '
        Me.CreateNewFolderToolStripMenuItem.Name = "CreateNewFolderToolStripMenuItem"
        Me.CreateNewFolderToolStripMenuItem.Size = New System.Drawing.Size(243, 30)
        Me.CreateNewFolderToolStripMenuItem.Text = "Create New Folder"
        '
        'CreateSHPFileToolStripMenuItem
        '
        Me.CreateSHPFileToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Silver
        Me.CreateSHPFileToolStripMenuItem.Name = "CreateSHPFileToolStripMenuItem"
        Me.CreateSHPFileToolStripMenuItem.Size = New System.Drawing.Size(243, 30)
        Me.CreateSHPFileToolStripMenuItem.Text = "Create New SHP File"
        '
        'ExploreThisFolderToolStripMenuItem
        '
        Me.ExploreThisFolderToolStripMenuItem.Name = "ExploreThisFolderToolStripMenuItem"
        Me.ExploreThisFolderToolStripMenuItem.Size = New System.Drawing.Size(243, 30)
        Me.ExploreThisFolderToolStripMenuItem.Text = "Explore This Folder"
        '
        'DeleteThisFolderToolStripMenuItem
        '
        Me.DeleteThisFolderToolStripMenuItem.Name = "DeleteThisFolderToolStripMenuItem"
        Me.DeleteThisFolderToolStripMenuItem.Size = New System.Drawing.Size(243, 30)
        Me.DeleteThisFolderToolStripMenuItem.Text = "Delete this Folder"
        '
        'ImageFileType
        '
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
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStrip1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbRefresh, Me.tsbExplore, Me.toolStripSeparator, Me.tsbCreateSHP, Me.tsbNewFolder, Me.tsbNewSHP, Me.toolStripSeparator1, Me.tsbUnlockTree})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 737)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(461, 31)
        Me.ToolStrip1.TabIndex = 23
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsbRefresh
        '
        Me.tsbRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbRefresh.Image = My.Resources.Resources.Refresh
        Me.tsbRefresh.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.tsbRefresh.ImageTransparentColor = System.Drawing.Color.Silver
        Me.tsbRefresh.Name = "tsbRefresh"
        Me.tsbRefresh.Size = New System.Drawing.Size(28, 28)
        Me.tsbRefresh.ToolTipText = "Refresh Tree"
        '
        'tsbExplore
        '
        Me.tsbExplore.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbExplore.Image = My.Resources.Resources.EXPLORER
        Me.tsbExplore.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbExplore.Name = "tsbExplore"
        Me.tsbExplore.Size = New System.Drawing.Size(28, 28)
        Me.tsbExplore.ToolTipText = "Explore This Folder"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 31)
        '
        'tsbCreateSHP
        '
        Me.tsbCreateSHP.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCreateSHP.Image = My.Resources.Resources.NewFile
        Me.tsbCreateSHP.ImageTransparentColor = System.Drawing.Color.Silver
        Me.tsbCreateSHP.Name = "tsbCreateSHP"
        Me.tsbCreateSHP.Size = New System.Drawing.Size(42, 28)
        Me.tsbCreateSHP.Text = "ToolStripButton2"
        Me.tsbCreateSHP.ToolTipText = "Create New Layer From Template"
        '
        'tsbNewFolder
        '
        Me.tsbNewFolder.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbNewFolder.Image = My.Resources.Resources.FOLDER03
        Me.tsbNewFolder.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbNewFolder.Name = "tsbNewFolder"
        Me.tsbNewFolder.Size = New System.Drawing.Size(28, 28)
        Me.tsbNewFolder.Text = "&Copy"
        Me.tsbNewFolder.ToolTipText = "Create New Folder"
        '
        'tsbNewSHP
        '
        Me.tsbNewSHP.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbNewSHP.Image = My.Resources.Resources.zSHPPoly
        Me.tsbNewSHP.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbNewSHP.Name = "tsbNewSHP"
        Me.tsbNewSHP.Size = New System.Drawing.Size(28, 28)
        Me.tsbNewSHP.ToolTipText = "Create New SHP File"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(6, 31)
        '
        'tsbUnlockTree
        '
        Me.tsbUnlockTree.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbUnlockTree.Image = My.Resources.Resources.SECUR02A
        Me.tsbUnlockTree.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbUnlockTree.Name = "tsbUnlockTree"
        Me.tsbUnlockTree.Size = New System.Drawing.Size(28, 28)
        Me.tsbUnlockTree.Text = "ToolStripButton1"
        Me.tsbUnlockTree.ToolTipText = "If the Tree is greyed out because a layer load failed for some reason, this will " & _
            "unlock it."
        '
        'ContextMenuMBRaster
        '
        Me.ContextMenuMBRaster.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextMenuMBRaster.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUnloadMBRaster, Me.MBRasterBringToFront, Me.mnuMBZoom2Layer, Me.MenuItem1, Me.ToolStripMenuItem2, Me.MenuItem9, Me.mnuExtractCurrView, Me.mnuExtractFromTIF, Me.mnuRecycleMBRaster})
        Me.ContextMenuMBRaster.Name = "ContextMenuMBRaster"
        Me.ContextMenuMBRaster.Size = New System.Drawing.Size(321, 274)
        '
        'mnuUnloadMBRaster
        '
        Me.mnuUnloadMBRaster.Image = My.Resources.Resources.W95MBX01
        Me.mnuUnloadMBRaster.Name = "mnuUnloadMBRaster"
        Me.mnuUnloadMBRaster.Size = New System.Drawing.Size(320, 30)
        Me.mnuUnloadMBRaster.Text = "Unload"
        '
        'MBRasterBringToFront
        '
        Me.MBRasterBringToFront.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMBRasToFront, Me.mnuMBRasToBack})
        Me.MBRasterBringToFront.Image = My.Resources.Resources.layerToFront
        Me.MBRasterBringToFront.Name = "MBRasterBringToFront"
        Me.MBRasterBringToFront.Size = New System.Drawing.Size(320, 30)
        Me.MBRasterBringToFront.Text = "Order"
        '
        'mnuMBRasToFront
        '
        Me.mnuMBRasToFront.Name = "mnuMBRasToFront"
        Me.mnuMBRasToFront.Size = New System.Drawing.Size(197, 30)
        Me.mnuMBRasToFront.Text = "Bring To Front"
        '
        'mnuMBRasToBack
        '
        Me.mnuMBRasToBack.Name = "mnuMBRasToBack"
        Me.mnuMBRasToBack.Size = New System.Drawing.Size(197, 30)
        Me.mnuMBRasToBack.Text = "Send To Back"
        '
        'mnuMBZoom2Layer
        '
        Me.mnuMBZoom2Layer.Image = My.Resources.Resources.zoomLayer
        Me.mnuMBZoom2Layer.Name = "mnuMBZoom2Layer"
        Me.mnuMBZoom2Layer.Size = New System.Drawing.Size(320, 30)
        Me.mnuMBZoom2Layer.Text = "Zoom To This Layer"
        '
        'MenuItem1
        '
        Me.MenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuExpBMP, Me.MenuExpJPG, Me.MenuExpTIF})
        Me.MenuItem1.Image = My.Resources.Resources.QProfit2003
        Me.MenuItem1.Name = "MenuItem1"
        Me.MenuItem1.Size = New System.Drawing.Size(320, 30)
        Me.MenuItem1.Text = "Export"
        '
        'MenuExpBMP
        '
        Me.MenuExpBMP.Image = My.Resources.Resources.BMPImage
        Me.MenuExpBMP.Name = "MenuExpBMP"
        Me.MenuExpBMP.Size = New System.Drawing.Size(199, 30)
        Me.MenuExpBMP.Text = "BMP  / World"
        '
        'MenuExpJPG
        '
        Me.MenuExpJPG.Image = My.Resources.Resources.JPEGIMAGE
        Me.MenuExpJPG.Name = "MenuExpJPG"
        Me.MenuExpJPG.Size = New System.Drawing.Size(199, 30)
        Me.MenuExpJPG.Text = "JPG  / World"
        '
        'MenuExpTIF
        '
        Me.MenuExpTIF.Image = My.Resources.Resources.TIFImage
        Me.MenuExpTIF.Name = "MenuExpTIF"
        Me.MenuExpTIF.Size = New System.Drawing.Size(199, 30)
        Me.MenuExpTIF.Text = "TIF / World"
        Me.MenuExpTIF.Visible = False
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ReProjectToThisUTMZoneToolStripMenuItem})
        Me.ToolStripMenuItem2.Image = My.Resources.Resources.WRENCH
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(320, 30)
        Me.ToolStripMenuItem2.Text = "Utility"
        '
        'ReProjectToThisUTMZoneToolStripMenuItem
        '
        Me.ReProjectToThisUTMZoneToolStripMenuItem.Name = "ReProjectToThisUTMZoneToolStripMenuItem"
        Me.ReProjectToThisUTMZoneToolStripMenuItem.Size = New System.Drawing.Size(310, 30)
        Me.ReProjectToThisUTMZoneToolStripMenuItem.Text = "Re-Project to This UTM Zone"
        '
        'MenuItem9
        '
        Me.MenuItem9.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMBRasterAttributes, Me.mnuBandSel})
        Me.MenuItem9.Image = My.Resources.Resources.properties
        Me.MenuItem9.Name = "MenuItem9"
        Me.MenuItem9.Size = New System.Drawing.Size(320, 30)
        Me.MenuItem9.Text = "Settings"
        '
        'mnuMBRasterAttributes
        '
        Me.mnuMBRasterAttributes.Image = My.Resources.Resources.properties1
        Me.mnuMBRasterAttributes.Name = "mnuMBRasterAttributes"
        Me.mnuMBRasterAttributes.Size = New System.Drawing.Size(195, 30)
        Me.mnuMBRasterAttributes.Text = "Attributes"
        '
        'mnuBandSel
        '
        Me.mnuBandSel.Image = My.Resources.Resources.Layers
        Me.mnuBandSel.Name = "mnuBandSel"
        Me.mnuBandSel.Size = New System.Drawing.Size(195, 30)
        Me.mnuBandSel.Text = "Band Display"
        '
        'mnuExtractCurrView
        '
        Me.mnuExtractCurrView.Image = My.Resources.Resources.j2k
        Me.mnuExtractCurrView.Name = "mnuExtractCurrView"
        Me.mnuExtractCurrView.Size = New System.Drawing.Size(320, 30)
        Me.mnuExtractCurrView.Text = "Extract Current View(SID/JP2)"
        '
        'mnuExtractFromTIF
        '
        Me.mnuExtractFromTIF.Image = My.Resources.Resources.TIFImage
        Me.mnuExtractFromTIF.Name = "mnuExtractFromTIF"
        Me.mnuExtractFromTIF.Size = New System.Drawing.Size(320, 30)
        Me.mnuExtractFromTIF.Text = "Extract From TIF"
        '
        'mnuRecycleMBRaster
        '
        Me.mnuRecycleMBRaster.Image = My.Resources.Resources.Delete
        Me.mnuRecycleMBRaster.Name = "mnuRecycleMBRaster"
        Me.mnuRecycleMBRaster.Size = New System.Drawing.Size(320, 30)
        Me.mnuRecycleMBRaster.Text = "Send To Recycle Bin"
        '
        'ContextMenuStripRaster
        '
        Me.ContextMenuStripRaster.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextMenuStripRaster.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UnloadRasterMenuItem4, Me.ZoomToThisLayerMenuItem, Me.ToolStripMenuItem1, Me.ToolStripMenuItem6, Me.CropNullAreasToolStripMenuItem, Me.AppearanceToolStripMenuItem1, Me.ExportToolStripMenuItem, Me.RasterRecycleMenuItem5})
        Me.ContextMenuStripRaster.Name = "ContextMenuStripRaster"
        Me.ContextMenuStripRaster.Size = New System.Drawing.Size(250, 242)
        '
        'UnloadRasterMenuItem4
        '
        Me.UnloadRasterMenuItem4.Image = My.Resources.Resources.W95MBX01
        Me.UnloadRasterMenuItem4.Name = "UnloadRasterMenuItem4"
        Me.UnloadRasterMenuItem4.Size = New System.Drawing.Size(249, 30)
        Me.UnloadRasterMenuItem4.Text = "Unload Layer"
        '
        'ZoomToThisLayerMenuItem
        '
        Me.ZoomToThisLayerMenuItem.Image = My.Resources.Resources.zoomLayer
        Me.ZoomToThisLayerMenuItem.Name = "ZoomToThisLayerMenuItem"
        Me.ZoomToThisLayerMenuItem.Size = New System.Drawing.Size(249, 30)
        Me.ZoomToThisLayerMenuItem.Text = "Zoom To This Layer"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BringToFrontMenuItem2, Me.SendToBackMenuItem3})
        Me.ToolStripMenuItem1.Image = My.Resources.Resources.Layers
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(249, 30)
        Me.ToolStripMenuItem1.Text = "Order"
        '
        'BringToFrontMenuItem2
        '
        Me.BringToFrontMenuItem2.Image = My.Resources.Resources.layerToFront
        Me.BringToFrontMenuItem2.Name = "BringToFrontMenuItem2"
        Me.BringToFrontMenuItem2.Size = New System.Drawing.Size(202, 30)
        Me.BringToFrontMenuItem2.Text = "Bring to Front"
        '
        'SendToBackMenuItem3
        '
        Me.SendToBackMenuItem3.Image = My.Resources.Resources.layerToBack
        Me.SendToBackMenuItem3.Name = "SendToBackMenuItem3"
        Me.SendToBackMenuItem3.Size = New System.Drawing.Size(202, 30)
        Me.SendToBackMenuItem3.Text = "Send To Back"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem8, Me.TrimEndValsMenuItem11, Me.InsertNullValsMenuItem7, Me.CreateContoursMenuItem9, Me.PerformMathOperationToolStripMenuItem, Me.ReProjectToNewUTMZoneToolStripMenuItem, Me.DecimateToolStripMenuItem})
        Me.ToolStripMenuItem6.Image = My.Resources.Resources.WRENCH
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(249, 30)
        Me.ToolStripMenuItem6.Text = "Utilities"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Filt3x3ToolStripMenuItem, Me.Filt5x5ToolStripMenuItem, Me.MedianToolStripMenuItem})
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(318, 30)
        Me.ToolStripMenuItem8.Text = "Filters"
        '
        'Filt3x3ToolStripMenuItem
        '
        Me.Filt3x3ToolStripMenuItem.Name = "Filt3x3ToolStripMenuItem"
        Me.Filt3x3ToolStripMenuItem.Size = New System.Drawing.Size(186, 30)
        Me.Filt3x3ToolStripMenuItem.Text = "3x3 Filter"
        '
        'Filt5x5ToolStripMenuItem
        '
        Me.Filt5x5ToolStripMenuItem.Name = "Filt5x5ToolStripMenuItem"
        Me.Filt5x5ToolStripMenuItem.Size = New System.Drawing.Size(186, 30)
        Me.Filt5x5ToolStripMenuItem.Text = "5x5 Filter"
        '
        'MedianToolStripMenuItem
        '
        Me.MedianToolStripMenuItem.Name = "MedianToolStripMenuItem"
        Me.MedianToolStripMenuItem.Size = New System.Drawing.Size(186, 30)
        Me.MedianToolStripMenuItem.Text = "Median Filter"
        '
        'TrimEndValsMenuItem11
        '
        Me.TrimEndValsMenuItem11.Name = "TrimEndValsMenuItem11"
        Me.TrimEndValsMenuItem11.Size = New System.Drawing.Size(318, 30)
        Me.TrimEndValsMenuItem11.Text = "Trim End Values"
        '
        'InsertNullValsMenuItem7
        '
        Me.InsertNullValsMenuItem7.Name = "InsertNullValsMenuItem7"
        Me.InsertNullValsMenuItem7.Size = New System.Drawing.Size(318, 30)
        Me.InsertNullValsMenuItem7.Text = "Insert Null Value"
        '
        'CreateContoursMenuItem9
        '
        Me.CreateContoursMenuItem9.Name = "CreateContoursMenuItem9"
        Me.CreateContoursMenuItem9.Size = New System.Drawing.Size(318, 30)
        Me.CreateContoursMenuItem9.Text = "Create Contours"
        Me.CreateContoursMenuItem9.Visible = False
        '
        'PerformMathOperationToolStripMenuItem
        '
        Me.PerformMathOperationToolStripMenuItem.Image = My.Resources.Resources.LayerMath
        Me.PerformMathOperationToolStripMenuItem.Name = "PerformMathOperationToolStripMenuItem"
        Me.PerformMathOperationToolStripMenuItem.Size = New System.Drawing.Size(318, 30)
        Me.PerformMathOperationToolStripMenuItem.Text = "Intra Layer Math"
        '
        'ReProjectToNewUTMZoneToolStripMenuItem
        '
        Me.ReProjectToNewUTMZoneToolStripMenuItem.Image = My.Resources.Resources.W95MBX04
        Me.ReProjectToNewUTMZoneToolStripMenuItem.Name = "ReProjectToNewUTMZoneToolStripMenuItem"
        Me.ReProjectToNewUTMZoneToolStripMenuItem.Size = New System.Drawing.Size(318, 30)
        Me.ReProjectToNewUTMZoneToolStripMenuItem.Text = "Re-Project to This UTM Zone"
        '
        'DecimateToolStripMenuItem
        '
        Me.DecimateToolStripMenuItem.Image = My.Resources.Resources.RGBFlat
        Me.DecimateToolStripMenuItem.Name = "DecimateToolStripMenuItem"
        Me.DecimateToolStripMenuItem.Size = New System.Drawing.Size(318, 30)
        Me.DecimateToolStripMenuItem.Text = "Decimate"
        Me.DecimateToolStripMenuItem.ToolTipText = "Updates the Raster to reduce the number of unique values to the " & _
            " Number of Colors Displayed"
        '
        'CropNullAreasToolStripMenuItem
        '
        Me.CropNullAreasToolStripMenuItem.Image = My.Resources.Resources.cropnulls
        Me.CropNullAreasToolStripMenuItem.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CropNullAreasToolStripMenuItem.Name = "CropNullAreasToolStripMenuItem"
        Me.CropNullAreasToolStripMenuItem.Padding = New System.Windows.Forms.Padding(0)
        Me.CropNullAreasToolStripMenuItem.Size = New System.Drawing.Size(249, 28)
        Me.CropNullAreasToolStripMenuItem.Text = "Crop Null Areas"
        '
        'AppearanceToolStripMenuItem1
        '
        Me.AppearanceToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AttributesToolStripMenuItem, Me.ThematicColorToolStripMenuItem, Me.LoadColorThemeToolStripMenuItem, Me.SaveColorThemeToolStripMenuItem})
        Me.AppearanceToolStripMenuItem1.Image = My.Resources.Resources.properties
        Me.AppearanceToolStripMenuItem1.Name = "AppearanceToolStripMenuItem1"
        Me.AppearanceToolStripMenuItem1.Size = New System.Drawing.Size(249, 30)
        Me.AppearanceToolStripMenuItem1.Text = "Appearance"
        '
        'AttributesToolStripMenuItem
        '
        Me.AttributesToolStripMenuItem.Image = My.Resources.Resources.properties
        Me.AttributesToolStripMenuItem.Name = "AttributesToolStripMenuItem"
        Me.AttributesToolStripMenuItem.Size = New System.Drawing.Size(237, 30)
        Me.AttributesToolStripMenuItem.Text = "Attributes"
        '
        'ThematicColorToolStripMenuItem
        '
        Me.ThematicColorToolStripMenuItem.Image = My.Resources.Resources.ICO00003
        Me.ThematicColorToolStripMenuItem.Name = "ThematicColorToolStripMenuItem"
        Me.ThematicColorToolStripMenuItem.Size = New System.Drawing.Size(237, 30)
        Me.ThematicColorToolStripMenuItem.Text = "Color By Value"
        '
        'LoadColorThemeToolStripMenuItem
        '
        Me.LoadColorThemeToolStripMenuItem.Image = My.Resources.Resources.ColorBar
        Me.LoadColorThemeToolStripMenuItem.Name = "LoadColorThemeToolStripMenuItem"
        Me.LoadColorThemeToolStripMenuItem.Size = New System.Drawing.Size(237, 30)
        Me.LoadColorThemeToolStripMenuItem.Text = "Load Color Theme"
        '
        'SaveColorThemeToolStripMenuItem
        '
        Me.SaveColorThemeToolStripMenuItem.Name = "SaveColorThemeToolStripMenuItem"
        Me.SaveColorThemeToolStripMenuItem.Size = New System.Drawing.Size(237, 30)
        Me.SaveColorThemeToolStripMenuItem.Text = "Save Color Theme"
        '
        'ExportToolStripMenuItem
        '
        Me.ExportToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BMPToolStripMenuItem, Me.JPGWithWorldToolStripMenuItem, Me.TiffWithWorldToolStripMenuItem, Me.Surfer6GridToolStripMenuItem, Me.Surfer7GridToolStripMenuItem, Me.ESRIFloatGridToolStripMenuItem, Me.GKRasterToolStripMenuItem})
        Me.ExportToolStripMenuItem.Image = My.Resources.Resources.DISK06
        Me.ExportToolStripMenuItem.Name = "ExportToolStripMenuItem"
        Me.ExportToolStripMenuItem.Size = New System.Drawing.Size(249, 30)
        Me.ExportToolStripMenuItem.Text = "Save As"
        '
        'BMPToolStripMenuItem
        '
        Me.BMPToolStripMenuItem.Name = "BMPToolStripMenuItem"
        Me.BMPToolStripMenuItem.Size = New System.Drawing.Size(212, 30)
        Me.BMPToolStripMenuItem.Text = "BMP with World"
        '
        'JPGWithWorldToolStripMenuItem
        '
        Me.JPGWithWorldToolStripMenuItem.Name = "JPGWithWorldToolStripMenuItem"
        Me.JPGWithWorldToolStripMenuItem.Size = New System.Drawing.Size(212, 30)
        Me.JPGWithWorldToolStripMenuItem.Text = "JPG with World"
        '
        'TiffWithWorldToolStripMenuItem
        '
        Me.TiffWithWorldToolStripMenuItem.Name = "TiffWithWorldToolStripMenuItem"
        Me.TiffWithWorldToolStripMenuItem.Size = New System.Drawing.Size(212, 30)
        Me.TiffWithWorldToolStripMenuItem.Text = "TIF with World"
        '
        'Surfer6GridToolStripMenuItem
        '
        Me.Surfer6GridToolStripMenuItem.Name = "Surfer6GridToolStripMenuItem"
        Me.Surfer6GridToolStripMenuItem.Size = New System.Drawing.Size(212, 30)
        Me.Surfer6GridToolStripMenuItem.Text = "Surfer 6 Grid"
        '
        'Surfer7GridToolStripMenuItem
        '
        Me.Surfer7GridToolStripMenuItem.Name = "Surfer7GridToolStripMenuItem"
        Me.Surfer7GridToolStripMenuItem.Size = New System.Drawing.Size(212, 30)
        Me.Surfer7GridToolStripMenuItem.Text = "Surfer 7 Grid"
        Me.Surfer7GridToolStripMenuItem.Visible = False
        '
        'ESRIFloatGridToolStripMenuItem
        '
        Me.ESRIFloatGridToolStripMenuItem.Enabled = False
        Me.ESRIFloatGridToolStripMenuItem.Name = "ESRIFloatGridToolStripMenuItem"
        Me.ESRIFloatGridToolStripMenuItem.Size = New System.Drawing.Size(212, 30)
        Me.ESRIFloatGridToolStripMenuItem.Text = "ESRI Float Grid"
        Me.ESRIFloatGridToolStripMenuItem.Visible = False
        '
        'GKRasterToolStripMenuItem
        '
        Me.GKRasterToolStripMenuItem.Name = "GKRasterToolStripMenuItem"
        Me.GKRasterToolStripMenuItem.Size = New System.Drawing.Size(212, 30)
        Me.GKRasterToolStripMenuItem.Text = "SELSAVIO Raster"
        Me.GKRasterToolStripMenuItem.Visible = False
        '
        'RasterRecycleMenuItem5
        '
        Me.RasterRecycleMenuItem5.Image = My.Resources.Resources.Delete
        Me.RasterRecycleMenuItem5.Name = "RasterRecycleMenuItem5"
        Me.RasterRecycleMenuItem5.Size = New System.Drawing.Size(249, 30)
        Me.RasterRecycleMenuItem5.Text = "Send To Recycle Bin"
        '
        'ContextMenuStripDrawing
        '
        Me.ContextMenuStripDrawing.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextMenuStripDrawing.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UnloadLayerToolStripMenuItem, Me.ZoomToThisLayerToolStripMenuItem, Me.OrderToolStripMenuItem, Me.AppearanceToolStripMenuItem, Me.CreateGridToolStripMenuItem, Me.UtilitiesToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.SendToRecycleBinToolStripMenuItem})
        Me.ContextMenuStripDrawing.Name = "ContextMenuStripDrawing"
        Me.ContextMenuStripDrawing.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ContextMenuStripDrawing.Size = New System.Drawing.Size(250, 244)
        '
        'UnloadLayerToolStripMenuItem
        '
        Me.UnloadLayerToolStripMenuItem.Image = My.Resources.Resources.W95MBX01
        Me.UnloadLayerToolStripMenuItem.Name = "UnloadLayerToolStripMenuItem"
        Me.UnloadLayerToolStripMenuItem.Size = New System.Drawing.Size(249, 30)
        Me.UnloadLayerToolStripMenuItem.Text = "Unload Layer"
        '
        'ZoomToThisLayerToolStripMenuItem
        '
        Me.ZoomToThisLayerToolStripMenuItem.Image = My.Resources.Resources.zoomLayer
        Me.ZoomToThisLayerToolStripMenuItem.Name = "ZoomToThisLayerToolStripMenuItem"
        Me.ZoomToThisLayerToolStripMenuItem.Size = New System.Drawing.Size(249, 30)
        Me.ZoomToThisLayerToolStripMenuItem.Text = "Zoom to This Layer"
        '
        'OrderToolStripMenuItem
        '
        Me.OrderToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BringToFrontToolStripMenuItem, Me.SendToBackToolStripMenuItem})
        Me.OrderToolStripMenuItem.Image = My.Resources.Resources.Layers
        Me.OrderToolStripMenuItem.Name = "OrderToolStripMenuItem"
        Me.OrderToolStripMenuItem.Size = New System.Drawing.Size(249, 30)
        Me.OrderToolStripMenuItem.Text = "Order"
        '
        'BringToFrontToolStripMenuItem
        '
        Me.BringToFrontToolStripMenuItem.Image = My.Resources.Resources.layerToFront
        Me.BringToFrontToolStripMenuItem.Name = "BringToFrontToolStripMenuItem"
        Me.BringToFrontToolStripMenuItem.Size = New System.Drawing.Size(202, 30)
        Me.BringToFrontToolStripMenuItem.Text = "Bring to Front"
        '
        'SendToBackToolStripMenuItem
        '
        Me.SendToBackToolStripMenuItem.Image = My.Resources.Resources.layerToBack
        Me.SendToBackToolStripMenuItem.Name = "SendToBackToolStripMenuItem"
        Me.SendToBackToolStripMenuItem.Size = New System.Drawing.Size(202, 30)
        Me.SendToBackToolStripMenuItem.Text = "Send To Back"
        '
        'AppearanceToolStripMenuItem
        '
        Me.AppearanceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditLabelsToolStripMenuItem, Me.ColorAndFillToolStripMenuItem})
        Me.AppearanceToolStripMenuItem.Image = My.Resources.Resources.properties
        Me.AppearanceToolStripMenuItem.Name = "AppearanceToolStripMenuItem"
        Me.AppearanceToolStripMenuItem.Size = New System.Drawing.Size(249, 30)
        Me.AppearanceToolStripMenuItem.Text = "Appearance"
        '
        'EditLabelsToolStripMenuItem
        '
        Me.EditLabelsToolStripMenuItem.Image = My.Resources.Resources.FONT02
        Me.EditLabelsToolStripMenuItem.Name = "EditLabelsToolStripMenuItem"
        Me.EditLabelsToolStripMenuItem.Size = New System.Drawing.Size(196, 30)
        Me.EditLabelsToolStripMenuItem.Text = "Edit Labels"
        '
        'ColorAndFillToolStripMenuItem
        '
        Me.ColorAndFillToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StandardToolStripMenuItem, Me.ThematicColoringToolStripMenuItem})
        Me.ColorAndFillToolStripMenuItem.Image = My.Resources.Resources.ICO00002
        Me.ColorAndFillToolStripMenuItem.Name = "ColorAndFillToolStripMenuItem"
        Me.ColorAndFillToolStripMenuItem.Size = New System.Drawing.Size(196, 30)
        Me.ColorAndFillToolStripMenuItem.Text = "Color and Fill"
        '
        'StandardToolStripMenuItem
        '
        Me.StandardToolStripMenuItem.Image = My.Resources.Resources.ICO00002
        Me.StandardToolStripMenuItem.Name = "StandardToolStripMenuItem"
        Me.StandardToolStripMenuItem.Size = New System.Drawing.Size(236, 30)
        Me.StandardToolStripMenuItem.Text = "Standard"
        '
        'ThematicColoringToolStripMenuItem
        '
        Me.ThematicColoringToolStripMenuItem.Image = My.Resources.Resources.ICO00003
        Me.ThematicColoringToolStripMenuItem.Name = "ThematicColoringToolStripMenuItem"
        Me.ThematicColoringToolStripMenuItem.Size = New System.Drawing.Size(236, 30)
        Me.ThematicColoringToolStripMenuItem.Text = "Thematic Coloring"
        '
        'CreateGridToolStripMenuItem
        '
        Me.CreateGridToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CreateGridFromPolygonsToolStripMenuItem, Me.CreateGridFromPointsToolStripMenuItem})
        Me.CreateGridToolStripMenuItem.Image = My.Resources.Resources.SurferG
        Me.CreateGridToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CreateGridToolStripMenuItem.Name = "CreateGridToolStripMenuItem"
        Me.CreateGridToolStripMenuItem.Size = New System.Drawing.Size(249, 30)
        Me.CreateGridToolStripMenuItem.Text = "Create Grid"
        '
        'CreateGridFromPolygonsToolStripMenuItem
        '
        Me.CreateGridFromPolygonsToolStripMenuItem.Image = My.Resources.Resources.zSHPPoly
        Me.CreateGridFromPolygonsToolStripMenuItem.Name = "CreateGridFromPolygonsToolStripMenuItem"
        Me.CreateGridFromPolygonsToolStripMenuItem.Size = New System.Drawing.Size(306, 30)
        Me.CreateGridFromPolygonsToolStripMenuItem.Text = "Create Grid From Polygons"
        '
        'CreateGridFromPointsToolStripMenuItem
        '
        Me.CreateGridFromPointsToolStripMenuItem.Image = My.Resources.Resources.zshppoint
        Me.CreateGridFromPointsToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.CreateGridFromPointsToolStripMenuItem.Name = "CreateGridFromPointsToolStripMenuItem"
        Me.CreateGridFromPointsToolStripMenuItem.Size = New System.Drawing.Size(306, 30)
        Me.CreateGridFromPointsToolStripMenuItem.Text = "Create Grid from Points"
        '
        'UtilitiesToolStripMenuItem
        '
        Me.UtilitiesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConvertPointSHPToPathToolStripMenuItem, Me.MergeSHPFilesWithZAdjustToolStripMenuItem, Me.MergeAllVisibleSHPsToolStripMenuItem, Me.AdjustGeoReferenceToolStripMenuItem, Me.ExportPointFileToLocalProjectionToolStripMenuItem, Me.AdjustPointOffsetByHeadingToolStripMenuItem, Me.ConvertSHPToKMLToolStripMenuItem})
        Me.UtilitiesToolStripMenuItem.Image = My.Resources.Resources.WRENCH
        Me.UtilitiesToolStripMenuItem.Name = "UtilitiesToolStripMenuItem"
        Me.UtilitiesToolStripMenuItem.Size = New System.Drawing.Size(249, 30)
        Me.UtilitiesToolStripMenuItem.Text = "Utilities"
        '
        'ConvertPointSHPToPathToolStripMenuItem
        '
        Me.ConvertPointSHPToPathToolStripMenuItem.Name = "ConvertPointSHPToPathToolStripMenuItem"
        Me.ConvertPointSHPToPathToolStripMenuItem.Size = New System.Drawing.Size(363, 30)
        Me.ConvertPointSHPToPathToolStripMenuItem.Text = "Convert Point SHP to Path"
        '
        'MergeSHPFilesWithZAdjustToolStripMenuItem
        '
        Me.MergeSHPFilesWithZAdjustToolStripMenuItem.Name = "MergeSHPFilesWithZAdjustToolStripMenuItem"
        Me.MergeSHPFilesWithZAdjustToolStripMenuItem.Size = New System.Drawing.Size(363, 30)
        Me.MergeSHPFilesWithZAdjustToolStripMenuItem.Text = "Merge SHP Files with Z Adjust"
        '
        'MergeAllVisibleSHPsToolStripMenuItem
        '
        Me.MergeAllVisibleSHPsToolStripMenuItem.Name = "MergeAllVisibleSHPsToolStripMenuItem"
        Me.MergeAllVisibleSHPsToolStripMenuItem.Size = New System.Drawing.Size(363, 30)
        Me.MergeAllVisibleSHPsToolStripMenuItem.Text = "Merge All Visible SHP's"
        '
        'AdjustGeoReferenceToolStripMenuItem
        '
        Me.AdjustGeoReferenceToolStripMenuItem.Name = "AdjustGeoReferenceToolStripMenuItem"
        Me.AdjustGeoReferenceToolStripMenuItem.Size = New System.Drawing.Size(363, 30)
        Me.AdjustGeoReferenceToolStripMenuItem.Text = "Adjust Geo-Reference"
        '
        'ExportPointFileToLocalProjectionToolStripMenuItem
        '
        Me.ExportPointFileToLocalProjectionToolStripMenuItem.Name = "ExportPointFileToLocalProjectionToolStripMenuItem"
        Me.ExportPointFileToLocalProjectionToolStripMenuItem.Size = New System.Drawing.Size(363, 30)
        Me.ExportPointFileToLocalProjectionToolStripMenuItem.Text = "Export Point File to Local Projection"
        '
        'AdjustPointOffsetByHeadingToolStripMenuItem
        '
        Me.AdjustPointOffsetByHeadingToolStripMenuItem.Name = "AdjustPointOffsetByHeadingToolStripMenuItem"
        Me.AdjustPointOffsetByHeadingToolStripMenuItem.Size = New System.Drawing.Size(363, 30)
        Me.AdjustPointOffsetByHeadingToolStripMenuItem.Text = "Offset Points By Heading"
        '
        'ConvertSHPToKMLToolStripMenuItem
        '
        Me.ConvertSHPToKMLToolStripMenuItem.Name = "ConvertSHPToKMLToolStripMenuItem"
        Me.ConvertSHPToKMLToolStripMenuItem.Size = New System.Drawing.Size(363, 30)
        Me.ConvertSHPToKMLToolStripMenuItem.Text = "Convert SHP to KML"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GKDrawingToolStripMenuItem, Me.SHPFileToolStripMenuItem})
        Me.SaveAsToolStripMenuItem.Image = My.Resources.Resources.DISK06
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(249, 30)
        Me.SaveAsToolStripMenuItem.Text = "Save As"
        '
        'GKDrawingToolStripMenuItem
        '
        Me.GKDrawingToolStripMenuItem.Name = "GKDrawingToolStripMenuItem"
        Me.GKDrawingToolStripMenuItem.Size = New System.Drawing.Size(177, 30)
        Me.GKDrawingToolStripMenuItem.Text = "SELSAVIO Drawing"
        '
        'SHPFileToolStripMenuItem
        '
        Me.SHPFileToolStripMenuItem.Name = "SHPFileToolStripMenuItem"
        Me.SHPFileToolStripMenuItem.Size = New System.Drawing.Size(177, 30)
        Me.SHPFileToolStripMenuItem.Text = "SHP File"
        '
        'SendToRecycleBinToolStripMenuItem
        '
        Me.SendToRecycleBinToolStripMenuItem.Image = My.Resources.Resources.Delete
        Me.SendToRecycleBinToolStripMenuItem.Name = "SendToRecycleBinToolStripMenuItem"
        Me.SendToRecycleBinToolStripMenuItem.Size = New System.Drawing.Size(249, 30)
        Me.SendToRecycleBinToolStripMenuItem.Text = "Send To Recycle Bin"
        '
        'ContextMenuYield
        '
        Me.ContextMenuYield.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextMenuYield.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsYieldReload, Me.tsYieldLoadInEditor, Me.tsYieldExportToSHP})
        Me.ContextMenuYield.Name = "ContextMenuYield"
        Me.ContextMenuYield.Size = New System.Drawing.Size(239, 94)
        '
        'tsYieldReload
        '
        Me.tsYieldReload.Name = "tsYieldReload"
        Me.tsYieldReload.Size = New System.Drawing.Size(238, 30)
        Me.tsYieldReload.Text = "Reload from File"
        '
        'tsYieldLoadInEditor
        '
        Me.tsYieldLoadInEditor.Name = "tsYieldLoadInEditor"
        Me.tsYieldLoadInEditor.Size = New System.Drawing.Size(238, 30)
        Me.tsYieldLoadInEditor.Text = "Load In Yield Editor"
        '
        'tsYieldExportToSHP
        '
        Me.tsYieldExportToSHP.Name = "tsYieldExportToSHP"
        Me.tsYieldExportToSHP.Size = New System.Drawing.Size(238, 30)
        Me.tsYieldExportToSHP.Text = "Export SHP File"
        '
        'FileSystemWatcher1
        '
        Me.FileSystemWatcher1.EnableRaisingEvents = True
        Me.FileSystemWatcher1.SynchronizingObject = Me
        '
        'TreeView1
        '
        Me.TreeView1.AllowDrop = True
        Me.TreeView1.CheckBoxes = True
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.HideSelection = False
        Me.TreeView1.ImageIndex = 20
        Me.TreeView1.ImageList = Me.ImageFileType
        Me.TreeView1.Location = New System.Drawing.Point(0, 0)
        Me.TreeView1.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 20
        Me.TreeView1.Size = New System.Drawing.Size(461, 718)
        Me.TreeView1.TabIndex = 24
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label1.Location = New System.Drawing.Point(0, 718)
        Me.Label1.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(461, 19)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "Label1"
        '
        'UcNewDataTree
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(144.0!, 144.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.Name = "UcNewDataTree"
        Me.Size = New System.Drawing.Size(461, 768)
        Me.ContextMenuStripFolder.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ContextMenuMBRaster.ResumeLayout(False)
        Me.ContextMenuStripRaster.ResumeLayout(False)
        Me.ContextMenuStripDrawing.ResumeLayout(False)
        Me.ContextMenuYield.ResumeLayout(False)
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
