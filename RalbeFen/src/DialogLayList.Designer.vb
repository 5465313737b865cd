<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogLayList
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
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents listMBRas As System.Windows.Forms.ListBox
    Friend WithEvents listDataRas As System.Windows.Forms.ListBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LblCurrLayer As System.Windows.Forms.Label
    Friend WithEvents btnClearMap As System.Windows.Forms.Button
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents listDrawings As System.Windows.Forms.ListBox
    Friend WithEvents mnuRemoveLayers As System.Windows.Forms.MenuItem
    Friend WithEvents BtnRemoveSelected As System.Windows.Forms.Button
    Friend WithEvents btnSetVisibleFalse As System.Windows.Forms.Button
    Friend WithEvents btnSetVisibleTrue As System.Windows.Forms.Button
    Friend WithEvents btnSetCurrLayer As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogLayList))
        Me.btnSetCurrLayer = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.listMBRas = New System.Windows.Forms.ListBox
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuRemoveLayers = New System.Windows.Forms.MenuItem
        Me.listDataRas = New System.Windows.Forms.ListBox
        Me.listDrawings = New System.Windows.Forms.ListBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.LblCurrLayer = New System.Windows.Forms.Label
        Me.btnClearMap = New System.Windows.Forms.Button
        Me.BtnRemoveSelected = New System.Windows.Forms.Button
        Me.btnSetVisibleFalse = New System.Windows.Forms.Button
        Me.btnSetVisibleTrue = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnSetCurrLayer
        '
        Me.btnSetCurrLayer.Image = CType(resources.GetObject("btnSetCurrLayer.Image"), System.Drawing.Image)
        Me.btnSetCurrLayer.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.btnSetCurrLayer.Location = New System.Drawing.Point(9, 300)
        Me.btnSetCurrLayer.Name = "btnSetCurrLayer"
        Me.btnSetCurrLayer.Size = New System.Drawing.Size(85, 64)
        Me.btnSetCurrLayer.TabIndex = 15
        Me.btnSetCurrLayer.Text = "Set as Current Layer"
        Me.btnSetCurrLayer.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btnSetCurrLayer.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(4, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(496, 20)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Loaded Layers"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'listMBRas
        '
        Me.listMBRas.ContextMenu = Me.ContextMenu1
        Me.listMBRas.Location = New System.Drawing.Point(336, 48)
        Me.listMBRas.Name = "listMBRas"
        Me.listMBRas.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.listMBRas.Size = New System.Drawing.Size(164, 199)
        Me.listMBRas.TabIndex = 13
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.mnuRemoveLayers})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.Text = "Set as Current Layer"
        '
        'mnuRemoveLayers
        '
        Me.mnuRemoveLayers.Index = 1
        Me.mnuRemoveLayers.Text = "Remove Selected Layers"
        '
        'listDataRas
        '
        Me.listDataRas.ContextMenu = Me.ContextMenu1
        Me.listDataRas.Location = New System.Drawing.Point(168, 48)
        Me.listDataRas.Name = "listDataRas"
        Me.listDataRas.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.listDataRas.Size = New System.Drawing.Size(160, 199)
        Me.listDataRas.TabIndex = 12
        '
        'listDrawings
        '
        Me.listDrawings.ContextMenu = Me.ContextMenu1
        Me.listDrawings.Location = New System.Drawing.Point(4, 48)
        Me.listDrawings.Name = "listDrawings"
        Me.listDrawings.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.listDrawings.Size = New System.Drawing.Size(156, 199)
        Me.listDrawings.TabIndex = 11
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(340, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(160, 16)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Images"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(172, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(160, 16)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Surfaces"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(144, 16)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Drawings"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblCurrLayer
        '
        Me.LblCurrLayer.Location = New System.Drawing.Point(4, 280)
        Me.LblCurrLayer.Name = "LblCurrLayer"
        Me.LblCurrLayer.Size = New System.Drawing.Size(492, 12)
        Me.LblCurrLayer.TabIndex = 16
        '
        'btnClearMap
        '
        Me.btnClearMap.Image = CType(resources.GetObject("btnClearMap.Image"), System.Drawing.Image)
        Me.btnClearMap.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.btnClearMap.Location = New System.Drawing.Point(413, 300)
        Me.btnClearMap.Name = "btnClearMap"
        Me.btnClearMap.Size = New System.Drawing.Size(85, 64)
        Me.btnClearMap.TabIndex = 17
        Me.btnClearMap.Text = "Clear Map"
        Me.btnClearMap.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btnClearMap.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'BtnRemoveSelected
        '
        Me.BtnRemoveSelected.Image = CType(resources.GetObject("BtnRemoveSelected.Image"), System.Drawing.Image)
        Me.BtnRemoveSelected.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.BtnRemoveSelected.Location = New System.Drawing.Point(312, 300)
        Me.BtnRemoveSelected.Name = "BtnRemoveSelected"
        Me.BtnRemoveSelected.Size = New System.Drawing.Size(85, 64)
        Me.BtnRemoveSelected.TabIndex = 18
        Me.BtnRemoveSelected.Text = "Remove Selected Layers"
        Me.BtnRemoveSelected.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.BtnRemoveSelected.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'btnSetVisibleFalse
        '
        Me.btnSetVisibleFalse.Image = CType(resources.GetObject("btnSetVisibleFalse.Image"), System.Drawing.Image)
        Me.btnSetVisibleFalse.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.btnSetVisibleFalse.Location = New System.Drawing.Point(211, 300)
        Me.btnSetVisibleFalse.Name = "btnSetVisibleFalse"
        Me.btnSetVisibleFalse.Size = New System.Drawing.Size(85, 64)
        Me.btnSetVisibleFalse.TabIndex = 19
        Me.btnSetVisibleFalse.Text = "Hide Selected Layers"
        Me.btnSetVisibleFalse.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'btnSetVisibleTrue
        '
        Me.btnSetVisibleTrue.Image = CType(resources.GetObject("btnSetVisibleTrue.Image"), System.Drawing.Image)
        Me.btnSetVisibleTrue.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.btnSetVisibleTrue.Location = New System.Drawing.Point(110, 300)
        Me.btnSetVisibleTrue.Name = "btnSetVisibleTrue"
        Me.btnSetVisibleTrue.Size = New System.Drawing.Size(85, 64)
        Me.btnSetVisibleTrue.TabIndex = 20
        Me.btnSetVisibleTrue.Text = "Show Selected Layers"
        Me.btnSetVisibleTrue.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'DialogLayList
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(519, 448)
        Me.Controls.Add(Me.btnSetVisibleTrue)
        Me.Controls.Add(Me.btnSetVisibleFalse)
        Me.Controls.Add(Me.BtnRemoveSelected)
        Me.Controls.Add(Me.btnClearMap)
        Me.Controls.Add(Me.LblCurrLayer)
        Me.Controls.Add(Me.btnSetCurrLayer)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.listMBRas)
        Me.Controls.Add(Me.listDataRas)
        Me.Controls.Add(Me.listDrawings)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogLayList"
        Me.Text = "Layers in Map"
        Me.ResumeLayout(False)

    End Sub

End Class
