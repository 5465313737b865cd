Namespace GeoStatisticalTool
Partial Class frmKriging
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer = Nothing

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.pictureBox1 = New System.Windows.Forms.PictureBox
        Me.groupBox1 = New System.Windows.Forms.GroupBox
        Me.progressBar1 = New System.Windows.Forms.ProgressBar
        Me.ProgressLabel = New System.Windows.Forms.Label
        Me.ProgressTextbox = New System.Windows.Forms.TextBox
        Me.uxOutputInterpolation = New System.Windows.Forms.DataGridView
        Me.uxErrorResult = New System.Windows.Forms.TextBox
        Me.uxRegression = New System.Windows.Forms.Label
        Me.uxPredicted = New System.Windows.Forms.RadioButton
        Me.uxStdError = New System.Windows.Forms.RadioButton
        Me.uxError = New System.Windows.Forms.RadioButton
        Me.uxShowSearchDirection = New System.Windows.Forms.CheckBox
        Me.TabControl1 = New DevComponents.DotNetBar.TabControl
        Me.TabControlPanel1 = New DevComponents.DotNetBar.TabControlPanel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBoxKrigingRes = New System.Windows.Forms.TextBox
        Me.ButtonCreateGrid = New System.Windows.Forms.Button
        Me.label11 = New System.Windows.Forms.Label
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.TabItem1 = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel2 = New DevComponents.DotNetBar.TabControlPanel
        Me.TabItem2 = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel4 = New DevComponents.DotNetBar.TabControlPanel
        Me.TabItem4 = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.uxSearchNeighborhoodControl1 = New RalbeFen.GeoStatisticalTool.Forms.SearchNeighborhoodControl
        Me.uxLag = New RalbeFen.GeoStatisticalTool.Forms.LagControl
        Me.TheoreticalModelControl1 = New RalbeFen.GeoStatisticalTool.Forms.TheoreticalModelControl
        Me.AnisotropyControl1 = New RalbeFen.GeoStatisticalTool.Forms.AnisotropyControl
        Me.ComboBoxPixRes = New System.Windows.Forms.ComboBox
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupBox1.SuspendLayout()
        CType(Me.uxOutputInterpolation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabControlPanel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabControlPanel2.SuspendLayout()
        Me.TabControlPanel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'pictureBox1
        '
        Me.pictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pictureBox1.Location = New System.Drawing.Point(26, 17)
        Me.pictureBox1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pictureBox1.Name = "pictureBox1"
        Me.pictureBox1.Size = New System.Drawing.Size(824, 307)
        Me.pictureBox1.TabIndex = 6
        Me.pictureBox1.TabStop = False
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.progressBar1)
        Me.groupBox1.Controls.Add(Me.ProgressLabel)
        Me.groupBox1.Controls.Add(Me.ProgressTextbox)
        Me.groupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupBox1.Location = New System.Drawing.Point(397, 231)
        Me.groupBox1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.groupBox1.Size = New System.Drawing.Size(458, 619)
        Me.groupBox1.TabIndex = 11
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "Progress"
        '
        'progressBar1
        '
        Me.progressBar1.Location = New System.Drawing.Point(14, 425)
        Me.progressBar1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.progressBar1.MaximumSize = New System.Drawing.Size(508, 35)
        Me.progressBar1.Name = "progressBar1"
        Me.progressBar1.Size = New System.Drawing.Size(487, 27)
        Me.progressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.progressBar1.TabIndex = 13
        Me.progressBar1.Visible = False
        '
        'ProgressLabel
        '
        Me.ProgressLabel.AutoSize = True
        Me.ProgressLabel.Location = New System.Drawing.Point(14, 400)
        Me.ProgressLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ProgressLabel.Name = "ProgressLabel"
        Me.ProgressLabel.Size = New System.Drawing.Size(84, 20)
        Me.ProgressLabel.TabIndex = 12
        Me.ProgressLabel.Text = "Progress..."
        Me.ProgressLabel.Visible = False
        '
        'ProgressTextbox
        '
        Me.ProgressTextbox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressTextbox.Location = New System.Drawing.Point(9, 29)
        Me.ProgressTextbox.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ProgressTextbox.Multiline = True
        Me.ProgressTextbox.Name = "ProgressTextbox"
        Me.ProgressTextbox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ProgressTextbox.Size = New System.Drawing.Size(432, 348)
        Me.ProgressTextbox.TabIndex = 11
        Me.ProgressTextbox.WordWrap = False
        '
        'uxOutputInterpolation
        '
        Me.uxOutputInterpolation.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.uxOutputInterpolation.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.uxOutputInterpolation.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.uxOutputInterpolation.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.uxOutputInterpolation.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.uxOutputInterpolation.Location = New System.Drawing.Point(22, 29)
        Me.uxOutputInterpolation.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.uxOutputInterpolation.Name = "uxOutputInterpolation"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!)
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.uxOutputInterpolation.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.uxOutputInterpolation.RowHeadersVisible = False
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.uxOutputInterpolation.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.uxOutputInterpolation.Size = New System.Drawing.Size(501, 242)
        Me.uxOutputInterpolation.TabIndex = 16
        '
        'uxErrorResult
        '
        Me.uxErrorResult.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.uxErrorResult.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!)
        Me.uxErrorResult.Location = New System.Drawing.Point(22, 406)
        Me.uxErrorResult.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.uxErrorResult.Multiline = True
        Me.uxErrorResult.Name = "uxErrorResult"
        Me.uxErrorResult.Size = New System.Drawing.Size(501, 297)
        Me.uxErrorResult.TabIndex = 18
        '
        'uxRegression
        '
        Me.uxRegression.AutoSize = True
        Me.uxRegression.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.uxRegression.Location = New System.Drawing.Point(38, 332)
        Me.uxRegression.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.uxRegression.Name = "uxRegression"
        Me.uxRegression.Size = New System.Drawing.Size(94, 20)
        Me.uxRegression.TabIndex = 19
        Me.uxRegression.Text = "Regression"
        '
        'uxPredicted
        '
        Me.uxPredicted.AutoSize = True
        Me.uxPredicted.Checked = True
        Me.uxPredicted.Location = New System.Drawing.Point(22, 371)
        Me.uxPredicted.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.uxPredicted.Name = "uxPredicted"
        Me.uxPredicted.Size = New System.Drawing.Size(101, 24)
        Me.uxPredicted.TabIndex = 20
        Me.uxPredicted.TabStop = True
        Me.uxPredicted.Text = "Predicted"
        Me.uxPredicted.UseVisualStyleBackColor = True
        '
        'uxStdError
        '
        Me.uxStdError.AutoSize = True
        Me.uxStdError.Location = New System.Drawing.Point(216, 371)
        Me.uxStdError.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.uxStdError.Name = "uxStdError"
        Me.uxStdError.Size = New System.Drawing.Size(139, 24)
        Me.uxStdError.TabIndex = 22
        Me.uxStdError.Text = "Standard Error"
        Me.uxStdError.UseVisualStyleBackColor = True
        '
        'uxError
        '
        Me.uxError.AutoSize = True
        Me.uxError.Location = New System.Drawing.Point(136, 371)
        Me.uxError.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.uxError.Name = "uxError"
        Me.uxError.Size = New System.Drawing.Size(69, 24)
        Me.uxError.TabIndex = 21
        Me.uxError.Text = "Error"
        Me.uxError.UseVisualStyleBackColor = True
        '
        'uxShowSearchDirection
        '
        Me.uxShowSearchDirection.AutoSize = True
        Me.uxShowSearchDirection.Location = New System.Drawing.Point(434, 348)
        Me.uxShowSearchDirection.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.uxShowSearchDirection.Name = "uxShowSearchDirection"
        Me.uxShowSearchDirection.Size = New System.Drawing.Size(149, 24)
        Me.uxShowSearchDirection.TabIndex = 23
        Me.uxShowSearchDirection.Text = "SearchDirection"
        Me.uxShowSearchDirection.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.CanReorderTabs = True
        Me.TabControl1.Controls.Add(Me.TabControlPanel1)
        Me.TabControl1.Controls.Add(Me.TabControlPanel2)
        Me.TabControl1.Controls.Add(Me.TabControlPanel4)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedTabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.TabControl1.SelectedTabIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(992, 852)
        Me.TabControl1.Style = DevComponents.DotNetBar.eTabStripStyle.VS2005Dock
        Me.TabControl1.TabAlignment = DevComponents.DotNetBar.eTabStripAlignment.Left
        Me.TabControl1.TabIndex = 24
        Me.TabControl1.TabLayoutType = DevComponents.DotNetBar.eTabLayoutType.FixedWithNavigationBox
        Me.TabControl1.Tabs.Add(Me.TabItem1)
        Me.TabControl1.Tabs.Add(Me.TabItem2)
        Me.TabControl1.Tabs.Add(Me.TabItem4)
        Me.TabControl1.Text = "TabControl1"
        '
        'TabControlPanel1
        '
        Me.TabControlPanel1.Controls.Add(Me.groupBox1)
        Me.TabControlPanel1.Controls.Add(Me.GroupBox2)
        Me.TabControlPanel1.Controls.Add(Me.ListView1)
        Me.TabControlPanel1.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TabControlPanel1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabControlPanel1.Name = "TabControlPanel1"
        Me.TabControlPanel1.Padding = New System.Windows.Forms.Padding(2)
        Me.TabControlPanel1.Size = New System.Drawing.Size(857, 852)
        Me.TabControlPanel1.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.TabControlPanel1.Style.BackColor2.Color = System.Drawing.Color.White
        Me.TabControlPanel1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel1.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(172, Byte), Integer), CType(CType(168, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.TabControlPanel1.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
                    Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel1.Style.GradientAngle = 180
        Me.TabControlPanel1.TabIndex = 1
        Me.TabControlPanel1.TabItem = Me.TabItem1
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ComboBoxPixRes)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.TextBoxKrigingRes)
        Me.GroupBox2.Controls.Add(Me.ButtonCreateGrid)
        Me.GroupBox2.Controls.Add(Me.label11)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Location = New System.Drawing.Point(397, 2)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox2.Size = New System.Drawing.Size(458, 229)
        Me.GroupBox2.TabIndex = 16
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Output Grid"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(126, 102)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(137, 20)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = "Kriging Resolution"
        Me.Label1.Visible = False
        '
        'TextBoxKrigingRes
        '
        Me.TextBoxKrigingRes.Location = New System.Drawing.Point(288, 99)
        Me.TextBoxKrigingRes.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TextBoxKrigingRes.Name = "TextBoxKrigingRes"
        Me.TextBoxKrigingRes.Size = New System.Drawing.Size(65, 26)
        Me.TextBoxKrigingRes.TabIndex = 34
        '
        'ButtonCreateGrid
        '
        Me.ButtonCreateGrid.Location = New System.Drawing.Point(155, 152)
        Me.ButtonCreateGrid.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ButtonCreateGrid.Name = "ButtonCreateGrid"
        Me.ButtonCreateGrid.Size = New System.Drawing.Size(158, 35)
        Me.ButtonCreateGrid.TabIndex = 27
        Me.ButtonCreateGrid.Text = "Create Grids"
        Me.ButtonCreateGrid.UseVisualStyleBackColor = True
        '
        'label11
        '
        Me.label11.AutoSize = True
        Me.label11.Location = New System.Drawing.Point(115, 44)
        Me.label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.label11.Name = "label11"
        Me.label11.Size = New System.Drawing.Size(138, 20)
        Me.label11.TabIndex = 32
        Me.label11.Text = "Output Resolution"
        '
        'ListView1
        '
        Me.ListView1.CheckBoxes = True
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Left
        Me.ListView1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.Location = New System.Drawing.Point(2, 2)
        Me.ListView1.Margin = New System.Windows.Forms.Padding(4)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(395, 848)
        Me.ListView1.TabIndex = 25
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Source Column"
        Me.ColumnHeader1.Width = 269
        '
        'TabItem1
        '
        Me.TabItem1.AttachedControl = Me.TabControlPanel1
        Me.TabItem1.Name = "TabItem1"
        Me.TabItem1.Text = "Default Output"
        '
        'TabControlPanel2
        '
        Me.TabControlPanel2.Controls.Add(Me.uxSearchNeighborhoodControl1)
        Me.TabControlPanel2.Controls.Add(Me.pictureBox1)
        Me.TabControlPanel2.Controls.Add(Me.uxShowSearchDirection)
        Me.TabControlPanel2.Controls.Add(Me.uxLag)
        Me.TabControlPanel2.Controls.Add(Me.TheoreticalModelControl1)
        Me.TabControlPanel2.Controls.Add(Me.AnisotropyControl1)
        Me.TabControlPanel2.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TabControlPanel2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabControlPanel2.Name = "TabControlPanel2"
        Me.TabControlPanel2.Padding = New System.Windows.Forms.Padding(2)
        Me.TabControlPanel2.Size = New System.Drawing.Size(857, 852)
        Me.TabControlPanel2.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.TabControlPanel2.Style.BackColor2.Color = System.Drawing.Color.White
        Me.TabControlPanel2.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel2.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(172, Byte), Integer), CType(CType(168, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.TabControlPanel2.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
                    Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel2.Style.GradientAngle = 180
        Me.TabControlPanel2.TabIndex = 2
        Me.TabControlPanel2.TabItem = Me.TabItem2
        '
        'TabItem2
        '
        Me.TabItem2.AttachedControl = Me.TabControlPanel2
        Me.TabItem2.Name = "TabItem2"
        Me.TabItem2.Text = "Semivariogram"
        '
        'TabControlPanel4
        '
        Me.TabControlPanel4.Controls.Add(Me.uxOutputInterpolation)
        Me.TabControlPanel4.Controls.Add(Me.uxPredicted)
        Me.TabControlPanel4.Controls.Add(Me.uxErrorResult)
        Me.TabControlPanel4.Controls.Add(Me.uxStdError)
        Me.TabControlPanel4.Controls.Add(Me.uxError)
        Me.TabControlPanel4.Controls.Add(Me.uxRegression)
        Me.TabControlPanel4.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel4.Location = New System.Drawing.Point(0, 0)
        Me.TabControlPanel4.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabControlPanel4.Name = "TabControlPanel4"
        Me.TabControlPanel4.Padding = New System.Windows.Forms.Padding(2)
        Me.TabControlPanel4.Size = New System.Drawing.Size(857, 852)
        Me.TabControlPanel4.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.TabControlPanel4.Style.BackColor2.Color = System.Drawing.Color.White
        Me.TabControlPanel4.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel4.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(172, Byte), Integer), CType(CType(168, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.TabControlPanel4.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
                    Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel4.Style.GradientAngle = 180
        Me.TabControlPanel4.TabIndex = 4
        Me.TabControlPanel4.TabItem = Me.TabItem4
        '
        'TabItem4
        '
        Me.TabItem4.AttachedControl = Me.TabControlPanel4
        Me.TabItem4.Name = "TabItem4"
        Me.TabItem4.Text = "Output Statistics"
        '
        'uxSearchNeighborhoodControl1
        '
        Me.uxSearchNeighborhoodControl1.Az = 0
        Me.uxSearchNeighborhoodControl1.Location = New System.Drawing.Point(492, 532)
        Me.uxSearchNeighborhoodControl1.MajorR = 0
        Me.uxSearchNeighborhoodControl1.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.uxSearchNeighborhoodControl1.MaxN = 12
        Me.uxSearchNeighborhoodControl1.MinN = 10
        Me.uxSearchNeighborhoodControl1.MinorR = 0
        Me.uxSearchNeighborhoodControl1.Name = "uxSearchNeighborhoodControl1"
        Me.uxSearchNeighborhoodControl1.Size = New System.Drawing.Size(328, 317)
        Me.uxSearchNeighborhoodControl1.TabIndex = 24
        Me.uxSearchNeighborhoodControl1.Type = RalbeFen.GeoStatisticalTool.Forms.SearchNeighborhoodEnum.Standard
        '
        'uxLag
        '
        Me.uxLag.LagSize = ""
        Me.uxLag.Location = New System.Drawing.Point(56, 348)
        Me.uxLag.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.uxLag.Name = "uxLag"
        Me.uxLag.NumberOfLags = ""
        Me.uxLag.Size = New System.Drawing.Size(346, 178)
        Me.uxLag.Spatial = Nothing
        Me.uxLag.TabIndex = 14
        Me.uxLag.Tolerance = ""
        '
        'TheoreticalModelControl1
        '
        Me.TheoreticalModelControl1.Anysotropy = False
        Me.TheoreticalModelControl1.Azimuth = "0"
        Me.TheoreticalModelControl1.KrigingModel = Nothing
        Me.TheoreticalModelControl1.Location = New System.Drawing.Point(56, 551)
        Me.TheoreticalModelControl1.MajorRange = ""
        Me.TheoreticalModelControl1.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.TheoreticalModelControl1.MinorRange = ""
        Me.TheoreticalModelControl1.Name = "TheoreticalModelControl1"
        Me.TheoreticalModelControl1.Nugget = ""
        Me.TheoreticalModelControl1.Sill = ""
        Me.TheoreticalModelControl1.Size = New System.Drawing.Size(306, 298)
        Me.TheoreticalModelControl1.TabIndex = 13
        Me.TheoreticalModelControl1.TheoreticalModel = Nothing
        '
        'AnisotropyControl1
        '
        Me.AnisotropyControl1.Location = New System.Drawing.Point(596, 346)
        Me.AnisotropyControl1.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.AnisotropyControl1.Name = "AnisotropyControl1"
        Me.AnisotropyControl1.Size = New System.Drawing.Size(225, 177)
        Me.AnisotropyControl1.TabIndex = 17
        Me.AnisotropyControl1.Visible = False
        '
        'ComboBoxPixRes
        '
        Me.ComboBoxPixRes.FormattingEnabled = True
        Me.ComboBoxPixRes.Items.AddRange(New Object() {"1", "2", "5", "10", "20", "30"})
        Me.ComboBoxPixRes.Location = New System.Drawing.Point(260, 44)
        Me.ComboBoxPixRes.Name = "ComboBoxPixRes"
        Me.ComboBoxPixRes.Size = New System.Drawing.Size(93, 28)
        Me.ComboBoxPixRes.TabIndex = 36
        '
        'frmKriging
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(992, 852)
        Me.Controls.Add(Me.TabControl1)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MinimumSize = New System.Drawing.Size(439, 739)
        Me.Name = "frmKriging"
        Me.Text = "Ordinary Kriging "
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        CType(Me.uxOutputInterpolation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabControlPanel1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabControlPanel2.ResumeLayout(False)
        Me.TabControlPanel2.PerformLayout()
        Me.TabControlPanel4.ResumeLayout(False)
        Me.TabControlPanel4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private pictureBox1 As System.Windows.Forms.PictureBox
    Private groupBox1 As System.Windows.Forms.GroupBox
    Friend ProgressTextbox As System.Windows.Forms.TextBox
    Friend progressBar1 As System.Windows.Forms.ProgressBar
    Friend ProgressLabel As System.Windows.Forms.Label
    Friend WithEvents TheoreticalModelControl1 As RalbeFen.GeoStatisticalTool.Forms.TheoreticalModelControl
    Friend WithEvents uxLag As RalbeFen.GeoStatisticalTool.Forms.LagControl
    Friend WithEvents uxOutputInterpolation As System.Windows.Forms.DataGridView
    Friend WithEvents AnisotropyControl1 As RalbeFen.GeoStatisticalTool.Forms.AnisotropyControl
    Friend WithEvents uxErrorResult As System.Windows.Forms.TextBox
    Friend WithEvents uxRegression As System.Windows.Forms.Label
    Friend WithEvents uxPredicted As System.Windows.Forms.RadioButton
    Friend WithEvents uxStdError As System.Windows.Forms.RadioButton
    Friend WithEvents uxError As System.Windows.Forms.RadioButton
    Friend WithEvents uxShowSearchDirection As System.Windows.Forms.CheckBox
    Friend WithEvents TabControl1 As DevComponents.DotNetBar.TabControl
    Friend WithEvents TabControlPanel1 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TabItem1 As DevComponents.DotNetBar.TabItem
    Friend WithEvents TabControlPanel4 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents TabItem4 As DevComponents.DotNetBar.TabItem
    Friend WithEvents TabControlPanel2 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents uxSearchNeighborhoodControl1 As RalbeFen.GeoStatisticalTool.Forms.SearchNeighborhoodControl
    Friend WithEvents TabItem2 As DevComponents.DotNetBar.TabItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxKrigingRes As System.Windows.Forms.TextBox
    Public WithEvents ButtonCreateGrid As System.Windows.Forms.Button
    Friend WithEvents label11 As System.Windows.Forms.Label
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ComboBoxPixRes As System.Windows.Forms.ComboBox
End Class
End Namespace
