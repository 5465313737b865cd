' Manages the map's raster and drawing layers: removing them with a save prompt, reporting their
' details, hit-testing drawing objects, styling and labelling them, toggling visibility, fitting
' the view to the data and loading grid files. Layers are kept by name in RasterCollection and
' DrawingCollection, and the host learns of changes through the LayerAdded, LayerRemoved,
' ClosestDrawing and ViewExtentsChanged events. The shared flag mIsMapScaled records whether the
' view has been fitted. RemoveLayer clears it once both collections are empty, and LoadSurferGrid
' calls ScaleToExtents while it is False. ScaleToExtents gets its rectangle from GetExtents and
' passes it to DrawParam, so extents must be gathered before scaling. Option Compare Text makes
' every string comparison with = in this file case-insensitive, including the layer-name matches.
Option Compare Text

Imports System.IO
Imports System.Drawing.Imaging
Imports System.Runtime
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows
Imports RalbeFen.Structures
Imports RalbeFen.SurferOperations
Imports GK_GDAL
Imports ConcaveHull
Imports GeoAPI.Geometries
Imports NetTopologySuite.Geometries
Imports BruTile
Imports System.Net


Partial Public Class MapDisplayControl
    Inherits System.Windows.Forms.UserControl

#Region "Map and display Variables"

#End Region


