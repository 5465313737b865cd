#Region "Imports Statements"
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.AccessControl
Imports System.Windows.Forms
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports RalbeFen.MapDisplayControl
Imports System.Text.RegularExpressions
Imports OSGeo

#End Region 'Imports Statements

Partial Public Class MapDisplayControl
    Inherits UserControl


#Region "Private Variables and Pseudo Properties"
#End Region 'Private Variables and Pseudo Properties

#Region "Drawing Layer Functions"


    ''' <summary>
    '''  Public methods to create points similar to a convex hull and assign it to a result.
    ''' </summary>
    ''' <returns>Returns an Integer CODE_ERROR_IN_TOOL = -1 or SUCCESS=0 from ApplicationWide Constants.</returns>
    ''' <remarks></remarks>
    Public Function MakeConvexHull(ByVal PointLayerName As String, ByVal NewDrawingLayer As String) As Integer
        ' Builds one hull polygon from the first vertex of each Point or PointZ object, puts it in
        ' a new layer and saves that layer as a shapefile. The result is 0, or -1 when the point
        ' layer is not loaded.
        Dim PointLayer As GK_DrawingLayer = GetAccessToDrawing(PointLayerName)
        If PointLayer Is Nothing Then Return -1
        Dim PointLayerCnt As Integer = PointLayer.Count
        ' The array is sized to every object in the layer, then cut to the points found in it.
        Dim PointArr(PointLayerCnt - 1) As Structures.PointZ
        Dim PointCnt As Integer = 0
        Dim DestLayer As New GK_DrawingLayer(NewDrawingLayer)

        DestLayer.LayerSource = Structures.LayerSource.SHPFile
        For i As Integer = 0 To PointLayerCnt - 1
            If PointLayer(i).ObjType = Structures.DrawObjectType.Point Or (PointLayer(i).ObjType = Structures.DrawObjectType.PointZ) Then
                PointArr(PointCnt).X = PointLayer(i).Vertices(0).X
                PointArr(PointCnt).Y = PointLayer(i).Vertices(0).Y
                PointCnt += 1
            End If
        Next
        ReDim Preserve PointArr(PointCnt - 1)
        Dim NTI As New NetTopologyInterface
        Dim ConvexHullPoints As Structures.PointZ() = NTI.GetConvexHull(PointArr)
        Dim ConvexHullPoly As New GK_Polygon
        ConvexHullPoly.Vertices = ConvexHullPoints
        ConvexHullPoly.CalcDrawingObjectExtents()
        ConvexHullPoly.Parent = NewDrawingLayer
        ConvexHullPoly.ObjType = Structures.DrawObjectType.Polygon
        Dim PolyLenght As Double = ConvexHullPoly.Circumference
        ' Reversing flips the sign of the signed area, so the stored ring has a non-negative Area.
        If ConvexHullPoly.Area < 0 Then
            Array.Reverse(ConvexHullPoly.Vertices)
            Dim TempArea As Double = ConvexHullPoly.Area
        End If
        ConvexHullPoly.FillPolys = False
        ConvexHullPoly.LineColor = Color.Red
        ConvexHullPoly.FillColor = Color.Yellow
        ConvexHullPoly.PenWidth = 1
        DestLayer.Add(ConvexHullPoly)
        Dim DT As New DataTable(DestLayer.LayerName)
        Dim Col1 As DataColumn = New DataColumn("GKT_IDX")
        DT.Columns.Add(Col1)
        DestLayer.LayerDataTable = DT
        Dim Row As DataRow = DestLayer.LayerDataTable.NewRow()
        ' After the single Add, Count is 1, so the attribute row gets GKT_IDX 2.
        Row.Item("GKT_IDX") = DestLayer.Count + 1
        DestLayer.LayerDataTable.Rows.Add(Row)
        DrawingCollection.Add(DestLayer)
        ' The layer is saved under its own name, given as both the layer and the file name.
        SaveLayerAsSHP(DestLayer.LayerName, DestLayer.LayerName, False, False)

        Return 0
    End Function 'MakeConvexHull

    '''<summary>
    '''  Public methods to create points and polygons similar to a concave hull and assign it to a result.
    '''  Confusion may occur due to it being handed with Vertices and PointsZ but when drawing points and 
    '''  declaring Polygons Vertices is used.  Warning other functions will fault here.
    ''' </summary>
    ''' <returns>Returns an Integer, SUCCESS=0 from ApplicationWide Constants.</returns>
    ''' <remarks></remarks>
    Public Function MakeConcaveHull(ByVal PointLayerName As String, ByVal NewDrawingLayer As String, ByVal Smoothness As Integer, ByVal PointSubSet As Integer) As Integer
        ' 'Smoothness' as it suggests produces might produce a smoother generalized looking hull at a higher k value (we hope)
        ' 'PointSubSet' is to take selected points with this skip value in the Master Point Vertex Array, to reduce the number of points into the hull program.
        '****************************************************************************************************
        ' Must start by cleaning out earlier versions.
        '****************************************************************************************************
        Dim PointLayer As GK_DrawingLayer = GetAccessToDrawing(PointLayerName)
        ' The old output layer is removed before the point layer is checked, so it is gone even
        ' when the method then returns early.
        RemoveLayer(NewDrawingLayer)
        ' A missing point layer returns 0, the same value as success.
        If PointLayer Is Nothing Then Return 0 ' Dumb and lazy, sets a return value, basically if a point layer does not exsist stop the function.
        Dim PointLayerCnt As Integer = PointLayer.Count 'Reports the number of total objects in the point layer.
        Dim AllVertexPointsArray As New List(Of ConcaveHull.Vertex) ' This is the master point array list.  This is being built first to get the whole field of dots to use.  Array Lists are simpler for vb noobs.
        Dim DestLayer As New GK_DrawingLayer(NewDrawingLayer) 'Declares the drawing layer that the Hull polygons will go on.
        DestLayer.LayerSource = Structures.LayerSource.SHPFile 'sets the layer source set to Shape files so it can be saved later.
        ' PointSubSet is the loop step: a step of 3 over 10 objects takes indices 0, 3, 6 and 9.
        ' It must be at least 1, because a step of 0 never ends the loop.
        For PtIdx As Integer = 0 To PointLayerCnt - 1 Step PointSubSet  ' Filters thru all the objects except what you want by using a sub set equal to 1 will use all the points in the layer. 
            ' Points and PointsZ act the 'same'.  At least in this program, functions will cause high weird toad stools if you don't remember this. :)
            If PointLayer(PtIdx).ObjType = Structures.DrawObjectType.Point Or (PointLayer(PtIdx).ObjType = Structures.DrawObjectType.PointZ) Then 'Only selects in tool in points and pointsz
                ' Only Vertices(0) is read, which gives one coordinate per point object.
                Dim Vtx = New ConcaveHull.Vertex(PointLayer(PtIdx).Vertices(0).X, PointLayer(PtIdx).Vertices(0).Y) ''Vertex is stored in list read coordinate a Write to a list. takes in X/Y from the PointArray a(i) element
                AllVertexPointsArray.Add(Vtx) 'Adds the vertex in the drawing layer coordinate system to the ConcaveHull list works as a double buffer.
            End If
        Next PtIdx
        'This is to write an 'X,Y' file to spot check against other concave hull programs.  N, E swap used for Texas style order.
        Dim ProofXYWriter As New StreamWriter("C:\GKData\TestOutPutTall.csv")
        ' The StreamWriter above overwrites a fixed path on every call and writes Y before X on
        ' each line. If the folder does not exist, it throws before any hull is built.
        ProofXYWriter.WriteLine("North,East")
        For Each vert In AllVertexPointsArray
            Dim s As String = vert.Y & "," & vert.X
            ProofXYWriter.WriteLine(s)
        Next
        ProofXYWriter.Close()
        '***************************************************************************************************
        ' Declare where the hull algorithm calling will occur.  
        ' Class is termed a 'fast' version of the concave hull for  big point arrays see the CSharp version 
        ' at GitHub for smaller point sets.
        ' Available are the NxN points and Smoothness MUST be CUBED to produce concave results.
        '***************************************************************************************************
        Dim CHF As New ConcaveHull.ConcaveHullFactory
        ' Calling the function from the Module in the Concave Hull File.  Smoothness is needed for the function. 
        Dim ConcaveHullConcaveHullList As List(Of ConcaveHull.Vertex) = ConcaveHull.ConcaveHullFactory.CalculateConcaveHull(AllVertexPointsArray, Smoothness)
        Dim ActualSmoothness As Integer = ConcaveHull.ConcaveHullFactory.FinalK
        '***************************************************************************************************
        ' Capture Returned Points from the CHF function call.
        '***************************************************************************************************
        ' but One has to convert from Verticies to PointZ to be used later on for polygon drawing.
        Dim ConcaveHullPointList As New List(Of Structures.PointZ)
        ' The hull order is kept as returned, and Z stays at its default value.
        For Each coordinate In ConcaveHullConcaveHullList
            Dim point As New Structures.PointZ
            point.X = coordinate.X
            point.Y = coordinate.Y
            ConcaveHullPointList.Add(point) ' Adds the resulting point to the 'concavehull based' point list.
        Next

        '****************************************************************************************************
        ' To generate a 'hull polygon' from array of point vertices to be drawn or saved.
        '****************************************************************************************************
        Dim ConcaveHullPoly As New GK_Polygon
        ' These next lines of results came from a 'similar thing function and vice versa' somewhere in the code.
        ConcaveHullPoly.Vertices = ConcaveHullPointList.ToArray
        ConcaveHullPoly.CalcDrawingObjectExtents()
        ConcaveHullPoly.Parent = NewDrawingLayer
        ConcaveHullPoly.ObjType = Structures.DrawObjectType.Polygon
        Dim PolyLenght As Double = ConcaveHullPoly.Circumference
        ' Reversing the vertices flips the sign of the signed area, so the ring is stored with a
        ' non-negative Area.
        If ConcaveHullPoly.Area < 0 Then
            Array.Reverse(ConcaveHullPoly.Vertices)
            Dim TempArea As Double = ConcaveHullPoly.Area
        End If
        ConcaveHullPoly.FillPolys = False
        ConcaveHullPoly.LineColor = Color.Red
        ConcaveHullPoly.FillColor = Color.Yellow
        ConcaveHullPoly.PenWidth = 1

        '****************************************************************************************************
        ' To get final Polygon to be added to destanation drawing layer.
        '****************************************************************************************************
        DestLayer.Add(ConcaveHullPoly)
        'The following are the means of naming the data table, which seems needed when saving shape files.
        Dim DT As New DataTable(DestLayer.LayerName)
        Dim Col1 As DataColumn = New DataColumn("GKT_IDX")
        DT.Columns.Add(Col1)
        DestLayer.LayerDataTable = DT
        Dim Row As DataRow = DestLayer.LayerDataTable.NewRow()
        ' After the single Add, Count is 1, so the one attribute row gets GKT_IDX 2.
        Row.Item("GKT_IDX") = DestLayer.Count + 1
        DestLayer.LayerDataTable.Rows.Add(Row)
        DestLayer.Visible = True ' Just sets the layer to visible.
        DestLayer.IsDirty = False
        DrawingCollection.Add(DestLayer)
        '****************************************************************************************************
        ' Cause the 'hull polygon' layer to appear so it can be viewed and saved out later.
        '****************************************************************************************************
        RaiseEvent LayerAdded(DestLayer.LayerName) 'Magic sauce raise the event to draw something and be seen.
        DrawMap() ' Yep one more thing to redraw the map area to see.
        ' Return Nothing in an Integer function returns 0.
        Return Nothing
    End Function 'MakeConcaveHull


