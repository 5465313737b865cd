' Loads a track log file into a new map layer. It recognises one comma-separated text format and
' three binary record layouts, and turns each GPS fix into a table row plus a drawing object in
' projected coordinates. LoadPFRLogFile first settles drawing attributes from a sidecar file or
' from defaults, then reads the whole file into memory and identifies the format from its opening
' bytes. It then parses records in a loop that carries the previous projected fix as state between
' records. In line mode an accepted fix becomes a two-vertex segment from the previous fix, and in
' point mode it becomes a single point. Each branch then closes the progress window, adds the
' layer to DrawingCollection, scales the view if needed and redraws. Text comparison mode makes
' every string test here case-insensitive, including the Select Case labels.
Option Compare Text

Imports System.IO
Imports System.Math
Imports Google.KML
Imports Google.KML.Base
Imports System.IO.Compression
Imports NetTopologySuite
Imports NetTopologySuite.IO
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.Index
Imports NetTopologySuite.Operation
Imports NetTopologySuite.Algorithm
Imports GeoAPI.CoordinateSystems.Transformations
Imports GeoAPI.Geometries
Imports GeoAPI.CoordinateSystems
Imports System.Drawing.Drawing2D
Imports DevComponents.DotNetBar
Imports System.Drawing.Imaging
Imports ConcaveHull.IO
Imports ConcaveHull
Imports Ionic.Zip
Imports Qios.DevSuite.Components
Imports NetTopologySuite.Operation.Union
Imports NetTopologySuite.Operation.Polygonize
Imports OSGeo.OGR

Partial Public Class MapDisplayControl
    Inherits System.Windows.Forms.UserControl

#Region "Imports From FileIO.vb"

