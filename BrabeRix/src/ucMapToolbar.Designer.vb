<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucMapToolbar
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents btnScaleExtents As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnZoomWind As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnZoomIn As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnZoomOut As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnPan As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnVecInfo As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnMeasure As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnProfile As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnPrint As System.Windows.Forms.ToolBarButton
    Friend WithEvents sep1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents sep2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSelModeReplace As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSelModeAdd As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSelModeSubtract As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSelPolys As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSelLines As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSelPoints As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbClearSelection As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSelectByPoint As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSelectByRect As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSelectByPoly As System.Windows.Forms.ToolBarButton
    Friend WithEvents sep3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSelectAll As System.Windows.Forms.ToolBarButton

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ucMapToolbar))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.btnScaleExtents = New System.Windows.Forms.ToolBarButton()
        Me.btnZoomWind = New System.Windows.Forms.ToolBarButton()
        Me.btnZoomIn = New System.Windows.Forms.ToolBarButton()
        Me.btnZoomOut = New System.Windows.Forms.ToolBarButton()
        Me.btnPan = New System.Windows.Forms.ToolBarButton()
        Me.btnVecInfo = New System.Windows.Forms.ToolBarButton()
        Me.btnMeasure = New System.Windows.Forms.ToolBarButton()
        Me.btnProfile = New System.Windows.Forms.ToolBarButton()
        Me.btnPrint = New System.Windows.Forms.ToolBarButton()
        Me.sep1 = New System.Windows.Forms.ToolBarButton()
        Me.tbbSelPoints = New System.Windows.Forms.ToolBarButton()
        Me.tbbSelLines = New System.Windows.Forms.ToolBarButton()
        Me.tbbSelPolys = New System.Windows.Forms.ToolBarButton()
        Me.sep2 = New System.Windows.Forms.ToolBarButton()
        Me.tbbSelModeReplace = New System.Windows.Forms.ToolBarButton()
        Me.tbbSelModeAdd = New System.Windows.Forms.ToolBarButton()
        Me.tbbSelModeSubtract = New System.Windows.Forms.ToolBarButton()
        Me.tbbClearSelection = New System.Windows.Forms.ToolBarButton()
        Me.sep3 = New System.Windows.Forms.ToolBarButton()
        Me.btnSelectByPoint = New System.Windows.Forms.ToolBarButton()
        Me.btnSelectByRect = New System.Windows.Forms.ToolBarButton()
        Me.btnSelectByPoly = New System.Windows.Forms.ToolBarButton()
        Me.btnSelectAll = New System.Windows.Forms.ToolBarButton()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ToolBar1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(476, 28)
        Me.Panel2.TabIndex = 6
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnScaleExtents, Me.btnZoomWind, Me.btnZoomIn, Me.btnZoomOut, Me.btnPan, Me.btnVecInfo, Me.btnMeasure, Me.btnProfile, Me.btnPrint, Me.sep1, Me.tbbSelPoints, Me.tbbSelLines, Me.tbbSelPolys, Me.sep2, Me.tbbSelModeReplace, Me.tbbSelModeAdd, Me.tbbSelModeSubtract, Me.tbbClearSelection, Me.sep3, Me.btnSelectByPoint, Me.btnSelectByRect, Me.btnSelectByPoly, Me.btnSelectAll})
        Me.ToolBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(476, 28)
        Me.ToolBar1.TabIndex = 5
        '
        'btnScaleExtents
        '
        Me.btnScaleExtents.ImageIndex = 0
        Me.btnScaleExtents.ToolTipText = "Zoom to Project Extents"
        '
        'btnZoomWind
        '
        Me.btnZoomWind.ImageIndex = 1
        Me.btnZoomWind.ToolTipText = "Zoom to Drawn Rectangle"
        '
        'btnZoomIn
        '
        Me.btnZoomIn.ImageIndex = 2
        Me.btnZoomIn.ToolTipText = "Zoom In On Click"
        '
        'btnZoomOut
        '
        Me.btnZoomOut.ImageIndex = 3
        Me.btnZoomOut.ToolTipText = "Zoom Out on Click"
        '
        'btnPan
        '
        Me.btnPan.ImageIndex = 4
        Me.btnPan.ToolTipText = "Slide Map"
        '
        'btnVecInfo
        '
        Me.btnVecInfo.ImageIndex = 5
        Me.btnVecInfo.ToolTipText = "Get Drawing Info"
        Me.btnVecInfo.Visible = False
        '
        'btnMeasure
        '
        Me.btnMeasure.ImageIndex = 6
        Me.btnMeasure.ToolTipText = "Measure"
        '
        'btnProfile
        '
        Me.btnProfile.ImageIndex = 7
        Me.btnProfile.ToolTipText = "Profile"
        Me.btnProfile.Visible = False
        '
        'btnPrint
        '
        Me.btnPrint.ImageIndex = 8
        Me.btnPrint.ToolTipText = "Print the Current View"
        Me.btnPrint.Visible = False
        '
        'sep1
        '
        Me.sep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.sep1.Visible = False
        '
        'tbbSelPoints
        '
        Me.tbbSelPoints.ImageIndex = 13
        Me.tbbSelPoints.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbSelPoints.ToolTipText = "Select Only Points"
        Me.tbbSelPoints.Visible = False
        '
        'tbbSelLines
        '
        Me.tbbSelLines.ImageIndex = 14
        Me.tbbSelLines.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbSelLines.ToolTipText = "Select Only Lines"
        Me.tbbSelLines.Visible = False
        '
        'tbbSelPolys
        '
        Me.tbbSelPolys.ImageIndex = 15
        Me.tbbSelPolys.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbSelPolys.ToolTipText = "Select Only Polygons"
        Me.tbbSelPolys.Visible = False
        '
        'sep2
        '
        Me.sep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.sep2.Visible = False
        '
        'tbbSelModeReplace
        '
        Me.tbbSelModeReplace.ImageIndex = 11
        Me.tbbSelModeReplace.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbSelModeReplace.ToolTipText = "Replace Selection"
        Me.tbbSelModeReplace.Visible = False
        '
        'tbbSelModeAdd
        '
        Me.tbbSelModeAdd.ImageIndex = 10
        Me.tbbSelModeAdd.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbSelModeAdd.ToolTipText = "Add To Selection"
        Me.tbbSelModeAdd.Visible = False
        '
        'tbbSelModeSubtract
        '
        Me.tbbSelModeSubtract.ImageIndex = 12
        Me.tbbSelModeSubtract.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbSelModeSubtract.ToolTipText = "Remove From Selection"
        Me.tbbSelModeSubtract.Visible = False
        '
        'tbbClearSelection
        '
        Me.tbbClearSelection.ImageIndex = 16
        Me.tbbClearSelection.ToolTipText = "Clear Selection"
        Me.tbbClearSelection.Visible = False
        '
        'sep3
        '
        Me.sep3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.sep3.Visible = False
        '
        'btnSelectByPoint
        '
        Me.btnSelectByPoint.ImageIndex = 17
        Me.btnSelectByPoint.ToolTipText = "Select By Click"
        Me.btnSelectByPoint.Visible = False
        '
        'btnSelectByRect
        '
        Me.btnSelectByRect.ImageIndex = 18
        Me.btnSelectByRect.ToolTipText = "Select By Rectangle"
        Me.btnSelectByRect.Visible = False
        '
        'btnSelectByPoly
        '
        Me.btnSelectByPoly.ImageIndex = 19
        Me.btnSelectByPoly.ToolTipText = "Select By Polygon"
        Me.btnSelectByPoly.Visible = False
        '
        'btnSelectAll
        '
        Me.btnSelectAll.ImageIndex = 20
        Me.btnSelectAll.ToolTipText = "Select All In This Layer"
        Me.btnSelectAll.Visible = False
        '
        'ucMapToolbar
        '
        Me.BackColor = System.Drawing.Color.DimGray
        Me.Controls.Add(Me.Panel2)
        Me.Name = "ucMapToolbar"
        Me.Size = New System.Drawing.Size(476, 28)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
