<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSetupData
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPageSettings = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanelSettings = New System.Windows.Forms.TableLayoutPanel()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.YieldMonDataSet = New BrabeRix.YieldMonDataSet()
        Me.cboGPSPort = New System.Windows.Forms.ComboBox()
        Me.lblGPSPort = New System.Windows.Forms.Label()
        Me.txtBaudRate = New System.Windows.Forms.TextBox()
        Me.lblBaudRate = New System.Windows.Forms.Label()
        Me.txtDataBits = New System.Windows.Forms.TextBox()
        Me.lblDataBits = New System.Windows.Forms.Label()
        Me.txtParityBits = New System.Windows.Forms.TextBox()
        Me.lblParityBits = New System.Windows.Forms.Label()
        Me.txtStopBits = New System.Windows.Forms.TextBox()
        Me.lblStopBits = New System.Windows.Forms.Label()
        Me.cboYieldMonSerPort = New System.Windows.Forms.ComboBox()
        Me.lblYieldMonSerPort = New System.Windows.Forms.Label()
        Me.txtHarvesterID = New System.Windows.Forms.TextBox()
        Me.lblHarvesterID = New System.Windows.Forms.Label()
        Me.txtRowCount = New System.Windows.Forms.TextBox()
        Me.lblRowCount = New System.Windows.Forms.Label()
        Me.txtRowWidth = New System.Windows.Forms.TextBox()
        Me.lblRowWidth = New System.Windows.Forms.Label()
        Me.txtUTMZone = New System.Windows.Forms.TextBox()
        Me.lblUTMZone = New System.Windows.Forms.Label()
        Me.txtYMDelayTime = New System.Windows.Forms.TextBox()
        Me.lblYMDelayTime = New System.Windows.Forms.Label()
        Me.txtYMFilterPeriod = New System.Windows.Forms.TextBox()
        Me.lblYMFilterPeriod = New System.Windows.Forms.Label()
        Me.txtLowEndColorBarVal = New System.Windows.Forms.TextBox()
        Me.lblLowEndColorBarVal = New System.Windows.Forms.Label()
        Me.txtHighEndColorBarVal = New System.Windows.Forms.TextBox()
        Me.lblHighEndColorBarVal = New System.Windows.Forms.Label()
        Me.txtTarePercent = New System.Windows.Forms.TextBox()
        Me.lblTarePercent = New System.Windows.Forms.Label()
        Me.chkWriteLoadWithZeroArea = New System.Windows.Forms.CheckBox()
        Me.txtMapPath = New System.Windows.Forms.TextBox()
        Me.lblMapPath = New System.Windows.Forms.Label()
        Me.TabPageFields = New System.Windows.Forms.TabPage()
        Me.FieldsDataGridView = New System.Windows.Forms.DataGridView()
        Me.FieldsBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.FieldsTableAdapter = New BrabeRix.YieldMonDataSetTableAdapters.FieldsTableAdapter()
        Me.FieldsFieldIDColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPageTrucks = New System.Windows.Forms.TabPage()
        Me.TrucksDataGridView = New System.Windows.Forms.DataGridView()
        Me.TrucksBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.TrucksTableAdapter = New BrabeRix.YieldMonDataSetTableAdapters.TrucksTableAdapter()
        Me.TrucksTruckIDColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TrucksNet_WeightColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPageVarieties = New System.Windows.Forms.TabPage()
        Me.VarietiesDataGridView = New System.Windows.Forms.DataGridView()
        Me.VarietiesBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.VarietiesTableAdapter = New BrabeRix.YieldMonDataSetTableAdapters.VarietiesTableAdapter()
        Me.VarietiesVarietyIDColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPageCrops = New System.Windows.Forms.TabPage()
        Me.CropDataGridView = New System.Windows.Forms.DataGridView()
        Me.CropBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.CropTableAdapter = New BrabeRix.YieldMonDataSetTableAdapters.CropTableAdapter()
        Me.CropCropNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CropHarvUnitColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CropLbsUnitDivColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CropTarePercenColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabControl1.SuspendLayout()
        Me.TabPageSettings.SuspendLayout()
        Me.TableLayoutPanelSettings.SuspendLayout()
        CType(Me.YieldMonDataSet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageFields.SuspendLayout()
        CType(Me.FieldsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FieldsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageTrucks.SuspendLayout()
        CType(Me.TrucksDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrucksBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageVarieties.SuspendLayout()
        CType(Me.VarietiesDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VarietiesBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageCrops.SuspendLayout()
        CType(Me.CropDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CropBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPageSettings)
        Me.TabControl1.Controls.Add(Me.TabPageFields)
        Me.TabControl1.Controls.Add(Me.TabPageTrucks)
        Me.TabControl1.Controls.Add(Me.TabPageVarieties)
        Me.TabControl1.Controls.Add(Me.TabPageCrops)
        Me.TabControl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(760, 480)
        Me.TabControl1.TabIndex = 0
        '
        'TabPageSettings
        '
        Me.TabPageSettings.Controls.Add(Me.TableLayoutPanelSettings)
        Me.TabPageSettings.Location = New System.Drawing.Point(4, 29)
        Me.TabPageSettings.Name = "TabPageSettings"
        Me.TabPageSettings.Size = New System.Drawing.Size(752, 447)
        Me.TabPageSettings.TabIndex = 0
        Me.TabPageSettings.Text = "Settings"
        Me.TabPageSettings.UseVisualStyleBackColor = True
        '
        'TableLayoutPanelSettings
        '
        Me.TableLayoutPanelSettings.AutoScroll = True
        Me.TableLayoutPanelSettings.ColumnCount = 3
        Me.TableLayoutPanelSettings.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 320.0!))
        Me.TableLayoutPanelSettings.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 300.0!))
        Me.TableLayoutPanelSettings.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelSettings.Controls.Add(Me.lblGPSPort, 0, 0)
        Me.TableLayoutPanelSettings.Controls.Add(Me.cboGPSPort, 1, 0)
        Me.TableLayoutPanelSettings.Controls.Add(Me.lblBaudRate, 0, 1)
        Me.TableLayoutPanelSettings.Controls.Add(Me.txtBaudRate, 1, 1)
        Me.TableLayoutPanelSettings.Controls.Add(Me.lblDataBits, 0, 2)
        Me.TableLayoutPanelSettings.Controls.Add(Me.txtDataBits, 1, 2)
        Me.TableLayoutPanelSettings.Controls.Add(Me.lblParityBits, 0, 3)
        Me.TableLayoutPanelSettings.Controls.Add(Me.txtParityBits, 1, 3)
        Me.TableLayoutPanelSettings.Controls.Add(Me.lblStopBits, 0, 4)
        Me.TableLayoutPanelSettings.Controls.Add(Me.txtStopBits, 1, 4)
        Me.TableLayoutPanelSettings.Controls.Add(Me.lblYieldMonSerPort, 0, 5)
        Me.TableLayoutPanelSettings.Controls.Add(Me.cboYieldMonSerPort, 1, 5)
        Me.TableLayoutPanelSettings.Controls.Add(Me.lblHarvesterID, 0, 6)
        Me.TableLayoutPanelSettings.Controls.Add(Me.txtHarvesterID, 1, 6)
        Me.TableLayoutPanelSettings.Controls.Add(Me.lblRowCount, 0, 7)
        Me.TableLayoutPanelSettings.Controls.Add(Me.txtRowCount, 1, 7)
        Me.TableLayoutPanelSettings.Controls.Add(Me.lblRowWidth, 0, 8)
        Me.TableLayoutPanelSettings.Controls.Add(Me.txtRowWidth, 1, 8)
        Me.TableLayoutPanelSettings.Controls.Add(Me.lblUTMZone, 0, 9)
        Me.TableLayoutPanelSettings.Controls.Add(Me.txtUTMZone, 1, 9)
        Me.TableLayoutPanelSettings.Controls.Add(Me.lblYMDelayTime, 0, 10)
        Me.TableLayoutPanelSettings.Controls.Add(Me.txtYMDelayTime, 1, 10)
        Me.TableLayoutPanelSettings.Controls.Add(Me.lblYMFilterPeriod, 0, 11)
        Me.TableLayoutPanelSettings.Controls.Add(Me.txtYMFilterPeriod, 1, 11)
        Me.TableLayoutPanelSettings.Controls.Add(Me.lblLowEndColorBarVal, 0, 12)
        Me.TableLayoutPanelSettings.Controls.Add(Me.txtLowEndColorBarVal, 1, 12)
        Me.TableLayoutPanelSettings.Controls.Add(Me.lblHighEndColorBarVal, 0, 13)
        Me.TableLayoutPanelSettings.Controls.Add(Me.txtHighEndColorBarVal, 1, 13)
        Me.TableLayoutPanelSettings.Controls.Add(Me.lblTarePercent, 0, 14)
        Me.TableLayoutPanelSettings.Controls.Add(Me.txtTarePercent, 1, 14)
        Me.TableLayoutPanelSettings.Controls.Add(Me.chkWriteLoadWithZeroArea, 1, 15)
        Me.TableLayoutPanelSettings.Controls.Add(Me.lblMapPath, 0, 16)
        Me.TableLayoutPanelSettings.Controls.Add(Me.txtMapPath, 1, 16)
        Me.TableLayoutPanelSettings.Controls.Add(Me.btnBrowse, 2, 16)
        Me.TableLayoutPanelSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelSettings.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanelSettings.Name = "TableLayoutPanelSettings"
        Me.TableLayoutPanelSettings.RowCount = 17
        Me.TableLayoutPanelSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanelSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanelSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanelSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanelSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanelSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanelSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanelSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanelSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanelSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanelSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanelSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanelSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanelSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanelSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanelSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanelSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanelSettings.Size = New System.Drawing.Size(752, 447)
        Me.TableLayoutPanelSettings.TabIndex = 0
        '
        'lblGPSPort
        '
        Me.lblGPSPort.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblGPSPort.AutoSize = True
        Me.lblGPSPort.Name = "lblGPSPort"
        Me.lblGPSPort.Text = "GPS Port"
        '
        'cboGPSPort
        '
        Me.cboGPSPort.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboGPSPort.Name = "cboGPSPort"
        Me.cboGPSPort.TabIndex = 0
        '
        'lblBaudRate
        '
        Me.lblBaudRate.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblBaudRate.AutoSize = True
        Me.lblBaudRate.Name = "lblBaudRate"
        Me.lblBaudRate.Text = "GPS Baud Rate"
        '
        'txtBaudRate
        '
        Me.txtBaudRate.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBaudRate.Name = "txtBaudRate"
        Me.txtBaudRate.TabIndex = 1
        '
        'lblDataBits
        '
        Me.lblDataBits.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblDataBits.AutoSize = True
        Me.lblDataBits.Name = "lblDataBits"
        Me.lblDataBits.Text = "GPS Data Bits"
        '
        'txtDataBits
        '
        Me.txtDataBits.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDataBits.Name = "txtDataBits"
        Me.txtDataBits.TabIndex = 2
        '
        'lblParityBits
        '
        Me.lblParityBits.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblParityBits.AutoSize = True
        Me.lblParityBits.Name = "lblParityBits"
        Me.lblParityBits.Text = "GPS Parity (0 None, 1 Odd, 2 Even)"
        '
        'txtParityBits
        '
        Me.txtParityBits.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtParityBits.Name = "txtParityBits"
        Me.txtParityBits.TabIndex = 3
        '
        'lblStopBits
        '
        Me.lblStopBits.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblStopBits.AutoSize = True
        Me.lblStopBits.Name = "lblStopBits"
        Me.lblStopBits.Text = "GPS Stop Bits"
        '
        'txtStopBits
        '
        Me.txtStopBits.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStopBits.Name = "txtStopBits"
        Me.txtStopBits.TabIndex = 4
        '
        'lblYieldMonSerPort
        '
        Me.lblYieldMonSerPort.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblYieldMonSerPort.AutoSize = True
        Me.lblYieldMonSerPort.Name = "lblYieldMonSerPort"
        Me.lblYieldMonSerPort.Text = "Yield Monitor Port"
        '
        'cboYieldMonSerPort
        '
        Me.cboYieldMonSerPort.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboYieldMonSerPort.Name = "cboYieldMonSerPort"
        Me.cboYieldMonSerPort.TabIndex = 5
        '
        'lblHarvesterID
        '
        Me.lblHarvesterID.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblHarvesterID.AutoSize = True
        Me.lblHarvesterID.Name = "lblHarvesterID"
        Me.lblHarvesterID.Text = "Harvester ID"
        '
        'txtHarvesterID
        '
        Me.txtHarvesterID.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtHarvesterID.Name = "txtHarvesterID"
        Me.txtHarvesterID.TabIndex = 6
        '
        'lblRowCount
        '
        Me.lblRowCount.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblRowCount.AutoSize = True
        Me.lblRowCount.Name = "lblRowCount"
        Me.lblRowCount.Text = "Row Count"
        '
        'txtRowCount
        '
        Me.txtRowCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRowCount.Name = "txtRowCount"
        Me.txtRowCount.TabIndex = 7
        '
        'lblRowWidth
        '
        Me.lblRowWidth.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblRowWidth.AutoSize = True
        Me.lblRowWidth.Name = "lblRowWidth"
        Me.lblRowWidth.Text = "Row Width (inches)"
        '
        'txtRowWidth
        '
        Me.txtRowWidth.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRowWidth.Name = "txtRowWidth"
        Me.txtRowWidth.TabIndex = 8
        '
        'lblUTMZone
        '
        Me.lblUTMZone.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblUTMZone.AutoSize = True
        Me.lblUTMZone.Name = "lblUTMZone"
        Me.lblUTMZone.Text = "UTM Zone"
        '
        'txtUTMZone
        '
        Me.txtUTMZone.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUTMZone.Name = "txtUTMZone"
        Me.txtUTMZone.TabIndex = 9
        '
        'lblYMDelayTime
        '
        Me.lblYMDelayTime.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblYMDelayTime.AutoSize = True
        Me.lblYMDelayTime.Name = "lblYMDelayTime"
        Me.lblYMDelayTime.Text = "Delay Time (GPS fixes)"
        '
        'txtYMDelayTime
        '
        Me.txtYMDelayTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtYMDelayTime.Name = "txtYMDelayTime"
        Me.txtYMDelayTime.TabIndex = 10
        '
        'lblYMFilterPeriod
        '
        Me.lblYMFilterPeriod.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblYMFilterPeriod.AutoSize = True
        Me.lblYMFilterPeriod.Name = "lblYMFilterPeriod"
        Me.lblYMFilterPeriod.Text = "Flow Filter Period (readings)"
        '
        'txtYMFilterPeriod
        '
        Me.txtYMFilterPeriod.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtYMFilterPeriod.Name = "txtYMFilterPeriod"
        Me.txtYMFilterPeriod.TabIndex = 11
        '
        'lblLowEndColorBarVal
        '
        Me.lblLowEndColorBarVal.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblLowEndColorBarVal.AutoSize = True
        Me.lblLowEndColorBarVal.Name = "lblLowEndColorBarVal"
        Me.lblLowEndColorBarVal.Text = "Colour Bar Low"
        '
        'txtLowEndColorBarVal
        '
        Me.txtLowEndColorBarVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLowEndColorBarVal.Name = "txtLowEndColorBarVal"
        Me.txtLowEndColorBarVal.TabIndex = 12
        '
        'lblHighEndColorBarVal
        '
        Me.lblHighEndColorBarVal.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblHighEndColorBarVal.AutoSize = True
        Me.lblHighEndColorBarVal.Name = "lblHighEndColorBarVal"
        Me.lblHighEndColorBarVal.Text = "Colour Bar High"
        '
        'txtHighEndColorBarVal
        '
        Me.txtHighEndColorBarVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtHighEndColorBarVal.Name = "txtHighEndColorBarVal"
        Me.txtHighEndColorBarVal.TabIndex = 13
        '
        'lblTarePercent
        '
        Me.lblTarePercent.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblTarePercent.AutoSize = True
        Me.lblTarePercent.Name = "lblTarePercent"
        Me.lblTarePercent.Text = "Tare Percent"
        '
        'txtTarePercent
        '
        Me.txtTarePercent.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTarePercent.Name = "txtTarePercent"
        Me.txtTarePercent.TabIndex = 14
        '
        'chkWriteLoadWithZeroArea
        '
        Me.chkWriteLoadWithZeroArea.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkWriteLoadWithZeroArea.Name = "chkWriteLoadWithZeroArea"
        Me.chkWriteLoadWithZeroArea.TabIndex = 15
        Me.chkWriteLoadWithZeroArea.AutoSize = True
        Me.chkWriteLoadWithZeroArea.Text = "Write Loads With Zero Area"
        Me.chkWriteLoadWithZeroArea.UseVisualStyleBackColor = True
        '
        'lblMapPath
        '
        Me.lblMapPath.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblMapPath.AutoSize = True
        Me.lblMapPath.Name = "lblMapPath"
        Me.lblMapPath.Text = "Map Folder"
        '
        'txtMapPath
        '
        Me.txtMapPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMapPath.Name = "txtMapPath"
        Me.txtMapPath.TabIndex = 16
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(90, 30)
        Me.btnBrowse.TabIndex = 17
        Me.btnBrowse.Text = "Browse..."
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'YieldMonDataSet
        '
        Me.YieldMonDataSet.DataSetName = "YieldMonDataSet"
        Me.YieldMonDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'TabPageFields
        '
        Me.TabPageFields.Controls.Add(Me.FieldsDataGridView)
        Me.TabPageFields.Location = New System.Drawing.Point(4, 29)
        Me.TabPageFields.Name = "TabPageFields"
        Me.TabPageFields.Size = New System.Drawing.Size(752, 447)
        Me.TabPageFields.TabIndex = 1
        Me.TabPageFields.Text = "Fields"
        Me.TabPageFields.UseVisualStyleBackColor = True
        '
        'FieldsBindingSource
        '
        Me.FieldsBindingSource.DataMember = "Fields"
        Me.FieldsBindingSource.DataSource = Me.YieldMonDataSet
        '
        'FieldsTableAdapter
        '
        Me.FieldsTableAdapter.ClearBeforeFill = True
        '
        'FieldsDataGridView
        '
        Me.FieldsDataGridView.AutoGenerateColumns = False
        Me.FieldsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.FieldsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FieldsFieldIDColumn})
        Me.FieldsDataGridView.DataSource = Me.FieldsBindingSource
        Me.FieldsDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FieldsDataGridView.Location = New System.Drawing.Point(0, 0)
        Me.FieldsDataGridView.Name = "FieldsDataGridView"
        Me.FieldsDataGridView.RowTemplate.Height = 32
        Me.FieldsDataGridView.Size = New System.Drawing.Size(752, 447)
        Me.FieldsDataGridView.TabIndex = 0
        '
        'FieldsFieldIDColumn
        '
        Me.FieldsFieldIDColumn.DataPropertyName = "FieldID"
        Me.FieldsFieldIDColumn.HeaderText = "Field"
        Me.FieldsFieldIDColumn.MaxInputLength = 25
        Me.FieldsFieldIDColumn.Name = "FieldsFieldIDColumn"
        Me.FieldsFieldIDColumn.Width = 200
        '
        'TabPageTrucks
        '
        Me.TabPageTrucks.Controls.Add(Me.TrucksDataGridView)
        Me.TabPageTrucks.Location = New System.Drawing.Point(4, 29)
        Me.TabPageTrucks.Name = "TabPageTrucks"
        Me.TabPageTrucks.Size = New System.Drawing.Size(752, 447)
        Me.TabPageTrucks.TabIndex = 2
        Me.TabPageTrucks.Text = "Trucks"
        Me.TabPageTrucks.UseVisualStyleBackColor = True
        '
        'TrucksBindingSource
        '
        Me.TrucksBindingSource.DataMember = "Trucks"
        Me.TrucksBindingSource.DataSource = Me.YieldMonDataSet
        '
        'TrucksTableAdapter
        '
        Me.TrucksTableAdapter.ClearBeforeFill = True
        '
        'TrucksDataGridView
        '
        Me.TrucksDataGridView.AutoGenerateColumns = False
        Me.TrucksDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TrucksDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TrucksTruckIDColumn, Me.TrucksNet_WeightColumn})
        Me.TrucksDataGridView.DataSource = Me.TrucksBindingSource
        Me.TrucksDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TrucksDataGridView.Location = New System.Drawing.Point(0, 0)
        Me.TrucksDataGridView.Name = "TrucksDataGridView"
        Me.TrucksDataGridView.RowTemplate.Height = 32
        Me.TrucksDataGridView.Size = New System.Drawing.Size(752, 447)
        Me.TrucksDataGridView.TabIndex = 0
        '
        'TrucksTruckIDColumn
        '
        Me.TrucksTruckIDColumn.DataPropertyName = "TruckID"
        Me.TrucksTruckIDColumn.HeaderText = "Truck"
        Me.TrucksTruckIDColumn.MaxInputLength = 25
        Me.TrucksTruckIDColumn.Name = "TrucksTruckIDColumn"
        Me.TrucksTruckIDColumn.Width = 200
        '
        'TrucksNet_WeightColumn
        '
        Me.TrucksNet_WeightColumn.DataPropertyName = "Net_Weight"
        Me.TrucksNet_WeightColumn.HeaderText = "Net Weight (lb)"
        Me.TrucksNet_WeightColumn.Name = "TrucksNet_WeightColumn"
        Me.TrucksNet_WeightColumn.Width = 200
        '
        'TabPageVarieties
        '
        Me.TabPageVarieties.Controls.Add(Me.VarietiesDataGridView)
        Me.TabPageVarieties.Location = New System.Drawing.Point(4, 29)
        Me.TabPageVarieties.Name = "TabPageVarieties"
        Me.TabPageVarieties.Size = New System.Drawing.Size(752, 447)
        Me.TabPageVarieties.TabIndex = 3
        Me.TabPageVarieties.Text = "Varieties"
        Me.TabPageVarieties.UseVisualStyleBackColor = True
        '
        'VarietiesBindingSource
        '
        Me.VarietiesBindingSource.DataMember = "Varieties"
        Me.VarietiesBindingSource.DataSource = Me.YieldMonDataSet
        '
        'VarietiesTableAdapter
        '
        Me.VarietiesTableAdapter.ClearBeforeFill = True
        '
        'VarietiesDataGridView
        '
        Me.VarietiesDataGridView.AutoGenerateColumns = False
        Me.VarietiesDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.VarietiesDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.VarietiesVarietyIDColumn})
        Me.VarietiesDataGridView.DataSource = Me.VarietiesBindingSource
        Me.VarietiesDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VarietiesDataGridView.Location = New System.Drawing.Point(0, 0)
        Me.VarietiesDataGridView.Name = "VarietiesDataGridView"
        Me.VarietiesDataGridView.RowTemplate.Height = 32
        Me.VarietiesDataGridView.Size = New System.Drawing.Size(752, 447)
        Me.VarietiesDataGridView.TabIndex = 0
        '
        'VarietiesVarietyIDColumn
        '
        Me.VarietiesVarietyIDColumn.DataPropertyName = "VarietyID"
        Me.VarietiesVarietyIDColumn.HeaderText = "Variety"
        Me.VarietiesVarietyIDColumn.MaxInputLength = 25
        Me.VarietiesVarietyIDColumn.Name = "VarietiesVarietyIDColumn"
        Me.VarietiesVarietyIDColumn.Width = 200
        '
        'TabPageCrops
        '
        Me.TabPageCrops.Controls.Add(Me.CropDataGridView)
        Me.TabPageCrops.Location = New System.Drawing.Point(4, 29)
        Me.TabPageCrops.Name = "TabPageCrops"
        Me.TabPageCrops.Size = New System.Drawing.Size(752, 447)
        Me.TabPageCrops.TabIndex = 4
        Me.TabPageCrops.Text = "Crops"
        Me.TabPageCrops.UseVisualStyleBackColor = True
        '
        'CropBindingSource
        '
        Me.CropBindingSource.DataMember = "Crop"
        Me.CropBindingSource.DataSource = Me.YieldMonDataSet
        '
        'CropTableAdapter
        '
        Me.CropTableAdapter.ClearBeforeFill = True
        '
        'CropDataGridView
        '
        Me.CropDataGridView.AutoGenerateColumns = False
        Me.CropDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.CropDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CropCropNameColumn, Me.CropHarvUnitColumn, Me.CropLbsUnitDivColumn, Me.CropTarePercenColumn})
        Me.CropDataGridView.DataSource = Me.CropBindingSource
        Me.CropDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CropDataGridView.Location = New System.Drawing.Point(0, 0)
        Me.CropDataGridView.Name = "CropDataGridView"
        Me.CropDataGridView.RowTemplate.Height = 32
        Me.CropDataGridView.Size = New System.Drawing.Size(752, 447)
        Me.CropDataGridView.TabIndex = 0
        '
        'CropCropNameColumn
        '
        Me.CropCropNameColumn.DataPropertyName = "CropName"
        Me.CropCropNameColumn.HeaderText = "Crop"
        Me.CropCropNameColumn.MaxInputLength = 20
        Me.CropCropNameColumn.Name = "CropCropNameColumn"
        Me.CropCropNameColumn.Width = 200
        '
        'CropHarvUnitColumn
        '
        Me.CropHarvUnitColumn.DataPropertyName = "HarvUnit"
        Me.CropHarvUnitColumn.HeaderText = "Harvest Unit"
        Me.CropHarvUnitColumn.MaxInputLength = 20
        Me.CropHarvUnitColumn.Name = "CropHarvUnitColumn"
        Me.CropHarvUnitColumn.Width = 200
        '
        'CropLbsUnitDivColumn
        '
        Me.CropLbsUnitDivColumn.DataPropertyName = "LbsUnitDiv"
        Me.CropLbsUnitDivColumn.HeaderText = "Lbs per Unit"
        Me.CropLbsUnitDivColumn.Name = "CropLbsUnitDivColumn"
        Me.CropLbsUnitDivColumn.Width = 200
        '
        'CropTarePercenColumn
        '
        Me.CropTarePercenColumn.DataPropertyName = "TarePercen"
        Me.CropTarePercenColumn.HeaderText = "Tare Percent"
        Me.CropTarePercenColumn.Name = "CropTarePercenColumn"
        Me.CropTarePercenColumn.Width = 200
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.Location = New System.Drawing.Point(520, 500)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(120, 50)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(652, 500)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(120, 50)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'FormSetupData
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.TabControl1)
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.Name = "FormSetupData"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Truck Crop Yield Setup"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPageSettings.ResumeLayout(False)
        Me.TableLayoutPanelSettings.ResumeLayout(False)
        Me.TableLayoutPanelSettings.PerformLayout()
        CType(Me.YieldMonDataSet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageFields.ResumeLayout(False)
        CType(Me.FieldsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FieldsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageTrucks.ResumeLayout(False)
        CType(Me.TrucksDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrucksBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageVarieties.ResumeLayout(False)
        CType(Me.VarietiesDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VarietiesBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageCrops.ResumeLayout(False)
        CType(Me.CropDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CropBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPageSettings As System.Windows.Forms.TabPage
    Friend WithEvents TableLayoutPanelSettings As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblGPSPort As System.Windows.Forms.Label
    Friend WithEvents cboGPSPort As System.Windows.Forms.ComboBox
    Friend WithEvents lblBaudRate As System.Windows.Forms.Label
    Friend WithEvents txtBaudRate As System.Windows.Forms.TextBox
    Friend WithEvents lblDataBits As System.Windows.Forms.Label
    Friend WithEvents txtDataBits As System.Windows.Forms.TextBox
    Friend WithEvents lblParityBits As System.Windows.Forms.Label
    Friend WithEvents txtParityBits As System.Windows.Forms.TextBox
    Friend WithEvents lblStopBits As System.Windows.Forms.Label
    Friend WithEvents txtStopBits As System.Windows.Forms.TextBox
    Friend WithEvents lblYieldMonSerPort As System.Windows.Forms.Label
    Friend WithEvents cboYieldMonSerPort As System.Windows.Forms.ComboBox
    Friend WithEvents lblHarvesterID As System.Windows.Forms.Label
    Friend WithEvents txtHarvesterID As System.Windows.Forms.TextBox
    Friend WithEvents lblRowCount As System.Windows.Forms.Label
    Friend WithEvents txtRowCount As System.Windows.Forms.TextBox
    Friend WithEvents lblRowWidth As System.Windows.Forms.Label
    Friend WithEvents txtRowWidth As System.Windows.Forms.TextBox
    Friend WithEvents lblUTMZone As System.Windows.Forms.Label
    Friend WithEvents txtUTMZone As System.Windows.Forms.TextBox
    Friend WithEvents lblYMDelayTime As System.Windows.Forms.Label
    Friend WithEvents txtYMDelayTime As System.Windows.Forms.TextBox
    Friend WithEvents lblYMFilterPeriod As System.Windows.Forms.Label
    Friend WithEvents txtYMFilterPeriod As System.Windows.Forms.TextBox
    Friend WithEvents lblLowEndColorBarVal As System.Windows.Forms.Label
    Friend WithEvents txtLowEndColorBarVal As System.Windows.Forms.TextBox
    Friend WithEvents lblHighEndColorBarVal As System.Windows.Forms.Label
    Friend WithEvents txtHighEndColorBarVal As System.Windows.Forms.TextBox
    Friend WithEvents lblTarePercent As System.Windows.Forms.Label
    Friend WithEvents txtTarePercent As System.Windows.Forms.TextBox
    Friend WithEvents chkWriteLoadWithZeroArea As System.Windows.Forms.CheckBox
    Friend WithEvents lblMapPath As System.Windows.Forms.Label
    Friend WithEvents txtMapPath As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents YieldMonDataSet As BrabeRix.YieldMonDataSet
    Friend WithEvents TabPageFields As System.Windows.Forms.TabPage
    Friend WithEvents FieldsDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents FieldsBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents FieldsTableAdapter As BrabeRix.YieldMonDataSetTableAdapters.FieldsTableAdapter
    Friend WithEvents FieldsFieldIDColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TabPageTrucks As System.Windows.Forms.TabPage
    Friend WithEvents TrucksDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents TrucksBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents TrucksTableAdapter As BrabeRix.YieldMonDataSetTableAdapters.TrucksTableAdapter
    Friend WithEvents TrucksTruckIDColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TrucksNet_WeightColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TabPageVarieties As System.Windows.Forms.TabPage
    Friend WithEvents VarietiesDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents VarietiesBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents VarietiesTableAdapter As BrabeRix.YieldMonDataSetTableAdapters.VarietiesTableAdapter
    Friend WithEvents VarietiesVarietyIDColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TabPageCrops As System.Windows.Forms.TabPage
    Friend WithEvents CropDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents CropBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents CropTableAdapter As BrabeRix.YieldMonDataSetTableAdapters.CropTableAdapter
    Friend WithEvents CropCropNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CropHarvUnitColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CropLbsUnitDivColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CropTarePercenColumn As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
