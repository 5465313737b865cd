' Part of the stand-in for System.Data.OleDb over SQLite: reads the Access (Jet) SQL the callers issue and writes what
' SQLite reads the same way. Brackets and back-ticks around names pass unchanged (SQLite reads both); #date# literals
' become quoted text in SQLite's date format; "int IDENTITY(1,1)" becomes SQLite's autonumber and a Single column
' REAL; each positional ? becomes a numbered parameter, so the command binds its parameters in order whatever their
' names.

Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Global.System.Data.OleDb

    Friend NotInheritable Class JetSql

        ' Jet's autonumber column: "int IDENTITY(1,1)", "int IDENTITY (1,1) PRIMARY KEY". SQLite numbers a row by
        ' itself only in an INTEGER PRIMARY KEY column.
        Private Shared ReadOnly IdentityColumn As New Regex("\bint(eger)?\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)(\s+PRIMARY\s+KEY)?", RegexOptions.IgnoreCase)
        ' Jet's Single column type; SQLite's driver reads a REAL column as Single.
        Private Shared ReadOnly SingleColumn As New Regex("(?<=^\s*(CREATE|ALTER)\s+TABLE\b.*\s)Single\b", RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        ''' <summary>
        ''' Returns the statement as SQLite reads it; ParamCount is the number of ? placeholders, named @p0, @p1, … in order.
        ''' </summary>
        Public Shared Function Translate(ByVal Sql As String, ByRef ParamCount As Integer) As String
            Dim sb As New StringBuilder
            Dim i As Integer = 0
            ParamCount = 0
            Do While i < Sql.Length
                Dim c As Char = Sql(i)
                Select Case c
                    Case "'"c, """"c, "["c, "`"c
                        ' A quoted string or name is copied whole, up to its closing mark.
                        Dim closeMark As Char = If(c = "["c, "]"c, c)
                        Dim j As Integer = Sql.IndexOf(closeMark, i + 1)
                        If j < 0 Then j = Sql.Length - 1
                        sb.Append(Sql, i, j - i + 1)
                        i = j + 1
                    Case "#"c
                        Dim j As Integer = Sql.IndexOf("#"c, i + 1)
                        Dim lit As String = If(j > i, Sql.Substring(i + 1, j - i - 1), "")
                        Dim d As DateTime
                        If j > i AndAlso DateTime.TryParse(lit, CultureInfo.InvariantCulture, DateTimeStyles.NoCurrentDateDefault, d) Then
                            ' Jet keeps a time alone as that time on day 0, 30 Dec 1899.
                            If d.Date = DateTime.MinValue.Date Then d = New DateTime(1899, 12, 30) + d.TimeOfDay
                            sb.Append("'").Append(d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)).Append("'")
                            i = j + 1
                        Else
                            sb.Append(c)
                            i += 1
                        End If
                    Case "?"c
                        sb.Append("@p").Append(ParamCount)
                        ParamCount += 1
                        i += 1
                    Case Else
                        sb.Append(c)
                        i += 1
                End Select
            Loop
            Return SingleColumn.Replace(IdentityColumn.Replace(sb.ToString(), "INTEGER PRIMARY KEY AUTOINCREMENT"), "REAL")
        End Function

    End Class

End Namespace
