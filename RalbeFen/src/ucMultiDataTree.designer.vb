<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucMultiDataTree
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tabFieldData = New System.Windows.Forms.TabPage()
        Me.FieldDataTree = New RalbeFen.ucDataTree()
        Me.tabCountyData = New System.Windows.Forms.TabPage()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.CountyDataTree = New RalbeFen.ucDataTree()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cb_WebServices = New System.Windows.Forms.ComboBox()
        Me.tabImagery = New System.Windows.Forms.TabPage()
        Me.SatelliteImageTree = New RalbeFen.ucDataTree()
        Me.TabControl1.SuspendLayout()
        Me.tabFieldData.SuspendLayout()
        Me.tabCountyData.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.tabImagery.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.TabControl1.Controls.Add(Me.tabFieldData)
        Me.TabControl1.Controls.Add(Me.tabCountyData)
        Me.TabControl1.Controls.Add(Me.tabImagery)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.ItemSize = New System.Drawing.Size(100, 36)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(316, 492)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl1.TabIndex = 1
        '
        'tabFieldData
        '
        Me.tabFieldData.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.tabFieldData.Controls.Add(Me.FieldDataTree)
        Me.tabFieldData.Location = New System.Drawing.Point(4, 40)
        Me.tabFieldData.Name = "tabFieldData"
        Me.tabFieldData.Padding = New System.Windows.Forms.Padding(3)
        Me.tabFieldData.Size = New System.Drawing.Size(308, 448)
        Me.tabFieldData.TabIndex = 0
        Me.tabFieldData.Text = "Field Data"
        '
        'FieldDataTree
        '
        Me.FieldDataTree.AllowDrop = True
        Me.FieldDataTree.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FieldDataTree.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.FieldDataTree.DestMapControl = Nothing
        Me.FieldDataTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FieldDataTree.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FieldDataTree.GridEnabled = False
        Me.FieldDataTree.Location = New System.Drawing.Point(3, 3)
        Me.FieldDataTree.MappingService = Nothing
        Me.FieldDataTree.Margin = New System.Windows.Forms.Padding(4)
        Me.FieldDataTree.Name = "FieldDataTree"
        Me.FieldDataTree.Padding = New System.Windows.Forms.Padding(1, 2, 2, 2)
        Me.FieldDataTree.SecondaryMap = Nothing
        Me.FieldDataTree.Size = New System.Drawing.Size(302, 442)
        Me.FieldDataTree.TabIndex = 0
        Me.FieldDataTree.TreeStartPath = "\"
        '
        'tabCountyData
        '
        Me.tabCountyData.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.tabCountyData.Controls.Add(Me.Panel2)
        Me.tabCountyData.Controls.Add(Me.Panel1)
        Me.tabCountyData.Location = New System.Drawing.Point(4, 40)
        Me.tabCountyData.Name = "tabCountyData"
        Me.tabCountyData.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCountyData.Size = New System.Drawing.Size(308, 448)
        Me.tabCountyData.TabIndex = 1
        Me.tabCountyData.Text = "County Data"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.CountyDataTree)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 37)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(302, 408)
        Me.Panel2.TabIndex = 3
        '
        'CountyDataTree
        '
        Me.CountyDataTree.AllowDrop = True
        Me.CountyDataTree.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.CountyDataTree.DestMapControl = Nothing
        Me.CountyDataTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CountyDataTree.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CountyDataTree.GridEnabled = False
        Me.CountyDataTree.Location = New System.Drawing.Point(0, 0)
        Me.CountyDataTree.MappingService = Nothing
        Me.CountyDataTree.Margin = New System.Windows.Forms.Padding(4)
        Me.CountyDataTree.Name = "CountyDataTree"
        Me.CountyDataTree.Padding = New System.Windows.Forms.Padding(1, 2, 2, 2)
        Me.CountyDataTree.SecondaryMap = Nothing
        Me.CountyDataTree.Size = New System.Drawing.Size(302, 408)
        Me.CountyDataTree.TabIndex = 1
        Me.CountyDataTree.TreeStartPath = "\"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.cb_WebServices)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(302, 34)
        Me.Panel1.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Web Layers"
        '
        'cb_WebServices
        '
        Me.cb_WebServices.FormattingEnabled = True
        Me.cb_WebServices.Location = New System.Drawing.Point(117, 6)
        Me.cb_WebServices.Margin = New System.Windows.Forms.Padding(2)
        Me.cb_WebServices.Name = "cb_WebServices"
        Me.cb_WebServices.Size = New System.Drawing.Size(164, 21)
        Me.cb_WebServices.TabIndex = 0
        '
        'tabImagery
        '
        Me.tabImagery.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.tabImagery.Controls.Add(Me.SatelliteImageTree)
        Me.tabImagery.Location = New System.Drawing.Point(4, 40)
        Me.tabImagery.Name = "tabImagery"
        Me.tabImagery.Size = New System.Drawing.Size(308, 448)
        Me.tabImagery.TabIndex = 2
        Me.tabImagery.Text = "Imagery"
        '
        'SatelliteImageTree
        '
        Me.SatelliteImageTree.AllowDrop = True
        Me.SatelliteImageTree.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.SatelliteImageTree.DestMapControl = Nothing
        Me.SatelliteImageTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SatelliteImageTree.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SatelliteImageTree.GridEnabled = False
        Me.SatelliteImageTree.Location = New System.Drawing.Point(0, 0)
        Me.SatelliteImageTree.MappingService = Nothing
        Me.SatelliteImageTree.Margin = New System.Windows.Forms.Padding(4)
        Me.SatelliteImageTree.Name = "SatelliteImageTree"
        Me.SatelliteImageTree.Padding = New System.Windows.Forms.Padding(1)
        Me.SatelliteImageTree.SecondaryMap = Nothing
        Me.SatelliteImageTree.Size = New System.Drawing.Size(308, 448)
        Me.SatelliteImageTree.TabIndex = 1
        Me.SatelliteImageTree.TreeStartPath = "\"
        '
        'ucMultiDataTree
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "ucMultiDataTree"
        Me.Size = New System.Drawing.Size(316, 492)
        Me.TabControl1.ResumeLayout(False)
        Me.tabFieldData.ResumeLayout(False)
        Me.tabCountyData.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.tabImagery.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabFieldData As System.Windows.Forms.TabPage
    Public WithEvents FieldDataTree As RalbeFen.ucDataTree
    Friend WithEvents tabCountyData As System.Windows.Forms.TabPage
    Public WithEvents CountyDataTree As RalbeFen.ucDataTree
    Friend WithEvents tabImagery As System.Windows.Forms.TabPage
    Public WithEvents SatelliteImageTree As RalbeFen.ucDataTree
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cb_WebServices As System.Windows.Forms.ComboBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label


End Class
