<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogCreateNewSHP
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.FBD1 = New System.Windows.Forms.FolderBrowserDialog
        Me.txtNewLayerName = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.txtFillColor = New System.Windows.Forms.TextBox
        Me.rbFillColor = New System.Windows.Forms.RadioButton
        Me.txtLineColor = New System.Windows.Forms.TextBox
        Me.chkFillPolys = New System.Windows.Forms.CheckBox
        Me.rbLineColor = New System.Windows.Forms.RadioButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.txtColBlack = New System.Windows.Forms.TextBox
        Me.txtColLime = New System.Windows.Forms.TextBox
        Me.txtColAqua = New System.Windows.Forms.TextBox
        Me.txtColVio = New System.Windows.Forms.TextBox
        Me.txtColYel = New System.Windows.Forms.TextBox
        Me.txtColTeal = New System.Windows.Forms.TextBox
        Me.txtColLVio = New System.Windows.Forms.TextBox
        Me.txtColOrng = New System.Windows.Forms.TextBox
        Me.txtColDGreen = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtColBlue = New System.Windows.Forms.TextBox
        Me.txtColRed = New System.Windows.Forms.TextBox
        Me.txtColLGreen = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.radArea = New System.Windows.Forms.RadioButton
        Me.radLine = New System.Windows.Forms.RadioButton
        Me.radPoint = New System.Windows.Forms.RadioButton
        Me.btnCreateLayer = New System.Windows.Forms.Button
        Me.grpDBInfo = New System.Windows.Forms.GroupBox
        Me.btnClear = New System.Windows.Forms.Button
        Me.lblTemplates = New System.Windows.Forms.Label
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.lstFlds = New System.Windows.Forms.ListView
        Me.colFieldName = New System.Windows.Forms.ColumnHeader
        Me.ColDataType = New System.Windows.Forms.ColumnHeader
        Me.ColWidth = New System.Windows.Forms.ColumnHeader
        Me.DecPoints = New System.Windows.Forms.ColumnHeader
        Me.btnSaveTemplate = New System.Windows.Forms.Button
        Me.btnAddField = New System.Windows.Forms.Button
        Me.lblDestFolder = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.NumericUpDownLineWidth = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.grpDBInfo.SuspendLayout()
        CType(Me.NumericUpDownLineWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(467, 6)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(115, 29)
        Me.btnBrowse.TabIndex = 1
        Me.btnBrowse.Text = "Browse"
        '
        'txtNewLayerName
        '
        Me.txtNewLayerName.Location = New System.Drawing.Point(101, 129)
        Me.txtNewLayerName.Name = "txtNewLayerName"
        Me.txtNewLayerName.Size = New System.Drawing.Size(422, 26)
        Me.txtNewLayerName.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(101, 101)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(422, 23)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "New Layer Name"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.NumericUpDownLineWidth)
        Me.Panel2.Controls.Add(Me.txtFillColor)
        Me.Panel2.Controls.Add(Me.rbFillColor)
        Me.Panel2.Controls.Add(Me.txtLineColor)
        Me.Panel2.Controls.Add(Me.chkFillPolys)
        Me.Panel2.Controls.Add(Me.rbLineColor)
        Me.Panel2.Location = New System.Drawing.Point(13, 167)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(316, 117)
        Me.Panel2.TabIndex = 7
        '
        'txtFillColor
        '
        Me.txtFillColor.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!)
        Me.txtFillColor.Location = New System.Drawing.Point(150, 44)
        Me.txtFillColor.Name = "txtFillColor"
        Me.txtFillColor.Size = New System.Drawing.Size(39, 21)
        Me.txtFillColor.TabIndex = 0
        '
        'rbFillColor
        '
        Me.rbFillColor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.rbFillColor.Location = New System.Drawing.Point(13, 44)
        Me.rbFillColor.Name = "rbFillColor"
        Me.rbFillColor.Size = New System.Drawing.Size(121, 23)
        Me.rbFillColor.TabIndex = 1
        Me.rbFillColor.Text = "Fill Color"
        '
        'txtLineColor
        '
        Me.txtLineColor.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!)
        Me.txtLineColor.Location = New System.Drawing.Point(150, 9)
        Me.txtLineColor.Name = "txtLineColor"
        Me.txtLineColor.Size = New System.Drawing.Size(39, 21)
        Me.txtLineColor.TabIndex = 2
        '
        'chkFillPolys
        '
        Me.chkFillPolys.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkFillPolys.Location = New System.Drawing.Point(13, 79)
        Me.chkFillPolys.Name = "chkFillPolys"
        Me.chkFillPolys.Size = New System.Drawing.Size(112, 23)
        Me.chkFillPolys.TabIndex = 3
        Me.chkFillPolys.Text = "Fill Areas"
        '
        'rbLineColor
        '
        Me.rbLineColor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.rbLineColor.Location = New System.Drawing.Point(13, 12)
        Me.rbLineColor.Name = "rbLineColor"
        Me.rbLineColor.Size = New System.Drawing.Size(121, 23)
        Me.rbLineColor.TabIndex = 4
        Me.rbLineColor.Text = "Line Color"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txtColBlack)
        Me.Panel1.Controls.Add(Me.txtColLime)
        Me.Panel1.Controls.Add(Me.txtColAqua)
        Me.Panel1.Controls.Add(Me.txtColVio)
        Me.Panel1.Controls.Add(Me.txtColYel)
        Me.Panel1.Controls.Add(Me.txtColTeal)
        Me.Panel1.Controls.Add(Me.txtColLVio)
        Me.Panel1.Controls.Add(Me.txtColOrng)
        Me.Panel1.Controls.Add(Me.txtColDGreen)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.txtColBlue)
        Me.Panel1.Controls.Add(Me.txtColRed)
        Me.Panel1.Controls.Add(Me.txtColLGreen)
        Me.Panel1.Location = New System.Drawing.Point(346, 167)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(141, 117)
        Me.Panel1.TabIndex = 9
        '
        'txtColBlack
        '
        Me.txtColBlack.BackColor = System.Drawing.Color.Black
        Me.txtColBlack.Font = New System.Drawing.Font("Microsoft Sans Serif", 2.0!)
        Me.txtColBlack.Location = New System.Drawing.Point(112, 88)
        Me.txtColBlack.Name = "txtColBlack"
        Me.txtColBlack.Size = New System.Drawing.Size(19, 12)
        Me.txtColBlack.TabIndex = 0
        '
        'txtColLime
        '
        Me.txtColLime.BackColor = System.Drawing.Color.Lime
        Me.txtColLime.Font = New System.Drawing.Font("Microsoft Sans Serif", 2.0!)
        Me.txtColLime.Location = New System.Drawing.Point(112, 32)
        Me.txtColLime.Name = "txtColLime"
        Me.txtColLime.Size = New System.Drawing.Size(19, 12)
        Me.txtColLime.TabIndex = 1
        '
        'txtColAqua
        '
        Me.txtColAqua.BackColor = System.Drawing.Color.Aqua
        Me.txtColAqua.Font = New System.Drawing.Font("Microsoft Sans Serif", 2.0!)
        Me.txtColAqua.Location = New System.Drawing.Point(112, 61)
        Me.txtColAqua.Name = "txtColAqua"
        Me.txtColAqua.Size = New System.Drawing.Size(19, 12)
        Me.txtColAqua.TabIndex = 2
        '
        'txtColVio
        '
        Me.txtColVio.BackColor = System.Drawing.Color.Purple
        Me.txtColVio.Font = New System.Drawing.Font("Microsoft Sans Serif", 2.0!)
        Me.txtColVio.Location = New System.Drawing.Point(80, 88)
        Me.txtColVio.Name = "txtColVio"
        Me.txtColVio.Size = New System.Drawing.Size(19, 12)
        Me.txtColVio.TabIndex = 3
        '
        'txtColYel
        '
        Me.txtColYel.BackColor = System.Drawing.Color.Yellow
        Me.txtColYel.Font = New System.Drawing.Font("Microsoft Sans Serif", 2.0!)
        Me.txtColYel.Location = New System.Drawing.Point(80, 32)
        Me.txtColYel.Name = "txtColYel"
        Me.txtColYel.Size = New System.Drawing.Size(19, 12)
        Me.txtColYel.TabIndex = 4
        '
        'txtColTeal
        '
        Me.txtColTeal.BackColor = System.Drawing.Color.Teal
        Me.txtColTeal.Font = New System.Drawing.Font("Microsoft Sans Serif", 2.0!)
        Me.txtColTeal.Location = New System.Drawing.Point(80, 61)
        Me.txtColTeal.Name = "txtColTeal"
        Me.txtColTeal.Size = New System.Drawing.Size(19, 12)
        Me.txtColTeal.TabIndex = 5
        '
        'txtColLVio
        '
        Me.txtColLVio.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtColLVio.Font = New System.Drawing.Font("Microsoft Sans Serif", 2.0!)
        Me.txtColLVio.Location = New System.Drawing.Point(48, 88)
        Me.txtColLVio.Name = "txtColLVio"
        Me.txtColLVio.Size = New System.Drawing.Size(19, 12)
        Me.txtColLVio.TabIndex = 6
        '
        'txtColOrng
        '
        Me.txtColOrng.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtColOrng.Font = New System.Drawing.Font("Microsoft Sans Serif", 2.0!)
        Me.txtColOrng.Location = New System.Drawing.Point(48, 32)
        Me.txtColOrng.Name = "txtColOrng"
        Me.txtColOrng.Size = New System.Drawing.Size(19, 12)
        Me.txtColOrng.TabIndex = 7
        '
        'txtColDGreen
        '
        Me.txtColDGreen.BackColor = System.Drawing.Color.Green
        Me.txtColDGreen.Font = New System.Drawing.Font("Microsoft Sans Serif", 2.0!)
        Me.txtColDGreen.Location = New System.Drawing.Point(48, 61)
        Me.txtColDGreen.Name = "txtColDGreen"
        Me.txtColDGreen.Size = New System.Drawing.Size(19, 12)
        Me.txtColDGreen.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label3.Location = New System.Drawing.Point(6, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(132, 17)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Choose a Color"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtColBlue
        '
        Me.txtColBlue.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtColBlue.Font = New System.Drawing.Font("Microsoft Sans Serif", 2.0!)
        Me.txtColBlue.Location = New System.Drawing.Point(16, 88)
        Me.txtColBlue.Name = "txtColBlue"
        Me.txtColBlue.Size = New System.Drawing.Size(19, 12)
        Me.txtColBlue.TabIndex = 10
        '
        'txtColRed
        '
        Me.txtColRed.BackColor = System.Drawing.Color.Red
        Me.txtColRed.Font = New System.Drawing.Font("Microsoft Sans Serif", 2.0!)
        Me.txtColRed.Location = New System.Drawing.Point(16, 32)
        Me.txtColRed.Name = "txtColRed"
        Me.txtColRed.Size = New System.Drawing.Size(19, 12)
        Me.txtColRed.TabIndex = 11
        '
        'txtColLGreen
        '
        Me.txtColLGreen.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtColLGreen.Font = New System.Drawing.Font("Microsoft Sans Serif", 2.0!)
        Me.txtColLGreen.Location = New System.Drawing.Point(16, 61)
        Me.txtColLGreen.Name = "txtColLGreen"
        Me.txtColLGreen.Size = New System.Drawing.Size(19, 12)
        Me.txtColLGreen.TabIndex = 12
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.radArea)
        Me.GroupBox1.Controls.Add(Me.radLine)
        Me.GroupBox1.Controls.Add(Me.radPoint)
        Me.GroupBox1.Location = New System.Drawing.Point(493, 167)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(115, 117)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "SHP Type"
        '
        'radArea
        '
        Me.radArea.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.radArea.Location = New System.Drawing.Point(19, 82)
        Me.radArea.Name = "radArea"
        Me.radArea.Size = New System.Drawing.Size(80, 29)
        Me.radArea.TabIndex = 3
        Me.radArea.Text = "Area"
        '
        'radLine
        '
        Me.radLine.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.radLine.Location = New System.Drawing.Point(19, 51)
        Me.radLine.Name = "radLine"
        Me.radLine.Size = New System.Drawing.Size(80, 26)
        Me.radLine.TabIndex = 4
        Me.radLine.Text = "Line"
        '
        'radPoint
        '
        Me.radPoint.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.radPoint.Location = New System.Drawing.Point(19, 19)
        Me.radPoint.Name = "radPoint"
        Me.radPoint.Size = New System.Drawing.Size(80, 27)
        Me.radPoint.TabIndex = 5
        Me.radPoint.Text = "Point"
        '
        'btnCreateLayer
        '
        Me.btnCreateLayer.Location = New System.Drawing.Point(240, 628)
        Me.btnCreateLayer.Name = "btnCreateLayer"
        Me.btnCreateLayer.Size = New System.Drawing.Size(163, 36)
        Me.btnCreateLayer.TabIndex = 15
        Me.btnCreateLayer.Text = "Finish"
        '
        'grpDBInfo
        '
        Me.grpDBInfo.Controls.Add(Me.btnClear)
        Me.grpDBInfo.Controls.Add(Me.lblTemplates)
        Me.grpDBInfo.Controls.Add(Me.ListBox1)
        Me.grpDBInfo.Controls.Add(Me.lstFlds)
        Me.grpDBInfo.Controls.Add(Me.btnSaveTemplate)
        Me.grpDBInfo.Controls.Add(Me.btnAddField)
        Me.grpDBInfo.Location = New System.Drawing.Point(13, 292)
        Me.grpDBInfo.Name = "grpDBInfo"
        Me.grpDBInfo.Size = New System.Drawing.Size(595, 328)
        Me.grpDBInfo.TabIndex = 19
        Me.grpDBInfo.TabStop = False
        Me.grpDBInfo.Text = "Define Database"
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(422, 276)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(157, 32)
        Me.btnClear.TabIndex = 24
        Me.btnClear.Text = "Clear Fields"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'lblTemplates
        '
        Me.lblTemplates.Location = New System.Drawing.Point(13, 29)
        Me.lblTemplates.Name = "lblTemplates"
        Me.lblTemplates.Size = New System.Drawing.Size(198, 24)
        Me.lblTemplates.TabIndex = 23
        Me.lblTemplates.Text = "Defined Templates"
        '
        'ListBox1
        '
        Me.ListBox1.ItemHeight = 20
        Me.ListBox1.Location = New System.Drawing.Point(13, 53)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(198, 204)
        Me.ListBox1.TabIndex = 22
        '
        'lstFlds
        '
        Me.lstFlds.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colFieldName, Me.ColDataType, Me.ColWidth, Me.DecPoints})
        Me.lstFlds.Location = New System.Drawing.Point(224, 23)
        Me.lstFlds.Name = "lstFlds"
        Me.lstFlds.Size = New System.Drawing.Size(358, 240)
        Me.lstFlds.TabIndex = 19
        Me.lstFlds.UseCompatibleStateImageBehavior = False
        Me.lstFlds.View = System.Windows.Forms.View.Details
        '
        'colFieldName
        '
        Me.colFieldName.Text = "Field ID"
        Me.colFieldName.Width = 80
        '
        'ColDataType
        '
        Me.ColDataType.Text = "Type"
        '
        'ColWidth
        '
        Me.ColWidth.Text = "Width"
        '
        'DecPoints
        '
        Me.DecPoints.Text = "Dec"
        '
        'btnSaveTemplate
        '
        Me.btnSaveTemplate.Location = New System.Drawing.Point(32, 276)
        Me.btnSaveTemplate.Name = "btnSaveTemplate"
        Me.btnSaveTemplate.Size = New System.Drawing.Size(157, 32)
        Me.btnSaveTemplate.TabIndex = 20
        Me.btnSaveTemplate.Text = "Save Template"
        '
        'btnAddField
        '
        Me.btnAddField.Location = New System.Drawing.Point(224, 276)
        Me.btnAddField.Name = "btnAddField"
        Me.btnAddField.Size = New System.Drawing.Size(157, 32)
        Me.btnAddField.TabIndex = 21
        Me.btnAddField.Text = "Add Column"
        '
        'lblDestFolder
        '
        Me.lblDestFolder.Location = New System.Drawing.Point(13, 39)
        Me.lblDestFolder.Name = "lblDestFolder"
        Me.lblDestFolder.Size = New System.Drawing.Size(611, 62)
        Me.lblDestFolder.TabIndex = 20
        Me.lblDestFolder.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(13, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(416, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select the Destination folder for the New SHP FIle"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NumericUpDownLineWidth
        '
        Me.NumericUpDownLineWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDownLineWidth.Location = New System.Drawing.Point(224, 46)
        Me.NumericUpDownLineWidth.Name = "NumericUpDownLineWidth"
        Me.NumericUpDownLineWidth.Size = New System.Drawing.Size(77, 35)
        Me.NumericUpDownLineWidth.TabIndex = 5
        Me.NumericUpDownLineWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDownLineWidth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(227, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 20)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "LineWidth"
        '
        'DialogCreateNewSHP
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(8, 19)
        Me.ClientSize = New System.Drawing.Size(628, 671)
        Me.Controls.Add(Me.lblDestFolder)
        Me.Controls.Add(Me.grpDBInfo)
        Me.Controls.Add(Me.btnCreateLayer)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.txtNewLayerName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogCreateNewSHP"
        Me.Text = "Create SHP File"
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.grpDBInfo.ResumeLayout(False)
        CType(Me.NumericUpDownLineWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents FBD1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents txtNewLayerName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents txtFillColor As System.Windows.Forms.TextBox
    Friend WithEvents rbFillColor As System.Windows.Forms.RadioButton
    Friend WithEvents txtLineColor As System.Windows.Forms.TextBox
    Friend WithEvents chkFillPolys As System.Windows.Forms.CheckBox
    Friend WithEvents rbLineColor As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtColBlack As System.Windows.Forms.TextBox
    Friend WithEvents txtColLime As System.Windows.Forms.TextBox
    Friend WithEvents txtColAqua As System.Windows.Forms.TextBox
    Friend WithEvents txtColVio As System.Windows.Forms.TextBox
    Friend WithEvents txtColYel As System.Windows.Forms.TextBox
    Friend WithEvents txtColTeal As System.Windows.Forms.TextBox
    Friend WithEvents txtColLVio As System.Windows.Forms.TextBox
    Friend WithEvents txtColOrng As System.Windows.Forms.TextBox
    Friend WithEvents txtColDGreen As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtColBlue As System.Windows.Forms.TextBox
    Friend WithEvents txtColRed As System.Windows.Forms.TextBox
    Friend WithEvents txtColLGreen As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents radArea As System.Windows.Forms.RadioButton
    Friend WithEvents radLine As System.Windows.Forms.RadioButton
    Friend WithEvents radPoint As System.Windows.Forms.RadioButton
    Friend WithEvents btnCreateLayer As System.Windows.Forms.Button
    Friend WithEvents grpDBInfo As System.Windows.Forms.GroupBox
    Friend WithEvents lstFlds As System.Windows.Forms.ListView
    Friend WithEvents colFieldName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColDataType As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColWidth As System.Windows.Forms.ColumnHeader
    Friend WithEvents DecPoints As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnSaveTemplate As System.Windows.Forms.Button
    Friend WithEvents btnAddField As System.Windows.Forms.Button
    Friend WithEvents lblDestFolder As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownLineWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblTemplates As System.Windows.Forms.Label
End Class
