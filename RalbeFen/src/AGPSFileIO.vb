''' <summary>
''' Turns survey point text into shapefiles, and writes survey lines back out as fixed-column text.
''' AGPS_NEZFile reads each input file line by line and cuts every line into five fixed-width
''' fields. It converts feet to meters by the chosen unit, then writes each point as one PointZ
''' shape plus a five-field attribute row, reporting progress on a form. AGP_PRFFile collects
''' AGPSLine objects, each holding its vertices, and WriteFile asks every line in turn to emit one
''' text row per vertex. The line list and the running point number are Shared, so all AGP_PRFFile
''' instances and their lines share them.
''' </summary>
Public Class AGPSFileIO

    Public Class AGPS_NEZFile

        Public Event Progress(ByVal CurrProgress As Integer)

        ''' <summary>
        ''' Attribute table layout, index-matched across the four arrays: entry i of each describes
        ''' the same column, and all are refilled on every Import_NEZ call before any output file is
        ''' created.
        ''' </summary>
        Private DBFieldNames(4) As String
        Private DBFieldTypes(4) As dbaseDataTypes
        Private DBFieldWidths(4) As Integer
        Private DBDecimalPoints(4) As Integer

        ''' <summary>
        ''' Each input file gives its own output shapefile named after its base name in
        ''' OutSHPFileDir, so two inputs with the same base name target the same output; CoordUnit
        ''' picks the conversion applied to every point.
        ''' </summary>
        Public Sub Import_NEZ(ByVal InputFile() As String, ByVal OutSHPFileDir As String, ByVal CoordUnit As AGPSFileIO.AGPSCoordUnit, ByVal UTMZoneNum As Integer, _
                                                    ByVal Conv2LatLon As Boolean)


            Dim NEZSR As System.IO.StreamReader
            Dim theSHPFile As New SHPFileOps

            Dim OutFileStr As String
            Dim FileSize As Integer
            Dim BytesRead As Integer

            Dim PointCount As Integer
            Dim sngNorthing As Double
            Dim sngEasting As Double
            Dim sngAltitude As Double
            Dim strAttrib As String

            Dim CurrFeature As GK_PointZ

            Dim DBFileVals(4) As Object


            Dim frmProg As New frmProgress
            frmProg.Label1.Text = "Importing NEZ File"
            frmProg.Show()
            System.Windows.Forms.Application.DoEvents()


            ' Output paths are built by plain concatenation, so the directory needs a trailing
            ' backslash.
            If Not (OutSHPFileDir.EndsWith("\")) Then OutSHPFileDir = OutSHPFileDir & "\"


            DBFieldNames(0) = "PointCount"
            DBFieldNames(1) = "Northing"
            DBFieldNames(2) = "Easting"
            DBFieldNames(3) = "Altitude"
            DBFieldNames(4) = "Attribute"

            DBFieldTypes(0) = dbaseDataTypes.xNumeric
            DBFieldTypes(1) = dbaseDataTypes.xNumeric
            DBFieldTypes(2) = dbaseDataTypes.xNumeric
            DBFieldTypes(3) = dbaseDataTypes.xNumeric
            DBFieldTypes(4) = dbaseDataTypes.xCharacter


            DBFieldWidths(0) = 8
            DBFieldWidths(1) = 18
            DBFieldWidths(2) = 18
            DBFieldWidths(3) = 18
            DBFieldWidths(4) = 20

            ' Northing and Easting keep 9 decimals and Altitude 4, while the whole-number count
            ' and the text column keep none.
            DBDecimalPoints(0) = 0
            DBDecimalPoints(1) = 9
            DBDecimalPoints(2) = 9
            DBDecimalPoints(3) = 4
            DBDecimalPoints(4) = 0



            For Each CurrNEZFile As String In InputFile
                Dim theFileObj As New System.IO.FileInfo(CurrNEZFile)

                OutFileStr = OutSHPFileDir & System.IO.Path.GetFileNameWithoutExtension(CurrNEZFile) & ".shp"
                ' Shape type 11 is PointZ in the shapefile format, matching the WritePointZ calls
                ' below.
                theSHPFile.CreateSHPFile(OutFileStr, 11, DBFieldNames, DBFieldTypes, DBFieldWidths, DBDecimalPoints, True, UTMZoneNum)
                theSHPFile.OpenSHPFile(OutFileStr, UTMZoneNum, True)


                If theFileObj.Exists Then
                    NEZSR = theFileObj.OpenText()
                    FileSize = NEZSR.BaseStream.Length

                    Dim TextLine As String
                    Dim TextFields() As String

                    ' Ueser-deinfed Split points based on dat in documentation of NEZ file
                    Dim SplitPts(5) As Integer
                    ' Column starts give count 0-7, northing 8-22, easting 23-39, altitude 40-51,
                    ' attribute 52 onward.
                    SplitPts(0) = 0         ' Pt Count Start
                    SplitPts(1) = 8         ' Northing Start
                    SplitPts(2) = 23        ' Easting Start
                    SplitPts(3) = 40        ' Altitude Start
                    SplitPts(4) = 52  ' Attrib Start
                    ' point Split out to the String Length

                    Do Until NEZSR.EndOfStream
                        TextLine = NEZSR.ReadLine()
                        ' The last boundary is the line's own length, so the attribute takes
                        ' everything from offset 52 to the line end, however long.
                        SplitPts(5) = TextLine.Length
                        TextFields = FixedWidthSplit(TextLine, SplitPts)
                        ' FixedWidthSplit returns Nothing for lines shorter than 52 characters,
                        ' which are skipped; otherwise its array has upper bound 5, so the bound
                        ' test passes. A count, northing, easting or altitude that is not a number
                        ' raises an exception from the conversion.
                        If TextFields IsNot Nothing AndAlso TextFields.GetUpperBound(0) >= 4 Then
                          PointCount = System.Convert.ToInt32(TextFields(0))
                            sngNorthing = System.Convert.ToDouble(TextFields(1))
                            sngEasting = System.Convert.ToDouble(TextFields(2))
                            sngAltitude = System.Convert.ToDouble(TextFields(3))
                            strAttrib = System.Convert.ToString(TextFields(4))

                            Dim holdNort As Double = sngNorthing
                            Dim holdEast As Double = sngEasting

                            ' Horizontal values go through holdNort/holdEast so the attribute
                            ' columns get the same meters as the geometry; altitude is converted
                            ' in place, and Meters leaves all three as read.
                            Select Case CoordUnit
                                Case AGPSCoordUnit.Meters
                                    sngNorthing = holdNort
                                    sngEasting = holdEast
                                Case AGPSCoordUnit.USSurvFeet
                                    ' US survey feet use 3937/1200 feet per meter: a northing of
                                    ' 3280.8333 ft becomes 1000 m.
                                    holdEast = holdEast / 3.28083333333333
                                    holdNort = holdNort / 3.28083333333333
                                    sngNorthing = holdNort
                                    sngEasting = holdEast

                                    sngAltitude = sngAltitude / 3.28083333333333
                                ' International feet: 3280.84 ft becomes about 1000 m.
                                Case AGPSCoordUnit.Feet
                                    ' 3.28083989501312 international feet per meter
                                    holdEast = holdEast / 3.28083989501312
                                    holdNort = holdNort / 3.28083989501312
                                    sngNorthing = holdNort
                                    sngEasting = holdEast

                                    sngAltitude = sngAltitude / 3.28083989501312
                            End Select

                            ' WRITE THE RECORDS
                            CurrFeature = New GK_PointZ
                            ' A PointZ feature holds exactly one vertex, with X as easting, Y as
                            ' northing and Z as altitude.
                            ReDim CurrFeature.Vertices(0)
                            CurrFeature.Vertices(0).X = sngEasting
                            CurrFeature.Vertices(0).Y = sngNorthing
                            CurrFeature.Vertices(0).Z = sngAltitude

                            CurrFeature.CalcDrawingObjectExtents()

                            DBFileVals(0) = PointCount                                      ' PtCount
                            ' Values follow DBFieldNames order; northing and easting are stored
                            ' after unit conversion, not as read from the file.
                            DBFileVals(1) = holdNort
                            DBFileVals(2) = holdEast
                            DBFileVals(3) = sngAltitude
                            DBFileVals(4) = strAttrib

                            theSHPFile.WritePointZ(CurrFeature, DBFieldNames, DBFileVals)


                        End If
                        ' StreamReader reads ahead in buffered blocks, so the base stream
                        ' position, and with it the bar, moves in steps rather than per line.
                        BytesRead = NEZSR.BaseStream.Position
                        ' Percent of bytes consumed: 2048 of 8192 gives 25, and the Double from /
                        ' is rounded into the Integer Value. An empty file never enters the loop,
                        ' so a FileSize of zero is not divided by.
                        frmProg.ProgressBar1.Value = (BytesRead / FileSize) * 100
                   
                    Loop
                    NEZSR.Close()
                    theSHPFile.CloseSHPFiles()


                End If

            Next

            frmProg.Close()


        End Sub

        ''' <summary>
        ''' Cuts Instring at each boundary in SplitPoints, which must ascend with the last at most
        ''' the string length; field i runs from SplitPoints(i) up to SplitPoints(i+1) and is
        ''' trimmed of surrounding spaces.
        ''' </summary>
        Protected Shared Function FixedWidthSplit(ByVal Instring As String, ByVal SplitPoints() As Integer) As String()
            Dim UpperBnd As Integer = SplitPoints.GetUpperBound(0)


            Dim NewString() As String
            ' One slot per boundary is one more than the fields filled, so the last element stays
            ' Nothing.
            ReDim NewString(SplitPoints.GetUpperBound(0))

            Dim strBitLen As Integer = Instring.Length

            Dim i As Integer
            Dim CurrBit As String

            ' A line that ends before the last field starts, such as a blank line, has no
            ' record and gives Nothing.
            If strBitLen < SplitPoints(UpperBnd - 1) Then Return Nothing

            ' With boundaries 0,8,23,40,52,60, field 3 is Substring(40, 12) and field 4 is
            ' Substring(52, 8); a line exactly 52 long gives an empty attribute.
            For i = 0 To UpperBnd - 1
                CurrBit = Instring.Substring(SplitPoints(i), SplitPoints(i + 1) - SplitPoints(i))
                NewString(i) = Trim(CurrBit)

            Next

            Return NewString

        End Function


    End Class

    Public Class AGP_PRFFile

        ' Line Capture File writer Class
        Public Enum CapFileObjectID
            Main
            Lateral
        End Enum
        Public Enum CapFileObjectTypes
            ''' <summary>
            ''' Counting starts at 1 here, so Line is 2 and RandomTopo is 3.
            ''' </summary>
            LabeledPoint = 1
            Line
            RandomTopo
        End Enum
        Public Enum CapFileUnits
            Meters
            InternationalFeet
            USSurveyFeet
        End Enum
        Public Enum CapFileProjection
            UTM
            StatePlane
        End Enum
        ''' <summary>
        ''' Shared, so every instance uses one list; constructing a new AGP_PRFFile replaces it,
        ''' dropping lines added through earlier instances.
        ''' </summary>
        Private Shared AGPS_PRF_Lines As List(Of AGPSLine)
        Private AGPS_RandomPoints As List(Of Structures.PointZ)
        Private AGPS_PRF_LabeledPoints As List(Of Structures.PointZ)

        Public Sub New()
            AGPS_PRF_Lines = New List(Of AGPSLine)
        End Sub

        Public Function AddNewLine(ByVal LateralOrMain As String) As AGPSLine
            Dim CurrSRVY As New AGPSLine(LateralOrMain)
            AGPS_PRF_Lines.Add(CurrSRVY)
            Return CurrSRVY
        End Function

        ''' <summary>
        ''' The writer opens FileName fresh, replacing any existing content, and lines are written
        ''' in the order they were added.
        ''' </summary>
        Public Sub WriteFile(ByVal FileName As String)

            Dim WriteText As New System.IO.StreamWriter(FileName)
          
            For Each currline As AGPSLine In AGPS_PRF_Lines
                currline.WriteLineToFile(WriteText)
            Next

            WriteText.Close()

        End Sub

        ''' <summary>
        ''' Running point number shared by every line and instance; it is only incremented, so
        ''' numbering continues across lines and across WriteFile calls instead of restarting.
        ''' </summary>
        Private Shared PIDX As Integer

        Public Class AGPSLine
            Private Index As Integer

            Private ObjID As CapFileObjectTypes = CapFileObjectTypes.Line
            Private mLateralOrMain As String
            Private Vertices As New List(Of Structures.PointZ)
            Private PointType As String = "svy"
            Public Sub New(ByVal LateralOrMain As String)

                ' Only a leading capital M marks a main line; anything else, lowercase included,
                ' becomes a lateral.
                If LateralOrMain.StartsWith("M") Then
                    mLateralOrMain = "M"
                ElseIf LateralOrMain.StartsWith("L") Then
                    mLateralOrMain = "L"
                Else
                    mLateralOrMain = "L"
                End If

                ' Reads the Shared list, so an AGP_PRFFile must have been constructed first.
                Index = AGPS_PRF_Lines.Count + 1
            End Sub
            Public Sub AddVerticeToLine(ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
                Dim CurrV As New Structures.PointZ
                CurrV.X = X
                CurrV.Y = Y
                CurrV.Z = Z
                Vertices.Add(CurrV)
            End Sub
            ''' <summary>
            ''' Writes one row per vertex in insertion order, each carrying the next point number,
            ''' then northing (Y), easting (X) and elevation (Z) with three decimals.
            ''' </summary>
            Public Sub WriteLineToFile(ByVal T As System.IO.StreamWriter)

                Dim idxS = Format(Index, "000")
                Dim XStr As String
                Dim YStr As String
                Dim PNTStr As String
                Dim ZStr As String

                For Each feat As Structures.PointZ In Vertices

                    ' Create the String
                    PNTStr = StrDup(80, " ")
                    PIDX += 1
                    Dim newIDX As String = Convert.ToString(PIDX)
                    ' Insert shifts text right rather than overwriting, so each value lands at its
                    ' offset inside the padding left by earlier inserts. Point 1 with Y
                    ' 4500000.125 puts "1" at column 0, Y at 8 to 18, X at 26 and Z at 44,
                    ' provided each value ends before the next offset.
                    PNTStr = PNTStr.Insert(0, newIDX)            ' insert index into String
                    YStr = Format(feat.Y, "######0.000")
                    PNTStr = PNTStr.Insert(8, YStr)
                    XStr = Format(feat.X, "######0.000")    ' insert X String
                    PNTStr = PNTStr.Insert(26, XStr)
                    ZStr = Format(feat.Z, "####0.000")
                    PNTStr = PNTStr.Insert(44, ZStr)
                    ' Trim drops the padding left after the last value, so each row ends at the
                    ' elevation.
                    PNTStr = Trim(PNTStr)
                    ' Write To File
                    T.Write(PNTStr & ControlChars.NewLine)

                Next

            End Sub


        End Class



    End Class


    ''' <summary>
    ''' Unit of the northing, easting and altitude in NEZ input; Import_NEZ divides feet values by
    ''' the matching feet-per-meter factor.
    ''' </summary>
    Public Enum AGPSCoordUnit
        Meters
        USSurvFeet
        Feet
    End Enum


End Class
