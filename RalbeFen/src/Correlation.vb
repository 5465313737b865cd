' Builds a labelled matrix of Pearson correlation coefficients between raster layers, which are
' looked up by name in a RasterLayers collection. CalcCorrelationMatrix puts file names in the
' first row and column. It fills every other cell by calling CalcPearsonsCoefficient. That method
' samples both rasters on one grid over their combined extent and feeds each pair of non-null
' values into a CorrTable accumulator. Option Compare Text makes string equality in this file
' case-insensitive, and that decides which cells count as the diagonal.
Option Compare Text

Public Class Correlation

    Public Function CalcCorrelationMatrix(ByVal RasterLayers() As String, ByVal RasterCollection As RasterLayers) As Object(,)

        ' The matrix is (MaxItem + 1) square. Row 0 and column 0 hold names, cell (0, 0) stays
        ' Nothing, and layer k sits at index k + 1, so for 3 layers the indexes run 0 to 3.
        Dim MaxItem As Integer = RasterLayers.Count
        Dim result(MaxItem, MaxItem) As Object
        Dim PointValues As New System.Collections.ArrayList
        Dim MyCorr As New Correlation

        For RowIndex As Integer = 1 To MaxItem
            result(RowIndex, 0) = IO.Path.GetFileNameWithoutExtension(RasterLayers(RowIndex - 1))
        Next
        For ColIndex As Integer = 1 To MaxItem
            result(0, ColIndex) = IO.Path.GetFileNameWithoutExtension(RasterLayers(ColIndex - 1))
        Next

        For ColIndex As Integer = 1 To MaxItem
            For RowIndex As Integer = 1 To MaxItem
                Dim ColID As String = RasterLayers(ColIndex - 1)
                Dim RowID As String = RasterLayers(RowIndex - 1)
                ' Layers whose names match, ignoring case, get 1 without sampling. Every other
                ' ordered pair, including (B, A) after (A, B), is sampled on its own.
                If ColID = RowID Then
                    result(RowIndex, ColIndex) = 1
                Else
                    Dim Raster1 As GK_RasterLayer = RasterCollection.Item(ColID)
                    Dim Raster2 As GK_RasterLayer = RasterCollection.Item(RowID)
                    result(RowIndex, ColIndex) = MyCorr.CalcPearsonsCoefficient(Raster1, Raster2)
                End If
            Next
        Next

        Return result

    End Function
    Public Function CalcPearsonsCoefficient(ByVal Raster1 As GK_RasterLayer, ByVal Raster2 As GK_RasterLayer) As Double

        Dim LayerExt1, LayerExt2 As New Extents
        Dim SumExtents As Extents
        Dim RowCount, ColCount As Integer
        Dim GeoX, GeoY As Double
        Dim Raster1Val, Raster2Val As Single

        LayerExt1.LowerRightY = Raster1.LayerExtents.LowerRightY
        LayerExt1.LowerRightX = Raster1.LayerExtents.LowerRightX
        LayerExt1.UpperLeftX = Raster1.LayerExtents.UpperLeftX
        LayerExt1.UpperLeftY = Raster1.LayerExtents.UpperLeftY
        LayerExt2.LowerRightY = Raster2.LayerExtents.LowerRightY
        LayerExt2.LowerRightX = Raster2.LayerExtents.LowerRightX
        LayerExt2.UpperLeftX = Raster2.LayerExtents.UpperLeftX
        LayerExt2.UpperLeftY = Raster2.LayerExtents.UpperLeftY
        SumExtents = CommonFunctions.UnionOfExtents(LayerExt1, LayerExt2)

        ' The grid steps by Raster1's resolution for both rasters. The loops below run 0 To
        ' TotalRows and 0 To TotalCols inclusive, so a span of 100 with XResolution 10 gives 11
        ' sample columns: UpperLeftX, +10, ..., +100.
        Dim TotalRows As Integer = Math.Floor((SumExtents.UpperLeftY - SumExtents.LowerRightY) / Raster1.YResolution)
        Dim TotalCols As Integer = Math.Floor((SumExtents.LowerRightX - SumExtents.UpperLeftX) / Raster1.XResolution)

        Dim CurrentX As Double = SumExtents.UpperLeftX
        Dim CurrentY As Double = SumExtents.UpperLeftY

        Dim ColZeroDescription As String = ""
        Dim RowZeroDescription As String = ""
        Dim PixelFormat As System.Drawing.Imaging.PixelFormat = Drawing.Imaging.PixelFormat.Undefined
        Dim ColorTable() As Single = Nothing
        Dim MyCorrTable As New CorrTable

        For RowCount = 0 To TotalRows
            For ColCount = 0 To TotalCols
                GeoY = CurrentY - (RowCount * Raster1.YResolution)
                GeoX = CurrentX + (ColCount * Raster1.XResolution)
                Raster1Val = Raster1.GetRasterValue(GeoX, GeoY, ColZeroDescription, RowZeroDescription, PixelFormat, ColorTable)
                Raster2Val = Raster2.GetRasterValue(GeoX, GeoY, ColZeroDescription, RowZeroDescription, PixelFormat, ColorTable)
                ' Not binds looser than =, so a pair is kept only when neither value equals
                ' SingleNullVal.
                If Not Raster1Val = SingleNullVal = True And Not Raster2Val = SingleNullVal = True Then
                    MyCorrTable.AddValues(Raster1Val, Raster2Val)
                End If
            Next
        Next

        Return MyCorrTable.PearsonCorrelationValue

    End Function

    ''' <summary>
    ''' Running sums for Pearson's r. XY, X2 and Y2 hold only the terms of the latest pair; the Sum
    ''' fields accumulate.
    ''' </summary>
    Private Class CorrTable
        Public ValueCount As Integer
        Public XY, X2, Y2 As Double
        Public SumOfRaster1, SumOfRaster2, SumOfXY, SumOfX2, SumOfY2 As Double

        Public Sub AddValues(ByVal Dependant1 As Single, ByVal Dependant2 As Single)
            XY = Dependant1 * Dependant2
            X2 = Math.Pow(Dependant1, 2)
            Y2 = Math.Pow(Dependant2, 2)
            SumOfRaster1 += Dependant1
            SumOfRaster2 += Dependant2
            SumOfXY += XY
            SumOfX2 += X2
            SumOfY2 += Y2
            ValueCount += 1
        End Sub
        ''' <summary>
        ''' Returns (nΣXY − ΣXΣY) / sqrt((nΣX² − (ΣX)²)(nΣY² − (ΣY)²)). For example, pairs (1,2),
        ''' (2,4), (3,6) give (84 − 72) / sqrt(6 × 24) = 1. With no pairs, or when either raster is
        ''' constant over the samples, the denominator is 0 and the Double division yields NaN or an
        ''' infinity rather than throwing.
        ''' </summary>
        Public Function PearsonCorrelationValue() As Double
            Dim NumeratorPart1 = ValueCount * SumOfXY
            Dim NumeratorPart2 = SumOfRaster1 * SumOfRaster2
            Dim Numerator = NumeratorPart1 - NumeratorPart2
            Dim DenominatorPart1 = ValueCount * SumOfX2
            Dim DenominatorPart2 = Math.Pow(SumOfRaster1, 2)
            Dim DenominatorPart3 = ValueCount * SumOfY2
            Dim DenominatorPart4 = Math.Pow(SumOfRaster2, 2)
            Dim DenominatorPart5 = DenominatorPart1 - DenominatorPart2
            Dim DenominatorPart6 = DenominatorPart3 - DenominatorPart4
            Dim Denominator = Math.Sqrt(DenominatorPart5 * DenominatorPart6)
            Return Numerator / Denominator
        End Function
    End Class
End Class
