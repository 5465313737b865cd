' Wraps OLE DB access through the ACE provider so that a delimited text file, a dBASE file, an
' Excel workbook or an Access database can be loaded into a DataTable and have its edits written
' back. OpenDatabase builds a connection string for the chosen ConnStrType. For Excel and Access
' it also picks a table, either from the SheetName argument or through the SelectTable dialog, and
' then fills a DataSet through an adapter kept in fields. Update reuses that adapter, DataSet,
' table and connection string, so it only does anything after an OpenDatabase call has succeeded.
' GetConnectionString repeats the string building without opening anything. Option Compare Text
' makes string comparisons in this file case-insensitive, including TranslateType's Select Case on
' type names.
Option Compare Text
Option Explicit On
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Data.OleDb

Public Class DataAccWrapper

    Public Enum ConnStrType
        Text
        DBF
        Excel
        AccessStandardSecurity
        AccessWorkGroup
        AccessWPassword
    End Enum

    ''' <summary>
    ''' Recorded by OpenDatabase so that its second Select Case can pick the query form once the
    ''' table is known.
    ''' </summary>
    Private _ConnType As ConnStrType
    Private ConnString As String
    Private myConnection As OleDbConnection
    Private DA As OleDbDataAdapter
    Private DS As DataSet
    ''' <summary>
    ''' Holds the bracketed file name for Text and DBF (e.g. "[in.csv]"), and the plain sheet or
    ''' table name for Excel and Access after OpenDatabase. The DataSet table gets the same name,
    ''' and UpdateRows updates by it.
    ''' </summary>
    Private TableName As String
    ''' <summary>
    ''' True when the data source is a whole workbook or database, so a table must still be chosen;
    ''' False when the file itself is the table.
    ''' </summary>
    Private NeedsTableSelect As Boolean
    Private DT As DataTable ' Is the returned table from OpenText or OpenExcel
    Private selectCMD As OleDbCommand
    Private ConnPrefix As String
    Private ConnSuffix As String
    Private FileDir As String
    ''' <summary>
    ''' The query OpenDatabase runs; Text and DBF set it while building the connection string, and
    ''' the other kinds set it once a table is chosen.
    ''' </summary>
    Private SelString As String = ""

    ' kernel32 is not there under Mono: WinAPI's managed GetShortPathName does the job.
    Public Shared Function GetShortPathName(ByVal lpszLongPath As String, _
        ByVal lpszShortPath As System.Text.StringBuilder, _
        ByVal cchBuffer As Integer) As Integer
        ' Returns WinAPI's value unchanged; ConvertPathToShort reads a return at or above the
        ' buffer capacity as the size it needs.
        Return WinAPI.GetShortPathName(lpszLongPath, lpszShortPath, cchBuffer)
    End Function

    ''' <summary>
    ''' Sets the same fields as OpenDatabase for the given kind and returns only the connection
    ''' string, opening nothing. For Text and DBF the data source is the folder and the file is the
    ''' table, so C:\data\in.csv gives Data Source=C:\data\ with table [in.csv].
    ''' </summary>
    Public Function GetConnectionString(ByVal FileName As String, ByVal ConnType As ConnStrType) As String
        Dim shrt As String
        Select Case ConnType
            Case ConnStrType.Text
                ConnPrefix = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source="
                ConnSuffix = ";Extended Properties=""text;HDR=Yes;FMT=Delimited"""
                FileDir = System.IO.Path.GetDirectoryName(FileName)
                ' GetDirectoryName returns "C:\" for a file at a drive root but "C:\data"
                ' otherwise, so the backslash is appended only when it is absent.
                If FileDir.EndsWith("\") = False Then
                    FileDir = FileDir & "\"
                End If
                TableName = System.IO.Path.GetFileName(FileName)
                TableName = "[" & TableName & "]"
                SelString = "SELECT * From " & TableName
                ConnString = ConnPrefix & FileDir & ConnSuffix
                NeedsTableSelect = False
            Case ConnStrType.DBF
                ConnPrefix = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source="
                ConnSuffix = ";Extended Properties=dBASE IV;User ID=Admin;Password="
                ' DBF uses the short path form, so both the folder and the table name are taken
                ' from it rather than from the long name.
                shrt = WinAPI.ConvertLongPathToShort(FileName)
                FileDir = System.IO.Path.GetDirectoryName(shrt)
                If FileDir.EndsWith("\") = False Then
                    FileDir = FileDir & "\"
                End If
                TableName = System.IO.Path.GetFileName(shrt)
                NeedsTableSelect = False
                TableName = "[" & TableName & "]"
                SelString = "SELECT * From " & TableName
                ConnString = ConnPrefix & FileDir & ConnSuffix
            Case ConnStrType.Excel
                ' Note the reason why the same sheet gets selected is that the HDR is turned on. with it off, the first record will
                ' appear twice - or, it will appear as column headers when HDR is turned off.
                ConnPrefix = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source="
                ConnSuffix = ";Extended Properties=""Excel 8.0;HDR=Yes;IMEX=1"""
                ' For Excel and Access the data source is the file itself; the table is unknown
                ' until OpenDatabase chooses one, so NeedsTableSelect is set instead of SelString.
                FileDir = FileName
                ConnString = ConnPrefix & FileDir & ConnSuffix
                NeedsTableSelect = True
            Case ConnStrType.AccessStandardSecurity
                ConnPrefix = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source="
                ConnSuffix = ";User Id=admin;Password=;"
                FileDir = FileName
                ConnString = ConnPrefix & FileDir & ConnSuffix
                NeedsTableSelect = True
            Case ConnStrType.AccessWorkGroup
                ConnPrefix = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source="
                ConnSuffix = ";Jet OLEDB:System Database=system.mdw;"

                FileDir = FileName
                ConnString = ConnPrefix & FileDir & ConnSuffix
                NeedsTableSelect = True
                TableName = "[" & TableName & "]"
            Case ConnStrType.AccessWPassword
                ConnPrefix = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source="
                ConnSuffix = ";Jet OLEDB:Database Password=MyDbPassword;"
                FileDir = FileName
                NeedsTableSelect = True
                ConnString = ConnPrefix & FileDir & ConnSuffix
                TableName = "[" & TableName & "]"
        End Select


        Return ConnString
    End Function

    ''' <summary>
    ''' Returns the filled table, or Nothing if any step throws. For example, SheetName "Sheet1$"
    ''' runs SELECT * FROM [Sheet1$] and returns the DataSet table named "Sheet1$". The connection
    ''' is closed before returning, but the adapter and DataSet stay in fields for Update.
    ''' </summary>
    Public Function OpenDatabase(ByVal FileName As String, ByVal ConnType As ConnStrType, Optional ByVal SheetName As String = "") As DataTable
        Dim shrt As String
        DT = New DataTable
        _ConnType = ConnType
        ' A) Build the connection string and decide if we need to select a table or not
        Select Case _ConnType
            Case ConnStrType.Text
                ConnPrefix = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source="
                ConnSuffix = ";Extended Properties=""text;HDR=Yes;FMT=Delimited"""
                FileDir = System.IO.Path.GetDirectoryName(FileName)
                If FileDir.EndsWith("\") = False Then
                    FileDir = FileDir & "\"
                End If
                TableName = System.IO.Path.GetFileName(FileName)
                TableName = "[" & TableName & "]"
                SelString = "SELECT * From " & TableName
                ConnString = ConnPrefix & FileDir & ConnSuffix
                NeedsTableSelect = False
            Case ConnStrType.DBF
                ConnPrefix = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source="
                ConnSuffix = ";Extended Properties=dBASE IV;User ID=Admin;Password="
                shrt = WinAPI.ConvertLongPathToShort(FileName)
                FileDir = System.IO.Path.GetDirectoryName(shrt)
                If FileDir.EndsWith("\") = False Then
                    FileDir = FileDir & "\"
                End If
                TableName = System.IO.Path.GetFileName(shrt)
                NeedsTableSelect = False
                TableName = "[" & TableName & "]"
                SelString = "SELECT * From " & TableName
                ConnString = ConnPrefix & FileDir & ConnSuffix
            Case ConnStrType.Excel
                ' Note the reason why the same sheet gets selected is that the HDR is turned on. with it off, the first record will
                ' appear twice - or, it will appear as column headers when HDR is turned off.
                ConnPrefix = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source="
                ConnSuffix = ";Extended Properties=""Excel 8.0;HDR=Yes;IMEX=1"""
                FileDir = FileName
                ConnString = ConnPrefix & FileDir & ConnSuffix
                NeedsTableSelect = True
            Case ConnStrType.AccessStandardSecurity
                ConnPrefix = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source="
                ConnSuffix = ";User Id=admin;Password=;"
                FileDir = FileName
                ConnString = ConnPrefix & FileDir & ConnSuffix
                NeedsTableSelect = True
            Case ConnStrType.AccessWorkGroup
                ConnPrefix = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source="
                ConnSuffix = ";Jet OLEDB:System Database=system.mdw;"

                FileDir = FileName
                ConnString = ConnPrefix & FileDir & ConnSuffix
                NeedsTableSelect = True
                TableName = "[" & TableName & "]"
            Case ConnStrType.AccessWPassword
                ConnPrefix = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source="
                ConnSuffix = ";Jet OLEDB:Database Password=MyDbPassword;"
                FileDir = FileName
                NeedsTableSelect = True
                ConnString = ConnPrefix & FileDir & ConnSuffix
                TableName = "[" & TableName & "]"
        End Select

        ' B) Update the table and return
        Try

            ' Text and DBF have SelString ready from the first Select Case, while the other kinds
            ' must first get a table name.
            If NeedsTableSelect = True Then
                ' 1) Ask what table to select
                myConnection = New OleDbConnection(ConnString)
                myConnection.Open()
                DA = New OleDbDataAdapter()
                DS = New DataSet

                ' A given SheetName skips the dialog. It must match a name as the schema lists it,
                ' and it must be unbracketed, since brackets are added below.
                If SheetName <> "" Then
                    TableName = SheetName
                Else
                    ' A cancelled dialog returns "", which produces SELECT * FROM [] and ends in
                    ' the Catch, so the method returns Nothing.
                    TableName = SelectTable(myConnection)
                End If

                ' Only Excel and the Access kinds reach this point, because Text and DBF set
                ' NeedsTableSelect to False.
                Select Case _ConnType
                    Case ConnStrType.Excel
                        ' Each name is bracketed here. TableName itself stays exactly as passed or
                        ' selected.
                        SelString = "SELECT * FROM [" & TableName & "]"
                    Case ConnStrType.AccessStandardSecurity
                        SelString = "SELECT * From [" & TableName & "]"
                    Case ConnStrType.AccessWorkGroup
                        SelString = "SELECT * From [" & TableName & "]"
                    Case ConnStrType.AccessWPassword
                        SelString = "SELECT * From [" & TableName & "]"
                End Select

                selectCMD = New OleDbCommand(SelString, myConnection)
                ' The command gives up after 30 seconds.
                selectCMD.CommandTimeout = 30
                DA.SelectCommand = selectCMD
                ' Fill names the DataSet table after TableName, and the next line looks it up by
                ' that same string, brackets included for Text and DBF.
                DA.Fill(DS, TableName)
                DT = DS.Tables(TableName)
            Else
                ' 2) Ignore the table - the file is just the table (eg a text file)
                myConnection = New OleDbConnection(ConnString)
                myConnection.Open()
                selectCMD = New OleDbCommand(SelString, myConnection)
                selectCMD.CommandTimeout = 30

                DA = New OleDbDataAdapter()
                DS = New DataSet
                DA.SelectCommand = selectCMD
                DA.Fill(DS, TableName)
                DT = DS.Tables(TableName)
            End If
        Catch ex As Exception
            ' Open, dialog and query failures all end here, and the caller gets Nothing with no
            ' error detail.
            DT = Nothing
        Finally
            ' Fill has already copied the rows, so the connection can close; a DataAdapter opens a
            ' closed connection itself when Update runs later.
            If myConnection IsNot Nothing Then myConnection.Close()
        End Try

        Return DT
    End Function

    ''' <summary>
    ''' Lists the connection's tables in a DialogSelTable and returns the chosen name, or "" if the
    ''' dialog did not end with OK. For Excel the schema lists worksheets and named ranges, and
    ''' sheet names carry a trailing $.
    ''' </summary>
    Private Function SelectTable(ByVal Conn As OleDbConnection) As String
        ' Something needed to create a table on a spreadsheet
        Dim ColTables As New List(Of String)
        Dim dgTable As New DialogSelTable
        Dim DT As DataTable
        Dim Table_Name As String
        Dim RowCount As Integer
        Dim DlgResult As DialogResult
        ' The restriction array holds catalog, schema, table name and table type, so only the
        ' fourth is set, filtering out views and system tables.
        DT = Conn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

        For RowCount = 0 To DT.Rows.Count - 1
            Table_Name = DT.Rows(RowCount)("TABLE_NAME").ToString
            ColTables.Add(Table_Name)
        Next

        dgTable.SetTables(ColTables)
        ' Keeps the dialog above other windows while the caller waits on ShowDialog.
        dgTable.TopMost = True
        DlgResult = dgTable.ShowDialog()
        Table_Name = ""
        If DlgResult = DialogResult.OK Then Table_Name = dgTable.TableName
        ' The dialog is disposed only after its TableName has been read.
        dgTable.Dispose()

        Return Table_Name
    End Function

    Private Sub WriteSchemaINI()

    End Sub

    ''' <summary>
    ''' Shows one message box per entry in the exception's error collection, one after another; an
    ''' empty collection shows nothing.
    ''' </summary>
    Public Sub DisplayOleDbErrorCollection(ByVal myException As OleDbException)
        Dim i As Integer
        For i = 0 To myException.Errors.Count - 1
            MessageBox.Show("Index #" & i.ToString() & vbCr _
                & "Message: " & myException.Errors(i).Message & vbCr _
                & "Native: " & myException.Errors(i).NativeError.ToString() & vbCr _
                & "Source: " & myException.Errors(i).Source & vbCr _
                & "SQL: " & myException.Errors(i).SQLState & vbCr)
        Next i
    End Sub

    ''' <summary>
    ''' A new StringBuilder starts with a capacity of 16. If the short form needs, say, 31
    ''' characters, the first call returns 31, which is at least 16, so the capacity grows to 32 and
    ''' a second call fills the buffer. A return of 0 leaves the builder empty and yields "".
    ''' </summary>
    Private Function ConvertPathToShort(ByVal LongPathName As String) As String
        Dim strShortname As StringBuilder = New StringBuilder()

        'Retrieve the length of the buffer
        Dim intReturnVal As Integer = GetShortPathName( _
            LongPathName, strShortname, strShortname.Capacity)

        'If the buffer is too small, resize it and try again
        If (intReturnVal >= strShortname.Capacity) Then
            strShortname.Capacity = intReturnVal + 1
            GetShortPathName(LongPathName, strShortname, _
                strShortname.Capacity)
        End If

        Return strShortname.ToString()

    End Function


    Public Sub Update()
        ' DA and DT are set only by OpenDatabase, so before any load, or after a load that failed
        ' and left DT Nothing, Update does nothing.
        If Not DA Is Nothing AndAlso Not DT Is Nothing Then
            UpdateRows(ConnString)
            DA.Update(DS, DT.TableName)
            ' AcceptChanges marks every row Unchanged, so the same edits are not sent again by a
            ' later Update.
            DT.AcceptChanges()
            DS.AcceptChanges()
        End If
    End Sub


    ''' <summary>
    ''' Attaching an OleDbCommandBuilder to DA lets it generate insert, update and delete commands
    ''' from the adapter's select command. That needs the selected table to expose a primary key or
    ''' unique column.
    ''' </summary>
    Public Function UpdateRows(ByVal connectionString As String) As DataSet

        Using connection = New OleDbConnection(connectionString)
            Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(DA)
            connection.Open()
            ' Requesting the commands makes the builder generate them here, so a table without key
            ' information throws at this point rather than inside DA.Update.
            Dim deleteCommand As OleDbCommand = cb.GetDeleteCommand()
            Dim updCom As OleDbCommand = cb.GetUpdateCommand()
            ' DA.Update runs over the connection held by the adapter's commands, not over the
            ' connection opened in this Using block.
            DA.Update(DS, TableName)
        End Using

        Return DS
    End Function

    ''' <summary>
    ''' Builds a client-side ADODB Recordset with one field per DataTable column, typed through
    ''' TranslateType, then copies every row into it. Any exception returns Nothing instead of a
    ''' partly built recordset.
    ''' </summary>
    Private Function ConvertDataTableToRecordSet(ByRef table As DataTable) As ADODB.Recordset
        Dim rs As ADODB.Recordset

        Try
            rs = New ADODB.Recordset
            ' Create recordset
            rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            Dim rsFields As ADODB.Fields = rs.Fields
            ' Create fields schema for Recordset
            For Each column As DataColumn In table.Columns
                rsFields.Append(column.ColumnName, TranslateType(column.DataType), _
                    column.MaxLength, If(column.AllowDBNull, ADODB.FieldAttributeEnum.adFldIsNullable, ADODB.FieldAttributeEnum.adFldUnspecified))
            Next
            rs.Open(, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorTypeEnum.adOpenStatic, 0)
            ' Copy data from DataTable to Recordset
            For Each row As DataRow In table.Rows
                rs.AddNew(, )
                For i As Integer = 0 To table.Columns.Count - 1
                    ' Fields are filled by ordinal, which matches the columns because they were
                    ' appended in the same order.
                    rsFields(i).Value = row(i)
                Next
            Next

            Return rs
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Maps a .NET type to an ADO type by its full name, e.g. System.Decimal to adCurrency and
    ''' System.String to adVarWChar. A type not listed, such as System.Guid, falls through to
    ''' adEmpty. A thrown exception shows a message box and also returns adEmpty.
    ''' </summary>
    Private Function TranslateType(ByRef type As Type) As ADODB.DataTypeEnum
        Try
            ' Translate data type from ADO.NET to ADO
            Select Case type.UnderlyingSystemType.ToString()
                Case "System.Boolean"
                    Return ADODB.DataTypeEnum.adBoolean
                Case "System.Byte"
                    Return ADODB.DataTypeEnum.adUnsignedTinyInt
                Case "System.Char"
                    Return ADODB.DataTypeEnum.adChar
                Case "System.DateTime"
                    Return ADODB.DataTypeEnum.adDate
                Case "System.Decimal"
                    Return ADODB.DataTypeEnum.adCurrency
                Case "System.Double"
                    Return ADODB.DataTypeEnum.adDouble
                Case "System.Int16"
                    Return ADODB.DataTypeEnum.adSmallInt
                Case "System.Int32"
                    Return ADODB.DataTypeEnum.adInteger
                Case "System.Int64"
                    Return ADODB.DataTypeEnum.adBigInt
                Case "System.SByte"
                    Return ADODB.DataTypeEnum.adTinyInt
                Case "System.Single"
                    Return ADODB.DataTypeEnum.adSingle
                Case "System.UInt16"
                    Return ADODB.DataTypeEnum.adUnsignedSmallInt
                Case "System.UInt32"
                    Return ADODB.DataTypeEnum.adUnsignedInt
                Case "System.UInt64"
                    Return ADODB.DataTypeEnum.adUnsignedBigInt
                Case "System.String"
                    Return ADODB.DataTypeEnum.adVarWChar
            End Select
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Return ADODB.DataTypeEnum.adEmpty
    End Function

End Class
