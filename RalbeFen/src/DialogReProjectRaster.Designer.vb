<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogReProjectRaster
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.LabelFile = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.nudZone = New System.Windows.Forms.NumericUpDown
        Me.radWGS84 = New System.Windows.Forms.RadioButton
        Me.radNAD83 = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtResolution = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtOutFileName = New System.Windows.Forms.TextBox
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(246, 165)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 9
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'LabelFile
        '
        Me.LabelFile.Location = New System.Drawing.Point(12, 9)
        Me.LabelFile.Name = "LabelFile"
        Me.LabelFile.Size = New System.Drawing.Size(380, 30)
        Me.LabelFile.TabIndex = 0
        Me.LabelFile.Text = "The Raster is not in the Map's UTM Projection. Re-Project it to:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 47)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "UTM Zone"
        '
        'nudZone
        '
        Me.nudZone.Location = New System.Drawing.Point(130, 45)
        Me.nudZone.Name = "nudZone"
        Me.nudZone.Size = New System.Drawing.Size(60, 20)
        Me.nudZone.TabIndex = 2
        Me.nudZone.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudZone.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.nudZone.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'radWGS84
        '
        Me.radWGS84.Location = New System.Drawing.Point(210, 45)
        Me.radWGS84.Name = "radWGS84"
        Me.radWGS84.Size = New System.Drawing.Size(80, 17)
        Me.radWGS84.TabIndex = 3
        Me.radWGS84.Text = "WGS 84"
        Me.radWGS84.Checked = True
        '
        'radNAD83
        '
        Me.radNAD83.Location = New System.Drawing.Point(300, 45)
        Me.radNAD83.Name = "radNAD83"
        Me.radNAD83.Size = New System.Drawing.Size(80, 17)
        Me.radNAD83.TabIndex = 4
        Me.radNAD83.Text = "NAD 83"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 77)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Cell Size (0 keeps it)"
        '
        'txtResolution
        '
        Me.txtResolution.Location = New System.Drawing.Point(130, 74)
        Me.txtResolution.Name = "txtResolution"
        Me.txtResolution.Size = New System.Drawing.Size(60, 20)
        Me.txtResolution.TabIndex = 6
        Me.txtResolution.Text = "0"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 107)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Output File"
        '
        'txtOutFileName
        '
        Me.txtOutFileName.Location = New System.Drawing.Point(130, 104)
        Me.txtOutFileName.Name = "txtOutFileName"
        Me.txtOutFileName.Size = New System.Drawing.Size(262, 20)
        Me.txtOutFileName.TabIndex = 8
        '
        'DialogReProjectRaster
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(404, 206)
        Me.Controls.Add(Me.txtOutFileName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtResolution)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.radNAD83)
        Me.Controls.Add(Me.radWGS84)
        Me.Controls.Add(Me.nudZone)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LabelFile)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogReProjectRaster"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Re-Project Raster"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents LabelFile As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents nudZone As System.Windows.Forms.NumericUpDown
    Friend WithEvents radWGS84 As System.Windows.Forms.RadioButton
    Friend WithEvents radNAD83 As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtResolution As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtOutFileName As System.Windows.Forms.TextBox

End Class
