<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.pnlLeftDisp = New System.Windows.Forms.Panel
        Me.pnlTruckSel = New System.Windows.Forms.Panel
        Me.lstTrucks = New System.Windows.Forms.ListBox
        Me.TrucksBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.YieldMonDataSet = New BrabeRix.YieldMonDataSet
        Me.Label11 = New System.Windows.Forms.Label
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.btnDown = New System.Windows.Forms.Button
        Me.btnUp = New System.Windows.Forms.Button
        Me.pnlDispWeight = New System.Windows.Forms.Panel
        Me.lblTruckLeft = New System.Windows.Forms.Label
        Me.lblTruckWeight = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.lblleftLoad = New System.Windows.Forms.Label
        Me.lblThisTruck = New System.Windows.Forms.Label
        Me.pnlGPSDisp = New System.Windows.Forms.Panel
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.btnStartGPS = New System.Windows.Forms.Button
        Me.btnStopGPS = New System.Windows.Forms.Button
        Me.lblSpeed = New System.Windows.Forms.Label
        Me.lblHDOP = New System.Windows.Forms.Label
        Me.lblBadGPS = New System.Windows.Forms.Label
        Me.lblNumSats = New System.Windows.Forms.Label
        Me.lblHeading = New System.Windows.Forms.Label
        Me.pnlStartStop = New System.Windows.Forms.Panel
        Me.btnLoads = New System.Windows.Forms.Button
        Me.btnNextTruck = New System.Windows.Forms.Button
        Me.ComboBoxCrops = New System.Windows.Forms.ComboBox
        Me.CropBindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblLoadAvgTons = New System.Windows.Forms.Label
        Me.lblLoadArea = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblAvgTons = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.lblFAvgTonLab = New System.Windows.Forms.Label
        Me.lblTonsLab = New System.Windows.Forms.Label
        Me.ComboBoxFields = New System.Windows.Forms.ComboBox
        Me.FieldsBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.lblFieldID = New System.Windows.Forms.Label
        Me.VarietiesBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ComboBoxVariety = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonZoomIn = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonZoomWindow = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonZoomOut = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.MDC1 = New RalbeFen.MapDisplayControl
        Me.ToolStripButtonZoomAll = New System.Windows.Forms.ToolStripButton
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonSettings = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonMinimize = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonExit = New System.Windows.Forms.ToolStripButton
        Me.VarietiesTableAdapter = New BrabeRix.YieldMonDataSetTableAdapters.VarietiesTableAdapter
        Me.YMIndTimer = New System.Windows.Forms.Timer(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.SysTimer = New System.Windows.Forms.Timer(Me.components)
        Me.CropBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.YMTimeOut = New System.Windows.Forms.Timer(Me.components)
        Me.FileWrite = New System.Windows.Forms.Timer(Me.components)
        Me.FieldStatsTableAdapter = New BrabeRix.YieldMonDataSetTableAdapters.FieldStatsTableAdapter
        Me.TrucksTableAdapter = New BrabeRix.YieldMonDataSetTableAdapters.TrucksTableAdapter
        Me.FieldsTableAdapter = New BrabeRix.YieldMonDataSetTableAdapters.FieldsTableAdapter
        Me.CropTableAdapter = New BrabeRix.YieldMonDataSetTableAdapters.CropTableAdapter
        Me.GPSTimeOut = New System.Windows.Forms.Timer(Me.components)
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblHeaderStat = New System.Windows.Forms.Label
        Me.lblCalVal = New System.Windows.Forms.Label
        Me.lblRawVal = New System.Windows.Forms.Label
        Me.pnlLEDDisp = New System.Windows.Forms.Panel
        Me.lblFAvgTons = New System.Windows.Forms.Label
        Me.lblFieldArea = New System.Windows.Forms.Label
        Me.lblFieldTons = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.lblLoadID = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.LabelYMInd = New System.Windows.Forms.Label
        Me.LabelFWInd = New System.Windows.Forms.Label
        Me.LabelGPSInd = New System.Windows.Forms.Label
        Me.lblShaftRPM = New System.Windows.Forms.Label
        Me.pnlLeftDisp.SuspendLayout()
        Me.pnlTruckSel.SuspendLayout()
        CType(Me.TrucksBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.YieldMonDataSet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        Me.pnlDispWeight.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.pnlGPSDisp.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.pnlStartStop.SuspendLayout()
        CType(Me.CropBindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.FieldsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VarietiesBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.CropBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.pnlLEDDisp.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlLeftDisp
        '
        Me.pnlLeftDisp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlLeftDisp.Controls.Add(Me.pnlTruckSel)
        Me.pnlLeftDisp.Controls.Add(Me.pnlDispWeight)
        Me.pnlLeftDisp.Controls.Add(Me.pnlGPSDisp)
        Me.pnlLeftDisp.Controls.Add(Me.pnlStartStop)
        Me.pnlLeftDisp.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeftDisp.Location = New System.Drawing.Point(0, 110)
        Me.pnlLeftDisp.Name = "pnlLeftDisp"
        Me.pnlLeftDisp.Size = New System.Drawing.Size(288, 490)
        Me.pnlLeftDisp.TabIndex = 57
        '
        'pnlTruckSel
        '
        Me.pnlTruckSel.BackColor = System.Drawing.Color.Black
        Me.pnlTruckSel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlTruckSel.Controls.Add(Me.lstTrucks)
        Me.pnlTruckSel.Controls.Add(Me.Label11)
        Me.pnlTruckSel.Controls.Add(Me.Panel5)
        Me.pnlTruckSel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTruckSel.Location = New System.Drawing.Point(0, 194)
        Me.pnlTruckSel.Name = "pnlTruckSel"
        Me.pnlTruckSel.Size = New System.Drawing.Size(284, 213)
        Me.pnlTruckSel.TabIndex = 52
        '
        'lstTrucks
        '
        Me.lstTrucks.BackColor = System.Drawing.Color.DimGray
        Me.lstTrucks.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstTrucks.DataSource = Me.TrucksBindingSource
        Me.lstTrucks.DisplayMember = "TruckID"
        Me.lstTrucks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstTrucks.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstTrucks.ForeColor = System.Drawing.Color.White
        Me.lstTrucks.ItemHeight = 16
        Me.lstTrucks.Location = New System.Drawing.Point(0, 17)
        Me.lstTrucks.Name = "lstTrucks"
        Me.lstTrucks.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstTrucks.Size = New System.Drawing.Size(201, 192)
        Me.lstTrucks.TabIndex = 34
        Me.lstTrucks.ValueMember = "ID"
        '
        'TrucksBindingSource
        '
        Me.TrucksBindingSource.DataMember = "Trucks"
        Me.TrucksBindingSource.DataSource = Me.YieldMonDataSet
        '
        'YieldMonDataSet
        '
        Me.YieldMonDataSet.DataSetName = "YieldMonDataSet"
        Me.YieldMonDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Black
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(0, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(201, 17)
        Me.Label11.TabIndex = 35
        Me.Label11.Text = "Select Truck"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.btnDown)
        Me.Panel5.Controls.Add(Me.btnUp)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel5.Location = New System.Drawing.Point(201, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(79, 209)
        Me.Panel5.TabIndex = 38
        '
        'btnDown
        '
        Me.btnDown.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnDown.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnDown.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnDown.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnDown.Image = CType(resources.GetObject("btnDown.Image"), System.Drawing.Image)
        Me.btnDown.Location = New System.Drawing.Point(0, 66)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnDown.Size = New System.Drawing.Size(79, 66)
        Me.btnDown.TabIndex = 39
        Me.btnDown.TabStop = False
        Me.btnDown.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnDown.UseVisualStyleBackColor = False
        '
        'btnUp
        '
        Me.btnUp.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnUp.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnUp.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnUp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnUp.Image = CType(resources.GetObject("btnUp.Image"), System.Drawing.Image)
        Me.btnUp.Location = New System.Drawing.Point(0, 0)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnUp.Size = New System.Drawing.Size(79, 66)
        Me.btnUp.TabIndex = 38
        Me.btnUp.TabStop = False
        Me.btnUp.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnUp.UseVisualStyleBackColor = False
        '
        'pnlDispWeight
        '
        Me.pnlDispWeight.BackColor = System.Drawing.Color.Black
        Me.pnlDispWeight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlDispWeight.Controls.Add(Me.lblTruckLeft)
        Me.pnlDispWeight.Controls.Add(Me.lblTruckWeight)
        Me.pnlDispWeight.Controls.Add(Me.Panel4)
        Me.pnlDispWeight.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDispWeight.Location = New System.Drawing.Point(0, 104)
        Me.pnlDispWeight.Name = "pnlDispWeight"
        Me.pnlDispWeight.Size = New System.Drawing.Size(284, 90)
        Me.pnlDispWeight.TabIndex = 54
        '
        'lblTruckLeft
        '
        Me.lblTruckLeft.BackColor = System.Drawing.Color.Black
        Me.lblTruckLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTruckLeft.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblTruckLeft.Font = New System.Drawing.Font("Tahoma", 30.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTruckLeft.ForeColor = System.Drawing.Color.White
        Me.lblTruckLeft.Location = New System.Drawing.Point(143, 20)
        Me.lblTruckLeft.Name = "lblTruckLeft"
        Me.lblTruckLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTruckLeft.Size = New System.Drawing.Size(137, 66)
        Me.lblTruckLeft.TabIndex = 11
        Me.lblTruckLeft.Text = "00000"
        Me.lblTruckLeft.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTruckWeight
        '
        Me.lblTruckWeight.BackColor = System.Drawing.Color.Black
        Me.lblTruckWeight.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTruckWeight.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblTruckWeight.Font = New System.Drawing.Font("Tahoma", 30.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTruckWeight.ForeColor = System.Drawing.Color.White
        Me.lblTruckWeight.Location = New System.Drawing.Point(0, 20)
        Me.lblTruckWeight.Name = "lblTruckWeight"
        Me.lblTruckWeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTruckWeight.Size = New System.Drawing.Size(137, 66)
        Me.lblTruckWeight.TabIndex = 10
        Me.lblTruckWeight.Text = "00000"
        Me.lblTruckWeight.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.lblleftLoad)
        Me.Panel4.Controls.Add(Me.lblThisTruck)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(280, 20)
        Me.Panel4.TabIndex = 13
        '
        'lblleftLoad
        '
        Me.lblleftLoad.BackColor = System.Drawing.Color.Black
        Me.lblleftLoad.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblleftLoad.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblleftLoad.ForeColor = System.Drawing.Color.White
        Me.lblleftLoad.Location = New System.Drawing.Point(0, 2)
        Me.lblleftLoad.Name = "lblleftLoad"
        Me.lblleftLoad.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblleftLoad.Size = New System.Drawing.Size(137, 17)
        Me.lblleftLoad.TabIndex = 14
        Me.lblleftLoad.Text = "Current Truck Weight"
        Me.lblleftLoad.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblThisTruck
        '
        Me.lblThisTruck.BackColor = System.Drawing.Color.Black
        Me.lblThisTruck.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblThisTruck.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblThisTruck.ForeColor = System.Drawing.Color.White
        Me.lblThisTruck.Location = New System.Drawing.Point(143, 2)
        Me.lblThisTruck.Name = "lblThisTruck"
        Me.lblThisTruck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblThisTruck.Size = New System.Drawing.Size(137, 17)
        Me.lblThisTruck.TabIndex = 13
        Me.lblThisTruck.Text = "Left to Load"
        Me.lblThisTruck.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'pnlGPSDisp
        '
        Me.pnlGPSDisp.BackColor = System.Drawing.Color.Black
        Me.pnlGPSDisp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlGPSDisp.Controls.Add(Me.Panel8)
        Me.pnlGPSDisp.Controls.Add(Me.lblSpeed)
        Me.pnlGPSDisp.Controls.Add(Me.lblHDOP)
        Me.pnlGPSDisp.Controls.Add(Me.lblBadGPS)
        Me.pnlGPSDisp.Controls.Add(Me.lblNumSats)
        Me.pnlGPSDisp.Controls.Add(Me.lblHeading)
        Me.pnlGPSDisp.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlGPSDisp.ForeColor = System.Drawing.Color.White
        Me.pnlGPSDisp.Location = New System.Drawing.Point(0, 0)
        Me.pnlGPSDisp.Name = "pnlGPSDisp"
        Me.pnlGPSDisp.Size = New System.Drawing.Size(284, 104)
        Me.pnlGPSDisp.TabIndex = 55
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.btnStartGPS)
        Me.Panel8.Controls.Add(Me.btnStopGPS)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel8.Location = New System.Drawing.Point(201, 0)
        Me.Panel8.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(79, 100)
        Me.Panel8.TabIndex = 63
        '
        'btnStartGPS
        '
        Me.btnStartGPS.BackColor = System.Drawing.Color.Gray
        Me.btnStartGPS.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnStartGPS.ForeColor = System.Drawing.Color.White
        Me.btnStartGPS.Image = CType(resources.GetObject("btnStartGPS.Image"), System.Drawing.Image)
        Me.btnStartGPS.Location = New System.Drawing.Point(0, 0)
        Me.btnStartGPS.Name = "btnStartGPS"
        Me.btnStartGPS.Size = New System.Drawing.Size(79, 50)
        Me.btnStartGPS.TabIndex = 63
        Me.btnStartGPS.Text = "Start"
        Me.btnStartGPS.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnStartGPS.UseVisualStyleBackColor = False
        '
        'btnStopGPS
        '
        Me.btnStopGPS.BackColor = System.Drawing.Color.Gray
        Me.btnStopGPS.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnStopGPS.ForeColor = System.Drawing.Color.White
        Me.btnStopGPS.Image = CType(resources.GetObject("btnStopGPS.Image"), System.Drawing.Image)
        Me.btnStopGPS.Location = New System.Drawing.Point(0, 50)
        Me.btnStopGPS.Name = "btnStopGPS"
        Me.btnStopGPS.Size = New System.Drawing.Size(79, 50)
        Me.btnStopGPS.TabIndex = 61
        Me.btnStopGPS.Text = "Stop"
        Me.btnStopGPS.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnStopGPS.UseVisualStyleBackColor = False
        '
        'lblSpeed
        '
        Me.lblSpeed.BackColor = System.Drawing.Color.Transparent
        Me.lblSpeed.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSpeed.ForeColor = System.Drawing.Color.White
        Me.lblSpeed.Location = New System.Drawing.Point(0, 0)
        Me.lblSpeed.Name = "lblSpeed"
        Me.lblSpeed.Size = New System.Drawing.Size(99, 20)
        Me.lblSpeed.TabIndex = 60
        '
        'lblHDOP
        '
        Me.lblHDOP.BackColor = System.Drawing.Color.Transparent
        Me.lblHDOP.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHDOP.ForeColor = System.Drawing.Color.White
        Me.lblHDOP.Location = New System.Drawing.Point(0, 22)
        Me.lblHDOP.Name = "lblHDOP"
        Me.lblHDOP.Size = New System.Drawing.Size(99, 20)
        Me.lblHDOP.TabIndex = 57
        '
        'lblBadGPS
        '
        Me.lblBadGPS.BackColor = System.Drawing.Color.Transparent
        Me.lblBadGPS.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBadGPS.ForeColor = System.Drawing.Color.Red
        Me.lblBadGPS.Location = New System.Drawing.Point(0, 44)
        Me.lblBadGPS.Name = "lblBadGPS"
        Me.lblBadGPS.Size = New System.Drawing.Size(201, 55)
        Me.lblBadGPS.TabIndex = 55
        Me.lblBadGPS.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblNumSats
        '
        Me.lblNumSats.BackColor = System.Drawing.Color.Transparent
        Me.lblNumSats.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumSats.ForeColor = System.Drawing.Color.White
        Me.lblNumSats.Location = New System.Drawing.Point(108, 22)
        Me.lblNumSats.Name = "lblNumSats"
        Me.lblNumSats.Size = New System.Drawing.Size(93, 20)
        Me.lblNumSats.TabIndex = 50
        '
        'lblHeading
        '
        Me.lblHeading.BackColor = System.Drawing.Color.Transparent
        Me.lblHeading.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeading.ForeColor = System.Drawing.Color.White
        Me.lblHeading.Location = New System.Drawing.Point(109, 0)
        Me.lblHeading.Name = "lblHeading"
        Me.lblHeading.Size = New System.Drawing.Size(92, 20)
        Me.lblHeading.TabIndex = 51
        '
        'pnlStartStop
        '
        Me.pnlStartStop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlStartStop.Controls.Add(Me.btnLoads)
        Me.pnlStartStop.Controls.Add(Me.btnNextTruck)
        Me.pnlStartStop.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlStartStop.Location = New System.Drawing.Point(0, 407)
        Me.pnlStartStop.Name = "pnlStartStop"
        Me.pnlStartStop.Size = New System.Drawing.Size(284, 79)
        Me.pnlStartStop.TabIndex = 53
        '
        'btnLoads
        '
        Me.btnLoads.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnLoads.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnLoads.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnLoads.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLoads.ForeColor = System.Drawing.Color.White
        Me.btnLoads.Location = New System.Drawing.Point(0, 0)
        Me.btnLoads.Name = "btnLoads"
        Me.btnLoads.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnLoads.Size = New System.Drawing.Size(82, 75)
        Me.btnLoads.TabIndex = 55
        Me.btnLoads.Text = "View Loads Data"
        Me.btnLoads.UseVisualStyleBackColor = False
        '
        'btnNextTruck
        '
        Me.btnNextTruck.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnNextTruck.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnNextTruck.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnNextTruck.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNextTruck.ForeColor = System.Drawing.Color.White
        Me.btnNextTruck.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnNextTruck.Location = New System.Drawing.Point(81, 0)
        Me.btnNextTruck.Name = "btnNextTruck"
        Me.btnNextTruck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnNextTruck.Size = New System.Drawing.Size(199, 75)
        Me.btnNextTruck.TabIndex = 39
        Me.btnNextTruck.Text = "Truck Loaded"
        Me.btnNextTruck.UseVisualStyleBackColor = False
        '
        'ComboBoxCrops
        '
        Me.ComboBoxCrops.BackColor = System.Drawing.Color.DimGray
        Me.ComboBoxCrops.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboBoxCrops.DataSource = Me.CropBindingSource1
        Me.ComboBoxCrops.DisplayMember = "CropName"
        Me.ComboBoxCrops.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxCrops.ForeColor = System.Drawing.Color.White
        Me.ComboBoxCrops.Location = New System.Drawing.Point(53, 35)
        Me.ComboBoxCrops.Name = "ComboBoxCrops"
        Me.ComboBoxCrops.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboBoxCrops.Size = New System.Drawing.Size(167, 26)
        Me.ComboBoxCrops.TabIndex = 42
        Me.ComboBoxCrops.ValueMember = "ID"
        '
        'CropBindingSource1
        '
        Me.CropBindingSource1.DataMember = "Crop"
        Me.CropBindingSource1.DataSource = Me.YieldMonDataSet
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Black
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(4, 38)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(52, 20)
        Me.Label8.TabIndex = 43
        Me.Label8.Text = "Crop"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLoadAvgTons
        '
        Me.lblLoadAvgTons.BackColor = System.Drawing.Color.Black
        Me.lblLoadAvgTons.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLoadAvgTons.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoadAvgTons.ForeColor = System.Drawing.Color.White
        Me.lblLoadAvgTons.Location = New System.Drawing.Point(97, 73)
        Me.lblLoadAvgTons.Name = "lblLoadAvgTons"
        Me.lblLoadAvgTons.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLoadAvgTons.Size = New System.Drawing.Size(79, 28)
        Me.lblLoadAvgTons.TabIndex = 26
        Me.lblLoadAvgTons.Text = "0.0"
        Me.lblLoadAvgTons.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblLoadArea
        '
        Me.lblLoadArea.BackColor = System.Drawing.Color.Black
        Me.lblLoadArea.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLoadArea.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoadArea.ForeColor = System.Drawing.Color.White
        Me.lblLoadArea.Location = New System.Drawing.Point(100, 38)
        Me.lblLoadArea.Name = "lblLoadArea"
        Me.lblLoadArea.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLoadArea.Size = New System.Drawing.Size(76, 30)
        Me.lblLoadArea.TabIndex = 29
        Me.lblLoadArea.Text = "0.0"
        Me.lblLoadArea.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.lblLoadAvgTons)
        Me.Panel1.Controls.Add(Me.lblLoadArea)
        Me.Panel1.Controls.Add(Me.lblAvgTons)
        Me.Panel1.Controls.Add(Me.Label15)
        Me.Panel1.Controls.Add(Me.lblFAvgTonLab)
        Me.Panel1.Controls.Add(Me.lblTonsLab)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(180, 106)
        Me.Panel1.TabIndex = 48
        '
        'lblAvgTons
        '
        Me.lblAvgTons.BackColor = System.Drawing.Color.Black
        Me.lblAvgTons.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAvgTons.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAvgTons.ForeColor = System.Drawing.Color.White
        Me.lblAvgTons.Location = New System.Drawing.Point(94, 1)
        Me.lblAvgTons.Name = "lblAvgTons"
        Me.lblAvgTons.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAvgTons.Size = New System.Drawing.Size(84, 28)
        Me.lblAvgTons.TabIndex = 24
        Me.lblAvgTons.Text = "0.0"
        Me.lblAvgTons.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Black
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Location = New System.Drawing.Point(-1, 42)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(104, 20)
        Me.Label15.TabIndex = 28
        Me.Label15.Text = "Load Acres"
        '
        'lblFAvgTonLab
        '
        Me.lblFAvgTonLab.BackColor = System.Drawing.Color.Black
        Me.lblFAvgTonLab.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFAvgTonLab.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFAvgTonLab.ForeColor = System.Drawing.Color.White
        Me.lblFAvgTonLab.Location = New System.Drawing.Point(-1, 78)
        Me.lblFAvgTonLab.Name = "lblFAvgTonLab"
        Me.lblFAvgTonLab.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFAvgTonLab.Size = New System.Drawing.Size(84, 20)
        Me.lblFAvgTonLab.TabIndex = 27
        Me.lblFAvgTonLab.Text = "Load Avg Yld"
        '
        'lblTonsLab
        '
        Me.lblTonsLab.BackColor = System.Drawing.Color.Black
        Me.lblTonsLab.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTonsLab.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTonsLab.ForeColor = System.Drawing.Color.White
        Me.lblTonsLab.Location = New System.Drawing.Point(-1, 6)
        Me.lblTonsLab.Name = "lblTonsLab"
        Me.lblTonsLab.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTonsLab.Size = New System.Drawing.Size(104, 20)
        Me.lblTonsLab.TabIndex = 25
        Me.lblTonsLab.Text = "Curr Yield"
        '
        'ComboBoxFields
        '
        Me.ComboBoxFields.BackColor = System.Drawing.Color.DimGray
        Me.ComboBoxFields.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboBoxFields.DataSource = Me.FieldsBindingSource
        Me.ComboBoxFields.DisplayMember = "FieldID"
        Me.ComboBoxFields.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxFields.ForeColor = System.Drawing.Color.White
        Me.ComboBoxFields.Location = New System.Drawing.Point(53, 0)
        Me.ComboBoxFields.Name = "ComboBoxFields"
        Me.ComboBoxFields.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboBoxFields.Size = New System.Drawing.Size(167, 26)
        Me.ComboBoxFields.TabIndex = 21
        Me.ComboBoxFields.ValueMember = "ID"
        '
        'FieldsBindingSource
        '
        Me.FieldsBindingSource.DataMember = "Fields"
        Me.FieldsBindingSource.DataSource = Me.YieldMonDataSet
        '
        'lblFieldID
        '
        Me.lblFieldID.BackColor = System.Drawing.Color.Black
        Me.lblFieldID.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFieldID.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFieldID.ForeColor = System.Drawing.Color.White
        Me.lblFieldID.Location = New System.Drawing.Point(4, 1)
        Me.lblFieldID.Name = "lblFieldID"
        Me.lblFieldID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFieldID.Size = New System.Drawing.Size(52, 20)
        Me.lblFieldID.TabIndex = 20
        Me.lblFieldID.Text = "Field"
        Me.lblFieldID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'VarietiesBindingSource
        '
        Me.VarietiesBindingSource.DataMember = "Varieties"
        Me.VarietiesBindingSource.DataSource = Me.YieldMonDataSet
        '
        'ComboBoxVariety
        '
        Me.ComboBoxVariety.BackColor = System.Drawing.Color.DimGray
        Me.ComboBoxVariety.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboBoxVariety.DataSource = Me.VarietiesBindingSource
        Me.ComboBoxVariety.DisplayMember = "VarietyID"
        Me.ComboBoxVariety.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxVariety.ForeColor = System.Drawing.Color.White
        Me.ComboBoxVariety.Location = New System.Drawing.Point(53, 71)
        Me.ComboBoxVariety.Name = "ComboBoxVariety"
        Me.ComboBoxVariety.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboBoxVariety.Size = New System.Drawing.Size(167, 26)
        Me.ComboBoxVariety.TabIndex = 44
        Me.ComboBoxVariety.ValueMember = "ID"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Black
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(3, 77)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(52, 20)
        Me.Label1.TabIndex = 45
        Me.Label1.Text = "Variety"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(50, 6)
        '
        'ToolStripButtonZoomIn
        '
        Me.ToolStripButtonZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonZoomIn.Image = CType(resources.GetObject("ToolStripButtonZoomIn.Image"), System.Drawing.Image)
        Me.ToolStripButtonZoomIn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomIn.Name = "ToolStripButtonZoomIn"
        Me.ToolStripButtonZoomIn.Size = New System.Drawing.Size(50, 52)
        Me.ToolStripButtonZoomIn.Text = "ToolStripButton3"
        Me.ToolStripButtonZoomIn.ToolTipText = "Zoom In"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(50, 6)
        '
        'ToolStripButtonZoomWindow
        '
        Me.ToolStripButtonZoomWindow.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonZoomWindow.Image = CType(resources.GetObject("ToolStripButtonZoomWindow.Image"), System.Drawing.Image)
        Me.ToolStripButtonZoomWindow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomWindow.Name = "ToolStripButtonZoomWindow"
        Me.ToolStripButtonZoomWindow.Size = New System.Drawing.Size(50, 52)
        Me.ToolStripButtonZoomWindow.Text = "ToolStripButton2"
        Me.ToolStripButtonZoomWindow.ToolTipText = "Zoom to Drawn Rectangle"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(50, 6)
        '
        'ToolStripButtonZoomOut
        '
        Me.ToolStripButtonZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonZoomOut.Image = CType(resources.GetObject("ToolStripButtonZoomOut.Image"), System.Drawing.Image)
        Me.ToolStripButtonZoomOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomOut.Name = "ToolStripButtonZoomOut"
        Me.ToolStripButtonZoomOut.Size = New System.Drawing.Size(50, 52)
        Me.ToolStripButtonZoomOut.Text = "ToolStripButton4"
        Me.ToolStripButtonZoomOut.ToolTipText = "Zoom Out"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(50, 6)
        '
        'MDC1
        '
        Me.MDC1.ActiveLayer = Nothing
        Me.MDC1.AddObjectOnDraw = True
        Me.MDC1.AreaMeasure = RalbeFen.UOM.AreaMeasureUnit.Acres
        Me.MDC1.BackColor = System.Drawing.Color.Black
        Me.MDC1.BaseFolder = Nothing
        Me.MDC1.bDrawing = False
        Me.MDC1.BoomOffsetDistance = 0!
        Me.MDC1.BoomOffsetDistanceFirst = 0!
        Me.MDC1.BoomOffsetDistanceLast = 0!
        Me.MDC1.BoomOffsetHeading = 0!
        Me.MDC1.BoomWidthsFeet = Nothing
        Me.MDC1.BoundaryBufferDistance = 0!
        Me.MDC1.CallingApp = Nothing
        Me.MDC1.CropsTable = Nothing
        Me.MDC1.CurrFieldInfoDoc = Nothing
        Me.MDC1.CursorCoord = RalbeFen.Structures.CursorCoordType.UTM
        Me.MDC1.DefaultColorTable = "Rainbow"
        Me.MDC1.DefaultNewPointStyle = RalbeFen.Structures.PointStyleEnum.Circle
        Me.MDC1.DefaultPixelPointSize = 0!
        Me.MDC1.DefaultUnitsNewLayer = "Feet"
        Me.MDC1.DefaultWorldPointSize = 0!
        Me.MDC1.DefaultWorldPointSizeMode = False
        Me.MDC1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MDC1.DrawAsIsland = False
        Me.MDC1.DrawBoomsWithGPSCursor = False
        Me.MDC1.DrawCircle = False
        Me.MDC1.DrawGPMSprayBoomsWithGPSCursor = False
        Me.MDC1.DrawingDestLayer = Nothing
        Me.MDC1.DrawingType = RalbeFen.Structures.DrawObjectType.Polygon
        Me.MDC1.DrawMapInhibit = False
        Me.MDC1.DrawMultiPoint = False
        Me.MDC1.DrawSwathPoly = False
        Me.MDC1.EditPolygon = Nothing
        Me.MDC1.EditPolyPolygon = Nothing
        Me.MDC1.ExternalDBGridControl = Nothing
        Me.MDC1.ExternalDBGridForm = Nothing
        Me.MDC1.ExtractionPolygon = Nothing
        Me.MDC1.FarmFolder = Nothing
        Me.MDC1.FieldFolder = Nothing
        Me.MDC1.ForeColor = System.Drawing.Color.White
        Me.MDC1.GK_TCYieldDelay = 0
        Me.MDC1.GK_TCYieldInLineOffset = 0!
        Me.MDC1.GPSCursorFillColor = System.Drawing.Color.LimeGreen
        Me.MDC1.GPSCursorLineColor = System.Drawing.Color.Black
        Me.MDC1.GPSCursorLineWidth = 1.0!
        Me.MDC1.GPSCursorSize = 20
        Me.MDC1.GPSIndMovingOffScreenOperation = RalbeFen.Structures.MovingOffScreenOp.PanMap
        Me.MDC1.GPSIsRunning = False
        Me.MDC1.GrowerFolder = Nothing
        Me.MDC1.HelperLine = ""
        Me.MDC1.IgnoreUnsavedChanges = False
        Me.MDC1.ImageExtractionResolution = 0
        Me.MDC1.ImageExtractionType = RalbeFen.Structures.ImageExtractionType.NDVIR
        Me.MDC1.ImageExtractRectangle = False
        Me.MDC1.ImageExtractSource = Nothing
        Me.MDC1.IsConsultantPackage = False
        Me.MDC1.LicenseString = Nothing
        Me.MDC1.LinearMeasure = RalbeFen.UOM.LinearMeasureUnit.Foot
        Me.MDC1.Location = New System.Drawing.Point(288, 110)
        Me.MDC1.LookForNewNullVal = False
        Me.MDC1.MapBackColor = System.Drawing.Color.Black
        Me.MDC1.MarkDestLayer = Nothing
        Me.MDC1.MarkInterval = 0
        Me.MDC1.MarkOffsetPosSel = RalbeFen.Structures.OffsetPos.Center
        Me.MDC1.MarkPaused = False
        Me.MDC1.Measure = False
        Me.MDC1.MinMarkingSpeed = 0!
        Me.MDC1.MoveSelectedObjectWithMouse = False
        Me.MDC1.Name = "MDC1"
        Me.MDC1.PalettePath = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "Color Tables") & _
            "\"
        Me.MDC1.PanOnClick = False
        Me.MDC1.Position = Nothing
        Me.MDC1.PreventFocusChangeAndMouseScollZoom = False
        Me.MDC1.PreventMapPanFromGPS = False
        Me.MDC1.PrinterLineWidthMuliplier = 0!
        Me.MDC1.Profile = False
        Me.MDC1.ProfileLayer = Nothing
        Me.MDC1.SelectByPolygon = False
        Me.MDC1.SelectByRectangle = False
        Me.MDC1.SelectFromAllLayers = False
        Me.MDC1.SelectingFromGrid = False
        Me.MDC1.SelectionFilter = RalbeFen.Structures.ObjectSelectionFilter.Select_Points
        Me.MDC1.SelectionMode = RalbeFen.Structures.ObjectSelectionOperator.SelectMode_Replace
        Me.MDC1.SetFindDrawing = True
        Me.MDC1.SettingsFolder = Nothing
        Me.MDC1.ShowToolTips = False
        Me.MDC1.SingleBandToExtract = RalbeFen.Structures.BandID.Red
        Me.MDC1.Size = New System.Drawing.Size(459, 490)
        Me.MDC1.SprayBoom1IsInFront = False
        Me.MDC1.SwathLogPaused = False
        Me.MDC1.SwathPolyValue = 0
        Me.MDC1.TabIndex = 60
        Me.MDC1.TargetImage = Nothing
        Me.MDC1.TouchScreenEnabled = False
        Me.MDC1.UseExternalDBGrid = False
        Me.MDC1.UTMZone = 0
        Me.MDC1.ZoomInOnClick = False
        Me.MDC1.ZoomOutOnClick = False
        Me.MDC1.ZoomRectangle = False
        '
        'ToolStripButtonZoomAll
        '
        Me.ToolStripButtonZoomAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonZoomAll.Image = CType(resources.GetObject("ToolStripButtonZoomAll.Image"), System.Drawing.Image)
        Me.ToolStripButtonZoomAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomAll.Name = "ToolStripButtonZoomAll"
        Me.ToolStripButtonZoomAll.Size = New System.Drawing.Size(50, 52)
        Me.ToolStripButtonZoomAll.Text = "ToolStripButton1"
        Me.ToolStripButtonZoomAll.ToolTipText = "Zoom to Extents"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Right
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(48, 48)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonZoomAll, Me.ToolStripSeparator1, Me.ToolStripButtonZoomWindow, Me.ToolStripSeparator2, Me.ToolStripButtonZoomIn, Me.ToolStripSeparator3, Me.ToolStripButtonZoomOut, Me.ToolStripSeparator5, Me.ToolStripButtonSettings, Me.ToolStripSeparator6, Me.ToolStripButtonMinimize, Me.ToolStripButtonExit, Me.ToolStripSeparator4})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ToolStrip1.Location = New System.Drawing.Point(747, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(53, 600)
        Me.ToolStrip1.TabIndex = 59
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(50, 6)
        '
        'ToolStripButtonSettings
        '
        Me.ToolStripButtonSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonSettings.Font = New System.Drawing.Font("Segoe UI", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripButtonSettings.Image = My.Resources.Resources.Gear
        Me.ToolStripButtonSettings.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSettings.Name = "ToolStripButtonSettings"
        Me.ToolStripButtonSettings.Size = New System.Drawing.Size(50, 52)
        Me.ToolStripButtonSettings.ToolTipText = "Settings"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(50, 6)
        '
        'ToolStripButtonMinimize
        '
        Me.ToolStripButtonMinimize.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonMinimize.Image = My.Resources.Resources.FormMinimize
        Me.ToolStripButtonMinimize.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonMinimize.Name = "ToolStripButtonMinimize"
        Me.ToolStripButtonMinimize.Size = New System.Drawing.Size(50, 52)
        Me.ToolStripButtonMinimize.ToolTipText = "Minimize"
        '
        'ToolStripButtonExit
        '
        Me.ToolStripButtonExit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonExit.Image = My.Resources.Resources.FormClose
        Me.ToolStripButtonExit.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonExit.Name = "ToolStripButtonExit"
        Me.ToolStripButtonExit.Size = New System.Drawing.Size(50, 52)
        Me.ToolStripButtonExit.Text = "ToolStripButtonExit"
        Me.ToolStripButtonExit.ToolTipText = "Close"
        '
        'VarietiesTableAdapter
        '
        Me.VarietiesTableAdapter.ClearBeforeFill = True
        '
        'YMIndTimer
        '
        '
        'SysTimer
        '
        Me.SysTimer.Interval = 1000
        '
        'CropBindingSource
        '
        Me.CropBindingSource.DataMember = "Crop"
        Me.CropBindingSource.DataSource = Me.YieldMonDataSet
        '
        'YMTimeOut
        '
        Me.YMTimeOut.Interval = 2000
        '
        'FileWrite
        '
        '
        'FieldStatsTableAdapter
        '
        Me.FieldStatsTableAdapter.ClearBeforeFill = True
        '
        'TrucksTableAdapter
        '
        Me.TrucksTableAdapter.ClearBeforeFill = True
        '
        'FieldsTableAdapter
        '
        Me.FieldsTableAdapter.ClearBeforeFill = True
        '
        'CropTableAdapter
        '
        Me.CropTableAdapter.ClearBeforeFill = True
        '
        'GPSTimeOut
        '
        Me.GPSTimeOut.Interval = 2000
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Black
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.ComboBoxVariety)
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Controls.Add(Me.ComboBoxCrops)
        Me.Panel3.Controls.Add(Me.Label8)
        Me.Panel3.Controls.Add(Me.ComboBoxFields)
        Me.Panel3.Controls.Add(Me.lblFieldID)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(517, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(226, 106)
        Me.Panel3.TabIndex = 47
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(3, 70)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(80, 16)
        Me.Label9.TabIndex = 56
        Me.Label9.Text = "Harvest Status"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(2, 57)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 13)
        Me.Label3.TabIndex = 55
        Me.Label3.Text = "Cal Wgt"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(2, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 14)
        Me.Label2.TabIndex = 54
        Me.Label2.Text = "Raw Wgt"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHeaderStat
        '
        Me.lblHeaderStat.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeaderStat.ForeColor = System.Drawing.Color.White
        Me.lblHeaderStat.Location = New System.Drawing.Point(76, 71)
        Me.lblHeaderStat.Name = "lblHeaderStat"
        Me.lblHeaderStat.Size = New System.Drawing.Size(42, 15)
        Me.lblHeaderStat.TabIndex = 53
        Me.lblHeaderStat.Text = "Up"
        Me.lblHeaderStat.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCalVal
        '
        Me.lblCalVal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCalVal.ForeColor = System.Drawing.Color.White
        Me.lblCalVal.Location = New System.Drawing.Point(76, 58)
        Me.lblCalVal.Name = "lblCalVal"
        Me.lblCalVal.Size = New System.Drawing.Size(42, 12)
        Me.lblCalVal.TabIndex = 51
        Me.lblCalVal.Text = "0"
        Me.lblCalVal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblRawVal
        '
        Me.lblRawVal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRawVal.ForeColor = System.Drawing.Color.White
        Me.lblRawVal.Location = New System.Drawing.Point(76, 39)
        Me.lblRawVal.Name = "lblRawVal"
        Me.lblRawVal.Size = New System.Drawing.Size(42, 14)
        Me.lblRawVal.TabIndex = 50
        Me.lblRawVal.Text = "0"
        Me.lblRawVal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlLEDDisp
        '
        Me.pnlLEDDisp.BackColor = System.Drawing.Color.Black
        Me.pnlLEDDisp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlLEDDisp.Controls.Add(Me.lblFAvgTons)
        Me.pnlLEDDisp.Controls.Add(Me.lblFieldArea)
        Me.pnlLEDDisp.Controls.Add(Me.lblFieldTons)
        Me.pnlLEDDisp.Controls.Add(Me.Label10)
        Me.pnlLEDDisp.Controls.Add(Me.Label12)
        Me.pnlLEDDisp.Controls.Add(Me.Label14)
        Me.pnlLEDDisp.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLEDDisp.Location = New System.Drawing.Point(180, 0)
        Me.pnlLEDDisp.Name = "pnlLEDDisp"
        Me.pnlLEDDisp.Size = New System.Drawing.Size(183, 106)
        Me.pnlLEDDisp.TabIndex = 51
        '
        'lblFAvgTons
        '
        Me.lblFAvgTons.BackColor = System.Drawing.Color.Black
        Me.lblFAvgTons.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFAvgTons.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFAvgTons.ForeColor = System.Drawing.Color.White
        Me.lblFAvgTons.Location = New System.Drawing.Point(100, -2)
        Me.lblFAvgTons.Name = "lblFAvgTons"
        Me.lblFAvgTons.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFAvgTons.Size = New System.Drawing.Size(79, 34)
        Me.lblFAvgTons.TabIndex = 35
        Me.lblFAvgTons.Text = "0.0"
        Me.lblFAvgTons.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblFieldArea
        '
        Me.lblFieldArea.BackColor = System.Drawing.Color.Black
        Me.lblFieldArea.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFieldArea.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFieldArea.ForeColor = System.Drawing.Color.White
        Me.lblFieldArea.Location = New System.Drawing.Point(100, 37)
        Me.lblFieldArea.Name = "lblFieldArea"
        Me.lblFieldArea.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFieldArea.Size = New System.Drawing.Size(79, 31)
        Me.lblFieldArea.TabIndex = 33
        Me.lblFieldArea.Text = "0.0"
        Me.lblFieldArea.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblFieldTons
        '
        Me.lblFieldTons.BackColor = System.Drawing.Color.Black
        Me.lblFieldTons.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFieldTons.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFieldTons.ForeColor = System.Drawing.Color.White
        Me.lblFieldTons.Location = New System.Drawing.Point(100, 75)
        Me.lblFieldTons.Name = "lblFieldTons"
        Me.lblFieldTons.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFieldTons.Size = New System.Drawing.Size(79, 27)
        Me.lblFieldTons.TabIndex = 37
        Me.lblFieldTons.Text = "0.0"
        Me.lblFieldTons.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Black
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(4, 79)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(98, 20)
        Me.Label10.TabIndex = 38
        Me.Label10.Text = "Field Tons"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Black
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.White
        Me.Label12.Location = New System.Drawing.Point(2, 3)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(98, 20)
        Me.Label12.TabIndex = 36
        Me.Label12.Text = "Field Yld"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Black
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.White
        Me.Label14.Location = New System.Drawing.Point(2, 42)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(98, 20)
        Me.Label14.TabIndex = 34
        Me.Label14.Text = "Field Acres"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Black
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.White
        Me.Label13.Location = New System.Drawing.Point(2, 20)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(40, 19)
        Me.Label13.TabIndex = 58
        Me.Label13.Text = "RPM"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLoadID
        '
        Me.lblLoadID.BackColor = System.Drawing.Color.Black
        Me.lblLoadID.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLoadID.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoadID.ForeColor = System.Drawing.Color.White
        Me.lblLoadID.Location = New System.Drawing.Point(76, 83)
        Me.lblLoadID.Name = "lblLoadID"
        Me.lblLoadID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLoadID.Size = New System.Drawing.Size(42, 20)
        Me.lblLoadID.TabIndex = 54
        Me.lblLoadID.Text = "100"
        Me.lblLoadID.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Black
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(3, 86)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(47, 14)
        Me.Label4.TabIndex = 53
        Me.Label4.Text = "Load"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Black
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.Panel7)
        Me.Panel2.Controls.Add(Me.pnlLEDDisp)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Controls.Add(Me.Panel1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(747, 110)
        Me.Panel2.TabIndex = 58
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.Black
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel7.Controls.Add(Me.Label9)
        Me.Panel7.Controls.Add(Me.lblHeaderStat)
        Me.Panel7.Controls.Add(Me.LabelYMInd)
        Me.Panel7.Controls.Add(Me.Label3)
        Me.Panel7.Controls.Add(Me.LabelFWInd)
        Me.Panel7.Controls.Add(Me.Label2)
        Me.Panel7.Controls.Add(Me.lblCalVal)
        Me.Panel7.Controls.Add(Me.LabelGPSInd)
        Me.Panel7.Controls.Add(Me.lblShaftRPM)
        Me.Panel7.Controls.Add(Me.lblRawVal)
        Me.Panel7.Controls.Add(Me.Label13)
        Me.Panel7.Controls.Add(Me.lblLoadID)
        Me.Panel7.Controls.Add(Me.Label4)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel7.Location = New System.Drawing.Point(386, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(131, 106)
        Me.Panel7.TabIndex = 59
        '
        'LabelYMInd
        '
        Me.LabelYMInd.BackColor = System.Drawing.Color.Red
        Me.LabelYMInd.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelYMInd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelYMInd.ForeColor = System.Drawing.Color.White
        Me.LabelYMInd.Location = New System.Drawing.Point(44, 5)
        Me.LabelYMInd.Name = "LabelYMInd"
        Me.LabelYMInd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelYMInd.Size = New System.Drawing.Size(30, 13)
        Me.LabelYMInd.TabIndex = 62
        Me.LabelYMInd.Text = "YM"
        Me.LabelYMInd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelFWInd
        '
        Me.LabelFWInd.BackColor = System.Drawing.Color.Red
        Me.LabelFWInd.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelFWInd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFWInd.ForeColor = System.Drawing.Color.White
        Me.LabelFWInd.Location = New System.Drawing.Point(88, 5)
        Me.LabelFWInd.Name = "LabelFWInd"
        Me.LabelFWInd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelFWInd.Size = New System.Drawing.Size(30, 13)
        Me.LabelFWInd.TabIndex = 61
        Me.LabelFWInd.Text = "FW"
        Me.LabelFWInd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelGPSInd
        '
        Me.LabelGPSInd.BackColor = System.Drawing.Color.Red
        Me.LabelGPSInd.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelGPSInd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelGPSInd.ForeColor = System.Drawing.Color.White
        Me.LabelGPSInd.Location = New System.Drawing.Point(0, 5)
        Me.LabelGPSInd.Name = "LabelGPSInd"
        Me.LabelGPSInd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelGPSInd.Size = New System.Drawing.Size(30, 13)
        Me.LabelGPSInd.TabIndex = 60
        Me.LabelGPSInd.Text = "GPS"
        Me.LabelGPSInd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblShaftRPM
        '
        Me.lblShaftRPM.BackColor = System.Drawing.Color.Black
        Me.lblShaftRPM.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShaftRPM.ForeColor = System.Drawing.Color.White
        Me.lblShaftRPM.Location = New System.Drawing.Point(76, 21)
        Me.lblShaftRPM.Name = "lblShaftRPM"
        Me.lblShaftRPM.Size = New System.Drawing.Size(42, 16)
        Me.lblShaftRPM.TabIndex = 59
        Me.lblShaftRPM.Text = "0"
        Me.lblShaftRPM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.MDC1)
        Me.Controls.Add(Me.pnlLeftDisp)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.ToolStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmMain"
        Me.Text = "Fieldline Truck Crop Yield Monitor"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.pnlLeftDisp.ResumeLayout(False)
        Me.pnlTruckSel.ResumeLayout(False)
        CType(Me.TrucksBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.YieldMonDataSet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.pnlDispWeight.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.pnlGPSDisp.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.pnlStartStop.ResumeLayout(False)
        CType(Me.CropBindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        CType(Me.FieldsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VarietiesBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.CropBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.pnlLEDDisp.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlLeftDisp As System.Windows.Forms.Panel
    Friend WithEvents pnlTruckSel As System.Windows.Forms.Panel
#Region " Properties "

    Public WithEvents lstTrucks As System.Windows.Forms.ListBox
    Friend WithEvents TrucksBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents YieldMonDataSet As BrabeRix.YieldMonDataSet
    Public WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents pnlDispWeight As System.Windows.Forms.Panel
    Public WithEvents lblTruckLeft As System.Windows.Forms.Label
    Public WithEvents lblTruckWeight As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Public WithEvents lblleftLoad As System.Windows.Forms.Label
    Public WithEvents lblThisTruck As System.Windows.Forms.Label
    Friend WithEvents pnlGPSDisp As System.Windows.Forms.Panel
    Friend WithEvents btnStopGPS As System.Windows.Forms.Button
    Friend WithEvents lblSpeed As System.Windows.Forms.Label
    Friend WithEvents lblHDOP As System.Windows.Forms.Label
    Friend WithEvents lblBadGPS As System.Windows.Forms.Label
    Friend WithEvents lblNumSats As System.Windows.Forms.Label
    Friend WithEvents lblHeading As System.Windows.Forms.Label
    Friend WithEvents pnlStartStop As System.Windows.Forms.Panel
    Public WithEvents btnLoads As System.Windows.Forms.Button
    Public WithEvents btnNextTruck As System.Windows.Forms.Button
    Public WithEvents ComboBoxCrops As System.Windows.Forms.ComboBox
    Friend WithEvents CropBindingSource1 As System.Windows.Forms.BindingSource
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents lblLoadAvgTons As System.Windows.Forms.Label
    Public WithEvents lblLoadArea As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents lblAvgTons As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents lblFAvgTonLab As System.Windows.Forms.Label
    Public WithEvents lblTonsLab As System.Windows.Forms.Label
    Public WithEvents ComboBoxFields As System.Windows.Forms.ComboBox
    Friend WithEvents FieldsBindingSource As System.Windows.Forms.BindingSource
    Public WithEvents lblFieldID As System.Windows.Forms.Label
    Friend WithEvents VarietiesBindingSource As System.Windows.Forms.BindingSource
    Public WithEvents ComboBoxVariety As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonZoomIn As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonZoomWindow As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonZoomOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MDC1 As RalbeFen.MapDisplayControl
    Friend WithEvents ToolStripButtonZoomAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents VarietiesTableAdapter As BrabeRix.YieldMonDataSetTableAdapters.VarietiesTableAdapter
    Friend WithEvents YMIndTimer As System.Windows.Forms.Timer
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents SysTimer As System.Windows.Forms.Timer
    Friend WithEvents CropBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents YMTimeOut As System.Windows.Forms.Timer
    Friend WithEvents FileWrite As System.Windows.Forms.Timer
    Friend WithEvents FieldStatsTableAdapter As BrabeRix.YieldMonDataSetTableAdapters.FieldStatsTableAdapter
    Friend WithEvents TrucksTableAdapter As BrabeRix.YieldMonDataSetTableAdapters.TrucksTableAdapter
    Friend WithEvents FieldsTableAdapter As BrabeRix.YieldMonDataSetTableAdapters.FieldsTableAdapter
    Friend WithEvents CropTableAdapter As BrabeRix.YieldMonDataSetTableAdapters.CropTableAdapter
    Friend WithEvents GPSTimeOut As System.Windows.Forms.Timer
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents pnlLEDDisp As System.Windows.Forms.Panel
    Public WithEvents lblFAvgTons As System.Windows.Forms.Label
    Public WithEvents lblFieldArea As System.Windows.Forms.Label
    Public WithEvents lblFieldTons As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents lblLoadID As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Public WithEvents btnDown As System.Windows.Forms.Button
    Public WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonMinimize As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lblHeaderStat As System.Windows.Forms.Label
    Friend WithEvents lblCalVal As System.Windows.Forms.Label
    Friend WithEvents lblRawVal As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Public WithEvents LabelYMInd As System.Windows.Forms.Label
    Public WithEvents LabelFWInd As System.Windows.Forms.Label
    Public WithEvents LabelGPSInd As System.Windows.Forms.Label
    Friend WithEvents lblShaftRPM As System.Windows.Forms.Label
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents btnStartGPS As System.Windows.Forms.Button
    Friend WithEvents ToolStripButtonSettings As System.Windows.Forms.ToolStripButton
#End Region

End Class
