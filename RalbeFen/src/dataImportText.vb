' Converts delimited text logs from several field instruments into point shapefiles, and can also
' append a DataTable to a comma-separated file. Each importer follows the same steps. It fills
' parallel arrays of DBF field names, types, widths and decimals, then creates and opens a
' shapefile through SHPFileOps. It reads the input line by line, turns each valid record into a
' point plus an attribute array in the same field order, and closes the shapefile. The importers
' share the module-level mUTMZone for coordinate conversion and report progress through a Progress
' event, a frmProgress window, or both. Option Compare Text makes the string = and Select Case
' tests in this file case-insensitive, so "hh" matches "HH" and "system.string" matches
' "System.String".
Option Compare Text

Imports System.IO

Public Class dataImportText

    ''' <summary>
    ''' Writes the Specified Datatable to a text file
    ''' </summary>
    ''' <param name="DT">The Input Datatable</param>
    ''' <param name="StartPath">The Start Path of the Output File</param>
    ''' <param name="FileName">The Output File Name</param>
    ''' <remarks></remarks>
    Public Sub SaveDataTableToCSV(ByVal DT As DataTable, ByVal StartPath As String, ByVal FileName As String)

        ' Guarantees a separator before the file name, so "C:\out" and "a.csv" combine into
        ' "C:\out\a.csv".
        If StartPath.EndsWith("\") = False Then StartPath &= "\"

        ' The True argument opens the writer in append mode, so repeated calls add rows to an
        ' existing file instead of replacing it.
        Dim CurrRecOut As New IO.StreamWriter(StartPath & FileName, True)
        Dim CurrLine As String = ""
        Dim iFields As Integer = 0
        Dim FieldSeparator As String = ""
        ' Holds each column's full type name by column index, so the row loop can decide per value
        ' whether to quote it.
        Dim ColTypes As New List(Of String)
        If DT IsNot Nothing Then
            'Write the field Names
            For Each DI As DataColumn In DT.Columns
                ColTypes.Add(DI.DataType.FullName)
                ' A comma follows every column name except the last, so columns A, B and C give
                ' the header "A,B,C".
                If iFields < (DT.Columns.Count - 1) Then
                    CurrLine &= DI.ColumnName & ","
                Else
                    CurrLine &= DI.ColumnName
                End If
                iFields += 1
            Next
            'Set the File pointer to the end
            If CurrRecOut.BaseStream.Length < 50 Then
                CurrRecOut.WriteLine(CurrLine)
            End If

            For Each DR As DataRow In DT.Rows
                iFields = 0
                CurrLine = ""
                For Each DV In DR.ItemArray
                    ' iFields counts positions within the row, so the separator is dropped only
                    ' after the final column's value.
                    If iFields = DT.Columns.Count - 1 Then
                        FieldSeparator = ""
                    Else
                        FieldSeparator = ","
                    End If
                    ' String columns are wrapped in double quotes and all others are written
                    ' through ToString unquoted, so a row with "abc" and 5 becomes "abc",5.
                    If ColTypes(iFields) = "System.String" Then
                        CurrLine &= Chr(34) & DV.ToString & Chr(34) & FieldSeparator
                    Else
                        CurrLine &= DV.ToString & FieldSeparator
                    End If
                    iFields += 1
                Next
                CurrRecOut.WriteLine(CurrLine)

            Next
            CurrRecOut.Flush()
            CurrRecOut.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reads in the Older Beeline CSV file format
    ''' </summary>
    ''' <remarks></remarks>
    Public Class BeeLineImport

        ''' <summary>
        ''' Raised after every line read, carrying the percentage of the current file's bytes
        ''' consumed so far.
        ''' </summary>
        Public Event Progress(ByVal CurrProgress As Integer)

        ''' <summary>
        ''' Created by ShowProgress and released by HideProgress; the read loop writes to its
        ''' progress bar after each line, so ShowProgress must run before that loop starts.
        ''' </summary>
        Private prgFrm As frmProgress

        ''' <summary>
        ''' Four parallel arrays describe the twelve DBF columns, and index i means the same field
        ''' in each; BeeLinePoint.WritePointToSHP fills its values in this same order.
        ''' </summary>
        Private DBFIeldNames(11) As String
        Private DBFieldTypes(11) As dbaseDataTypes
        Private DBFieldWidths(11) As Integer
        Private DBDecimalPoints(11) As Integer

        ''' <summary>
        ''' Holds the last percentage computed, which is shared by the event and the progress bar.
        ''' </summary>
        Private Prog As Integer


        Private Sub ShowProgress(ByVal Operation As String)
            prgFrm = New frmProgress
            ' Centres the window on the primary screen's working area; the divisions give Doubles
            ' that are rounded into the integer Top and Left.
            prgFrm.Top = (Screen.PrimaryScreen.WorkingArea.Height / 2) - (prgFrm.Height / 2)
            prgFrm.Left = (Screen.PrimaryScreen.WorkingArea.Width / 2) - (prgFrm.Width / 2)
            prgFrm.Show()
            prgFrm.Label1.Text = Operation
            ' Lets the window paint before the long, UI-blocking read loop begins.
            Application.DoEvents()
        End Sub

        Private Sub HideProgress()
            If prgFrm IsNot Nothing Then
                prgFrm.Hide()
                prgFrm.Close()
                prgFrm = Nothing
                ' Processes pending messages so the window actually disappears before control
                ' returns to the caller.
                Application.DoEvents()
            End If
        End Sub

        ''' <summary>
        ''' Merges every listed file into one shapefile named after the first file. WriteMetricUnits
        ''' chooses both the field names and the unit conversion, and only P, records whose Z
        ''' accuracy is below FilterZVal are written.
        ''' </summary>
        Public Sub ReadBeelineTextToSHP(ByVal FileNames() As String, ByVal OutputFolder As String, ByVal WriteMetricUnits As Boolean, ByVal FilterZVal As Single)
            ' File Reading variables
            Dim InFileName As String
            Dim i As Integer

            Dim SR As StreamReader
            Dim Line As String
            Dim CurrPos As Integer

            Dim SHP As New SHPFileOps

            DBFIeldNames(0) = "Longitude"
            DBFIeldNames(1) = "Latitude"
            DBFIeldNames(2) = "Altitude"
            DBFIeldNames(3) = "X_Acc"
            DBFIeldNames(4) = "Y_Acc"
            DBFIeldNames(5) = "Z_Acc"
            DBFIeldNames(6) = "Date"
            DBFIeldNames(7) = "Time"
            DBFIeldNames(8) = "Heading"
            DBFIeldNames(9) = "Speed(MPH)"
            DBFIeldNames(10) = "ImpWid(in)"
            DBFIeldNames(11) = "SteerAssis"

            ' Only the names change for metric output; widths and decimal counts stay as set
            ' below.
            If WriteMetricUnits = True Then
                DBFIeldNames(3) = "X_Acc(m)"
                DBFIeldNames(4) = "Y_Acc(m)"
                DBFIeldNames(5) = "Z_Acc(m)"
                DBFIeldNames(9) = "Speed(KPH)"
                DBFIeldNames(10) = "ImpWid(m)"
            End If

            DBFieldTypes(0) = dbaseDataTypes.xNumeric
            DBFieldTypes(1) = dbaseDataTypes.xNumeric
            DBFieldTypes(2) = dbaseDataTypes.xNumeric
            DBFieldTypes(3) = dbaseDataTypes.xNumeric
            DBFieldTypes(4) = dbaseDataTypes.xNumeric
            DBFieldTypes(5) = dbaseDataTypes.xNumeric
            DBFieldTypes(6) = dbaseDataTypes.xCharacter
            DBFieldTypes(7) = dbaseDataTypes.xCharacter
            DBFieldTypes(8) = dbaseDataTypes.xNumeric
            DBFieldTypes(9) = dbaseDataTypes.xNumeric
            DBFieldTypes(10) = dbaseDataTypes.xNumeric
            DBFieldTypes(11) = dbaseDataTypes.xNumeric

            ' Widths and decimals pair by index, so Longitude gets width 18 with 7 decimals and
            ' Speed gets width 8 with 2.
            DBFieldWidths(0) = 18
            DBFieldWidths(1) = 18
            DBFieldWidths(2) = 12
            DBFieldWidths(3) = 12
            DBFieldWidths(4) = 12
            DBFieldWidths(5) = 12
            DBFieldWidths(6) = 20
            DBFieldWidths(7) = 20
            DBFieldWidths(8) = 12
            DBFieldWidths(9) = 8
            DBFieldWidths(10) = 6
            DBFieldWidths(11) = 6

            DBDecimalPoints(0) = 7
            DBDecimalPoints(1) = 7
            DBDecimalPoints(2) = 3
            DBDecimalPoints(3) = 3
            DBDecimalPoints(4) = 3
            DBDecimalPoints(5) = 3
            DBDecimalPoints(6) = 0
            DBDecimalPoints(7) = 0
            DBDecimalPoints(8) = 2
            DBDecimalPoints(9) = 2
            DBDecimalPoints(10) = 3
            DBDecimalPoints(11) = 0

            If OutputFolder.EndsWith("\") = False Then OutputFolder &= "\"

            ' Only the first input names the output, so "D:\logs\field1.csv" with folder "E:\out"
            ' gives "E:\out\field1.shp", and every later file is written into that same shapefile.
            Dim OutFile As String = OutputFolder & System.IO.Path.GetFileNameWithoutExtension(FileNames(0)) & ".shp"

            ' The field layout has to be supplied to CreateSHPFile before OpenSHPFile. The file
            ' then stays open across all inputs until CloseSHPFiles.
            SHP.CreateSHPFile(OutFile, 11, DBFIeldNames, DBFieldTypes, DBFieldWidths, DBDecimalPoints, True, mUTMZone)
            SHP.OpenSHPFile(OutFile, mUTMZone, True)

            ' First read the input file.
            ShowProgress("Importing CSV FIle")

            For i = 0 To FileNames.GetUpperBound(0)
                InFileName = FileNames(i)
                Dim Fi As New IO.FileInfo(InFileName)
                ' A path that does not exist is passed over without any message.
                If Fi.Exists = True Then
                    SR = Fi.OpenText
                    ' Read once per file, this is the denominator for the progress percentage.
                    Dim ReqLength As Integer = SR.BaseStream.Length

                    Do
                        Line = SR.ReadLine

                        ' Each record is dispatched on its first two characters. Only P, lines
                        ' produce points, and a line shorter than two characters, such as a
                        ' blank line, matches no case and is passed over.
                        Select Case Left(Line, 2)

                            Case "HH"
                                'First and only time the Header occurs in the beeline file
                                ParseHeaderFields(Line)
                            Case "H,"
                                'Read the header data for this point
                                ParseHeaderData(Line)
                            Case "PH"
                                ParsePointHeaderData(Line)
                            Case "P,"
                                ' Only these records produce output; WriteMetricUnits and
                                ' FilterZVal pass straight through to the point parser.
                                ParsePointData(Line, WriteMetricUnits, SHP, FilterZVal)
                        End Select
                        ' StreamReader reads its base stream in buffered blocks, so this position
                        ' runs ahead of the last line parsed and progress rises in steps.
                        CurrPos = SR.BaseStream.Position

                        ' For example, position 5000 in a 20000-byte file gives 25.
                        Prog = (CurrPos / ReqLength) * 100

                        RaiseEvent Progress(Prog)
                        ' Depends on ShowProgress having created prgFrm; the value falls within 0
                        ' to 100 because the position never passes the length.
                        prgFrm.ProgressBar1.Value = Prog
                    Loop Until SR.EndOfStream = True
                    ' The reader is closed and the position reset before the next file, whose own
                    ' length becomes the new progress base.
                    SR.Close()
                    SR = Nothing
                    Fi = Nothing
                    CurrPos = 0
                End If
            Next i
            ' The shapefile is closed only after every input has been read, and only then is the
            ' progress window hidden.
            SHP.CloseSHPFiles()
            HideProgress()
        End Sub

        Private Function ParseHeaderFields(ByVal LineIn As String) As String()
            Return LineIn.Split(",")

        End Function

        Private Function ParseHeaderData(ByVal LineIn As String) As String()
            Return LineIn.Split(",")
        End Function

        Private Function ParsePointHeaderData(ByVal LineIn As String) As String()
            Return LineIn.Split(",")
        End Function

        ''' <summary>
        ''' Splits one P, record on commas. Field 0 is the tag, and fields 1 to 12 are assigned by
        ''' position through implicit conversion, so non-numeric text in a numeric field raises an
        ''' exception that is not caught here.
        ''' </summary>
        Private Sub ParsePointData(ByVal LineIn As String, ByVal WriteMetricUnits As Boolean, ByVal ShpWriter As SHPFileOps, ByVal FilterZVal As String)
            Dim DataIn As New BeeLinePoint
            Dim LineItems() As String
            Dim GPSRecDate As DateTime

            Dim GPSWeek As Integer
            Dim GPSSecs As Integer

            LineItems = LineIn.Split(",")

            With DataIn
                ' The file stores latitude before longitude and Y accuracy before X accuracy,
                ' which is why the indexes look crossed.
                .Latitude = LineItems(1)
                .Longitude = LineItems(2)
                .AltitudeRead = LineItems(3)
                .Y_Accur = LineItems(4)
                .X_Accur = LineItems(5)
                .Z_Accur = LineItems(6)
                ' GPS week and seconds go into Integers, so a fractional seconds value is rounded
                ' to a whole second.
                GPSWeek = LineItems(7)
                GPSSecs = LineItems(8)
                .Heading = LineItems(9)
                .Speed = LineItems(10)
                .Implmt_Wide = LineItems(11)
                .SteerAssist = LineItems(12)

                ' Convert GPS Sec and GPS week into a date and time
                GPSRecDate = GetDateFromGPSWeekAndSeconds(GPSWeek, GPSSecs)

                ' Both strings follow the current culture's short formats and are stored in the
                ' character fields Date and Time, each 20 wide.
                .TimeIn = GPSRecDate.ToShortTimeString
                .DateIn = GPSRecDate.ToShortDateString

                ' The test is strictly less than, so with a filter of 0.5 a point whose Z accuracy
                ' is exactly 0.5 is dropped.
                If .Z_Accur < FilterZVal Then

                    ' Multiplying by these factors converts metres to feet, metres per second to
                    ' miles per hour and metres to inches. For example, 10 m/s becomes about 22.37
                    ' mph in imperial output and 36 km/h in metric output.
                    If WriteMetricUnits = False Then
                        ' convert to brittish Units I hate them but the original file is
                        .AltitudeRead *= 3.28083989501312
                        .Speed *= 2.2369090909090907
                        .Implmt_Wide *= 39.37007874015744
                    Else
                        .Speed *= 3.6
                    End If

                    ' Passing the shared names ties each value to its DBF column by name.
                    .WritePointToSHP(ShpWriter, DBFIeldNames)
                End If
            End With
        End Sub

        ''' <summary>
        ''' Plain holder for one parsed P, record, built and written within a single ParsePointData
        ''' call.
        ''' </summary>
        Private Class BeeLinePoint
            Public Longitude As Double
            Public Latitude As Double
            Public AltitudeRead As Double
            Public X_Accur As Single
            Public Y_Accur As Single
            Public Z_Accur As Single
            Public DateIn As String
            Public TimeIn As String
            Public Heading As Single
            Public Speed As Single
            Public Implmt_Wide As Single
            Public SteerAssist As Integer

            ''' <summary>
            ''' Builds a single-vertex 3D point with X as longitude, Y as latitude and Z as
            ''' altitude. The attribute array follows the same order as the twelve field names.
            ''' </summary>
            Public Sub WritePointToSHP(ByVal SHPWrite As SHPFileOps, ByVal DBFieldNames() As String)
                Dim SHPPoint As New GK_PointZ
                Dim DbVals(11) As Object
                ReDim SHPPoint.Vertices(0)
                SHPPoint.Vertices(0).X = Longitude
                SHPPoint.Vertices(0).Y = Latitude
                SHPPoint.Vertices(0).Z = AltitudeRead

                DbVals(0) = Longitude
                DbVals(1) = Latitude
                ' Rounding matches or tightens the DBF decimals, so altitude keeps 3 places,
                ' heading and speed keep 1, and an implement width of 472.44 inches becomes 472.
                DbVals(2) = System.Math.Round(AltitudeRead, 3)
                DbVals(3) = X_Accur
                DbVals(4) = Y_Accur
                DbVals(5) = Z_Accur
                DbVals(6) = DateIn
                DbVals(7) = TimeIn
                DbVals(8) = System.Math.Round(Heading, 1)
                DbVals(9) = System.Math.Round(Speed, 1)
                DbVals(10) = System.Math.Round(Implmt_Wide, 0)
                DbVals(11) = SteerAssist

                ' Extents are computed from the vertex before the point is handed to the writer.
                SHPPoint.CalcDrawingObjectExtents()

                SHPWrite.WritePointZ(SHPPoint, DBFieldNames, DbVals)
            End Sub
        End Class

    End Class

    Public Class VerisImport
        'Reads the Veris file and converts it to a SHP file
        Public Event Progress(ByVal CurrProgress As Integer)

        ''' <summary>
        ''' These accumulate every surface and deep reading from all input files for the
        ''' normalisation pass; this method does not reset them between calls.
        ''' </summary>
        Private SrfStat As New Stats
        Private DeepStat As New Stats

        ''' <summary>
        ''' Every listed file is merged into the one shapefile the caller names. A second pass
        ''' afterwards fills the normalised fields.
        ''' </summary>
        Public Sub ReadVerisFileToSHPFile(ByVal FileNames() As String, ByVal OutSHPFileName As String)
            ' File Reading variables
            Dim i As Integer
            Dim SR As StreamReader
            Dim Hdrs As String
            Dim CurrPos As Integer
            Dim VersFileType As Integer
            Dim DataLine As String()
            Dim FeetThere As Boolean
            Dim VSPoint As VerisPoint

            'Set up The SHP file environment
            Dim SHP As New SHPFileOps
            ' Local arrays here, whose order must match the names each VerisPoint carries for its
            ' own write.
            Dim DBFIeldNames(6) As String
            Dim DBFieldTypes(6) As dbaseDataTypes
            Dim DBFieldWidths(6) As Integer
            Dim DBDecimalPoints(6) As Integer

            'Sets These Statisfics class to ignore Zeros as they are invalid GPS points
            SrfStat.IgnoreZeros = True
            DeepStat.IgnoreZeros = True

            'Set up the file fields
            DBFIeldNames(0) = "Longitude"
            DBFIeldNames(1) = "Latitude"
            DBFIeldNames(2) = "Surface"
            DBFIeldNames(3) = "Deep"
            DBFIeldNames(4) = "Altitude"
            DBFIeldNames(5) = "NormSurf"
            DBFIeldNames(6) = "NormDeep"

            DBFieldTypes(0) = dbaseDataTypes.xNumeric
            DBFieldTypes(1) = dbaseDataTypes.xNumeric
            DBFieldTypes(2) = dbaseDataTypes.xNumeric
            DBFieldTypes(3) = dbaseDataTypes.xNumeric
            DBFieldTypes(4) = dbaseDataTypes.xNumeric
            DBFieldTypes(5) = dbaseDataTypes.xNumeric
            DBFieldTypes(6) = dbaseDataTypes.xNumeric

            DBFieldWidths(0) = 18
            DBFieldWidths(1) = 18
            DBFieldWidths(2) = 8
            DBFieldWidths(3) = 8
            DBFieldWidths(4) = 8
            DBFieldWidths(5) = 8
            DBFieldWidths(6) = 8

            DBDecimalPoints(0) = 7
            DBDecimalPoints(1) = 7
            DBDecimalPoints(2) = 2
            DBDecimalPoints(3) = 2
            DBDecimalPoints(4) = 2
            DBDecimalPoints(5) = 3
            DBDecimalPoints(6) = 3

            'Actually create the output SHP file
            SHP.CreateSHPFile(OutSHPFileName, 1, DBFIeldNames, DBFieldTypes, DBFieldWidths, DBDecimalPoints, True, mUTMZone)
            SHP.OpenSHPFile(OutSHPFileName, mUTMZone, True)

            ' First read the input file.
            For i = 0 To FileNames.GetUpperBound(0)
                Dim Fi As New IO.FileInfo(FileNames(i))
                If Fi.Exists = True Then
                    SR = Fi.OpenText

                    'Test to see if ther is a Header
                    ' If yes what type
                    Hdrs = SR.ReadLine
                    ' An empty file returns Nothing at its first read, and then no rows are read
                    ' from it.
                    If Hdrs IsNot Nothing Then
                        ' The first line is split on tabs. If its first field starts with L in any
                        ' case, it is treated as a header, and the following line is used to
                        ' detect the format.
                        DataLine = Hdrs.Split(Chr(9))
                        DataLine(0) = DataLine(0).ToUpper
                        FeetThere = False
                        If DataLine(0).StartsWith("L") Then
                            FeetThere = True
                            Hdrs = SR.ReadLine
                            DataLine = Hdrs.Split(Chr(9))
                        End If

                        ' The column count picks the format: 4 columns have no altitude, and 5
                        ' columns add an altitude in feet. Any other count leaves VersFileType
                        ' unchanged, which is 0 for the first file, and then no case below
                        ' matches.
                        Select Case DataLine.Length
                            Case 4
                                VersFileType = 1
                                ParseLineVers1(DataLine)
                            Case 5
                                VersFileType = 2
                                ParseLineVers2(DataLine)
                        End Select

                        ' After the base stream is repositioned, the reader's buffer has to be
                        ' discarded or it would go on returning text from the old position. The
                        ' file is rewound, and a header line is read again and dropped so the loop
                        ' begins at the first data row.
                        SR.DiscardBufferedData()
                        If FeetThere = True Then
                            SR.BaseStream.Seek(0, SeekOrigin.Begin)
                            Hdrs = SR.ReadLine
                        Else
                            SR.BaseStream.Seek(0, SeekOrigin.Begin)
                        End If

                        Dim ReqLength As Integer = SR.BaseStream.Length
                        Select Case VersFileType
                            Case 1
                                'Veris file with no feet info
                                Do
                                    ' The two loops differ only in the parser called.
                                    Hdrs = SR.ReadLine
                                    DataLine = Hdrs.Split(Chr(9))
                                    VSPoint = ParseLineVers1(DataLine)

                                    ' Rows that fail to parse yield Nothing, so they are neither
                                    ' written nor counted in the statistics.
                                    If VSPoint IsNot Nothing Then
                                        VSPoint.WritePointToSHP(SHP)
                                        'Add In the Statisitce for the scaling point
                                        SrfStat.AddValue(VSPoint.SurfaceRead, 1)
                                        DeepStat.AddValue(VSPoint.DeepRead, 1)
                                    End If

                                    CurrPos = SR.BaseStream.Position
                                    ' The same position-over-length percentage is used here, but
                                    ' this importer has no progress window.
                                    RaiseEvent Progress((CurrPos / ReqLength) * 100)
                                Loop Until SR.EndOfStream = True

                            Case 2
                                'Veris file with feet info
                                Do
                                    Hdrs = SR.ReadLine
                                    DataLine = Hdrs.Split(Chr(9))
                                    VSPoint = ParseLineVers2(DataLine)
                                    If VSPoint IsNot Nothing Then
                                        VSPoint.WritePointToSHP(SHP)
                                        'Add In the Statisitce for the scaling point
                                        SrfStat.AddValue(VSPoint.SurfaceRead, 1)
                                        DeepStat.AddValue(VSPoint.DeepRead, 1)
                                    End If

                                    CurrPos = SR.BaseStream.Position

                                    RaiseEvent Progress((CurrPos / ReqLength) * 100)
                                Loop Until SR.EndOfStream = True

                        End Select
                        ' Closing the base stream releases the input file before the next one is
                        ' opened.
                        SR.BaseStream.Close()
                    End If
                Else
                    ' A missing file is reported to the user, and the loop moves on to the next
                    ' name.
                    System.Windows.Forms.MessageBox.Show("Specified File Not Found", "Veris Importer")
                End If
            Next i

            ' In the second pass, each record's Surface and Deep values are clamped to their mean
            ' plus or minus three standard deviations and then divided by that mean. With a mean
            ' of 20 and a standard deviation of 4, the bounds are 8 and 32, so a reading of 40
            ' becomes 32/20 = 1.6 and a reading of 10 becomes 0.5.
            Dim Db As dBaseIV = SHP.DBF
            Db.MoveFirst()
            Dim r As Integer
            Dim DbSurf, DbDeep As Single
            Dim LowerSrfBound As Single = SrfStat.Mean - (SrfStat.StdDev * 3)
            Dim LowerDeepBound As Single = DeepStat.Mean - (DeepStat.StdDev * 3)
            Dim UpperSrfBound As Single = SrfStat.Mean + (SrfStat.StdDev * 3)
            Dim UpperDeepBound As Single = DeepStat.Mean + (DeepStat.StdDev * 3)


            ' The loop walks records in order from MoveFirst, so each record is updated before the
            ' cursor advances with MoveNext.
            For r = 0 To Db.RecordCount - 1
                DbSurf = CType(Db.Fields("Surface").Value, Single)
                DbDeep = CType(Db.Fields("Deep").Value, Single)
                If DbSurf < LowerSrfBound Then DbSurf = LowerSrfBound
                If DbDeep < LowerDeepBound Then DbDeep = LowerDeepBound
                If DbSurf > UpperSrfBound Then DbSurf = UpperSrfBound
                If DbDeep > UpperDeepBound Then DbDeep = UpperDeepBound


                'Write Normalised Data
                Db.Fields("NormSurf").Value = DbSurf / SrfStat.Mean
                Db.Fields("NormDeep").Value = DbDeep / DeepStat.Mean
                Db.Update()

                Db.MoveNext()
            Next r
            Db = Nothing

            ' The shapefile stays open through the normalisation pass because that pass writes to
            ' its DBF; it is closed only afterwards.
            SHP.CloseSHPFiles()
        End Sub

        ''' <summary>
        ''' Reads longitude, latitude, surface and deep by position. Any conversion failure,
        ''' including header text or a short row, is caught and returns Nothing. Negative readings
        ''' are raised to zero, and altitude is set to 0.
        ''' </summary>
        Private Function ParseLineVers1(ByVal LineItems() As String) As VerisPoint
            Dim X_UTM, Y_UTM As Double
            Dim Surface, Deep As Single

            Try
                X_UTM = Convert.ToDouble(LineItems(0))
                Y_UTM = Convert.ToDouble(LineItems(1))
                Surface = Convert.ToSingle(LineItems(2))
                Deep = Convert.ToSingle(LineItems(3))

                ' The coordinates go through ConvertGeotoUTM here and through ConvertUTMtoGEO in
                ' the VerisPoint constructor, both using mUTMZone.
                ConvertGeotoUTM(X_UTM, Y_UTM, mUTMZone)

                If Deep < 0 Then Deep = 0
                If Surface < 0 Then Surface = 0

                Return New VerisPoint(X_UTM, Y_UTM, Surface, Deep, 0)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Private Function ParseLineVers2(ByVal LineItems() As String) As VerisPoint
            Dim X_UTM, Y_UTM As Double
            Dim Surface, Deep, Alt As Single

            Try
                X_UTM = Convert.ToDouble(LineItems(0))
                Y_UTM = Convert.ToDouble(LineItems(1))
                Surface = Convert.ToSingle(LineItems(2))
                Deep = Convert.ToSingle(LineItems(3))
                'the input file is in feet.... So we need to convert to SI units
                Alt = Convert.ToSingle(LineItems(4)) / 3.28083989501312

                ConvertGeotoUTM(X_UTM, Y_UTM, mUTMZone)

                If Deep < 0 Then Deep = 0
                If Surface < 0 Then Surface = 0

                Return New VerisPoint(X_UTM, Y_UTM, Surface, Deep, Alt)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Holds one reading. Its field names repeat the DBF layout created in
        ''' ReadVerisFileToSHPFile and have to stay in the same order.
        ''' </summary>
        Private Class VerisPoint
            Private DBFIeldNames(6) As String
            Private DBVals(6) As Object

            Public SurfaceRead As Single
            Public DeepRead As Single
            Private Longitude As Double
            Private Latitude As Double
            Private AltitudeRead As Single

            Public Sub New(ByVal Lon As Double, ByVal Lat As Double, ByVal Surface As Single, ByVal Deep As Single, ByVal Altitude As Single)
                DBFIeldNames(0) = "Longitude"
                DBFIeldNames(1) = "Latitude"
                DBFIeldNames(2) = "Surface"
                DBFIeldNames(3) = "Deep"
                DBFIeldNames(4) = "Altitude"
                DBFIeldNames(5) = "NormSurf"
                DBFIeldNames(6) = "NormDeep"

                ConvertUTMtoGEO(Lon, Lat, mUTMZone)
                Longitude = Lon
                Latitude = Lat
                SurfaceRead = Surface
                DeepRead = Deep
                AltitudeRead = Altitude
            End Sub

            ''' <summary>
            ''' Writes a 2D styled point. NormSurf and NormDeep are stored as 0 here and are
            ''' overwritten by the normalisation pass.
            ''' </summary>
            Public Sub WritePointToSHP(ByVal SHPWrite As SHPFileOps)
                Dim SHPPoint As New GK_Point
                ReDim SHPPoint.Vertices(0)
                SHPPoint.PointStyle = Structures.PointStyleEnum.Circle
                SHPPoint.ObjType = Structures.DrawObjectType.Point
                SHPPoint.LineColor = Color.Red
                SHPPoint.FillColor = Color.Blue
                SHPPoint.FillPolys = True
                SHPPoint.PenWidth = 1
                SHPPoint.Vertices(0).X = Longitude
                SHPPoint.Vertices(0).Y = Latitude
                SHPPoint.CalcDrawingObjectExtents()
                DBVals(0) = Longitude
                DBVals(1) = Latitude
                DBVals(2) = SurfaceRead
                DBVals(3) = DeepRead
                DBVals(4) = AltitudeRead
                DBVals(5) = 0
                DBVals(6) = 0

                SHPWrite.WritePoint(SHPPoint, DBFIeldNames, DBVals)
            End Sub
        End Class
    End Class

    Public Class SurveyProImport
        Public Event Progress(ByVal CurrProgress As Integer)
        ''' <summary>
        ''' Filled again on each import call, so both import methods share one layout.
        ''' </summary>
        Private DBFieldNames(4) As String
        Private DBFieldTypes(4) As dbaseDataTypes
        Private DBFieldWidths(4) As Integer
        Private DBDecimalPoints(4) As Integer

        ''' <summary>
        ''' Reads one delimited file into a new shapefile. A record needs at least five fields, and
        ''' anything beyond the fifth is ignored. The first column is the point number, the next two
        ''' are coordinates, then altitude and a text attribute.
        ''' </summary>
        Public Sub Import_LLYXHHMMSSSS_Data(ByVal InputFile As String, ByVal OutSHPFilename As String, ByVal ConvToDDRequired As Boolean, ByVal Delimiter As String)
            Dim SR As System.IO.StreamReader
            Dim SHP As New SHPFileOps
            Dim ReqLength, CurrPos As Integer
            Dim Lat, Lon, Alt As Double
            Dim PointAttrib As String
            Dim PointCnt As Integer
            Dim DataItems() As Object = New Object(4) {}
            Dim ImportCount As Integer = 0

            DBFieldNames(0) = "PointCount"
            DBFieldNames(1) = "Latitude"
            DBFieldNames(2) = "Longitude"
            DBFieldNames(3) = "Altitude"
            DBFieldNames(4) = "Attribute"


            DBFieldTypes(0) = dbaseDataTypes.xNumeric
            DBFieldTypes(1) = dbaseDataTypes.xNumeric
            DBFieldTypes(2) = dbaseDataTypes.xNumeric
            DBFieldTypes(3) = dbaseDataTypes.xNumeric
            DBFieldTypes(4) = dbaseDataTypes.xCharacter


            DBFieldWidths(0) = 8
            DBFieldWidths(1) = 18
            DBFieldWidths(2) = 18
            DBFieldWidths(3) = 18
            DBFieldWidths(4) = 20

            DBDecimalPoints(0) = 0
            DBDecimalPoints(1) = 9
            DBDecimalPoints(2) = 9
            DBDecimalPoints(3) = 4
            DBDecimalPoints(4) = 0

            SHP.CreateSHPFile(OutSHPFilename, 11, DBFieldNames, DBFieldTypes, DBFieldWidths, DBDecimalPoints, False, mUTMZone)
            SHP.OpenSHPFile(OutSHPFilename, mUTMZone, False)

            Dim Fi As New IO.FileInfo(InputFile)
            Dim TextLine As String = Nothing
            If Fi.Exists = True Then
                SR = Fi.OpenText
                ReqLength = SR.BaseStream.Length
                Do
                    Try
                        TextLine = SR.ReadLine
                    Catch ex As Exception

                    End Try
                    ' ReadLine returns Nothing at end of file, which is the only exit from the
                    ' otherwise endless loop.
                    If TextLine Is Nothing Then Exit Do
                    ' Converting the delimiter string to Char keeps only its first character, for
                    ' example "," or a tab.
                    Dim SPFileRecord() As String = TextLine.Split(CType(Delimiter, Char))

                    If SPFileRecord IsNot Nothing And SPFileRecord.GetUpperBound(0) > 3 Then
                        ' These assignments convert text implicitly, so a non-numeric field raises
                        ' an exception that is not caught.
                        PointCnt = SPFileRecord(0)
                        Lat = SPFileRecord(1)
                        Lon = SPFileRecord(2)
                        Alt = SPFileRecord(3)
                        PointAttrib = SPFileRecord(4)

                        ' Converts values packed as degrees, minutes and seconds into decimal
                        ' degrees before projection.
                        If ConvToDDRequired = True Then
                            Lat = Conv2DD(Lat)
                            Lon = Conv2DD(Lon)

                        End If
                        'Convert To UTM
                        Dim SHPZpoint As New GK_PointZ
                        Dim Lon1, Lat1 As Double
                        'Export file is different than X and Y Need to be swapped
                        Lon1 = Lat
                        Lat1 = Lon
                        ConvertGeotoUTM(Lat1, Lon1, mUTMZone)

                        ReDim SHPZpoint.Vertices(0)
                        SHPZpoint.Vertices(0).X = Lat1
                        SHPZpoint.Vertices(0).Y = Lon1
                        SHPZpoint.Vertices(0).Z = Alt
                        SHPZpoint.CalcDrawingObjectExtents()

                        DataItems(0) = PointCnt
                        DataItems(1) = Lat
                        DataItems(2) = Lon
                        DataItems(3) = Alt
                        DataItems(4) = PointAttrib
                        SHP.WritePointZ(SHPZpoint, DBFieldNames, DataItems)
                    End If


                    CurrPos = SR.BaseStream.Position

                    RaiseEvent Progress(CurrPos / ReqLength * 100)
                    ' Incremented for each line read, whether or not it produced a point, and this
                    ' is the figure shown in the closing message.
                    ImportCount += 1
                Loop While True


                SHP.CloseSHPFiles()
                MessageBox.Show(CStr(ImportCount) & " Points Imported")
            End If
        End Sub

        ''' <summary>
        ''' Same as Import_LLYXHHMMSSSS_Data, with two differences: a record must have exactly five
        ''' fields, and the two coordinate columns are read in the opposite order.
        ''' </summary>
        Public Sub Import_LLXYHHMMSSSS_Data(ByVal InputFile As String, ByVal OutSHPFilename As String, ByVal ConvToDDRequired As Boolean, ByVal Delimiter As String)
            Dim SR As System.IO.StreamReader
            Dim SHP As New SHPFileOps
            Dim ReqLength, CurrPos As Integer
            Dim Lat, Lon, Alt As Double
            Dim PointAttrib As String
            Dim PointCnt As Integer
            Dim DataItems() As Object = New Object(4) {}
            Dim ImportCount As Integer = 0

            DBFieldNames(0) = "PointCount"
            DBFieldNames(1) = "Latitude"
            DBFieldNames(2) = "Longitude"
            DBFieldNames(3) = "Altitude"
            DBFieldNames(4) = "Attribute"


            DBFieldTypes(0) = dbaseDataTypes.xNumeric
            DBFieldTypes(1) = dbaseDataTypes.xNumeric
            DBFieldTypes(2) = dbaseDataTypes.xNumeric
            DBFieldTypes(3) = dbaseDataTypes.xNumeric
            DBFieldTypes(4) = dbaseDataTypes.xCharacter


            DBFieldWidths(0) = 8
            DBFieldWidths(1) = 18
            DBFieldWidths(2) = 18
            DBFieldWidths(3) = 18
            DBFieldWidths(4) = 20

            DBDecimalPoints(0) = 0
            DBDecimalPoints(1) = 9
            DBDecimalPoints(2) = 9
            DBDecimalPoints(3) = 4
            DBDecimalPoints(4) = 0

            SHP.CreateSHPFile(OutSHPFilename, 11, DBFieldNames, DBFieldTypes, DBFieldWidths, DBDecimalPoints, False, mUTMZone)
            SHP.OpenSHPFile(OutSHPFilename, mUTMZone, False)

            Dim Fi As New IO.FileInfo(InputFile)
            Dim TextLine As String = Nothing
            If Fi.Exists = True Then
                SR = Fi.OpenText
                ReqLength = SR.BaseStream.Length
                Do
                    Try
                        TextLine = SR.ReadLine
                    Catch ex As Exception

                    End Try
                    If TextLine Is Nothing Then Exit Do
                    Dim SPFileRecord() As String = TextLine.Split(CType(Delimiter, Char))

                    If SPFileRecord IsNot Nothing And SPFileRecord.GetUpperBound(0) = 4 Then
                        PointCnt = SPFileRecord(0)
                        ' The third column is read as Lat and the second as Lon. After the swap
                        ' below, the second column becomes X and the third becomes Y.
                        Lat = SPFileRecord(2)
                        Lon = SPFileRecord(1)
                        Alt = SPFileRecord(3)
                        PointAttrib = SPFileRecord(4)

                        If ConvToDDRequired = True Then
                            Lat = Conv2DD(Lat)
                            Lon = Conv2DD(Lon)

                        End If
                        Dim SHPZpoint As New GK_PointZ
                        Dim Lon1, Lat1 As Double
                        'Export file is different than X and Y Need to be swapped
                        Lon1 = Lat
                        Lat1 = Lon
                        ConvertGeotoUTM(Lat1, Lon1, mUTMZone)
                        ReDim SHPZpoint.Vertices(0)
                        SHPZpoint.Vertices(0).X = Lat1
                        SHPZpoint.Vertices(0).Y = Lon1
                        SHPZpoint.Vertices(0).Z = Alt
                        SHPZpoint.CalcDrawingObjectExtents()

                        DataItems(0) = PointCnt
                        DataItems(1) = Lat
                        DataItems(2) = Lon
                        DataItems(3) = Alt
                        DataItems(4) = PointAttrib
                        SHP.WritePointZ(SHPZpoint, DBFieldNames, DataItems)
                    End If


                    CurrPos = SR.BaseStream.Position

                    RaiseEvent Progress(CurrPos / ReqLength * 100)
                    ImportCount += 1
                Loop While True


                SHP.CloseSHPFiles()
                MessageBox.Show(CStr(ImportCount) & " Points Imported")

            End If
        End Sub

        ''' <summary>
        ''' Converts a number packed as DDD.MMSS into decimal degrees, keeping the sign. For
        ''' example, 45.3030 splits into 45 degrees, 30 minutes and about 30 seconds, giving about
        ''' 45.508333, and -45.3030 gives about -45.508333.
        ''' </summary>
        Private Function Conv2DD(ByVal InNum As Double) As Double
            Dim Sgn As Integer
            Dim Deg, Min As Integer
            Dim Sec As Single

            If InNum < 0 Then
                Sgn = -1
                InNum = Math.Abs(InNum)
            Else
                Sgn = 1
            End If
            Deg = CInt(Int(InNum))
            ' Minutes are the first two digits after the decimal point, and seconds are the next
            ' two, taken from the fraction left after scaling by 100.
            Min = CInt(Int((InNum - Deg) * 100))
            Sec = CType((((InNum * 100) - Int(InNum * 100)) * 100), Single)

            Conv2DD = (Deg + (Min / 60) + (Sec / 3600)) * Sgn
        End Function

    End Class

    Public Class AutoFarm
        Public Event Progress(ByVal CurrProgress As Integer)
        Private DBFieldNames(4) As String
        Private DBFieldTypes(4) As dbaseDataTypes
        Private DBFieldWidths(4) As Integer
        Private DBDecimalPoints(4) As Integer

        ''' <summary>
        ''' Writes each input file to its own shapefile, named after it, in the output folder. An
        ''' existing shapefile is never overwritten: the user is told and that input is passed over.
        ''' </summary>
        Public Sub Import_DataLogText(ByVal InputFile() As String, ByVal OutSHPFileDir As String)
            Dim SR As System.IO.StreamReader
            Dim SHP As New SHPFileOps
            Dim ReqLength, CurrPos As Integer
            Dim Lat, Lon, Alt, lon1, lat1 As Double
            Dim DataItems() As Object = New Object(4) {}
            Dim OutFile As String
            Dim Northing, Easting As Double
            ' A local progress window shows while the files are processed and closes after the
            ' last one.
            Dim prgFrm As New frmProgress
            prgFrm.Label1.Text = "Importing TXT File"
            prgFrm.Show()
            Application.DoEvents()
            If OutSHPFileDir.EndsWith("\") = False Then OutSHPFileDir &= "\"

            DBFieldNames(0) = "Latitude"
            DBFieldNames(1) = "Longitude"
            DBFieldNames(2) = "Altitude"
            ' These two fields receive the fourth and fifth columns exactly as read, with no unit
            ' conversion.
            DBFieldNames(3) = "North_FT"
            DBFieldNames(4) = "East_FT"
            DBFieldTypes(0) = dbaseDataTypes.xNumeric
            DBFieldTypes(1) = dbaseDataTypes.xNumeric
            DBFieldTypes(2) = dbaseDataTypes.xNumeric
            DBFieldTypes(3) = dbaseDataTypes.xNumeric
            DBFieldTypes(4) = dbaseDataTypes.xNumeric

            DBFieldWidths(0) = 18
            DBFieldWidths(1) = 18
            DBFieldWidths(2) = 10
            DBFieldWidths(3) = 10
            DBFieldWidths(4) = 10
            DBDecimalPoints(0) = 9
            DBDecimalPoints(1) = 9
            DBDecimalPoints(2) = 2
            DBDecimalPoints(3) = 2
            DBDecimalPoints(4) = 2

            For Each FileRec As String In InputFile
                Dim Fi As New System.IO.FileInfo(FileRec)
                OutFile = OutSHPFileDir & System.IO.Path.GetFileNameWithoutExtension(FileRec) & ".shp"
                If New IO.FileInfo(OutFile).Exists = True Then
                    MessageBox.Show("The Destination SHP file '" & OutFile & "' Already Exists File Not Imported")
                Else
                    ' The same SHPFileOps object is reused, and each output is created, opened and
                    ' later closed within its own iteration.
                    SHP.CreateSHPFile(OutFile, 11, DBFieldNames, DBFieldTypes, DBFieldWidths, DBDecimalPoints, False, mUTMZone)
                    SHP.OpenSHPFile(OutFile, mUTMZone, False)
                    SHP.SaveProjected = True

                    If Fi.Exists = True Then
                        SR = Fi.OpenText

                        ReqLength = SR.BaseStream.Length

                        'skip the first line of data
                        SR.ReadLine()
                        Do Until SR.EndOfStream = True
                            Dim LineIn As String = SR.ReadLine
                            Dim SPFileRecord() As String
                            ' Lines with any tab are split on tabs. Otherwise runs of spaces are
                            ' collapsed first, so "  45.1   -93.2  300 10 20" becomes five fields.
                            If LineIn.Contains(Chr(9)) = True Then
                                SPFileRecord = LineIn.Split(Chr(9))
                            Else
                                SPFileRecord = RemoveMultipleSpaceDelimeters(LineIn).Split(" "c)
                            End If

                            If SPFileRecord IsNot Nothing And SPFileRecord.GetUpperBound(0) = 4 Then
                                Lat = Convert.ToDouble(SPFileRecord(0))
                                Lon = Convert.ToDouble(SPFileRecord(1))
                                Alt = Convert.ToDouble(SPFileRecord(2))
                                Northing = Convert.ToDouble(SPFileRecord(3))
                                Easting = Convert.ToDouble(SPFileRecord(4))

                                Dim SHPZpoint As New GK_PointZ
                                lat1 = Lat
                                lon1 = Lon

                                ReDim SHPZpoint.Vertices(0)
                                ' Unlike the other importers, these coordinates are stored as read
                                ' with no UTM conversion, with X as longitude and Y as latitude.
                                SHPZpoint.Vertices(0).X = Lon
                                SHPZpoint.Vertices(0).Y = Lat
                                SHPZpoint.Vertices(0).Z = Alt

                                SHPZpoint.CalcDrawingObjectExtents()

                                DataItems(0) = lat1
                                DataItems(1) = lon1
                                DataItems(2) = CDbl(Alt)
                                DataItems(3) = Northing
                                DataItems(4) = Easting


                                SHP.WritePointZ(SHPZpoint, DBFieldNames, DataItems)
                            End If

                            CurrPos = SR.BaseStream.Position
                            ' The percentage comes from the buffered stream position, so the bar
                            ' moves in steps.
                            prgFrm.ProgressBar1.Value = CType(CurrPos / ReqLength * 100, Integer)
                        Loop
                        ' Closed per input because each input file gets its own shapefile.
                        SHP.CloseSHPFiles()
                    End If
                End If

            Next FileRec
            prgFrm.Close()

        End Sub
        ''' <summary>
        ''' Trims spaces at both ends, then keeps replacing double spaces with single ones until
        ''' none remain. For example, "a    b" becomes "a  b" after one pass and "a b" after the
        ''' next. Tabs are left untouched.
        ''' </summary>
        Private Function RemoveMultipleSpaceDelimeters(ByVal LineIn As String) As String
            Dim SearchStr As String = "  "
            Dim InStr As String = LineIn
            InStr = InStr.Trim(" "c)
            Do While InStr.Contains(SearchStr)
                InStr = Replace(InStr, SearchStr, " ")
            Loop
            Return InStr

        End Function
    End Class
End Class
