' Keeps a binary application log on disk and mirrors its position records onto a map drawing layer
' and its DataTable. The file starts with a small header at offset 0 and fourteen tables of 256
' Int32 file offsets at 2048, which end at 16384; each record is appended after that and begins
' with an Int16 type code. Application-info, weather and vehicle writes store their offset in the
' matching table and rewrite the header, while position log records are only appended. Open must
' run first to create the streams and the layer columns; ReadFileToMap replays the file in write
' order, and the most recent vehicle record decides how each later log record is drawn and
' tabulated.
Option Strict On

Partial Public Class AppLogFile
    ''' <summary>
    ''' The setter appends a trailing backslash when it is missing, so "Logs" becomes "Logs\" and
    ''' the folder can be joined directly with FileName in every path the class builds. Assigning
    ''' Nothing throws, because EndsWith is called on the stored value.
    ''' </summary>
    Public Property DestinationFolder() As String
        Get
            Return _DestFolder
        End Get
        Set(ByVal Value As String)
            _DestFolder = Value
            If Not _DestFolder.EndsWith("\") Then
                _DestFolder &= "\"
            End If
        End Set
    End Property

    ''' <summary>
    ''' Joined with DestinationFolder to form both the file path and the map layer key; the bare
    ''' name also becomes the layer's DataTable name.
    ''' </summary>
    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal Value As String)
            _FileName = Value
        End Set
    End Property
#Region "Transfer DT variables"
    Private _FileName As String
    Private _DestFolder As String
    ''' <summary>
    ''' Scale for fixed-point coordinates: degrees are stored as Int32 counts of ten-millionths, so
    ''' 45.1234567 becomes 451234567; Int32 reaches about 214.7 degrees either way, which covers
    ''' ±180.
    ''' </summary>
    Private Const LatLonMult As Integer = 10000000
