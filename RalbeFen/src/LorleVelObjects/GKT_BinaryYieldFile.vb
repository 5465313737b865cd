' Stores a harvest yield log as one header, a set of load records and a list of yield points, and
' moves it to and from a binary file and into an external yield editor. WriteToFile and
' ReadFromFile share one layout: a Single version number, then the header, then the loads, then
' the points until the end of the stream. The header's LoadCount is the only thing that tells
' ReadFromFile how many loads follow. OpenInYieldEditor converts the points in memory into the
' editor's record type and hands them over through a temporary file.
Namespace LorleVelObjects
Public Class GKT_BinaryYieldFile
    ''' <summary>
    ''' Replaced as a whole by ReadFromFile; its LoadCount must equal _LoadsInfo.Count before
    ''' writing, or the reader treats loads as points or points as loads.
    ''' </summary>
    Private _YieldFileInfo As New GKT_YieldFileInfo
    Private _LoadsInfo As New List(Of GKT_Load)
    Private _YldRecs As New List(Of GKT_BinaryYieldSite)

#Region "Read/Write File Handling Functions"


    ''' <summary>
    ''' FileMode.Create truncates any existing file, so a failure partway leaves a short file rather
    ''' than the old one.
    ''' </summary>
    Public Sub WriteToFile(ByVal FileName As String)
        ' Open the file
        Dim fs As New IO.FileStream(FileName, IO.FileMode.Create)
        Dim bf As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim bw As New IO.BinaryWriter(fs)
        ' ReadFromFile accepts only the value 1, so this value and the reader's check must change
        ' together.
        Dim aVersion As Single = 1 ' version number for this file
        bw.Write(aVersion)

        'Write out the layer info first
        bf.Serialize(fs, _YieldFileInfo)
        Dim aLoadInfo As GKT_Load
        ' Every load in the list is written, whatever LoadCount says; only LoadCount decides how
        ' many the reader takes back.
        For Each aLoadInfo In _LoadsInfo
            bf.Serialize(fs, aLoadInfo)
        Next

        'Now write out the object list to file
        For Each aYldRec As GKT_BinaryYieldSite In _YldRecs
            ' No record count is written; the reader finds the end of the point list by running
            ' out of stream.
            bf.Serialize(fs, aYldRec)
        Next

        fs.Close()
    End Sub

    ''' <summary>
    ''' Reads back the layout written by WriteToFile through a single FileStream: BinaryReader takes
    ''' the 4 version bytes, then the formatter continues at the same position.
    ''' </summary>
    Public Sub ReadFromFile(ByVal FileName As String)
        Dim aLoadInfo As GKT_Load
        Dim aYldRec As GKT_BinaryYieldSite
        Dim i As Integer
        Dim bf As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
        ' Without this binder the formatter would create whatever types the file names; with it,
        ' anything else raises SerializationException.
        bf.Binder = New YieldFileBinder

        Dim BinaryFS As New IO.MemoryStream
        Dim fs As New IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read)
        Dim aReader As New IO.BinaryReader(fs)
        Dim aVersion As Single

        Try
        aVersion = aReader.ReadSingle
        ' Exit Sub inside the Try still runs the Finally, so the file is closed; the header, loads
        ' and points already in memory stay as they were.
        If aVersion <> 1 Then Exit Sub


        _YieldFileInfo = bf.Deserialize(fs)
        _LoadsInfo.Clear()
        ' With LoadCount 0 this loop is skipped and the next object is taken as the first point.
        For i = 0 To _YieldFileInfo.LoadCount - 1
            aLoadInfo = bf.Deserialize(fs)
            _LoadsInfo.Add(aLoadInfo)
        Next

        'Now Load the double/single arrays
        _YldRecs.Clear()

        ' SerializationException ends the loop. It is raised at the end of the stream and also
        ' when the binder rejects a type, and in both cases the points read so far are kept. Other
        ' exceptions pass through the outer Finally to the caller.
        While True
            Try
                aYldRec = bf.Deserialize(fs)
                _YldRecs.Add(aYldRec)
            Catch ex As System.Runtime.Serialization.SerializationException
                Exit While
            Finally

            End Try
            Dim iPcnt As Single = fs.Position / fs.Length * 99
        End While
        Finally
        fs.Close()
        End Try
    End Sub

    'Only the record types of this file may be read back
    Private Class YieldFileBinder
        Inherits Runtime.Serialization.SerializationBinder

        ''' <summary>
        ''' Only the type's full name is compared; assemblyName is ignored, so a file written by
        ''' another build of this assembly still binds to these types.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Dim allowedTypes() As Type = {GetType(GKT_YieldFileInfo), GetType(GKT_Load), GetType(GKT_BinaryYieldSite)}
            For Each allowedType As Type In allowedTypes
                If allowedType.FullName = typeName Then Return allowedType
            Next
            Throw New Runtime.Serialization.SerializationException("Unexpected type in yield file: " & typeName)
        End Function
    End Class
#End Region


    Public Property YieldFileInfo() As GKT_YieldFileInfo
        Get
            Return _YieldFileInfo
        End Get
        Set(ByVal value As GKT_YieldFileInfo)
            _YieldFileInfo = value
        End Set
    End Property

    ''' <summary>
    ''' The getter hands out the live list, so callers that add loads must also update
    ''' YieldFileInfo.LoadCount before writing.
    ''' </summary>
    Public Property LoadsInfo() As List(Of GKT_Load)
        Get
            Return _LoadsInfo
        End Get
        Set(ByVal value As List(Of GKT_Load))
            _LoadsInfo = value
        End Set
    End Property

    Public Property YldRecs() As List(Of GKT_BinaryYieldSite)
        Get
            Return _YldRecs
        End Get
        Set(ByVal value As List(Of GKT_BinaryYieldSite))
            _YldRecs = value
        End Set
    End Property

    ''' <summary>
    ''' Builds one editor record per point, in list order, then writes them to a temporary .BYF file
    ''' and opens the editor on it. Nothing is read back into YldRecs afterwards.
    ''' </summary>
    Sub OpenInYieldEditor()
        Dim TempByfList As New List(Of YieldEditor.BinaryYieldSite)
        Dim aByfRec As YieldEditor.BinaryYieldSite
        Dim rCnt As Integer
        For Each aGKTRec As GKT_BinaryYieldSite In YldRecs
            ' RecordID is 1-based: the first point gets 1, the tenth gets 10.
            rCnt += 1
            aByfRec.Distance = aGKTRec.Distance
            aByfRec.Duration = aGKTRec.Duration
            aByfRec.Elevation = aGKTRec.Altitude
            aByfRec.Flags = aGKTRec.Flags
            ' Flow receives pounds per second unscaled; Elevation receives Altitude and YEflag
            ' receives DeletedCode.
            aByfRec.Flow = aGKTRec.LbsPerSec
            aByfRec.Latitude = aGKTRec.Latitude
            aByfRec.Longitude = aGKTRec.Longitude
            aByfRec.LoadVar = aGKTRec.LoadID
            aByfRec.MachineID = 0
            aByfRec.Mappable = 1
            aByfRec.Moisture = aGKTRec.Moisture
            aByfRec.Pass = aGKTRec.Pass
            aByfRec.RecordID = rCnt
            aByfRec.Swath = aGKTRec.Swath
            ' TimeOfFixAL is seconds after the reference time; CInt raises OverflowException if
            ' that count exceeds the Integer range.
            aByfRec.Time1970 = CInt(aGKTRec.TimeOfFixAL)
            aByfRec.YEflag = aGKTRec.DeletedCode
            TempByfList.Add(aByfRec)
        Next
        Dim aYieldEditor As New YieldEditor
        Dim ByfFileName As String
        Dim ProjName As String = My.Computer.FileSystem.GetTempFileName
        ' GetTempFileName creates an empty .tmp file, deleted once the name is taken; ChangeExtension
        ' only changes the name that is then written.
        ByfFileName = IO.Path.ChangeExtension(ProjName, ".BYF")
        IO.File.Delete(ProjName)
        ProjName = IO.Path.ChangeExtension(ProjName, ".BYF")
        ' The file must be written before OpenYieldEditor is called, because the editor is given
        ' only its name; the same path is passed as both file and project name.
        aYieldEditor.WriteYieldSitesYEFormat(ByfFileName, TempByfList)
        aYieldEditor.OpenYieldEditor(ByfFileName, ProjName, "", "")
    End Sub

#Region "Embedded Classes"
    ''' <summary>
    ''' Serialized as a whole; its field names are part of the file format.
    ''' </summary>
    <Serializable()> Public Class GKT_YieldFileInfo
        Public GrowerName As String
        Public FarmName As String
        Public FieldName As String
        Public LoadCount As Integer
        Public Crop As String
        Public CropYear As Integer
    End Class

    ''' <summary>
    ''' One entry per load. ReadFromFile expects exactly LoadCount of these straight after the
    ''' header.
    ''' </summary>
    <Serializable()> Public Class GKT_Load
        Public FieldID As String
        Public HarvesterID As String
        Public LoadID As Integer
        Public TruckID As String
        Public LoadWeight As Single
        Public LoadArea As Single
        Public DateLoaded As DateTime
        Public QualityFacName1 As String
        Public QualityVal1 As Single
        Public QualityFacName2 As String
        Public QualityVal2 As Single
        Public QualityFacName3 As String
        Public QualityVal3 As Single
        Public QualityFacName4 As String
        Public QualityVal4 As Single
    End Class

    ''' <summary>
    ''' BinaryFormatter stores these private fields by name, so renaming a field or changing its
    ''' type stops files written earlier from reading back. Most values are kept as scaled integers,
    ''' and the properties below multiply or divide by the scale.
    ''' </summary>
    <Serializable()> Public Class GKT_BinaryYieldSite
        ''' <summary>
        ''' For example, a latitude of 41.1234567 is stored as 41123457 and reads back as 41.123457;
        ''' the Integer range holds any value within ±180 at this scale.
        ''' </summary>
        Private GPSLatX1Mill As Integer ' latitude * 1000000
        Private GPSLonX1Mill As Integer ' longitude * 1000000
        ''' <summary>
        ''' At a scale of 100, a Short holds speeds only up to 327.67; setting a larger value raises
        ''' OverflowException.
        ''' </summary>
        Private SpeedX100 As Short ' speed * 100
        Private HeadingX100 As Short ' heading * 100
        Private AltX100 As Integer ' altitude * 100
        Private _TimeofFix As DateTime ' Date/Time at which point was collected.
        Private _Duration As Short
        Private HDOPx100 As Short ' HDOP * 100
        Private _DiffStatus As Boolean
        Private _Pass As Short  ' Pass number for the piece of equipment at the time the point was collected.
        Private YieldX100 As Integer ' yield * 100
        Private LBSPerSecX100 As Integer ' lbs/sec * 100
        Private DistX10 As Integer ' distance * 10
        Private SwathX10 As Integer ' swath * 10
        Private ShaftRPMX10 As Short ' shaft rpm * 10
        Private RawWeightX100 As Short ' raw weight * 100
        ''' <summary>
        ''' A factor of 1.234567 is stored as 123457 and reads back as 1.23457, so five decimals
        ''' survive.
        ''' </summary>
        Private CalFactorX100000 As Integer ' calibration factor * 100000
        Private _MoistureX10 As Short ' moisture * 10
        Private _YECode As Short
        Private _LoadID As String
        Private _Treatment As String
        Private _Hybrid As String
        Private _MachineID As String
        Private _Flags As Integer


#Region "Properties"
        ''' <summary>
        ''' The Double-to-Integer conversion rounds to the nearest whole value with ties to even. As
        ''' a result, a round trip keeps six decimal places.
        ''' </summary>
        Property Longitude() As Double
            Get
                Return GPSLonX1Mill / 1000000
            End Get
            Set(ByVal value As Double)
                GPSLonX1Mill = value * 1000000
            End Set
        End Property
        Property Latitude() As Double
            Get
                Return GPSLatX1Mill / 1000000
            End Get
            Set(ByVal value As Double)
                GPSLatX1Mill = value * 1000000
            End Set
        End Property

        Property Altitude() As Double
            Get
                Return AltX100 / 100
            End Get
            Set(ByVal value As Double)
                AltX100 = value * 100
            End Set
        End Property
        Property Speed() As Single
            Get
                Return SpeedX100 / 100
            End Get
            Set(ByVal value As Single)
                SpeedX100 = value * 100
            End Set
        End Property
        Property Heading() As Single
            Get
                Return HeadingX100 / 100
            End Get
            Set(ByVal value As Single)
                HeadingX100 = value * 100
            End Set
        End Property

        Property HDOP() As Single
            Get
                Return HDOPx100 / 100
            End Get
            Set(ByVal value As Single)
                HDOPx100 = value * 100
            End Set
        End Property


        ''' <summary>
        ''' Expresses _TimeofFix as whole seconds from the reference time in aDateRef. For example,
        ''' a fix one day after it reads 86400, and setting 86400 restores that instant; sub-second
        ''' parts are lost.
        ''' </summary>
        Property TimeOfFixAL() As Long
            Get
                Dim aDateRef As Date = Convert.ToDateTime("#1/1/1970 12:00:00 AM#")
                Return DateDiff(DateInterval.Second, aDateRef, _TimeofFix)
            End Get
            Set(ByVal value As Long)
                Dim aDateRef As Date = Convert.ToDateTime("#1/1/1970 12:00:00 AM#")
                _TimeofFix = DateAdd(DateInterval.Second, value, aDateRef)
            End Set
        End Property
        Property TimeOfFix() As Date
            Get
                Return _TimeofFix
            End Get
            Set(ByVal value As Date)
                _TimeofFix = value
            End Set
        End Property

        Property CalFactor() As Single
            Get
                Return CalFactorX100000 / 100000
            End Get
            Set(ByVal value As Single)
                CalFactorX100000 = value * 100000
            End Set
        End Property
        Property RawWeight() As Single
            Get
                Return RawWeightX100 / 100
            End Get
            Set(ByVal value As Single)
                RawWeightX100 = value * 100
            End Set
        End Property
        ''' <summary>
        ''' Takes and returns whole values: setting 15 stores 150, and reading divides back to 15.0
        ''' and converts to Short. As a result, the tenths scale never carries a fraction through
        ''' this property.
        ''' </summary>
        Property Moisture() As Short
            Get
                Return _MoistureX10 / 10
            End Get
            Set(ByVal value As Short)
                _MoistureX10 = value * 10
            End Set
        End Property
        Property LbsPerSec() As Single
            Get
                Return LBSPerSecX100 / 100
            End Get
            Set(ByVal value As Single)
                LBSPerSecX100 = value * 100
            End Set
        End Property
        Property Duration() As Short
            Get
                Return _Duration
            End Get
            Set(ByVal value As Short)
                _Duration = value
            End Set
        End Property
        Property Distance() As Single
            Get
                Return DistX10 / 10
            End Get
            Set(ByVal value As Single)
                DistX10 = value * 10
            End Set
        End Property
        Property Swath() As Single
            Get
                Return SwathX10 / 10
            End Get
            Set(ByVal value As Single)
                SwathX10 = value * 10
            End Set
        End Property
        Property ShaftRPM() As Single
            Get
                Return ShaftRPMX10 / 10
            End Get
            Set(ByVal value As Single)
                ShaftRPMX10 = value * 10
            End Set
        End Property
        Property Yield() As Single
            Get
                Return YieldX100 / 100
            End Get
            Set(ByVal value As Single)
                YieldX100 = value * 100
            End Set
        End Property

        Property DiffStatus() As Boolean
            Get
                Return _DiffStatus
            End Get
            Set(ByVal value As Boolean)
                _DiffStatus = value
            End Set
        End Property
        Property Pass() As Short
            Get
                Return _Pass
            End Get
            Set(ByVal value As Short)
                _Pass = value
            End Set
        End Property
        ''' <summary>
        ''' Wraps _YECode; OpenInYieldEditor passes it to the editor as YEflag.
        ''' </summary>
        Property DeletedCode() As Short
            Get
                Return _YECode
            End Get
            Set(ByVal value As Short)
                _YECode = value
            End Set
        End Property
        Property LoadID() As String
            Get
                Return _LoadID
            End Get
            Set(ByVal value As String)
                _LoadID = value
            End Set
        End Property
        Property TreatmentID() As String
            Get
                Return _Treatment
            End Get
            Set(ByVal value As String)
                _Treatment = value
            End Set
        End Property
        Property Hybrid() As String
            Get
                Return _Hybrid
            End Get
            Set(ByVal value As String)
                _Hybrid = value
            End Set
        End Property
        Property MachineID() As String
            Get
                Return _MachineID
            End Get
            Set(ByVal value As String)
                _MachineID = value
            End Set
        End Property
        Property Flags() As Integer
            Get
                Return _Flags
            End Get
            Set(ByVal value As Integer)
                _Flags = value
            End Set
        End Property
#End Region
    End Class
#End Region
End Class
End Namespace
