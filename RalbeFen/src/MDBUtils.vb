Option Compare Text
Imports System.Data.OleDb
Imports System.Windows.Forms

''' <summary>
''' Helpers for Access and Excel files through the Jet 4.0 OLE DB provider. Each method opens its
''' own connection from the path it is given.
''' </summary>
Public Class MDBUtils

    'This code will Create A Database
    Public Sub CreateAccessDataBase(ByVal DBPath As String, ByVal DBFileName As String)
        ' Lets the folder and file name be joined whether or not the folder ends in a backslash.
        If Not DBPath.EndsWith("\") Then DBPath += "\"
        Dim ADOXCatalog As New ADOX.Catalog
        Dim DBFileInfo As New System.IO.FileInfo(DBPath & DBFileName)
        ' An existing file is left untouched and no error is raised.
        If Not DBFileInfo.Exists Then
            ADOXCatalog.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DBPath & DBFileName & "; Jet OLEDB:Engine Type=5")  ' Jet 4
            If Not ADOXCatalog Is Nothing Then
                If TypeOf ADOXCatalog.ActiveConnection Is ADODB.Connection Then CType(ADOXCatalog.ActiveConnection, ADODB.Connection).Close()
                ADOXCatalog = Nothing
            End If
        End If
    End Sub

    'This code will get the table names from the database
    Public Function GetTableListFromAccess(ByVal DBFullName As String) As Generic.List(Of String)

        Dim AccessTables As New Generic.List(Of String)

        Dim objOleDBCon As New OleDbConnection
        Dim strConnString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DBFullName & "; Jet OLEDB:Engine Type=5"
        objOleDBCon.ConnectionString = strConnString

        'Open the connection
        objOleDBCon.Open()

        'Get the Tables Schema 
        Dim dTable As DataTable = objOleDBCon.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

        'List all of the tables in the database
        Dim i As Int32
        ' The fourth restriction above limits TABLE_TYPE to "TABLE", so system tables and views
        ' are left out of the list.
        For i = 0 To dTable.Rows.Count - 1
            Dim TableName As String = dTable.Rows(i).Item("TABLE_NAME").ToString
            AccessTables.Add(TableName)
        Next

        'Close the connection to the database
        objOleDBCon.Close()
        objOleDBCon = Nothing

        Return AccessTables

    End Function


    'This code will get the sheet names from the workbook
    Public Function GetSheetListFromExcel(ByVal XLSFullName As String) As Generic.List(Of String)

        Dim ExcelSheets As New Generic.List(Of String)

        Dim objOleDBCon As New OleDbConnection

        Dim SourcePart01 As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source="
        Dim SourcePart02 As String = ";" & "Extended Properties=" & "Excel 12.0;"

        objOleDBCon.ConnectionString = SourcePart01 & XLSFullName & SourcePart02

        'Open the connection
        objOleDBCon.Open()

        'Get the Tables Schema 
        Dim dTable As DataTable = objOleDBCon.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

        'List all of the tables in the database
        Dim i As Int32
        For i = 0 To dTable.Rows.Count - 1
            Dim TableName As String = dTable.Rows(i).Item("TABLE_NAME").ToString
            ExcelSheets.Add(TableName)
        Next

        'Close the connection to the database
        objOleDBCon.Close()
        objOleDBCon = Nothing

        Return ExcelSheets

    End Function

    ''' <summary>
    ''' Returns False both when the table is absent and when the database can't be opened. An open
    ''' failure is also shown in a message box.
    ''' </summary>
    Public Function ContainsTable(ByVal DBFullName As String, ByVal TableName As String) As Boolean

        Dim AccessTables As New ArrayList
        Dim objOleDBCon As New OleDbConnection
        Dim strConnString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DBFullName & "; Jet OLEDB:Engine Type=5"

        'Open a connection to the data set 
        Try
            objOleDBCon.ConnectionString = strConnString
            objOleDBCon.Open()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Opening ADMS Database")
            Return False
        End Try

        'Get the Tables Schema 
        Dim dTable As DataTable = objOleDBCon.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

        'List all of the tables in the database
        Dim i As Int32
        For i = 0 To dTable.Rows.Count - 1
            Dim CurTable As String = dTable.Rows(i).Item("TABLE_NAME").ToString
            AccessTables.Add(CurTable)
        Next

        'Close the connection to the database
        objOleDBCon.Close()
        objOleDBCon = Nothing

        ' ArrayList.Contains uses Equals, so this match is case-sensitive. Option Compare Text
        ' does not apply to it.
        If AccessTables.Contains(TableName) Then
            Return True
        Else
            Return False
        End If

    End Function

    'This table will ReName A Table In An Access Database
    Public Sub RenameTable(ByVal DataBaseName As String, ByVal CurrentName As String, ByVal NewName As String)
        Dim cnn As ADODB.Connection
        cnn = New ADODB.Connection
        cnn.Open("Provider=Microsoft.Jet.OLEDB.4.0;data Source=" & DataBaseName.ToString)
        Try
            Dim cat As New ADOX.Catalog
            cat.ActiveConnection = cnn
            cat.Tables.Item(CurrentName).Name = NewName
        Finally
            cnn.Close()
        End Try
        cnn = Nothing
    End Sub

    'This Code will read the Data on disk and write it in to a new table modified per passed information.
    Public Sub ModifyTextColumn(ByVal DataBaseName As String, ByVal TableName As String, ByVal FieldName As String, ByVal FieldLength As Integer)
        Dim cnn As New OleDbConnection
        cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;data Source=" & DataBaseName.ToString
        cnn.Open()
        Dim cat As New ADOX.Catalog
        Dim cnnAdo As New ADODB.Connection
        cnnAdo.Open(cnn.ConnectionString)
        cat.ActiveConnection = cnnAdo
        Dim tbl As ADOX.Table = cat.Tables.Item(TableName)
        Dim tblNew As New ADOX.Table
        tblNew.Name = "MyTable"
        For Each col As ADOX.Column In tbl.Columns
            If col.Name = FieldName Then
                tblNew.Columns.Append(col.Name, col.Type, FieldLength)
            Else
                tblNew.Columns.Append(col.Name, col.Type, col.DefinedSize)
            End If
        Next
        cat.Tables.Append(tblNew)
        cnnAdo.Close()

        'Added to connect
        Dim cnnOleDb As New OleDbConnection
        cnnOleDb.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;data Source=" & DataBaseName.ToString


        ' Setup the DataAdapter
        Dim sql As String = ""
        Dim cmd As OleDbCommand

        Dim dsMDB1 As DataSet
        Dim dt1 As DataTable
        ' Brackets let table names with spaces or reserved words pass through.
        sql = "SELECT * From [" & TableName & "]"
        Try
            cmd = New OleDbCommand(sql, cnn)
            cmd.CommandTimeout = 30
            Dim daParent1 As New OleDbDataAdapter
            dsMDB1 = New DataSet
            daParent1.SelectCommand = cmd
            daParent1.Fill(dsMDB1, TableName)
            dt1 = dsMDB1.Tables(TableName)
            cnn.Close()
            cnn = Nothing
        Catch ex As Exception
            cnn.Close()
            cnn = Nothing
            If TypeOf ex Is OleDbException Then
                DisplayOleDbErrorCollection(DirectCast(ex, OleDbException))
            Else
                MessageBox.Show(ex.Message)
            End If
            Exit Sub
        End Try

        Dim dsMDB As DataSet
        Dim dt As DataTable
        sql = "SELECT * From [" & "MyTable" & "]"
        Try
            cmd = New OleDbCommand(sql, cnnOleDb)
            cmd.CommandTimeout = 30
            Dim daParent As New OleDbDataAdapter
            dsMDB = New DataSet
            daParent.SelectCommand = cmd
            daParent.Fill(dsMDB, TableName)
            dt = dsMDB.Tables(TableName)
            cnnOleDb.Close()
        Catch ex As Exception
            cnnOleDb.Close()
            cnnOleDb = Nothing
            If TypeOf ex Is OleDbException Then
                DisplayOleDbErrorCollection(DirectCast(ex, OleDbException))
            Else
                MessageBox.Show(ex.Message)
            End If
            Exit Sub
        End Try

        For Each r As DataRow In dt1.Rows
            dt.Rows.Add(r.ItemArray)
        Next
        Dim daNew As New OleDbDataAdapter
        daNew.SelectCommand = New OleDbCommand(sql, cnnOleDb)
        Dim cbNew As New OleDbCommandBuilder(daNew)
        daNew.Update(dt)
        cnnOleDb.Close()
        cnnOleDb = Nothing

    End Sub

    'This code will format a system.datetime into an access compatable 
    'string for search pre 2000 Is Not supported And 2050 Is assumed As end date
    Public Function AccessDateTime(ByVal dateandtime As DateTime) As String
        ' Builds "yyyy-MM-dd" followed by the short time string. The time format follows the
        ' current culture, so that part varies between machines.
        Dim day As String
        day = dateandtime.Day

        ' Day and month are padded to two digits: 5 becomes "05" and 12 stays "12". The year is
        ' not padded.
        If Len(day) = 1 Then
            day = "0" & day
        End If

        Dim month As String
        month = dateandtime.Month

        If Len(month) = 1 Then
            month = "0" & month
        End If

        Dim yearPart As String
        yearPart = Year(dateandtime)

        Dim time As String
        time = dateandtime.ToShortTimeString

        AccessDateTime = yearPart & "-" & month & "-" & day & " " & time
    End Function

    'This code will format a system.datetime into an access compatable 
    'string for search pre 2000 Is Not supported And 2050 Is assumed As end date
    Public Function AccessDate(ByVal dateandtime As DateTime) As String
        Dim day As String
        day = dateandtime.Day

        If Len(day) = 1 Then
            day = "0" & day
        End If

        Dim month As String
        month = dateandtime.Month

        If Len(month) = 1 Then
            month = "0" & month
        End If

        Dim year As String
        year = dateandtime.Year

        AccessDate = year & "-" & month & "-" & day
    End Function

    'This function returns the record count of a table
    Public Function GetRecordCount(ByVal DBFullName As String, ByVal TableName As String) As Integer

        Dim RecordCount As Integer
        ' This code will display the datarecordcount for a table
        Dim sSQL As String = ""
        Dim myConnectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DBFullName & "; Jet OLEDB:Engine Type=5"
        Dim objOleDBCon As New OleDbConnection(myConnectionString)
        objOleDBCon.Open()

        ' COUNT(*) yields a single row. The brackets allow table names with spaces.
        sSQL = "SELECT COUNT(*) FROM [" & TableName & "]"
        Dim cmd As New OleDbCommand(sSQL, objOleDBCon)

        Dim dr As OleDbDataReader = cmd.ExecuteReader
        While dr.Read
            ' dr(0) is converted implicitly to Integer.
            RecordCount = dr(0)
        End While
        dr.Close()
        objOleDBCon.Close()

        Return RecordCount

    End Function

    'Checks for a column in the provided table
    Public Function TableContainsColumn(ByVal DBName As String, ByVal TableName As String, ByVal ColumnName As String) As Boolean

        'Gets the current datatable
        Dim dtCurTable As DataTable = GetDataTable(DBName, TableName, "")

        'Checks if there is Data In It
        If Not dtCurTable Is Nothing Then

            'Checks Each column to see if it is Equal to passed column name
            For Each CurColumn As DataColumn In dtCurTable.Columns

                'column names are same then exists column = true
                If CurColumn.ColumnName = ColumnName Then
                    ' Option Compare Text makes this name comparison case-insensitive.
                    Return True
                End If
            Next

        Else
            'It Did not contain the column becuase no table
            Return False
        End If

        ' Reached when no column matched. GetDataTable reads every row just to obtain the column
        ' list.
        Return False 'If not Returned in Loop Then Not Found

    End Function

    'This function Returns A DataTable From The Selected Access DataBase
    Public Function GetDataTable(ByVal DatabaseName As String, ByVal TableName As String, ByVal WhereClause As String) As DataTable

        Dim dtResults As DataTable
        Dim sql As String = ""
        ' Connect to the database
        Dim cnn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;data Source=" & DatabaseName)
        cnn.Open()
        'ADD[] around table name to allow export of table names with profile in name
        TableName = "[" & TableName & "]"
        ' WhereClause is appended after a space exactly as given, so it must be empty or start
        ' with WHERE.
        sql = "SELECT * From " & TableName & " " & WhereClause
        ' Setup the DataAdapter
        Dim cmd As OleDbCommand
        Try
            cmd = New OleDbCommand(sql, cnn)
            cmd.CommandTimeout = 30

            Dim daParent As New OleDbDataAdapter
            Dim dsMDB As New DataSet
            daParent.SelectCommand = cmd
            ' The DataSet table is named with the bracketed name, and the lookup below uses the
            ' same string, so the two must stay in step.
            daParent.Fill(dsMDB, TableName)
            dtResults = dsMDB.Tables(TableName)
            cnn.Close()
        Catch ex As Exception
            ' Any failure returns Nothing instead of throwing.
            cnn.Close()
            cnn = Nothing
            dtResults = Nothing
        End Try

        Return dtResults

    End Function

    'This code will display the errors for the provided OleDbException
    Public Sub DisplayOleDbErrorCollection(ByVal myException As System.Data.OleDb.OleDbException)
        Dim i As Int32
        ' Shows one message box per provider error, numbered from 0.
        For i = 0 To myException.Errors.Count - 1
            MessageBox.Show("Index #" & i.ToString() & vbCr & "Message: " & myException.Errors(i).Message & vbCr _
                 & "Native: " & myException.Errors(i).NativeError.ToString() & vbCr _
                  & "Source: " & myException.Errors(i).Source & vbCr _
                  & "SQL: " & myException.Errors(i).SQLState & vbCr)
        Next
    End Sub





End Class
