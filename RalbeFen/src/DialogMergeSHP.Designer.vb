Partial Class DialogMergeSHP
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogMergeSHP))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.chkConvMeters2 = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.cmbShp2Y = New System.Windows.Forms.ComboBox
        Me.ChkUseXY2 = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.cmbShp2X = New System.Windows.Forms.ComboBox
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown
        Me.ChkUseZ2 = New System.Windows.Forms.CheckBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmbShp2Z = New System.Windows.Forms.ComboBox
        Me.cmbTopoIn2 = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.chkConvMeters1 = New System.Windows.Forms.CheckBox
        Me.ChkUseXY1 = New System.Windows.Forms.CheckBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.cmbShp1X = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.cmbShp1Y = New System.Windows.Forms.ComboBox
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.ChkUseZ1 = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbShp1Z = New System.Windows.Forms.ComboBox
        Me.cmbTopoIn1 = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnMergeSHPS = New System.Windows.Forms.Button
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.txtOutFileName = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.Label12 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RadioButtonUseSeg1 = New System.Windows.Forms.RadioButton
        Me.RadioButtonUseSeg2 = New System.Windows.Forms.RadioButton
        Me.RadioButtonUseSeg3 = New System.Windows.Forms.RadioButton
        Me.RadioButtonUseSeg4 = New System.Windows.Forms.RadioButton
        Me.Panel1.SuspendLayout()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkConvMeters2)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.cmbShp2Y)
        Me.Panel1.Controls.Add(Me.ChkUseXY2)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.cmbShp2X)
        Me.Panel1.Controls.Add(Me.NumericUpDown2)
        Me.Panel1.Controls.Add(Me.ChkUseZ2)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.cmbShp2Z)
        Me.Panel1.Controls.Add(Me.cmbTopoIn2)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Location = New System.Drawing.Point(4, 195)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(460, 118)
        Me.Panel1.TabIndex = 6
        '
        'chkConvMeters2
        '
        Me.chkConvMeters2.AutoSize = True
        Me.chkConvMeters2.Location = New System.Drawing.Point(300, 54)
        Me.chkConvMeters2.Name = "chkConvMeters2"
        Me.chkConvMeters2.Size = New System.Drawing.Size(133, 17)
        Me.chkConvMeters2.TabIndex = 39
        Me.chkConvMeters2.Text = "APEX SHP(Decimeter)"
        Me.chkConvMeters2.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(135, 77)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(112, 16)
        Me.Label9.TabIndex = 38
        Me.Label9.Text = "Y Column From DBF"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbShp2Y
        '
        Me.cmbShp2Y.Location = New System.Drawing.Point(135, 93)
        Me.cmbShp2Y.Name = "cmbShp2Y"
        Me.cmbShp2Y.Size = New System.Drawing.Size(112, 21)
        Me.cmbShp2Y.TabIndex = 37
        '
        'ChkUseXY2
        '
        Me.ChkUseXY2.Location = New System.Drawing.Point(300, 8)
        Me.ChkUseXY2.Name = "ChkUseXY2"
        Me.ChkUseXY2.Size = New System.Drawing.Size(128, 20)
        Me.ChkUseXY2.TabIndex = 36
        Me.ChkUseXY2.Text = "Use XY From SHP"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(11, 77)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(112, 16)
        Me.Label8.TabIndex = 35
        Me.Label8.Text = "X Column From DBF"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbShp2X
        '
        Me.cmbShp2X.Location = New System.Drawing.Point(11, 93)
        Me.cmbShp2X.Name = "cmbShp2X"
        Me.cmbShp2X.Size = New System.Drawing.Size(112, 21)
        Me.cmbShp2X.TabIndex = 34
        '
        'NumericUpDown2
        '
        Me.NumericUpDown2.DecimalPlaces = 2
        Me.NumericUpDown2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDown2.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericUpDown2.Location = New System.Drawing.Point(391, 93)
        Me.NumericUpDown2.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown2.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.NumericUpDown2.Name = "NumericUpDown2"
        Me.NumericUpDown2.Size = New System.Drawing.Size(64, 22)
        Me.NumericUpDown2.TabIndex = 33
        '
        'ChkUseZ2
        '
        Me.ChkUseZ2.Enabled = False
        Me.ChkUseZ2.Location = New System.Drawing.Point(300, 31)
        Me.ChkUseZ2.Name = "ChkUseZ2"
        Me.ChkUseZ2.Size = New System.Drawing.Size(128, 20)
        Me.ChkUseZ2.TabIndex = 32
        Me.ChkUseZ2.Text = "Use Z From SHP"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(391, 77)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 16)
        Me.Label6.TabIndex = 31
        Me.Label6.Text = "Adjust Z By"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(255, 77)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(112, 16)
        Me.Label4.TabIndex = 30
        Me.Label4.Text = "Z Column From DBF"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbShp2Z
        '
        Me.cmbShp2Z.Location = New System.Drawing.Point(255, 93)
        Me.cmbShp2Z.Name = "cmbShp2Z"
        Me.cmbShp2Z.Size = New System.Drawing.Size(112, 21)
        Me.cmbShp2Z.TabIndex = 29
        '
        'cmbTopoIn2
        '
        Me.cmbTopoIn2.Location = New System.Drawing.Point(15, 27)
        Me.cmbTopoIn2.Name = "cmbTopoIn2"
        Me.cmbTopoIn2.Size = New System.Drawing.Size(232, 21)
        Me.cmbTopoIn2.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(228, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Drawing Layer #2"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.chkConvMeters1)
        Me.Panel2.Controls.Add(Me.ChkUseXY1)
        Me.Panel2.Controls.Add(Me.Label11)
        Me.Panel2.Controls.Add(Me.cmbShp1X)
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Controls.Add(Me.cmbShp1Y)
        Me.Panel2.Controls.Add(Me.NumericUpDown1)
        Me.Panel2.Controls.Add(Me.ChkUseZ1)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.cmbShp1Z)
        Me.Panel2.Controls.Add(Me.cmbTopoIn1)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Location = New System.Drawing.Point(4, 72)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(460, 117)
        Me.Panel2.TabIndex = 7
        '
        'chkConvMeters1
        '
        Me.chkConvMeters1.AutoSize = True
        Me.chkConvMeters1.Location = New System.Drawing.Point(300, 54)
        Me.chkConvMeters1.Name = "chkConvMeters1"
        Me.chkConvMeters1.Size = New System.Drawing.Size(133, 17)
        Me.chkConvMeters1.TabIndex = 40
        Me.chkConvMeters1.Text = "APEX SHP(Decimeter)"
        Me.chkConvMeters1.UseVisualStyleBackColor = True
        '
        'ChkUseXY1
        '
        Me.ChkUseXY1.Location = New System.Drawing.Point(300, 8)
        Me.ChkUseXY1.Name = "ChkUseXY1"
        Me.ChkUseXY1.Size = New System.Drawing.Size(124, 20)
        Me.ChkUseXY1.TabIndex = 38
        Me.ChkUseXY1.Text = "Use XY From SHP"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(7, 77)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(112, 16)
        Me.Label11.TabIndex = 37
        Me.Label11.Text = "X Column From DBF"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbShp1X
        '
        Me.cmbShp1X.Location = New System.Drawing.Point(7, 93)
        Me.cmbShp1X.Name = "cmbShp1X"
        Me.cmbShp1X.Size = New System.Drawing.Size(112, 21)
        Me.cmbShp1X.TabIndex = 36
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(135, 77)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(112, 16)
        Me.Label10.TabIndex = 34
        Me.Label10.Text = "Y Column From DBF"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbShp1Y
        '
        Me.cmbShp1Y.Location = New System.Drawing.Point(135, 93)
        Me.cmbShp1Y.Name = "cmbShp1Y"
        Me.cmbShp1Y.Size = New System.Drawing.Size(112, 21)
        Me.cmbShp1Y.TabIndex = 33
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.DecimalPlaces = 2
        Me.NumericUpDown1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDown1.Increment = New Decimal(New Integer() {10, 0, 0, 131072})
        Me.NumericUpDown1.Location = New System.Drawing.Point(391, 93)
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(64, 22)
        Me.NumericUpDown1.TabIndex = 32
        '
        'ChkUseZ1
        '
        Me.ChkUseZ1.Enabled = False
        Me.ChkUseZ1.Location = New System.Drawing.Point(300, 31)
        Me.ChkUseZ1.Name = "ChkUseZ1"
        Me.ChkUseZ1.Size = New System.Drawing.Size(124, 20)
        Me.ChkUseZ1.TabIndex = 31
        Me.ChkUseZ1.Text = "Use Z From SHP"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(391, 77)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 16)
        Me.Label5.TabIndex = 30
        Me.Label5.Text = "Adjust Z By"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(255, 77)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 16)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Z Column From DBF"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbShp1Z
        '
        Me.cmbShp1Z.Location = New System.Drawing.Point(255, 93)
        Me.cmbShp1Z.Name = "cmbShp1Z"
        Me.cmbShp1Z.Size = New System.Drawing.Size(112, 21)
        Me.cmbShp1Z.TabIndex = 27
        '
        'cmbTopoIn1
        '
        Me.cmbTopoIn1.Location = New System.Drawing.Point(15, 23)
        Me.cmbTopoIn1.Name = "cmbTopoIn1"
        Me.cmbTopoIn1.Size = New System.Drawing.Size(232, 21)
        Me.cmbTopoIn1.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(232, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Drawing Layer #1"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnMergeSHPS
        '
        Me.btnMergeSHPS.Location = New System.Drawing.Point(198, 489)
        Me.btnMergeSHPS.Name = "btnMergeSHPS"
        Me.btnMergeSHPS.Size = New System.Drawing.Size(88, 24)
        Me.btnMergeSHPS.TabIndex = 8
        Me.btnMergeSHPS.Text = "Run"
        '
        'txtOutFileName
        '
        Me.txtOutFileName.Location = New System.Drawing.Point(10, 445)
        Me.txtOutFileName.Name = "txtOutFileName"
        Me.txtOutFileName.Size = New System.Drawing.Size(376, 20)
        Me.txtOutFileName.TabIndex = 9
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(10, 426)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(376, 16)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Select Output File"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(392, 442)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(64, 24)
        Me.btnBrowse.TabIndex = 11
        Me.btnBrowse.Text = "Browse"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(4, 4)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(460, 64)
        Me.Label12.TabIndex = 12
        Me.Label12.Text = resources.GetString("Label12.Text")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButtonUseSeg4)
        Me.GroupBox1.Controls.Add(Me.RadioButtonUseSeg3)
        Me.GroupBox1.Controls.Add(Me.RadioButtonUseSeg2)
        Me.GroupBox1.Controls.Add(Me.RadioButtonUseSeg1)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 331)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(457, 67)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Swath Polygon to Point Conversion"
        '
        'RadioButtonUseSeg1
        '
        Me.RadioButtonUseSeg1.AutoSize = True
        Me.RadioButtonUseSeg1.Location = New System.Drawing.Point(12, 32)
        Me.RadioButtonUseSeg1.Name = "RadioButtonUseSeg1"
        Me.RadioButtonUseSeg1.Size = New System.Drawing.Size(76, 17)
        Me.RadioButtonUseSeg1.TabIndex = 0
        Me.RadioButtonUseSeg1.TabStop = True
        Me.RadioButtonUseSeg1.Text = "Segment 1"
        Me.RadioButtonUseSeg1.UseVisualStyleBackColor = True
        '
        'RadioButtonUseSeg2
        '
        Me.RadioButtonUseSeg2.AutoSize = True
        Me.RadioButtonUseSeg2.Location = New System.Drawing.Point(127, 32)
        Me.RadioButtonUseSeg2.Name = "RadioButtonUseSeg2"
        Me.RadioButtonUseSeg2.Size = New System.Drawing.Size(76, 17)
        Me.RadioButtonUseSeg2.TabIndex = 1
        Me.RadioButtonUseSeg2.TabStop = True
        Me.RadioButtonUseSeg2.Text = "Segment 2"
        Me.RadioButtonUseSeg2.UseVisualStyleBackColor = True
        '
        'RadioButtonUseSeg3
        '
        Me.RadioButtonUseSeg3.AutoSize = True
        Me.RadioButtonUseSeg3.Location = New System.Drawing.Point(242, 32)
        Me.RadioButtonUseSeg3.Name = "RadioButtonUseSeg3"
        Me.RadioButtonUseSeg3.Size = New System.Drawing.Size(76, 17)
        Me.RadioButtonUseSeg3.TabIndex = 2
        Me.RadioButtonUseSeg3.TabStop = True
        Me.RadioButtonUseSeg3.Text = "Segment 3"
        Me.RadioButtonUseSeg3.UseVisualStyleBackColor = True
        '
        'RadioButtonUseSeg4
        '
        Me.RadioButtonUseSeg4.AutoSize = True
        Me.RadioButtonUseSeg4.Location = New System.Drawing.Point(357, 32)
        Me.RadioButtonUseSeg4.Name = "RadioButtonUseSeg4"
        Me.RadioButtonUseSeg4.Size = New System.Drawing.Size(76, 17)
        Me.RadioButtonUseSeg4.TabIndex = 3
        Me.RadioButtonUseSeg4.TabStop = True
        Me.RadioButtonUseSeg4.Text = "Segment 4"
        Me.RadioButtonUseSeg4.UseVisualStyleBackColor = True
        '
        'DialogMergeSHP
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(472, 525)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtOutFileName)
        Me.Controls.Add(Me.btnMergeSHPS)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogMergeSHP"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Merge and Create Z SHP File"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents txtOutFileName As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmbTopoIn2 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbTopoIn1 As System.Windows.Forms.ComboBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents ChkUseZ1 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkUseZ2 As System.Windows.Forms.CheckBox
    Friend WithEvents btnMergeSHPS As System.Windows.Forms.Button
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmbShp2Z As System.Windows.Forms.ComboBox
    Friend WithEvents cmbShp1Z As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbShp2X As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmbShp2Y As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmbShp1Y As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cmbShp1X As System.Windows.Forms.ComboBox
    Friend WithEvents ChkUseXY2 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkUseXY1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkConvMeters2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkConvMeters1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonUseSeg4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonUseSeg3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonUseSeg2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonUseSeg1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label12 As System.Windows.Forms.Label
End Class
