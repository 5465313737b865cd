Namespace GeoStatisticalTool.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SearchNeighborhoodControl
    Inherits System.Windows.Forms.UserControl

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer = Nothing

    Private Sub InitializeComponent()
        Me.label1 = New System.Windows.Forms.Label()
        Me.label2 = New System.Windows.Forms.Label()
        Me.label3 = New System.Windows.Forms.Label()
        Me.label4 = New System.Windows.Forms.Label()
        Me.label5 = New System.Windows.Forms.Label()
        Me.label6 = New System.Windows.Forms.Label()
        Me.uxAzimuth = New System.Windows.Forms.TextBox()
        Me.uxMajor = New System.Windows.Forms.TextBox()
        Me.uxMinor = New System.Windows.Forms.TextBox()
        Me.uxMaxN = New System.Windows.Forms.NumericUpDown()
        Me.uxMinN = New System.Windows.Forms.NumericUpDown()
        Me.uxType = New System.Windows.Forms.ComboBox()
        Me.uxApply = New System.Windows.Forms.Button()
        CType(Me.uxMaxN, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uxMinN, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(3, 6)
        Me.label1.Name = "label1"
        Me.label1.Text = "Type"
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(3, 32)
        Me.label2.Name = "label2"
        Me.label2.Text = "Max neighbours"
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(3, 58)
        Me.label3.Name = "label3"
        Me.label3.Text = "Min neighbours"
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(3, 84)
        Me.label4.Name = "label4"
        Me.label4.Text = "Major radius"
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Location = New System.Drawing.Point(3, 110)
        Me.label5.Name = "label5"
        Me.label5.Text = "Minor radius"
        '
        'label6
        '
        Me.label6.AutoSize = True
        Me.label6.Location = New System.Drawing.Point(3, 136)
        Me.label6.Name = "label6"
        Me.label6.Text = "Azimuth"
        '
        'uxType
        '
        Me.uxType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.uxType.Location = New System.Drawing.Point(100, 3)
        Me.uxType.Name = "uxType"
        Me.uxType.Size = New System.Drawing.Size(100, 21)
        '
        'uxMaxN
        '
        Me.uxMaxN.Location = New System.Drawing.Point(100, 29)
        Me.uxMaxN.Name = "uxMaxN"
        Me.uxMaxN.Size = New System.Drawing.Size(100, 20)
        '
        'uxMinN
        '
        Me.uxMinN.Location = New System.Drawing.Point(100, 55)
        Me.uxMinN.Name = "uxMinN"
        Me.uxMinN.Size = New System.Drawing.Size(100, 20)
        '
        'uxMajor
        '
        Me.uxMajor.Location = New System.Drawing.Point(100, 81)
        Me.uxMajor.Name = "uxMajor"
        Me.uxMajor.Size = New System.Drawing.Size(100, 20)
        '
        'uxMinor
        '
        Me.uxMinor.Location = New System.Drawing.Point(100, 107)
        Me.uxMinor.Name = "uxMinor"
        Me.uxMinor.Size = New System.Drawing.Size(100, 20)
        '
        'uxAzimuth
        '
        Me.uxAzimuth.Location = New System.Drawing.Point(100, 133)
        Me.uxAzimuth.Name = "uxAzimuth"
        Me.uxAzimuth.Size = New System.Drawing.Size(100, 20)
        '
        'uxApply
        '
        Me.uxApply.Enabled = False
        Me.uxApply.Location = New System.Drawing.Point(100, 159)
        Me.uxApply.Name = "uxApply"
        Me.uxApply.Size = New System.Drawing.Size(100, 23)
        Me.uxApply.Text = "Apply"
        '
        'SearchNeighborhoodControl
        '
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.label5)
        Me.Controls.Add(Me.label6)
        Me.Controls.Add(Me.uxType)
        Me.Controls.Add(Me.uxMaxN)
        Me.Controls.Add(Me.uxMinN)
        Me.Controls.Add(Me.uxMajor)
        Me.Controls.Add(Me.uxMinor)
        Me.Controls.Add(Me.uxAzimuth)
        Me.Controls.Add(Me.uxApply)
        Me.Name = "SearchNeighborhoodControl"
        Me.Size = New System.Drawing.Size(210, 190)
        CType(Me.uxMaxN, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uxMinN, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Private label1 As System.Windows.Forms.Label
    Private label2 As System.Windows.Forms.Label
    Private label3 As System.Windows.Forms.Label
    Private label4 As System.Windows.Forms.Label
    Private label5 As System.Windows.Forms.Label
    Private label6 As System.Windows.Forms.Label
    Private WithEvents uxAzimuth As System.Windows.Forms.TextBox
    Private WithEvents uxMajor As System.Windows.Forms.TextBox
    Private WithEvents uxMinor As System.Windows.Forms.TextBox
    Private WithEvents uxMaxN As System.Windows.Forms.NumericUpDown
    Private WithEvents uxMinN As System.Windows.Forms.NumericUpDown
    Private WithEvents uxType As System.Windows.Forms.ComboBox
    Private WithEvents uxApply As System.Windows.Forms.Button
End Class
End Namespace
