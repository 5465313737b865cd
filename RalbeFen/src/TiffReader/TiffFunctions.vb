Option Compare Text

Namespace TiffReader
Public Class TiffFunctions

    ''' <summary>
    ''' Header of the file read most recently by ReadGeoTifTags or ReadTifToGK_Image. Its byte-order
    ''' flag is copied into TifTags before the directory is parsed, and OffsetToFirstIFD tells
    ''' ReadIMGFileDirs where the tag entries start.
    ''' </summary>
    Private IFH As New ImageFileHeader
    ''' <summary>
    ''' Tag table shared by every reader, renderer and extractor in this class. ReadGeoTifTags and
    ''' ReadTifToGK_Image fill it, and the other methods look up strip, tile, size and depth tags
    ''' here rather than taking them as arguments. A render or extract method therefore only gives a
    ''' sensible result after the tags of the same file were read on this instance. Nothing in this
    ''' class clears the table. When a tag number is read again, the Add inside ReadIMGFileDirs
    ''' throws, its Catch swallows the error, and the entry already stored is kept.
    ''' </summary>
    Private TifTags As New ImgFileDirectory

    ''' <summary>
    ''' Progress window of the running operation. ShowProgress replaces it, and HideProgress hides
    ''' it and sets it to Nothing. UpdateProgress and the Label1 writes in the statistics passes
    ''' therefore only work between those two calls.
    ''' </summary>
    Private prgFrm As frmProgress

#Region "General Form Functions"
    ''' <summary>
    ''' Opens the image through GDI+ and walks its property items. The id, the length and the
    ''' running count of each item stay in locals, and nothing is returned or stored on the
    ''' instance. Only an ArgumentException is caught and turned into a message box; the Bitmap
    ''' constructor raises it when the path cannot be opened as an image. Other exceptions go to the
    ''' caller.
    ''' </summary>
    Private Sub ExtractMetaData(ByVal FileName As String)
        Try
            Dim bmp As New Bitmap(FileName)
            Dim propItems As Imaging.PropertyItem() = bmp.PropertyItems

            Dim txtFont As New Font("Arial", 10)

            Dim tPen As New SolidBrush(Color.Black)

            Dim i As Integer = 0

            ' The loop touches every property item in the order GDI+ lists them; an image without
            ' metadata leaves i at 0.
            For Each pi As Imaging.PropertyItem In propItems

                Dim tagLen As Integer = pi.Len

                Dim tagID As Integer = pi.Id

                i = i + 1
            Next

            txtFont.Dispose()

        Catch ex As ArgumentException
            MessageBox.Show("There was an error. Make sure the path to the image file is valid.")
        End Try
    End Sub
    ''' <summary>
    ''' Parses the header and the first image directory into IFH and TifTags, then copies size,
    ''' pixel scale, tie point and projection code into a new layer. Tags 256, 257, 258, 259, 262
    ''' and 277 are read through the default Item, which returns Nothing for an absent tag, so each
    ''' of them must be present. A .tfw beside the file is consulted last, after the GeoTIFF values
    ''' are in place. The layer is returned without pixels; the render methods fill it later.
    ''' </summary>
    Public Function ReadGeoTifTags(ByVal TifFileName As String) As GK_RasterLayer
        Dim WF As New WorldFileSubs()
        Dim NewRasterLayer As New GK_RasterLayer()

        Dim FI As New IO.FileInfo(TifFileName)

        ' Returning before the stream opens leaves IFH and TifTags as they were. GetTifInfo checks
        ' for the file first as well, so only direct callers reach this branch.
        If Not FI.Exists Then Return NewRasterLayer

        'Get a datastream handle to the TIFF and read the header
        Dim TifStream As New IO.FileStream(TifFileName, IO.FileMode.Open, IO.FileAccess.Read)
        ' Only the header and the tag entries go through this reader. Pixel data is read later
        ' through a second reader, which ReadTif or ExtractRasterFromTIF opens on the same file.
        Dim TIFR As New IO.BinaryReader(TifStream)

        'Read the Image File Header
        IFH.ReadHeader(TIFR)

        'Set the TifTags for Byte Order to the same as the IFH to speed processing
        TifTags.IByteOrder = IFH.IByteOrder

        'Read the Image File Directories
        TifTags.ReadIMGFileDirs(TIFR, IFH.OffsetToFirstIFD)
        TIFR.Close() ' The tags are read; this closes the file too

        ' The world file is looked for beside the TIFF with only the extension changed, so
        ' scene.tif is paired with scene.tfw in the same folder.
        Dim WorldFileName As String = IO.Path.ChangeExtension(TifFileName, ".tfw")

        Dim WFinfo As New IO.FileInfo(WorldFileName)

        ' The fields are filled in dependency order. Size comes first, because the lower-right
        ' corner below multiplies it by the resolution.
        With NewRasterLayer
            ' Values(0) holds the width whether the tag was stored as one short or one long,
            ' because both inline forms keep the raw four-byte field as their only value.
            .RasterWidth = Convert.ToInt32(TifTags(256).Values(0))
            .RasterHeight = Convert.ToInt32(TifTags(257).Values(0))
            ' Without a pixel-scale tag the resolutions keep whatever the new layer starts with,
            ' and the corner arithmetic below uses those values.
            If TifTags.ContainsKey(33550) Then
                .XResolution = Convert.ToDouble(TifTags(33550).Values(0)) 'pixel Width
                .YResolution = Convert.ToDouble(TifTags(33550).Values(1)) 'pixel Height
            End If

            ' Entries 3 and 4 of the tie-point tag are taken as the world X and Y of the
            ' upper-left corner. Entries 0 to 2 and 5 are not used.
            If TifTags.ContainsKey(33922) Then
                .UpperLeftX = Convert.ToDouble(TifTags(33922).Values(3))
                .UpperLeftY = Convert.ToDouble(TifTags(33922).Values(4))
                'Set the Lower Right Coordinates
                'These values are defined as Lower Right of the Lower Right Pixel
                'not the upper Left of the Lower Right Pixel
                'For GK_Raster Layers Lower Right Coords are the upper left of the lower right pixel
                .LowerRightY = NewRasterLayer.UpperLeftY - (NewRasterLayer.RasterHeight * .YResolution)
                ' With upper left (500000, 4000000), 2000 × 1000 pixels and a 0.5 scale,
                ' LowerRightX becomes 501000 and LowerRightY 3999500. Y subtracts because rows run
                ' south while Y grows north.
                .LowerRightX = NewRasterLayer.UpperLeftX + (NewRasterLayer.RasterWidth * .XResolution)
            End If

            ' The GeoKey directory is a flat list of shorts. The loop looks for the value 3072 and
            ' takes the short three places after it as the code. Each match overwrites KeyIndx, so
            ' the last occurrence wins. When none is found, KeyIndx stays 0; its string "0" fails
            ' the five-digit test below, and PCSType and ImgUTMZone are left unset.
            If TifTags.ContainsKey(34735) Then
                ' The search value is boxed as a UInt16 and compared late-bound with the Int16
                ' values that ShortTag stores, so the comparison is numeric rather than by type.
                Dim SB As Object = Convert.ToUInt16(3072)
                Dim VC As Integer = 0
                Dim KeyIndx As UInt32
                For Each Key As Object In TifTags(34735).Values
                    If Key = SB Then
                        ' VC is the index of the matching short, so VC + 3 is the fourth short of
                        ' the four-short record that starts there.
                        KeyIndx = CType(TifTags(34735).Values(VC + 3), UInt32)
                    End If
                    VC = VC + 1
                Next
                Dim KeyStr As String = KeyIndx.ToString
                ' Only a five-digit UTM code splits into a block and a zone, e.g. 32614 into 32600 and 14.
                If KeyStr.Length = 5 Then
                    .PCSType = CType(Convert.ToInt64(KeyStr.Substring(0, 3)) * 100, Int32)
                    .ImgUTMZone = Convert.ToInt32(KeyStr.Substring(3, 2))
                End If
            End If

            ' This only runs when the header held "MM". The width, height, code and zone set above
            ' are passed once more through SwapInt32, while the resolution and corner doubles are
            ' left as they were read.
            If TifTags.IByteOrder = False Then
                .RasterWidth = CommonFunctions.SwapInt32(.RasterWidth)
                .RasterHeight = CommonFunctions.SwapInt32(.RasterHeight)
                .PCSType = CommonFunctions.SwapInt32(.PCSType)
                .ImgUTMZone = CommonFunctions.SwapInt32(.ImgUTMZone)
            End If
        End With

        ' Each of these four tags must exist, because the default Item returns Nothing for an
        ' absent tag and .Values would then fail. Only SamplesPerPixel steers the code below;
        ' BitDepth, Compression and PhotoInt stay in locals.
        Dim BitDepth As Integer = Convert.ToInt32(TifTags(258).Values(0))
        Dim Compression As Integer = Convert.ToInt32(TifTags(259).Values(0))
        Dim PhotoInt As Integer = Convert.ToInt32(TifTags(262).Values(0))
        Dim SamplesPerPixel As Integer = Convert.ToInt32(TifTags(277).Values(0))

        ' The layer's own fields are handed to the world-file readers, which is how a .tfw can
        ' supply corner, resolution and, for one band, the value range, units and precision. One
        ' band goes to the grey-value reader; more than one band goes to the 24-bit reader.
        If WFinfo.Exists Then
            WF = New WorldFileSubs()
            Select Case SamplesPerPixel
                Case Is = 1
                    WF.ReadWorldFile(WorldFileName, NewRasterLayer.UpperLeftY, NewRasterLayer.UpperLeftX, NewRasterLayer.XResolution, NewRasterLayer.YResolution, NewRasterLayer.MinValue, NewRasterLayer.MaxValue, NewRasterLayer.Units, NewRasterLayer.DecimalPrecision)
                ' Case Is > 1 also covers two-band files. BndSel and BndNames are locals here, so
                ' this call does not keep any band choice from the world file on the layer;
                ' ReadTif and ExtractRasterFromTIF read the file again for that.
                Case Is > 1
                    Dim BndSel() As Integer = New Integer() {1, 2, 3}
                    Dim BndNames() As String = New String() {"RED", "GREEN", "BLUE"}
                    WF.ReadWorldFile24(WorldFileName, NewRasterLayer.UpperLeftY, NewRasterLayer.UpperLeftX, NewRasterLayer.XResolution, NewRasterLayer.YResolution, BndSel, BndNames, False, 1, 1)
            End Select

        End If

        Return NewRasterLayer
    End Function
    ''' <summary>
    ''' Reads the header and tags of a TIFF and returns its size, georeference, bit depth,
    ''' band count (samples per pixel), compression and photometric interpretation. A missing
    ''' file gives an empty TifInfo (BandCount 0).
    ''' </summary>
    Public Function GetTifInfo(ByVal TifFileName As String) As TifInfo
        Dim Info As New TifInfo
        ' The existence check keeps the shared tags of the previous file untouched. BandCount left
        ' at 0 is how ReadTif recognises a missing file.
        If Not IO.File.Exists(TifFileName) Then Return Info
        ' This call also refills the shared TifTags, which the lines below read directly and which
        ' ReadTif or ExtractRasterFromTIF read again right after.
        Dim Ras As GK_RasterLayer = ReadGeoTifTags(TifFileName)
        With Info
            .UpperLeftX = Ras.UpperLeftX
            .UpperLeftY = Ras.UpperLeftY
            .LowerRightX = Ras.LowerRightX
            .LowerRightY = Ras.LowerRightY
            .Width = Ras.RasterWidth
            .Height = Ras.RasterHeight
            .XResolution = Ras.XResolution
            .YResolution = Ras.YResolution
            .PCSType = Ras.PCSType
            .UTMZone = Ras.ImgUTMZone
            ' Only the first BitsPerSample entry is kept. A three-band file listing 8, 8, 8
            ' reports 8, and renderers assume the same depth for every band.
            .BitDepth = Convert.ToInt32(TifTags(258).Values(0))
            ' BandCount and Compression fall back to 1 when their tags are absent, which ReadTif
            ' treats as a single uncompressed band.
            .BandCount = If(TifTags.ContainsKey(277), Convert.ToInt32(TifTags(277).Values(0)), 1)
            .Compression = If(TifTags.ContainsKey(259), Convert.ToInt32(TifTags(259).Values(0)), 1)
            .PhotoInterp = Convert.ToInt32(TifTags(262).Values(0))
        End With
        Return Info
    End Function

    ''' <summary>
    ''' Loads an uncompressed GeoTIFF (or a TIFF with a .tfw world file) as a map layer: one
    ''' 8-bit or 16-bit band as a grey value raster, one 32-bit band as a float surface, three or
    ''' more bands as an RGB image (bands picked by the world file, else 1, 2, 3). Returns Nothing
    ''' when the file is missing or compressed, or its layout has no renderer.
    ''' </summary>
    Public Function ReadTif(ByVal TifFileName As String) As GK_RasterLayer
        ' GetTifInfo parses the tags, and ReadGeoTifTags below parses them again into the same
        ' shared table. Band count and depth come from the first call, while corner, resolution
        ' and size come from the layer of the second.
        Dim Info As TifInfo = GetTifInfo(TifFileName)
        ' In TIFF, Compression 1 means the samples are stored uncompressed. Any other value, like
        ' a missing file (BandCount 0), returns Nothing before the pixel stream is opened.
        If Info.BandCount = 0 OrElse Info.Compression <> 1 Then Return Nothing
        Dim Ras As GK_RasterLayer = ReadGeoTifTags(TifFileName)
        ' Planar configuration 1 stores the samples of each pixel together. Any other value is
        ' treated as separate planes, one set of strips per band. An absent tag counts as 1.
        Dim PlanarConfig As Integer = If(TifTags.ContainsKey(284), Convert.ToInt32(TifTags(284).Values(0)), 1)
        ' Default band selection: file bands 1, 2 and 3 are shown as red, green and blue, unless
        ' the world file supplies another choice.
        Dim BndSel() As Integer = New Integer() {1, 2, 3}
        Dim BndNames() As String = New String() {"RED", "GREEN", "BLUE"}
        Dim WorldFileName As String = IO.Path.ChangeExtension(TifFileName, ".tfw")
        ' Only multi-band files consult the world file for a band selection here. Single-band
        ' layers had theirs read inside ReadGeoTifTags.
        If Info.BandCount > 1 AndAlso IO.File.Exists(WorldFileName) Then
            Dim WF As New WorldFileSubs
            WF.ReadWorldFile24(WorldFileName, Ras.UpperLeftY, Ras.UpperLeftX, Ras.XResolution, Ras.YResolution, BndSel, BndNames, False, 1, 1)
        End If
        With Ras
            ' The world file may have moved the corner, so the lower right follows it again.
            .LowerRightX = .UpperLeftX + .RasterWidth * .XResolution
            ' With upper left (500000, 4000000), a 2000 × 1000 raster and 0.5 resolution, the
            ' lower right is (501000, 3999500).
            .LowerRightY = .UpperLeftY - .RasterHeight * .YResolution
            ' The centre lies half the extent from each edge: 500500 and 3999750 for the numbers
            ' above.
            .CenterX = .UpperLeftX + .RasterWidth * .XResolution * 0.5
            .CenterY = .LowerRightY + .RasterHeight * .YResolution * 0.5
            ' LayerName is set before rendering because the multi-band renderers derive the path
            ' of their .IMG_STA statistics cache from it.
            .LayerName = TifFileName
            .Visible = True
        End With

        ' Result stays -1 when no renderer matches the bit depth, for example 4-bit or 64-bit
        ' samples, and the final check turns that into Nothing.
        Dim Result As Integer = -1
        ' A second read-only reader for the pixel data. The Finally below closes it whichever
        ' renderer runs, even when one of them throws.
        Dim TifStream As New IO.FileStream(TifFileName, IO.FileMode.Open, IO.FileAccess.Read)
        Dim TIFR As New IO.BinaryReader(TifStream)
        Try
            If Info.BandCount = 1 Then
                Select Case Info.BitDepth
                    Case 8
                        ' The trailing True asks the renderer to gather band statistics as well as
                        ' build the bitmap.
                        Result = RenderPlanarConfig1_8Bit(Ras, TIFR, 8, 1, New Integer() {1}, True)
                    Case 16
                        Result = RenderPlanarConfig1_16Bit(Ras, TIFR, 16, 1, New Integer() {1}, True)
                    Case 32
                        Result = RenderPlanarConfig1_32BitSurface(Ras, TIFR, 32, 1, New Integer() {1}, True)
                End Select
                ' The 32-bit renderer sets its own source, value flag and range, so only 8-bit and
                ' 16-bit layers are marked here.
                If Info.BitDepth <> 32 Then
                    Ras.CanGetValue = True
                    Ras.RasterSource = Structures.LayerSource.TIFFile
                    Ras.BandCount = 1
                    ' The value range comes from the .tfw when it holds one, else the CreateWorldFile default.
                    If Ras.MaxValue > Ras.MinValue Then
                        ' For a 16-bit file the renderer has just stored its own minimum and
                        ' maximum in MinValue and MaxValue, so this branch sees that range
                        ' whenever the cells vary.
                        Ras.CalcImageValueArray(Ras.MinValue, Ras.MaxValue)
                    Else
                        ' 0 to 254 matches the grey range into which the 16-bit renderer scales
                        ' its cells.
                        Ras.CalcImageValueArray(0, 254)
                    End If
                    ' Only 8-bit layers get a value array back from the bitmap, because there each
                    ' palette index equals the stored sample. A 16-bit bitmap holds scaled greys
                    ' instead.
                    If Info.BitDepth = 8 AndAlso Ras.emBitmap IsNot Nothing Then Ras.RasterVals = Ras.CreateSingleArrayfromBitmap(Ras.emBitmap)
                End If
            Else
                ' Multi-band dispatch by sample depth. 8-bit goes to the interleaved or planar
                ' 24-bit renderer. 16-bit goes to the planar 48-bit renderer when the planes are
                ' separate, and otherwise to the 64-bit or 48-bit interleaved renderer by band
                ' count. Any other depth leaves Result at -1.
                Select Case Info.BitDepth
                    Case 8
                        If PlanarConfig = 1 Then
                            Result = RenderPlanarConfig1_24Bit(Ras, TIFR, 8, Info.BandCount, BndSel)
                        Else
                            Result = RenderPlanarConfig2_24Bit(Ras, TIFR, 8, Info.BandCount, BndSel)
                        End If
                    Case 16
                        If PlanarConfig = 2 Then
                            Result = RenderPlanarConfig2_48Bit(Ras, TIFR, 16, Info.BandCount, BndSel)
                        ElseIf Info.BandCount >= 4 Then
                            Result = RenderPlanarConfig1_64Bit(Ras, TIFR, 16, Info.BandCount, BndSel)
                        Else
                            Result = RenderPlanarConfig1_48Bit(Ras, TIFR, 16, Info.BandCount, BndSel)
                        End If
                End Select
                ' A multi-band layer cannot report a single cell value. BandOrder and BandData
                ' record the selection that built the RGB bitmap.
                Ras.CanGetValue = False
                Ras.RasterSource = Structures.LayerSource.MB_TIFFile
                Ras.BandCount = Info.BandCount
                Ras.BandOrder = BndSel
                Ras.BandData = BndNames
            End If
        Finally
            ' HideProgress does nothing when a renderer already hid the window, because it checks
            ' prgFrm for Nothing first.
            TIFR.Close()
            HideProgress()
        End Try
        ' Besides -1, a missing bitmap also means failure; the renderers leave it unset when
        ' bitmap creation fails and show a message instead. Any return of 0 or 1 with a bitmap
        ' counts as success.
        If Result = -1 OrElse Ras.emBitmap Is Nothing Then Return Nothing
        Return Ras
    End Function

    ''' <summary>
    ''' Cuts the part of an uncompressed 3-band, 8-bit GeoTIFF that lies under AOI into a new RGB
    ''' layer, without reading the rest of the image into a bitmap. The band order and names come
    ''' from the .tfw world file when it holds them; ExtractionType names the vegetation index
    ''' the caller will build from those bands and does not change what is cut. Returns Nothing
    ''' when AOI misses the image or the layout is not supported.
    ''' </summary>
    Public Function ExtractRasterFromTIF(ByVal TifFileName As String, ByVal AOI As Extents, ByVal ExtractionType As Structures.VegIndexSelection) As GK_RasterLayer
        ' Reading the info also fills the shared tags that the guard below checks.
        Dim Info As TifInfo = GetTifInfo(TifFileName)
        ' Only uncompressed 8-bit files with at least three bands and strip offsets (tag 273) are
        ' cut. A tiled file has no tag 273 and returns Nothing here.
        If Info.BandCount < 3 OrElse Info.BitDepth <> 8 OrElse Info.Compression <> 1 OrElse Not TifTags.ContainsKey(273) Then Return Nothing
        ' Src supplies the source corner and resolution that map the AOI onto source pixels.
        Dim Src As GK_RasterLayer = ReadGeoTifTags(TifFileName)
        Dim PlanarConfig As Integer = If(TifTags.ContainsKey(284), Convert.ToInt32(TifTags(284).Values(0)), 1)
        Dim BndSel() As Integer = New Integer() {1, 2, 3}
        Dim BndNames() As String = New String() {"RED", "GREEN", "BLUE"}
        Dim WorldFileName As String = IO.Path.ChangeExtension(TifFileName, ".tfw")
        ' Unlike ReadTif, the world file is read for every file that has one, because this path
        ' only handles multi-band files.
        If IO.File.Exists(WorldFileName) Then
            Dim WF As New WorldFileSubs
            WF.ReadWorldFile24(WorldFileName, Src.UpperLeftY, Src.UpperLeftX, Src.XResolution, Src.YResolution, BndSel, BndNames, False, 1, 1)
        End If

        ' The AOI in whole source pixels, clipped to the image.
        Dim NWX As Integer = Math.Max(0, CInt(Math.Floor(XPixLocFromWorldCoord(AOI.UpperLeftX, Src.UpperLeftX, Src.XResolution))))
        ' Near edges floor to whole pixels and clamp at 0. With a source upper-left X of 500000
        ' and resolution 0.5, an AOI left edge at 500010.2 is column 20.4, so NWX is 20. Rows
        ' follow the same rule, counted downward from the upper-left Y.
        Dim NWY As Integer = Math.Max(0, CInt(Math.Floor(YPixLocFromWorldCoord(AOI.UpperLeftY, Src.UpperLeftY, Src.YResolution))))
        ' Far edges round up so that a partly covered pixel is kept, and they act as exclusive
        ' bounds capped at the image size. A right edge at 500020.1 is column 40.2, which becomes
        ' 41, so the cut is 21 columns wide.
        Dim SEX As Integer = Math.Min(Info.Width, CInt(Math.Ceiling(XPixLocFromWorldCoord(AOI.LowerRightX, Src.UpperLeftX, Src.XResolution))))
        Dim SEY As Integer = Math.Min(Info.Height, CInt(Math.Ceiling(YPixLocFromWorldCoord(AOI.LowerRightY, Src.UpperLeftY, Src.YResolution))))
        ' An AOI outside the image leaves a far bound at or before its near bound, for example SEX
        ' 0 against NWX 0 for an AOI left of the image, and nothing is cut.
        If SEX <= NWX OrElse SEY <= NWY Then Return Nothing

        ' The new layer covers whole source pixels, so its corner snaps to the source grid rather
        ' than to the AOI edge.
        Dim Ras As New GK_RasterLayer
        With Ras
            .RasterWidth = SEX - NWX
            .RasterHeight = SEY - NWY
            .XResolution = Src.XResolution
            .YResolution = Src.YResolution
            ' The corner moves by whole pixels: column 20 at 0.5 resolution shifts X by 10, and
            ' row offsets shift Y downward, hence the subtraction.
            .UpperLeftX = Src.UpperLeftX + NWX * Src.XResolution
            .UpperLeftY = Src.UpperLeftY - NWY * Src.YResolution
            .LowerRightX = .UpperLeftX + .RasterWidth * .XResolution
            .LowerRightY = .UpperLeftY - .RasterHeight * .YResolution
            .CenterX = .UpperLeftX + .RasterWidth * .XResolution * 0.5
            .CenterY = .LowerRightY + .RasterHeight * .YResolution * 0.5
            .PCSType = Src.PCSType
            .ImgUTMZone = Src.ImgUTMZone
            ' The name only labels the layer, for example scene.tif becomes scene_Extract.tif in
            ' the same folder. Nothing is written to that path here.
            .LayerName = IO.Path.Combine(IO.Path.GetDirectoryName(TifFileName), IO.Path.GetFileNameWithoutExtension(TifFileName) & "_Extract.tif")
        End With

        ' The extractors return 1 on success and 0 when their bitmap cannot be created.
        Dim Result As Integer
        Dim TifStream As New IO.FileStream(TifFileName, IO.FileMode.Open, IO.FileAccess.Read)
        Dim TIFR As New IO.BinaryReader(TifStream)
        Try
            ' PlanarConfig 1 keeps each pixel's bands together in a row. Any other value reads
            ' each band's strips in turn.
            If PlanarConfig = 1 Then
                ' The source height and width are passed separately because Ras now holds the
                ' window size, which the extractor uses for its bitmap.
                Result = ExtractPlanarConfig1_24Bit(Ras, TIFR, Info.Height, Info.Width, 8, Info.BandCount, BndSel, NWX, NWY, SEX, SEY)
            Else
                Result = ExtractPlanarConfig2_24Bit(Ras, TIFR, Info.Height, Info.Width, 8, Info.BandCount, BndSel, NWX, NWY, SEX, SEY)
            End If
        Finally
            TIFR.Close()
            HideProgress()
        End Try
        ' Only 1 counts as success here, unlike ReadTif, which also accepts 0 with a bitmap.
        If Result <> 1 Then Return Nothing
        With Ras
            .CanGetValue = False
            .RasterSource = Structures.LayerSource.MB_TIFFile
            ' BandCount is fixed at 3 because the output bitmap carries only the three selected
            ' bands, whatever the source count.
            .BandCount = 3
            .BandOrder = BndSel
            .BandData = BndNames
            .Visible = True
        End With
        Return Ras
    End Function

    ''' <summary>
    ''' Builds an 8-bit indexed grey bitmap from a single-band 8-bit file. A striped file copies
    ''' each row into a managed copy of the locked bitmap, optionally gathering statistics, and
    ''' returns 1. A tiled file takes one sample per pixel from each tile and returns 0. Without
    ''' strip or tile offsets the method returns -1. If the bitmap cannot be created, a message is
    ''' shown and the striped branch returns 0, the tiled branch 1; either way the layer gets no
    ''' bitmap.
    ''' </summary>
    Private Function RenderPlanarConfig1_8Bit(ByVal Ras As GK_RasterLayer, ByVal TIFR As IO.BinaryReader, ByVal BitsPerSample As Integer, ByVal SamplesPerPixel As Integer, ByVal BandSelection() As Integer, ByVal CalcStats As Boolean) As Integer
        Dim ImgFileDirTag As ImgFileDirectory.TifTag
        Dim RowCnt As Integer
        Dim ColCnt As Integer
        Dim BandCnt As Integer
        Dim StripCntr As Integer
        Dim OffsetCntr As Integer
        Dim ImgBytes() As Byte
        Dim CurBitmapAddress As IntPtr
        Dim Pixelcnt As Double
        Dim CurrentPixelArrPos As Integer
        Dim CurByteVal As Byte
        Dim RedStats As New Stats
        ' Zero-valued cells are kept out of the statistics.
        RedStats.IgnoreZeros = True

        Dim Len As Int64
        Dim CurBMD As System.Drawing.Imaging.BitmapData = Nothing
        Dim ImgWidth As Integer = Ras.RasterWidth
        Dim ImgHeight As Integer = Ras.RasterHeight
        Dim CurBitMap As Bitmap = Nothing
        Dim J As Integer
        Dim K As Integer
        Dim BufferPos As Integer
        Dim BuffLen As Integer
        Dim OutBuffer() As Byte = Nothing

        ' Tag 273 lists the file offset of each strip, and tag 278 gives the rows in each strip.
        If TifTags.ContainsKey(273) Then 'Striped Image
            ImgFileDirTag = TifTags(273)
            Dim RowsTag As ImgFileDirectory.TifTag = TifTags(278)
            Dim StripBTag As ImgFileDirectory.TifTag = TifTags(279)
            RowCnt = Convert.ToInt32(RowsTag.Values(0))
            ' The strip count is the ceiling of height over rows per strip: 1000 rows at 64 per
            ' strip give 16 strips, the last holding 40 rows.
            OffsetCntr = Convert.ToInt32(Math.Floor((ImgHeight + RowCnt - 1) / RowCnt))
            ReDim ImgBytes(ImgWidth * SamplesPerPixel)

            Try
                ' The bitmap stays locked while it is filled. Pixels are edited in OutBuffer and
                ' copied back once before UnlockBits.
                CurBitMap = New Bitmap(ImgWidth, ImgHeight, Imaging.PixelFormat.Format8bppIndexed)
                CurBMD = CurBitMap.LockBits(New System.Drawing.Rectangle(0, 0, ImgWidth, ImgHeight), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)
                CurBitmapAddress = CurBMD.Scan0
                ' Stride is the padded row length in bytes, a multiple of 4 for GDI+ bitmaps. A
                ' 1001-pixel-wide 8-bit image has stride 1004, so rows are addressed as J ×
                ' Stride, not J × width.
                BuffLen = CurBMD.Stride * CurBMD.Height
                ReDim OutBuffer(BuffLen - 1)
                Runtime.InteropServices.Marshal.Copy(CurBitmapAddress, OutBuffer, 0, BuffLen)
            Catch MemEx As Exception
                MessageBox.Show(MemEx.Message)
                MessageBox.Show("Bitmap Create Failed, Image Possibly too large for me.")
                ' The layer's bitmap is not set on this path, so ReadTif returns Nothing.
                Return 0
            End Try

            ShowProgress("Rendering TIF Image")

            ' The pixel area is passed with each value to the statistics, for example 0.5 × 0.5 =
            ' 0.25 for half-unit pixels.
            Pixelcnt = Ras.XResolution * Ras.YResolution

            If CalcStats = True Then
                ' Every strip but the last is full. The last strip is handled after the loop
                ' because it may hold fewer rows.
                For StripCntr = 0 To OffsetCntr - 2
                    ' Each strip is read from its own offset, so strips need not lie next to each
                    ' other in the file.
                    TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(StripCntr)), IO.SeekOrigin.Begin)
                    ' The loop bound is evaluated once, from RowCnt = rows per strip. A completed
                    ' VB For loop leaves its counter one past the bound, so RowCnt equals rows per
                    ' strip again when the next strip starts.
                    For RowCnt = 0 To RowCnt - 1
                        ' One row of samples: ImgWidth bytes for one sample per pixel.
                        ImgBytes = TIFR.ReadBytes(ImgWidth * SamplesPerPixel)

                        For ColCnt = 0 To ImgWidth - 1
                            ' J counts output rows across all strips; it is the only row index
                            ' into the bitmap.
                            BufferPos = (J * CurBMD.Stride) + ColCnt
                            CurByteVal = ImgBytes(ColCnt)
                            OutBuffer(BufferPos) = CurByteVal
                            RedStats.AddValue(CurByteVal, Pixelcnt)
                        Next
                        J = J + 1
                        ' Progress and DoEvents run every 50 rows, which keeps the window
                        ' responsive without repainting on every row.
                        If J Mod 50 = 0 Then
                            UpdateProgress(Convert.ToInt32((J / ImgHeight) * 100))
                            Windows.Forms.Application.DoEvents()
                        End If
                    Next RowCnt
                Next StripCntr
                ' After the loop, StripCntr is one past its bound, which is the index of the last
                ' strip. With a single strip the loop never runs and StripCntr stays 0.
                TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(StripCntr)), IO.SeekOrigin.Begin)
                ' The last strip holds the leftover rows: 1000 − 15 × 64 = 40 in the example
                ' above.
                RowCnt = (ImgHeight - J)

                Pixelcnt = Ras.XResolution * Ras.YResolution

                For RowCnt = 0 To RowCnt - 1
                    ImgBytes = TIFR.ReadBytes(ImgWidth * SamplesPerPixel)

                    For ColCnt = 0 To ImgWidth - 1

                        BufferPos = J * CurBMD.Stride + ColCnt
                        CurByteVal = ImgBytes(ColCnt)
                        OutBuffer(BufferPos) = CurByteVal
                        RedStats.AddValue(CurByteVal, Pixelcnt)
                    Next
                    J = J + 1
                    If J Mod 50 = 0 Then
                        UpdateProgress(Convert.ToInt32((J / ImgHeight) * 100))
                        Windows.Forms.Application.DoEvents()
                    End If
                Next RowCnt
            Else 'If not Calculating Stats
                ' The same copy without statistics; progress is reported every 10 rows here.
                For StripCntr = 0 To OffsetCntr - 2
                    TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(StripCntr)), IO.SeekOrigin.Begin)
                    For RowCnt = 0 To RowCnt - 1
                        ImgBytes = TIFR.ReadBytes(ImgWidth * SamplesPerPixel)

                        For ColCnt = 0 To ImgWidth - 1
                            BufferPos = J * CurBMD.Stride + ColCnt
                            CurByteVal = ImgBytes(ColCnt)
                            OutBuffer(BufferPos) = CurByteVal
                        Next
                        J = J + 1
                        If J Mod 10 = 0 Then
                            UpdateProgress(Convert.ToInt32((J / ImgHeight) * 100))
                            Windows.Forms.Application.DoEvents()
                        End If
                    Next RowCnt
                Next StripCntr
                TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(StripCntr)), IO.SeekOrigin.Begin)
                RowCnt = (ImgHeight - J)

                Pixelcnt = Ras.XResolution * Ras.YResolution

                For RowCnt = 0 To RowCnt - 1
                    ImgBytes = TIFR.ReadBytes(ImgWidth * SamplesPerPixel)

                    For ColCnt = 0 To ImgWidth - 1

                        BufferPos = J * CurBMD.Stride + ColCnt
                        CurByteVal = ImgBytes(ColCnt)
                        OutBuffer(BufferPos) = CurByteVal
                    Next
                    J = J + 1
                    If J Mod 10 = 0 Then
                        UpdateProgress(Convert.ToInt32((J / ImgHeight) * 100))
                        Windows.Forms.Application.DoEvents()
                    End If
                Next RowCnt
            End If

            ' Copies the edited rows back into the locked bits. Without this copy the bitmap would
            ' keep its original contents.
            Runtime.InteropServices.Marshal.Copy(OutBuffer, 0, CurBitmapAddress, BuffLen)
            CurBitMap.UnlockBits(CurBMD)

            If CalcStats = True Then
                With Ras.MBStats
                    ' Convert.ToByte rounds and only accepts 0 to 255, a range that 8-bit samples
                    ' stay within.
                    .RedMin = Convert.ToByte(RedStats.MinimumValue)
                    .RedMax = Convert.ToByte(RedStats.MaximumValue)
                    .RedMean = RedStats.Mean
                    .RedStdDev = RedStats.StdDev
                End With
            End If
            ' The palette is read, edited and assigned back as a whole, because the Palette getter
            ' hands out a copy. Editing Entries alone would not reach the bitmap.
            Dim ImgPal As Imaging.ColorPalette = CurBitMap.Palette
            ' PalEntries is the last index, 255 for an 8-bit indexed bitmap, so the loop writes a
            ' 0–255 grey ramp in which each index shows as its own value.
            Dim PalEntries As Int32 = ImgPal.Entries.GetUpperBound(0)

            Dim PalValues(PalEntries) As Double
            For J = 0 To PalEntries
                ImgPal.Entries(J) = Color.FromArgb(J, J, J)
                PalValues(J) = J
            Next
            ImgPal.Entries(255) = Color.FromArgb(255, 255, 255)

            CurBitMap.Palette = ImgPal
            ' The layer takes the bitmap that ReadTif checks before returning it.
            Ras.emBitMap = CurBitMap
            HideProgress()

            Return 1

        ElseIf TifTags.ContainsKey(324) Then 'Tiled Image
            ' Tiled branch: the bitmap format follows the sample count, and each pixel takes the
            ' sample named by BandSelection(0) from its tile.
            ReDim ImgBytes(ImgWidth * SamplesPerPixel)
            Try
                Select Case SamplesPerPixel
                    Case Is = 1
                        CurBitMap = New Bitmap(ImgWidth, ImgHeight, Imaging.PixelFormat.Format8bppIndexed)
                        CurBMD = CurBitMap.LockBits(New System.Drawing.Rectangle(0, 0, ImgWidth, ImgHeight), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)
                        CurBitmapAddress = CurBMD.Scan0
                    Case Is = 2
                        CurBitMap = New Bitmap(ImgWidth, ImgHeight, Imaging.PixelFormat.Format16bppGrayScale)
                        CurBMD = CurBitMap.LockBits(New System.Drawing.Rectangle(0, 0, ImgWidth, ImgHeight), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format16bppGrayScale)
                        CurBitmapAddress = CurBMD.Scan0
                    Case Is = 4
                        CurBitMap = New Bitmap(ImgWidth, ImgHeight, Imaging.PixelFormat.Format16bppGrayScale)
                        CurBMD = CurBitMap.LockBits(New System.Drawing.Rectangle(0, 0, ImgWidth, ImgHeight), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format16bppGrayScale)
                        CurBitmapAddress = CurBMD.Scan0
                End Select

                BuffLen = CInt((CurBMD.Stride * CurBMD.Height) * (BitsPerSample / 8))
                ReDim OutBuffer(BuffLen - 1)
                Runtime.InteropServices.Marshal.Copy(CurBitmapAddress, OutBuffer, 0, BuffLen)
            Catch MemEx As Exception
                MessageBox.Show(MemEx.Message)
                MessageBox.Show("Bitmap Create Failed, Image Possibly too large for me.")
                Return 1
            End Try

            ShowProgress("Rendering TIF Image")

            Pixelcnt = Ras.XResolution * Ras.YResolution

            ' Tags 322 and 323 give the tile width and length in pixels.
            Dim TileWidth As Integer = CInt(TifTags(322).Values(0))
            Dim TileHeight As Integer = CInt(TifTags(323).Values(0))

            ' Tile counts round up: a 1000-pixel width with 256-pixel tiles gives 4 tile columns,
            ' the last only partly inside the image.
            Dim ColumnTiles As Integer = CInt(Math.Floor((ImgWidth + TileWidth - 1) / TileWidth))
            Dim RowTiles As Integer = CInt(Math.Floor((ImgHeight + TileHeight - 1) / TileHeight))

            ' Tags 324 and 325 list one offset and one byte count per tile, in row-major order.
            Dim OffsetValues As Object() = TifTags(324).Values
            Dim ByteValues As Object() = TifTags(325).Values

            Dim TileIndex As Integer
            Dim OffsetVal As Integer
            Dim ByteVal As Integer

            For RowTile = 0 To RowTiles - 1
                For ColumnTile = 0 To ColumnTiles - 1
                    ' Row-major tile index: with 4 tile columns, the tile in row 1, column 2 is
                    ' number 6.
                    TileIndex = ((RowTile * ColumnTiles) + ColumnTile)

                    OffsetVal = CInt(OffsetValues(TileIndex))
                    ByteVal = CInt(ByteValues(TileIndex))

                    TIFR.BaseStream.Seek(OffsetVal, IO.SeekOrigin.Begin)

                    Dim LocalRowCnt As Integer
                    Dim LocalColCnt As Integer
                    Dim TileBuffer(ByteVal - 1) As Byte
                    TileBuffer = TIFR.ReadBytes(ByteVal)

                    Dim TileBufferPos As Integer

                    For J = 0 To TileWidth - 1 'Rows in the Tile
                        LocalRowCnt = (RowTile * TileHeight) + J
                        ' Rows and columns of edge tiles that fall past the image are skipped by
                        ' jumping to the end of their loops.
                        If LocalRowCnt >= ImgHeight Then
                            GoTo NextRow
                        End If
                        For K = 0 To TileWidth - 1 'Columns in Tile
                            LocalColCnt = (ColumnTile * TileWidth) + K
                            If LocalColCnt >= ImgWidth Then
                                GoTo NextColumn
                            End If
                            'If the Tile is within the clip region
                            BufferPos = LocalRowCnt * CurBMD.Stride + LocalColCnt
                            ' Position of pixel (J, K) inside the tile: J rows of TileWidth
                            ' pixels, then K pixels, each SamplesPerPixel bytes long.
                            TileBufferPos = (J * SamplesPerPixel * TileWidth) + (K * SamplesPerPixel)
                            CurByteVal = TileBuffer(TileBufferPos + BandSelection(0) - 1)
                            RedStats.AddValue(CurByteVal, Pixelcnt)
                            OutBuffer(BufferPos) = CurByteVal
