Imports System.Runtime.InteropServices

''' <summary>
''' Statistics for one single-band raster with one byte per pixel; CalculateHistogram fills these
''' from SourceRasterLayer and copies min, mean, max and standard deviation back to it.
''' </summary>
<Serializable()> Public Class HistogramData

    ''' <summary>
    ''' Source Map For Raster Layer
    ''' </summary>
    Public Property SrcMap As MapDisplayControl

    ''' <summary>
    ''' Source Raster Layer
    ''' </summary>
    Public Property SourceRasterLayer As GK_RasterLayer

    ''' <summary>
    ''' Number of pixels sampled
    ''' </summary>
    Public Property Samples As Integer


    ''' <summary>
    ''' Minimum Value
    ''' </summary>
    Public Property MinValue As Double

    ''' <summary>
    ''' Average Value
    ''' </summary>
    Public Property MeanValue As Double

    ''' <summary>
    ''' Most frequently occurring value
    ''' </summary>
    Public Property ModeValue As Double

    ''' <summary>
    ''' Median value (middle-sized value)
    ''' </summary>
    Public Property MedianValue As Double

    ''' <summary>
    ''' Maximum Value
    ''' </summary>
    Public Property MaxValue As Double

    ''' <summary>
    ''' Sum of all values
    ''' </summary>
    Public Property ValueSum As Double

    ''' <summary>
    ''' Standard Deviation (how widely values are spread around the mean)
    ''' </summary>
    Public Property StandardDev As Double

    ''' <summary>
    ''' Calculated total area (samples * areaPerPixel)
    ''' </summary>
    Public Property TotalArea As Double

    ''' <summary>
    ''' Area per pixel
    ''' </summary>
    Public Property AreaPerPixel As Double

    ''' <summary>
    ''' The largest class count
    ''' </summary>
    ''' <remarks>Useful for displaying the histogram</remarks>
    Public Property LargestClassCount As Integer

    ''' <summary>
    ''' Measurement Units
    ''' </summary>
    Public Property Units As String

    ''' <summary>
    ''' Classes 0-255 (8 bit packed pixels)
    ''' </summary>
    Public Property Classes() As Integer()

    ''' <summary>
    ''' Sum of number of pixels above for each class (8 bit packed pixels)
    ''' </summary>
    Public Property ClassSumAbove() As Integer()

    ''' <summary>
    ''' Sum of number of pixels below for each class (8 bit packed pixels)
    ''' </summary>
    Public Property ClassSumBelow() As Integer()

    ''' <summary>
    ''' The ColorTable (8 bit packed pixels)
    ''' </summary>
    Public Property ColorTable() As Integer()

    ''' <summary>
    ''' The color value mapping table from RasterLayer values (signedByte) to the DOUBLE values (maybe the units)
    ''' </summary>
    Public Property ImageValues As Double()

    ''' <summary>
    ''' Number of colors used
    ''' </summary>
    Public Property ColorsUsed As Integer

    ''' <summary>
    ''' Number of non NULL values encountered in each class
    ''' </summary>
    Public Property NonNullValueCount As Integer


    ''' <summary>
    ''' Sizes every per-class array to 256 entries, one per possible byte value.
    ''' </summary>
    Public Sub Initialize()
        ' Reserve enough room for a class for every pixel value
        ReDim Classes(255)
        ReDim ClassSumAbove(255)
        ReDim ClassSumBelow(255)

        ReDim ColorTable(255)

        ReDim ImageValues(255)

    End Sub

    ''' <summary>
    ''' Calulate the updated histogram data based on the data in the SourceRasterLayer and set the values in here
    ''' </summary>
    Public Sub CalculateHistogram()
        Dim HistData As New HistogramData

        ' ReDim gives fresh zeroed arrays, so counts from an earlier run are not carried over.
        ReDim Classes(255)
        LargestClassCount = 0
        ReDim ClassSumAbove(255)
        ReDim ClassSumBelow(255)

        ReDim ColorTable(255)

        ReDim ImageValues(255)

        'Find the mean value
        Dim pixel As Integer
        Dim i As Integer
        Dim df_NonNullValueCount As Integer

        ' For example, a 30 by 30 resolution gives 900 square meters per pixel.
        AreaPerPixel = SourceRasterLayer.XResolution * SourceRasterLayer.YResolution ' # of square meters that each pixel covers on the ground
        Dim bmData As System.Drawing.Imaging.BitmapData

        Dim X As Integer, Y As Integer

        ' Calculate Mean (Average)
        Dim ValueSum As Double
        Dim pixelVal As Integer
        Dim DoubleVal As Double
        Dim df_MeanValue As Double

        Dim df_Variance As Double
        Dim df_StdDev As Double
        ' The extremes start at the opposite ends of the Single range, so the first counted pixel
        ' replaces both.
        Dim df_MaxValue As Double = Single.MinValue
        Dim df_MinValue As Double = Single.MaxValue
        Dim SumToTally As Integer


        Dim colPal As System.Drawing.Imaging.ColorPalette
        Dim df_Pixels As Double

        'Lock the Bitmap and pull down all the pixel data into an array for quicker processing
        Dim PixelFormat As Drawing.Imaging.PixelFormat = SourceRasterLayer.emBitmap.PixelFormat
        bmData = SourceRasterLayer.emBitmap.LockBits(New System.Drawing.Rectangle(0, 0, SourceRasterLayer.emBitmap.Width, SourceRasterLayer.emBitmap.Height), System.Drawing.Imaging.ImageLockMode.ReadOnly, PixelFormat)
        colPal = SourceRasterLayer.GetColorPalette(256)
        Dim scan0 As IntPtr = bmData.Scan0
        ' Stride includes any row padding, so this copies whole rows, padding and all.
        Dim NumBytes As Integer = bmData.Stride * bmData.Height
        Dim bData(NumBytes - 1) As Byte
        ' The pixels are read from this managed copy, so the bitmap can be unlocked before the
        ' statistics are worked out.
        Marshal.Copy(scan0, bData, 0, NumBytes)
        If Not SrcMap Is Nothing Then CommonFunctions.ShowProgress("Calculating Histogram", SrcMap)
        For Y = 0 To SourceRasterLayer.emBitmap.Height - 1 Step 1
            For X = 0 To SourceRasterLayer.emBitmap.Width - 1 Step 1
                ' Reads one byte per pixel, so the index is only a class number for 8 bit pixel
                ' formats.
                pixel = (Y * bmData.Stride) + X
                pixelVal = bData(pixel)

                ' Byte value 255 is left out of every count, and every loop below also stops at
                ' 254.
                If pixelVal <= 254 Then
                    DoubleVal = SourceRasterLayer.ImageValues(pixelVal)
                    'Don't need to call this here or even keep these ImageValues because each pixel in the bmData value is translated via the ImageValues(pixelVal), because the int val in these RGB pixels is the same value that was calculated for the layer values in the SourceRasterLayer
                    'No value has a special NoDataValue and is pre-checked incl. the isNan() checks
                    'While setting up the SourceRasterLayer data the ImageValues() maps any image pixel "value" or NoDataValue or NaN value to the special NoDataValue or MinInt

                    'Sometimes (for RAT categories) they ARE int too... so use all the ImageValues() even those int "values"
                    Classes(pixelVal) += 1
                    If Classes(pixelVal) > LargestClassCount Then LargestClassCount = Classes(pixelVal)
                    df_MinValue = Math.Min(DoubleVal, df_MinValue)
                    df_MaxValue = Math.Max(DoubleVal, df_MaxValue)

                    df_NonNullValueCount += 1
                End If
            Next
            Dim YP As Integer = CType(Y / (SourceRasterLayer.emBitmap.Height) * 100, Integer)
            CommonFunctions.UpdateProgress("Calculating Histogram", YP)
        Next
        CommonFunctions.CloseProgress()
        'This should be done AFTER all the pixel format changes have been made in each previous step
        SourceRasterLayer.emBitmap.UnlockBits(bmData)
        NonNullValueCount = df_NonNullValueCount

        ' Zero means no pixel was counted, and the mean would then divide by zero. In that case
        ' nothing below runs and the layer is left untouched.
        If LargestClassCount > 0 Then
            For i = 0 To 254 Step 1
                SumToTally += Classes(i)
                ' With counts {3, 5, 2} and 10 pixels in all, class 1 gets 3 below and 2 above.
                ClassSumBelow(i) = SumToTally - Classes(i)
                ClassSumAbove(i) = df_NonNullValueCount - SumToTally

                ' The palette must hold at least 255 entries.
                ColorTable(i) = colPal.Entries(i).ToArgb
                ImageValues(i) = SourceRasterLayer.ImageValues(i)
                ' The sum is weighted by area. For example, 10 pixels of value 4 at 900 m² add
                ' 36000.
                ValueSum += Classes(i) * AreaPerPixel * SourceRasterLayer.ImageValues(i)
            Next

            ' This is ground area, not a pixel count, so the area cancels in the mean: 36000 / (10
            ' * 900) = 4.
            df_Pixels = df_NonNullValueCount * AreaPerPixel
            df_MeanValue = ValueSum / df_Pixels
            MeanValue = df_MeanValue
            MinValue = df_MinValue
            MaxValue = df_MaxValue

            ' Only the stored mean is rounded; the variance below uses the unrounded df_MeanValue.
            MeanValue = Math.Round(df_MeanValue, 2)

            Samples = df_NonNullValueCount

            'Loop through all the histogram values calculating the various statistics we need
            For i = 0 To 254 Step 1
                ' Each pixel in a class adds its own squared difference from the mean.
                For pixel = 1 To Classes(i) Step 1
                    'NOTE: this caclulation HAS to be repeated for EACH pixel in this class 
                    'You must repeat the classVariance Class[i] number of times
                    df_Variance += (Math.Pow(SourceRasterLayer.ImageValues(i) - df_MeanValue, 2))
                    ' This is the sample variance, divided by n - 1. Only the value after the last
                    ' pixel is kept. With a single counted pixel the divisor is 0 and the result
                    ' is NaN.
                    df_StdDev = df_Variance / (df_NonNullValueCount - 1)
                Next

            Next

            TotalArea = df_Pixels

            Units = Units


            StandardDev = Math.Abs(Math.Sqrt(df_StdDev))
            'We  have to find this value if we want to buildHistogram from .ecw's without a pre-existing .rrd file
            MeanValue = ValueSum / TotalArea
            'The final number is so small that converting it to acres WON't help either

            Me.ValueSum = CType(Math.Round(CommonFunctions.UOMConvert.ConvertArea(ValueSum, UOM.AreaMeasureUnit.SquareMeters, UOM.AreaMeasureUnit.Acres), 2), Double)
            ' The layer's earlier statistics are overwritten with this run's results.
            SourceRasterLayer.MinValue = MinValue
            SourceRasterLayer.MeanValue = MeanValue
            SourceRasterLayer.MaxValue = MaxValue
            SourceRasterLayer.STDDev = StandardDev

        End If


    End Sub



End Class
