<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogBandSel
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.chkEqualize = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.radTrueColor = New System.Windows.Forms.RadioButton()
        Me.radNDVI = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButtonNGR = New System.Windows.Forms.RadioButton()
        Me.RadioButtonADMSNRG = New System.Windows.Forms.RadioButton()
        Me.radUMACAster = New System.Windows.Forms.RadioButton()
        Me.radAIC = New System.Windows.Forms.RadioButton()
        Me.radOther = New System.Windows.Forms.RadioButton()
        Me.radUMACAllBands = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cmbBlueData = New System.Windows.Forms.ComboBox()
        Me.cmbGreenData = New System.Windows.Forms.ComboBox()
        Me.cmbRedData = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbBlue = New System.Windows.Forms.ComboBox()
        Me.cmbGreen = New System.Windows.Forms.ComboBox()
        Me.cmbRed = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblBandCount = New System.Windows.Forms.Label()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(215, 344)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(124, 24)
        Me.btnApply.TabIndex = 6
        Me.btnApply.Text = "Apply"
        '
        'chkEqualize
        '
        Me.chkEqualize.Location = New System.Drawing.Point(59, 349)
        Me.chkEqualize.Name = "chkEqualize"
        Me.chkEqualize.Size = New System.Drawing.Size(108, 16)
        Me.chkEqualize.TabIndex = 10
        Me.chkEqualize.Text = "Equalize Colors"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.GroupBox2)
        Me.GroupBox3.Controls.Add(Me.GroupBox1)
        Me.GroupBox3.Location = New System.Drawing.Point(4, 35)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(382, 167)
        Me.GroupBox3.TabIndex = 11
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Automatic Settings"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.radTrueColor)
        Me.GroupBox2.Controls.Add(Me.radNDVI)
        Me.GroupBox2.Location = New System.Drawing.Point(4, 117)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(369, 44)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Intended Use"
        '
        'radTrueColor
        '
        Me.radTrueColor.Location = New System.Drawing.Point(207, 19)
        Me.radTrueColor.Name = "radTrueColor"
        Me.radTrueColor.Size = New System.Drawing.Size(128, 16)
        Me.radTrueColor.TabIndex = 3
        Me.radTrueColor.Text = "True Color Display"
        '
        'radNDVI
        '
        Me.radNDVI.Location = New System.Drawing.Point(31, 19)
        Me.radNDVI.Name = "radNDVI"
        Me.radNDVI.Size = New System.Drawing.Size(128, 16)
        Me.radNDVI.TabIndex = 0
        Me.radNDVI.Text = "NDVI Red or Green"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButtonNGR)
        Me.GroupBox1.Controls.Add(Me.RadioButtonADMSNRG)
        Me.GroupBox1.Controls.Add(Me.radUMACAster)
        Me.GroupBox1.Controls.Add(Me.radAIC)
        Me.GroupBox1.Controls.Add(Me.radOther)
        Me.GroupBox1.Controls.Add(Me.radUMACAllBands)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(369, 95)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Source"
        '
        'RadioButtonNGR
        '
        Me.RadioButtonNGR.AutoSize = True
        Me.RadioButtonNGR.Location = New System.Drawing.Point(164, 42)
        Me.RadioButtonNGR.Name = "RadioButtonNGR"
        Me.RadioButtonNGR.Size = New System.Drawing.Size(165, 17)
        Me.RadioButtonNGR.TabIndex = 5
        Me.RadioButtonNGR.TabStop = True
        Me.RadioButtonNGR.Text = "ADMS Merged LandSat NGR"
        Me.RadioButtonNGR.UseVisualStyleBackColor = True
        '
        'RadioButtonADMSNRG
        '
        Me.RadioButtonADMSNRG.AutoSize = True
        Me.RadioButtonADMSNRG.Location = New System.Drawing.Point(164, 19)
        Me.RadioButtonADMSNRG.Name = "RadioButtonADMSNRG"
        Me.RadioButtonADMSNRG.Size = New System.Drawing.Size(165, 17)
        Me.RadioButtonADMSNRG.TabIndex = 4
        Me.RadioButtonADMSNRG.TabStop = True
        Me.RadioButtonADMSNRG.Text = "ADMS Merged LandSat NRG"
        Me.RadioButtonADMSNRG.UseVisualStyleBackColor = True
        '
        'radUMACAster
        '
        Me.radUMACAster.Location = New System.Drawing.Point(20, 42)
        Me.radUMACAster.Name = "radUMACAster"
        Me.radUMACAster.Size = New System.Drawing.Size(108, 16)
        Me.radUMACAster.TabIndex = 3
        Me.radUMACAster.Text = "UMAC Aster"
        '
        'radAIC
        '
        Me.radAIC.Location = New System.Drawing.Point(20, 64)
        Me.radAIC.Name = "radAIC"
        Me.radAIC.Size = New System.Drawing.Size(108, 18)
        Me.radAIC.TabIndex = 1
        Me.radAIC.Text = "AgriImaGIS"
        '
        'radOther
        '
        Me.radOther.Location = New System.Drawing.Point(164, 65)
        Me.radOther.Name = "radOther"
        Me.radOther.Size = New System.Drawing.Size(68, 16)
        Me.radOther.TabIndex = 2
        Me.radOther.Text = "Other"
        '
        'radUMACAllBands
        '
        Me.radUMACAllBands.Location = New System.Drawing.Point(20, 20)
        Me.radUMACAllBands.Name = "radUMACAllBands"
        Me.radUMACAllBands.Size = New System.Drawing.Size(108, 16)
        Me.radUMACAllBands.TabIndex = 0
        Me.radUMACAllBands.Text = "UMAC TM ETM"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cmbBlueData)
        Me.GroupBox4.Controls.Add(Me.cmbGreenData)
        Me.GroupBox4.Controls.Add(Me.cmbRedData)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.cmbBlue)
        Me.GroupBox4.Controls.Add(Me.cmbGreen)
        Me.GroupBox4.Controls.Add(Me.cmbRed)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 208)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(374, 116)
        Me.GroupBox4.TabIndex = 12
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Manual Settings"
        '
        'cmbBlueData
        '
        Me.cmbBlueData.Items.AddRange(New Object() {"RED", "GREEN", "BLUE", "NIR", "MID_IR", "FAR_IR"})
        Me.cmbBlueData.Location = New System.Drawing.Point(219, 88)
        Me.cmbBlueData.Name = "cmbBlueData"
        Me.cmbBlueData.Size = New System.Drawing.Size(112, 21)
        Me.cmbBlueData.TabIndex = 20
        '
        'cmbGreenData
        '
        Me.cmbGreenData.Items.AddRange(New Object() {"RED", "GREEN", "BLUE", "NIR", "MID_IR", "FAR_IR"})
        Me.cmbGreenData.Location = New System.Drawing.Point(219, 62)
        Me.cmbGreenData.Name = "cmbGreenData"
        Me.cmbGreenData.Size = New System.Drawing.Size(112, 21)
        Me.cmbGreenData.TabIndex = 19
        '
        'cmbRedData
        '
        Me.cmbRedData.Items.AddRange(New Object() {"RED", "GREEN", "BLUE", "NIR", "MID_IR", "FAR_IR"})
        Me.cmbRedData.Location = New System.Drawing.Point(219, 36)
        Me.cmbRedData.Name = "cmbRedData"
        Me.cmbRedData.Size = New System.Drawing.Size(112, 21)
        Me.cmbRedData.TabIndex = 18
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(219, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(108, 16)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Channel Data Type"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(101, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(62, 13)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "Channel"
        '
        'cmbBlue
        '
        Me.cmbBlue.Location = New System.Drawing.Point(104, 88)
        Me.cmbBlue.Name = "cmbBlue"
        Me.cmbBlue.Size = New System.Drawing.Size(59, 21)
        Me.cmbBlue.TabIndex = 15
        '
        'cmbGreen
        '
        Me.cmbGreen.Location = New System.Drawing.Point(104, 62)
        Me.cmbGreen.Name = "cmbGreen"
        Me.cmbGreen.Size = New System.Drawing.Size(59, 21)
        Me.cmbGreen.TabIndex = 14
        '
        'cmbRed
        '
        Me.cmbRed.Location = New System.Drawing.Point(104, 36)
        Me.cmbRed.Name = "cmbRed"
        Me.cmbRed.Size = New System.Drawing.Size(59, 21)
        Me.cmbRed.TabIndex = 13
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 16)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Blue Display"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 16)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Green Display"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 16)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Red Display"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBandCount
        '
        Me.lblBandCount.AutoSize = True
        Me.lblBandCount.Location = New System.Drawing.Point(5, 9)
        Me.lblBandCount.Name = "lblBandCount"
        Me.lblBandCount.Size = New System.Drawing.Size(95, 13)
        Me.lblBandCount.TabIndex = 13
        Me.lblBandCount.Text = "Number of Bands="
        '
        'DialogBandSel
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(389, 397)
        Me.Controls.Add(Me.lblBandCount)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.chkEqualize)
        Me.Controls.Add(Me.btnApply)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogBandSel"
        Me.Text = "Select Band Order"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents radTrueColor As System.Windows.Forms.RadioButton
    Friend WithEvents radNDVI As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents radOther As System.Windows.Forms.RadioButton
    Friend WithEvents radAIC As System.Windows.Forms.RadioButton
    Friend WithEvents radUMACAllBands As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbBlue As System.Windows.Forms.ComboBox
    Friend WithEvents cmbGreen As System.Windows.Forms.ComboBox
    Friend WithEvents cmbRed As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbRedData As System.Windows.Forms.ComboBox
    Friend WithEvents cmbGreenData As System.Windows.Forms.ComboBox
    Friend WithEvents cmbBlueData As System.Windows.Forms.ComboBox
    Friend WithEvents radUMACAster As System.Windows.Forms.RadioButton
    Friend WithEvents lblBandCount As System.Windows.Forms.Label
    Friend WithEvents RadioButtonADMSNRG As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonNGR As System.Windows.Forms.RadioButton
    Friend WithEvents chkEqualize As System.Windows.Forms.CheckBox
End Class
