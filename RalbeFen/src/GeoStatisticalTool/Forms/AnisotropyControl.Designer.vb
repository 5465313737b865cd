Namespace GeoStatisticalTool.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AnisotropyControl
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
        Me.uxAzimuth = New System.Windows.Forms.TextBox()
        Me.uxTolerance = New System.Windows.Forms.TextBox()
        Me.uxApply = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(3, 6)
        Me.label1.Name = "label1"
        Me.label1.Text = "Direction"
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(3, 32)
        Me.label2.Name = "label2"
        Me.label2.Text = "Tolerance"
        '
        'uxAzimuth
        '
        Me.uxAzimuth.Location = New System.Drawing.Point(80, 3)
        Me.uxAzimuth.Name = "uxAzimuth"
        Me.uxAzimuth.Size = New System.Drawing.Size(70, 20)
        '
        'uxTolerance
        '
        Me.uxTolerance.Location = New System.Drawing.Point(80, 29)
        Me.uxTolerance.Name = "uxTolerance"
        Me.uxTolerance.Size = New System.Drawing.Size(70, 20)
        '
        'uxApply
        '
        Me.uxApply.Location = New System.Drawing.Point(80, 55)
        Me.uxApply.Name = "uxApply"
        Me.uxApply.Size = New System.Drawing.Size(70, 23)
        Me.uxApply.Text = "Apply"
        '
        'AnisotropyControl
        '
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.uxAzimuth)
        Me.Controls.Add(Me.uxTolerance)
        Me.Controls.Add(Me.uxApply)
        Me.Name = "AnisotropyControl"
        Me.Size = New System.Drawing.Size(160, 85)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Private label1 As System.Windows.Forms.Label
    Private label2 As System.Windows.Forms.Label
    Private uxAzimuth As System.Windows.Forms.TextBox
    Private uxTolerance As System.Windows.Forms.TextBox
    Private WithEvents uxApply As System.Windows.Forms.Button
End Class
End Namespace