NextColumn:
                        Next
NextRow:
                    Next
                Next
            Next

            Runtime.InteropServices.Marshal.Copy(OutBuffer, 0, CurBitmapAddress, BuffLen)

            CurBitMap.UnlockBits(CurBMD)

            ' The tiled path always fills the statistics; CalcStats is not checked here.
            With Ras.MBStats
                .RedMin = Convert.ToByte(RedStats.MinimumValue)
                .RedMax = Convert.ToByte(RedStats.MaximumValue)
                .RedMean = RedStats.Mean
                .RedStdDev = RedStats.StdDev
            End With

            Ras.emBitMap = CurBitMap

            HideProgress()
            Return 0

        Else
            Return -1
        End If

    End Function
    ''' <summary>
    ''' Renders a single-band 16-bit striped or tiled file. The striped branch keeps each cell as a
    ''' Short, in a buffer the size of the 8-bit display bitmap. It then scales the cells between
    ''' their minimum and maximum into 0–254 greys, stores that range in MinValue and MaxValue, and
    ''' returns 1. The tiled branch returns 0, and -1 means the file has neither strips nor tiles.
    ''' </summary>
    Private Function RenderPlanarConfig1_16Bit(ByVal Ras As GK_RasterLayer, ByVal TIFR As IO.BinaryReader, _
                                               ByVal BitsPerSample As Integer, ByVal SamplesPerPixel As Integer, _
                                               ByVal BandSelection() As Integer, ByVal CalcStats As Boolean) As Integer

        Dim ImgFileDirTag As ImgFileDirectory.TifTag
        Dim RowCnt As Integer
        Dim StripsPerImage As Integer
        Dim ColCnt As Integer
        Dim BandCnt As Integer
        Dim StripCntr As Integer
        Dim OffsetCntr As Integer
        Dim ImgBytes() As Short
        Dim CurBitmapAddress As IntPtr
        Dim Pixelcnt As Double
        Dim CurrentPixelArrPos As Integer
        Dim CurByteVal As Short
        Dim RedStats As New Stats
        RedStats.IgnoreZeros = True

        Dim Len As Int64
        Dim CurBMD As Imaging.BitmapData = Nothing
        Dim ImgWidth As Integer = Ras.RasterWidth
        Dim ImgHeight As Integer = Ras.RasterHeight
        Dim CurBitMap As Bitmap = Nothing
        Dim J As Integer
        Dim K As Integer
        Dim BufferPos As Integer
        Dim BuffLen As Integer
        Dim OutBuffer() As Short = Nothing

        If TifTags.ContainsKey(273) Then 'Striped Image
            ImgFileDirTag = TifTags(273)
            Dim RowsTag As ImgFileDirectory.TifTag = TifTags(278)
            Dim StripBTag As ImgFileDirectory.TifTag = TifTags(279)
            RowCnt = Convert.ToInt32(RowsTag.Values(0))
            ' Strips in the image, rounded up from height over rows per strip as in the 8-bit
            ' reader.
            OffsetCntr = Convert.ToInt32(Math.Floor((ImgHeight + RowCnt - 1) / RowCnt))
            Dim ByteCntr As Integer

            ReDim ImgBytes(CInt(ImgWidth * SamplesPerPixel * (BitsPerSample / 8)))
            Try
                ' libgdiplus makes no 16bpp grey bitmap: the cells are kept in OutBuffer and shown
                ' through an 8-bit grey bitmap scaled from their range, as the 8-bit reader shows its.
                CurBitMap = New Bitmap(ImgWidth, ImgHeight, System.Drawing.Imaging.PixelFormat.Format8bppIndexed)
                CurBMD = CurBitMap.LockBits(New System.Drawing.Rectangle(0, 0, ImgWidth, ImgHeight), Imaging.ImageLockMode.ReadWrite, System.Drawing.Imaging.PixelFormat.Format8bppIndexed)
                CurBitmapAddress = CurBMD.Scan0
                ' OutBuffer has one Short per byte of the 8-bit bitmap, padding included, so
                ' BufferPos uses the same stride as the grey bitmap.
                BuffLen = CurBMD.Stride * CurBMD.Height
                ReDim OutBuffer(BuffLen - 1)
            Catch MemEx As Exception
                MessageBox.Show(MemEx.Message)
                MessageBox.Show("Bitmap Create Failed, Image Possibly too large for me.")
                Return 0
            End Try

            ShowProgress("Rendering TIF Image")

            Pixelcnt = Ras.XResolution * Ras.YResolution

            If CalcStats = True Then
                For StripCntr = 0 To OffsetCntr - 2
                    TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(StripCntr)), IO.SeekOrigin.Begin)
                    ' Same loop-bound behaviour as in the 8-bit reader: RowCnt ends back at rows
                    ' per strip after each strip, and J is the image row.
                    For RowCnt = 0 To RowCnt - 1

                        ' Bytes per row are width × samples × 2, for example 800 bytes for a
                        ' 400-pixel single-band row.
                        Len = CInt(ImgWidth * SamplesPerPixel * (BitsPerSample / 8))
                        Dim ByteVals() As Byte = TIFR.ReadBytes(CInt(Len))

                        For ColCnt = 0 To ImgWidth - 1

                            BufferPos = J * CurBMD.Stride + ColCnt
                            ' BitConverter reads two bytes as a signed Int16 in the machine's byte
                            ' order, so a stored 40000 comes out as −25536.
                            CurByteVal = BitConverter.ToInt16(ByteVals, ColCnt * 2)
                            OutBuffer(BufferPos) = CurByteVal
                            RedStats.AddValue(CurByteVal, Pixelcnt)
                        Next
                        J = J + 1
                        If J Mod 50 = 0 Then
                            UpdateProgress(Convert.ToInt32((J / ImgHeight) * 100))
                            Windows.Forms.Application.DoEvents()
                        End If
                    Next RowCnt
                Next StripCntr

                ' StripCntr now indexes the last strip, which holds the rows not yet read.
                TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(StripCntr)), IO.SeekOrigin.Begin)
                Dim RemainingRows As Integer
                ' The leftover count follows from the rows already written, for example 1000 − 960
                ' = 40.
                RemainingRows = ImgHeight - J

                Pixelcnt = Ras.XResolution * Ras.YResolution

                For RowCnt = 0 To RemainingRows - 1
                    Len = CInt(ImgWidth * SamplesPerPixel * (BitsPerSample / 8))
                    Dim ByteVals() As Byte = TIFR.ReadBytes(CInt(Len))

                    For ColCnt = 0 To ImgWidth - 1

                        BufferPos = J * CurBMD.Stride + ColCnt
                        CurByteVal = BitConverter.ToInt16(ByteVals, ColCnt * 2)
                        OutBuffer(BufferPos) = CurByteVal
                        RedStats.AddValue(CurByteVal, Pixelcnt)
                    Next
                    J = J + 1
                    If J Mod 50 = 0 Then
                        UpdateProgress(Convert.ToInt32((J / ImgHeight) * 100))
                        Windows.Forms.Application.DoEvents()
                    End If
                Next RowCnt
            Else 'No Calculating Stats
                For StripCntr = 0 To OffsetCntr - 2
                    TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(StripCntr)), IO.SeekOrigin.Begin)
                    For RowCnt = 0 To RowCnt - 1

                        Len = CInt(ImgWidth * SamplesPerPixel * (BitsPerSample / 8))
                        Dim ByteVals() As Byte = TIFR.ReadBytes(CInt(Len))

                        For ColCnt = 0 To ImgWidth - 1

                            BufferPos = J * CurBMD.Stride + ColCnt
                            CurByteVal = BitConverter.ToInt16(ByteVals, ColCnt * 2)
                            OutBuffer(BufferPos) = CurByteVal
                        Next
                        J = J + 1
                        If J Mod 10 = 0 Then
                            UpdateProgress(Convert.ToInt32((J / ImgHeight) * 100))
                            Windows.Forms.Application.DoEvents()
                        End If
                    Next RowCnt
                Next StripCntr

                TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(StripCntr)), IO.SeekOrigin.Begin)
                Dim RemainingRows As Integer
                RemainingRows = ImgHeight - J

                Pixelcnt = Ras.XResolution * Ras.YResolution

                For RowCnt = 0 To RemainingRows - 1
                    Len = CInt(ImgWidth * SamplesPerPixel * (BitsPerSample / 8))
                    Dim ByteVals() As Byte = TIFR.ReadBytes(CInt(Len))

                    For ColCnt = 0 To ImgWidth - 1

                        BufferPos = J * CurBMD.Stride + ColCnt
                        CurByteVal = BitConverter.ToInt16(ByteVals, ColCnt * 2)
                        OutBuffer(BufferPos) = CurByteVal
                    Next
                    J = J + 1
                    If J Mod 10 = 0 Then
                        UpdateProgress(Convert.ToInt32((J / ImgHeight) * 100))
                        Windows.Forms.Application.DoEvents()
                    End If
                Next RowCnt
            End If

            ' Scaling example: with minimum 100 and maximum 1100, a cell of 600 maps to (600 −
            ' 100) / 1000 × 254 = 127. Results are clamped to the range 0–254.
            Dim GreyBytes(BuffLen - 1) As Byte
            ' The loop runs over the whole buffer, so the padding bytes past each row are scaled
            ' from their Short value of 0 as well.
            For K = 0 To BuffLen - 1
                GreyBytes(K) = CByte(Math.Max(0, Math.Min(254, (OutBuffer(K) - RedStats.MinimumValue) / (RedStats.MaximumValue - RedStats.MinimumValue) * 254)))
            Next
            Runtime.InteropServices.Marshal.Copy(GreyBytes, 0, CurBitmapAddress, BuffLen)
            CurBitMap.UnlockBits(CurBMD)
            Dim ImgPal As Imaging.ColorPalette = CurBitMap.Palette
            ' A full 0–255 grey ramp, so each scaled byte shows as its own grey level.
            For K = 0 To 255
                ImgPal.Entries(K) = Color.FromArgb(K, K, K)
            Next
            CurBitMap.Palette = ImgPal
            ' ReadTif later passes this range to CalcImageValueArray, because MaxValue now exceeds
            ' MinValue whenever the cells vary.
            Ras.MinValue = RedStats.MinimumValue
            Ras.MaxValue = RedStats.MaximumValue

            If CalcStats = True Then
                With Ras.MBStats
                    .RedMin = Convert.ToInt64(RedStats.MinimumValue)
                    .RedMax = Convert.ToInt64(RedStats.MaximumValue)
                    .RedMean = RedStats.Mean
                    .RedStdDev = RedStats.StdDev
                End With
            End If
            Ras.emBitMap = CurBitMap

            HideProgress()

            Return 1

        ElseIf TifTags.ContainsKey(324) Then
            ' Tiled branch: tiles are mapped to image rows and columns the same way as in the
            ' 8-bit renderer.
            Dim RowBuffer(ImgWidth * SamplesPerPixel) As Short
            Try

                Select Case SamplesPerPixel
                    Case Is = 1
                        CurBitMap = New Bitmap(ImgWidth, ImgHeight, Imaging.PixelFormat.Format8bppIndexed)
                        CurBMD = CurBitMap.LockBits(New System.Drawing.Rectangle(0, 0, ImgWidth, ImgHeight), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)
                        CurBitmapAddress = CurBMD.Scan0
                    Case Is = 2
                        CurBitMap = New Bitmap(ImgWidth, ImgHeight, Imaging.PixelFormat.Format16bppGrayScale)
                        CurBMD = CurBitMap.LockBits(New System.Drawing.Rectangle(0, 0, ImgWidth, ImgHeight), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format16bppGrayScale)
                        CurBitmapAddress = CurBMD.Scan0
                    Case Is = 4
                        CurBitMap = New Bitmap(ImgWidth, ImgHeight, Imaging.PixelFormat.Format16bppGrayScale)
                        CurBMD = CurBitMap.LockBits(New System.Drawing.Rectangle(0, 0, ImgWidth, ImgHeight), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format16bppGrayScale)
                        CurBitmapAddress = CurBMD.Scan0
                End Select

                BuffLen = CInt((CurBMD.Stride * CurBMD.Height) * (BitsPerSample / 8))
                ReDim OutBuffer(BuffLen - 1)
                Runtime.InteropServices.Marshal.Copy(CurBitmapAddress, OutBuffer, 0, BuffLen)
            Catch MemEx As Exception
                MessageBox.Show(MemEx.Message)
                MessageBox.Show("Bitmap Create Failed, Image Possibly too large for me.")
                Return 1
            End Try

            ShowProgress("Rendering TIF Image")

            Pixelcnt = Ras.XResolution * Ras.YResolution

            Dim TileWidth As Integer = CInt(TifTags(322).Values(0))
            Dim TileHeight As Integer = CInt(TifTags(323).Values(0))

            Dim ColumnTiles As Integer = CInt(Math.Floor((ImgWidth + TileWidth - 1) / TileWidth))
            Dim RowTiles As Integer = CInt(Math.Floor((ImgHeight + TileHeight - 1) / TileHeight))

            Dim OffsetValues As Object() = TifTags(324).Values
            Dim ByteValues As Object() = TifTags(325).Values

            Dim TileIndex As Integer
            Dim OffsetVal As Integer
            Dim ByteVal As Integer

            For RowTile = 0 To RowTiles - 1
                For ColumnTile = 0 To ColumnTiles - 1
                    ' Row-major tile index, as in the 8-bit tiled reader.
                    TileIndex = ((RowTile * ColumnTiles) + ColumnTile)

                    OffsetVal = CInt(OffsetValues(TileIndex))
                    ByteVal = CInt(ByteValues(TileIndex))

                    TIFR.BaseStream.Seek(OffsetVal, IO.SeekOrigin.Begin)

                    Dim LocalRowCnt As Integer
                    Dim LocalColCnt As Integer
                    Dim TileBuffer(ByteVal - 1) As Byte
                    TileBuffer = TIFR.ReadBytes(ByteVal)

                    Dim TileBufferPos As Integer

                    For J = 0 To TileWidth - 1 'Rows in the Tile
                        LocalRowCnt = (RowTile * TileHeight) + J
                        If LocalRowCnt >= ImgHeight Then
                            GoTo NextRow
                        End If
                        For K = 0 To TileWidth - 1 'Columns in Tile
                            LocalColCnt = (ColumnTile * TileWidth) + K
                            If LocalColCnt >= ImgWidth Then
                                GoTo NextColumn
                            End If
                            'If the Tile is within the clip region
                            BufferPos = LocalRowCnt * CurBMD.Stride + LocalColCnt
                            TileBufferPos = (J * SamplesPerPixel * TileWidth) + (K * SamplesPerPixel)

                            CurByteVal = TileBuffer(TileBufferPos + BandSelection(0) - 1)
                            RedStats.AddValue(CurByteVal, Pixelcnt)
                            OutBuffer(BufferPos) = CurByteVal