#End Region
#Region "Application Log File Constructor and File Manipulations - Open and Close"
    ''' <summary>
    ''' Set by Open and cleared by Close; the read and write methods do not consult it.
    ''' </summary>
    Private _IsOpenForWrite As Boolean
    ''' <summary>
    ''' One FileStream is shared by BW and BR, so a seek through either moves the position for both;
    ''' the header and record methods rely on this when they seek and then read or write.
    ''' </summary>
    Private FS As System.IO.FileStream
    Private BW As System.IO.BinaryWriter
    Private BR As System.IO.BinaryReader
    Public ReadOnly Property IsOpenForWrite() As Boolean
        Get
            Return _IsOpenForWrite
        End Get
    End Property
    ''' <summary>
    ''' Header version as text, for example "1001" for a newly created file; after Open on an
    ''' existing file it is whatever that file stored.
    ''' </summary>
    Public ReadOnly Property FileVersion() As String
        Get
            Return CStr(_FileVersion)
        End Get
    End Property

    ''' <summary>
    ''' The starting value 1001 is what FileHeaderWrite stores in a new file; FileHeaderRead
    ''' replaces it with the file's own value.
    ''' </summary>
    Private _FileVersion As Short = 1001
    ''' <summary>
    ''' Each record count is also the next free index in its pointer table, so it runs from 0 to
    ''' 256; each indexed write increments it before the header is rewritten.
    ''' </summary>
    Private _AppInfoRecordCount As Short = 0
    Private _CalInfoRecordCount As Short = 0
    Private _WeatherRecordCount As Short = 0
    Private _VehicleRecordCount As Short = 0
    Private _ForFutureUseRecCount As Short = 0
    Private _ForFutureUseRecCount1 As Short = 0
    Private _ForFutureUseRecCount2 As Short = 0
    Private _ForFutureUseRecCount3 As Short = 0
    Private _ForFutureUseRecCount4 As Short = 0
    Private _ForFutureUseRecCount5 As Short = 0
    Private _ForFutureUseRecCount6 As Short = 0
    Private _ForFutureUseRecCount7 As Short = 0
    Private _ForFutureUseRecCount8 As Short = 0
    Private _ForFutureUseRecCount9 As Short = 0
    Private _ForFutureUseRecCount10 As Short = 0
    ''' <summary>
    ''' Shared, so every AppLogFile instance sees one value; FileHeaderRead on any instance
    ''' overwrites it with that file's stored value.
    ''' </summary>
    Private Shared _LastWeatherRecWrite As Integer 'int representing date and time of last weather record written - just weather

    '******************
    '*  File Pointers 
    '*   Application Information
    Private _AppInfoPointers(255) As Integer
    '*   Calibration Information
    Private _CalRecordPointers(255) As Integer
    '*   Weather Information
    Private _WeatherRecordPointers(255) As Integer
    '*   Vehicle Information
    Private _VehicleRecordPointers(255) As Integer
    '*   Future Reserved Information
    Private _ForFutureUsePointers(255) As Integer
    Private _ForFutureUsePointers1(255) As Integer
    Private _ForFutureUsePointers2(255) As Integer
    Private _ForFutureUsePointers3(255) As Integer
    Private _ForFutureUsePointers4(255) As Integer
    Private _ForFutureUsePointers5(255) As Integer
    Private _ForFutureUsePointers6(255) As Integer
    Private _ForFutureUsePointers7(255) As Integer
    Private _ForFutureUsePointers8(255) As Integer
    Private _ForFutureUsePointers9(255) As Integer
    Private _ForFutureUsePointers10(255) As Integer

    ''' <summary>
    ''' Opens or creates the file at DestinationFolder plus FileName and ties it to a drawing layer
    ''' keyed by that full path. An existing file has its header loaded, so counts and pointer
    ''' tables continue where they stopped. A new file gets its header written at once, which
    ''' extends it to 16384 bytes so the offset where ReadFileToMap starts exists. Both folder and
    ''' name must be set first.
    ''' </summary>
    Public Sub Open(ByVal DestMapControl As MapDisplayControl)
        Dim Layer As GK_DrawingLayer
        ' The existence check decides whether the header is read from the file or written to it.
        If New System.IO.FileInfo(_DestFolder & _FileName).Exists = True Then
            FS = New System.IO.FileStream(_DestFolder & _FileName, IO.FileMode.OpenOrCreate)
            BW = New System.IO.BinaryWriter(FS)
            ' Reader and writer wrap the same stream and therefore share one position.
            BR = New System.IO.BinaryReader(FS)
            ' The header must be loaded before any append, because appends index the pointer
            ' tables by the stored counts; without it they would restart at index 0 and the next
            ' header write would replace the stored tables.
            FileHeaderRead()
            _IsOpenForWrite = True

            ' The layer key is the full path. If the map already holds this layer, its table and
            ' drawing are reused. The caller replays the file with ReadFileToMap, as the data trees
            ' do; reading it here as well drew every record twice.
            If DestMapControl.GetDrawingLayerList.Contains(_DestFolder & _FileName) = False Then
                DestMapControl.AddDrawingLayer(_DestFolder & _FileName)
                Layer = DestMapControl.GetAccessToDrawing(_DestFolder & _FileName)
                Layer.LayerSource = Structures.LayerSource.GKT_LOG
                ' WriteDTRecord adds rows through the layer's LayerDataTable, so the column names
                ' created here must match the names it assigns.
                LayerDT = Layer.LayerDataTable
                LayerDT.TableName = _FileName

                With LayerDT
                    ' Fifteen columns; WriteDTRecord fills each one by name, and an absent or
                    ' misspelled column would make its Item assignment throw.
                    .Columns.Add("Date", Type.GetType("System.String"))
                    .Columns.Add("Time", Type.GetType("System.String"))
                    .Columns.Add("AppInfo", Type.GetType("System.Int32"))
                    .Columns.Add("Weather", Type.GetType("System.Int32"))
                    .Columns.Add("Vehicle", Type.GetType("System.Int32"))
                    .Columns.Add("CalRecord", Type.GetType("System.Int32"))
                    .Columns.Add("Latitude", Type.GetType("System.Double"))
                    .Columns.Add("Longitude", Type.GetType("System.Double"))
                    .Columns.Add("Altitude", Type.GetType("System.Double"))
                    .Columns.Add("HDOP", Type.GetType("System.Single"))
                    .Columns.Add("VDOP", Type.GetType("System.Single"))
                    .Columns.Add("Speed", Type.GetType("System.Single"))
                    .Columns.Add("Heading", Type.GetType("System.Single"))
                    .Columns.Add("BoomsOn", Type.GetType("System.String"))
                    .Columns.Add("GKT_IDX", Type.GetType("System.Int32"))
                End With
            Else
                ' The layer already exists, so its table already has these columns; adding them
                ' again would throw a duplicate-name error.
                _IsOpenForWrite = True
                LayerDT = DestMapControl.GetAccessToLayerDataTable(_DestFolder & _FileName)
            End If

        Else
            ' For a missing file, OpenOrCreate creates it empty.
            FS = New System.IO.FileStream(_DestFolder & _FileName, IO.FileMode.OpenOrCreate)
            BW = New System.IO.BinaryWriter(FS)
            BR = New System.IO.BinaryReader(FS)
            _IsOpenForWrite = True

            ' Writes the zero counts and zero pointer tables, reserving the first 16384 bytes
            ' before any record is appended.
            FileHeaderWrite()
            DestMapControl.AddDrawingLayer(_DestFolder & _FileName)
            Layer = DestMapControl.GetAccessToDrawing(_DestFolder & _FileName)
            Layer.LayerSource = Structures.LayerSource.GKT_LOG
            LayerDT = Layer.LayerDataTable
            LayerDT.TableName = _FileName

            With LayerDT
                .Columns.Add("Date", Type.GetType("System.String"))
                .Columns.Add("Time", Type.GetType("System.String"))
                .Columns.Add("AppInfo", Type.GetType("System.Int32"))
                .Columns.Add("Weather", Type.GetType("System.Int32"))
                .Columns.Add("Vehicle", Type.GetType("System.Int32"))
                .Columns.Add("CalRecord", Type.GetType("System.Int32"))
                .Columns.Add("Latitude", Type.GetType("System.Double"))
                .Columns.Add("Longitude", Type.GetType("System.Double"))
                .Columns.Add("Altitude", Type.GetType("System.Double"))
                .Columns.Add("HDOP", Type.GetType("System.Single"))
                .Columns.Add("VDOP", Type.GetType("System.Single"))
                .Columns.Add("Speed", Type.GetType("System.Single"))
                .Columns.Add("Heading", Type.GetType("System.Single"))
                .Columns.Add("BoomsOn", Type.GetType("System.String"))
                .Columns.Add("GKT_IDX", Type.GetType("System.Int32"))
            End With
        End If
    End Sub

    ''' <summary>
    ''' Loads the header and all fourteen pointer tables, then restores the stream position so a
    ''' caller in the middle of a read or write is not moved. At offset 0 come the version, four
    ''' counts, the Int32 last-weather time and ten more Int16 counts, 34 bytes in all; at 2048 the
    ''' tables follow back to back, 14 × 256 × 4 = 14336 bytes, ending at 16384. The order must
    ''' match FileHeaderWrite field for field.
    ''' </summary>
    Private Sub FileHeaderRead()
        Dim I As Integer 'counters for loops

        'save where we started
        Dim PositionStart As Integer
        PositionStart = CInt(FS.Position)

        FS.Seek(0, IO.SeekOrigin.Begin) 'move to the beginning 

        'General File Description
        _FileVersion = BR.ReadInt16()
        _AppInfoRecordCount = BR.ReadInt16()
        _CalInfoRecordCount = BR.ReadInt16()
        _WeatherRecordCount = BR.ReadInt16()
        _VehicleRecordCount = BR.ReadInt16()
        ' Read as four bytes between the Int16 counts, so it occupies bytes 10 to 13.
        _LastWeatherRecWrite = BR.ReadInt32()
        _ForFutureUseRecCount1 = BR.ReadInt16()
        _ForFutureUseRecCount2 = BR.ReadInt16()
        _ForFutureUseRecCount3 = BR.ReadInt16()
        _ForFutureUseRecCount4 = BR.ReadInt16()
        _ForFutureUseRecCount5 = BR.ReadInt16()
        _ForFutureUseRecCount6 = BR.ReadInt16()
        _ForFutureUseRecCount7 = BR.ReadInt16()
        _ForFutureUseRecCount8 = BR.ReadInt16()
        _ForFutureUseRecCount9 = BR.ReadInt16()
        _ForFutureUseRecCount10 = BR.ReadInt16()

        'position file at beginning of file pointers
        FS.Seek(2048, IO.SeekOrigin.Begin)

        'Record File Pointers - AppInfo, Calibration, Weather, and Vehicle - 256 each
        For I = 0 To 255
            _AppInfoPointers(I) = BR.ReadInt32
        Next I
        For I = 0 To 255
            _CalRecordPointers(I) = BR.ReadInt32
        Next I
        For I = 0 To 255
            _WeatherRecordPointers(I) = BR.ReadInt32
        Next I
        For I = 0 To 255
            _VehicleRecordPointers(I) = BR.ReadInt32
        Next I

        ' Tables five to fourteen are loaded here and written back unchanged by FileHeaderWrite.
        For I = 0 To 255
            _ForFutureUsePointers1(I) = BR.ReadInt32
        Next I
        For I = 0 To 255
            _ForFutureUsePointers2(I) = BR.ReadInt32
        Next I
        For I = 0 To 255
            _ForFutureUsePointers3(I) = BR.ReadInt32
        Next I
        For I = 0 To 255
            _ForFutureUsePointers4(I) = BR.ReadInt32
        Next I
        For I = 0 To 255
            _ForFutureUsePointers5(I) = BR.ReadInt32
        Next I
        For I = 0 To 255
            _ForFutureUsePointers6(I) = BR.ReadInt32
        Next I
        For I = 0 To 255
            _ForFutureUsePointers7(I) = BR.ReadInt32
        Next I
        For I = 0 To 255
            _ForFutureUsePointers8(I) = BR.ReadInt32
        Next I
        For I = 0 To 255
            _ForFutureUsePointers9(I) = BR.ReadInt32
        Next I
        For I = 0 To 255
            _ForFutureUsePointers10(I) = BR.ReadInt32
        Next I

        FS.Position = PositionStart 'reset the position
    End Sub

    ''' <summary>
    ''' Rewrites the whole header in place from the fields and puts the position back where it was.
    ''' It runs after each indexed append so the new count and pointer reach the disk at once; each
    ''' call writes 34 + 14336 bytes.
    ''' </summary>
    Private Sub FileHeaderWrite()
        Dim I As Integer 'conter for loops

        'save where we started
        Dim PositionStart As Integer
        PositionStart = CInt(FS.Position)
        FS.Seek(0, IO.SeekOrigin.Begin) 'move to the beginning 
        'General File Description
        BW.Write(_FileVersion)
        BW.Write(_AppInfoRecordCount)
        BW.Write(_CalInfoRecordCount)
        BW.Write(_WeatherRecordCount)
        BW.Write(_VehicleRecordCount)
        ' Written as an Int32 to match the four-byte read in FileHeaderRead; changing its type
        ' would shift every later header field.
        BW.Write(_LastWeatherRecWrite)
        BW.Write(_ForFutureUseRecCount1)
        BW.Write(_ForFutureUseRecCount2)
        BW.Write(_ForFutureUseRecCount3)
        BW.Write(_ForFutureUseRecCount4)
        BW.Write(_ForFutureUseRecCount5)
        BW.Write(_ForFutureUseRecCount6)
        BW.Write(_ForFutureUseRecCount7)
        BW.Write(_ForFutureUseRecCount8)
        BW.Write(_ForFutureUseRecCount9)
        BW.Write(_ForFutureUseRecCount10)

        'position file at beginning of file pointers 
        BW.Seek(2048, IO.SeekOrigin.Begin)

        'Record File Pointers - AppInfo, Calibration, Weather, and Vehicle - 256 each
        For I = 0 To 255
            BW.Write(_AppInfoPointers(I))
        Next I
        For I = 0 To 255
            BW.Write(_CalRecordPointers(I))
        Next I
        For I = 0 To 255
            BW.Write(_WeatherRecordPointers(I))
        Next I
        For I = 0 To 255
            BW.Write(_VehicleRecordPointers(I))
        Next I

        For I = 0 To 255
            BW.Write(_ForFutureUsePointers1(I))
        Next I
        For I = 0 To 255
            BW.Write(_ForFutureUsePointers2(I))
        Next I
        For I = 0 To 255
            BW.Write(_ForFutureUsePointers3(I))
        Next I
        For I = 0 To 255
            BW.Write(_ForFutureUsePointers4(I))
        Next I
        For I = 0 To 255
            BW.Write(_ForFutureUsePointers5(I))
        Next I
        For I = 0 To 255
            BW.Write(_ForFutureUsePointers6(I))
        Next I
        For I = 0 To 255
            BW.Write(_ForFutureUsePointers7(I))
        Next I
        For I = 0 To 255
            BW.Write(_ForFutureUsePointers8(I))
        Next I
        For I = 0 To 255
            BW.Write(_ForFutureUsePointers9(I))
        Next I
        For I = 0 To 255
            BW.Write(_ForFutureUsePointers10(I))
        Next I

        FS.Position = PositionStart 'reset the position
    End Sub
    ''' <summary>
    ''' Flushes and closes the stream; the FS reference is kept, and the counts and pointers stay in
    ''' memory. Open must run again before any further read or write.
    ''' </summary>
    Public Sub Close()
        If Not FS Is Nothing Then
            FS.Flush()
            FS.Close()
            _IsOpenForWrite = False
        End If
    End Sub
