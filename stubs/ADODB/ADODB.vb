' Stand-in for ADODB (Microsoft ActiveX Data Objects: Connection, Recordset, Fields, Field and their enums) as far as
' the code uses them. Connection opens the OleDb stand-in (SQLite behind the Jet connection string); Recordset is a
' client-side recordset built field by field (Fields.Append, Open, AddNew) and kept in memory.

Imports System.Data.OleDb

Namespace Global.ADODB

    Public Enum CursorLocationEnum
        adUseNone = 1
        adUseServer = 2
        adUseClient = 3
    End Enum

    Public Enum CursorTypeEnum
        adOpenUnspecified = -1
        adOpenForwardOnly = 0
        adOpenKeyset = 1
        adOpenDynamic = 2
        adOpenStatic = 3
    End Enum

    Public Enum LockTypeEnum
        adLockUnspecified = -1
        adLockReadOnly = 1
        adLockPessimistic = 2
        adLockOptimistic = 3
        adLockBatchOptimistic = 4
    End Enum

    Public Enum FieldAttributeEnum
        adFldUnspecified = -1
        adFldIsNullable = &H20
    End Enum

    Public Enum DataTypeEnum
        adEmpty = 0
        adSmallInt = 2
        adInteger = 3
        adSingle = 4
        adDouble = 5
        adCurrency = 6
        adDate = 7
        adBoolean = 11
        adTinyInt = 16
        adUnsignedTinyInt = 17
        adUnsignedSmallInt = 18
        adUnsignedInt = 19
        adBigInt = 20
        adUnsignedBigInt = 21
        adChar = 129
        adVarWChar = 202
    End Enum

    Public Class Connection

        Private _Connection As OleDbConnection

        Public Property ConnectionString() As String = ""

        ''' <summary>
        ''' UserID, Password and Options are ignored in this stub, and only the connection string
        ''' reaches the OleDb connection; ADO passes the user and password on to the provider.
        ''' </summary>
        Public Sub Open(Optional ByVal ConnectionString As String = "", Optional ByVal UserID As String = "", Optional ByVal Password As String = "", Optional ByVal Options As Integer = -1)
            If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
            _Connection = New OleDbConnection(Me.ConnectionString)
            _Connection.Open()
        End Sub

        Public Sub Close()
            If _Connection IsNot Nothing Then _Connection.Close()
            _Connection = Nothing
        End Sub

    End Class

    Public Class Recordset

        Private ReadOnly _Fields As New Fields(Me)
        Friend ReadOnly Rows As New List(Of Object())
        Friend Position As Integer = -1

        Public Property CursorLocation() As CursorLocationEnum = CursorLocationEnum.adUseServer

        Public ReadOnly Property Fields() As Fields
            Get
                Return _Fields
            End Get
        End Property

        ''' <summary>
        ''' Opens the recordset built from its appended fields (no source); it starts empty.
        ''' </summary>
        Public Sub Open(Optional ByVal Source As Object = Nothing, Optional ByVal ActiveConnection As Object = Nothing, Optional ByVal CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified, Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional ByVal Options As Integer = -1)
            ' Source, ActiveConnection, CursorType and LockType are ignored here, so no query runs
            ' and the recordset always opens empty, unlike ADO, which fetches the rows of the
            ' source.
            Rows.Clear()
            Position = -1
        End Sub

        ''' <summary>
        ''' Adds an empty record and makes it the current one.
        ''' </summary>
        Public Sub AddNew(Optional ByVal FieldList As Object = Nothing, Optional ByVal Values As Object = Nothing)
            ' FieldList and Values are ignored in this stub, so every field starts as DBNull; ADO
            ' fills the new record from them.
            Dim record(_Fields.Count - 1) As Object
            For i As Integer = 0 To record.Length - 1
                record(i) = DBNull.Value
            Next
            Rows.Add(record)
            Position = Rows.Count - 1
        End Sub

    End Class

    Public Class Fields
        Implements IEnumerable

        Private ReadOnly _Recordset As Recordset
        Private ReadOnly _Items As New List(Of Field)

        Friend Sub New(ByVal Owner As Recordset)
            _Recordset = Owner
        End Sub

        Public Sub Append(ByVal Name As String, ByVal Type As DataTypeEnum, Optional ByVal DefinedSize As Integer = 0, Optional ByVal Attrib As FieldAttributeEnum = FieldAttributeEnum.adFldUnspecified, Optional ByVal FieldValue As Object = Nothing)
            _Items.Add(New Field(_Recordset, _Items.Count, Name, Type, DefinedSize, Attrib))
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                ' A name that matches no field gives Nothing in this stub, unlike ADO, which
                ' raises an error.
                If TypeOf Index Is String Then Return _Items.Find(Function(f) String.Equals(f.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                Return _Items(CInt(Index))
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function

    End Class

    Public Class Field

        Private ReadOnly _Recordset As Recordset
        Private ReadOnly _Ordinal As Integer

        Friend Sub New(ByVal Owner As Recordset, ByVal Ordinal As Integer, ByVal Name As String, ByVal Type As DataTypeEnum, ByVal DefinedSize As Integer, ByVal Attributes As FieldAttributeEnum)
            _Recordset = Owner
            _Ordinal = Ordinal
            Me.Name = Name
            Me.Type = Type
            Me.DefinedSize = DefinedSize
            Me.Attributes = Attributes
        End Sub

        Public ReadOnly Property Name() As String
        Public ReadOnly Property Type() As DataTypeEnum
        Public ReadOnly Property DefinedSize() As Integer
        Public ReadOnly Property Attributes() As FieldAttributeEnum

        ''' <summary>
        ''' The field's value in the current record.
        ''' </summary>
        Public Property Value() As Object
            Get
                Return _Recordset.Rows(_Recordset.Position)(_Ordinal)
            End Get
            Set(ByVal value As Object)
                _Recordset.Rows(_Recordset.Position)(_Ordinal) = value
            End Set
        End Property

    End Class

End Namespace
