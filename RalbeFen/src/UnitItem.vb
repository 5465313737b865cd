''' <summary>
''' Holds one measurement unit: its singular and plural display names, the unit system it belongs
''' to, a type and an integer ID. The constructor sets all five values at once. Afterwards, the
''' names, system and ID can be read or replaced through properties, while the type is only kept in
''' a private string field.
''' </summary>
Public Class UnitItem
    ''' <summary>
    ''' The UnitType enum value is stored in a String field, so it is kept as text.
    ''' </summary>
    Sub New(ByVal UnitName As String, ByVal PluralName As String, ByVal UnitSystemID As UnitSystem, ByVal UnitType As UnitTypeID, ByVal UnitID As Integer)
        _UnitName = UnitName
        _PluralName = PluralName
        _UnitSystemID = UnitSystemID
        _UnitType = UnitType
        _UnitID = UnitID
    End Sub


    Private _UnitName As String
    Property UnitName() As String
        Get
            Return _UnitName
        End Get
        Set(ByVal value As String)
            _UnitName = value
        End Set
    End Property

    Private _PluralName As String
    Property PluralName() As String
        Get
            Return _PluralName
        End Get
        Set(ByVal value As String)
            _PluralName = value
        End Set
    End Property

    Private _UnitSystemID As UnitSystem
    Property UnitSystemID() As UnitSystem
        Get
            Return _UnitSystemID
        End Get
        Set(ByVal value As UnitSystem)
            _UnitSystemID = value
        End Set
    End Property

    Private _UnitType As String


    ''' <summary>
    ''' The integer ID is set by the constructor and can be changed through the UnitID property.
    ''' </summary>
    Private _UnitID As Integer
    Public Property UnitID As Integer
        Get
            Return _UnitID
        End Get
        Set(ByVal value As Integer)
            _UnitID = value
        End Set
    End Property

End Class
