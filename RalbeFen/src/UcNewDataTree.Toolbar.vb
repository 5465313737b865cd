' Handles the data tree's toolbar buttons and context-menu commands. The layer commands, all but
' the TIF extraction, act on the layer named in mActiveLayer through DestMapControl, and also
' through SecondaryMap where one is set. Creating a shapefile from a template runs in two steps
' that share class fields: ReadTemplateFile loads the shape type, colours, fill style and field
' list into SHPType, LineCol, FillCol, FillStyle and flds, and CreateFiles then writes the files
' from them, so ReadTemplateFile must run first. Raster reprojection converts the four corners
' into the project zone mUTMZone, redraws the bitmap into their bounding box and saves it under a
' name with a zone suffix. TreeStartPath sets both the folder the tree shows and the folder the
' file watcher follows. Option Compare Text makes every = and <> between strings in this file
' ignore letter case.
Option Compare Text

Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports RalbeFen.Structures
Imports OSGeo.OGR

Partial Public Class UcNewDataTree
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Each of these signatures passes the selected item's text, and the selection-changed one also
    ''' passes its LayerSource tag.
    ''' </summary>
    Public Delegate Sub CreateGridFromPointsEventHandler(ByVal SelectedItem As String)
    Public Delegate Sub CreateGridFromPolygonsEventHandler(ByVal SelectedItem As String)
    Public Delegate Sub SelectedItemChangedEventHandler(ByVal SelectedItem As String, ByVal SelTag As LayerSource)


    Private Sub Surfer6GridToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Surfer6GridToolStripMenuItem.Click
        _DestMapControl.SaveSurfaceAsSurferGrid(mActiveLayer, "NotSet")
    End Sub
    Private Sub TiffWithWorldToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TiffWithWorldToolStripMenuItem.Click
        ' The numeric argument is 32600 plus the project zone, so zone 14 passes 32614, and the
        ' active layer name is passed again as the last argument.
        _DestMapControl.SaveSurfaceAsGeoTiff(mActiveLayer, 8, False, 32600 + mUTMZone, mActiveLayer)
    End Sub
    Private Sub ZoomToThisLayerMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomToThisLayerMenuItem.Click
        _DestMapControl.ZoomToLayer(mActiveLayer)
        If SecondaryMap IsNot Nothing Then _SecondaryMap.ZoomToLayer(mActiveLayer)
    End Sub
    Private Sub RasterRecycleMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RasterRecycleMenuItem5.Click
        Dim LyrName As String = mActiveLayer

        Dim BoxAnswer As DialogResult

        BoxAnswer = MessageBox.Show("Are you sure you want to send " + Path.GetFileName(LyrName) + " to the Recycle Bin?", "Delete File?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        If BoxAnswer = Windows.Forms.DialogResult.Yes Then
            ' Only the four raster sources below are handled, so for any other LayerSource in
            ' SelItemLaySource a Yes answer does nothing. In each case the layer leaves both maps
            ' before its file set goes to the Recycle Bin, and the tree node is removed last.
            Select Case SelItemLaySource
                Case Structures.LayerSource.BMPFile
                    _DestMapControl.RemoveLayer(LyrName)
                    If SecondaryMap IsNot Nothing Then _SecondaryMap.RemoveLayer(LyrName)
                    _DestMapControl.SendBMPFileSetToRecycleBin(LyrName)
                    RemoveNode(LyrName)
                Case Structures.LayerSource.TIFFile
                    _DestMapControl.RemoveLayer(LyrName)
                    If SecondaryMap IsNot Nothing Then _SecondaryMap.RemoveLayer(LyrName)
                    _DestMapControl.SendTIFFileSetToRecycleBin(LyrName)
                    RemoveNode(LyrName)
                Case Structures.LayerSource.Surfer6Grid
                    If SecondaryMap IsNot Nothing Then _SecondaryMap.RemoveLayer(LyrName)
                    _DestMapControl.RemoveLayer(LyrName)
                    _DestMapControl.SendSurferGridSetToRecycleBin(LyrName)
                    RemoveNode(LyrName)
                Case Structures.LayerSource.Surfer7Grid
                    _DestMapControl.RemoveLayer(LyrName)
                    If SecondaryMap IsNot Nothing Then _SecondaryMap.RemoveLayer(LyrName)
                    _DestMapControl.SendSurferGridSetToRecycleBin(LyrName)
                    RemoveNode(LyrName)
            End Select

        End If
    End Sub  'RasterRecycleMenuItem5_Click(sender As Object, e As EventArgs) Handles RasterRecycleMenuItem5.Click
    Private Sub ReProjectToNewUTMZoneToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReProjectToNewUTMZoneToolStripMenuItem.Click
        Dim NewZone As Integer
        Dim InpRas As GK_RasterLayer

        Dim DI As New DialogInputBox

        InpRas = _DestMapControl.GetAccessToRaster(mActiveLayer)

        DI.SetCaptions("Enter The Zone that the data is currently projected" + vbCrLf + "The current project is in Zone " + mUTMZone.ToString, "ReProject Raster", mUTMZone.ToString, True, False)
        If DI.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' Convert.ToInt32 throws on text that is not a whole number. A zone of zero or less
            ' skips the reprojection, but the view still zooms to the layer.
            NewZone = Convert.ToInt32(DI.Value)
            If InpRas IsNot Nothing And NewZone > 0 Then
                ' Reprojects the loaded raster in place under its current name, unlike
                ' ReProjectToThisUTMZone, which passes the Clone result on and renames it.
                InpRas.ReprojectDataRaster(NewZone, True)
            End If
            _DestMapControl.ZoomToLayer(mActiveLayer)
        Else


        End If

    End Sub  'ReProjectToNewUTMZoneToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReProjectToNewUTMZoneToolStripMenuItem.Click
    ''' <summary>
    ''' Keys a drawing layer by the folder path. The first call creates the layer and adds one
    ''' GK_GeoTagPhoto for each .jpg directly in that folder, without searching subfolders. Later
    ''' calls only make the existing layer visible again, so photos added to the folder afterwards
    ''' are not loaded. The map is redrawn either way.
    ''' </summary>
    Private Sub ShowGeoTagPhotos(ByVal PathName As String)
        Dim DL As GK_DrawingLayer

        DL = _DestMapControl.GetAccessToDrawing(PathName)

        If DL Is Nothing Then
            _DestMapControl.AddDrawingLayer(PathName)
            DL = _DestMapControl.GetAccessToDrawing(PathName)

            DL.Visible = True

            Dim DI As New System.IO.DirectoryInfo(PathName)
            Dim GT As GK_GeoTagPhoto

            For Each F As FileInfo In DI.GetFiles("*.jpg")
                GT = New GK_GeoTagPhoto(F.FullName)
                DL.Add(GT)
            Next

        Else
            DL.Visible = True

        End If

        DestMapControl.DrawMap()
    End Sub
    ''' <summary>
    ''' Hides the layer without removing it and without redrawing the map, and ignores a folder that
    ''' was never shown.
    ''' </summary>
    Private Sub HideGeoTagPhotos(ByVal PathName As String)
        Dim DL As GK_DrawingLayer

        DL = _DestMapControl.GetAccessToDrawing(PathName)

        If DL IsNot Nothing Then
            DL.Visible = False
        End If
    End Sub
    Private Sub tsbUnlockTree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbUnlockTree.Click
        TreeView1.Enabled = True

    End Sub


    ''' <summary>
    ''' Main map that every layer command works through. The handlers use it without a Nothing
    ''' check, so it has to be set before the menus are used.
    ''' </summary>
    Public Property DestMapControl() As MapDisplayControl
        Get
            Return _DestMapControl
        End Get
        Set(ByVal value As MapDisplayControl)
            _DestMapControl = value
        End Set
    End Property
    ''' <summary>
    ''' Every use of SecondaryMap in this file checks for Nothing first, so a second map is
    ''' optional.
    ''' </summary>
    Public Property SecondaryMap() As MapDisplayControl
        Get
            Return _SecondaryMap
        End Get
        Set(ByVal value As MapDisplayControl)
            _SecondaryMap = value
        End Set
    End Property

    Public Property TreeStartPath() As String
        Get
            Return _TreeStartPath
        End Get
        Set(ByVal value As String)
            _TreeStartPath = value

            ' Assigning a folder that does not exist makes the watcher's Path setter throw, and by
            ' then _TreeStartPath already holds the new value.
            With FileSystemWatcher1
                .Path = value
                .IncludeSubdirectories = True
                ' An empty filter watches all files.
                .Filter = ""
                ' Each Changed event rebuilds the tree, and the rebuild and a load read the files
                ' and write beside them, so only names are watched, not access or write times.
                .NotifyFilter = NotifyFilters.DirectoryName Or NotifyFilters.FileName
                .EnableRaisingEvents = True
            End With

        End Set
    End Property
    ''' <summary>
    ''' Shows and enables the create-grid-from-points item together, so the item is never left
    ''' hidden but enabled.
    ''' </summary>
    Public Property GridEnabled() As Boolean
        Get
            Return _GridEnabled
        End Get
        Set(ByVal value As Boolean)
            _GridEnabled = value
            CreateGridFromPointsToolStripMenuItem.Visible = value
            CreateGridFromPointsToolStripMenuItem.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Only Changed rebuilds the tree; the Created, Deleted, Error and Renamed handlers below do
    ''' nothing.
    ''' </summary>
    Private Sub FileSystemWatcher1_Changed(ByVal sender As System.Object, ByVal e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher1.Changed
        UpdateTree()
    End Sub
    Private Sub FileSystemWatcher1_Created(ByVal sender As System.Object, ByVal e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher1.Created
    End Sub
    Private Sub FileSystemWatcher1_Deleted(ByVal sender As System.Object, ByVal e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher1.Deleted
    End Sub
    Private Sub FileSystemWatcher1_Error(ByVal sender As System.Object, ByVal e As System.IO.ErrorEventArgs) Handles FileSystemWatcher1.Error

    End Sub
    Private Sub FileSystemWatcher1_Renamed(ByVal sender As System.Object, ByVal e As System.IO.RenamedEventArgs) Handles FileSystemWatcher1.Renamed
    End Sub

    Private Sub mnuExtractFromTIF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExtractFromTIF.Click
        Dim TempImage As GK_RasterLayer
        ' The path is the start path followed by the selected node's FullPath. A node must be
        ' selected, and _TreeStartPath must end with the separator that the node path lacks at its
        ' front.
        Dim FullTIFName As String = _TreeStartPath + TreeView1.SelectedNode.FullPath

        Dim BoundsExt As Extents = _DestMapControl.GetExtentsOfSelectedObjects()

        ' Pads the selected objects' extents by 240 units on each side, so width and height each
        ' grow by 480. Top Y goes up and bottom Y goes down because Y grows upward.
        With BoundsExt
            .UpperLeftX -= 240
            .UpperLeftY += 240
            .LowerRightX += 240
            .LowerRightY -= 240
        End With
        TempImage = _DestMapControl.ExtractFromTIFFile(FullTIFName, BoundsExt, VegIndexSelection.NDVIRed)

        ' A Nothing result leaves the map untouched. Otherwise the extract is made visible, made
        ' the active layer as an MB_TIFFile source, and drawn.
        If TempImage IsNot Nothing Then
            TempImage.Visible = True
            _DestMapControl.AddRasterLayer(TempImage)
            _DestMapControl.SetActiveLayer(TempImage.LayerName, LayerSource.MB_TIFFile)
            _DestMapControl.DrawMap()
        End If

    End Sub
    Private Sub tsbRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbRefresh.Click
        UpdateTree()
    End Sub
    Private Sub tsbExplore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbExplore.Click
        Dim TP As String

        ' Drops one trailing backslash so the closing quote does not follow a backslash; for
        ' example, C:\Data\ is opened as "C:\Data".
        If _TreeStartPath.EndsWith("\") Then
            TP = _TreeStartPath.Substring(0, _TreeStartPath.Length - 1)
        Else
            TP = _TreeStartPath
        End If

        Call Shell("Explorer.exe " + """" + TP + """", AppWinStyle.NormalFocus)

    End Sub
    Private Sub tsbNewFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbNewFolder.Click
        Dim NF As String
        Dim DI As New DialogInputBox

        DI.Text = "Enter Folder Name"
        ' GetDirectoryName cuts at the last separator. With a start path of C:\Data\ the caption
        ' shows C:\Data, and with C:\Data it shows C:\. The folder itself is always created inside
        ' the start path.
        DI.lblCaption.Text = "Create New Folder In " + vbCrLf + Path.GetDirectoryName(_TreeStartPath)
        If DI.ShowDialog() = Windows.Forms.DialogResult.OK Then
            NF = DI.Value

            ' Illegal characters are replaced before the subfolder is made. Nothing is created if
            ' the start folder no longer exists.
            If NF IsNot Nothing Then
                NF = ReplaceIllegalChars(NF)

                Dim DI1 As New System.IO.DirectoryInfo(_TreeStartPath)

                If DI1.Exists Then
                    DI1.CreateSubdirectory(NF)
                End If

                DI.Close()

            End If
        End If
    End Sub
    Private Sub tsbCreateSHP_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsbCreateSHP.DropDownItemClicked
        Dim TemplateFolder As String = DestMapControl.BaseFolder & "_DB\Templates\"
        Dim DI As New DirectoryInfo(TemplateFolder)

        If Not DI.Exists Then DI.Create()

        Dim TemplateFile As String
        Dim SHPFileExt As String = ".GKT_TPL"


        ' The clicked text is a template name listed by the drop-down. GetFileNameWithoutExtension
        ' drops anything after a last dot for the new shapefile only, so template Soil.v2 gives
        ' Soil.shp but reads Soil.v2.GKT_TPL.
        Dim NewFileName As String = _TreeStartPath + Path.GetFileNameWithoutExtension(e.ClickedItem.Text) + ".shp"

        NewFileName = HandleDuplicateFileNameByNumberedAppendages(NewFileName)

        TemplateFile = TemplateFolder + e.ClickedItem.Text.ToString + SHPFileExt

        ' Files are written only when the template was read; a missing template has already shown
        ' its message.
        If ReadTemplateFile(TemplateFile) = 0 Then CreateFiles(NewFileName)


    End Sub
    ''' <summary>
    ''' Same steps as the drop-down, but TemplateName is the full path of the template file. Returns
    ''' the new shapefile path, or an empty string when the template is missing. The name is
    ''' returned even when CreateFiles stops on a shape type of 0.
    ''' </summary>
    Public Function CreateLayerFromTemplate(ByVal TemplateName As String) As String
        Dim NewFileName As String
        Dim TemplateFile As String

        NewFileName = _TreeStartPath + Path.GetFileNameWithoutExtension(TemplateName) + ".shp"

        NewFileName = HandleDuplicateFileNameByNumberedAppendages(NewFileName)
        TemplateFile = TemplateName

        If ReadTemplateFile(TemplateFile) = 0 Then
            CreateFiles(NewFileName)
            Return NewFileName
        Else
            Return ""
        End If


    End Function
    Private Sub tsbCreateSHP_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbCreateSHP.DropDownOpening

        Dim TemplateFolder As String = DestMapControl.BaseFolder & "_DB\Templates"
        Dim SHPFileExt As String = ".GKT_TPL"

        ' The list is cleared and rebuilt from disk on every opening, so added or deleted
        ' templates appear without a restart.
        tsbCreateSHP.DropDownItems.Clear()

        Dim di As String
        Dim ShpName As String

        ' CreateDirectory does nothing for an existing folder, and it keeps GetFiles from throwing
        ' on a first run.
        Directory.CreateDirectory(TemplateFolder)
        For Each di In Directory.GetFiles(TemplateFolder)
            Dim DI1 As New FileInfo(di)

            ' Under Option Compare Text this also matches .gkt_tpl in any letter case.
            If DI1.Extension = SHPFileExt Then
                ShpName = Path.GetFileNameWithoutExtension(di)
                tsbCreateSHP.DropDownItems.Add(ShpName)
            End If
        Next
    End Sub  'tsbCreateSHP_DropDownOpening
    ''' <summary>
    ''' Reads a binary template into the shared fields that CreateFiles uses and returns 0, or shows
    ''' a message and returns -1 when the file is missing. The layout is five Int32 values (shape
    ''' type, field count, line colour, fill colour, fill style). Then, for each field, a
    ''' length-prefixed BinaryReader string holds the name, followed by Int32 type, width and
    ''' decimal digits. A read past the end throws out of the function after Finally closes both
    ''' streams.
    ''' </summary>
    Private Function ReadTemplateFile(ByVal FileName As String) As Integer
        Dim DI As New FileInfo(FileName)
        Dim FieldCount As Integer
        Dim FileFldName As String
        Dim FileFldDataType As dbaseDataTypes
        Dim FileFldWidth As Integer
        Dim FileDecimalDigits As Integer

        ' flds is replaced before the existence check, so a missing template also leaves an empty
        ' field list.
        flds = Nothing
        flds = New Collection

        If DI.Exists Then
            Dim FS As New FileStream(FileName, FileMode.OpenOrCreate)
            Dim BR As New BinaryReader(FS)
            Try

            SHPType = BR.ReadInt32
            FieldCount = BR.ReadInt32
            LineCol = BR.ReadInt32
            FillCol = BR.ReadInt32
            FillStyle = BR.ReadInt32

            For x As Integer = 0 To FieldCount - 1
                FileFldName = BR.ReadString
                FileFldDataType = CType(BR.ReadInt32, dbaseDataTypes)
                FileFldWidth = BR.ReadInt32
                FileDecimalDigits = BR.ReadInt32
                AddField(FileFldName, FileFldDataType, FileFldWidth, FileDecimalDigits)

            Next x

            Finally
            BR.Close()
            FS.Close()
            End Try

            BR = Nothing
            FS = Nothing

            ReadTemplateFile = 0
        Else
            MessageBox.Show("Template Not Found at " & FileName)
            ReadTemplateFile = -1
        End If

    End Function
    ''' <summary>
    ''' Appends one field definition to flds, keyed by its name. A second field with the same name
    ''' makes the Collection Add throw, and a width or decimal count above 32767 overflows the Int16
    ''' conversion.
    ''' </summary>
    Public Sub AddField(ByVal FieldName As String, _
                        ByVal DataType As dbaseDataTypes, _
                        ByVal FieldWidth As Integer, _
                        ByVal DecPoints As Integer)
        Dim dFld As New dBaseField
        Dim LI As New ListViewItem
        Dim sitem1 As New ListViewItem.ListViewSubItem
        Dim sitem2 As New ListViewItem.ListViewSubItem
        Dim sitem3 As New ListViewItem.ListViewSubItem
        Dim dText As String = ""

        Select Case DataType
            Case dbaseDataTypes.xDate
                dText = "Date"
            Case dbaseDataTypes.xCharacter
                dText = "Character"
            Case dbaseDataTypes.xLogical
                dText = "True/False"
            Case dbaseDataTypes.xNumeric
                dText = "Number"
        End Select

        dFld.FieldName = FieldName
        dFld.FieldDataType = DataType

        dFld.FieldWidth = Convert.ToInt16(FieldWidth)
        dFld.DecimalDigits = Convert.ToInt16(DecPoints)

        LI.Text = FieldName
        sitem1.Text = dText
        sitem2.Text = FieldWidth.ToString
        sitem3.Text = DecPoints.ToString

        LI.SubItems.Add(sitem1)
        LI.SubItems.Add(sitem2)
        LI.SubItems.Add(sitem3)

        flds.Add(dFld, FieldName)

    End Sub
    ''' <summary>
    ''' Turns flds into the parallel name, type, width and decimal arrays that CreateSHPFile
    ''' expects, in template order, then writes the drawing attributes under the same file name.
    ''' With no fields the arrays are sized to -1 and so are empty.
    ''' </summary>
    Private Sub CreateFiles(ByVal NewFileName As String)
        Dim dBaseFld As New dBaseField
        Dim dBaseFields() As String
        Dim DataTypes() As dbaseDataTypes
        Dim FieldWidths() As Integer
        Dim DecimalDigits() As Integer
        Dim i As Integer
        Dim s As String
        Dim DrawAtt As New DrawingAttributes

        Dim S1 As New SHPFileOps

        ' A shape type of 0 means the template set none, and no files are written.
        If SHPType = 0 Then
            MessageBox.Show("SHP Type Not Selected", "Cannot Create Files")
            Exit Sub
        End If

        ReDim dBaseFields(flds.Count - 1)
        ReDim DataTypes(flds.Count - 1)
        ReDim FieldWidths(flds.Count - 1)
        ReDim DecimalDigits(flds.Count - 1)

        i = 0
        For Each dBaseFld In flds
            dBaseFields(i) = dBaseFld.FieldName
            DataTypes(i) = dBaseFld.FieldDataType
            FieldWidths(i) = dBaseFld.FieldWidth
            DecimalDigits(i) = dBaseFld.DecimalDigits
            i += 1
        Next

        s = NewFileName

        S1.CreateSHPFile(s, _
                           SHPType, _
                           dBaseFields, _
                           DataTypes, _
                           FieldWidths, _
                           DecimalDigits, _
                           False, _
                           mUTMZone)


        ' Any nonzero fill style turns polygon filling on, and 0 leaves it off. Both colours come
        ' from the integers read from the template.
        DrawAtt.FillPolygon = Convert.ToBoolean(FillStyle)
        DrawAtt.DrawLabels = False
        DrawAtt.DrawThematic = False
        DrawAtt.DrawingFillColor = WinAPI.IntegerToRGBQuad(FillCol)
        DrawAtt.DrawingLineColor = WinAPI.IntegerToRGBQuad(LineCol)
        DrawAtt.DrawingLineWidth = 1

        DrawAtt.PointStyle = _DestMapControl.DefaultNewPointStyle
        DrawAtt.DrawWithWorldSize = False
        DrawAtt.PointWorldSize = 2
        DrawAtt.WriteToFile(s)

    End Sub  'CreateFiles(NewFileName As String)

    ''' <summary>
    ''' Assigns FieldFolder to itself so its setter runs again before the map's own new-shapefile
    ''' dialog opens.
    ''' </summary>
    Private Sub tsbNewSHP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbNewSHP.Click
        DestMapControl.FieldFolder = DestMapControl.FieldFolder
        DestMapControl.UI_CreateNewSHPFile()
    End Sub  'tsbNewSHP_Click(sender As Object, e As EventArgs) Handles tsbNewSHP.Click
    Private Sub mnuExtract_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExtractCurrView.Click
        Dim dg As New SaveFileDialog

        dg.InitialDirectory = Path.Combine(DestMapControl.FieldFolder, "Images")
        dg.FileName = Path.GetFileNameWithoutExtension(mActiveLayer) & "_EXT.tif"
        dg.OverwritePrompt = True
        dg.DefaultExt = ".TIF"
        dg.Filter = "TIF Files (*.tif)|*.tif|BMP Files (*.bmp)|*.bmp"
        dg.FilterIndex = 0

        If dg.ShowDialog = DialogResult.OK Then
            With DestMapControl
                ' Extracts the visible view. Right is ScaleLeft plus ScaleWidth, and bottom is
                ' ScaleTop minus ScaleHeight because Y grows upward; for example, top 5000 with
                ' height 1000 gives bottom 4000.
                .ExtractFromSid(mActiveLayer, dg.FileName, .ScaleLeft, .ScaleTop, .ScaleLeft + .ScaleWidth, .ScaleTop - .ScaleHeight, 1)
            End With
        End If
    End Sub  'mnuExtract_Click(sender As Object, e As EventArgs) Handles mnuExtractCurrView.Click
    Private Sub JPGWithWorldToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles JPGWithWorldToolStripMenuItem.Click
        _DestMapControl.SaveImageAsJPG(mActiveLayer, "NotSet", Nothing, Nothing)
    End Sub
    Private Sub SHPFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SHPFileToolStripMenuItem.Click
        Dim SDG As New SaveFileDialog

        SDG.Filter = "SHP files (*.shp)|*.shp"
        SDG.FilterIndex = 0
        SDG.InitialDirectory = Path.GetDirectoryName(mActiveLayer)

        If SDG.ShowDialog = Windows.Forms.DialogResult.OK Then
            _DestMapControl.SaveLayerAsSHP(mActiveLayer, SDG.FileName, False, False)
        Else

            Exit Sub
        End If

    End Sub 'SHPFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SHPFileToolStripMenuItem.Click
    Private Sub CropNullAreasToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CropNullAreasToolStripMenuItem.Click
        Dim TempGrid As GK_RasterLayer
        Dim F As String

        TempGrid = _DestMapControl.GetAccessToRaster(mActiveLayer)

        If TempGrid Is Nothing Then Exit Sub
        TempGrid.CropNullAreas()

        F = Path.GetExtension(TempGrid.LayerName).ToUpper

        ' Option Compare Text lets the upper-cased extension equal these lowercase ones, so .GRD
        ' takes the first branch. Any other extension keeps the crop in memory only.
        If F = ".grd" Then
            _DestMapControl.SaveSurfaceAsSurferGrid(TempGrid.LayerName, TempGrid.LayerName)
        ElseIf F = ".bmp" Then
            _DestMapControl.SaveSurfaceAsBMP(TempGrid.LayerName, TempGrid.LayerName)
        Else
            MessageBox.Show("Layer Not Saved Automatically")
        End If
    End Sub  'CropNullAreasToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CropNullAreasToolStripMenuItem.Click
    Private Sub DecimateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DecimateToolStripMenuItem.Click
        _DestMapControl.RasterDecimate(mActiveLayer, 1)

    End Sub  'DecimateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DecimateToolStripMenuItem.Click
    ''' <summary>
    ''' While a drag is over the tree, sends the tree window a message with wParam 1 when the cursor
    ''' is within 20 pixels of the bottom edge, and with 0 when it is within 20 pixels of the top.
    ''' With a height of 300, y 290 sends 1, y 10 sends 0, and y 150 sends nothing.
    ''' </summary>
    Private Sub DragScroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragOver
        Dim P1 As Point

        P1 = TreeView1.PointToClient(Windows.Forms.Cursor.Position)


        If P1.Y + 20 > TreeView1.Height Then
            SendMessage(TreeView1.Handle, &H115, 1, 1)

        ElseIf P1.Y < 20 Then
            SendMessage(TreeView1.Handle, &H115, 0, 1)

        End If
    End Sub
    Private Sub mnuMBZoom2Layer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMBZoom2Layer.Click
        _DestMapControl.ZoomToLayer(mActiveLayer)
    End Sub  'mnuMBZoom2Layer_Click(sender As Object, e As EventArgs) Handles mnuMBZoom2Layer.Click
    Private Sub AdjustPointOffsetByHeadingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdjustPointOffsetByHeadingToolStripMenuItem.Click
        _DestMapControl.AdjustPointOffsetByHeading(mActiveLayer)

    End Sub  'AdjustPointOffsetByHeadingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AdjustPointOffsetByHeadingToolStripMenuItem.Click
    Private Sub ReProjectToThisUTMZoneToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReProjectToThisUTMZoneToolStripMenuItem.Click
        Dim NewZone As Integer
        Dim InpRas As GK_RasterLayer

        Dim DI As New DialogInputBox

        InpRas = _DestMapControl.GetAccessToRaster(mActiveLayer)

        DI.SetCaptions("Enter The Zone that the data is currently projected" + vbCrLf + "The current project is in Zone " + mUTMZone.ToString, "ReProject Raster", mUTMZone.ToString, True, False)
        If DI.ShowDialog() = Windows.Forms.DialogResult.OK Then

            NewZone = Convert.ToInt32(DI.Value)
            If InpRas IsNot Nothing And NewZone > 0 Then
                ' Passes the Clone result and the typed zone, which is the zone the data is in
                ' now. ReprojectRaster moves it to the project zone, renames it and saves it.
                ReprojectRaster(NewZone, DirectCast(InpRas.Clone, GK_RasterLayer))
            End If
        Else


        End If
    End Sub  'ReProjectToThisUTMZoneToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReProjectToThisUTMZoneToolStripMenuItem.Click
    ''' <summary>
    ''' Moves a raster from CurrentUTMZone into the project zone mUTMZone. It converts the four
    ''' corners, sizes a new bitmap to their bounding box at the source resolution, and draws the
    ''' old bitmap onto it as a parallelogram fixed by three corners. The raster's extents, bitmap
    ''' and name are then replaced, and it is re-added to the map and saved beside the source with a
    ''' _Z zone suffix.
    ''' </summary>
    Public Sub ReprojectRaster(ByVal CurrentUTMZone As Integer, ByVal InpRas As GK_RasterLayer)
        Dim PxWidth As Integer
        Dim PxHeight As Integer

        ' All four corners are built from the two stored ones before conversion, because each
        ' converted corner shifts differently and the result is no longer aligned to the axes.
        Dim UpperLeftX As Double = InpRas.UpperLeftX
        Dim UpperLeftY As Double = InpRas.UpperLeftY
        Dim LowerLeftX As Double = InpRas.UpperLeftX
        Dim LowerLeftY As Double = InpRas.LowerRightY
        Dim LowerRightX As Double = InpRas.LowerRightX
        Dim LowerRightY As Double = InpRas.LowerRightY
        Dim UpperRightX As Double = InpRas.LowerRightX
        Dim UpperRightY As Double = InpRas.UpperLeftY

        Dim ImgPx As System.Drawing.Imaging.PixelFormat = InpRas.emBitmap.PixelFormat

        Dim OrigWidth As Integer = InpRas.emBitmap.Width
        Dim OrigHeight As Integer = InpRas.emBitmap.Height

        ChangeUTMZone(UpperLeftX, UpperLeftY, CurrentUTMZone, mUTMZone)
        ChangeUTMZone(LowerLeftX, LowerLeftY, CurrentUTMZone, mUTMZone)
        ChangeUTMZone(LowerRightX, LowerRightY, CurrentUTMZone, mUTMZone)
        ChangeUTMZone(UpperRightX, UpperRightY, CurrentUTMZone, mUTMZone)

        ' Bounding box of the converted corners: the highest top, leftmost left, lowest bottom and
        ' rightmost right.
        Dim NewUpperLeftY As Double = Math.Max(UpperLeftY, UpperRightY)
        Dim NewUpperLeftX As Double = Math.Min(UpperLeftX, LowerLeftX)
        Dim NewLowerRightY As Double = Math.Min(LowerLeftY, LowerRightY)
        Dim NewLowerRightX As Double = Math.Max(UpperRightX, LowerRightX)

        Dim Collar As Double = 0

        ' Pixel size is kept, so the pixel count is box size over resolution, rounded by CType to
        ' even; a box 1001 wide at XResolution 2 gives 500.5, which becomes 500.
        PxHeight = CType((NewUpperLeftY - NewLowerRightY) / InpRas.YResolution, Integer)
        PxWidth = CType((NewLowerRightX - NewUpperLeftX) / InpRas.XResolution, Integer)

        ' Graphics.FromImage throws for indexed pixel formats, so the source bitmap must use a
        ' non-indexed one. The black fill colours whatever the drawn image does not cover.
        Dim NewImg As Bitmap = New Bitmap(PxWidth, PxHeight, ImgPx)
        Dim G As Graphics = Graphics.FromImage(NewImg)

        G.FillRectangle(Brushes.Black, New Rectangle(0, 0, PxWidth, PxHeight))

        Dim SourceRect As Rectangle = New Rectangle(0, 0, OrigWidth, OrigHeight)

        ' DrawImage with three points maps the source's upper-left, upper-right and lower-left
        ' corners to these targets and infers the fourth. X is measured from the new left edge. Y
        ' is negated because northing falls as rows go down; a corner 10 below the new top at
        ' YResolution 1 gives -Floor(-10) = 10.
        Dim P() As Point = New Point(2) {}

        P(0).X = CType(Math.Floor((UpperLeftX - NewUpperLeftX) / InpRas.XResolution), Integer)
        P(0).Y = CType(-Math.Floor((UpperLeftY - NewUpperLeftY) / InpRas.YResolution), Integer)
        P(1).X = CType(Math.Floor((UpperRightX - NewUpperLeftX) / InpRas.XResolution), Integer)
        P(1).Y = CType(-Math.Floor((UpperRightY - NewUpperLeftY) / InpRas.YResolution), Integer)
        P(2).X = CType(Math.Floor((LowerLeftX - NewUpperLeftX) / InpRas.XResolution), Integer)
        P(2).Y = CType(-Math.Floor((LowerLeftY - NewUpperLeftY) / InpRas.YResolution), Integer)

        G.InterpolationMode = Drawing2D.InterpolationMode.Bicubic

        ' Any exception in this block ends the method with a message, and steps already
        ' completed stay completed.
        Try
            G.DrawImage(InpRas.emBitmap, P, SourceRect, GraphicsUnit.Pixel)

            InpRas.UpperLeftX = NewUpperLeftX
            InpRas.UpperLeftY = NewUpperLeftY
            ' Lower-right is recomputed from whole pixels so the extents match the bitmap exactly;
            ' for example, left 500000 with 500 pixels at 2 gives 501000.
            InpRas.LowerRightX = InpRas.UpperLeftX + PxWidth * InpRas.XResolution
            InpRas.LowerRightY = InpRas.UpperLeftY - PxHeight * InpRas.YResolution

            ' The new bitmap is installed before the old one is disposed. From here on the Finally
            ' leaves NewImg alone because the raster holds it.
            Dim OldImg As Bitmap = InpRas.emBitmap
            InpRas.emBitmap = NewImg
            OldImg.Dispose()
            InpRas.RasterHeight = InpRas.emBitmap.Height
            InpRas.RasterWidth = InpRas.emBitmap.Width

            InpRas.RasterSource = LayerSource.MB_TIFFile

            ' Removed under the old name before renaming, since layers are addressed by name.
            _DestMapControl.RemoveLayer(InpRas.LayerName)

            Dim Ext As String = Path.GetExtension(InpRas.LayerName)
            Dim Dir As String = Path.GetDirectoryName(InpRas.LayerName)
            Dim FName As String = Path.GetFileNameWithoutExtension(InpRas.LayerName)

            ' GetDirectoryName keeps the separator on a root such as C:\ but not on other folders,
            ' hence the check. For example, C:\img\a.tif in zone 14 becomes C:\img\a_Z14.tif.
            If Not Dir.EndsWith("\") Then Dir = Dir & "\"
            InpRas.LayerName = Dir & FName & "_Z" & mUTMZone & Ext

            _DestMapControl.AddRasterLayer(InpRas)

            _DestMapControl.ZoomToLayer(InpRas.LayerName)

            ' Saved last, under the new name and with the MB_TIFFile source set above.
            InpRas.SaveBitmapChangesToFile(InpRas.LayerName, InpRas.RasterSource)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ReProject Raster")
        Finally
            ' NewImg is disposed only if the failure came before it replaced the raster's bitmap.
            G.Dispose()
            If InpRas.emBitmap IsNot NewImg Then NewImg.Dispose()
        End Try


    End Sub
    ''' <summary>
    ''' Returns False for every call and never reads cbData.
    ''' </summary>
    Private Function UpdateProg(ByVal cbData As IntPtr) As Boolean
        Return False
    End Function
End Class