#End Region

#Region "Application Info Record Manipulations - Write and read"
    ''' <summary>
    ''' Session description written by AppInfoRecordWrite: five strings, a start time and the
    ''' product list. Each string must be set before writing, since BinaryWriter.Write rejects a
    ''' Nothing string.
    ''' </summary>
    Public Class ALF_AppInfoRecord
        Private _Client As String
        Private _Division As String
        Private _Subdivision As String
        Private _OperatorName As String
        Private _OperatorLicNum As String
        ''' <summary>
        ''' Stored as seconds since 1 January 2000 through the shared helpers, so the DateTime is
        ''' kept to whole seconds only.
        ''' </summary>
        Private _AppStartTime As Integer
        Private _ProductCount As Short
        Private _Products As New List(Of ALF_Product)

        Public Property Client() As String
            Get
                Return _Client
            End Get
            Set(ByVal Value As String)
                _Client = Value
            End Set
        End Property
        Public Property Division() As String
            Get
                Return _Division
            End Get
            Set(ByVal Value As String)
                _Division = Value
            End Set
        End Property
        Public Property SubDivision() As String
            Get
                Return _Subdivision
            End Get
            Set(ByVal Value As String)
                _Subdivision = Value
            End Set
        End Property
        Public Property OperatorLicNum() As String
            Get
                Return _OperatorLicNum
            End Get
            Set(ByVal Value As String)
                _OperatorLicNum = Value
            End Set
        End Property
        Public Property OperatorName() As String
            Get
                Return _OperatorName
            End Get
            Set(ByVal Value As String)
                _OperatorName = Value
            End Set
        End Property
        Public Property AppStartTime() As DateTime
            Get
                Return AppLogFile.Int32ToDateTime(_AppStartTime)
            End Get
            Set(ByVal Value As DateTime)
                _AppStartTime = AppLogFile.DateTimeToInt32(Value)
            End Set
        End Property
        ''' <summary>
        ''' The setter replaces the list reference; AppInfoRecordWrite writes its Count as an Int32
        ''' and then each product.
        ''' </summary>
        Public Property Products() As List(Of ALF_Product)
            Get
                Return _Products
            End Get
            Set(ByVal Value As List(Of ALF_Product))
                _Products = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Product entry nested in an application-info record. Write and Read handle the same six
    ''' fields in the same order, starting with the Int16 object id 1002, so a product needs no
    ''' pointer of its own and is read in line after the product count.
    ''' </summary>
    Public Class ALF_Product
        Private _ObjectID As Short = 1002
        Private _Manufacturer As String
        Private _ProductName As String
        Private _ProductRate As Single
        Private _ProductUnit As Short
        Private _EPARegID As String

        Public Property Manufacturer() As String
            Get
                Return _Manufacturer
            End Get
            Set(ByVal Value As String)
                _Manufacturer = Value
            End Set
        End Property
        Public Property ProductName() As String
            Get
                Return _ProductName
            End Get
            Set(ByVal Value As String)
                _ProductName = Value
            End Set
        End Property
        Public Property ProductRate() As Single
            Get
                Return _ProductRate
            End Get
            Set(ByVal Value As Single)
                _ProductRate = Value
            End Set
        End Property
        Public Property ProductUnit() As Short
            Get
                Return _ProductUnit
            End Get
            Set(ByVal Value As Short)
                _ProductUnit = Value
            End Set
        End Property
        Public Property EPARegID() As String
            Get
                Return _EPARegID
            End Get
            Set(ByVal Value As String)
                _EPARegID = Value
            End Set
        End Property

        Public Sub Write(ByVal BinW As System.IO.BinaryWriter)
            BinW.Write(_ObjectID)
            BinW.Write(_Manufacturer)
            BinW.Write(_ProductName)
            BinW.Write(_ProductRate)
            BinW.Write(_ProductUnit)
            BinW.Write(_EPARegID)
        End Sub

        ''' <summary>
        ''' Reads the id back as well, so the reader must stand at the product's first byte, where
        ''' the previous product or the product count ended.
        ''' </summary>
        Public Sub Read(ByVal BinR As System.IO.BinaryReader)
            With BinR
                _ObjectID = .ReadInt16
                _Manufacturer = .ReadString
                _ProductName = .ReadString
                _ProductRate = .ReadSingle
                _ProductUnit = .ReadInt16
                _EPARegID = .ReadString
            End With
        End Sub
    End Class

    ''' <summary>
    ''' Appends an application-info record and indexes it. The saved pointer is the offset of the
    ''' Int16 type code; in an otherwise empty new file the first record gets 16384. Index and count
    ''' change before the body is written and the header is rewritten after, so a 257th record
    ''' throws IndexOutOfRangeException before any byte is appended.
    ''' </summary>
    Public Sub AppInfoRecordWrite(ByVal AIRecord As ALF_AppInfoRecord)
        'save this data in case of a weather update request event
        _CurrentAppInfoRecord = AIRecord

        ' BinaryWriter.Seek flushes pending output and moves the shared stream, so FS.Position
        ' below holds the end offset.
        BW.Seek(0, IO.SeekOrigin.End) 'move to the end of file
        _AppInfoPointers(_AppInfoRecordCount) = CInt(FS.Position) 'save pointer to file position
        _AppInfoRecordCount += CShort(1)

        With BW 'write the information
            .Write(CShort(ALF_RecordTypeEnum.AppInfoVers1))
            .Write(AIRecord.Client)
            .Write(AIRecord.Division)
            .Write(AIRecord.SubDivision)
            .Write(AIRecord.OperatorName)
            .Write(AIRecord.OperatorLicNum)
            .Write(DateTimeToInt32(AIRecord.AppStartTime))
            ' List.Count is an Integer, so the product count takes four bytes; AppInfoRecordRead
            ' reads it with ReadInt32.
            .Write(AIRecord.Products.Count)
            Dim Prod As ALF_Product
            For Each Prod In AIRecord.Products
                Prod.Write(BW)
            Next Prod
        End With
        FileHeaderWrite()
    End Sub
    ''' <summary>
    ''' Reads the body of an application-info record from just past its type code, where
    ''' GetAppInfoRecords and ReadFileToMap leave the stream, and ends after the last product, ready
    ''' for the next record. Unlike the weather and vehicle readers it leaves the current-record
    ''' fields unchanged.
    ''' </summary>
    Public Function AppInfoRecordRead() As ALF_AppInfoRecord
        Dim AI As New ALF_AppInfoRecord 'declare variables
        Dim I As Integer

        With BR 'read the information
            AI.Client = .ReadString
            AI.Division = .ReadString
            AI.SubDivision = .ReadString
            AI.OperatorName = .ReadString
            AI.OperatorLicNum = .ReadString
            AI.AppStartTime = Int32ToDateTime(.ReadInt32)
            ' ReadInt32 in the loop header runs once, because For evaluates its bounds a single
            ' time; a count of 0 gives the range 0 To -1, and no product is read.
            For I = 0 To .ReadInt32 - 1 'read the products
                Dim P As New ALF_Product
                P.Read(BR)
                AI.Products.Add(P)
            Next I
        End With

        Return AI
    End Function
