' Stand-in for System.Data.OleDb's OleDbException, OleDbError and OleDbErrorCollection (the Access engine's errors).
' Raised by the stand-in's OleDbConnection and OleDbCommand when SQLite, the engine behind the .mdb file, refuses a
' statement or the database file can't be found. Each error carries SQLite's message and its result code.

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' The error a provider call raised; Errors holds one OleDbError per engine error.
    ''' </summary>
    Public NotInheritable Class OleDbException
        Inherits Common.DbException

        Private ReadOnly _Errors As OleDbErrorCollection

        Friend Sub New(ByVal Message As String, ByVal NativeError As Integer, ByVal Source As String, ByVal SQLState As String, ByVal Inner As Exception)
            MyBase.New(Message, Inner)
            _Errors = New OleDbErrorCollection
            _Errors.Add(New OleDbError(Message, NativeError, Source, SQLState))
            HResult = &H80004005
            MyBase.Source = Source
        End Sub

        Public ReadOnly Property Errors() As OleDbErrorCollection
            Get
                Return _Errors
            End Get
        End Property

    End Class

    ''' <summary>
    ''' One error reported by the engine.
    ''' </summary>
    Public NotInheritable Class OleDbError

        Private ReadOnly _Message As String
        Private ReadOnly _NativeError As Integer
        Private ReadOnly _Source As String
        Private ReadOnly _SQLState As String

        Friend Sub New(ByVal Message As String, ByVal NativeError As Integer, ByVal Source As String, ByVal SQLState As String)
            _Message = Message
            _NativeError = NativeError
            _Source = Source
            _SQLState = SQLState
        End Sub

        Public ReadOnly Property Message() As String
            Get
                Return _Message
            End Get
        End Property

        Public ReadOnly Property NativeError() As Integer
            Get
                Return _NativeError
            End Get
        End Property

        Public ReadOnly Property Source() As String
            Get
                Return _Source
            End Get
        End Property

        Public ReadOnly Property SQLState() As String
            Get
                Return _SQLState
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return _Message
        End Function

    End Class

    ''' <summary>
    ''' The errors of one OleDbException, indexed from 0.
    ''' </summary>
    Public NotInheritable Class OleDbErrorCollection
        Implements ICollection

        Private ReadOnly _Items As New ArrayList

        Friend Sub New()
        End Sub

        Friend Sub Add(ByVal Item As OleDbError)
            _Items.Add(Item)
        End Sub

        Public ReadOnly Property Count() As Integer Implements ICollection.Count
            Get
                Return _Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As OleDbError
            Get
                Return DirectCast(_Items(Index), OleDbError)
            End Get
        End Property

        Public Sub CopyTo(ByVal array As Array, ByVal index As Integer) Implements ICollection.CopyTo
            _Items.CopyTo(array, index)
        End Sub

        Private ReadOnly Property IsSynchronized() As Boolean Implements ICollection.IsSynchronized
            Get
                Return False
            End Get
        End Property

        Private ReadOnly Property SyncRoot() As Object Implements ICollection.SyncRoot
            Get
                Return Me
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function

    End Class

End Namespace
