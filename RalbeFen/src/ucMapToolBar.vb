''' <summary>
''' A toolbar user control that drives a MapDisplayControl assigned through DestMapControl. Its
''' button clicks become mode flags or commands on that control, and the control's events (active
''' layer, helper line, progress, selection count) update the toolstrip items. Navigation buttons
''' first call ClearSelectionTools. Selection buttons first switch off the zoom, measure and profile
''' modes, and the three select-mode buttons act as one exclusive group. When IsConsultantPackage is
''' set True, DLLs in a QuickMathScripts folder under the control's SettingsFolder are listed in a
''' dropdown, which a timer keeps rescanning. DestMapControl must be assigned before that property
''' is set True or any button is used, because almost every handler dereferences it.
''' </summary>
Public Class ucMapToolBar

    ''' <summary>
    ''' Raised only by the Print button. The host does the actual printing, and the map is
    ''' invalidated once the handlers return.
    ''' </summary>
    Public Event PrintTheMap()
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below follow whichever control is assigned
    ''' through DestMapControl. Reassigning it detaches the handlers from the old control and
    ''' attaches them to the new one.
    ''' </summary>
    Private WithEvents mDestMapControl As MapDisplayControl
    Private _ShowSelectTools As Boolean
    Private _ShowPrint As Boolean
    Private _ShowMapMath As Boolean
    Private _ShowMapMathMult As Boolean
    Private _ShowProfile As Boolean
    Private _CurrFieldFolder As String
    ''' <summary>
    ''' Set to True only for the duration of UpdateFindDrawingButtons, while it changes check
    ''' states.
    ''' </summary>
    Private ExternalCall As Boolean
    ''' <summary>
    ''' Folder holding the quick math DLLs. It is rebuilt by the IsConsultantPackage setter and on
    ''' every timer tick, and it stays Nothing until one of those has run. The dropdown click
    ''' handler combines item names with it.
    ''' </summary>
    Private QMPath As String
    Private _IsConsultantPackage As Boolean = False
