' Lets the user pick a client, farm and field from a three-level folder tree under a base folder,
' and keeps a bound data tree and map display pointed at the chosen folders. Each combo is
' refilled from the subfolders of the level above when it drops down or its parent changes, and a
' client choice cascades through the first farm to the first field. The path fields are shared by
' all handlers and get a trailing backslash before being pushed to the map. On each field
' selection the control raises FieldChanged, then reads, or creates and saves, a FieldInfo.xml
' describing the field and its boundary shapes. The buttons create a new subfolder at their level
' and reload the matching combo.
Option Compare Text
Option Explicit On

Imports System.IO
Public Class ucClientFarmFieldBdy

    ''' <summary>
    ''' Root folder whose subfolders are clients; pushed to both bound controls whenever the
    ''' BaseFolder property is set.
    ''' </summary>
    Private _BaseFolder As String
    ''' <summary>
    ''' For an "All" entry a level takes the path of the level above, so the field path may point at
    ''' a farm, a client or the base folder.
    ''' </summary>
    Private _ClientPath As String
    Private _FarmPath As String
    Private _FieldPath As String
    ''' <summary>
    ''' Names of the last real entry chosen at each level; choosing an "All" entry leaves them
    ''' unchanged.
    ''' </summary>
    Private _SelectedClient As String
    Private _SelectedFarm As String
    Private _SelectedField As String
    ''' <summary>
    ''' Cleared on every field selection; otherwise changed only through their properties.
    ''' </summary>
    Private _SelectedItemPath As String
    Private _SelectedItem As String
    Private _BoundDataTree As ucDataTree
    Private _BoundMap As MapDisplayControl
    ''' <summary>
    ''' Replaced by a new instance on each field selection while a map is bound, so references taken
    ''' earlier keep the previous field's document.
    ''' </summary>
    Private _FieldInfoDoc As FieldInfo

    ''' <summary>
    ''' Raised on every field selection, including the all-fields entry, after the map folders are
    ''' updated.
    ''' </summary>
    Public Event FieldChanged()

    Public Property FieldInfoDoc() As FieldInfo
        Get
            Return _FieldInfoDoc
        End Get
        Set(ByVal value As FieldInfo)
            _FieldInfoDoc = value
        End Set
    End Property


    ''' <summary>
    ''' Keeps the height at 124 pixels at 96 DPI, scaled by the horizontal DPI; at 144 DPI that is
    ''' 124 * 1.5 = 186. Each combo then stretches to the group box's right edge, less a 6-pixel
    ''' margin.
    ''' </summary>
    Private Sub ucClientFarmField_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The Graphics object is needed only for the DPI and is disposed straight away.
        Dim g As Graphics = Me.CreateGraphics

        Dim dpiX As Single = g.DpiX
        g.Dispose()

        Me.Height = CInt(124 * (dpiX / 96))

        cmbClient.Width = GroupBox2.Width - cmbClient.Left - 6
        cmbFarm.Width = cmbClient.Width
        cmbField.Width = cmbClient.Width
        cmbBoundary.Width = cmbClient.Width


    End Sub

    ''' <summary>
    ''' Creates the typed name as a subfolder of the base folder, reloads the client list and hands
    ''' the name to SetComboFromValue for the client combo.
    ''' </summary>
    Private Sub btnNewClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewClient.Click
        Dim inputbox As New DialogInputBox
        inputbox.SetCaptions("Enter a New Client Name", "", "", False, False)

        ' The dialog is shown before the base folder is checked, so a missing folder is reported
        ' only after a name has been typed.
        Dim dr As System.Windows.Forms.DialogResult = inputbox.ShowDialog()

        Dim DI As New DirectoryInfo(_BaseFolder)

        If DI.Exists Then
            ' A cancelled dialog or an empty name creates nothing and shows no message.
            If dr = Windows.Forms.DialogResult.OK AndAlso inputbox.Value <> "" Then
                Try
                    DI.CreateSubdirectory(inputbox.Value)
                    LoadClientCombo()

                    CommonFunctions.SetComboFromValue(cmbClient, inputbox.Value)
                Catch ex As Exception

                    ' Chr(13) & Chr(10) puts the exception text on its own line.
                    MessageBox.Show("New Client Not Created! " & Chr(13) & Chr(10) & ex.Message)
                End Try


            End If
        Else
            MessageBox.Show("Problem with Path " & _BaseFolder & ". Client Not Created")
        End If

        inputbox.Dispose()
        inputbox = Nothing


    End Sub

    ''' <summary>
    ''' Same flow as the client button, one level down under the current client path. The dialog
    ''' still appears when no client path is set, but nothing is created then.
    ''' </summary>
    Private Sub btnNewFarm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewFarm.Click
        Dim inputbox As New DialogInputBox

        inputbox.SetCaptions("Enter a New Farm Name", "", "", False, False)

        Dim dr As System.Windows.Forms.DialogResult

        dr = inputbox.ShowDialog()

        Dim DI As DirectoryInfo

        If Not _ClientPath Is Nothing Then
            DI = New DirectoryInfo(_ClientPath)
            If DI.Exists Then
                If dr = Windows.Forms.DialogResult.OK AndAlso inputbox.Value <> "" Then
                    Try
                        DI.CreateSubdirectory(inputbox.Value)
                        LoadFarmCombo()
                        ' FindString returns the first item that starts with the text, ignoring
                        ' case, or -1, which clears the selection. Setting the index runs the farm
                        ' handler, which fills and selects the fields.
                        cmbFarm.SelectedIndex = cmbFarm.FindString(inputbox.Value)
                    Catch ex As Exception
                        MessageBox.Show("New Farm Not Created! " & Chr(13) & Chr(10) & ex.Message)
                    End Try

                End If
            Else
                MessageBox.Show("Problem with Path " & _ClientPath & ". Farm Not Created")
            End If

            ' The dialog is disposed here when a client path exists and below otherwise; setting
            ' the variable to Nothing stops the second Dispose from running.
            inputbox.Dispose()
            inputbox = Nothing

        End If
        If Not inputbox Is Nothing Then
            inputbox.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Unlike the other two buttons, the dialog opens only once the farm folder is known to exist.
    ''' </summary>
    Private Sub btnNewField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewField.Click
        Dim inputbox As New DialogInputBox

        If Not _FarmPath Is Nothing Then

            Dim DI As New DirectoryInfo(_FarmPath)

            If DI.Exists Then
                inputbox.SetCaptions("Enter as New Field Name", "Input Required", "", False, False)

                If inputbox.ShowDialog() = Windows.Forms.DialogResult.OK AndAlso inputbox.Value <> "" Then
                    Try
                        DI.CreateSubdirectory(inputbox.Value)
                        LoadFieldsCombo()
                        cmbField.SelectedIndex = cmbField.FindString(inputbox.Value)
                    Catch ex As Exception
                        MessageBox.Show("New Field Not Created! " & Chr(13) & Chr(10) & ex.Message)
                    End Try
                End If
            Else
                MessageBox.Show("Problem with Path " & _FarmPath & ". Field Not Created")
            End If
            inputbox.Dispose()
            inputbox = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Either bound control may be assigned before or after BaseFolder; whichever is set last
    ''' passes the base folder across.
    ''' </summary>
    Property BoundMap() As MapDisplayControl
        Get
            Return _BoundMap
        End Get
        Set(ByVal value As MapDisplayControl)
            _BoundMap = value
            If Not _BaseFolder Is Nothing Then
                _BoundMap.BaseFolder = _BaseFolder
            End If

        End Set
    End Property
    Public Property BoundDataTree() As ucDataTree
        Get
            Return _BoundDataTree
        End Get
        Set(ByVal value As ucDataTree)
            _BoundDataTree = value
            If Not _BaseFolder Is Nothing Then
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

    ''' <summary>
    ''' The selection handlers append the backslash through this property, so the tree and the map
    ''' also receive the normalised value.
    ''' </summary>
    Public Property BaseFolder() As String
        Get
            Return _BaseFolder
        End Get
        Set(ByVal value As String)
            _BaseFolder = value
            If Not _BoundDataTree Is Nothing Then
                _BoundDataTree.TreeStartPath = _BaseFolder
            End If

            If Not _BoundMap Is Nothing Then
                _BoundMap.BaseFolder = _BaseFolder
            End If

        End Set
    End Property
    ''' <summary>
    ''' Setting these paths directly reloads nothing; they take effect at the next drop-down or
    ''' selection.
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
    ''' Rebuilt each time the list opens, so folders made outside the control show up.
    ''' </summary>
    Private Sub cmbClient_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbClient.DropDown
        LoadClientCombo()

    End Sub

    ''' <summary>
    ''' Selecting index 0 in the farm combo runs the farm handler, and through it the field handler,
    ''' before this method carries on. Farm and field paths are therefore already set when the
    ''' normalisation below runs.
    ''' </summary>
    Private Sub cmbClient_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbClient.SelectedIndexChanged

        If cmbClient.Text <> "" Then

            ' Option Compare Text makes this test case-insensitive. The all-clients entry points
            ' every level at the base folder and shows it in the tree, leaving the farm combo as
            ' it was.
            If cmbClient.Text = "Z All Clients" Then
                _ClientPath = _BaseFolder
                _FarmPath = _ClientPath
                _FieldPath = _FarmPath
                If Not IsNothing(_BoundDataTree) Then
                    _BoundDataTree.LoadTreeView(_FieldPath)
                End If

            Else
                ' Path.Combine adds a separator when one is missing; "C:\Data" and "Smith" give
                ' "C:\Data\Smith".
                _ClientPath = IO.Path.Combine(_BaseFolder, cmbClient.Text)


                LoadFarmCombo()
                If cmbFarm.Items.Count > 0 Then
                    cmbFarm.SelectedIndex = 0
                End If

                _SelectedClient = cmbClient.Text
            End If

        End If
        ' The field handler appends "FieldInfo.xml" straight onto the field path, so every path
        ' needs a trailing backslash; "C:\Data\Smith" becomes "C:\Data\Smith\".
        If Not _BaseFolder.EndsWith("\") Then
            BaseFolder = BaseFolder & "\"
        End If
        If Not _ClientPath.EndsWith("\") Then
            _ClientPath &= "\"
        End If
        If Not _FarmPath.EndsWith("\") Then
            _FarmPath &= "\"
        End If
        If Not _FieldPath.EndsWith("\") Then
            _FieldPath &= "\"
        End If

        ' The map receives all four folders on every selection; the client folder goes to its
        ' GrowerFolder.
        If Not _BoundMap Is Nothing Then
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
    ''' <summary>
    ''' Runs only when the base folder is set and exists; otherwise the combo keeps its old items.
    ''' </summary>
    Sub LoadClientCombo()
        Dim S As String
        Dim sPath As String

        sPath = _BaseFolder

        If Not sPath Is Nothing Then

            Dim DI As New DirectoryInfo(sPath)

            If DI.Exists Then
                If Not _BaseFolder Is Nothing Then
                    If DI.Exists Then
                        cmbClient.Items.Clear()

                        For Each S In Directory.GetDirectories(sPath)
                            ' Excludes by the end of the full path. String.EndsWith compares
                            ' case-sensitively, and Option Compare Text does not change that.
                            If Not S.EndsWith("_DB") AndAlso Not S.EndsWith("CountyData") AndAlso Not S.EndsWith("Imagery") AndAlso Not S.EndsWith(".svn") Then
                                cmbClient.Items.Add(Path.GetFileName(S))

                            End If
                        Next

                        ' Added after the folder names, so it is always the last item.
                        cmbClient.Items.Add("Z All Clients")

                    Else
                        MessageBox.Show("A Data directory needs to be set before Starting")

                    End If

                End If
            End If

        End If

    End Sub

    Private Sub cmbFarm_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFarm.DropDown
        LoadFarmCombo()
    End Sub

    ''' <summary>
    ''' Same pattern one level down. The all-farms entry points farm and field paths at the client
    ''' folder and disables the field combo until a real farm is chosen.
    ''' </summary>
    Private Sub cmbFarm_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFarm.SelectedIndexChanged

        If cmbFarm.Text <> "" Then
            If cmbFarm.Text = "Z All Farms" Then
                _FarmPath = _ClientPath
                _FieldPath = _ClientPath
                cmbField.Enabled = False

                If Not IsNothing(_BoundDataTree) Then
                    _BoundDataTree.LoadTreeView(_FieldPath)
                End If

            Else

                _FarmPath = IO.Path.Combine(_ClientPath, cmbFarm.Text)
                ' Re-enabled because an earlier all-farms choice may have disabled it.
                cmbField.Enabled = True
                LoadFieldsCombo()
                ' Selecting the first field runs the field handler, which loads the tree and the
                ' field info.
                If cmbField.Items.Count > 0 Then
                    cmbField.SelectedIndex = 0
                End If
                _SelectedFarm = cmbFarm.Text
            End If
        End If
        If Not _BaseFolder.EndsWith("\") Then
            BaseFolder = BaseFolder & "\"
        End If
        If Not _ClientPath.EndsWith("\") Then
            _ClientPath &= "\"
        End If
        If Not _FarmPath.EndsWith("\") Then
            _FarmPath &= "\"
        End If
        If Not _FieldPath.EndsWith("\") Then
            _FieldPath &= "\"
        End If

        If Not _BoundMap Is Nothing Then
            With _BoundMap
                .BaseFolder = _BaseFolder
                .GrowerFolder = _ClientPath
                .FarmFolder = _FarmPath
                .FieldFolder = _FieldPath
            End With

        End If
    End Sub
    ''' <summary>
    ''' Also skips branches, tags and trunk folders. The list is left as it was when the client path
    ''' is unset or missing.
    ''' </summary>
    Public Sub LoadFarmCombo()
        Dim S As String
        Dim sPath As String
        sPath = _ClientPath

        If Not sPath Is Nothing Then
            Dim DI As New DirectoryInfo(sPath)
            If DI.Exists Then
                If Not _ClientPath Is Nothing Then

                    cmbFarm.Items.Clear()

                    For Each S In Directory.GetDirectories(sPath)
                        If Not S.EndsWith("_DB") AndAlso Not S.EndsWith("branches") AndAlso Not S.EndsWith("tags") AndAlso Not S.EndsWith("trunk") AndAlso Not S.EndsWith("CountyData") AndAlso Not S.EndsWith("Imagery") AndAlso Not S.EndsWith(".svn") Then
                            cmbFarm.Items.Add(Path.GetFileName(S))
                        End If
                    Next

                    cmbFarm.Items.Add("Z All Farms")

                End If
            End If
        End If

    End Sub

    Private Sub cmbFields_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbField.DropDown

        LoadFieldsCombo()
    End Sub

    ''' <summary>
    ''' Last step of the cascade and the only handler that raises FieldChanged and loads field data.
    ''' </summary>
    Private Sub cmbFields_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbField.SelectedIndexChanged


        If cmbField.Text <> "" Then
            If cmbField.Text = "Z All Fields" Then
                _FieldPath = _FarmPath

                If Not IsNothing(_BoundDataTree) Then
                    _BoundDataTree.LoadTreeView(_FieldPath)
                End If


            Else
                _FieldPath = IO.Path.Combine(_FarmPath, cmbField.Text)

                If Not IsNothing(_BoundDataTree) Then
                    _BoundDataTree.LoadTreeView(_FieldPath)
                End If

                _SelectedField = cmbField.Text
            End If

        End If

        If Not _BaseFolder.EndsWith("\") Then
            BaseFolder = BaseFolder & "\"
        End If
        If Not _ClientPath.EndsWith("\") Then
            _ClientPath &= "\"
        End If
        If Not _FarmPath.EndsWith("\") Then
            _FarmPath &= "\"
        End If
        If Not _FieldPath.EndsWith("\") Then
            _FieldPath &= "\"
        End If
        If Not _BoundMap Is Nothing Then
            With _BoundMap
                .BaseFolder = _BaseFolder
                .GrowerFolder = _ClientPath
                .FarmFolder = _FarmPath
                .FieldFolder = _FieldPath
            End With

        End If

        ' Anything picked under the previous field is cleared before listeners are told.
        _SelectedItem = ""
        _SelectedItemPath = ""
        ' Listeners run before _FieldInfoDoc is rebuilt below, so during the event FieldInfoDoc
        ' still returns the previous field's document.
        RaiseEvent FieldChanged()

        ' Field info is loaded or created only when a map is bound, since the UTM zone and the
        ' boundary shapes come from it.
        If Not BoundMap Is Nothing AndAlso cmbField.Text <> "Z All Fields" Then

            _FieldInfoDoc = New FieldInfo

            ' Depends on the trailing backslash; "C:\Data\Smith\North\F1\" gives
            ' "C:\Data\Smith\North\F1\FieldInfo.xml".
            Dim fi As New FileInfo(_FieldPath & "FieldInfo.xml")


            If fi.Exists Then
                ' An existing file wins, and its contents are not refreshed from the combos or
                ' from the boundary files.
                _FieldInfoDoc = _FieldInfoDoc.ReadFromFile(fi.FullName)
            Else

                With _FieldInfoDoc

                    ' The GUID is made only when the file is first created, so it stays fixed for
                    ' as long as the file exists.
                    .FieldGUID = System.Guid.NewGuid
                    .GrowerName = cmbClient.Text
                    .GrowerPath = _ClientPath
                    .FarmName = cmbFarm.Text
                    .FarmPath = _FarmPath
                    .FieldName = cmbField.Text
                    .FieldPath = _FieldPath
                    .UTMZone = BoundMap.UTMZone

                    Dim PolygonList As New List(Of GK_Polygon)
                    Dim PolyPolyList As New List(Of GK_PolyPolygon)


                    ' The lists are filled in place and stay empty unless exactly one boundary
                    ' shapefile is found.
                    SearchForBoundary(_FieldPath, PolygonList, PolyPolyList)

                    .BoundaryPolygons = PolygonList
                    .BoundaryPolyPolygons = PolyPolyList

                    ' Once saved, later selections of this field take the read branch above.
                    .SaveToFile(_FieldPath & "FieldInfo.xml")

                End With
            End If
        End If


    End Sub

    ''' <summary>
    ''' Collects the single-part and multi-part polygons from the field folder's boundary shapefile
    ''' into the caller's lists and returns how many it added.
    ''' </summary>
    Private Function SearchForBoundary(ByVal SourceFilePath As String, ByRef PolygonList As List(Of GK_Polygon), ByRef PolyPolyList As List(Of GK_PolyPolygon)) As Integer

        Dim FileList As New List(Of FileInfo)

        Dim BoundaryCount As Integer
        Dim searchpattern As String = "*.shp"


        'get boundary files
        Dim DI As New DirectoryInfo(SourceFilePath)
        For Each fi As FileInfo In DI.GetFiles(searchpattern)
            ' Upper-casing makes the match case-insensitive; "field_boundary.shp" qualifies.
            If fi.Name.ToUpper.Contains("BOUND") Then
                FileList.Add(fi)
            End If
        Next


        If FileList.Count = 0 Then
            ' Nothing converts to 0 for an Integer return.
            Return Nothing
        End If

        ' Only a single match is read; with two or more nothing is loaded and 0 is returned.
        If FileList.Count = 1 Then
            ' The file is loaded into the map only to reach its drawing objects, and its layer is
            ' removed again by the same full path below.
            _BoundMap.LoadSHP(FileList(0).FullName)
            Dim DL As GK_DrawingLayer = _BoundMap.GetAccessToDrawing(FileList(0).FullName)

            If Not DL Is Nothing Then
                If DL.Count > 0 Then
                    For Each drawObj As GK_DrawingObject In DL
                        ' Objects of any other type are skipped and not counted.
                        If drawObj.ObjType = Structures.DrawObjectType.Polygon Then
                            PolygonList.Add(drawObj)
                            BoundaryCount += 1

                        ElseIf drawObj.ObjType = Structures.DrawObjectType.PolyPolygon Then
                            PolyPolyList.Add(drawObj)
                            BoundaryCount += 1

                        End If
                    Next

                End If

            End If
            _BoundMap.RemoveLayer(FileList(0).FullName)
        End If

        Return BoundaryCount

    End Function

    ''' <summary>
    ''' Uses the same exclusions as the farm list, rebuilt on every drop-down and after each farm
    ''' change.
    ''' </summary>
    Public Sub LoadFieldsCombo()
        Dim S As String
        Dim sPath As String

        sPath = _FarmPath

        If Not sPath Is Nothing Then
            Dim DI As New DirectoryInfo(sPath)
            If DI.Exists Then
                If Not _FarmPath Is Nothing Then

                    cmbField.Items.Clear()

                    For Each S In Directory.GetDirectories(sPath)
                        If Not S.EndsWith("_DB") AndAlso Not S.EndsWith("branches") AndAlso Not S.EndsWith("tags") AndAlso Not S.EndsWith("trunk") AndAlso Not S.EndsWith("CountyData") AndAlso Not S.EndsWith("Imagery") AndAlso Not S.EndsWith(".svn") Then
                            cmbField.Items.Add(Path.GetFileName(S))
                        End If

                    Next

                    ' Appended after the folder names, so it is always last.
                    cmbField.Items.Add("Z All Fields")
                End If
            End If

        End If

    End Sub
End Class
