Imports RalbeFen

''' <summary>
''' The GPS, unit and path fields below are shared by every form, because module members are global.
''' </summary>
Module modPublic
    Public AllUsersAppDataRoot As String
    Public AllUsersApplicationData As String
    Public YMSet As YMSettings
    Public Declare Function GetShortPathName Lib "kernel32" Alias "GetShortPathNameA" _
(ByVal lpszLongPath As String, ByVal lpszShortPath As String, ByVal cchBuffer As Integer) As Integer
    Public WithEvents GPS1 As GPSReader
    Public UOMConvert As UOM


#Region "Measuring Util"


    Public _DBName As String
    Public AreaMeasure As UOM.AreaMeasureUnit
    Public LinearMeasure As UOM.LinearMeasureUnit

#End Region


    Public TempSelItems As List(Of String)
    Public KeyCode As String
    Public TempStringHolder As String
    Public MapLoaded As Boolean
    Public mUTMZone As Integer
    Public SelItem As String
    'GIS stuff
    Public Sub ConvertGeotoUTM(ByRef X As Double, ByRef Y As Double, ByVal UTMZone As Integer)
        'returns X and Y in terms of UTM Coordinates
        Const EQ_RAD As Integer = 6378137
        Const UTM_F0 As Double = 0.9996
        ' 500000 is the false easting, so the zone's central meridian maps to an easting of
        ' 500000.
        Const XOFFSET As Integer = 500000
        ' note-the local variables here
        ' have nothing to do with the
        ' package variables with similar names
        Dim PHI, LAM As Double
        Dim A As Double
        Dim V, T, C, LAM0, M As Double
        Dim UTMNORTH, UTMEast As Double
        Const AE As Double = 0.00669437999013 ''A squared-e squared
        Const MK0 As Double = 0.998324298443514
        Const K2 As Double = 0.00251460716393445
        Const K4 As Double = 0.00000263930530589215
        Const K6 As Double = 0.00000000359078972181986
        Const K8 As Double = 0.0000000000390652237294388
        Const K10 As Double = 0.0000000000000710845322887022
      
        'constants, generally don't change
        'note,5 cases: Zone 10:  L(O)N=-123 (Pacific Northwest)
        'zone 11: L(O)N=-117 (Southwest and far West Texas)
        'zone 13: L(O)N=-105  (Western plains)
        'zone 14 L(o)n=-99 Base is eastern plains
        'zone 16 L(o)n=-87 MidWest and parts of TN,KY,and Georgia

        ''calculate the ellipsoidal to UTM conversion
        ' Degrees are divided by 180/PI (57.2958) to give radians.
        PHI = Y / (180 / Math.PI)
        LAM = X / (180 / Math.PI)


        ' This series gives the distance along the meridian from the equator to PHI, scaled by
        ' UTM_F0.
        A = UTM_F0 * EQ_RAD * (MK0 * PHI - K2 * Math.Sin(2 * PHI) + K4 * Math.Sin(4 * PHI) - K6 * Math.Sin(6 * PHI) + K8 * Math.Sin(8 * PHI) - K10 * Math.Sin(10 * PHI))

        ' This is the zone's central meridian in degrees. For example, zone 14 gives 14*6-183 =
        ' -99, matching the note above.
        LAM0 = (UTMZone * 6 - 183)

        M = (X - LAM0) / (180 / Math.PI) * Math.Cos(PHI)

        V = UTM_F0 * EQ_RAD / (Math.Sqrt(1 - AE * Math.Pow(Math.Sin(PHI), 2)))

        C = AE * Math.Pow(Math.Cos(PHI), 2) / (1 - AE)
        T = Math.Pow(Math.Tan(PHI), 2)


        UTMEast = (((2 * T - 58) * T + 14) * C + (T - 18) * T + 5) * (M ^ 2 / 20) + C - T + 1
        UTMEast = (UTMEast * (M ^ 2 / 6) + 1) * V * M + XOFFSET

        UTMNORTH = ((T - 58) * T + 61) * (M ^ 2 / 30) + (9 + 4 * C) * C - T + 5
        UTMNORTH = (UTMNORTH * (M ^ 2 / 12) + 1) * V * (M ^ 2 / 2) * Math.Tan(PHI) + A

        ' A value within 0.01 below a whole number is pushed past it. For example, 1234.995
        ' becomes 1235.005.
        If Int(UTMEast + 0.01) = Int(UTMEast) + 1 Then UTMEast = UTMEast + 0.01
        If Int(UTMNORTH + 0.01) = Int(UTMNORTH) + 1 Then UTMNORTH = UTMNORTH + 0.01

        
        X = Math.Round(UTMEast, 3)
        Y = Math.Round(UTMNORTH, 3)


    End Sub
    Public Sub CalcOffsetPosUTM(ByVal StartNorth As Double, StartEast As Double, ByVal OffsetFeet As Double, ByVal OffsetBearing As Double, ByVal Bearing As Double, ByRef OutNorth As Double, ByRef OutEast As Double)
        ' The bearing is turned by 90 plus the offset angle. Only one 360 is removed, but Sin and
        ' Cos give the same result either way.
        Bearing = Bearing + 90 + OffsetBearing
        If Bearing > 360 Then Bearing = Bearing - 360
        Dim RadFromVehCtr As Double
        Dim OffsetRads As Double = Bearing / 180 * Math.PI
        ' The offset is taken in US survey feet and converted to metres, so StartNorth and
        ' StartEast must be metres.
        RadFromVehCtr = CDbl(UOMConvert.ConvertLinear(OffsetFeet, UOM.LinearMeasureUnit.US_SurveyFoot, UOM.LinearMeasureUnit.Meter))
        ' For example, with Bearing 0 and OffsetBearing 0 the angle is 90. North grows by the full
        ' offset and East is unchanged.
        OutNorth = StartNorth + (Math.Sin(OffsetRads) * RadFromVehCtr)
        OutEast = StartEast - (Math.Cos(OffsetRads) * RadFromVehCtr)

    End Sub
    Public Function AppPath() As String
        AppPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        ' This version always ends in a backslash; the AppPath in modCommonFunctions does not.
        If Not AppPath.EndsWith("\") Then AppPath = AppPath & "\"
    End Function
    Public Function ReplaceIllegalChars(ByVal Instring As String) As String
        ' Spaces are replaced too, so "a b:c" becomes "a_b_c".
        Dim IllegalChars As String = "! `~[]\/*:?<>|}"
        Dim ReplaceChar As Char = System.Convert.ToChar("_")
        Dim ChArray() As Char = IllegalChars.ToCharArray
        For Each MyChar As Char In ChArray
            Dim Pos As Integer = Instring.IndexOf(MyChar)
            If Pos > -1 Then
                Instring = Instring.Replace(MyChar, ReplaceChar)
            End If
        Next
        Return Instring
    End Function


    Public Function GetShortName(ByVal sLongFileName As String) As String
        Dim lRetVal As Integer, sShortPathName As String, iLen As Integer
        'Set up buffer area for API function call return
        sShortPathName = Space(255)
        iLen = Len(sShortPathName)
        'Call the function
        Dim fi As New System.IO.FileInfo(sLongFileName)
        ' GetShortPathName only resolves paths that exist, so a missing file is created before the
        ' call.
        If fi.Exists Then
            lRetVal = GetShortPathName(sLongFileName, sShortPathName, iLen)
            ' A return of 0 means the call failed, and Left then gives an empty string.
            GetShortName = Left(sShortPathName, lRetVal)
        Else
            fi.Create()
            lRetVal = GetShortPathName(sLongFileName, sShortPathName, iLen)
            GetShortName = Left(sShortPathName, lRetVal)

            fi = Nothing
            fi = New System.IO.FileInfo(sLongFileName)
           
        End If

    End Function

    Public Sub CenterForm(ByVal Form2Center As System.Windows.Forms.Form)

        With Form2Center
            ' This uses the full primary screen, not the working area. For example, an 800-wide
            ' form on a 1920-wide screen gets Left 560.
            .Left = CInt((Screen.PrimaryScreen.Bounds.Width / 2) - (.Width / 2))
            .Top = CInt((Screen.PrimaryScreen.Bounds.Height / 2) - (.Height / 2))
        End With
    End Sub
    Public RootDataPath As String

    Public Client As String
    Public GPSConsumed As Boolean

    Public NewGrower As String
    Public NewField As String
    Public GPSIsRunning As Boolean

    Public Function FormatNumberCommasAndDecimals(ByVal Value As Double, ByVal DecimalPoints As Integer, ByVal Prefix As String, ByVal Suffix As String) As String
        Dim MaskString As String = "##,###,##0"
        If DecimalPoints > 0 Then
            Dim TempString As String = ".000000000"
            ' DecimalPoints must be 0 to 9, or Substring throws. With 2, the mask becomes
            ' "##,###,##0.00" and 1234.5 with "$" and "ac" gives "$1,234.50 ac".
            MaskString += TempString.Substring(0, DecimalPoints + 1)
        End If
        ' The space before Suffix is always added, even when Suffix is empty.
        FormatNumberCommasAndDecimals = Prefix & Format(Value, MaskString) & " " & Suffix
    End Function
    Public LogoBitmap As Bitmap
    Public LogoPath As String
    Public LogoFile As String
    Public PalPath As String
    Public PalFile As String

    Public Const ByteNullVal As Byte = 255
    Public Const SingleNullVal As Single = 1.70141E+38F
    Public Const DoubleNullVal As Single = Single.PositiveInfinity

    Public GenEnabled As Boolean
    Public TopoEnabled As Boolean
    Public ConfMapEnabled As Boolean
    Public VerisZonesEnabled As Boolean
    Public MultiClientEnabled As Boolean
    Public CreateTopoMapEnabled As Boolean
    Public CreateBeetTopMapEnabled As Boolean
    Public GriddingEnabled As Boolean
    Public MapMathEnabled As Boolean
    Public VarRateOption As Boolean

    ''' <summary>
    ''' Play Wave file DingDong
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BeepDingDong()
        Alarm1.Play()
    End Sub


    ''' <summary>
    ''' Play Wave file DingDongHP
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BeepHPDingDong()
        Alarm2.Play()
    End Sub

    ''' <summary>
    ''' Play Wave file Chord
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BeepChord()
        Alarm3.Play()
    End Sub
    ''' <summary>
    ''' Play Wave file Ding
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BeepDing()
        Alarm4.Play()
    End Sub
    'warning sounds
    Private Alarm1 As New Sound("Alarm1.wav")
    Private Alarm2 As New Sound("Alarm2.wav")
    Private Alarm3 As New Sound("Alarm3.wav")
    Private Alarm4 As New Sound("Alarm4.wav")
    ''' <summary>
    ''' Contains all the capability necessary to play a wave sound.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Sound
        Private m_soundBytes() As Byte
        Private m_fileName As String

        ' flags for playing sounds 
        Private Enum Flags
            SND_SYNC = &H0 ' play synchronously (default) 
            SND_ASYNC = &H1 ' play asynchronously 
            SND_NODEFAULT = &H2 ' Do not use error sound 
            SND_MEMORY = &H4 ' lpszSoundName points to a memory file 
            SND_LOOP = &H8 ' Loop the sound until next sndPlaySound 
            SND_NOSTOP = &H10 ' Don't stop any currently playing sound 
            SND_NOWAIT = &H2000 ' don't wait if the driver is busy 
            SND_ALIAS = &H10000 ' name is a registry alias 
            SND_ALIAS_ID = &H110000 ' alias is a predefined ID 
            SND_FILENAME = &H20000 ' name is file name 
            SND_RESOURCE = &H40004 ' name is resource name or atom 
        End Enum


        ''' <summary>
        ''' Instantiates a new Sound object.
        ''' </summary>
        ''' <param name="fileName">Fully qualified filename to a .Wav file.</param>
        ''' <remarks></remarks>
        Sub New(ByVal fileName As String)
            m_fileName = fileName
        End Sub

        ''' <summary>
        ''' Initializes a new Sound instance, intended to be used with
        ''' resources added to a project.
        ''' </summary>
        ''' <param name="stream">A stream containing .wav data.</param>
        ''' <remarks></remarks>
        Sub New(ByVal stream As System.IO.Stream)
            'Reserve the first byte for the null terminator.
            ReDim m_soundBytes(CInt(stream.Length))
            stream.Read(m_soundBytes, 0, CInt(stream.Length))
        End Sub

        ''' <summary>
        ''' Public method causes the sound to play.
        ''' </summary>
        ''' <remarks>Ignores value if sound object is instantiated 
        ''' via resource file.</remarks>
        Sub Play()
            'Play the sound asynchronously. 
            Sound.PlaySound(m_fileName, IntPtr.Zero, Flags.SND_FILENAME Or Flags.SND_ASYNC)
        End Sub

        ''' <summary> Plays a .wav file, as winmm's PlaySound did: SND_ASYNC returns at once while it plays,
        ''' and a sound that can't be played returns 0.</summary>
        Public Shared Function PlaySound(ByVal szSound As [String], ByVal hMod As IntPtr, ByVal flags As Integer) As Integer
            Try
                Dim Player As New System.Media.SoundPlayer(szSound)
                If (flags And Sound.Flags.SND_ASYNC) <> 0 Then Player.Play() Else Player.PlaySync()
                Return 1
            Catch ex As Exception
                Return 0
            End Try
        End Function
    End Class

End Module
