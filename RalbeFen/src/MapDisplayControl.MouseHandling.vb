' Turns mouse input on the map picture into map actions. Each press, drag and release is converted
' from pixels to map coordinates and passed to whichever tool flags are set: rectangle zoom, click
' zoom, pan, image extraction, rectangle and polygon selection, measuring, profiling, shape
' drawing and vertex editing. MouseDown starts an action and records where it began, MouseMove
' updates a rubber band or a moving end vertex, and MouseUp or a right click completes it. Rubber
' bands are drawn with an XOR pen on a device context taken at press, so each GetDC at a press
' must be matched by the release in FocusRectMouseUp or at the end of a pan.
Imports System.Runtime.InteropServices
Imports System.Collections.ObjectModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports GK_GDAL
Imports gdalconst_csharp
Imports os = System.IO.Path
Imports BitMiracle.LibTiff.Classic
Imports bt = BitMiracle.LibTiff
Imports Ionic.Zip
Imports NetTopologySuite
Imports DevComponents.DotNetBar

Partial Public Class MapDisplayControl
    Inherits System.Windows.Forms.UserControl

#Region "Handle Mouse Down"

    ''' <summary>
    ''' With the left button, the click is converted to map units and, only on a scaled map, offered
    ''' to every active tool in turn, so one click can feed several tools. The rectangle tools are
    ''' checked first because FocusRectMouseDown turns off click zoom and pan before those checks
    ''' are reached. With the right button, the handler finishes polygon selection, profiles and
    ''' drawings, applies Alt or Control vertex edits, and always clears the navigation tools.
    ''' </summary>
    Private Sub MapPicture_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MapPicture.MouseDown

        ' x and y are only set inside the scaled-map branch; otherwise they keep their default of
        ' 0.
        Dim x As Double
        Dim y As Double

        ' Modifier keys are read once so that every Alt and Control test below sees the same
        ' state. The tests compare for equality, so Alt held together with another modifier
        ' matches neither.
        ModKey = Control.ModifierKeys

        Select Case e.Button

            Case Windows.Forms.MouseButtons.Left

                If IsMapScaled = True Then

                    '======Set the starting point coords
                    x = DrawParam.grScaleLeft + e.X / DrawParam.MetersPerGraphicsPixX
                    ' x grows rightwards from grScaleLeft and y falls from grScaleTop because
                    ' screen Y grows downward. For example, with grScaleLeft 500000, grScaleTop
                    ' 4000000 and both divisors 0.5, pixel (100, 40) gives x 500200 and y 3999920.
                    y = DrawParam.grScaleTop - e.Y / DrawParam.MetersPerGraphicsPixY

                    ' The selected objects follow the mouse from here to where the button is released.
                    If _MoveSelectedObjectWithMouse = True Then
                        ' The press position is the reference for the drag offset that MouseUp
                        ' adds to every vertex of ObjectsToMoveWithMouse.
                        MoveStartX = x
                        MoveStartY = y
                    End If

                    'Handle moving vert for currently editing objects
                    If _EditPoint IsNot Nothing AndAlso _EditPoint.VertToEdit > -1 Then
                        ' VertToEdit above -1 means a vertex was picked. MovingVertice tells
                        ' MouseUp to write the release position into the edited vertex.
                        _EditPoint.MovingVertice = True
                        _EditPoint.Draw(DrawParam)
                    End If
                    If _EditPointZ IsNot Nothing AndAlso _EditPointZ.VertToEdit > -1 Then
                        _EditPointZ.MovingVertice = True
                        _EditPointZ.Draw(DrawParam)
                    End If
                    If _EditPolyLine IsNot Nothing AndAlso _EditPolyLine.VertToEdit > -1 Then
                        _EditPolyLine.MovingVertice = True
                        _EditPolyLine.Draw(DrawParam)
                    End If
                    If _EditPolygon IsNot Nothing AndAlso _EditPolygon.VertToEdit > -1 Then
                        _EditPolygon.MovingVertice = True
                        _EditPolygon.Draw(DrawParam)
                    End If
                    If _EditPolyPolygon IsNot Nothing AndAlso _EditPolyPolygon.VertToEdit > -1 Then
                        _EditPolyPolygon.MovingVertice = True
                        _EditPolyPolygon.Draw(DrawParam)
                    End If

                    ' The three rectangle modes share ZRStart/ZRStop, rcDraw and the XOR device
                    ' context, and each has its own flag (ZWFP, IEFP, SelectFP) that MouseMove and
                    ' MouseUp test to know a band is open.
                    If ZoomToRectangle = True Then

                        'start the rectangle
                        ZWFP = True
                        ' Each tool sets SetFindDrawing to False on its first click, and
                        ' ClearNavBools sets it back to True.
                        SetFindDrawing = False
                        FocusRectMouseDown(e.X, e.Y)

                    End If

                    If IERect = True Then
                        'start the rectangle
                        IEFP = True
                        SetFindDrawing = False
                        FocusRectMouseDown(e.X, e.Y)

                    End If

                    If mSelectRect = True Then
                        'start the rectangle
                        SelectFP = True
                        SetFindDrawing = False
                        FocusRectMouseDown(e.X, e.Y)

                    End If

                    ' ZoomIn and ZoomOut take the northing before the easting.
                    If ZIOC = True Then
                        'set the length of the zoom
                        ZoomIn(y, x)

                    End If

                    If ZOOC = True Then
                        'set the length of the zoom
                        ZoomOut(y, x)
                    End If

                    ' The hit test covers only the active layer. A miss returns -1 and leaves the
                    ' current selection as it was.
                    If mFindDrawingOn = True Then

                        Dim currDest As String = mActiveLayer
                        Dim FoundIndex As Integer = HitTest(e.X, e.Y, currDest)

                        If FoundIndex <> -1 Then
                            UpdateSelectedDrawings(currDest, FoundIndex)
                            DrawSelectedObjects()
                        End If

                    End If

                    ' A pan shows a dotted red XOR line from the press point to the cursor. The
                    ' device context and pen created here are released in MouseUp when the pan is
                    ' performed.
                    If POC = True Then
                        'If we are panning
                        hWndCanvas = Me.MapPicture.Handle
                        hDC = WinAPI.GetDC(hWndCanvas)
                        hPen = WinAPI.CreatePen(WinAPI.ApiPenStyle.PS_DOT, 1, WinAPI.ColorToInteger(Color.Red))
                        hOldPen = WinAPI.SelectObject(hDC, hPen)
                        WinAPI.SetROP2(hDC, WinAPI.ROP.R2_XORPEN)

                        ' PSP stops a pan that is already under way from being restarted. It stays
                        ' True until MouseUp performs the pan.
                        If e.Button = Windows.Forms.MouseButtons.Left AndAlso PSP = False Then
                            SetFindDrawing = False 'This is cleared out when a pan is performed
                            PStartX = x
                            PStartY = y
                            xStart = e.X
                            yStart = e.Y
                            xStop = xStart
                            yStop = yStart
                            PrevPPointX = e.X
                            PrevPPointY = e.Y
                            PSP = True
                        End If

                    End If

                    ' Multi point mode samples the source raster at the click and, when there is a
                    ' value, adds a styled point whose Z is that value, plus a matching attribute
                    ' row.
                    If mDrawMultiPoint Then

                        '=====Get the drawing collection
                        Dim TDColl As GK_DrawingLayer = DrawingCollection(MultiPointDrawingDestLayer)

                        If TDColl IsNot Nothing Then

                            '=====Get the current mouse location
                            Dim pt As Structures.PointZ = New Structures.PointZ()
                            pt.X = x
                            pt.Y = y

                            '=====Find the raster layer to grab the raster value from
                            Dim TRast As GK_RasterLayer = RasterCollection(MultiPointValueSourceLayer)
                            Dim rastName As String = ""
                            Dim noDataName As String = ""
                            Dim pPixFormat As System.Drawing.Imaging.PixelFormat = Nothing
                            Dim pUserValues() As Single = Nothing

                            '=====Get the current raster value and apply it to the new drawing we'll be adding
                            Dim RastVal As Single = TRast.GetRasterValue(x, y, rastName, noDataName, pPixFormat, pUserValues)

                            If RastVal <> SingleNullVal Then

                                pt.Z = RastVal
                                ' AddPoint returns the new object's index, which is used to fetch
                                ' the point and style it as a black circle of size 4.
                                Dim ObjID As Integer = AddPoint(MultiPointDrawingDestLayer, pt)
                                Dim CurrPoint As GK_Point = TDColl(ObjID)
                                CurrPoint.FillColor = Color.Black
                                CurrPoint.LineColor = Color.Black
                                CurrPoint.PointSize = 4
                                CurrPoint.PointStyle = Structures.PointStyleEnum.Circle

                                '=====Assign values to the datatable
                                Dim TRow As DataRow = TDColl.LayerDataTable.NewRow()
                                Dim RastColor As Color = TRast.GetRasterColor(x, y)
                                ' Copies are converted so that Latitude and Longitude receive
                                ' geographic values while x and y keep map units.
                                Dim curr_y As Double = y
                                Dim curr_x As Double = x

                                '=====Convert to geo
                                ConvertUTMtoGEO(curr_x, curr_y, mUTMZone)

                                '=== Set the information pertaining to the raster at this point 
                                TRow("Latitude") = curr_y
                                TRow("Longitude") = curr_x
                                TRow("MPVal") = RastVal
                                TRow("MPColor") = WinAPI.ColorToInteger(RastColor)
                                ' This is the text form of the sampled colour, for example 255-0-0
                                ' for pure red.
                                TRow("MPColorText") = RastColor.R & "-" & RastColor.G & "-" & RastColor.B

                                ' Count is read after AddPoint, so it includes the new point; for
                                ' example, 5 when it is the fifth object in the layer.
                                TRow("GKT_IDX") = TDColl.Count
                                TDColl.LayerDataTable.Rows.Add(TRow)

                            End If

                            TDColl.RenderDrawingLayer(DrawParam, 1)

                            Me.Invalidate()


                        End If


                    End If

                    If mbDrawing = True Then
                        'Now if we're drawing objects, then
                        'here's where we'll put the code to do it.

                        If mDrawCircle = True Then
                            SetFindDrawing = False
                            ' In circle mode only the centre is recorded on press. MouseMove
                            ' rebuilds the outline from the cursor distance, and MouseUp fixes it.
                            DrawingLine = New GK_XYZLine(DrawParam)
                            CurrTempObj = DrawingLine
                            mCircCentPoint.X = x
                            mCircCentPoint.Y = y
                            DrawingFirstPoint = True

                        Else
                            ' The first click creates the temporary line with one vertex, and
                            ' MouseMove then adds a second vertex that follows the cursor. On each
                            ' later click, the vertex that was following the cursor stays where it
                            ' is and the vertex added here becomes the new moving end.
                            If DrawingLine Is Nothing Then
                                DrawingLine = New GK_XYZLine(DrawParam)
                                CurrTempObj = DrawingLine
                                DrawingLine.AddVertice(DrawParam, x, y, 0)
                                DrawingFirstPoint = True
                            Else

                                ' Alt-click removes the last vertex instead of adding one, and the
                                ' shortened line is reported again through MeasureOutPut.
                                If ModKey = Keys.Alt Then

                                    DrawingLine.DeleteLastVertice(DrawParam)
                                    Me.MapPicture.Invalidate()
                                    RaiseEvent MeasureOutPut(DrawingLine)

                                Else
                                    DrawingLine.AddVertice(DrawParam, x, y, 0)
                                    RaiseEvent MeasureOutPut(DrawingLine)

                                End If

                            End If

                            ' Point and PointZ need only one click, so drawing mode ends right
                            ' after it.
                            If mDrawingType = Structures.DrawObjectType.Point Then bDrawing = False
                            If mDrawingType = Structures.DrawObjectType.PointZ Then bDrawing = False
                        End If

                    End If

                    ' Measuring builds its own temporary line the same way as drawing and reports
                    ' the line through MeasureOutPut after each new vertex.
                    If mMeasure = True Then
                        'Now if we're measure
                        SetFindDrawing = False
                        If MeasureLine Is Nothing Then
                            MeasureLine = New GK_XYZLine(DrawParam)
                            CurrTempObj = MeasureLine
                            MeasureLine.AddVertice(DrawParam, x, y, 0)
                            MeasureFirstPoint = True
                        Else
                            MeasureLine.AddVertice(DrawParam, x, y, 0)
                            RaiseEvent MeasureOutPut(MeasureLine)
                        End If
                    End If

                    If mProfile = True Then
                        'Now if we're profiling
                        SetFindDrawing = False
                        ' Each profile vertex takes its Z from the profile raster at that
                        ' position. If no such raster is found, a message is shown and the tool is
                        ' switched off.
                        Dim TRast As GK_RasterLayer = RasterCollection(_ProfileLayer)

                        If TRast IsNot Nothing Then
                            If ProfileLine Is Nothing Then
                                ProfileLine = New GK_XYZLine(DrawParam)
                                CurrTempObj = ProfileLine
                                Dim z As Double = 0
                                Dim rastName As String = ""
                                Dim noDataName As String = ""
                                Dim pPixFormat As System.Drawing.Imaging.PixelFormat
                                Dim pUserValues() As Single = New Single(0) {}
                                z = TRast.GetRasterValue(x, y, rastName, noDataName, pPixFormat, pUserValues)

                                ProfileLine.AddVertice(DrawParam, x, y, z)
                                ProfileFirstPoint = True
                            Else

                                Dim z As Double = 0
                                Dim rastName As String = ""
                                Dim noDataName As String = ""
                                Dim pPixFormat As System.Drawing.Imaging.PixelFormat
                                Dim pUserValues() As Single = New Single(0) {}
                                z = TRast.GetRasterValue(x, y, rastName, noDataName, pPixFormat, pUserValues)

                                ProfileLine.AddVertice(DrawParam, x, y, z)
                                RaiseEvent ProfilePathOutPut(ProfileLine)

                            End If
                        Else
                            MessageBox.Show("No Profile Layer Selected")
                            mProfile = False
                        End If
                    End If

                    ' Polygon selection collects vertices the same way. The right button closes
                    ' the ring and runs the selection.
                    If mSelectPoly = True Then
                        'Now if we're selecting a polygon
                        SetFindDrawing = False
                        If PolySelect Is Nothing Then
                            PolySelect = New GK_XYZLine(DrawParam)
                            CurrTempObj = PolySelect
                            PolySelect.AddVertice(DrawParam, x, y, 0)
                            PolySelectFirstPoint = True
                        Else
                            PolySelect.AddVertice(DrawParam, x, y, 0)
                        End If

                    End If

                    '=====Raise event
                    RaiseEvent MouseDown(y, x, e.X, e.Y)

                End If 'If IsMapScaled = True Then

                ' This sample uses x and y as set above, which are 0 when the map is not scaled.
                ' The value found becomes the target image's new null value.
                If mLookForNewNullVal = True Then

                    Dim tz As Double = 0
                    Dim rastName As String = ""
                    Dim noDataName As String = ""
                    Dim pPixFormat As System.Drawing.Imaging.PixelFormat
                    Dim pUserValues() As Single = New Single(0) {}
                    tz = RasterCollection(mTargetImage).GetRasterValue(x, y, rastName, noDataName, pPixFormat, pUserValues)

                    ChangeNullValue(mTargetImage, tz)
                End If

            Case Windows.Forms.MouseButtons.Right

                ' Ending a measurement clears all tool flags, and this also clears mSelectPoly
                ' before the check below is reached.
                If Measure = True Then

                    ClearNavBools()

                End If

                If mSelectPoly = True Then
                    'close off the line
                    If PolySelect IsNot Nothing Then

                        ' Appending the first vertex closes the ring before the enclosed objects
                        ' are selected. The outline is then drawn on OSG and the temporary line is
                        ' dropped.
                        PolySelect.AddVertice(DrawParam, PolySelect.xVertices(0), PolySelect.yVertices(0), 0)

                        SelectObjectsInPolygon(PolySelect)
                        OSG.DrawLines(New Pen(Color.Black), PolySelect.ScreenPointsF)
                        Me.MapPicture.Invalidate()
                        PolySelect = Nothing
                        CurrTempObj = Nothing
                    End If
                End If

                If Profile = True Then
                    'Here we wrap up the profile Line
                    'We should cut the line to the desired length here
                    If _ProfileLayer IsNot Nothing Then
                        ' GetProfile builds the final line from the clicked path. Both lines are
                        ' rescaled to the current view, and the result replaces ProfileLine so
                        ' that it is what gets drawn. A Nothing result leaves the path unreported.
                        Dim ProfLine As GK_XYZLine = GetProfile(_ProfileLayer, ProfileLine)

                        If ProfLine IsNot Nothing Then

                            ProfLine.ChangeScalingFactors(DrawParam)
                            ProfileLine.ChangeScalingFactors(DrawParam)
                            ProfileLine = ProfLine

                            CurrTempObj = ProfileLine
                            Me.MapPicture.Invalidate()

                            If ProfileLine IsNot Nothing Then
                                OSG.DrawLines(New Pen(Color.Black), ProfileLine.ScreenPointsF)
                            End If

                            RaiseEvent ProfilePathCompleted(ProfLine, Nothing, Nothing)
                        End If
                    End If

                    ' ClearNavBools runs in both branches, so every right click resets the
                    ' navigation and selection tools.
                    ClearNavBools()

                Else
                    ClearNavBools()

                End If
                ' A drawing in progress is ended: DrawingCompleted is raised and drawing mode is
                ' turned off.
                If mbDrawing = True Then
                    ClearNavBools()
                    RaiseEvent DrawingCompleted()
                    bDrawing = False
                End If

                If Not _EditPolyLine Is Nothing Then
                    If _EditPolyLine.VertToEdit > -1 Then
                        ' On an edited vertex, Alt with the right click deletes that vertex and
                        ' Control inserts one; any other modifier only redraws.
                        If ModKey = Keys.Alt Then
                            _EditPolyLine.DeleteVertice(DrawParam)
                        End If
                        If ModKey = Keys.Control Then
                            _EditPolyLine.InsertVertice(DrawParam)
                        End If
                        _EditPolyLine.Draw(DrawParam)
                    End If
                End If
                If Not _EditPolygon Is Nothing Then
                    If _EditPolygon.VertToEdit > -1 Then
                        If ModKey = Keys.Alt Then
                            _EditPolygon.DeleteVertice(DrawParam)
                        End If
                        If ModKey = Keys.Control Then
                            _EditPolygon.InsertVertice(DrawParam)
                        End If
                        _EditPolygon.Draw(DrawParam)
                    End If
                End If

                ' PolyPolygon edits get no vertex delete or insert here, only a redraw.
                If Not _EditPolyPolygon Is Nothing Then
                    If _EditPolyPolygon.VertToEdit > -1 Then
                        _EditPolyPolygon.Draw(DrawParam)
                    End If
                End If

        End Select


    End Sub

#End Region

#Region "Select Objects"

    ''' <summary>
    ''' Selects the objects of the named layer that lie inside PolyIn by copying its vertices into a
    ''' temporary line and running the same polygon selection as the right-click tool. The active
    ''' layer is switched to LayerToSelectObjects for the duration and then restored, so the
    ''' caller's active layer is unchanged. PolyIn needs at least one vertex, because the closing
    ''' check reads the last and first entries.
    ''' </summary>
    Public Sub SelectObjectInPolygon(ByVal LayerToSelectObjects As String, ByVal PolyIn As GK_Polygon)

        'This function will select the drawing objects in teh provided drawing layer
        'That fall in the given polygon.

        '-= Get the current active layer
        Dim PrevActiveLayer As String = mActiveLayer

        '-= Set the active layer as the target layer to operate on for selection
        mActiveLayer = LayerToSelectObjects

        '-= Create new drawing with given polygon
        Dim PolySelect As GK_XYZLine = New GK_XYZLine(DrawParam)

        '-= Add all of the vertices of our poly in point form
        Dim pArrayPts() As Structures.PointZ = PolyIn.Vertices
        ' Z is set to 0, because only the plan position matters for selection.
        For Each pnt As Structures.PointZ In pArrayPts
            PolySelect.AddVertice(DrawParam, pnt.X, pnt.Y, 0)
        Next

        If PolySelect IsNot Nothing Then

            '-= Ensure that polygon closes up
            Dim last_pnt_idx As Integer = PolySelect.xVertices.Count - 1
            ' The ring is closed only when it is still open, so an already closed polygon does not
            ' get a duplicate closing vertex.
            If Not (PolySelect.xVertices(last_pnt_idx) = PolySelect.xVertices(0) And _
                    PolySelect.yVertices(last_pnt_idx) = PolySelect.yVertices(0)) Then

                PolySelect.AddVertice(DrawParam, PolySelect.xVertices(0), PolySelect.yVertices(0), 0)
            End If


            SelectObjectsInPolygon(PolySelect)
            OSG.DrawLines(New Pen(Color.Black), PolySelect.ScreenPointsF)
            Me.MapPicture.Invalidate()
            PolySelect = Nothing
            CurrTempObj = Nothing
        End If

        '-= Reset the active layer to what it was
        mActiveLayer = PrevActiveLayer

    End Sub

