<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucColorCombo
    Inherits System.Windows.Forms.ComboBox

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'ucColorCombo
        '
        Me.ResumeLayout(False)

    End Sub
End Class
