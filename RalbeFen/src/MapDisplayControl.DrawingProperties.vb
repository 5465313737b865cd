' Handles the map control's interactive tools and the settings behind them. Setting bDrawing to
' True turns the other tools off. Setting it to False while a sketch is in progress turns that
' sketch into an object in the destination layer, and AddDBRec then appends an attribute row with
' its coordinates or measurements. The drawing and profile tools switch each other off, so turning
' profiling on can commit an open sketch. The folder and calibration properties read and write
' shared CommonFunctions fields rather than instance state. Option Compare Text makes the string
' comparisons here, including the data-type names in AddDBRec, case-insensitive.
Option Compare Text
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports OSGeo.GDAL
Imports OSGeo.OSR
Imports GKGraphics
Imports GK_GDAL

Partial Public Class MapDisplayControl
    Inherits UserControl

    ''' <summary>
    ''' True posts helper text and switches off zoom, pan, find, profile and measure. False only
    ''' commits anything when DrawingLine holds a sketch. The destination must then exist both as a
    ''' file on disk and as a DrawingCollection key under the same string.
    ''' </summary>
    Property bDrawing() As Boolean
        Get
            Return mbDrawing
        End Get
        Set(ByVal value As Boolean)
            Dim Index As Integer
            ' The flag is stored before either branch runs, so it is already False while the
            ' sketch is committed; the later assignments in each case repeat the same value.
            mbDrawing = value
            If value = True Then
                ZoomOutOnClick = False
                ZoomInOnClick = False
                PanOnClick = False
                ZoomRectangle = False

                SetFindDrawing = False
                Profile = False
                Measure = False
                _HelperLine = "Drawing Tool Selected, Left Click each Point, to Define the New Object, Right Click to Finish"
                RaiseEvent HelperLineChanged()
            Else
                If DrawingLine IsNot Nothing Then
                    ' The same string serves as a file path here and as the collection key just
                    ' below.
                    Dim MFI As FileInfo = New FileInfo(mDrawingDestLayer)
                    Dim SLayer As GK_DrawingLayer
                    Dim SObject As GK_DrawingObject
                    Dim SColor As Color
                    Dim SLineWidth As Single
                    Dim SFillColor As Color
                    SLayer = DrawingCollection.Item(mDrawingDestLayer)
                    ' An empty layer has no first object to copy a style from, so the shared
                    ' default fore colour is used for both line and fill, with a width of 1.
                    If SLayer.Count > 0 Then
                        SObject = SLayer.Item(0)
                        SColor = SObject.LineColor
                        SFillColor = SObject.FillColor
                        SLineWidth = SObject.PenWidth
                    Else
                        SColor = CommonFunctions.mDefForeColor
                        SFillColor = CommonFunctions.mDefForeColor
                        SLineWidth = 1
                    End If
                    If MFI.Exists = True Then
                        ' The colours and width actually passed to the Add calls come from this
                        ' settings file, converted from RGB quads, not from the layer's first
                        ' object.
                        Dim DrawingSettings As DrawingAttributes = New DrawingAttributes
                        DrawingSettings.GetFromFile(DrawingDestLayer)
                        Select Case mDrawingType
                            Case DrawObjectType.Point
                                ' A point uses only the first clicked vertex. The returned Index
                                ' is the object's position in the layer, which AddDBRec uses to
                                ' find it again.
                                Index = AddPoint(DrawingDestLayer, DrawingLine.xVertices(0), DrawingLine.yVertices(0), _
                                WinAPI.RGBQuadToColor(DrawingSettings.DrawingLineColor), WinAPI.RGBQuadToColor(DrawingSettings.DrawingFillColor), _
                                CSng(DrawingSettings.DrawingLineWidth))

                                AddDBRec(DrawingDestLayer, Index)

                                ' The sketch is cleared before the redraw. The GK_XYZLine made
                                ' afterwards is replaced by Nothing a few steps later, so the case
                                ' ends with no sketch, no temp object and DrawingFirstPoint False.
                                DrawingFirstPoint = False
                                DrawingLine = Nothing
                                CurrTempObj = Nothing

                                DrawMap()

                                DrawingLine = New GK_XYZLine(DrawParam)

                                mbDrawing = value

                                DrawingFirstPoint = False
                                DrawingLine = Nothing
                                CurrTempObj = Nothing

                            Case DrawObjectType.PointZ
                                ' The Z value is asked for in a modal dialog that defaults to "0".
                                ' A non-numeric entry makes CDbl throw, and the point is then not
                                ' added.
                                Dim Obox As DialogInputBox = New DialogInputBox
                                Dim PTZ As PointZ = Nothing
                                Obox.SetCaptions("Enter a Z Value for this Point", "Input Required", "0", True, False)
                                Obox.ShowDialog()
                                PTZ.X = DrawingLine.xVertices(0)
                                PTZ.Y = DrawingLine.yVertices(0)
                                PTZ.Z = CDbl(Obox.Value)

                                Index = AddPointZ(DrawingDestLayer, PTZ, WinAPI.RGBQuadToColor(DrawingSettings.DrawingLineColor), WinAPI.RGBQuadToColor(DrawingSettings.DrawingFillColor), _
                                DrawingSettings.DrawingLineWidth)

                                AddDBRec(DrawingDestLayer, Index)

                                DrawingFirstPoint = False

                                DrawMap()

                                DrawingLine = Nothing
                                CurrTempObj = Nothing

                                DrawMap()
                                DrawingLine = New GK_XYZLine(DrawParam)

                                mbDrawing = value

                                DrawingFirstPoint = False
                                DrawingLine = Nothing
                                CurrTempObj = Nothing

                            ' _AddObjectOnDraw decides who owns the result. When it is True, the
                            ' control stores the line in the layer, redraws and writes its row.
                            ' Otherwise a GK_PolyLine is built and handed to the host through
                            ' NewDrawingObjectCreated, with nothing stored or recorded.
                            Case DrawObjectType.PolyLine
                                If _AddObjectOnDraw = True Then
                                    Index = AddPolyLine(DrawingDestLayer, ConvertToPointsZ(DrawingLine.xVertices, DrawingLine.yVertices), WinAPI.RGBQuadToColor(DrawingSettings.DrawingLineColor), _
                                    WinAPI.RGBQuadToColor(DrawingSettings.DrawingFillColor), DrawingSettings.DrawingLineWidth)
                                    DrawMap()
                                    AddDBRec(DrawingDestLayer, Index)
                                Else
                                    Dim Polyline As GK_PolyLine = PolyLineBuilder(ConvertToPointsZ(DrawingLine.xVertices, DrawingLine.yVertices))
                                    RaiseEvent NewDrawingObjectCreated(mDrawingType, Polyline)
                                End If
                                DrawingFirstPoint = False
                                DrawingLine = Nothing
                                CurrTempObj = Nothing

                                mbDrawing = value

                            Case DrawObjectType.Polygon
                                ' The vertex ring is closed before the vertex arrays are read, so
                                ' the polygon built from them ends on its start point.
                                DrawingLine.ClosePolyline()
                                If _AddObjectOnDraw = True Then
                                    Index = AddPolygon(DrawingDestLayer, ConvertToPointsZ(DrawingLine.xVertices, DrawingLine.yVertices), WinAPI.RGBQuadToColor(DrawingSettings.DrawingLineColor), _
                                    WinAPI.RGBQuadToColor(DrawingSettings.DrawingFillColor), DrawingSettings.DrawingLineWidth)
                                    DrawMap()
                                    AddDBRec(DrawingDestLayer, Index)
                                Else
                                    Dim Polygon As GK_Polygon = PolygonBuilder(ConvertToPointsZ(DrawingLine.xVertices, DrawingLine.yVertices))
                                    RaiseEvent NewDrawingObjectCreated(mDrawingType, Polygon)
                                End If


                                DrawingFirstPoint = False
                                DrawingLine = Nothing
                                CurrTempObj = Nothing

                                mbDrawing = value
                            ' A multi-part sketch is still stored through AddPolygon as one ring,
                            ' no attribute row is written in this case, and the map is redrawn
                            ' whichever way the object was delivered.
                            Case DrawObjectType.PolyPolygon
                                DrawingLine.ClosePolyline()
                                If _AddObjectOnDraw = True Then
                                    Index = AddPolygon(DrawingDestLayer, ConvertToPointsZ(DrawingLine.xVertices, DrawingLine.yVertices), WinAPI.RGBQuadToColor(DrawingSettings.DrawingLineColor), _
                                        WinAPI.RGBQuadToColor(DrawingSettings.DrawingFillColor), DrawingSettings.DrawingLineWidth)
                                Else
                                    Dim Polygon As GK_Polygon = PolygonBuilder(ConvertToPointsZ(DrawingLine.xVertices, DrawingLine.yVertices))
                                    RaiseEvent NewDrawingObjectCreated(mDrawingType, Polygon)
                                End If

                                DrawMap()

                                DrawingFirstPoint = False
                                DrawingLine = Nothing
                                CurrTempObj = Nothing

                                mbDrawing = value
                        End Select
                    Else
                        ' With no destination file, the sketch is discarded. Because the flag is
                        ' already False, the tool stays off.
                        MessageBox.Show("Destination Drawing Layer not Selected")
                        DrawingFirstPoint = False
                        DrawingLine = Nothing
                    End If

                End If
            End If

        End Set

    End Property

    ''' <summary>
    ''' Finds the object by layer key and Index, adds any columns its shape type needs, fills a new
    ''' row with type defaults and then the measured values, and appends it. Elevation, GPSQual,
    ''' HDOP and VDOP are written only for point types; lines and polygons ignore them.
    ''' </summary>
    Sub AddDBRec(ByVal DrawingLayer As String, ByVal Index As Integer, Optional ByVal Elevation As Double = 0, _
    Optional ByVal GPSQual As Integer = 0, Optional ByVal HDOP As Single = 0, Optional ByVal VDOP As Single = 0)

        Dim SLyr As GK_DrawingLayer = DrawingCollection.Item(DrawingLayer)
        Dim DT As DataTable = SLyr.LayerDataTable
        Dim DR As DataRow
        Dim DObj As GK_DrawingObject = SLyr.Item(Index)
        Dim DLine As GK_PolyLine
        Dim DPoly As GK_Polygon
        Dim DPPoly As GK_PolyPolygon
        Dim cnt As Integer
        Dim ColumnsAdded As Boolean
        ' A layer made by AddDrawingLayer starts without the index and measure columns a loaded
        ' shapefile has; they are added as its shape type needs them.
        If DT.Columns("GKT_IDX") Is Nothing Then DT.Columns.Add("GKT_IDX", GetType(Integer))
        ' Every shape type except points gets a length column. Only polygons and multi-part
        ' polygons also get an area column.
        If DObj.ObjType <> DrawObjectType.Point And DObj.ObjType <> DrawObjectType.PointZ And DT.Columns("GKT_Length") Is Nothing Then DT.Columns.Add("GKT_Length", GetType(Double))
        If (DObj.ObjType = DrawObjectType.Polygon Or DObj.ObjType = DrawObjectType.PolyPolygon) And DT.Columns("GKT_Area") Is Nothing Then DT.Columns.Add("GKT_Area", GetType(Double))
        If DObj.ObjType = DrawObjectType.Point Or DObj.ObjType = DrawObjectType.PointZ Then
            ColumnsAdded = False
            If DT.Columns("Latitude") Is Nothing Then
                ' The empty third argument is the column expression, so these are plain stored
                ' columns rather than computed ones.
                DT.Columns.Add("Latitude", GetType(Double), "")
                ColumnsAdded = True
            End If
            If DT.Columns("Longitude") Is Nothing Then
                DT.Columns.Add("Longitude", GetType(Double), "")
                ColumnsAdded = True
            End If
            If DT.Columns("Elevation") Is Nothing Then
                DT.Columns.Add("Elevation", GetType(Double), "")
                ColumnsAdded = True
            End If

            If DT.Columns("GPS_Status") Is Nothing Then
                DT.Columns.Add("GPS_Status", GetType(Integer), "")
                ColumnsAdded = True
            End If

            If DT.Columns("HDOP") Is Nothing Then
                DT.Columns.Add("HDOP", GetType(Single), "")
                ColumnsAdded = True
            End If

            If DT.Columns("VDOP") Is Nothing Then
                DT.Columns.Add("VDOP", GetType(Single), "")
                ColumnsAdded = True
            End If
            ' ColumnsAdded is True when at least one GPS column was just added. The widened table
            ' is then written to the .dbf beside the layer before the new row is added, so the
            ' file's schema matches the table.
            If ColumnsAdded = True Then
                Dim SHP As SHPFileOps = New SHPFileOps
                ' The shapefile is opened from the layer name and the shared UTM zone. The .dbf
                ' written is the one at the layer's path with its extension changed.
                SHP.OpenSHPFile(SLyr.LayerName, CommonFunctions.mUTMZone, True)
                SHP.DBF.SaveDataTableToDBaseIV(Path.ChangeExtension(SLyr.LayerName, ".dbf"), DT, True)
                SHP.DBF.CloseDatabase()
                SHP.CloseSHPFiles()
            End If

        End If
        ' Each column of a handled type gets a default: "" for strings, the current time for
        ' dates, False for booleans and 0 for numbers. Columns of any other type stay DBNull until
        ' set below.
        DR = DT.NewRow()
        cnt = 0
        For Each dcol As DataColumn In DT.Columns
            Select Case dcol.DataType.ToString()
                Case "System.String"
                    DR(cnt) = ""
                Case "System.DateTime"
                    DR(cnt) = Date.Now()
                Case "System.Boolean"
                    DR(cnt) = False
                Case "System.Int32"
                    DR(cnt) = 0
                Case "System.Single"
                    DR(cnt) = 0
                Case "System.Double"
                    DR(cnt) = 0
            End Select

            ' cnt keeps the column ordinal in step with the For Each, so each default goes into
            ' the column just inspected.
            cnt += 1
        Next

        ' GKT_IDX is one more than the row count before the add. For example, 4 existing rows give
        ' 5. It follows the count, not the largest stored index, so after rows are removed it can
        ' repeat a value.
        DR("GKT_IDX") = DT.Rows.Count + 1
        Select Case DObj.ObjType
            Case DrawObjectType.Point, DrawObjectType.PointZ
                ' The first vertex's easting and northing are converted in place to longitude and
                ' latitude.
                Dim lon As Double = DObj.Vertices(0).X
                Dim lat As Double = DObj.Vertices(0).Y
                CommonFunctions.ConvertUTMtoGEO(lon, lat, CommonFunctions.mUTMZone)
                DR("Latitude") = lat
                DR("Longitude") = lon
                ' The values are rounded before storing. Elevation keeps 3 decimals and the
                ' dilution values keep 2, so an HDOP of 1.234 is stored as 1.23.
                DR("Elevation") = Math.Round(Elevation, 3)
                DR("GPS_Status") = GPSQual
                DR("HDOP") = Math.Round(HDOP, 2)
                DR("VDOP") = Math.Round(VDOP, 2)

            ' A simple line stores its raw length, rounded to one decimal with no unit conversion;
            ' 1234.56 becomes 1234.6. A polyline's length is first converted from meters to the
            ' shared linear unit.
            Case DrawObjectType.Line
                DLine = CType(DObj, GK_PolyLine)
                Dim val As Double = DLine.LineLength
                DR("GKT_Length") = Math.Round(val, 1)
            Case DrawObjectType.PolyLine
                DLine = CType(DObj, GK_PolyLine)
                Dim val As Double = UOMConvert.ConvertLinear(DLine.LineLength, UOM.LinearMeasureUnit.Meter, CommonFunctions.mLinearMeasureUnit)
                DR("GKT_Length") = Math.Round(val, 1)
            ' The perimeter and area are converted from meters and square meters to the shared
            ' units. The perimeter is kept to one decimal and the area to three.
            Case DrawObjectType.Polygon
                DPoly = CType(DObj, GK_Polygon)
                Dim lval As Double = UOMConvert.ConvertLinear(DPoly.Circumference, UOM.LinearMeasureUnit.Meter, CommonFunctions.mLinearMeasureUnit)
                Dim AVal As Double = UOMConvert.ConvertArea(DPoly.Area, UOM.AreaMeasureUnit.SquareMeters, CommonFunctions.mAreaMeasureUnit)
                DR("GKT_Length") = Math.Round(lval, 1)
                DR("GKT_Area") = Math.Round(AVal, 3)

            Case DrawObjectType.PolyPolygon
                DPPoly = CType(DObj, GK_PolyPolygon)
                Dim lval As Double = UOMConvert.ConvertLinear(DPPoly.Circumference, UOM.LinearMeasureUnit.Meter, CommonFunctions.mLinearMeasureUnit)
                Dim AVal As Double = UOMConvert.ConvertArea(DPPoly.Area, UOM.AreaMeasureUnit.SquareMeters, CommonFunctions.mAreaMeasureUnit)
                ' Dividing by 1 leaves the value unchanged, so Math.Round rounds to a whole number
                ' using its default round-half-to-even rule: 12.5 becomes 12 and 13.5 becomes 14.
                DR("GKT_Length") = Math.Round(lval / 1)
                DR("GKT_Area") = Math.Round(AVal, 3)
        End Select

        ' AcceptChanges leaves the new row marked Unchanged rather than Added, so any later step
        ' that saves only changed rows will not see it as new.
        DT.Rows.Add(DR)
        DT.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Every set resets ProfileFirstPoint. True switches off the other tools, including drawing,
    ''' which can commit an open sketch, and makes sure a raster layer is chosen. False keeps
    ''' ProfileLine but drops the temporary object.
    ''' </summary>
    Property Profile() As Boolean
        Get
            Return mProfile
        End Get
        Set(ByVal value As Boolean)
            Dim tLayer As String
            mProfile = value
            ProfileFirstPoint = False
            If value = True Then
                ProfileLine = Nothing
                ZoomOutOnClick = False
                ZoomInOnClick = False
                PanOnClick = False
                ZoomRectangle = False

                SetFindDrawing = False
                Measure = False
                bDrawing = False
                _HelperLine = "Profile Tool Selected, Left Click points that define the line, Right Click to Finish."
                RaiseEvent HelperLineChanged()
                ' The user is asked to pick a raster when none has been chosen, or when the stored
                ' name is no longer found in RasterCollection. Otherwise the previous choice is
                ' reused.
                If _ProfileLayer Is Nothing Then
                    tLayer = SelectRasterFromList()
                    _ProfileLayer = tLayer
                Else
                    If RasterCollection(_ProfileLayer) Is Nothing Then
                        tLayer = SelectRasterFromList()
                        _ProfileLayer = tLayer
                    Else
                        tLayer = _ProfileLayer
                    End If
                End If
            Else
                ' Invalidate queues a repaint of the picture box, so the temporary profile line
                ' disappears on the next paint.
                If ProfileLine IsNot Nothing Then
                    CurrTempObj = Nothing
                    MapPicture.Invalidate()
                End If
            End If
        End Set
    End Property

    Property ProfileLayer() As String
        Get
            Return _ProfileLayer
        End Get
        Set(ByVal value As String)
            _ProfileLayer = value
        End Set
    End Property

    Property MarkOffsetPosSel() As OffsetPos
        Get
            Return mOffsetPosSel
        End Get
        Set(ByVal Value As OffsetPos)
            mOffsetPosSel = Value
        End Set
    End Property

    ''' <summary>
    ''' The previous PositionObject is disposed before it is replaced, so callers must not keep
    ''' using an object they passed in earlier. Drawing, swath logging and mark updates run only for
    ''' a usable fix. GPSPositionUpdated is raised for every assignment, including Nothing and poor
    ''' fixes.
    ''' </summary>
    Property Position() As PositionObject
        Get
            Return CurrPos
        End Get
        Set(ByVal pos As PositionObject)
            If CurrPos IsNot Nothing Then
                CurrPos.Dispose()
            End If
            CurrPos = pos

            If CurrPos IsNot Nothing AndAlso (CurrPos.PositionMeetsQualityCriteria = True Or CurrPos.ContinueLogWithPoorGPS = True) Then
                ' While the draw thread is busy, the cursor update for this fix is skipped rather
                ' than waited for.
                If DrawThreadBusy = False Then
                    ' Boom drawing takes precedence over GPM spray booms, which take precedence
                    ' over the plain indicator. The boom modes take latitude and longitude, while
                    ' the plain indicator takes northing and easting.
                    If _DrawBoomsWithGPSCursor = True Then
                        DrawBoomsAndGPSCursor(CurrPos.GPSLat, CurrPos.GPSLon, _BoomWidthsFeet, _BoomOffsetHeading, _BoomOffsetDistance)
                    ElseIf _DrawGPMSprayBoomsWithGPSCursor = True Then
                        DrawGPMSprayBoomsAndGPSCursor(CurrPos.GPSLat, CurrPos.GPSLon, _BoomWidthsFeet, _BoomOffsetHeading, _BoomOffsetDistanceFirst, _BoomOffsetDistanceLast)
                    Else
                        DrawGPSIndicatorPositon(CurrPos.GPSNorthing, CurrPos.GPSEasting)
                    End If
                End If

                ' A swath polygon is logged only while logging is on, the speed is above 0.1 and
                ' logging is not paused, so a stationary receiver adds no swaths.
                If SPLogging = True And CurrPos.Speed > 0.1 And mSwathLogPaused = False Then
                    AddSwathPolygon(CurrPos, mSwathPolyValue, mSPDBFields, mSPDBVals)
                End If
                MarkDataUpdate(CurrPos)
            End If
            RaiseEvent GPSPositionUpdated(CurrPos)
        End Set
    End Property

    Function MaskRaster() As GK_RasterLayer
        Return _MaskRaster
    End Function

    Function MaskedRaster() As GK_RasterLayer
        Return _MaskedRaster
    End Function

    ''' <summary>
    ''' Nothing is ignored and leaves the previous folder in place. Other values get a trailing
    ''' backslash, so "C:\Data" is stored as "C:\Data\". The folder and its Settings and Templates
    ''' subfolders are created if missing, and the unit label list is then loaded into shared state.
    ''' </summary>
    Property SettingsFolder() As String
        Get
            Return CommonFunctions.mSettingsFolder
        End Get
        Set(ByVal value As String)
            Dim SFol As DirectoryInfo
            Dim Sset As DirectoryInfo
            If Not value Is Nothing Then
                If value.EndsWith("\") = False Then
                    value = value + "\"
                End If

                CommonFunctions.mSettingsFolder = value
                SFol = New DirectoryInfo(CommonFunctions.mSettingsFolder)
                If SFol.Exists = False Then
                    SFol.Create()
                End If

                Sset = New DirectoryInfo(CommonFunctions.mSettingsFolder + "Settings\")
                If Sset.Exists = False Then
                    Sset.Create()
                End If
                ' The new-layer dialog lists its templates from here.
                Directory.CreateDirectory(CommonFunctions.mSettingsFolder + "Templates\")

                ' The label file is then opened with FileMode.Open, which throws if the file is
                ' still missing. When it does not exist, this code relies on the dialog's
                ' SaveAndClose to create it.
                Dim MList As FileInfo = New FileInfo(CommonFunctions.mSettingsFolder + "Settings\MapUnitLabels.xml")
                If MList.Exists = False Then
                    Dim MapDefnBox As DialogMapUnits = New DialogMapUnits
                    MapDefnBox.Show()
                    MapDefnBox.SaveAndClose()
                    MapDefnBox.Close()

                End If
                Dim Fl As String = CommonFunctions.mSettingsFolder + "Settings\MapUnitLabels.xml"
                Dim UnitListSerializer As XmlSerializer = New XmlSerializer(GetType(List(Of String)))
                Using UnitListStream As FileStream = New FileStream(Fl, FileMode.Open)
                    CommonFunctions.MapUnitList = UnitListSerializer.Deserialize(UnitListStream)
                End Using
            End If

        End Set
    End Property

    ''' <summary>
    ''' Loads the list on first use only. If SettingsFolder was never set, the path is built from
    ''' whatever the shared folder field holds.
    ''' </summary>
    ReadOnly Property GetMapUnitList() As List(Of String)
        Get
            If CommonFunctions.MapUnitList Is Nothing Then
                Dim Fl As String = CommonFunctions.mSettingsFolder + "Settings\MapUnitLabels.xml"
                Dim UnitListSerializer As XmlSerializer = New XmlSerializer(GetType(List(Of String)))
                Using UnitListStream As FileStream = New FileStream(Fl, FileMode.Open)
                    CommonFunctions.MapUnitList = UnitListSerializer.Deserialize(UnitListStream)
                End Using
            End If
            Return CommonFunctions.MapUnitList
        End Get
    End Property

    ''' <summary>
    ''' The value gets a trailing backslash so that file names can be appended directly. Unlike
    ''' SettingsFolder, Nothing is stored and clears the shared value.
    ''' </summary>
    Property BaseFolder() As String
        Get
            Return CommonFunctions.mBaseFolder
        End Get
        Set(ByVal value As String)
            If Not value Is Nothing Then
                If value.EndsWith("\") = False Then
                    value = value + "\"
                End If
            End If
            CommonFunctions.mBaseFolder = value

        End Set
    End Property

    ''' <summary>
    ''' Same normalisation as BaseFolder: a missing trailing backslash is added and Nothing is
    ''' stored as is.
    ''' </summary>
    Property GrowerFolder() As String
        Get
            Return CommonFunctions.mGrowerFolder
        End Get
        Set(ByVal value As String)
            If Not value Is Nothing Then
                If value.EndsWith("\") = False Then
                    value = value + "\"
                End If
            End If
            CommonFunctions.mGrowerFolder = value
        End Set
    End Property

    ''' <summary>
    ''' Same normalisation as BaseFolder, stored in the shared farm field.
    ''' </summary>
    Property FarmFolder() As String
        Get
            Return CommonFunctions.mFarmFolder
        End Get
        Set(ByVal value As String)
            If Not value Is Nothing Then
                If value.EndsWith("\") = False Then
                    value = value + "\"
                End If
            End If
            CommonFunctions.mFarmFolder = value
        End Set
    End Property

    ''' <summary>
    ''' Same normalisation as BaseFolder, stored in the shared field folder value.
    ''' </summary>
    Property FieldFolder() As String
        Get
            Return CommonFunctions.mFieldFolder
        End Get
        Set(ByVal value As String)
            If Not value Is Nothing Then
                If value.EndsWith("\") = False Then
                    value = value + "\"
                End If
            End If
            CommonFunctions.mFieldFolder = value
        End Set
    End Property

    Property DrawAsIsland() As Boolean
        Get
            Return mDrawAsIsland
        End Get
        Set(ByVal value As Boolean)
            mDrawAsIsland = value
        End Set
    End Property

    Property DrawingType() As DrawObjectType
        Get
            Return mDrawingType
        End Get
        Set(ByVal value As DrawObjectType)
            mDrawingType = value
        End Set
    End Property

    ''' <summary>
    ''' This string is used both as a DrawingCollection key and as a file path when a sketch is
    ''' committed, so both must refer to the same layer.
    ''' </summary>
    Property DrawingDestLayer() As String
        Get
            Return mDrawingDestLayer
        End Get
        Set(ByVal value As String)
            mDrawingDestLayer = value
        End Set
    End Property

    Property MarkDestLayer() As String
        Get
            Return mMarkDestLayer
        End Get
        Set(ByVal value As String)
            mMarkDestLayer = value
        End Set
    End Property

    Property DrawCircle() As Boolean
        Get
            Return mDrawCircle
        End Get
        Set(ByVal value As Boolean)
            mDrawCircle = value
        End Set
    End Property

    ''' <summary>
    ''' The double-click handler overrides this and the filter for one selection, then puts back the
    ''' values it saved.
    ''' </summary>
    Property SelectionMode() As ObjectSelectionOperator
        Get
            Return mSelectMode
        End Get
        Set(ByVal value As ObjectSelectionOperator)
            mSelectMode = value
        End Set
    End Property

    Property SelectionFilter() As ObjectSelectionFilter
        Get
            Return mSelectionFilter
        End Get
        Set(ByVal value As ObjectSelectionFilter)
            mSelectionFilter = value
        End Set
    End Property

    Property SelectFromAllLayers() As Boolean
        Get
            Return mSelectFromAllLayers
        End Get
        Set(ByVal value As Boolean)
            mSelectFromAllLayers = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by a field reached through the CommonFunctions type name rather than an instance, so
    ''' every control sees the same value.
    ''' </summary>
    Property GK_TCYieldDelay() As Integer

        Get
            Return CommonFunctions.mLorleVelDelay
        End Get
        Set(ByVal Value As Integer)
            CommonFunctions.mLorleVelDelay = Value

        End Set

    End Property

    ''' <summary>
    ''' Also kept in shared CommonFunctions state, like the delay above.
    ''' </summary>
    Property GK_TCYieldInLineOffset() As Single

        Get
            Return CommonFunctions.mYieldInlineOffset

        End Get
        Set(ByVal Value As Single)
            CommonFunctions.mYieldInlineOffset = Value
        End Set

    End Property

    ''' <summary>
    ''' Hit-tests the active layer at the last recorded mouse position. On a hit, it selects that
    ''' object alone, draws it and shows its record, then clears the selection again, so the
    ''' double-click leaves no lasting selection. The saved mode and filter are restored at the end.
    ''' </summary>
    Private Sub MapPicture_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MapPicture.DoubleClick
        Dim TmpSelectMode As ObjectSelectionOperator
        Dim TmpselectionFilter As ObjectSelectionFilter
        Dim FoundIndex As Integer
        TmpSelectMode = mSelectMode
        TmpselectionFilter = mSelectionFilter
        ' Under VB string rules, Nothing compares equal to "", so an unset active layer is skipped
        ' just like an empty one.
        If CommonFunctions.mActiveLayer <> "" Then
            FoundIndex = Me.HitTest(MouseLocX, MouseLocY, CommonFunctions.mActiveLayer)
            ' This exit comes before the mode or filter is changed, so there is nothing to
            ' restore.
            If FoundIndex = -1 Then Exit Sub
            ' The filter is matched to the layer's shape type so the selection accepts the hit
            ' object. Any other type keeps the current filter.
            Select Case Me.GetSHPType(CommonFunctions.mActiveLayer)
                Case DrawObjectType.Point, DrawObjectType.PointZ
                    mSelectionFilter = ObjectSelectionFilter.Select_Points
                Case DrawObjectType.PolyLine, DrawObjectType.Line, DrawObjectType.PolyLineZ
                    mSelectionFilter = ObjectSelectionFilter.Select_Lines
                Case DrawObjectType.Polygon, DrawObjectType.PolyPolygon, DrawObjectType.PolygonZ
                    mSelectionFilter = ObjectSelectionFilter.Select_Polygons
            End Select
            mSelectMode = ObjectSelectionOperator.SelectMode_Replace
            Me.UpdateSelectedDrawings(CommonFunctions.mActiveLayer, FoundIndex)
            Me.DrawSelectedObjects()
            Me.DisplayRecord(CommonFunctions.mActiveLayer, FoundIndex)
            Me.ClearSelectedObjects()
        End If
        mSelectMode = TmpSelectMode
        mSelectionFilter = TmpselectionFilter
    End Sub
End Class
