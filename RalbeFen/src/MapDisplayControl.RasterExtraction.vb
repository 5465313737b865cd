' Cuts rectangular areas out of rasters and turns them into new raster layers or image files.
' ExtractFromGrid copies a clamped window of a loaded grid's cell values into a new single-band
' layer. ExtractFromSid and ExtractBitmapFromSid open a JP2 or SID image through the
' compressed-image extractor, pick band mapping from the source's world file, and either write a
' BMP or GeoTIFF with its world file or return a layer that holds the extracted bitmap.
' ExtractRasterFromRGBBitmap resamples part of a loaded layer's bitmap to the extraction
' resolution, then builds an NDVI layer through NDVICreate or a three-band copy, adds it to
' RasterCollection, raises LayerAdded and redraws. These methods share the control's
' RasterCollection, DrawParam, mUTMZone and the _ImageExtractionResolution and
' _ImageExtractionType settings.
Option Compare Text

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Partial Public Class MapDisplayControl
    Inherits UserControl

#Region "raster file creation"

#Region "        Extract Raster Interior"

#Region "        Extract From TIFF File Functions"

#Region "    Function ExtractFromGrid"
    ''' <summary>
    ''' Returns a new layer holding the source grid's values inside the world-coordinate rectangle,
    ''' or Nothing when the clamped rectangle has no width or height. The layer is not added to
    ''' RasterCollection here; its Index assumes the caller adds it next.
    ''' </summary>
    Public Function ExtractFromGrid(ByVal SourceGridLayer As String, ByVal DestFileName As String, ByVal UpperLeftX As Double, ByVal UpperLeftY As Double, ByVal LowerRightX As Double, ByVal LowerRightY As Double) As GK_RasterLayer
        ' The source is looked up by layer name, and its RasterVals array is indexed (column, row)
        ' throughout.
        Dim SourceGridObject As GK_RasterLayer = GetAccessToRaster(SourceGridLayer)
        Dim EMGrayLayer As New GK_RasterLayer
        'determine the extraction indexes and assure that they do not exceed the dimensions of the source grid
        Dim UpperLeftPixX As Integer = SourceGridObject.XPixLocFromWorldCoord(UpperLeftX)
        Dim UpperLeftPixY As Integer = SourceGridObject.YPixLocFromWorldCoord(UpperLeftY)
        Dim LowerRightPixX As Integer = SourceGridObject.XPixLocFromWorldCoord(LowerRightX)
        Dim LowerRightPixY As Integer = SourceGridObject.YPixLocFromWorldCoord(LowerRightY)

        ' Every index is clamped to the source grid, from 0 to its width or height (the lower right
        ' pixel is the first one past the area), so an area hanging over an edge is cut back to the
        ' grid. An area lying wholly outside collapses to one edge index.
        If UpperLeftPixX < 0 Then UpperLeftPixX = 0
        If UpperLeftPixX >= SourceGridObject.RasterVals.GetLength(0) Then UpperLeftPixX = SourceGridObject.RasterVals.GetLength(0)
        If UpperLeftPixY < 0 Then UpperLeftPixY = 0
        If UpperLeftPixY >= SourceGridObject.RasterVals.GetLength(1) Then UpperLeftPixY = SourceGridObject.RasterVals.GetLength(1)
        If LowerRightPixX < 0 Then LowerRightPixX = 0
        If LowerRightPixX >= SourceGridObject.RasterVals.GetLength(0) Then LowerRightPixX = SourceGridObject.RasterVals.GetLength(0)
        If LowerRightPixY < 0 Then LowerRightPixY = 0
        If LowerRightPixY >= SourceGridObject.RasterVals.GetLength(1) Then LowerRightPixY = SourceGridObject.RasterVals.GetLength(1)

        Dim ValArrayMinVal As Single, ValArrayMaxVal As Single 'values used to create boost the  darkness level of the grid image

        ' Example: upper left column 10 and lower right column 20 give a width of 10. An area
        ' lying wholly outside collapses to equal indexes, so the width is 0.
        Dim TmpRasterWidth As Integer = LowerRightPixX - UpperLeftPixX
        Dim TmpRasterHeight As Integer = LowerRightPixY - UpperLeftPixY

        ' A zero or negative size, from an empty area, an area outside the grid or swapped
        ' corners, skips the copy and returns Nothing.
        If TmpRasterWidth > 0 And TmpRasterHeight > 0 Then

            ' VB array bounds are inclusive, so NewArray holds TmpRasterWidth by TmpRasterHeight
            ' cells. Example: lower right pixel column 20 from column 10 gives a width of 10 and
            ' copied columns 10 to 19.
            Dim NewArray(TmpRasterWidth - 1, TmpRasterHeight - 1) As Single

            Dim tmpVal As Single
            For Each NewVal As Single In NewArray
                NewVal = 0
            Next
            Dim x As Integer, y As Integer
            ' Source rows and columns are shifted by the upper left indexes so the copy starts at
            ' NewArray(0, 0).
            For y = UpperLeftPixY To LowerRightPixY - 1
                For x = UpperLeftPixX To LowerRightPixX - 1
                    tmpVal = SourceGridObject.RasterVals(x, y)
                    NewArray(x - UpperLeftPixX, y - UpperLeftPixY) = tmpVal
                Next
            Next
            'update the EMGrayLayer Object.
            EMGrayLayer.Units = SourceGridObject.Units
            EMGrayLayer.CanGetValue = SourceGridObject.CanGetValue
            ' The display bitmap is built from the copied values. The same two min/max variables
            ' are later handed to CalcImageValueArray.
            EMGrayLayer.emBitmap = CommonFunctions.Create8BitBitmapFromSingleArray(NewArray, ValArrayMinVal, ValArrayMaxVal, True)
            ' The new bounds come from the clamped pixel indexes, so they sit on source pixel
            ' edges rather than on the requested coordinates. Example: source left 1000,
            ' XResolution 2 and column 10 give 1010 + 10 = 1020. Y is subtracted because rows
            ' count downward from the top edge.
            EMGrayLayer.UpperLeftX = SourceGridObject.UpperLeftX + (UpperLeftPixX * SourceGridObject.XResolution)
            EMGrayLayer.UpperLeftY = SourceGridObject.UpperLeftY - (UpperLeftPixY * SourceGridObject.YResolution)
            EMGrayLayer.LowerRightX = SourceGridObject.UpperLeftX + (LowerRightPixX * SourceGridObject.XResolution)
            EMGrayLayer.LowerRightY = SourceGridObject.UpperLeftY - (LowerRightPixY * SourceGridObject.YResolution)
            EMGrayLayer.RasterVals = NewArray
            EMGrayLayer.RasterHeight = TmpRasterHeight
            EMGrayLayer.RasterWidth = TmpRasterWidth
            EMGrayLayer.XResolution = SourceGridObject.XResolution
            EMGrayLayer.YResolution = SourceGridObject.YResolution
            EMGrayLayer.DecimalPrecision = SourceGridObject.DecimalPrecision
            ' The next free position is used because the layer is expected to join
            ' RasterCollection after this call.
            EMGrayLayer.Index = RasterCollection.Count + 1
            EMGrayLayer.LayerName = DestFileName
            EMGrayLayer.RasterSource = Structures.LayerSource.Surfer6Grid
            ' One band with BandOrder (1, 0, 0) marks the layer as a single gray channel.
            EMGrayLayer.BandCount = 1
            With EMGrayLayer
                .BandOrder(0) = 1
                .BandOrder(1) = 0
                .BandOrder(2) = 0
            End With
            EMGrayLayer.CalcImageValueArray(ValArrayMinVal, ValArrayMaxVal)
            EMGrayLayer.Visible = True
            ' IsDirty marks the new layer as changed.
            EMGrayLayer.IsDirty = True
            Return EMGrayLayer
        Else

            Return Nothing
        End If

    End Function

#End Region

#Region "    Sub ExtractFromSid"
    ''' <summary>
    ''' Writes a clipped, magnified extract of a JP2 or SID image to DestFileName. A .BMP target
    ''' gets a .bpw world file, and a .TIF target goes through an uncompressed temporary TIFF that
    ''' is converted to a GeoTIFF. Errors are shown in a message box rather than thrown.
    ''' </summary>
    Public Sub ExtractFromSid(ByVal SourceFileName As String, ByVal DestFileName As String, ByVal ULX As Double, ByVal ULY As Double, ByVal LRX As Double, ByVal LRY As Double, ByVal Mag As Double)
        Dim Ext As New GKCompressedImage.Extractor
        Dim BandOrder() As Integer = {0, 1, 2}
        Dim ClipULY As Double
        Dim ClipULX As Double
        Dim LRYPoint As Double
        Dim LRXPoint As Double
        Dim YBounds(1) As Double
        Dim XBounds(1) As Double
        Dim DispBounds() As Point
        Dim ImageWidth As Integer
        Dim ImageHeight As Integer
        ' The temporary TIFF keeps the destination's file name but sits in the system temp folder.
        ' The separator is added only when GetTempPath lacks a trailing one.
        Dim TmpFileName As String = System.IO.Path.GetTempPath
        If TmpFileName.EndsWith(System.IO.Path.DirectorySeparatorChar) = False Then
            TmpFileName = TmpFileName & System.IO.Path.DirectorySeparatorChar
        End If
        TmpFileName &= System.IO.Path.GetFileName(DestFileName)
        ' The destination folder is created if missing, before anything is written there.
        Dim DestWorkingDirectory As New System.IO.DirectoryInfo(System.IO.Path.GetDirectoryName(DestFileName))
        If DestWorkingDirectory.Exists = False Then DestWorkingDirectory.Create()
        Dim Northing As Double
        Dim Easting As Double
        Dim XResolution As Double
        Dim YResolution As Double
        Dim Bands() As Integer
        Dim BandData() As String
        Dim Equalize As Boolean
        Dim ResampleMode As InterpolationMode
        Dim BrightnessAdj As Single

        ' Only .JP2 and .SID extensions open the source. Any other extension leaves the extractor
        ' unopened before Extract is called.
        Select Case System.IO.Path.GetExtension(SourceFileName).ToUpper
            Case ".JP2"
                Ext.OpenJP2(SourceFileName)
            Case ".SID"
                Ext.OpenSID(SourceFileName)
        End Select
        Dim WorldFiles As New WorldFileSubs
        Bands = Nothing
        BandData = Nothing
        ' Only the band list and band data from the source world file are used. The extraction bounds
        ' come from the parameters.
        WorldFiles.ReadWorldFile24(WorldFiles.GetWorldFileName(SourceFileName), Northing, Easting, XResolution, YResolution, Bands, BandData, Equalize, ResampleMode, BrightnessAdj)
        ' When the world file yields no band list, a three-element array of zeros is made, so the
        ' default mapping below applies.
        If Bands Is Nothing Then ReDim Bands(2)
        ' Comparing an Integer with Nothing tests for 0. A first band of 0 means no usable mapping
        ' was read, so one band is spread to all three channels and several bands map to 1, 2, 3.
        ' With a band count of 0, the zeros stay.
        If Bands(0) = Nothing Then
            'assume that is is gray scale
            If Ext.BandsCount = 1 Then
                Bands(0) = 1
                Bands(1) = 1
                Bands(2) = 1
            ElseIf Ext.BandsCount > 1 Then
                Bands(0) = 1
                Bands(1) = 2
                Bands(2) = 3
            End If
        End If
        Ext.Bands.Red = Bands(0)
        Ext.Bands.Green = Bands(1)
        Ext.Bands.Blue = Bands(2)
        'Extract the Bitmap from the Sid File
        ClipULY = ULY
        ClipULX = ULX
        LRYPoint = LRY
        LRXPoint = LRX
        XBounds(0) = ClipULX
        YBounds(0) = ClipULY
        XBounds(1) = LRXPoint
        YBounds(1) = LRYPoint
        ' The corners are converted to screen points with the current drawing parameters. The
        ' resulting width and height are used only to decide whether anything is extracted.
        DispBounds = ConvertToScreenCoord(XBounds, YBounds, DrawParam)
        ImageWidth = DispBounds(1).X - DispBounds(0).X
        ImageHeight = DispBounds(1).Y - DispBounds(0).Y

        ' Nothing is written when the converted rectangle has no positive width and height.
        If ImageWidth > 0 And ImageHeight > 0 Then
            Try
                If System.IO.Path.GetExtension(DestFileName).ToUpper = ".BMP" Then
                    Dim TmpWorldFileSubs As New WorldFileSubs
                    ' The .bpw world file is written before extraction, using the extractor's
                    ' resolution scaled by Mag. Example: XRes 0.5 with Mag 2 gives 1 unit per
                    ' output pixel. The writer negates the Y pixel size, so it is passed positive.
                    TmpWorldFileSubs.CreateWorldFile(System.IO.Path.ChangeExtension(DestFileName, ".bpw"), ClipULY, ClipULX, Ext.XRes * Mag, Math.Abs(Ext.YRes * Mag), 0, 254, "", 0)
                    Cursor.Current = Cursors.WaitCursor
                    ' Extract reads the clip rectangle at magnification Mag into Ext.Bitmap, which
                    ' the branch then saves.
                    Ext.Extract(ClipULX, ClipULY, LRXPoint, LRYPoint, Mag)
                    Cursor.Current = Cursors.Default
                    Ext.Bitmap.Save(DestFileName)

                ElseIf System.IO.Path.GetExtension(DestFileName).ToUpper = ".TIF" Then
                    Cursor.Current = Cursors.WaitCursor
                    Ext.Extract(ClipULX, ClipULY, LRXPoint, LRYPoint, Mag)
                    Cursor.Current = Cursors.Default
                    Dim myImageCodecInfo As ImageCodecInfo
                    Dim myEncoder As System.Drawing.Imaging.Encoder
                    Dim myEncoderParameter As EncoderParameter
                    Dim myEncoderParameters As EncoderParameters
                    ' The TIFF encoder is looked up by MIME type so encoder parameters can be
                    ' passed to Save.
                    myImageCodecInfo = GetEncoderInfo("image/tiff")

                    myEncoder = System.Drawing.Imaging.Encoder.ColorDepth
                    ' Two parameters are set, a 24-bit colour depth and no compression.
                    myEncoderParameters = New EncoderParameters(2)
                    myEncoderParameter = New EncoderParameter(myEncoder, 24L)
                    myEncoderParameters.Param(0) = myEncoderParameter
                    myEncoder = System.Drawing.Imaging.Encoder.Compression
                    ' CompressionNone makes the temporary TIFF an uncompressed 24-bit file.
                    myEncoderParameter = New EncoderParameter(myEncoder, CLng(EncoderValue.CompressionNone))
                    myEncoderParameters.Param(1) = myEncoderParameter

                    ' The raw TIFF goes to the temp path, and the bitmap is disposed once saved.
                    ' The extractor's XRes and YRes are still read afterwards for the world file
                    ' and the conversion.
                    Ext.Bitmap.Save(TmpFileName, myImageCodecInfo, myEncoderParameters)
                    Ext.Bitmap.Dispose()
                    Cursor.Current = Cursors.Default
                    Dim TmpWorldFileSubs As New WorldFileSubs
                    ' The world file beside the destination records the clip origin, the magnified
                    ' resolution, band order 1, 2, 3 and the band data read from the source's
                    ' world file.
                    TmpWorldFileSubs.CreateWorldFile24(TmpWorldFileSubs.GetWorldFileName(DestFileName), ClipULY, ClipULX, Ext.XRes * Mag, Math.Abs(Ext.YRes * Mag), {1, 2, 3}, BandData, False, InterpolationMode.Default, 1)
                    If DestFileName.ToUpper.EndsWith("TIF") Then
                        ' The temporary TIFF is rewritten at DestFileName with the clip origin and
                        ' pixel sizes. The last argument adds the current UTM zone to 32600, so
                        ' zone 15 gives 32615. LayerAdded is raised only after this conversion.
                        ConvertTiff2GeoTiff(TmpFileName, DestFileName, ClipULX, ClipULY, Ext.XRes * Mag, Math.Abs(Ext.YRes * Mag), 32600 + CommonFunctions.mUTMZone)
                        RaiseEvent LayerAdded(DestFileName)
                    ElseIf DestFileName.ToUpper.EndsWith("BMP") Then

                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try

        End If
    End Sub

