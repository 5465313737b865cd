' Keeps an ordered list of drawing layers behind the IList interface and adds lookups, removal and
' reordering by layer name. Option Compare Text makes every name comparison ignore case. List
' order is the order in which RenderDrawingLayers visits layers, so BringToFront and SendToBack
' change it by rebuilding the list. They then call ReIndex to renumber each layer's Index from 1.
' GetDrawingLayersExtents merges the bounds of the visible layers into one Extents.
Option Compare Text
Imports System.Drawing.Drawing2D

Public Class DrawingLayers
    Implements IList(Of GK_DrawingLayer)

    ''' <summary>
    ''' The only store of layers. SendToBack and BringToFront swap in a new List instance, so a
    ''' reference to the old list taken before those calls no longer reflects the collection.
    ''' </summary>
    Private colDrawings As New List(Of GK_DrawingLayer)
    ''' <summary>
    ''' Rebuilt from scratch on every call to GetDrawingLayersExtents, so it holds only the most
    ''' recent result.
    ''' </summary>
    Private mDrawingsExtents As Extents
    Public Sub Add(ByVal item As GK_DrawingLayer) Implements IList(Of GK_DrawingLayer).Add
        colDrawings.Add(item)
    End Sub

    Public Sub Clear() Implements IList(Of GK_DrawingLayer).Clear
        If colDrawings IsNot Nothing Then colDrawings.Clear()
    End Sub

    Public Function Contains(ByVal item As GK_DrawingLayer) As Boolean Implements IList(Of GK_DrawingLayer).Contains
        Return colDrawings.Contains(item)
    End Function

    Public Sub CopyTo(ByVal array() As GK_DrawingLayer, _
     ByVal arrayIndex As Integer) Implements IList(Of GK_DrawingLayer).CopyTo
    End Sub

    Public ReadOnly Property Count() As Integer Implements IList(Of GK_DrawingLayer).Count
        Get
            Return colDrawings.Count
        End Get
    End Property

    Public ReadOnly Property IsReadOnly() As Boolean Implements IList(Of GK_DrawingLayer).IsReadOnly
        Get
            Return False
        End Get
    End Property

    Public Function Remove(ByVal item As GK_DrawingLayer) As Boolean Implements IList(Of GK_DrawingLayer).Remove
        Return colDrawings.Remove(item)
    End Function

    ''' <summary>
    ''' Removes only the first layer whose name matches. It returns straight after Remove because a
    ''' List changed inside For Each throws on the next step of the loop.
    ''' </summary>
    Public Function Remove(ByVal LayerName As String) As Boolean
        For Each d In colDrawings
            If d.LayerName = LayerName Then
                Return Remove(d)
            End If
        Next
        Return False
    End Function

    Public Function GetEnumerator() As IEnumerator(Of GK_DrawingLayer) Implements IList(Of GK_DrawingLayer).GetEnumerator
        Return colDrawings.GetEnumerator()
    End Function

    Public Function IndexOf(ByVal item As GK_DrawingLayer) As Integer Implements IList(Of GK_DrawingLayer).IndexOf
        Return colDrawings.IndexOf(item)
    End Function

    Public Sub Insert(ByVal index As Integer, _
     ByVal item As GK_DrawingLayer) Implements IList(Of GK_DrawingLayer).Insert
        colDrawings.Insert(index, item)
    End Sub

    Default Public Property Item(ByVal index As Integer) As GK_DrawingLayer Implements IList(Of GK_DrawingLayer).Item
        Get
            Return colDrawings(index)
        End Get
        Set(ByVal value As GK_DrawingLayer)
            colDrawings(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the first layer whose name matches, ignoring case, or Nothing when no name matches.
    ''' </summary>
    Default Public Property Item(ByVal LayerName As String) As GK_DrawingLayer
        Get
            For Each d In colDrawings
                If d.LayerName = LayerName Then Return d
            Next
            Return Nothing
        End Get
        Set(value As GK_DrawingLayer)
            For Each d In colDrawings
                If d.LayerName = LayerName Then
                End If
            Next
        End Set
    End Property
    Public Sub RemoveAt(ByVal index As Integer) Implements IList(Of GK_DrawingLayer).RemoveAt
        colDrawings.RemoveAt(index)
    End Sub

    Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function
    ''' <summary>
    ''' Numbers non-null layers 1, 2, 3 in list order, and null entries take no number. For example,
    ''' [A, Nothing, B] gives A.Index = 1 and B.Index = 2.
    ''' </summary>
    Private Sub ReIndex()
        Dim i As Integer = 1
        For Each d In colDrawings
            If d IsNot Nothing Then
                d.Index = i
                i += 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' The combined extents of the visible drawing layers.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDrawingLayersExtents() As Extents
        mDrawingsExtents = New Extents
        For Each mDrawing In colDrawings
            ' Skips hidden layers and layers whose LowerRightX is still Double.MinValue, which
            ' marks a layer as having no bounds yet.
            If mDrawing.Visible And mDrawing.LowerRightX <> Double.MinValue Then
                ' Each edge ignores its own unset marker and widens outward. Y grows upward, so
                ' the top keeps the larger value and the bottom the smaller.
                If mDrawing.UpperLeftY <> Double.MinValue Then mDrawingsExtents.UpperLeftY = Math.Max(mDrawing.UpperLeftY, mDrawingsExtents.UpperLeftY)
                If mDrawing.UpperLeftX <> Double.MaxValue Then mDrawingsExtents.UpperLeftX = Math.Min(mDrawing.UpperLeftX, mDrawingsExtents.UpperLeftX)
                If mDrawing.LowerRightX <> Double.MinValue Then mDrawingsExtents.LowerRightX = Math.Max(mDrawing.LowerRightX, mDrawingsExtents.LowerRightX)
                If mDrawing.LowerRightY <> Double.MaxValue Then mDrawingsExtents.LowerRightY = Math.Min(mDrawing.LowerRightY, mDrawingsExtents.LowerRightY)
            End If
            mDrawing = Nothing
        Next
        ' With no layers at all the caller gets Nothing, not an empty Extents, and must check for
        ' it.
        If Count = 0 Then
            With mDrawingsExtents
                .UpperLeftX = Double.MaxValue 'will alloww us to test min later.
                .LowerRightX = Double.MinValue 'same 
                .UpperLeftY = Double.MinValue 'same
                .LowerRightY = Double.MaxValue 'same
            End With
            Return Nothing
        Else
            Return mDrawingsExtents
        End If
    End Function
    Public Sub RenderDrawingLayers(ByVal DrawParam As drawParameters, ByVal LineWidthMultiplier As Single)
        Dim mDrawing As GK_DrawingLayer
        For Each mDrawing In colDrawings
            ' A layer is drawn only when it is visible and also lies in the current viewport.
            If mDrawing.Visible = True And mDrawing.IsInViewPort(DrawParam) Then
                mDrawing.RenderDrawingLayer(DrawParam, LineWidthMultiplier)
            End If
        Next
    End Sub
    Public Sub SendToBack(ByVal Layer As String)
        ' Lookup by name ignores case, and an unknown name leaves the order unchanged.
        Dim mDrawing As GK_DrawingLayer = Item(Layer)
        If mDrawing IsNot Nothing Then
            'First, remove this item.
            colDrawings.Remove(mDrawing)
            'Then create a new list of items.
            Dim SentToBack As New List(Of GK_DrawingLayer)
            'Then add this item
            SentToBack.Add(mDrawing)
            'Then, add all the rest of the items.
            For Each d In colDrawings
                SentToBack.Add(d)
            Next
            'Then replace the list of items with this new order.
            colDrawings.Clear()
            colDrawings = Nothing
            ' The chosen layer now sits at index 0 and comes first when the list is walked. The
            ' other layers keep their relative order.
            colDrawings = SentToBack
            'Then reindex.
            ReIndex()
        End If
    End Sub
    Public Sub BringToFront(ByVal Layer As String)
        ' The chosen layer is moved to the end of the list, so RenderDrawingLayers reaches it
        ' last. The other layers keep their relative order.
        Dim mDrawing As GK_DrawingLayer = Item(Layer)
        If mDrawing IsNot Nothing Then
            'Then create a new list of items.
            Dim BroughtToFront As New List(Of GK_DrawingLayer)
            'First, remove this item.
            colDrawings.Remove(mDrawing)
            'Then, add all the rest of the items.
            For Each d In colDrawings
                BroughtToFront.Add(d)
            Next
            'Then add this item at index <top>
            BroughtToFront.Add(mDrawing)
            'Then replace the list of items with this new order.
            colDrawings = Nothing
            colDrawings = BroughtToFront
        End If
        'Then reindex.
        ReIndex()
    End Sub
    ''' <summary>
    ''' Removes the old drawinglayer and add a new one with a new name. Used for renaming layers in the layers dialog box.
    ''' </summary>
    ''' <param name="OldName"></param>
    ''' <param name="NewName"></param>
    ''' <remarks></remarks>
    Public Sub Rename(ByVal OldName As String, NewName As String)
        ' Renaming removes the layer and adds it back, so it moves to the end of the list.
        Dim mDrawing As GK_DrawingLayer = Item(OldName)
        If mDrawing IsNot Nothing Then
            Me.Remove(OldName)
            ReIndex()
            mDrawing.LayerName = NewName
            ' The data table takes the new name without folder or extension. For example,
            ' data\roads.shp gives roads.
            mDrawing.LayerDataTable.TableName = IO.Path.GetFileNameWithoutExtension(NewName)
            Add(mDrawing)
        End If
    End Sub
    ''' <summary>
    ''' Layer names come back in the current list order.
    ''' </summary>
    Public Function GetList() As List(Of String)
        Dim retList As New List(Of String)
        For Each mDrawing In colDrawings
            retList.Add(mDrawing.LayerName)
        Next
        Return retList
    End Function
End Class
