' Lists the drawing, display-raster and data-raster layers of a MapDisplayControl in three list
' boxes and lets the user pick, remove or show and hide them. Each box shows a layer's file name
' without extension, while parallel arrays keep the full path at the same index. InitForm must run
' first, because every handler uses the stored control and the arrays it fills. Picking a layer
' sets a shared SelectedItem and the current-layer label. A double-click or the set button raises
' ItemSelected with the full path, and the remove and visibility buttons act on every selected
' row, redraw the map and close.
Option Compare Text

Public Class DialogLayList

    Private DestMapControl As MapDisplayControl
    Private DataRasList As List(Of String)
    ''' <summary>
    ''' Each Link array holds the same paths as its list, in the same order, so row i of a list box
    ''' maps to entry i.
    ''' </summary>
    Private DataRasLink() As String
    Private DispRasList As List(Of String)
    Private DispRasLink() As String
    Private VecList As List(Of String)
    Private VecListLink() As String

    ''' <summary>
    ''' Shared by all three lists, so a selection in one list replaces a selection made earlier in
    ''' another.
    ''' </summary>
    Private SelectedItem As String


    Private CurrList As ListBox
    Private CurrListName As String

    Public Event ItemSelected(ByVal Item As String)
    ''' <summary>
    ''' Stores the target control and fills the boxes; call before showing the form.
    ''' </summary>
    Public Sub InitForm(ByVal DestMap As MapDisplayControl)
        DestMapControl = DestMap
        FillLayerLists()
    End Sub
    ''' <summary>
    ''' Rebuilds all three boxes from the control's current layer lists, so it can also refresh the
    ''' form after layers change.
    ''' </summary>
    Private Sub FillLayerLists()
        listDrawings.Items.Clear()
        listDataRas.Items.Clear()
        listMBRas.Items.Clear()
        With DestMapControl
            VecList = .GetDrawingLayerList
            DispRasList = .GetDisplayRasterList
            DataRasList = .GetDataRasterList
        End With

        Dim I As Integer
        Dim Link As String

        ' Reset before each loop so every Link array is filled from index 0 in step with its box's
        ' rows.
        I = 0
        If VecList IsNot Nothing Then
            ' An empty list gives Count - 1 = -1, which yields a zero-length array. If the control
            ' returns Nothing, the box stays empty and the old array is kept.
            ReDim VecListLink(VecList.Count - 1)
            Dim Name As String
            For Each Link In VecList
                VecListLink(I) = Link

                ' For example, a path such as "maps\roads.shp" is shown as "roads".
                Name = IO.Path.GetFileNameWithoutExtension(Link)
                listDrawings.Items.Add(Name)
                I = I + 1
            Next
        End If

        I = 0
        If DispRasList IsNot Nothing Then
            ReDim DispRasLink(DispRasList.Count - 1)
            Dim Name As String
            For Each Link In DispRasList
                DispRasLink(I) = Link
                Name = IO.Path.GetFileNameWithoutExtension(Link)
                listMBRas.Items.Add(Name)
                I = I + 1
            Next
        End If
        I = 0
        If DataRasList IsNot Nothing Then
            ReDim DataRasLink(DataRasList.Count - 1)
            Dim Name As String

            For Each Link In DataRasList
                DataRasLink(I) = Link
                Name = IO.Path.GetFileNameWithoutExtension(Link)
                listDataRas.Items.Add(Name)
                I = I + 1
            Next
        End If
    End Sub


    Private Sub listMBRas_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles listMBRas.SelectedIndexChanged
        ' SelectedIndex is -1 when the selection is cleared, for example by Items.Clear during a
        ' refill, so the label is left unchanged then.
        If listMBRas.SelectedIndex > -1 Then
            ' Indexes the source list directly, which matches the Link array because both come
            ' from the same list.
            SelectedItem = DispRasList(listMBRas.SelectedIndex)
            LblCurrLayer.Text = SelectedItem
        End If
    End Sub

    Private Sub listDataRas_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles listDataRas.SelectedIndexChanged
        If listDataRas.SelectedIndex > -1 Then
            SelectedItem = DataRasList(listDataRas.SelectedIndex)
            LblCurrLayer.Text = SelectedItem
        End If
    End Sub

    Private Sub listMBRas_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles listMBRas.DoubleClick
        If Not listMBRas.SelectedIndex = -1 Then
            SelectedItem = DispRasList(listMBRas.SelectedIndex)
            LblCurrLayer.Text = SelectedItem
            ' Nothing is raised for an empty path; Option Compare Text does not change this test.
            If SelectedItem <> "" Then
                RaiseEvent ItemSelected(SelectedItem)
                ' Lets pending window messages run after the subscribers react, before the form
                ' hides.
                Application.DoEvents()
                ' Hide keeps the form and its lists alive for reuse, whereas the button handlers
                ' Close it.
                Me.Hide()
            End If
        End If
    End Sub

    Private Sub listDataRas_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles listDataRas.DoubleClick
        If Not listDataRas.SelectedIndex = -1 Then
            SelectedItem = DataRasList(listDataRas.SelectedIndex)
            LblCurrLayer.Text = SelectedItem
            If SelectedItem <> "" Then
                RaiseEvent ItemSelected(SelectedItem)
                Application.DoEvents()
                Me.Hide()
            End If
        End If
    End Sub

    Private Sub listVec_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles listDrawings.DoubleClick
        If Not listDrawings.SelectedIndex = -1 Then
            SelectedItem = VecList(listDrawings.SelectedIndex)
            LblCurrLayer.Text = SelectedItem
            If SelectedItem <> "" Then
                RaiseEvent ItemSelected(SelectedItem)
                Application.DoEvents()
                Me.Hide()
            End If
        End If
    End Sub

    Private Sub listVec_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles listDrawings.SelectedIndexChanged
        If listDrawings.SelectedIndex > -1 Then
            SelectedItem = VecList(listDrawings.SelectedIndex)
            LblCurrLayer.Text = SelectedItem
        End If
    End Sub

    ''' <summary>
    ''' Raises the last selection from any list if there is one, and closes the form in every case.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetCurrLayer.Click
        If SelectedItem <> "" Then
            RaiseEvent ItemSelected(SelectedItem)
        End If
        Application.DoEvents()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Empties the whole map, not just the selected layers, then redraws and closes.
    ''' </summary>
    Private Sub btnClearMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearMap.Click
        DestMapControl.ClearMap()
        DestMapControl.DrawMap()

        Me.Close()
    End Sub


    ''' <summary>
    ''' RemoveSelectedLayers itself closes the form, so this menu path also ends the dialog.
    ''' </summary>
    Private Sub mnuRemoveLayers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRemoveLayers.Click
        RemoveSelectedLayers()
    End Sub

    Private Sub BtnRemoveSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRemoveSelected.Click
        RemoveSelectedLayers()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Removes every layer selected in any of the three boxes by its stored path, then refills the
    ''' lists and redraws. The selected indices are read before the refill, and the paths come from
    ''' the arrays built at the last fill, so one removal does not shift the rows of the others.
    ''' </summary>
    Private Sub RemoveSelectedLayers()
        Dim I As Integer

        ' Each collection wraps its box and enumerates the rows selected at the time of the loop.
        Dim SelecteListIndexVec As New ListBox.SelectedIndexCollection(Me.listDrawings)
        Dim SelecteListIndexMB As New ListBox.SelectedIndexCollection(Me.listMBRas)
        Dim SelecteListIndexData As New ListBox.SelectedIndexCollection(Me.listDataRas)

        For Each Ind As Integer In SelecteListIndexVec
            I = Ind
            DestMapControl.RemoveLayer(VecListLink(I))
        Next
        For Each Ind As Integer In SelecteListIndexMB
            I = Ind
            DestMapControl.RemoveLayer(DispRasLink(I))
        Next
        For Each Ind As Integer In SelecteListIndexData
            I = Ind
            DestMapControl.RemoveLayer(DataRasLink(I))
        Next
        FillLayerLists()
        DestMapControl.DrawMap()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets every selected layer in all three lists visible, then redraws once and closes. The
    ''' lists are not refilled.
    ''' </summary>
    Private Sub btnSetVisibleTrue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetVisibleTrue.Click

        Dim I As Integer

        Dim SelecteListIndexData As New ListBox.SelectedIndexCollection(Me.listDataRas)
        Dim SelecteListIndexMB As New ListBox.SelectedIndexCollection(Me.listMBRas)
        Dim SelecteListIndexVec As New ListBox.SelectedIndexCollection(Me.listDrawings)

        For Each Ind As Integer In SelecteListIndexVec
            I = Ind
            DestMapControl.SetObjectVisible(VecListLink(I), True)
        Next
        For Each Ind As Integer In SelecteListIndexMB
            I = Ind
            DestMapControl.SetObjectVisible(DispRasLink(I), True)
        Next
        For Each Ind As Integer In SelecteListIndexData
            I = Ind
            DestMapControl.SetObjectVisible(DataRasLink(I), True)
        Next
        DestMapControl.DrawMap()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Same as the show button but hides the selected layers; one DrawMap after all changes.
    ''' </summary>
    Private Sub btnSetVisibleFalse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetVisibleFalse.Click
        Dim I As Integer

        Dim SelecteListIndexData As New ListBox.SelectedIndexCollection(Me.listDataRas)
        Dim SelecteListIndexMB As New ListBox.SelectedIndexCollection(Me.listMBRas)
        Dim SelecteListIndexVec As New ListBox.SelectedIndexCollection(Me.listDrawings)

        For Each Ind As Integer In SelecteListIndexVec
            I = Ind
            DestMapControl.SetObjectVisible(VecListLink(I), False)
        Next
        For Each Ind As Integer In SelecteListIndexMB
            I = Ind
            DestMapControl.SetObjectVisible(DispRasLink(I), False)
        Next
        For Each Ind As Integer In SelecteListIndexData
            I = Ind
            DestMapControl.SetObjectVisible(DataRasLink(I), False)
        Next
        DestMapControl.DrawMap()
        Me.Close()

    End Sub


End Class
