Namespace GeoStatisticalTool.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OutputRaster
    Inherits System.Windows.Forms.UserControl

    'UserControl reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.uxExtension = New System.Windows.Forms.Button()
        Me.label9 = New System.Windows.Forms.Label()
        Me.uxPathFile = New System.Windows.Forms.TextBox()
        Me.uxCreate = New System.Windows.Forms.Button()
        Me.uxSave = New System.Windows.Forms.Button()
        Me.label11 = New System.Windows.Forms.Label()
        Me.uxPixelSize = New System.Windows.Forms.TextBox()
        Me.label10 = New System.Windows.Forms.Label()
        Me.uxName = New System.Windows.Forms.TextBox()
        Me.PixelSize2 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'uxExtension
        '
        Me.uxExtension.Location = New System.Drawing.Point(291, 97)
        Me.uxExtension.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.uxExtension.Name = "uxExtension"
        Me.uxExtension.Size = New System.Drawing.Size(158, 35)
        Me.uxExtension.TabIndex = 22
        Me.uxExtension.Text = "Extension area"
        Me.uxExtension.UseVisualStyleBackColor = True
        Me.uxExtension.Visible = False
        '
        'label9
        '
        Me.label9.AutoSize = True
        Me.label9.Location = New System.Drawing.Point(12, 14)
        Me.label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(102, 20)
        Me.label9.TabIndex = 15
        Me.label9.Text = "Output folder"
        '
        'uxPathFile
        '
        Me.uxPathFile.Location = New System.Drawing.Point(123, 9)
        Me.uxPathFile.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.uxPathFile.Name = "uxPathFile"
        Me.uxPathFile.Size = New System.Drawing.Size(277, 26)
        Me.uxPathFile.TabIndex = 14
        '
        'uxCreate
        '
        Me.uxCreate.Location = New System.Drawing.Point(291, 155)
        Me.uxCreate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.uxCreate.Name = "uxCreate"
        Me.uxCreate.Size = New System.Drawing.Size(158, 35)
        Me.uxCreate.TabIndex = 16
        Me.uxCreate.Text = "Create"
        Me.uxCreate.UseVisualStyleBackColor = True
        '
        'uxSave
        '
        Me.uxSave.Location = New System.Drawing.Point(411, 5)
        Me.uxSave.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.uxSave.Name = "uxSave"
        Me.uxSave.Size = New System.Drawing.Size(38, 35)
        Me.uxSave.TabIndex = 17
        Me.uxSave.Text = "..."
        Me.uxSave.UseVisualStyleBackColor = True
        '
        'label11
        '
        Me.label11.AutoSize = True
        Me.label11.Location = New System.Drawing.Point(12, 106)
        Me.label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.label11.Name = "label11"
        Me.label11.Size = New System.Drawing.Size(73, 20)
        Me.label11.TabIndex = 21
        Me.label11.Text = "Pixel size"
        '
        'uxPixelSize
        '
        Me.uxPixelSize.Location = New System.Drawing.Point(123, 155)
        Me.uxPixelSize.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.uxPixelSize.Name = "uxPixelSize"
        Me.uxPixelSize.Size = New System.Drawing.Size(145, 26)
        Me.uxPixelSize.TabIndex = 20
        Me.uxPixelSize.Visible = False
        '
        'label10
        '
        Me.label10.AutoSize = True
        Me.label10.Location = New System.Drawing.Point(12, 58)
        Me.label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(51, 20)
        Me.label10.TabIndex = 19
        Me.label10.Text = "Name"
        '
        'uxName
        '
        Me.uxName.Location = New System.Drawing.Point(123, 54)
        Me.uxName.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.uxName.Name = "uxName"
        Me.uxName.Size = New System.Drawing.Size(277, 26)
        Me.uxName.TabIndex = 18
        Me.uxName.Text = "Kriging"
        '
        'PixelSize2
        '
        Me.PixelSize2.Location = New System.Drawing.Point(123, 102)
        Me.PixelSize2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PixelSize2.Name = "PixelSize2"
        Me.PixelSize2.Size = New System.Drawing.Size(65, 26)
        Me.PixelSize2.TabIndex = 23
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 160)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 20)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "Kriging Size"
        Me.Label1.Visible = False
        '
        'OutputRaster
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PixelSize2)
        Me.Controls.Add(Me.uxExtension)
        Me.Controls.Add(Me.label9)
        Me.Controls.Add(Me.uxPathFile)
        Me.Controls.Add(Me.uxCreate)
        Me.Controls.Add(Me.uxSave)
        Me.Controls.Add(Me.label11)
        Me.Controls.Add(Me.uxPixelSize)
        Me.Controls.Add(Me.label10)
        Me.Controls.Add(Me.uxName)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "OutputRaster"
        Me.Size = New System.Drawing.Size(458, 198)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents uxSave As System.Windows.Forms.Button
    Friend WithEvents label11 As System.Windows.Forms.Label
    Friend WithEvents uxPixelSize As System.Windows.Forms.TextBox
    Private uxExtension As System.Windows.Forms.Button
    Private label9 As System.Windows.Forms.Label
    Private uxPathFile As System.Windows.Forms.TextBox
    Public uxCreate As System.Windows.Forms.Button
    Private label10 As System.Windows.Forms.Label
    Private uxName As System.Windows.Forms.TextBox
    Friend WithEvents PixelSize2 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
End Namespace
