' Reads and writes dBase table files through one open FileStream laid out as a 32-byte header, one
' 32-byte descriptor per field, a header terminator byte, then fixed-width text records that each
' start with a one-byte flag. OpenDatabase or CreateDatabase fills Fields and sets the layout
' numbers DataStartLoc and NumBytesPerRec. The Move calls seek by those numbers, and ReadRecord
' then parses the row into the Fields values. Edits go the other way: the caller sets Fields
' values, calls AddNew for an append, then calls Update, and WriteRecord turns the values into one
' padded text record and, for appends, rewrites the header count. GetDataTable and
' SaveDataTableToDBaseIV copy whole tables to and from a DataTable and close the file when they
' finish. Option Compare Text makes the string comparisons here, such as type letters and field
' names, ignore case.
Option Compare Text

Imports System.IO

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class dBaseIV
    ''' <summary>
    ''' In-memory form of the file header. WriteHeader and ReadHeader move its members to and from
    ''' the file in declaration order, so the member order here follows the byte order on disk.
    ''' </summary>
    Private Structure dBaseIVHeaderDef
        Dim Version As Char
        Dim LastUpdate() As Byte
        Dim NumRecs As Integer
        Dim NumBytesHeader As Int16
        Dim NumBytesRec As Int16
        Dim Reserved() As Byte
        Dim IncompleteTransaction As Byte
        Dim EncryptionFlag As Byte
        Dim MultiUserEnv() As Byte
        Dim MDXFileFlag As Byte
        Dim LanguageDriverID As Byte
        Dim Reserved2() As Byte

        ''' <summary>
        ''' Arrays in a structure start as Nothing, so this must run before any indexed write such
        ''' as LastUpdate(0). The upper bounds give 3, 2, 12 and 2 bytes.
        ''' </summary>
        Sub Initialize()
            ReDim LastUpdate(2)
            ReDim Reserved(1)
            ReDim MultiUserEnv(11)
            ReDim Reserved2(1)
        End Sub
    End Structure


    ''' <summary>
    ''' One field descriptor. An 11-character name, a type letter, 4 address bytes, width, decimal
    ''' count, 2 reserved bytes, work area, 10 reserved bytes and a flag add up to 32 bytes, which
    ''' is why descriptors sit at multiples of 32.
    ''' </summary>
    Private Structure dBaseIVFieldIODef
        Dim Name() As Char
        Dim DataType As Char
        Dim DataAddress() As Byte
        Dim FieldLength As Byte
        Dim DecimalCount As Byte
        Dim Reserved() As Byte
        Dim WorkAreaID As Byte
        Dim Reserved2() As Byte
        Dim ProductionMDXFlag As Byte

        ''' <summary>
        ''' Sizes the arrays to 11, 4, 2 and 10 elements. CreateDatabase writes Reserved and
        ''' Reserved2 by index, so those writes would fail without this call.
        ''' </summary>
        Sub Initialize()
            ReDim Name(10)
            ReDim DataAddress(3)
            ReDim Reserved(1)
            ReDim Reserved2(9)
        End Sub
    End Structure


    ''' <summary>
    ''' Per-column definitions and current-row values, keyed by name. ReadRecord fills the values
    ''' and WriteRecord reads them, and both walk the collection in its enumeration order, which
    ''' must match the column order in the file.
    ''' </summary>
    Public Fields As dBaseFields
    Private Header As dBaseIVHeaderDef
    ''' <summary>
    ''' Set by AddNew and UI_AddNew. It tells WriteRecord to append at the end instead of
    ''' overwriting CurrentRecord, and it is cleared after an append or a move.
    ''' </summary>
    Private NewRec As Boolean
    Private FNum As Short
    ''' <summary>
    ''' 1-based number of the record last positioned on; 0 before the first move.
    ''' </summary>
    Private CurrentRecord As Integer
    ''' <summary>
    ''' One more than the header length, so record n starts at DataStartLoc - 1 + (n - 1) *
    ''' NumBytesPerRec, which is why every seek subtracts 1.
    ''' </summary>
    Private DataStartLoc As Integer
    ''' <summary>
    ''' Full record length, including the leading flag byte.
    ''' </summary>
    Private NumBytesPerRec As Integer
    ''' <summary>
    ''' Kept equal to Header.NumRecs; WriteRecord raises both when it appends.
    ''' </summary>
    Private _RecordCount As Integer
    Private _BeginOfFile As Boolean
    Private _EndOfFile As Boolean
    Private _DatabaseName As String
    Dim _DBBytes() As Byte
    Private dbFile As FileStream
    Private br As BinaryReader
    Private _ReadOnly As Boolean
    Private _IsDirty As Boolean

    Public Sub New()
        Fields = New dBaseFields
    End Sub


    ''' <summary>
    ''' Returns 0 when the file opened and every descriptor was read, 1 on an unknown field type
    ''' letter, 2 when the name is empty or the file is missing, and 3 when the first header byte is
    ''' not the accepted version.
    ''' </summary>
    Public Function OpenDatabase(ByRef DBFFileName As String) As Integer
        Dim Now As DateTime
        Dim Year As Integer
        Dim Month As Integer
        Dim Day As Integer
        Dim NumFields As Integer
        Dim LastYear As Integer
        Dim FldNames() As dBaseIVFieldIODef
        Dim FieldWidth As Integer
        Dim FieldDecPoints As Integer
        Dim dType As dbaseDataTypes
        Dim FieldName As String
        Dim PropFieldName As String
        Dim LastUpdate As String

        '***************************************************************
        ' Function:         OpenDatabase
        ' Date:             02-14-03
        ' Version:          2.0  Based on C++ version from Borland Developers guide
        ' Updated:          01-28-04
        ' Description:      CloseDatabase the current database, open the new database.
        ' Parameters:       DBFFileName        Name of the dbase file to open.
        '************************************************************************

        CloseDatabase()

        ' Any earlier database has already been closed at this point, so a result of 2 leaves
        ' nothing open.
        If DBFFileName = "" Then
            OpenDatabase = 2
            Exit Function
        End If

        Dim fi As New FileInfo(DBFFileName)
        If Not fi.Exists Then
            OpenDatabase = 2 '2 = db not found
            Exit Function
        End If
        _DatabaseName = DBFFileName
        Try
            ' Tries read-write with shared access first. If that throws, it falls back to
            ' read-only access and sets _ReadOnly, and Update then skips writing.
            dbFile = New FileStream(DBFFileName, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite)
            _ReadOnly = False
        Catch ex As Exception
            dbFile = New FileStream(DBFFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
            _ReadOnly = True
        End Try


        br = New BinaryReader(dbFile)

        Header.Initialize()
        ' ReadHeader builds and returns its own initialized structure, so this result replaces the
        ' one prepared by the Initialize call just before.
        Header = ReadHeader()
        ' Only the byte 3 is accepted. Any other first byte closes the reader and the file and
        ' returns 3.
        Select Case Header.Version
            Case Chr(3)  ' 03h is basic ver
                'Success, Do Nothing
            Case Else
                br.Close()
                dbFile.Close()
                OpenDatabase = 3 '3 = not a valid DBase III file
                Exit Function
        End Select

        ' The header stores years since 1900, so a stored 120 becomes 2020.
        Year = Header.LastUpdate(0) + 1900
        Month = Header.LastUpdate(1)
        Day = Header.LastUpdate(2)
        ' Divides the header length by 32 and drops the main header: a 129-byte header gives 129 \
        ' 32 - 1 = 3 fields, and integer division drops the terminator byte.
        NumFields = (Header.NumBytesHeader \ 32) - 1
        ReDim FldNames(NumFields)

        _RecordCount = Header.NumRecs

        ' The date is assembled as M/D/YYYY and parsed with US rules only as a check. A failed
        ' parse stores the current time in a local, and opening goes on.
        LastUpdate = Month & "/" & Day & "/" & Year

        Dim usCulture As New System.Globalization.CultureInfo("en-US", False)
        Dim dateFmt As System.Globalization.DateTimeFormatInfo = usCulture.DateTimeFormat
        Try
            Convert.ToDateTime(LastUpdate, dateFmt)
        Catch exp As Exception
            Now = DateAndTime.Now
        End Try

        'Get the field definitions
        Fields = Nothing
        Fields = New dBaseFields

        ' For a 129-byte header DataStartLoc is 130, so record 1 is read from offset 129.
        DataStartLoc = Header.NumBytesHeader + 1
        NumBytesPerRec = Header.NumBytesRec

        For i = 0 To NumFields - 1
            ' Descriptor i sits right after the main header at offset 32 * (i + 1). The code seeks
            ' to it each time rather than relying on where the previous read stopped.
            dbFile.Seek(32 * (i + 1), SeekOrigin.Begin)

            FldNames(i).Initialize()

            With FldNames(i)
                Dim NameBytes() As Byte = br.ReadBytes(11)
                Try
                    ' A shared helper turns the name bytes into text. If it throws, the column is
                    ' named COL plus its index, for example COL4.
                    .Name = CommonFunctions.ByteArrayToString(NameBytes).ToCharArray
                Catch ex As Exception
                    .Name = ("COL" & i).ToCharArray
                End Try
                ' The reads follow the descriptor layout byte for byte.
                .DataType = br.ReadChar
                .DataAddress = br.ReadBytes(4)
                .FieldLength = br.ReadByte()
                .DecimalCount = br.ReadByte()
                .Reserved = br.ReadBytes(2)
                .WorkAreaID = br.ReadByte()
                .Reserved = br.ReadBytes(10)
                .ProductionMDXFlag = br.ReadByte()
            End With

            ' Type letters map to the four supported kinds, and F counts as numeric. Because of
            ' Option Compare Text, lowercase letters match too. Any other letter stops with result
            ' 1, and no further fields are loaded.
            Select Case FldNames(i).DataType
                Case "C"
                    dType = dbaseDataTypes.xCharacter
                Case "D"
                    dType = dbaseDataTypes.xDate
                Case "N", "F"
                    dType = dbaseDataTypes.xNumeric
                Case "L"
                    dType = dbaseDataTypes.xLogical
                Case Else
                    'Bad data type abort.
                    OpenDatabase = 1 '1 = Bad data type
                    Exit Function
            End Select
            ' The stored name ends at its first null. The single spelling ALTIDUDE is stored under
            ' ALTITUDE.
            FieldName = CharArraytoString(FldNames(i).Name)
            If FieldName = "ALTIDUDE" Then
                PropFieldName = "ALTITUDE"
            Else
                PropFieldName = FieldName
            End If
            ' A name that is already present, which can happen when long names were cut to the
            ' same prefix, is replaced by F plus the current field count. A clash on the fourth
            ' field therefore becomes F3.
            If Fields.ContainsKey(PropFieldName) Then
                'Problem With dBase and perhaps other Field Names...
                'Fieldnames must be unique but can be truncated potentially making them duplicated, find out if this is so and handle it...
                Dim FName As String = "F" & Fields.Count
                Fields.AddField(FName, dType, FldNames(i).FieldLength, FldNames(i).DecimalCount)
            Else
                Fields.AddField(PropFieldName, dType, FldNames(i).FieldLength, FldNames(i).DecimalCount)
            End If
        Next

        ' After the last descriptor, the reader sits on the header terminator byte, and this read
        ' consumes it.
        Dim EOFChar As Byte = br.ReadByte

        OpenDatabase = 0 '0 = opened OK.
    End Function

    ''' <summary>
    ''' Finds a free name by replacing the last character with a counter. If NAME is already
    ''' present, it tries NAM1, NAM2 and so on until Fields has no such key.
    ''' </summary>
    Private Function HandleDupFieldName(ByVal ProposedName As String) As String
        Dim i As Integer = 1
        If Fields.ContainsKey(ProposedName) Then
            Dim str As String
            Dim contains As Boolean
            Do
                str = ProposedName.Substring(0, ProposedName.Length - 1) & i
                contains = Fields.ContainsKey(str)
                i += 1
            Loop Until Not contains
            Return str
        Else
            Return ProposedName
        End If

    End Function

    ''' <summary>
    ''' Does nothing unless a reader is open. It also sets Fields to Nothing, so a caller must open
    ''' or create a database, or assign a new dBaseFields, before using Fields again.
    ''' </summary>
    Public Sub CloseDatabase()
        If Not br Is Nothing Then
            br.BaseStream.Flush()
            br.Close()
            br = Nothing
            dbFile.Close()
            dbFile = Nothing
            Header = Nothing
            Fields = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Writes a header and field descriptors for the definitions already placed in Fields, with no
    ''' records, then closes the file. It returns True only when no duplicate name was found.
    ''' FileMode.CreateNew makes it throw if the file already exists.
    ''' </summary>
    Public Function CreateDatabase(ByRef DBFFileName As String) As Boolean
        '***************************************************************
        ' Function:         CreateDatabase
        ' Date:             02-14-03
        ' Version:          2.0  Based on C++ version from Borland Developers guide



        Dim Year As Integer
        Dim Month As Integer
        Dim Day As Integer
        Dim LastYear As Integer
        Dim EndHeader As Byte = 13
        Dim errstr As String
        Dim FieldDef As dBaseIVFieldIODef
        Dim dBaseFieldDataTypeStr As String = ""
        Dim loc As Integer
        Dim bw As BinaryWriter


        '************************************************************************

        'must assign a path ans a field name or the file can't get the fields...

        FieldDef = Nothing
        _DatabaseName = DBFFileName

        dbFile = New FileStream(DBFFileName, FileMode.CreateNew, FileAccess.ReadWrite, FileShare.ReadWrite)

        Header.Initialize()
        FieldDef.Initialize()

        bw = New BinaryWriter(dbFile)

        ' The order matters here. Names are first null-padded to 11 characters and compared, then
        ' widths are raised to their minimums, and only after that is the record length computed
        ' from those widths.
        errstr = CheckForDupFieldNames()
        SetMinFieldReqs()

        If errstr = "" Then
            Month = Convert.ToInt16(Now.Month)
            Day = Convert.ToInt16(Now.Day)
            Year = Convert.ToInt16(Now.Year)
            If Year < 2000 Then Year = Convert.ToInt16(Year + 2000)  'Sadly, we have to deal with this now.
            ' LastYear is years since 1900, the form to which OpenDatabase adds 1900 back.
            LastYear = Convert.ToInt16(Year - 1900)

            '***************Setup Header***************************
            Header.Version = Chr(3)
            Header.LastUpdate(0) = Convert.ToByte(LastYear)
            Header.LastUpdate(1) = Convert.ToByte(Month)
            Header.LastUpdate(2) = Convert.ToByte(Day)
            Header.NumRecs = 0  'no records to get yet
            ' One 32-byte descriptor per field, plus the 32-byte main header and one terminator
            ' byte: three fields give 3 * 32 + 32 + 1 = 129.
            Header.NumBytesHeader = Convert.ToInt16((Fields.Count * 32) + 32 + 1)
            ' Sum of the widths plus the flag byte, computed after SetMinFieldReqs has fixed the
            ' widths.
            Header.NumBytesRec = Convert.ToInt16(CalcRecordLength())
            _RecordCount = Header.NumRecs
            DataStartLoc = Header.NumBytesHeader + 1
            NumBytesPerRec = Header.NumBytesRec

            Header.Reserved(0) = 0
            Header.Reserved2(1) = 0
            Header.Reserved2(0) = 0
            Header.Reserved2(1) = 0
            Header.EncryptionFlag = 0
            Header.IncompleteTransaction = 0
            Header.LanguageDriverID = 87

            ' The header is written first at offset 0; each descriptor is then placed at its own
            ' offset by seeking.
            WriteHeader()

            'Create the field definitions
            '***************************************************
            ' Write Field Definitions
            ' trailer after last field def and no EOF (26)
            ' yet since no records yet.
            '***************************************************

            For Each fld As KeyValuePair(Of String, dBaseField) In Fields
                ' Maps each kind back to its type letter; numeric fields are written as N.
                Select Case fld.Value.FieldDataType
                    Case dbaseDataTypes.xDate
                        dBaseFieldDataTypeStr = "D"
                    Case dbaseDataTypes.xCharacter
                        dBaseFieldDataTypeStr = "C"
                    Case dbaseDataTypes.xLogical
                        dBaseFieldDataTypeStr = "L"
                    Case dbaseDataTypes.xNumeric
                        dBaseFieldDataTypeStr = "N"
                End Select


                ' CheckForDupFieldNames has already null-padded FieldName to 11 characters, so the
                ' name fills the 11-character slot.
                FieldDef.Name = fld.Value.FieldName.ToCharArray
                FieldDef.DataType = Convert.ToChar(dBaseFieldDataTypeStr)
                FieldDef.DataAddress(0) = 0
                FieldDef.DataAddress(1) = 0
                FieldDef.DataAddress(2) = 0
                FieldDef.DataAddress(3) = 0
                FieldDef.FieldLength = fld.Value.FieldWidth
                FieldDef.DecimalCount = fld.Value.DecimalDigits

                ' Descriptor loc goes to offset 32 * (loc + 1), right after the main header.
                dbFile.Seek(32 * (loc + 1), SeekOrigin.Begin)

                With FieldDef
                    ' Writes the bytes in descriptor order, 32 in all, matching what OpenDatabase
                    ' reads back.
                    bw.Write(.Name)
                    bw.Write(.DataType)
                    bw.Write(.DataAddress(0))
                    bw.Write(.DataAddress(1))
                    bw.Write(.DataAddress(2))
                    bw.Write(.DataAddress(3))
                    bw.Write(.FieldLength)
                    bw.Write(.DecimalCount)
                    bw.Write(.Reserved(0))
                    bw.Write(.Reserved(1))
                    bw.Write(.WorkAreaID)
                    bw.Write(.Reserved2(0))
                    bw.Write(.Reserved2(1))
                    bw.Write(.Reserved2(2))
                    bw.Write(.Reserved2(3))
                    bw.Write(.Reserved2(4))
                    bw.Write(.Reserved2(5))
                    bw.Write(.Reserved2(6))
                    bw.Write(.Reserved2(7))
                    bw.Write(.Reserved2(8))
                    bw.Write(.Reserved2(9))
                    bw.Write(.ProductionMDXFlag)
                End With

                loc += 1
            Next

            'Write the last byte of the header, 13 = eof
            bw.Write(EndHeader)
        Else
            ' On a duplicate name, only the message is shown. The file is left empty and False
            ' is returned.
            MsgBox(errstr, MsgBoxStyle.OkOnly, "Dbase Create Error!")
        End If

        ' The file is closed in both outcomes, so callers reopen it with OpenDatabase before
        ' adding records.
        bw.Flush()
        bw.Close()
        bw = Nothing
        dbFile.Close()
        Return errstr = ""

    End Function

    ''' <summary>
    ''' Reopens the same file and puts the reader back at the position it had, so the offset of the
    ''' current record survives the reopen.
    ''' </summary>
    Public Sub CloseAndOpen()

        Dim Cur As Long

        If Not br Is Nothing Then
            Cur = br.BaseStream.Position
            br.BaseStream.Flush()
            br.Close()
            dbFile.Close()
        End If

        ' OpenOrCreate with no access argument opens the file for reading and writing.
        dbFile = New FileStream(_DatabaseName, FileMode.OpenOrCreate)
        br = New BinaryReader(dbFile)
        br.BaseStream.Position = Cur

    End Sub

    ''' <summary>
    ''' Returns False when the target exists and overwriting was not asked for, or when creation
    ''' fails. Otherwise it writes every row and closes the file.
    ''' </summary>
    Public Function SaveDataTableToDBaseIV(ByVal DBFFileName As String, ByVal SourceDataTable As DataTable, Optional ByVal OverWriteDestIfExists As Boolean = False) As Boolean

        Dim fi As New FileInfo(DBFFileName)

        Dim fldnames As New List(Of String)

        If OverWriteDestIfExists Then
            If fi.Exists Then
                Me.CloseDatabase()
                ' Any open file is closed first, then the existing file is handed to
                ' WinAPI.Recycle before a new file is created under the same name.
                WinAPI.Recycle(DBFFileName)
            End If
        Else
            If fi.Exists Then Return False 'Can't save to a file that exists unless you specify.
        End If

        Fields = New dBaseFields ' (GC will get the old one)

        'Make the database (first get the field names)
        Dim ColCount As Integer = 0

        For Each c As DataColumn In SourceDataTable.Columns
            ' Columns whose names start with GKT_, such as the index column that GetDataTable
            ' adds, are left out of the file.
            If Not c.ColumnName.StartsWith("GKT_") Then
                Dim ct = c.DataType.ToString
                Dim fieldname As String = c.ColumnName
                Dim FieldWidth As Int16 = Convert.ToInt16(c.MaxLength)
                ' A string column with no length limit reports MaxLength -1 and is given 25
                ' characters; WriteRecord cuts longer text to that width.
                If FieldWidth = -1 And ct = "System.String" Then FieldWidth = 25
                ' Only these six column types are mapped. A column of any other type goes into
                ' neither Fields nor fldnames, so the two lists stay in step.
                Select Case ct
                    Case "System.DateTime"
                        Fields.AddField(fieldname, dbaseDataTypes.xDate, 8, 0)
                        fldnames.Add(fieldname)
                    Case "System.String"
                        Fields.AddField(fieldname, dbaseDataTypes.xCharacter, FieldWidth, 0)
                        fldnames.Add(fieldname)
                    Case "System.Boolean"
                        Fields.AddField(fieldname, dbaseDataTypes.xLogical, 1, 0)
                        fldnames.Add(fieldname)
                    Case "System.Int32"
                        Fields.AddField(fieldname, dbaseDataTypes.xNumeric, 14, 0)
                        fldnames.Add(fieldname)
                    Case "System.Single"
                        Fields.AddField(fieldname, dbaseDataTypes.xNumeric, 16, 6)
                        fldnames.Add(fieldname)
                    Case "System.Double"
                        Fields.AddField(fieldname, dbaseDataTypes.xNumeric, 20, 8)
                        fldnames.Add(fieldname)
                End Select
            Else
                ColCount += 1
            End If
        Next

        ' OpenDatabase rebuilds Fields from the file. Its keys are the stored, possibly
        ' truncated names, so each row value is looked up by its source column name in order.
        If CreateDatabase(DBFFileName) Then
            ' OpenDatabase rebuilds Fields with the stored widths and sets the record layout that
            ' AddNew and Update rely on.
            OpenDatabase(DBFFileName)
        Else
            Return False
        End If

        ''Add the records
        Dim RecCount As Integer = SourceDataTable.Rows.Count
        Dim CurrCount As Integer

        Dim p As New frmProgress

        p.Label1.Text = "Saving Data Table"
        p.Show()

        SourceDataTable.AcceptChanges()

        For Each r As DataRow In SourceDataTable.Rows
            ' Each row is appended. AddNew marks the next write as new, the values are set as
            ' trimmed text, and Update writes the record and raises the header count.
            AddNew()
            Dim fIdx As Integer = 0
            For Each f As KeyValuePair(Of String, dBaseField) In Fields
                Try
                    ' fIdx walks fldnames in step with Fields, so the nth stored field gets the
                    ' value of the nth kept source column.
                    f.Value.Value = Trim(r(fldnames(fIdx)).ToString)
                Catch ex As Exception
                    MessageBox.Show(ex.Message & vbCrLf & _
                         "The input column name is probably to long for a DBF file.")
                End Try
                fIdx += 1
            Next
            Update()
            CurrCount += 1
            ' The bar and message pump update every 100 rows: after 300 of 1,200 rows the bar
            ' shows 25.
            If CurrCount Mod 100 = 0 Then
                p.ProgressBar1.Value = Convert.ToInt32((CurrCount / RecCount) * 100)
                Application.DoEvents()
            End If
        Next
        p.Close()

        ' The file is closed after the last row, so Fields is Nothing when this returns.
        CloseDatabase()
        Return True

    End Function

    ''' <summary>
    ''' Loads every record into a new DataTable named after the file, with one typed column per
    ''' field. Unless NoIndex is True, it adds a GKT_IDX primary-key column numbered from 1. The
    ''' database is closed at the end.
    ''' </summary>
    Public Function GetDataTable(ByVal NoIndex As Boolean) As DataTable

        Dim dtb As New DataTable(System.IO.Path.GetFileNameWithoutExtension(_DatabaseName))

        Dim loc As Integer
        Dim v, VarDefault As Object
        Dim Cols() As DataColumn
        Dim dColType As DataColumn
        Dim idx() As Integer = Nothing
        Dim coltype As Type = Nothing
        Dim AK(0) As DataColumn
        Dim k As Integer = 0
        Dim usCulture As New System.Globalization.CultureInfo("en-US", False)
        Dim dateFmt As System.Globalization.DateTimeFormatInfo = usCulture.DateTimeFormat
        Dim iDate As Date = New Date(Now.Year, Now.Month, Now.Day)
        Dim StartTime As Integer = System.Environment.TickCount

        ' k counts fields from 1, and idx gathers the positions of the date columns.
        For Each fld As KeyValuePair(Of String, dBaseField) In Fields
            k += 1
            Dim FieldType As dbaseDataTypes = fld.Value.FieldDataType
            dColType = New DataColumn(fld.Value.FieldName)

            Select Case FieldType
                Case dbaseDataTypes.xDate
                    coltype = Type.GetType("System.DateTime")
                    If idx Is Nothing Then
                        ReDim idx(0)
                        idx(idx.GetUpperBound(0)) = k
                    Else
                        ReDim Preserve idx(idx.Length)
                        idx(idx.GetUpperBound(0)) = k
                    End If
                    VarDefault = iDate
                Case dbaseDataTypes.xCharacter
                    coltype = Type.GetType("System.String")
                    VarDefault = ""
                    dColType.MaxLength = fld.Value.FieldWidth
                Case dbaseDataTypes.xLogical
                    coltype = Type.GetType("System.Boolean")
                    VarDefault = False
                Case dbaseDataTypes.xNumeric
                    ' Numeric fields with no decimals become Int32 columns; the rest become
                    ' Double.
                    If fld.Value.DecimalDigits = 0 Then
                        coltype = Type.GetType("System.Int32")
                        VarDefault = 0
                    Else
                        coltype = Type.GetType("System.Double")
                        VarDefault = 0
                    End If
            End Select


            dColType.DataType = coltype
            dColType.DefaultValue = VarDefault
            Try
                ' If the table already has a column with that name, this one is renamed F_ plus
                ' the current column count, for example F_2 when two columns exist.
                dtb.Columns.Add(dColType)
            Catch ex As Exception
                dColType.ColumnName = "F_" & dtb.Columns.Count
                dtb.Columns.Add(dColType)
            End Try
        Next

        ' The index column comes after all the field columns, so its value goes last in each row's
        ' item array.
        If Not NoIndex Then
            Dim iColType As New DataColumn()
            iColType.ColumnName = "GKT_IDX"
            coltype = Type.GetType("System.Int32")
            iColType.DataType = coltype
            dtb.Columns.Add(iColType)
            AK(0) = iColType
            dtb.PrimaryKey = AK
        End If

        MoveFirst()
        Dim rCount As Integer = Me.RecordCount
        Dim p As New frmProgress
        p.Label1.Text = "Loading Data Table"
        p.Show()
        Dim ColLen As Integer, ColInc As Integer
        ' Each pass copies the values that the last move loaded into Fields and then advances.
        ' MoveFirst has already loaded record 1.
        For j = 0 To RecordCount - 1
            If Not NoIndex Then
                ColInc = 0
            Else
                ColInc = -1
            End If
            ' Slots 0 to Fields.Count - 1 hold the field values, plus one extra slot when the
            ' index is kept: three fields give four slots, or three with NoIndex.
            Dim ia(Fields.Count + ColInc) As Object
            Dim r As DataRow = dtb.NewRow
            loc = 0
            For Each fld As KeyValuePair(Of String, dBaseField) In Fields
                If fld.Value.FieldDataType = dbaseDataTypes.xDate Then
                    Dim dRet As Date
                    Try
                        ' Dates arrive from ReadRecord as MM/DD/YYYY text and are parsed with US
                        ' rules. This exact text, or any parse that fails, becomes today's date.
                        If Convert.ToString(fld.Value.Value) = "0//00/00/0" Then
                            fld.Value.Value = iDate
                        End If

                        dRet = Convert.ToDateTime(fld.Value.Value, dateFmt)
                        fld.Value.Value = dRet
                    Catch ex As Exception
                        dRet = Convert.ToDateTime(iDate, dateFmt)
                        fld.Value.Value = dRet
                    End Try

                End If
                ia(loc) = fld.Value.Value
                loc += 1

            Next
            ' Row numbers start at 1, matching record numbers.
            If Not NoIndex Then ia(loc) = j + 1
            r.ItemArray = ia
            dtb.Rows.Add(r)
            Me.MoveNext()
            If j Mod 100 = 0 Then
                p.ProgressBar1.Value = Convert.ToInt32((j / rCount) * 100)
                Application.DoEvents()
            End If
        Next
        ' Closing here releases the file and sets Fields to Nothing; call OpenDatabase again to
        ' use the object afterwards.
        CloseDatabase()

        p.Close()


        Return dtb

    End Function

    ''' <summary>
    ''' Only marks the next Update as an append. The values already in Fields are written as they
    ''' stand, so callers set every field first.
    ''' </summary>
    Public Sub AddNew()
        'Makes sure Current record is at EOF
        NewRec = True
    End Sub

    Public Sub UI_AddNew()
        Dim f As New DialogNewRec
        ' Seeks to where the next record will start: with a 129-byte header, 35-byte records and
        ' two records, 130 + 2 * 35 - 1 = 199.
        dbFile.Seek(DataStartLoc + _RecordCount * NumBytesPerRec - 1, SeekOrigin.Begin)  '- 1 because header end char is right at end of last rec
        CurrentRecord = _RecordCount + 1
        NewRec = True
        f.LoadGridForEdit(Fields, Me)

        f.ShowDialog()
    End Sub

    Public Sub UI_Edit()
        Dim f As New DialogNewRec
        f.LoadGridForEdit(Fields, Me)
        f.ShowDialog()
    End Sub

    ''' <summary>
    ''' Writes nothing when the file was opened read-only.
    ''' </summary>
    Public Sub Update()
        If Not _ReadOnly Then
            WriteRecord()
        End If
    End Sub
    ''' <summary>
    ''' Steps back one record and reads it; on record 1 nothing changes.
    ''' </summary>
    Public Sub MovePrevious()
        'should always be at least on record (function can handle the condition of zero records,
        'but sub can not
        If CurrentRecord > 1 Then
            CurrentRecord -= 1
            dbFile.Seek(DataStartLoc + ((CurrentRecord - 1) * NumBytesPerRec) - 1, SeekOrigin.Begin)
            ' EOF and BOF describe the record now current. EOF is True on the last record itself,
            ' not only past it.
            If CurrentRecord = _RecordCount Then
                _EndOfFile = True
            Else
                _EndOfFile = False
            End If
            If CurrentRecord = 1 Then
                _BeginOfFile = True
            Else
                _BeginOfFile = False
            End If
            ReadRecord()
            NewRec = False
        End If

    End Sub

    ''' <summary>
    ''' At the last record nothing is read and the Fields values stay those of that record; only EOF
    ''' is set.
    ''' </summary>
    Public Sub MoveNext()
        If CurrentRecord < _RecordCount Then
            CurrentRecord += 1
        Else
            _EndOfFile = True
            Exit Sub
        End If

        dbFile.Seek(DataStartLoc + ((CurrentRecord - 1) * NumBytesPerRec) - 1, SeekOrigin.Begin)

        If CurrentRecord = _RecordCount Then
            _EndOfFile = True
        Else
            _EndOfFile = False
        End If
        If CurrentRecord = 1 Then
            _BeginOfFile = True
        Else
            _BeginOfFile = False
        End If

        ReadRecord()
        NewRec = False


    End Sub

    ''' <summary>
    ''' Jumps straight to RecNum, a 1-based number, and reads it. RecNum must lie between 1 and
    ''' RecordCount, because it goes directly into the seek offset.
    ''' </summary>
    Public Sub MoveToRecNum(ByRef RecNum As Integer)
        dbFile.Seek(DataStartLoc + ((RecNum - 1) * NumBytesPerRec) - 1, SeekOrigin.Begin)
        CurrentRecord = RecordCount
        _BeginOfFile = False

        CurrentRecord = RecNum
        If CurrentRecord = _RecordCount Then
            _EndOfFile = True
        Else
            _EndOfFile = False
        End If
        If CurrentRecord = 1 Then
            _BeginOfFile = True
        Else
            _BeginOfFile = False
        End If
        ReadRecord()
        NewRec = False
    End Sub

    ''' <summary>
    ''' If the last record is already current, nothing is reread, so Fields keeps any values set
    ''' since.
    ''' </summary>
    Public Sub MoveLast()
        If CurrentRecord = _RecordCount Then
            'Already at last record, Do nothing
        Else
            dbFile.Seek(DataStartLoc + ((_RecordCount - 1) * NumBytesPerRec) - 1, SeekOrigin.Begin)
            CurrentRecord = _RecordCount
            _EndOfFile = True
            ReadRecord()
        End If
        NewRec = False
    End Sub

    ''' <summary>
    ''' With no records, nothing is read, CurrentRecord keeps its value and only NewRec is cleared.
    ''' </summary>
    Public Sub MoveFirst()
        If _RecordCount > 0 Then
            dbFile.Seek(DataStartLoc - 1, SeekOrigin.Begin)
            CurrentRecord = 1
            _BeginOfFile = True
            _EndOfFile = False
            ReadRecord()
        End If
        NewRec = False
    End Sub

    ''' <summary>
    ''' Scans from record 1 and returns the 1-based number of the first record whose field text
    ''' equals Value; Option Compare Text makes the match case-insensitive. Returns -1 when nothing
    ''' matches. The last record is compared before the EOF test ends the scan, since EOF turns True
    ''' on that record.
    ''' </summary>
    Public Function FindFirst(ByVal FieldID As String, ByVal Value As String) As Integer
        Dim found As Boolean
        MoveFirst()
        While Not found
            If CStr(Fields(FieldID).Value) = Value Then
                found = True
                Return CurrentRecord
            End If
            If EOF Then
                'Didn't find a match
                Return -1
            End If
            MoveNext()
        End While
        'Didn't find a match
        Return -1

    End Function

    ''' <summary>
    ''' Works like FindFirst but starts at the record after the current one. It leaves the position
    ''' on the match, or on the last record.
    ''' </summary>
    Public Function FindNext(ByVal FieldID As String, ByVal Value As String) As Integer
        Dim found As Boolean
        MoveNext()
        While Not found
            If CStr(Fields(FieldID).Value) = Value Then
                found = True
                Return CurrentRecord
            End If
            If EOF Then
                'Didn't find a match
                Return -1
            End If
            MoveNext()
        End While
        'Didn't find a match
        Return -1

    End Function


    ''' <summary>
    ''' Reads the field from each record in order. With Unique, a value already in the list is not
    ''' added again, so each distinct value appears once.
    ''' </summary>
    Public Sub EnumItemsToComboBox(ByVal DestCombo As System.Windows.Forms.ComboBox, ByVal FieldNameToEnum As String, ByVal Unique As Boolean)
        Dim strItem As String
        Dim i As Integer
        MoveFirst()
        DestCombo.Items.Clear()
        For i = 0 To _RecordCount - 1
            strItem = Fields(FieldNameToEnum).Value
            If Unique Then
                If Not DestCombo.Items.Contains(strItem) Then
                    DestCombo.Items.Add(strItem)
                End If
            Else
                DestCombo.Items.Add(strItem)
            End If
            MoveNext()
        Next
    End Sub

    ''' <summary>
    ''' Lists the field from each record in order; the Unique argument plays no part here.
    ''' </summary>
    Public Sub EnumItemsToListBox(ByVal DestList As System.Windows.Forms.ListBox, ByVal FieldNameToEnum As String, ByVal Unique As Boolean)
        Dim strItem As String
        Dim i As Integer
        MoveFirst()
        DestList.Items.Clear()
        For i = 0 To _RecordCount - 1
            strItem = Fields(FieldNameToEnum).Value
            DestList.Items.Add(strItem)
            MoveNext()
        Next
    End Sub

    Private Sub CheckLic()
    End Sub

    ''' <summary>
    ''' Rewrites the header at offset 0 in the same member order that ReadHeader reads it. The
    ''' position is left just after the header, so callers seek before their next write.
    ''' </summary>
    Private Sub WriteHeader()
        dbFile.Seek(0, SeekOrigin.Begin)

        Dim bw As New BinaryWriter(dbFile)
        bw.Write(Header.Version)
        bw.Write(Header.LastUpdate(0))
        bw.Write(Header.LastUpdate(1))
        bw.Write(Header.LastUpdate(2))
        bw.Write(Header.NumRecs)
        bw.Write(Header.NumBytesHeader)
        bw.Write(Header.NumBytesRec)
        bw.Write(Header.Reserved(0))
        bw.Write(Header.Reserved(1))
        bw.Write(Header.IncompleteTransaction)
        bw.Write(Header.EncryptionFlag)
        bw.Write(Header.MultiUserEnv)
        bw.Write(Header.MDXFileFlag)
        bw.Write(Header.LanguageDriverID)
        bw.Write(Header.Reserved2(0))
        bw.Write(Header.Reserved2(1))
        bw.Flush()
        dbFile.Flush()
        _IsDirty = True

    End Sub

    ''' <summary>
    ''' Reads the header from offset 0 into a fresh structure; BinaryReader reads the integers in
    ''' little-endian order.
    ''' </summary>
    Private Function ReadHeader() As dBaseIVHeaderDef

        dbFile.Seek(0, SeekOrigin.Begin)

        ReadHeader = Nothing
        Dim Header As New dBaseIVHeaderDef
        Header.Initialize()

        With br
            Header.Version = .ReadChar
            Header.LastUpdate(0) = .ReadByte
            Header.LastUpdate(1) = .ReadByte
            Header.LastUpdate(2) = .ReadByte
            Header.NumRecs = .ReadInt32()
            Header.NumBytesHeader = .ReadInt16()
            Header.NumBytesRec = .ReadInt16()
            Header.Reserved(0) = .ReadByte()
            Header.Reserved(1) = .ReadByte()
            Header.IncompleteTransaction = .ReadByte()
            Header.EncryptionFlag = .ReadByte()
            Header.MultiUserEnv = .ReadBytes(11)
            Header.MDXFileFlag = .ReadByte
            Header.LanguageDriverID = .ReadByte
            Header.Reserved2(0) = .ReadByte
            Header.Reserved2(1) = .ReadByte()
        End With
        Return Header
    End Function

    ''' <summary>
    ''' Returns the characters up to the first null: NAME followed by seven nulls gives NAME. When
    ''' there is no null, all characters are kept.
    ''' </summary>
    Private Function CharArraytoString(ByVal Characters() As Char) As String

        CharArraytoString = ""
        Dim s As String = ""
        Dim i As Integer
        For i = 0 To Characters.GetUpperBound(0)
            If Characters(i) = Chr(0) Then
                Return s
            End If
            s += Characters(i)
        Next
        Return s
    End Function

    ''' <summary>
    ''' Reads one whole record from the current position, which the caller must already have set to
    ''' the record's flag byte. Fields are then cut from it at a running offset, in Fields order.
    ''' </summary>
    Private Sub ReadRecord()
        Dim strBytes As String = New String(br.ReadChars(NumBytesPerRec))
        ' Loc is 1-based and starts at 2 to skip the flag byte, so the first field is taken from
        ' index 1.
        Dim Loc As Short = 2
        ' A leading space marks a live record and "*" a deleted one. Both are loaded, so each
        ' walk meets every record in its place. Any other flag skips forward through MoveNext
        ' instead of loading values.
        If strBytes.StartsWith(Chr(32)) OrElse strBytes.StartsWith("*") Then
            For Each fNameandDef As KeyValuePair(Of String, dBaseField) In Fields
                Dim vs As String = strBytes.Substring(Loc - 1, fNameandDef.Value.FieldWidth)

                Select Case fNameandDef.Value.FieldDataType
                    Case dbaseDataTypes.xDate
                        ' Dates are stored as YYYYMMDD and turned into MM/DD/YYYY text. An
                        ' all-zero date is read as 20000101, which gives 01/01/2000.
                        If vs.ToString = "00000000" Then vs = "20000101" 'workaround for invalid dates in some dbase files
                        Dim Year, Month, Day As String
                        Dim lsDate As String
                        Year = vs.Substring(0, 4)
                        Month = vs.Substring(4, 2)
                        Day = vs.Substring(6, 2)
                        lsDate = Month & "/" & Day & "/" & Year
                        fNameandDef.Value.Value = lsDate

                    Case dbaseDataTypes.xCharacter
                        fNameandDef.Value.Value = vs.Trim()

                    Case dbaseDataTypes.xNumeric
                        ' Blank or NaN text counts as zero. With decimals, the text is parsed with
                        ' invariant rules and rounded, so 12.345 with two decimals becomes 12.35;
                        ' a parse failure gives 0.
                        vs = vs.Trim
                        If vs = "" Then vs = "0"
                        If vs.StartsWith("NaN") Then vs = "0"
                        If fNameandDef.Value.DecimalDigits <> 0 Then
                            Try
                                fNameandDef.Value.Value = Math.Round(Convert.ToSingle(vs, System.Globalization.CultureInfo.InvariantCulture), fNameandDef.Value.DecimalDigits)
                            Catch ex As Exception
                                fNameandDef.Value.Value = 0
                            End Try

                        Else
                            Try
                                ' Whole numbers use Convert.ToInt32 with the current culture; a
                                ' parse failure here also gives 0.
                                fNameandDef.Value.Value = Convert.ToInt32(vs)
                            Catch ex As Exception
                                fNameandDef.Value.Value = 0
                            End Try
                        End If

                    Case dbaseDataTypes.xLogical
                        ' T and Y read as True; F, N, a blank or anything else reads as False.
                        Select Case UCase(vs)
                            Case "T"
                                fNameandDef.Value.Value = "True"
                            Case "Y"
                                fNameandDef.Value.Value = "True"
                            Case "F"
                                fNameandDef.Value.Value = "False"
                            Case "N"
                                fNameandDef.Value.Value = "False"
                            Case Else
                                fNameandDef.Value.Value = "False"
                        End Select

                End Select
                Dim ft As dBaseField = fNameandDef.Value
                ' Moves to the start of the next field: after widths 8 and 25, the third field
                ' starts at Loc 35.
                Loc += fNameandDef.Value.FieldWidth
            Next

        Else ' record has a flag of some other char = error.. for now just skip this bad record
            MoveNext()
        End If


    End Sub

    ''' <summary>
    ''' Builds the record as text: a space as the live flag, then each field padded to its width. It
    ''' writes the record only when the total length equals NumBytesPerRec.
    ''' </summary>
    Private Sub WriteRecord()
        Dim Rec As String
        Dim ValStr As String = ""
        Dim M, D As String
        Dim Y As Integer
        Dim bw As New BinaryWriter(dbFile)
        Rec = " "

        For Each fNameandDef As KeyValuePair(Of String, dBaseField) In Fields
            Select Case fNameandDef.Value.FieldDataType
                Case dbaseDataTypes.xDate
                    Dim dVal As Date
                    ' Text in the MM/DD/YYYY form produced by ReadRecord is read by that pattern
                    ' whatever the machine's culture.
                    Dim usDate As Boolean = Date.TryParseExact(Convert.ToString(fNameandDef.Value.Value), "MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, dVal)
                    ' A value that is not a date adds nothing to the record, so the length check
                    ' further down then rejects the whole record.
                    If usDate OrElse Information.IsDate(fNameandDef.Value.Value) Then
                        Try
                            If Not usDate Then dVal = Convert.ToDateTime(fNameandDef.Value.Value)
                            dVal = dVal.Date
                        Catch ex As Exception
                            dVal = Now
                            dVal = dVal.Date
                        End Try

                        ' Y holds the month, then the day, then the year. Each part is
                        ' zero-padded, so month 7 gives 07, and the parts are joined as YYYYMMDD.
                        Y = DateAndTime.DatePart(DateInterval.Month, dVal)
                        M = ToFixedLengthString(Y.ToString, 2, "N", Convert.ToChar("0"))
                        Y = DateAndTime.DatePart(DateInterval.Day, dVal)
                        D = ToFixedLengthString(Y.ToString, 2, "N", Convert.ToChar("0"))
                        Y = DateAndTime.DatePart(DateInterval.Year, dVal)
                        ValStr = ToFixedLengthString(Y.ToString, 4, "N", Convert.ToChar("0")).ToString & M.ToString & D.ToString
                        Dim s As String = ToFixedLengthString(ValStr, 8, "C", Convert.ToChar(" "))
                        If s.Length <> 8 Then
                            MessageBox.Show("Record Size Mismatch Date Len=" & s.Length & " BPR=" & "8")
                        Else
                            Rec += s
                        End If
                    End If

                Case dbaseDataTypes.xCharacter
                    Dim tv As String = Convert.ToString(fNameandDef.Value.Value)
                    ' Text longer than the field is cut to the width, and shorter text is padded
                    ' on the right with spaces.
                    If Len(tv) > fNameandDef.Value.FieldWidth Then tv = Left(tv, fNameandDef.Value.FieldWidth)
                    Dim s As String = ToFixedLengthString(tv.ToString, fNameandDef.Value.FieldWidth, "C", Convert.ToChar(" "))
                    If s.Length <> fNameandDef.Value.FieldWidth Then
                        MessageBox.Show("Record Size Mismatch Character Len=" & s.Length & " BPR=" & fNameandDef.Value.FieldWidth)
                    Else
                        Rec += s
                    End If

                Case dbaseDataTypes.xNumeric
                    Dim DecPos As Integer = fNameandDef.Value.DecimalDigits
                    ' Nothing or empty text is stored as 0 before formatting.
                    If fNameandDef.Value.Value Is Nothing Then
                        fNameandDef.Value.Value = "0"
                    End If
                    If fNameandDef.Value.Value.ToString = "" Then
                        fNameandDef.Value.Value = "0"
                    End If
                    ValStr = Convert.ToString(Math.Round(Convert.ToSingle(fNameandDef.Value.Value), DecPos))
                    Dim N As String = Convert.ToString(fNameandDef.Value.Value)
                    ' Right-aligns the value in the field width with the given number of decimals:
                    ' 3.5 in a width of 10 with two decimals gives six spaces followed by 3.50.
                    Dim StrOut As String = Convert.ToString(ToFixedLengthString(N, fNameandDef.Value.FieldWidth, "N", Convert.ToChar(" "), Convert.ToInt16(DecPos)))
                    If StrOut.Length <> fNameandDef.Value.FieldWidth Then
                        MessageBox.Show("Record Size Mismatch Numeric Len=" & StrOut.Length & " BPR=" & fNameandDef.Value.FieldWidth)
                    Else
                        Rec += StrOut
                    End If

                Case dbaseDataTypes.xLogical
                    ' Only the first character counts. Text starting with T gives T, F gives F, 1
                    ' gives T and 0 gives F, and anything not listed writes a blank.
                    Dim c As String = UCase(Left(Convert.ToString(fNameandDef.Value.Value), 1))
                    Select Case c
                        Case "T"
                            ValStr = "T"
                        Case "Y"
                            ValStr = "Y"
                        Case "N"
                            ValStr = "N"
                        Case "F"
                            ValStr = "F"
                        Case "0"
                            ValStr = "F"
                        Case "1", "-1"
                            ValStr = "T"
                        Case Else
                            ValStr = " "
                    End Select

                    Rec += ValStr
                Case Else
                    Rec += ValStr
            End Select
        Next
        'Check record rec count here... compare to number in header if they equal then...
        Dim rLen As Integer = Rec.Length

        ' A record of the wrong length is not written; a message shows both lengths instead.
        If rLen = NumBytesPerRec Then
            Dim bRec() As Byte = System.Text.Encoding.ASCII.GetBytes(Rec)
            If NewRec Then
                ' An append goes after the last record and is followed by a 26 byte marking the
                ' end of data, then the header count is rewritten. The next append writes over
                ' that marker.
                dbFile.Seek(DataStartLoc + (_RecordCount * NumBytesPerRec) - 1, SeekOrigin.Begin) 'header + byte per rec, '- 1 for header ending.
                CurrentRecord = _RecordCount + 1
                _RecordCount += 1
                bw.Write(bRec)
                bw.Write(Chr(26))
                Header.NumRecs = _RecordCount
                WriteHeader()
                NewRec = False
            Else
                ' An edit overwrites the current record in place, at its computed offset.
                dbFile.Seek(DataStartLoc + ((CurrentRecord - 1) * NumBytesPerRec) - 1, SeekOrigin.Begin)
                bw.Write(bRec)
            End If
        Else
            MessageBox.Show("Record Size Mismatch Rec=" & rLen & " BPR=" & NumBytesPerRec)
        End If
        bw.Flush()
        dbFile.Flush()
        _IsDirty = True

    End Sub

    ''' <summary>
    ''' Sum of the field widths plus one for the flag byte: widths 8, 25 and 1 give 35.
    ''' </summary>
    Private Function CalcRecordLength() As Integer
        Dim tlen As Integer
        For Each fld As KeyValuePair(Of String, dBaseField) In Fields
            tlen += fld.Value.FieldWidth
        Next
        Return tlen + 1
    End Function

    ''' <summary>
    ''' First pads every FieldName in Fields to 11 characters, then compares each pair at different
    ''' positions. The message names the last duplicate found; an empty string means there were
    ''' none.
    ''' </summary>
    Private Function CheckForDupFieldNames() As String
        Dim Loc As Integer
        Dim ns As Integer
        Dim retstr As String = ""
        'change these to dictionary types and still allow this to work 
        'in other words dont allow dups and have this code review that principle...
        'its probably alredy doing that but just to make sure and to make sure dups
        'do not get passed in some other way...
        For Each f As KeyValuePair(Of String, dBaseField) In Fields
            With f.Value
                .FieldName = Me.ZeroFillFieldname(.FieldName)
            End With
        Next

        For Each sField As KeyValuePair(Of String, dBaseField) In Fields
            For Each cField As KeyValuePair(Of String, dBaseField) In Fields
                If cField.Value.FieldName = sField.Value.FieldName And Not Loc = ns Then
                    retstr = "Duplicate Fieldname " & Left(sField.Value.FieldName, InStr(sField.Value.FieldName, Chr(0), CompareMethod.Text) - 1)
                End If
                Loc += 1
            Next
            Loc = 0
            ns += 1
        Next
        Return retstr
    End Function

    ''' <summary>
    ''' Raises widths to what the format needs. Numeric fields get at least five places more than
    ''' their decimals, so 8 decimals in a width of 10 becomes 13. Character fields get at least 1,
    ''' logical fields exactly 1 and date fields exactly 8.
    ''' </summary>
    Private Sub SetMinFieldReqs()
        For Each f As KeyValuePair(Of String, dBaseField) In Fields
            Dim fd As dBaseField = f.Value
            With fd
                Select Case f.Value.FieldDataType
                    Case dbaseDataTypes.xNumeric
                        If .DecimalDigits + 5 > .FieldWidth Then
                            .FieldWidth = 5 + .DecimalDigits
                        End If
                    Case dbaseDataTypes.xCharacter
                        If .FieldWidth < 1 Then .FieldWidth = 1
                        .DecimalDigits = 0
                    Case dbaseDataTypes.xLogical
                        .FieldWidth = 1
                        .DecimalDigits = 0
                    Case dbaseDataTypes.xDate
                        .FieldWidth = 8
                        .DecimalDigits = 0
                End Select
            End With
        Next
    End Sub
    ReadOnly Property AbsolutePosition() As Integer
        Get
            Return CurrentRecord
        End Get
    End Property

    Property DatabaseName() As String
        Get
            Return _DatabaseName
        End Get
        Set(ByVal Value As String)
            _DatabaseName = Value
        End Set
    End Property

    ''' <summary>
    ''' True once the current record is the last one, and after MoveNext is called there.
    ''' </summary>
    ReadOnly Property EOF() As Boolean
        Get
            EOF = _EndOfFile
        End Get
    End Property

    ''' <summary>
    ''' True while record 1 is current after a move.
    ''' </summary>
    ReadOnly Property BOF() As Boolean
        Get
            BOF = _BeginOfFile
        End Get
    End Property

    ReadOnly Property RecordCount() As Integer
        Get
            RecordCount = _RecordCount
        End Get
    End Property

    ReadOnly Property FileIsReadOnly() As Boolean
        Get
            Return _ReadOnly
        End Get

    End Property

    ''' <summary>
    ''' Replaces each listed character with an underscore, so A/B? becomes A_B_. Nothing is returned
    ''' unchanged.
    ''' </summary>
    Public Function ReplaceIllegalDBFFieldChars(ByVal Instring As String) As String
        'only needed by the ODBC database reader which allows for easy loading of field header names
        'with illegal characters for fieldnames... this function will convert them to underscore.
        Dim ReplaceThis() As Char = "?!'@$%<>:/\|".ToCharArray 'Characters not allowed
        Dim bct As Char 'Byte to check
        Dim bcr As Char = Convert.ToChar("_") 'Replaceing char (could be dependent on the item in the array
        If Not Instring Is Nothing Then
            For Each bct In ReplaceThis
                If Instring.IndexOf(bct) > -1 Then
                    Instring = Instring.Replace(bct, bcr)
                End If
            Next
            Return Instring
        Else
            Return Instring
        End If
    End Function

    ''' <summary>
    ''' Produces an 11-character name. Trimmed text of up to ten characters is filled with nulls to
    ''' length 11, so NAME gets seven; text longer than 11 is cut to ten characters plus one null.
    ''' </summary>
    Private Function ZeroFillFieldname(ByRef StringIn As String) As String
        'Make sure Fieldnames are 10 chars with a non printable null term char
        'appended ie "fieldname¤" this char designates the end of the array.
        Dim dstr As String = Trim(StringIn)
        If Len(dstr) > 11 Then
            dstr = Left(dstr, 10) & Chr(0)
            Return dstr
        End If
        For chars = dstr.Length To 10
            dstr = dstr & Chr(0)
        Next
        Return dstr
    End Function

    ''' <summary>
    ''' Turns a value into text of exactly Length characters. C mode cuts the text or pads it on the
    ''' right with spaces; N mode rounds, fills in the decimals and pads on the left with PadChar.
    ''' </summary>
    Private Function ToFixedLengthString(ByRef Var As String, ByRef Length As Short, ByRef CharOrNum As String, ByVal PadChar As Char, Optional ByRef DecPoints As Short = 0) As String
        'Takes incoming variable of any type and ensures it is converted to a fixed length
        'string of the specified length.(for standard printing or writing(padding with 
        '0 or Null if necessary)
        'Added 09-17-02
        Dim DecLen, RetLen As Integer
        Dim zFill As String
        Dim zChar As String = ""
        Dim RetStr As String = ""
        Dim sVal As String = ""
        Dim decPtPos As Integer

        ToFixedLengthString = ""

        Select Case UCase(CharOrNum)
            Case "C"
                If IsNothing(Var) Then Var = Space(Length)
                RetStr = Space(Length)
                sVal = Convert.ToString(Var)
                sVal = Left(sVal, Length)
                Return LSet(sVal, Len(RetStr))

            Case "N"
                If IsNothing(Var) Then Var = "0"
                If DecPoints > 0 Then
                    sVal = Math.Round(Convert.ToDouble(Var), DecPoints).ToString(System.Globalization.CultureInfo.InvariantCulture)
                    decPtPos = sVal.IndexOf(".")
                    ' A rounded whole number gets .0, then zeros up to DecPoints: 4 with two
                    ' decimals becomes 4.00.
                    If decPtPos = -1 Then sVal += ".0"
                    decPtPos = sVal.IndexOf(".")
                    RetLen = sVal.Length - decPtPos - 1
                    If RetLen < DecPoints Then
                        zFill = New String(Convert.ToChar("0"), (DecPoints - RetLen))
                        sVal += zFill
                    End If
                Else
                    sVal = Math.Round(Convert.ToDouble(Var), 0).ToString
                End If
                ' When there are enough decimals to drop, the text is cut to Length and a trailing
                ' point is removed, so 1234.5 in a width of 5 becomes 1234, which is then padded.
                ' Otherwise no later branch applies, and the empty string is returned, which
                ' callers report as a size mismatch.
                If sVal.Length > Length Then
                    Dim dif As Integer = sVal.Length - Length
                    decPtPos = sVal.IndexOf(".")
                    RetLen = sVal.Length - decPtPos - 1
                    If RetLen >= dif Then
                        sVal = sVal.Substring(0, Length)
                    End If
                    If sVal.EndsWith(".") Then
                        sVal = sVal.Substring(0, Length - 1)  'if the last char is a dot remove it.
                    End If
                End If
                If sVal.Length < Length Then
                    RetStr = New String(PadChar, Length - Len(sVal)) & sVal
                End If
                If sVal.Length = Length Then RetStr = sVal
                Return RetStr
        End Select
    End Function

End Class
