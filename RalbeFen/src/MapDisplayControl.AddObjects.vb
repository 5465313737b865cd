' Adds, removes, renames, reorders and edits the map's drawing and raster layers and the shapes
' inside them, and builds the off-screen bitmaps the map is painted into. InitDisplay makes
' OSB/OSG the off-screen surface and TempScreenBitmap/TempRedraw a scratch surface, and points
' DrawParam at OSG so later drawing lands there. The shape-adding functions look up a drawing
' layer in DrawingCollection by name, fill in a new shape, compute its extents, add it and mark
' the layer dirty, then return the shape's Index, or -1 when the name is not found. Layer-level
' changes raise LayerAdded or LayerRemoved so listeners can refresh, and reorders call DrawMap.
' AddSwathPolygon keeps the previous swath edge points in SWPPrevLSP/SWPPrevRSP between calls and
' writes each new strip through SPSHP.
Imports System
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Collections.Generic
Imports System.ComponentModel
Imports DevComponents.DotNetBar
Imports RalbeFen.Structures

Partial Public Class MapDisplayControl
    Inherits System.Windows.Forms.UserControl

#Region "Evemts"
#End Region

#Region "Public"
    ' 5/13/2009 ****************************************************************
    Public Sub SendProcessLoggingEvent(ByVal EventID As String, ByVal Area As Single)
        ' Passes the event ID and area straight to ProcessLogUpdate subscribers; nothing is stored
        ' here.
        RaiseEvent ProcessLogUpdate(EventID, Area)
    End Sub
    ' **************************************************************************

    Private Sub InitDisplay(ByVal DispWidth As Integer, ByVal DispHeight As Integer)
        ' With a zero or negative width or height, nothing is rebuilt and the existing surfaces
        ' stay as they are; only the tooltip below is cleared.
        If DispWidth > 0 And DispHeight > 0 Then
            Dim bckgBrush As Brush = New SolidBrush(CommonFunctions.mDefBackColor)
            Dim BlackPen As New Pen(CommonFunctions.mDefForeColor)
            If Me.MDG IsNot Nothing Then Me.MDG.Dispose()
            ' MDG draws directly on MapPicture and is recreated on each call. It also supplies the
            ' resolution for both bitmaps below.
            Me.MDG = Me.MapPicture.CreateGraphics

            If Me.OSG IsNot Nothing Then Me.OSG.Dispose()
            Me.OSG = Nothing
            If Me.TempRedraw IsNot Nothing Then Me.TempRedraw.Dispose()
            Me.TempRedraw = Nothing
            ' The old bitmaps are disposed before replacement, as are the graphics objects drawn
            ' on them.
            If Not Me.OSB Is Nothing Then Me.OSB.Dispose()
            If Me.TempScreenBitmap IsNot Nothing Then Me.TempScreenBitmap.Dispose()
            ' OSB is the off-screen bitmap the map is rendered into. It is filled with the default
            ' background colour so a fresh display shows no leftover pixels.
            OSB = New Bitmap(DispWidth, DispHeight, MDG)
            OSG = Graphics.FromImage(OSB)
            OSG.PageUnit = GraphicsUnit.Display
            OSG.InterpolationMode = InterpolationMode.NearestNeighbor
            OSG.FillRectangle(bckgBrush, 0, 0, DispWidth, DispHeight)

            ' TempScreenBitmap is a second surface of the same size. AddSwathPolygon draws new
            ' swath strips onto it through TempRedraw.
            TempScreenBitmap = New Bitmap(DispWidth, DispHeight, MDG)
            TempRedraw = Graphics.FromImage(TempScreenBitmap)
            TempRedraw.InterpolationMode = InterpolationMode.NearestNeighbor
            ' Everything drawn through DrawParam after this goes to the off-screen graphics.
            ' AddSwathPolygon switches it to TempRedraw only for the length of its drawing loop.
            Me.DrawParam.DestGraphics = OSG
            OSG.DrawImage(TempScreenBitmap, 0, 0)
            bckgBrush.Dispose()
            BlackPen.Dispose()
        End If
        ' Runs on every call, including the early-out case, so any tooltip text on the control is
        ' cleared.
        MapToolTip.SetToolTip(Me, "")
    End Sub

    Public Sub EditMapUnits()
        Dim aForm As New DialogMapUnits
        aForm.ShowDialog()
    End Sub

    Public Sub UI_ShowLayerList()
        ' frmLaySel is replaced by a new modeless list form on each call. InitForm gets this
        ' control before Show.
        frmLaySel = New DialogLayList
        frmLaySel.InitForm(Me)
        frmLaySel.Show()
    End Sub

    Public Sub SetActiveLayer(ByVal SelectedItem As String, ByVal LaySource As Structures.LayerSource)
        Dim TempLayer As GK_DrawingLayer
        ' ActiveLayer and the global layer type are updated even when no drawing layer of that
        ' name exists. In that case the grids below keep their old data.
        ActiveLayer = SelectedItem
        CommonFunctions.mActiveLayerType = LaySource
        TempLayer = GetAccessToDrawing(SelectedItem)
        If TempLayer IsNot Nothing Then
            ' The external grid takes precedence over the embedded edit control. When both flags
            ' are set, only the external grid is bound to the layer's table.
            If _UseExternalDBGrid Then
                If Not _ExternalDBGrid Is Nothing Then
                    _ExternalDBGrid.DataGridView1.DataSource = TempLayer.LayerDataTable
                    _ExternalDBGrid.DataGridView1.Refresh()
                End If
            ElseIf _UseUserControlForDBEdit Then
                If Not _DBEditUserControl Is Nothing Then
                    _DBEditUserControl.DataGridView1.DataSource = TempLayer.LayerDataTable
                    _DBEditUserControl.DataGridView1.Refresh()
                End If
            End If
        End If
    End Sub

    Public Sub RasterBringToFront(ByVal LayerName As String)
        ' Each reorder changes the collection's order first, then redraws the whole map with
        ' DrawMap so the new stacking order shows at once.
        Me.RasterCollection.BringToFront(LayerName)
        DrawMap()
    End Sub

    Public Sub RasterSendToBack(ByVal LayerName As String)
        Me.RasterCollection.SendToBack(LayerName)
        DrawMap()
    End Sub

    Public Sub DrawingSendToBack(ByVal DrawingName As String)
        Me.DrawingCollection.SendToBack(DrawingName)
        DrawMap()
    End Sub


    Public Sub DrawingBringToFront(ByVal DrawingName As String)
        Me.DrawingCollection.BringToFront(DrawingName)
        DrawMap()
    End Sub

    Public Sub RenameDrawingLayer(ByVal OldLayerName As String, ByVal NewLayerName As String)
        Dim aDrawingLayer As GK_DrawingLayer
        Dim aDrawingIndex As Integer

        aDrawingLayer = Me.DrawingCollection.Item(OldLayerName)
        If Not aDrawingLayer Is Nothing Then
            aDrawingLayer.LayerName = NewLayerName
            aDrawingIndex = aDrawingLayer.Index
            Me.DrawingCollection.Remove(NewLayerName)
            Me.DrawingCollection.Add(aDrawingLayer)
            ' LayerAdded is raised with the new name. No separate rename event exists here.
            RaiseEvent LayerAdded(NewLayerName)
        End If
    End Sub

    Public Sub RenameRasterLayer(ByVal OldLayerName As String, ByVal NewLayerName As String)
        Dim Raster As GK_RasterLayer

        Raster = Me.RasterCollection.Item(OldLayerName)
        If Not Raster Is Nothing Then
            Raster.LayerName = NewLayerName
            ' Rename in the raster collection moves the layer to its new key. Setting LayerName
            ' alone only changes the object.
            Me.RasterCollection.Rename(OldLayerName, NewLayerName)
            RaiseEvent LayerAdded(NewLayerName)
        End If
    End Sub

    Public Sub ClearMap()
        Dim DataRasterList As List(Of String)
        Dim DisplayRasterList As List(Of String)
        Dim DrawingList As List(Of String)
        Dim DataRaster As String
        Dim DisplayRaster As String
        Dim DrawingFile As String

        'Remove all raster layers
        DataRasterList = Me.RasterCollection.GetDataRasterList
        ' Each name list is fetched before its loop starts, so RemoveLayer can take layers out of
        ' the collections without affecting the loop. Data rasters go first, then display rasters,
        ' then drawings.
        For Each DataRaster In DataRasterList
            RemoveLayer(DataRaster)
        Next
        DisplayRasterList = Me.RasterCollection.GetDisplayRasterList
        For Each DisplayRaster In DisplayRasterList
            RemoveLayer(DisplayRaster)
        Next

        'Remove all drawing layers
        DrawingList = Me.DrawingCollection.GetList
        For Each DrawingFile In DrawingList
            RemoveLayer(DrawingFile)
        Next

        ' After each layer has been removed, both collections are replaced with empty ones. The
        ' raster collection needs this control as its owner.
        Me.DrawingCollection = Nothing
        Me.RasterCollection = Nothing
        Me.DrawingCollection = New DrawingLayers
        Me.RasterCollection = New RasterLayers(Me)

        'Refresh the display
        ScaleToExtents()
        DrawMap()
        ' The unscaled flag is set after ScaleToExtents and DrawMap. The next layer added is then
        ' treated as arriving on an unscaled map.
        mIsMapScaled = False
        GC.Collect()
    End Sub

    Public Sub ExtCallToRaiseLayerAddedEvent(ByVal LayerName As String)
        RaiseEvent LayerAdded(LayerName)
    End Sub

    ''' <summary>
    ''' Raises only LayerAdded with the given name. No WMS layer is created or stored here.
    ''' </summary>
    Public Sub AddedWMS(ByVal filename As String)
        RaiseEvent LayerAdded(filename)
    End Sub

    '*******************************************************************
    Public Function AddDrawingLayer(ByVal DrawingName As String) As Integer
        Dim TempLayer As GK_DrawingLayer
        Dim Index As Integer

        TempLayer = New GK_DrawingLayer
        TempLayer.LayerSource = Structures.LayerSource.SHPFile
        TempLayer.LayerName = DrawingName
        ' A new layer starts visible with red fill, black one-pixel lines, polygons unfilled, and
        ' an empty attribute table.
        TempLayer.DefaultFillColor = Color.Red
        TempLayer.DefaultLineColor = Color.Black
        TempLayer.DefaultLineWidth = 1.0F
        TempLayer.Visible = True
        TempLayer.FillPolys = False
        TempLayer.LayerDataTable = New DataTable

        ' The count is read before the add, so the first layer returns 0, the second 1, and so on.
        Index = Me.DrawingCollection.Count
        Me.DrawingCollection.Add(TempLayer)
        RaiseEvent LayerAdded(TempLayer.LayerName)
        Return Index
    End Function

    Public Function AddDrawingLayer(ByVal DrawingLayer As GK_DrawingLayer) As Integer
        Dim Index As Integer

        ' A layer with an Unknown source is treated as a shapefile layer. Other sources are kept,
        ' but the visibility and default colours are always overwritten. LayerDataTable is left as
        ' supplied.
        If DrawingLayer.LayerSource = Structures.LayerSource.Unknown Then
            DrawingLayer.LayerSource = LayerSource.SHPFile
        End If
        DrawingLayer.Visible = True
        DrawingLayer.DefaultFillColor = Color.Red
        DrawingLayer.DefaultLineColor = Color.Black
        DrawingLayer.DefaultLineWidth = 1.0F
        Index = Me.DrawingCollection.Count
        Me.DrawingCollection.Add(DrawingLayer)
        RaiseEvent LayerAdded(DrawingLayer.LayerName)
        Return Index
    End Function

    '*******************************************************************
    Public Sub AddRasterLayer(ByVal Raster As GK_RasterLayer)
        ' A Nothing raster is ignored without an event. Otherwise it is made visible, added, and
        ' announced through LayerAdded.
        If Not Raster Is Nothing Then
            Raster.Visible = True
            Me.RasterCollection.Add(Raster)
            RaiseEvent LayerAdded(Raster.LayerName)
        End If
    End Sub

    Public Function AddPoint(ByVal DrawingName As String, ByVal Point As PointZ) As Integer
        Dim TempPoint As GK_Point
        Dim TempLayer As GK_DrawingLayer
        Dim WasDrawThreadBusy As Boolean

        'Create a new GK_Point object
        TempPoint = New GK_Point

        'Turn on the flag that stops drawing operations on a new thread
        WasDrawThreadBusy = DrawThreadBusy
        ' The caller's value of DrawThreadBusy is saved and restored on both the found and
        ' not-found paths. A caller that already set the flag keeps it set afterwards.
        DrawThreadBusy = True

        'Get the layer by passing the drawing name as the key
        TempLayer = DrawingCollection(DrawingName)
        If Not TempLayer Is Nothing Then

            'Load the point with information
            TempPoint.Parent = DrawingName
            ' A point shape holds exactly one vertex, so Vertices is sized to a single element
            ' before the point is stored.
            ReDim TempPoint.Vertices(0)
            TempPoint.ObjType = DrawObjectType.Point
            ' The fill setting comes from the layer. This overload sets no colours or pen width on
            ' the point.
            TempPoint.FillPolys = TempLayer.FillPolys

            TempPoint.Vertices(0) = Point
            TempPoint.CalcDrawingObjectExtents()

            'Add the point to the layer
            TempLayer.Add(TempPoint)
            TempLayer.IsDirty = True
            DrawThreadBusy = WasDrawThreadBusy
            ' Returns the index the layer gave the point when it was added, or -1 when no layer
            ' has that name.
            Return TempPoint.Index
        Else
            DrawThreadBusy = WasDrawThreadBusy
            Return -1
        End If
    End Function

    Public Function AddPoint(ByVal DrawingName As String, ByVal X As Double, ByVal Y As Double, ByVal LineColor As Color, ByVal FillColor As Color, ByVal PenWidth As Single) As Integer
        Dim TempPoint As GK_Point
        Dim TempLayer As GK_DrawingLayer
        Dim WasDrawThreadBusy As Boolean

        'Create a new GK_Point object
        TempPoint = New GK_Point

        'Turn on the flag that stops drawing operations on a new thread
        WasDrawThreadBusy = DrawThreadBusy
        DrawThreadBusy = True

        'Get the layer by passing the drawing name as the key
        TempLayer = DrawingCollection(DrawingName)
        ' This runs before the layer lookup, so it happens even when the layer is missing.
        ' IsLatLon is given Y first, then X. When it reports geographic values, X and Y go to
        ' ConvertGeotoUTM with the current UTM zone, and the vertex stores whatever X and Y hold
        ' afterwards.
        If CommonFunctions.IsLatLon(Y, X) Then CommonFunctions.ConvertGeotoUTM(X, Y, CommonFunctions.mUTMZone)

        If Not TempLayer Is Nothing Then

            'Load the point with information
            TempPoint.Parent = DrawingName
            ReDim TempPoint.Vertices(0)
            TempPoint.ObjType = DrawObjectType.Point
            TempPoint.Vertices(0).X = X
            TempPoint.Vertices(0).Y = Y
            TempPoint.FillPolys = TempLayer.FillPolys
            TempPoint.LineColor = LineColor
            TempPoint.PenWidth = PenWidth
            TempPoint.FillColor = FillColor

            'Calculate the extents and add it to the layer
            TempPoint.CalcDrawingObjectExtents()
            TempLayer.Add(TempPoint)
            TempLayer.IsDirty = True

            DrawThreadBusy = WasDrawThreadBusy
            Return TempPoint.Index
        Else
            DrawThreadBusy = WasDrawThreadBusy
            Return -1
        End If
    End Function

    Public Function AddPointZ(ByVal DrawingName As String, ByVal Point As PointZ, ByVal LineColor As Color, ByVal FillColor As Color, ByVal PenWidth As Single) As Integer
        Dim TempPoint As GK_PointZ
        Dim TempLayer As GK_DrawingLayer
        Dim WasDrawThreadBusy As Boolean


        'Create a new GK_Point object
        TempPoint = New GK_PointZ

        'Turn on the flag that stops drawing operations on a new thread
        WasDrawThreadBusy = DrawThreadBusy
        DrawThreadBusy = True

        'Get the layer by passing the drawing name as the key
        TempLayer = DrawingCollection(DrawingName)
        If Not TempLayer Is Nothing Then

            'Load the point with information
            TempPoint.Parent = DrawingName
            ReDim TempPoint.Vertices(0)
            ' The point's Z is also copied into Value. The whole PointZ, Z included, is stored as
            ' the single vertex.
            TempPoint.Value = Point.Z
            TempPoint.ObjType = DrawObjectType.PointZ
            TempPoint.FillPolys = TempLayer.FillPolys

            TempPoint.Vertices(0) = Point
            TempPoint.LineColor = LineColor
            TempPoint.FillColor = FillColor
            TempPoint.PenWidth = PenWidth
            TempPoint.CalcDrawingObjectExtents()

            'Add the point to the layer
            TempLayer.Add(TempPoint)
            TempLayer.IsDirty = True
            DrawThreadBusy = WasDrawThreadBusy
            Return TempPoint.Index
        Else
            DrawThreadBusy = WasDrawThreadBusy
            Return -1
        End If
    End Function

    Public Function AddPolyLine(ByVal DrawingName As String, ByVal Points() As PointZ, ByVal LineColor As Color, ByVal FillColor As Color, ByVal LineWidth As Single) As Integer
        Dim TempPolyLine As GK_PolyLine
        Dim TempLayer As GK_DrawingLayer
        Dim NumVertices() As Integer
        ReDim NumVertices(0)

        TempPolyLine = New GK_PolyLine

        'Get the DrawLayer
        TempLayer = DrawingCollection(DrawingName)
        If Not TempLayer Is Nothing Then

            TempPolyLine.Parent = DrawingName
            TempPolyLine.ObjType = DrawObjectType.PolyLine
            ' The line is described as one part. A single-entry array holding 0 is loaded into
            ' LoadNumPointsPerPoly to go with ObjectCount 1.
            TempPolyLine.ObjectCount = 1
            NumVertices(0) = 0
            TempPolyLine.LoadNumPointsPerPoly = NumVertices
            TempPolyLine.Vertices = Points
            ' Extents are computed from the supplied points before the styling is applied. Unlike
            ' AddPoint, this function leaves the draw-thread flag alone.
            TempPolyLine.CalcDrawingObjectExtents()
            TempPolyLine.LineColor = LineColor
            TempPolyLine.FillColor = FillColor
            TempPolyLine.PenWidth = LineWidth
            TempPolyLine.FillPolys = TempLayer.FillPolys
            TempLayer.Add(TempPolyLine)
            TempLayer.IsDirty = True
            Return TempPolyLine.Index
        Else
            Return -1
        End If
    End Function

    Public Function AddPolyLineZ(ByVal DrawingName As String, ByVal Points() As PointZ, ByVal LineColor As Color, ByVal FillColor As Color, ByVal LineWidth As Single) As Integer
        Dim TempPolyLine As GK_PolyLine
        Dim TempLayer As GK_DrawingLayer
        Dim NumVertices() As Integer
        ReDim NumVertices(0)

        TempPolyLine = New GK_PolyLine

        'Get the DrawLayer
        TempLayer = DrawingCollection(DrawingName)
        If Not TempLayer Is Nothing Then

            TempPolyLine.Parent = DrawingName
            ' Same as AddPolyLine except for the PolyLineZ object type. The same GK_PolyLine class
            ' carries the Z values in its vertices.
            TempPolyLine.ObjType = DrawObjectType.PolyLineZ
            TempPolyLine.ObjectCount = 1
            NumVertices(0) = 0
            TempPolyLine.LoadNumPointsPerPoly = NumVertices
            TempPolyLine.Vertices = Points
            TempPolyLine.CalcDrawingObjectExtents()
            TempPolyLine.LineColor = LineColor
            TempPolyLine.FillColor = FillColor
            TempPolyLine.PenWidth = LineWidth
            TempPolyLine.FillPolys = TempLayer.FillPolys
            TempLayer.Add(TempPolyLine)
            TempLayer.IsDirty = True
            Return TempPolyLine.Index
        Else
            Return -1
        End If
    End Function

    Public Function AddPolygon(ByVal DrawingName As String, ByVal Points() As PointZ, ByVal LineColor As Color, ByVal FillColor As Color, ByVal LineWidth As Single) As Integer
        Dim TempPolygon As GK_Polygon
        Dim TempLayer As GK_DrawingLayer
        Dim mArea As Double

        TempPolygon = New GK_Polygon

        'Get the DrawLayer
        TempLayer = DrawingCollection(DrawingName)

        If Not TempLayer Is Nothing Then

            TempPolygon.Parent = DrawingName
            TempPolygon.ObjType = DrawObjectType.Polygon
            TempPolygon.Vertices = Points
            ' Extents come only from the vertex coordinates, so the possible reversal below leaves
            ' them valid.
            TempPolygon.CalcDrawingObjectExtents()

            'This code reverses the polygon if it was defined in the
            'opposite direction
            mArea = TempPolygon.Circumference
            mArea = TempPolygon.Area
            ' A negative Area means the ring runs in the opposite direction. Reversing the vertex
            ' order flips the sign. For example, a 10 by 10 square reporting -100 reports 100
            ' after Array.Reverse, so stored polygons keep one orientation.
            If mArea < 0 Then
                System.Array.Reverse(TempPolygon.Vertices)
                mArea = TempPolygon.Area
            End If

            TempPolygon.FillPolys = TempLayer.FillPolys
            TempPolygon.LineColor = LineColor
            TempPolygon.FillColor = FillColor
            TempPolygon.PenWidth = LineWidth


            TempLayer.Add(TempPolygon)

            TempLayer.IsDirty = True
            Return TempPolygon.Index
        Else
            Return -1
        End If

    End Function

    Public Function AddPolyPolygon(ByVal DrawingName As String, ByVal Points() As PointZ, ByVal LinePen As System.Drawing.Pen, ByVal Fill As Boolean, ByVal FillBrushColor As Color, ByVal IslandBrushColor As System.Drawing.Color) As Integer
        Dim TempPolyPolygon As GK_PolyPolygon
        Dim TempLayer As GK_DrawingLayer

        TempPolyPolygon = New GK_PolyPolygon

        'Get the DrawLayer
        TempLayer = DrawingCollection(DrawingName)

        If Not TempLayer Is Nothing Then

            TempPolyPolygon.Parent = DrawingName
            TempPolyPolygon.ObjType = DrawObjectType.PolyPolygon
            TempPolyPolygon.Vertices = Points
            TempPolyPolygon.IslandBrushColor = IslandBrushColor
            ' Unlike the other shape functions, the fill flag comes from the Fill argument, not
            ' from the layer. The outline colour and width are read from the pen's Color and
            ' Width.
            TempPolyPolygon.FillPolys = Fill
            TempPolyPolygon.FillColor = FillBrushColor
            TempPolyPolygon.LineColor = LinePen.Color
            TempPolyPolygon.PenWidth = LinePen.Width
            TempPolyPolygon.CalcDrawingObjectExtents()

            TempLayer.Add(TempPolyPolygon)

            TempLayer.IsDirty = True
            Return TempPolyPolygon.Index
        Else
            Return -1
        End If

    End Function

    ''' <summary>
    ''' Returns a Polyline with no parent and no index. This function
    ''' should be modified to something more clear about why this info
    ''' is not contained inside the object created.  This function does
    ''' not add the object to the layer.  See comments about writing
    ''' polylines to the SHP file.
    ''' </summary>
    ''' <param name="PointArray"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PolyLineBuilder(ByVal PointArray() As PointZ) As GK_PolyLine
        Dim returnval As GK_PolyLine

        returnval = New GK_PolyLine
        returnval.Vertices = PointArray
        returnval.ObjType = DrawObjectType.PolyLine
        returnval.CalcDrawingObjectExtents()

        Return returnval
    End Function

    ''' <summary>
    ''' Returns a Polygon with no parent and no index. This function
    ''' should be modified t something more clear about why this info
    ''' is not contained inside the object created.  This function does
    ''' not add the object to the layer.  See comments about writing
    ''' polylines to the SHP file.
    ''' </summary>
    ''' <param name="PointArray"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PolygonBuilder(ByVal PointArray() As PointZ) As GK_Polygon
        Dim returnval As GK_Polygon
        Dim NumberOfVertices As Integer

        returnval = New GK_Polygon
        NumberOfVertices = PointArray.GetLength(0)
        ' Appends a copy of the first point when the first and last points differ in X or Y, so
        ' the ring closes (4 points become 5). An empty array fails at PointArray(0).
        ' ReDim Preserve rebinds only this ByVal parameter, so the caller's array keeps its
        ' length.
        If PointArray(0).X <> PointArray(NumberOfVertices - 1).X OrElse PointArray(0).Y <> PointArray(NumberOfVertices - 1).Y Then
            ReDim Preserve PointArray(NumberOfVertices)
            PointArray(NumberOfVertices) = PointArray(0)
        End If
        returnval.Vertices = PointArray
        returnval.ObjType = DrawObjectType.Polygon
        returnval.CalcDrawingObjectExtents()

        Return returnval
    End Function

    Public Sub ExplodePolyPolygon()
        Dim AdvSI As SelectedDrawingObject
        Dim TempLayer As GK_DrawingLayer
        Dim DrawObj As GK_DrawingObject
        Dim PolyPoly As GK_PolyPolygon
        Dim NewFileName As String
        Dim NewLayer As GK_DrawingLayer
        Dim POIndex As Integer

        If Me.SelectedDrawingObjects.Count > 0 Then

            For Each sdo As KeyValuePair(Of Integer, SelectedDrawingObject) In SelectedDrawingObjects
                AdvSI = sdo.Value
                TempLayer = DrawingCollection.Item(AdvSI.LayerName)
                If Not TempLayer Is Nothing Then
                    DrawObj = TempLayer.Item(AdvSI.DrawingIndex)
                    If DrawObj.ObjType = DrawObjectType.PolyPolygon Then
                        PolyPoly = DirectCast(DrawObj, GK_PolyPolygon)
                        ' The new name adds "-Exploded" before the extension in the same
                        ' directory. For example, "maps\fields.shp" becomes
                        ' "maps\fields-Exploded.shp".
                        NewFileName = Path.GetDirectoryName(TempLayer.LayerName) & "\" & Path.GetFileNameWithoutExtension(TempLayer.LayerName) & "-Exploded" & Path.GetExtension(TempLayer.LayerName)
                        ' Explode returns a separate layer holding the polypolygon's parts as
                        ' GK_Polygon objects. It is named, given a fresh attribute table with the
                        ' integer GKT_IDX column, and given the source layer's type.
                        NewLayer = PolyPoly.Explode
                        NewLayer.LayerName = NewFileName
                        NewLayer.LayerDataTable = New DataTable(NewFileName)
                        NewLayer.LayerDataTable.Columns.Add("GKT_IDX", System.Type.GetType("System.Int32"))
                        NewLayer.LayerSource = TempLayer.LayerSource
                        If Not NewLayer Is Nothing Then
                            NewLayer.FillPolys = DrawObj.FillPolys
                            ' Each part copies the original's fill colour, pen width and line
                            ' colour, and gets an attribute row numbered from 1. A polypolygon
                            ' with three parts gets GKT_IDX values 1, 2 and 3.
                            POIndex = 1
                            For Each NewDrawObj As GK_Polygon In NewLayer
                                NewDrawObj.FillColor = DrawObj.FillColor
                                NewDrawObj.PenWidth = DrawObj.PenWidth
                                NewDrawObj.LineColor = DrawObj.LineColor
                                Dim newrow As DataRow = NewLayer.LayerDataTable.NewRow()
                                newrow("GKT_IDX") = POIndex
                                NewLayer.LayerDataTable.Rows.Add(newrow)
                                POIndex += 1
                            Next
                            ' The exploded layer is added to the collection before SaveLayerAsSHP
                            ' is called, with the new name used as both arguments. No LayerAdded
                            ' event is raised here.
                            DrawingCollection.Add(NewLayer)
                            SaveLayerAsSHP(NewFileName, NewFileName, False, False)
                        End If
                    End If
                Else
                    ' A missing layer only shows a message, and the loop goes on with the
                    ' remaining selected objects.
                    MessageBox.Show("Couldn't Find a Layer With a Selected PolyPolygon.")
                End If
            Next
        End If

    End Sub

    Public Function ExplodePolyPolygonToSameLayer() As Boolean
        Dim AdvSI As SelectedDrawingObject
        Dim TempLayer As GK_DrawingLayer
        Dim DrawObj As GK_DrawingObject
        Dim PolyPoly As GK_PolyPolygon

        If Me.SelectedDrawingObjects.Count > 0 Then

            For Each sdo As KeyValuePair(Of Integer, SelectedDrawingObject) In SelectedDrawingObjects
                AdvSI = sdo.Value
                TempLayer = DrawingCollection.Item(AdvSI.LayerName)
                If Not TempLayer Is Nothing Then
                    DrawObj = TempLayer.Item(AdvSI.DrawingIndex)
                    If DrawObj.ObjType = DrawObjectType.PolyPolygon Then
                        PolyPoly = DirectCast(DrawObj, GK_PolyPolygon)
                        ' The parts are written into the same layer first. The original
                        ' polypolygon is then removed by its Index, so the parts stand in its
                        ' place.
                        PolyPoly.ExplodeToCurrentLayer(TempLayer)
                        TempLayer.Remove(DrawObj.Index)
                    End If
                Else
                    MessageBox.Show("Couldn't Find a Layer With a Selected PolyPolygon.")
                    ' Returns False at the first selected object whose layer is missing. Objects
                    ' handled earlier in the loop stay exploded.
                    Return False
                End If
            Next
            Return True
        Else
            ' False also means nothing was selected. True means each selected object's layer was
            ' found, whether or not any of them was a polypolygon.
            Return False
        End If
    End Function
#End Region



#Region "Private"

    Private Function AddSwathPolygon(ByVal Pos As MapDisplayControl.PositionObject, ByVal Value As Double, ByVal DBFields() As String, ByVal DBValues() As Object) As Integer
        Dim SwathPolyObj As New GK_Polygon
        Dim Polyv(4) As PointZ
        Dim aLayer As GK_DrawingLayer
        Dim Index As Integer

        ' A previous left X of 0 marks a fresh start. The current edge points are only stored, 0
        ' is returned, and no polygon is made, because a strip needs two positions.
        If SWPPrevLSP.X = 0 Then
            SWPPrevLSP.X = Pos.LeftSwathOffsetX
            SWPPrevLSP.Y = Pos.LeftSwathOffsetY
            SWPPrevRSP.X = Pos.RightSwathOffsetX
            SWPPrevRSP.Y = Pos.RightSwathOffsetY
            Return 0
        End If

        ' Positions more than 3000 ms apart (TickCount difference) do not form a strip. The else
        ' branch only moves the previous points forward, so a pause starts a new swath at the next
        ' position.
        If System.Environment.TickCount - Me.LastSwathPolyTick < 3000 Then
            If Not (DBFields Is Nothing Or DBValues Is Nothing) Then


                ' The ring runs current left, current right, previous right, previous left, then
                ' back to current left in slot 4. The strip is closed with five vertices.
                Polyv(0).X = Pos.LeftSwathOffsetX
                Polyv(0).Y = Pos.LeftSwathOffsetY
                Polyv(1).X = Pos.RightSwathOffsetX
                Polyv(1).Y = Pos.RightSwathOffsetY

                Polyv(2).X = SWPPrevRSP.X
                Polyv(2).Y = SWPPrevRSP.Y
                Polyv(3).X = SWPPrevLSP.X
                Polyv(3).Y = SWPPrevLSP.Y
                Polyv(4) = Polyv(0)

                ' The polygon is built only when current left Y and previous right Y differ by
                ' less than 100. Otherwise the previous points below are still advanced.
                If Math.Abs(Polyv(0).Y - Polyv(2).Y) < 100 Then
                    SwathPolyObj.Parent = SwathPolyLayer
                    SwathPolyObj.ObjType = DrawObjectType.Polygon
                    SwathPolyObj.Vertices = Polyv
                    SwathPolyObj.CalcDrawingObjectExtents()
                    SwathPolyObj.Value = Value

                    ' Each accepted strip goes to the swath shapefile writer with the stored field
                    ' names and values in mSPDBFields and mSPDBVals, whether or not it is drawn.
                    SPSHP.WriteSwathPolygon(SwathPolyObj, mSPDBFields, mSPDBVals)

                    If mDrawSwathPoly Then

                        ' The last slot of TempPolys is always the free one. While the draw thread
                        ' is busy, the strip fills it and the array grows by one. Starting from
                        ' length 1, a busy call fills slot 0 and grows the array to 2. The next
                        ' free call fills slot 1, flushes both strips to the layer and resets the
                        ' array to one empty slot.
                        If DrawThreadBusy Then
                            Me.TempPolys(Me.TempPolys.Length - 1) = SwathPolyObj
                            ReDim Preserve Me.TempPolys(Me.TempPolys.Length)
                        Else
                            Me.TempPolys(Me.TempPolys.Length - 1) = SwathPolyObj
                            aLayer = DrawingCollection(SwathPolyLayer)
                            ' Buffered strips are drawn onto the scratch surface with black
                            ' one-pixel lines. DestGraphics is switched back to OSG after the
                            ' loop, so later drawing returns to the main off-screen bitmap.
                            Me.DrawParam.DestGraphics = Me.TempRedraw
                            For I As Integer = 0 To TempPolys.Length - 1
                                Me.TempPolys(I).PenWidth = 1
                                Me.TempPolys(I).LineColor = Color.Black
                                aLayer.Add(Me.TempPolys(I))
                                Index = Me.TempPolys(I).Index
                                Me.TempPolys(I).Draw(Me.DrawParam)
                            Next
                            Me.DrawParam.DestGraphics = Me.OSG
                            ReDim Me.TempPolys(0)
                        End If
                    End If
                End If
            End If
            SWPPrevLSP.X = Pos.LeftSwathOffsetX
            SWPPrevLSP.Y = Pos.LeftSwathOffsetY
            SWPPrevRSP.X = Pos.RightSwathOffsetX
            SWPPrevRSP.Y = Pos.RightSwathOffsetY

        Else
            SWPPrevLSP.X = Pos.LeftSwathOffsetX
            SWPPrevLSP.Y = Pos.LeftSwathOffsetY
            SWPPrevRSP.X = Pos.RightSwathOffsetX
            SWPPrevRSP.Y = Pos.RightSwathOffsetY
        End If

        ' The tick is refreshed on every call after the first, so the 3000 ms window is measured
        ' from the previous position. The function returns 1 whether or not a strip was written.
        Me.LastSwathPolyTick = Environment.TickCount

        Return 1

    End Function

    'Attempts to remove a layer with a name that ends with the setting
    'that is passed.  If the layer name contains a path and file extension
    'then the description should be "ends with the file name and extension.
    Public Function RemoveLayerThatEndsWith(ByVal EndsWithString As String) As Boolean
        Dim DrawingLayer As GK_DrawingLayer
        Dim RasterLayer As GK_RasterLayer
        Dim LayerName As String
        Dim returnval As Boolean

        returnval = False

        ' Only the first drawing layer whose name ends with the text is removed. The loop exits
        ' right after RemoveLayer and does not go on enumerating the collection it just changed.
        For Each DrawingLayer In Me.DrawingCollection
            If DrawingLayer.LayerName.EndsWith(EndsWithString) Then
                LayerName = DrawingLayer.LayerName
                RemoveLayer(DrawingLayer.LayerName)
                ' The name is copied before removal, and LayerRemoved is raised with that copy.
                RaiseEvent LayerRemoved(LayerName)

                returnval = True
                Exit For
            End If
        Next

        ' The raster collection is searched on its own. One call can remove one drawing layer and
        ' one raster layer, and returns True if either was found.
        For Each RasterLayer In Me.RasterCollection
            If RasterLayer.LayerName.EndsWith(EndsWithString) Then
                LayerName = RasterLayer.LayerName
                RemoveLayer(RasterLayer.LayerName)
                RaiseEvent LayerRemoved(LayerName)

                returnval = True
                Exit For
            End If
        Next

        ' When both collections are now empty, the map is marked unscaled. The next layer added
        ' then gets a fresh scale.
        If Me.DrawingCollection.Count + Me.RasterCollection.Count <= 0 Then
            Me.mIsMapScaled = False
        End If

        Return returnval
    End Function

#End Region

End Class
