Partial Class ucDataTree
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents tsbNewSHP As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbUnlockTree As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsYieldExportToSHP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsYieldLoadInEditor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuYield As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SHPFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GKDrawingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExtractCurrView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBandSel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMBRasterAttributes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExtractFromTIF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRecycleMBRaster As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateNewFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripFolder As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CreateSHPFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExploreThisFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteThisFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FBD1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents SFD1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ReProjectToThisUTMZoneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMBRasToFront As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MBRasterBringToFront As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMBRasToBack As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUnloadMBRaster As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuMBRaster As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuMBZoom2Layer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuExpBMP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuExpJPG As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuExpTIF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UtilitiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConvertPointSHPToPathToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MergeSHPFilesWithZAdjustToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MergeAllVisibleSHPsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AdjustGeoReferenceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportPointFileToLocalProjectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AdjustPointOffsetByHeadingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateGridFromPointsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
