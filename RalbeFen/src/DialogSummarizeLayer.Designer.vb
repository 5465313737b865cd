<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogSummarizeLayer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogSummarizeLayer))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBoxSrcLayer = New System.Windows.Forms.TextBox
        Me.ComboBoxDrawings = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.RadioButtonDrawing = New System.Windows.Forms.RadioButton
        Me.RadioButtonRaster = New System.Windows.Forms.RadioButton
        Me.ComboBoxDBFields = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.LabelProgress = New System.Windows.Forms.Label
        Me.PanelDrawing = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.CheckBoxCount = New System.Windows.Forms.CheckBox
        Me.CheckBoxMean = New System.Windows.Forms.CheckBox
        Me.CheckBoxMax = New System.Windows.Forms.CheckBox
        Me.CheckBoxMin = New System.Windows.Forms.CheckBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.TextBoxPrefix = New System.Windows.Forms.TextBox
        Me.PanelRaster = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.ComboBoxRasters = New System.Windows.Forms.ComboBox
        Me.TableLayoutPanel1.SuspendLayout()
        Me.PanelDrawing.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.PanelRaster.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(542, 520)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(298, 78)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(12, 10)
        Me.OK_Button.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(124, 57)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "Run"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(161, 10)
        Me.Cancel_Button.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(124, 57)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(286, 105)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(236, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Polygon Source Layer for Areas:"
        '
        'TextBoxSrcLayer
        '
        Me.TextBoxSrcLayer.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxSrcLayer.Location = New System.Drawing.Point(87, 130)
        Me.TextBoxSrcLayer.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TextBoxSrcLayer.Name = "TextBoxSrcLayer"
        Me.TextBoxSrcLayer.Size = New System.Drawing.Size(540, 30)
        Me.TextBoxSrcLayer.TabIndex = 2
        '
        'ComboBoxDrawings
        '
        Me.ComboBoxDrawings.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxDrawings.FormattingEnabled = True
        Me.ComboBoxDrawings.Location = New System.Drawing.Point(311, 30)
        Me.ComboBoxDrawings.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ComboBoxDrawings.Name = "ComboBoxDrawings"
        Me.ComboBoxDrawings.Size = New System.Drawing.Size(472, 33)
        Me.ComboBoxDrawings.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 33)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(269, 20)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Drawing Layer of Data to Summarize"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(25, 9)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(843, 81)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = resources.GetString("Label4.Text")
        '
        'RadioButtonDrawing
        '
        Me.RadioButtonDrawing.AutoSize = True
        Me.RadioButtonDrawing.Checked = True
        Me.RadioButtonDrawing.Location = New System.Drawing.Point(34, 21)
        Me.RadioButtonDrawing.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.RadioButtonDrawing.Name = "RadioButtonDrawing"
        Me.RadioButtonDrawing.Size = New System.Drawing.Size(125, 24)
        Me.RadioButtonDrawing.TabIndex = 8
        Me.RadioButtonDrawing.TabStop = True
        Me.RadioButtonDrawing.Text = "Use Drawing"
        Me.RadioButtonDrawing.UseVisualStyleBackColor = True
        '
        'RadioButtonRaster
        '
        Me.RadioButtonRaster.AutoSize = True
        Me.RadioButtonRaster.Location = New System.Drawing.Point(34, 55)
        Me.RadioButtonRaster.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.RadioButtonRaster.Name = "RadioButtonRaster"
        Me.RadioButtonRaster.Size = New System.Drawing.Size(115, 24)
        Me.RadioButtonRaster.TabIndex = 9
        Me.RadioButtonRaster.TabStop = True
        Me.RadioButtonRaster.Text = "Use Raster"
        Me.RadioButtonRaster.UseVisualStyleBackColor = True
        '
        'ComboBoxDBFields
        '
        Me.ComboBoxDBFields.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxDBFields.FormattingEnabled = True
        Me.ComboBoxDBFields.Location = New System.Drawing.Point(495, 73)
        Me.ComboBoxDBFields.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ComboBoxDBFields.Name = "ComboBoxDBFields"
        Me.ComboBoxDBFields.Size = New System.Drawing.Size(288, 33)
        Me.ComboBoxDBFields.TabIndex = 10
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(20, 76)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(239, 20)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Database Column to Summarize"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(32, 562)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(482, 35)
        Me.ProgressBar1.TabIndex = 12
        '
        'LabelProgress
        '
        Me.LabelProgress.Location = New System.Drawing.Point(32, 529)
        Me.LabelProgress.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelProgress.Name = "LabelProgress"
        Me.LabelProgress.Size = New System.Drawing.Size(481, 28)
        Me.LabelProgress.TabIndex = 13
        Me.LabelProgress.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelDrawing
        '
        Me.PanelDrawing.Controls.Add(Me.Label5)
        Me.PanelDrawing.Controls.Add(Me.ComboBoxDBFields)
        Me.PanelDrawing.Controls.Add(Me.Label2)
        Me.PanelDrawing.Controls.Add(Me.ComboBoxDrawings)
        Me.PanelDrawing.Location = New System.Drawing.Point(32, 168)
        Me.PanelDrawing.Name = "PanelDrawing"
        Me.PanelDrawing.Size = New System.Drawing.Size(808, 121)
        Me.PanelDrawing.TabIndex = 14
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.RadioButtonRaster)
        Me.Panel1.Controls.Add(Me.RadioButtonDrawing)
        Me.Panel1.Location = New System.Drawing.Point(656, 62)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(184, 98)
        Me.Panel1.TabIndex = 16
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBoxCount)
        Me.GroupBox1.Controls.Add(Me.CheckBoxMean)
        Me.GroupBox1.Controls.Add(Me.CheckBoxMax)
        Me.GroupBox1.Controls.Add(Me.CheckBoxMin)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.TextBoxPrefix)
        Me.GroupBox1.Location = New System.Drawing.Point(30, 392)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(808, 105)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Desired Output"
        '
        'CheckBoxCount
        '
        Me.CheckBoxCount.AutoSize = True
        Me.CheckBoxCount.Location = New System.Drawing.Point(628, 62)
        Me.CheckBoxCount.Name = "CheckBoxCount"
        Me.CheckBoxCount.Size = New System.Drawing.Size(136, 24)
        Me.CheckBoxCount.TabIndex = 5
        Me.CheckBoxCount.Text = "Sample Count"
        Me.CheckBoxCount.UseVisualStyleBackColor = True
        '
        'CheckBoxMean
        '
        Me.CheckBoxMean.AutoSize = True
        Me.CheckBoxMean.Location = New System.Drawing.Point(628, 25)
        Me.CheckBoxMean.Name = "CheckBoxMean"
        Me.CheckBoxMean.Size = New System.Drawing.Size(120, 24)
        Me.CheckBoxMean.TabIndex = 4
        Me.CheckBoxMean.Text = "Mean Value"
        Me.CheckBoxMean.UseVisualStyleBackColor = True
        '
        'CheckBoxMax
        '
        Me.CheckBoxMax.AutoSize = True
        Me.CheckBoxMax.Location = New System.Drawing.Point(446, 62)
        Me.CheckBoxMax.Name = "CheckBoxMax"
        Me.CheckBoxMax.Size = New System.Drawing.Size(147, 24)
        Me.CheckBoxMax.TabIndex = 3
        Me.CheckBoxMax.Text = "Maximum Value"
        Me.CheckBoxMax.UseVisualStyleBackColor = True
        '
        'CheckBoxMin
        '
        Me.CheckBoxMin.AutoSize = True
        Me.CheckBoxMin.Location = New System.Drawing.Point(446, 25)
        Me.CheckBoxMin.Name = "CheckBoxMin"
        Me.CheckBoxMin.Size = New System.Drawing.Size(143, 24)
        Me.CheckBoxMin.TabIndex = 2
        Me.CheckBoxMin.Text = "Minimum Value"
        Me.CheckBoxMin.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(46, 33)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(200, 20)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Column Prefix (8 Char Max)"
        '
        'TextBoxPrefix
        '
        Me.TextBoxPrefix.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxPrefix.Location = New System.Drawing.Point(50, 56)
        Me.TextBoxPrefix.Name = "TextBoxPrefix"
        Me.TextBoxPrefix.Size = New System.Drawing.Size(187, 30)
        Me.TextBoxPrefix.TabIndex = 0
        '
        'PanelRaster
        '
        Me.PanelRaster.Controls.Add(Me.Label3)
        Me.PanelRaster.Controls.Add(Me.ComboBoxRasters)
        Me.PanelRaster.Location = New System.Drawing.Point(32, 294)
        Me.PanelRaster.Name = "PanelRaster"
        Me.PanelRaster.Size = New System.Drawing.Size(806, 92)
        Me.PanelRaster.TabIndex = 18
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 30)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(259, 20)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Raster Layer of Data to Summarize"
        '
        'ComboBoxRasters
        '
        Me.ComboBoxRasters.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxRasters.FormattingEnabled = True
        Me.ComboBoxRasters.Location = New System.Drawing.Point(311, 27)
        Me.ComboBoxRasters.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ComboBoxRasters.Name = "ComboBoxRasters"
        Me.ComboBoxRasters.Size = New System.Drawing.Size(472, 33)
        Me.ComboBoxRasters.TabIndex = 5
        '
        'DialogSummarizeLayer
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(881, 612)
        Me.Controls.Add(Me.PanelRaster)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PanelDrawing)
        Me.Controls.Add(Me.LabelProgress)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBoxSrcLayer)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogSummarizeLayer"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Summarize Layer"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.PanelDrawing.ResumeLayout(False)
        Me.PanelDrawing.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.PanelRaster.ResumeLayout(False)
        Me.PanelRaster.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxSrcLayer As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxDrawings As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents RadioButtonDrawing As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonRaster As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBoxDBFields As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents LabelProgress As System.Windows.Forms.Label
    Friend WithEvents PanelDrawing As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxCount As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMean As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMax As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMin As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBoxPrefix As System.Windows.Forms.TextBox
    Friend WithEvents PanelRaster As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxRasters As System.Windows.Forms.ComboBox
End Class
