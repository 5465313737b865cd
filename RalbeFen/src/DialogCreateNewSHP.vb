' Lets the user define a new shapefile layer (geometry type, line and fill colours, line width,
' polygon fill and dBase attribute fields) and either save that definition as a binary template or
' create the layer from it. The attribute fields live in two parallel places: the flds Collection,
' keyed by field name, and the lstFlds list view. AddField and the clear and read paths keep these
' two in step. Colour swatches copy their colour into whichever text box colTGT points at, and the
' line and fill radio buttons switch that target. The Load handler must run first, because it
' creates flds and sets IP, which every other path relies on.
Option Compare Text
Option Strict Off

#Region "Imports"

Imports System.IO
#End Region

Public Class DialogCreateNewSHP
    Inherits System.Windows.Forms.Form
    Implements IEnumerable

    ''' <summary>
    ''' Holds the dBaseField objects keyed by FieldName, so a field name can be added only once. It
    ''' is rebuilt empty on Load, on Clear and before a template is read.
    ''' </summary>
    Private flds As Collection
    Private SHP As New SHPFileOps
    Private DestPath As String
    ''' <summary>
    ''' This is the text box whose BackColor receives a swatch colour. It is switched between
    ''' txtLineColor and txtFillColor by the two colour radio buttons.
    ''' </summary>
    Private colTGT As TextBox
    ''' <summary>
    ''' Mirrors chkFillPolys through its CheckStateChanged handler, and CreateFiles copies it into
    ''' the new layer's drawing attributes.
    ''' </summary>
    Private FillPolys As Boolean
    Private VA As DrawingAttributes '(VECTOR ATTRIBS, LINE COLOR, WIDTH, FILL COLOR)
    Private MAP As New MapDisplayControl
    Private PolyAttsOn As Boolean

    ''' <summary>
    ''' The templates folder, ending in a backslash. Load sets it, and template paths are built by
    ''' concatenating to it.
    ''' </summary>
    Private IP As String
    Private bDirty As Boolean = True
    ''' <summary>
    ''' The map that receives the newly created layer once CreateFiles succeeds.
    ''' </summary>
    Private _BoundMapControl As MapDisplayControl

    Public Sub New(ByVal BoundMapControl As MapDisplayControl)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _BoundMapControl = BoundMapControl

    End Sub

#Region "color GOTFOCUS Handlers"

    ''' <summary>
    ''' Each swatch handler fires on focus and paints the current target box with the swatch's own
    ''' BackColor. CreateFiles and WriteTemplateFile later read the colour back from that box.
    ''' </summary>
    Private Sub txtColBlack_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColBlack.GotFocus
        colTGT.BackColor = txtColBlack.BackColor
    End Sub

    Private Sub txtColVio_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColVio.GotFocus
        colTGT.BackColor = txtColVio.BackColor
    End Sub

    Private Sub txtColTeal_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColTeal.GotFocus
        colTGT.BackColor = txtColTeal.BackColor
    End Sub

    Private Sub txtColAqua_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColAqua.GotFocus
        colTGT.BackColor = txtColAqua.BackColor
    End Sub

    Private Sub txtColBlue_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColBlue.GotFocus
        colTGT.BackColor = txtColBlue.BackColor
    End Sub

    Private Sub txtColDGreen_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColDGreen.GotFocus
        colTGT.BackColor = txtColDGreen.BackColor
    End Sub

    Private Sub txtColLGreen_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColLGreen.GotFocus
        colTGT.BackColor = txtColLGreen.BackColor
    End Sub

    Private Sub txtColLime_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColLime.GotFocus
        colTGT.BackColor = txtColLime.BackColor
    End Sub

    Private Sub txtColLVio_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColLVio.GotFocus
        colTGT.BackColor = txtColLVio.BackColor
    End Sub

    Private Sub txtColOrng_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColOrng.GotFocus
        colTGT.BackColor = txtColOrng.BackColor
    End Sub

    Private Sub txtColRed_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColRed.GotFocus
        colTGT.BackColor = txtColRed.BackColor
    End Sub

    Private Sub txtColYel_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColYel.GotFocus
        colTGT.BackColor = txtColYel.BackColor
    End Sub


#End Region


    Private Sub btnAddField_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddField.Click
        Dim NDFF As New DialogDBFieldDef
        NDFF.SetCallForm(Me)
        NDFF.ShowDialog()
    End Sub

    ''' <summary>
    ''' IP is used both as the starting folder and as the initial file name, so the dialog opens
    ''' inside the templates folder.
    ''' </summary>
    Private Sub btnSaveTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveTemplate.Click
        'Calls the saveFile Dlg For the Template File
        Dim SFD As New SaveFileDialog
        SFD.InitialDirectory = IP
        SFD.OverwritePrompt = True
        SFD.FileName = IP
        SFD.DefaultExt = ".GKT_TPL"
        SFD.Filter = "Template Files (*.GKT_TPL)|*.GKT_TPL"
        SFD.Title = "Enter a Name for this Template"
        If SFD.ShowDialog = DialogResult.OK Then
            WriteTemplateFile(SFD.FileName)
        Else
            'user cancelled
            Exit Sub
        End If

    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Dim TplName As String
        TplName = Convert.ToString(ListBox1.SelectedItem)
        ' The list shows bare template names, so the folder and extension are added back here; for
        ' example, the item Roads becomes IP & "Roads.GKT_TPL".
        TplName = IP & TplName & ".GKT_TPL"
        ReadTemplateFile(TplName)
    End Sub

    ''' <summary>
    ''' The file layout, in order, is Int32 shape type, Int32 field count, Int32 line colour, Int32
    ''' fill colour and Int32 fill flag. Then, for each field, come a length-prefixed string name
    ''' and three Int32 values (type, width, decimals), and finally an Int32 line width.
    ''' ReadTemplateFile reads in exactly this order, so any change must be made in both places.
    ''' </summary>
    Public Sub WriteTemplateFile(ByVal FileName As String)

        Dim FS As FileStream
        Dim BW As BinaryWriter
        Dim shpType As Integer = 0
        Dim fld As dBaseField
        Dim lColBG As Integer
        Dim lColLN As Integer
        Dim lFillPolys As Integer
        Dim l2store As Integer
        Dim llnWidth As Integer

        '(Line Color & Fill Color as Integers:  This used to be handled by creating a seperate GKVA file
        'now it is a part of the template...this will allow new templates to be developed at any site
        'to address specific needs.  When loadeing a template
        ' with an existing shp file, these values may be readily written
        'to the VA file.  When a shp is being created from a template, 
        'this information is used to create the VA file that shp uses.

        'calculate them here for the Template File
        lColLN = WinAPI.ColorToInteger(txtLineColor.BackColor)
        lColBG = WinAPI.ColorToInteger(txtFillColor.BackColor)
        lFillPolys = Convert.ToInt32(chkFillPolys.Checked)
        llnWidth = Convert.ToInt32(NumericUpDownLineWidth.Value)

        ' The codes 1, 3 and 5 are the shapefile point, polyline and polygon types. Zero means no
        ' radio button is checked, and nothing is written in that case.
        If radPoint.Checked = True Then shpType = 1
        If radLine.Checked = True Then shpType = 3
        If radArea.Checked = True Then shpType = 5

        If shpType = 0 Then
            MessageBox.Show("SHP Type Not Selected", "Cannot Create Files")
            Exit Sub
        End If
        FS = New FileStream(FileName, FileMode.OpenOrCreate)
        BW = New BinaryWriter(FS)
        ' Writing starts at byte 0 of a file that is opened rather than created fresh. For
        ' example, two fields give a 20-byte header followed by the two field records.
        BW.BaseStream.Position = 0
        l2store = Convert.ToInt32(flds.Count)
        BW.Write(shpType) 'shp type 1 or 3 or 5
        BW.Write(l2store)   'store the fld count
        BW.Write(lColLN)
        BW.Write(lColBG)
        BW.Write(lFillPolys)
        'now Store for each field: FieldName/FieldType/FieldWidth/DecPoints
        For Each fld In flds
            BW.Write(fld.FieldName.ToString)
            l2store = Convert.ToInt32(fld.FieldDataType)
            BW.Write(l2store)
            l2store = Convert.ToInt32(fld.FieldWidth)
            BW.Write(l2store)
            l2store = Convert.ToInt32(fld.DecimalDigits)
            BW.Write(l2store)
        Next

        ' A width of zero is stored as 1.
        If llnWidth = 0 Then
            llnWidth = 1
        End If
        ' The width is written last, after the variable-length field records, so that files
        ' lacking it can still be read.
        BW.Write(llnWidth) '1-20
        BW.Close()
        FS.Close()
        BW = Nothing
        FS = Nothing

    End Sub

    ''' <summary>
    ''' The field list and collection are emptied before the existence check. A missing file
    ''' therefore leaves the dialog with no fields, while the shape type, colours and width keep
    ''' their current values.
    ''' </summary>
    Private Sub ReadTemplateFile(ByVal FileName As String)
        Dim fi As New FileInfo(FileName)
        Dim i As Integer
        Dim FS As FileStream
        Dim BR As BinaryReader
        Dim shpType As Integer  '(1 OR 3 OR 5)
        Dim FC As Integer   'FieldCount
        Dim DBF_FName As String
        Dim DBFDT As dbaseDataTypes
        Dim FW As Integer
        Dim DC As Integer
        Dim lColBG As Integer
        Dim lColLN As Integer
        Dim lFillPolys As Integer
        Dim llnWidth As Integer = 1

        lstFlds.Items.Clear()
        flds = Nothing
        flds = New Collection

        If fi.Exists Then
            FS = New FileStream(FileName, FileMode.OpenOrCreate)
            BR = New BinaryReader(FS)
            shpType = BR.ReadInt32()
            FC = BR.ReadInt32()
            lColLN = BR.ReadInt32()
            lColBG = BR.ReadInt32()
            lFillPolys = BR.ReadInt32()

            ' Each field goes through AddField, so the list view and the collection are rebuilt
            ' together in file order.
            For i = 0 To FC - 1
                DBF_FName = BR.ReadString     'fieldname
                DBFDT = BR.ReadInt32()        'fieldType
                FW = BR.ReadInt32()           'fieldWidth
                DC = BR.ReadInt32()           'decPoints
                AddField(DBF_FName, DBFDT, FW, DC)
            Next

            ' The trailing width is read only if bytes remain after the field records; otherwise
            ' the width defaults to 1.
            If FS.Length > BR.BaseStream.Position Then
                llnWidth = BR.ReadInt32()       '(1-20 to account for all possible widths )
            Else
                llnWidth = 1
            End If
            NumericUpDownLineWidth.Value = llnWidth

            BR.Close()
            FS.Close()
            BR = Nothing
            FS = Nothing

            ' Checking a radio button here raises its CheckedChanged handler, which enables or
            ' disables the fill controls to match the loaded type.
            If shpType = 1 Then radPoint.Checked = True
            If shpType = 3 Then radLine.Checked = True
            If shpType = 5 Then radArea.Checked = True

            txtLineColor.BackColor = WinAPI.IntegerToColor(lColLN)

            txtFillColor.BackColor = WinAPI.IntegerToColor(lColBG)

            ' Any nonzero stored flag restores as checked.
            chkFillPolys.Checked = Convert.ToBoolean(lFillPolys)


        End If

    End Sub

    ''' <summary>
    ''' Exposes the dBaseField objects in flds, so the form itself can be used in a For Each over
    ''' its fields.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return flds.GetEnumerator
    End Function

    ''' <summary>
    ''' Builds one dBaseField and one list row with Type, Width and Decimals subitems. A data type
    ''' outside the four cases shows an empty type label. Width and decimals are narrowed to Int16,
    ''' so values above 32767 throw. The name becomes the collection key, so a repeated name is
    ''' rejected by Collection.Add.
    ''' </summary>
    Public Sub AddField(ByVal FieldName As String, ByVal DataType As dbaseDataTypes, ByVal FieldWidth As Integer, ByVal DecPoints As Integer)
        Dim fld As New dBaseField
        Dim lstItm As New ListViewItem
        Dim subItmDT As New ListViewItem.ListViewSubItem
        Dim subItmFw As New ListViewItem.ListViewSubItem
        Dim subItmDp As New ListViewItem.ListViewSubItem
        Dim typStr As String = ""

        Select Case DataType
            Case dbaseDataTypes.xDate
                typStr = "Date"
            Case dbaseDataTypes.xCharacter
                typStr = "Character"
            Case dbaseDataTypes.xLogical
                typStr = "True/False"
            Case dbaseDataTypes.xNumeric
                typStr = "Number"
        End Select

        fld.FieldName = FieldName
        fld.FieldDataType = DataType
        fld.FieldWidth = Convert.ToInt16(FieldWidth)
        fld.DecimalDigits = Convert.ToInt16(DecPoints)
        lstItm.Text = FieldName
        subItmDT.Text = typStr
        subItmFw.Text = FieldWidth.ToString
        subItmDp.Text = DecPoints.ToString
        lstItm.SubItems.Add(subItmDT)
        lstItm.SubItems.Add(subItmFw)
        lstItm.SubItems.Add(subItmDp)
        lstFlds.Items.Add(lstItm)
        flds.Add(fld, FieldName) 'collections allow findbykey...listviews don't...
    End Sub

    ''' <summary>
    ''' Choosing an area layer enables the polygon fill controls, while the line and point handlers
    ''' below disable them.
    ''' </summary>
    Private Sub radArea_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radArea.CheckedChanged
        PolyAttsOn = True
        EnablePolyAtts(PolyAttsOn)
    End Sub

    Private Sub radLine_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radLine.CheckedChanged
        PolyAttsOn = False
        EnablePolyAtts(PolyAttsOn)
    End Sub

    Private Sub radPoint_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radPoint.CheckedChanged
        PolyAttsOn = False
        EnablePolyAtts(PolyAttsOn)
    End Sub

    ''' <summary>
    ''' Switches the fill checkbox, the fill-colour radio button and the fill swatch target
    ''' together.
    ''' </summary>
    Private Sub EnablePolyAtts(ByVal OnOrOff As Boolean)
        chkFillPolys.Enabled = OnOrOff
        rbFillColor.Enabled = OnOrOff
        txtFillColor.Enabled = OnOrOff
    End Sub

    Private Sub rbFillColor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbFillColor.CheckedChanged
        colTGT = txtFillColor
    End Sub

    Private Sub rbLineColor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbLineColor.CheckedChanged
        colTGT = txtLineColor
    End Sub

    Private Sub chkFillPolys_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFillPolys.CheckStateChanged
        FillPolys = chkFillPolys.Checked
    End Sub

    Private Sub btnCreateLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCreateLayer.Click
        CreateFiles()
    End Sub

    ''' <summary>
    ''' Validates the name and type, copies the fields into four parallel arrays in collection
    ''' order, and refuses to overwrite an existing .SHP. It then creates the shapefile, writes its
    ''' drawing attributes beside it, loads it into the bound map and closes the dialog.
    ''' </summary>
    Private Sub CreateFiles()
        Dim FieldNames() As String
        Dim FieldDataTypes() As dbaseDataTypes
        Dim FieldWidths() As Integer
        Dim DecimalPoints() As Integer
        Dim shptyp As Integer = 0
        Dim fld As New dBaseField
        Dim Counter As Integer
        Dim shpPath As String
        Dim FI As FileInfo
        Dim VA As DrawingAttributes
        Dim lFillColor As Structures.RGBQuad
        Dim lLnColor As Structures.RGBQuad
        Dim llnWidth As Integer

        If txtNewLayerName.Text = "" Then
            MessageBox.Show("LayerName Not Selected")
            Exit Sub
        End If

        If radPoint.Checked = True Then shptyp = 1
        If radLine.Checked = True Then shptyp = 3
        If radArea.Checked = True Then shptyp = 5

        If shptyp = 0 Then
            MessageBox.Show("SHP Type Not Selected", "Cannot Create Files")
            Exit Sub
        End If

        ' With no fields, flds.Count - 1 is -1, so each ReDim yields an empty array and the
        ' shapefile is created with no attribute fields.
        ReDim FieldNames(flds.Count - 1)
        ReDim FieldDataTypes(flds.Count - 1)
        ReDim FieldWidths(flds.Count - 1)
        ReDim DecimalPoints(flds.Count - 1)

        ' Counter starts at 0 and advances once per field, so index n in all four arrays refers to
        ' the same field.
        For Each fld In flds
            FieldNames(Counter) = fld.FieldName
            FieldDataTypes(Counter) = fld.FieldDataType
            FieldWidths(Counter) = fld.FieldWidth
            DecimalPoints(Counter) = fld.DecimalDigits
            Counter += 1
        Next

        ' lblDestFolder always ends with a backslash; for example, C:\Data\ with the name Roads
        ' gives C:\Data\Roads.SHP.
        shpPath = Path.Combine(lblDestFolder.Text, txtNewLayerName.Text & ".SHP")
        FI = New FileInfo(shpPath)
        If FI.Exists = True Then
            MessageBox.Show("The Layer " & txtNewLayerName.Text & " Already Exists, Please Choose Another Name")
            Exit Sub
        End If
        SHP.CreateSHPFile(shpPath, shptyp, FieldNames, FieldDataTypes, FieldWidths, DecimalPoints, False, CommonFunctions.mUTMZone)

        ' Unlike the template, which stores colours as Int32 values, the attribute file takes
        ' RGBQuad colours converted from the swatch boxes.
        lFillColor = WinAPI.ColorToRGBQuad(txtFillColor.BackColor)
        lLnColor = WinAPI.ColorToRGBQuad(txtLineColor.BackColor)
        llnWidth = Convert.ToInt32(NumericUpDownLineWidth.Value)
        ' This local VA is a fresh object, and it is the one written out beside shpPath. Labels
        ' and thematic drawing start off, and points default to squares.
        VA = New DrawingAttributes
        VA.FillPolygon = FillPolys
        VA.DrawLabels = False
        VA.DrawThematic = False
        VA.DrawingFillColor = lFillColor
        VA.DrawingLineColor = lLnColor
        VA.DrawingLineWidth = llnWidth
        VA.PointStyle = CInt(Structures.PointStyleEnum.Square)
        VA.PointWorldSize = 10 '10 meters
        ' Writes the drawing attributes only after the shapefile has been created, so a layer name
        ' clash above stops before any file is written.
        VA.WriteToFile(shpPath)
        bDirty = False

        'tell the map to load the shape
        _BoundMapControl.LoadSHP(shpPath)
        'Unload this window
        Me.Close()
    End Sub

    ''' <summary>
    ''' Selecting the line-colour button points colTGT at txtLineColor, which starts red. The field
    ''' collection is created here before any template or field can be added.
    ''' </summary>
    Private Sub frmCreateNewSHP_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        rbLineColor.Checked = True
        txtLineColor.BackColor = Color.Red
        flds = New Collection
        IP = mSettingsFolder & "Templates\"
        EnumFilesToListBox(IP, ListBox1, ".GKT_TPL")
        Dim FolderName As String = mFieldFolder
        ' If no field folder is set, the method stops here, leaving the destination label with its
        ' designer text and no trailing backslash added.
        If FolderName Is Nothing Then
            MessageBox.Show("Field Folder Not Found")
            Exit Sub
        ElseIf New DirectoryInfo(FolderName).Exists Then
            lblDestFolder.Text = FolderName
        Else
            ' A field folder that no longer exists falls back to the root of drive C.
            lblDestFolder.Text = "C:\"
        End If
        'Add a trailing \ to the folder name if necessary:
        If Not lblDestFolder.Text.EndsWith("\") Then lblDestFolder.Text &= "\"

    End Sub

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.Click

        ' The browser starts in the field folder only when that folder still exists.
        If mFieldFolder IsNot Nothing AndAlso New DirectoryInfo(mFieldFolder).Exists Then
            FBD1.SelectedPath = mFieldFolder
        End If
        FBD1.ShowNewFolderButton = True
        If FBD1.ShowDialog() = DialogResult.OK Then
            lblDestFolder.Text = FBD1.SelectedPath
            'Add a trailing \ to the folder name if necessary:
            If Not lblDestFolder.Text.EndsWith("\") Then lblDestFolder.Text &= "\"
        End If

    End Sub

    ''' <summary>
    ''' Empties the list view and the collection together so that CreateFiles and WriteTemplateFile
    ''' see no fields.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.Click
        'clears the collection
        lstFlds.Items.Clear()
        flds = Nothing
        flds = New Collection
    End Sub
End Class
