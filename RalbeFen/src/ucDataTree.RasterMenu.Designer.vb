Partial Class ucDataTree
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents PerformMathOperationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateContoursMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertNullValsMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TrimEndValsMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReProjectToNewUTMZoneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DecimateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ThematicColorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AttributesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AppearanceToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadColorThemeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveColorThemeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CropNullAreasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MedianToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Filt5x5ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomToThisLayerMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnloadRasterMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripRaster As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BringToFrontMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SendToBackMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Filt3x3ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BMPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents JPGWithWorldToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TiffWithWorldToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Surfer6GridToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Surfer7GridToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ESRIFloatGridToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GKRasterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RasterRecycleMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SendToRecycleBinToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbNewFolder As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbCreateSHPFromTemplate As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tsbExplore As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbRefresh As System.Windows.Forms.ToolStripButton

End Class
