<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucClientFarmFieldBdy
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
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.cmbBoundary = New System.Windows.Forms.ComboBox
        Me.btnNewClient = New System.Windows.Forms.Button
        Me.cmbClient = New System.Windows.Forms.ComboBox
        Me.btnNewField = New System.Windows.Forms.Button
        Me.btnNewFarm = New System.Windows.Forms.Button
        Me.cmbField = New System.Windows.Forms.ComboBox
        Me.cmbFarm = New System.Windows.Forms.ComboBox
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.GroupBox2.Controls.Add(Me.cmbBoundary)
        Me.GroupBox2.Controls.Add(Me.btnNewClient)
        Me.GroupBox2.Controls.Add(Me.cmbClient)
        Me.GroupBox2.Controls.Add(Me.btnNewField)
        Me.GroupBox2.Controls.Add(Me.btnNewFarm)
        Me.GroupBox2.Controls.Add(Me.cmbField)
        Me.GroupBox2.Controls.Add(Me.cmbFarm)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(323, 167)
        Me.GroupBox2.TabIndex = 32
        Me.GroupBox2.TabStop = False
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(6, 118)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 37)
        Me.Button1.TabIndex = 12
        Me.Button1.Text = "Set Boundary"
        Me.Button1.Visible = False
        '
        'cmbBoundary
        '
        Me.cmbBoundary.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbBoundary.Location = New System.Drawing.Point(84, 123)
        Me.cmbBoundary.Name = "cmbBoundary"
        Me.cmbBoundary.Size = New System.Drawing.Size(227, 26)
        Me.cmbBoundary.Sorted = True
        Me.cmbBoundary.TabIndex = 11
        Me.cmbBoundary.Visible = False
        '
        'btnNewClient
        '
        Me.btnNewClient.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNewClient.Location = New System.Drawing.Point(6, 12)
        Me.btnNewClient.Name = "btnNewClient"
        Me.btnNewClient.Size = New System.Drawing.Size(75, 28)
        Me.btnNewClient.TabIndex = 10
        Me.btnNewClient.Text = "New Grower"
        '
        'cmbClient
        '
        Me.cmbClient.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbClient.Location = New System.Drawing.Point(84, 13)
        Me.cmbClient.Name = "cmbClient"
        Me.cmbClient.Size = New System.Drawing.Size(227, 26)
        Me.cmbClient.Sorted = True
        Me.cmbClient.TabIndex = 8
        '
        'btnNewField
        '
        Me.btnNewField.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNewField.Location = New System.Drawing.Point(6, 86)
        Me.btnNewField.Name = "btnNewField"
        Me.btnNewField.Size = New System.Drawing.Size(75, 26)
        Me.btnNewField.TabIndex = 7
        Me.btnNewField.Text = "New Field"
        '
        'btnNewFarm
        '
        Me.btnNewFarm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNewFarm.Location = New System.Drawing.Point(6, 50)
        Me.btnNewFarm.Name = "btnNewFarm"
        Me.btnNewFarm.Size = New System.Drawing.Size(75, 26)
        Me.btnNewFarm.TabIndex = 6
        Me.btnNewFarm.Text = "New Farm"
        '
        'cmbField
        '
        Me.cmbField.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbField.Location = New System.Drawing.Point(84, 86)
        Me.cmbField.Name = "cmbField"
        Me.cmbField.Size = New System.Drawing.Size(227, 26)
        Me.cmbField.Sorted = True
        Me.cmbField.TabIndex = 4
        '
        'cmbFarm
        '
        Me.cmbFarm.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFarm.Location = New System.Drawing.Point(84, 50)
        Me.cmbFarm.Name = "cmbFarm"
        Me.cmbFarm.Size = New System.Drawing.Size(227, 26)
        Me.cmbFarm.Sorted = True
        Me.cmbFarm.TabIndex = 2
        '
        'ucClientFarmFieldBdy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Controls.Add(Me.GroupBox2)
        Me.Name = "ucClientFarmFieldBdy"
        Me.Size = New System.Drawing.Size(323, 167)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnNewClient As System.Windows.Forms.Button
    Public WithEvents cmbClient As System.Windows.Forms.ComboBox
    Friend WithEvents btnNewField As System.Windows.Forms.Button
    Friend WithEvents btnNewFarm As System.Windows.Forms.Button
    Public WithEvents cmbField As System.Windows.Forms.ComboBox
    Public WithEvents cmbFarm As System.Windows.Forms.ComboBox
    Public WithEvents cmbBoundary As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button

End Class
