' Shows one map layer's attribute table in an editable grid and keeps the grid's row selection in
' step with the map's selection, in both directions. BoundMap must be set before BoundLayer,
' because the BoundLayer setter asks the map for the layer's table and binds the grid to it. The
' _SelectingRowsExternally flag is raised whenever the control changes the grid selection itself,
' so SelectionChanged does not send that change back to the map. Toolbar actions run a filter
' expression, overwrite selected cells, or do arithmetic on them, and mark the layer dirty.
' Context-menu actions format, add, rename, copy or delete columns; for shapefile layers the add,
' rename, copy and delete actions rewrite the whole table to the .dbf file. With Option Compare
' Text, every string comparison made with = and Select Case in this class ignores case.
Option Compare Text

Public Class ucDBEdit
    Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Only dBaseIV and GKYld are ever assigned here, from the layer's file extension. The
    ''' column-editing actions act only when the source is dBaseIV.
    ''' </summary>
    Public Enum DataBaseSource
        dBaseIV = 0
        SQLServer = 1
        AccessMDB = 2
        GKYld = 3
    End Enum
    ''' <summary>
    ''' Starts as dBaseIV, the enum's zero value. A layer whose extension is neither .shp nor
    ''' .gkt_yld leaves this at whatever the previous layer set.
    ''' </summary>
    Private SourceDBType As DataBaseSource

    ''' <summary>
    ''' The map that owns the layers. BoundLayer, selection sync and deletion all dereference it, so
    ''' it has to be assigned first.
    ''' </summary>
    Private WithEvents _BoundMap As MapDisplayControl
    ''' <summary>
    ''' File that the column edits write back to. For a shapefile layer it is the sibling .dbf file;
    ''' it is only set when the extension is recognised.
    ''' </summary>
    Private _BoundFile As String
    Private _BoundLayer As String

    ''' <summary>
    ''' The attribute table of the bound layer, which the grid displays. It stays Nothing until a
    ''' layer that the map knows is bound, and it is replaced by the table the map returns at the
    ''' end of binding.
    ''' </summary>
    Private WithEvents dt As DataTable
    ''' <summary>
    ''' Column index from the last right-click, used by every context-menu handler as an index into
    ''' dt.Columns. The grid index and the table ordinal line up only while the grid shows the
    ''' table's columns in their own order.
    ''' </summary>
    Private ClickedColNum As Integer
    Private PrecSelect() As Integer
    Private bDirty As Boolean = False
    ''' <summary>
    ''' Guard flag: while it is True, grid selection changes are treated as coming from code, not
    ''' from the user, and are not forwarded to the map.
    ''' </summary>
    Private _SelectingRowsExternally As Boolean
    ''' <summary>
    ''' While True, the BoundLayer setter returns at once and the grid stays on its current layer.
    ''' </summary>
    Private _PreventUpdate As Boolean
    ''' <summary>
    ''' One font instance is created per control and reused every time a layer is bound.
    ''' </summary>
    Private ReadOnly _GridFont As New Font("Tahoma", 8, FontStyle.Regular)

    Public Property PreventUpdate() As Boolean
        Get
            Return _PreventUpdate
        End Get
        Set(ByVal value As Boolean)
            _PreventUpdate = value
        End Set
    End Property

    Public Property BoundMap() As MapDisplayControl
        Get
            Return _BoundMap
        End Get
        Set(ByVal value As MapDisplayControl)
            _BoundMap = value
        End Set
    End Property

    ''' <summary>
    ''' Assigning a layer name rebinds the whole control: it looks up the table, works out the
    ''' backing file, binds the grid and refills the field list.
    ''' </summary>
    Public Property BoundLayer() As String
        Get
            Return _BoundLayer
        End Get
        Set(ByVal value As String)

            ' With updates blocked, the new name is discarded and _BoundLayer keeps its old value.
            If _PreventUpdate = True Then
                Return
            End If

            ' Nothing is ignored, but an empty string goes on and is passed to the map as a layer
            ' name.
            If value Is Nothing Then
                Return
            End If

            ' The field list is cleared first, so it never holds column names from two layers.
            tsbCmbFields.Items.Clear()
            _BoundLayer = value
            ' The flag is raised before the grid's DataSource changes, so selection events fired
            ' during binding are not pushed to the map.
            _SelectingRowsExternally = True
            Dim LYR As GK_DrawingLayer = _BoundMap.GetAccessToDrawing(_BoundLayer)

            ' If the map has no drawing under this name, dt keeps the previous layer's table, or
            ' Nothing, and the rest of the setter works with that.
            If Not LYR Is Nothing Then
                dt = LYR.LayerDataTable
            End If

            'Set DB Parameters
            Dim ExtStr As String = IO.Path.GetExtension(_BoundLayer).ToUpper()

            ' Both ToUpper and Option Compare Text make this case-insensitive. For example,
            ' "C:\maps\roads.shp" gives ".SHP", so the source becomes dBaseIV and the bound file
            ' becomes "C:\maps\roads.dbf".
            If ExtStr = ".GKT_YLD" Then
                SourceDBType = DataBaseSource.GKYld
                ' Changing to the same extension leaves the layer path unchanged, so the layer
                ' file itself is the bound file.
                _BoundFile = IO.Path.ChangeExtension(_BoundLayer, ".GKT_YLD")
            ElseIf ExtStr = ".SHP" Then
                SourceDBType = DataBaseSource.dBaseIV
                _BoundFile = IO.Path.ChangeExtension(_BoundLayer, ".dbf")
            End If

            '*****************************************************
            If Not dt Is Nothing Then
                DataGridView1.Text = dt.TableName
                ' The Integer row count is converted to the label's text implicitly.
                lblRecCount.Text = dt.Rows.Count

                ' Adding and deleting rows from the grid are turned off, so the row count changes
                ' only through map deletion.
                With DataGridView1
                    .AllowUserToAddRows = False
                    .AllowUserToDeleteRows = False
                    .DataSource = dt
                    .MultiSelect = True
                    .Font = _GridFont
                    .RowTemplate.Height = 18
                End With

                ' The table fetched again from the map becomes dt, and the field list, queries and
                ' column edits all use it from here on.
                dt = BoundMap.GetAccessToLayerDataTable(_BoundLayer)

                For Each col As DataColumn In dt.Columns
                    tsbCmbFields.Items.Add(col.ColumnName)
                Next

                ' Picking the first operation gives the query, operator and value handlers an
                ' operation text to compare against.
                tscboOperation.SelectedIndex = 0

                ' Pending binding and selection messages are processed here while the guard is
                ' still raised, so the selections they cause are not sent back to the map.
                Application.DoEvents()

                ' The flag is cleared only when a table was found; if dt is Nothing it stays True,
                ' and user selections are not forwarded until something clears it.
                _SelectingRowsExternally = False
            End If
        End Set
    End Property

    Public Property SelectingRowsExternally() As Boolean
        Get
            Return _SelectingRowsExternally
        End Get
        Set(ByVal value As Boolean)
            _SelectingRowsExternally = value
        End Set
    End Property

    ''' <summary>
    ''' Clicking a header shows statistics for that column and then re-marks the grid rows from the
    ''' map's current selection, so the grid again matches the map after the click.
    ''' </summary>
    Private Sub DataGridView1_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.ColumnHeaderMouseClick


        ' The column's name is kept in a label and also used as the key for the statistics.
        lblColumnID.Text = DataGridView1.Columns(e.ColumnIndex).Name
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        CalcStatsOnColumn(lblColumnID.Text)
        Dim lst As List(Of Integer) = _BoundMap.GetSelectedObjectIdsInLayer(_BoundLayer)

        ' An empty map selection leaves the grid's selection as it is.
        If lst.Count > 0 Then
            SetSelectedRows(lst)
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Chooses one of three statistic modes from the table's columns: a GKT_AREA column means
    ''' area-weighted polygon statistics and takes priority, a GKT_Length column means line
    ''' statistics, and otherwise point statistics. Only Int32, Single and Double columns are
    ''' summarised; for any other type all labels are blanked.
    ''' </summary>
    Private Sub CalcStatsOnColumn(ByVal ColumnName As String)
        If dt Is Nothing Then Return

        Dim dc As DataColumn = dt.Columns(ColumnName)
        If dc Is Nothing Then Return

        ' The full type name is compared as text, so Int64, Int16 and Decimal columns go to the
        ' blanking branch.
        Dim ColType As String = dc.DataType.ToString()
        lblRecCount.Text = dt.Rows.Count

        Dim bHasArea As Boolean = False
        Dim bHasLinearLength As Boolean = False

        '*****************************************************************

        If dt.Columns.Contains("GKT_Length") Then
            bHasLinearLength = True
        End If

        If dt.Columns.Contains("GKT_AREA") Then
            bHasArea = True
        End If

        '*****************************************************************

        If bHasArea Then
            'Polygon
            Dim stat As New Stats()
            ' Zeros are counted like any other value in all three modes.
            stat.IgnoreZeros = False

            Select Case ColType
                Case "System.Int32", "System.Single", "System.Double"
                    Cursor.Current = Windows.Forms.Cursors.WaitCursor

                    For Each dr As DataRow In dt.Rows
                        ' Every row needs a non-null area and a non-null value here; CDbl on
                        ' DBNull throws and nothing in this method catches it.
                        Dim thisArea As Double = CDbl(dr("GKT_AREA"))
                        Dim thisValue As Double = CDbl(dr(ColumnName))

                        ' The row's area is passed as the weight, so large polygons count more in
                        ' the weighted average.
                        stat.AddValue(thisValue, thisArea)
                    Next

                    Cursor.Current = Windows.Forms.Cursors.Default

                    ' Values are rounded to two places before being put into the labels, for
                    ' example 1234.5678 shows as 1234.57.
                    lblSum.Text = Math.Round(stat.Sum(), 2)
                    lblMin.Text = Math.Round(stat.MinimumValue, 2)
                    lblAverage.Text = Math.Round(stat.Mean(), 2)
                    lblMax.Text = Math.Round(stat.MaximumValue, 2)
                    lblWgtAvg.Text = Math.Round(stat.WeightedAverage(), 2)
                    ' Only the polygon mode fills the GIS total labels, using the area total kept
                    ' by the same Stats object.
                    lblGISStat.Text = "Total Area:"
                    lblGISTot.Text = Math.Round(stat.Area, 2)

                Case Else
                    lblSum.Text = ""
                    lblMin.Text = ""
                    lblAverage.Text = ""
                    lblMax.Text = ""
                    lblWgtAvg.Text = ""
                    lblGISStat.Text = ""
                    lblGISTot.Text = ""
            End Select

            Return
        End If

        '*****************************************************************

        If bHasLinearLength Then
            Dim stat As New Stats()
            stat.IgnoreZeros = False
            'Linear
            Select Case ColType
                Case "System.Int32", "System.Single", "System.Double"
                    Cursor.Current = Windows.Forms.Cursors.WaitCursor

                    For Each dr As DataRow In dt.Rows
                        Dim thisValue As Double = CDbl(dr(ColumnName))
                        ' Every line gets weight 1, so the length column only selects this mode
                        ' and does not weight the values.
                        stat.AddValue(thisValue, 1)
                    Next

                    Cursor.Current = Windows.Forms.Cursors.Default

                    lblSum.Text = Math.Round(stat.Sum(), 2)
                    lblMin.Text = Math.Round(stat.MinimumValue, 2)
                    lblAverage.Text = Math.Round(stat.Mean(), 2)
                    lblMax.Text = Math.Round(stat.MaximumValue, 2)
                    lblWgtAvg.Text = Math.Round(stat.WeightedAverage(), 2)
                    ' Line mode blanks the GIS total labels, so an area total from an earlier
                    ' column does not stay on screen.
                    lblGISStat.Text = ""
                    lblGISTot.Text = ""

                Case Else
                    lblSum.Text = ""
                    lblMin.Text = ""
                    lblAverage.Text = ""
                    lblMax.Text = ""
                    lblWgtAvg.Text = ""
                    lblGISStat.Text = ""
                    lblGISTot.Text = ""
            End Select

        Else
            'Points

            Dim stat As New Stats()
            stat.IgnoreZeros = False

            Select Case ColType
                Case "System.Int32", "System.Single", "System.Double"
                    Cursor.Current = Windows.Forms.Cursors.WaitCursor

                    For Each dr As DataRow In dt.Rows
                        Dim thisValue As Double = CDbl(dr(ColumnName))
                        ' Points also get weight 1; the same null rule applies, since CDbl is
                        ' called on each row.
                        stat.AddValue(thisValue, 1)
                    Next

                    Cursor.Current = Windows.Forms.Cursors.Default

                    lblSum.Text = Math.Round(stat.Sum(), 2)
                    lblMin.Text = Math.Round(stat.MinimumValue, 2)
                    lblAverage.Text = Math.Round(stat.Mean(), 2)
                    lblMax.Text = Math.Round(stat.MaximumValue, 2)
                    ' In point mode the weighted-average label shows the plain mean.
                    lblWgtAvg.Text = Math.Round(stat.Mean(), 2)
                    lblGISStat.Text = ""
                    lblGISTot.Text = ""

                Case Else
                    lblSum.Text = ""
                    lblMin.Text = ""
                    lblAverage.Text = ""
                    lblMax.Text = ""
                    lblWgtAvg.Text = ""
                    lblGISStat.Text = ""
                    lblGISTot.Text = ""
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Records which column was right-clicked so the context-menu handlers know which column to act
    ''' on.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles DataGridView1.MouseDown
        Dim hti As System.Windows.Forms.DataGridView.HitTestInfo

        'Perform a hit test (to get the column)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            hti = DataGridView1.HitTest(e.X, e.Y)
            ' A right-click outside any column, such as on the row headers where the hit test
            ' returns -1, falls back to the first column.
            If hti.ColumnIndex > -1 Then
                ClickedColNum = hti.ColumnIndex
            Else
                ClickedColNum = 0
            End If

        End If

    End Sub

    Private Sub DataGridView1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.SelectionChanged

        ' As long as the main form isn't telling us to highlight selected
        ' grid cells to match the actual map, then this event must have been
        ' triggered by a user clicking a cell in the grid to select one
        ' or more rows, or by using the arrow keys on that grid.

        If Not _SelectingRowsExternally Then
            ' SelectingFromGrid is raised around the drawing call, so the map can tell that this
            ' selection came from the grid.
            BoundMap.SelectingFromGrid = True
            Dim SelList As DataGridViewSelectedRowCollection = DataGridView1.SelectedRows

            ' The label counts whole selected rows; cells selected without their whole row are not
            ' counted.
            tsLblSelected.Text = "Objects Selected: " & SelList.Count

            ' An empty grid selection does not clear the map's selection.
            If SelList.Count > 0 Then
                BoundMap.DrawSelectedObjectsFromDataGrid(_BoundLayer, SelList)
            End If
            BoundMap.SelectingFromGrid = False
        End If

    End Sub

    ''' <summary>
    ''' Rows are matched by the value in their GKT_IDX cell, not by their position. For example,
    ''' with ids {3,7} and grid rows holding 1, 3 and 7, the last two rows are selected, the first
    ''' is deselected, and the label reads "Objects Selected: 2".
    ''' </summary>
    Public Sub SetSelectedRows(ByVal SelectedIdx As List(Of Integer))

        'This function gets called by _boundMap after
        'it has processed a mouse-click on the map.
        'We need to update the grid to show the same
        'selected rows/cells as on the map control.

        _SelectingRowsExternally = True

        Dim ecount As Integer
        For Each dgr As DataGridViewRow In DataGridView1.Rows
            ' Every row must have a GKT_IDX column that converts to Int32; a missing column or
            ' text that is not a number throws.
            Dim idx As Integer = Convert.ToInt32(dgr.Cells("GKT_IDX").Value)

            ' List.Contains scans the whole id list for each row, so the work grows with rows
            ' times ids.
            If SelectedIdx.Contains(idx) Then
                dgr.Selected = True
                ecount += 1
            Else
                dgr.Selected = False

            End If
        Next

        tsLblSelected.Text = "Objects Selected: " & ecount

        ' The guard is reset to False, not to the value it had before this call.
        _SelectingRowsExternally = False

    End Sub


    'Perform DB query
    Private Sub tsbRunQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbRunQuery.Click

        ' Acts on the column named in the field combo. The operation combo decides whether to
        ' filter rows with a DataTable.Select expression, overwrite the selected cells with one
        ' value, or apply + - * / to the selected numeric cells.
        Dim curidx As Integer
        Dim delm, Str As String
        Dim RowList() As DataRow

        Dim SelectedIDX As New List(Of Integer)

        Dim SelList As DataGridViewSelectedRowCollection

        Dim colname As String = tsbCmbFields.Text
        Dim DC As DataColumn = dt.Columns(colname)
        Dim QueryFieldType As String

        If Not DC Is Nothing Then
            Dim DCType As String = DC.DataType.ToString
            ' Only String, DateTime and Boolean get their own category; every other column type,
            ' Int32 included, is treated as numeric.
            Select Case DCType
                Case "System.String"
                    QueryFieldType = "String"
                Case "System.DateTime"
                    QueryFieldType = "Date"
                Case "System.Boolean"
                    QueryFieldType = "Boolean"
                Case Else
                    QueryFieldType = "Numeric"
            End Select

            'Determine if we want to query for a value or if we want to perform a math operation
            Select Case tscboOperation.Text
                Case "Select By Query"

                    'Clear all selected objects in current layer, then do a query and draw the selected results
                    BoundMap.ClearSelectedObjects()
                    'Select delm

                    Select Case QueryFieldType
                        ' DataTable.Select expressions put date literals between # signs and
                        ' string literals between single quotes; numbers and Booleans are written
                        ' bare.
                        Case "Date"
                            delm = "#"
                        Case "Numeric"
                            delm = ""
                        Case "String"
                            delm = "'"
                        Case Else
                            delm = ""
                    End Select

                    Dim QueryValue As String = tsbcboValue.Text
                    If delm = "'" Then
                        ' An embedded quote is doubled so it stays inside the literal, for example
                        ' O'Neil becomes 'O''Neil'.
                        QueryValue = QueryValue.Replace("'", "''")
                    End If

                    ' For example, column NAME, operator = and value Main give [NAME] = 'Main',
                    ' and column AREA with > and 5 gives [AREA] > 5. The brackets allow column
                    ' names that contain spaces.
                    Str = "[" & colname & "] " & tsbOperator.Text & " " & delm & QueryValue & delm


                    'Check the String
                    Try
                        ' ClearSelectedObjects has already run, so an expression that fails here
                        ' shows the error and leaves nothing newly selected.
                        RowList = dt.Select(Str)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                        RowList = Nothing
                        Exit Sub
                    End Try

                    ' Each matching row must have a GKT_IDX value that converts to Int32.
                    For Each DR As DataRow In RowList
                        curidx = Convert.ToInt32(DR("GKT_IDX"))
                        SelectedIDX.Add(curidx)
                    Next

                    ' SetSelectedRows keeps the guard raised while it selects rows, so
                    ' SelectionChanged does not redraw the map; the redraw is done explicitly
                    ' below.
                    SetSelectedRows(SelectedIDX)
                    SelList = DataGridView1.SelectedRows

                    tsLblSelected.Text = "Objects Selected: " & SelList.Count

                    If SelList.Count > 0 Then

                        BoundMap.DrawSelectedObjectsFromDataGrid(_BoundLayer, SelList)

                    End If
                ' One value is written into the chosen column of each selected row, and the layer
                ' is marked dirty. Nothing is written to disk by this branch.
                Case "Update Selected Values"

                    '------------------------------------------------------
                    'Set the values of all selected cells to
                    'the newly entered value

                    Select Case QueryFieldType
                        Case "Date"
                            Try
                                ' The text is parsed as a DateTime first, so text that cannot be
                                ' read as a date fails before any cell changes; the value is then
                                ' stored back as text for the grid to convert.
                                Dim dval As String = Convert.ToDateTime(tsbcboValue.Text)
                                SelList = DataGridView1.SelectedRows

                                ' With no rows selected nothing changes and the layer is not
                                ' marked dirty.
                                If SelList.Count > 0 Then
                                    For Each DGV As DataGridViewRow In SelList
                                        DGV.Cells(colname).Value = dval

                                    Next
                                    Dim lyr As GK_DrawingLayer = _BoundMap.GetAccessToDrawing(_BoundLayer)
                                    If Not lyr Is Nothing Then
                                        lyr.IsDirty = True
                                    End If
                                End If
                            Catch ex As Exception
                                MessageBox.Show("The text entered for the new values cannot be converted to a date.")
                            End Try

                        Case "Numeric"
                            Try
                                ' Convert.ToDouble keeps about fifteen significant digits, so whole
                                ' numbers of more than seven digits are stored unrounded.
                                Dim nval As String = Convert.ToDouble(tsbcboValue.Text)
                                ' The parse above runs before any cell is touched, so a bad number
                                ' leaves every row unchanged.
                                SelList = DataGridView1.SelectedRows
                                If SelList.Count > 0 Then
                                    For Each DGV As DataGridViewRow In SelList
                                        DGV.Cells(colname).Value = nval

                                    Next
                                    Dim lyr As GK_DrawingLayer = _BoundMap.GetAccessToDrawing(_BoundLayer)
                                    If Not lyr Is Nothing Then
                                        lyr.IsDirty = True
                                    End If
                                End If
                            Catch ex As Exception
                                MessageBox.Show("The text entered for the new values cannot be converted to a number.")
                            End Try
                        ' Any text is accepted as it is, with no conversion and no error message.
                        Case "String"
                            Dim sval As String = tsbcboValue.Text
                            SelList = DataGridView1.SelectedRows
                            If SelList.Count > 0 Then
                                For Each DGV As DataGridViewRow In SelList
                                    DGV.Cells(colname).Value = sval
                                Next
                            End If

                            ' In the string case the layer is marked dirty even when no row is
                            ' selected.
                            Dim lyr As GK_DrawingLayer = _BoundMap.GetAccessToDrawing(_BoundLayer)
                            If Not lyr Is Nothing Then
                                lyr.IsDirty = True
                            End If

                    End Select


                    '------------------------------------------------------
                Case "Math Operation On Selected"
                    '------------------------------------------------------
                    'Perform Math Operation on Selected DB Values
                    '------------------------------------------------------
                    'Check if Numeric
                    'In the selected range, each cell will go through the math operation 
                    Dim MathOp As String = tsbOperator.Text
                    ' Only numeric columns are changed; String, Date and Boolean columns are left
                    ' as they are, with no message.
                    Select Case QueryFieldType
                        Case "Numeric"
                            Dim dval As String
                            Try
                                ' The operand is parsed once before the loop, and text that is not
                                ' a number ends the handler before any cell changes.
                                dval = Convert.ToSingle(tsbcboValue.Text)
                            Catch ex As Exception
                                MessageBox.Show("The text entered for the new values cannot be converted to a number.")
                                Exit Sub
                            End Try
                            Dim newStr As String
                            SelList = DataGridView1.SelectedRows
                            If SelList.Count > 0 Then
                                For Each DGV As DataGridViewRow In SelList
                                    ' Empty cells are skipped. Single division by zero gives
                                    ' Infinity or NaN, not an exception. For example, a value of 10
                                    ' with the operator / and 4 stores "2.5".
                                    If IsDBNull(DGV.Cells(colname).Value) Then Continue For
                                    ' A cell whose content cannot be converted by CSng throws
                                    ' here, after earlier rows in the selection have already been
                                    ' changed.
                                    Dim ov As Single = CSng(DGV.Cells(colname).Value)
                                    Select Case MathOp
                                        Case "+"
                                            newStr = CStr(ov + dval)

                                        Case "-"
                                            newStr = CStr(ov - dval)
                                        Case "*"
                                            newStr = CStr(ov * dval)
                                        Case "/"
                                            newStr = CStr(ov / dval)
                                        ' An operator other than the four listed writes the cell's
                                        ' own value back unchanged.
                                        Case Else
                                            newStr = CStr(ov)
                                    End Select

                                    DGV.Cells(colname).Value = newStr
                                Next

                                Dim lyr As GK_DrawingLayer = _BoundMap.GetAccessToDrawing(_BoundLayer)
                                If Not lyr Is Nothing Then
                                    lyr.IsDirty = True
                                End If
                            End If

                        Case Else
                            'String and unknown cases will not perform math operations

                    End Select
            End Select
        Else
            System.Windows.Forms.MessageBox.Show("Column Name Not Found")
        End If

    End Sub

    ''' <summary>
    ''' Adds a column only when the source is a shapefile table, then rewrites the whole table to
    ''' the bound .dbf file. For example, xNumeric with DecPoints 0 gives an Int32 column and
    ''' DecPoints 2 gives a Single column, both defaulting to 0. Types not listed become String.
    ''' </summary>
    Public Sub AddField(ByVal FieldName As String, ByVal DType As dbaseDataTypes, ByVal FieldWidth As Integer, ByVal DecPoints As Integer)
        Select Case SourceDBType
            Case DataBaseSource.dBaseIV
                Dim DC As DataColumn = New DataColumn
                DC.ColumnName = FieldName

                Dim CurType As System.Type
                Dim DefVal As Object

                Select Case DType
                    Case dbaseDataTypes.xDate
                        CurType = System.Type.GetType("System.DateTime")
                        ' The date default is the moment the column is added, and the existing
                        ' rows receive it when the column is added to the table.
                        DefVal = DateTime.Now
                        DC.MaxLength = FieldWidth
                    Case dbaseDataTypes.xCharacter
                        CurType = System.Type.GetType("System.String")
                        DefVal = ""
                        ' For text fields the width limits how many characters a cell can hold.
                        DC.MaxLength = FieldWidth
                    Case dbaseDataTypes.xLogical
                        CurType = System.Type.GetType("System.Boolean")
                        DefVal = False
                    Case dbaseDataTypes.xNumeric
                        If DecPoints = 0 Then
                            CurType = System.Type.GetType("System.Int32")
                            DefVal = 0
                        Else
                            CurType = System.Type.GetType("System.Single")
                            DefVal = 0
                        End If
                    Case Else
                        CurType = System.Type.GetType("System.String")
                        DefVal = ""
                End Select

                DC.ColumnName = FieldName
                DC.DataType = CurType
                DC.DefaultValue = DefVal
                ' Adding a column whose name is already in the table throws, and nothing here
                ' catches it.
                dt.Columns.Add(DC)
                DataGridView1.Refresh()

                Dim dbf As New dBaseIV
                ' The whole table is written again, not just the new column.
                dbf.SaveDataTableToDBaseIV(_BoundFile, dt, True)


        End Select
    End Sub

    ''' <summary>
    ''' Changes only the display format of the right-clicked column; the stored values stay as they
    ''' are. "N0" shows 1234.56 as 1,235 under an English culture.
    ''' </summary>
    Private Sub NoDecPointToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoDecPointToolStripMenuItem.Click
        Dim DC As DataColumn = dt.Columns(ClickedColNum)
        Dim DataColumnName As String = dt.Columns(ClickedColNum).ColumnName
        Dim StringDataColumnType As String = dt.Columns(ClickedColNum).DataType.ToString
        DataGridView1.Columns(DataColumnName).DefaultCellStyle.Format = "N0"
        DataGridView1.Refresh()
    End Sub

    ''' <summary>
    ''' "N1" shows one decimal place with group separators, for example 1234.56 as 1,234.6 under an
    ''' English culture.
    ''' </summary>
    Private Sub MenuItemFormat1DecPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemFormat1DecPoint.Click
        Dim DC As DataColumn = dt.Columns(ClickedColNum)
        Dim DataColumnName As String = dt.Columns(ClickedColNum).ColumnName
        Dim StringDataColumnType As String = dt.Columns(ClickedColNum).DataType.ToString
        DataGridView1.Columns(DataColumnName).DefaultCellStyle.Format = "N1"
        DataGridView1.Refresh()
    End Sub

    ''' <summary>
    ''' "N2" shows two decimal places, for example 1234.5 as 1,234.50 under an English culture.
    ''' </summary>
    Private Sub MenuItemFormat2DecPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemFormat2DecPoint.Click
        Dim DataColumnName As String = dt.Columns(ClickedColNum).ColumnName
        Dim StringDataColumnType As String = dt.Columns(ClickedColNum).DataType.ToString
        DataGridView1.Columns(DataColumnName).DefaultCellStyle.Format = "N2"
        DataGridView1.Refresh()
    End Sub

    ''' <summary>
    ''' "d" is the short date pattern of the current culture; it applies only to cells that hold
    ''' DateTime values.
    ''' </summary>
    Private Sub ToolStripMenuItemFormatDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemFormatDate.Click
        Dim DataColumnName As String = dt.Columns(ClickedColNum).ColumnName
        Dim StringDataColumnType As String = dt.Columns(ClickedColNum).DataType.ToString
        DataGridView1.Columns(DataColumnName).DefaultCellStyle.Format = "d"
        DataGridView1.Refresh()
    End Sub

    ''' <summary>
    ''' "N3" shows three decimal places in the right-clicked column.
    ''' </summary>
    Private Sub DecPointToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DecPointToolStripMenuItem.Click
        Dim DataColumnName As String = dt.Columns(ClickedColNum).ColumnName
        Dim StringDataColumnType As String = dt.Columns(ClickedColNum).DataType.ToString
        DataGridView1.Columns(DataColumnName).DefaultCellStyle.Format = "N3"
        DataGridView1.Refresh()
    End Sub

    ''' <summary>
    ''' "N4" shows four decimal places in the right-clicked column.
    ''' </summary>
    Private Sub DecPointToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DecPointToolStripMenuItem1.Click
        Dim DataColumnName As String = dt.Columns(ClickedColNum).ColumnName
        Dim StringDataColumnType As String = dt.Columns(ClickedColNum).DataType.ToString
        DataGridView1.Columns(DataColumnName).DefaultCellStyle.Format = "N4"
        DataGridView1.Refresh()
    End Sub

    ''' <summary>
    ''' "N5" shows five decimal places in the right-clicked column.
    ''' </summary>
    Private Sub DecPointToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DecPointToolStripMenuItem2.Click
        Dim DataColumnName As String = dt.Columns(ClickedColNum).ColumnName
        Dim StringDataColumnType As String = dt.Columns(ClickedColNum).DataType.ToString
        DataGridView1.Columns(DataColumnName).DefaultCellStyle.Format = "N5"
        DataGridView1.Refresh()
    End Sub

    ''' <summary>
    ''' An empty format removes any earlier format choice, so the grid's default display is used
    ''' again.
    ''' </summary>
    Private Sub NoneToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoneToolStripMenuItem.Click
        Dim DataColumnName As String = dt.Columns(ClickedColNum).ColumnName
        Dim StringDataColumnType As String = dt.Columns(ClickedColNum).DataType.ToString
        DataGridView1.Columns(DataColumnName).DefaultCellStyle.Format = ""
        DataGridView1.Refresh()

    End Sub

    ''' <summary>
    ''' Renames the right-clicked column of a shapefile table and saves the whole table again.
    ''' Renaming to a name that another column already has makes the DataTable throw.
    ''' </summary>
    Private Sub RenameColumnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenameColumnToolStripMenuItem.Click
        Select Case SourceDBType
            Case DataBaseSource.dBaseIV
                Dim Dbin As New DialogInputBox
                Dim fieldname As String = dt.Columns(ClickedColNum).ColumnName

                Dbin.SetCaptions(" Rename '" + fieldname + "' to :", "Rename Column", fieldname, False, False)
                Dim Response As DialogResult = Dbin.ShowDialog()
                Dbin.Dispose()
                ' Cancelling leaves the table and the file as they are.
                If Response <> DialogResult.OK Then Exit Sub

                Dim newname As String = Dbin.Value
                dt.Columns(ClickedColNum).ColumnName = newname
                DataGridView1.Refresh()

                Dim dbf As New dBaseIV
                dbf.SaveDataTableToDBaseIV(_BoundFile, dt, True)
        End Select
    End Sub

    ''' <summary>
    ''' The field-definition dialog is given this control so that it can act on the bound table.
    ''' </summary>
    Private Sub AddColumnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddColumnToolStripMenuItem.Click
        Dim Ddef As New DialogDBFieldDef
        Ddef.SetCallForm_UserControlDB(Me)
        Ddef.ShowDialog()
        Ddef.Dispose()
    End Sub

    ''' <summary>
    ''' Deletes the right-clicked column of a shapefile table after the user confirms, then saves
    ''' the table. Columns whose names start with GKT_ are skipped without any message; StartsWith
    ''' is case-sensitive and is not affected by Option Compare Text.
    ''' </summary>
    Private Sub DeleteColumnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteColumnToolStripMenuItem.Click
        Dim dbf As New dBaseIV
        Select Case SourceDBType

            Case DataBaseSource.dBaseIV
                Dim fieldname As String = dt.Columns(ClickedColNum).ColumnName

                If Not fieldname.StartsWith("GKT_") Then

                    ' The default button is No, so pressing Enter does not delete the column.
                    Dim Response As DialogResult = MessageBox.Show("Do you really want to delete the column '" + fieldname + "'?", "Delete Column", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)

                    Select Case Response
                        Case System.Windows.Forms.DialogResult.Yes
                            Console.WriteLine("Deleted " + fieldname)

                            ' Only the Yes answer changes the table or the file; No and Cancel
                            ' only write a console line.
                            dt.Columns.Remove(fieldname)
                            DataGridView1.Refresh()
                            dbf.SaveDataTableToDBaseIV(_BoundFile, dt, True)
                            dbf = Nothing
                        Case System.Windows.Forms.DialogResult.No
                            Console.WriteLine("Not Deleted " + fieldname)
                        Case System.Windows.Forms.DialogResult.Cancel
                            Console.WriteLine("Canceled Delete " + fieldname)

                    End Select
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Copies the right-clicked column into a new column of the same type, added at the end of the
    ''' table, then saves the table. The suggested name adds "_2", so a column POP is offered as
    ''' POP_2.
    ''' </summary>
    Private Sub CreateCopyOfColumnToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateCopyOfColumnToolStripMenuItem.Click
        Select Case SourceDBType
            Case DataBaseSource.dBaseIV
                Dim Dbin As New DialogInputBox
                Dim fieldname As String = dt.Columns(ClickedColNum).ColumnName
                Dim fieldtype As System.Type = dt.Columns(ClickedColNum).DataType

                Dbin.SetCaptions("Create a Copy of '" + fieldname + "' to new column named:", "Create Copy of Column", fieldname + "_2", False, False)
                Dim Response As DialogResult = Dbin.ShowDialog()
                Dbin.Dispose()
                If Response <> DialogResult.OK Then Exit Sub

                Dim fname As String = Dbin.Value
                ' A name that is already taken makes Add throw before any values are copied.
                dt.Columns.Add(fname, fieldtype)

                Dim oldfldnum As Integer = dt.Columns(ClickedColNum).Ordinal
                Dim newfldnum As Integer = dt.Columns(fname).Ordinal

                ' Values are copied row by row using ordinals found once before the loop.
                For Each dr As DataRow In dt.Rows
                    dr(newfldnum) = dr(oldfldnum)
                Next

                DataGridView1.Refresh()
                Dim dbf As New dBaseIV
                dbf.SaveDataTableToDBaseIV(_BoundFile, dt, True)
        End Select


    End Sub

    Private Sub tsbRunQuery_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbRunQuery.Click

    End Sub

    ''' <summary>
    ''' The grid is unbound while the map deletes its selected objects and is then bound to dt
    ''' again, so it shows the remaining rows. The guard keeps the selection changes caused by
    ''' rebinding from reaching the map.
    ''' </summary>
    Private Sub tsbDelete_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbDelete.Click
        _SelectingRowsExternally = True
        DataGridView1.DataSource = Nothing
        BoundMap.DeleteSelectedObjects()
        DataGridView1.DataSource = dt
        DataGridView1.Refresh()
        _SelectingRowsExternally = False
    End Sub

    ''' <summary>
    ''' When a new field is chosen, the operator list is rebuilt for the current operation and
    ''' column type, and the value combo is filled with that column's distinct values.
    ''' </summary>
    Private Sub tsbCmbFields_SelectedIndexChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbCmbFields.SelectedIndexChanged

        Dim CurColName As String = tsbCmbFields.Text

        Dim unique As System.Collections.ArrayList = New ArrayList()
        Dim vunique As Object
        Dim dval As Object

        ' Without a table, the value list is emptied and nothing else is set up.
        If dt Is Nothing Then
            tsbcboValue.ComboBox.DataSource = Nothing
            tsbcboValue.ComboBox.Refresh()
            Return
        End If
        Dim DC As DataColumn = dt.Columns(CurColName)
        If DC Is Nothing Then Return

        Dim ColType As String = DC.DataType.ToString

        '*****************************************************
        'Set Possible Operators based on Column Type
        '*****************************************************
        Select Case tscboOperation.Text
            Case "Select By Query"
                Select Case ColType
                    Case "System.String"
                        tsbOperator.Items.Clear()
                        tsbOperator.Items.Add("=")
                        tsbOperator.Items.Add("<>")
                        tsbOperator.SelectedIndex = 0
                    Case "System.Date"
                        tsbOperator.Items.Clear()
                        tsbOperator.Items.Add(">")
                        tsbOperator.Items.Add(">=")
                        tsbOperator.Items.Add("<>")
                        tsbOperator.Items.Add("=")
                        tsbOperator.Items.Add("<=")
                        tsbOperator.Items.Add("<")
                        tsbOperator.SelectedIndex = 0
                    Case Else
                        tsbOperator.Items.Clear()
                        tsbOperator.Items.Add(">")
                        tsbOperator.Items.Add(">=")
                        tsbOperator.Items.Add("<>")
                        tsbOperator.Items.Add("=")
                        tsbOperator.Items.Add("<=")
                        tsbOperator.Items.Add("<")
                        tsbOperator.SelectedIndex = 0

                End Select
            ' Updating only ever assigns a value, so "=" is the only operator offered.
            Case "Update Selected Values"
                With tsbOperator
                    .Items.Clear()
                    .Items.Add("=")
                    .SelectedIndex = 0
                End With

            Case "Math Operation On Selected"
                Select Case ColType
                    Case "System.String"
                        tsbOperator.Items.Clear()
                        tsbOperator.Items.Add("=")
                        tsbOperator.Items.Add("<>")
                        tsbOperator.SelectedIndex = 0
                        tsbOperator.Items.Clear()

                    Case "System.Date"
                        tsbOperator.Items.Clear()
                        tsbOperator.Items.Add(">")
                        tsbOperator.Items.Add(">=")
                        tsbOperator.Items.Add("<>")
                        tsbOperator.Items.Add("=")
                        tsbOperator.Items.Add("<=")
                        tsbOperator.Items.Add("<")
                        tsbOperator.SelectedIndex = 0
                        tsbOperator.Items.Clear()

                    ' For numeric columns the list is rebuilt, and in the end only the four
                    ' arithmetic operators remain.
                    Case Else
                        'ADD Math Operators
                        tsbOperator.Items.Clear()
                        tsbOperator.Items.Add(">")
                        tsbOperator.Items.Add(">=")
                        tsbOperator.Items.Add("<>")
                        tsbOperator.Items.Add("=")
                        tsbOperator.Items.Add("<=")
                        tsbOperator.Items.Add("<")
                        tsbOperator.SelectedIndex = 0

                        With tsbOperator
                            .Items.Clear()
                            .Items.Add("+")
                            .Items.Add("-")
                            .Items.Add("*")
                            .Items.Add("/")
                            .SelectedIndex = 0
                        End With
                End Select
        End Select

        '*****************************************************

        'load the values into the combo
        For Each DR As DataRow In dt.Rows
            vunique = DR(CurColName)
            ' Nulls are skipped for non-string columns; in string columns Convert.ToString turns
            ' DBNull into a blank entry.
            If IsDBNull(vunique) AndAlso ColType <> "System.String" Then Continue For
            Select Case ColType
                Case "System.Int32"
                    ' Values are converted to the column's own type so that equal values compare
                    ' as equal in Contains and sort in number order.
                    dval = Convert.ToInt32(vunique)
                Case "System.Single"
                    dval = Convert.ToSingle(vunique)
                Case "System.Double"
                    dval = Convert.ToDouble(vunique)
                Case "System.String"
                    dval = Convert.ToString(vunique)
                Case Else
                    dval = vunique
            End Select
            ' ArrayList.Contains uses Equals, so string matching here is case-sensitive even under
            ' Option Compare Text. For example, 3, 1, 3 become {3, 1}, then {1, 3} after sorting.
            If Not unique.Contains(dval) Then unique.Add(dval)
        Next
        unique.Sort()

        ' The distinct values are bound as the list, so the user can pick an existing value or
        ' type a new one.
        tsbcboValue.ComboBox.DataSource = unique
        tsbcboValue.ComboBox.Refresh()

    End Sub

    ''' <summary>
    ''' Each click on the operator combo rebuilds its list from the operation alone, without the
    ''' column type, and selects the first item, so an operator chosen earlier goes back to the
    ''' first entry.
    ''' </summary>
    Private Sub tsbOperator_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbOperator.Click

        '*****************************************************
        'Set Possible Operators based on Column Type
        '*****************************************************
        Select Case tscboOperation.Text
            Case "Select By Query"
                With tsbOperator
                    .Items.Clear()
                    .Items.Add("<")
                    .Items.Add("=")
                    .Items.Add(">")
                    .Items.Add("<=")
                    .Items.Add(">=")
                    .SelectedIndex = 0
                End With

            Case "Update Selected Values"
                With tsbOperator
                    .Items.Clear()
                    .Items.Add("=")
                    .SelectedIndex = 0
                End With

            Case "Math Operation On Selected"
                With tsbOperator
                    .Items.Clear()
                    .Items.Add("+")
                    .Items.Add("-")
                    .Items.Add("*")
                    .Items.Add("/")
                    .SelectedIndex = 0
                End With

        End Select
        '*****************************************************
    End Sub


End Class
