Imports RalbeFen.WebMap.Topology
Imports RalbeFen.GeoStatisticalTool

Namespace GeoStatisticalTool
    ''' This class is an abstract class used to define the general structure of an interpolator
    ''' <summary>
    ''' Interface for any kinds of interpolators
    ''' </summary>
    ''' <remarks></remarks>
    Public MustInherit Class AbstractInterpolator
        Inherits DataSourceInterpolators
        ''' <summary>
        ''' This string will contains the name of the method (different for each interpolator)
        ''' </summary>
        ''' <remarks></remarks>
        Public method As String = ""


        ''' <summary>
        ''' Method used to calculate the interpolation
        ''' </summary>
        ''' <param name="x">East coordinate</param>
        ''' <param name="y">Nord coordinate</param>
        ''' <param name="include">True = UTM, False = Geo</param>
        ''' <returns>Array of three double: First for X (Longitude) first for Y (Latitude) third one for Z (Measure or which attribute has been chosen)</returns>
        ''' <remarks></remarks>
        Public MustOverride Function Interpolate(ByVal x As Double, ByVal y As Double, ByVal include As Boolean) As Double()
        ''' <summary>
        ''' Method used to calculate the cross validation of an interpolator: Calculating the value at certains points by interpolating other points.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public MustOverride Function CrossValidation() As Double()
        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <param name="shapeLayer">class PointLayer</param>
        ''' <param name="idField">Which attribute we are going to use to calculate the interpolation</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal shapeLayer As GK_DrawingLayer, ByVal idField As Integer)
            MyBase.new(shapeLayer, idField)
        End Sub
        ''' <summary>
        ''' The name of the method is stored only for output reasons
        ''' </summary>
        ''' <returns>String containing the name of the method</returns>
        ''' <remarks></remarks>
        Public Function GetMethodName() As String
            Return method
        End Function
        ''' <summary>
        ''' Return the number of points of the layer
        ''' </summary>
        ''' <value></value>
        ''' <returns>Return the number of points of the layer</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NumPoints() As Integer
            Get
                Return Me.npoints
            End Get
        End Property
        ''' <summary>
        ''' Method that create a GK_RasterLayer starting from an extent
        ''' </summary>
        ''' <param name="inExtents">Shows the bounds of the new raster layer</param>
        ''' <param name="cellSize">The size of a singly pixel</param>
        ''' <param name="projection">A proj4 projection reference the new raster layer is going to have</param>
        ''' <param name="noDataValue">A double value not existing in the raster domain</param>
        ''' <param name="outGridPath">Where the resulting raster is going to be stored and saved</param>
        ''' <param name="outGrid">An instance of GK_Grid</param>
        ''' <remarks></remarks>
        Public Shared Sub CreateGridFromExtents(ByVal inExtents As Extents, ByVal cellSize As Double, ByVal projection As String, ByVal noDataValue As Double, ByVal outGridPath As String, ByRef outGrid As GK_RasterLayer)
            ' Row and column counts are rounded to the nearest whole cell, so the grid may not
            ' span the extent exactly. A height of 1000 with cellSize 30 gives 33 rows, covering
            ' 990 units. A cellSize of zero makes the quotient infinite, and Convert.ToInt32 then
            ' throws an OverflowException.
            Dim height As Double = Math.Abs(inExtents.UpperLeftY - inExtents.LowerRightY)
            Dim width As Double = Math.Abs(inExtents.LowerRightX - inExtents.UpperLeftX)
            Dim numRows As Integer = Convert.ToInt32(height / cellSize)
            Dim numColumns As Integer = Convert.ToInt32(width / cellSize)
            ' outGrid must already be an instance. The corners are stored as passed and are not
            ' snapped to whole cells.
            With outGrid
                .LayerName = outGridPath
                .BandCount = 1
                .CanGetValue = False
                .RasterWidth = numColumns
                .RasterHeight = numRows
                .Visible = True
                .XResolution = cellSize
                .YResolution = cellSize
                .UpperLeftX = inExtents.UpperLeftX
                .UpperLeftY = inExtents.UpperLeftY
                .LowerRightX = inExtents.LowerRightX
                .LowerRightY = inExtents.LowerRightY
                .Units = ""
                .CenterX = (.LowerRightX + .UpperLeftX) * 0.5
                .CenterY = (.LowerRightY + .UpperLeftY) * 0.5
            End With
        End Sub
        ''' <summary>
        ''' It creates the raster surface starting from a Raster Layer
        ''' </summary>
        ''' <param name="inExtents"></param>
        ''' <param name="cellSize"></param>
        ''' <param name="projection"></param>
        ''' <param name="noDataValue"></param>
        ''' <param name="outGridPath"></param>
        ''' <param name="bw"></param>
        ''' <returns></returns>
        ''' <remarks>bw = Nothing means no UI.</remarks>
        Public Function Surface(ByVal inExtents As Extents, _
                                ByVal cellSize As Double, _
                                ByVal resampleSize As Double, _
                                ByVal projection As String, _
                                ByVal noDataValue As Double, _
                                ByVal outGridPath As String, Optional ByVal bw As System.ComponentModel.BackgroundWorker = Nothing _
                                ) As GK_RasterLayer
            Dim outGrid As New GK_RasterLayer
            ' Pads the requested extent by 50 map units on every side. Y grows northward, so the
            ' top edge moves up and the bottom edge moves down.
            Dim newextent As Extents = New Extents(inExtents.UpperLeftX - 50, inExtents.UpperLeftY + 50, _
                                                    inExtents.LowerRightX + 50, inExtents.LowerRightY - 50)
            CreateGridFromExtents(newextent, cellSize, projection, noDataValue, outGridPath, outGrid)

            ' Any existing output file is removed before writing. If that fails, the user sees the
            ' message and the method returns Nothing, so callers must check for it.
            Try
                If System.IO.File.Exists(outGridPath) Then
                    System.IO.File.Delete(outGridPath)
                End If
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(ex.Message.ToString)
                Return Nothing
            End Try

            Dim nrows As Integer = outGrid.RasterHeight
            Dim ncols As Integer = outGrid.RasterWidth
            Dim readValue(nrows - 1, ncols - 1) As Single
            Dim sw As New Stopwatch
            ' Reports the row index just finished, not a percentage. With no worker it only
            ' returns True. It returns False once cancellation has been requested.
            Dim reportProgress As Func(Of Integer, Boolean) = Function(p)
                                                                  If bw Is Nothing Then
                                                                      Return True
                                                                  End If
                                                                  bw.ReportProgress(p)
                                                                  If bw.CancellationPending Then
                                                                      Return False
                                                                  End If
                                                                  Return True
                                                              End Function

            sw.Start()
            Try
                For r As Integer = 0 To nrows - 1
                    For c As Integer = 0 To ncols - 1
                        ' Each cell is sampled at the point GetXYCell returns, in UTM coordinates.
                        ' Only the first element of the interpolator's result is kept, narrowed to
                        ' Single.
                        Dim edge As Coordinate = Me.GetXYCell(outGrid, c, r)
                        readValue(r, c) = CSng(Me.Interpolate(edge.X, edge.Y, True)(0))
                    Next c
                    If Not reportProgress(r) Then
                        Return Nothing
                    End If
                Next r
            Catch ex As Exception
                Throw ex
            End Try

            sw.Stop()

            Dim dx As Double = (newextent.LowerRightX - newextent.UpperLeftX) / ncols
            Dim dy As Double = (newextent.UpperLeftY - newextent.LowerRightY) / nrows
            ' The projection argument is replaced. The raster is always tagged with 32600 plus the
            ' current UTM zone, the EPSG code of WGS 84 / UTM northern zones.
            projection = CStr(32600 + CommonFunctions.mUTMZone)
            Dim tmpGridPath As String = System.IO.Path.GetTempPath & "temp.grd"

            ' The six values follow GDAL's geotransform order: origin X, pixel width, row
            ' rotation, origin Y, column rotation and pixel height. The height is negative because
            ' row 0 lies on the northern edge.
            GK_GDAL.GdalRaster.WriteRasterFromArray(tmpGridPath, 0, 0, ncols, nrows, readValue, ncols, nrows, 1, _
                                                    {newextent.UpperLeftX, cellSize, 0, newextent.UpperLeftY, 0, -cellSize}, CInt(projection))

            ' Giving the same code as source and target asks for no change of coordinate system.
            ' resampleSize is passed on for the file written to outGridPath.
            GK_GDAL.GdalRaster.ReprojectRaster(tmpGridPath, outGridPath, CInt(projection), CInt(projection), Nothing, True, resampleSize, GK_GDAL.GdalRaster.resample_type.Cubic)
            ' The returned layer describes the padded extent at cellSize, not the resampled file
            ' on disk.
            Return outGrid

        End Function
        ''' <summary>
        ''' Not implemented yet
        ''' </summary>
        ''' <param name="mask">mask to create custom area where to interpolate</param>
        ''' <param name="inExtents">Shows the bounds of the new raster layer</param>
        ''' <param name="cellSize">The size of a singly pixel</param>
        ''' <param name="projection">A proj4 projection reference the new raster layer is going to have</param>
        ''' <param name="noDataValue">A double value not existing in the raster domain</param>
        ''' <param name="outGridPath">Where the resulting raster is going to be stored and saved</param>
        ''' <returns></returns>
        ''' <remarks>Not implemented yet</remarks>
        Public Function Surface(ByVal mask As GK_RasterLayer, ByVal inExtents As Extents, ByVal cellSize As Double, ByVal projection As String, ByVal noDataValue As Double, ByVal outGridPath As String) As GK_RasterLayer
            Return Nothing
        End Function
        ''' <summary>
        ''' Retrieve the extent of an output RasterLayer
        ''' </summary>
        ''' <param name="raster">The rasterLayer which extent we want to retrieve</param>
        ''' <param name="col"></param>
        ''' <param name="row"></param>
        ''' <returns>A new instance of Coordinate based on the specified parameters</returns>
        ''' <remarks></remarks>
        Public Function GetXYCell(ByVal raster As GK_RasterLayer, ByVal col As Integer, ByVal row As Integer) As Coordinate
            ' Returns the cell's upper-left corner, not its centre, counting up from the bottom
            ' edge. With bottom 1000, 10 rows and cell size 30, row 0 gives y 1300 and row 9 gives
            ' 1030. The X resolution is used for both axes.
            Dim leftExtent As Double = raster.UpperLeftX
            Dim bottomExtent As Double = raster.LowerRightY
            Dim cellSizeX As Double = raster.XResolution
            Dim cellSizeY As Double = cellSizeX
            Dim y As Double = ((raster.RasterHeight - row) * cellSizeY) + bottomExtent
            Dim x As Double = (col * cellSizeX) + leftExtent

            Return New Coordinate(x, y)
        End Function
        ''' <summary>
        ''' Retrieve the parameters of interpolators which contains them
        ''' </summary>
        ''' <returns>Return a special object containing parameters for the interpolators. It's set to nothing for interpolators with no parameters</returns>
        ''' <remarks></remarks>
        Public Function GetParameters() As ParameterInterpolator
            Return Nothing
        End Function
        ''' <summary>
        ''' Set the parameters for a determined object/interpolator
        ''' </summary>
        ''' <param name="parameters">The special object used to set the appropriate parameters of the object</param>
        ''' <remarks></remarks>
        Public Sub SetParameters(ByVal parameters As ParameterInterpolator)

        End Sub

        ''' <summary>
        ''' Retrieve the max values for Z
        ''' </summary>
        ''' <returns>Return an array of max values Z</returns>
        ''' <remarks></remarks>
        Public Function GetMaxValuesZ() As Double()
            Return Me.extentZ
        End Function
    End Class
End Namespace
