' Stand-in for System.Data.OleDb.OleDbConnection with the Jet 4.0 / ACE 12.0 providers, handing on to SQLite
' (Mono.Data.Sqlite over libsqlite3). The connection string's Data Source names the database file: the .mdb path holds
' an SQLite database (ADOX.Catalog.Create makes it). With "Extended Properties=text…" or "dBASE IV" the Data Source is a
' folder whose files are the tables: each file a statement names is read into an in-memory SQLite table of that name.
' Excel workbooks are not served.

Imports System.Data.Common
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbConnection
        Inherits DbConnection

        Private Enum SourceKind
            Access
            Text
            DBase
            Excel
        End Enum

        Private _ConnectionString As String = ""
        Private _Inner As SqliteConnection
        Private _Kind As SourceKind
        Private _Provider As String = ""
        Private _DataSource As String = ""
        Private _HasHeader As Boolean = True
        ' File tables of a text or dBase folder already read into the in-memory database.
        Private ReadOnly _LoadedFiles As New List(Of String)

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString() As String
            Get
                Return _ConnectionString
            End Get
            Set(ByVal value As String)
                ' Unlike the framework class, which throws InvalidOperationException when the
                ' connection string is changed on an open connection, this setter accepts a new
                ' string at any time, and the SQLite connection already open keeps the old source.
                _ConnectionString = If(value, "")
                Dim b As New DbConnectionStringBuilder
                b.ConnectionString = _ConnectionString
                _Provider = If(b.ContainsKey("Provider"), CStr(b("Provider")), "")
                _DataSource = If(b.ContainsKey("Data Source"), CStr(b("Data Source")), "")
                Dim ext As String = If(b.ContainsKey("Extended Properties"), CStr(b("Extended Properties")), "")
                _Kind = SourceKind.Access
                If ext.StartsWith("text", StringComparison.OrdinalIgnoreCase) Then _Kind = SourceKind.Text
                If ext.StartsWith("dBASE", StringComparison.OrdinalIgnoreCase) Then _Kind = SourceKind.DBase
                If ext.StartsWith("Excel", StringComparison.OrdinalIgnoreCase) Then _Kind = SourceKind.Excel
                _HasHeader = ext.IndexOf("HDR=No", StringComparison.OrdinalIgnoreCase) < 0
            End Set
        End Property

        Public Overrides ReadOnly Property Database() As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource() As String
            Get
                Return _DataSource
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion() As String
            Get
                ' While closed this returns an empty string, where the framework class throws
                ' InvalidOperationException; when open it reports SQLite's version rather than a
                ' Jet one.
                Return If(_Inner Is Nothing, "", _Inner.ServerVersion)
            End Get
        End Property

        Public Overrides ReadOnly Property State() As ConnectionState
            Get
                Return If(_Inner Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        ''' <summary>
        ''' The file or folder the Data Source names, with |DataDirectory| resolved and Windows separators turned.
        ''' </summary>
        Friend ReadOnly Property SourcePath() As String
            Get
                Dim p As String = _DataSource
                If p.StartsWith("|DataDirectory|", StringComparison.OrdinalIgnoreCase) Then
                    Dim dir As String = TryCast(AppDomain.CurrentDomain.GetData("DataDirectory"), String)
                    If dir Is Nothing Then dir = AppDomain.CurrentDomain.BaseDirectory
                    p = Path.Combine(dir, p.Substring("|DataDirectory|".Length).TrimStart("\"c, "/"c))
                End If
                If Path.DirectorySeparatorChar = "/"c Then p = p.Replace("\"c, "/"c)
                Return p
            End Get
        End Property

        Friend ReadOnly Property Inner() As SqliteConnection
            Get
                Return _Inner
            End Get
        End Property

        Public Overrides Sub Open()
            If _Inner IsNot Nothing Then Throw New InvalidOperationException("The connection is already open.")
            If _Provider.IndexOf("Jet.OLEDB", StringComparison.OrdinalIgnoreCase) < 0 AndAlso _Provider.IndexOf("ACE.OLEDB", StringComparison.OrdinalIgnoreCase) < 0 Then
                Throw New InvalidOperationException("The '" & _Provider & "' provider is not registered on the local machine.")
            End If
            Dim file As String = SourcePath
            Dim b As New DbConnectionStringBuilder
            Select Case _Kind
                Case SourceKind.Access
                    If Not IO.File.Exists(file) Then Throw MakeError("Could not find file '" & file & "'.", 3024, Nothing)
                    b("Data Source") = file
                Case SourceKind.Text, SourceKind.DBase
                    If Not Directory.Exists(file) Then Throw MakeError("'" & file & "' is not a valid path.", 3044, Nothing)
                    b("Data Source") = ":memory:"
                Case SourceKind.Excel
                    Throw MakeError("Excel workbooks are not served by the SQLite stand-in of the Access engine.", 3170, Nothing)
            End Select
            b("Version") = 3
            _LoadedFiles.Clear()
            Dim cn As New SqliteConnection(b.ConnectionString)
            Try
                cn.Open()
            Catch ex As SqliteException
                ' e.g. a .mdb file written by Access itself: SQLite reads it as "file is not a database".
                Throw MakeError(ex.Message, CInt(ex.ErrorCode), ex)
            End Try
            _Inner = cn
            OnStateChange(New StateChangeEventArgs(ConnectionState.Closed, ConnectionState.Open))
        End Sub

        Public Overrides Sub Close()
            If _Inner Is Nothing Then Exit Sub
            _Inner.Close()
            _Inner.Dispose()
            _Inner = Nothing
            OnStateChange(New StateChangeEventArgs(ConnectionState.Open, ConnectionState.Closed))
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            ' The isolation level is ignored, and a SQLite transaction is returned rather than an
            ' OleDbTransaction; on a closed connection this fails on a null reference instead of
            ' the framework's InvalidOperationException.
            Return Inner.BeginTransaction()
        End Function

        Public Shadows Function CreateCommand() As OleDbCommand
            Return New OleDbCommand("", Me)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return CreateCommand()
        End Function

        ''' <summary>
        ''' The engine's catalogue. Only OleDbSchemaGuid.Tables is served: a row per table (TABLE_TYPE "TABLE") and view
        ''' ("VIEW"); the restrictions array filters TABLE_NAME (index 2) and TABLE_TYPE (index 3).
        ''' </summary>
        Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
            ' Any schema other than Tables raises ArgumentException here, where the framework
            ' class also serves the provider's other rowsets.
            If schema <> OleDbSchemaGuid.Tables Then Throw New ArgumentException("Only OleDbSchemaGuid.Tables is served.", "schema")
            If _Inner Is Nothing Then Throw New InvalidOperationException("The connection is not open.")
            If _Kind <> SourceKind.Access Then
                For Each f As String In FileTables()
                    LoadFileTable(f)
                Next
            End If
            Dim dt As New DataTable("Tables")
            For Each col As String In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "TABLE_TYPE", "DESCRIPTION"}
                dt.Columns.Add(col, GetType(String))
            Next
            dt.Columns.Add("TABLE_GUID", GetType(Guid))
            dt.Columns.Add("TABLE_PROPID", GetType(Long))
            dt.Columns.Add("DATE_CREATED", GetType(DateTime))
            dt.Columns.Add("DATE_MODIFIED", GetType(DateTime))
            ' Catalogue and schema restrictions (indices 0 and 1) are ignored, and DESCRIPTION,
            ' TABLE_GUID, TABLE_PROPID and both date columns stay null. SQLite's own sqlite_
            ' tables are left out, so TABLE_TYPE is only ever TABLE or VIEW, with no SYSTEM TABLE
            ' rows as Jet lists them.
            Using cmd As New SqliteCommand("SELECT name, upper(type) FROM sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite!_%' ESCAPE '!' ORDER BY type, name", _Inner)
                Dim r As SqliteDataReader
                Try
                    r = cmd.ExecuteReader()
                Catch ex As SqliteException
                    Throw MakeError(ex.Message, CInt(ex.ErrorCode), ex)
                End Try
                Using r
                    While r.Read()
                        Dim name As String = r.GetString(0)
                        Dim type As String = r.GetString(1)
                        If restrictions IsNot Nothing Then
                            If restrictions.Length > 2 AndAlso restrictions(2) IsNot Nothing AndAlso Not String.Equals(CStr(restrictions(2)), name, StringComparison.OrdinalIgnoreCase) Then Continue While
                            If restrictions.Length > 3 AndAlso restrictions(3) IsNot Nothing AndAlso Not String.Equals(CStr(restrictions(3)), type, StringComparison.OrdinalIgnoreCase) Then Continue While
                        End If
                        Dim row As DataRow = dt.NewRow()
                        row("TABLE_NAME") = name
                        row("TABLE_TYPE") = type
                        dt.Rows.Add(row)
                    End While
                End Using
            End Using
            Return dt
        End Function

        Friend Function MakeError(ByVal Message As String, ByVal NativeError As Integer, ByVal Inner As Exception) As OleDbException
            Return New OleDbException(Message, NativeError, If(_Provider = "", "Microsoft.Jet.OLEDB.4.0", _Provider), NativeError.ToString(), Inner)
        End Function

#Region "Text and dBase folders"

        ' The files of a text or dBase folder that stand as tables.
        Private Function FileTables() As List(Of String)
            Dim found As New List(Of String)
            Dim exts As String() = If(_Kind = SourceKind.DBase, {".dbf"}, {".txt", ".csv", ".tab", ".asc"})
            For Each f As String In Directory.GetFiles(SourcePath)
                If Array.IndexOf(exts, Path.GetExtension(f).ToLowerInvariant()) >= 0 Then found.Add(f)
            Next
            Return found
        End Function

        ''' <summary>
        ''' Reads into the in-memory database each file of the folder that the statement names.
        ''' </summary>
        Friend Sub LoadFileTables(ByVal Sql As String)
            If _Kind = SourceKind.Access OrElse _Inner Is Nothing Then Exit Sub
            For Each f As String In FileTables()
                ' A file becomes a table only when its name, with its extension, appears in the
                ' statement text; the Jet dBase driver also finds a .dbf from its bare name.
                If Sql.IndexOf(Path.GetFileName(f), StringComparison.OrdinalIgnoreCase) >= 0 Then LoadFileTable(f)
            Next
        End Sub

        Private Sub LoadFileTable(ByVal FileName As String)
            Dim name As String = Path.GetFileName(FileName)
            If _LoadedFiles.Contains(name.ToLowerInvariant()) Then Exit Sub
            Dim columns As New List(Of String)
            Dim rows As New List(Of Object())
            If _Kind = SourceKind.DBase Then
                FileTableReader.ReadDbf(FileName, columns, rows)
            Else
                FileTableReader.ReadDelimited(FileName, _HasHeader, columns, rows)
            End If
            Dim names As New List(Of String)
            For Each c As String In columns
                names.Add("""" & c.Replace("""", """""") & """")
            Next
            Using tx As SqliteTransaction = _Inner.BeginTransaction()
                Using cmd As New SqliteCommand("CREATE TABLE """ & name.Replace("""", """""") & """ (" & String.Join(", ", FileTableReader.ColumnDefs(names, rows)) & ")", _Inner, tx)
                    cmd.ExecuteNonQuery()
                End Using
                Dim marks As New List(Of String)
                For i As Integer = 0 To columns.Count - 1
                    marks.Add("@p" & i)
                Next
                Using cmd As New SqliteCommand("INSERT INTO """ & name.Replace("""", """""") & """ VALUES (" & String.Join(", ", marks) & ")", _Inner, tx)
                    For Each values As Object() In rows
                        cmd.Parameters.Clear()
                        For i As Integer = 0 To columns.Count - 1
                            cmd.Parameters.Add(New SqliteParameter("@p" & i, If(i < values.Length, values(i), DBNull.Value)))
                        Next
                        cmd.ExecuteNonQuery()
                    Next
                End Using
                tx.Commit()
            End Using
            _LoadedFiles.Add(name.ToLowerInvariant())
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' The schema rowsets GetOleDbSchemaTable serves.
    ''' </summary>
    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
    End Class

End Namespace
