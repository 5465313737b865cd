<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucDBEdit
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucDBEdit))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblRecCount = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblColumnID = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblMin = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblAverage = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblMax = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblWgtAvg = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblSum = New System.Windows.Forms.Label()
        Me.lblGISStat = New System.Windows.Forms.Label()
        Me.lblGISTot = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RenameColumnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddColumnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteColumnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateCopyOfColumnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FormatToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NoDecPointToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemFormat1DecPoint = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemFormat2DecPoint = New System.Windows.Forms.ToolStripMenuItem()
        Me.DecPointToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DecPointToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DecPointToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemFormatDate = New System.Windows.Forms.ToolStripMenuItem()
        Me.NoneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsLblSelected = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSSLabel = New System.Windows.Forms.ToolStripLabel()
        Me.tscboOperation = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbCmbFields = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbOperator = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbcboValue = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbRunQuery = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbDelete = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.Label1)
        Me.FlowLayoutPanel1.Controls.Add(Me.lblRecCount)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label3)
        Me.FlowLayoutPanel1.Controls.Add(Me.lblColumnID)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label4)
        Me.FlowLayoutPanel1.Controls.Add(Me.lblMin)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label2)
        Me.FlowLayoutPanel1.Controls.Add(Me.lblAverage)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label8)
        Me.FlowLayoutPanel1.Controls.Add(Me.lblMax)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label5)
        Me.FlowLayoutPanel1.Controls.Add(Me.lblWgtAvg)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label6)
        Me.FlowLayoutPanel1.Controls.Add(Me.lblSum)
        Me.FlowLayoutPanel1.Controls.Add(Me.lblGISStat)
        Me.FlowLayoutPanel1.Controls.Add(Me.lblGISTot)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 400)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Padding = New System.Windows.Forms.Padding(1)
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(1464, 32)
        Me.FlowLayoutPanel1.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Location = New System.Drawing.Point(4, 1)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 29)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Records:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblRecCount
        '
        Me.lblRecCount.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblRecCount.Location = New System.Drawing.Point(85, 1)
        Me.lblRecCount.Name = "lblRecCount"
        Me.lblRecCount.Size = New System.Drawing.Size(64, 29)
        Me.lblRecCount.TabIndex = 1
        Me.lblRecCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label3.Location = New System.Drawing.Point(155, 1)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 29)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Column:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblColumnID
        '
        Me.lblColumnID.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblColumnID.Location = New System.Drawing.Point(230, 1)
        Me.lblColumnID.Name = "lblColumnID"
        Me.lblColumnID.Size = New System.Drawing.Size(80, 29)
        Me.lblColumnID.TabIndex = 3
        Me.lblColumnID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(316, 1)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 22)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Min:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMin
        '
        Me.lblMin.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblMin.Location = New System.Drawing.Point(362, 1)
        Me.lblMin.Name = "lblMin"
        Me.lblMin.Size = New System.Drawing.Size(70, 29)
        Me.lblMin.TabIndex = 13
        Me.lblMin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label2.Location = New System.Drawing.Point(438, 1)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 29)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Mean:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAverage
        '
        Me.lblAverage.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblAverage.Location = New System.Drawing.Point(499, 1)
        Me.lblAverage.Name = "lblAverage"
        Me.lblAverage.Size = New System.Drawing.Size(70, 29)
        Me.lblAverage.TabIndex = 5
        Me.lblAverage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label8.Location = New System.Drawing.Point(575, 1)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(44, 29)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Max:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMax
        '
        Me.lblMax.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblMax.Location = New System.Drawing.Point(625, 1)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(70, 29)
        Me.lblMax.TabIndex = 15
        Me.lblMax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label5.Location = New System.Drawing.Point(701, 1)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(127, 29)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Weighted Mean:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblWgtAvg
        '
        Me.lblWgtAvg.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblWgtAvg.Location = New System.Drawing.Point(834, 1)
        Me.lblWgtAvg.Name = "lblWgtAvg"
        Me.lblWgtAvg.Size = New System.Drawing.Size(70, 29)
        Me.lblWgtAvg.TabIndex = 7
        Me.lblWgtAvg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label6.Location = New System.Drawing.Point(910, 1)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(50, 29)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Total:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSum
        '
        Me.lblSum.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblSum.Location = New System.Drawing.Point(966, 1)
        Me.lblSum.Name = "lblSum"
        Me.lblSum.Size = New System.Drawing.Size(100, 29)
        Me.lblSum.TabIndex = 9
        Me.lblSum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblGISStat
        '
        Me.lblGISStat.AutoSize = True
        Me.lblGISStat.Location = New System.Drawing.Point(1072, 1)
        Me.lblGISStat.Name = "lblGISStat"
        Me.lblGISStat.Size = New System.Drawing.Size(0, 20)
        Me.lblGISStat.TabIndex = 10
        Me.lblGISStat.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblGISTot
        '
        Me.lblGISTot.Location = New System.Drawing.Point(1078, 1)
        Me.lblGISTot.Name = "lblGISTot"
        Me.lblGISTot.Size = New System.Drawing.Size(99, 29)
        Me.lblGISTot.TabIndex = 11
        Me.lblGISTot.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RenameColumnToolStripMenuItem, Me.AddColumnToolStripMenuItem, Me.DeleteColumnToolStripMenuItem, Me.CreateCopyOfColumnToolStripMenuItem, Me.FormatToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(253, 124)
        '
        'RenameColumnToolStripMenuItem
        '
        Me.RenameColumnToolStripMenuItem.Name = "RenameColumnToolStripMenuItem"
        Me.RenameColumnToolStripMenuItem.Size = New System.Drawing.Size(252, 24)
        Me.RenameColumnToolStripMenuItem.Text = "Rename Column"
        '
        'AddColumnToolStripMenuItem
        '
        Me.AddColumnToolStripMenuItem.Name = "AddColumnToolStripMenuItem"
        Me.AddColumnToolStripMenuItem.Size = New System.Drawing.Size(252, 24)
        Me.AddColumnToolStripMenuItem.Text = "Add Column"
        '
        'DeleteColumnToolStripMenuItem
        '
        Me.DeleteColumnToolStripMenuItem.Name = "DeleteColumnToolStripMenuItem"
        Me.DeleteColumnToolStripMenuItem.Size = New System.Drawing.Size(252, 24)
        Me.DeleteColumnToolStripMenuItem.Text = "Delete Column"
        '
        'CreateCopyOfColumnToolStripMenuItem
        '
        Me.CreateCopyOfColumnToolStripMenuItem.Name = "CreateCopyOfColumnToolStripMenuItem"
        Me.CreateCopyOfColumnToolStripMenuItem.Size = New System.Drawing.Size(252, 24)
        Me.CreateCopyOfColumnToolStripMenuItem.Text = "Create Copy of Column"
        '
        'FormatToolStripMenuItem
        '
        Me.FormatToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NoDecPointToolStripMenuItem, Me.MenuItemFormat1DecPoint, Me.MenuItemFormat2DecPoint, Me.DecPointToolStripMenuItem, Me.DecPointToolStripMenuItem1, Me.DecPointToolStripMenuItem2, Me.ToolStripMenuItemFormatDate, Me.NoneToolStripMenuItem})
        Me.FormatToolStripMenuItem.Name = "FormatToolStripMenuItem"
        Me.FormatToolStripMenuItem.Size = New System.Drawing.Size(252, 24)
        Me.FormatToolStripMenuItem.Text = "Format"
        '
        'NoDecPointToolStripMenuItem
        '
        Me.NoDecPointToolStripMenuItem.Name = "NoDecPointToolStripMenuItem"
        Me.NoDecPointToolStripMenuItem.Size = New System.Drawing.Size(178, 24)
        Me.NoDecPointToolStripMenuItem.Text = "No Dec Point"
        '
        'MenuItemFormat1DecPoint
        '
        Me.MenuItemFormat1DecPoint.Name = "MenuItemFormat1DecPoint"
        Me.MenuItemFormat1DecPoint.Size = New System.Drawing.Size(178, 24)
        Me.MenuItemFormat1DecPoint.Text = "1 Dec Point"
        '
        'MenuItemFormat2DecPoint
        '
        Me.MenuItemFormat2DecPoint.Name = "MenuItemFormat2DecPoint"
        Me.MenuItemFormat2DecPoint.Size = New System.Drawing.Size(178, 24)
        Me.MenuItemFormat2DecPoint.Text = "2 Dec Point"
        '
        'DecPointToolStripMenuItem
        '
        Me.DecPointToolStripMenuItem.Name = "DecPointToolStripMenuItem"
        Me.DecPointToolStripMenuItem.Size = New System.Drawing.Size(178, 24)
        Me.DecPointToolStripMenuItem.Text = "3 Dec Point"
        '
        'DecPointToolStripMenuItem1
        '
        Me.DecPointToolStripMenuItem1.Name = "DecPointToolStripMenuItem1"
        Me.DecPointToolStripMenuItem1.Size = New System.Drawing.Size(178, 24)
        Me.DecPointToolStripMenuItem1.Text = "4 Dec Point"
        '
        'DecPointToolStripMenuItem2
        '
        Me.DecPointToolStripMenuItem2.Name = "DecPointToolStripMenuItem2"
        Me.DecPointToolStripMenuItem2.Size = New System.Drawing.Size(178, 24)
        Me.DecPointToolStripMenuItem2.Text = "5 Dec Point"
        '
        'ToolStripMenuItemFormatDate
        '
        Me.ToolStripMenuItemFormatDate.Name = "ToolStripMenuItemFormatDate"
        Me.ToolStripMenuItemFormatDate.Size = New System.Drawing.Size(178, 24)
        Me.ToolStripMenuItemFormatDate.Text = "Date"
        '
        'NoneToolStripMenuItem
        '
        Me.NoneToolStripMenuItem.Name = "NoneToolStripMenuItem"
        Me.NoneToolStripMenuItem.Size = New System.Drawing.Size(178, 24)
        Me.NoneToolStripMenuItem.Text = "None"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsLblSelected, Me.ToolStripSeparator5, Me.TSSLabel, Me.tscboOperation, Me.ToolStripSeparator4, Me.tsbCmbFields, Me.ToolStripSeparator1, Me.tsbOperator, Me.ToolStripSeparator2, Me.tsbcboValue, Me.ToolStripSeparator3, Me.ToolStripSeparator8, Me.tsbRunQuery, Me.ToolStripSeparator9, Me.tsbDelete, Me.ToolStripSeparator7})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1464, 39)
        Me.ToolStrip1.TabIndex = 6
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsLblSelected
        '
        Me.tsLblSelected.AutoSize = False
        Me.tsLblSelected.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsLblSelected.Name = "tsLblSelected"
        Me.tsLblSelected.Size = New System.Drawing.Size(140, 28)
        Me.tsLblSelected.Text = "Selected Objects:"
        Me.tsLblSelected.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 39)
        '
        'TSSLabel
        '
        Me.TSSLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TSSLabel.Name = "TSSLabel"
        Me.TSSLabel.Size = New System.Drawing.Size(121, 36)
        Me.TSSLabel.Text = "DB Operations"
        '
        'tscboOperation
        '
        Me.tscboOperation.Items.AddRange(New Object() {"Select By Query", "Update Selected Values", "Math Operation On Selected"})
        Me.tscboOperation.Name = "tscboOperation"
        Me.tscboOperation.Size = New System.Drawing.Size(150, 39)
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 39)
        '
        'tsbCmbFields
        '
        Me.tsbCmbFields.Name = "tsbCmbFields"
        Me.tsbCmbFields.Size = New System.Drawing.Size(150, 39)
        Me.tsbCmbFields.ToolTipText = "Enter the Query Field"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'tsbOperator
        '
        Me.tsbOperator.AutoSize = False
        Me.tsbOperator.Items.AddRange(New Object() {"<", ">", "=", "<=", ">="})
        Me.tsbOperator.Name = "tsbOperator"
        Me.tsbOperator.Size = New System.Drawing.Size(50, 33)
        Me.tsbOperator.ToolTipText = "Enter the Query Operator"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
        '
        'tsbcboValue
        '
        Me.tsbcboValue.AutoSize = False
        Me.tsbcboValue.Name = "tsbcboValue"
        Me.tsbcboValue.Size = New System.Drawing.Size(125, 33)
        Me.tsbcboValue.ToolTipText = "Enter the Value to Query"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 39)
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 39)
        '
        'tsbRunQuery
        '
        Me.tsbRunQuery.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbRunQuery.Image = CType(resources.GetObject("tsbRunQuery.Image"), System.Drawing.Image)
        Me.tsbRunQuery.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbRunQuery.Name = "tsbRunQuery"
        Me.tsbRunQuery.Size = New System.Drawing.Size(36, 36)
        Me.tsbRunQuery.Text = "Run Operation"
        Me.tsbRunQuery.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.tsbRunQuery.ToolTipText = "Run Query"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 39)
        '
        'tsbDelete
        '
        Me.tsbDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDelete.Image = CType(resources.GetObject("tsbDelete.Image"), System.Drawing.Image)
        Me.tsbDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDelete.Name = "tsbDelete"
        Me.tsbDelete.Size = New System.Drawing.Size(36, 36)
        Me.tsbDelete.ToolTipText = "Delete Selected Objects"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 39)
        '
        'DataGridView1
        '
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridView1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.ContextMenuStrip = Me.ContextMenuStrip1
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.NullValue = Nothing
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView1.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.Location = New System.Drawing.Point(0, 39)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowTemplate.Height = 24
        Me.DataGridView1.Size = New System.Drawing.Size(1464, 361)
        Me.DataGridView1.TabIndex = 7
        '
        'ucDBEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Name = "ucDBEdit"
        Me.Size = New System.Drawing.Size(1464, 432)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblRecCount As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblColumnID As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblMin As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblAverage As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblWgtAvg As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblSum As System.Windows.Forms.Label
    Friend WithEvents lblGISStat As System.Windows.Forms.Label
    Friend WithEvents lblGISTot As System.Windows.Forms.Label
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RenameColumnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddColumnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteColumnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateCopyOfColumnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FormatToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NoDecPointToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemFormat1DecPoint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemFormat2DecPoint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DecPointToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DecPointToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DecPointToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemFormatDate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NoneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsLblSelected As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSSLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tscboOperation As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbCmbFields As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbOperator As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbcboValue As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbRunQuery As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView

End Class