#Region "Map and Display functions"



    ''' <summary>
    ''' Looks the name up in the raster collection first, then in the drawing collection, so a name
    ''' found in both is removed from both and LayerRemoved is raised once for each. If a layer is
    ''' dirty and mIgnoreUnsavedChanges is set, it is discarded without asking. Otherwise
    ''' DialogNotSaved asks the user: only a Yes result saves the layer before removal, and any
    ''' other result discards the changes.
    ''' </summary>
    Public Sub RemoveLayer(ByVal LayerName As String)
        ' A Nothing name returns before either collection is touched, so no event is raised.
        If LayerName Is Nothing Then Exit Sub

        If Not RasterCollection Is Nothing Then

            Dim RL As GK_RasterLayer = RasterCollection.Item(LayerName)
            If Not RL Is Nothing Then
                If RL.IsDirty Then
                    If mIgnoreUnsavedChanges Then
                        ' In every raster branch the layer's bitmap is disposed before the entry
                        ' leaves the collection, while the layer is still reachable through RL.
                        RL.emBitmap.Dispose()
                        RasterCollection.Remove(LayerName)
                        RL = Nothing
                        RaiseEvent LayerRemoved(LayerName)
                    Else
                        Dim DNS As New DialogNotSaved(LayerName, CallingApp)
                        ' Yes routes through the generic raster save. Removal and the event then
                        ' follow exactly as in the discard branch.
                        If DNS.ShowDialog = Windows.Forms.DialogResult.Yes Then
                            SaveRasterLayerGeneric(RL)
                            RL.emBitmap.Dispose()
                            RasterCollection.Remove(LayerName)
                            RL = Nothing
                            RaiseEvent LayerRemoved(LayerName)
                        Else
                            RL.emBitmap.Dispose()
                            RasterCollection.Remove(LayerName)
                            RL = Nothing
                            RaiseEvent LayerRemoved(LayerName)
                        End If
                    End If
                Else
                    ' A clean raster layer may have no bitmap, so it is disposed only when
                    ' present.
                    If Not RL.emBitmap Is Nothing Then RL.emBitmap.Dispose()
                    RasterCollection.Remove(LayerName)
                    RL = Nothing
                    RaiseEvent LayerRemoved(LayerName)
                End If
            End If
        End If

        If Not DrawingCollection Is Nothing Then
            Dim DL As GK_DrawingLayer = DrawingCollection.Item(LayerName)
            If Not DL Is Nothing Then
                If DL.IsDirty Then
                    If mIgnoreUnsavedChanges Then
                        DrawingCollection.Remove(LayerName)
                        RaiseEvent LayerRemoved(LayerName)
                    Else
                        Dim DNS As New DialogNotSaved(LayerName, CallingApp)
                        If DNS.ShowDialog = Windows.Forms.DialogResult.Yes Then
                            ' Drawing layers carry no bitmap, so saving and removing them is all
                            ' the cleanup they need.
                            SaveDrawingLayerGeneric(DL)
                            DrawingCollection.Remove(LayerName)
                            RaiseEvent LayerRemoved(LayerName)
                        Else
                            DrawingCollection.Remove(LayerName)
                            RaiseEvent LayerRemoved(LayerName)
                        End If
                    End If
                Else
                    DrawingCollection.Remove(LayerName)
                    RaiseEvent LayerRemoved(LayerName)
                End If
            End If


        End If

        ' When no layers remain, the map is marked unscaled. The next loaded layer can then fit
        ' the view again, as LoadSurferGrid does.
        If Not (DrawingCollection.Count + RasterCollection.Count > 0) Then mIsMapScaled = False


    End Sub

    ''' <summary>
    ''' Returns the layer's Index and fills LayerType ("Raster" or "Drawing") and LaySource through
    ''' the ByRef parameters. Rasters are checked first and win on a name clash. It returns -1 when
    ''' neither collection has the name, and the ByRef values are then left untouched.
    ''' </summary>
    Public Function GetLayerInfo(ByVal LayerName As String, ByRef LayerType As String, ByRef LaySource As LayerSource) As Integer

        If Not RasterCollection Is Nothing Then
            Dim RL As GK_RasterLayer = RasterCollection.Item(LayerName)
            If Not RL Is Nothing Then
                Dim RI As Integer = RL.Index
                LayerType = "Raster"
                LaySource = RL.RasterSource
                Return RI
            End If
        End If
        If Not DrawingCollection Is Nothing Then
            If LayerName IsNot Nothing Then
                ' Drawing layers whose names contain "GeoTaggedPhotos" are keyed with a trailing
                ' backslash. For example, "D:\Trip\GeoTaggedPhotos" is looked up as
                ' "D:\Trip\GeoTaggedPhotos\". LayerName is ByVal, so the caller's string is not
                ' changed.
                If LayerName.Contains("GeoTaggedPhotos") = True Then
                    If Not LayerName.EndsWith("\") Then LayerName &= "\"
                End If
                Dim DL As GK_DrawingLayer = DrawingCollection.Item(LayerName)
                If Not DL Is Nothing Then
                    Dim DI As Integer = DL.Index
                    LayerType = "Drawing"
                    LaySource = DL.LayerSource
                    Return DI
                End If
            End If
        End If
        Return -1
    End Function

    Public Function GetDrawingLayerList() As System.Collections.Generic.List(Of String)
        Return DrawingCollection.GetList()
    End Function

    ''' <summary>
    ''' The data, display and tag raster lists are separate categories decided inside the raster
    ''' collection; these wrappers only forward the call.
    ''' </summary>
    Public Function GetDataRasterList() As System.Collections.Generic.List(Of String)
        Return RasterCollection.GetDataRasterList()
    End Function

    Public Function GetDisplayRasterList() As System.Collections.Generic.List(Of String)
        Return RasterCollection.GetDisplayRasterList()
    End Function

    Public Function GetTagRasterList() As System.Collections.Generic.List(Of String)
        Return RasterCollection.GetTagRasterList()
    End Function

    ''' <summary>
    ''' Points is reassigned for every object in the layer, so it ends up holding the Vertices of
    ''' the last object enumerated. If the layer is missing or empty, Points keeps the value the
    ''' caller passed in.
    ''' </summary>
    Public Sub GetVertices(ByVal DrawingName As String, ByVal DrawingItem As String, ByRef Points() As PointZ)
        Dim GDL As GK_DrawingLayer
        Dim GDO As GK_DrawingObject
        GDL = DrawingCollection.Item(DrawingName)
        If Not GDL Is Nothing Then
            For Each GDO In GDL
                Points = GDO.Vertices
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies the raster's size, value range and units into the ByRef parameters. An unknown raster
    ''' name leaves all of them unchanged.
    ''' </summary>
    Public Sub GetRasterInfo(ByVal SourceRaster As String, ByRef Width As Integer, ByRef Height As Integer, ByRef MinVal As Double, ByRef MaxVal As Double, ByRef Units As String)

        Dim Rast As GK_RasterLayer
        Rast = RasterCollection.Item(SourceRaster)
        If Not Rast Is Nothing Then
            Width = Rast.RasterWidth
            Height = Rast.RasterHeight
            MinVal = Rast.MinValue
            MaxVal = Rast.MaxValue
            Units = Rast.Units

        End If
    End Sub



    ''' <summary>
    ''' A missing layer shows a message box and returns Nothing, so callers must check for Nothing
    ''' before reading the histogram.
    ''' </summary>
    Public Function GetRasterHistogram(ByVal LayerName As String) As HistogramData

        Dim RL As GK_RasterLayer
        RL = RasterCollection.Item(LayerName)
        If Not RL Is Nothing Then
            Return RL.HistogramData
        Else
            MessageBox.Show("Get Histogram Failed")
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Starts from a structure with ObjType NotSet, which is what the caller gets back for Index
    ''' -1. It is also returned for any object type other than Point, PolyLine, Polygon and
    ''' PolyPolygon, such as PointZ or Line. Area is filled only for the two polygon kinds.
    ''' </summary>
    Public Function GetDrawingObjectInfo(ByVal DrawingLayer As String, ByVal Index As Integer) As DrawingObjectInfo

        Dim DStruct As New DrawingObjectInfo
        DStruct.ObjType = DrawObjectType.NotSet

        If Not Index = -1 Then
            Dim DL As GK_DrawingLayer
            DL = DrawingCollection.Item(DrawingLayer)
            ' The layer is looked up and used straight away, so DrawingLayer must name an existing
            ' drawing layer whenever Index is not -1.
            Select Case DL.Item(Index).ObjType
                Case Is = DrawObjectType.Point
                    Dim DP As GK_Point = DL.Item(Index)
                    DStruct.DrawingName = DP.ObjectName
                    DStruct.ObjType = DrawObjectType.Point
                    DStruct.DIndex = DP.Index
                    Return DStruct
                Case Is = DrawObjectType.PolyLine
                    Dim PL As GK_PolyLine = DL.Item(Index)
                    DStruct.DrawingName = PL.ObjectName
                    DStruct.ObjType = DrawObjectType.PolyLine
                    DStruct.DIndex = PL.Index
                    Return DStruct
                Case Is = DrawObjectType.Polygon
                    Dim PG As GK_Polygon = DL.Item(Index)
                    DStruct.DrawingName = PG.ObjectName
                    DStruct.ObjType = DrawObjectType.Polygon
                    DStruct.Area = PG.Area
                    DStruct.DIndex = PG.Index
                    Return DStruct
                Case Is = DrawObjectType.PolyPolygon
                    Dim PP As GK_PolyPolygon = DL.Item(Index)
                    DStruct.DrawingName = PP.ObjectName
                    DStruct.ObjType = DrawObjectType.PolyPolygon
                    DStruct.Area = PP.Area
                    DStruct.DIndex = PP.Index
                    Return DStruct
            End Select
        End If

        Return DStruct

    End Function


    Private Function GetProfile(ByVal SourceRaster As String, ByVal ProfileLine As GK_XYZLine) As GK_XYZLine
        'source raster is the name of a raster layer in the raster collection that will be used to calculate the XYZ values
        'of points located along the profile line.  The result is returned to the calling function.
        Dim RaLa As GK_RasterLayer

        RaLa = RasterCollection.Item(SourceRaster)
        If Not RaLa Is Nothing Then
            ' DrawParam is passed so the raster can relate the profile line to the current display
            ' parameters. A Nothing result from the raster comes back as Nothing without a
            ' message; only a missing raster shows one.
            Dim XYZ As GK_XYZLine = RaLa.GetProfileLine(ProfileLine, DrawParam)

            If Not XYZ Is Nothing Then
                Return XYZ
            Else
                Return Nothing
            End If

        Else
            MessageBox.Show("Source Raster for Profile Not Found")
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' A missing layer shows "Layer Not Found" and returns Nothing, so callers must check the
    ''' result before using the table.
    ''' </summary>
    Public Function GetAccessToLayerDataTable(ByVal LayerName As String) As DataTable
        Dim GL As GK_DrawingLayer = DrawingCollection.Item(LayerName)
        If Not GL Is Nothing Then
            Return GL.LayerDataTable
        Else
            MessageBox.Show("Layer Not Found")
            Return Nothing
        End If
    End Function

#End Region

#Region "Map Pan and Zoom Functions"

    ''' <summary>
    ''' A new record dialog is built on every call, bound to this map and to the layer name. It is
    ''' loaded with the layer's attribute table positioned at ObjectIndex and shown modally at (20,
    ''' 20). The selection is cleared only after the dialog closes.
    ''' </summary>
    Private Sub DisplayRecord(LayerName As String, ObjectIndex As Integer)
        Dim FI As New FileInfo(LayerName)

        Dim DL = DrawingCollection.Item(LayerName)

        If Not DL Is Nothing Then
            Dim DDBDR As DialogDBDisplayRec = Nothing
            If DDBDR Is Nothing Then
                DDBDR = New DialogDBDisplayRec
                DDBDR.BoundMap = Me
            End If
            ' ShowDialog throws if the form is already visible, so Visible is forced False before
            ' the dialog is shown.
            DDBDR.Visible = False


            DDBDR.BoundLayer = LayerName

            DDBDR.LoadGridForEdit(DL.LayerDataTable, ObjectIndex)

            DDBDR.Left = 20
            DDBDR.Top = 20
            DDBDR.ShowDialog()
            ClearSelectedObjects()
        End If

    End Sub

#End Region

#Region "Add Change Remove layer and Display layer"

    ''' <summary>
    ''' Display Attribute Records Related to HitTest
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <param name="LayerName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HitTest(ByVal X As Integer, ByVal Y As Integer, ByRef LayerName As String) As Integer

        ' HT starts at 0. If the tested layer is missing or hidden, the function returns 0 rather
        ' than -1. A hit returns the object's index in its layer, sets LayerName through ByRef and
        ' raises ClosestDrawing with that object.
        Dim DL As GK_DrawingLayer
        Dim HT As New Integer
        Dim [DO] As GK_DrawingObject


        ' In all-layers mode each listed layer that is visible is hit-tested in list order, and
        ' each hit raises its own ClosestDrawing event. One click can therefore report several
        ' objects. HT is not reset between layers, so the returned value is whatever the last test
        ' left in it.
        If mSelectFromAllLayers = True Then


            Dim LayerList As List(Of String) = DrawingCollection.GetList

            For Each LStr As String In LayerList
                DL = DrawingCollection.Item(LStr)
                If Not DL Is Nothing AndAlso DL.Visible Then
                    HT = DL.HitTest(X, Y, DrawParam)
                    If Not HT = -1 Then LayerName = DL.LayerName
                End If
                If Not HT = -1 Then
                    DL = DrawingCollection.Item(LayerName)
                    If Not DL Is Nothing Then
                        [DO] = DL.Item(HT)
                        RaiseEvent ClosestDrawing(LayerName, HT, [DO].ObjType.ToString, [DO])
                    End If
                End If
            Next

        Else

            ' Otherwise only the active layer is tested.
            DL = DrawingCollection.Item(mActiveLayer)

            If Not DL Is Nothing AndAlso DL.Visible Then
                HT = DL.HitTest(X, Y, DrawParam)
                If Not HT = -1 Then LayerName = DL.LayerName
            End If
            If Not HT = -1 Then
                DL = DrawingCollection.Item(LayerName)
                If Not DL Is Nothing Then
                    ' If the index from the layer's HitTest is out of range for Item, the function
                    ' returns 0 without raising ClosestDrawing.
                    Try
                        [DO] = DL.Item(HT)
                    Catch ex As ArgumentOutOfRangeException
                        Return 0
                    End Try
                    RaiseEvent ClosestDrawing(LayerName, HT, [DO].ObjType.ToString, [DO])
                End If
            End If

        End If


        Return HT


    End Function


#End Region

#Region "Change the appearance of the display"

    ''' <summary>
    ''' Shows the style dialog for the layer. Once it closes, whatever the result, the attributes
    ''' are read back from the file kept under the layer name, applied with the thematic column
    ''' enabled, and the map is redrawn.
    ''' </summary>
    Public Sub UI_ChangeDrawLayAppearance(ByVal LayerName As String)

        Dim DLS As New DialogChangeDrawStyle
        Dim DL As New DrawingAttributes
        DLS.LoadSettings(LayerName, Me)
        DLS.ShowDialog()
        DL.GetFromFile(LayerName)
        ChangeDrawingAppearance(LayerName, DL, True)
        DrawMap()

    End Sub


    ''' <summary>
    ''' Copies the layer-wide defaults from DA first and then restyles each object, either
    ''' thematically by value range or uniformly. When DrawWithTheme is set but ThemeRanges is
    ''' Nothing or empty, neither loop runs: only the layer-level defaults change and every object
    ''' keeps its colours.
    ''' </summary>
    Public Sub ChangeDrawingAppearance(ByVal LayerName As String, ByVal DA As DrawingAttributes, ByVal UseThematicColumn As Boolean)
        Dim DL As GK_DrawingLayer = DrawingCollection.Item(LayerName)
        If Not DL Is Nothing Then
            DL.DrawWithWorldSize = DA.DrawWithWorldSize
            DL.PointWorldSize = DA.PointWorldSize
            DL.PointFixedSize = DA.PointFixedSize
            DL.DrawWithTheme = DA.DrawThematic
            DL.FillPolys = DA.FillPolygon


            DL.DefaultLineWidth = DA.DrawingLineWidth

            DL.DefaultFillColor = WinAPI.RGBQuadToColor(DA.DrawingFillColor)
            DL.DefaultLineColor = WinAPI.RGBQuadToColor(DA.DrawingLineColor)

            Dim DefLineColor As Color = WinAPI.RGBQuadToColor(DA.DrawingLineColor)
            Dim DefFillColor As Color = WinAPI.RGBQuadToColor(DA.DrawingFillColor)

            If DL.DrawWithTheme Then
                If Not DA.ThemeRanges Is Nothing Then
                    If DA.ThemeRanges.Length > 0 Then
                        If UseThematicColumn = True Then
                            ' When requested, each object's Value is first recomputed from
                            ' ThematicColumn, so the ranges below classify fresh values.
                            SetDrawingZValues(DL.LayerName, DA.ThematicColumn)
                        End If


                        ' Each range makes a full pass over the objects. A value below the first
                        ' range's MinVal takes the first colour, a value at or above the last
                        ' range's MaxVal takes the last colour, and a value in [MinVal, MaxVal)
                        ' takes that range's colour. For example, with ranges [0,10) red and
                        ' [10,20) blue, -3 is red, 10 and 15 are blue, and 25 is blue through the
                        ' upper clamp. The cost is ranges multiplied by objects.
                        For Each CEW As ColorByValItemWin In DA.ThemeRanges
                            Dim CES As New Color
                            CES = WinAPI.IntegerToColor(CEW.eColor)
                            Dim MinVal As Double = CEW.MinVal
                            Dim MaxVal As Double = CEW.MaxVal
                            Dim [DO] As GK_DrawingObject


                            For Each [DO] In DL

                                If [DO].Value < DA.ThemeRanges(0).MinVal Then
                                    [DO].LineColor = WinAPI.IntegerToColor(DA.ThemeRanges(0).eColor)
                                    [DO].FillColor = WinAPI.IntegerToColor(DA.ThemeRanges(0).eColor)
                                    [DO].PenWidth = DA.DrawingLineWidth
                                    [DO].FillPolys = DA.FillPolygon
                                End If

                                If [DO].Value >= DA.ThemeRanges(DA.ThemeRanges.Length - 1).MaxVal Then
                                    [DO].LineColor = WinAPI.IntegerToColor(DA.ThemeRanges(DA.ThemeRanges.Length - 1).eColor)
                                    [DO].FillColor = WinAPI.IntegerToColor(DA.ThemeRanges(DA.ThemeRanges.Length - 1).eColor)
                                    [DO].PenWidth = DA.DrawingLineWidth
                                    [DO].FillPolys = DA.FillPolygon
                                End If

                                If [DO].Value >= MinVal AndAlso [DO].Value < MaxVal Then
                                    [DO].LineColor = CES
                                    [DO].FillColor = CES
                                    [DO].PenWidth = DA.DrawingLineWidth
                                    [DO].FillPolys = DA.FillPolygon
                                End If
                                ' Point style is applied to Point and PointZ objects whatever
                                ' range they fall in.
                                If [DO].ObjType = DrawObjectType.Point Then
                                    Dim DP As GK_Point = [DO]
                                    DP.PointStyle = DA.PointStyle
                                End If
                                If [DO].ObjType = DrawObjectType.PointZ Then
                                    Dim DP As GK_PointZ = [DO]
                                    DP.PointStyle = DA.PointStyle
                                End If
                            Next
                        Next

                        DL.DrawWithTheme = True
                        DL.DrawWithWorldSize = DA.DrawWithWorldSize

                        ' Leaving here skips the uniform branch below, which would otherwise
                        ' overwrite the theme colours.
                        Exit Sub
                    End If
                End If
            Else
                ' Without a theme, every object gets the default line and fill colours, the line
                ' width and the fill flag, and point objects also get the point style.
                For Each [DO] As GK_DrawingObject In DL

                    [DO].LineColor = DefLineColor
                    [DO].FillColor = DefFillColor
                    [DO].PenWidth = DA.DrawingLineWidth
                    [DO].FillPolys = DA.FillPolygon
                    If [DO].ObjType = DrawObjectType.Point Then
                        Dim DP As GK_Point = [DO]
                        DP.PointStyle = DA.PointStyle
                        DP.PenWidth = DA.DrawingLineWidth
                    End If
                    If [DO].ObjType = DrawObjectType.PointZ Then
                        Dim DP As GK_PointZ = [DO]
                        DP.PointStyle = DA.PointStyle
                        DP.PenWidth = DA.DrawingLineWidth
                    End If
                Next
            End If

        End If

    End Sub