#End Region

#Region "Application Log Record Manipulations - Write"
    ''' <summary>
    ''' One position fix, appended without an index entry. On disk it takes 45 bytes: the Int16 type
    ''' code, three Int32 coordinates, two Int16, the Int32 time, a status byte, two Int16 precision
    ''' values, the UInt16 point of view, the Int32 boom mask and six UInt16 flow values
    ''' (2+12+4+4+1+4+2+4+12). The public properties convert the scaled integers to and from real
    ''' units.
    ''' </summary>
    Public Class ALF_AppLogRecord
        Private _ObjectID As Short = ALF_RecordTypeEnum.AppRecordVers1
        Private _Longitude As Integer
        Private _Latitude As Integer
        Private _Altitude As Integer
        Private _Speed As Short
        Private _Heading As Short
        Private _Time As Date
        Private _DateInt As Integer
        Private _GPSStatusInt As Byte
        Private _HDOP As Short
        Private _VDOP As Short

        Private _BoomStatusInt As Integer
        Private _BoomStatus(29) As Boolean
        Private _FlowMeterValues(5) As UShort
        Private _POVInt As UShort

        ''' <summary>
        ''' Kept in tenths as a Short: setting 12.34 stores CShort(123.4) = 123, which reads back as
        ''' 12.3. Values beyond about ±3276.7 make CShort throw OverflowException. Heading, HDOP and
        ''' VDOP use the same scheme.
        ''' </summary>
        Public Property Speed() As Single
            Get
                Return CSng(_Speed / 10)
            End Get
            Set(ByVal Value As Single)
                _Speed = CShort(Value * 10)
            End Set
        End Property

        Public Property Heading() As Single
            Get
                Return CSng(_Heading / 10)
            End Get
            Set(ByVal Value As Single)
                _Heading = CShort(Value * 10)
            End Set
        End Property
        Public Property HDOP() As Single
            Get
                Return CSng(_HDOP / 10)
            End Get
            Set(ByVal Value As Single)
                _HDOP = CShort(Value * 10)
            End Set
        End Property

        Public Property VDOP() As Single
            Get
                Return CSng(_VDOP / 10)
            End Get
            Set(ByVal Value As Single)
                _VDOP = CShort(Value * 10)
            End Set
        End Property

        'returns decimal pos long
        Public Property Longitude() As Double
            Get
                ' Fixed point in ten-millionths of a degree: 451234567 reads back as 45.1234567.
                Return _Longitude / LatLonMult
            End Get
            Set(ByVal Value As Double)
                _Longitude = CInt(Value * LatLonMult)
            End Set
        End Property
        Public Property Latitude() As Double
            Get
                Return _Latitude / LatLonMult
            End Get
            Set(ByVal Value As Double)
                _Latitude = CInt(Value * LatLonMult)
            End Set
        End Property
        ''' <summary>
        ''' Kept in thousandths: 123.4567 becomes CInt(123456.7) = 123457 and reads back as 123.457.
        ''' </summary>
        Public Property Altitude() As Double
            Get
                Return _Altitude / 1000
            End Get
            Set(ByVal Value As Double)
                _Altitude = CInt(Value * 1000)
            End Set
        End Property
        ''' <summary>
        ''' Seconds since midnight, 1 January 2000, as an Int32: a time one day and one minute after
        ''' that base stores 86460. Int32 seconds reach about 68 years either side of the base, and
        ''' CInt throws beyond that.
        ''' </summary>
        Public Property RecDateTime() As DateTime
            Get
                Return New DateTime(2000, 1, 1, 0, 0, 0, 0).Add(New TimeSpan(0, 0, _DateInt))
            End Get
            Set(ByVal Value As DateTime)
                'Time value in seconds since "1 / 1 / 2000 00:00:00" stored as an integer value.
                Dim StartTime As TimeSpan = Value.Subtract(Convert.ToDateTime("1-1-2000"))
                _DateInt = CInt(StartTime.TotalSeconds)
            End Set
        End Property

        Public Property [BoomStatus]() As Boolean()
            Get
                Dim MaskCounter As Integer
                Dim BoomMask As Single = 5.368709E+08F
                Dim TempBoomStatus(29) As Boolean

                For MaskCounter = 29 To 0 Step -1
                    If _BoomStatusInt >= BoomMask Then
                        TempBoomStatus(MaskCounter) = True
                        _BoomStatusInt = CInt(_BoomStatusInt - BoomMask)
                    Else
                        TempBoomStatus(MaskCounter) = False
                    End If
                    BoomMask /= 2
                Next MaskCounter

                Return TempBoomStatus
            End Get
            Set(ByVal Value As Boolean())
                Dim I As Integer
                Dim MaskVal As Integer = 1
                _BoomStatus = Value
                _BoomStatusInt = 0
                For I = 0 To 29
                    If _BoomStatus(I) Then _BoomStatusInt += MaskVal
                    MaskVal *= 2
                Next I
            End Set
        End Property

        ''' <summary>
        ''' Default indexed property over six flow readings, indexes 0 to 5; they are stored as
        ''' UShort, so CUShort throws on values below 0 or above 65535.
        ''' </summary>
        Default Public Property FlowMeterValues(ByVal Index As Integer) As Integer
            Get
                Return _FlowMeterValues(Index)
            End Get
            Set(ByVal Value As Integer)
                _FlowMeterValues(Index) = CUShort(Value)
            End Set
        End Property
        Public Property PointOfView() As Integer
            Get
                Return _POVInt
            End Get
            Set(ByVal Value As Integer)
                ' Same UShort range rule as the flow values.
                _POVInt = CUShort(Value)
            End Set
        End Property

        ''' <summary>
        ''' The field order here defines the 45-byte layout; Read must consume the same fields in
        ''' the same order, minus the type code, which the caller reads to pick the record kind.
        ''' </summary>
        Friend Sub Write(ByVal BinWrite As System.IO.BinaryWriter)
            Dim I As Integer
            With BinWrite
                .Write(_ObjectID)
                .Write(_Longitude)
                .Write(_Latitude)
                .Write(_Altitude)
                .Write(_Speed)
                .Write(_Heading)
                .Write(_DateInt)
                .Write(_GPSStatusInt)
                .Write(_HDOP)
                .Write(_VDOP)
                .Write(_POVInt)
                .Write(_BoomStatusInt)
                For I = 0 To 5
                    .Write(_FlowMeterValues(I))
                Next I
            End With
        End Sub

        Friend Sub Read(ByVal BinRead As System.IO.BinaryReader)
            Dim I As Integer
            With BinRead
                _Longitude = .ReadInt32
                _Latitude = .ReadInt32
                _Altitude = .ReadInt32
                _Speed = .ReadInt16
                _Heading = .ReadInt16
                _DateInt = .ReadInt32
                ' One byte, matching the Byte written for _GPSStatusInt.
                _GPSStatusInt = .ReadByte
                _HDOP = .ReadInt16
                _VDOP = .ReadInt16
                _POVInt = .ReadUInt16
                _BoomStatusInt = .ReadInt32
                For I = 0 To 5
                    _FlowMeterValues(I) = .ReadUInt16
                Next I
            End With
        End Sub
    End Class
    ''' <summary>
    ''' Captures the first position passed to AppLogRecordWrite and stays unchanged after that.
    ''' </summary>
    Private _PrevPosition As MapDisplayControl.PositionObject

    ''' <summary>
    ''' Appends a log record at the end of the file without touching the header or any pointer
    ''' table, so such records are found only by the sequential scan in ReadFileToMap. Write runs
    ''' before AddLogRecordToMap reads BoomStatus; that getter subtracts from the stored mask, so
    ''' reading it first would change the mask written. Passing Nothing for DestMap writes to disk
    ''' only.
    ''' </summary>
    Public Sub AppLogRecordWrite(ByVal ALRecord As ALF_AppLogRecord, ByVal CurrPos As MapDisplayControl.PositionObject, ByVal DestMap As MapDisplayControl)
        BW.Seek(0, IO.SeekOrigin.End) 'move to the end of file
        ALRecord.Write(BW)

        If _PrevPosition Is Nothing Then _PrevPosition = CurrPos

        If DestMap IsNot Nothing Then AddLogRecordToMap(DestMap, ALRecord, CurrPos, False)
    End Sub
