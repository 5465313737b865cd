Imports System.Data
Imports System.IO
Imports System.Threading
Imports System.Math
Imports GK_GeoData_Objects.GeoTransformations.GeoTransformations
Imports BitMiracle.LibTiff.Classic
Imports GK_GeoData_Objects.GK_GeoData_Objects.CommonFunctions
Imports GK_GeoData_Objects.GK_GeoData_Objects
Imports GK_GeoData_Objects.GK_GeoData_Objects.Structures.WorldFileSubs
Imports GK_GeoData_Objects.VectorSuperClass
Imports System.Drawing.Imaging.ImageLockMode
Imports System.Drawing.Imaging.PixelFormat
Imports System.Runtime.InteropServices.Marshal
Imports System.Drawing.Drawing2D
Imports GK_GeoData_Objects.ShapeFileSuperClass
Imports _7zip.CommonFunctions
Imports System.Windows

Partial Public Class MapDisplayControl
    Inherits System.Windows.Forms.UserControl


#Region "Events"
#End Region


    Public Sub SetRasterAttributes(ByVal LayerName As String)
        Dim ratts As New DialogRasterAtts
        Dim WFS As New WorldFileSubs
        ratts.ReadWorld(LayerName, Me)
        ratts.TopMost = True
        ' Show is non-modal, so the layer is reloaded from the world file while the dialog is
        ' still open. The dialog opens even when the layer is not found.
        ratts.Show()
        Dim TmpRaster As GK_RasterLayer
        TmpRaster = RasterCollection.Item(LayerName)

        If Not TmpRaster Is Nothing Then 'if the raster layer was found proceed
            'First, lets update the variables for the current active raster
            With TmpRaster
                Dim MinVal As Double,
                    MaxVal As Double

                ' The value range is read into locals and dropped. The layer keeps only
                ' origin, resolution, units and precision. The argument order is Y before X.
                WFS.ReadWorldFile(WFS.GetWorldFileName(LayerName), .UpperLeftY, .UpperLeftX,
                                  .XResolution, .YResolution, MinVal, MaxVal, .Units,
                                  .DecimalPrecision)

            End With

            ' "NONE" reports that the layer's georeferencing changed without a redraw being done
            ' here.
            RaiseEvent MapRedrawn(LayerName, "NONE")
        End If


        Return

    End Sub

    Public Sub AdjRasterGeoRef(ByVal SelRaster As String, ByVal XAmount As Double, ByVal YAmount As Double)
        Dim TmpRaster As GK_RasterLayer
        TmpRaster = RasterCollection.Item(SelRaster)


        If Not TmpRaster Is Nothing Then 'if the raster layer was found proceed
            'First, lets update the variables for the current active raster
            With TmpRaster
                ' Each step of XAmount or YAmount moves the raster by half a cell. For example,
                ' XResolution 2 and XAmount 3 move every X coordinate by 3 map units. A positive
                ' YAmount raises UpperLeftY, moving the raster north.
                .UpperLeftX += XAmount * (.XResolution * 0.5)
                .LowerRightX += XAmount * (.XResolution * 0.5)
                .CenterX += XAmount * (.XResolution * 0.5)

                .UpperLeftY += YAmount * (.YResolution * 0.5)
                .LowerRightY += YAmount * (.YResolution * 0.5)
                .CenterY += YAmount * (.YResolution * 0.5)
            End With

        End If

        If TmpRaster Is Nothing Then Return

        Dim WFS As New WorldFileSubs
        Dim TmpString As String
        TmpString = WFS.GetWorldFileName(SelRaster)
        ' Rewriting the world file makes the shift persist when the raster is reloaded. As with
        ' ReadWorldFile, Y comes before X.
        WFS.CreateWorldFile24(TmpString, TmpRaster.UpperLeftY,
                                  TmpRaster.UpperLeftX,
                                  TmpRaster.XResolution, TmpRaster.YResolution,
                                  TmpRaster.BandOrder, TmpRaster.BandData, True, InterpolationMode.NearestNeighbor, 0)

        DrawMap()
        Return
    End Sub


    Public Sub ChangeNullValue(ByVal LayerName As String, ByVal ValueToSetAsNull As Double)

        ' Asking to null the null marker itself changes nothing, so it returns before touching the
        ' bitmap.
        If ValueToSetAsNull = SingleNullVal Then
            Exit Sub
        End If

        Dim TmpRaster As GK_RasterLayer
        TmpRaster = RasterCollection.Item(LayerName)

        If Not TmpRaster Is Nothing Then

            If TmpRaster.RasterSource = Structures.LayerSource.Surfer6Grid Then
                Dim NumCols As Integer
                Dim NumRows As Integer
                ' The Surfer branch uses inclusive upper bounds, so the loops below cover every
                ' row and column.
                NumCols = TmpRaster.RasterWidth - 1
                NumRows = TmpRaster.RasterHeight - 1

                Dim DestBit As System.Drawing.Imaging.BitmapData

                Dim ArraySizeX As Integer
                Dim ArraySizeY As Integer

                Dim BytesToWrite As Integer
                Dim Pixels() As Byte

                'Lock the bits for the bitmap
                DestBit = TmpRaster.emBitmap.LockBits(New Rectangle(0, 0, TmpRaster.emBitmap.Width, TmpRaster.emBitmap.Height),
                                                        System.Drawing.Imaging.ImageLockMode.ReadWrite,
                                                        System.Drawing.Imaging.PixelFormat.Format8bppIndexed)

                Dim PtrFirstPixel As IntPtr
                PtrFirstPixel = DestBit.Scan0

                'Calculate how many bytes from top to bottom

                BytesToWrite = DestBit.Stride * DestBit.Height
                'lets redimension the pixels array (which currently has one pixel for each value in the original dataset)
                ReDim Pixels(BytesToWrite - 1)
                'and populate the pixels with the information from the bitmap
                Copy(PtrFirstPixel, Pixels, 0, BytesToWrite)

                'Create the value to be entered into the bitmap
                Dim Index As Integer
                Dim TmpIndex As Integer
                For TmpIndex = 0 To NumRows
                    For TmpColumn = 0 To NumCols
                        ' Rows are Stride bytes apart, and GDI+ pads each row to a multiple of 4
                        ' bytes. For example, a 10 pixel wide 8bpp bitmap has Stride 12, so column
                        ' 3 of row 2 is byte 2*12+3 = 27. Using the width instead of Stride would
                        ' shift every row after the first.
                        Index = TmpIndex * DestBit.Stride + TmpColumn
                        'now Index contains the index in the array that corresponds to column TmpColumn and row TmpIndex
                        'so lets mark the pixel if its value is the one to be set as null

                        Try
                            ' RasterVals is indexed column first, then row.
                            If TmpRaster.RasterVals(TmpColumn, TmpIndex) = ValueToSetAsNull Then
                                ' Null cells are marked with palette index 255. The scan assumes
                                ' one byte per pixel, as Format8bppIndexed gives.
                                Pixels(Index) = ByteNullVal
                                TmpRaster.RasterVals(TmpColumn, TmpIndex) = SingleNullVal 'set the value in the source array to the null value
                            End If
                        Catch ex As Exception

                        End Try
                    Next TmpColumn
                Next TmpIndex
                'Copy the pixels back into the bitmap
                Copy(Pixels, 0, PtrFirstPixel, BytesToWrite)

                'unlock the bits for the bitmap
                TmpRaster.emBitmap.UnlockBits(DestBit)

                mLookForNewNullVal = False
                DrawMap()

                Return

            Else

                Dim NumCols As Integer
                Dim NumRows As Integer
                NumCols = TmpRaster.RasterWidth
                ' This branch uses exclusive bounds, so its loops run to NumRows-1 and NumCols-1.
                ' RasterWidth and RasterHeight must not exceed the bitmap size, or LockBits throws
                ' ArgumentException.
                NumRows = TmpRaster.RasterHeight

                Dim DestBit As System.Drawing.Imaging.BitmapData

                Dim ArraySizeX As Integer
                Dim ArraySizeY As Integer

                Dim MDVal As Double

                Dim MDByteIndex As Byte
                ' There is no clamp in this branch. A value missing from ImageValues gives -1, and
                ' Convert.ToByte throws OverflowException before the bitmap is locked.
                MDByteIndex = Convert.ToByte(Array.IndexOf(TmpRaster.ImageValues, ValueToSetAsNull))
                'Lookup the index of the value in the raster's ImageValues.

                'Lock the bits for the bitmap
                DestBit = TmpRaster.emBitmap.LockBits(New Rectangle(0, 0, NumCols, NumRows),
                                                        System.Drawing.Imaging.ImageLockMode.ReadWrite,
                                                        System.Drawing.Imaging.PixelFormat.Format8bppIndexed)


                Dim PtrFirstPixel As IntPtr
                PtrFirstPixel = DestBit.Scan0

                'Calculate how many bytes from top to bottom

                Dim BytesToWrite As Integer
                BytesToWrite = DestBit.Stride * DestBit.Height
                'lets redimension the pixels array (which currently has one pixel for each value in the original dataset)
                Dim Pixels() As Byte
                ReDim Pixels(BytesToWrite - 1)
                'and populate the pixels with the information from the bitmap
                Copy(PtrFirstPixel, Pixels, 0, BytesToWrite)

                'Create the value to be entered into the bitmap
                Dim Index As Integer
                Dim TmpIndex As Integer
                For TmpIndex = 0 To NumRows - 1

                    For TmpColumn = 0 To NumCols - 1
                        Index = TmpIndex * DestBit.Stride + TmpColumn
                        'now Index contains the index in the array that corresponds to column TmpColumn and row TmpIndex
                        'so lets mark the pixel if its value is the one to be set as null
                        If Pixels(Index) = MDByteIndex Then
                            Pixels(Index) = ByteNullVal
                        End If
                    Next TmpColumn
                Next TmpIndex
                'Copy the pixels back into the bitmap
                Copy(Pixels, 0, PtrFirstPixel, BytesToWrite)
                'unlock the bits for the bitmap
                TmpRaster.emBitmap.UnlockBits(DestBit)
                TmpRaster.IsDirty = True
                mLookForNewNullVal = False
                DrawMap()
            End If
        End If

    End Sub



    Public Sub ApplyThresholdToRaster(ByVal Raster As String, ByVal ThresholdValue As Double, ByVal LowerOrUpper As Structures.ThresholdSet, ByVal DeleteVals As Boolean, CallDrawMapWhenDone As Boolean)

        'Raster: Raster to Apply the threshold on
        'ThresholdValue: Value to use as the threshold
        'LowerOrUpper: Type of threshold, either 'Less than or Equal to' or 'Greater than or Equal to' this value 
        'DeleteVals: should the pixels that do not meet the threshold be deleted (Given no-data value) or "set to a default value"
        'CallDrawMapWhenDone: lets the caller skip redrawing the map, which saves run time when several operations are chained

        Dim RasterToUse As GK_RasterLayer

        RasterToUse = RasterCollection.Item(Raster) 'Input raster already has some access to the image (through emBitmap)

        If Not RasterToUse Is Nothing Then
            ' An unknown layer name is a silent no-op, with no threshold applied and no redraw.
            RasterToUse.ApplyThreshold(ThresholdValue, LowerOrUpper, DeleteVals)
            RasterToUse.IsDirty = True
            If CallDrawMapWhenDone = True Then
                DrawMap()
            End If
        End If

    End Sub

    Public Sub UI_PerformMathOperationToRaster(ByVal LayerName As String)

        Dim MathChoice As New DialogIntraLayerMath


        Dim SelRaster As GK_RasterLayer

        ' Values are loaded before the dialog opens, so this work is done even when the dialog is
        ' cancelled. On cancel, or with no layer, nothing is changed.
        SelRaster = GetAccessToRaster(LayerName) 'Initialize and allocateRasterVals

        MathChoice.TopMost = True
        Dim Res As DialogResult = MathChoice.ShowDialog()

        If Res = Windows.Forms.DialogResult.OK Then
            'This function (PerformMathOperationOnLayer) assumes that 
            'actual data values are available to work on.  
            If SelRaster Is Nothing = False Then
                ' The map is not redrawn here. Only IsDirty is set.
                SelRaster.PerformMathOperationOnLayer(CurrentMathOp, CurrentMathOpValue)
                SelRaster.IsDirty = True
                Exit Sub
            End If
        End If


    End Sub

    Public Sub RasterBufferWithBoundary(ByVal InputRaster As GK_RasterLayer, ByVal ClipPolygons() As GK_DrawingObject)

        'October 28th 2012. New code path for a histogram calculation that eliminates smearing
        'of region edges into neighbouring zones. This was implemented by preventing regions from including any data from within the buffer distance of the region boundary.

        Dim TmpParams As New drawParameters

        Dim DestImage As Graphics = Nothing


        'Allocate some buffers in preparation for running through the different polygons in the image

        Dim TmpBearing As Double
        Dim StartPolygonBuffer As Structures.PointZInt
        Dim EndPolygonBuffer As Structures.PointZInt

        Dim TmpX As Integer
        Dim TmpY As Integer
        Dim Tmp0X As Integer
        Dim Tmp0Y As Integer
        Dim TmpMaxX As Integer
        Dim TmpMaxY As Integer

        'This function only works on a drawn image, so assume that the DrawImage function has been called 

        If InputRaster Is Nothing = False Then

            'First, get the color palette from the source raster.
            Dim MyPalette As System.Drawing.Imaging.ColorPalette
            ' Read before emBitmap is replaced at the end, because the rebuilt bitmap has to be
            ' given the original palette.
            MyPalette = GetPalette(InputRaster.LayerName)
            ' With no polygons passed, the current selection is used. If nothing is selected,
            ' ClipPolygons stays Nothing, no values change, and the bitmap is still rebuilt below.
            If ClipPolygons Is Nothing = True Then


                '****************************************************************************************************************
                'NOTE: Performing set comparison operations that combine the sets from more that one polygon is a future enhancement
                'Test for ClipPolygon equal to Nothing
                If SelectedDrawingObjects.Count > 0 Then
                    ReDim ClipPolygons(SelectedDrawingObjects.Count - 1)
                    Dim SelVectorIndex As Integer = 0
                    'Potential future adds may mean that an item can be selected with geometry other than a polygon (example polypolygon)
                    For Each item As KeyValuePair(Of Integer, SelectedDrawingObject) In SelectedDrawingObjects
                        Dim TmpDrawObj As GK_DrawingObject
                        TmpDrawObj = DrawingCollection(item.Value.LayerName)(item.Value.DrawingIndex)
                        If TmpDrawObj.ObjType = Structures.DrawObjectType.Polygon Or TmpDrawObj.ObjType = Structures.DrawObjectType.PolyPolygon Then
                            ClipPolygons(SelVectorIndex) = TmpDrawObj
                            SelVectorIndex += 1
                        End If

                    Next
                    ReDim Preserve ClipPolygons(SelVectorIndex - 1)
                End If

                '*****************************************************************************************************************
            End If

            'Start by determining how many pixels in x and y directions = _BoundaryBufferDistance
            Dim NumPix As Integer = Ceiling(_BoundaryBufferDistance / InputRaster.XResolution)

            'Determine how many  pixels are actually in InputRaster
            Dim NumXPix As Integer = (InputRaster.LowerRightX - InputRaster.UpperLeftX) / InputRaster.XResolution
            ' Assigning a Double to an Integer rounds to nearest, with ties to even. For example,
            ' an extent of 1000 map units at resolution 2 gives 500.
            Dim NumYPix As Integer = (InputRaster.UpperLeftY - InputRaster.LowerRightY) / InputRaster.YResolution

            TmpParams = DrawParam.Clone()

            Dim ThreeBandDrawParams As New drawParameters
            ThreeBandDrawParams.DestGraphics = DestImage
            ' This grid is the raster's own pixel grid, NumXPix by NumYPix over the full extent,
            ' so the pixel positions returned for the ring can index RasterVals directly.
            ThreeBandDrawParams.CalcDrawParameters(NumXPix, NumYPix, InputRaster.UpperLeftX, InputRaster.UpperLeftY, InputRaster.XResolution * NumXPix, InputRaster.YResolution * NumYPix)

            If ClipPolygons Is Nothing = False Then

                For Each item In ClipPolygons


                    Dim TmpPixList1 As New ArrayList

                    Select Case item.ObjType
                        Case Structures.DrawObjectType.Polygon
                            Dim TmpValue As Single
                            ' The cast keeps the same object, and Array.Reverse works in place. A
                            ' negative Area therefore permanently reverses the vertex order of the
                            ' drawing object itself.
                            Dim ClipPolygon As GK_Polygon = CType(item, GK_Polygon)
                            'Flip the polygon orientation if necessary. . . .see AreaofPolygon()
                            If ClipPolygon.Area < 0 Then Array.Reverse(ClipPolygon.Vertices)
                            'If set operation is negative the exclude result, otherwise the AND (I or Intersection), UNION or XOR

                            'Since the result is stored in the raster pixels do not care about anything other than the pixel values
                            'These are desired to fall under the polygon, so we will assume that for now. Therefore

                            'First, lets get all of the pixels that should fall beneath the GK_Polygon
                            TmpPixList1 = ClipPolygon.GetPointsUnderPolygonRing(ThreeBandDrawParams) 'This function works on X-Y Pixel coordinates

                            'Then, we can start working on wach pixel in the array list
                            '***Note, if you work on the data and change the elevation of a pixel then that pixel cannot be used as the start of the perpendicular bisector 
                            '**OR***
                            'Since the array list is ordered "uniquely" we do not have to worry about the fact that the first pixel in the array list does not
                            ' represent the top most pixel.
                            'OK, first lets eliminate pixels that are fall within _boundarydistance of the buffer zone
                            Dim PolygonIndex As Integer = 0
                            If TmpPixList1 Is Nothing = False Then
                                ' The upper bound Count-3 keeps PolygonIndex+1 inside the list. A
                                ' ring with fewer than 3 entries runs no iterations and leaves the
                                ' raster unchanged.
                                For PolygonIndex = 0 To TmpPixList1.Count - 3 'This loop goes PointCount-4 iterations. 
                                    '-1 for zero based index, 
                                    '-1 for the fact that the last point has no dH/dV data assigned as it goes 1 beyond the limits of the arraylist,
                                    '-2 for the fact that the arraylist includes both a head and a tail vertex and the values are assigned as average head and
                                    'tail vertex values. In other words a point is assigned the average value of the head and tail vertices.

                                    'OK, so the first step here is to calculate the point that represents the perpendicular bisector out of the polygon
                                    'And pay attention to tthe first point that is assigned to it. It should be from a point just under the polygon
                                    'This POINT is outside the polygon so must be calculated
                                    'Calculate the bearing of the current line

                                    Dim CurrentPolygonVertex As Structures.PointZInt = CType(TmpPixList1(PolygonIndex), Structures.PointZInt)
                                    Dim NextPoint As Structures.PointZInt = CType(TmpPixList1(PolygonIndex + 1), Structures.PointZInt)
                                    TmpBearing = CalcBearingGridCoord(CurrentPolygonVertex.X, CurrentPolygonVertex.Y, NextPoint.X, NextPoint.Y)
                                    'Now, calculate the two points that will be used to draw the inscribed circle radius
                                    'These two points must be outside the polygon and the buffer distance away from the boundary.
                                    CalcOffsetPosGrid(CurrentPolygonVertex.Y, CurrentPolygonVertex.X, NumPix, 90, TmpBearing, StartPolygonBuffer.Y, StartPolygonBuffer.X)
                                    ' The 90 and 270 offsets put the two endpoints NumPix pixels
                                    ' from the boundary pixel, on opposite sides of the ring,
                                    ' perpendicular to the bearing. Arguments and outputs are in
                                    ' Y, X order.
                                    CalcOffsetPosGrid(CurrentPolygonVertex.Y, CurrentPolygonVertex.X, NumPix, 270, TmpBearing, EndPolygonBuffer.Y, EndPolygonBuffer.X)

                                    'and now lets get the pixels involved
                                    Dim TmpPixList0 As ArrayList = LineBresenham(EndPolygonBuffer.X, EndPolygonBuffer.Y, StartPolygonBuffer.X, StartPolygonBuffer.Y)
                                    '******REMINDER ALL POINTS IN TMPPIXLIST ARE CONTAINED WITHIN PIXELS, AS A RESULT NOT ACCOUNTING FOR THE FIRST 10 COnX VALUE VERTICES IN THE LIST PRESENTS A PROBLEM
                                    'Just to make sure that we dont go outside the array bounds of the outer polygon too


                                    'Start by identifying the individual end points to be used in drawing a line

                                    Tmp0X = StartPolygonBuffer.X
                                    Tmp0Y = StartPolygonBuffer.Y
                                    ' Clamping applies only to the two sampled endpoints. Each
                                    ' pixel on the line itself is bounds-checked separately before
                                    ' it is written.
                                    TmpMaxX = InputRaster.RasterVals.GetUpperBound(0)
                                    TmpMaxY = InputRaster.RasterVals.GetUpperBound(1)

                                    'Make sure that the pixels are within the limits of the src image
                                    If Tmp0X < 0 Then Tmp0X = 0
                                    If Tmp0X > TmpMaxX Then Tmp0X = TmpMaxX
                                    If Tmp0Y < 0 Then Tmp0Y = 0
                                    If Tmp0Y > TmpMaxY Then Tmp0Y = TmpMaxY

                                    'Assign the value based on the first endpoint
                                    Dim TmpVal0 As Single = InputRaster.RasterVals(Tmp0X, Tmp0Y)

                                    'Now, lets work on TmpX,TmpY, our second endpoint
                                    TmpX = EndPolygonBuffer.X
                                    TmpY = EndPolygonBuffer.Y

                                    If TmpX < 0 Then TmpX = 0
                                    If TmpX > TmpMaxX Then TmpX = TmpMaxX
                                    If TmpY < 0 Then TmpY = 0
                                    If TmpY > TmpMaxY Then TmpY = TmpMaxY

                                    Dim TmpVal1 As Single = InputRaster.RasterVals(TmpX, TmpY)

                                    ' The start endpoint's value is preferred, then the end
                                    ' endpoint's. If both are null, TmpValue keeps the value from
                                    ' the previous boundary pixel, or 0 if no pixel has set it
                                    ' yet.
                                    If TmpVal0 <> SingleNullVal Then
                                        TmpValue = TmpVal0
                                    ElseIf TmpVal1 <> SingleNullVal Then
                                        TmpValue = TmpVal1
                                    End If

                                    'Now, for now, run through the pixel list and set the desired value for the line that extends into the raster
                                    For Each TmpPt As Drawing.Point In TmpPixList0
                                        Dim TmpX2 As Integer = TmpPt.X
                                        Dim TmpY2 As Integer = TmpPt.Y
                                        If TmpX2 > 0 And TmpX2 <= TmpMaxX Then
                                            If TmpY2 >= 0 And TmpY2 <= TmpMaxY Then
                                                ' Cells already holding the null marker stay null.
                                                ' Only cells with data on the perpendicular line
                                                ' take TmpValue, so a strip about 2*NumPix wide
                                                ' across the boundary gets one value.
                                                If InputRaster.RasterVals(TmpX2, TmpY2) <> SingleNullVal Then
                                                    InputRaster.RasterVals(TmpX2, TmpY2) = TmpValue
                                                Else
                                                    InputRaster.RasterVals(TmpX2, TmpY2) = SingleNullVal
                                                End If
                                            End If
                                        End If


                                    Next
                                Next
                            End If

                        ' Each polygon returned here is processed exactly as in the Polygon case,
                        ' including the in-place vertex reversal.
                        Case Structures.DrawObjectType.PolyPolygon
                            Dim TmpValue As Single
                            'which needs to be based on an input value	(Fully enclosing poly is for now the exterior)
                            Dim TmpPolygonList As List(Of GK_Polygon) = CType(item, GK_PolyPolygon).GetExteriorPolysFromPolyPolygon(ThreeBandDrawParams)
                            For Each item1 In TmpPolygonList
                                Dim ClipPolygon As GK_Polygon = item1
                                'Flip the polygon orientation if necessary. . . .see AreaofPolygon()
                                If ClipPolygon.Area < 0 Then Array.Reverse(ClipPolygon.Vertices)
                                'If set operation is negative the exclude result, otherwise the AND (I or Intersection), UNION or XOR

                                'Since the result is stored in the raster pixels do not care about anything other than the pixel values
                                'These are desired to fall under the polygon, so we will assume that for now. Therefore

                                'First, lets get all of the pixels that should fall beneath the GK_Polygon
                                TmpPixList1 = ClipPolygon.GetPointsUnderPolygonRing(ThreeBandDrawParams) 'This function works on X-Y Pixel coordinates

                                'Then, we can start working on wach pixel in the array list
                                '***Note, if you work on the data and change the elevation of a pixel then that pixel cannot be used as the start of the perpendicular bisector 
                                '**OR***
                                'Since the array list is ordered "uniquely" we do not have to worry about the fact that the first pixel in the array list does not
                                ' represent the top most pixel.
                                'OK, first lets eliminate pixels that are fall within _boundarydistance of the buffer zone
                                Dim PolygonIndex As Integer = 0
                                If TmpPixList1 Is Nothing = False Then
                                    For PolygonIndex = 0 To TmpPixList1.Count - 3 'This loop goes PointCount-4 iterations. 
                                        '-1 for zero based index, 
                                        '-1 for the fact that the last point has no dH/dV data assigned as it goes 1 beyond the limits of the arraylist,
                                        '-2 for the fact that the arraylist includes both a head and a tail vertex and the values are assigned as average head and
                                        'tail vertex values. In other words a point is assigned the average value of the head and tail vertices.

                                        'OK, so the first step here is to calculate the point that represents the perpendicular bisector out of the polygon
                                        'And pay attention to tthe first point that is assigned to it. It should be from a point just under the polygon
                                        'This POINT is outside the polygon so must be calculated
                                        'Calculate the bearing of the current line

                                        Dim CurrentPolygonVertex As Structures.PointZInt = CType(TmpPixList1(PolygonIndex), Structures.PointZInt)
                                        Dim NextPoint As Structures.PointZInt = CType(TmpPixList1(PolygonIndex + 1), Structures.PointZInt)
                                        TmpBearing = CalcBearingGridCoord(CurrentPolygonVertex.X, CurrentPolygonVertex.Y, NextPoint.X, NextPoint.Y)
                                        'Now, calculate the two points that will be used to draw the inscribed circle radius
                                        'These two points must be outside the polygon and the buffer distance away from the boundary.
                                        CalcOffsetPosGrid(CurrentPolygonVertex.Y, CurrentPolygonVertex.X, NumPix, 90, TmpBearing, StartPolygonBuffer.Y, StartPolygonBuffer.X)
                                        CalcOffsetPosGrid(CurrentPolygonVertex.Y, CurrentPolygonVertex.X, NumPix, 270, TmpBearing, EndPolygonBuffer.Y, EndPolygonBuffer.X)

                                        'and now lets get the pixels involved
                                        Dim TmpPixList0 As ArrayList = LineBresenham(EndPolygonBuffer.X, EndPolygonBuffer.Y, StartPolygonBuffer.X, StartPolygonBuffer.Y)
                                        '******REMINDER ALL POINTS IN TMPPIXLIST ARE CONTAINED WITHIN PIXELS, AS A RESULT NOT ACCOUNTING FOR THE FIRST 10 COnX VALUE VERTICES IN THE LIST PRESENTS A PROBLEM
                                        'Just to make sure that we dont go outside the array bounds of the outer polygon too


                                        'Start by identifying the individual end points to be used in drawing a line

                                        Tmp0X = StartPolygonBuffer.X
                                        Tmp0Y = StartPolygonBuffer.Y
                                        TmpMaxX = InputRaster.RasterVals.GetUpperBound(0)
                                        TmpMaxY = InputRaster.RasterVals.GetUpperBound(1)

                                        'Make sure that the pixels are within the limits of the src image
                                        If Tmp0X < 0 Then Tmp0X = 0
                                        If Tmp0X > TmpMaxX Then Tmp0X = TmpMaxX
                                        If Tmp0Y < 0 Then Tmp0Y = 0
                                        If Tmp0Y > TmpMaxY Then Tmp0Y = TmpMaxY

                                        'Assign the value based on the first endpoint
                                        Dim TmpVal0 As Single = InputRaster.RasterVals(Tmp0X, Tmp0Y)

                                        'Now, lets work on TmpX,TmpY, our second endpoint
                                        TmpX = EndPolygonBuffer.X
                                        TmpY = EndPolygonBuffer.Y

                                        If TmpX < 0 Then TmpX = 0
                                        If TmpX > TmpMaxX Then TmpX = TmpMaxX
                                        If TmpY < 0 Then TmpY = 0
                                        If TmpY > TmpMaxY Then TmpY = TmpMaxY

                                        Dim TmpVal1 As Single = InputRaster.RasterVals(TmpX, TmpY)

                                        If TmpVal0 <> SingleNullVal Then
                                            TmpValue = TmpVal0
                                        ElseIf TmpVal1 <> SingleNullVal Then
                                            TmpValue = TmpVal1
                                        End If

                                        'Now, for now, run through the pixel list and set the desired value for the line that extends into the raster
                                        For Each TmpPt As Drawing.Point In TmpPixList0
                                            Dim TmpX2 As Integer = TmpPt.X
                                            Dim TmpY2 As Integer = TmpPt.Y
                                            If TmpX2 > 0 And TmpX2 <= TmpMaxX Then
                                                If TmpY2 >= 0 And TmpY2 <= TmpMaxY Then
                                                    If InputRaster.RasterVals(TmpX2, TmpY2) <> SingleNullVal Then
                                                        InputRaster.RasterVals(TmpX2, TmpY2) = TmpValue
                                                    Else
                                                        InputRaster.RasterVals(TmpX2, TmpY2) = SingleNullVal
                                                    End If
                                                End If
                                            End If


                                        Next
                                    Next
                                End If

                            Next

                    End Select

                Next


            End If 'ClipPolygons is nothing test


            'Cast the rastervals buffer to the emBitmap 
            Dim StartVal As Single, EndVal As Single
            ' The bitmap is rebuilt from RasterVals after every polygon is processed, so the
            ' display matches the edited values.
            InputRaster.emBitmap = InputRaster.Create8BitBitmapFromSingleArray(InputRaster.RasterVals, StartVal, EndVal, True)

            InputRaster.emBitmap.Palette = MyPalette

            InputRaster.IsDirty = True

        End If

    End Sub


    ''' <summary>
    ''' SrcRaster must name a loaded layer. Otherwise TmpRaster is Nothing and the resolution math
    ''' throws NullReferenceException. A missing band shows a message and returns Nothing before any
    ''' layer is added.
    ''' </summary>
    Public Function ExtractAutoZoneFromRGBBitmap(ByVal NewLayerName As String, ByVal SrcRaster As String, ByVal Ex As Extents, ByVal DesiredResolution As Double, ByVal ZoneCount As Integer, ByVal VegIndex As Structures.VegIndexSelection) As GK_RasterLayer
        'assumes that raster is a rgb or cmyk, should have already been check with the call to Set DataAccessLayer
        Dim BitmapBounds As Rectangle
        Dim SiteExtent As Rectangle

        Dim MinVal As Single
        Dim MaxVal As Single
        Dim XResConvFactor As Double
        Dim YResConvFactor As Double

        Dim HistoMin As Integer
        Dim HistoMax As Integer

        Dim VegIndexData(,) As Single

        Dim TmpRaster As GK_RasterLayer
        TmpRaster = RasterCollection.Item(SrcRaster)

        ' The ratio of source to target cell size scales the pixel counts. For example, a 0.5
        ' source and a desired 2 give 0.25, so 800 source pixels become 200, and the new
        ' XResolution is 0.5 / 0.25 = 2.
        XResConvFactor = TmpRaster.XResolution / DesiredResolution
        YResConvFactor = TmpRaster.YResolution / DesiredResolution

        Dim TotalWidth As Integer = (Ex.LowerRightX - Ex.UpperLeftX) / TmpRaster.XResolution
        Dim TotalHeight As Integer = (Ex.UpperLeftY - Ex.LowerRightY) / TmpRaster.YResolution

        Dim UL_X_PixLoc As Integer = TmpRaster.XPixLocFromWorldCoord(Ex.UpperLeftX)
        Dim UL_Y_PixLoc As Integer = TmpRaster.YPixLocFromWorldCoord(Ex.UpperLeftY)
        Dim LR_X_PixLoc As Integer = TmpRaster.XPixLocFromWorldCoord(Ex.LowerRightX)
        Dim LR_Y_PixLoc As Integer = TmpRaster.YPixLocFromWorldCoord(Ex.LowerRightY)


        BitmapBounds.X = 0
        BitmapBounds.Y = 0
        BitmapBounds.Width = TotalWidth
        BitmapBounds.Height = TotalHeight

        Dim SrcBitmap As Bitmap

        'Calculate the size of the new raster layer based on the desired resolution
        Dim NewRasterWidth As Integer = TotalWidth * XResConvFactor
        Dim NewRasterHeight As Integer = TotalHeight * YResConvFactor

        SiteExtent.X = 0
        SiteExtent.Y = 0
        SiteExtent.Width = NewRasterWidth
        SiteExtent.Height = NewRasterHeight

        ' The crop is resampled into a 24bpp RGB bitmap, which fixes the three-byte pixel layout
        ' the band offsets below rely on.
        SrcBitmap = New Bitmap(NewRasterWidth, NewRasterHeight, Drawing.Imaging.PixelFormat.Format24bppRgb)

        Dim NewRaster As GK_RasterLayer

        'Now, lets do the resampling
        Dim DestGraphics As Graphics
        DestGraphics = Graphics.FromImage(SrcBitmap)
        DestGraphics.InterpolationMode = InterpolationMode.HighQualityBicubic

        ' The source rectangle starts at the extent's upper left pixel and spans TotalWidth by
        ' TotalHeight source pixels. It is scaled with bicubic interpolation into the new raster
        ' size.
        DestGraphics.DrawImage(TmpRaster.emBitmap, SiteExtent, UL_X_PixLoc, UL_Y_PixLoc, TotalWidth, TotalHeight, System.Drawing.GraphicsUnit.Pixel)


        NewRaster = New GK_RasterLayer
        Dim i, j As Integer
        'Use the band order array of the source raster rather than a hardcoded band index
        Select Case VegIndex
            Case Structures.VegIndexSelection.NDVIRed
                If TmpRaster.BandData.Contains("NIR") = True And TmpRaster.BandData.Contains("RED") = True Then
                    ' GDI+ stores a Format24bppRgb pixel as blue, green, red, so band position 0
                    ' sits at byte offset 2. For example, BandData {"NIR","RED","GREEN"} gives NIR
                    ' offset 2 and RED offset 1. Only band positions 0 to 2 map onto a byte of the
                    ' pixel, and labels must match exactly, in upper case.
                    i = 2 - Array.IndexOf(TmpRaster.BandData, "NIR")
                    j = 2 - Array.IndexOf(TmpRaster.BandData, "RED")
                    ReDim VegIndexData(NewRasterWidth - 1, NewRasterHeight - 1)
                    NewRaster.emBitmap = NDVICreate(SrcBitmap, MinVal, MaxVal, i, j, VegIndexData, Nothing)
                Else
                    MessageBox.Show("This data source does not Contain an NIR and a Red Channel")
                    Return Nothing
                End If
            Case Structures.VegIndexSelection.NDVIGreen
                If TmpRaster.BandData.Contains("NIR") = True And TmpRaster.BandData.Contains("GREEN") = True Then
                    i = 2 - Array.IndexOf(TmpRaster.BandData, "NIR")
                    j = 2 - Array.IndexOf(TmpRaster.BandData, "GREEN")
                    ReDim VegIndexData(NewRasterWidth - 1, NewRasterHeight - 1)
                    NewRaster.emBitmap = NDVICreate(SrcBitmap, MinVal, MaxVal, i, j, VegIndexData, Nothing)
                Else
                    MessageBox.Show("This data source does not indicate a NIR and a Green Channel")
                    Return Nothing
                End If
            Case Structures.VegIndexSelection.NIROnly
                If TmpRaster.BandData.Contains("NIR") = True Then
                    i = 2 - Array.IndexOf(TmpRaster.BandData, "NIR")
                    ReDim VegIndexData(NewRasterWidth - 1, NewRasterHeight - 1)
                    NewRaster.emBitmap = SingleBandCreate(SrcBitmap, MinVal, MaxVal, i, VegIndexData, Nothing)
                Else
                    MessageBox.Show("There are no bands designated as NIR in this data source.")
                    Return Nothing

                End If

        End Select

        With NewRaster
            .LayerName = NewLayerName
            .RasterVals = VegIndexData
            .CalcImageValueArray(MinVal, MaxVal)
            .MinValue = MinVal
            .MaxValue = MaxVal
            .XResolution = TmpRaster.XResolution / XResConvFactor
            .YResolution = TmpRaster.YResolution / YResConvFactor
            ' The origin snaps to the source pixel grid at the cropped corner. For example,
            ' UpperLeftX 500000, XResolution 0.5 and UL_X_PixLoc 120 give 500060. Y is subtracted
            ' because rows run south.
            .UpperLeftX = TmpRaster.UpperLeftX + UL_X_PixLoc * TmpRaster.XResolution
            .UpperLeftY = TmpRaster.UpperLeftY - UL_Y_PixLoc * TmpRaster.YResolution
            .RasterHeight = NewRaster.emBitmap.Height
            .RasterWidth = NewRaster.emBitmap.Width
            .DecimalPrecision = 2
            .Units = "Ref"
            .BandCount = 1
            .BandOrder(0) = 1
            .BandOrder(1) = 0
            .BandOrder(2) = 0
            .CanGetValue = True

            ' Index is taken before Add, so it is one more than the count at that moment.
            .Index = RasterCollection.Count + 1
            .LowerRightX = .UpperLeftX + NewRaster.emBitmap.Width * .XResolution
            .LowerRightY = .UpperLeftY - NewRaster.emBitmap.Height * .YResolution
            .CenterX = .UpperLeftX + (.LowerRightX - .UpperLeftX) / 2
            .CenterY = .UpperLeftY - (.UpperLeftY - .LowerRightY) / 2
            .ImgUTMZone = mUTMZone
            ' Marking the result as a Surfer6Grid sends it down the ChangeNullValue branch that
            ' also writes the null marker into RasterVals, not just into the bitmap.
            .RasterSource = Structures.LayerSource.Surfer6Grid
            .PCSType = TmpRaster.PCSType
            .Visible = True
        End With

        NewRaster.LowPass5x5()
        NewRaster.LoadColorPalFromFile(CommonFunctions.mDefColorTable)
        RasterCollection.Add(NewRaster)
        NewRaster.DrawRaster(DrawParam)
        RaiseEvent LayerAdded(NewLayerName)
        NewRaster.IsDirty = False
        Return NewRaster

    End Function

End Class
