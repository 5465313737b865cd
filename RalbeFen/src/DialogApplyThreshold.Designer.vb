<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogApplyThreshold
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogApplyThreshold))
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtThreshVal = New System.Windows.Forms.TextBox()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.radLower = New System.Windows.Forms.RadioButton()
        Me.radUpper = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(38, 164)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(102, 20)
        Me.CheckBox1.TabIndex = 13
        Me.CheckBox1.Text = "Delete Cells"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(161, 118)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Threshold Value"
        '
        'txtThreshVal
        '
        Me.txtThreshVal.Location = New System.Drawing.Point(249, 114)
        Me.txtThreshVal.Name = "txtThreshVal"
        Me.txtThreshVal.Size = New System.Drawing.Size(44, 20)
        Me.txtThreshVal.TabIndex = 11
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(164, 158)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(129, 30)
        Me.btnApply.TabIndex = 10
        Me.btnApply.Text = "Apply"
        '
        'radLower
        '
        Me.radLower.Location = New System.Drawing.Point(38, 139)
        Me.radLower.Name = "radLower"
        Me.radLower.Size = New System.Drawing.Size(77, 16)
        Me.radLower.TabIndex = 9
        Me.radLower.Text = "Lower"
        '
        'radUpper
        '
        Me.radUpper.Location = New System.Drawing.Point(38, 114)
        Me.radUpper.Name = "radUpper"
        Me.radUpper.Size = New System.Drawing.Size(77, 19)
        Me.radUpper.TabIndex = 8
        Me.radUpper.Text = "Upper"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(14, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(288, 83)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'frmApplyThreshold
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(324, 216)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtThreshVal)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.radLower)
        Me.Controls.Add(Me.radUpper)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmApplyThreshold"
        Me.Text = "Apply Threshold"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtThreshVal As System.Windows.Forms.TextBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents radLower As System.Windows.Forms.RadioButton
    Friend WithEvents radUpper As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
