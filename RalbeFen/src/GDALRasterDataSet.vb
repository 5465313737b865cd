' Loads a raster file through GDAL into the GK_RasterLayer held in OutRas, building a
' System.Drawing bitmap along with its ground extent and value tables. OpenDataset drives
' everything. It reads the EPSG code from the file's projection and offers reprojection through a
' dialog when the code is not one of the UTM codes for mUTMZone. It then copies the geotransform
' and picks a CreateBitmap method from the band count and the first band's type and color
' interpretation. Every CreateBitmap method reads the shared CurrentDataSet and writes
' _OutRas.emBitmap, so they run only while OpenDataset holds the dataset open. Files whose TIFF
' description begins "AGI Analyzed:" are instead split into per-band .grd files, and the source is
' zipped.
Option Compare Text
Imports OSGeo.GDAL
Imports OSGeo.OSR
Imports GK_GDAL
Imports System.IO
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging

''' <summary>
''' OutRas must already hold a layer before OpenDataset is called, because every method here writes
''' into _OutRas and none of them creates it.
''' </summary>
Public Class GDALRasterDataSet
    ''' <summary>
    ''' OpenDataset opens this dataset and the CreateBitmap methods read it through GetRasterBand.
    ''' OpenDataset disposes it before unstacking or once the bitmap is built, so it must not be
    ''' used after OpenDataset returns.
    ''' </summary>
    Dim CurrentDataSet As OSGeo.GDAL.Dataset
    ''' <summary>
    ''' PercentComplete is meant as 0 to 100. It is raised from the pixel loops, between band reads,
    ''' and from GDALProgressFunc during reprojection.
    ''' </summary>
    Public Event Progress(ByVal Task As String, ByVal PercentComplete As Integer)
    ''' <summary>
    ''' Hide False shows the progress display with Task as its caption, and True hides it again.
    ''' </summary>
    Public Event ProgressShowHide(ByVal Hide As Boolean, ByVal Task As String)
    ''' <summary>
    ''' Held as text although it is compared with, and assigned, integer codes. Those expressions
    ''' compile only with implicit conversion, so a code such as 32614 round-trips through its text
    ''' form.
    ''' </summary>
    Public Property EPSGCode As String
    Public Property OutRas As GK_RasterLayer

    ''' <summary>
    ''' Returns True when a bitmap was produced or the file was unstacked. Returns False when
    ''' reprojection is cancelled or emBitmap is Nothing after the band dispatch. On success _OutRas
    ''' carries the bitmap, extent, layer name and source kind. It also carries either a value table
    ''' (single-value layers) or per-channel statistics (multiband layers).
    ''' </summary>
    Public Function OpenDataset(ByVal FileName As String) As Boolean
        ' Default result; the explicit Return statements below set the real outcome.
        OpenDataset = False
        ' Opened read-only. Nothing in this method writes to the source file, although
        ' UnstackBands may later archive and delete it.
        CurrentDataSet = OSGeo.GDAL.Gdal.Open(FileName, Access.GA_ReadOnly)
        Dim projection As String = CurrentDataSet.GetProjection
        ' Zero means the WKT was classed as neither geographic nor projected.
        _EPSGCode = GetEPSGCode(projection)

        ' A file with no usable code is taken to use the EPSG 326xx UTM code for mUTMZone, so the
        ' test on the next line passes and no reprojection is offered. Example: mUTMZone 14 gives
        ' 32614.
        If _EPSGCode = 0 Then EPSGCode = (32600 + mUTMZone)
        ' Only the 326xx and 269xx codes for the zone in mUTMZone are accepted as they stand. Any
        ' other code goes through the reprojection dialog, for example a geographic 4326 file or a
        ' UTM file in another zone. Example: zone 14 accepts 32614 and 26914 but not 32615.
        If (_EPSGCode <> (32600 + mUTMZone)) And (_EPSGCode <> (26900 + mUTMZone)) Then
            ' The dataset is released first so that this handle is not held open while the
            ' converter reads the same file.
            CurrentDataSet.FlushCache()
            CurrentDataSet.Dispose()

            Dim TifConverter As New DialogReProjectRaster
            TifConverter.TIFFileName = FileName
            If TifConverter.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The reprojected file is written in the same directory as the source, under the
                ' name chosen in the dialog.
                Dim MovedFileName As String = Path.Combine(Path.GetDirectoryName(FileName), TifConverter.OutFileName)
                Dim Resolution As Single = TifConverter.OutputResolution
                Dim OutEPSG As Integer = TifConverter.OutputEPSG
                RaiseEvent ProgressShowHide(False, "Re-Projecting Raster")
                ' Converts from the file's own code to the EPSG code chosen in the dialog, at the
                ' chosen output resolution, reporting through GDALProgressFunc.
                Gk_GDAL.GdalRaster.ReprojectRaster(FileName, MovedFileName,
                                                  CInt(_EPSGCode), OutEPSG, AddressOf GDALProgressFunc, False, Resolution, 2)
                RaiseEvent ProgressShowHide(True, "")
                ' From here on FileName is the reprojected copy. The layer name, world-file
                ' lookups and any unstacking all use it rather than the path the caller passed.
                FileName = MovedFileName
            Else
                ' Cancelling leaves _OutRas untouched, with CurrentDataSet already disposed.
                Return False
            End If
            ' The reprojected file's code is read again but not rechecked, so a dialog choice
            ' outside the accepted zone codes is kept as it is.
            CurrentDataSet = OSGeo.GDAL.Gdal.Open(FileName, Access.GA_ReadOnly)
            projection = CurrentDataSet.GetProjection
            _EPSGCode = GetEPSGCode(projection)
        End If

        If _EPSGCode Is Nothing Then
            MessageBox.Show("This is not a Geo-Tiff, assuming it to be UTM in Zone " & mUTMZone)
            _EPSGCode = 32600 + mUTMZone
        End If

        ' GDAL geotransform order: element 0 is the top-left X, 1 the pixel width, 3 the top-left
        ' Y and 5 the pixel height, which is negative for north-up images. The rotation terms 2
        ' and 4 are not read, so the layer is treated as unrotated.
        Dim vals(5) As Double
        CurrentDataSet.GetGeoTransform(vals)
        With _OutRas
            .UpperLeftX = vals(0)
            .XResolution = vals(1)
            .UpperLeftY = vals(3)
            ' Stored positive so the extent below can subtract it going down. Example: -0.5
            ' becomes 0.5.
            .YResolution = Math.Abs(vals(5))
            .RasterWidth = CurrentDataSet.RasterXSize
            .RasterHeight = CurrentDataSet.RasterYSize
        End With


        ' Counts without a case below (2, 6, 8 and more) load no bitmap in this method.
        Dim BandCount = CurrentDataSet.RasterCount
        _OutRas.BandCount = BandCount
        Select Case BandCount
            Case 1
                Dim RasterBand1 = CurrentDataSet.GetRasterBand(1)
                Dim DataType = RasterBand1.DataType
                Dim ColorInterp = RasterBand1.GetRasterColorInterpretation()
                ' Byte bands are loaded directly, with a gray ramp or the file palette depending
                ' on interpretation. UInt16 and Float32 bands are rescaled to palette indexes 0 to
                ' 254. A Byte band with any other interpretation, or any other data type, creates
                ' no bitmap.
                Select Case DataType
                    Case DataType.GDT_Byte
                        Select Case ColorInterp
                            Case ColorInterp.GCI_GrayIndex
                                CreateBitmap8BitGrayScale(FileName, 1)
                            Case ColorInterp.GCI_PaletteIndex
                                CreateBitmap8BppIndexed(FileName, 1)
                        End Select
                    Case DataType.GDT_UInt16
                        CreateBitmapUIntGrayScale(FileName, 1)
                    Case DataType.GDT_Float32
                        CreateBitmapFloat32(FileName, 1)
                    Case Else
                        ' Do Nothing yet.
                End Select
            Case 3
                Dim RasterBand1 = CurrentDataSet.GetRasterBand(1)
                Dim Datatype = RasterBand1.DataType
                Dim ColorInterp = RasterBand1.GetRasterColorInterpretation()
                ' Only the band handle is released; the dataset stays open for the loaders.
                RasterBand1.Dispose()
                ' Reads the TIFF image-description tag; Nothing means the tag is absent.
                Dim ImageDescription As String = CurrentDataSet.GetMetadataItem("TIFFTAG_IMAGEDESCRIPTION", "")
                If ImageDescription IsNot Nothing Then
                    ' Tagged files are unstacked instead of displayed. The dataset is closed first
                    ' because UnstackBands opens the file itself and the archiving step deletes
                    ' it. The early return leaves the bitmap, layer name and corner fields unset
                    ' by this call.
                    If ImageDescription.StartsWith("AGI Analyzed:") Then
                        CurrentDataSet.FlushCache()
                        CurrentDataSet.Dispose()
                        UnstackSelleToMultiBand(FileName, 3)
                        Return True
                    End If
                End If
                ' Only the first band's interpretation is tested. A three-band file whose first
                ' band is not marked red, green or blue gets no bitmap from this call.
                If ColorInterp = ColorInterp.GCI_BlueBand Or
                        ColorInterp = ColorInterp.GCI_GreenBand Or
                        ColorInterp = ColorInterp.GCI_RedBand Then
                    CreateBitmap3BandTif(FileName)
                End If
            Case 4
                Dim RasterBand1 = CurrentDataSet.GetRasterBand(1)
                Dim Datatype = RasterBand1.DataType
                Dim ColorInterp = RasterBand1.GetRasterColorInterpretation()
                RasterBand1.Dispose()
                ' Same test as for three bands. The fourth band can still be shown by choosing it
                ' in the band dialog or world file that CreateBitmap4BandTif reads.
                If ColorInterp = ColorInterp.GCI_BlueBand Or
                        ColorInterp = ColorInterp.GCI_GreenBand Or
                        ColorInterp = ColorInterp.GCI_RedBand Then
                    CreateBitmap4BandTif(FileName)
                End If

            Case 5
                Dim RasterBand1 = CurrentDataSet.GetRasterBand(1)
                Dim Datatype = RasterBand1.DataType
                Dim ColorInterp = RasterBand1.GetRasterColorInterpretation()
                Dim Metadata As String() = CurrentDataSet.GetMetadata("")
                Dim ImageDescription As String = CurrentDataSet.GetMetadataItem("TIFFTAG_IMAGEDESCRIPTION", "")
                RasterBand1.Dispose()
                ' Same unstacking rule as for three bands, with five output names.
                If ImageDescription IsNot Nothing AndAlso ImageDescription.StartsWith("AGI Analyzed:") Then
                    CurrentDataSet.FlushCache()
                    CurrentDataSet.Dispose()
                    UnstackSelleToMultiBand(FileName, 5)
                    Return True
                End If

                ' Five-band files also pass when the first band's interpretation is Undefined.
                If ColorInterp = ColorInterp.GCI_BlueBand Or
                        ColorInterp = ColorInterp.GCI_GreenBand Or
                        ColorInterp = ColorInterp.GCI_RedBand Or ColorInterp = ColorInterp.GCI_Undefined Then
                    CreateBitmap5BandTif(FileName)
                End If
            Case 7
                Dim RasterBand1 = CurrentDataSet.GetRasterBand(1)
                Dim Datatype = RasterBand1.DataType
                Dim ColorInterp = RasterBand1.GetRasterColorInterpretation()
                RasterBand1.Dispose()
                ' The interpretation is overwritten with red, so a seven-band file always reaches
                ' CreateBitMap7BandTif whatever the file declares.
                ColorInterp = ColorInterp.GCI_RedBand
                If ColorInterp = ColorInterp.GCI_BlueBand Or
                        ColorInterp = ColorInterp.GCI_GreenBand Or
                        ColorInterp = ColorInterp.GCI_RedBand Then
                    CreateBitMap7BandTif(FileName)
                End If
        End Select


        ' The bitmap is complete here, so the dataset is no longer needed; CalcImageStats below
        ' works on the bitmap alone.
        CurrentDataSet.FlushCache()
        CurrentDataSet.Dispose()


        With _OutRas
            ' Set before CalcImageStats, which derives its .IMG_STA cache path from LayerName.
            .LayerName = FileName

            Dim RasterWidth As Double
            Dim RasterHeight As Double
            Dim ImageMin As Single
            Dim ImageMax As Single
            If Not (_OutRas.emBitmap Is Nothing) Then


                ' Taken from the bitmap, which the loaders size from the dataset, so these
                ' normally match the sizes read from GDAL above.
                .RasterWidth = _OutRas.emBitmap.Width
                .RasterHeight = _OutRas.emBitmap.Height

                ' Ground size is pixel count times resolution. Example: 2000 columns at 0.5 give
                ' 1000 units, so an UpperLeftX of 500000 yields a LowerRightX of 501000.
                RasterWidth = .RasterWidth * .XResolution
                RasterHeight = .RasterHeight * .YResolution

                .LowerRightX = .UpperLeftX + RasterWidth
                ' Y falls going down the image, so the lower edge is the upper edge minus the
                ' ground height.
                .LowerRightY = .UpperLeftY - RasterHeight
                .Units = ""
                .Visible = True
                .CenterX = .UpperLeftX + RasterWidth * 0.5
                .CenterY = .LowerRightY - RasterHeight * 0.5

                ' Single-value layers (indexed or 16-bit gray) can be queried per pixel. Their
                ' value range comes from the .tfw extras when present, otherwise from the table
                ' the band loader built, or the index itself where it built none.
                If .emBitmap.PixelFormat = Imaging.PixelFormat.Format8bppIndexed Or
                        .emBitmap.PixelFormat = Imaging.PixelFormat.Format16bppGrayScale Then
                    .CanGetValue = True
                    .RasterSource = LayerSource.TIFFile
                    ' When a .tfw exists beside the image, it is read for the value range ImageMin
                    ' to ImageMax, which CalcImageValueArray turns into the per-index value table.
                    ' The same call also receives the layer's corner, resolution, units and
                    ' precision fields.
                    Dim WorldFileName = Path.ChangeExtension(FileName, ".tfw")
                    Dim FI As New FileInfo(WorldFileName)
                    If FI.Exists Then
                        Dim WFS As New WorldFileSubs
                        WFS.ReadWorldFile(WorldFileName, .UpperLeftY, .UpperLeftX, .XResolution, .YResolution, ImageMin, ImageMax, .Units, .DecimalPrecision)
                        .CalcImageValueArray(ImageMin, ImageMax)
                    ElseIf .ImageValues Is Nothing Then
                        .CalcImageValueArray(0, 254)
                    End If
                Else
                    ' Multiband layers are not queried per pixel; per-channel statistics are
                    ' loaded for them instead.
                    .RasterSource = LayerSource.MB_TIFFile
                    .CanGetValue = False
                    ' Needs LayerName, RasterWidth and RasterHeight, all set above.
                    CalcImageStats()
                End If
                Return True
            Else
                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' Loaders in this class only test whether the result exceeds 1, which separates Byte (1) from
    ''' wider types. UnstackBands instead stores the result as a DataType, which its band-name
    ''' checks then replace. Unlisted types return 0, which the loaders treat like Byte.
    ''' </summary>
    Private Shared Function GetByteSize(ByVal value As DataType) As Integer
        Select Case value
            Case DataType.GDT_Byte
                Return 1
            Case DataType.GDT_Int16
                Return 4
            Case DataType.GDT_Int32
                Return 8
            Case DataType.GDT_Float64
                Return 11
            Case DataType.GDT_Float32
                Return 8
            Case DataType.GDT_UInt16
                Return 4
            Case DataType.GDT_UInt32
                Return 8
            Case DataType.GDT_CFloat64
                Return 64
            Case DataType.GDT_CFloat32
                Return 32
            Case DataType.GDT_CInt16
                Return 16
            Case DataType.GDT_CInt32
                Return 32
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Parses the WKT into an OSR SpatialReference and returns the authority code of its top node:
    ''' GEOGCS for geographic systems, PROJCS for projected ones. Anything else returns 0. OSR
    ''' returns the code as text, and it is converted to Integer on return.
    ''' </summary>
    Private Function GetEPSGCode(ByVal src_wkt As String) As Integer
        Dim sref As New OSGeo.OSR.SpatialReference("")
        sref.ImportFromWkt(src_wkt)
        Dim authority As String


        ' OSR reports true as 1, so the test compares with 1 rather than True.
        If sref.IsGeographic = 1 Then
            authority = "GEOGCS"
            sref.GetAuthorityName(authority)
            Return sref.GetAuthorityCode(authority)
        ElseIf sref.IsProjected = 1 Then
            authority = "PROJCS"
            sref.GetAuthorityName(authority)
            Return sref.GetAuthorityCode(authority)
        Else
            Return 0
        End If

    End Function


    ''' <summary>
    ''' Copies the band's own color table into the bitmap palette, then lets GDAL write the byte
    ''' values straight into the locked bitmap memory. Any exception inside the Try is caught and
    ''' dropped, but the Finally still unlocks. The method then returns with whatever the bitmap
    ''' held at that point.
    ''' </summary>
    Private Sub CreateBitmap8BppIndexed(ByVal RasterName As String, ByVal BandNumber As Integer)

        Dim RasterBand1 = CurrentDataSet.GetRasterBand(BandNumber)
        Dim colorTable = RasterBand1.GetRasterColorTable()
        Dim Y = CurrentDataSet.RasterYSize
        Dim X = CurrentDataSet.RasterXSize
        _OutRas.emBitmap = New Bitmap(X, Y, Imaging.PixelFormat.Format8bppIndexed)
        Dim bmd_Out = _OutRas.emBitmap.LockBits(New Rectangle(0, 0, X, Y), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)
        Try

            ' Entries are copied in order, so color-table index J becomes palette index J and
            ' pixel bytes keep their meaning.
            Dim EntryCount As Integer = colorTable.GetCount
            Dim cpal As ColorPalette = _OutRas.emBitmap.Palette
            Dim Entry As ColorEntry

            For J = 0 To EntryCount - 1
                Entry = colorTable.GetColorEntry(J)
                ' GDAL color entries hold red, green, blue and alpha in c1 to c4, while FromArgb
                ' takes alpha first.
                cpal.Entries(J) = Drawing.Color.FromArgb(Entry.c4, Entry.c1, Entry.c2, Entry.c3)
            Next
            ' Bitmap.Palette returns a copy, so the edited palette only takes effect when assigned
            ' back.
            _OutRas.emBitmap.Palette = cpal


            Dim stride As Integer = bmd_Out.Stride
            Dim scan0 As System.IntPtr = bmd_Out.Scan0
            ' A pixel spacing of 1 and a line spacing equal to the bitmap stride let GDAL skip the
            ' padding GDI+ adds to each row. Example: 1001 columns give a stride of 1004, so row 1
            ' starts 1004 bytes after row 0.
            RasterBand1.ReadRaster(0, 0, X, Y,
                    scan0, X, Y, DataType.GDT_Byte, 1, stride)

        Catch ex As Exception

        Finally
            ' Runs even when the read fails, so the bitmap is never left locked.
            _OutRas.emBitmap.UnlockBits(bmd_Out)
        End Try
    End Sub

    ''' <summary>
    ''' Same read as CreateBitmap8BppIndexed, but the palette is a fixed gray ramp in place of any
    ''' color table the band carries.
    ''' </summary>
    Private Sub CreateBitmap8BitGrayScale(ByVal RasterName As String, ByVal BandNumber As Integer)
        Dim RasterBand1 = CurrentDataSet.GetRasterBand(BandNumber)
        Dim colorTable = RasterBand1.GetRasterColorTable()
        Dim Y As Integer = CurrentDataSet.RasterYSize
        Dim X As Integer = CurrentDataSet.RasterXSize
        _OutRas.emBitmap = New Bitmap(X, Y, Imaging.PixelFormat.Format8bppIndexed)

        Dim bmd_Out = _OutRas.emBitmap.LockBits(New Rectangle(0, 0, X, Y), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)

        Try
            Dim EntryCount As Integer = 256
            Dim cpal As ColorPalette = _OutRas.emBitmap.Palette
            For j = 0 To EntryCount - 1
                ' Index j shows as gray level j, fully opaque, so each byte value is its own
                ' brightness.
                cpal.Entries(j) = Drawing.Color.FromArgb(255, j, j, j)
            Next
            _OutRas.emBitmap.Palette = cpal

            Dim stride As Integer = bmd_Out.Stride
            Dim scan0 As System.IntPtr = bmd_Out.Scan0
            RasterBand1.ReadRaster(0, 0, X, Y,
                    scan0, X, Y, DataType.GDT_Byte, 1, stride)

        Catch ex As Exception

        Finally

            _OutRas.emBitmap.UnlockBits(bmd_Out)
        End Try
    End Sub

    ''' <summary>
    ''' Rescales a 16-bit band into an 8-bit indexed bitmap. Values from Min to Max map to indexes 0
    ''' to 254, no-data pixels take ByteNullVal, and the ImageValues table lets the layer turn an
    ''' index back into a band value. The band is read as Single, rescaled in a managed buffer, and
    ''' copied back into the locked bitmap.
    ''' </summary>
    Private Sub CreateBitmapUIntGrayScale(ByVal RasterName As String, ByVal BandNumber As Integer)
        Dim RasterBand1 = CurrentDataSet.GetRasterBand(BandNumber)
        Dim colorTable = RasterBand1.GetRasterColorTable()

        Dim Y As Integer = CurrentDataSet.RasterYSize
        Dim X As Integer = CurrentDataSet.RasterXSize
        _OutRas.emBitmap = New Bitmap(X, Y, Imaging.PixelFormat.Format8bppIndexed)


        _OutRas.emBitmap = New Bitmap(X, Y, Imaging.PixelFormat.Format8bppIndexed)
        Dim bmd_Out = _OutRas.emBitmap.LockBits(New Rectangle(0, 0, _OutRas.emBitmap.Width, _OutRas.emBitmap.Height),
            Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)


        ' Covers the whole locked image including row padding, so Idx below can address rows by
        ' stride.
        Dim RGB(bmd_Out.Stride * bmd_Out.Height - 1) As Byte

        ' Filling the buffer from the bitmap first keeps the padding bytes unchanged when the
        ' buffer is copied back.
        Marshal.Copy(bmd_Out.Scan0, RGB, 0, RGB.Length)

        Dim Raster(X * Y - 1) As Single
        ' Passing a Single array makes GDAL convert the 16-bit values to float; zero pixel and
        ' line spacing select GDAL's default tight packing.
        RasterBand1.ReadRaster(0, 0, X, Y, Raster, X, Y, 0, 0)
        Dim Min As Double, Max As Double, Mean As Double, StdDev As Double
        Dim NoDataValue As Double
        Dim HasNoData As Integer

        ' Exact statistics over the whole band, since approximation is not allowed.
        RasterBand1.ComputeStatistics(False, Min, Max, Mean, StdDev, Nothing, Nothing)

        RasterBand1.GetNoDataValue(NoDataValue, HasNoData)
        ' A file without a no-data value of its own keeps Single.MinValue as its only marker.
        If HasNoData = 0 Then NoDataValue = Single.MinValue
        Dim NoDataFloat As Single = CSng(NoDataValue)
        Dim i As Integer
        Dim LastIndex As Integer = Raster.GetUpperBound(0)
        Dim ProgVal As Integer
        Dim StepsSinceReport As Integer
        Dim ReportStep As Integer = CInt(LastIndex / 10)
        ' When the statistics' minimum equals the no-data marker, the marker itself was counted.
        ' Min and Max are then recomputed by scanning the pixels and skipping Single.MinValue.
        If Min = NoDataFloat Then
            Dim IMax As Integer = Integer.MinValue
            Dim IMin As Integer = Integer.MaxValue
            For Each value As Single In Raster
                If Not value = Single.MinValue Then
                    ' CInt rounds to the nearest whole number; 16-bit values are already whole.
                    If value > IMax Then IMax = CInt(value)
                    If value < IMin Then IMin = CInt(value)
                End If
                StepsSinceReport += 1
                If StepsSinceReport >= ReportStep Then
                    ProgVal = CInt(i / LastIndex * 100)
                    RaiseEvent Progress("Computing Min/Max", ProgVal)
                    StepsSinceReport = 0
                End If
            Next
            Min = IMin
            Max = IMax
        End If

        ' Using 254 steps puts the top value on index 254, leaving 255 for no-data. Example: Min
        ' 100 and Max 608 give an Increment of 2. If Max equals Min, Increment is 0 and the
        ' division below gives NaN, which Convert.ToByte rejects with an exception.
        Dim Increment As Double = (Max - Min) / 254
        Dim stride As Integer = bmd_Out.Stride
        ProgVal = 0
        ReportStep = CInt(LastIndex / 10)
        Dim Value1 As Integer
        Dim Row As Integer
        Dim col As Integer
        Dim Idx As Integer
        For i = 0 To LastIndex
            ' Value1 is Integer here, so the Single from the buffer is rounded before the no-data
            ' tests.
            Value1 = Raster(i)
            ' Turns the flat index into row and column, then into a strided buffer offset.
            ' Example: X 10, stride 12 and i 23 give Row 2, col 3 and Idx 27.
            Row = Floor(i / X)
            col = i - Row * X
            Idx = Row * stride + col
            ' Either the file's no-data value or the Single.MinValue marker sends the pixel to
            ' ByteNullVal.
            If Value1 = NoDataValue Or Value1 = Single.MinValue Then
                RGB(Idx) = ByteNullVal
            Else
                Dim NewValue As Double = (Value1 - Min) / Increment
                ' Convert.ToByte rounds to the nearest integer, with ties going to the even one.
                ' Example with Min 100 and Increment 2: 354 gives 127, while 355 gives 127.5 and
                ' rounds to 128. A value outside Min to Max produces a result outside 0 to 255 and
                ' throws.
                RGB(Idx) = Convert.ToByte(NewValue)
            End If
            StepsSinceReport += 1
            If StepsSinceReport >= ReportStep Then
                ProgVal = CInt(i / LastIndex * 100)
                RaiseEvent Progress("Loading Image", ProgVal)
                StepsSinceReport = 0
            End If
        Next

        ' Gray ramp for every index. FromArgb with three arguments is fully opaque, so index 255
        ' is already white before the next line sets it again.
        Dim colors As ColorPalette = _OutRas.emBitmap.Palette
        For ColorIndex = 0 To 255
            colors.Entries(ColorIndex) = Drawing.Color.FromArgb(ColorIndex, ColorIndex, ColorIndex)
        Next
        colors.Entries(255) = Drawing.Color.FromArgb(255, 255, 255)
        _OutRas.emBitmap.Palette = colors
        ' The buffer must be copied back before UnlockBits, which ends access to the bitmap
        ' memory.
        Marshal.Copy(RGB, 0, bmd_Out.Scan0, RGB.Length)
        _OutRas.emBitmap.UnlockBits(bmd_Out)
        _OutRas.CanGetValue = True
        ' Index k maps back to Min plus k times Increment. Example: Min 100, Increment 2 and index
        ' 127 give 354. Index 255 maps to SingleNullVal for no-data.
        Dim RasValues(255) As Double
        RasValues(255) = SingleNullVal
        For ColorIndex = 0 To 254
            RasValues(ColorIndex) = Min + (ColorIndex * Increment)
        Next
        ' Because ImageValues is now set, OpenDataset skips its fallback to CalcImageValueArray(0,
        ' 254) when no .tfw exists.
        _OutRas.ImageValues = RasValues
    End Sub

    ''' <summary>
    ''' Same rescaling as CreateBitmapUIntGrayScale, applied to 32-bit float bands, with fractions
    ''' kept until the final byte conversion.
    ''' </summary>
    Private Sub CreateBitmapFloat32(ByVal RasterName As String, ByVal BandNumber As Integer)
        Dim RasterBand1 = CurrentDataSet.GetRasterBand(BandNumber)
        Dim colorTable = RasterBand1.GetRasterColorTable()

        Dim Y As Integer = CurrentDataSet.RasterYSize
        Dim X As Integer = CurrentDataSet.RasterXSize
        _OutRas.emBitmap = New Bitmap(X, Y, Imaging.PixelFormat.Format8bppIndexed)


        _OutRas.emBitmap = New Bitmap(X, Y, Imaging.PixelFormat.Format8bppIndexed)
        Dim bmd_Out = _OutRas.emBitmap.LockBits(New Rectangle(0, 0, _OutRas.emBitmap.Width, _OutRas.emBitmap.Height),
            Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)


        Dim RGB(bmd_Out.Stride * bmd_Out.Height - 1) As Byte

        Marshal.Copy(bmd_Out.Scan0, RGB, 0, RGB.Length)


        Dim Raster(X * Y - 1) As Single
        RasterBand1.ReadRaster(0, 0, X, Y, Raster, X, Y, 0, 0)
        ' The file's own no-data value stays out of the statistics; the pixel loop below also
        ' tests Single.MinValue.

        Dim Min As Double, Max As Double, Mean As Double, StdDev As Double
        Dim NoDataValue As Double
        Dim HasNoData As Integer

        RasterBand1.ComputeStatistics(False, Min, Max, Mean, StdDev, Nothing, Nothing)

        RasterBand1.GetNoDataValue(NoDataValue, HasNoData)
        ' A file without a no-data value of its own keeps Single.MinValue as its only marker.
        If HasNoData = 0 Then NoDataValue = Single.MinValue
        ' Unlike the 16-bit loader, the rescan test compares against Single.MinValue itself rather
        ' than the file's no-data value.
        Dim NoDataFloat As Single = Single.MinValue
        Dim i As Integer
        Dim LastIndex As Integer = Raster.GetUpperBound(0)
        Dim ProgVal As Integer
        Dim StepsSinceReport As Integer
        Dim ReportStep As Integer = CInt(LastIndex / 10)
        ' Triggers only when the band's exact minimum is Single.MinValue, meaning that marker was
        ' counted in the statistics.
        If Min = NoDataFloat Then
            Dim FMax As Single = Single.MinValue
            Dim FMin As Single = Single.MaxValue
            For Each value In Raster
                If Not value = Single.MinValue Then
                    If value > FMax Then FMax = value
                    If value < FMin Then FMin = value
                End If
                StepsSinceReport += 1
                If StepsSinceReport >= ReportStep Then
                    ProgVal = CInt(i / LastIndex * 100)
                    RaiseEvent Progress("Computing Min/Max", ProgVal)
                    StepsSinceReport = 0
                End If
            Next
            Min = FMin
            Max = FMax
        End If

        ' Example: Min -1 and Max 1 give an Increment of about 0.007874, so 0 maps to index 127
        ' and 1 maps to 254.
        Dim Increment As Double = (Max - Min) / 254
        Dim stride As Integer = bmd_Out.Stride
        ProgVal = 0
        ReportStep = CInt(LastIndex / 10)
        ' Single, so fractional values survive until Convert.ToByte rounds the scaled result.
        Dim Value1 As Single
        Dim Row As Integer
        Dim col As Integer
        Dim Idx As Integer
        For i = 0 To LastIndex
            Value1 = Raster(i)
            Row = Floor(i / X)
            col = i - Row * X
            Idx = Row * stride + col
            If Value1 = NoDataValue Or Value1 = Single.MinValue Then
                RGB(Idx) = ByteNullVal
            Else
                Dim NewValue As Double = (Value1 - Min) / Increment
                RGB(Idx) = Convert.ToByte(NewValue)
            End If
            StepsSinceReport += 1
            If StepsSinceReport >= ReportStep Then
                ProgVal = CInt(i / LastIndex * 100)
                RaiseEvent Progress("Loading Image", ProgVal)
                StepsSinceReport = 0
            End If
        Next

        Dim colors As ColorPalette = _OutRas.emBitmap.Palette
        For ColorIndex = 0 To 255
            colors.Entries(ColorIndex) = Drawing.Color.FromArgb(ColorIndex, ColorIndex, ColorIndex)
        Next
        colors.Entries(255) = Drawing.Color.FromArgb(255, 255, 255)
        _OutRas.emBitmap.Palette = colors
        Marshal.Copy(RGB, 0, bmd_Out.Scan0, RGB.Length)
        _OutRas.emBitmap.UnlockBits(bmd_Out)
        _OutRas.CanGetValue = True
        Dim RasValues(255) As Double
        RasValues(255) = SingleNullVal
        For ColorIndex = 0 To 254
            RasValues(ColorIndex) = Min + (ColorIndex * Increment)
        Next
        _OutRas.ImageValues = RasValues
    End Sub

    ''' <summary>
    ''' Builds a 24bpp or 48bpp RGB bitmap from three chosen bands, with the first chosen band
    ''' filling red, the second green and the third blue. Band order and names come from the world
    ''' file when it exists. Otherwise a dialog opens with the default order 1, 2, 3, and the choice
    ''' is saved to a new world file so later opens skip the dialog.
    ''' </summary>
    Private Sub CreateBitmap3BandTif(ByVal FileName As String)
        Dim WFS As New WorldFileSubs
        Dim WorldFileName As String = WFS.GetWorldFileName(FileName)
        Dim WorldFile As New FileInfo(WorldFileName)
        Dim FakeURX As Double, FakeURY As Double, FakeXResolution As Double,
            FakeYResolution As Double
        Dim Bands As Integer() = Nothing
        Dim BandNames As String() = Nothing
        Dim FakeFlag As Boolean
        Dim InterpMode As Integer
        Dim FakeDecimalPrecision As Single

        ' The georeferencing outputs of this read go into local variables, so the layer keeps the
        ' corner and resolutions set in OpenDataset.
        If WorldFile.Exists Then
            WFS.ReadWorldFile24(WorldFileName, FakeURX, FakeURY,
                    FakeXResolution, FakeYResolution, Bands, BandNames, FakeFlag, InterpMode, FakeDecimalPrecision)
        Else
            Bands = New Integer(2) {}
            BandNames = New String(2) {}
            Dim BandSel As New DialogBandSel
            Bands(0) = 1
            Bands(1) = 2
            Bands(2) = 3
            ' The dialog receives the default order and the layer's band count. Whatever Bands and
            ' BandNames hold after it closes is what gets saved, however the dialog was closed.
            BandSel.InitBandSel(FileName, _OutRas.BandCount, Bands, BandNames, False, InterpMode)
            BandSel.ShowDialog()

            ' Now recreate the world file
            WFS.CreateWorldFile24(WorldFileName, _OutRas.UpperLeftY, _OutRas.UpperLeftX,
                             _OutRas.XResolution, _OutRas.YResolution, Bands, BandNames, FakeFlag, InterpMode, FakeDecimalPrecision)
            ' Read back from the file just written, so the arrays and interpolation mode match
            ' what later opens will read.
            WFS.ReadWorldFile24(WorldFileName, _OutRas.UpperLeftY, _OutRas.UpperLeftX,
                     FakeXResolution, FakeYResolution, Bands, BandNames, FakeFlag, InterpMode, FakeDecimalPrecision)
            ' The integer stored in the world file is cast to a GDI+ interpolation mode.
            _OutRas.InterpolationMode = CType(InterpMode, System.Drawing.Drawing2D.InterpolationMode)
        End If


        ' Recorded on the layer so that the chosen band mapping travels with it.
        _OutRas.BandData = BandNames
        _OutRas.BandOrder = Bands

        ' GDAL band numbers start at 1.
        Dim RasterBand1 As Band = CurrentDataSet.GetRasterBand(Bands(0))
        Dim RasterBand2 As Band = CurrentDataSet.GetRasterBand(Bands(1))
        Dim RasterBand3 As Band = CurrentDataSet.GetRasterBand(Bands(2))
        Dim X As Integer = RasterBand1.XSize
        Dim Y As Integer = RasterBand1.YSize
        Dim DataTypeSize As Integer

        ' The first chosen band sets the bitmap depth for all three. A type wider than Byte gives
        ' 48bpp with 2 bytes per channel; otherwise the bitmap is 24bpp with 1 byte per channel.
        If GetByteSize(RasterBand1.DataType) > 1 Then
            ' Six bytes per pixel (three channels of two bytes) is the distance GDAL steps between
            ' consecutive pixels of one band.
            Dim PixelSpace As Integer = 6
            DataTypeSize = 2

            _OutRas.emBitmap = New Bitmap(CurrentDataSet.RasterXSize,
                                         CurrentDataSet.RasterYSize, Imaging.PixelFormat.Format48bppRgb)
            Dim bmd_Out = _OutRas.emBitmap.LockBits(New Rectangle(0, 0, X, Y),
                                                  Imaging.ImageLockMode.ReadWrite,
                                                  Imaging.PixelFormat.Format48bppRgb)
            ' Each read is converted by GDAL to 16-bit unsigned values, the size of a 48bpp channel,
            ' whatever the band types.
            Dim BandDataType = DataType.GDT_UInt16
            Try

                Dim stride As Integer = bmd_Out.Stride
                Dim scan0 As System.IntPtr = bmd_Out.Scan0
                RaiseEvent ProgressShowHide(False, "Loading Blue Band")
                ' GDI+ stores RGB pixels as blue, green, red. So the third chosen band goes at
                ' offset 0, the second at one channel width and the first at two. Example at
                ' 48bpp: the green sample of pixel (x 2, y 1) sits at scan0 plus stride plus 2
                ' times 6 plus 2.
                RasterBand3.ReadRaster(0, 0, X, Y,
                                scan0, X, Y, BandDataType, PixelSpace, stride)
                RaiseEvent Progress("Loading Green Band", 30)
                ' DoEvents lets the window repaint the progress display between the long band
                ' reads.
                Application.DoEvents()
                RasterBand2.ReadRaster(0, 0, X, Y,
                                       New IntPtr(scan0.ToInt64 + DataTypeSize), X, Y, BandDataType, PixelSpace, stride)
                RaiseEvent Progress("Loading Red Band", 60)
                Application.DoEvents()
                RasterBand1.ReadRaster(0, 0, X, Y,
                        New IntPtr(scan0.ToInt64 + (DataTypeSize * 2)), X, Y, BandDataType, PixelSpace, stride)
                RaiseEvent Progress("Finalizing", 90)
                Application.DoEvents()
            Finally
                ' Unlocks and hides the progress display even when a read throws; the exception
                ' then passes on to OpenDataset's caller.
                _OutRas.emBitmap.UnlockBits(bmd_Out)
                RaiseEvent ProgressShowHide(True, "")
            End Try
        Else
            ' Byte path: three bytes per pixel, one per channel.
            Dim PixelSpace As Integer = 3
            DataTypeSize = 1
            _OutRas.emBitmap = New Bitmap(CurrentDataSet.RasterXSize,
                                         CurrentDataSet.RasterYSize, Imaging.PixelFormat.Format24bppRgb)
            Dim bmd_Out = _OutRas.emBitmap.LockBits(New Rectangle(0, 0, X, Y),
                                                  Imaging.ImageLockMode.ReadWrite,
                                                  Imaging.PixelFormat.Format24bppRgb)
            ' The band's own type is used, which is Byte on this path.
            Dim BandDataType = RasterBand1.DataType
            Try

                Dim stride As Integer = bmd_Out.Stride
                Dim scan0 As System.IntPtr = bmd_Out.Scan0
                RaiseEvent ProgressShowHide(False, "Loading Blue Band")
                RasterBand3.ReadRaster(0, 0, X, Y,
                                scan0, X, Y, BandDataType, PixelSpace, stride)
                RaiseEvent Progress("Loading Green Band", 30)
                Application.DoEvents()
                RasterBand2.ReadRaster(0, 0, X, Y,
                                       New IntPtr(scan0.ToInt64 + DataTypeSize), X, Y, BandDataType, PixelSpace, stride)
                RaiseEvent Progress("Loading Red Band", 60)
                Application.DoEvents()
                RasterBand1.ReadRaster(0, 0, X, Y,
                        New IntPtr(scan0.ToInt64 + (DataTypeSize * 2)), X, Y, BandDataType, PixelSpace, stride)
                RaiseEvent Progress("Finalizing", 90)
                Application.DoEvents()
            Finally
                _OutRas.emBitmap.UnlockBits(bmd_Out)
                RaiseEvent ProgressShowHide(True, "")
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Same as CreateBitmap3BandTif, except that a band number of zero or less skips that channel,
    ''' leaving it as the new bitmap had it. The bitmap depth follows the first band actually
    ''' present.
    ''' </summary>
    Private Sub CreateBitmap4BandTif(ByVal FileName As String)
        Dim WFS As New WorldFileSubs
        Dim WorldFileName As String = WFS.GetWorldFileName(FileName)
        Dim WorldFile As New FileInfo(WorldFileName)
        Dim FakeURX As Double, FakeURY As Double, FakeXResolution As Double,
            FakeYResolution As Double
        Dim Bands As Integer() = Nothing
        Dim BandNames As String() = Nothing
        Dim FakeFlag As Boolean
        Dim InterpMode As Integer
        Dim FakeDecimalPrecision As Single

        If WorldFile.Exists Then
            WFS.ReadWorldFile24(WorldFileName, FakeURX, FakeURY,
                    FakeXResolution, FakeYResolution, Bands, BandNames, FakeFlag, InterpMode, FakeDecimalPrecision)
        Else
            Dim BandSel As New DialogBandSel
            Bands = New Integer(2) {}
            BandNames = New String(2) {}
            Bands(0) = 1
            Bands(1) = 2
            Bands(2) = 3

            BandSel.InitBandSel(FileName, _OutRas.BandCount, Bands, BandNames, False, InterpMode)
            BandSel.ShowDialog()

            ' Now recreate the world file
            WFS.CreateWorldFile24(WorldFileName, _OutRas.UpperLeftY, _OutRas.UpperLeftX,
                             _OutRas.XResolution, _OutRas.YResolution, Bands, BandNames, FakeFlag, InterpMode, FakeDecimalPrecision)
            WFS.ReadWorldFile24(WorldFileName, _OutRas.UpperLeftY, _OutRas.UpperLeftX,
                     FakeXResolution, FakeYResolution, Bands, BandNames, FakeFlag, InterpMode, FakeDecimalPrecision)
            _OutRas.InterpolationMode = CType(InterpMode, System.Drawing.Drawing2D.InterpolationMode)
        End If

        _OutRas.BandData = BandNames
        _OutRas.BandOrder = Bands

        Dim RasterBand1 As Band = Nothing
        Dim RasterBand2 As Band = Nothing
        Dim RasterBand3 As Band = Nothing
        ' A non-positive band number leaves the band Nothing, and the matching read below is
        ' skipped.
        If Bands(0) > 0 Then RasterBand1 = CurrentDataSet.GetRasterBand(Bands(0))
        If Bands(1) > 0 Then RasterBand2 = CurrentDataSet.GetRasterBand(Bands(1))
        If Bands(2) > 0 Then RasterBand3 = CurrentDataSet.GetRasterBand(Bands(2))
        Dim X As Integer = CurrentDataSet.RasterXSize
        Dim Y As Integer = CurrentDataSet.RasterYSize
        Dim DataTypeSize As OSGeo.GDAL.DataType
        Dim DataType As OSGeo.GDAL.DataType

        ' If no band is present, DataTypeSize stays 0 and the 24bpp path runs with every read
        ' skipped.
        If Not (RasterBand1 Is Nothing) Then
            DataTypeSize = GetByteSize(RasterBand1.DataType)
            DataType = RasterBand1.DataType
        ElseIf Not (RasterBand2 Is Nothing) Then
            DataTypeSize = GetByteSize(RasterBand2.DataType)
            DataType = RasterBand2.DataType
        ElseIf Not (RasterBand3 Is Nothing) Then
            DataTypeSize = GetByteSize(RasterBand3.DataType)
            DataType = RasterBand3.DataType
        End If


        ' As in the three-band loader, any wider type is read as 16-bit unsigned, two bytes per
        ' channel.
        If DataTypeSize > 1 Then
            Dim PixelSpace As Integer = 6
            DataTypeSize = 2
            DataType = OSGeo.GDAL.DataType.GDT_UInt16

            _OutRas.emBitmap = New Bitmap(CurrentDataSet.RasterXSize,
                                          CurrentDataSet.RasterYSize, Imaging.PixelFormat.Format48bppRgb)
            Dim bmd_Out = _OutRas.emBitmap.LockBits(New Rectangle(0, 0, X, Y),
                                                    Imaging.ImageLockMode.ReadWrite,
                                                    Imaging.PixelFormat.Format48bppRgb)

            Try

                Dim stride As Integer = bmd_Out.Stride
                Dim scan0 As System.IntPtr = bmd_Out.Scan0
                RaiseEvent ProgressShowHide(False, "Loading Red Band")
                Application.DoEvents()
                ' The third chosen band goes at offset 0 (blue in GDI+ order), the second at one
                ' channel width and the first at two.
                If Not (RasterBand3 Is Nothing) Then RasterBand3.ReadRaster(0, 0, X, Y,
                                                   scan0, X, Y, DataType, PixelSpace, stride)
                RaiseEvent Progress("Loading Green Band", 30)
                Application.DoEvents()
                If Not (RasterBand2 Is Nothing) Then RasterBand2.ReadRaster(0, 0, X, Y,
                                       New IntPtr(scan0.ToInt64 + DataTypeSize), X, Y, DataType, PixelSpace, stride)
                RaiseEvent Progress("Loading Blue Band", 60)
                Application.DoEvents()
                If Not (RasterBand1 Is Nothing) Then RasterBand1.ReadRaster(0, 0, X, Y,
                        New IntPtr(scan0.ToInt64 + (DataTypeSize * 2)), X, Y, DataType, PixelSpace, stride)
                RaiseEvent Progress("Finalizing", 90)
                Application.DoEvents()
            Finally
                _OutRas.emBitmap.UnlockBits(bmd_Out)
                RaiseEvent ProgressShowHide(True, "")
            End Try
        Else
            ' Byte path at three bytes per pixel; DataType keeps the type of the first band
            ' present.
            Dim PixelSpace As Integer = 3
            DataTypeSize = 1
            _OutRas.emBitmap = New Bitmap(CurrentDataSet.RasterXSize,
                                         CurrentDataSet.RasterYSize, Imaging.PixelFormat.Format24bppRgb)
            Dim bmd_Out = _OutRas.emBitmap.LockBits(New Rectangle(0, 0, X, Y),
                                                  Imaging.ImageLockMode.ReadWrite,
                                                  Imaging.PixelFormat.Format24bppRgb)
            Try


                Dim stride As Integer = bmd_Out.Stride
                Dim scan0 As System.IntPtr = bmd_Out.Scan0
                RaiseEvent ProgressShowHide(False, "Loading Blue Band")
                Application.DoEvents()
                If Not (RasterBand3 Is Nothing) Then RasterBand3.ReadRaster(0, 0, X, Y,
                                scan0, X, Y, DataType, PixelSpace, stride)
                RaiseEvent Progress("Loading Green Band", 30)
                Application.DoEvents()
                If Not (RasterBand2 Is Nothing) Then RasterBand2.ReadRaster(0, 0, X, Y,
                                       New IntPtr(scan0.ToInt64 + DataTypeSize), X, Y, DataType, PixelSpace, stride)
                RaiseEvent Progress("Loading Red Band", 60)
                Application.DoEvents()
                If Not (RasterBand1 Is Nothing) Then RasterBand1.ReadRaster(0, 0, X, Y,
                        New IntPtr(scan0.ToInt64 + (DataTypeSize * 2)), X, Y, DataType, PixelSpace, stride)
                RaiseEvent Progress("Finalizing", 90)
                Application.DoEvents()

            Finally
                _OutRas.emBitmap.UnlockBits(bmd_Out)
                RaiseEvent ProgressShowHide(True, "")
            End Try

        End If

    End Sub


    ''' <summary>
    ''' Same band selection and channel layout as CreateBitmap3BandTif, but no progress events are
    ''' raised during the band reads.
    ''' </summary>
    Private Sub CreateBitmap5BandTif(ByVal FileName As String)
        Dim WFS As New WorldFileSubs
        Dim WorldFileName As String = WFS.GetWorldFileName(FileName)
        Dim WorldFile As New FileInfo(WorldFileName)
        Dim FakeURX As Double, FakeURY As Double, FakeXResolution As Double,
            FakeYResolution As Double
        Dim Bands As Integer() = Nothing
        Dim BandNames As String() = Nothing
        Dim FakeFlag As Boolean
        Dim InterpMode As Integer
        Dim FakeDecimalPrecision As Single

        If WorldFile.Exists Then
            WFS.ReadWorldFile24(WorldFileName, FakeURX, FakeURY,
                    FakeXResolution, FakeYResolution, Bands, BandNames, FakeFlag, InterpMode, FakeDecimalPrecision)
        Else
            Bands = New Integer(2) {}
            BandNames = New String(2) {}
            Dim BandSel As New DialogBandSel
            Bands(0) = 1
            Bands(1) = 2
            Bands(2) = 3
            BandSel.InitBandSel(FileName, _OutRas.BandCount, Bands, BandNames, False, InterpMode)
            BandSel.ShowDialog()

            ' Now recreate the world file
            WFS.CreateWorldFile24(WorldFileName, _OutRas.UpperLeftY, _OutRas.UpperLeftX,
                             _OutRas.XResolution, _OutRas.YResolution, Bands, BandNames, FakeFlag, InterpMode, FakeDecimalPrecision)
            WFS.ReadWorldFile24(WorldFileName, _OutRas.UpperLeftY, _OutRas.UpperLeftX,
                     FakeXResolution, FakeYResolution, Bands, BandNames, FakeFlag, InterpMode, FakeDecimalPrecision)
            _OutRas.InterpolationMode = CType(InterpMode, System.Drawing.Drawing2D.InterpolationMode)
        End If


        _OutRas.BandData = BandNames
        _OutRas.BandOrder = Bands

        Dim RasterBand1 As Band = CurrentDataSet.GetRasterBand(Bands(0))
        Dim RasterBand2 As Band = CurrentDataSet.GetRasterBand(Bands(1))
        Dim RasterBand3 As Band = CurrentDataSet.GetRasterBand(Bands(2))
        Dim X As Integer = RasterBand1.XSize
        Dim Y As Integer = RasterBand1.YSize
        Dim DataTypeSize As Integer

        If GetByteSize(RasterBand1.DataType) > 1 Then
            Dim PixelSpace As Integer = 6
            DataTypeSize = 2

            _OutRas.emBitmap = New Bitmap(CurrentDataSet.RasterXSize,
                                         CurrentDataSet.RasterYSize, Imaging.PixelFormat.Format48bppRgb)
            Dim bmd_Out = _OutRas.emBitmap.LockBits(New Rectangle(0, 0, X, Y),
                                                  Imaging.ImageLockMode.ReadWrite,
                                                  Imaging.PixelFormat.Format48bppRgb)

            Dim BandDataType = DataType.GDT_UInt16
            Try

                Dim stride As Integer = bmd_Out.Stride
                Dim scan0 As System.IntPtr = bmd_Out.Scan0

                ' As in the other loaders, the third chosen band fills the blue slot at offset 0.
                RasterBand3.ReadRaster(0, 0, X, Y,
                                scan0, X, Y, BandDataType, PixelSpace, stride)

                RasterBand2.ReadRaster(0, 0, X, Y,
                                       New IntPtr(scan0.ToInt64 + DataTypeSize), X, Y, BandDataType, PixelSpace, stride)

                RasterBand1.ReadRaster(0, 0, X, Y,
                        New IntPtr(scan0.ToInt64 + (DataTypeSize * 2)), X, Y, BandDataType, PixelSpace, stride)
            Finally
                _OutRas.emBitmap.UnlockBits(bmd_Out)
            End Try
        Else
            Dim PixelSpace As Integer = 3
            DataTypeSize = 1
            _OutRas.emBitmap = New Bitmap(CurrentDataSet.RasterXSize,
                                         CurrentDataSet.RasterYSize, Imaging.PixelFormat.Format24bppRgb)
            Dim bmd_Out = _OutRas.emBitmap.LockBits(New Rectangle(0, 0, X, Y),
                                                  Imaging.ImageLockMode.ReadWrite,
                                                  Imaging.PixelFormat.Format24bppRgb)
            Dim BandDataType = RasterBand1.DataType
            Try


                Dim stride As Integer = bmd_Out.Stride
                Dim scan0 As System.IntPtr = bmd_Out.Scan0

                RasterBand3.ReadRaster(0, 0, X, Y,
                                scan0, X, Y, BandDataType, PixelSpace, stride)

                RasterBand2.ReadRaster(0, 0, X, Y,
                                       New IntPtr(scan0.ToInt64 + DataTypeSize), X, Y, BandDataType, PixelSpace, stride)

                RasterBand1.ReadRaster(0, 0, X, Y,
                        New IntPtr(scan0.ToInt64 + (DataTypeSize * 2)), X, Y, BandDataType, PixelSpace, stride)

            Finally
                _OutRas.emBitmap.UnlockBits(bmd_Out)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Same band selection, channel layout and progress reporting as CreateBitmap3BandTif;
    ''' OpenDataset sends every seven-band file here.
    ''' </summary>
    Private Sub CreateBitMap7BandTif(ByVal FileName As String)
        Dim WFS As New WorldFileSubs
        Dim WorldFileName As String = WFS.GetWorldFileName(FileName)
        Dim WorldFile As New FileInfo(WorldFileName)
        Dim FakeURX As Double, FakeURY As Double, FakeXResolution As Double,
            FakeYResolution As Double
        Dim Bands As Integer() = Nothing
        Dim BandNames As String() = Nothing
        Dim FakeFlag As Boolean
        Dim InterpMode As Integer
        Dim FakeDecimalPrecision As Single

        If WorldFile.Exists Then
            WFS.ReadWorldFile24(WorldFileName, FakeURX, FakeURY,
                    FakeXResolution, FakeYResolution, Bands, BandNames, FakeFlag, InterpMode, FakeDecimalPrecision)
        Else
            Bands = New Integer(2) {}
            BandNames = New String(2) {}
            Dim BandSel As New DialogBandSel
            Bands(0) = 1
            Bands(1) = 2
            Bands(2) = 3
            BandSel.InitBandSel(FileName, _OutRas.BandCount, Bands, BandNames, False, InterpMode)
            BandSel.ShowDialog()

            ' Now recreate the world file
            WFS.CreateWorldFile24(WorldFileName, _OutRas.UpperLeftY, _OutRas.UpperLeftX,
                             _OutRas.XResolution, _OutRas.YResolution, Bands, BandNames, FakeFlag, InterpMode, FakeDecimalPrecision)
            WFS.ReadWorldFile24(WorldFileName, _OutRas.UpperLeftY, _OutRas.UpperLeftX,
                     FakeXResolution, FakeYResolution, Bands, BandNames, FakeFlag, InterpMode, FakeDecimalPrecision)
            _OutRas.InterpolationMode = CType(InterpMode, System.Drawing.Drawing2D.InterpolationMode)
        End If


        _OutRas.BandData = BandNames
        _OutRas.BandOrder = Bands

        Dim RasterBand1 As Band = CurrentDataSet.GetRasterBand(Bands(0))
        Dim RasterBand2 As Band = CurrentDataSet.GetRasterBand(Bands(1))
        Dim RasterBand3 As Band = CurrentDataSet.GetRasterBand(Bands(2))
        Dim X As Integer = RasterBand1.XSize
        Dim Y As Integer = RasterBand1.YSize
        Dim DataTypeSize As Integer

        If GetByteSize(RasterBand1.DataType) > 1 Then
            Dim PixelSpace As Integer = 6
            DataTypeSize = 2

            _OutRas.emBitmap = New Bitmap(CurrentDataSet.RasterXSize,
                                         CurrentDataSet.RasterYSize, Imaging.PixelFormat.Format48bppRgb)
            Dim bmd_Out = _OutRas.emBitmap.LockBits(New Rectangle(0, 0, X, Y),
                                                  Imaging.ImageLockMode.ReadWrite,
                                                  Imaging.PixelFormat.Format48bppRgb)
            Dim BandDataType = DataType.GDT_UInt16
            Try

                Dim stride As Integer = bmd_Out.Stride
                Dim scan0 As System.IntPtr = bmd_Out.Scan0
                RaiseEvent ProgressShowHide(False, "Loading Blue Band")
                Application.DoEvents()
                RasterBand3.ReadRaster(0, 0, X, Y,
                                scan0, X, Y, BandDataType, PixelSpace, stride)
                RaiseEvent Progress("Loading Green Band", 30)
                Application.DoEvents()
                RasterBand2.ReadRaster(0, 0, X, Y,
                                       New IntPtr(scan0.ToInt64 + DataTypeSize), X, Y, BandDataType, PixelSpace, stride)
                RaiseEvent Progress("Loading Red Band", 60)
                Application.DoEvents()
                RasterBand1.ReadRaster(0, 0, X, Y,
                        New IntPtr(scan0.ToInt64 + (DataTypeSize * 2)), X, Y, BandDataType, PixelSpace, stride)
                RaiseEvent Progress("Finalizing", 90)
                Application.DoEvents()
            Finally
                _OutRas.emBitmap.UnlockBits(bmd_Out)
                RaiseEvent ProgressShowHide(True, "")
            End Try
        Else
            Dim PixelSpace As Integer = 3
            DataTypeSize = 1
            _OutRas.emBitmap = New Bitmap(CurrentDataSet.RasterXSize,
                                         CurrentDataSet.RasterYSize, Imaging.PixelFormat.Format24bppRgb)
            Dim bmd_Out = _OutRas.emBitmap.LockBits(New Rectangle(0, 0, X, Y),
                                                  Imaging.ImageLockMode.ReadWrite,
                                                  Imaging.PixelFormat.Format24bppRgb)
            Dim BandDataType = RasterBand1.DataType
            Try


                Dim stride As Integer = bmd_Out.Stride
                Dim scan0 As System.IntPtr = bmd_Out.Scan0
                RaiseEvent ProgressShowHide(False, "Loading Blue Band")
                RasterBand3.ReadRaster(0, 0, X, Y,
                                scan0, X, Y, BandDataType, PixelSpace, stride)
                RaiseEvent Progress("Loading Green Band", 30)
                Application.DoEvents()
                RasterBand2.ReadRaster(0, 0, X, Y,
                                       New IntPtr(scan0.ToInt64 + DataTypeSize), X, Y, BandDataType, PixelSpace, stride)
                RaiseEvent Progress("Loading Red Band", 60)
                Application.DoEvents()
                RasterBand1.ReadRaster(0, 0, X, Y,
                        New IntPtr(scan0.ToInt64 + (DataTypeSize * 2)), X, Y, BandDataType, PixelSpace, stride)
                RaiseEvent Progress("Finalizing", 90)
                Application.DoEvents()
            Finally
                _OutRas.emBitmap.UnlockBits(bmd_Out)
                RaiseEvent ProgressShowHide(True, "")
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Computes per-channel minimum, mean, maximum and standard deviation of the displayed bitmap
    ''' and stores them in MBStats. The results are cached in a .IMG_STA file beside the layer. When
    ''' that file exists it is read instead and the bitmap is not scanned, so old statistics persist
    ''' until the file is deleted.
    ''' </summary>
    Private Sub CalcImageStats()
        Dim RedStats As New Stats, GreenStats As New Stats, BlueStats As New Stats
        Dim X As Integer
        Dim Y As Integer
        Dim BmdBuf As BitmapData
        Dim Iteration As Integer
        Dim ValR, ValG, ValB As Double
        Dim RasBuf As Byte() = Nothing

        RedStats.IgnoreZeros = True
        GreenStats.IgnoreZeros = True
        BlueStats.IgnoreZeros = True

        ' The cache path is LayerName with its extension replaced, so it follows the possibly
        ' reprojected file name.
        If Not (New FileInfo(Path.ChangeExtension(_OutRas.LayerName, ".IMG_STA")).Exists) Then
            Dim StatsFile As StreamWriter
            X = _OutRas.RasterWidth
            Y = _OutRas.RasterHeight

            ' Locks as 24bpp whatever the bitmap's own format, so GDI+ hands back 3 bytes per
            ' pixel and the offsets below also hold for 48bpp bitmaps.
            BmdBuf = _OutRas.emBitmap.LockBits(New Rectangle(0, 0, X, Y), Imaging.ImageLockMode.ReadOnly, Imaging.PixelFormat.Format24bppRgb)
            Dim ScanP As IntPtr = BmdBuf.Scan0
            Dim BufferLength As Integer = (BmdBuf.Stride * (BmdBuf.Height))

            ' The pixels are copied once into managed memory so the sampling loop can read a byte
            ' array.
            ReDim RasBuf(BufferLength - 1)
            Marshal.Copy(ScanP, RasBuf, 0, BufferLength)

            ' Samples every fifth row and column, about one pixel in 25. Example: a 1000 by 1000
            ' image contributes 40000 samples per channel.
            For Y1 = 0 To Y - 1 Step 5
                For X1 = 0 To X - 1 Step 5
                    ' Bytes within a pixel run blue, green, red. Example: Y1 10, X1 5 and stride
                    ' 3000 give offset 30015.
                    Iteration = (Y1 * BmdBuf.Stride) + (X1 * 3)
                    BlueStats.AddValue(RasBuf(Iteration), ValB)
                    GreenStats.AddValue(RasBuf(Iteration + 1), ValG)
                    RedStats.AddValue(RasBuf(Iteration + 2), ValR)
                Next
                ' Y1 steps by 5, so this fires on every second sampled row, once every 10 pixel
                ' rows, to keep the window responsive.
                If (Y1 Mod 10) = 0 Then
                    Dim Percent As Integer = CInt((Y1 / Y) * 100)
                    Application.DoEvents()

                End If
            Next
            _OutRas.emBitmap.UnlockBits(BmdBuf)

            ' One line per channel, in the form "NAME,min,mean,max,stddev". The numbers are
            ' formatted with the current culture by string concatenation and parsed with CLng and
            ' CDbl under the same culture below.
            StatsFile = New StreamWriter(Path.ChangeExtension(_OutRas.LayerName, ".IMG_STA"))
            StatsFile.WriteLine("RED," & RedStats.MinimumValue & "," & RedStats.Mean & "," &
                                RedStats.MaximumValue & "," & RedStats.StdDev)
            StatsFile.WriteLine("GREEN," & GreenStats.MinimumValue & "," & GreenStats.Mean & "," &
                                GreenStats.MaximumValue & "," & GreenStats.StdDev)
            StatsFile.WriteLine("BLUE," & BlueStats.MinimumValue & "," & BlueStats.Mean & "," &
                                BlueStats.MaximumValue & "," & BlueStats.StdDev)
            StatsFile.Close()

            With _OutRas
                .MBStats.RedMin = RedStats.MinimumValue
                .MBStats.RedMean = RedStats.Mean
                .MBStats.RedMax = RedStats.MaximumValue
                .MBStats.RedStdDev = RedStats.StdDev
                .MBStats.GreenMin = GreenStats.MinimumValue
                .MBStats.GreenMean = GreenStats.Mean
                .MBStats.GreenMax = GreenStats.MaximumValue
                .MBStats.GreenStdDev = GreenStats.StdDev
                .MBStats.BlueMin = BlueStats.MinimumValue
                .MBStats.BlueMean = BlueStats.Mean
                .MBStats.BlueMax = BlueStats.MaximumValue
                .MBStats.BlueStdDev = BlueStats.StdDev
            End With
        Else
            ' Expects three lines, which may come in any order because each is matched by its
            ' first field.
            Dim StatsFile As New StreamReader(Path.ChangeExtension(_OutRas.LayerName, ".IMG_STA"))
            Dim Tokens As String()
            For I = 1 To 3
                ' At end of file ReadLine returns Nothing and Split then throws, so a cache with
                ' fewer than three lines stops the load with an exception.
                Tokens = StatsFile.ReadLine.Split(",")

                With _OutRas
                    ' Option Compare Text makes these names match regardless of case.
                    Select Case Tokens(0)
                        Case "RED"
                            ' CLng rounds the stored minimum and maximum to whole numbers, while
                            ' mean and standard deviation keep their fractions.
                            .MBStats.RedMin = CLng(Tokens(1))
                            .MBStats.RedMean = CDbl(Tokens(2))
                            .MBStats.RedMax = CLng(Tokens(3))
                            .MBStats.RedStdDev = CDbl(Tokens(4))
                        Case "GREEN"
                            .MBStats.GreenMin = CLng(Tokens(1))
                            .MBStats.GreenMean = CDbl(Tokens(2))
                            .MBStats.GreenMax = CLng(Tokens(3))
                            .MBStats.GreenStdDev = CDbl(Tokens(4))
                        Case "BLUE"
                            ' Only the blue line falls back to zeros when its fields are missing
                            ' or cannot be parsed; a bad red or green line throws.
                            Try
                                .MBStats.BlueMin = CLng(Tokens(1))
                                .MBStats.BlueMean = CDbl(Tokens(2))
                                .MBStats.BlueMax = CLng(Tokens(3))
                                .MBStats.BlueStdDev = CDbl(Tokens(4))
                            Catch ex As Exception
                                .MBStats.BlueMin = 0
                                .MBStats.BlueMean = 0
                                .MBStats.BlueMax = 0
                                .MBStats.BlueStdDev = 0
                            End Try

                    End Select

                End With
            Next
        End If

    End Sub

    ''' <summary>
    ''' Maps a file extension, leading dot included, to a GDAL driver short name, ignoring case.
    ''' Empty or Nothing input and unknown extensions return Nothing. UnstackBands passes ".grd",
    ''' which selects GSBG.
    ''' </summary>
    Private Shared Function GetDriverCode(ByVal fileExtension As String) As String
        'Convert file extension to lower case for pattern matching
        If String.IsNullOrEmpty(fileExtension) Then Return Nothing
        Dim ext As String = fileExtension.ToLower

        'Define driver code to return
        Select Case ext
            Case ".asc"
                Return "AAIGrid" 'ESRI .asc file
            Case ".hdr"
                Return "ENVI" 'ENVI .USGS header files
            Case ".bmp"
                Return "BMP" 'Microsoft Windows Bitmap
            Case ".grd"
                Return "GSBG" 'Golden Software .grd format
            Case ".png"
                Return "PNG" 'Portable Network Graphics
            Case ".jp2", ".jpk" 'jpeg2000
                Return "JPEG2000"
            Case ".jpg"
                Return "JPEG" 'JPEG code 
            Case ".adf"
                Return "AAIGrid" 'ESRI Arc/Info binary grid
            Case ".tiff", ".tif"
                Return "GTiff" 'GeoTIFF
            Case ".img"
                Return "HFA" 'Imaging Hierarchical File Architecture
            Case ".gff"
                Return "GFF" 'NOAA Atmospheric Stability Model files
            Case ".dt0", ".dt1", ".dt2"
                Return "DTED" 'US military elevation data
            Case ".ter"
                Return "Terragen" 'Terragen .ter elevation format
            Case ".nc"
                Return "netCDF" 'Network Common Data Format
            Case Else
                'No matching case found
                Return Nothing
        End Select
    End Function
    ''' <summary>
    ''' Callback handed to GDAL during reprojection; Complete runs from 0 to 1 and is scaled to a
    ''' percent. Returning 1 tells GDAL to continue, while returning 0 would cancel the operation.
    ''' </summary>
    Private Function GDALProgressFunc(ByVal Complete As Double, Message As IntPtr, Data As IntPtr) As Integer
        ' The Double percent is converted to Integer for the event, with ties rounding to even.
        ' Example: 0.425 gives 42.5 and reports 42.
        RaiseEvent Progress("Reprojecting", Complete * 100)
        Return 1
    End Function

    ''' <summary>
    ''' Picks output names for the tagged bands and splits the file. In the three-band case
    ''' UnstackBands receives the bare names, so the files land as DestPath\NIR.grd,
    ''' DestPath\NDVI.grd and DestPath\NDVIG.grd. Get3BandFolderandFileNames only contributes the
    ''' subfolders it creates. The five-band case passes full paths built from the file name, and
    ''' any other count does nothing.
    ''' </summary>
    Private Sub UnstackSelleToMultiBand(ByVal FileName As String, ByVal BandCount As Integer)
        Select Case BandCount
            Case 3
                Dim BandNames As String() = Nothing
                Dim DestPath As String = Path.GetDirectoryName(FileName)
                BandNames = {"NIR", "NDVI", "NDVIG"}
                Get3BandFolderandFileNames(FileName, DestPath, BandNames)

                UnstackBands(DestPath, FileName, BandNames, ".grd")
            Case 5
                Dim BandsWithFullPath As String() = Nothing
                Dim BandNames As String() = Nothing
                ' The order must match the source bands, because name k is used for band k+1 in
                ' UnstackBands.
                BandNames = {"NIR", "NDVI", "NDVIG", "RE", "NDVIRE"}
                Dim DestPath As String = Path.GetDirectoryName(FileName)
                BandsWithFullPath = GetRapidEyeFolderandFileNames(FileName, DestPath, BandNames)

                UnstackBands(DestPath, FileName, BandsWithFullPath, ".grd")
        End Select

    End Sub

    ''' <summary>
    ''' Builds one output path per band name from the input file's underscore-separated name, and
    ''' creates one subfolder per band. Example: "ABCDEFGH9_P_Q" gives prefix "ABCDEFGH" and middle
    ''' "P-Q", so NIR gets DestFolder\NIR\ABCDEFGH_P-Q_NIR. The name needs at least three parts and
    ''' a first part of eight or more characters, otherwise Substring or the indexing throws.
    ''' </summary>
    Private Function Get3BandFolderandFileNames(ByVal InputFileName As String,
                                              ByVal DestFolder As String, ByVal BandNames As String()) As String()
        Dim SubNames As String() = Path.GetFileNameWithoutExtension(InputFileName).Split("_")
        Dim ImageNames As New List(Of String)
        Dim SatNum As String = SubNames(0).Substring(0, 8)
        Dim DateName As String = SubNames(1) & "-" & SubNames(2)
        Dim BandCount As Integer = 0
        For Each Name In BandNames

            Dim ImageName As String = SatNum & "_" & DateName & "_" & BandNames(BandCount)
            ' Combining three parts nests the file under a folder named after its band.
            Dim FileWithFullPath As String = Path.Combine(DestFolder, BandNames(BandCount), ImageName)
            ImageNames.Add(FileWithFullPath)
            Dim DI As New DirectoryInfo(Path.Combine(DestFolder, BandNames(BandCount)))
            If Not DI.Exists Then DI.Create()
            BandCount += 1
        Next

        Return ImageNames.ToArray

    End Function

    ''' <summary>
    ''' Like Get3BandFolderandFileNames, but the prefix is a fixed label plus the second name part.
    ''' The middle uses parts three and four when the name has more than three parts, otherwise
    ''' today's month-day-year. Example: "A_S1_P_Q" puts S1 in the prefix and "P-Q" in the middle. A
    ''' name without an underscore throws at SubNames(1).
    ''' </summary>
    Private Function GetRapidEyeFolderandFileNames(ByVal InputFileName As String, ByVal DestFolder As String, ByVal BandNames As String()) As String()
        Dim SubNames As String() = Path.GetFileNameWithoutExtension(InputFileName).Split("_")
        Dim ImageNames As New List(Of String)
        Dim SatNum As String = "RapidEye " & SubNames(1)
        Dim DateName As String
        If SubNames.Count > 3 Then
            DateName = SubNames(2) & "-" & SubNames(3)
        Else
            ' Uses the local date without leading zeros, so outputs from the same file on
            ' different days get different names.
            DateName = Now.Month & "-" & Now.Day & "-" & Now.Year
        End If

        Dim BandCount As Integer = 0
        For Each Name In BandNames

            Dim ImageName As String = SatNum & "_" & DateName & "_" & BandNames(BandCount)
            Dim FileWithFullPath As String = Path.Combine(DestFolder, BandNames(BandCount), ImageName)
            ImageNames.Add(FileWithFullPath)
            Dim DI As New DirectoryInfo(Path.Combine(DestFolder, BandNames(BandCount)))
            If Not DI.Exists Then DI.Create()
            BandCount += 1
        Next

        Return ImageNames.ToArray

    End Function

    ''' <summary>
    ''' Writes each source band to its own single-band file through the GDAL driver for ext, copying
    ''' the source geotransform, then archives and deletes the source. Pixel values are read as
    ''' Single, zeros become SingleNullVal, and the output type is chosen from the band name.
    ''' ImageNamesWithFullPath needs at least as many entries as the source has bands.
    ''' </summary>
    Private Sub UnstackBands(ByVal DestPath As String, ByVal srcTIF As String, ByVal ImageNamesWithFullPath As String(),
                             ByVal ext As String)
        Dim InDataSet As Dataset = Gdal.Open(srcTIF, Access.GA_ReadOnly)
        Dim vals(5) As Double
        InDataSet.GetGeoTransform(vals)
        Dim bandcount As Integer = InDataSet.RasterCount
        RaiseEvent ProgressShowHide(False, "Creating Individual Band Images")
        For i As Integer = 1 To bandcount
            Dim rBand As Band = InDataSet.GetRasterBand(i)
            Dim xSize As Integer = rBand.XSize
            Dim ySize As Integer = rBand.YSize
            ' The GetByteSize number is stored as a DataType here. Every name the callers pass
            ' ends in one of the suffixes tested next, so this value is always replaced.
            Dim DataType As OSGeo.GDAL.DataType = GetByteSize(rBand.DataType)
            ' Order matters: NDVIRE is tested before RE because it also ends in RE.
            If ImageNamesWithFullPath(i - 1).EndsWith("NDVI") Then
                DataType = DataType.GDT_Float32
            ElseIf ImageNamesWithFullPath(i - 1).EndsWith("NDVIG") Then
                DataType = DataType.GDT_Float32
            ElseIf ImageNamesWithFullPath(i - 1).EndsWith("NDVIRE") Then
                DataType = DataType.GDT_Float32
            ElseIf ImageNamesWithFullPath(i - 1).EndsWith("NIR") Then
                DataType = DataType.GDT_Byte
            ElseIf ImageNamesWithFullPath(i - 1).EndsWith("RE") Then
                DataType = DataType.GDT_Byte
            End If
            Dim DestName As String = DestPath
            ' When the name is already a full path, Path.Combine returns it unchanged and DestPath
            ' is dropped; with a bare name the file goes directly into DestPath.
            DestName = Path.Combine(DestName, ImageNamesWithFullPath(i - 1) & ext)
            Dim DirName As String = Path.GetDirectoryName(DestName)
            Dim DI As New DirectoryInfo(DirName)
            If Not DI.Exists Then DI.Create()
            ' Creates a one-band file of the chosen type with no creation options; for ".grd" this
            ' is the GSBG driver.
            Dim OutDataSet As Dataset = Gdal.GetDriverByName(GetDriverCode(ext)).Create(DestName,
                                                                       xSize, ySize, 1,
                                                                       DataType, New String() {})
            Try
                Dim r(xSize * ySize - 1) As Single
                ' Read as Single whatever the band type, with GDAL doing the conversion.
                rBand.ReadRaster(0, 0, xSize, ySize, r, xSize, ySize, 0, 0)

                Dim NoDataVal As Single = SingleNullVal
                For Idx = 0 To r.GetUpperBound(0)
                    ' Zero is treated as empty, so a genuine zero value in any band is also
                    ' written as SingleNullVal.
                    If r(Idx) = 0 Then r(Idx) = NoDataVal
                Next

                ' Writes band 1 from the Single array; GDAL converts the values to the type chosen
                ' above.
                OutDataSet.WriteRaster(0, 0, xSize, ySize, r, xSize, ySize, 1, New Integer() {1}, 0, 0, 0)
                OutDataSet.SetGeoTransform(vals)
                OutDataSet.FlushCache()
                OutDataSet.Dispose()
            Catch ex As Exception
                ' Only the message survives the wrap; the original exception type and stack are
                ' not kept.
                Throw New GdalException(ex.Message)
            End Try
            ' Example: band 2 of 5 reports 40.
            Dim Percent As Integer = CInt((i / bandcount) * 100)
            RaiseEvent Progress("Creating " & ImageNamesWithFullPath(i - 1), Percent)

        Next
        ' The source handle must be released before archiving, because AddFileToSelleToZip
        ' deletes the file after zipping it.
        InDataSet.FlushCache()
        InDataSet.Dispose()
        ' A non-empty return means the source was archived and deleted, and a short notice then
        ' appears without blocking.
        If Not (AddFileToSelleToZip(srcTIF) = "") Then
            Dim DAD As New frmDisappearingDialog("The Bands have been extracted, and TIF Archived", 1000)
            DAD.Show()
        End If
        ' An Integer 0 is given where the event expects a String, so handlers receive "0" as the
        ' task text.
        RaiseEvent ProgressShowHide(True, 0)
    End Sub

    ''' <summary>
    ''' Adds the file to SelleTo_SourceImages.zip in the same folder, creating the archive if
    ''' needed, then deletes the original. Returns the archive path, or an empty string when the
    ''' file does not exist.
    ''' </summary>
    Private Function AddFileToSelleToZip(ByVal FileName As String) As String
        Dim ZipFile As New FileInfo(Path.Combine(Path.GetDirectoryName(FileName), "SelleTo_SourceImages.zip"))
        Dim FileToAdd As New FileInfo(FileName)
        If FileToAdd.Exists Then
            If ZipFile.Exists Then
                Dim ExisteingZipFile As New ICSharpCode.SharpZipLib.Zip.ZipFile(ZipFile.FullName)
                ExisteingZipFile.BeginUpdate()
                ' The entry is compressed with Deflate, and the change is written only at
                ' CommitUpdate.
                ExisteingZipFile.Add(FileToAdd.FullName, ICSharpCode.SharpZipLib.Zip.CompressionMethod.Deflated, False)
                ExisteingZipFile.CommitUpdate()
                ExisteingZipFile.Close()
                ' The source is deleted only after the archive is committed and closed, so a
                ' failed commit throws before the source is lost.
                FileToAdd.Delete()
                Return ZipFile.FullName
            Else
                Dim ZipArchive As ICSharpCode.SharpZipLib.Zip.ZipFile
                ZipArchive = ICSharpCode.SharpZipLib.Zip.ZipFile.Create(ZipFile.FullName)
                ZipArchive.BeginUpdate()
                ZipArchive.Add(FileToAdd.FullName, ICSharpCode.SharpZipLib.Zip.CompressionMethod.Deflated, False)
                ZipArchive.CommitUpdate()
                ZipArchive.Close()
                FileToAdd.Delete()
                Return ZipFile.FullName
            End If
        Else
            Return ""
        End If
    End Function

    Public Sub MergeRasters(ByVal OutputTifFile As String, ByVal InputTifFiles As List(Of String))


    End Sub

    ''' <summary>
    ''' Converts a world X coordinate to a column index, rounding to nearest with ties to even, then
    ''' clamps it to 0 through ImageWidth. Example: ULX 500000, resolution 0.5 and WorldX 500010.2
    ''' give 20.4, so column 20.
    ''' </summary>
    Private Function XPixLocFromWorldCoord(ByVal WorldX As Double, ByVal ImageULX As Double,
                                           ByVal XResolution As Double, ByVal ImageWidth As Integer) As Integer

        XPixLocFromWorldCoord = Convert.ToInt32((WorldX - ImageULX) / XResolution)
        If XPixLocFromWorldCoord < 0 Then XPixLocFromWorldCoord = 0
        ' The upper clamp is ImageWidth itself, one past the last column index, so a point at or
        ' beyond the right edge yields ImageWidth.
        If XPixLocFromWorldCoord > ImageWidth Then XPixLocFromWorldCoord = ImageWidth

    End Function
    ''' <summary>
    ''' Same as the X conversion with the sign flipped, because Y falls as rows increase. Example:
    ''' ULY 4000000, resolution 0.5 and WorldY 3999990 give row 20.
    ''' </summary>
    Private Function YPixLocFromWorldCoord(ByVal WorldY As Double, ByVal ImageULY As Double,
                                           ByVal YResolution As Double, ByVal ImageHeight As Integer) As Integer

        YPixLocFromWorldCoord = Convert.ToInt32(-((WorldY - ImageULY) / YResolution))

        If YPixLocFromWorldCoord < 0 Then YPixLocFromWorldCoord = 0
        If YPixLocFromWorldCoord > ImageHeight Then YPixLocFromWorldCoord = ImageHeight
    End Function

    ''' <summary>
    ''' Inverse of the X conversion, with no rounding or clamping. Example: x 20, XRes 0.5 and ULX
    ''' 500000 give 500010.
    ''' </summary>
    Private Function XWorldCoordFromPixLocX(ByVal x As Double, ByVal XRes As Double, ByVal ULX As Double) As Double
        Return (x * XRes) + ULX
    End Function
    ''' <summary>
    ''' Inverse of the Y conversion. Row numbers grow downward, so the result falls below ULY.
    ''' Example: Y 20, YRes 0.5 and ULY 4000000 give 3999990.
    ''' </summary>
    Public Function YWorldCoordFromPixLoc(ByVal Y As Double, ByVal YRes As Double, ByVal ULY As Double) As Double
        Return (ULY - (Y * YRes))
    End Function
End Class
