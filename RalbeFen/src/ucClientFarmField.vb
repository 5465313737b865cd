' Keeps a client, farm and field choice in step with a folder tree under a base folder. Each
' level's combo box lists the subfolders of the path chosen one level up, and each pick builds the
' next path by appending the folder name and a backslash. Picking a client refills the farms and
' selects the first one, which refills the fields and selects the first one, so one client pick
' runs all the way down to the field handler. That handler loads the bound data tree, passes the
' folders to the bound map, raises FieldChanged and reads or creates FieldInfo.xml, which the
' toolbar buttons later rewrite. Option Compare Text makes the = and <> tests on combo text ignore
' case, but the EndsWith folder filters still match case.
Option Compare Text

Imports System.IO
Imports System.Drawing.Drawing2D

Public Class ucClientFarmField
    Inherits UserControl

    ''' <summary>
    ''' The client name is appended straight onto this value, so it must end with a path separator.
    ''' For example, D:\Data\ plus client Smith gives D:\Data\Smith\.
    ''' </summary>
    Private _BaseFolder As String
    ''' <summary>
    ''' Each path ends with a backslash and extends the path above it. An "all" entry at a level
    ''' makes that path equal to its parent instead, so with Z All Farms the field path is the
    ''' client folder.
    ''' </summary>
    Private _ClientPath As String
    Private _FarmPath As String
    Private _FieldPath As String

    ''' <summary>
    ''' These change only when a real folder is picked. After a blank or "all" choice they still
    ''' name the last real selection.
    ''' </summary>
    Private _SelectedClient As String
    Private _SelectedFarm As String
    Private _SelectedField As String
    ''' <summary>
    ''' The field handler clears these. In this class only their public setters write them
    ''' otherwise.
    ''' </summary>
    Private _SelectedItemPath As String
    Private _SelectedItem As String

    ''' <summary>
    ''' Both are optional and skipped when Nothing. Each receives the base folder when it or the
    ''' base folder is assigned, whichever comes second, so the order of assignment does not matter.
    ''' </summary>
    Private _BoundDataTree As ucDataTree
    Private _BoundMap As MapDisplayControl
    ''' <summary>
    ''' False hides the field picker, but a client or farm pick still selects a field in code.
    ''' </summary>
    Private _FieldSelVisible As Boolean = True
    ''' <summary>
    ''' Only the Resize handler reads this. Changing it alters the height only when Resize next
    ''' fires.
    ''' </summary>
    Private _FieldOptionsToolBarVisible As Boolean
    ''' <summary>
    ''' Replaced on each field change while a map is bound. The toolbar handlers write into whatever
    ''' document it holds and save it under the current field path.
    ''' </summary>
    Private _FieldInfoDoc As FieldInfo

    Public Property FieldInfoDoc() As FieldInfo
        Get
            Return _FieldInfoDoc
        End Get
        Set(ByVal value As FieldInfo)
            _FieldInfoDoc = value
        End Set
    End Property

    Public Property FieldOptionsToolBarVisible() As Boolean
        Get
            Return _FieldOptionsToolBarVisible
        End Get
        Set(ByVal value As Boolean)
            ' The toolbar shows or hides at once, but the height (160 or 130 units) waits for the
            ' next Resize.
            _FieldOptionsToolBarVisible = value
            Me.ToolStripFieldOptions.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Raised after the tree and map are updated but before FieldInfoDoc is replaced, so handlers
    ''' still see the previous field's document.
    ''' </summary>
    Public Event FieldChanged()
    Private Sub ucClientFarmField_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Scales the fixed heights from 96-DPI units. At 144 DPI the ratio is 1.5, so 160 becomes
        ' 240 pixels and 130 becomes 195.
        Dim Graphic As Graphics = Me.CreateGraphics()
        Dim DisplayPPI As Single = Graphic.DpiX
        Graphic.Dispose()

        If _FieldOptionsToolBarVisible Then
            Me.Height = 160 * (DisplayPPI / 96)
        Else
            Me.Height = 130 * (DisplayPPI / 96)
        End If
        ' Stretches the client combo to 6 pixels short of GroupBox2's width, measured from the
        ' combo's Left. The farm and field combos copy that width so all three line up.
        Me.cmbClient.Width = Me.GroupBox2.Width - Me.cmbClient.Left - 6
        Me.cmbFarm.Width = Me.cmbClient.Width
        Me.cmbField.Width = Me.cmbClient.Width
    End Sub
    Private Sub btnNewClient_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNewClient.Click
        'Create new CLient folder
        Dim MyInputBox As DialogInputBox = New DialogInputBox
        MyInputBox.SetCaptions("Enter a New Client Name", "", "", False, False)
        Dim InputResult As DialogResult = MyInputBox.ShowDialog()

        Dim DirectoryToSearch As DirectoryInfo = New DirectoryInfo(_BaseFolder)
        If DirectoryToSearch.Exists = True Then
            If InputResult = Windows.Forms.DialogResult.OK AndAlso MyInputBox.Value <> "" Then
                Try
                    ' If the folder already exists, CreateSubdirectory returns it without error.
                    ' Invalid characters throw, and the Catch reports that. The list is reloaded
                    ' first so the new name is there to select.
                    Dim NewFolder As DirectoryInfo = DirectoryToSearch.CreateSubdirectory(MyInputBox.Value)
                    LoadClientCombo()
                    CommonFunctions.SetComboFromValue(cmbClient, MyInputBox.Value)
                Catch ex As Exception
                    MessageBox.Show("New Client Not Created! " & vbCrLf & ex.Message)
                End Try
            End If
        Else
            MessageBox.Show("Problem with Path " & _BaseFolder & ". Client Not Created")
        End If
        MyInputBox.Dispose()
        MyInputBox = Nothing
    End Sub
    Private Sub btnNewFarm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNewFarm.Click
        'Create new Farm folder
        Dim MyInputBox As DialogInputBox = New DialogInputBox
        MyInputBox.SetCaptions("Enter a New Farm Name", "", "", False, False)
        Dim InputResult As DialogResult = MyInputBox.ShowDialog()

        ' With no client path there is no parent folder to create the farm in, so whatever was
        ' typed is discarded.
        If _ClientPath Is Nothing Then MyInputBox.Dispose() : Exit Sub
        Dim DirectoryToSearch As DirectoryInfo = New DirectoryInfo(_ClientPath)
        If DirectoryToSearch.Exists = True Then
            If InputResult = Windows.Forms.DialogResult.OK AndAlso MyInputBox.Value <> "" Then
                Try
                    Dim NewFolder As DirectoryInfo = DirectoryToSearch.CreateSubdirectory(MyInputBox.Value)
                    LoadFarmCombo()
                    ' FindString picks the first item that starts with the typed text, ignoring
                    ' case. Setting the index runs the farm handler. A new, empty farm lists only
                    ' Z All Fields, so that entry is selected and the field path becomes the farm
                    ' folder.
                    cmbFarm.SelectedIndex = cmbFarm.FindString(MyInputBox.Value)
                Catch ex As Exception
                    MessageBox.Show("New Farm Not Created! " & vbCrLf & ex.Message)
                End Try
            End If
        Else
            MessageBox.Show("Problem with Path " & _ClientPath & ". Farm Not Created")
        End If
        MyInputBox.Dispose()
        MyInputBox = Nothing
    End Sub
    Private Sub btnNewField_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNewField.Click
        'Create new field folder
        Dim MyInputBox As New DialogInputBox()

        ' This check runs before the dialog, so with no farm chosen no prompt appears at all.
        If _FarmPath Is Nothing Then MyInputBox.Dispose() : Exit Sub

        Dim DirectoryToSearch As DirectoryInfo = New DirectoryInfo(_FarmPath)
        If DirectoryToSearch.Exists = True Then
            MyInputBox.SetCaptions("Enter as New Field Name", "Input Required", "", False, False)
            Dim InputResult As DialogResult = MyInputBox.ShowDialog()
            If InputResult = Windows.Forms.DialogResult.OK AndAlso MyInputBox.Value <> "" Then
                Try
                    Dim NewFolder As DirectoryInfo = DirectoryToSearch.CreateSubdirectory(MyInputBox.Value)
                    LoadFieldsCombo()
                    cmbField.SelectedIndex = cmbField.FindString(MyInputBox.Value)
                Catch ex As Exception
                    MessageBox.Show("New Field Not Created! " & vbCrLf & ex.Message)
                End Try
            End If
        Else
            MessageBox.Show("Problem with Path " & _FarmPath & ". Field Not Created")
        End If
        MyInputBox.Dispose()
        MyInputBox = Nothing
    End Sub

    Public Property FieldSelVisible() As Boolean
        Get
            Return _FieldSelVisible
        End Get
        Set(ByVal value As Boolean)
            ' Hides the field combo, its button and Label4 together, so only client and farm stay
            ' visible.
            _FieldSelVisible = value
            Me.cmbField.Visible = value
            Me.btnNewField.Visible = value
            Me.Label4.Visible = value
        End Set
    End Property

    Public Property BoundMap() As MapDisplayControl
        Get
            Return _BoundMap
        End Get
        Set(ByVal value As MapDisplayControl)
            ' Pushes the base folder only if one is already known; otherwise the BaseFolder setter
            ' does it when assigned.
            _BoundMap = value
            If _BaseFolder IsNot Nothing Then
                _BoundMap.BaseFolder = _BaseFolder
            End If
        End Set
    End Property
    Public Property BoundDataTree() As ucDataTree
        Get
            Return _BoundDataTree
        End Get
        Set(ByVal value As ucDataTree)
            ' Same rule as BoundMap: the tree start path follows the base folder whenever both are
            ' set.
            _BoundDataTree = value
            If _BaseFolder IsNot Nothing Then
                _BoundDataTree.TreeStartPath = _BaseFolder
            End If
        End Set
    End Property

    Public Property SelectedItem() As String
        Get
            Return _SelectedItem
        End Get
        Set(ByVal value As String)
            _SelectedItem = value
        End Set
    End Property

    Public Property SelectedItemPath() As String
        Get
            Return _SelectedItemPath
        End Get
        Set(ByVal value As String)
            _SelectedItemPath = value
        End Set
    End Property

    ''' <summary>
    ''' Plain storage: setting these moves no combo and rebuilds no path.
    ''' </summary>
    Public Property SelectedClient() As String
        Get
            Return _SelectedClient
        End Get
        Set(ByVal value As String)
            _SelectedClient = value
        End Set
    End Property

    Public Property SelectedFarm() As String
        Get
            Return _SelectedFarm
        End Get
        Set(ByVal value As String)
            _SelectedFarm = value
        End Set
    End Property

    Public Property SelectedField() As String
        Get
            Return _SelectedField
        End Get
        Set(ByVal value As String)
            _SelectedField = value
        End Set
    End Property

    Public Property BaseFolder() As String
        Get
            Return _BaseFolder
        End Get
        Set(ByVal value As String)
            ' Passes the folder at once to whichever partners are bound. The client combo is only
            ' refilled when LoadClientCombo runs or the list drops down.
            _BaseFolder = value
            If _BoundDataTree IsNot Nothing Then _BoundDataTree.TreeStartPath = _BaseFolder
            If _BoundMap IsNot Nothing Then
                _BoundMap.BaseFolder = _BaseFolder
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting a path here bypasses the combos and the map. The matching Load…Combo method reads it
    ''' on its next call.
    ''' </summary>
    Public Property ClientPath() As String
        Get
            Return _ClientPath
        End Get
        Set(ByVal value As String)
            _ClientPath = value
        End Set
    End Property

    Public Property FarmPath() As String
        Get
            Return _FarmPath
        End Get
        Set(ByVal value As String)
            _FarmPath = value
        End Set
    End Property

    Public Property FieldPath() As String
        Get
            Return _FieldPath
        End Get
        Set(ByVal value As String)
            _FieldPath = value
        End Set
    End Property

    ''' <summary>
    ''' Each drop-down reloads from disk, so folders added elsewhere appear without reopening the
    ''' control.
    ''' </summary>
    Private Sub cmbClient_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbClient.DropDown
        LoadClientCombo()
    End Sub
    Private Sub cmbClient_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbClient.SelectedIndexChanged
        ' Blank text changes no path but still falls through to the map update below.
        If cmbClient.Text = "" Then
        ElseIf cmbClient.Text = "Z All Clients" Then
            ' Every level points at the base folder and the tree loads there. The farm and field
            ' combos keep their old items.
            _ClientPath = _BaseFolder
            _FarmPath = _ClientPath
            _FieldPath = _FarmPath
            If _BoundDataTree IsNot Nothing Then _BoundDataTree.LoadTreeView(_FieldPath)
        Else
            ' For example, D:\Data\ plus Smith gives D:\Data\Smith\. Selecting farm index 0 runs
            ' the farm handler inside this call, so the farm and field paths are already set by
            ' the time the map update below runs.
            _ClientPath = _BaseFolder & cmbClient.Text & "\"
            LoadFarmCombo()
            If cmbFarm.Items.Count > 0 Then cmbFarm.SelectedIndex = 0
            _SelectedClient = cmbClient.Text
        End If
        ' The map receives all four folders after any cascade has finished.
        If _BoundMap IsNot Nothing Then
            With _BoundMap
                .BaseFolder = _BaseFolder
                .GrowerFolder = _ClientPath
                .FarmFolder = _FarmPath
                .FieldFolder = _FieldPath
            End With
        Else
            _BaseFolder = _BaseFolder
        End If
    End Sub
    Public Sub LoadClientCombo()
        ' GetDirectories returns full paths, so the suffix filter tests the whole path: a folder
        ' named OldImagery is skipped along with Imagery. The all-clients entry comes after the
        ' folders, so index 0 is a real folder whenever one exists.
        Dim fileList As String()
        Dim myfile As String
        Dim DirectoryToSearch As DirectoryInfo

        ' With no base folder, or one that does not exist, the existing list is left as it was.
        If _BaseFolder Is Nothing Then Exit Sub

        DirectoryToSearch = New DirectoryInfo(_BaseFolder)
        If DirectoryToSearch.Exists = False Then Exit Sub
        If _BaseFolder Is Nothing Then Exit Sub

        If DirectoryToSearch.Exists = True Then
            cmbClient.Items.Clear()
            fileList = Directory.GetDirectories(_BaseFolder)
            For Each myfile In fileList
                If Not myfile.EndsWith("_DB") _
                AndAlso Not myfile.EndsWith("CountyData") _
                AndAlso Not myfile.EndsWith("Imagery") _
                AndAlso Not myfile.EndsWith(".svn") Then
                    cmbClient.Items.Add(Path.GetFileName(myfile))
                End If
            Next
            cmbClient.Items.Add("Z All Clients")
        Else
            MessageBox.Show("A Data directory needs to be set before Starting")
        End If
    End Sub
    Private Sub cmbFarm_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFarm.DropDown
        LoadFarmCombo()
    End Sub
    Private Sub cmbFarm_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFarm.SelectedIndexChanged
        If cmbFarm.Text = "" Then
        ElseIf cmbFarm.Text = "Z All Farms" Then
            ' With no single farm chosen, the farm and field paths collapse to the client folder
            ' and field picking is disabled.
            _FarmPath = _ClientPath
            _FieldPath = _ClientPath
            cmbField.Enabled = False
            If _BoundDataTree IsNot Nothing Then _BoundDataTree.LoadTreeView(_FieldPath)
        Else
            'Set up Load files for field
            _FarmPath = _ClientPath & cmbFarm.Text & "\"
            ' Turned back on because a previous Z All Farms choice disabled it.
            cmbField.Enabled = True
            LoadFieldsCombo()
            ' Count is never zero after a load, because the list always ends with Z All Fields.
            ' For a farm with no subfolders, that entry is index 0.
            If cmbField.Items.Count > 0 Then cmbField.SelectedIndex = 0
            _SelectedFarm = cmbFarm.Text
        End If

        If _BoundMap IsNot Nothing Then
            With _BoundMap
                .BaseFolder = _BaseFolder
                .GrowerFolder = _ClientPath
                .FarmFolder = _FarmPath
                .FieldFolder = _FieldPath
            End With
        End If
    End Sub
    ''' <summary>
    ''' Same scheme as the client list, but branches, tags and trunk are also skipped.
    ''' </summary>
    Public Sub LoadFarmCombo()
        Dim DirectoryToSearch As DirectoryInfo
        Dim fileList As String()
        Dim myfile As String

        If _ClientPath Is Nothing Then Exit Sub

        DirectoryToSearch = New DirectoryInfo(_ClientPath)
        If DirectoryToSearch.Exists = False Then Exit Sub
        If _ClientPath Is Nothing Then Exit Sub

        If DirectoryToSearch.Exists = True Then
            cmbFarm.Items.Clear()
            fileList = Directory.GetDirectories(_ClientPath)
            For Each myfile In fileList
                If Not myfile.EndsWith("_DB") _
                    AndAlso Not myfile.EndsWith("branches") _
                    AndAlso Not myfile.EndsWith("tags") _
                    AndAlso Not myfile.EndsWith("trunk") _
                    AndAlso Not myfile.EndsWith("CountyData") _
                    AndAlso Not myfile.EndsWith("Imagery") _
                    AndAlso Not myfile.EndsWith(".svn") _
                    Then
                    cmbFarm.Items.Add(Path.GetFileName(myfile))
                End If
            Next
            cmbFarm.Items.Add("Z All Farms")
        End If
    End Sub

    Private Sub cmbFields_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbField.DropDown
        LoadFieldsCombo()
    End Sub
    Private Sub cmbFields_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbField.SelectedIndexChanged
        If cmbField.Text = "" Then
        ElseIf cmbField.Text = "Z All Fields" Then
            ' The field path becomes the farm folder, so the tree shows the whole farm.
            _FieldPath = _FarmPath
            If _BoundDataTree IsNot Nothing Then _BoundDataTree.LoadTreeView(_FieldPath)
        Else
            'Set up Load files for field
            _FieldPath = _FarmPath & cmbField.Text & "\"
            If _BoundDataTree IsNot Nothing Then _BoundDataTree.LoadTreeView(_FieldPath)
            _SelectedField = cmbField.Text
        End If

        If _BoundMap IsNot Nothing Then
            With _BoundMap
                .BaseFolder = _BaseFolder
                .GrowerFolder = _ClientPath
                .FarmFolder = _FarmPath
                .FieldFolder = _FieldPath
            End With
        End If

        ' Item selection belonged to the previous field, so it is cleared before listeners are
        ' notified.
        _SelectedItem = ""
        _SelectedItemPath = ""

        RaiseEvent FieldChanged()

        ' FieldInfo.xml is read or created only when a map is bound, because the UTM zone and the
        ' boundary search use it. An existing file is read as it is (only the field-option buttons
        ' below rewrite it), while a new one gets a fresh GUID. With "Z All Fields" selected,
        ' _FieldPath is the farm folder, so no file is read or written.
        If BoundMap IsNot Nothing AndAlso cmbField.Text <> "Z All Fields" Then
            FieldInfoDoc = New FieldInfo
            Dim fiFieldInfo As New FileInfo(_FieldPath & "FieldInfo.xml")
            If fiFieldInfo.Exists Then
                FieldInfoDoc = FieldInfoDoc.ReadFromFile(fiFieldInfo.FullName)
            Else
                With FieldInfoDoc
                    .FieldGUID = System.Guid.NewGuid
                    .GrowerName = cmbClient.Text
                    .GrowerPath = _ClientPath
                    .FarmName = cmbFarm.Text
                    .FarmPath = _FarmPath
                    .FieldName = cmbField.Text
                    .FieldPath = _FieldPath
                    ' The zone is copied from the map only when the file is created; nothing here
                    ' updates it afterward.
                    .UTMZone = BoundMap.UTMZone
                    Dim Polygonlist As New List(Of GK_Polygon)
                    Dim PolyPolyList As New List(Of GK_PolyPolygon)
                    ' The returned count is ignored. With no boundary shapefile, both lists stay
                    ' empty and are still saved.
                    SearchForBoundary(_FieldPath, Polygonlist, PolyPolyList)
                    .BoundaryPolygons = Polygonlist
                    .BoundaryPolyPolygons = PolyPolyList
                    .SaveToFile(_FieldPath & "FieldInfo.xml")
                End With
            End If
        End If

    End Sub
    ''' <summary>
    ''' Searches only the folder's top level for .shp files whose upper-cased name contains BOUND,
    ''' such as Field_Boundary.shp or Unbounded.shp. Only a single match is used; zero or several
    ''' matches add nothing and return 0. The match is loaded into the map just long enough to copy
    ''' its shapes onto the caller's lists, and then its layer is removed.
    ''' </summary>
    Private Function SearchForBoundary(ByVal SourceFilePath As String, ByRef PolygonList As List(Of GK_Polygon), ByRef PolyPolyList As List(Of GK_PolyPolygon)) As Integer
        Dim ItemCount As Integer
        Dim LyrInfoFiles As New List(Of FileInfo)
        Dim dircategory As New DirectoryInfo(SourceFilePath)
        For Each ChildFile As FileInfo In dircategory.GetFiles("*.shp")
            If ChildFile.Name.ToUpper.Contains("BOUND") Then LyrInfoFiles.Add(ChildFile)
        Next
        If LyrInfoFiles.Count = 0 Then Exit Function

        If LyrInfoFiles.Count = 1 Then
            _BoundMap.LoadSHP(LyrInfoFiles.Item(0).FullName)

            Dim TempDrawing As GK_DrawingLayer = _BoundMap.GetAccessToDrawing(LyrInfoFiles.Item(0).FullName)
            ' A Nothing drawing adds nothing, but the layer is still removed below.
            If TempDrawing Is Nothing Then
            ElseIf TempDrawing.Count > 0 Then
                For Each DrawObj As GK_DrawingObject In TempDrawing
                    ' Kinds are chosen by ObjType here, while the boundary button uses TypeOf.
                    ' Other object kinds are skipped and not counted.
                    If DrawObj.ObjType = Structures.DrawObjectType.Polygon Then
                        PolygonList.Add(CType(DrawObj, GK_Polygon))
                        ItemCount += 1
                    ElseIf DrawObj.ObjType = Structures.DrawObjectType.PolyPolygon Then
                        PolyPolyList.Add(CType(DrawObj, GK_PolyPolygon))
                        ItemCount += 1
                    End If
                Next
            End If
            _BoundMap.RemoveLayer(LyrInfoFiles.Item(0).FullName)
        ElseIf LyrInfoFiles.Count > 1 Then
        End If
        ' Counts each polygon or polypolygon copied. For example, a file with two polygons and one
        ' line returns 2.
        Return ItemCount
    End Function

    ''' <summary>
    ''' Uses the farm list's filters on the farm folder; each remaining subfolder is listed as a
    ''' field.
    ''' </summary>
    Public Sub LoadFieldsCombo()
        Dim DirectoryToSearch As DirectoryInfo
        Dim fileList As String()
        Dim myfile As String


        If _FarmPath Is Nothing Then Exit Sub
        DirectoryToSearch = New DirectoryInfo(_FarmPath)
        If DirectoryToSearch.Exists = False Then Exit Sub
        If _FarmPath Is Nothing Then Exit Sub

        If DirectoryToSearch.Exists = True Then
            cmbField.Items.Clear()
            fileList = Directory.GetDirectories(_FarmPath)
            For Each myfile In fileList
                If Not myfile.EndsWith("_DB") _
                AndAlso Not myfile.EndsWith("branches") _
                AndAlso Not myfile.EndsWith("tags") _
                AndAlso Not myfile.EndsWith("trunk") _
                AndAlso Not myfile.EndsWith("CountyData") _
                AndAlso Not myfile.EndsWith("Imagery") _
                AndAlso Not myfile.EndsWith(".svn") Then
                    cmbField.Items.Add(Path.GetFileName(myfile))
                End If
            Next
            cmbField.Items.Add("Z All Fields")
        End If

    End Sub

    ''' <summary>
    ''' The polygons and polypolygons selected on the bound map become the field's boundary in its
    ''' FieldInfo.xml; other selected objects are left out. With nothing selected the boundary is
    ''' kept.
    ''' </summary>
    Private Sub tsbSetActiveBoundary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSetActiveBoundary.Click
        ' Needs a bound map and a FieldInfoDoc already loaded by the field handler, and writes
        ' under the current field path. TypeOf also accepts subclasses of the two types.
        Dim Selected() As GK_DrawingObject = _BoundMap.GetSelectedObjects()
        If Selected Is Nothing Then Exit Sub
        Dim Polygonlist As New List(Of GK_Polygon)
        Dim PolyPolyList As New List(Of GK_PolyPolygon)
        For Each DrawObj As GK_DrawingObject In Selected
            If TypeOf DrawObj Is GK_Polygon Then
                Polygonlist.Add(CType(DrawObj, GK_Polygon))
            ElseIf TypeOf DrawObj Is GK_PolyPolygon Then
                PolyPolyList.Add(CType(DrawObj, GK_PolyPolygon))
            End If
        Next
        FieldInfoDoc.BoundaryPolygons = Polygonlist
        FieldInfoDoc.BoundaryPolyPolygons = PolyPolyList
        FieldInfoDoc.SaveToFile(_FieldPath & "FieldInfo.xml")
    End Sub

    ''' <summary>
    ''' The bound map's active image becomes the field's background image: its bitmap, its
    ''' north-west corner and its cell size. FieldInfo.xml keeps the corner and the cell size.
    ''' </summary>
    Private Sub tsbSetBackgroundImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSetBackgroundImage.Click
        ' Only the map's active layer is tried. When the access call returns Nothing, no field is
        ' changed and nothing is saved.
        Dim Image As GK_RasterLayer = _BoundMap.GetAccessToRaster(_BoundMap.ActiveLayer)
        If Image Is Nothing Then Exit Sub
        With FieldInfoDoc
            .ExtractedNAIP = Image.emBitmap
            .ExtNAIPNWX = Image.UpperLeftX
            .ExtNAIPNWY = Image.UpperLeftY
            .ExtNAIPResX = Image.XResolution
            .ExtNAIPResY = Image.YResolution
            .SaveToFile(_FieldPath & "FieldInfo.xml")
        End With
    End Sub

    ''' <summary>
    ''' Loads the layout that Save View as Default left in the field folder (DefaultView.GKT_MAP)
    ''' through the map's own layout loader: its layers and, past the licence check, its view.
    ''' </summary>
    Private Sub tsbLoadDefaultView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbLoadDefaultView.Click
        ' Uses the same base name as the save button, so both buttons refer to the layout in the
        ' current field folder.
        _BoundMap.LoadMapLayout(_FieldPath & "DefaultView")
    End Sub

    ''' <summary>
    ''' The map's loaded layers become the field's DefaultLayerList in FieldInfo.xml, and the map
    ''' saves its own layout (layers, their visibility, the view) beside it as DefaultView.GKT_MAP.
    ''' </summary>
    Private Sub tsbSaveDefaultView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSaveDefaultView.Click
        ' Layers are listed as drawing layers, then data rasters, then display rasters.
        ' FieldInfo.xml is written before the map saves its layout, so the layer list is already
        ' stored even if the layout save fails.
        FieldInfoDoc.DefaultLayerList = _BoundMap.GetDrawingLayerList.Concat(_BoundMap.GetDataRasterList).Concat(_BoundMap.GetDisplayRasterList).ToList
        FieldInfoDoc.SaveToFile(_FieldPath & "FieldInfo.xml")
        _BoundMap.SaveMapLayout(_FieldPath & "DefaultView")
    End Sub

    ' Upload Changes and Download Changes (hidden in the designer): nothing in the code names a
    ' place to upload to or download from, so these two do nothing.
    Private Sub tsbCommitChanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbCommitChanges.Click

    End Sub

    Private Sub tsbGetChanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbGetChanges.Click

    End Sub
End Class
