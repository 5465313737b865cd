<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExpRastersAsSHP
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbResolution As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents radAverage As System.Windows.Forms.RadioButton
    Friend WithEvents radMinimum As System.Windows.Forms.RadioButton
    Friend WithEvents radMaximum As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents nudMaxZones As System.Windows.Forms.NumericUpDown

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DataGrid1 = New System.Windows.Forms.DataGrid
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.radMaximum = New System.Windows.Forms.RadioButton
        Me.radMinimum = New System.Windows.Forms.RadioButton
        Me.radAverage = New System.Windows.Forms.RadioButton
        Me.Label8 = New System.Windows.Forms.Label
        Me.cmbResolution = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.nudMaxZones = New System.Windows.Forms.NumericUpDown
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMaxZones, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGrid1
        '
        Me.DataGrid1.DataMember = ""
        Me.DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid1.Location = New System.Drawing.Point(0, 170)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.Size = New System.Drawing.Size(1208, 606)
        Me.DataGrid1.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.nudMaxZones)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.cmbResolution)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(604, 163)
        Me.Panel1.TabIndex = 2
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.radMaximum)
        Me.GroupBox1.Controls.Add(Me.radMinimum)
        Me.GroupBox1.Controls.Add(Me.radAverage)
        Me.GroupBox1.Location = New System.Drawing.Point(320, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(223, 139)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Cell Merge Mode"
        '
        'radMaximum
        '
        Me.radMaximum.Location = New System.Drawing.Point(28, 104)
        Me.radMaximum.Name = "radMaximum"
        Me.radMaximum.Size = New System.Drawing.Size(160, 29)
        Me.radMaximum.TabIndex = 2
        Me.radMaximum.Text = "Maximum"
        '
        'radMinimum
        '
        Me.radMinimum.Location = New System.Drawing.Point(28, 67)
        Me.radMinimum.Name = "radMinimum"
        Me.radMinimum.Size = New System.Drawing.Size(160, 29)
        Me.radMinimum.TabIndex = 1
        Me.radMinimum.Text = "Minimum"
        '
        'radAverage
        '
        Me.radAverage.Location = New System.Drawing.Point(28, 29)
        Me.radAverage.Name = "radAverage"
        Me.radAverage.Size = New System.Drawing.Size(160, 30)
        Me.radAverage.TabIndex = 0
        Me.radAverage.Text = "Average"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(17, 29)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(191, 30)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "Output Resolution"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbResolution
        '
        Me.cmbResolution.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "12", "15", "18", "20", "30", "40", "50"})
        Me.cmbResolution.Location = New System.Drawing.Point(217, 22)
        Me.cmbResolution.Name = "cmbResolution"
        Me.cmbResolution.Size = New System.Drawing.Size(95, 33)
        Me.cmbResolution.TabIndex = 15
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(17, 61)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(191, 30)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Rate Zones (0 = one per cell)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'nudMaxZones
        '
        Me.nudMaxZones.Location = New System.Drawing.Point(217, 62)
        Me.nudMaxZones.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudMaxZones.Name = "nudMaxZones"
        Me.nudMaxZones.Size = New System.Drawing.Size(95, 29)
        Me.nudMaxZones.TabIndex = 19
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Label1.Location = New System.Drawing.Point(-53, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(657, 163)
        Me.Label1.TabIndex = 2
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(32, 96)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(271, 45)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Export Selected Rasters"
        '
        'frmExpRastersAsSHP
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(10, 24)
        Me.ClientSize = New System.Drawing.Size(604, 422)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "frmExpRastersAsSHP"
        Me.Text = "Export Rasters as SHP"
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMaxZones, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
