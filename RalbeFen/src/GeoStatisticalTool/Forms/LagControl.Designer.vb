Namespace GeoStatisticalTool.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LagControl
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
        Me.uxNumberOfLags = New System.Windows.Forms.TextBox()
        Me.uxLagSize = New System.Windows.Forms.TextBox()
        Me.uxTolerance = New System.Windows.Forms.TextBox()
        Me.uxUpdateLag = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(3, 6)
        Me.label1.Name = "label1"
        Me.label1.Text = "Number of lags"
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(3, 32)
        Me.label2.Name = "label2"
        Me.label2.Text = "Lag size"
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(3, 58)
        Me.label3.Name = "label3"
        Me.label3.Text = "Tolerance"
        '
        'uxNumberOfLags
        '
        Me.uxNumberOfLags.Location = New System.Drawing.Point(100, 3)
        Me.uxNumberOfLags.Name = "uxNumberOfLags"
        Me.uxNumberOfLags.Size = New System.Drawing.Size(80, 20)
        '
        'uxLagSize
        '
        Me.uxLagSize.Location = New System.Drawing.Point(100, 29)
        Me.uxLagSize.Name = "uxLagSize"
        Me.uxLagSize.Size = New System.Drawing.Size(80, 20)
        '
        'uxTolerance
        '
        Me.uxTolerance.Location = New System.Drawing.Point(100, 55)
        Me.uxTolerance.Name = "uxTolerance"
        Me.uxTolerance.Size = New System.Drawing.Size(80, 20)
        '
        'uxUpdateLag
        '
        Me.uxUpdateLag.Enabled = False
        Me.uxUpdateLag.Location = New System.Drawing.Point(100, 81)
        Me.uxUpdateLag.Name = "uxUpdateLag"
        Me.uxUpdateLag.Size = New System.Drawing.Size(80, 23)
        Me.uxUpdateLag.Text = "Update"
        '
        'LagControl
        '
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.uxNumberOfLags)
        Me.Controls.Add(Me.uxLagSize)
        Me.Controls.Add(Me.uxTolerance)
        Me.Controls.Add(Me.uxUpdateLag)
        Me.Name = "LagControl"
        Me.Size = New System.Drawing.Size(190, 110)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Private label1 As System.Windows.Forms.Label
    Private label2 As System.Windows.Forms.Label
    Private label3 As System.Windows.Forms.Label
    Private uxNumberOfLags As System.Windows.Forms.TextBox
    Private uxLagSize As System.Windows.Forms.TextBox
    Private uxTolerance As System.Windows.Forms.TextBox
    Private WithEvents uxUpdateLag As System.Windows.Forms.Button
End Class
End Namespace
