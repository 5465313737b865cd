' Shows a map layer's attribute table in a grid and keeps the grid's row selection in step with
' the selected objects on the map, using the GKT_IDX column as the link between a row and its
' drawn object. Clicking a column header puts summary statistics for that column in the bottom
' labels. The toolstrip runs a query, a value update or an arithmetic change on the chosen field.
' BoundMap must be set before BoundLayer, because the BoundLayer setter asks the map for the layer
' and its table, fills the field list and binds the grid. _SelectingRowsExternally is raised
' whenever code changes the grid selection, so the SelectionChanged handler does not send that
' change back to the map. Column renames, additions, copies and deletions act only on dBaseIV
' sources and rewrite the .dbf file at once. Option Compare Text makes the string Select Case
' matches below case-insensitive.
Option Compare Text

Public Class frmDBEditQDock
    ''' <summary>
    ''' Kinds of source file. The BoundLayer setter assigns only dBaseIV (from .SHP layers) and
    ''' GKYld (from .GKT_YLD layers).
    ''' </summary>
    Public Enum DataBaseSource
        dBaseIV = 0
        SQLServer = 1
        AccessMDB = 2
        GKYld = 3

    End Enum
    ''' <summary>
    ''' An enum field starts at 0, so this is dBaseIV until a layer is bound. A layer whose
    ''' extension matches neither case keeps the previous value.
    ''' </summary>
    Dim SourceDBType As DataBaseSource
    ''' <summary>
    ''' Map control that owns the layers, their tables and the object selection. The BoundLayer
    ''' setter and most handlers dereference it, so it must be assigned first.
    ''' </summary>
    Dim WithEvents _BoundMap As MapDisplayControl
    ''' <summary>
    ''' File that the column tasks rewrite. For a .SHP layer it is the sibling .dbf, e.g. fields.shp
    ''' gives fields.dbf. For a .GKT_YLD layer it is the layer path itself.
    ''' </summary>
    Dim _BoundFile As String
    ''' <summary>
    ''' Layer path used as the key in every BoundMap call made by this form.
    ''' </summary>
    Dim _BoundLayer As String
    ''' <summary>
    ''' Attribute table shared with the drawing layer, so edits made here change the layer's data
    ''' directly.
    ''' </summary>
    Dim WithEvents dt As DataTable
    ''' <summary>
    ''' Column picked by the last right mouse press, and read by every column menu item. It is used
    ''' as an index into dt.Columns, so it relies on the grid's column order matching the table's. A
    ''' press outside any column stores 0, so the menu then acts on the first column.
    ''' </summary>
    Dim ClickedColNum As Integer
    Dim PrecSelect() As Integer

    Private bDirty As Boolean = False
    ''' <summary>
    ''' Created once and reused on every rebind, so switching layers creates no new Font.
    ''' </summary>
    Private ReadOnly _SmallFont As New Font("Tahoma", 8, FontStyle.Regular)

    ''' <summary>
    ''' Guard flag: while it is True, DataGridView1_SelectionChanged does not send grid selection to
    ''' the map.
    ''' </summary>
    Private _SelectingRowsExternally As Boolean
    Sub New()
        '
        'Initialize GUI
        '
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Must be set before BoundLayer, whose setter calls GetAccessToDrawing and
    ''' GetAccessToLayerDataTable on this map.
    ''' </summary>
    Public Property BoundMap() As MapDisplayControl
        Get
            Return _BoundMap
        End Get
        Set(ByVal value As MapDisplayControl)
            _BoundMap = value
        End Set
    End Property
    ''' <summary>
    ''' Binding a layer clears the field list, raises the guard, takes the layer's table, picks the
    ''' source type and file from the extension, binds the grid, fills the field list and resets the
    ''' operation combo. The guard is lowered only when a table was found.
    ''' </summary>
    Public Property BoundLayer() As String
        Get
            Return _BoundLayer
        End Get
        Set(ByVal Layerpath As String)
            ' Cleared before the refill below, so switching layers does not pile up field names.
            tsbCmbFields.Items.Clear()
            _BoundLayer = Layerpath
            ' Rebinding the grid raises SelectionChanged. With the guard up, that change is not
            ' pushed back to the map.
            _SelectingRowsExternally = True
            'the datatable found here is just a 
            'link to the datatable in the drawinglayer
            'so changing items here must be followed
            'by setting dirty flag
            Dim TheLayer As GK_DrawingLayer = _BoundMap.GetAccessToDrawing(_BoundLayer)
            ' If the map has no such layer, dt keeps whatever table it held before.
            If Not TheLayer Is Nothing Then
                dt = TheLayer.LayerDataTable
            End If
            ' The extension is upper-cased before the match. For example, plots.shp becomes .SHP,
            ' which gives dBaseIV and the file plots.dbf.
            Select Case IO.Path.GetExtension(_BoundLayer).ToUpper()
                Case ".GKT_YLD"
                    SourceDBType = DataBaseSource.GKYld
                    _BoundFile = IO.Path.ChangeExtension(_BoundLayer, ".GKT_YLD")

                Case ".SHP"
                    SourceDBType = DataBaseSource.dBaseIV
                    _BoundFile = IO.Path.ChangeExtension(_BoundLayer, ".dbf")

            End Select

            Dim SmallFont As Font = _SmallFont


            If Not dt Is Nothing Then
                'Set this form to hold the datatable as 
                'which form is active, could cause a crash
                'of the database is closed
                With Me.DataGridView1
                    Me.DataGridView1.Text = dt.TableName
                    ' Row count is shown through implicit conversion of the integer to text.
                    lblRecCount.Text = dt.Rows.Count


                    ' Rows cannot be added or removed in the grid itself. Removal goes through
                    ' tsbDelete, which deletes the map objects.
                    .AllowUserToAddRows = False
                    .AllowUserToDeleteRows = False

                    .DataSource = dt
                    .MultiSelect = True
                    .Font = SmallFont
                    ' An 18 pixel row height suits the 8 point font set just above.
                    .RowTemplate.Height = 18

                End With

                'Use this form to hold the datatable
                dt = BoundMap.GetAccessToLayerDataTable(_BoundLayer)
                Dim tCol As DataColumn
                For Each tCol In dt.Columns
                    tsbCmbFields.Items.Add(tCol.ColumnName)
                Next
                ' Setting index 0 raises tscboOperation_SelectedIndexChanged when the index
                ' actually changes, and that handler fills the operator list.
                tscboOperation.SelectedIndex = 0
                ' Lets queued events, such as selection changes from the rebind, run while the
                ' guard is still up.
                Application.DoEvents()
                _SelectingRowsExternally = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' Lets other code raise or lower the guard, so that selection changes it makes in the grid are
    ''' not echoed to the map.
    ''' </summary>
    Public Property SelectingRowsExternally() As Boolean
        Get
            Return _SelectingRowsExternally
        End Get
        Set(ByVal BoundLayer As Boolean)
            _SelectingRowsExternally = BoundLayer
        End Set
    End Property
