Option Compare Text

Public Class ucClientDivPlot
    Dim _BaseFolder As String
    Dim _ClientPath As String
    Dim _FarmPath As String
    Dim _FieldPath As String
    Dim _SelectedClient As String
    Dim _SelectedFarm As String
    Dim _SelectedField As String
    Dim _SelectedItemPath As String
    Dim _SelectedItem As String

    Dim ucDataTree1 As ucDataTree
    Dim MDC1 As MapDisplayControl
    Dim _FieldSelVisible As Boolean = True
    ''' <summary>
    ''' Whether you can use screen with touch devices or not
    ''' </summary>
    Public Property TouchScreenEnabled() As Boolean
        Get
            ' Stored in CommonFunctions, not on this instance, so the setting is shared with every
            ' other user of that value.
            Return CommonFunctions.TouchEnabled
        End Get
        Set(ByVal value As Boolean)
            CommonFunctions.TouchEnabled = value
        End Set
    End Property

    Public Event FieldChanged()

#Region " Component Initialization "
    Private Sub ucClientFarmField_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim dpiX As Single
        Using g As System.Drawing.Graphics = Me.CreateGraphics()
            dpiX = g.DpiX
        End Using
        ' Fixed height of 130 pixels at 96 DPI, scaled to the screen; at 144 DPI it becomes 195.
        ' Setting Height raises Resize again, but the second pass sets the same value.
        Me.Height = CInt(130.0F * (dpiX / 96))
        ' Combos stretch to the group box width with a 12 pixel right margin, and all three share
        ' the client combo's width.
        cmbClient.Width = GroupBox2.Width - cmbClient.Left - 12
        cmbFarm.Width = cmbClient.Width
        cmbField.Width = cmbClient.Width
    End Sub


    Private Sub btnNewClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewClient.Click
        Dim myDialogResult As Windows.Forms.DialogResult
        Dim myNewInput As New DialogInputBox
        myNewInput.SetCaptions("Enter a New Client Name", "", "", False, False)
        myDialogResult = myNewInput.ShowDialog()
        Dim myDirectory As New System.IO.DirectoryInfo(_BaseFolder)
        If myDirectory.Exists Then
            If myDialogResult = Windows.Forms.DialogResult.OK AndAlso (myNewInput.Value <> "") Then
                ' The name is cleaned so it can be used as a folder name, and the cleaned name is
                ' also what gets selected.
                myNewInput.Value = CommonFunctions.ReplaceIllegalChars(myNewInput.Value)
                Try
                    ' If a folder of the same name already exists, no error is raised and it is
                    ' simply selected.
                    myDirectory.CreateSubdirectory(myNewInput.Value)
                    LoadClientCombo()
                    ' Selecting the new name fires the client handler, which cascades to farm and
                    ' field.
                    CommonFunctions.SetComboFromValue(cmbClient, myNewInput.Value)
                Catch objException As Exception
                    MessageBox.Show("New Client Not Created! " & vbCrLf & objException.Message)
                End Try
            End If
        Else
            MessageBox.Show("Problem with Path " & _BaseFolder & ". Client Not Created")
        End If
        myNewInput.Dispose()
        myNewInput = Nothing
    End Sub

    Private Sub btnNewFarm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewFarm.Click
        Dim myDialogResult As Windows.Forms.DialogResult
        Dim myNewInput As New DialogInputBox
        myNewInput.SetCaptions("Enter a New Farm Name", "", "", False, False)
        myDialogResult = myNewInput.ShowDialog()
        If Not _ClientPath Is Nothing Then
            Dim myDirectory As New System.IO.DirectoryInfo(_ClientPath)
            If myDirectory.Exists Then
                If myDialogResult = Windows.Forms.DialogResult.OK AndAlso (myNewInput.Value <> "") Then
                    myNewInput.Value = CommonFunctions.ReplaceIllegalChars(myNewInput.Value)
                    Try
                        myDirectory.CreateSubdirectory(myNewInput.Value)
                        LoadFarmCombo()
                        CommonFunctions.SetComboFromValue(cmbFarm, myNewInput.Value)
                    Catch objException As Exception
                        MessageBox.Show("New Farm Not Created! " & vbCrLf & objException.Message)
                    End Try
                End If
            Else
                MessageBox.Show("Problem with Path " & _ClientPath & ". Farm Not Created")
            End If
        End If
        myNewInput.Dispose()
        myNewInput = Nothing
    End Sub

    Private Sub btnNewField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewField.Click
        Dim myNewInput As New DialogInputBox
        If Not _FarmPath Is Nothing Then
            Dim myDirectory As New System.IO.DirectoryInfo(_FarmPath)
            If myDirectory.Exists Then
                myNewInput.SetCaptions("Enter as New Field Name", "Input Required", "", False, False)
                If myNewInput.ShowDialog() = Windows.Forms.DialogResult.OK AndAlso (myNewInput.Value <> "") Then
                    myNewInput.Value = CommonFunctions.ReplaceIllegalChars(myNewInput.Value)
                    Try
                        myDirectory.CreateSubdirectory(myNewInput.Value)
                        LoadFieldsCombo()
                        CommonFunctions.SetComboFromValue(cmbField, myNewInput.Value)
                    Catch objException As Exception
                        MessageBox.Show("New Field Not Created! " & vbCrLf & objException.Message)
                    End Try
                End If
            Else
                MessageBox.Show("Problem with the Path " & _FarmPath & ". Field Not Created")
            End If
        End If
        myNewInput.Dispose()
        myNewInput = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Determines whether to show the naming/location part of construction
    ''' </summary>
    Public Property FieldSelVisible() As Boolean
        Get
            Return _FieldSelVisible
        End Get
        Set(ByVal value As Boolean)
            ' Hiding the field row does not clear FieldPath or SelectedField.
            _FieldSelVisible = value
            cmbField.Visible = value
            btnNewField.Visible = value
            Label4.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Which map to bind
    ''' </summary>
    Public Property BoundMap() As MapDisplayControl
        Get
            Return MDC1
        End Get
        Set(ByVal value As MapDisplayControl)
            ' May be left Nothing; the selection handlers push paths to it only when it is set.
            MDC1 = value
        End Set
    End Property

    ''' <summary>
    ''' Which datatree to bound
    ''' </summary>
    Public Property BoundDataTree() As ucDataTree
        Get
            Return ucDataTree1
        End Get
        Set(ByVal value As ucDataTree)
            ucDataTree1 = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the name of the selected item in the Datatree
    ''' </summary>
    Public Property SelectedItem() As String
        Get
            Return _SelectedItem
        End Get
        Set(ByVal value As String)
            _SelectedItem = value
        End Set
    End Property
    ''' <summary>
    ''' Gets/Sets the Path of the selected item in the Datatree
    ''' </summary>
    Public Property SelectedItemPath() As String
        Get
            Return _SelectedItemPath
        End Get
        Set(ByVal value As String)
            _SelectedItemPath = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the name of the currently selected client
    ''' </summary>
    Public Property SelectedClient() As String
        Get
            Return _SelectedClient
        End Get
        Set(ByVal value As String)
            _SelectedClient = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the name of the currently selected farm
    ''' </summary>
    Public Property SelectedFarm() As String
        Get
            Return _SelectedFarm
        End Get
        Set(ByVal value As String)
            _SelectedFarm = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the name of the currently selected field
    ''' </summary>
    Public Property SelectedField() As String
        Get
            Return _SelectedField
        End Get
        Set(ByVal value As String)
            _SelectedField = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets The Basefolder (All Data)
    ''' </summary>
    Public Property BaseFolder() As String
        Get
            Return _BaseFolder
        End Get
        Set(ByVal value As String)
            _BaseFolder = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the path from base folder to the currently selected client
    ''' </summary>
    Public Property ClientPath() As String
        Get
            Return _ClientPath
        End Get
        Set(ByVal value As String)
            ' Holds a full path ending in a backslash, as built in the client handler. Setting it
            ' does not reload the combos or update the map.
            _ClientPath = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the path from base folder to the currently selected farm
    ''' </summary>
    Public Property FarmPath() As String
        Get
            Return _FarmPath
        End Get
        Set(ByVal value As String)
            _FarmPath = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the path from base folder to the currently selected field
    ''' </summary>
    Public Property FieldPath() As String
        Get
            Return _FieldPath
        End Get
        Set(ByVal value As String)
            _FieldPath = value
        End Set
    End Property

    ''' <summary>
    ''' When the dropdown is opened for client, populate with available clients
    ''' </summary>
    Private Sub cmbClient_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbClient.DropDown
        ' Reloaded on every open so that folders made outside this control appear. The list is
        ' cleared first, so no name is added twice.
        LoadClientCombo()
    End Sub

    ''' <summary>
    ''' When the selected index is changed for the client combo, handle that change via updating the other combos
    ''' </summary>
    Private Sub cmbClient_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbClient.SelectedIndexChanged
        If cmbClient.Text <> "" Then
            ' Option Compare Text makes this match case-insensitive. This entry widens the client,
            ' farm and field paths to the base folder, so the tree shows all data.
            If cmbClient.Text = "<All Clients>" Then
                _ClientPath = _BaseFolder
                _FarmPath = _ClientPath
                _FieldPath = _FarmPath
                If Not ucDataTree1 Is Nothing Then ucDataTree1.LoadTreeView(_FieldPath)
            Else
                ' Names are joined by plain concatenation, so BaseFolder must end with a
                ' backslash. For example, "C:\Data\" and client "North" give "C:\Data\North\", and
                ' each lower level adds its own trailing backslash the same way.
                _ClientPath = _BaseFolder & cmbClient.Text & "\"
                LoadFarmCombo()
                If cmbFarm.Items.Count > 0 Then
                    ' The reload leaves the farm list with no selection, so picking the first farm
                    ' fires the farm handler. That handler then picks the first field and loads
                    ' the tree, so one client pick updates all three levels before the map gets
                    ' the paths below. If the new client has no farms, the farm and field paths
                    ' fall back to the client path.
                    cmbFarm.SelectedIndex = 0
                Else
                    _FarmPath = _ClientPath
                    _FieldPath = _ClientPath
                    If Not ucDataTree1 Is Nothing Then ucDataTree1.LoadTreeView(_FieldPath)
                End If
                _SelectedClient = cmbClient.Text
            End If
        End If
        If Not MDC1 Is Nothing Then
            With MDC1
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
    ''' Propulate the clients dropdown
    ''' </summary>
    Public Sub LoadClientCombo()
        Dim sDir As String = _BaseFolder
        If sDir Is Nothing Then Exit Sub
        Dim myDirectory As New System.IO.DirectoryInfo(sDir)
        If myDirectory.Exists Then
            If _BaseFolder Is Nothing Then Exit Sub
            If myDirectory.Exists Then
                Dim str As String
                cmbClient.Items.Clear()
                ' Only the folder names are listed, in the order GetDirectories returns them,
                ' which the call does not sort.
                For Each str In IO.Directory.GetDirectories(sDir)
                    ' String.EndsWith ignores Option Compare Text, so these checks are
                    ' case-sensitive. They test the end of the full path, so any folder whose name
                    ' merely ends in one of these words is also left out.
                    If Not str.EndsWith("_DB") AndAlso Not str.EndsWith("branches") AndAlso Not str.EndsWith("tags") AndAlso Not str.EndsWith("trunk") AndAlso Not str.EndsWith("CountyData") AndAlso Not str.EndsWith("Imagery") AndAlso Not str.EndsWith(".svn") Then
                        cmbClient.Items.Add(IO.Path.GetFileName(str))
                    End If
                Next
            Else
                MessageBox.Show("A Data directory needs to be set before Starting")
            End If 'myDirectory.Exists
        End If
    End Sub

    ''' <summary>
    ''' When the farm dropdown is opened, populate it
    ''' </summary>
    Private Sub cmbFarm_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFarm.DropDown
        LoadFarmCombo()
    End Sub

    ''' <summary>
    ''' When the farm combo has its selected index changed, handle that by updating related areas
    ''' </summary>
    Private Sub cmbFarm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFarm.SelectedIndexChanged
        If cmbFarm.Text <> "" Then
            If cmbFarm.Text = "<All Farms>" Then
                _FarmPath = _ClientPath
                _FieldPath = _ClientPath
                If Not ucDataTree1 Is Nothing Then ucDataTree1.LoadTreeView(_FieldPath)
            Else
                _FarmPath = _ClientPath & cmbFarm.Text & "\"
                LoadFieldsCombo()
                If cmbField.Items.Count > 0 Then
                    cmbField.SelectedIndex = 0
                Else
                    _FieldPath = _FarmPath
                    If Not ucDataTree1 Is Nothing Then ucDataTree1.LoadTreeView(_FieldPath)
                End If
                _SelectedFarm = cmbFarm.Text
            End If
        End If
        If Not MDC1 Is Nothing Then
            With MDC1
                .BaseFolder = _BaseFolder
                .GrowerFolder = _ClientPath
                .FarmFolder = _FarmPath
                .FieldFolder = _FieldPath
            End With
        End If
    End Sub

    ''' <summary>
    ''' Propulate the farms combo
    ''' </summary>
    Public Sub LoadFarmCombo()
        Dim sDir As String = _ClientPath
        If sDir Is Nothing Then Exit Sub
        Dim myDirectory As New System.IO.DirectoryInfo(sDir)
        If myDirectory.Exists Then
            If _ClientPath Is Nothing Then Exit Sub
            Dim str As String
            cmbFarm.Items.Clear()
            For Each str In IO.Directory.GetDirectories(sDir)
                If Not str.EndsWith("_DB") AndAlso Not str.EndsWith("branches") AndAlso Not str.EndsWith("tags") AndAlso Not str.EndsWith("trunk") AndAlso Not str.EndsWith("CountyData") AndAlso Not str.EndsWith("Imagery") AndAlso Not str.EndsWith(".svn") Then
                    cmbFarm.Items.Add(IO.Path.GetFileName(str))
                End If
            Next
        End If 'myDirectory.Exists
    End Sub

    ''' <summary>
    ''' When a dropdown is opened for the fields combo, populate it
    ''' </summary>
    Private Sub cmbFields_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbField.DropDown
        LoadFieldsCombo()
    End Sub

    ''' <summary>
    ''' When the field combo is updated to something new, handle that properly by updating related things
    ''' </summary>
    Private Sub cmbFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbField.SelectedIndexChanged
        If cmbField.Text <> "" Then
            If cmbField.Text = "<All Fields>" Then
                _FieldPath = _FarmPath
                If Not ucDataTree1 Is Nothing Then
                    ucDataTree1.LoadTreeView(_FieldPath)
                End If
            Else
                ' The field path follows the same rule as the client path, e.g.
                ' "C:\Data\North\East\Plot1\".
                _FieldPath = _FarmPath & cmbField.Text & "\"
                If Not ucDataTree1 Is Nothing Then ucDataTree1.LoadTreeView(_FieldPath)
                _SelectedField = cmbField.Text
            End If
        End If
        If Not MDC1 Is Nothing Then
            With MDC1
                .BaseFolder = _BaseFolder
                .GrowerFolder = _ClientPath
                .FarmFolder = _FarmPath
                .FieldFolder = _FieldPath
            End With
        End If
        ' The earlier tree selection belongs to the old location, so it is cleared before
        ' listeners hear of the change.
        _SelectedItem = ""
        _SelectedItemPath = ""
        ' Raised only here, after the map has the new paths, so handlers can already read the
        ' updated ClientPath, FarmPath and FieldPath. "<All Fields>" raises it too.
        RaiseEvent FieldChanged()
    End Sub

    ''' <summary>
    ''' Propulate the field combo
    ''' </summary>
    Public Sub LoadFieldsCombo()
        Dim sDir As String = _FarmPath
        If sDir Is Nothing Then Exit Sub
        Dim myDirectory As New System.IO.DirectoryInfo(sDir)
        If myDirectory.Exists Then
            If _FarmPath Is Nothing Then Exit Sub
            Dim str As String
            cmbField.Items.Clear()
            For Each str In IO.Directory.GetDirectories(sDir)
                If Not str.EndsWith("_DB") AndAlso Not str.EndsWith("branches") AndAlso Not str.EndsWith("tags") AndAlso Not str.EndsWith("trunk") AndAlso Not str.EndsWith("CountyData") AndAlso Not str.EndsWith("Imagery") AndAlso Not str.EndsWith(".svn") Then
                    cmbField.Items.Add(IO.Path.GetFileName(str))
                End If
            Next
        End If
    End Sub
End Class
