' Builds a grid of map tile bitmaps that covers a requested extent and pixel size, picking the
' tiling scheme from the EPSG code. GetTiles sends geographic codes to GetTilesGeo, which fetches
' tiles by global tile column and row at a zoom level. UTM, 3857 and all other codes go to
' GetTilesUTM, which lays 256-pixel tiles from the envelope's top-left corner in its own units.
' Both fill a two-dimensional Bitmap array in parallel through GetTile and the shared service
' provider, and stop scheduling work once the BackgroundWorker asks to cancel. The result pairs
' the array with the extents of its first and last tiles.
Option Compare Text

Imports RalbeFen.WebMap.Projections
Imports RalbeFen.WebMap.WMS
Imports RalbeFen.WebMap.Topology

Namespace WebMap.Tiling
    Partial Friend Class TileManager
        ''' <summary>
        ''' Source of every tile bitmap through GetBitmap; its Data also feeds the single-image WMS
        ''' request in GetTilesOther.
        ''' </summary>
        Private ReadOnly _serviceProvider As ServiceProvider

        Public Sub New(serviceProvider As ServiceProvider)
            Me._serviceProvider = serviceProvider
        End Sub

        ''' <summary>
        ''' Picks a tiling scheme from the EPSG code. forcedRes is converted to Integer when passed
        ''' on, rounding to the nearest whole number with halves to even, and a value of 0 lets the
        ''' geographic path choose its own zoom.
        ''' </summary>
        Public Function GetTiles(envelope As Extents, bounds As Drawing.Rectangle, bw As System.ComponentModel.BackgroundWorker, forcedRes As Double, epsg As Integer) As Tiles
            Dim epsgstring = epsg.ToString

            ' epsg must have at least three digits, since Substring(0, 3) throws
            ' ArgumentOutOfRangeException on a shorter string.
            If epsgstring.Substring(0, 3) = "269" _
                Or epsgstring.Substring(0, 3) = "326" Then
                ' Whatever zone a 269xx or 326xx code names, it is rewritten with mUTMZone, so
                ' every such code matches the UTM case below.
                epsgstring = "269" & mUTMZone
            End If

            Select Case epsgstring
                Case "4326", "4269"
                    Return GetTilesGeo(envelope, bounds, forcedRes, bw)
                Case "269" & mUTMZone, "3857"
                    Return GetTilesUTM(envelope, bounds, forcedRes, bw)
                Case Else
                    Return GetTilesFeet(envelope, bounds, forcedRes, bw)
            End Select

        End Function


        Public Function GetTilesGeo(envelope As Extents, bounds As Drawing.Rectangle, forcedRes As Integer, bw As System.ComponentModel.BackgroundWorker) As Tiles

            Dim ul As WebMap.Topology.Coordinate = New WebMap.Topology.Coordinate(envelope.UpperLeftX, envelope.UpperLeftY)
            Dim lr As WebMap.Topology.Coordinate = New WebMap.Topology.Coordinate(envelope.LowerRightX, envelope.LowerRightY)
            Dim zoom As Integer

            ' Clipping to the Web Mercator latitude limit and to ±180 longitude keeps the tile
            ' indices computed below inside the grid for the zoom level.
            ul.Y = TileCalculator.Clip(ul.Y, -85.05112878, 85.05112878) 'De 85.05112878 hasta -85.05112878
            ul.X = TileCalculator.Clip(ul.X, -180, 180)
            lr.Y = TileCalculator.Clip(lr.Y, -85.05112878, 85.05112878) 'De 85.05112878 hasta -85.05112878
            lr.X = TileCalculator.Clip(lr.X, -180, 180)

            If forcedRes = 0 Then
                ' The zoom is derived from the unclipped envelope and the view's pixel rectangle.
                zoom = TileCalculator.DetermineZoomLevelGeo(envelope, bounds)
            Else
                zoom = forcedRes
            End If

            Dim start As WebMap.Topology.Point = TileCalculator.LatLongToTileXY(ul, zoom)
            Dim [end] As WebMap.Topology.Point = TileCalculator.LatLongToTileXY(lr, zoom)
            ' Upper bounds are the index differences, so each axis holds end minus start plus one
            ' tiles. For example, start (10, 20) and end (12, 21) give a 3 by 2 array.
            Dim tiles(CInt(Math.Truncate([end].X - start.X)), CInt(Math.Truncate([end].Y - start.Y))) As Drawing.Bitmap

            ' A value of -1 places no limit on concurrent iterations.
            Dim po As ParallelOptions = New ParallelOptions() With {
                .MaxDegreeOfParallelism = -1
            }

            ' Parallel.For excludes its upper bound, hence the +1 on both loops so the end row and
            ' column are fetched. Rows run in parallel, and so do the columns within each row.
            Parallel.For(CInt(Math.Truncate(start.Y)), CInt(Math.Truncate([end].Y)) + 1, po, Sub(y, loopState)
                                                                                                 Parallel.For(CInt(Math.Truncate(start.X)), CInt(Math.Truncate([end].X)) + 1, po, Sub(x, loopState2)
                                                                                                                                                                                      ' bw must not be Nothing here. Stop only keeps new
                                                                                                                                                                                      ' iterations from starting, so iterations already
                                                                                                                                                                                      ' running, this one included, still fetch their
                                                                                                                                                                                      ' tiles.
                                                                                                                                                                                      If (bw.CancellationPending = True) Then
                                                                                                                                                                                          loopState.Stop()
                                                                                                                                                                                          loopState2.Stop()
                                                                                                                                                                                      End If
                                                                                                                                                                                      Dim tileExtent = GetTileEnvelope(x, y, zoom)
                                                                                                                                                                                      ' Subtracting the start indices maps global tile
                                                                                                                                                                                      ' numbers to array cells, so no two iterations write
                                                                                                                                                                                      ' the same cell.
                                                                                                                                                                                      tiles(x - CInt(Math.Truncate(start.X)), y - CInt(Math.Truncate(start.Y))) = GetTile(x, y, tileExtent, zoom)
                                                                                                                                                                                  End Sub)

                                                                                             End Sub)

            ' The first extent is that of the top-left tile and the second that of the
            ' bottom-right tile, so together they bound the whole grid.
            Return New Tiles(tiles, GetTileEnvelope(CInt(Math.Truncate(start.X)), CInt(Math.Truncate(start.Y)), zoom), GetTileEnvelope(CInt(Math.Truncate([end].X)), CInt(Math.Truncate([end].Y)), zoom))
        End Function
        ''' <summary>
        ''' Tiles of 256 pixels in the envelope's own projected units, laid from its top-left
        ''' corner at the view's resolution (envelope width over bounds width), enough to cover
        ''' the envelope. forcedRes is handed to the provider as the zoom.
        ''' </summary>
        Private Function GetTilesUTM(envelope As Extents, bounds As Drawing.Rectangle, forcedRes As Double, bw As System.ComponentModel.BackgroundWorker) As Tiles
            Dim TL As New WebMap.Topology.Coordinate(envelope.UpperLeftX, envelope.UpperLeftY)
            ' Map units per pixel, taken from the width. The row count below assumes the same
            ' resolution vertically.
            Dim res As Double = (envelope.LowerRightX - envelope.UpperLeftX) / bounds.Width
            ' Pixel counts are rounded first so that a span of exactly n tiles does not take n + 1.
            Dim columns As Integer = CInt(Math.Ceiling(bounds.Width / 256.0))
            ' Example: bounds 600 pixels wide and an envelope 6000 units wide give res 10 and
            ' columns = ceiling(600 / 256) = 3. A height of 5120 units is 512 pixels, so rows = 2.
            Dim rows As Integer = CInt(Math.Ceiling(Math.Round((envelope.UpperLeftY - envelope.LowerRightY) / res, 6) / 256))
            ' CInt rounds forcedRes to the nearest integer, with halves going to even.
            Dim zoom As Integer = CInt(forcedRes)
            Dim tiles(columns - 1, rows - 1) As Drawing.Bitmap

            ' Rows run in parallel while the columns of each row run in sequence. On cancellation,
            ' Exit For ends the current row and Stop keeps further rows from starting.
            Parallel.For(0, rows, Sub(y, loopState)
                                      For x As Integer = 0 To columns - 1
                                          If bw IsNot Nothing AndAlso bw.CancellationPending Then
                                              loopState.Stop()
                                              Exit For
                                          End If
                                          ' x and y are indices local to this grid, counted from
                                          ' TL, not global tile numbers.
                                          tiles(x, y) = GetTile(x, y, GetTileEnvelopeUTM(x, y, TL, res), zoom)
                                      Next
                                  End Sub)

            Return New Tiles(tiles, GetTileEnvelopeUTM(0, 0, TL, res), GetTileEnvelopeUTM(columns - 1, rows - 1, TL, res))
        End Function

        ''' <summary>
        ''' Projections in feet lay their tiles the same way as UTM, in their own units.
        ''' </summary>
        Private Function GetTilesFeet(envelope As Extents, bounds As Drawing.Rectangle, forcedRes As Double, bw As System.ComponentModel.BackgroundWorker) As Tiles
            Return GetTilesUTM(envelope, bounds, forcedRes, bw)
        End Function

        Public Function GetTilesOther(envelope As Extents, bounds As Drawing.Rectangle, forcedRes As Double, bw As System.ComponentModel.BackgroundWorker) As Tiles
            Dim zoom As Integer

            If forcedRes = 0 Then
                zoom = TileCalculator.DetermineZoomLevelGeo(envelope, bounds)
            Else
                zoom = forcedRes
            End If


            ' A single-cell array, because one image fetched at the view's size covers the whole
            ' envelope.
            Dim tiles(0, 0) As Drawing.Bitmap

            tiles(0, 0) = WMS.WmsServiceProvider.GetBitmapBySize(Me._serviceProvider.Data, envelope, bounds)

            ' The envelope serves as both corner extents because the lone image spans all of it.
            Return New Tiles(tiles, envelope, envelope)
        End Function

        ''' <summary>
        ''' Converts a tile's top-left and bottom-right pixel corners to longitude and latitude at
        ''' the given zoom. The result has left and top first, then right and bottom.
        ''' </summary>
        Private Shared Function GetTileEnvelope(x As Integer, y As Integer, zoom As Integer) As Extents
            Dim left = TileCalculator.TileXYToTopLeftPixelXY(x, y)
            Dim leftUp As WebMap.Topology.Coordinate = TileCalculator.PixelXYToLatLong(CInt(Math.Truncate(left.X)), CInt(Math.Truncate(left.Y)), zoom)
            Dim right As WebMap.Topology.Point = TileCalculator.TileXYToBottomRightPixelXY(x, y)
            Dim rigthBottom As WebMap.Topology.Coordinate = TileCalculator.PixelXYToLatLong(CInt(Math.Truncate(right.X)), CInt(Math.Truncate(right.Y)), zoom)
            Return New Extents(leftUp.X, leftUp.Y, rigthBottom.X, rigthBottom.Y)
        End Function


        ''' <summary>
        ''' Example: TL (500000, 4000000), res 10 and tile (1, 2) give left 502560, top 3994880,
        ''' right 505120 and bottom 3992320, since Y decreases as rows go down.
        ''' </summary>
        Private Shared Function GetTileEnvelopeUTM(x As Integer, y As Integer, TL As WebMap.Topology.Coordinate, res As Double) As Extents
            Dim left As WebMap.Topology.Coordinate = New WebMap.Topology.Coordinate() With {
                    .X = TL.X + (x * 256 * res),
                    .Y = TL.Y - (y * 256 * res)
                }


            Dim right As WebMap.Topology.Coordinate = New WebMap.Topology.Coordinate() With {
                    .X = TL.X + ((x + 1) * 256 * res),
                    .Y = TL.Y - ((y + 1) * 256 * res)
                }


            Return New Extents(left.X, left.Y, right.X, right.Y)
        End Function

        ''' <summary>
        ''' A tile the provider returns as Nothing, or one whose request throws, is replaced by the
        ''' nodata image. One failed tile therefore leaves a placeholder in the grid without ending
        ''' the parallel loop.
        ''' </summary>
        Private Function GetTile(x As Integer, y As Integer, envelope As Extents, zoom As Integer) As Drawing.Bitmap
            Try
                Return If(Me._serviceProvider.GetBitmap(x, y, envelope, zoom), RalbeFen.WebMap.Resources.WMResources.nodata)

            Catch ex As Exception

                Return RalbeFen.WebMap.Resources.WMResources.nodata
            End Try
        End Function


    End Class
End Namespace