#Region "Handlers"

    'User Clicks on Column Heading
    Private Sub DataGridView1_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.ColumnHeaderMouseClick

        ' The grid column's name doubles as the lookup key into dt. If no table column has that
        ' name, CalcStatsOnColumn does nothing.
        Me.lblColumnID.Text = Me.DataGridView1.Columns(e.ColumnIndex).Name

        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        CalcStatsOnColumn(Me.lblColumnID.Text)

        ' Re-applies the map's current selection to the grid after the header click. When the map
        ' has no selection, the grid is left as it is.
        Dim SelObj As List(Of Integer) = _BoundMap.GetSelectedObjectIdsInLayer(_BoundLayer)
        If SelObj.Count > 0 Then
            SetSelectedRows(SelObj)
        End If

        Windows.Forms.Cursor.Current = Cursors.Default

    End Sub
    'Sub used to take a column name, read from the user clicking
    'on a column head and computing statistics on that column
    Private Sub CalcStatsOnColumn(ByVal ColumnName As String)
        ' Picks one of three weighting modes. GKT_AREA takes priority over GKT_Length, and a table
        ' with neither uses the plain mode. Only Int32, Single and Double columns get numbers; any
        ' other type, including Decimal or Int16, blanks every label. Each row is converted with
        ' CDbl, so a DBNull in the column (or in GKT_AREA) raises an exception.
        If Not dt Is Nothing Then
            Dim ThisColumn As DataColumn = dt.Columns(ColumnName)
            If Not ThisColumn Is Nothing Then
                'get the data type for the selected column
                Dim ThisType As String = ThisColumn.DataType.ToString

                lblRecCount.Text = dt.Rows.Count
                'check for GIS data (like clicking on a yield column and want to 
                'get the calcs based on the polygon areas)
                Dim ClickedOnArea As Boolean = False
                Dim clickedOnLength As Boolean = False
                If dt.Columns.Contains("GKT_Length") Then clickedOnLength = True
                If dt.Columns.Contains("GKT_AREA") Then ClickedOnArea = True
                ' When a table has both GKT_AREA and GKT_Length, this area branch is the one that
                ' runs.
                If ClickedOnArea Then
                    Dim pStats As New Stats
                    pStats.IgnoreZeros = False

                    Select Case ThisType
                        ' The type is matched by its full name as text, compared
                        ' case-insensitively under Option Compare Text.
                        Case "System.Int32", "System.Single", "System.Double"
                            Windows.Forms.Cursor.Current = Cursors.WaitCursor
                            For Each rw As DataRow In dt.Rows
                                Dim Area As Double = CDbl(rw.Item("GKT_AREA"))
                                Dim val As Double = CDbl(rw.Item(ColumnName))
                                ' Each value is added to Stats with its row's area as the weight,
                                ' so WeightedAverage and Area reflect polygon sizes.
                                pStats.AddValue(val, Area)
                            Next
                            Windows.Forms.Cursor.Current = Cursors.Default

                            ' Math.Round to 2 places uses the default to-even midpoint rule, and
                            ' the result reaches the label through implicit conversion to text.
                            lblSum.Text = Math.Round(pStats.Sum(), 2)
                            lblMin.Text = Math.Round(pStats.MinimumValue, 2)
                            lblAverage.Text = Math.Round(pStats.Mean(), 2)
                            lblMax.Text = Math.Round(pStats.MaximumValue, 2)
                            lblWgtAvg.Text = Math.Round(pStats.WeightedAverage(), 2)
                            lblGISStat.Text = "Total Area:"
                            ' Only the area mode fills the GIS total; the other modes clear it.
                            lblGISTot.Text = Math.Round(pStats.Area, 2)

                        Case Else
                            'Blank out all values displayed on the bottom,
                            'they are not appropriate for this type of column
                            lblSum.Text = ""
                            lblMin.Text = ""
                            lblAverage.Text = ""
                            lblMax.Text = ""
                            lblWgtAvg.Text = ""
                            lblGISStat.Text = ""
                            lblGISTot.Text = ""


                    End Select
                ElseIf clickedOnLength Then
                    ' Length tables add every value with weight 1, the same as the plain mode.
                    ' They differ only in showing WeightedAverage rather than Mean in lblWgtAvg.
                    Dim pStats As New Stats
                    pStats.IgnoreZeros = False
                    Select Case ThisType
                        Case "System.Int32", "System.Single", "System.Double"
                            Windows.Forms.Cursor.Current = Cursors.WaitCursor
                            For Each rw As DataRow In dt.Rows
                                Dim val As Double = CDbl(rw.Item(ColumnName))
                                pStats.AddValue(val, 1)
                            Next
                            Windows.Forms.Cursor.Current = Cursors.Default

                            lblSum.Text = Math.Round(pStats.Sum(), 2)
                            lblMin.Text = Math.Round(pStats.MinimumValue, 2)
                            lblAverage.Text = Math.Round(pStats.Mean(), 2)
                            lblMax.Text = Math.Round(pStats.MaximumValue, 2)
                            lblWgtAvg.Text = Math.Round(pStats.WeightedAverage(), 2)
                            lblGISStat.Text = ""
                            lblGISTot.Text = ""

                        Case Else
                            'Blank out all values displayed on the bottom,
                            'they are not appropriate for this type of column
                            lblSum.Text = ""
                            lblMin.Text = ""
                            lblAverage.Text = ""
                            lblMax.Text = ""
                            lblWgtAvg.Text = ""
                            lblGISStat.Text = ""
                            lblGISTot.Text = ""

                    End Select
                Else
                    Dim pStats As New Stats
                    pStats.IgnoreZeros = False

                    Select Case ThisType
                        Case "System.Int32", "System.Single", "System.Double"
                            Windows.Forms.Cursor.Current = Cursors.WaitCursor
                            For Each rw As DataRow In dt.Rows
                                Dim val As Double = CDbl(rw.Item(ColumnName))
                                pStats.AddValue(val, 1)
                            Next
                            Windows.Forms.Cursor.Current = Cursors.Default

                            lblSum.Text = Math.Round(pStats.Sum(), 2)
                            lblMin.Text = Math.Round(pStats.MinimumValue, 2)
                            lblAverage.Text = Math.Round(pStats.Mean(), 2)
                            lblMax.Text = Math.Round(pStats.MaximumValue, 2)
                            ' With no GIS column, the weighted-average label repeats the plain
                            ' mean.
                            lblWgtAvg.Text = Math.Round(pStats.Mean(), 2)
                            lblGISStat.Text = ""
                            lblGISTot.Text = ""


                        Case Else
                            'Blank out all values displayed on the bottom,
                            'they are not appropriate for this type of column
                            lblSum.Text = ""
                            lblMin.Text = ""
                            lblAverage.Text = ""
                            lblMax.Text = ""
                            lblWgtAvg.Text = ""
                            lblGISStat.Text = ""
                            lblGISTot.Text = ""

                    End Select
                End If
            End If
        End If
    End Sub
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown

        ' Only the right button records the column, because that is the click that opens the
        ' column menu.
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            'find out where the mouse was clicked
            Dim MSpot As DataGridView.HitTestInfo = DataGridView1.HitTest(e.X, e.Y)
            ' HitTest gives ColumnIndex -1 for the row header or for empty space, and that case
            ' falls back to column 0.
            If MSpot.ColumnIndex > -1 Then
                ClickedColNum = MSpot.ColumnIndex
            Else
                ClickedColNum = 0
            End If

        End If
    End Sub

    Private Sub DataGridView1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.SelectionChanged
        ' Sends grid selection to the map only when the user made it. Code-driven selection runs
        ' with the guard raised.
        If Not _SelectingRowsExternally Then

            ' SelectingFromGrid brackets the map call, telling the map that this selection comes
            ' from the grid.
            _BoundMap.SelectingFromGrid = True
            Dim rws As DataGridViewSelectedRowCollection = Me.DataGridView1.SelectedRows
            Me.tsLblSelected.Text = "Objects Selected: " & rws.Count
            ' With no rows selected, the label shows 0 and the map is not redrawn.
            If rws.Count > 0 Then
                BoundMap.DrawSelectedObjectsFromDataGrid(_BoundLayer, rws)
            End If
            _BoundMap.SelectingFromGrid = False

        End If
    End Sub
    Private Sub tsbDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDelete.Click
        ' The grid is detached while the map deletes its selected objects, then rebound to dt so
        ' it rebuilds from the table's current rows. The guard keeps the rebind's selection
        ' changes away from the map.
        _SelectingRowsExternally = True
        DataGridView1.DataSource = Nothing
        BoundMap.DeleteSelectedObjects()

        DataGridView1.DataSource = dt
        DataGridView1.Refresh()
        _SelectingRowsExternally = False


    End Sub
    Private Sub ToolStripButtonInvertSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Mirrors a list of map object ids into the grid. Each row whose GKT_IDX is in the list is
    ''' selected and every other row is cleared. For example, ids {3, 7} against rows with GKT_IDX
    ''' 1, 3, 5 and 7 select the second and fourth rows and show "Objects Selected: 2". The table
    ''' must have a GKT_IDX column. List.Contains is a linear scan, so the cost grows as rows times
    ''' ids.
    ''' </summary>
    Sub SetSelectedRows(ByVal SelectedIdx As List(Of Integer))

        'Highlight the slected rows of the grid so that
        'the selected line objects on the map can be seen in
        'this view

        _SelectingRowsExternally = True

        'The selected rows should have a GKT_IDX which
        'matches their line object ID. Step through all rows here
        'recipriocating the selected line objects
        Dim tot As Integer

        For Each rw As DataGridViewRow In DataGridView1.Rows

            Dim idx As Integer = Convert.ToInt32(rw.Cells("GKT_IDX").Value)
            If SelectedIdx.Contains(idx) Then
                rw.Selected = True
                tot = tot + 1
            Else
                rw.Selected = False
            End If
        Next
        ' The count is the number of rows matched, and it can be smaller than the list when some
        ' ids have no row.
        Me.tsLblSelected.Text = "Objects Selected: " & tot

        ' Lowered only after every row is set, so none of the per-row selection changes reach the
        ' map.
        _SelectingRowsExternally = False

    End Sub

    ''' <summary>
    ''' Choosing a field refines the operator list for the current operation and the field's type.
    ''' It then fills the value dropdown with the field's distinct values, sorted.
    ''' </summary>
    Private Sub tsbCmbFields_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbCmbFields.SelectedIndexChanged
        'Once user selects the query field, update the operator and
        'value dropdowns to the proper type

        Dim FName As String = tsbCmbFields.Text
        Dim AL As New ArrayList
        If Not dt Is Nothing Then
            Dim tCol As DataColumn = dt.Columns(FName)
            If Not tCol Is Nothing Then
                'Check data type of selected column
                Dim ColType As String = tCol.DataType.ToString
                'based upon the used's selection, determine 
                'contents of value dropdown list
                Select Case tscboOperation.Text
                    ' Queries on text fields offer only equality tests. Date and other fields get
                    ' all six comparisons, with > preselected.
                    Case "Select By Query"
                        'for query operation, only provide option
                        'to use logical operators, not math operators
                        Select Case ColType
                            Case "System.String"
                                tsbOperator.Items.Clear()
                                tsbOperator.Items().Add("=")
                                tsbOperator.Items().Add("<>")
                                tsbOperator.SelectedIndex = 0
                            Case "System.Date", "System.DateTime"
                                tsbOperator.Items.Clear()
                                tsbOperator.Items().Add(">")
                                tsbOperator.Items().Add(">=")
                                tsbOperator.Items().Add("<>")
                                tsbOperator.Items().Add("=")
                                tsbOperator.Items().Add("<=")
                                tsbOperator.Items().Add("<")
                                tsbOperator.SelectedIndex = 0
                            Case Else
                                tsbOperator.Items.Clear()
                                tsbOperator.Items().Add(">")
                                tsbOperator.Items().Add(">=")
                                tsbOperator.Items().Add("<>")
                                tsbOperator.Items().Add("=")
                                tsbOperator.Items().Add("<=")
                                tsbOperator.Items().Add("<")
                                tsbOperator.SelectedIndex = 0
                                
                        End Select
                    ' An update always assigns, so "=" is the only operator.
                    Case "Update Selected Values"
                        With tsbOperator
                            .Items.Clear()
                            .Items().Add("=")
                            .SelectedIndex = 0
                        End With

                    ' Arithmetic is applied only to numeric fields in tsbRunQuery_Click. Numeric
                    ' fields end up with + - * /, with + preselected.
                    Case "Math Operation On Selected"
                        Select Case ColType
                            Case "System.String"
                                tsbOperator.Items.Clear()
                                tsbOperator.Items().Add("=")
                                tsbOperator.Items().Add("<>")
                                tsbOperator.SelectedIndex = 0
                                tsbOperator.Items.Clear()
                            Case "System.Date", "System.DateTime"
                                tsbOperator.Items.Clear()
                                tsbOperator.Items().Add(">")
                                tsbOperator.Items().Add(">=")
                                tsbOperator.Items().Add("<>")
                                tsbOperator.Items().Add("=")
                                tsbOperator.Items().Add("<=")
                                tsbOperator.Items().Add("<")
                                tsbOperator.SelectedIndex = 0
                                tsbOperator.Items.Clear()
                            Case Else
                                tsbOperator.Items.Clear()
                                tsbOperator.Items().Add(">")
                                tsbOperator.Items().Add(">=")
                                tsbOperator.Items().Add("<>")
                                tsbOperator.Items().Add("=")
                                tsbOperator.Items().Add("<=")
                                tsbOperator.Items().Add("<")
                                tsbOperator.SelectedIndex = 0
                                With tsbOperator
                                    .Items.Clear()
                                    .Items().Add("+")
                                    .Items().Add("-")
                                    .Items().Add("*")
                                    .Items().Add("/")
                                    .SelectedIndex = 0

                                End With


                        End Select
                End Select

                Dim v As Object
                Dim vv As Object

                ' Distinct values are collected by value. DBNull is skipped for non-text fields,
                ' while for text fields Convert.ToString turns it into an empty string that joins
                ' the list.
                For Each tRw As DataRow In dt.Rows
                    v = tRw.Item(FName)
                    If IsDBNull(v) AndAlso ColType <> "System.String" Then Continue For

                    ' Values are unboxed to one consistent type, so ArrayList.Contains compares
                    ' them by value and Sort sees mutually comparable items.
                    Select Case ColType
                        Case "System.Int32"
                            vv = Convert.ToInt32(v)
                        Case "System.Single"
                            vv = Convert.ToSingle(v)
                        Case "System.Double"
                            vv = Convert.ToDouble(v)
                        Case "System.String"
                            vv = Convert.ToString(v)
                        Case Else
                            vv = v
                    End Select


                    ' For example, the values 5, 3, 5 build {5, 3}, and Sort then gives {3, 5}.
                    If Not AL.Contains(vv) Then AL.Add(vv)
                Next
                AL.Sort()

                ' The combo's text becomes the value that tsbRunQuery_Click reads.
                tsbcboValue.ComboBox.DataSource = AL
                tsbcboValue.ComboBox.Refresh()

            End If
        Else
            ' With no table bound, the value list is emptied.
            tsbcboValue.ComboBox.DataSource = Nothing
            tsbcboValue.ComboBox.Refresh()

        End If

    End Sub

    ''' <summary>
    ''' Sets a default operator list for each operation, ignoring column type.
    ''' tsbCmbFields_SelectedIndexChanged later narrows it by field type. Any other operation text
    ''' leaves the list as it was.
    ''' </summary>
    Private Sub tscboOperation_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tscboOperation.SelectedIndexChanged
        'based upon the used's selection, determine 
        'contents of operator dropdown list
        Select Case Me.tscboOperation.Text
            Case "Select By Query"
                With tsbOperator
                    .Items.Clear()
                    .Items().Add("<")
                    .Items().Add("=")
                    .Items().Add(">")
                    .Items().Add("<=")
                    .Items().Add(">=")
                    .SelectedIndex = 0

                End With


            Case "Update Selected Values"
                With tsbOperator
                    .Items.Clear()
                    .Items().Add("=")
                    .SelectedIndex = 0

                End With

            Case "Math Operation On Selected"
                With tsbOperator
                    .Items.Clear()
                    .Items().Add("+")
                    .Items().Add("-")
                    .Items().Add("*")
                    .Items().Add("/")
                    .SelectedIndex = 0
                End With


        End Select
    End Sub

    ''' <summary>
    ''' Runs the chosen operation on the field named in tsbCmbFields, using tsbOperator and the text
    ''' in tsbcboValue. dt must be bound, because its columns are read before any check.
    ''' </summary>
    Private Sub tsbRunQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbRunQuery.Click
        Dim FieldName As String = Me.tsbCmbFields.Text
        Dim tCol As DataColumn = dt.Columns(FieldName)
        Dim Delim As String
        Dim colSearch() As DataRow
        Dim SearchString As String

        Dim NewSelIdx As New List(Of Integer)

        'the datatable found here is just a 
        'link to the datatable in the drawinglayer
        'so changing items here must be followed
        'by setting dirty flag

        If Not tCol Is Nothing Then
            'Check the data type of the selected Value. Write a query
            'statement that is correct for that data type then...
            Dim ColType As String = tCol.DataType.ToString

            Dim Dtype As String
            ' Column types fall into four groups. Boolean gets no delimiter in a query and has no
            ' update or math branch below.
            Select Case ColType
                Case "System.String"
                    Dtype = "String"
                Case "System.Date", "System.DateTime"
                    Dtype = "Date"
                Case "System.Boolean"
                    Dtype = "Boolean"
                Case Else
                    Dtype = "Numeric"

            End Select
            Select Case Me.tscboOperation.Text
                Case "Select By Query"
                    'clear all existing selected objects first
                    Me.BoundMap.ClearSelectedObjects()

                    Select Case Dtype
                        Case "Date"
                            Delim = "#"
                        Case "Numeric"
                            Delim = ""
                        Case "String"
                            Delim = "'"
                        Case Else
                            Delim = ""
                    End Select

                    Dim QueryValue As String = Me.tsbcboValue.Text
                    ' DataTable expressions escape a quote by doubling it, so O'Brien becomes
                    ' 'O''Brien'.
                    If Delim = "'" Then QueryValue = QueryValue.Replace("'", "''")

                    ' For example, field Yield, operator >= and value 150 on a numeric column give
                    ' "[Yield] >= 150". Field Crop, operator = and value corn on a text column
                    ' give "[Crop] = 'corn'". The brackets allow field names with spaces.
                    SearchString = "[" & FieldName & "] " & _
                        Me.tsbOperator.Text & " " & _
                        Delim & QueryValue & Delim
                    Try
                        ' DataTable.Select throws on a malformed expression or a value that does
                        ' not fit the column. The message is shown and nothing is selected.
                        colSearch = dt.Select(SearchString)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message.ToString)
                        colSearch = Nothing
                        Exit Sub
                    End Try

                    'Highlight the rows of the grid that match the
                    'selected objects on the map. The GKT_IDX holds the
                    'index of the row which should match the polygon ID
                    'to select on the map
                    For Each row As DataRow In colSearch
                        ' Each matching row's GKT_IDX is the id of its drawn object.
                        Dim idx As Integer = Convert.ToInt32(row.Item("GKT_IDX"))
                        NewSelIdx.Add(idx)

                    Next
                    'Select the drawn rows (Datagrid is linked to map
                    'make sure the selection happens on the map
                    'Start by selecting the query condition rows
                    'in the selected window and their corresponding
                    'drawn objects on the map
                    SetSelectedRows(NewSelIdx)

                    'Select the drawn objects on the map corresponding
                    'to the rows selected above
                    Dim rws As DataGridViewSelectedRowCollection = Me.DataGridView1.SelectedRows
                    Me.tsLblSelected.Text = "Objects Selected: " & rws.Count

                    ' SetSelectedRows runs with the guard raised, so the SelectionChanged handler
                    ' sent nothing. The map is told about the new selection here instead.
                    If rws.Count > 0 Then
                        BoundMap.DrawSelectedObjectsFromDataGrid(_BoundLayer, rws)
                    End If

                ' Updates are written through grid cells, which pass the values to the bound
                ' DataRows. The layer is then flagged dirty so the change is saved with it.
                Case "Update Selected Values"

                    'get string format based upon type of value to be updated
                    Dim NewStr As String
                    Dim NewInt As String
                    Dim NewDate As String

                    Select Case Dtype
                        Case "Date"
                            Try
                                ' The text is converted before any row is touched. Text that is
                                ' not a date changes nothing and shows the message.
                                NewDate = Convert.ToDateTime(Me.tsbcboValue.Text)
                                'update all selected rows with this new value on 
                                'the all datagrid rows selected by the user
                                Dim rws As DataGridViewSelectedRowCollection = Me.DataGridView1.SelectedRows
                                If rws.Count > 0 Then
                                    For Each theRw As DataGridViewRow In rws
                                        theRw.Cells(FieldName).Value = NewDate
                                    Next
                                End If
                                ' Marks the drawing layer as changed, so the shared table is known
                                ' to need saving.
                                Dim tLayer As GK_DrawingLayer = _BoundMap.GetAccessToDrawing(_BoundLayer)
                                If Not tLayer Is Nothing Then
                                    tLayer.IsDirty = True
                                End If

                            Catch ex As Exception
                                MessageBox.Show("The text entered for the new values cannot be converted to a date.")
                            End Try
                        Case "Numeric"
                            Try
                                NewInt = Convert.ToDouble(Me.tsbcboValue.Text)
                                'update all selected rows with this new value on 
                                'the all datagrid rows selected by the user
                                Dim rws As DataGridViewSelectedRowCollection = Me.DataGridView1.SelectedRows
                                If rws.Count > 0 Then
                                    For Each theRw As DataGridViewRow In rws
                                        theRw.Cells(FieldName).Value = NewInt
                                    Next
                                End If
                                Dim tLayer As GK_DrawingLayer = _BoundMap.GetAccessToDrawing(_BoundLayer)
                                If Not tLayer Is Nothing Then
                                    tLayer.IsDirty = True
                                End If

                            Catch ex As Exception
                                MessageBox.Show("The text entered for the new values cannot be converted to a number.")
                            End Try

                        ' Text needs no conversion, so any entry is written to every selected row.
                        Case "String"
                            'Handle string types here
                            'Update the database
                            NewStr = Me.tsbcboValue.Text
                            'update all selected rows with this new value on 
                            'the all datagrid rows selected by the user
                            Dim rws As DataGridViewSelectedRowCollection = Me.DataGridView1.SelectedRows
                            If rws.Count > 0 Then
                                For Each theRw As DataGridViewRow In rws
                                    theRw.Cells(FieldName).Value = NewStr
                                Next
                            End If

                            'set flag to make the user select save before closing

                            Dim tLayer As GK_DrawingLayer = _BoundMap.GetAccessToDrawing(_BoundLayer)
                            If Not tLayer Is Nothing Then
                                tLayer.IsDirty = True
                            End If


                    End Select

                ' Applies the operator and the typed number to each selected, non-null cell. For
                ' example, a cell holding 12.5 with * and 2 becomes 25. The arithmetic is floating
                ' point, so dividing by 0 gives infinity rather than an exception. Values travel
                ' as Single, so integers above 16,777,216 may not come back exactly.
                Case "Math Operation On Selected"

                    Dim tOperator As String = Me.tsbOperator.Text
                    Dim NewVal As String
                    Dim NewDouble As String
                    'math functions only work on numeric fields.

                    Select Case Dtype
                        Case "Numeric"
                            Try
                                NewVal = Convert.ToSingle(Me.tsbcboValue.Text)
                            Catch ex As Exception
                                MessageBox.Show("The text entered for the new values cannot be converted to a number.")
                                Exit Sub
                            End Try
                            'update all selected rows with this new value on 
                            'the all datagrid rows selected by the user
                            Dim rws As DataGridViewSelectedRowCollection = Me.DataGridView1.SelectedRows
                            If rws.Count > 0 Then
                                For Each theRw As DataGridViewRow In rws
                                    ' Null cells are left null rather than treated as 0.
                                    If IsDBNull(theRw.Cells(FieldName).Value) Then Continue For
                                    Dim ThisVal As Single = CSng(theRw.Cells(FieldName).Value)
                                    Select Case tOperator
                                        Case "+"
                                            NewDouble = ThisVal + NewVal
                                        Case "-"
                                            NewDouble = ThisVal - NewVal
                                        Case "*"
                                            NewDouble = ThisVal * NewVal
                                        Case "/"
                                            NewDouble = ThisVal / NewVal
                                        Case Else
                                            ' An operator outside the four writes the cell's own
                                            ' value back unchanged.
                                            NewDouble = ThisVal

                                    End Select

                                    theRw.Cells(FieldName).Value = NewDouble
                                Next

                                'set flag to make the user select save before closing

                                Dim tLayer As GK_DrawingLayer = _BoundMap.GetAccessToDrawing(_BoundLayer)
                                ' The layer is flagged dirty only when at least one row was
                                ' selected.
                                If Not tLayer Is Nothing Then
                                    tLayer.IsDirty = True
                                End If
                            End If

                    End Select

            End Select
        Else
            ' Reached when the field combo text names no column in dt, e.g. when it is empty.
            MessageBox.Show("Column Name Not Found")
        End If

    End Sub

