' Supplies map tiles as bitmaps by pairing a BruTile tile source with an optional cache of raw
' tile bytes. GetBitmap first looks in the cache by column, row and zoom. On a miss it asks the
' source's schema for a tile covering the requested envelope, fetches that tile's bytes from the
' provider, decodes them and then caches them. Network and timeout failures come back as an error
' tile, and every other failure yields Nothing.
Imports System.Drawing
Imports System.IO
Imports BruTile
Imports BruTile.Cache
Imports System.Net
Imports RalbeFen.WebMap

Public Class BrutileServiceProvider
    Inherits ServiceProvider

    ''' <summary>
    ''' Either property may be Nothing: without a source GetBitmap returns Nothing, and without a
    ''' cache every request goes to the provider.
    ''' </summary>
    Protected Property TileSource() As ITileSource
    Protected Property TileCache() As ITileCache(Of Byte())

    Public Sub New(name As String, source As ITileSource, cache As ITileCache(Of Byte()))
        MyBase.New(name)
        TileCache = cache
        TileSource = source
    End Sub

    Public Overrides Function GetBitmap(x As Integer, y As Integer, envelope As Extents, zoom As Integer) As Bitmap
        Dim source = Me.TileSource
        If source Is Nothing Then
            Return Nothing
        End If

        ' The zoom becomes the schema's level key as invariant text, so zoom 12 is "12" in any
        ' culture.
        Dim level As String = zoom.ToString(Globalization.CultureInfo.InvariantCulture)
        Try
            Dim index As New TileIndex(x, y, level)
            Dim cache = TileCache

            Dim tile = If(cache IsNot Nothing, cache.Find(index), Nothing)
            If tile Is Nothing Then
                Dim tileExtent As Extent = ToBrutileExtent(envelope)
                Dim tileInfo = source.Schema.GetTilesInView(tileExtent, level).FirstOrDefault()
                If tileInfo Is Nothing Then
                    Return Nothing
                End If
                ' The schema supplies the tile's extent, but the index is replaced by the caller's
                ' x, y and level, so the provider fetches and the cache stores the tile that was
                ' requested.
                tileInfo.Index = index

                tile = source.Provider.GetTile(tileInfo)
                ' Decoding happens before caching, so a payload that can't be read as an image
                ' throws here and is never added to the cache.
                Dim bm = New Bitmap(New MemoryStream(tile))
                If cache IsNot Nothing Then
                    cache.Add(index, tile)
                End If
                Return bm
            Else
                Return New Bitmap(New MemoryStream(tile))
            End If
        Catch ex As Exception
            If TypeOf ex Is WebException OrElse TypeOf ex Is TimeoutException Then
                ' Only these two exception types get a drawn tile, sized to the level's tile width
                ' and height; any other exception falls through to return Nothing.
                Return ExceptionToBitmap(ex, TileSource.Schema.GetTileWidth(level), TileSource.Schema.GetTileHeight(level))
            End If

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reorders the corners into BruTile's min/max order: upper-left (10, 50) and lower-right (20,
    ''' 40) give Extent(10, 40, 20, 50).
    ''' </summary>
    Protected Shared Function ToBrutileExtent(extent As Extents) As Extent
        Return New Extent(extent.UpperLeftX, extent.LowerRightY, extent.LowerRightX, extent.UpperLeftY)
    End Function
End Class
