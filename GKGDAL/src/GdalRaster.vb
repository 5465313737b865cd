Imports OSGeo.GDAL
Imports System.Runtime.InteropServices


Public Class GdalRaster

    ''' <summary>
    ''' The values line up with GDAL's resampling algorithm numbers (nearest 0, bilinear 1, cubic 2,
    ''' cubic spline 3) and are handed to Gdal.ReprojectImage as they stand, so they must not be
    ''' renumbered.
    ''' </summary>
    Public Enum resample_type As Integer
        NearestNeightbor = 0
        Bilinear = 1
        Cubic = 2
        CubicSpline = 3
    End Enum

    '<summary>
    'Get the Gdal driver code based on the file extention
    '</summary>
    '<param name="fileExtension"></param>
    '<remarks></remarks>
    Private Shared Function GetDriverCode(fileExtension As String) As String
        ' Empty input and any extension not listed return Nothing, which callers pass straight to
        ' Gdal.GetDriverByName.
        If String.IsNullOrEmpty(fileExtension) Then Return Nothing

        ' Matching ignores case, so ".TIF" and ".tif" both select GTiff.
        Select Case fileExtension.ToLower()
            Case ".asc"
                Return "AAIGrid"
            Case ".hdr"
                Return "ENVI"
            Case ".bmp"
                Return "BMP"
            Case ".grd"
                Return "GSBG"

            Case ".png"
                Return "PNG"

            Case ".jp2", ".jpk"
                Return "JPEG2000"

            Case ".jpg"
                Return "JPEG"

            Case ".adf"
                Return "AAIGrid"

            Case ".tiff", ".tif"
                Return "GTiff"

            Case ".img"
                Return "HFA"

            Case ".gff"
                Return "GFF"

            Case ".dt0", ".dt1", ".dt2"
                Return "DTED"

            Case ".ter"
                Return "Terragen"

            Case ".nc"
                Return "netCDF"

            Case Else
                Return Nothing
        End Select

    End Function

    '<summary>
    'Get the number of bands of the input image
    ' </summary>
    ' <param name="FileName"></param>
    ' <returns></returns> 
    Public Shared Function GetBandCount(FileName As String) As Integer
        Dim ds As Dataset

        Dim bandCount = 0

        Dim filectrl = New System.IO.FileInfo(FileName)
        ' A missing file gives 0 bands instead of an exception; the dataset is opened only to read
        ' the count and is disposed at once.
        If filectrl.Exists Then

            ds = Gdal.Open(FileName, Access.GA_ReadOnly)

            bandCount = ds.RasterCount

            ds.FlushCache()
            ' destroy the dataset and free resources
            ds.Dispose()
            Return bandCount
        Else
            Return 0
        End If
    End Function

    '<summary>
    'Cenverts Tif of one color space to another 
    ' </summary>
    ' <param name="src_name">Source File (Full path included with filename and extention</param>
    ' <param name="dst_name">Destination File(Full path included with filename and extention</param>
    ' <returns></returns>   
    Public Shared Function ConvertFileType(src_name As String, dst_name As String) As Boolean

        ' The source is opened outside the Try, so a failed open propagates to the caller instead
        ' of returning False.
        Dim src_ds As Dataset = Gdal.Open(src_name, Access.GA_ReadOnly)
        Dim dst_driver As Driver = Gdal.GetDriverByName(GetDriverCode(System.IO.Path.GetExtension(dst_name)))
        Dim dst_ds As Dataset = Nothing

        ' An unknown destination extension leaves dst_driver as Nothing, so CreateCopy throws here
        ' and the method returns False after releasing the source.
        Try
            dst_ds = dst_driver.CreateCopy(dst_name, src_ds, -1, Nothing, Nothing, Nothing)
            src_ds.FlushCache()
            dst_ds.FlushCache()
            ' destroy the dataset and free resources
            src_ds.Dispose()
            dst_ds.Dispose()
        Catch ex As Exception
            If dst_ds IsNot Nothing Then
                dst_ds.FlushCache()
                ' destroy the dataset and free resources
                dst_ds.Dispose()
            End If
            src_ds.FlushCache()
            ' destroy the dataset and free resources
            src_ds.Dispose()
            Return False

        End Try

        Return True
    End Function

    '<summary>
    'Create an external worldfile  based on the raster datum (albeit possitional only)
    ' </summary>
    ' <param name="src_name">File name + path + extention</param>
    ' <param name="affine">Optional Affine, otherwise use the target raster affine</param>
    ' <returns></returns> 
    Public Shared Function CreateWorldFile(src_name As String, Optional affine() As Double = Nothing) As Boolean
        Try
            Dim geoTransform(5) As Double
            Dim src_ds As Dataset = Gdal.Open(src_name, Access.GA_ReadOnly)

            ' When affine is given, its first six values replace the raster's own transform.
            If affine Is Nothing Then
                src_ds.GetGeoTransform(geoTransform)
            Else
                affine.CopyTo(geoTransform, 0)
            End If

            Dim suffix As String = ""
            ' Matching here is case-sensitive and covers only four extensions; any other extension
            ' leaves suffix empty.
            Select Case System.IO.Path.GetExtension(src_name)

                Case ".jpg"
                    suffix = ".jgw"
                Case ".bmp"
                    suffix = ".bpw"
                Case ".tif"
                    suffix = ".tfw"
                Case ".grd"
                    suffix = ".gdw"

            End Select

            Dim strFile As String = System.IO.Path.ChangeExtension(src_name, suffix)
            Dim fsInfo As New System.IO.FileInfo(strFile)


            Dim sw As System.IO.StreamWriter = fsInfo.CreateText()
            ' Writes six lines: pixel width, geoTransform(2), geoTransform(4), pixel height, then
            ' the top-left x and y taken as they stand from the transform.
            sw.WriteLine(geoTransform(1))
            sw.WriteLine(geoTransform(2))
            sw.WriteLine(geoTransform(4))
            sw.WriteLine(geoTransform(5))
            sw.WriteLine(geoTransform(0))
            sw.WriteLine(geoTransform(3))

            sw.Close()

            src_ds.FlushCache()
            ' destroy the dataset and free resources
            src_ds.Dispose()
        Catch e As Exception
            System.Windows.Forms.MessageBox.Show("Could not create WorldFile for " + System.IO.Path.GetExtension(src_name))
            Return False
        End Try
        Return True


    End Function
    '<summary>
    'Write a tiff, PNG or JPEG to disk based on input array - easy
    ' </summary>
    ' <param name="dst_name">File name + path + extention</param>
    '  <param name="offsetX"></param>
    '   <param name="offsetY"></param>
    '  <param name="bitDataWidth"></param>
    '  <param name="bitData"></param>
    '   <param name="bitDataHeight"></param>
    ' <param name="numBands"></param>
    ' <param name="geoAffine"></param>
    '  <param name="epsgcode"></param>
    ' <returns></returns>   
    Public Shared Sub WriteRasterFromArray(dst_name As String, offsetX As Integer, offsetY As Integer, width As Integer, height As Integer, bitData(,) As Single, bitDataWidth As Integer, bitDataHeight As Integer, numBands As Integer, geoAffine() As Double, epsgcode As Integer)

        Try
            'create options for the block size
            Dim Options = New String() {"BLOCKXSIZE=" & width, "BLOCKYSIZE=" & height}


            Dim dstDriver As Driver = Gdal.GetDriverByName(GetDriverCode(System.IO.Path.GetExtension(dst_name)))
            ' A missing driver or a failed create ends the whole process instead of throwing.
            If dstDriver Is Nothing Then
                Console.WriteLine("Can't get driver.")
                Environment.Exit(-1)
            End If


            'redefined driver
            Dim dstDS As Dataset = dstDriver.Create(dst_name, width, height, numBands, DataType.GDT_Float32, Options)

            If dstDS Is Nothing Then
                Console.WriteLine("Can't open " + dst_name)
                Environment.Exit(-1)
            End If

            ' Set projection
            Dim Wkt As String = ""
            Dim oSRS As New OSGeo.OSR.SpatialReference("")
            oSRS.ImportFromEPSG(epsgcode)
            oSRS.ExportToPrettyWkt(Wkt, 0)

            dstDS.SetProjection(Wkt)
            dstDS.SetGeoTransform(geoAffine)


            ' Write out elevation data
            Dim imagelinearray() As Single
            ' Cast flattens a two-dimensional array row by row with the last index fastest, so
            ' bitData must be indexed (row, column) for bitDataWidth to be the row length.
            imagelinearray = bitData.Cast(Of Single)().ToArray()

            ' Every band receives the same flattened array.
            For bnum As Integer = 1 To numBands

                dstDS.GetRasterBand(bnum).WriteRaster(offsetX, offsetY, width, height, imagelinearray, bitDataWidth, bitDataHeight, 0, 0)
            Next

            dstDS.FlushCache()

            ' destroy the dataset and free resources
            dstDS.Dispose()
        Catch ex As Exception
            ' Any failure, including a bad EPSG code, is reported only by the destination
            ' extension.
            Throw New GdalException("Could not create " + System.IO.Path.GetExtension(dst_name) + "file extention")

        End Try


    End Sub

    '<summary>
    'Reads whole band as array of Doubles 
    ' </summary>
    ' <param name="selBand">Gdal Band to read</param>
    ' <returns></returns>
    Public Shared Function ReadRasterBand(selBand As Band) As Double()
        Dim Width As Integer = selBand.XSize
        Dim Height As Integer = selBand.YSize
        ' One Double per pixel; for a 100 x 50 band that is 5000 Doubles (40000 bytes).
        Dim myDblArray(Width * Height - 1) As Double
        ' The array is pinned because ReadRaster writes through a raw pointer and the garbage
        ' collector must not move it meanwhile.
        Dim handle As GCHandle = GCHandle.Alloc(myDblArray, GCHandleType.Pinned)
        Try
            Dim ptr As IntPtr = handle.AddrOfPinnedObject()
            ' GDAL converts the pixels of any band type to Float64 as it reads them.
            selBand.ReadRaster(0, 0, Width, Height, ptr, Width, Height, DataType.GDT_Float64, 0, 0)
        Finally
            If handle.IsAllocated Then
                handle.Free()
            End If
        End Try

        Return myDblArray
    End Function

    '<summary>
    'Crop ascii of null values  -- DOES NOT update the NoData value - so currently only used for saving full rasters 
    ' </summary>
    ' <param name="name"></param>
    Public Shared Sub CropNullValuesAGIMultiBand(name As String)

        ' Only band 1 is read and written back, and the file is replaced in place.
        Dim ds As Dataset = Gdal.Open(name, Access.GA_ReadOnly)
        Dim band1 As Band = ds.GetRasterBand(1)


        'BOIL considered Water - so no DA
        Dim fltBoilNoData As Single = 0.0

        Dim geoTransform(5) As Double
        ds.GetGeoTransform(geoTransform)
        Dim xSizeOrig As Integer = band1.XSize
        Dim ySizeOrig As Integer = band1.YSize

        Dim fltNoData As Single

        band1.GetNoDataValue(fltNoData, -1)

        Dim xResolution As Double = geoTransform(1)
        Dim yResolution As Double = geoTransform(5)


        Dim rasterMinX As Double = geoTransform(0) ' top left x
        Dim rasterMaxY As Double = geoTransform(3) ' top left y

        Dim x As Double
        Dim y As Double

        Dim minX As Double = System.Double.MaxValue
        Dim minY As Double = System.Double.MaxValue
        Dim maxX As Double = System.Double.MinValue
        Dim maxY As Double = System.Double.MinValue

        Dim reading As Single
        Dim myDblArray(xSizeOrig * ySizeOrig - 1) As Single
        band1.ReadRaster(0, 0, xSizeOrig, ySizeOrig, myDblArray, xSizeOrig, ySizeOrig, 0, 0)
        Dim rows(ySizeOrig - 1)() As Single

        For i As Integer = 0 To ySizeOrig - 1
            rows(i) = New Single(xSizeOrig - 1) {}
            Array.Copy(myDblArray, (xSizeOrig * i), rows(i), 0, xSizeOrig)

        Next

        Dim counter As Integer = 0
        Dim newxSizeOrig As Integer
        Dim newySizeOrig As Integer

        ' strip rows and columns of nulls
        For j As Integer = 0 To ySizeOrig - 1
            For i As Integer = 0 To xSizeOrig - 1

                x = rasterMinX + i * xResolution
                y = rasterMaxY + j * yResolution

                reading = myDblArray(counter)

                ' Any cell not equal to zero counts as data when finding the extent; the band's
                ' own NoData value plays no part in it.
                If reading <> fltBoilNoData Then

                    If x < minX Then
                        minX = x
                    End If

                    If y > maxY Then
                        maxY = y
                    End If

                    If x > maxX Then
                        maxX = x
                    End If

                    If y < minY Then
                        minY = y
                    End If

                    myDblArray(counter) = fltNoData
                End If

                counter += 1
            Next
        Next

        ' Pads the data extent by four cells on every side. yResolution is negative for a north-up
        ' image, so this raises maxY. With xResolution 10 and data from x = 100 to 200, minX
        ' becomes 60 and maxX 240, giving 18 columns.
        maxY -= yResolution * 4
        minX -= xResolution * 4

        minY += yResolution * 4
        maxX += xResolution * 4

        ' If no cell held data the bounds are still Double.MaxValue and Double.MinValue, and CInt
        ' then throws OverflowException.
        newySizeOrig = CInt((maxY - minY) / (yResolution * (-1)))

        newxSizeOrig = CInt((maxX - minX) / xResolution)

        Dim newraster(newxSizeOrig * newySizeOrig - 1) As Single

        ' Implicit Double-to-Integer conversions round to nearest with halves to even. The left and
        ' top indexes go below 0 when the padding reaches past the source's edge, so the output
        ' keeps its size and padded origin.
        Dim xminIdx As Integer = (minX - geoTransform(0)) / xResolution

        Dim yminIdx As Integer = If(((geoTransform(3) - minY) / yResolution) * (-1) < 0, 0, ((geoTransform(3) - minY) / yResolution) * (-1))

        Dim xmaxIdx As Integer = If(((maxX - geoTransform(0)) / xResolution) < 0, 0, ((maxX - geoTransform(0)) / xResolution))

        Dim ymaxIdx As Integer = ((geoTransform(3) - maxY) / yResolution) * (-1)


        counter = 0
        ' Rows run from the top index to the bottom one because row numbers grow southwards.
        ' Padding cells outside the source raster get the zero that counts as no data here.
        For j As Integer = ymaxIdx To yminIdx - 1

            For i As Integer = xminIdx To xmaxIdx - 1

                newraster(counter) = If(j < 0 OrElse i < 0 OrElse j >= ySizeOrig OrElse i >= xSizeOrig, fltBoilNoData, rows(j)(i))
                counter += 1

            Next i
        Next j

        ds.FlushCache()

        ' The band's data type is kept before closing: closing the dataset frees band1 too.
        Dim band1DataType As DataType = band1.DataType
        ds.Dispose()

        ' The source is deleted before the new file exists; if the delete fails the method stops
        ' and the original file is left untouched.
        If System.IO.File.Exists(name) Then

            Try
                System.IO.File.Delete(name)
            Catch ex As Exception
                MsgBox(ex.ToString)
                Return
            End Try

        End If

        Dim driver As Driver = Gdal.GetDriverByName(GetDriverCode(System.IO.Path.GetExtension(name)))
        Dim ds2 As Dataset = driver.Create(name, newxSizeOrig, newySizeOrig, 1, band1DataType, New String() {})
        Dim b1 As Band = ds2.GetRasterBand(1)
        Dim rasterAffine() As Double
        ' The new origin is the padded top-left corner; cell size and rotation are copied from the
        ' source.
        rasterAffine = {minX, geoTransform(1), geoTransform(2), maxY, geoTransform(4), geoTransform(5)}

        ' Pinned for the same reason as in ReadRasterBand: WriteRaster gets a raw pointer.
        Dim handle As GCHandle = GCHandle.Alloc(newraster, GCHandleType.Pinned)
        Try
            Dim ptr As IntPtr = handle.AddrOfPinnedObject()
            b1.WriteRaster(0, 0, newxSizeOrig, newySizeOrig, ptr, newxSizeOrig, newySizeOrig, band1DataType, 0, 0)
        Finally
            If handle.IsAllocated Then
                handle.Free()
            End If
        End Try
        ds2.SetGeoTransform(rasterAffine)

        ds2.FlushCache()
        ds2.Dispose()

    End Sub

    '<summary>
    'Crop ascii of null values
    ' </summary>
    ' <param name="name"></param>
    Public Shared Sub CropNullValuesAGIMultiBandNew(name As String)

        Dim ds As Dataset = Gdal.Open(name, Access.GA_ReadOnly)
        Dim band1 As Band = ds.GetRasterBand(1)
        Dim geoTransform(5) As Double
        ds.GetGeoTransform(geoTransform)
        Dim xSizeOrig As Integer = band1.XSize
        Dim ySizeOrig As Integer = band1.YSize

        Dim fltNoData As Single

        band1.GetNoDataValue(fltNoData, -1)

        ' make up a no data value
        fltNoData = 1.70141E+38F

        Dim xResolution As Double = geoTransform(1)
        Dim yResolution As Double = geoTransform(5)


        Dim rasterMinX As Double = geoTransform(0) ' top left x
        Dim rasterMaxY As Double = geoTransform(3) ' top left y

        Dim x As Double
        Dim y As Double

        Dim reading As Single
        Dim myDblArray(xSizeOrig * ySizeOrig - 1) As Single
        band1.ReadRaster(0, 0, xSizeOrig, ySizeOrig, myDblArray, xSizeOrig, ySizeOrig, 0, 0)


        ds.FlushCache()

        ' The dataset must be closed before the file can be deleted below.
        ds.Dispose()

        ' From here on the pixels exist only in myDblArray; a failure after the delete leaves no
        ' file on disk.
        If System.IO.File.Exists(name) Then

            Try
                System.IO.File.Delete(name)
            Catch ex As Exception
                MsgBox(ex.ToString)
                Return
            End Try

        End If

        Dim minX As Double = System.Double.MaxValue
        Dim minY As Double = System.Double.MaxValue
        Dim maxX As Double = System.Double.MinValue
        Dim maxY As Double = System.Double.MinValue

        ' Zero cells become no data; the others give the extent of the data.
        For counter As Integer = 0 To myDblArray.Length - 1
            x = rasterMinX + (counter Mod xSizeOrig) * xResolution
            y = rasterMaxY + (counter \ xSizeOrig) * yResolution
            reading = myDblArray(counter)

            If reading = 0 Then
                myDblArray(counter) = fltNoData
            Else
                minX = Math.Min(minX, x) : maxX = Math.Max(maxX, x)
                minY = Math.Min(minY, y) : maxY = Math.Max(maxY, y)
            End If
        Next

        ' Pads the data extent by four cells on every side, as CropNullValuesAGIMultiBand does.
        maxY -= yResolution * 4
        minX -= xResolution * 4

        minY += yResolution * 4
        maxX += xResolution * 4

        Dim newxSizeOrig As Integer = CInt((maxX - minX) / xResolution)
        Dim newySizeOrig As Integer = CInt((minY - maxY) / yResolution)
        Dim xminIdx As Integer = CInt((minX - rasterMinX) / xResolution)
        Dim ymaxIdx As Integer = CInt((maxY - rasterMaxY) / yResolution)

        ' Padding cells outside the source raster are no data too.
        Dim newraster(newxSizeOrig * newySizeOrig - 1) As Single
        For j As Integer = 0 To newySizeOrig - 1
            For i As Integer = 0 To newxSizeOrig - 1
                Dim row As Integer = ymaxIdx + j, col As Integer = xminIdx + i
                newraster(j * newxSizeOrig + i) = If(row < 0 OrElse col < 0 OrElse row >= ySizeOrig OrElse col >= xSizeOrig, fltNoData, myDblArray(row * xSizeOrig + col))
            Next i
        Next j

        Dim driver As Driver = Gdal.GetDriverByName(GetDriverCode(System.IO.Path.GetExtension(name)))
        ' The file is recreated as a single Float32 band of the cropped size, its no data value set.
        Dim ds2 As Dataset = driver.Create(name, newxSizeOrig, newySizeOrig, 1, DataType.GDT_Float32, New String() {})
        Dim b1 As Band = ds2.GetRasterBand(1)
        b1.SetNoDataValue(fltNoData)

        Dim handle As GCHandle = GCHandle.Alloc(newraster, GCHandleType.Pinned)
        Try
            Dim ptr As IntPtr = handle.AddrOfPinnedObject()
            b1.WriteRaster(0, 0, newxSizeOrig, newySizeOrig, ptr, newxSizeOrig, newySizeOrig, DataType.GDT_Float32, 0, 0)
        Finally
            If handle.IsAllocated Then
                handle.Free()
            End If
        End Try
        ' The new origin is the padded top-left corner; cell size and rotation are kept.
        ds2.SetGeoTransform({minX, geoTransform(1), geoTransform(2), maxY, geoTransform(4), geoTransform(5)})

        ds2.FlushCache()
        ds2.Dispose()

    End Sub


    '<summary>
    'Reproject any raster, optionally resample to target cell size (defaults to EPSG reported cell size)
    'and re-sample with either NN, bilnear, cubic, cubic spline
    ' </summary>
    ' <param name="src_filename">name with path source</param>
    ' <param name="dst_filename">name with  path destination</param>
    ' <param name="CallBackFunc">(progress Bar function)</param>
    ' <param name="outResolution">(what cellsize to produce - default is the EPSG actual</param>
    ' <param name="srcEPSG">(source EPSG)</param>
    ' <param name="dstEPSG">(destination EPSG)</param>
    ' <returns>worldFile affine</returns>
    Public Shared Function ReprojectRaster(src_filename As String, dst_filename As String, srcEPSG As Integer, dstEPSG As Integer, CallBackFunc As OSGeo.GDAL.Gdal.GDALProgressFuncDelegate, Optional createWF As Boolean = False, Optional outResolution As Double = 0, Optional resample As Integer = 0) As Double()
        Try

            Dim src As Dataset = Gdal.Open(src_filename, Access.GA_ReadOnly)

            Dim sSRS As String = src.GetProjection()
            Dim outGeotransform(5) As Double
            src.GetGeoTransform(outGeotransform)
            Dim rasterSizeX As Double = src.RasterXSize
            Dim rasterSizeY As Double = src.RasterYSize


            ' create warp options
            Dim dType As DataType = src.GetRasterBand(1).DataType
            Dim rcount As Integer = src.RasterCount

            ' Only the top-left and bottom-right corners are reprojected, and the new extent is
            ' the rectangle between them.
            Dim newOrigin() As Double = GdalVector.ReprojectPoints(outGeotransform(0), outGeotransform(3), srcEPSG, dstEPSG)
            Dim newExtent As Double() = GdalVector.ReprojectPoints(outGeotransform(0) + outGeotransform(1) * rasterSizeX,
                                                                   outGeotransform(3) + outGeotransform(5) * rasterSizeY,
                                                                   srcEPSG, dstEPSG)

            If outResolution = 0 Then
                ' A zero resolution keeps the original column count. Example: a reprojected width
                ' of 30000 over 1000 columns gives 30.
                outResolution = (newExtent(0) - newOrigin(0)) / rasterSizeX ' same resolution as original
            End If

            ' Both sizes use the same resolution, so output cells are square; the implicit
            ' conversion rounds to the nearest whole cell.
            Dim xSize As Integer = (newExtent(0) - newOrigin(0)) / outResolution
            Dim ySize As Integer = (newOrigin(1) - newExtent(1)) / outResolution


            Dim dstDriver As Driver = Gdal.GetDriverByName(GetDriverCode(System.IO.Path.GetExtension(dst_filename)))
            Dim dstDS As Dataset = dstDriver.Create(dst_filename, xSize, ySize, rcount, dType, New String() {})

            ' North-up transform with no rotation: top-left origin, positive x step, negative y
            ' step.
            Dim affine = {newOrigin(0), outResolution, 0, newOrigin(1), 0, -outResolution}


            dstDS.SetGeoTransform(affine)

            ' Set projection
            Dim Wkt As String = ""
            Dim oSRS As New OSGeo.OSR.SpatialReference("")
            oSRS.ImportFromEPSG(dstEPSG)
            oSRS.ExportToPrettyWkt(Wkt, 0)

            dstDS.SetProjection(Wkt)


            ' A maximum error of 0 asks GDAL to compute the transform exactly for every pixel.
            Gdal.ReprojectImage(src, dstDS, sSRS, Wkt, resample, 500, 0, CallBackFunc, "Reprojecting Raster")

            dstDS.FlushCache()

            ' destroy the dataset and free resources
            dstDS.Dispose()

            src.FlushCache()
            ' destroy the dataset and free resources
            src.Dispose()
            If createWF = True Then
                ' The world file is built after the destination is closed, so it reads the
                ' transform just written.
                Call CreateWorldFile(dst_filename)
            End If


            Return affine

        Catch ex As Exception
            ' Any failure shows a message box and returns Nothing instead of an affine.
            MsgBox(ex.Message)

            Return Nothing
        End Try


    End Function
    '<summary>
    'Re-sample any raster in its native crs (EPSG) with cubic re-sampling
    ' </summary>
    ' <param name="src_filename">name with path source</param>
    ' <param name="dst_filename">name with  path destination</param>
    ' <param name="EPSG">(the grid EPSG)</param>
    ' <param name="createWF">user wants a world file?</param>
    ' <param name="outResolution">Target cellsize</param>
    ' <returns></returns>
    Public Shared Function ResampleRaster(src_filename As String, dst_filename As String, EPSG As Integer, outResolution As Double, Optional createWF As Boolean = False) As Boolean
        Try

            Dim src As Dataset = Gdal.Open(src_filename, Access.GA_ReadOnly)
            Dim dType As DataType = src.GetRasterBand(1).DataType

            Dim geoTransform(5) As Double
            src.GetGeoTransform(geoTransform)

            Dim dstDriver As Driver = Gdal.GetDriverByName(GetDriverCode(System.IO.Path.GetExtension(dst_filename)))
            ' The destination covers the source's extent at the target cell size and has a single
            ' band: 20 x 15 cells of 10 m become 40 x 30 cells of 5 m.
            Dim dstDS As Dataset = dstDriver.Create(dst_filename, CInt(src.RasterXSize * geoTransform(1) / outResolution), CInt(src.RasterYSize * -geoTransform(5) / outResolution), 1, dType, New String() {})
            dstDS.SetGeoTransform({geoTransform(0), outResolution, 0, geoTransform(3), 0, -outResolution})

            ' Set projection
            Dim Wkt As String = ""
            Dim oSRS As New OSGeo.OSR.SpatialReference("")
            oSRS.ImportFromEPSG(EPSG)
            oSRS.ExportToPrettyWkt(Wkt, 0)

            dstDS.SetProjection(Wkt)


            Dim message As String = ""

            ' The same WKT is used on both sides, so no reprojection takes place, only cubic
            ' resampling.
            Dim err As Integer = Gdal.ReprojectImage(src, dstDS, Wkt, Wkt, resample_type.Cubic, 0, 0, Nothing, message)

            dstDS.FlushCache()

            ' destroy the dataset and free resources
            dstDS.Dispose()

            src.FlushCache()
            ' destroy the dataset and free resources
            src.Dispose()
            ' A failed warp returns False.
            If err <> 0 Then Return False
            If createWF = True Then
                Call CreateWorldFile(dst_filename)
            End If

        Catch ex As Exception
            MsgBox(ex.Message)

            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Opens the raster in update mode and overwrites its projection and transform in place. Always
    ''' returns True; failures are shown only in a message box.
    ''' </summary>
    Public Shared Function DefineRasterProjection(inputRaster As String, dstEPSG As Integer, TLcoord() As Double, ResX As Double, ResY As Double) As Boolean
        Try

            Dim imageDesc As Dataset
            Try
                imageDesc = Gdal.Open(inputRaster, Access.GA_Update)
            Catch ex As Exception
                Throw New GdalException(ex.ToString)

            End Try
            ' Get project coordination from map projection object (remember to release them)
            Dim adfGeoTransform() As Double = {TLcoord(0), ResX, 0, TLcoord(1), 0, ResY}
            Dim DesWkt As String = ""
            Dim desProj As New OSGeo.OSR.SpatialReference("")
            desProj.ImportFromEPSG(dstEPSG)
            desProj.ExportToPrettyWkt(DesWkt, 0)
            imageDesc.SetProjection(DesWkt)
            imageDesc.SetGeoTransform(adfGeoTransform)
            imageDesc.FlushCache()
            imageDesc.Dispose()
            desProj.Dispose()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Return True

    End Function

    '<summary>
    'Unstack bands from (or split Multiband Tif) and create 1 band tifs
    ' </summary>
    ' <param name="DestPath"></param>
    ' <param name="srcTIF"></param>
    ' <param name="ImageNamesWithFullPath"></param>
    Public Shared Sub UnstackBands(DestPath As String, srcTIF As String, ImageNamesWithFullPath() As String, ext As String)

        Dim filectrl = New System.IO.FileInfo(srcTIF)
        If (filectrl.Exists) Then
            Dim ds As Dataset = Gdal.Open(srcTIF, Access.GA_ReadOnly)

            Dim geoTransform(5) As Double
            ds.GetGeoTransform(geoTransform)

            ' ImageNamesWithFullPath must hold at least one name per band; band n uses entry n -
            ' 1.
            For bnd As Integer = 1 To ds.RasterCount

                'here read each band as a vector line
                Dim b As Band = ds.GetRasterBand(bnd)
                Dim xSize As Integer = b.XSize
                Dim ySize As Integer = b.YSize
                Dim dType As DataType = b.DataType

                ' The order of these checks matters: "NDVIRE" also ends with "RE", so it has to be
                ' tested first.
                If ImageNamesWithFullPath(bnd - 1).EndsWith("NDVI") Then
                    ' ext is reassigned for the rest of the loop, so once a named band selects
                    ' ".grd", every later band is also written as ".grd".
                    dType = DataType.GDT_Float32 : ext = ".grd"
                ElseIf ImageNamesWithFullPath(bnd - 1).EndsWith("NDVIG") Then
                    dType = DataType.GDT_Float32 : ext = ".grd"
                ElseIf ImageNamesWithFullPath(bnd - 1).EndsWith("NDVIRE") Then
                    dType = DataType.GDT_Float32 : ext = ".grd"
                ElseIf ImageNamesWithFullPath(bnd - 1).EndsWith("NIR") Then
                    dType = DataType.GDT_Byte : ext = ".grd"
                ElseIf ImageNamesWithFullPath(bnd - 1).EndsWith("RE") Then
                    dType = DataType.GDT_Byte : ext = ".grd"
                End If

                Dim strFile As String = DestPath
                ' Path.Combine ignores DestPath when the name is already a rooted path.
                strFile = IO.Path.Combine(strFile, ImageNamesWithFullPath(bnd - 1) + ext)
                Dim fPath As String = IO.Path.GetDirectoryName(strFile)
                Dim fldrInfo As New System.IO.DirectoryInfo(fPath)

                ' Any missing folder in the output path is created before the driver writes the
                ' file.
                If (Not (fldrInfo.Exists)) Then fldrInfo.Create()

                'redefined driver
                Dim dstDS As Dataset = Gdal.GetDriverByName(GetDriverCode(ext)).Create(strFile, xSize, ySize, 1, dType, New String() {})

                Try

                    Dim values As Single() = New Single(xSize * ySize - 1) {}
                    b.ReadRaster(0, 0, xSize, ySize, values, xSize, ySize, 0, 0)
                    ' create no data
                    Dim no_data As Single = 1.70141E+38F

                    ' write zeros as no data
                    For i As Integer = 0 To values.GetUpperBound(0)
                        ' Zero cells are replaced by the large sentinel; the band's NoData value
                        ' itself is not set.
                        If values(i) = 0 Then values(i) = no_data
                    Next

                    'now write only the one band of the number bands in the original Tif
                    dstDS.WriteRaster(0, 0, xSize, ySize, values, xSize, ySize, 1, New Integer() {1}, 0, 0, 0)
                    dstDS.SetGeoTransform(geoTransform)
                    dstDS.FlushCache()
                    dstDS.Dispose()

                Catch ex As Exception

                    Throw New GdalException(ex.Message)

                End Try


            Next

        End If

    End Sub

    '<summary>
    'Creates a RGB bitmap of the first 3 bands (BandMap(3)) - generated the thumbnail
    ' </summary>
    ' <param name="src_name">Source + path + filename</param>
    ' <returns>Bitmap</returns>
    Public Shared Function PaintChannelsToBitmap(src_name As String, bandMap() As Integer) As System.Drawing.Bitmap

        Dim src_ds As Dataset = Gdal.Open(src_name, Access.GA_ReadOnly)
        ' bandMap holds zero-based band numbers, hence the + 1 for GDAL's one-based bands. All
        ' three bands are assumed to match bandB's size.
        Dim bandB As Band = src_ds.GetRasterBand(bandMap(0) + 1)
        Dim bandG As Band = src_ds.GetRasterBand(bandMap(1) + 1)
        Dim bandR As Band = src_ds.GetRasterBand(bandMap(2) + 1)

        Dim width As Integer = bandB.XSize
        Dim height As Integer = bandB.YSize
        Dim intPixelSize As Integer = GetByteSize(bandB.DataType)

        ' Only Byte bands, or types GetByteSize does not list (0), take the 24-bit branch.
        If intPixelSize > 1 Then
            Dim bm As New System.Drawing.Bitmap(width, height)
            Dim bmdata As System.Drawing.Imaging.BitmapData = bm.LockBits(New System.Drawing.Rectangle(0, 0, width, height), System.Drawing.Imaging.ImageLockMode.ReadWrite, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
            Dim dType As DataType = bandB.DataType

            Try

                Dim Pix As Integer = 6
                Dim stride As Integer = bmdata.Stride()
                Dim Scan0 As System.IntPtr = bmdata.Scan0()

                bandR.ReadRaster(0, 0, width, height, Scan0, width, height,
                                 dType, Pix, stride)
                bandG.ReadRaster(0, 0, width, height, IntPtr.Add(Scan0, 2), width, height,
                                 dType, Pix, stride)
                bandB.ReadRaster(0, 0, width, height, IntPtr.Add(Scan0, 4), width, height,
                                 dType, Pix, stride)
            Finally
                bm.UnlockBits(bmdata)
            End Try
            Return bm
        Else
            Dim bm As New System.Drawing.Bitmap(width, height)
            Dim bmdata As System.Drawing.Imaging.BitmapData = bm.LockBits(New System.Drawing.Rectangle(0, 0, width, height), System.Drawing.Imaging.ImageLockMode.ReadWrite, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
            Dim dType As DataType = bandB.DataType

            Try


                ' Pix is the byte distance between pixels and stride the distance between rows,
                ' which GDI+ pads to a multiple of 4. Example: width 10 gives 30 bytes of pixels
                ' and a stride of 32.
                Dim Pix As Integer = 3
                Dim stride As Integer = bmdata.Stride()
                Dim Scan0 As System.IntPtr = bmdata.Scan0()


                ' The band of bandMap(2) fills byte 0 of each pixel, bandMap(1) byte 1 and
                ' bandMap(0) byte 2. In Format24bppRgb memory the byte order is blue, green, red.
                bandR.ReadRaster(0, 0, width, height, Scan0, width, height,
                                 dType, Pix, stride)
                bandG.ReadRaster(0, 0, width, height, IntPtr.Add(Scan0, 1), width, height,
                                 dType, Pix, stride)
                bandB.ReadRaster(0, 0, width, height, IntPtr.Add(Scan0, 2), width, height,
                                 dType, Pix, stride)
            Finally
                bm.UnlockBits(bmdata)
            End Try
            Return bm

        End If

    End Function

    '<summary>
    'Function to get the byte size of a passed Gdal.DataType value
    ' </summary>
    ' <param name="value"></param>
    ' <returns></returns>

    Private Shared Function GetByteSize(value As OSGeo.GDAL.DataType) As Integer
        If value = OSGeo.GDAL.DataType.GDT_Byte Then
            Return 1
        ElseIf value = OSGeo.GDAL.DataType.GDT_Int16 Then
            Return 4
        ElseIf value = OSGeo.GDAL.DataType.GDT_Int32 Then
            Return 8
        ElseIf value = OSGeo.GDAL.DataType.GDT_Float64 Then
            Return 11
        ElseIf value = OSGeo.GDAL.DataType.GDT_Float32 Then
            Return 8
        ElseIf value = OSGeo.GDAL.DataType.GDT_UInt16 Then
            Return 4
        ElseIf value = OSGeo.GDAL.DataType.GDT_UInt32 Then
            Return 8
        ElseIf value = OSGeo.GDAL.DataType.GDT_CFloat64 Then
            Return 64
        ElseIf value = OSGeo.GDAL.DataType.GDT_CFloat32 Then
            Return 32
        ElseIf value = OSGeo.GDAL.DataType.GDT_CInt16 Then
            Return 16
        ElseIf value = OSGeo.GDAL.DataType.GDT_CInt32 Then
            Return 32
        Else
            ' Unlisted types return 0.
            Return 0
        End If
    End Function

    '<summary>
    'Contour lines of band 1 written by GDAL into a shapefile beside the raster (name-Contours.shp),
    'at a round interval near a tenth of the band's range, e.g. 10 for values from 5 to 105
    ' </summary>
    ' <param name="InputLayer">raster + path</param>
    Public Shared Sub CreateContours(InputLayer As String)
        Dim ds As Dataset = Gdal.Open(InputLayer, Access.GA_ReadOnly)
        Dim band1 As Band = ds.GetRasterBand(1)
        Dim min, max, mean, stddev, noData As Double
        Dim hasNoData As Integer
        band1.ComputeStatistics(False, min, max, mean, stddev, Nothing, Nothing)
        band1.GetNoDataValue(noData, hasNoData)
        Dim step10 As Double = Math.Pow(10, Math.Floor(Math.Log10((max - min) / 10)))
        Dim interval As Double = Math.Round((max - min) / 10 / step10) * step10

        Dim wkt As String = ds.GetProjectionRef()
        Dim srs As OSGeo.OSR.SpatialReference = Nothing
        If Not String.IsNullOrEmpty(wkt) Then srs = New OSGeo.OSR.SpatialReference(wkt)
        Dim shpName As String = System.IO.Path.GetFileNameWithoutExtension(InputLayer) & "-Contours"
        Dim dst_ds As OSGeo.OGR.DataSource = OSGeo.OGR.Ogr.GetDriverByName("ESRI Shapefile").CreateDataSource(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(InputLayer), shpName & ".shp"), New String() {})
        Dim dst_layer As OSGeo.OGR.Layer = dst_ds.CreateLayer(shpName, srs, OSGeo.OGR.wkbGeometryType.wkbLineString, New String() {})
        Dim fldID As New OSGeo.OGR.FieldDefn("ID", OSGeo.OGR.FieldType.OFTInteger)
        Dim fldElev As New OSGeo.OGR.FieldDefn("ELEV", OSGeo.OGR.FieldType.OFTReal)
        dst_layer.CreateField(fldID, 1)
        dst_layer.CreateField(fldElev, 1)
        fldID.Dispose()
        fldElev.Dispose()

        ' ID takes each line's number and ELEV its level; no data cells are left out.
        Gdal.ContourGenerate(band1, interval, 0, 0, Nothing, hasNoData, noData, dst_layer, 0, 1, Nothing, Nothing)

        ' closing the data source writes the shapefile out
        dst_ds.Dispose()
        ds.Dispose()
    End Sub

    ''' <summary>
    ''' GDAL's progress callback: a non-zero result lets the operation go on (0 would stop it).
    ''' </summary>
    Public Shared Function Progress(CompletionProg As Double, Message As IntPtr, Data As IntPtr) As Integer
        Return 1
    End Function
End Class
