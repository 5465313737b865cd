<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogThematicRasterNew
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogThematicRasterNew))
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblWeightCOV = New System.Windows.Forms.Label()
        Me.lblCoeffVar = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblMax = New System.Windows.Forms.Label()
        Me.lblMin = New System.Windows.Forms.Label()
        Me.lblStdDev = New System.Windows.Forms.Label()
        Me.lblMean = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnSaveThematicTable = New System.Windows.Forms.Button()
        Me.radNaturalBreaks = New System.Windows.Forms.RadioButton()
        Me.rad98Stretch = New System.Windows.Forms.RadioButton()
        Me.RadTwoStdDevStrtch = New System.Windows.Forms.RadioButton()
        Me.btnReCalc = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.picBitmapDisp = New System.Windows.Forms.PictureBox()
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.RadEqualArea = New System.Windows.Forms.RadioButton()
        Me.gbRanges = New System.Windows.Forms.GroupBox()
        Me.DoubleInputSrcMax = New DevComponents.Editors.DoubleInput()
        Me.DoubleInputSrcMin = New DevComponents.Editors.DoubleInput()
        Me.IntegerInputRangeCountSelect = New DevComponents.Editors.IntegerInput()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lstColorEntries = New System.Windows.Forms.ListView()
        Me.picHisto = New System.Windows.Forms.PictureBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbColSelect = New System.Windows.Forms.ComboBox()
        Me.radManualColor = New System.Windows.Forms.RadioButton()
        Me.picColbar = New System.Windows.Forms.PictureBox()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RadEqualInterval = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.DoubleInputSelZoneMax = New DevComponents.Editors.DoubleInput()
        Me.ColorPickerButton1 = New DevComponents.DotNetBar.ColorPickerButton()
        Me.GroupBox3.SuspendLayout()
        CType(Me.picBitmapDisp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbRanges.SuspendLayout()
        CType(Me.DoubleInputSrcMax, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DoubleInputSrcMin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IntegerInputRangeCountSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picHisto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picColbar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.DoubleInputSelZoneMax, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'GroupBox3
        Me.GroupBox3.Controls.Add(Me.lblWeightCOV)
        Me.GroupBox3.Controls.Add(Me.lblCoeffVar)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.lblMax)
        Me.GroupBox3.Controls.Add(Me.lblMin)
        Me.GroupBox3.Controls.Add(Me.lblStdDev)
        Me.GroupBox3.Controls.Add(Me.lblMean)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Location = New System.Drawing.Point(489, 88)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(178, 138)
        Me.GroupBox3.TabIndex = 30
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Layer Stats"
        'lblWeightCOV
        Me.lblWeightCOV.Location = New System.Drawing.Point(95, 120)
        Me.lblWeightCOV.Name = "lblWeightCOV"
        Me.lblWeightCOV.Size = New System.Drawing.Size(74, 15)
        Me.lblWeightCOV.TabIndex = 23
        Me.lblWeightCOV.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'lblCoeffVar
        Me.lblCoeffVar.Location = New System.Drawing.Point(95, 100)
        Me.lblCoeffVar.Name = "lblCoeffVar"
        Me.lblCoeffVar.Size = New System.Drawing.Size(74, 15)
        Me.lblCoeffVar.TabIndex = 11
        Me.lblCoeffVar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label12
        Me.Label12.Location = New System.Drawing.Point(9, 120)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(80, 14)
        Me.Label12.TabIndex = 22
        Me.Label12.Text = "Weighted COV"
        'lblMax
        Me.lblMax.Location = New System.Drawing.Point(95, 81)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(74, 15)
        Me.lblMax.TabIndex = 9
        Me.lblMax.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'lblMin
        Me.lblMin.Location = New System.Drawing.Point(95, 60)
        Me.lblMin.Name = "lblMin"
        Me.lblMin.Size = New System.Drawing.Size(74, 15)
        Me.lblMin.TabIndex = 8
        Me.lblMin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'lblStdDev
        Me.lblStdDev.Location = New System.Drawing.Point(95, 39)
        Me.lblStdDev.Name = "lblStdDev"
        Me.lblStdDev.Size = New System.Drawing.Size(74, 15)
        Me.lblStdDev.TabIndex = 7
        Me.lblStdDev.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'lblMean
        Me.lblMean.Location = New System.Drawing.Point(95, 20)
        Me.lblMean.Name = "lblMean"
        Me.lblMean.Size = New System.Drawing.Size(74, 15)
        Me.lblMean.TabIndex = 6
        Me.lblMean.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label10
        Me.Label10.Location = New System.Drawing.Point(8, 100)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 14)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "Coeff of Var"
        'Label9
        Me.Label9.Location = New System.Drawing.Point(9, 81)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 14)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "Maximum Value:"
        'Label8
        Me.Label8.Location = New System.Drawing.Point(9, 60)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 14)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Minimum Value:"
        'Label7
        Me.Label7.Location = New System.Drawing.Point(9, 39)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 14)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Standard Dev:"
        'Label6
        Me.Label6.Location = New System.Drawing.Point(9, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 14)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Average Value:"
        'btnSaveThematicTable
        Me.btnSaveThematicTable.Location = New System.Drawing.Point(12, 313)
        Me.btnSaveThematicTable.Name = "btnSaveThematicTable"
        Me.btnSaveThematicTable.Size = New System.Drawing.Size(80, 24)
        Me.btnSaveThematicTable.TabIndex = 28
        Me.btnSaveThematicTable.Text = "Save THM"
        'radNaturalBreaks
        Me.radNaturalBreaks.Location = New System.Drawing.Point(114, 70)
        Me.radNaturalBreaks.Name = "radNaturalBreaks"
        Me.radNaturalBreaks.Size = New System.Drawing.Size(91, 22)
        Me.radNaturalBreaks.TabIndex = 6
        Me.radNaturalBreaks.Text = "K Means"
        'rad98Stretch
        Me.rad98Stretch.Location = New System.Drawing.Point(22, 70)
        Me.rad98Stretch.Name = "rad98Stretch"
        Me.rad98Stretch.Size = New System.Drawing.Size(91, 22)
        Me.rad98Stretch.TabIndex = 5
        Me.rad98Stretch.Text = "98% Stretch"
        'RadTwoStdDevStrtch
        Me.RadTwoStdDevStrtch.Location = New System.Drawing.Point(22, 44)
        Me.RadTwoStdDevStrtch.Name = "RadTwoStdDevStrtch"
        Me.RadTwoStdDevStrtch.Size = New System.Drawing.Size(91, 22)
        Me.RadTwoStdDevStrtch.TabIndex = 2
        Me.RadTwoStdDevStrtch.Text = "2 Std Dev"
        'btnReCalc
        Me.btnReCalc.Location = New System.Drawing.Point(12, 285)
        Me.btnReCalc.Name = "btnReCalc"
        Me.btnReCalc.Size = New System.Drawing.Size(80, 22)
        Me.btnReCalc.TabIndex = 33
        Me.btnReCalc.Text = "Re-Calculate"
        'btnApply
        Me.btnApply.Location = New System.Drawing.Point(184, 285)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(80, 52)
        Me.btnApply.TabIndex = 32
        Me.btnApply.Text = "Apply"
        'picBitmapDisp
        Me.picBitmapDisp.BackColor = System.Drawing.Color.White
        Me.picBitmapDisp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picBitmapDisp.Location = New System.Drawing.Point(272, 230)
        Me.picBitmapDisp.Name = "picBitmapDisp"
        Me.picBitmapDisp.Size = New System.Drawing.Size(410, 328)
        Me.picBitmapDisp.TabIndex = 31
        Me.picBitmapDisp.TabStop = False
        'btnLoad
        Me.btnLoad.Location = New System.Drawing.Point(98, 313)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(76, 24)
        Me.btnLoad.TabIndex = 29
        Me.btnLoad.Text = "Load THM"
        'RadEqualArea
        Me.RadEqualArea.Location = New System.Drawing.Point(114, 19)
        Me.RadEqualArea.Name = "RadEqualArea"
        Me.RadEqualArea.Size = New System.Drawing.Size(91, 22)
        Me.RadEqualArea.TabIndex = 1
        Me.RadEqualArea.Text = "Equal Area"
        'gbRanges
        Me.gbRanges.Controls.Add(Me.DoubleInputSrcMax)
        Me.gbRanges.Controls.Add(Me.DoubleInputSrcMin)
        Me.gbRanges.Controls.Add(Me.IntegerInputRangeCountSelect)
        Me.gbRanges.Controls.Add(Me.Label3)
        Me.gbRanges.Controls.Add(Me.Label2)
        Me.gbRanges.Controls.Add(Me.Label1)
        Me.gbRanges.Location = New System.Drawing.Point(272, 8)
        Me.gbRanges.Name = "gbRanges"
        Me.gbRanges.Size = New System.Drawing.Size(211, 102)
        Me.gbRanges.TabIndex = 24
        Me.gbRanges.TabStop = False
        Me.gbRanges.Text = "Ranges"
        'DoubleInputSrcMax
        Me.DoubleInputSrcMax.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.DoubleInputSrcMax.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DoubleInputSrcMax.ButtonCalculator.Visible = True
        Me.DoubleInputSrcMax.ButtonFreeText.Shortcut = DevComponents.DotNetBar.eShortcut.F2
        Me.DoubleInputSrcMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DoubleInputSrcMax.Increment = 1.0R
        Me.DoubleInputSrcMax.Location = New System.Drawing.Point(118, 73)
        Me.DoubleInputSrcMax.Name = "DoubleInputSrcMax"
        Me.DoubleInputSrcMax.ShowUpDown = True
        Me.DoubleInputSrcMax.Size = New System.Drawing.Size(80, 22)
        Me.DoubleInputSrcMax.TabIndex = 17
        'DoubleInputSrcMin
        Me.DoubleInputSrcMin.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.DoubleInputSrcMin.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DoubleInputSrcMin.ButtonCalculator.Visible = True
        Me.DoubleInputSrcMin.ButtonFreeText.Shortcut = DevComponents.DotNetBar.eShortcut.F2
        Me.DoubleInputSrcMin.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DoubleInputSrcMin.Increment = 1.0R
        Me.DoubleInputSrcMin.Location = New System.Drawing.Point(118, 47)
        Me.DoubleInputSrcMin.Name = "DoubleInputSrcMin"
        Me.DoubleInputSrcMin.ShowUpDown = True
        Me.DoubleInputSrcMin.Size = New System.Drawing.Size(80, 22)
        Me.DoubleInputSrcMin.TabIndex = 16
        'IntegerInputRangeCountSelect
        Me.IntegerInputRangeCountSelect.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.IntegerInputRangeCountSelect.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.IntegerInputRangeCountSelect.ButtonCalculator.Visible = True
        Me.IntegerInputRangeCountSelect.ButtonFreeText.Shortcut = DevComponents.DotNetBar.eShortcut.F2
        Me.IntegerInputRangeCountSelect.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IntegerInputRangeCountSelect.Location = New System.Drawing.Point(118, 19)
        Me.IntegerInputRangeCountSelect.MaxValue = 255
        Me.IntegerInputRangeCountSelect.MinValue = 2
        Me.IntegerInputRangeCountSelect.Name = "IntegerInputRangeCountSelect"
        Me.IntegerInputRangeCountSelect.ShowUpDown = True
        Me.IntegerInputRangeCountSelect.Size = New System.Drawing.Size(80, 22)
        Me.IntegerInputRangeCountSelect.TabIndex = 15
        Me.IntegerInputRangeCountSelect.Value = 255
        'Label3
        Me.Label3.Location = New System.Drawing.Point(12, 79)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Maximum Value"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'Label2
        Me.Label2.Location = New System.Drawing.Point(12, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 16)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Minimum Value"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'Label1
        Me.Label1.Location = New System.Drawing.Point(13, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 16)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Number of Ranges"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'lstColorEntries
        Me.lstColorEntries.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstColorEntries.FullRowSelect = True
        Me.lstColorEntries.GridLines = True
        Me.lstColorEntries.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstColorEntries.HoverSelection = True
        Me.lstColorEntries.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lstColorEntries.LabelEdit = True
        Me.lstColorEntries.Location = New System.Drawing.Point(12, 12)
        Me.lstColorEntries.MultiSelect = False
        Me.lstColorEntries.Name = "lstColorEntries"
        Me.lstColorEntries.Size = New System.Drawing.Size(254, 210)
        Me.lstColorEntries.TabIndex = 23
        Me.lstColorEntries.UseCompatibleStateImageBehavior = False
        Me.lstColorEntries.View = System.Windows.Forms.View.Details
        'picHisto
        Me.picHisto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.picHisto.BackColor = System.Drawing.Color.White
        Me.picHisto.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picHisto.Location = New System.Drawing.Point(12, 343)
        Me.picHisto.Name = "picHisto"
        Me.picHisto.Size = New System.Drawing.Size(254, 215)
        Me.picHisto.TabIndex = 27
        Me.picHisto.TabStop = False
        'Label4
        Me.Label4.Location = New System.Drawing.Point(9, 41)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(164, 12)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Source Color Table"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'cmbColSelect
        Me.cmbColSelect.Location = New System.Drawing.Point(6, 53)
        Me.cmbColSelect.Name = "cmbColSelect"
        Me.cmbColSelect.Size = New System.Drawing.Size(167, 21)
        Me.cmbColSelect.TabIndex = 3
        'radManualColor
        Me.radManualColor.Location = New System.Drawing.Point(22, 19)
        Me.radManualColor.Name = "radManualColor"
        Me.radManualColor.Size = New System.Drawing.Size(91, 22)
        Me.radManualColor.TabIndex = 2
        Me.radManualColor.Text = "Manual"
        'picColbar
        Me.picColbar.BackColor = System.Drawing.Color.White
        Me.picColbar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picColbar.Location = New System.Drawing.Point(6, 16)
        Me.picColbar.Name = "picColbar"
        Me.picColbar.Size = New System.Drawing.Size(167, 20)
        Me.picColbar.TabIndex = 0
        Me.picColbar.TabStop = False
        'btnReset
        Me.btnReset.Location = New System.Drawing.Point(98, 285)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(80, 22)
        Me.btnReset.TabIndex = 34
        Me.btnReset.Text = "Reset"
        'GroupBox2
        Me.GroupBox2.Controls.Add(Me.radManualColor)
        Me.GroupBox2.Controls.Add(Me.radNaturalBreaks)
        Me.GroupBox2.Controls.Add(Me.rad98Stretch)
        Me.GroupBox2.Controls.Add(Me.RadTwoStdDevStrtch)
        Me.GroupBox2.Controls.Add(Me.RadEqualArea)
        Me.GroupBox2.Controls.Add(Me.RadEqualInterval)
        Me.GroupBox2.Location = New System.Drawing.Point(272, 114)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(211, 112)
        Me.GroupBox2.TabIndex = 26
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "RangeType"
        'RadEqualInterval
        Me.RadEqualInterval.Location = New System.Drawing.Point(114, 44)
        Me.RadEqualInterval.Name = "RadEqualInterval"
        Me.RadEqualInterval.Size = New System.Drawing.Size(91, 22)
        Me.RadEqualInterval.TabIndex = 0
        Me.RadEqualInterval.Text = "Equal Interval"
        'GroupBox1
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.cmbColSelect)
        Me.GroupBox1.Controls.Add(Me.picColbar)
        Me.GroupBox1.Location = New System.Drawing.Point(489, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(178, 80)
        Me.GroupBox1.TabIndex = 25
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Color Range Source"
        'Panel1
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.DoubleInputSelZoneMax)
        Me.Panel1.Controls.Add(Me.ColorPickerButton1)
        Me.Panel1.Location = New System.Drawing.Point(12, 230)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(254, 49)
        Me.Panel1.TabIndex = 36
        'Label5
        Me.Label5.Location = New System.Drawing.Point(13, 13)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(62, 30)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Zone Split Value"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'DoubleInputSelZoneMax
        Me.DoubleInputSelZoneMax.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.DoubleInputSelZoneMax.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DoubleInputSelZoneMax.ButtonCalculator.Visible = True
        Me.DoubleInputSelZoneMax.ButtonFreeText.Shortcut = DevComponents.DotNetBar.eShortcut.F2
        Me.DoubleInputSelZoneMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DoubleInputSelZoneMax.Increment = 1.0R
        Me.DoubleInputSelZoneMax.Location = New System.Drawing.Point(81, 13)
        Me.DoubleInputSelZoneMax.Name = "DoubleInputSelZoneMax"
        Me.DoubleInputSelZoneMax.ShowUpDown = True
        Me.DoubleInputSelZoneMax.Size = New System.Drawing.Size(102, 22)
        Me.DoubleInputSelZoneMax.TabIndex = 2
        'ColorPickerButton1
        Me.ColorPickerButton1.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ColorPickerButton1.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ColorPickerButton1.DisplayThemeColors = False
        Me.ColorPickerButton1.Image = CType(resources.GetObject("ColorPickerButton1.Image"), System.Drawing.Image)
        Me.ColorPickerButton1.Location = New System.Drawing.Point(195, 6)
        Me.ColorPickerButton1.Name = "ColorPickerButton1"
        Me.ColorPickerButton1.SelectedColorImageRectangle = New System.Drawing.Rectangle(2, 2, 12, 12)
        Me.ColorPickerButton1.Size = New System.Drawing.Size(44, 37)
        Me.ColorPickerButton1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ColorPickerButton1.TabIndex = 0
        Me.ColorPickerButton1.ThemeAware = True
        'DialogThematicRasterNew
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(684, 562)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.btnSaveThematicTable)
        Me.Controls.Add(Me.btnReCalc)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.picBitmapDisp)
        Me.Controls.Add(Me.btnLoad)
        Me.Controls.Add(Me.gbRanges)
        Me.Controls.Add(Me.lstColorEntries)
        Me.Controls.Add(Me.picHisto)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogThematicRasterNew"
        Me.Text = "Thematic Raster Settings"
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.picBitmapDisp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbRanges.ResumeLayout(False)
        CType(Me.DoubleInputSrcMax, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DoubleInputSrcMin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IntegerInputRangeCountSelect, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picHisto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picColbar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.DoubleInputSelZoneMax, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lblCoeffVar As System.Windows.Forms.Label
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents lblMin As System.Windows.Forms.Label
    Friend WithEvents lblStdDev As System.Windows.Forms.Label
    Friend WithEvents lblMean As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnSaveThematicTable As System.Windows.Forms.Button
    Friend WithEvents lblWeightCOV As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents radNaturalBreaks As System.Windows.Forms.RadioButton
    Friend WithEvents rad98Stretch As System.Windows.Forms.RadioButton
    Friend WithEvents RadTwoStdDevStrtch As System.Windows.Forms.RadioButton
    Friend WithEvents btnReCalc As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents picBitmapDisp As System.Windows.Forms.PictureBox
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    Friend WithEvents RadEqualArea As System.Windows.Forms.RadioButton
    Friend WithEvents gbRanges As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lstColorEntries As System.Windows.Forms.ListView
    Friend WithEvents picHisto As System.Windows.Forms.PictureBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbColSelect As System.Windows.Forms.ComboBox
    Friend WithEvents radManualColor As System.Windows.Forms.RadioButton
    Friend WithEvents picColbar As System.Windows.Forms.PictureBox
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadEqualInterval As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents IntegerInputRangeCountSelect As DevComponents.Editors.IntegerInput
    Friend WithEvents DoubleInputSrcMax As DevComponents.Editors.DoubleInput
    Friend WithEvents DoubleInputSrcMin As DevComponents.Editors.DoubleInput
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents DoubleInputSelZoneMax As DevComponents.Editors.DoubleInput
    Friend WithEvents ColorPickerButton1 As DevComponents.DotNetBar.ColorPickerButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
