Imports System.Data.OleDb
Imports RalbeFen

''' <summary>
''' Turns scale readings and GPS ticks into flow rate, yield and running load and field totals. It
''' writes each point to the field's yield table and plots it on the bound map.
''' </summary>
Public Class YMProcs : Implements IDisposable

#Region "Publics, Structs, and Enums"

 
    ''' <summary>
    ''' Raised once per reading, with the pulse interval in milliseconds.
    ''' </summary>
    Public Event YieldPulse(ByVal sender As Object, ByVal Ontime As Single)
    Public Event FileWrite(ByVal sender As Object, ByVal e As System.EventArgs) 'Flags that a record has written to the DB (for Recording)


    Private _BoundMap As MapDisplayControl
    Private _YieldLTL As LiveThematicLayer ' Monitor's Current Heat Display Data
    Private _YieldMapName As String
    Private _YieldLayer As GK_DrawingLayer   ' Baseline, Statistics-Linked Heat Map
    Private _MDBFile As String
    Private _MapLoaded As Boolean = False

    Private Structure YldRec2   'Hold Records to be written to the DB
        Dim ID As Integer
        Dim Latitude As Double
        Dim Longitude As Double
        Dim Speed As Single
        Dim Heading As Single
        Dim Yield As Single
        Dim Altitude As Single
        Dim HarvTime As Date
        Dim HarvDate As Date
        Dim HDOP As Single
        Dim GPSStatus As Integer
        Dim ShaftRPM As Single
        Dim RawWeight As Single
        Dim CalWeight As Single
        Dim CalFactor As Single
        Dim Pass As Integer
        Dim HarvesterID As String
        Dim LoadID As Integer
        Dim LbsPerSecond As Single
        Dim DistanceInches As Single
        Dim SwathInches As Single
        Dim TarePercent As Single
        Dim Variety As String
        Dim HeaderDown As Boolean
    End Structure

    Private Structure YMFlow
        Dim IndLbs As Single
        Dim Time As Integer
        Dim HeaderDown As Boolean
    End Structure

    Private Structure YieldOut
        Dim LbsPerSec As Single
        Dim ShaftRPM As Integer
        Dim HeaderDown As Boolean
    End Structure

    Private m_HarvesterID As String
    Private m_PulsesPerRev As Integer
    Private m_TarePercent As Single
    Private m_LbsPerSec As Single
    Private m_PortOpen As Boolean

    Private RawFilterPeriod As Integer = 6
    Private m_FilterPeriod As Integer = 6 ' # of readings in the rolling average array
    Private m_CommPort As Integer
    Private m_ShaftRPM As Single
    Private m_SwathWidthInches As Integer ' inches
    Private m_TruckID As String
    Private m_HarvestUnits As String
    Private m_HarvestUnitDivisor As Single
    Private m_HeaderStatus As Integer
    Private m_CropID As String
    Private m_FieldID As String
    Private m_LoadID As Integer
    Private m_DataPath As String
    Private m_LoadCount As Integer
    Private m_Pass As Integer
    Private m_IsRunning As Boolean
    Private m_DelayPeriod As Integer ' # of samples after calibration before it can be used
    Private m_CalFactor As Single ' current calibration factor
    Private m_CalWeight As Single ' current cal weight
    Private m_Variety As Integer
    Private m_CurrYield As Single
    Private m_TruckWeight As Integer
    Private m_TruckLeft As Integer
    Private m_TargetWeight As Integer 'in LBS, not full not LoadTons
    Private m_CurrArea As Double
    Private m_LoadWeight As Double ' in lbs to allow for single pulse accum
    Private m_LoadAvgYld As Double
    Private m_LoadArea As Double    'accumulate area
    Private m_FieldArea As Double   'Field total Area
    Private m_FieldWeight As Double
    Private m_FieldAvgYld As Double
    Private m_RawWeight As Integer
    Private m_DistTraveledInches As Single

    ''' <summary>
    ''' Sized once from RawFilterPeriod when the object is created; changing RawFilterPeriod later
    ''' would not resize it.
    ''' </summary>
    Private YMArray(RawFilterPeriod - 1) As YMFlow 'Raw Yield Monitor Readings
    Private YMReads() As YieldOut

    Private _YieldTableName As String
    Private m_FlowDelayTime As Integer 'uses yield mon readings to measure "flow time" for header position

    Private HeaderSwitchReads() As Boolean 'array used to hold Digital reads of Flow Switch/Sensor

    Private m_LogStatusFromSwitch As Boolean
    Private m_HarvestStatus As Boolean


    Private PrevTareTruckWeight As Double  'compare this reading to last "taring point" to determine net difference/yield
    Private YMCount As Short           ' included in record for reference

    Private FieldPathString As String

    Private NewPass As Boolean
#End Region

#Region "Properties"
    Public Property MDBFile() As String
        Get
            Return _MDBFile
        End Get
        Set(ByVal value As String)
            _MDBFile = value
        End Set
    End Property

    Public Property YieldMapName() As String
        Get
            ' Reading the name clears the loaded flag, so the next OpenField reloads the map.
            ' LoadMapFromDataTable reads it itself, then sets the flag again at the end.
            _MapLoaded = False
            Return _YieldMapName
        End Get
        Set(ByVal value As String)
            _YieldMapName = value
        End Set
    End Property
    
    Public Property BoundMap() As MapDisplayControl
        Get
            Return _BoundMap
        End Get
        Set(ByVal value As MapDisplayControl)

            _BoundMap = value
        End Set
    End Property

    Public Property VarietyID() As Integer
        Get
            Return m_Variety
        End Get
        Set(ByVal value As Integer)
            m_Variety = value
        End Set
    End Property


    Public Property FlowDelayTime() As Integer
        Get
            Return m_FlowDelayTime
        End Get
        Set(ByVal value As Integer)
            ' ReDim without Preserve clears the history, so the filter restarts from all false.
            ' A delay of 0 keeps one slot, so the header status is taken as read. The value must be
            ' set before CalcTimeBasedData runs, since slot 0 is written on every call.
            ReDim HeaderSwitchReads(Math.Max(value, 1) - 1) 'Resizes the Header Status Flag Array to fill the delay time
            m_FlowDelayTime = value 'uses yield mon readings to measure "flow time" for header position
        End Set
    End Property

    Public ReadOnly Property HarvestStatus() As Boolean
        Get
            Return m_HarvestStatus
        End Get
    End Property

    Public WriteOnly Property TimeOutInput() As Boolean
        Set(ByVal value As Boolean)
            ' Stopping zeroes RPM and raw weight so the readouts drop to 0 when pulses stop;
            ' starting only sets the flag.
            m_IsRunning = value
            If Not value Then
                m_ShaftRPM = 0
                m_RawWeight = 0
            End If
        End Set
    End Property

    Public Property DataPath() As String
        Get
            Return m_DataPath
        End Get
        Set(ByVal value As String)
            m_DataPath = value
        End Set
    End Property

    Public Property CropID() As String
        Get
            Return m_CropID
        End Get
        Set(ByVal value As String)
            m_CropID = value
        End Set
    End Property
    Public Property FieldID() As String
        Get
            Return m_FieldID
        End Get
        Set(ByVal value As String)
            m_FieldID = value
        End Set
    End Property
    Public Property HarvestUnits() As String
        Get
            Return m_HarvestUnits
        End Get
        Set(ByVal value As String)
            m_HarvestUnits = value
        End Set
    End Property


    Public Property HarvestUnitDivisor() As Single
        Get
            Return m_HarvestUnitDivisor
        End Get
        Set(ByVal value As Single)
            m_HarvestUnitDivisor = value
        End Set
    End Property

    Public Property TruckID() As String
        Get
            Return m_TruckID

        End Get
        Set(ByVal value As String)
            m_TruckID = value
        End Set
    End Property

    Public Property LoadTons() As Double
        Get
            ' The getter rounds to one decimal; the setter stores the value unrounded.
            Return FormatOneDecPoint(m_LoadWeight)
        End Get
        Set(ByVal Value As Double)
            m_LoadWeight = Value
        End Set
    End Property

    Public Property FieldWeight() As Double
        Get
            Return m_FieldWeight
        End Get
        Set(ByVal Value As Double)
            m_FieldWeight = Value
        End Set
    End Property

    Public ReadOnly Property LoadAvgYld() As Double
        Get
            Return FormatOneDecPoint(m_LoadAvgYld)
        End Get
    End Property

    Public ReadOnly Property FieldAvgYld() As Double
        Get
            ' Recomputed on each read; FieldArea must be non-zero.
            Return FormatOneDecPoint(m_FieldWeight / m_HarvestUnitDivisor / m_FieldArea) 'displays as tonnes/ha
        End Get
    End Property

    Public ReadOnly Property LoadArea() As Double
        Get
            Return m_LoadArea
        End Get
    End Property

    Public Property FieldArea() As Double
        Get
            Return FormatOneDecPoint(m_FieldArea)
        End Get
        Set(ByVal Value As Double)
            m_FieldArea = Value
        End Set
    End Property

    Public ReadOnly Property LbsPerSec() As Double
        Get
            Return FormatOneDecPoint(m_LbsPerSec)
        End Get
    End Property

    Public ReadOnly Property ShaftRPM() As Double
        Get
            Return Math.Round(m_ShaftRPM, 0)
        End Get
    End Property

    Public Property TarePercent() As Single
        Get
            Return m_TarePercent
        End Get
        Set(ByVal value As Single)
            m_TarePercent = value
        End Set
    End Property

    Public Property PulsesPerRev() As Integer
        Get
            Return m_PulsesPerRev
        End Get
        Set(ByVal Value As Integer)
            m_PulsesPerRev = Value
        End Set
    End Property
    Public Property FilterPeriod() As Integer
        Get
            Return m_FilterPeriod
        End Get
        Set(ByVal Value As Integer)
            m_FilterPeriod = Value
        End Set
    End Property

    Public Property SwathWidthInches() As Integer
        Get
            Return m_SwathWidthInches
        End Get
        Set(ByVal Value As Integer)
            m_SwathWidthInches = Value
        End Set
    End Property

    Public Property TargetWeight() As Integer
        Get
            Return m_TargetWeight
        End Get
        Set(ByVal Value As Integer)
            m_TargetWeight = Value
        End Set
    End Property

    Public Property TruckWeight() As Integer
        Get
            Return m_TruckWeight
        End Get
        Set(ByVal Value As Integer)
            m_TruckWeight = Value
        End Set
    End Property

    Public Property TruckLeft() As Integer
        Get
            Return m_TruckLeft
        End Get
        Set(ByVal value As Integer)
            m_TruckLeft = value
        End Set
    End Property

    Public ReadOnly Property RawWeight() As Integer
        Get
            Return m_RawWeight
        End Get

    End Property

    Public Property LoadID() As String
        Get
            Return CStr(m_LoadID)
        End Get
        Set(ByVal Value As String)
            ' CInt throws on a non-numeric string and rounds a fractional one to the nearest
            ' integer, halves to even.
            m_LoadID = CInt(Value)
        End Set
    End Property

    Public Property HarvesterID() As String
        Get
            Return m_HarvesterID
        End Get
        Set(ByVal Value As String)
            m_HarvesterID = Value
        End Set
    End Property

    Public Property Pass() As Integer
        Get
            Return m_Pass
        End Get
        Set(ByVal Value As Integer)
            m_Pass = Value
        End Set
    End Property

    Public Property LoadCount() As Integer
        Get
            Return m_LoadCount
        End Get
        Set(ByVal Value As Integer)
            m_LoadCount = Value
        End Set
    End Property

    Public ReadOnly Property CurrYield() As Single
        Get
            Return m_CurrYield
        End Get
    End Property

    Public ReadOnly Property IsRunning() As Boolean
        Get
            Return m_IsRunning
        End Get
    End Property

    Private Function FormatOneDecPoint(ByVal InNumber As Double) As Double
        ' Rounds through a string, using the current culture both ways. Example: 12.34 becomes
        ' 12.3.
        Return Convert.ToDouble(Format(InNumber, "##0.0"))
    End Function

#End Region

#Region "Main Calculations"
    '-2002-1210  updated to properly calculate the "on time" for each pulse
    '-2002-12-28 add code to calc on-time for ASAE Pulse Simulator
    '-2003-02-05  actually works!
    '-2003-06-19  piles calculations into dump into arrays
    '-2005-05-06  updates to use GPSFields and GK GIS as the automap and visualization platform
    '-2006-10-07  finalizes GIS usage
    '-2010-11-05  moves to use of SQL DB calls based on the GK Front End
    '-2015-06-03  moves to .Net and VB
    Public Sub YMDataArrived(ByVal YMReading As Single, ByVal RawVal As Single, ByVal CalFactor As Single, ByVal Interval As Integer, ByVal RPM As Integer, ByVal HeaderStatus As Integer)
        '-2010-11-19 Adds RawVal and CalFactor for debug writing

        m_IsRunning = True

        Dim i As Integer

        Dim TimeTot As Integer
        Dim TimI As Integer
        Dim TimIMinus2 As Integer

        ' m_TruckWeight is an Integer, so each reading is rounded as it is added; a reading below
        ' 0.5 lb adds nothing.
        m_TruckWeight += YMReading
        m_TruckLeft = m_TargetWeight - m_TruckWeight

        Dim RawLbsTot As Integer = 0

        m_CalFactor = CalFactor
        m_CalWeight = RawVal
        m_HeaderStatus = HeaderStatus
        ' Statuses other than 0 and 1 leave the harvest status as it was.
        Select Case HeaderStatus
            Case 0
                m_HarvestStatus = False
            Case 1
                m_HarvestStatus = True
        End Select

        ' Each reading is summed as it moves down a slot, so the oldest one drops out and the total
        ' holds the new reading and the RawFilterPeriod - 1 before it.
        ' RawLbsTot is an Integer and CInt rounds halves to even, so fractions are rounded away at
        ' every step.
        For i = RawFilterPeriod - 1 To 1 Step -1
            TimI = YMArray(i - 1).Time
            TimIMinus2 = YMArray(i).Time
            TimeTot = TimI - TimIMinus2 + TimeTot
            RawLbsTot = CInt(RawLbsTot + YMArray(i - 1).IndLbs)
            YMArray(i) = YMArray(i - 1)
        Next

        YMArray(0).IndLbs = YMReading

        RawLbsTot = CInt(YMReading + RawLbsTot)

        ' Divides by the fixed array length, so slots still empty after start-up count as zero.
        ' Example: a single 6 lb reading averages to 1 lb.
        Dim RawLbsAvg = CSng(RawLbsTot / RawFilterPeriod)

        m_RawWeight = CInt(RawLbsAvg)
        Dim ShortAvgLbsPerSec As Single
        ' Interval is in milliseconds. Example: a 3 lb average over 500 ms gives 6.0 lb/s. A zero
        ' or negative interval leaves the rate at 0.
        If Interval > 0 Then ShortAvgLbsPerSec = CSng(Math.Round(RawLbsAvg / (Interval / 1000), 1))

        ' YMReads comes from OpenField with m_FilterPeriod + 1 slots, so OpenField must run first
        ' and FilterPeriod must not grow afterwards. The last slot is never read.
        For i = m_FilterPeriod - 1 To 1 Step -1
            YMReads(i) = YMReads(i - 1)
        Next

        With YMReads(0)
            .LbsPerSec = ShortAvgLbsPerSec
            .ShaftRPM = RPM
        End With

        Dim LbsTot As Single
        Dim ShaftRPMTot As Single
        If YMReads Is Nothing Then
        Else
            For i = 0 To m_FilterPeriod - 1
                LbsTot += YMReads(i).LbsPerSec
                ShaftRPMTot = YMReads(i).ShaftRPM + ShaftRPMTot
            Next
        End If
        Dim AvgLbsPerSec As Single
        Dim AvgShaftRPM As Single

        ' Single division, so a FilterPeriod of zero yields NaN rather than an exception.
        AvgLbsPerSec = LbsTot / m_FilterPeriod
        AvgShaftRPM = RPM

        RaiseEvent YieldPulse(Me, Interval)

        m_ShaftRPM = RPM
        ' Tare comes off as a percentage. Example: 10.0 lb/s with 5 percent tare gives 9.5.
        m_LbsPerSec = CSng(Math.Round(AvgLbsPerSec - AvgLbsPerSec * (m_TarePercent / 100), 1))
    End Sub
    
    Public Sub CalcTimeBasedData(ByVal PosIn As MapDisplayControl.PositionObject)
        '2010-01-18 moves writes to every interval (1 sec?) and creates a speed threshold for writing to the yield layer and DB
        ' 2010-11-02 updates for use with the DB call for recording

        Dim HeaderCheck As Boolean = GetHeaderPositionFromHeaderStatusArray(m_LogStatusFromSwitch)
        m_LogStatusFromSwitch = HeaderCheck

        If PosIn Is Nothing Then Exit Sub 'don't process anything if the positon object is bad

        If m_IsRunning Then 'If the monitor is running

            Dim rec2 As YldRec2

            With rec2
                m_TruckLeft = m_TargetWeight - m_TruckWeight
                ' 1 mph is 17.6 inches per second, so this is the distance covered in one second,
                ' and each call is treated as one second of travel. Example: 5 mph gives 88
                ' inches, and with a 240-inch swath 88 × 240 / 144 / 43560 ≈ 0.00337 acres.
                m_DistTraveledInches = CSng(PosIn.Speed * 17.6)
                m_CurrArea = m_DistTraveledInches * m_SwathWidthInches / (144 * 43560) ' per foot acre AreaPerFoot = SwathAreaInSqInches / 144 / 43560

                ' Tare is taken off the whole truck weight and the result is converted to harvest
                ' units. The previous call's value is subtracted, so only this tick's increment is
                ' credited.
                Dim LoadWeightFull As Single = (m_TruckWeight - m_TruckWeight * (m_TarePercent / 100)) / m_HarvestUnitDivisor
                Dim LoadWeightChange As Double = LoadWeightFull - PrevTareTruckWeight 'current load weight minus the wieght up to this point

                ' This is stored on every call, including ticks not credited below, so weight
                ' gained while slow, below 1 lb/s or with the header up is never added to the load
                ' or field totals. NextTruck must reset it to zero along with the truck weight.
                PrevTareTruckWeight = LoadWeightFull 'store last LoadweightFull for comparision with next full weight wieght

                'header status is computed from the array of the last samples, so speed changes do not switch it off while the header is cutting
                If PosIn.Speed > 0.5 And m_LbsPerSec > 1 Then  'Speed > 0  keeps the stream from breaking when the monitor broke and tended to write zero with wierd yield values on the last pass
                    If HeaderCheck Then
                        NewPass = False
                        ' Yield is pounds per second over acres per second, divided into harvest
                        ' units. Example: 9.5 lb/s over 0.00337 acres is about 2820 lb/acre, or
                        ' about 1.41 with a divisor of 2000.
                        m_CurrYield = CSng(m_LbsPerSec / m_CurrArea / m_HarvestUnitDivisor)
                        m_LoadArea = m_LoadArea + m_CurrArea
                        ' The load weight accumulates in harvest units while the field weight
                        ' below is converted back to pounds. FieldAvgYld and NextTruck rely on
                        ' that split.
                        m_LoadWeight += LoadWeightChange

                        m_FieldArea = m_FieldArea + m_CurrArea
                        m_FieldWeight += LoadWeightChange * m_HarvestUnitDivisor
                        ' Uses the full tared load weight, including increments not credited, over
                        ' the credited area only.
                        m_LoadAvgYld = LoadWeightFull / m_LoadArea
                        m_FieldAvgYld = m_FieldWeight / m_FieldArea / m_HarvestUnitDivisor
                    Else
                        NewPass = True
                        m_CurrYield = 0
                    End If

                    Dim zeroTime As Date = Convert.ToDateTime("#1/1/1970 12:00:00 AM#")
                    Dim CurrentTime As Date = Convert.ToDateTime("#" & PosIn.TimeOfFix & "#")

                    Dim totalseconds As Long = DateDiff(DateInterval.Second, zeroTime, CurrentTime)

                    ' The totals above are updated whether or not there is a fix; only the record
                    ' and the map point need one.
                    If PosIn.GPSFix Then WriteDBRecWithSQL(_YieldTableName, PosIn)

                Else  'Speed < 1 mph
                    ' NewPass makes the counter advance once per stop. It counts on the first slow
                    ' or low-flow tick after a credited tick, and also on the first one after
                    ' start-up. Header-up ticks at speed set NewPass without counting.
                    If NewPass Then
                    Else
                        m_Pass = m_Pass + 1
                        NewPass = True
                    End If
                    GC.Collect(2)
                    GC.WaitForPendingFinalizers()
                End If

            End With

        End If


    End Sub

    ''' <summary>
    ''' Hysteresis over the last FlowDelayTime header readings. The result turns on only when every
    ''' slot is true, turns off only when every slot is false, and otherwise keeps CurrentStatus.
    ''' Example with three slots: T,T,F keeps the previous value.
    ''' </summary>
    Private Function GetHeaderPositionFromHeaderStatusArray(ByVal CurrentStatus As Boolean) As Boolean
        Dim i As Integer
        Dim TotalTrueVals As Integer

        'Array moves values back to counter for lag time in any updates
        For i = m_FlowDelayTime - 1 To 1 Step -1
            ' Counting happens after the shift, so slots 1 and up hold previous readings and slot
            ' 0 takes the new one.
            HeaderSwitchReads(i) = HeaderSwitchReads(i - 1)
            If HeaderSwitchReads(i) = True Then TotalTrueVals += 1
        Next

        'Adds the newest value to the array; counter totals up the values for the final check
        HeaderSwitchReads(0) = m_HarvestStatus
        If HeaderSwitchReads(0) = True Then TotalTrueVals += 1

        'If all of the values are true, set to true; if none are, set to false; otherwise keep the current status
        If TotalTrueVals = HeaderSwitchReads.Length Then
            Return True
        ElseIf TotalTrueVals = 0 Then
            Return False
        Else
            Return CurrentStatus
        End If

    End Function

    Private Sub WriteDBRecWithSQL(ByVal TableName As String, ByVal PosIn As MapDisplayControl.PositionObject)
        '08-02-2011 adds HeaderStat into the table
        Dim YieldMapIntToDraw As System.Drawing.Color

        Dim sqlconn As New OleDbConnection(CNString)
        Dim sqlstring As String
        Dim sqlValString As String
        sqlstring = "INSERT INTO `" & TableName & "` " + _
        "(`Latitude`, `Longitude`, `Speed`, `Heading`,`HeaderStat`, `Yield`, `Altitude`, `HarvTime`, `HarvDate`," + _
        " `HDOP`, `GPSStatus`, `ShaftRPM`, `RawWeight`, `CalWeight`, `CalFactor`, `Pass`, `LoadID`, `HarvesterID`," + _
        " `LbsPerSecond`, `DistanceInches`, `SwathInches`, `TarePercent`, `Variety`) "
        Dim ThisRow As YldRec2
        sqlconn.Open()
        With ThisRow
            With PosIn
                Dim HarvDate As String = AccessDate(PosIn.DateOfFix)
                ' Only hours and minutes are written, so points within the same minute share a
                ' HarvTime.
                Dim HarvTime As String = .DateOfFix.Hour.ToString() & ":" & .DateOfFix.Minute.ToString
                ' Numbers are joined into the statement with current-culture formatting, so the
                ' statement relies on a period as the decimal separator.
                sqlValString = "VALUES (" & .GPSLat & "," & .GPSLon & "," & .Speed & "," & .Heading & "," & m_HeaderStatus & "," & _
                               m_CurrYield & "," & .GPSAltitude & ",#" & HarvTime & "#,#" & HarvDate & "#,"
                sqlValString = sqlValString & .HDOP & "," & .GPSStatusInt & "," & m_ShaftRPM & "," & m_RawWeight & "," & m_CalWeight & "," & _
                                              m_CalFactor & "," & m_Pass & "," & m_LoadID & ",?," & m_LbsPerSec & ","
                sqlValString = sqlValString & m_DistTraveledInches & "," & m_SwathWidthInches & "," & m_TarePercent & "," & m_Variety & ")"
            End With
        End With
        Dim sqlCmd As String = sqlstring + sqlValString
        Dim sqlCommand As New OleDbCommand

        sqlCommand.Connection = sqlconn
        sqlCommand.CommandText = sqlCmd
        ' OLE DB binds parameters by position, so this fills the single ? in the HarvesterID slot.
        ' Nothing is sent as an empty string.
        sqlCommand.Parameters.AddWithValue("HarvesterID", If(m_HarvesterID, String.Empty))

        Dim records = sqlCommand.ExecuteNonQuery()
        ' FileWrite fires only when the insert added a row.
        If records > 0 Then
            RaiseEvent FileWrite(Me, Nothing)
        End If

        sqlconn.Close()

        ' _YieldLTL and _YieldLayer are created in LoadMapFromDataTable, so the map must be loaded
        ' before the first write.
        With _YieldLTL
            .LayerStats.AddValue(m_CurrYield, 1)
            YieldMapIntToDraw = .FindColor(m_CurrYield)
        End With

        Dim NewIndexes As New List(Of Integer)
        Dim YieldPoint As New GK_PointZ
        With YieldPoint
            ReDim .Vertices(0)
            .ObjType = Structures.DrawObjectType.PointZ
            .Vertices(0).X = PosIn.GPSEasting
            .Vertices(0).Y = PosIn.GPSNorthing
            .Vertices(0).Z = m_CurrYield
            .CalcDrawingObjectExtents()
            .PenWidth = 1
            .LineColor = YieldMapIntToDraw
            .FillColor = YieldMapIntToDraw
            .Selected = False
            .PointSize = _YieldLayer.CurrPointSize
        End With
        _YieldLayer.Add(YieldPoint)
        NewIndexes.Add(_YieldLayer.Count - 1)
        ' Only the index of the point just added is handed to the map.
        _BoundMap.ItemsToDrawOnCursorMove(_YieldLayer.LayerName, NewIndexes)
        _YieldLayer.IsDirty = False

    End Sub

    ''' <summary>
    ''' Builds the table name from field, crop and harvester and resets the flow history. It then
    ''' resumes field totals from FieldStats and numbers the next load as LoadCount + 1.
    ''' </summary>
    Public Sub OpenField()
        'Needs Field Information; creates appropriate file paths and names
        _YieldTableName = m_FieldID & "_" & m_CropID & "_" & m_HarvesterID & "_TCYM" 'Sets to Weight/Field/Harvester

        ReDim YMReads(m_FilterPeriod)

        m_IsRunning = True
        Dim FieldStatsTableAdapter As New YieldMonDataSetTableAdapters.FieldStatsTableAdapter
        Dim FieldStatsMTRecord As YieldMonDataSet.FieldStatsDataTable
        Dim FieldStatsRow As YieldMonDataSet.FieldStatsRow
        FieldStatsMTRecord = FieldStatsTableAdapter.GetFieldStatsByFieldID(Trim(m_FieldID))

        ' The new row exists only in memory here; NextTruck saves it.
        If FieldStatsMTRecord.Rows.Count = 0 Then  ' create a record for this field ID
            FieldStatsRow = FieldStatsMTRecord.NewRow()
            FieldStatsMTRecord.Rows.Add(FieldStatsRow)
            FieldStatsRow.FieldID = Trim(m_FieldID)
        Else
            FieldStatsRow = DirectCast(FieldStatsMTRecord.Rows.Item(0), YieldMonDataSet.FieldStatsRow)
            m_LoadCount = FieldStatsRow.LoadCount
            m_FieldWeight = FieldStatsRow.TotalWeight
            m_FieldArea = FieldStatsRow.TotalArea
            ' Double division, so a stored area of zero gives NaN or Infinity rather than an
            ' exception.
            m_FieldAvgYld = m_FieldWeight / m_FieldArea / m_HarvestUnitDivisor
            m_Pass = FieldStatsRow.PassCount

        End If
        m_LoadID = m_LoadCount + 1

        If Not _MapLoaded Then LoadMapFromDataTable(_YieldTableName)

    End Sub

    Public Sub LoadMapFromDataTable(ByVal TableName As String)

        Dim YieldDBString As String = ""
        Dim sqlConn As OleDbConnection
        Dim RecAdapter As OleDbDataAdapter
        Dim RecData As DataSet
        Dim SQLCmd As OleDbCommand

        Dim PtColor As System.Drawing.Color

        If Not _YieldLayer Is Nothing Then
            _YieldLayer.IsDirty = False
        End If

        _BoundMap.ClearMap()

        _BoundMap.AddDrawingLayer(YieldMapName)
        _YieldLayer = _BoundMap.GetAccessToDrawing(YieldMapName)
        _YieldLayer.DrawWithWorldSize = True

        ' Row count times row width in inches, converted to feet. Example: 2 rows of 30 inches
        ' give 5 feet.
        _YieldLayer.PointWorldSize = YMSet.RowCount * YMSet.RowWidth / 12 'inches to feet

        _YieldLTL = New LiveThematicLayer(_YieldLayer, "Rainbow.COL_TAB", 100, CDbl(YMSet.LowEndColorBarVal), CDbl(YMSet.HighEndColorBarVal))

        'Open DB Connection
        Dim datatable As DataTable
        Try
            sqlConn = New OleDbConnection(CNString)
            sqlConn.Open()
            YieldDBString = "SELECT * FROM [" & TableName & "]"
            SQLCmd = New OleDbCommand(YieldDBString, sqlConn)
            SQLCmd.CommandTimeout = 30
            RecAdapter = New OleDbDataAdapter
            RecData = New DataSet
            RecAdapter.SelectCommand = SQLCmd

            RecAdapter.Fill(RecData, TableName)

            ' Tables without HeaderStat get the column added, so the insert in WriteDBRecWithSQL,
            ' which names it, can succeed.
            If Not RecData.Tables(TableName).Columns.Contains("HeaderStat") Then
                AddHeaderStatToYieldTable(TableName)
                RecAdapter.SelectCommand = SQLCmd
                RecAdapter.Fill(RecData, TableName)
            Else
            End If

            datatable = RecData.Tables(TableName)

        Catch ex As Exception
            datatable = Nothing
            DisplayOleDbErrorCollection(ex)  ' to display error messages


        End Try
        ' After a failed read the map is still cleared, scaled and drawn, only empty.
        If datatable IsNot Nothing AndAlso datatable.Rows.Count > 0 Then 'fill thematic Layers
            For Each row As DataRow In datatable.Rows
                With _YieldLTL
                    .LayerStats.AddValue(CDbl(row("Yield")), 1)
                    PtColor = .FindColor(CDbl(row("Yield")))

                End With

                Dim tempLat As Double = row("Latitude")
                Dim tempLong As Double = row("Longitude")
                modPublic.ConvertGeotoUTM(tempLong, tempLat, mUTMZone)

                Dim StoredPoint As New GK_PointZ
                With StoredPoint
                    ReDim .Vertices(0)
                    .ObjType = Structures.DrawObjectType.PointZ
                    .Vertices(0).X = tempLong
                    .Vertices(0).Y = tempLat
                    .Vertices(0).Z = CDbl(row("Yield"))
                    .CalcDrawingObjectExtents()
                    .PenWidth = 1
                    .LineColor = PtColor
                    .FillColor = PtColor
                    .Selected = False
                    .PointSize = _YieldLayer.CurrPointSize
                End With
                _YieldLayer.Add(StoredPoint)

            Next
        End If
        _BoundMap.ScaleToExtents()
        _BoundMap.DrawMap()
        _MapLoaded = True
        _YieldLayer.IsDirty = False
    End Sub

    Private Sub AddHeaderStatToYieldTable(ByVal TableName As String)
        Dim sqlConn As New OleDbConnection
        sqlConn.ConnectionString = CNString
        sqlConn.Open()
        Dim cmdString As String = "ALTER TABLE [" + TableName + "] ADD COLUMN HeaderStat int"
        Dim sqlCmd As New OleDbCommand(cmdString, sqlConn)
        sqlCmd.CommandText = cmdString
        sqlCmd.CommandType = CommandType.Text
        sqlCmd.ExecuteNonQuery()
        sqlConn.Close()
    End Sub

    Public Sub CloseField()
        m_IsRunning = False
        NextTruck()
        If Not _YieldLayer Is Nothing Then
            _YieldLayer.IsDirty = False
        End If
    End Sub

    Public Sub NextTruck()
        ' An empty truck leaves every counter untouched, so a second call in a row saves nothing.
        If m_TruckWeight > 0 Then

            'Needs to write out the Load Information into the FieldStats and Loads tables of the DB
            Dim FieldStatsTableAdapter As New YieldMonDataSetTableAdapters.FieldStatsTableAdapter
            Dim FieldStatsMTRecord As YieldMonDataSet.FieldStatsDataTable
            Dim FieldStatsRow As YieldMonDataSet.FieldStatsRow

            FieldStatsMTRecord = FieldStatsTableAdapter.GetFieldStatsByFieldID(Trim(m_FieldID))
            If FieldStatsMTRecord.Rows.Count = 0 Then  ' create a record for this field ID
                FieldStatsRow = FieldStatsMTRecord.NewRow()
                FieldStatsMTRecord.Rows.Add(FieldStatsRow)
                FieldStatsRow.FieldID = Trim(m_FieldID)
            Else
                FieldStatsRow = DirectCast(FieldStatsMTRecord.Rows.Item(0), YieldMonDataSet.FieldStatsRow)
            End If
            ' The stored ID is trimmed but m_FieldID is not, so a field ID with surrounding spaces
            ' never matches and the totals are not saved.
            If Trim(FieldStatsRow.FieldID) = m_FieldID Then 'it's a match
                ' The load being saved is counted, so after a restart LoadID = LoadCount + 1 numbers the next one.
                FieldStatsRow.LoadCount = m_LoadCount + 1
                FieldStatsRow.TotalWeight = CSng(m_FieldWeight)
                FieldStatsRow.TotalArea = CSng(m_FieldArea)
                FieldStatsRow.PassCount = m_Pass
                FieldStatsTableAdapter.Update(FieldStatsMTRecord)
            End If

            Dim LoadInfoTA As New YieldMonDataSetTableAdapters.LoadsTableAdapter
            Dim LoadMTData As New YieldMonDataSet.LoadsDataTable
            ' Loads with no credited area are skipped unless WriteLoadWithZeroArea is set. The
            ' load counter still advances either way.
            If m_LoadArea > 0 Or YMSet.WriteLoadWithZeroArea Then
                m_LoadID = m_LoadCount + 1 'rewrite the current loadid with the right number
                ' Truck weight is rounded to the nearest 10 lb, halves to even. Example: 12345
                ' gives 1234.5, which rounds to 1234 and is written as 12340.
                LoadInfoTA.Insert(m_FieldID, m_HarvesterID, m_LoadID, m_TruckID, CSng(m_LoadWeight), CSng(m_LoadArea), Now, CInt(Math.Round(m_TruckWeight / 10)) * 10, CSng(m_LoadAvgYld), 0)
                LoadInfoTA.Update(LoadMTData)
            End If
            m_LoadCount = m_LoadCount + 1 'Increment load counter
            m_LoadID = m_LoadCount + 1 ' the rows that follow belong to the next load
            ' The pass counter also advances with every completed load.
            m_Pass = m_Pass + 1 ' increments the pass counter when a load is completed
            m_LoadWeight = 0
            m_LoadArea = 0
            m_LoadAvgYld = 0
            m_TruckWeight = 0
            ' Reset with the truck so the next load's first increment is measured from an empty
            ' truck.
            PrevTareTruckWeight = 0
        End If
    End Sub

    ''' <summary>
    ''' Zero-pads day and month to two digits and returns year-month-day. Example: month 6 becomes
    ''' 06.
    ''' </summary>
    Private Function AccessDate(ByVal dateandtime As Date) As String
        Dim d As String = dateandtime.Day
        If Len(d) = 1 Then d = "0" & d
        Dim m As String = dateandtime.Month
        If Len(m) = 1 Then m = "0" & m
        Dim y As String = dateandtime.Year
        Return y & "-" & m & "-" & d
    End Function

    ''' <summary>
    ''' Shows one blocking message box per error in the collection.
    ''' </summary>
    Public Sub DisplayOleDbErrorCollection(ByVal myException As OleDbException)
        Dim i As Integer

        For i = 0 To myException.Errors.Count - 1
            MessageBox.Show("Index #" & i.ToString() & ControlChars.Cr & _
                            "Message: " & myException.Errors(i).Message & ControlChars.Cr & _
                            "Native: " & myException.Errors(i).NativeError.ToString() & ControlChars.Cr & _
                            "Source: " & myException.Errors(i).Source & ControlChars.Cr & _
                            "SQL: " & myException.Errors(i).SQLState & ControlChars.Cr)
        Next i
    End Sub


#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

End Class