#End Region

#Region "Column Tasks"
    Private Sub mnuRenameColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenameColumnToolStripMenuItem.Click

        ' Renaming acts only on dBaseIV sources. For GKYld layers the menu item does nothing.
        Select Case SourceDBType
            Case DataBaseSource.dBaseIV
                Dim myDlg As New DialogInputBox

                Dim OldName As String = dt.Columns(ClickedColNum).ColumnName
                myDlg.SetCaptions(" Rename '" & OldName & "' to :", "Rename Column", OldName, False, False)

                Dim Response As DialogResult = myDlg.ShowDialog()
                myDlg.Dispose()
                ' Any result other than OK leaves the column as it was.
                If Response <> DialogResult.OK Then Exit Sub

                Dim NewField As String = myDlg.Value
                dt.Columns(ClickedColNum).ColumnName = NewField

                DataGridView1.Refresh()

                Dim pDBaseIV As New dBaseIV
                ' The whole table is written back to _BoundFile at once, so the rename is on disk
                ' without relying on the layer's dirty flag.
                pDBaseIV.SaveDataTableToDBaseIV(_BoundFile, dt, True)
        End Select

    End Sub

    Private Sub mnuAddColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddColumnToolStripMenuItem.Click
        ' AddField is public, so code holding this form, such as the dialog given Me here, can add
        ' the column.
        Dim pDlg As New DialogDBFieldDef

        ' give the dialog access to this form so it can talk back to the DB
        pDlg.SetCallForm_DBFEditQDock(Me)

        pDlg.ShowDialog()
        pDlg.Dispose()

    End Sub

    ''' <summary>
    ''' Adds a column to dt and rewrites the .dbf, but only for dBaseIV sources. dBase types map to
    ''' .NET types: Date becomes DateTime, Character and unknown types become String, Logical
    ''' becomes Boolean, and Numeric becomes Int32 when DecPoints is 0, otherwise Single. For
    ''' example, xNumeric with width 10 and 2 decimals makes a Single column with default 0.
    ''' </summary>
    Sub AddField(ByVal FieldName As String, ByVal DType As dbaseDataTypes, ByVal FieldWidth As Integer, ByVal DecPoints As Integer)


        Select Case SourceDBType
            Case DataBaseSource.dBaseIV
                'Add a column to an existing datatable
                Dim NewColumn As New DataColumn
                'Specify the column name you need
                NewColumn.ColumnName = FieldName

                'Specify the column datatype
                Dim tColType As Type
                'use a value of the correct data type to set the default
                Dim tDefaultValue As Object

                Select Case DType
                    Case dbaseDataTypes.xDate
                        tColType = Type.GetType("System.DateTime")
                        ' The default value fills every existing row when the column is added, so
                        ' each row gets the moment of the add.
                        tDefaultValue = DateTime.Now
                        NewColumn.MaxLength = FieldWidth

                    Case dbaseDataTypes.xCharacter
                        tColType = Type.GetType("System.String")
                        tDefaultValue = ""
                        NewColumn.MaxLength = FieldWidth

                    Case dbaseDataTypes.xLogical
                        tColType = Type.GetType("System.Boolean")
                        tDefaultValue = False
                    Case dbaseDataTypes.xNumeric
                        If DecPoints = 0 Then
                            tColType = Type.GetType("System.Int32")
                            tDefaultValue = 0
                        Else
                            tColType = Type.GetType("System.Single")
                            tDefaultValue = 0
                        End If

                    Case Else
                        tColType = Type.GetType("System.String")
                        tDefaultValue = ""

                End Select


                NewColumn.ColumnName = FieldName
                NewColumn.DataType = tColType
                ' Add column to DataTable
                NewColumn.DefaultValue = tDefaultValue
                ' Adding a name that already exists in the table throws a DuplicateNameException.
                dt.Columns.Add(NewColumn)

                DataGridView1.Refresh()
                Dim pDBaseIV As New dBaseIV
                pDBaseIV.SaveDataTableToDBaseIV(_BoundFile, dt, True)

        End Select

    End Sub

    Private Sub mnuDeleteColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteColumnToolStripMenuItem.Click
        Dim pDBaseIV As New dBaseIV

        ' Only dBaseIV sources allow deletion.
        Select Case SourceDBType
            Case DataBaseSource.dBaseIV
                Dim FieldName As String = dt.Columns(ClickedColNum).ColumnName
                'only let users delete columns that are not system columns.
                If Not FieldName.StartsWith("GKT_") Then
                    ' The default button is No, so pressing Enter keeps the column. Only Yes
                    ' deletes and rewrites the file.
                    Select Case MessageBox.Show("Do you really want to delete the column '" & FieldName & "'?", "Delete Column", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                        Case Windows.Forms.DialogResult.Yes
                            Console.WriteLine("Deleted " & FieldName)
                            dt.Columns.Remove(FieldName)
                            DataGridView1.Refresh()
                            pDBaseIV.SaveDataTableToDBaseIV(_BoundFile, dt, True)
                            pDBaseIV = Nothing

                        Case Windows.Forms.DialogResult.No
                            Console.WriteLine("Not Deleted " & FieldName)
                        Case Windows.Forms.DialogResult.Cancel
                            Console.WriteLine("Canceled Delete " & FieldName)
                    End Select
                End If
        End Select

    End Sub

    Private Sub CreateCopyOfColumnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateCopyOfColumnToolStripMenuItem.Click
        Select Case SourceDBType
            ' Copies the clicked column into a new column of the same type. The suggested name is
            ' the old name plus _2, e.g. Yield becomes Yield_2. A name already in the table makes
            ' Columns.Add throw before any copying.
            Case DataBaseSource.dBaseIV
                Dim myDlg As New DialogInputBox
                Dim OldName As String = dt.Columns(ClickedColNum).ColumnName
                Dim oldtype As Type = dt.Columns(ClickedColNum).DataType

                myDlg.SetCaptions("Create a Copy of '" & OldName & "' to new column named:", "Create Copy of Column", OldName & "_2", False, False)

                Dim Response As DialogResult = myDlg.ShowDialog()
                myDlg.Dispose()
                If Response <> DialogResult.OK Then Exit Sub
                Dim NewField As String = myDlg.Value
                'Add new column to table
                dt.Columns.Add(NewField, oldtype)
                'loop through the rows and copy old values into new column
                Dim tOriginal As Integer

                tOriginal = dt.Columns(ClickedColNum).Ordinal
                Dim tNew As Integer
                tNew = dt.Columns(NewField).Ordinal
                ' The copy uses column ordinals, so the loop does not look up columns by name for
                ' every row.
                For Each rw As DataRow In dt.Rows
                    rw.Item(tNew) = rw.Item(tOriginal)
                Next

                DataGridView1.Refresh()
                Dim pDBaseIV As New dBaseIV
                ' The new column is written to _BoundFile at once, like the other column tasks.
                pDBaseIV.SaveDataTableToDBaseIV(_BoundFile, dt, True)
        End Select

    End Sub

    ''' <summary>
    ''' The format items change only how the grid shows the clicked column; the table data and file
    ''' stay unchanged. "N0" shows 1234.5 as 1,235 in a culture that groups with commas.
    ''' </summary>
    Private Sub NoDecPointToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoDecPointToolStripMenuItem.Click
        Dim ClickedColumn As DataColumn = dt.Columns(ClickedColNum)
        Dim ThisCol As String = dt.Columns(ClickedColNum).ColumnName
        Dim type As String = dt.Columns(ClickedColNum).DataType.ToString

        DataGridView1.Columns(ThisCol).DefaultCellStyle.Format = "N0"
        DataGridView1.Refresh()
    End Sub

    ''' <summary>
    ''' "N1" shows one decimal place with group separators, e.g. 1234.56 as 1,234.6.
    ''' </summary>
    Private Sub MenuItemFormat1DecPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemFormat1DecPoint.Click
        Dim ClickedColumn As DataColumn = dt.Columns(ClickedColNum)
        Dim ThisCol As String = dt.Columns(ClickedColNum).ColumnName
        Dim type As String = dt.Columns(ClickedColNum).DataType.ToString

        DataGridView1.Columns(ThisCol).DefaultCellStyle.Format = "N1"
        DataGridView1.Refresh()
    End Sub
    ''' <summary>
    ''' "N2" shows two decimal places with group separators.
    ''' </summary>
    Private Sub MenuItemFormat2DecPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemFormat2DecPoint.Click

        Dim ThisCol As String = dt.Columns(ClickedColNum).ColumnName
        Dim type As String = dt.Columns(ClickedColNum).DataType.ToString

        DataGridView1.Columns(ThisCol).DefaultCellStyle.Format = "N2"
        DataGridView1.Refresh()

    End Sub

    ''' <summary>
    ''' "d" is the culture's short date pattern, so it affects only DateTime columns.
    ''' </summary>
    Private Sub ToolStripMenuItemFormatDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemFormatDate.Click
        Dim ThisCol As String = dt.Columns(ClickedColNum).ColumnName
        Dim type As String = dt.Columns(ClickedColNum).DataType.ToString

        DataGridView1.Columns(ThisCol).DefaultCellStyle.Format = "d"
        DataGridView1.Refresh()
    End Sub

    ''' <summary>
    ''' "N3" shows three decimal places.
    ''' </summary>
    Private Sub DecPointToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DecPointToolStripMenuItem.Click
        Dim ThisCol As String = dt.Columns(ClickedColNum).ColumnName
        Dim type As String = dt.Columns(ClickedColNum).DataType.ToString

        DataGridView1.Columns(ThisCol).DefaultCellStyle.Format = "N3"
        DataGridView1.Refresh()
    End Sub

    ''' <summary>
    ''' "N4" shows four decimal places.
    ''' </summary>
    Private Sub DecPointToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DecPointToolStripMenuItem1.Click
        Dim ThisCol As String = dt.Columns(ClickedColNum).ColumnName
        Dim type As String = dt.Columns(ClickedColNum).DataType.ToString

        DataGridView1.Columns(ThisCol).DefaultCellStyle.Format = "N4"
        DataGridView1.Refresh()
    End Sub

    ''' <summary>
    ''' "N5" shows five decimal places.
    ''' </summary>
    Private Sub DecPointToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DecPointToolStripMenuItem2.Click
        Dim ThisCol As String = dt.Columns(ClickedColNum).ColumnName
        Dim type As String = dt.Columns(ClickedColNum).DataType.ToString

        DataGridView1.Columns(ThisCol).DefaultCellStyle.Format = "N5"
        DataGridView1.Refresh()
    End Sub

    ''' <summary>
    ''' An empty format string goes back to the default display of the column's values.
    ''' </summary>
    Private Sub NoneToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoneToolStripMenuItem.Click
        Dim ThisCol As String = dt.Columns(ClickedColNum).ColumnName
        Dim type As String = dt.Columns(ClickedColNum).DataType.ToString

        DataGridView1.Columns(ThisCol).DefaultCellStyle.Format = ""
        DataGridView1.Refresh()
    End Sub
    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

#End Region

End Class
