<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogChangeDrawStyle
    Inherits System.Windows.Forms.Form

    Friend WithEvents ColorComboFill As RalbeFen.ucColorCombo
    Friend WithEvents ColorComboLine As RalbeFen.ucColorCombo
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents radPointFlag As System.Windows.Forms.RadioButton
    Friend WithEvents radPointCrossHair As System.Windows.Forms.RadioButton
    Friend WithEvents radPointTriangle As System.Windows.Forms.RadioButton
    Friend WithEvents radPointCircle As System.Windows.Forms.RadioButton
    Friend WithEvents radPointSquare As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents radScaledPointSize As System.Windows.Forms.RadioButton
    Friend WithEvents radFixedPointSize As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbScaledPointSize As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFixedPointSize As System.Windows.Forms.ComboBox
    Friend WithEvents pnlPointOptions As System.Windows.Forms.Panel
    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogChangeDrawStyle))
        Me.btnApplySettings = New System.Windows.Forms.Button()
        Me.chkFillPolys = New System.Windows.Forms.CheckBox()
        Me.cmbLineWidth = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pnlPointOptions = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbScaledPointSize = New System.Windows.Forms.ComboBox()
        Me.cmbFixedPointSize = New System.Windows.Forms.ComboBox()
        Me.radScaledPointSize = New System.Windows.Forms.RadioButton()
        Me.radFixedPointSize = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.radPointFlag = New System.Windows.Forms.RadioButton()
        Me.radPointCrossHair = New System.Windows.Forms.RadioButton()
        Me.radPointTriangle = New System.Windows.Forms.RadioButton()
        Me.radPointCircle = New System.Windows.Forms.RadioButton()
        Me.radPointSquare = New System.Windows.Forms.RadioButton()
        Me.ColorComboFill = New RalbeFen.ucColorCombo()
        Me.ColorComboLine = New RalbeFen.ucColorCombo()
        Me.pnlPointOptions.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnApplySettings
        '
        Me.btnApplySettings.Location = New System.Drawing.Point(52, 330)
        Me.btnApplySettings.Name = "btnApplySettings"
        Me.btnApplySettings.Size = New System.Drawing.Size(129, 32)
        Me.btnApplySettings.TabIndex = 4
        Me.btnApplySettings.Text = "Apply"
        '
        'chkFillPolys
        '
        Me.chkFillPolys.Location = New System.Drawing.Point(144, 99)
        Me.chkFillPolys.Name = "chkFillPolys"
        Me.chkFillPolys.Size = New System.Drawing.Size(88, 17)
        Me.chkFillPolys.TabIndex = 3
        Me.chkFillPolys.Text = "Fill Polygons"
        '
        'cmbLineWidth
        '
        Me.cmbLineWidth.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
        Me.cmbLineWidth.Location = New System.Drawing.Point(79, 95)
        Me.cmbLineWidth.Name = "cmbLineWidth"
        Me.cmbLineWidth.Size = New System.Drawing.Size(50, 21)
        Me.cmbLineWidth.TabIndex = 2
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(9, 98)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(64, 17)
        Me.Label8.TabIndex = 27
        Me.Label8.Text = "Line Width"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(135, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 13)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "Line or Point Color"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(135, 61)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 35
        Me.Label2.Text = "Fill Color"
        '
        'pnlPointOptions
        '
        Me.pnlPointOptions.Controls.Add(Me.GroupBox2)
        Me.pnlPointOptions.Controls.Add(Me.GroupBox1)
        Me.pnlPointOptions.Location = New System.Drawing.Point(-2, 124)
        Me.pnlPointOptions.Name = "pnlPointOptions"
        Me.pnlPointOptions.Size = New System.Drawing.Size(247, 184)
        Me.pnlPointOptions.TabIndex = 36
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.cmbScaledPointSize)
        Me.GroupBox2.Controls.Add(Me.cmbFixedPointSize)
        Me.GroupBox2.Controls.Add(Me.radScaledPointSize)
        Me.GroupBox2.Controls.Add(Me.radFixedPointSize)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 87)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(232, 83)
        Me.GroupBox2.TabIndex = 33
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Point Sizing Method"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(187, 59)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(25, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "feet"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(188, 27)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(33, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "pixels"
        '
        'cmbScaledPointSize
        '
        Me.cmbScaledPointSize.FormattingEnabled = True
        Me.cmbScaledPointSize.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "12", "14", "16", "18", "20", "22", "24", "26", "28", "30", "36", "38", "40", "42", "44", "46", "48", "50", "75", "100", "150", "200", "250", "300", "350", "400", "450", "500", "750", "1000", "1250", "1500", "2000"})
        Me.cmbScaledPointSize.Location = New System.Drawing.Point(124, 53)
        Me.cmbScaledPointSize.Name = "cmbScaledPointSize"
        Me.cmbScaledPointSize.Size = New System.Drawing.Size(58, 21)
        Me.cmbScaledPointSize.TabIndex = 8
        '
        'cmbFixedPointSize
        '
        Me.cmbFixedPointSize.FormattingEnabled = True
        Me.cmbFixedPointSize.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"})
        Me.cmbFixedPointSize.Location = New System.Drawing.Point(124, 19)
        Me.cmbFixedPointSize.Name = "cmbFixedPointSize"
        Me.cmbFixedPointSize.Size = New System.Drawing.Size(58, 21)
        Me.cmbFixedPointSize.TabIndex = 7
        '
        'radScaledPointSize
        '
        Me.radScaledPointSize.AutoSize = True
        Me.radScaledPointSize.Location = New System.Drawing.Point(7, 57)
        Me.radScaledPointSize.Name = "radScaledPointSize"
        Me.radScaledPointSize.Size = New System.Drawing.Size(89, 17)
        Me.radScaledPointSize.TabIndex = 1
        Me.radScaledPointSize.TabStop = True
        Me.radScaledPointSize.Text = "Scaled Sizing"
        Me.radScaledPointSize.UseVisualStyleBackColor = True
        '
        'radFixedPointSize
        '
        Me.radFixedPointSize.AutoSize = True
        Me.radFixedPointSize.Location = New System.Drawing.Point(7, 23)
        Me.radFixedPointSize.Name = "radFixedPointSize"
        Me.radFixedPointSize.Size = New System.Drawing.Size(81, 17)
        Me.radFixedPointSize.TabIndex = 0
        Me.radFixedPointSize.TabStop = True
        Me.radFixedPointSize.Text = "Fixed Sizing"
        Me.radFixedPointSize.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Controls.Add(Me.radPointFlag)
        Me.GroupBox1.Controls.Add(Me.radPointCrossHair)
        Me.GroupBox1.Controls.Add(Me.radPointTriangle)
        Me.GroupBox1.Controls.Add(Me.radPointCircle)
        Me.GroupBox1.Controls.Add(Me.radPointSquare)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(232, 78)
        Me.GroupBox1.TabIndex = 32
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Point Style"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Location = New System.Drawing.Point(158, 15)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(54, 54)
        Me.PictureBox1.TabIndex = 5
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'radPointFlag
        '
        Me.radPointFlag.AutoSize = True
        Me.radPointFlag.Location = New System.Drawing.Point(72, 35)
        Me.radPointFlag.Name = "radPointFlag"
        Me.radPointFlag.Size = New System.Drawing.Size(45, 17)
        Me.radPointFlag.TabIndex = 4
        Me.radPointFlag.TabStop = True
        Me.radPointFlag.Text = "Flag"
        Me.radPointFlag.UseVisualStyleBackColor = True
        Me.radPointFlag.Visible = False
        '
        'radPointCrossHair
        '
        Me.radPointCrossHair.AutoSize = True
        Me.radPointCrossHair.Location = New System.Drawing.Point(72, 18)
        Me.radPointCrossHair.Name = "radPointCrossHair"
        Me.radPointCrossHair.Size = New System.Drawing.Size(68, 17)
        Me.radPointCrossHair.TabIndex = 3
        Me.radPointCrossHair.TabStop = True
        Me.radPointCrossHair.Text = "Crosshair"
        Me.radPointCrossHair.UseVisualStyleBackColor = True
        '
        'radPointTriangle
        '
        Me.radPointTriangle.AutoSize = True
        Me.radPointTriangle.Location = New System.Drawing.Point(7, 52)
        Me.radPointTriangle.Name = "radPointTriangle"
        Me.radPointTriangle.Size = New System.Drawing.Size(63, 17)
        Me.radPointTriangle.TabIndex = 2
        Me.radPointTriangle.TabStop = True
        Me.radPointTriangle.Text = "Triangle"
        Me.radPointTriangle.UseVisualStyleBackColor = True
        '
        'radPointCircle
        '
        Me.radPointCircle.AutoSize = True
        Me.radPointCircle.Location = New System.Drawing.Point(7, 35)
        Me.radPointCircle.Name = "radPointCircle"
        Me.radPointCircle.Size = New System.Drawing.Size(51, 17)
        Me.radPointCircle.TabIndex = 1
        Me.radPointCircle.TabStop = True
        Me.radPointCircle.Text = "Circle"
        Me.radPointCircle.UseVisualStyleBackColor = True
        '
        'radPointSquare
        '
        Me.radPointSquare.AutoSize = True
        Me.radPointSquare.Location = New System.Drawing.Point(7, 18)
        Me.radPointSquare.Name = "radPointSquare"
        Me.radPointSquare.Size = New System.Drawing.Size(59, 17)
        Me.radPointSquare.TabIndex = 0
        Me.radPointSquare.TabStop = True
        Me.radPointSquare.Text = "Square"
        Me.radPointSquare.UseVisualStyleBackColor = True
        '
        'ColorComboFill
        '
        Me.ColorComboFill.DisplayMember = "Color"
        Me.ColorComboFill.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ColorComboFill.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColorComboFill.FormattingEnabled = True
        Me.ColorComboFill.Location = New System.Drawing.Point(14, 56)
        Me.ColorComboFill.Name = "ColorComboFill"
        Me.ColorComboFill.Size = New System.Drawing.Size(115, 21)
        Me.ColorComboFill.TabIndex = 33
        '
        'ColorComboLine
        '
        Me.ColorComboLine.DisplayMember = "Color"
        Me.ColorComboLine.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ColorComboLine.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColorComboLine.FormattingEnabled = True
        Me.ColorComboLine.Location = New System.Drawing.Point(14, 20)
        Me.ColorComboLine.Name = "ColorComboLine"
        Me.ColorComboLine.Size = New System.Drawing.Size(115, 21)
        Me.ColorComboLine.TabIndex = 32
        '
        'DialogChangeDrawStyle
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(247, 376)
        Me.Controls.Add(Me.pnlPointOptions)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ColorComboFill)
        Me.Controls.Add(Me.ColorComboLine)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cmbLineWidth)
        Me.Controls.Add(Me.chkFillPolys)
        Me.Controls.Add(Me.btnApplySettings)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogChangeDrawStyle"
        Me.Text = "Layer Draw Options"
        Me.pnlPointOptions.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnApplySettings As System.Windows.Forms.Button
    Friend WithEvents chkFillPolys As System.Windows.Forms.CheckBox
    Friend WithEvents cmbLineWidth As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
End Class
