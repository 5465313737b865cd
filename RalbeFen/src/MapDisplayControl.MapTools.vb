Imports System.Drawing.Imaging

''' <summary>
''' Members of the map that the other parts of the library call (view fitting, map math,
''' histogram, raster equalize, point tools) and the GPS cursor routines that Position uses.
''' </summary>
Partial Public Class MapDisplayControl

#Region "View"
    ''' <summary>
    ''' Fits the view to the world rectangle (left, top, right, bottom in map units). With
    ''' KeepAspectRatio the rectangle is centred and fitted whole with one scale for both axes;
    ''' otherwise it is shown as given. The view goes through ScaleMapDisplay, so the licence check
    ''' applies. RedrawMap draws the map after the change.
    ''' </summary>
    Public Sub ScaleMapToRectangle(ByVal Left As Double, ByVal Top As Double, ByVal Right As Double, ByVal Bottom As Double, ByVal KeepAspectRatio As Boolean, ByVal RedrawMap As Boolean)
        Dim Width As Double = Math.Abs(Right - Left)
        Dim Height As Double = Math.Abs(Top - Bottom)
        Dim ScaleLeft As Double = Math.Min(Left, Right)
        Dim ScaleTop As Double = Math.Max(Top, Bottom)

        If Width = 0 Or Height = 0 Or GraphicsWidth < 1 Or GraphicsHeight < 1 Then Exit Sub

        If KeepAspectRatio Then
            Dim PixPerUnit As Double = Math.Min(GraphicsWidth / Width, GraphicsHeight / Height)
            Dim CenterX As Double = ScaleLeft + Width / 2
            Dim CenterY As Double = ScaleTop - Height / 2
            Width = GraphicsWidth / PixPerUnit
            Height = GraphicsHeight / PixPerUnit
            ScaleLeft = CenterX - Width / 2
            ScaleTop = CenterY + Height / 2
        End If

        ScaleMapDisplay(ScaleLeft, ScaleTop, Width, Height)

        If RedrawMap Then DrawMap()
    End Sub
#End Region

#Region "Map Math"
    ''' <summary>
    ''' Opens the single-raster map math window on this map, the current data extents and the
    ''' given field folder (where the results are written).
    ''' </summary>
    Public Sub RunMapMathSng(ByVal CurrentFieldFolder As String)
        Dim MathForm As New frmMapMathSng
        MathForm.BoundMapControl = Me
        MathForm.MapExtents = GetExtents()
        MathForm.InitForm(CurrentFieldFolder)
        MathForm.Show()
    End Sub

    ''' <summary>
    ''' Opens the multi-raster map math window, as RunMapMathSng.
    ''' </summary>
    Public Sub RunMapMathMult(ByVal CurrentFieldFolder As String)
        Dim MathForm As New frmMapMathMult
        MathForm.BoundMapControl = Me
        MathForm.MapExtents = GetExtents()
        MathForm.InitForm(CurrentFieldFolder)
        MathForm.Show()
    End Sub

    ''' <summary>
    ''' Runs a saved map math script DLL on the rasters of this map.
    ''' </summary>
    Public Sub RunQuickScript(ByVal DllName As String)
        Dim Script As New QuickScriptClass
        Script.BoundMapControl = Me
        Script.MapExtents = GetExtents()
        Script.LoadQuickScript(DllName)
        Script.RunMapMath()
    End Sub
#End Region

#Region "Raster display"
    ''' <summary>
    ''' Draws the raster's histogram: one bar per colour class in the class colour, scaled to the
    ''' largest class. An unknown layer gives Nothing.
    ''' </summary>
    Public Function BuildHistogramBitmap(ByVal LayerName As String, ByVal Width As Integer, ByVal Height As Integer) As Bitmap
        Dim rl As GK_RasterLayer = RasterCollection(LayerName)
        If rl Is Nothing Or Width < 1 Or Height < 1 Then Return Nothing

        Dim Hist As HistogramData = rl.HistogramData
        Dim HistBmp As New Bitmap(Width, Height, PixelFormat.Format32bppArgb)
        Dim G As Graphics = Graphics.FromImage(HistBmp)
        G.Clear(Color.White)

        If Hist.Classes IsNot Nothing AndAlso Hist.LargestClassCount > 0 Then
            ' Entry 255 is the no-data colour, so classes 0 to 254 are drawn.
            Dim BarWidth As Single = Convert.ToSingle(Width / 255)
            For I As Integer = 0 To 254
                Dim BarHeight As Single = Convert.ToSingle(Hist.Classes(I) / Hist.LargestClassCount * (Height - 1))
                If BarHeight > 0 Then
                    Dim BarColor As Color = Color.Black
                    If Hist.ColorTable IsNot Nothing Then BarColor = Color.FromArgb(255, Color.FromArgb(Hist.ColorTable(I)))
                    Using BarBrush As New SolidBrush(BarColor)
                        G.FillRectangle(BarBrush, I * BarWidth, Height - BarHeight, Math.Max(BarWidth, 1), BarHeight)
                    End Using
                End If
            Next
        End If
        G.DrawRectangle(Pens.Black, 0, 0, Width - 1, Height - 1)
        G.Dispose()
        Return HistBmp
    End Function

    ''' <summary>
    ''' Histogram equalization of an image layer's display bitmap (24 or 32 bit), each colour band
    ''' on its own, then a redraw. Other pixel formats are left as they are.
    ''' </summary>
    Public Sub RasterEqualize(ByVal LayerName As String)
        Dim rl As GK_RasterLayer = RasterCollection(LayerName)
        If rl Is Nothing OrElse rl.emBitmap Is Nothing Then Exit Sub
        Dim Bmp As Bitmap = rl.emBitmap
        Dim BytesPerPixel As Integer
        Select Case Bmp.PixelFormat
            Case PixelFormat.Format24bppRgb : BytesPerPixel = 3
            Case PixelFormat.Format32bppArgb, PixelFormat.Format32bppRgb, PixelFormat.Format32bppPArgb : BytesPerPixel = 4
            Case Else
                MessageBox.Show("Equalize is only supported for RGB images")
                Exit Sub
        End Select

        Dim Rect As New Rectangle(0, 0, Bmp.Width, Bmp.Height)
        Dim BmpData As BitmapData = Bmp.LockBits(Rect, ImageLockMode.ReadWrite, Bmp.PixelFormat)
        Dim Bytes(BmpData.Stride * Bmp.Height - 1) As Byte
        Runtime.InteropServices.Marshal.Copy(BmpData.Scan0, Bytes, 0, Bytes.Length)

        For Band As Integer = 0 To 2
            Dim Hist(255) As Long
            Dim Total As Long = 0
            For Y As Integer = 0 To Bmp.Height - 1
                Dim RowStart As Integer = Y * BmpData.Stride
                For X As Integer = 0 To Bmp.Width - 1
                    Hist(Bytes(RowStart + X * BytesPerPixel + Band)) += 1
                Next
            Next
            Total = CLng(Bmp.Width) * Bmp.Height
            ' Cumulative distribution mapped back onto 0..255.
            Dim Lut(255) As Byte
            Dim Cum As Long = 0
            Dim CumMin As Long = -1
            For I As Integer = 0 To 255
                Cum += Hist(I)
                If CumMin < 0 And Hist(I) > 0 Then CumMin = Cum
                If Total - CumMin > 0 Then
                    Lut(I) = CByte(Math.Max(0, Math.Min(255, Math.Round((Cum - CumMin) / (Total - CumMin) * 255))))
                Else
                    Lut(I) = CByte(I)
                End If
            Next
            For Y As Integer = 0 To Bmp.Height - 1
                Dim RowStart As Integer = Y * BmpData.Stride
                For X As Integer = 0 To Bmp.Width - 1
                    Dim Idx As Integer = RowStart + X * BytesPerPixel + Band
                    Bytes(Idx) = Lut(Bytes(Idx))
                Next
            Next
        Next

        Runtime.InteropServices.Marshal.Copy(Bytes, 0, BmpData.Scan0, Bytes.Length)
        Bmp.UnlockBits(BmpData)
        rl.IsDirty = True
        DrawMap()
    End Sub
#End Region

#Region "Point layer tools"
    ''' <summary>
    ''' Joins the points of a point layer, in their order, into polylines; a gap longer than
    ''' BreakDistance (map units) between two points starts a new line. The lines are saved as the
    ''' shapefile NewLayerName and stay loaded under that name.
    ''' </summary>
    Public Sub ConvertPointSHPToLines(ByVal PointLayerName As String, ByVal NewLayerName As String, ByVal BreakDistance As Single)
        Dim PointLayer As GK_DrawingLayer = DrawingCollection(PointLayerName)
        If PointLayer Is Nothing Then Exit Sub

        If DrawingCollection(NewLayerName) IsNot Nothing Then RemoveLayer(NewLayerName)
        AddDrawingLayer(NewLayerName)
        Dim LineLayer As GK_DrawingLayer = DrawingCollection(NewLayerName)
        LineLayer.LayerDataTable.Columns.Add("LINE_ID", GetType(Integer))
        LineLayer.LayerDataTable.Columns.Add("NUM_PTS", GetType(Integer))

        Dim CurrLine As New List(Of PointZ)
        For Each PtObj As GK_DrawingObject In PointLayer
            If PtObj.Vertices Is Nothing OrElse PtObj.Vertices.Length = 0 Then Continue For
            Dim Pt As PointZ = PtObj.Vertices(0)
            If CurrLine.Count > 0 AndAlso DistancePythag(CurrLine(CurrLine.Count - 1), Pt) > BreakDistance Then
                AddLineFromPoints(LineLayer, CurrLine)
                CurrLine = New List(Of PointZ)
            End If
            CurrLine.Add(Pt)
        Next
        AddLineFromPoints(LineLayer, CurrLine)

        SaveLayerAsSHP(NewLayerName, NewLayerName, True)
    End Sub

    'Adds one polyline (two points or more) and its table row to the layer
    Private Sub AddLineFromPoints(ByVal LineLayer As GK_DrawingLayer, ByVal Points As List(Of PointZ))
        If Points.Count < 2 Then Exit Sub
        If AddPolyLine(LineLayer.LayerName, Points.ToArray, LineLayer.DefaultLineColor, LineLayer.DefaultFillColor, LineLayer.DefaultLineWidth) >= 0 Then
            LineLayer.LayerDataTable.Rows.Add(LineLayer.Count - 1, Points.Count)
        End If
    End Sub

    ''' <summary>
    ''' Asks (DialogPointOffsetByHead) for a heading column, or to take the heading from the point
    ''' order, and a distance in feet, then moves every point of the layer that distance along its
    ''' heading (the opposite way with InverseHeading). The layer is marked changed and redrawn.
    ''' </summary>
    Public Sub AdjustPointOffsetByHeading(ByVal LayerName As String)
        Dim PtLayer As GK_DrawingLayer = DrawingCollection(LayerName)
        If PtLayer Is Nothing Then Exit Sub

        Dim Fields As New List(Of String)
        If PtLayer.LayerDataTable IsNot Nothing Then
            For Each Col As DataColumn In PtLayer.LayerDataTable.Columns
                Fields.Add(Col.ColumnName)
            Next
        End If

        Dim OffsetForm As New DialogPointOffsetByHead
        OffsetForm.InitForm(Fields.ToArray)
        If OffsetForm.ShowDialog() <> DialogResult.OK Then Exit Sub

        Dim Opts As PointOffSetData = CommonFunctions.TempPtOffsetData
        Dim Count As Integer = PtLayer.Count
        ' Headings come first, from the original positions, so moved points don't change them.
        Dim Headings(Count - 1) As Double
        For I As Integer = 0 To Count - 1
            If Opts.CalculateHeading Then
                Dim FromIdx As Integer = Math.Max(I - 1, 0)
                Dim ToIdx As Integer = Math.Min(I + 1, Count - 1)
                If I = 0 Then ToIdx = Math.Min(1, Count - 1)
                Headings(I) = CalcBearingUTMCoord(PtLayer(FromIdx).Vertices(0).X, PtLayer(FromIdx).Vertices(0).Y, PtLayer(ToIdx).Vertices(0).X, PtLayer(ToIdx).Vertices(0).Y)
            ElseIf PtLayer.LayerDataTable IsNot Nothing AndAlso PtLayer.LayerDataTable.Columns.Contains(Opts.HeadingField) Then
                Dim HeadVal As Object = PtLayer.LayerDataTable.Rows(I)(Opts.HeadingField)
                If HeadVal IsNot DBNull.Value AndAlso IsNumeric(HeadVal) Then Headings(I) = CDbl(HeadVal)
            End If
            If Opts.InverseHeading Then Headings(I) += 180
        Next

        For I As Integer = 0 To Count - 1
            Dim V As PointZ() = PtLayer(I).Vertices
            If V Is Nothing Then Continue For
            For J As Integer = 0 To V.Length - 1
                CalcOffsetPosUTM(V(J).Y, V(J).X, Opts.OffsetDistFeet, 0, Headings(I), V(J).Y, V(J).X)
            Next
            PtLayer(I).CalcDrawingObjectExtents()
        Next
        PtLayer.IsDirty = True
        DrawMap()
    End Sub
#End Region

#Region "GPS Cursor"
    ''' <summary>
    ''' Shows the GPS cursor at the position (UTM). When the position lies off the view, the view
    ''' follows as GPSIndMovingOffScreenOperation says, unless PreventMapPanFromGPS is set. The map
    ''' drawn by DrawMap is restored first (so the last cursor goes), then the objects queued by
    ''' ItemsToDrawOnCursorMove are drawn into it for good, then the cursor icon is drawn on top. A map
    ''' not scaled yet (nothing loaded) is first scaled around the position.
    ''' </summary>
    Private Sub DrawGPSIndicatorPositon(ByVal Northing As Double, ByVal Easting As Double)
        If Not mIsMapScaled Then
            ScaleToExtents()
            If mIsMapScaled Then DrawMap()
        End If
        If Not mIsMapScaled Or OSB Is Nothing Then Exit Sub

        Dim ScrPt As Point = ConvertToScreenCoord(Easting, Northing, DrawParam)
        If (ScrPt.X < 0 Or ScrPt.Y < 0 Or ScrPt.X > GraphicsWidth Or ScrPt.Y > GraphicsHeight) And Not _PreventMapPanFromGPS Then
            Select Case _GPSIndMovingOffscreenOp
                Case Structures.MovingOffScreenOp.PanMap
                    Pan(Northing, Easting)
                Case Structures.MovingOffScreenOp.ZoomToExtentsOfMap
                    ScaleToExtents()
                    DrawMap()
                Case Structures.MovingOffScreenOp.ZoomToExtentsOfLayer
                    ZoomToLayer(mActiveLayer)
                    DrawMap()
            End Select
            ScrPt = ConvertToScreenCoord(Easting, Northing, DrawParam)
        End If

        OSG = Graphics.FromImage(OSB)
        DrawParam.DestGraphics = OSG
        OSG.DrawImage(TempScreenBitmap, 0, 0)

        ' New objects (e.g. yield points) queued since the last fix join the map image.
        If _ItemsToDrawOnCursorMoveLayer.Count > 0 Then
            For L As Integer = 0 To _ItemsToDrawOnCursorMoveLayer.Count - 1
                Dim QLayer As GK_DrawingLayer = DrawingCollection(_ItemsToDrawOnCursorMoveLayer(L))
                If QLayer IsNot Nothing AndAlso QLayer.Visible Then
                    For Each Idx As Integer In _ItemsToDrawOnCursorMoveList(L)
                        If Idx >= 0 And Idx < QLayer.Count Then QLayer(Idx).Draw(DrawParam)
                    Next
                End If
            Next
            _ItemsToDrawOnCursorMoveLayer.Clear()
            _ItemsToDrawOnCursorMoveList.Clear()
            TempRedraw.DrawImage(OSB, 0, 0)
        End If

        Dim Heading As Single = 0
        If CurrPos IsNot Nothing Then Heading = CurrPos.Heading
        ' The icon comes without alpha (32bppRgb); an ARGB copy lets its white background be left out.
        Using Src As Image = GPSCurs.GetIcon(Heading), Icon As New Bitmap(Src)
            Icon.MakeTransparent(Color.White)
            OSG.DrawImage(Icon, ScrPt.X - Icon.Width \ 2, ScrPt.Y - Icon.Height \ 2)
        End Using

        MapPicture.Image = OSB
        MapPicture.Invalidate()
    End Sub

    ''' <summary>
    ''' The GPS cursor with one boom drawn across the heading, behind the receiver by the offset.
    ''' </summary>
    Private Sub DrawBoomsAndGPSCursor(ByVal Lat As Double, ByVal Lon As Double, ByVal BoomWidthsFeet() As Single, ByVal BoomOffsetHeading As Single, ByVal BoomOffsetDistance As Single)
        DrawGPSIndicatorPositon(CurrPos.GPSNorthing, CurrPos.GPSEasting)
        If Not mIsMapScaled Or BoomWidthsFeet Is Nothing OrElse BoomWidthsFeet.Length = 0 Then Exit Sub
        DrawBoom(GetBoomLines(Lat, Lon, BoomWidthsFeet, BoomOffsetHeading, BoomOffsetDistance), Color.Red)
        MapPicture.Invalidate()
    End Sub

    ''' <summary>
    ''' The GPS cursor with the two spray booms of a GPM sprayer, the first at the first offset
    ''' distance (BoomWidthsFeet(0)) and the second at the last (BoomWidthsFeet(1) when given). The
    ''' boom in front is drawn last so it stays on top.
    ''' </summary>
    Private Sub DrawGPMSprayBoomsAndGPSCursor(ByVal Lat As Double, ByVal Lon As Double, ByVal BoomWidthsFeet() As Single, ByVal BoomOffsetHeading As Single, ByVal BoomOffsetDistanceFirst As Single, ByVal BoomOffsetDistanceLast As Single)
        DrawGPSIndicatorPositon(CurrPos.GPSNorthing, CurrPos.GPSEasting)
        If Not mIsMapScaled Or BoomWidthsFeet Is Nothing OrElse BoomWidthsFeet.Length = 0 Then Exit Sub
        Dim SecondWidth() As Single = {BoomWidthsFeet(Math.Min(1, BoomWidthsFeet.Length - 1))}
        Dim Boom1 As List(Of Point) = GetBoomLines(Lat, Lon, BoomWidthsFeet, BoomOffsetHeading, BoomOffsetDistanceFirst)
        Dim Boom2 As List(Of Point) = GetBoomLines(Lat, Lon, SecondWidth, BoomOffsetHeading, BoomOffsetDistanceLast)
        If _SprayBoom1IsInFront Then
            DrawBoom(Boom2, Color.Blue) : DrawBoom(Boom1, Color.Red)
        Else
            DrawBoom(Boom1, Color.Red) : DrawBoom(Boom2, Color.Blue)
        End If
        MapPicture.Invalidate()
    End Sub

    'Draws a boom from GetBoomLines: the link from the receiver and the boom from end to end
    Private Sub DrawBoom(ByVal BoomPts As List(Of Point), ByVal BoomColor As Color)
        Using BoomPen As New Pen(BoomColor, 3), LinkPen As New Pen(Color.Black, 1)
            OSG.DrawLine(LinkPen, BoomPts(0), BoomPts(1))
            OSG.DrawLine(BoomPen, BoomPts(2), BoomPts(3))
        End Using
    End Sub
#End Region

#Region "Yield sites and raster queries"
    ' Shows the sites of a binary yield file (.BYF) as a point layer named after the file, with the
    ' site fields in its table, coloured by flow in NumberOfZones equal intervals from MinimumVal to
    ' MaximumVal (ColorTableName, or the default table when empty). The flow of a site is placed at
    ' the position logged DelayMillisec earlier (the grain's travel time to the sensor), then moved
    ' back InlineOffsetFeet along the direction of travel.
    Private Sub DisplayBYFSites(ByVal BYFName As String, ByVal Sites As List(Of YieldEditor.BinaryYieldSite), ByVal DelayMillisec As Integer, ByVal InlineOffsetFeet As Single, ByVal NumberOfZones As Integer, ByVal MinimumVal As Single, ByVal MaximumVal As Single, ByVal ColorTableName As String)
        If Sites Is Nothing Then Exit Sub
        If DrawingCollection(BYFName) IsNot Nothing Then RemoveLayer(BYFName)
        AddDrawingLayer(BYFName)
        Dim NewDataLayer As GK_DrawingLayer = DrawingCollection(BYFName)
        NewDataLayer.LayerSource = Structures.LayerSource.YieldFile
        Dim DT As DataTable = NewDataLayer.LayerDataTable
        For Each ColName As String In {"Longitude", "Latitude", "Elevation", "Swath", "Distance", "FlowLbsSec", "Duration", "Moisture"}
            DT.Columns.Add(ColName, GetType(Double))
        Next
        For Each ColName As String In {"RecordID", "MachineID", "Pass", "Flags", "Time1970", "GKT_IDX"}
            DT.Columns.Add(ColName, GetType(Int32))
        Next
        DT.Columns.Add("Mappable", GetType(Byte))
        DT.Columns.Add("LoadID", GetType(String))
        DT.Columns.Add("YEFlag", GetType(Int16))

        Dim PosIdx As Integer = 0
        For I As Integer = 0 To Sites.Count - 1
            Dim Site As YieldEditor.BinaryYieldSite = Sites(I)
            ' The position logged DelayMillisec before this site's time.
            While PosIdx < I AndAlso Sites(PosIdx + 1).Time1970 <= Site.Time1970 - DelayMillisec / 1000.0
                PosIdx += 1
            End While
            Dim Lon As Double = Sites(PosIdx).Longitude
            Dim Lat As Double = Sites(PosIdx).Latitude
            If InlineOffsetFeet <> 0 And PosIdx > 0 Then
                Dim DistFt, Course As Double
                CalcDistanceandBearingGeodesy(Sites(PosIdx - 1).Longitude, Sites(PosIdx - 1).Latitude, Lon, Lat, DistFt, Course)
                CalcOffsetPosLatLon(Lon, Lat, InlineOffsetFeet, Course + 180, Lat, Lon)
            End If
            If AddPoint(BYFName, Lon, Lat, Color.Black, Color.Red, 1) >= 0 Then
                DT.Rows.Add(Site.Longitude, Site.Latitude, Site.Elevation, Site.Swath, Site.Distance, Site.Flow, Site.Duration, Site.Moisture,
                            Site.RecordID, Site.MachineID, Site.Pass, Site.Flags, Site.Time1970, NewDataLayer.Count - 1,
                            Site.Mappable, Site.LoadVar, Site.YEflag)
            End If
        Next
        NewDataLayer.IsDirty = False

        If ColorTableName = "" Then ColorTableName = CommonFunctions.mDefColorTable
        Dim LeForm As New DialogThematicDrawing
        LeForm.SetInputLayer(NewDataLayer, Me)
        LeForm.SetEqualInterval("FlowLbsSec", NumberOfZones, MinimumVal, MaximumVal, ColorTableName)
    End Sub

    ' One comparison of a raster query: Operator is =, <>, <, <=, > or >= against QueryValue. Equal
    ' means within Tolerance (a 250th of the raster's range) of the value.
    Private Function Evaluate1PartQueryExpression(ByVal CellVal As Double, ByVal Tolerance As Double, ByVal QueryOperator As String, ByVal QueryValue As Double) As Boolean
        Select Case QueryOperator.Trim
            Case "=", "==" : Return Math.Abs(CellVal - QueryValue) <= Tolerance
            Case "<>", "!=" : Return Math.Abs(CellVal - QueryValue) > Tolerance
            Case "<" : Return CellVal < QueryValue
            Case "<=" : Return CellVal <= QueryValue + Tolerance
            Case ">" : Return CellVal > QueryValue
            Case ">=" : Return CellVal >= QueryValue - Tolerance
        End Select
        Return False
    End Function

    ' Two comparisons that must both hold (e.g. > 10 and < 20).
    Private Function Evaluate2PartQueryExpression(ByVal CellVal As Double, ByVal Tolerance As Double, ByVal QueryOperator1 As String, ByVal QueryValue1 As Double, ByVal QueryOperator2 As String, ByVal QueryValue2 As Double) As Boolean
        Return Evaluate1PartQueryExpression(CellVal, Tolerance, QueryOperator1, QueryValue1) AndAlso Evaluate1PartQueryExpression(CellVal, Tolerance, QueryOperator2, QueryValue2)
    End Function
#End Region

End Class
