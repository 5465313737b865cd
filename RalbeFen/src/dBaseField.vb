''' <summary>
''' One field of an open dBase table: its definition, filled from the on-disk descriptor or by
''' dBaseFields.AddField, and the value of the current record, set by ReadRecord and read by
''' WriteRecord (reached as DBF.Fields("NAME").Value).
''' </summary>
Public Class dBaseField
    Public Property FieldName As String
    Public Property FieldDataType As dbaseDataTypes
    Public Property FieldWidth As Short
    Public Property DecimalDigits As Short
    Public Property Value As Object
End Class
