Namespace WebMap.Tiling
    ''' <summary>
    ''' The tiles fetched for a view, indexed (column, row) from the top-left tile, with the
    ''' extents of the top-left and bottom-right tiles.
    ''' </summary>
    Public Class Tiles
        Public Property Bitmaps As Drawing.Bitmap(,)
        Public Property TopLeftTile As Extents
        Public Property BottomRightTile As Extents

        Public Sub New(ByVal bitmaps As Drawing.Bitmap(,), ByVal topLeftTile As Extents, ByVal bottomRightTile As Extents)
            Me.Bitmaps = bitmaps
            Me.TopLeftTile = topLeftTile
            Me.BottomRightTile = bottomRightTile
        End Sub
    End Class
End Namespace
