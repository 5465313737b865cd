Partial Class UcNewDataTree
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents CropNullAreasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AppearanceToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AttributesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ThematicColorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadColorThemeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveColorThemeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BMPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents JPGWithWorldToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TiffWithWorldToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Surfer6GridToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Surfer7GridToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ESRIFloatGridToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GKRasterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RasterRecycleMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripFolder As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CreateNewFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateSHPFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExploreThisFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteThisFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripDrawing As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents UnloadLayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomToThisLayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OrderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BringToFrontToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SendToBackToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AppearanceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditLabelsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColorAndFillToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StandardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ThematicColoringToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateGridToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateGridFromPolygonsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateGridFromPointsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UtilitiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConvertPointSHPToPathToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MergeSHPFilesWithZAdjustToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MergeAllVisibleSHPsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AdjustGeoReferenceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportPointFileToLocalProjectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AdjustPointOffsetByHeadingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
