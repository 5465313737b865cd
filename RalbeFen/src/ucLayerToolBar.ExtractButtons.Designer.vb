Partial Class ucLayerToolBar
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents tsbImageEqualize As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbResetColorBalance As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDarken As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbBrighten As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbRGBProperties As System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusStripCurrLayer As System.Windows.Forms.StatusStrip
    Friend WithEvents tsActiveLayerLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnInvertAndMakePositive As System.Windows.Forms.ToolStripButton
    Friend WithEvents JustThisLayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonExplodePolyPolygon As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSurfColorTheme As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tsbCorrelation As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbFixedTheme As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents cmbInterpSurf As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents cboTransparencySurf As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents cmbInterpImg As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents cboTransparencyImg As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tbbExtractSingle As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tbbExtractRedNDVI As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tsbAutoZone As System.Windows.Forms.ToolStripButton
    Friend WithEvents RedNDVIToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GreenNDVIToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VisibleVIToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonExtractSID As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ExtractRGBImageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExtractCIRImageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExtractVisVIToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExtractRedNDVIToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExtractGreenNDVIToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsWMS As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripWMSSingleBand As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMBImageAndVegIndex As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tsWMSExtractRGB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsWMSExtractRGBAndVisVI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsWMSExtractNRG As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsWMSExtractNRGandNDVIR As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsWMSExtractNRGandNDVIG As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Band1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Band2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Band3ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExtractBand1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonMoveSelectedObjects As System.Windows.Forms.ToolStripButton

End Class
