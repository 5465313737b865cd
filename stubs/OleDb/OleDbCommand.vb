' Stand-in for System.Data.OleDb.OleDbCommand, OleDbParameter, OleDbParameterCollection and OleDbType, handing on to
' SQLite (Mono.Data.Sqlite). The statement is read as Jet SQL (JetSql.Translate) and its positional ? parameters are
' bound in the order of the Parameters collection, as OLE DB binds them; SQLite's errors come back as OleDbException.

Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbCommand
        Inherits DbCommand

        Private _CommandText As String = ""
        Private _CommandTimeout As Integer = 30
        Private _CommandType As CommandType = CommandType.Text
        Private _Connection As OleDbConnection
        Private _Transaction As DbTransaction
        Private ReadOnly _Parameters As New OleDbParameterCollection
        Private _UpdatedRowSource As UpdateRowSource = UpdateRowSource.Both
        Private _DesignTimeVisible As Boolean = True

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            CommandText = cmdText
            _Connection = connection
        End Sub

        Public Overrides Property CommandText() As String
            Get
                Return _CommandText
            End Get
            Set(ByVal value As String)
                _CommandText = If(value, "")
            End Set
        End Property

        Public Overrides Property CommandTimeout() As Integer
            Get
                Return _CommandTimeout
            End Get
            Set(ByVal value As Integer)
                _CommandTimeout = value
            End Set
        End Property

        Public Overrides Property CommandType() As CommandType
            Get
                Return _CommandType
            End Get
            Set(ByVal value As CommandType)
                _CommandType = value
            End Set
        End Property

        Public Shadows Property Connection() As OleDbConnection
            Get
                Return _Connection
            End Get
            Set(ByVal value As OleDbConnection)
                _Connection = value
            End Set
        End Property

        Protected Overrides Property DbConnection() As DbConnection
            Get
                Return _Connection
            End Get
            Set(ByVal value As DbConnection)
                _Connection = DirectCast(value, OleDbConnection)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters() As OleDbParameterCollection
            Get
                Return _Parameters
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection() As DbParameterCollection
            Get
                Return _Parameters
            End Get
        End Property

        Protected Overrides Property DbTransaction() As DbTransaction
            Get
                Return _Transaction
            End Get
            Set(ByVal value As DbTransaction)
                _Transaction = value
            End Set
        End Property

        Public Overrides Property DesignTimeVisible() As Boolean
            Get
                Return _DesignTimeVisible
            End Get
            Set(ByVal value As Boolean)
                _DesignTimeVisible = value
            End Set
        End Property

        Public Overrides Property UpdatedRowSource() As UpdateRowSource
            Get
                Return _UpdatedRowSource
            End Get
            Set(ByVal value As UpdateRowSource)
                _UpdatedRowSource = value
            End Set
        End Property

        ''' <summary>
        ''' Does nothing in this stub, whereas OleDbCommand.Cancel asks the provider to stop a
        ''' command that is running.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub

        ''' <summary>
        ''' Does nothing in this stub; OleDbCommand.Prepare needs an open connection, throwing
        ''' otherwise, and has the provider prepare the statement.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub

        Public Shadows Function CreateParameter() As OleDbParameter
            Return New OleDbParameter
        End Function

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return CreateParameter()
        End Function

        ''' <summary>
        ''' The SQLite command for this statement, its parameters bound by position. A table-direct command names a
        ''' table to read whole.
        ''' </summary>
        Private Function MakeSqliteCommand() As SqliteCommand
            If _Connection Is Nothing OrElse _Connection.State <> ConnectionState.Open Then
                Throw New InvalidOperationException("The command requires an open and available Connection.")
            End If
            Dim sql As String = _CommandText
            If _CommandType = CommandType.TableDirect Then sql = "SELECT * FROM [" & sql & "]"
            _Connection.LoadFileTables(sql)
            Dim count As Integer
            ' The Transaction set on the command is not passed to SQLite, and nothing checks that
            ' it matches a transaction pending on the connection, which OleDbCommand enforces by
            ' throwing InvalidOperationException.
            Dim cmd As New SqliteCommand(JetSql.Translate(sql, count), _Connection.Inner)
            cmd.CommandTimeout = _CommandTimeout
            ' Direction is ignored, so every parameter is sent as input and no output or return
            ' value is written back, unlike OleDbCommand, which fills such parameters after the
            ' command runs.
            For i As Integer = 0 To Math.Min(count, _Parameters.Count) - 1
                Dim v As Object = _Parameters(i).Value
                ' A Value of Nothing is sent as NULL in this stub, while OleDbCommand leaves such
                ' a parameter without a value and the Jet provider then reports that it has no
                ' default value.
                cmd.Parameters.Add(New SqliteParameter("@p" & i, If(v, DBNull.Value)))
            Next
            Return cmd
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Using cmd As SqliteCommand = MakeSqliteCommand()
                Try
                    Return cmd.ExecuteNonQuery()
                Catch ex As SqliteException
                    Throw _Connection.MakeError(ex.Message, CInt(ex.ErrorCode), ex)
                End Try
            End Using
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Using cmd As SqliteCommand = MakeSqliteCommand()
                Try
                    Return cmd.ExecuteScalar()
                Catch ex As SqliteException
                    Throw _Connection.MakeError(ex.Message, CInt(ex.ErrorCode), ex)
                End Try
            End Using
        End Function

        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Shadows Function ExecuteReader(ByVal behavior As CommandBehavior) As OleDbDataReader
            Dim cmd As SqliteCommand = MakeSqliteCommand()
            Try
                ' The stand-in closes its own connection; SQLite's is left to it.
                Return New OleDbDataReader(cmd.ExecuteReader(behavior And Not CommandBehavior.CloseConnection), cmd, If((behavior And CommandBehavior.CloseConnection) <> 0, _Connection, Nothing))
            Catch ex As SqliteException
                cmd.Dispose()
                Throw _Connection.MakeError(ex.Message, CInt(ex.ErrorCode), ex)
            End Try
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Return ExecuteReader(behavior)
        End Function

    End Class

    ''' <summary>
    ''' OLE DB's data types (DBTYPE values).
    ''' </summary>
    Public Enum OleDbType
        Empty = 0
        SmallInt = 2
        [Integer] = 3
        [Single] = 4
        [Double] = 5
        Currency = 6
        [Date] = 7
        BSTR = 8
        IDispatch = 9
        [Error] = 10
        [Boolean] = 11
        [Variant] = 12
        IUnknown = 13
        [Decimal] = 14
        TinyInt = 16
        UnsignedTinyInt = 17
        UnsignedSmallInt = 18
        UnsignedInt = 19
        BigInt = 20
        UnsignedBigInt = 21
        Filetime = 64
        Guid = 72
        Binary = 128
        [Char] = 129
        WChar = 130
        Numeric = 131
        DBDate = 133
        DBTime = 134
        DBTimeStamp = 135
        PropVariant = 138
        VarNumeric = 139
        VarChar = 200
        LongVarChar = 201
        VarWChar = 202
        LongVarWChar = 203
        VarBinary = 204
        LongVarBinary = 205
    End Enum

    Public NotInheritable Class OleDbParameter
        Inherits DbParameter

        Private _Name As String = ""
        Private _Value As Object
        Private _OleDbType As OleDbType = OleDbType.VarWChar
        Private _DbType As DbType = DbType.String
        Private _Direction As ParameterDirection = ParameterDirection.Input
        Private _IsNullable As Boolean
        Private _Size As Integer
        Private _SourceColumn As String = ""
        Private _SourceColumnNullMapping As Boolean
        Private _SourceVersion As DataRowVersion = DataRowVersion.Current
        Private _Precision As Byte
        Private _Scale As Byte

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String, ByVal value As Object)
            ' The type is not inferred from the value in this stub, so OleDbType stays VarWChar
            ' and DbType stays String; OleDbParameter infers both from the value it is given.
            _Name = name
            _Value = value
        End Sub

        ' The form a DataSet designer's TableAdapter code writes its parameters in.
        Public Sub New(ByVal parameterName As String, ByVal dbType As OleDbType, ByVal size As Integer, ByVal direction As ParameterDirection, ByVal precision As Byte, ByVal scale As Byte, ByVal sourceColumn As String, ByVal sourceVersion As DataRowVersion, ByVal sourceColumnNullMapping As Boolean, ByVal value As Object)
            _Name = parameterName
            OleDbType = dbType
            _Size = size
            _Direction = direction
            _Precision = precision
            _Scale = scale
            _SourceColumn = sourceColumn
            _SourceVersion = sourceVersion
            _SourceColumnNullMapping = sourceColumnNullMapping
            _Value = value
        End Sub

        Public Property OleDbType() As OleDbType
            Get
                Return _OleDbType
            End Get
            Set(ByVal value As OleDbType)
                _OleDbType = value
                Select Case value
                    Case OleDbType.SmallInt : _DbType = DbType.Int16
                    Case OleDbType.Integer : _DbType = DbType.Int32
                    Case OleDbType.BigInt : _DbType = DbType.Int64
                    Case OleDbType.Single : _DbType = DbType.Single
                    Case OleDbType.Double : _DbType = DbType.Double
                    Case OleDbType.Currency : _DbType = DbType.Currency
                    Case OleDbType.Decimal, OleDbType.Numeric : _DbType = DbType.Decimal
                    Case OleDbType.Date, OleDbType.DBDate, OleDbType.DBTimeStamp : _DbType = DbType.DateTime
                    Case OleDbType.Boolean : _DbType = DbType.Boolean
                    Case OleDbType.TinyInt : _DbType = DbType.SByte
                    Case OleDbType.UnsignedTinyInt : _DbType = DbType.Byte
                    Case OleDbType.Guid : _DbType = DbType.Guid
                    Case OleDbType.Binary, OleDbType.VarBinary, OleDbType.LongVarBinary : _DbType = DbType.Binary
                    Case Else : _DbType = DbType.String
                End Select
            End Set
        End Property

        Public Overrides Property DbType() As DbType
            Get
                Return _DbType
            End Get
            Set(ByVal value As DbType)
                ' Setting DbType leaves OleDbType unchanged in this stub, whereas in
                ' OleDbParameter setting either one updates the other.
                _DbType = value
            End Set
        End Property

        Public Overrides Sub ResetDbType()
            OleDbType = OleDbType.VarWChar
        End Sub

        Public Overrides Property Direction() As ParameterDirection
            Get
                Return _Direction
            End Get
            Set(ByVal value As ParameterDirection)
                _Direction = value
            End Set
        End Property

        Public Overrides Property IsNullable() As Boolean
            Get
                Return _IsNullable
            End Get
            Set(ByVal value As Boolean)
                _IsNullable = value
            End Set
        End Property

        Public Overrides Property ParameterName() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Public Overrides Property Size() As Integer
            Get
                Return _Size
            End Get
            Set(ByVal value As Integer)
                _Size = value
            End Set
        End Property

        Public Overrides Property SourceColumn() As String
            Get
                Return _SourceColumn
            End Get
            Set(ByVal value As String)
                _SourceColumn = value
            End Set
        End Property

        Public Overrides Property SourceColumnNullMapping() As Boolean
            Get
                Return _SourceColumnNullMapping
            End Get
            Set(ByVal value As Boolean)
                _SourceColumnNullMapping = value
            End Set
        End Property

        Public Overrides Property SourceVersion() As DataRowVersion
            Get
                Return _SourceVersion
            End Get
            Set(ByVal value As DataRowVersion)
                _SourceVersion = value
            End Set
        End Property

        Public Overrides Property Value() As Object
            Get
                Return _Value
            End Get
            Set(ByVal value As Object)
                _Value = value
            End Set
        End Property

        Public Shadows Property Precision() As Byte
            Get
                Return _Precision
            End Get
            Set(ByVal value As Byte)
                _Precision = value
            End Set
        End Property

        Public Shadows Property Scale() As Byte
            Get
                Return _Scale
            End Get
            Set(ByVal value As Byte)
                _Scale = value
            End Set
        End Property

    End Class

    Public NotInheritable Class OleDbParameterCollection
        Inherits DbParameterCollection

        Private ReadOnly _Items As New List(Of OleDbParameter)

        Friend Sub New()
        End Sub

        Default Public Shadows Property Item(ByVal index As Integer) As OleDbParameter
            Get
                Return _Items(index)
            End Get
            Set(ByVal value As OleDbParameter)
                _Items(index) = value
            End Set
        End Property

        Default Public Shadows Property Item(ByVal parameterName As String) As OleDbParameter
            Get
                Return _Items(RangeCheck(parameterName))
            End Get
            Set(ByVal value As OleDbParameter)
                _Items(RangeCheck(parameterName)) = value
            End Set
        End Property

        Private Function RangeCheck(ByVal parameterName As String) As Integer
            Dim i As Integer = IndexOf(parameterName)
            If i < 0 Then Throw New IndexOutOfRangeException("An OleDbParameter with ParameterName '" & parameterName & "' is not contained by this OleDbParameterCollection.")
            Return i
        End Function

        Public Overloads Function Add(ByVal value As OleDbParameter) As OleDbParameter
            ' This stub accepts Nothing, and also a parameter that another collection already
            ' holds, whereas OleDbParameterCollection.Add throws in both cases.
            _Items.Add(value)
            Return value
        End Function

        Public Overloads Overrides Function Add(ByVal value As Object) As Integer
            _Items.Add(DirectCast(value, OleDbParameter))
            Return _Items.Count - 1
        End Function

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As OleDbParameter
            Return Add(New OleDbParameter(parameterName, value))
        End Function

        Public Overrides Sub AddRange(ByVal values As Array)
            For Each v As Object In values
                Add(v)
            Next
        End Sub

        Public Overrides Sub Clear()
            _Items.Clear()
        End Sub

        Public Overrides Function Contains(ByVal value As Object) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Function Contains(ByVal value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Sub CopyTo(ByVal array As Array, ByVal index As Integer)
            DirectCast(_Items, ICollection).CopyTo(array, index)
        End Sub

        Public Overrides ReadOnly Property Count() As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Public Overrides Function GetEnumerator() As IEnumerator
            Return _Items.GetEnumerator()
        End Function

        Protected Overrides Function GetParameter(ByVal index As Integer) As DbParameter
            Return _Items(index)
        End Function

        Protected Overrides Function GetParameter(ByVal parameterName As String) As DbParameter
            Return _Items(RangeCheck(parameterName))
        End Function

        Public Overrides Function IndexOf(ByVal value As Object) As Integer
            Return _Items.IndexOf(TryCast(value, OleDbParameter))
        End Function

        Public Overrides Function IndexOf(ByVal parameterName As String) As Integer
            Return _Items.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            _Items.Insert(index, DirectCast(value, OleDbParameter))
        End Sub

        Public Overrides Sub Remove(ByVal value As Object)
            _Items.Remove(DirectCast(value, OleDbParameter))
        End Sub

        Public Overrides Sub RemoveAt(ByVal index As Integer)
            _Items.RemoveAt(index)
        End Sub

        Public Overrides Sub RemoveAt(ByVal parameterName As String)
            _Items.RemoveAt(RangeCheck(parameterName))
        End Sub

        Protected Overrides Sub SetParameter(ByVal index As Integer, ByVal value As DbParameter)
            _Items(index) = DirectCast(value, OleDbParameter)
        End Sub

        Protected Overrides Sub SetParameter(ByVal parameterName As String, ByVal value As DbParameter)
            _Items(RangeCheck(parameterName)) = DirectCast(value, OleDbParameter)
        End Sub

        Public Overrides ReadOnly Property IsFixedSize() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property IsSynchronized() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property SyncRoot() As Object
            Get
                Return _Items
            End Get
        End Property

    End Class

End Namespace
