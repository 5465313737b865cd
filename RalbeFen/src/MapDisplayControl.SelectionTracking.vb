Option Compare Text
Option Strict On

Imports System.IO

Partial Public Class MapDisplayControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The two lists are parallel: entry n of the layer list belongs with entry n of the index
    ''' list, and repeated calls append rather than replace.
    ''' </summary>
    Public Sub ItemsToDrawOnCursorMove(ByVal LayerName As String, ByVal ItemIndices As List(Of Integer))
        _ItemsToDrawOnCursorMoveLayer.Add(LayerName)
        _ItemsToDrawOnCursorMoveList.Add(ItemIndices)
    End Sub

#Region "DrawingFunctions"
    ''' <summary>
    ''' Pops up a dialog box allowing adjusting a layer relative to another.
    ''' </summary>
    Public Sub UI_AdjustDrawingGeoReference(ByVal InputLayer As String)
        'pop up dialog box allowing adjusting a layer by some amount. maybe we should make this an app specific function though?
        Dim frmADJD As New DialogAdjDrawGeo
        frmADJD.SetInputLayer(InputLayer, Me)
        frmADJD.TopMost = True
        frmADJD.Show()
    End Sub
    Public Sub AdjustDrawingGeoReference(ByVal Layer As String, ByVal XAmountMeters As Double, ByVal YAmountMeters As Double)
        Dim LayerToAdj As GK_DrawingLayer = Me.DrawingCollection.Item(Layer)
        If LayerToAdj IsNot Nothing Then
            Dim TestObj As GK_DrawingObject = LayerToAdj.Item(0) 'If we need to figure out object type
            If TestObj IsNot Nothing Then
                ' Only the first object decides whether the layer bounds move; a layer whose first
                ' object is a point keeps its layer extents unchanged.
                If (TestObj.ObjType = Structures.DrawObjectType.Point) Or (TestObj.ObjType = Structures.DrawObjectType.PointZ) Then
                    'don't need to move any objects though, and the following needs not be done 
                Else
                    'adjust entire layer
                    With LayerToAdj
                        .LowerRightX += XAmountMeters
                        .LowerRightY += YAmountMeters
                        .UpperLeftX += XAmountMeters
                        .UpperLeftY += YAmountMeters
                        .CenterX += XAmountMeters
                        .CenterY += YAmountMeters
                    End With
                End If
            End If
            Dim CurObject As GK_DrawingObject
            Dim PointIDX As Integer 'When drawing lines and polygons, this vairable is used to lets us know which point in the point array we are processing
            For Each CurObject In LayerToAdj
                With CurObject
                    ' Point objects carry no bounding box of their own to shift, but their
                    ' vertices are still moved below, so every object type is always shifted by
                    ' the full amount.
                    If (.ObjType = Structures.DrawObjectType.Point) Or (.ObjType = Structures.DrawObjectType.PointZ) Then
                        'don't need to do any more than this if there is only one point
                    Else ' Here, we are doing the bounding rectangle of the object
                        .LowerRightX += XAmountMeters
                        .LowerRightY += YAmountMeters
                        .UpperLeftX += XAmountMeters
                        .UpperLeftY += YAmountMeters
                    End If
                    ' Every vertex moves by the same amount in map units, e.g. X +2.5 and Y -1.0
                    ' move a vertex at (1000, 2000) to (1002.5, 1999).
                    For PointIDX = 0 To CurObject.Vertices.Count - 1
                        CurObject.Vertices(PointIDX).X += XAmountMeters
                        CurObject.Vertices(PointIDX).Y += YAmountMeters
                    Next
                End With
            Next
        End If

        ' The whole map is redrawn so the shifted layer appears at once.
        Me.DrawMap()

    End Sub


    Public Sub ExportPointDrawingToBasePointFile(ByVal PointDrawingLayer As String)
        ' Exactly one selected object is taken as the base point; zero or several selected objects
        ' stop the export before the dialog opens.
        If Me.SelectedDrawingObjects.Count <> 1 Then
            MessageBox.Show("Base Point Not Selected")
            Exit Sub
        End If

        Dim ThisGKDrawing As GK_DrawingLayer
        Dim BasePoint As Structures.PointZ
        Dim BasePointID As Integer
        Dim CurPointID As Integer
        Dim CurPoint As Structures.PointZ
        Dim OffsetPoint As Structures.PointZ
        Dim BasePtDist As Double
        Dim BasePtAngle As Double
        Dim OutString As String
        Dim OutZ As Double
        Dim OutFileName As String
        Dim FalseNorthing As Double
        Dim FalseEasting As Double
        Dim FalseElevation As Double
        Dim ZDBColumnName As String

        Dim DBTable As DataTable
        Dim DBCol As DataColumn

        Dim CurRow As DataRow

        Dim ZColIdx As Integer

        Dim ExportLANDDRAIN As Boolean

        Dim frmLDrain As New frmLANDRAIN
        frmLDrain.SetInputOptions(PointDrawingLayer, Me)

        If frmLDrain.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            FalseNorthing = frmLDrain.FalseNorthing
            FalseEasting = frmLDrain.FalseEasting
            FalseElevation = frmLDrain.FalseElevation
            OutFileName = frmLDrain.FileName
            ZDBColumnName = frmLDrain.Z_DBFieldName
            ExportLANDDRAIN = frmLDrain.LANDDRAINCompat

            ' LANDDRAIN output is always forced to a .txt extension and gets no header line; the
            ' CSV form gets the header below.
            If ExportLANDDRAIN = True Then
                OutFileName = Path.ChangeExtension(OutFileName, ".txt")
            End If

            ' An empty file name from the dialog skips the export without a message.
            If OutFileName <> "" Then
                frmLDrain.Close()

                Dim BearingsFile As New StreamWriter(OutFileName)
                BearingsFile.NewLine = vbNewLine

                ThisGKDrawing = Me.DrawingCollection.Item(PointDrawingLayer)

                DBTable = ThisGKDrawing.LayerDataTable

                If ZDBColumnName IsNot Nothing Then
                    'get index of column with file header name radio button is checked for below 
                    DBCol = ThisGKDrawing.LayerDataTable.Columns(ZDBColumnName)
                    If DBCol IsNot Nothing Then
                        ZColIdx = DBCol.Ordinal
                    Else
                        MessageBox.Show("Couldn't Find the Database Column '" & ZDBColumnName & "'")
                        BearingsFile.Close()
                        Exit Sub
                    End If
                End If

                If ExportLANDDRAIN = False Then
                    OutString = "Latitude,Longitude,Elevation,Distance,Bearing,North,East,ElevDelta"
                    BearingsFile.WriteLine(OutString)
                End If

                'Get Integer ID of base point
                Dim drawObj As GK_DrawingObject = ThisGKDrawing(SelectedDrawingObjects(0).DrawingIndex)
                If drawObj Is Nothing Then
                    BearingsFile.Close()
                    Exit Sub
                End If
                BasePointID = drawObj.Index

                Dim BasePointObj As GK_DrawingObject = ThisGKDrawing.Item(BasePointID) 'legacy ID dependency rewite 20060712

                BasePoint = BasePointObj.Vertices(0) ' new way, we don't bother with multiple verts for polylines, so we don't need to iterate through here

                ' The base point's row is looked up by its object Index, while the loop below
                ' pairs rows by position; both must agree for the base elevation to match its
                ' point.
                CurRow = DBTable.Rows(BasePointObj.Index) 'new

                'Offset Output point by new false x,y, and z
                BasePoint.X = BasePointObj.Vertices(0).X
                BasePoint.Y = BasePointObj.Vertices(0).Y
                ' If no Z column name came back from the dialog, ZColIdx is still 0, so the first
                ' column of the table is read as elevation.
                BasePoint.Z = Convert.ToDouble(CurRow.Item(ZColIdx))
                Call ConvertUTMtoGEO(BasePoint.X, BasePoint.Y, mUTMZone)

                If ThisGKDrawing IsNot Nothing Then
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    For Each CurObject As GK_DrawingObject In ThisGKDrawing
                        ' Rows are paired with objects by position, not by object index: the nth
                        ' object read uses row n of the layer table, so the table order must match
                        ' the layer's enumeration order.
                        CurRow = DBTable.Rows(CurPointID)

                        'Output point
                        CurPoint.X = CurObject.Vertices(0).X 'new way, don't support polyline/gon export to BPF
                        CurPoint.Y = CurObject.Vertices(0).Y 'new way
                        CurPoint.Z = Convert.ToDouble(CurRow.Item(ZColIdx))
                        Call ConvertUTMtoGEO(CurPoint.X, CurPoint.Y, mUTMZone)
                        Call CalcDistanceandBearingGeodesy(BasePoint.X, BasePoint.Y, CurPoint.X, CurPoint.Y, BasePtDist, BasePtAngle)
                        ' The output position is the base point's false easting/northing moved on
                        ' the local plane by this point's geodesic distance (feet) and bearing from
                        ' the base, so the file keeps the relative layout but not the real
                        ' coordinates.
                        OffsetPoint.X = FalseEasting + BasePtDist * Math.Sin(Rad(BasePtAngle))
                        OffsetPoint.Y = FalseNorthing + BasePtDist * Math.Cos(Rad(BasePtAngle))
                        ' Elevation is relative to the base point plus the false elevation, e.g.
                        ' base Z 100.00, point Z 101.25, false elevation 500 gives 501.25. The
                        ' base point itself always gets exactly the false elevation.
                        OutZ = CurPoint.Z - BasePoint.Z + FalseElevation
                        Dim PointDesc As String = "TP" 'TP not ccurently supported, and in reality, NONE of these values are written by the importer
                        If ExportLANDDRAIN = True Then
                            'Export LANDDRAIN Control File

                            OutString = CStr(Math.Round(OffsetPoint.Y, 2)) & vbTab & CStr(Math.Round(OffsetPoint.X, 2)) & vbTab & CStr(Math.Round(OutZ, 2)) & vbTab & PointDesc
                            BearingsFile.WriteLine(OutString)
                        Else
                            ' CSV rounding differs per column: the geographic coordinates are
                            ' unrounded, Z, distance and bearing are rounded to 3, 3 and 5
                            ' decimals, and the offsets and relative Z to 2.
                            OutString = Convert.ToString(CurPoint.Y, System.Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(CurPoint.X, System.Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(Math.Round(CurPoint.Z, 3), System.Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(Math.Round(BasePtDist, 3), System.Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(Math.Round(BasePtAngle, 5), System.Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(Math.Round(OffsetPoint.Y, 2), System.Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(Math.Round(OffsetPoint.X, 2), System.Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(Math.Round(OutZ, 2), System.Globalization.CultureInfo.InvariantCulture)
                            BearingsFile.WriteLine(OutString)
                        End If
                        CurPointID += 1
                    Next
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    BearingsFile.Close()
                End If
            End If
        End If 'LANDRAIN form return = OK
    End Sub
    ''' <summary>
    ''' Prints the current map view to the internal OSB bitmap.
    ''' </summary>
    ''' <param name="BMPWidth">The width of the output bitmap in pixels</param>
    ''' <param name="BMPHeight">The height of the output bitmap in pixels</param>
    ''' <param name="PrinterIsDest">When true, increases thelinewidth to approximate the same as 1 pixel on a 96 dpi screen would be when printed.</param>
    ''' <param name="ImageGeoInfo">Set to a drawparams containing the zoomed window geo info on return</param>
    ''' <remarks>This version of the print call does not use the current screen view when printing
    ''' Instead the stuff above is drawn into an in memory bitmap which can then be pasted 
    ''' into whatever. The vision is that we'll have site plans, dive plans, chart plans, etc which
    ''' that will create reports and want to draw relevent chart details in there (like boats, depths, wthr, etc)</remarks>
    Public Function PrintMapToBitmap(ByVal BMPWidth As Integer, ByVal BMPHeight As Integer, ByVal PrinterIsDest As Boolean, ByRef ImageGeoInfo As drawParameters, ByVal Write32Bit As Boolean) As Bitmap
        ' The caller owns the returned bitmap; Write32Bit only picks 32 or 24 bits per pixel, both
        ' without alpha.
        Dim MemBMP As Bitmap
        If Write32Bit = True Then
            MemBMP = New Bitmap(BMPWidth, BMPHeight, Drawing.Imaging.PixelFormat.Format32bppRgb)
        Else
            MemBMP = New Bitmap(BMPWidth, BMPHeight, Drawing.Imaging.PixelFormat.Format24bppRgb)
        End If

        Dim PrintParams As drawParameters = New drawParameters
        MapScalingChanged = True 'don't know if we should need this

        'if we are sending the output to a printer...
        Dim LineWidthAdj As Single
        If PrinterIsDest = True Then
            'tweek line widths up a bit so they look decent
            If PrinterLineWidthMuliplier = 0 Then PrinterLineWidthMuliplier = 1
            LineWidthAdj = PrinterLineWidthMuliplier
        Else
            LineWidthAdj = 1
        End If

        ' Height is Top minus Bottom because map Y grows northward, e.g. top 5000 and bottom 4000
        ' give a height of 1000. The print uses the current view's extent, not the screen bitmap.
        Dim GeoRectOut As New RectangleF(CSng(Me.DrawParam.grScaleLeft), CSng(Me.DrawParam.grScaleTop), CSng(Me.DrawParam.grScaleRight - Me.DrawParam.grScaleLeft), CSng(Me.DrawParam.grScaleTop - Me.DrawParam.grScaleBottom))

        PrintParams.DestGraphics = Graphics.FromImage(MemBMP)
        PrintParams.DestGraphicsHeight = BMPHeight
        PrintParams.DestGraphicsWidth = BMPWidth
        PrintParams.ScaleMapToRect(GeoRectOut, 1.0F)

        Dim Backbrush As Brush = New SolidBrush(Color.White)
        ' The white fill must come first: rasters are rendered over it and drawing layers over the
        ' rasters.
        PrintParams.DestGraphics.FillRectangle(Backbrush, 0, 0, BMPWidth, BMPHeight)

        Call Me.RasterCollection.RenderRasterLayers(PrintParams)
        Call Me.DrawingCollection.RenderDrawingLayers(PrintParams, LineWidthAdj)

        ' The caller receives the same parameter object used for rendering, so its scale and
        ' extents describe the returned bitmap exactly.
        ImageGeoInfo = PrintParams 'we just return a reference to the param set used to render everything, so the calling function can access things such as distance/amgle calcs, etc. Especially useful if you defined real worl size of image with ddefault (center of screen) geo info
        Return MemBMP
    End Function
    Public Sub CloseProgressCall()
        'call this to close a bar opened by LoadDrawingLayer or LoadRasterLayer
        CloseProgress()
    End Sub

    '****************************************************************************************************************
    '****************************************************************************************************************
    '****************************************************************************************************************
    '****************************************************************************************************************
    '****************************************************************************************************************
    Private Function GetBoomLines(ByVal Lat As Double, ByVal Lon As Double, ByVal BoomWidthsFeet() As Single, ByVal BoomOffsetHeadingFeet As Single, ByVal BoomOffsetDistanceFeet As Single) As List(Of Point)
        GetBoomLines = New List(Of Point)

        ' Only the first entry of BoomWidthsFeet is used; any further entries are ignored here.
        Dim BoomWidth As Single = BoomWidthsFeet(0)

        Dim GPSPoint As Structures.PointZ, BoomPoint As Structures.PointZ, BoomPointO1 As Structures.PointZ, BoomPointO2 As Structures.PointZ 'local versions of our in and out points
        GPSPoint.X = Lon : GPSPoint.Y = Lat

        'Offset position of GPS Point to boom position..
        'first find new boom position from current lat/long (offset by distance and bearing
        ' The bearings turn with the vehicle: its heading plus the boom's offset heading.
        Call CalcOffsetPosLatLon(Lon, Lat, BoomOffsetDistanceFeet, CurrPos.Heading + BoomOffsetHeading - 180, BoomPoint.Y, BoomPoint.X)

        'Then find positions 1/2 boom length from there
        Call CalcOffsetPosLatLon(BoomPoint.X, BoomPoint.Y, BoomWidth / 2, CurrPos.Heading + BoomOffsetHeading - 90, BoomPointO1.Y, BoomPointO1.X)
        Call CalcOffsetPosLatLon(BoomPoint.X, BoomPoint.Y, BoomWidth / 2, CurrPos.Heading + BoomOffsetHeading + 90, BoomPointO2.Y, BoomPointO2.X)

        'convert geographic coords (lat/lon) to UTM so we can plot on the screen (screen coordinate system relates to/is same as UTM (n/e in meters)
        Call ConvertGeotoUTM(GPSPoint.X, GPSPoint.Y, mUTMZone)
        Call ConvertGeotoUTM(BoomPoint.X, BoomPoint.Y, mUTMZone)
        Call ConvertGeotoUTM(BoomPointO1.X, BoomPointO1.Y, mUTMZone)
        Call ConvertGeotoUTM(BoomPointO2.X, BoomPointO2.Y, mUTMZone)

        'Convert UTM coords to current screen coords (changes scale so we can plot).
        Dim GPSPointScrOffset As Point = CommonFunctions.ConvertToScreenCoord(GPSPoint.X, GPSPoint.Y, Me.DrawParam)
        Dim BoomPointScrOffset As Point = CommonFunctions.ConvertToScreenCoord(BoomPoint.X, BoomPoint.Y, Me.DrawParam)
        Dim BoomPointScrO1 As Point = CommonFunctions.ConvertToScreenCoord(BoomPointO1.X, BoomPointO1.Y, Me.DrawParam)
        Dim BoomPointScrO2 As Point = CommonFunctions.ConvertToScreenCoord(BoomPointO2.X, BoomPointO2.Y, Me.DrawParam)

        ' The list always holds four points in this fixed order, GPS, boom centre, left end, right
        ' end; callers read them by position.
        GetBoomLines.Add(GPSPointScrOffset) 'GPSPoint
        GetBoomLines.Add(BoomPointScrOffset) 'BoomPoint
        GetBoomLines.Add(BoomPointScrO1) 'Offset 1 (left)
        GetBoomLines.Add(BoomPointScrO2) 'Offset 2 (right)
        Return GetBoomLines

    End Function