#End Region

#Region "    Function ExtractBitmapFromSid"
    ''' <summary>
    ''' Returns a three-band layer whose emBitmap is the extractor's bitmap for the clip rectangle
    ''' at magnification Mag, or Nothing when the screen-converted rectangle is empty or extraction
    ''' throws. The band setup and size check repeat those in ExtractFromSid.
    ''' </summary>
    Public Function ExtractBitmapFromSid(ByVal SourceFileName As String, ByVal ULX As Double, ByVal ULY As Double, ByVal LRX As Double, ByVal LRY As Double, ByVal Mag As Double) As GK_RasterLayer
        Dim RasterOb As New GK_RasterLayer
        Dim Ext As New GKCompressedImage.Extractor
        Dim BandOrder() As Integer = {0, 1, 2}
        Dim ClipULY As Double
        Dim ClipULX As Double
        Dim LRYPoint As Double
        Dim LRXPoint As Double
        Dim YBounds(1) As Double
        Dim XBounds(1) As Double
        Dim DispBounds() As Point
        Dim ImageWidth As Integer
        Dim ImageHeight As Integer
        Dim tmpFileName As String
        Dim Northing As Double
        Dim Easting As Double
        Dim XResolution As Double
        Dim YResolution As Double
        Dim Bands() As Integer
        Dim BandData() As String
        Dim Equalize As Boolean
        Dim ResampleMode As InterpolationMode
        Dim BrightnessAdj As Single

        Select Case System.IO.Path.GetExtension(SourceFileName).ToUpper
            Case ".JP2"
                Ext.OpenJP2(SourceFileName)
            Case ".SID"
                Ext.OpenSID(SourceFileName)
        End Select
        Dim WorldFiles As New WorldFileSubs
        Bands = Nothing
        BandData = Nothing
        WorldFiles.ReadWorldFile24(WorldFiles.GetWorldFileName(SourceFileName), Northing, Easting, XResolution, YResolution, Bands, BandData, Equalize, ResampleMode, BrightnessAdj)
        If Bands Is Nothing Then ReDim Bands(2)
        If Bands(0) = Nothing Then
            'assume that is is gray scale
            If Ext.BandsCount = 1 Then
                Bands(0) = 1
                Bands(1) = 1
                Bands(2) = 1
            ElseIf Ext.BandsCount > 1 Then
                Bands(0) = 1
                Bands(1) = 2
                Bands(2) = 3
            End If
        End If
        Ext.Bands.Red = Bands(0)
        Ext.Bands.Green = Bands(1)
        Ext.Bands.Blue = Bands(2)
        'Extract the Bitmap from the Sid File
        ClipULY = ULY
        ClipULX = ULX
        LRYPoint = LRY
        LRXPoint = LRX
        XBounds(0) = ClipULX
        YBounds(0) = ClipULY
        XBounds(1) = LRXPoint
        YBounds(1) = LRYPoint
        DispBounds = ConvertToScreenCoord(XBounds, YBounds, DrawParam)
        ImageWidth = DispBounds(1).X - DispBounds(0).X
        ImageHeight = DispBounds(1).Y - DispBounds(0).Y

        If ImageWidth > 0 And ImageHeight > 0 Then
            Try
                ' The "_ext.tif" name beside the source is used only as the layer name. Nothing is
                ' saved to it in this method.
                tmpFileName = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(SourceFileName), System.IO.Path.GetFileNameWithoutExtension(SourceFileName) & "_ext.tif")
                Cursor.Current = Cursors.WaitCursor
                Ext.Extract(ClipULX, ClipULY, LRXPoint, LRYPoint, Mag)
                Cursor.Current = Cursors.Default
                With RasterOb
                    .LayerName = tmpFileName
                    ' The layer takes the extractor's bitmap object itself, so the bitmap is not
                    ' disposed here.
                    .emBitmap = Ext.Bitmap
                    .BandCount = 3
                    .BandData = BandData
                    ' BandOrder is the band list after the defaults above, for example 1, 1, 1 for
                    ' a one-band source.
                    .BandOrder = Bands
                    .UpperLeftX = ClipULX
                    .UpperLeftY = ClipULY
                    .LowerRightX = LRXPoint
                    .LowerRightY = LRYPoint
                    ' Resolutions are the extractor's pixel size times Mag. YResolution is forced
                    ' positive because the layers store positive Y pixel sizes and subtract them
                    ' when moving down.
                    .XResolution = Ext.XRes * Mag
                    .YResolution = Ext.YRes * Mag
                    If .YResolution < 0 Then .YResolution *= -1

                    .RasterSource = Structures.LayerSource.MB_TIFFile
                    ' CanGetValue is False because the layer holds only colour pixels, with no
                    ' value grid.
                    .CanGetValue = False
                    .ImgUTMZone = mUTMZone

                End With
                Cursor.Current = Cursors.Default
                Return RasterOb
            Catch ex As Exception
                MessageBox.Show(ex.Message)
                Return Nothing
            End Try
        Else
            Return Nothing
        End If
    End Function

#End Region

    ''' <summary>
    ''' Delegates the whole extraction, including the handling of ExtractionType, to the TIFF
    ''' reader.
    ''' </summary>
    Public Function ExtractFromTIFFile(ByVal TifFileName As String, ByVal AOI As Extents, ByVal ExtractionType As Structures.VegIndexSelection) As GK_RasterLayer

        Dim tmpTiffHandler As New RalbeFen.TiffReader.TiffFunctions
        Return tmpTiffHandler.ExtractRasterFromTIF(TifFileName, AOI, ExtractionType)

    End Function

#End Region

#End Region

#Region "    Function ExtractRasterFromRGBBitmap"
    ''' <summary>
    ''' Resamples the part of layer SrcRaster inside the given world rectangle to
    ''' _ImageExtractionResolution, then builds a layer chosen by _ImageExtractionType. It returns
    ''' the new layer name, a failure message when the NDVI bands are missing, or Nothing for other
    ''' extraction types.
    ''' </summary>
    Public Function ExtractRasterFromRGBBitmap(ByVal NewLayerName As String, ByVal SrcRaster As String, ByVal UpperLeftX As Double, ByVal UpperLeftY As Double, ByVal LowerRightX As Double, ByVal LowerRightY As Double, ByVal ResampleMode As Drawing2D.InterpolationMode) As String
        Dim dstW As Integer, dstH As Integer
        Dim TmpBmp As Bitmap
        Dim tmpRasterOb As GK_RasterLayer = RasterCollection.Item(SrcRaster)
        Dim ulpx As Integer, ulpy As Integer, lrpx As Integer, lrpy As Integer
        Dim ExtractRectangle As New Rectangle
        Dim BmpGraphics As Graphics
        Dim NewR As GK_RasterLayer
        Dim MinVal As Single, MaxVal As Single
        Dim NIRIdx As Integer, ColorIdx As Integer
        'Determine the band dimensions
        Dim XResRatio As Double = tmpRasterOb.XResolution / _ImageExtractionResolution
        Dim YResRatio As Double = tmpRasterOb.YResolution / _ImageExtractionResolution
        Dim PixWidth As Integer = Convert.ToInt32((LowerRightX - UpperLeftX) / tmpRasterOb.XResolution)
        ' The height uses top minus bottom, so UpperLeftY must be the larger Y for a positive
        ' size.
        Dim PixHeight As Integer = Convert.ToInt32((UpperLeftY - LowerRightY) / tmpRasterOb.YResolution)
        dstW = Convert.ToInt32(PixWidth * XResRatio)
        dstH = Convert.ToInt32(PixHeight * YResRatio)

        ExtractRectangle.X = 0
        ExtractRectangle.Y = 0
        ExtractRectangle.Width = dstW
        ExtractRectangle.Height = dstH
        ulpx = tmpRasterOb.XPixLocFromWorldCoord(UpperLeftX)
        ulpy = tmpRasterOb.YPixLocFromWorldCoord(UpperLeftY)
        lrpx = tmpRasterOb.XPixLocFromWorldCoord(LowerRightX)
        lrpy = tmpRasterOb.YPixLocFromWorldCoord(LowerRightY)
        ' The temporary bitmap keeps the source pixel format, which decides how NDVICreate reads
        ' its bytes.
        TmpBmp = New Bitmap(dstW, dstH, tmpRasterOb.emBitmap.PixelFormat)
        BmpGraphics = Graphics.FromImage(TmpBmp)
        BmpGraphics.InterpolationMode = ResampleMode
        ' The source block starting at the upper left pixel, PixWidth by PixHeight, is scaled into
        ' the whole dstW by dstH bitmap with the chosen interpolation mode.
        BmpGraphics.DrawImage(tmpRasterOb.emBitmap, ExtractRectangle, ulpx, ulpy, PixWidth, PixHeight, GraphicsUnit.Pixel)
        BmpGraphics.Dispose()
        'Create a New GISLayer
        NewR = New GK_RasterLayer
        With NewR
            ' The origin snaps to the source pixel edge at ulpx, ulpy. The resolution divided by
            ' the ratio gives the output pixel size, 1 / 2 = 0.5 in the example above.
            .UpperLeftX = tmpRasterOb.UpperLeftX + (ulpx * tmpRasterOb.XResolution)
            .UpperLeftY = tmpRasterOb.UpperLeftY - (ulpy * tmpRasterOb.YResolution)
            .XResolution = tmpRasterOb.XResolution / XResRatio
            .YResolution = tmpRasterOb.YResolution / YResRatio
            ' The lower right corner follows from the output size, so it agrees with the pixel
            ' count rather than with LowerRightX and LowerRightY.
            .LowerRightX = .UpperLeftX + (dstW * .XResolution)
            .LowerRightY = .UpperLeftY - (dstH * .YResolution)
            .CenterX = .UpperLeftX + ((.LowerRightX - .UpperLeftX) / 2)
            .CenterY = .UpperLeftY - ((.UpperLeftY - .LowerRightY) / 2)
            .ImgUTMZone = Convert.ToInt16(mUTMZone)
            .PCSType = tmpRasterOb.PCSType
            .Visible = True
            .IsDirty = True
        End With
        ' The value grid is sized to the resampled bitmap, because NDVICreate writes one value per
        ' output pixel at (x, y).
        Dim tmpArray(dstW - 1, dstH - 1) As Single
        'Perform Extraction Task for raster set

        Select Case _ImageExtractionType
            Case Structures.ImageExtractionType.NDVIR
                ' BandData names the red, green and blue channels in that order, while each pixel
                ' holds them as blue, green, red bytes (or words), so position p is offset 2 - p
                ' and a missing name gives 3. Array.IndexOf compares case-sensitively even under
                ' Option Compare Text, and a Nothing BandData throws ArgumentNullException.
                NIRIdx = 2 - Array.IndexOf(tmpRasterOb.BandData, "NIR")
                ColorIdx = 2 - Array.IndexOf(tmpRasterOb.BandData, "RED")
                ' An offset above 2 means Array.IndexOf returned -1. Example: BandData NIR, RED,
                ' GREEN gives NIR offset 2 and RED offset 1.
                If NIRIdx > 2 Or ColorIdx > 2 Then
                    ' Assigning to the function name sets the return value. Nothing else runs
                    ' after the Select, so the caller gets this message instead of a layer name.
                    ExtractRasterFromRGBBitmap = "Extract Failed Improper Channel Selection For NDVI RED"
                    TmpBmp.Dispose()
                Else
                    NewR.Units = "NDVI-Red"
                    NewR.CanGetValue = True
                    ' NDVICreate fills tmpArray and returns the 8-bit image. MinVal and MaxVal
                    ' come back by reference and are passed to CalcImageValueArray.
                    NewR.emBitmap = NDVICreate(TmpBmp, MinVal, MaxVal, NIRIdx, ColorIdx, tmpArray)
                    TmpBmp.Dispose()
                    NewR.RasterVals = tmpArray
                    NewR.RasterHeight = NewR.emBitmap.Height
                    NewR.RasterWidth = NewR.emBitmap.Width
                    NewR.DecimalPrecision = 1
                    NewR.Index = RasterCollection.Count + 1
                    NewR.LayerName = NewLayerName
                    NewR.BandCount = 1
                    With NewR
                        .BandOrder(0) = 1
                        .BandOrder(1) = 0
                        .BandOrder(2) = 0
                    End With
                    NewR.CalcImageValueArray(MinVal, MaxVal)
                    ' The layer is added hidden, overriding the Visible set in the With block
                    ' above.
                    NewR.Visible = False
                    NewR.IsDirty = True
                    RasterCollection.Add(NewR)
                    ' The NDVI-Red layer gets the default colour table. The NDVI-Green branch
                    ' loads no palette but raises NewTempImageCreated.
                    LoadColorPalette(mDefColorTable, NewR.LayerName)
                    RaiseEvent LayerAdded(NewR.LayerName)

                    DrawMap()
                    Return NewR.LayerName
                End If
            Case Structures.ImageExtractionType.NDVIG
                'Calc Vegetation Index
                NIRIdx = 2 - Array.IndexOf(tmpRasterOb.BandData, "NIR")
                ColorIdx = 2 - Array.IndexOf(tmpRasterOb.BandData, "GREEN")
                If NIRIdx > 2 Or ColorIdx > 2 Then
                    ExtractRasterFromRGBBitmap = "Extract Failed Improper Channel Selection For NDVI Green"
                    TmpBmp.Dispose()
                Else
                    NewR.Units = "NDVI-Green"
                    NewR.CanGetValue = True
                    NewR.emBitmap = NDVICreate(TmpBmp, MinVal, MaxVal, NIRIdx, ColorIdx, tmpArray)
                    TmpBmp.Dispose()
                    NewR.RasterVals = tmpArray
                    NewR.RasterHeight = NewR.emBitmap.Height
                    NewR.RasterWidth = NewR.emBitmap.Width
                    NewR.DecimalPrecision = 1
                    NewR.Index = RasterCollection.Count + 1
                    NewR.LayerName = NewLayerName
                    NewR.BandCount = 1
                    With NewR
                        .BandOrder(0) = 1
                        .BandOrder(1) = 0
                        .BandOrder(2) = 0
                    End With
                    NewR.CalcImageValueArray(MinVal, MaxVal)
                    NewR.Visible = False
                    NewR.IsDirty = True
                    RasterCollection.Add(NewR)
                    RaiseEvent LayerAdded(NewR.LayerName)
                    RaiseEvent NewTempImageCreated(NewR.LayerName)

                    DrawMap()

                    Return NewR.LayerName
                End If
            ' The resampled bitmap becomes the layer's image, so TmpBmp is not disposed in this
            ' branch.
            Case Structures.ImageExtractionType.RGB
                'Create a New EMGray file based on first of three data layers and copy extracted colors
                Select Case tmpRasterOb.BandCount
                    Case 3
                        NIRIdx = 2
                        ColorIdx = 0
                    Case 7
                        NIRIdx = 1
                        ColorIdx = 0
                End Select
                NewR.Units = ""
                NewR.CanGetValue = False
                NewR.emBitmap = TmpBmp
                NewR.RasterHeight = NewR.emBitmap.Height
                NewR.RasterWidth = NewR.emBitmap.Width
                NewR.DecimalPrecision = 0
                NewR.Index = RasterCollection.Count + 1
                NewR.LayerName = NewLayerName
                NewR.BandCount = 3
                With NewR
                    ' The source's band order is copied, so the three channels display as they did
                    ' in the source layer.
                    .BandOrder(0) = tmpRasterOb.BandOrder(0)
                    .BandOrder(1) = tmpRasterOb.BandOrder(1)
                    .BandOrder(2) = tmpRasterOb.BandOrder(2)

                    .Visible = False
                    .IsDirty = True
                End With
                NewR.LowPass5x5OnGridData(False, True)
                RasterCollection.Add(NewR)
                RaiseEvent LayerAdded(NewR.LayerName)
                RaiseEvent NewTempImageCreated(NewR.LayerName)

                DrawMap()
                Return NewR.LayerName
            ' Any other extraction type discards the resampled bitmap and only repaints the map
            ' picture.
            Case Else
                TmpBmp.Dispose()
                MapPicture.Invalidate()
                Return Nothing

        End Select
    End Function


    ''' <summary>
    ''' Computes (NIR - colour) / (NIR + colour) * 100 per pixel into OutArray, a range of -100 to
    ''' 100, and returns an 8-bit gray image of those values scaled between the reported MinVal and
    ''' MaxVal. The offsets select channels within a pixel. Only 24bpp RGB, 32bpp ARGB and 48bpp RGB
    ''' inputs are read.
    ''' </summary>
    Private Function NDVICreate(ByVal InBMP As Bitmap, ByRef MinVal As Single, ByRef MaxVal As Single, ByVal NIROffset As Integer, ByVal ColorOffset As Integer, ByRef OutArray(,) As Single, Optional ByVal MaskBitmap As Bitmap = Nothing) As Bitmap
        'Takes the Red Input Image and the Color Input Image and produces and NDVI Greyscale file checks vegetation Index to enhance color Index
        Dim RedOut As Single, NIROut As Single
        Dim indxY As Integer, indxX As Integer
        Dim OutBMP As New Bitmap(InBMP.Width, InBMP.Height, Drawing.Imaging.PixelFormat.Format8bppIndexed)
        Dim Offset As Integer, MaskGreenOffset As Integer
        Dim InData As Drawing.Imaging.BitmapData, OutData As Drawing.Imaging.BitmapData
        Dim RawBytes() As Byte, OutRawBytes() As Byte
        Dim OutByte As Byte
        CommonFunctions.ShowProgress("Calculating NDVI", MapPicture)
        Dim tmpVal As Single, scale As Double, OutVal As Double
        ' The extremes start at the opposite infinities, so the first valid value sets both. If no
        ' pixel is valid they stay infinite.
        MaxVal = System.Single.NegativeInfinity
        MinVal = System.Single.PositiveInfinity

        Dim MaskBits As Drawing.Imaging.BitmapData = Nothing
        Dim MaskdValsbytes() As Byte = Nothing
        If Not MaskBitmap Is Nothing Then
            ' The mask is read as 24-bit RGB. A pixel whose green byte is 0 is treated as empty.
            MaskBits = MaskBitmap.LockBits(New Rectangle(0, 0, MaskBitmap.Width, MaskBitmap.Height), Drawing.Imaging.ImageLockMode.ReadWrite, Drawing.Imaging.PixelFormat.Format24bppRgb)
            Dim PtrMask As IntPtr = MaskBits.Scan0
            Dim ByteCountMask As Integer = MaskBits.Stride * MaskBits.Height
            ReDim MaskdValsbytes(ByteCountMask - 1)
            System.Runtime.InteropServices.Marshal.Copy(PtrMask, MaskdValsbytes, 0, ByteCountMask)
        End If

        Select Case InBMP.PixelFormat
            Case Drawing.Imaging.PixelFormat.Format24bppRgb
                InData = InBMP.LockBits(New Rectangle(0, 0, InBMP.Width, InBMP.Height), Drawing.Imaging.ImageLockMode.ReadWrite, Drawing.Imaging.PixelFormat.Format24bppRgb)
                Dim Ptr As IntPtr = InData.Scan0
                Dim ByteCount As Integer = InData.Stride * InData.Height
                ReDim RawBytes(ByteCount - 1)
                System.Runtime.InteropServices.Marshal.Copy(Ptr, RawBytes, 0, ByteCount)
                For indxY = 0 To InBMP.Height - 1
                    For indxX = 0 To InBMP.Width - 1
                        ' A 24-bit pixel is 3 bytes, blue, green, red. Example: offset 2 reads the
                        ' red byte.
                        Offset = (indxY * InData.Stride) + (indxX * 3)
                        RedOut = RawBytes(Offset + ColorOffset) 'Red is contained in Red Band
                        NIROut = RawBytes(Offset + NIROffset) 'NIR Band
                        If MaskBitmap Is Nothing Then
                            Offset = (indxY * InData.Stride) + (indxX * 3)
                            RedOut = RawBytes(Offset + ColorOffset) 'Red is contained in Red Band
                            NIROut = RawBytes(Offset + NIROffset) 'NIR Band
                        Else
                            MaskGreenOffset = indxY * MaskBits.Stride + (indxX * 3) + 1 'plus one for green band
                            If (MaskdValsbytes(MaskGreenOffset) = 0) Then
                                NIROut = 0
                                RedOut = 0
                            End If
                        End If
                        ' A pixel with both channels at 0, or masked out, gets SingleNullVal and
                        ' is left out of MinVal and MaxVal. This also avoids dividing by zero.
                        If NIROut = 0 And RedOut = 0 Then
                            tmpVal = SingleNullVal
                        Else
                            ' Example: NIR 200 and colour 50 give 150 / 250 = 0.6, stored as 60.
                            tmpVal = (NIROut - RedOut) / (NIROut + RedOut)
                            tmpVal *= 100
                            If tmpVal > MaxVal Then MaxVal = tmpVal
                            If tmpVal < MinVal Then MinVal = tmpVal
                        End If
                        OutArray(indxX, indxY) = tmpVal
                    Next
                    ' Progress is reported per row as a percentage, and DoEvents lets the progress
                    ' form repaint during the loop.
                    CommonFunctions.prgFrm.ProgressBar1.Value = Convert.ToInt32(((indxY / InBMP.Height) * 100))
                    Application.DoEvents()
                Next
                '-Use the Output Array and Recalibrate back to 0-255 and pad in the eight bit Grey scale Bitmap.
                InBMP.UnlockBits(InData)

            Case PixelFormat.Format32bppArgb
                InData = InBMP.LockBits(New Rectangle(0, 0, InBMP.Width, InBMP.Height), Drawing.Imaging.ImageLockMode.ReadWrite, Drawing.Imaging.PixelFormat.Format32bppArgb)
                Dim Ptr As IntPtr = InData.Scan0
                Dim ByteCount As Integer = InData.Stride * InData.Height
                ReDim RawBytes(ByteCount - 1)
                System.Runtime.InteropServices.Marshal.Copy(Ptr, RawBytes, 0, ByteCount)
                For indxY = 0 To InBMP.Height - 1
                    For indxX = 0 To InBMP.Width - 1
                        ' A 32-bit pixel is 4 bytes, so the offsets 0 to 2 reach the blue, green
                        ' and red bytes before alpha.
                        Offset = (indxY * InData.Stride) + (indxX * 4)
                        RedOut = RawBytes(Offset + ColorOffset) 'Red is contained in Red Band
                        NIROut = RawBytes(Offset + NIROffset) 'NIR Band
                        If MaskBitmap Is Nothing Then
                            Offset = (indxY * InData.Stride) + (indxX * 4)
                            RedOut = RawBytes(Offset + ColorOffset) 'Red is contained in Red Band
                            NIROut = RawBytes(Offset + NIROffset) 'NIR Band
                        Else
                            MaskGreenOffset = indxY * MaskBits.Stride + (indxX * 3) + 1 'plus one for green band
                            If (MaskdValsbytes(MaskGreenOffset) = 0) Then
                                NIROut = 0
                                RedOut = 0
                            End If
                        End If
                        If NIROut = 0 And RedOut = 0 Then
                            tmpVal = SingleNullVal
                        Else
                            tmpVal = (NIROut - RedOut) / (NIROut + RedOut)
                            tmpVal *= 100
                            If tmpVal > MaxVal Then MaxVal = tmpVal
                            If tmpVal < MinVal Then MinVal = tmpVal
                        End If
                        OutArray(indxX, indxY) = tmpVal
                    Next
                    CommonFunctions.prgFrm.ProgressBar1.Value = Convert.ToInt32(((indxY / InBMP.Height) * 100))
                    Application.DoEvents()
                Next
                '-Use the Output Array and Recalibrate back to 0-255 and pad in the eight bit Grey scale Bitmap.
                InBMP.UnlockBits(InData)
            Case PixelFormat.Format48bppRgb
                InData = InBMP.LockBits(New Rectangle(0, 0, InBMP.Width, InBMP.Height), Drawing.Imaging.ImageLockMode.ReadWrite, Drawing.Imaging.PixelFormat.Format48bppRgb)
                Dim Ptr As IntPtr = InData.Scan0
                ' The 48-bit data is copied as 16-bit words, with Stride / 2 words per row and 3
                ' words per pixel.
                Dim Words As Integer = CInt((InData.Stride / 2) * InData.Height)
                Dim RawWords(Words - 1) As Short
                Marshal.Copy(Ptr, RawWords, 0, Words)
                For indxY = 0 To InBMP.Height - 1
                    For indxX = 0 To InBMP.Width - 1
                        Offset = (indxY * (InData.Stride \ 2)) + (indxX * 3)  'bytes per pixel is 6 bytes for 16bit images
                        RedOut = RawWords(Offset + ColorOffset) 'Red is contained in Red Band
                        NIROut = RawWords(Offset + NIROffset) 'NIR Band 24, 16 Bit words encode each pixel
                        If MaskBitmap Is Nothing Then
                            Offset = (indxY * (InData.Stride \ 2)) + (indxX * 3)  'bytes per pixel is 6 bytes for 16bit images
                            RedOut = RawWords(Offset + ColorOffset) 'Red is contained in Red Band
                            NIROut = RawWords(Offset + NIROffset) 'NIR Band 24, 16 Bit words encode each pixel
                        Else
                            MaskGreenOffset = indxY * MaskBits.Stride + (indxX * 3) + 1 'plus one for green band
                            If (MaskdValsbytes(MaskGreenOffset) = 0) Then
                                NIROut = 0
                                RedOut = 0
                            End If
                        End If
                        If NIROut = 0 And RedOut = 0 Then
                            tmpVal = SingleNullVal
                        Else
                            tmpVal = (NIROut - RedOut) / (NIROut + RedOut)
                            tmpVal *= 100
                            If tmpVal > MaxVal Then MaxVal = tmpVal
                            If tmpVal < MinVal Then MinVal = tmpVal
                        End If
                        OutArray(indxX, indxY) = tmpVal
                    Next
                    CommonFunctions.prgFrm.ProgressBar1.Value = Convert.ToInt32(((indxY / InBMP.Height) * 100))
                    Application.DoEvents()
                Next
                '-Use the Output Array and Recalibrate back to 0-255 and pad in the eight bit Grey scale Bitmap.
                InBMP.UnlockBits(InData)
        End Select

        CommonFunctions.CloseProgress()
        'Create 8 Bit Greyscale bitmap output file
        If Not MaskBitmap Is Nothing Then
            MaskBitmap.UnlockBits(MaskBits)
        End If
        ' The output bitmap is locked as 8bpp, one byte per pixel, with each row starting at a
        ' multiple of Stride.
        OutData = OutBMP.LockBits(New Rectangle(0, 0, OutBMP.Width, OutBMP.Height), Drawing.Imaging.ImageLockMode.ReadWrite, Drawing.Imaging.PixelFormat.Format8bppIndexed)
        ' Palette returns a copy, so the gray ramp takes effect only when it is assigned back.
        Dim outPalette As ColorPalette = OutBMP.Palette
        Dim outPtr As IntPtr = OutData.Scan0
        Dim outByteCount As Integer = OutData.Stride * OutData.Height
        ReDim OutRawBytes(outByteCount - 1)
        Marshal.Copy(outPtr, OutRawBytes, 0, outByteCount)
        For indxX = 0 To 255
            outPalette.Entries(indxX) = System.Drawing.Color.FromArgb(indxX, indxX, indxX)
        Next
        outPalette.Entries(255) = Drawing.Color.FromArgb(255, 255, 255)
        OutBMP.Palette = outPalette
        ' Dividing the range by 254 maps valid values to 0 through 254. Example: MinVal -20,
        ' MaxVal 80 and value 30 give 50 / (100 / 254), about 127.
        scale = (MaxVal - MinVal) / 254
        ' A zero scale, where every valid value is equal, or an infinite one, where no value was
        ' valid, leaves the locked pixel bytes unchanged.
        If scale <> 0 AndAlso Not Double.IsInfinity(scale) Then
            For indxY = 0 To InBMP.Height - 1
                For indxX = 0 To InBMP.Width - 1
                    OutVal = OutArray(indxX, indxY)
                    ' Null cells are written as ByteNullVal instead of a scaled value.
                    If OutVal = SingleNullVal Then
                        OutByte = ByteNullVal
                        Offset = indxY * OutData.Stride + indxX
                        OutRawBytes(Offset) = OutByte
                    Else
                        If OutVal > MaxVal Then OutVal = MaxVal
                        If OutVal < MinVal Then OutVal = MinVal
                        ' Convert.ToByte rounds to the nearest byte, with halves going to the even
                        ' number.
                        OutByte = Convert.ToByte((OutVal - MinVal) / scale)
                        Offset = indxY * OutData.Stride + indxX
                        OutRawBytes(Offset) = OutByte
                    End If
                Next
            Next
        End If
        ' Pixel bytes are written back into the locked buffer before UnlockBits, otherwise the
        ' image would not change.
        Marshal.Copy(OutRawBytes, 0, outPtr, outByteCount)
        OutBMP.UnlockBits(OutData)
        Return OutBMP
    End Function

#End Region

#End Region

End Class
