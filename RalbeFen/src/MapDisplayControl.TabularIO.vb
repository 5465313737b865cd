' Loads comma-separated text, dBase and MapInfo files into drawing layers on the map control,
' writes layer tables back out as CSV or dBase, and builds mask rasters from a value query on a
' raster layer. The CSV and dBase loaders each build a GK_DrawingLayer of points and a DataTable
' whose rows line up with those points, add the layer to DrawingCollection, clear its dirty flag
' and raise LayerAdded. Styling is kept in a file beside the data with the GKT_VAF extension:
' loaders check for it and apply it, or write a default or thematic one, and the CSV saver copies
' it next to a new output. The mask functions fill the shared _MaskRaster and _MaskedRaster
' fields. Option Compare Text makes the VB = comparisons of strings here case-insensitive.
Option Compare Text
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging

Partial Public Class MapDisplayControl
    Inherits System.Windows.Forms.UserControl

#Region "I/O_Functions"

#Region "CSV_Importer"

    ''' <summary>
    ''' Reads a comma-separated file line by line into a point layer and a keyed DataTable.
    ''' FieldNames and FieldDataTypes are paired by position and give the table columns in file
    ''' order; XCol and YCol index both those arrays and each split line. When the harvest source
    ''' columns are present, computed WetYield and DryYield columns are added and rows whose width
    ''' value is not above zero are dropped. After loading, styling comes from the attributes file
    ''' when one exists, otherwise a thematic style is written.
    ''' </summary>
    Public Sub LoadCSVFileAsPoints(ByVal Filename As String, ByVal FieldNames() As String, ByVal FieldDataTypes() As System.Type, ByVal DecPoints() As Integer, ByVal XCol As Integer, ByVal YCol As Integer, ByVal ZCol As Integer, ByVal HasHeader As Boolean) 'First and second param must match
        Dim LineText As String = Nothing
        Dim lineArr As Object()
        Dim LeInfo As New FileInfo(Filename)
        Dim i As Integer = 0
        Dim PointsDT As New DataTable(Filename)
        Dim X As Double
        Dim Y As Double
        Dim NewDrawLayer As New GK_DrawingLayer
        Dim StreamLength As Long
        Dim CurPosition As Long
        Dim CSStream As StreamReader
        Dim PointCol As String = ""
        Dim NewFeatureRow As DataRow
        Dim TmpCol As System.Type
        Dim Keys(0) As DataColumn
        NewDrawLayer.LayerName = Filename
        NewDrawLayer.LayerSource = Structures.LayerSource.TXTFile

        'Establish the Columns of the GK_DataTable
        For Each LeName In FieldNames
            ' Columns are added in FieldNames order, so a column index ci later matches both the
            ' field position in a line and FieldDataTypes(ci); the two arrays must be the same
            ' length for this indexing to hold.
            PointsDT.Columns.Add(FieldNames(i), FieldDataTypes(i))
            i += 1
        Next

        'Establish DryYield related vars
        Dim FN As String = System.IO.Path.GetFileNameWithoutExtension(Filename)
        ' The crop name is the file name's text before its first underscore; IndexUnli > 0 means a
        ' name that starts with an underscore or has none keeps the defaults of 60 and 13.5. For a
        ' file named Corn_North.csv the lookup key is Corn.
        Dim IndexUnli As Integer = FN.IndexOf("_", 0)
        Dim CropName As String
        Dim CropWeight As Single = 60
        Dim CropMoisture As Single = 13.5

        If IndexUnli > 0 Then
            CropName = FN.Substring(0, IndexUnli)
            If Not CropsTable Is Nothing Then
                ' Single quotes are doubled so the name can sit inside the quoted Select filter.
                ' Exactly one match supplies WeightPerUnit and DryMoisture; several matches only
                ' show a message and keep the defaults.
                Dim Rows() As DataRow = CropsTable.Select("CropName Like'" & CropName.Replace("'", "''") & "'")
                Dim CountCrops As Integer = Rows.Count()
                Dim RecordCount As Integer = Rows.GetLength(0)
                If Not RecordCount = 0 Then
                    If RecordCount = 1 Then
                        CropWeight = Rows(0).Item("WeightPerUnit")
                        CropMoisture = Rows(0).Item("DryMoisture")
                    ElseIf RecordCount > 1 Then
                        Windows.Forms.MessageBox.Show("More than one Crop Name found for '" & CropName & "'.")
                    End If
                End If
            End If
        End If

        ' Yield columns are built only when all three harvest source columns exist. Any WetYield
        ' or DryYield read from the file is removed first, so in this case the values are computed
        ' from the source fields rather than taken from the file.
        If PointsDT.Columns.Contains("FlowLbSec") And PointsDT.Columns.Contains("HarvestM") And PointsDT.Columns.Contains("DistTrav") Then
            If PointsDT.Columns.Contains("WetYield") Then
                PointsDT.Columns.Remove("WetYield")
            End If
            If PointsDT.Columns.Contains("DryYield") Then
                PointsDT.Columns.Remove("DryYield")
            End If
            Dim YieldExpression As String
            If PointsDT.Columns.Contains("SectW") Then '            Interval in milliseconds
                ' Worked trace with Interval 1000, FlowLbSec 10, CalFactor 100, DistTrav 60 and
                ' SectW 30: the mass term is 1 * 10 * 1 = 10, the area term is (60 * 360) / 144 =
                ' 150, and 10 / 150 * 43560 = 2904, which divided by a CropWeight of 60 gives
                ' 48.4. Interval and CalFactor are referenced but not created here, so FieldNames
                ' must supply them.
                YieldExpression = "(((((Interval/1000) * FlowLbSec)* (CalFactor/100)) / (((DistTrav * (SectW*12)) / 144))) * 43560) / " & CropWeight
                ' PointCol names the width column that later filters rows; it stays empty when no
                ' yield columns are built, which keeps every non-empty line.
                PointCol = "SectW"
            Else
                ' Without SectW the same formula takes its width term from EQCFG1Swa instead.
                YieldExpression = "(((((Interval/1000) * FlowLbSec)* (CalFactor/100)) / (((DistTrav * (EQCFG1Swa*12)) / 144))) * 43560) / " & CropWeight
                PointCol = "EQCFG1Swa"
            End If
            If Not PointsDT.Columns.Contains("WetYield") Then
                Dim YieldColumn As New DataColumn("WetYield", Type.GetType("System.Single"))
                YieldColumn.Expression = YieldExpression
                PointsDT.Columns.Add(YieldColumn)
            End If
            If Not PointsDT.Columns.Contains("DryYield") Then
                Dim DryYield As New DataColumn("DryYield", Type.GetType("System.Single"))
                ' CropMoisture is joined into the expression as text. With WetYield 48.4, HarvestM
                ' 20 and CropMoisture 13.5, DryYield is 48.4 * 80 / 86.5, about 44.76.
                YieldExpression = "(WetYield * (100-HarvestM) / (100-" & CropMoisture & ")) "
                DryYield.Expression = YieldExpression
                PointsDT.Columns.Add(DryYield)
            End If

        End If


        'Establish the FID column on the GK_DataTable
        Dim FIDCol As New System.Data.DataColumn
        ' GKT_IDX is the table's primary key and numbers kept rows from 1; its GKT_ prefix is what
        ' DataTable2CSV uses to leave it out of saved files.
        FIDCol.ColumnName = "GKT_IDX"
        FIDCol.DataType = System.Type.GetType("System.Int32")
        PointsDT.Columns.Add(FIDCol)
        'Specify the primary Key
        Keys(0) = FIDCol
        PointsDT.PrimaryKey = Keys

        Dim FIDCount As Integer
        If LeInfo.Exists Then 'File Exists
            ' Progress is shown over MapPicture for the whole read loop and closed once it ends.
            CommonFunctions.ShowProgress("Loading CSV File", Me.MapPicture)
            CSStream = LeInfo.OpenText
            StreamLength = CSStream.BaseStream.Length
            'Process Header Line
            If HasHeader Then
                ' The header line is discarded, not parsed; column names come only from
                ' FieldNames.
                CSStream.ReadLine()
            End If
            If HasHeader Then
                FIDCount = 1
            Else
                FIDCount = 1
            End If

            While Not CSStream.EndOfStream
                ' The position is taken before ReadLine, and because StreamReader reads ahead into
                ' a buffer, it moves in buffer-sized steps, so the percentage shown advances in
                ' jumps rather than per line.
                CurPosition = CSStream.BaseStream.Position
                LineText = Nothing
                LineText = CSStream.ReadLine
                ' Empty lines produce no row and no point but still update progress.
                If LineText <> "" Then
                    lineArr = LineText.Split(",")
                    ' Split gives one element per field; ReDim Preserve grows the array by one
                    ' slot, and that extra last slot receives the point number further down.
                    ReDim Preserve lineArr(lineArr.Length)

                    ' The coordinate fields are converted from text to Double implicitly; a
                    ' failure here is not inside the per-field Try.
                    X = lineArr(XCol)
                    Y = lineArr(YCol)

                    ' IsLatLon receives Y first and X second; ConvertGeotoUTM is called with the
                    ' zone in mUTMZone before X and Y are copied into the vertex.
                    If IsLatLon(Y, X) Then
                        ConvertGeotoUTM(X, Y, mUTMZone)
                    End If

                    Dim LePoint As New GK_Point
                    LePoint.Vertices = New Structures.PointZ(0) {}
                    With LePoint
                        .Vertices(0).X = X
                        .Vertices(0).Y = Y
                        .PointStyle = Structures.PointStyleEnum.Circle
                        ' Count + 1 is read before the point is added, so names run Point-1,
                        ' Point-2 and so on over kept points only, matching the GKT_IDX given to
                        ' the same row.
                        .ObjectName = "Point-" & NewDrawLayer.Count + 1
                        .ObjType = RalbeFen.Structures.DrawObjectType.Point
                    End With
                    lineArr(lineArr.GetUpperBound(0)) = NewDrawLayer.Count + 1
                    NewFeatureRow = PointsDT.NewRow
                    NewFeatureRow.BeginEdit()
                    Dim ci As Integer = 0
                    ' Each field is converted by its declared type; a conversion failure shows a
                    ' message naming the field, leaves that cell unset, and the loop goes on with
                    ' the next field. Types other than Single, Double, Int32 and String store 0.
                    For Each LeName In FieldNames
                        Try
                            TmpCol = FieldDataTypes(ci)
                            If TmpCol Is Type.GetType("System.Single") Then
                                If lineArr(ci) Is "" Then
                                    lineArr(ci) = 0
                                End If
                                NewFeatureRow.Item(ci) = Convert.ToSingle(lineArr(ci))
                            ElseIf TmpCol Is Type.GetType("System.Double") Then
                                If lineArr(ci) Is "" Then
                                    lineArr(ci) = 0
                                End If
                                NewFeatureRow.Item(ci) = Convert.ToDouble(lineArr(ci))
                            ElseIf TmpCol Is Type.GetType("System.Int32") Then
                                If lineArr(ci) Is "" Then
                                    lineArr(ci) = 0
                                End If
                                NewFeatureRow.Item(ci) = Convert.ToInt32(lineArr(ci))
                            ElseIf TmpCol Is Type.GetType("System.String") Then
                                If lineArr(ci) Is Nothing Then
                                    lineArr(ci) = ""
                                End If
                                Dim tmpstring As String = CStr(lineArr(ci))
                                'removing any unwanted quotes
                                If tmpstring.StartsWith("""") And tmpstring.EndsWith("""") Then
                                    NewFeatureRow.Item(ci) = tmpstring.Substring(1, tmpstring.Length - 2)
                                Else
                                    NewFeatureRow.Item(ci) = tmpstring
                                End If
                            Else
                                NewFeatureRow.Item(ci) = 0
                            End If

                        Catch ex As Exception
                            MessageBox.Show("Error Converting data field '" & LeName & "' in line number " & ci & vbCrLf & "Trying to Convert '" & lineArr(ci) & " to a " & FieldDataTypes(ci).ToString & ".", "Error Converting CSV.")
                        End Try

                        ci = ci + 1
                    Next
                    ' Without a width column every non-empty line becomes a row and a point; with
                    ' one, the row and point are kept only when that width is above zero, and
                    ' FIDCount advances only for kept rows, keeping GKT_IDX and the point names in
                    ' step.
                    If PointCol = "" Then
                        NewFeatureRow.Item("GKT_IDX") = FIDCount
                        NewFeatureRow.EndEdit()
                        PointsDT.Rows.Add(NewFeatureRow)
                        NewDrawLayer.Add(LePoint)
                        FIDCount = FIDCount + 1
                    Else
                        If NewFeatureRow.Item(PointCol) > 0 Then
                            NewFeatureRow.Item("GKT_IDX") = FIDCount
                            NewFeatureRow.EndEdit()
                            PointsDT.Rows.Add(NewFeatureRow)
                            NewDrawLayer.Add(LePoint)
                            FIDCount = FIDCount + 1
                        End If
                    End If

                End If
                ' Progress is the byte position before the line over the file length, times 100;
                ' at byte 1000 of a 2000-byte file this is 50. An empty file never enters the
                ' loop, so the length is not zero when divided.
                CommonFunctions.UpdateProgress("Loading CSV File", (CurPosition / StreamLength) * 100)
            End While
            CommonFunctions.CloseProgress()

            ' Defaults for a fresh CSV layer: fixed pixel-size points, with a world size stored
            ' for when world sizing is turned on.
            NewDrawLayer.PointFixedSize = 2
            NewDrawLayer.PointWorldSize = 10.0!
            NewDrawLayer.DrawWithWorldSize = False
            NewDrawLayer.LayerDataTable = PointsDT
            NewDrawLayer.LayerName = Filename
            NewDrawLayer.Visible = True
            NewDrawLayer.LayerSource = Structures.LayerSource.CSVFile
            DrawingCollection.Add(NewDrawLayer)
            ' The dirty flag is cleared after the layer is set up and added, so a just-loaded
            ' layer counts as unmodified.
            NewDrawLayer.IsDirty = False

            ' An existing attributes file is applied before scaling and before LayerAdded is
            ' raised, so listeners are notified after ApplyDrawAttributes has run.
            If New FileInfo(Path.ChangeExtension(Filename, "GKT_VAF")).Exists Then
                ApplyDrawAttributes(Filename)
            End If

            ' The view is fitted to the data extents only when no map scale has been set yet;
            ' otherwise the current view is kept.
            If Me.IsMapScaled = False Then
                Me.ScaleToExtents()
            End If


            RaiseEvent LayerAdded(Filename)
            CSStream.Close()


        End If

        ' With no attributes file, a thematic style on DryYield (or else Yield) is written out, with
        ' the coordinate columns the data tree reads back from it. The next load of this file
        ' therefore takes the Else branch and reuses that style.
        If Not New FileInfo(Path.ChangeExtension(Filename, ".GKT_VAF")).Exists Then
            ' Files with neither a DryYield nor a Yield column get no attributes file written
            ' here.
            If PointsDT.Columns.Contains("DryYield") Then
                Dim LeDrawAttributes As New DrawingAttributes
                LeDrawAttributes.DrawThematic = True
                LeDrawAttributes.ThematicColumn = "DryYield"
                ' The coordinate field names are taken from FieldNames by the same XCol and YCol
                ' indexes used to read each line.
                LeDrawAttributes.XCoordField = FieldNames(XCol)
                LeDrawAttributes.YCoordField = FieldNames(YCol)
                LeDrawAttributes.PointStyle = Structures.PointStyleEnum.Circle
                LeDrawAttributes.DrawWithWorldSize = True
                LeDrawAttributes.PointWorldSize = 10
                LeDrawAttributes.WriteToFile(Filename)

                ' The thematic dialog is not shown; it is only given the new layer and this
                ' control and asked to build equal intervals on the column with the default color
                ' table.
                Dim LeForm As New DialogThematicDrawing
                If Not NewDrawLayer Is Nothing Then
                    LeForm.SetInputLayer(NewDrawLayer, Me)
                End If
                LeForm.SetEqualInterval("DryYield", 20, 5, 40, CommonFunctions.mDefColorTable)
            ElseIf PointsDT.Columns.Contains("Yield") Then
                Dim LeDrawAttributes As New DrawingAttributes
                LeDrawAttributes.DrawThematic = True
                LeDrawAttributes.ThematicColumn = "Yield"
                LeDrawAttributes.XCoordField = FieldNames(XCol)
                LeDrawAttributes.YCoordField = FieldNames(YCol)
                LeDrawAttributes.PointStyle = Structures.PointStyleEnum.Circle
                LeDrawAttributes.DrawWithWorldSize = True
                LeDrawAttributes.PointWorldSize = 10
                LeDrawAttributes.WriteToFile(Filename)
                Dim LeForm As New DialogThematicDrawing
                If Not NewDrawLayer Is Nothing Then
                    LeForm.SetInputLayer(NewDrawLayer, Me)
                End If
                LeForm.SetEqualInterval("Yield", 20, 5, 40, CommonFunctions.mDefColorTable)
            End If
        Else
            ' An existing attributes file is read into a fresh DrawingAttributes and passed to
            ' ChangeDrawingAppearance for this layer.
            Dim myAttrs As New DrawingAttributes
            myAttrs.GetFromFile(Filename)
            ChangeDrawingAppearance(Filename, myAttrs, True)
        End If
    End Sub

    ''' <summary>
    ''' Saves a layer's table as CSV. SelItem2 is both the layer key and the path of its source
    ''' file. When saving to a different path, the source's attributes file is copied beside the
    ''' output; when saving over the source, the source is passed to WinAPI.Recycle before being
    ''' rewritten. The dirty flag is cleared whenever the layer is found.
    ''' </summary>
    Public Sub SaveLayerToCSV(ByVal SelItem2 As String, ByVal OutFileName As String)
        Dim LayerRef As GK_DrawingLayer = GetAccessToDrawing(SelItem2)
        If Not LayerRef Is Nothing Then
            Dim ResultsDT As DataTable = GetAccessToLayerDataTable(SelItem2)
            Dim tmpReader As System.IO.StreamReader
            Dim SourceStreamInfo As New IO.FileInfo(SelItem2)

            If SourceStreamInfo.Exists Then
                Dim sourceVafile As New IO.FileInfo(System.IO.Path.ChangeExtension(SelItem2, "GKT_VAF"))
                ' This parses as (SelItem2 = OutFileName) = False, so the copy happens only when
                ' the paths differ; under Option Compare Text, paths differing only in letter case
                ' count as equal.
                If SelItem2 = OutFileName = False Then
                    If sourceVafile.Exists Then
                        sourceVafile.CopyTo(System.IO.Path.ChangeExtension(OutFileName, "GKT_VAF"))
                    End If
                End If

                tmpReader = SourceStreamInfo.OpenText
                Dim tmpstring As String = tmpReader.ReadLine()
                Dim OneLiner() As String = tmpstring.Split(",")
                ' The reader is closed before the Recycle call, so this method holds no open
                ' handle on the source when it is passed on.
                tmpReader.Close()
                If SelItem2 = OutFileName Then
                    WinAPI.Recycle(SelItem2)
                End If
            End If
            If Not ResultsDT Is Nothing Then
                ' Written with a comma separator and a header row.
                DataTable2CSV(ResultsDT, OutFileName, ",", True)
            End If
            LayerRef.IsDirty = False
        End If
    End Sub

    ''' <summary>
    ''' Writes a DataTable as delimited text. Columns whose names start with GKT_ are never written,
    ''' and for harvest tables the computed WetYield and DryYield columns are left out too, so
    ''' reloading such a file through LoadCSVFileAsPoints rebuilds them from the source fields. The
    ''' output folder is created when missing.
    ''' </summary>
    Public Sub DataTable2CSV(ByVal table As System.Data.DataTable, ByVal filename As String, ByVal sepChar As String, ByVal WriteHeader As Boolean)

        Dim writer As System.IO.StreamWriter = Nothing
        Dim DirInfo As New IO.DirectoryInfo(IO.Path.GetDirectoryName(filename))
        If Not DirInfo.Exists Then
            DirInfo.Create()
        End If
        Dim WeHarvester As Boolean
        Dim MyOutColList As New List(Of String)
        ' WeHarvester needs the three harvest source columns, either width column and both yield
        ' columns; a table lacking any of these keeps WetYield and DryYield in the output.
        If (table.Columns.Contains("FlowLbSec") And
            table.Columns.Contains("HarvestM") And
            table.Columns.Contains("DistTrav") And
            (table.Columns.Contains("EQCFG1Swa") Or
             table.Columns.Contains("SectW"))) Then
            If (table.Columns.Contains("DryYield") And
                table.Columns.Contains("WetYield")) Then
                WeHarvester = True
            End If
        End If


        Try

            writer = New System.IO.StreamWriter(filename)
            'first write a line with the columns name
            Dim sep As String = ""
            Dim builder As New System.Text.StringBuilder
            For Each col As System.Data.DataColumn In table.Columns
                ' MyOutColList records the written columns in header order, and each row is
                ' written from that list, so row fields line up with the header whether or not the
                ' header itself is written.
                If col.ColumnName.StartsWith("GKT_") = False Then
                    If WeHarvester And (col.ColumnName = "DryYield" Or col.ColumnName = "WetYield") Then
                    Else
                        builder.Append(sep).Append(col.ColumnName)
                        MyOutColList.Add(col.ColumnName)
                        sep = sepChar
                    End If
                End If
            Next
            If WriteHeader Then
                writer.WriteLine(builder.ToString())
            End If

            '  Now write all the rows
            CommonFunctions.ShowProgress("Saving CSV File", Me.MapPicture)
            Dim i As Integer = 0
            Dim limit As Integer = 0
            limit = table.Rows.Count
            For Each row As System.Data.DataRow In table.Rows
                sep = ""
                builder = New System.Text.StringBuilder
                For Each coll In MyOutColList
                    ' Each value is appended in its default string form; a DBNull cell becomes an
                    ' empty field.
                    builder.Append(sep).Append(row(coll))
                    sep = sepChar
                Next
                writer.WriteLine(builder.ToString())
                i += 1
                ' i counts rows written so far, so the last update reports 100. An empty table
                ' never enters the loop, so limit is not zero when divided.
                CommonFunctions.UpdateProgress("Saving CSV File", (i / limit) * 100)
            Next
            CommonFunctions.CloseProgress()
        Finally
            ' Finally closes the writer whether or not writing throws; if the StreamWriter was
            ' never created it is still Nothing and is skipped.
            If Not writer Is Nothing Then
                writer.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Styles the layer keyed by FileName from its attributes file, or, when none exists, from a
    ''' default set that is first written to that file so later calls find it. Labels are styled
    ''' only when the label field differs from Notta, the value this method treats as no label
    ''' field.
    ''' </summary>
    Public Sub ApplyDrawAttributes(ByVal FileName As String)
        Dim mydraws As New DrawingAttributes
        Dim VAF_FileName As String = Path.ChangeExtension(FileName, ".GKT_VAF")
        Dim VafFile As New IO.FileInfo(VAF_FileName)
        If VafFile.Exists Then
            mydraws.GetFromFile(FileName)
        Else
            With mydraws
                Dim defLineColor As New Structures.RGBQuad
                Dim defFillColor As New Structures.RGBQuad
                Dim NewColor As New Structures.RGBQuad

                'Drawing Line Color
                defLineColor.Blue = 0
                ' Defaults: black outline, red fill, no polygon fill, no thematic drawing, labels
                ' off in black Arial, and point style and sizes from the CommonFunctions defaults.
                defLineColor.Red = 0
                defLineColor.Green = 0
                .DrawingLineColor = defLineColor

                'Fill Color
                defFillColor.Blue = 0
                defFillColor.Green = 0
                defFillColor.Red = 255
                .DrawingFillColor = defFillColor

                'Drawing Point Style
                .PointStyle = CommonFunctions.DefPointStyle

                'Drawing Line Width
                .DrawingLineWidth = 1

                'FillPolygons
                .FillPolygon = False

                'Drawing Thematically
                .DrawThematic = False
                ' Notta is the value this method treats as no column, both for the thematic column
                ' and for the label field checked at the end.
                .ThematicColumn = "Notta"

                .DrawLabels = False
                .LabelFont = "Arial"

                'Font Color
                NewColor.Red = 0
                NewColor.Green = 0
                NewColor.Blue = 0
                .LabelColor = NewColor

                .LabelSize = 50
                .LabelField = "Notta"
                .DrawWithWorldSize = CommonFunctions.DefPointSizeMode
                .DrawThematic = False
                .PointWorldSize = CommonFunctions.DefWorldPointSize
                .PointStyle = CommonFunctions.DefPointStyle
                .PointFixedSize = CommonFunctions.DefPixelPointSize
            End With
            ' The defaults are written before being applied, so the next call finds the file and
            ' takes the first branch.
            mydraws.WriteToFile(FileName)
            Me.ChangeDrawingAppearance(FileName, mydraws, True)
        End If
        Me.ChangeDrawingAppearance(FileName, mydraws, True)
        ' With the defaults built above this test is false, so only a file that names a real label
        ' field leads to label styling.
        If Not mydraws.LabelField = "Notta" Then
            Me.ChangeLabelAppearance(FileName, mydraws)
        End If
    End Sub
#End Region

#Region "dBase Loader"
    ''' <summary>
    ''' Loads a dBase table and places one point per row at the coordinate columns given, or, when
    ''' none are given, at columns found by name. Degree coordinates go through ConvertGeotoUTM.
    ''' Returns False only when no table is read; a table without usable coordinate columns returns
    ''' True with no layer added.
    ''' </summary>
    Public Function LoadDBFFileAsPoints(ByVal DBFFile As String, Optional ByVal YColumn As String = Nothing, Optional ByVal XColumn As String = Nothing, Optional ByVal ZColumn As String = Nothing) As Boolean
        'This will load a dbf file or shapefile attributes as a point objects.

        Dim LeLayer As New GK_DrawingLayer
        Dim mydb As New dBaseIV
        mydb.OpenDatabase(DBFFile)
        mydb.MoveFirst()
        LeLayer.LayerSource = Structures.LayerSource.DBFFile
        Dim LeDT As DataTable = mydb.GetDataTable(False)
        If Not LeDT Is Nothing Then
            Dim CoordsInDegrees As Boolean
            ' Detection runs only when all three column names are omitted. Names are matched by
            ' upper-cased substring, later columns overwrite earlier matches, and CoordsInDegrees
            ' follows the last LAT, LON, NORTH or EAST match. For columns LAT, LON, NORTHING,
            ' EASTING in that order, Y is NORTHING, X is EASTING and no conversion happens.
            ' Caller-given names leave CoordsInDegrees False, so they are never converted.
            If XColumn Is Nothing And YColumn Is Nothing And ZColumn Is Nothing Then
                For Each LeCol As DataColumn In LeDT.Columns
                    If LeCol.ColumnName.ToUpper.Contains("LAT") Then
                        YColumn = LeCol.ColumnName
                        CoordsInDegrees = True
                    End If
                    If LeCol.ColumnName.ToUpper.Contains("LON") Then
                        XColumn = LeCol.ColumnName
                        CoordsInDegrees = True
                    End If
                    If LeCol.ColumnName.ToUpper.Contains("NORTH") Then
                        YColumn = LeCol.ColumnName
                        CoordsInDegrees = False
                    End If
                    If LeCol.ColumnName.ToUpper.Contains("EAST") Then
                        XColumn = LeCol.ColumnName
                        CoordsInDegrees = False
                    End If
                    If LeCol.ColumnName.ToUpper.Contains("ALT") Then
                        ZColumn = LeCol.ColumnName
                    End If

                Next
            End If

            If (XColumn IsNot Nothing) And (YColumn IsNot Nothing) Then
                For Each LeRow As DataRow In LeDT.Rows

                    Dim NewPoint As Structures.PointZ
                    NewPoint.X = Convert.ToDouble(LeRow(XColumn))
                    NewPoint.Y = Convert.ToDouble(LeRow(YColumn))
                    NewPoint.Z = 0
                    If CoordsInDegrees Then
                        ConvertGeotoUTM(NewPoint, mUTMZone)
                    End If

                    ' Comparing a String to Nothing with = is also true for an empty string, so an
                    ' empty ZColumn is treated the same as none.
                    If ZColumn = Nothing Then
                        Dim TmpPoint As New GK_Point
                        TmpPoint.Vertices = New Structures.PointZ(0) {}

                        With TmpPoint
                            'Fill in Points With Vertex Array
                            .Vertices(0).X = NewPoint.X
                            .Vertices(0).Y = NewPoint.Y
                            .PointStyle = Structures.PointStyleEnum.Circle
                            ' Count + 1 before Add numbers the points from 1 in row order, one per
                            ' row, so point n matches the table's nth row.
                            .ObjectName = "Point-" & (LeLayer.Count + 1)
                            .ObjType = RalbeFen.Structures.DrawObjectType.Point
                        End With
                        LeLayer.Add(TmpPoint)
                    Else
                        Dim TmpPoint As New GK_Point
                        TmpPoint.Vertices = New Structures.PointZ(0) {}

                        With TmpPoint
                            'Fill in Points With Vertex Array
                            .Vertices(0).X = NewPoint.X
                            .Vertices(0).Y = NewPoint.Y
                            .Vertices(0).Z = Convert.ToDouble(LeRow(ZColumn))
                            .ObjectName = "Point-" & (LeLayer.Count + 1)
                            .PointStyle = Structures.PointStyleEnum.Circle
                            .ObjType = RalbeFen.Structures.DrawObjectType.Point
                        End With
                        LeLayer.Add(TmpPoint)
                    End If
                Next
                ' Unlike the CSV loader, dBase layers start drawn at world size.
                LeLayer.PointFixedSize = 1
                LeLayer.PointWorldSize = 10
                LeLayer.DrawWithWorldSize = True
                LeLayer.LayerDataTable = LeDT
                LeLayer.LayerName = DBFFile
                LeLayer.Visible = True
                LeLayer.LayerName = DBFFile
                Me.DrawingCollection.Add(LeLayer)
                RaiseEvent LayerAdded(DBFFile)
                LeLayer.IsDirty = False
                ' Styling runs after the layer is added and announced; with no attributes file for
                ' DBFFile, the defaults are written first.
                Me.ApplyDrawAttributes(DBFFile)

            End If
            Return True
        Else
            Return False

        End If


    End Function

    ''' <summary>
    ''' Writes a layer's table as a dBase file. When the output path is the existing source, the
    ''' source is passed to WinAPI.Recycle first; unlike the CSV saver, no attributes file is copied
    ''' and the dirty flag is left as it is.
    ''' </summary>
    Public Sub SaveLayerToDBF(ByVal SelItem2 As String, ByVal OutFileName As String)
        Dim mydb As New dBaseIV
        Dim ResultsDT As DataTable = GetAccessToLayerDataTable(SelItem2)
        Dim Vexists As New IO.FileInfo(SelItem2)
        ' Exists is checked so a missing source is not passed to Recycle; the path comparison is
        ' case-insensitive under Option Compare Text.
        If Vexists.Exists And SelItem2 = OutFileName Then
            WinAPI.Recycle(SelItem2)
        End If
        If Not ResultsDT Is Nothing Then
            mydb.SaveDataTableToDBaseIV(OutFileName, ResultsDT, True)
        End If

    End Sub

#End Region

#Region "MapInfo Functions"
    ''' <summary>
    ''' Reads a MapInfo file through MapInfoApi into a layer and returns 1 when a layer was
    ''' produced, 0 otherwise. If no scale has been set, the map is first scaled to extents; it is
    ''' redrawn either way before LayerAdded is raised.
    ''' </summary>
    Public Function LoadMapInfoFile(ByVal FileName As String) As Integer

        Dim ProgressForm As New frmProgress
        Dim MapInfoProcessor As New MapInfo.MapInfoApi

        ' The current UTM zone and a progress form are handed to the reader.
        Dim NewLayer As GK_DrawingLayer = MapInfoProcessor.ReadMapInfoFile(FileName, CommonFunctions.mUTMZone, ProgressForm)
        If Not NewLayer Is Nothing Then
            NewLayer.LayerName = FileName
            Me.DrawingCollection.Add(NewLayer)

            If Me.IsMapScaled = True Then
                'Here if we have something in there, then we do this.
                Me.DrawMap()
            Else
                Me.ScaleToExtents()
                Me.DrawMap()
            End If
            RaiseEvent LayerAdded(FileName)
            ProgressForm = Nothing
            NewLayer.IsDirty = False
            Return 1
        End If
        ProgressForm = Nothing
        Return 0

    End Function

#End Region
#End Region

#Region "Raster Mask"
    ''' <summary>
    ''' Builds two hidden copies of a raster layer from one query on its cell values: in _MaskRaster
    ''' a passing cell is black with value 0 and every other cell white with the null value, while
    ''' in _MaskedRaster a passing cell keeps its original palette index and every other cell is
    ''' white. Nodata cells never pass. Returns False when the name is not found in
    ''' RasterCollection.
    ''' </summary>
    Public Function CreateMaskRasterFromRasQuery(ByVal InputRaster As String, ByVal QueryValue As Double, ByVal QueryOperator As String) As Boolean
        'Prepare the newMask Raster, we base it upon the original raster source.
        _MaskRaster = Nothing
        _MaskedRaster = Nothing

        Dim LayerRef As GK_RasterLayer = RasterCollection(InputRaster)
        Dim Xpos As Integer
        Dim ypos As Integer
        Dim InputBitData As BitmapData
        Dim MaskBitData As BitmapData
        Dim MaskedBitData As BitmapData

        Dim CellVal As Double
        Dim LeVals As Double()

        Dim MaskColorIndex As Byte
        Dim MaskedColorIndex As Byte
        Dim RasterColorIndex As Byte
        Dim InputIndex As Integer
        Dim MaskIndex As Integer
        Dim MaskedIndex As Integer

        If Not LayerRef Is Nothing Then
            ' One 250th of the layer's value range is passed to the query evaluation with the
            ' value; for a raster spanning 0 to 500 this is 2.
            Dim QueryRange As Double = (LayerRef.MaxValue - LayerRef.MinValue) / 250
            _MaskRaster = CType(LayerRef.Clone, GK_RasterLayer)
            MaskRaster.LayerName = "Mask Raster"
            _MaskedRaster = CType(LayerRef.Clone, GK_RasterLayer)
            _MaskRaster.Visible = False
            _MaskedRaster.Visible = False
            _MaskRaster.TransparencyDisabled = True
            _MaskedRaster.TransparencyDisabled = True
            Dim RasterWidth As Integer = _MaskRaster.RasterWidth
            Dim RasterHeight As Integer = _MaskRaster.RasterHeight
            Dim UpperLeftY As Double = _MaskRaster.UpperLeftY
            Dim UpperLeftX As Double = _MaskRaster.UpperLeftX
            LeVals = LayerRef.ImageValues
            Dim XRes As Double = LayerRef.XResolution
            Dim YRes As Double = LayerRef.YResolution

            ' Each bitmap is locked as 8-bit indexed, so one byte is one pixel's palette index,
            ' and copied into a managed array; the arrays are edited and copied back before the
            ' bitmaps are unlocked, because Scan0 is only valid while locked.
            InputBitData = LayerRef.emBitmap.LockBits(New Rectangle(0, 0, RasterWidth, RasterHeight), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)
            Dim InScan0 As IntPtr = InputBitData.Scan0
            ' GDI+ pads each row to a multiple of 4 bytes, so Stride can exceed the width and the
            ' buffer size is Stride times Height.
            Dim InSize As Integer = InputBitData.Stride * InputBitData.Height
            Dim InPixels((InSize) - 1) As Byte
            Marshal.Copy(InScan0, InPixels, 0, InSize)

            MaskBitData = _MaskRaster.emBitmap.LockBits(New Rectangle(0, 0, RasterWidth, RasterHeight), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)
            Dim MaskScan0 As IntPtr = MaskBitData.Scan0
            Dim MaskSize As Integer = MaskBitData.Stride * MaskBitData.Height
            Dim MaskPixels((MaskSize) - 1) As Byte
            Marshal.Copy(MaskScan0, MaskPixels, 0, MaskSize)

            MaskedBitData = _MaskedRaster.emBitmap.LockBits(New Rectangle(0, 0, RasterWidth, RasterHeight), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)
            Dim MaskedScan0 As IntPtr = MaskedBitData.Scan0
            Dim MaskedSize As Integer = MaskedBitData.Stride * MaskedBitData.Height
            Dim MaskedPixels((MaskedSize) - 1) As Byte
            Marshal.Copy(MaskedScan0, MaskedPixels, 0, MaskedSize)

            'Now Read some pixels then!
            MaskRaster.RasterVals = New Single(_MaskRaster.RasterWidth - 1, _MaskRaster.RasterHeight - 1) {}
            For ypos = 0 To MaskBitData.Height - 1 Step 1
                'Stepping through the Pixels
                For Xpos = 0 To MaskedBitData.Width - 1 Step 1
                    ' Row-major offset with padding: for a 101-pixel-wide raster the stride is
                    ' 104, so pixel 5 on row 2 sits at 2 * 104 + 5 = 213. RasterVals, by contrast,
                    ' is indexed (x, y).
                    MaskIndex = (ypos * MaskBitData.Stride) + Xpos
                    MaskedIndex = (ypos * MaskedBitData.Stride) + Xpos
                    InputIndex = (ypos * InputBitData.Stride) + Xpos

                    RasterColorIndex = InPixels(InputIndex)

                    ' Any byte other than ByteNullVal is a palette index looked up in ImageValues
                    ' to get the cell's real value.
                    If RasterColorIndex = ByteNullVal Then      'in case the color is nodata
                        CellVal = SingleNullVal           'If nodata then it's undefined
                    Else
                        CellVal = LeVals(RasterColorIndex)
                    End If
                    If (CellVal = SingleNullVal) Then
                        'It's undefined, so make it White, non-masked
                        MaskColorIndex = 255        '255 white
                        MaskedColorIndex = 255     '255 white
                        _MaskRaster.RasterVals(Xpos, ypos) = SingleNullVal
                    ElseIf Evaluate1PartQueryExpression(CellVal, QueryRange, QueryOperator, QueryValue) Then
                        'It Test's TRUE, so make it Black on Mask Raster
                        MaskColorIndex = 0      'Black
                        ' The masked copy keeps the source palette index for passing cells, so
                        ' they draw in their original colors while all others are white.
                        MaskedColorIndex = RasterColorIndex     'Original Color
                        _MaskRaster.RasterVals(Xpos, ypos) = 0
                    Else
                        'It's FALSE, make it white
                        MaskColorIndex = 255        'White
                        MaskedColorIndex = 255     '255 white
                        _MaskRaster.RasterVals(Xpos, ypos) = SingleNullVal
                    End If
                    MaskPixels(MaskIndex) = MaskColorIndex
                    MaskedPixels(MaskedIndex) = MaskedColorIndex
                Next
            Next
            ' The input pixels are written back unchanged; only the two clones are altered.
            Marshal.Copy(InPixels, 0, InScan0, InSize)
            Marshal.Copy(MaskPixels, 0, MaskScan0, MaskSize)
            Marshal.Copy(MaskedPixels, 0, MaskedScan0, MaskedSize)

            LayerRef.emBitmap.UnlockBits(InputBitData)
            _MaskRaster.emBitmap.UnlockBits(MaskBitData)
            _MaskedRaster.emBitmap.UnlockBits(MaskedBitData)

            ' Both clones are rendered with DrawParam after their bitmaps are unlocked; they
            ' remain hidden because Visible was set False.
            _MaskRaster.DrawRaster(DrawParam)
            _MaskedRaster.DrawRaster(DrawParam)

            Return True
        Else

            Return False
        End If

    End Function
    ''' <summary>
    ''' Works like the one-condition version, but a cell passes according to
    ''' Evaluate2PartQueryExpression with two operator and value pairs, sharing the same range
    ''' fraction.
    ''' </summary>
    Public Function CreateMaskRasterFromRasQuery(ByVal InputRaster As String, ByVal QueryValue1 As Double, ByVal QueryOperator1 As String, ByVal QueryValue2 As Double, ByVal QueryOperator2 As String) As Boolean
        'Prepare the newMask Raster, we base it upon the original raster source.
        _MaskRaster = Nothing
        _MaskedRaster = Nothing

        Dim LayerRef As GK_RasterLayer = RasterCollection(InputRaster)
        Dim Xpos As Integer
        Dim ypos As Integer
        Dim InputBitData As BitmapData
        Dim MaskBitData As BitmapData
        Dim MaskedBitData As BitmapData

        Dim CellVal As Double
        Dim LeVals As Double()

        Dim MaskColorIndex As Byte
        Dim MaskedColorIndex As Byte
        Dim RasterColorIndex As Byte
        Dim InputIndex As Integer
        Dim MaskIndex As Integer
        Dim MaskedIndex As Integer

        If Not LayerRef Is Nothing Then
            ' The same value range divided by 250 is passed along with both conditions.
            Dim QueryRange As Double = (LayerRef.MaxValue - LayerRef.MinValue) / 250
            _MaskRaster = CType(LayerRef.Clone, GK_RasterLayer)
            _MaskedRaster = CType(LayerRef.Clone, GK_RasterLayer)
            _MaskRaster.Visible = False
            _MaskedRaster.Visible = False
            _MaskRaster.TransparencyDisabled = True
            _MaskedRaster.TransparencyDisabled = True
            Dim RasterWidth As Integer = _MaskRaster.RasterWidth
            Dim RasterHeight As Integer = _MaskRaster.RasterHeight
            Dim UpperLeftY As Double = _MaskRaster.UpperLeftY
            Dim UpperLeftX As Double = _MaskRaster.UpperLeftX
            LeVals = LayerRef.ImageValues
            Dim XRes As Double = LayerRef.XResolution
            Dim YRes As Double = LayerRef.YResolution

            InputBitData = LayerRef.emBitmap.LockBits(New Rectangle(0, 0, RasterWidth, RasterHeight), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)
            Dim InScan0 As IntPtr = InputBitData.Scan0
            Dim InSize As Integer = InputBitData.Stride * InputBitData.Height
            Dim InPixels((InSize) - 1) As Byte
            Marshal.Copy(InScan0, InPixels, 0, InSize)

            MaskBitData = _MaskRaster.emBitmap.LockBits(New Rectangle(0, 0, RasterWidth, RasterHeight), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)
            Dim MaskScan0 As IntPtr = MaskBitData.Scan0
            Dim MaskSize As Integer = MaskBitData.Stride * MaskBitData.Height
            Dim MaskPixels((MaskSize) - 1) As Byte
            Marshal.Copy(MaskScan0, MaskPixels, 0, MaskSize)

            MaskedBitData = _MaskedRaster.emBitmap.LockBits(New Rectangle(0, 0, RasterWidth, RasterHeight), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)
            Dim MaskedScan0 As IntPtr = MaskedBitData.Scan0
            Dim MaskedSize As Integer = MaskedBitData.Stride * MaskedBitData.Height
            Dim MaskedPixels((MaskedSize) - 1) As Byte
            Marshal.Copy(MaskedScan0, MaskedPixels, 0, MaskedSize)

            'Now Read some pixels then!
            MaskRaster.RasterVals = New Single(MaskRaster.RasterWidth - 1, MaskRaster.RasterHeight - 1) {}
            For ypos = 0 To MaskBitData.Height - 1 Step 1
                'Stepping through the Pixels
                For Xpos = 0 To MaskedBitData.Width - 1 Step 1
                    ' Each buffer is indexed by its own stride, with the same row-major offset as
                    ' the one-condition version.
                    MaskIndex = (ypos * MaskBitData.Stride) + Xpos
                    MaskedIndex = (ypos * MaskedBitData.Stride) + Xpos
                    InputIndex = (ypos * InputBitData.Stride) + Xpos

                    RasterColorIndex = InPixels(InputIndex)

                    ' A ByteNullVal pixel is nodata and stays white in both clones.
                    If RasterColorIndex = ByteNullVal Then      'in case the color is nodata
                        CellVal = SingleNullVal           'If nodata then it's undefined
                    Else
                        CellVal = LeVals(RasterColorIndex)
                    End If
                    If (CellVal = SingleNullVal) Then
                        'It's undefined, so make it White, non-masked
                        MaskColorIndex = 255        '255 white
                        MaskedColorIndex = 255     '255 white
                        _MaskRaster.RasterVals(Xpos, ypos) = SingleNullVal
                    ElseIf Evaluate2PartQueryExpression(CellVal, QueryRange, QueryOperator1, QueryValue1, QueryOperator2, QueryValue2) Then
                        'It Test's TRUE, so make it Black on Mask Raster
                        MaskColorIndex = 0      'Black
                        ' Passing cells keep their source palette index in the masked copy.
                        MaskedColorIndex = RasterColorIndex     'Original Color
                        _MaskRaster.RasterVals(Xpos, ypos) = 0
                    Else
                        'It's FALSE, make it white
                        MaskColorIndex = 255        'White
                        MaskedColorIndex = 255     '255 white
                        _MaskRaster.RasterVals(Xpos, ypos) = SingleNullVal
                    End If
                    MaskPixels(MaskIndex) = MaskColorIndex
                    MaskedPixels(MaskedIndex) = MaskedColorIndex
                Next
            Next
            ' The input buffer goes back unchanged, and all three copies happen before unlocking.
            Marshal.Copy(InPixels, 0, InScan0, InSize)
            Marshal.Copy(MaskPixels, 0, MaskScan0, MaskSize)
            Marshal.Copy(MaskedPixels, 0, MaskedScan0, MaskedSize)

            LayerRef.emBitmap.UnlockBits(InputBitData)
            _MaskRaster.emBitmap.UnlockBits(MaskBitData)
            _MaskedRaster.emBitmap.UnlockBits(MaskedBitData)

            ' Both clones are rendered with DrawParam and stay hidden.
            _MaskRaster.DrawRaster(DrawParam)
            _MaskedRaster.DrawRaster(DrawParam)

            Return True
        Else

            Return False
        End If

    End Function
#End Region

End Class