NextColumn:
                        Next
NextRow:
                    Next
                Next
            Next

            Runtime.InteropServices.Marshal.Copy(OutBuffer, 0, CurBitmapAddress, BuffLen)
            CurBitMap.UnlockBits(CurBMD)

            With Ras.MBStats
                .RedMin = Convert.ToByte(RedStats.MinimumValue)
                .RedMax = Convert.ToByte(RedStats.MaximumValue)
                .RedMean = RedStats.Mean
                .RedStdDev = RedStats.StdDev
            End With

            Ras.emBitMap = CurBitMap

            HideProgress()

            Return 0
        Else
            Return -1
        End If


    End Function
    ''' <summary>
    ''' Reads a single-band 32-bit float file into Ras.RasterVals, indexed (column, row). It then
    ''' builds an 8-bit display bitmap from the range of the cells that hold data, and marks the
    ''' layer as a float surface that can report values. The method returns 1 after either storage
    ''' form, and 0 with a message when the file has neither strip nor tile offsets.
    ''' </summary>
    Private Function RenderPlanarConfig1_32BitSurface(ByVal Ras As GK_RasterLayer, ByVal TIFR As IO.BinaryReader, _
                                                      ByVal BitsPerSample As Integer, ByVal SamplesPerPixel As Integer, _
                                                      ByVal BandSelection() As Integer, ByVal CalcStats As Boolean) As Integer

        Dim ImgFileDirTag As ImgFileDirectory.TifTag
        Dim RowCnt As Integer
        Dim StripsPerImage As Integer
        Dim ColCnt As Integer
        Dim BandCnt As Integer
        Dim StripCntr As Integer
        Dim OffsetCntr As Integer
        Dim RawColCount As Integer
        Dim RawRowCount As Integer
        Dim ImgBytes() As Single
        Dim Pixelcnt As Double
        Dim CurrentPixelArrPos As Integer
        Dim CurByteVal As Single
        Dim MinVal As Single = Single.MaxValue
        Dim MaxVal As Single = Single.MinValue
        Dim Len As Int64
        Dim CurBMD As Imaging.BitmapData = Nothing
        Dim ImgWidth As Integer = Ras.RasterWidth
        Dim ImgHeight As Integer = Ras.RasterHeight
        Dim TileImage As Boolean = False
        Dim J As Integer
        Dim K As Integer
        Dim StripPlanes As Boolean = False


        Dim ImgFormat As String = ""
        ' When a file has both strip and tile offsets, the tiled branch is chosen because it is
        ' tested last.
        If TifTags.ContainsKey(273) Then
            ImgFormat = "Striped"
        End If
        If TifTags.ContainsKey(324) Then
            ImgFormat = "Tiled"
        End If
        Select Case ImgFormat
            Case Is = "Striped"
                ImgFileDirTag = TifTags(273)
                Dim RowsPerStrip As TiffFunctions.ImgFileDirectory.TifTag = TifTags(278)
                Dim StripBTag As TiffFunctions.ImgFileDirectory.TifTag = TifTags(279)
                RawRowCount = Convert.ToInt32(RowsPerStrip.Values(0))

                ' Strips in the image, rounded up: 1000 rows at 16 rows per strip give 63 strips,
                ' the last holding 8 rows.
                StripsPerImage = Convert.ToInt32(Math.Floor((ImgHeight + RawRowCount - 1) / RawRowCount))

                ReDim ImgBytes(ImgWidth * SamplesPerPixel)

                ' VB array bounds are upper bounds, so the array is exactly width × height.
                ReDim Ras.RasterVals(ImgWidth - 1, ImgHeight - 1)

                ShowProgress("Rendering TIF Image")
                Pixelcnt = Ras.XResolution * Ras.YResolution

                For StripCntr = 0 To StripsPerImage - 2
                    TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(StripCntr)), IO.SeekOrigin.Begin)
                    ' The same For-loop behaviour as in the 8-bit reader applies: the bound comes
                    ' from RawRowCount once and the counter ends back at rows per strip. RowCnt,
                    ' advanced by hand, is the image row.
                    For RawRowCount = 0 To RawRowCount - 1

                        Len = CInt((ImgWidth * SamplesPerPixel) * (BitsPerSample / 8))
                        Dim ByteVals() As Byte = TIFR.ReadBytes(CInt(Len))
                        Dim FltVal As Single

                        For ColCnt = 0 To ImgWidth - 1
                            ' Each float takes four bytes, so column c starts at byte c × 4 of the
                            ' row.
                            FltVal = BitConverter.ToSingle(ByteVals, CInt((ColCnt * (BitsPerSample / 8))))
                            ' Zero is treated as no data and stored as SingleNullVal. Those cells
                            ' are kept out of MinVal and MaxVal.
                            If FltVal = 0 Then
                                Ras.RasterVals(ColCnt, RowCnt) = SingleNullVal
                                GoTo ZEROVAL1
                            Else
                                MinVal = System.Math.Min(MinVal, FltVal)
                                MaxVal = System.Math.Max(MaxVal, FltVal)
                                Ras.RasterVals(ColCnt, RowCnt) = FltVal
                            End If
ZEROVAL1:
                        Next ColCnt
                        RowCnt = RowCnt + 1
                        If RowCnt Mod 10 = 0 Then
                            UpdateProgress(Convert.ToInt32((RowCnt / ImgHeight) * 100))
                            Windows.Forms.Application.DoEvents()
                        End If
                    Next RawRowCount
                Next StripCntr
                TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(StripCntr)), IO.SeekOrigin.Begin)

                Dim RemainingRows As Integer
                RemainingRows = ImgHeight - RowCnt
                Pixelcnt = Ras.XResolution * Ras.YResolution

                For RawRowCount = 0 To RemainingRows - 1
                    Dim ByteVals() As Byte = TIFR.ReadBytes(CInt((ImgWidth * SamplesPerPixel) * (BitsPerSample / 8)))
                    Dim FltVal As Single

                    For ColCnt = 0 To ImgWidth - 1
                        FltVal = BitConverter.ToSingle(ByteVals, CInt((ColCnt * (BitsPerSample / 8))))
                        ' In the last strip the most negative Single is stored as no data as well
                        ' as zero.
                        If FltVal = 0 Or FltVal = Single.MinValue Then
                            Ras.RasterVals(ColCnt, RowCnt) = SingleNullVal
                            GoTo ZEROVAL2
                        Else
                            MinVal = System.Math.Min(MinVal, FltVal)
                            MaxVal = System.Math.Max(MaxVal, FltVal)
                            Ras.RasterVals(ColCnt, RowCnt) = FltVal
                        End If
ZEROVAL2:
                    Next
                    RowCnt = RowCnt + 1
                    If RowCnt Mod 10 = 0 Then
                        UpdateProgress(Convert.ToInt32((RowCnt / ImgHeight) * 100))
                        Windows.Forms.Application.DoEvents()
                    End If
                Next RawRowCount
            Case Is = "Tiled"
                ReDim Ras.RasterVals(ImgWidth - 1, ImgHeight - 1)
                ShowProgress("Rendering TIF Image")
                Pixelcnt = Ras.XResolution * Ras.YResolution

                Dim TileWidth As Integer = CInt(TifTags(322).Values(0))
                Dim TileHeight As Integer = CInt(TifTags(323).Values(0))

                Dim ColumnTiles As Integer = CInt(Math.Floor((ImgWidth + TileWidth - 1) / TileWidth))
                Dim RowTiles As Integer = CInt(Math.Floor((ImgHeight + TileHeight - 1) / TileHeight))

                Dim OffsetValues As Object() = TifTags(324).Values
                Dim ByteValues As Object() = TifTags(325).Values

                Dim TileIndex As Integer
                Dim OffsetVal As Integer
                Dim ByteVal As Integer

                For RowTile = 0 To RowTiles - 1
                    For ColumnTile = 0 To ColumnTiles - 1
                        TileIndex = ((RowTile * ColumnTiles) + ColumnTile)

                        OffsetVal = CInt(OffsetValues(TileIndex))
                        ByteVal = CInt(ByteValues(TileIndex))

                        TIFR.BaseStream.Seek(OffsetVal, IO.SeekOrigin.Begin)

                        Dim LocalRowCnt As Integer
                        Dim LocalColCnt As Integer
                        Dim TileBuffer(ByteVal - 1) As Byte
                        TileBuffer = TIFR.ReadBytes(ByteVal)

                        Dim TileBufferPos As Integer

                        For J = 0 To TileWidth - 1 'Rows in the Tile
                            LocalRowCnt = (RowTile * TileHeight) + J

                            If LocalRowCnt >= ImgHeight Then
                                GoTo NextRow
                            End If
                            For K = 0 To TileWidth - 1 'Columns in Tile
                                LocalColCnt = (ColumnTile * TileWidth) + K
                                If LocalColCnt >= ImgWidth Then
                                    GoTo NextColumn
                                End If
                                'If the Tile is within the clip region
                                TileBufferPos = CInt((J * SamplesPerPixel * (BitsPerSample / 8) * TileWidth) + (K * SamplesPerPixel * (BitsPerSample / 8)))
                                CurByteVal = BitConverter.ToSingle(TileBuffer, TileBufferPos)

                                ' In tiles only the most negative Single marks no data; zero is
                                ' kept as a valid value.
                                If CurByteVal = Single.MinValue Then
                                    Ras.RasterVals(LocalColCnt, LocalRowCnt) = SingleNullVal
                                Else 'There is a valid Elevation
                                    MinVal = System.Math.Min(MinVal, CurByteVal)
                                    MaxVal = System.Math.Max(MaxVal, CurByteVal)
                                    Ras.RasterVals(LocalColCnt, LocalRowCnt) = CurByteVal
                                End If
NextColumn:
                            Next
