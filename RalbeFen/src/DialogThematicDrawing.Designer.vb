<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogThematicDrawing
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblExample = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbDBFields = New System.Windows.Forms.ComboBox()
        Me.FontDialog1 = New System.Windows.Forms.FontDialog()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.radCrossHair = New System.Windows.Forms.RadioButton()
        Me.chkFillPolys = New System.Windows.Forms.CheckBox()
        Me.radTriangle = New System.Windows.Forms.RadioButton()
        Me.radSquare = New System.Windows.Forms.RadioButton()
        Me.radCircle = New System.Windows.Forms.RadioButton()
        Me.lstColorEntries = New System.Windows.Forms.ListView()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblCoeffVar = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lbl98Low = New System.Windows.Forms.Label()
        Me.lblMax = New System.Windows.Forms.Label()
        Me.lblMin = New System.Windows.Forms.Label()
        Me.lblStdDev = New System.Windows.Forms.Label()
        Me.lblMean = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblWeightCOV = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.radNaturalBreaks = New System.Windows.Forms.RadioButton()
        Me.rad98Stretch = New System.Windows.Forms.RadioButton()
        Me.RadTwoStdDevStrtch = New System.Windows.Forms.RadioButton()
        Me.RadEqualArea = New System.Windows.Forms.RadioButton()
        Me.RadEqualInterval = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbColSelect = New System.Windows.Forms.ComboBox()
        Me.radManualColor = New System.Windows.Forms.RadioButton()
        Me.radAutoColor = New System.Windows.Forms.RadioButton()
        Me.picColbar = New System.Windows.Forms.PictureBox()
        Me.gbRanges = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtSrcMax = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtSrcMin = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.nupdnRangeCountSelect = New System.Windows.Forms.NumericUpDown()
        Me.picHisto = New System.Windows.Forms.PictureBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.NUD1 = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.picColbar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbRanges.SuspendLayout()
        CType(Me.nupdnRangeCountSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picHisto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUD1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(24, 879)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(200, 44)
        Me.btnApply.TabIndex = 2
        Me.btnApply.Text = "Apply"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 96)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(328, 30)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "First Row Value"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblExample
        '
        Me.lblExample.BackColor = System.Drawing.Color.White
        Me.lblExample.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblExample.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExample.Location = New System.Drawing.Point(16, 133)
        Me.lblExample.Name = "lblExample"
        Me.lblExample.Size = New System.Drawing.Size(336, 39)
        Me.lblExample.TabIndex = 6
        Me.lblExample.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(336, 29)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Source Database Column"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbDBFields
        '
        Me.cmbDBFields.Location = New System.Drawing.Point(16, 44)
        Me.cmbDBFields.Name = "cmbDBFields"
        Me.cmbDBFields.Size = New System.Drawing.Size(336, 33)
        Me.cmbDBFields.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 207)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(184, 29)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Point Size (Feet)"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.radCrossHair)
        Me.GroupBox1.Controls.Add(Me.chkFillPolys)
        Me.GroupBox1.Controls.Add(Me.radTriangle)
        Me.GroupBox1.Controls.Add(Me.radSquare)
        Me.GroupBox1.Controls.Add(Me.radCircle)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 266)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(344, 155)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Point Style"
        '
        'radCrossHair
        '
        Me.radCrossHair.Location = New System.Drawing.Point(164, 103)
        Me.radCrossHair.Name = "radCrossHair"
        Me.radCrossHair.Size = New System.Drawing.Size(164, 37)
        Me.radCrossHair.TabIndex = 20
        Me.radCrossHair.Text = "CrossHair"
        '
        'chkFillPolys
        '
        Me.chkFillPolys.Location = New System.Drawing.Point(160, 30)
        Me.chkFillPolys.Name = "chkFillPolys"
        Me.chkFillPolys.Size = New System.Drawing.Size(176, 29)
        Me.chkFillPolys.TabIndex = 19
        Me.chkFillPolys.Text = "Fill Polygons"
        '
        'radTriangle
        '
        Me.radTriangle.Location = New System.Drawing.Point(24, 103)
        Me.radTriangle.Name = "radTriangle"
        Me.radTriangle.Size = New System.Drawing.Size(128, 37)
        Me.radTriangle.TabIndex = 18
        Me.radTriangle.Text = "Triangle"
        '
        'radSquare
        '
        Me.radSquare.Location = New System.Drawing.Point(24, 66)
        Me.radSquare.Name = "radSquare"
        Me.radSquare.Size = New System.Drawing.Size(128, 36)
        Me.radSquare.TabIndex = 17
        Me.radSquare.Text = "Square"
        '
        'radCircle
        '
        Me.radCircle.Location = New System.Drawing.Point(24, 30)
        Me.radCircle.Name = "radCircle"
        Me.radCircle.Size = New System.Drawing.Size(128, 35)
        Me.radCircle.TabIndex = 16
        Me.radCircle.Text = "Circle"
        '
        'lstColorEntries
        '
        Me.lstColorEntries.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstColorEntries.GridLines = True
        Me.lstColorEntries.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstColorEntries.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lstColorEntries.LabelEdit = True
        Me.lstColorEntries.Location = New System.Drawing.Point(560, 436)
        Me.lstColorEntries.MultiSelect = False
        Me.lstColorEntries.Name = "lstColorEntries"
        Me.lstColorEntries.Size = New System.Drawing.Size(576, 502)
        Me.lstColorEntries.TabIndex = 17
        Me.lstColorEntries.UseCompatibleStateImageBehavior = False
        Me.lstColorEntries.View = System.Windows.Forms.View.Details
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblCoeffVar)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.lbl98Low)
        Me.GroupBox3.Controls.Add(Me.lblMax)
        Me.GroupBox3.Controls.Add(Me.lblMin)
        Me.GroupBox3.Controls.Add(Me.lblStdDev)
        Me.GroupBox3.Controls.Add(Me.lblMean)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Location = New System.Drawing.Point(776, 214)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(360, 211)
        Me.GroupBox3.TabIndex = 21
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Layer Statistics"
        '
        'lblCoeffVar
        '
        Me.lblCoeffVar.Location = New System.Drawing.Point(212, 174)
        Me.lblCoeffVar.Name = "lblCoeffVar"
        Me.lblCoeffVar.Size = New System.Drawing.Size(120, 25)
        Me.lblCoeffVar.TabIndex = 13
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(24, 174)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(176, 25)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "Coeff of Var"
        '
        'lbl98Low
        '
        Me.lbl98Low.Location = New System.Drawing.Point(212, 144)
        Me.lbl98Low.Name = "lbl98Low"
        Me.lbl98Low.Size = New System.Drawing.Size(140, 26)
        Me.lbl98Low.TabIndex = 10
        Me.lbl98Low.Visible = False
        '
        'lblMax
        '
        Me.lblMax.Location = New System.Drawing.Point(212, 114)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(140, 26)
        Me.lblMax.TabIndex = 9
        '
        'lblMin
        '
        Me.lblMin.Location = New System.Drawing.Point(212, 85)
        Me.lblMin.Name = "lblMin"
        Me.lblMin.Size = New System.Drawing.Size(140, 26)
        Me.lblMin.TabIndex = 8
        '
        'lblStdDev
        '
        Me.lblStdDev.Location = New System.Drawing.Point(212, 55)
        Me.lblStdDev.Name = "lblStdDev"
        Me.lblStdDev.Size = New System.Drawing.Size(140, 26)
        Me.lblStdDev.TabIndex = 7
        '
        'lblMean
        '
        Me.lblMean.Location = New System.Drawing.Point(212, 26)
        Me.lblMean.Name = "lblMean"
        Me.lblMean.Size = New System.Drawing.Size(140, 26)
        Me.lblMean.TabIndex = 6
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(20, 144)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(176, 26)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "98% Low Value:"
        Me.Label11.Visible = False
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(20, 114)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(176, 26)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "Maximum Value:"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(20, 85)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(176, 26)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Minimum Value:"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(20, 55)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(176, 26)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Standard Dev:"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(20, 26)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(176, 26)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Average Value:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblWeightCOV)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.radNaturalBreaks)
        Me.GroupBox2.Controls.Add(Me.rad98Stretch)
        Me.GroupBox2.Controls.Add(Me.RadTwoStdDevStrtch)
        Me.GroupBox2.Controls.Add(Me.RadEqualArea)
        Me.GroupBox2.Controls.Add(Me.RadEqualInterval)
        Me.GroupBox2.Location = New System.Drawing.Point(376, 214)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(376, 207)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "RangeType"
        '
        'lblWeightCOV
        '
        Me.lblWeightCOV.Location = New System.Drawing.Point(196, 153)
        Me.lblWeightCOV.Name = "lblWeightCOV"
        Me.lblWeightCOV.Size = New System.Drawing.Size(160, 26)
        Me.lblWeightCOV.TabIndex = 25
        Me.lblWeightCOV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(24, 155)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(160, 26)
        Me.Label15.TabIndex = 24
        Me.Label15.Text = "Weighted COV"
        '
        'radNaturalBreaks
        '
        Me.radNaturalBreaks.Location = New System.Drawing.Point(200, 100)
        Me.radNaturalBreaks.Name = "radNaturalBreaks"
        Me.radNaturalBreaks.Size = New System.Drawing.Size(168, 40)
        Me.radNaturalBreaks.TabIndex = 6
        Me.radNaturalBreaks.Text = "K Means"
        '
        'rad98Stretch
        '
        Me.rad98Stretch.Location = New System.Drawing.Point(200, 66)
        Me.rad98Stretch.Name = "rad98Stretch"
        Me.rad98Stretch.Size = New System.Drawing.Size(168, 32)
        Me.rad98Stretch.TabIndex = 5
        Me.rad98Stretch.Text = "98% Stretch"
        '
        'RadTwoStdDevStrtch
        '
        Me.RadTwoStdDevStrtch.Location = New System.Drawing.Point(20, 66)
        Me.RadTwoStdDevStrtch.Name = "RadTwoStdDevStrtch"
        Me.RadTwoStdDevStrtch.Size = New System.Drawing.Size(188, 32)
        Me.RadTwoStdDevStrtch.TabIndex = 2
        Me.RadTwoStdDevStrtch.Text = "2 Std Dev"
        '
        'RadEqualArea
        '
        Me.RadEqualArea.Location = New System.Drawing.Point(200, 26)
        Me.RadEqualArea.Name = "RadEqualArea"
        Me.RadEqualArea.Size = New System.Drawing.Size(168, 48)
        Me.RadEqualArea.TabIndex = 1
        Me.RadEqualArea.Text = "Equal Area"
        '
        'RadEqualInterval
        '
        Me.RadEqualInterval.Location = New System.Drawing.Point(20, 26)
        Me.RadEqualInterval.Name = "RadEqualInterval"
        Me.RadEqualInterval.Size = New System.Drawing.Size(186, 48)
        Me.RadEqualInterval.TabIndex = 0
        Me.RadEqualInterval.Text = "Equal Interval"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.cmbColSelect)
        Me.GroupBox4.Controls.Add(Me.radManualColor)
        Me.GroupBox4.Controls.Add(Me.radAutoColor)
        Me.GroupBox4.Controls.Add(Me.picColbar)
        Me.GroupBox4.Location = New System.Drawing.Point(776, 15)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(356, 188)
        Me.GroupBox4.TabIndex = 19
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Color Range Source"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(20, 114)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(328, 23)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Source Color Table"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbColSelect
        '
        Me.cmbColSelect.Location = New System.Drawing.Point(8, 137)
        Me.cmbColSelect.Name = "cmbColSelect"
        Me.cmbColSelect.Size = New System.Drawing.Size(336, 33)
        Me.cmbColSelect.TabIndex = 3
        '
        'radManualColor
        '
        Me.radManualColor.Location = New System.Drawing.Point(200, 74)
        Me.radManualColor.Name = "radManualColor"
        Me.radManualColor.Size = New System.Drawing.Size(124, 29)
        Me.radManualColor.TabIndex = 2
        Me.radManualColor.Text = "Manual"
        '
        'radAutoColor
        '
        Me.radAutoColor.Location = New System.Drawing.Point(20, 74)
        Me.radAutoColor.Name = "radAutoColor"
        Me.radAutoColor.Size = New System.Drawing.Size(156, 29)
        Me.radAutoColor.TabIndex = 1
        Me.radAutoColor.Text = "Automatic"
        '
        'picColbar
        '
        Me.picColbar.BackColor = System.Drawing.Color.White
        Me.picColbar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picColbar.Location = New System.Drawing.Point(12, 30)
        Me.picColbar.Name = "picColbar"
        Me.picColbar.Size = New System.Drawing.Size(324, 36)
        Me.picColbar.TabIndex = 0
        Me.picColbar.TabStop = False
        '
        'gbRanges
        '
        Me.gbRanges.Controls.Add(Me.Label12)
        Me.gbRanges.Controls.Add(Me.txtSrcMax)
        Me.gbRanges.Controls.Add(Me.Label13)
        Me.gbRanges.Controls.Add(Me.txtSrcMin)
        Me.gbRanges.Controls.Add(Me.Label14)
        Me.gbRanges.Controls.Add(Me.nupdnRangeCountSelect)
        Me.gbRanges.Location = New System.Drawing.Point(376, 15)
        Me.gbRanges.Name = "gbRanges"
        Me.gbRanges.Size = New System.Drawing.Size(376, 188)
        Me.gbRanges.TabIndex = 18
        Me.gbRanges.TabStop = False
        Me.gbRanges.Text = "Ranges"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(24, 144)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(176, 30)
        Me.Label12.TabIndex = 14
        Me.Label12.Text = "Maximum Value"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtSrcMax
        '
        Me.txtSrcMax.AcceptsReturn = True
        Me.txtSrcMax.Location = New System.Drawing.Point(244, 137)
        Me.txtSrcMax.Name = "txtSrcMax"
        Me.txtSrcMax.Size = New System.Drawing.Size(92, 31)
        Me.txtSrcMax.TabIndex = 13
        Me.txtSrcMax.Text = "100"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(24, 100)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(168, 29)
        Me.Label13.TabIndex = 12
        Me.Label13.Text = "Minimum Value"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtSrcMin
        '
        Me.txtSrcMin.AcceptsReturn = True
        Me.txtSrcMin.Location = New System.Drawing.Point(244, 92)
        Me.txtSrcMin.Name = "txtSrcMin"
        Me.txtSrcMin.Size = New System.Drawing.Size(92, 31)
        Me.txtSrcMin.TabIndex = 11
        Me.txtSrcMin.Text = "20"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(24, 52)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(200, 29)
        Me.Label14.TabIndex = 10
        Me.Label14.Text = "Number of Ranges"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'nupdnRangeCountSelect
        '
        Me.nupdnRangeCountSelect.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nupdnRangeCountSelect.Location = New System.Drawing.Point(244, 44)
        Me.nupdnRangeCountSelect.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nupdnRangeCountSelect.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.nupdnRangeCountSelect.Name = "nupdnRangeCountSelect"
        Me.nupdnRangeCountSelect.Size = New System.Drawing.Size(96, 37)
        Me.nupdnRangeCountSelect.TabIndex = 9
        Me.nupdnRangeCountSelect.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'picHisto
        '
        Me.picHisto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.picHisto.BackColor = System.Drawing.Color.White
        Me.picHisto.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picHisto.Location = New System.Drawing.Point(16, 456)
        Me.picHisto.Name = "picHisto"
        Me.picHisto.Size = New System.Drawing.Size(528, 406)
        Me.picHisto.TabIndex = 22
        Me.picHisto.TabStop = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(352, 879)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(192, 44)
        Me.Button1.TabIndex = 23
        Me.Button1.Text = "Preview"
        '
        'NUD1
        '
        Me.NUD1.DecimalPlaces = 1
        Me.NUD1.Location = New System.Drawing.Point(208, 199)
        Me.NUD1.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NUD1.Name = "NUD1"
        Me.NUD1.Size = New System.Drawing.Size(128, 31)
        Me.NUD1.TabIndex = 24
        '
        'DialogThematicDrawing
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(10, 24)
        Me.ClientSize = New System.Drawing.Size(1153, 969)
        Me.Controls.Add(Me.NUD1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.picHisto)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.gbRanges)
        Me.Controls.Add(Me.lstColorEntries)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbDBFields)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblExample)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnApply)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogThematicDrawing"
        Me.Text = "Thematic Mapping"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.picColbar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbRanges.ResumeLayout(False)
        Me.gbRanges.PerformLayout()
        CType(Me.nupdnRangeCountSelect, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picHisto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUD1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblExample As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbDBFields As System.Windows.Forms.ComboBox
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents radTriangle As System.Windows.Forms.RadioButton
    Friend WithEvents radSquare As System.Windows.Forms.RadioButton
    Friend WithEvents radCircle As System.Windows.Forms.RadioButton
    Friend WithEvents lstColorEntries As System.Windows.Forms.ListView
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lbl98Low As System.Windows.Forms.Label
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents lblMin As System.Windows.Forms.Label
    Friend WithEvents lblStdDev As System.Windows.Forms.Label
    Friend WithEvents lblMean As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents radNaturalBreaks As System.Windows.Forms.RadioButton
    Friend WithEvents rad98Stretch As System.Windows.Forms.RadioButton
    Friend WithEvents RadTwoStdDevStrtch As System.Windows.Forms.RadioButton
    Friend WithEvents RadEqualArea As System.Windows.Forms.RadioButton
    Friend WithEvents RadEqualInterval As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbColSelect As System.Windows.Forms.ComboBox
    Friend WithEvents radManualColor As System.Windows.Forms.RadioButton
    Friend WithEvents radAutoColor As System.Windows.Forms.RadioButton
    Friend WithEvents picColbar As System.Windows.Forms.PictureBox
    Friend WithEvents gbRanges As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtSrcMax As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtSrcMin As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents nupdnRangeCountSelect As System.Windows.Forms.NumericUpDown
    Friend WithEvents picHisto As System.Windows.Forms.PictureBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents NUD1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkFillPolys As System.Windows.Forms.CheckBox
    Friend WithEvents lblCoeffVar As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lblWeightCOV As System.Windows.Forms.Label
    Friend WithEvents radCrossHair As System.Windows.Forms.RadioButton
  Friend WithEvents Label15 As Label
End Class
