''' <summary>
''' Main window of a truck-based crop yield monitor. It loads settings and the Access database,
''' restores the last field, crop and variety, and on start opens a GPS receiver and the yield
''' monitor's serial port. A background thread reads STX-delimited records from the port, parses raw
''' and calibrated weights, header state and shaft timing, and posts each record to UpdateYield on
''' the UI thread, which hands it to the YMProcs instance. GPS positions arrive through GPSIn, which
''' moves the map and drives time-based yield and the field and load totals. LoadSettings must run
''' before any start, because it sets the data folder, connection string and database path that
''' every table operation here relies on.
''' </summary>
Public Class frmMain
    ''' <summary>
    ''' ReadYieldMon declares a local with the same name, so its interval timing neither reads nor
    ''' writes this field.
    ''' </summary>
    Dim LastReadTime As Integer

    ''' <summary>
    ''' Set True whenever a position arrives in GPSIn and on a start that launches the receiver. Set
    ''' False on a start that finds the map's GPS already running, and on stop.
    ''' </summary>
    Public IAmUsingGPS As Boolean = True

#Region "YieldMon Properties, Events"

    ''' <summary>
    ''' Declared WithEvents so its YieldPulse and FileWrite events reach the handlers below. It is
    ''' created in frmMain_Load before LoadSettings, which assigns its database path.
    ''' </summary>
    Private WithEvents YieldMon As YMProcs
    Private m_UTMZone As Integer
    Private _MDBName As String
    ''' <summary>
    ''' Configured and opened on start, read only by the ReadYieldMon thread, and closed on stop, on
    ''' exit and when the form closes.
    ''' </summary>
    Private WithEvents YMCommPort As New IO.Ports.SerialPort
    ''' <summary>
    ''' Written by the reader thread for each record. It is 0 when a comma record's third field
    ''' begins with 0, and 1 otherwise, including comma records without a third field and
    ''' single-value records.
    ''' </summary>
    Private HeaderStatus As Integer
    ''' <summary>
    ''' Started only after the port opens successfully, and ended only by Abort on stop or exit.
    ''' </summary>
    Private YMThread As System.Threading.Thread
    Private Loading As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub
#End Region

#Region "Keypress Handling"
    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Enter or Space closes out the current truck, moves to the next one and then sounds a
        ' ding.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Space Then
            YieldMon.NextTruck()
            BeepDing()
        End If

    End Sub
#End Region

