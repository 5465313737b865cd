<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLoads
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLoads))
        Dim WeightDataGridViewTextBoxColumn_DefaultCellStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim AreaDataGridViewTextBoxColumn_DefaultCellStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim LoadAverageYldDataGridViewTextBoxColumn_DefaultCellStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim SugarPercDataGridViewTextBoxColumn_DefaultCellStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.YieldMonDataSet = New BrabeRix.YieldMonDataSet()
        Me.LoadsBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.LoadsTableAdapter = New BrabeRix.YieldMonDataSetTableAdapters.LoadsTableAdapter()
        Me.LoadsBindingNavigator = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.BindingNavigatorAddNewItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorCountItem = New System.Windows.Forms.ToolStripLabel()
        Me.BindingNavigatorDeleteItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMoveFirstItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMovePreviousItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorPositionItem = New System.Windows.Forms.ToolStripTextBox()
        Me.BindingNavigatorSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorMoveNextItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMoveLastItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.LoadsBindingNavigatorSaveItem = New System.Windows.Forms.ToolStripButton()
        Me.LoadsDataGridView = New System.Windows.Forms.DataGridView()
        Me.IDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FieldIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HarvesterIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LoadIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TruckIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WeightDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AreaDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DateLoadedDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GrossWeightDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LoadAverageYldDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SugarPercDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.YieldMonDataSet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LoadsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LoadsBindingNavigator, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LoadsBindingNavigator.SuspendLayout()
        CType(Me.LoadsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'YieldMonDataSet
        '
        Me.YieldMonDataSet.DataSetName = "YieldMonDataSet"
        Me.YieldMonDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'LoadsBindingSource
        '
        Me.LoadsBindingSource.AllowNew = False
        Me.LoadsBindingSource.DataMember = "Loads"
        Me.LoadsBindingSource.DataSource = Me.YieldMonDataSet
        '
        'LoadsTableAdapter
        '
        Me.LoadsTableAdapter.ClearBeforeFill = True
        '
        'LoadsBindingNavigator
        '
        Me.LoadsBindingNavigator.AddNewItem = Me.BindingNavigatorAddNewItem
        Me.LoadsBindingNavigator.BindingSource = Me.LoadsBindingSource
        Me.LoadsBindingNavigator.CountItem = Me.BindingNavigatorCountItem
        Me.LoadsBindingNavigator.DeleteItem = Me.BindingNavigatorDeleteItem
        Me.LoadsBindingNavigator.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.LoadsBindingNavigator.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BindingNavigatorMoveFirstItem, Me.BindingNavigatorMovePreviousItem, Me.BindingNavigatorSeparator, Me.BindingNavigatorPositionItem, Me.BindingNavigatorCountItem, Me.BindingNavigatorSeparator1, Me.BindingNavigatorMoveNextItem, Me.BindingNavigatorMoveLastItem, Me.BindingNavigatorSeparator2, Me.BindingNavigatorAddNewItem, Me.BindingNavigatorDeleteItem, Me.LoadsBindingNavigatorSaveItem})
        Me.LoadsBindingNavigator.Location = New System.Drawing.Point(0, 0)
        Me.LoadsBindingNavigator.MoveFirstItem = Me.BindingNavigatorMoveFirstItem
        Me.LoadsBindingNavigator.MoveLastItem = Me.BindingNavigatorMoveLastItem
        Me.LoadsBindingNavigator.MoveNextItem = Me.BindingNavigatorMoveNextItem
        Me.LoadsBindingNavigator.MovePreviousItem = Me.BindingNavigatorMovePreviousItem
        Me.LoadsBindingNavigator.Name = "LoadsBindingNavigator"
        Me.LoadsBindingNavigator.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.LoadsBindingNavigator.PositionItem = Me.BindingNavigatorPositionItem
        Me.LoadsBindingNavigator.Size = New System.Drawing.Size(1289, 39)
        Me.LoadsBindingNavigator.TabIndex = 0
        Me.LoadsBindingNavigator.Text = "BindingNavigator1"
        '
        'BindingNavigatorAddNewItem
        '
        Me.BindingNavigatorAddNewItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorAddNewItem.Image = CType(resources.GetObject("BindingNavigatorAddNewItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorAddNewItem.Name = "BindingNavigatorAddNewItem"
        Me.BindingNavigatorAddNewItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorAddNewItem.Size = New System.Drawing.Size(36, 36)
        Me.BindingNavigatorAddNewItem.Text = "Add new"
        '
        'BindingNavigatorCountItem
        '
        Me.BindingNavigatorCountItem.Name = "BindingNavigatorCountItem"
        Me.BindingNavigatorCountItem.Size = New System.Drawing.Size(54, 36)
        Me.BindingNavigatorCountItem.Text = "of {0}"
        Me.BindingNavigatorCountItem.ToolTipText = "Total number of items"
        '
        'BindingNavigatorDeleteItem
        '
        Me.BindingNavigatorDeleteItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorDeleteItem.Image = CType(resources.GetObject("BindingNavigatorDeleteItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorDeleteItem.Name = "BindingNavigatorDeleteItem"
        Me.BindingNavigatorDeleteItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorDeleteItem.Size = New System.Drawing.Size(36, 36)
        Me.BindingNavigatorDeleteItem.Text = "Delete"
        '
        'BindingNavigatorMoveFirstItem
        '
        Me.BindingNavigatorMoveFirstItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveFirstItem.Image = CType(resources.GetObject("BindingNavigatorMoveFirstItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveFirstItem.Name = "BindingNavigatorMoveFirstItem"
        Me.BindingNavigatorMoveFirstItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveFirstItem.Size = New System.Drawing.Size(36, 36)
        Me.BindingNavigatorMoveFirstItem.Text = "Move first"
        '
        'BindingNavigatorMovePreviousItem
        '
        Me.BindingNavigatorMovePreviousItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMovePreviousItem.Image = CType(resources.GetObject("BindingNavigatorMovePreviousItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMovePreviousItem.Name = "BindingNavigatorMovePreviousItem"
        Me.BindingNavigatorMovePreviousItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMovePreviousItem.Size = New System.Drawing.Size(36, 36)
        Me.BindingNavigatorMovePreviousItem.Text = "Move previous"
        '
        'BindingNavigatorSeparator
        '
        Me.BindingNavigatorSeparator.Name = "BindingNavigatorSeparator"
        Me.BindingNavigatorSeparator.Size = New System.Drawing.Size(6, 39)
        '
        'BindingNavigatorPositionItem
        '
        Me.BindingNavigatorPositionItem.AccessibleName = "Position"
        Me.BindingNavigatorPositionItem.AutoSize = False
        Me.BindingNavigatorPositionItem.Name = "BindingNavigatorPositionItem"
        Me.BindingNavigatorPositionItem.Size = New System.Drawing.Size(73, 31)
        Me.BindingNavigatorPositionItem.Text = "0"
        Me.BindingNavigatorPositionItem.ToolTipText = "Current position"
        '
        'BindingNavigatorSeparator1
        '
        Me.BindingNavigatorSeparator1.Name = "BindingNavigatorSeparator1"
        Me.BindingNavigatorSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'BindingNavigatorMoveNextItem
        '
        Me.BindingNavigatorMoveNextItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveNextItem.Image = CType(resources.GetObject("BindingNavigatorMoveNextItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveNextItem.Name = "BindingNavigatorMoveNextItem"
        Me.BindingNavigatorMoveNextItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveNextItem.Size = New System.Drawing.Size(36, 36)
        Me.BindingNavigatorMoveNextItem.Text = "Move next"
        '
        'BindingNavigatorMoveLastItem
        '
        Me.BindingNavigatorMoveLastItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveLastItem.Image = CType(resources.GetObject("BindingNavigatorMoveLastItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveLastItem.Name = "BindingNavigatorMoveLastItem"
        Me.BindingNavigatorMoveLastItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveLastItem.Size = New System.Drawing.Size(36, 36)
        Me.BindingNavigatorMoveLastItem.Text = "Move last"
        '
        'BindingNavigatorSeparator2
        '
        Me.BindingNavigatorSeparator2.Name = "BindingNavigatorSeparator2"
        Me.BindingNavigatorSeparator2.Size = New System.Drawing.Size(6, 39)
        '
        'LoadsBindingNavigatorSaveItem
        '
        Me.LoadsBindingNavigatorSaveItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LoadsBindingNavigatorSaveItem.Image = CType(resources.GetObject("LoadsBindingNavigatorSaveItem.Image"), System.Drawing.Image)
        Me.LoadsBindingNavigatorSaveItem.Name = "LoadsBindingNavigatorSaveItem"
        Me.LoadsBindingNavigatorSaveItem.Size = New System.Drawing.Size(36, 36)
        Me.LoadsBindingNavigatorSaveItem.Text = "Save Data"
        '
        'LoadsDataGridView
        '
        Me.LoadsDataGridView.AutoGenerateColumns = False
        Me.LoadsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.LoadsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LoadsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.IDDataGridViewTextBoxColumn, Me.FieldIDDataGridViewTextBoxColumn, Me.HarvesterIDDataGridViewTextBoxColumn, Me.LoadIDDataGridViewTextBoxColumn, Me.TruckIDDataGridViewTextBoxColumn, Me.WeightDataGridViewTextBoxColumn, Me.AreaDataGridViewTextBoxColumn, Me.DateLoadedDataGridViewTextBoxColumn, Me.GrossWeightDataGridViewTextBoxColumn, Me.LoadAverageYldDataGridViewTextBoxColumn, Me.SugarPercDataGridViewTextBoxColumn})
        Me.LoadsDataGridView.DataSource = Me.LoadsBindingSource
        Me.LoadsDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LoadsDataGridView.Location = New System.Drawing.Point(0, 39)
        Me.LoadsDataGridView.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LoadsDataGridView.Name = "LoadsDataGridView"
        Me.LoadsDataGridView.Size = New System.Drawing.Size(1289, 675)
        Me.LoadsDataGridView.TabIndex = 1
        '
        'IDDataGridViewTextBoxColumn
        '
        Me.IDDataGridViewTextBoxColumn.DataPropertyName = "ID"
        Me.IDDataGridViewTextBoxColumn.HeaderText = "ID"
        Me.IDDataGridViewTextBoxColumn.Name = "IDDataGridViewTextBoxColumn"
        Me.IDDataGridViewTextBoxColumn.Width = 62
        '
        'FieldIDDataGridViewTextBoxColumn
        '
        Me.FieldIDDataGridViewTextBoxColumn.DataPropertyName = "FieldID"
        Me.FieldIDDataGridViewTextBoxColumn.HeaderText = "FieldID"
        Me.FieldIDDataGridViewTextBoxColumn.Name = "FieldIDDataGridViewTextBoxColumn"
        Me.FieldIDDataGridViewTextBoxColumn.Width = 96
        '
        'HarvesterIDDataGridViewTextBoxColumn
        '
        Me.HarvesterIDDataGridViewTextBoxColumn.DataPropertyName = "HarvesterID"
        Me.HarvesterIDDataGridViewTextBoxColumn.HeaderText = "HarvesterID"
        Me.HarvesterIDDataGridViewTextBoxColumn.Name = "HarvesterIDDataGridViewTextBoxColumn"
        Me.HarvesterIDDataGridViewTextBoxColumn.Width = 131
        '
        'LoadIDDataGridViewTextBoxColumn
        '
        Me.LoadIDDataGridViewTextBoxColumn.DataPropertyName = "LoadID"
        Me.LoadIDDataGridViewTextBoxColumn.HeaderText = "LoadID"
        Me.LoadIDDataGridViewTextBoxColumn.Name = "LoadIDDataGridViewTextBoxColumn"
        Me.LoadIDDataGridViewTextBoxColumn.Width = 98
        '
        'TruckIDDataGridViewTextBoxColumn
        '
        Me.TruckIDDataGridViewTextBoxColumn.DataPropertyName = "TruckID"
        Me.TruckIDDataGridViewTextBoxColumn.HeaderText = "TruckID"
        Me.TruckIDDataGridViewTextBoxColumn.Name = "TruckIDDataGridViewTextBoxColumn"
        Me.TruckIDDataGridViewTextBoxColumn.Width = 101
        '
        'WeightDataGridViewTextBoxColumn
        '
        Me.WeightDataGridViewTextBoxColumn.DataPropertyName = "Weight"
        WeightDataGridViewTextBoxColumn_DefaultCellStyle.Format = "N2"
        WeightDataGridViewTextBoxColumn_DefaultCellStyle.NullValue = Nothing
        Me.WeightDataGridViewTextBoxColumn.DefaultCellStyle = WeightDataGridViewTextBoxColumn_DefaultCellStyle
        Me.WeightDataGridViewTextBoxColumn.HeaderText = "Weight"
        Me.WeightDataGridViewTextBoxColumn.Name = "WeightDataGridViewTextBoxColumn"
        Me.WeightDataGridViewTextBoxColumn.Width = 95
        '
        'AreaDataGridViewTextBoxColumn
        '
        Me.AreaDataGridViewTextBoxColumn.DataPropertyName = "Area"
        AreaDataGridViewTextBoxColumn_DefaultCellStyle.Format = "N3"
        AreaDataGridViewTextBoxColumn_DefaultCellStyle.NullValue = Nothing
        Me.AreaDataGridViewTextBoxColumn.DefaultCellStyle = AreaDataGridViewTextBoxColumn_DefaultCellStyle
        Me.AreaDataGridViewTextBoxColumn.HeaderText = "Area"
        Me.AreaDataGridViewTextBoxColumn.Name = "AreaDataGridViewTextBoxColumn"
        Me.AreaDataGridViewTextBoxColumn.Width = 79
        '
        'DateLoadedDataGridViewTextBoxColumn
        '
        Me.DateLoadedDataGridViewTextBoxColumn.DataPropertyName = "DateLoaded"
        Me.DateLoadedDataGridViewTextBoxColumn.HeaderText = "DateLoaded"
        Me.DateLoadedDataGridViewTextBoxColumn.Name = "DateLoadedDataGridViewTextBoxColumn"
        Me.DateLoadedDataGridViewTextBoxColumn.Width = 134
        '
        'GrossWeightDataGridViewTextBoxColumn
        '
        Me.GrossWeightDataGridViewTextBoxColumn.DataPropertyName = "GrossWeight"
        Me.GrossWeightDataGridViewTextBoxColumn.HeaderText = "GrossWeight"
        Me.GrossWeightDataGridViewTextBoxColumn.Name = "GrossWeightDataGridViewTextBoxColumn"
        Me.GrossWeightDataGridViewTextBoxColumn.Width = 138
        '
        'LoadAverageYldDataGridViewTextBoxColumn
        '
        Me.LoadAverageYldDataGridViewTextBoxColumn.DataPropertyName = "LoadAverageYld"
        LoadAverageYldDataGridViewTextBoxColumn_DefaultCellStyle.Format = "N1"
        LoadAverageYldDataGridViewTextBoxColumn_DefaultCellStyle.NullValue = Nothing
        Me.LoadAverageYldDataGridViewTextBoxColumn.DefaultCellStyle = LoadAverageYldDataGridViewTextBoxColumn_DefaultCellStyle
        Me.LoadAverageYldDataGridViewTextBoxColumn.HeaderText = "LoadAverageYld"
        Me.LoadAverageYldDataGridViewTextBoxColumn.Name = "LoadAverageYldDataGridViewTextBoxColumn"
        Me.LoadAverageYldDataGridViewTextBoxColumn.Width = 163
        '
        'SugarPercDataGridViewTextBoxColumn
        '
        Me.SugarPercDataGridViewTextBoxColumn.DataPropertyName = "SugarPerc"
        SugarPercDataGridViewTextBoxColumn_DefaultCellStyle.Format = "N1"
        SugarPercDataGridViewTextBoxColumn_DefaultCellStyle.NullValue = Nothing
        Me.SugarPercDataGridViewTextBoxColumn.DefaultCellStyle = SugarPercDataGridViewTextBoxColumn_DefaultCellStyle
        Me.SugarPercDataGridViewTextBoxColumn.HeaderText = "SugarPerc"
        Me.SugarPercDataGridViewTextBoxColumn.Name = "SugarPercDataGridViewTextBoxColumn"
        Me.SugarPercDataGridViewTextBoxColumn.Width = 120
        '
        'frmLoads
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1289, 714)
        Me.Controls.Add(Me.LoadsDataGridView)
        Me.Controls.Add(Me.LoadsBindingNavigator)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmLoads"
        Me.Text = "Load Data"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.YieldMonDataSet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LoadsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LoadsBindingNavigator, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LoadsBindingNavigator.ResumeLayout(False)
        Me.LoadsBindingNavigator.PerformLayout()
        CType(Me.LoadsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents YieldMonDataSet As BrabeRix.YieldMonDataSet
    Friend WithEvents LoadsBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents LoadsTableAdapter As BrabeRix.YieldMonDataSetTableAdapters.LoadsTableAdapter
    Friend WithEvents LoadsBindingNavigator As System.Windows.Forms.BindingNavigator
    Friend WithEvents BindingNavigatorAddNewItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorCountItem As System.Windows.Forms.ToolStripLabel
    Friend WithEvents BindingNavigatorDeleteItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMoveFirstItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMovePreviousItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorPositionItem As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents BindingNavigatorSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorMoveNextItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMoveLastItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LoadsBindingNavigatorSaveItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents LoadsDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents IDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FieldIDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HarvesterIDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LoadIDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TruckIDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents WeightDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AreaDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DateLoadedDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GrossWeightDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LoadAverageYldDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SugarPercDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
