' Edits the attribute table of one map layer in a grid and keeps the grid's row selection in step
' with the map's selection. BoundMap must be set before BoundLayer, because the BoundLayer setter
' uses it to fetch the layer's DataTable, choose the source kind from the file extension and fill
' the field list. Selection flows both ways: grid selection redraws the chosen objects on the map,
' while SetSelectedRows and the query runner select grid rows by GKT_IDX with
' _SelectingRowsExternally raised so the SelectionChanged handler does not echo them back. Toolbar
' actions select rows by a filter, overwrite a field, or apply arithmetic to it, and then mark the
' layer dirty. Column menu actions rewrite the whole table to the .dbf file and run only for
' shapefile layers. Option Compare Text makes the string tests in the Select Case blocks
' case-insensitive.
Option Compare Text

Imports System.Data.SqlClient
Imports System.IO

Public Class frmDBEdit
    ''' <summary>
    ''' Only dBaseIV has column-editing code below; for any other value the column menu handlers and
    ''' AddField do nothing.
    ''' </summary>
    Public Enum DataBaseSource
        dBaseIV = 0
        SQLServer = 1
        AccessMDB = 2
        GKYld = 3
    End Enum

    ''' <summary>
    ''' Starts as dBaseIV (0) and changes only when BoundLayer sees a recognised extension.
    ''' </summary>
    Private SourceDBType As DataBaseSource

    ''' <summary>
    ''' The table being edited. The grid, the query runner and the column menu handlers all work on
    ''' this same reference.
    ''' </summary>
    Private WithEvents dt As System.Data.DataTable
    ''' <summary>
    ''' Grid column index from the last right-click. The column menu handlers use it directly as a
    ''' DataTable column index, so they rely on the grid columns being in the table's column order.
    ''' </summary>
    Private ClickedColNum As Integer
    Private PrecSelect() As Integer
    Private bDirty As Boolean = False
    ''' <summary>
    ''' While True, grid SelectionChanged events are ignored, so selection changes made in code are
    ''' not sent back to the map.
    ''' </summary>
    Private _SelectingRowsExternally As Boolean
    Private QueryFieldType As String

    ''' <summary>
    ''' Path of the file the column menu handlers save to; it is set from the layer name in
    ''' BoundLayer.
    ''' </summary>
    Private _BoundFile As String
    Private _BoundLayer As String
    Private WithEvents _BoundMap As MapDisplayControl
    Public Property BoundMap() As MapDisplayControl
        Get
            Return _BoundMap
        End Get
        Set(ByVal Value As MapDisplayControl)
            _BoundMap = Value
        End Set
    End Property

    ''' <summary>
    ''' Binding entry point: this setter rebuilds the field list, the grid binding and the source
    ''' type for the named layer.
    ''' </summary>
    Public Property BoundLayer() As String
        Get
            Return _BoundLayer
        End Get
        Set(ByVal Value As String)
            tsbCmbFields.Items.Clear()

            _BoundLayer = Value
            ' Raised for the whole rebind, so selection events fired while the grid reloads do not
            ' redraw the map.
            _SelectingRowsExternally = True
            Dim dLayer As GK_DrawingLayer = _BoundMap.GetAccessToDrawing(_BoundLayer)

            ' If the layer lookup returns Nothing, dt keeps the table it already held and the grid
            ' is bound to that.
            If dLayer IsNot Nothing Then
                dt = dLayer.LayerDataTable
            End If
            ' Example: "roads.shp" becomes SHP, so the source is dBaseIV and the save target is
            ' "roads.dbf". A .GKT_YLD layer keeps its own path. Any other extension leaves both
            ' SourceDBType and _BoundFile unchanged.
            Select Case System.IO.Path.GetExtension(_BoundLayer).ToUpper
                Case ".GKT_YLD"
                    SourceDBType = DataBaseSource.GKYld
                    _BoundFile = System.IO.Path.ChangeExtension(_BoundLayer, ".GKT_YLD")
                Case ".SHP"
                    SourceDBType = DataBaseSource.dBaseIV
                    _BoundFile = System.IO.Path.ChangeExtension(_BoundLayer, ".dbf")
            End Select

            Dim cf As Font
            cf = New Font("Microsoft Sans Serif", 8, FontStyle.Regular)
            Dim ThisColumn As DataColumn

            DataGridView1.Text = dt.TableName
            With DataGridView1
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .DataSource = dt
                .MultiSelect = True
                .Font = cf
                .RowTemplate.Height = 18
            End With
            ' dt is replaced after the grid was bound. The field list and all later edits use the
            ' table returned here.
            dt = BoundMap.GetAccessToLayerDataTable(_BoundLayer)
            For Each ThisColumn In dt.Columns
                tsbCmbFields.Items.Add(ThisColumn.ColumnName)
            Next
            ' Choosing the first operation fires tscboOperation_SelectedIndexChanged if the index
            ' changes, and that fills the operator list.
            tscboOperation.SelectedIndex = 0

            ' Lets queued grid events run while the suppression flag is still set, so they are
            ' dropped.
            Application.DoEvents()
            _SelectingRowsExternally = False


        End Set
    End Property

    Public Property SelectingRowsExternally() As Boolean
        Get
            Return _SelectingRowsExternally
        End Get
        Set(ByVal Value As Boolean)
            _SelectingRowsExternally = Value
        End Set
    End Property

    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        Dim hti As DataGridView.HitTestInfo

        ' Only a right-click records a column. A click outside any column (index -1) falls back to
        ' column 0.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            hti = DataGridView1.HitTest(e.X, e.Y)

            If hti.ColumnIndex > -1 Then
                ClickedColNum = hti.ColumnIndex
            Else
                ClickedColNum = 0
            End If
        End If
    End Sub

    Private Sub DataGridView1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.SelectionChanged
        If _SelectingRowsExternally = True Then
            Exit Sub
        End If
        ' The map's SelectingFromGrid flag is raised for the duration of the redraw and lowered
        ' afterwards.
        BoundMap.SelectingFromGrid = True
        Dim br As DataGridViewSelectedRowCollection = Me.DataGridView1.SelectedRows
        tsLblSelected.Text = "Objects Selected: " & br.Count
        ' With nothing selected, only the counter label changes and the map is not redrawn.
        If br.Count > 0 Then
            BoundMap.DrawSelectedObjectsFromDataGrid(_BoundLayer, br)
        End If
        BoundMap.SelectingFromGrid = False
    End Sub

    Private Sub tsbDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDelete.Click
        ' Delete selected rows
        _SelectingRowsExternally = True
        ' The grid is detached while the map removes the selected objects, then bound again to the
        ' same table once the rows have changed.
        DataGridView1.DataSource = Nothing
        BoundMap.DeleteSelectedObjects()
        DataGridView1.DataSource = dt
        Me.DataGridView1.Refresh()
        _SelectingRowsExternally = False
    End Sub

    ''' <summary>
    ''' Selects exactly the grid rows whose GKT_IDX value is in SelectedIdx and clears all others.
    ''' Each row is checked against the list in turn, so the cost grows with rows times list length.
    ''' Duplicate IDs in the list have no extra effect.
    ''' </summary>
    Public Sub SetSelectedRows(ByVal SelectedIdx As List(Of Integer))
        Me._SelectingRowsExternally = True
        Dim SelectedRows As Integer
        For Each br As DataGridViewRow In DataGridView1.Rows
            ' Every grid row must have a GKT_IDX cell that converts to an integer.
            Dim RowID As Integer = Convert.ToInt32(br.Cells("GKT_IDX").Value)
            If SelectedIdx.Contains(RowID) Then
                br.Selected = True
                SelectedRows += 1
            Else
                br.Selected = False
            End If
        Next
        ' The label counts matching rows. Example: IDs {4, 9} with only row 4 present gives
        ' "Objects Selected: 1".
        Me.tsLblSelected.Text = "Objects Selected: " & SelectedRows
        Me._SelectingRowsExternally = False
    End Sub

    ''' <summary>
    ''' Runs when a field is chosen. It fits the operator list to the field's type and the current
    ''' operation, then offers the field's distinct values in the value combo.
    ''' </summary>
    Private Sub tsbCmbFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbCmbFields.SelectedIndexChanged
        Dim colname As String
        colname = tsbCmbFields.Text

        Dim List_colValue As New ArrayList
        If dt IsNot Nothing Then
            Dim col As DataColumn
            col = dt.Columns(colname)
            If col IsNot Nothing Then
                Dim SelVals() As Integer
                Dim type_value As String
                Dim row As DataRow
                type_value = col.DataType.ToString()
                Dim value As Object
                ' Unlike tscboOperation_SelectedIndexChanged, this branch gives String fields only
                ' "=" and "<>", and other types six comparison operators.
                Select Case tscboOperation.Text
                    Case "Select By Query"
                        Select Case type_value
                            Case "System.String"
                                With tsbOperator

                                    .Items.Clear()
                                    .Items.Add("=")
                                    .Items.Add("<>")
                                    .SelectedIndex = 0

                                End With
                                QueryFieldType = "String"
                            Case "System.Date"
                                With tsbOperator
                                    .Items.Clear()
                                    .Items.Add(">")
                                    .Items.Add(">=")
                                    .Items.Add("<>")
                                    .Items.Add("=")
                                    .Items.Add("<=")
                                    .Items.Add("<")
                                    .SelectedIndex = 0
                                End With
                                QueryFieldType = "Date"
                            Case Else
                                With tsbOperator
                                    .Items.Clear()
                                    .Items.Add(">")
                                    .Items.Add(">=")
                                    .Items.Add("<>")
                                    .Items.Add("=")
                                    .Items.Add("<=")
                                    .Items.Add("<")
                                    .SelectedIndex = 0
                                End With
                                QueryFieldType = "Numeric"
                        End Select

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

                ' Builds the distinct value list. Example: an Int32 column holding 3, 1, null, 3
                ' yields 1, 3 after Sort, because nulls are skipped and repeats are filtered.
                For Each row In dt.Rows
                    value = row.Item(colname)
                    If IsDBNull(value) AndAlso type_value <> "System.String" Then
                        Continue For
                    End If
                    Select Case type_value
                        Case "System.Int32"
                            ' Null cells are left out of the list, except in String columns.
                            value = Convert.ToInt32(value)

                        Case "System.Single"
                            value = Convert.ToSingle(value)
                        Case "System.Double"
                            value = Convert.ToDouble(value)
                        Case "System.String"
                            value = Convert.ToString(value)
                        Case Else
                            value = value
                    End Select
                    ' ArrayList.Contains compares each new value with all earlier ones, so the
                    ' work grows with the square of the number of distinct values.
                    If Not List_colValue.Contains(value) Then
                        List_colValue.Add(value)
                    End If
                Next
                ' All entries come from one column and so share a type, which lets the default
                ' comparer order them.
                List_colValue.Sort()
                tsbcboValue.ComboBox.DataSource = List_colValue
                tsbcboValue.ComboBox.Refresh()
            End If
        Else
            tsbcboValue.ComboBox.DataSource = Nothing
            tsbcboValue.ComboBox.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Resets the operator list whenever the operation changes. A later field choice replaces it
    ''' again with the type-specific list.
    ''' </summary>
    Private Sub tscboOperation_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tscboOperation.SelectedIndexChanged
        Dim s As String = tscboOperation.Text
        Select Case s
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
    End Sub

    ''' <summary>
    ''' Carries out the chosen toolbar operation on the field named in the field combo, using the
    ''' value and operator combos as arguments.
    ''' </summary>
    Private Sub tsbRunQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbRunQuery.Click
        Dim SelectedRows As New List(Of Integer)
        Dim queryStr As String
        Dim queryValue As String
        Dim stringValue As String
        Dim strOperator As String
        Dim fieldName As String
        fieldName = tsbCmbFields.Text
        Dim colQuery As DataColumn = dt.Columns(fieldName)
        If colQuery IsNot Nothing Then
            Dim type_value As String
            type_value = colQuery.DataType.ToString()
            Dim QueryType As String
            ' Column type picks how the value is quoted or parsed. Boolean gets its own kind and
            ' every other non-string, non-date type counts as Numeric.
            Select Case type_value
                Case "System.String"
                    QueryType = "String"

                Case "System.DateTime"
                    QueryType = "Date"
                Case "System.Boolean"
                    QueryType = "Boolean"
                Case Else
                    QueryType = "Numeric"
            End Select
            Select Case tscboOperation.Text
                Case "Select By Query"
                    ' The map's previous selection is cleared before the new filter result is
                    ' applied.
                    BoundMap.ClearSelectedObjects()
                    Select Case QueryType
                        Case "Date"
                            queryValue = "#"
                        Case "Numeric"

                            queryValue = ""


                        Case "String"
                            queryValue = "'"
                        Case Else
                            queryValue = ""
                    End Select
                    Dim filterText As String = tsbcboValue.Text
                    ' Single quotes are doubled so a value such as O'Neil stays inside the quoted
                    ' literal.
                    If QueryType = "String" Then
                        filterText = filterText.Replace("'", "''")
                    End If
                    ' Builds a DataTable.Select filter. Example: field NAME, operator "=", value
                    ' O'Neil gives "NAME = 'O''Neil'"; POP, ">", 500 gives "POP > 500"; a date is
                    ' wrapped in #. The field name goes in unbracketed, so it must be valid as a
                    ' bare name in the filter syntax.
                    queryStr = fieldName & " " & tsbOperator.Text & " " & queryValue & filterText & queryValue
                    For Each row As DataRow In dt.Select(queryStr)
                        Dim s As Integer
                        s = Convert.ToInt32(row.Item("GKT_IDX"))
                        SelectedRows.Add(s)
                    Next
                    ' SetSelectedRows suppresses SelectionChanged, so the map redraw has to be
                    ' triggered explicitly just below.
                    SetSelectedRows(SelectedRows)
                    Dim br As DataGridViewSelectedRowCollection = Me.DataGridView1.SelectedRows
                    tsLblSelected.Text = "Objects Selected: " & br.Count
                    If br.Count > 0 Then
                        BoundMap.DrawSelectedObjectsFromDataGrid(_BoundLayer, br)
                    End If

                ' Writes the value text into the chosen field of every selected row. Boolean
                ' fields match no branch here, so nothing changes for them.
                Case "Update Selected Values"
                    Select Case QueryType
                        Case "Date"
                            Try
                                ' The parsed date is stored back into a String variable, so the
                                ' cell receives text that the column must convert again.
                                stringValue = Convert.ToDateTime(tsbcboValue.Text)

                                Dim br As DataGridViewSelectedRowCollection = Me.DataGridView1.SelectedRows
                                If br.Count > 0 Then
                                    For Each brow As DataGridViewRow In br
                                        brow.Cells(fieldName).Value = stringValue
                                    Next
                                    ' The layer is marked dirty only when at least one row was
                                    ' changed.
                                    Dim dLayer As GK_DrawingLayer = _BoundMap.GetAccessToDrawing(_BoundLayer)
                                    If dLayer IsNot Nothing Then
                                        dLayer.IsDirty = True
                                    End If
                                End If
                            Catch ex As Exception
                                MessageBox.Show("The text entered for the new values cannot " _
                                                & "be converted to a date.")
                            End Try
                        Case "Numeric"
                            Try
                                ' The value passes through Double, so about 15 significant
                                ' digits survive. For example, "123456789" stays "123456789".
                                stringValue = Convert.ToDouble(tsbcboValue.Text)

                                Dim br As DataGridViewSelectedRowCollection = Me.DataGridView1.SelectedRows
                                If br.Count > 0 Then
                                    For Each brow As DataGridViewRow In br
                                        brow.Cells(fieldName).Value = stringValue
                                    Next
                                    Dim dLayer As GK_DrawingLayer = _BoundMap.GetAccessToDrawing(_BoundLayer)
                                    If dLayer IsNot Nothing Then
                                        dLayer.IsDirty = True
                                    End If
                                End If
                            Catch ex As Exception
                                MessageBox.Show("The text entered for the new values cannot " _
                                                & "be converted to a number.")
                            End Try
                        Case "String"
                            stringValue = tsbcboValue.Text
                            Dim br As DataGridViewSelectedRowCollection = Me.DataGridView1.SelectedRows
                            If br.Count > 0 Then
                                For Each brow As DataGridViewRow In br
                                    brow.Cells(fieldName).Value = stringValue
                                Next
                            End If
                            ' Unlike the Date and Numeric branches, the layer is marked dirty here
                            ' even when no rows are selected.
                            Dim dLayer As GK_DrawingLayer = _BoundMap.GetAccessToDrawing(_BoundLayer)
                            If dLayer IsNot Nothing Then
                                dLayer.IsDirty = True
                            End If

                    End Select
                ' Applies arithmetic to the selected rows' field. Non-numeric fields and
                ' unparsable values stop the operation before any cell is touched.
                Case "Math Operation On Selected"
                    strOperator = tsbOperator.Text
                    If QueryType = "Numeric" Then
                        Try

                            stringValue = Convert.ToSingle(tsbcboValue.Text)

                        Catch ex As Exception
                            MessageBox.Show("The text entered for the new values cannot " _
                                                & "be converted to a number.")
                            Exit Sub
                        End Try
                    Else
                        Exit Sub
                    End If
                    Dim br As DataGridViewSelectedRowCollection = Me.DataGridView1.SelectedRows
                    If br.Count > 0 Then
                        For Each brow As DataGridViewRow In br
                            Dim dTemp As Single
                            ' Null cells are skipped and keep their null.
                            If IsDBNull(brow.Cells(fieldName).Value) Then
                                Continue For
                            End If
                            dTemp = brow.Cells(fieldName).Value
                            Select Case strOperator
                                Case "+"
                                    ' Because stringValue is a String, each operator first
                                    ' converts it back to a number. Example: cell 10, operator
                                    ' "*", value "2.5" gives 25. Dividing by "0" gives infinity
                                    ' rather than an error.
                                    queryValue = dTemp + stringValue
                                Case "-"
                                    queryValue = dTemp - stringValue
                                Case "*"
                                    queryValue = dTemp * stringValue
                                Case "/"
                                    queryValue = dTemp / stringValue
                                Case Else
                                    queryValue = dTemp
                            End Select
                            brow.Cells(fieldName).Value = queryValue
                        Next
                        Dim dLayer As GK_DrawingLayer = _BoundMap.GetAccessToDrawing(_BoundLayer)
                        If dLayer IsNot Nothing Then
                            dLayer.IsDirty = True
                        End If
                    End If

            End Select
        Else
            MessageBox.Show("Column Name Not Found")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Renames the right-clicked column, then saves the whole table to the bound .dbf file.
    ''' Cancelling the dialog leaves the table unchanged.
    ''' </summary>
    Private Sub mnuRenameColumn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RenameColumnToolStripMenuItem.Click

        Select Case SourceDBType
            Case DataBaseSource.dBaseIV
                Dim InpValue As New DialogInputBox()
                Dim curColumnName As String = dt.Columns(ClickedColNum).ColumnName
                InpValue.SetCaptions(" Rename '" & curColumnName & "' to :", "Rename Column", curColumnName, False, False)
                Dim Response As DialogResult = InpValue.ShowDialog()
                InpValue.Dispose()
                If Response <> DialogResult.OK Then Exit Sub


                Dim newName As String = InpValue.Value
                dt.Columns(ClickedColNum).ColumnName = newName
                DataGridView1.Refresh()
                Dim db As New dBaseIV
                db.SaveDataTableToDBaseIV(_BoundFile, dt, True)

        End Select

    End Sub

    ''' <summary>
    ''' ShowDialog blocks until the field dialog closes, and its result is not checked here.
    ''' </summary>
    Private Sub mnuAddColumn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddColumnToolStripMenuItem.Click
        Dim DlgField As New DialogDBFieldDef
        DlgField.SetCallForm_DBFEdit(Me)
        DlgField.ShowDialog()
        DlgField.Dispose()

    End Sub

    ''' <summary>
    ''' Adds a column built from a dBase field definition and saves the table. For other source
    ''' types nothing happens.
    ''' </summary>
    Public Sub AddField(ByVal FieldName As String, ByVal DType As dbaseDataTypes, ByVal FieldWidth As Integer, ByVal DecPoints As Integer)
        Select Case SourceDBType
            Case DataBaseSource.dBaseIV
                Dim NewColumn As New DataColumn
                Dim nType As System.Type
                Dim newVal As Object

                NewColumn.ColumnName = FieldName
                ' Mapping: Date becomes DateTime defaulting to the time the column is added;
                ' Character becomes String limited to FieldWidth; Logical becomes Boolean False;
                ' Numeric becomes Int32 0 when DecPoints is 0, otherwise Single 0; anything else
                ' becomes String.
                Select Case DType


                    Case dbaseDataTypes.xDate
                        nType = System.Type.GetType("System.DateTime")
                        newVal = Date.Now
                        NewColumn.MaxLength = FieldWidth
                    Case dbaseDataTypes.xCharacter
                        nType = System.Type.GetType("System.String")
                        NewColumn.MaxLength = FieldWidth
                        newVal = ""

                    Case dbaseDataTypes.xLogical
                        nType = System.Type.GetType("System.Boolean")
                        newVal = False

                    Case dbaseDataTypes.xNumeric
                        ' Example: width 10 with 2 decimals gives a Single column. Width and
                        ' decimals are not kept on numeric columns in the table.
                        If DecPoints = 0 Then
                            nType = System.Type.GetType("System.Int32")

                            newVal = New Integer
                        Else
                            nType = System.Type.GetType("System.Single")

                            newVal = 0
                        End If

                    Case Else
                        nType = System.Type.GetType("System.String")
                        newVal = ""
                End Select
                NewColumn.ColumnName = FieldName
                NewColumn.DataType = nType
                ' When the column is added, existing rows take this default value.
                NewColumn.DefaultValue = newVal
                dt.Columns.Add(NewColumn)
                DataGridView1.Refresh()
                Dim db As New dBaseIV
                db.SaveDataTableToDBaseIV(_BoundFile, dt, True)
        End Select

    End Sub

    Private Sub mnuDeleteColumn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteColumnToolStripMenuItem.Click
        Dim db As New dBaseIV
        Select Case SourceDBType
            Case DataBaseSource.dBaseIV

                Dim name As String = dt.Columns(ClickedColNum).ColumnName
                ' Columns whose names start with "GKT_", such as GKT_IDX, cannot be deleted; the
                ' request is dropped without a message.
                If name.StartsWith("GKT_") Then
                    Exit Sub
                End If
                Dim result As DialogResult
                ' The second button (No) is the default, so pressing Enter does not delete.
                result = MessageBox.Show("Do you really want to delete the column '" & name & "'?", _
                                         "Delete Column", MessageBoxButtons.YesNoCancel, _
                                         MessageBoxIcon.Question, _
                                         MessageBoxDefaultButton.Button2)

                Select Case result
                    ' Only Yes removes the column and rewrites the file. No and Cancel just log to
                    ' the console.
                    Case DialogResult.Yes
                        Console.WriteLine("Deleted " & name)
                        dt.Columns.Remove(name)
                        DataGridView1.Refresh()
                        db.SaveDataTableToDBaseIV(_BoundFile, dt, True)
                        db = Nothing
                    Case DialogResult.No
                        Console.WriteLine("Not Deleted " & name)

                    Case DialogResult.Cancel
                        Console.WriteLine("Canceled Delete " & name)

                End Select
        End Select
    End Sub

    Private Sub CreateCopyOfColumnToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateCopyOfColumnToolStripMenuItem.Click
        Select Case SourceDBType
            Case DataBaseSource.dBaseIV
                Dim InpValue As New DialogInputBox()
                Dim curColumnName As String = dt.Columns(ClickedColNum).ColumnName
                Dim tType As Type = dt.Columns(ClickedColNum).DataType
                ' Suggests "<name>_2". A name already in the table makes Columns.Add throw a
                ' DuplicateNameException.
                InpValue.SetCaptions("Create a Copy of '" & curColumnName & "' to new column named:", "Create Copy of Column", curColumnName & "_2", False, False)
                Dim Response As DialogResult = InpValue.ShowDialog()
                InpValue.Dispose()
                If Response <> DialogResult.OK Then Exit Sub
                Dim newName As String = InpValue.Value
                dt.Columns.Add(newName, tType)

                ' The new column is appended last. Values are copied by ordinal, row by row, with
                ' the same data type as the source.
                Dim iOrigin As Integer = dt.Columns(ClickedColNum).Ordinal
                Dim iDest As Integer = dt.Columns(newName).Ordinal
                For Each dRow As DataRow In dt.Rows
                    dRow(iDest) = dRow(iOrigin)

                Next

                DataGridView1.Refresh()
                Dim db As New dBaseIV
                db.SaveDataTableToDBaseIV(_BoundFile, dt, True)
        End Select

    End Sub
End Class
