Imports System.Drawing.Imaging
Imports RalbeFen.WebMap.Topology

Namespace WebMap.Tiling
    ''' <summary>
    ''' Web Mercator tile maths (256-pixel tiles, tile 0,0 at the top left, 2^zoom tiles per
    ''' axis), zoom choice, extent reprojection and the stitching of fetched tiles. All members
    ''' are Shared.
    ''' </summary>
    Public Class TileCalculator

        Private Const TileSize As Integer = 256
        Private Const MaxZoom As Integer = 18
        ' Metres per pixel at the equator at zoom 0: the earth's circumference over 256 pixels.
        Private Const EquatorResolution As Double = 156543.03392804097

        Public Shared Function Clip(ByVal n As Double, ByVal minValue As Double, ByVal maxValue As Double) As Double
            Return Math.Min(Math.Max(n, minValue), maxValue)
        End Function

        ''' <summary>
        ''' The zoom whose tiles give at least as many pixels across the envelope's longitude span
        ''' as the view is wide, from 0 to 18.
        ''' </summary>
        Public Shared Function DetermineZoomLevelGeo(ByVal envelope As Extents, ByVal bounds As Rectangle) As Integer
            Dim lonSpan As Double = Math.Abs(envelope.LowerRightX - envelope.UpperLeftX)
            Dim zoom As Double = Math.Ceiling(Math.Log(bounds.Width * 360.0 / (TileSize * lonSpan), 2))
            If Double.IsNaN(zoom) Then zoom = 0
            Return CInt(Clip(zoom, 0, MaxZoom))
        End Function

        ''' <summary>
        ''' Ground resolution in metres per pixel at the latitude of the envelope's centre, one
        ''' entry per zoom level: index i holds level i + 1, up to level 18.
        ''' </summary>
        Public Shared Function DetermineZoomLevels(ByVal envelope As Extents, ByVal bounds As Rectangle) As List(Of Double)
            Dim lat As Double = Clip((envelope.UpperLeftY + envelope.LowerRightY) / 2, -85.05112878, 85.05112878)
            Dim scales As New List(Of Double)
            For level As Integer = 1 To MaxZoom
                scales.Add(EquatorResolution * Math.Cos(lat * Math.PI / 180) / Math.Pow(2, level))
            Next
            Return scales
        End Function

        ''' <summary>
        ''' The tile (column, row) holding a longitude (X) / latitude (Y) at a zoom.
        ''' </summary>
        Public Shared Function LatLongToTileXY(ByVal coord As Coordinate, ByVal zoom As Integer) As Topology.Point
            Dim lat As Double = Clip(coord.Y, -85.05112878, 85.05112878)
            Dim lon As Double = Clip(coord.X, -180, 180)
            Dim mapSize As Double = TileSize * Math.Pow(2, zoom)
            Dim sinLat As Double = Math.Sin(lat * Math.PI / 180)
            Dim pixelX As Double = (lon + 180) / 360 * mapSize
            Dim pixelY As Double = (0.5 - Math.Log((1 + sinLat) / (1 - sinLat)) / (4 * Math.PI)) * mapSize
            Dim lastTile As Double = Math.Pow(2, zoom) - 1
            Return New Topology.Point(Clip(Math.Floor(pixelX / TileSize), 0, lastTile), Clip(Math.Floor(pixelY / TileSize), 0, lastTile))
        End Function

        Public Shared Function TileXYToTopLeftPixelXY(ByVal tileX As Integer, ByVal tileY As Integer) As Topology.Point
            Return New Topology.Point(tileX * TileSize, tileY * TileSize)
        End Function

        ''' <summary>
        ''' The bottom-right corner of a tile, which is the top-left corner of the tile below and
        ''' to the right, so neighbouring tile envelopes meet.
        ''' </summary>
        Public Shared Function TileXYToBottomRightPixelXY(ByVal tileX As Integer, ByVal tileY As Integer) As Topology.Point
            Return New Topology.Point((tileX + 1) * TileSize, (tileY + 1) * TileSize)
        End Function

        ''' <summary>
        ''' Longitude (X) and latitude (Y) of a pixel corner at a zoom.
        ''' </summary>
        Public Shared Function PixelXYToLatLong(ByVal pixelX As Integer, ByVal pixelY As Integer, ByVal zoom As Integer) As Coordinate
            Dim mapSize As Double = TileSize * Math.Pow(2, zoom)
            Dim x As Double = Clip(pixelX, 0, mapSize) / mapSize - 0.5
            Dim y As Double = 0.5 - Clip(pixelY, 0, mapSize) / mapSize
            Dim lat As Double = 90 - 360 * Math.Atan(Math.Exp(-y * 2 * Math.PI)) / Math.PI
            Return New Coordinate(360 * x, lat)
        End Function

        ''' <summary>
        ''' Draws the tiles, indexed (column, row), side by side into one bitmap at the given
        ''' opacity (0 to 100).
        ''' </summary>
        Public Shared Function StitchTiles(ByVal bitmaps As Drawing.Bitmap(,), ByVal opacity As Integer) As Drawing.Bitmap
            Dim tileWidth As Integer = bitmaps(0, 0).Width
            Dim tileHeight As Integer = bitmaps(0, 0).Height
            Dim result As New Drawing.Bitmap(tileWidth * (bitmaps.GetUpperBound(0) + 1), tileHeight * (bitmaps.GetUpperBound(1) + 1), PixelFormat.Format32bppArgb)
            Dim attributes As New ImageAttributes
            attributes.SetColorMatrix(New ColorMatrix With {.Matrix33 = CSng(opacity / 100)})
            Using g As Graphics = Graphics.FromImage(result)
                For col As Integer = 0 To bitmaps.GetUpperBound(0)
                    For row As Integer = 0 To bitmaps.GetUpperBound(1)
                        If bitmaps(col, row) IsNot Nothing Then
                            g.DrawImage(bitmaps(col, row), New Rectangle(col * tileWidth, row * tileHeight, tileWidth, tileHeight), 0, 0, bitmaps(col, row).Width, bitmaps(col, row).Height, GraphicsUnit.Pixel, attributes)
                        End If
                    Next
                Next
            End Using
            Return result
        End Function

        ''' <summary>
        ''' The view's corners, in the map's projection epsg, as longitude/latitude (EPSG:4326).
        ''' </summary>
        Public Shared Function ReprojectExtents(ByVal map As drawParameters, ByVal epsg As Integer) As Extents
            Dim upperLeft() As Double = GK_GDAL.GdalVector.ReprojectPoints(map.grScaleLeft, map.grScaleTop, epsg, 4326)
            Dim lowerRight() As Double = GK_GDAL.GdalVector.ReprojectPoints(map.grScaleRight, map.grScaleBottom, epsg, 4326)
            Return New Extents(upperLeft(0), upperLeft(1), lowerRight(0), lowerRight(1))
        End Function

    End Class
End Namespace