#End Region

#Region "Label layers"

    ''' <summary>
    ''' Colours the objects of DrawLayer by the ranges in CES, taking line width and fill from the
    ''' attributes saved under the layer name. An object whose Value falls in no [MinVal, MaxVal)
    ''' range keeps its previous colours, because unlike ChangeDrawingAppearance there is no clamp
    ''' to the end ranges.
    ''' </summary>
    Public Sub ApplyTheme(ByVal DrawLayer As GK_DrawingLayer, ByVal CES() As ColorByValItemWin)

        Dim DA As New DrawingAttributes
        DA.GetFromFile(DrawLayer.LayerName)

        For Each CEW As ColorByValItemWin In CES


            Dim ThemeColor As New Color
            ThemeColor = WinAPI.IntegerToColor(CEW.eColor)
            Dim MinVal As Double = CEW.MinVal
            Dim MaxVal As Double = CEW.MaxVal

            For Each [DO] As GK_DrawingObject In DrawLayer
                If [DO].Value >= MinVal AndAlso [DO].Value < MaxVal Then
                    [DO].LineColor = ThemeColor
                    [DO].FillColor = ThemeColor
                    [DO].PenWidth = DA.DrawingLineWidth
                    [DO].FillPolys = DA.FillPolygon
                End If
            Next
        Next
        ' ThemeRanges and DrawThematic are set on the local attributes object, which is not
        ' written back here; only the layer's own flags change.
        DA.ThemeRanges = CES
        DA.DrawThematic = True
        DrawLayer.DrawWithTheme = True
        DrawLayer.DrawWithWorldSize = DA.DrawWithWorldSize

    End Sub