#Region " Calculated Properties "

    ''' <summary>
    ''' Passed unchanged to RunMapMathSng and RunMapMathMult whenever either map math button is
    ''' clicked.
    ''' </summary>
    Public Property CurrFieldFolder() As String
        Get
            Return _CurrFieldFolder
        End Get
        Set(ByVal value As String)
            _CurrFieldFolder = value
        End Set
    End Property

    Public Property IsConsultantPackage() As Boolean
        Get
            Return _IsConsultantPackage
        End Get
        Set(ByVal value As Boolean)
            _IsConsultantPackage = value
            'If so, make the buttons visible
            ToolStripMapMathMult.Visible = value
            ToolStripDropDownButtonQuickScript.Visible = value
            If _IsConsultantPackage Then
                ' Needs mDestMapControl to be assigned already, since the path is built from its
                ' SettingsFolder.
                QMPath = System.IO.Path.Combine(mDestMapControl.SettingsFolder, "QuickMathScripts")
                Dim di As New System.IO.DirectoryInfo(QMPath)
                ' Creating a missing folder here means GetFiles always has a directory to read,
                ' even on first use.
                If Not di.Exists Then di.Create()
                Dim Files() = di.GetFiles("*.dll")
                ' Cleared before refilling so a rescan replaces the menu instead of appending
                ' duplicates.
                ToolStripDropDownButtonQuickScript.DropDownItems.Clear()
                If Not Files Is Nothing Then
                    For Each myfile In Files
                        ' Each item shows only the file name without extension, e.g. "Yield.dll"
                        ' becomes "Yield". The click handler appends ".dll" back to rebuild the
                        ' path.
                        ToolStripDropDownButtonQuickScript.DropDownItems.Add(System.IO.Path.GetFileNameWithoutExtension(myfile.FullName))
                    Next
                End If
                'update Tooltiptext
                If Files.Count > 0 Then ToolStripDropDownButtonQuickScript.ToolTipText = "Run Quick Math DLL From " & di.FullName Else ToolStripDropDownButtonQuickScript.ToolTipText = "No Scripts in " & di.FullName
                ' Starts periodic rescans, so DLLs added or removed while the program runs appear
                ' in the menu without resetting the property.
                TimerRefresh.Enabled = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Repeats the setter's scan at each tick: it recreates the folder if it was deleted and
    ''' rebuilds the whole dropdown from the current *.dll files.
    ''' </summary>
    Private Sub TimerRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerRefresh.Tick
        'check every so often that the quickscripts folder is set up
        If _IsConsultantPackage Then
            QMPath = System.IO.Path.Combine(mDestMapControl.SettingsFolder, "QuickMathScripts")
            Dim di As New System.IO.DirectoryInfo(QMPath)
            If Not di.Exists Then di.Create()
            Dim Files() = di.GetFiles("*.dll")
            ToolStripDropDownButtonQuickScript.DropDownItems.Clear()
            If Not Files Is Nothing Then
                For Each myfile In Files
                    ToolStripDropDownButtonQuickScript.DropDownItems.Add(System.IO.Path.GetFileNameWithoutExtension(myfile.FullName))
                Next
            End If
            'update Tooltiptext
            If Files.Count > 0 Then ToolStripDropDownButtonQuickScript.ToolTipText = "Run Quick Math DLL From " & di.FullName Else ToolStripDropDownButtonQuickScript.ToolTipText = "No Scripts in " & di.FullName
        End If
    End Sub

    Private Sub ToolStripMapMath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMapMath.Click
        mDestMapControl.RunMapMathSng(_CurrFieldFolder)
    End Sub

    Private Sub ToolStripMapMathMult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMapMathMult.Click
        mDestMapControl.RunMapMathMult(_CurrFieldFolder)
    End Sub

    ''' <summary>
    ''' Picks the selection filter from the geometry of the newly active layer. A SHP layer with
    ''' PolyLineZ geometry, for example, gives Select_Lines. SHP types not listed, and layer sources
    ''' other than SHP, CSV and DBF, leave the current filter unchanged.
    ''' </summary>
    Private Sub mDestMapControl_ActiveLayerChanged(ByVal LayerName As String) Handles mDestMapControl.ActiveLayerChanged
        ' LayerType and LaySource are filled in by GetLayerInfo, which takes them by reference.
        Dim LaySource As Structures.LayerSource
        Dim LayerType As String = ""
        mDestMapControl.GetLayerInfo(LayerName, LayerType, LaySource)
        Select Case LaySource
            Case Structures.LayerSource.SHPFile
                ' The SHP branch asks for the geometry type separately, because GetLayerInfo only
                ' reports the source format.
                Select Case mDestMapControl.GetSHPType(LayerName)
                    Case Structures.DrawObjectType.Point, Structures.DrawObjectType.PointZ
                        mDestMapControl.SelectionFilter = Structures.ObjectSelectionFilter.Select_Points
                    Case Structures.DrawObjectType.PolyLine, _
                         Structures.DrawObjectType.PolyLineZ, _
                         Structures.DrawObjectType.Line
                        mDestMapControl.SelectionFilter = Structures.ObjectSelectionFilter.Select_Lines
                    Case Structures.DrawObjectType.Polygon, _
                         Structures.DrawObjectType.PolyPolygon, _
                         Structures.DrawObjectType.PolygonZ
                        mDestMapControl.SelectionFilter = Structures.ObjectSelectionFilter.Select_Polygons
                End Select
                Exit Sub
            Case Structures.LayerSource.CSVFile, Structures.LayerSource.DBFFile
                'CSV Files and dbf file are representing points.
                mDestMapControl.SelectionFilter = Structures.ObjectSelectionFilter.Select_Points
        End Select

    End Sub

    Private Sub mDestMapControl_DrawingCompleted() Handles mDestMapControl.DrawingCompleted

    End Sub
    Private Sub mDestMapControl_HelperLineChanged() Handles mDestMapControl.HelperLineChanged
        tsslHelperLine.Text = mDestMapControl.HelperLine
    End Sub
    ''' <summary>
    ''' The value goes straight into the ToolStripProgressBar. A Progress outside the bar's
    ''' Minimum..Maximum range makes the Value setter throw ArgumentOutOfRangeException.
    ''' </summary>
    Private Sub mDestMapControl_Progress(ByVal Task As String, ByVal Progress As Integer) Handles mDestMapControl.Progress
        ProgressBarValue = Progress
        ProgressBarText = Task
    End Sub

    ''' <summary>
    ''' The getter reads only the bar, while the setter shows or hides both the bar and its label
    ''' together.
    ''' </summary>
    Public Property ProgressVisible() As Boolean
        Get
            Return tsProgressBar.Visible
        End Get
        Set(ByVal value As Boolean)
            tsProgressBar.Visible = value
            tsProgressLabel.Visible = value
        End Set
    End Property

    Public Property ProgressBarValue() As Integer
        Get
            Return tsProgressBar.Value
        End Get
        Set(ByVal value As Integer)
            tsProgressBar.Value = value
        End Set
    End Property

    Public Property ProgressBarText() As String
        Get
            Return tsProgressLabel.Text
        End Get
        Set(ByVal value As String)
            tsProgressLabel.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Assigning this rewires every Handles-based event handler in this class. It does not refresh
    ''' check states or the quick script list for the new control.
    ''' </summary>
    Public Property DestMapControl() As MapDisplayControl
        Get
            Return mDestMapControl
        End Get
        Set(ByVal value As MapDisplayControl)
            mDestMapControl = value
        End Set
    End Property

    Public Property ShowProfile() As Boolean
        Get
            Return _ShowProfile
        End Get
        Set(ByVal value As Boolean)
            _ShowProfile = value
            ToolStripProfile.Visible = value
        End Set
    End Property

    Public Property ShowPrint() As Boolean
        Get
            Return _ShowPrint
        End Get
        Set(ByVal value As Boolean)
            _ShowPrint = value
            ToolStripPrint.Visible = value
        End Set
    End Property


    ''' <summary>
    ''' Toggles the selection buttons, their separators and the selection count label as a group.
    ''' The point, line and polygon filter buttons are not part of this group.
    ''' </summary>
    Public Property ShowSelectTools() As Boolean
        Get
            Return _ShowSelectTools
        End Get
        Set(ByVal value As Boolean)
            _ShowSelectTools = value
            ToolStripSeparator5.Visible = value
            ToolStripSeparator4.Visible = value
            ToolStripSeparator3.Visible = value
            ToolStripSelReplace.Visible = value
            ToolStripSelectAdd.Visible = value
            ToolStripSelectSubtract.Visible = value
            ToolStripClearSelection.Visible = value
            ToolStripSelectClick.Visible = value
            ToolStripSelectByRectangle.Visible = value
            ToolStripSelectByPolygon.Visible = value
            ToolStripSaveSelection.Visible = value
            TSBLlb1.Visible = value
            tsblblSelCount.Visible = value
        End Set
    End Property

    Public Property ShowMapMath() As Boolean
        Get
            Return _ShowMapMath
        End Get
        Set(ByVal value As Boolean)
            _ShowMapMath = value
            ToolStripMapMath.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Brings the three select-mode buttons into line with a mode set elsewhere, without touching
    ''' the map control. Only the button matching SelectionMode can end up checked, and only when
    ''' FindDrawingOn is True. For example, (False, SelectMode_Add) leaves all three unchecked.
    ''' </summary>
    Public Sub UpdateFindDrawingButtons(ByVal FindDrawingOn As Boolean, ByVal SelectionMode As Structures.ObjectSelectionOperator)
        ExternalCall = True
        Select Case SelectionMode
            Case Structures.ObjectSelectionOperator.SelectMode_Replace
                ToolStripSelReplace.Checked = FindDrawingOn
                ToolStripSelectAdd.Checked = False
                ToolStripSelectSubtract.Checked = False
            Case Structures.ObjectSelectionOperator.SelectMode_Add
                ToolStripSelReplace.Checked = False
                ToolStripSelectAdd.Checked = FindDrawingOn
                ToolStripSelectSubtract.Checked = False
            Case Structures.ObjectSelectionOperator.SelectMode_Subtract
                ToolStripSelReplace.Checked = False
                ToolStripSelectAdd.Checked = False
                ToolStripSelectSubtract.Checked = FindDrawingOn
        End Select
        ExternalCall = False
    End Sub

