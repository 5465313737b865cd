' Responds to a check box change in the data tree by loading the matching file onto the map or by
' showing or hiding a layer already there. It first rebuilds the active layer path from
' _TreeStartPath and the node's FullPath and records the selected folder in _SelItemPath. Then,
' unless Loading or Clearing is set, it picks a loader by file extension, repeats most loads and
' visibility changes on _SecondaryMap when one is set, and fits or redraws the maps. The tree
' stays disabled while this work runs and is re-enabled before SelectedItemChanged is raised and
' TreeView1_AfterSelect is called. Option Compare Text makes the =, <> and Select Case string
' comparisons in this file case-insensitive; .NET methods such as EndsWith and Contains are not
' affected.
Option Compare Text

Imports System.IO
Imports RalbeFen.CommonFunctions

Partial Public Class ucDataTree
    Inherits UserControl

    ''' <summary>
    ''' Runs after any node's check state changes, including changes made from code such as the WMS
    ''' unchecking below. Two steps run in order on every call. First, the selection state is
    ''' updated: mActiveLayer, _SelItemPath and, for folders, the context menu. Second, the map work
    ''' runs, but only when neither Loading nor Clearing is set.
    ''' </summary>
    Private Sub TreeView1_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterCheck

        ' Passed to each GetLayerInfo call together with LayerName; the BMP and TIF branches then
        ' store it in the node's Tag.
        Dim lLyrInfoSource As Structures.LayerSource
        Dim LayerName As String = ""
        ' The node's own kind, read from its Tag. It chooses how _SelItemPath is set and how the
        ' file path is unpacked, and it is sent with SelectedItemChanged at the end.
        Dim lLyrSource As Structures.LayerSource

        'check for existance of last \ in tree start path... add if necessary
        If _TreeStartPath.EndsWith("\") = False Then
            ' The field itself is changed, so the trailing backslash stays for every later call
            ' and for any other code that reads _TreeStartPath.
            _TreeStartPath += "\"
        End If

        'set the active layer
        mActiveLayer = Path.Combine(_TreeStartPath, e.Node.FullPath)
        ' mActiveLayer above joins the root with the node's FullPath, whose parts are separated by
        ' the tree's PathSeparator. The Tag holds the node's LayerSource value, and the Select
        ' Case below keys on it.
        lLyrSource = CType(e.Node.Tag, Structures.LayerSource)

        ' Decides what _SelItemPath records: the folder itself for a directory, the part before
        ' the first '|' for an Access entry, and the containing folder for anything else.
        Select Case lLyrSource
            Case Structures.LayerSource.Directory
                ' Directory paths get a trailing backslash, so _SelItemPath names the folder with
                ' its separator; strFullFilePath below is rebuilt without it.
                If mActiveLayer.EndsWith("\") = False Then
                    mActiveLayer += "\"
                End If
                ' Right-clicks on the tree now open the folder menu; no branch in this handler
                ' sets a different menu for other node kinds.
                TreeView1.ContextMenuStrip = ContextMenuStripFolder
                'Last DataTree Directory Clicked
                _SelItemPath = mActiveLayer
                ' String.Contains is case-sensitive even under Option Compare Text, so only a path
                ' containing exactly GeoTaggedPhotos anywhere, including in a parent folder name,
                ' triggers the photo layer. The tree is disabled around the show or hide call so
                ' the user cannot change another check while it runs.
                If mActiveLayer.Contains("GeoTaggedPhotos") Then
                    TreeView1.Enabled = False
                    If e.Node.Checked = True Then
                        ShowGeoTagPhotos(mActiveLayer)
                    Else
                        HideGeoTagPhotos(mActiveLayer)
                    End If
                    TreeView1.Enabled = True
                End If
            Case Structures.LayerSource.AccessFile
                Dim arrLayer As String()
                ' Split here uses the '|' character; element 0 is everything before the first '|',
                ' or the whole path when there is none.
                arrLayer = mActiveLayer.Split("|")
                'Last Accees Table, Shapefile, or Link Clicked
                _SelItemPath = arrLayer(0)
            Case Else
                'Last Individual File Clicked (not in immediate file system
                _SelItemPath = Path.GetDirectoryName(mActiveLayer)
        End Select

        ' When Loading or Clearing is set, only the selection state above changes: nothing is
        ' loaded, shown or hidden, and no event is raised. Loading is also set around the WMS load
        ' below.
        If Not Loading AndAlso Not Clearing Then
            ' Disabled for the whole dispatch and re-enabled at the end; each early exit further
            ' down re-enables it itself.
            TreeView1.Enabled = False

            Dim strFilename As String
            Dim strFullFilePath As String
            Dim prefixLength As Integer
            Dim strExtension As String
            If lLyrSource = Structures.LayerSource.AccessFile Then
                'unpack the filename from the listing in the datatree
                strFilename = e.Node.Text
                ' prefixLength is the length of the active path without the node's text. Taking
                ' one character fewer also drops the separator in front of it. For example, with
                ' mActiveLayer C:\T\a.mdb\Fields and node text Fields, 17 - 6 = 11, and the first
                ' 10 characters give C:\T\a.mdb.
                prefixLength = (mActiveLayer.Length - strFilename.Length)
                strFullFilePath = mActiveLayer.Substring(0, prefixLength - 1)
            Else
                ' Same as mActiveLayer for file nodes, and without the added trailing backslash
                ' for directory nodes, so a folder normally gives an extension that no Case below
                ' lists.
                strFullFilePath = Path.Combine(_TreeStartPath, e.Node.FullPath)
            End If

            ' Path.GetExtension returns the last dot and what follows it, so yield.v2.csv gives
            ' .csv and is handled as CSV.
            strExtension = Path.GetExtension(strFullFilePath)
            ' Select Case on strings follows Option Compare Text, so .csv, .Csv and .CSV all
            ' match. An extension with no Case label falls through with nothing loaded, and the
            ' handler still goes on to the event at the end.
            Select Case strExtension.ToUpper
                Case ".WMS"
                    ' WMS nodes are handled only when _wmsFile is Nothing. A checked node whose
                    ' path GetLayerInfo reports as -1 is loaded after every other checked .wms
                    ' node is unchecked. In every other case, an unchecked node or one already
                    ' known to the map, the raster tagged BasemapLayer is removed if there is one.
                    ' Nothing here touches _SecondaryMap.
                    If _wmsFile Is Nothing Then
                        'is the current wmslayer identified by the full path... if so, do nothing
                        If _DestMapControl.GetLayerInfo(strFullFilePath, LayerName, lLyrInfoSource) = -1 And
                                e.Node.Checked Then
                            'if not, then...
                            For Each wmsParent As TreeNode In Me.TreeView1.Nodes
                                ' Only two levels are visited: .wms nodes directly under the root,
                                ' and those one level inside a root folder node; deeper nodes keep
                                ' their check. The Tag is compared as an integer with the
                                ' Directory enum value.
                                If CType(wmsParent.Tag, Int32) = Structures.LayerSource.Directory Then
                                    For Each wmsChild As TreeNode In wmsParent.Nodes
                                        ' EndsWith is case-sensitive, so only names ending in
                                        ' all-lowercase .wms or all-uppercase .WMS are considered.
                                        If wmsChild.Text.EndsWith(".wms") OrElse wmsChild.Text.EndsWith(".WMS") Then
                                            ' The <> comparison follows Option Compare Text, so
                                            ' the node for the file being loaded stays checked
                                            ' whatever the casing of its name. Setting Checked
                                            ' raises AfterCheck for that node at once, while
                                            ' Loading is still False, so the full handler runs for
                                            ' that node before this loop moves on.
                                            If wmsChild.Text <> Path.GetFileName(strFullFilePath) AndAlso wmsChild.Checked = True Then
                                                wmsChild.Checked = False
                                            Else
                                                'do nothing
                                            End If
                                        Else
                                            'do nothing
                                        End If
                                    Next
                                Else 'individual wms file in root of MyRalbeFen datatree
                                    If wmsParent.Text.EndsWith(".wms") OrElse wmsParent.Text.EndsWith(".WMS") Then
                                        If wmsParent.Text <> Path.GetFileName(strFullFilePath) AndAlso wmsParent.Checked = True Then
                                            ' Same rule for .wms files that sit directly at the
                                            ' root of the tree.
                                            wmsParent.Checked = False
                                        Else
                                            'do nothing - same layer
                                        End If
                                    Else
                                        'do nothing
                                    End If
                                End If 'if not directory, then this is the individual WMS file in root DataTree dir.
                            Next
                            'load WMS layer
                            Loading = True
                            ' Loading is set around the load, so any AfterCheck raised while the
                            ' layer loads skips the map work and only updates the selection state.
                            _webMapPlugin.LoadWMSLayer(_DestMapControl, strFullFilePath)
                            Loading = False
                        ElseIf _DestMapControl.GetTagRasterList.Contains("BasemapLayer") Then
                            ' Reached when the node is unchecked or its path is already known to
                            ' the map. The basemap raster is found by its tag, then removed by its
                            ' layer name, and only the main map is redrawn.
                            Dim basemapName = _DestMapControl.GetAccessToRasterByTag("BasemapLayer").LayerName
                            _DestMapControl.RemoveLayer(basemapName)
                            _DestMapControl.DrawMap()
                        End If
                    End If
                Case ".CSV"
                    ' Same load-or-toggle gate as every file type below. And evaluates both sides,
                    ' so GetLayerInfo is queried even when the node is being unchecked. The load
                    ' runs only for a checked node whose path returns -1.
                    If _DestMapControl.GetLayerInfo(strFullFilePath, LayerName, lLyrInfoSource) = -1 And
                            e.Node.Checked Then

                        Cursor.Current = Cursors.WaitCursor
                        Dim csvFile As New FileInfo(strFullFilePath)

                        ' Only the first line is read here, to choose between the fixed
                        ' twelve-column layout and the header-driven setup; the file is reopened
                        ' below for the latter. An empty file loads nothing.
                        Dim fReader As StreamReader = csvFile.OpenText

                        Dim firstLine As String = fReader.ReadLine
                        fReader.Close()
                        fReader.Dispose()
                        If firstLine Is Nothing Then
                            TreeView1.Enabled = True
                            Cursor.Current = Cursors.Default
                            Exit Sub
                        End If
                        ' Split makes one field per comma with no handling of quotes, so a first
                        ' line with no comma gives a single element and goes to the fallback
                        ' below.
                        Dim strLine() As String = firstLine.Split(",")
                        ' A first line with a single field takes the fallback. The first field goes
                        ' to fValue2 and the second to fValue1. The fallback of 1000 lies outside any
                        ' degree range for latitude or longitude.
                        Dim fValue1, fValue2 As Double

                        'check to see if we have two numeric values
                        If strLine.Length > 1 AndAlso IsNumeric(strLine(0)) AndAlso IsNumeric(strLine(1)) Then
                            fValue2 = CDbl(strLine(0))
                            fValue1 = CDbl(strLine(1))
                        Else
                            fValue1 = 1000
                            fValue2 = 1000
                        End If

                        'check to see if this is an AgLeader .fld file with specific column names
                        '(NewLat, NewLon, AvgVoltag, fieldname, Field, TraveledIn, Yield, MassFlow, Elevation, 
                        '       AGLFlag, Moist, TimeStamp, RAverage
                        If IsLatLon(fValue1, fValue2) And strLine.Count = 12 Then

                            ' Reached only when IsLatLon accepts the second and first fields, in
                            ' that order, and the first line has exactly 12 fields. The first line
                            ' is then taken as data, and the column layout comes from these fixed
                            ' arrays rather than from the file.
                            Dim ColumnNames(11) As String
                            ColumnNames(0) = "Lon"
                            ColumnNames(1) = "Lat"
                            ColumnNames(2) = "Yield"
                            ColumnNames(3) = "Moist"
                            ColumnNames(4) = "Swath"
                            ColumnNames(5) = "TraveledIn"
                            ColumnNames(6) = "Flow"
                            ColumnNames(7) = "Interval"
                            ColumnNames(8) = "AGLFlag"
                            ColumnNames(9) = "Pass"
                            ColumnNames(10) = "GPSTime"
                            ColumnNames(11) = "RmCode"

                            ' Parallel to ColumnNames: index k gives the type of field k in every
                            ' row. For example, index 4 (Swath) is Int32 and index 9 (Pass) is
                            ' String. Type.GetType resolves these core type names without an
                            ' assembly qualifier.
                            Dim columnTypes(11) As Type
                            columnTypes(0) = Type.GetType("System.Double")
                            columnTypes(1) = Type.GetType("System.Double")
                            columnTypes(2) = Type.GetType("System.Single")
                            columnTypes(3) = Type.GetType("System.Single")
                            columnTypes(4) = Type.GetType("System.Int32")
                            columnTypes(5) = Type.GetType("System.Single")
                            columnTypes(6) = Type.GetType("System.Single")
                            columnTypes(7) = Type.GetType("System.Int32")
                            columnTypes(8) = Type.GetType("System.Int32")
                            columnTypes(9) = Type.GetType("System.String")
                            columnTypes(10) = Type.GetType("System.Int32")
                            columnTypes(11) = Type.GetType("System.String")

                            ' Also parallel: the decimal places for each field. The two coordinate
                            ' fields get 8, Yield gets 2, Moist and Flow get 1, and most of the
                            ' rest get 0.
                            Dim decimalPoints(11) As Integer
                            decimalPoints(0) = 8
                            decimalPoints(1) = 8
                            decimalPoints(2) = 2
                            decimalPoints(3) = 1
                            decimalPoints(4) = 0
                            decimalPoints(5) = 0
                            decimalPoints(6) = 1
                            decimalPoints(7) = 0
                            decimalPoints(8) = 0
                            decimalPoints(9) = 0
                            decimalPoints(10) = 0
                            decimalPoints(11) = 11
                            Try
                                ' By the argument order of the calls further down, columns 0, 1
                                ' and 2 go in as X, Y and thematic column, with False where the
                                ' setup path passes True. A failed load is shown and ends the
                                ' handler: the secondary map is not loaded and
                                ' SelectedItemChanged is not raised.
                                _DestMapControl.LoadCSVFileAsPoints(strFullFilePath, ColumnNames, columnTypes, decimalPoints, 0, 1, 2, False)
                            Catch ex As Exception
                                ' The exception message is shown as it is, and CloseProgressCall
                                ' runs before the early exit, as in the SID and DBF branches.
                                MessageBox.Show(ex.Message)
                                Cursor.Current = Cursors.Default
                                TreeView1.Enabled = True
                                _DestMapControl.CloseProgressCall()
                                Exit Sub
                            End Try
                            If _SecondaryMap IsNot Nothing Then
                                ' The secondary load sits outside the Try, so it runs only after
                                ' the main map has loaded without throwing.
                                _SecondaryMap.LoadCSVFileAsPoints(strFullFilePath, ColumnNames, columnTypes, decimalPoints, 0, 1, 2, False)
                            End If

                        Else
                            ' Header-driven path: the first line becomes the column names, and
                            ' types and decimals are inferred from every later row. The X, Y and
                            ' thematic columns come from a saved .GKT_VAF file or from the setup
                            ' dialog.
                            Dim ColumnNames() As String = Nothing
                            Dim columnTypes() As Type = Nothing
                            Dim decimalPoints() As Integer = Nothing
                            Dim setupDialog As New DialogCSVSetup
                            ' A new reader starts again at the top of the file; the reader used
                            ' for the first-line check was already closed.
                            fReader = New StreamReader(strFullFilePath)

                            'read the first line
                            ColumnNames = fReader.ReadLine.Split(",") 'split out the column names on first row

                            'initialize the column type array based on number of columns found
                            If ColumnNames IsNot Nothing Then
                                If ColumnNames.Count > 0 Then
                                    ' ReDim sizes both arrays to the header's field count, with
                                    ' every type Nothing and every decimal count 0. For a header
                                    ' a,b,c the upper bound is 2, so each array has three slots.
                                    ReDim columnTypes(ColumnNames.GetUpperBound(0))
                                    ReDim decimalPoints(ColumnNames.GetUpperBound(0))

                                    'read the next line to infer data types
                                    Dim i As Integer = 0 'initialize counting variable

                                    ' The whole file is scanned. For each column the type starts
                                    ' as Nothing, becomes Int32 or Double from numeric values,
                                    ' moves from Int32 to Double on a dotted value, and becomes
                                    ' String for good once any non-numeric value appears. For
                                    ' example, rows "12,3.25" then "7,4.5" give column 0 as Int32
                                    ' with 0 decimals and column 1 as Double with 2 decimals, the
                                    ' most digits after the point in the column.
                                    Do Until fReader.EndOfStream 'not data remaining on the stream
                                        Dim thisLine() As String
                                        Try
                                            ' A read or split that throws gives Nothing, and that
                                            ' row then adds nothing to the inferred types.
                                            thisLine = fReader.ReadLine.Split(",")
                                        Catch ex As Exception
                                            thisLine = Nothing
                                        End Try
                                        i = 0 'reset the counting variable
                                        If thisLine IsNot Nothing Then
                                            ' i follows the field position, so fields past the
                                            ' header's are skipped, and a shorter row leaves the
                                            ' trailing columns as they were. A quoted field
                                            ' containing a comma is split like any other.
                                            For Each value In thisLine
                                                If i > columnTypes.GetUpperBound(0) Then Exit For
                                                'check to see if the value is numeric... if so set as double, else set as string
                                                If IsNumeric(value) Then
                                                    ' Type objects are compared by reference, which
                                                    ' works because the runtime keeps one Type instance
                                                    ' per type. Once a column is String, it never
                                                    ' changes back.
                                                    If columnTypes(i) IsNot Type.GetType("System.String") Then

                                                        'test decimal point and set to double if need be
                                                        If value.Contains(".") Then
                                                            ' The digits after the first point set the column's
                                                            ' decimals, and the largest count seen is kept. A
                                                            ' column holding 1.5, then 2.125, then 3 ends as
                                                            ' Double with 3 decimals: the 3 has no point, so it
                                                            ' leaves both the type and the count as they were.
                                                            columnTypes(i) = Type.GetType("System.Double")
                                                            Dim dArray() As String = value.Split(".")
                                                            If dArray(1).Length > decimalPoints(i) Then decimalPoints(i) = dArray(1).Length
                                                        Else
                                                            If columnTypes(i) Is Type.GetType("System.Double") Then
                                                                Dim dArray() As String = value.Split(".")
                                                                If dArray.Length > 1 Then
                                                                    If dArray(1).Length > decimalPoints(i) Then
                                                                        decimalPoints(i) = dArray(1).Length
                                                                    End If
                                                                End If
                                                            Else
                                                                ' A column that is Nothing or Int32 becomes, or
                                                                ' stays, Int32 with 0 decimals.
                                                                columnTypes(i) = Type.GetType("System.Int32")
                                                                decimalPoints(i) = 0
                                                            End If
                                                        End If
                                                    Else
                                                        ' A numeric value in a column already marked String
                                                        ' leaves it String.
                                                        columnTypes(i) = Type.GetType("System.String")
                                                        decimalPoints(i) = 0
                                                    End If
                                                Else 'is string
                                                    ' An empty field also fails IsNumeric, so a single
                                                    ' blank cell makes the whole column String.
                                                    columnTypes(i) = Type.GetType("System.String")
                                                    decimalPoints(i) = 0
                                                End If

                                                i += 1 'increase the counting variable
                                            Next
                                        End If
                                    Loop

                                    ' Only column 0 is tested. It stays Nothing only when no data
                                    ' row was processed. Other columns that no row reached stay
                                    ' Nothing and are passed on as they are.
                                    If columnTypes(0) Is Nothing Then  'no columns were added to the type array
                                        MessageBox.Show("No Data Types Decoded")
                                        TreeView1.Enabled = True
                                        Exit Sub
                                    End If

                                    fReader.Close()

                                End If

                            End If

                            ' The column choice is kept beside the CSV, under the same name with
                            ' the extension .GKT_VAF; C:\d\yield.csv pairs with
                            ' C:\d\yield.GKT_VAF. When that file exists, the dialog is skipped.
                            Dim csvVAFFile As New FileInfo(Path.ChangeExtension(strFullFilePath, ".GKT_VAF"))
                            If csvVAFFile.Exists Then
                                Dim vaf As New DrawingAttributes
                                vaf.GetFromFile(csvVAFFile.FullName)
                                ' Array.IndexOf matches names exactly and case-sensitively,
                                ' unaffected by Option Compare Text. It gives -1 for a stored name
                                ' that is not in the current header, and that value is passed on
                                ' as the column index.
                                Dim xColumnIndex As Integer = System.Array.IndexOf(Of String)(ColumnNames, vaf.XCoordField)
                                Dim yColumnIndex As Integer = System.Array.IndexOf(Of String)(ColumnNames, vaf.YCoordField)
                                Dim zColumnIndex As Integer = System.Array.IndexOf(Of String)(ColumnNames, vaf.ThematicColumn)
                                Dim projUnits As String = vaf.LayerUnits
                                _DestMapControl.LoadCSVFileAsPoints(strFullFilePath, ColumnNames, columnTypes, decimalPoints, xColumnIndex, yColumnIndex, zColumnIndex, True)
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.LoadCSVFileAsPoints(strFullFilePath, ColumnNames, columnTypes, decimalPoints, xColumnIndex, yColumnIndex, zColumnIndex, True)
                                End If
                            Else
                                ' The dialog receives the inferred names, types and decimals. On
                                ' Cancel nothing is loaded or written, but the scale-and-draw step
                                ' below still runs.
                                setupDialog.SetupInput(ColumnNames, columnTypes, decimalPoints)
                                If setupDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                                    Dim xColumnIndex As Integer = System.Array.IndexOf(Of String)(ColumnNames, setupDialog.XColumn)
                                    Dim yColumnIndex As Integer = System.Array.IndexOf(Of String)(ColumnNames, setupDialog.YColumn)
                                    Dim zColumnIndex As Integer = System.Array.IndexOf(Of String)(ColumnNames, setupDialog.ZColumn)
                                    Dim projUnits As String = setupDialog.cboUnits.Text
                                    'write the .vaf file for future use
                                    Dim vaf As New DrawingAttributes
                                    ' The chosen names are saved rather than their indexes, so the
                                    ' saved file still applies if the order of the header's
                                    ' columns changes.
                                    vaf.XCoordField = setupDialog.XColumn
                                    vaf.YCoordField = setupDialog.YColumn
                                    vaf.ThematicColumn = setupDialog.ZColumn
                                    vaf.LayerUnits = projUnits
                                    ' The sidecar is written before the load, so the next check of
                                    ' this CSV reuses these choices without asking again.
                                    vaf.WriteToFile(csvVAFFile.FullName)
                                    _DestMapControl.LoadCSVFileAsPoints(strFullFilePath, ColumnNames, columnTypes, decimalPoints, xColumnIndex, yColumnIndex, zColumnIndex, True)
                                    If _SecondaryMap IsNot Nothing Then
                                        _SecondaryMap.LoadCSVFileAsPoints(strFullFilePath, ColumnNames, columnTypes, decimalPoints, xColumnIndex, yColumnIndex, zColumnIndex, True)
                                    End If
                                End If
                            End If
                        End If

                        ' Shared finish used by most load branches. When the main map already has
                        ' a scale, both maps are only redrawn and the current view is kept.
                        ' Otherwise the main map is fitted to its extents and drawn, then the
                        ' secondary map is fitted and drawn. Whether the secondary map is fitted
                        ' depends on the main map's IsMapScaled, not on its own state.
                        If _DestMapControl.IsMapScaled Then
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        Else
                            _DestMapControl.ScaleToExtents()
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.ScaleToExtents()
                            End If
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        End If
                        Cursor.Current = Cursors.Default

                    ElseIf e.Node.Checked <> _DestMapControl.IsLayerSetToVisible(strFullFilePath) Then
                        'toggle the layer display
                        _DestMapControl.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        ' Reached when the layer is known to the map and its visibility differs
                        ' from the check, so a check that already matches causes no redraw. The
                        ' secondary map is set to the check state without looking at its own
                        ' visibility.
                        _DestMapControl.DrawMap()
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        End If
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.DrawMap()
                        End If
                    Else
                        'do nothing
                    End If

                ' The ARX branch loads on both maps and uses the shared finish. Its Else toggles
                ' visibility in every other case, with no comparison against IsLayerSetToVisible,
                ' so each check change redraws both maps.
                Case ".ARX" 'XML drawings
                    If _DestMapControl.GetLayerInfo(strFullFilePath, LayerName, lLyrInfoSource) = -1 And
                    e.Node.Checked Then

                        Cursor.Current = Cursors.WaitCursor
                        _DestMapControl.Load_ARX(strFullFilePath)
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.Load_ARX(strFullFilePath)
                        End If

                        If _DestMapControl.IsMapScaled Then
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        Else
                            _DestMapControl.ScaleToExtents()
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.ScaleToExtents()
                            End If
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        End If
                        Cursor.Current = Cursors.Default
                    Else
                        'toggle the layer display
                        _DestMapControl.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        _DestMapControl.DrawMap()
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        End If
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.DrawMap()
                        End If
                    End If

                ' All three extensions share the gate, the shared finish and the
                ' compare-then-toggle path; only the loader call differs by extension.
                Case ".RCD", ".EVP", ".JOB" 'SatLoc .JOB or .RCD files
                    If _DestMapControl.GetLayerInfo(strFullFilePath, LayerName, lLyrInfoSource) = -1 And
                    e.Node.Checked Then

                        Cursor.Current = Cursors.WaitCursor

                        ' A .JOB file goes to Load_SATLOC_JOBFILE on the main map, while the
                        ' secondary map is given Load_MidTech_RCDFile. .RCD and .EVP files go to
                        ' Load_MidTech_RCDFile on both maps.
                        If strExtension.ToUpper = ".JOB" Then   'a satloc jobfile

                            _DestMapControl.Load_SATLOC_JOBFILE(strFullFilePath)
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.Load_MidTech_RCDFile(strFullFilePath)
                            End If

                        Else    'a MidTech .RCD or .EVP file

                            _DestMapControl.Load_MidTech_RCDFile(strFullFilePath)
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.Load_MidTech_RCDFile(strFullFilePath)
                            End If
                        End If

                        If _DestMapControl.IsMapScaled Then
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        Else
                            _DestMapControl.ScaleToExtents()
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.ScaleToExtents()
                            End If
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        End If
                        Cursor.Current = Cursors.Default
                    ElseIf e.Node.Checked <> _DestMapControl.IsLayerSetToVisible(strFullFilePath) Then
                        'toggle the layer display
                        _DestMapControl.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        _DestMapControl.DrawMap()
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        End If
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.DrawMap()
                        End If
                    Else
                        'do nothing
                    End If

                ' A failed SID load is shown, the progress display is closed, and the handler ends
                ' before the secondary map is touched. After a successful load, the maps are
                ' fitted and drawn only when the main map has no scale yet; when a scale is
                ' already set, this branch draws nothing.
                Case ".SID"
                    If _DestMapControl.GetLayerInfo(strFullFilePath, LayerName, lLyrInfoSource) = -1 And
                    e.Node.Checked Then

                        Try
                            _DestMapControl.LoadSIDFile(strFullFilePath)
                        Catch ex As Exception
                            MessageBox.Show(ex.Message)
                            TreeView1.Enabled = True
                            _DestMapControl.CloseProgressCall()
                            Exit Sub
                        End Try

                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.LoadSIDFile(strFullFilePath)
                        End If

                        If _DestMapControl.IsMapScaled = False Then
                            _DestMapControl.ScaleToExtents()
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.ScaleToExtents()
                            End If
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        End If
                    ElseIf _DestMapControl.IsLayerSetToVisible(strFullFilePath) <> e.Node.Checked Then
                        'toggle the layer
                        _DestMapControl.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        _DestMapControl.DrawMap()
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        End If
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.DrawMap()
                        End If
                    Else
                        'do nothing
                    End If

                Case ".JP2"
                    If _DestMapControl.GetLayerInfo(strFullFilePath, LayerName, lLyrInfoSource) = -1 And
                    e.Node.Checked Then

                        ' Called on the main map before the JP2 load. As with SID, the maps are
                        ' drawn after the load only when the main map has no scale yet.
                        _DestMapControl.SetMapScalingChangedToTrue()
                        _DestMapControl.LoadJP2File(strFullFilePath)
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.LoadJP2File(strFullFilePath)
                        End If

                        If Not _DestMapControl.IsMapScaled Then
                            _DestMapControl.ScaleToExtents()
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.ScaleToExtents()
                            End If
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        End If
                    ElseIf e.Node.Checked <> _DestMapControl.IsLayerSetToVisible(strFullFilePath) Then
                        'toggle the layer status
                        _DestMapControl.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        _DestMapControl.DrawMap()
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        End If
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.DrawMap()
                        End If
                    Else
                        'do nothing
                    End If

                Case ".JPG"
                    If _DestMapControl.GetLayerInfo(strFullFilePath, LayerName, lLyrInfoSource) = -1 And
                    e.Node.Checked Then

                        Cursor.Current = Cursors.WaitCursor
                        ' Same load, shared finish and toggle pattern as the CSV branch, with
                        ' LoadGeoJPEG called on both maps.
                        _DestMapControl.LoadGeoJPEG(strFullFilePath)
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.LoadGeoJPEG(strFullFilePath)
                        End If

                        If _DestMapControl.IsMapScaled Then
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        Else
                            _DestMapControl.ScaleToExtents()
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.ScaleToExtents()
                            End If
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        End If
                        Cursor.Current = Cursors.Default
                    ElseIf e.Node.Checked <> _DestMapControl.IsLayerSetToVisible(strFullFilePath) Then
                        'toggle the layer visiblity
                        _DestMapControl.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        _DestMapControl.DrawMap()
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        End If
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.DrawMap()
                        End If
                    Else
                        'do nothing
                    End If

                Case ".BMP"
                    If _DestMapControl.GetLayerInfo(strFullFilePath, LayerName, lLyrInfoSource) = -1 And
                    e.Node.Checked Then

                        Cursor.Current = Cursors.WaitCursor

                        _DestMapControl.LoadGeoBMP(strFullFilePath)
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.LoadGeoBMP(strFullFilePath)
                        End If

                        ' The path is queried again after the load. A result other than -1 counts
                        ' as success, and lLyrInfoSource, as it stands after that call, replaces
                        ' the node's Tag, so later events on this node read that LayerSource at
                        ' the top of the handler. A -1 result ends the handler with the tree
                        ' re-enabled and no SelectedItemChanged raised.
                        If _DestMapControl.GetLayerInfo(strFullFilePath, LayerName, lLyrInfoSource) <> -1 Then
                            e.Node.Tag = lLyrInfoSource
                            If _DestMapControl.IsMapScaled Then
                                _DestMapControl.DrawMap()
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.DrawMap()
                                End If
                            Else
                                _DestMapControl.ScaleToExtents()
                                _DestMapControl.DrawMap()
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.ScaleToExtents()
                                End If
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.DrawMap()
                                End If
                            End If
                            Cursor.Current = Cursors.Default
                        Else
                            TreeView1.Enabled = True
                            Exit Sub
                        End If
                    ElseIf e.Node.Checked <> _DestMapControl.IsLayerSetToVisible(strFullFilePath) Then
                        'toggle the layer visiblity
                        _DestMapControl.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        _DestMapControl.DrawMap()
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        End If
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.DrawMap()
                        End If
                    Else
                        'do nothing
                    End If

                Case ".GRD"
                    If _DestMapControl.GetLayerInfo(strFullFilePath, LayerName, lLyrInfoSource) = -1 And
                    e.Node.Checked Then
                        'load grid

                        Dim resp As Boolean = _DestMapControl.LoadSurferGrid(strFullFilePath)
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.LoadSurferGrid(strFullFilePath)
                        End If

                        ' Only the main map's result decides whether to draw; the secondary map's
                        ' return value is not checked. When the main load returns False, nothing
                        ' is drawn and the handler goes on to raise SelectedItemChanged. The wait
                        ' cursor covers only the drawing, because the grid is already loaded at
                        ' this point.
                        If resp Then
                            Cursor.Current = Cursors.WaitCursor
                            If _DestMapControl.IsMapScaled Then
                                _DestMapControl.DrawMap()
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.DrawMap()
                                End If
                            Else
                                _DestMapControl.ScaleToExtents()
                                _DestMapControl.DrawMap()
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.ScaleToExtents()
                                End If
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.DrawMap()
                                End If
                            End If
                            Cursor.Current = Cursors.Default
                        End If

                    ElseIf e.Node.Checked <> _DestMapControl.IsLayerSetToVisible(strFullFilePath) Then
                        'toggle the layer visiblity
                        _DestMapControl.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        _DestMapControl.DrawMap()
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        End If
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.DrawMap()
                        End If
                    Else
                        'do nothing
                    End If

                Case ".ASC"
                    If _DestMapControl.GetLayerInfo(strFullFilePath, LayerName, lLyrInfoSource) = -1 And
                    e.Node.Checked Then

                        ' Same pattern as the .GRD branch: the main map's Boolean result alone
                        ' decides whether the maps are fitted and drawn.
                        Dim resp As Boolean = _DestMapControl.LoadESRI_ASCIIGrid(strFullFilePath)
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.LoadESRI_ASCIIGrid(strFullFilePath)
                        End If

                        If resp = True Then
                            'load asciigrid
                            Cursor.Current = Cursors.WaitCursor
                            If _DestMapControl.IsMapScaled Then
                                _DestMapControl.DrawMap()
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.DrawMap()
                                End If
                            Else
                                _DestMapControl.ScaleToExtents()
                                _DestMapControl.DrawMap()
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.ScaleToExtents()
                                End If
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.DrawMap()
                                End If
                            End If
                            Cursor.Current = Cursors.Default
                        End If

                    ElseIf e.Node.Checked <> _DestMapControl.IsLayerSetToVisible(strFullFilePath) Then
                        'toggle the layer visiblity
                        _DestMapControl.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        _DestMapControl.DrawMap()
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        End If
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.DrawMap()
                        End If
                    Else
                        'do nothing
                    End If

                Case ".TIF"
                    If _DestMapControl.GetLayerInfo(strFullFilePath, LayerName, lLyrInfoSource) = -1 And
                    e.Node.Checked Then

                        Cursor.Current = Cursors.WaitCursor
                        Dim tfwFName As String = Path.ChangeExtension(strFullFilePath, ".TFW")

                        ' The main map loads through LoadGeoTIFWithGDAL, while the secondary map
                        ' uses LoadGeoTIF. The cursor is reset right after loading, before the
                        ' maps are fitted and drawn.
                        _DestMapControl.LoadGeoTIFWithGDAL(strFullFilePath)
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.LoadGeoTIF(strFullFilePath)
                        End If
                        Cursor.Current = Cursors.Default
                        ' Unlike the BMP branch, the Tag is replaced whatever GetLayerInfo
                        ' returns, and drawing follows in either case.
                        _DestMapControl.GetLayerInfo(strFullFilePath, LayerName, lLyrInfoSource)
                        e.Node.Tag = lLyrInfoSource

                        If _DestMapControl.IsMapScaled Then
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        Else
                            _DestMapControl.ScaleToExtents()
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.ScaleToExtents()
                            End If
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        End If

                    ElseIf e.Node.Checked <> _DestMapControl.IsLayerSetToVisible(strFullFilePath) Then
                        'toggle the layer visiblity
                        _DestMapControl.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        _DestMapControl.DrawMap()
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        End If
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.DrawMap()
                        End If
                    Else
                        'do nothing
                    End If

                Case ".SHP"
                    If _DestMapControl.GetLayerInfo(strFullFilePath, LayerName, lLyrInfoSource) = -1 And
                            e.Node.Checked Then

                        Cursor.Current = Cursors.WaitCursor
                        ' Shapefiles follow the common pattern: LoadSHP on both maps, the shared
                        ' finish, then compare-then-toggle on later check changes.
                        _DestMapControl.LoadSHP(strFullFilePath)
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.LoadSHP(strFullFilePath)
                        End If

                        If _DestMapControl.IsMapScaled Then
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        Else
                            _DestMapControl.ScaleToExtents()
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.ScaleToExtents()
                            End If
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        End If
                        Cursor.Current = Cursors.Default
                    ElseIf e.Node.Checked <> _DestMapControl.IsLayerSetToVisible(strFullFilePath) Then
                        'toggle the layer
                        _DestMapControl.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        _DestMapControl.DrawMap()
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        End If
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.DrawMap()
                        End If
                    Else
                        'do nothing
                    End If

                Case ".MIF", ".TAB"
                    If _DestMapControl.GetLayerInfo(strFullFilePath, LayerName, lLyrInfoSource) = -1 And
                            e.Node.Checked Then

                        Cursor.Current = Cursors.WaitCursor
                        ' .MIF and .TAB both go to LoadMapInfoFile.
                        _DestMapControl.LoadMapInfoFile(strFullFilePath)
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.LoadMapInfoFile(strFullFilePath)
                        End If

                        If _DestMapControl.IsMapScaled Then
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        Else
                            _DestMapControl.ScaleToExtents()
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.ScaleToExtents()
                            End If
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        End If
                        Cursor.Current = Cursors.Default
                    ElseIf e.Node.Checked <> _DestMapControl.IsLayerSetToVisible(strFullFilePath) Then
                        'toggle the layer
                        _DestMapControl.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        _DestMapControl.DrawMap()
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        End If
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.DrawMap()
                        End If
                    Else
                        'do nothing
                    End If

                Case ".DBF"
                    ' DBF files get no setup step here: LoadDBFFileAsPoints receives Nothing for
                    ' all three trailing arguments. A node whose check already matches the layer's
                    ' visibility takes neither branch.
                    If _DestMapControl.GetLayerInfo(strFullFilePath, LayerName, lLyrInfoSource) = -1 And
                            e.Node.Checked Then

                        Cursor.Current = Cursors.WaitCursor
                        Try
                            ' A failed load ends the handler without a message.
                            _DestMapControl.LoadDBFFileAsPoints(strFullFilePath, Nothing, Nothing, Nothing)
                        Catch ex As Exception
                            TreeView1.Enabled = True
                            _DestMapControl.CloseProgressCall()
                            Exit Sub
                        End Try
                        ' As with CSV, the secondary load runs only after the main load returned
                        ' without throwing.
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.LoadDBFFileAsPoints(strFullFilePath, Nothing, Nothing, Nothing)
                        End If

                        If _DestMapControl.IsMapScaled Then
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        Else
                            _DestMapControl.ScaleToExtents()
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.ScaleToExtents()
                            End If
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        End If
                        Cursor.Current = Cursors.Default
                    ElseIf e.Node.Checked <> _DestMapControl.IsLayerSetToVisible(strFullFilePath) Then
                        'toggle the layer
                        _DestMapControl.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        _DestMapControl.DrawMap()
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        End If
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.DrawMap()
                        End If
                    End If

                Case ".PFR_LOG"
                    If _DestMapControl.GetLayerInfo(strFullFilePath, LayerName, lLyrInfoSource) = -1 And
                e.Node.Checked Then

                        Cursor.Current = Cursors.WaitCursor
                        Dim appResP As String = ""
                        ' Both maps get the same arguments. appResP starts empty, is passed to the
                        ' main map's call first, and is then passed, as it stands afterwards, to
                        ' the secondary map's call.
                        _DestMapControl.LoadPFRLogFile(strFullFilePath, True, True, appResP)
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.LoadPFRLogFile(strFullFilePath, True, True, appResP)
                        End If

                        'Force the map to draw
                        If _DestMapControl.IsMapScaled Then
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        Else
                            _DestMapControl.ScaleToExtents()
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.ScaleToExtents()
                            End If
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        End If
                        Cursor.Current = Cursors.Default
                    Else
                        ' Unlike the CSV and image branches, this Else toggles on every call that
                        ' does not load, without comparing against IsLayerSetToVisible. The same
                        ' holds for the .GKT_LOG, .GKT_YLD, .BYF and .GKT_DRW branches.
                        _DestMapControl.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        _DestMapControl.DrawMap()
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        End If
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.DrawMap()
                        End If
                    End If

                Case ".GKT_LOG"
                    If _DestMapControl.GetLayerInfo(strFullFilePath, LayerName, lLyrInfoSource) = -1 And
                e.Node.Checked Then

                        ' One AppLogFile object serves both maps. Its FileName is set once, then
                        ' Open and ReadFileToMap are called for the main map and, when there is
                        ' one, again for the secondary map. This branch makes no ScaleToExtents or
                        ' DrawMap call of its own.
                        Dim LogFile As New AppLogFile
                        Cursor.Current = Cursors.WaitCursor
                        LogFile.FileName = strFullFilePath
                        LogFile.Open(_DestMapControl)
                        LogFile.ReadFileToMap(_DestMapControl)
                        If _SecondaryMap IsNot Nothing Then
                            LogFile.Open(_SecondaryMap)
                        End If
                        If _SecondaryMap IsNot Nothing Then
                            LogFile.ReadFileToMap(_SecondaryMap)
                        End If
                        Cursor.Current = Cursors.Default
                    Else
                        _DestMapControl.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        _DestMapControl.DrawMap()
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        End If
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.DrawMap()
                        End If
                    End If

                Case ".GKT_YLD"
                    If _DestMapControl.GetLayerInfo(strFullFilePath, LayerName, lLyrInfoSource) = -1 And
                e.Node.Checked Then

                        Cursor.Current = Cursors.WaitCursor
                        ' Same load and shared finish as the other point loaders, with
                        ' LoadWinMobileYieldLog called on both maps.
                        _DestMapControl.LoadWinMobileYieldLog(strFullFilePath)
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.LoadWinMobileYieldLog(strFullFilePath)
                        End If

                        If _DestMapControl.IsMapScaled Then
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        Else
                            _DestMapControl.ScaleToExtents()
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.ScaleToExtents()
                            End If
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        End If
                        Cursor.Current = Cursors.Default
                    Else
                        _DestMapControl.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        _DestMapControl.DrawMap()
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        End If
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.DrawMap()
                        End If
                    End If

                Case ".BYF", ".GKT_BYF"
                    If _DestMapControl.GetLayerInfo(strFullFilePath, LayerName, lLyrInfoSource) = -1 And
                e.Node.Checked Then

                        Cursor.Current = Cursors.WaitCursor
                        ' .BYF and .GKT_BYF share LoadBinaryYieldSitesFile and the shared finish.
                        _DestMapControl.LoadBinaryYieldSitesFile(strFullFilePath)
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.LoadBinaryYieldSitesFile(strFullFilePath)
                        End If

                        If _DestMapControl.IsMapScaled Then
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        Else
                            _DestMapControl.ScaleToExtents()
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.ScaleToExtents()
                            End If
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        End If
                        Cursor.Current = Cursors.Default
                    Else
                        _DestMapControl.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        _DestMapControl.DrawMap()
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        End If
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.DrawMap()
                        End If
                    End If

                Case ".GKT_DRW"
                    If _DestMapControl.GetLayerInfo(strFullFilePath, LayerName, lLyrInfoSource) = -1 And
                e.Node.Checked Then

                        Cursor.Current = Cursors.WaitCursor
                        ' The file is read into memory once, and the same byte array, together
                        ' with the path, is given to both maps, so the disk is read a single time
                        ' for both loads.
                        Dim bytedrw() As Byte = My.Computer.FileSystem.ReadAllBytes(strFullFilePath)
                        _DestMapControl.LoadDrawingFromByteArray(strFullFilePath, bytedrw)
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.LoadDrawingFromByteArray(strFullFilePath, bytedrw)
                        End If

                        If _DestMapControl.IsMapScaled Then
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        Else
                            _DestMapControl.ScaleToExtents()
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.ScaleToExtents()
                            End If
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        End If
                        Cursor.Current = Cursors.Default
                    Else
                        _DestMapControl.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        _DestMapControl.DrawMap()
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.SetObjectVisible(strFullFilePath, e.Node.Checked)
                        End If
                        If _SecondaryMap IsNot Nothing Then
                            _SecondaryMap.DrawMap()
                        End If
                    End If

            End Select

            ' Reached after every branch that did not exit early, including unknown extensions, so
            ' SelectedItemChanged also fires for folders and Access entries.
            TreeView1.Enabled = True

            ' Listeners get the unpacked file path, not mActiveLayer. They also get the node's
            ' LayerSource as read at the top of the handler, not any Tag value replaced later by
            ' the BMP or TIF branches.
            RaiseEvent SelectedItemChanged(strFullFilePath, lLyrSource)
            ' DestMapControl's ActiveLayer gets the same path the event carried.
            DestMapControl.ActiveLayer = strFullFilePath
            SelItemLaySource = lLyrSource
            ' The AfterSelect handler is called directly with this AfterCheck's sender and event
            ' arguments, so its selection logic runs for the checked node.
            TreeView1_AfterSelect(sender, e)
        End If
    End Sub


End Class