#End Region
#Region "Grid Function"

    '''<summary>Function to crop a data raster using the polygons selected
    ''' in the drawing layer. The data raster is cropped to the size of the
    ''' bounding box of the selected polygon.
    ''' <param name="InputRaster">String with the name of the Input Raster Image.</param>
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CropDataRasterToSelectedPolys(ByVal InputRaster As String)
        ' Builds a mask from the selected polygons and sets every raster cell outside it to
        ' 1.70141E+38F. The display pixel for those cells is set to index 255, and then
        ' CropNullAreas is called.
        Dim Mask As New System.Drawing.Rectangle
        Dim DispParams As New drawParameters
        Dim RstLayer As GK_RasterLayer = RasterCollection.Item(InputRaster)
        If RstLayer IsNot Nothing Then
            RstLayer.IsDirty = True
            Dim TmpImage As Bitmap = RstLayer.emBitmap
            If (SelectedDrawingObjects.Count > 0) And (RstLayer IsNot Nothing) Then
                'Create a new image with the size of this layers bounding box and fill it with black.
                Dim MaskImage As New Bitmap(RstLayer.RasterWidth, RstLayer.RasterHeight, PixelFormat.Format24bppRgb)
                Dim MaskGfx As Graphics = Graphics.FromImage(MaskImage)
                MaskGfx.FillRectangle(New SolidBrush(Color.Black), Mask)
                Dim IslandColor As Color
                Dim DoLabel As Boolean

                Dim TmpDP As New drawParameters
                TmpDP.DestGraphics = MaskGfx

                ' Extent in map units is resolution times pixel count. For example, 1000 columns
                ' at 2.5 units give 2500, so polygons drawn through TmpDP land on the matching
                ' raster pixels.
                TmpDP.CalcDrawParameters(TmpImage.Width, TmpImage.Height, RstLayer.UpperLeftX, RstLayer.UpperLeftY, RstLayer.XResolution * TmpImage.Width, RstLayer.YResolution * TmpImage.Height)

                Dim tmpDO As GK_DrawingObject
                Dim tmpDL As GK_DrawingLayer

                For Each kvp As KeyValuePair(Of Integer, SelectedDrawingObject) In SelectedDrawingObjects
                    tmpDL = DrawingCollection.Item(kvp.Value.LayerName)
                    If tmpDL IsNot Nothing Then
                        tmpDO = tmpDL.Item(kvp.Value.DrawingIndex)
                    Else
                        MessageBox.Show("Couldn't Find the Layer With a Selected Polygon.")
                        ' This leaves before any raster cell is changed. IsDirty is already True,
                        ' though, and the map is not redrawn.
                        Return
                    End If
                    Dim SelState As Boolean = tmpDO.Selected
                    Dim OldFillState As Boolean = tmpDO.FillPolys
                    Dim OldFillColor As Color = tmpDO.FillColor
                    Dim OldPenWidth As Single = tmpDO.PenWidth
                    Dim OldLineColor As Color = tmpDO.LineColor
                    If tmpDO.ObjType = Structures.DrawObjectType.PolyPolygon Then
                        Dim tmpPP As New GK_PolyPolygon
                        tmpPP = DirectCast(tmpDO, GK_PolyPolygon)
                        IslandColor = tmpPP.IslandBrushColor
                        ' Islands are painted black so the holes of a polypolygon read as outside
                        ' the mask.
                        tmpPP.IslandBrushColor = Color.Black
                    End If
                    ' A white fill and line with a 1 pixel pen make every covered pixel 255 in all
                    ' three channels, whatever the object's own style.
                    tmpDO.FillPolys = True
                    tmpDO.FillColor = Color.White
                    tmpDO.PenWidth = 1
                    tmpDO.LineColor = Color.White
                    DoLabel = tmpDO.Label.Visible
                    ' The label is hidden so its text does not add pixels to the mask.
                    tmpDO.Label.Visible = False
                    ' Selection is cleared for the draw so selection styling does not paint into
                    ' the mask. Every saved property is put back straight after Draw.
                    tmpDO.Selected = False
                    tmpDO.Draw(TmpDP)
                    tmpDO.Label.Visible = DoLabel
                    tmpDO.Selected = SelState
                    tmpDO.FillPolys = OldFillState
                    tmpDO.FillColor = OldFillColor
                    tmpDO.PenWidth = OldPenWidth
                    tmpDO.LineColor = OldLineColor
                    If DoLabel Then tmpDO.Label.Visible = True
                    If tmpDO.ObjType = Structures.DrawObjectType.PolyPolygon Then
                        Dim tmpPP As New GK_PolyPolygon
                        tmpPP = DirectCast(tmpDO, GK_PolyPolygon)
                        tmpPP.IslandBrushColor = IslandColor
                    End If
                Next

                'Now convert the Polygon shape/holes to a grid to use as a Mask.
                Dim BMData As System.Drawing.Imaging.BitmapData = MaskImage.LockBits(New Rectangle(0, 0, MaskImage.Width, MaskImage.Height), ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb) ' MaskImage.PixelFormat)
                Dim BMDataScanLinePtr As IntPtr = BMData.Scan0
                Dim BMDataArraySize As Integer = BMData.Stride * BMData.Height
                Dim arrBMData(BMDataArraySize - 1) As Byte
                'Read the Data into a Byte Array
                System.Runtime.InteropServices.Marshal.Copy(BMDataScanLinePtr, arrBMData, 0, BMDataArraySize)
                'Now Copy the Data Raster Cell values to the Grid
                'Then Copy the Image Cell Values to the BitMap object
                Dim BMGridData As BitmapData = TmpImage.LockBits(New Rectangle(0, 0, TmpImage.Width, TmpImage.Height), ImageLockMode.ReadWrite, PixelFormat.Format8bppIndexed)
                Dim BMGridDataScanLinePtr As IntPtr = BMGridData.Scan0
                Dim BMGridDataArraySize As Integer = BMGridData.Stride * BMGridData.Height
                Dim arrBMGridData(BMGridDataArraySize - 1) As Byte
                'Read the Grid Data into a Byte Array
                System.Runtime.InteropServices.Marshal.Copy(BMGridDataScanLinePtr, arrBMGridData, 0, BMGridDataArraySize)
                Dim lnCtr, clCtr As Integer
                Dim LinearPosImage, LinearPosBitmap As Integer
                CommonFunctions.ShowProgress("Cropping Image", MapPicture)
                For lnCtr = 0 To TmpImage.Height - 1
                    For clCtr = 0 To TmpImage.Width - 1
                        ' The 8bpp display image has one byte per pixel and its own padded stride.
                        ' In a 10 pixel wide image Stride is 12, so the same cell (row 2, column
                        ' 4) is at 2*12 + 4 = 28.
                        LinearPosImage = (lnCtr * BMGridData.Stride) + clCtr
                        ' Mask rows are padded to Stride bytes. For a 10 pixel wide mask a row
                        ' holds 30 data bytes and Stride is 32, so cell (row 2, column 4) sits at
                        ' 2*32 + 4*3 = 76.
                        LinearPosBitmap = (lnCtr * BMData.Stride) + (clCtr * 3)
                        ' Pixels whose mask offset falls past the mask buffer are skipped. The
                        ' loops run over the TmpImage size, while the mask is built at RasterWidth
                        ' by RasterHeight.
                        If LinearPosBitmap < arrBMData.Length Then
                            ' The mask is 24bpp BGR with three bytes per pixel, so offset +1 is
                            ' the green byte. Polygon interiors were painted white (green 255) and
                            ' islands black, so a green byte of 0 marks a cell outside every drawn
                            ' polygon or inside one of its holes.
                            If arrBMData(LinearPosBitmap + 1) = 0 Then
                                ' Cells outside the mask get 1.70141E+38F, the value the update
                                ' routine skips. Their display pixel is set to palette index 255.
                                RstLayer.RasterVals(clCtr, lnCtr) = SingleNullVal
                                arrBMGridData(LinearPosImage) = ByteNullVal
                            End If
                        End If
                    Next clCtr
                    ' This is the percentage of rows done before the current one: row 250 of 500
                    ' gives 50. It never reaches 100 inside the loop.
                    prgFrm.ProgressBar1.Value = Convert.ToInt32((CDbl(lnCtr) / CDbl(TmpImage.Height)) * 100)
                    ' DoEvents keeps the form painting during the long loop. It also lets other UI
                    ' events run while both bitmaps are locked.
                    Application.DoEvents()
                Next lnCtr
                CommonFunctions.CloseProgress()
                ' The edited bytes must be copied back before UnlockBits. Changes made only to
                ' arrBMGridData never reach the bitmap.
                System.Runtime.InteropServices.Marshal.Copy(arrBMGridData, 0, BMGridDataScanLinePtr, BMGridDataArraySize)
                TmpImage.UnlockBits(BMGridData)
                MaskImage.UnlockBits(BMData)
                ' This runs only after the mask has been applied and both bitmaps are unlocked.
                RstLayer.CropNullAreas()
            Else
                MessageBox.Show("No Polygons Selected")
            End If
            DrawMap()
        End If
    End Sub

    Public Function QueryPixelsUnderSelectedPoly(ByVal InputRaster As String) As GK_RasterLayer
        ' Returns a copy of the raster that keeps only the cells under the selected polygons
        ' (islands excluded); the other cells become 1.70141E+38F (display index 255) and the copy
        ' is cropped to what is left. Nothing when the raster is unknown or nothing is selected.
        Dim RstLayer As GK_RasterLayer = RasterCollection.Item(InputRaster)
        If RstLayer Is Nothing OrElse SelectedDrawingObjects.Count = 0 OrElse RstLayer.RasterVals Is Nothing Then Return Nothing
        Dim QueryLayer As GK_RasterLayer = CType(RstLayer.Clone, GK_RasterLayer)
        Dim W As Integer = QueryLayer.emBitmap.Width, H As Integer = QueryLayer.emBitmap.Height

        ' The selected polygons are painted white on black, as in CropDataRasterToSelectedPolys.
        Dim MaskImage As New Bitmap(W, H, PixelFormat.Format24bppRgb)
        Dim MaskGfx As Graphics = Graphics.FromImage(MaskImage)
        MaskGfx.Clear(Color.Black)
        Dim TmpDP As New drawParameters
        TmpDP.DestGraphics = MaskGfx
        TmpDP.CalcDrawParameters(W, H, RstLayer.UpperLeftX, RstLayer.UpperLeftY, RstLayer.XResolution * W, RstLayer.YResolution * H)
        For Each kvp As KeyValuePair(Of Integer, SelectedDrawingObject) In SelectedDrawingObjects
            Dim tmpDL As GK_DrawingLayer = DrawingCollection.Item(kvp.Value.LayerName)
            If tmpDL Is Nothing Then Continue For
            Dim tmpDO As GK_DrawingObject = tmpDL.Item(kvp.Value.DrawingIndex)
            Dim SelState As Boolean = tmpDO.Selected, OldFillState As Boolean = tmpDO.FillPolys
            Dim OldFillColor As Color = tmpDO.FillColor, OldLineColor As Color = tmpDO.LineColor
            Dim OldPenWidth As Single = tmpDO.PenWidth, DoLabel As Boolean = tmpDO.Label.Visible
            Dim IslandColor As Color
            If tmpDO.ObjType = Structures.DrawObjectType.PolyPolygon Then
                IslandColor = DirectCast(tmpDO, GK_PolyPolygon).IslandBrushColor
                DirectCast(tmpDO, GK_PolyPolygon).IslandBrushColor = Color.Black
            End If
            tmpDO.FillPolys = True : tmpDO.FillColor = Color.White : tmpDO.LineColor = Color.White
            tmpDO.PenWidth = 1 : tmpDO.Label.Visible = False : tmpDO.Selected = False
            tmpDO.Draw(TmpDP)
            tmpDO.Selected = SelState : tmpDO.FillPolys = OldFillState : tmpDO.FillColor = OldFillColor
            tmpDO.LineColor = OldLineColor : tmpDO.PenWidth = OldPenWidth : tmpDO.Label.Visible = DoLabel
            If tmpDO.ObjType = Structures.DrawObjectType.PolyPolygon Then DirectCast(tmpDO, GK_PolyPolygon).IslandBrushColor = IslandColor
        Next
        MaskGfx.Dispose()

        Dim MaskData As BitmapData = MaskImage.LockBits(New Rectangle(0, 0, W, H), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)
        Dim MaskBytes(MaskData.Stride * H - 1) As Byte
        Marshal.Copy(MaskData.Scan0, MaskBytes, 0, MaskBytes.Length)
        MaskImage.UnlockBits(MaskData)
        MaskImage.Dispose()

        Dim GridData As BitmapData = QueryLayer.emBitmap.LockBits(New Rectangle(0, 0, W, H), ImageLockMode.ReadWrite, PixelFormat.Format8bppIndexed)
        Dim GridBytes(GridData.Stride * H - 1) As Byte
        Marshal.Copy(GridData.Scan0, GridBytes, 0, GridBytes.Length)
        For Y As Integer = 0 To H - 1
            For X As Integer = 0 To W - 1
                If MaskBytes(Y * MaskData.Stride + X * 3 + 1) = 0 Then
                    QueryLayer.RasterVals(X, Y) = SingleNullVal
                    GridBytes(Y * GridData.Stride + X) = ByteNullVal
                End If
            Next
        Next
        Marshal.Copy(GridBytes, 0, GridData.Scan0, GridBytes.Length)
        QueryLayer.emBitmap.UnlockBits(GridData)
        QueryLayer.CropNullAreas()
        Return QueryLayer
    End Function

    '''<summary>Function to modify raster cell values under the polygons selected
    ''' in the drawing layer.
    ''' <param name="InputRaster">String with the name of the Input Raster Image.</param>
    ''' </summary>
    ''' <remarks></remarks>

    Public Sub UpdateSurfacePixelsUnderSelectedPolys(ByVal InputRaster As String)
        ' Shows the math dialog and applies the chosen operation to every cell under the selected
        ' polygons. It then rebuilds the display bitmap, the world file and the palette.
        Dim Mask As New System.Drawing.Rectangle
        Dim DispParams As New drawParameters
        Dim test As New DialogModArea With {.TopMost = True}
        Dim tmpRes As DialogResult = test.ShowDialog()
        ' Only OK continues. Any other result leaves the raster and its files untouched.
        If tmpRes = Windows.Forms.DialogResult.OK Then
            Dim RstLayer As GK_RasterLayer = RasterCollection.Item(InputRaster)
            If RstLayer IsNot Nothing Then
                RstLayer.IsDirty = True
                Dim TmpImage As Bitmap = RstLayer.emBitmap
                If (SelectedDrawingObjects.Count > 0) And (RstLayer IsNot Nothing) Then
                    'Create a new image with the size of this layers bounding box and fill it with black.
                    Dim MaskImage As New Bitmap(RstLayer.RasterWidth, RstLayer.RasterHeight, PixelFormat.Format24bppRgb)
                    Dim MaskGfx As Graphics = Graphics.FromImage(MaskImage)
                    MaskGfx.FillRectangle(New SolidBrush(Color.Black), Mask)
                    Dim IslandColor As Color
                    Dim DoLabel As Boolean

                    Dim TmpDP As New drawParameters
                    TmpDP.DestGraphics = MaskGfx

                    TmpDP.CalcDrawParameters(TmpImage.Width, TmpImage.Height, RstLayer.UpperLeftX, RstLayer.UpperLeftY, RstLayer.XResolution * TmpImage.Width, RstLayer.YResolution * TmpImage.Height)

                    Dim tmpDO As GK_DrawingObject
                    Dim tmpDL As GK_DrawingLayer

                    For Each kvp As KeyValuePair(Of Integer, SelectedDrawingObject) In SelectedDrawingObjects
                        tmpDL = DrawingCollection.Item(kvp.Value.LayerName)
                        If tmpDL IsNot Nothing Then
                            tmpDO = tmpDL.Item(kvp.Value.DrawingIndex)
                        Else
                            MessageBox.Show("Couldn't Find the Layer With a Selected Polygon.")
                            Return
                        End If
                        Dim SelState As Boolean = tmpDO.Selected
                        Dim OldFillState As Boolean = tmpDO.FillPolys
                        Dim OldFillColor As Color = tmpDO.FillColor
                        Dim OldPenWidth As Single = tmpDO.PenWidth
                        Dim OldLineColor As Color = tmpDO.LineColor
                        If tmpDO.ObjType = Structures.DrawObjectType.PolyPolygon Then
                            Dim tmpPP As New GK_PolyPolygon
                            tmpPP = DirectCast(tmpDO, GK_PolyPolygon)
                            IslandColor = tmpPP.IslandBrushColor
                            tmpPP.IslandBrushColor = Color.Black
                        End If
                        tmpDO.FillPolys = True
                        tmpDO.FillColor = Color.White
                        tmpDO.PenWidth = 1
                        tmpDO.LineColor = Color.White
                        DoLabel = tmpDO.Label.Visible
                        tmpDO.Label.Visible = False
                        tmpDO.Selected = False
                        tmpDO.Draw(TmpDP)
                        tmpDO.Label.Visible = DoLabel
                        tmpDO.Selected = SelState
                        tmpDO.FillPolys = OldFillState
                        tmpDO.FillColor = OldFillColor
                        tmpDO.PenWidth = OldPenWidth
                        tmpDO.LineColor = OldLineColor
                        If DoLabel Then tmpDO.Label.Visible = True
                        If tmpDO.ObjType = Structures.DrawObjectType.PolyPolygon Then
                            Dim tmpPP As New GK_PolyPolygon
                            tmpPP = DirectCast(tmpDO, GK_PolyPolygon)
                            tmpPP.IslandBrushColor = IslandColor
                        End If
                    Next

                    'Now convert the Polygon shape/holes to a grid to use as a Mask.
                    Dim BMData As System.Drawing.Imaging.BitmapData = MaskImage.LockBits(New Rectangle(0, 0, MaskImage.Width, MaskImage.Height), ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb) ' MaskImage.PixelFormat)
                    Dim BMDataScanLinePtr As IntPtr = BMData.Scan0
                    Dim BMDataArraySize As Integer = BMData.Stride * BMData.Height
                    Dim arrBMData(BMDataArraySize - 1) As Byte
                    'Read the Data into a Byte Array
                    System.Runtime.InteropServices.Marshal.Copy(BMDataScanLinePtr, arrBMData, 0, BMDataArraySize)
                    'Now Update the Data Raster Cell values under the Mask
                    Dim lnCtr, clCtr As Integer
                    Dim LinearPosImage, LinearPosBitmap As Integer
                    Dim tmpCellValue As Byte
                    CommonFunctions.ShowProgress("Updating Values", MapPicture)
                    For lnCtr = 0 To TmpImage.Height - 1
                        For clCtr = 0 To TmpImage.Width - 1
                            LinearPosBitmap = (lnCtr * BMData.Stride) + (clCtr * 3)
                            If LinearPosBitmap < arrBMData.Count Then
                                ' Here the blue byte at offset 0 is tested. White fill gives 255
                                ' and black gives 0, so any value above 0 lies inside a selected
                                ' polygon.
                                tmpCellValue = arrBMData(LinearPosBitmap)
                            End If
                            If tmpCellValue > 0 Then
                                Dim MathOpFromForm As Single
                                Dim tmpVal As Single = RstLayer.RasterVals(clCtr, lnCtr)
                                ' Cells that already hold 1.70141E+38F, such as those set by a
                                ' crop, keep that value and take no arithmetic.
                                If tmpVal <> SingleNullVal Then
                                    Select Case CurrentMathOp
                                        Case Structures.MathOperator.Add
                                            MathOpFromForm = CSng(tmpVal + CurrentMathOpValue)
                                        Case Structures.MathOperator.Divide
                                            MathOpFromForm = CSng(tmpVal / CurrentMathOpValue)
                                        Case Structures.MathOperator.Multiply
                                            MathOpFromForm = CSng(tmpVal * CurrentMathOpValue)
                                        Case Structures.MathOperator.Replace
                                            MathOpFromForm = CSng(CurrentMathOpValue)
                                        Case Structures.MathOperator.Subtract
                                            MathOpFromForm = CSng(tmpVal - CurrentMathOpValue)
                                    End Select
                                Else
                                    MathOpFromForm = SingleNullVal
                                End If

                                RstLayer.RasterVals(clCtr, lnCtr) = MathOpFromForm
                            End If
                        Next

                        prgFrm.ProgressBar1.Value = Convert.ToInt32((CDbl(lnCtr) / CDbl(TmpImage.Height)) * 100)
                        Application.DoEvents()
                    Next
                    CommonFunctions.CloseProgress()
                    MaskImage.UnlockBits(BMData)

                    ' The 8-bit image and the value array are derived from RasterVals scaled
                    ' between MinValue and MaxValue. Both must be rebuilt after the cells change
                    ' or the display shows the old values.
                    RstLayer.emBitmap = CommonFunctions.Create8BitBitmapFromSingleArray(RstLayer.RasterVals, RstLayer.MinValue, RstLayer.MaxValue, True)
                    RstLayer.CalcImageValueArray(RstLayer.MinValue, RstLayer.MaxValue)

                    Dim BaseFileName As String = RstLayer.LayerName
                    With RstLayer
                        Dim wf As New WorldFileSubs
                        Dim TestWrdFileName As String = wf.GetWorldFileName(BaseFileName)
                        Dim tmpFil As New FileInfo(TestWrdFileName)
                        If tmpFil.Exists Then tmpFil.Delete()
                        ' The world file carries MinValue and MaxValue as well as the
                        ' georeference, so it is deleted and written again to match the edited
                        ' raster.
                        wf.CreateWorldFile(TestWrdFileName, .UpperLeftY, .UpperLeftX, .XResolution, .YResolution, RstLayer.MinValue, RstLayer.MaxValue, .Units, .DecimalPrecision)
                    End With
                    ' The colour table is looked up beside the layer, under the layer name with a
                    ' COL_TAB extension.
                    Dim TmpCOLFileInfo As New FileInfo(System.IO.Path.ChangeExtension(BaseFileName, ".COL_TAB"))
                    Dim TmpImg8 As Bitmap = RstLayer.emBitmap
                    Dim TmpPalette As ColorPalette
                    Dim arrRValues(255) As Double
                    Dim TmpColFileStream As FileStream
                    If TmpCOLFileInfo.Exists Then
                        If TmpCOLFileInfo.Attributes = FileAttributes.ReadOnly Then
                            TmpColFileStream = New FileStream(System.IO.Path.ChangeExtension(BaseFileName, ".COL_TAB"), FileMode.Open, FileSystemRights.Read, FileShare.Read, 8, FileOptions.None)
                        Else
                            TmpColFileStream = New FileStream(System.IO.Path.ChangeExtension(BaseFileName, ".COL_TAB"), FileMode.OpenOrCreate)
                        End If
                        Dim tmpCOLBinaryReader As New BinaryReader(TmpColFileStream)
                        ' The colour table is read only for an 8bpp indexed bitmap. Otherwise the
                        ' file is opened and closed unread, and the palette is left as it was.
                        If TmpImg8.PixelFormat = Imaging.PixelFormat.Format8bppIndexed Then
                            ' The COL_TAB layout is a 32-bit colour count followed by four bytes
                            ' per colour, in red, green, blue, reserved order. A count above 256
                            ' runs past arrRValues and the palette entries.
                            Dim tmpColCount As Integer = tmpCOLBinaryReader.ReadInt32
                            TmpPalette = TmpImg8.Palette
                            Dim tmpRGBQuad As Structures.RGBQuad
                            For ctr As Integer = 0 To tmpColCount - 1
                                tmpRGBQuad.Red = tmpCOLBinaryReader.ReadByte
                                tmpRGBQuad.Green = tmpCOLBinaryReader.ReadByte
                                tmpRGBQuad.Blue = tmpCOLBinaryReader.ReadByte
                                tmpRGBQuad.Reserved = tmpCOLBinaryReader.ReadByte
                                arrRValues(ctr) = ctr
                                TmpPalette.Entries(ctr) = Color.FromArgb(CInt(tmpRGBQuad.Red), CInt(tmpRGBQuad.Green), CInt(tmpRGBQuad.Blue))
                            Next
                            ' Index 255 is always white, and it is the index the crop routines
                            ' write for cells outside the mask.
                            TmpPalette.Entries(255) = Color.FromArgb(255, 255, 255)
                            ' Bitmap.Palette returns a copy, so the edited palette only takes
                            ' effect once it is assigned back.
                            RstLayer.emBitmap.Palette = TmpPalette
                        End If
                        tmpCOLBinaryReader.Close()
                        TmpColFileStream.Close()
                    Else
                        ' No Col_Tab File so Use Grayscale Palette
                        RstLayer.LoadColorPalFromFile(mDefColorTable)
                        TmpPalette = RstLayer.emBitmap.Palette
                        ' The grayscale ramp overwrites whatever palette was just loaded: entry n
                        ' becomes (n, n, n), except 255, which is set white below.
                        For ctr As Integer = 0 To 255
                            TmpPalette.Entries(ctr) = Color.FromArgb(ctr, ctr, ctr)
                            arrRValues(ctr) = ctr
                        Next
                        TmpPalette.Entries(255) = Color.FromArgb(255, 255, 255)
                        RstLayer.emBitmap.Palette = TmpPalette
                    End If
                    DrawMap()
                Else
                    MessageBox.Show("No Polygons Selected for Areas to modify.")
                End If
            End If
        End If
    End Sub

    '''<summary>Function to crop a data raster using the drawing objects passed
    ''' through the parameter DrawingObjects
    ''' in the drawing layer. The data raster is cropped to the size of the
    ''' bounding box of the selected polygon.
    ''' <param name="InputRaster">String with the name of the Input Raster Image.</param>
    ''' <param name="SelDrawItems">Array of Drawing Boundary Objects ((GK_DrawingBoundary)
    ''' to be used as the masks to crop the image.</param>
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CropDataRasterToDrawingObjects(ByVal InputRaster As String, ByVal SelDrawItems() As GK_DrawingObject)
        ' Uses the same masking as CropDataRasterToSelectedPolys, but with the objects passed in,
        ' and CropNullAreas is not called.
        Dim Mask As New System.Drawing.Rectangle
        Dim DispParams As New drawParameters
        Dim RstLayer As GK_RasterLayer = RasterCollection.Item(InputRaster)
        If RstLayer IsNot Nothing And SelDrawItems IsNot Nothing Then
            Dim TmpImage As Bitmap = RstLayer.emBitmap
            RstLayer.IsDirty = True

            'Create a new image with the size of this layers bounding box and fill it with black.
            Dim MaskImage As New Bitmap(RstLayer.RasterWidth, RstLayer.RasterHeight, PixelFormat.Format24bppRgb)
            Dim OldImageGfx As Graphics = Graphics.FromImage(MaskImage)
            OldImageGfx.FillRectangle(New SolidBrush(Color.Black), Mask)
            Dim IslandColor As Color
            Dim DoLabel As Boolean

            Dim TmpDP As New drawParameters
            TmpDP.DestGraphics = OldImageGfx

            TmpDP.CalcDrawParameters(TmpImage.Width, TmpImage.Height, RstLayer.UpperLeftX, RstLayer.UpperLeftY, RstLayer.XResolution * TmpImage.Width, RstLayer.YResolution * TmpImage.Height)

            Dim tmpDO As GK_DrawingObject

            For Each tmpDO In SelDrawItems
                Dim SelState As Boolean = tmpDO.Selected
                Dim OldFillState As Boolean = tmpDO.FillPolys
                Dim OldFillColor As Color = tmpDO.FillColor
                Dim OldPenWidth As Single = tmpDO.PenWidth
                Dim OldLineColor As Color = tmpDO.LineColor
                If tmpDO.ObjType = Structures.DrawObjectType.PolyPolygon Then
                    Dim tmpPP As New GK_PolyPolygon
                    tmpPP = DirectCast(tmpDO, GK_PolyPolygon)
                    IslandColor = tmpPP.IslandBrushColor
                    tmpPP.IslandBrushColor = Color.Black
                End If
                tmpDO.FillPolys = True
                tmpDO.FillColor = Color.White
                tmpDO.PenWidth = 1
                tmpDO.LineColor = Color.White
                DoLabel = tmpDO.Label.Visible
                tmpDO.Label.Visible = False
                tmpDO.Selected = False
                tmpDO.Draw(TmpDP)
                tmpDO.Label.Visible = DoLabel
                tmpDO.FillPolys = OldFillState
                tmpDO.FillColor = OldFillColor
                tmpDO.PenWidth = OldPenWidth
                tmpDO.LineColor = OldLineColor
                tmpDO.Selected = SelState
                If DoLabel Then tmpDO.Label.Visible = True
                If tmpDO.ObjType = Structures.DrawObjectType.PolyPolygon Then
                    Dim tmpPP As New GK_PolyPolygon
                    tmpPP = DirectCast(tmpDO, GK_PolyPolygon)
                    tmpPP.IslandBrushColor = IslandColor
                End If
            Next
            'Now convert the Polygon to a grid to use as a Mask.
            Dim BMData As System.Drawing.Imaging.BitmapData = MaskImage.LockBits(New Rectangle(0, 0, MaskImage.Width, MaskImage.Height), ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb) ' OldImage.PixelFormat)
            Dim BMDataScanLinePtr As IntPtr = BMData.Scan0
            Dim BMDataArraySize As Integer = BMData.Stride * BMData.Height
            Dim arrBMData(BMDataArraySize - 1) As Byte
            'Read the Data into a Byte Array
            System.Runtime.InteropServices.Marshal.Copy(BMDataScanLinePtr, arrBMData, 0, BMDataArraySize)
            'Now Copy the Data Raster Cell values to the Grid
            'Then Copy the Image Cell Values to the BitMap object
            Dim BMGridData As BitmapData = TmpImage.LockBits(New Rectangle(0, 0, TmpImage.Width, TmpImage.Height), ImageLockMode.ReadWrite, PixelFormat.Format8bppIndexed)
            Dim BMGridDataScanLinePtr As IntPtr = BMGridData.Scan0
            Dim BMGridDataArraySize As Integer = BMGridData.Stride * BMGridData.Height
            Dim arrBMGridData(BMGridDataArraySize - 1) As Byte
            'Read the Grid Data into a Byte Array
            System.Runtime.InteropServices.Marshal.Copy(BMGridDataScanLinePtr, arrBMGridData, 0, BMGridDataArraySize)
            Dim lnCtr, clCtr As Integer
            Dim LinearPosImage, LinearPosBitmap As Integer
            CommonFunctions.ShowProgress("Cropping Image", MapPicture)
            For lnCtr = 0 To TmpImage.Height - 1
                For clCtr = 0 To TmpImage.Width - 1
                    LinearPosImage = (lnCtr * BMGridData.Stride) + clCtr
                    LinearPosBitmap = (lnCtr * BMData.Stride) + (clCtr * 3)
                    If arrBMData(LinearPosBitmap + 1) = 0 Then
                        RstLayer.RasterVals(clCtr, lnCtr) = SingleNullVal
                        arrBMGridData(LinearPosImage) = ByteNullVal
                    End If
                Next clCtr
                prgFrm.ProgressBar1.Value = Convert.ToInt32((CDbl(lnCtr) / CDbl(TmpImage.Height)) * 100)
                Application.DoEvents()
            Next lnCtr
            CommonFunctions.CloseProgress()
            System.Runtime.InteropServices.Marshal.Copy(arrBMGridData, 0, BMGridDataScanLinePtr, BMGridDataArraySize)
            TmpImage.UnlockBits(BMGridData)
            MaskImage.UnlockBits(BMData)
        Else
            MessageBox.Show("No Polygons Selected")
        End If
        DrawMap()
    End Sub

    '''<summary>Function to crop a data raster using the drawing objects (polygons) passed
    ''' by index from the drawing layer.
    ''' <param name="InputRaster">String with the name of the Input Raster Image.</param>
    ''' <param name="SelecetedDrawingLayer">String with the name of drawing layer containing the DrawingObjects
    ''' </param>
    ''' <param name="SelDrawItems">Array of Integer Index Numbers to the Drawing Boundary Objects
    ''' to be used as the masks to crop the image.</param>
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CropDataRasterToPolys(ByVal InputRaster As String, ByVal SelecetedDrawingLayer As String, ByVal SelDrawItems() As Integer)
        ' Uses the same masking, with the objects chosen by index from one named drawing layer.
        Dim Mask As New System.Drawing.Rectangle
        Dim DispParams As New drawParameters
        Dim RstLayer As GK_RasterLayer = RasterCollection.Item(InputRaster)
        If RstLayer IsNot Nothing And SelDrawItems IsNot Nothing Then
            Dim TmpImage As Bitmap = RstLayer.emBitmap
            RstLayer.IsDirty = True
            'Create a new image with the size of this layers bounding box and fill it with black.
            Dim MaskImage As New Bitmap(RstLayer.RasterWidth, RstLayer.RasterHeight, PixelFormat.Format24bppRgb)
            Dim OldImageGfx As Graphics = Graphics.FromImage(MaskImage)
            OldImageGfx.FillRectangle(New SolidBrush(Color.Black), Mask)
            Dim IslandColor As Color
            Dim DoLabel As Boolean

            Dim TmpDP As New drawParameters
            TmpDP.DestGraphics = OldImageGfx

            TmpDP.CalcDrawParameters(TmpImage.Width, TmpImage.Height, RstLayer.UpperLeftX, RstLayer.UpperLeftY, RstLayer.XResolution * TmpImage.Width, RstLayer.YResolution * TmpImage.Height)

            Dim DL As GK_DrawingLayer = DrawingCollection.Item(SelecetedDrawingLayer)
            Dim DObj As GK_DrawingObject
            ' Each entry is an index into DL, not into the selection collection.
            For Each ObjIdx As Integer In SelDrawItems
                DObj = DL.Item(ObjIdx)
                Dim SelState As Boolean = DObj.Selected
                Dim OldFillState As Boolean = DObj.FillPolys
                Dim OldFillColor As Color = DObj.FillColor
                Dim OldPenWidth As Single = DObj.PenWidth
                Dim OldLineColor As Color = DObj.LineColor
                If DObj.ObjType = Structures.DrawObjectType.PolyPolygon Then
                    Dim tmpPP As New GK_PolyPolygon
                    tmpPP = DirectCast(DObj, GK_PolyPolygon)
                    IslandColor = tmpPP.IslandBrushColor
                    tmpPP.IslandBrushColor = Color.Black
                End If
                DObj.FillPolys = True
                DObj.FillColor = Color.White
                DObj.PenWidth = 1
                DObj.LineColor = Color.White
                DoLabel = DObj.Label.Visible
                DObj.Label.Visible = False
                DObj.Selected = False
                DObj.Draw(TmpDP)
                DObj.Label.Visible = DoLabel
                DObj.FillPolys = OldFillState
                DObj.FillColor = OldFillColor
                DObj.PenWidth = OldPenWidth
                DObj.LineColor = OldLineColor
                DObj.Selected = SelState
                If DoLabel Then DObj.Label.Visible = True
                If DObj.ObjType = Structures.DrawObjectType.PolyPolygon Then
                    Dim tmpPP As New GK_PolyPolygon
                    tmpPP = DirectCast(DObj, GK_PolyPolygon)
                    tmpPP.IslandBrushColor = IslandColor
                End If
            Next
            'Now convert the Polygon to a grid to use as a Mask.
            Dim BMData As System.Drawing.Imaging.BitmapData = MaskImage.LockBits(New Rectangle(0, 0, MaskImage.Width, MaskImage.Height), ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb) ' OldImage.PixelFormat)
            Dim BMDataScanLinePtr As IntPtr = BMData.Scan0
            Dim BMDataArraySize As Integer = BMData.Stride * BMData.Height
            Dim arrBMData(BMDataArraySize - 1) As Byte
            'Read the Data into a Byte Array
            System.Runtime.InteropServices.Marshal.Copy(BMDataScanLinePtr, arrBMData, 0, BMDataArraySize)
            'Now Copy the Data Raster Cell values to the Grid
            'Then Copy the Image Cell Values to the BitMap object
            Dim BMGridData As BitmapData = TmpImage.LockBits(New Rectangle(0, 0, TmpImage.Width, TmpImage.Height), ImageLockMode.ReadWrite, PixelFormat.Format8bppIndexed)
            Dim BMGridDataScanLinePtr As IntPtr = BMGridData.Scan0
            Dim BMGridDataArraySize As Integer = BMGridData.Stride * BMGridData.Height
            Dim arrBMGridData(BMGridDataArraySize - 1) As Byte
            'Read the Grid Data into a Byte Array
            System.Runtime.InteropServices.Marshal.Copy(BMGridDataScanLinePtr, arrBMGridData, 0, BMGridDataArraySize)
            Dim lnCtr, clCtr As Integer
            Dim LinearPosImage, LinearPosBitmap As Integer
            CommonFunctions.ShowProgress("Cropping Image", MapPicture)
            For lnCtr = 0 To TmpImage.Height - 1
                For clCtr = 0 To TmpImage.Width - 1
                    LinearPosImage = (lnCtr * BMGridData.Stride) + clCtr
                    LinearPosBitmap = (lnCtr * BMData.Stride) + (clCtr * 3)
                    If arrBMData(LinearPosBitmap + 1) = 0 Then
                        RstLayer.RasterVals(clCtr, lnCtr) = SingleNullVal
                        arrBMGridData(LinearPosImage) = ByteNullVal
                    End If
                Next clCtr
                prgFrm.ProgressBar1.Value = Convert.ToInt32((CDbl(lnCtr) / CDbl(TmpImage.Height)) * 100)
                Application.DoEvents()
            Next lnCtr
            CommonFunctions.CloseProgress()
            System.Runtime.InteropServices.Marshal.Copy(arrBMGridData, 0, BMGridDataScanLinePtr, BMGridDataArraySize)
            TmpImage.UnlockBits(BMGridData)
            MaskImage.UnlockBits(BMData)
        Else
            MessageBox.Show("No Polygons Selected")
        End If
        DrawMap()
    End Sub

#End Region
End Class 'MapDisplayControl
