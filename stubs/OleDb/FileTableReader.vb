' Part of the stand-in for System.Data.OleDb over SQLite: reads the files that the Jet/ACE text and dBase IV sources
' serve as tables (a delimited text file with or without a header row; a dBase .dbf file) into columns and rows, which
' OleDbConnection puts into an in-memory SQLite table named after the file.

Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace Global.System.Data.OleDb

    Friend NotInheritable Class FileTableReader

        ''' <summary>
        ''' A comma-delimited text file; quoted fields may hold commas. A column whose values all read as whole numbers
        ''' is Long, as numbers Double, otherwise String; an empty field is DBNull.
        ''' </summary>
        Public Shared Sub ReadDelimited(ByVal FileName As String, ByVal HasHeader As Boolean, ByVal Columns As List(Of String), ByVal Rows As List(Of Object()))
            ' Only commas separate fields here and no schema.ini is read, whereas the Jet text
            ' driver takes the format and column types from a schema.ini beside the file when one
            ' exists.
            Dim lines As New List(Of String())
            For Each line As String In File.ReadAllLines(FileName)
                If line.Trim() <> "" Then lines.Add(SplitLine(line))
            Next
            If lines.Count = 0 Then Exit Sub
            Dim width As Integer = 0
            For Each l As String() In lines
                width = Math.Max(width, l.Length)
            Next
            For i As Integer = 0 To width - 1
                If HasHeader AndAlso i < lines(0).Length AndAlso lines(0)(i).Trim() <> "" Then
                    Columns.Add(lines(0)(i).Trim())
                Else
                    Columns.Add("F" & (i + 1))
                End If
            Next
            If HasHeader Then lines.RemoveAt(0)
            For i As Integer = 0 To width - 1
                ' Every data row is scanned to type the column here, while the Jet text driver
                ' guesses a column's type from its first rows only (MaxScanRows, 25 by default).
                Dim allLong As Boolean = True, allDouble As Boolean = True
                Dim l As Long, d As Double
                For Each f As String() In lines
                    If i >= f.Length OrElse f(i) = "" Then Continue For
                    If Not Long.TryParse(f(i), NumberStyles.Integer, CultureInfo.InvariantCulture, l) Then allLong = False
                    If Not Double.TryParse(f(i), NumberStyles.Float, CultureInfo.InvariantCulture, d) Then allDouble = False
                Next
                For r As Integer = 0 To lines.Count - 1
                    If Rows.Count <= r Then Rows.Add(New Object(width - 1) {})
                    Dim v As String = If(i < lines(r).Length, lines(r)(i), Nothing)
                    If v Is Nothing OrElse v = "" Then
                        Rows(r)(i) = DBNull.Value
                    ElseIf allLong Then
                        Rows(r)(i) = Long.Parse(v, CultureInfo.InvariantCulture)
                    ElseIf allDouble Then
                        Rows(r)(i) = Double.Parse(v, NumberStyles.Float, CultureInfo.InvariantCulture)
                    Else
                        Rows(r)(i) = v
                    End If
                Next
            Next
        End Sub

        Private Shared Function SplitLine(ByVal Line As String) As String()
            Dim fields As New List(Of String)
            Dim sb As New StringBuilder
            Dim quoted As Boolean = False
            For i As Integer = 0 To Line.Length - 1
                Dim c As Char = Line(i)
                If c = """"c Then
                    If quoted AndAlso i + 1 < Line.Length AndAlso Line(i + 1) = """"c Then
                        sb.Append(c)
                        i += 1
                    Else
                        quoted = Not quoted
                    End If
                ElseIf c = ","c AndAlso Not quoted Then
                    fields.Add(sb.ToString())
                    sb.Length = 0
                Else
                    sb.Append(c)
                End If
            Next
            fields.Add(sb.ToString())
            Return fields.ToArray()
        End Function

        ''' <summary>
        ''' A dBase III/IV file: character fields as String, numbers as Long (no decimals) or Double, logicals as Boolean,
        ''' dates as DateTime; rows marked deleted are left out.
        ''' </summary>
        Public Shared Sub ReadDbf(ByVal FileName As String, ByVal Columns As List(Of String), ByVal Rows As List(Of Object()))
            Dim data As Byte() = File.ReadAllBytes(FileName)
            Dim enc As Encoding = Encoding.GetEncoding(28591)
            Dim recCount As Integer = BitConverter.ToInt32(data, 4)
            Dim headerLen As Integer = BitConverter.ToInt16(data, 8)
            Dim recLen As Integer = BitConverter.ToInt16(data, 10)
            Dim types As New List(Of Char), lengths As New List(Of Integer), decimals As New List(Of Integer)
            Dim pos As Integer = 32
            Do While pos + 32 <= headerLen AndAlso data(pos) <> &HD
                Columns.Add(enc.GetString(data, pos, 11).Split(ChrW(0))(0).Trim())
                types.Add(ChrW(data(pos + 11)))
                lengths.Add(data(pos + 16))
                decimals.Add(data(pos + 17))
                pos += 32
            Loop
            For r As Integer = 0 To recCount - 1
                Dim start As Integer = headerLen + r * recLen
                If start + recLen > data.Length Then Exit For
                If data(start) = AscW("*"c) Then Continue For
                Dim values(Columns.Count - 1) As Object
                Dim off As Integer = start + 1
                For i As Integer = 0 To Columns.Count - 1
                    Dim s As String = enc.GetString(data, off, lengths(i)).Trim()
                    off += lengths(i)
                    Dim v As Object = DBNull.Value
                    Select Case types(i)
                        Case "N"c, "F"c
                            Dim d As Double
                            If Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then v = If(decimals(i) = 0 AndAlso types(i) = "N"c, CObj(CLng(d)), CObj(d))
                        Case "L"c
                            If s <> "" AndAlso "TtYy".IndexOf(s(0)) >= 0 Then v = True
                            If s <> "" AndAlso "FfNn".IndexOf(s(0)) >= 0 Then v = False
                        Case "D"c
                            Dim d As DateTime
                            If DateTime.TryParseExact(s, "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then v = d
                        Case Else
                            v = s
                    End Select
                    values(i) = v
                Next
                Rows.Add(values)
            Next
        End Sub

        ''' <summary>
        ''' Column definitions for CREATE TABLE, typed after the first value in each column.
        ''' </summary>
        Public Shared Function ColumnDefs(ByVal QuotedNames As List(Of String), ByVal Rows As List(Of Object())) As String()
            Dim defs(QuotedNames.Count - 1) As String
            For i As Integer = 0 To QuotedNames.Count - 1
                Dim type As String = "TEXT"
                For Each values As Object() In Rows
                    If i >= values.Length OrElse values(i) Is Nothing OrElse values(i) Is DBNull.Value Then Continue For
                    If TypeOf values(i) Is Long Then type = "INTEGER"
                    If TypeOf values(i) Is Double Then type = "DOUBLE"
                    If TypeOf values(i) Is Boolean Then type = "BIT"
                    If TypeOf values(i) Is DateTime Then type = "DATE"
                    Exit For
                Next
                defs(i) = QuotedNames(i) & " " & type
            Next
            Return defs
        End Function

    End Class

End Namespace
