''' <summary>
''' Stucture of BrabeRix variables stored as settings in YM.XML file.
''' </summary>
Public Class YMSettings

    ''' <summary>
    ''' XMLFileName is marked XmlIgnore, so it is never written to the file. An instance returned by
    ''' deserialization has it unset until the caller assigns it again.
    ''' </summary>
    Dim _XMLFileName As String
    Dim _MDBFile As String
    Dim _MinGPSQualityForMark As Integer
    Dim _MapPath As String
    Dim _GPSPort As String
    Dim _BaudRate As Integer
    Dim _DataBits As Integer
    Dim _StopBits As Integer
    Dim _UTMZone As Integer
    Dim _MarkWithoutDiff As Integer
    Dim _RowWidth As Single
    Dim _RowCount As Integer
    Dim _YMDelayTime As Integer
    Dim _YMFilterPeriod As Integer
    Dim _HarvesterID As String
    Dim _TarePercent As Single
    Dim _Slot4Index As Integer
    Dim _Slot3Index As Integer
    Dim _Slot2Index As Integer
    Dim _Slot1Index As Integer
    Dim _Slot0Index As Integer
    Dim _ParityBits As Integer
    Dim _LowEndColorBarVal As Single
    Dim _HighEndColorBarVal As Single
    Dim _YieldMonSerPort As String '10/31/2011
    Dim _LastLoadedField As String '3/14/2012
    Dim _LastVarietyUsed As String '3/14/2012
    Dim _WriteLoadWithZeroArea As Boolean
    Dim _LastLoadedCrop As String '6/27/2015
    Dim _YieldMonConnectionString As String '3/25/2021
    Dim _UpgradeSettingsNoticeDisplayed As Boolean
    
    'if for whatever reason program updates added new settings then it should set defaults for settings during the first run.
    Private Sub SetDefaults()
        'Here should be set defaults for all settings added after initial release of program.
        'The yield monitor connection string
        _YieldMonConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=C:\LorleVel\LorleVel.mdb"
        ' TarePercent is not set here and stays 0 in a newly created file.
        _MinGPSQualityForMark = 1
        _MapPath = "C:\LorleVel\"
        _GPSPort = "COM1"
        _BaudRate = 4800
        _DataBits = 8
        _StopBits = 1
        _UTMZone = 14
        _MarkWithoutDiff = 0
        _RowWidth = 22.0
        _RowCount = 8
        _YMDelayTime = 8
        _YMFilterPeriod = 4
        _HarvesterID = "A"
        _Slot4Index = 4
        _Slot3Index = 3
        _Slot2Index = 2
        _Slot1Index = 1
        _Slot0Index = 0
        _ParityBits = 0
        _LowEndColorBarVal = 5
        _HighEndColorBarVal = 35
        _YieldMonSerPort = "Com2"
        _LastLoadedCrop = "Beets"
        _LastLoadedField = ""
        _LastVarietyUsed = ""
        _WriteLoadWithZeroArea = False
        'Location of LorleVel Yield Monitor Database
        _MDBFile = System.IO.Path.Combine(YDataDIR, "LorleVel.mdb")  '7/16/2018
        ' A new file starts with True. A file lacking this element deserializes it as False, unless
        ' CreateFromFile sets defaults.
        _UpgradeSettingsNoticeDisplayed = True
    End Sub
    ''' <summary>
    ''' Save current settings to XML file in program directory.
    ''' </summary>
    ''' <returns>Boolean - true if successfuly saved</returns>  '5/3/2017
    ''' <remarks>Dim YieldMonSet.Save()</remarks>
    Function Save() As Boolean 'True once the settings file has been written.
        ' XMLFileName must be a full path with a directory part before Save is called. The folder
        ' is created if missing.
        Dim DirInfo As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(System.IO.Path.GetDirectoryName(_XMLFileName))
        'CreateDir if not exists
        If Not DirInfo.Exists Then
            DirInfo.Create()
        End If
        Dim FilePath As String = _XMLFileName
        Dim FileInfoObj As System.IO.FileInfo = New System.IO.FileInfo(FilePath)
        'if file exists then delete it to recreate it. Because it is easy to do this.
        If FileInfoObj.Exists Then  'Delete() throws error if file does not exist.
            ' From this delete until Close, a failure while serializing leaves the file missing or
            ' partly written. CreateFromFile then either writes defaults or throws on the partial
            ' XML.
            FileInfoObj.Delete()
        Else
            'Nothing. Create from scratch.
        End If
        'Serialize the Class object into XMLFile.
        Dim Serializer As New System.Xml.Serialization.XmlSerializer(GetType(YMSettings))
        Dim XFS As New System.IO.FileStream(FilePath, System.IO.FileMode.Create)
        ' The parameterless UTF8Encoding writes no byte order mark.
        Dim XSW As New System.IO.StreamWriter(XFS, New System.Text.UTF8Encoding)
        Serializer.Serialize(XSW, Me)
        ' Closing the writer also closes XFS.
        XSW.Close()
        ' Never returns False. Any failure above surfaces as an exception instead.
        Return True
    End Function
    ''' <summary>
    ''' Attempts to load XML settings from the XML settings file.  If file is not found, creates XML file and sets defaults. 
    ''' </summary>
    ''' <remarks> Dim YM_Settings As New YMSettings
    ''' YM_Settings = YM_Settings.CreateFromFile()</remarks>
    Function CreateFromFile(ByVal SetDefaultsBeforeSave As Boolean) As YMSettings
        ' When the file exists the caller gets this new instance, not Me. Me keeps its values and
        ' its XMLFileName, so the caller has to use the return value.
        Dim NewSettingsClass As New YMSettings
        Dim FileInfoObj As New System.IO.FileInfo(_XMLFileName)
        Dim DirInfo As New System.IO.DirectoryInfo(FileInfoObj.DirectoryName)
        'if dir does not exist create it.
        If Not DirInfo.Exists Then
            DirInfo.Create()
        End If
        If FileInfoObj.Exists Then
            'Deserialize the Class object from XMLFile.
            Dim XDeserializer As New System.Xml.Serialization.XmlSerializer(GetType(YMSettings))
            ' Malformed XML makes Load throw XmlException.
            Dim XFS As New System.IO.FileStream(FileInfoObj.FullName, System.IO.FileMode.Open)
            Dim XDoc As New System.Xml.XmlDocument
            Try
                XDoc.Load(XFS)
            Finally
                XFS.Close()
            End Try
            ' With SetDefaultsBeforeSave, elements missing from an older file (settings added after
            ' it was written) are taken from the defaults. Without it they stay at the type default,
            ' 0, Nothing or False.
            If SetDefaultsBeforeSave Then
                NewSettingsClass.SetDefaults()
                Dim DefaultsDoc As New System.Xml.XmlDocument
                Using XW As System.Xml.XmlWriter = DefaultsDoc.CreateNavigator.AppendChild
                    XDeserializer.Serialize(XW, NewSettingsClass)
                End Using
                For Each DefaultElement As System.Xml.XmlNode In DefaultsDoc.DocumentElement.ChildNodes
                    If XDoc.DocumentElement(DefaultElement.Name) Is Nothing Then XDoc.DocumentElement.AppendChild(XDoc.ImportNode(DefaultElement, True))
                Next
            End If
            NewSettingsClass = CType(XDeserializer.Deserialize(New System.Xml.XmlNodeReader(XDoc)), YMSettings)
            Return NewSettingsClass
        Else
            ' Without SetDefaultsBeforeSave the new file holds whatever Me already has. For a
            ' fresh instance that is 0, Nothing and False throughout.
            If SetDefaultsBeforeSave Then
                SetDefaults()
            End If
            Save()

            ' Only this branch returns Me, so XMLFileName stays set and a later Save writes back
            ' to the same path.
            Return Me
        End If
    End Function
    ''' <summary>
    ''' Filename of xml settings file
    ''' </summary>
    ''' <value>String.</value>
    ''' <returns>String</returns>
    ''' <remarks>YieldMonSet.XMLFileName</remarks>
    <Xml.Serialization.XmlIgnore()> _
    Public Property XMLFileName() As String
        Get
            Return _XMLFileName
        End Get
        Set(ByVal value As String)
            _XMLFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Access database filename for harvest data logging
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>
    ''' MDBFile is the database file where harvest and load data is logged. 
    ''' </remarks>
    Public Property MDBFile() As String
        Get
            Return _MDBFile
        End Get
        Set(ByVal Value As String)
            _MDBFile = Value
        End Set
    End Property

    ''' <summary>
    ''' GPS Quality value below which GPS harvest positions will not be logged.
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>  
    ''' <remarks>YMSettings. will not log harvest positions if harvester GPS fix mode quality is reported
    ''' lower than this value. Usually should accept 1=Standard GPS(SPP).  5=Float RTK and 
    ''' 6=WAAS could be considered undesirable fixes in the case of subsurface drip
    ''' </remarks>
    Public Property MinGPSQualityForMark() As Integer
        Get
            Return _MinGPSQualityForMark
        End Get
        Set(ByVal Value As Integer)
            _MinGPSQualityForMark = Value
        End Set
    End Property

    ''' <summary>
    ''' Path for storing backup map shapefiles of harvest data and exports of mdb harvest data.
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>User selects map directory at startup.</remarks>
    Public Property MapPath() As String
        Get
            Return _MapPath
        End Get
        Set(ByVal Value As String)
            _MapPath = Value
        End Set
    End Property

    ''' <summary>
    ''' GPS serial port name.  Last used COM port name.
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    '''<remarks>
    ''' GPSPort is name of GPS serial port where GPS is connected. 
    ''' </remarks>
    Public Property GPSPort() As String
        Get
            Return _GPSPort
        End Get
        Set(ByVal value As String)
            _GPSPort = value
        End Set
    End Property

    ''' <summary>
    ''' Serial port baud rate - typically 4800 for GPS
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks>
    ''' Baud rate must be same as serial device at other end of serial connection
    ''' Must be 2400, 4800, 9600, 14400, 19200, 28800, 38400, 57600, 115200, 230400, 250000, or 500000
    ''' </remarks>
    Public Property BaudRate() As Integer
        Get
            Return _BaudRate
        End Get
        Set(ByVal Value As Integer)
            _BaudRate = Value
        End Set
    End Property

    ''' <summary>
    ''' Serial port data bits - how many data bits of information are included in each serial send between devices.
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks>
    ''' Software will not communicate if this is not same as the serial device at other end of the serial communications
    ''' Typically, will be 8 for GPS data.
    ''' </remarks>
    Public Property DataBits() As Integer
        Get
            Return _DataBits
        End Get
        Set(ByVal value As Integer)
            _DataBits = value
        End Set
    End Property

    ''' <summary>
    ''' Serial port stop bit status - 0=none, 1=one, and 2=two 
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks>
    ''' Software will not communicate with another serial device unless serial port stop bits
    ''' is the same at both ends of the serial connection. Standard is Stop bits = 1 (one)
    ''' </remarks>
    Public Property StopBits() As Integer
        Get
            Return _StopBits
        End Get
        Set(ByVal value As Integer)
            _StopBits = value
        End Set
    End Property

    ''' <summary>
    ''' UTM Zone for mapping
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks>
    ''' Default value is 14
    ''' User selects utm zone 
    ''' </remarks>
    Public Property UTMZone() As Integer
        Get
            Return _UTMZone
        End Get
        Set(ByVal value As Integer)
            _UTMZone = value
        End Set
    End Property

    Public Property MarkWithoutDiff() As Integer
        Get
            Return _MarkWithoutDiff
        End Get
        Set(ByVal value As Integer)
            _MarkWithoutDiff = value
        End Set
    End Property

    Public Property RowWidth() As Single
        Get
            Return _RowWidth
        End Get
        Set(ByVal value As Single)
            _RowWidth = value
        End Set
    End Property

    Public Property RowCount() As Integer
        Get
            Return _RowCount
        End Get
        Set(ByVal value As Integer)
            _RowCount = value
        End Set
    End Property

    Public Property YMDelayTime() As Integer
        Get
            Return _YMDelayTime
        End Get
        Set(ByVal value As Integer)
            _YMDelayTime = value
        End Set
    End Property

    Public Property YMFilterPeriod() As Integer
        Get
            Return _YMFilterPeriod
        End Get
        Set(ByVal value As Integer)
            _YMFilterPeriod = value
        End Set
    End Property

    Public Property HarvesterID() As String
        Get
            Return _HarvesterID
        End Get
        Set(ByVal value As String)
            _HarvesterID = value
        End Set
    End Property

    Public Property TarePercent() As Single
        Get
            Return _TarePercent
        End Get
        Set(ByVal value As Single)
            _TarePercent = value
        End Set
    End Property


    Public Property Slot4Index() As Integer
        Get
            Return _Slot4Index
        End Get
        Set(ByVal value As Integer)
            _Slot4Index = value
        End Set
    End Property
    Public Property Slot3Index() As Integer
        Get
            Return _Slot3Index
        End Get
        Set(ByVal value As Integer)
            _Slot3Index = value
        End Set
    End Property
    Public Property Slot2Index() As Integer
        Get
            Return _Slot2Index
        End Get
        Set(ByVal value As Integer)
            _Slot2Index = value
        End Set
    End Property
    Public Property Slot1Index() As Integer
        Get
            Return _Slot1Index
        End Get
        Set(ByVal value As Integer)
            _Slot1Index = value
        End Set
    End Property
    Public Property Slot0Index() As Integer
        Get
            Return _Slot0Index
        End Get
        Set(ByVal value As Integer)
            _Slot0Index = value
        End Set
    End Property

    Public Property ParityBits() As Integer
        Get
            Return _ParityBits
        End Get
        Set(ByVal value As Integer)
            _ParityBits = value
        End Set
    End Property

    Public Property LowEndColorBarVal() As Single
        Get
            Return _LowEndColorBarVal
        End Get
        Set(ByVal value As Single)
            _LowEndColorBarVal = value
        End Set
    End Property
    Public Property HighEndColorBarVal() As Single
        Get
            Return _HighEndColorBarVal
        End Get
        Set(ByVal value As Single)
            _HighEndColorBarVal = value
        End Set
    End Property

    Public Property YieldMonSerPort() As String
        Get
            Return _YieldMonSerPort
        End Get
        Set(ByVal value As String)
            _YieldMonSerPort = value
        End Set
    End Property

    Public Property LastLoadedField() As String
        Get
            Return _LastLoadedField
        End Get
        Set(ByVal value As String)
            _LastLoadedField = value
        End Set
    End Property

    Public Property LastVarietyUsed() As String
        Get
            Return _LastVarietyUsed
        End Get
        Set(ByVal value As String)
            _LastVarietyUsed = value
        End Set
    End Property

    Public Property WriteLoadWithZeroArea() As Boolean
        Get
            Return _WriteLoadWithZeroArea
        End Get
        Set(ByVal value As Boolean)
            _WriteLoadWithZeroArea = value
        End Set
    End Property

    ''' <summary>
    ''' Last crop selected by user for yiled data
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>User selects crop when program is first started. Default value is Beets.
    ''' </remarks>
    Public Property LastLoadedCrop() As String
        Get
            Return _LastLoadedCrop
        End Get
        Set(ByVal value As String)
            _LastLoadedCrop = value
        End Set
    End Property

    ''' <summary>
    ''' The Yield Monitor connection string.  This string is helpful to modify settings if needed and used many times in the program.
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>Property created on 3/25/2021</remarks>
    Public Property YieldMonConnectionString() As String
        Get
            Return _YieldMonConnectionString
        End Get
        Set(ByVal value As String)
            _YieldMonConnectionString = value
        End Set
    End Property

    Public Property UpgradeSettingsNoticeDisplayed() As Boolean
        Get
            Return _UpgradeSettingsNoticeDisplayed
        End Get
        Set(ByVal value As Boolean)
            _UpgradeSettingsNoticeDisplayed = value
        End Set
    End Property

End Class
