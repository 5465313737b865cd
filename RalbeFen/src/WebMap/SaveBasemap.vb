Option Compare Text
Imports System.IO
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.IO.Path
Imports GK_GDAL.GdalRaster
Imports OSGeo
Imports GK_GDAL
Imports RalbeFen.WebMap.Topology
Namespace WebMap
    ''' <summary>
    ''' Saves the current map view from a WMS server or a tile service as one georeferenced raster
    ''' in the local UTM zone, with a world file. All members are Shared.
    ''' </summary>
    Public Class SaveBasemap

        ''' <summary>
        ''' This is Shared: SaveWebmap sets it and the progress handler reads it, so it holds the
        ''' control of the most recent save.
        ''' </summary>
        Private Shared _DestMapControl As MapDisplayControl

        ''' <summary>
        ''' Method to save a set of tiles retrieved from an internet mapping service into one raster file.
        ''' Note that tiles will first be stitched into a GDI+ Bitmap and then reprojected.  If very large
        ''' images are be created it would be necessary to write raster results after each reprojection.
        ''' </summary>
        ''' <param name="DestMapControl">The current GK Map Control object</param>
        ''' <param name="SelectedProvider">The webmapping service provider name</param>
        ''' <param name="ext">The file extension to be used when saving the image</param>
        ''' <param name="SourceWasNirRedGreen">A boolean value indicatingn whether the export includes the near infrared band</param>
        Public Shared Function SaveWebmap(ByVal DestMapControl As MapDisplayControl, _
                                    ByVal SelectedProvider As String, _
                                    ByVal ext As String, _
                                    ByVal SourceWasNirRedGreen As Boolean) As String

            ' Returns the saved file path, or "" when the layer is not a WMS raster or the user
            ' cancels or aborts.
            _DestMapControl = DestMapControl
            Dim LayerType As String = ""
            Dim LayerSource As Structures.LayerSource
            _DestMapControl.GetLayerInfo(SelectedProvider, LayerType, LayerSource)

            ' Only a WMS raster layer or a .wms provider file is saved. Anything else returns ""
            ' without showing a dialog.
            If (LayerType = "Raster" AndAlso LayerSource = Structures.LayerSource.WMSLayer) OrElse _
                    SelectedProvider.EndsWith(".wms") Then

                Dim upperLeft, lowerRight As RalbeFen.WebMap.Topology.Point
                upperLeft = New Topology.Point(DestMapControl.ScreenExtents.grScaleLeft, DestMapControl.ScreenExtents.grScaleTop)
                lowerRight = New Topology.Point(DestMapControl.ScreenExtents.grScaleRight, DestMapControl.ScreenExtents.grScaleBottom)
                ' This starts at Retry so the dialog opens at least once; only Ignore leaves the
                ' loop.
                Dim proceed As DialogResult = Windows.Forms.DialogResult.Retry
                Dim cellSize As Double = 0
                Dim maxZoom As Integer = 18
                Dim mapBounds As Rectangle

                While proceed <> Windows.Forms.DialogResult.Ignore
                    Dim f As New frmResampleCellSize

                    Dim workingArea As System.Drawing.Rectangle = Windows.Forms.Screen.GetWorkingArea(f)
                    Dim formSize As System.Drawing.Size = f.Size

                    f.Location = New System.Drawing.Point(CInt((workingArea.Width / 2) - (formSize.Width / 2)), CInt((workingArea.Height / 2) - (formSize.Height / 2)))

                    f.ShowDialog()
                    If f.OKClick Then
                        cellSize = f.CellSize
                    Else
                        ' Cancel in the dialog ends the save with "", the same result as an
                        ' unsupported layer.
                        Return ""
                    End If

                    ' mapBounds is reset to the control's pixel size on every pass, because
                    ' DetermineZoomLevels needs the on-screen size and mapBounds is overwritten
                    ' with the tile-rounded size further down.
                    mapBounds = DestMapControl.Bounds

                    Dim map As drawParameters = DestMapControl.ScreenExtents

                    ' The zone is added to 32600, so zone 17 gives 32617, the WGS 84 UTM
                    ' north code.
                    Dim epsg As Integer = 32600 + CommonFunctions.mUTMZone
                    Dim extents As Extents = Tiling.TileCalculator.ReprojectExtents(map, epsg)
                    Dim zoomScales As List(Of Double) = Tiling.TileCalculator.DetermineZoomLevels(extents, mapBounds)

                    Dim i As Integer = 0
                    ' This scans the zoom scales from index 0 and sets maxZoom to i + 2 at each
                    ' scale finer than the cell size. The scan stops once maxZoom drops below 18,
                    ' and the last element is never tested. If no scale is finer, maxZoom keeps
                    ' the value it had before.
                    Do While i <> zoomScales.Count - 1 AndAlso maxZoom >= 18
                        If zoomScales(i) < cellSize Then
                            maxZoom = i + 2
                        End If
                        i += 1
                    Loop

                    ' adjust scale window to tile the zoom level
                    Dim tileCountX As Integer = 0
                    Dim tileCountY As Integer = 0

                    ' This holds the count of 256-pixel tiles across the view, rounded up. A 3000
                    ' m wide view at a 1 m cell size gives 3000 / 1 / 256 = 11.7, so 12 tiles, and
                    ' newRight moves to left + 3072 m.
                    tileCountX = Math.Ceiling((map.grScaleWidth / cellSize) / 256)
                    tileCountY = Math.Ceiling((map.grScaleHeight / cellSize) / 256)

                    Dim newRight As Double = map.grScaleLeft + (256 * tileCountX * cellSize)
                    Dim newBottom As Double = map.grScaleTop - (256 * tileCountY * cellSize)

                    ' mapBounds becomes 256 times the tile counts, e.g. 3072 × 2048 pixels for 12
                    ' × 8 tiles, because the span is divided back by the same cell size.
                    mapBounds = New Rectangle(0, 0, CInt((newRight - map.grScaleLeft) / cellSize), CInt((map.grScaleTop - newBottom) / cellSize))

                    Dim TLCoord As New Coordinate(extents.UpperLeftX, extents.UpperLeftY)
                    Dim BRCoord As New Coordinate(extents.LowerRightX, extents.LowerRightY)
                    Dim TLTile As Topology.Point = Tiling.TileCalculator.LatLongToTileXY(TLCoord, maxZoom)
                    Dim BRTile As Topology.Point = Tiling.TileCalculator.LatLongToTileXY(BRCoord, maxZoom)

                    ' Fix drops fractional tile positions before the difference is scaled to
                    ' pixels. For example, tiles from X 100.4 to 140.9 give 40 × 256 = 10240
                    ' pixels, which is over the 9000 limit.
                    Dim bmpWidth As Integer = CInt(Fix(BRTile.X - TLTile.X)) * 256
                    Dim bmpHeight As Integer = CInt(Fix(BRTile.Y - TLTile.Y)) * 256


                    If bmpWidth > 9000 OrElse bmpHeight > 9000 Then

                        ' This estimate in KB uses the on-screen span at a fixed 0.5 map units per
                        ' pixel, not the chosen cell size, times 1/256 (0.00390625). A 2000 × 1000
                        ' unit view gives 4000 × 2000 × 0.00390625 = 31250 KB.
                        Dim FileSize As Single = CSng(CInt(Math.Truncate(lowerRight.X - upperLeft.X)) / 0.5 * (CInt(Math.Truncate(upperLeft.Y - lowerRight.Y)) / 0.5) * 0.00390625)

                        proceed = MessageBox.Show("The image you are trying to save will have a file size " & _
                        "of approximately " & FileSize & " KB. If you continue, you may run into memory " & _
                        "problems. To reduce the size of the file, zoom in on the " & _
                        "map to a smaller area, increase the resolution of the saved image, or both.", _
                         "Warning! Large File Size", _
                         MessageBoxButtons.AbortRetryIgnore, _
                         MessageBoxIcon.Warning)

                        ' Retry and Ignore both reach Continue While. The While test ends the loop
                        ' on Ignore, so the save goes ahead at the warned size. Retry reopens the
                        ' cell-size dialog, and Abort ends the save with "".
                        If proceed = Windows.Forms.DialogResult.Abort Then
                            Return ""
                        Else
                            Continue While
                        End If
                    Else
                        ' The image is small enough, so Ignore ends the loop without a warning.
                        proceed = Windows.Forms.DialogResult.Ignore
                    End If

                End While


                ' Use Background Worker to save image so we can report progress
                Dim bwSavingMap As New BackgroundWorker

                ' Indicate that your BackgroundWorker supports cancellation.
                bwSavingMap.WorkerSupportsCancellation = True

                ' Indicate that your BackgroundWorker supports  progress reporting.
                bwSavingMap.WorkerReportsProgress = True

                ' Hook up the ProgressChanged event.
                AddHandler bwSavingMap.ProgressChanged, AddressOf BwProgressChanged

                Dim folder As String

                ' Output goes to Images\Webmaps under FieldFolder when that is set, otherwise
                ' under BaseFolder, and the folder is created if missing.
                If DestMapControl.FieldFolder IsNot Nothing Then
                    folder = Path.Combine(DestMapControl.FieldFolder, "Images", "Webmaps")
                Else
                    folder = Path.Combine(DestMapControl.BaseFolder, "Images", "Webmaps")
                End If

                Dim diWebmapPath As New DirectoryInfo(folder)

                If Not diWebmapPath.Exists Then
                    diWebmapPath.Create()
                End If

                If Not folder.EndsWith("\") Then
                    folder += "\"
                End If

                ' ext must start with the dot, e.g. ".tif", because Substring(1) throws on an
                ' empty string.
                Dim fileTypeString As String = ext.Substring(1).ToUpper
                ' The output is named after the provider file, so "Imagery.wms" with ".tif" gives
                ' "Imagery.tif".
                Dim outFile As String = Path.Combine(folder, GetFileNameWithoutExtension(SelectedProvider) & ext)

                If SelectedProvider.EndsWith(".wms") OrElse CommonFunctions.mActiveLayer.EndsWith(".wms") Then
                    ' for now, saving of webmaps to utm will only work using a local or remote WMS
                    'lets pass the .wms file that defines the server to the routine
                    Dim WmsLayer As String = ""
                    ' The active layer wins when it is a .wms file; otherwise the selected
                    ' provider's file is used.
                    If Not CommonFunctions.mActiveLayer.EndsWith(".wms") Then
                        WmsLayer = SelectedProvider
                    Else
                        WmsLayer = CommonFunctions.mActiveLayer
                    End If

                    'from the code below, it seems that the selected provider is not necessarily a
                    'root WMS server, but can be any WMS provider including Google Maps, Bing Maps, etc.
                    'since the SelectedProvider object will get the wrong results when it's not a real
                    'WMS server, we will just always use "WMS" to save a WMS.
                    SelectedProvider = "WMS"

                    ' lowerRight is moved to match the tile-rounded size, so 3072 × 2048 pixels at
                    ' 1 m put it 3072 m east and 2048 m south of upperLeft.
                    lowerRight = New Topology.Point(upperLeft.X + (mapBounds.Width * cellSize), upperLeft.Y - (mapBounds.Height * cellSize))

                    ' Contains is case-sensitive, unlike the = and Select Case string tests in
                    ' this file under Option Compare Text. Only an upper-case "CIR" in the output
                    ' path sets the flag, and it replaces the value passed in.
                    If outFile.Contains("CIR") Then
                        SourceWasNirRedGreen = True
                    Else
                        SourceWasNirRedGreen = False
                    End If
                    ' The ninth argument fills forcedResolution. This path passes the tile-rounded
                    ' mapBounds, while the tile-service path below passes the control's own
                    ' Bounds.
                    SaveBasemapWMS(upperLeft, lowerRight, mapBounds, SelectedProvider, outFile, WmsLayer, SourceWasNirRedGreen, bwSavingMap, 18)
                    CommonFunctions.CloseProgress()
                    ' RunWorkerAsync is never called. The save runs on the calling thread, and the
                    ' worker only carries ReportProgress calls and the cancel flag.
                    bwSavingMap.CancelAsync()
                    bwSavingMap.Dispose()
                    Dim frm As New frmDisappearingDialog(Path.GetFileName(outFile) & " Saved in Images\WebMaps", 2500)
                    frm.Show()
                    _DestMapControl.ExtCallToRaiseLayerAddedEvent(outFile)
                    Return outFile
                Else

                    If outFile.Contains("CIR") Then
                        SourceWasNirRedGreen = True
                    Else
                        SourceWasNirRedGreen = False
                    End If
                    SaveBasemapGeo(upperLeft, lowerRight, DestMapControl.Bounds, SelectedProvider, outFile, cellSize, SourceWasNirRedGreen, bwSavingMap, maxZoom)
                    Dim frm As New frmDisappearingDialog(Path.GetFileName(outFile) & " Saved in Images\WebMaps", 2500)
                    frm.Show()
                    _DestMapControl.ExtCallToRaiseLayerAddedEvent(outFile)
                    CommonFunctions.CloseProgress()
                    bwSavingMap.CancelAsync()
                    bwSavingMap.Dispose()
                    Return outFile
                End If


            Else
                Return ""
            End If

        End Function

        ''' <summary>
        ''' The first report only opens the progress form, so its percentage is not shown; later
        ''' reports update the form. This reads _DestMapControl, which SaveWebmap sets before any
        ''' report.
        ''' </summary>
        Public Shared Sub BwProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
            If CommonFunctions.prgFrm Is Nothing Then
                CommonFunctions.ShowProgress("Saving Map... ", _DestMapControl)
            Else
                CommonFunctions.UpdateProgress("Saving Map... ", e.ProgressPercentage)
            End If
        End Sub

        ''' <summary>
        ''' Method to save a set of tiles retrieved from an internet mapping service into one raster file.
        ''' Note that tiles will first be stitched into a GDI+ Bitmap and then reprojected.  If very large
        ''' images are be created it would be necessary to write raster results after each reprojection.
        ''' </summary>
        ''' <param name="TL">Top Left Coordinate</param>
        ''' <param name="BR">Bottom Right Coordinate</param>
        ''' <param name="forcedResolution">Use to save web tiles in a user defined resolution, especially when resolution is coarser than current map control view</param>
        Public Shared Function SaveBasemapWMS(ByVal [TL] As Topology.Point, _
                                           ByVal [BR] As Topology.Point, _
                                           ByVal rectangle As Rectangle, _
                                           ByVal selectedService As String, _
                                           ByVal imageFilename As String, _
                                           ByVal wmsFile As String, _
                                           ByVal SourceWasNirRedGreen As Boolean, _
                                           Optional ByVal backgroundWorker As BackgroundWorker = Nothing, _
                                           Optional ByVal forcedResolution As Double = 0) _
        As GK_RasterLayer
            ' Downloads the view from the WMS server in wmsFile, stitches the tiles and writes
            ' imageFilename with a world file. Returns a layer over the stitched bitmap, or
            ' Nothing on cancellation or when no tiles came back.
            Dim output As GK_RasterLayer

            Dim stitchedBasemap As System.Drawing.Bitmap
            Dim cont As Boolean = True

            Dim minIndex As Integer = 0
            Dim maxIndex As Integer = 0

            Dim wmsSearchForGeoTransform As Extents
            Dim wmsUpperLeft As Coordinate
            Dim wmsLowerRight As Coordinate

            Dim wmsData As WMS.WmsInfo = SaveAndLoadWMS.ReadWMSservers(wmsFile)
            Dim tp As WMS.WmsServiceProvider = ServiceProviderFactory.GetSavedtWMSServiceProviders("WMS", wmsData)
            ' Providers that need setup run their Configure action before any request is made.
            If tp.NeedConfigure AndAlso (tp.Configure IsNot Nothing) Then
                tp.Configure.Invoke()
            End If

            ' provide a hook to support progress reporting.
            Dim progress As Func(Of Integer, Boolean) = Function(p)
                                                            backgroundWorker.ReportProgress(p)
                                                            If backgroundWorker.CancellationPending Then
                                                                Return False
                                                            Else
                                                                Return True
                                                            End If

                                                        End Function

            ' These start as the raw corners and stay so when wmsData is Nothing, in which case
            ' EPSG stays 0 for GetTiles.
            wmsSearchForGeoTransform = New Extents([TL].X, [TL].Y, [BR].X, [BR].Y)

            ' Reproject the extents to find GeoTransform for this image
            Dim EPSG As Integer = 0
            If wmsData IsNot Nothing Then

                Dim boundingbox As List(Of BruTile.Web.Wms.BoundingBox) = wmsData.Layer.BoundingBox
                Dim found As New BruTile.Web.Wms.BoundingBox
                Dim FoundBBoxToMAtchSelectedCRS As Boolean = False

                ' Later matches overwrite earlier ones, so the last bounding box in the server's
                ' CRS wins. Under Option Compare Text this = ignores case.
                For i As Integer = 0 To boundingbox.Count - 1
                    If boundingbox(i).CRS = wmsData.CRS Then
                        found = boundingbox(i)
                        FoundBBoxToMAtchSelectedCRS = True
                    End If
                Next

                If Not FoundBBoxToMAtchSelectedCRS Then
                    For i As Integer = 0 To boundingbox.Count - 1
                        If boundingbox(i).CRS = "EPSG:4326" Or boundingbox(i).CRS = "CRS:84" Then
                            found = boundingbox(i)
                            FoundBBoxToMAtchSelectedCRS = True
                        End If
                    Next
                End If

                ' found.CRS is split on the colon: "EPSG:4326" gives 4326, and "CRS:84" gives 84,
                ' which is then mapped to 4326.
                Dim arr() As String = found.CRS.Split(":"c)
                If Not progress.Invoke(25) Then
                    Return Nothing
                End If
                EPSG = CInt(arr(1))
                If EPSG = 84 Then EPSG = 4326
                ' Here the prefix is 269, so zone 17 gives 26917, the NAD83 UTM code. The server's
                ' bounding-box CRS is tested against this code, not against the 326xx code used
                ' for output.
                Dim utm As Integer = 26900 + CommonFunctions.mUTMZone

                If EPSG <> utm Then
                    Dim wmsSel As Integer = CInt(tp.Data.CRS.Split(":"c)(1))
                    If wmsSel = 84 Then wmsSel = 4326

                    ' The request CRS differs from the bounding box's CRS. Both the view corners
                    ' and the bounding-box corners are moved into the request CRS before clipping,
                    ' with lower-right Y as the minimum and upper-left Y as the maximum. EPSG then
                    ' takes the request CRS for GetTiles.
                    If wmsSel <> EPSG Then

                        Dim extentsLL() As Double = GdalVector.ReprojectPoints([TL].X, [TL].Y, utm, wmsSel)
                        Dim wmsDownloadExtentsLL() As Double = GdalVector.ReprojectPoints([BR].X, [BR].Y, utm, wmsSel)

                        Dim wmsUpperLeftLL() As Double = GdalVector.ReprojectPoints(found.MinX, found.MaxY, EPSG, wmsSel)
                        Dim wmsLowerRightLL() As Double = GdalVector.ReprojectPoints(found.MaxX, found.MinY, EPSG, wmsSel)

                        wmsSearchForGeoTransform.UpperLeftX = Tiling.TileCalculator.Clip(extentsLL(0), wmsUpperLeftLL(0), wmsLowerRightLL(0))
                        wmsSearchForGeoTransform.UpperLeftY = Tiling.TileCalculator.Clip(extentsLL(1), wmsLowerRightLL(1), wmsUpperLeftLL(1))

                        wmsSearchForGeoTransform.LowerRightX = Tiling.TileCalculator.Clip(wmsDownloadExtentsLL(0), wmsUpperLeftLL(0), wmsLowerRightLL(0))
                        wmsSearchForGeoTransform.LowerRightY = Tiling.TileCalculator.Clip(wmsDownloadExtentsLL(1), wmsLowerRightLL(1), wmsUpperLeftLL(1))
                        EPSG = wmsSel

                    Else
                        Dim extentsLL() As Double = GdalVector.ReprojectPoints([TL].X, [TL].Y, utm, EPSG)
                        Dim wmsDownloadExtentsLL() As Double = GdalVector.ReprojectPoints([BR].X, [BR].Y, utm, EPSG)

                        wmsSearchForGeoTransform.UpperLeftX = Tiling.TileCalculator.Clip(extentsLL(0), found.MinX, found.MaxX)
                        wmsSearchForGeoTransform.UpperLeftY = Tiling.TileCalculator.Clip(extentsLL(1), found.MinY, found.MaxY)

                        wmsSearchForGeoTransform.LowerRightX = Tiling.TileCalculator.Clip(wmsDownloadExtentsLL(0), found.MinX, found.MaxX)
                        wmsSearchForGeoTransform.LowerRightY = Tiling.TileCalculator.Clip(wmsDownloadExtentsLL(1), found.MinY, found.MaxY)
                    End If
                Else

                    ' The view is already in the bounding box's CRS, so the corners are clipped
                    ' without reprojection.
                    wmsSearchForGeoTransform.UpperLeftX = Tiling.TileCalculator.Clip([TL].X, found.MinX, found.MaxX)
                    wmsSearchForGeoTransform.UpperLeftY = Tiling.TileCalculator.Clip([TL].Y, found.MinY, found.MaxY)
                    wmsSearchForGeoTransform.LowerRightX = Tiling.TileCalculator.Clip(BR.X, found.MinX, found.MaxX)
                    wmsSearchForGeoTransform.LowerRightY = Tiling.TileCalculator.Clip(BR.Y, found.MinY, found.MaxY)

                End If

            End If
            If Not progress.Invoke(40) Then
                Return Nothing
            End If
            ' Download tiles as Bitmaps along with GeoTransforms for adjacent tiles so they can be stitched together
            Dim tm As Tiling.TileManager = New Tiling.TileManager(tp)
            Dim tilesToSave As Tiling.Tiles = tm.GetTiles(wmsSearchForGeoTransform, rectangle, backgroundWorker, forcedResolution, EPSG)

            If Not progress.Invoke(50) Then
                Return Nothing
            End If
            ' If the tile arrays for which we are attempting to reproject and stitch together have more than one tile
            ' perform a very naive "stitching" routine on the bitmaps to create a single large bitmap.
            ' If the tiles arrays for which we are attempting to reproject only has one tile, there
            ' is no need to stitch.  Just set the singleBitmap = to the Bitmap at position 0,0
            ' NOTE THAT THE tiles.Bitmaps is a two dimensional array data structure
            If tilesToSave.Bitmaps.Length > 1 Then
                stitchedBasemap = Tiling.TileCalculator.StitchTiles(tilesToSave.Bitmaps, 100)
            ElseIf tilesToSave.Bitmaps.Length = 1 Then
                stitchedBasemap = tilesToSave.Bitmaps(0, 0)
            Else
                stitchedBasemap = Nothing
            End If


            ' GK will reproject this data programmatically using the GDAL wrapper methods for reprojection
            ' But GDAL needs geotransform info and the file must be saved to disk. Those functions are provided
            ' in this webmap.SaveBasemap class
            If stitchedBasemap IsNot Nothing Then
                Dim SaveFilename = imageFilename

                If Not progress.Invoke(75) Then
                    Return Nothing
                End If

                Dim geoTransformResampled(5) As Double

                ' The integer EPSG is compared with the 269xx code. Any other CRS,
                ' including 326xx, takes the GDAL reprojection path. Only an exact 269xx match
                ' keeps the bitmap in memory and writes it with a direct transform.
                If EPSG <> 26900 + CommonFunctions.mUTMZone Then
                    ' Need to write the stitched image to file
                    ' Typically when the orbital imagery has been provided by the KML link supplied by KMZ info
                    ' it is possible to receive over 50MB of imagery.
                    ' by saving to the file system, only transiently loading to GDI, we avoid loading the memory stream
                    ' with larger images, preventing "out of Memory messages"

                    ' And return an array containing the two files [0] = file path for WGS84 [1] = path for default SaveFilename
                    Dim strSaveFilenames As String() = SaveBasemapToTemp(stitchedBasemap)


                    ' The source pixel size is (right − left) / width, and height follows the same
                    ' sign rule, which is negative for a north-up mosaic. X −81.5 to −81.0 over
                    ' 2048 pixels gives 0.000244; Y 45.0 to 44.5 over 2048 pixels gives −0.000244.
                    Dim widthDegrees As Double = -(tilesToSave.TopLeftTile.UpperLeftX - tilesToSave.BottomRightTile.LowerRightX) / stitchedBasemap.Width
                    Dim heightDegrees As Double = -(tilesToSave.TopLeftTile.UpperLeftY - tilesToSave.BottomRightTile.LowerRightY) / stitchedBasemap.Height

                    If EPSG = 84 Then EPSG = 4326

                    Dim utmEPSG As Integer = 32600 + CommonFunctions.mUTMZone
                    geoTransformResampled = ReprojectBasemap(strSaveFilenames(0), imageFilename, _
                                                                {tilesToSave.TopLeftTile.UpperLeftX, _
                                                                 tilesToSave.TopLeftTile.UpperLeftY}, _
                                                                 EPSG, _
                                                                 utmEPSG, _
                                                                 widthDegrees, _
                                                                 heightDegrees)

                    ' GDAL works with full file paths, not with GK project or mapinfo.  
                    ' We need to simply work with files

                    Dim ext As String = System.IO.Path.GetExtension(imageFilename)
                    Dim iformat As ImageFormat

                    ' Under Option Compare Text this match ignores case, so ".TIF" also selects
                    ' Tiff.
                    Select Case ext
                        Case ".tif"
                            iformat = ImageFormat.Tiff
                        Case ".jpg"
                            iformat = ImageFormat.Jpeg
                        Case ".bmp"
                            iformat = ImageFormat.Bmp
                    End Select

                    Dim labels() As String = Nothing
                    Dim bands() As Integer = {1, 2, 3}

                    Select Case SourceWasNirRedGreen
                        Case False
                            labels = {"RED", "GREEN", "BLUE"}
                        ' cont is always True here, so this case matches True.
                        Case cont
                            labels = {"NIR", "GREEN", "RED"}
                    End Select

                    Dim wrldFileSub As New WorldFileSubs
                    Dim WrldFile As String = wrldFileSub.GetWorldFileName(imageFilename)

                    ' CreateWorldFile24 takes the Y origin before the X origin. Element 5 is
                    ' negated before it is passed, so a value of −0.5 is written as 0.5.
                    wrldFileSub.CreateWorldFile24(WrldFile, geoTransformResampled(3), geoTransformResampled(0), _
                    geoTransformResampled(1), geoTransformResampled(5) * -1, bands, labels, False, 0, Nothing)

                    ' Reproject the cropped basemap into the requested format,  
                    If Not progress.Invoke(90) Then
                        Return Nothing
                    End If
                Else
                    ' keep the bitmap in memory
                    ' Define the transform.
                    geoTransformResampled(0) = tilesToSave.TopLeftTile.UpperLeftX
                    ' The pixel width comes from the tile corners, e.g. 500000 to 501024 over 2048
                    ' pixels gives 0.5.
                    geoTransformResampled(1) = (tilesToSave.BottomRightTile.LowerRightX - _
                                              tilesToSave.TopLeftTile.UpperLeftX) / stitchedBasemap.Width
                    geoTransformResampled(2) = 0
                    geoTransformResampled(3) = tilesToSave.TopLeftTile.UpperLeftY
                    geoTransformResampled(4) = 0
                    ' The pixel height is negative, as in GDAL's transform, which the world file,
                    ' the GeoTIFF and the layer below all negate.
                    geoTransformResampled(5) = (tilesToSave.BottomRightTile.LowerRightY - _
                                              tilesToSave.TopLeftTile.UpperLeftY) / stitchedBasemap.Height


                    Dim ext As String = System.IO.Path.GetExtension(imageFilename)
                    Dim iformat As ImageFormat

                    Select Case ext
                        Case ".tif"
                            iformat = ImageFormat.Tiff
                        Case ".jpg"
                            iformat = ImageFormat.Jpeg
                        Case ".bmp"
                            iformat = ImageFormat.Bmp
                    End Select

                    ' NEED TO GO THROUGH TIFF with 8bit Run Length encoding to avoid out of memory errors...
                    Dim tempTifName As String = Path.Combine(System.IO.Path.GetTempPath, Path.GetFileName(imageFilename))
                    ' The temp copy carries the output's own name so its world file gets the
                    ' matching name. It is deleted once GDAL has written the output.
                    SaveBitmaptoTIFF(stitchedBasemap, tempTifName)

                    Dim labels() As String = Nothing
                    Dim bands() As Integer = {1, 2, 3}

                    Select Case SourceWasNirRedGreen
                        Case False
                            labels = {"RED", "GREEN", "BLUE"}
                        Case cont
                            labels = {"NIR", "RED", "GREEN"}
                    End Select

                    Dim wrldFileSub As New WorldFileSubs
                    Dim WrldFile As String = wrldFileSub.GetWorldFileName(tempTifName)

                    wrldFileSub.CreateWorldFile24(WrldFile, tilesToSave.TopLeftTile.UpperLeftY, tilesToSave.TopLeftTile.UpperLeftX, _
                                                  geoTransformResampled(1), geoTransformResampled(5) * -1, bands, labels)

                    ' Reproject the cropped basemap into the requested format,  
                    Dim GdalFunctions As New GK_GDAL.GDAL_Functions
                    ' The code is 32600 + zone, e.g. 32617 for zone 17, and the output GeoTIFF is
                    ' tagged with it.
                    Dim epsgUtm = 32600 + CommonFunctions.mUTMZone
                    ' The pixel height (element 5 negated) is passed before the pixel width
                    ' (element 1).
                    GdalFunctions.ConvertTiffToGeoTiffGDAL(tempTifName, imageFilename, _
                                      epsgUtm, geoTransformResampled(0), _
                                      geoTransformResampled(3), geoTransformResampled(5) * -1, geoTransformResampled(1))


                    Dim f As New FileInfo(tempTifName)
                    If f.Exists Then
                        f.Delete()
                    End If
                    f = New FileInfo(WrldFile)
                    Dim dest As String = Path.Combine(Path.GetDirectoryName(imageFilename), System.IO.Path.GetFileName(WrldFile))
                    ' The world file was written beside the temp TIFF and is moved next to the
                    ' output, replacing the one an earlier save of the same name left there.
                    If File.Exists(dest) Then File.Delete(dest)
                    If f.Exists Then f.MoveTo(dest)

                End If

                ' ADD GeoTransform information to the file either in the case of BMP to BMP image writing or in the case of JPG to BMP image writing
                '  and BMP to JPG and JPG to JPG image writing; reprojection produces a BMP
                Dim r As New GK_RasterLayer
                r.emBitmap = stitchedBasemap
                r.RasterSource = Structures.LayerSource.MB_TIFFile
                r.LayerName = System.IO.Path.GetFileName(imageFilename)
                r.CanGetValue = False

                With r
                    .RasterWidth = stitchedBasemap.Width
                    .RasterHeight = stitchedBasemap.Height
                    .Visible = True
                    .XResolution = geoTransformResampled(1)
                    .YResolution = -geoTransformResampled(5)
                    .UpperLeftX = geoTransformResampled(0)
                    .UpperLeftY = geoTransformResampled(3)
                    ' With upper-left X 500000, 2048 columns and element 1 = 0.5, LowerRightX is
                    ' 501024 and CenterX is 500512.
                    .LowerRightX = .UpperLeftX + (.RasterWidth * geoTransformResampled(1))
                    .LowerRightY = .UpperLeftY - (.RasterHeight * -geoTransformResampled(5))
                    .Units = ""
                    .CenterX = .UpperLeftX + (.RasterWidth * geoTransformResampled(1) * 0.5)
                    .CenterY = .LowerRightY - (.RasterHeight * -geoTransformResampled(5) * 0.5)
                End With

                If Not progress.Invoke(99) Then
                    Return Nothing
                Else
                    output = r
                End If
            Else
                Return Nothing
            End If
            Return output

        End Function

        ''' <summary>
        ''' This is the tile-service counterpart of SaveBasemapWMS. Tiles are fetched in EPSG:4326,
        ''' stitched, reprojected to the 326xx UTM code and tagged by GDAL, and the function returns
        ''' Nothing.
        ''' </summary>
        Public Shared Function SaveBasemapGeo(ByVal [TL] As Topology.Point, ByVal [BR] As Topology.Point, ByVal rectangle As Rectangle, ByVal selectedService As String, _
                                              ByVal imageFilename As String, ByVal OutputCellSize As Double, ByVal SourceWasNirRedGreen As Boolean, Optional ByVal backgroundWorker As BackgroundWorker = Nothing, _
                                              Optional ByVal forcedResolution As Double = 0) _
        As GK_RasterLayer
            Dim output As GK_RasterLayer

            Dim stitchedBasemap As System.Drawing.Bitmap

            Dim provider As ServiceProvider
            provider = ServiceProviderFactory.GetServiceByName(selectedService)

            Dim cont As Boolean = True

            ' provide a hook to support progress reporting.
            Dim progress As Func(Of Integer, Boolean) = Function(p)
                                                            backgroundWorker.ReportProgress(p)
                                                            If backgroundWorker.CancellationPending Then
                                                                Return False
                                                            Else
                                                                Return True
                                                            End If

                                                        End Function

            Dim minIndex As Integer = 0
            Dim maxIndex As Integer = 0

            Dim newBounds As Extents

            Dim epsg As Integer = 32600 + CommonFunctions.mUTMZone
            ' reprojected extents from UTM to LL

            Dim extentsLL() As Double = GK_GDAL.GdalVector.ReprojectPoints([TL].X, [TL].Y, epsg, 4326)
            Dim DownloadExtentsLL() As Double = GK_GDAL.GdalVector.ReprojectPoints([BR].X, [BR].Y, epsg, 4326)

            Dim ExtentsTL As New Topology.Point(extentsLL(0), extentsLL(1))
            Dim ExtentsBR As New Topology.Point(DownloadExtentsLL(0), DownloadExtentsLL(1))
            Dim upperLeft As Topology.Point = [TL]
            CommonFunctions.ConvertUTMtoGEO(upperLeft.X, [TL].Y, CommonFunctions.mUTMZone)
            Dim lowerRight As Topology.Point = [BR]
            CommonFunctions.ConvertUTMtoGEO(lowerRight.X, [BR].Y, CommonFunctions.mUTMZone)

            ' This rountine calculates the extents for the entire service area
            ' then DOWNLOADS THE TILES that cover the desired extents
            ' Only need to download web mercator tiles, need to convert requested extents to LonLat
            ' Haven't checked resource, but SRS tag do not seem to be the most reliable metadata 
            ' for WMTS resources.

            If Not progress.Invoke(25) Then
                Return Nothing
            End If

            newBounds = New Extents(ExtentsTL.X, ExtentsTL.Y, ExtentsBR.X, ExtentsBR.Y)
            ' The clamp bounds are in degrees. For zone 17, X is held to −102…−54 (−180 + 13 × 6
            ' to −180 + 21 × 6) and Y to 20…65. These values replace the ones set from the
            ' reprojected corners on the line above.
            newBounds.UpperLeftX = Tiling.TileCalculator.Clip([TL].X, -180 + ((CommonFunctions.mUTMZone - 4) * 6), -180 + ((CommonFunctions.mUTMZone + 4) * 6))
            newBounds.UpperLeftY = Tiling.TileCalculator.Clip([TL].Y, 20, 65)

            newBounds.LowerRightX = Tiling.TileCalculator.Clip([BR].X, -180 + ((CommonFunctions.mUTMZone - 4) * 6), -180 + ((CommonFunctions.mUTMZone + 4) * 6))
            newBounds.LowerRightY = Tiling.TileCalculator.Clip([BR].Y, 20, 65)

            If Not progress.Invoke(40) Then
                Return Nothing
            End If

            ' Download tiles as Bitmaps along with GeoTransforms for adjacent tiles so they can be stitched together
            Dim tm As New Tiling.TileManager(provider)
            ' Tiles are requested in EPSG:4326, matching the srcProj passed to ReprojectBasemap
            ' below.
            Dim tilesToSave As Tiling.Tiles = tm.GetTiles(newBounds, rectangle, backgroundWorker, forcedResolution, 4326)

            If Not progress.Invoke(50) Then
                Return Nothing
            End If

            ' If the tile arrays for which we are attempting to reproject and stitch together have more than one tile
            ' perform a very naive "stitching" routine on the bitmaps to create a single large bitmap.
            ' If the tiles arrays for which we are attempting to reproject only has one tile, there
            ' is no need to stitch.  Just set the singleBitmap = to the Bitmap at position 0,0
            ' NOTE THAT THE tiles.Bitmaps is a two dimensional array data structure
            If tilesToSave.Bitmaps.Length > 1 Then
                stitchedBasemap = Tiling.TileCalculator.StitchTiles(tilesToSave.Bitmaps, 100)
            Else
                stitchedBasemap = tilesToSave.Bitmaps(0, 0)
            End If

            If Not progress.Invoke(60) Then
                Return Nothing
            End If

            'the webmap tilesCould be provided at different resolutions
            'this could result in a file coarser than the screen view.

            ' GK will reproject this data programmatically using the GDAL wrapper methods for reprojection
            ' But GDAL needs geotransform info and the file must be saved to disk. Those functions are provided
            ' in this SaveBasemap class
            Dim SaveFilename = imageFilename

            ' Any existing output is removed before ReprojectBasemap writes to the same path. If
            ' the delete fails, the message is shown and the save continues.
            Try
                If File.Exists(imageFilename) Then
                    File.Delete(imageFilename)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try

            ' Define Custom Temp directory
            Dim tempDir As String = Path.Combine(Path.GetTempPath, "Basemap_Snapshot")
            Dim ext As String = ".tif"
            Dim tempFilename As String = tempDir & Path.DirectorySeparatorChar & "temp" & System.IO.Path.GetExtension(imageFilename)

            Dim diTempDir As DirectoryInfo = New DirectoryInfo(tempDir)
            ' Every file left in Basemap_Snapshot is cleared, and files that cannot be deleted are
            ' skipped silently. The directory is not created here, so the TIFF write below needs
            ' it to exist already.
            If diTempDir.Exists Then
                ' Clear out temp directory
                Dim files = diTempDir.GetFiles

                For Each f As FileInfo In files
                    Try
                        f.Delete()
                    Catch ex As Exception
                    End Try
                Next
            End If

            Try
                If File.Exists(tempFilename) Then
                    File.Delete(tempFilename)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try

            ' Need to write the stitched image to file
            ' Typically when the orbital imagery has been provided by the KML link supplied by KMZ info
            ' it is possible to receive over 50MB of imagery.
            ' by saving to the file system, only transiently loading to GDI, we avoid loading the memory stream
            ' with larger images, preventing "out of Memory messages"

            Dim widthDegrees As Double = -(tilesToSave.TopLeftTile.UpperLeftX - tilesToSave.BottomRightTile.LowerRightX) / stitchedBasemap.Width
            Dim heightDegrees As Double = -(tilesToSave.TopLeftTile.UpperLeftY - tilesToSave.BottomRightTile.LowerRightY) / stitchedBasemap.Height

            ' The mosaic goes to disk and is disposed before GDAL reprojects it, so the GDI+
            ' bitmap and the warped raster are not held in memory together. Nothing below may
            ' touch stitchedBasemap.
            SaveBitmaptoTIFF(stitchedBasemap, tempFilename)
            stitchedBasemap.Dispose()
            stitchedBasemap = Nothing

            ' OutputCellSize sets the UTM pixel size, and ReprojectBasemap deletes tempFilename
            ' when it is done.
            Dim geoTransformResampled() As Double = ReprojectBasemap(tempFilename, imageFilename, _
                                                            {tilesToSave.TopLeftTile.UpperLeftX, _
                                                             tilesToSave.TopLeftTile.UpperLeftY}, _
                                                             4326, _
                                                             epsg, widthDegrees, heightDegrees, OutputCellSize)

            ' GDAL works with full file paths, not with GK project or mapinfo.  We need to simply work with files
            ' Reproject the cropped basemap into the requested format,  
            Dim labels() As String = Nothing
            Dim bands() As Integer = {1, 2, 3}

            Select Case SourceWasNirRedGreen
                Case False
                    labels = {"RED", "GREEN", "BLUE"}
                Case cont
                    labels = {"NIR", "RED", "GREEN"}
            End Select

            Dim wrldFileSub As New WorldFileSubs
            Dim WrldFile As String = wrldFileSub.GetWorldFileName(imageFilename)

            wrldFileSub.CreateWorldFile24(WrldFile, geoTransformResampled(3), geoTransformResampled(0), _
            geoTransformResampled(1), geoTransformResampled(5) * -1, bands, labels)

            '   Saving files with GDAL can create a corrupted directory structure
            Dim GDAL As New GK_GDAL.GDAL_Functions

            ' determine appropriate Zone Value
            Dim epsgUtm As Integer = 32600 + CommonFunctions.mUTMZone
            Dim tempFile As String = System.IO.Path.ChangeExtension(System.IO.Path.GetTempFileName, ".tif")
            Dim gdalResultCode As Integer = GDAL.ConvertTiffToGeoTiffGDAL(imageFilename, tempFile, _
             epsgUtm, geoTransformResampled(0), geoTransformResampled(3), geoTransformResampled(5) * -1, geoTransformResampled(1))

            ' The GeoTIFF is written to a temp path and replaces imageFilename only when GDAL
            ' returns 0. On any other code the file from ReprojectBasemap stays in place.
            If gdalResultCode = 0 Then
                'gdal_translate succeeded
                Dim f As New FileInfo(imageFilename)
                If f.Exists Then f.Delete()
                Dim fr As New FileInfo(tempFile)
                fr.MoveTo(imageFilename)
            End If

            ' Both branches return Nothing, so the saved raster is reached only through the file
            ' at imageFilename.
            If Not progress.Invoke(99) Then
                Return Nothing
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Writes the bitmap as a TIFF through the GDI+ TIFF encoder.
        ''' </summary>
        Private Shared Sub SaveBitmaptoTIFF(ByVal InputBitmap As System.Drawing.Bitmap, ByVal FileName As String)
            Dim myEncoder As Encoder
            Dim myEncoderParameter As EncoderParameter = Nothing
            Dim myEncoderParameters As EncoderParameters
            ' The MIME match ignores case under Option Compare Text. If no TIFF encoder is
            ' installed, this is Nothing.
            Dim myImageCodecInfo = GetEncoderInfo("image/tiff")
            myEncoder = Encoder.ColorDepth
            myEncoderParameters = New EncoderParameters(1)

            Select Case InputBitmap.PixelFormat
                Case System.Drawing.Imaging.PixelFormat.Format24bppRgb
                    myEncoderParameters.Param(0) = myEncoderParameter
                    myEncoderParameter = New EncoderParameter(myEncoder, 24)
                Case System.Drawing.Imaging.PixelFormat.Format32bppRgb
                    myEncoderParameters.Param(0) = myEncoderParameter
                    myEncoderParameter = New EncoderParameter(myEncoder, 32)
                Case System.Drawing.Imaging.PixelFormat.Format32bppArgb
                    myEncoderParameters.Param(0) = myEncoderParameter
                    myEncoderParameter = New EncoderParameter(myEncoder, 32)
            End Select

            myEncoder = Encoder.Compression
            myEncoderParameter = New EncoderParameter(myEncoder, 6)
            myEncoderParameters.Param(0) = myEncoderParameter

            InputBitmap.Save(FileName, myImageCodecInfo, myEncoderParameters)
        End Sub

        ''' <summary>
        ''' Returns the first installed encoder with the given MIME type, or Nothing.
        ''' </summary>
        Private Shared Function GetEncoderInfo(ByVal mimetype As String) As ImageCodecInfo
            Dim j As Integer
            Dim encoders As ImageCodecInfo()
            encoders = ImageCodecInfo.GetImageEncoders()
            For j = 0 To encoders.Length - 1
                If encoders(j).MimeType = mimetype Then
                    Return encoders(j)
                End If
            Next j
            Return Nothing
        End Function


        ''' <summary>Save timestamped basemap to a temp directory</summary>
        ''' <returns>Array of two strings
        ''' </returns>
        ''' <remarks></remarks>
        Public Shared Function SaveBasemapToTemp(ByVal stitchedBasemap As System.Drawing.Bitmap) As String()
            ' Writes the mosaic into Basemap_Snapshot under the temp path after clearing that
            ' folder. Returns the saved mosaic path, then the path reserved for the UTM result.
            Try
                ' Define Custom Temp directory, do not put file in the c:\temp directory
                Dim dir As String = Path.Combine(Path.GetTempPath, "Basemap_Snapshot")

                If Not Directory.Exists(dir) Then
                    Try
                        Directory.CreateDirectory(dir)
                    Catch
                        dir = Path.GetTempPath
                    End Try
                End If

                ' clean up any previous web mercator imagery,
                Dim diTempDir As DirectoryInfo = New DirectoryInfo(dir)

                If diTempDir.Exists Then
                    ' Clear out temp directory
                    Dim files = diTempDir.GetFiles

                    For Each f As FileInfo In files
                        Try
                            f.Delete()
                        Catch ex As Exception
                        End Try
                    Next
                End If
                Dim webMercatorFilename = dir & Path.DirectorySeparatorChar & "BasemapWGS84.bmp"
                stitchedBasemap.Save(webMercatorFilename)

                ' Delete the UTM basemaplayer file after it has been created so it can be recreated with new extents
                Dim TempFilename = dir & Path.DirectorySeparatorChar & "BasemapLayer.bmp"
                ' Only the path is returned for this second file; it is deleted here and not
                ' written.
                If File.Exists(TempFilename) Then File.Delete(TempFilename)

                Return New String() {webMercatorFilename, TempFilename}

            Catch e As Exception
                MessageBox.Show(e.Message)
            End Try
            ' This is reached only after an exception, and returns two empty paths.
            Return New String() {"", ""}
        End Function

        ''' <summary>
        ''' Method to reproject a basemap from WGS84 to UTM
        ''' </summary>
        ''' <param name="basemapWGS84"></param>
        ''' <param name="basemapUTM"></param>
        ''' <param name="TL_UL">The Upper Left Lon/Lat Coordinates of the Basemap</param>
        ''' <param name="srcProj">Source Projection Integer for GDAL Reprojection</param>
        ''' <param name="dstProj">Destination Projection Integer for GDAL Reprojection</param>
        ''' <returns>Double[6] array containing the geotransform for the cropped UTM basemap</returns>
        Public Shared Function ReprojectBasemap(ByVal basemapWGS84 As String, ByVal basemapUTM As String, ByVal TL_UL() As Double, _
                                                ByVal srcProj As Integer, ByVal dstProj As Integer, ByVal resX As Double, ByVal resY As Double, Optional ByVal outRes As Double = 0) As Double()

            ' Returns the transform from ReprojectRaster, using cubic resampling, with outRes
            ' passed through unchanged.
            Dim geoTransformResampled() As Double
            ' Define the SourceGeoTransform

            DefineRasterProjection(basemapWGS84, srcProj, TL_UL, resX, resY)

            ' Reproject source imagery into outputImage to coincide with the clip boundary coordinates in outCoordinateSystem
            Dim resampling As resample_type = resample_type.Cubic

            geoTransformResampled = ReprojectRaster(basemapWGS84, basemapUTM, _
                                                    srcProj, dstProj, Nothing, True, outRes, resampling)

            Try
                ' The source file is deleted after reprojection, so a caller cannot reuse
                ' basemapWGS84. A failed delete only shows a message, and the transform is still
                ' returned.
                If File.Exists(basemapWGS84) Then
                    File.Delete(basemapWGS84)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try

            Return geoTransformResampled
        End Function

    End Class
End Namespace