#Region "Form Loading/Closing, Settings"
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim AppData As String
        AppData = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)

        ' Combining a one-element array returns that element unchanged, so this is the common
        ' application data folder itself.
        AllUsersAppDataRoot = System.IO.Path.Combine(New String() {System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)})

        ' Below is the Front End App Dir
        Dim DataDirPath As String = System.IO.Path.Combine(AppData, "Fieldline Systems, Inc")
        Dim YMDir As String = System.IO.Path.Combine(DataDirPath, "Truck Crop Yield")
        Dim DDir As New IO.DirectoryInfo(YMDir)
        If Not DDir.Exists Then
            ' The folder is created on first run so LoadYMSettings can build its settings path
            ' under it.
            DDir.Create()
        End If
        AllUsersApplicationData = DDir.FullName

        ' YieldMon must exist before LoadSettings runs, because LoadSettings sets its MDBFile and,
        ' through the restored field, its map and totals.
        YieldMon = New YMProcs
        UOMConvert = New RalbeFen.UOM
        GPS1 = New GPSReader
        MDC1.LicenseString = "YOUR_MDC_LICENSE_KEY"
        ' Map Options that need to be set automatically - At design time it creates issues (Images Draw off screen). 
        MDC1.BackColor = Color.Black
        ' Assign References so that the YieldMon class knows about gps/mdc/ and more importantly the gis layers that need to be marked
        YieldMon.BoundMap = MDC1
        ' YMSet is filled inside LoadSettings, so the map's zone can only be read from it after
        ' this call.
        LoadSettings()
        MDC1.UTMZone = YMSet.UTMZone
        mUTMZone = YMSet.UTMZone
    End Sub


    ''' <summary>
    ''' Reads settings from Settings\TCYMConfig.xml under the app data folder. When that file is
    ''' absent, it copies the older application settings into a new YMSettings, saves it to that
    ''' path and returns it, so later starts take the XML branch. A file that fails to deserialize
    ''' returns Nothing.
    ''' </summary>
    Private Function LoadYMSettings() As YMSettings
        ' Load the Settings File
        Dim DDir As New IO.DirectoryInfo(AllUsersApplicationData)
        If Not DDir.Exists Then
            DDir.Create()
        End If

        Dim XMLPath As String = System.IO.Path.Combine(DDir.FullName, "Settings", "TCYMConfig.xml")

        Dim XMLFile As New IO.FileInfo(XMLPath)

        If XMLFile.Exists Then
            Dim FS As IO.FileStream
            Dim xmls As New Xml.Serialization.XmlSerializer(GetType(YMSettings))
            FS = New IO.FileStream(XMLPath, IO.FileMode.Open)
            Try
                LoadYMSettings = DirectCast(xmls.Deserialize(FS), YMSettings)
                LoadYMSettings.XMLFileName = XMLPath
                ' The stream is closed on both the success and the failure path, so the file
                ' handle is released either way.
                FS.Close()
            Catch ex As Exception
                FS.Close()
                LoadYMSettings = Nothing
            End Try

        Else
            Dim Settings As New YMSettings

            With My.Settings
                Settings.BaudRate = .BaudRate
                Settings.DataBits = .DataBits
                Settings.GPSPort = .GPSPort
                Settings.HarvesterID = .HarvesterID
                Settings.HighEndColorBarVal = .HighEndColorBarVal
                ' The last crop is not carried over, so the first start after this copy selects
                ' the first crop in the list.
                Settings.LastLoadedCrop = ""
                Settings.LastLoadedField = .LastLoadedField
                Settings.LastVarietyUsed = .LastVarietyUsed
                Settings.LowEndColorBarVal = .LowEndColorBarVal
                Settings.MapPath = .MapPath
                Settings.MarkWithoutDiff = .MarkWithoutDiff
                ' The database path is built from the map folder copied from the older settings.
                Settings.MDBFile = IO.Path.Combine(Settings.MapPath, "LorleVel.mdb")
                Settings.MinGPSQualityForMark = .MinGPSQualityForMark

                Settings.ParityBits = .ParityBits
                Settings.RowCount = .RowCount
                Settings.RowWidth = .RowWidth
                Settings.Slot0Index = .Slot0Index
                Settings.Slot1Index = .Slot1Index
                Settings.Slot2Index = .Slot2Index
                Settings.Slot3Index = .Slot3Index
                Settings.Slot4Index = .Slot4Index
                Settings.StopBits = .StopBits
                Settings.TarePercent = .TarePercent
                Settings.UTMZone = .UTMZone
                Settings.WriteLoadWithZeroArea = .WriteLoadWithZeroArea

                Settings.YieldMonConnectionString = .YieldMonConnectionString
                Settings.YieldMonSerPort = .YieldMonSerPort
                Settings.YMDelayTime = .YMDelayTime
                Settings.YMFilterPeriod = .YMFilterPeriod
            End With
            Settings.XMLFileName = XMLPath
            Settings.Save()
            MessageBox.Show("Settings are being stored using a new method in 3.2.0." & vbCrLf & "Please Check the GPS and Yield Monitor Settings.")
            Return Settings
        End If

    End Function

    ''' <summary>
    ''' Loads the settings and makes sure the data folder exists. It then builds the Jet connection
    ''' string, creates and seeds the database when it is missing, upgrades the Loads table, fills
    ''' the bound tables and restores the last selections. It runs at form load and again after the
    ''' settings dialog closes.
    ''' </summary>
    Private Sub LoadSettings()
        Dim ctl As MDBUtils = New MDBUtils

        ' Loading suppresses the crop and field handlers while the tables fill and the last
        ' selections are restored. The restored crop and field are then applied once, so the
        ' field's yield table is named with its crop.
        Loading = True
        YMSet = LoadYMSettings()
        ' "NotSet" marks a map folder that has never been chosen. The user is asked for one, and
        ' it is saved only on OK. On cancel, YDataDIR keeps whatever value it already held.
        If YMSet.MapPath = "NotSet" Then
            With FolderBrowserDialog1
                .ShowNewFolderButton = True
                .RootFolder = Environment.SpecialFolder.MyComputer
                Dim result As DialogResult = .ShowDialog()

                If result = Windows.Forms.DialogResult.OK Then
                    YMSet.MapPath = FolderBrowserDialog1.SelectedPath
                    YMSet.Save()
                End If
            End With
        End If
        ' A folder chosen above is used at once, so the database is made there and not in the working folder.
        If YMSet.MapPath <> "NotSet" Then
            YDataDIR = YMSet.MapPath
            ' A trailing backslash is required because the file paths below are built by
            ' concatenation, such as YDataDIR & "LorleVel.mdb".
            If Not YDataDIR.EndsWith("\") Then YDataDIR = YDataDIR & "\"
            If Not IO.Directory.Exists(YDataDIR) Then
                IO.Directory.CreateDirectory(YDataDIR)
            End If

        End If

        ' Engine Type=5 selects the Jet 4.0 file format. Every create, insert and alter method
        ' here opens its connection from this same string.
        CNString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & YDataDIR & "LorleVel.mdb; Jet OLEDB:Engine Type=5"

        ' Lets any connection string that uses the |DataDirectory| placeholder resolve to the map
        ' folder.
        AppDomain.CurrentDomain.SetData("DataDirectory", YDataDIR)
        Application.DoEvents()
        m_UTMZone = YMSet.UTMZone
        ' The stored yield is mapped below (restoring the last field), so the map's zone is set first.
        mUTMZone = YMSet.UTMZone
        ' A new database gets its tables and the three default crops. An existing file is left
        ' untouched here.
        If Not System.IO.File.Exists(YDataDIR & "LorleVel.mdb") Then
            CreateDataBase()
            InsertCrops()
        End If
        _MDBName = IO.Path.Combine(YDataDIR, "LorleVel.mdb")
        YieldMon.MDBFile = _MDBName

        Dim Tables As ArrayList = ctl.GetTableListFromAccess(YieldMon.MDBFile)

        Try
            Dim SWCon As New OleDb.OleDbConnection
            Dim SWCmd As OleDb.OleDbCommand
            Dim SWDataAdapter As OleDb.OleDbDataAdapter
            Dim SWDataSet As System.Data.DataSet
            Dim SWQuery As String
            SWQuery = ""
            SWCon = New OleDb.OleDbConnection(CNString)
            SWCon.Open()

            SWQuery = "SELECT * FROM [Loads]"

            SWCmd = New OleDb.OleDbCommand(SWQuery, SWCon)
            SWCmd.CommandTimeout = 30
            SWDataAdapter = New OleDb.OleDbDataAdapter
            SWDataSet = New System.Data.DataSet
            SWDataAdapter.SelectCommand = SWCmd
            SWDataAdapter.Fill(SWDataSet, "Loads")
            ' Schema upgrade for older files. A Loads table without GrossWeight gets GrossWeight,
            ' LoadAverageYld and SugarPerc together. One that has GrossWeight but lacks SugarPerc
            ' gets only SugarPerc. Tables made by CreateLoadsDatabase already hold all three and
            ' skip both branches.
            If Not SWDataSet.Tables("Loads").Columns.Contains("GrossWeight") Then
                AddNewColumnsToLoadsTable()
            ElseIf Not SWDataSet.Tables("Loads").Columns.Contains("SugarPerc") Then
                AddSugarPercColumnToLoadsTable()
            End If
        Catch ex As Exception
            DisplayOleDbErrorCollection(DirectCast(ex, OleDb.OleDbException))
        End Try
        Application.DoEvents()

        ' These fills happen while Loading is True, so the selection changes they cause do not yet
        ' rebuild the map or reapply the crop.
        Me.VarietiesTableAdapter.Fill(Me.YieldMonDataSet.Varieties)
        Me.FieldsTableAdapter.Fill(Me.YieldMonDataSet.Fields)
        Me.CropTableAdapter.Fill(Me.YieldMonDataSet.Crop)
        Me.TrucksTableAdapter.Fill(Me.YieldMonDataSet.Trucks)
        If YMSet.LastLoadedField <> "" Then
            ' FindString returns -1 when the saved name is no longer listed, which leaves the
            ' combo box with no selection. An empty list is not touched.
            If ComboBoxFields.Items.Count > 0 Then ComboBoxFields.SelectedIndex = ComboBoxFields.FindString(YMSet.LastLoadedField)
        Else
            If ComboBoxFields.Items.Count > 0 Then ComboBoxFields.SelectedIndex = 0
        End If
        If YMSet.LastLoadedCrop <> "" Then
            If ComboBoxCrops.Items.Count > 0 Then ComboBoxCrops.SelectedIndex = ComboBoxCrops.FindString(YMSet.LastLoadedCrop)
        Else
            If ComboBoxCrops.Items.Count > 0 Then ComboBoxCrops.SelectedIndex = 0
        End If
        If YMSet.LastVarietyUsed <> "" Then
            If ComboBoxVariety.Items.Count > 0 Then ComboBoxVariety.SelectedIndex = ComboBoxVariety.FindString(YMSet.LastVarietyUsed)
        Else
            If ComboBoxVariety.Items.Count > 0 Then ComboBoxVariety.SelectedIndex = 0
        End If
        Loading = False
        UpdateCropInfo(Trim(ComboBoxCrops.Text))
        ComboBoxFields_SelectedIndexChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Creates the .mdb file through a late-bound ADOX catalog and then adds the six tables. Each
    ''' Create method opens its own connection from CNString, so the file has to exist before any of
    ''' them runs.
    ''' </summary>
    Private Sub CreateDataBase()
        ' First Check to see if the LorleVel database exists in the Map Directory
        Dim Cat As Object
        Cat = CreateObject("ADOX.catalog")
        If Not System.IO.File.Exists(YDataDIR & "LorleVel.mdb") Then
            Cat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & YDataDIR & "LorleVel.mdb; Jet OLEDB:Engine Type=5")
            If Not Cat Is Nothing Then
                CreateCropsTable()
                CreateFieldsTable()
                CreateVarietyTable()
                CreateTrucksTable()
                CreateLoadsDatabase()
                CreateFieldInfoDatabase()
            End If
            ' Closing the catalog's connection releases the new file before InsertCrops opens it
            ' again.
            If TypeOf Cat.ActiveConnection Is ADODB.Connection Then Cat.ActiveConnection.Close()
            Cat = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Seeds three default crops, each with 2000 as LbsUnitDiv and 3 as TarePercen. The divisor
    ''' turns pounds into harvest units for display: 40000 lb / 2000 gives 20.0.
    ''' </summary>
    Private Sub InsertCrops()
        ' Create Database to Track Data
        Dim oCon As New OleDb.OleDbConnection
        oCon.ConnectionString = CNString
        oCon.Open()
        Dim SQLQ As String
        SQLQ = "INSERT INTO `Crop` (`CropName`,`HarvUnit`, `LbsUnitDiv`, `TarePercen`) VALUES ('Beets', 'Ton', 2000, 3)"
        Dim OleCmd As New OleDb.OleDbCommand(SQLQ, oCon)
        OleCmd.CommandText = SQLQ
        OleCmd.CommandType = CommandType.Text
        OleCmd.ExecuteNonQuery()
        SQLQ = "INSERT INTO `Crop` (`CropName`,`HarvUnit`, `LbsUnitDiv`, `TarePercen`) VALUES ('Potatoes', 'cwt', 2000, 3)"
        OleCmd = New OleDb.OleDbCommand(SQLQ, oCon)
        OleCmd.CommandText = SQLQ
        OleCmd.CommandType = CommandType.Text
        OleCmd.ExecuteNonQuery()
        SQLQ = "INSERT INTO `Crop` (`CropName`, `HarvUnit`, `LbsUnitDiv`, `TarePercen`) VALUES ('Edible Beans', 'cwt', 2000, 3)"
        OleCmd = New OleDb.OleDbCommand(SQLQ, oCon)
        OleCmd.CommandText = SQLQ
        OleCmd.CommandType = CommandType.Text
        OleCmd.ExecuteNonQuery()
        oCon.Close()
    End Sub

    ''' <summary>
    ''' Creates one yield point table per field, crop and harvester, with a name like
    ''' "North40_Beets_H1_TCYM". Removing "]" stops the name from closing the bracketed identifier
    ''' early. Jet raises an error if the table already exists, which is why both callers check
    ''' first.
    ''' </summary>
    Private Sub CreateYieldTable(ByVal TableName As String)
        Dim SWCon As New OleDb.OleDbConnection
        SWCon.ConnectionString = CNString
        SWCon.Open()

        Dim SWQuery As String
        SWQuery = "Create Table [" & TableName.Replace("]", "") & "] (ID int IDENTITY(1,1),Latitude Double, Longitude Double, Speed Single, Heading Single, Yield Single, HeaderStat Int, Altitude Single, HarvTime Date, HarvDate Date, HDOP Single, GPSStatus Int, ShaftRPM Int, RawWeight Int, CalWeight Int, CalFactor Single, Pass int, LoadID Int, HarvesterID nchar(5), LbsPerSecond Single, DistanceInches int, SwathInches int, TarePercent Single, Variety int) "
        Dim OleCmd As New OleDb.OleDbCommand(SWQuery, SWCon)
        OleCmd.CommandText = SWQuery
        OleCmd.CommandType = CommandType.Text
        OleCmd.ExecuteNonQuery()

        SWCon.Close()
    End Sub

    ''' <summary>
    ''' Adds the HeaderStat column to an existing yield table. The ALTER fails if that column is
    ''' already there.
    ''' </summary>
    Private Sub AddHeaderStatToYieldTable(ByVal TableName As String)
        ' Add row HeaderStat to Table
        Dim SWCon As New OleDb.OleDbConnection
        SWCon.ConnectionString = CNString
        SWCon.Open()

        Dim SWQuery As String
        SWQuery = "ALTER TABLE [" & TableName.Replace("]", "") & "] ADD COLUMN HeaderStat int"
        Dim OleCmd As New OleDb.OleDbCommand(SWQuery, SWCon)
        OleCmd.CommandText = SWQuery
        OleCmd.CommandType = CommandType.Text
        OleCmd.ExecuteNonQuery()

        SWCon.Close()
    End Sub

    ''' <summary>
    ''' CropName is the key UpdateCropInfo searches on. LbsUnitDiv and TarePercen become YieldMon's
    ''' harvest unit divisor and tare.
    ''' </summary>
    Private Sub CreateCropsTable()
        ' Create Database to Track Data
        Dim oCon As New OleDb.OleDbConnection
        oCon.ConnectionString = CNString
        oCon.Open()
        Dim SQLQ As String
        SQLQ = "Create Table Crop(ID int IDENTITY (1,1) PRIMARY KEY,CropName nchar(20),HarvUnit nchar(20),LbsUnitDiv Single, TarePercen Single)"
        Dim OleCmd As New OleDb.OleDbCommand(SQLQ, oCon)
        OleCmd.CommandText = SQLQ
        OleCmd.CommandType = CommandType.Text
        OleCmd.ExecuteNonQuery()
        oCon.Close()
    End Sub

    Private Sub CreateFieldsTable()
        ' Create Database to Track Data
        Dim oCon As New OleDb.OleDbConnection
        oCon.ConnectionString = CNString
        oCon.Open()
        Dim SQLQ As String
        SQLQ = "Create Table Fields(ID int IDENTITY (1,1) PRIMARY KEY,FieldID nchar(25))"
        Dim OleCmd As New OleDb.OleDbCommand(SQLQ, oCon)
        OleCmd.CommandText = SQLQ
        OleCmd.CommandType = CommandType.Text
        OleCmd.ExecuteNonQuery()
        oCon.Close()
    End Sub

    Private Sub CreateVarietyTable()
        ' Create Database to Track Data
        Dim oCon As New OleDb.OleDbConnection
        oCon.ConnectionString = CNString
        oCon.Open()
        Dim SQLQ As String
        SQLQ = "Create Table Varieties(ID int IDENTITY (1,1) PRIMARY KEY,VarietyID nchar(25))"
        Dim OleCmd As New OleDb.OleDbCommand(SQLQ, oCon)
        OleCmd.CommandText = SQLQ
        OleCmd.CommandType = CommandType.Text
        OleCmd.ExecuteNonQuery()
        oCon.Close()
    End Sub

    ''' <summary>
    ''' Net_Weight is the truck's target load, copied to YieldMon.TargetWeight when that truck is
    ''' selected.
    ''' </summary>
    Private Sub CreateTrucksTable()
        Dim oCon As New OleDb.OleDbConnection
        oCon.ConnectionString = CNString
        oCon.Open()
        Dim SQLQ As String
        SQLQ = "Create Table Trucks(ID int IDENTITY (1,1) PRIMARY KEY,TruckID nchar(25),  Net_Weight int)"
        Dim OleCmd As New OleDb.OleDbCommand(SQLQ, oCon)
        OleCmd.CommandText = SQLQ
        OleCmd.CommandType = CommandType.Text
        OleCmd.ExecuteNonQuery()

        oCon.Close()
    End Sub

    Sub CreateLoadsDatabase()
        ' Create Database to Track Data
        Dim oCon As New OleDb.OleDbConnection
        oCon.ConnectionString = CNString
        oCon.Open()
        Dim SQLQ As String
        ' New databases get GrossWeight, LoadAverageYld and SugarPerc here, so LoadSettings finds
        ' them and skips its column upgrades.
        SQLQ = "Create Table Loads(ID int IDENTITY (1,1) PRIMARY KEY, FieldID nchar(25),HarvesterID nchar(5),LoadID int,TruckID nchar(25), Weight Single, Area Single, DateLoaded Date, GrossWeight int, LoadAverageYld Single,SugarPerc Single)"
        Dim OleCmd As New OleDb.OleDbCommand(SQLQ, oCon)
        OleCmd.CommandText = SQLQ
        OleCmd.CommandType = CommandType.Text
        OleCmd.ExecuteNonQuery()
        oCon.Close()
    End Sub

    ''' <summary>
    ''' FieldStats holds per-field totals, which UpdateFieldData copies into YieldMon when a field
    ''' is chosen or a run starts.
    ''' </summary>
    Sub CreateFieldInfoDatabase()
        ' Create Database to Track Data
        Dim oCon As New OleDb.OleDbConnection
        oCon.ConnectionString = CNString
        oCon.Open()
        Dim SQLQ As String
        SQLQ = "Create Table FieldStats(ID int IDENTITY (1,1) PRIMARY KEY,FieldID nchar(25),LoadCount int,TotalWeight Single,TotalArea single,PassCount int)"
        Dim OleCmd As New OleDb.OleDbCommand(SQLQ, oCon)
        OleCmd.CommandText = SQLQ
        OleCmd.CommandType = CommandType.Text
        OleCmd.ExecuteNonQuery()
        oCon.Close()
    End Sub

    ''' <summary>
    ''' Checks that a field and a crop are chosen and makes sure the field's yield table exists. It
    ''' then starts the GPS receiver unless the map's GPS is already running, configures YieldMon
    ''' and the monitor port, and starts the reader thread. A port that fails to open undoes the
    ''' start and closes the field.
    ''' </summary>
    Private Sub btnStartGPS_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStartGPS.Click
        Dim YieldTables As ArrayList
        Dim ctl As MDBUtils = New MDBUtils
        ' Variety is optional; an empty entry records 0.
        If ComboBoxVariety.Text <> "" Then
            YieldMon.VarietyID = VarietiesTableAdapter.GetIDFromVarietyID(ComboBoxVariety.Text).Value
        Else
            YieldMon.VarietyID = 0
        End If
        ' Field and crop are checked before any device starts, so an early exit leaves the buttons
        ' and ports as they were.
        If ComboBoxFields.Text = "" Then
            MessageBox.Show("Select a Field Before Starting")
            Exit Sub
        End If

        YieldMon.FieldID = Trim(ComboBoxFields.Text)
        UpdateFieldData(Trim(ComboBoxFields.Text))
        If ComboBoxCrops.Text = "" Then
            MessageBox.Show("Select a Crop Before Starting")
            Exit Sub
        End If

        YieldMon.CropID = Trim(ComboBoxCrops.Text)
        UpdateCropInfo(Trim(ComboBoxCrops.Text))
        ' For example, field North40, crop Beets and harvester H1 give "North40_Beets_H1_TCYM",
        ' the same name the field selection handler builds.
        Dim YieldMapName As String = Trim(ComboBoxFields.Text) & "_" & Trim(ComboBoxCrops.Text) & "_" & YMSet.HarvesterID & "_TCYM"
        YieldTables = ctl.GetTableListFromAccess(_MDBName)
        If Not YieldTables.Contains(YieldMapName) Then CreateYieldTable(YieldMapName)
        YieldMon.YieldMapName = YieldMapName
        btnStartGPS.Enabled = False
        btnStopGPS.Enabled = True
        ' If the map is already driving GPS, the receiver is not reconfigured and IAmUsingGPS is
        ' cleared.
        If Not MDC1.GPSIsRunning Then
            IAmUsingGPS = True
            MDC1.GPSIsRunning = True
            MDC1.GPSIndMovingOffScreenOperation = RalbeFen.Structures.MovingOffScreenOp.PanMap
            ' Start the GPS Receiver Port

            Cursor.Current = Cursors.WaitCursor
            With GPS1
                .CommPort = YMSet.GPSPort
                .DelayTime = YMSet.YMDelayTime
                .LookAheadTime = 3
                .UTMZone = YMSet.UTMZone

                .BaudRate = YMSet.BaudRate
                .DataBits = YMSet.DataBits
                .Parity = 0
                .StopBits = 1
                ' The GPS swath is in feet, while YieldMon gets inches below. Six rows of 22
                ' inches give 132 inches, or 11 feet.
                .Swath = YMSet.RowCount * YMSet.RowWidth / 12
                .StartGPS()
            End With
        Else
            IAmUsingGPS = False
        End If
        SysTimer.Interval = 1000
        SysTimer.Enabled = True

        Try
            With YieldMon
                .FlowDelayTime = YMSet.YMDelayTime
                .FilterPeriod = YMSet.YMFilterPeriod
                .PulsesPerRev = 1
                .SwathWidthInches = YMSet.RowCount * YMSet.RowWidth
                .HarvesterID = YMSet.HarvesterID
                .DataPath = YMSet.MapPath

            End With
            ' OpenField runs before the port opens, so the catch below can close the field again
            ' if the port fails.
            YieldMon.OpenField()
            With YMCommPort
                .PortName = YMSet.YieldMonSerPort
                .BaudRate = 9600
                .DataBits = 8
                .Parity = IO.Ports.Parity.None
                .StopBits = IO.Ports.StopBits.One
                ' A single-byte encoding turns each received byte into one char, so the STX split
                ' and digit parsing work on whole bytes.
                .Encoding = System.Text.Encoding.GetEncoding(28591)
            End With
            ' Arms the pulse timeout. If no YieldPulse arrives within its interval, YMTimeOut_Tick
            ' counts a new pass.
            YMTimeOut.Enabled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try

        ' Start the YM Read Thread
        If YMCommPort.IsOpen Then YMCommPort.Close()
        Try
            YMCommPort.Open()
            YMThread = New Threading.Thread(AddressOf ReadYieldMon)
            YMThread.Start()
        Catch ex As Exception
            ' Rolls the start back: GPS is stopped, the buttons and selectors are re-enabled and
            ' the field is closed, so a later start begins fresh.
            GPS1.StopGPS()
            MessageBox.Show("Yield Monitor Comm Port failed to open")
            If GPS1.IsRunning Then GPS1.StopGPS()
            Application.DoEvents()
            btnStartGPS.Enabled = True
            btnStopGPS.Enabled = False
            ComboBoxFields.Enabled = True
            ComboBoxCrops.Enabled = True
            YieldMon.CloseField()
            Exit Sub
        End Try

        ' Selecting the first truck runs lstTrucks_SelectedIndexChanged, which sets YieldMon's
        ' truck and target weight. With no trucks, the ID is "NotSet".
        If lstTrucks.Items.Count > 0 Then
            lstTrucks.SelectedIndex = 0
        Else
            YieldMon.TruckID = "NotSet"
        End If

        Cursor.Current = Cursors.Default
        ' Field and crop stay locked while running, because the yield table name was fixed at
        ' start.
        ComboBoxFields.Enabled = False
        ComboBoxCrops.Enabled = False
    End Sub

    ''' <summary>
    ''' Stops in this order: the timer and labels, the GPS, the reader thread, then the port, and
    ''' only then closes the field in YieldMon. The thread is aborted before the port closes, so it
    ''' is not left looping over a closed port.
    ''' </summary>
    Private Sub btnStopGPS_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStopGPS.Click
        SysTimer.Enabled = False
        ClearGPSLabels()
        MDC1.GPSIsRunning = False
        IAmUsingGPS = False
        If GPS1.IsRunning Then GPS1.StopGPS()
        Application.DoEvents()
        If Not YMThread Is Nothing Then YMThread.Abort()
        Application.DoEvents()
        YMCommPort.Close()
        Application.DoEvents()

        btnStartGPS.Enabled = True
        btnStopGPS.Enabled = False
        ComboBoxFields.Enabled = True
        ComboBoxCrops.Enabled = True

        lblSpeed.Text = ""
        lblHDOP.Text = ""
        lblHeading.Text = ""
        lblNumSats.Text = ""

        Application.DoEvents()
        YieldMon.CloseField()
    End Sub

    ''' <summary>
    ''' Handles each new GPS position. When the receiver has a delayed position, that one drives the
    ''' yield calculation while the live one moves the map cursor; otherwise the live position
    ''' serves for both. Both objects are disposed before returning, so nothing may keep using them
    ''' afterwards.
    ''' </summary>
    Public Sub GPSIn(ByVal GPSObj As RalbeFen.MapDisplayControl.PositionObject)
        IAmUsingGPS = True
        If Not DelayedPos Is Nothing Then
            DelayedPos.Dispose()
        End If
        If Not GPS1.DelayedPosition Is Nothing Then
            DelayedPos = GPS1.DelayedPosition
            ' Set Cursor Position
            MDC1.Position = GPSObj
        Else
            DelayedPos = GPSObj
        End If

        lblHeading.Text = "Head: " & Format(GPSObj.Heading, "###.0") & Chr(176)
        lblSpeed.Text = "Speed: " & Format(GPSObj.Speed, "###.0")
        lblHDOP.Text = "HDOP: " & Format(GPSObj.HDOP, "##.0")
        lblNumSats.Text = "Sats: " & GPSObj.NumSats
        ' An empty BadGPSCriteria means no criterion failed, and the status is shown in green.
        ' Otherwise the failing criteria are shown in red.
        If GPSObj.BadGPSCriteria = "" Then
            lblBadGPS.ForeColor = Color.Green
            lblBadGPS.Text = GPSObj.GPSStatus
        Else
            lblBadGPS.ForeColor = Color.Red
            lblBadGPS.Text = GPSObj.BadGPSCriteria
        End If
        If GPSObj.GPSFix Then
            LabelGPSInd.BackColor = Color.LightGreen
            ' Disabling and then re-enabling the timer restarts its countdown, so the indicator
            ' turns red only after a full interval without a fix.
            GPSTimeOut.Enabled = False
            GPSTimeOut.Enabled = True
        Else
            LabelGPSInd.BackColor = Color.Red
        End If
        ' Yield is computed only while both YieldMon and the receiver are running. For example, a
        ' FieldWeight of 40000 with divisor 2000 shows 20.0.
        If YieldMon.IsRunning And GPS1.IsRunning Then
            With YieldMon
                .CalcTimeBasedData(DelayedPos)
                lblFieldTons.Text = Format(.FieldWeight / .HarvestUnitDivisor, "####.0")
                lblFieldArea.Text = Format(.FieldArea, "####.#0")
                lblFAvgTons.Text = Format(.FieldAvgYld, "####.0")
                lblLoadID.Text = .LoadID
                lblAvgTons.Text = Format(.CurrYield, "####.0")
                lblLoadArea.Text = Format(.LoadArea, "####.0")
                lblLoadAvgTons.Text = Format(.LoadAvgYld, "####.0")
            End With
        End If

        DelayedPos.Dispose()
        GPSObj.Dispose()
    End Sub

    ''' <summary>
    ''' Fires only when no fixed position has restarted this timer within its interval.
    ''' </summary>
    Private Sub GPSTimeOut_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles GPSTimeOut.Tick
        LabelGPSInd.BackColor = Color.Red
    End Sub

    Private Sub ClearGPSLabels()
        lblHDOP.Text = ""
        lblHeading.Text = ""
        lblNumSats.Text = ""
        lblBadGPS.Text = ""
        CurrPos = Nothing
    End Sub

    ''' <summary>
    ''' Runs for any close, including the title bar, so the receiver and port are released even when
    ''' the exit button is not used.
    ''' </summary>
    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If GPS1.IsRunning Then
            GPS1.StopGPS()
            Application.DoEvents()
        End If
        If YMCommPort.IsOpen Then
            YMCommPort.Close()
            Application.DoEvents()
        End If

    End Sub
#End Region

#Region "Buttons, Truck, Field and YieldMonitor Handling"

#Region " Button Handling "

    ''' <summary>
    ''' Wraps around: from the first truck, or from no selection, up goes to the last. With 4
    ''' trucks, index 0 goes to 3.
    ''' </summary>
    Private Sub btnUp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUp.Click
        If lstTrucks.SelectedIndex > 0 Then
            lstTrucks.SelectedIndex -= 1
        Else
            lstTrucks.SelectedIndex = lstTrucks.Items.Count - 1
        End If
    End Sub

    ''' <summary>
    ''' Wraps from the last truck back to the first.
    ''' </summary>
    Private Sub btnDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDown.Click
        If lstTrucks.SelectedIndex < lstTrucks.Items.Count - 1 Then
            lstTrucks.SelectedIndex += 1
        Else
            lstTrucks.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Focus returns to the truck list so Enter and Space keep advancing trucks through
    ''' lstTrucks_KeyDown.
    ''' </summary>
    Private Sub btnNextTruck_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNextTruck.Click
        YieldMon.NextTruck()
        lstTrucks.Focus()
    End Sub

    Private Sub MDC1_MouseMove(ByVal Northing As Double, ByVal Easting As Double, ByVal XPixel As Integer, ByVal YPixel As Integer, ByVal FormattedNorth As String, ByVal FormattedEast As String) Handles MDC1.MouseMove

    End Sub
#End Region

#Region " Crop, Variety, Field Handling "
    Private Sub ComboBoxCrops_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBoxCrops.SelectedIndexChanged
        ' Ignored while LoadSettings restores selections, because LoadSettings applies the crop
        ' itself afterwards.
        If Loading Then Exit Sub
        UpdateCropInfo(Trim(ComboBoxCrops.Text))
    End Sub

    ''' <summary>
    ''' Not guarded by Loading, so restoring the saved variety in LoadSettings sets
    ''' YieldMon.VarietyID at once.
    ''' </summary>
    Private Sub ComboBoxVariety_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBoxVariety.SelectedIndexChanged

        If ComboBoxVariety.Text <> "" Then
            YieldMon.VarietyID = VarietiesTableAdapter.GetIDFromVarietyID(ComboBoxVariety.Text).Value
        Else
            YieldMon.VarietyID = 0
        End If

    End Sub

    ''' <summary>
    ''' Looks up the crop by name and copies its name, tare, harvest unit and divisor into YieldMon.
    ''' An unknown name leaves YieldMon's crop values as they were.
    ''' </summary>
    Private Sub UpdateCropInfo(ByVal CropName As String)


        Dim TBL As YieldMonDataSet.CropDataTable

        TBL = CropTableAdapter.GetDataByCropName(CropName)
        If TBL.Rows.Count > 0 Then
            Dim SelCrop As YieldMonDataSet.CropRow
            SelCrop = DirectCast(TBL.Rows(0), YieldMonDataSet.CropRow)
            YieldMon.CropID = Trim(SelCrop.CropName)
            YieldMon.TarePercent = SelCrop.TarePercen
            YieldMon.HarvestUnits = SelCrop.HarvUnit
            YieldMon.HarvestUnitDivisor = SelCrop.LbsUnitDiv
        End If
    End Sub

    ''' <summary>
    ''' Switching field rebuilds the yield table name from the current crop text and creates the
    ''' table if it is missing. It then loads the field totals, clears the map and redraws the
    ''' stored points from that table.
    ''' </summary>
    Private Sub ComboBoxFields_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBoxFields.SelectedIndexChanged
        Dim YieldMapName As String
        Dim ctl As MDBUtils = New MDBUtils
        If Loading Then Exit Sub
        If ComboBoxFields.Text = "" Then Exit Sub
        FieldID = Trim(ComboBoxFields.Text)
        YieldMapName = Trim(ComboBoxFields.Text) & "_" & Trim(ComboBoxCrops.Text) & "_" & Trim(YMSet.HarvesterID) & "_TCYM"

        ' Set Field Data
        YieldMon.FieldID = Trim(ComboBoxFields.Text)
        YieldMon.DataPath = YDataDIR
        YieldMon.YieldMapName = YieldMapName
        YieldMon.HarvesterID = Trim(YMSet.HarvesterID)
        If Not ctl.ContainsTable(_MDBName, YieldMapName) Then CreateYieldTable(YieldMapName)
        UpdateFieldData(Trim(ComboBoxFields.Text))
        Dim DL As RalbeFen.GK_DrawingLayer = MDC1.GetAccessToDrawing(YieldMon.YieldMapName)
        If Not DL Is Nothing Then DL.IsDirty = False
        MDC1.ClearMap()
        YieldMon.LoadMapFromDataTable(YieldMapName)

        With YieldMon
            lblFieldTons.Text = Format(.FieldWeight / YieldMon.HarvestUnitDivisor, "###.0")
            lblFieldArea.Text = Format(.FieldArea, "####.0")
            lblFAvgTons.Text = Format(.FieldAvgYld, "####.0")
            lblLoadID.Text = .LoadID
        End With
    End Sub

    ''' <summary>
    ''' Copies the field's stored totals into YieldMon, or zeros when the field has no FieldStats
    ''' row.
    ''' </summary>
    Private Sub UpdateFieldData(ByVal FieldID As String)
        YieldMon.FieldID = FieldID
        Dim TBL As YieldMonDataSet.FieldStatsDataTable

        TBL = FieldStatsTableAdapter.GetFieldStatsByFieldID(YieldMon.FieldID)
        ' A zero divisor is replaced with 2000, so the weight-by-divisor displays never divide by
        ' zero, for example before any crop has been applied.
        If YieldMon.HarvestUnitDivisor = 0 Then
            YieldMon.HarvestUnitDivisor = 2000
        End If
        If TBL.Rows.Count > 0 Then
            Dim StatsRow As YieldMonDataSet.FieldStatsRow
            StatsRow = DirectCast(TBL.Rows(0), YieldMonDataSet.FieldStatsRow)
            YieldMon.LoadCount = StatsRow.LoadCount
            YieldMon.FieldArea = StatsRow.TotalArea
            YieldMon.FieldWeight = StatsRow.TotalWeight
            YieldMon.Pass = StatsRow.PassCount
        Else
            YieldMon.LoadCount = 0
            YieldMon.FieldArea = 0
            YieldMon.FieldWeight = 0
            YieldMon.Pass = 0
        End If
        With YieldMon
            lblFieldTons.Text = Format(.FieldWeight, "####.0")
            lblFieldArea.Text = Format(.FieldArea, "####.0")
            lblFAvgTons.Text = Format(.FieldWeight, "####.0")
            lblLoadID.Text = .LoadID
            lblAvgTons.Text = Format(.CurrYield, "####.0")
            lblLoadArea.Text = Format(.LoadArea, "####.0")
            lblLoadAvgTons.Text = Format(.LoadAvgYld, "####.0")
        End With
    End Sub

    ''' <summary>
    ''' Forwards the key so Enter and Space advance trucks while the list has focus.
    ''' </summary>
    Private Sub lstTrucks_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstTrucks.KeyDown
        frmMain_KeyDown(sender, e)
    End Sub

    ''' <summary>
    ''' Looks up the selected truck and makes its Net_Weight YieldMon's target. Nothing changes if
    ''' no item is selected or the ID has no row.
    ''' </summary>
    Private Sub lstTrucks_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstTrucks.SelectedIndexChanged
        Dim TBL As YieldMonDataSet.TrucksDataTable
        Dim TruckID As String = lstTrucks.Text
        If Not lstTrucks.SelectedItem Is Nothing Then
            TBL = TrucksTableAdapter.GetDataByTruckID(TruckID)
            If TBL.Rows.Count > 0 Then
                Dim TruckRow As YieldMonDataSet.TrucksRow
                TruckRow = DirectCast(TBL.Rows(0), YieldMonDataSet.TrucksRow)
                YieldMon.TargetWeight = TruckRow.Net_Weight
                YieldMon.TruckID = TruckRow.TruckID
            End If
        End If

    End Sub
#End Region

#Region " YieldMonitor/GPS Handling "
    ''' <summary>
    ''' Matches UpdateYield's signature so the reader thread can pass a record to the UI thread
    ''' through BeginInvoke.
    ''' </summary>
    Delegate Sub UYHandler(ByVal RawVal As Integer, ByVal CalVal As Integer, ByVal CalFactor As Single, ByVal AvgInterval As Integer, ByVal RPM As Integer, ByVal HeaderDown As Integer)
    ''' <summary>
    ''' Runs on the UI thread once for each record. YMDataArrived receives the calibrated value
    ''' before the raw one. The truck-left label is green while above zero and red at zero or below.
    ''' </summary>
    Private Sub UpdateYield(ByVal RawVal As Integer, ByVal CalVal As Integer, ByVal CalFactor As Single, ByVal AvgInterval As Integer, ByVal RPM As Integer, ByVal HeaderDown As Integer)
        YieldMon.YMDataArrived(CalVal, RawVal, CalFactor, AvgInterval, RPM, HeaderDown)
        lblShaftRPM.Text = YieldMon.ShaftRPM
        lblTruckWeight.Text = YieldMon.TruckWeight
        lblTruckLeft.Text = YieldMon.TruckLeft
        lblFAvgTons.Text = Format(YieldMon.FieldAvgYld, "####.0")

        If lblTruckLeft.Text > 0 Then
            lblTruckLeft.ForeColor = Color.Lime
        Else
            lblTruckLeft.ForeColor = Color.Red
        End If
        lblRawVal.Text = RawVal
        lblCalVal.Text = CalVal

        ' Any header value other than 0 or 1 leaves the label unchanged.
        Select Case HeaderDown
            Case 0
                lblHeaderStat.Text = "Up"
            Case 1
                lblHeaderStat.Text = "Down"
        End Select
    End Sub

    ''' <summary>
    ''' Each monitor pulse lights the indicator, starts its blink-off timer and restarts the timeout
    ''' countdown.
    ''' </summary>
    Private Sub YieldMon_YieldPulse(ByVal sender As Object, ByVal OnTime As Single) Handles YieldMon.YieldPulse
        LabelYMInd.BackColor = Color.LightGreen
        YMIndTimer.Enabled = True
        YMTimeOut.Enabled = False
        YMTimeOut.Enabled = True

    End Sub

    Private Sub YMIndTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles YMIndTimer.Tick
        LabelYMInd.BackColor = Color.Black
        YMIndTimer.Enabled = False
    End Sub

    ''' <summary>
    ''' The monitor has been silent for a full interval: the indicator turns red, input is flagged
    ''' as timed out and the pass count goes up by one. The timer stays off until the next pulse
    ''' re-enables it, so one silence counts exactly one pass.
    ''' </summary>
    Private Sub YMTimeOut_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles YMTimeOut.Tick
        LabelYMInd.BackColor = Color.Red
        YMTimeOut.Enabled = False
        With YieldMon
            .TimeOutInput = False
            YieldMon.Pass = YieldMon.Pass + 1
            lblFieldTons.Text = Format(.FieldWeight / .HarvestUnitDivisor, "####.0")
            lblFieldArea.Text = Format(.FieldArea, "####.0")
            lblFAvgTons.Text = Format(.FieldAvgYld, "####.0")
            lblLoadID.Text = .LoadID
            lblAvgTons.Text = Format(.CurrYield, "####.0")
            lblLoadArea.Text = Format(.LoadArea, "####.0")
            lblLoadAvgTons.Text = Format(.LoadAvgYld, "####.0")
            lblShaftRPM.Text = YieldMon.ShaftRPM

        End With

    End Sub

    Private Sub FileWrite_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles FileWrite.Tick
        LabelFWInd.BackColor = Color.Black
        FileWrite.Enabled = False
    End Sub

    ''' <summary>
    ''' Lights the file-write indicator for 500 ms; FileWrite_Tick then turns it off and stops the
    ''' timer.
    ''' </summary>
    Private Sub YieldMon_FileWrite() Handles YieldMon.FileWrite
        LabelFWInd.BackColor = Color.LightGreen
        FileWrite.Interval = 500
        FileWrite.Enabled = True
    End Sub

#End Region


#End Region

    ''' <summary>
    ''' Keeps 20 pixels above the list and 4 below it, so a 200-pixel panel gives a 176-pixel list.
    ''' </summary>
    Private Sub pnlTruckSel_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles pnlTruckSel.Resize
        lstTrucks.Top = 20
        lstTrucks.Height = pnlTruckSel.Height - 24
    End Sub

    Private Sub btnLoads_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoads.Click
        ' FieldID is set from the current field before the loads form is created.
        FieldID = Trim(ComboBoxFields.Text)
        Dim fl As New frmLoads
        fl.Show()

    End Sub

    ''' <summary>
    ''' Reader thread loop. Bytes accumulate in Reading, and each STX ends the record before it,
    ''' while the text after the first STX is kept as the start of the next record. For each record,
    ''' it averages the last five STX intervals into a shaft RPM, parses the values and posts them
    ''' to UpdateYield with BeginInvoke. It runs until the thread is aborted.
    ''' </summary>
    Private Sub ReadYieldMon()
        Dim Reading As String = ""
        Dim SampleList As New List(Of Integer)
        While True
            If YMCommPort.IsOpen Then
                ' In VB, a variable declared without an initializer inside a loop keeps its value
                ' across passes. This one is therefore zero only on the first record, and the same
                ' holds for IntervalSum, Count, RPM and CalFactor below.
                Dim LastReadTime As Integer
                If LastReadTime = 0 Then
                    LastReadTime = Environment.TickCount
                End If
                ' Read only when bytes are waiting: Mono's ReadExisting throws after ReadTimeout on an empty buffer.
                Reading = Reading & If(YMCommPort.BytesToRead > 0, YMCommPort.ReadExisting, "")
                ' The piece before the first STX ever received is empty and is skipped at the sDAT
                ' check below.
                If Reading.Contains(ControlChars.Stx) Then
                    Dim rs() As String = Reading.Split(ControlChars.Stx)
                    Dim TimeIn As Integer = Environment.TickCount
                    Dim Interval As Integer = TimeIn - LastReadTime
                    LastReadTime = TimeIn
                    If rs.GetLength(0) > 1 Then
                        Reading = rs(1)
                    End If

                    SampleList.Add(Interval)
                    Dim IntervalSum As Integer
                    Dim Count As Integer
                    Dim IntervalAvg As Integer
                    ' The window keeps the five newest intervals. For example, 1000, 1000, 1020,
                    ' 980 and 1000 ms average to 1000.
                    If SampleList.Count > 5 Then
                        SampleList.RemoveAt(0)
                    End If

                    For Each samp As Integer In SampleList
                        ' GET AVERAGE OF SAMPLES TAKEN
                        IntervalSum = IntervalSum + samp
                        Count = Count + 1
                    Next

                    ' Count is at least 1 here, because an interval was just added.
                    IntervalAvg = Convert.ToInt32(IntervalSum / Count)

                    ' The average is reduced by 1.4 percent and stored back as an Integer, so 1000
                    ' ms becomes 986.
                    IntervalAvg = IntervalAvg - (IntervalAvg * 0.014)
                    IntervalSum = 0
                    Count = 0

                    Dim RPM As Integer
                    ' RPM is 60000 divided by the interval in ms, so 986 ms gives 61. A zero or
                    ' negative interval skips this, and the previous RPM is kept.
                    If IntervalAvg > 0 Then
                        RPM = Convert.ToInt32(1000 / (IntervalAvg) * 60)
                    End If

                    Dim sDAT As String = rs(0)
                    If sDAT <> "" Then
                        ' Trailing CR and LF are removed before parsing.
                        sDAT = sDAT.TrimEnd(ControlChars.Lf, ControlChars.Cr)
                        Dim RawVal As Integer
                        Dim CalVal As Integer
                        Dim CalFactor As Single
                        If sDAT.Contains(",") Then
                            ' NEW DATA FROM RADXON 1/4/11 Very different Data Stream, Only has the 2 values needed
                            ' Now this data is tricky, it will occasionally send very high data to fill the LED Screen and I simply have to disregard that data
                            ' So I test for it with the RawVal Datasome, the format is RawVal,CalVal CR LF
                            Dim ds() As String = sDAT.Split(",")
                            ' Leading zeros are stripped, and an all-zero field becomes "0". For
                            ' example, "01200,00600,1" gives raw 1200, calibrated 600, header down
                            ' and a factor of 2.
                            ds(0) = ds(0).TrimStart("0"c)
                            ds(1) = ds(1).TrimStart("0"c)
                            If ds(0) = "" Then
                                ds(0) = "0"
                            End If
                            If ds(1) = "" Then
                                ds(1) = "0"
                            End If
                            ' Only the first character of a third field decides the header state.
                            ' Without a third field, the header is taken as down.
                            If ds.Count > 2 Then
                                ds(2) = ds(2).Substring(0, 1)
                                If ds(2) = 0 Then
                                    HeaderStatus = 0
                                Else
                                    HeaderStatus = 1
                                End If
                            Else
                                HeaderStatus = 1
                            End If
                            Try
                                ' A non-numeric field zeroes both values for this record.
                                RawVal = Convert.ToInt32(ds(0))
                                CalVal = Convert.ToInt32(ds(1))
                            Catch ex As Exception
                                RawVal = 0
                                CalVal = 0

                            End Try

                            ' When CalVal is zero the division is skipped, so CalFactor keeps the
                            ' value it held from the previous record before rounding to 7 places.
                            If CalVal <> 0 Then
                                CalFactor = RawVal / CalVal
                            End If
                            CalFactor = CSng(Math.Round(CalFactor, 7))
                        Else
                            ' Where the sDAT is a single value
                            sDAT = sDAT.TrimStart("0"c)
                            If sDAT = "" Then sDAT = "0"
                            Try
                                RawVal = Convert.ToInt32(sDAT)
                            Catch ex As Exception
                                RawVal = 0
                            End Try
                            CalVal = RawVal
                            CalFactor = 1
                            HeaderStatus = 1
                        End If
                        ' BeginInvoke queues UpdateYield on the UI thread without blocking the
                        ' reader.
                        Me.BeginInvoke(New UYHandler(AddressOf UpdateYield), RawVal, CalVal, CalFactor, IntervalAvg, RPM, HeaderStatus)
                    End If
                End If
                System.Threading.Thread.Sleep(10)
            End If

        End While
    End Sub


    Private Sub ToolStripButtonSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonSettings.Click


        Dim frmSettings As New FormSetupData
        frmSettings.ShowDialog()
        ' Settings are reloaded after the dialog closes, which restores the selections and
        ' reapplies crop and field as at startup.
        LoadSettings()
    End Sub

    Private Sub ToolStripButtonMinimize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonMinimize.Click

        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub ToolStripButtonZoomAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonZoomAll.Click
        MDC1.ScaleToExtents()
        MDC1.DrawMap()
    End Sub

    Private Sub ToolStripButtonZoomWindow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonZoomWindow.Click
        MDC1.ZoomRectangle = True
    End Sub

    Private Sub ToolStripButtonZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonZoomIn.Click
        ' With GPS running, the zoom centres on the current position; otherwise the next map click
        ' sets the centre.
        If GPS1.IsRunning Then
            MDC1.ZoomIn(MDC1.Position.GPSNorthing, MDC1.Position.GPSEasting)
        Else
            MDC1.ZoomInOnClick = True
        End If
    End Sub

    Private Sub ToolStripButtonZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonZoomOut.Click
        ' Same rule as zoom in.
        If GPS1.IsRunning Then
            MDC1.ZoomOut(MDC1.Position.GPSNorthing, MDC1.Position.GPSEasting)
        Else
            MDC1.ZoomOutOnClick = True
        End If
    End Sub

    ''' <summary>
    ''' Saves the last field, variety and crop before anything else, so they are stored even when
    ''' shutdown is declined. With GPS running, the user must confirm, and declining leaves the
    ''' session running.
    ''' </summary>
    Private Sub ToolStripButtonExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonExit.Click

        ' Save Configuration Data
        YMSet.LastLoadedField = Trim(ComboBoxFields.Text)
        YMSet.LastVarietyUsed = Trim(ComboBoxVariety.Text)
        YMSet.LastLoadedCrop = Trim(ComboBoxCrops.Text)
        YMSet.Save()

        If GPS1.IsRunning Then
            Dim result As DialogResult
            result = MessageBox.Show("Are You Really Sure You Want to Shut Down?", "Shut Down Requested", MessageBoxButtons.YesNo)
            If result = Windows.Forms.DialogResult.Yes Then
                ' The reader thread is aborted before the port closes, in the same order as
                ' btnStopGPS_Click.
                If Not YMThread Is Nothing Then YMThread.Abort()
                If YMCommPort.IsOpen Then
                    YMCommPort.Close()
                    Application.DoEvents()
                End If
                If GPS1.IsRunning Then
                    GPS1.StopGPS()
                    Application.DoEvents()
                End If
                YieldMon.CloseField()
                Close()
            Else
                Exit Sub
            End If
        Else
            If YMCommPort.IsOpen Then
                YMCommPort.Close()
                Application.DoEvents()
            End If
            If GPS1.IsRunning Then
                GPS1.StopGPS()
                Application.DoEvents()
            End If
            YieldMon.CloseField()
            Close()
        End If


    End Sub

    ''' <summary>
    ''' Adds three columns to an older Loads table over one connection. Each ALTER fails if its
    ''' column already exists.
    ''' </summary>
    Private Sub AddNewColumnsToLoadsTable()
        ' Add the Net Weight and LoadAverageYld column to the TCYieldMon Table table
        Dim SWCon As New OleDb.OleDbConnection
        SWCon.ConnectionString = CNString
        SWCon.Open()
        Dim SWQuery As String
        SWQuery = "ALTER TABLE Loads ADD COLUMN GrossWeight int"
        Dim OleCmd As New OleDb.OleDbCommand(SWQuery, SWCon)
        OleCmd.CommandText = SWQuery
        OleCmd.CommandType = CommandType.Text
        OleCmd.ExecuteNonQuery()

        SWQuery = "ALTER TABLE Loads ADD COLUMN LoadAverageYld Single"
        OleCmd = New OleDb.OleDbCommand(SWQuery, SWCon)
        OleCmd.CommandText = SWQuery
        OleCmd.CommandType = CommandType.Text
        OleCmd.ExecuteNonQuery()

        SWQuery = "ALTER TABLE Loads ADD COLUMN SugarPerc Single"
        OleCmd = New OleDb.OleDbCommand(SWQuery, SWCon)
        OleCmd.CommandText = SWQuery
        OleCmd.CommandType = CommandType.Text
        OleCmd.ExecuteNonQuery()

        SWCon.Close()
    End Sub

    ''' <summary>
    ''' Used when GrossWeight is present but SugarPerc is not.
    ''' </summary>
    Private Sub AddSugarPercColumnToLoadsTable()
        ' Add the SugarPerc column to the Loads table
        Dim SWCon As New OleDb.OleDbConnection
        SWCon.ConnectionString = CNString
        SWCon.Open()
        Dim SWQuery As String
        SWQuery = "ALTER TABLE Loads ADD COLUMN SugarPerc Single"
        Dim OleCmd As New OleDb.OleDbCommand(SWQuery, SWCon)
        OleCmd.CommandText = SWQuery
        OleCmd.CommandType = CommandType.Text
        OleCmd.ExecuteNonQuery()
        SWCon.Close()
    End Sub

    ''' <summary>
    ''' Shows one message box for each error in the exception, with its message, native code, source
    ''' and SQL state.
    ''' </summary>
    Public Sub DisplayOleDbErrorCollection(ByVal myException As System.Data.OleDb.OleDbException)
        Dim i As Integer
        For i = 0 To myException.Errors.Count - 1
            MessageBox.Show("Index #" & i.ToString() & ControlChars.Cr _
            + "Message: " _
            & myException.Errors(i).Message & ControlChars.Cr _
            + "Native: " & myException.Errors(i).NativeError.ToString() _
            & ControlChars.Cr + "Source: " _
            & myException.Errors(i).Source & ControlChars.Cr _
            + "SQL: " & myException.Errors(i).SQLState & ControlChars.Cr)
        Next
    End Sub

End Class