#End Region
#Region " Toolstrip Buttons "
    Private Sub ToolStripZoomExtents_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripZoomExtents.Click
        ' Every navigation button starts this way, so a zoom or pan mode is never armed while
        ' find-drawing is still on.
        ClearSelectionTools()
        ' Rescales first, so the DrawMap that follows renders at the new full extent.
        mDestMapControl.ScaleToExtents()
        mDestMapControl.DrawMap()
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        ClearSelectionTools()
        mDestMapControl.ZoomRectangle = True
    End Sub

    Private Sub ToolStripZoomIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripZoomIn.Click
        ClearSelectionTools()
        ' While GPS runs, the zoom happens at once, centred on the current GPS northing and
        ' easting. Otherwise zoom is armed for the user's next click on the map.
        If mDestMapControl.GPSIsRunning Then
            mDestMapControl.ZoomIn(mDestMapControl.Position.GPSNorthing, mDestMapControl.Position.GPSEasting)
        Else
            mDestMapControl.ZoomInOnClick = True
        End If
    End Sub

    Private Sub ToolStripZoomOut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripZoomOut.Click
        ClearSelectionTools()
        If mDestMapControl.GPSIsRunning Then
            mDestMapControl.ZoomOut(mDestMapControl.Position.GPSNorthing, mDestMapControl.Position.GPSEasting)
        Else
            mDestMapControl.ZoomOutOnClick = True
        End If
    End Sub

    Private Sub ToolStripPan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripPan.Click
        ClearSelectionTools()
        mDestMapControl.PanOnClick = True
    End Sub

    Private Sub ToolstripMeasure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolstripMeasure.Click
        ClearSelectionTools()
        mDestMapControl.Measure = True
    End Sub

    Private Sub ToolStripProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripProfile.Click
        ClearSelectionTools()
        mDestMapControl.Profile = True
    End Sub

    ''' <summary>
    ''' Unchecks the three select-mode buttons and switches off find-drawing on the map. Other modes
    ''' such as ZoomRectangle or Measure are left as they are.
    ''' </summary>
    Private Sub ClearSelectionTools()
        ToolStripSelReplace.Checked = False
        ToolStripSelectAdd.Checked = False
        ToolStripSelectSubtract.Checked = False
        mDestMapControl.SetFindDrawing = False
    End Sub
    ''' <summary>
    ''' Acts as a toggle. A click on the checked button turns find-drawing off. Otherwise the mode
    ''' is stored on the map before find-drawing is enabled, and the other two mode buttons are
    ''' unchecked.
    ''' </summary>
    Private Sub ToolStripSelReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSelReplace.Click
        'Check tools that should not be on
        mDestMapControl.ZoomRectangle = False
        mDestMapControl.Profile = False
        mDestMapControl.Measure = False
        mDestMapControl.ZoomOutOnClick = False
        mDestMapControl.ZoomInOnClick = False
        ' The check state is read before anything here changes it, so it reflects the state from
        ' before this click.
        If ToolStripSelReplace.CheckState = CheckState.Checked Then
            ToolStripSelReplace.Checked = False
            mDestMapControl.SetFindDrawing = False
        Else
            ToolStripSelReplace.Checked = True
            ToolStripSelectAdd.Checked = False
            ToolStripSelectSubtract.Checked = False
            mDestMapControl.SelectionMode = Structures.ObjectSelectionOperator.SelectMode_Replace
            mDestMapControl.SetFindDrawing = ToolStripSelReplace.Checked
        End If
    End Sub

    ''' <summary>
    ''' Same toggle pattern as Replace, with SelectMode_Add.
    ''' </summary>
    Private Sub ToolStripSelectAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSelectAdd.Click
        'Check tools that should not be on
        mDestMapControl.ZoomRectangle = False
        mDestMapControl.Profile = False
        mDestMapControl.Measure = False
        mDestMapControl.ZoomOutOnClick = False
        mDestMapControl.ZoomInOnClick = False
        If ToolStripSelectAdd.CheckState = CheckState.Checked Then
            ToolStripSelectAdd.Checked = False
            mDestMapControl.SetFindDrawing = False
        Else
            ToolStripSelReplace.Checked = False
            ToolStripSelectAdd.Checked = True
            ToolStripSelectSubtract.Checked = False
            mDestMapControl.SelectionMode = Structures.ObjectSelectionOperator.SelectMode_Add
            mDestMapControl.SetFindDrawing = ToolStripSelectAdd.Checked
        End If
    End Sub
    ''' <summary>
    ''' Same toggle pattern as Replace, with SelectMode_Subtract.
    ''' </summary>
    Private Sub ToolStripSelectSubtract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSelectSubtract.Click
        'Check tools that should not be on
        mDestMapControl.ZoomRectangle = False
        mDestMapControl.Profile = False
        mDestMapControl.Measure = False
        mDestMapControl.ZoomOutOnClick = False
        mDestMapControl.ZoomInOnClick = False
        If ToolStripSelectSubtract.CheckState = CheckState.Checked Then
            ToolStripSelectSubtract.Checked = False
            mDestMapControl.SetFindDrawing = False
        Else
            ToolStripSelReplace.Checked = False
            ToolStripSelectAdd.Checked = False
            ToolStripSelectSubtract.Checked = True
            mDestMapControl.SelectionMode = Structures.ObjectSelectionOperator.SelectMode_Subtract
            mDestMapControl.SetFindDrawing = ToolStripSelectSubtract.Checked
        End If
    End Sub

    Private Sub ToolStripSaveSelection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSaveSelection.Click
        Dim AddDlg As SaveFileDialog = New SaveFileDialog()
        ' The dialog opens in the map control's FieldFolder, and nothing is saved if the user
        ' cancels.
        AddDlg.InitialDirectory = DestMapControl.FieldFolder
        AddDlg.Title = "Select SHP File Name"
        AddDlg.Filter = "SHP files (*.shp)|*.shp"
        AddDlg.FilterIndex = 0
        If AddDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim FileName As String = AddDlg.FileName
            mDestMapControl.SaveSelectedObjectsToNewSHP(FileName)
        End If
    End Sub

    ''' <summary>
    ''' Clears both the selected objects and the selected object collection on the map control.
    ''' </summary>
    Private Sub ToolStripClearSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripClearSelection.Click
        mDestMapControl.ClearSelectedObjects()
        mDestMapControl.ClearSelectedObjectCollection()
    End Sub

    Private Sub ToolStripSelectClick_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSelectClick.Click

        mDestMapControl.ZoomRectangle = False
        mDestMapControl.Profile = False
        mDestMapControl.Measure = False
        mDestMapControl.ZoomOutOnClick = False
        mDestMapControl.ZoomInOnClick = False
        ' Turns find-drawing on without changing SelectionMode or the mode buttons, so the last
        ' chosen replace, add or subtract mode applies.
        mDestMapControl.SetFindDrawing = True
    End Sub
    Private Sub ToolStripSelectByRectangle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSelectByRectangle.Click
        mDestMapControl.ZoomRectangle = False
        mDestMapControl.Profile = False
        mDestMapControl.Measure = False
        mDestMapControl.ZoomOutOnClick = False
        mDestMapControl.ZoomInOnClick = False
        ' The navigation modes are switched off first so the rectangle drag is read as a selection
        ' rather than a zoom.
        mDestMapControl.SelectByRectangle = True
    End Sub
    Private Sub ToolStripSelectByPolygon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSelectByPolygon.Click
        mDestMapControl.ZoomRectangle = False
        mDestMapControl.Profile = False
        mDestMapControl.Measure = False
        mDestMapControl.ZoomOutOnClick = False
        mDestMapControl.ZoomInOnClick = False
        mDestMapControl.SelectByPolygon = True
    End Sub
    Private Sub ToolStripPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripPrint.Click
        ' RaiseEvent runs the handlers synchronously, so the host finishes printing before the map
        ' is invalidated and repainted.
        RaiseEvent PrintTheMap()
        DestMapControl.Invalidate()
    End Sub

    ''' <summary>
    ''' The three filter buttons behave as a radio group: the clicked one is checked, the other two
    ''' are cleared, and the map's filter is set to match.
    ''' </summary>
    Private Sub ToolStripSelectPoints_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSelectPoints.Click
        ToolStripSelectPoints.CheckState = CheckState.Checked
        ToolStripSelectLines.CheckState = CheckState.Unchecked
        ToolStripSelectPolygons.CheckState = CheckState.Unchecked
        mDestMapControl.SelectionFilter = Structures.ObjectSelectionFilter.Select_Points
    End Sub

    Private Sub ToolStripSelectLines_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSelectLines.Click
        ToolStripSelectPoints.CheckState = CheckState.Unchecked
        ToolStripSelectLines.CheckState = CheckState.Checked
        ToolStripSelectPolygons.CheckState = CheckState.Unchecked
        mDestMapControl.SelectionFilter = Structures.ObjectSelectionFilter.Select_Lines
    End Sub

    Private Sub ToolStripSelectPolygons_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSelectPolygons.Click
        ToolStripSelectPoints.CheckState = CheckState.Unchecked
        ToolStripSelectLines.CheckState = CheckState.Unchecked
        ToolStripSelectPolygons.CheckState = CheckState.Checked
        mDestMapControl.SelectionFilter = Structures.ObjectSelectionFilter.Select_Polygons
    End Sub