#End Region

#Region "Weather Info Manipulations - Write and Read"
    ''' <summary>
    ''' Weather observation holding a time, temperature, wind and sky text; the time uses the same
    ''' seconds-since-2000 Int32 as log records. Write emits the type code first and Read starts
    ''' after it, as in the other record classes.
    ''' </summary>
    Public Class ALF_Weather
        Private _ObjectID As Short = ALF_RecordTypeEnum.WeatherRecordObject
        Private _TimeOfRecord As Integer
        Private _Temperature As Short
        Private _WindDirection As String
        Private _WindSpeed As Short
        Private _SkyCondition As String

        Friend Sub Write(ByVal BinWrite As System.IO.BinaryWriter)
            With BinWrite
                .Write(_ObjectID)
                .Write(_TimeOfRecord)
                .Write(_Temperature)
                .Write(_WindDirection)
                .Write(_WindSpeed)
                .Write(_SkyCondition)
            End With
        End Sub

        Friend Sub Read(ByVal BinRead As System.IO.BinaryReader)
            With BinRead
                _TimeOfRecord = .ReadInt32
                _Temperature = .ReadInt16
                _WindDirection = .ReadString
                _WindSpeed = .ReadInt16
                _SkyCondition = .ReadString
            End With
        End Sub
        ''' <summary>
        ''' The conversion mirrors RecDateTime on log records; TimeAsInteger exposes the raw stored
        ''' seconds.
        ''' </summary>
        Public Property DateAndTimeOfRecord() As DateTime
            Get
                Return New DateTime(2000, 1, 1, 0, 0, 0, 0).Add(New TimeSpan(0, 0, _TimeOfRecord))
            End Get
            Set(ByVal Value As DateTime)
                'Time value in seconds since "1 / 1 / 2000 00:00:00" stored as an integer value.
                Dim StartTime As TimeSpan = Value.Subtract(Convert.ToDateTime("1-1-2000"))
                _TimeOfRecord = CInt(StartTime.TotalSeconds)
            End Set
        End Property

        Public ReadOnly Property TimeAsInteger() As Integer
            Get
                Return _TimeOfRecord
            End Get

        End Property
        Public Property Temperature() As Short
            Get
                Return _Temperature
            End Get
            Set(ByVal Value As Short)
                _Temperature = Value
            End Set
        End Property
        Public Property WindDirection() As String
            Get
                Return _WindDirection
            End Get
            Set(ByVal Value As String)
                _WindDirection = Value
            End Set
        End Property
        Public Property WindSpeed() As Short
            Get
                Return _WindSpeed
            End Get
            Set(ByVal Value As Short)
                _WindSpeed = Value
            End Set
        End Property
        Public Property SkyCondition() As String
            Get
                Return _SkyCondition
            End Get
            Set(ByVal Value As String)
                _SkyCondition = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Appends a weather record, stores its offset in the weather table at the current count, then
    ''' rewrites the header so that both the count and _LastWeatherRecWrite reach the disk. The same
    ''' 256-record limit applies. The record also becomes the current weather record.
    ''' </summary>
    Public Sub WeatherRecordWrite(ByVal WeatherRec As ALF_Weather)
        BW.Seek(0, IO.SeekOrigin.End) 'move to the end of file
        _WeatherRecordPointers(_WeatherRecordCount) = CInt(FS.Position) 'save pointer to file position
        _WeatherRecordCount += CShort(1)

        WeatherRec.Write(BW)

        ' For an in-range time this equals WeatherRec.TimeAsInteger, because both count whole
        ' seconds from the same base.
        _LastWeatherRecWrite = DateTimeToInt32(WeatherRec.DateAndTimeOfRecord)
        _CurrentWeatherRecord = WeatherRec

        FileHeaderWrite()
    End Sub

    ''' <summary>
    ''' Reads a weather body from just past its type code and makes it the current weather record.
    ''' </summary>
    Public Function WeatherRecordRead() As ALF_Weather

        Dim W As New ALF_Weather
        W.Read(BR)
        _CurrentWeatherRecord = W
        Return W

    End Function
#End Region

#Region "Vehicle Info Manipulations - Write and Read"
    ''' <summary>
    ''' Vehicle setup that controls how log records are drawn: the boom count, five flow meter slope
    ''' and offset pairs, and each boom's start and end. AddLogRecordToMap divides each start and
    ''' end by 12 and uses its sign to choose the side.
    ''' </summary>
    Public Class ALF_Vehicle
        Private _ObjectID As Short = ALF_RecordTypeEnum.VehicleObjectVersion1
        Private _VehicleName As String
        Private _VehicleBoomCount As Short
        Private _FlowMeterSlope(4) As Single '@ 100 //x 0.2 x1-x0/y1-y0
        Private _FlowmeterOffset(4) As Single ' 20
        Private _BoomSectionsStarts() As Integer
        Private _BoomSectionsEnds() As Integer

        Public Property VehicleName() As String
            Get
                Return _VehicleName
            End Get
            Set(ByVal Value As String)
                _VehicleName = Value
            End Set
        End Property

        ''' <summary>
        ''' Setting the count re-creates both section arrays with ReDim and no Preserve, so earlier
        ''' section values are lost; set it before the starts and ends. The arrays get Value + 1
        ''' slots, with upper bound Value, while Read sizes them to exactly the count.
        ''' </summary>
        Public Property VehicleBoomCount() As Short
            Get
                Return _VehicleBoomCount
            End Get
            Set(ByVal Value As Short)
                ReDim _BoomSectionsStarts(Value)
                ReDim _BoomSectionsEnds(Value)
                _VehicleBoomCount = Value
            End Set
        End Property

        ''' <summary>
        ''' Default indexed property over five slopes, indexes 0 to 4; the offsets use the same
        ''' range.
        ''' </summary>
        Default Public Property FlowMeterSlope(ByVal Index As Integer) As Single
            Get
                Return _FlowMeterSlope(Index)
            End Get
            Set(ByVal Value As Single)
                _FlowMeterSlope(Index) = Value
            End Set
        End Property
        Public Property FlowMeterOffset(ByVal Index As Integer) As Single
            Get
                Return _FlowmeterOffset(Index)
            End Get
            Set(ByVal Value As Single)
                _FlowmeterOffset(Index) = Value
            End Set
        End Property

        ''' <summary>
        ''' Only indexes 0 to VehicleBoomCount - 1 are written by Write; the sign of each value
        ''' picks the side of the vehicle in AddLogRecordToMap.
        ''' </summary>
        Public Property BoomSectionStarts(ByVal Index As Integer) As Integer
            Get
                Return _BoomSectionsStarts(Index)
            End Get
            Set(ByVal Value As Integer)
                _BoomSectionsStarts(Index) = Value
            End Set

        End Property
        Public Property BoomSectionEnds(ByVal Index As Integer) As Integer
            Get
                Return _BoomSectionsEnds(Index)

            End Get
            Set(ByVal Value As Integer)
                _BoomSectionsEnds(Index) = Value
            End Set
        End Property

        ''' <summary>
        ''' Layout after the type code: the length-prefixed name, the Int16 boom count, five
        ''' interleaved slope and offset Singles, then one start and end Int32 pair per boom; with 3
        ''' booms the part after the name is 2 + 40 + 24 bytes.
        ''' </summary>
        Public Sub Write(ByVal BinW As System.IO.BinaryWriter)
            With BinW
                Dim I As Integer
                .Write(_ObjectID)
                .Write(_VehicleName)
                .Write(_VehicleBoomCount)
                For I = 0 To 4
                    .Write(_FlowMeterSlope(I))
                    .Write(_FlowmeterOffset(I))
                Next I
                For I = 0 To _VehicleBoomCount - 1
                    .Write(_BoomSectionsStarts(I))
                    .Write(_BoomSectionsEnds(I))
                Next I

            End With
        End Sub


        Public Sub Read(ByVal BinR As System.IO.BinaryReader)
            Dim I As Integer
            With BinR
                _VehicleName = .ReadString
                _VehicleBoomCount = .ReadInt16
                For I = 0 To 4
                    _FlowMeterSlope(I) = .ReadSingle
                    _FlowmeterOffset(I) = .ReadSingle
                Next I
                ' A count of 0 gives an upper bound of -1, which makes empty arrays, and the loop
                ' below then reads nothing.
                ReDim _BoomSectionsStarts(_VehicleBoomCount - 1)
                ReDim _BoomSectionsEnds(_VehicleBoomCount - 1)
                For I = 0 To _VehicleBoomCount - 1
                    _BoomSectionsStarts(I) = .ReadInt32
                    _BoomSectionsEnds(I) = .ReadInt32
                Next I
            End With

        End Sub
    End Class

    ''' <summary>
    ''' Appends and indexes a vehicle record as the other indexed writers do, then makes it the
    ''' current vehicle, which AddLogRecordToMap needs before it draws anything.
    ''' </summary>
    Public Sub VehicleRecordWrite(ByVal VehRecord As ALF_Vehicle)
        BW.Seek(0, IO.SeekOrigin.End) 'move to the end of file
        _VehicleRecordPointers(_VehicleRecordCount) = CInt(FS.Position) 'save pointer to file position
        _VehicleRecordCount += CShort(1)

        BW.Seek(0, IO.SeekOrigin.End)
        VehRecord.Write(BW)

        FileHeaderWrite()
        _CurrentVehicleRecord = VehRecord
    End Sub
    ''' <summary>
    ''' Reads a vehicle body from just past its type code and makes it current, so later log records
    ''' are drawn with its booms.
    ''' </summary>
    Public Function VehicleRecordRead() As ALF_Vehicle
        Dim Vehic As New ALF_Vehicle
        Vehic.Read(BR)
        _CurrentVehicleRecord = Vehic
        Return Vehic
    End Function
