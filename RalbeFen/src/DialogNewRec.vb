Option Compare Text

''' <summary>
''' Adds or edits the current record of an open dBase file (dBaseIV.UI_AddNew and UI_Edit).
''' It is DialogDBDisplayRec's record editor over a one-row table built from the fields; when
''' the user saves, each dBaseField.Value takes the typed text and dBaseIV.Update writes the
''' record (appended after UI_AddNew, written over the current one after UI_Edit).
''' </summary>
Public Class DialogNewRec
    Inherits DialogDBDisplayRec

    Private _Fields As dBaseFields
    Private _db As dBaseIV
    Private WithEvents _RecTable As DataTable

    ''' <summary>
    ''' Lists one line per field, in field order, with the field's current value (blank or zero
    ''' for a new record).
    ''' </summary>
    Public Overloads Sub LoadGridForEdit(ByVal Fields As dBaseFields, ByVal db As dBaseIV)
        _Fields = Fields
        _db = db
        Dim DT As New DataTable("Record")
        Dim DR As DataRow
        For Each fld As KeyValuePair(Of String, dBaseField) In Fields
            Dim dc As New DataColumn(fld.Key)
            ' The column types follow dBaseIV.GetDataTable, so the editor's key filters fit the
            ' field: numbers only for numeric fields, dates for date fields.
            ' A blank field starts at the same default as there: today, False, 0 or "".
            Select Case fld.Value.FieldDataType
                Case dbaseDataTypes.xDate
                    dc.DataType = GetType(Date)
                    dc.DefaultValue = Date.Today
                Case dbaseDataTypes.xLogical
                    dc.DataType = GetType(Boolean)
                    dc.DefaultValue = False
                Case dbaseDataTypes.xNumeric
                    If fld.Value.DecimalDigits = 0 Then dc.DataType = GetType(Integer) Else dc.DataType = GetType(Double)
                    dc.DefaultValue = 0
                Case Else
                    dc.DataType = GetType(String)
                    dc.DefaultValue = ""
            End Select
            DT.Columns.Add(dc)
        Next
        DR = DT.NewRow
        For Each fld As KeyValuePair(Of String, dBaseField) In Fields
            Try
                If fld.Value.Value IsNot Nothing AndAlso fld.Value.Value.ToString <> "" Then DR.Item(fld.Key) = fld.Value.Value
            Catch ex As Exception
                ' A stored value the column type cannot take is listed as blank.
            End Try
        Next
        DT.Rows.Add(DR)
        DT.AcceptChanges()
        _RecTable = DT
        MyBase.LoadGridForEdit(DT, 0)
    End Sub

    ''' <summary>
    ''' The editor's save commits the row; its values go to the fields and the record is written.
    ''' </summary>
    Private Sub _RecTable_RowChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles _RecTable.RowChanged
        If e.Action <> DataRowAction.Change Then Exit Sub
        For Each fld As KeyValuePair(Of String, dBaseField) In _Fields
            Dim v As Object = e.Row.Item(fld.Key)
            If v Is DBNull.Value Then
                fld.Value.Value = Nothing
            Else
                fld.Value.Value = v
            End If
        Next
        _db.Update()
    End Sub

End Class
