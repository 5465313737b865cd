<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogAdjDrawGeo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogAdjDrawGeo))
        Me.btnMoveRight = New System.Windows.Forms.Button()
        Me.btnMoveDown = New System.Windows.Forms.Button()
        Me.btnMoveUp = New System.Windows.Forms.Button()
        Me.btnMoveLeft = New System.Windows.Forms.Button()
        Me.NUDY = New System.Windows.Forms.NumericUpDown()
        Me.NUDX = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ComboBoxUnit = New System.Windows.Forms.ComboBox()
        CType(Me.NUDY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUDX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnMoveRight
        '
        Me.btnMoveRight.Image = CType(resources.GetObject("btnMoveRight.Image"), System.Drawing.Image)
        Me.btnMoveRight.Location = New System.Drawing.Point(159, 54)
        Me.btnMoveRight.Name = "btnMoveRight"
        Me.btnMoveRight.Size = New System.Drawing.Size(40, 40)
        Me.btnMoveRight.TabIndex = 44
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Image = CType(resources.GetObject("btnMoveDown.Image"), System.Drawing.Image)
        Me.btnMoveDown.Location = New System.Drawing.Point(119, 98)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(40, 40)
        Me.btnMoveDown.TabIndex = 43
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Image = CType(resources.GetObject("btnMoveUp.Image"), System.Drawing.Image)
        Me.btnMoveUp.Location = New System.Drawing.Point(121, 14)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(40, 40)
        Me.btnMoveUp.TabIndex = 42
        Me.btnMoveUp.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnMoveLeft
        '
        Me.btnMoveLeft.Image = CType(resources.GetObject("btnMoveLeft.Image"), System.Drawing.Image)
        Me.btnMoveLeft.Location = New System.Drawing.Point(78, 55)
        Me.btnMoveLeft.Name = "btnMoveLeft"
        Me.btnMoveLeft.Size = New System.Drawing.Size(40, 40)
        Me.btnMoveLeft.TabIndex = 41
        '
        'NUDY
        '
        Me.NUDY.DecimalPlaces = 2
        Me.NUDY.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NUDY.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NUDY.Location = New System.Drawing.Point(68, 209)
        Me.NUDY.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.NUDY.Name = "NUDY"
        Me.NUDY.Size = New System.Drawing.Size(78, 26)
        Me.NUDY.TabIndex = 38
        Me.NUDY.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'NUDX
        '
        Me.NUDX.DecimalPlaces = 2
        Me.NUDX.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NUDX.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NUDX.Location = New System.Drawing.Point(68, 177)
        Me.NUDX.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NUDX.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.NUDX.Name = "NUDX"
        Me.NUDX.Size = New System.Drawing.Size(78, 26)
        Me.NUDX.TabIndex = 37
        Me.NUDX.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(31, 213)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(16, 16)
        Me.Label2.TabIndex = 36
        Me.Label2.Text = "Y"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(31, 181)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(16, 16)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = "X"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(102, 262)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(78, 39)
        Me.Button1.TabIndex = 34
        Me.Button1.Text = "Apply"
        '
        'ComboBoxUnit
        '
        Me.ComboBoxUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxUnit.FormattingEnabled = True
        Me.ComboBoxUnit.Items.AddRange(New Object() {"Inch", "Foot", "US SurveyFoot", "Yard", "US Nautical Mile", "US Stat Mile", "US Survey Mile", "Millimeter ", "Centimeter", "Decimeter", "Meter", "Kilometer"})
        Me.ComboBoxUnit.Location = New System.Drawing.Point(159, 193)
        Me.ComboBoxUnit.Name = "ComboBoxUnit"
        Me.ComboBoxUnit.Size = New System.Drawing.Size(102, 28)
        Me.ComboBoxUnit.TabIndex = 45
        '
        'DialogAdjDrawGeo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 328)
        Me.Controls.Add(Me.ComboBoxUnit)
        Me.Controls.Add(Me.btnMoveRight)
        Me.Controls.Add(Me.btnMoveDown)
        Me.Controls.Add(Me.btnMoveUp)
        Me.Controls.Add(Me.btnMoveLeft)
        Me.Controls.Add(Me.NUDY)
        Me.Controls.Add(Me.NUDX)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogAdjDrawGeo"
        CType(Me.NUDY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUDX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnMoveRight As System.Windows.Forms.Button
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents btnMoveLeft As System.Windows.Forms.Button
    Friend WithEvents NUDY As System.Windows.Forms.NumericUpDown
    Friend WithEvents NUDX As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ComboBoxUnit As System.Windows.Forms.ComboBox
End Class
