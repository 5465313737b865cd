<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogPointOffsetByHead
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
        Me.cboDBFields = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkCalcfromData = New System.Windows.Forms.CheckBox()
        Me.nudOffsetDist = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnApplyOffset = New System.Windows.Forms.Button()
        Me.chkInverseHeading = New System.Windows.Forms.CheckBox()
        CType(Me.nudOffsetDist, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboDBFields
        '
        Me.cboDBFields.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDBFields.FormattingEnabled = True
        Me.cboDBFields.Location = New System.Drawing.Point(200, 126)
        Me.cboDBFields.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cboDBFields.Name = "cboDBFields"
        Me.cboDBFields.Size = New System.Drawing.Size(242, 37)
        Me.cboDBFields.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 138)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(169, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Variable Heading Field"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(4, 14)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(458, 108)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "This Routine will offset points  by a heading that is defined in the database fie" & _
            "ld, or by a fixed direction entered here. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The offset distance is the" & _
            " amount of offset desired in Feet." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(56, 249)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(0, 20)
        Me.Label3.TabIndex = 3
        '
        'chkCalcfromData
        '
        Me.chkCalcfromData.Location = New System.Drawing.Point(76, 243)
        Me.chkCalcfromData.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkCalcfromData.Name = "chkCalcfromData"
        Me.chkCalcfromData.Size = New System.Drawing.Size(328, 66)
        Me.chkCalcfromData.TabIndex = 4
        Me.chkCalcfromData.Text = "There is no heading data. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Calculate the Heading from the Data "
        Me.chkCalcfromData.UseVisualStyleBackColor = True
        '
        'nudOffsetDist
        '
        Me.nudOffsetDist.DecimalPlaces = 1
        Me.nudOffsetDist.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nudOffsetDist.Location = New System.Drawing.Point(285, 335)
        Me.nudOffsetDist.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nudOffsetDist.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudOffsetDist.Name = "nudOffsetDist"
        Me.nudOffsetDist.Size = New System.Drawing.Size(120, 35)
        Me.nudOffsetDist.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(58, 346)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(173, 20)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Offset Distance in Feet"
        '
        'btnApplyOffset
        '
        Me.btnApplyOffset.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnApplyOffset.Location = New System.Drawing.Point(146, 385)
        Me.btnApplyOffset.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnApplyOffset.Name = "btnApplyOffset"
        Me.btnApplyOffset.Size = New System.Drawing.Size(190, 43)
        Me.btnApplyOffset.TabIndex = 8
        Me.btnApplyOffset.Text = "Apply Offset"
        Me.btnApplyOffset.UseVisualStyleBackColor = True
        '
        'chkInverseHeading
        '
        Me.chkInverseHeading.AutoSize = True
        Me.chkInverseHeading.Location = New System.Drawing.Point(76, 208)
        Me.chkInverseHeading.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkInverseHeading.Name = "chkInverseHeading"
        Me.chkInverseHeading.Size = New System.Drawing.Size(317, 24)
        Me.chkInverseHeading.TabIndex = 9
        Me.chkInverseHeading.Text = "Move Opposite to the Direction of Travel"
        Me.chkInverseHeading.UseVisualStyleBackColor = True
        '
        'DialogPointOffsetByHead
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(465, 446)
        Me.Controls.Add(Me.chkInverseHeading)
        Me.Controls.Add(Me.btnApplyOffset)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.nudOffsetDist)
        Me.Controls.Add(Me.chkCalcfromData)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboDBFields)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogPointOffsetByHead"
        Me.Text = "Offset Points by Heading"
        CType(Me.nudOffsetDist, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboDBFields As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkCalcfromData As System.Windows.Forms.CheckBox
    Friend WithEvents nudOffsetDist As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnApplyOffset As System.Windows.Forms.Button
    Friend WithEvents chkInverseHeading As System.Windows.Forms.CheckBox
End Class
