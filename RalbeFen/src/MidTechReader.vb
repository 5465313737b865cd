' Converts a Mid-Tech or Springhill record file, with one comma-separated record per line, into a
' drawing layer of UTM-projected points and spray polylines plus a matching attribute table.
' ReadRCDFileToLayer makes a single pass in which the first field of each record picks the
' handler. Point records become layer objects at once. Line-start records register a vertex buffer
' and draw settings under an index, and later $PL___ vertices fill those buffers by group number.
' After the pass, only spray entries holding two or more vertices become polylines. Because of
' Option Compare Text, every string comparison and Select Case match here ignores case.
Option Compare Text

Public Class MidTechReader

#Region "Comments"
    'Mid-Tech System File
    '$CSU__,"002003","ACT-23 AND ASC-23 COMBINED,1.4.6"
    '$FH___,"Mid-Tech EVP File",
    '$FT___,"",""
    '$FV___,3.2
    '$MDAT_,"002003","009","ASC_009/009","1","1"
    '$MDAT_,"002003","013","SPEED_013","1","1"
    '$MDAT_,"002003","014","ACT-23 CODE","1","1"
    '$MDAT_,"002003","015","ASC-23 MAP CODE","1","1"
    '$MDAT_,"002003","027","SPRAYER SPEED","1","1"
    '$MDAT_,"002003","050","FORESTER SOFTWARE HEADER","002010","1","2"
    '$MFRM_,"002003","001137","","1","ROW","PRODUCT","MAP CODE","RATE","COVERAGE","19712","ELAPSED TIME","TOTAL RUNNING TIME","TOTAL JOB TIME","WIDTH","GROSS","NET",""
    '$MFRM_,"002007","001005","","2","ROW","DATE","TIME","DATE","TIME","19712","TRACK","TWO LINE DATA","DATA","SWEEP ANGLE","ELEVATION","FOV ROTATION"
    '$MFRM_,"002012","001159","","16",,,"","",,"START/S1,199001132050,,ON"
    '$MTXT_,"5601",7,,,,"FVP 8031B ROWCROP        "
    '$MTXT_,"60900",7,,,,"ALLOW 2 POINTS PER CLICK"
    '$MTXT_,"82701",7,,,,""""
    '$PG___,33.20486,-101.80274,0,"3847","0:00:43","0:02:06",3.9,0,1800,["GROUND"],2,0,0,"",,,,,,,
    '$PL___,33.20486,-101.80274,0,10,0.000000,0
    '$PT___,33.20486,-101.80274,0,1455,0.00,0,0,0,0,"13",,,,,"",2,5,0,1,,,,0,2,-1,1,0
    '$PT___,33.20424,-101.79649,0,991,-46.30,81,1,0.0,1.0,"13 ",0,0,3,1,"",2,3,0,0,,,,0,2,-1,1,0
    '$SPL__,1,"WATER",1,0,30,0,10,49,"255","255","255",,,,"13 ",,,,,,,,,
    '$XF___,33.20484,-101.80137,33.20405,-101.79748,"1","3.90","","","703.46","ACRE","","","0.00","MILES"
    '$XPG__,0.0,0.0,"1,000","SOURCE","GROUND"
    '$XPL__,"1","0.0","1,000",



    'RCD file records

    '$CSU__,"002003","ACT-23 AND ASC-23 COMBINED,1.4.6"

    '$FH___,"Springhill RCD File",

    '$FT___,"",""
    '$FV___,3
    '$MDAT_,"002003","005","TECH TIPS GROUP 1","001002","1","2"
    '$MDAT_,"002003","008","TECH TIPS GROUP 2","001127 ","4","1"
    '$MDAT_,"002003","009","ASC_009/009","1","1"
    '$MDAT_,"002003","013","SPEED_013","1","1"
    '$MDAT_,"002003","014","ACT-23 CODE","1","1"
    '$MDAT_,"002003","015","ASC-23 MAP CODE","1","1"
    '$MDAT_,"002003","027","SPRAYER SPEED","1","1"
    '$MDAT_,"002003","050","FORESTER SOFTWARE HEADER","002010","1","2"
    '$MFLD_,"001832",1,1
    '$MFLD_,"001833",2,2
    '$MFLD_,"001834",1,1
    '$MFLD_,"001835",2,4
    '$MFLD_,"001836",1,4
    '$MFLD_,"002005",21,3
    '$MFRM_,"002003","001137","",	"1",	"ROW",	"PRODUCT",	"MAP CODE",	"RATE",	"COVERAGE",	"19712",	"ELAPSED TIME",	"TOTAL RUNNING TIME",	"TOTAL JOB TIME",	"WIDTH",	"GROSS",	"NET",	""
    '$MFRM_,"002007","001005","2",	"ROW",	"DATE",	"TIME",	"DATE",	"TIME",	"19712",	"TRACK",	"TWO LINE DATA",	"DATA",	"SWEEP ANGLE",	"ELEVATION",	"FOV ROTATION"
    '$MFRM_,"002012","001159","","16",
    '$MTXT_,"5601",7,,,,"FVP 8031B ROWCROP        "
    '$MTXT_,"60900",7,,,,"ALLOW 2 POINTS PER CLICK"
    '$MTXT_,"82701",7,,,,""""
    '$PG___,37.622158,-94.318296,0,"63980","99:99:99","33:24:40","0.407540","0","0",["NONE"],"0","138","0","",,,,,,,,0
    '$PL___,37.623001,-94.320991,0,"9",
    '$PL___,37.622900,-94.320961,0,"9",
    '$PL___,37.622785,-94.320936,0,"9",
    '$PL___,37.622688,-94.320908,0,"9",
    '$PL___,37.622612,-94.320891,0,"9",
    '$PL___,37.622510,-94.320861,0,"9",
    '$PL___,37.622407,-94.320829,0,"9",
    '$PL___,37.622312,-94.320805,0,"9",
    '$PL___,37.622202,-94.320780,0,"9",
    '$PL___,37.622082,-94.320753,0,"9",
    '$PL___,37.622058,-94.320912,0,"9",
    '$PL___,37.621974,-94.320886,0,"9",
    '$PL___,37.621875,-94.320856,0,"9",
    '$PL___,37.621730,-94.320810,0,"9",
    '$PL___,37.621629,-94.320775,0,"9",
    '$PL___,37.621524,-94.320743,0,"9",
    '$PL___,37.621479,-94.320729,0,"9",
    '$PL___,37.621414,-94.320709,0,"9",
    '$PL___,37.621333,-94.320687,0,"9",
    '$PT___,37.621750,-94.320867,0,"101",NEXT VRB LOOK AT B-WORK BD PROGRMS	###""0/0/0.0/-999999/-999999/-999999/1/1""###	###"18"###						###"NEW GROUP 8	01/27/2012	02:36:22"###
    '$SDATA	,05,	"","007","","0"
    '$SPL__,1,"BUFFER",1,0,1,0,1,0,"182","239","17",,,,		"18"
    '$SPLI_,1,"SanDisk-38",
    '$XF___,37.624383,-94.323181,37.617395,-94.315662,"",0.000000,"",0.000000,3.972596,
    '$XPG__,0.0,-9999.0,	0.00,0,0.0,0.0,1,	0,0,260.00,0.00,0.00,'c0.00'
    '$XPL__,0.0,	0,0.0,	0

