<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucMapToolBar
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripZoomExtents = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripZoomIn = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripZoomOut = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripPan = New System.Windows.Forms.ToolStripButton()
        Me.ToolstripMeasure = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripProfile = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripPrint = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSelectPoints = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSelectLines = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSelectPolygons = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSelReplace = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSelectAdd = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSelectSubtract = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripClearSelection = New System.Windows.Forms.ToolStripButton()
        Me.TSBLlb1 = New System.Windows.Forms.ToolStripLabel()
        Me.tsblblSelCount = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSelectClick = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSelectByRectangle = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSelectByPolygon = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSaveSelection = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMapMath = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripMapMathMult = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripDropDownButtonQuickScript = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsslHelperLine = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tsProgressLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.TimerRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.AutoSize = False
        Me.ToolStrip1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStrip1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripZoomExtents, Me.ToolStripButton2, Me.ToolStripZoomIn, Me.ToolStripZoomOut, Me.ToolStripPan, Me.ToolstripMeasure, Me.ToolStripProfile, Me.ToolStripSeparator1, Me.ToolStripPrint, Me.ToolStripSelectPoints, Me.ToolStripSelectLines, Me.ToolStripSelectPolygons, Me.ToolStripSeparator3, Me.ToolStripSelReplace, Me.ToolStripSelectAdd, Me.ToolStripSelectSubtract, Me.ToolStripClearSelection, Me.TSBLlb1, Me.tsblblSelCount, Me.ToolStripSeparator4, Me.ToolStripSelectClick, Me.ToolStripSelectByRectangle, Me.ToolStripSelectByPolygon, Me.ToolStripSaveSelection, Me.ToolStripSeparator5, Me.ToolStripMapMath, Me.ToolStripMapMathMult, Me.ToolStripDropDownButtonQuickScript})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStrip1.Size = New System.Drawing.Size(1659, 64)
        Me.ToolStrip1.TabIndex = 9
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripZoomExtents
        '
        Me.ToolStripZoomExtents.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripZoomExtents.Image = My.Resources.Resources.arrow_out
        Me.ToolStripZoomExtents.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripZoomExtents.Name = "ToolStripZoomExtents"
        Me.ToolStripZoomExtents.Size = New System.Drawing.Size(36, 61)
        Me.ToolStripZoomExtents.Text = "Zoom to Project Extents"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = My.Resources.Resources.ZoomWindow
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(36, 61)
        Me.ToolStripButton2.ToolTipText = "Zoom To Drawn Rectangle"
        '
        'ToolStripZoomIn
        '
        Me.ToolStripZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripZoomIn.Image = My.Resources.Resources.ZoomIn
        Me.ToolStripZoomIn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripZoomIn.Name = "ToolStripZoomIn"
        Me.ToolStripZoomIn.Size = New System.Drawing.Size(36, 61)
        Me.ToolStripZoomIn.ToolTipText = "Zoom In"
        '
        'ToolStripZoomOut
        '
        Me.ToolStripZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripZoomOut.Image = My.Resources.Resources.ZoomOut
        Me.ToolStripZoomOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripZoomOut.Name = "ToolStripZoomOut"
        Me.ToolStripZoomOut.Size = New System.Drawing.Size(36, 61)
        Me.ToolStripZoomOut.ToolTipText = "Zoom Out"
        '
        'ToolStripPan
        '
        Me.ToolStripPan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripPan.Image = My.Resources.Resources.Hand2
        Me.ToolStripPan.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripPan.Name = "ToolStripPan"
        Me.ToolStripPan.Size = New System.Drawing.Size(36, 61)
        Me.ToolStripPan.Text = "ToolStripPan"
        Me.ToolStripPan.ToolTipText = "Slide Map"
        '
        'ToolstripMeasure
        '
        Me.ToolstripMeasure.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolstripMeasure.Image = My.Resources.Resources.RULERS
        Me.ToolstripMeasure.ImageTransparentColor = System.Drawing.Color.WhiteSmoke
        Me.ToolstripMeasure.Name = "ToolstripMeasure"
        Me.ToolstripMeasure.Size = New System.Drawing.Size(36, 61)
        Me.ToolstripMeasure.ToolTipText = "Measure"
        '
        'ToolStripProfile
        '
        Me.ToolStripProfile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripProfile.Image = My.Resources.Resources.SINEWAVE
        Me.ToolStripProfile.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripProfile.Name = "ToolStripProfile"
        Me.ToolStripProfile.Size = New System.Drawing.Size(36, 61)
        Me.ToolStripProfile.ToolTipText = "Profile"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 64)
        '
        'ToolStripPrint
        '
        Me.ToolStripPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripPrint.Image = My.Resources.Resources.Print32
        Me.ToolStripPrint.ImageTransparentColor = System.Drawing.Color.Silver
        Me.ToolStripPrint.Name = "ToolStripPrint"
        Me.ToolStripPrint.Size = New System.Drawing.Size(36, 61)
        Me.ToolStripPrint.ToolTipText = "Print"
        '
        'ToolStripSelectPoints
        '
        Me.ToolStripSelectPoints.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSelectPoints.Image = My.Resources.Resources.SelectPoints
        Me.ToolStripSelectPoints.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSelectPoints.Name = "ToolStripSelectPoints"
        Me.ToolStripSelectPoints.Size = New System.Drawing.Size(36, 61)
        Me.ToolStripSelectPoints.ToolTipText = "Select Only Points"
        Me.ToolStripSelectPoints.Visible = False
        '
        'ToolStripSelectLines
        '
        Me.ToolStripSelectLines.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSelectLines.Image = My.Resources.Resources.selectlines1
        Me.ToolStripSelectLines.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSelectLines.Name = "ToolStripSelectLines"
        Me.ToolStripSelectLines.Size = New System.Drawing.Size(36, 61)
        Me.ToolStripSelectLines.ToolTipText = "Select Only Lines"
        Me.ToolStripSelectLines.Visible = False
        '
        'ToolStripSelectPolygons
        '
        Me.ToolStripSelectPolygons.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSelectPolygons.Image = My.Resources.Resources.SelectPolys
        Me.ToolStripSelectPolygons.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSelectPolygons.Name = "ToolStripSelectPolygons"
        Me.ToolStripSelectPolygons.Size = New System.Drawing.Size(36, 61)
        Me.ToolStripSelectPolygons.ToolTipText = "Select Only Polygons"
        Me.ToolStripSelectPolygons.Visible = False
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 64)
        Me.ToolStripSeparator3.Visible = False
        '
        'ToolStripSelReplace
        '
        Me.ToolStripSelReplace.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSelReplace.Image = My.Resources.Resources.SelectModeReplace
        Me.ToolStripSelReplace.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSelReplace.Name = "ToolStripSelReplace"
        Me.ToolStripSelReplace.Size = New System.Drawing.Size(36, 61)
        Me.ToolStripSelReplace.ToolTipText = "Selection Mode: Replace"
        '
        'ToolStripSelectAdd
        '
        Me.ToolStripSelectAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSelectAdd.Image = My.Resources.Resources.SelectModeAdd
        Me.ToolStripSelectAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSelectAdd.Name = "ToolStripSelectAdd"
        Me.ToolStripSelectAdd.Size = New System.Drawing.Size(36, 61)
        Me.ToolStripSelectAdd.ToolTipText = "Selection Mode: Add"
        '
        'ToolStripSelectSubtract
        '
        Me.ToolStripSelectSubtract.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSelectSubtract.Image = My.Resources.Resources.SelectModeSubtract
        Me.ToolStripSelectSubtract.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSelectSubtract.Name = "ToolStripSelectSubtract"
        Me.ToolStripSelectSubtract.Size = New System.Drawing.Size(36, 61)
        Me.ToolStripSelectSubtract.Text = "ToolStripSelectSubtract"
        Me.ToolStripSelectSubtract.ToolTipText = "Selection Mode: Subtract"
        '
        'ToolStripClearSelection
        '
        Me.ToolStripClearSelection.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripClearSelection.Image = My.Resources.Resources.SelectClear
        Me.ToolStripClearSelection.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripClearSelection.Name = "ToolStripClearSelection"
        Me.ToolStripClearSelection.Size = New System.Drawing.Size(36, 61)
        Me.ToolStripClearSelection.ToolTipText = "Clear Selection"
        '
        'TSBLlb1
        '
        Me.TSBLlb1.BackColor = System.Drawing.Color.White
        Me.TSBLlb1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.TSBLlb1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TSBLlb1.Name = "TSBLlb1"
        Me.TSBLlb1.Size = New System.Drawing.Size(84, 61)
        Me.TSBLlb1.Text = "Selected: "
        '
        'tsblblSelCount
        '
        Me.tsblblSelCount.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsblblSelCount.Name = "tsblblSelCount"
        Me.tsblblSelCount.Size = New System.Drawing.Size(18, 61)
        Me.tsblblSelCount.Text = "0"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 64)
        '
        'ToolStripSelectClick
        '
        Me.ToolStripSelectClick.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSelectClick.Image = My.Resources.Resources.SelecBytPoint
        Me.ToolStripSelectClick.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSelectClick.Name = "ToolStripSelectClick"
        Me.ToolStripSelectClick.Size = New System.Drawing.Size(36, 61)
        Me.ToolStripSelectClick.ToolTipText = "Select With Click"
        '
        'ToolStripSelectByRectangle
        '
        Me.ToolStripSelectByRectangle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSelectByRectangle.Image = My.Resources.Resources.SelectRect
        Me.ToolStripSelectByRectangle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSelectByRectangle.Name = "ToolStripSelectByRectangle"
        Me.ToolStripSelectByRectangle.Size = New System.Drawing.Size(36, 61)
        Me.ToolStripSelectByRectangle.ToolTipText = "Select By Rectangle"
        '
        'ToolStripSelectByPolygon
        '
        Me.ToolStripSelectByPolygon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSelectByPolygon.Image = My.Resources.Resources.SelectPoly
        Me.ToolStripSelectByPolygon.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSelectByPolygon.Name = "ToolStripSelectByPolygon"
        Me.ToolStripSelectByPolygon.Size = New System.Drawing.Size(36, 61)
        Me.ToolStripSelectByPolygon.ToolTipText = "Select By Polygon"
        '
        'ToolStripSaveSelection
        '
        Me.ToolStripSaveSelection.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSaveSelection.Image = My.Resources.Resources.SaveSelection
        Me.ToolStripSaveSelection.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSaveSelection.Name = "ToolStripSaveSelection"
        Me.ToolStripSaveSelection.Size = New System.Drawing.Size(36, 61)
        Me.ToolStripSaveSelection.ToolTipText = "Save Selected Objects to New Layer"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 64)
        '
        'ToolStripMapMath
        '
        Me.ToolStripMapMath.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripMapMath.Image = My.Resources.Resources.LayerMath
        Me.ToolStripMapMath.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripMapMath.Name = "ToolStripMapMath"
        Me.ToolStripMapMath.Size = New System.Drawing.Size(36, 61)
        Me.ToolStripMapMath.ToolTipText = "Multi Layer Map Math"
        '
        'ToolStripMapMathMult
        '
        Me.ToolStripMapMathMult.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripMapMathMult.Image = My.Resources.Resources.LayerMathMult
        Me.ToolStripMapMathMult.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripMapMathMult.Name = "ToolStripMapMathMult"
        Me.ToolStripMapMathMult.Size = New System.Drawing.Size(36, 61)
        Me.ToolStripMapMathMult.ToolTipText = "Multiple Output Map Math"
        Me.ToolStripMapMathMult.Visible = False
        '
        'ToolStripDropDownButtonQuickScript
        '
        Me.ToolStripDropDownButtonQuickScript.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButtonQuickScript.Image = My.Resources.Resources.QuickMath
        Me.ToolStripDropDownButtonQuickScript.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButtonQuickScript.Name = "ToolStripDropDownButtonQuickScript"
        Me.ToolStripDropDownButtonQuickScript.Size = New System.Drawing.Size(50, 61)
        Me.ToolStripDropDownButtonQuickScript.ToolTipText = "Run Quick Math DLL"
        '
        'tsslHelperLine
        '
        Me.tsslHelperLine.Name = "tsslHelperLine"
        Me.tsslHelperLine.Size = New System.Drawing.Size(1636, 17)
        Me.tsslHelperLine.Spring = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsslHelperLine, Me.tsProgressLabel, Me.tsProgressBar})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 64)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(2, 0, 21, 0)
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.StatusStrip1.Size = New System.Drawing.Size(1659, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 10
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tsProgressLabel
        '
        Me.tsProgressLabel.Name = "tsProgressLabel"
        Me.tsProgressLabel.Size = New System.Drawing.Size(41, 25)
        Me.tsProgressLabel.Text = "Idle"
        Me.tsProgressLabel.Visible = False
        '
        'tsProgressBar
        '
        Me.tsProgressBar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsProgressBar.AutoSize = False
        Me.tsProgressBar.Name = "tsProgressBar"
        Me.tsProgressBar.Size = New System.Drawing.Size(240, 24)
        Me.tsProgressBar.Step = 20
        Me.tsProgressBar.Visible = False
        '
        'TimerRefresh
        '
        Me.TimerRefresh.Interval = 10000
        '
        'ucMapToolBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(144.0!, 144.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "ucMapToolBar"
        Me.Size = New System.Drawing.Size(1659, 86)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ToolStripSelectClick As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripZoomExtents As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripZoomIn As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripZoomOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripPan As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolstripMeasure As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripProfile As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripPrint As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolStripSelectPoints As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolStripSelectLines As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolStripSelectPolygons As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents ToolStripSelReplace As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolStripSelectAdd As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolStripSelectSubtract As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripClearSelection As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBLlb1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsblblSelCount As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSelectByRectangle As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSelectByPolygon As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSaveSelection As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMapMath As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripMapMathMult As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsslHelperLine As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tsProgressLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripDropDownButtonQuickScript As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents TimerRefresh As System.Windows.Forms.Timer
End Class
