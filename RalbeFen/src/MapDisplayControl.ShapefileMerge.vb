' Option Compare Text makes every string "=" and "<>" comparison and every Select Case on strings
' in this file case-insensitive. The code merges map layers and moves the map view. One merge
' builds a new point Z layer from one or two loaded drawing layers, saves it as a shapefile and
' redraws. Another joins all visible layers into a new file and removes the inputs. The zoom and
' pan methods work out a new world rectangle from the DrawParam scale fields and pass it to
' ScaleMapDisplay or ScaleMapToRectangle. DrawMap then renders rasters, drawing layers and edit
' overlays into the off-screen bitmap OSB shown by MapPicture.
Option Compare Text

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO

Partial Public Class MapDisplayControl
    Inherits UserControl

    'Raster Layers

    'Drawing Layers

    'Double-Buffer Objects

    'Temp Graphics For Draw


    'This Public Subroutine will be used to combine SHP Files from other sources into a Point Z shapefile to be used to create 3D Shoreline objects
    'The Shapefiles are combined into the selected drawing layer, which should be one of the 3D shapefile layers.  The other SHP Files should be already
    'loaded on the map, either with or without x,y translations.  IMPORTANT NOTE. The z-value is currently assumed to be located in a variable with the
    'same name in both SHP1 and SHP2.  This variable can be swapped in and out for different types of z-data.  However, it is assumed to always exist
    'regardless of the type of data residing in the SHP Layers.

    Public Sub MergePointSHPFilesToPointZSHP(ByVal OutPutLayer As String, ByVal SHP1Layer As String, ByVal SHP1XColumn As String, ByVal SHP1YColumn As String,
                                             ByVal SHP1ZColumn As String, ByVal SHP1AdjAmount As Double, ByVal UseXYFromSHP1 As Boolean, ByVal UseZFromSHP1 As Boolean,
                                             ByVal ConvertToMeters1 As Boolean, ByVal SHP2Layer As String, ByVal SHP2XColumn As String, ByVal SHP2YColumn As String,
                                             ByVal SHP2ZColumn As String, ByVal SHP2AdjAmount As Double, ByVal UseXYFromSHP2 As Boolean, ByVal UseZFromSHP2 As Boolean,
                                             ByVal ConvertToMeters2 As Boolean, ByVal SwathPolySegmentToSplit As Integer)

        ' The progress form opened here is updated inside both feature loops and is closed by
        ' CloseProgress after the last feature.
        ShowProgress("Merging SHP Files", MapPicture)

        Dim SHP1 As GK_DrawingLayer
        Dim SHP2 As GK_DrawingLayer
        Dim NewSHP As GK_DrawingLayer

        Dim DC As DataColumn
        Dim PX As Double
        Dim PY As Double
        Dim PZ As Double

        Dim PT As GK_PointZ
        Dim F As Integer

        Dim DR1 As DataRow
        Dim DR2 As DataRow
        Dim DR As DataRow

        Dim MidPt As PointD

        Dim mX As Double
        Dim mY As Double

        Dim TotalCount As Integer
        Dim CurrentCount As Integer

        Dim ZCol As DataColumn
        Dim DrawAttributes As DrawingAttributes

        ' SHP1 must be a loaded drawing layer; SHP2 may be missing, in which case only SHP1 is
        ' merged and TotalCount, used for the progress percentage, counts SHP1 alone.
        SHP1 = DrawingCollection(SHP1Layer)
        SHP2 = DrawingCollection(SHP2Layer)

        If SHP2 IsNot Nothing Then
            TotalCount = SHP1.Count + SHP2.Count
        Else
            TotalCount = SHP1.Count
        End If

        ZCol = SHP1.LayerDataTable.Columns(SHP1ZColumn)

        If SHP2 IsNot Nothing Then ZCol = SHP2.LayerDataTable.Columns(SHP2ZColumn)

        ' The new layer is added to DrawingCollection while still empty, then fetched back by name
        ' below before its columns and points are filled.
        NewSHP = New GK_DrawingLayer
        NewSHP.LayerName = OutPutLayer
        NewSHP.LayerDataTable = New DataTable
        NewSHP.FillPolys = False
        NewSHP.Visible = True
        NewSHP.PointWorldSize = 10
        NewSHP.DrawWithWorldSize = False
        NewSHP.DrawWithTheme = False

        NewSHP.LayerSource = LayerSource.SHPFile

        NewSHP.LayerName = OutPutLayer

        DrawingCollection.Add(NewSHP)

        ' These attributes are applied to the finished layer by ChangeDrawingAppearance, and their
        ' line width also sets each new point's pen width.
        DrawAttributes = New DrawingAttributes

        With DrawAttributes
            .DrawingLineColor = ColorToRGBQuad(Color.Black)
            .DrawingFillColor = ColorToRGBQuad(Color.LightYellow)
            .DrawingLineWidth = 1
            .PointWorldSize = 10
            .FillPolygon = True
            .DrawWithWorldSize = False
            .DrawThematic = False
            .DrawLabels = False
            .PointStyle = 1
            .ThematicColumn = SHP1ZColumn
        End With

        NewSHP = DrawingCollection(OutPutLayer)

        ' An empty Z column name falls back to "Z_VAL". That name is used for the output Z column,
        ' for the source column read when Z comes from attributes, and for the columns the copy
        ' loops skip.
        If SHP1ZColumn = "" Then SHP1ZColumn = "Z_VAL"

        ' The output table always starts with LATITUDE, LONGITUDE and the Z column; attribute
        ' columns from the source layers are appended after them.
        With NewSHP.LayerDataTable
            .Columns.Add("LATITUDE", System.Type.GetType("System.Double"), "")
            .Columns.Add("LONGITUDE", System.Type.GetType("System.Double"), "")
            .Columns.Add(SHP1ZColumn, System.Type.GetType("System.Double"), "")
        End With

        ' Every SHP1 column other than its X, Y and Z columns is added under its upper-cased name
        ' with the same type. The Contains test stops a name already present, such as LATITUDE,
        ' from being added twice.
        For Each DC In SHP1.LayerDataTable.Columns
            If DC.ColumnName.ToUpper <> SHP1XColumn.ToUpper AndAlso
                        DC.ColumnName.ToUpper <> SHP1YColumn.ToUpper AndAlso
                        DC.ColumnName.ToUpper <> SHP1ZColumn.ToUpper AndAlso
                        Not NewSHP.LayerDataTable.Columns.Contains(DC.ColumnName.ToUpper) Then
                NewSHP.LayerDataTable.Columns.Add(DC.ColumnName.ToUpper, DC.DataType, "")

                If DC.DataType Is System.Type.GetType("System.String") Then
                    Dim FL As Integer = DC.MaxLength

                    ' DataColumn reports -1 for no length limit; the output column gets a length
                    ' of 254 instead, the widest text field the saved shapefile's table holds.
                    If FL < 0 Then FL = 254

                    NewSHP.LayerDataTable.Columns(DC.ColumnName.ToUpper).MaxLength = FL

                End If

            End If
        Next

        ' SHP2 columns are added the same way, so a column name already taken from SHP1 or the
        ' three fixed columns is shared rather than duplicated.
        If SHP2 IsNot Nothing Then
            For Each DC In SHP2.LayerDataTable.Columns

                If DC.ColumnName.ToUpper <> SHP2XColumn.ToUpper AndAlso
                                        DC.ColumnName.ToUpper <> SHP2YColumn.ToUpper AndAlso
                                        DC.ColumnName.ToUpper <> SHP2ZColumn.ToUpper AndAlso
                                        Not NewSHP.LayerDataTable.Columns.Contains(DC.ColumnName.ToUpper) Then
                    NewSHP.LayerDataTable.Columns.Add(DC.ColumnName.ToUpper, DC.DataType, "")

                    If DC.DataType Is System.Type.GetType("System.String") Then
                        Dim FL As Integer = DC.MaxLength

                        If FL < 0 Then FL = 254

                        NewSHP.LayerDataTable.Columns(DC.ColumnName.ToUpper).MaxLength = FL

                    End If

                End If
            Next
        End If

        F = 0

        ' F pairs each drawing object with the table row at the same index, so the layer's objects
        ' and rows must be in the same order and of equal count.
        For Each DrawObj As GK_DrawingObject In SHP1

            DR1 = SHP1.LayerDataTable.Rows(F)

            DR = NewSHP.LayerDataTable.NewRow

            PT = New GK_PointZ

            PT.ObjType = DrawObjectType.PointZ

            PT.LineColor = Color.Black
            PT.FillColor = Color.LightYellow
            PT.PenWidth = DrawAttributes.DrawingLineWidth

            ReDim PT.Vertices(0)

            ' In the geometry branch a polygon gives the midpoint of the edge between vertices
            ' SwathPolySegmentToSplit - 1 and SwathPolySegmentToSplit. A value of 3, for example,
            ' takes vertices 2 and 3. Any other object type gives its first vertex.
            If UseXYFromSHP1 Then
                If DrawObj.ObjType = DrawObjectType.Polygon Then
                    Dim P1 As PointD
                    Dim P2 As PointD

                    P1.X = DrawObj.Vertices(SwathPolySegmentToSplit - 1).X
                    P1.Y = DrawObj.Vertices(SwathPolySegmentToSplit - 1).Y

                    P2.X = DrawObj.Vertices(SwathPolySegmentToSplit).X
                    P2.Y = DrawObj.Vertices(SwathPolySegmentToSplit).Y

                    MidPt = MidLine(P1, P2)

                    PT.Vertices(0).X = MidPt.X
                    PT.Vertices(0).Y = MidPt.Y
                Else
                    PT.Vertices(0).X = DrawObj.Vertices(0).X
                    PT.Vertices(0).Y = DrawObj.Vertices(0).Y

                End If

                ' LATITUDE and LONGITUDE come from the first vertex, not the midpoint, and are
                ' converted from UTM in mUTMZone. The point's own vertex keeps the source
                ' coordinates.
                mX = DrawObj.Vertices(0).X
                mY = DrawObj.Vertices(0).Y

                ConvertUTMtoGEO(mX, mY, mUTMZone)

                DR("LONGITUDE") = mX
                DR("LATITUDE") = mY

            Else
                ' In the attribute branch X and Y come from the named columns through CDbl and are
                ' stored unchanged in both the vertex and the LONGITUDE and LATITUDE columns.
                PT.Vertices(0).X = CDbl(DR1(SHP1XColumn.ToUpper))
                PT.Vertices(0).Y = CDbl(DR1(SHP1YColumn.ToUpper))

                DR("LONGITUDE") = PT.Vertices(0).X
                DR("LATITUDE") = PT.Vertices(0).Y

            End If

            ' The adjustment is added before the scale factor is applied. For example, Z = 10,
            ' SHP1AdjAmount = 2 and ConvertToMeters1 set give (10 + 2) × 0.328083989501312 ≈
            ' 3.937.
            If UseZFromSHP1 Then
                PT.Vertices(0).Z = DrawObj.Vertices(0).Z + SHP1AdjAmount

                PT.LineColor = Color.Black
                PT.FillColor = Color.LightYellow
                PT.PenWidth = DrawAttributes.DrawingLineWidth

                If ConvertToMeters1 Then PT.Vertices(0).Z *= 0.328083989501312

                DR(SHP1ZColumn) = PT.Vertices(0).Z
            Else
                PT.Vertices(0).Z = CDbl(DR1(SHP1ZColumn)) + SHP1AdjAmount

                If ConvertToMeters1 Then PT.Vertices(0).Z *= 0.328083989501312

                DR(SHP1ZColumn) = PT.Vertices(0).Z

            End If

            ' The vertex is projected into UTM in mUTMZone only when IsLatLon judges its Y and X
            ' to be geographic. Points read in degrees thus end up in projected space, while the
            ' LONGITUDE and LATITUDE columns keep the values already set.
            If IsLatLon(PT.Vertices(0).Y, PT.Vertices(0).X) Then
                ConvertGeotoUTM(PT.Vertices(0), mUTMZone)
            End If

            ' The remaining attributes are copied after the fixed columns are set, so a source
            ' column named LATITUDE or LONGITUDE overwrites the value computed above.
            For Each DC In SHP1.LayerDataTable.Columns
                If DC.ColumnName.ToUpper <> SHP1XColumn.ToUpper AndAlso
                            DC.ColumnName.ToUpper <> SHP1YColumn.ToUpper AndAlso
                            DC.ColumnName.ToUpper <> SHP1ZColumn.ToUpper Then
                    DR(DC.ColumnName) = DR1(DC.ColumnName)
                End If
            Next

            ' The row and the point are added together, which keeps the output row index equal to
            ' the object index. AcceptChanges marks the row as unchanged, and CalcLayerExtents
            ' grows the layer extents to include the point.
            NewSHP.LayerDataTable.Rows.Add(DR)
            DR.AcceptChanges()
            NewSHP.Add(PT)
            NewSHP.CalcLayerExtents(PT)
            F += 1
            CurrentCount += 1
            ' Every 20 features DoEvents lets the form repaint and the bar moves. CurrentCount
            ' runs on across both layers, so 40 done out of 200 shows 20.
            If F Mod 20 = 0 Then
                Application.DoEvents()
                prgFrm.ProgressBar1.Value = CInt((CurrentCount / TotalCount) * 100)
            End If

        Next

        'Add SHP2 Data
        If SHP2 IsNot Nothing Then
            ' F restarts at 0 to index SHP2's own table rows, while CurrentCount keeps counting
            ' from where SHP1 left off.
            F = 0

            For Each DrawObj As GK_DrawingObject In SHP2

                DR1 = SHP2.LayerDataTable.Rows(F)

                DR = NewSHP.LayerDataTable.NewRow

                PT = New GK_PointZ

                PT.ObjType = DrawObjectType.PointZ

                PT.LineColor = Color.Black
                PT.FillColor = Color.LightYellow
                PT.PenWidth = DrawAttributes.DrawingLineWidth

                ReDim PT.Vertices(0)

                If UseXYFromSHP2 Then
                    ' SHP2 polygons always use the edge between vertices 1 and 2;
                    ' SwathPolySegmentToSplit has no effect on them.
                    If DrawObj.ObjType = DrawObjectType.Polygon Then
                        Dim P1 As PointD
                        Dim P2 As PointD

                        P1.X = DrawObj.Vertices(1).X
                        P1.Y = DrawObj.Vertices(1).Y

                        P2.X = DrawObj.Vertices(2).X
                        P2.Y = DrawObj.Vertices(2).Y

                        MidPt = MidLine(P1, P2)

                        PT.Vertices(0).X = MidPt.X
                        PT.Vertices(0).Y = MidPt.Y
                    Else
                        PT.Vertices(0).X = DrawObj.Vertices(0).X
                        PT.Vertices(0).Y = DrawObj.Vertices(0).Y

                    End If

                    mX = DrawObj.Vertices(0).X
                    mY = DrawObj.Vertices(0).Y

                    ConvertUTMtoGEO(mX, mY, mUTMZone)

                    DR("LONGITUDE") = mX
                    DR("LATITUDE") = mY

                Else
                    PT.Vertices(0).X = CDbl(DR1(SHP2XColumn))
                    PT.Vertices(0).Y = CDbl(DR1(SHP2YColumn))

                    DR("LONGITUDE") = PT.Vertices(0).X
                    DR("LATITUDE") = PT.Vertices(0).Y

                End If

                ' SHP2's Z value is written into the column named by SHP1ZColumn, so both layers'
                ' heights share one output column, with the adjustment again added before scaling.
                If UseZFromSHP2 Then
                    PT.Vertices(0).Z = DrawObj.Vertices(0).Z + SHP2AdjAmount
                    If ConvertToMeters2 Then PT.Vertices(0).Z *= 0.328083989501312
                    DR(SHP1ZColumn.ToUpper) = PT.Vertices(0).Z
                Else
                    PT.Vertices(0).Z = CDbl(DR1(SHP2ZColumn.ToUpper)) + SHP2AdjAmount
                    If ConvertToMeters2 Then PT.Vertices(0).Z *= 0.328083989501312
                    DR(SHP1ZColumn.ToUpper) = PT.Vertices(0).Z

                End If

                If IsLatLon(PT.Vertices(0).Y, PT.Vertices(0).X) Then
                    ConvertGeotoUTM(PT.Vertices(0), mUTMZone)
                End If

                For Each DC In SHP2.LayerDataTable.Columns
                    If DC.ColumnName.ToUpper <> SHP2XColumn.ToUpper AndAlso
                            DC.ColumnName.ToUpper <> SHP2YColumn.ToUpper AndAlso
                            DC.ColumnName.ToUpper <> SHP2ZColumn.ToUpper Then
                        DR(DC.ColumnName) = DR1(DC.ColumnName)
                    End If
                Next

                NewSHP.LayerDataTable.Rows.Add(DR)
                DR.AcceptChanges()
                NewSHP.Add(PT)
                NewSHP.CalcLayerExtents(PT)

                F += 1
                CurrentCount += 1
                If F Mod 20 = 0 Then
                    Application.DoEvents()
                    prgFrm.ProgressBar1.Value = CInt((CurrentCount / TotalCount) * 100)
                End If

            Next
        End If

        ' The layer name doubles as the file path when saving. IsDirty is cleared because the file
        ' has just been written, and listeners are told of the new layer before the map is
        ' redrawn.
        CloseProgress()

        ChangeDrawingAppearance(OutPutLayer, DrawAttributes, True)

        SaveLayerAsSHP(OutPutLayer, OutPutLayer, False, False)

        NewSHP.IsDirty = False

        RaiseEvent LayerAdded(OutPutLayer)

        DrawMap()
    End Sub

    ''' <summary>
    ''' The merge runs only when OutputFile does not exist yet; otherwise the user gets a message
    ''' and nothing changes.
    ''' </summary>
    Public Sub MergeAllVisibleIdenticalSHPS(ByVal OutputFile As String)
        'Combines all Visible Identical SHP Layers into a new Drawing Layer.

        Dim FI As FileInfo
        Dim DL As GK_DrawingLayer
        Dim OL As GK_DrawingLayer
        Dim DColNames() As String = Nothing
        Dim PropertiesAssigned As Boolean
        Dim i As Integer = 0
        Dim s As String
        Dim DC As DataColumn
        Dim C As Integer
        Dim DO1 As GK_DrawingObject
        Dim DR1 As DataRow
        Dim DR As DataRow
        Dim HasVAF As Boolean
        Dim VafFI As FileInfo
        Dim VAFName As String = ""
        Dim Dcoll As List(Of String)
        Dim Ext As String

        FI = New FileInfo(OutputFile)

        ' Dcoll lists the layer names taken before the output layer exists. The loops below,
        ' including the final removal, therefore never touch the new layer.
        Dcoll = GetDrawingLayerList()

        If Not FI.Exists Then
            'First I will get the list of column names

            While Not PropertiesAssigned
                DL = DrawingCollection(Dcoll(i).ToString)
                If DL.Visible Then
                    C = 0
                    ReDim DColNames(DL.LayerDataTable.Columns.Count - 1)
                    For Each DC In DL.LayerDataTable.Columns
                        DColNames(C) = DC.ColumnName
                        C += 1
                    Next
                    PropertiesAssigned = True
                    Exit While
                End If
                i += 1
            End While

            OL = New GK_DrawingLayer

            OL.LayerSource = LayerSource.SHPFile

            ' The output table starts with the column names, types and lengths of that first
            ' visible layer, and has no rows.
            OL.LayerDataTable = CloneDataTableStructure(DrawingCollection(Dcoll(i).ToString).LayerDataTable)

            OL.LayerName = OutputFile

            'Now I will loop through each layer and add features of all visible layers to this drawing layer
            For Each s In Dcoll
                DL = DrawingCollection(s)
                If DL.Visible Then
                    C = 0
                    'Look for VAF File
                    If Not HasVAF Then
                        Dim VAFPath As String = DL.LayerName

                        VafFI = New FileInfo(System.IO.Path.ChangeExtension(VAFPath, ".GKT_VAF"))

                        If VafFI.Exists Then
                            HasVAF = True
                            VAFName = System.IO.Path.ChangeExtension(VAFPath, ".GKT_VAF")
                        End If

                    End If

                    'Get the column names and add them if they dont already exist
                    For Each DC In DL.LayerDataTable.Columns
                        If Not OL.LayerDataTable.Columns.Contains(DC.ColumnName) Then
                            OL.LayerDataTable.Columns.Add(DC.ColumnName)
                        End If
                        C += 1
                    Next
                    C = 0
                    'Now we have added all the columns any new columns will hold values for this Drawing
                    'Layer amd any new columns in existing rows will become null.
                    For Each DO1 In DL
                        OL.Add(DO1)
                        DR1 = DL.LayerDataTable.Rows(C)
                        DR = OL.LayerDataTable.NewRow
                        For Each DC In DL.LayerDataTable.Columns
                            DR(DC.ColumnName) = DR1(DC.ColumnName)
                        Next
                        OL.LayerDataTable.Rows.Add(DR)
                        C += 1
                    Next
                End If
                'Finished with the process of combining all the visible drawings to form one new layer
                'We will name the new layer the same as the output file path and output type, set it to visible and add it to the map
            Next

            ' IsDirty is cleared ahead of the save below so the new layer is not reported as
            ' unsaved.
            OL.IsDirty = False
            OL.Visible = True

            Ext = Path.GetExtension(OutputFile).ToUpper

            ' Under Option Compare Text the ".shp" case matches the upper-cased extension. Any
            ' other extension keeps the SHPFile source set earlier, and the Select Case below then
            ' writes no file.
            Select Case Ext.ToUpper
                Case ".CSV"
                    OL.LayerSource = LayerSource.CSVFile
                Case ".shp"
                    OL.LayerSource = LayerSource.SHPFile
            End Select

            OL.LayerName = OutputFile

            DrawingCollection.Add(OL)
            'Now we need to save the file with the proper extension

            Select Case Ext.ToUpper
                Case ".CSV"
                    SaveLayerToCSV(OL.LayerName, OutputFile)
                Case ".shp"
                    SaveLayerAsSHP(OL.LayerName, OutputFile, False, False)
            End Select

            'first check to see if the VAF was found and if we need to change appearance
            If HasVAF Then
                'Copy the file to the proper location if it isnt there
                Dim VFileInfo As New FileInfo(VAFName)

                If Not File.Exists(System.IO.Path.ChangeExtension(OutputFile, ".GKT_VAF")) Then
                    VFileInfo.CopyTo(System.IO.Path.ChangeExtension(OutputFile, ".GKT_VAF"))
                End If

                Dim DA As New DrawingAttributes

                DA.GetFromFile(System.IO.Path.ChangeExtension(OutputFile, ".GKT_VAF"))

                ChangeDrawingAppearance(OL.LayerName, DA, True)
            End If

            'Now we need to remove the input layers from the map
            For Each s In Dcoll
                If DrawingCollection(s).Visible Then RemoveLayer(s)
            Next

            RaiseEvent LayerAdded(OL.LayerName)

        Else
            MessageBox.Show("The Output file already exists please choose a new filename.")
        End If

    End Sub

    ''' <summary>
    ''' Only the structure is copied: each column's name, maximum length and type, with no rows,
    ''' keys or constraints.
    ''' </summary>
    Public Function CloneDataTableStructure(ByVal DTIn As DataTable) As DataTable
        'This Function First the column names and DataTypes from an Input DataTable
        Dim DT As DataTable
        Dim DC As DataColumn
        Dim DCA As DataColumn

        DT = New DataTable

        For Each DC In DTIn.Columns
            DCA = New DataColumn
            DCA.ColumnName = DC.ColumnName
            DCA.MaxLength = DC.MaxLength
            DCA.DataType = DC.DataType
            DT.Columns.Add(DCA)
        Next

        Return DT
    End Function

    ''' <summary>
    ''' The view is halved about the given point. For example, width 1000 and height 800 centred on
    ''' Easting 5000, Northing 2000 give left 4750, top 2200, width 500 and height 400. Northing
    ''' grows upward, so the top is the centre plus half the height.
    ''' </summary>
    Public Sub ZoomIn(ByVal Northing As Double, ByVal Easting As Double)
        Dim ZoomFactor As Single = 2

        If mIsMapScaled Then
            Dim NewWidth As Double = DrawParam.grScaleWidth / ZoomFactor
            Dim NewLeft As Double = Easting - NewWidth / 2
            Dim NewHeight As Double = DrawParam.grScaleHeight / ZoomFactor
            Dim NewTop As Double = Northing + NewHeight / 2

            ScaleMapDisplay(NewLeft, NewTop, NewWidth, NewHeight)

            RaiseEvent ViewExtentsChanged()

            DrawMap()
        End If
    End Sub

    ''' <summary>
    ''' The same centring as ZoomIn with the size doubled, so width 1000 becomes 2000 and the left
    ''' edge moves to Easting − 1000.
    ''' </summary>
    Public Sub ZoomOut(ByVal Northing As Double, ByVal Easting As Double)
        Dim ZoomFactor As Single = 2

        If mIsMapScaled Then
            Dim NewWidth As Double = DrawParam.grScaleWidth * ZoomFactor
            Dim NewLeft As Double = Easting - NewWidth / 2
            Dim NewHeight As Double = DrawParam.grScaleHeight * ZoomFactor
            Dim NewTop As Double = Northing + NewHeight / 2

            ScaleMapDisplay(NewLeft, NewTop, NewWidth, NewHeight)

            RaiseEvent ViewExtentsChanged()

            DrawMap()
        End If
    End Sub

    ''' <summary>
    ''' The Northing and Easting arguments are overwritten with the current view centre, so the
    ''' wheel zooms about the middle of the view. Width 1200 shrinks by the factor 1.2 to 1000.
    ''' </summary>
    Public Sub ZoomInWheel(ByVal Northing As Double, ByVal Easting As Double)
        Dim ZoomFactor As Single = 1.2

        'Zoom about the center of the current view
        Easting = DrawParam.grScaleLeft + DrawParam.grScaleWidth / 2
        Northing = DrawParam.grScaleTop - DrawParam.grScaleHeight / 2

        If mIsMapScaled Then
            Dim NewWidth As Double = DrawParam.grScaleWidth / ZoomFactor
            Dim NewLeft As Double = Easting - NewWidth / 2
            Dim NewHeight As Double = DrawParam.grScaleHeight / ZoomFactor
            Dim NewTop As Double = Northing + NewHeight / 2

            ScaleMapDisplay(NewLeft, NewTop, NewWidth, NewHeight)

            RaiseEvent ViewExtentsChanged()

            DrawMap()
        End If
    End Sub

    ''' <summary>
    ''' Zooms out about the current view centre whatever the arguments, growing width 1000 to 1200.
    ''' </summary>
    Public Sub ZoomOutWheel(ByVal Northing As Double, ByVal Easting As Double)
        Dim ZoomFactor As Single = 1.2

        'Zoom about the center of the current view
        Easting = DrawParam.grScaleLeft + DrawParam.grScaleWidth / 2
        Northing = DrawParam.grScaleTop - DrawParam.grScaleHeight / 2

        If mIsMapScaled Then
            Dim NewWidth As Double = DrawParam.grScaleWidth * ZoomFactor
            Dim NewLeft As Double = Easting - NewWidth / 2
            Dim NewHeight As Double = DrawParam.grScaleHeight * ZoomFactor
            Dim NewTop As Double = Northing + NewHeight / 2

            ScaleMapDisplay(NewLeft, NewTop, NewWidth, NewHeight)

            RaiseEvent ViewExtentsChanged()

            DrawMap()
        End If
    End Sub

    ''' <summary>
    ''' The view is recentred on the given point at the same size. For example, width 1000 and
    ''' height 800 around Easting 5000, Northing 2000 give left 4500 and top 2400.
    ''' </summary>
    Private Sub Pan(ByVal Northing As Double, ByVal Easting As Double)
        Dim NewLeft As Double = Easting - DrawParam.grScaleWidth / 2
        Dim NewTop As Double = Northing + DrawParam.grScaleHeight / 2

        ScaleMapDisplay(NewLeft, NewTop, DrawParam.grScaleWidth, DrawParam.grScaleHeight)

        RaiseEvent ViewExtentsChanged()

        DrawMap()
    End Sub

    ''' <summary>
    ''' The view shifts by world distances; a positive yDistance moves the top edge north. Unlike
    ''' the zoom methods, there is no mIsMapScaled check.
    ''' </summary>
    Public Sub PanOver(ByVal xDistance As Double, ByVal yDistance As Double)
        Dim NewLeft As Double = DrawParam.grScaleLeft + xDistance
        Dim NewTop As Double = DrawParam.grScaleTop + yDistance

        ScaleMapDisplay(NewLeft, NewTop, DrawParam.grScaleWidth, DrawParam.grScaleHeight)

        RaiseEvent ViewExtentsChanged()

        DrawMap()
    End Sub

    ''' <summary>
    ''' The name is looked up in both collections. When both match, the drawing layer is fitted
    ''' first and the raster fit comes last and wins. No DrawMap call happens here.
    ''' </summary>
    Public Sub ZoomToLayer(ByVal LayerName As String)
        Dim DL As GK_DrawingLayer
        Dim RL As GK_RasterLayer = RasterCollection(LayerName)

        DL = DrawingCollection(LayerName)

        Dim BufferX As Double
        Dim BufferY As Double

        If Not (RL Is Nothing And DL Is Nothing) Then
            If DL IsNot Nothing Then
                With DL
                    Dim LayerWidth As Double = .LowerRightX - .UpperLeftX
                    Dim LayerHeight As Double = .UpperLeftY - .LowerRightY

                    ' A zero width or height pads the layer's own stored extents by 20 units on
                    ' each side, so repeated calls keep widening them. Otherwise a 2% margin is
                    ' used: a width of 500 gives 10 on each side.
                    If LayerWidth = 0 Or LayerHeight = 0 Then
                        .UpperLeftX -= 20
                        .UpperLeftY += 20
                        .LowerRightX += 20
                        .LowerRightY -= 20
                    Else
                        BufferX = LayerWidth * 0.02
                        BufferY = LayerHeight * 0.02
                    End If

                    ScaleMapToRectangle(.UpperLeftX - BufferX, .UpperLeftY + BufferY, .LowerRightX + BufferX, .LowerRightY - BufferY, True, True)

                    RaiseEvent ViewExtentsChanged()
                End With
            End If

            If RL IsNot Nothing Then
                With RL
                    Dim LayerWidth As Double = .LowerRightX - .UpperLeftX
                    Dim LayerHeight As Double = .UpperLeftY - .LowerRightY

                    ' The raster branch pads or buffers its extents by the same rule as the
                    ' drawing branch.
                    If LayerWidth = 0 Or LayerHeight = 0 Then
                        .UpperLeftX -= 20
                        .UpperLeftY += 20
                        .LowerRightX += 20
                        .LowerRightY -= 20
                    Else
                        BufferX = LayerWidth * 0.02
                        BufferY = LayerHeight * 0.02
                    End If

                    ScaleMapToRectangle(.UpperLeftX - BufferX, .UpperLeftY + BufferY, .LowerRightX + BufferX, .LowerRightY - BufferY, True, True)

                    RaiseEvent ViewExtentsChanged()
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Nothing is drawn while _DrawMapInhibit is set. DrawThreadBusy stays True only between the
    ''' start and end of a redraw.
    ''' </summary>
    Public Sub DrawMap()
        If Not _DrawMapInhibit Then
            Dim DrawPen As New Pen(Color.Black)
            Dim TopDataRasterName As String = "None"
            Dim TopImageRasterName As String = "None"

            ' A fresh Graphics on OSB is made for each redraw, and DrawParam.DestGraphics points
            ' every renderer at it.
            OSG = Graphics.FromImage(OSB)

            DrawParam.DestGraphics = OSG

            Dim StartTime As Integer = Environment.TickCount

            DrawThreadBusy = True

            Dim BackBrush As Brush = New SolidBrush(MapBackColor)

            DrawParam.DestGraphics.FillRectangle(BackBrush, 0, 0, GraphicsWidth, GraphicsHeight)

            MapPicture.Image = OSB

            ' Layers are drawn only when the map is scaled and the destination has a nonzero area;
            ' otherwise only the background fill is shown.
            If IsMapScaled And DrawParam.DestGraphicsHeight * DrawParam.DestGraphicsWidth > 0 Then
                RasterCollection.RenderRasterLayers(DrawParam)

                MapScalingChanged = False

                Dim MaskPalette As ColorPalette

                ' Palette entry 0 is set to LightGray and assigned back before the mask raster is
                ' drawn.
                If _MaskRaster IsNot Nothing Then
                    MaskPalette = _MaskRaster.Palette

                    If MaskPalette IsNot Nothing Then
                        MaskPalette.Entries(0) = Color.LightGray
                        _MaskRaster.Palette = MaskPalette
                    End If

                    If _MaskRaster.Visible Then
                        _MaskRaster.DrawRaster(DrawParam)
                    End If
                End If

                If _MaskedRaster IsNot Nothing AndAlso _MaskedRaster.Visible Then
                    _MaskedRaster.DrawRaster(DrawParam)
                End If

                DrawingCollection.RenderDrawingLayers(DrawParam, 1)

                ' The snapshot into TempRedraw is taken before the edit shapes and lines are
                ' drawn, so it holds the map without them.
                TempRedraw.DrawImage(OSB, 0, 0)

                If _EditPolyLine IsNot Nothing Then
                    _EditPolyLine.Draw(DrawParam)
                End If

                If _EditPolygon IsNot Nothing Then
                    _EditPolygon.Draw(DrawParam)
                End If

                If _EditPolyPolygon IsNot Nothing Then
                    _EditPolyPolygon.Draw(DrawParam)
                End If

                If ProfileLine IsNot Nothing Then
                    ProfileLine.ChangeScalingFactors(DrawParam)
                    OSG.DrawLines(New Pen(Color.Black), ProfileLine.ScreenPoints)
                End If

                If DrawingLine IsNot Nothing Then
                    DrawingLine.ChangeScalingFactors(DrawParam)
                    ' Graphics.DrawLines needs at least two points, hence the length check before
                    ' drawing.
                    If DrawingLine.ScreenPoints.Length > 1 Then
                        OSG.DrawLines(New Pen(Color.Black), DrawingLine.ScreenPoints)
                    End If
                End If

                ' These names reach MapRedrawn only in the scaled branch; when the map is not
                ' scaled no event is raised.
                TopDataRasterName = RasterCollection.TopMostVisibleDataRaster
                TopImageRasterName = RasterCollection.TopMostVisibleMultiBandRaster

                RaiseEvent MapRedrawn(TopDataRasterName, TopImageRasterName)

                MapPicture.Invalidate()
            Else
                DrawParam.DestGraphics.FillRectangle(BackBrush, 0, 0, GraphicsWidth, GraphicsHeight)
                MapPicture.Image = OSB
                MapPicture.Invalidate()
            End If

            DrawThreadBusy = False
        End If
    End Sub

End Class
