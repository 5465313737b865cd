Namespace LorleVelObjects

Partial Public Class WinMobileYieldLogReader

    Dim EndOfFile As Boolean
    ''' <summary>
    ''' ReadYieldFile appends to both lists together and this class never clears them, so index i in
    ''' one matches index i in the other.
    ''' </summary>
    Public PosRecs As New List(Of PosRec)
    Public YieldValRecs As New List(Of YLDValRec)

    ''' <summary>
    ''' Reads the device log into PosRecs and YieldValRecs, builds a point layer with yield shifted
    ''' by DelayTime records, then moves every point by InLineOffset along its heading.
    ''' </summary>
    Public Function ReadYieldFile(ByVal FileName As String, ByVal AdjustDelay As Boolean, ByVal DelayTime As Integer, ByVal InLineOffset As Double, ByVal ProgParent As Control) As GK_DrawingLayer
        Dim ByteArray() As Byte = My.Computer.FileSystem.ReadAllBytes(FileName)
        Dim ms As New IO.MemoryStream(ByteArray)
        Dim br As New IO.BinaryReader(ms)
        Dim aYldValRec As YLDValRec
        Dim aPosRec As PosRec
        Dim FlipHeading As Boolean = True
        If InLineOffset < 0 Then FlipHeading = False
        Dim aTempPoint As Structures.PointZ
        Dim aPointLayer As GK_DrawingLayer

        ' Each record is a position block followed by a yield block (see PosRec and YLDValRec);
        ' reading stops once 72 or fewer bytes remain.
        While ms.Position < ms.Length - 72
            aPosRec = New PosRec
            aYldValRec = New YLDValRec
            With br
                ' A record start is accepted only if latitude lies strictly between -90 and 90 and
                ' is not 0, and longitude lies strictly between -180 and 180. Any other value is
                ' taken to mean the reader is out of step.
                aPosRec.GPSLat = .ReadDouble
                aPosRec.GPSLon = .ReadDouble
                'Check to make sure that this is the correct location for the start of the record
                If (aPosRec.GPSLat > -90 And aPosRec.GPSLat < 90 And Not aPosRec.GPSLat = 0) And (aPosRec.GPSLon > -180 And aPosRec.GPSLon < 180 And Not aPosRec.GPSLat = 0) Then
                    'this appears to be right
                Else
                    'if we get here need to see if we need to re-sync
                    'we may be off in the weeds so let's move ahead looking for a match 
                    ResyncWithFile(br)
                    ' After ResyncWithFile the position is read again, without the range check.
                    aPosRec.GPSLat = .ReadDouble
                    aPosRec.GPSLon = .ReadDouble
                End If
                aPosRec.Speed = .ReadSingle
                aPosRec.Heading = .ReadSingle
                aPosRec.Alt = .ReadDouble
                aPosRec.TimeofFix = .ReadInt64
                aPosRec.HDOP = .ReadSingle
                aPosRec.DiffStatus = .ReadBoolean
            End With
            PosRecs.Add(aPosRec)

            With br
                aYldValRec.ShaftRPM = .ReadSingle
                aYldValRec.RawWeight = .ReadInt32
                aYldValRec.Pass = .ReadInt32
                aYldValRec.LoadID = .ReadString
                aYldValRec.CurrentYield = .ReadSingle
                aYldValRec.LBSPerSec = .ReadSingle
                aYldValRec.Dist = .ReadSingle
                aYldValRec.Swath = .ReadInt32
                aYldValRec.CalFactor = .ReadSingle
            End With
            YieldValRecs.Add(aYldValRec)
        End While
        'Now that we have all the data build the point layer
        aPointLayer = GetPointLayer(FileName, DelayTime, False)

        If Not aPointLayer Is Nothing Then
            ' Only the first shape's type is checked before every shape is moved as a point.
            If aPointLayer(0).ObjType = Structures.DrawObjectType.Point Or aPointLayer(0).ObjType = Structures.DrawObjectType.PointZ Then
                Dim LayerRecCnt As Integer = aPointLayer.Count

                CommonFunctions.ShowProgress("Adjusting Points", ProgParent)

                For Each aShape As GK_DrawingObject In aPointLayer
                    Dim aLon As Double = aShape.Vertices(0).X
                    Dim aLat As Double = aShape.Vertices(0).Y
                    Dim aDataRow As DataRow = aPointLayer.LayerDataTable.Rows(aShape.Index)
                    Dim aHeading As Double
                    'Update the line records heading to match the new offset line
                    If FlipHeading Then
                        Dim TempHeading As Single = aDataRow.Item("Heading")
                        If TempHeading >= 180 Then
                            aHeading = TempHeading - 180
                        Else
                            aHeading = TempHeading + 180
                        End If
                    Else
                        aHeading = aDataRow.Item("Heading")
                    End If

                    ' Vertices hold UTM coordinates from GetPointLayer. Each point goes to lat/lon
                    ' for CalcOffsetPosLatLon and back to UTM, both in mUTMZone.
                    CommonFunctions.ConvertUTMtoGEO(aLon, aLat, CommonFunctions.mUTMZone)
                    CommonFunctions.CalcOffsetPosLatLon(aLon, aLat, InLineOffset, aHeading, aTempPoint.Y, aTempPoint.X)
                    CommonFunctions.ConvertGeotoUTM(aTempPoint.X, aTempPoint.Y, CommonFunctions.mUTMZone)
                    aShape.Vertices(0).X = aTempPoint.X
                    aShape.Vertices(0).Y = aTempPoint.Y

                    ' Progress is the shape index as a percent of the layer size, e.g. index 50 of
                    ' 200 gives 25.
                    Dim progVal As Integer = aShape.Index / LayerRecCnt * 100
                    CommonFunctions.UpdateProgress("Adjusting Points", progVal)
                Next
            End If
        End If
        Return aPointLayer
    End Function

    ''' <summary>
    ''' Builds one point per yield record, with yield as Z and one table row keyed by GKT_IDX.
    ''' </summary>
    Private Function GetPointLayer(ByVal LayerName As String, ByVal DelayTime As Integer, ByVal Calibrate As Boolean) As GK_DrawingLayer
        Dim aLayer As New GK_DrawingLayer
        Dim rowCount As Integer
        Dim KeysArray(0) As DataColumn
        Dim FILETIMEZERO As Date = Convert.ToDateTime("#1/1/1970 12:00:00 AM#")

        aLayer.LayerName = System.IO.Path.GetFileNameWithoutExtension(LayerName) & ".shp"
        aLayer.FillPolys = True
        aLayer.Visible = True
        aLayer.LayerSource = Structures.LayerSource.SHPFile
        aLayer.LayerDataTable = New DataTable(System.IO.Path.GetFileNameWithoutExtension(LayerName) & ".dbf")

        'add the latitude
        aLayer.LayerDataTable.Columns.Add(New DataColumn("Latitude", System.Type.GetType("System.Double")))
        'add the longitude
        aLayer.LayerDataTable.Columns.Add(New DataColumn("Longitude", System.Type.GetType("System.Double")))
        'add the speed
        aLayer.LayerDataTable.Columns.Add(New DataColumn("Speed", System.Type.GetType("System.Single")))
        'add the distance
        aLayer.LayerDataTable.Columns.Add(New DataColumn("Distance", System.Type.GetType("System.Single")))
        'add the heading
        aLayer.LayerDataTable.Columns.Add(New DataColumn("Heading", System.Type.GetType("System.Single")))
        'add the altitude
        aLayer.LayerDataTable.Columns.Add(New DataColumn("Altitude", System.Type.GetType("System.Single")))
        'add the time of fix
        aLayer.LayerDataTable.Columns.Add(New DataColumn("Time", System.Type.GetType("System.DateTime")))
        'add the hdop
        aLayer.LayerDataTable.Columns.Add(New DataColumn("HDOP", System.Type.GetType("System.Single")))
        'add the diffstatus
        aLayer.LayerDataTable.Columns.Add(New DataColumn("DiffStatus", System.Type.GetType("System.Boolean")))
        'add the shaftRPM
        aLayer.LayerDataTable.Columns.Add(New DataColumn("ShaftRpm", System.Type.GetType("System.Single")))
        'add the raw weight
        aLayer.LayerDataTable.Columns.Add(New DataColumn("RawWeight", System.Type.GetType("System.Single")))
        'add the pass
        aLayer.LayerDataTable.Columns.Add(New DataColumn("Pass", System.Type.GetType("System.Int32")))
        'add the MachineID
        aLayer.LayerDataTable.Columns.Add(New DataColumn("MachineID", System.Type.GetType("System.String")))
        'add the LoadID
        aLayer.LayerDataTable.Columns.Add(New DataColumn("LoadID", System.Type.GetType("System.String")))
        'add the yield
        aLayer.LayerDataTable.Columns.Add(New DataColumn("Yield", System.Type.GetType("System.Single")))
        'add the LbsPerSec
        aLayer.LayerDataTable.Columns.Add(New DataColumn("FlowLbsSec", System.Type.GetType("System.Single")))
        'add the swath
        aLayer.LayerDataTable.Columns.Add(New DataColumn("Swath", System.Type.GetType("System.Int32")))
        'add the calibration factor
        aLayer.LayerDataTable.Columns.Add(New DataColumn("CalFactor", System.Type.GetType("System.Single")))

        'Add an IDX number for reference back to related tables
        Dim aIDColumn As New System.Data.DataColumn
        aIDColumn = New DataColumn
        aIDColumn.ColumnName = "GKT_IDX"
        Dim aColumnDataType As Type
        aColumnDataType = System.Type.GetType("System.Int32")
        aIDColumn.DataType = aColumnDataType
        aLayer.LayerDataTable.Columns.Add(aIDColumn)
        'now set the ID column as key
        KeysArray(0) = aIDColumn
        aLayer.LayerDataTable.PrimaryKey = KeysArray

        rowCount = 0

        For i As Integer = 0 To YieldValRecs.Count - 1
            'Get the record for the shape we are currently working with
            Dim aPosditionIDX As Integer = i - DelayTime
            Dim aPosrec As PosRec = Nothing
            Dim aYLDRec As YLDValRec = Nothing
            ' Both bounds are strict, so position index 0 and the last index are never used, and
            ' yield records whose shifted index falls outside are left out. With DelayTime 0 the
            ' first and last records are dropped.
            If aPosditionIDX > 0 And aPosditionIDX < YieldValRecs.Count - 1 Then
                aYLDRec = YieldValRecs(i)
                aPosrec = PosRecs(aPosditionIDX)
            End If
            If aPosrec IsNot Nothing And aYLDRec IsNot Nothing Then
                'Write out a point object a this location with the yield ID data at this point
                Dim aPoint As New GK_Point
                With aPoint
                    .PointStyle = Structures.PointStyleEnum.Circle
                    .ObjType = Structures.DrawObjectType.Point
                    .FillColor = Color.Red
                    .LineColor = Color.Red
                    ReDim .Vertices(0)
                    'Add the Latitude and Longitude
                    .Vertices(0).X = aPosrec.GPSLon
                    .Vertices(0).Y = aPosrec.GPSLat
                    .Vertices(0).Z = aYLDRec.CurrentYield
                    ' Vertices are kept in UTM of mUTMZone; ReadYieldFile converts them back
                    ' before offsetting.
                    CommonFunctions.ConvertGeotoUTM(.Vertices(0).X, .Vertices(0).Y, CommonFunctions.mUTMZone)
                    aLayer.Add(aPoint)
                End With
                'Add the data to the table
                Dim aRow As DataRow
                aRow = aLayer.LayerDataTable.NewRow
                rowCount += 1
                aRow.Item("Latitude") = aPosrec.GPSLat
                aRow.Item("Longitude") = aPosrec.GPSLon
                aRow.Item("Speed") = aPosrec.Speed
                ' The Distance column holds speed in whole inches per second, not a logged
                ' distance.
                aRow.Item("Distance") = MPHtoInchesPerSec(aPosrec.Speed)
                aRow.Item("Heading") = aPosrec.Heading
                aRow.Item("Altitude") = aPosrec.Alt
                ' TimeofFix is seconds since 1970; CInt throws OverflowException past
                ' Integer.MaxValue.
                Dim CurrentTime = DateAdd(DateInterval.Second, CInt(aPosrec.TimeofFix), FILETIMEZERO)
                aRow.Item("Time") = CurrentTime
                aRow.Item("HDOP") = aPosrec.HDOP
                aRow.Item("DiffStatus") = aPosrec.HDOP
                aRow.Item("ShaftRpm") = aYLDRec.ShaftRPM
                aRow.Item("RawWeight") = aYLDRec.RawWeight
                aRow.Item("Pass") = aYLDRec.Pass
                aRow.Item("MachineID") = "NotSet"
                aRow.Item("LoadID") = aYLDRec.LoadID
                aRow.Item("Yield") = aYLDRec.CurrentYield
                aRow.Item("FlowLbsSec") = aYLDRec.LBSPerSec
                aRow.Item("Swath") = aYLDRec.Swath
                aRow.Item("CalFactor") = aYLDRec.CalFactor
                'And add an ID back to the binary yield data if we can
                aRow.Item("GKT_IDX") = i + 1
                aLayer.LayerDataTable.Rows.Add(aRow)
            End If
        Next
        Return aLayer

    End Function

    ''' <summary>
    ''' Reads the same layout as ReadYieldFile, with no delay shift or offset and without touching
    ''' PosRecs or YieldValRecs. RecordID counts from 1. Every record gets Mappable, MachineID,
    ''' Moisture, Flags and YEflag of 0 and a Duration of 1.
    ''' </summary>
    Public Function GetBinaryYieldSites(ByVal FileName As String) As List(Of YieldEditor.BinaryYieldSite)
        Dim ByteArray() As Byte = My.Computer.FileSystem.ReadAllBytes(FileName)
        Dim ms As New IO.MemoryStream(ByteArray)
        Dim br As New IO.BinaryReader(ms)
        Dim aPosRec As PosRec
        Dim aYldValRec As YLDValRec
        Dim rcnt As Integer = 1
        Dim YieldList As New List(Of YieldEditor.BinaryYieldSite)

        While ms.Position < ms.Length - 72
            aPosRec = New PosRec
            aYldValRec = New YLDValRec
            With br
                aPosRec.GPSLat = .ReadDouble
                aPosRec.GPSLon = .ReadDouble
                'Check to make sure that this is the correct location for the start of the record
                If (aPosRec.GPSLat > -90 And aPosRec.GPSLat < 90 And Not aPosRec.GPSLat = 0) And (aPosRec.GPSLon > -180 And aPosRec.GPSLon < 180 And Not aPosRec.GPSLat = 0) Then
                    'this appears to be right
                Else
                    'if we get here need to see if we need to re-sync
                    'we may be off in the weeds so let's move ahead looking for a match 
                    ResyncWithFile(br)
                    aPosRec.GPSLat = .ReadDouble
                    aPosRec.GPSLon = .ReadDouble
                End If
                aPosRec.Speed = .ReadSingle
                aPosRec.Heading = .ReadSingle
                aPosRec.Alt = .ReadDouble
                aPosRec.TimeofFix = .ReadInt64
                aPosRec.HDOP = .ReadSingle
                aPosRec.DiffStatus = .ReadBoolean
            End With

            With br
                aYldValRec.ShaftRPM = .ReadSingle
                aYldValRec.RawWeight = .ReadInt32
                aYldValRec.Pass = .ReadInt32
                aYldValRec.LoadID = .ReadString
                aYldValRec.CurrentYield = .ReadSingle
                aYldValRec.LBSPerSec = .ReadSingle
                aYldValRec.Dist = .ReadSingle
                aYldValRec.Swath = .ReadInt32
                aYldValRec.CalFactor = .ReadSingle
            End With
            Dim aByfRec As YieldEditor.BinaryYieldSite
            aByfRec.RecordID = rcnt
            aByfRec.Mappable = 0
            aByfRec.MachineID = 0
            aByfRec.Longitude = aPosRec.GPSLon
            aByfRec.Latitude = aPosRec.GPSLat
            aByfRec.Elevation = aPosRec.Alt
            aByfRec.Moisture = 0
            aByfRec.Swath = aYldValRec.Swath
            aByfRec.Distance = aYldValRec.Dist
            aByfRec.Flow = aYldValRec.LBSPerSec
            aByfRec.Duration = 1
            aByfRec.Flags = 0
            aByfRec.Pass = aYldValRec.Pass
            ' Convert.ToInt32 throws OverflowException when TimeofFix is outside the Integer
            ' range.
            aByfRec.Time1970 = Convert.ToInt32(aPosRec.TimeofFix)
            aByfRec.LoadVar = aYldValRec.LoadID
            aByfRec.YEflag = 0
            rcnt += 1
            YieldList.Add(aByfRec)
        End While
        Return YieldList
    End Function

    Private Sub MergeBYFSitesBackToFile(ByVal BYFList As List(Of YieldEditor.BinaryYieldSite))

    End Sub
    ''' <summary>
    ''' Inches per second = mph × 63,360 / 3,600, i.e. × 17.6. The result passes through an Integer
    ''' and is rounded to whole inches, e.g. 4 mph gives 70.4 and returns 70. Zero or negative speed
    ''' returns 0.
    ''' </summary>
    Private Function MPHtoInchesPerSec(ByVal SpeedMPH As Single) As Single
        'To calculate inches per second, 
        '5280 X 12 = 63,360, X the current speed in MPH, 
        'then divide by total seconds in an hour 3600, 
        '= current inches per sec.
        Dim InchesPerSec As Integer

        If SpeedMPH > 0 Then
            InchesPerSec = SpeedMPH * 5280 * 12 / 3600
        Else
            InchesPerSec = 0
        End If
        Return InchesPerSec
    End Function

    ''' <summary>
    ''' On disk the position block is 45 little-endian bytes: Double latitude, Double longitude,
    ''' Single speed, Single heading, Double altitude, Int64 time of fix in seconds since 1970,
    ''' Single HDOP, and a one-byte Boolean. Latitude, longitude and altitude are narrowed to Single
    ''' here.
    ''' </summary>
    Public Class PosRec
        Public GPSLat As Single
        Public GPSLon As Single
        Public Speed As Single
        Public Heading As Single
        Public Alt As Single
        Public TimeofFix As Long
        Public HDOP As Single
        Public DiffStatus As Boolean
    End Class

    ''' <summary>
    ''' On disk the yield block is Single shaft RPM, Int32 raw weight, Int32 pass, a length-prefixed
    ''' string load ID, Single yield, Single lbs/sec, Single distance, Int32 swath and Single
    ''' calibration factor: 32 bytes plus the string.
    ''' </summary>
    Public Class YLDValRec
        Public ShaftRPM As Single
        Public RawWeight As Single
        Public Pass As Integer
        Public LoadID As String
        Public CurrentYield As Single
        Public LBSPerSec As Single
        Public Dist As Single
        Public Swath As Integer
        Public CalFactor As Single
    End Class
End Class
End Namespace
