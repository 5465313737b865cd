Option Compare Text

Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO
Imports NetTopologySuite.Operation.Union

''' <summary>
''' Exports loaded surfaces as a prescription shapefile (MapDisplayControl.UI_SaveRastersAsSHP,
''' UI_SaveRastersAsFODDSummary, and through frmExpRastersAsSHPWithMinMax
''' UI_SaveRastersAsSHPWithMinMax). Built on frmExpRastersAsBinaryFloatGrid: the user ticks the
''' surfaces, one of them as Master, names the product field of each, and picks the cell size and
''' the cell merge mode. MapDisplayControl.SaveRastersToFODDRxWKTPolys gives one square per
''' master cell with a rate per product; with a zone count above 0 the squares are grouped into
''' that many equal-interval classes of the master rate and each class is dissolved into one
''' polygon carrying its mean rates.
''' </summary>
Public Class frmExpRastersAsSHP
    ''' <summary>
    ''' Set by BuildArrays when exactly one row is ticked as Master, and read by Button1_Click; it
    ''' is cleared after each export attempt, so the next BuildArrays starts from no master.
    ''' </summary>
    Dim MasterFound As Boolean
    Dim RasterNames As List(Of String)
    Private MasterRaster As String
    ''' <summary>
    ''' ExportRasters and FieldNames are parallel: entry i of one is the surface and entry i of the
    ''' other is its product field, with the master always at index 0.
    ''' </summary>
    Private ExportRasters() As String
    Private FieldNames() As String
    Dim DT As New DataTable
    Dim CellMerge As MapDisplayControl.CellMergeMethod
    Private BoundMap As MapDisplayControl
    ''' <summary>
    ''' 0 means no zoning, so ExportRastersAsSHP writes one polygon per master cell.
    ''' </summary>
    Private _ExpSHPMaxZones As Integer = 0
    ''' <summary>
    ''' 0 keeps the resolution combo's default; a positive value replaces the combo text in Load.
    ''' </summary>
    Private _ExpSHPRes As Single = 0
    ''' <summary>
    ''' Lowest and highest rate per surface, set by frmExpRastersAsSHPWithMinMax.InitForm; Nothing
    ''' leaves the rates as read.
    ''' </summary>
    Protected MinMaxRates As Dictionary(Of String, Structures.MinMax)

    Property BoundMapControl() As MapDisplayControl
        Get
            Return BoundMap
        End Get
        Set(ByVal value As MapDisplayControl)
            BoundMap = value
        End Set
    End Property

    ''' <summary>
    ''' Read only in Load, where it presets nudMaxZones after being clamped to the control's range.
    ''' </summary>
    Property ExpSHPMaxZones() As Integer
        Get
            Return _ExpSHPMaxZones
        End Get
        Set(ByVal value As Integer)
            _ExpSHPMaxZones = value
        End Set
    End Property

    Property ExpSHPRes() As Single
        Get
            Return _ExpSHPRes
        End Get
        Set(ByVal value As Single)
            _ExpSHPRes = value
        End Set
    End Property

    Private Sub frmExpRastersAsSHP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Index 4 is "5", so output cells default to 5 units unless the caller gave a resolution.
        cmbResolution.SelectedIndex = 4
        If _ExpSHPRes > 0 Then cmbResolution.Text = _ExpSHPRes.ToString
        ' A negative value becomes 0 and a value above nudMaxZones.Maximum becomes that maximum.
        nudMaxZones.Value = Math.Max(0, Math.Min(CInt(nudMaxZones.Maximum), _ExpSHPMaxZones))
        ' Setting Checked raises radAverage_CheckedChanged, which makes Average the merge mode
        ' before any export.
        radAverage.Checked = True

        Label1.Text = "Below is a List of Surfaces that are currently Loaded in the Map." & vbCrLf & "Select the Surface that will be the Master and define the product (database field) name for each Surface that you have selected for output." & vbCrLf & "The Master Layer is the layer that defines the extents and the rate zones of the output SHP file. If there is no data in the master a polygon will not be created."

        ' BoundMapControl must be set before the form loads.
        RasterNames = BoundMap.GetDataRasterList()

        Dim dc As DataColumn = New DataColumn("Source", GetType(String))
        dc.MaxLength = 1024
        DT.Columns.Add(dc)
        dc = New DataColumn("DBFieldName", GetType(String))
        ' The 10-character limit on this column matches the length that the default names below
        ' are cut to.
        dc.MaxLength = 10
        DT.Columns.Add(dc)
        dc = New DataColumn("Export", GetType(Boolean))
        DT.Columns.Add(dc)
        dc = New DataColumn("Master", GetType(Boolean))
        DT.Columns.Add(dc)
        ' These columns exist only if InitForm set MinMaxRates before the form loaded.
        If MinMaxRates IsNot Nothing Then
            DT.Columns.Add(New DataColumn("MinRate", GetType(Single)))
            DT.Columns.Add(New DataColumn("MaxRate", GetType(Single)))
        End If

        If RasterNames IsNot Nothing Then
            Dim Temp As String
            For i As Integer = 0 To RasterNames.Count - 1
                Dim r As DataRow = DT.NewRow
                r("Source") = RasterNames.Item(i)
                Temp = System.IO.Path.GetFileNameWithoutExtension(RasterNames(i))
                ' For example, "North Field Yield" is cut to "North Fiel" and then becomes
                ' "North_Fiel"; spaces are replaced after the cut, so the length stays 10.
                If Temp.Length > 10 Then
                    Temp = Temp.Substring(0, 10)
                End If
                r("DBFieldName") = Temp.Replace(" ", "_")
                r("Export") = False
                r("Master") = False
                If MinMaxRates IsNot Nothing Then
                    Dim mm As Structures.MinMax
                    ' The limits are looked up by full layer name first and then by file name
                    ' without extension; a surface with neither keeps DBNull limits and is not
                    ' clamped.
                    If MinMaxRates.TryGetValue(RasterNames(i), mm) OrElse MinMaxRates.TryGetValue(System.IO.Path.GetFileNameWithoutExtension(RasterNames(i)), mm) Then
                        r("MinRate") = mm.MinAppRate
                        r("MaxRate") = mm.MaxAppRate
                    End If
                End If
                DT.Rows.Add(r)
            Next
        End If

        DataGrid1.DataSource = DT
        DataGrid1.Refresh()
    End Sub

    Private Sub BuildArrays()
        Dim TestCount As Integer
        For Each tempRow As DataRow In DT.Rows
            ' Only Export ticks are counted, so a master whose Export box is unticked does not
            ' make TestCount positive on its own.
            If tempRow.Item("Export") = True Then
                TestCount += 1
            End If
            If tempRow.Item("Master") = True Then
                If MasterFound = False Then
                    MasterFound = True
                    MasterRaster = tempRow.Item("Source")
                Else
                    MessageBox.Show("Only One Layer can be selected as a Master Layer")
                    MasterFound = False
                    Exit Sub
                End If
            End If
        Next

        If TestCount > 0 Then
            ' Slot 0 is kept for the master, and other ticked rasters are appended after it.
            ReDim ExportRasters(0)
            ReDim FieldNames(0)
            If MasterFound = True Then
                For Each tempRow As DataRow In DT.Rows
                    ' The master row goes into slot 0 wherever it sits in the grid, whether or not
                    ' its Export box is ticked.
                    If tempRow.Item("Source") = MasterRaster Then
                        ExportRasters(0) = MasterRaster
                        FieldNames(0) = tempRow.Item("DBFieldName")
                    ElseIf tempRow.Item("Export") = True Then
                        ' This grows each array by one: a length of 1 becomes an upper bound of 1,
                        ' so after two more surfaces the arrays are {master, a, b}.
                        ReDim Preserve ExportRasters(ExportRasters.Length)
                        ReDim Preserve FieldNames(FieldNames.Length)
                        ExportRasters(ExportRasters.GetUpperBound(0)) = tempRow.Item("Source")
                        FieldNames(FieldNames.GetUpperBound(0)) = tempRow.Item("DBFieldName")
                    End If
                Next
            Else
                MessageBox.Show("No Master Layer Selected!")
                Exit Sub
            End If
        Else
            MessageBox.Show("No Layers Selected for Export!")
            MasterFound = False
            Exit Sub
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim SaveDLG As SaveFileDialog = New SaveFileDialog
        BuildArrays()
        If MasterFound Then
            ' The cell size is parsed with the current culture, so combo text that is not a number
            ' throws here before the save dialog opens.
            Dim CellSize As Double = Convert.ToDouble(cmbResolution.Text)

            SaveDLG.Filter = "SHP files (*.shp)|*.shp"
            SaveDLG.AddExtension = True
            SaveDLG.InitialDirectory = IO.Path.GetDirectoryName(MasterRaster)
            SaveDLG.FileName = IO.Path.GetFileNameWithoutExtension(MasterRaster) & "-Rx"
            SaveDLG.OverwritePrompt = True
            If SaveDLG.ShowDialog = Windows.Forms.DialogResult.OK And SaveDLG.FileName <> "" Then
                Cursor = Cursors.WaitCursor
                ExportRastersAsSHP(ExportRasters, FieldNames, SaveDLG.FileName, CellSize, CInt(nudMaxZones.Value))
                Cursor = Cursors.Default
                ' The form closes only after a confirmed save; cancelling the dialog leaves it
                ' open with the selections intact.
                Me.Close()
            End If
            MasterFound = False
        End If
    End Sub

    ''' <summary>
    ''' Writes the prescription shapefile for the given surfaces (the master first) and loads it
    ''' in the map. Returns the number of polygons written.
    ''' </summary>
    Public Function ExportRastersAsSHP(ByVal LayerNames() As String, ByVal ProductNames() As String, ByVal SHPFileName As String, _
                                       ByVal CellSize As Double, ByVal MaxZones As Integer) As Integer
        Dim Products As New List(Of String)
        Dim WKTPolys As New List(Of String)
        Dim Rates As New List(Of List(Of Single))
        ' The same CellSize is passed for both axes, so cells are square; Rates comes back indexed
        ' by layer position and then by cell, in the same order as WKTPolys.
        BoundMap.SaveRastersToFODDRxWKTPolys(LayerNames, ProductNames, CellSize, CellSize, CellMerge, Products, WKTPolys, Rates)

        ' Rates outside a surface's lowest or highest rate are set to that limit.
        If MinMaxRates IsNot Nothing Then
            For p As Integer = 0 To LayerNames.GetUpperBound(0)
                For Each r As DataRow In DT.Rows
                    If r("Source") = LayerNames(p) AndAlso Not IsDBNull(r("MinRate")) AndAlso Not IsDBNull(r("MaxRate")) Then
                        Dim MinR As Single = r("MinRate"), MaxR As Single = r("MaxRate")
                        For c As Integer = 0 To Rates(p).Count - 1
                            ' With limits 50 and 200, a rate of 230 becomes 200 and a rate of 30
                            ' becomes 50.
                            Rates(p)(c) = Math.Max(MinR, Math.Min(MaxR, Rates(p)(c)))
                        Next
                    End If
                Next
            Next
        End If

        Dim Reader As New WKTReader
        Dim Cells As New List(Of Geometry)
        For Each w As String In WKTPolys
            Cells.Add(Reader.Read(w))
        Next

        ' Zone of each cell: equal intervals of the master rate, or one zone per cell.
        Dim ZoneOfCell(Cells.Count - 1) As Integer
        ' This defaults to one zone per cell, so zone c holds only cell c in the loop below.
        Dim ZoneCount As Integer = Cells.Count
        If MaxZones > 0 And Cells.Count > 0 Then
            Dim MinR As Single = Single.MaxValue, MaxR As Single = Single.MinValue
            ' Rates(0) belongs to the master because BuildArrays puts the master first, so zoning
            ' follows the master rate only.
            For Each v As Single In Rates(0)
                MinR = Math.Min(MinR, v) : MaxR = Math.Max(MaxR, v)
            Next
            ZoneCount = MaxZones
            For c As Integer = 0 To Cells.Count - 1
                If MaxR > MinR Then
                    ' With MinR 100, MaxR 200 and 4 zones, a rate of 150 gives Floor(2.0) = 2,
                    ' while 200 gives 4, which Math.Min brings down to the last zone, 3.
                    ZoneOfCell(c) = Math.Min(MaxZones - 1, CInt(Math.Floor((Rates(0)(c) - MinR) / (MaxR - MinR) * MaxZones)))
                Else
                    ' If every master rate is equal, all cells fall in zone 0, and the remaining
                    ' zones stay empty and are skipped below.
                    ZoneOfCell(c) = 0
                End If
            Next
        Else
            For c As Integer = 0 To Cells.Count - 1
                ZoneOfCell(c) = c
            Next
        End If

        Dim OutLayer As New GK_DrawingLayer(SHPFileName)
        OutLayer.LayerSource = Structures.LayerSource.SHPFile
        Dim OutData As New DataTable(SHPFileName)
        ' GKT_IDX links each attribute row to its polygon by position in the layer.
        OutData.Columns.Add("GKT_IDX")
        For Each p As String In Products
            OutData.Columns.Add(p, GetType(Double))
        Next
        OutLayer.LayerDataTable = OutData
        OutLayer.Visible = True

        For z As Integer = 0 To ZoneCount - 1
            Dim ZoneCells As New List(Of Geometry)
            Dim Sums(Products.Count - 1) As Double
            For c As Integer = 0 To Cells.Count - 1
                If ZoneOfCell(c) = z Then
                    ZoneCells.Add(Cells(c))
                    For p As Integer = 0 To Products.Count - 1
                        Sums(p) += Rates(p)(c)
                    Next
                End If
            Next
            ' An empty zone writes no polygon, so the result can have fewer polygons than
            ' MaxZones.
            If ZoneCells.Count = 0 Then Continue For
            Dim ZoneGeom As Geometry = ZoneCells(0)
            ' UnaryUnionOp dissolves the touching squares of a zone; the result can be a
            ' MultiPolygon or have holes, which GeometryToGKPolygon handles.
            If ZoneCells.Count > 1 Then ZoneGeom = UnaryUnionOp.Union(ZoneCells)
            Dim Obj As GK_DrawingObject = GeometryToGKPolygon(ZoneGeom)
            Obj.Parent = OutLayer.LayerName
            OutLayer.Add(Obj)
            Dim DR As DataRow = OutData.NewRow
            ' Read after Add, so the value is the 1-based position of the polygon just added.
            DR.Item("GKT_IDX") = OutLayer.Count
            For p As Integer = 0 To Products.Count - 1
                ' Each product's value is the mean over the zone's cells, rounded to two decimals;
                ' for example, rates 70, 80, 75 and 75 give 75.
                DR.Item(Products(p)) = Math.Round(Sums(p) / ZoneCells.Count, 2)
            Next
            OutData.Rows.Add(DR)
        Next

        ' A layer of this name from an earlier export goes first: the map finds layers by name.
        BoundMap.RemoveLayer(OutLayer.LayerName)
        BoundMap.AddDrawingLayer(OutLayer)
        ' The layer name is the chosen path, so the shapefile is written where the user saved it.
        BoundMap.SaveLayerAsSHP(OutLayer.LayerName, OutLayer.LayerName, False, False)
        BoundMap.DrawMap()
        ' The return value counts polygons written, which is ZoneCount minus any empty zones.
        Return OutLayer.Count
    End Function

    ''' <summary>
    ''' A polygon with no holes becomes a GK_Polygon; anything else a GK_PolyPolygon with every
    ''' ring (shells and holes) as a part, NumPointsPerPoly holding each part's first vertex.
    ''' </summary>
    Private Function GeometryToGKPolygon(ByVal Geom As Geometry) As GK_DrawingObject
        Dim Rings As New List(Of Coordinate())
        ' NumGeometries is 1 for a Polygon and the part count for a MultiPolygon, so both kinds
        ' pass through the same loop.
        For g As Integer = 0 To Geom.NumGeometries - 1
            Dim Poly As Polygon = TryCast(Geom.GetGeometryN(g), Polygon)
            ' Parts that are not polygons, such as lines left by the union, are dropped.
            If Poly Is Nothing Then Continue For
            Rings.Add(Poly.ExteriorRing.Coordinates)
            For h As Integer = 0 To Poly.NumInteriorRings - 1
                Rings.Add(Poly.GetInteriorRingN(h).Coordinates)
            Next
        Next
        Dim Verts As New List(Of Structures.PointZ)
        Dim Starts As New List(Of Integer)
        For Each Ring As Coordinate() In Rings
            ' Each entry is the index in Verts where a ring begins, for example {0, 5, 10} for
            ' three five-point rings.
            Starts.Add(Verts.Count)
            For Each c As Coordinate In Ring
                Dim pt As Structures.PointZ
                pt.X = c.X
                pt.Y = c.Y
                ' The cells' WKT is in lat/lon (GK_Polygon.GetOpenGIS_WKT): back to the map's UTM.
                CommonFunctions.ConvertGeotoUTM(pt, CommonFunctions.mUTMZone)
                Verts.Add(pt)
            Next
        Next
        ' One ring means a single polygon without holes; any hole or second part goes to the
        ' multi-part branch, whose rings keep their orientation from the union.
        If Rings.Count = 1 Then
            Dim GPoly As New GK_Polygon
            GPoly.ObjType = Structures.DrawObjectType.Polygon
            GPoly.Vertices = Verts.ToArray
            GPoly.CalcDrawingObjectExtents()
            ' Shapefile polygons run clockwise, which gives a positive area here.
            If GPoly.Area < 0 Then Array.Reverse(GPoly.Vertices)
            Return GPoly
        End If
        Dim GPolyPoly As New GK_PolyPolygon
        GPolyPoly.ObjType = Structures.DrawObjectType.PolyPolygon
        GPolyPoly.Vertices = Verts.ToArray
        GPolyPoly.NumPointsPerPoly = Starts.ToArray
        GPolyPoly.CalcDrawingObjectExtents()
        Return GPolyPoly
    End Function

    ''' <summary>
    ''' Each of these handlers sets the merge mode passed to SaveRastersToFODDRxWKTPolys in
    ''' ExportRastersAsSHP.
    ''' </summary>
    Private Sub radAverage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radAverage.CheckedChanged
        CellMerge = MapDisplayControl.CellMergeMethod.Average
    End Sub

    Private Sub radMinimum_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radMinimum.CheckedChanged
        CellMerge = MapDisplayControl.CellMergeMethod.Minimum
    End Sub

    Private Sub radMaximum_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radMaximum.CheckedChanged
        CellMerge = MapDisplayControl.CellMergeMethod.Maximum
    End Sub
End Class
