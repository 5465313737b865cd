' Keeps an ordered list of raster layers for a map control, with lookups by index, layer name or
' tag name, z-order moves, a combined extent and rendering. Option Compare Text makes every String
' "=" below case-insensitive, so the name and tag lookups match regardless of case. List order is
' draw order: RenderRasterLayers walks the list front to back, so the last layer in the list is
' drawn last. BringToFront and SendToBack rebuild the list and then renumber each layer's Index.
' Rendering also records the names that the two TopMost properties report.
Option Compare Text

Imports System
Imports System.Drawing.Text

<Serializable>
Public Class RasterLayers
    Implements IList(Of GK_RasterLayer)

    ''' <summary>
    ''' Backing store for every IList member. BringToFront and SendToBack replace this reference
    ''' with a new list, so code should not hold on to the old instance.
    ''' </summary>
    Private colRasters As New List(Of GK_RasterLayer)
    ''' <summary>
    ''' Overwritten on each GetRasterLayersExtents call and holds no state between calls.
    ''' </summary>
    Private mRastersExtents As Extents
    ''' <summary>
    ''' Both names are set only inside RenderRasterLayers and stay Nothing until a matching layer
    ''' has been drawn.
    ''' </summary>
    Private mLastVisibleMultiBandRaster As String
    Private mLastVisibleDataRaster As String

    Private _BoundMapCtl As MapDisplayControl
    Public Property BoundMapCtl() As MapDisplayControl
        Get

            Return _BoundMapCtl

        End Get
        Set(ByVal value As MapDisplayControl)

            _BoundMapCtl = value
        End Set
    End Property
    ''' <summary>
    ''' The map control is only stored here; no member of this class reads it.
    ''' </summary>
    Public Sub New(ByVal BoundMapControl As MapDisplayControl)
        _BoundMapCtl = BoundMapControl
    End Sub

    ''' <summary>
    ''' Adding does not renumber Index, so a new layer's Index is refreshed only by a later
    ''' BringToFront or SendToBack.
    ''' </summary>
    Public Sub Add(ByVal item As GK_RasterLayer) Implements System.Collections.Generic.ICollection(Of GK_RasterLayer).Add

        colRasters.Add(item)
    End Sub

    Public Sub Clear() Implements System.Collections.Generic.ICollection(Of GK_RasterLayer).Clear
        If Not colRasters Is Nothing Then
            colRasters.Clear()
        End If
    End Sub

    Public Function Contains(ByVal item As GK_RasterLayer) As Boolean Implements System.Collections.Generic.ICollection(Of GK_RasterLayer).Contains
        Return colRasters.Contains(item)
    End Function

    Public Sub CopyTo(ByVal array() As GK_RasterLayer, ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of GK_RasterLayer).CopyTo

    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.Generic.ICollection(Of GK_RasterLayer).Count
        Get
            Return colRasters.Count
        End Get
    End Property

    Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of GK_RasterLayer).IsReadOnly
        Get
            Return False
        End Get
    End Property

    Public Overloads Function Remove(ByVal item As GK_RasterLayer) As Boolean Implements System.Collections.Generic.ICollection(Of GK_RasterLayer).Remove
        Return colRasters.Remove(item)
    End Function

    ''' <summary>
    ''' Removes only the first layer whose name matches, ignoring case, and returns False if there
    ''' is none.
    ''' </summary>
    Public Overloads Function Remove(ByVal LayerName As String) As Boolean
        For Each mRasters As GK_RasterLayer In colRasters
            If mRasters.LayerName = LayerName Then
                If mRasters.LayerName.ToLower.EndsWith("sid") Or mRasters.LayerName.ToLower.EndsWith("jp2") Then
                    ' Do nothing for SELSAVIO Images
                End If
                ' Returning straight after removal ends the For Each, so the list is never
                ' enumerated after it has changed.
                Return Remove(mRasters)
            End If
        Next
        Return False
    End Function

    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of GK_RasterLayer) Implements System.Collections.Generic.IEnumerable(Of GK_RasterLayer).GetEnumerator
        Return colRasters.GetEnumerator()
    End Function

    Public Function IndexOf(ByVal item As GK_RasterLayer) As Integer Implements System.Collections.Generic.IList(Of GK_RasterLayer).IndexOf
        Return colRasters.IndexOf(item)
    End Function

    Public Sub Insert(ByVal index As Integer, ByVal item As GK_RasterLayer) Implements System.Collections.Generic.IList(Of GK_RasterLayer).Insert
        colRasters.Insert(index, item)
    End Sub

    Default Public Property Item(ByVal index As Integer) As GK_RasterLayer Implements System.Collections.Generic.IList(Of GK_RasterLayer).Item
        Get
            Return colRasters.Item(index)
        End Get
        Set(ByVal value As GK_RasterLayer)
            colRasters.Item(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Linear search that returns the first case-insensitive name match, or Nothing when no layer
    ''' matches.
    ''' </summary>
    Default Public Property Item(ByVal LayerName As String) As GK_RasterLayer
        Get
            Dim mRaster As GK_RasterLayer
            For Each mRaster In colRasters
                If mRaster.LayerName = LayerName Then
                    Return mRaster
                End If
            Next
            Return Nothing
        End Get
        Set(ByVal value As GK_RasterLayer)
            Dim mRaster As GK_RasterLayer
            For Each mRaster In colRasters
                If mRaster.LayerName = LayerName Then
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Same search as the name indexer but on TagName; with duplicate tags the earliest layer in
    ''' the list wins.
    ''' </summary>
    Public Property ItemTag(ByVal TagName As String) As GK_RasterLayer
        Get
            Dim mRaster As GK_RasterLayer
            For Each mRaster In colRasters
                If mRaster.TagName = TagName Then
                    Return mRaster
                End If
            Next
            Return Nothing
        End Get
        Set(ByVal value As GK_RasterLayer)
            Dim mRaster As GK_RasterLayer
            For Each mRaster In colRasters
                If mRaster.TagName = TagName Then
                End If
            Next
        End Set
    End Property


    Public Sub RemoveAt(ByVal index As Integer) Implements System.Collections.Generic.IList(Of GK_RasterLayer).RemoveAt
        colRasters.RemoveAt(index)
    End Sub

    Public Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

    Public ReadOnly Property TopMostVisibleDataRaster() As String
        Get
            Return mLastVisibleDataRaster
        End Get
    End Property

    Public ReadOnly Property TopMostVisibleMultiBandRaster() As String
        Get
            Return mLastVisibleMultiBandRaster
        End Get
    End Property

    ''' <summary>
    ''' Numbers layers from 1 in list order, so the layer at position 0 gets Index 1 and the last
    ''' layer gets Index Count.
    ''' </summary>
    Private Sub ReIndex()
        Dim Counter As Integer = 1
        For Each mlayer As GK_RasterLayer In Me.colRasters
            mlayer.Index = Counter
            Counter += 1
        Next
    End Sub

    ''' <summary>
    ''' Moving a layer to the end of the list makes it the last one drawn. For example, with A, B,
    ''' C, BringToFront("A") gives B, C, A with Index values 1, 2, 3.
    ''' </summary>
    Public Sub BringToFront(ByVal Layer As String)
        Dim RasterLayer As GK_RasterLayer = Item(Layer)
        If Not RasterLayer Is Nothing Then
            Dim mNWLayer As New List(Of GK_RasterLayer)
            colRasters.Remove(RasterLayer)
            For Each mLayer As GK_RasterLayer In Me.colRasters
                mNWLayer.Add(mLayer)
            Next
            mNWLayer.Add(RasterLayer)
            colRasters = Nothing
            colRasters = mNWLayer
        End If
        ' Runs even when the name is not found, so a missing name still renumbers the existing
        ' layers.
        ReIndex()
    End Sub

    ''' <summary>
    ''' Puts the layer first so it is drawn before all the others. With A, B, C, SendToBack("C")
    ''' gives C, A, B.
    ''' </summary>
    Public Sub SendToBack(ByVal Layer As String)
        Dim RasterLayer As GK_RasterLayer = Item(Layer)
        If Not RasterLayer Is Nothing Then
            Dim mNWLayer As New List(Of GK_RasterLayer)
            colRasters.Remove(RasterLayer)
            mNWLayer.Add(RasterLayer)
            For Each mLayer As GK_RasterLayer In Me.colRasters
                mNWLayer.Add(mLayer)
            Next
            colRasters = Nothing
            colRasters = mNWLayer
        End If
        ReIndex()
    End Sub

    Public Function GetList() As ArrayList
        Dim mList As New ArrayList
        Dim mhRaster As GK_RasterLayer
        For Each mhRaster In colRasters
            mList.Add(mhRaster.LayerName)
        Next
        Return mList

    End Function

    ''' <summary>
    ''' Data rasters are those whose CanGetValue is True; GetDisplayRasterList returns the
    ''' complement, so each layer appears in exactly one of the two lists.
    ''' </summary>
    Public Function GetDataRasterList() As List(Of String)
        Dim mList As New List(Of String)
        Dim mhRaster As GK_RasterLayer
        For Each mhRaster In colRasters
            If mhRaster.CanGetValue Then
                mList.Add(mhRaster.LayerName)
            End If
        Next
        Return mList
    End Function

    Public Function GetDisplayRasterList() As List(Of String)
        Dim mList As New List(Of String)
        Dim mhRaster As GK_RasterLayer
        For Each mhRaster In colRasters
            If Not mhRaster.CanGetValue Then
                mList.Add(mhRaster.LayerName)
            End If
        Next
        Return mList
    End Function

    ''' <summary>
    ''' Uses the same filter as GetDisplayRasterList, so it yields the tag names of the display
    ''' rasters in list order.
    ''' </summary>
    Public Function GetTagRasterList() As List(Of String)
        Dim mList As New List(Of String)
        Dim mhRaster As GK_RasterLayer
        For Each mhRaster In colRasters
            If Not mhRaster.CanGetValue Then
                mList.Add(mhRaster.TagName)
            End If
        Next
        Return mList
    End Function

    ''' <summary>
    ''' Only visible layers count. Within them, a coordinate equal to the sentinel that marks it as
    ''' unset is skipped. The result takes the largest top and right and the smallest left and
    ''' bottom, so rasters with UpperLeftX 100 and 50 give 50.
    ''' </summary>
    Public Function GetRasterLayersExtents() As Extents
        mRastersExtents = New Extents()
        For Each mRaster As GK_RasterLayer In colRasters
            If mRaster.Visible Then
                If mRaster.UpperLeftY <> Double.MinValue Then
                    mRastersExtents.UpperLeftY = Math.Max(mRaster.UpperLeftY, mRastersExtents.UpperLeftY)
                End If
                If mRaster.UpperLeftX <> Double.MaxValue Then
                    mRastersExtents.UpperLeftX = Math.Min(mRaster.UpperLeftX, mRastersExtents.UpperLeftX)
                End If
                If mRaster.LowerRightX <> Double.MinValue Then
                    mRastersExtents.LowerRightX = Math.Max(mRaster.LowerRightX, mRastersExtents.LowerRightX)
                End If
                If mRaster.LowerRightY <> Double.MaxValue Then
                    mRastersExtents.LowerRightY = Math.Min(mRaster.LowerRightY, mRastersExtents.LowerRightY)
                End If
            End If
            mRaster = Nothing
        Next
        ' With no layers the method returns Nothing, not an Extents, so callers must check for
        ' Nothing. A non-empty list whose layers are all hidden still returns the extents left by
        ' the constructor.
        If colRasters.Count = 0 Then
            With mRastersExtents
                .UpperLeftX = Double.MaxValue
                .LowerRightX = Double.MinValue
                .UpperLeftY = Double.MinValue
                .LowerRightY = Double.MaxValue
            End With
            GetRasterLayersExtents = Nothing
        Else
            GetRasterLayersExtents = mRastersExtents
        End If
    End Function
    ''' <summary>
    ''' Renders Visible Raster Layers
    ''' </summary>
    Public Sub RenderRasterLayers(ByVal DrawParam As DrawParameters)
        ' A layer is drawn only if it is both Visible and IsInViewPort reports it inside the
        ' DrawParam view. Later layers overwrite the recorded names, so each one ends up as the
        ' last drawn layer of its kind.
        For Each mRasterLayer As GK_RasterLayer In colRasters
            If mRasterLayer.Visible And mRasterLayer.IsInViewPort(DrawParam) Then
                mRasterLayer.DrawRaster(DrawParam)
                If mRasterLayer.CanGetValue Then
                    mLastVisibleDataRaster = mRasterLayer.LayerName
                Else
                    mLastVisibleMultiBandRaster = mRasterLayer.LayerName
                End If
            End If
            mRasterLayer = Nothing
        Next
    End Sub

    ''' <summary>
    ''' The new name is not checked against the other layers. If it duplicates another layer's name,
    ''' name lookups return whichever of the two comes first in the list.
    ''' </summary>
    Public Sub Rename(ByVal OldName As String, ByVal NewName As String)
        Dim mRaster As GK_RasterLayer = Item(OldName)
        If Not mRaster Is Nothing Then
            mRaster.LayerName = NewName
        End If
    End Sub

End Class