#End Region
    Public Property GPSCursorSize() As Integer
        Set(ByVal value As Integer)
            GPSCurs.IconSize = value
        End Set
        Get
            Return GPSCurs.IconSize
        End Get
    End Property
    Public Property GPSCursorLineWidth() As Single
        Set(ByVal value As Single)
            GPSCurs.DrawWidth = value
        End Set
        Get
            Return GPSCurs.DrawWidth
        End Get
    End Property
    Public Property GPSCursorLineColor() As Color
        Set(ByVal value As Color)
            GPSCurs.PenColor = value
        End Set
        Get
            Return GPSCurs.PenColor
        End Get
    End Property
    Public Property GPSCursorFillColor() As Color
        Set(ByVal value As Color)
            GPSCurs.FillColor = value
        End Set
        Get
            Return GPSCurs.FillColor
        End Get
    End Property

    ''' <summary>Call this method to clear any temporarily drawn items such as a special cursor (measurement tool, etc...)</summary>
    Public Sub ClearTempItems()
        ''***Take the Screen bitmap (gif/tiff/jpeg of screen background drawn in 1 shot), and blit it onto the OSG context, this is the DOUBLE BUFFERED DRAWING guts.
        OSG.DrawImage(TempScreenBitmap, 0, 0)
        If ProfileLine IsNot Nothing Then
            Using ProfilePen As New Pen(Color.Black)
                OSG.DrawLines(ProfilePen, ProfileLine.ScreenPoints)
            End Using
        End If
        Me.MapPicture.Image = OSB
    End Sub

    '*****************************************************************************
    '***************************Object List Manipulations *************************
    '*****************************************************************************
    '*****************************************************************************
    ''' <summary>
    ''' Adds all objects of a layer to the selected objects list.
    ''' </summary>
    ''' <param name="LayerName"></param>
    ''' <remarks>Selected objects exist as a list as SelectedDrawingObjects</remarks>
    Public Sub SelectedObjectsAddAllFromLayer(ByVal LayerName As String)
        Dim ThisLayer As GK_DrawingLayer = Me.GetAccessToDrawing(LayerName)
        Dim CurSelVar As SelectedDrawingObject
        If ThisLayer IsNot Nothing Then
            For Each CurObj As GK_DrawingObject In ThisLayer
                'create new object for list
                CurSelVar = New SelectedDrawingObject
                CurSelVar.LayerName = ThisLayer.LayerName
                CurSelVar.DrawingIndex = CurObj.Index
                CurSelVar.ObjectName = CurObj.ObjectName
                'make sure we add without checking if already in the list, otherwise it's an infinite recursive call
                Me.SelectedDrawingObjects.Add(CurSelVar, CurSelVar.LayerName, CurSelVar.ObjectName)
            Next
        End If
    End Sub


