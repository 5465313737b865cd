Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit
Imports BrabeRix

''' <summary>
''' BrabeRix, the truck crop yield monitor, through its main window as the program joins it: the start (settings
''' file, database, lists, field map), the setup and loads forms, and a harvest fed through socat pseudo-terminals
''' standing in for the GPS receiver and the yield monitor. The program keeps its settings in
''' CommonApplicationData\Fieldline Systems, Inc\Truck Crop Yield\Settings\TCYMConfig.xml; each test writes or
''' removes that file and points MapPath at its own temp folder. Message boxes (the first-start notice, the map's
''' licence message) are closed by a timer as they appear.
''' </summary>
Public Class BrabeRixTests
    Implements IDisposable

    Private ReadOnly TempFolder As String = Path.Combine(Path.GetTempPath(), "BrabeRixTests_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly XMLPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Fieldline Systems, Inc", "Truck Crop Yield", "Settings", "TCYMConfig.xml")
    Private ReadOnly SavedXML As String = XMLPath & ".testsaved"
    Private ReadOnly Socats As New List(Of Process)
    Private WithEvents DialogCloser As New System.Windows.Forms.Timer With {.Interval = 200}
    Private ClosedDialogs As Integer
    ' What to do in the setup form once it is open (it is modal).
    Private SetupAction As Action(Of FormSetupData)

    Public Sub New()
        Directory.CreateDirectory(TempFolder)
        ' A settings file already on the machine is put back afterwards.
        If File.Exists(XMLPath) Then File.Move(XMLPath, SavedXML)
        DialogCloser.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim frm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) TypeOf f Is frmMain)
        If frm IsNot Nothing Then frm.Close() : frm.Dispose()
        DialogCloser.Stop()
        For Each p As Process In Socats
            If Not p.HasExited Then p.Kill()
        Next
        If File.Exists(XMLPath) Then File.Delete(XMLPath)
        If File.Exists(SavedXML) Then File.Move(SavedXML, XMLPath)
        Try
            Directory.Delete(TempFolder, True)
        Catch ex As IOException
        End Try
    End Sub

    ' Closes any message box or dialog other than the program's own windows.
    Private Sub DialogCloser_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles DialogCloser.Tick
        Dim setup As FormSetupData = Application.OpenForms.OfType(Of FormSetupData).FirstOrDefault()
        If setup IsNot Nothing AndAlso SetupAction IsNot Nothing Then
            Dim act As Action(Of FormSetupData) = SetupAction
            SetupAction = Nothing
            act(setup)
        End If
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not (TypeOf f Is frmMain OrElse TypeOf f Is frmLoads OrElse TypeOf f Is FormSetupData) AndAlso f.Modal Then
                ClosedDialogs += 1
                f.Close()
            End If
        Next
    End Sub

    Private Shared Sub Pump(ByVal Milliseconds As Integer)
        Dim sw As Stopwatch = Stopwatch.StartNew()
        While sw.ElapsedMilliseconds < Milliseconds
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub

    ' The settings file as the program writes it, with this test's folder and ports.
    Private Sub WriteSettings(ByVal GPSPort As String, ByVal ScalePort As String)
        Dim s As New YMSettings
        s.XMLFileName = XMLPath
        s.MapPath = TempFolder
        s.GPSPort = GPSPort
        s.YieldMonSerPort = ScalePort
        s.BaudRate = 4800 : s.DataBits = 8 : s.StopBits = 1 : s.ParityBits = 0
        s.HarvesterID = "A" : s.UTMZone = 14 : s.RowCount = 8 : s.RowWidth = 22
        s.YMDelayTime = 2 : s.YMFilterPeriod = 4 : s.LowEndColorBarVal = 5 : s.HighEndColorBarVal = 35
        s.TarePercent = 3 : s.LastLoadedField = "North" : s.LastLoadedCrop = "Beets"
        s.Save()
    End Sub

    Private Shared Function StartMain() As frmMain
        Dim frm As frmMain = BrabeRix.My.MyProject.Forms.frmMain
        frm.Show()
        Pump(300)
        Return frm
    End Function

    Private Sub Execute(ByVal Sql As String)
        Using cn As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(TempFolder, "LorleVel.mdb"))
            cn.Open()
            Dim cmd As New System.Data.OleDb.OleDbCommand(Sql, cn)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Function Query(ByVal Sql As String) As DataTable
        Using cn As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(TempFolder, "LorleVel.mdb"))
            cn.Open()
            Dim t As New DataTable
            Dim da As New System.Data.OleDb.OleDbDataAdapter
            da.SelectCommand = New System.Data.OleDb.OleDbCommand(Sql, cn)
            da.Fill(t)
            Return t
        End Using
    End Function

    ' A first start makes the database; a field, truck and variety are added as the setup form would, then the
    ' window is closed.
    Private Sub PrepareDatabase()
        WriteSettings("COM1", "COM2")
        Dim frm As frmMain = StartMain()
        frm.Close()
        frm.Dispose()
        Execute("INSERT INTO Fields (FieldID) VALUES ('North')")
        Execute("INSERT INTO Trucks (TruckID, Net_Weight) VALUES ('T1', 50000)")
        Execute("INSERT INTO Varieties (VarietyID) VALUES ('Var1')")
    End Sub

    ' socat makes a pseudo-terminal pair: the program opens one end (a /dev/pts/N path), the test writes the other.
    Private Function PtyPair(ByVal Name As String) As String()
        Dim a As String = Path.Combine(TempFolder, Name & "0"), b As String = Path.Combine(TempFolder, Name & "1")
        Dim p As Process = Process.Start(New ProcessStartInfo("socat", "pty,raw,echo=0,link=" & a & " pty,raw,echo=0,link=" & b) With {.UseShellExecute = False})
        Socats.Add(p)
        Dim sw As Stopwatch = Stopwatch.StartNew()
        While Not (File.Exists(a) AndAlso File.Exists(b)) AndAlso sw.ElapsedMilliseconds < 5000
            Thread.Sleep(50)
        End While
        Return {ReadLink(a), ReadLink(b)}
    End Function

    Private Shared Function ReadLink(ByVal LinkPath As String) As String
        Dim p As Process = Process.Start(New ProcessStartInfo("readlink", "-f " & LinkPath) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim target As String = p.StandardOutput.ReadToEnd().Trim()
        p.WaitForExit()
        Return target
    End Function

    ''' <summary>
    ''' The first start seeds TCYMConfig.xml from My.Settings (with the notice about the new settings
    ''' file), makes LorleVel.mdb in the map folder with its tables and three crops; a second start reads both back,
    ''' fills the field, crop, variety and truck lists from the tables and maps the chosen field's stored yield.
    ''' </summary>
    <Fact>
    Public Sub FirstStartSeedsSettingsAndDatabaseSecondStartReadsThemBack()
        BrabeRix.My.MySettings.Default.MapPath = TempFolder
        Dim frm As frmMain = StartMain()
        Assert.True(File.Exists(XMLPath))
        Assert.Contains("<MapPath>" & TempFolder & "</MapPath>", File.ReadAllText(XMLPath))
        Assert.True(ClosedDialogs >= 1)
        Assert.Equal({"Beets", "Potatoes", "Edible Beans"}, Query("SELECT CropName FROM Crop ORDER BY ID").Rows.Cast(Of DataRow).Select(Function(r) Trim(r(0).ToString)).ToArray())
        For Each t As String In {"Fields", "Varieties", "Trucks", "Loads", "FieldStats"}
            Assert.Equal(0, Query("SELECT * FROM " & t).Rows.Count)
        Next
        Assert.Equal(3, frm.ComboBoxCrops.Items.Count)
        frm.Close()
        frm.Dispose()

        Execute("INSERT INTO Fields (FieldID) VALUES ('North')")
        Execute("INSERT INTO Trucks (TruckID, Net_Weight) VALUES ('T1', 50000)")
        Execute("INSERT INTO Varieties (VarietyID) VALUES ('Var1')")
        Execute("Create Table [North_Beets_A_TCYM] (ID int IDENTITY(1,1),Latitude Double, Longitude Double, Speed Single, Heading Single, Yield Single, HeaderStat Int, Altitude Single, HarvTime Date, HarvDate Date, HDOP Single, GPSStatus Int, ShaftRPM Int, RawWeight Int, CalWeight Int, CalFactor Single, Pass int, LoadID Int, HarvesterID nchar(5), LbsPerSecond Single, DistanceInches int, SwathInches int, TarePercent Single, Variety int)")
        Execute("INSERT INTO [North_Beets_A_TCYM] (Latitude, Longitude, Yield) VALUES (45.0, -98.5, 20)")
        Execute("INSERT INTO [North_Beets_A_TCYM] (Latitude, Longitude, Yield) VALUES (45.0001, -98.5, 30)")
        BrabeRix.My.MySettings.Default.MapPath = "NotSet"

        ClosedDialogs = 0
        frm = StartMain()
        ' No notice: the settings come from the file now.
        Assert.Equal(0, ClosedDialogs)
        Assert.Equal("North", Trim(frm.ComboBoxFields.Text))
        Assert.Equal("Beets", Trim(frm.ComboBoxCrops.Text))
        Assert.Equal("Var1", Trim(frm.ComboBoxVariety.Text))
        Assert.Equal(1, frm.lstTrucks.Items.Count)
        ' The stored points are on the map, in UTM zone 14 metres.
        Dim layer As RalbeFen.GK_DrawingLayer = frm.MDC1.GetAccessToDrawing("North_Beets_A_TCYM")
        Assert.Equal(2, layer.Count)
        Assert.InRange(layer(0).Vertices(0).X, 539406.0, 539409.0)
        Assert.InRange(layer(0).Vertices(0).Y, 4983070.0, 4983074.0)
    End Sub

    ''' <summary>
    ''' A settings file from an older version, without the settings added since: CreateFromFile with defaults keeps
    ''' what the file holds (a delay of 0 too) and gives the missing settings their defaults.
    ''' </summary>
    <Fact>
    Public Sub OlderSettingsFileTakesDefaultsForMissingSettings()
        YDataDIR = TempFolder
        Dim OldFile As String = Path.Combine(TempFolder, "Old", "TCYMConfig.xml")
        Directory.CreateDirectory(Path.GetDirectoryName(OldFile))
        File.WriteAllText(OldFile, "<?xml version=""1.0"" encoding=""utf-8""?><YMSettings><MapPath>" & TempFolder & "</MapPath><GPSPort>COM3</GPSPort><UTMZone>15</UTMZone><YMDelayTime>0</YMDelayTime></YMSettings>")
        Dim s As YMSettings = New YMSettings With {.XMLFileName = OldFile}.CreateFromFile(True)
        Assert.Equal(TempFolder, s.MapPath)
        Assert.Equal("COM3", s.GPSPort)
        Assert.Equal(15, s.UTMZone)
        Assert.Equal(0, s.YMDelayTime)
        Assert.Equal("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=C:\LorleVel\LorleVel.mdb", s.YieldMonConnectionString)
        Assert.Equal(4800, s.BaudRate)
        Assert.Equal(8, s.RowCount)
        Assert.True(s.UpgradeSettingsNoticeDisplayed)
    End Sub

    ''' <summary>
    ''' The setup form adds a field, a truck and a variety to the database and saves a changed setting to the
    ''' settings file; the main window's lists have them after it closes.
    ''' </summary>
    <Fact>
    Public Sub SetupFormAddsFieldTruckVarietyAndSavesSetting()
        PrepareDatabase()
        Dim frm As frmMain = StartMain()
        Dim MapPathShown As String = Nothing
        SetupAction = Sub(setup)
                          MapPathShown = setup.txtMapPath.Text
                          ' Rows go into the grids' tables (Mono's DataGridView fails on BindingSource.AddNew from code).
                          setup.YieldMonDataSet.Tables("Fields").Rows.Add(Nothing, "South")
                          setup.YieldMonDataSet.Tables("Trucks").Rows.Add(Nothing, "T2", 42000)
                          setup.YieldMonDataSet.Tables("Varieties").Rows.Add(Nothing, "Var2")
                          setup.txtUTMZone.Text = "15"
                          setup.btnSave.PerformClick()
                      End Sub
        ' The gear button opens the setup form and reloads the settings and lists when it closes.
        frm.ToolStripButtonSettings.PerformClick()
        Pump(200)

        Assert.Equal(TempFolder, MapPathShown)
        Assert.Contains("<UTMZone>15</UTMZone>", File.ReadAllText(XMLPath))
        Assert.Equal(1, Query("SELECT * FROM Fields WHERE FieldID = 'South'").Rows.Count)
        Assert.Equal(42000, CInt(Query("SELECT Net_Weight FROM Trucks WHERE TruckID = 'T2'").Rows(0)(0)))
        Assert.Equal(1, Query("SELECT * FROM Varieties WHERE VarietyID = 'Var2'").Rows.Count)
        Assert.Equal(2, frm.ComboBoxFields.Items.Count)
        Assert.Equal(2, frm.lstTrucks.Items.Count)
    End Sub

    ''' <summary>
    ''' frmLoads shows the chosen field's loads, works out a missing gross weight and average yield as it opens,
    ''' and saves an edited sugar percentage.
    ''' </summary>
    <Fact>
    Public Sub LoadsFormShowsRepairsAndSavesLoads()
        PrepareDatabase()
        Execute("INSERT INTO Loads (FieldID, HarvesterID, LoadID, TruckID, Weight, Area, DateLoaded) VALUES ('North', 'A', 1, 'T1', 20, 0.5, #2026-10-01#)")
        Execute("INSERT INTO Loads (FieldID, HarvesterID, LoadID, TruckID, Weight, Area, DateLoaded, GrossWeight) VALUES ('South', 'A', 1, 'T1', 10, 1, #2026-10-01#, 1000)")
        Dim frm As frmMain = StartMain()
        frm.btnLoads.PerformClick()
        Pump(300)
        Dim loads As frmLoads = Application.OpenForms.OfType(Of frmLoads).Single()
        Assert.Equal(1, loads.LoadsDataGridView.Rows.Count)
        ' 20 tons * 2000 lb * 1.03 tare = 41200 lb; 20 tons / 0.5 acres = 40.
        Dim row As DataTable = Query("SELECT GrossWeight, LoadAverageYld FROM Loads WHERE FieldID = 'North'")
        Assert.Equal(41200, CInt(row.Rows(0)(0)))
        Assert.Equal(40.0, CDbl(row.Rows(0)(1)), 3)
        loads.YieldMonDataSet.Tables("Loads").Rows(0)("SugarPerc") = 17.5
        loads.LoadsBindingNavigatorSaveItem.PerformClick()
        Assert.Equal(17.5, CDbl(Query("SELECT SugarPerc FROM Loads WHERE FieldID = 'North'").Rows(0)(0)), 3)
        loads.Close()
    End Sub

    ''' <summary>
    ''' The program's own UTM conversion, used for every GPS fix and stored point: lat 45, lon -98.5 in zone 14 is
    ''' E 539407.65, N 4983071.99 (as GDAL's EPSG:32614 gives it).
    ''' </summary>
    <Fact>
    Public Sub ConvertGeotoUTMGivesZoneMetres()
        Dim X As Double = -98.5, Y As Double = 45.0
        modPublic.ConvertGeotoUTM(X, Y, 14)
        Assert.Equal(539407.65, X, 0)
        Assert.Equal(4983071.99, Y, 0)
    End Sub

    ' The GPS receiver's sentences for one fix: moving east at 5 mph (4.34 knots).
    Private Shared Function NMEA(ByVal i As Integer, Optional ByVal DiffAge As String = "1.0") As String
        Dim t As String = DateTime.UtcNow.ToString("HHmmss.00")
        Dim lon As String = (9830.0 - i * 0.0005).ToString("00000.0000", Globalization.CultureInfo.InvariantCulture)
        Return "$GPGGA," & t & ",4500.0000,N," & lon & ",W,2,09,0.9,400.0,M,-30.0,M," & DiffAge & ",0000*47" & vbCrLf &
               "$GPRMC," & t & ",A,4500.0000,N," & lon & ",W,4.34,90.0," & DateTime.UtcNow.ToString("ddMMyy") & ",,,D*6A" & vbCrLf
    End Function

    Private Shared Sub Feed(ByVal Port As String, ByVal Text As String)
        Using fs As New FileStream(Port, FileMode.Open, FileAccess.Write)
            Dim b() As Byte = Text.Select(Function(c) CByte(AscW(c))).ToArray()
            fs.Write(b, 0, b.Length)
        End Using
    End Sub

    ''' <summary>
    ''' A GPS port that fails to open: after its message the reader is not running and its timer reads nothing, so no
    ''' error follows while the scale runs; Stop then restores the buttons.
    ''' </summary>
    <Fact>
    Public Sub GPSPortThatFailsToOpenStartsNoReading()
        Assert.True(If(Environment.GetEnvironmentVariable("LD_PRELOAD"), "").Contains("ptyioctl"), "LD_PRELOAD must name ptyioctl.so, built from stubs/SerialPty/ptyioctl.c")
        PrepareDatabase()
        Dim scale() As String = PtyPair("scale")
        WriteSettings(Path.Combine(TempFolder, "nogps"), scale(0))
        Dim frm As frmMain = StartMain()
        ClosedDialogs = 0
        frm.btnStartGPS.PerformClick()
        Pump(1500)
        ' Only the port's own message was shown.
        Assert.Equal(1, ClosedDialogs)
        Assert.False(GPS1.IsRunning)
        frm.btnStopGPS.PerformClick()
        Assert.True(frm.btnStartGPS.Enabled)
    End Sub

    ''' <summary>
    ''' End to end: with field, crop and truck chosen, Start opens the GPS and scale ports (socat
    ''' pseudo-terminals named by their /dev/pts paths in the settings). GGA/RMC fixes at 5 Hz and STX-separated
    ''' "Raw,Cal,Header" frames every 200 ms fill the readouts, add the calibrated weight to the truck, log a row per
    ''' fix into the field's TCYM table and plot it on the map; Truck Loaded writes the load and the field
    ''' statistics. Then the error paths: a frame that doesn't parse gives 0/0, a GGA with a bad field is flagged,
    ''' and no GPS data for 3 s raises the no-comm alarm. Stop closes the ports.
    ''' </summary>
    <Fact>
    Public Sub HarvestFedThroughPtysLogsRowsPlotsPointsAndWritesLoad()
        ' Mono opens a pseudo-terminal as a serial port only with the modem-line stand-in preloaded (ptyioctl.c).
        Assert.True(If(Environment.GetEnvironmentVariable("LD_PRELOAD"), "").Contains("ptyioctl"), "LD_PRELOAD must name ptyioctl.so, built from stubs/SerialPty/ptyioctl.c")
        PrepareDatabase()
        Dim gps() As String = PtyPair("gps"), scale() As String = PtyPair("scale")
        WriteSettings(gps(0), scale(0))
        Dim frm As frmMain = StartMain()
        frm.btnStartGPS.PerformClick()
        Pump(300)
        Assert.False(frm.btnStartGPS.Enabled)

        Dim running As Boolean = True
        Dim i As Integer
        Dim feeder As New Thread(Sub()
                                     Dim n As Integer = 0
                                     While running
                                         If n Mod 2 = 0 Then Feed(gps(1), NMEA(n \ 2))
                                         Feed(scale(1), "0060,0050,1" & vbCrLf & BrabeRix.ControlChars.Stx)
                                         n += 1
                                         Thread.Sleep(100)
                                     End While
                                 End Sub) With {.IsBackground = True}
        feeder.Start()
        Pump(6000)

        Assert.Equal("60", frm.lblRawVal.Text)
        Assert.Equal("50", frm.lblCalVal.Text)
        Assert.Equal("Down", frm.lblHeaderStat.Text)
        Assert.True(CInt(frm.lblTruckWeight.Text) > 0)
        Assert.Equal(0, CInt(frm.lblTruckWeight.Text) Mod 50)
        Assert.Equal(50000 - CInt(frm.lblTruckWeight.Text), CInt(frm.lblTruckLeft.Text))
        Assert.Equal(Color.LightGreen, frm.LabelGPSInd.BackColor)
        Assert.Equal("Sats: 9", frm.lblNumSats.Text)
        Dim rows As Integer = Query("SELECT * FROM [North_Beets_A_TCYM]").Rows.Count
        Assert.True(rows > 5, rows & " rows")
        Dim first As DataRow = Query("SELECT * FROM [North_Beets_A_TCYM] ORDER BY ID").Rows(0)
        Assert.Equal(45.0, CDbl(first("Latitude")), 6)
        Assert.Equal(2, CInt(first("GPSStatus")))
        Assert.Equal("A", Trim(first("HarvesterID").ToString))
        Assert.True(frm.MDC1.GetAccessToDrawing("North_Beets_A_TCYM").Count >= rows)
        Assert.NotNull(frm.MDC1.Position)
        ' A new field: the first fix scaled the empty map around the position, so the cursor and points draw.
        Assert.True(frm.MDC1.IsMapScaled)

        ' The load and the field statistics.
        frm.btnNextTruck.PerformClick()
        Dim load As DataTable = Query("SELECT * FROM Loads")
        Assert.Equal(1, load.Rows.Count)
        Assert.Equal("T1", Trim(load.Rows(0)("TruckID").ToString))
        Assert.True(CSng(load.Rows(0)("Area")) > 0)
        Assert.Equal(1, CInt(Query("SELECT LoadCount FROM FieldStats WHERE FieldID = 'North'").Rows(0)(0)))
        ' The next truck fills for a while, then the input stops; its rows carry the next load's ID.
        Pump(3000)
        Assert.Equal(2, CInt(Query("SELECT LoadID FROM [North_Beets_A_TCYM] ORDER BY ID DESC").Rows(0)(0)))
        Assert.Equal("2", frm.lblLoadID.Text)

        ' A frame that doesn't parse counts as 0/0.
        running = False
        feeder.Join()
        Feed(scale(1), "12x4,1000,1" & vbCrLf & BrabeRix.ControlChars.Stx)
        Pump(300)
        Assert.Equal("0", frm.lblRawVal.Text)
        Assert.Equal("0", frm.lblCalVal.Text)
        ' A second zero: the raw average of the last 6 readings is (0 + 0 + 4 * 50) / 6.
        Feed(scale(1), "0000,0000,1" & vbCrLf & BrabeRix.ControlChars.Stx)
        Pump(300)
        Assert.Equal(33, DirectCast(Member(frm, "YieldMon"), YMProcs).RawWeight)
        ' A delay of 0 GPS fixes (the GPS reader's "no delay") leaves the header filter one slot.
        Dim NoDelay As New YMProcs With {.FlowDelayTime = 0}
        NoDelay.CalcTimeBasedData(Nothing)
        ' A GGA whose differential age doesn't parse still gives a position, flagged.
        Feed(gps(1), NMEA(100, "zz") & NMEA(101, "zz"))
        Pump(400)
        Assert.Equal("GGA String Parse Error", frm.lblBadGPS.Text)
        ' No GPS data for 3 s: the alarm hands on a position without a fix, which the quality filter flags.
        Pump(3500)
        Assert.Equal(Color.Red, frm.LabelGPSInd.BackColor)
        Assert.Equal("GPS Status Below Min Criteria", frm.lblBadGPS.Text)

        ' Stop closes the ports and saves the partial load as load 2.
        frm.btnStopGPS.PerformClick()
        Assert.True(frm.btnStartGPS.Enabled)
        Assert.Equal({1, 2}, Query("SELECT LoadID FROM Loads ORDER BY ID").Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToArray())
        ' A truck loaded with no area credited, kept by WriteLoadWithZeroArea, has average yield 0, not load 2's.
        YMSet.WriteLoadWithZeroArea = True
        Dim ym As YMProcs = DirectCast(Member(frm, "YieldMon"), YMProcs)
        ym.YMDataArrived(50, 60, 1, 200, 300, 1)
        ym.NextTruck()
        Assert.Equal(0.0, CDbl(Query("SELECT LoadAverageYld FROM Loads WHERE LoadID = 3").Rows(0)(0)))
        ' Exit saves the last choices.
        frm.ToolStripButtonExit.PerformClick()
        Assert.Contains("<LastVarietyUsed>Var1</LastVarietyUsed>", File.ReadAllText(XMLPath))
    End Sub

End Class