#End Region

    ''' <summary>
    ''' Re-reads the header, then visits each indexed record in index order by seeking to its
    ''' pointer and skipping the two-byte type code. The stream is left after the last record read
    ''' rather than restored; the write methods seek to the end themselves. A count of 0 returns an
    ''' empty list.
    ''' </summary>
    Public Function GetAppInfoRecords() As List(Of ALF_AppInfoRecord)
        Dim ReturnList As New List(Of ALF_AppInfoRecord)
        Dim I As Integer
        Dim TempRecLog As ALF_AppInfoRecord

        FileHeaderRead()
        For I = 0 To _AppInfoRecordCount - 1 'read the app information records
            FS.Seek(_AppInfoPointers(I), IO.SeekOrigin.Begin)
            BR.ReadInt16() 'skip the record type
            TempRecLog = AppInfoRecordRead()
            ReturnList.Add(TempRecLog)
        Next I

        Return ReturnList
    End Function
    ''' <summary>
    ''' Same pattern for weather records; because WeatherRecordRead sets the current weather record,
    ''' the last record listed stays current afterwards.
    ''' </summary>
    Public Function GetWeatherRecords() As List(Of ALF_Weather)
        Dim ReturnList As New List(Of ALF_Weather)

        Dim I As Integer
        Dim TempRecLog As ALF_Weather

        FileHeaderRead()
        For I = 0 To _WeatherRecordCount - 1 'read the weather records
            FS.Seek(_WeatherRecordPointers(I), IO.SeekOrigin.Begin)
            BR.ReadInt16() 'skip the record type
            TempRecLog = WeatherRecordRead()
            ReturnList.Add(TempRecLog)
        Next I

        Return ReturnList
    End Function

    ''' <summary>
    ''' Same pattern for vehicles; the last vehicle listed becomes the current vehicle that
    ''' AddLogRecordToMap draws with.
    ''' </summary>
    Public Function GetVehicleRecords() As List(Of ALF_Vehicle)
        Dim ReturnList As New List(Of ALF_Vehicle)

        Dim I As Integer
        Dim TempRecLog As ALF_Vehicle

        FileHeaderRead()
        For I = 0 To _VehicleRecordCount - 1 'read the vehicle records
            FS.Seek(_VehicleRecordPointers(I), IO.SeekOrigin.Begin)
            BR.ReadInt16() 'skip the record type
            TempRecLog = VehicleRecordRead()
            ReturnList.Add(TempRecLog)
        Next I

        Return ReturnList
    End Function