NextRow:
                        Next
                    Next
                    UpdateProgress(CInt(RowTile / RowTiles) * 100)
                Next
            Case Else
                MessageBox.Show("Unknown Storage Form for Image Bytes")
                Return 0
        End Select

        ' The bitmap is built from the array and the range found above. If every cell held no
        ' data, MinVal and MaxVal keep their starting values, Single.MaxValue and Single.MinValue.
        Ras.emBitMap = Ras.Create8BitBitmapFromSingleArray(Ras.RasterVals, MinVal, MaxVal, False)
        Ras.DecimalPrecision = 8
        Ras.Units = "Unknown"
        Ras.MinValue = MinVal
        Ras.MaxValue = MaxVal
        Ras.CanGetValue = True
        Ras.RasterSource = Structures.LayerSource.TIFFloatSurface
        Ras.CalcImageValueArray(MinVal, MaxVal)
        HideProgress()

        Return 1

    End Function
    ''' <summary>
    ''' Builds a 24-bit RGB bitmap from an 8-bit multi-band file whose bands sit together per pixel,
    ''' using the three bands in BandSelection as red, green and blue. Statistics come from a sample
    ''' of the finished bitmap, or from the .IMG_STA file beside LayerName when one exists; a
    ''' missing cache file is written for the next load. The method returns 0 after a striped or
    ''' tiled read, and -1 when the bitmap fails or no offsets are present.
    ''' </summary>
    Private Function RenderPlanarConfig1_24Bit(ByVal Ras As GK_RasterLayer, ByVal TIFR As IO.BinaryReader, ByVal BitsPerSample As Integer, ByVal SamplesPerPixel As Integer, ByVal BandSelection() As Integer) As Integer
        'Order of Storage for BandInterLeaved Images is RBG RBG RBG RBG

        Dim ImgFileDirTag As ImgFileDirectory.TifTag
        Dim RowCnt As Integer
        Dim RowsPerStrip As Integer
        Dim ColCnt As Integer
        Dim OverageRows As Integer
        Dim CurBitmapAddress As IntPtr
        Dim LastRow As Integer
        Dim Pixelcnt As Double
        Dim CurrentPixelArrPos As Integer
        Dim RedVal As Byte
        Dim GreenVal As Byte
        Dim BlueVal As Byte
        Dim RedStats As New Stats
        Dim GreenStats As New Stats
        Dim BlueStats As New Stats

        RedStats.IgnoreZeros = True
        GreenStats.IgnoreZeros = True
        BlueStats.IgnoreZeros = True


        Dim Len As Int64
        Dim CurBMD As Imaging.BitmapData

        Dim ImgWidth As Integer = Ras.RasterWidth
        Dim ImgHeight As Integer = Ras.RasterHeight
        Dim Strip As Integer
        Dim Row As Integer
        Dim Col As Integer
        Dim CurBitMap As Bitmap
        Dim BufferPos As Integer
        Dim OutputBuffer() As Byte = Nothing
        'Variables for Tiled Data
        Dim TileWidth As Integer
        Dim TileHeight As Integer

        Dim ColumnTiles As Int32

        Dim ImgBytes() As Byte = Nothing
        Dim CurPtr As Integer
        If TifTags.ContainsKey(273) Then 'Striped Image
            ImgFileDirTag = TifTags(273)
            Dim RowsTag As TiffFunctions.ImgFileDirectory.TifTag = TifTags(279)
            RowsPerStrip = Convert.ToInt32(TifTags(278).Values(0))

            ' Strips in the image, rounded up; the loop below reads all but the last.
            Dim StripCount As Integer = Convert.ToInt32(Math.Floor((ImgHeight + RowsPerStrip - 1) / RowsPerStrip))
            ReDim ImgBytes(ImgWidth * SamplesPerPixel)

            Dim CurByteVal1, CurByteVal2, CurByteVal3 As Byte
            Dim BuffLen As Integer

            Try
                CurBitMap = New Bitmap(ImgWidth, ImgHeight, Imaging.PixelFormat.Format24bppRgb)
                CurBMD = CurBitMap.LockBits(New System.Drawing.Rectangle(0, 0, ImgWidth, ImgHeight), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
                CurBitmapAddress = CurBMD.Scan0
                ' For 24-bit rows the stride pads width × 3 to a multiple of 4: 1001 pixels take
                ' 3004 bytes.
                BuffLen = (CurBMD.Stride * CurBMD.Height)
                ReDim OutputBuffer(BuffLen - 1)
                Runtime.InteropServices.Marshal.Copy(CurBitmapAddress, OutputBuffer, 0, BuffLen)
            Catch MemEx As Exception
                MessageBox.Show(MemEx.Message)
                MessageBox.Show("Bitmap Create Failed, Image is Possibly too large for a GDI+ Image.")
                Return -1
            End Try

            ShowProgress("Rendering TIF Image")

            Dim PCnt As Integer
            Pixelcnt = Ras.XResolution * Ras.YResolution

            ' Full strips first; Strip is left pointing at the last strip for the leftover rows.
            For Strip = 0 To StripCount - 2
                'Seek to next offset and read in a strip
                TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(Strip)), IO.SeekOrigin.Begin)

                ' Row is the loop counter and RowCnt the output row, so the bound RowsPerStrip
                ' stays fixed from strip to strip.
                For Row = 0 To RowsPerStrip - 1
                    ' A row holds ImgWidth × SamplesPerPixel bytes. With four bands, pixel c
                    ' starts at byte 4c and band b sits at 4c + b − 1.
                    ImgBytes = TIFR.ReadBytes(ImgWidth * SamplesPerPixel)

                    For col = 0 To ImgWidth - 1

                        ' GDI+ stores 24-bit pixels as blue, green, red, so the red choice goes to
                        ' offset 2 and the blue choice to offset 0.
                        BufferPos = (RowCnt * CurBMD.Stride) + (col * 3)

                        CurByteVal1 = ImgBytes((col * SamplesPerPixel) + BandSelection(0) - 1)
                        CurByteVal2 = ImgBytes((col * SamplesPerPixel) + BandSelection(1) - 1)
                        CurByteVal3 = ImgBytes((col * SamplesPerPixel) + BandSelection(2) - 1)

                        OutputBuffer(BufferPos) = CurByteVal3
                        OutputBuffer(BufferPos + 1) = CurByteVal2
                        OutputBuffer(BufferPos + 2) = CurByteVal1

                    Next
                    RowCnt = RowCnt + 1
                    If RowCnt Mod 10 = 0 Then
                        PCnt = CInt((RowCnt / ImgHeight) * 100)
                        UpdateProgress(PCnt)
                        Windows.Forms.Application.DoEvents()
                    End If
                Next
            Next

            ' After the loop, Strip is the index of the last strip, or 0 when the image has one
            ' strip.
            TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(Strip)), IO.SeekOrigin.Begin)

            OverageRows = ImgHeight - RowCnt
            Pixelcnt = Ras.XResolution * Ras.YResolution

            ' Both branches copy the leftover rows the same way.
            If SamplesPerPixel = 4 Then
                For Strip = 0 To OverageRows - 1
                    ImgBytes = TIFR.ReadBytes(ImgWidth * SamplesPerPixel)

                    For col = 0 To ImgWidth - 1

                        BufferPos = (RowCnt * CurBMD.Stride) + (col * 3)

                        CurByteVal1 = ImgBytes((col * SamplesPerPixel) + BandSelection(0) - 1)
                        CurByteVal2 = ImgBytes((col * SamplesPerPixel) + BandSelection(1) - 1)
                        CurByteVal3 = ImgBytes((col * SamplesPerPixel) + BandSelection(2) - 1)

                        OutputBuffer(BufferPos) = CurByteVal3
                        OutputBuffer(BufferPos + 1) = CurByteVal2
                        OutputBuffer(BufferPos + 2) = CurByteVal1
                    Next
                    RowCnt = RowCnt + 1
                    If RowCnt Mod 10 = 0 Then
                        PCnt = CInt((RowCnt / ImgHeight) * 100)
                        UpdateProgress(PCnt)
                        Windows.Forms.Application.DoEvents()
                    End If
                Next
            Else
                For Strip = 0 To OverageRows - 1
                    ImgBytes = TIFR.ReadBytes(ImgWidth * SamplesPerPixel)

                    For col = 0 To ImgWidth - 1

                        BufferPos = (RowCnt * CurBMD.Stride) + (col * 3)
                        CurByteVal1 = ImgBytes((col * SamplesPerPixel) + BandSelection(0) - 1)
                        CurByteVal2 = ImgBytes((col * SamplesPerPixel) + BandSelection(1) - 1)
                        CurByteVal3 = ImgBytes((col * SamplesPerPixel) + BandSelection(2) - 1)

                        OutputBuffer(BufferPos) = CurByteVal3
                        OutputBuffer(BufferPos + 1) = CurByteVal2
                        OutputBuffer(BufferPos + 2) = CurByteVal1
                    Next
                    RowCnt = RowCnt + 1
                    If RowCnt Mod 10 = 0 Then
                        PCnt = CInt((RowCnt / ImgHeight) * 100)
                        UpdateProgress(PCnt)
                        Windows.Forms.Application.DoEvents()
                    End If

                Next

            End If

            ' Statistics cache: the file beside LayerName with the extension .IMG_STA. ReadTif
            ' sets LayerName to the TIFF path, so scene.tif pairs with scene.IMG_STA.
            If Not New IO.FileInfo(IO.Path.ChangeExtension(Ras.LayerName, ".IMG_STA")).Exists Then
                prgFrm.Label1.Text = "Calculating Image Statistics"
                ' Every fifth row and every fifth column is sampled, one pixel in 25: 40,000
                ' samples for a 1000 × 1000 image.
                For J As Integer = 0 To ImgHeight - 1 Step 5
                    For I As Integer = 0 To ImgWidth - 1 Step 5
                        BufferPos = (J * CurBMD.Stride) + (I * 3)

                        ' Byte 0 of a pixel is blue, so CurByteVal3 at offset 2 feeds the red
                        ' statistics.
                        CurByteVal1 = OutputBuffer(BufferPos)
                        CurByteVal2 = OutputBuffer(BufferPos + 1)
                        CurByteVal3 = OutputBuffer(BufferPos + 2)

                        RedStats.AddValue(CurByteVal3, Pixelcnt)
                        GreenStats.AddValue(CurByteVal2, Pixelcnt)
                        BlueStats.AddValue(CurByteVal1, Pixelcnt)
                    Next
                    If J Mod 10 = 0 Then
                        PCnt = CInt((J / ImgHeight) * 100)
                        UpdateProgress(PCnt)
                        Windows.Forms.Application.DoEvents()
                    End If
                Next
                ' Any failure while filling or writing the statistics is swallowed, so the bitmap
                ' is still returned.
                Try
                    With Ras.MBStats
                        .RedMin = Convert.ToByte(RedStats.MinimumValue)
                        .RedMax = Convert.ToByte(RedStats.MaximumValue)
                        .RedMean = RedStats.Mean
                        .RedStdDev = RedStats.StdDev

                        .GreenMin = Convert.ToByte(GreenStats.MinimumValue)
                        .GreenMax = Convert.ToByte(GreenStats.MaximumValue)
                        .GreenMean = GreenStats.Mean
                        .GreenStdDev = GreenStats.StdDev

                        .BlueMin = Convert.ToByte(BlueStats.MinimumValue)
                        .BlueMax = Convert.ToByte(BlueStats.MaximumValue)
                        .BlueMean = BlueStats.Mean
                        .BlueStdDev = BlueStats.StdDev

                    End With
                    ' Each line holds band name, minimum, mean, maximum and standard deviation,
                    ' joined by commas. The reader branch below depends on that field order.
                    Dim SW As New IO.StreamWriter(IO.Path.ChangeExtension(Ras.LayerName, ".IMG_STA"))
                    SW.WriteLine("RED," & RedStats.MinimumValue & "," & RedStats.Mean & "," & RedStats.MaximumValue & "," & RedStats.StdDev)
                    SW.WriteLine("GREEN," & GreenStats.MinimumValue & "," & GreenStats.Mean & "," & GreenStats.MaximumValue & "," & GreenStats.StdDev)
                    SW.WriteLine("BLUE," & BlueStats.MinimumValue & "," & BlueStats.Mean & "," & BlueStats.MaximumValue & "," & BlueStats.StdDev)
                    SW.Close()

                Catch ex As Exception

                End Try
            Else
                Dim SR As New IO.StreamReader(IO.Path.ChangeExtension(Ras.LayerName, ".IMG_STA"))

                ' Exactly three lines are read. Each is matched on its first field, so their order
                ' in the file does not matter.
                For Band As Integer = 1 To 3
                    Dim CurLine As String = SR.ReadLine
                    Dim LineEls() As String = CurLine.Split(","c)
                    Select Case LineEls(0)
                        Case Is = "RED"
                            ' CType from a string parses the text as a number and rounds it to a
                            ' whole Int64.
                            Ras.MBStats.RedMin = CType(LineEls(1), Int64)
                            Ras.MBStats.RedMean = CType(LineEls(2), Double)
                            Ras.MBStats.RedMax = CType(LineEls(3), Int64)
                            Ras.MBStats.RedStdDev = CType(LineEls(4), Double)
                        Case Is = "GREEN"
                            Ras.MBStats.GreenMin = CType(LineEls(1), Int64)
                            Ras.MBStats.GreenMean = CType(LineEls(2), Double)
                            Ras.MBStats.GreenMax = CType(LineEls(3), Int64)
                            Ras.MBStats.GreenStdDev = CType(LineEls(4), Double)
                        Case Is = "BLUE"
                            Ras.MBStats.BlueMin = CType(LineEls(1), Int64)
                            Ras.MBStats.BlueMean = CType(LineEls(2), Double)
                            Ras.MBStats.BlueMax = CType(LineEls(3), Int64)
                            Ras.MBStats.BlueStdDev = CType(LineEls(4), Double)
                    End Select
                Next
                SR.Close()

            End If
            ' The edited pixels go back into the locked bitmap before it is unlocked and handed to
            ' the layer.
            Runtime.InteropServices.Marshal.Copy(OutputBuffer, 0, CurBitmapAddress, BuffLen)
            CurBitMap.UnlockBits(CurBMD)
            Ras.emBitMap = CurBitMap
            HideProgress()

            Return 0


        ElseIf TifTags.ContainsKey(324) Then 'Tiled Image

            ' Tiled branch: each tile is seeked and read whole, then its pixels are placed by tile
            ' row and column.
            ImgBytes = New Byte(ImgWidth * SamplesPerPixel) {}
            Dim BuffLen As Integer
            Try
                CurBitMap = New Bitmap(ImgWidth, ImgHeight, Imaging.PixelFormat.Format24bppRgb)
                CurBMD = CurBitMap.LockBits(New System.Drawing.Rectangle(0, 0, ImgWidth, ImgHeight), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
                CurBitmapAddress = CurBMD.Scan0
                BuffLen = (CurBMD.Stride * CurBMD.Height)
                ReDim OutputBuffer(BuffLen - 1)
                Runtime.InteropServices.Marshal.Copy(CurBitmapAddress, OutputBuffer, 0, BuffLen)
            Catch MemEx As Exception
                MessageBox.Show(MemEx.Message)
                MessageBox.Show("Bitmap Create Failed, Image Possibly too large for a GDI+ Bitmap.")
                Return -1
            End Try


            ShowProgress("Rendering TIF Image")

            Pixelcnt = Ras.XResolution * Ras.YResolution

            Dim CurByteVal1, CurByteVal2, CurByteVal3 As Byte

            TileWidth = CInt(TifTags(322).Values(0))
            TileHeight = CInt(TifTags(323).Values(0))

            ' Tile counts round up, as in the single-band readers: 1000 pixels with 256-pixel
            ' tiles give 4 tile columns.
            ColumnTiles = CInt(Math.Floor((ImgWidth + TileWidth - 1) / TileWidth))
            Dim RowTiles As Integer = CInt(Math.Floor((ImgHeight + TileHeight - 1) / TileHeight))

            Dim OffsetValues() As Object = TifTags(324).Values
            Dim ByteValues() As Object = TifTags(325).Values

            Dim TileIndex As Integer
            Dim OffsetVal As Integer
            Dim ByteVal As Integer

            For RowTile = 0 To RowTiles - 1
                For ColumnTile = 0 To ColumnTiles - 1
                    ' Row-major tile index: with 4 tile columns, row 1, column 2 is tile 6.
                    TileIndex = ((RowTile * ColumnTiles) + ColumnTile)

                    OffsetVal = CInt(OffsetValues(TileIndex))
                    ByteVal = CInt(ByteValues(TileIndex))

                    TIFR.BaseStream.Seek(OffsetVal, IO.SeekOrigin.Begin)

                    Dim LocalRowCnt As Integer
                    Dim LocalColCnt As Integer
                    Dim TileBuffer(ByteVal - 1) As Byte
                    TileBuffer = TIFR.ReadBytes(ByteVal)

                    Dim TileBufferPos As Integer
                    Dim CurByteVal_1, CurByteVal_2, CurByteVal_3 As Byte
                    For J = 0 To TileWidth - 1 'Rows in the Tile
                        'Exctract individual Tile Rows
                        LocalRowCnt = (RowTile * TileHeight) + J

                        If LocalRowCnt >= ImgHeight Then
                            GoTo NextRow
                        End If
                        For K = 0 To TileWidth - 1 'Columns in Tile
                            LocalColCnt = (ColumnTile * TileWidth) + K
                            If LocalColCnt >= ImgWidth Then
                                GoTo NextColumn
                            End If
                            'Calculate the Position in the Bitmap Scan0 Array
                            BufferPos = (LocalRowCnt * CurBMD.Stride) + (LocalColCnt * 3)
                            'If the Tile is within the clip region
                            TileBufferPos = (J * SamplesPerPixel * TileWidth) + (K * SamplesPerPixel)

                            ' The selected bands are picked from the tile's pixel bytes by their
                            ' 1-based band numbers.
                            CurByteVal_1 = TileBuffer(TileBufferPos + BandSelection(0) - 1)
                            CurByteVal_2 = TileBuffer(TileBufferPos + BandSelection(1) - 1)
                            CurByteVal_3 = TileBuffer(TileBufferPos + BandSelection(2) - 1)

                            OutputBuffer(BufferPos) = CurByteVal_3
                            OutputBuffer(BufferPos + 1) = CurByteVal_2
                            OutputBuffer(BufferPos + 2) = CurByteVal_1
NextColumn:
                        Next
NextRow:
                    Next
                Next
                UpdateProgress(CInt(RowTile / RowTiles) * 100)
            Next

            ' The same .IMG_STA cache as the striped branch: sampled, written when absent, and
            ' read back when present.
            If Not New IO.FileInfo(IO.Path.ChangeExtension(Ras.LayerName, ".IMG_STA")).Exists Then
                prgFrm.Label1.Text = "Calculating Image Statistics"
                For J As Integer = 0 To ImgHeight - 1 Step 5
                    For I As Integer = 0 To ImgWidth - 1 Step 5
                        BufferPos = (J * CurBMD.Stride) + (I * 3)

                        CurByteVal1 = OutputBuffer(BufferPos)
                        CurByteVal2 = OutputBuffer(BufferPos + 1)
                        CurByteVal3 = OutputBuffer(BufferPos + 2)

                        RedStats.AddValue(CurByteVal3, Pixelcnt)
                        GreenStats.AddValue(CurByteVal2, Pixelcnt)
                        BlueStats.AddValue(CurByteVal1, Pixelcnt)
                    Next
                    If J Mod 10 = 0 Then
                        Dim PCnt As Integer
                        PCnt = CInt((J / ImgHeight) * 100)
                        UpdateProgress(PCnt)
                        Windows.Forms.Application.DoEvents()
                    End If
                Next

                Dim SW As New IO.StreamWriter(IO.Path.ChangeExtension(Ras.LayerName, ".IMG_STA"))
                SW.WriteLine("RED," & RedStats.MinimumValue & "," & RedStats.Mean & "," & RedStats.MaximumValue & "," & RedStats.StdDev)
                SW.WriteLine("GREEN," & GreenStats.MinimumValue & "," & GreenStats.Mean & "," & GreenStats.MaximumValue & "," & GreenStats.StdDev)
                SW.WriteLine("BLUE," & BlueStats.MinimumValue & "," & BlueStats.Mean & "," & BlueStats.MaximumValue & "," & BlueStats.StdDev)
                SW.Close()
            Else
                Dim SR As New IO.StreamReader(IO.Path.ChangeExtension(Ras.LayerName, ".IMG_STA"))

                For Band As Integer = 1 To 3
                    Dim CurLine As String = SR.ReadLine
                    Dim LineEls() As String = CurLine.Split(","c)
                    Select Case LineEls(0)
                        Case Is = "RED"
                            Ras.MBStats.RedMin = CType(LineEls(1), Int64)
                            Ras.MBStats.RedMean = CType(LineEls(2), Double)
                            Ras.MBStats.RedMax = CType(LineEls(3), Int64)
                            Ras.MBStats.RedStdDev = CType(LineEls(4), Double)
                        Case Is = "GREEN"
                            Ras.MBStats.GreenMin = CType(LineEls(1), Int64)
                            Ras.MBStats.GreenMean = CType(LineEls(2), Double)
                            Ras.MBStats.GreenMax = CType(LineEls(3), Int64)
                            Ras.MBStats.GreenStdDev = CType(LineEls(4), Double)
                        Case Is = "BLUE"
                            Ras.MBStats.BlueMin = CType(LineEls(1), Int64)
                            Ras.MBStats.BlueMean = CType(LineEls(2), Double)
                            Ras.MBStats.BlueMax = CType(LineEls(3), Int64)
                            Ras.MBStats.BlueStdDev = CType(LineEls(4), Double)
                    End Select
                Next
                SR.Close()
            End If
            Runtime.InteropServices.Marshal.Copy(OutputBuffer, 0, CurBitmapAddress, BuffLen)
            CurBitMap.UnlockBits(CurBMD)
            Ras.emBitMap = CurBitMap
            HideProgress()
            Return 0
        Else
            Return -1
        End If

    End Function
    ''' <summary>
    ''' Reads a 16-bit file whose bands lie in separate planes into a 48-bit RGB bitmap, one band's
    ''' strips after another. RasLen maps each band to a channel of the blue, green, red pixel, or
    ''' marks it to be skipped. Statistics go through the same .IMG_STA cache as the 24-bit
    ''' renderers. The method returns 1.
    ''' </summary>
    Private Function RenderPlanarConfig2_48Bit(ByVal Ras As GK_RasterLayer, ByVal TIFR As IO.BinaryReader, _
                                               ByVal BitsPerSample As Integer, ByVal SamplesPerPixel As Integer, _
                                               ByVal BandSelection() As Integer) As Integer
        'Image has Bands Stored Separately
        Dim StripCount As Integer
        Dim StripSize As Integer
        Dim ImgFileDirTag As ImgFileDirectory.TifTag = TifTags("273")
        Dim k As Integer
        Dim ImgWidth As Integer
        Dim ImgHeight As Integer
        'Added to try and speed up
        Dim LineLen As Integer
        Dim StripsPerBand As Integer
        Dim Band As Integer
        Dim Strip As Integer
        Dim LineCnt As Integer
        Dim col As Integer
        Dim BufferPos As Integer
        Dim RowsRead As Integer
        Dim Redstats As New Stats
        Dim GreenStats As New Stats
        Dim BlueStats As New Stats

        Dim CurByte As Double
        Dim RasLen As Integer
        Dim TempVal As Short
        Dim TilePixCnt As Double

        ImgWidth = Ras.RasterWidth
        ImgHeight = Ras.RasterHeight
        Dim RowsPerStrip As TiffFunctions.ImgFileDirectory.TifTag = TifTags("278")
        Dim StripBTag As TiffFunctions.ImgFileDirectory.TifTag = TifTags("279")

        ' StripCount holds the rows per strip from tag 278.
        StripCount = Convert.ToInt32(RowsPerStrip.Values(0))
        ' StripSize is the number of strips in one band, rounded up: 1000 rows at 64 rows per
        ' strip give 16. Dividing the offset count of tag 273 by it gives the number of bands, 48
        ' / 16 = 3, which StripsPerBand then holds.
        StripSize = Convert.ToInt32(Math.Floor((ImgHeight + StripCount - 1) / (StripCount)))

        'Figure the number of strips stored for each Color Band in the image
        'In Planar TIF formats each band is stored in it's onw set of strips following the same order as in a band interleaved Image
        StripsPerBand = Convert.ToInt32(ImgFileDirTag.ValCount / StripSize)

        ' ValCount is the total number of rows across all bands and serves as the progress
        ' denominator: 3 × 1000 = 3000.
        Dim ValCount As Integer
        'Figure the total number of ImgBytes to place into the ImgBytes Array
        'The Number of Arrays, Size of each Array
        ValCount = StripsPerBand * Ras.RasterHeight

        Dim CurBitmapAddress As IntPtr

        Dim CurBMD As Imaging.BitmapData

        ' Format48bppRgb stores 16 bits per channel, so OutBuffer is a Short array half as long as
        ' stride × height in bytes.
        Dim CurBitMap As New Bitmap(ImgWidth, ImgHeight, System.Drawing.Imaging.PixelFormat.Format48bppRgb)
        CurBMD = CurBitMap.LockBits(New System.Drawing.Rectangle(0, 0, ImgWidth, ImgHeight), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format48bppRgb)
        CurBitmapAddress = CurBMD.Scan0
        Dim BuffLen As Integer
        BuffLen = CInt((CurBMD.Stride * CurBMD.Height) / 2)
        Dim OutBuffer(BuffLen - 1) As Short
        Runtime.InteropServices.Marshal.Copy(CurBitmapAddress, OutBuffer, 0, BuffLen)

        ShowProgress("Rendering TIF Image")

        Dim Len As Int64
        Dim CurVal As Short

        TilePixCnt = Ras.XResolution * Ras.YResolution

        ' Band is the plane number. Select Case takes the first entry of BandSelection that
        ' matches, so with duplicate entries only the first is used.
        For Band = 0 To StripsPerBand - 1
            LineCnt = 0
            ' RasLen is the channel offset inside the blue, green, red pixel: the red choice goes
            ' to 2, green to 1, blue to 0. A value of -1 means the plane is read but not stored.
            Select Case Band + 1
                Case Is = BandSelection(0)
                    RasLen = 2
                Case Is = BandSelection(1)
                    RasLen = 1
                Case Is = BandSelection(2)
                    RasLen = 0
                Case Else
                    RasLen = -1
            End Select
            'Total number of strips for sampling (Strips per Band * band Number = Strips Processed before the start of this band
            'The next band starts with the first strip for that band
            For Strip = Band * StripSize To (Band * StripSize) + StripSize - 2
                ' The strips of plane Band start at Band × StripSize in the offset list, and all
                ' but the last are full. For the second of three planes with 16 strips each, that
                ' is offsets 16 to 30.
                TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(Strip)), IO.SeekOrigin.Begin)
                ' k runs over the rows of one strip. Every sample is consumed even when RasLen is
                ' -1, so the stream stays aligned with the rows.
                For k = 0 To StripCount - 1
                    For col = 0 To ImgWidth - 1
                        ' ReadInt16 takes two bytes in little-endian order.
                        TempVal = TIFR.ReadInt16
                        If Not RasLen = -1 Then
                            ' Stride is in bytes, so halving it gives the row length in Shorts.
                            BufferPos = (LineCnt * CInt(CurBMD.Stride / 2)) + (col * 3) + RasLen
                            OutBuffer(BufferPos) = TempVal
                        End If
                    Next
                    LineCnt = LineCnt + 1
                    RowsRead = RowsRead + 1
                    If RowsRead Mod 10 = 0 Then
                        UpdateProgress(Convert.ToInt32((RowsRead / ValCount) * 100))
                        Windows.Forms.Application.DoEvents()
                    End If
                Next
            Next

            'Read the last Strip into the array
            TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(Strip)), IO.SeekOrigin.Begin)
            ' After the strip loop, Strip indexes the plane's last strip, and ImgHeight − LineCnt
            ' gives its leftover rows: 40 in the running example.
            For k = 0 To ImgHeight - LineCnt - 1 'The Number of lines on the last strip that are out of 
                'the range of LineCount(This is the last line of the Image for the current Band
                For col = 0 To ImgWidth - 1
                    CurVal = TIFR.ReadInt16
                    If Not RasLen = -1 Then
                        BufferPos = (LineCnt * CInt(CurBMD.Stride / 2)) + (col * 3) + RasLen
                        OutBuffer(BufferPos) = CurVal

                    End If
                Next col
                LineCnt = LineCnt + 1
                RowsRead = RowsRead + 1
                If RowsRead Mod 10 = 0 Then
                    UpdateProgress(Convert.ToInt32((RowsRead / ValCount) * 100))
                    Windows.Forms.Application.DoEvents()
                End If
            Next k

        Next
        ' Cache of sampled band statistics beside LayerName, written when absent and read back
        ' when present.
        If Not New IO.FileInfo(IO.Path.ChangeExtension(Ras.LayerName, ".IMG_STA")).Exists Then
            prgFrm.Label1.Text = "Calculating Image Statistics"
            For J As Integer = 0 To ImgHeight - 1 Step 5
                For I As Integer = 0 To ImgWidth - 1 Step 5
                    BufferPos = (J * CurBMD.Stride) + (I * 3)

                    BlueStats.AddValue(OutBuffer(BufferPos), TilePixCnt)
                    GreenStats.AddValue(OutBuffer(BufferPos + 1), TilePixCnt)
                    Redstats.AddValue(OutBuffer(BufferPos + 2), TilePixCnt)
                Next
                If J Mod 10 = 0 Then
                    UpdateProgress(CInt((J / ImgHeight) * 100))
                    Windows.Forms.Application.DoEvents()
                End If
            Next
            Dim SW As New IO.StreamWriter(IO.Path.ChangeExtension(Ras.LayerName, ".IMG_STA"))
            SW.WriteLine("RED," & Redstats.MinimumValue & "," & Redstats.Mean & "," & Redstats.MaximumValue & "," & Redstats.StdDev)
            SW.WriteLine("GREEN," & GreenStats.MinimumValue & "," & GreenStats.Mean & "," & GreenStats.MaximumValue & "," & GreenStats.StdDev)
            SW.WriteLine("BLUE," & BlueStats.MinimumValue & "," & BlueStats.Mean & "," & BlueStats.MaximumValue & "," & BlueStats.StdDev)
            SW.Close()
        Else
            Dim SR As New IO.StreamReader(IO.Path.ChangeExtension(Ras.LayerName, ".IMG_STA"))

            For Band = 1 To 3
                Dim CurLine As String = SR.ReadLine
                Dim LineEls() As String = CurLine.Split(","c)
                Select Case LineEls(0)
                    Case Is = "RED"
                        Ras.MBStats.RedMin = CType(LineEls(1), Int64)
                        Ras.MBStats.RedMean = CType(LineEls(2), Double)
                        Ras.MBStats.RedMax = CType(LineEls(3), Int64)
                        Ras.MBStats.RedStdDev = CType(LineEls(4), Double)
                    Case Is = "GREEN"
                        Ras.MBStats.GreenMin = CType(LineEls(1), Int64)
                        Ras.MBStats.GreenMean = CType(LineEls(2), Double)
                        Ras.MBStats.GreenMax = CType(LineEls(3), Int64)
                        Ras.MBStats.GreenStdDev = CType(LineEls(4), Double)
                    Case Is = "BLUE"
                        Ras.MBStats.BlueMin = CType(LineEls(1), Int64)
                        Ras.MBStats.BlueMean = CType(LineEls(2), Double)
                        Ras.MBStats.BlueMax = CType(LineEls(3), Int64)
                        Ras.MBStats.BlueStdDev = CType(LineEls(4), Double)
                End Select
            Next
            SR.Close()
        End If

        Runtime.InteropServices.Marshal.Copy(OutBuffer, 0, CurBitmapAddress, BuffLen)
        CurBitMap.UnlockBits(CurBMD)

        With Ras.MBStats
            .RedMin = Convert.ToInt16(Redstats.MinimumValue)
            .RedMax = Convert.ToInt16(Redstats.MaximumValue)
            .RedMean = Redstats.Mean
            .RedStdDev = Redstats.StdDev

            .GreenMin = Convert.ToInt16(GreenStats.MinimumValue)
            .GreenMax = Convert.ToInt16(GreenStats.MaximumValue)
            .GreenMean = GreenStats.Mean
            .GreenStdDev = GreenStats.StdDev

            .BlueMin = Convert.ToInt16(BlueStats.MinimumValue)
            .BlueMax = Convert.ToInt16(BlueStats.MaximumValue)
            .BlueMean = BlueStats.Mean
            .BlueStdDev = BlueStats.StdDev

        End With
        Ras.emBitMap = CurBitMap
        HideProgress()
        Return 1
    End Function
    Private Function RenderPlanarConfig1_48Bit(ByVal Ras As GK_RasterLayer, ByVal TIFR As IO.BinaryReader, _
                                          ByVal BitsPerSample As Integer, ByVal SamplesPerPixel As Integer, _
                                          ByVal BandSelection() As Integer) As Integer

        Dim ImgFileDirTag As ImgFileDirectory.TifTag
        Dim RowCnt As Integer
        Dim StripsPerImage As Integer
        Dim ColCnt As Integer
        Dim BandCnt As Integer
        Dim StripCntr As Integer
        Dim OffsetCntr As Integer
        Dim ImgBytes() As Byte
        Dim CurBitmapAddress As IntPtr
        Dim Pixelcnt As Double
        Dim CurrentPixelArrPos As Integer
        Dim RedStats As New Stats
        Dim GreenStats As New Stats
        Dim BlueStats As New Stats

        Dim RedVal As Short
        Dim GreenVal As Short
        Dim BlueVal As Short

        Dim Len As Int64
        Dim CurBMD As System.Drawing.Imaging.BitmapData

        Dim ImgWidth As Integer = Ras.RasterWidth
        Dim ImgHeight As Integer = Ras.RasterHeight
        Dim CurBitMap As Bitmap
        Dim J As Integer
        Dim K As Integer
        Dim BufferPos As Integer
        Dim BuffLen As Integer
        Dim OutBuffer() As Short = Nothing

        If TifTags.ContainsKey(273) Then 'Striped Image
            ImgFileDirTag = TifTags("273")
            Dim RowsPerStrip As TiffFunctions.ImgFileDirectory.TifTag = TifTags("278")
            Dim StripBTag As TiffFunctions.ImgFileDirectory.TifTag = TifTags("279")

            RowCnt = Convert.ToInt32(RowsPerStrip.Values(0))
            ' Strips in the image, rounded up from height over rows per strip.
            StripsPerImage = Convert.ToInt32(Math.Floor((ImgHeight + RowCnt - 1) / RowCnt))
            Dim ValCount As Integer = Convert.ToInt32(ImgFileDirTag.ValCount / StripsPerImage)
            Dim ByteCntr As Integer

            Dim CurByteVal1 As Short
            Dim CurByteVal2 As Short
            Dim CurByteVal3 As Short

            Dim RasHeight As Integer = Ras.RasterHeight
            Dim TempBuffer As Int64
            Dim BytesPerSample As Integer

            Dim TmpVal As Int16
            Dim TmpBuff() As Short

            CurBitMap = New Bitmap(ImgWidth, ImgHeight, Imaging.PixelFormat.Format48bppRgb)
            CurBMD = CurBitMap.LockBits(New System.Drawing.Rectangle(0, 0, ImgWidth, ImgHeight), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format48bppRgb)
            CurBitmapAddress = CurBMD.Scan0

            BuffLen = CInt((CurBMD.Stride * CurBMD.Height) / 2)
            ReDim OutBuffer(BuffLen - 1)
            Runtime.InteropServices.Marshal.Copy(CurBitmapAddress, OutBuffer, 0, BuffLen)


            ShowProgress("Rendering TIF Image")

            Pixelcnt = Ras.XResolution * Ras.YResolution

            ' 2 for 16-bit samples.
            BytesPerSample = CInt(BitsPerSample / 8)

            For StripCntr = 0 To StripsPerImage - 2
                TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(StripCntr)), IO.SeekOrigin.Begin)
                ' The bound is taken once from RowCnt, and the counter ends back at rows per strip
                ' after each strip. CurrentPixelArrPos is the image row.
                For RowCnt = 0 To RowCnt - 1

                    ' One interleaved row is width × bands × 2 bytes, for example 2400 bytes for
                    ' 400 pixels of three bands.
                    ImgBytes = TIFR.ReadBytes(ImgWidth * SamplesPerPixel * BytesPerSample)
                    ReDim TmpBuff(ImgWidth * SamplesPerPixel)
                    For J = 0 To (ImgWidth * SamplesPerPixel) - 1
                        TmpBuff(J) = BitConverter.ToInt16(ImgBytes, J * 2)
                    Next

                    For ColCnt = 0 To ImgWidth - 1
                        ' CurrentPixelArrPos is the output row, and the stride is halved to index
                        ' Shorts.
                        BufferPos = (CurrentPixelArrPos * (CInt(CurBMD.Stride / 2))) + (ColCnt * 3)

                        ' Byte offset of pixel ColCnt, then of each selected band: with 3 bands,
                        ' pixel 10 starts at byte 60, and band 2 sits at byte 62.
                        TempBuffer = (ColCnt * SamplesPerPixel * BytesPerSample)
                        Dim RBytes As Int64 = TempBuffer + ((BandSelection(0) - 1) * BytesPerSample)
                        Dim GBytes As Int64 = TempBuffer + ((BandSelection(1) - 1) * BytesPerSample)
                        Dim BBytes As Int64 = TempBuffer + ((BandSelection(2) - 1) * BytesPerSample)

                        CurByteVal1 = BitConverter.ToInt16(ImgBytes, CInt(RBytes))
                        CurByteVal2 = BitConverter.ToInt16(ImgBytes, CInt(GBytes))
                        CurByteVal3 = BitConverter.ToInt16(ImgBytes, CInt(BBytes))

                        ' The order is blue, green, red, so the red choice lands at offset 2.
                        OutBuffer(BufferPos) = CurByteVal3
                        OutBuffer(BufferPos + 1) = CurByteVal2
                        OutBuffer(BufferPos + 2) = CurByteVal1

                    Next

                    CurrentPixelArrPos = CurrentPixelArrPos + 1

                    If CurrentPixelArrPos Mod 10 = 0 Then
                        Dim PCnt As Integer = CInt((CurrentPixelArrPos / ImgHeight) * 100)
                        UpdateProgress(PCnt)
                        Windows.Forms.Application.DoEvents()
                    End If

                Next RowCnt
            Next StripCntr

            ' StripCntr now indexes the last strip.
            TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(StripCntr)), IO.SeekOrigin.Begin)

            Pixelcnt = Ras.XResolution * Ras.YResolution

            ' The leftover rows of the last strip: image height minus the rows already written.
            For RowCnt = 0 To RasHeight - CurrentPixelArrPos - 1

                ImgBytes = TIFR.ReadBytes(ImgWidth * SamplesPerPixel * BytesPerSample)
                ReDim TmpBuff(ImgWidth * SamplesPerPixel)
                For J = 0 To (ImgWidth * SamplesPerPixel) - 1
                    TmpBuff(J) = BitConverter.ToInt16(ImgBytes, J * 2)
                Next

                For ColCnt = 0 To ImgWidth - 1

                    BufferPos = (CurrentPixelArrPos * (CInt(CurBMD.Stride / 2))) + (ColCnt * 3)

                    TempBuffer = (ColCnt * SamplesPerPixel * BytesPerSample)
                    Dim RBytes As Int64 = TempBuffer + ((BandSelection(0) - 1) * BytesPerSample)
                    Dim GBytes As Int64 = TempBuffer + ((BandSelection(1) - 1) * BytesPerSample)
                    Dim BBytes As Int64 = TempBuffer + ((BandSelection(2) - 1) * BytesPerSample)

                    CurByteVal1 = BitConverter.ToInt16(ImgBytes, CInt(RBytes))
                    CurByteVal2 = BitConverter.ToInt16(ImgBytes, CInt(GBytes))
                    CurByteVal3 = BitConverter.ToInt16(ImgBytes, CInt(BBytes))

                    OutBuffer(BufferPos) = CurByteVal3
                    OutBuffer(BufferPos + 1) = CurByteVal2
                    OutBuffer(BufferPos + 2) = CurByteVal1

                Next

                CurrentPixelArrPos = CurrentPixelArrPos + 1

                If CurrentPixelArrPos Mod 10 = 0 Then
                    Dim PCnt As Integer = CInt((CurrentPixelArrPos / ImgHeight) * 100)
                    UpdateProgress(PCnt)
                    Windows.Forms.Application.DoEvents()
                End If
            Next RowCnt

            ' The same sampled .IMG_STA statistics cache as the other multi-band renderers.
            If Not New IO.FileInfo(IO.Path.ChangeExtension(Ras.LayerName, ".IMG_STA")).Exists Then
                prgFrm.Label1.Text = "Calculating Image Statistics"
                Dim RedTemp As Int16
                Dim BlueTemp As Int16
                Dim GreenTemp As Int16

                For J = 0 To ImgHeight - 1 Step 5
                    For I As Integer = 0 To ImgWidth - 1 Step 5
                        BufferPos = (J * (CInt(CurBMD.Stride / 2))) + (I * 3)

                        'Color Order is RGB, BGR in The System.Bitmap
                        RedTemp = OutBuffer(BufferPos)
                        BlueStats.AddValue(RedTemp, Pixelcnt)
                        GreenTemp = OutBuffer(BufferPos + 1)
                        GreenStats.AddValue(GreenTemp, Pixelcnt)
                        BlueTemp = OutBuffer(BufferPos + 2)
                        RedStats.AddValue(BlueTemp, Pixelcnt)
                    Next
                    If J Mod 10 = 0 Then
                        UpdateProgress(CInt((J / ImgHeight) * 100))
                        Windows.Forms.Application.DoEvents()
                    End If
                Next
                Dim SW As New IO.StreamWriter(IO.Path.ChangeExtension(Ras.LayerName, ".IMG_STA"))
                SW.WriteLine("RED," & RedStats.MinimumValue & "," & RedStats.Mean & "," & RedStats.MaximumValue & "," & RedStats.StdDev)
                SW.WriteLine("GREEN," & GreenStats.MinimumValue & "," & GreenStats.Mean & "," & GreenStats.MaximumValue & "," & GreenStats.StdDev)
                SW.WriteLine("BLUE," & BlueStats.MinimumValue & "," & BlueStats.Mean & "," & BlueStats.MaximumValue & "," & BlueStats.StdDev)
                SW.Close()
            Else
                Dim SR As New IO.StreamReader(IO.Path.ChangeExtension(Ras.LayerName, ".IMG_STA"))

                For Band As Integer = 1 To 3
                    Dim CurLine As String = SR.ReadLine
                    Dim LineEls() As String = CurLine.Split(","c)
                    Select Case LineEls(0)
                        Case Is = "RED"
                            Ras.MBStats.RedMin = CType(LineEls(1), Int64)
                            Ras.MBStats.RedMean = CType(LineEls(2), Double)
                            Ras.MBStats.RedMax = CType(LineEls(3), Int64)
                            Ras.MBStats.RedStdDev = CType(LineEls(4), Double)
                        Case Is = "GREEN"
                            Ras.MBStats.GreenMin = CType(LineEls(1), Int64)
                            Ras.MBStats.GreenMean = CType(LineEls(2), Double)
                            Ras.MBStats.GreenMax = CType(LineEls(3), Int64)
                            Ras.MBStats.GreenStdDev = CType(LineEls(4), Double)
                        Case Is = "BLUE"
                            Ras.MBStats.BlueMin = CType(LineEls(1), Int64)
                            Ras.MBStats.BlueMean = CType(LineEls(2), Double)
                            Ras.MBStats.BlueMax = CType(LineEls(3), Int64)
                            Ras.MBStats.BlueStdDev = CType(LineEls(4), Double)
                    End Select

                Next
                SR.Close()

            End If
            Runtime.InteropServices.Marshal.Copy(OutBuffer, 0, CurBitmapAddress, BuffLen)
            CurBitMap.UnlockBits(CurBMD)

            Ras.emBitMap = CurBitMap

        End If

        HideProgress()
        Return 1

    End Function
    ''' <summary>
    ''' Reads a 16-bit file with four or more interleaved bands the same way as
    ''' RenderPlanarConfig1_48Bit. Each row is ImgWidth × SamplesPerPixel × 2 bytes, and only the
    ''' three bands in BandSelection reach the 48-bit bitmap, so any other band is read and dropped.
    ''' Without strip offsets it returns 1 and leaves the layer's bitmap unset, which ReadTif
    ''' reports as Nothing.
    ''' </summary>
    Private Function RenderPlanarConfig1_64Bit(ByVal Ras As GK_RasterLayer, ByVal TIFR As IO.BinaryReader, _
                                               ByVal BitsPerSample As Integer, ByVal SamplesPerPixel As Integer, _
                                               ByVal BandSelection() As Integer) As Integer

        Dim ImgFileDirTag As ImgFileDirectory.TifTag
        Dim RowCnt As Integer
        Dim StripsPerImage As Integer
        Dim ColCnt As Integer
        Dim BandCnt As Integer
        Dim StripCntr As Integer
        Dim OffsetCntr As Integer
        Dim ImgBytes() As Byte
        Dim CurBitmapAddress As IntPtr
        Dim Pixelcnt As Double
        Dim CurrentPixelArrPos As Integer
        Dim RedStats As New Stats
        Dim GreenStats As New Stats
        Dim BlueStats As New Stats

        Dim RedVal As Short
        Dim GreenVal As Short
        Dim BlueVal As Short

        Dim Len As Int64
        Dim CurBMD As System.Drawing.Imaging.BitmapData

        Dim ImgWidth As Integer = Ras.RasterWidth
        Dim ImgHeight As Integer = Ras.RasterHeight
        Dim CurBitMap As Bitmap
        Dim J As Integer
        Dim K As Integer
        Dim BufferPos As Integer
        Dim BuffLen As Integer
        Dim OutBuffer() As Short = Nothing

        If TifTags.ContainsKey(273) Then 'Striped Image
            ImgFileDirTag = TifTags("273")
            Dim RowsPerStrip As TiffFunctions.ImgFileDirectory.TifTag = TifTags("278")
            Dim StripBTag As TiffFunctions.ImgFileDirectory.TifTag = TifTags("279")

            RowCnt = Convert.ToInt32(RowsPerStrip.Values(0))
            ' Strips in the image, rounded up from height over rows per strip.
            StripsPerImage = Convert.ToInt32(Math.Floor((ImgHeight + RowCnt - 1) / RowCnt))
            Dim ValCount As Integer = Convert.ToInt32(ImgFileDirTag.ValCount / StripsPerImage)
            Dim ByteCntr As Integer

            Dim CurByteVal1 As Short
            Dim CurByteVal2 As Short
            Dim CurByteVal3 As Short

            Dim RasHeight As Integer = Ras.RasterHeight
            Dim TempBuffer As Int64
            Dim BytesPerSample As Integer

            Dim TmpVal As Int16
            Dim TmpBuff() As Short

            CurBitMap = New Bitmap(ImgWidth, ImgHeight, Imaging.PixelFormat.Format48bppRgb)
            CurBMD = CurBitMap.LockBits(New System.Drawing.Rectangle(0, 0, ImgWidth, ImgHeight), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format48bppRgb)
            CurBitmapAddress = CurBMD.Scan0
            BuffLen = CInt((CurBMD.Stride * CurBMD.Height) / 2)
            ReDim OutBuffer(BuffLen - 1)
            Runtime.InteropServices.Marshal.Copy(CurBitmapAddress, OutBuffer, 0, BuffLen)

            ShowProgress("Rendering TIF Image")

            Pixelcnt = Ras.XResolution * Ras.YResolution

            ' 2 for 16-bit samples.
            BytesPerSample = CInt(BitsPerSample / 8)

            For StripCntr = 0 To StripsPerImage - 2
                TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(StripCntr)), IO.SeekOrigin.Begin)
                For RowCnt = 0 To RowCnt - 1

                    ImgBytes = TIFR.ReadBytes(ImgWidth * SamplesPerPixel * BytesPerSample)
                    ReDim TmpBuff(ImgWidth * SamplesPerPixel)
                    For J = 0 To (ImgWidth * SamplesPerPixel) - 1
                        TmpBuff(J) = BitConverter.ToInt16(ImgBytes, J * 2)
                    Next

                    For ColCnt = 0 To ImgWidth - 1

                        BufferPos = (CurrentPixelArrPos * (CInt(CurBMD.Stride / 2))) + (ColCnt * 3)

                        ' With 4 bands, pixel 10 starts at byte 80, and band 3 sits at 80 + 2 × 2
                        ' = 84.
                        TempBuffer = (ColCnt * SamplesPerPixel * BytesPerSample)
                        Dim RBytes As Int64 = TempBuffer + ((BandSelection(0) - 1) * BytesPerSample)
                        Dim GBytes As Int64 = TempBuffer + ((BandSelection(1) - 1) * BytesPerSample)
                        Dim BBytes As Int64 = TempBuffer + ((BandSelection(2) - 1) * BytesPerSample)

                        CurByteVal1 = BitConverter.ToInt16(ImgBytes, CInt(RBytes))
                        CurByteVal2 = BitConverter.ToInt16(ImgBytes, CInt(GBytes))
                        CurByteVal3 = BitConverter.ToInt16(ImgBytes, CInt(BBytes))

                        OutBuffer(BufferPos) = CurByteVal3
                        OutBuffer(BufferPos + 1) = CurByteVal2
                        OutBuffer(BufferPos + 2) = CurByteVal1

                    Next

                    CurrentPixelArrPos = CurrentPixelArrPos + 1

                    If CurrentPixelArrPos Mod 10 = 0 Then
                        Dim PCnt As Integer = CInt((CurrentPixelArrPos / ImgHeight) * 100)
                        UpdateProgress(PCnt)
                        Windows.Forms.Application.DoEvents()
                    End If

                Next RowCnt
            Next StripCntr

            ' StripCntr now indexes the last strip, which holds the rows still missing.
            TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(StripCntr)), IO.SeekOrigin.Begin)

            Pixelcnt = Ras.XResolution * Ras.YResolution

            For RowCnt = 0 To RasHeight - CurrentPixelArrPos - 1

                ImgBytes = TIFR.ReadBytes(ImgWidth * SamplesPerPixel * BytesPerSample)
                ReDim TmpBuff(ImgWidth * SamplesPerPixel)
                For J = 0 To (ImgWidth * SamplesPerPixel) - 1
                    TmpBuff(J) = BitConverter.ToInt16(ImgBytes, J * 2)
                Next

                For ColCnt = 0 To ImgWidth - 1

                    BufferPos = (CurrentPixelArrPos * (CInt(CurBMD.Stride / 2))) + (ColCnt * 3)

                    TempBuffer = (ColCnt * SamplesPerPixel * BytesPerSample)
                    Dim RBytes As Int64 = TempBuffer + ((BandSelection(0) - 1) * BytesPerSample)
                    Dim GBytes As Int64 = TempBuffer + ((BandSelection(1) - 1) * BytesPerSample)
                    Dim BBytes As Int64 = TempBuffer + ((BandSelection(2) - 1) * BytesPerSample)

                    CurByteVal1 = BitConverter.ToInt16(ImgBytes, CInt(RBytes))
                    CurByteVal2 = BitConverter.ToInt16(ImgBytes, CInt(GBytes))
                    CurByteVal3 = BitConverter.ToInt16(ImgBytes, CInt(BBytes))

                    OutBuffer(BufferPos) = CurByteVal3
                    OutBuffer(BufferPos + 1) = CurByteVal2
                    OutBuffer(BufferPos + 2) = CurByteVal1

                Next

                CurrentPixelArrPos = CurrentPixelArrPos + 1

                If CurrentPixelArrPos Mod 10 = 0 Then
                    Dim PCnt As Integer = CInt((CurrentPixelArrPos / ImgHeight) * 100)
                    UpdateProgress(PCnt)
                    Windows.Forms.Application.DoEvents()
                End If
            Next RowCnt


            ' The same sampled .IMG_STA statistics cache as the 48-bit reader.
            If Not New IO.FileInfo(IO.Path.ChangeExtension(Ras.LayerName, ".IMG_STA")).Exists Then
                prgFrm.Label1.Text = "Calculating Image Statistics"
                Dim RedTemp As Int16
                Dim BlueTemp As Int16
                Dim GreenTemp As Int16

                For J = 0 To ImgHeight - 1 Step 5
                    For I As Integer = 0 To ImgWidth - 1 Step 5
                        BufferPos = (J * (CInt(CurBMD.Stride / 2))) + (I * 3)

                        'Color Order is RGB, BGR in The System.Bitmap
                        RedTemp = OutBuffer(BufferPos)
                        BlueStats.AddValue(RedTemp, Pixelcnt)
                        GreenTemp = OutBuffer(BufferPos + 1)
                        GreenStats.AddValue(GreenTemp, Pixelcnt)
                        BlueTemp = OutBuffer(BufferPos + 2)
                        RedStats.AddValue(BlueTemp, Pixelcnt)
                    Next
                    If J Mod 10 = 0 Then
                        UpdateProgress(CInt((J / ImgHeight) * 100))
                        Windows.Forms.Application.DoEvents()
                    End If
                Next
                Dim SW As New IO.StreamWriter(IO.Path.ChangeExtension(Ras.LayerName, ".IMG_STA"))
                SW.WriteLine("RED," & RedStats.MinimumValue & "," & RedStats.Mean & "," & RedStats.MaximumValue & "," & RedStats.StdDev)
                SW.WriteLine("GREEN," & GreenStats.MinimumValue & "," & GreenStats.Mean & "," & GreenStats.MaximumValue & "," & GreenStats.StdDev)
                SW.WriteLine("BLUE," & BlueStats.MinimumValue & "," & BlueStats.Mean & "," & BlueStats.MaximumValue & "," & BlueStats.StdDev)
                SW.Close()
            Else
                Dim SR As New IO.StreamReader(IO.Path.ChangeExtension(Ras.LayerName, ".IMG_STA"))

                For Band As Integer = 1 To 3
                    Dim CurLine As String = SR.ReadLine
                    Dim LineEls() As String = CurLine.Split(","c)
                    Select Case LineEls(0)
                        Case Is = "RED"
                            Ras.MBStats.RedMin = CType(LineEls(1), Int64)
                            Ras.MBStats.RedMean = CType(LineEls(2), Double)
                            Ras.MBStats.RedMax = CType(LineEls(3), Int64)
                            Ras.MBStats.RedStdDev = CType(LineEls(4), Double)
                        Case Is = "GREEN"
                            Ras.MBStats.GreenMin = CType(LineEls(1), Int64)
                            Ras.MBStats.GreenMean = CType(LineEls(2), Double)
                            Ras.MBStats.GreenMax = CType(LineEls(3), Int64)
                            Ras.MBStats.GreenStdDev = CType(LineEls(4), Double)
                        Case Is = "BLUE"
                            Ras.MBStats.BlueMin = CType(LineEls(1), Int64)
                            Ras.MBStats.BlueMean = CType(LineEls(2), Double)
                            Ras.MBStats.BlueMax = CType(LineEls(3), Int64)
                            Ras.MBStats.BlueStdDev = CType(LineEls(4), Double)
                    End Select

                Next
                SR.Close()

            End If
            Runtime.InteropServices.Marshal.Copy(OutBuffer, 0, CurBitmapAddress, BuffLen)
            CurBitMap.UnlockBits(CurBMD)

            Ras.emBitMap = CurBitMap

        End If

        HideProgress()
        Return 1

    End Function
    ''' <summary>
    ''' Planar 8-bit reader: it works like RenderPlanarConfig2_48Bit, but with one byte per sample
    ''' into a 24-bit bitmap, and zero values are kept out of the statistics. The method returns 1.
    ''' </summary>
    Private Function RenderPlanarConfig2_24Bit(ByVal Ras As GK_RasterLayer, ByVal TIFR As IO.BinaryReader, _
                                               ByVal BitsPerSample As Integer, ByVal SamplesPerPixel As Integer, _
                                               ByVal BandSelection() As Integer) As Integer
        'Image has Bands Stored Separately
        Dim StripCount As Integer
        Dim StripSize As Integer
        Dim ImgFileDirTag As ImgFileDirectory.TifTag = TifTags(273)
        Dim k As Integer
        Dim ImgWidth As Integer
        Dim ImgHeight As Integer
        'Added to try and speed up
        Dim LineLen As Integer
        Dim StripsPerBand As Integer
        Dim Band As Integer
        Dim Strip As Integer
        Dim LineCnt As Integer
        Dim col As Integer
        Dim BufferPos As Integer
        Dim RowsRead As Integer
        Dim Redstats As New Stats
        Dim GreenStats As New Stats
        Dim BlueStats As New Stats

        Redstats.IgnoreZeros = True
        GreenStats.IgnoreZeros = True
        BlueStats.IgnoreZeros = True

        Dim CurByte As Double
        Dim RasLen As Integer
        Dim CurVal As Byte
        Dim TilePixCnt As Double

        ImgWidth = Ras.RasterWidth
        ImgHeight = Ras.RasterHeight
        Dim RowsPerStrip As TiffFunctions.ImgFileDirectory.TifTag = TifTags(278)
        Dim StripBTag As TiffFunctions.ImgFileDirectory.TifTag = TifTags(279)

        StripCount = Convert.ToInt32(RowsPerStrip.Values(0))
        ' StripCount is rows per strip and StripSize the strips in one band: 16 for 1000 rows at
        ' 64 per strip.
        StripSize = Convert.ToInt32(Math.Floor((ImgHeight + StripCount - 1) / (StripCount)))

        'Figure the number of strips stored for each Color Band in the image
        'In Planar TIF formats each band is stored in it's onw set of strips following the same order as in a band interleaved Image
        StripsPerBand = Convert.ToInt32(ImgFileDirTag.ValCount / StripSize)

        ' ValCount is the total number of rows read across all planes, used only for progress.
        Dim ValCount As Integer
        'Figure the total number of ImgBytes to place into the ImgBytes Array
        'The Number of Arrays, Size of each Array
        ValCount = StripsPerBand * Ras.RasterHeight

        Dim CurBitmapAddress As IntPtr

        Dim CurBMD As Imaging.BitmapData

        Dim CurBitMap As New Bitmap(ImgWidth, ImgHeight, Imaging.PixelFormat.Format24bppRgb)
        CurBMD = CurBitMap.LockBits(New System.Drawing.Rectangle(0, 0, ImgWidth, ImgHeight), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
        CurBitmapAddress = CurBMD.Scan0
        Dim BuffLen As Integer
        BuffLen = (CurBMD.Stride * CurBMD.Height)
        Dim OutBuffer(BuffLen - 1) As Byte
        Runtime.InteropServices.Marshal.Copy(CurBitmapAddress, OutBuffer, 0, BuffLen)

        ShowProgress("Rendering TIF Image")

        Dim Len As Int64

        TilePixCnt = Ras.XResolution * Ras.YResolution

        ' StripsPerBand holds the number of planes here, the offset count divided by strips per
        ' band.
        For Band = 0 To StripsPerBand - 1
            LineCnt = 0
            ' Channel offset for this plane in the blue, green, red pixel, or -1 to read the plane
            ' without storing it.
            Select Case Band + 1
                Case Is = BandSelection(0)
                    RasLen = 2
                Case Is = BandSelection(1)
                    RasLen = 1
                Case Is = BandSelection(2)
                    RasLen = 0
                Case Else
                    RasLen = -1
            End Select
            'Total number of strips for sampling (Strips per Band * band Number = Strips Processed before the start of this band
            'The next band starts with the first strip for that band
            For Strip = Band * StripSize To (Band * StripSize) + StripSize - 2
                ' The first strip of plane Band is at Band × StripSize in the offset list.
                TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(Strip)), IO.SeekOrigin.Begin)
                For k = 0 To StripCount - 1
                    For col = 0 To ImgWidth - 1
                        ' ReadByte takes one sample per call, so every byte of the row is consumed
                        ' whether it is stored or not.
                        CurVal = TIFR.ReadByte
                        If Not RasLen = -1 Then
                            ' Row 3, column 10 and red offset 2 with stride 3004 give 3 × 3004 +
                            ' 30 + 2 = 9046.
                            BufferPos = (LineCnt * CurBMD.Stride) + (col * 3) + RasLen
                            OutBuffer(BufferPos) = CurVal
                        End If
                    Next
                    LineCnt = LineCnt + 1
                    RowsRead = RowsRead + 1
                    If RowsRead Mod 50 = 0 Then
                        UpdateProgress(Convert.ToInt32((RowsRead / ValCount) * 100))
                        Windows.Forms.Application.DoEvents()
                    End If
                Next
            Next

            'Read the last Strip into the array
            TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(Strip)), IO.SeekOrigin.Begin)
            ' Strip now indexes the plane's last strip, and the loop reads its leftover rows.
            For k = 0 To ImgHeight - LineCnt - 1 'The Number of lines on the last strip that are out of 
                'the range of LineCount(This is the last line of the Image for the current Band
                For col = 0 To ImgWidth - 1
                    CurVal = TIFR.ReadByte
                    If Not RasLen = -1 Then
                        BufferPos = (LineCnt * CurBMD.Stride) + (col * 3) + RasLen
                        OutBuffer(BufferPos) = CurVal
                    End If
                Next col
                LineCnt = LineCnt + 1
                RowsRead = RowsRead + 1
                If RowsRead Mod 10 = 0 Then
                    UpdateProgress(CInt((RowsRead / ValCount) * 100))
                    Windows.Forms.Application.DoEvents()
                End If
            Next k

        Next

        ' Sampled statistics, one pixel in 25, cached in the .IMG_STA file beside LayerName.
        If Not New IO.FileInfo(IO.Path.ChangeExtension(Ras.LayerName, ".IMG_STA")).Exists Then
            prgFrm.Label1.Text = "Calculating Image Statistics"
            For J As Integer = 0 To ImgHeight - 1 Step 5
                For I As Integer = 0 To ImgWidth - 1 Step 5
                    BufferPos = (J * CurBMD.Stride) + (I * 3)

                    BlueStats.AddValue(OutBuffer(BufferPos), TilePixCnt)
                    GreenStats.AddValue(OutBuffer(BufferPos + 1), TilePixCnt)
                    Redstats.AddValue(OutBuffer(BufferPos + 2), TilePixCnt)
                Next
                If J Mod 10 = 0 Then
                    UpdateProgress(CInt(((J / ImgHeight) * 100)))
                    Windows.Forms.Application.DoEvents()
                End If
            Next
            Dim SW As New IO.StreamWriter(IO.Path.ChangeExtension(Ras.LayerName, ".IMG_STA"))
            SW.WriteLine("RED," & Redstats.MinimumValue & "," & Redstats.Mean & "," & Redstats.MaximumValue & "," & Redstats.StdDev)
            SW.WriteLine("GREEN," & GreenStats.MinimumValue & "," & GreenStats.Mean & "," & GreenStats.MaximumValue & "," & GreenStats.StdDev)
            SW.WriteLine("BLUE," & BlueStats.MinimumValue & "," & BlueStats.Mean & "," & BlueStats.MaximumValue & "," & BlueStats.StdDev)
            SW.Close()
        Else
            Dim SR As New IO.StreamReader(IO.Path.ChangeExtension(Ras.LayerName, ".IMG_STA"))

            For Band = 1 To 3
                Dim CurLine As String = SR.ReadLine
                Dim LineEls() As String = CurLine.Split(","c)
                Select Case LineEls(0)
                    Case Is = "RED"
                        Ras.MBStats.RedMin = CType(LineEls(1), Int64)
                        Ras.MBStats.RedMean = CType(LineEls(2), Double)
                        Ras.MBStats.RedMax = CType(LineEls(3), Int64)
                        Ras.MBStats.RedStdDev = CType(LineEls(4), Double)
                    Case Is = "GREEN"
                        Ras.MBStats.GreenMin = CType(LineEls(1), Int64)
                        Ras.MBStats.GreenMean = CType(LineEls(2), Double)
                        Ras.MBStats.GreenMax = CType(LineEls(3), Int64)
                        Ras.MBStats.GreenStdDev = CType(LineEls(4), Double)
                    Case Is = "BLUE"
                        Ras.MBStats.BlueMin = CType(LineEls(1), Int64)
                        Ras.MBStats.BlueMean = CType(LineEls(2), Double)
                        Ras.MBStats.BlueMax = CType(LineEls(3), Int64)
                        Ras.MBStats.BlueStdDev = CType(LineEls(4), Double)
                End Select
            Next
            SR.Close()
        End If

        Runtime.InteropServices.Marshal.Copy(OutBuffer, 0, CurBitmapAddress, BuffLen)
        CurBitMap.UnlockBits(CurBMD)

        Ras.emBitMap = CurBitMap

        HideProgress()
        Return 1
    End Function
