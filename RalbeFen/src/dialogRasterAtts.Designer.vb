<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogRasterAtts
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

    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtYRes As System.Windows.Forms.TextBox
    Friend WithEvents txtXRes As System.Windows.Forms.TextBox
    Friend WithEvents txtEasting As System.Windows.Forms.TextBox
    Friend WithEvents txtNorthing As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbDecPrec As System.Windows.Forms.ComboBox
    Friend WithEvents cmbUnits As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtMaxDataVal As System.Windows.Forms.TextBox
    Friend WithEvents txtMinDataval As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblUnits As System.Windows.Forms.Label
    Friend WithEvents btnMoveRight As System.Windows.Forms.Button
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents btnMoveLeft As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lblRows As System.Windows.Forms.Label
    Friend WithEvents lblCols As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogRasterAtts))
        Me.btnApply = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblCols = New System.Windows.Forms.Label()
        Me.lblRows = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnMoveRight = New System.Windows.Forms.Button()
        Me.btnMoveDown = New System.Windows.Forms.Button()
        Me.btnMoveUp = New System.Windows.Forms.Button()
        Me.btnMoveLeft = New System.Windows.Forms.Button()
        Me.txtYRes = New System.Windows.Forms.TextBox()
        Me.txtXRes = New System.Windows.Forms.TextBox()
        Me.txtEasting = New System.Windows.Forms.TextBox()
        Me.txtNorthing = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmbDecPrec = New System.Windows.Forms.ComboBox()
        Me.cmbUnits = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtMaxDataVal = New System.Windows.Forms.TextBox()
        Me.txtMinDataval = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblUnits = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(72, 360)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(88, 24)
        Me.btnApply.TabIndex = 16
        Me.btnApply.Text = "Apply"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblCols)
        Me.GroupBox1.Controls.Add(Me.lblRows)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.btnMoveRight)
        Me.GroupBox1.Controls.Add(Me.btnMoveDown)
        Me.GroupBox1.Controls.Add(Me.btnMoveUp)
        Me.GroupBox1.Controls.Add(Me.btnMoveLeft)
        Me.GroupBox1.Controls.Add(Me.txtYRes)
        Me.GroupBox1.Controls.Add(Me.txtXRes)
        Me.GroupBox1.Controls.Add(Me.txtEasting)
        Me.GroupBox1.Controls.Add(Me.txtNorthing)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(220, 216)
        Me.GroupBox1.TabIndex = 24
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Adjust Geo-Reference"
        '
        'lblCols
        '
        Me.lblCols.Location = New System.Drawing.Point(112, 68)
        Me.lblCols.Name = "lblCols"
        Me.lblCols.Size = New System.Drawing.Size(104, 16)
        Me.lblCols.TabIndex = 32
        Me.lblCols.Text = "Columns"
        '
        'lblRows
        '
        Me.lblRows.Location = New System.Drawing.Point(4, 68)
        Me.lblRows.Name = "lblRows"
        Me.lblRows.Size = New System.Drawing.Size(100, 16)
        Me.lblRows.TabIndex = 31
        Me.lblRows.Text = "Rows"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(40, 188)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(136, 20)
        Me.Button1.TabIndex = 30
        Me.Button1.Text = "Update Position"
        '
        'btnMoveRight
        '
        Me.btnMoveRight.Image = CType(resources.GetObject("btnMoveRight.Image"), System.Drawing.Image)
        Me.btnMoveRight.Location = New System.Drawing.Point(64, 20)
        Me.btnMoveRight.Name = "btnMoveRight"
        Me.btnMoveRight.Size = New System.Drawing.Size(40, 40)
        Me.btnMoveRight.TabIndex = 29
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Image = CType(resources.GetObject("btnMoveDown.Image"), System.Drawing.Image)
        Me.btnMoveDown.Location = New System.Drawing.Point(176, 20)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(40, 40)
        Me.btnMoveDown.TabIndex = 28
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Image = CType(resources.GetObject("btnMoveUp.Image"), System.Drawing.Image)
        Me.btnMoveUp.Location = New System.Drawing.Point(120, 20)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(40, 40)
        Me.btnMoveUp.TabIndex = 27
        Me.btnMoveUp.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnMoveLeft
        '
        Me.btnMoveLeft.Image = CType(resources.GetObject("btnMoveLeft.Image"), System.Drawing.Image)
        Me.btnMoveLeft.Location = New System.Drawing.Point(8, 20)
        Me.btnMoveLeft.Name = "btnMoveLeft"
        Me.btnMoveLeft.Size = New System.Drawing.Size(40, 40)
        Me.btnMoveLeft.TabIndex = 26
        '
        'txtYRes
        '
        Me.txtYRes.Location = New System.Drawing.Point(100, 160)
        Me.txtYRes.Name = "txtYRes"
        Me.txtYRes.Size = New System.Drawing.Size(108, 20)
        Me.txtYRes.TabIndex = 13
        Me.txtYRes.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtXRes
        '
        Me.txtXRes.Location = New System.Drawing.Point(100, 136)
        Me.txtXRes.Name = "txtXRes"
        Me.txtXRes.Size = New System.Drawing.Size(108, 20)
        Me.txtXRes.TabIndex = 12
        Me.txtXRes.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtEasting
        '
        Me.txtEasting.Location = New System.Drawing.Point(100, 112)
        Me.txtEasting.Name = "txtEasting"
        Me.txtEasting.Size = New System.Drawing.Size(108, 20)
        Me.txtEasting.TabIndex = 11
        Me.txtEasting.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtNorthing
        '
        Me.txtNorthing.Location = New System.Drawing.Point(100, 88)
        Me.txtNorthing.Name = "txtNorthing"
        Me.txtNorthing.Size = New System.Drawing.Size(108, 20)
        Me.txtNorthing.TabIndex = 10
        Me.txtNorthing.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 164)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(84, 16)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "Y Resolution"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 140)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 16)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "X Resolution"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 116)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 16)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Easting"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 92)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 16)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Northing"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmbDecPrec)
        Me.GroupBox2.Controls.Add(Me.cmbUnits)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.txtMaxDataVal)
        Me.GroupBox2.Controls.Add(Me.txtMinDataval)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.lblUnits)
        Me.GroupBox2.Location = New System.Drawing.Point(4, 224)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(220, 124)
        Me.GroupBox2.TabIndex = 25
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Data"
        '
        'cmbDecPrec
        '
        Me.cmbDecPrec.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"})
        Me.cmbDecPrec.Location = New System.Drawing.Point(160, 92)
        Me.cmbDecPrec.Name = "cmbDecPrec"
        Me.cmbDecPrec.Size = New System.Drawing.Size(48, 21)
        Me.cmbDecPrec.TabIndex = 31
        '
        'cmbUnits
        '
        Me.cmbUnits.Location = New System.Drawing.Point(72, 66)
        Me.cmbUnits.Name = "cmbUnits"
        Me.cmbUnits.Size = New System.Drawing.Size(136, 21)
        Me.cmbUnits.TabIndex = 30
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(10, 46)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(112, 16)
        Me.Label5.TabIndex = 29
        Me.Label5.Text = "Maximum Data Value"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(10, 22)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(112, 16)
        Me.Label7.TabIndex = 28
        Me.Label7.Text = "Minimum Data Value"
        '
        'txtMaxDataVal
        '
        Me.txtMaxDataVal.Enabled = False
        Me.txtMaxDataVal.Location = New System.Drawing.Point(140, 42)
        Me.txtMaxDataVal.Name = "txtMaxDataVal"
        Me.txtMaxDataVal.Size = New System.Drawing.Size(68, 20)
        Me.txtMaxDataVal.TabIndex = 27
        Me.txtMaxDataVal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMinDataval
        '
        Me.txtMinDataval.Enabled = False
        Me.txtMinDataval.Location = New System.Drawing.Point(140, 18)
        Me.txtMinDataval.Name = "txtMinDataval"
        Me.txtMinDataval.Size = New System.Drawing.Size(68, 20)
        Me.txtMinDataval.TabIndex = 26
        Me.txtMinDataval.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(10, 98)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(96, 16)
        Me.Label6.TabIndex = 25
        Me.Label6.Text = "Decimal Precision"
        '
        'lblUnits
        '
        Me.lblUnits.Location = New System.Drawing.Point(10, 70)
        Me.lblUnits.Name = "lblUnits"
        Me.lblUnits.Size = New System.Drawing.Size(32, 16)
        Me.lblUnits.TabIndex = 24
        Me.lblUnits.Text = "Units"
        '
        'frmRasterAtts
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(228, 398)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnApply)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRasterAtts"
        Me.Text = "Set Raster Attributes"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
