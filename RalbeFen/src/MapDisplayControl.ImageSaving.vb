' Writes raster layers held in RasterCollection out to files. The formats are TIFF or BMP images
' with world files, GeoTIFFs built through GDAL from a temporary image, Surfer grids, a
' band-interleaved binary float grid, and lists of WKT cell polygons with rates for each band.
' Most saves show the shared SaveFileDlg when the file name is the "NotSet" default and otherwise
' use the name given. They then look the layer up by name, write the image or grid plus a sidecar
' world file, and raise LayerAdded. Option Compare Text makes string comparisons here
' case-insensitive, so "notset" also opens the dialog.
Option Compare Text

Imports System.IO
Imports System.Drawing.Imaging

Partial Public Class MapDisplayControl
    Inherits System.Windows.Forms.UserControl

#Region "Members"

#End Region
#Region "Events"

#End Region

    ''' <summary>
    ''' Save the Current Image in the ImageWindow Window as a "World Tif" TIFW
    ''' </summary>
    ''' <param name="LayerName"></param>
    ''' <param name="OutFileName"></param>
    ''' <remarks></remarks>

    Public Sub SaveImageAsTIFW(ByVal LayerName As String, Optional ByVal OutFileName As String = "NotSet", Optional ByVal Folder As String = Nothing, Optional ByVal srcRaster As String = Nothing)

        ' Saves the named layer's bitmap as an uncompressed TIFF plus a ".tfw" world file from
        ' CreateWorldFile24, then raises LayerAdded with the TIFF path. With the "NotSet" default
        ' the user picks the path in SaveFileDlg, which starts in Folder when given and otherwise
        ' in the layer's own directory. Any other OutFileName is written directly. srcRaster, when
        ' given, selects which layer's bitmap is saved, but only on the dialog path; the direct
        ' path looks up LayerName.
        Dim OutFile As String

        ' The new instance is replaced by the RasterCollection lookup; a name not found leaves lyr
        ' Nothing, and the save is then skipped without any message.
        Dim lyr As New GK_RasterLayer

        If OutFileName = "NotSet" Then
            '===================
            With SaveFileDlg
                .Filter = "TIF Files (*.tif)|*.tif"
                .FilterIndex = 0
                .Title = "Create a TIF File"
                .OverwritePrompt = True
                If Folder IsNot Nothing Then
                    .InitialDirectory = Folder
                Else
                    .InitialDirectory = Path.GetDirectoryName(LayerName)
                End If

                ' ChangeExtension keeps the layer's folder and base name, so a layer named
                ' "soil.grd" proposes "soil.tif".
                .FileName = Path.ChangeExtension(LayerName, ".tif")
            End With
            Dim Result As DialogResult = SaveFileDlg.ShowDialog()

            Dim WorldFileMaker As New WorldFileSubs
            ' The file name is read before the result is checked, but it is used only when the
            ' user pressed OK; Cancel writes nothing and raises no event.
            OutFile = SaveFileDlg.FileName
            If Result = Windows.Forms.DialogResult.OK Then
                If srcRaster IsNot Nothing Then 'Ensure that we find the layer to save Image for
                    lyr = RasterCollection.Item(srcRaster)
                Else
                    lyr = RasterCollection.Item(LayerName)
                End If
                If lyr Is Nothing = False Then
                    Dim Encoder As System.Drawing.Imaging.Encoder
                    Dim Params As EncoderParameters
                    Dim EncoderInfo As ImageCodecInfo
                    Dim Param As EncoderParameter = Nothing

                    EncoderInfo = GetEncoderInfo("image/tiff")
                    Encoder = System.Drawing.Imaging.Encoder.ColorDepth
                    ' Params has a single slot on this path, so the value stored in slot 0 last,
                    ' the no-compression parameter set below, is what the TIFF encoder receives.
                    Params = New EncoderParameters(1)

                    Select Case lyr.emBitmap.PixelFormat
                        Case PixelFormat.Format24bppRgb
                            Params.Param(0) = Param
                            Param = New EncoderParameter(Encoder, 24)

                        Case PixelFormat.Format32bppRgb
                            Params.Param(0) = Param
                            Param = New EncoderParameter(Encoder, 32)
                        Case PixelFormat.Format32bppArgb
                            Params.Param(0) = Param
                            Param = New EncoderParameter(Encoder, 32)
                    End Select
                    Encoder = System.Drawing.Imaging.Encoder.Compression
                    Param = New EncoderParameter(Encoder, CLng(EncoderValue.CompressionNone))
                    Params.Param(0) = Param
                    lyr.emBitmap.Save(OutFile, EncoderInfo, Params)

                    ' When the first three BandOrder entries sum to zero, they are set to 0, 1, 2
                    ' and labelled RED, GREEN and BLUE, so the world file carries a band
                    ' description. BandData is created only when absent; an existing array is
                    ' relabelled in place.
                    If lyr.BandOrder(0) + lyr.BandOrder(1) + lyr.BandOrder(2) = 0 Then
                        lyr.BandOrder(0) = 0
                        lyr.BandOrder(1) = 1
                        lyr.BandOrder(2) = 2
                        If lyr.BandData Is Nothing Then
                            ReDim lyr.BandData(2)
                        End If
                        lyr.BandData(0) = "RED"
                        lyr.BandData(1) = "GREEN"
                        lyr.BandData(2) = "BLUE"
                    End If

                    ' The world file sits beside the TIFF with the same base name, so "field.tif"
                    ' gets "field.tfw"; the upper-left Y is passed before the upper-left X.
                    WorldFileMaker.CreateWorldFile24(Path.ChangeExtension(OutFile, ".tfw"), lyr.UpperLeftY, lyr.UpperLeftX, _
                                              lyr.XResolution, lyr.YResolution, lyr.BandOrder, lyr.BandData, False, Drawing2D.InterpolationMode.HighQualityBicubic, 0.0F)

                    ' Listeners receive the path of the new file, not the layer name.
                    RaiseEvent LayerAdded(OutFile)

                End If

            End If
            '========================================================================================
        Else
            ' Direct path: there is no dialog, Folder and srcRaster are ignored, and OutFileName
            ' is used exactly as given.
            Dim WorldFileMaker As New WorldFileSubs
            OutFile = OutFileName
            lyr = RasterCollection.Item(LayerName)
            If lyr Is Nothing = False Then
                Dim Encoder As System.Drawing.Imaging.Encoder
                Dim Params As EncoderParameters
                Dim EncoderInfo As ImageCodecInfo
                Dim Param As EncoderParameter = Nothing

                EncoderInfo = GetEncoderInfo("image/tiff")
                Encoder = System.Drawing.Imaging.Encoder.ColorDepth
                ' Two slots here: slot 0 fixes the colour depth at 24 bits whatever the bitmap's
                ' own pixel format, and slot 1 turns compression off.
                Params = New EncoderParameters(2)
                Param = New EncoderParameter(Encoder, 24)
                Params.Param(0) = Param

                Encoder = System.Drawing.Imaging.Encoder.Compression
                Param = New EncoderParameter(Encoder, CLng(EncoderValue.CompressionNone))
                Params.Param(1) = Param

                ' This is the same default band labelling as on the dialog path. It only touches
                ' layer metadata, so running it before Save leaves the TIFF itself unchanged.
                If lyr.BandOrder(0) + lyr.BandOrder(1) + lyr.BandOrder(2) = 0 Then
                    lyr.BandOrder(0) = 0
                    lyr.BandOrder(1) = 1
                    lyr.BandOrder(2) = 2
                    If lyr.BandData Is Nothing Then
                        ReDim lyr.BandData(2)
                    End If
                    lyr.BandData(0) = "RED"
                    lyr.BandData(1) = "GREEN"
                    lyr.BandData(2) = "BLUE"
                End If

                lyr.emBitmap.Save(OutFile, EncoderInfo, Params)

                WorldFileMaker.CreateWorldFile24(Path.ChangeExtension(OutFile, ".tfw"), lyr.UpperLeftY, lyr.UpperLeftX, _
                                   lyr.XResolution, lyr.YResolution, lyr.BandOrder, lyr.BandData, False, Drawing2D.InterpolationMode.HighQualityBicubic, 0.0F)

                RaiseEvent LayerAdded(OutFile)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Save current surficial raster (device based surface) as a BMP and World File
    ''' </summary>
    ''' <param name="LayerName"></param>
    ''' <param name="OutFileName"></param>
    Public Sub SaveSurfaceAsBMP(ByVal LayerName As String, Optional ByVal OutFileName As String = "NotSet")

        ' Saves a layer's bitmap as a BMP with a ".bpw" world file. The world file is built by
        ' CreateWorldFile, which also receives the layer's indexed values at 0 and 254, its Units
        ' and its DecimalPrecision. The dialog path starts in the layer's directory with the
        ' layer's base name proposed.
        Dim OutFile As String

        Dim lyr As New GK_RasterLayer

        If OutFileName = "NotSet" Then
            '===========================================================
            With SaveFileDlg
                .Filter = "BMP Files (*.bmp)|*.bmp"
                .FilterIndex = 0
                .Title = "Create a BMP File"
                .OverwritePrompt = True
                .InitialDirectory = Path.GetDirectoryName(LayerName)
                .FileName = Path.GetFileNameWithoutExtension(LayerName)
            End With

            Dim Result As DialogResult = SaveFileDlg.ShowDialog()

            ' Cancel ends the call here with nothing written and no event raised.
            If Result = Windows.Forms.DialogResult.OK Then

                Dim WorldFileMaker As New WorldFileSubs
                OutFile = SaveFileDlg.FileName
                lyr = RasterCollection.Item(LayerName)
                If lyr Is Nothing = False Then
                    lyr.emBitmap.Save(OutFile, System.Drawing.Imaging.ImageFormat.Bmp)

                    WorldFileMaker.CreateWorldFile(Path.ChangeExtension(OutFile, ".bpw"), lyr.UpperLeftY, lyr.UpperLeftX, _
                                   lyr.XResolution, lyr.YResolution, lyr(0), lyr(254), lyr.Units, lyr.DecimalPrecision)

                    RaiseEvent LayerAdded(OutFile)

                End If

            End If
            '=================================================================================-
        Else
            Dim WorldFileMaker As New WorldFileSubs
            OutFile = OutFileName
            ' An empty string acts as a second default on the direct path: the layer's own path
            ' with ".bmp", so "yield.grd" becomes "yield.bmp" in the same folder.
            If OutFile = "" Then
                OutFile = Path.ChangeExtension(LayerName, ".bmp")
            End If
            lyr = RasterCollection.Item(LayerName)
            If lyr Is Nothing = False Then
                lyr.emBitmap.Save(OutFile, System.Drawing.Imaging.ImageFormat.Bmp)
                WorldFileMaker.CreateWorldFile(Path.ChangeExtension(OutFile, ".bpw"), lyr.UpperLeftY, lyr.UpperLeftX, _
                               lyr.XResolution, lyr.YResolution, lyr(0), lyr(254), lyr.Units, lyr.DecimalPrecision)
                ' LayerAdded is raised only when the layer was found and written.
                RaiseEvent LayerAdded(OutFile)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Save current surficial raster (device based surface) as a GeoTIFF (UTM, or WGS84 Lat Long when OutputEPSG is 4326)
    ''' </summary>
    ''' <param name="LayerName"></param>
    ''' <param name="BitDepth"></param>
    ''' <param name="SaveGeoTiff"></param>
    ''' <param name="OutputEPSG"></param>
    ''' <param name="OutFileName"></param>
    Public Sub SaveSurfaceAsGeoTiff(ByVal LayerName As String, ByVal BitDepth As Integer, ByVal SaveGeoTiff As Boolean, ByVal OutputEPSG As Integer, Optional ByVal OutFileName As String = "NotSet")
        'Step 1 save the raster as a GeoTiff
        Dim TempTif As String = Path.ChangeExtension(Path.GetTempFileName, ".tif")
        ' The layer is written as a GeoTIFF by staging the image in temporary files. The bitmap
        ' goes to TempTif, GDAL gives it UTM north georeferencing in TempGeoTif, and for
        ' OutputEPSG 4326 a second GDAL step reprojects that into TempGeoTifWgs84. Only the last
        ' temporary file produced is moved onto OutFile; intermediate files are deleted as soon as
        ' they have been consumed. Each temporary name comes from its own GetTempFileName call, so
        ' the three paths differ.
        Dim TempGeoTif As String = Path.ChangeExtension(Path.GetTempFileName, ".tif")
        Dim TempGeoTifWgs84 As String = Path.ChangeExtension(Path.GetTempFileName, ".tif")

        ' Lyr is replaced by the lookup, and RasterSource is read next without a Nothing check, so
        ' LayerName must name a layer in RasterCollection.
        Dim Lyr As New GK_RasterLayer
        '8/18/2011 - The layer is used directly from RasterCollection instead of a clone
        Lyr = RasterCollection.Item(LayerName)

        '3/13/2012 Prevent GeoTiff From being save if its a Float Surface
        If Lyr.RasterSource = LayerSource.TIFFloatSurface Then
            ' Float TIFF surfaces are refused before any dialog is shown or any file is written.
            MessageBox.Show("This Type of TIFF can not be Saved as a TIF at this Time" & vbCrLf & "Save as a Surfer Grid Instead")
            Exit Sub
        End If

        Dim Encoder As System.Drawing.Imaging.Encoder
        Dim Params As EncoderParameters
        Dim EncoderInfo As ImageCodecInfo
        Dim Param As EncoderParameter = Nothing

        EncoderInfo = GetEncoderInfo("image/tiff")
        Encoder = System.Drawing.Imaging.Encoder.ColorDepth
        Params = New EncoderParameters(2)
        ' BitDepth becomes the encoder's colour depth. These parameters are used only on the
        ' 32-bit branch below, because other depths are saved as BMP.
        Param = New EncoderParameter(Encoder, BitDepth)
        Params.Param(0) = Param

        Encoder = System.Drawing.Imaging.Encoder.Compression
        Param = New EncoderParameter(Encoder, CLng(EncoderValue.CompressionNone))
        Params.Param(1) = Param

        Dim OutFile As String
        If OutFileName = "NotSet" Then
            With SaveFileDlg
                .Filter = "TIF Files (*.tif)|*.tif"
                .FilterIndex = 0
                .Title = "Create a TIF File"
                .OverwritePrompt = True
                .InitialDirectory = Path.GetDirectoryName(LayerName)
                ' A layer "soil.grd" proposes "soil.tif" in the same folder.
                .FileName = Path.GetFileNameWithoutExtension(LayerName) & ".tif"
            End With

            Dim DlgResult As DialogResult = SaveFileDlg.ShowDialog()
            If DlgResult = Windows.Forms.DialogResult.OK Then
                OutFile = SaveFileDlg.FileName
            Else
                ' Cancel returns before any temporary image is written.
                Exit Sub
            End If

        Else
            OutFile = OutFileName
        End If
        If BitDepth = 32 Then
            ' At 32 bits the bitmap is first copied to ARGB with its top-left pixel colour made
            ' transparent, then encoded as an uncompressed TIFF. The copy is owned by this method,
            ' so it is disposed right after saving.
            Dim ArgbCopy As Bitmap = CopyBitmapWithTranparency(Lyr.emBitmap)
            ArgbCopy.Save(TempTif, EncoderInfo, Params)
            ArgbCopy.Dispose()
        Else
            ' libgdiplus writes no 8-bit TIFF: the 8-bit bitmap goes to GDAL as a BMP, which it reads by its content.
            Lyr.emBitmap.Save(TempTif, System.Drawing.Imaging.ImageFormat.Bmp)
        End If

        If OutputEPSG = 4326 Then 'They want Geotiff of the raster in WGS84 meters lat on long
            Dim GDAL_Tool As New GK_GDAL.GDAL_Functions
            ' EPSG 32600 plus the zone is the WGS 84 UTM northern-hemisphere code, so mUTMZone 15
            ' gives 32615. A zero return is treated as success, and the source TempTif is deleted
            ' whatever the result.
            Dim FirstResult As Integer =
                GDAL_Tool.ConvertTiffToGeoTiffGDAL(TempTif, TempGeoTif, 32600 + mUTMZone,
                                                   Lyr.UpperLeftX, Lyr.UpperLeftY, Lyr.YResolution,
                                                   Lyr.XResolution)
            Dim delUnused As New IO.FileInfo(TempTif)
            If delUnused.Exists Then
                delUnused.Delete()
            End If
            ' When the first step does not return zero, nothing reaches OutFile and the WGS84
            ' temporary file is never produced.
            If FirstResult = 0 Then
                Dim secondTrans As Integer = GDAL_Tool.ConvertTiffUTMNorthToWgs84(TempGeoTif, TempGeoTifWgs84, mUTMZone)
                If secondTrans = 0 Then
                    ' Any existing OutFile is deleted first because FileInfo.MoveTo throws when
                    ' the destination already exists.
                    Dim FinishLyr As New IO.FileInfo(OutFile)
                    If FinishLyr.Exists Then
                        FinishLyr.Delete()
                    End If
                    Dim GeoTifFile As New IO.FileInfo(TempGeoTif)
                    Dim GeoTifWgs84File As New IO.FileInfo(TempGeoTifWgs84)
                    If GeoTifWgs84File.Exists Then
                        GeoTifWgs84File.MoveTo(OutFile)
                    End If
                    If GeoTifFile.Exists Then
                        GeoTifFile.Delete()
                    End If
                Else
                    ' When the reprojection does not return zero, both GDAL outputs are removed
                    ' and an existing OutFile is left as it was.
                    Dim GeoTifFile As New IO.FileInfo(TempGeoTif)
                    Dim GeoTifWgs84File As New IO.FileInfo(TempGeoTifWgs84)
                    If GeoTifWgs84File.Exists Then
                        GeoTifWgs84File.Delete()
                    End If
                    If GeoTifFile.Exists Then
                        GeoTifFile.Delete()
                    End If
                End If
            End If

        Else
            ' 8-bit output gets a ".tfw" sidecar from the grid-style CreateWorldFile (indexed
            ' values at 0 and 254, units, precision) before GDAL runs. The sidecar is therefore
            ' written even if the translation then fails.
            If BitDepth = 8 Then
                Dim WorldFileMaker As New WorldFileSubs
                WorldFileMaker.CreateWorldFile(Path.ChangeExtension(OutFile, ".tfw"), Lyr.UpperLeftY, _
                                               Lyr.UpperLeftX,
                                               Lyr.XResolution, Lyr.YResolution, Lyr(0), Lyr(254),
                                               Lyr.Units, Lyr.DecimalPrecision)
            End If

            Dim GDAL_Tool As New GK_GDAL.GDAL_Functions
            Dim GoodTranslation As Integer = GDAL_Tool.ConvertTiffToGeoTiffGDAL(TempTif, TempGeoTif, 32600 + mUTMZone, _
                             Lyr.UpperLeftX, Lyr.UpperLeftY, Lyr.YResolution, Lyr.XResolution)

            Dim delUnused As New IO.FileInfo(TempTif)
            If delUnused.Exists Then
                delUnused.Delete()
            End If

            ' A zero result replaces OutFile with the GeoTIFF; any other result only removes the
            ' temporary output.
            If GoodTranslation = 0 Then
                Dim FinishLyr As New IO.FileInfo(OutFile)
                If FinishLyr.Exists Then
                    FinishLyr.Delete()
                End If
                Dim GeoTifFile As New IO.FileInfo(TempGeoTif)
                If GeoTifFile.Exists Then
                    GeoTifFile.MoveTo(OutFile)
                End If
            Else
                Dim GeoTifFile As New IO.FileInfo(TempGeoTif)
                If GeoTifFile.Exists Then
                    GeoTifFile.Delete()
                End If

            End If
            ' On this branch the event is raised whatever GoodTranslation returned.
            RaiseEvent LayerAdded(OutFile)
        End If
    End Sub

    ''' <summary>
    ''' Private function to copy out bitmap image from a single band 8 bit (Either RGB or Single Band...not color mapped)
    ''' to a 32 bit pixel format image with transparency key set to color of first pixel (usually black and which is the
    ''' supposed to be the mask color)
    ''' </summary>
    ''' <param name="bitmapin"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CopyBitmapWithTranparency(ByVal bitmapin As Bitmap) As Bitmap
        ' Using the same colour as both the low and high bound keys exactly that colour, so every
        ' pixel matching the top-left pixel's colour becomes transparent, not only the pixel at
        ' (0,0).
        Dim attrs As New ImageAttributes
        attrs.SetColorKey(bitmapin.GetPixel(0, 0), bitmapin.GetPixel(0, 0))
        ' Keyed pixels get alpha zero when drawn into this 32bppArgb target; the caller owns the
        ' returned bitmap and must dispose it.
        Dim tempBM As New Bitmap(bitmapin.Width, bitmapin.Height, PixelFormat.Format32bppArgb)
        Dim g As Graphics = Graphics.FromImage(tempBM)
        Dim dest As New Rectangle(0, 0, bitmapin.Width, bitmapin.Height)
        ' The source rectangle covers the full image in pixels and matches dest, so drawing is 1:1
        ' with no scaling.
        g.DrawImage(bitmapin, dest, 0, 0, bitmapin.Width, bitmapin.Height, GraphicsUnit.Pixel, attrs)
        g.Dispose()
        Return tempBM
    End Function

    ''' <summary>
    ''' Save rasters to shapefile
    ''' </summary>
    ''' <param name="DefaultRateCount">
    ''' Max number of Rates Zones to group output rates into 
    '''(1 makes a dissolved poly)
    ''' </param>
    ''' <remarks>
    ''' Want the Form to Be modal when Used--So that it freezes the 
    ''' Map Interface. 
    ''' frmExpRastersAsSHP.ShowDialog(Me)
    ''' </remarks>
    Public Sub UI_SaveRastersAsSHP(ByVal DefaultRateCount As Integer, ByVal DefaultSHPRes As Single)
        ' Opens the shapefile export form modally, bound to this control.
        ' PreventFocusChangeAndMouseScollZoom is set before ShowDialog and cleared after it
        ' returns. ShowDialog blocks until the form closes, so the map ignores focus changes and
        ' wheel zoom for exactly the life of the dialog.
        Dim ExportCriteriaForm As New frmExpRastersAsSHP
        ExportCriteriaForm.BoundMapControl = Me
        ExportCriteriaForm.BoundMapControl.PreventFocusChangeAndMouseScollZoom = True
        ExportCriteriaForm.ExpSHPMaxZones = DefaultRateCount
        ExportCriteriaForm.ExpSHPRes = DefaultSHPRes
        ExportCriteriaForm.ShowDialog()
        ExportCriteriaForm.BoundMapControl.PreventFocusChangeAndMouseScollZoom = False
    End Sub
    ''' <summary>
    ''' Same modal pattern as UI_SaveRastersAsSHP. InitForm receives MinMaxCollection before the
    ''' default zone count and resolution are assigned.
    ''' </summary>
    Public Sub UI_SaveRastersAsSHPWithMinMax(ByVal DefaultRateCount As Integer, _
        ByVal DefaultSHPRes As Single, ByVal MinMaxCollection As Dictionary(Of String, MinMax))
        Dim ExportCriteriaForm As New frmExpRastersAsSHPWithMinMax
        ExportCriteriaForm.BoundMapControl = Me
        ExportCriteriaForm.BoundMapControl.PreventFocusChangeAndMouseScollZoom = True
        ExportCriteriaForm.InitForm(MinMaxCollection)
        ExportCriteriaForm.ExpSHPMaxZones = DefaultRateCount
        ExportCriteriaForm.ExpSHPRes = DefaultSHPRes
        ExportCriteriaForm.ShowDialog()
        ExportCriteriaForm.BoundMapControl.PreventFocusChangeAndMouseScollZoom = False
    End Sub

    ''' <summary>
    ''' Uses the same export form as UI_SaveRastersAsSHP but leaves ExpSHPMaxZones and ExpSHPRes at
    ''' the form's own values.
    ''' </summary>
    Public Sub UI_SaveRastersAsFODDSummary()
        Dim ExportCriteriaForm As New frmExpRastersAsSHP
        With ExportCriteriaForm
            .BoundMapControl = Me
            ExportCriteriaForm.BoundMapControl.PreventFocusChangeAndMouseScollZoom = True
            ExportCriteriaForm.ShowDialog()
            ExportCriteriaForm.BoundMapControl.PreventFocusChangeAndMouseScollZoom = False
        End With
    End Sub
    ''' <summary>
    ''' Save out a 32 bit float entire raster reclass collection for larger models.
    ''' For example mine planning models with 1/4 acre resolution.
    '''Used for .BipFloat to Ascii if binary transposed from 
    ''' SELSAVIO format to SURFER Binary Format which is reverse from SELSAVIO format
    ''' </summary>
    ''' <param name="LayerNames"></param>
    ''' <param name="DBFieldNames"></param>
    ''' <param name="BIPFileName"></param>
    ''' <param name="XRes"></param>
    ''' <param name="YRes"></param>
    ''' <param name="CellMergeMode"></param>
    ''' <remarks></remarks>
    Public Sub SaveRastersAsBIPFloatGrid(ByVal LayerNames() As String, _
            ByVal DBFieldNames() As String, ByVal BIPFileName As String, _
            ByVal XRes As Double, ByVal YRes As Double, _
            ByVal CellMergeMode As CellMergeMethod)
        ' Resamples every named layer onto one grid and writes it as a raw
        ' band-interleaved-by-pixel file of Single values, with a text header beside it. The grid
        ' takes its origin and cell counts from the first layer but steps by XRes and YRes. Each
        ' cell value for each layer merges five samples as CellMergeMode directs. Rows run from
        ' the top down and columns from left to right.
        Dim ProgForm As New frmProgress
        Dim SHPFileMaker As New SHPFileOps
        Dim MapLyrs() As GK_RasterLayer
        Dim X, Y, Columns, Lines As Integer
        Dim UpperLeftX, UpperLeftY As Double
        Dim PixelSrc As String = ""
        Dim PixelVal As String = ""

        Dim DistIn_X, DistInY As Double 'Get the distance in X and Y to the center of the pixel
        Dim imageVals(4) As Single
        ' The header shares the data file's base name, so "model.bip" gets its header in
        ' "model.txt".
        Dim Temp_BIP_NFO As String = Path.ChangeExtension(BIPFileName, ".txt")
        Dim NFOWriter As New StreamWriter(Temp_BIP_NFO)
        Dim GridVals(0) As Single
        Dim ValsFound As Integer
        Dim SampleSum As Single
        Dim bandnum As Integer
        Dim bandCount As Integer
        ' FileMode.CreateNew throws when BIPFileName already exists, so the caller must supply a
        ' path that is not yet taken.
        Dim FstreamBip As FileStream = New FileStream(BIPFileName, FileMode.CreateNew)
        Dim BWTriple As BinaryWriter = New BinaryWriter(FstreamBip)
        Dim bmPix As PixelFormat

        Dim XPos, YPos As Double

        ' bandCount is the upper bound, not the count: three layer names give 2, and every array
        ' below is sized 0 To bandCount.
        bandCount = LayerNames.GetUpperBound(0)
        Dim DBFieldDTypes(bandCount) As dbaseDataTypes
        Dim DBFieldWidths(bandCount) As Integer
        Dim DBFieldDecPlaces(bandCount) As Integer
        Dim CurCellVal(bandCount) As Single
        ReDim MapLyrs(bandCount)

        For bandnum = 0 To bandCount
            MapLyrs(bandnum) = Me.GetAccessToRaster(LayerNames(bandnum)) 'Find the Rasters to Save
        Next
        ' OK, For each Point in the Shape File, Get a Pixel Value for Each Surface
        With MapLyrs(0)
            ' The loops below run 0 To Columns and 0 To Lines inclusive, so a RasterWidth of 100
            ' yields 101 output columns; that is why the header writes Columns + 1.
            Columns = .RasterWidth
            Lines = .RasterHeight
            UpperLeftX = .UpperLeftX
            UpperLeftY = .UpperLeftY
        End With

        ' Half-cell offsets locate the cell centre: with UpperLeftX 1000, XRes 10 and X = 3, XPos
        ' is 1030 and the centre is sampled at 1035.
        DistIn_X = XRes * 0.5
        DistInY = YRes * 0.5
        ProgForm.Label1.Text = "Exporting SHP File"

        ProgForm.Show()
        Application.DoEvents()
        ' The header is written as key=value lines, and its column, line and band counts match the
        ' data exactly.
        NFOWriter.WriteLine("Columns=" & Columns + 1)
        NFOWriter.WriteLine("Lines=" & Lines + 1)
        NFOWriter.WriteLine("BandCount =" & bandCount + 1)
        NFOWriter.WriteLine("UpperLeft Y=" & UpperLeftY)
        NFOWriter.WriteLine("UpperLeft X=" & UpperLeftX)
        NFOWriter.WriteLine("XResolution=" & XRes)
        NFOWriter.WriteLine("YResolution=" & YRes)
        For bandnum = 0 To bandCount
            NFOWriter.WriteLine("Raster" & bandnum & "=" & IO.Path.GetFileNameWithoutExtension(LayerNames(bandnum)))
        Next
        NFOWriter.Close()


        For Y = 0 To Lines
            ' Y advances southward, since YPos = UpperLeftY - Y * YRes.
            YPos = UpperLeftY - (Y * YRes)
            For X = 0 To Columns
                XPos = UpperLeftX + (X * XRes)
                For bandnum = 0 To bandCount
                    ' Each band is sampled five times per cell: at the centre, then at the
                    ' upper-left, upper-right, lower-right and lower-left corners. Samples equal
                    ' to SingleNullVal are left out of the count, sum, minimum and maximum.
                    Dim value1 As Single = MapLyrs(bandnum).GetRasterValue(XPos + DistIn_X, YPos - DistInY, PixelSrc, PixelVal, bmPix, GridVals)
                    Dim minVal1 As Single = value1
                    Dim maxval1 As Single = value1
                    imageVals(0) = value1
                    If value1 <> SingleNullVal Then
                        ValsFound += 1
                        SampleSum += value1
                        minVal1 = Math.Min(value1, minVal1)
                        maxval1 = Math.Max(value1, maxval1)
                    End If
                    value1 = MapLyrs(bandnum).GetRasterValue(XPos, YPos, PixelSrc, PixelVal, bmPix, GridVals)
                    imageVals(1) = value1
                    If value1 <> SingleNullVal Then
                        ValsFound += 1
                        SampleSum += value1
                        minVal1 = Math.Min(value1, minVal1)
                        maxval1 = Math.Max(value1, maxval1)
                    End If
                    value1 = MapLyrs(bandnum).GetRasterValue(XPos + XRes, YPos, PixelSrc, PixelVal, bmPix, GridVals)
                    imageVals(2) = value1
                    If value1 <> SingleNullVal Then
                        ValsFound += 1
                        SampleSum += value1
                        minVal1 = Math.Min(value1, minVal1)
                        maxval1 = Math.Max(value1, maxval1)
                    End If
                    value1 = MapLyrs(bandnum).GetRasterValue(XPos + XRes, YPos - YRes, PixelSrc, PixelVal, bmPix, GridVals)
                    imageVals(3) = value1
                    If value1 <> SingleNullVal Then
                        ValsFound += 1
                        SampleSum += value1
                        minVal1 = Math.Min(value1, minVal1)
                        maxval1 = Math.Max(value1, maxval1)
                    End If
                    value1 = MapLyrs(bandnum).GetRasterValue(XPos, YPos - YRes, PixelSrc, PixelVal, bmPix, GridVals)
                    imageVals(4) = value1
                    If value1 <> SingleNullVal Then
                        ValsFound += 1
                        SampleSum += value1
                        minVal1 = Math.Min(value1, minVal1)
                        maxval1 = Math.Max(value1, maxval1)
                    End If

                    ' A nonzero ValsFound means at least one sample had data. For Average, samples
                    ' 4, 6, null, 8 and null give 18 / 3 = 6. The count and sum are reset after
                    ' each band so bands never mix.
                    If ValsFound Then
                        Select Case CellMergeMode
                            Case CellMergeMethod.Average
                                CurCellVal(bandnum) = SampleSum / ValsFound
                            Case CellMergeMethod.Minimum
                                CurCellVal(bandnum) = minVal1
                            Case CellMergeMethod.Maximum
                                CurCellVal(bandnum) = maxval1
                        End Select
                    Else
                        CurCellVal(bandnum) = SingleNullVal
                    End If
                    ValsFound = 0
                    SampleSum = 0.0F
                    value1 = SingleNullVal
                Next
                For bandnum = 0 To bandCount
                    ' No-data is written as -9999. Each cell writes bandCount + 1 four-byte
                    ' Singles in layer order, so the file is (Columns + 1) * (Lines + 1) *
                    ' (bandCount + 1) * 4 bytes long.
                    If CurCellVal(bandnum) = SingleNullVal Then CurCellVal(bandnum) = -9999
                    BWTriple.Write(CurCellVal(bandnum))
                Next
            Next
            ' Progress is updated once per row, and the last row (Y = Lines) gives 100.
            ProgForm.ProgressBar1.Value = CInt((CDbl(Y) / CDbl(Lines)) * 100)
        Next
        FstreamBip.Close()
        ProgForm.Close()

    End Sub

    ''' <summary>
    ''' Save rasters to rateXWKT polygons for FODD display
    ''' </summary>
    ''' <param name="LayerNames"></param>
    ''' <param name="ProdNames"></param>
    ''' <param name="XRes"></param>
    ''' <param name="YRes"></param>
    ''' <param name="CellMergeMode"></param>
    ''' <remarks>
    ''' </remarks>
    Public Sub SaveRastersToFODDRxWKTPolys(ByVal LayerNames() As String, _
            ByVal ProdNames() As String, ByVal XRes As Double, ByVal YRes As Double, _
            ByVal CellMergeMode As CellMergeMethod, _
            ByRef ProductsOut As List(Of String), ByRef WKTPolys As List(Of String), _
            ByRef RxRatesOut As List(Of List(Of Single)))

        ' Uses the same five-sample merge as SaveRastersAsBIPFloatGrid but returns results through
        ' ByRef lists instead of a file: one WKT square per cell, plus one list of rates per band.
        ' Cells where the first layer merges to no-data are skipped entirely. The lists therefore
        ' stay parallel: WKTPolys(i) matches RxRatesOut(b)(i) for every band b.
        Dim ProgForm As New frmProgress
        Dim MapLyrs() As GK_RasterLayer
        Dim X, Y, Columns, Lines As Integer
        Dim UpperLeftX, UpperLeftY As Double
        Dim PixelSrc As String = ""
        Dim PixelVal As String = ""
        Dim ImageVals(4) As Single
        Dim GridVals(0) As Single

        Dim DistIn_X, DistInY As Double

        Dim ValsFound As Integer
        Dim SampleSum As Single
        Dim bandnum As Integer
        Dim bandCount As Integer
        Dim bmPix As PixelFormat
        Dim XPos, YPos As Double
        Dim OutProducts As New List(Of String)
        Dim WKTPolyList As New List(Of String)
        Dim OutRxList As New List(Of List(Of Single))

        bandCount = LayerNames.GetUpperBound(0)
        Dim CurCellVal(bandCount) As Single
        ReDim MapLyrs(bandCount)
        ' One empty rate list and one product name per layer are added in bandnum order, so list
        ' indices match layer indices. ProdNames needs at least as many entries as LayerNames.
        For bandnum = 0 To bandCount
            MapLyrs(bandnum) = GetAccessToRaster(LayerNames(bandnum)) 'Find the Rasters to Save
            Dim RateList As New List(Of Single)
            OutRxList.Add(RateList)
            OutProducts.Add(ProdNames(bandnum))
        Next

        ' OK, For each Point in the Shape File, Get a Pixel Value for Each Surface
        With MapLyrs(0)
            Columns = .RasterWidth
            Lines = .RasterHeight
            UpperLeftX = .UpperLeftX
            UpperLeftY = .UpperLeftY
        End With

        DistIn_X = XRes * 0.5
        DistInY = YRes * 0.5
        ProgForm.Label1.Text = "Exporting Files to FODD"
        ProgForm.Show()
        ' TopMost keeps the progress form above the map while sampling runs.
        ProgForm.TopMost = True
        Application.DoEvents()
        For Y = 0 To Lines
            YPos = UpperLeftY - (Y * YRes)
            For X = 0 To Columns
                XPos = UpperLeftX + (X * XRes)
                For bandnum = 0 To bandCount
                    Dim value1 As Single = MapLyrs(bandnum).GetRasterValue(XPos + DistIn_X, YPos - DistInY, PixelSrc, PixelVal, bmPix, GridVals)
                    Dim minVal1 As Single = value1
                    Dim maxval1 As Single = value1
                    ImageVals(0) = value1
                    If value1 <> SingleNullVal Then
                        ValsFound += 1
                        SampleSum += value1
                        minVal1 = Math.Min(value1, minVal1)
                        maxval1 = Math.Max(value1, maxval1)
                    End If
                    value1 = MapLyrs(bandnum).GetRasterValue(XPos, YPos, PixelSrc, PixelVal, bmPix, GridVals)
                    ImageVals(1) = value1
                    If value1 <> SingleNullVal Then
                        ValsFound += 1
                        SampleSum += value1
                        minVal1 = Math.Min(value1, minVal1)
                        maxval1 = Math.Max(value1, maxval1)
                    End If
                    value1 = MapLyrs(bandnum).GetRasterValue(XPos + XRes, YPos, PixelSrc, PixelVal, bmPix, GridVals)
                    ImageVals(2) = value1
                    If value1 <> SingleNullVal Then
                        ValsFound += 1
                        SampleSum += value1
                        minVal1 = Math.Min(value1, minVal1)
                        maxval1 = Math.Max(value1, maxval1)
                    End If
                    value1 = MapLyrs(bandnum).GetRasterValue(XPos + XRes, YPos - YRes, PixelSrc, PixelVal, bmPix, GridVals)
                    ImageVals(3) = value1
                    If value1 <> SingleNullVal Then
                        ValsFound += 1
                        SampleSum += value1
                        minVal1 = Math.Min(value1, minVal1)
                        maxval1 = Math.Max(value1, maxval1)
                    End If
                    value1 = MapLyrs(bandnum).GetRasterValue(XPos, YPos - YRes, PixelSrc, PixelVal, bmPix, GridVals)
                    ImageVals(4) = value1
                    If value1 <> SingleNullVal Then
                        ValsFound += 1
                        SampleSum += value1
                        minVal1 = Math.Min(value1, minVal1)
                        maxval1 = Math.Max(value1, maxval1)
                    End If

                    If ValsFound Then
                        Select Case CellMergeMode
                            Case CellMergeMethod.Average
                                CurCellVal(bandnum) = SampleSum / ValsFound
                            Case CellMergeMethod.Minimum
                                CurCellVal(bandnum) = minVal1
                            Case CellMergeMethod.Maximum
                                CurCellVal(bandnum) = maxval1
                        End Select
                    Else
                        CurCellVal(bandnum) = SingleNullVal
                    End If
                    ValsFound = 0
                    SampleSum = 0.0F
                    value1 = SingleNullVal
                Next
                'Skip to the next loop here if the first Rx value is no Data
                If CurCellVal(0) <> SingleNullVal Then 'Success

                    'need to get WKT of polygon here
                    Dim BoxPoly As New GK_Polygon
                    ' Five vertices close the ring, running from upper-left to upper-right,
                    ' lower-right, lower-left and back to the start. With XPos 1030, YPos 5000 and
                    ' a resolution of 10 this gives (1030,5000), (1040,5000), (1040,4990),
                    ' (1030,4990), (1030,5000).
                    ReDim BoxPoly.Vertices(4)
                    BoxPoly.Vertices(0).X = XPos
                    BoxPoly.Vertices(0).Y = YPos
                    BoxPoly.Vertices(1).X = XPos + XRes
                    BoxPoly.Vertices(1).Y = YPos
                    BoxPoly.Vertices(2).X = XPos + XRes
                    BoxPoly.Vertices(2).Y = YPos - YRes
                    BoxPoly.Vertices(3).X = XPos
                    BoxPoly.Vertices(3).Y = YPos - YRes
                    BoxPoly.Vertices(4).X = XPos
                    BoxPoly.Vertices(4).Y = YPos

                    Dim WKTString As String = BoxPoly.GetOpenGIS_WKT()
                    WKTPolyList.Add(WKTString)

                    For bandnum = 0 To bandCount
                        ' In a kept cell, no-data in the other bands becomes 0 rather than being
                        ' dropped, so every rate list grows by exactly one entry per polygon.
                        If CurCellVal(bandnum) = SingleNullVal Then CurCellVal(bandnum) = 0
                        OutRxList.Item(bandnum).Add(CurCellVal(bandnum))
                    Next
                End If

                ' Here progress is set inside the column loop, so it is refreshed for every cell
                ' rather than once per row.
                ProgForm.ProgressBar1.Value = CInt((CDbl(Y) / CDbl(Lines)) * 100)
            Next
        Next
        ' The ByRef outputs are assigned only after the loops finish, and they replace the
        ' caller's list references rather than appending to them.
        ProductsOut = OutProducts
        WKTPolys = WKTPolyList
        RxRatesOut = OutRxList
        ProgForm.Close()

    End Sub

    ''' <summary>
    ''' Save a Reclassified Raster as a Mask Raster for Addtional Exports 
    ''' </summary>
    ''' <param name="OutLayerName"></param>
    ''' <remarks></remarks>
    Public Sub SaveMaskRaster(ByVal DestValue As Single, ByVal OutLayerName As String, ByVal OverwriteDestVals As Boolean)
        'need to create the new Layer here...
        Dim refLayer As GK_RasterLayer
        ' Builds or updates layer OutLayerName from the mask. Cells already holding a value keep
        ' it unless OverwriteDestVals is set, in which case they take DestValue. Cells with no
        ' value take DestValue where the mask holds 0 and become no-data elsewhere. The 8-bit
        ' bitmap is then rebuilt, the layer is saved as a Surfer grid, and LayerAdded is raised.
        Dim OutLayer As GK_RasterLayer
        refLayer = RasterCollection(OutLayerName)
        If refLayer Is Nothing Then
            ' A missing output layer is cloned from MaskedRaster and starts with every cell
            ' no-data, so the mask alone decides which cells take DestValue.
            OutLayer = CType(MaskedRaster.Clone, GK_RasterLayer)
            OutLayer.LayerName = OutLayerName
            RasterCollection.Add(OutLayer)
            ' The flat loop covers width * height cells and maps index i to (i Mod width, i \
            ' width): with width 4, i = 6 lands on (2, 1).
            ReDim OutLayer.RasterVals(OutLayer.RasterWidth - 1, OutLayer.RasterHeight - 1)
            For i As Integer = 0 To OutLayer.RasterVals.Length - 1
                OutLayer.RasterVals(i Mod OutLayer.RasterWidth, i \ OutLayer.RasterWidth) = SingleNullVal
            Next
        Else
            OutLayer = refLayer
        End If

        Dim X As Integer
        Dim Y As Integer
        Dim minval As Single
        Dim maxval As Single

        ' With no mask raster the values stay as they are, but the bitmap is still rebuilt and the
        ' grid is still saved.
        If Me._MaskRaster IsNot Nothing Then
            For Y = 0 To Me._MaskRaster.RasterHeight - 1
                For X = 0 To Me.MaskRaster.RasterWidth - 1
                    ' With OverwriteDestVals off, cells classed by earlier calls keep their value,
                    ' so repeated calls with different DestValue build up several classes.
                    If OutLayer.RasterVals(X, Y) <> SingleNullVal Then
                        If OverwriteDestVals Then 'only overwrite color if overwrite color is set to true
                            OutLayer.RasterVals(X, Y) = DestValue
                        End If

                    Else
                        'Was not reclassed...check the mask to see if it should be
                        If _MaskRaster.RasterVals(X, Y) = 0.0F Then
                            OutLayer.RasterVals(X, Y) = DestValue
                        Else
                            OutLayer.RasterVals(X, Y) = SingleNullVal
                        End If

                    End If
                Next
            Next
        End If
        ' The same minval and maxval variables are passed first to the bitmap builder and then to
        ' CalcImageValueArray, in that order.
        OutLayer.emBitmap = Create8BitBitmapFromSingleArray(OutLayer.RasterVals, minval, maxval, True)
        OutLayer.CalcImageValueArray(minval, maxval)
        ' OutLayerName serves as both the layer name and the output file name, so no dialog is
        ' shown.
        SaveSurfaceAsSurferGrid(OutLayerName, OutLayerName)
        RaiseEvent LayerAdded(OutLayerName) 'let mapdisplay know layer has changed
    End Sub

    ''' <summary>
    ''' Save8Bit Layer name as a grd surfer grid type layer
    ''' </summary>
    ''' <param name="LayerName"></param>
    ''' <remarks></remarks>
    Public Sub SaveSurfaceAsSurferGrid(ByVal LayerName As String, Optional ByVal OutFileName As String = "NotSet")
        ' The layer's source decides the writer: a layer from a Surfer 6 grid is written from its
        ' RasterVals, and every other source goes through the 8-bit path, with IsDirty cleared
        ' after either. When CanGetValue is false nothing is written, yet LayerAdded is still
        ' raised. A missing layer shows a message instead.
        Dim lyr As GK_RasterLayer = RasterCollection.Item(LayerName)
        If Not lyr Is Nothing Then

            If lyr.CanGetValue Then
                Select Case lyr.RasterSource
                    Case LayerSource.Surfer6Grid
                        SaveGridRasterAsSurferGrid(LayerName, lyr.RasterVals, OutFileName)
                        lyr.IsDirty = False
                    Case Else
                        Save8BitRasterAsSurferGrid(LayerName, OutFileName)
                        lyr.IsDirty = False
                End Select

            End If

            RaiseEvent LayerAdded(LayerName)

        Else
                MessageBox.Show("The Layer " & LayerName & "was not found in the Map!", "Save Failed")

        End If


    End Sub

    Private Sub Save8BitRasterAsSurferGrid(ByVal LayerName As String, _
    Optional ByVal OutFileName As String = "NotSet")
        ' Writes the layer as a Surfer 6 grid through SurferLib, plus a ".gdw" world file and a
        ' ".COL_TAB" colour palette that share the grid's base name, so "depth.grd" also gets
        ' "depth.gdw" and "depth.COL_TAB".
        Dim OutFile As String
        Dim lyr As New GK_RasterLayer
        Dim Result As DialogResult
        Dim GridFileMaker As New SurferOperations.SurferLib
        Dim WorldFileMaker As New WorldFileSubs

        If OutFileName = "NotSet" Then
            With SaveFileDlg
                .Filter = "Grid Files (*.grd)|*.grd"
                .FilterIndex = 0
                .Title = "Create a Grid File"
                .OverwritePrompt = True
                .InitialDirectory = Path.GetDirectoryName(LayerName)
                .FileName = Path.GetFileNameWithoutExtension(LayerName)
            End With
            Result = SaveFileDlg.ShowDialog()

            OutFile = SaveFileDlg.FileName
            ' Cancel writes nothing; the file name read above is used only after OK.
            If Result = Windows.Forms.DialogResult.OK Then

                lyr = RasterCollection.Item(LayerName)
                If lyr Is Nothing = False Then
                    ' The layer's LayerName becomes the output path before the grid is written.
                    ' The palette call still gets the original LayerName argument, and wrapping it
                    ' in parentheses passes a copy that SaveColorPalette cannot change.
                    lyr.LayerName = OutFile
                    GridFileMaker.SaveSurfer6Grid(lyr, OutFile)
                    WorldFileMaker.CreateWorldFile(Path.ChangeExtension(OutFile, ".gdw"), lyr.UpperLeftY, lyr.UpperLeftX, _
                                   lyr.XResolution, lyr.YResolution, lyr(0), lyr(254), lyr.Units, lyr.DecimalPrecision)
                    SaveColorPalette(Path.ChangeExtension(OutFile, ".COL_TAB"), (LayerName))
                End If
                '=================================================================================
            End If
        Else
            ' Direct path: OutFileName is written without a dialog, with the same sidecars as the
            ' dialog path.
            OutFile = OutFileName
            lyr = RasterCollection.Item(LayerName)
            If lyr Is Nothing = False Then
                lyr.LayerName = OutFile
                GridFileMaker.SaveSurfer6Grid(lyr, OutFile)
                WorldFileMaker.CreateWorldFile(Path.ChangeExtension(OutFile, ".gdw"), lyr.UpperLeftY, lyr.UpperLeftX, _
                               lyr.XResolution, lyr.YResolution, lyr(0), lyr(254), lyr.Units, lyr.DecimalPrecision)
                SaveColorPalette(Path.ChangeExtension(OutFile, ".COL_TAB"), (LayerName))
            End If

        End If


    End Sub


End Class