#End Region

#Region "Visibility change"

    ''' <summary>
    ''' Shows the label dialog for an existing layer, then reads the saved attributes again so that
    ''' settings stored under the layer name while the dialog was open are the ones applied. The map
    ''' is redrawn afterwards.
    ''' </summary>
    Public Sub UI_ChangeLabelAppearance(ByVal LayerName As String)
        Dim DL As DialogSetLabels = New DialogSetLabels
        Dim DA As DrawingAttributes = New DrawingAttributes
        Dim oDL As GK_DrawingLayer = DrawingCollection.Item(LayerName)
        Dim LCOl As Integer

        If Not oDL Is Nothing Then
            DA.GetFromFile(LayerName)
            If LCOl <> -1 Then
                DL.SetInputLayer(LayerName, Me)
                Dim DS As DialogResult = DL.ShowDialog()
            End If

            DA.GetFromFile(LayerName)
            ChangeLabelAppearance(LayerName, DA)
            DrawMap()
        End If
    End Sub

    ''' <summary>
    ''' Gives every object a label from the LabelField column, matching objects to table rows by
    ''' enumeration order: the nth object gets row n-1, so the third object takes DT.Rows(2). A
    ''' failure for one object, such as running out of rows, shows a message and moves on to the
    ''' next row. The attributes are written back only when LabelField is set, but the map is always
    ''' redrawn.
    ''' </summary>
    Public Sub ChangeLabelAppearance(ByVal DrawingName As String, ByVal DrawingAtts As DrawingAttributes)
        Dim DL As GK_DrawingLayer = DrawingCollection.Item(DrawingName)
        Dim LabText As String
        Dim DT As DataTable = DL.LayerDataTable
        If Not DrawingAtts.LabelField Is Nothing Then
            DL.LabelColumn = DrawingAtts.LabelField
            ' The DataColumnCollection lookup by name gives Nothing for an unknown column. In that
            ' case no label changes, but the attributes are still written to the file.
            Dim DC As DataColumn = DT.Columns.Item(DrawingAtts.LabelField)
            If Not DC Is Nothing Then
                Dim LabelCol As Integer = DC.Ordinal
                Dim RowInt As Integer = 0
                Dim LC As Color = WinAPI.RGBQuadToColor(DrawingAtts.LabelColor)
                If Not DL Is Nothing Then
                    ' The rotation written to the file and applied to every label is taken from
                    ' the first object's current label heading, overriding any LabelRotation the
                    ' caller passed in.
                    DrawingAtts.LabelRotation = DL.Item(0).Label.LabelHeading

                    For Each [DO] As GK_DrawingObject In DL
                        With [DO]
                            .CalcDrawingObjectExtents()

                            Try

                                LabText = Convert.ToString(DT.Rows(RowInt).Item(LabelCol))
                                .Label.LabelText = LabText
                                .Label.Visible = DrawingAtts.DrawLabels
                                .Label.Align = DrawingAtts.LabelAlignment
                                .Label.FontColor = LC
                                .Label.Font = DrawingAtts.LabelFont
                                .Label.Height = DrawingAtts.LabelSize
                                .Label.LabelPrecision = DrawingAtts.LabelPrecision
                                .Label.LabelHeading = DrawingAtts.LabelRotation

                                ' Points and lines are anchored at their first vertex and polygons
                                ' at their centroid. Any other object type keeps its previous
                                ' LabelPoint.
                                Select Case [DO].ObjType
                                    Case DrawObjectType.Point
                                        Dim pt As GK_Point = [DO]
                                        .Label.LabelPoint = [DO].Vertices(0)

                                    Case DrawObjectType.PointZ
                                        Dim PZ As GK_PointZ = [DO]
                                        .Label.LabelPoint = [DO].Vertices(0)

                                    Case DrawObjectType.Line
                                        Dim PL As GK_PolyLine = [DO]
                                        .Label.LabelPoint = PL.Vertices(0)
                                    Case DrawObjectType.PolyLine
                                        Dim PL As GK_PolyLine = [DO]
                                        .Label.LabelPoint = PL.Vertices(0)
                                    Case DrawObjectType.PolyLineZ
                                        Dim PL As GK_PolyLineZ = [DO]
                                        .Label.LabelPoint = PL.Vertices(0)
                                    Case DrawObjectType.Polygon
                                        Dim PG As GK_Polygon = [DO]
                                        .Label.LabelPoint = PG.Centroid

                                    Case DrawObjectType.PolyPolygon
                                        Dim PP As GK_PolyPolygon = [DO]
                                        .Label.LabelPoint = PP.Centroid

                                End Select


                            Catch ex As Exception
                                MessageBox.Show(ex.Message)
                            End Try
                        End With
                        RowInt += 1
                    Next
                End If

            End If

            DrawingAtts.WriteToFile(DrawingName)
        End If

        DrawMap()
    End Sub

