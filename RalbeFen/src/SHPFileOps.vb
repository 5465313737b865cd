' Reads and writes shapefile sets (.shp geometry, .shx index, .dbf attributes) for drawing layers.
' LoadSHP reads both binary files into memory and uses a separate SHPFileOps instance's Read*
' methods to turn each indexed record into a GK_ drawing object. Each object is paired with a row
' of the dBase table, which gains GKT_IDX, GKT_Length and GKT_Area columns. Writing keeps state in
' fields: CreateSHPFile makes header-only files and closes them, and OpenSHPFile reopens them and
' loads the headers, record count and extents. Each Write* call then appends one record to .shp
' and .shx, widens the extents through BoundFile and rewrites both headers. The overloads that
' take field arrays also add a dBase row, and CloseSHPFiles releases every stream and the table.
Imports System
Imports System.Array
Imports System.IO.Stream
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Convert
Imports System.Math
Partial Public Class SHPFileOps
#Region "Structures and Variables"
    ''' <summary>
    ''' Axis-aligned box in file coordinates, used both for one record's extents and for the running
    ''' extents of the whole file held in mFileExtents.
    ''' </summary>
    Private Structure BoundBox
        Dim xMin, yMin, xMax, yMax As Double
    End Structure
    ''' <summary>
    ''' Mirrors the 100-byte main header shared by .shp and .shx: nine Int32 fields (36 bytes), then
    ''' eight doubles (64 bytes). FileCode, the unused words and FileLength pass through SwapInt32
    ''' on read and write, because the shapefile standard keeps them big-endian; Version, ShapeType
    ''' and the doubles are used as read. FileLength counts 16-bit words, so a header-only file of
    ''' 100 bytes has FileLength 50.
    ''' </summary>
    Public Structure SHPMainHeader
        Dim FileCode, UnUsed1 As Integer
        Dim UnUsed2, UnUsed3, UnUsed4, UnUsed5 As Integer
        Dim FileLength As Integer
        Dim Version As Integer
        Dim ShapeType As Integer
        Dim XMin As Double 'Min, Max XY & Z & M Values
        Dim YMin As Double
        Dim XMax As Double
        Dim YMax As Double
        Dim ZMin As Double
        Dim ZMax As Double
        Dim MMin As Double
        Dim MMax As Double
    End Structure
    ''' <summary>
    ''' One 8-byte .shx index entry. In the Read* methods Offset has already been doubled into a
    ''' byte position in the .shp. In the Write* methods it holds the swapped word offset that goes
    ''' into the file.
    ''' </summary>
    Public Structure SHXRecordHeader
        Dim Offset As Integer
        Dim ContentLength As Integer
    End Structure
    ''' <summary>
    ''' The 8-byte header before each .shp record; RecNumber is 1-based and ContentLength counts the
    ''' 16-bit words of content after this header.
    ''' </summary>
    Public Structure SHPRecordHeader
        Dim RecNumber As Integer
        Dim ContentLength As Integer
    End Structure
    ''' <summary>
    ''' Content of a point record as written: a 4-byte shape type and two doubles, 20 bytes, which
    ''' is why the point writers store a content length of 10 words.
    ''' </summary>
    Public Structure SHPPoint
        Dim ShapeType As Integer
        Dim x, y As Double
    End Structure
    ''' <summary>
    ''' Layout of a PointZ record's content: shape type, X, Y, Z and a measure, 36 bytes or 18
    ''' words.
    ''' </summary>
    Public Structure SHPPointZ
        Dim ShapeType As Integer
        Dim x As Double
        Dim y As Double
        Dim z As Double
        Dim Measure As Double
    End Structure
    ''' <summary>
    ''' The fixed 44-byte start of a polyline or polygon record's content (4 + 32 + 4 + 4). It is
    ''' followed in the file by NumParts Int32 part start indices and NumPoints X/Y double pairs.
    ''' The Read*Record methods return it with the .shp stream positioned exactly at that part
    ''' array.
    ''' </summary>
    Public Structure SHPPolyRecordHeader
        Dim ShapeType As Integer
        Dim XMin, YMin, XMax, YMax As Double
        Dim NumParts, NumPoints As Integer
    End Structure
    ''' <summary>
    ''' Records in the open set. OpenSHPFile derives it from the .shx size, and each writer raises
    ''' it by one and then uses it as the new record's 1-based RecNumber.
    ''' </summary>
    Private mSHPRecordCount As Integer
    ''' <summary>
    ''' Extents written into both main headers; loaded by ReadSHXMainHeader and widened by BoundFile
    ''' as records are appended.
    ''' </summary>
    Private mFileExtents As BoundBox
    Private mSHPType As Integer
    ''' <summary>
    ''' When False, the writers convert coordinates from UTM in mUTMZone to geographic before
    ''' writing them.
    ''' </summary>
    Private mSaveProjected As Boolean
    Private mUTMZone As Integer
    Private mSHPFile As String
    Private mSHXFile As String
    Private mDBFFile As String
    ''' <summary>
    ''' Header images rewritten at offset 0 of each file by WriteMainHeaders; the writers also test
    ''' shpMainHead.ShapeType to refuse records of another type.
    ''' </summary>
    Private shpMainHead As SHPMainHeader
    Private shxMainHead As SHPMainHeader
    ''' <summary>
    ''' Each file's BinaryWriter and BinaryReader are built on the same FileStream, so they share
    ''' one position; every writer seeks to the end before appending.
    ''' </summary>
    Private shpFS As FileStream
    Private shxFS As FileStream
    Private shpBW As BinaryWriter
    Private shpBR As BinaryReader
    Private shxBW As BinaryWriter
    Private shxBR As BinaryReader
    ''' <summary>
    ''' Attribute table of the open set; opened by OpenSHPFile, and each attribute-taking writer
    ''' adds one row to it.
    ''' </summary>
    Private shpDBF As New dBaseIV
    Private _SHPFileName As String = ""

    Private mIsOpen As Boolean = False
    ''' <summary>
    ''' Builds a drawing layer from a shapefile set whose .shx and .dbf share the .shp's base name.
    ''' Returns Nothing when a file is missing or the dBase table can't be read. Otherwise it
    ''' returns the layer with one object per readable record; unreadable record numbers are listed
    ''' in a message box and their table rows deleted. The progress form is shown for the record
    ''' loop and closed on the final return paths.
    ''' </summary>
    Public Function LoadSHP(ByVal SHPFile As String, ByVal DrwAtts As DrawingAttributes, _
                   ByVal UTMZone As Integer, ByVal prgfrm As frmProgress) As GK_DrawingLayer

        Dim TableIdx, NumShpRecs As Integer
        Dim LoadedLayer As New GK_DrawingLayer
        Dim tmpDBF As New dBaseIV
        Dim x As Integer

        Dim SHXFile, DBFFile As String
        Dim ObjIdx As Integer = 1
        Dim BadRecords() As Integer = Nothing
        LoadedLayer.LayerSource = LayerSource.SHPFile
        Dim DBrow As DataRow
        Dim LineColor As Color = WinAPI.RGBQuadToColor(DrwAtts.DrawingLineColor)
        Dim FillColor As Color = WinAPI.RGBQuadToColor(DrwAtts.DrawingFillColor)
        ' ChangeExtension swaps only the extension, so the companion files must sit beside the
        ' .shp with the same base name.
        SHXFile = System.IO.Path.ChangeExtension(SHPFile, ".shx")
        DBFFile = System.IO.Path.ChangeExtension(SHPFile, ".dbf")

        Dim shpFileInfo As New FileInfo(SHPFile)
        Dim shxFileInfo As New FileInfo(SHXFile)
        Dim dbfFileInfo As New FileInfo(DBFFile)
        If shpFileInfo.Exists And shxFileInfo.Exists And dbfFileInfo.Exists Then
            ' A separate instance does the record reads, so the mSHPType and mFileExtents that
            ' ReadSHXMainHeader sets land on it rather than on this object.
            Dim tmpFSO As New SHPFileOps
            Dim ShpBuff() As Byte
            Dim shxBuff() As Byte

            ' Both files are read whole into memory and parsed through MemoryStreams, so no file
            ' handle stays open while records are decoded.
            ShpBuff = My.Computer.FileSystem.ReadAllBytes(SHPFile)
            shxBuff = My.Computer.FileSystem.ReadAllBytes(SHXFile)

            Dim ShpMs As New System.IO.MemoryStream(ShpBuff)
            Dim shxMs As New System.IO.MemoryStream(shxBuff)

            Dim tmpShpReader As New System.IO.BinaryReader(ShpMs)
            Dim tmpshxReader As New System.IO.BinaryReader(shxMs)

            ' The .shx holds a 100-byte header plus one 8-byte entry per record, so its size gives
            ' the record count: 180 bytes gives (180 - 100) / 8 = 10. The FileLength in the .shp
            ' header is not consulted.
            NumShpRecs = ToInt32(Math.Floor((shxFileInfo.Length - 100) / 8))
            ' Only ShapeType from the .shp header steers the record loop; every record is read as
            ' that one type.
            Dim mainHeader As SHPMainHeader = tmpFSO.ReadSHPMainHeader(tmpShpReader)
            Dim mainshxHeader As SHPMainHeader = tmpFSO.ReadSHXMainHeader(tmpshxReader)

            LoadedLayer.FillPolys = DrwAtts.FillPolygon
            LoadedLayer.LayerSource = LayerSource.SHPFile
            LoadedLayer.PointWorldSize = DrwAtts.PointWorldSize
            LoadedLayer.PointFixedSize = DrwAtts.PointFixedSize
            LoadedLayer.DrawWithTheme = DrwAtts.DrawThematic
            LoadedLayer.DrawWithWorldSize = DrwAtts.DrawWithWorldSize
            LoadedLayer.LayerName = SHPFile
            LoadedLayer.Visible = True
            LoadedLayer.ThematicColumn = DrwAtts.ThematicColumn
            LoadedLayer.LabelColumn = DrwAtts.LabelField
            ' The attribute table is loaded in full and the dBase file closed again before any
            ' geometry is read.
            tmpDBF.OpenDatabase(DBFFile)
            LoadedLayer.LayerDataTable = tmpDBF.GetDataTable(False)
            tmpDBF.CloseDatabase()
            ' A failed table read ends the load here, before the progress form is shown.
            If LoadedLayer.LayerDataTable Is Nothing Then Return Nothing
            LoadedLayer.LayerDataTable.TableName = System.IO.Path.GetFileName(DBFFile)
            ' Columns whose name contains #DBF. lose everything up to and including the first
            ' period, so #DBF.NAME becomes NAME. HandleDupFieldName alters the result if the table
            ' already has such a column, and every name is then trimmed.
            For Each objColumn As DataColumn In LoadedLayer.LayerDataTable.Columns
                If objColumn.ColumnName.Contains("#DBF.") Then
                    Dim firstof As Integer = objColumn.ColumnName.IndexOf(".")
                    Dim gtr As Integer = objColumn.ColumnName.Length
                    Dim nstr As String = objColumn.ColumnName.Substring(firstof + 1, gtr - firstof - 1)
                    Dim ndupstr As String = HandleDupFieldName(nstr, LoadedLayer.LayerDataTable)
                    objColumn.ColumnName = ndupstr
                End If
                objColumn.ColumnName = Trim(objColumn.ColumnName)
            Next
            ' Measurement columns depend on the file type. Line types 3 and 13 get GKT_Length, and
            ' polygon types 5 and 15 get both GKT_Length and GKT_Area. Point files get neither.
            Select Case mainHeader.ShapeType
                Case 3, 13
                    LoadedLayer.LayerDataTable.Columns.Add("GKT_Length", Type.GetType("System.Double"), "")
                Case 5, 15
                    LoadedLayer.LayerDataTable.Columns.Add("GKT_Length", Type.GetType("System.Double"), "")
                    LoadedLayer.LayerDataTable.Columns.Add("GKT_Area", Type.GetType("System.Double"), "")
            End Select

            ' GKT_IDX is added only when the .dbf lacks it; the record loop stores each record's
            ' 1-based number there.
            If LoadedLayer.LayerDataTable.Columns.Contains("GKT_IDX") = False Then
                LoadedLayer.LayerDataTable.Columns.Add("GKT_IDX", Type.GetType("System.Int32"), "")
            End If
            prgfrm.Label1.Text = "Loading SHP File"
            prgfrm.Show()
            ' When the row count differs from the record count, blank rows are appended so that
            ' each record has a row: 10 records and 7 rows add 3 rows with GKT_IDX 8, 9 and 10.
            ' With more rows than records the loop runs zero times and the extra rows stay.
            If NumShpRecs <> LoadedLayer.LayerDataTable.Rows.Count Then 'Force Table Rebuild
                Dim dbrc As Integer = LoadedLayer.LayerDataTable.Rows.Count
                For x = 0 To (NumShpRecs - LoadedLayer.LayerDataTable.Rows.Count - 1)
                    Dim newRow As DataRow = LoadedLayer.LayerDataTable.NewRow()
                    newRow.BeginEdit()
                    newRow("GKT_IDX") = x + dbrc + 1
                    newRow.EndEdit()
                    ' If adding the row breaks a table constraint, the row stays out of the table
                    ' and its GKT_IDX is set to dbrc + 1; any other exception is ignored.
                    Try
                        LoadedLayer.LayerDataTable.Rows.Add(newRow)
                    Catch ex As System.Data.ConstraintException
                        newRow("GKT_IDX") = dbrc + 1
                    Catch ex As Exception
                    End Try
                    DBrow = newRow
                Next
            End If

            ' x is the 1-based record number used to find the .shx entry, and ObjIdx - 1 is the
            ' table row paired with it. ObjIdx advances only when an object is built. On failure
            ' the row at ObjIdx - 1 is deleted and the next record looks up that same index.
            For x = 1 To NumShpRecs

                DBrow = LoadedLayer.LayerDataTable.Rows.Item(ObjIdx - 1)
                TableIdx = x
                ' Each branch reads its record through the .shx index, so no branch depends on
                ' where the previous record's read ended.
                Select Case mainHeader.ShapeType
                    ' Point records: ReadPoint returns Nothing on any read error, and the record
                    ' number then joins BadRecords.
                    Case 1
                        Dim tmppt As GK_Point = tmpFSO.ReadPoint(tmpShpReader, tmpshxReader, UTMZone, x)
                        If Not tmppt Is Nothing Then
                            tmppt.LineColor = WinAPI.RGBQuadToColor(DrwAtts.DrawingLineColor)
                            tmppt.FillColor = WinAPI.RGBQuadToColor(DrwAtts.DrawingFillColor)
                            tmppt.PointSize = DrwAtts.PointFixedSize
                            tmppt.PointStyle = DrwAtts.PointStyle
                            tmppt.PenWidth = DrwAtts.DrawingLineWidth
                            tmppt.FillPolys = DrwAtts.FillPolygon
                            tmppt.ObjType = DrawObjectType.Point
                            ' ObjectName uses the layer count before Add, so the first point is
                            ' named Point-0.
                            tmppt.ObjectName = "Point-" + LoadedLayer.Count.ToString
                            DBrow.BeginEdit()
                            DBrow("GKT_IDX") = TableIdx
                            DBrow.EndEdit()
                            LoadedLayer.Add(tmppt)
                            tmppt = Nothing
                            ObjIdx += 1
                        Else
                            ' BadRecords grows by one entry per failure through ReDim Preserve. It
                            ' stays Nothing when every record loads, and that skips the report
                            ' after the loop.
                            If BadRecords Is Nothing Then
                                ReDim BadRecords(0)
                                BadRecords(0) = x
                            Else
                                ReDim Preserve BadRecords(BadRecords.GetLength(0))
                                BadRecords(BadRecords.GetUpperBound(0)) = x
                            End If
                            LoadedLayer.LayerDataTable.Rows.Item(ObjIdx - 1).Delete()
                        End If
                    ' PolyLine records take two calls in this order. ReadPolyLineRecord seeks to
                    ' the record and leaves the stream after its 44-byte header, and
                    ' ReadPolyLineObject then reads the part indices and points from there.
                    Case 3
                        Dim PolyHeader As SHPPolyRecordHeader = tmpFSO.ReadPolyLineRecord(tmpShpReader, tmpshxReader, x)
                        Dim tmpline As GK_PolyLine = tmpFSO.ReadPolyLineObject(tmpShpReader, tmpshxReader, UTMZone, x, PolyHeader)
                        If Not tmpline Is Nothing Then
                            tmpline.LineColor = LineColor
                            tmpline.PenWidth = DrwAtts.DrawingLineWidth
                            tmpline.FillColor = FillColor
                            DBrow.BeginEdit()
                            DBrow("GKT_IDX") = TableIdx
                            ' LineLength is taken as meters and converted to mLinearMeasureUnit,
                            ' rounded to one decimal.
                            DBrow("GKT_Length") = Math.Round(UOMConvert.ConvertLinear(tmpline.LineLength, UOM.LinearMeasureUnit.Meter, mLinearMeasureUnit), 1)
                            DBrow.EndEdit()
                            LoadedLayer.Add(tmpline)
                            tmpline = Nothing
                            ObjIdx += 1
                        Else
                            If BadRecords Is Nothing Then
                                ReDim BadRecords(0)
                                BadRecords(0) = x
                            Else
                                ReDim Preserve BadRecords(BadRecords.GetLength(0))
                                BadRecords(BadRecords.GetUpperBound(0)) = x
                            End If
                            LoadedLayer.LayerDataTable.Rows.Item(ObjIdx - 1).Delete()
                        End If
                    ' PolyLineZ records use the same two-call sequence; the object reader takes
                    ' only the X/Y pairs.
                    Case 13
                        Dim PolyHeader As SHPPolyRecordHeader = tmpFSO.ReadPolyLineZRecord(tmpShpReader, tmpshxReader, x)
                        Dim tmpline As GK_PolyLineZ = tmpFSO.ReadPolyLineZObject(tmpShpReader, tmpshxReader, UTMZone, x, PolyHeader)
                        If Not tmpline Is Nothing Then
                            tmpline.LineColor = LineColor
                            tmpline.PenWidth = DrwAtts.DrawingLineWidth
                            tmpline.FillColor = FillColor
                            DBrow.BeginEdit()
                            DBrow("GKT_IDX") = TableIdx
                            DBrow("GKT_Length") = Math.Round(UOMConvert.ConvertLinear(tmpline.LineLength, UOM.LinearMeasureUnit.Meter, mLinearMeasureUnit), 1)
                            DBrow.EndEdit()
                            LoadedLayer.Add(tmpline)
                            tmpline = Nothing
                            ObjIdx += 1
                        Else
                            If BadRecords Is Nothing Then
                                ReDim BadRecords(0)
                                BadRecords(0) = x
                            Else
                                ReDim Preserve BadRecords(BadRecords.GetLength(0))
                                BadRecords(BadRecords.GetUpperBound(0)) = x
                            End If
                            LoadedLayer.LayerDataTable.Rows.Item(ObjIdx - 1).Delete()
                        End If
                    ' Polygon records branch on the part count from the record header: 0 parts is
                    ' a bad record, 1 part builds a GK_Polygon and more build a GK_PolyPolygon. A
                    ' header read that throws before NumParts is set leaves it 0, so that record
                    ' also lands in the 0 case.
                    Case 5
                        Dim PolyHeader As SHPPolyRecordHeader = tmpFSO.ReadPolygonRecord(tmpShpReader, tmpshxReader, x)
                        Select Case PolyHeader.NumParts
                            Case 0 'Some Buggy SHPs look like this
                                If BadRecords Is Nothing Then
                                    ReDim BadRecords(0)
                                    BadRecords(0) = x
                                Else
                                    ReDim Preserve BadRecords(BadRecords.GetLength(0))
                                    BadRecords(BadRecords.GetUpperBound(0)) = x
                                End If
                                LoadedLayer.LayerDataTable.Rows.Item(ObjIdx - 1).Delete()
                            Case 1
                                Dim tmpPoly As GK_Polygon = tmpFSO.ReadPolygonObject(tmpShpReader, tmpshxReader, UTMZone, x, PolyHeader)
                                If Not tmpPoly Is Nothing Then
                                    tmpPoly.LineColor = LineColor
                                    tmpPoly.PenWidth = DrwAtts.DrawingLineWidth
                                    tmpPoly.FillPolys = DrwAtts.FillPolygon
                                    tmpPoly.FillColor = FillColor
                                    tmpPoly.ObjType = DrawObjectType.Polygon
                                    DBrow.BeginEdit()
                                    DBrow("GKT_IDX") = TableIdx
                                    ' Single-ring area is converted from square meters and rounded
                                    ' to three decimals; circumference is converted from meters
                                    ' and rounded to two.
                                    DBrow("GKT_Area") = Math.Round(UOMConvert.ConvertArea(tmpPoly.Area, UOM.AreaMeasureUnit.SquareMeters, mAreaMeasureUnit), 3)
                                    DBrow("GKT_Length") = Math.Round(UOMConvert.ConvertLinear(tmpPoly.Circumference, UOM.LinearMeasureUnit.Meter, mLinearMeasureUnit), 2)
                                    ' The label point is reset to a new PointZ before the polygon
                                    ' joins the layer.
                                    tmpPoly.Label.LabelPoint = New Structures.PointZ
                                    DBrow.EndEdit()
                                    LoadedLayer.Add(tmpPoly)
                                    tmpPoly = Nothing
                                    ObjIdx += 1
                                Else
                                    If BadRecords Is Nothing Then
                                        ReDim BadRecords(0)
                                        BadRecords(0) = x
                                    Else
                                        ReDim Preserve BadRecords(BadRecords.GetLength(0))
                                        BadRecords(BadRecords.GetUpperBound(0)) = x
                                    End If
                                    LoadedLayer.LayerDataTable.Rows.Item(ObjIdx - 1).Delete()
                                End If
                            Case Is > 1
                                Dim tmpPoly As GK_PolyPolygon = tmpFSO.ReadPolyPolygonObject(tmpShpReader, tmpshxReader, UTMZone, x, PolyHeader)
                                If Not tmpPoly Is Nothing Then
                                    tmpPoly.LineColor = LineColor
                                    tmpPoly.PenWidth = DrwAtts.DrawingLineWidth
                                    tmpPoly.FillColor = FillColor
                                    tmpPoly.FillPolys = DrwAtts.FillPolygon
                                    ' The island brush has alpha 0, so holes are painted with a
                                    ' fully transparent colour.
                                    tmpPoly.IslandBrushColor = Color.FromArgb(0, 0, 0, 0)
                                    tmpPoly.ObjType = DrawObjectType.PolyPolygon
                                    DBrow.BeginEdit()
                                    DBrow("GKT_IDX") = TableIdx
                                    ' Multi-ring polygons round both area and circumference to one
                                    ' decimal.
                                    DBrow("GKT_Area") = Math.Round(UOMConvert.ConvertArea(tmpPoly.Area, UOM.AreaMeasureUnit.SquareMeters, mAreaMeasureUnit), 1)
                                    DBrow("GKT_Length") = Math.Round(UOMConvert.ConvertLinear(tmpPoly.Circumference, UOM.LinearMeasureUnit.Meter, mLinearMeasureUnit), 1)
                                    DBrow.EndEdit()
                                    LoadedLayer.Add(tmpPoly)
                                    tmpPoly = Nothing
                                    ObjIdx += 1
                                Else
                                    If BadRecords Is Nothing Then
                                        ReDim BadRecords(0)
                                        BadRecords(0) = x
                                    Else
                                        ReDim Preserve BadRecords(BadRecords.GetLength(0))
                                        BadRecords(BadRecords.GetUpperBound(0)) = x
                                    End If
                                    LoadedLayer.LayerDataTable.Rows.Item(ObjIdx - 1).Delete()
                                End If
                        End Select
                    ' PointZ records follow the point branch, with ReadPointZ also taking Z and
                    ' the measure.
                    Case 11
                        Dim tmppt As GK_PointZ = tmpFSO.ReadPointZ(tmpShpReader, tmpshxReader, UTMZone, x)
                        If Not tmppt Is Nothing Then
                            tmppt.LineColor = WinAPI.RGBQuadToColor(DrwAtts.DrawingLineColor)
                            tmppt.FillColor = WinAPI.RGBQuadToColor(DrwAtts.DrawingFillColor)
                            tmppt.PointSize = DrwAtts.PointFixedSize
                            tmppt.PointStyle = DrwAtts.PointStyle
                            tmppt.PenWidth = DrwAtts.DrawingLineWidth
                            tmppt.FillPolys = DrwAtts.FillPolygon
                            tmppt.ObjType = DrawObjectType.PointZ
                            tmppt.ObjectName = "Point-" + LoadedLayer.Count.ToString
                            DBrow.BeginEdit()
                            DBrow("GKT_IDX") = TableIdx
                            DBrow.EndEdit()
                            LoadedLayer.Add(tmppt)
                            tmppt = Nothing
                            ObjIdx += 1
                        Else
                            If BadRecords Is Nothing Then
                                ReDim BadRecords(0)
                                BadRecords(0) = x
                            Else
                                ReDim Preserve BadRecords(BadRecords.GetLength(0))
                                BadRecords(BadRecords.GetUpperBound(0)) = x
                            End If
                            LoadedLayer.LayerDataTable.Rows.Item(ObjIdx - 1).Delete()
                        End If
                    ' PolygonZ records use the same three branches as type 5; ReadPolygonZObject
                    ' and ReadPolyPolygonObject take only the X/Y pairs after the part array.
                    Case 15
                        Dim PolyHeader As SHPPolyRecordHeader = tmpFSO.ReadPolygonZRecord(tmpShpReader, tmpshxReader, x)
                        Select Case PolyHeader.NumParts
                            Case 0 'Some Buggy SHPs look like this
                                If BadRecords Is Nothing Then
                                    ReDim BadRecords(0)
                                    BadRecords(0) = x
                                Else
                                    ReDim Preserve BadRecords(BadRecords.GetLength(0))
                                    BadRecords(BadRecords.GetUpperBound(0)) = x
                                End If
                                LoadedLayer.LayerDataTable.Rows.Item(ObjIdx - 1).Delete()
                            Case 1
                                Dim tmpPoly As GK_Polygon = tmpFSO.ReadPolygonZObject(tmpShpReader, tmpshxReader, UTMZone, x, PolyHeader)
                                If Not tmpPoly Is Nothing Then
                                    tmpPoly.LineColor = LineColor
                                    tmpPoly.PenWidth = DrwAtts.DrawingLineWidth
                                    tmpPoly.FillPolys = DrwAtts.FillPolygon
                                    tmpPoly.FillColor = FillColor
                                    tmpPoly.ObjType = DrawObjectType.Polygon
                                    DBrow.BeginEdit()
                                    DBrow("GKT_IDX") = TableIdx
                                    DBrow("GKT_Area") = Math.Round(UOMConvert.ConvertArea(tmpPoly.Area, UOM.AreaMeasureUnit.SquareMeters, mAreaMeasureUnit), 3)
                                    DBrow("GKT_Length") = Math.Round(UOMConvert.ConvertLinear(tmpPoly.Circumference, UOM.LinearMeasureUnit.Meter, mLinearMeasureUnit), 2)
                                    tmpPoly.Label.LabelPoint = New Structures.PointZ
                                    DBrow.EndEdit()
                                    LoadedLayer.Add(tmpPoly)
                                    tmpPoly = Nothing
                                    ObjIdx += 1
                                Else
                                    If BadRecords Is Nothing Then
                                        ReDim BadRecords(0)
                                        BadRecords(0) = x
                                    Else
                                        ReDim Preserve BadRecords(BadRecords.GetLength(0))
                                        BadRecords(BadRecords.GetUpperBound(0)) = x
                                    End If
                                    LoadedLayer.LayerDataTable.Rows.Item(ObjIdx - 1).Delete()
                                End If
                            Case Is > 1
                                Dim tmpPoly As GK_PolyPolygon = tmpFSO.ReadPolyPolygonObject(tmpShpReader, tmpshxReader, UTMZone, x, PolyHeader)
                                If Not tmpPoly Is Nothing Then
                                    tmpPoly.LineColor = LineColor
                                    tmpPoly.PenWidth = DrwAtts.DrawingLineWidth
                                    tmpPoly.FillColor = FillColor
                                    tmpPoly.FillPolys = DrwAtts.FillPolygon
                                    tmpPoly.IslandBrushColor = Color.FromArgb(0, 0, 0, 0)
                                    tmpPoly.ObjType = DrawObjectType.PolyPolygon
                                    DBrow.BeginEdit()
                                    DBrow("GKT_IDX") = TableIdx
                                    DBrow("GKT_Area") = Math.Round(UOMConvert.ConvertArea(tmpPoly.Area, UOM.AreaMeasureUnit.SquareMeters, mAreaMeasureUnit), 1)
                                    DBrow("GKT_Length") = Math.Round(UOMConvert.ConvertLinear(tmpPoly.Circumference, UOM.LinearMeasureUnit.Meter, mLinearMeasureUnit), 1)
                                    DBrow.EndEdit()
                                    LoadedLayer.Add(tmpPoly)
                                    tmpPoly = Nothing
                                    ObjIdx += 1
                                Else
                                    If BadRecords Is Nothing Then
                                        ReDim BadRecords(0)
                                        BadRecords(0) = x
                                    Else
                                        ReDim Preserve BadRecords(BadRecords.GetLength(0))
                                        BadRecords(BadRecords.GetUpperBound(0)) = x
                                    End If
                                    LoadedLayer.LayerDataTable.Rows.Item(ObjIdx - 1).Delete()
                                End If
                        End Select
                    Case 2
                    Case 4
                    Case 12

                    Case 14
                End Select
                ' Every 100 records the UI gets a chance to repaint and the bar is set to the
                ' percentage done: record 300 of 1200 gives 25.
                If x Mod 100 = 0 Then
                    Application.DoEvents()
                    prgfrm.ProgressBar1.Value = ToInt32((x / NumShpRecs) * 100)
                End If
            Next
            ' All skipped record numbers are reported together in one message after the loop.
            If Not BadRecords Is Nothing Then
                Dim offendingObjects As String = "This SHP contains " & BadRecords.GetLength(0) & " Bad Records" & vbCrLf
                offendingObjects = offendingObjects & "The offending records are index #'s:" & vbCrLf
                offendingObjects = offendingObjects & "The following records have not been loaded:" & vbCrLf
                Dim y As Integer
                For y = 0 To BadRecords.GetUpperBound(0)
                    offendingObjects = offendingObjects & BadRecords(y).ToString & vbCrLf
                Next
                MessageBox.Show(offendingObjects, "Invalid SHP Records Encountered!", MessageBoxButtons.OK)
            End If
            ' The in-memory readers and streams are closed before the layer is returned.
            tmpFSO = Nothing
            tmpShpReader.Close()
            tmpshxReader.Close()
            ShpMs.Close()
            shxMs.Close()
            prgfrm.Close()
            Return LoadedLayer
        Else
            ' Names the first missing file, checked in the order .shp, .shx, .dbf.
            Dim tmpstr As String = ""
            If Not shpFileInfo.Exists Then
                tmpstr = "Specified SHP File Not Found"
            ElseIf Not shxFileInfo.Exists Then
                tmpstr = "Specified SHX File Not Found"
            ElseIf Not dbfFileInfo.Exists Then
                tmpstr = "Specified DBF File Not Found"
            End If
            System.Windows.Forms.MessageBox.Show(" LoadSHP" & tmpstr)
            prgfrm.Close()
            Return Nothing

        End If

    End Function
    ''' <summary>
    ''' Returns a column name not yet in DT. If the proposed name exists, its last character is
    ''' replaced by a counter from 1 upward until a free name is found. NAME taken gives NAM1, and
    ''' NAM2 if NAM1 is taken too. A free name is returned unchanged.
    ''' </summary>
    Private Function HandleDupFieldName(ByVal ProposedName As String, ByVal DT As DataTable) As String
        Dim x As Integer = 1
        ' A 12-character name such as ABCDEFGHIJKL is cut to ABCDEFGHIJ; a name of 11 characters
        ' or fewer is kept whole.
        If ProposedName.Length > 11 Then
            ProposedName = ProposedName.Substring(0, 10)
        End If
        If DT.Columns.Contains(ProposedName) Then
            Dim newname As String
            Dim nameexists As Boolean
            Do
                newname = ProposedName.Substring(0, ProposedName.Length - 1) & CStr(x)
                nameexists = DT.Columns.Contains(newname)
                x += 1
            Loop While nameexists = True
            Return newname
        Else
            Return ProposedName
        End If
    End Function
    ''' <summary>
    ''' Creates header-only .shp and .shx files of the given type, plus a .dbf built from the four
    ''' parallel field arrays, all in the .shp's folder. FileMode.Create truncates existing files of
    ''' those names. Every stream is closed before returning, so OpenSHPFile must run before any
    ''' Write* method.
    ''' </summary>
    Public Function CreateSHPFile(ByVal SHPFile As String, ByVal SHPType As Integer, _
                                  ByVal DBFieldNames() As String, _
                                  ByVal DBFieldTypes() As dbaseDataTypes, _
                                  ByVal DBFieldWidths() As Integer, _
                                  ByVal DBDecimalPoints() As Integer, _
                                  ByVal SaveProjected As Boolean, _
                                  ByVal UTMZone As Integer) As Integer
        Dim ShpPath As String
        mSHPFile = SHPFile
        ShpPath = IO.Path.GetDirectoryName(mSHPFile)
        mSHXFile = ShpPath & "\" & IO.Path.GetFileNameWithoutExtension(SHPFile) & ".shx"
        mDBFFile = ShpPath & "\" & IO.Path.GetFileNameWithoutExtension(SHPFile) & ".dbf"
        shpFS = New IO.FileStream(mSHPFile, IO.FileMode.Create)
        shxFS = New IO.FileStream(mSHXFile, IO.FileMode.Create)
        shpBW = New IO.BinaryWriter(shpFS)
        shxBW = New IO.BinaryWriter(shxFS)
        shpBR = New IO.BinaryReader(shpFS)
        shxBR = New IO.BinaryReader(shxFS)
        mSHPType = SHPType
        mUTMZone = UTMZone
        mSaveProjected = SaveProjected
        ' On these fresh, empty streams WriteMainHeaders writes both 100-byte headers with
        ' FileLength 50 and the current mFileExtents, which are zero on a new instance.
        WriteMainHeaders()
        shxBR.Close()
        shxBW.Close()
        shpBR.Close()
        shpBW.Close()
        shpFS.Close()
        shxFS.Close()
        CreateDBF(mDBFFile, DBFieldNames, DBFieldTypes, DBFieldWidths, DBDecimalPoints)
        ' With the count at 0, BoundFile replaces rather than widens the extents for the first
        ' record written.
        mSHPRecordCount = 0
    End Function
    ''' <summary>
    ''' Same as the other overload but creates no .dbf and leaves mDBFFile as it was.
    ''' </summary>
    Public Function CreateSHPFile(ByVal SHPFile As String, ByVal SHPType As Integer, _
                                  ByVal SaveProjected As Boolean, _
                                  ByVal UTMZone As Integer) As Integer
        Dim ShpPath As String
        mSHPFile = SHPFile
        ShpPath = IO.Path.GetDirectoryName(mSHPFile)
        mSHXFile = ShpPath & "\" & IO.Path.GetFileNameWithoutExtension(SHPFile) & ".shx"
        shpFS = New IO.FileStream(mSHPFile, IO.FileMode.Create)
        shxFS = New IO.FileStream(mSHXFile, IO.FileMode.Create)
        shpBW = New IO.BinaryWriter(shpFS)
        shxBW = New IO.BinaryWriter(shxFS)
        shpBR = New IO.BinaryReader(shpFS)
        shxBR = New IO.BinaryReader(shxFS)
        mSHPType = SHPType
        mUTMZone = UTMZone
        mSaveProjected = SaveProjected
        WriteMainHeaders()
        shxBR.Close()
        shxBW.Close()
        shpBR.Close()
        shpBW.Close()

        shpFS.Close()
        shxFS.Close()
        mSHPRecordCount = 0
    End Function

    ''' <summary>
    ''' Adds one field per entry of the parallel arrays, trimming names and passing widths as
    ''' trimmed strings, then creates the dBase file. Returns CreateDatabase's result. Every array
    ''' must have at least as many entries as FieldNames.
    ''' </summary>
    Private Function CreateDBF(ByRef DBFName As String, ByRef FieldNames() As String, _
                               ByRef FieldDataTypes() As dbaseDataTypes, _
                               ByRef StringLengths() As Integer, _
                               ByRef DecimalPoints() As Integer) As Boolean
        Dim x As Integer
        Dim MyDB As New dBaseIV
        For x = 0 To UBound(FieldNames)
            MyDB.Fields.AddField(Trim$(FieldNames(x)), FieldDataTypes(x), Trim$(CStr(StringLengths(x))), DecimalPoints(x))
        Next x
        CreateDBF = MyDB.CreateDatabase(DBFName)
        MyDB = Nothing
    End Function
    ''' <summary>
    ''' Opens an existing set for appending and fills the state the writers rely on: the record
    ''' count, both header images, mSHPType, mFileExtents, mSaveProjected and the dBase table.
    ''' Returns 0 on success.
    ''' </summary>
    Public Function OpenSHPFile(ByVal SHPFile As String, ByVal UTMZone As Integer, _
                                ByVal SaveProjected As Boolean) As Integer
        mSHPFile = SHPFile
        Dim ShpPath As String
        ShpPath = IO.Path.GetDirectoryName(mSHPFile)
        mSHXFile = ShpPath & "\" & IO.Path.GetFileNameWithoutExtension(SHPFile) & ".shx"
        mDBFFile = ShpPath & "\" & IO.Path.GetFileNameWithoutExtension(SHPFile) & ".dbf"
        Dim shpFileInfo As New FileInfo(mSHPFile)
        Dim shxFileInfo As New FileInfo(mSHXFile)
        Dim dbfFileInfo As New FileInfo(mDBFFile)

        ' When either geometry file is missing, -1 is returned before any stream is opened.
        If Not (shpFileInfo.Exists And shxFileInfo.Exists) Then Return -1
        ' A missing .dbf still returns -1, but with both streams open: SaveLayerAsSHP writes
        ' the .dbf only after this call and then writes its records.
        shpFS = New IO.FileStream(mSHPFile, IO.FileMode.Open)
        shxFS = New IO.FileStream(mSHXFile, IO.FileMode.Open)
        shpBW = New IO.BinaryWriter(shpFS)
        shxBW = New IO.BinaryWriter(shxFS)
        shpBR = New IO.BinaryReader(shpFS)
        shxBR = New IO.BinaryReader(shxFS)
        If shpFileInfo.Exists And shxFileInfo.Exists And dbfFileInfo.Exists Then
            ' Record count from the .shx size, as in LoadSHP: a 260-byte .shx holds (260 - 100) /
            ' 8 = 20 records. ReadSHXMainHeader also loads mSHPType and mFileExtents, which later
            ' writes widen.
            mSHPRecordCount = ToInt32(((shxFileInfo.Length - 100) / 8))
            shpMainHead = ReadSHPMainHeader(shpBR)
            shxMainHead = ReadSHXMainHeader(shxBR)
        Else
            Return -1
        End If
        ' A header whose max corner passes IsLatLon marks the file as geographic, so later writes
        ' convert from UTM; otherwise coordinates are written as given. A YMax of 0, as in a
        ' freshly created file, settles nothing, and the caller's SaveProjected is used instead.
        If IsLatLon(shpMainHead.YMax, shpMainHead.XMax) And shpMainHead.YMax <> 0 Then
            mSaveProjected = False
        Else
            mSaveProjected = True
        End If
        If shpMainHead.YMax = 0 Then
            mSaveProjected = SaveProjected
        End If
        mUTMZone = UTMZone
        ' The dBase table opens last, after both geometry streams, and only then is mIsOpen set.
        shpDBF.OpenDatabase(mDBFFile)
        mIsOpen = True
        Return 0

    End Function
    ''' <summary>
    ''' Closes whichever readers, writers and streams exist, so it can run after a partial open; the
    ''' dBase table is closed in every case and mIsOpen cleared.
    ''' </summary>
    Public Sub CloseSHPFiles()
        If Not shxBR Is Nothing Then
            shxBR.Close()
            shxBW.Close()
        End If
        If Not shpBR Is Nothing Then
            shpBR.Close()
            shpBW.Close()
        End If
        If Not shxFS Is Nothing Then shxFS.Close()
        If Not shpFS Is Nothing Then shpFS.Close()
        shpDBF.CloseDatabase()
        mIsOpen = False
    End Sub
    Private Sub WriteMainHeaders()
        'Goal of this function is to update the bounding box of the file in each 
        'of the 2 headers as we add or subtract objects from the shapefiles.
        Dim MinHeaderSize As Integer = 50
        With shpMainHead
            .FileCode = SwapInt32(9994)
            .UnUsed1 = SwapInt32(0)
            .UnUsed2 = SwapInt32(0)
            .UnUsed3 = SwapInt32(0)
            .UnUsed4 = SwapInt32(0)
            .UnUsed5 = SwapInt32(0)
            .Version = 1000
            .ShapeType = mSHPType
            ' FileLength is the stream length in 16-bit words, which is why each length is halved.
            .FileLength = SwapInt32(ToInt32(shpBW.BaseStream.Length / 2))
            .XMax = mFileExtents.xMax
            .XMin = mFileExtents.xMin
            .YMax = mFileExtents.yMax
            .YMin = mFileExtents.yMin
        End With

        With shxMainHead
            .FileCode = SwapInt32(9994)
            .UnUsed1 = SwapInt32(0)
            .UnUsed2 = SwapInt32(0)
            .UnUsed3 = SwapInt32(0)
            .UnUsed4 = SwapInt32(0)
            .UnUsed5 = SwapInt32(0)
            .Version = 1000
            .ShapeType = mSHPType
            .FileLength = SwapInt32(ToInt32(shxBW.BaseStream.Length / 2))
            .XMax = mFileExtents.xMax
            .XMin = mFileExtents.xMin
            .YMax = mFileExtents.yMax
            .YMin = mFileExtents.yMin
        End With

        ' An empty stream has no header yet, so its length is given as 50 words, the 100-byte
        ' header about to be written. Otherwise the current length is used: a 128-byte .shp after
        ' one point record gives 64. Both headers are written at offset 0, leaving each stream
        ' just after the header, so the writers must seek to the end before appending.
        If shpBW.BaseStream.Length = 0 Then
            shpMainHead.FileLength = SwapInt32(MinHeaderSize)
            WriteSHPMainHeader()
        Else

            shpMainHead.FileLength = SwapInt32(ToInt32(shpBW.BaseStream.Length / 2))
            WriteSHPMainHeader()
        End If
        If shxBW.BaseStream.Length = 0 Then

            shxMainHead.FileLength = SwapInt32(MinHeaderSize)
            WriteSHXMainHeader()
        Else

            shxMainHead.FileLength = SwapInt32(ToInt32(shxBW.BaseStream.Length / 2))
            WriteSHXMainHeader()
        End If


    End Sub
    ''' <summary>
    ''' Writes the 100-byte shxMainHead image at the start of the .shx in the field order
    ''' ReadSHXMainHeader reads; the Z and M doubles keep whatever the image already held.
    ''' </summary>
    Private Sub WriteSHXMainHeader()
        shxBW.BaseStream.Seek(0, SeekOrigin.Begin)
        With shxMainHead
            shxBW.Write(.FileCode)
            shxBW.Write(.UnUsed1)
            shxBW.Write(.UnUsed2)
            shxBW.Write(.UnUsed3)
            shxBW.Write(.UnUsed4)
            shxBW.Write(.UnUsed5)
            shxBW.Write(.FileLength)
            shxBW.Write(.Version)
            shxBW.Write(.ShapeType)
            shxBW.Write(.XMin)
            shxBW.Write(.YMin)
            shxBW.Write(.XMax)
            shxBW.Write(.YMax)
            shxBW.Write(.ZMin)
            shxBW.Write(.ZMax)
            shxBW.Write(.MMin)
            shxBW.Write(.MMax)
        End With
    End Sub
    ''' <summary>
    ''' Widens mFileExtents to take in one record's box before WriteMainHeaders copies it. The
    ''' first record of a file sets the extents outright, so a new file's zero box is not kept.
    ''' </summary>
    Private Sub BoundFile(ByVal RecordExtents As BoundBox)
        If mSHPRecordCount = 0 Then
            mFileExtents = RecordExtents
            Exit Sub
        End If
        ' After the first record the box only grows: a record spanning x 5 to 8 added to extents
        ' of x 0 to 6 gives 0 to 8.
        With mFileExtents
            .xMin = Math.Min(.xMin, RecordExtents.xMin)
            .yMin = Math.Min(.yMin, RecordExtents.yMin)
            .xMax = Math.Max(.xMax, RecordExtents.xMax)
            .yMax = Math.Max(.yMax, RecordExtents.yMax)
        End With
    End Sub
    ''' <summary>
    ''' Writes the 100-byte shpMainHead image at the start of the .shp in the field order
    ''' ReadSHPMainHeader reads.
    ''' </summary>
    Private Sub WriteSHPMainHeader()
        shpBW.BaseStream.Seek(0, SeekOrigin.Begin)
        With shpMainHead
            shpBW.Write(.FileCode)
            shpBW.Write(.UnUsed1)
            shpBW.Write(.UnUsed2)
            shpBW.Write(.UnUsed3)
            shpBW.Write(.UnUsed4)
            shpBW.Write(.UnUsed5)
            shpBW.Write(.FileLength)
            shpBW.Write(.Version)
            shpBW.Write(.ShapeType)
            shpBW.Write(.XMin)
            shpBW.Write(.YMin)
            shpBW.Write(.XMax)
            shpBW.Write(.YMax)
            shpBW.Write(.ZMin)
            shpBW.Write(.ZMax)
            shpBW.Write(.MMin)
            shpBW.Write(.MMax)
        End With
    End Sub
#End Region
#Region "Read Properties"
    Public ReadOnly Property SHPFileName() As String
        Get
            SHPFileName = mSHPFile
        End Get
    End Property
    ''' <summary>
    ''' Set by OpenSHPFile and cleared by CloseSHPFiles; the setter changes only the flag and opens
    ''' or closes nothing.
    ''' </summary>
    Public Property IsOpen() As Boolean
        Get
            Return mIsOpen
        End Get
        Set(value As Boolean)
            mIsOpen = value
        End Set
    End Property
    Public ReadOnly Property SHPRecordCount() As Integer
        Get
            SHPRecordCount = mSHPRecordCount
        End Get
    End Property
    ''' <summary>
    ''' Holds the type passed to CreateSHPFile or the one last read by ReadSHXMainHeader.
    ''' </summary>
    Public ReadOnly Property SHPType() As Integer
        Get
            SHPType = mSHPType

        End Get
    End Property
    Public Property SaveProjected() As Boolean
        Get
            SaveProjected = mSaveProjected
        End Get
        Set(ByVal savebo As Boolean)
            mSaveProjected = savebo
        End Set
    End Property
    Public Property UTMZone() As Integer
        Get
            UTMZone = mUTMZone
        End Get
        Set(ByVal UTMZoneValue As Integer)
            mUTMZone = UTMZoneValue
        End Set
    End Property
    ''' <summary>
    ''' Exposes the same dBaseIV instance that the attribute-writing methods fill.
    ''' </summary>
    Public ReadOnly Property DBF() As RalbeFen.dBaseIV
        Get
            Return shpDBF
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Reads the 100-byte main header from the start of the reader's stream, leaving the stream at
    ''' byte 100. Any exception is swallowed, so a short file returns the fields read before the
    ''' failure with the rest zero.
    ''' </summary>
    Public Function ReadSHPMainHeader(ByVal shpBR As IO.BinaryReader) As SHPMainHeader
        shpBR.BaseStream.Seek(0, SeekOrigin.Begin)
        Try
            With ReadSHPMainHeader
                .FileCode = SwapInt32(shpBR.ReadInt32())
                .UnUsed1 = SwapInt32(shpBR.ReadInt32())
                .UnUsed2 = SwapInt32(shpBR.ReadInt32())
                .UnUsed3 = SwapInt32(shpBR.ReadInt32())
                .UnUsed4 = SwapInt32(shpBR.ReadInt32())
                .UnUsed5 = SwapInt32(shpBR.ReadInt32())
                .FileLength = SwapInt32(shpBR.ReadInt32())

                .Version = shpBR.ReadInt32()
                .ShapeType = shpBR.ReadInt32()
                .XMin = shpBR.ReadDouble()
                .YMin = shpBR.ReadDouble()
                .XMax = shpBR.ReadDouble()
                .YMax = shpBR.ReadDouble()
                .ZMin = shpBR.ReadDouble()
                .ZMax = shpBR.ReadDouble()
                .MMin = shpBR.ReadDouble()
                .MMax = shpBR.ReadDouble()

            End With
        Catch ex As Exception

        End Try



    End Function
    ''' <summary>
    ''' Reads the same layout as ReadSHPMainHeader, without exception handling. It also copies
    ''' ShapeType into mSHPType and the X/Y extents into mFileExtents of this instance.
    ''' </summary>
    Public Function ReadSHXMainHeader(ByVal shxBR As IO.BinaryReader) As SHPMainHeader
        shxBR.BaseStream.Seek(0, SeekOrigin.Begin)
        With ReadSHXMainHeader
            .FileCode = SwapInt32(shxBR.ReadInt32())
            .UnUsed1 = SwapInt32(shxBR.ReadInt32())
            .UnUsed2 = SwapInt32(shxBR.ReadInt32())
            .UnUsed3 = SwapInt32(shxBR.ReadInt32())
            .UnUsed4 = SwapInt32(shxBR.ReadInt32())
            .UnUsed5 = SwapInt32(shxBR.ReadInt32())
            .FileLength = SwapInt32(shxBR.ReadInt32())
            .Version = shxBR.ReadInt32()
            .ShapeType = shxBR.ReadInt32()
            mSHPType = .ShapeType
            .XMin = shxBR.ReadDouble()
            .YMin = shxBR.ReadDouble()
            .XMax = shxBR.ReadDouble()
            .YMax = shxBR.ReadDouble()
            .ZMin = shxBR.ReadDouble()
            .ZMax = shxBR.ReadDouble()
            .MMin = shxBR.ReadDouble()
            .MMax = shxBR.ReadDouble()
            mFileExtents.xMax = .XMax
            mFileExtents.xMin = .XMin
            mFileExtents.yMax = .YMax
            mFileExtents.yMin = .YMin
        End With

    End Function
    ''' <summary>
    ''' Finds record ObjectIndex (1-based) through the .shx and reads its 44-byte polygon header.
    ''' The .shx entry lies at 100 + (ObjectIndex - 1) * 8, written as ObjectIndex * 8 + 92, so
    ''' record 1 is at byte 100 and record 3 at 116. Its word offset is doubled into bytes, turning
    ''' 50 into byte 100, and the 8-byte record header there is read past. On any exception a
    ''' message is shown and the partly filled header is returned.
    ''' </summary>
    Public Function ReadPolygonRecord(ByVal shpBR As IO.BinaryReader, ByVal shxBR As IO.BinaryReader, _
                                      ByVal ObjectIndex As Long) As SHPPolyRecordHeader
        Dim shxHeader As SHXRecordHeader
        Dim shpheader As SHPRecordHeader
        Try
            shxBR.BaseStream.Seek(ObjectIndex * 8 + 92, SeekOrigin.Begin)
            With shxHeader
                .Offset = SwapInt32(shxBR.ReadInt32()) * 2
                .ContentLength = SwapInt32(shxBR.ReadInt32())
            End With
            shpBR.BaseStream.Seek(shxHeader.Offset, SeekOrigin.Begin)
            With shpheader
                .RecNumber = SwapInt32(shpBR.ReadInt32())
                .ContentLength = SwapInt32(shpBR.ReadInt32())
            End With
            With ReadPolygonRecord
                .ShapeType = shpBR.ReadInt32()
                .XMin = shpBR.ReadDouble()
                .YMin = shpBR.ReadDouble()
                .XMax = shpBR.ReadDouble()
                .YMax = shpBR.ReadDouble()
                .NumParts = shpBR.ReadInt32()
                .NumPoints = shpBR.ReadInt32()
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Same steps as ReadPolygonRecord, used for PolygonZ files; it leaves the .shp stream at the
    ''' part array for the object reader.
    ''' </summary>
    Public Function ReadPolygonZRecord(ByVal shpBR As IO.BinaryReader, ByVal shxBR As IO.BinaryReader, _
                                       ByVal ObjectIndex As Long) As SHPPolyRecordHeader
        Dim shxHeader As SHXRecordHeader
        Dim shpheader As SHPRecordHeader
        Try
            shxBR.BaseStream.Seek(ObjectIndex * 8 + 92, SeekOrigin.Begin)
            With shxHeader
                .Offset = SwapInt32(shxBR.ReadInt32()) * 2
                .ContentLength = SwapInt32(shxBR.ReadInt32())
            End With
            shpBR.BaseStream.Seek(shxHeader.Offset, SeekOrigin.Begin)
            With shpheader
                .RecNumber = SwapInt32(shpBR.ReadInt32())
                .ContentLength = SwapInt32(shpBR.ReadInt32())
            End With
            With ReadPolygonZRecord
                .ShapeType = shpBR.ReadInt32()
                .XMin = shpBR.ReadDouble()
                .YMin = shpBR.ReadDouble()
                .XMax = shpBR.ReadDouble()
                .YMax = shpBR.ReadDouble()
                .NumParts = shpBR.ReadInt32()
                .NumPoints = shpBR.ReadInt32()
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same steps as ReadPolygonRecord for a polyline record; the stream is left at the part array
    ''' that ReadPolyLineObject reads next.
    ''' </summary>
    Public Function ReadPolyLineRecord(ByVal shpBR As IO.BinaryReader, ByVal shxBR As IO.BinaryReader, ByVal ObjectIndex As Long) As SHPPolyRecordHeader
        Dim shxHeader As SHXRecordHeader
        Dim shpheader As SHPRecordHeader
        Try

            shxBR.BaseStream.Seek(ObjectIndex * 8 + 92, SeekOrigin.Begin)
            With shxHeader
                .Offset = SwapInt32(shxBR.ReadInt32()) * 2
                .ContentLength = SwapInt32(shxBR.ReadInt32())
            End With
            shpBR.BaseStream.Seek(shxHeader.Offset, SeekOrigin.Begin)
            With shpheader
                .RecNumber = SwapInt32(shpBR.ReadInt32())
                .ContentLength = SwapInt32(shpBR.ReadInt32())
            End With
            With ReadPolyLineRecord
                .ShapeType = shpBR.ReadInt32()
                .XMin = shpBR.ReadDouble()
                .YMin = shpBR.ReadDouble()
                .XMax = shpBR.ReadDouble()
                .YMax = shpBR.ReadDouble()
                .NumParts = shpBR.ReadInt32()
                .NumPoints = shpBR.ReadInt32()
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Same steps as ReadPolygonRecord for a PolyLineZ record, leaving the stream where
    ''' ReadPolyLineZObject expects it.
    ''' </summary>
    Public Function ReadPolyLineZRecord(ByVal shpBR As IO.BinaryReader, ByVal shxBR As IO.BinaryReader, _
                                        ByVal ObjectIndex As Long) As SHPPolyRecordHeader
        Dim shxHeader As SHXRecordHeader
        Dim shpheader As SHPRecordHeader
        Try
            shxBR.BaseStream.Seek(ObjectIndex * 8 + 92, SeekOrigin.Begin)
            With shxHeader
                .Offset = SwapInt32(shxBR.ReadInt32()) * 2
                .ContentLength = SwapInt32(shxBR.ReadInt32())
            End With
            shpBR.BaseStream.Seek(shxHeader.Offset, SeekOrigin.Begin)
            With shpheader
                .RecNumber = SwapInt32(shpBR.ReadInt32())
                .ContentLength = SwapInt32(shpBR.ReadInt32())
            End With
            With ReadPolyLineZRecord
                .ShapeType = shpBR.ReadInt32()
                .XMin = shpBR.ReadDouble()
                .YMin = shpBR.ReadDouble()
                .XMax = shpBR.ReadDouble()
                .YMax = shpBR.ReadDouble()
                .NumParts = shpBR.ReadInt32()
                .NumPoints = shpBR.ReadInt32()
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads point record ObjectIndex through its .shx entry. The shape-type word is read and
    ''' discarded, then X and Y; when IsLatLon accepts them they are converted to UTM in the given
    ''' zone. All four corner values are set to the point before CalcDrawingObjectExtents. Any
    ''' exception shows a message and returns Nothing, which LoadSHP counts as a bad record.
    ''' </summary>
    Public Function ReadPoint(ByVal shpBR As IO.BinaryReader, ByVal shxBR As IO.BinaryReader, ByVal mUTMZone As Integer, ByVal ObjectIndex As Long) As GK_Point
        Dim shxHeader As SHXRecordHeader
        Dim shpHeader As SHPRecordHeader
        Dim tmppt As New GK_Point
        Try
            shxBR.BaseStream.Seek(ObjectIndex * 8 + 92, SeekOrigin.Begin)
            shxHeader.Offset = SwapInt32(shxBR.ReadInt32()) * 2
            shxHeader.ContentLength = SwapInt32(shxBR.ReadInt32())
            shpBR.BaseStream.Seek(shxHeader.Offset, SeekOrigin.Begin)
            shpHeader.RecNumber = SwapInt32(shpBR.ReadInt32())
            shpHeader.ContentLength = SwapInt32(shpBR.ReadInt32())
            With tmppt
                ReDim .Vertices(0)
                .ObjType = DrawObjectType.Point
                shpBR.ReadInt32()
                .Vertices(0).X = shpBR.ReadDouble() 'Since we have a 1 vertice polyline, we know that this is a single point
                .Vertices(0).Y = shpBR.ReadDouble()
                If IsLatLon(.Vertices(0).Y, .Vertices(0).X) Then
                    ConvertGeotoUTM(.Vertices(0), mUTMZone)
                End If
                .LowerRightX = .Vertices(0).X
                .UpperLeftY = .Vertices(0).Y
                .UpperLeftX = .Vertices(0).X
                .LowerRightY = .Vertices(0).Y

            End With
            tmppt.CalcDrawingObjectExtents()
            Return tmppt

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Like ReadPoint, but also reads Z and stores the measure double that follows in Value; only X
    ''' and Y go through the lat/lon test and conversion.
    ''' </summary>
    Public Function ReadPointZ(ByVal shpBR As IO.BinaryReader, ByVal shxBR As IO.BinaryReader, ByVal mUTMZone As Integer, ByVal ObjectIndex As Long) As GK_PointZ
        Dim shxHeader As SHXRecordHeader
        Dim shpHeader As SHPRecordHeader
        Dim tmppt As New GK_PointZ
        Try
            shxBR.BaseStream.Seek(ObjectIndex * 8 + 92, SeekOrigin.Begin)
            shxHeader.Offset = SwapInt32(shxBR.ReadInt32()) * 2
            shxHeader.ContentLength = SwapInt32(shxBR.ReadInt32())
            shpBR.BaseStream.Seek(shxHeader.Offset, SeekOrigin.Begin)
            shpHeader.RecNumber = SwapInt32(shpBR.ReadInt32())
            shpHeader.ContentLength = SwapInt32(shpBR.ReadInt32())
            With tmppt
                ReDim .Vertices(0)
                .ObjType = DrawObjectType.PointZ
                shpBR.ReadInt32()
                .Vertices(0).X = shpBR.ReadDouble() 'Since we have a 1 vertice polyline, we know that this is a single point
                .Vertices(0).Y = shpBR.ReadDouble()
                .Vertices(0).Z = shpBR.ReadDouble()
                .Value = shpBR.ReadDouble()
                If IsLatLon(.Vertices(0).Y, .Vertices(0).X) Then ConvertGeotoUTM(.Vertices(0), mUTMZone)
                .LowerRightX = .Vertices(0).X
                .UpperLeftY = .Vertices(0).Y
                .UpperLeftX = .Vertices(0).X
                .LowerRightY = .Vertices(0).Y

            End With
            tmppt.CalcDrawingObjectExtents()

            Return tmppt

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Builds a polyline from the part array and points that follow the header read by
    ''' ReadPolyLineRecord, so the .shp stream must still be positioned there. Returns Nothing when
    ''' the counts don't fit the remaining bytes, when a part range falls outside the points, or
    ''' when fewer than two vertices result. A zeroed header from a failed record read therefore
    ''' yields Nothing.
    ''' </summary>
    Public Function ReadPolyLineObject(ByVal shpBR As IO.BinaryReader, ByVal shxBR As IO.BinaryReader, ByVal mUTMZone As Integer, _
                                       ByVal ObjectIndex As Long, ByVal PolyLineRecord As SHPPolyRecordHeader) As GK_PolyLine
        If Not PolyRecordFits(shpBR, PolyLineRecord) Then Return Nothing
        Dim offsetarray(PolyLineRecord.NumParts - 1) As Integer
        Dim tmppline As New GK_PolyLine
        Dim x, y As Integer
        Dim ptByteArray() As Byte
        ReDim tmppline.LoadNumPointsPerPoly(PolyLineRecord.NumParts - 1)
        ReDim ptByteArray(PolyLineRecord.NumParts * 4 - 1)
        ' Part start indices are little-endian Int32s of 4 bytes each, so 2 parts read 8 bytes.
        Dim ptnumr As Integer = shpBR.Read(ptByteArray, 0, PolyLineRecord.NumParts * 4)

        For x = 0 To PolyLineRecord.NumParts - 1
            tmppline.StartingVertIndexOfPoly(x) = BitConverter.ToInt32(ptByteArray, x * 4)
        Next
        ReDim tmppline.Vertices(PolyLineRecord.NumPoints - 1)
        ' Points are X/Y double pairs of 16 bytes each, so vertex y sits at byte y * 16 and its Y
        ' at y * 16 + 8.
        ReDim ptByteArray(PolyLineRecord.NumPoints * 16)
        ptnumr = shpBR.Read(ptByteArray, 0, PolyLineRecord.NumPoints * 16)
        Dim ll As Boolean
        ' Whether the record is geographic is judged once from its box's max corner; if so, the
        ' box corners and then every vertex are converted to UTM in mUTMZone.
        If IsLatLon(PolyLineRecord.YMax, PolyLineRecord.XMax) Then ll = True
        If ll Then
            ConvertGeotoUTM(PolyLineRecord.XMin, PolyLineRecord.YMax, mUTMZone)
            ConvertGeotoUTM(PolyLineRecord.XMax, PolyLineRecord.YMin, mUTMZone)
        End If
        tmppline.LowerRightX = PolyLineRecord.XMax
        tmppline.UpperLeftX = PolyLineRecord.XMin
        tmppline.UpperLeftY = PolyLineRecord.YMax
        tmppline.LowerRightY = PolyLineRecord.YMin
        tmppline.ObjType = DrawObjectType.PolyLine
        ' Each part runs from its start index to the next part's start, or to the last point for
        ' the final part. With 10 points and starts 0 and 4, part 0 reads vertices 0 to 4 and part
        ' 1 reads 4 to 9. Vertex 4 is filled twice from the same bytes.
        For x = 0 To PolyLineRecord.NumParts - 1
            Dim maxidx As Integer
            If x = PolyLineRecord.NumParts - 1 Then
                maxidx = PolyLineRecord.NumPoints - 1
            Else
                maxidx = tmppline.StartingVertIndexOfPoly(x + 1)
            End If
            ' A single part whose start is 1 is reset to 0 before its range is read, so vertex 0
            ' is filled too.
            If PolyLineRecord.NumParts = 1 And tmppline.StartingVertIndexOfPoly(0) = 1 Then
                tmppline.StartingVertIndexOfPoly(0) = 0 'This is because of another bug when saving
            End If
            ' Ranges are checked before any indexing: a negative start, or a next-part start at or
            ' past NumPoints, returns Nothing.
            If tmppline.StartingVertIndexOfPoly(x) < 0 OrElse maxidx >= PolyLineRecord.NumPoints Then Return Nothing
            For y = tmppline.StartingVertIndexOfPoly(x) To maxidx
                tmppline.Vertices(y).X = BitConverter.ToDouble(ptByteArray, y * 16)
                tmppline.Vertices(y).Y = BitConverter.ToDouble(ptByteArray, (y * 16) + 8)
                If ll Then ConvertGeotoUTM(tmppline.Vertices(y), mUTMZone)
            Next
        Next
        tmppline.CalcDrawingObjectExtents()
        If tmppline.Vertices.Length > 1 Then
            Return tmppline
        Else
            MessageBox.Show("Invalid Line Object")
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Same steps and checks as ReadPolyLineObject, producing a GK_PolyLineZ. Only the X/Y block
    ''' after the part array is read, so no Z or M values reach the object.
    ''' </summary>
    Public Function ReadPolyLineZObject(ByVal shpBR As IO.BinaryReader, ByVal shxBR As IO.BinaryReader, ByVal mUTMZone As Integer, _
                                        ByVal ObjectIndex As Long, ByVal PolyLineRecord As SHPPolyRecordHeader) As GK_PolyLineZ
        If Not PolyRecordFits(shpBR, PolyLineRecord) Then Return Nothing
        Dim offsetarray(PolyLineRecord.NumParts - 1) As Integer
        Dim tmppline As New GK_PolyLineZ
        Dim x, y As Integer
        Dim ptByteArray() As Byte
        ReDim tmppline.LoadNumPointsPerPoly(PolyLineRecord.NumParts - 1)
        ReDim ptByteArray(PolyLineRecord.NumParts * 4 - 1)
        Dim ptnumr As Integer = shpBR.Read(ptByteArray, 0, PolyLineRecord.NumParts * 4)
        Dim maxidx As Integer
        For x = 0 To PolyLineRecord.NumParts - 1
            tmppline.StartingVertIndexOfPoly(x) = BitConverter.ToInt32(ptByteArray, x * 4)
        Next
        ReDim tmppline.Vertices(PolyLineRecord.NumPoints - 1)
        ReDim ptByteArray(PolyLineRecord.NumPoints * 16)
        ptnumr = shpBR.Read(ptByteArray, 0, PolyLineRecord.NumPoints * 16)
        Dim ll As Boolean
        If IsLatLon(PolyLineRecord.YMax, PolyLineRecord.XMax) Then ll = True
        If ll Then
            ConvertGeotoUTM(PolyLineRecord.XMin, PolyLineRecord.YMax, mUTMZone)
            ConvertGeotoUTM(PolyLineRecord.XMax, PolyLineRecord.YMin, mUTMZone)
        End If
        tmppline.LowerRightX = PolyLineRecord.XMax
        tmppline.UpperLeftX = PolyLineRecord.XMin
        tmppline.UpperLeftY = PolyLineRecord.YMax
        tmppline.LowerRightY = PolyLineRecord.YMin
        tmppline.ObjType = DrawObjectType.PolyLineZ
        For x = 0 To PolyLineRecord.NumParts - 1
            If x = PolyLineRecord.NumParts - 1 Then
                maxidx = PolyLineRecord.NumPoints - 1
            Else
                maxidx = tmppline.StartingVertIndexOfPoly(x + 1)
            End If
            If PolyLineRecord.NumParts = 1 And tmppline.StartingVertIndexOfPoly(0) = 1 Then
                tmppline.StartingVertIndexOfPoly(0) = 0 'This is because of another bug when saving
            End If
            If tmppline.StartingVertIndexOfPoly(x) < 0 OrElse maxidx >= PolyLineRecord.NumPoints Then Return Nothing
            For y = tmppline.StartingVertIndexOfPoly(x) To maxidx
                tmppline.Vertices(y).X = BitConverter.ToDouble(ptByteArray, y * 16)
                tmppline.Vertices(y).Y = BitConverter.ToDouble(ptByteArray, (y * 16) + 8)
                If ll Then ConvertGeotoUTM(tmppline.Vertices(y), mUTMZone)
            Next
        Next
        tmppline.CalcDrawingObjectExtents()
        If tmppline.Vertices.Length > 1 Then
            Return tmppline
        Else
            MessageBox.Show("Invalid Line Object")
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Builds a single-ring polygon after ReadPolygonRecord has positioned the stream. Unlike the
    ''' polyline readers, it has no minimum vertex count.
    ''' </summary>
    Public Function ReadPolygonObject(ByVal shpBR As IO.BinaryReader, ByVal shxBR As IO.BinaryReader, ByVal mUTMZone As Integer, _
                                      ByVal ObjectIndex As Long, ByVal PolygonRecord As SHPPolyRecordHeader) As GK_Polygon
        If Not PolyRecordFits(shpBR, PolygonRecord) Then Return Nothing
        Dim OffsetArray(PolygonRecord.NumParts - 1) As Integer
        Dim tmpPolygon As New GK_Polygon
        Dim x As Integer
        Dim ptByteArray() As Byte
        Dim ptnumr As Integer
        Dim dupVtx As Integer
        ReDim tmpPolygon.Vertices(PolygonRecord.NumPoints - 1)

        ' The single 4-byte part index is read here and not used; the ring is taken from vertex 0
        ' through NumPoints - 1 in file order.
        dupVtx = shpBR.ReadInt32()
        ReDim ptByteArray(PolygonRecord.NumPoints * 16)
        ptnumr = shpBR.Read(ptByteArray, 0, PolygonRecord.NumPoints * 16)
        Dim ll As Boolean
        If IsLatLon(PolygonRecord.YMax, PolygonRecord.XMax) Then ll = True
        If ll Then
            ConvertGeotoUTM(PolygonRecord.XMin, PolygonRecord.YMax, mUTMZone)
            ConvertGeotoUTM(PolygonRecord.XMax, PolygonRecord.YMin, mUTMZone)
        End If
        tmpPolygon.LowerRightX = PolygonRecord.XMax
        tmpPolygon.UpperLeftX = PolygonRecord.XMin
        tmpPolygon.UpperLeftY = PolygonRecord.YMax
        tmpPolygon.LowerRightY = PolygonRecord.YMin
        tmpPolygon.ObjType = DrawObjectType.Polygon
        For x = 0 To PolygonRecord.NumPoints - 1
            tmpPolygon.Vertices(x).X = BitConverter.ToDouble(ptByteArray, (x * 16))
            tmpPolygon.Vertices(x).Y = BitConverter.ToDouble(ptByteArray, (x * 16) + 8)
            If ll Then ConvertGeotoUTM(tmpPolygon.Vertices(x).X, tmpPolygon.Vertices(x).Y, mUTMZone)
        Next
        tmpPolygon.CalcDrawingObjectExtents()
        Return tmpPolygon
    End Function
    ''' <summary>
    ''' Same as ReadPolygonObject for a PolygonZ record, taking only its X/Y block and returning a
    ''' plain GK_Polygon.
    ''' </summary>
    Public Function ReadPolygonZObject(ByVal shpBR As IO.BinaryReader, ByVal shxBR As IO.BinaryReader, ByVal mUTMZone As Integer, _
                                       ByVal ObjectIndex As Long, ByVal PolygonRecord As SHPPolyRecordHeader) As GK_Polygon
        If Not PolyRecordFits(shpBR, PolygonRecord) Then Return Nothing
        Dim OffsetArray(PolygonRecord.NumParts - 1) As Integer
        Dim tmpPolygon As New GK_Polygon
        Dim x As Integer
        Dim ptByteArray() As Byte
        Dim ptnumr As Integer
        Dim dupVtx As Integer
        ReDim tmpPolygon.Vertices(PolygonRecord.NumPoints - 1)

        dupVtx = shpBR.ReadInt32()
        ReDim ptByteArray(PolygonRecord.NumPoints * 16)
        ptnumr = shpBR.Read(ptByteArray, 0, PolygonRecord.NumPoints * 16)
        Dim ll As Boolean
        If IsLatLon(PolygonRecord.YMax, PolygonRecord.XMax) Then ll = True
        If ll Then
            ConvertGeotoUTM(PolygonRecord.XMin, PolygonRecord.YMax, mUTMZone)
            ConvertGeotoUTM(PolygonRecord.XMax, PolygonRecord.YMin, mUTMZone)
        End If
        tmpPolygon.LowerRightX = PolygonRecord.XMax
        tmpPolygon.UpperLeftX = PolygonRecord.XMin
        tmpPolygon.UpperLeftY = PolygonRecord.YMax
        tmpPolygon.LowerRightY = PolygonRecord.YMin
        tmpPolygon.ObjType = DrawObjectType.Polygon
        For x = 0 To PolygonRecord.NumPoints - 1
            tmpPolygon.Vertices(x).X = BitConverter.ToDouble(ptByteArray, (x * 16))
            tmpPolygon.Vertices(x).Y = BitConverter.ToDouble(ptByteArray, (x * 16) + 8)
            If ll Then ConvertGeotoUTM(tmpPolygon.Vertices(x).X, tmpPolygon.Vertices(x).Y, mUTMZone)
        Next
        tmpPolygon.CalcDrawingObjectExtents()
        Return tmpPolygon
    End Function


    ''' <summary>
    ''' Checks that NumParts Int32s and NumPoints X/Y pairs fit in the bytes left after the stream
    ''' position: 2 parts and 10 points need 8 + 160 = 168 bytes. Negative counts fail at once. The
    ''' products are formed in Long so that 200,000,000 points (3,200,000,000 bytes) cannot overflow
    ''' Int32.
    ''' </summary>
    Private Shared Function PolyRecordFits(ByVal shpBR As IO.BinaryReader, ByVal PolyRecord As SHPPolyRecordHeader) As Boolean
        If PolyRecord.NumParts < 0 OrElse PolyRecord.NumPoints < 0 Then Return False
        Dim remaining As Long = shpBR.BaseStream.Length - shpBR.BaseStream.Position
        Return CLng(PolyRecord.NumParts) * 4 + CLng(PolyRecord.NumPoints) * 16 <= remaining
    End Function

    ''' <summary>
    ''' Builds a multi-ring polygon after ReadPolygonRecord or ReadPolygonZRecord. NumPointsPerPoly
    ''' receives the part start indices, and each ring runs from its start to the next start, or to
    ''' the last point for the final ring, as in ReadPolyLineObject. There is no explicit range
    ''' check: an index error from bad starts is caught, shown as Invalid Object in SHP and returned
    ''' as Nothing.
    ''' </summary>
    Public Function ReadPolyPolygonObject(ByVal shpBR As IO.BinaryReader, ByVal shxBR As IO.BinaryReader, ByVal mUTMZone As Integer, _
                                          ByVal ObjectIndex As Long, ByVal PolygonRecord As SHPPolyRecordHeader) As GK_PolyPolygon
        Dim tmpPolyPoly As New GK_PolyPolygon
        Dim x, y As Integer
        Dim ptByteArray() As Byte
        Try
            If Not PolyRecordFits(shpBR, PolygonRecord) Then
                MessageBox.Show("Invalid Object in SHP")
                Return Nothing
            End If
            Dim OffsetArray(PolygonRecord.NumParts - 1) As Integer
            ' LoadIslands and NumPointsPerPoly are both sized to the part count before any index
            ' is stored.
            ReDim tmpPolyPoly.LoadIslands(PolygonRecord.NumParts - 1)
            ReDim tmpPolyPoly.NumPointsPerPoly(PolygonRecord.NumParts - 1)
            ReDim ptByteArray(PolygonRecord.NumParts * 4 - 1)
            Dim ptnumr As Integer = shpBR.Read(ptByteArray, 0, PolygonRecord.NumParts * 4)
            Dim maxidx As Integer
            For x = 0 To PolygonRecord.NumParts - 1
                tmpPolyPoly.NumPointsPerPoly(x) = BitConverter.ToInt32(ptByteArray, x * 4)
            Next
            ReDim tmpPolyPoly.Vertices(PolygonRecord.NumPoints - 1)
            ReDim ptByteArray(PolygonRecord.NumPoints * 16)
            ptnumr = shpBR.Read(ptByteArray, 0, PolygonRecord.NumPoints * 16)
            Dim ll As Boolean
            If IsLatLon(PolygonRecord.YMax, PolygonRecord.XMax) Then ll = True
            If ll Then
                ConvertGeotoUTM(PolygonRecord.XMin, PolygonRecord.YMax, mUTMZone)
                ConvertGeotoUTM(PolygonRecord.XMax, PolygonRecord.YMin, mUTMZone)
            End If
            With tmpPolyPoly
                .LowerRightX = PolygonRecord.XMax
                .UpperLeftX = PolygonRecord.XMin
                .UpperLeftY = PolygonRecord.YMax
                .LowerRightY = PolygonRecord.YMin
                .ObjType = DrawObjectType.PolyPolygon
                For x = 0 To PolygonRecord.NumParts - 1
                    If x = PolygonRecord.NumParts - 1 Then
                        maxidx = PolygonRecord.NumPoints - 1
                    Else
                        maxidx = .NumPointsPerPoly(x + 1)
                    End If
                    For y = .NumPointsPerPoly(x) To maxidx
                        .Vertices(y).X = BitConverter.ToDouble(ptByteArray, y * 16)
                        .Vertices(y).Y = BitConverter.ToDouble(ptByteArray, (y * 16) + 8)
                        If ll Then ConvertGeotoUTM(.Vertices(y), mUTMZone)
                    Next
                Next
            End With
            tmpPolyPoly.CalcDrawingObjectExtents()
            Return tmpPolyPoly
        Catch ex As Exception
            MessageBox.Show("Invalid Object in SHP")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Appends one point record to .shp and .shx. It writes nothing, and shows a message instead,
    ''' unless the open file's header type is 1. It works on the Clone result, converting its vertex
    ''' to geographic when SaveProjected is False.
    ''' </summary>
    Public Sub WritePoint(ByVal PointObjectIn As GK_Point)
        Dim BoundFileExtents As BoundBox
        Dim SHPRecHead As SHPRecordHeader
        Dim SHXRecHead As SHXRecordHeader
        Dim SHPFilePt As SHPPoint
        Dim PointObject As GK_Point = PointObjectIn.Clone()
        If shpMainHead.ShapeType <> 1 Then
            MsgBox("Cannot Write a Point Cannot unless SHP Type Point.")
            Exit Sub
        End If
        'GK_Point Header Info
        With PointObject
            If Not SaveProjected Then
                ConvertUTMtoGEO(.Vertices, mUTMZone)
            End If
            BoundFileExtents.xMax = .LowerRightX
            BoundFileExtents.yMax = .UpperLeftY
            BoundFileExtents.yMin = .LowerRightY
            BoundFileExtents.xMin = .UpperLeftX
        End With
        ' BoundFile runs before the count is raised, so when the count is 0 this record's box
        ' replaces the file extents. The raised count then becomes the 1-based RecNumber.
        BoundFile(BoundFileExtents)
        mSHPRecordCount += 1
        With SHXRecHead
            .ContentLength = SwapInt32(10)
            ' The index offset is the .shp length in words before appending: a file holding only
            ' its 100-byte header gives 50, the first record's start.
            .Offset = SwapInt32(ToInt32(ToInt32(shpBR.BaseStream.Length) / 2))
        End With
        With SHPRecHead
            .RecNumber = SwapInt32(mSHPRecordCount)
            .ContentLength = SwapInt32(10)
        End With
        With SHPFilePt
            .ShapeType = 1
            .x = PointObject.Vertices(0).X
            .y = PointObject.Vertices(0).Y
        End With
        ' Record header, then content: 8 + 20 bytes are appended to the .shp and one 8-byte entry
        ' to the .shx.
        With shpBW
            .Seek(0, SeekOrigin.End)
            .Write(SHPRecHead.RecNumber)
            .Write(SHPRecHead.ContentLength)
            .Write(SHPFilePt.ShapeType)
            .Write(SHPFilePt.x)
            .Write(SHPFilePt.y)
        End With
        With shxBW
            .Seek(0, SeekOrigin.End)
            .Write(SHXRecHead.Offset)
            .Write(SHXRecHead.ContentLength)
        End With
        ' Both headers are rewritten after each record so FileLength and extents match what has
        ' been appended.
        WriteMainHeaders()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Same as WritePoint for type 11. The content is 36 bytes, or 18 words, holding shape type, X,
    ''' Y, Z and the point's Value as the measure.
    ''' </summary>
    Public Sub WritePointZ(ByVal PointObjectIn As GK_PointZ)
        Dim BoundFileExtents As BoundBox
        Dim SHPRecHead As SHPRecordHeader
        Dim SHXRecHead As SHXRecordHeader
        Dim SHPFilePt As SHPPoint
        Dim PointObject As GK_PointZ = PointObjectIn.Clone()
        If shpMainHead.ShapeType <> 11 Then
            MsgBox("Cannot Write a Z Point SHP Cannot unless the Point is Type Point Z.")
            Exit Sub
        End If
        'GK_Point Header Info
        With PointObject
            If Not SaveProjected Then
                ConvertUTMtoGEO(.Vertices, mUTMZone)
            End If
            BoundFileExtents.xMax = .LowerRightX
            BoundFileExtents.yMax = .UpperLeftY
            BoundFileExtents.yMin = .LowerRightY
            BoundFileExtents.xMin = .UpperLeftX
        End With
        BoundFile(BoundFileExtents)
        mSHPRecordCount += 1
        With SHXRecHead
            .ContentLength = SwapInt32(18)
            .Offset = SwapInt32(ToInt32(ToInt32(shpBR.BaseStream.Length) / 2))
        End With
        With SHPRecHead
            .RecNumber = SwapInt32(mSHPRecordCount)
            .ContentLength = SwapInt32(18)
        End With
        With SHPFilePt
            .ShapeType = 11
            .x = PointObject.Vertices(0).X
            .y = PointObject.Vertices(0).Y
        End With
        With shpBW
            .Seek(0, SeekOrigin.End)
            .Write(SHPRecHead.RecNumber)
            .Write(SHPRecHead.ContentLength)
            .Write(SHPFilePt.ShapeType)
            .Write(SHPFilePt.x)
            .Write(SHPFilePt.y)
            .Write(PointObject.Vertices(0).Z)
            .Write(PointObject.Value)
        End With
        With shxBW
            .Seek(0, SeekOrigin.End)
            .Write(SHXRecHead.Offset)
            .Write(SHXRecHead.ContentLength)
        End With
        WriteMainHeaders()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Writes the geometry first, then adds one dBase row. Each named field gets the value at the
    ''' same index, so DBValues needs at least as many entries as DBFields. Both writers and streams
    ''' are then flushed so the appended bytes reach the files.
    ''' </summary>
    Public Sub WritePointZ(ByVal PointObjectIn As GK_PointZ, ByVal DBFields() As String, ByVal DBValues() As Object)
        WritePointZ(PointObjectIn)
        shpDBF.AddNew()
        Dim y As Integer
        For y = 0 To DBFields.Length - 1
            shpDBF.Fields(DBFields(y)).Value = DBValues(y)
        Next
        shpDBF.Update()
        shpBW.Flush()
        shpFS.Flush()
        shxBW.Flush()
        shxFS.Flush()
    End Sub
    ''' <summary>
    ''' Same pairing as the PointZ overload: geometry, then one dBase row filled field by field,
    ''' then flushes of both files.
    ''' </summary>
    Public Sub WritePoint(ByVal PointObjectIn As GK_Point, ByVal DBFields() As String, ByVal DBValues() As Object)

        WritePoint(PointObjectIn)
        shpDBF.AddNew()
        Dim y As Integer
        For y = 0 To DBFields.Length - 1
            shpDBF.Fields(DBFields(y)).Value = DBValues(y)
        Next
        shpDBF.Update()
        shpBW.Flush()
        shpFS.Flush()
        shxBW.Flush()
        shxFS.Flush()
    End Sub
    ''' <summary>
    ''' Appends one polyline record with all its parts. It writes nothing unless the header type is
    ''' 3 and the clone has at least two vertices. When SaveProjected is False the vertices and both
    ''' box corners are converted to geographic before the box is taken.
    ''' </summary>
    Public Sub WritePolyLine(ByVal PolyObjectIn As GK_PolyLine)
        Dim Idx As Integer = PolyObjectIn.Index
        Dim ObjectSize As Integer
        Dim PolyBoundExtents As BoundBox
        Dim SHPRecHead As SHPRecordHeader
        Dim SHPPolyRecHead As SHPPolyRecordHeader
        Dim SHXRecHead As SHXRecordHeader
        Dim x As Integer
        Dim PolyLineObject As GK_PolyLine = PolyObjectIn.Clone()
        If shpMainHead.ShapeType <> 3 Then
            MsgBox("Cannot Write a Line Cannot unless SHP Type is Line.")
            Exit Sub
        End If
        If PolyLineObject.Vertices.Length < 2 Then
            MsgBox("Invalid Line Object, Only One Point")
            Exit Sub
        End If
        'Start with the Header Info

        With PolyLineObject
            If Not SaveProjected Then
                ConvertUTMtoGEO(.Vertices, mUTMZone)
                ConvertUTMtoGEO(.UpperLeftX, .UpperLeftY, mUTMZone)
                ConvertUTMtoGEO(.LowerRightX, .LowerRightY, mUTMZone)
            End If
            PolyBoundExtents.xMax = .LowerRightX
            PolyBoundExtents.yMax = .UpperLeftY
            PolyBoundExtents.yMin = .LowerRightY
            PolyBoundExtents.xMin = .UpperLeftX
        End With
        BoundFile(PolyBoundExtents)
        SHPPolyRecHead.ShapeType = 3
        SHPPolyRecHead.XMax = PolyBoundExtents.xMax
        SHPPolyRecHead.XMin = PolyBoundExtents.xMin
        SHPPolyRecHead.YMax = PolyBoundExtents.yMax
        SHPPolyRecHead.YMin = PolyBoundExtents.yMin
        ' The part count comes from StartingVertIndexOfPoly, whose entries are written below as
        ' the part array.
        SHPPolyRecHead.NumParts = PolyLineObject.StartingVertIndexOfPoly.Count
        SHPPolyRecHead.NumPoints = PolyLineObject.Vertices.Length
        ' Content length in words counts 44 header bytes, 4 per part and 16 per point: one part of
        ' 3 points gives (44 + 4 + 48) / 2 = 48.
        ObjectSize = ToInt32(((44 + SHPPolyRecHead.NumParts * 4) + PolyLineObject.Vertices.Length * 16) / 2)
        mSHPRecordCount += 1
        shxBW.Seek(0, SeekOrigin.End)
        shpBW.Seek(0, SeekOrigin.End)
        With SHPRecHead
            .RecNumber = SwapInt32(mSHPRecordCount)
            .ContentLength = SwapInt32(ObjectSize)
        End With
        With SHXRecHead
            .ContentLength = SwapInt32(ObjectSize)
            ' After the seek to the end, the shared stream's position is the new record's byte
            ' start; halving it gives the word offset stored in the .shx.
            .Offset = SwapInt32(ToInt32(((shpBR.BaseStream.Position) / 2)))
        End With
        With shxBW
            .Write(SHXRecHead.Offset)
            .Write(SHXRecHead.ContentLength)
        End With
        '8 Bytes Written So Far so on 4 Byte Boundry
        With shpBW
            .Write(SHPRecHead.RecNumber)
            .Write(SHPRecHead.ContentLength)
            .Write(SHPPolyRecHead.ShapeType)
            .Write(SHPPolyRecHead.XMin)
            .Write(SHPPolyRecHead.YMin)
            .Write(SHPPolyRecHead.XMax)
            .Write(SHPPolyRecHead.YMax)
            .Write(SHPPolyRecHead.NumParts)
            .Write(SHPPolyRecHead.NumPoints)
            For x = 0 To PolyLineObject.StartingVertIndexOfPoly.GetUpperBound(0)
                .Write(PolyLineObject.StartingVertIndexOfPoly(x))
            Next
            For x = 0 To PolyLineObject.Vertices.GetUpperBound(0)
                .Write(PolyLineObject.Vertices(x).X)
                .Write(PolyLineObject.Vertices(x).Y)
            Next

        End With
        WriteMainHeaders()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Writes the polyline, then one dBase row with the paired names and values, then flushes both
    ''' files.
    ''' </summary>
    Public Sub WritePolyLine(ByVal PolyObjectIn As GK_PolyLine, ByVal DBFields() As String, ByVal DBValues() As Object)
        WritePolyLine(PolyObjectIn)
        shpDBF.AddNew()
        Dim y As Integer
        For y = 0 To DBFields.Length - 1
            shpDBF.Fields(DBFields(y)).Value = DBValues(y)
        Next
        shpDBF.Update()
        shpBW.Flush()
        shpFS.Flush()
        shxBW.Flush()
        shxFS.Flush()
    End Sub
    ''' <summary>
    ''' Appends a single-ring polygon record. It writes nothing unless the header type is 5 and the
    ''' clone has at least three vertices.
    ''' </summary>
    Public Sub WritePolygon(ByVal PolyObjectIn As GK_Polygon)
        Dim ObjectSize, x As Integer
        Dim PolyBoundExtents As BoundBox
        Dim SHPRecHead As SHPRecordHeader
        Dim SHPPolyRecHead As SHPPolyRecordHeader
        Dim SHXRecHead As SHXRecordHeader
        Dim VertCount As Integer
        Dim PolygonObject As GK_Polygon = CType(PolyObjectIn.Clone, GK_Polygon)
        If shpMainHead.ShapeType <> 5 Then
            MsgBox("Cannot Write a Polygon unless SHP Type is Polygon.")
            Exit Sub
        End If
        VertCount = PolygonObject.Vertices.Length
        If PolygonObject.Vertices.Length < 3 Then
            MsgBox("Invalid Polygon Object, Less Than 3 Points, Object Not Written")
            Exit Sub
        End If

        Dim Centroid As New Structures.PointZ
        With PolygonObject
            ' A ring whose last vertex differs from the first is closed by appending a copy of the
            ' first vertex, so 4 vertices become 5.
            If .Vertices(0).X <> .Vertices(VertCount - 1).X OrElse .Vertices(0).Y <> .Vertices(VertCount - 1).Y Then
                ReDim Preserve .Vertices(VertCount)
                VertCount = PolygonObject.Vertices.Length
                .Vertices(VertCount - 1) = .Vertices(0)
            End If
        End With
        ' Extents are recomputed after the ring is closed and before the orientation test.
        PolygonObject.CalcDrawingObjectExtents()
        ' When CalcPolygonArea returns a negative value the whole ring is reversed, so every ring
        ' written here has the same sign from that function.
        If CalcPolygonArea(PolygonObject.Vertices, Centroid) < 0 Then Array.Reverse(PolygonObject.Vertices, 0, VertCount)


        With PolygonObject
            If Not SaveProjected Then
                ConvertUTMtoGEO(.Vertices, mUTMZone)
                ConvertUTMtoGEO(.UpperLeftX, .UpperLeftY, mUTMZone)
                ConvertUTMtoGEO(.LowerRightX, .LowerRightY, mUTMZone)
            End If
            PolyBoundExtents.xMax = .LowerRightX
            PolyBoundExtents.yMax = .UpperLeftY
            PolyBoundExtents.yMin = .LowerRightY
            PolyBoundExtents.xMin = .UpperLeftX
        End With

        BoundFile(PolyBoundExtents)
        SHPPolyRecHead.ShapeType = 5
        SHPPolyRecHead.XMax = PolyBoundExtents.xMax
        SHPPolyRecHead.XMin = PolyBoundExtents.xMin
        SHPPolyRecHead.YMax = PolyBoundExtents.yMax
        SHPPolyRecHead.YMin = PolyBoundExtents.yMin
        SHPPolyRecHead.NumParts = 1
        SHPPolyRecHead.NumPoints = PolygonObject.Vertices.Length
        ' A 4-vertex ring closed to 5 vertices gives (44 + 4 + 80) / 2 = 64 words.
        ObjectSize = ToInt32((44 + ToInt32(SHPPolyRecHead.NumParts * 4) + ToInt32(PolygonObject.Vertices.Length * 16)) / 2)
        mSHPRecordCount += 1
        shpBW.Seek(0, SeekOrigin.End)
        shxBW.Seek(0, SeekOrigin.End)
        With SHXRecHead
            .ContentLength = SwapInt32(ObjectSize)
            .Offset = SwapInt32(ToInt32(shpBW.BaseStream.Position / 2))
        End With
        With shxBW
            .Write(SHXRecHead.Offset)
            .Write(SHXRecHead.ContentLength)
        End With
        With SHPRecHead
            .RecNumber = SwapInt32(mSHPRecordCount)
            .ContentLength = SwapInt32(ObjectSize)
        End With
        With shpBW
            .Write(SHPRecHead.RecNumber)
            .Write(SHPRecHead.ContentLength)
            .Write(SHPPolyRecHead.ShapeType)
            .Write(SHPPolyRecHead.XMin)
            .Write(SHPPolyRecHead.YMin)
            .Write(SHPPolyRecHead.XMax)
            .Write(SHPPolyRecHead.YMax)
            .Write(SHPPolyRecHead.NumParts)
            .Write(SHPPolyRecHead.NumPoints)
            ' The one part starts at vertex 0.
            .Write(ToInt32(0)) 'Starting Vertice Index of Ring
            For x = 0 To PolygonObject.Vertices.GetUpperBound(0)
                .Write(PolygonObject.Vertices(x).X)
                .Write(PolygonObject.Vertices(x).Y)
            Next

        End With
        WriteMainHeaders()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Writes the polygon, then one dBase row with the paired names and values, then flushes both
    ''' files.
    ''' </summary>
    Public Sub WritePolygon(ByVal PolyObjectIn As GK_Polygon, ByVal DBFields() As String, ByVal DBValues() As Object)
        WritePolygon(PolyObjectIn)
        shpDBF.AddNew()
        Dim y As Integer
        For y = 0 To DBFields.Length - 1
            shpDBF.Fields(DBFields(y)).Value = DBValues(y)
        Next
        shpDBF.Update()
        shpBW.Flush()
        shpFS.Flush()
        shxBW.Flush()
        shxFS.Flush()
    End Sub
    ''' <summary>
    ''' Appends a multi-ring polygon as one type-5 record. NumPointsPerPoly is written as the part
    ''' array, so it must hold ring start indices, as ReadPolyPolygonObject fills it. It needs
    ''' header type 5 and at least three vertices, and rings are neither closed nor reoriented here.
    ''' </summary>
    Public Sub WritePolyPolygon(ByVal PolyObjectIn As GK_PolyPolygon)
        Dim ObjectSize, x As Integer
        Dim PolyBoundExtents As BoundBox
        Dim SHPRecHead As SHPRecordHeader
        Dim SHPPolyRecHead As SHPPolyRecordHeader
        Dim SHXRecHead As SHXRecordHeader
        Dim PolyPolygonObject As GK_PolyPolygon = CType(PolyObjectIn.Clone, GK_PolyPolygon)
        If shpMainHead.ShapeType <> 5 Then
            MsgBox("Cannot Write a Line Cannot unless SHP Type is Polygon.")
            Exit Sub
        End If
        If PolyPolygonObject.Vertices.Length < 3 Then
            MsgBox("Invalid Line Object, Only One Point")
            Exit Sub
        End If
        'Start with the Header Info
        With PolyPolygonObject
            If Not SaveProjected Then
                ConvertUTMtoGEO(.Vertices, mUTMZone)
                ConvertUTMtoGEO(.UpperLeftX, .UpperLeftY, mUTMZone)
                ConvertUTMtoGEO(.LowerRightX, .LowerRightY, mUTMZone)
            End If
            PolyBoundExtents.xMax = .LowerRightX
            PolyBoundExtents.yMax = .UpperLeftY
            PolyBoundExtents.yMin = .LowerRightY
            PolyBoundExtents.xMin = .UpperLeftX
        End With
        BoundFile(PolyBoundExtents)
        SHPPolyRecHead.ShapeType = 5
        SHPPolyRecHead.XMax = PolyBoundExtents.xMax
        SHPPolyRecHead.XMin = PolyBoundExtents.xMin
        SHPPolyRecHead.YMax = PolyBoundExtents.yMax
        SHPPolyRecHead.YMin = PolyBoundExtents.yMin
        SHPPolyRecHead.NumParts = PolyPolygonObject.NumPointsPerPoly.Length
        SHPPolyRecHead.NumPoints = PolyPolygonObject.Vertices.Length
        ' Same word count rule as WritePolyLine: two rings of 5 points give (44 + 8 + 160) / 2 =
        ' 106.
        ObjectSize = ToInt32((44 + SHPPolyRecHead.NumParts * 4 + PolyPolygonObject.Vertices.Length * 16) / 2)
        mSHPRecordCount += 1
        shxBW.Seek(0, SeekOrigin.End)
        shpBW.Seek(0, SeekOrigin.End)
        With SHXRecHead
            .ContentLength = SwapInt32(ObjectSize)
            .Offset = SwapInt32(ToInt32(shpBR.BaseStream.Position / 2))
        End With
        With shxBW
            .Write(SHXRecHead.Offset)
            .Write(SHXRecHead.ContentLength)
        End With
        With SHPRecHead
            .RecNumber = SwapInt32(mSHPRecordCount)
            .ContentLength = SwapInt32(ObjectSize)
        End With
        With shpBW
            .Write(SHPRecHead.RecNumber)
            .Write(SHPRecHead.ContentLength)
            .Write(SHPPolyRecHead.ShapeType)
            .Write(SHPPolyRecHead.XMin)
            .Write(SHPPolyRecHead.YMin)
            .Write(SHPPolyRecHead.XMax)
            .Write(SHPPolyRecHead.YMax)
            .Write(SHPPolyRecHead.NumParts)
            .Write(SHPPolyRecHead.NumPoints)
            For x = 0 To PolyPolygonObject.NumPointsPerPoly.GetUpperBound(0)
                .Write(PolyPolygonObject.NumPointsPerPoly(x)) 'Starting Vertice Index of Ring
            Next

            For x = 0 To PolyPolygonObject.Vertices.GetUpperBound(0)
                .Write(PolyPolygonObject.Vertices(x).X)
                .Write(PolyPolygonObject.Vertices(x).Y)
            Next

        End With
        WriteMainHeaders()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Writes the multi-ring polygon, then one dBase row with the paired names and values, then
    ''' flushes both files.
    ''' </summary>
    Public Sub WritePolyPolygon(ByVal PolyObjectIn As GK_PolyPolygon, ByVal DBFields() As String, ByVal DBValues() As Object)
        WritePolyPolygon(PolyObjectIn)
        shpDBF.AddNew()
        Dim y As Integer
        For y = 0 To DBFields.Length - 1
            shpDBF.Fields(DBFields(y)).Value = DBValues(y)
        Next
        shpDBF.Update()

        shpBW.Flush()
        shpFS.Flush()
        shxBW.Flush()
        shxFS.Flush()
    End Sub
    ''' <summary>
    ''' Appends a polygon built from exactly the first five vertices as one ring, adds its attribute
    ''' row, then closes and reopens every file. Unlike WritePolygon it checks neither the header
    ''' type nor orientation and converts no coordinates. It also recalculates the extents of the
    ''' object passed in.
    ''' </summary>
    Public Sub WriteSwathPolygon(ByVal PolyObject As GK_Polygon, ByVal DBFields() As String, ByVal DBValues() As Object)
        Dim PolyBoundExtents As BoundBox
        Dim SHPRecHead As SHPRecordHeader
        Dim SHPPolyRecHead As SHPPolyRecordHeader
        Dim SHXRecHead As SHXRecordHeader
        Dim offsetptr As Integer = 0
        PolyObject.CalcDrawingObjectExtents()
        With PolyObject
            PolyBoundExtents.xMax = .LowerRightX
            PolyBoundExtents.yMax = .UpperLeftY
            PolyBoundExtents.yMin = .LowerRightY
            PolyBoundExtents.xMin = .UpperLeftX
        End With
        BoundFile(PolyBoundExtents)
        With SHPPolyRecHead
            .ShapeType = 5
            .XMax = PolyBoundExtents.xMax
            .XMin = PolyBoundExtents.xMin
            .YMax = PolyBoundExtents.yMax
            .YMin = PolyBoundExtents.yMin
            .NumParts = 1
            .NumPoints = 5

        End With
        ' The content length is fixed at 44 + 4 + 5 * 16 = 128 bytes, or 64 words. It is swapped
        ' once here and used in both the .shx entry and the record header.
        Dim ObjectSize As Integer = SwapInt32(64)
        Dim shxOffset As Integer
        mSHPRecordCount += 1
        shpBW.Seek(0, SeekOrigin.End)
        shxBW.Seek(0, SeekOrigin.End)
        With SHXRecHead
            .ContentLength = ObjectSize
            shxOffset = ToInt32(shpBW.BaseStream.Position / 2)
            .Offset = SwapInt32(shxOffset)
        End With
        With shxBW
            .Write(SHXRecHead.Offset)
            .Write(SHXRecHead.ContentLength)
        End With
        With SHPRecHead
            .RecNumber = SwapInt32(mSHPRecordCount)
            .ContentLength = ObjectSize
        End With
        With shpBW
            .Write(SHPRecHead.RecNumber)
            .Write(SHPRecHead.ContentLength)
            .Write(SHPPolyRecHead.ShapeType)
            .Write(SHPPolyRecHead.XMin)
            .Write(SHPPolyRecHead.YMin)
            .Write(SHPPolyRecHead.XMax)
            .Write(SHPPolyRecHead.YMax)
            .Write(SHPPolyRecHead.NumParts)
            .Write(SHPPolyRecHead.NumPoints)
            .Write(offsetptr) 'Starting Vertice Index of Ring
            .Write(PolyObject.Vertices(0).X)
            .Write(PolyObject.Vertices(0).Y)
            .Write(PolyObject.Vertices(1).X)
            .Write(PolyObject.Vertices(1).Y)
            .Write(PolyObject.Vertices(2).X)
            .Write(PolyObject.Vertices(2).Y)
            .Write(PolyObject.Vertices(3).X)
            .Write(PolyObject.Vertices(3).Y)
            .Write(PolyObject.Vertices(4).X)
            .Write(PolyObject.Vertices(4).Y)

        End With
        WriteMainHeaders()
        With shpDBF
            .AddNew()
            Dim y1 As Integer
            For y1 = 0 To DBFields.Length - 1
                .Fields(DBFields(y1)).Value = DBValues(y1)
            Next
            ' A GKT_IDX field, when the table has one, receives the new 1-based record number.
            If .Fields.ContainsKey("GKT_IDX") Then
                .Fields("GKT_IDX").Value = mSHPRecordCount
            End If

            .Update()
        End With
        shpBW.Flush()
        shxBW.Flush()
        ' After flushing, the files are closed and reopened at the same positions, along with the
        ' dBase table.
        CloseAndOpenSHPs()

    End Sub
    ''' <summary>
    ''' Closes the readers, writers and streams of both files and reopens them for read/write,
    ''' restoring each stream's saved position. Closing flushes everything written so far to disk.
    ''' The dBase table is cycled the same way through CloseAndOpen.
    ''' </summary>
    Private Sub CloseAndOpenSHPs()
        Dim shpposit As Long = shpFS.Position
        Dim shxpos As Long = shxFS.Position
        shpBR.Close()
        shpBW.Close()
        shpFS.Close()
        shxBR.Close()
        shxBW.Close()
        shxFS.Close()
        shpFS = New IO.FileStream(mSHPFile, IO.FileMode.Open, IO.FileAccess.ReadWrite)
        shxFS = New IO.FileStream(mSHXFile, IO.FileMode.Open, IO.FileAccess.ReadWrite)
        shpBW = New IO.BinaryWriter(shpFS)
        shxBW = New IO.BinaryWriter(shxFS)
        shpBR = New IO.BinaryReader(shpFS)
        shxBR = New IO.BinaryReader(shxFS)
        shxFS.Position = shxpos
        shpFS.Position = shpposit
        shpDBF.CloseAndOpen()
    End Sub

    ''' <summary>
    ''' Appends a point record from raw coordinates, with longitude as X and latitude as Y and no
    ''' projection step, then fills a dBase row. The table must have the fields ID, USERID,
    ''' LATITUDE, LONGITUDE, ALTITUDE, SPEED, HEADING, DATE, TIME and GPSQUALITY.
    ''' </summary>
    Public Sub WriteQuickMarkPoint(ByVal Latitude As Double, ByVal Longitude As Double, ByVal Altitude As Double, _
                                  ByVal Speed As Double, ByVal Heading As Double, ByVal GPSQuality As String, _
                                  ByVal UserID As String, ByVal ID As String)
        Dim BoundFileExtents As BoundBox
        Dim SHPRecHead As SHPRecordHeader
        Dim SHXRecHead As SHXRecordHeader
        Dim SHPFilePt As SHPPoint
        Dim PointObject As New GK_Point

        If shpMainHead.ShapeType <> 1 Then
            MsgBox("Cannot Write a Point Cannot unless SHP Type Point.")
            Exit Sub
        End If
        'GK_Point Header Info
        With PointObject
            BoundFileExtents.xMax = Longitude
            BoundFileExtents.yMax = Latitude
            BoundFileExtents.yMin = Latitude
            BoundFileExtents.xMin = Longitude
        End With
        BoundFile(BoundFileExtents)
        mSHPRecordCount += 1
        With SHXRecHead
            .ContentLength = SwapInt32(10)
            Dim x As Integer
            ' The offset is the .shp length in words before appending, as in WritePoint.
            x = ToInt32(shpBR.BaseStream.Length / 2)
            .Offset = SwapInt32(x)
        End With
        With SHPRecHead
            .RecNumber = SwapInt32(mSHPRecordCount)
            .ContentLength = SwapInt32(10)
        End With
        With SHPFilePt
            .ShapeType = 1
            .x = Longitude
            .y = Latitude
        End With
        With shpBW
            .Seek(0, SeekOrigin.End)
            .Write(SHPRecHead.RecNumber)
            .Write(SHPRecHead.ContentLength)
            .Write(SHPFilePt.ShapeType)
            .Write(SHPFilePt.x)
            .Write(SHPFilePt.y)
        End With
        With shxBW
            .Seek(0, SeekOrigin.End)
            .Write(SHXRecHead.Offset)
            .Write(SHXRecHead.ContentLength)
        End With

        WriteMainHeaders()
        shpBW.Flush()
        shxBW.Flush()
        ' Date and time come from separate calls to Now and have no zero padding, so the time
        ' 9:05:03 is stored as 9:5:3.
        Dim ptDate As String = Month(Now).ToString & "-" & Now.Day.ToString & "-" & Year(Now).ToString
        Dim ptTime As String = Hour(Now).ToString & ":" & Minute(Now).ToString & ":" & Second(Now).ToString
        shpDBF.AddNew()
        shpDBF.Fields("ID").Value = ID
        shpDBF.Fields("USERID").Value = UserID
        shpDBF.Fields("LATITUDE").Value = Latitude
        shpDBF.Fields("LONGITUDE").Value = Longitude
        shpDBF.Fields("ALTITUDE").Value = Altitude
        shpDBF.Fields("SPEED").Value = Speed
        shpDBF.Fields("HEADING").Value = Heading
        shpDBF.Fields("DATE").Value = ptDate
        shpDBF.Fields("TIME").Value = ptTime
        shpDBF.Fields("GPSQUALITY").Value = GPSQuality

        shpDBF.Update()
        ' Closing and reopening puts the new record on disk before the method returns.
        CloseAndOpenSHPs()
    End Sub

End Class
