' Loads yield-monitor logs and ESRI shapefiles into drawing layers on this map control, and writes
' layers back out as shapefiles. Each layer made here is named after its file path. It goes into
' DrawingCollection, either directly or through AddDrawingLayer, LayerAdded is raised, and it ends
' with IsDirty cleared. Because layers are looked up again by that path, UpDateBYFFile, GetSHPType
' and SaveLayerAsSHP treat a layer name as a file name. Saving writes a temporary shapefile set
' and then moves it over the target. Option Compare Text makes every = and <> string comparison in
' this class case-insensitive, including file paths and the "Notta" marker.
Option Compare Text
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports System.Math
Imports RalbeFen.DrawingDelegates
Imports RalbeFen.Structures
Imports RalbeFen.CommonFunctions
Imports System.Type
Imports System.IO
Imports System.Collections.Generic
Imports DevComponents.DotNetBar
Imports RalbeFen.WinAPI

Partial Public Class MapDisplayControl
    Inherits System.Windows.Forms.UserControl

#Region "Form Controls and UI rubbish"
#End Region
#Region "Routine to Read Binary Yield Sites"
    ''' <summary>
    ''' Scans the stream for the next longitude/latitude pair of doubles that matches the given
    ''' position, and leaves the reader positioned at the start of that pair. The loop ends either
    ''' on a match or when ReadDouble runs past the end of the stream; that exception is swallowed,
    ''' so the stream is then left near its end.
    ''' </summary>
    Private Sub ReSyncWithFile(ByVal PrevLatitude As Double, ByVal PrevLongitude As Double, ByVal BR As System.IO.BinaryReader)

        Dim Latitude As Double, Longitude As Double
        Dim RecLocated As Boolean
        Dim PosDiff As Double
        ' Only absolute values are compared, so a pair whose signs differ from the previous
        ' position still counts as a match.
        Dim PrevLongitudeAbs As Double = Math.Abs(PrevLongitude)
        Dim PrevLatitudeAbs As Double = Math.Abs(PrevLatitude)

        Try
            While Not RecLocated

                Longitude = BR.ReadDouble()
                Latitude = BR.ReadDouble()
                ' PosDiff is the sum of the two coordinate differences, not a distance. For
                ' example, a longitude off by 0.000004 and a latitude off by 0.000003 give
                ' 0.000007, which is a match.
                PosDiff = Math.Abs(Math.Abs(Longitude) - PrevLongitudeAbs) + _
                    Math.Abs(Math.Abs(Latitude) - PrevLatitudeAbs)

                If PosDiff < 0.00001 Then
                    ' Both doubles have just been read, so moving back 16 bytes puts the next read
                    ' at the matched pair's longitude.
                    BR.BaseStream.Position = BR.BaseStream.Position - 16
                    RecLocated = True
                Else
                    ' Moving back 15 of the 16 bytes read gives a net advance of one byte, so the
                    ' next attempt starts one byte further on. For example, an attempt from
                    ' position 100 reads to 116, then the position drops to 101.
                    BR.BaseStream.Position = BR.BaseStream.Position - 15
                    RecLocated = False
                End If
            End While


        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Picks a reader by file extension: .BYF goes through YieldEditor and DisplayBYFSites, and
    ''' .GKT_BYF goes through GKT_BinaryYieldFile and DisplayGKTBYFSites. A missing file or any
    ''' other extension does nothing, with no message.
    ''' </summary>
    Public Sub LoadBinaryYieldSitesFile(ByVal Filename As String)

        Dim myYRFile As System.IO.FileInfo
        Dim LayerAttributes As DrawingAttributes

        LayerAttributes = New DrawingAttributes

        'Create a FileInfo object with the current file defined.
        myYRFile = New System.IO.FileInfo(Filename)

        If myYRFile.Exists Then

            ' FileInfo.Extension holds only the text from the last dot on, so "field.gkt_byf"
            ' yields ".gkt_byf", which matches the second branch after ToUpper.
            If myYRFile.Extension.ToUpper = ".BYF" Then
                'I have a YRFile read into the arrays, now display each swatch as a polyline.

                Dim BYFEditor As New YieldEditor
                Dim MyYRArray As List(Of YieldEditor.BinaryYieldSite)

                ' The whole file is read into a list first, and the list is then handed on for
                ' display.
                MyYRArray = BYFEditor.ReadYieldSitesYEFormat(Filename)

                DisplayBYFSites(Filename, MyYRArray, 2000, 0, 20, 5, 40, "")


                ' Only the first layer loaded onto an unscaled map sets the view. After that, new
                ' layers keep the current extents. The .GKT_BYF branch neither scales nor redraws
                ' here.
                If Not IsMapScaled Then
                    ScaleToExtents()
                    DrawMap()
                End If

            ElseIf myYRFile.Extension.ToUpper = ".GKT_BYF" Then

                Dim GKBYFIn As LorleVelObjects.GKT_BinaryYieldFile = New LorleVelObjects.GKT_BinaryYieldFile

                GKBYFIn.ReadFromFile(Filename)


                DisplayGKTBYFSites(Filename, GKBYFIn)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Writes the YEFlag values edited in a layer's table back into the binary yield file whose
    ''' path is the layer name. The file is re-read, patched in memory and rewritten as a whole.
    ''' </summary>
    Private Sub UpDateBYFFile(ByVal LayerName As String)

        Dim ActiveLayer As GK_DrawingLayer = GetAccessToDrawing(LayerName)
        Dim OleDbTbl As DataTable = ActiveLayer.LayerDataTable

        Dim MyYRArray As List(Of YieldEditor.BinaryYieldSite)
        Dim drow As DataRow
        Dim MySite As YieldEditor.BinaryYieldSite
        Dim RecID As Integer, YEFlag As Int32


        Dim BYFEditor As New YieldEditor

        MyYRArray = BYFEditor.ReadYieldSitesYEFormat(LayerName)

        ' Only rows with a positive flag are copied. A site whose row flag is 0 keeps whatever
        ' flag the file already holds.
        For Each drow In OleDbTbl.Select("YEFlag>0")
            RecID = CType(drow.Item("RecordID"), Int32)
            YEFlag = CType(drow.Item("YEFlag"), Int32)

            ' RecordID is numbered from 1, so RecordID 5 maps to list index 4. An ID above the
            ' list's count makes the List indexer throw ArgumentOutOfRangeException.
            MySite = MyYRArray(RecID - 1)
            ' The site is copied out, changed and stored back, which also works if BinaryYieldSite
            ' is a value type.
            MySite.YEflag = YEFlag
            MyYRArray(RecID - 1) = MySite

        Next

        BYFEditor.WriteYieldSitesYEFormat(LayerName, MyYRArray)

    End Sub

    ''' <summary>
    ''' Builds a point layer from a GKT binary yield file. It defines the table's columns, registers
    ''' the layer, then adds one point per record and, for each accepted point, one table row whose
    ''' values follow the column order exactly.
    ''' </summary>
    Private Sub DisplayGKTBYFSites(ByVal GKBYFName As String, ByVal GKBYFIn As LorleVelObjects.GKT_BinaryYieldFile)

        Dim NewDataLayer As GK_DrawingLayer
        Dim NewDataTable As DataTable
        Dim NewTestColumn As DataColumn
        Dim PrimaryKeyIndexArray(0) As DataColumn

        ''Generate the new drawing layer
        NewDataLayer = New GK_DrawingLayer
        ' The table takes the file path as its name, the same as the layer name.
        NewDataTable = New DataTable(GKBYFName)

        NewDataLayer.LayerName = GKBYFName
        NewDataLayer.LayerDataTable = NewDataTable
        NewDataLayer.LayerSource = Structures.LayerSource.YieldFile

        ''User Named Columns
        NewDataLayer.LayerDataTable.Columns.Add(New System.Data.DataColumn("Longitude",
                                               System.Type.GetType("System.Double")))
        NewDataLayer.LayerDataTable.Columns.Add(New System.Data.DataColumn("Latitude",
                                               System.Type.GetType("System.Double")))
        'The next six columns are the ones a user will typically have to populate
        NewDataLayer.LayerDataTable.Columns.Add(New System.Data.DataColumn("Elevation",
                                                System.Type.GetType("System.Double")))
        NewDataLayer.LayerDataTable.Columns.Add(New System.Data.DataColumn("Swath",
                                                System.Type.GetType("System.Double")))
        NewDataLayer.LayerDataTable.Columns.Add(New System.Data.DataColumn("Distance",
                                                System.Type.GetType("System.Double")))
        NewDataLayer.LayerDataTable.Columns.Add(New System.Data.DataColumn("FlowLbsSec",
                                                System.Type.GetType("System.Double")))


        NewDataLayer.LayerDataTable.Columns.Add(New System.Data.DataColumn("Duration",
                                                System.Type.GetType("System.Double")))
        NewDataLayer.LayerDataTable.Columns.Add(New System.Data.DataColumn("Moisture",
                                                System.Type.GetType("System.Double")))
        NewDataLayer.LayerDataTable.Columns.Add(New System.Data.DataColumn("WetYield",
                                                System.Type.GetType("System.Double")))
        NewDataLayer.LayerDataTable.Columns.Add(New System.Data.DataColumn("DryYield",
                                                System.Type.GetType("System.Double")))
        NewDataLayer.LayerDataTable.Columns.Add(New System.Data.DataColumn("Area_SqFt",
                                                System.Type.GetType("System.Double")))


        'RalbeFen mandatory columnns
        NewDataLayer.LayerDataTable.Columns.Add(New System.Data.DataColumn("RecordID",
                                                System.Type.GetType("System.Int32")))

        NewDataLayer.LayerDataTable.Columns.Add(New System.Data.DataColumn("Mappable",
                                        System.Type.GetType("System.Byte")))

        NewDataLayer.LayerDataTable.Columns.Add(New System.Data.DataColumn("MachineID",
         System.Type.GetType("System.Int32")))

        NewDataLayer.LayerDataTable.Columns.Add(New System.Data.DataColumn("Pass",
        System.Type.GetType("System.Int32")))

        NewDataLayer.LayerDataTable.Columns.Add(New System.Data.DataColumn("Flags",
        System.Type.GetType("System.Int32")))

        NewDataLayer.LayerDataTable.Columns.Add(New System.Data.DataColumn("Time1970",
        System.Type.GetType("System.Int32")))

        NewDataLayer.LayerDataTable.Columns.Add(New System.Data.DataColumn("LoadID",
        System.Type.GetType("System.String")))

        NewDataLayer.LayerDataTable.Columns.Add(New System.Data.DataColumn("YEFlag",
                                                System.Type.GetType("System.Int16")))

        'Declare Database Columns and add to Layer database
        'Columns added manually

        NewTestColumn = New System.Data.DataColumn
        NewTestColumn = New System.Data.DataColumn()
        ' GKT_IDX is added last and made the primary key. It holds the index of the row's point
        ' within the layer, which ties each row to its drawing object. A duplicate value would
        ' make Rows.Add throw ConstraintException.
        NewTestColumn.ColumnName = "GKT_IDX"
        NewTestColumn.DataType = System.Type.GetType("System.Int32")
        NewDataLayer.LayerDataTable.Columns.Add(NewTestColumn)
        PrimaryKeyIndexArray(0) = NewTestColumn
        NewDataLayer.LayerDataTable.PrimaryKey = PrimaryKeyIndexArray


        ' The layer goes on the map first (raising LayerAdded), so each record's point is added to it
        ' by name. Records are numbered from 1 and sent as mappable, as OpenInYieldEditor does.
        AddDrawingLayer(NewDataLayer)
        Dim RecNo As Integer
        For Each BYTrack As LorleVelObjects.GKT_BinaryYieldFile.GKT_BinaryYieldSite In GKBYFIn.YldRecs
            ' RecNo advances for every record, even one whose point is rejected. A rejected third
            ' record therefore leaves RecordIDs 1, 2, 4, and each RecordID still gives the
            ' record's position in the file.
            RecNo += 1
            ' A negative return from AddPoint means the point was not added, so no row is written
            ' for that record.
            If AddPoint(GKBYFName, BYTrack.Longitude, BYTrack.Latitude, Color.Black, Color.Red, 1) >= 0 Then
                ' Values map by position: Altitude goes to Elevation, LbsPerSec to FlowLbsSec,
                ' Yield to WetYield, DryYield and Area_SqFt get Nothing, Mappable is 1, MachineID
                ' is 0, and DeletedCode goes to YEFlag. Count - 1 is the index of the point just
                ' added. CInt rounds TimeOfFixAL and throws OverflowException when the value is
                ' outside the Int32 range.
                NewDataTable.Rows.Add(BYTrack.Longitude, BYTrack.Latitude, BYTrack.Altitude, BYTrack.Swath, BYTrack.Distance, BYTrack.LbsPerSec,
                                      BYTrack.Duration, BYTrack.Moisture, BYTrack.Yield, Nothing, Nothing, RecNo, 1, 0, BYTrack.Pass,
                                      BYTrack.Flags, CInt(BYTrack.TimeOfFixAL), BYTrack.LoadID, BYTrack.DeletedCode, NewDataLayer.Count - 1)
            End If
        Next
        ' Cleared last, after every point and row is in place, so the freshly loaded layer starts
        ' out unmodified.
        NewDataLayer.IsDirty = False

    End Sub

    ''' <summary>
    ''' Loads a Windows Mobile yield log through WinMobileYieldLogReader. It then names and
    ''' registers the layer, scales the map if needed, and applies the saved drawing attributes with
    ''' Yield as the fallback theme column.
    ''' </summary>
    Public Sub LoadWinMobileYieldLog(ByVal FileName As String)


        Dim NewDrawingLayer As GK_DrawingLayer
        Dim WinMobReader As LorleVelObjects.WinMobileYieldLogReader

        Dim myFI As System.IO.FileInfo
        Dim LayerAttributes As DrawingAttributes


        LayerAttributes = New DrawingAttributes

        'Create a FileInfo object with the current file defined.
        myFI = New System.IO.FileInfo(FileName)

        If myFI.Exists Then
            WinMobReader = New LorleVelObjects.WinMobileYieldLogReader
            NewDrawingLayer = WinMobReader.ReadYieldFile(FileName, True, CommonFunctions.mLorleVelDelay, mYieldInlineOffset, Me.MapPicture)

            NewDrawingLayer.LayerName = FileName

            ' The table is named after the log path with a .dbf extension, while the layer itself
            ' keeps the log path.
            NewDrawingLayer.LayerDataTable.TableName = Path.ChangeExtension(FileName, ".dbf")
            DrawingCollection.Add(NewDrawingLayer)
            RaiseEvent LayerAdded(FileName)

            If Not Me.IsMapScaled Then
                ScaleToExtents()
            End If

            ' "Notta" is the value this class uses for "no column": LoadSHP's defaults set it, and
            ' LoadSHP skips labels when LabelField holds it. When no theme column was saved, the
            ' layer is themed by Yield.
            LayerAttributes.GetFromFile(FileName)
            If LayerAttributes.ThematicColumn = "Notta" Then LayerAttributes.ThematicColumn = "Yield"
            Me.ChangeDrawingAppearance(FileName, LayerAttributes, True)
            ' Cleared only after the appearance change, so applying attributes does not leave the
            ' new layer flagged as edited.
            NewDrawingLayer.IsDirty = False

        End If

        ' CloseProgress runs whether or not the file existed.
        CommonFunctions.CloseProgress()
    End Sub


#End Region
#Region "Routines for Loading MidTech RCD Files"

    ''' <summary>
    ''' Reads a MidTech RCD file into a layer using the current UTM zone, registers it and always
    ''' redraws the map. Unlike LoadWinMobileYieldLog, no existence check is made here first.
    ''' </summary>
    Public Sub Load_MidTech_RCDFile(ByVal FileName As String)


        Dim NewDrawingLayer As GK_DrawingLayer
        Dim RCDReader As MidTechReader

        RCDReader = New MidTechReader
        NewDrawingLayer = RCDReader.ReadRCDFileToLayer(FileName, CommonFunctions.mUTMZone)


        NewDrawingLayer.LayerName = FileName

        DrawingCollection.Add(NewDrawingLayer)
        RaiseEvent LayerAdded(FileName)
        NewDrawingLayer.IsDirty = False
        If Not IsMapScaled Then
            ScaleToExtents()
        End If
        DrawMap()

    End Sub

#End Region

#Region "Satloc JOBFILE  Loading"
    Public Sub Load_SATLOC_JOBFILE(ByVal FileName As String)

    End Sub
    Public Sub SaveAs_SATLOC_JOBFILE(ByVal Layer As String, ByVal OutputFleName As String)


    End Sub


#End Region
#Region "Routines for the loading, displaying, and navigation of SHP files"
    ''' <summary>
    ''' Loads a shapefile into a new layer and returns its Index, or 0 when the reader returns no
    ''' layer. Drawing settings come from the .GKT_VAF file beside the shapefile. When that file is
    ''' absent, defaults are built and written there, so the next load finds them.
    ''' </summary>
    Public Function LoadSHP(ByVal Filename As String) As Integer

        Dim SHPReader As New SHPFileOps
        Dim NewLayer As GK_DrawingLayer
        Dim LayerLineColor As RGBQuad, LayerFillColor As RGBQuad, LayerLabelColor As RGBQuad
        Dim LayerAttributes As New DrawingAttributes


        Dim ColDrawAttrFile As String

        ColDrawAttrFile = Path.ChangeExtension(Filename, ".GKT_VAF")
        Dim myFI As New System.IO.FileInfo(ColDrawAttrFile)
        Dim LoadProgress As New frmProgress


        If myFI.Exists Then
            LayerAttributes.GetFromFile(Filename)

        Else
            ' Defaults are a black line, a red fill colour with polygon fill off, no theme, and no
            ' labels ("Notta"), with 50-point black Arial set for when labels are turned on. Point
            ' size and style come from the CommonFunctions defaults.
            With LayerAttributes
                LayerLineColor.Blue = 0
                LayerLineColor.Red = 0
                LayerLineColor.Green = 0
                .DrawingLineColor = LayerLineColor

                LayerFillColor.Blue = 0
                LayerFillColor.Green = 0
                LayerFillColor.Red = 255
                .DrawingFillColor = LayerFillColor

                .PointStyle = CommonFunctions.DefPointStyle
                .DrawingLineWidth = 1
                .FillPolygon = False


                .DrawThematic = False
                .ThematicColumn = "Notta"

                .DrawLabels = False
                .LabelFont = "Arial"
                LayerLabelColor.Red = 0
                LayerLabelColor.Green = 0
                LayerLabelColor.Blue = 0
                .LabelColor = LayerLabelColor

                .LabelSize = 50
                .LabelField = "Notta"


                .DrawWithWorldSize = CommonFunctions.DefPointSizeMode
                .DrawThematic = False
                .PointWorldSize = CommonFunctions.DefWorldPointSize
                .PointStyle = CommonFunctions.DefPointStyle
                .PointFixedSize = CommonFunctions.DefPixelPointSize
            End With
            ' Written before loading, so the sidecar file exists even if the reader then fails.
            LayerAttributes.WriteToFile(Filename)

        End If

        ' The attributes, the UTM zone and the progress form all go to the reader. The form is
        ' closed here on both outcomes.
        NewLayer =
         SHPReader.LoadSHP(Filename, LayerAttributes, CommonFunctions.mUTMZone, LoadProgress)
        If Not NewLayer Is Nothing Then
            NewLayer.IsDirty = False
            NewLayer.LayerName = Filename
            DrawingCollection.Add(NewLayer)

            RaiseEvent LayerAdded(Filename)

            ' Theme and labels are applied only after LayerAdded has been raised, and only when
            ' the attributes ask for them.
            If LayerAttributes.DrawThematic Then
                ChangeDrawingAppearance(Filename, LayerAttributes, True)
            End If

            If LayerAttributes.LabelField <> "Notta" Then
                ChangeLabelAppearance(Filename, LayerAttributes)
            End If

            LoadProgress.Close()

            LoadSHP = NewLayer.Index
        Else
            LoadProgress.Close()
            LoadSHP = 0
        End If
    End Function
    ''' <summary>
    ''' Opens DialogCreateNewSHP modally, passing this control to it.
    ''' </summary>
    Public Sub UI_CreateNewSHPFile()
        Dim SelectColumns As DialogCreateNewSHP

        SelectColumns = New DialogCreateNewSHP(Me)
        SelectColumns.ShowDialog()

    End Sub
    ''' <summary>
    ''' Reports the geometry type of a shapefile, read from its main header. A path with no file on
    ''' disk is looked up among the loaded layers, and the type of that layer's first object is
    ''' returned instead.
    ''' </summary>
    Public Function GetSHPType(ByVal SHPFile As String) As Structures.DrawObjectType
        Dim SHPPath As String
        Dim SHPReader As SHPFileOps
        Dim SHPStream As FileStream
        Dim SHPBinReader As BinaryReader
        Dim SHPMainHead As SHPFileOps.SHPMainHeader
        Dim ReturnType As DrawObjectType

        SHPPath = Path.GetDirectoryName(SHPFile)
        Dim myFI As System.IO.FileInfo

        myFI = New System.IO.FileInfo(SHPFile)
        If myFI.Extension.ToUpper = ".GKT.LOG" Then
            Return DrawObjectType.Line
        End If

        ' Any extension other than .SHP, in any letter case, returns NotSet without touching the
        ' disk.
        If myFI.Extension.ToUpper <> ".SHP" Then
            Return DrawObjectType.NotSet
        End If

        If myFI.Exists Then

            SHPReader = New SHPFileOps

            Try
                ' The file is opened for reading only, so a read-only file or one another reader
                ' holds open is read too. A locked file ends up in the fallback below.
                SHPStream = New System.IO.FileStream(SHPFile, FileMode.Open, FileAccess.Read)
                SHPBinReader = New BinaryReader(SHPStream)
            Catch ex As Exception

                ' When the file exists but cannot be opened, a name starting with "QuickMark" is
                ' still taken to be a point file. Any other name gives NotSet.
                If Path.GetFileNameWithoutExtension(SHPFile).StartsWith("QuickMark") Then
                    Return DrawObjectType.Point
                Else
                    Return DrawObjectType.NotSet
                End If

            End Try

            SHPMainHead = SHPReader.ReadSHPMainHeader(SHPBinReader)
            ' These are the shapefile standard's type codes: 1 Point, 3 PolyLine, 5 Polygon, 11
            ' PointZ, 13 PolyLineZ and 15 PolygonZ. Any code not assigned here, including 2, 4, 12
            ' and 14, leaves ReturnType at the enum's zero value.
            Select Case SHPMainHead.ShapeType
                Case 1
                    ReturnType = Structures.DrawObjectType.Point
                Case 11
                    ReturnType = Structures.DrawObjectType.PointZ
                Case 3
                    ReturnType = Structures.DrawObjectType.PolyLine
                Case 13
                    ReturnType = Structures.DrawObjectType.PolyLineZ
                Case 5
                    ReturnType = Structures.DrawObjectType.Polygon
                Case 15
                    ReturnType = Structures.DrawObjectType.PolygonZ
                Case 2

                Case 4

                Case 12

                Case 14

            End Select
            ' The reader and stream are closed once the header is read, so the file is not kept
            ' open while the layer is in use.
            SHPBinReader.Close()
            SHPStream.Close()
            SHPBinReader = Nothing
            SHPStream = Nothing

            SHPReader = Nothing


        Else
            ' Check for Open/Active Drawing extablishing SHP association
            If GetAccessToDrawing(SHPFile) Is Nothing Then
                Return DrawObjectType.NotSet
            End If

            Dim ActiveLayer As GK_DrawingLayer = GetAccessToDrawing(SHPFile)

            ' An empty loaded layer falls through and returns ReturnType's zero value.
            If ActiveLayer.Count > 0 Then
                Return ActiveLayer(0).ObjType
            End If


        End If


        Return ReturnType
    End Function

    ''' <summary>
    ''' Saves a layer as a shapefile set. It returns 0 on success, or 1 when the layer is missing or
    ''' has no objects. The display settings are taken from the layer and its first object and
    ''' written to the .GKT_VAF sidecar beside the saved file.
    ''' </summary>
    Public Function SaveLayerAsSHP(ByVal LayerName As String, ByVal SHPFileName As String, _
                                   ByVal SaveProjected As Boolean,
                                   Optional ByVal InhibitLayerAddedEvent As Boolean = False) As Integer
        Dim mySHPReader As New SHPFileOps
        Dim TestLayer As GK_DrawingLayer
        Dim TempFile As String
        Dim PrimeObject As GK_DrawingObject
        Dim SHPFileArray(0 To 0) As String
        Dim SHPDataType(0 To 0) As dbaseDataTypes
        Dim SHPColumnWidth(0 To 0) As Integer
        Dim SHPColumnPrecision(0 To 0) As Integer
        Dim CopyDBF As New dBaseIV
        Dim ObjectShapeType As Int32
        Dim GKSHPFileInfo As FileInfo
        Dim WorkingPath As String
        Dim sTempDirectory As String
        Dim LayerAttributes As DrawingAttributes

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        GKSHPFileInfo = New FileInfo(SHPFileName)
        WorkingPath = GKSHPFileInfo.DirectoryName

        sTempDirectory = Microsoft.VisualBasic.FileIO.SpecialDirectories.Temp

        If Not sTempDirectory.EndsWith("\") Then sTempDirectory = sTempDirectory & "\"
        ' Each save builds Temp.shp in the user's temp folder. The finished set is moved to the
        ' target only after every shape and the table are written.
        TempFile = sTempDirectory & "Temp.shp"
        TestLayer = DrawingCollection(LayerName)
        TestLayer.LayerName = SHPFileName
        PrimeObject = Nothing

        If Not TestLayer Is Nothing Then

            If TestLayer.Count > 0 Then
                PrimeObject = TestLayer(0)
            End If

            LayerAttributes = New DrawingAttributes

            ' Fill in the GK_VectorAttributes Structure

            If Not PrimeObject Is Nothing Then

                ' A layer has only one attribute set, so the first object's colours, pen width and
                ' label settings stand for the whole layer.
                With LayerAttributes
                    .DrawingFillColor = ColorToRGBQuad(PrimeObject.FillColor)
                    .DrawingLineColor = ColorToRGBQuad(PrimeObject.LineColor)
                    .DrawingLineWidth = PrimeObject.PenWidth
                    .DrawLabels = PrimeObject.Label.Visible
                    .DrawWithWorldSize = TestLayer.DrawWithWorldSize
                    .DrawThematic = TestLayer.DrawWithTheme
                    .FillPolygon = TestLayer.FillPolys
                    .LabelColor = ColorToRGBQuad(PrimeObject.Label.FontColor)
                    .LabelField = TestLayer.LabelColumn
                    .LabelFont = PrimeObject.Label.Font
                    .LabelSize = PrimeObject.Label.Height


                    .PointFixedSize = TestLayer.PointFixedSize
                    .PointWorldSize = TestLayer.PointWorldSize
                    Dim PP As RalbeFen.GK_Point
                    Dim PPZ As RalbeFen.GK_PointZ

                    ' Point style exists only on point objects, so any other geometry stores 0.
                    If PrimeObject.ObjType = Structures.DrawObjectType.Point Then
                        PP = CType(PrimeObject, GK_Point)
                        .PointStyle = CType(PP.PointStyle, Integer)
                    ElseIf PrimeObject.ObjType = Structures.DrawObjectType.PointZ Then
                        PPZ = CType(PrimeObject, GK_PointZ)
                        .PointStyle = CType(PPZ.PointStyle, Integer)
                    Else
                        .PointStyle = 0
                    End If

                    .ThematicColumn = TestLayer.ThematicColumn


                    ' Need to iterate thorugh the thematic ranges
                    ' and construct an array of custom descriptor items
                    If Not TestLayer.ThemeRanges Is Nothing Then
                        Dim ThemeItems() As RalbeFen.Structures.ColorByValItemWin
                        Dim ThemeEntry As RalbeFen.Structures.ColorByValItemWin
                        Dim NewRangeValueStart As ThemeRange

                        ReDim ThemeItems(0 To TestLayer.ThemeRanges.Ranges.Count)
                        ' Each theme range's colour and min/max values are copied to the same
                        ' index in the attributes' ThemeRanges.
                        For RangeIndex As Integer = 0 To TestLayer.ThemeRanges.Ranges.Count - 1
                            NewRangeValueStart = TestLayer.ThemeRanges.Ranges(RangeIndex)
                            ThemeEntry.eColor = NewRangeValueStart.ThemeColor
                            ThemeEntry.MinVal = NewRangeValueStart.RangeStats.MinimumValue
                            ThemeEntry.MaxVal = NewRangeValueStart.RangeStats.MaximumValue

                            .ThemeRanges(RangeIndex) = ThemeEntry
                        Next
                    End If

                End With

            Else  'there aare no vectors in the Drawing Layer
                'Create Default DrawingAttributes
                With LayerAttributes
                    .DrawingLineColor = ColorToRGBQuad(System.Drawing.Color.Black)
                    .DrawingFillColor = ColorToRGBQuad(System.Drawing.Color.Yellow)
                    .DrawingLineWidth = 2
                    .PointWorldSize = 10
                    .FillPolygon = True
                    .DrawWithWorldSize = TestLayer.DrawWithWorldSize
                    .DrawThematic = TestLayer.DrawWithTheme
                    .DrawLabels = False
                    .PointStyle = 1  'ESRI enum
                End With

            End If

            'Clean up existing SHM files
            GKSHPFileInfo = New FileInfo(TempFile)
            ' A Temp.shp set left by an earlier save is removed before a new one is created at
            ' that name.
            If GKSHPFileInfo.Exists Then
                SendSHPFileSetToRecycleBin(TempFile, True)
            End If

            If TestLayer.Count <= 0 Then
                Return 1  'cannot save Empty as a shape file
            End If
            Dim ActualObject As GK_DrawingObject
            ActualObject = TestLayer(0)
            ' The file's single shape type is taken from the first object. Line, PolyLine and
            ' PolyLineZ are all written as type 3, and Polygon and PolyPolygon as type 5.
            If ActualObject.ObjType = Structures.DrawObjectType.Point Then
                ObjectShapeType = 1
            End If
            If ActualObject.ObjType = Structures.DrawObjectType.PointZ Then
                ObjectShapeType = 11
            End If

            If ActualObject.ObjType = Structures.DrawObjectType.Line Or _
             ActualObject.ObjType = Structures.DrawObjectType.PolyLine Or _
             ActualObject.ObjType = Structures.DrawObjectType.PolyLineZ Then
                ObjectShapeType = 3
            End If

            If ActualObject.ObjType = Structures.DrawObjectType.Polygon Or _
             ActualObject.ObjType = Structures.DrawObjectType.PolyPolygon Then
                ObjectShapeType = 5
            End If

            ' The shapefile is created and opened with the projection flag and UTM zone, and the
            ' layer's table is saved as the matching .dbf before any geometry is written.
            mySHPReader.CreateSHPFile(TempFile, ObjectShapeType, SaveProjected, CommonFunctions.mUTMZone)
            mySHPReader.OpenSHPFile(TempFile, CommonFunctions.mUTMZone, SaveProjected)
            CopyDBF.SaveDataTableToDBaseIV(Path.ChangeExtension(TempFile, ".dbf"), TestLayer.LayerDataTable, True)

            Dim I As Integer
            Dim nItems As Integer

            nItems = TestLayer.Count
            ShowProgress("Saving SHP File", Me.MapPicture)

            ' Each object is written according to its own type. A type with no branch below is not
            ' written.
            For Each IndexObject As GK_DrawingObject In TestLayer
                If IndexObject.ObjType = Structures.DrawObjectType.Point Then
                    mySHPReader.WritePoint(IndexObject)
                End If
                If IndexObject.ObjType = Structures.DrawObjectType.PointZ Then
                    mySHPReader.WritePointZ(IndexObject)
                End If

                If IndexObject.ObjType = Structures.DrawObjectType.Line Then
                    mySHPReader.WritePolyLine(IndexObject)
                End If
                If IndexObject.ObjType = Structures.DrawObjectType.PolyLine Then
                    mySHPReader.WritePolyLine(IndexObject)
                End If
                If IndexObject.ObjType = Structures.DrawObjectType.PolyLineZ Then
                    mySHPReader.WritePolyLine(IndexObject)
                End If
                If IndexObject.ObjType = Structures.DrawObjectType.Polygon Then
                    mySHPReader.WritePolygon(IndexObject)
                End If
                If IndexObject.ObjType = Structures.DrawObjectType.PolyPolygon Then
                    mySHPReader.WritePolyPolygon(IndexObject)
                End If

                I = I + 1
                ' The progress bar updates every 50 objects. For example, 100 written out of 400
                ' shows 25.
                If I Mod 50 = 0 Then
                    prgFrm.ProgressBar1.Value = CType(I / nItems * 100, Integer)
                    System.Windows.Forms.Application.DoEvents()

                End If


            Next

            ' The shapefile set must be closed before it can be moved into place.
            mySHPReader.CloseSHPFiles()

            ' Overwriting the layer's own file and saving to a new path follow the same steps:
            ' recycle the old set, move the temp set into place, then write the sidecar. This
            ' comparison ignores letter case.
            If SHPFileName = LayerName Then

                SendSHPFileSetToRecycleBin(LayerName, False)    ' clean up previous version of the file
                MoveSHPFileSet(TempFile, LayerName)             ' put the new version in its place
                LayerAttributes.WriteToFile(LayerName)

                If Not InhibitLayerAddedEvent Then
                    RaiseEvent LayerAdded(SHPFileName)
                End If
            Else
                SendSHPFileSetToRecycleBin(SHPFileName, False)    ' clean up previous version of the file
                MoveSHPFileSet(TempFile, SHPFileName)             ' put the new version in its place
                LayerAttributes.WriteToFile(SHPFileName)
                TestLayer.LayerName = SHPFileName
                If Not InhibitLayerAddedEvent Then
                    RaiseEvent LayerAdded(SHPFileName)
                End If
            End If

            TestLayer.IsDirty = False

            CloseProgress()

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Return 0  'All done correctly
        Else
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Return 1
        End If

    End Function

    ''' <summary>
    ''' Opens the table editor for a loaded layer as a topmost form owned by this control's form,
    ''' with the map's current selection copied into the grid. frmDBDisp is set even when the layer
    ''' is not found and the form is never shown.
    ''' </summary>
    Public Sub UI_ShowLinkedTable(ByVal LoadedLayer As String)

        Dim DisplayDBTbl As frmDBEdit
        DisplayDBTbl = New frmDBEdit                          'Begin routines to display the component table
        MyParent = Me.FindForm()
        MyParent.AddOwnedForm(DisplayDBTbl)


        If Not DrawingCollection.Item(LoadedLayer) Is Nothing Then

            DisplayDBTbl.BoundMap = Me
            DisplayDBTbl.BoundLayer = LoadedLayer

            DisplayDBTbl.TopMost = True
            DisplayDBTbl.Show()
            ' The flag is raised only while the map's selection is copied into the grid.
            DisplayDBTbl.SelectingRowsExternally = True

            For Each ActiveObject As KeyValuePair(Of Integer, SelectedDrawingObject) In SelectedDrawingObjects
                ' Each selected object's DrawingIndex is used directly as a grid row index, so the
                ' grid rows must be in the layer's drawing order.
                DisplayDBTbl.DataGridView1.Rows(ActiveObject.Value.DrawingIndex).Selected = True
            Next
            DisplayDBTbl.SelectingRowsExternally = False

        End If
        frmDBDisp = DisplayDBTbl
    End Sub

    ''' <summary>
    ''' Collects one point per swath polygon from a source layer into an in-memory array. The array
    ''' is filled only when the source table has both the X and the Y column named. Column names are
    ''' matched without regard to letter case.
    ''' </summary>
    Public Sub ConvertSwathPolygonsToSHPPointLayer(ByVal SourceLayer As String, ByVal DestLayer As String, _
    ByVal XColumn As String, ByVal YColumn As String, ByVal ZColumn As String, ByVal UseXYFromSHP As Boolean, _
    ByVal UseZFromSHP As Boolean)
        ' Create new SHP Point Layer in Memoru From the Swath Polygons

        Dim SourceLayerReference As RalbeFen.GK_DrawingLayer

        Dim XIndex As Integer, YIndex As Integer, ZIndex As Integer
        Dim SourceObject As GK_DrawingObject
        Dim ActiveItemIndex As Integer
        Dim MySWATHPolygons As GK_Polygon
        Dim xVal As Double, YVal As Double, ZVal As Double
        Dim nItemsScanned As Integer
        XIndex = -1
        YIndex = -1
        ZIndex = -1

        SourceLayerReference = DrawingCollection.Item(SourceLayer)
        Dim DestDataTable As DataTable
        ' Only the structure of the source table is copied; no rows are copied.
        DestDataTable = CloneDataTableStructure(SourceLayerReference.LayerDataTable)

        Dim RecFieldCount As Int32
        RecFieldCount = DestDataTable.Columns.Count

        For I As Integer = 0 To RecFieldCount - 1
            If DestDataTable.Columns.Item(I).ColumnName = XColumn Then XIndex = I
            If DestDataTable.Columns.Item(I).ColumnName = YColumn Then YIndex = I
            If DestDataTable.Columns.Item(I).ColumnName = ZColumn Then ZIndex = I
        Next
        If XIndex > -1 And YIndex > -1 Then 'makes sure we have X/Y Here
            If ZIndex > -1 Then
                ' The array's upper bound is Count, and ActiveItemIndex is advanced before each
                ' use. Elements therefore fill from index 1: three polygons give indexes 0 to 3,
                ' with 0 left empty.
                Dim PointZArray(SourceLayerReference.Count) As PointZ
                nItemsScanned = SourceLayerReference.Count
                If Not SourceLayerReference Is Nothing Then
                    nItemsScanned = SourceLayerReference.Count
                    For Each SourceObject In SourceLayerReference

                        ActiveItemIndex = ActiveItemIndex + 1

                        ' This branch casts every object to GK_Polygon, so the source layer must
                        ' hold only polygons.
                        MySWATHPolygons = CType(SourceObject, GK_Polygon)
                        If UseXYFromSHP Then
                            PointZArray(ActiveItemIndex).X = MySWATHPolygons.CenterPoint.X
                            PointZArray(ActiveItemIndex).Y = MySWATHPolygons.CenterPoint.Y
                        Else
                            PointZArray(ActiveItemIndex).X = xVal
                            PointZArray(ActiveItemIndex).Y = YVal

                        End If

                        If (UseZFromSHP And Not ZIndex = -1) Then
                            ' With UseZFromSHP set, Z comes from the object's own Value rather
                            ' than from the table.
                            PointZArray(ActiveItemIndex).Z = SourceObject.Value
                        Else
                            PointZArray(ActiveItemIndex).Z = ZVal

                        End If
                        ' Every 20th object yields to the UI and updates the bar. For example, 40
                        ' of 200 shows 20.
                        If ActiveItemIndex Mod 20 = 0 Then
                            System.Windows.Forms.Application.DoEvents()
                            If prgFrm IsNot Nothing Then prgFrm.ProgressBar1.Value = CType(ActiveItemIndex / nItemsScanned * 100, Integer)
                        End If


                    Next

                Else

                    MessageBox.Show("Input Drawing Layer Not Found")
                    Exit Sub

                End If

            Else  'we do not have Z information Here

                nItemsScanned = SourceLayerReference.Count
                Dim Point2DArr(nItemsScanned) As PointD
                If Not SourceLayerReference Is Nothing Then
                    nItemsScanned = SourceLayerReference.Count
                    For Each SourceObject In SourceLayerReference
                        ' This branch skips anything that is not a polygon, leaving the array's
                        ' unused tail at zero.
                        If SourceObject.ObjType = DrawObjectType.Polygon Then
                            ActiveItemIndex = ActiveItemIndex + 1
                            MySWATHPolygons = CType(SourceObject, GK_Polygon)
                            Point2DArr(ActiveItemIndex).X = MySWATHPolygons.CenterPoint.X
                            Point2DArr(ActiveItemIndex).Y = MySWATHPolygons.CenterPoint.Y
                            If ActiveItemIndex Mod 20 = 0 Then
                                System.Windows.Forms.Application.DoEvents()
                                If prgFrm IsNot Nothing Then prgFrm.ProgressBar1.Value = CType(ActiveItemIndex / nItemsScanned * 100, Integer)
                            End If
                        End If
                    Next
                    ' Only this two-dimensional branch marks the source layer as changed.
                    SourceLayerReference.IsDirty = True

                Else

                    MessageBox.Show("Input Drawing Layer Not Found")
                    Exit Sub

                End If

            End If


        End If


    End Sub
#End Region
    ''' <summary>
    ''' Opens DialogMergeSHP modally, passing this control to it.
    ''' </summary>
    Public Sub UI_MergePointSHPFiles()

        Dim MergeTheSHPFiles As DialogMergeSHP
        MergeTheSHPFiles = New DialogMergeSHP(Me)
        MergeTheSHPFiles.ShowDialog()

    End Sub

End Class
