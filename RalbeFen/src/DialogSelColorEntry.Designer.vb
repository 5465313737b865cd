Partial Class DialogSelColorEntry
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lblColor As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents txtMinRangeVal As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxRangeVal As System.Windows.Forms.TextBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblColor = New System.Windows.Forms.Label
        Me.txtMinRangeVal = New System.Windows.Forms.TextBox
        Me.txtMaxRangeVal = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnApply = New System.Windows.Forms.Button
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.SuspendLayout()
        '
        'lblColor
        '
        Me.lblColor.BackColor = System.Drawing.Color.Red
        Me.lblColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblColor.Location = New System.Drawing.Point(164, 16)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(36, 32)
        Me.lblColor.TabIndex = 0
        '
        'txtMinRangeVal
        '
        Me.txtMinRangeVal.Location = New System.Drawing.Point(108, 8)
        Me.txtMinRangeVal.Name = "txtMinRangeVal"
        Me.txtMinRangeVal.Size = New System.Drawing.Size(40, 20)
        Me.txtMinRangeVal.TabIndex = 1
        Me.txtMinRangeVal.Text = ""
        '
        'txtMaxRangeVal
        '
        Me.txtMaxRangeVal.Location = New System.Drawing.Point(108, 36)
        Me.txtMaxRangeVal.Name = "txtMaxRangeVal"
        Me.txtMaxRangeVal.Size = New System.Drawing.Size(40, 20)
        Me.txtMaxRangeVal.TabIndex = 2
        Me.txtMaxRangeVal.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Min Range Value"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Max Range Val"
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(60, 68)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(92, 20)
        Me.btnApply.TabIndex = 5
        Me.btnApply.Text = "Apply"
        '
        'frmSelColorEntry
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(210, 96)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtMaxRangeVal)
        Me.Controls.Add(Me.txtMinRangeVal)
        Me.Controls.Add(Me.lblColor)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelColorEntry"
        Me.Text = "Set Range"
        Me.ResumeLayout(False)

    End Sub

End Class