#End Region
#Region "Form Necessary Functions"
    ''' <summary>
    ''' Creates a new progress window on every call, replacing any window prgFrm held, and shows it
    ''' with the operation text.
    ''' </summary>
    Private Sub ShowProgress(ByVal Operation As String)
        'Show the Progress Form and Set it's Position
        prgFrm = New frmProgress
        ' Centres the form on the primary screen's working area: a 1040-pixel-high area and a
        ' 140-pixel-high form give a Top of 450.
        prgFrm.Top = Convert.ToInt32(((Screen.PrimaryScreen.WorkingArea.Height / 2)) - (prgFrm.Height / 2))
        prgFrm.Left = Convert.ToInt32(((Screen.PrimaryScreen.WorkingArea.Width / 2)) - (prgFrm.Width / 2))
        prgFrm.Show()
        prgFrm.Label1.Text = Operation
        ' DoEvents lets the new window paint before the caller's loop keeps the UI thread busy.
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Sets the bar directly; callers pass percentages. A call after HideProgress finds prgFrm set
    ''' to Nothing.
    ''' </summary>
    Private Sub UpdateProgress(ByVal ProgressValue As Integer)
        prgFrm.ProgressBar1.Value = ProgressValue
    End Sub
    ''' <summary>
    ''' A second call does nothing, because the first one sets prgFrm to Nothing.
    ''' </summary>
    Private Sub HideProgress()
        If prgFrm IsNot Nothing Then
            prgFrm.Hide()
            prgFrm = Nothing
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub
#End Region
#Region "Functions to Extract Portions of Large Geo-Tiffs"
    ''' <summary>
    ''' Copies the window NWX..SEX − 1 by NWY..SEY − 1 of an interleaved 8-bit source into a 24-bit
    ''' bitmap the size of the window. Rows outside the window are skipped by seeking past them,
    ''' except in the last strip, where every row is read. Statistics cover window pixels only. The
    ''' method returns 1, or 0 when the bitmap cannot be created.
    ''' </summary>
    Private Function ExtractPlanarConfig1_24Bit(ByVal Ras As GK_RasterLayer, _
                                                ByVal TIFR As IO.BinaryReader, _
                                                ByVal SrcRasterHeight As Integer, _
                                                ByVal SrcRasterWidth As Integer, _
                                                ByVal BitsPerSample As Integer, _
                                                ByVal SamplesPerPixel As Integer, _
                                                ByVal BandSelection() As Integer, _
                                                ByVal NWX As Integer, _
                                                ByVal NWY As Integer, _
                                                ByVal SEX As Integer, _
                                                ByVal SEY As Integer) As Integer

        Dim ImgFileDirTag As ImgFileDirectory.TifTag
        Dim RowCnt As Integer
        Dim RowsPerStrip As Integer
        Dim ColCnt As Integer
        Dim OverageRows As Integer
        Dim CurBitmapAddress As IntPtr
        Dim LastRow As Integer
        Dim Pixelcnt As Double
        Dim CurrentPixelArrPos As Integer
        Dim RedVal As Byte
        Dim GreenVal As Byte
        Dim BlueVal As Byte
        Dim RedStats As New Stats
        Dim GreenStats As New Stats
        Dim BlueStats As New Stats

        RedStats.IgnoreZeros = True
        GreenStats.IgnoreZeros = True
        BlueStats.IgnoreZeros = True

        Dim Len As Int64
        Dim CurBMD As System.Drawing.Imaging.BitmapData

        Dim ImgWidth As Integer = Ras.RasterWidth
        Dim ImgHeight As Integer = Ras.RasterHeight
        Dim Strip As Integer
        Dim Row As Integer
        Dim Col As Integer
        Dim CurBitMap As Bitmap
        Dim BufferPos As Integer
        Dim OutputBuffer() As Byte = Nothing
        Dim BuffLen As Int32
        'Variables for Tiled Data
        Dim TileWidth As Integer
        Dim TileHeight As Integer

        Dim ColumnTiles As Int32
        Dim RowTiles As Int32

        ' One source row of bytes, sized from the source width because Ras already carries the
        ' window width.
        Dim ImgBytes(SrcRasterWidth * SamplesPerPixel) As Byte
        Dim CurPtr As Integer
        ImgFileDirTag = TifTags(273)
        Dim RowsTag As TiffFunctions.ImgFileDirectory.TifTag = TifTags(279)
        RowsPerStrip = Convert.ToInt32(TifTags(278).Values(0))

        ' The strip count comes from the source height, not from the window.
        Dim StripCount As Integer = Convert.ToInt32(Math.Floor((SrcRasterHeight + RowsPerStrip - 1) / RowsPerStrip))

        Dim CurByteVal1, CurByteVal2, CurByteVal3 As Byte

        Try
            CurBitMap = New Bitmap(ImgWidth, ImgHeight, Imaging.PixelFormat.Format24bppRgb)
            CurBMD = CurBitMap.LockBits(New System.Drawing.Rectangle(0, 0, ImgWidth, ImgHeight), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
            CurBitmapAddress = CurBMD.Scan0
            BuffLen = (CurBMD.Stride * CurBMD.Height)
            ReDim OutputBuffer(BuffLen - 1)
            Runtime.InteropServices.Marshal.Copy(CurBitmapAddress, OutputBuffer, 0, BuffLen)
        Catch MemEx As Exception
            MessageBox.Show(MemEx.Message)
            MessageBox.Show("Bitmap Create Failed, Image Possibly too large for me.")
            Return 0
        End Try

        ShowProgress("Rendering TIF Image")

        Dim PCnt As Integer

        Pixelcnt = Ras.XResolution * Ras.YResolution

        For Strip = 0 To StripCount - 2
            'Seek to next offset and read in a strip
            Len = Convert.ToInt64(ImgFileDirTag.Values(Strip))
            TIFR.BaseStream.Seek(Len, IO.SeekOrigin.Begin)

            For Row = 0 To RowsPerStrip - 1
                ' SEY is exclusive: with NWY 20 and SEY 41, source rows 20 to 40 are kept.
                If RowCnt >= NWY And RowCnt < SEY Then
                    ' Bytes in one source row are width × bands × bits / 8, for example 3000 for
                    ' 1000 pixels of three 8-bit bands.
                    Dim tmpInt As Int32 = CInt((SrcRasterWidth * ((SamplesPerPixel * BitsPerSample) / 8)))
                    TIFR.Read(ImgBytes, 0, tmpInt)
                    Dim TmpCol As Int32 = 0
                    For col = NWX To SEX - 1 'Columns in image

                        ' The output row is the source row minus NWY, and the output column counts
                        ' from 0, so the window lands at the bitmap's origin.
                        BufferPos = ((RowCnt - NWY) * CurBMD.Stride) + (TmpCol * 3)

                        CurByteVal1 = ImgBytes((col * SamplesPerPixel) + BandSelection(0) - 1)
                        CurByteVal2 = ImgBytes((col * SamplesPerPixel) + BandSelection(1) - 1)
                        CurByteVal3 = ImgBytes((col * SamplesPerPixel) + BandSelection(2) - 1)

                        RedStats.AddValue(CurByteVal1, Pixelcnt)

                        GreenStats.AddValue(CurByteVal2, Pixelcnt)
                        BlueStats.AddValue(CurByteVal3, Pixelcnt)

                        OutputBuffer(BufferPos) = CurByteVal3
                        OutputBuffer(BufferPos + 1) = CurByteVal2
                        OutputBuffer(BufferPos + 2) = CurByteVal1
                        TmpCol += 1
                    Next
                Else
                    Dim TmpBytes As Int64 = CInt((SrcRasterWidth * ((SamplesPerPixel * BitsPerSample) / 8)))
                    ' Seeking from the current position skips the row without reading it and
                    ' leaves the stream at the next row of the strip.
                    TIFR.BaseStream.Seek(TmpBytes, IO.SeekOrigin.Current)
                End If
                RowCnt = RowCnt + 1
                If RowCnt Mod 50 = 0 Then
                    UpdateProgress(Convert.ToInt32((RowCnt / SrcRasterHeight) * 100))
                    Windows.Forms.Application.DoEvents()
                End If
            Next
        Next

        ' Strip now indexes the last strip of the source.
        Len = Convert.ToInt64(ImgFileDirTag.Values(Strip))
        TIFR.BaseStream.Seek(Len, IO.SeekOrigin.Begin)

        Dim RemainingRows As Integer
        RemainingRows = SrcRasterHeight - RowCnt

        Pixelcnt = Ras.XResolution * Ras.YResolution

        For J As Integer = 0 To RemainingRows - 1
            ' The last strip reads every row, whether or not the row lies inside the window.
            ImgBytes = TIFR.ReadBytes(SrcRasterWidth * SamplesPerPixel)
            If RowCnt >= NWY And RowCnt < SEY Then
                Dim TmpCol As Int32 = 0
                For col = NWX To SEX - 1

                    BufferPos = ((RowCnt - NWY) * CurBMD.Stride) + (TmpCol * 3)

                    CurByteVal1 = ImgBytes((col * SamplesPerPixel) + BandSelection(0) - 1)
                    CurByteVal2 = ImgBytes((col * SamplesPerPixel) + BandSelection(1) - 1)
                    CurByteVal3 = ImgBytes((col * SamplesPerPixel) + BandSelection(2) - 1)

                    RedStats.AddValue(CurByteVal1, Pixelcnt)
                    GreenStats.AddValue(CurByteVal2, Pixelcnt)
                    BlueStats.AddValue(CurByteVal3, Pixelcnt)

                    OutputBuffer(BufferPos) = CurByteVal3
                    OutputBuffer(BufferPos + 1) = CurByteVal2
                    OutputBuffer(BufferPos + 2) = CurByteVal1
                    TmpCol += 1
                Next
            End If
            RowCnt = RowCnt + 1
            If RowCnt Mod 50 = 0 Then
                UpdateProgress(Convert.ToInt32((RowCnt / SrcRasterHeight) * 100))
                Windows.Forms.Application.DoEvents()
            End If
        Next

        Runtime.InteropServices.Marshal.Copy(OutputBuffer, 0, CurBitmapAddress, BuffLen)
        CurBitMap.UnlockBits(CurBMD)

        With Ras.MBStats
            .RedMin = Convert.ToByte(RedStats.MinimumValue)
            .RedMax = Convert.ToByte(RedStats.MaximumValue)
            .RedMean = RedStats.Mean
            .RedStdDev = RedStats.StdDev

            .GreenMin = Convert.ToByte(GreenStats.MinimumValue)
            .GreenMax = Convert.ToByte(GreenStats.MaximumValue)
            .GreenMean = GreenStats.Mean
            .GreenStdDev = GreenStats.StdDev

            .BlueMin = Convert.ToByte(BlueStats.MinimumValue)
            .BlueMax = Convert.ToByte(BlueStats.MaximumValue)
            .BlueMean = BlueStats.Mean
            .BlueStdDev = BlueStats.StdDev

        End With
        Ras.emBitMap = CurBitMap

        HideProgress()

        Return 1

    End Function
    ''' <summary>
    ''' Planar form of the window copy: each band's strips are read in order, and window rows go
    ''' into the channel that RasLen picks. Zero samples are kept in the bitmap but left out of the
    ''' statistics. The method returns 1.
    ''' </summary>
    Private Function ExtractPlanarConfig2_24Bit(ByVal Ras As GK_RasterLayer, _
                                                ByVal TIFR As IO.BinaryReader, _
                                                ByVal SrcRasterHeight As Integer, _
                                                ByVal SrcRasterWidth As Integer, _
                                                ByVal BitsPerSample As Integer, _
                                                ByVal SamplesPerPixel As Integer, _
                                                ByVal BandSelection() As Integer, _
                                                ByVal NWX As Integer, _
                                                ByVal NWY As Integer, _
                                                ByVal SEX As Integer, _
                                                ByVal SEY As Integer) As Integer
        'Image has Bands Stored Separately
        Dim StripCount As Integer
        Dim StripSize As Integer
        Dim ImgFileDirTag As ImgFileDirectory.TifTag = TifTags(273)
        Dim k As Integer
        Dim ImgWidth As Integer
        Dim ImgHeight As Integer
        'Added to try and speed up
        Dim LineLen As Integer
        Dim StripsPerBand As Integer
        Dim Band As Integer
        Dim Strip As Integer
        Dim LineCnt As Integer
        Dim col As Integer
        Dim BufferPos As Integer
        Dim RowsRead As Integer
        Dim Redstats As New Stats
        Dim GreenStats As New Stats
        Dim BlueStats As New Stats

        Redstats.IgnoreZeros = True
        GreenStats.IgnoreZeros = True
        BlueStats.IgnoreZeros = True

        Dim CurByte As Double
        Dim RasLen As Integer
        Dim CurVal As Byte
        Dim TilePixCnt As Double

        ImgWidth = Ras.RasterWidth
        ImgHeight = Ras.RasterHeight
        Dim RowsPerStrip As TiffFunctions.ImgFileDirectory.TifTag = TifTags(278)
        Dim StripBTag As TiffFunctions.ImgFileDirectory.TifTag = TifTags(279)

        ' StripCount is rows per strip; StripSize below is the number of strips in one band, for
        ' example 16 for 1000 source rows at 64 per strip.
        StripCount = Convert.ToInt32(RowsPerStrip.Values(0))
        ' The strips hold the whole source image, not the clip.
        StripSize = Convert.ToInt32(Math.Floor((SrcRasterHeight + StripCount - 1) / (StripCount)))

        'Figure the number of strips stored for each Color Band in the image
        'In Planar TIF formats each band is stored in it's onw set of strips following the same order as in a band interleaved Image
        StripsPerBand = Convert.ToInt32(ImgFileDirTag.ValCount / StripSize)

        Dim ValCount As Integer
        'Figure the total number of ImgBytes to place into the ImgBytes Array
        'The Number of Arrays, Size of each Array
        ValCount = StripsPerBand * SrcRasterHeight

        Dim CurBitmapAddress As IntPtr

        Dim CurBMD As Imaging.BitmapData

        Dim CurBitMap As New Bitmap(ImgWidth, ImgHeight, Imaging.PixelFormat.Format24bppRgb)
        CurBMD = CurBitMap.LockBits(New System.Drawing.Rectangle(0, 0, ImgWidth, ImgHeight), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
        CurBitmapAddress = CurBMD.Scan0
        Dim BuffLen As Integer
        BuffLen = (CurBMD.Stride * CurBMD.Height)
        Dim OutBuffer(BuffLen - 1) As Byte
        Runtime.InteropServices.Marshal.Copy(CurBitmapAddress, OutBuffer, 0, BuffLen)

        ShowProgress("Rendering TIF Image")

        Dim Len As Int64

        TilePixCnt = Ras.XResolution * Ras.YResolution

        ' One pass per plane; LineCnt restarts at the top of the source for each plane.
        For Band = 0 To StripsPerBand - 1
            LineCnt = 0
            ' Channel offset for this plane: red 2, green 1, blue 0, or -1 when the plane is not
            ' selected.
            Select Case Band + 1
                Case Is = BandSelection(0)
                    RasLen = 2
                Case Is = BandSelection(1)
                    RasLen = 1
                Case Is = BandSelection(2)
                    RasLen = 0
                Case Else
                    RasLen = -1
            End Select
            'Total number of strips for sampling (Strips per Band * band Number = Strips Processed before the start of this band
            'The next band starts with the first strip for that band
            For Strip = Band * StripSize To (Band * StripSize) + StripSize - 2
                ' The first strip of plane Band sits at Band × StripSize in the offset list.
                TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(Strip)), IO.SeekOrigin.Begin)
                For k = 0 To StripCount - 1
                    ' Every line is read, so the stream stays on the line the count names.
                    Dim CurBytes() As Byte = TIFR.ReadBytes(SrcRasterWidth)
                    ' Only source rows NWY to SEY − 1 are copied; every other row was still read
                    ' so that the stream keeps its place.
                    If LineCnt >= NWY And LineCnt < SEY Then
                        For col = NWX To SEX - 1
                            If Not RasLen = -1 Then
                                ' Window column col − NWX times 3 plus the channel offset: source
                                ' column 25 with NWX 20 and the red offset 2 is byte 17 of the
                                ' output row.
                                BufferPos = (LineCnt - NWY) * CurBMD.Stride + ((col - NWX) * 3) + RasLen
                                OutBuffer(BufferPos) = CurBytes(col)
                                If CurBytes(col) > 0 Then
                                    Select Case RasLen
                                        Case Is = 2
                                            Redstats.AddValue(CurBytes(col), TilePixCnt)
                                        Case Is = 1
                                            GreenStats.AddValue(CurBytes(col), TilePixCnt)
                                        Case Is = 0
                                            BlueStats.AddValue(CurBytes(col), TilePixCnt)
                                    End Select
                                End If
                            End If
                        Next
                    End If
                    LineCnt = LineCnt + 1
                    RowsRead = RowsRead + 1
                    If RowsRead Mod 50 = 0 Then
                        UpdateProgress(Convert.ToInt32((RowsRead / ValCount) * 100))
                        Windows.Forms.Application.DoEvents()
                    End If
                Next
            Next

            'Read the last Strip into the array
            TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(Strip)), IO.SeekOrigin.Begin)
            ' Strip now indexes the plane's last strip, which holds the source rows not yet
            ' counted.
            For k = 0 To SrcRasterHeight - LineCnt - 1
                Dim CurBytes() As Byte = TIFR.ReadBytes(SrcRasterWidth)
                If LineCnt >= NWY And LineCnt < SEY Then
                    For col = NWX To SEX - 1
                        If Not RasLen = -1 Then
                            BufferPos = ((LineCnt - NWY) * CurBMD.Stride) + ((col - NWX) * 3) + RasLen
                            OutBuffer(BufferPos) = CurBytes(col)
                            If CurBytes(col) > 0 Then
                                Select Case RasLen
                                    Case Is = 2
                                        Redstats.AddValue(CurBytes(col), TilePixCnt)
                                    Case Is = 1
                                        GreenStats.AddValue(CurBytes(col), TilePixCnt)
                                    Case Is = 0
                                        BlueStats.AddValue(CurBytes(col), TilePixCnt)
                                End Select
                            End If
                        End If

                    Next col
                End If
                LineCnt = LineCnt + 1
                RowsRead = RowsRead + 1
                If RowsRead Mod 50 = 0 Then
                    UpdateProgress(Convert.ToInt32((RowsRead / ValCount) * 100))
                    Windows.Forms.Application.DoEvents()
                End If
            Next k

        Next
        Runtime.InteropServices.Marshal.Copy(OutBuffer, 0, CurBitmapAddress, BuffLen)
        CurBitMap.UnlockBits(CurBMD)

        With Ras.MBStats
            .RedMin = Convert.ToByte(Redstats.MinimumValue)
            .RedMax = Convert.ToByte(Redstats.MaximumValue)
            .RedMean = Redstats.Mean
            .RedStdDev = Redstats.StdDev

            .GreenMin = Convert.ToByte(GreenStats.MinimumValue)
            .GreenMax = Convert.ToByte(GreenStats.MaximumValue)
            .GreenMean = GreenStats.Mean
            .GreenStdDev = GreenStats.StdDev

            .BlueMin = Convert.ToByte(BlueStats.MinimumValue)
            .BlueMax = Convert.ToByte(BlueStats.MaximumValue)
            .BlueMean = BlueStats.Mean
            .BlueStdDev = BlueStats.StdDev

        End With
        Ras.emBitMap = CurBitMap

        HideProgress()
        Return 1
    End Function
    ''' <summary>
    ''' Returns the column position as a fraction: (x − upper-left X) / resolution, so (500010.2 −
    ''' 500000) / 0.5 = 20.4. The value is rounded to Single precision before it is returned as a
    ''' Double.
    ''' </summary>
    Private Function XPixLocFromWorldCoord(ByVal WorldCoordX As Double, ByVal UpperLeftX As Double, ByVal XResolution As Double) As Double
        'Given a world Coordinate, return the proper pixel 
        'currently, the Upper LeftX and YResolution that is passed in must be the 
        'proper resolution of the Raster in the Region, NOT THE Fast Loading OverView pyramid images
        Return CSng((WorldCoordX - UpperLeftX) / XResolution)
    End Function
    ''' <summary>
    ''' Returns the row position, negated because rows grow downward while Y grows north: (3999990 −
    ''' 4000000) / 0.5 = −20 becomes row 20.
    ''' </summary>
    Private Function YPixLocFromWorldCoord(ByVal WorldCoordY As Double, ByVal UpperLeftY As Double, ByVal YResolution As Double) As Double
        Return CSng(-((WorldCoordY - UpperLeftY) / YResolution))
    End Function
#End Region
#Region "No GDI / Multiband Bitmap formations"
    ''' <summary>
    ''' Reads an 8-bit TIFF into a multi-band image of byte arrays without building a GDI+ bitmap.
    ''' Header and tags go into the shared fields, the geo tags into the image extents, and then the
    ''' reader for interleaved or planar storage fills one band per sample. Photometric values 1 and
    ''' 2 are read. Any other value returns the image with its extents but no bands. A missing file
    ''' shows a message and returns Nothing.
    ''' </summary>
    Public Function ReadTifToGK_Image(ByVal TifFileName As String) As GK_MBImage
        Dim CurRas As New GK_MBImage
        Dim TmpArr(255) As Double
        Dim TifStream As IO.FileStream
        Dim TIFR As IO.BinaryReader
        Dim WF As New WorldFileSubs
        'Declare Variables needed to read the world File
        Dim BndSel(2) As Integer
        Dim BndNames(2) As String
        Dim WFUpperLeftX As Double
        Dim WFUpperLeftY As Double
        Dim WFXResolution As Double
        Dim WFYResolution As Double
        Dim BndInterleaved As Boolean
        Dim InterpMode As Drawing2D.InterpolationMode
        Dim Opacity As Single
        Dim Compression As Integer
        Dim PhotoInt As Integer
        Dim BitDepth As Integer
        Dim SamplesPerPixel As Integer
        Dim PlanarConfig As Integer
        Dim FI As IO.FileInfo = New IO.FileInfo(TifFileName)
        If FI.Exists = True Then
            TifStream = New IO.FileStream(TifFileName, IO.FileMode.Open, IO.FileAccess.Read)
            TIFR = New IO.BinaryReader(TifStream)

            'Read the Image File Header
            IFH.ReadHeader(TIFR)

            'Set the TifTags for Byte Order to the same as the IFH to speed processing
            TifTags.IByteOrder = IFH.IByteOrder

            'Read the Image File Directories
            TifTags.ReadIMGFileDirs(TIFR, IFH.OffsetToFirstIFD)

            Dim TfwFileName As String = IO.Path.ChangeExtension(TifFileName, ".tfw")
            FI = New IO.FileInfo(TfwFileName)

            ' The extents must be set before the pixel readers run, because those readers size
            ' their band arrays from ImageExtents.
            AssignGeoTagsGK_MBImage(CurRas)
            ' These four tags are read through the default Item, so each one must be present in
            ' the file.
            Compression = Convert.ToInt32(TifTags(259).Values(0))

            BitDepth = Convert.ToInt32(TifTags(258).Values(0))
            PhotoInt = Convert.ToInt32(TifTags(262).Values(0))
            SamplesPerPixel = Convert.ToInt32(TifTags(277).Values(0))
            Try
                ' The default Item returns Nothing for an absent tag, so a file without tag 284
                ' gets PlanarConfig 1 without reaching the Catch.
                If TifTags(284) Is Nothing Then
                    PlanarConfig = Convert.ToInt32(1)
                Else
                    PlanarConfig = Convert.ToInt32(TifTags(284).Values(0))
                End If
            Catch ex As Exception
                PlanarConfig = Convert.ToInt32(1)
            End Try
            ' Whatever the world-file reader returns stays in these locals; nothing from it is
            ' copied to CurRas.
            If FI.Exists = True Then
                'False = Bands are not interlaced
                WF.ReadWorldFile24(TfwFileName, WFUpperLeftX, WFUpperLeftY, WFXResolution, WFYResolution, BndSel, BndNames, BndInterleaved, InterpMode, Opacity)

            End If
            ' Grey (1) and RGB (2) use the same reader for each planar configuration, and every
            ' branch closes the reader after use.
            Select Case PhotoInt
                Case Is = 1
                    Select Case PlanarConfig
                        Case Is = 1
                            ReadPlanarConfig1_MBImage(CurRas, TIFR, BitDepth, SamplesPerPixel)
                            TIFR.Close()
                            TIFR = Nothing
                        Case Is = 2
                            ReadPlanarConfig2_MBImage(CurRas, TIFR, BitDepth, SamplesPerPixel)
                            TIFR.Close()
                            TIFR = Nothing
                    End Select
                Case Is = 2
                    Select Case PlanarConfig
                        Case Is = 1
                            ReadPlanarConfig1_MBImage(CurRas, TIFR, BitDepth, SamplesPerPixel)
                            TIFR.Close()
                            TIFR = Nothing
                        Case Is = 2
                            ReadPlanarConfig2_MBImage(CurRas, TIFR, BitDepth, SamplesPerPixel)
                            TIFR.Close()
                            TIFR = Nothing
                    End Select
                Case Is = 3
            End Select
            Return CurRas
        Else
            MessageBox.Show("Tif File Not Found")
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Spreads the interleaved bytes of each row over one byte array per sample. A striped file is
    ''' read fully and returns 1. A tiled file returns 0 without any pixels being read, and -1 means
    ''' neither strips nor tiles. Any exception in the striped read is swallowed, after which the
    ''' method falls through to the tile check.
    ''' </summary>
    Private Function ReadPlanarConfig1_MBImage(ByVal Ras As GK_MBImage, ByVal TIFR As IO.BinaryReader, ByVal BitsPerSample As Integer, ByVal SamplesPerPixel As Integer) As Integer
        Dim ImgFileDirTag As ImgFileDirectory.TifTag
        Dim VOffset As Integer
        Dim HOffset As Integer
        Dim CurHorPos As Integer
        Dim RowOffset As Integer
        Dim RowsPerStrip As Integer
        Dim StripOffsets As Integer
        Dim BytesPerStrip As Integer
        Dim StripCnt As Integer
        Dim CurStripCnt As Integer
        Dim LineCntr As Integer
        Dim CntrOffset As Integer
        Dim BytesToRead As Integer
        Dim TargetBitmap As Bitmap
        Dim BandCntr As Integer
        Dim Band As Integer
        Dim ImgWidth As Integer = Ras.ImageExtents.Width
        Dim ImgHeight As Integer = Ras.ImageExtents.Height
        Dim ColumnCounter As Integer
        Dim ImgBytes As Byte()
        Dim CurPosition As Integer

        Try
            If TifTags.ContainsKey(273) Then
                ImgFileDirTag = TifTags(273)
                Dim StripsTag As TiffFunctions.ImgFileDirectory.TifTag = TifTags(278)
                Dim RowsTag As TiffFunctions.ImgFileDirectory.TifTag = TifTags(279)

                RowsPerStrip = Convert.ToInt32(StripsTag.Values(0))
                ' Strips in the image, rounded up; all but the last are read in the loop below.
                StripCnt = Convert.ToInt32(Math.Floor((ImgHeight + RowsPerStrip - 1) / RowsPerStrip))
                ReDim ImgBytes(ImgWidth * SamplesPerPixel)
                For J = 1 To SamplesPerPixel
                    ' VB upper bounds make each array (Width + 1) × (Height + 1) bytes, indexed
                    ' (column, row).
                    Dim BandBytes(ImgWidth, ImgHeight) As Byte
                    Ras.AddBand(J.ToString, Ras.ImageExtents, BandBytes)
                Next

                ShowProgress("Reading TIF Image")

                For CurStripCnt = 0 To StripCnt - 2
                    TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(CurStripCnt)), IO.SeekOrigin.Begin)

                    For LineCntr = 0 To RowsPerStrip - 1

                        ' ImgWidth × SamplesPerPixel bytes: one row of every band.
                        ImgBytes = TIFR.ReadBytes(ImgWidth * SamplesPerPixel)

                        For J = 0 To ImgWidth - 1
                            For Band = 1 To SamplesPerPixel
                                ' Sample Band of pixel J sits at J × SamplesPerPixel + Band − 1.
                                ' With 3 bands, the second band of pixel 5 is byte 16.
                                Ras(Band - 1).BandData(J, CurPosition) = ImgBytes(J * SamplesPerPixel + (Band - 1))
                            Next

                        Next
                        'Now Adjust the Row Position
                        CurPosition = CurPosition + 1
                        If CurPosition Mod 50 = 0 Then
                            UpdateProgress(Convert.ToInt32((CurPosition / ImgHeight) * 100))
                            Windows.Forms.Application.DoEvents()
                        End If
                    Next
                Next
                ' CurStripCnt now indexes the last strip, whose leftover rows are read next.
                TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(CurStripCnt)), IO.SeekOrigin.Begin)
                Dim CurRasterPosition As Integer
                CurRasterPosition = ImgHeight - CurPosition

                For J = 0 To CurRasterPosition - 1
                    ImgBytes = TIFR.ReadBytes(ImgWidth * SamplesPerPixel)
                    'Fan off the Byte Strream into the bands of the image
                    For I = 0 To ImgWidth - 1
                        For Band = 1 To SamplesPerPixel
                            Ras(Band - 1).BandData(I, CurPosition) = ImgBytes(I * SamplesPerPixel + (Band - 1))
                        Next
                    Next
                    CurPosition = CurPosition + 1
                    If CurPosition Mod 50 = 0 Then
                        UpdateProgress(Convert.ToInt32((CurPosition / ImgHeight) * 100))
                        Windows.Forms.Application.DoEvents()
                    End If

                Next
                HideProgress()
                Return 1

            End If
        Catch ex As Exception
        End Try

        If TifTags.ContainsKey(324) Then
            ImgFileDirTag = TifTags(324)
            HideProgress()
            Return 0
        Else
            Return -1
        End If

    End Function
    ''' <summary>
    ''' Reads planar 8-bit bands. The strips of band J start at J × strips per band in the offset
    ''' list, and each row goes straight into that band's array. The array is assigned back to the
    ''' band at the end. The method returns 1.
    ''' </summary>
    Private Function ReadPlanarConfig2_MBImage(ByVal Ras As GK_MBImage, ByVal TIFR As IO.BinaryReader, ByVal BitsPerSample As Integer, ByVal SamplesPerPixel As Integer) As Integer
        Dim BitCntr As Integer
        Dim InVal As Int32
        Dim StripCount As Integer
        Dim StripSize As Integer
        Dim ImgFileDirTag As ImgFileDirectory.TifTag = TifTags(273)
        Dim BandBytes(,) As Byte
        Dim Count As Integer
        Dim TmpLine As Byte()
        Dim PropLine As Object
        Dim RealLine As Byte()
        Dim J As Integer
        Dim K As Integer
        Dim Strip As Integer
        Dim RowsRead As Integer
        Dim ValCount As Integer
        Dim OutputCntr As Integer
        Dim OutStr As String
        Dim ImgWidth As Integer = Ras.ImageExtents.Width
        Dim ImgHeight As Integer = Ras.ImageExtents.Height
        Dim RowsTag As TiffFunctions.ImgFileDirectory.TifTag = TifTags(278)
        Dim StripBTag As TiffFunctions.ImgFileDirectory.TifTag = TifTags(279)

        StripCount = Convert.ToInt32(RowsTag.Values(0))
        ' StripSize is the number of strips in one band, for example 16 for 1000 rows at 64 rows
        ' per strip.
        StripSize = Convert.ToInt32(Math.Floor((ImgHeight + StripCount - 1) / (StripCount)))
        ' The band count is derived from the offsets: 48 offsets with 16 strips per band give 3
        ' bands.
        Dim BandCount As Integer = Convert.ToInt32(ImgFileDirTag.ValCount / StripSize)
        ValCount = BandCount * Ras.ImageExtents.Height

        ShowProgress("Reading TIF Image")
        ReDim TmpLine(ImgWidth - 1)

        Dim CurPosition As Integer

        ' Bands are created from SamplesPerPixel but filled from BandCount; both are 3 for a
        ' three-plane file.
        For J = 1 To SamplesPerPixel
            ReDim BandBytes(ImgWidth, ImgHeight)
            Ras.AddBand(J.ToString, Ras.ImageExtents, BandBytes)
        Next

        For J = 0 To BandCount - 1
            CurPosition = 0
            Dim ImgBytes(,) As Byte
            ImgBytes = Ras.ImageBands(J).BandData

            ' All but the last strip of band J; afterwards Strip indexes that last strip.
            For Strip = J * StripSize To (J * StripSize) + StripSize - 2
                TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(Strip)), IO.SeekOrigin.Begin)
                For RowCnt = 0 To StripCount - 1
                    TmpLine = TIFR.ReadBytes(ImgWidth)
                    'Byte Order is Independent for Byte Images
                    For I = 0 To ImgWidth - 1
                        ImgBytes(I, CurPosition) = TmpLine(I)
                    Next
                    CurPosition = CurPosition + 1
                    RowsRead = RowsRead + 1
                    If RowsRead Mod 50 = 0 Then
                        UpdateProgress(Convert.ToInt32((RowsRead / ValCount) * 100))
                        Windows.Forms.Application.DoEvents()
                    End If
                Next
            Next
            'Read the last Strip into the array
            TIFR.BaseStream.Seek(Convert.ToInt64(ImgFileDirTag.Values(Strip)), IO.SeekOrigin.Begin)

            ' The leftover rows of the band's last strip.
            For I = 0 To ImgHeight - CurPosition - 1
                TmpLine = TIFR.ReadBytes(ImgWidth)
                For K = 0 To ImgWidth - 1
                    ImgBytes(K, CurPosition) = TmpLine(K)
                Next K
                CurPosition = CurPosition + 1
                RowsRead = RowsRead + 1
                If RowsRead Mod 50 = 0 Then
                    UpdateProgress(Convert.ToInt32((RowsRead / ValCount) * 100))
                    Windows.Forms.Application.DoEvents()
                End If
            Next
            Ras(J).BandData = ImgBytes
        Next
        HideProgress()
        Return 1
    End Function
    ''' <summary>
    ''' Copies size, pixel scale, tie point and projection code from the shared tags to the image
    ''' extents. Each group has its own Try, so a missing tag, for which the default Item returns
    ''' Nothing, skips only that group. Only a missing pixel scale is reported, with a message box.
    ''' </summary>
    Private Sub AssignGeoTagsGK_MBImage(ByRef Ras As GK_MBImage)
        Dim TempImgFlDirTag As TiffFunctions.ImgFileDirectory.TifTag
        With Ras.ImageExtents
            Try
                .Width = Convert.ToInt32(TifTags(256).Values(0))
                .Height = Convert.ToInt32(TifTags(257).Values(0))
            Catch ex As Exception
            End Try

            Try
                ' The string key is converted to the Integer tag number that Item expects.
                TempImgFlDirTag = TifTags("33550")
                .XResolution = Convert.ToDouble(TempImgFlDirTag.Values(0))
                .YResolution = Convert.ToDouble(TempImgFlDirTag.Values(1))
            Catch ex As Exception
                MessageBox.Show("Tif File is not Geo-Referenced, No Resolution Tag", "No Resolution Tag")
            End Try

            Try
                TempImgFlDirTag = TifTags("33922")
                .UpperLeftX = Convert.ToDouble(TempImgFlDirTag.Values(3))
                .UpperLeftY = Convert.ToDouble(TempImgFlDirTag.Values(4))
                'Set the Lower Right Coordinates
                'These values are defined as Lower Right of the Lower Right Pixel
                'not the upper Left of the Lower Right Pixel
                'For GK_Raster Layers Lower Right Coords are the upper left of the lower right pixel
                .LowerRightY = .UpperLeftY - .Height * .YResolution
                .LowerRightX = .UpperLeftX + .Width * .XResolution
            Catch ex As Exception
            End Try

            Try
                TempImgFlDirTag = TifTags("34735")
                Dim SearchBlock As Object
                SearchBlock = Convert.ToUInt16(3072)
                Dim TempInt As Integer = 0
                Dim CurrentProj As UInt32
                ' Same search as in ReadGeoTifTags: the short three places after the last 3072 in
                ' the list becomes the code.
                For Each nextProj As Object In TempImgFlDirTag.Values
                    If nextProj = SearchBlock Then
                        'read the PCS Code
                        CurrentProj = CType(TempImgFlDirTag.Values(TempInt + 3), UInt32)
                    End If
                    TempInt = TempInt + 1
                Next
                Dim CurrentProjStr As String = CurrentProj.ToString
                ' There is no five-digit test here. When no code was found, "0" fails in the first
                ' Substring and neither field changes. A four-digit code sets PCSType from its
                ' first three digits and then fails before UTMZone is set.
                .PCSType = Convert.ToInt64(CurrentProjStr.Substring(0, 3)) * 100
                .UTMZone = Convert.ToInt32(CurrentProjStr.Substring(3, 2))
            Catch ex As Exception
            End Try

        End With
    End Sub
