<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucClientFarmField
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.ToolStripFieldOptions = New System.Windows.Forms.ToolStrip()
        Me.tsbSetActiveBoundary = New System.Windows.Forms.ToolStripButton()
        Me.tsbSetBackgroundImage = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbLoadDefaultView = New System.Windows.Forms.ToolStripButton()
        Me.tsbSaveDefaultView = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbCommitChanges = New System.Windows.Forms.ToolStripButton()
        Me.tsbGetChanges = New System.Windows.Forms.ToolStripButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnNewClient = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmbClient = New System.Windows.Forms.ComboBox()
        Me.btnNewField = New System.Windows.Forms.Button()
        Me.btnNewFarm = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbField = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbFarm = New System.Windows.Forms.ComboBox()
        Me.ToolStripFieldOptions.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripFieldOptions
        '
        Me.ToolStripFieldOptions.BackColor = System.Drawing.Color.Transparent
        Me.ToolStripFieldOptions.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStripFieldOptions.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStripFieldOptions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbSetActiveBoundary, Me.tsbSetBackgroundImage, Me.ToolStripSeparator1, Me.tsbLoadDefaultView, Me.tsbSaveDefaultView, Me.ToolStripSeparator2, Me.tsbCommitChanges, Me.tsbGetChanges})
        Me.ToolStripFieldOptions.Location = New System.Drawing.Point(0, 127)
        Me.ToolStripFieldOptions.Name = "ToolStripFieldOptions"
        Me.ToolStripFieldOptions.Size = New System.Drawing.Size(323, 31)
        Me.ToolStripFieldOptions.TabIndex = 33
        Me.ToolStripFieldOptions.Text = "ToolStrip1"
        '
        'tsbSetActiveBoundary
        '
        Me.tsbSetActiveBoundary.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSetActiveBoundary.Image = My.Resources.Resources.link
        Me.tsbSetActiveBoundary.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSetActiveBoundary.Name = "tsbSetActiveBoundary"
        Me.tsbSetActiveBoundary.Size = New System.Drawing.Size(28, 28)
        Me.tsbSetActiveBoundary.ToolTipText = "Change/Set Active Bounday"
        '
        'tsbSetBackgroundImage
        '
        Me.tsbSetBackgroundImage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSetBackgroundImage.Image = My.Resources.Resources.camera_add
        Me.tsbSetBackgroundImage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSetBackgroundImage.Name = "tsbSetBackgroundImage"
        Me.tsbSetBackgroundImage.Size = New System.Drawing.Size(28, 28)
        Me.tsbSetBackgroundImage.ToolTipText = "Change/Set Background Image"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 31)
        '
        'tsbLoadDefaultView
        '
        Me.tsbLoadDefaultView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbLoadDefaultView.Image = My.Resources.Resources.pictures
        Me.tsbLoadDefaultView.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbLoadDefaultView.Name = "tsbLoadDefaultView"
        Me.tsbLoadDefaultView.Size = New System.Drawing.Size(28, 28)
        Me.tsbLoadDefaultView.ToolTipText = "Load Default Map View"
        '
        'tsbSaveDefaultView
        '
        Me.tsbSaveDefaultView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSaveDefaultView.Image = My.Resources.Resources.SAVE
        Me.tsbSaveDefaultView.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSaveDefaultView.Name = "tsbSaveDefaultView"
        Me.tsbSaveDefaultView.Size = New System.Drawing.Size(28, 28)
        Me.tsbSaveDefaultView.Text = "ToolStripButton4"
        Me.tsbSaveDefaultView.ToolTipText = "Save View as Default"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 31)
        '
        'tsbCommitChanges
        '
        Me.tsbCommitChanges.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCommitChanges.Image = My.Resources.Resources.ARW06UP1
        Me.tsbCommitChanges.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCommitChanges.Name = "tsbCommitChanges"
        Me.tsbCommitChanges.Size = New System.Drawing.Size(28, 28)
        Me.tsbCommitChanges.ToolTipText = "Upload Changes"
        Me.tsbCommitChanges.Visible = False
        '
        'tsbGetChanges
        '
        Me.tsbGetChanges.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbGetChanges.Image = My.Resources.Resources.ARW06DN1
        Me.tsbGetChanges.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbGetChanges.Name = "tsbGetChanges"
        Me.tsbGetChanges.Size = New System.Drawing.Size(28, 28)
        Me.tsbGetChanges.ToolTipText = "Download Changes"
        Me.tsbGetChanges.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.btnNewClient)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.cmbClient)
        Me.GroupBox2.Controls.Add(Me.btnNewField)
        Me.GroupBox2.Controls.Add(Me.btnNewFarm)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.cmbField)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.cmbFarm)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(323, 125)
        Me.GroupBox2.TabIndex = 32
        Me.GroupBox2.TabStop = False
        '
        'btnNewClient
        '
        Me.btnNewClient.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNewClient.Location = New System.Drawing.Point(3, 14)
        Me.btnNewClient.Name = "btnNewClient"
        Me.btnNewClient.Size = New System.Drawing.Size(49, 28)
        Me.btnNewClient.TabIndex = 10
        Me.btnNewClient.Text = "New"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(58, 20)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(52, 20)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Grower"
        '
        'cmbClient
        '
        Me.cmbClient.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbClient.Location = New System.Drawing.Point(116, 14)
        Me.cmbClient.Name = "cmbClient"
        Me.cmbClient.Size = New System.Drawing.Size(195, 26)
        Me.cmbClient.Sorted = True
        Me.cmbClient.TabIndex = 8
        '
        'btnNewField
        '
        Me.btnNewField.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNewField.Location = New System.Drawing.Point(3, 87)
        Me.btnNewField.Name = "btnNewField"
        Me.btnNewField.Size = New System.Drawing.Size(47, 26)
        Me.btnNewField.TabIndex = 7
        Me.btnNewField.Text = "New"
        '
        'btnNewFarm
        '
        Me.btnNewFarm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNewFarm.Location = New System.Drawing.Point(3, 50)
        Me.btnNewFarm.Name = "btnNewFarm"
        Me.btnNewFarm.Size = New System.Drawing.Size(47, 26)
        Me.btnNewFarm.TabIndex = 6
        Me.btnNewFarm.Text = "New"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(58, 92)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(42, 16)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Field"
        '
        'cmbField
        '
        Me.cmbField.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbField.Location = New System.Drawing.Point(116, 86)
        Me.cmbField.Name = "cmbField"
        Me.cmbField.Size = New System.Drawing.Size(195, 26)
        Me.cmbField.Sorted = True
        Me.cmbField.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(58, 54)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 16)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Farm"
        '
        'cmbFarm
        '
        Me.cmbFarm.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFarm.Location = New System.Drawing.Point(116, 52)
        Me.cmbFarm.Name = "cmbFarm"
        Me.cmbFarm.Size = New System.Drawing.Size(195, 26)
        Me.cmbFarm.Sorted = True
        Me.cmbFarm.TabIndex = 2
        '
        'ucClientFarmField
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Controls.Add(Me.ToolStripFieldOptions)
        Me.Controls.Add(Me.GroupBox2)
        Me.Name = "ucClientFarmField"
        Me.Size = New System.Drawing.Size(323, 158)
        Me.ToolStripFieldOptions.ResumeLayout(False)
        Me.ToolStripFieldOptions.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStripFieldOptions As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbSetActiveBoundary As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSetBackgroundImage As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbLoadDefaultView As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSaveDefaultView As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbCommitChanges As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbGetChanges As System.Windows.Forms.ToolStripButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnNewClient As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents cmbClient As System.Windows.Forms.ComboBox
    Friend WithEvents btnNewField As System.Windows.Forms.Button
    Friend WithEvents btnNewFarm As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents cmbField As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents cmbFarm As System.Windows.Forms.ComboBox

End Class