#Region "SelectedObjectTracking"
    ''' <summary>
    ''' Always returns a list, empty when nothing in the layer is selected.
    ''' </summary>
    Public Function GetSelectedObjectIdsInLayer(ByVal LayerName As String) As List(Of Integer)
        GetSelectedObjectIdsInLayer = New List(Of Integer)
        For Each CurSelObj As KeyValuePair(Of Integer, SelectedDrawingObject) In Me.SelectedDrawingObjects
            With CurSelObj.Value
                If .LayerName = LayerName Then
                    GetSelectedObjectIdsInLayer.Add(.DrawingIndex)
                End If
            End With
        Next
    End Function
    ''' <summary>
    ''' Returns Nothing, not an empty list, when nothing is selected.
    ''' </summary>
    Public Function GetListOfSelectedObjects() As List(Of SelectedDrawingObject)
        Dim ReturnList As New List(Of SelectedDrawingObject)
        If Me.SelectedDrawingObjects.Count > 0 Then
            For Each CurSelObj As KeyValuePair(Of Integer, SelectedDrawingObject) In Me.SelectedDrawingObjects
                ReturnList.Add(CurSelObj.Value)
            Next
            Return ReturnList
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Returns Nothing when nothing is selected. Entries whose layer no longer exists stay Nothing
    ''' in the array, and Parent is set on the layer's own object.
    ''' </summary>
    Public Function GetSelectedObjects() As GK_DrawingObject()
        If Me.SelectedDrawingObjects.Count > 0 Then
            Dim MyCounter As Integer = 0
            Dim ReturnArray(SelectedDrawingObjects.Count - 1) As GK_DrawingObject
            For Each CurSelObj As KeyValuePair(Of Integer, SelectedDrawingObject) In Me.SelectedDrawingObjects
                Dim TheLayer As GK_DrawingLayer = Me.DrawingCollection.Item(CurSelObj.Value.LayerName)
                If TheLayer IsNot Nothing Then
                    ReturnArray(MyCounter) = TheLayer.Item(CurSelObj.Value.DrawingIndex)
                    ReturnArray(MyCounter).Parent = CurSelObj.Value.LayerName
                End If
                MyCounter += 1
            Next
            Return ReturnArray
        Else
            Return Nothing
        End If
    End Function
    Public Function SaveSelectedObjectsToNewSHP(ByVal OutFileName As String) As Boolean
        Dim LayerName As String = String.Empty
        Dim ThisGKDrawing As GK_DrawingLayer
        Dim ThisGKDrawingObj As GK_DrawingObject
        Dim SelectedLayer As New GK_DrawingLayer
        SelectedLayer.LayerName = OutFileName
        SelectedLayer.LayerSource = Structures.LayerSource.SHPFile
        SelectedLayer.LayerName = OutFileName
        ' The new layer is added to the collection before the selection is checked, so an empty
        ' selection still leaves an empty layer behind and returns False.
        Me.DrawingCollection.Add(SelectedLayer)
        If Me.SelectedDrawingObjects.Count > 0 Then
            For Each CurSelObj As KeyValuePair(Of Integer, SelectedDrawingObject) In Me.SelectedDrawingObjects
                ' The first selected entry fixes the source layer and the table structure;
                ' selected objects from any other layer are skipped.
                If LayerName = String.Empty Then
                    LayerName = CurSelObj.Value.LayerName
                    ThisGKDrawing = Me.DrawingCollection.Item(CurSelObj.Value.LayerName)
                    SelectedLayer.LayerDataTable = Me.CloneDataTableStructure(ThisGKDrawing.LayerDataTable)
                End If
                If LayerName = CurSelObj.Value.LayerName Then
                    ThisGKDrawing = Me.DrawingCollection.Item(CurSelObj.Value.LayerName)
                    ThisGKDrawingObj = ThisGKDrawing.Item(CurSelObj.Value.DrawingIndex)
                    ' The attribute row is taken by DrawingIndex, so the source table rows must
                    ' line up with object indices.
                    Dim DataRow1 As DataRow = ThisGKDrawing.LayerDataTable.Rows(CurSelObj.Value.DrawingIndex)
                    Dim DataRow2 As DataRow = SelectedLayer.LayerDataTable.NewRow()
                    DataRow2.ItemArray = DataRow1.ItemArray
                    SelectedLayer.LayerDataTable.Rows.Add(DataRow2)
                    ' A copy joins the new layer, so the source objects keep their indexes.
                    SelectedLayer.Add(CType(CType(ThisGKDrawingObj, ICloneable).Clone, GK_DrawingObject))
                End If
            Next
            SelectedLayer.ReIndex()
            For Each CurDrawingOBJ As GK_DrawingObject In SelectedLayer
                CurDrawingOBJ.Selected = False
            Next
            ' Fixes the problem with a wrong index 
            Dim idxColumn As DataColumn = SelectedLayer.LayerDataTable.Columns("GKT_IDX")

            idxColumn.ReadOnly = False


            ' GKT_IDX is renumbered 1 to n in row order for the new layer; the column is made
            ' writable only for this loop and locked again after it.
            Dim idx As Integer = 1
            For Each row As DataRow In SelectedLayer.LayerDataTable.Rows

                row.Item("GKT_IDX") = idx
                idx += 1
            Next
            idxColumn.ReadOnly = True
            SaveLayerAsSHP(OutFileName, OutFileName, False, False)
            ' The table name is set to the .dbf path of the written file and the layer marked
            ' clean, since it now matches what is on disk.
            SelectedLayer.LayerDataTable.TableName = Path.ChangeExtension(OutFileName, ".dbf")
            SelectedLayer.IsDirty = False
            RaiseEvent LayerAdded(OutFileName)
            RaiseEvent SelectedObjectsChanged(Me.SelectedDrawingObjects.Count)
            Return True
        Else
            MessageBox.Show("No Selected Objects", "GetSelectedObjects")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the bounding rectangle of a layer in UTM/projeciton coordinates or an empty rectangle if the layer isn't found. 
    ''' Since System.Drawing.Rectangle is stored as Integers, we need to store this value in a RectangleF structure instead (floats). 
    ''' </summary>
    ''' <param name="LayerName"></param>
    ''' <returns></returns>
    ''' <remarks>return type was structures.LayerBounds on 2007 07 07 previously,calling code fixed.</remarks>
    Public Function GetLayerBoundingRect(ByVal LayerName As String) As RectangleF
        Dim ThisDrawingLayer As GK_DrawingLayer = Me.DrawingCollection.Item(LayerName)
        If ThisDrawingLayer IsNot Nothing Then
            With ThisDrawingLayer
                ' Height is UpperLeftY minus LowerRightY because map Y grows northward. Drawing
                ' layers are searched before raster layers, and an empty rectangle means neither
                ' has the name.
                Return New RectangleF(CSng(.UpperLeftX), CSng(.UpperLeftY), CSng(.LowerRightX - .UpperLeftX), CSng(.UpperLeftY - .LowerRightY))
            End With
        Else
            Dim ThisRasterLayer As GK_RasterLayer = Me.RasterCollection.Item(LayerName)
            If ThisRasterLayer Is Nothing Then
                Return New RectangleF()
            Else
                With ThisRasterLayer
                    Return New RectangleF(CSng(.UpperLeftX), CSng(.UpperLeftY), CSng(.LowerRightX - .UpperLeftX), CSng(.UpperLeftY - .LowerRightY))
                End With
            End If
        End If
    End Function
    ''' <summary>
    ''' Gets the extents around a set of selected drawing objects.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetExtentsOfSelectedObjects() As Extents
        Dim thisDrawingLayer As GK_DrawingLayer
        Dim thisDrawingItem As GK_DrawingObject

        ' With no selected objects the default Extents is returned unchanged.
        Dim ExtOut As New Extents
        Dim ExtTmp As Extents
        For Each CurSelObj As KeyValuePair(Of Integer, SelectedDrawingObject) In Me.SelectedDrawingObjects
            thisDrawingLayer = Me.DrawingCollection(CurSelObj.Value.LayerName)
            If thisDrawingLayer IsNot Nothing Then
                thisDrawingItem = thisDrawingLayer.Item(CurSelObj.Value.DrawingIndex)

                ExtTmp = New Extents
                ExtTmp.UpperLeftX = thisDrawingItem.UpperLeftX
                ExtTmp.UpperLeftY = thisDrawingItem.UpperLeftY
                ExtTmp.LowerRightX = thisDrawingItem.LowerRightX
                ExtTmp.LowerRightY = thisDrawingItem.LowerRightY

                ExtOut = CommonFunctions.UnionOfExtents(ExtOut, ExtTmp)
            End If
        Next
        Return ExtOut
    End Function

    Private Sub UpdateSelectedDrawings(ByVal LayerName As String, ByVal ObjectIndex As Integer)
        Dim SelObj As GK_DrawingObject = Nothing
        Dim DrawingLayer As GK_DrawingLayer = Me.DrawingCollection.Item(LayerName)
        If DrawingLayer IsNot Nothing Then
            If DrawingLayer.Count > 0 Then
                Dim myDrawingObj As GK_DrawingObject = DrawingLayer.Item(ObjectIndex)
                Select Case myDrawingObj.ObjType
                    Case Structures.DrawObjectType.Point, Structures.DrawObjectType.PointZ
                        ' An object is selected only when its type matches the current selection
                        ' filter; otherwise nothing changes, but the map is still refreshed below.
                        If Me.mSelectionFilter = Structures.ObjectSelectionFilter.Select_Points Then
                            Dim layerName2 As String = DrawingLayer.LayerName
                            Dim objType = myDrawingObj.ObjType

                            SelObj = myDrawingObj
                        End If
                    Case Structures.DrawObjectType.Line, Structures.DrawObjectType.PolyLine
                        If Me.mSelectionFilter = Structures.ObjectSelectionFilter.Select_Lines Then
                            Dim layerName2 As String = DrawingLayer.LayerName
                            Dim objType = myDrawingObj.ObjType

                            SelObj = myDrawingObj
                        End If
                    Case Structures.DrawObjectType.Polygon, Structures.DrawObjectType.PolyPolygon
                        If Me.mSelectionFilter = Structures.ObjectSelectionFilter.Select_Polygons Then
                            Dim layerName2 As String = DrawingLayer.LayerName
                            Dim objType = myDrawingObj.ObjType

                            SelObj = myDrawingObj
                        End If
                End Select
                If SelObj IsNot Nothing Then 'if this is not a null reference than the type of object specified is in the current filter
                    ' Modifier keys take priority: Control adds and Alt removes regardless of the
                    ' select mode; plain Replace mode replaces the whole selection with this object.
                    If (Me.ModKey = Keys.Control) Or (Me.mSelectMode = Structures.ObjectSelectionOperator.SelectMode_Add) Then
                        Dim SelVar As New SelectedDrawingObject
                        SelVar.LayerName = LayerName
                        SelVar.ObjectName = SelObj.ObjectName
                        SelVar.DrawingIndex = ObjectIndex
                        Me.SelectedDrawingObjects.Add(SelVar, SelVar.LayerName, SelVar.ObjectName)
                        SelObj.Selected = True
                    ElseIf (Me.ModKey = Keys.Alt) Or (Me.mSelectMode = Structures.ObjectSelectionOperator.SelectMode_Subtract) Then
                        For Each CurKVP As KeyValuePair(Of Integer, SelectedDrawingObject) In Me.SelectedDrawingObjects
                            If (CurKVP.Value.LayerName = LayerName) And (CurKVP.Value.ObjectName = SelObj.ObjectName) Then
                                Me.SelectedDrawingObjects.Remove(CurKVP.Key)
                                SelObj.Selected = False
                                SelObj.Draw(Me.DrawParam)
                                ' Leaving the loop straight after the removal means the
                                ' enumeration never advances over the changed collection; only the
                                ' first match by layer and object name is removed.
                                Exit For
                            End If
                        Next
                    ElseIf Me.mSelectMode = Structures.ObjectSelectionOperator.SelectMode_Replace Then
                        Dim SelVar As New SelectedDrawingObject
                        Me.SelectedDrawingObjects.Clear()
                        SelVar.LayerName = LayerName
                        SelVar.ObjectName = SelObj.ObjectName
                        SelVar.DrawingIndex = ObjectIndex
                        Me.SelectedDrawingObjects.Add(SelVar, SelVar.LayerName, SelVar.ObjectName)
                        SelObj.Selected = True
                    End If
                End If


                Me.MapPicture.Invalidate()
                Me.DrawSelectedObjects()
            End If
        End If
    End Sub
    Private Sub DrawSelectedObject(ByVal LayerName As String, ByVal ObjectName As String)
        Dim newHatch As New System.Drawing.Drawing2D.HatchBrush(Drawing2D.HatchStyle.DiagonalCross, SelectionColor, Color.FromArgb(0, 0, 0, 0))
        Dim DrawingLayer As GK_DrawingLayer = Me.DrawingCollection.Item(LayerName)
        If DrawingLayer IsNot Nothing Then
            ' Here ObjectName is used as the numeric index of the object in its layer, so it must
            ' hold an integer string.
            Dim SelectedDrawing As GK_DrawingObject = DrawingLayer.Item(CInt(ObjectName))
            If SelectedDrawing IsNot Nothing Then
                Dim tmpColor As Color = SelectedDrawing.LineColor
                SelectedDrawing.LineColor = SelectionColor
                Dim tmpFill As Boolean = SelectedDrawing.FillPolys
                SelectedDrawing.FillPolys = True
                Dim tmpFillBrush = Me.FillBrush
                SelectedDrawing.Draw(Me.DrawParam)
                SelectedDrawing.LineColor = tmpColor
                SelectedDrawing.FillPolys = tmpFill
            End If
        End If
        newHatch.Dispose()
    End Sub
    Public Sub UpdateSelectedObjects(ByVal LayerName As String, ByVal PreviousSelected As Integer, ByVal NewSelected As Integer)
        'This sub should remove the old selected object and draw the new object as "selected".
        ClearSelectedObjects()
        Me.GetAccessToDrawing(LayerName).Item(PreviousSelected).Selected = False
        Dim SelVar As New SelectedDrawingObject
        SelVar.LayerName = LayerName
        Me.GetAccessToDrawing(LayerName).Item(NewSelected).Selected = True
        Dim MyDrawObj As GK_DrawingObject = Me.GetAccessToDrawing(LayerName).Item(NewSelected)
        SelVar.ObjectName = MyDrawObj.ObjectName
        SelVar.DrawingIndex = NewSelected
        Me.SelectedDrawingObjects.Add(SelVar, SelVar.LayerName, SelVar.ObjectName)
        Me.DrawSelectedObjects()
    End Sub

    Public Sub DrawSelectedObject(ByVal LayerName As String, ByVal ObjectIndex As Integer)
        Dim DrawingLayer As GK_DrawingLayer = Me.DrawingCollection.Item(LayerName)
        ' A negative index is drawn as object 0 rather than rejected.
        If ObjectIndex < 0 Then ObjectIndex = 0
        If DrawingLayer IsNot Nothing AndAlso DrawingLayer.Count <> 0 Then
            Dim SelectedDrawing As GK_DrawingObject = DrawingLayer.Item(ObjectIndex)
            If SelectedDrawing IsNot Nothing Then
                ' Line colour, fill colour and fill flag are swapped to the selection style only
                ' for this draw and then restored, so the highlight never stays in the object's
                ' own style.
                Dim tmpColor As Color = SelectedDrawing.LineColor
                SelectedDrawing.LineColor = SelectionColor
                Dim tmpFill As Boolean = SelectedDrawing.FillPolys

                Dim tmpFillBrush As Color = SelectedDrawing.FillColor
                SelectedDrawing.FillColor = SelectionColor

                SelectedDrawing.FillPolys = True
                SelectedDrawing.Draw(DrawParam)

                SelectedDrawing.FillColor = tmpFillBrush
                SelectedDrawing.LineColor = tmpColor
                SelectedDrawing.FillPolys = tmpFill
            End If
        End If
    End Sub

    Private Sub UnDrawSelectedObject(ByVal LayerName As String, ByVal ObjectIndex As Integer)
        Dim DrawingLayer As GK_DrawingLayer = Me.DrawingCollection.Item(LayerName)
        If ObjectIndex < 0 Then ObjectIndex = 0
        If DrawingLayer IsNot Nothing AndAlso DrawingLayer.Count <> 0 Then
            Dim SelectedDrawing As GK_DrawingObject = DrawingLayer.Item(ObjectIndex)
            If SelectedDrawing IsNot Nothing Then
                ' The object is drawn again in its own line colour, which overdraws a highlight of
                ' the same shape.
                Dim tmpColor As Color = SelectedDrawing.LineColor
                SelectedDrawing.LineColor = tmpColor
                SelectedDrawing.Draw(Me.DrawParam)
            End If
        End If
    End Sub

    Public Sub DrawSelectedObjects()
        '****Draw the Background Bitmap
        OSG.DrawImage(TempScreenBitmap, 0, 0)
        Dim LayerName As String
        Dim ObjectIndex As Integer

        If Me._UseExternalDBGrid Then
            ' When the selection came from the grid, the grid is not told again; only the map is
            ' highlighted.
            If Me._SelectingFromGrid = True Then
                For Each CurSelObj As KeyValuePair(Of Integer, SelectedDrawingObject) In Me.SelectedDrawingObjects
                    LayerName = CurSelObj.Value.LayerName
                    ObjectIndex = CurSelObj.Value.DrawingIndex
                    Me.DrawSelectedObject(LayerName, ObjectIndex)
                Next
            Else ' we are selecting on the map and updating the grid
                Dim MyListOfRows As New List(Of Integer)
                For Each CurSelObj As KeyValuePair(Of Integer, SelectedDrawingObject) In Me.SelectedDrawingObjects
                    LayerName = CurSelObj.Value.LayerName
                    ObjectIndex = CurSelObj.Value.DrawingIndex
                    Me.DrawSelectedObject(LayerName, ObjectIndex)
                    ' Grid rows are numbered from 1 while drawing indices start at 0, e.g. index 0
                    ' selects row 1. The rows are sorted before being sent to the grid.
                    MyListOfRows.Add(ObjectIndex + 1) 'add one here so we don't have to tweak on the object side
                Next
                MyListOfRows.Sort()
                If _ExternalDBGrid IsNot Nothing Then _ExternalDBGrid.SetSelectedRows(MyListOfRows)
                If _DBEditUserControl IsNot Nothing Then _DBEditUserControl.SetSelectedRows(MyListOfRows)
            End If
        Else
            If Me._SelectingFromGrid = True Then
                For Each CurSelObj As KeyValuePair(Of Integer, SelectedDrawingObject) In Me.SelectedDrawingObjects
                    LayerName = CurSelObj.Value.LayerName
                    ObjectIndex = CurSelObj.Value.DrawingIndex
                    Me.DrawSelectedObject(LayerName, ObjectIndex)
                Next
            Else
                Dim MyListOfRows As New List(Of Integer)
                For Each CurSelObj As KeyValuePair(Of Integer, SelectedDrawingObject) In Me.SelectedDrawingObjects
                    LayerName = CurSelObj.Value.LayerName
                    ObjectIndex = CurSelObj.Value.DrawingIndex
                    Me.DrawSelectedObject(LayerName, ObjectIndex)
                    MyListOfRows.Add(ObjectIndex + 1) 'add one here so we don't have to tweak on the object side
                Next
                MyListOfRows.Sort()
                If Me.frmDBDisp IsNot Nothing Then Me.frmDBDisp.SetSelectedRows(MyListOfRows)
            End If
        End If

        ' Raised on every call, even when the selection count is unchanged.
        RaiseEvent SelectedObjectsChanged(Me.SelectedDrawingObjects.Count)
    End Sub

#End Region '***Object Selection


End Class
