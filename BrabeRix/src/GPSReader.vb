Option Strict Off
Option Explicit On
Imports RalbeFen
Imports RalbeFen.modMath
Imports RalbeFen.Structures
Imports RalbeFen.MapDisplayControl
Imports BrabeRix.modPublic
Imports RalbeFen.UOM


''' <summary>
''' Polls the serial port on a 100 ms UI timer. It parses NMEA sentences into one shared
''' PositionObject and computes grid, look-ahead, swath and marker points once per new GGA fix.
''' </summary>
Public Class GPSReader

    'The GPRMC data string contains position, speed, and date information.
    'Speed is knots
    'Heading is True
    'Local timeis good
    'Local date is good.
    'Output values are rounded to 8 decimal places
    'Lat/Lon is in Decimal Degrees

    Private OutRateHz As Integer

    ''' <summary>
    ''' StartGPS clears this collection and adds only the quality filter, so filters added before
    ''' starting are discarded.
    ''' </summary>
    Public Property ActivePositionFilter() As PositionFilters
        Get
            Return _ActivePositionFilter
        End Get
        Set(ByVal value As PositionFilters)
            _ActivePositionFilter = value
        End Set
    End Property

    'Com port related
    Public Property NewPosition() As Boolean
        Get
            Return mNewPos
        End Get
        Set(ByVal value As Boolean)
            mNewPos = value
        End Set
    End Property

    Public ReadOnly Property BadGPSCriteria() As String
        Get
            Return m_BadGPSCriteria
        End Get
    End Property

    Public ReadOnly Property Position() As PositionObject
        Get
            Return Pos
        End Get
    End Property

    Public Property MarkOffsetPosSel() As OffsetPos
        Get
            Return m_OffsetPosSel
        End Get
        Set(ByVal value As OffsetPos)
            m_OffsetPosSel = value
        End Set
    End Property

    Public ReadOnly Property IsRunning() As Boolean
        Get
            Return m_IsRunning
        End Get
    End Property


    Public Property CTSHandShaking() As Boolean
        Get
            Return m_CTSHandshake
        End Get
        Set(ByVal value As Boolean)
            m_CTSHandshake = value
        End Set
    End Property


    Public Property Parity() As Integer
        Get
            Return m_Parity
        End Get
        Set(ByVal value As Integer)
            m_Parity = value
        End Set
    End Property

    Public Property DataBits() As Integer
        Get
            Return m_DataBits
        End Get
        Set(ByVal value As Integer)
            m_DataBits = value
        End Set
    End Property


    Public Property StopBits() As Integer
        Get
            Return m_StopBits

        End Get
        Set(ByVal value As Integer)
            m_StopBits = value
        End Set
    End Property


    Public Property CommPort() As String
        Get
            Return m_Port

        End Get
        Set(ByVal value As String)
            m_Port = value

        End Set
    End Property

    Public Property BaudRate() As Integer
        Get
            Return m_BaudRate

        End Get
        Set(ByVal value As Integer)
            m_BaudRate = value
        End Set
    End Property


    ''' <summary>
    ''' StartGPS overwrites this with YMSet.UTMZone.
    ''' </summary>
    Public Property UTMZone() As Integer
        Get
            Return m_Zone
        End Get
        Set(ByVal value As Integer)
            m_Zone = value
        End Set
    End Property

    'Yield MOnitor release 
    Public Property DelayTime() As Integer
        Get
            Return m_DelayTime
        End Get
        Set(ByVal value As Integer)
            m_DelayTime = value
        End Set
    End Property
    ''' <summary>
    ''' Seconds of travel ahead of the antenna for the applied point. It is used only above 1 mph.
    ''' </summary>
    Public Property LookAheadTime() As Integer
        Get
            Return m_LookAheadTime
        End Get
        Set(ByVal value As Integer)
            m_LookAheadTime = value
        End Set
    End Property
    ''' <summary>
    ''' This is added directly to the look-ahead distance, so it is in the same units.
    ''' </summary>
    Public Property BoomOffset() As Integer
        Get
            Return m_BoomOffset
        End Get
        Set(ByVal value As Integer)
            m_BoomOffset = value
        End Set
    End Property

    Public ReadOnly Property DelayedPosition() As PositionObject
        Get
            Return m_DelayedPosition
        End Get
    End Property
    Public ReadOnly Property GPSTextInfo() As GPSDataInfo
        Get
            Return _GPSTextInfo
        End Get
    End Property
    ''' <summary>
    ''' Half the swath is placed on each side, at -90 and +90 degrees from heading.
    ''' </summary>
    Public Property Swath() As Single
        Get
            Return m_Swath
        End Get
        Set(ByVal value As Single)
            m_Swath = value
        End Set
    End Property

    Public Property MarkOffsetAmount() As Single
        Get
            Return m_MarkOffsetAmount
        End Get
        Set(ByVal value As Single)
            m_MarkOffsetAmount = value
        End Set
    End Property


    Public Sub New()
        _ActivePositionFilter = New PositionFilters

        'GPS Position object
        Pos = New PositionObject

    End Sub
    Private Sub GPSShutDownTimer_Tick(sender As Object, e As System.EventArgs) Handles GPSShutDownTimer.Tick
        ' StopGPS blocks for two seconds before the beep sounds.
        Me.StopGPS()
        BeepHPDingDong()
        GPSShutDownTimer.Enabled = False


    End Sub

    ''' <summary>
    ''' The serial port is Shared, so every GPSReader uses one port. StartGPS on any instance closes
    ''' and reopens it for all.
    ''' </summary>
    Private Shared WithEvents Com As New System.IO.Ports.SerialPort
    Private WithEvents GPSTimer As New Windows.Forms.Timer
    Private WithEvents GPSShutDownTimer As New Windows.Forms.Timer

    Private _ActivePositionFilter As PositionFilters
    Private _GPSTextInfo As GPSDataInfo

    Private m_DelayedPosition As PositionObject


    Private m_CTSHandshake As Boolean
    Private LastGPSUpdate As Integer
    Private LastAlarm As Integer

    Private mNewPos As Boolean
    Private NewGGA As Boolean

    Const PI As Double = 3.14159265358979

    Private Pos As PositionObject
    Public SatElevation() As Integer
    Public SatAzimuth() As Integer
    Public SatSigStrength() As Integer


    Private Rec As String = ""
    Private RawGPS As String
    Private m_CanRead As Boolean
    Private m_Port As String
    Private m_strUnparsed As String
    Private m_BaudRate As Integer
    Private m_DelayTime As Integer
    Private m_LookAheadTime As Integer
    Private m_Zone As Integer
    Private m_Swath As Single
    Private m_DataBits As Integer
    Private m_StopBits As Integer
    Private m_Parity As Integer
    Private m_IsRunning As Boolean
    Private m_BoomOffset As Integer
    Private m_OffsetPosSel As OffsetPos
    Private m_MarkOffsetAmount As Single
    Private m_BadGPSCriteria As String

    Private DelayedPos As New ArrayList

    Public Sub GPSStart()

        Me.GPSShutDownTimer.Interval = 2000
        StartGPS()
        GPSIsRunning = True

    End Sub

    Private Sub GPSStop()
        GPSIsRunning = False
        StopGPS()
    End Sub
    Public Sub GPSOut(ByRef GPSPosObj As PositionObject)

        ' If the main form is not using GPS, the 2000 ms shutdown timer runs. When it fires, it
        ' stops the port and sounds the alarm.
        Dim UsingGPS As Boolean = False
        'GPSPosobjlogwithpooorgps used as a flag to log the data or not for testing
        Pos.ContinueLogWithPoorGPS = False

        'Filter Position If there is a filter
        _ActivePositionFilter.FilterPosition(GPSPosObj)

        CurrPos = GPSPosObj

        'output the position
        frmMain.GPSIn(CurrPos)

        'get the status
        If frmMain.IAmUsingGPS Then
            UsingGPS = True
        End If

        'set the offline timer
        If UsingGPS Then
            Me.GPSShutDownTimer.Enabled = False
        Else
            Me.GPSShutDownTimer.Enabled = True

        End If
    End Sub


    Public Function ConvertCommStringToPortNum(ByVal StringIn As String) As Integer

        'gets comm port number from annoying combobox string that is displayed in the drop down menu
        Dim CommPortNum As Integer

        Dim strComPort As String
        Dim StripString As String = "COM"

        Dim TrimChars As Char() = StripString.ToCharArray()
        ' Under Mono a port is a device path such as /dev/pts/3 or /dev/ttyUSB0: its number is the digits at the end.
        If StringIn.StartsWith("/") Then Return Convert.ToInt32(System.Text.RegularExpressions.Regex.Match(StringIn, "\d+$").Value)

        ' "COM3:" is cut at the colon to "COM3", and Trim strips any C, O or M characters from
        ' both ends, leaving 3. With a colon a bad number returns 0; without one the conversion
        ' error reaches the caller.
        If StringIn.EndsWith(":") Then
            Try
                strComPort = StringIn.Substring(0, StringIn.IndexOf(":"))
                strComPort = strComPort.Trim(TrimChars)
                CommPortNum = Convert.ToInt32(strComPort)
            Catch ex As Exception
                CommPortNum = 0
            End Try
        Else
            strComPort = StringIn.Trim(TrimChars)
            CommPortNum = Convert.ToInt32(strComPort)
        End If

        Return CommPortNum

    End Function

    Public Sub StartGPS()

        Dim strPortDetail As String

        'setup position filters, for now just filter on GPS Quality

        _ActivePositionFilter.Clear()
        Dim NewFilter As New PositionFilterCriteria
        NewFilter.FilterType = PositionFilterCriteria.PosFilterEnum.GPSQuality
        ' Only the GPS quality filter is installed, with criteria 1.
        NewFilter.FilterCriteria = 1
        _ActivePositionFilter.Add(NewFilter)


        ' New Integer(12) makes 13 elements, indices 0 to 12.
        Pos.SatsInUse = New Integer(12) {}
        Pos.SatElevation = New Integer(12) {}
        Pos.SatAzimuth = New Integer(12) {}
        Pos.SatSigStrength = New Integer(12) {}
        _GPSTextInfo = New GPSDataInfo
        With _GPSTextInfo
            .GarminRMEPresent = False
            .GGAPresent = False
            .GSAPresent = False
            .GSTPresent = False
            .GSVPresent = False
            .RMCPresent = False
            .VTGPresent = False
            .ZDAPresent = False
        End With

        Me.GPSTimer.Interval = 100 'GPSTimer runs fast
        Me.GPSShutDownTimer.Enabled = False
        Me.GPSShutDownTimer.Interval = 2000

        strPortDetail = m_BaudRate & "," & m_Parity & DataBits & "," & StopBits

        Try

            UTMZone = YMSet.UTMZone


            With Com
                ' The port is closed first so that the new settings take effect on reopen.
                If .IsOpen Then .Close()
                .PortName = YMSet.GPSPort
                ' Code page 28591 (ISO-8859-1) maps each byte to one character, so ReadExisting
                ' never substitutes bytes.
                .Encoding = System.Text.Encoding.GetEncoding(28591)
                .BaudRate = YMSet.BaudRate
                .DataBits = YMSet.DataBits
                .ReadTimeout = 1000
                .ReadBufferSize = 2048
                .Handshake = IO.Ports.Handshake.None
                .Parity = YMSet.ParityBits
                .StopBits = YMSet.StopBits
            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try

        If Not Com.IsOpen() Then
            Try

                Com.Open()

            Catch ex As Exception
                Windows.Forms.MessageBox.Show(ex.Message, Com.PortName.ToString & " Failed to Open")
                Exit Sub
            End Try

            System.Windows.Forms.Application.DoEvents()
            m_IsRunning = True
            m_CanRead = True
            GPSTimer.Enabled = True


        Else
            m_IsRunning = True
            GPSTimer.Enabled = True
            m_CanRead = True

        End If

    End Sub

    Public Sub StopGPS()

        m_CanRead = False
        m_IsRunning = False
        If Com.IsOpen Then
            ' The timer is disabled before closing so that no tick reads from a closed port.
            GPSTimer.Enabled = False
            System.Windows.Forms.Application.DoEvents()
            Com.BaseStream.Flush()
            Com.Close()
            ' This blocks the UI thread for two seconds after the port closes.
            Threading.Thread.Sleep(2000)
            System.Windows.Forms.Application.DoEvents()
        End If

    End Sub
    Private Sub GPSTimer_Tick(sender As System.Object, e As System.EventArgs) Handles GPSTimer.Tick

        If m_CanRead Then
            ' Mono's ReadExisting waits ReadTimeout and throws when nothing is buffered (the framework returns ""),
            ' so the port is read only when bytes are waiting.
            If Com.BytesToRead > 0 Then RawGPS &= Com.ReadExisting

            If Not RawGPS Is Nothing Then
                ' Text is moved to the parse buffer only once a CRLF has arrived. Partial data
                ' stays in RawGPS until then.
                If RawGPS.IndexOf(vbCrLf) > -1 Then
                    m_strUnparsed = m_strUnparsed & RawGPS
                    RawGPS = ""
                End If
            End If
        End If

        ' ParseInput runs on every tick, even while reading is off, so the no-data alarm check
        ' keeps running.
        ParseInput()

    End Sub

    Private Sub CalcPositionOut()

        Dim SpeedToUseInMotionCalc As Single
        Dim CurrentX As Double
        Dim CurrentY As Double
        Dim OffsetDistance As Single
        Dim OffsetBearing As Single

        ' CurrentX takes the longitude and CurrentY the latitude. ConvertGeotoUTM turns them in
        ' place into easting and northing.
        CurrentX = Pos.GPSLon
        CurrentY = Pos.GPSLat

        'Offset 
        Select Case m_OffsetPosSel
            Case OffsetPos.Center
                OffsetDistance = 0
                OffsetBearing = 0
            Case OffsetPos.center
                OffsetDistance = m_MarkOffsetAmount
                OffsetBearing = m_OffsetPosSel * 90
            Case OffsetPos.Right
                OffsetDistance = m_MarkOffsetAmount
                OffsetBearing = m_OffsetPosSel * 90
        End Select

        ConvertGeotoUTM(CurrentX, CurrentY, m_Zone)

        Pos.GPSEasting = CurrentX
        Pos.GPSNorthing = CurrentY
        CurrentY = 0
        CurrentX = 0

        'Do the motion offset calcs
        If Pos.Speed > 1 Then
            ' Speed is mph, so multiplying by 5280/3600 gives feet per second, and multiplying by
            ' the look-ahead seconds gives distance. For example, 6 mph is 8.8 ft/s, and with 2 s
            ' that is 17.6 before BoomOffset is added.
            SpeedToUseInMotionCalc = Pos.Speed * 5280 / 3600 * (m_LookAheadTime)
            SpeedToUseInMotionCalc = SpeedToUseInMotionCalc + m_BoomOffset
            CalcOffsetPosUTM(Pos.GPSNorthing, Pos.GPSEasting, SpeedToUseInMotionCalc, 0, Pos.Heading, Pos.AppPosY, Pos.AppPosX)
            'Calculate the right and left swath offset positions
            CalcOffsetPosUTM(Pos.GPSNorthing, Pos.GPSEasting, m_Swath * 0.5, -90, Pos.Heading, Pos.LeftSwathOffsetY, Pos.LeftSwathOffsetX)
            CalcOffsetPosUTM(Pos.GPSNorthing, Pos.GPSEasting, m_Swath * 0.5, 90, Pos.Heading, Pos.RightSwathOffsetY, Pos.RightSwathOffsetX)
            'Calculate the marking offset position
            CalcOffsetPosUTM(Pos.GPSNorthing, Pos.GPSEasting, OffsetDistance, OffsetBearing, Pos.Heading, Pos.MarkOffsetPosY, Pos.MarkOffsetPosX)
        Else
            ' At 1 mph or less every derived point collapses onto the antenna position.
            Pos.AppPosX = Pos.GPSEasting
            Pos.AppPosY = Pos.GPSNorthing
            Pos.LeftSwathOffsetY = Pos.GPSNorthing
            Pos.LeftSwathOffsetX = Pos.GPSEasting
            Pos.RightSwathOffsetY = Pos.GPSNorthing
            Pos.RightSwathOffsetX = Pos.GPSEasting
            Pos.MarkOffsetPosY = Pos.GPSNorthing
            Pos.MarkOffsetPosX = Pos.GPSEasting
        End If
        ' With DelayTime 3 the list grows to [p1,p2,p3]. The fourth call adds p4, removes and
        ' disposes p1, and DelayedPosition becomes p2. The delay is counted in GGA fixes, not
        ' seconds, and DelayedPosition stays unset until the list first overflows.
        If m_DelayTime > 0 Then
            DelayedPos.Add(Pos.Clone)
            If DelayedPos.Count > m_DelayTime Then
                Dim PosRemove As PositionObject
                PosRemove = DelayedPos.Item(0)
                PosRemove.Dispose()
                DelayedPos.RemoveAt(0)
                DelayedPos.TrimToSize()
                ' DelayedPosition is reassigned after the removal, so it never refers to the
                ' object just disposed.
                m_DelayedPosition = DelayedPos.Item(0)
            End If
        End If

        'Only output the position when a new GGA string was parsed
        If NewGGA Then GPSOut(Pos)

    End Sub

    Private Sub ParseInput()

        Dim Fields() As String
        Dim Location As Integer
        Dim InputBuf As String

        Dim CurrentTick As Integer = Environment.TickCount

        ' LastGPSUpdate starts at 0, so the first tick normally raises the alarm once before any
        ' data is parsed. After that the alarm repeats at most once per second while nothing
        ' arrives for over 3 s.
        If (CurrentTick - LastGPSUpdate) > 3000 Then
            If CurrentTick - LastAlarm > 1000 Then
                Pos.BadGPSCriteria = "No Comm from GPS on " & Com.PortName
                Pos.PositionMeetsQualityCriteria = False
                Pos.GPSFix = False
                Pos.GoodGPS = False
                Pos.GPSStatusInt = GPSQuality.NoFix
                Pos.GPSStatus = "No Fix"
                BeepChord()
                LastAlarm = CurrentTick
                mNewPos = True
                GPSOut(Pos)
                ' On alarm ticks parsing is skipped, and buffered text waits for the next tick.
                Exit Sub
            End If
        End If

        If Len(m_strUnparsed) > 0 Then
            Location = m_strUnparsed.LastIndexOf(vbCrLf)

            If Location > 0 And Location < m_strUnparsed.Length Then

                ' Each pass takes the buffered text up to the last CRLF. The tail kept on the next
                ' line holds any partial sentence until the rest of it arrives.
                InputBuf = m_strUnparsed.Substring(1, Location)
                m_strUnparsed = m_strUnparsed.Substring(Location, m_strUnparsed.Length - Location)

                ' Splitting on both CR and LF leaves empty entries between them. They match no tag
                ' below, so they are skipped harmlessly.
                Fields = InputBuf.Split(vbCrLf.ToCharArray)
                For Each Field In Fields
                    'GGA Fix information
                    ' Turning the asterisk into a comma makes the checksum a separate field, so it
                    ' never sticks to the last data field and breaks its number conversion.
                    Dim ReplaceChecksum As String = Field.Replace("*", ",")

                    ' The tags are matched anywhere in the line, so a sentence with stray leading
                    ' characters is still dispatched. ZDA alone must start the line.
                    If Field.IndexOf("$GPGGA") >= 0 Then ParseGGA(ReplaceChecksum)
                    'GSV Statellite Infomation GPS Only no GLONASS


                    If Field.IndexOf("$GPGSV") >= 0 Then ParseGSV(ReplaceChecksum)
                    'GSA dilution of precision
                    If Field.IndexOf("$GPGSA") >= 0 Then ParseGSA(ReplaceChecksum)

                    'GSA dilution of precision Glonass
                    If Field.IndexOf("$GNGSA") >= 0 Then ParseGNGSA(ReplaceChecksum)

                    'GST Error Estimate
                    If Field.IndexOf("$GPGST") >= 0 Then ParseGST(ReplaceChecksum)
                    'GST Error Estimate Glonass
                    If Field.IndexOf("$GNGST") >= 0 Then ParseGNGST(ReplaceChecksum)


                    'RMC Date and Speed infomation
                    If Field.IndexOf("$GPRMC") >= 0 Then ParseRMC(ReplaceChecksum)


                    If Field.IndexOf("$GPVTG") >= 0 Then ParseVTG(ReplaceChecksum)

                    'GRME error estimate, only in Garmin Receivers
                    If Field.IndexOf("$PGRME") >= 0 Then ParseGarminRME(ReplaceChecksum)

                    If Field.StartsWith("$GPZDA") Then ParseZDA(ReplaceChecksum)

                    If Field.IndexOf("GKTSB1") >= 0 Then ParseSwitchBox1(ReplaceChecksum)

                Next

                ' Any buffer containing a CRLF splits into more than one entry, so any complete
                ' line, recognised or not, counts as communication.
                If Fields.Length > 1 Then LastGPSUpdate = System.Environment.TickCount

                Pos.BadGPSCriteria = m_BadGPSCriteria

                ' Position math runs once per buffer, after every sentence in it is parsed. Speed
                ' and heading from VTG or RMC therefore apply even when they arrive after the GGA
                ' line.
                If NewGGA Then CalcPositionOut()

                NewGGA = False


            End If
        End If
    End Sub


    Private Sub ParseSwitchBox1(ByVal SwitchString As String)
        Dim SwitchBufOut() As String


        Try

            Dim SwitchValue As Byte
            SwitchBufOut = SwitchString.Split(Convert.ToChar(","))
            ' Field 1 must be 0 to 255. Anything else throws and is swallowed, and the previous
            ' switch status is kept.
            SwitchValue = Convert.ToByte(SwitchBufOut(1))
            DecodeGK_SB1V20(SwitchValue)

        Catch ex As Exception

        End Try


    End Sub


    Private Sub DecodeGK_SB1V20(ByRef InData As Byte)

        Dim BitValue As Short

        ReDim Pos.GKSB1_V20Status(7)
        BitValue = InData

        ' Each step tests the highest remaining flag and subtracts it, so GKSB1_V20Status is
        ' filled from index 7 down to 0.
        If BitValue >= BitValues.bv_128 Then
            Pos.GKSB1_V20Status(7) = True
            BitValue -= BitValues.bv_128
        Else
            Pos.GKSB1_V20Status(7) = False
        End If
        If BitValue >= BitValues.bv_64 Then
            Pos.GKSB1_V20Status(6) = True
            BitValue -= BitValues.bv_64
        Else
            Pos.GKSB1_V20Status(6) = False
        End If
        If BitValue >= BitValues.bv_32 Then
            Pos.GKSB1_V20Status(5) = True
            BitValue -= BitValues.bv_32
        Else
            Pos.GKSB1_V20Status(5) = False
        End If
        If BitValue >= BitValues.bv_16 Then
            Pos.GKSB1_V20Status(4) = True
            BitValue -= BitValues.bv_16
        Else
            Pos.GKSB1_V20Status(4) = False
        End If
        If BitValue >= BitValues.bv_8 Then
            Pos.GKSB1_V20Status(3) = True
            BitValue -= BitValues.bv_8
        Else
            Pos.GKSB1_V20Status(3) = False
        End If
        If BitValue >= BitValues.bv_4 Then
            Pos.GKSB1_V20Status(2) = True
            BitValue -= BitValues.bv_4
        Else
            Pos.GKSB1_V20Status(2) = False
        End If
        If BitValue >= BitValues.bv_2 Then
            Pos.GKSB1_V20Status(1) = True
            BitValue -= BitValues.bv_2
        Else
            Pos.GKSB1_V20Status(1) = False
        End If
        If BitValue = BitValues.bv_1 Then
            Pos.GKSB1_V20Status(0) = True
            BitValue -= BitValues.bv_1
        Else
            Pos.GKSB1_V20Status(0) = False
        End If


    End Sub

    Private Sub ParseGGA(ByRef ingga As String)
        Dim GgaBufOutString() As String

        Dim DDLatOut As Double
        Dim DDLonOut As Double
        Dim CurrentQuality As Integer


        Try 'For checksum cause by serial error

            Pos.GoodGPS = False
            m_BadGPSCriteria = ""

            GgaBufOutString = ingga.Split(Convert.ToChar(","))
            Pos.GoodGPS = True

            'Qulity indicators


            If IsNumeric(GgaBufOutString(6)) = True Then CurrentQuality = Convert.ToInt32(GgaBufOutString(6)) Else CurrentQuality = -1

            ' Leaving here also skips the GGAPresent flag and the BadGPSCriteria copy below the
            ' Try. NewGGA stays False, so no position is produced for this sentence.
            If CurrentQuality = -1 Then Exit Sub


            Select Case CurrentQuality

                Case -1
                    Exit Sub
                Case 0
                    Pos.GPSStatus = "No GPS Fix"
                    Pos.GPSStatusInt = GPSQuality.NoFix
                    m_BadGPSCriteria = "No GPS Fix"
                    Pos.GPSFix = False
                    Pos.GoodGPS = False
                Case 1
                    Pos.GPSStatus = "GPS Fix Only"
                    Pos.GPSStatusInt = GPSQuality.GPSFix
                    m_BadGPSCriteria = "No Differential"
                    Pos.GPSFix = True
                    Pos.GoodGPS = False
                Case 2
                    Pos.GPSStatus = "Differential GPS"
                    Pos.GPSStatusInt = GPSQuality.DiffGPS
                    Pos.DiffStatus = True
                    Pos.GPSFix = True
                    Pos.GoodGPS = True
                Case 3
                    Pos.GPSStatus = "3-PPS Fix"
                    Pos.GPSStatusInt = GPSQuality.PPSFix
                    Pos.DiffStatus = True
                    Pos.GPSFix = True
                    Pos.GoodGPS = True
                Case 4
                    Pos.GPSStatus = "4-RTK Fixed"
                    Pos.GPSStatusInt = GPSQuality.RTKFixed
                    Pos.DiffStatus = True
                    Pos.GPSFix = True
                    Pos.GoodGPS = True
                Case 5
                    Pos.GPSStatus = "5-RTK Float"
                    Pos.GPSStatusInt = GPSQuality.RTKFloat
                    Pos.DiffStatus = True
                    Pos.GPSFix = True
                    Pos.GoodGPS = True
                Case 6
                    Pos.GPSStatus = "6-Dead Reckoning"
                    Pos.GPSStatusInt = GPSQuality.DeadReckon
                    Pos.DiffStatus = True
                    Pos.GPSFix = True
                    Pos.GoodGPS = True
                Case 7
                    Pos.GPSStatus = "7-Manual Input"
                    Pos.GPSStatusInt = GPSQuality.Manual
                    Pos.DiffStatus = True
                    Pos.GPSFix = True
                    Pos.GoodGPS = True
                Case 8
                    Pos.GPSStatus = "8-Simulated"
                    Pos.GPSStatusInt = GPSQuality.Simulated
                    Pos.DiffStatus = True
                    Pos.GPSFix = True
                    Pos.GoodGPS = True
                Case 9
                    Pos.GPSStatus = "9-BeeLine WAAS"
                    Pos.GPSStatusInt = GPSQuality.DiffGPS
                    Pos.DiffStatus = True
                    Pos.GPSFix = True
                    Pos.GoodGPS = True
                Case Else
                    Exit Sub
            End Select

            Pos.TimeOfFix = Convert.ToDateTime(StrToTime(GgaBufOutString(1)) & " GMT").ToLocalTime


            'Check Int Conversions
            If GgaBufOutString(7) <> "" Then Pos.NumSats = Convert.ToInt16(GgaBufOutString(7)) 'satinuse
            If GgaBufOutString(8) <> "" Then Pos.HDOP = Convert.ToSingle(GgaBufOutString(8)) 'HDOP
            ' Altitude arrives in meters and is stored in centimeters.
            If IsNumeric(GgaBufOutString(9)) = True Then Pos.GPSAltitude = Convert.ToDouble(UOMConvert.ConvertLinear(Convert.ToSingle(GgaBufOutString(9)), LinearMeasureUnit.Meter, LinearMeasureUnit.Centimeter)) 'Altitude
            If CInt(GgaBufOutString(6)) > 1 Then Pos.DiffStatus = True


            'Set Longitude,

            DDLonOut = DMStoDD(CDbl(GgaBufOutString(4)))
            ' GGA field 2 is latitude and field 4 is longitude. DDLonOut carries the longitude,
            ' signed by field 5 (E/W), and DDLatOut carries the latitude, signed by field 3 (N/S).
            DDLatOut = DMStoDD(CDbl(GgaBufOutString(2)))

            'Set Longitude, LongHSFT, Lathemi
            If Trim(GgaBufOutString(5)) = "W" Then DDLonOut = -DDLonOut
            If Trim(GgaBufOutString(5)) = "E" Then DDLonOut = +DDLonOut

            If Trim(GgaBufOutString(3)) = "S" Then DDLatOut = -DDLatOut

            If Trim(GgaBufOutString(3)) = "N" Then DDLatOut = +DDLatOut

            Pos.GPSLat = System.Math.Round(DDLatOut, 8)

            Pos.GPSLon = System.Math.Round(DDLonOut, 8)


            ' NewGGA is set before the differential age is read. A failure in field 13 still
            ' produces a position, flagged "GGA String Parse Error".
            NewGGA = True

            If GgaBufOutString(13) = "" Then Pos.DiffAge = 0 Else Pos.DiffAge = Convert.ToSingle(GgaBufOutString(13))


            ' Later checks overwrite earlier ones. With DiffAge 25 and HDOP 4 the result is "Poor
            ' Satellite Geometry", and any DiffAge above 30 ends as "No Differential Correction"
            ' whatever the HDOP.
            If Pos.DiffAge > 20 Then m_BadGPSCriteria = "Old Correction Data"
            If Pos.HDOP > 3 Then m_BadGPSCriteria = "Poor Satellite Geometry"
            If Pos.DiffAge > 30 Then m_BadGPSCriteria = "No Differential Correction"

        Catch ex As Exception
            Pos.PositionMeetsQualityCriteria = False
            m_BadGPSCriteria = "GGA String Parse Error"

        End Try
        Pos.BadGPSCriteria = m_BadGPSCriteria
        _GPSTextInfo.GGAPresent = True

    End Sub


    Private Sub ParseGSV(ByRef ingsv As String)
        '$GPGSV Satellites in view
        'eg.
        '$GPGSV,2,1,08,01,49,296,42,02,32,226,42,03,39,141,42,04,20,229,42*74
        '$GPGSV,1,1,03,18,03,116,42,19,26,074,42,22,00,008,42*5A
        'where:
        ' GSV          Satellites in view
        ' 2            Number of sentences (2nd parameter always 1 through number of sentences)
        ' 1            Sentence number
        ' 08           Number of satellites in view
        ' 01           Satellite PRN number
        ' 49           Elevation, in degrees, 90* maximum
        ' 296          Azimuth, degrees, True North, 000* through 359*
        ' 42           Signal to noise ration (C/No), 00 - 99 dB,null when not tracking
        ' ...          Info about upto 4 satellites
        ' *74           the checksum for this sentence
        '
        'There can be up to four satellites per sentence.
        'Sentences are numbered 1 thru N where N is the total number of sentences.
        'Sentences may be transmitted in any order.
        '
        'There is a field in the RMC sentence which indicates the number of satellites in view.
        '
        Dim SatPRN As Integer
        Dim SignalQuality As Integer            'Satellites used
        Dim SatAzimuth As Integer            'Satellites used
        Dim SatElevation As Integer            'SateliteMax

        Dim BufIn() As String
        Dim i As Integer
        Dim MessageNum As Integer
        Dim MessageCount As Integer
        Dim TotalSatsInView As Integer

        Dim IDX As Integer

        Try

            Try

                'Yield Monitor saw some GPRMC strings without sats in view, thus the field missing and the check sum popped up positioned 1
                ingsv = ingsv.Replace("*", ",,*")

                BufIn = ingsv.Split(Convert.ToChar(","))

                MessageCount = BufIn(1)
                MessageNum = BufIn(2)
                TotalSatsInView = BufIn(3)

                For i = 1 To 4
                    ' Prefixing "0" lets an empty field convert to 0 under Option Strict Off. "42"
                    ' becomes "042", which is 42.
                    SatPRN = "0" & BufIn(0 + 4 * i)
                    SatElevation = "0" & BufIn(1 + 4 * i)
                    SatAzimuth = "0" & BufIn(2 + 4 * i)
                    SignalQuality = "0" & BufIn(3 + 4 * i)

                    '$GPGSV,1,1,00,,,,,,,,,,,,,,,,,,,,,,*72 Garmin
                    '$GPGSV,2,1,08,01,49,296,42,02,32,226,42,03,39,141,42,04,20,229,42*74

                    '$GPGSV,2,1,07,08,70,165,85,24,69,297,85,30,45,342,85,05,31,183,85*46 STX400
                    IDX = (i - 1) + 4 * (MessageNum - 1)

                    ' The arrays hold 13 slots (0 to 12). The slot is (i-1)+4*(MessageNum-1), so
                    ' message 2, satellite 3 goes to slot 6. A fourth message fills only slot 12,
                    ' and its other satellites throw and are dropped.
                    Me.Pos.SatsInUse(IDX) = SatPRN
                    Me.Pos.SatElevation(IDX) = SatElevation
                    Me.Pos.SatAzimuth(IDX) = SatAzimuth
                    Me.Pos.SatSigStrength(IDX) = SignalQuality
                Next

            Catch ex As Exception

            End Try


        Finally
            _GPSTextInfo.GSVPresent = (True)

        End Try

    End Sub

    Private Sub ParseGSA(ByRef ingsa As String)
        ' '$GPGSA  GPS DOP and active satellites
        '$GPGSA,A,3,01,02,08,09,12,17,19,22,30,31,32,,1.93,1.04,1.62*14         Garmin
        '$GPGSA,A,3,08,10,13,16,21,28,14,00,00,00,00,00,03,03,01*05
        '$GPGSA,A,3,09,26,11,14,18,22,07,15,30,08,,,2.49,1.64,1.72*11
        '$GPGSA,A,3,05,30,31,22,21,26,13,19,03,10,51,,1.7,1.1,1.4*3D
        '$GPGSA,A,3,19,13,30,22,31,26,03,,,,,,2.74,1.99,1.89*00
        'where:
        '     GSA      Satellite status

        '     A        Auto selection of 2D or 3D fix (M = manual)

        '     3        3D fix - values include: 1 = no fix

        '  2 = 2D fix

        '  3 = 3D fix

        '     04,05... PRNs of satellites used for fix (space for 12)

        '     2.5      PDOP (dilution of precision)

        '     1.3      Horizontal dilution of precision (HDOP)

        '     2.1      Vertical dilution of precision (VDOP)

        '     *39      the checksum data, always begins with *
        'Framing characters are $
        '
        'set HSFT '
        'Protocol         "NMEA"
        'Baud Rate        9600
        'Data Bits        8
        'Stop Bits        1
        'Saved Record ID  "64"
        'Received Record  "135"
        'GPVTG,GPGGA, GPGSA, GPGSV, GPRMC
        'GPGSA  GPS DOP and active satellites.
        'GPGSA,A|M,231.2,08.4,07.9<CR><LF>
        'Bus Speed        0
        'Alarms           0
        'Offset Time      0
        'Asset ID         "04"

        Dim BufIn() As String

        Try
            BufIn = ingsa.Split(Convert.ToChar(","))

            _GPSTextInfo.GSVPresent = (True)

            ' Fixed positions assume 12 PRN slots in fields 3 to 14. If one conversion fails,
            ' values already assigned in this call remain.
            Pos.PDOP = Convert.ToSingle(BufIn(15)) 'PDOP
            Pos.HDOP = Convert.ToSingle(BufIn(16)) 'HDOP
            Pos.VDOP = Convert.ToSingle(BufIn(17)) 'VDOP

        Catch ex As Exception
            Debug.Print(ex.Message)
        Finally
            _GPSTextInfo.GSAPresent = (True)

        End Try

    End Sub


    Private Sub ParseGST(ByRef ingst As String)
        'GPGST 
        'Coordinated Universal Time of the position fix associated with this data.

        Dim BufIn() As String

        Try
            BufIn = ingst.Split(Convert.ToChar(","))
            'GNSS Receiver Error Estimate
            Pos.PosErrorEst = BufIn(2)
            ' GST fields 6 and 7 are the latitude and longitude standard deviations. Their mean is
            ' stored, so 0.4 and 0.6 give 0.5. Field 2 is the RMS value.
            Pos.HorizErrorEst = (CSng(BufIn(6)) + CSng(BufIn(7))) / 2
            Pos.VerticalErrorEst = BufIn(8)
            Pos.ErrorEstUnit = LinearMeasureUnit.Meter

        Catch ex As Exception
            Debug.Print("GST " & ex.Message)

            'This string frequenty flagged and not a bad gps string automatically corrected by gps
        Finally
            _GPSTextInfo.VTGPresent = (True)
        End Try


    End Sub

    Private Sub ParseGNGSA(ByRef ingsa As String)
        ' '$GNGSA  GPS DOP and active satellites
        '$GPGSA,A,3,01,02,08,09,12,17,19,22,30,31,32,,1.93,1.04,1.62*14         Garmin
        '$GPGSA,A,3,08,10,13,16,21,28,14,00,00,00,00,00,03,03,01*05
        '$GPGSA,A,3,09,26,11,14,18,22,07,15,30,08,,,2.49,1.64,1.72*11
        '$GPGSA,A,3,05,30,31,22,21,26,13,19,03,10,51,,1.7,1.1,1.4*3D
        '$GPGSA,A,3,19,13,30,22,31,26,03,,,,,,2.74,1.99,1.89*00

        '$GNGSA,A,3,18,03,20,16,04,23,22,06,14,01,15,11,0.98,0.51,0.83*1A   GLONASS two strings

        'where:
        '     GSA      Satellite status

        '     A        Auto selection of 2D or 3D fix (M = manual)

        '     3        3D fix - values include: 1 = no fix

        '  2 = 2D fix

        '  3 = 3D fix

        '     04,05... PRNs of satellites used for fix (space for 12)

        '     2.5      PDOP (dilution of precision)

        '     1.3      Horizontal dilution of precision (HDOP)

        '     2.1      Vertical dilution of precision (VDOP)

        '     *39      the checksum data, always begins with *
        'Framing characters are $
        '
        'set HSFT '
        'Protocol         "NMEA"
        'Baud Rate        9600
        'Data Bits        8
        'Stop Bits        1
        'Saved Record ID  "64"
        'Received Record  "135"
        'GPVTG,GPGGA, GPGSA, GPGSV, GPRMC
        'GPGSA  GPS DOP and active satellites.
        'GPGSA,A|M,231.2,08.4,07.9<CR><LF>
        'Bus Speed        0
        'Alarms           0
        'Offset Time      0
        'Asset ID         "04"

        Dim BufIn() As String

        Try
            BufIn = ingsa.Split(Convert.ToChar(","))

            _GPSTextInfo.GSVPresent = (True)

            Dim StringLength As Integer = BufIn.Length()

            If StringLength > 4 Then

                ' Counting back from the end gives checksum at Length-1, then VDOP, HDOP and PDOP.
                ' In "...,0.98,0.51,0.83,1A", Length-4 is 0.98 (PDOP).
                Pos.PDOP = Convert.ToSingle(BufIn(StringLength - 4)) 'PDOP
                Pos.HDOP = Convert.ToSingle(BufIn(StringLength - 3)) 'HDOP
                Pos.VDOP = Convert.ToSingle(BufIn(StringLength - 2)) 'VDOP
            End If


        Catch ex As Exception
            Debug.Print(ex.Message)
        Finally
            _GPSTextInfo.GSAPresent = (True)

        End Try

    End Sub


    Private Sub ParseGNGST(ByRef ingngst As String)
        'GNGST 
        'Coordinated Universal Time of the position fix associated with this data.

        Dim BufIn() As String

        Try
            BufIn = ingngst.Split(Convert.ToChar(","))
            'GNSS Receiver Error Estimate
            Pos.PosErrorEst = BufIn(2)
            Pos.HorizErrorEst = (CSng(BufIn(6)) + CSng(BufIn(7))) / 2
            Pos.VerticalErrorEst = BufIn(8)
            Pos.ErrorEstUnit = LinearMeasureUnit.Meter

        Catch ex As Exception
            Debug.Print("GST " & ex.Message)

            'This string frequenty flagged and not a bad gps string automatically corrected by gps
        Finally
            _GPSTextInfo.VTGPresent = (True)
        End Try


    End Sub

    Private Sub ParseGarminRME(ByRef inrme As String)
        ' Place for Garmin Errors
        '$PGRME,15.0,M,45.0,M,25.0,M*22
        'where:
        '     RME      Estimated position error

        '     15.0     HPE
        '     M        Unit of measure for HPE (meters)

        '     45.0     VPE
        '     M        Unit of measure for VPE (meters)

        '     25.0     Overall spherical equivalent position error
        '     M        Unit of measure of Overall (meters)

        '     *22        the checksum data, always begins with *

        Dim BufIn() As String
        Dim HPE As Single
        Dim VPE As Single
        Dim OverAll As Single
        Dim UOM As String
        Try
            BufIn = inrme.Split(Convert.ToChar(","))
            'Estimated position error
            If BufIn(1) = "" Then HPE = 0 Else HPE = Convert.ToSingle(BufIn(1))
            UOM = BufIn(2)
            If BufIn(3) = "" Then VPE = 0 Else VPE = Convert.ToSingle(BufIn(3))
            If BufIn(5) = "" Then OverAll = 0 Else OverAll = Convert.ToSingle(BufIn(5))
            'GNSS Receiver Error Estimate
            Pos.PosErrorEst = OverAll
            Pos.HorizErrorEst = HPE
            Pos.VerticalErrorEst = VPE
            If UOM = "M" Then Pos.ErrorEstUnit = LinearMeasureUnit.Meter

        Catch ex As Exception
            Debug.Print("RME " & ex.Message)

        Finally
            _GPSTextInfo.GSTPresent = (True)

        End Try

    End Sub

    Private Sub ParseVTG(ByRef invtg As String)
        Dim BufIn() As String

        '$GPVTG,048.2,T,,M,0.3,N,00.5,K,A*21     DTN
        '$GPVTG,162.5,T,150.5,M,09.8,N,18.2,K,D*31   Garmin
        ' While message can easily be lost without, 
        ' 8. Bytes of data are
        ' $GPVTG
        ' Field             
        '$GPVTG,089.0,T,,M,0.1,N,0.2,K,A*23
        'Mapped 
        'Field      Result
        '$GPVTG        VectorTrack Sentence
        '089.0         Azimuth                   (Bearing1 / 0.00001)
        'T             North Reference
        'M             Unused
        '0.1           Speed                     (Speed1/ 0.00001)
        'N             Knots                     (No reason given for knots)
        'M             Metres Per Hour

        'Bearing1
        'Description:  Current bearing in degrees ( cog to use with next version)
        'Units:        Azimuth per 0.00001
        'Definition:   GPVTG msgtrx(vectoaz)
        '
        'Speed1
        'Description:    Current speed in knots ( sog to use with next version)
        'Units:          Knots per 0.00001
        'Definition:     GPVTG msgtrx(vectospd)

        Try
            BufIn = invtg.Split(Convert.ToChar(","))
            'Converts to MPH

            Pos.Speed = Convert.ToSingle(Math.Round((Pos.Speed + Convert.ToSingle(BufIn(5)) * 1.151) / 2, 1))

            Pos.Heading = Convert.ToSingle(Math.Round(CDbl(BufIn(1)), 1))
        Catch ex As Exception

            'This string frequenty flagged and not a bad gps string automatically corrected by gps
        Finally
            _GPSTextInfo.VTGPresent = (True)
        End Try

    End Sub

    Private Sub ParseRMC(ByRef inrmc As String)
        Dim BufIn() As String
        Dim GmtTime As DateTime

        ' Now is the fallback. It is replaced only when the ddmmyy date field in field 9 parses.
        Pos.DateOfFix = Now

        Try
            Dim Speed1 As Single
            Dim Course As Single
            Dim Year As Integer
            Dim Month As Integer
            Dim Day As Integer
            Dim Hour As Integer
            Dim Minute As Integer
            Dim Second As Integer

            BufIn = inrmc.Split(Convert.ToChar(","))

            ' RMC field 7 is speed in knots and field 8 is course. If either is non-numeric the
            ' sub exits: RMCPresent stays unset, and DateOfFix keeps Now.
            If IsNumeric(BufIn(7)) Then
                Speed1 = Convert.ToSingle(BufIn(7))
            Else
                Exit Sub
            End If
            If IsNumeric(BufIn(8)) Then
                Course = Convert.ToSingle(BufIn(8))
            Else
                Exit Sub

            End If
            'Change the input speed to used for across count...this is a better condition                       
            Pos.Speed = Convert.ToSingle(Math.Round((Pos.Speed + (Speed1 * 1.151)) / 2, 1))

            Pos.Heading = CSng(Math.Round(Course, 1))
            'Convert UTC Time to Local


            If IsNumeric(BufIn(1)) Then
                Hour = BufIn(1).Substring(0, 2)
                Minute = BufIn(1).Substring(2, 2)
                Second = BufIn(1).Substring(4, 2)
            End If

            If IsNumeric(BufIn(9)) And BufIn(9).Length > 5 Then

                Day = BufIn(9).Substring(0, 2)
                Month = BufIn(9).Substring(2, 2)
                ' A two-digit year is taken as 2000 plus its value. If the time field was not
                ' numeric, the time parts stay 0 and the date falls at midnight.
                Year = CInt(BufIn(9).Substring(4, 2)) + 2000
                GmtTime = New Date(Year, Month, Day, Hour, Minute, Second)

                'can put near noon sanity check, but problaby not needed, GPS time
                Pos.DateOfFix = GmtTime.ToLocalTime
            End If

        Catch ex As Exception

            Debug.Print("RMC " & ex.Message)
        End Try
        _GPSTextInfo.RMCPresent = (True)


    End Sub

    Private Sub ParseZDA(ByRef inzda As String)

        Dim BufIn() As String
        Dim GmtTime As DateTime
        Dim TempDateLocal As DateTime

        Try

            'HHMMSS.SSS
            Dim Year As Integer
            Dim Month As Integer
            Dim Day As Integer
            Dim Hour As Integer
            Dim Minute As Integer
            Dim SecFraction As Single
            Dim Second As Integer
            Dim Milli As Integer
            BufIn = inzda.Split(Convert.ToChar(","))

            Hour = BufIn(1).Substring(0, 2)
            Minute = BufIn(1).Substring(2, 2)
            ' This needs at least nine characters, hhmmss.ss. "123519.25" gives 19.25 s, which
            ' splits into Second 19 and Milli 250. A shorter field throws and is caught.
            SecFraction = CSng(BufIn(1).Substring(4, 5))
            Day = BufIn(2)
            Month = BufIn(3)
            ' ZDA carries day, month and a four-digit year in separate fields 2, 3 and 4.
            Year = BufIn(4)


            Second = Math.Floor(SecFraction)
            Milli = (SecFraction - Second) * 1000

            GmtTime = New Date(Year, Month, Day, Hour, Minute, Second, Milli)
            TempDateLocal = GmtTime.ToLocalTime


            Pos.DateOfFix = TempDateLocal
            Pos.TimeOfFix = TempDateLocal
            _GPSTextInfo.ZDAPresent = True


        Catch ex As Exception
            Debug.Print("ZDA " & ex.Message)

        Finally
            _GPSTextInfo.ZDAPresent = True

        End Try

    End Sub


    Private Function StrToTime(ByVal strtime As String) As DateTime
        'Converts Long String HHMMSS.SSS to Date ex. HH:MM:SS.SSS

        Try
            Dim TimeDt As New DateTime

            ' "123519.00" becomes "12:35:19.00" and is then cut to "12:35:19". On failure the
            ' Catch returns nothing, so the function returns the default DateTime.
            strtime = strtime.Insert(2, ":")
            strtime = strtime.Insert(5, ":")
            strtime = strtime.Substring(0, 8)


            TimeDt = Convert.ToDateTime(strtime)
            TimeDt = TimeDt.ToLocalTime()

            Return TimeDt
        Catch ex As Exception

            strtime = "00:00:00"

        Finally
        End Try

    End Function
    Private Function StrToDateTime(ByVal StrTime As String, ByVal StrDate As String) As DateTime
        'Converts Long String HHMMSS.SSS to Date ex. HH:MM:SS.SSS
        Try
            Dim TimeDt As New DateTime
            Dim Year As Integer
            Dim Month As Integer
            Dim Day As Integer

            StrTime = StrTime.Insert(2, ":")
            StrTime = StrTime.Insert(5, ":")
            StrTime = StrTime.Substring(0, 8)

            TimeDt = Convert.ToDateTime(StrTime)
            TimeDt = TimeDt.ToLocalTime()

            Month = Convert.ToInt32(StrDate.Substring(2, 2))
            Day = Convert.ToInt32(StrDate.Substring(0, 2))
            Year = Convert.ToInt32(StrDate.Substring(4, 2))

            Return New Date(Year + 2000, Month, Day, TimeDt.Hour, TimeDt.Minute, TimeDt.Second)
        Catch ex As Exception

            Return Now.Date

        Finally
        End Try

    End Function



    Private Function StrToDate(ByVal strdate As String) As DateTime

        Try

            Dim Year As Integer
            Dim Month As Integer
            Dim Day As Integer


            Month = Convert.ToInt32(strdate.Substring(2, 2))
            Day = Convert.ToInt32(strdate.Substring(0, 2))
            Year = Convert.ToInt32(strdate.Substring(4, 2))

            Return New DateTime(Year + 2000, Month, Day)
        Catch ex As Exception
            Return Now.Date
        Finally

        End Try

    End Function

    Private Function TimeToStr() As String
        Return Format(Now, "HHmmss")

    End Function


    Private Function DateToStr() As String

        Return Format(Now, "ddMMyy")


    End Function

    Private Function DMStoDD(ByVal Coord As Double) As Double
        Dim Degrees As Double
        Dim MinutesAsDegrees As Double

        'Convert DMS to DD this is an easy one.
        Degrees = Int(Coord / 100)
        ' ddmm.mmmm to decimal degrees: 4807.038 is 48 + 7.038/60 = 48.1173. A longitude in dddmm
        ' form works the same way.
        MinutesAsDegrees = (Coord - Degrees * 100) / 60

        'Output the results.
        Return Degrees + MinutesAsDegrees

    End Function

End Class
