' Stand-in for ADOX (Microsoft ADO Ext. for DDL and Security: Catalog, Tables, Table, Columns, Column, DataTypeEnum),
' working through the OleDb stand-in on the SQLite file the Jet connection string names. Catalog.Create makes that file;
' a table's Name set renames it; Columns.Append on a table of the catalog adds a column; Tables.Append creates a table.
' CreateObject("ADOX.Catalog") finds Catalog by its ProgId (Mono's CreateObject looks for a class of the program whose
' ProgId or full name fits).

Imports System.Data.OleDb
Imports System.Runtime.InteropServices

Namespace Global.ADOX

    Public Enum DataTypeEnum
        adEmpty = 0
        adSmallInt = 2
        adInteger = 3
        adSingle = 4
        adDouble = 5
        adCurrency = 6
        adDate = 7
        adBoolean = 11
        adUnsignedTinyInt = 17
        adBigInt = 20
        adGUID = 72
        adWChar = 130
        adVarWChar = 202
        adLongVarWChar = 203
        adLongVarBinary = 205
    End Enum

    <ProgId("ADOX.Catalog")>
    Public Class Catalog

        Private _ActiveConnection As Object

        ''' <summary>
        ''' Makes the database file the connection string's Data Source names (an empty SQLite database) and makes the
        ''' string the catalog's connection.
        ''' </summary>
        Public Function Create(ByVal ConnectString As String) As Object
            Dim cn As New OleDbConnection(ConnectString)
            Dim file As String = cn.SourcePath
            If IO.File.Exists(file) Then Throw cn.MakeError("Database already exists.", 3204, Nothing)
            Using sq As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & file & ";Version=3")
                sq.Open()
                Using cmd As New Mono.Data.Sqlite.SqliteCommand("VACUUM", sq)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            _ActiveConnection = ConnectString
            Return _ActiveConnection
        End Function

        ''' <summary>
        ''' A connection string, or a connection (ADODB.Connection, OleDbConnection) whose ConnectionString is used.
        ''' </summary>
        Public Property ActiveConnection() As Object
            Get
                Return _ActiveConnection
            End Get
            Set(ByVal value As Object)
                _ActiveConnection = value
            End Set
        End Property

        Public ReadOnly Property Tables() As Tables
            Get
                Return New Tables(Me)
            End Get
        End Property

        ''' <summary>
        ''' A new open connection to the catalog's database.
        ''' </summary>
        Friend Function OpenConnection() As OleDbConnection
            Dim cs As String
            If TypeOf _ActiveConnection Is String Then
                cs = CStr(_ActiveConnection)
            Else
                ' The connection may be another project's own OleDbConnection, so its string is read late-bound.
                cs = CStr(CallByName(_ActiveConnection, "ConnectionString", CallType.Get))
            End If
            Dim cn As New OleDbConnection(cs)
            cn.Open()
            Return cn
        End Function

        Friend Sub Execute(ByVal Sql As String)
            Using cn As OleDbConnection = OpenConnection()
                Using cmd As New OleDbCommand(Sql, cn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

    End Class

    Public Class Tables
        Implements IEnumerable

        Private ReadOnly _Catalog As Catalog
        Private ReadOnly _Items As New List(Of Table)

        Friend Sub New(ByVal Cat As Catalog)
            _Catalog = Cat
            Using cn As OleDbConnection = Cat.OpenConnection()
                For Each row As DataRow In cn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing).Rows
                    _Items.Add(New Table(Cat, CStr(row("TABLE_NAME"))))
                Next
            End Using
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Table
            Get
                If TypeOf Index Is String Then
                    Dim t As Table = _Items.Find(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If t Is Nothing Then Throw New COMException("Item cannot be found in the collection corresponding to the requested name or ordinal.", &H800A0CC1)
                    Return t
                End If
                Return _Items(CInt(Index))
            End Get
        End Property

        ''' <summary>
        ''' Creates the table (a Table with its columns, or a name) in the database.
        ''' </summary>
        Public Sub Append(ByVal Item As Object)
            Dim t As Table = TryCast(Item, Table)
            If t Is Nothing Then t = New Table With {.Name = CStr(Item)}
            Dim cols As New List(Of String)
            For Each c As Column In t.Columns
                cols.Add(c.Definition())
            Next
            _Catalog.Execute("CREATE TABLE [" & t.Name & "] (" & String.Join(", ", cols) & ")")
            t.Attach(_Catalog)
            _Items.Add(t)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function

    End Class

    Public Class Table

        Private _Catalog As Catalog
        Private _Name As String = ""
        Private _Columns As Columns

        Public Sub New()
            _Columns = New Columns(Me)
        End Sub

        Friend Sub New(ByVal Cat As Catalog, ByVal Name As String)
            Me.New()
            _Catalog = Cat
            _Name = Name
            Using cn As OleDbConnection = Cat.OpenConnection()
                Using cmd As New OleDbCommand("PRAGMA table_info([" & Name & "])", cn)
                    Using r As OleDbDataReader = cmd.ExecuteReader()
                        While r.Read()
                            _Columns.Add(Column.FromDeclared(CStr(r("name")), CStr(r("type"))))
                        End While
                    End Using
                End Using
            End Using
        End Sub

        Friend Sub Attach(ByVal Cat As Catalog)
            _Catalog = Cat
        End Sub

        Friend ReadOnly Property Catalog() As Catalog
            Get
                Return _Catalog
            End Get
        End Property

        ''' <summary>
        ''' Setting the name of a table of the catalog renames it in the database.
        ''' </summary>
        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                If _Catalog IsNot Nothing Then _Catalog.Execute("ALTER TABLE [" & _Name & "] RENAME TO [" & value & "]")
                _Name = value
            End Set
        End Property

        Public ReadOnly Property Columns() As Columns
            Get
                Return _Columns
            End Get
        End Property

    End Class

    Public Class Columns
        Implements IEnumerable

        Private ReadOnly _Table As Table
        Private ReadOnly _Items As New List(Of Column)

        Friend Sub New(ByVal Owner As Table)
            _Table = Owner
        End Sub

        Friend Sub Add(ByVal Col As Column)
            _Items.Add(Col)
        End Sub

        ''' <summary>
        ''' Adds a column (a Column, or a name with its type and size); on a table of the catalog it is added to the
        ''' table in the database.
        ''' </summary>
        Public Sub Append(ByVal Item As Object, Optional ByVal Type As DataTypeEnum = DataTypeEnum.adVarWChar, Optional ByVal DefinedSize As Integer = 0)
            Dim c As Column = TryCast(Item, Column)
            If c Is Nothing Then c = New Column With {.Name = CStr(Item), .Type = Type, .DefinedSize = DefinedSize}
            If _Table.Catalog IsNot Nothing Then _Table.Catalog.Execute("ALTER TABLE [" & _Table.Name & "] ADD COLUMN " & c.Definition())
            _Items.Add(c)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function

    End Class

    Public Class Column

        Public Property Name() As String = ""
        Public Property Type() As DataTypeEnum = DataTypeEnum.adVarWChar
        Public Property DefinedSize() As Integer

        ''' <summary>
        ''' The column as CREATE TABLE / ADD COLUMN write it in Jet SQL.
        ''' </summary>
        Friend Function Definition() As String
            Dim t As String
            Select Case Type
                Case DataTypeEnum.adSmallInt : t = "smallint"
                Case DataTypeEnum.adInteger : t = "int"
                Case DataTypeEnum.adBigInt : t = "bigint"
                Case DataTypeEnum.adSingle : t = "single"
                Case DataTypeEnum.adDouble : t = "double"
                Case DataTypeEnum.adCurrency : t = "money"
                Case DataTypeEnum.adDate : t = "date"
                Case DataTypeEnum.adBoolean : t = "bit"
                Case DataTypeEnum.adUnsignedTinyInt : t = "byte"
                Case DataTypeEnum.adGUID : t = "guid"
                Case DataTypeEnum.adWChar : t = "nchar(" & DefinedSize & ")"
                Case DataTypeEnum.adVarWChar : t = If(DefinedSize > 0, "nvarchar(" & DefinedSize & ")", "text")
                Case DataTypeEnum.adLongVarBinary : t = "image"
                Case Else : t = "text"
            End Select
            Return "[" & Name & "] " & t
        End Function

        ''' <summary>
        ''' The column as the database declares it, e.g. "nchar(25)", "Single", "INTEGER".
        ''' </summary>
        Friend Shared Function FromDeclared(ByVal Name As String, ByVal Declared As String) As Column
            Dim c As New Column With {.Name = Name}
            Dim baseType As String = Declared.Split("("c)(0).Trim().ToUpperInvariant()
            Dim sizePart As String = If(Declared.Contains("("), Declared.Split("("c)(1).TrimEnd(")"c, " "c), "0")
            Integer.TryParse(sizePart, c.DefinedSize)
            Select Case baseType
                Case "INT", "INTEGER", "LONG" : c.Type = DataTypeEnum.adInteger
                Case "SMALLINT", "SHORT" : c.Type = DataTypeEnum.adSmallInt
                Case "BIGINT" : c.Type = DataTypeEnum.adBigInt
                Case "SINGLE", "REAL" : c.Type = DataTypeEnum.adSingle
                Case "DOUBLE", "FLOAT" : c.Type = DataTypeEnum.adDouble
                Case "MONEY", "CURRENCY" : c.Type = DataTypeEnum.adCurrency
                Case "DATE", "DATETIME", "TIME" : c.Type = DataTypeEnum.adDate
                Case "BIT", "BOOLEAN", "YESNO" : c.Type = DataTypeEnum.adBoolean
                Case "BYTE" : c.Type = DataTypeEnum.adUnsignedTinyInt
                Case "GUID" : c.Type = DataTypeEnum.adGUID
                Case "NCHAR", "CHAR" : c.Type = DataTypeEnum.adWChar
                Case "IMAGE", "BLOB" : c.Type = DataTypeEnum.adLongVarBinary
                Case Else : c.Type = DataTypeEnum.adVarWChar
            End Select
            Return c
        End Function

    End Class

End Namespace
