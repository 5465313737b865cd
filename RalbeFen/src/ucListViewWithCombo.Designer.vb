Partial Class ucListViewWithCombo
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub


    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents listView As System.Windows.Forms.ListView
    Friend WithEvents cmbEdit As System.Windows.Forms.ComboBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.listView = New System.Windows.Forms.ListView()
        Me.cmbEdit = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'listView
        '
        Me.listView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.listView.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.listView.GridLines = True
        Me.listView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.listView.Location = New System.Drawing.Point(0, 0)
        Me.listView.MultiSelect = False
        Me.listView.Name = "listView"
        Me.listView.Size = New System.Drawing.Size(256, 256)
        Me.listView.TabIndex = 5
        Me.listView.UseCompatibleStateImageBehavior = False
        Me.listView.View = System.Windows.Forms.View.Details
        '
        'cmbEdit
        '
        Me.cmbEdit.Location = New System.Drawing.Point(0, 20)
        Me.cmbEdit.Name = "cmbEdit"
        Me.cmbEdit.Size = New System.Drawing.Size(120, 21)
        Me.cmbEdit.TabIndex = 4
        Me.cmbEdit.Visible = False
        '
        'ucListViewWithCombo
        '
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Controls.Add(Me.cmbEdit)
        Me.Controls.Add(Me.listView)
        Me.Name = "ucListViewWithCombo"
        Me.Size = New System.Drawing.Size(256, 256)
        Me.ResumeLayout(False)

    End Sub

End Class
