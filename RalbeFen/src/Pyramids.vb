''' <summary>
''' Pairs a bitmap with its extents as a tile, and groups such tiles in a list.
''' </summary>
Public Class RasterTile
    Private TileExtents As Extents
    Private Tiles As System.Drawing.Bitmap

End Class

Public Class RasterTiles
    Private Tiles As List(Of RasterTile)


End Class
