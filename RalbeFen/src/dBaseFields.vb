' Holds dBase field definitions keyed by name; AddField builds each one, normalizing its name and
' fixing widths for date and logical types.
Option Strict Off
Option Explicit On

Public Class dBaseFields
    Inherits Dictionary(Of String, dBaseField)


    Public Function AddField(ByRef FieldName As String, ByRef DataType As dbaseDataTypes, _
                        Optional ByRef Width As Short = 0, Optional ByRef DecimalPoints As Short = 0) As dBaseField
        Dim mfield As dBaseField = New dBaseField
        ' Names are cut to 11 characters; being ByRef, the caller's variable changes too, as do
        ' Width and DecimalPoints below.
        If FieldName IsNot Nothing AndAlso FieldName.Length > 11 Then
            FieldName = FieldName.Substring(0, 11)
        End If
        If FieldName Is Nothing Then
            FieldName = "FN-" & Me.Count
        End If
        ' A clashing name is keyed as "F" plus the count (e.g. "F3" with three entries) while
        ' FieldName keeps the original; if that key exists too, Add throws.
        If Me.ContainsKey(FieldName) Then
            Me.Add("F" & Me.Count, mfield)
        Else
            Me.Add(FieldName, mfield)
        End If

        AddField = mfield
        Select Case DataType
            Case dbaseDataTypes.xDate
                Width = 8
                DecimalPoints = 0
            Case dbaseDataTypes.xLogical
                Width = 1
                DecimalPoints = 0
        End Select
        mfield.FieldName = FieldName
        mfield.FieldDataType = DataType
        mfield.FieldWidth = Width
        mfield.DecimalDigits = DecimalPoints
        mfield = Nothing
    End Function


    Public Sub New()
        MyBase.New()
    End Sub
End Class
