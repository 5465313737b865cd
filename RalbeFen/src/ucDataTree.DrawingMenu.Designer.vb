Partial Class ucDataTree
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents CreateGridFromPolygonsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateGridToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ThematicColoringToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StandardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomToThisLayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnloadLayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripDrawing As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents OrderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BringToFrontToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SendToBackToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AppearanceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditLabelsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColorAndFillToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageFileType As System.Windows.Forms.ImageList
    Friend WithEvents CreateContourPolygonsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LatLonGeoTiffToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GeoTiffToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GoogleEarthKMZToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BufferSelectedPolygonsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenInYieldEditorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnloadLayerToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateGridToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FromPointsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FromPolygonsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MergeAllVisibleBYFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConcaveHullToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GenerateBoundaryToolStripToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResetAllFlaggedPointsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripWMS As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItemRecycleBin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemExBmp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemExJpg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemExTif As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KMLFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddToExistingKMLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SummarizeAnotherLayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SurfaceKrigingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SurfaceKrigingToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RGBTifWithVISVIToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