#End Region
    ''' <summary>
    ''' Reads the eight-byte TIFF header: two bytes of byte order, a two-byte magic number, and the
    ''' four-byte offset of the first image directory.
    ''' </summary>
    Public Class ImageFileHeader
        Private m_ByteOrder As String
        Private m_MagicNumber As Int16
        Private m_OffsetToFirstIFD As Int32
        Private IByteOrd As Boolean
        Public Sub ReadHeader(ByVal TIFReader As IO.BinaryReader)
            Dim ASel As New System.Text.ASCIIEncoding
            'Get the Byte Order
            Dim TempBArray As Byte() = TIFReader.ReadBytes(2)
            m_ByteOrder = ASel.GetString(TempBArray)
            ' "II" marks little-endian data and "MM" big-endian data. Any other pair leaves
            ' IByteOrd at its earlier value.
            If m_ByteOrder = "II" Then
                IByteOrd = True
            ElseIf m_ByteOrder = "MM" Then
                IByteOrd = False
            End If

            'Get the Magic Number
            m_MagicNumber = TIFReader.ReadInt16

            'Get the offset to the first Image File Directory
            m_OffsetToFirstIFD = TIFReader.ReadInt32

            ' BinaryReader always reads little-endian, so for a big-endian file the offset and the
            ' magic number are reversed here.
            If IByteOrd = False Then
                m_OffsetToFirstIFD = CommonFunctions.SwapInt32(m_OffsetToFirstIFD)
            End If
            If IByteOrd = False Then
                m_MagicNumber = CommonFunctions.SwapInt16(m_MagicNumber)
            End If
        End Sub
        Public Property IByteOrder() As Boolean
            Get
                Return IByteOrd
            End Get
            Set(ByVal value As Boolean)
                IByteOrd = value
            End Set
        End Property
        Public Property ByteOrder() As String
            Get
                Return m_ByteOrder
            End Get
            Set(ByVal value As String)
                m_ByteOrder = value
            End Set
        End Property
        Public Property MagicNumber() As String
            'equal to 42 for the TIF file format
            'returns a string
            Get
                Return m_MagicNumber.ToString
            End Get
            Set(ByVal value As String)
                m_MagicNumber = CType(value, Int16)
            End Set
        End Property
        Public Property OffsetToFirstIFD() As Int32
            Get
                Return m_OffsetToFirstIFD
            End Get
            Set(ByVal value As Int32)
                m_OffsetToFirstIFD = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Dictionary of TIFF tags keyed by tag number, filled from one image directory by
    ''' ReadIMGFileDirs. Most interface members pass straight through to the inner Dictionary. The
    ''' default Item, however, returns Nothing for an absent key instead of throwing, which callers
    ''' rely on when they test a tag with Is Nothing.
    ''' </summary>
    Public Class ImgFileDirectory
        Implements IDictionary(Of Int32, TifTag)
        ''' <summary>
        ''' The inner store behind every IDictionary member of this class.
        ''' </summary>
        Dim TifTags As New Dictionary(Of Int32, TifTag)
        ''' <summary>
        ''' Byte-order flag copied from the header before parsing; True means little-endian.
        ''' </summary>
        Private IByteOrd As Boolean
        Public Property IByteOrder() As Boolean
            Get
                Return IByteOrd
            End Get
            Set(ByVal value As Boolean)
                IByteOrd = value
            End Set
        End Property
        ''' <summary>
        ''' Reads only the first image directory: its entry count, then each 12-byte entry of tag
        ''' number, field type, value count and value or offset. For each entry it builds a typed
        ''' tag object that loads its own values. The pointer to a following directory is not read.
        ''' </summary>
        Public Sub ReadIMGFileDirs(ByVal br As IO.BinaryReader, ByVal PointerToFirstIFD As Int32)
            'Seek to the the PointerToFirstIFD in stream
            Dim IFDCntr As Int32
            Dim TagID As Int32
            Dim DirTagCnt As Int16
            Dim ValCount As Int32
            Dim IFDOffset As Int64
            Dim Cnt As Integer
            Dim TempTag As TifTag = Nothing

            ' The seek happens before the range test; a pointer past the end of the file only
            ' produces the message below.
            br.BaseStream.Seek(Convert.ToInt64(PointerToFirstIFD), IO.SeekOrigin.Begin)
            If PointerToFirstIFD < br.BaseStream.Length Then

                'Get the number of directory entries
                DirTagCnt = br.ReadInt16
                ' The entry count is a 16-bit field, reversed for big-endian files like every
                ' field below.
                If IByteOrd = False Then
                    DirTagCnt = CommonFunctions.SwapInt16(DirTagCnt)
                End If

                'Loop to read each tag from the file
                For Cnt = 1 To DirTagCnt

                    'Get the Tag IDs
                    Dim SUInt As UInt16
                    Dim LUnit As UInteger

                    SUInt = br.ReadUInt16
                    If IByteOrd = False Then
                        SUInt = SwapUInt16(SUInt)
                    End If
                    TagID = Convert.ToInt32(SUInt)

                    'Get the Tag Types
                    SUInt = br.ReadUInt16
                    If IByteOrd = False Then
                        SUInt = SwapUInt16(SUInt)
                    End If
                    Dim IFDType As Int32 = Convert.ToInt32(SUInt)

                    ' The count is the number of values, not of bytes.
                    LUnit = br.ReadUInt32()
                    If IByteOrd = False Then
                        LUnit = SwapUInt32(LUnit)
                    End If
                    ValCount = Convert.ToInt32(LUnit)

                    ' The last four bytes are either an offset to the values or the values
                    ' themselves when they fit in four bytes; each tag class decides which.
                    LUnit = br.ReadUInt32()
                    If IByteOrd = False Then
                        LUnit = SwapUInt32(LUnit)
                    End If
                    IFDOffset = Convert.ToInt64(LUnit)

                    Dim TagType As Int16 = Convert.ToInt16(IFDType)
                    ' Field types: 1 byte, 2 ASCII, 3 short, 4 long, 5 rational, 11 float, 12
                    ' double. Each tag class reads its values at once and restores the stream
                    ' position, so the next entry is read in sequence.
                    Select Case TagType
                        Case Is = 1
                            TempTag = New ByteTag()
                            TempTag.TagNum = TagID
                            TempTag.IFDType = TagType
                            TempTag.ValCount = ValCount
                            TempTag.IFDOffset = IFDOffset
                            TempTag.ReadVals(br, Me.IByteOrd)
                        Case Is = 2
                            TempTag = New AsciiTag
                            TempTag.TagNum = TagID
                            TempTag.IFDType = TagType
                            TempTag.ValCount = ValCount
                            TempTag.IFDOffset = IFDOffset
                            TempTag.ReadVals(br, IByteOrd)
                        Case Is = 3
                            TempTag = New ShortTag
                            TempTag.TagNum = TagID
                            TempTag.IFDType = TagType
                            TempTag.ValCount = ValCount
                            TempTag.IFDOffset = IFDOffset
                            TempTag.ReadVals(br, IByteOrd)
                        Case Is = 4
                            TempTag = New UInt32Tag
                            TempTag.TagNum = TagID
                            TempTag.IFDType = TagType
                            TempTag.ValCount = ValCount
                            TempTag.IFDOffset = IFDOffset
                            TempTag.ReadVals(br, IByteOrd)
                        Case Is = 5
                            TempTag = New RationalTag
                            TempTag.TagNum = TagID
                            TempTag.IFDType = TagType
                            TempTag.ValCount = ValCount
                            TempTag.IFDOffset = IFDOffset
                            TempTag.ReadVals(br, IByteOrd)
                        Case Is = 11
                            TempTag = New SingleTag
                            TempTag.TagNum = TagID
                            TempTag.IFDType = TagType
                            TempTag.ValCount = ValCount
                            TempTag.IFDOffset = IFDOffset
                            TempTag.ReadVals(br, IByteOrd)
                        Case Is = 12
                            TempTag = New DoubleTag
                            TempTag.TagNum = TagID
                            TempTag.IFDType = TagType
                            TempTag.ValCount = ValCount
                            TempTag.IFDOffset = IFDOffset
                            TempTag.ReadVals(br, IByteOrd)
                    End Select

                    ' Adding a tag number that is already present throws, and the Catch keeps the
                    ' first entry. GetTagName returns Nothing for numbers it does not list, and
                    ' that Nothing is stored as the name.
                    Try
                        TempTag.TagName = GetTagName(TagID)
                        TifTags.Add(TagID, TempTag)
                    Catch ex As Exception
                    End Try
                Next Cnt
            Else 'If PointerToFirstIFD is invalid then
                MessageBox.Show("Invalid TIF File")
            End If 'If PointerToFirstIFD is Valid then
        End Sub
        ''' <summary>
        ''' Names of the baseline and GeoTIFF tags this reader knows. They serve only as TagName
        ''' labels; every lookup goes by number.
        ''' </summary>
        Private Function GetTagName(ByVal Num As Int32) As String
            Select Case Num
                Case Is = 254
                    Return "NewSubFileType"
                Case Is = 255
                    Return "SubFileType"
                Case Is = 256
                    Return "ImageWidth"
                Case Is = 257
                    Return "ImageHeight"
                Case Is = 258
                    Return "BitsPerSample"
                Case Is = 259
                    Return "Compression"
                Case Is = 262
                    Return "PhotometricInterpretation"
                Case Is = 263
                    Return "Thresholding"
                Case Is = 264
                    Return "CellWidth"
                Case Is = 265
                    Return "CellHeight"
                Case Is = 266
                    Return "FillOrder"
                Case Is = 269
                    Return "DocumentName"
                Case Is = 270
                    Return "ImageDescription"
                Case Is = 271
                    Return "Make"
                Case Is = 272
                    Return "Model"
                Case Is = 273
                    Return "StripOffsets"
                Case Is = 274
                    Return "Orientation"
                Case Is = 277
                    Return "SamplesPerPixel"
                Case Is = 278
                    Return "RowsPerStrip"
                Case Is = 279
                    Return "StripByteCounts"
                Case Is = 280
                    Return "MinSampleValue"
                Case Is = 281
                    Return "MaxSampleValue"
                Case Is = 282
                    Return "XResolution"
                Case Is = 283
                    Return "YResolution"
                Case Is = 284
                    Return "PlanarConfiguration"
                Case Is = 285
                    Return "PageName"
                Case Is = 286
                    Return "XPosition"
                Case Is = 287
                    Return "YPosition"
                Case Is = 288
                    Return "FreeOffsets"
                Case Is = 289
                    Return "FreeByteCounts"
                Case Is = 290
                    Return "GrayResponseUnit"
                Case Is = 291
                    Return "GrayResponseCurve"
                Case Is = 292
                    Return "Group3Options"
                Case Is = 293
                    Return "Group4Options"
                Case Is = 296
                    Return "ResolutionUnit"
                Case Is = 297
                    Return "PageNumber"
                Case Is = 300
                    Return "ColorResponseUnit"
                Case Is = 301
                    Return "TransferFunction"
                Case Is = 305
                    Return "Software"
                Case Is = 306
                    Return "DateTime"
                Case Is = 315
                    Return "Artist"
                Case Is = 316
                    Return "HostComputer"
                Case Is = 317
                    Return "Predictor"
                Case Is = 318
                    Return "WhitePoint"
                Case Is = 319
                    Return "PrimaryChromacities"
                Case Is = 320
                    Return "ColorMap"
                Case Is = 322
                    Return "TileWidth"
                Case Is = 323
                    Return "TileLength"
                Case Is = 324
                    Return "TileOffsets"
                Case Is = 325
                    Return "TileByteCounts"
                Case Is = 33922
                    Return "ModelTiepointTag"
                Case Is = 33550
                    Return "ModelPixelScaleTag"
                Case Is = 34735
                    Return "GeoKeyDirectoryTag"
                Case Else
                    Return Nothing
            End Select

        End Function
        ''' <summary>
        ''' Base of the typed tag classes: the entry fields from the directory plus Values, an
        ''' Object array that ReadVals fills. Callers unbox Values with Convert, so the element type
        ''' differs by field type.
        ''' </summary>
        Public MustInherit Class TifTag
            Private m_TagName As String
            Public Overridable Property TagName() As String
                Get
                    Return m_TagName
                End Get
                Set(ByVal value As String)
                    m_TagName = value
                End Set
            End Property
            Private m_TagNum As Int32
            Public Overridable Property TagNum() As Int32
                Get
                    Return m_TagNum
                End Get
                Set(ByVal value As Int32)
                    m_TagNum = value
                End Set
            End Property
            Dim m_IFDType As Int16
            Public Overridable Property IFDType() As Int16
                Get
                    Return m_IFDType
                End Get
                Set(ByVal value As Int16)
                    m_IFDType = value
                End Set
            End Property
            Private m_IFDOffset As Int64
            Public Overridable Property IFDOffset() As Int64
                Get
                    Return m_IFDOffset
                End Get
                Set(ByVal value As Int64)
                    m_IFDOffset = value
                End Set
            End Property
            Private m_ValCount As Int32
            Public Overridable Property ValCount() As Int32
                Get
                    Return m_ValCount
                End Get
                Set(ByVal value As Int32)
                    m_ValCount = value
                End Set
            End Property
            ''' <summary>
            ''' Values holds one element per value, or two per rational (numerator, denominator), or
            ''' a single element with the raw four-byte field when the values were stored inline.
            ''' </summary>
            Private m_Values As Object()
            Public Overridable Property Values() As Object()
                Get
                    Return m_Values
                End Get
                Set(ByVal value As Object())
                    m_Values = value
                End Set
            End Property
            Public MustOverride Sub ReadVals(ByVal br As IO.BinaryReader, ByVal IByteOrder As Boolean)
            Public MustOverride Sub WriteTag(ByVal bw As IO.BinaryWriter)
        End Class
        Private Class ByteTag
            Inherits TifTag
            Public Overrides Sub ReadVals(ByVal br As IO.BinaryReader, ByVal IByteOrder As Boolean)
                Dim VCount As Integer
                Dim CurPos As Long
                Try
                    'Save the Current Position
                    CurPos = br.BaseStream.Position
                    ' Up to four bytes fit in the offset field and stay packed there; longer byte
                    ' lists are read from the offset.
                    If ValCount * 1 > 4 Then
                        EnsureInStream(br, IFDOffset, ValCount, 1)
                        br.BaseStream.Position = Convert.ToInt64(IFDOffset)
                        ReDim Values(ValCount - 1)
                        For VCount = 0 To ValCount - 1
                            Values(VCount) = br.ReadByte
                        Next
                        br.BaseStream.Position = CurPos
                    Else 'Read a Single value from the Offset Field
                        ReDim Values(0)
                        ' Values(0) is the whole four-byte field; a single byte value of 7 in a
                        ' little-endian file comes out as 7.
                        Values(0) = IFDOffset
                    End If
                Catch ex As Exception
                    ' The error is shown and the stream position restored, so parsing goes on with
                    ' Values filled as far as the read got.
                    MessageBox.Show(ex.Message)
                    'goto the Current Position
                    br.BaseStream.Position = CurPos
                End Try
            End Sub
            Public Overrides Sub WriteTag(ByVal bw As System.IO.BinaryWriter)

            End Sub
        End Class
        Private Class AsciiTag
            Inherits TifTag
            Dim t() As Byte


            ''' <summary>
            ''' Reads ValCount bytes at IFDOffset whenever that offset lies inside the stream, and
            ''' decodes them as ASCII with the terminator included. Otherwise Values(0) stays
            ''' Nothing.
            ''' </summary>
            Public Overrides Sub ReadVals(ByVal br As IO.BinaryReader, ByVal IByteOrder As Boolean)
                Dim ASel As New System.Text.ASCIIEncoding
                ReDim Values(0)
                Dim VCount As Integer
                Dim CurPos As Long
                Try
                    'Save the Current Position
                    CurPos = br.BaseStream.Position
                    If Me.IFDOffset < br.BaseStream.Length Then
                        EnsureInStream(br, IFDOffset, ValCount, 1)
                        ReDim t(ValCount - 1)
                        br.BaseStream.Position = Convert.ToInt64(IFDOffset)
                        For VCount = 0 To ValCount - 1
                            t(VCount) = br.ReadByte
                        Next
                        br.BaseStream.Position = CurPos
                        Values(0) = ASel.GetString(t)
                    End If
                Catch ex As Exception
                    br.BaseStream.Position = CurPos
                    MessageBox.Show(ex.Message)

                End Try
            End Sub
            Public Overrides Sub WriteTag(ByVal bw As System.IO.BinaryWriter)

            End Sub
        End Class
        Private Class ShortTag
            Inherits TifTag
            Private Function SwapUInt16(ByVal IntIn As UInt16) As UInt16
                Dim OutVal As UInt16
                Dim b(1) As Byte
                b = BitConverter.GetBytes(IntIn)
                Array.Reverse(b)
                OutVal = BitConverter.ToUInt16(b, 0)
                Return OutVal
            End Function
            Public Overrides Sub ReadVals(ByVal br As IO.BinaryReader, ByVal IByteOrder As Boolean)
                Dim VCount As Integer
                Dim CurPos As Long
                Dim s As Int16
                'Save the Current Position
                CurPos = br.BaseStream.Position
                'If the Values are able to fit in the offset field then
                'the parser will leave the count field with the Length Value
                'but the offset value holds the actual Values and not an offset to the values
                'For the number of Values given in the count
                If ValCount * 2 > 4 Then
                    ' EnsureInStream throws before any seek when the values would run past the end
                    ' of the stream. ShortTag has no handler, so that exception propagates out of
                    ' ReadIMGFileDirs.
                    EnsureInStream(br, IFDOffset, ValCount, 2)
                    br.BaseStream.Position = Convert.ToInt64(IFDOffset)
                    ReDim Values(ValCount - 1)
                    For VCount = 0 To ValCount - 1
                        ' Values are stored as Int16, so anything above 32767 appears negative.
                        s = br.ReadInt16
                        If IByteOrder = False Then
                            s = CommonFunctions.SwapInt16(s)
                        End If
                        Values(VCount) = s
                    Next
                    br.BaseStream.Position = CurPos
                Else
                    ' A count of 2 keeps both shorts packed in one value: 16 and 16 in a
                    ' little-endian file give 16 + 16 × 65536 = 1048592.
                    ReDim Values(0)
                    Values(0) = IFDOffset
                End If
            End Sub
            Public Overrides Sub WriteTag(ByVal bw As System.IO.BinaryWriter)

            End Sub
        End Class
        ''' <summary>
        ''' Reads 32-bit unsigned values in the same way as UInt32Tag.
        ''' </summary>
        Private Class IntegerTag
            Inherits TifTag
            Private Function SwapUInt32(ByVal IntIn As UInt32) As UInt32
                Dim OutVal As UInt32
                Dim b(3) As Byte
                b = BitConverter.GetBytes(IntIn)
                Array.Reverse(b)
                OutVal = BitConverter.ToUInt32(b, 0)
                Return OutVal
            End Function
            Public Overrides Sub ReadVals(ByVal br As IO.BinaryReader, ByVal IByteOrder As Boolean)
                Dim VCount As Integer
                Dim CurPos As Long
                Dim i As UInt32
                'Save the Current Position
                CurPos = br.BaseStream.Position
                ' Only a count of one is kept inline, because one long fills the four-byte field.
                If ValCount > 1 Then
                    EnsureInStream(br, IFDOffset, ValCount, 4)
                    br.BaseStream.Position = Convert.ToInt64(IFDOffset)
                    ReDim Values(ValCount - 1)
                    For VCount = 0 To ValCount - 1
                        i = br.ReadUInt32
                        If IByteOrder = False Then
                            i = SwapUInt32(i)
                        End If
                        Values(VCount) = i
                    Next
                    br.BaseStream.Position = CurPos
                Else
                    ReDim Values(0)
                    Values(0) = IFDOffset
                End If
            End Sub
            Public Overrides Sub WriteTag(ByVal bw As System.IO.BinaryWriter)

            End Sub
        End Class
        ''' <summary>
        ''' Holds long fields, such as the strip and tile offsets the renderers seek to. The offset
        ''' of a single strip stays inline as Values(0).
        ''' </summary>
        Private Class UInt32Tag
            Inherits TifTag
            Private Function SwapUInt32(ByVal IntIn As UInt32) As UInt32
                Dim OutVal As UInt32
                Dim b(3) As Byte
                b = BitConverter.GetBytes(IntIn)
                Array.Reverse(b)
                OutVal = BitConverter.ToUInt32(b, 0)
                Return OutVal
            End Function
            Public Overrides Sub ReadVals(ByVal br As IO.BinaryReader, ByVal IByteOrder As Boolean)
                Dim VCount As Integer
                Dim CurPos As Long
                Dim i As UInt32
                'Save the Current Position
                CurPos = br.BaseStream.Position
                If ValCount > 1 Then
                    EnsureInStream(br, IFDOffset, ValCount, 4)
                    br.BaseStream.Position = Convert.ToInt64(IFDOffset)
                    ReDim Values(ValCount - 1)
                    For VCount = 0 To ValCount - 1
                        i = br.ReadUInt32
                        If IByteOrder = False Then
                            i = SwapUInt32(i)
                        End If
                        ' Stored as boxed UInt32; the renderers convert them with Convert.ToInt64
                        ' or CInt.
                        Values(VCount) = i
                    Next
                    br.BaseStream.Position = CurPos
                Else
                    ReDim Values(0)
                    Values(0) = IFDOffset
                End If
            End Sub
            Public Overrides Sub WriteTag(ByVal bw As System.IO.BinaryWriter)

            End Sub
        End Class
        ''' <summary>
        ''' Reads 8-byte signed integers from the offset when the count is above one.
        ''' </summary>
        Private Class SystemLong
            Inherits TifTag
            Public Overrides Sub ReadVals(ByVal br As IO.BinaryReader, ByVal IByteOrder As Boolean)
                Dim VCount As Integer
                Dim CurPos As Long
                Dim i As Int64
                'Save the Current Position
                CurPos = br.BaseStream.Position
                If ValCount > 1 Then
                    EnsureInStream(br, IFDOffset, ValCount, 8)
                    br.BaseStream.Position = Convert.ToInt64(IFDOffset)
                    ReDim Values(ValCount - 1)
                    For VCount = 0 To ValCount - 1
                        i = br.ReadInt64
                        If IByteOrder = False Then
                            i = CommonFunctions.SwapLong(i)
                        End If
                        Values(VCount) = i
                    Next
                    br.BaseStream.Position = CurPos
                Else
                    ReDim Values(0)
                    Values(0) = IFDOffset
                End If
            End Sub
            Public Overrides Sub WriteTag(ByVal bw As System.IO.BinaryWriter)

            End Sub
        End Class
        ''' <summary>
        ''' Rationals never fit in four bytes, so they are always read from the offset. Each one
        ''' gives two Int32 entries, numerator then denominator, so 72/1 becomes 72 and 1.
        ''' </summary>
        Private Class RationalTag
            Inherits TifTag
            Public Overrides Sub ReadVals(ByVal br As IO.BinaryReader, ByVal IByteOrder As Boolean)
                ' Throws before any read when 8 × count bytes from the offset would pass the end
                ' of the stream.
                EnsureInStream(br, IFDOffset, ValCount, 8)
                ReDim Values(ValCount * 2 - 1)
                Dim VCount As Integer
                Dim CurPos As Long
                Dim a As Int32
                Dim b As Int32
                'Save the Current Position
                CurPos = br.BaseStream.Position
                br.BaseStream.Position = Convert.ToInt64(IFDOffset)
                For VCount = 0 To ValCount * 2 - 1 Step 2
                    a = br.ReadInt32
                    b = br.ReadInt32
                    If IByteOrder = False Then
                        a = CommonFunctions.SwapInt32(a)
                    End If
                    If IByteOrder = False Then
                        b = CommonFunctions.SwapInt32(b)
                    End If
                    Values(VCount) = a
                    Values(VCount + 1) = b
                Next
                br.BaseStream.Position = CurPos
            End Sub
            Public Overrides Sub WriteTag(ByVal bw As System.IO.BinaryWriter)

            End Sub
        End Class
        ''' <summary>
        ''' A count above one is read as floats. A single float is left as the raw four-byte field
        ''' in Values(0) and is not converted.
        ''' </summary>
        Private Class SingleTag
            Inherits TifTag
            Public Overrides Sub ReadVals(ByVal br As IO.BinaryReader, ByVal IByteOrder As Boolean)
                Dim VCount As Integer
                Dim CurPos As Long
                Dim r As Single
                'Save the Current Position
                CurPos = br.BaseStream.Position
                If ValCount > 1 Then
                    EnsureInStream(br, IFDOffset, ValCount, 4)
                    br.BaseStream.Position = Convert.ToInt64(IFDOffset)
                    ReDim Values(ValCount - 1)
                    For VCount = 0 To ValCount - 1
                        r = br.ReadSingle
                        If IByteOrder = False Then
                            r = CommonFunctions.SwapSingle(r)
                        End If
                        Values(VCount) = r
                    Next
                    br.BaseStream.Position = CurPos
                Else
                    ReDim Values(0)
                    Values(0) = IFDOffset
                End If
            End Sub
            Public Overrides Sub WriteTag(ByVal bw As System.IO.BinaryWriter)

            End Sub
        End Class
        ''' <summary>
        ''' Doubles are always read from the offset. The pixel scale and tie-point values that
        ''' ReadGeoTifTags uses come through here.
        ''' </summary>
        Private Class DoubleTag
            Inherits TifTag
            Public Overrides Sub ReadVals(ByVal br As IO.BinaryReader, ByVal IByteOrder As Boolean)
                EnsureInStream(br, IFDOffset, ValCount, 8)
                ReDim Values(ValCount - 1)
                Dim VCount As Integer
                Dim CurPos As Long
                Dim d As Double
                'Save the Current Position
                CurPos = br.BaseStream.Position
                br.BaseStream.Position = Convert.ToInt64(IFDOffset)
                For VCount = 0 To ValCount - 1
                    d = br.ReadDouble
                    If IByteOrder = False Then
                        d = CommonFunctions.SwapDouble(d)
                    End If
                    Values(VCount) = d
                Next
                br.BaseStream.Position = CurPos
            End Sub
            Public Overrides Sub WriteTag(ByVal bw As System.IO.BinaryWriter)

            End Sub
        End Class

        ''' <summary>
        ''' Adds by key; the tag number inside the value is not checked against that key.
        ''' </summary>
        Public Sub Add(ByVal item As System.Collections.Generic.KeyValuePair(Of Integer, TifTag)) Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of Integer, TifTag)).Add
            TifTags.Add(item.Key, item.Value)
        End Sub

        Public Sub Clear() Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of Integer, TifTag)).Clear
            TifTags.Clear()
        End Sub

        ''' <summary>
        ''' Matches on the key only; the tag object in item is not compared.
        ''' </summary>
        Public Function Contains(ByVal item As System.Collections.Generic.KeyValuePair(Of Integer, TifTag)) As Boolean Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of Integer, TifTag)).Contains

            Return TifTags.ContainsKey(item.Key)

        End Function

        Public Sub CopyTo(ByVal array() As System.Collections.Generic.KeyValuePair(Of Integer, TifTag), ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of Integer, TifTag)).CopyTo

        End Sub

        Public ReadOnly Property Count() As Integer Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of Integer, TifTag)).Count
            Get
                Return TifTags.Count
            End Get
        End Property

        Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of Integer, TifTag)).IsReadOnly
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Removes by key, whatever tag is stored under it.
        ''' </summary>
        Public Function Remove(ByVal item As System.Collections.Generic.KeyValuePair(Of Integer, TifTag)) As Boolean Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of Integer, TifTag)).Remove
            Return TifTags.Remove(item.Key)
        End Function

        Public Sub Add(ByVal key As Integer, ByVal value As TifTag) Implements System.Collections.Generic.IDictionary(Of Integer, TifTag).Add
            TifTags.Add(key, value)
        End Sub

        ''' <summary>
        ''' The check that callers make before touching Values of an optional tag.
        ''' </summary>
        Public Function ContainsKey(ByVal key As Integer) As Boolean Implements System.Collections.Generic.IDictionary(Of Integer, TifTag).ContainsKey
            Return TifTags.ContainsKey(key)
        End Function

        ''' <summary>
        ''' The getter returns Nothing for an absent key, so TifTags(n).Values on a missing tag
        ''' raises a NullReferenceException at the caller. The setter adds or replaces.
        ''' </summary>
        Default Public Property Item(ByVal key As Integer) As TifTag Implements System.Collections.Generic.IDictionary(Of Integer, TifTag).Item
            Get
                If TifTags.ContainsKey(key) = True Then
                    Return TifTags(key)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As TifTag)
                TifTags.Item(key) = value
            End Set
        End Property

        Public ReadOnly Property Keys() As System.Collections.Generic.ICollection(Of Integer) Implements System.Collections.Generic.IDictionary(Of Integer, TifTag).Keys
            Get
                Return TifTags.Keys
            End Get
        End Property

        Public Function Remove1(ByVal key As Integer) As Boolean Implements System.Collections.Generic.IDictionary(Of Integer, TifTag).Remove
            Return TifTags.Remove(key)
        End Function

        Public Function TryGetValue(ByVal key As Integer, ByRef value As TifTag) As Boolean Implements System.Collections.Generic.IDictionary(Of Integer, TifTag).TryGetValue

            Return TifTags.TryGetValue(key, value)
        End Function

        Public ReadOnly Property Values() As System.Collections.Generic.ICollection(Of TifTag) Implements System.Collections.Generic.IDictionary(Of Integer, TifTag).Values
            Get
                Return TifTags.Values
            End Get
        End Property

        Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of System.Collections.Generic.KeyValuePair(Of Integer, TifTag)) Implements System.Collections.Generic.IEnumerable(Of System.Collections.Generic.KeyValuePair(Of Integer, TifTag)).GetEnumerator
            Return TifTags.GetEnumerator
        End Function

        Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return TifTags.GetEnumerator
        End Function
        ''' <summary>
        ''' Reverses the two bytes: 0x0102 becomes 0x0201.
        ''' </summary>
        Private Function SwapUInt16(ByVal IntIn As UInt16) As UInt16
            Dim OutVal As UInt16
            Dim b(1) As Byte
            b = BitConverter.GetBytes(IntIn)
            Array.Reverse(b)
            OutVal = BitConverter.ToUInt16(b, 0)
            Return OutVal
        End Function
        ''' <summary>
        ''' Reverses all four bytes: 0x01020304 becomes 0x04030201.
        ''' </summary>
        Private Function SwapUInt32(ByVal IntIn As UInt32) As UInt32
            Dim OutVal As UInt32
            Dim b(3) As Byte
            b = BitConverter.GetBytes(IntIn)
            Array.Reverse(b)
            OutVal = BitConverter.ToUInt32(b, 0)
            Return OutVal
        End Function
        ''' <summary>
        ''' Throws EndOfStreamException when Count items of ItemSize bytes starting at Offset would
        ''' pass the end of the stream; 10 doubles at offset 1000 need 1080 bytes. The Long
        ''' arithmetic keeps the product from overflowing an Int32.
        ''' </summary>
        Private Shared Sub EnsureInStream(ByVal br As IO.BinaryReader, ByVal Offset As Int64, ByVal Count As Int32, ByVal ItemSize As Int32)
            If Offset < 0 OrElse Count < 0 OrElse Offset + CLng(Count) * ItemSize > br.BaseStream.Length Then
                Throw New IO.EndOfStreamException()
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Summary of one TIFF returned by GetTifInfo. A default instance, with BandCount 0, stands for
    ''' a missing file.
    ''' </summary>
    Public Structure TifInfo
        Dim UpperLeftX As Double
        Dim UpperLeftY As Double
        Dim LowerRightX As Double
        Dim LowerRightY As Double

        Dim Width As Int32
        Dim Height As Int32

        Dim XResolution As Double
        Dim YResolution As Double

        ''' <summary>
        ''' These come from the five-digit split in ReadGeoTifTags and stay unset when the GeoKey
        ''' code has another length.
        ''' </summary>
        Dim PCSType As Int32
        Dim UTMZone As Int32

        ''' <summary>
        ''' Only the first BitsPerSample entry is stored here.
        ''' </summary>
        Dim BitDepth As Int32
        Dim BandCount As Int32
        Dim Compression As Int32
        Dim PhotoInterp As Int32
    End Structure

End Class
End Namespace
