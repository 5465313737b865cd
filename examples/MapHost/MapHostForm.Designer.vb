<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MapHostForm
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
        Me.MapDisplayControl1 = New RalbeFen.MapDisplayControl()
        Me.ucDataTree1 = New RalbeFen.ucDataTree()
        Me.ucWebMaps1 = New RalbeFen.ucWebMaps()
        Me.ucLayerToolBar1 = New RalbeFen.ucLayerToolBar()
        Me.ucMapToolBar1 = New RalbeFen.ucMapToolBar()
        Me.ucStatusBar1 = New RalbeFen.ucStatusBar()
        Me.SuspendLayout()
        '
        'MapDisplayControl1
        '
        Me.MapDisplayControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MapDisplayControl1.Name = "MapDisplayControl1"
        Me.MapDisplayControl1.TabIndex = 0
        '
        'ucDataTree1
        '
        Me.ucDataTree1.Dock = System.Windows.Forms.DockStyle.Left
        Me.ucDataTree1.Name = "ucDataTree1"
        Me.ucDataTree1.Size = New System.Drawing.Size(300, 600)
        Me.ucDataTree1.TabIndex = 1
        '
        'ucWebMaps1
        '
        Me.ucWebMaps1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucWebMaps1.Name = "ucWebMaps1"
        Me.ucWebMaps1.Size = New System.Drawing.Size(1020, 45)
        Me.ucWebMaps1.TabIndex = 5
        '
        'ucLayerToolBar1
        '
        Me.ucLayerToolBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucLayerToolBar1.Name = "ucLayerToolBar1"
        Me.ucLayerToolBar1.Size = New System.Drawing.Size(1020, 116)
        Me.ucLayerToolBar1.TabIndex = 2
        '
        'ucMapToolBar1
        '
        Me.ucMapToolBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucMapToolBar1.Name = "ucMapToolBar1"
        Me.ucMapToolBar1.Size = New System.Drawing.Size(1020, 86)
        Me.ucMapToolBar1.TabIndex = 3
        '
        'ucStatusBar1
        '
        Me.ucStatusBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ucStatusBar1.Name = "ucStatusBar1"
        Me.ucStatusBar1.Size = New System.Drawing.Size(1020, 22)
        Me.ucStatusBar1.TabIndex = 4
        '
        'MapHostForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1020, 850)
        ' Docked in reverse order of adding: status bar, toolbars, web maps, tree, then the map fills the rest.
        Me.Controls.Add(Me.MapDisplayControl1)
        Me.Controls.Add(Me.ucDataTree1)
        Me.Controls.Add(Me.ucWebMaps1)
        Me.Controls.Add(Me.ucLayerToolBar1)
        Me.Controls.Add(Me.ucMapToolBar1)
        Me.Controls.Add(Me.ucStatusBar1)
        Me.Name = "MapHostForm"
        Me.Text = "MapHost"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MapDisplayControl1 As RalbeFen.MapDisplayControl
    Friend WithEvents ucDataTree1 As RalbeFen.ucDataTree
    Friend WithEvents ucWebMaps1 As RalbeFen.ucWebMaps
    Friend WithEvents ucLayerToolBar1 As RalbeFen.ucLayerToolBar
    Friend WithEvents ucMapToolBar1 As RalbeFen.ucMapToolBar
    Friend WithEvents ucStatusBar1 As RalbeFen.ucStatusBar

End Class