#End Region
    ''' <summary>
    ''' Its ProductType field starts at 0, which is not a named MidTechProductTypeEnum member, until
    ''' something assigns it.
    ''' </summary>
    Private Class ControllerChannelSetup

        Public ChannelNum As Integer
        Public ProductType As MidTechProductTypeEnum
        Public ProductUnits As MidTechUnitEnum
        Public BoomNumber As Integer
        Public Product As String

    End Class

    ''' <summary>
    ''' Vertex buffer for one line group: $PL___ records append to it in file order, and the final
    ''' pass copies it into a polyline's fixed array. Index is set only when a $SPL__ or $SPLI_
    ''' record creates the entry, and stays 0 for groups first seen in a $PL___ record.
    ''' </summary>
    Private Class PolyLineVertList
        Public Index As Integer
        Public Vertices As New List(Of Structures.PointZ)
    End Class

    ''' <summary>
    ''' LineSource decides the final pass: "Spray" entries may be drawn, "Session" entries never
    ''' are.
    ''' </summary>
    Private Class MT_PolyLine
        Public LineSource As String
        Public PolyLine As New GK_PolyLine
    End Class

    ''' <summary>
    ''' Each unit name maps to a fixed integer from 0 to 17.
    ''' </summary>
    Public Enum MidTechUnitEnum
        U_LBS_AC = 0
        U_UST_AC = 1
        U_MET_HA = 2
        U_KG_HA = 3
        U_DRYOZ_AC = 4
        U_USG_AC = 5
        U_OZ_AC = 6
        U_PNT_AC = 7
        U_IMG_AC = 8
        U_LITER_HA = 9
        U_MILLT_HA = 10
        U_SEEDS_AC = 11
        U_COUNT_AC = 12
        U_SEEDS_HA = 13
        U_KSEED_AC = 14
        U_KSEED_HA = 15
        U_Percent = 16
        U_QUANT_AC = 17
    End Enum

    ''' <summary>
    ''' Numbering starts at 1, so a variable of this type left at its default value of 0 matches no
    ''' named member.
    ''' </summary>
    Public Enum MidTechProductTypeEnum
        Unknown = 1
        Liquid = 2
        Dry = 3
        Anhydrous = 4
        Count = 5
        SpinnerControl = 6
    End Enum

    ''' <summary>
    ''' Set by each $FH___ record and kept after the read, so FileType reports the header of the
    ''' last file read.
    ''' </summary>
    Private _FileType As String
    Private _Version As Double
    ''' <summary>
    ''' Never reset between calls, so GKT_IDX values keep counting across every file read with the
    ''' same instance. Example: files with 3 and then 2 rows get indices 1 to 3, then 4 to 5.
    ''' </summary>
    Private _ObjectCount As Integer

    ''' <summary>
    ''' The colors are read while records are handled, so changing them through the properties only
    ''' affects files read afterwards.
    ''' </summary>
    Private _PointColor As Color = Color.Green
    Private _SessionLineColor As Color = Color.Yellow 'wet
    Private _SprayLineColor As Color = Color.Red 'dry

    ''' <summary>
    ''' Returns Nothing when the header names an unsupported file type. Parse or duplicate-key
    ''' errors inside the loop reach the caller after the Finally block disposes the progress form.
    ''' UTMZone is passed to every coordinate conversion.
    ''' </summary>
    Public Function ReadRCDFileToLayer(FileName As String, UTMZone As Integer) As GK_DrawingLayer
        Dim tmpRecord As String
        Dim tmpFields() As String

#Region "Line Features, Point Features"
        'gps track data
        'Index, Lat, Lon, Northing, Easting, TrackID, Easting2, Northing2, FieldDrawn, UnKnownBoolean, EventCode, LineSource DrawIsland, #PointsInLine
        Dim PolyLineDrawInfo As New Dictionary(Of Integer, MT_PolyLine)
        ' Keyed by line index or $PL___ group number. PolyLineDrawInfo uses the same keys, so the
        ' final pass can match vertices to draw settings.
        Dim PolyLineVertices As New Dictionary(Of Integer, PolyLineVertList)

        'escape points, visibility
        'Index, Lat, Lon, Northing, Easting, 0, 0, 0, FieldDrawn, UnKnownBoolean, EventCode, Condition, Visibility, NumPolysInGroup, Color
        Dim EventDrawInfo As New Dictionary(Of Integer, GK_Polygon)
#End Region

        'make a new drawing layer
        Dim ThisLayer As New GK_DrawingLayer
        ' The whole file is held in memory, so the stream's Position and Length can drive the
        ' progress bar.
        Dim FileBytes() As Byte = My.Computer.FileSystem.ReadAllBytes(FileName)
        Dim FileStream As New IO.MemoryStream(FileBytes)
        Dim ShpFileReader As New IO.StreamReader(FileStream)
        FileStream.Seek(0, IO.SeekOrigin.Begin)

        'set the layer name
        ThisLayer.LayerName = FileName
        ' On a successful read this source is replaced with SHPFile just before the return.
        ThisLayer.LayerSource = Structures.LayerSource.MIDTECH_RCDFile
        ThisLayer.Visible = True

        'Point Data table schema:
        ThisLayer.LayerDataTable = New DataTable(FileName)
        ' Every point, session and spray record adds one row with the next _ObjectCount as
        ' GKT_IDX, so session lines get rows even though they are never drawn.
        ThisLayer.LayerDataTable.Columns.Add(New DataColumn("Attribute", Type.GetType("System.String")))
        ThisLayer.LayerDataTable.Columns.Add(New DataColumn("SprayWidth", Type.GetType("System.String")))
        ThisLayer.LayerDataTable.Columns.Add(New DataColumn("ActRate", Type.GetType("System.String")))
        ThisLayer.LayerDataTable.Columns.Add(New DataColumn("GKT_IDX", Type.GetType("System.Int32")))

        'show the progress
        Dim ReadingForm As New frmProgress
        ReadingForm.Label1.Text = "Loading MidTech RCD File"
        ReadingForm.Show()
        ' Lets the form paint before the read loop starts.
        Application.DoEvents()
        ' This Try has only a Finally, so exceptions are not caught here. It only ensures that the
        ' progress form is disposed on every exit path.
        Try

        Dim RecordCount As Integer
        Dim tmpStations() As ControllerChannelSetup
        Dim tmpOperation As String
        Dim tmpStartStop As String
        Dim tmpNumPts As Integer
        Dim tmpLat2, tmpLon2, tmpNumChannels As Double
        Dim TrackID As Integer
        Dim DrawIsland As String

        ' An empty file skips the loop entirely, which also avoids dividing by a zero Length
        ' below.
        Do Until ShpFileReader.EndOfStream
            RecordCount += 1
            ' StreamReader buffers ahead, so Position counts bytes buffered rather than lines
            ' consumed, and the bar advances in jumps. The ratio never exceeds 1, which keeps the
            ' value within 0 to 100.
            ReadingForm.ProgressBar1.Value = CInt(FileStream.Position / FileStream.Length * 100)

            tmpRecord = ShpFileReader.ReadLine
            ' Splitting ignores quotes, so a quoted value containing commas becomes several
            ' fields, and only the quotes at each piece's ends are removed. Example: "ACT-23 AND
            ' ASC-23 COMBINED,1.4.6" yields ACT-23 AND ASC-23 COMBINED as field 1 and 1.4.6 as
            ' field 2.
            tmpFields = tmpRecord.Split(","c) 'read the fields (CSV)
            For I = 0 To tmpFields.GetUpperBound(0)
                tmpFields(I) = tmpFields(I).Trim(""""c)
            Next

            ' Record types with an empty Case are recognised and skipped. Unlisted types fall
            ' through with no effect.
            Select Case tmpFields(0)
                Case "$CSU__"
                Case "$FH___"
                    _FileType = tmpFields(1)
                    ' Only these three header names are accepted, compared without case. The empty
                    ' Then branch simply continues reading.
                    If _FileType = "Mid-Tech EVP File" Or _FileType = "Springhill RCD File" Or _FileType = "Springhill GMF File" Then

                    Else
                        MessageBox.Show("Invalid MidTech RCD File")
                        ' Clearing the layer and leaving the loop makes the check after the loop
                        ' return Nothing. Any records before the header have already been handled
                        ' by then.
                        ThisLayer = Nothing
                        Exit Do
                    End If

                Case "$FV___"
                    ' CDbl throws on a non-numeric version field, which ends the read with an
                    ' exception.
                    _Version = CDbl(tmpFields(1))

                Case "$MDAT_"
                Case "$MCLT_"
                Case "$MFRM_"
                Case "MFLD_"
                Case "$MTXT_"
                Case "$PL___" 'connected via line to the next vertex
                    'escape points
                    '$PL___,
                    '33.49547,
                    '-101.71791,
                    '0,
                    '3180,
                    '0.0,
                    '0
                    Dim tmp1 As Double
                    Dim tmpLat, tmpLon, tmpElev As Double
                    Dim tmpGroupNum As Integer
                    ' Any parse failure, including a missing group field, zeroes the coordinates,
                    ' so the record is skipped instead of ending the read.
                    Try
                        tmp1 = CDbl(tmpFields(1))
                        tmpLat = CDbl(tmpFields(1))
                        tmpLon = CDbl(tmpFields(2))
                        tmpElev = CDbl(tmpFields(3))
                        tmpGroupNum = CInt(tmpFields(4))
                    Catch ex As Exception
                        tmpLat = 0
                        tmpLon = 0
                    End Try

                    Dim thisVert As Structures.PointZ
                    ' A vertex lying exactly on latitude 0 or longitude 0 is also dropped by this
                    ' test.
                    If tmpLat <> 0 And tmpLon <> 0 Then


                        ' X and Y are taken from tmpLon and tmpLat after this call.
                        CommonFunctions.ConvertGeotoUTM(tmpLon, tmpLat, UTMZone)
                        thisVert.X = tmpLon
                        thisVert.Y = tmpLat
                        thisVert.Z = tmpElev

                        Dim thisLineInfo As PolyLineVertList
                        ' The dictionary indexer throws for an unknown key, so the Catch creates a
                        ' buffer for a group first seen here. Such a group has no draw entry and
                        ' is never drawn.
                        Try
                            thisLineInfo = PolyLineVertices(tmpGroupNum)
                        Catch ex As Exception
                            thisLineInfo = New PolyLineVertList
                            PolyLineVertices.Add(tmpGroupNum, thisLineInfo)
                            thisLineInfo = PolyLineVertices(tmpGroupNum)
                        End Try
                        thisLineInfo.Vertices.Add(thisVert)
                    End If

                Case "$PG___"

                Case "$PT___" 'single point

                    '$PT___, 
                    '33.22560, 
                    '-101.97129, 
                    '0, 
                    '5112, 
                    '170.00, 
                    '0, 
                    '0, 
                    '0, 
                    '0, 
                    '"13", 
                    ',,,, 
                    '"", 
                    '2, 
                    '5, 
                    '1, 
                    '1 ,,,,1,2,-1,1,0
                    '$gav, 
                    '1379750056628, 
                    '"","","",
                    '1612.20,
                    '-20.00,,,,
                    '-3122.67,
                    '1596.34,,,,
                    '-92.12,
                    '0.0,,,,,,37.4,0,
                    '-90.0, 
                    '94 

                    'Elevation array 1000th of a ft
                    'gav,-1930.01, , ,   ,  ,
                    '      -1719.92, , ,   ,  ,
                    '      16.87,  , ,   ,  ,
                    '       -765.01,
                    ' -----ABSOLUTE HORZ Z----------

                    ', date,time

                    'escape points, visibility
                    'Index, Lat, Lon, Northing, Easting, 0, 0, 0, FieldDrawn, UnKnownBoolean, EventCode, Condition, Visibility, NumPolysInGroup, Color
                    'EventDrawInfo Structure:

                    '$PT___,
                    '   super off point 3138 filed
                    '33.20199, 
                    '-101.79890, 
                    '0, 
                    '3138, 

                    '   elevation 
                    '0.00,  

                    '   angle off of nadir 2013-01-10
                    '81.00, 

                    '   letter code for point prep (indicates 
                    '1, 
                    '5*, 
                    '1, 
                    '0, 
                    '"13",
                    ',,, (used to be hex)

                    '   visibilty file
                    '"",
                    'for clipit printout float options booleans 1=float 0=not (index from 0)
                    '4, 
                    '3, 
                    '0, 
                    '0, 
                    '0, 


                    Dim tmp1 As Double
                    Dim tmpLat, tmpLon, tmpElev As Double
                    Dim tmpGroupNum As Integer
                    Dim UnknownString As String
                    Dim MidTechComment As String
                    Dim thisPoint As New GK_PointZ

                    ' Unlike $PL___, these conversions have no Try, so a malformed point record
                    ' throws out of the method. Example:
                    ' $PT___,33.20486,-101.80274,0,1455,0.00,0,0,... gives Z 0, group 1455 and
                    ' Attribute "0" from field 7.
                    tmp1 = CDbl(tmpFields(1))
                    tmpLat = CDbl(tmpFields(1))
                    tmpLon = CDbl(tmpFields(2))
                    tmpElev = CDbl(tmpFields(3))
                    tmpGroupNum = CInt(tmpFields(4))
                    UnknownString = tmpFields(6)
                    MidTechComment = tmpFields(7)

                    CommonFunctions.ConvertGeotoUTM(tmpLon, tmpLat, UTMZone)
                    ' The name uses the layer count taken before this point is added.
                    thisPoint.ObjectName = "PointZ-" & ThisLayer.Count.ToString
                    thisPoint.PenWidth = 2.0F
                    thisPoint.Parent = ThisLayer.LayerName
                    thisPoint.PointStyle = Structures.PointStyleEnum.CrossHair
                    thisPoint.LineColor = _PointColor
                    thisPoint.ObjType = Structures.DrawObjectType.PointZ
                    thisPoint.FillPolys = False
                    ' One vertex slot is enough for a point.
                    ReDim thisPoint.Vertices(0)

                    thisPoint.Vertices(0).X = tmpLon
                    thisPoint.Vertices(0).Y = tmpLat
                    thisPoint.Vertices(0).Z = tmpElev
                    ' Value repeats the elevation that is also stored as Z.
                    thisPoint.Value = tmpElev

                    Dim thisRow As DataRow = ThisLayer.LayerDataTable.NewRow
                    _ObjectCount += 1
                    thisRow.Item("Attribute") = MidTechComment
                    thisRow.Item("Spraywidth") = 0
                    thisRow.Item("ActRate") = 0
                    thisRow.Item("GKT_IDX") = _ObjectCount
                    ThisLayer.LayerDataTable.Rows.Add(thisRow)
                    ' Calling AcceptChanges after each row leaves every row in the Unchanged
                    ' state.
                    ThisLayer.LayerDataTable.AcceptChanges()

                    ThisLayer.Add(thisPoint)

                Case "$SDATA" 'start of a new control channel
                '$,SDATA",2,10,"BOOM",1,"",2,"BOOM",8,"1",12,"FLOW",10,""
                '$GDATA",0,
                Case "$SPLI_", "$SPLIU" 'start of a work session
                    '102,
                    '"WATER", 
                    '1970-01-01, 
                    '18:25:02, 
                    '150, 
                    '1, 
                    '"Water Run S-N"

                    'Index, Lon, Lat, Northing, Easting, 0, 0, 0, FieldDrawn, UnKnownBoolean, EventCode, 0, NumPolysInGroup, Color
                    Dim CurLineIndex As Integer
                    Dim CurLineProduct As String
                    Dim UnknownBoolean As String
                    Dim WorkName As String
                    Dim UnknownString As String

                    ' Fields 1 to 5 are read by position, so a record with fewer than six fields
                    ' throws IndexOutOfRangeException.
                    CurLineIndex = CInt(tmpFields(1))
                    CurLineProduct = tmpFields(2)
                    UnknownBoolean = tmpFields(3)
                    WorkName = tmpFields(4)
                    UnknownString = tmpFields(5)

                    Dim thisLineInfo As New PolyLineVertList
                    thisLineInfo.Index = CurLineIndex
                    ' Add throws if this index already exists, whether it came from an earlier
                    ' line-start record or from a $PL___ group created first.
                    PolyLineVertices.Add(CurLineIndex, thisLineInfo)

                    Dim NewLine As New MT_PolyLine
                    NewLine.PolyLine.LineColor = _SessionLineColor
                    NewLine.PolyLine.PenWidth = 1.0F
                    ' The final pass skips Session entries, so this color and pen width never
                    ' reach the layer. Only the data row below is kept.
                    NewLine.LineSource = "Session"

                    PolyLineDrawInfo.Add(CurLineIndex, NewLine)

                    Dim thisRow As DataRow = ThisLayer.LayerDataTable.NewRow
                    _ObjectCount += 1
                    thisRow.Item("GKT_IDX") = _ObjectCount
                    thisRow.Item("Attribute") = CurLineProduct
                    thisRow.Item("Spraywidth") = 0
                    thisRow.Item("ActRate") = 0
                    ThisLayer.LayerDataTable.Rows.Add(thisRow)
                    ThisLayer.LayerDataTable.AcceptChanges()
                Case "$EPLI_"
                Case "$SPLR_", "$SPLRU", "$SPL__" 'start of a spray line. also a pt feature with color attribute
                    '1,
                    '"WATER", 
                    '"13 " 
                    '"0.00 ac/hr"

                    Dim CurLineIndex As Integer
                    Dim CurLineProduct As String
                    Dim ActualRate As String
                    Dim SprayWidth As String
                    Dim RowColor As Color
                    Dim SprayLineRow As DataRow

                    ' Example: $SPL__,1,"WATER",1,... gives index 1, product WATER and SprayWidth
                    ' "1".
                    CurLineIndex = CInt(tmpFields(1))
                    CurLineProduct = tmpFields(2)
                    SprayWidth = tmpFields(3)

                    Dim thisLineInfo As New PolyLineVertList
                    thisLineInfo.Index = CurLineIndex
                    ' As with sessions, Add throws if a line or $PL___ group with this index was
                    ' already registered.
                    PolyLineVertices.Add(CurLineIndex, thisLineInfo)

                    Dim NewLine As New MT_PolyLine 'MT Structure
                    NewLine.PolyLine.LineColor = _SprayLineColor
                    NewLine.PolyLine.PenWidth = 3.0F
                    NewLine.LineSource = "Spray"
                    PolyLineDrawInfo.Add(CurLineIndex, NewLine)

                    SprayLineRow = ThisLayer.LayerDataTable.NewRow
                    _ObjectCount += 1

                    SprayLineRow.Item("Attribute") = CurLineProduct
                    SprayLineRow.Item("SprayWidth") = SprayWidth
                    ' ActRate is an empty string here, whereas point and session rows store 0.
                    SprayLineRow.Item("ActRate") = ""

                    SprayLineRow.Item("GKT_IDX") = _ObjectCount
                    ThisLayer.LayerDataTable.Rows.Add(SprayLineRow)
                    ThisLayer.LayerDataTable.AcceptChanges()

                Case "$EPLR_"
                '$EPLR_,1

                Case "$XF___" 'stream ends here
                    Dim tmpNorth, tmpEast, tmpSouth, tmpWest As Double
                    ' Field order is north, west, south, east. Example:
                    ' $XF___,33.20484,-101.80137,33.20405,-101.79748 gives north 33.20484, west
                    ' -101.80137, south 33.20405 and east -101.79748.
                    tmpNorth = CDbl(tmpFields(1))
                    tmpWest = CDbl(tmpFields(2))
                    tmpSouth = CDbl(tmpFields(3))
                    tmpEast = CDbl(tmpFields(4))

                    ' The south-west and north-east corners are converted as separate pairs.
                    ' Upper-left then takes the south-west values and lower-right the north-east
                    ' ones.
                    CommonFunctions.ConvertGeotoUTM(tmpWest, tmpSouth, UTMZone)
                    CommonFunctions.ConvertGeotoUTM(tmpEast, tmpNorth, UTMZone)
                    ThisLayer.UpperLeftX = tmpWest
                    ThisLayer.UpperLeftY = tmpSouth
                    ThisLayer.LowerRightX = tmpEast
                    ThisLayer.LowerRightY = tmpNorth

                Case "$XPG__"
                Case "$XPL__"

            End Select
        Loop

        ' Only the header check sets the layer to Nothing.
        If ThisLayer Is Nothing Then
            ReadingForm.Close()
            Return Nothing
        End If

        'add the DrawingObjects
        For Each I In PolyLineDrawInfo
            ' Draw settings and vertices share keys, so this lookup and the one below find
            ' matching entries.
            Dim thisdrawObject As MT_PolyLine = PolyLineDrawInfo(I.Key)
            Select Case thisdrawObject.LineSource
                Case = "Spray"
                    Dim tmpPolyLineVerts As PolyLineVertList = PolyLineVertices(I.Key)

                    ' A spray line needs at least two vertices. With 0 or 1 vertices nothing is
                    ' added and the entry is dropped.
                    If tmpPolyLineVerts.Vertices.Count > 1 Then 'if there is only one vertext, there is no PolyLine
                        With thisdrawObject
                            ' Sizing to Count - 1 gives one slot per buffered vertex. Example: 5
                            ' vertices give indices 0 to 4.
                            ReDim .PolyLine.Vertices(tmpPolyLineVerts.Vertices.Count - 1)
                            Dim cnt As Integer = 0
                            For Each VertItem In tmpPolyLineVerts.Vertices
                                .PolyLine.Vertices(cnt).X = VertItem.X
                                .PolyLine.Vertices(cnt).Y = VertItem.Y
                                .PolyLine.Vertices(cnt).Z = VertItem.Z
                                cnt += 1
                            Next

                            ' Extents are computed after the copy so that they cover every vertex.
                            .PolyLine.CalcDrawingObjectExtents()
                            ' This name uses the count plus one, while points use the count before
                            ' they are added.
                            .PolyLine.ObjectName = "PolyLine-" & (ThisLayer.Count + 1)
                            .PolyLine.ObjType = Structures.DrawObjectType.PolyLine
                            Dim tmpPartZ(0) As Integer
                            tmpPartZ(0) = 0
                            ' A one-element array holding 0 is passed as the part layout.
                            .PolyLine.LoadNumPointsPerPoly = tmpPartZ
                            .PolyLine.LineColor = _SprayLineColor
                            .PolyLine.PenWidth = 3.0F


                        End With

                        ThisLayer.Add(thisdrawObject.PolyLine)
                    End If

                ' Session entries end here and add nothing to the layer.
                Case "Session"
            End Select
        Next

        ' The returned layer reports SHPFile as its source, replacing the value set at the start.
        ThisLayer.LayerSource = Structures.LayerSource.SHPFile
        ReadingForm.Close()
        Return ThisLayer
        Finally
            ' Runs on every exit, including exceptions, after Close on the normal paths.
            ReadingForm.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' A value set here is overwritten by the next $FH___ record read.
    ''' </summary>
    Public Property FileType As String
        Get
            Return _FileType
        End Get
        Set(value As String)
            _FileType = value
        End Set
    End Property

    ''' <summary>
    ''' A value set here is overwritten by the next $FV___ record read.
    ''' </summary>
    Public Property Version As Double
        Get
            Return _Version
        End Get
        Set(value As Double)
            _Version = value
        End Set
    End Property

    ''' <summary>
    ''' Applies only to the draw settings of session lines, which the read never adds to the layer.
    ''' </summary>
    Public Property SessionLineColor As Color
        Get
            Return _SessionLineColor
        End Get
        Set(value As Color)
            _SessionLineColor = value
        End Set
    End Property

    ''' <summary>
    ''' Read once for each $PT___ record as the point is built.
    ''' </summary>
    Public Property PointColor As Color
        Get
            Return _PointColor
        End Get
        Set(value As Color)
            _PointColor = value
        End Set
    End Property

    ''' <summary>
    ''' Applied both when a spray line is registered and again when its polyline is built.
    ''' </summary>
    Public Property SprayLineColor As Color
        Get
            Return _SprayLineColor
        End Get
        Set(value As Color)
            _SprayLineColor = value
        End Set
    End Property
End Class
