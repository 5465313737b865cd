Namespace GeoStatisticalTool.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TheoreticalModelControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer = Nothing

    'NOTE: The following procedure is required by the Windows Form Designer
    Private Sub InitializeComponent()
        Me.uxAnositopy = New System.Windows.Forms.CheckBox()
        Me.label19 = New System.Windows.Forms.Label()
        Me.uxModels = New System.Windows.Forms.ListBox()
        Me.label18 = New System.Windows.Forms.Label()
        Me.label17 = New System.Windows.Forms.Label()
        Me.label16 = New System.Windows.Forms.Label()
        Me.label15 = New System.Windows.Forms.Label()
        Me.label14 = New System.Windows.Forms.Label()
        Me.uxAzimuth = New System.Windows.Forms.TextBox()
        Me.uxRangeMinor = New System.Windows.Forms.TextBox()
        Me.uxRangeMajor = New System.Windows.Forms.TextBox()
        Me.uxPartialSill = New System.Windows.Forms.TextBox()
        Me.uxNugget = New System.Windows.Forms.TextBox()
        Me.uxRecalculate = New System.Windows.Forms.Button()
        Me.uxCalSill = New System.Windows.Forms.CheckBox()
        Me.uxCalNugget = New System.Windows.Forms.CheckBox()
        Me.uxCalMajorRange = New System.Windows.Forms.CheckBox()
        Me.uxCalMinorRange = New System.Windows.Forms.CheckBox()
        Me.uxCalAzimuth = New System.Windows.Forms.CheckBox()
        Me.uxApply = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'uxAnositopy
        '
        Me.uxAnositopy.AutoSize = True
        Me.uxAnositopy.Location = New System.Drawing.Point(8, 173)
        Me.uxAnositopy.Name = "uxAnositopy"
        Me.uxAnositopy.Size = New System.Drawing.Size(75, 17)
        Me.uxAnositopy.TabIndex = 26
        Me.uxAnositopy.Text = "Anisotropy"
        Me.uxAnositopy.UseVisualStyleBackColor = True
        AddHandler Me.uxAnositopy.CheckedChanged, AddressOf Me.uxAnositopy_CheckedChanged_1
        '
        'label19
        '
        Me.label19.AutoSize = True
        Me.label19.Location = New System.Drawing.Point(5, 5)
        Me.label19.Name = "label19"
        Me.label19.Size = New System.Drawing.Size(36, 13)
        Me.label19.TabIndex = 25
        Me.label19.Text = "Model"
        '
        'uxModels
        '
        Me.uxModels.FormattingEnabled = True
        Me.uxModels.Items.AddRange(New Object() {"Circular", "Exponential", "Gaussian", "Spherical"})
        Me.uxModels.Location = New System.Drawing.Point(99, 5)
        Me.uxModels.Name = "uxModels"
        Me.uxModels.Size = New System.Drawing.Size(100, 56)
        Me.uxModels.TabIndex = 24
        AddHandler Me.uxModels.SelectedIndexChanged, AddressOf Me.uxModels_SelectedIndexChanged
        '
        'label18
        '
        Me.label18.AutoSize = True
        Me.label18.Location = New System.Drawing.Point(5, 151)
        Me.label18.Name = "label18"
        Me.label18.Size = New System.Drawing.Size(44, 13)
        Me.label18.TabIndex = 23
        Me.label18.Text = "Azimuth"
        Me.label18.Visible = False
        '
        'label17
        '
        Me.label17.AutoSize = True
        Me.label17.Location = New System.Drawing.Point(5, 131)
        Me.label17.Name = "label17"
        Me.label17.Size = New System.Drawing.Size(68, 13)
        Me.label17.TabIndex = 22
        Me.label17.Text = "Minor Range"
        Me.label17.Visible = False
        '
        'label16
        '
        Me.label16.AutoSize = True
        Me.label16.Location = New System.Drawing.Point(5, 110)
        Me.label16.Name = "label16"
        Me.label16.Size = New System.Drawing.Size(68, 13)
        Me.label16.TabIndex = 21
        Me.label16.Text = "Major Range"
        '
        'label15
        '
        Me.label15.AutoSize = True
        Me.label15.Location = New System.Drawing.Point(5, 88)
        Me.label15.Name = "label15"
        Me.label15.Size = New System.Drawing.Size(42, 13)
        Me.label15.TabIndex = 20
        Me.label15.Text = "Nugget"
        '
        'label14
        '
        Me.label14.AutoSize = True
        Me.label14.Location = New System.Drawing.Point(5, 67)
        Me.label14.Name = "label14"
        Me.label14.Size = New System.Drawing.Size(52, 13)
        Me.label14.TabIndex = 19
        Me.label14.Text = "Partial Sill"
        '
        'uxAzimuth
        '
        Me.uxAzimuth.Enabled = False
        Me.uxAzimuth.Location = New System.Drawing.Point(99, 147)
        Me.uxAzimuth.Name = "uxAzimuth"
        Me.uxAzimuth.Size = New System.Drawing.Size(65, 20)
        Me.uxAzimuth.TabIndex = 18
        Me.uxAzimuth.Tag = "Azimuth"
        Me.uxAzimuth.Text = "0"
        Me.uxAzimuth.Visible = False
        '
        'uxRangeMinor
        '
        Me.uxRangeMinor.Enabled = False
        Me.uxRangeMinor.Location = New System.Drawing.Point(99, 126)
        Me.uxRangeMinor.Name = "uxRangeMinor"
        Me.uxRangeMinor.Size = New System.Drawing.Size(65, 20)
        Me.uxRangeMinor.TabIndex = 17
        Me.uxRangeMinor.Tag = "Minor Range"
        Me.uxRangeMinor.Visible = False
        '
        'uxRangeMajor
        '
        Me.uxRangeMajor.Enabled = False
        Me.uxRangeMajor.Location = New System.Drawing.Point(99, 106)
        Me.uxRangeMajor.Name = "uxRangeMajor"
        Me.uxRangeMajor.Size = New System.Drawing.Size(65, 20)
        Me.uxRangeMajor.TabIndex = 16
        Me.uxRangeMajor.Tag = "Major Range"
        '
        'uxPartialSill
        '
        Me.uxPartialSill.Enabled = False
        Me.uxPartialSill.Location = New System.Drawing.Point(99, 64)
        Me.uxPartialSill.Name = "uxPartialSill"
        Me.uxPartialSill.Size = New System.Drawing.Size(65, 20)
        Me.uxPartialSill.TabIndex = 15
        Me.uxPartialSill.Tag = "Partial Sill"
        '
        'uxNugget
        '
        Me.uxNugget.Enabled = False
        Me.uxNugget.Location = New System.Drawing.Point(99, 85)
        Me.uxNugget.Name = "uxNugget"
        Me.uxNugget.Size = New System.Drawing.Size(65, 20)
        Me.uxNugget.TabIndex = 14
        Me.uxNugget.Tag = "Nugget"
        '
        'uxRecalculate
        '
        Me.uxRecalculate.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.25!)
        Me.uxRecalculate.Location = New System.Drawing.Point(99, 169)
        Me.uxRecalculate.Name = "uxRecalculate"
        Me.uxRecalculate.Size = New System.Drawing.Size(53, 21)
        Me.uxRecalculate.TabIndex = 27
        Me.uxRecalculate.Text = "Calculate "
        Me.uxRecalculate.UseVisualStyleBackColor = True
        AddHandler Me.uxRecalculate.Click, AddressOf Me.uxRecalculate_Click
        '
        'uxCalSill
        '
        Me.uxCalSill.AutoSize = True
        Me.uxCalSill.Checked = True
        Me.uxCalSill.CheckState = System.Windows.Forms.CheckState.Checked
        Me.uxCalSill.Location = New System.Drawing.Point(170, 66)
        Me.uxCalSill.Name = "uxCalSill"
        Me.uxCalSill.Size = New System.Drawing.Size(15, 14)
        Me.uxCalSill.TabIndex = 28
        Me.uxCalSill.UseVisualStyleBackColor = True
        AddHandler Me.uxCalSill.CheckedChanged, AddressOf Me.uxCalSill_CheckedChanged
        '
        'uxCalNugget
        '
        Me.uxCalNugget.AutoSize = True
        Me.uxCalNugget.Checked = True
        Me.uxCalNugget.CheckState = System.Windows.Forms.CheckState.Checked
        Me.uxCalNugget.Location = New System.Drawing.Point(170, 87)
        Me.uxCalNugget.Name = "uxCalNugget"
        Me.uxCalNugget.Size = New System.Drawing.Size(15, 14)
        Me.uxCalNugget.TabIndex = 29
        Me.uxCalNugget.UseVisualStyleBackColor = True
        AddHandler Me.uxCalNugget.CheckedChanged, AddressOf Me.uxCalNugget_CheckedChanged
        '
        'uxCalMajorRange
        '
        Me.uxCalMajorRange.AutoSize = True
        Me.uxCalMajorRange.Checked = True
        Me.uxCalMajorRange.CheckState = System.Windows.Forms.CheckState.Checked
        Me.uxCalMajorRange.Location = New System.Drawing.Point(170, 107)
        Me.uxCalMajorRange.Name = "uxCalMajorRange"
        Me.uxCalMajorRange.Size = New System.Drawing.Size(15, 14)
        Me.uxCalMajorRange.TabIndex = 30
        Me.uxCalMajorRange.UseVisualStyleBackColor = True
        AddHandler Me.uxCalMajorRange.CheckedChanged, AddressOf Me.uxCalMajorRange_CheckedChanged_1
        '
        'uxCalMinorRange
        '
        Me.uxCalMinorRange.AutoSize = True
        Me.uxCalMinorRange.Location = New System.Drawing.Point(170, 129)
        Me.uxCalMinorRange.Name = "uxCalMinorRange"
        Me.uxCalMinorRange.Size = New System.Drawing.Size(15, 14)
        Me.uxCalMinorRange.TabIndex = 31
        Me.uxCalMinorRange.UseVisualStyleBackColor = True
        Me.uxCalMinorRange.Visible = False
        AddHandler Me.uxCalMinorRange.CheckedChanged, AddressOf Me.uxCalMinorRange_CheckedChanged
        '
        'uxCalAzimuth
        '
        Me.uxCalAzimuth.AutoSize = True
        Me.uxCalAzimuth.Location = New System.Drawing.Point(170, 150)
        Me.uxCalAzimuth.Name = "uxCalAzimuth"
        Me.uxCalAzimuth.Size = New System.Drawing.Size(15, 14)
        Me.uxCalAzimuth.TabIndex = 32
        Me.uxCalAzimuth.UseVisualStyleBackColor = True
        Me.uxCalAzimuth.Visible = False
        AddHandler Me.uxCalAzimuth.CheckedChanged, AddressOf Me.uxCalAzimuth_CheckedChanged
        '
        'uxApply
        '
        Me.uxApply.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.25!)
        Me.uxApply.Location = New System.Drawing.Point(158, 169)
        Me.uxApply.Name = "uxApply"
        Me.uxApply.Size = New System.Drawing.Size(41, 21)
        Me.uxApply.TabIndex = 33
        Me.uxApply.Text = "Apply"
        Me.uxApply.UseVisualStyleBackColor = True
        AddHandler Me.uxApply.Click, AddressOf Me.uxApply_Click
        '
        'TheoreticalModelControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.uxApply)
        Me.Controls.Add(Me.uxCalAzimuth)
        Me.Controls.Add(Me.uxCalMinorRange)
        Me.Controls.Add(Me.uxCalMajorRange)
        Me.Controls.Add(Me.uxCalNugget)
        Me.Controls.Add(Me.uxCalSill)
        Me.Controls.Add(Me.uxRecalculate)
        Me.Controls.Add(Me.uxAnositopy)
        Me.Controls.Add(Me.label19)
        Me.Controls.Add(Me.uxModels)
        Me.Controls.Add(Me.label18)
        Me.Controls.Add(Me.label17)
        Me.Controls.Add(Me.label16)
        Me.Controls.Add(Me.label15)
        Me.Controls.Add(Me.label14)
        Me.Controls.Add(Me.uxAzimuth)
        Me.Controls.Add(Me.uxRangeMinor)
        Me.Controls.Add(Me.uxRangeMajor)
        Me.Controls.Add(Me.uxPartialSill)
        Me.Controls.Add(Me.uxNugget)
        Me.Name = "TheoreticalModelControl"
        Me.Size = New System.Drawing.Size(209, 193)
        AddHandler Me.Load, AddressOf Me.TheoreticalModelControl_Load
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private uxAnositopy As System.Windows.Forms.CheckBox
    Private label19 As System.Windows.Forms.Label
    Private uxModels As System.Windows.Forms.ListBox
    Private label18 As System.Windows.Forms.Label
    Private label17 As System.Windows.Forms.Label
    Private label16 As System.Windows.Forms.Label
    Private label15 As System.Windows.Forms.Label
    Private label14 As System.Windows.Forms.Label
    Private uxAzimuth As System.Windows.Forms.TextBox
    Private uxRangeMinor As System.Windows.Forms.TextBox
    Private uxRangeMajor As System.Windows.Forms.TextBox
    Private uxPartialSill As System.Windows.Forms.TextBox
    Private uxNugget As System.Windows.Forms.TextBox
    Private uxRecalculate As System.Windows.Forms.Button
    Private uxCalSill As System.Windows.Forms.CheckBox
    Private uxCalNugget As System.Windows.Forms.CheckBox
    Private uxCalMajorRange As System.Windows.Forms.CheckBox
    Private uxCalMinorRange As System.Windows.Forms.CheckBox
    Private uxCalAzimuth As System.Windows.Forms.CheckBox
    Private uxApply As System.Windows.Forms.Button

End Class
End Namespace
