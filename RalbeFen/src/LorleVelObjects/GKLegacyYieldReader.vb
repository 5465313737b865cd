' Reads binary yield-monitor logs and turns them either into a point drawing layer with an
' attribute table or into comma-separated text. Each entry point sizes YldLines to twice Delay,
' clears EndOfFile and fills the window through InitArray. It then repeatedly emits Delay rows and
' calls AdvanceArray to slide the window forward by Delay records. Every row takes its position
' and GPS fields from a record in the first half of the window and its crop-flow fields from the
' record Delay places later. ReadRecord decodes each record by trying two binary layouts, scores
' them with ValidRecord, and is the only place that sets EndOfFile, which ends every emit loop.
Option Compare Text
Imports RalbeFen.Structures
Imports System.IO
Imports RalbeFen.GK_DataBase_Functions
Imports RalbeFen.SHPFunctions
Imports System.Data
Imports RalbeFen.CommonFunctions
Imports System.Math

Namespace LorleVelObjects
Partial Public Class GKLegacyYieldReader
    Public Enum FileVersion As Short
        BetaVers1 = 1
        BetaVers2 = 2
        Version10 = 3
        Version10LongSwath = 4
    End Enum
    ''' <summary>
    ''' Sliding window of 2 * Delay records: indexes 0 to Delay-1 hold position records and indexes
    ''' Delay to 2*Delay-1 hold the records whose flow data is paired with them.
    ''' </summary>
    Private YldLines() As YLDRec
    Private blnAdjDelay As Boolean
    ''' <summary>
    ''' Number of records separating a position from the flow reading paired with it; it must be at
    ''' least 1 for the window to hold any records.
    ''' </summary>
    Private Delay As Integer
    Private InputFile As String
    Private OutPutFile As String
    Private InFileVers As Short
    ''' <summary>
    ''' Set only by ReadRecord when too little of the stream is left; each entry point resets it
    ''' before filling the window.
    ''' </summary>
    Private EndOfFile As Boolean
    Private TriedToRead As Integer
    Public Event Progress(ByVal CurrentProgress As Integer)
    Public Event YieldPolyOut(ByVal YieldRecord As YLDRec, ByVal PrevYieldRec As YLDRec, ByVal SwathInches As Integer)
    ''' <summary>
    ''' One decoded log sample; which fields are filled depends on the layout reader that built it.
    ''' </summary>
    Public Class YLDRec
        Public GPSLat As Single
        Public GPSLon As Single
        Public LSOX As Double
        Public LSOY As Double
        Public RSOX As Double
        Public RSOY As Double
        Public Speed As Single
        Public Heading As Single
        Public Alt As Single
        Public TimeofFix As Long
        Public HDOP As Single
        Public DiffStatus As Boolean
        Public ShaftRPM As Single
        Public RawWeight As Single
        Public Pass As Integer
        Public LoadID As String
        Public CurrentYield As Single
        Public LBSPerSec As Single
        Public Dist As Single
        Public Swath As Integer
        Public Tare As Single
        Public Sub New()
        End Sub
    End Class
    ''' <summary>
    ''' Builds a point layer plus a matching DataTable row for every window pair that passes the
    ''' speed, weight and HDOP filter; the parameter shadows the InputFile field.
    ''' </summary>
    Public Function GetPointLayer(ByVal InputFile As String) As GK_DrawingLayer
        Dim PointBytes() As Byte
        ' The whole file is loaded into memory, so the Length used for the progress percentage is
        ' fixed and known.
        PointBytes = My.Computer.FileSystem.ReadAllBytes(InputFile)
        Dim PointStreeam As New MemoryStream(PointBytes)
        Dim PointReader As New BinaryReader(PointStreeam)

        Dim GPSPoint As GK_Point
        Dim i As Integer
        Dim LayerToPass As New GK_DrawingLayer
        Dim LineCount As Integer
        Dim LastPass As Integer, CurrentPass As Integer
        Dim rec(18) As Object
        Dim ptype As Type
        Dim PrimaryPKeys(0) As DataColumn
        Dim myColumn As DataColumn
        ' With Delay = 3 this gives indexes 0..5, so the window holds six records.
        ReDim YldLines(Delay * 2 - 1)
        EndOfFile = False

        InitArray(PointReader)

        LayerToPass.LayerName = InputFile
        LayerToPass.FillPolys = True
        LayerToPass.Visible = True
        LayerToPass.LayerSource = LayerSource.SHPFile
        ' Column order must match the rec indexes 0 to 17 below, because each row is filled
        ' through ItemArray by position.
        LayerToPass.LayerDataTable = New DataTable(Path.GetFileNameWithoutExtension(InputFile))
        LayerToPass.LayerDataTable.Columns.Add(New DataColumn("Latitude", Type.GetType("System.Double")))
        LayerToPass.LayerDataTable.Columns.Add(New DataColumn("Longitude", Type.GetType("System.Double")))
        LayerToPass.LayerDataTable.Columns.Add(New DataColumn("Speed", Type.GetType("System.Single")))
        LayerToPass.LayerDataTable.Columns.Add(New DataColumn("Distance", Type.GetType("System.Single")))
        LayerToPass.LayerDataTable.Columns.Add(New DataColumn("Heading", Type.GetType("System.Single")))
        LayerToPass.LayerDataTable.Columns.Add(New DataColumn("Altitude", Type.GetType("System.Single")))
        LayerToPass.LayerDataTable.Columns.Add(New DataColumn("Time", Type.GetType("System.Int32")))
        LayerToPass.LayerDataTable.Columns.Add(New DataColumn("HDOP", Type.GetType("System.Single")))
        LayerToPass.LayerDataTable.Columns.Add(New DataColumn("DiffStatus", Type.GetType("System.Boolean")))
        LayerToPass.LayerDataTable.Columns.Add(New DataColumn("ShaftRpm", Type.GetType("System.Single")))
        LayerToPass.LayerDataTable.Columns.Add(New DataColumn("RawWeight", Type.GetType("System.Single")))
        LayerToPass.LayerDataTable.Columns.Add(New DataColumn("Pass", Type.GetType("System.Int32")))
        LayerToPass.LayerDataTable.Columns.Add(New DataColumn("MachineID", Type.GetType("System.String")))
        LayerToPass.LayerDataTable.Columns.Add(New DataColumn("LoadID", Type.GetType("System.String")))
        LayerToPass.LayerDataTable.Columns.Add(New DataColumn("Yield", Type.GetType("System.Single")))
        LayerToPass.LayerDataTable.Columns.Add(New DataColumn("FlowLbsSec", Type.GetType("System.Single")))
        LayerToPass.LayerDataTable.Columns.Add(New DataColumn("Swath", Type.GetType("System.Int32")))
        LayerToPass.LayerDataTable.Columns.Add(New DataColumn("Tare", Type.GetType("System.Single")))
        ' GKT_IDX becomes rec(18) and the primary key; it takes the CurrentPass counter, so every
        ' kept point gets a distinct value 1, 2, 3 and so on.
        myColumn = New DataColumn()
        'define the column
        myColumn = New DataColumn
        'set the name of the column
        myColumn.ColumnName = "GKT_IDX"
        'define the type of data in the column
        ptype = Type.GetType("System.Int32")
        myColumn.DataType = ptype
        'add the column to the dataTable
        LayerToPass.LayerDataTable.Columns.Add(myColumn)
        'set columns to be the primary key
        PrimaryPKeys(0) = myColumn
        LayerToPass.LayerDataTable.PrimaryKey = PrimaryPKeys


        CurrentPass = 0
        ' Reading stops when ReadRecord sets EndOfFile, after the last full window is written.
        While EndOfFile = False
            ' Pairs position record i with flow record i + Delay; with Delay = 3 and records
            ' r0..r5 the rows are r0+r3, r1+r4 and r2+r5.
            For i = 0 To Delay - 1
                rec(0) = YldLines(i).GPSLat
                rec(1) = YldLines(i).GPSLon
                rec(2) = YldLines(i).Speed
                rec(3) = YldLines(i).Dist
                rec(4) = YldLines(i).Heading
                rec(5) = YldLines(i).Alt
                rec(6) = YldLines(i).TimeofFix
                rec(7) = YldLines(i).HDOP
                rec(8) = YldLines(i).DiffStatus
                ' From here on, machine and crop values come from the delayed record.
                rec(9) = YldLines(i + Delay).ShaftRPM
                rec(10) = YldLines(i + Delay).RawWeight
                rec(11) = YldLines(i + Delay).Pass
                Dim tmpLoadID As String = ""
                Dim tmpMachineID As String = ""
                Dim tmpFieldID As String = ""
                Dim ind As Integer
                ' The LoadID is split at its first hyphen: "M12-F7-B" gives MachineID "M12" and
                ' "F7-B" in the LoadID column; without a hyphen both stay empty.
                tmpLoadID = YldLines(i + Delay).LoadID
                ind = tmpLoadID.IndexOf("-")
                If tmpLoadID.IndexOf("-") > -1 Then
                    tmpMachineID = tmpLoadID.Substring(0, ind)
                    tmpFieldID = tmpLoadID.Substring(ind + 1, tmpLoadID.Length - ind - 1)
                End If
                rec(12) = tmpMachineID
                rec(13) = tmpFieldID
                rec(14) = YldLines(i + Delay).CurrentYield
                rec(15) = YldLines(i + Delay).LBSPerSec
                rec(16) = YldLines(i + Delay).Swath
                rec(17) = YldLines(i + Delay).Tare

                If LastPass <> YldLines(i + Delay).Pass Then
                    LastPass = YldLines(i + Delay).Pass
                    LineCount += 1
                End If
                ' Speed and HDOP come from the position record and raw weight from the delayed
                ' one; for example speed 0.4 drops the point whatever the weight.
                If rec(2) > 0.5 And rec(10) > 5 And rec(7) < 5 Then
                    GPSPoint = New GK_Point
                    With GPSPoint
                        .PointStyle = PointStyleEnum.Circle
                        .ObjType = DrawObjectType.Point
                        .FillColor = Color.Red
                        .LineColor = Color.Red
                        ReDim .Vertices(0)
                        .Vertices(0).X = YldLines(i).GPSLon
                        .Vertices(0).Y = YldLines(i).GPSLat
                        .Vertices(0).Z = YldLines(i + Delay).CurrentYield
                        ' X holds longitude and Y latitude when passed, and Z carries the delayed
                        ' yield.
                        ConvertGeotoUTM(.Vertices(0).X, .Vertices(0).Y, mUTMZone)
                        LayerToPass.Add(GPSPoint)
                    End With
                    Dim Drow As DataRow
                    Drow = LayerToPass.LayerDataTable.NewRow()
                    ' Counts kept points only, not passes, which is why it serves as the unique
                    ' key.
                    CurrentPass += 1
                    rec(18) = CurrentPass
                    Drow.ItemArray = rec
                    LayerToPass.LayerDataTable.Rows.Add(Drow)
                End If
            Next
            ' After the shift, an end-of-stream reached while refilling stops the loop before the
            ' partial window is used.
            AdvanceArray(PointReader)
            ' Byte position over length as a percentage: 3,000 of 12,000 bytes reports 25.
            RaiseEvent Progress(CInt(PointReader.BaseStream.Position / PointReader.BaseStream.Length * 100))
            If EndOfFile = True Then
                Exit While
            End If
        End While
        PointReader.Close()
        PointStreeam.Close()
        Return LayerToPass
    End Function
    Public Property FileType() As FileVersion
        Get
            Return InFileVers
        End Get
        Set(ByVal Value As FileVersion)
            InFileVers = Value
        End Set
    End Property
    Public Property StartOfPassDelay() As Integer
        Get
            Return Delay
        End Get
        Set(ByVal Value As Integer)
            Delay = Value
        End Set
    End Property
    Public Property AdjustDelay() As Boolean
        Get
            Return blnAdjDelay
        End Get
        Set(ByVal Value As Boolean)
            blnAdjDelay = Value
        End Set
    End Property
    Public Property LorleVelFileName() As String
        Get
            Return InputFile
        End Get
        Set(ByVal Value As String)
            InputFile = Value
        End Set
    End Property
    Public Property OutputFileName() As String
        Get
            Return OutPutFile
        End Get
        Set(ByVal Value As String)
            OutPutFile = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads one record into every slot; if the stream runs out, the remaining slots get Nothing
    ''' and the caller's loop never starts.
    ''' </summary>
    Private Sub InitArray(ByVal YLDRead As BinaryReader)
        Dim i As Integer
        If EndOfFile = True Then
            Exit Sub
        End If
        For i = 0 To YldLines.GetUpperBound(0)
            YldLines(i) = ReadRecord(i, YLDRead)
        Next
    End Sub
    ''' <summary>
    ''' Copies the second half over the first and reads Delay new records; with Delay = 3, r3..r5
    ''' move to slots 0..2 and r6..r8 fill slots 3..5.
    ''' </summary>
    Private Sub AdvanceArray(ByVal YLDRead As BinaryReader)
        If EndOfFile = True Then
            Exit Sub
        End If
        Dim i As Integer
        For i = 0 To Delay - 1
            YldLines(i) = YldLines(i + Delay)
        Next
        For i = Delay To Delay * 2 - 1
            YldLines(i) = ReadRecord(i, YLDRead)
        Next
    End Sub
    ''' <summary>
    ''' Returns the next record that scores zero in ValidRecord, trying the Int16-swath layout first
    ''' and then the Int32-swath layout from the same start. The loop exits only through one of its
    ''' Return statements.
    ''' </summary>
    Private Function ReadRecord(ByVal Index As Integer, ByVal BR As BinaryReader) As YLDRec
        Dim bytPosIn As Long
        Dim tmpYLD As YLDRec
        Dim blnGoodRead As Boolean
        While blnGoodRead = False
            bytPosIn = BR.BaseStream.Position
            ' Stops when fewer than 50 bytes remain: with a length of 1,000, position 950 still
            ' reads and position 951 sets EndOfFile. Each later call returns Nothing at once.
            If BR.BaseStream.Position > BR.BaseStream.Length - 50 Then
                EndOfFile = True
                Return Nothing
            End If
            tmpYLD = ReadRecordVers3(BR)
            If ValidRecord(tmpYLD) = 0 Then
                Return tmpYLD
            End If
            ' Rewinds so the second layout decodes the same bytes the first one consumed.
            BR.BaseStream.Position = bytPosIn
            tmpYLD = ReadRecordVers4(BR)
            If ValidRecord(tmpYLD) = 0 Then
                Return tmpYLD
            End If
            ' Both layouts failed at this offset; ResyncWithFile is given the reader before the
            ' next attempt.
            ResyncWithFile(BR)

        End While

    End Function
    ''' <summary>
    ''' Returns 0 for an acceptable record and a nonzero sum otherwise; callers only compare the
    ''' result with 0.
    ''' </summary>
    Private Function ValidRecord(ByVal YLD As YLDRec) As Integer
        If Not YLD Is Nothing Then
            Dim intLogError As Integer = 0
            ' Math.Round rounds halves to even, so any latitude or longitude from -0.5 to 0.5
            ' rounds to 0 and fails.
            Dim dubLat As Double = Round(YLD.GPSLat, 0)
            Dim dubLon As Double = Round(YLD.GPSLon, 0)

            ' A latitude that rounds to 0 also fails the range test below, so it adds 2 in total.
            If dubLat = 0 Then intLogError += 1


            If (YLD.GPSLat > -90.0 And YLD.GPSLat < 90.0) And dubLat <> 0 And _
            (YLD.GPSLon > -180 And YLD.GPSLon < 180) And dubLon <> 0 And _
            (YLD.Speed >= 0 And YLD.Speed < 50) And _
            (YLD.Alt > 0 And YLD.Alt < 7000) Then

                ''Good So Far
            Else
                intLogError += 1
            End If

            ' Tare must lie in [0, 100); for example, 150 adds 2.
            If YLD.Tare >= 0 And YLD.Tare < 100 Then
                'Good so Far
            Else
                intLogError += 2
            End If
            ' Swath must lie in (0, 1000); for example, 0 adds 4.
            If YLD.Swath > 0 And YLD.Swath < 1000 Then
                'Good Read
            Else
                intLogError += 4
            End If
            Return intLogError

        Else
            ' Nothing, which the layout readers return when a read throws, scores 8.
            Return 8
        End If

    End Function
    ''' <summary>
    ''' Layout with left and right offset coordinates and a string timestamp; it has no try block,
    ''' so a read past the end throws to the caller.
    ''' </summary>
    Private Function ReadRecordVers1(ByVal BR As BinaryReader) As YLDRec
        Dim YL As New YLDRec
        Dim strtmp As String
        With BR
            YL.GPSLat = .ReadDouble
            YL.GPSLon = .ReadDouble
            YL.LSOX = .ReadDouble
            YL.LSOY = .ReadDouble
            YL.RSOX = .ReadDouble
            YL.RSOY = .ReadDouble
            YL.Speed = .ReadSingle
            YL.Heading = .ReadSingle
            YL.Alt = .ReadDouble
            strtmp = .ReadString
            ' The string timestamp is converted to Long by implicit conversion.
            YL.TimeofFix = strtmp
            YL.HDOP = .ReadSingle
            YL.Pass = .ReadInt32
            YL.LoadID = .ReadString
            YL.CurrentYield = .ReadSingle
            YL.LBSPerSec = .ReadSingle
            YL.Dist = .ReadSingle
            YL.Swath = .ReadInt16
            YL.Tare = .ReadSingle
        End With
        Return YL
    End Function
    ''' <summary>
    ''' Like the first layout without the offsets, adding DiffStatus, ShaftRPM and an Int32 raw
    ''' weight.
    ''' </summary>
    Private Function ReadRecordVers2(ByVal BR As BinaryReader) As YLDRec
        Dim YL As New YLDRec
        Dim strtmp As String
        With BR
            YL.GPSLat = .ReadDouble
            YL.GPSLon = .ReadDouble
            YL.Speed = .ReadSingle
            YL.Heading = .ReadSingle
            YL.Alt = .ReadDouble
            strtmp = .ReadString
            YL.TimeofFix = strtmp
            YL.HDOP = .ReadSingle
            YL.DiffStatus = .ReadBoolean
            YL.ShaftRPM = .ReadSingle
            YL.RawWeight = .ReadInt32
            YL.Pass = .ReadInt32
            YL.LoadID = .ReadString
            YL.CurrentYield = .ReadSingle
            YL.LBSPerSec = .ReadSingle
            YL.Dist = .ReadSingle
            YL.Swath = .ReadInt16
            YL.Tare = .ReadSingle
        End With
        Return YL
    End Function
    ''' <summary>
    ''' With an empty LoadID this layout takes 76 bytes: 75 for fixed fields plus one length-prefix
    ''' byte for the string.
    ''' </summary>
    Private Function ReadRecordVers3(ByVal BR As BinaryReader) As YLDRec
        Dim YL As New YLDRec
        With BR
            Try
                YL.GPSLat = .ReadDouble
                YL.GPSLon = .ReadDouble
                YL.Speed = .ReadSingle
                YL.Heading = .ReadSingle
                YL.Alt = .ReadDouble
                YL.TimeofFix = .ReadInt64
                YL.HDOP = .ReadSingle
                YL.DiffStatus = .ReadBoolean
                YL.ShaftRPM = .ReadSingle
                YL.RawWeight = .ReadInt32
                YL.Pass = .ReadInt32
                YL.LoadID = .ReadString
                YL.CurrentYield = .ReadSingle
                YL.LBSPerSec = .ReadSingle
                YL.Dist = .ReadSingle
                ' Swath as Int16 is the only difference from ReadRecordVers4, which reads Int32
                ' here and so takes two more bytes.
                YL.Swath = .ReadInt16
                YL.Tare = .ReadSingle
                Return YL
            Catch ex As Exception
                Return Nothing
            End Try
        End With
    End Function
    Private Function ReadRecordVers4(ByVal BR As BinaryReader) As YLDRec
        Dim YL As New YLDRec
        With BR
            Try
                YL.GPSLat = .ReadDouble
                YL.GPSLon = .ReadDouble
                YL.Speed = .ReadSingle
                YL.Heading = .ReadSingle
                YL.Alt = .ReadDouble
                YL.TimeofFix = .ReadInt64
                YL.HDOP = .ReadSingle
                YL.DiffStatus = .ReadBoolean
                YL.ShaftRPM = .ReadSingle
                YL.RawWeight = .ReadInt32
                YL.Pass = .ReadInt32
                YL.LoadID = .ReadString
                YL.CurrentYield = .ReadSingle
                YL.LBSPerSec = .ReadSingle
                YL.Dist = .ReadSingle
                YL.Swath = .ReadInt32
                YL.Tare = .ReadSingle

                Return YL
            Catch ex As Exception
                Return Nothing
            End Try
        End With
    End Function
    ''' <summary>
    ''' Writes one CSV line per window pair whose position speed exceeds 0.5, whose delayed flow
    ''' exceeds 3 lbs/sec and whose HDOP is below 5. InputFile and OutPutFile must be set first.
    ''' </summary>
    Public Sub ExportGKTYLDFIletoTxt()
        Dim fsIn As New FileStream(InputFile, FileMode.Open)

        Dim brIn As New BinaryReader(fsIn)
        Dim fsout As New FileStream(OutPutFile, FileMode.Create)
        Dim swOUT As New StreamWriter(fsout)
        Dim i As Integer
        Dim strOut As String
        Dim LineCount As Integer, LastPass As Integer
        Dim YLDPoint As New YLDRec

        ReDim YldLines(Delay * 2 - 1)
        EndOfFile = False

        Dim strFieldName As String
        ' The field name is the file name up to its first underscore.
        ' "C:\Data\North40_2003.yld" gives "North40". The file name must contain an underscore
        ' or Substring throws.
        strFieldName = Path.GetFileName(InputFile)
        strFieldName = strFieldName.Substring(0, strFieldName.IndexOf("_"))
        Dim DateTimeFixRef As DateTime
        DateTimeFixRef = Convert.ToDateTime("#1/1/1970 12:00:00 AM#")
        ' The header names 21 columns, and each data line below writes the same 21 values in the
        ' same order.
        strOut = "Lon,Lat,Alt,Speed,Heading,Dist,Swath,HDOP,DiffStatus,TimeofFix,Duration,Pass,FIeldID,LoadID,ShaftRPM,RawWeight,LBSPerSec,Dist,Swath,Tare,Yield"
        swOUT.WriteLine(strOut)
        InitArray(brIn)
        While EndOfFile = False
            ' YLDPoint is one reused instance; each row is written before the next pair overwrites
            ' it.
            For i = 0 To Delay - 1

                YLDPoint.GPSLat = YldLines(i).GPSLat
                YLDPoint.GPSLon = YldLines(i).GPSLon
                YLDPoint.Speed = YldLines(i).Speed
                YLDPoint.Dist = YldLines(i).Dist
                YLDPoint.Heading = YldLines(i).Heading
                YLDPoint.Alt = YldLines(i).Alt
                YLDPoint.TimeofFix = YldLines(i).TimeofFix
                YLDPoint.HDOP = YldLines(i).HDOP
                YLDPoint.DiffStatus = YldLines(i).DiffStatus
                YLDPoint.ShaftRPM = YldLines(i + Delay).ShaftRPM
                YLDPoint.RawWeight = YldLines(i + Delay).RawWeight
                YLDPoint.Pass = YldLines(i + Delay).Pass
                YLDPoint.LoadID = YldLines(i + Delay).LoadID
                YLDPoint.CurrentYield = YldLines(i + Delay).CurrentYield
                YLDPoint.LBSPerSec = YldLines(i + Delay).LBSPerSec
                YLDPoint.Swath = YldLines(i + Delay).Swath
                YLDPoint.Tare = YldLines(i + Delay).Tare
                ' LastPass starts at 0, so passes 0, 0, 3, 3, 5 give line numbers 0, 0, 1, 1, 2.
                If LastPass <> YLDPoint.Pass Then
                    LastPass = YLDPoint.Pass
                    LineCount += 1
                End If
                If YLDPoint.Speed > 0.5 And YLDPoint.LBSPerSec > 3 And YLDPoint.HDOP < 5 Then
                    With YLDPoint
                        strOut = .GPSLon & "," & .GPSLat & "," & .Alt & "," & .Speed & "," & .Heading & "," & YLDPoint.Dist & "," & YLDPoint.Swath
                        ' Duration is always written as 1, the Pass column gets LineCount rather
                        ' than the raw pass, and field and load IDs are quoted.
                        strOut = strOut & "," & .HDOP & "," & .DiffStatus & "," & .TimeofFix & ",1," & LineCount & ",""" & strFieldName & """,""" & YLDPoint.LoadID & """"
                        strOut = strOut & "," & .ShaftRPM & "," & .RawWeight & "," & .LBSPerSec
                        strOut = strOut & "," & .Dist & "," & .Swath & "," & .Tare & "," & .CurrentYield
                    End With
                    swOUT.WriteLine(strOut)
                End If
            Next
            AdvanceArray(brIn)
            RaiseEvent Progress(CInt(brIn.BaseStream.Position / brIn.BaseStream.Length * 100))
        End While
        swOUT.Close()
        fsout.Close()
        brIn.Close()
        fsIn.Close()
    End Sub
    ''' <summary>
    ''' Writes the same filtered pairs as ExportGKTYLDFIletoTxt, but in a fixed 17-field line with
    ''' no header, mixing record values with literal constants.
    ''' </summary>
    Public Sub ExportGKTYLDFIletoALAdvancedTxt()
        Dim fsIn As New FileStream(InputFile, FileMode.Open)

        Dim brIn As New BinaryReader(fsIn)
        Dim fsout As New FileStream(OutPutFile, FileMode.Create)
        Dim swOUT As New StreamWriter(fsout)
        Dim i As Integer
        Dim strOut As String
        Dim LineCount As Integer, LastPass As Integer
        Dim YLDPoint As New YLDRec
        ReDim YldLines(Delay * 2 - 1)
        EndOfFile = False
        Dim DateTimeFixRef As DateTime
        Dim strFieldName As String
        strFieldName = Path.GetFileName(InputFile)
        ' Takes the field name from the file name up to its first underscore, as in
        ' ExportGKTYLDFIletoTxt.
        strFieldName = strFieldName.Substring(0, strFieldName.IndexOf("_"))


        DateTimeFixRef = Convert.ToDateTime("#1/1/1970 12:00:00 AM#")
        InitArray(brIn)
        While EndOfFile = False
            For i = 0 To Delay - 1

                YLDPoint.GPSLat = YldLines(i).GPSLat
                YLDPoint.GPSLon = YldLines(i).GPSLon
                YLDPoint.Speed = YldLines(i).Speed
                YLDPoint.Dist = YldLines(i).Dist
                YLDPoint.Heading = YldLines(i).Heading
                YLDPoint.Alt = YldLines(i).Alt
                YLDPoint.TimeofFix = YldLines(i).TimeofFix
                YLDPoint.HDOP = YldLines(i).HDOP
                YLDPoint.DiffStatus = YldLines(i).DiffStatus
                YLDPoint.ShaftRPM = YldLines(i + Delay).ShaftRPM
                YLDPoint.RawWeight = YldLines(i + Delay).RawWeight
                YLDPoint.Pass = YldLines(i + Delay).Pass
                YLDPoint.LoadID = YldLines(i + Delay).LoadID
                YLDPoint.CurrentYield = YldLines(i + Delay).CurrentYield
                YLDPoint.LBSPerSec = YldLines(i + Delay).LBSPerSec
                YLDPoint.Swath = YldLines(i + Delay).Swath
                YLDPoint.Tare = YldLines(i + Delay).Tare
                Dim ptDateTime As DateTime
                ptDateTime = DateTimeFixRef.AddSeconds(YLDPoint.TimeofFix)
                Dim intTimeOffset As Integer
                intTimeOffset = CInt(DateDiff(DateInterval.Second, DateTimeFixRef, ptDateTime))
                If LastPass <> YLDPoint.Pass Then
                    LastPass = YLDPoint.Pass
                    LineCount += 1
                End If
                If YLDPoint.Speed > 0.5 And YLDPoint.LBSPerSec > 3 And YLDPoint.HDOP < 5 Then
                    With YLDPoint
                        ' Fields are written in this order: longitude, latitude, flow, time, 1,
                        ' distance, swath, two constants, line number, a constant, the prefixed
                        ' field and load IDs, a crop literal, two constants and altitude.
                        strOut = .GPSLon & "," & .GPSLat & "," & .LBSPerSec & "," & .TimeofFix & ",1," & .Dist & ","
                        strOut = strOut & .Swath & ",13.5,33," & LineCount & ",20030000," & """F1:" & strFieldName & ""","
                        strOut = strOut & """L1:" & YLDPoint.LoadID & """,""Sugarbeets"""
                        strOut = strOut & ",7,0," & .Alt


                    End With
                    swOUT.WriteLine(strOut)
                End If
            Next
            AdvanceArray(brIn)
            ' The progress percentage is raised after the last AdvanceArray as well, before the
            ' loop test sees EndOfFile.
            RaiseEvent Progress(CInt(brIn.BaseStream.Position / brIn.BaseStream.Length * 100))

        End While
        swOUT.Close()
        fsout.Close()
        brIn.Close()
        fsIn.Close()
    End Sub
End Class
End Namespace
