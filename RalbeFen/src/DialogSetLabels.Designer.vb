<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class DialogSetLabels
    Inherits System.Windows.Forms.Form

    'Form Overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents cmbLabelHeight As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblExample As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbDBFields As System.Windows.Forms.ComboBox
    Friend WithEvents btnSelectColor As System.Windows.Forms.Button
    Friend WithEvents chkLabelVis As System.Windows.Forms.CheckBox
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxLabelPrecision As System.Windows.Forms.ComboBox
    Friend WithEvents btnSelFont As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkLabelVis = New System.Windows.Forms.CheckBox()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.cmbLabelHeight = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblExample = New System.Windows.Forms.Label()
        Me.btnSelFont = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbDBFields = New System.Windows.Forms.ComboBox()
        Me.btnSelectColor = New System.Windows.Forms.Button()
        Me.FontDialog1 = New System.Windows.Forms.FontDialog()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBoxLabelPrecision = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'chkLabelVis
        '
        Me.chkLabelVis.Location = New System.Drawing.Point(32, 12)
        Me.chkLabelVis.Name = "chkLabelVis"
        Me.chkLabelVis.Size = New System.Drawing.Size(96, 16)
        Me.chkLabelVis.TabIndex = 0
        Me.chkLabelVis.Text = "Labels Visible"
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(32, 313)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(100, 24)
        Me.btnApply.TabIndex = 2
        Me.btnApply.Text = "Apply"
        '
        'cmbLabelHeight
        '
        Me.cmbLabelHeight.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "10", "30", "50", "100", "200", "300", "500", "750", "1000", "1250", "1500", "1750", "2000", "2250", "2500", "2750", "3000", "3500", "4000", "4500", "5000", "7500", "10000", "15000", "20000"})
        Me.cmbLabelHeight.Location = New System.Drawing.Point(8, 141)
        Me.cmbLabelHeight.Name = "cmbLabelHeight"
        Me.cmbLabelHeight.Size = New System.Drawing.Size(144, 21)
        Me.cmbLabelHeight.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 125)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(140, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Label Height (Feet)"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(4, 237)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(156, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Example Label"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblExample
        '
        Me.lblExample.BackColor = System.Drawing.Color.White
        Me.lblExample.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExample.Location = New System.Drawing.Point(0, 253)
        Me.lblExample.Name = "lblExample"
        Me.lblExample.Size = New System.Drawing.Size(160, 44)
        Me.lblExample.TabIndex = 6
        Me.lblExample.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSelFont
        '
        Me.btnSelFont.Location = New System.Drawing.Point(32, 177)
        Me.btnSelFont.Name = "btnSelFont"
        Me.btnSelFont.Size = New System.Drawing.Size(96, 20)
        Me.btnSelFont.TabIndex = 7
        Me.btnSelFont.Text = "Select Font"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(144, 16)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Source Database Column"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbDBFields
        '
        Me.cmbDBFields.Location = New System.Drawing.Point(8, 52)
        Me.cmbDBFields.Name = "cmbDBFields"
        Me.cmbDBFields.Size = New System.Drawing.Size(144, 21)
        Me.cmbDBFields.TabIndex = 9
        '
        'btnSelectColor
        '
        Me.btnSelectColor.Location = New System.Drawing.Point(32, 205)
        Me.btnSelectColor.Name = "btnSelectColor"
        Me.btnSelectColor.Size = New System.Drawing.Size(96, 20)
        Me.btnSelectColor.TabIndex = 10
        Me.btnSelectColor.Text = "Select Color"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 90)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(91, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Decimal Precision"
        '
        'ComboBoxLabelPrecision
        '
        Me.ComboBoxLabelPrecision.FormattingEnabled = True
        Me.ComboBoxLabelPrecision.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5"})
        Me.ComboBoxLabelPrecision.Location = New System.Drawing.Point(102, 87)
        Me.ComboBoxLabelPrecision.Name = "ComboBoxLabelPrecision"
        Me.ComboBoxLabelPrecision.Size = New System.Drawing.Size(50, 21)
        Me.ComboBoxLabelPrecision.TabIndex = 12
        '
        'DialogSetLabels
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(160, 358)
        Me.Controls.Add(Me.ComboBoxLabelPrecision)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnSelectColor)
        Me.Controls.Add(Me.cmbDBFields)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnSelFont)
        Me.Controls.Add(Me.lblExample)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbLabelHeight)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.chkLabelVis)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogSetLabels"
        Me.Text = "Labels"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
