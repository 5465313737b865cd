' Responds to a check-box change in the data tree. It loads the checked file as a map layer, or
' switches the visibility of a layer that is already loaded, and repeats each action on the
' secondary map when one is set. Folder nodes set the folder context menu and, when their path
' contains GeoTaggedPhotos, show or hide photos; file nodes are dispatched on their upper-cased
' extension. Most file cases ask the main map through GetLayerInfo whether the file is already a
' layer and load it if not. When the map is unscaled they then fit the view with ScaleToExtents
' before DrawMap. Unless Loading or Clearing is set or an early exit is taken, the handler ends by
' re-enabling the tree, raising SelectedItemChanged, recording the active layer and its source,
' and rerunning the AfterSelect handler; Option Compare Text makes the Select Case and = string
' tests ignore case.
Option Compare Text

Imports System.IO
Imports GK_GDAL.GdalConst
Imports OSGeo.GDAL
Imports OSGeo.OSR
Imports System.Data.OleDb

Partial Public Class UcNewDataTree
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The TreeView raises this after a node's Checked value changes, whether the user or code made
    ''' the change. Within this method, the Loading and Clearing flags are the only thing that keeps
    ''' code-driven changes from doing file work. The event arguments are passed on unchanged to
    ''' TreeView1_AfterSelect at the end.
    ''' </summary>
    Private Sub TreeView1_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterCheck
        Dim FileName As String
        Dim ExtWithDot As String
        Dim LayInfo As String = ""
        ' Receives the source kind reported by GetLayerInfo, which is read back after the call;
        ' the .BMP and .TIF cases copy it into the node's Tag after loading.
        Dim LayerSource As Structures.LayerSource
        ' Snapshot of the node's Tag, taken before any case can replace it. The
        ' SelectedItemChanged event and SelItemLaySource at the end therefore carry this pre-load
        ' value, even when .BMP or .TIF rewrote the Tag.
        Dim NodeLaySource As Structures.LayerSource

        ' FullPath joins the node texts from the root with the tree's PathSeparator. For example,
        ' a start path of C:\Farm\ and a node path of Field1\yield.csv give
        ' C:\Farm\Field1\yield.csv; the same join is repeated into FileName below.
        mActiveLayer = _TreeStartPath & e.Node.FullPath

        ' The Tag is expected to hold a Structures.LayerSource value. Here it only decides whether
        ' the node is treated as a folder; the file handling below goes by extension alone.
        NodeLaySource = CType(e.Node.Tag, Structures.LayerSource)

        If NodeLaySource = Structures.LayerSource.Directory Then
            ' A folder path gets a trailing backslash, so _SelItemPath for a folder ends in \,
            ' while for a file, taken from GetDirectoryName, it does not.
            If mActiveLayer.EndsWith("\") = False Then
                mActiveLayer = mActiveLayer & "\"
            End If
            ' This is assigned on every folder check change, including while Loading or Clearing
            ' is set, because it runs before those flags are tested.
            TreeView1.ContextMenuStrip = Me.ContextMenuStripFolder

            _SelItemPath = mActiveLayer

            ' String.Contains is an ordinal, case-sensitive test that Option Compare Text does not
            ' affect, so a folder named geotaggedphotos is not matched. The tree is disabled while
            ' photos are shown or hidden, so no further check changes can come from it during the
            ' call.
            If mActiveLayer.Contains("GeoTaggedPhotos") Then
                TreeView1.Enabled = False
                If e.Node.Checked = True Then
                    ShowGeoTagPhotos(mActiveLayer)
                Else
                    HideGeoTagPhotos(mActiveLayer)
                End If
                TreeView1.Enabled = True
            End If
        Else
            ' For a file node the selected path is its containing folder. For example,
            ' C:\Farm\Field1\yield.csv gives C:\Farm\Field1, with no trailing backslash.
            _SelItemPath = System.IO.Path.GetDirectoryName(mActiveLayer)
        End If

        ' While the tree is being filled or cleared, a check change stops after the path
        ' bookkeeping above: nothing is loaded, shown or hidden, and no SelectedItemChanged is
        ' raised.
        If Me.Loading = False Then
            If Me.Clearing = False Then
                ' The tree stays disabled for the whole load. The normal path re-enables it after
                ' End Select, and each early Exit Sub below sets Enabled back to True first.
                TreeView1.Enabled = False
                ' This is the same join as mActiveLayer but without the folder backslash, so a
                ' folder's FileName has no trailing \ and GetExtension sees its last name.
                FileName = _TreeStartPath & e.Node.FullPath
                ' GetExtension keeps the dot and returns an empty string when there is none;
                ' field.gkt_log gives .gkt_log, which is upper-cased to .GKT_LOG. A name that
                ' matches no Case, such as a folder with no dot in its name, skips straight to the
                ' closing steps.
                ExtWithDot = IO.Path.GetExtension(FileName)
                Select Case ExtWithDot.ToUpper
                    Case ".CSV"
                        ' A -1 result is taken to mean the file is not yet a layer on the main
                        ' map. Like .JP2, .JPG, .BMP, .GRD, .ASC, .TIF, .SHP, .MIF/.TAB and .DBF,
                        ' the .CSV case loads on that result whatever the node's Checked state.
                        ' The other cases also require the node to be checked.
                        If _DestMapControl.GetLayerInfo(FileName, LayInfo, LayerSource) = -1 Then
                            Cursor.Current = Cursors.WaitCursor
                            Dim intCol As Integer
                            ' Only the first line is read here, to choose between the fixed
                            ' 12-column layout and the header-driven path; the reader is closed at
                            ' once and reopened below if the header path is taken.
                            Dim inFile As StreamReader = New FileInfo(FileName).OpenText()
                            Dim firstLine As String = inFile.ReadLine()
                            inFile.Close()
                            ' An empty file leaves firstLine as Nothing. The handler then restores
                            ' the tree and cursor and leaves without loading anything or raising
                            ' SelectedItemChanged.
                            If firstLine Is Nothing Then
                                TreeView1.Enabled = True
                                Cursor.Current = Cursors.Default
                                Exit Sub
                            End If
                            ' Split cuts at every comma, including one inside quotes, so the field
                            ' count is the raw comma count plus one; 11 commas give 12 fields.
                            Dim firstRow As String() = firstLine.Split(New Char() {","c})

                            Dim varLat As Double
                            Dim varLon As Double
                            ' The first two fields are read as longitude then latitude, and
                            ' IsNumeric follows the current culture. A header row or a one-field
                            ' line gets 1000 for both, a value beyond any degree range for either
                            ' axis.
                            If firstRow.Length > 1 AndAlso IsNumeric(firstRow(0)) AndAlso IsNumeric(firstRow(1)) Then
                                varLon = CDbl(firstRow(0))
                                varLat = CDbl(firstRow(1))
                            Else
                                varLon = 1000
                                varLat = 1000
                            End If

                            ' The fixed layout is chosen only when the first row passes IsLatLon
                            ' and has exactly 12 fields; And evaluates both sides. Any other first
                            ' line, such as a row of column names, goes to the inference path
                            ' below.
                            If RalbeFen.CommonFunctions.IsLatLon(varLat, varLon) And firstRow.Count = 12 Then
                                ' Names, types and precisions are parallel arrays in which index i
                                ' describes field i. All three must stay 12 long and in the same
                                ' order as the file's columns.
                                Dim entries() As String = {"Lon", "Lat", "Yield", "Moist", "Swath", "TraveledIn", "Flow", "Interval", "AGLFlag", "Pass", "GPSTime", "RmCode"}
                                Dim types() As System.Type = {System.Type.GetType("System.Double"), System.Type.GetType("System.Double"), System.Type.GetType("System.Single"), System.Type.GetType("System.Single"), System.Type.GetType("System.Int32"), System.Type.GetType("System.Single"), System.Type.GetType("System.Single"), System.Type.GetType("System.Int32"), System.Type.GetType("System.Int32"), System.Type.GetType("System.String"), System.Type.GetType("System.Int32"), System.Type.GetType("System.String")}
                                ' These are digits kept per column, by the same index as entries:
                                ' 8 for Lon and Lat and 0 for the integer columns.
                                Dim precisions() As Integer = {8, 8, 2, 1, 0, 0, 1, 0, 0, 0, 0, 11}
                                Try
                                    ' Columns 0, 1 and 2 (Lon, Lat, Yield) are passed as the X, Y
                                    ' and value columns. These are the same argument positions
                                    ' that the header-driven loads fill with colX, colY and colZ.
                                    _DestMapControl.LoadCSVFileAsPoints(FileName, entries, types, precisions, 0, 1, 2, False)
                                Catch excep As Exception
                                    ' A failure on the main map is reported to the user. The
                                    ' tree is re-enabled and the progress display closed before
                                    ' leaving, and no SelectedItemChanged is raised.
                                    MessageBox.Show(excep.Message)
                                    Cursor.Current = Cursors.Default
                                    TreeView1.Enabled = True
                                    _DestMapControl.CloseProgressCall()
                                    Exit Sub
                                End Try
                                If _SecondaryMap IsNot Nothing Then
                                    ' Reached only after the main map loaded without an exception.
                                    ' The secondary map gets the same arrays, and its call is
                                    ' outside the Try.
                                    _SecondaryMap.LoadCSVFileAsPoints(FileName, entries, types, precisions, 0, 1, 2, False)
                                End If
                            Else
                                ' Header-driven path: the first line is taken as column names, and
                                ' each column's type and decimal places are inferred by reading
                                ' every remaining line.
                                Dim csvSetup As New DialogCSVSetup
                                Dim tempString As String()
                                Dim types() As System.Type
                                Dim precisions() As Integer

                                ' The file is reopened from the start, so its first ReadLine
                                ' returns the header again; the earlier read showed that this line
                                ' is not Nothing.
                                inFile = New FileInfo(FileName).OpenText()
                                tempString = inFile.ReadLine().Split(New Char() {","c})
                                ' ReDim to the header's upper bound gives one slot per header
                                ' field; 5 names give indexes 0 to 4. Types start as Nothing and
                                ' precisions at 0, and a column that no data row reaches keeps
                                ' those values.
                                ReDim types(tempString.GetUpperBound(0))
                                ReDim precisions(tempString.GetUpperBound(0))

                                intCol = 0
                                ' Every data row is scanned, and a column's inferred type can
                                ' change row by row, with the last change winning. A column
                                ' holding 12, 3.5, abc and 7.25 goes Int32, then Double with
                                ' precision 1, then String with 0, then Double with precision 2.
                                While inFile.EndOfStream = False

                                    Dim columnString As String()
                                    ' A failing read leaves columnString as Nothing, so that row
                                    ' is skipped and the scan continues.
                                    Try
                                        columnString = inFile.ReadLine().Split(New Char() {","c})
                                    Catch excep As Exception
                                        columnString = Nothing
                                    End Try
                                    ' The column index restarts at 0 for every row.
                                    intCol = 0
                                    If columnString IsNot Nothing Then
                                        For Each columnEntry In columnString
                                            ' Cells past the header's last column are ignored, and
                                            ' a row shorter than the header leaves its missing
                                            ' columns as they were.
                                            If intCol > types.GetUpperBound(0) Then Exit For
                                            ' IsNumeric is False for an empty cell, so a blank
                                            ' value turns the column to String just as text does.
                                            If IsNumeric(columnEntry) Then
                                                ' A numeric cell containing a point turns the column
                                                ' to Double, even when an earlier cell had set it to
                                                ' String.
                                                If columnEntry.Contains(".") Then
                                                    types(intCol) = System.Type.GetType("System.Double")

                                                    Dim tempArray As String()
                                                    tempArray = columnEntry.Split(New Char() {"."c})
                                                    ' Precision is the largest digit count after the
                                                    ' point in the column, so "45.125" gives 3. Only a
                                                    ' "." marks a value as Double.
                                                    If tempArray(1).Length > precisions(intCol) Then
                                                        precisions(intCol) = tempArray(1).Length
                                                    End If
                                                Else
                                                    ' Each type has a single Type object, so Is compares
                                                    ' them reliably. A whole number in a column already
                                                    ' typed Double leaves it Double, so 2.5 followed by
                                                    ' 7 stays Double with precision 1.
                                                    If types(intCol) Is System.Type.GetType("System.Double") Then
                                                        Dim tempArray As String()
                                                        tempArray = columnEntry.Split(New Char() {"."c})
                                                        If tempArray.Length > 1 Then
                                                            If tempArray(1).Length > precisions(intCol) Then
                                                                precisions(intCol) = tempArray(1).Length
                                                            End If
                                                        End If
                                                    ElseIf types(intCol) IsNot System.Type.GetType("System.String") Then
                                                        ' A whole number makes the column Int32 unless it is
                                                        ' already String or Double. Text seen earlier
                                                        ' therefore outlives later integers, but not later
                                                        ' decimals.
                                                        types(intCol) = System.Type.GetType("System.Int32")
                                                        precisions(intCol) = 0
                                                    End If
                                                End If
                                            Else
                                                ' Any non-numeric cell forces String and resets the
                                                ' precision to 0, whatever came before.
                                                types(intCol) = System.Type.GetType("System.String")
                                                precisions(intCol) = 0
                                            End If
                                            intCol = intCol + 1
                                        Next
                                    End If
                                End While

                                inFile.Close()

                                ' The sidecar file has the same base name with a .GKT_VAF
                                ' extension; C:\Farm\yield.csv gives C:\Farm\yield.GKT_VAF. It
                                ' holds the X, Y and thematic column choices, and when it exists
                                ' the setup dialog is skipped.
                                Dim vafFile As New FileInfo(Path.ChangeExtension(FileName, ".GKT_VAF"))
                                If vafFile.Exists = True Then
                                    Dim tempAtt As New DrawingAttributes
                                    tempAtt.GetFromFile(vafFile.FullName)

                                    Dim colX, colY, colZ As Integer
                                    ' Array.IndexOf matches the stored names against the header
                                    ' exactly, case included, because Option Compare Text does not
                                    ' reach it. A name no longer in the header yields -1, which is
                                    ' passed on as the column index.
                                    colX = Array.IndexOf(tempString, tempAtt.XCoordField)
                                    colY = Array.IndexOf(tempString, tempAtt.YCoordField)
                                    colZ = Array.IndexOf(tempString, tempAtt.ThematicColumn)

                                    Dim units = tempAtt.LayerUnits

                                    ' The inferred header, types and precisions go to both maps.
                                    ' The last argument is True here, as in the dialog path,
                                    ' whereas the fixed layout passes False.
                                    _DestMapControl.LoadCSVFileAsPoints(FileName, tempString, types, precisions, colX, colY, colZ, True)
                                    If _SecondaryMap IsNot Nothing Then
                                        _SecondaryMap.LoadCSVFileAsPoints(FileName, tempString, types, precisions, colX, colY, colZ, True)
                                    End If
                                Else
                                    csvSetup.SetupInput(tempString, types, precisions)
                                    ' On Cancel nothing is loaded and no VAF file is written. The
                                    ' code still goes on to scale or redraw, and later raises
                                    ' SelectedItemChanged.
                                    If csvSetup.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                        Dim colX, colY, colZ As Integer

                                        ' The dialog's chosen names are mapped back to header
                                        ' positions in the same way, so a name not found in the
                                        ' header gives -1.
                                        colX = Array.IndexOf(tempString, csvSetup.XColumn)
                                        colY = Array.IndexOf(tempString, csvSetup.YColumn)
                                        colZ = Array.IndexOf(tempString, csvSetup.ZColumn)

                                        ' The units come from the dialog's combo box text, and in
                                        ' this path they are only stored in the VAF file.
                                        Dim units = csvSetup.cboUnits.Text

                                        Dim tempAtt As New DrawingAttributes
                                        tempAtt.XCoordField = csvSetup.XColumn
                                        tempAtt.YCoordField = csvSetup.YColumn
                                        tempAtt.ThematicColumn = csvSetup.ZColumn
                                        tempAtt.LayerUnits = units
                                        ' The choices are saved before loading, so the next check
                                        ' of this CSV takes the VAF path and skips the dialog,
                                        ' even if this load then throws.
                                        tempAtt.WriteToFile(vafFile.FullName)

                                        _DestMapControl.LoadCSVFileAsPoints(FileName, tempString, types, precisions, colX, colY, colZ, True)
                                        If _SecondaryMap IsNot Nothing Then
                                            _SecondaryMap.LoadCSVFileAsPoints(FileName, tempString, types, precisions, colX, colY, colZ, True)
                                        End If
                                    End If
                                End If
                            End If

                            ' Shared finish for the CSV loads: a map that is already scaled is
                            ' just redrawn, otherwise the main map is first fitted to its extents.
                            ' The secondary map is rescaled only when the main map was unscaled,
                            ' without checking its own IsMapScaled; most cases below repeat this
                            ' pattern.
                            If _DestMapControl.IsMapScaled = True Then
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
                            ' The file is already a layer, so a check change only toggles
                            ' visibility, and only when the new state differs from the main map's
                            ' current setting. The secondary map is given the same value without
                            ' any check of its own state.
                            If e.Node.Checked <> _DestMapControl.IsLayerSetToVisible(FileName) Then
                                _DestMapControl.SetObjectVisible(FileName, e.Node.Checked)
                                _DestMapControl.DrawMap()
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.SetObjectVisible(FileName, e.Node.Checked)
                                End If
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.DrawMap()
                                End If
                            End If
                        End If
                    Case ".ARX"
                        ' Loads only when the node is checked. An unchecked node whose file is not
                        ' yet on the map falls into the Else branch below.
                        If _DestMapControl.GetLayerInfo(FileName, LayInfo, LayerSource) = -1 And e.Node.Checked = True Then
                            Cursor.Current = Cursors.WaitCursor
                            ' Load_ARX is called for the main map and, when present, the
                            ' secondary map.
                            _DestMapControl.Load_ARX(FileName)
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.Load_ARX(FileName)
                            End If
                            If _DestMapControl.IsMapScaled = True Then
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
                            ' Here visibility is set and both maps are redrawn on every check
                            ' change, with no comparison to IsLayerSetToVisible as in the .CSV
                            ' case.
                            _DestMapControl.SetObjectVisible(FileName, e.Node.Checked)
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.SetObjectVisible(FileName, e.Node.Checked)
                            End If
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        End If
                    Case ".RCD", ".EVP", ".JOB"
                        If _DestMapControl.GetLayerInfo(FileName, LayInfo, LayerSource) = -1 And e.Node.Checked = True Then
                            Cursor.Current = Cursors.WaitCursor
                            ' .JOB files use the job-file loader, while .RCD and .EVP share the
                            ' RCD loader.
                            If ExtWithDot.ToUpper = ".JOB" Then
                                _DestMapControl.Load_SATLOC_JOBFILE(FileName)
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.Load_SATLOC_JOBFILE(FileName)
                                End If
                            Else
                                _DestMapControl.Load_MidTech_RCDFile(FileName)
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.Load_MidTech_RCDFile(FileName)
                                End If
                            End If

                            If _DestMapControl.IsMapScaled = True Then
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
                            If e.Node.Checked <> _DestMapControl.IsLayerSetToVisible(FileName) Then
                                _DestMapControl.SetObjectVisible(FileName, e.Node.Checked)
                                _DestMapControl.DrawMap()
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.SetObjectVisible(FileName, e.Node.Checked)
                                End If
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.DrawMap()
                                End If
                            End If
                        End If
                    Case ".SID"
                        If _DestMapControl.GetLayerInfo(FileName, LayInfo, LayerSource) = -1 And e.Node.Checked = True Then
                            Try
                                ' Only the main map's load is guarded; when it fails, the
                                ' secondary map is left untouched.
                                _DestMapControl.LoadSIDFile(FileName)
                            Catch excep As Exception
                                ' Unlike the DBF path, a failed SID load is reported to
                                ' the user.
                                MessageBox.Show(excep.Message)
                                TreeView1.Enabled = True
                                _DestMapControl.CloseProgressCall()
                                Exit Sub
                            End Try
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.LoadSIDFile(FileName)
                            End If
                            ' No wait cursor is shown for .SID. After loading, the view is fitted
                            ' and drawn here only when the main map has not been scaled yet.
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
                        Else
                            If _DestMapControl.IsLayerSetToVisible(FileName) <> e.Node.Checked Then
                                _DestMapControl.SetObjectVisible(FileName, e.Node.Checked)
                                _DestMapControl.DrawMap()
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.SetObjectVisible(FileName, e.Node.Checked)
                                End If
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.DrawMap()
                                End If
                            End If
                        End If
                    Case ".JP2"
                        If _DestMapControl.GetLayerInfo(FileName, LayInfo, LayerSource) = -1 Then
                            ' This is called on the main map only, before the load; the secondary
                            ' map gets no such call.
                            _DestMapControl.SetMapScalingChangedToTrue()
                            _DestMapControl.LoadJP2File(FileName)
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.LoadJP2File(FileName)
                            End If
                            ' As with .SID, there is no wait cursor, and the view is fitted and
                            ' drawn only when the main map is unscaled.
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
                        Else
                            If e.Node.Checked <> _DestMapControl.IsLayerSetToVisible(FileName) Then
                                _DestMapControl.SetObjectVisible(FileName, e.Node.Checked)
                                _DestMapControl.DrawMap()
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.SetObjectVisible(FileName, e.Node.Checked)
                                End If
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.DrawMap()
                                End If
                            End If
                        End If
                    Case ".JPG"
                        If _DestMapControl.GetLayerInfo(FileName, LayInfo, LayerSource) = -1 Then
                            Cursor.Current = Cursors.WaitCursor
                            _DestMapControl.LoadGeoJPEG(FileName)
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.LoadGeoJPEG(FileName)
                            End If
                            If _DestMapControl.IsMapScaled = True Then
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
                            If e.Node.Checked <> _DestMapControl.IsLayerSetToVisible(FileName) Then
                                _DestMapControl.SetObjectVisible(FileName, e.Node.Checked)
                                _DestMapControl.DrawMap()
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.SetObjectVisible(FileName, e.Node.Checked)
                                End If
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.DrawMap()
                                End If
                            End If
                        End If
                    Case ".BMP"
                        If _DestMapControl.GetLayerInfo(FileName, LayInfo, LayerSource) = -1 Then
                            Cursor.Current = Cursors.WaitCursor
                            _DestMapControl.LoadGeoBMP(FileName)
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.LoadGeoBMP(FileName)
                            End If
                            ' GetLayerInfo is asked again to confirm that the main map now holds
                            ' the layer; only then is the node's Tag replaced by the reported
                            ' LayerSource and the map drawn. If the load left no layer, the tree
                            ' is re-enabled and the handler leaves without raising
                            ' SelectedItemChanged.
                            If _DestMapControl.GetLayerInfo(FileName, LayInfo, LayerSource) <> -1 Then
                                e.Node.Tag = LayerSource
                                If _DestMapControl.IsMapScaled = True Then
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

                        Else
                            If e.Node.Checked <> _DestMapControl.IsLayerSetToVisible(FileName) Then
                                _DestMapControl.SetObjectVisible(FileName, e.Node.Checked)
                                _DestMapControl.DrawMap()
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.SetObjectVisible(FileName, e.Node.Checked)
                                End If
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.DrawMap()
                                End If
                            End If
                        End If
                    Case ".GRD"
                        If _DestMapControl.GetLayerInfo(FileName, LayInfo, LayerSource) = -1 Then
                            ' Only the main map's Boolean result decides whether drawing happens;
                            ' the secondary map's result is not checked. The wait cursor covers
                            ' the scaling and drawing, not the load.
                            Dim returnTemp As Boolean = _DestMapControl.LoadSurferGrid(FileName)
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.LoadSurferGrid(FileName)
                            End If
                            If returnTemp = True Then
                                Cursor.Current = Cursors.WaitCursor
                                If _DestMapControl.IsMapScaled = True Then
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
                        Else
                            If e.Node.Checked <> _DestMapControl.IsLayerSetToVisible(FileName) Then
                                _DestMapControl.SetObjectVisible(FileName, e.Node.Checked)
                                _DestMapControl.DrawMap()
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.SetObjectVisible(FileName, e.Node.Checked)
                                End If
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.DrawMap()
                                End If
                            End If
                        End If
                    Case ".ASC"
                        If _DestMapControl.GetLayerInfo(FileName, LayInfo, LayerSource) = -1 Then
                            ' Same flow as .GRD with the ASCII grid loader: nothing is drawn when
                            ' the main map reports failure.
                            Dim returnTemp As Boolean = _DestMapControl.LoadESRI_ASCIIGrid(FileName)
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.LoadESRI_ASCIIGrid(FileName)
                            End If
                            If returnTemp = True Then
                                Cursor.Current = Cursors.WaitCursor
                                If _DestMapControl.IsMapScaled = True Then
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
                        Else
                            If e.Node.Checked <> _DestMapControl.IsLayerSetToVisible(FileName) Then
                                _DestMapControl.SetObjectVisible(FileName, e.Node.Checked)
                                _DestMapControl.DrawMap()
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.SetObjectVisible(FileName, e.Node.Checked)
                                End If
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.DrawMap()
                                End If
                            End If
                        End If
                    Case ".TIF"
                        If _DestMapControl.GetLayerInfo(FileName, LayInfo, LayerSource) = -1 Then
                            Cursor.Current = Cursors.WaitCursor
                            Dim strTFWName As String = Path.ChangeExtension(FileName, ".TFW")
                            _DestMapControl.LoadGeoTIF(FileName)
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.LoadGeoTIF(FileName)
                            End If
                            ' The default cursor is restored before the query and drawing, so only
                            ' the load itself shows the wait cursor.
                            Cursor.Current = Cursors.Default
                            ' The return value is ignored here, so unlike .BMP the node's Tag is
                            ' replaced by whatever LayerSource holds after the call.
                            _DestMapControl.GetLayerInfo(FileName, LayInfo, LayerSource)
                            e.Node.Tag = LayerSource
                            If _DestMapControl.IsMapScaled = True Then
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

                        Else
                            If e.Node.Checked <> _DestMapControl.IsLayerSetToVisible(FileName) Then
                                _DestMapControl.SetObjectVisible(FileName, e.Node.Checked)
                                _DestMapControl.DrawMap()
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.SetObjectVisible(FileName, e.Node.Checked)
                                End If
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.DrawMap()
                                End If
                            End If
                        End If
                    Case ".SHP"
                        If _DestMapControl.GetLayerInfo(FileName, LayInfo, LayerSource) = -1 Then
                            Cursor.Current = Cursors.WaitCursor
                            _DestMapControl.LoadSHP(FileName)
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.LoadSHP(FileName)
                            End If
                            If _DestMapControl.IsMapScaled = True Then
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
                            If e.Node.Checked <> _DestMapControl.IsLayerSetToVisible(FileName) Then
                                _DestMapControl.SetObjectVisible(FileName, e.Node.Checked)
                                _DestMapControl.DrawMap()
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.SetObjectVisible(FileName, e.Node.Checked)
                                End If
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.DrawMap()
                                End If
                            End If
                        End If
                    Case ".MIF", ".TAB"
                        If _DestMapControl.GetLayerInfo(FileName, LayInfo, LayerSource) = -1 Then
                            Cursor.Current = Cursors.WaitCursor
                            ' .MIF and .TAB both go through the same loader for both maps.
                            _DestMapControl.LoadMapInfoFile(FileName)
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.LoadMapInfoFile(FileName)
                            End If
                            If _DestMapControl.IsMapScaled = True Then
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
                            If e.Node.Checked <> _DestMapControl.IsLayerSetToVisible(FileName) Then
                                _DestMapControl.SetObjectVisible(FileName, e.Node.Checked)
                                _DestMapControl.DrawMap()
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.SetObjectVisible(FileName, e.Node.Checked)
                                End If
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.DrawMap()
                                End If
                            End If
                        End If
                    Case ".DBF"
                        If _DestMapControl.GetLayerInfo(FileName, LayInfo, LayerSource) = -1 Then
                            Cursor.Current = Cursors.WaitCursor
                            Try
                                ' Called with Nothing for the last three arguments; no dialog or
                                ' sidecar file is consulted, as it is for .CSV.
                                _DestMapControl.LoadDBFFileAsPoints(FileName, Nothing, Nothing, Nothing)
                            Catch excep As Exception
                                ' A failure re-enables the tree, closes the main map's progress
                                ' display and leaves before the secondary map is touched.
                                TreeView1.Enabled = True
                                _DestMapControl.CloseProgressCall()
                                Exit Sub
                            End Try
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.LoadDBFFileAsPoints(FileName, Nothing, Nothing, Nothing)
                            End If
                            If _DestMapControl.IsMapScaled = True Then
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
                            If e.Node.Checked <> _DestMapControl.IsLayerSetToVisible(FileName) Then
                                _DestMapControl.SetObjectVisible(FileName, e.Node.Checked)
                                _DestMapControl.DrawMap()
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.SetObjectVisible(FileName, e.Node.Checked)
                                End If
                                If _SecondaryMap IsNot Nothing Then
                                    _SecondaryMap.DrawMap()
                                End If
                            End If
                        End If

                    Case ".PFR_LOG"
                        If _DestMapControl.GetLayerInfo(FileName, LayInfo, LayerSource) = -1 And e.Node.Checked = True Then
                            Cursor.Current = Cursors.WaitCursor
                            Dim nmeaString As String = ""
                            ' The two True flags and nmeaString go to both maps, and the same
                            ' variable is handed to the secondary call after the main call has
                            ' run.
                            _DestMapControl.LoadPFRLogFile(FileName, True, True, nmeaString)
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.LoadPFRLogFile(FileName, True, True, nmeaString)
                            End If
                            If _DestMapControl.IsMapScaled = True Then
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
                            ' For a log that is already loaded, or an unchecked node, visibility
                            ' is set and both maps are redrawn with no comparison to the current
                            ' setting.
                            _DestMapControl.SetObjectVisible(FileName, e.Node.Checked)
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.SetObjectVisible(FileName, e.Node.Checked)
                            End If
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        End If
                    Case ".GKT_LOG"
                        If _DestMapControl.GetLayerInfo(FileName, LayInfo, LayerSource) = -1 And e.Node.Checked = True Then
                            ' One AppLogFile serves both maps. It is opened against a map and then
                            ' read into that same map, first the main map and then the secondary.
                            ' This case calls neither ScaleToExtents nor DrawMap itself.
                            Dim atFile As New AppLogFile
                            Cursor.Current = Cursors.WaitCursor
                            atFile.FileName = FileName
                            atFile.Open(_DestMapControl)
                            atFile.ReadFileToMap(_DestMapControl)
                            If _SecondaryMap IsNot Nothing Then
                                atFile.Open(_SecondaryMap)
                            End If
                            If _SecondaryMap IsNot Nothing Then
                                atFile.ReadFileToMap(_SecondaryMap)
                            End If
                            Cursor.Current = Cursors.Default
                        Else
                            _DestMapControl.SetObjectVisible(FileName, e.Node.Checked)
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.SetObjectVisible(FileName, e.Node.Checked)
                            End If
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        End If
                    Case ".GKT_YLD"
                        If _DestMapControl.GetLayerInfo(FileName, LayInfo, LayerSource) = -1 And e.Node.Checked = True Then
                            Cursor.Current = Cursors.WaitCursor
                            _DestMapControl.LoadWinMobileYieldLog(FileName)
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.LoadWinMobileYieldLog(FileName)
                            End If
                            If _DestMapControl.IsMapScaled = True Then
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
                            _DestMapControl.SetObjectVisible(FileName, e.Node.Checked)
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.SetObjectVisible(FileName, e.Node.Checked)
                            End If
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        End If
                    Case ".BYF", ".GKT_BYF"
                        ' .BYF and .GKT_BYF share the binary yield-site loader and, like the other
                        ' log formats, load only for a checked node.
                        If _DestMapControl.GetLayerInfo(FileName, LayInfo, LayerSource) = -1 And e.Node.Checked = True Then
                            Cursor.Current = Cursors.WaitCursor
                            _DestMapControl.LoadBinaryYieldSitesFile(FileName)
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.LoadBinaryYieldSitesFile(FileName)
                            End If
                            If _DestMapControl.IsMapScaled = True Then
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
                            _DestMapControl.SetObjectVisible(FileName, e.Node.Checked)
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.SetObjectVisible(FileName, e.Node.Checked)
                            End If
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        End If
                    Case ".GKT_DRW"
                        If _DestMapControl.GetLayerInfo(FileName, LayInfo, LayerSource) = -1 And e.Node.Checked = True Then
                            Cursor.Current = Cursors.WaitCursor
                            ' The file is read once, and the same byte array is passed to both
                            ' maps, so the secondary load does not read the disk again.
                            Dim fileData() As Byte = My.Computer.FileSystem.ReadAllBytes(FileName)
                            _DestMapControl.LoadDrawingFromByteArray(FileName, fileData)
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.LoadDrawingFromByteArray(FileName, fileData)
                            End If
                            If _DestMapControl.IsMapScaled = True Then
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
                            _DestMapControl.SetObjectVisible(FileName, e.Node.Checked)
                            _DestMapControl.DrawMap()
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.SetObjectVisible(FileName, e.Node.Checked)
                            End If
                            If _SecondaryMap IsNot Nothing Then
                                _SecondaryMap.DrawMap()
                            End If
                        End If
                End Select

                ' Reached by every path that does not exit early, including names that match no
                ' Case and folder nodes.
                TreeView1.Enabled = True
                ' FileName and the Tag value read at the top are raised, so a folder is reported
                ' without its trailing backslash.
                RaiseEvent SelectedItemChanged(FileName, NodeLaySource)
                ' Set through the DestMapControl property rather than the _DestMapControl field
                ' used above.
                DestMapControl.ActiveLayer = FileName
                SelItemLaySource = NodeLaySource
                ' The AfterSelect handler is run directly with these AfterCheck arguments, which
                ' share the TreeViewEventArgs type, so selection handling follows every check
                ' change that reaches here.
                Call TreeView1_AfterSelect(sender, e)
            End If
        End If

    End Sub


End Class
