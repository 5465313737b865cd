<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogSpatialAttribTrans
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
        Me.cboDest = New System.Windows.Forms.ComboBox()
        Me.cboSource = New System.Windows.Forms.ComboBox()
        Me.lstFieldNames = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnRun = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cboDest
        '
        Me.cboDest.FormattingEnabled = True
        Me.cboDest.Location = New System.Drawing.Point(178, 47)
        Me.cboDest.Name = "cboDest"
        Me.cboDest.Size = New System.Drawing.Size(257, 21)
        Me.cboDest.TabIndex = 0
        '
        'cboSource
        '
        Me.cboSource.FormattingEnabled = True
        Me.cboSource.Location = New System.Drawing.Point(178, 110)
        Me.cboSource.Name = "cboSource"
        Me.cboSource.Size = New System.Drawing.Size(257, 21)
        Me.cboSource.TabIndex = 1
        '
        'lstFieldNames
        '
        Me.lstFieldNames.FormattingEnabled = True
        Me.lstFieldNames.Location = New System.Drawing.Point(222, 160)
        Me.lstFieldNames.Name = "lstFieldNames"
        Me.lstFieldNames.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstFieldNames.Size = New System.Drawing.Size(213, 186)
        Me.lstFieldNames.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(25, 51)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(142, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Destination Layer for Update"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(25, 118)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(111, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Source Layer for Data"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(25, 168)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(105, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Attributes to Transfer"
        '
        'btnRun
        '
        Me.btnRun.Location = New System.Drawing.Point(222, 374)
        Me.btnRun.Name = "btnRun"
        Me.btnRun.Size = New System.Drawing.Size(124, 40)
        Me.btnRun.TabIndex = 6
        Me.btnRun.Text = "Run"
        Me.btnRun.UseVisualStyleBackColor = True
        '
        'frmSpatialAttribTrans
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(539, 426)
        Me.Controls.Add(Me.btnRun)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lstFieldNames)
        Me.Controls.Add(Me.cboSource)
        Me.Controls.Add(Me.cboDest)
        Me.Name = "frmSpatialAttribTrans"
        Me.Text = "Transfer Spatial Attributes"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboDest As System.Windows.Forms.ComboBox
    Friend WithEvents cboSource As System.Windows.Forms.ComboBox
    Friend WithEvents lstFieldNames As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnRun As System.Windows.Forms.Button
End Class