#Region "Weather Update Notifications"
    Public Shared Event WeatherUpdateRequired()
    ''' <summary>
    ''' Latest record of each kind, set by the writers, the single-record readers and ReadFileToMap;
    ''' the vehicle gates all drawing in AddLogRecordToMap and supplies the boom count to
    ''' WriteDTRecord.
    ''' </summary>
    Private _CurrentAppInfoRecord As ALF_AppInfoRecord
    Private _CurrentVehicleRecord As ALF_Vehicle
    Private _CurrentWeatherRecord As ALF_Weather
#End Region

#Region "Read check file"
    ''' <summary>
    ''' Replays each record after the header in file order and draws the log records on the layer
    ''' that Open set up. Other record kinds only update the current-record fields, so each log
    ''' record is drawn with whichever vehicle came before it in the file. At the end the layer's
    ''' dirty flag is cleared, the view is scaled to the extents and the map is redrawn.
    ''' </summary>
    Public Sub ReadFileToMap(ByVal DestMap As MapDisplayControl)
        Dim TempPos As MapDisplayControl.PositionObject
        Dim UTMZone As Integer = DestMap.UTMZone
        Dim TempLogRec As ALF_AppLogRecord
        Dim VehicCounter As Integer = 0
        Dim AICounter As Integer = 0
        Dim WeaterCounter As Integer = 0
        Dim TempRecType As ALF_RecordTypeEnum

        FileHeaderRead()
        ' First record offset: 2048 + 14 tables × 256 × 4 bytes = 16384.
        FS.Position = 16384

        ' A log record is 45 bytes including its 2-byte type code. The loop runs while 45 or more
        ' bytes remain from the current position, so the last record is read too.
        Do While FS.Position + 45 <= FS.Length
            ' Each record begins with its Int16 type code, which selects the reader; each reader
            ' consumes exactly its own body so the next type code lines up.
            TempRecType = CType(BR.ReadInt16, ALF_RecordTypeEnum)
            Select Case TempRecType
                Case ALF_RecordTypeEnum.AppInfoVers1

                    Dim TempAIRec As ALF_AppInfoRecord = AppInfoRecordRead()
                    _CurrentAppInfoRecord = TempAIRec
                    AICounter += 1

                Case ALF_RecordTypeEnum.VehicleObjectVersion1

                    Dim NVehicle As New ALF_Vehicle
                    NVehicle.Read(BR)
                    _CurrentVehicleRecord = NVehicle
                    VehicCounter += 1

                Case ALF_RecordTypeEnum.WeatherRecordObject

                    Dim NWeather As New ALF_Weather
                    NWeather.Read(BR)
                    _CurrentWeatherRecord = NWeather
                    WeaterCounter += 1

                Case ALF_RecordTypeEnum.AppRecordVers1


                    TempPos = New MapDisplayControl.PositionObject
                    TempLogRec = New ALF_AppLogRecord
                    TempLogRec.Read(BR)
                    ' Latitude becomes the northing and longitude the easting, still in degrees,
                    ' until ConvertGeotoUTM replaces both through its ByRef arguments with UTM
                    ' metres for the map's zone.
                    TempPos.GPSNorthing = TempLogRec.Latitude
                    TempPos.GPSEasting = TempLogRec.Longitude

                    ConvertGeotoUTM(TempPos.GPSEasting, TempPos.GPSNorthing, UTMZone)

                    ' FromFile True keeps the replay from registering cursor-move items.
                    AddLogRecordToMap(DestMap, TempLogRec, TempPos, True)

            End Select


        Loop
        DestMap.GetAccessToDrawing(_DestFolder & _FileName).IsDirty = False
        DestMap.ScaleToExtents()
        DestMap.DrawMap()

    End Sub

#End Region

    ''' <summary>
    ''' Previous fix kept by AddLogRecordToMap to join consecutive points; the date starts at
    ''' DateTime's minimum, so the first record's gap is far above 5 seconds and draws no segment.
    ''' </summary>
    Private _PrevLogRecDateTime As Date
    Private PrevNorthing As Double
    Private PrevEasting As Double

    Private LayerDT As DataTable
    ''' <summary>
    ''' Adds one attribute row for a drawn item. The AppInfo, Weather, Vehicle and CalRecord columns
    ''' hold the header counts at the time of the call; ReadFileToMap reads the header before its
    ''' scan, so during a replay they hold the file's totals. GKT_IDX is the row count plus one,
    ''' numbering rows 1, 2, 3 in the order they are added. Needs a current vehicle and a BoomStats
    ''' array at least as long as its boom count.
    ''' </summary>
    Private Sub WriteDTRecord(ByVal LogRec As ALF_AppLogRecord, ByVal DestLayer As GK_DrawingLayer, ByVal BoomStats() As Boolean)
        Dim NR As DataRow
        Dim I As Integer
        Dim BoomString As String = ""
        NR = DestLayer.LayerDataTable.NewRow
        Dim ID As Integer = DestLayer.LayerDataTable.Rows.Count + 1

        ' ToShortDateString and ToShortTimeString format with the current culture, so the stored
        ' text depends on the machine's settings.
        NR.Item("Date") = LogRec.RecDateTime.ToShortDateString
        NR.Item("Time") = LogRec.RecDateTime.ToShortTimeString
        NR.Item("AppInfo") = _AppInfoRecordCount
        NR.Item("Weather") = _WeatherRecordCount
        NR.Item("Vehicle") = _VehicleRecordCount
        NR.Item("CalRecord") = _CalInfoRecordCount
        NR.Item("Latitude") = LogRec.Latitude
        NR.Item("Longitude") = LogRec.Longitude
        NR.Item("Altitude") = LogRec.Altitude
        NR.Item("HDOP") = LogRec.HDOP
        NR.Item("VDOP") = LogRec.VDOP
        NR.Item("Speed") = LogRec.Speed
        NR.Item("Heading") = LogRec.Heading
        NR.Item("GKT_IDX") = ID
        ' One character per boom: with three booms and states True, False, True the string is
        ' "101".
        For I = 0 To _CurrentVehicleRecord.VehicleBoomCount - 1
            If BoomStats(I) = True Then
                BoomString &= CStr(1)
            Else
                BoomString &= CStr(0)
            End If
        Next I
        NR.Item("BoomsOn") = BoomString
        DestLayer.LayerDataTable.Rows.Add(NR)

    End Sub
    ''' <summary>
    ''' Draws one log record and adds its rows, and only when a vehicle record is current; otherwise
    ''' the call does nothing. It first joins the previous fix to this one with a lime-green track
    ''' line when they are more than 0 and less than 5 seconds apart, then draws a red line across
    ''' each boom that is on. CurrPos must already be in map coordinates, which ReadFileToMap
    ''' provides through ConvertGeotoUTM.
    ''' </summary>
    Public Sub AddLogRecordToMap(ByVal DestMap As MapDisplayControl, ByVal LogRec As ALF_AppLogRecord, ByVal CurrPos As MapDisplayControl.PositionObject, ByVal FromFile As Boolean)
        Dim UTMZone As Integer = DestMap.UTMZone
        ' Read once and reused below, since the getter consumes the stored mask.
        Dim BoomStatus() As Boolean = LogRec.BoomStatus
        Dim PolyID As Integer 'represent Boom and actual polygon
        If Not _CurrentVehicleRecord Is Nothing Then
            Dim PolyList As New List(Of Integer)

            Dim CurrEast, CurrNorth As Double


            CurrEast = CurrPos.GPSEasting
            CurrNorth = CurrPos.GPSNorthing

            'calculate the time difference from the previous to current recorded

            'Add the track segement of the vehicles boom start and stop from previous
            'to current


            Dim TempTimeSpan As New TimeSpan
            TempTimeSpan = LogRec.RecDateTime - _PrevLogRecDateTime
            Dim TimeDiffInSec As Double = TempTimeSpan.TotalSeconds
            ' Worked case: a previous fix at t and this one at t + 2 seconds gives 2 and a
            ' segment; at t + 5 it gives 5 and no segment, and the point only becomes the new
            ' start. Equal or earlier times also take the Else branch.
            If TimeDiffInSec > 0 And TimeDiffInSec < 5 Then

                Dim LineCoords(1) As Structures.PointZ
                LineCoords(0).X = PrevEasting
                LineCoords(0).Y = PrevNorthing
                LineCoords(1).X = CurrPos.GPSEasting
                LineCoords(1).Y = CurrPos.GPSNorthing

                PolyID = DestMap.AddPolyLine(_DestFolder & _FileName, LineCoords, Color.LimeGreen, Color.LimeGreen, 4)

                WriteDTRecord(LogRec, DestMap.GetAccessToDrawing(_DestFolder & _FileName), BoomStatus)

                PolyList.Add(PolyID)

                ' Both branches advance the previous fix, so a gap breaks the track only at that
                ' one point.
                _PrevLogRecDateTime = LogRec.RecDateTime
                PrevNorthing = CurrPos.GPSNorthing
                PrevEasting = CurrPos.GPSEasting
            Else
                PrevEasting = CurrPos.GPSEasting
                PrevNorthing = CurrPos.GPSNorthing
                _PrevLogRecDateTime = LogRec.RecDateTime
            End If

            Dim I, Stemp, Etemp As Integer
            Dim BSTemp, BETemp As Integer
            ' BoomStatus always has 30 elements, so the vehicle's boom count must not exceed 30.
            For I = 0 To _CurrentVehicleRecord.VehicleBoomCount - 1
                If BoomStatus(I) = True Then
                    Stemp = _CurrentVehicleRecord.BoomSectionStarts(I)
                    Etemp = _CurrentVehicleRecord.BoomSectionEnds(I)

                    ' The sign chooses the side: a negative offset is measured at 270 degrees,
                    ' zero or positive at 90, and each angle is passed with the heading to
                    ' CalcOffsetPosUTM.
                    If Stemp < 0 Then
                        BSTemp = 270
                    Else
                        BSTemp = 90
                    End If

                    If Etemp < 0 Then
                        BETemp = 270
                    Else
                        BETemp = 90
                    End If

                    Dim NSPoint, NEPoint, SEPoint, SSPoint As Double


                    ' Offsets are divided by 12 before use, so a start of -144 becomes 12 at 270
                    ' degrees. The first output is used as the northing (Y) and the second as the
                    ' easting (X) of each boom end.
                    CalcOffsetPosUTM(CurrNorth, CurrEast, Math.Abs(Stemp / 12), BSTemp, LogRec.Heading, NSPoint, SSPoint)
                    CalcOffsetPosUTM(CurrNorth, CurrEast, Math.Abs(Etemp / 12), BETemp, LogRec.Heading, NEPoint, SEPoint)

                    Dim TempBoomLine(1) As Structures.PointZ
                    TempBoomLine(0).X = SSPoint
                    TempBoomLine(0).Y = NSPoint
                    TempBoomLine(1).X = SEPoint
                    TempBoomLine(1).Y = NEPoint

                    PolyList.Add(PolyID)

                    PolyID = DestMap.AddPolyLine(_DestFolder & _FileName, TempBoomLine, Color.Red, Color.Red, 3)

                    ' Each boom that is on adds its own row, so a record with a track segment and
                    ' two booms on adds three rows.
                    WriteDTRecord(LogRec, DestMap.GetAccessToDrawing(_DestFolder & _FileName), BoomStatus)
                End If
            Next I
            ' Live records pass the collected polyline ids to the map for cursor-move drawing;
            ' replayed ones skip this.
            If FromFile = False Then DestMap.ItemsToDrawOnCursorMove(_DestFolder & _FileName, PolyList)
        End If
    End Sub
    ''' <summary>
    ''' Converts a DateTime to whole seconds since the 2000 base, rounding with CInt. When the span
    ''' overflows Int32, about 68 years either way, the Catch falls through to the end of the
    ''' Function and the result is 0.
    ''' </summary>
    Private Shared Function DateTimeToInt32(ByVal DateIn As DateTime) As Integer
        Dim StartTime As TimeSpan
        'Time value in seconds since "1 / 1 / 2000 00:00:00" stored as an integer value.
        StartTime = DateIn.Subtract(Convert.ToDateTime("1-1-2000"))
        Try
            Return CInt(StartTime.TotalSeconds)
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Inverse conversion: 86400 gives one day after the base, and negative input gives times
    ''' before it.
    ''' </summary>
    Private Shared Function Int32ToDateTime(ByVal Int32DateIn As Integer) As DateTime
        Dim StartTime As New DateTime(2000, 1, 1)
        Dim Timeval As New TimeSpan(0, 0, Int32DateIn)
        Return StartTime.Add(Timeval)
    End Function
    ''' <summary>
    ''' Forward Transverse Mercator projection on the WGS84 ellipsoid: takes longitude X and
    ''' latitude Y in degrees and returns, through the same ByRef arguments, UTM easting and
    ''' northing in metres for the given zone, rounded to three decimals. The zone comes from the
    ''' caller and is not derived from the longitude.
    ''' </summary>
    Private Sub ConvertGeotoUTM(ByRef X As Double, ByRef Y As Double, ByVal UTMZone As Integer)
        ' returns the UTM Coordinates of geographic latitude and longitude values
        Const RADIUS_E As Integer = 6378137
        Const FALSE_X As Integer = &H7A120 '500000
        ' UTM scale factor at the central meridian; ES is the squared eccentricity.
        Const K0 As Double = 9.996E-01
        Const ES As Double = 6.69437999013E-03
        Dim LatRad, LonRad As Double
        Dim C0, C2, C4, C6, C8, C10 As Double
        Dim M0 As Double
        Dim C_Zone As Double
        Dim delta_lambda As Double
        Dim N As Double
        Dim TT As Double
        Dim CC As Double
        Dim M As Double


        ' Coefficients of the series for meridian arc length from the equator; M0 below is that
        ' length at the given latitude, scaled by K0.
        C0 = 9.98324298443514E-01
        C2 = 2.51460716393445E-03
        C4 = 2.63930530589215E-06
        C6 = 3.59078972181986E-09
        C8 = 3.90652237294388E-11
        C10 = 7.10845322887022E-14

        ' 57.29577951308238 is the number of degrees per radian, 180/π.
        LatRad = Y / 57.29577951308238
        LonRad = X / 57.29577951308238


        M0 = K0 * RADIUS_E * (C0 * LatRad - C2 * Math.Sin(2 * LatRad) + C4 * Math.Sin(4 * LatRad) - C6 * Math.Sin(6 * LatRad) + C8 * Math.Sin(8 * LatRad) - C10 * Math.Sin(10 * LatRad))

        ' Central meridian of the zone: zone 15 gives 15 × 6 - 183 = -93 degrees.
        C_Zone = UTMZone * 6 - 183
        ' Longitude offset from the central meridian in radians, then multiplied by cos(latitude)
        ' to form the series variable.
        delta_lambda = (X - C_Zone) / 57.29577951308238
        delta_lambda = delta_lambda * Math.Cos(LatRad)

        ' N is the prime-vertical radius of curvature scaled by K0; CC is the second-eccentricity
        ' term and TT the squared tangent of the latitude.
        N = K0 * RADIUS_E / Math.Sqrt(1 - ES * Math.Pow(Math.Sin(LatRad), 2))
        CC = ES * Math.Pow(Math.Cos(LatRad), 2) / (1 - ES)
        TT = Math.Pow(Math.Tan(LatRad), 2)
        M = ((2 * TT - 58) * TT + 14) * CC + (TT - 18) * TT + 5

        Dim testX, testY As Double
        testX = M * (delta_lambda ^ 2.0 / 20) + CC - TT + 1
        ' Easting series in powers of delta_lambda, shifted by the 500000 m false easting so that
        ' the central meridian maps to 500000.
        testX = (testX * (delta_lambda ^ 2.0 / 6) + 1) * N * delta_lambda + FALSE_X

        M = ((TT - 58) * TT + 61) * (delta_lambda ^ 2.0 / 30) + (9 + 4 * CC) * CC - TT + 5
        ' The northing adds this series to the arc length M0; the M reused here is a different
        ' polynomial from the one in the easting.
        testY = (M * (delta_lambda ^ 2.0 / 12) + 1) * N * (delta_lambda ^ 2.0 / 2) * Math.Tan(LatRad) + M0
        ' When the fractional part is 0.99 or more, 0.01 is added: 500123.995 becomes 500124.005,
        ' which the rounding below keeps at three places.
        If Int(testX + 0.01) = Int(testX) + 1 Then testX += 0.01
        If Int(testY + 0.01) = Int(testY) + 1 Then testY += 0.01

        X = Math.Round(testX, 3)
        Y = Math.Round(testY, 3)
    End Sub

End Class
