Option Compare Text
Option Strict Off
Option Explicit On
Imports RalbeFen.Structures
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Drawing
Imports System.Data.OleDb

Partial Public Class MapDisplayControl
    Inherits System.Windows.Forms.UserControl

#Region "Image Loading and Saving"


    ''' <summary>
    ''' Builds a raster from one or more LAS files, saves it as a Surfer grid and reloads it from
    ''' that grid, so the layer left on the map is the grid copy. A null CropExtents rasterizes the
    ''' full extent of the files.
    ''' </summary>
    Public Sub LoadLIDARLASFiles(ByVal LASFileNames As String(), ByVal DestinationFileName As String, ByVal CropExtents As Extents, ByVal OutputResolution As Double, ByVal IncludedClasses As collections.generic.list(Of Integer), ByVal ConvertToFeet As Boolean)

        Dim LASTools As New imgLASTools
        Dim outLasRaster As GK_RasterLayer
        ' The destination name is made unique first, so an existing file of the same name is never
        ' overwritten.
        DestinationFileName = CommonFunctions.HandleDuplicateFileNameByNumberedAppendages(DestinationFileName)

        If CropExtents IsNot Nothing Then
            outLasRaster = LASTools.ExtractRasterByExtentsFromLASFiles(LASFileNames, DestinationFileName, CropExtents, OutputResolution, IncludedClasses, ConvertToFeet)
        Else
            outLasRaster = LASTools.ReadLASToRaster(LASFileNames, DestinationFileName, OutputResolution, IncludedClasses, ConvertToFeet)
        End If

        If outLasRaster IsNot Nothing Then
            ' The layer must be in the collection before the grid save, since
            ' SaveSurfaceAsSurferGrid looks it up by layer name.
            RasterCollection.Add(outLasRaster) 'Load Raster into Raster Collection
            outLasRaster.LoadColorPalFromFile(CommonFunctions.mDefColorTable)
            SaveSurfaceAsSurferGrid(outLasRaster.LayerName, DestinationFileName)
            ' The in-memory layer is removed before the grid is loaded, so the reloaded grid does
            ' not sit beside a second layer with the same name.
            RemoveLayer(outLasRaster.LayerName)
            LoadSurferGrid(outLasRaster.LayerName)
            ' Lets queued window messages, such as repaints from the reload, run before the active
            ' layer is set and listeners are told.
            Application.DoEvents()
            mActiveLayer = outLasRaster.LayerName
            RaiseEvent LayerAdded(outLasRaster.LayerName)

            ' The temporary raster is disposed only after its name has been used; the map keeps
            ' the layer loaded from the grid.
            outLasRaster.Dispose()
            outLasRaster = Nothing
        Else
            MessageBox.Show("No Lidar Found for Defined Area!")
        End If
    End Sub

    ''' <summary>
    ''' Loads raster file
    ''' </summary>
    ''' <param name="ImageFileName">Name of the image file to load</param>
    ''' <param name="WorldFileName">Name of the worldfile to recover georeferencing info from</param>
    ''' <param name="ULX">X coordinate of the upper left corner of the image</param>
    ''' <param name="ULY">Y coordinate of the upper left corner of the image</param>
    ''' <param name="XRes">X resolution of pixels</param>
    ''' <param name="YRes">Y resolution of pixels - should be negative for north up images</param>
    Public Function LoadRaster(ByVal ImageFileName As String, ByVal WorldFileName As String, ByVal ULX As Double, ByVal ULY As Double, ByVal XRes As Double, ByVal YRes As Double) As Integer

        Dim MapRaster As New GK_RasterLayer
        Dim LRx As Double
        Dim LRy As Double


        'Load New Bitmap
        MapRaster.emBitmap = New Bitmap(ImageFileName)


        'Load Parameters for Bitmap Backdrop to the Map
        Using CurrentFileStream As New FileStream(WorldFileName, FileMode.Open)
        Dim CurrentStreamReader As New StreamReader(CurrentFileStream)
        XRes = Convert.ToDouble(CurrentStreamReader.ReadLine)
        ' The rotation terms are read only to advance the reader; they are not applied.
        Dim L3 As String = CurrentStreamReader.ReadLine
        Dim L4 As String = CurrentStreamReader.ReadLine
        ' The y size is stored positive, so the lower right Y below is found by subtracting from
        ' the upper left Y.
        YRes = Math.Abs(Convert.ToDouble(CurrentStreamReader.ReadLine))
        ULX = Convert.ToDouble(CurrentStreamReader.ReadLine)
        ULY = Convert.ToDouble(CurrentStreamReader.ReadLine)
        CurrentStreamReader.Close()
        CurrentFileStream.Close()
        End Using


        MapRaster.LayerName = ImageFileName
        MapRaster.CanGetValue = False
        MapRaster.RasterWidth = MapRaster.emBitmap.Width
        MapRaster.RasterHeight = MapRaster.emBitmap.Height
        MapRaster.XResolution = XRes
        MapRaster.YResolution = YRes
        MapRaster.UpperLeftX = ULX
        MapRaster.UpperLeftY = ULY
        With MapRaster
            ' The extent keeps its fractional map units, e.g. 333 px at 0.3 gives 99.9.
            LRx = .RasterWidth * XRes
            LRy = .RasterHeight * YRes
            .LowerRightX = .UpperLeftX + LRx
            .LowerRightY = .UpperLeftY - LRy
            .Units = ""
            .Visible = True
            .CenterX = .UpperLeftX + LRx * 0.5
            .CenterY = .UpperLeftY - LRy * 0.5

        End With

        'Load Raster into Raster Collection
        RasterCollection.Add(MapRaster)

        'Fire the layer added event to add layer to combo-boxes with raster layers
        RaiseEvent LayerAdded(MapRaster.LayerName)

        'Draw the map
        DrawMap()

        Return RasterCollection.Count

    End Function

    ''' <summary>
    ''' Loads map image and a raster.
    ''' </summary>
    ''' <param name="MapRaster">Raster object to retrieve raster data from</param>
    Public Function LoadRaster(ByVal MapRaster As GK_RasterLayer) As Integer

        Dim MapBitmap As New GK_RasterLayer
        ' The collection holds the result of Clone, not the caller's instance.
        MapBitmap = MapRaster.Clone

        'Load Raster into Raster Collection
        RasterCollection.Add(MapBitmap)

        'Fire the layer added event to add layer to combo-boxes with raster layers
        RaiseEvent LayerAdded(MapBitmap.LayerName)

        ' Only the first load while the map is unscaled fits the view to the extents; later loads
        ' keep the current view.
        If IsMapScaled = False Then
            ScaleToExtents()
        End If

        'Draw the map
        DrawMap()

        Return RasterCollection.Count

    End Function
    ''' <summary>
    ''' Load an *.ARX file
    ''' </summary>
    ''' <param name="FileName"></param>
    ''' <remarks>
    ''' Enviromental Systems Research Institue streamlined raster file
    ''' Alernate format to Image File
    ''' 
    ''' </remarks>
    Public Function Load_ARX(ByVal FileName As String) As String()
        Dim clsARx As New imgARXLib
        Dim RasterChannels() As ARXChannelRaster
        Dim ChannelName() As String
        Dim NewRaster As GK_RasterLayer
        Dim BandCtr As Integer

        ' Each channel becomes its own layer named "FileName-ChannelName".
        RasterChannels = clsARx.Read_ARX_File(FileName)

        'Fill channel names array
        ReDim ChannelName(RasterChannels.Length - 1)

        'Move each high res raster from RasterChannels to the RasterCollection
        For BandCtr = 0 To RasterChannels.Length - 1
            NewRaster = RasterChannels(BandCtr).GetDeskTopRaster
            NewRaster.Visible = True
            NewRaster.RasterSource = LayerSource.ARXFile
            NewRaster.LayerName = FileName & "-" & RasterChannels(BandCtr).ChannelName
            NewRaster.MinValue = RasterChannels(BandCtr).MinRate
            NewRaster.MaxValue = RasterChannels(BandCtr).MaxRate
            NewRaster.ImageValues = RasterChannels(BandCtr).Values
            NewRaster.Units = RasterChannels(BandCtr).Units
            RasterCollection.Add(NewRaster)
            ChannelName(BandCtr) = NewRaster.LayerName
        Next BandCtr

        'Fire the layer added event to add layer to combo-boxes with raster layers
        For Each AddedLayerName As String In ChannelName
            RaiseEvent LayerAdded(AddedLayerName)
        Next

        ' No DrawMap here; the flag marks the scaling as changed for later drawing.
        MapScalingChanged = True

        ' The returned array has one entry per channel.
        Return ChannelName

    End Function

    Public Sub LoadBILFile(ByVal BILFile As String, ByVal ColorTab As String)
        Dim BilClass As New imgBILSupport
        Dim BilRaster As GK_RasterLayer

        BilRaster = BilClass.LoadBilFIle(BILFile, ColorTab)
        BilRaster.Visible = True

        'Load Raster into Raster Collection
        RasterCollection.Add(BilRaster)

        'Fire the layer added event to add layer to combo-boxes with raster layers
        RaiseEvent LayerAdded(BilRaster.LayerName)

        'display the bil file raster image
        DrawMap()
    End Sub
    ''' <summary>
    ''' Load a geo bitmap
    ''' </summary>
    ''' <param name="BMPFileName">Name of the bitmap that has a companeion file *.BPW or *.BMP.AUX.XML file.</param>
    Public Sub LoadGeoBMP(ByVal BMPFileName As String)
        Dim WrldFile As String
        Dim BMPRaster As New GK_RasterLayer  'Holds information for the raster.
        Dim oWorldFile As New WorldFileSubs
        Dim ULx As Double, ULy As Double
        Dim XRes As Double, YRes As Double
        Dim SpecCoeff(255) As Double
        Dim SpecCoeff0 As Double, SpecCoeff1 As Double
        Dim mapUnits As String = ""
        Dim XLength As Double
        Dim YLength As Double
        Dim DecimalPrecision As Integer
        Dim UseTransparencyRange As Boolean
        Dim InterpolMode As Integer
        Dim BrightAdj As Single

        'use the world file with the same root name as the tiff
        WrldFile = oWorldFile.GetWorldFileName(BMPFileName)

        'Determine if the world file for geo bitmap exists
        If New FileInfo(WrldFile).Exists Then
            Dim SourceBitmap As New Bitmap(BMPFileName)
            ' 8-bit indexed bitmaps are treated as single-band value rasters; any other pixel
            ' format is loaded as a multi-band image.
            If (SourceBitmap.PixelFormat = Imaging.PixelFormat.Format8bppIndexed) Then

                'The geo bmp read will dispose of the GDI bitmap.
                'geo bmp
                oWorldFile.ReadWorldFile(WrldFile, ULy, ULx, XRes, YRes, SpecCoeff0, SpecCoeff1, mapUnits, DecimalPrecision)

                'Store the world file parameters in the world file information object.
                BMPRaster.Units = mapUnits
                BMPRaster.DecimalPrecision = DecimalPrecision

                'Store bitmap parameters in RasterLayer object.
                BMPRaster.CanGetValue = True
                BMPRaster.RasterSource = LayerSource.BMPFile
                'Clone the bitmap since we will dispose of the GDI bit map.
                BMPRaster.emBitmap = CloneBitmap(SourceBitmap)

                BMPRaster.CalcImageValueArray(SpecCoeff0, SpecCoeff1)

                ' The value array must be built from SourceBitmap before it is disposed.
                BMPRaster.RasterVals = BMPRaster.CreateSingleArrayfromBitmap(SourceBitmap)

                SourceBitmap.Dispose()
                SourceBitmap = Nothing

                'Load the multi band geo bmp.
            Else
                'Load the world file information and the return the wolrd file
                'info object for use in defining the multiband band data arrays.

                oWorldFile.ReadWorldFile24(WrldFile, ULy, ULx, XRes, YRes, BMPRaster.BandOrder, BMPRaster.BandData, UseTransparencyRange, InterpolMode, BrightAdj)

                'Store the bitmap in the emBitmap which is the GDI bitmap object.
                'In this case the original bitmap is used since it is need for
                'the rasters GDI Sub-Image Bitmap array (SIBA)

                BMPRaster.emBitmap = SourceBitmap
                BMPRaster.RasterSource = LayerSource.MB_BMPFile
                BMPRaster.InterpolationMode = InterpolMode
                BMPRaster.BrightnessAdjust = BrightAdj
            End If


            BMPRaster.LayerName = BMPFileName

            'If the bitmap doesn't have embedded resolution and geo reference 
            'information, set the resolution and geo reference with information from the 
            'world file.
            With BMPRaster
                .RasterWidth = .emBitmap.Width   'Bitmap width in pixels.
                .Visible = True  'This is a background image so we display it.
                .RasterHeight = .emBitmap.Height 'Bitmap height in pixels.
                .XResolution = XRes  'Hor. resolution of bitmap, size of pixels in x direction.
                .YResolution = YRes  'Vertical resolution, size of pixels in y direction.
                .UpperLeftX = ULx 'Real world location of upper left corner of geo bitmap.
                .UpperLeftY = ULy 'Real world location of upper left corner of geo bitmap.

                XLength = .RasterWidth * XRes
                ' YRes is used as a positive size, so the lower right Y lies below the upper left
                ' Y.
                YLength = .RasterHeight * YRes

                .LowerRightX = .UpperLeftX + XLength 'Real world location of lower right corner of geo bitmap.
                .LowerRightY = .UpperLeftY - YLength 'Real world location of lower right corner of geo bitmap.

                .CenterX = .UpperLeftX + XLength * 0.5
                .CenterY = .UpperLeftY - YLength * 0.5

            End With

            'Load Raster into Raster Collection
            RasterCollection.Add(BMPRaster)

            'Fire the layer added event to add layer to combo-boxes with raster layers
            RaiseEvent LayerAdded(BMPRaster.LayerName)

            DrawMap()
        Else
            MessageBox.Show("Load BMP Failed, No BPW File!")
        End If

    End Sub

    ''' <summary>
    ''' Does nothing when the file does not exist. The world file only supplies band order, band
    ''' data and interpolation; position and resolution come from the decoder.
    ''' </summary>
    Public Sub LoadJP2File(ByVal JP2FileName As String)


        Dim oRaster As New GK_RasterLayer
        Dim XLength As Double
        Dim YLength As Double
        Dim UseTransparencyRange As Boolean
        Dim InterpolMode As Drawing2D.InterpolationMode
        Dim BrightAdj As Single


        If New FileInfo(JP2FileName).Exists Then
            Dim Jpegdecoder As New GKCompressedImage.Extractor

            Jpegdecoder.OpenJP2(JP2FileName)

            oRaster.BandCount = Jpegdecoder.BandsCount


            Dim oWrldFile As New WorldFileSubs
            Dim JW_File As String = oWrldFile.GetWorldFileName(JP2FileName)

            If New FileInfo(JW_File).Exists Then
                oWrldFile.ReadWorldFile24(JW_File, oRaster.UpperLeftY, oRaster.UpperLeftX, _
                                          oRaster.XResolution, oRaster.YResolution, oRaster.BandOrder, oRaster.BandData, _
                                          UseTransparencyRange, InterpolMode, BrightAdj)
            Else
                ' Without a world file one is written from the decoder's georeference with default
                ' RGB band order, then read back so both branches fill the same fields.
                Dim BandOrderArray As Integer() = {1, 2, 3}
                Dim BandDataArray As String() = {"RED", "GREEN", "BLUE"}

                oWrldFile.CreateWorldFile24(JW_File, _
                              Jpegdecoder.YUL, Jpegdecoder.XUL, _
                              Math.Abs(Jpegdecoder.XRes), Math.Abs(Jpegdecoder.YRes), _
                              BandOrderArray, BandDataArray, _
                              False, _
                              Drawing2D.InterpolationMode.HighQualityBicubic, 1.0F)

                oWrldFile.ReadWorldFile24(JW_File, oRaster.UpperLeftY, oRaster.UpperLeftX, _
                           oRaster.XResolution, oRaster.YResolution, oRaster.BandOrder, oRaster.BandData, _
                           UseTransparencyRange, InterpolMode, BrightAdj)
            End If
            oRaster.RasterSource = LayerSource.JPEG2000

            With oRaster
                .LayerName = JP2FileName
                .InterpolationMode = InterpolMode

                .Visible = True
                .CanGetValue = False 'Need to switch this flag if raster contains float vals
                ' These overwrite the world file values for size, resolution and corner with the
                ' decoder's, taking resolutions as absolute values.
                .RasterWidth = CInt(Jpegdecoder.Width)
                .RasterHeight = CInt(Jpegdecoder.Height)
                .XResolution = Math.Abs(Jpegdecoder.XRes)
                .YResolution = Math.Abs(Jpegdecoder.YRes)
                .UpperLeftX = Jpegdecoder.XUL  'Real world location of upper left corner of geo bitmap.
                .UpperLeftY = Jpegdecoder.YUL  'Real world location of upper left corner of geo bitmap.
                XLength = .RasterWidth * .XResolution
                YLength = .RasterHeight * .YResolution
                .LowerRightX = .UpperLeftX + XLength
                .LowerRightY = .UpperLeftY - YLength
                .Units = ""
                .CenterX = .UpperLeftX + XLength * 0.5
                .CenterY = .UpperLeftY - YLength * 0.5
            End With
            Jpegdecoder.Close()
            Jpegdecoder = Nothing
            RasterCollection.Add(oRaster)
            RaiseEvent LayerAdded(oRaster.LayerName)

            If IsMapScaled = False Then
                ScaleToExtents()
            End If

            DrawMap()


        End If

    End Sub
    ''' <summary>
    ''' Does nothing when the file does not exist. A missing world file is created from the
    ''' decoder's georeference before loading.
    ''' </summary>
    Public Sub LoadSIDFile(ByVal SIDFileName As String)

        Dim JpegLogF As String
        Dim oRaster As New GK_RasterLayer
        Dim SIDFile As New FileInfo(SIDFileName)
        Dim JpegFile As FileInfo
        Dim oWrldFile As WorldFileSubs
        Dim Jpegdecoder As New GKCompressedImage.Extractor
        Dim XLength As Double
        Dim YLength As Double
        Dim UseTransparencyRange As Boolean
        Dim InterpolMode As Drawing2D.InterpolationMode
        Dim BrightAdj As Single

        If (SIDFile.Exists) Then


            oRaster.RasterSource = LayerSource.SIDFile

            oWrldFile = New WorldFileSubs
            JpegLogF = oWrldFile.GetWorldFileName(SIDFileName)

            JpegFile = New FileInfo(JpegLogF)

            ' An open failure is reported and no layer is built.
            Try
                Jpegdecoder.OpenSID(SIDFileName)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
                Exit Sub
            End Try

            If (JpegFile.Exists) Then

                oWrldFile.ReadWorldFile24(JpegLogF, oRaster.UpperLeftY, oRaster.UpperLeftX, _
                                          oRaster.XResolution, oRaster.YResolution, oRaster.BandOrder, oRaster.BandData, _
                                          UseTransparencyRange, InterpolMode, BrightAdj)
            ElseIf Jpegdecoder.BandsCount = 1 Then
                Dim BandOrderArray As Integer() = {1, 1, 1}
                Dim BandDataArray As String() = {"RED", "GREEN", "BLUE"}

                oWrldFile.CreateWorldFile24(JpegLogF, _
                              Jpegdecoder.YUL, Jpegdecoder.XUL, _
                              Math.Abs(Jpegdecoder.XRes), Math.Abs(Jpegdecoder.YRes), _
                              BandOrderArray, BandDataArray, _
                              False, _
                              Drawing2D.InterpolationMode.HighQualityBicubic, 1.0F)

                oWrldFile.ReadWorldFile24(JpegLogF, oRaster.UpperLeftY, oRaster.UpperLeftX, _
                           oRaster.XResolution, oRaster.YResolution, oRaster.BandOrder, oRaster.BandData, _
                           UseTransparencyRange, InterpolMode, BrightAdj)
            ElseIf Jpegdecoder.BandsCount > 1 Then
                Dim BandOrderArray As Integer() = {1, 2, 3}
                Dim BandDataArray As String() = {"RED", "GREEN", "BLUE"}

                oWrldFile.CreateWorldFile24(JpegLogF, _
                              Jpegdecoder.YUL, Jpegdecoder.XUL, _
                              Math.Abs(Jpegdecoder.XRes), Math.Abs(Jpegdecoder.YRes), _
                              BandOrderArray, BandDataArray, _
                              False, _
                              Drawing2D.InterpolationMode.HighQualityBicubic, 1.0F)

                oWrldFile.ReadWorldFile24(JpegLogF, oRaster.UpperLeftY, oRaster.UpperLeftX, _
                           oRaster.XResolution, oRaster.YResolution, oRaster.BandOrder, oRaster.BandData, _
                           UseTransparencyRange, InterpolMode, BrightAdj)
            End If

            Try
                With oRaster
                    .BandCount = Jpegdecoder.BandsCount
                    .LayerName = SIDFileName
                    ' Nothing for this enum is 0, InterpolationMode.Default, so an unset or
                    ' Default mode becomes HighQualityBicubic.
                    If InterpolMode = Nothing Then InterpolMode = Drawing2D.InterpolationMode.HighQualityBicubic ' Used to always interpolate required by printing routines
                    .InterpolationMode = InterpolMode

                    .Visible = True
                    .CanGetValue = False 'Need to switch this flag if raster contains float vals
                    .RasterWidth = Convert.ToInt32(Jpegdecoder.Width)
                    .RasterHeight = Convert.ToInt32(Jpegdecoder.Height)
                    .XResolution = Math.Abs(Jpegdecoder.XRes)
                    .YResolution = Math.Abs(Jpegdecoder.YRes)
                    .UpperLeftX = Jpegdecoder.XUL  'Real world location of upper left corner of geo bitmap.
                    .UpperLeftY = Jpegdecoder.YUL  'Real world location of upper left corner of geo bitmap.
                    XLength = .RasterWidth * .XResolution
                    YLength = .RasterHeight * .YResolution
                    .LowerRightX = .UpperLeftX + XLength
                    .LowerRightY = .UpperLeftY - YLength
                    .Units = ""
                    .CenterX = .UpperLeftX + XLength * 0.5
                    ' Here the centre is measured down from the upper left, e.g. upper left Y
                    ' 1000, 200 rows of 2 units: lower right 600, centre 800.
                    .CenterY = .UpperLeftY - YLength * 0.5
                End With
            Catch ex As GKCompressedImage.ExtractorErrorsException
                MessageBox.Show(ex.Message)
                Exit Sub
            Finally
                Jpegdecoder.Close()
                Jpegdecoder = Nothing
            End Try

            RasterCollection.Add(oRaster)

            'Fire the layer added event to add layer to combo-boxes with raster layers
            RaiseEvent LayerAdded(oRaster.LayerName)

            If IsMapScaled = False Then
                ScaleToExtents()
            End If

            DrawMap()


        End If

    End Sub

    ''' <summary>
    ''' Loads geotif file
    ''' </summary>
    ''' <param name="TifFileName">Name of the geotiff file to load</param>
    Public Sub LoadGeoTIF(ByVal TifFileName As String)

        ' Loads through the TIFF reader. On success the layer is added and announced but the map
        ' is not redrawn here.
        Dim TiffRead As New TiffReader.TiffFunctions
        Dim MapRaster As GK_RasterLayer

        Dim StartTime As Integer = My.Computer.Clock.TickCount

        MapRaster = TiffRead.ReadTif(TifFileName)

        Dim ReadTime As Integer = My.Computer.Clock.TickCount

        If MapRaster Is Nothing Then
            MessageBox.Show("Load GeoTif Failed")
            Exit Sub
        End If

        RasterCollection.Add(MapRaster)
        RaiseEvent LayerAdded(MapRaster.LayerName)

    End Sub

    ''' <summary>
    ''' The reader writes into MapRaster through OutRas; a missing bitmap afterwards counts as
    ''' failure, and then nothing is added or announced.
    ''' </summary>
    Public Sub LoadGeoTIFWithGDAL(ByVal TifFileName As String)


        Dim MapRaster As New GK_RasterLayer
        GDALRasterReader = New GDALRasterDataSet
        GDALRasterReader.OutRas = MapRaster
        GDALRasterReader.OpenDataset(TifFileName)
        If MapRaster.emBitmap IsNot Nothing Then
            RasterCollection.Add(MapRaster)
            RaiseEvent LayerAdded(MapRaster.LayerName)
            ' The reader is cleared only on success; after a failure it stays assigned.
            GDALRasterReader = Nothing
            DrawMap()
        End If

    End Sub


    ''' <summary>
    ''' Adds Ras as given; no LayerAdded event is raised.
    ''' </summary>
    Public Sub LoadBitmap(ByVal bm As Bitmap, ByVal Ras As GK_RasterLayer)
        RasterCollection.Add(Ras)
        DrawMap()

    End Sub
    ''' <summary>
    ''' Loads geo jpeg file
    ''' </summary>
    ''' <param name="JPGFileName">Name of the jpeg file to load</param>
    Public Function LoadGeoJPEG(ByVal JPGFileName As String) As Integer

        Dim JpegRaster As New GK_RasterLayer
        Dim oWorldFile As New WorldFileSubs
        Dim XResolution As Double
        Dim YResolution As Double
        Dim ULx As Double
        Dim ULy As Double
        Dim WldFilename As String
        Dim BandDataArray(2) As String
        Dim BandOrderArray(2) As Integer
        Dim UseTransparencyRange As Boolean
        Dim BrightAdj As Single
        Dim LowerX As Double
        Dim LowerY As Double

        'use the world file with the same root name as the Jpeg
        WldFilename = oWorldFile.GetWorldFileName(JPGFileName)

        'Determine if the world file for the Jpeg exists
        If New FileInfo(WldFilename).Exists Then
            JpegRaster.emBitmap = New Bitmap(JPGFileName)


            ' ReadWorldFile24 takes the upper left Y before X; band order and data go into local
            ' arrays and are not stored on the layer.
            oWorldFile.ReadWorldFile24(WldFilename, ULy, ULx, _
                                       XResolution, YResolution, BandOrderArray, BandDataArray, _
                                       UseTransparencyRange, JpegRaster.InterpolationMode, BrightAdj)


            'Store bitmap parameters in RasterLayer object.
            JpegRaster.LayerName = JPGFileName
            JpegRaster.CanGetValue = False  ' cant get an image value at a specific geo location with a jpg, only with the associated VAT array loaded from an external file
            JpegRaster.RasterWidth = JpegRaster.emBitmap.Width 'Bitmap width in pixels.
            JpegRaster.Visible = True
            JpegRaster.RasterHeight = JpegRaster.emBitmap.Height 'Bitmap height in pixels.
            JpegRaster.XResolution = XResolution 'Hor. resolution of bitmap, size of pixels in x direction.
            JpegRaster.YResolution = YResolution 'Vertical resolution, size of pixels in y direction.
            JpegRaster.UpperLeftX = ULx 'Real world location of upper left corner of geo bitmap.
            JpegRaster.UpperLeftY = ULy 'Real world location of upper left corner of geo bitmap.

            With JpegRaster
                LowerX = .RasterWidth * XResolution
                LowerY = .RasterHeight * YResolution


                .LowerRightX = .UpperLeftX + LowerX
                .LowerRightY = .UpperLeftY - LowerY

                .Units = ""
                .CenterX = .UpperLeftX + LowerX * 0.5
                .CenterY = .UpperLeftY - LowerY * 0.5
            End With

            JpegRaster.RasterSource = LayerSource.JPGFile

            'Load Raster into Raster Collection
            RasterCollection.Add(JpegRaster)

            'Fire the layer added event to add layer to combo-boxes with raster layers
            RaiseEvent LayerAdded(JpegRaster.LayerName)
            LoadGeoJPEG = 0

        Else
            MessageBox.Show("Load JPG Failed, No JGW File!")
            LoadGeoJPEG = 1
        End If

    End Function


    ''' <summary>
    ''' Turns an 8-bit indexed bitmap into a float value grid indexed (x, y), looking each palette
    ''' index up in ImageValues.
    ''' </summary>
    Private Sub CalcRasterVals(ByVal RasterIn As GK_RasterLayer)

        Dim x As Integer
        Dim y As Integer

        'Create Bitmap data structure
        Dim bmData As BitmapData = RasterIn.emBitmap.LockBits(New Rectangle(0, 0, RasterIn.emBitmap.Width, RasterIn.emBitmap.Height), ImageLockMode.ReadOnly, PixelFormat.Format8bppIndexed)

        Dim Scan0 As IntPtr = bmData.Scan0
        Dim BandIndex As Integer
        Dim BandValue As Byte

        'Count total bytes in bitmap
        Dim NumBytes As Integer = bmData.Stride * bmData.Height

        'Create an array greater than or equal to the number of bytes
        Dim data(NumBytes - 1) As Byte

        Marshal.Copy(Scan0, data, 0, NumBytes)

        With RasterIn
            ReDim .RasterVals(.RasterWidth - 1, .RasterHeight - 1)

            For y = 0 To .RasterHeight - 1
                For x = 0 To .RasterWidth - 1
                    ' Rows are addressed by stride, not width, so the padding bytes at each row
                    ' end are skipped.
                    BandIndex = y * bmData.Stride + x
                    BandValue = data(BandIndex)

                    ' Only indices 0 to 254 are looked up, so ImageValues needs at least 255
                    ' entries; index 255 is stored as 1.70141E+38.
                    If BandValue < ByteNullVal Then
                        .RasterVals(x, y) = Convert.ToSingle(.ImageValues(BandValue))
                    Else
                        .RasterVals(x, y) = SingleNullVal
                    End If
                Next
            Next
        End With


        ' The copy in data is independent of the bitmap, so unlocking after the loop does not
        ' affect the values read.
        RasterIn.emBitmap.UnlockBits(bmData)

    End Sub
