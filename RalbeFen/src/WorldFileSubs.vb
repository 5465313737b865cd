' Reads and writes the small text side files that place a raster image on the map.
' GetWorldFileName derives the side file's name from the image name. CreateWorldFile and
' ReadWorldFile handle six georeferencing lines followed by value range, units and precision.
' CreateWorldFile24 and ReadWorldFile24 handle the same six lines followed by three band lines and
' three key=value display settings, and each reader fills its ByRef arguments in its writer's line
' order. Text comparison makes string equality here case-insensitive.
Option Compare Text

Public Class WorldFileSubs
    ''' <summary>
    ''' Maps a known image extension to its side-file extension, for example "Area.tif" gives
    ''' "Area.tfw". Any other extension, or none, gives ".dkw", and Nothing gives an empty string.
    ''' </summary>
    Public Function GetWorldFileName(ByVal LayerName As String) As String
        '******************************************
        '   returns the worldfilename extension for a layer
        Dim Extension As String = ".dkw"
        Dim TestExtension As String

        If LayerName Is Nothing Then
            Return ""
        End If

        TestExtension = System.IO.Path.GetExtension(LayerName).ToUpper

        If TestExtension = ".TIF" Then
            Extension = ".tfw"
        ElseIf TestExtension = ".JPG" Then
            Extension = ".jgw"
        ElseIf TestExtension = ".BMP" Then
            Extension = ".bpw"
        ElseIf TestExtension = ".GRD" Then
            Extension = ".gdw"
        ElseIf TestExtension = ".BIL" Then
            Extension = ".blw"
        ElseIf TestExtension = ".FLT" Then
            Extension = ".ftw"
        ElseIf TestExtension = ".ECW" Then
            Extension = ".eww"
        ElseIf TestExtension = ".GKW" Then
            Extension = ".gww"
        ElseIf TestExtension = ".SID" Then
            Extension = ".sdw"
        ElseIf TestExtension = ".JP2" Then
            Extension = ".j2w"
        End If

        ' ChangeExtension keeps the folder and base name and swaps only the last extension.
        GetWorldFileName = System.IO.Path.ChangeExtension(LayerName, Extension)
    End Function

    ''' <summary>
    ''' Writes ten lines: X resolution, two zero rotation terms, the negated Y resolution, the
    ''' upper-left Easting and Northing, then MinVal, MaxVal, Units and DecimalPrecision.
    ''' </summary>
    Public Sub CreateWorldFile(ByVal WorldFileName As String, ByVal Northing As Double, ByVal Easting As Double, ByVal XResolution As Double, ByVal YResolution As Double, Optional ByVal MinVal As Double = 0, Optional ByVal MaxVal As Double = 254, Optional ByVal Units As String = "", Optional ByVal DecimalPrecision As Integer = 0)
        Dim FileInfo = New System.IO.FileInfo(WorldFileName)
        ' OpenOrCreate does not truncate, so deleting first keeps the tail of a longer old file
        ' from surviving after the new lines.
        If FileInfo.Exists Then FileInfo.Delete()

        Dim fs As New System.IO.FileStream(WorldFileName, IO.FileMode.OpenOrCreate)
        Dim w As New System.IO.StreamWriter(fs)
        ' Numbers are written with the current culture's formatting and the readers parse with it
        ' too, so files move between machines only when their decimal separators agree.
        w.WriteLine(XResolution.ToString)
        w.WriteLine("0")
        w.WriteLine("0")
        ' A positive YResolution is stored negative, so 2.5 is written as -2.5; ReadWorldFile
        ' negates it back.
        w.WriteLine(Convert.ToString(YResolution * -1))
        w.WriteLine(Easting.ToString)
        w.WriteLine(Northing.ToString)
        w.WriteLine(MinVal.ToString)
        w.WriteLine(MaxVal.ToString)
        w.WriteLine(Units)
        w.WriteLine(DecimalPrecision.ToString)
        w.Close()
        fs.Close()

    End Sub

    ''' <summary>
    ''' Fills the ByRef arguments from a file in CreateWorldFile's layout; when the file does not
    ''' exist, nothing is changed. A failure in the first six lines reaches the caller after the
    ''' streams are closed.
    ''' </summary>
    Public Sub ReadWorldFile(ByVal TFWFileName As String, ByRef Northing As Double, ByRef Easting As Double, ByRef XResolution As Double, ByRef YResolution As Double, ByRef MinVal As Double, ByRef MaxVal As Double, ByRef Units As String, ByRef DecimalPrecision As Integer)

        Dim FileInfo = New System.IO.FileInfo(TFWFileName)
        If FileInfo.Exists Then
            Dim fs As System.IO.FileStream
            ' This test matches whenever the ReadOnly attribute is set. Any other file is opened
            ' with FileStream's default read-write access.
            If (FileInfo.Attributes And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                fs = New System.IO.FileStream(TFWFileName, IO.FileMode.Open, Security.AccessControl.FileSystemRights.Read, System.IO.FileShare.Read, 8, IO.FileOptions.None)
            Else
                fs = New System.IO.FileStream(TFWFileName, System.IO.FileMode.Open)
            End If
            Dim sr As New System.IO.StreamReader(fs)
            Try
            XResolution = Convert.ToDouble(sr.ReadLine)
            Convert.ToDouble(sr.ReadLine)  'reading in the skew values but not doing anything with them.
            Convert.ToDouble(sr.ReadLine)
            YResolution = Convert.ToDouble(sr.ReadLine) * -1
            Easting = Convert.ToDouble(sr.ReadLine)
            Northing = Convert.ToDouble(sr.ReadLine)
            ' Optional trailer: a missing or non-numeric value leaves the caller's argument as it
            ' was, and any exception here is swallowed, so the georeferencing already read is
            ' kept.
            Try
                Dim inputstring As String
                inputstring = sr.ReadLine
                If CommonFunctions.IsNumeric(inputstring) Then
                    MinVal = Convert.ToDouble(inputstring)
                End If
                inputstring = sr.ReadLine
                If CommonFunctions.IsNumeric(inputstring) Then
                    MaxVal = Convert.ToDouble(inputstring)
                End If
                ' A missing units line becomes "Units"; leading tab characters are removed.
                Units = sr.ReadLine
                If Units Is Nothing Then
                    Units = "Units"
                Else
                    Units = Units.TrimStart(vbTab)
                End If
                If Not sr.EndOfStream Then
                    inputstring = sr.ReadLine
                    If CommonFunctions.IsNumeric(inputstring) Then
                        DecimalPrecision = Convert.ToInt32(inputstring)
                    End If
                End If
            Catch ex As Exception

            End Try

            Finally
                sr.Close()
                fs.Close()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Like CreateWorldFile, but after the six georeferencing lines it writes three "band,name"
    ''' lines and the Equalize, ResMethod and BrightnessAdj settings. An existing read-only file is
    ''' left untouched.
    ''' </summary>
    Public Sub CreateWorldFile24(ByVal TFWFileName As String, ByVal Northing As Double, ByVal Easting As Double, ByVal XResolution As Double, ByVal YResolution As Double, ByVal BandSelection() As Integer, ByVal BandData() As String, Optional ByVal Equalize As Boolean = False, Optional ByVal ResampleMethod As Integer = 0, Optional ByVal BrightnessAdj As Single = 1)
        Dim FileInfo = New System.IO.FileInfo(TFWFileName)
        If FileInfo.Exists AndAlso (FileInfo.Attributes And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
            Exit Sub
        End If

        If FileInfo.Exists Then FileInfo.Delete()

        Dim fs As New System.IO.FileStream(TFWFileName, IO.FileMode.OpenOrCreate)
        Dim w As New System.IO.StreamWriter(fs)
        ' Missing arrays become three empty slots, written as "0," lines; arrays that are passed
        ' must have at least three elements.
        If BandSelection Is Nothing Then
            ReDim BandSelection(2)
        End If
        If BandData Is Nothing Then
            ReDim BandData(2)
        End If
        w.WriteLine(XResolution.ToString)  'resolution in x direction (also assuming square pixels)
        w.WriteLine("0")   'skew in y direction (assumed to be zero)
        w.WriteLine("0")   'skew in x direction (assumed to be zero)
        w.WriteLine(Convert.ToString(YResolution * -1))    'resolution in y direction (also assuming square pixels)
        w.WriteLine(Easting.ToString)  'upper left X
        w.WriteLine(Northing.ToString)  'upper left Y 
        ' With BandSelection {4, 3, 2} and BandData {"NIR", "RED", "GREEN"}, these lines read
        ' "4,NIR", "3,RED" and "2,GREEN".
        w.WriteLine(BandSelection(0) & "," & BandData(0))
        w.WriteLine(BandSelection(1) & "," & BandData(1))
        w.WriteLine(BandSelection(2) & "," & BandData(2))
        w.WriteLine("Equalize=" & Equalize.ToString)
        w.WriteLine("ResMethod=" & ResampleMethod)
        w.WriteLine("BrightnessAdj=" & BrightnessAdj.ToString)
        w.Close()
        fs.Close()

    End Sub
    ''' <summary>
    ''' Reads a file in CreateWorldFile24's layout. Both resolutions are taken as absolute values,
    ''' so Y comes back positive whatever its stored sign. A null band array is replaced by a new
    ''' three-element one, which the caller sees because the arguments are ByRef.
    ''' </summary>
    Public Sub ReadWorldFile24(ByVal WorldFileName As String, ByRef Northing As Double, ByRef Easting As Double, ByRef XResolution As Double, ByRef YResolution As Double, ByRef BandSelection() As Integer, ByRef BandData() As String, ByRef Equalize As Boolean, ByRef ResampleMethod As Integer, ByRef BrightnessAdj As Single)

        Dim FileInfo = New System.IO.FileInfo(WorldFileName)
        If FileInfo.Exists Then
            Dim fs As System.IO.FileStream
            If (FileInfo.Attributes And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                fs = New System.IO.FileStream(WorldFileName, IO.FileMode.Open, Security.AccessControl.FileSystemRights.Read, System.IO.FileShare.Read, 8, IO.FileOptions.None)
            Else
                fs = New System.IO.FileStream(WorldFileName, System.IO.FileMode.Open)
            End If
            Dim sr As New System.IO.StreamReader(fs)
            Try
            XResolution = Math.Abs(Convert.ToDouble(sr.ReadLine))
            Convert.ToDouble(sr.ReadLine)  'reading in the skew values but not doing anything with them.
            Convert.ToDouble(sr.ReadLine)
            YResolution = Math.Abs(Convert.ToDouble(sr.ReadLine))
            Easting = Convert.ToDouble(sr.ReadLine)
            Northing = Convert.ToDouble(sr.ReadLine)
            If BandSelection Is Nothing Then
                ReDim BandSelection(2)
            End If
            If BandData Is Nothing Then
                ReDim BandData(2)
            End If
            ' A missing trailing line keeps the current value. A band line needs a comma and a
            ' numeric band number, and a setting line needs an equals sign, or the Catch below
            ' applies defaults.
            Try
                Dim inputstring As String
                Dim retstrings() As String
                inputstring = sr.ReadLine
                If Not inputstring Is Nothing Then
                    retstrings = inputstring.Split(",")
                    BandSelection(0) = Convert.ToInt32(retstrings(0))
                    BandData(0) = retstrings(1)
                End If
                inputstring = sr.ReadLine
                If Not inputstring Is Nothing Then
                    retstrings = inputstring.Split(",")
                    BandSelection(1) = Convert.ToInt32(retstrings(0))
                    BandData(1) = retstrings(1)
                End If
                inputstring = sr.ReadLine
                If Not inputstring Is Nothing Then
                    retstrings = inputstring.Split(",")
                    BandSelection(2) = Convert.ToInt32(retstrings(0))
                    BandData(2) = retstrings(1)
                End If
                inputstring = sr.ReadLine
                If Not inputstring Is Nothing Then
                    retstrings = inputstring.Split("=")
                    Equalize = Convert.ToBoolean(retstrings(1))
                End If
                inputstring = sr.ReadLine
                If Not inputstring Is Nothing Then
                    retstrings = inputstring.Split("=")
                    ResampleMethod = retstrings(1)
                End If
                inputstring = sr.ReadLine
                If Not inputstring Is Nothing Then
                    retstrings = inputstring.Split("=")
                    BrightnessAdj = Convert.ToSingle(retstrings(1))
                End If
                ' A band sum below 1, as with the zeros written for missing arrays, selects bands
                ' 1 to 3 as red, green and blue with default display settings.
                If BandSelection(0) + BandSelection(1) + BandSelection(2) + BandSelection(2) < 1 Then
                    BandSelection(0) = 1
                    BandSelection(1) = 2
                    BandSelection(2) = 3
                    BandData(0) = "RED"
                    BandData(1) = "GREEN"
                    BandData(2) = "BLUE"
                    Equalize = False
                    ResampleMethod = 7
                    BrightnessAdj = 0
                End If

            Catch ex As Exception
                ' Any parse failure in the trailer keeps the header values already read and sets
                ' band defaults by the given name's extension: .jp2 and .sid get red, green, blue,
                ' and others get near-infrared, red, green.
                Dim FileExt As String
                FileExt = System.IO.Path.GetExtension(WorldFileName).ToUpper
                If FileExt = ".JP2" OrElse FileExt = ".SID" Then
                    BandSelection(0) = 1
                    BandSelection(1) = 2
                    BandSelection(2) = 3
                    BandData(0) = "RED"
                    BandData(1) = "GREEN"
                    BandData(2) = "BLUE"
                Else
                    BandSelection(0) = 1
                    BandSelection(1) = 2
                    BandSelection(2) = 3
                    BandData(0) = "NIR"
                    BandData(1) = "RED"
                    BandData(2) = "GREEN"
                End If
                Equalize = False
                ResampleMethod = 7
                BrightnessAdj = 0
            End Try
            Finally
                sr.Close()
                fs.Close()
            End Try
        End If

    End Sub
End Class
