Namespace GKSurfacing

    ''' <summary>
    ''' What the gridding classes share: a raster layer built from a grid of cell values, indexed
    ''' (column, row) with row 0 on the north edge, and 1.70141E+38 for cells without a value.
    ''' </summary>
    Friend Class SurfaceGrid

        Friend Shared Function BuildRasterLayer(ByVal LayerName As String, ByVal ULX As Double, ByVal ULY As Double, ByVal CellSizeX As Double, ByVal CellSizeY As Double, _
                                                ByVal Vals(,) As Single, ByVal Units As String, ByVal DecimalPrecision As Integer) As GK_RasterLayer
            Dim Ras As New GK_RasterLayer
            Dim MinVal As Single, MaxVal As Single
            With Ras
                .LayerName = LayerName
                .BandCount = 1
                ' Width comes from the first dimension (columns) and height from the second
                ' (rows).
                .RasterWidth = Vals.GetUpperBound(0) + 1
                .RasterHeight = Vals.GetUpperBound(1) + 1
                .XResolution = CellSizeX
                .YResolution = CellSizeY
                .UpperLeftX = ULX
                .UpperLeftY = ULY
                .LowerRightX = ULX + .RasterWidth * CellSizeX
                ' The south edge lies below the north edge. For example, ULY 100 with 20 rows of 5
                ' gives 0.
                .LowerRightY = ULY - .RasterHeight * CellSizeY
                .CenterX = (.UpperLeftX + .LowerRightX) * 0.5
                .CenterY = (.UpperLeftY + .LowerRightY) * 0.5
                .Units = Units
                .DecimalPrecision = DecimalPrecision
                .RasterSource = Structures.LayerSource.Surfer6Grid
                .InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                .Visible = True
                .RasterVals = Vals
                ' The range stored next, and passed to CalcImageValueArray, is whatever MinVal and
                ' MaxVal hold after this call.
                .emBitmap = .Create8BitBitmapFromSingleArray(Vals, MinVal, MaxVal, True)
                .MinValue = MinVal
                .MaxValue = MaxVal
                .CalcImageValueArray(MinVal, MaxVal)
                .CanGetValue = True
            End With
            Return Ras
        End Function

    End Class

End Namespace
