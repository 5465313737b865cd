' Turns drawing polygons and elevation grids into derived raster layers on this map control.
' Cropping paints the chosen polygons white onto a scratch image. It then nulls each cell of the
' input raster whose scratch pixel has a green value of 0, in both the value grid and the 8-bit
' display bitmap. The two creation routines pass an elevation layer from RasterCollection to a
' modeling object and wrap each returned value array in a new GK_RasterLayer that copies the
' source's size, corners and resolution. They then set stacking and colour tables, save each layer
' as a Surfer grid and redraw. Layers are found and saved by LayerName, so those names act both as
' collection keys and as output file names.
Imports System.IO
Imports System.Drawing.Imaging

Partial Public Class MapDisplayControl
    Inherits System.Windows.Forms.UserControl

#Region "Cropping Routines"
    '*******************************************************************************************************************
    '******************************************  CROPPING LAYERS ROUTINES     ******************************************
    '******************************************    AUGUST 29, 2006            ******************************************
    '*******************************************************************************************************************

    Public Sub CropDataRasterToPolys(ByVal InputRaster As GK_RasterLayer, ByVal SelecetedDrawingLayer As String, ByVal SelDrawItems() As Integer)
        ' Crops by masking. Each selected drawing object is drawn as solid white onto a 24-bit
        ' scratch image the size of the raster, and the pixel pass below then nulls every raster
        ' cell whose scratch pixel still has a green value of 0. Both InputRaster and SelDrawItems
        ' must be non-null; otherwise the method only shows the message at its end.
        Dim BndRectangle As Rectangle = New Rectangle
        Dim SpecOpDrawParams As drawParameters = New drawParameters

        ' Points at the raster's own display bitmap, which is edited in place through LockBits
        ' further down.
        Dim sBitmap As Bitmap = Nothing

        If InputRaster IsNot Nothing And SelDrawItems IsNot Nothing Then
            sBitmap = InputRaster.emBitmap
            ' The layer is flagged as changed before any cell is touched.
            InputRaster.IsDirty = True
            ' The scratch image takes its size from RasterWidth and RasterHeight, while the pixel
            ' pass walks sBitmap's width and height, so the two must agree or the offsets into the
            ' scratch buffer go out of step with the raster.
            Dim tmpImage As Bitmap = New Bitmap(InputRaster.RasterWidth, InputRaster.RasterHeight, Imaging.PixelFormat.Format24bppRgb)
            Dim tmpGrfx As Graphics = Graphics.FromImage(tmpImage)
            Using MaskBrush As SolidBrush = New SolidBrush(Color.Black)
                tmpGrfx.FillRectangle(MaskBrush, BndRectangle)
            End Using

            Dim DrawParams As drawParameters = New drawParameters
            DrawParams.DestGraphics = tmpGrfx
            ' Maps the raster's world extent onto the scratch pixel grid so polygons land on the
            ' same cells as the raster. The extent is resolution times pixel count: for example,
            ' 500 pixels at 2 units each span 1000 units to the right of UpperLeftX.
            DrawParams.CalcDrawParameters(sBitmap.Width, sBitmap.Height, InputRaster.UpperLeftX, InputRaster.UpperLeftY, InputRaster.XResolution * sBitmap.Width, InputRaster.YResolution * sBitmap.Height)

            ' The drawing layer is looked up by name, and each entry of SelDrawItems is used as a
            ' key into that layer's items.
            Dim DrawLayer As GK_DrawingLayer = DrawingCollection.Item(SelecetedDrawingLayer)
            Dim DrawObj As GK_DrawingObject
            Dim bFilled As Boolean, FilledColor As Color, PenWidth As Single, ShapeColor As Color
            Dim bSelec As Boolean, bLabelVis As Boolean
            ' Every object's styling is saved, overridden for a plain mask draw, then put back, so
            ' the user sees no change in how the objects look afterwards.
            For Each i In SelDrawItems
                DrawObj = DrawLayer.Item(i)
                bSelec = DrawObj.Selected

                bFilled = DrawObj.FillPolys
                FilledColor = DrawObj.FillColor
                PenWidth = DrawObj.PenWidth
                ShapeColor = DrawObj.LineColor

                'Need this to neutralize background holes from PolyPolygons in case inside features overlap poly boundaries
                Dim PolyPolyIslandBrushColor As Color
                ' The saved island colour is restored after the draw, in the matching block
                ' further down.
                If DrawObj.ObjType = Structures.DrawObjectType.PolyPolygon Then
                    Dim tmpGKPolyPoly As GK_PolyPolygon = New GK_PolyPolygon
                    tmpGKPolyPoly = DrawObj
                    PolyPolyIslandBrushColor = tmpGKPolyPoly.IslandBrushColor
                    tmpGKPolyPoly.IslandBrushColor = Color.Black
                End If

                ' Both fill and a 1-pixel outline are white, green 255, so covered pixels and the
                ' boundary itself fail the green-equals-0 test and keep their values.
                DrawObj.FillPolys = True
                DrawObj.FillColor = Color.White
                DrawObj.PenWidth = 1
                DrawObj.LineColor = Color.White


                bLabelVis = DrawObj.Label.Visible
                ' Labels and selection marks are switched off so their text or handles do not
                ' paint extra white into the mask and keep cells that lie outside the polygon.
                DrawObj.Label.Visible = False
                DrawObj.Selected = False
                ' DrawParams targets tmpGrfx, so this draw goes into the scratch image rather than
                ' the visible map.
                DrawObj.Draw(DrawParams)
                ' Restores the label, fill, outline and selection state captured before the draw,
                ' in the same order they were read.
                DrawObj.Label.Visible = bLabelVis
                DrawObj.FillPolys = bFilled
                DrawObj.FillColor = FilledColor
                DrawObj.PenWidth = PenWidth
                DrawObj.LineColor = ShapeColor
                DrawObj.Selected = bSelec

                If bLabelVis Then DrawObj.Label.Visible = True

                ' Puts back the island brush colour saved before the draw so the polygon's normal
                ' rendering is unchanged.
                If DrawObj.ObjType = Structures.DrawObjectType.PolyPolygon Then
                    Dim tmpGKPolyPoly As GK_PolyPolygon = New GK_PolyPolygon
                    tmpGKPolyPoly = DrawObj
                    tmpGKPolyPoly.IslandBrushColor = PolyPolyIslandBrushColor
                End If
            Next i


            'Take graphics object and loop through picture to make black locations null cells
            Dim BmLocks As BitmapData = tmpImage.LockBits(New Rectangle(0, 0, tmpImage.Width, tmpImage.Height), ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
            ' The whole locked 24-bit buffer, row padding included, is copied to a managed array
            ' of Stride times Height bytes. For example, 501 pixels times 3 bytes is 1503, and the
            ' row is padded to a Stride of 1504.
            Dim prt As IntPtr = BmLocks.Scan0
            Dim bTotalp As Integer = BmLocks.Stride * BmLocks.Height
            Dim bytesp(bTotalp - 1) As Byte
            Runtime.InteropServices.Marshal.Copy(prt, bytesp, 0, bTotalp)
            ' The display bitmap is locked as 8-bit indexed, so each cell is one byte at y times
            ' Stride plus x.
            Dim BmLockr As BitmapData = sBitmap.LockBits(New Rectangle(0, 0, sBitmap.Width, sBitmap.Height), ImageLockMode.ReadWrite, PixelFormat.Format8bppIndexed)
            Dim prt2 As IntPtr = BmLockr.Scan0
            Dim bTotal As Integer = BmLockr.Stride * BmLockr.Height
            Dim bytesr(bTotal - 1) As Byte
            Runtime.InteropServices.Marshal.Copy(prt2, bytesr, 0, bTotal)
            Dim rstpos, pstpos As Integer
            ShowProgress("Cropping Image", MapPicture)
            ' Loop bounds come from sBitmap, and each row starts at its own Stride, so padding
            ' bytes at row ends are never read or written.
            For y = 0 To sBitmap.Height - 1
                For x = 0 To sBitmap.Width - 1
                    ' For x = 10 and y = 2, rstpos is 2 times the 8-bit stride plus 10, and pstpos
                    ' is 2 times the 24-bit stride plus 30. In a 24bpp buffer, bytes run blue,
                    ' green, red, so pstpos + 1 is the green byte.
                    rstpos = (y * BmLockr.Stride) + x
                    pstpos = y * BmLocks.Stride + (x * 3)
                    ' Green alone tells painted from unpainted, because mask pixels are painted
                    ' white and white has green 255.
                    If bytesp(pstpos + 1) = 0 Then  'Just checking the green color value here
                        ' The value grid and the display byte are nulled together, so value
                        ' readouts and the drawn image agree about which cells are gone.
                        InputRaster.RasterVals(x, y) = SingleNullVal
                        bytesr(rstpos) = ByteNullVal
                    End If
                Next x
                ' Progress is the finished fraction of rows. With Height 400 and y 199, 199 / 400
                ' * 100 = 49.75, which Convert.ToInt32 rounds to 50.
                prgFrm.ProgressBar1.Value = Convert.ToInt32(y / sBitmap.Height * 100)
                ' DoEvents lets the progress form repaint during a loop that can run over millions
                ' of cells.
                Application.DoEvents()
            Next y
            CloseProgress()
            ' The edited bytes must be copied back before UnlockBits, while Scan0 is still valid.
            ' Without this copy the nulls would reach RasterVals but not the displayed image.
            Runtime.InteropServices.Marshal.Copy(bytesr, 0, prt2, bTotal)
            sBitmap.UnlockBits(BmLockr)
            ' The scratch image is only read, so it is unlocked and disposed without copying
            ' anything back.
            tmpImage.UnlockBits(BmLocks)
            tmpGrfx.Dispose()
            tmpImage.Dispose()

            ' Runs only after the bitmap is unlocked and both RasterVals and the bitmap bytes
            ' carry the null markers.
            InputRaster.CropNullAreas()

            ' Returning here skips the message below, which is reached only when an argument was
            ' Nothing.
            Exit Sub
        End If
        MessageBox.Show("No Polygons Selected")
    End Sub


#End Region

#Region "Depressions and Watershed Layers Creation"

    ''' <summary>
    ''' Builds four layers sized to the named elevation raster: depressions, depression-less
    ''' elevation, hills and topo features. wsFillDepressions fills them, and each is then saved
    ''' under the name passed in. If the name is not found, or the raster cannot return values,
    ''' nothing happens and no message is shown.
    ''' </summary>
    Public Sub CreateDepressionLayers(ByVal InputRaster As String, ByVal InRasterUnitsConvtoFeet As Single, ByVal DepLessElevName As String, ByVal DepressionsName As String, ByVal HillsName As String, ByVal TopoFeaturesName As String)
        Dim FilDepMod As wsFillDepressions = New wsFillDepressions

        Dim ElevRaster As GK_RasterLayer = RasterCollection.Item(InputRaster)
        If ElevRaster IsNot Nothing Then
            If ElevRaster.CanGetValue = True Then
                '-----------------------------
                'Depressions layer
                Dim DepRaster As GK_RasterLayer = New GK_RasterLayer
                DepRaster.Units = ""
                DepRaster.CanGetValue = True
                ' This bitmap is only a placeholder of the right size; it is replaced once the
                ' value array has been filled.
                DepRaster.emBitmap = New Bitmap(ElevRaster.emBitmap.Width, ElevRaster.emBitmap.Height)
                DepRaster.RasterHeight = ElevRaster.emBitmap.Height
                DepRaster.RasterWidth = ElevRaster.emBitmap.Width
                DepRaster.UpperLeftX = ElevRaster.UpperLeftX
                DepRaster.UpperLeftY = ElevRaster.UpperLeftY
                DepRaster.LowerRightX = ElevRaster.LowerRightX
                DepRaster.LowerRightY = ElevRaster.LowerRightY
                DepRaster.XResolution = ElevRaster.XResolution
                DepRaster.YResolution = ElevRaster.YResolution
                With DepRaster
                    ' Using GetUpperBound of the elevation grid gives the new array exactly the
                    ' same shape as the source, which the fill routines rely on when writing cell
                    ' by cell.
                    .RasterVals = New Single(ElevRaster.RasterVals.GetUpperBound(0), ElevRaster.RasterVals.GetUpperBound(1)) {}
                    .RasterSource = Structures.LayerSource.Surfer6Grid
                    .DecimalPrecision = 2
                    ' Index is read from Count before the Add below, so each new layer takes the
                    ' next number. For example, with 3 layers present, the four new layers get 4,
                    ' 5, 6 and 7.
                    .Index = RasterCollection.Count + 1
                    .LayerName = DepressionsName
                    .BandCount = 3
                    .BandOrder(0) = 1
                    .BandOrder(1) = 0
                    .BandOrder(2) = 0
                    .Visible = True
                    .IsDirty = True
                End With
                Me.RasterCollection.Add(DepRaster)
                '-----------------------------
                'Depressions Less Layer
                Dim DepLessRaster As GK_RasterLayer = New GK_RasterLayer
                ' Set up exactly like the depressions layer, so that all four outputs share one
                ' grid and georeference. Only LayerName differs, and the same holds for the hills
                ' and topo features layers that follow.
                DepLessRaster.Units = ""
                DepLessRaster.CanGetValue = True
                DepLessRaster.emBitmap = New Bitmap(ElevRaster.emBitmap.Width, ElevRaster.emBitmap.Height)
                DepLessRaster.RasterHeight = ElevRaster.emBitmap.Height
                DepLessRaster.RasterWidth = ElevRaster.emBitmap.Width
                With DepLessRaster
                    .RasterVals = New Single(ElevRaster.RasterVals.GetUpperBound(0), ElevRaster.RasterVals.GetUpperBound(1)) {}
                    .UpperLeftX = ElevRaster.UpperLeftX
                    .UpperLeftY = ElevRaster.UpperLeftY
                    .LowerRightX = ElevRaster.LowerRightX
                    .LowerRightY = ElevRaster.LowerRightY
                    .XResolution = ElevRaster.XResolution
                    .YResolution = ElevRaster.YResolution
                    .RasterSource = Structures.LayerSource.Surfer6Grid
                    .DecimalPrecision = 2
                    .Index = RasterCollection.Count + 1
                    .LayerName = DepLessElevName
                    .BandCount = 3
                    .BandOrder(0) = 1
                    .BandOrder(1) = 0
                    .BandOrder(2) = 0
                    .Visible = True
                    .IsDirty = True
                End With
                Me.RasterCollection.Add(DepLessRaster)
                '-----------------------------
                'Hills Layer
                Dim HillsRaster As GK_RasterLayer = New GK_RasterLayer
                HillsRaster.Units = ""
                HillsRaster.CanGetValue = True
                HillsRaster.emBitmap = New Bitmap(ElevRaster.emBitmap.Width, ElevRaster.emBitmap.Height)
                HillsRaster.RasterHeight = ElevRaster.emBitmap.Height
                HillsRaster.RasterWidth = ElevRaster.emBitmap.Width
                With HillsRaster
                    .RasterVals = New Single(ElevRaster.RasterVals.GetUpperBound(0), ElevRaster.RasterVals.GetUpperBound(1)) {}
                    .UpperLeftX = ElevRaster.UpperLeftX
                    .UpperLeftY = ElevRaster.UpperLeftY
                    .LowerRightX = ElevRaster.LowerRightX
                    .LowerRightY = ElevRaster.LowerRightY
                    .XResolution = ElevRaster.XResolution
                    .YResolution = ElevRaster.YResolution
                    .RasterSource = Structures.LayerSource.Surfer6Grid
                    .DecimalPrecision = 2
                    .Index = RasterCollection.Count + 1
                    .LayerName = HillsName
                    .BandCount = 3
                    .BandOrder(0) = 1
                    .BandOrder(1) = 0
                    .BandOrder(2) = 0
                    .Visible = True
                    .IsDirty = True
                End With
                Me.RasterCollection.Add(HillsRaster)
                '-----------------------------
                'Topo Features Layer
                Dim TopoFeaturesRaster As GK_RasterLayer = New GK_RasterLayer
                TopoFeaturesRaster.Units = ""
                TopoFeaturesRaster.CanGetValue = True
                TopoFeaturesRaster.emBitmap = New Bitmap(ElevRaster.emBitmap.Width, ElevRaster.emBitmap.Height)
                TopoFeaturesRaster.RasterHeight = ElevRaster.emBitmap.Height
                TopoFeaturesRaster.RasterWidth = ElevRaster.emBitmap.Width
                With TopoFeaturesRaster
                    .RasterVals = New Single(ElevRaster.RasterVals.GetUpperBound(0), ElevRaster.RasterVals.GetUpperBound(1)) {}
                    .UpperLeftX = ElevRaster.UpperLeftX
                    .UpperLeftY = ElevRaster.UpperLeftY
                    .LowerRightX = ElevRaster.LowerRightX
                    .LowerRightY = ElevRaster.LowerRightY
                    .XResolution = ElevRaster.XResolution
                    .YResolution = ElevRaster.YResolution
                    .RasterSource = Structures.LayerSource.Surfer6Grid
                    .DecimalPrecision = 2
                    .Index = RasterCollection.Count + 1
                    .LayerName = TopoFeaturesName
                    .BandCount = 3
                    .BandOrder(0) = 1
                    .BandOrder(1) = 0
                    .BandOrder(2) = 0
                    .Visible = True
                    .IsDirty = True
                End With
                Me.RasterCollection.Add(TopoFeaturesRaster)


                Dim DepMinVal As Single, DepMaxVal As Single, DeplessMinVal As Single, DeplessMaxVal As Single, HillsMinVal As Single, HillsMaxVal As Single, TopoFeatsMinVal As Single, TopoFeatsMaxVal As Single

                ' Fills the depression-less and depression arrays allocated above from the
                ' elevation values, passing InRasterUnitsConvtoFeet so results can be expressed in
                ' feet. This call has to come first, because the topo features step reads its
                ' depression output.
                FilDepMod.CreateDepressionsLayers(ElevRaster.RasterVals, 0.00001, DeplessRaster.RasterVals, DepRaster.RasterVals, InRasterUnitsConvtoFeet)

                ' The min and max variables go on to CalcImageValueArray, so the bitmap and the
                ' image value array are built over one value range.
                DepRaster.emBitmap = Create8BitBitmapFromSingleArray(DepRaster.RasterVals, DepMinVal, DepMaxVal, True)
                DepRaster.CalcImageValueArray(DepMinVal, DepMaxVal)

                DeplessRaster.emBitmap = Create8BitBitmapFromSingleArray(DeplessRaster.RasterVals, DeplessMinVal, DeplessMaxVal, True)
                DeplessRaster.CalcImageValueArray(DeplessMinVal, DeplessMaxVal)

                ' Hills are computed from the elevation grid and its MaxValue.
                FilDepMod.CreateHillsLayer(ElevRaster.RasterVals, ElevRaster.MaxValue, HillsRaster.RasterVals)

                HillsRaster.emBitmap = Create8BitBitmapFromSingleArray(HillsRaster.RasterVals, HillsMinVal, HillsMaxVal, True)
                HillsRaster.CalcImageValueArray(HillsMinVal, HillsMaxVal)

                ' Must follow both earlier fills, because it combines the elevation grid with the
                ' filled depression and hills arrays.
                FilDepMod.CreateTopoFeaturesLayer(ElevRaster.RasterVals, DepRaster.RasterVals, HillsRaster.RasterVals, TopoFeaturesRaster.RasterVals)

                TopoFeaturesRaster.emBitmap = Create8BitBitmapFromSingleArray(TopoFeaturesRaster.RasterVals, TopoFeatsMinVal, TopoFeatsMaxVal, True)
                TopoFeaturesRaster.CalcImageValueArray(TopoFeatsMinVal, TopoFeatsMaxVal)

                'Make some small adjustments
                RasterCollection.BringToFront(DeplessRaster.LayerName)
                ' The order of these calls sets the final stacking of the four new layers.
                RasterCollection.BringToFront(TopoFeaturesRaster.LayerName)
                RasterCollection.BringToFront(HillsRaster.LayerName)
                RasterCollection.BringToFront(DepRaster.LayerName)

                ' All four layers take their colours from the control's default colour table file.
                DeplessRaster.LoadColorPalFromFile(mDefColorTable)
                TopoFeaturesRaster.LoadColorPalFromFile(mDefColorTable)
                HillsRaster.LoadColorPalFromFile(mDefColorTable)
                DepRaster.LoadColorPalFromFile(mDefColorTable)

                '-----------------------
                'Write output file
                SaveSurfaceAsSurferGrid(DeplessRaster.LayerName, DeplessRaster.LayerName)
                ' LayerName is passed as both the layer to save and the file name, so the names
                ' supplied by the caller decide where the grids are written.
                SaveSurfaceAsSurferGrid(TopoFeaturesRaster.LayerName, TopoFeaturesRaster.LayerName)
                SaveSurfaceAsSurferGrid(HillsRaster.LayerName, HillsRaster.LayerName)
                SaveSurfaceAsSurferGrid(DepRaster.LayerName, DepRaster.LayerName)
                ' The map is redrawn once, after every new layer has been added and coloured.
                DrawMap()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Runs the watershed model on the named elevation raster and writes its outputs as Surfer
    ''' grids with fixed file names under Outpath. Each output is wrapped in a layer whose LayerName
    ''' is its full file path, so the path serves both as the collection key and as the save target.
    ''' The method also adds a smoothed flow-accumulation copy, thresholds that copy, saves it,
    ''' raises LayerAdded and redraws.
    ''' </summary>
    Public Sub CreateWatershedsLayers(ByVal InputRaster As String, ByVal InputUnits As Structures.TopoZUnit, ByVal Outpath As String, ByVal FlowPathScaleFactor As Single)
        ' A fresh model object is stored in the ws field on each run.
        ws = New wsModeling
        ' Makes the names below join correctly: "Out" becomes "Out\Depressions.grd" rather than
        ' "OutDepressions.grd".
        If Not Outpath.EndsWith("\") Then Outpath &= "\"
        Dim DepFileName As String = Outpath & "Depressions.grd"
        Dim HillsFileName As String = Outpath & "Hills.grd"
        Dim TopoFeaturesFileName As String = Outpath & "TopoFeatures.grd"
        Dim FlowDirsFileName As String = Outpath & "FlowDirs.grd"
        Dim FlowAccumFileName As String = Outpath & "FlowAccumulation.grd"
        Dim SlopeFileName As String = Outpath & "Slope.grd"
        Dim AspectFileName As String = Outpath & "Aspect.grd"
        Dim WaterShedsFileName As String = Outpath & "Watersheds.grd"
        Dim AvgFlowAccumFileName As String = Outpath & "FlowAccumulation-Main.grd"
        ' These arrays start as Nothing and receive their grids from RunWatershedModel.
        Dim FlowDirs As Single(,) = Nothing
        Dim TotFlowAccum As Single(,) = Nothing
        Dim Depressions As Single(,) = Nothing
        Dim Hills As Single(,) = Nothing
        Dim WaterSheds As Single(,) = Nothing
        Dim TopoFeats As Single(,) = Nothing
        Dim Slope As Single(,) = Nothing
        Dim Aspect As Single(,) = Nothing

        Dim ElevRaster As GK_RasterLayer = RasterCollection.Item(InputRaster)
        If ElevRaster IsNot Nothing Then
            'Remove any existing raster files
            ShowProgress("Cleaning Up Files", MapPicture)
            Dim FileCheck As FileInfo = New FileInfo(DepFileName)
            ' Output files from an earlier run are moved to the recycle bin before the model runs,
            ' and each file is checked for existence first.
            If FileCheck.Exists Then SendSurferGridSetToRecycleBin(DepFileName)
            FileCheck = New FileInfo(HillsFileName)
            If FileCheck.Exists Then SendSurferGridSetToRecycleBin(HillsFileName)
            FileCheck = New FileInfo(TopoFeaturesFileName)
            If FileCheck.Exists Then SendSurferGridSetToRecycleBin(TopoFeaturesFileName)
            FileCheck = New FileInfo(FlowAccumFileName)
            If FileCheck.Exists Then SendSurferGridSetToRecycleBin(FlowAccumFileName)
            FileCheck = New FileInfo(AvgFlowAccumFileName)
            If FileCheck.Exists Then SendSurferGridSetToRecycleBin(AvgFlowAccumFileName)
            FileCheck = New FileInfo(SlopeFileName)
            If FileCheck.Exists Then SendSurferGridSetToRecycleBin(SlopeFileName)
            FileCheck = New FileInfo(AspectFileName)
            If FileCheck.Exists Then SendSurferGridSetToRecycleBin(AspectFileName)
            FileCheck = New FileInfo(WaterShedsFileName)
            If FileCheck.Exists Then SendSurferGridSetToRecycleBin(WaterShedsFileName)

            ' The progress form opened for clean-up stays up through the model run and is closed
            ' right after it.
            ws.RunWatershedModel(ElevRaster, InputUnits, FlowPathScaleFactor, Outpath, Depressions, Hills, TopoFeats, FlowDirs, TotFlowAccum, WaterSheds, Slope, Aspect)
            CloseProgress()

            ' Layers are built only when the elevation raster can return values; otherwise the
            ' message below appears, after the clean-up and the model run have already happened.
            If ElevRaster.CanGetValue = True Then
                If ElevRaster.CanGetValue = True Then
                    '-----------------------------
                    'Depressions layer
                    Dim DepRaster As GK_RasterLayer = New GK_RasterLayer
                    Dim DepMinVal As Single, DepMaxVal As Single
                    ' As in the depressions routine, the min and max filled here are passed on to
                    ' CalcImageValueArray and stored as MinValue and MaxValue.
                    DepRaster.emBitmap = Create8BitBitmapFromSingleArray(Depressions, DepMinVal, DepMaxVal, True)
                    DepRaster.CalcImageValueArray(DepMinVal, DepMaxVal)
                    DepRaster.Units = "feet below"
                    ' Nearest-neighbour interpolation draws each cell as a solid block with no
                    ' blending between neighbours, so displayed values stay true cell values. This
                    ' matters most for the watershed IDs.
                    DepRaster.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                    DepRaster.CanGetValue = True
                    DepRaster.RasterHeight = ElevRaster.emBitmap.Height
                    DepRaster.RasterWidth = ElevRaster.emBitmap.Width
                    DepRaster.UpperLeftX = ElevRaster.UpperLeftX
                    DepRaster.UpperLeftY = ElevRaster.UpperLeftY
                    DepRaster.LowerRightX = ElevRaster.LowerRightX
                    DepRaster.LowerRightY = ElevRaster.LowerRightY
                    DepRaster.XResolution = ElevRaster.XResolution
                    DepRaster.YResolution = ElevRaster.YResolution
                    DepRaster.RasterVals = Depressions
                    DepRaster.MinValue = DepMinVal
                    DepRaster.MaxValue = DepMaxVal
                    DepRaster.RasterSource = Structures.LayerSource.Surfer6Grid
                    DepRaster.DecimalPrecision = 2
                    ' Index is read before the Add, as in the depressions routine, so each added
                    ' layer gets the next number.
                    DepRaster.Index = RasterCollection.Count + 1
                    ' The full file path becomes the layer name, and the save, stacking and event
                    ' calls below all use it.
                    DepRaster.LayerName = DepFileName
                    DepRaster.BandCount = 3
                    With DepRaster
                        .BandOrder(0) = 1
                        .BandOrder(1) = 0
                        .BandOrder(2) = 0
                        .Visible = True
                        .IsDirty = True
                    End With
                    RasterCollection.Add(DepRaster)

                    '-----------------------------
                    'Hills Layer
                    Dim HillsRaster As GK_RasterLayer = New GK_RasterLayer
                    Dim HillsMinVal As Single, HillsMaxVal As Single
                    HillsRaster.emBitmap = Create8BitBitmapFromSingleArray(Hills, HillsMinVal, HillsMaxVal, True)
                    HillsRaster.CalcImageValueArray(HillsMinVal, HillsMaxVal)
                    HillsRaster.Units = "feet above"
                    HillsRaster.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                    HillsRaster.CanGetValue = True
                    HillsRaster.RasterHeight = ElevRaster.emBitmap.Height
                    HillsRaster.RasterWidth = ElevRaster.emBitmap.Width
                    HillsRaster.UpperLeftX = ElevRaster.UpperLeftX
                    HillsRaster.UpperLeftY = ElevRaster.UpperLeftY
                    HillsRaster.LowerRightX = ElevRaster.LowerRightX
                    HillsRaster.LowerRightY = ElevRaster.LowerRightY
                    HillsRaster.XResolution = ElevRaster.XResolution
                    HillsRaster.YResolution = ElevRaster.YResolution
                    HillsRaster.RasterVals = Hills
                    HillsRaster.MinValue = HillsMinVal
                    HillsRaster.MaxValue = HillsMaxVal
                    HillsRaster.RasterSource = Structures.LayerSource.Surfer6Grid
                    HillsRaster.DecimalPrecision = 2
                    HillsRaster.Index = RasterCollection.Count + 1
                    HillsRaster.LayerName = HillsFileName
                    HillsRaster.BandCount = 3
                    With HillsRaster
                        .BandOrder(0) = 1
                        .BandOrder(1) = 0
                        .BandOrder(2) = 0
                        .Visible = True
                        .IsDirty = True
                    End With
                    RasterCollection.Add(HillsRaster)

                    '-----------------------------
                    'Topo features Layer
                    Dim TopoFeatsRaster As GK_RasterLayer = New GK_RasterLayer
                    Dim TopoFeatsMinVal As Single, TopoFeatsMaxVal As Single
                    TopoFeatsRaster.emBitmap = Create8BitBitmapFromSingleArray(TopoFeats, TopoFeatsMinVal, TopoFeatsMaxVal, True)
                    TopoFeatsRaster.CalcImageValueArray(TopoFeatsMinVal, TopoFeatsMaxVal)
                    TopoFeatsRaster.Units = "feet above/below"
                    TopoFeatsRaster.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                    TopoFeatsRaster.CanGetValue = True
                    TopoFeatsRaster.RasterHeight = ElevRaster.emBitmap.Height
                    TopoFeatsRaster.RasterWidth = ElevRaster.emBitmap.Width
                    TopoFeatsRaster.UpperLeftX = ElevRaster.UpperLeftX
                    TopoFeatsRaster.UpperLeftY = ElevRaster.UpperLeftY
                    TopoFeatsRaster.LowerRightX = ElevRaster.LowerRightX
                    TopoFeatsRaster.LowerRightY = ElevRaster.LowerRightY
                    TopoFeatsRaster.XResolution = ElevRaster.XResolution
                    TopoFeatsRaster.YResolution = ElevRaster.YResolution
                    TopoFeatsRaster.RasterVals = TopoFeats
                    TopoFeatsRaster.MinValue = TopoFeatsMinVal
                    TopoFeatsRaster.MaxValue = TopoFeatsMaxVal
                    TopoFeatsRaster.RasterSource = Structures.LayerSource.Surfer6Grid
                    TopoFeatsRaster.DecimalPrecision = 2
                    TopoFeatsRaster.Index = RasterCollection.Count + 1
                    TopoFeatsRaster.LayerName = TopoFeaturesFileName
                    TopoFeatsRaster.BandCount = 3
                    With TopoFeatsRaster
                        .BandOrder(0) = 1
                        .BandOrder(1) = 0
                        .BandOrder(2) = 0
                        .Visible = True
                        .IsDirty = True
                    End With
                    RasterCollection.Add(TopoFeatsRaster)

                    ' Configured like the other outputs but not passed to RasterCollection.Add in
                    ' this method, so it is not among the layers stacked, saved or announced
                    ' below.
                    Dim FlowDirsRaster As GK_RasterLayer = New GK_RasterLayer
                    Dim FlowDirsMinVal As Single, FlowDirsMaxVal As Single
                    FlowDirsRaster.emBitmap = Create8BitBitmapFromSingleArray(FlowDirs, FlowDirsMinVal, FlowDirsMaxVal, True)
                    FlowDirsRaster.CalcImageValueArray(FlowDirsMinVal, FlowDirsMaxVal)
                    FlowDirsRaster.Units = "acres"
                    FlowDirsRaster.CanGetValue = True
                    FlowDirsRaster.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                    FlowDirsRaster.RasterHeight = ElevRaster.emBitmap.Height
                    FlowDirsRaster.RasterWidth = ElevRaster.emBitmap.Width
                    FlowDirsRaster.UpperLeftX = ElevRaster.UpperLeftX
                    FlowDirsRaster.UpperLeftY = ElevRaster.UpperLeftY
                    FlowDirsRaster.LowerRightX = ElevRaster.LowerRightX
                    FlowDirsRaster.LowerRightY = ElevRaster.LowerRightY
                    FlowDirsRaster.XResolution = ElevRaster.XResolution
                    FlowDirsRaster.YResolution = ElevRaster.YResolution
                    FlowDirsRaster.RasterVals = FlowDirs
                    FlowDirsRaster.MinValue = FlowDirsMinVal
                    FlowDirsRaster.MaxValue = FlowDirsMaxVal
                    FlowDirsRaster.RasterSource = Structures.LayerSource.Surfer6Grid
                    FlowDirsRaster.DecimalPrecision = 2
                    FlowDirsRaster.Index = RasterCollection.Count + 1
                    FlowDirsRaster.LayerName = FlowDirsFileName
                    FlowDirsRaster.BandCount = 3
                    FlowDirsRaster.BandOrder(0) = 1
                    FlowDirsRaster.BandOrder(1) = 0
                    FlowDirsRaster.BandOrder(2) = 0
                    FlowDirsRaster.Visible = True
                    FlowDirsRaster.IsDirty = True

                    Dim AcresRaster As GK_RasterLayer = New GK_RasterLayer
                    Dim AcresRasterMinVal As Single, AcresRasterMaxVal As Single
                    ' The flow-accumulation grid is labelled in acres for value readouts.
                    AcresRaster.emBitmap = Create8BitBitmapFromSingleArray(TotFlowAccum, AcresRasterMinVal, AcresRasterMaxVal, True)
                    AcresRaster.CalcImageValueArray(AcresRasterMinVal, AcresRasterMaxVal)
                    AcresRaster.Units = "acres"
                    AcresRaster.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                    AcresRaster.CanGetValue = True
                    AcresRaster.RasterHeight = ElevRaster.emBitmap.Height
                    AcresRaster.RasterWidth = ElevRaster.emBitmap.Width
                    AcresRaster.UpperLeftX = ElevRaster.UpperLeftX
                    AcresRaster.UpperLeftY = ElevRaster.UpperLeftY
                    AcresRaster.LowerRightX = ElevRaster.LowerRightX
                    AcresRaster.LowerRightY = ElevRaster.LowerRightY
                    AcresRaster.XResolution = ElevRaster.XResolution
                    AcresRaster.YResolution = ElevRaster.YResolution
                    AcresRaster.RasterVals = TotFlowAccum
                    AcresRaster.MinValue = AcresRasterMinVal
                    AcresRaster.MaxValue = AcresRasterMaxVal
                    AcresRaster.RasterSource = Structures.LayerSource.Surfer6Grid
                    AcresRaster.DecimalPrecision = 2
                    AcresRaster.Index = RasterCollection.Count + 1
                    AcresRaster.LayerName = FlowAccumFileName
                    AcresRaster.BandCount = 3
                    With AcresRaster
                        .BandOrder(0) = 1
                        .BandOrder(1) = 0
                        .BandOrder(2) = 0
                        .Visible = True
                        .IsDirty = True
                    End With
                    RasterCollection.Add(AcresRaster)

                    Dim SlopeRaster As GK_RasterLayer = New GK_RasterLayer
                    Dim SlopeRasterMinVal As Single, SlopeRasterMaxVal As Single
                    ' Slope is labelled in percent, and the aspect layer below in degrees.
                    SlopeRaster.emBitmap = Create8BitBitmapFromSingleArray(Slope, SlopeRasterMinVal, SlopeRasterMaxVal, True)
                    SlopeRaster.CalcImageValueArray(SlopeRasterMinVal, SlopeRasterMaxVal)
                    SlopeRaster.Units = "%"
                    SlopeRaster.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                    SlopeRaster.CanGetValue = True
                    SlopeRaster.RasterHeight = ElevRaster.emBitmap.Height
                    SlopeRaster.RasterWidth = ElevRaster.emBitmap.Width
                    SlopeRaster.UpperLeftX = ElevRaster.UpperLeftX
                    SlopeRaster.UpperLeftY = ElevRaster.UpperLeftY
                    SlopeRaster.LowerRightX = ElevRaster.LowerRightX
                    SlopeRaster.LowerRightY = ElevRaster.LowerRightY
                    SlopeRaster.XResolution = ElevRaster.XResolution
                    SlopeRaster.YResolution = ElevRaster.YResolution
                    SlopeRaster.RasterVals = Slope
                    SlopeRaster.MinValue = SlopeRasterMinVal
                    SlopeRaster.MaxValue = SlopeRasterMaxVal
                    SlopeRaster.RasterSource = Structures.LayerSource.Surfer6Grid
                    SlopeRaster.DecimalPrecision = 2
                    SlopeRaster.Index = RasterCollection.Count + 1
                    SlopeRaster.LayerName = SlopeFileName
                    SlopeRaster.BandCount = 3
                    With SlopeRaster
                        .BandOrder(0) = 1
                        .BandOrder(1) = 0
                        .BandOrder(2) = 0
                        .Visible = True
                        .IsDirty = True
                    End With
                    RasterCollection.Add(SlopeRaster)

                    Dim AzimuthRaster As GK_RasterLayer = New GK_RasterLayer
                    Dim AzimuthRasterMinVal As Single, AzimuthRasterMaxVal As Single
                    AzimuthRaster.emBitmap = Create8BitBitmapFromSingleArray(Aspect, AzimuthRasterMinVal, AzimuthRasterMaxVal, True)
                    AzimuthRaster.CalcImageValueArray(AzimuthRasterMinVal, AzimuthRasterMaxVal)
                    AzimuthRaster.Units = "degrees"
                    AzimuthRaster.CanGetValue = True
                    AzimuthRaster.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                    AzimuthRaster.RasterHeight = ElevRaster.emBitmap.Height
                    AzimuthRaster.RasterWidth = ElevRaster.emBitmap.Width
                    AzimuthRaster.UpperLeftX = ElevRaster.UpperLeftX
                    AzimuthRaster.UpperLeftY = ElevRaster.UpperLeftY
                    AzimuthRaster.LowerRightX = ElevRaster.LowerRightX
                    AzimuthRaster.LowerRightY = ElevRaster.LowerRightY
                    AzimuthRaster.XResolution = ElevRaster.XResolution
                    AzimuthRaster.YResolution = ElevRaster.YResolution
                    AzimuthRaster.RasterVals = Aspect
                    AzimuthRaster.MinValue = AzimuthRasterMinVal
                    AzimuthRaster.MaxValue = AzimuthRasterMaxVal
                    AzimuthRaster.RasterSource = Structures.LayerSource.Surfer6Grid
                    AzimuthRaster.DecimalPrecision = 2
                    AzimuthRaster.Index = RasterCollection.Count + 1
                    AzimuthRaster.LayerName = AspectFileName
                    AzimuthRaster.BandCount = 3
                    With AzimuthRaster
                        .BandOrder(0) = 1
                        .BandOrder(1) = 0
                        .BandOrder(2) = 0
                        .Visible = True
                        .IsDirty = True
                    End With
                    RasterCollection.Add(AzimuthRaster)

                    Dim WSRaster As GK_RasterLayer = New GK_RasterLayer
                    Dim WSRasterMinVal As Single, WSRasterMaxVal As Single
                    ' Watershed cells hold ID values, which is why this layer later gets a
                    ' separate palette from the continuous outputs.
                    WSRaster.emBitmap = Create8BitBitmapFromSingleArray(WaterSheds, WSRasterMinVal, WSRasterMaxVal, True)
                    WSRaster.CalcImageValueArray(WSRasterMinVal, WSRasterMaxVal)
                    WSRaster.Units = "unique ID"
                    WSRaster.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                    WSRaster.CanGetValue = True
                    WSRaster.RasterHeight = ElevRaster.emBitmap.Height
                    WSRaster.RasterWidth = ElevRaster.emBitmap.Width
                    WSRaster.UpperLeftX = ElevRaster.UpperLeftX
                    WSRaster.UpperLeftY = ElevRaster.UpperLeftY
                    WSRaster.LowerRightX = ElevRaster.LowerRightX
                    WSRaster.LowerRightY = ElevRaster.LowerRightY
                    WSRaster.XResolution = ElevRaster.XResolution
                    WSRaster.YResolution = ElevRaster.YResolution
                    WSRaster.RasterVals = WaterSheds
                    WSRaster.MinValue = WSRasterMinVal
                    WSRaster.MaxValue = WSRasterMaxVal
                    WSRaster.RasterSource = Structures.LayerSource.Surfer6Grid
                    WSRaster.DecimalPrecision = 2
                    WSRaster.Index = RasterCollection.Count + 1
                    WSRaster.LayerName = WaterShedsFileName
                    WSRaster.BandCount = 3
                    With WSRaster
                        .BandOrder(0) = 1
                        .BandOrder(1) = 0
                        .BandOrder(2) = 0
                        .Visible = True
                        .IsDirty = True
                    End With
                    RasterCollection.Add(WSRaster)

                    ' The smoothed layer is a clone of the flow-accumulation layer, run through a
                    ' 3x3 low-pass filter. It is given its own file path as LayerName so it can be
                    ' stacked, thresholded and saved separately from the unsmoothed grid.
                    Dim AveFlowAccumTemp As GK_RasterLayer = CType(AcresRaster.Clone, GK_RasterLayer)
                    AveFlowAccumTemp.LowPass3x3OnGridData(True, False)
                    AveFlowAccumTemp.LayerName = AvgFlowAccumFileName
                    RasterCollection.Add(AveFlowAccumTemp)

                    '-----------------------
                    'Bring to front
                    '------------------------
                    RasterCollection.BringToFront(TopoFeatsRaster.LayerName)
                    ' The order of these calls sets the final stacking. The flow-accumulation
                    ' layer is brought forward again after the smoothed copy, so the unsmoothed
                    ' grid ends ahead of it.
                    RasterCollection.BringToFront(HillsRaster.LayerName)
                    RasterCollection.BringToFront(DepRaster.LayerName)
                    RasterCollection.BringToFront(SlopeRaster.LayerName)
                    RasterCollection.BringToFront(AzimuthRaster.LayerName)
                    RasterCollection.BringToFront(WSRaster.LayerName)
                    RasterCollection.BringToFront(AcresRaster.LayerName)
                    RasterCollection.BringToFront(AvgFlowAccumFileName)
                    RasterCollection.BringToFront(AcresRaster.LayerName)

                    '-----------------------------------
                    'Calculate Statistics and Histogram
                    '-----------------------------------
                    TopoFeatsRaster.HistogramData.CalculateHistogram()
                    ' Histograms are calculated for each layer added in this method before colours
                    ' and the threshold are applied.
                    HillsRaster.HistogramData.CalculateHistogram()
                    DepRaster.HistogramData.CalculateHistogram()
                    SlopeRaster.HistogramData.CalculateHistogram()
                    AzimuthRaster.HistogramData.CalculateHistogram()
                    AcresRaster.HistogramData.CalculateHistogram()
                    WSRaster.HistogramData.CalculateHistogram()
                    AveFlowAccumTemp.HistogramData.CalculateHistogram()

                    ' The three elevation-derived layers use the default colour table file. Slope,
                    ' aspect and both flow-accumulation layers use the embedded grayscale table,
                    ' and the watershed IDs use the embedded random table.
                    TopoFeatsRaster.LoadColorPalFromFile(mDefColorTable)
                    HillsRaster.LoadColorPalFromFile(mDefColorTable)
                    DepRaster.LoadColorPalFromFile(mDefColorTable)
                    SlopeRaster.LoadColorPalFromResource("Grayscale256.COL_TAB")
                    AzimuthRaster.LoadColorPalFromResource("Grayscale256.COL_TAB")
                    AcresRaster.LoadColorPalFromResource("Grayscale256.COL_TAB")
                    WSRaster.LoadColorPalFromResource("Random.COL_TAB")
                    AveFlowAccumTemp.LoadColorPalFromResource("Grayscale256.COL_TAB")

                    ' The threshold is 0.5 percent of the elevation raster's total area, converted
                    ' from square metres to acres. For example, 4,046,856 square metres is about
                    ' 1000 acres, which gives a threshold of about 5 acres.
                    Dim MaxArea As Double = CDbl(UOMConvert.ConvertArea(ElevRaster.HistogramData.TotalArea, UOM.AreaMeasureUnit.SquareMeters, UOM.AreaMeasureUnit.Acres)) * 0.005
                    ' The threshold is applied to the smoothed copy, found by its LayerName, as a
                    ' Lower threshold.
                    ApplyThresholdToRaster(AveFlowAccumTemp.LayerName, MaxArea, Structures.ThresholdSet.Lower, True, False)

                    ' The folder is taken from a layer path, which is Outpath, and is created if
                    ' missing before any grid is saved.
                    Dim odi As DirectoryInfo = New DirectoryInfo(Path.GetDirectoryName(DepRaster.LayerName))
                    If Not odi.Exists Then odi.Create()
                    ' Each save passes the layer's full path as both the layer key and the file to
                    ' write.
                    SaveSurfaceAsSurferGrid(TopoFeatsRaster.LayerName, TopoFeatsRaster.LayerName)
                    SaveSurfaceAsSurferGrid(HillsRaster.LayerName, HillsRaster.LayerName)
                    SaveSurfaceAsSurferGrid(DepRaster.LayerName, DepRaster.LayerName)
                    SaveSurfaceAsSurferGrid(SlopeRaster.LayerName, SlopeRaster.LayerName)
                    SaveSurfaceAsSurferGrid(AzimuthRaster.LayerName, AzimuthRaster.LayerName)
                    SaveSurfaceAsSurferGrid(AcresRaster.LayerName, AcresRaster.LayerName)
                    SaveSurfaceAsSurferGrid(WSRaster.LayerName, WSRaster.LayerName)
                    SaveSurfaceAsSurferGrid(AveFlowAccumTemp.LayerName, AveFlowAccumTemp.LayerName)
                    ' LayerAdded is raised for seven layers; the smoothed copy is added and saved
                    ' but not announced here.
                    RaiseEvent LayerAdded(DepRaster.LayerName)
                    RaiseEvent LayerAdded(HillsRaster.LayerName)
                    RaiseEvent LayerAdded(TopoFeatsRaster.LayerName)
                    RaiseEvent LayerAdded(AcresRaster.LayerName)
                    RaiseEvent LayerAdded(SlopeRaster.LayerName)
                    RaiseEvent LayerAdded(AzimuthRaster.LayerName)
                    RaiseEvent LayerAdded(WSRaster.LayerName)
                    ' A single redraw after all the new layers are added, coloured and saved.
                    DrawMap()
                End If
            Else
                ' Reached when the layer exists but cannot return values.
                MessageBox.Show("Requested Topo Input Layer Not Valid for Watershed Modeling")
            End If
        Else
            ' Reached when no layer with the requested name is in RasterCollection.
            MessageBox.Show("Requested Topo Input Layer Not Found")
        End If
    End Sub

    ''' <summary>
    ''' Prepares a thematic-raster dialog for the named layer and asks it to build zones with fixed
    ''' arguments. The dialog is created here but not shown.
    ''' </summary>
    Private Sub Set98PercZones(ByVal LayerName As String, ByVal ZoneCount As Integer)
        Dim DlgZones As DialogThematicRasterNew = New DialogThematicRasterNew
        ' GetAccessToRaster can yield Nothing. In that case no source raster is attached, but the
        ' zone call below still runs.
        Dim InputRaster As GK_RasterLayer = GetAccessToRaster(LayerName)
        If InputRaster IsNot Nothing Then
            DlgZones.SetSourceRaster(InputRaster, Me)
        End If
        ' The dialog's zone routine gets the fixed value 255 and the control's default colour
        ' table, regardless of ZoneCount.
        DlgZones.Set98PercZones(255, mDefColorTable)
    End Sub

#End Region

End Class
