<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogImageAttributes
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogImageAttributes))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ComboBoxUnit = New System.Windows.Forms.ComboBox()
        Me.NUDY = New System.Windows.Forms.NumericUpDown()
        Me.NUDX = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonApply = New System.Windows.Forms.Button()
        Me.btnMoveRight = New System.Windows.Forms.Button()
        Me.btnMoveDown = New System.Windows.Forms.Button()
        Me.btnMoveUp = New System.Windows.Forms.Button()
        Me.btnMoveLeft = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtImageHeight = New System.Windows.Forms.TextBox()
        Me.txtImageWidth = New System.Windows.Forms.TextBox()
        Me.lblColumns = New System.Windows.Forms.Label()
        Me.lblRows = New System.Windows.Forms.Label()
        Me.txtYRes = New System.Windows.Forms.TextBox()
        Me.txtXRes = New System.Windows.Forms.TextBox()
        Me.txtEasting = New System.Windows.Forms.TextBox()
        Me.txtNorthing = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        CType(Me.NUDY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUDX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ComboBoxUnit)
        Me.GroupBox1.Controls.Add(Me.NUDY)
        Me.GroupBox1.Controls.Add(Me.NUDX)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.ButtonApply)
        Me.GroupBox1.Controls.Add(Me.btnMoveRight)
        Me.GroupBox1.Controls.Add(Me.btnMoveDown)
        Me.GroupBox1.Controls.Add(Me.btnMoveUp)
        Me.GroupBox1.Controls.Add(Me.btnMoveLeft)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 191)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(237, 199)
        Me.GroupBox1.TabIndex = 25
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Adjust Geo-Reference"
        '
        'ComboBoxUnit
        '
        Me.ComboBoxUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxUnit.FormattingEnabled = True
        Me.ComboBoxUnit.Items.AddRange(New Object() {"Inch", "Foot", "US SurveyFoot", "Yard", "US Nautical Mile", "US Stat Mile", "US Survey Mile", "Millimeter ", "Centimeter", "Decimeter", "Meter", "Kilometer"})
        Me.ComboBoxUnit.Location = New System.Drawing.Point(130, 85)
        Me.ComboBoxUnit.Name = "ComboBoxUnit"
        Me.ComboBoxUnit.Size = New System.Drawing.Size(102, 28)
        Me.ComboBoxUnit.TabIndex = 50
        '
        'NUDY
        '
        Me.NUDY.DecimalPlaces = 2
        Me.NUDY.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NUDY.Location = New System.Drawing.Point(31, 103)
        Me.NUDY.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NUDY.Minimum = New Decimal(New Integer() {100000, 0, 0, -2147483648})
        Me.NUDY.Name = "NUDY"
        Me.NUDY.Size = New System.Drawing.Size(93, 26)
        Me.NUDY.TabIndex = 49
        Me.NUDY.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'NUDX
        '
        Me.NUDX.DecimalPlaces = 2
        Me.NUDX.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NUDX.Location = New System.Drawing.Point(31, 71)
        Me.NUDX.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NUDX.Minimum = New Decimal(New Integer() {100000, 0, 0, -2147483648})
        Me.NUDX.Name = "NUDX"
        Me.NUDX.Size = New System.Drawing.Size(93, 26)
        Me.NUDX.TabIndex = 48
        Me.NUDX.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(2, 105)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(16, 16)
        Me.Label2.TabIndex = 47
        Me.Label2.Text = "Y"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(2, 73)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(16, 16)
        Me.Label1.TabIndex = 46
        Me.Label1.Text = "X"
        '
        'ButtonApply
        '
        Me.ButtonApply.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonApply.Location = New System.Drawing.Point(54, 151)
        Me.ButtonApply.Name = "ButtonApply"
        Me.ButtonApply.Size = New System.Drawing.Size(136, 36)
        Me.ButtonApply.TabIndex = 30
        Me.ButtonApply.Text = "Update Position"
        '
        'btnMoveRight
        '
        Me.btnMoveRight.Image = CType(resources.GetObject("btnMoveRight.Image"), System.Drawing.Image)
        Me.btnMoveRight.Location = New System.Drawing.Point(69, 20)
        Me.btnMoveRight.Name = "btnMoveRight"
        Me.btnMoveRight.Size = New System.Drawing.Size(40, 40)
        Me.btnMoveRight.TabIndex = 29
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Image = CType(resources.GetObject("btnMoveDown.Image"), System.Drawing.Image)
        Me.btnMoveDown.Location = New System.Drawing.Point(191, 19)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(40, 40)
        Me.btnMoveDown.TabIndex = 28
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Image = CType(resources.GetObject("btnMoveUp.Image"), System.Drawing.Image)
        Me.btnMoveUp.Location = New System.Drawing.Point(130, 20)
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
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtImageHeight)
        Me.GroupBox2.Controls.Add(Me.txtImageWidth)
        Me.GroupBox2.Controls.Add(Me.lblColumns)
        Me.GroupBox2.Controls.Add(Me.lblRows)
        Me.GroupBox2.Controls.Add(Me.txtYRes)
        Me.GroupBox2.Controls.Add(Me.txtXRes)
        Me.GroupBox2.Controls.Add(Me.txtEasting)
        Me.GroupBox2.Controls.Add(Me.txtNorthing)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(237, 191)
        Me.GroupBox2.TabIndex = 26
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Geo-Reference Info"
        '
        'txtImageHeight
        '
        Me.txtImageHeight.Location = New System.Drawing.Point(92, 52)
        Me.txtImageHeight.Name = "txtImageHeight"
        Me.txtImageHeight.Size = New System.Drawing.Size(139, 20)
        Me.txtImageHeight.TabIndex = 44
        Me.txtImageHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtImageWidth
        '
        Me.txtImageWidth.Location = New System.Drawing.Point(92, 26)
        Me.txtImageWidth.Name = "txtImageWidth"
        Me.txtImageWidth.Size = New System.Drawing.Size(139, 20)
        Me.txtImageWidth.TabIndex = 43
        Me.txtImageWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblColumns
        '
        Me.lblColumns.Location = New System.Drawing.Point(6, 29)
        Me.lblColumns.Name = "lblColumns"
        Me.lblColumns.Size = New System.Drawing.Size(80, 18)
        Me.lblColumns.TabIndex = 42
        Me.lblColumns.Text = "Width (pix)"
        '
        'lblRows
        '
        Me.lblRows.Location = New System.Drawing.Point(6, 55)
        Me.lblRows.Name = "lblRows"
        Me.lblRows.Size = New System.Drawing.Size(80, 15)
        Me.lblRows.TabIndex = 41
        Me.lblRows.Text = "Height (pix)"
        '
        'txtYRes
        '
        Me.txtYRes.Location = New System.Drawing.Point(92, 156)
        Me.txtYRes.Name = "txtYRes"
        Me.txtYRes.Size = New System.Drawing.Size(139, 20)
        Me.txtYRes.TabIndex = 36
        Me.txtYRes.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtXRes
        '
        Me.txtXRes.Location = New System.Drawing.Point(92, 130)
        Me.txtXRes.Name = "txtXRes"
        Me.txtXRes.Size = New System.Drawing.Size(139, 20)
        Me.txtXRes.TabIndex = 35
        Me.txtXRes.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtEasting
        '
        Me.txtEasting.Location = New System.Drawing.Point(92, 104)
        Me.txtEasting.Name = "txtEasting"
        Me.txtEasting.Size = New System.Drawing.Size(139, 20)
        Me.txtEasting.TabIndex = 34
        Me.txtEasting.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtNorthing
        '
        Me.txtNorthing.Location = New System.Drawing.Point(92, 78)
        Me.txtNorthing.Name = "txtNorthing"
        Me.txtNorthing.Size = New System.Drawing.Size(139, 20)
        Me.txtNorthing.TabIndex = 33
        Me.txtNorthing.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(6, 159)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(84, 16)
        Me.Label7.TabIndex = 40
        Me.Label7.Text = "Y Resolution"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(6, 133)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 16)
        Me.Label8.TabIndex = 39
        Me.Label8.Text = "X Resolution"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(6, 107)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(44, 16)
        Me.Label9.TabIndex = 38
        Me.Label9.Text = "Easting"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(6, 81)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(48, 16)
        Me.Label10.TabIndex = 37
        Me.Label10.Text = "Northing"
        '
        'DialogImageAttributes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(237, 395)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogImageAttributes"
        Me.Text = "Image Attributes"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.NUDY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUDX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonApply As System.Windows.Forms.Button
    Friend WithEvents btnMoveRight As System.Windows.Forms.Button
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents btnMoveLeft As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblColumns As System.Windows.Forms.Label
    Friend WithEvents lblRows As System.Windows.Forms.Label
    Friend WithEvents txtYRes As System.Windows.Forms.TextBox
    Friend WithEvents txtXRes As System.Windows.Forms.TextBox
    Friend WithEvents txtEasting As System.Windows.Forms.TextBox
    Friend WithEvents txtNorthing As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxUnit As System.Windows.Forms.ComboBox
    Friend WithEvents NUDY As System.Windows.Forms.NumericUpDown
    Friend WithEvents NUDX As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtImageHeight As System.Windows.Forms.TextBox
    Friend WithEvents txtImageWidth As System.Windows.Forms.TextBox
End Class