#End Region

#Region "Display Extents Related Functions"

    ''' <summary>
    ''' Rasters are searched first, and the first case-insensitive name match is set and ends the
    ''' search. Making a raster whose name ends in SID or JP2 visible also sets MapScalingChanged;
    ''' hiding one does not.
    ''' </summary>
    Public Sub SetObjectVisible(ByVal objectName As String, ByVal Visible As Boolean)

        For Each RL As GK_RasterLayer In RasterCollection
            If objectName = RL.LayerName Then
                RL.Visible = Visible
                If objectName.ToUpper.EndsWith("SID") = True Or
                    objectName.ToUpper.EndsWith("JP2") = True Then
                    If Visible Then MapScalingChanged = True
                End If
                Exit Sub
            End If
        Next

        ' Drawing layers are matched on their LayerName property, and every name the list returns
        ' is expected to resolve to a layer.
        Dim LayerList As List(Of String) = DrawingCollection.GetList

        For Each LStr As String In LayerList
            Dim DL As GK_DrawingLayer = DrawingCollection.Item(LStr)
            If DL.LayerName = objectName Then
                DL.Visible = Visible
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the Visible flag of the first raster or drawing layer with that name, or False when
    ''' none is found.
    ''' </summary>
    Public Function IsLayerSetToVisible(ByVal objectName As String) As Boolean

        For Each RL As GK_RasterLayer In RasterCollection
            If objectName = RL.LayerName Then
                Return RL.Visible
            End If
        Next

        ' Each pass looks up objectName by key rather than using the enumerated layer, so the
        ' first pass decides the result. With an empty drawing collection the body never runs and
        ' False is returned.
        For Each DL As GK_DrawingLayer In DrawingCollection
            DL = DrawingCollection.Item(objectName)
            If Not DL Is Nothing Then
                If DL.LayerName = objectName Then
                    Return DL.Visible
                End If
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Resets the zoom-rectangle and navigation flags, then fits the view to all data, padded
    ''' further around a good GPS fix. GetExtents already includes a ±50 box around the position,
    ''' the ±2 box here is unioned on top, and 10% of the width and height is then added on each
    ''' side. For example, data 100 wide becomes 120 wide, from -10 to 110.
    ''' </summary>
    Public Sub ScaleToExtents()

        Dim R As System.Drawing.RectangleF = New System.Drawing.RectangleF
        DataExt = New Extents
        ZoomToRectangle = False
        POC = False
        ZOOC = False
        DataExt = GetExtents()

        If Not CurrPos Is Nothing Then
            If GPSIsRunning And CurrPos.GoodGPS Then

                Dim GPS As New Extents
                GPS.UpperLeftX = CurrPos.GPSEasting - 2
                GPS.UpperLeftY = CurrPos.GPSNorthing + 2
                GPS.LowerRightX = CurrPos.GPSEasting + 2
                GPS.LowerRightY = CurrPos.GPSNorthing - 2
                DataExt = UnionOfExtents(DataExt, GPS)

                DataExt.LowerRightX += DataExt.Width * 0.1
                DataExt.UpperLeftX -= DataExt.Width * 0.1
                DataExt.UpperLeftY += DataExt.Height * 0.1
                DataExt.LowerRightY -= DataExt.Height * 0.1

            End If
        End If

        If DataExt Is Nothing = False Then
            ' A LowerRightX of Double.MinValue is treated as having no extents: the map is redrawn
            ' without being marked as scaled.
            If DataExt.LowerRightX = Double.MinValue Then
                mIsMapScaled = False
                DrawMap()

            Else

                ' RectangleF holds Single values, so the Double extents are narrowed to about
                ' seven significant digits here.
                R = New System.Drawing.RectangleF(DataExt.UpperLeftX, DataExt.UpperLeftY,
                                                  DataExt.Width, DataExt.Height)
                ' The picture box's current size is copied into DrawParam just before the
                ' rectangle is fitted to it.
                DrawParam.DestGraphicsHeight = MapPicture.Height
                DrawParam.DestGraphicsWidth = MapPicture.Width

                DrawParam.ScaleMapToRect(R, 1.2)
                RaiseEvent ViewExtentsChanged()
                mIsMapScaled = True
                MapScalingChanged = True


            End If


        Else
            mIsMapScaled = False
        End If

        ' The navigation flags are cleared on every path, whether or not the map was scaled.
        ClearNavBools()

    End Sub


    ''' <summary>
    ''' Builds the union of the drawing layer extents, the raster layer extents, a 100-unit box
    ''' centred on the GPS position while GPS runs, and MarkExt while Marking. The result is also
    ''' stored in the shared DataExt field. Y grows upward, so UpperLeftY is the larger northing.
    ''' </summary>
    Public Function GetExtents() As Extents

        Dim DLExt As New Extents
        Dim RLExt As New Extents
        Dim GPSExt As New Extents

        DataExt = Nothing
        DataExt = New Extents

        DLExt = DrawingCollection.GetDrawingLayersExtents()
        RLExt = RasterCollection.GetRasterLayersExtents()

        DataExt = UnionOfExtents(DataExt, DLExt)
        DataExt = UnionOfExtents(DataExt, RLExt)

        If GPSIsRunning AndAlso (Not CurrPos Is Nothing) Then
            GPSExt.UpperLeftX = CurrPos.GPSEasting - 50
            GPSExt.LowerRightX = CurrPos.GPSEasting + 50
            GPSExt.UpperLeftY = CurrPos.GPSNorthing + 50
            GPSExt.LowerRightY = CurrPos.GPSNorthing - 50
            DataExt = UnionOfExtents(DataExt, GPSExt)
        End If

        If Marking Then
            DataExt = UnionOfExtents(DataExt, MarkExt)
        End If

        If Not DataExt Is Nothing Then
            ' A flat extent, such as a layer holding a single point, is widened by 20 on each
            ' side. A point at (500, 800) gives an upper left of (480, 820) and a lower right of
            ' (520, 780).
            If DataExt.Width = 0 Or DataExt.Height = 0 Then
                DataExt.UpperLeftX -= 20
                DataExt.UpperLeftY += 20
                DataExt.LowerRightX += 20
                DataExt.LowerRightY -= 20
            End If
            ' An infinite width is padded in the same way, and the map is marked unscaled so it
            ' will be fitted again later.
            If DataExt.Width = Double.NegativeInfinity Or DataExt.Width = Double.PositiveInfinity Then
                DataExt.UpperLeftX -= 20
                DataExt.UpperLeftY += 20
                DataExt.LowerRightX += 20
                DataExt.LowerRightY -= 20
                mIsMapScaled = False
            End If
        End If

        Return DataExt
    End Function


    ''' <summary>
    ''' When mLicenseString matches CLic, draw parameters are calculated for the given left, top,
    ''' width and height against the current graphics size. Otherwise a message is shown and the map
    ''' is left unscaled. mMapMoved and MapScalingChanged are set in both cases.
    ''' </summary>
    Public Sub ScaleMapDisplay(ByRef ScaleLeft As Double, ByRef ScaleTop As Double, ByRef Width As Double, ByRef Height As Double)

        If mLicenseString = CLic Then

            DrawParam.CalcDrawParameters(GraphicsWidth, GraphicsHeight, ScaleLeft, ScaleTop, Width, Height)
            mIsMapScaled = True

        Else
            MessageBox.Show("Incorrect Control Licence")
            mIsMapScaled = False
        End If

        mMapMoved = True

        MapScalingChanged = True

    End Sub


#End Region

#Region "Surfer Functions"

    ''' <summary>
    ''' Loads a Surfer grid and looks for a companion ".gdw" world file with the same base name. If
    ''' it exists, its georeference is read into the raster. If not, one is created from the
    ''' raster's current values, with ImageValue(0) and ImageValue(254) written as the value range.
    ''' Returns False only when the grid itself fails to load.
    ''' </summary>
    Public Function LoadSurferGrid(ByVal GridFileName As String) As Boolean
        Dim SurfLib As New SurferLib
        Dim Rast As GK_RasterLayer
        Rast = SurfLib.LoadSurferGrid(GridFileName)

        If Rast Is Nothing Then
            Return False
        End If

        Dim WorldFile As String = Path.ChangeExtension(GridFileName, ".gdw")
        Dim WFI As New FileInfo(WorldFile)
        Dim MinVal As Double
        Dim MaxVal As Double

        If WFI.Exists Then
            With Rast
                Dim WFS As New WorldFileSubs
                ' Passing the raster's properties to ByRef parameters makes Visual Basic copy each
                ' value back into its property after the call, which is how the world file values
                ' reach the layer.
                WFS.ReadWorldFile(WorldFile, .UpperLeftY, .UpperLeftX, .XResolution, .YResolution, MinVal, MaxVal, .Units, .DecimalPrecision)
            End With
        Else
            With Rast
                Dim WFS As New WorldFileSubs
                WFS.CreateWorldFile(WorldFile, .UpperLeftY, .UpperLeftX, .XResolution, .YResolution, .ImageValue(0), .ImageValue(254), .Units, .DecimalPrecision)
            End With

        End If

        ' The layer is added and announced before any scaling, so the extents that ScaleToExtents
        ' gathers include it.
        RasterCollection.Add(Rast)

        RaiseEvent LayerAdded(Rast.LayerName)

        ' As the other loaders do, the first grid in an empty map fits the view to it.
        If IsMapScaled = False Then
            ScaleToExtents()
        End If

        Return True

    End Function

#End Region


#Region "Write ESRI-ASCII Grid"

    ''' <summary>
    ''' Reads an ESRI ASCII grid into a raster layer, adds it, raises LayerAdded and loads the
    ''' default colour table, whose path is held in mDefColorTable. Returns False when the reader
    ''' gives Nothing. Unlike LoadSurferGrid, it never fits the view to the new layer.
    ''' </summary>
    Public Function LoadESRI_ASCIIGrid(ByVal GridFileName As String) As Boolean

        Dim bilSup As New imgBILSupport
        Dim RL As GK_RasterLayer = bilSup.Read_ESRI_ASCIIGridToRaster(GridFileName)

        If Not RL Is Nothing Then
            RasterCollection.Add(RL)

            RaiseEvent LayerAdded(RL.LayerName)

            RL.LoadColorPalFromFile(mDefColorTable)
            RL.Dispose()
            RL = Nothing
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "Dotspatial Load layer"


#End Region

#Region "ASTER Functions"

#End Region

#Region "Display Properties of the Map"


#End Region

End Class
