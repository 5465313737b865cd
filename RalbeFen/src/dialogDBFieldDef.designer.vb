<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogDBFieldDef
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDecPoints As System.Windows.Forms.TextBox
    Friend WithEvents txtColWidth As System.Windows.Forms.TextBox
    Friend WithEvents txtColName As System.Windows.Forms.TextBox
    Friend WithEvents cmbColType As System.Windows.Forms.ComboBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnSave = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtDecPoints = New System.Windows.Forms.TextBox
        Me.txtColWidth = New System.Windows.Forms.TextBox
        Me.txtColName = New System.Windows.Forms.TextBox
        Me.cmbColType = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label6.Location = New System.Drawing.Point(5, 277)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(290, 58)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "And how much room to make in each column for storing data, or how many decimal poi" & _
            "nts to store for numeric data."
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label5.Location = New System.Drawing.Point(5, 224)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(290, 53)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "A Database field is a column in a spreadsheet, here is where we define what to st" & _
            "ore in the column, Dates?, Numbers?, Characters?"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(103, 165)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(101, 28)
        Me.btnSave.TabIndex = 13
        Me.btnSave.Text = "Save"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 127)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(106, 16)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Decimal Points"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 92)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(103, 16)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Column Width"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 55)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(101, 17)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Data Type"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(101, 16)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Column Name"
        '
        'txtDecPoints
        '
        Me.txtDecPoints.Location = New System.Drawing.Point(137, 120)
        Me.txtDecPoints.Name = "txtDecPoints"
        Me.txtDecPoints.Size = New System.Drawing.Size(50, 22)
        Me.txtDecPoints.TabIndex = 18
        '
        'txtColWidth
        '
        Me.txtColWidth.Location = New System.Drawing.Point(137, 85)
        Me.txtColWidth.Name = "txtColWidth"
        Me.txtColWidth.Size = New System.Drawing.Size(50, 22)
        Me.txtColWidth.TabIndex = 19
        '
        'txtColName
        '
        Me.txtColName.Location = New System.Drawing.Point(134, 12)
        Me.txtColName.Name = "txtColName"
        Me.txtColName.Size = New System.Drawing.Size(144, 22)
        Me.txtColName.TabIndex = 20
        '
        'cmbColType
        '
        Me.cmbColType.Items.AddRange(New Object() {"Date", "Character", "True/False", "Numeric"})
        Me.cmbColType.Location = New System.Drawing.Point(134, 48)
        Me.cmbColType.Name = "cmbColType"
        Me.cmbColType.Size = New System.Drawing.Size(144, 24)
        Me.cmbColType.TabIndex = 21
        '
        'frmDBFieldDef
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(323, 364)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtDecPoints)
        Me.Controls.Add(Me.txtColWidth)
        Me.Controls.Add(Me.txtColName)
        Me.Controls.Add(Me.cmbColType)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDBFieldDef"
        Me.Text = "Column Definition"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
