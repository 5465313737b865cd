<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogInputBox
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents txtOut As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents KeyboardControl1 As DevComponents.DotNetBar.Keyboard.KeyboardControl

    Friend WithEvents btnApply As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim VirtualKeyboardColorTable1 As DevComponents.DotNetBar.Keyboard.VirtualKeyboardColorTable = New DevComponents.DotNetBar.Keyboard.VirtualKeyboardColorTable()
        Dim FlatStyleRenderer1 As DevComponents.DotNetBar.Keyboard.FlatStyleRenderer = New DevComponents.DotNetBar.Keyboard.FlatStyleRenderer()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.txtOut = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.KeyboardControl1 = New DevComponents.DotNetBar.Keyboard.KeyboardControl()
        Me.SuspendLayout()
        '
        'lblCaption
        '
        Me.lblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaption.Location = New System.Drawing.Point(15, 9)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(374, 42)
        Me.lblCaption.TabIndex = 3
        '
        'btnApply
        '
        Me.btnApply.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnApply.Location = New System.Drawing.Point(148, 80)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(88, 22)
        Me.btnApply.TabIndex = 5
        Me.btnApply.Text = "Apply"
        '
        'txtOut
        '
        Me.txtOut.Border.Class = "TextBoxBorder"
        Me.txtOut.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtOut.Location = New System.Drawing.Point(12, 54)
        Me.txtOut.Name = "txtOut"
        Me.txtOut.PreventEnterBeep = True
        Me.txtOut.Size = New System.Drawing.Size(371, 20)
        Me.txtOut.TabIndex = 6
        '
        'KeyboardControl1
        '
        VirtualKeyboardColorTable1.BackgroundColor = System.Drawing.Color.Black
        VirtualKeyboardColorTable1.DarkKeysColor = System.Drawing.Color.FromArgb(CType(CType(29, Byte), Integer), CType(CType(28, Byte), Integer), CType(CType(33, Byte), Integer))
        VirtualKeyboardColorTable1.DownKeysColor = System.Drawing.Color.White
        VirtualKeyboardColorTable1.DownTextColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        VirtualKeyboardColorTable1.KeysColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(47, Byte), Integer), CType(CType(55, Byte), Integer))
        VirtualKeyboardColorTable1.LightKeysColor = System.Drawing.Color.FromArgb(CType(CType(69, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(76, Byte), Integer))
        VirtualKeyboardColorTable1.PressedKeysColor = System.Drawing.Color.FromArgb(CType(CType(16, Byte), Integer), CType(CType(161, Byte), Integer), CType(CType(81, Byte), Integer))
        VirtualKeyboardColorTable1.TextColor = System.Drawing.Color.White
        VirtualKeyboardColorTable1.ToggleTextColor = System.Drawing.Color.Green
        VirtualKeyboardColorTable1.TopBarTextColor = System.Drawing.Color.White
        Me.KeyboardControl1.ColorTable = VirtualKeyboardColorTable1
        Me.KeyboardControl1.Location = New System.Drawing.Point(3, 117)
        Me.KeyboardControl1.Name = "KeyboardControl1"
        FlatStyleRenderer1.ColorTable = VirtualKeyboardColorTable1
        FlatStyleRenderer1.ForceAntiAlias = False
        Me.KeyboardControl1.Renderer = FlatStyleRenderer1
        Me.KeyboardControl1.Size = New System.Drawing.Size(396, 212)
        Me.KeyboardControl1.TabIndex = 7
        '
        'DialogInputBox
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(401, 323)
        Me.Controls.Add(Me.KeyboardControl1)
        Me.Controls.Add(Me.txtOut)
        Me.Controls.Add(Me.lblCaption)
        Me.Controls.Add(Me.btnApply)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogInputBox"
        Me.Text = "Input Required"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
End Class
