' Reads and alters the set of tables in Access database files through the Jet OLE DB provider, and
' formats dates as text. Each database method builds its own connection from the file path and
' closes it itself, so calls share no state and need no particular order.
Option Explicit On
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Public Class MDBUtils
    ' get the table list from access database 
    Public Function GetTableListFromAccess(ByVal DBFullName As String) As ArrayList
        GetTableListFromAccess = New ArrayList
        Dim cnn As New OleDbConnection
        cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;data Source=" & DBFullName
        cnn.Open()
        Dim dt As DataTable
        ' The four restrictions are catalog, schema, table name and table type, so only entries of
        ' type TABLE come back, leaving out system tables and views.
        dt = cnn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
        Dim i As Integer
        For i = 0 To dt.Rows.Count - 1
            GetTableListFromAccess.Add(dt.Rows(i)("TABLE_NAME").ToString)
        Next
        cnn.Close()
    End Function
    Public Function ContainsTable(ByVal DBFullName As String, ByVal TableName As String) As Boolean
        Dim TableList As New ArrayList
        Dim cnn As New OleDbConnection
        cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;data Source=" & DBFullName
        cnn.Open()
        Dim dt As DataTable
        dt = cnn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
        Dim i As Integer
        For i = 0 To dt.Rows.Count - 1
            TableList.Add(dt.Rows(i)("TABLE_NAME").ToString)
        Next
        cnn.Close()
        ' ArrayList.Contains compares strings by exact, case-sensitive equality, so a name
        ' differing only in case is not found.
        Return TableList.Contains(TableName)
    End Function
    Public Sub RenameTable(ByVal DataBaseName As String, ByVal CurrentName As String, ByVal NewName As String)
        Dim cnn As New OleDbConnection
        cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;data Source=" & DataBaseName
        cnn.Open()
        ' Create an ADOX catalog on the connection.
        Try
            Dim cat = CreateObject("ADOX.catalog")
            ' The catalog opens its own connection from this string rather than reusing the open
            ' cnn.
            cat.ActiveConnection = cnn.ConnectionString
            ' Rename the table.
            cat.Tables(CurrentName).Name = NewName
        Finally
            cnn.Close()
        End Try
        cnn = Nothing
    End Sub
    Public Function AccessDate(ByVal dateandtime As DateTime) As String
        Dim datestr, monthstr, yearstr As String
        ' Day 5 and month 3 are padded to "05" and "03", but the year is not padded.
        datestr = dateandtime.Day
        If Len(datestr) = 1 Then
            datestr = "0" + datestr
        End If
        monthstr = dateandtime.Month
        If Len(monthstr) = 1 Then
            monthstr = "0" + monthstr
        End If
        yearstr = dateandtime.Year

        Return yearstr & "-" & monthstr & "-" & datestr
    End Function
End Class