#End Region

#Region "Zoom In Out Stuff"

    ''' <summary>
    ''' Starts a rubber-band rectangle at the press pixel. It turns off click zoom and pan, sets
    ''' start and stop to the same pixel, and takes the window's device context with a dotted red
    ''' XOR pen. Because XOR drawing is its own inverse, MouseMove erases the previous rectangle by
    ''' drawing it again before drawing the new one.
    ''' </summary>
    Private Sub FocusRectMouseDown(ByVal X As Integer, ByVal Y As Integer)
        'I guess this will hold for zooming and pic extraction
        ZIOC = False
        ZOOC = False
        POC = False
        ZRStartX = X
        ZRStartY = Y
        ZRStopX = X
        ZRStopY = Y

        hWndCanvas = Me.MapPicture.Handle
        hDC = WinAPI.GetDC(hWndCanvas)
        hPen = WinAPI.CreatePen(WinAPI.ApiPenStyle.PS_DOT, 1, WinAPI.ColorToInteger(Color.Red))
        hOldPen = WinAPI.SelectObject(hDC, hPen)
        WinAPI.SetROP2(hDC, WinAPI.ROP.R2_XORPEN)

        Dim LocX As Integer = X
        Dim LocY As Integer = Y

        ' LocX and LocY equal X and Y, so the first rectangle has zero width and height.
        rcDraw = New System.Drawing.Rectangle(LocX, LocY, X - LocX, Y - LocY)
        DrawFocusRectangle(hDC, rcDraw)
    End Sub

    ''' <summary>
    ''' Completes whatever the press started: it commits moved vertices, shifts selected objects by
    ''' the drag, performs the pan, closes the rectangle tools and fixes a circle. The release
    ''' position is converted to map units as in MouseDown, but without the scaled-map check.
    ''' </summary>
    Private Sub MapPicture_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MapPicture.MouseUp

        'added 12-06-2010 Adds the ability to move the screen off edge
        MovedForOffScreenOnce = False

        'Set the end point coords
        Dim y As Double = DrawParam.grScaleTop - e.Y / DrawParam.MetersPerGraphicsPixY
        Dim x As Double = DrawParam.grScaleLeft + e.X / DrawParam.MetersPerGraphicsPixX

        ' A moved point takes the release position as its single vertex. The map is redrawn and
        ' the edit overlay is then drawn on top.
        If Not _EditPoint Is Nothing Then
            If _EditPoint.MovingVertice = True Then
                _EditPoint.MovingVertice = False
                _EditPoint.Vertices(0).X = x
                _EditPoint.Vertices(0).Y = y
                DrawMap()
            End If
            _EditPoint.Draw(DrawParam)
            Me.Invalidate()
        End If
        If Not _EditPointZ Is Nothing Then
            If _EditPointZ.MovingVertice = True Then
                _EditPointZ.MovingVertice = False
                _EditPointZ.Vertices(0).X = x
                _EditPointZ.Vertices(0).Y = y
                DrawMap()
            End If
            _EditPointZ.Draw(DrawParam)
            Me.Invalidate()
        End If
        If Not _EditPolyLine Is Nothing Then
            If _EditPolyLine.MovingVertice = True Then
                _EditPolyLine.MovingVertice = False
                ' The vertex picked at press, held in VertToEdit, takes the release position.
                _EditPolyLine.Vertices(_EditPolyLine.VertToEdit).X = x
                _EditPolyLine.Vertices(_EditPolyLine.VertToEdit).Y = y
                DrawMap()
            End If
            _EditPolyLine.Draw(DrawParam)
            Me.Invalidate()
        End If
        If Not _EditPolygon Is Nothing Then
            If _EditPolygon.MovingVertice = True Then
                _EditPolygon.MovingVertice = False
                _EditPolygon.Vertices(_EditPolygon.VertToEdit).X = x
                _EditPolygon.Vertices(_EditPolygon.VertToEdit).Y = y
                DrawMap()
            End If
            _EditPolygon.Draw(DrawParam)
            Me.Invalidate()
        End If
        If Not _EditPolyPolygon Is Nothing Then
            If _EditPolyPolygon.MovingVertice = True Then
                _EditPolyPolygon.MovingVertice = False
                _EditPolyPolygon.Vertices(_EditPolyPolygon.VertToEdit).X = x
                _EditPolyPolygon.Vertices(_EditPolyPolygon.VertToEdit).Y = y
                DrawMap()
            End If
            _EditPolyPolygon.Draw(DrawParam)
            Me.Invalidate()
        End If

        If _MoveSelectedObjectWithMouse = True Then
            ' Every vertex of each selected object moves by the drag, as AdjustDrawingGeoReference
            ' moves a layer; the extents follow and the layers are marked as changed.
            For Each SelObj As KeyValuePair(Of Integer, SelectedDrawingObject) In ObjectsToMoveWithMouse
                Dim MoveLayer As GK_DrawingLayer = DrawingCollection(SelObj.Value.LayerName)
                Dim MoveObj As GK_DrawingObject = MoveLayer(SelObj.Value.DrawingIndex)
                For PointIDX As Integer = 0 To MoveObj.Vertices.Count - 1
                    ' For example, a press at x 1000 and release at 1030 adds 30 to every X of the
                    ' object, and Y shifts the same way.
                    MoveObj.Vertices(PointIDX).X += x - MoveStartX
                    MoveObj.Vertices(PointIDX).Y += y - MoveStartY
                Next
                ' CalcLayerExtents is given the moved object, so the object's own extents are
                ' recomputed first.
                MoveObj.CalcDrawingObjectExtents()
                MoveLayer.CalcLayerExtents(MoveObj)
                MoveLayer.IsDirty = True
            Next
            DrawMap()
        End If

        If POC = True And PSP = True Then
            'If we are panning
            PStopX = x
            PStopY = y
            ' The offset is start minus stop, so a drag from x 1000 to 1200 passes -200 for x. The
            ' pen is deleted and the device context released here, which ends the pan begun on
            ' press.
            PanOver(PStartX - PStopX, PStartY - PStopY)
            PSP = False
            WinAPI.DeleteObject(WinAPI.SelectObject(hDC, hOldPen))
            WinAPI.ReleaseDC(hWndCanvas, hDC)
        End If

        If ZWFP = True And ZoomToRectangle = True Then
            'If we are zooming to the rectangle
            'or extracting the picture
            Dim TRect As RectangleF = FocusRectMouseUp(e.X, e.Y)
            ScaleMapToRectangle(TRect.X, TRect.Y, TRect.Right, TRect.Bottom, True, True)
            ZWFP = False
            ZoomRectangle = False
        End If

        If IERect = True And IEFP = True Then
            'If we are zooming to the rectangle
            'or extracting the picture
            Dim TRect As RectangleF = FocusRectMouseUp(e.X, e.Y)

            'Create the temp raster here
            Dim trastName As String
            If _ImageExtractPolygon Is Nothing Then
                ' The temporary raster is named from the raster count, for example Temp-3 when
                ' three rasters are loaded. Without an extract polygon the rectangle bounds are
                ' passed; with one, the call takes no bounds.
                trastName = ExtractRasterFromRGBBitmap("Temp-" & RasterCollection.Count, IESource, _
                                                       TRect.X, TRect.Y, TRect.Right, TRect.Bottom, _
                                                       InterpolationMode.HighQualityBicubic)

                RaiseEvent NewTempImageCreated(trastName)
            Else
                trastName = ExtractRasterFromRGBBitmap("Temp-" & RasterCollection.Count, IESource, _
                                                                      InterpolationMode.HighQualityBicubic)
                RaiseEvent NewTempImageCreated(trastName)
            End If

            ImageExtractRectangle = False
            DrawMap() ' draws the image extract rectangle
        End If

        If mSelectRect = True And SelectFP = True Then
            'If we are selecting a rectangle
            Dim TRect As RectangleF = FocusRectMouseUp(e.X, e.Y)
            SelectObjectsInRectangle(TRect)

            SelectFP = False
            SelectByRectangle = False
        End If

        If mbDrawing = True And DrawingFirstPoint = True And mDrawCircle = True Then
            Dim DoDrawCirc As Boolean = True

            If DoDrawCirc = True Then
                'If we're drawing a Circle of a certain radius
                Dim radius As Double = 0

                '======Calculate the circle radius
                radius = DistancePythag(mCircCentPoint.X, mCircCentPoint.Y, x, y)

                '======Calculate the points on the circle
                Dim px() As Double = Nothing
                Dim py() As Double = Nothing
                Dim pz() As Double = Nothing
                Dim sp() As Point = Nothing
                Dim spF() As PointF = Nothing

                '======Calc the points in the circle and set them to nothing
                CalcPointsInCircle(mCircCentPoint.X, mCircCentPoint.Y, radius, px, py, sp, spF, DrawParam)
                ' pz is a zero-filled array with the same bounds as px, so every outline vertex
                ' gets Z 0. The release radius becomes the fixed size of the circle.
                ReDim pz(px.GetUpperBound(0))

                '=====Set the array and finish the line we use to draw the circle
                DrawingLine.xVertices = px
                DrawingLine.yVertices = py
                DrawingLine.zVertices = pz
                DrawingLine.ScreenPoints = sp
                DrawingLine.ScreenPointsF = spF
                MapPicture.Invalidate()

                DrawingFirstPoint = False
                mDrawCircle = False

                '=====Raise Events
                RaiseEvent CircleRadius(0)

                bDrawing = False
            End If


        End If

        ' Raised on every release, whether or not a tool acted, with the northing before the
        ' easting.
        RaiseEvent MouseUp(y, x, e.X, e.Y)

    End Sub

    ''' <summary>
    ''' Converts the band's pixel corners to a map rectangle and tears the band down. X is always
    ''' the western edge and Width is never negative. Y is always the northern edge and Height is
    ''' zero or negative, because the northing falls as screen Y grows. For example, with grScaleTop
    ''' 4000 and divisor 1, a drag from Y 10 to Y 50 gives Y 3990, Height -40 and Bottom 3950.
    ''' </summary>
    Private Function FocusRectMouseUp(ByVal X As Integer, ByVal Y As Integer) As RectangleF
        Dim retRect As New RectangleF
        ' The corners come from ZRStart and ZRStop, which MouseMove keeps at the cursor.
        If ZRStopX > ZRStartX Then
            ' Values are narrowed to Single, which keeps about seven significant digits, so large
            ' projected coordinates are held to coarser steps.
            retRect.X = Convert.ToSingle(DrawParam.grScaleLeft + ZRStartX / DrawParam.MetersPerGraphicsPixX)
            retRect.Width = Convert.ToSingle(DrawParam.grScaleLeft + ZRStopX / DrawParam.MetersPerGraphicsPixX) - retRect.X
        Else
            retRect.X = Convert.ToSingle(DrawParam.grScaleLeft + ZRStopX / DrawParam.MetersPerGraphicsPixX)
            retRect.Width = Convert.ToSingle(DrawParam.grScaleLeft + ZRStartX / DrawParam.MetersPerGraphicsPixX) - retRect.X
        End If

        If ZRStopY > ZRStartY Then
            retRect.Y = Convert.ToSingle(DrawParam.grScaleTop - ZRStartY / DrawParam.MetersPerGraphicsPixY)
            retRect.Height = Convert.ToSingle(DrawParam.grScaleTop - ZRStopY / DrawParam.MetersPerGraphicsPixY) - retRect.Y

        Else
            retRect.Y = Convert.ToSingle(DrawParam.grScaleTop - ZRStopY / DrawParam.MetersPerGraphicsPixY)
            retRect.Height = -1 * (retRect.Y - Convert.ToSingle(DrawParam.grScaleTop - ZRStartY / DrawParam.MetersPerGraphicsPixY))
        End If

        ' Drawing the last rectangle again erases it through XOR before the pen is deleted and the
        ' device context released. This call therefore has to follow a matching
        ' FocusRectMouseDown.
        DrawFocusRectangle(hDC, rcDraw)
        WinAPI.DeleteObject(WinAPI.SelectObject(hDC, hOldPen))
        WinAPI.ReleaseDC(hWndCanvas, hDC)
        Return retRect
    End Function

#End Region

#Region "Handle Moving/Zooming/Drawing etc..."

    ''' <summary>
    ''' Tracks the cursor: it stores the pixel position and, on a scaled map, updates the status
    ''' bar, repaints edit overlays and advances each active rubber band or moving vertex.
    ''' </summary>
    Private Sub MapPicture_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MapPicture.MouseMove
        'If the mouse is moved then do these things

        Dim rastName As String = ""
        Dim noDataName As String = ""
        Dim pPixFormat As System.Drawing.Imaging.PixelFormat
        Dim pUserValues() As Single = New Single(0) {}

        MouseLocX = e.X
        MouseLocY = e.Y

        If mIsMapScaled = True Then
            Dim Easting As Double = DrawParam.grScaleLeft + e.X / DrawParam.MetersPerGraphicsPixX
            Dim Northing As Double = DrawParam.grScaleTop - e.Y / DrawParam.MetersPerGraphicsPixY

            'Handle moving off edge of screen while doing math if we're drawing stuff
            If mbDrawing = True And DrawingFirstPoint = True Then
                HandleMovingOffEdgeOfScreen(Easting, Northing)
            End If
            If mProfile = True And ProfileFirstPoint = True Then
                HandleMovingOffEdgeOfScreen(Easting, Northing)
            End If

            UpdateStatBarCoords(Northing, Easting, e.X, e.Y)

            If Not _EditPoint Is Nothing Then
                ' Copying TempScreenBitmap back onto OSG wipes the previous overlay before the
                ' edit object draws itself at the cursor.
                OSG.DrawImage(TempScreenBitmap, 0, 0)
                _EditPoint.MouseMove(MouseLocX, MouseLocY, DrawParam)
                Me.Invalidate()
            End If
            If Not _EditPointZ Is Nothing Then
                OSG.DrawImage(TempScreenBitmap, 0, 0)
                _EditPointZ.MouseMove(MouseLocX, MouseLocY, DrawParam)
                Me.Invalidate()
            End If
            If Not _EditPolyLine Is Nothing Then
                OSG.DrawImage(TempScreenBitmap, 0, 0)
                _EditPolyLine.MouseMove(MouseLocX, MouseLocY, DrawParam)
                Me.Invalidate()
            End If
            If Not _EditPolyPolygon Is Nothing Then
                OSG.DrawImage(TempScreenBitmap, 0, 0)
                _EditPolyPolygon.MouseMove(MouseLocX, MouseLocY, DrawParam)
                Me.Invalidate()
            End If
            If Not _EditPolygon Is Nothing Then
                OSG.DrawImage(TempScreenBitmap, 0, 0)
                _EditPolygon.MouseMove(MouseLocX, MouseLocY, DrawParam)
                Me.Invalidate()
            End If

            If POC = True And PSP = True Then
                'If we are panning
                DrawFocusLine(hDC, xStart, yStart, PrevPPointX, PrevPPointY)
                PrevPPointX = e.X
                PrevPPointY = e.Y
                DrawFocusLine(hDC, xStart, yStart, e.X, e.Y)
            End If

            If ZoomRectangle = True And ZWFP = True Then
                'If we are zooming to the rectangle
                'or extracting the picture
                ZRStopX = e.X
                ZRStopY = e.Y
                ' The rectangle uses the same erase-then-draw step. Its origin stays at the press
                ' pixel and only the width and height follow the cursor, so they become negative
                ' when the drag goes up or left.
                DrawFocusRectangle(hDC, rcDraw)
                rcDraw.Width = e.X - rcDraw.X
                rcDraw.Height = e.Y - rcDraw.Y
                DrawFocusRectangle(hDC, rcDraw)
            End If

            If IERect = True And IEFP = True Then
                'If we are zooming to the rectangle
                'or extracting the picture
                ZRStopX = e.X
                ZRStopY = e.Y
                DrawFocusRectangle(hDC, rcDraw)
                rcDraw.Width = e.X - rcDraw.X
                rcDraw.Height = e.Y - rcDraw.Y
                DrawFocusRectangle(hDC, rcDraw)
            End If

            If mSelectRect = True And SelectFP = True Then
                'If we are selecting a rectangle
                'or extracting the picture
                ZRStopX = e.X
                ZRStopY = e.Y
                DrawFocusRectangle(hDC, rcDraw)
                rcDraw.Width = e.X - rcDraw.X
                rcDraw.Height = e.Y - rcDraw.Y
                DrawFocusRectangle(hDC, rcDraw)
            End If


            If mbDrawing = True And DrawingFirstPoint = True Then
                'Now, if we're drawing the following lines will handle things
                If mDrawCircle = True Then
                    'If we're drawing a circle, this is where
                    'we handle adding vertices to make up the outline
                    'of the circle
                    '=====Declare variables we'll need
                    Dim radius As Double = 0
                    Dim px() As Double = Nothing
                    Dim py() As Double = Nothing
                    Dim sp() As Point = Nothing
                    Dim spF() As PointF = Nothing

                    '=====Calculate the radius
                    radius = DistancePythag(mCircCentPoint.X, mCircCentPoint.Y, Easting, Northing)

                    '=====Raise the event
                    RaiseEvent CircleRadius(UOMConvert.ConvertLinear(radius, UOM.LinearMeasureUnit.Meter, mLinearMeasureUnit))

                    CalcPointsInCircle(mCircCentPoint.X, mCircCentPoint.Y, radius, px, py, sp, spF, DrawParam)
                    DrawingLine.xVertices = px
                    DrawingLine.yVertices = py
                    DrawingLine.ScreenPoints = sp
                    DrawingLine.ScreenPointsF = spF
                    MapPicture.Invalidate()

                ElseIf DrawingLine.PointCount > 1 Then
                    'If we're drawing a line by clicking down and moving the mouse
                    'Then these next lines will ensure that vertices are added into
                    'the drawing at the coordinates where the user wants them

                    MapPicture.Invalidate()
                    DrawingLine.ReplaceLastVertice(DrawParam, Easting, Northing, 0)

                    RaiseEvent MeasureOutPut(DrawingLine)
                Else
                    'If the line doesn't yet have enough points, then
                    'Add this point

                    DrawingLine.AddVertice(DrawParam, Easting, Northing, 0)
                End If
            End If

            ' Measuring follows the same two cases: the last vertex follows the cursor once there
            ' are two or more.
            If mMeasure = True And MeasureFirstPoint = True Then
                'Handle stuff in here for measuring (Basically should be the same as the stuff above for drawing
                If MeasureLine.PointCount > 1 Then

                    MeasureLine.ReplaceLastVertice(DrawParam, Easting, Northing, 0)
                    MapPicture.Invalidate()
                    RaiseEvent MeasureOutPut(MeasureLine)
                Else
                    MeasureLine.AddVertice(DrawParam, Easting, Northing, 0)
                End If
            End If
            If mSelectPoly = True And PolySelectFirstPoint = True Then
                'Handle stuff in here for selecting by polygon (Basically should be the same as the stuff above for drawing
                If Not PolySelect Is Nothing Then
                    If PolySelect.PointCount > 1 Then

                        PolySelect.ReplaceLastVertice(DrawParam, Easting, Northing, 0)
                        MapPicture.Invalidate()
                    Else
                        PolySelect.AddVertice(DrawParam, Easting, Northing, 0)

                    End If
                End If
            End If
            ' The moving end of a profile also samples the profile raster, so its Z matches the
            ' cursor position.
            If mProfile = True And ProfileFirstPoint = True Then
                'Handle stuff in here for profiling 

                Dim TRast As GK_RasterLayer = RasterCollection(_ProfileLayer)

                If TRast IsNot Nothing Then
                    If ProfileLine.PointCount > 1 Then

                        Dim z As Double = TRast.GetRasterValue(Easting, Northing, rastName, noDataName, pPixFormat, pUserValues)
                        ProfileLine.ReplaceLastVertice(DrawParam, Easting, Northing, z)
                        MapPicture.Invalidate()
                        RaiseEvent ProfilePathOutPut(ProfileLine)
                    Else
                        Dim z As Double = TRast.GetRasterValue(Easting, Northing, rastName, noDataName, pPixFormat, pUserValues)
                        ProfileLine.AddVertice(DrawParam, Easting, Northing, z)

                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' When a tool's moving end comes within 2% of the view's width or height of any edge, calls
    ''' Pan with the cursor position and moves the end vertex there. For example, grScaleLeft 500000
    ''' and width 1000 give a 20-unit margin, so eastings below 500020 or above 500980 trigger it.
    ''' The Double coordinates are narrowed to Single on the way in.
    ''' </summary>
    Private Sub HandleMovingOffEdgeOfScreen(ByVal Easting As Single, ByVal Northing As Single)
        If Easting < DrawParam.grScaleLeft + DrawParam.grScaleWidth * 0.02 _
            Or Easting > DrawParam.grScaleLeft + DrawParam.grScaleWidth - DrawParam.grScaleWidth * 0.02 _
            Or Northing > DrawParam.grScaleTop - DrawParam.grScaleHeight * 0.02 _
            Or Northing < DrawParam.grScaleTop - DrawParam.grScaleHeight + DrawParam.grScaleHeight * 0.02 Then
            ' MovedForOffScreenOnce allows one pan per visit to the margin. It is reset when the
            ' cursor returns inside the margin and on mouse up. A zero easting or northing is
            ' excluded.
            If MovedForOffScreenOnce = False AndAlso (Not (Easting = 0) And Not (Northing = 0)) Then

                Pan(Northing, Easting)
                MovedForOffScreenOnce = True
                If Profile = True Then
                    ProfileLine.ReplaceLastVertice(DrawParam, Easting, Northing, 0)
                End If
                If bDrawing = True Then
                    DrawingLine.ReplaceLastVertice(DrawParam, Easting, Northing, 0)

                End If

                MapPicture.Invalidate()
                RaiseEvent MeasureOutPut(DrawingLine)
            End If
        Else
            MovedForOffScreenOnce = False
        End If
    End Sub

#End Region

#Region "Selecting rasters, vectors etc.."

    ''' <summary>
    ''' Shows the raster picker filled with every loaded raster's name in collection order. After
    ''' the modal dialog closes, it returns the name read from TempString and then empties
    ''' TempString so a later call cannot return a stale choice. With no rasters loaded, the list is
    ''' empty.
    ''' </summary>
    Public Function SelectRasterFromList() As String
        Dim fSelectList As New DialogRasterPick
        Dim Layers() As String = Nothing
        Dim SelectLayer As String = ""
        ReDim Layers(RasterCollection.Count - 1)

        Dim x As Integer = 0
        For Each tRast As GK_RasterLayer In RasterCollection
            Layers(x) = tRast.LayerName
            x += 1
        Next

        fSelectList.FillLayerList(Layers, SelectLayer)
        fSelectList.ShowDialog()
        SelectLayer = TempString
        TempString = ""
        Return SelectLayer
    End Function

#End Region

    ''' <summary>
    ''' Resets every navigation and selection tool flag and sets SetFindDrawing back to True.
    ''' Drawing mode and the edit objects are not touched here.
    ''' </summary>
    Private Sub ClearNavBools()
        'clear out the nav tools
        ZoomInOnClick = False
        ZoomOutOnClick = False
        PanOnClick = False
        ZoomRectangle = False
        SetFindDrawing = True
        Measure = False
        Profile = False
        HelperLine = ""
        mSelectPoly = False
        mSelectRect = False

    End Sub

End Class