#Region "Import PFR Logs"

    ''' <summary>
    ''' Reads FileName, adds one GK_DrawingLayer named with that full path to DrawingCollection, and
    ''' redraws the map. Version receives the detected format name as soon as it is known: "First"
    ''' for the text log, otherwise the tag stored at the head of the binary file. This happens even
    ''' when the tag matches no case and nothing is loaded. LoadAsPoints chooses points over
    ''' segments only in the binary branches; the text branch always builds segments. If FileName
    ''' does not exist nothing is loaded and Version keeps its incoming value, but the attribute
    ''' step still runs first.
    ''' </summary>
    Public Sub LoadPFRLogFile(ByVal FileName As String, ByVal BoomLog As Boolean, ByVal LoadAsPoints As Boolean, ByRef Version As String)

        'The handles the loading of PFR bin files.
        Dim FI As New FileInfo(FileName)
        Dim mBytes() As Byte = Nothing 'Holds bytes for file IO
        Dim DA As New DrawingAttributes
        Dim FileVersion As String
        Dim DA_Test As New DrawingAttributes
        ' The sidecar path is the log path with only its extension replaced, so run.bin is paired
        ' with run.GKT_VAF in the same folder.
        Dim FN As String = Path.ChangeExtension(FileName, ".GKT_VAF")
        Dim FI_b As New FileInfo(FN)
        ' Only the existence of the sidecar is tested. When it exists, attributes are read with
        ' GetFromFile. Otherwise a default set is built and saved with WriteToFile, so the
        ' defaults are written only on a load where no sidecar was found.
        If FI_b.Exists Then
            DA_Test.GetFromFile(FileName)
        Else
            ' The defaults are black lines, red fill, no polygon fill, no theme and no labels.
            ' "Notta" in LabelField is the value the Version1.2 branch treats as "no label field",
            ' so with these defaults ChangeLabelAppearance is never called.
            DA_Test.DrawingLineColor = New Structures.RGBQuad With {.Blue = 0, .Red = 0, .Green = 0}
            DA_Test.DrawingFillColor = New Structures.RGBQuad With {.Blue = 0, .Red = 255, .Green = 0}
            DA_Test.PointStyle = CommonFunctions.DefPointStyle
            DA_Test.DrawingLineWidth = 1
            DA_Test.FillPolygon = False
            DA_Test.DrawThematic = False
            DA_Test.ThematicColumn = "Notta"
            DA_Test.DrawLabels = False
            DA_Test.LabelFont = "Arial"
            DA_Test.LabelColor = New Structures.RGBQuad With {.Blue = 0, .Red = 0, .Green = 0}
            DA_Test.LabelSize = 50
            DA_Test.LabelField = "Notta"
            DA_Test.DrawWithWorldSize = CommonFunctions.DefPointSizeMode
            DA_Test.DrawThematic = False
            DA_Test.PointWorldSize = CommonFunctions.DefWorldPointSize
            DA_Test.PointStyle = CommonFunctions.DefPointStyle
            DA_Test.PointFixedSize = CommonFunctions.DefPixelPointSize
            DA_Test.WriteToFile(FileName)
        End If
        'Check if look up file exists
        If FI.Exists Then
            'Read data into memory
            mBytes = My.Computer.FileSystem.ReadAllBytes(FileName)
            'Create a Memory stream to hold the bytes
            Dim FS As New MemoryStream(mBytes)
            'Read the stream
            Dim BR As New BinaryReader(FS)
            'Check to make sure we are at the beginning
            BR.BaseStream.Seek(0, SeekOrigin.Begin)
            ' The text format has no version tag and opens with its header line, whose first nine
            ' bytes spell Longitude. ByteArrayToString turns those nine bytes into a string for
            ' the test, and text compare mode also accepts LONGITUDE or longitude.
            FileVersion = CommonFunctions.ByteArrayToString(BR.ReadBytes(9))
            If FileVersion = "Longitude" Then
                FileVersion = "First"
            Else
                ' Binary logs begin with a length-prefixed string as written by
                ' BinaryWriter.Write(String). The reader rewinds, and ReadString consumes the
                ' prefix and a tag such as "Version1.2", leaving the position at the first record.
                BR.BaseStream.Seek(0, SeekOrigin.Begin)
                FileVersion = BR.ReadString
            End If
            ' Version is assigned before any record is parsed, so the caller has the format name
            ' even if a branch throws partway through the file.
            Version = FileVersion
            ' A tag that matches none of these cases falls through the Select: no layer is added
            ' and DrawMap is not called.
            Select Case FileVersion
                Case "First"
                    ' The text log is read through a StreamReader over the same MemoryStream the
                    ' version check used. The seek below undoes the nine bytes that check
                    ' consumed, so ReadLine starts at the header.
                    Dim SR As New StreamReader(FS)
                    Dim TempStr As String
                    Dim tsArray As String()
                    Dim TempDate As Date
                    Dim TempGPSStatus As Integer
                    Dim TempHDOP As Single
                    Dim TempPDOP As Single
                    Dim TempVDOP As Single
                    Dim TempLong As Double
                    Dim TempLat As Double
                    Dim TempAlt As Double
                    ' Double.MaxValue in these three variables marks that no fix has been seen yet
                    ' in this file.
                    Dim PrevEasting As Double = Double.MaxValue
                    Dim PrevNorthing As Double = Double.MaxValue
                    Dim InitAlt As Double = Double.MaxValue
                    Dim TempTime As Integer
                    ' Each branch builds its own layer and column schema matching its record
                    ' fields, with GKT_IDX always as the last column.
                    Dim _drawingObjs As New GK_DrawingLayer
                    Dim _poly As GK_PolyLine
                    _drawingObjs.LayerName = FileName
                    _drawingObjs.FillPolys = False
                    _drawingObjs.DrawWithTheme = False
                    _drawingObjs.LayerSource = Structures.LayerSource.PFR_LOG
                    _drawingObjs.Visible = True
                    _drawingObjs.LayerDataTable = New DataTable
                    ' The columns follow the field order of a text line, except that Date and Time
                    ' are both filled from the single date-time field.
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("Longitude", GetType(System.Double)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("Latitude", GetType(System.Double)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("Altitude", GetType(System.Double)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("Date", GetType(System.DateTime)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("Time", GetType(System.DateTime)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("GPSStatus", GetType(System.Int32)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("HDOP", GetType(System.Single)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("PDOP", GetType(System.Single)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("VDOP", GetType(System.Single)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("GKT_IDX", GetType(System.Int32)))
                    'Make sure we are reading from the beginning
                    SR.BaseStream.Seek(0, SeekOrigin.Begin)
                    'Read  and throw away first line
                    TempStr = SR.ReadLine
                    ' Reading the header line here moves the reader to the first data line. The
                    ' split of the header plays no part in what is loaded.
                    tsArray = TempStr.Split(","c)
                    ' ShowProgress opens the window whose prgFrm.ProgressBar1 is updated on each
                    ' pass. CloseProgress after the loop is the matching call.
                    CommonFunctions.ShowProgress("Loading Log File", MapPicture)
                    'Read line by line
                    While Not SR.EndOfStream
                        ' The percentage of the stream consumed, so position 5000 of 20000 gives
                        ' 25. StreamReader reads ahead in buffers, so Position runs ahead of the
                        ' lines actually parsed and the bar advances in jumps.
                        CommonFunctions.prgFrm.ProgressBar1.Value = Convert.ToInt32(SR.BaseStream.Position / SR.BaseStream.Length * 100)
                        'This should give us a comma delimited string. 
                        TempStr = SR.ReadLine
                        ' Fields are positional: 0 longitude, 1 latitude, 2 altitude, 3 date-time,
                        ' 4 status, 5 to 7 dilution values. A line with fewer than eight fields,
                        ' or a field that does not convert, throws and ends the load before
                        ' DrawingCollection.Add runs. Numeric conversion through CType uses the
                        ' current culture.
                        tsArray = TempStr.Split(","c)
                        TempLong = CType(tsArray(0), Double)
                        TempLat = CType(tsArray(1), Double)
                        TempAlt = CType(tsArray(2), Double)
                        ' Convert.ToDateTime parses field 3 with the current culture, so the log's
                        ' date format must suit the machine's settings.
                        TempDate = Convert.ToDateTime(tsArray(3))
                        TempGPSStatus = CType(tsArray(4), Integer)
                        TempHDOP = CType(tsArray(5), Single)
                        TempPDOP = CType(tsArray(6), Single)
                        TempVDOP = CType(tsArray(7), Single)
                        ' ReProjectX is loaded with the longitude and ReProjectY with the latitude;
                        ' ConvertGeotoUTM turns them into easting and northing.
                        Dim ReProjectX As Double = TempLong
                        Dim ReProjectY As Double = TempLat
                        ' Every fix in the file is projected with the one zone held in
                        ' CommonFunctions.mUTMZone. TempLong and TempLat keep the original
                        ' degrees, and those are what go into the table.
                        CommonFunctions.ConvertGeotoUTM(ReProjectX, ReProjectY, CommonFunctions.mUTMZone)
                        ' Double.MaxValue in PrevEasting and PrevNorthing means there is no
                        ' previous fix yet. The first fix only seeds the start point and gets
                        ' neither a row nor a segment.
                        If (PrevEasting <> Double.MaxValue And PrevNorthing <> Double.MaxValue) Then
                            ' Only steps with DistancePythag below 200 produce a row and a
                            ' segment. If it returns 150, the fix is kept. If it returns 250, the
                            ' fix is dropped, yet the assignments after these Ifs still make it
                            ' the previous fix, so the track breaks there and resumes from the far
                            ' point.
                            If CommonFunctions.DistancePythag(ReProjectX, ReProjectY, PrevEasting, PrevNorthing) < 200 Then
                                ' Because each row is created together with its segment, table
                                ' rows and layer objects stay in step. The very first fix, which
                                ' only seeds the start, has no row.
                                Dim _Row As DataRow = _drawingObjs.LayerDataTable.NewRow
                                _Row("Longitude") = TempLong
                                _Row("Latitude") = TempLat
                                _Row("Altitude") = TempAlt
                                ' Date and Time are DateTime columns but receive short date and
                                ' short time strings, which the DataRow converts back to DateTime
                                ' on assignment.
                                _Row("Date") = TempDate.ToShortDateString
                                _Row("Time") = TempDate.ToShortTimeString
                                _Row("GPSStatus") = TempGPSStatus
                                _Row("HDOP") = TempHDOP
                                _Row("PDOP") = TempPDOP
                                _Row("VDOP") = TempVDOP
                                ' GKT_IDX is one more than the layer's Count taken before the
                                ' segment is added below, which ties this row to the object
                                ' appended a few lines later.
                                _Row("GKT_IDX") = _drawingObjs.Count + 1
                                _drawingObjs.LayerDataTable.Rows.Add(_Row)
                                _poly = New GK_PolyLine
                                Dim RPC(0) As Integer
                                _poly.LineColor = Color.Yellow
                                _poly.PenWidth = 1.0F
                                _poly.ObjType = Structures.DrawObjectType.PolyLine
                                RPC(0) = 0
                                ' Every segment in every branch gets a one-element array holding 0
                                ' for LoadNumPointsPerPoly.
                                _poly.LoadNumPointsPerPoly = RPC
                                ' New PointZ(1) declares upper bound 1, giving two vertices. Index
                                ' 0 is the previous fix with its altitude InitAlt, and index 1 is
                                ' the current fix with its own altitude.
                                _poly.Vertices = New Structures.PointZ(1) {}
                                _poly.Vertices(0).X = PrevEasting
                                _poly.Vertices(0).Y = PrevNorthing
                                _poly.Vertices(0).Z = InitAlt
                                _poly.Vertices(1).X = ReProjectX
                                _poly.Vertices(1).Y = ReProjectY
                                _poly.Vertices(1).Z = TempAlt

                                ' Extents are computed only after both vertices are filled in, so
                                ' they reflect the finished segment.
                                _poly.CalcDrawingObjectExtents()
                                _poly.PenWidth = 1.0F
                                ' This Red replaces the Yellow assigned above, so segments from
                                ' text logs end up drawn in the same red as binary ones.
                                _poly.LineColor = Color.Red
                                _poly.FillColor = Color.Green
                                _poly.Selected = False
                                _drawingObjs.Add(_poly)
                            End If
                        End If
                        ' These assignments sit outside both Ifs, so every parsed fix, kept or
                        ' dropped, becomes the start point of the next step.
                        PrevEasting = ReProjectX
                        PrevNorthing = ReProjectY
                        InitAlt = TempAlt
                    End While
                    CommonFunctions.CloseProgress()
                    ' The layer is marked unchanged because it matches the file just read.
                    _drawingObjs.IsDirty = False
                    _drawingObjs.LayerName = FileName
                    ' The layer is added only after the whole file has parsed without an
                    ' exception.
                    DrawingCollection.Add(_drawingObjs)

                    ' ScaleToExtents runs only when IsMapScaled is False, so a view that is
                    ' already scaled is kept. DrawMap then repaints with the new layer included.
                    If IsMapScaled = False Then ScaleToExtents()
                    DrawMap()

                ' Version1.0 records are read in this order: three Doubles (longitude, latitude,
                ' altitude; 24 bytes), two Singles (speed, heading; 8), an Int32 time, an Int32
                ' status, three Singles (dilution; 12), two one-byte Booleans and one
                ' length-prefixed string. That is 54 fixed bytes plus the string.
                Case "Version1.0"
                    'This version we just added the date and time together.
                    Dim _drawingObjs As New GK_DrawingLayer
                    Dim _poly As GK_PolyLine
                    _drawingObjs.LayerName = FileName
                    _drawingObjs.FillPolys = False
                    _drawingObjs.DrawWithTheme = False
                    _drawingObjs.LayerSource = Structures.LayerSource.PFR_LOG
                    _drawingObjs.Visible = True
                    _drawingObjs.LayerDataTable = New DataTable
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("Longitude", GetType(System.Double)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("Latitude", GetType(System.Double)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("Altitude", GetType(System.Double)))
                    ' Unlike the text format, this schema has Speed and Heading and keeps date and
                    ' time together in one DateTime column. It adds SW1, SW2 and UserID.
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("Speed", GetType(System.Single)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("Heading", GetType(System.Single)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("DateTime", GetType(System.DateTime)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("GPSStatus", GetType(System.Int32)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("HDOP", GetType(System.Single)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("PDOP", GetType(System.Single)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("VDOP", GetType(System.Single)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("SW1", GetType(System.Boolean)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("SW2", GetType(System.Boolean)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("UserID", GetType(System.String)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("GKT_IDX", GetType(System.Int32)))
                    Dim TempLong As Double
                    Dim TempLat As Double
                    Dim ReProjectY As Double
                    Dim ReProjectX As Double
                    ' Previous-fix state is local to this branch and starts at the no-fix marker,
                    ' as in the text branch.
                    Dim PrevEasting As Double = Double.MaxValue
                    Dim PrevNorthing As Double = Double.MaxValue
                    Dim InitAlt As Double = Double.MaxValue
                    Dim TempAlt As Double
                    Dim TempSpeed As Single
                    Dim TempHeading As Single
                    Dim TempTime As Integer
                    Dim TempDate As Date
                    Dim TempGPSStatus As Integer
                    Dim TempHDOP As Single
                    Dim TempPDOP As Single
                    Dim TempVDOP As Single

                    Dim TempSW1 As Boolean
                    Dim TempSW2 As Boolean
                    Dim TempHybrid As String
                    Dim TempWP As String
                    CommonFunctions.ShowProgress("Loading Log File", MapPicture)
                    ' The loop runs while more than 10 bytes remain after the position. For a
                    ' 1000-byte file it ends once the position reaches 990, so a trailing fragment
                    ' shorter than that is never read, while a truncated record that starts
                    ' earlier makes a read throw.
                    While (BR.BaseStream.Position < (BR.BaseStream.Length - 10))
                        CommonFunctions.prgFrm.ProgressBar1.Value = Convert.ToInt32(BR.BaseStream.Position / BR.BaseStream.Length * 100)
                        TempLong = BR.ReadDouble
                        TempLat = BR.ReadDouble
                        ReProjectX = TempLong
                        ReProjectY = TempLat
                        TempAlt = BR.ReadDouble
                        TempSpeed = BR.ReadSingle
                        TempHeading = BR.ReadSingle
                        TempTime = BR.ReadInt32
                        ' Time is stored as whole seconds after 2000-01-01 00:00. For example,
                        ' 86400 gives 2000-01-02 00:00:00 and 3600 gives 2000-01-01 01:00:00.
                        TempDate = (New Date(2000, 1, 1)).AddSeconds(TempTime)
                        TempGPSStatus = BR.ReadInt32
                        TempHDOP = BR.ReadSingle
                        TempPDOP = BR.ReadSingle
                        TempVDOP = BR.ReadSingle

                        TempSW1 = BR.ReadBoolean
                        TempSW2 = BR.ReadBoolean
                        ' The only string in this layout goes to the UserID column. Reading it
                        ' finishes the record, so the stream now sits at the start of the next
                        ' one.
                        TempWP = BR.ReadString()

                        ' Projection comes after the full record has been read, so the stream
                        ' position does not depend on the decisions below.
                        CommonFunctions.ConvertGeotoUTM(ReProjectX, ReProjectY, CommonFunctions.mUTMZone)
                        If LoadAsPoints = False Then
                            If (PrevEasting <> Double.MaxValue And PrevNorthing <> Double.MaxValue) Then
                                ' Same jump rule as the text branch, with the same 200-unit limit.
                                If CommonFunctions.DistancePythag(ReProjectX, ReProjectY, PrevEasting, PrevNorthing) < 200 Then
                                    Dim _Row As DataRow = _drawingObjs.LayerDataTable.NewRow
                                    _Row("Longitude") = TempLong
                                    _Row("Latitude") = TempLat
                                    _Row("Altitude") = TempAlt
                                    _Row("Speed") = TempSpeed
                                    _Row("Heading") = TempHeading
                                    _Row("DateTime") = TempDate
                                    _Row("GPSStatus") = TempGPSStatus
                                    _Row("HDOP") = TempHDOP
                                    _Row("PDOP") = TempPDOP
                                    _Row("VDOP") = TempVDOP
                                    _Row("SW1") = TempSW1
                                    _Row("SW2") = TempSW2
                                    _Row("UserID") = TempWP
                                    ' As in the text branch, the index is taken before the object
                                    ' is added, pairing the row with the segment appended below.
                                    _Row("GKT_IDX") = _drawingObjs.Count + 1
                                    _drawingObjs.LayerDataTable.Rows.Add(_Row)
                                    _poly = New GK_PolyLine
                                    Dim RPC(0) As Integer
                                    _poly.ObjType = Structures.DrawObjectType.PolyLine
                                    RPC(0) = 0
                                    _poly.LoadNumPointsPerPoly = RPC
                                    _poly.Vertices = New Structures.PointZ(1) {}
                                    _poly.Vertices(0).X = PrevEasting
                                    _poly.Vertices(0).Y = PrevNorthing
                                    _poly.Vertices(0).Z = InitAlt
                                    _poly.Vertices(1).X = ReProjectX
                                    _poly.Vertices(1).Y = ReProjectY
                                    _poly.Vertices(1).Z = TempAlt
                                    _poly.CalcDrawingObjectExtents()
                                    _poly.PenWidth = 1.0F
                                    _poly.LineColor = Color.Red
                                    _poly.FillColor = Color.Green
                                    _poly.Selected = False
                                    _drawingObjs.Add(_poly)
                                End If
                            End If
                            ' Only line mode updates the previous fix; point mode leaves it alone.
                            PrevEasting = ReProjectX
                            PrevNorthing = ReProjectY
                            InitAlt = TempAlt
                        Else
                            ' Point mode gives every fix a row and a point, with no distance check
                            ' and no change to PrevEasting or PrevNorthing.
                            Dim _Row As DataRow = _drawingObjs.LayerDataTable.NewRow
                            _Row("Longitude") = TempLong
                            _Row("Latitude") = TempLat
                            _Row("Altitude") = TempAlt
                            _Row("Speed") = TempSpeed
                            _Row("Heading") = TempHeading
                            _Row("DateTime") = TempDate
                            _Row("GPSStatus") = TempGPSStatus
                            _Row("HDOP") = TempHDOP
                            _Row("PDOP") = TempPDOP
                            _Row("VDOP") = TempVDOP
                            _Row("SW1") = TempSW1
                            _Row("SW2") = TempSW2
                            _Row("UserID") = TempWP
                            _Row("GKT_IDX") = _drawingObjs.Count + 1
                            _drawingObjs.LayerDataTable.Rows.Add(_Row)
                            ' A GK_PointZ gets a single vertex (upper bound 0) at the projected
                            ' position and altitude of this fix.
                            Dim _point As New GK_PointZ
                            _point.ObjType = Structures.DrawObjectType.PointZ
                            _point.Vertices = New Structures.PointZ(0) {}
                            _point.Vertices(0).X = ReProjectX
                            _point.Vertices(0).Y = ReProjectY
                            _point.Vertices(0).Z = TempAlt
                            _point.CalcDrawingObjectExtents()
                            _point.PenWidth = 1.0F
                            ' In this branch, points from Version1.0 files draw with a yellow
                            ' outline and red fill. Later versions use red and green.
                            _point.LineColor = Color.Yellow
                            _point.FillColor = Color.Red
                            _point.Selected = False
                            _drawingObjs.Add(_point)
                        End If

                    End While
                    ' The same closing sequence as the text branch follows: close progress, mark
                    ' clean, add the layer, scale if needed and draw.
                    CommonFunctions.CloseProgress()
                    _drawingObjs.IsDirty = False
                    _drawingObjs.LayerName = FileName
                    DrawingCollection.Add(_drawingObjs)

                    If IsMapScaled = False Then ScaleToExtents()
                    DrawMap()

                ' Version1.1 records have the same 54 fixed bytes as Version1.0, followed by three
                ' length-prefixed strings stored as Hybrid, OtherAtt and UserID in that order.
                ' There are no error-estimate fields, so HErrEst and VErrEst are written as 0.
                Case "Version1.1"
                    ' SanityCheck starts False and becomes True the first time reading the strings
                    ' throws. It never goes back, so every later record in the file takes the
                    ' "Defect" path.
                    Dim SanityCheck As Boolean = False
                    Dim _drawingObjs As New GK_DrawingLayer
                    Dim _poly As GK_PolyLine
                    _drawingObjs.LayerName = FileName
                    _drawingObjs.FillPolys = False
                    _drawingObjs.DrawWithTheme = False
                    _drawingObjs.LayerSource = Structures.LayerSource.PFR_LOG
                    _drawingObjs.Visible = True
                    ' The layer's fixed point size starts at 2 here and is set to 2 again after
                    ' each segment below.
                    _drawingObjs.PointFixedSize = 2
                    _drawingObjs.LayerDataTable = New DataTable
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("Longitude", GetType(System.Double)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("Latitude", GetType(System.Double)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("Altitude", GetType(System.Double)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("Speed", GetType(System.Single)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("Heading", GetType(System.Single)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("DateTime", GetType(System.DateTime)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("GPSStatus", GetType(System.Int32)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("HDOP", GetType(System.Single)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("PDOP", GetType(System.Single)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("VDOP", GetType(System.Single)))
                    ' HErrEst and VErrEst exist in this schema so Version1.1 and Version1.2 layers
                    ' share the same columns.
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("HErrEst", GetType(System.Single)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("VErrEst", GetType(System.Single)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("SW1", GetType(System.Boolean)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("SW2", GetType(System.Boolean)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("UserID", GetType(System.String)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("Hybrid", GetType(System.String)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("OtherAtt", GetType(System.String)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("GKT_IDX", GetType(System.Int32)))
                    Dim TempLong As Double
                    Dim TempLat As Double
                    Dim ReProjectY As Double
                    Dim ReProjectX As Double
                    Dim PrevEasting As Double = Double.MaxValue
                    Dim PrevNorthing As Double = Double.MaxValue
                    Dim InitAlt As Double = Double.MaxValue
                    Dim TempAlt As Double
                    Dim TempSpeed As Single
                    Dim TempHeading As Single
                    Dim TempTime As Integer
                    Dim TempDate As Date
                    Dim TempGPSStatus As Integer
                    Dim TempHDOP As Single
                    Dim TempPDOP As Single
                    Dim TempVDOP As Single
                    Dim TempSW1 As Boolean
                    Dim TempSW2 As Boolean
                    Dim TempHybrid As String = ""
                    Dim TempAtt As String = ""
                    Dim TempWP As String = ""
                    CommonFunctions.ShowProgress("Loading Log File", MapPicture)
                    ' Here the loop needs more than 100 bytes left. For a 1000-byte file it stops
                    ' once the position reaches 900, so any record starting in the last 100 bytes
                    ' is not loaded.
                    While (BR.BaseStream.Position < (BR.BaseStream.Length - 100))
                        CommonFunctions.prgFrm.ProgressBar1.Value = Convert.ToInt32(BR.BaseStream.Position / BR.BaseStream.Length * 100)
                        TempLong = BR.ReadDouble
                        TempLat = BR.ReadDouble
                        ReProjectX = TempLong
                        ReProjectY = TempLat
                        TempAlt = BR.ReadDouble
                        TempSpeed = BR.ReadSingle
                        TempHeading = BR.ReadSingle
                        TempTime = BR.ReadInt32
                        TempDate = (New Date(2000, 1, 1)).AddSeconds(TempTime)
                        TempGPSStatus = BR.ReadInt32
                        TempHDOP = BR.ReadSingle
                        TempPDOP = BR.ReadSingle
                        TempVDOP = BR.ReadSingle
                        TempSW1 = BR.ReadBoolean
                        TempSW2 = BR.ReadBoolean
                        ' The strings are reset for each record, so text from a previous record
                        ' cannot carry into this one when the reads below fail or are skipped.
                        TempHybrid = ""
                        TempAtt = ""
                        TempWP = ""
                        ' bookmark is the offset just past the 54 fixed bytes, where the strings
                        ' begin; both recovery paths rewind to it.
                        Dim bookmark As Long = BR.BaseStream.Position
                        Try
                            ' Once SanityCheck is set, the strings are not parsed at all. The
                            ' three fields become "Defect", the reader is rewound to the bookmark,
                            ' and ReSyncWithFile receives this record's latitude, longitude and
                            ' the reader. The next record is read from wherever ReSyncWithFile
                            ' leaves the position.
                            If SanityCheck = False Then
                                TempHybrid = BR.ReadString()
                                TempAtt = BR.ReadString()
                                TempWP = BR.ReadString()
                            Else
                                TempHybrid = "Defect"
                                TempAtt = "Defect"
                                TempWP = "Defect"
                                BR.BaseStream.Position = bookmark
                                ReSyncWithFile(TempLat, TempLong, BR)
                            End If
                        Catch ex As Exception
                            ' Any exception from the three reads lands here, such as a garbled
                            ' length prefix that runs past the end of the stream. The failing
                            ' record keeps empty strings rather than "Defect", and the rewind and
                            ' ReSyncWithFile call match the branch above.
                            TempHybrid = ""
                            TempAtt = ""
                            TempWP = ""
                            BR.BaseStream.Position = bookmark
                            ReSyncWithFile(TempLat, TempLong, BR)
                            ' Setting the flag after the first failure sends every later record
                            ' through the "Defect" path above.
                            SanityCheck = True
                        End Try
                        ' Projection runs before the IsLatLon test, so it also runs for fixes that
                        ' are then rejected.
                        CommonFunctions.ConvertGeotoUTM(ReProjectX, ReProjectY, CommonFunctions.mUTMZone)
                        ' Fixes failing IsLatLon get no row or object and leave PrevEasting and
                        ' PrevNorthing untouched, so the next valid fix is measured from the last
                        ' valid one.
                        If CommonFunctions.IsLatLon(TempLat, TempLong) = True Then
                            If LoadAsPoints = False Then
                                If (PrevEasting <> Double.MaxValue And PrevNorthing <> Double.MaxValue) Then
                                    ' From Version1.1 on, the jump limit is 100 units instead of
                                    ' 200. A step of 150 is kept in a Version1.0 file but dropped
                                    ' here, though the fix still becomes the previous point.
                                    If CommonFunctions.DistancePythag(ReProjectX, ReProjectY, PrevEasting, PrevNorthing) < 100 Then
                                        Dim _Row As DataRow = _drawingObjs.LayerDataTable.NewRow
                                        _Row("Longitude") = TempLong
                                        _Row("Latitude") = TempLat
                                        _Row("Altitude") = TempAlt
                                        _Row("Speed") = TempSpeed
                                        _Row("Heading") = TempHeading
                                        _Row("DateTime") = TempDate
                                        _Row("GPSStatus") = TempGPSStatus
                                        _Row("HDOP") = TempHDOP
                                        _Row("PDOP") = TempPDOP
                                        _Row("VDOP") = TempVDOP
                                        ' Version1.1 records carry no error estimates, so zeros
                                        ' keep these columns filled.
                                        _Row("HErrEst") = 0
                                        _Row("VErrEst") = 0
                                        _Row("SW1") = TempSW1
                                        _Row("SW2") = TempSW2
                                        _Row("UserID") = TempWP
                                        _Row("Hybrid") = TempHybrid
                                        _Row("OtherAtt") = TempAtt
                                        _Row("GKT_IDX") = _drawingObjs.Count + 1
                                        _drawingObjs.LayerDataTable.Rows.Add(_Row)
                                        _poly = New GK_PolyLine
                                        Dim RPC(0) As Integer
                                        _poly.ObjType = Structures.DrawObjectType.PolyLine
                                        RPC(0) = 0
                                        _poly.LoadNumPointsPerPoly = RPC
                                        _poly.Vertices = New Structures.PointZ(1) {}
                                        _poly.Vertices(0).X = PrevEasting
                                        _poly.Vertices(0).Y = PrevNorthing
                                        _poly.Vertices(0).Z = InitAlt
                                        _poly.Vertices(1).X = ReProjectX
                                        _poly.Vertices(1).Y = ReProjectY
                                        _poly.Vertices(1).Z = TempAlt
                                        _poly.CalcDrawingObjectExtents()
                                        _poly.PenWidth = 1.0F
                                        _poly.LineColor = Color.Red
                                        _poly.FillColor = Color.Green
                                        _poly.Selected = False
                                        _drawingObjs.Add(_poly)
                                        _drawingObjs.PointFixedSize = 2
                                    End If
                                End If
                                PrevEasting = ReProjectX
                                PrevNorthing = ReProjectY
                                InitAlt = TempAlt
                            Else
                                ' Point mode adds every fix that passed IsLatLon, with its row and
                                ' a red-outlined, green-filled point, whatever its distance from
                                ' the last fix.
                                Dim _Row As DataRow = _drawingObjs.LayerDataTable.NewRow
                                _Row("Longitude") = TempLong
                                _Row("Latitude") = TempLat
                                _Row("Altitude") = TempAlt
                                _Row("Speed") = TempSpeed
                                _Row("Heading") = TempHeading
                                _Row("DateTime") = TempDate
                                _Row("GPSStatus") = TempGPSStatus
                                _Row("HDOP") = TempHDOP
                                _Row("PDOP") = TempPDOP
                                _Row("VDOP") = TempVDOP
                                _Row("HErrEst") = 0
                                _Row("VErrEst") = 0
                                _Row("SW1") = TempSW1
                                _Row("SW2") = TempSW2
                                _Row("UserID") = TempWP
                                _Row("Hybrid") = TempHybrid
                                _Row("OtherAtt") = TempAtt
                                _Row("GKT_IDX") = _drawingObjs.Count + 1
                                _drawingObjs.LayerDataTable.Rows.Add(_Row)
                                Dim _point As New GK_PointZ
                                _point.ObjType = Structures.DrawObjectType.PointZ
                                _point.Vertices = New Structures.PointZ(0) {}
                                _point.Vertices(0).X = ReProjectX
                                _point.Vertices(0).Y = ReProjectY
                                _point.Vertices(0).Z = TempAlt
                                _point.CalcDrawingObjectExtents()
                                _point.PenWidth = 1.0F
                                _point.LineColor = Color.Red
                                _point.FillColor = Color.Green
                                _point.Selected = False
                                _drawingObjs.Add(_point)
                            End If
                        End If
                    End While
                    CommonFunctions.CloseProgress()
                    _drawingObjs.IsDirty = False
                    _drawingObjs.LayerName = FileName
                    DrawingCollection.Add(_drawingObjs)

                    If IsMapScaled = False Then ScaleToExtents()
                    DrawMap()

                ' Version1.2 records insert two Singles after the three dilution Singles: the
                ' horizontal and vertical error estimates. This makes the fixed part 62 bytes,
                ' followed by the same three strings as Version1.1.
                Case "Version1.2"
                    'This version adds the error estimates back to the file
                    Dim SanityCheck As Boolean = False
                    ' The schema matches Version1.1 column for column; only the source of HErrEst
                    ' and VErrEst differs.
                    Dim _drawingObjs As New GK_DrawingLayer
                    Dim _poly As GK_PolyLine
                    _drawingObjs.LayerName = FileName
                    _drawingObjs.FillPolys = False
                    _drawingObjs.DrawWithTheme = False
                    _drawingObjs.LayerSource = Structures.LayerSource.PFR_LOG
                    _drawingObjs.Visible = True
                    _drawingObjs.PointFixedSize = 2
                    _drawingObjs.LayerDataTable = New DataTable
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("Longitude", GetType(System.Double)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("Latitude", GetType(System.Double)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("Altitude", GetType(System.Double)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("Speed", GetType(System.Single)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("Heading", GetType(System.Single)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("DateTime", GetType(System.DateTime)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("GPSStatus", GetType(System.Int32)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("HDOP", GetType(System.Single)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("PDOP", GetType(System.Single)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("VDOP", GetType(System.Single)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("HErrEst", GetType(System.Single)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("VErrEst", GetType(System.Single)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("SW1", GetType(System.Boolean)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("SW2", GetType(System.Boolean)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("UserID", GetType(System.String)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("Hybrid", GetType(System.String)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("OtherAtt", GetType(System.String)))
                    _drawingObjs.LayerDataTable.Columns.Add(New DataColumn("GKT_IDX", GetType(System.Int32)))
                    Dim TempLong As Double
                    Dim TempLat As Double
                    Dim ReProjectY As Double
                    Dim ReProjectX As Double
                    Dim PrevEasting As Double = Double.MaxValue
                    Dim PrevNorthing As Double = Double.MaxValue
                    Dim InitAlt As Double = Double.MaxValue
                    Dim TempAlt As Double
                    Dim TempSpeed As Single
                    Dim TempHeading As Single
                    Dim TempTime As Integer
                    Dim TempDate As Date
                    Dim TempGPSStatus As Integer
                    Dim TempHDOP As Single
                    Dim TempPDOP As Single
                    Dim TempVDOP As Single
                    Dim TempHErrl As Single
                    Dim TempVErrl As Single
                    Dim TempSW1 As Boolean
                    Dim TempSW2 As Boolean
                    Dim TempHybrid As String = ""
                    Dim TempAtt As String = ""
                    Dim TempWP As String = ""
                    CommonFunctions.ShowProgress("Loading Log File", MapPicture)
                    ' The same end rule as Version1.1 applies: records that start within the last
                    ' 100 bytes are not read.
                    While (BR.BaseStream.Position < (BR.BaseStream.Length - 100))
                        CommonFunctions.prgFrm.ProgressBar1.Value = Convert.ToInt32(BR.BaseStream.Position / BR.BaseStream.Length * 100)
                        TempLong = BR.ReadDouble
                        TempLat = BR.ReadDouble
                        ' Latitude and longitude are tested before the rest of the record is read.
                        ' When the test fails, only those 16 bytes are consumed, and the next pass
                        ' reads its longitude from the 16 bytes that follow.
                        If CommonFunctions.IsLatLon(TempLat, TempLong) = True Then
                            ReProjectX = TempLong
                            ReProjectY = TempLat
                            TempAlt = BR.ReadDouble
                            TempSpeed = BR.ReadSingle
                            TempHeading = BR.ReadSingle

                            ' The time uses the same seconds-after-2000-01-01 encoding as the
                            ' earlier binary versions.
                            TempTime = BR.ReadInt32
                            TempDate = (New Date(2000, 1, 1)).AddSeconds(TempTime)

                            TempGPSStatus = BR.ReadInt32
                            TempHDOP = BR.ReadSingle
                            TempPDOP = BR.ReadSingle
                            TempVDOP = BR.ReadSingle
                            ' The error estimates sit between VDOP and the switch flags. Reading
                            ' them in a different place would shift every later field of the
                            ' record.
                            TempHErrl = BR.ReadSingle
                            TempVErrl = BR.ReadSingle
                            TempSW1 = BR.ReadBoolean
                            TempSW2 = BR.ReadBoolean
                            TempHybrid = ""
                            TempAtt = ""
                            TempWP = ""
                            ' bookmark marks the end of the 62 fixed bytes, where the three
                            ' strings begin.
                            Dim bookmark As Long = BR.BaseStream.Position
                            Try
                                ' The recovery logic is the same as Version1.1: the first failure
                                ' sets SanityCheck, and every later record is marked "Defect" and
                                ' passed to ReSyncWithFile.
                                If SanityCheck = False Then
                                    TempHybrid = BR.ReadString()
                                    TempAtt = BR.ReadString()
                                    TempWP = BR.ReadString()
                                Else
                                    TempHybrid = "Defect"
                                    TempAtt = "Defect"
                                    TempWP = "Defect"
                                    BR.BaseStream.Position = bookmark
                                    ReSyncWithFile(TempLat, TempLong, BR)
                                End If
                            Catch ex As Exception
                                TempHybrid = ""
                                TempAtt = ""
                                TempWP = ""
                                BR.BaseStream.Position = bookmark
                                ReSyncWithFile(TempLat, TempLong, BR)
                                SanityCheck = True
                            End Try
                            ' Projection happens after the string step, and the values are tested
                            ' again with IsLatLon before anything is added.
                            CommonFunctions.ConvertGeotoUTM(ReProjectX, ReProjectY, CommonFunctions.mUTMZone)
                            If CommonFunctions.IsLatLon(TempLat, TempLong) = True Then
                                If LoadAsPoints = False Then
                                    If (PrevEasting <> Double.MaxValue And PrevNorthing <> Double.MaxValue) Then
                                        ' Same 100-unit jump rule as Version1.1.
                                        If CommonFunctions.DistancePythag(ReProjectX, ReProjectY, PrevEasting, PrevNorthing) < 100 Then
                                            Dim _Row As DataRow = _drawingObjs.LayerDataTable.NewRow
                                            _Row("Longitude") = TempLong
                                            _Row("Latitude") = TempLat
                                            _Row("Altitude") = TempAlt
                                            _Row("Speed") = TempSpeed
                                            _Row("Heading") = TempHeading
                                            _Row("DateTime") = TempDate
                                            _Row("GPSStatus") = TempGPSStatus
                                            _Row("HDOP") = TempHDOP
                                            _Row("PDOP") = TempPDOP
                                            _Row("VDOP") = TempVDOP
                                            ' Line mode stores the error estimates exactly as
                                            ' read. Point mode below rounds them.
                                            _Row("HErrEst") = TempHErrl
                                            _Row("VErrEst") = TempVErrl
                                            _Row("SW1") = TempSW1
                                            _Row("SW2") = TempSW2
                                            _Row("UserID") = TempWP
                                            _Row("Hybrid") = TempHybrid
                                            _Row("OtherAtt") = TempAtt
                                            _Row("GKT_IDX") = _drawingObjs.Count + 1
                                            _drawingObjs.LayerDataTable.Rows.Add(_Row)
                                            _poly = New GK_PolyLine
                                            Dim RPC(0) As Integer
                                            _poly.ObjType = Structures.DrawObjectType.PolyLine
                                            RPC(0) = 0
                                            _poly.LoadNumPointsPerPoly = RPC
                                            _poly.Vertices = New Structures.PointZ(1) {}
                                            _poly.Vertices(0).X = PrevEasting
                                            _poly.Vertices(0).Y = PrevNorthing
                                            _poly.Vertices(0).Z = InitAlt
                                            _poly.Vertices(1).X = ReProjectX
                                            _poly.Vertices(1).Y = ReProjectY
                                            _poly.Vertices(1).Z = TempAlt
                                            _poly.CalcDrawingObjectExtents()
                                            _poly.PenWidth = 1.0F
                                            _poly.LineColor = Color.Red
                                            _poly.FillColor = Color.Green
                                            _poly.Selected = False
                                            _drawingObjs.Add(_poly)
                                            _drawingObjs.PointFixedSize = 2
                                        End If
                                    End If
                                    PrevEasting = ReProjectX
                                    PrevNorthing = ReProjectY
                                    InitAlt = TempAlt
                                Else
                                    ' Point mode again ignores distance and leaves the previous
                                    ' fix unchanged.
                                    Dim _Row As DataRow = _drawingObjs.LayerDataTable.NewRow
                                    _Row("Longitude") = TempLong
                                    _Row("Latitude") = TempLat
                                    _Row("Altitude") = TempAlt
                                    _Row("Speed") = TempSpeed
                                    _Row("Heading") = TempHeading
                                    _Row("DateTime") = TempDate
                                    _Row("GPSStatus") = TempGPSStatus
                                    _Row("HDOP") = TempHDOP
                                    _Row("PDOP") = TempPDOP
                                    _Row("VDOP") = TempVDOP
                                    ' Rounded to three decimals, so an estimate of 1.23456 is
                                    ' stored as 1.235.
                                    _Row("HErrEst") = Math.Round(TempHErrl, 3)
                                    _Row("VErrEst") = Math.Round(TempVErrl, 3)
                                    _Row("SW1") = TempSW1
                                    _Row("SW2") = TempSW2
                                    _Row("UserID") = TempWP
                                    _Row("Hybrid") = TempHybrid
                                    _Row("OtherAtt") = TempAtt
                                    _Row("GKT_IDX") = _drawingObjs.Count + 1
                                    _drawingObjs.LayerDataTable.Rows.Add(_Row)
                                    Dim _point As New GK_PointZ
                                    _point.ObjType = Structures.DrawObjectType.PointZ
                                    _point.Vertices = New Structures.PointZ(0) {}
                                    _point.Vertices(0).X = ReProjectX
                                    _point.Vertices(0).Y = ReProjectY
                                    _point.Vertices(0).Z = TempAlt
                                    _point.CalcDrawingObjectExtents()
                                    _point.PenWidth = 1.0F
                                    _point.LineColor = Color.Red
                                    _point.FillColor = Color.Green
                                    _point.Selected = False
                                    _drawingObjs.Add(_point)
                                End If
                            End If
                        End If
                    End While
                    ' The closing steps match the other branches, except that the stored drawing
                    ' attributes are applied after the layer is added.
                    CommonFunctions.CloseProgress()
                    _drawingObjs.IsDirty = False
                    _drawingObjs.LayerName = FileName
                    DrawingCollection.Add(_drawingObjs)
                    ' These calls run only in this branch and only after the layer is in
                    ' DrawingCollection, and they receive FileName, which is also the layer's
                    ' name. With the default attributes neither runs, because DrawThematic is
                    ' False and LabelField is "Notta". Under text compare, "notta" also counts as
                    ' no label field.
                    If DA_Test.DrawThematic Then ChangeDrawingAppearance(FileName, DA_Test, True)
                    If DA_Test.LabelField <> "Notta" Then ChangeLabelAppearance(FileName, DA_Test)
                    ' Scaling and drawing come after the attribute changes, so the first paint
                    ' already uses them.
                    If IsMapScaled = False Then ScaleToExtents()
                    DrawMap()

            End Select
        End If

    End Sub

#End Region
#End Region

End Class