#End Region

    ''' <summary>
    ''' "NotSet" means ask for the file with a dialog. Under Option Compare Text the test ignores
    ''' case, so "notset" also opens it. srcRaster lets the pixels of another layer be saved under a
    ''' name suggested from LayerName.
    ''' </summary>
    Public Sub SaveImageAsBMP(ByVal LayerName As String, Optional ByVal OutFileName As String = "NotSet", Optional ByVal Folder As String = Nothing, Optional ByVal srcRaster As String = Nothing)

        Dim strDestinationfile As String
        Dim MapRaster As New GK_RasterLayer

        Dim oWorldFile As WorldFileSubs

        If OutFileName = "NotSet" Then
            'Setup Dialog window to create new Bitmap file
            With SaveFileDlg
                .Filter = "BMP Files (*.bmp)|*.bmp"
                .FilterIndex = 0
                .Title = "Create a BMP File"
                .OverwritePrompt = True
                If Folder IsNot Nothing Then
                    .InitialDirectory = Folder
                Else

                    ' With no folder given, the dialog opens in the folder of the layer's file
                    ' path.
                    .InitialDirectory = System.IO.Path.GetDirectoryName(LayerName)
                End If

                .FileName = System.IO.Path.ChangeExtension(LayerName, ".bmp")

                If SaveFileDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    oWorldFile = New WorldFileSubs
                    strDestinationfile = .FileName
                    If srcRaster IsNot Nothing Then
                        MapRaster = RasterCollection.Item(srcRaster)
                    Else
                        MapRaster = RasterCollection.Item(LayerName)
                    End If

                    'Write out new image file.
                    If MapRaster IsNot Nothing Then
                        MapRaster.emBitmap.Save(strDestinationfile, ImageFormat.Bmp)
                        ' The .bpw is written next to the image with the layer's own band order
                        ' and data, upper left Y before X, and brightness 0.
                        oWorldFile.CreateWorldFile24(System.IO.Path.ChangeExtension(strDestinationfile, ".bpw"), MapRaster.UpperLeftY, _
                                                  MapRaster.UpperLeftX, _
                                                  MapRaster.XResolution, _
                                                  MapRaster.YResolution, _
                                                  MapRaster.BandOrder, _
                                                  MapRaster.BandData, False, Drawing2D.InterpolationMode.HighQualityBicubic, 0.0F)

                        ' The event carries the new file's path, but the file is not added to the
                        ' collection.
                        RaiseEvent LayerAdded(strDestinationfile)
                    End If

                End If

            End With
        Else 'SaveAs without requestion a file
            oWorldFile = New WorldFileSubs
            strDestinationfile = OutFileName

            MapRaster = RasterCollection.Item(LayerName)

            'Write out new image file.
            If MapRaster IsNot Nothing Then
                MapRaster.emBitmap.Save(strDestinationfile, ImageFormat.Bmp)
                oWorldFile.CreateWorldFile24(System.IO.Path.ChangeExtension(strDestinationfile, ".bpw"), MapRaster.UpperLeftY, MapRaster.UpperLeftX, _
                                                          MapRaster.XResolution, _
                                                          MapRaster.YResolution, _
                                                          MapRaster.BandOrder, _
                                                          MapRaster.BandData, False, Drawing2D.InterpolationMode.HighQualityBicubic, 0.0F)
                RaiseEvent LayerAdded(strDestinationfile)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Same contract as SaveImageAsBMP but writes a JPEG with a .jgw world file. Band order is
    ''' always written as 1,2,3 red, green, blue, whatever the layer holds.
    ''' </summary>
    Public Sub SaveImageAsJPG(ByVal LayerName As String, Optional ByVal OutFileName As String = "NotSet", Optional ByVal Folder As String = Nothing, Optional ByVal srcRaster As String = Nothing)

        Dim strDestinationfile As String
        Dim JPGRaster As New GK_RasterLayer
        Dim oWorldFile As New WorldFileSubs
        If OutFileName = "NotSet" Then
            With SaveFileDlg
                .Filter = "JPG Files (*.jpg)|*.jpg"
                .FilterIndex = 0
                .Title = "Create a JPG File"
                .OverwritePrompt = True
                If Not Folder Is Nothing Then
                    .InitialDirectory = Folder
                Else
                    .InitialDirectory = System.IO.Path.GetDirectoryName(LayerName)
                End If
                .FileName = System.IO.Path.ChangeExtension(LayerName, ".jpg")

                Dim DlgResult As Windows.Forms.DialogResult = SaveFileDlg.ShowDialog
                ' FileName is read before the result is checked, but it is only used when the user
                ' pressed OK.
                strDestinationfile = .FileName

                Select Case DlgResult
                    Case Windows.Forms.DialogResult.OK

                        If srcRaster IsNot Nothing Then
                            JPGRaster = RasterCollection.Item(srcRaster)
                        Else
                            JPGRaster = RasterCollection.Item(LayerName)
                        End If

                        If Not JPGRaster Is Nothing Then


                            JPGRaster.emBitmap.Save(strDestinationfile, ImageFormat.Jpeg)
                            Dim Bands As Integer() = New Integer(2) {}
                            Dim Names As String() = New String(2) {}
                            Bands(0) = 1 : Bands(1) = 2 : Bands(2) = 3
                            Names(0) = "RED" : Names(1) = "GREEN" : Names(2) = "BLUE"
                            oWorldFile.CreateWorldFile24(System.IO.Path.ChangeExtension(strDestinationfile, ".jgw"), JPGRaster.UpperLeftY, JPGRaster.UpperLeftX, _
                                                         JPGRaster.XResolution, _
                                                         JPGRaster.YResolution, _
                                                         Bands, _
                                                         Names, False, Drawing2D.InterpolationMode.HighQualityBicubic, 0.0F)

                            RaiseEvent LayerAdded(strDestinationfile)

                        End If
                End Select


            End With
        Else 'With out file set

            strDestinationfile = OutFileName
            JPGRaster = RasterCollection.Item(LayerName)


            If Not JPGRaster Is Nothing Then
                Dim Bands As Integer() = New Integer(2) {}
                Dim Names As String() = New String(2) {}
                Bands(0) = 1 : Bands(1) = 2 : Bands(2) = 3
                Names(0) = "RED" : Names(1) = "GREEN" : Names(2) = "BLUE"
                ' In this branch the .jgw is written before the image, so a failed image save can
                ' leave a world file without its JPEG.
                oWorldFile.CreateWorldFile24(System.IO.Path.ChangeExtension(strDestinationfile, ".jgw"), JPGRaster.UpperLeftY, JPGRaster.UpperLeftX, _
                                                         JPGRaster.XResolution, _
                                                         JPGRaster.YResolution, _
                                                         Bands, _
                                                         Names, False, Drawing2D.InterpolationMode.HighQualityBicubic, 0.0F)

                JPGRaster.emBitmap.Save(strDestinationfile, ImageFormat.Jpeg)
                RaiseEvent LayerAdded(strDestinationfile)
            End If
        End If


    End Sub


End Class 'MapDisplayControl
