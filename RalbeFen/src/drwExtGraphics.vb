Imports System.Drawing.Drawing2D
''' <summary>
''' Draws multi-ring polygons on a Graphics, as GDI's PolyPolygon does: PolyCounts holds the number
''' of points of each ring, taken in turn from Points. Filling uses the even-odd rule, so an inner
''' ring (island) is left as a hole.
''' </summary>
Public Class drwExtGraphics

    Private mGraphics As Graphics

    Public Sub New(ByVal DestGraphics As Graphics)
        mGraphics = DestGraphics
    End Sub

    'Builds one path holding every ring as a closed figure
    Private Function BuildPath(ByVal Points() As Point, ByVal PolyCounts() As Integer) As GraphicsPath
        Dim Path As New GraphicsPath(FillMode.Alternate)
        Dim Start As Integer = 0
        For Each Count As Integer In PolyCounts
            If Count > 1 AndAlso Start + Count <= Points.Length Then
                Dim Ring(Count - 1) As Point
                Array.Copy(Points, Start, Ring, 0, Count)
                Path.StartFigure()
                Path.AddPolygon(Ring)
            End If
            Start += Count
        Next
        Return Path
    End Function

    'Fills the rings with the brush and outlines them with the pen
    Public Sub FillPolyPolygon(ByVal OutlinePen As Pen, ByVal FillBrush As Brush, ByVal Points() As Point, ByVal PolyCounts() As Integer)
        Using Path As GraphicsPath = BuildPath(Points, PolyCounts)
            mGraphics.FillPath(FillBrush, Path)
            mGraphics.DrawPath(OutlinePen, Path)
        End Using
    End Sub

    'Outlines the rings with the pen
    Public Sub DrawPolyPolygon(ByVal OutlinePen As Pen, ByVal Points() As Point, ByVal PolyCounts() As Integer)
        Using Path As GraphicsPath = BuildPath(Points, PolyCounts)
            mGraphics.DrawPath(OutlinePen, Path)
        End Using
    End Sub

End Class
