' Loads TIFF rasters through LibTiff.Net into System.Drawing bitmaps, merges separate single-band
' TIFFs into one interleaved image, and reads GeoTIFF georeferencing tags. ReadTif reads the
' photometric interpretation, samples per pixel and bits per sample, then hands the open Tiff to
' one of the private loaders. Those loaders fill the bitmap row by row, or one band of tiles at a
' time, through LockBits and raise ProgressReport as they go. The merge methods take the band
' files in a fixed order and stage interleaved rows in a temporary file or in the target bitmap
' itself; each later band reads a row back, fills its own slot and writes the row again.
' ReadGeoTiffTags fills the private geo fields that the read-only properties return, so those
' properties hold values only after it has run. TagExtender is a shared LibTiff.Net tag extender
' that defines the four GeoTIFF tags and then calls any parent extender.
Imports System.Drawing
Imports System.Drawing.Bitmap
Imports System.Drawing.Imaging
Imports BitMiracle.LibTiff.Classic
Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' An instance carries the georeferencing from its latest ReadGeoTiffTags call; until then the
''' numeric properties return 0 and CurrASCIIProjection returns Nothing.
''' </summary>
Public Class imgLibTiffDotNet


    ''' <summary>
    ''' Text of the GeoASCIIParams tag; ReadGeoTiffTags leaves it unchanged when the tag is absent.
    ''' </summary>
    Private _CurrASCIIProjection As String
    ''' <summary>
    ''' Taken from index 27 of the GeoKeyDirectory values by ReadGeoTiffTags.
    ''' </summary>
    Private _EPSG As Integer
    ''' <summary>
    ''' Set by ReadGeoTiffTags from the width and length tags of the image it reads.
    ''' </summary>
    Private _ImageWidth As Integer
    Private _ImageHeight As Integer
    ''' <summary>
    ''' Model X and Y of the tie point, indices 3 and 4 of the six-value ModelTiepoint tag (I, J, K,
    ''' X, Y, Z).
    ''' </summary>
    Private _XTiePoint As Double
    Private _YTiePoint As Double
    ''' <summary>
    ''' First two values of the three-value ModelPixelScale tag: the model size of one pixel along X
    ''' and along Y.
    ''' </summary>
    Private _XResolution As Double
    Private _YResolution As Double

    ''' <summary>
    ''' Extender that was in place before TagExtender; when it is not Nothing, TagExtender calls it
    ''' after merging its own fields, so the chain of extenders is kept.
    ''' </summary>
    Private Shared m_parentExtender As Tiff.TiffExtendProc

    ''' <summary>
    ''' Short names for the four GeoTIFF tags; TagExtender defines their types and counts, and the
    ''' read, copy and merge code looks them up by these names.
    ''' </summary>
    Private Const TIFFTAG_PIXSCALE As TiffTag = TiffTag.GEOTIFF_MODELPIXELSCALETAG
    Private Const TIFFTAG_TIEPOINT As TiffTag = TiffTag.GEOTIFF_MODELTIEPOINTTAG
    Private Const TIFFTAG_GEOKEYS As TiffTag = TiffTag.GEOTIFF_GEOKEYDIRECTORYTAG
    Private Const TIFFTAG_GEOASCII As TiffTag = TiffTag.GEOTIFF_GEOASCIIPARAMSTAG

    ''' <summary>
    ''' Each property below returns the value stored by the latest ReadGeoTiffTags call on this
    ''' instance.
    ''' </summary>
    Public ReadOnly Property EPSGCode() As Integer
        Get
            Return (_EPSG)
        End Get
    End Property

    Public ReadOnly Property CurrASCIIProjection() As String
        Get
            Return (_CurrASCIIProjection)
        End Get
    End Property

    Public ReadOnly Property XTiePoint() As Double
        Get
            Return (_XTiePoint)
        End Get
    End Property

    Public ReadOnly Property YTiePoint() As Double
        Get
            Return (_YTiePoint)
        End Get
    End Property

    Public ReadOnly Property XResolution() As Double
        Get
            Return (_XResolution)
        End Get
    End Property

    Public ReadOnly Property YResolution() As Double
        Get
            Return (_YResolution)
        End Get
    End Property

    ''' <summary>
    ''' Raised with a task label and a percentage during loading and merging; the loaders end with
    ''' an empty label and 0. The Application.DoEvents calls after several raises give a handler on
    ''' the UI thread the chance to repaint.
    ''' </summary>
    Public Event ProgressReport(ByVal Task As String, ByVal PercentComplete As Single)

    ''' <summary>
    ''' Returns Nothing for any combination of photometric, samples per pixel and bits per sample
    ''' that no branch returns from, and whenever the chosen loader returns Nothing. A missing
    ''' photometric, samples or bits tag makes GetField return Nothing, and indexing it throws.
    ''' </summary>
    Public Function ReadTif(ByVal TifFileName As String) As System.Drawing.Image
        Dim PhotometricInterp As Integer
        'raise read events
        RaiseEvent ProgressReport("Initializing Tiff", 0)
        ' Lets the message loop run so a handler that updates a window can show the first report
        ' before the blocking read starts.
        Application.DoEvents()

        Dim Tif As Tiff = Tiff.Open(TifFileName, "r")

        ' Find the photometric interpretation of the image
        Dim Tag_Interp As TiffTag = TiffTag.PHOTOMETRIC
        ' GetField returns an array of FieldValue, and element 0 holds the tag's single value.
        ' Under the TIFF standard, 1 means min-is-black grayscale and 2 means RGB.
        PhotometricInterp = Tif.GetField(Tag_Interp)(0).ToInt()

        '###################################################################################
        'decide how to handle the photometric according to interp Groups 1 and 2
        Select Case PhotometricInterp
            Case 1 'grayscale image with black at 0 and white at 255
                ' A min-is-black file with three samples per pixel is still passed to the RGB
                ' loaders, which read its samples as R, G and B.
                Dim Tag_Sample As TiffTag = TiffTag.SAMPLESPERPIXEL
                Dim SamplesperPixel As Integer
                SamplesperPixel = Tif.GetField(Tag_Sample)(0).ToInt
                Dim Tag_BitsPerSample As TiffTag = TiffTag.BITSPERSAMPLE
                Dim BitsPerSample As Integer
                BitsPerSample = Tif.GetField(Tag_BitsPerSample)(0).ToInt
                Select Case SamplesperPixel
                    Case 1
                        Select Case BitsPerSample
                            Case 8
                            Case 16
                            Case 32
                                ' A single 32-bit sample is treated as a float and stretched to
                                ' 8-bit indexed grey.
                                Return Load32BitFloatPointAs8BitGrayscale(Tif)
                        End Select
                    Case 3
                        Select Case BitsPerSample
                            Case 8
                                ' Each loader reads all the pixel data it needs before it returns,
                                ' so the file can be closed before the bitmap is handed back.
                                Dim RGBImage As Bitmap = Load24BitRGB(Tif)
                                Tif.Close()
                                Return RGBImage
                            Case 16
                                Dim RGBImage As Bitmap = Load48BitRGB(Tif)
                                Tif.Close()
                                Return RGBImage
                        End Select
                End Select


            Case 2 'RGB image
                Dim Tag_Sample As TiffTag = TiffTag.SAMPLESPERPIXEL
                Dim SamplesperPixel As Integer
                SamplesperPixel = Tif.GetField(Tag_Sample)(0).ToInt
                Dim Tag_BitsPerSample As TiffTag = TiffTag.BITSPERSAMPLE
                Dim BitsPerSample As Integer
                BitsPerSample = Tif.GetField(Tag_BitsPerSample)(0).ToInt
                Select Case SamplesperPixel
                    Case 5

                    Case 3
                        Select Case BitsPerSample
                            Case 8
                                Dim RGBImage As Bitmap = Load24BitRGB(Tif)
                                Tif.Close()
                                Return RGBImage
                            Case 16
                                Dim RGBImage As Bitmap = Load48BitRGB(Tif)
                                Tif.Close()
                                Return RGBImage
                        End Select
                    Case 4
                        Select Case BitsPerSample
                            Case 8
                                ' Four 8-bit samples go through LibTiff.Net's RGBA reader, which
                                ' produces packed pixels whatever the file layout.
                                Dim RGBAImage As Bitmap = Load32BitRGBA(Tif, {4, 3, 2, 1})
                                Tif.Close()
                                Return RGBAImage
                            Case 16
                                ' Four 16-bit samples become a 48bpp bitmap, and the fourth sample
                                ' is not carried over.
                                Dim RGBAImage As Bitmap = Load64BitRGBA(Tif)
                                Tif.Close()
                                Return RGBAImage
                        End Select
                End Select
        End Select
        '###################################################################################

        Return (Nothing)
    End Function

    ''' <summary>
    ''' Copies contiguous 8-bit RGB scanlines into a 24bpp bitmap one row at a time, locking only
    ''' that row so the managed buffer is one stride long. GDI+ keeps 24bpp pixels in memory as B,
    ''' G, R, so each triple is written reversed.
    ''' </summary>
    Private Function Load24BitRGB(ByVal Tif As Tiff) As Bitmap
        Dim width, height As Integer


        width = Tif.GetField(TiffTag.IMAGEWIDTH)(0).ToInt
        height = Tif.GetField(TiffTag.IMAGELENGTH)(0).ToInt
        ' Bytes per decoded row; for three contiguous 8-bit samples this is width × 3, e.g. 300
        ' for a 100-pixel row.
        Dim bufferSize As Integer = Tif.ScanlineSize()
        Dim bmp As New Bitmap(width, height, Imaging.PixelFormat.Format24bppRgb)
        Dim bits(), buffer(bufferSize - 1) As Byte
        For i As Integer = 0 To height - 1
            ' Read the image data, which will be clamped to 0-255 for our purposes
            Tif.ReadScanline(buffer, i)
            ' Locks just row i, so Scan0 points at the start of that row.
            Dim rect As New Rectangle(0, i, bmp.Width, 1)
            Dim bmData As BitmapData = bmp.LockBits(rect, _
                ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
            ' One locked row: bits is one stride long and comes back zeroed from ReDim, so the
            ' padding after width × 3 bytes is written as 0. For width 5 the row uses 15 bytes and
            ' the stride is 16.
            ReDim bits(bmData.Stride * bmData.Height - 1)
            Dim padding As Integer = bmp.Width
            Dim sl As Integer = 0
            For j As Integer = 0 To bmp.Width - 1
                ' Pixel j starts at byte j × 3 of the scanline, and its R, G, B are stored as B,
                ' G, R; pixel 2 reads bytes 8, 7, 6.
                bits(sl) = buffer(j * 3 + 2)
                bits(sl + 1) = buffer(j * 3 + 1)
                bits(sl + 2) = buffer(j * 3)
                sl += 3
            Next
            ' Copies the whole stride-long row into the locked memory, padding included, before
            ' the row is unlocked.
            System.Runtime.InteropServices.Marshal.Copy(bits, 0, bmData.Scan0, bits.Length)
            ' Each row is unlocked before the next LockBits, because a bitmap accepts only one
            ' lock at a time.
            bmp.UnlockBits(bmData)
            ' Reports every 100th row; with 1200 rows, row 300 reports 25 percent. VB's / divides
            ' as floating point, so the percentage is not truncated.
            If i Mod 100 = 0 Then
                RaiseEvent ProgressReport("Loading Tif", i / height * 100)
            End If
        Next

        ' An empty label with 0 tells listeners the load has ended.
        RaiseEvent ProgressReport("", 0)
        Return (bmp)

    End Function

    ''' <summary>
    ''' ReadRGBAImage decodes the whole image into one packed Integer per pixel. Each raster row is
    ''' then split into bytes and copied into a 32bpp bitmap one locked row at a time.
    ''' </summary>
    Private Function Load32BitRGBA(ByVal tif As Tiff, ByVal BandOrder As Integer()) As Bitmap

        Dim width, height As Integer


        width = tif.GetField(TiffTag.IMAGEWIDTH)(0).ToInt
        height = tif.GetField(TiffTag.IMAGELENGTH)(0).ToInt

        ' One Integer per pixel, width × height of them, which is the size ReadRGBAImage fills for
        ' the full image.
        Dim raster(height * width - 1) As Integer
        ' On failure the user sees a message box and ReadTif receives Nothing.
        If (Not tif.ReadRGBAImage(width, height, raster)) Then
            MessageBox.Show("Could not read image")
            Return Nothing
        End If
        ' Format32bppRgb keeps four bytes per pixel, but GDI+ does not treat the fourth byte as
        ' alpha, so transparency does not show when the bitmap is drawn.
        Dim bmp As New Bitmap(width, height, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
        Dim bits() As Byte
        For i As Integer = 0 To height - 1
            ' Read the image data, which will be clamped to 0-255 for our purposes
            Dim rasterLineNum As Integer = height - i - 1
            Dim rect As New Rectangle(0, rasterLineNum, bmp.Width, 1)
            Dim bmData As BitmapData = bmp.LockBits(rect, _
                ImageLockMode.ReadWrite, Imaging.PixelFormat.Format32bppRgb)
            ReDim bits(bmData.Stride * bmData.Height - 1)
            Dim rasval As Integer
            ' Index of the first pixel of raster row i in the flat array; row 2 of a 50-wide image
            ' starts at 100.
            Dim ra_indx As Integer = i * bmp.Width
            Dim sl As Integer = 0
            Dim ByteArray() As Byte
            For j As Integer = 0 To bmp.Width - 1
                rasval = raster(ra_indx)
                ' The packed value holds R in its lowest byte, then G, B and A. BitConverter gives
                ' bytes lowest first on little-endian machines, so there ByteArray is R, G, B, A.
                ByteArray = IntegerToRGBAVal(rasval)
                ra_indx += 1
                ' GDI+ lays out 32bpp pixels as B, G, R and then the fourth byte, so byte 2 (blue)
                ' goes to the first position and byte 0 (red) to the third.
                bits(sl) = ByteArray(2) 'Red
                bits(sl + 1) = ByteArray(1) 'Green
                bits(sl + 2) = ByteArray(0) 'Blue
                bits(sl + 3) = ByteArray(3) 'Alpha
                sl += 4
            Next

            System.Runtime.InteropServices.Marshal.Copy(bits, 0, bmData.Scan0, bits.Length)

            bmp.UnlockBits(bmData)

            If i Mod 100 = 0 Then
                RaiseEvent ProgressReport("Loading Tif", i / height * 100)
            End If


        Next

        RaiseEvent ProgressReport("", 0)
        Return (bmp)

    End Function
    ''' <summary>
    ''' Splits the packed pixel into its four bytes in machine order; on a little-endian machine
    ''' &amp;H80112233 gives &amp;H33, &amp;H22, &amp;H11, &amp;H80.
    ''' </summary>
    Private Function IntegerToRGBAVal(ByVal IntegerIn As Integer) As Byte()
        Return BitConverter.GetBytes(IntegerIn)
    End Function
    ''' <summary>
    ''' Reduces 16-bit RGB scanlines to a 24bpp bitmap by scaling each sample to 0–255 and writing
    ''' each triple in B, G, R order, one locked row at a time.
    ''' </summary>
    Private Function Load48BitRGB(ByVal Tif As Tiff) As Bitmap
        Dim Width, Height As Integer

        Width = Tif.GetField(TiffTag.IMAGEWIDTH)(0).ToInt
        Height = Tif.GetField(TiffTag.IMAGELENGTH)(0).ToInt

        Dim bufferSize As Integer = Tif.ScanlineSize()
        Dim bmp As New Bitmap(Width, Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        Dim bits(), buffer(bufferSize - 1) As Byte
        For i As Integer = 0 To Height - 1
            ' Read the image data, which will be clamped to 0-255 for our purposes
            Dim rimage() As Short
            Tif.ReadScanline(buffer, i)

            ' Reinterprets the row's bytes as signed Shorts of two bytes each, so a 100-pixel row
            ' of 600 bytes gives 300 values, three per pixel.
            rimage = Tiff.ByteArrayToShorts(buffer, 0, buffer.Count)


            Dim rect As New Rectangle(0, i, bmp.Width, 1)

            Dim bmData As BitmapData = bmp.LockBits(rect, _
                ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)

            ' Only one row is locked, so one stride of bytes is enough, and ReDim zeroes the
            ' padding on every row.
            ReDim bits(bmData.Stride - 1)


            For j As Integer = 0 To bmp.Width - 1
                ' The Shorts hold unsigned samples, so And &HFFFF turns -25536 back into 40000. A
                ' value that cannot convert to Byte throws; the empty Catch leaves the remaining
                ' bytes of that pixel at 0, and the row continues.
                Try
                    ' Scaling by 255/65536: 40000 gives 155.6, stored as 156, and the top value
                    ' 65535 gives 254.996, stored as 255, so an in-range sample never overflows a
                    ' Byte.
                    bits(j * 3) = (rimage(j * 3 + 2) And &HFFFF) / 65536 * 255    ' Blue
                    bits(j * 3 + 1) = (rimage(j * 3 + 1) And &HFFFF) / 65536 * 255 ' Green
                    bits(j * 3 + 2) = (rimage(j * 3) And &HFFFF) / 65536 * 255    ' Red
                Catch ex As Exception
                End Try
            Next

            System.Runtime.InteropServices.Marshal.Copy(bits, 0, bmData.Scan0, bits.Length)

            bmp.UnlockBits(bmData)

            If i Mod 100 = 0 Then
                RaiseEvent ProgressReport("Loading Tif", i / Height * 100)
            End If


        Next


        RaiseEvent ProgressReport("", 0)
        Return (bmp)

    End Function

    ''' <summary>
    ''' Converts four 16-bit samples per pixel into a 48bpp bitmap. It keeps 16-bit depth for R, G
    ''' and B and leaves out the fourth sample.
    ''' </summary>
    Private Function Load64BitRGBA(ByVal tif As Tiff) As Bitmap
        Dim Width, Height As Integer


        Width = tif.GetField(TiffTag.IMAGEWIDTH)(0).ToInt
        Height = tif.GetField(TiffTag.IMAGELENGTH)(0).ToInt

        Dim bufferSize As Integer = tif.ScanlineSize

        ' Format48bppRgb stores each pixel as three 16-bit values in B, G, R order, six bytes in
        ' all.
        Dim bmp As New Bitmap(Width, Height, System.Drawing.Imaging.PixelFormat.Format48bppRgb)

        Dim bits(), ScanBuffer(bufferSize - 1) As Byte
        For i As Integer = 0 To Height - 1
            ' Read the image data, which will be clamped to 0-255 for our purposes
            Dim rasushort() As UShort
            tif.ReadScanline(ScanBuffer, i)

            ' Number of 16-bit samples in the scanline; 800 bytes for a 100-pixel row give 400
            ' samples, four per pixel.
            Dim NumCells As Integer = ScanBuffer.Count / 2
            Dim BandStack(NumCells - 1) As UShort

            ' Buffer.BlockCopy copies raw bytes, so each UShort is built from two scanline bytes
            ' in machine byte order.
            Buffer.BlockCopy(ScanBuffer, 0, BandStack, 0, NumCells * 2)

            Dim rect As New Rectangle(0, i, bmp.Width, 1)
            Dim bmData As BitmapData = bmp.LockBits(rect, _
                ImageLockMode.ReadWrite, Imaging.PixelFormat.Format48bppRgb)
            ReDim bits(bmData.Stride - 1)
            ' Holds one locked row as UShorts, stride / 2 of them. A 3-pixel row has 18 bytes of
            ' pixels and a stride of 20, so it needs 10 UShorts, and the last one is padding left
            ' at 0.
            ReDim rasushort(bmData.Stride / 2 - 1)

            ' Pixel rCount reads samples rCount × 4 through rCount × 4 + 2 and writes slots rCount
            ' × 3 through rCount × 3 + 2; pixel 2 reads samples 10, 9, 8 into slots 6, 7, 8.
            For rCount As Integer = 0 To bmp.Width - 1
                ' The row holds R, G, B, A per pixel; the 48bpp row takes B, G, R and no alpha.
                rasushort(rCount * 3) = BandStack(rCount * 4 + 2)
                rasushort(rCount * 3 + 1) = BandStack(rCount * 4 + 1)
                rasushort(rCount * 3 + 2) = BandStack(rCount * 4)

            Next

            ' Turns the UShort row back into stride bytes before the copy into locked memory.
            Buffer.BlockCopy(rasushort, 0, bits, 0, bmData.Stride)
            System.Runtime.InteropServices.Marshal.Copy(bits, 0, bmData.Scan0, bits.Length)

            bmp.UnlockBits(bmData)

            If i Mod 100 = 0 Then
                RaiseEvent ProgressReport("Loading Tif", i / Height * 100)
            End If


        Next


        RaiseEvent ProgressReport("", 0)
        Return (bmp)

    End Function

    ''' <summary>
    ''' Stretches single-sample 32-bit float data to 8-bit indexed grey. The value range comes from
    ''' the histogram min and max in the sidecar file, or its statistics where it holds no histogram; without the
    ''' sidecar, both bounds stay 0.
    ''' </summary>
    Private Function Load32BitFloatPointAs8BitGrayscale(ByVal tif As Tiff) As Bitmap
        Dim width, height As Integer
        Dim RangeMin As Single
        Dim RangeMax As Single

        ' Path.ChangeExtension replaces the extension, so for image a.tif the sidecar looked for
        ' beside it is a.tif.aux.xml.
        Dim archiveFilename As String = Path.ChangeExtension(tif.FileName, ".tif.aux.xml")
        Dim archiveFile As New FileInfo(archiveFilename)
        Dim ArchiveReader As StreamReader
        If archiveFile.Exists Then
            Dim AUXXMLDoc As New PAMDataset
            ' The sidecar is read into PAMDataset with XmlSerializer, so its element names have to
            ' match that class; XML that does not deserialize throws out of this method.
            Dim MySerializer As New XmlSerializer(AUXXMLDoc.GetType)
            ArchiveReader = New StreamReader(archiveFilename)
            AUXXMLDoc = MySerializer.Deserialize(ArchiveReader)
            ArchiveReader.Close()


            'Take the min/max range from the histogram statistics
            If AUXXMLDoc.PAMRasterBand.Histograms IsNot Nothing Then
                RangeMin = Convert.ToSingle(AUXXMLDoc.PAMRasterBand.Histograms.HistItem.HistMin)
                RangeMax = Convert.ToSingle(AUXXMLDoc.PAMRasterBand.Histograms.HistItem.HistMax)
            Else
                ' Without a histogram the band's statistics give the range.
                For Each Item As PAMDatasetPAMRasterBandMDI In AUXXMLDoc.PAMRasterBand.Metadata
                    ' Invariant culture parses the stored text with a dot as decimal separator, so
                    ' 12.5 reads the same under any system locale. Items whose key matches neither
                    ' name are passed over.
                    If Item.key = "STATISTICS_MINIMUM" Then RangeMin = Convert.ToSingle(Item.Value, Globalization.CultureInfo.InvariantCulture)
                    If Item.key = "STATISTICS_MAXIMUM" Then RangeMax = Convert.ToSingle(Item.Value, Globalization.CultureInfo.InvariantCulture)
                Next
            End If
        End If

        Dim DivideValue As Single
        ' Width of the value range, used as the divisor below; with min 10 and max 50 it is 40.
        DivideValue = RangeMax - RangeMin

        width = tif.GetField(TiffTag.IMAGEWIDTH)(0).ToInt
        height = tif.GetField(TiffTag.IMAGELENGTH)(0).ToInt

        ' Indexed 8-bit output: each byte is a palette index, and the grey palette set at the end
        ' makes index n show as grey level n.
        Dim bmp As New Bitmap(width, height, System.Drawing.Imaging.PixelFormat.Format8bppIndexed)
        ' Tiled files are decoded one row of tiles at a time, striped files one scanline at a
        ' time, and both write the same stretched bytes.
        If tif.IsTiled Then

            'Allocate my buffer memory
            Dim TileBuffer(tif.TileSize - 1) As Byte
            Dim PixelBlocks As Integer = tif.NumberOfTiles
            'Set the TileRowNum
            Dim TileRowNum As Integer = tif.TileRowSize / 4 'Divided by 4 to get N of cells
            ' Set TileColNum, this is more of a test
            Dim TileColNum As Integer = (tif.TileSize / 4) / TileRowNum
            'Set the TotalTileRows and TotalTileColumns
            Dim TotalTileColumns As Integer = Math.Ceiling(width / TileRowNum)
            Dim TotalTileRows As Integer = Math.Ceiling(height / TileColNum)

            ' Each pass handles one row of tiles and locks the full-width strip of bitmap rows it
            ' covers.
            For i As Integer = 0 To TotalTileRows - 1
                Dim CurrentPixelY As Integer = i * TileColNum
                Dim rect As Rectangle
                Dim PixelHeight As Integer

                ' The last tile row may reach past the image: with 1000 rows and 256-row tiles the
                ' fourth strip starts at 768 and is locked for 232 rows, not 256.
                If CurrentPixelY + TileColNum > bmp.Height Then
                    PixelHeight = bmp.Height - CurrentPixelY
                    rect = New Rectangle(0, CurrentPixelY, width, PixelHeight)
                Else
                    rect = New Rectangle(0, CurrentPixelY, width, TileColNum)
                    PixelHeight = TileColNum
                End If

                Dim bmData As BitmapData = bmp.LockBits(rect, _
                            ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)



                ' Scan0 of a multi-row lock is the first byte of the strip, and its rows follow
                ' one stride apart.
                Dim ptr As IntPtr = bmData.Scan0
                ' The locked strip is stride × rows bytes, so one buffer of that size can be
                ' filled and then copied in a single call.
                Dim ByteCount As Integer = bmData.Stride * PixelHeight
                Dim RasterData(ByteCount - 1) As Byte


                For b As Integer = 0 To TotalTileColumns - 1
                    Dim RasterBuffer(tif.TileSize - 1) As Byte
                    Dim PixelCount As Integer = tif.TileSize / 4
                    ' ReadTile fetches the whole tile that contains pixel (b × tile width, i ×
                    ' tile height), including the part that lies beyond the image edge.
                    tif.ReadTile(RasterBuffer, 0, b * TileRowNum, i * TileColNum, 0, 0)

                    ' Column in the locked strip where this tile's pixels begin.
                    Dim BytePosX As Integer = TileRowNum * b
                    For j As Integer = 0 To TileColNum - 1
                        ' Tile rows below the image bottom are skipped, so they never index past
                        ' the strip buffer.
                        If (i * TileColNum) + j < bmp.Height Then
                            For k As Integer = 0 To TileRowNum - 1

                                ' Tiles are row-major with 4 bytes per float, so tile pixel (k, j)
                                ' starts at byte (j × tile width + k) × 4.
                                Dim CurrentPixelValue As Single = BitConverter.ToSingle(RasterBuffer, (j * TileRowNum * 4) + k * 4)

                                ' Destination index in the strip: row j starts at j × stride, and
                                ' the pixel sits at column BytePosX + k.
                                Dim BytePosition As Int64 = BytePosX + (j * bmData.Stride) + k
                                ' Right-edge tile columns past the row's stride are dropped; with
                                ' width 1000 and stride 1000, the fourth tile skips every column
                                ' from k = 232 on.
                                If BytePosX + k < bmData.Stride Then
                                    ' Values inside [RangeMin, RangeMax] stretch linearly to
                                    ' 0–255: with range 10 to 50, 30 gives 0.5 × 255 = 127.5,
                                    ' which CByte rounds to the even 128. Anything outside the
                                    ' range is written as 255.
                                    If CurrentPixelValue >= RangeMin And CurrentPixelValue <= RangeMax Then
                                        RasterData(BytePosition) = CByte(((CurrentPixelValue - RangeMin) / DivideValue) * 255)
                                    Else
                                        RasterData(BytePosition) = 255
                                    End If
                                End If
                            Next
                        End If
                    Next
                Next

                Runtime.InteropServices.Marshal.Copy(RasterData, 0, ptr, ByteCount)

                bmp.UnlockBits(bmData)

                ' Progress rises once per tile row; tile row 1 of 4 reports 25.
                Dim ProgressBarVal As Single = (i / TotalTileRows) * 100
                RaiseEvent ProgressReport("Loading TIF", ProgressBarVal)
            Next

        Else
            ' One lock for the whole bitmap: libgdiplus mixes up the rows of an 8-bit bitmap locked a row at a time.
            Dim rect As New Rectangle(0, 0, bmp.Width, bmp.Height)
            Dim bmData As BitmapData = bmp.LockBits(rect, _
                ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)
            For i As Integer = 0 To bmp.Height - 1
                ' Read the image data, which will be clamped to 0-255 for our purposes
                Dim bufferSize As Integer = tif.ScanlineSize
                ' Fresh arrays per row, so each row starts zeroed and its padding bytes stay 0.
                Dim bits(bmData.Stride - 1), buffer(bufferSize - 1) As Byte
                tif.ReadScanline(buffer, i)


                For j As Integer = 0 To bmp.Width - 1

                    ' Float j sits at byte j × 4 of the scanline.
                    Dim CurrentPixelValue As Single = BitConverter.ToSingle(buffer, j * 4)
                    ' As in the tiled branch: one byte a pixel, values outside the range (no data) 255.
                    If CurrentPixelValue >= RangeMin And CurrentPixelValue <= RangeMax Then
                        bits(j) = CByte(((CurrentPixelValue - RangeMin) / DivideValue) * 255)
                    Else
                        bits(j) = 255
                    End If

                Next


                ' The whole bitmap is locked, so row i is reached by offset; row 3 with a
                ' 1000-byte stride starts 3000 bytes past Scan0.
                System.Runtime.InteropServices.Marshal.Copy(bits, 0, bmData.Scan0 + i * bmData.Stride, bits.Length)

            Next
            bmp.UnlockBits(bmData)
        End If

        ' Bitmap.Palette returns a copy; the entries are edited on that copy and take effect only
        ' when it is assigned back below.
        Dim cm As ColorPalette = bmp.Palette
        ' Upper bound of the entries. An 8-bit indexed bitmap has 256 of them, so this is 255, and
        ' the loop sets each entry to the grey level equal to its index.
        Dim NumEntries As Integer = cm.Entries.GetUpperBound(0)
        Dim cmData(NumEntries) As Double


        For l As Integer = 0 To NumEntries
            cm.Entries(l) = Color.FromArgb(l, l, l)
            cmData(l) = l
        Next
        cm.Entries(255) = Color.FromArgb(255, 255, 255)
        bmp.Palette = cm


        RaiseEvent ProgressReport("", 0)
        Return (bmp)

    End Function


    ''' <summary>
    ''' Uses the same sidecar range and tile walk as the 8-bit loader, but writes Int16 values into
    ''' a 16bppGrayScale bitmap. In the tiled branch, in-range floats stretch to 0–32767 and
    ''' out-of-range values become 32767. The range here is taken from the sidecar's histogram only.
    ''' </summary>
    Private Function Load32BitFloatPointAs16BitGrayscale(ByVal tif As Tiff) As Bitmap
        Dim width, height As Integer
        Dim RangeMin As Single
        Dim RangeMax As Single

        Dim archiveFilename As String = Path.ChangeExtension(tif.FileName, ".tif.aux.xml")
        Dim archiveFile As New FileInfo(archiveFilename)
        Dim ArchiveReader As StreamReader
        If archiveFile.Exists Then
            Dim AUXXMLDoc As New PAMDataset
            Dim MySerializer As New XmlSerializer(AUXXMLDoc.GetType)
            ArchiveReader = New StreamReader(archiveFilename)
            AUXXMLDoc = MySerializer.Deserialize(ArchiveReader)
            ArchiveReader.Close()


            'Take the min/max range from the histogram statistics
            RangeMin = Convert.ToSingle(AUXXMLDoc.PAMRasterBand.Histograms.HistItem.HistMin)
            RangeMax = Convert.ToSingle(AUXXMLDoc.PAMRasterBand.Histograms.HistItem.HistMax)
        End If

        Dim DivideValue As Single
        DivideValue = RangeMax - RangeMin

        width = tif.GetField(TiffTag.IMAGEWIDTH)(0).ToInt
        height = tif.GetField(TiffTag.IMAGELENGTH)(0).ToInt

        Dim bmp As New Bitmap(width, height, System.Drawing.Imaging.PixelFormat.Format16bppGrayScale)

        If tif.IsTiled Then

            'Allocate my buffer memory
            Dim TileBuffer(tif.TileSize - 1) As Byte
            Dim PixelBlocks As Integer = tif.NumberOfTiles
            'Set the TileRowNum
            Dim TileRowNum As Integer = tif.TileRowSize / 4 'Divided by 4 to get N of cells
            ' Set TileColNum, this is more of a test
            Dim TileColNum As Integer = (tif.TileSize / 4) / TileRowNum
            'Set the TotalTileRows and TotalTileColumns
            Dim TotalTileColumns As Integer = Math.Ceiling(width / TileRowNum)
            Dim TotalTileRows As Integer = Math.Ceiling(height / TileColNum)

            For i As Integer = 0 To TotalTileRows - 1
                Dim CurrentPixelY As Integer = i * TileColNum
                Dim rect As Rectangle
                Dim PixelHeight As Integer

                If CurrentPixelY + TileColNum > bmp.Height Then
                    PixelHeight = bmp.Height - CurrentPixelY
                    rect = New Rectangle(0, CurrentPixelY, width, PixelHeight)
                Else
                    rect = New Rectangle(0, CurrentPixelY, width, TileColNum)
                    PixelHeight = TileColNum
                End If

                Dim bmData As BitmapData = bmp.LockBits(rect, _
                            ImageLockMode.ReadWrite, Imaging.PixelFormat.Format16bppGrayScale)

                Dim ptr As IntPtr = bmData.Scan0
                ' Counts Int16 elements, not bytes: half the stride per row times the rows. A
                ' 2000-byte stride over 256 rows gives 256000 values, and Marshal.Copy's Int16
                ' overload takes this count in elements.
                Dim ByteCount As Integer = (bmData.Stride / 2) * PixelHeight
                Dim RasterData(ByteCount - 1) As Int16

                For b As Integer = 0 To TotalTileColumns - 1
                    Dim RasterBuffer(tif.TileSize - 1) As Byte
                    Dim PixelCount As Integer = tif.TileSize / 4
                    tif.ReadTile(RasterBuffer, 0, b * TileRowNum, i * TileColNum, 0, 0)

                    Dim BytePosX As Integer = TileRowNum * b
                    For j As Integer = 0 To TileColNum - 1
                        If (i * TileColNum) + j < bmp.Height Then
                            For k As Integer = 0 To TileRowNum - 1

                                Dim CurrentPixelValue As Single = BitConverter.ToSingle(RasterBuffer, (j * TileRowNum * 4) + k * 4)

                                ' Indexes in Int16 units, so the step from one row to the next is
                                ' half the stride.
                                Dim BytePosition As Int64 = BytePosX + (j * (bmData.Stride / 2)) + k
                                If BytePosX + k < bmData.Stride / 2 Then
                                    If CurrentPixelValue >= RangeMin And CurrentPixelValue <= RangeMax Then
                                        ' With range 10 to 50, value 30 gives 0.5 × 32767 =
                                        ' 16383.5, which converts to Int16 as 16384 by rounding to
                                        ' even.
                                        RasterData(BytePosition) = ((CurrentPixelValue - RangeMin) / DivideValue) * 32767
                                    Else
                                        RasterData(BytePosition) = 32767
                                    End If
                                End If
                            Next
                        End If
                    Next
                Next

                Runtime.InteropServices.Marshal.Copy(RasterData, 0, ptr, ByteCount)

                bmp.UnlockBits(bmData)

                Dim ProgressBarVal As Single = (i / TotalTileRows) * 100
                RaiseEvent ProgressReport("Loading TIF", ProgressBarVal)
            Next

        Else
            For i As Integer = 0 To bmp.Height - 1
                ' Read the image data, which will be clamped to 0-255 for our purposes
                Dim rect As New Rectangle(0, i, bmp.Width, 1)
                Dim bmData As BitmapData = bmp.LockBits(rect, _
                    ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)

                Dim bufferSize As Integer = tif.ScanlineSize
                Dim bits(bmData.Stride - 1), buffer(bufferSize - 1) As Byte
                Dim rimage16(bmp.Width - 1) As Short
                tif.ReadScanline(buffer, i)


                For j As Integer = 0 To bmp.Width - 1

                    Dim CurrentPixelValue As Single = BitConverter.ToSingle(buffer, j * 4)
                    If CurrentPixelValue <> 0 Then
                        rimage16(j) = ((CurrentPixelValue - RangeMin) / DivideValue) * 256
                    Else
                        rimage16(j) = 0
                    End If

                Next


                Tiff.ShortsToByteArray(rimage16, 0, rimage16.Count, bits, 0)

                System.Runtime.InteropServices.Marshal.Copy(bits, 0, bmData.Scan0, bits.Length)

                bmp.UnlockBits(bmData)

            Next
        End If


        ' The closing report here carries the label Complete, unlike the other loaders' empty
        ' label.
        RaiseEvent ProgressReport("Complete", 0)
        Return (bmp)

    End Function


    ''' <summary>
    ''' Interleaves four single-band 8-bit TIFFs into one uncompressed, contiguous, four-sample
    ''' 8-bit RGB TIFF written as a single strip. Returns 1 without opening any file when the red
    ''' input does not exist, else 0. The red file supplies the size and the georeferencing, which
    ''' goes into the ByRef arguments and this instance's fields. The other three inputs are read
    ''' with red's width, height and scanline buffer, so they need at least red's dimensions.
    ''' </summary>
    Public Function Merge8BitImagesTo32BitRGBATif(ByVal RedBandTif As String, ByVal GreenBandTif As String, ByVal BlueBandTif As String, ByVal AlphaBandTif As String, ByVal OutputTif As String, ByRef YTie As Double, ByRef XTie As Double, ByRef XRes As Double, ByRef YRes As Double, ByRef EPSG As Integer) As Integer
        Dim ReturnStatus As Integer
        Dim FileChk As New FileInfo(RedBandTif)

        Dim ImageWidth As Integer
        Dim ImageHeight As Integer
        Dim TotalPercent As Integer = 0
        Dim BandPercent As Integer = 0


        If FileChk.Exists Then
            Dim InputTifRed As Tiff
            Dim CellPos As Integer
            InputTifRed = Tiff.Open(RedBandTif, "r")

            ImageWidth = InputTifRed.GetField(TiffTag.IMAGEWIDTH)(0).ToInt
            ImageHeight = InputTifRed.GetField(TiffTag.IMAGELENGTH)(0).ToInt
            ' Opening with w creates or replaces the output. ScanlineSize is computed from the
            ' fields set next, so they have to be set before it is read.
            Dim OutputTifImg As Tiff = Tiff.Open(OutputTif, "w")
            OutputTifImg.SetField(TiffTag.IMAGEWIDTH, ImageWidth)
            OutputTifImg.SetField(TiffTag.IMAGELENGTH, ImageHeight)
            OutputTifImg.SetField(TiffTag.PHOTOMETRIC, Photometric.RGB)
            OutputTifImg.SetField(TiffTag.PLANARCONFIG, PlanarConfig.CONTIG)
            OutputTifImg.SetField(TiffTag.COMPRESSION, Compression.NONE)
            OutputTifImg.SetField(TiffTag.BITSPERSAMPLE, 8)
            OutputTifImg.SetField(TiffTag.SAMPLESPERPIXEL, 4)
            ' One strip that holds every row.
            OutputTifImg.SetField(TiffTag.ROWSPERSTRIP, ImageHeight)
            OutputTifImg.SetField(TiffTag.ARTIST, "SELSAVIO Technology, ADMS")
            ' Fills YTie, XTie, XRes, YRes and EPSG from the red file. Its status code is not
            ' checked, so a missing tag leaves the caller's values as they were passed in.
            ReadGeoTiffTags(InputTifRed, YTie, XTie, XRes, YRes, EPSG)
            Dim BandPos As Integer = 0
            ' VB array bounds are inclusive, so this holds ScanlineSize + 1 bytes; it is reused
            ' for every band's rows.
            Dim TempScanLineRed(InputTifRed.ScanlineSize) As Byte
            ' GetTempFileName creates an empty file, which is why FileMode.Open succeeds. That
            ' file holds the interleaved rows between passes, with row y at byte y × output row
            ' size.
            Dim TempFile As String = Path.GetTempFileName
            Dim OutScanLine As FileStream = New FileStream(TempFile, FileMode.Open)

            ' Bytes per output row, four per pixel, e.g. 400 for width 100.
            Dim TempScanLineSizeOut As Integer = OutputTifImg.ScanlineSize

            'Read in Red
            For RedY As Integer = 0 To ImageHeight - 1
                InputTifRed.ReadScanline(TempScanLineRed, RedY)
                ' A new zeroed row per pass, so the green, blue and alpha slots stay 0 until their
                ' own passes fill them.
                Dim TempOutputScanLine(TempScanLineSizeOut) As Byte
                For RedX As Integer = 0 To ImageWidth - 1
                    ' Red takes slot 0 of each 4-byte pixel. BandPos then becomes 1, 2 and 3 for
                    ' green, blue and alpha, so green of pixel 2 lands at 2 × 4 + 1 = 9.
                    CellPos = (RedX * 4) + BandPos
                    TempOutputScanLine(CellPos) = TempScanLineRed(RedX)
                Next
                ' Row y is written at y × row size, and later passes read it back from the same
                ' offset.
                OutScanLine.Position = RedY * TempScanLineSizeOut
                OutScanLine.Write(TempOutputScanLine, 0, TempOutputScanLine.Length)
                If RedY Mod 100 = 0 Then
                    BandPercent = (RedY / ImageHeight) / 5
                    RaiseEvent ProgressReport("Loading Red", TotalPercent + BandPercent)
                    Application.DoEvents()
                End If
            Next
            ' TotalPercent marks where each pass starts: 0, 20, 40, 60, then 80 for the final
            ' write.
            TotalPercent = 20

            BandPos += 1
            InputTifRed.Close()
            InputTifRed.Dispose()

            'Read in Green

            Dim InputTifGrn As Tiff = Tiff.Open(GreenBandTif, "r")
            For GreenY As Integer = 0 To ImageHeight - 1
                InputTifGrn.ReadScanline(TempScanLineRed, GreenY)
                ' Each later band reads the partly filled row back from the temporary file, sets
                ' its own slot and writes the row to the same place, so bytes from earlier bands
                ' survive.
                Dim OutputImageGreen(TempScanLineSizeOut) As Byte
                OutScanLine.Position = GreenY * TempScanLineSizeOut
                OutScanLine.Read(OutputImageGreen, 0, OutputImageGreen.Length)
                For GrnX As Integer = 0 To ImageWidth - 1
                    CellPos = (GrnX * 4) + BandPos
                    OutputImageGreen(CellPos) = TempScanLineRed(GrnX)
                Next
                OutScanLine.Position = GreenY * TempScanLineSizeOut
                OutScanLine.Write(OutputImageGreen, 0, OutputImageGreen.Length)
                If GreenY Mod 100 = 0 Then
                    BandPercent = (GreenY / ImageHeight) / 5
                    RaiseEvent ProgressReport("Loading Green", TotalPercent + BandPercent)
                    Application.DoEvents()
                End If
            Next
            TotalPercent = 40
            Application.DoEvents()

            BandPos += 1
            InputTifGrn.Close()
            InputTifGrn.Dispose()

            'Read in Blue

            Dim InputTifBlu As Tiff = Tiff.Open(BlueBandTif, "r")
            For BlueY As Integer = 0 To ImageHeight - 1
                InputTifBlu.ReadScanline(TempScanLineRed, BlueY)
                Dim OutputImageBlue(TempScanLineSizeOut) As Byte
                OutScanLine.Position = BlueY * TempScanLineSizeOut
                OutScanLine.Read(OutputImageBlue, 0, OutputImageBlue.Length)
                For BluX As Integer = 0 To ImageWidth - 1
                    CellPos = (BluX * 4) + BandPos
                    OutputImageBlue(CellPos) = TempScanLineRed(BluX)
                Next

                OutScanLine.Position = BlueY * TempScanLineSizeOut

                OutScanLine.Write(OutputImageBlue, 0, OutputImageBlue.Length)
                If BlueY Mod 100 = 0 Then
                    BandPercent = (BlueY / ImageHeight) / 5
                    RaiseEvent ProgressReport("Loading Blue", TotalPercent + BandPercent)
                    Application.DoEvents()
                End If
            Next
            TotalPercent = 60
            BandPos += 1
            InputTifBlu.Close()
            InputTifBlu.Dispose()

            'Read in Alpha

            Dim InputTifAlpha As Tiff = Tiff.Open(AlphaBandTif, "r")
            For AlphaY As Integer = 0 To ImageHeight - 1
                InputTifAlpha.ReadScanline(TempScanLineRed, AlphaY)
                Dim OutputImageAlpha(TempScanLineSizeOut) As Byte
                OutScanLine.Position = AlphaY * TempScanLineSizeOut
                OutScanLine.Read(OutputImageAlpha, 0, OutputImageAlpha.Length)
                For AlphaX As Integer = 0 To ImageWidth - 1
                    CellPos = (AlphaX * 4) + BandPos
                    OutputImageAlpha(CellPos) = TempScanLineRed(AlphaX)
                Next

                OutScanLine.Position = AlphaY * TempScanLineSizeOut
                OutScanLine.Write(OutputImageAlpha, 0, OutputImageAlpha.Length)
                If AlphaY Mod 100 = 0 Then
                    BandPercent = (AlphaY / ImageHeight) / 5
                    RaiseEvent ProgressReport("Loading Alpha", TotalPercent + BandPercent)
                    Application.DoEvents()
                End If
            Next
            TotalPercent = 80

            ' Rewinds and reads rows in order; each Read advances by one row size, so row y comes
            ' from offset y × row size.
            OutScanLine.Position = 0
            For OutY As Integer = 0 To ImageHeight - 1
                Dim OutImg(TempScanLineSizeOut) As Byte
                OutScanLine.Read(OutImg, 0, TempScanLineSizeOut)
                OutputTifImg.WriteScanline(OutImg, OutY)
                If OutY Mod 100 = 0 Then
                    BandPercent = (OutY / ImageHeight) / 5
                    RaiseEvent ProgressReport("Creating Output", TotalPercent + BandPercent)
                    Application.DoEvents()
                End If
            Next

            RaiseEvent ProgressReport("Creating Output Tif", 90)
            Application.DoEvents()
            ' WriteDirectory writes the tags and image directory before the data is flushed and
            ' the file closed.
            OutputTifImg.WriteDirectory()
            OutputTifImg.FlushData()
            OutputTifImg.Close()
            OutputTifImg.Dispose()
            OutScanLine.Close()
            ' Deletes the staging file once the output has been written.
            Dim TempFileInfo As New FileInfo(TempFile)
            If TempFileInfo.Exists Then
                TempFileInfo.Delete()
            End If
            ReturnStatus = 0

        Else
            ReturnStatus = 1
        End If
        Return ReturnStatus
    End Function

    ''' <summary>
    ''' Uses the same staging scheme as the 8-bit merge, but each input is a 16-bit single band that
    ''' is reduced to 8 bits before it goes into its slot. The output is still four 8-bit samples
    ''' per pixel. Returns 1 when the red input is missing, else 0.
    ''' </summary>
    Public Function Merge16BitImagesTo32BitRGBATif(ByVal RedBandTif As String, ByVal GreenBandTif As String, ByVal BlueBandTif As String, ByVal AlphaBandTif As String, ByVal OutputTif As String, ByRef YTie As Double, ByRef XTie As Double, ByRef XRes As Double, ByRef YRes As Double, ByRef EPSG As Integer) As Integer
        Dim ReturnStatus As Integer
        Dim FileChk As New FileInfo(RedBandTif)

        Dim ImageWidth As Integer
        Dim ImageHeight As Integer
        Dim TotalPercent As Integer = 0
        Dim BandPercent As Integer = 0


        If FileChk.Exists Then
            Dim InputTifRed As Tiff
            Dim CellPos As Integer
            InputTifRed = Tiff.Open(RedBandTif, "r")

            ImageWidth = InputTifRed.GetField(TiffTag.IMAGEWIDTH)(0).ToInt
            ImageHeight = InputTifRed.GetField(TiffTag.IMAGELENGTH)(0).ToInt
            Dim OutputTifImg As Tiff = Tiff.Open(OutputTif, "w")
            OutputTifImg.SetField(TiffTag.IMAGEWIDTH, ImageWidth)
            OutputTifImg.SetField(TiffTag.IMAGELENGTH, ImageHeight)
            OutputTifImg.SetField(TiffTag.PHOTOMETRIC, Photometric.RGB)
            OutputTifImg.SetField(TiffTag.PLANARCONFIG, PlanarConfig.CONTIG)
            OutputTifImg.SetField(TiffTag.COMPRESSION, Compression.NONE)
            OutputTifImg.SetField(TiffTag.BITSPERSAMPLE, 8)
            OutputTifImg.SetField(TiffTag.SAMPLESPERPIXEL, 4)
            OutputTifImg.SetField(TiffTag.ROWSPERSTRIP, ImageHeight)
            OutputTifImg.SetField(TiffTag.ARTIST, "SELSAVIO Technology, ADMS")

            ReadGeoTiffTags(InputTifRed, YTie, XTie, XRes, YRes, EPSG)

            Dim BandPos As Integer = 0
            Dim TempScanLineRed(InputTifRed.ScanlineSize) As Byte
            Dim TempFile As String = Path.GetTempFileName
            Dim OutScanLine As FileStream = New FileStream(TempFile, FileMode.Open)

            Dim TempScanLineSizeOut As Integer = OutputTifImg.ScanlineSize


            'Read in Red
            For RedY As Integer = 0 To ImageHeight - 1
                InputTifRed.ReadScanline(TempScanLineRed, RedY)
                ' Sized from the output row: width × 4 bytes halved gives width × 2 UShorts, and
                ' only the first width are used.
                Dim TempScanLineImage(TempScanLineSizeOut / 2 - 1) As UInt16 '0, 1, 2, ....

                ' Copies TempScanLineSizeOut / 2 bytes, which is width × 2 bytes, exactly the
                ' width 16-bit samples of the input row; 200 bytes for width 100.
                Buffer.BlockCopy(TempScanLineRed, 0, TempScanLineImage, 0, TempScanLineSizeOut / 2)
                Dim TempOutputScanLine(TempScanLineSizeOut) As Byte
                For RedX As Integer = 0 To ImageWidth - 1
                    CellPos = (RedX * 4) + BandPos
                    ' Maps 0–65535 to 0–255 by dividing by 257 and rounding half up: 40000 / 257 =
                    ' 155.64 gives 156, and 65535 / 257 = 255 plus 0.5 floors to 255. Mod 256
                    ' keeps the result within a byte.
                    TempOutputScanLine(CellPos) = Math.Floor(TempScanLineImage(RedX) / 257 + 0.5) Mod 256
                Next
                OutScanLine.Position = RedY * TempScanLineSizeOut
                OutScanLine.Write(TempOutputScanLine, 0, TempOutputScanLine.Length)
                If RedY Mod 100 = 0 Then
                    BandPercent = (RedY / ImageHeight) / 5
                    RaiseEvent ProgressReport("Loading Red", TotalPercent + BandPercent)
                End If
            Next

            BandPos += 1
            InputTifRed.Close()
            InputTifRed.Dispose()

            'Read in Green

            Dim InputTifGrn As Tiff = Tiff.Open(GreenBandTif, "r")
            TotalPercent = 20
            For GreenY As Integer = 0 To ImageHeight - 1
                InputTifGrn.ReadScanline(TempScanLineRed, GreenY)
                Dim OutputImageGreen(TempScanLineSizeOut) As Byte
                OutScanLine.Position = GreenY * TempScanLineSizeOut
                OutScanLine.Read(OutputImageGreen, 0, OutputImageGreen.Length)
                Dim TempScanLineImage(TempScanLineSizeOut / 2 - 1) As UInt16
                Buffer.BlockCopy(TempScanLineRed, 0, TempScanLineImage, 0, TempScanLineSizeOut / 2)
                For GrnX As Integer = 0 To ImageWidth - 1
                    CellPos = (GrnX * 4) + BandPos
                    OutputImageGreen(CellPos) = Math.Floor(TempScanLineImage(GrnX) / 257 + 0.5) Mod 256
                Next
                OutScanLine.Position = GreenY * TempScanLineSizeOut
                OutScanLine.Write(OutputImageGreen, 0, OutputImageGreen.Length)
                If GreenY Mod 100 = 0 Then
                    BandPercent = (GreenY / ImageHeight) / 5
                    RaiseEvent ProgressReport("Loading Green", TotalPercent + BandPercent)
                End If
            Next

            TotalPercent = 40
            BandPos += 1
            InputTifGrn.Close()
            InputTifGrn.Dispose()

            'Read in Blue

            Dim InputTifBlu As Tiff = Tiff.Open(BlueBandTif, "r")
            For BlueY As Integer = 0 To ImageHeight - 1
                InputTifBlu.ReadScanline(TempScanLineRed, BlueY)
                Dim OutputImageBlue(TempScanLineSizeOut) As Byte
                OutScanLine.Position = BlueY * TempScanLineSizeOut
                OutScanLine.Read(OutputImageBlue, 0, OutputImageBlue.Length)
                Dim TempScanLineImage(TempScanLineSizeOut / 2 - 1) As UInt16
                Buffer.BlockCopy(TempScanLineRed, 0, TempScanLineImage, 0, TempScanLineSizeOut / 2)
                For BluX As Integer = 0 To ImageWidth - 1
                    CellPos = (BluX * 4) + BandPos
                    OutputImageBlue(CellPos) = Math.Floor(TempScanLineImage(BluX) / 257 + 0.5) Mod 256
                Next

                OutScanLine.Position = BlueY * TempScanLineSizeOut

                OutScanLine.Write(OutputImageBlue, 0, OutputImageBlue.Length)
                If BlueY Mod 100 = 0 Then
                    BandPercent = (BlueY / ImageHeight) / 5
                    RaiseEvent ProgressReport("Loading Blue", TotalPercent + BandPercent)
                End If
            Next
            TotalPercent = 60

            BandPos += 1
            InputTifBlu.Close()
            InputTifBlu.Dispose()

            'Read in Alpha

            Dim InputTifAlpha As Tiff = Tiff.Open(AlphaBandTif, "r")
            For AlphaY As Integer = 0 To ImageHeight - 1
                InputTifAlpha.ReadScanline(TempScanLineRed, AlphaY)
                Dim OutputImageAlpha(TempScanLineSizeOut) As Byte
                OutScanLine.Position = AlphaY * TempScanLineSizeOut
                OutScanLine.Read(OutputImageAlpha, 0, OutputImageAlpha.Length)
                Dim TempScanLineImage(TempScanLineSizeOut / 2 - 1) As UInt16
                Buffer.BlockCopy(TempScanLineRed, 0, TempScanLineImage, 0, TempScanLineSizeOut / 2)
                For AlphaX As Integer = 0 To ImageWidth - 1
                    CellPos = (AlphaX * 4) + BandPos
                    OutputImageAlpha(CellPos) = Math.Floor(TempScanLineImage(AlphaX) / 257 + 0.5) Mod 256
                Next

                OutScanLine.Position = AlphaY * TempScanLineSizeOut
                OutScanLine.Write(OutputImageAlpha, 0, OutputImageAlpha.Length)
                If AlphaY Mod 100 = 0 Then
                    BandPercent = (AlphaY / ImageHeight) / 5
                    RaiseEvent ProgressReport("Loading Alpha", TotalPercent + BandPercent)
                End If
            Next

            OutScanLine.Position = 0
            TotalPercent = 80
            For OutY As Integer = 0 To ImageHeight - 1
                Dim OutImg(TempScanLineSizeOut) As Byte
                OutScanLine.Read(OutImg, 0, TempScanLineSizeOut)
                OutputTifImg.WriteScanline(OutImg, OutY)
                If OutY Mod 100 = 0 Then
                    BandPercent = (OutY / ImageHeight) / 5
                    RaiseEvent ProgressReport("Creating Output", TotalPercent + BandPercent)
                End If
            Next
            OutputTifImg.WriteDirectory()
            RaiseEvent ProgressReport("Saving Output", 90)
            OutputTifImg.FlushData()
            OutputTifImg.Close()
            OutputTifImg.Dispose()
            OutScanLine.Close()
            Dim TempFileInfo As New FileInfo(TempFile)
            If TempFileInfo.Exists Then
                TempFileInfo.Delete()
            End If
            ReturnStatus = 0
        Else
            ReturnStatus = 1
        End If

        Return ReturnStatus
    End Function

    ''' <summary>
    ''' Interleaves four 16-bit single-band TIFFs into a four-sample 16-bit RGB TIFF without
    ''' changing sample values, staging rows in a temporary file as the other merges do. Returns 1
    ''' if the red input is missing, else 0. This method returns no georeference through its
    ''' arguments.
    ''' </summary>
    Public Function MergeImages64BitRGBATif(ByVal RedBandTif As String, ByVal GreenBandTif As String, ByVal BlueBandTif As String, ByVal AlphaBandTif As String, ByVal OutputTif As String) As Integer


        RaiseEvent ProgressReport("Loading Red", 0)
        Application.DoEvents()
        Dim FileChk As New FileInfo(RedBandTif)
        If FileChk.Exists Then
            Dim InputTifRed As Tiff = Tiff.Open(RedBandTif, "r")
            Dim ImageWidth As Integer = InputTifRed.GetField(TiffTag.IMAGEWIDTH)(0).ToInt
            Dim ImageHeight As Integer = InputTifRed.GetField(TiffTag.IMAGELENGTH)(0).ToInt
            Dim OutputTifImg As Tiff = Tiff.Open(OutputTif, "w")
            OutputTifImg.SetField(TiffTag.IMAGEWIDTH, ImageWidth)
            OutputTifImg.SetField(TiffTag.IMAGELENGTH, ImageHeight)
            OutputTifImg.SetField(TiffTag.SAMPLESPERPIXEL, 4)
            OutputTifImg.SetField(TiffTag.BITSPERSAMPLE, 16)
            OutputTifImg.SetField(TiffTag.ROWSPERSTRIP, ImageHeight)
            OutputTifImg.SetField(TiffTag.PLANARCONFIG, PlanarConfig.CONTIG)
            OutputTifImg.SetField(TiffTag.PHOTOMETRIC, Photometric.RGB)
            OutputTifImg.SetField(TiffTag.COMPRESSION, Compression.NONE)
            OutputTifImg.SetField(TiffTag.FILLORDER, FillOrder.MSB2LSB)
            OutputTifImg.SetField(TiffTag.ARTIST, "SELSAVIO Technology, ADMS")


            Dim PixelScaleTag As TiffTag = TIFFTAG_PIXSCALE
            Dim PixelScaleValue As FieldValue()
            ' The pixel scale goes to the output only when the red file has that tag.
            PixelScaleValue = InputTifRed.GetField(PixelScaleTag)
            If Not PixelScaleValue Is Nothing Then
                OutputTifImg.SetField(PixelScaleTag, CObj(PixelScaleValue))
            End If

            Dim TiePoinTag As TiffTag = TIFFTAG_TIEPOINT
            Dim TiePointVAlue As FieldValue()
            TiePointVAlue = InputTifRed.GetField(TiePoinTag)

            Dim GeoKeysTag As TiffTag = TIFFTAG_GEOKEYS
            Dim GeoKeysValue As FieldValue()
            GeoKeysValue = InputTifRed.GetField(GeoKeysTag)

            Dim GeoAsciiParamsTag As TiffTag = TIFFTAG_GEOASCII
            Dim GeoAsciiParamsValue As FieldValue()
            GeoAsciiParamsValue = InputTifRed.GetField(GeoAsciiParamsTag)

            'copy the red channel data to the img
            Dim BandPos As Integer = 0
            Dim TempScanLineRed(InputTifRed.ScanlineSize) As Byte
            Dim tempfile As String = Path.GetTempFileName
            Dim OutScanLine As FileStream = New FileStream(tempfile, FileMode.Open)

            Dim TempScanLineSizeOut As Integer = OutputTifImg.ScanlineSize


            Dim CellPos As Integer
            Dim BandCopy As Integer
            'Copy in the Red into the RGBA Tif
            For y As Integer = 0 To ImageHeight - 1
                InputTifRed.ReadScanline(TempScanLineRed, y)
                Dim TempOutputScanLine(TempScanLineSizeOut) As Byte
                For x As Integer = 0 To ImageWidth - 1
                    ' Each output pixel is 8 bytes, two per band. BandPos steps 0, 2, 4, 6, so
                    ' blue of pixel 3 goes to bytes 3 × 8 + 4 = 28 and 29.
                    CellPos = (x * 8) + BandPos
                    ' Byte offset of pixel x in the 16-bit input row; both bytes are copied
                    ' unchanged, in the order ReadScanline returned them.
                    BandCopy = x * 2
                    TempOutputScanLine(CellPos) = TempScanLineRed(BandCopy)
                    TempOutputScanLine(CellPos + 1) = TempScanLineRed(BandCopy + 1)
                Next
                OutScanLine.Position = y * TempScanLineSizeOut
                OutScanLine.Write(TempOutputScanLine, 0, TempOutputScanLine.Length)
            Next
            RaiseEvent ProgressReport("Loading Green", 25)
            Application.DoEvents()

            BandPos += 2
            InputTifRed.Close()
            InputTifRed.Dispose()
            Dim InputTifGrn As Tiff = Tiff.Open(GreenBandTif, "r")

            For y As Integer = 0 To ImageHeight - 1
                InputTifGrn.ReadScanline(TempScanLineRed, y)

                Dim TempOutputScanLine(TempScanLineSizeOut - 1) As Byte
                OutScanLine.Position = y * TempScanLineSizeOut
                ' Later passes read the row back, so the bands already written stay in place.
                OutScanLine.Read(TempOutputScanLine, 0, TempScanLineSizeOut)

                For x As Integer = 0 To ImageWidth - 1
                    CellPos = (x * 8) + BandPos
                    BandCopy = x * 2
                    TempOutputScanLine(CellPos) = TempScanLineRed(BandCopy)
                    TempOutputScanLine(CellPos + 1) = TempScanLineRed(BandCopy + 1)
                Next
                OutScanLine.Position = y * TempScanLineSizeOut
                OutScanLine.Write(TempOutputScanLine, 0, TempOutputScanLine.Length)
            Next
            RaiseEvent ProgressReport("Loading Blue", 75)
            Application.DoEvents()

            BandPos += 2
            InputTifGrn.Close()
            InputTifGrn.Dispose()
            Dim InputTifBlu As Tiff = Tiff.Open(BlueBandTif, "r")

            For y As Integer = 0 To ImageHeight - 1
                InputTifBlu.ReadScanline(TempScanLineRed, y)

                Dim TempOutputScanLine(TempScanLineSizeOut - 1) As Byte
                OutScanLine.Position = y * TempScanLineSizeOut
                OutScanLine.Read(TempOutputScanLine, 0, TempScanLineSizeOut)

                For x As Integer = 0 To ImageWidth - 1
                    CellPos = (x * 8) + BandPos
                    BandCopy = x * 2
                    TempOutputScanLine(CellPos) = TempScanLineRed(BandCopy)
                    TempOutputScanLine(CellPos + 1) = TempScanLineRed(BandCopy + 1)
                Next
                OutScanLine.Position = y * TempScanLineSizeOut
                OutScanLine.Write(TempOutputScanLine, 0, TempOutputScanLine.Length)
            Next
            RaiseEvent ProgressReport("Loading Alpha", 50)
            Application.DoEvents()

            BandPos += 2
            InputTifBlu.Close()
            InputTifBlu.Dispose()
            Dim InputTifA As Tiff = Tiff.Open(AlphaBandTif, "r")

            For y As Integer = 0 To ImageHeight - 1
                InputTifA.ReadScanline(TempScanLineRed, y)

                Dim TempOutputScanLine(TempScanLineSizeOut - 1) As Byte
                OutScanLine.Position = y * TempScanLineSizeOut
                OutScanLine.Read(TempOutputScanLine, 0, TempScanLineSizeOut)

                For x As Integer = 0 To ImageWidth - 1
                    CellPos = (x * 8) + BandPos
                    BandCopy = x * 2
                    TempOutputScanLine(CellPos) = TempScanLineRed(BandCopy)
                    TempOutputScanLine(CellPos + 1) = TempScanLineRed(BandCopy + 1)
                Next
                OutScanLine.Position = y * TempScanLineSizeOut
                OutScanLine.Write(TempOutputScanLine, 0, TempScanLineSizeOut)
            Next
            RaiseEvent ProgressReport("Saving Output Image", 75)
            Application.DoEvents()

            ' Rows are read back in order, each Read advancing one row size, and written to the
            ' output's single strip.
            OutScanLine.Position = 0
            For y As Integer = 0 To ImageHeight - 1
                Dim ImgScanLine(TempScanLineSizeOut) As Byte
                OutScanLine.Read(ImgScanLine, 0, TempScanLineSizeOut)
                OutputTifImg.WriteScanline(ImgScanLine, y)
            Next

            OutputTifImg.WriteDirectory()
            OutputTifImg.FlushData()
            OutputTifImg.Close()
            OutputTifImg.Dispose()
            OutScanLine.Close()
            Dim TempFileInfo As New FileInfo(tempfile)
            If TempFileInfo.Exists Then
                TempFileInfo.Delete()
            End If
            RaiseEvent ProgressReport("Process Complete", 0)
            Application.DoEvents()
            Return 0
        Else
            Return 1
        End If

    End Function

    ''' <summary>
    ''' Builds a 24bpp bitmap from three 16-bit single-band TIFFs, reducing each sample to 8 bits.
    ''' Blue goes in first at slot 0, then green at 1 and red at 2, which matches GDI+'s B, G, R
    ''' byte order, so no reordering is needed. Returns Nothing when the blue input does not exist;
    ''' otherwise the georeferencing is read from the blue file into the ByRef arguments.
    ''' </summary>
    Public Function MergeImagesToRGBBitmap(ByVal RedBandTif As String, ByVal GreenBandTif As String, ByVal BlueBandTif As String, ByRef YTie As Double, ByRef XTie As Double, ByRef XRes As Double, ByRef YRes As Double, ByRef EPSG As Integer) As Bitmap
        Dim FileChk As New FileInfo(BlueBandTif)


        If FileChk.Exists Then
            RaiseEvent ProgressReport("Loading Blue", 0)
            Application.DoEvents()
            Dim InputTifBlue As Tiff = Tiff.Open(BlueBandTif, "r")
            Dim ImageWidth As Integer = InputTifBlue.GetField(TiffTag.IMAGEWIDTH)(0).ToInt
            Dim ImageHeight As Integer = InputTifBlue.GetField(TiffTag.IMAGELENGTH)(0).ToInt

            ReadGeoTiffTags(InputTifBlue, YTie, XTie, XRes, YRes, EPSG)

            Dim BandPos As Integer = 0
            Dim TempScanLineBlue(InputTifBlue.ScanlineSize) As Byte


            Dim CellPos As Integer
            Dim BandCopy As Integer

            ' The 16-bit input row size, e.g. 200 bytes for width 100; the green and red files are
            ' read with this same size.
            Dim TempScanLineSizeOut As Integer = InputTifBlue.ScanlineSize

            Dim OutBitmap As Bitmap = New Bitmap(ImageWidth, ImageHeight, Imaging.PixelFormat.Format24bppRgb)
            ' Locks a single row only to read the bitmap's stride.
            Dim Rect As New Rectangle(0, 1, OutBitmap.Width, 1)
            Dim bmData As BitmapData = OutBitmap.LockBits(Rect, ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
            Dim BandStride As Integer = bmData.Stride
            OutBitmap.UnlockBits(bmData)
            'Copy in the Blue into the bitmap
            For y As Integer = 0 To ImageHeight - 1
                InputTifBlue.ReadScanline(TempScanLineBlue, y)
                ' Half the row size in UShorts holds exactly one row; 200 bytes give 100 samples.
                Dim TempScanLineImage(TempScanLineSizeOut / 2 - 1) As UInt16 '0, 1, 2, ....
                Buffer.BlockCopy(TempScanLineBlue, 0, TempScanLineImage, 0, TempScanLineSizeOut) 'copy image data to shortarray

                Rect = New Rectangle(0, y, OutBitmap.Width, 1)
                bmData = OutBitmap.LockBits(Rect, ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
                Dim ScanLine(bmData.Stride - 1) As Byte
                ' Copies the row's current bytes out first, so slots written by earlier band
                ' passes are kept when the row is copied back.
                Runtime.InteropServices.Marshal.Copy(bmData.Scan0, ScanLine, 0, ScanLine.Length)
                For x As Integer = 0 To ImageWidth - 1
                    CellPos = (x * 3) + BandPos
                    ' Same reduction as in the merges, value / 257 rounded half up: 40000 gives
                    ' 156.
                    ScanLine(CellPos) = Math.Floor((TempScanLineImage(x) / 257) + 0.5) Mod 256
                Next

                Runtime.InteropServices.Marshal.Copy(ScanLine, 0, bmData.Scan0, ScanLine.Length)
                OutBitmap.UnlockBits(bmData)

            Next
            RaiseEvent ProgressReport("Loading Green", 50)
            Application.DoEvents()

            BandPos += 1
            InputTifBlue.Close()
            InputTifBlue.Dispose()
            Dim InputTifGreen As Tiff = Tiff.Open(GreenBandTif, "r")
            For y As Integer = 0 To ImageHeight - 1
                InputTifGreen.ReadScanline(TempScanLineBlue, y)
                Dim TempScanLineImage(TempScanLineSizeOut / 2 - 1) As UInt16 '0, 1, 2, ....
                Buffer.BlockCopy(TempScanLineBlue, 0, TempScanLineImage, 0, TempScanLineSizeOut) 'copy image data to shortarray

                Rect = New Rectangle(0, y, OutBitmap.Width, 1)
                bmData = OutBitmap.LockBits(Rect, ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
                Dim ScanLine(bmData.Stride - 1) As Byte
                Runtime.InteropServices.Marshal.Copy(bmData.Scan0, ScanLine, 0, ScanLine.Length)
                For x As Integer = 0 To ImageWidth - 1
                    CellPos = (x * 3) + BandPos
                    ScanLine(CellPos) = Math.Floor((TempScanLineImage(x) / 257) + 0.5) Mod 256
                Next

                Runtime.InteropServices.Marshal.Copy(ScanLine, 0, bmData.Scan0, ScanLine.Length)
                OutBitmap.UnlockBits(bmData)
            Next

            RaiseEvent ProgressReport("Loading Red", 66)
            Application.DoEvents()
            BandPos += 1
            InputTifGreen.Close()
            InputTifGreen.Dispose()
            Dim InputTifRed As Tiff = Tiff.Open(RedBandTif, "r")
            For y As Integer = 0 To ImageHeight - 1
                InputTifRed.ReadScanline(TempScanLineBlue, y)
                Dim TempScanLineImage(TempScanLineSizeOut / 2 - 1) As UInt16 '0, 1, 2, ....
                Buffer.BlockCopy(TempScanLineBlue, 0, TempScanLineImage, 0, TempScanLineSizeOut) 'copy image data to shortarray

                Rect = New Rectangle(0, y, OutBitmap.Width, 1)
                bmData = OutBitmap.LockBits(Rect, ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
                Dim ScanLine(bmData.Stride - 1) As Byte
                Runtime.InteropServices.Marshal.Copy(bmData.Scan0, ScanLine, 0, ScanLine.Length)
                For x As Integer = 0 To ImageWidth - 1
                    CellPos = (x * 3) + BandPos
                    ScanLine(CellPos) = Math.Floor((TempScanLineImage(x) / 257) + 0.5) Mod 256
                Next

                Runtime.InteropServices.Marshal.Copy(ScanLine, 0, bmData.Scan0, ScanLine.Length)
                OutBitmap.UnlockBits(bmData)
            Next

            RaiseEvent ProgressReport("Process Complete", 0)
            Application.DoEvents()
            Return (OutBitmap)
        Else
            Return (Nothing)

        End If
    End Function


    ''' <summary>
    ''' Reads size and georeferencing from an open Tiff into the ByRef arguments and this instance's
    ''' fields. Returns 0 when the GeoASCIIParams tag is present, 2 when it is absent, and 1 if
    ''' anything throws. A missing tag leaves its arguments and fields unchanged, and a throw keeps
    ''' whatever had already been assigned.
    ''' </summary>
    Public Function ReadGeoTiffTags(ByVal Img As Tiff, ByRef YTie As Double, ByRef XTie As Double, ByRef XRes As Double, ByRef YRes As Double, ByRef EPSG As Integer) As Integer
        Dim ReturnStatus As Integer
        Try
            Dim TagName As TiffTag
            Dim TagValue As FieldValue()

            TagValue = Img.GetField(TiffTag.IMAGEWIDTH)
            _ImageWidth = TagValue(0).ToInt
            TagValue = Img.GetField(TiffTag.IMAGELENGTH)
            _ImageHeight = TagValue(0).ToInt

            'get the Model Pixel Scale Size
            TagName = TIFFTAG_PIXSCALE
            ' For each geo tag, the values are taken from element 1 of the returned FieldValue
            ' array.
            TagValue = Img.GetField(TagName)

            If Not TagValue Is Nothing Then
                ' Only the X and Y scales are kept; any further value is left unused.
                Dim TagValueString() As Double = TagValue(1).ToDoubleArray
                XRes = TagValueString(0)
                YRes = TagValueString(1)
                _XResolution = XRes
                _YResolution = YRes
            End If

            TagName = TIFFTAG_TIEPOINT
            TagValue = Img.GetField(TagName)
            If Not TagValue Is Nothing Then
                Dim TagValueString() As Double = TagValue(1).ToDoubleArray
                ' Indices 3 and 4 are the model X and Y of the first tie point, the six values
                ' being I, J, K, X, Y, Z.
                XTie = TagValueString(3)
                YTie = TagValueString(4)
                _XTiePoint = XTie
                _YTiePoint = YTie
            End If

            TagName = TIFFTAG_GEOKEYS
            TagValue = Img.GetField(TagName)
            If Not TagValue Is Nothing Then
                Dim TagValueString() As UInt16 = TagValue(1).ToUShortArray
                ' Index 27 needs at least 28 key-directory values. A shorter list throws, and the
                ' method returns 1 with the scale and tie point already set.
                EPSG = TagValueString(27)
                _EPSG = EPSG
            End If

            TagName = TIFFTAG_GEOASCII
            TagValue = Img.GetField(TagName)
            ' The return code depends only on this last tag.
            If Not TagValue Is Nothing Then
                Dim TagValueString As String = TagValue(1).ToString
                _CurrASCIIProjection = TagValueString
                ReturnStatus = 0
            Else
                ReturnStatus = 2
            End If
        Catch ex As Exception
            ReturnStatus = 1
        End Try
        Return (ReturnStatus)

    End Function

    ''' <summary>
    ''' Copies the four geo tags from Img to DestImg and returns 0 when all four exist, else 1. A
    ''' missing tag makes GetField return Nothing, indexing it throws, and the tags copied before
    ''' that point stay set on DestImg.
    ''' </summary>
    Private Function CopyGeoTiffTags(ByVal Img As Tiff, ByVal DestImg As Tiff) As Integer
        Dim ReturnStatus As Integer
        Try
            Dim TagName As TiffTag
            'get the Model Pixel Scale Size
            TagName = TIFFTAG_PIXSCALE
            Dim TagValueString As Double() = Img.GetField(TagName)(1).ToDoubleArray
            DestImg.SetField(TIFFTAG_PIXSCALE, TagValueString)

            TagName = TIFFTAG_TIEPOINT
            Dim TagTiePointString As Double() = Img.GetField(TagName)(1).ToDoubleArray
            DestImg.SetField(TIFFTAG_TIEPOINT, TagTiePointString)


            TagName = TIFFTAG_GEOKEYS
            Dim TagGeoKeysString() As UInt16 = Img.GetField(TagName)(1).ToUShortArray
            DestImg.SetField(TIFFTAG_GEOKEYS, TagGeoKeysString)

            TagName = TIFFTAG_GEOASCII
            Dim TagAsciiString As String = Img.GetField(TagName)(1).ToString
            DestImg.SetField(TagName, TagAsciiString)
            ReturnStatus = 0


        Catch ex As Exception
            ReturnStatus = 1
        End Try
        Return (ReturnStatus)

    End Function


    ''' <summary>
    ''' Gives LibTiff.Net the field definitions for the four GeoTIFF tags: pixel scale as three
    ''' doubles, tie point as six doubles, the key directory as 28 shorts and the ASCII parameters
    ''' as a variable-length string. LibTiff.Net calls a registered extender for each file it opens,
    ''' so the extender has to be in place before Tiff.Open for these definitions to apply.
    ''' </summary>
    Public Shared Sub TagExtender(ByVal tif As Tiff)
        Dim exttag As TiffFieldInfo() = { _
        New TiffFieldInfo(TIFFTAG_PIXSCALE, 3, 3, TiffType.DOUBLE, FieldBit.Custom, False, True, "PixelScale"), _
        New TiffFieldInfo(TIFFTAG_TIEPOINT, 6, 6, TiffType.DOUBLE, FieldBit.Custom, False, True, "TiePoint"), _
        New TiffFieldInfo(TIFFTAG_GEOKEYS, 28, 28, TiffType.SHORT, FieldBit.Custom, False, True, "GeoKeys"), _
        New TiffFieldInfo(TIFFTAG_GEOASCII, TiffFieldInfo.VARIABLE, TiffFieldInfo.VARIABLE, TiffType.ASCII, FieldBit.Custom, True, _
            False, "GeoASCII")}

        ' Adds the definitions to this Tiff's table of known fields.
        tif.MergeFieldInfo(exttag, exttag.Length)

        ' Runs the earlier extender afterwards, so the definitions it adds are not lost.
        If m_parentExtender IsNot Nothing Then
            m_parentExtender(tif)
        End If
    End Sub

End Class