#End Region

    ''' <summary>
    ''' Keeps the toolbar at 55 pixels at 96 DPI, scaled by the screen's horizontal DPI. At 120 DPI
    ''' that is 68.75, stored as 69. At 144 DPI it is 82.5, which VB's conversion to Integer rounds
    ''' to the even value 82.
    ''' </summary>
    Private Sub ucMapToolbar_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim DpiX As Single
        ' A Graphics object is created only to read DpiX and is disposed right after by the Using
        ' block.
        Using g As System.Drawing.Graphics = Me.CreateGraphics
            DpiX = g.DpiX
        End Using
        Me.Height = 55 * (DpiX / 96)
    End Sub

    Private Sub mDestMapControl_SelectedObjectsChanged(ByVal ObjectCount As Integer) Handles mDestMapControl.SelectedObjectsChanged
        ' The Integer count is converted implicitly to the label's text.
        tsblblSelCount.Text = ObjectCount

    End Sub

    Private Sub ToolStripDropDownButtonQuickScript_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStripDropDownButtonQuickScript.DropDownItemClicked
        ' The path is rebuilt from the item text and the QMPath of the latest scan, e.g. item
        ' "Yield" becomes QMPath\Yield.dll. ToString on a ToolStripItem returns its Text.
        Dim pathtoDLL = System.IO.Path.Combine(QMPath, e.ClickedItem.ToString()) & ".dll"
        mDestMapControl.RunQuickScript(pathtoDLL)
    End Sub
End Class
