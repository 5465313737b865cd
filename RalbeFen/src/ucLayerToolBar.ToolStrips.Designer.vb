Partial Class ucLayerToolBar
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents tsLayer As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbRemoveLayer As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbZoomToLayer As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbBringFront As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSendToBack As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSaveAs As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbButtonSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbLayerVis As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSurface As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbSurfThematicColor As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbFilters As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents X3LowPassToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents X5LowPassToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbFill As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents X3FillToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents X5FillToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbReplacePixels As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbThreshold As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbProperties As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbCropRaster As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents AllVisibleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbReduceBoundaryEffect As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents mnuBordEff10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBordEff20 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBordEff30 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBordEff45 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBordEff60 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBordEff75 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbIntraLayerMath As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbCropNulls As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsDrawing As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbDrawStyle As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbThemeDraw As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDrawLabelSettings As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDrawObject As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbMultiPoint As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbVertEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDrawCircle As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbShowTable As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDrawProperties As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbColumnMath As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDeleteSelected As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsRGBImage As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbArrangeLayers As System.Windows.Forms.ToolStripButton

End Class
