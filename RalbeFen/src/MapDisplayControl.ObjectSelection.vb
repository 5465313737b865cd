' Handles selection of drawing objects on the map control and turns drawing layers into grids.
' Objects are selected from data-grid rows, a screen rectangle or a polygon, and selections can be
' cleared, inverted or deleted. Two records are kept in step: each GK_DrawingObject's Selected
' flag and the SelectedDrawingObjects collection of layer name, object name and index. The select
' routines read mSelectMode, mActiveLayer and DrawParam. They finish by copying TempScreenBitmap
' onto OSG or calling DrawMap and DrawSelectedObjects to repaint. The grid routines rasterize a
' colour-coded drawing, triangulate sampled points or run inverse distance, then add the raster to
' RasterCollection and load a colour table.
Option Strict Off
Option Explicit On

Imports System
Imports System.IO
Imports System.Data
Imports System.Drawing.Imaging
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Math

Imports RalbeFen.Structures
Imports RalbeFen.CommonFunctions
Imports RalbeFen.WinAPI

Imports OSGeo.OSR
Imports OSGeo.OGR
Imports OSGeo.GDAL
Imports BitMiracle.LibTiff.Classic

Imports GeoAPI.Geometries
Imports NetTopologySuite.Geometries


Partial Public Class MapDisplayControl
    Inherits System.Windows.Forms.UserControl

#Region "Class Level Variables"

    'Seperate external db edit window

    'Collection of gkt_gridlayers
    'Collection of gkt_drawinglayers

    'Events

#End Region

#Region "Public Properties"

#End Region

#Region "Public Interfaces"

#Region "Map Window Interface"

    ''' <summary>
    ''' Rebuilds the selection of one layer from the rows selected in a data grid. It replaces the
    ''' previous selection of every layer rather than adding to it, since the collection is cleared
    ''' first.
    ''' </summary>
    Public Sub DrawSelectedObjectsFromDataGrid(ByVal LayerName As String, ByVal SelRows As DataGridViewSelectedRowCollection)

        ' The flag is raised for the whole rebuild and lowered only after both redraws, so code
        ' reading _SelectingFromGrid during them sees a grid-driven selection.
        _SelectingFromGrid = True
        ' Repaints the saved screen image at the origin so that earlier selection highlights are
        ' wiped before the new ones are drawn.
        OSG.DrawImage(TempScreenBitmap, 0, 0)
        SelectedDrawingObjects.Clear()
        ' The layer is looked up by name. Every row is assumed to index into this one layer.
        Dim myDrawing As GK_DrawingLayer = DrawingCollection(LayerName)
        Dim SelectedObject As SelectedDrawingObject
        Dim myDrawingObj As GK_DrawingObject
        Dim SelectedIndexes As New List(Of Integer)
        For Each selrow As DataGridViewRow In SelRows
            ' GKT_IDX holds a one-based object number, so 1 is subtracted to get the drawing
            ' index. For example, a cell value of 5 gives lngIndex 4. A value of 0 or less gives
            ' -1 or below and the row is skipped.
            Dim lngIndex As Integer = Convert.ToInt32(selrow.Cells("GKT_IDX").Value) - 1
            If lngIndex > -1 Then
                SelectedObject = New SelectedDrawingObject
                With SelectedObject
                    .LayerName = LayerName
                    .DrawingIndex = lngIndex
                    myDrawingObj = myDrawing.Item(lngIndex)
                    .ObjectName = myDrawingObj.ObjectName
                End With
                ' The collection entry carries the layer name and object name, which the Remove
                ' calls in the other select routines use to find it again.
                Me.SelectedDrawingObjects.Add(SelectedObject, SelectedObject.LayerName, SelectedObject.ObjectName)
                SelectedIndexes.Add(lngIndex)
            End If
        Next
        SelectedIndexes.Sort()
        With myDrawing
            ' Every object in the layer is visited, so any object whose index is missing from the
            ' list is explicitly deselected, not only the listed ones flagged.
            For Each myDrawingObj In myDrawing
                If SelectedIndexes.Contains(myDrawingObj.Index) Then
                    myDrawingObj.Selected = True
                Else
                    myDrawingObj.Selected = False
                End If
            Next
        End With
        ' DrawMap repaints the layers before DrawSelectedObjects overlays the highlights, so the
        ' highlights end up on top.
        Me.DrawMap()
        Me.DrawSelectedObjects()
        _SelectingFromGrid = False
    End Sub

    ''' <summary>
    ''' Selects objects of the active layer that a world-coordinate rectangle hits, applying
    ''' mSelectMode as add, subtract or replace.
    ''' </summary>
    Private Sub SelectObjectsInRectangle(ByVal SelectionRect As RectangleF)
        Dim mySelectRegion As Region = New Region(SelectionRect)
        Dim scrRect As Rectangle
        Dim myDrawing As GK_DrawingLayer
        Dim strLayerFile As String = ""
        Dim enuLayerSource As LayerSource
        Dim lngReturn As Integer

        ' GetLayerInfo fills the file name and source type by reference. A result of -1 skips all
        ' selection work, but the code after lExit still runs.
        lngReturn = Me.GetLayerInfo(CommonFunctions.mActiveLayer, strLayerFile, enuLayerSource)
        ' HitTest compares against screen coordinates, so the world rectangle is mapped to the
        ' screen with the current DrawParam before testing.
        scrRect = CommonFunctions.ConvertWCRectToSCRect(SelectionRect, Me.DrawParam)
        If Not (lngReturn = -1) Then
            ' Empty Case branches do nothing and fall through to the selection code after End
            ' Select. Native GKT layers, JPEG2000 rasters and any unlisted source jump straight to
            ' lExit.
            Select Case enuLayerSource
                Case Is = LayerSource.SHPFile
                Case Is = LayerSource.MAPINFOMidMif
                Case Is = LayerSource.MAPINFOTab
                Case Is = LayerSource.DBFFile
                Case Is = LayerSource.GKT_DRW, LayerSource.GKT_GRD, LayerSource.GKT_MBR
                    'DoNothing
                    GoTo lExit
                Case Is = LayerSource.CSVFile
                Case Is = LayerSource.JPEG2000
                    GoTo lExit
                Case Is = LayerSource.YieldFile
                Case Is = LayerSource.PFR_LOG
                Case Else
                    GoTo lExit
            End Select

            ' Objects are taken from DrawingCollection under the active layer name, the same name
            ' given to GetLayerInfo.
            myDrawing = Me.DrawingCollection(CommonFunctions.mActiveLayer)

            ' Replace mode wipes the Selected flags on every layer, then the collection, so only
            ' objects hit by this rectangle remain selected.
            If Me.mSelectMode = ObjectSelectionOperator.SelectMode_Replace Then
                Me.ClearSelectedObjects()
                Me.SelectedDrawingObjects.Clear()
            End If

            Dim SelectedObject As SelectedDrawingObject
            For Each myDrawingObj As GK_DrawingObject In myDrawing
                ' HitTest returns -1 for a miss. Any other value counts as a hit.
                If Not myDrawingObj.HitTest(scrRect, Me.DrawParam) = -1 Then
                    ' Objects that are not hit are left untouched in every mode, so add and
                    ' subtract only change objects inside the rectangle.
                    Select Case Me.mSelectMode
                        Case Is = ObjectSelectionOperator.SelectMode_Add
                            myDrawingObj.Selected = True
                            SelectedObject = New SelectedDrawingObject
                            With SelectedObject
                                .LayerName = myDrawing.LayerName
                                .DrawingIndex = myDrawingObj.Index
                                .ObjectName = myDrawingObj.ObjectName
                            End With
                            Me.SelectedDrawingObjects.Add(SelectedObject, SelectedObject.LayerName, SelectedObject.ObjectName)
                        ' Subtract clears the flag and removes the entry by layer and object name,
                        ' the same pair used when it was added.
                        Case Is = ObjectSelectionOperator.SelectMode_Subtract
                            myDrawingObj.Selected = False
                            Me.SelectedDrawingObjects.Remove(myDrawing.LayerName, myDrawingObj.ObjectName)
                        Case Is = ObjectSelectionOperator.SelectMode_Replace
                            myDrawingObj.Selected = True
                            SelectedObject = New SelectedDrawingObject
                            With SelectedObject
                                .LayerName = myDrawing.LayerName
                                .DrawingIndex = myDrawingObj.Index
                                .ObjectName = myDrawingObj.ObjectName
                            End With
                            Me.SelectedDrawingObjects.Add(SelectedObject, SelectedObject.LayerName, SelectedObject.ObjectName)
                    End Select
                End If
            Next
        End If
' Reached both after normal selection and after the early jumps, so the flag is reset and the map
' repainted in every case.
lExit:
        Me._SelectingFromGrid = False
        Me.DrawSelectedObjects()
        Me.DrawMap()
    End Sub

    ''' <summary>
    ''' Same procedure as the rectangle version but tests against a polygon on the active layer. Its
    ''' source list has no YieldFile or JPEG2000 case, so those sources fall to Case Else and select
    ''' nothing.
    ''' </summary>
    Private Sub SelectObjectsInPolygon(ByVal SelectionPoly As GK_XYZLine)
        Dim myDrawing As GK_DrawingLayer
        Dim strLayerFile As String = ""
        Dim enuLayerSource As LayerSource
        Dim lngReturn As Integer

        lngReturn = Me.GetLayerInfo(CommonFunctions.mActiveLayer, strLayerFile, enuLayerSource)
        If Not (lngReturn = -1) Then
            ' As in the rectangle routine, empty Case branches fall through to selection, and
            ' native GKT sources and anything unlisted exit.
            Select Case enuLayerSource
                Case Is = LayerSource.SHPFile
                Case Is = LayerSource.MAPINFOMidMif
                Case Is = LayerSource.MAPINFOTab
                Case Is = LayerSource.DBFFile
                Case Is = LayerSource.GKT_DRW, LayerSource.GKT_GRD, LayerSource.GKT_MBR
                    'DoNothing
                    GoTo lExit
                Case Is = LayerSource.CSVFile
                Case Is = LayerSource.PFR_LOG
                Case Else
                    GoTo lExit
            End Select
            myDrawing = Me.DrawingCollection(CommonFunctions.mActiveLayer)
            If Me.mSelectMode = ObjectSelectionOperator.SelectMode_Replace Then
                Me.ClearSelectedObjects()
                Me.SelectedDrawingObjects.Clear()
            End If

            Dim SelectedObject As SelectedDrawingObject
            For Each myDrawingObj As GK_DrawingObject In myDrawing
                ' The polygon is tested through its ScreenPointsF, so its screen points must
                ' already match the current DrawParam. No world-to-screen conversion happens here.
                If Not myDrawingObj.HitTest(SelectionPoly.ScreenPointsF, Me.DrawParam) = -1 Then
                    Select Case Me.mSelectMode
                        Case Is = ObjectSelectionOperator.SelectMode_Add
                            myDrawingObj.Selected = True
                            SelectedObject = New SelectedDrawingObject
                            With SelectedObject
                                .LayerName = myDrawing.LayerName
                                .DrawingIndex = myDrawingObj.Index
                                .ObjectName = myDrawingObj.ObjectName
                            End With
                            Me.SelectedDrawingObjects.Add(SelectedObject, SelectedObject.LayerName, SelectedObject.ObjectName)
                        Case Is = ObjectSelectionOperator.SelectMode_Subtract
                            myDrawingObj.Selected = False
                            Me.SelectedDrawingObjects.Remove(myDrawing.LayerName, myDrawingObj.ObjectName)
                        Case Is = ObjectSelectionOperator.SelectMode_Replace
                            myDrawingObj.Selected = True
                            SelectedObject = New SelectedDrawingObject
                            With SelectedObject
                                .LayerName = myDrawing.LayerName
                                .DrawingIndex = myDrawingObj.Index
                                .ObjectName = myDrawingObj.ObjectName
                            End With
                            Me.SelectedDrawingObjects.Add(SelectedObject, SelectedObject.LayerName, SelectedObject.ObjectName)
                    End Select
                End If
            Next
        End If
lExit:
        Me._SelectingFromGrid = False
        Me.DrawSelectedObjects()
        Me.DrawMap()
    End Sub

    ''' <summary>
    ''' Overload that selects from a named layer instead of the active one. It uses the polygon's
    ''' screen points and the same mode rules as the active-layer version.
    ''' </summary>
    Private Sub SelectObjectsInPolygon(ByVal SourceLayerForObjectsToSelect As String, ByVal SelectionPoly As GK_XYZLine)
        Dim myDrawing As GK_DrawingLayer
        Dim strLayerFile As String = ""
        Dim enuLayerSource As LayerSource
        Dim lngReturn As Integer

        ' The named layer is looked up both by GetLayerInfo and in DrawingCollection, so the name
        ' must match in both places.
        lngReturn = Me.GetLayerInfo(SourceLayerForObjectsToSelect, strLayerFile, enuLayerSource)
        If Not (lngReturn = -1) Then
            Select Case enuLayerSource
                Case Is = LayerSource.SHPFile
                Case Is = LayerSource.MAPINFOMidMif
                Case Is = LayerSource.MAPINFOTab
                Case Is = LayerSource.DBFFile
                Case Is = LayerSource.GKT_DRW, LayerSource.GKT_GRD, LayerSource.GKT_MBR
                    'DoNothing
                    GoTo lExit
                Case Is = LayerSource.CSVFile
                Case Is = LayerSource.PFR_LOG
                Case Else
                    GoTo lExit
            End Select
            ' In replace mode the clear still covers every layer, not only the named one.
            myDrawing = Me.DrawingCollection(SourceLayerForObjectsToSelect)
            If Me.mSelectMode = ObjectSelectionOperator.SelectMode_Replace Then
                Me.ClearSelectedObjects()
                Me.SelectedDrawingObjects.Clear()
            End If

            Dim SelectedObject As SelectedDrawingObject
            For Each myDrawingObj As GK_DrawingObject In myDrawing
                If Not myDrawingObj.HitTest(SelectionPoly.ScreenPointsF, Me.DrawParam) = -1 Then
                    Select Case Me.mSelectMode
                        Case Is = ObjectSelectionOperator.SelectMode_Add
                            myDrawingObj.Selected = True
                            SelectedObject = New SelectedDrawingObject
                            With SelectedObject
                                .LayerName = myDrawing.LayerName
                                .DrawingIndex = myDrawingObj.Index
                                .ObjectName = myDrawingObj.ObjectName
                            End With
                            Me.SelectedDrawingObjects.Add(SelectedObject, SelectedObject.LayerName, SelectedObject.ObjectName)
                        Case Is = ObjectSelectionOperator.SelectMode_Subtract
                            myDrawingObj.Selected = False
                            Me.SelectedDrawingObjects.Remove(myDrawing.LayerName, myDrawingObj.ObjectName)
                        Case Is = ObjectSelectionOperator.SelectMode_Replace
                            myDrawingObj.Selected = True
                            SelectedObject = New SelectedDrawingObject
                            With SelectedObject
                                .LayerName = myDrawing.LayerName
                                .DrawingIndex = myDrawingObj.Index
                                .ObjectName = myDrawingObj.ObjectName
                            End With
                            Me.SelectedDrawingObjects.Add(SelectedObject, SelectedObject.LayerName, SelectedObject.ObjectName)
                    End Select
                End If
            Next
        End If
lExit:
        Me._SelectingFromGrid = False
        Me.DrawSelectedObjects()
        Me.DrawMap()
    End Sub

    ''' <summary>
    ''' Empties only the collection. The Selected flags on the objects keep their values, so the two
    ''' can disagree until something resets the flags.
    ''' </summary>
    Public Sub ClearSelectedObjectCollection()
        Me.SelectedDrawingObjects.Clear()
    End Sub

    ''' <summary>
    ''' Full deselect: resets the flag on every object of every layer, empties the collection and
    ''' repaints.
    ''' </summary>
    Public Sub ClearSelectedObjects()
        Dim TmpStr(0) As String

        Cursor.Current = Cursors.WaitCursor
        ' Walks all layers, not just the active one, so a replace-mode select elsewhere leaves
        ' nothing highlighted.
        For Each myDrawingLayer As GK_DrawingLayer In DrawingCollection
            For Each myDrawingObject As GK_DrawingObject In myDrawingLayer
                myDrawingObject.Selected = False
            Next
        Next
        Me.SelectedDrawingObjects.Clear()
        ' The saved screen image is restored first and the picture invalidated, so stale
        ' highlights are not shown by the later redraws.
        OSG.DrawImage(TempScreenBitmap, 0, 0)
        Me.MapPicture.Invalidate()
        Me.DrawSelectedObjects()
        Me.DrawMap()
        Cursor.Current = Cursors.Default
    End Sub

    Public Sub InvertSelectedObjects()
        ' In the active layer the selected objects become unselected and the others selected.
        ' Selections in other layers stay. The collection is rebuilt, since its keys are counts.
        Dim ThisLayer As GK_DrawingLayer = Me.GetAccessToDrawing(mActiveLayer)
        If ThisLayer Is Nothing Then Exit Sub
        ' For example, if the layer holds objects 0 to 3 with 1 and 3 selected, WasSelected is {1,
        ' 3}. After the loop below, 0 and 2 are selected and 1 and 3 are not.
        Dim WasSelected As List(Of Integer) = GetSelectedObjectIdsInLayer(ThisLayer.LayerName)
        Dim OtherLayers As New List(Of SelectedDrawingObject)
        ' Entries from other layers are copied out before the collection is cleared so they can be
        ' added back unchanged.
        For Each CurKVP As KeyValuePair(Of Integer, SelectedDrawingObject) In Me.SelectedDrawingObjects
            If CurKVP.Value.LayerName <> ThisLayer.LayerName Then OtherLayers.Add(CurKVP.Value)
        Next
        Me.SelectedDrawingObjects.Clear()
        For Each SelVar As SelectedDrawingObject In OtherLayers
            Me.SelectedDrawingObjects.Add(SelVar, SelVar.LayerName, SelVar.ObjectName)
        Next
        For Each CurObj As GK_DrawingObject In ThisLayer
            ' The flag is set on every object of the layer, which also clears the flags of the
            ' objects that were selected before.
            CurObj.Selected = Not WasSelected.Contains(CurObj.Index)
            If CurObj.Selected Then
                Dim SelVar As New SelectedDrawingObject
                SelVar.LayerName = ThisLayer.LayerName
                SelVar.ObjectName = CurObj.ObjectName
                SelVar.DrawingIndex = CurObj.Index
                Me.SelectedDrawingObjects.Add(SelVar, SelVar.LayerName, SelVar.ObjectName)
            End If
        Next
        ' Listeners get the new total across all layers, including the re-added entries from other
        ' layers.
        RaiseEvent SelectedObjectsChanged(Me.SelectedDrawingObjects.Count)
        Me.DrawMap()
        Me.DrawSelectedObjects()
    End Sub

    ''' <summary>
    ''' After a Yes/No confirmation with No as the default, deletes the selected objects of the
    ''' active layer. The attached data-grid views are detached during the deletion and reattached
    ''' afterwards.
    ''' </summary>
    Public Sub DeleteSelectedObjects()
        Dim TmpStr(0) As String
        Dim myDrawingLayer As GK_DrawingLayer
        Dim TmpDataTable As DataTable

        'Verify Deletion
        If System.Windows.Forms.MessageBox.Show("Are You Sure you want to delete the selected items?", _
            "Delete Selected Items?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, _
            MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            'Check If Its being Used For DbEditng Purposes
            If _UseExternalDBGrid = True Then
                ' In external-grid mode the external grid and the edit user control are handled in
                ' separate blocks, and each block runs when its object exists.
                If _ExternalDBGrid IsNot Nothing Then
                    With _ExternalDBGrid
                        .SelectingRowsExternally = True
                        'store a copy of the table and then pull it off
                        'the datagrid in order to speed things up
                        'dbgrid clone is saved so that the grid can be sorted
                        'as desired by user
                        TmpDataTable = .DataGridView1.DataSource
                        ' The grid's DataSource is set to Nothing while objects are removed and
                        ' given the same table back afterwards, so the grid does not react to each
                        ' row change.
                        .DataGridView1.DataSource = Nothing

                        myDrawingLayer = Me.DrawingCollection(CommonFunctions.mActiveLayer)
                        If myDrawingLayer IsNot Nothing Then
                            ' Yield-file layers use their own delete routine and are then written
                            ' back through UpDateBYFFile. Other layers are only marked dirty for a
                            ' later save.
                            If myDrawingLayer.LayerSource = LayerSource.YieldFile Then
                                myDrawingLayer.DeleteSelectedObjectsYieldFile(Me.DrawParam)
                                UpDateBYFFile(myDrawingLayer.LayerName)
                            Else
                                myDrawingLayer.DeleteSelectedObjects(Me.DrawParam)
                                myDrawingLayer.IsDirty = True
                            End If
                        End If

                        ' The collection is emptied because the entries it held name objects that
                        ' no longer exist.
                        Me.SelectedDrawingObjects.Clear()

                        'restore the table after editing operations
                        .DataGridView1.DataSource = TmpDataTable
                        ' SelectingRowsExternally is lowered only after the table is restored, so
                        ' the rebind happens while the flag is still set.
                        .SelectingRowsExternally = False
                    End With
                End If
                ' Same detach, delete and restore sequence, applied to the embedded edit control.
                If _DBEditUserControl IsNot Nothing Then
                    With Me._DBEditUserControl
                        .SelectingRowsExternally = True
                        'store a copy of the table and then pull it off
                        'the datagrid in order to speed things up
                        'dbgrid clone is saved so that the grid can be sorted
                        'as desired by user
                        TmpDataTable = .DataGridView1.DataSource
                        .DataGridView1.DataSource = Nothing

                        myDrawingLayer = Me.DrawingCollection(CommonFunctions.mActiveLayer)
                        If myDrawingLayer IsNot Nothing Then
                            If myDrawingLayer.LayerSource = LayerSource.YieldFile Then
                                myDrawingLayer.DeleteSelectedObjectsYieldFile(Me.DrawParam)
                                UpDateBYFFile(myDrawingLayer.LayerName)
                            Else
                                myDrawingLayer.DeleteSelectedObjects(Me.DrawParam)
                                myDrawingLayer.IsDirty = True
                            End If
                        End If

                        Me.SelectedDrawingObjects.Clear()

                        'restore the table after editing operations
                        .DataGridView1.DataSource = TmpDataTable
                        .SelectingRowsExternally = False
                    End With
                End If
            Else
                ' Outside external-grid mode, yield layers are not treated specially. Every layer
                ' goes through DeleteSelectedObjects and is marked dirty.
                If Me.frmDBDisp IsNot Nothing Then
                    With Me.frmDBDisp
                        'store a copy of the table and then pull it off
                        'the datagrid in order to speed things up
                        'dbgrid clone is saved so that the grid can be sorted
                        'as desired by user
                        TmpDataTable = .DataGridView1.DataSource
                        .DataGridView1.DataSource = Nothing

                        myDrawingLayer = Me.DrawingCollection(CommonFunctions.mActiveLayer)
                        If myDrawingLayer IsNot Nothing Then
                            ' The layer decides which objects to delete, so the objects' Selected
                            ' flags must reflect the selection at this point.
                            myDrawingLayer.DeleteSelectedObjects(Me.DrawParam)
                            myDrawingLayer.IsDirty = True
                        End If

                        Me.SelectedDrawingObjects.Clear()

                        'restore the table after editing operations
                        .DataGridView1.DataSource = TmpDataTable
                    End With
                Else
                    ' With no data window open, only the layer and the collection are changed.
                    myDrawingLayer = Me.DrawingCollection(CommonFunctions.mActiveLayer)
                    If myDrawingLayer IsNot Nothing Then
                        myDrawingLayer.DeleteSelectedObjects(Me.DrawParam)
                        myDrawingLayer.IsDirty = True
                    End If
                    Me.SelectedDrawingObjects.Clear()
                End If
            End If
            ' The map is redrawn only when the user confirmed. Choosing No leaves everything
            ' unchanged.
            Me.DrawMap()
        End If
    End Sub

    ''' <summary>
    ''' Deselects and redraws one object whose index is taken from the text after the first hyphen
    ''' in Item. For example, "Obj-12" gives index 12 and "a-3-b" gives 3.
    ''' </summary>
    Private Sub ClearSelectedObject(ByVal LayerName As String, ByVal Item As String)
        ' Item must contain a hyphen followed by digits. Otherwise the split or the conversion
        ' throws.
        Dim j As Integer = Convert.ToInt32(Item.Split(Convert.ToChar("-"))(1))

        Dim m_DrawingLayer As GK_DrawingLayer = Me.DrawingCollection(LayerName)
        ' The saved screen image is painted back before the single object is redrawn in its
        ' unselected style.
        OSG.DrawImage(TempScreenBitmap, 0, 0)
        If Not m_DrawingLayer Is Nothing Then
            Dim m_DrawingObj As GK_DrawingObject = m_DrawingLayer(j)
            If Not m_DrawingObj Is Nothing Then
                m_DrawingObj.Selected = False
                ' The object is drawn right away with the current DrawParam, and no Invalidate is
                ' issued here.
                m_DrawingObj.Draw(Me.DrawParam)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Restores the saved screen image and redraws the listed objects of one layer, then
    ''' invalidates the picture. The objects' Selected flags are not changed.
    ''' </summary>
    Private Sub ClearSelectedObjects(ByVal LayerName As String, ByVal ItemIndex() As Integer)
        Dim i As Integer
        OSG.DrawImage(TempScreenBitmap, 0, 0)
        If ItemIndex IsNot Nothing Then
            Dim m_DrawingLayer As GK_DrawingLayer = Me.DrawingCollection(LayerName)
            If Not m_DrawingLayer Is Nothing Then
                For i = 0 To ItemIndex.GetUpperBound(0)
                    ' Each entry in ItemIndex is used directly as a drawing index into the layer.
                    m_DrawingLayer.Item(ItemIndex(i)).Draw(Me.DrawParam)
                Next
            End If
        End If
        ' The invalidate runs even when ItemIndex is Nothing, so the restored background is shown
        ' in that case too.
        Me.MapPicture.Invalidate()
    End Sub

#End Region

#Region "Raster Layer Interface"

    ''' <summary>
    ''' Opens the threshold dialog modally for the named raster and passes this control so the
    ''' dialog can act on its layers.
    ''' </summary>
    Public Sub UIApplyThreshold(ByVal InputRaster As String)
        Dim frmTmp As DialogApplyThreshold = New DialogApplyThreshold
        frmTmp.SetInputLayer(InputRaster, Me)
        frmTmp.TopMost = True
        frmTmp.ShowDialog()
    End Sub

#End Region

#Region "Drawing Layer Interface"

    ''' <summary>
    ''' Copies a numeric attribute column into each object's Value and, for point objects, into the
    ''' first vertex's Z. The column is also recorded as the layer's thematic column in its
    ''' attribute file.
    ''' </summary>
    Public Sub SetDrawingZValues(ByVal InputDrawing As String, ByVal OutputField As String)
        Dim myDrawing As GK_DrawingLayer = Me.DrawingCollection(InputDrawing)
        Dim myTable As DataTable = myDrawing.LayerDataTable
        Dim myColumn As DataColumn = myTable.Columns(OutputField)
        ' Looking up a missing column by name yields Nothing, so an unknown field makes the method
        ' do nothing.
        If Not myColumn Is Nothing Then
            Dim ColIndex As Integer = myColumn.Ordinal
            Dim myRow As DataRow
            Dim lyrAttributes As New DrawingAttributes
            lyrAttributes.GetFromFile(InputDrawing)
            lyrAttributes.ThematicColumn = myColumn.ColumnName
            lyrAttributes.WriteToFile(InputDrawing)
            Dim dStats As New Stats
            dStats.IgnoreZeros = False
            ' This pass converts every row to Single so that a non-numeric column is caught by
            ' FormatException before any object is changed.
            Try
                For Each myRow In myTable.Rows
                    dStats.AddValue(Convert.ToSingle(myRow.Item(ColIndex)), 1)
                Next
            Catch eParse As FormatException
                MessageBox.Show("Selected Data Column is not Numeric")
                Exit Sub
            End Try
            Dim dMIN As Double = dStats.MinimumValue
            Dim dMax As Double = dStats.MaximumValue
            dStats = Nothing
            dStats = New Stats
            dStats.IgnoreZeros = False
            ' Values are collected again, weighted by polygon area, while they are assigned to the
            ' objects.
            For Each myObject As GK_DrawingObject In myDrawing
                With myObject
                    ' The row is chosen by the object's Index, so table rows must be in the same
                    ' order as the drawing objects.
                    myRow = myTable.Rows(myObject.Index)
                    .Value = Convert.ToDouble(myRow.Item(ColIndex))
                    Select Case .ObjType
                        ' Points take the value as their height, which CreateGridFromTriangluation
                        ' later reads as the sample Z.
                        Case Is = DrawObjectType.Point, Structures.DrawObjectType.PointZ
                            dStats.AddValue(Convert.ToDouble(myRow.Item(ColIndex)), 1)
                            .Vertices(0).Z = .Value
                        ' Polygons keep the value only in Value. The triangulation step pairs it
                        ' with the polygon centroid.
                        Case Is = DrawObjectType.Polygon
                            Dim myPoly As GK_Polygon = myDrawing.Item(myObject.Index)
                            dStats.AddValue(Convert.ToDouble(myRow.Item(ColIndex)), myPoly.Area)
                        Case Is = DrawObjectType.PolyPolygon
                            Dim myPoly As GK_PolyPolygon = myDrawing.Item(myObject.Index)
                            dStats.AddValue(Convert.ToDouble(myRow.Item(ColIndex)), myPoly.Area)
                        ' Polylines get a Value but add nothing to the statistics.
                        Case Is = Structures.DrawObjectType.PolyLine
                        Case Is = Structures.DrawObjectType.PolyLineZ
                        Case Else
                    End Select
                End With
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rasterizes a drawing layer into a value grid. Each object is painted in a colour that
    ''' encodes its index, the pixels are read back, and each colour is mapped to the matching table
    ''' row's value. Returns the new raster's name, or Nothing when the field is missing.
    ''' </summary>
    Public Function CreateGridFromDrawing(ByVal InputDrawing As String, ByVal OutputGrid As String, ByVal OutputResolution As Double, ByVal OutPutField As String, _
                                         ByVal DecimalPrecision As Integer, ByVal Units As String, ByVal ColorTableTitle As String) As String
        'Things we can Get from UI
        'DecimalPrecision
        'Units
        'GridName
        'OutPutField
        'Create an Image From Drawing Binary raster value  8 bit shades
        Dim TFillPolys As Boolean
        Dim tLineColor As Color
        Dim tFillColor As Color
        Dim tbitdata As BitmapData
        Dim x As Integer
        Dim y As Integer
        Dim valArray(,) As Single
        Dim pos As Integer
        Dim actualVal As Single
        Dim MinVal As Single
        Dim MaxVal As Single
        Dim tRaster As GK_RasterLayer
        Dim ulx As Double
        Dim lrx As Double
        Dim uly As Double
        Dim lry As Double
        Dim iWidth As Integer
        Dim iHeight As Integer
        Dim dWidth As Double
        Dim dHeight As Double
        Dim aColor As Color

        Dim newBitMap As Bitmap
        Dim g As Graphics
        Dim newBrush As New SolidBrush(Color.White)
        Dim tvisible As Boolean
        Dim tparam As DrawParameters

        ' Starting from opposite infinities means the first real pixel value sets both bounds.
        MinVal = Single.PositiveInfinity
        MaxVal = Single.NegativeInfinity

        Dim byNewColor_R As Byte
        Dim byNewColor_G As Byte
        Dim byNewColor_B As Byte
        Dim intNewVal As Integer

        Dim myDrawingLayer As GK_DrawingLayer = Me.DrawingCollection(InputDrawing)

        Dim myTable As DataTable = myDrawingLayer.LayerDataTable
        Dim myColumn As DataColumn = myTable.Columns(OutPutField)
        If Not myColumn Is Nothing Then
            Dim ColIndex As Integer = myColumn.Ordinal

            ' The extent is padded by two cells plus 20 map units on every side, so objects at the
            ' layer edge are not clipped.
            ulx = myDrawingLayer.UpperLeftX - (OutputResolution * 2) - 20
            uly = myDrawingLayer.UpperLeftY + (OutputResolution * 2) + 20
            lrx = myDrawingLayer.LowerRightX + (OutputResolution * 2) + 20
            lry = myDrawingLayer.LowerRightY - (OutputResolution * 2) - 20
            ' Convert.ToInt32 rounds to nearest, and one more cell is added. For example, a
            ' 1000-unit layer at resolution 5 pads to 1060 units, giving 212 + 1 = 213 pixels.
            ' dWidth is then 1065, a little wider than lrx - ulx.
            iWidth = Convert.ToInt32((lrx - ulx) / OutputResolution) + 1
            iHeight = Convert.ToInt32((uly - lry) / OutputResolution) + 1
            ' The world size is recomputed from whole pixels so that pixel count times resolution
            ' matches the drawing transform exactly.
            dWidth = (OutputResolution * iWidth)
            dHeight = (OutputResolution * iHeight)

            newBitMap = New Bitmap(iWidth, iHeight)
            g = Graphics.FromImage(newBitMap)

            ' The bitmap starts all white, and white later marks cells that no object covers.
            g.FillRectangle(newBrush, New Rectangle(0, 0, iWidth, iHeight))

            tparam = New DrawParameters
            tparam.DestGraphics = g
            ' The drawing transform maps the padded world box onto the bitmap, with ulx, uly at
            ' pixel 0,0.
            tparam.CalcDrawParameters(iWidth, iHeight, ulx, uly, dWidth, dHeight)

            Dim dStats As New Stats
            dStats.IgnoreZeros = False
            Dim MyRow As DataRow
            For Each MyRow In myTable.Rows
                dStats.AddValue(Convert.ToSingle(MyRow.Item(ColIndex)), 1)
            Next
            Dim dMIN As Double = dStats.MinimumValue
            Dim TDrawObject As GK_DrawingObject
            For Each myObject As GK_DrawingObject In myDrawingLayer
                TDrawObject = myObject
                With TDrawObject
                    TFillPolys = .FillPolys
                    tLineColor = TDrawObject.LineColor
                    tFillColor = TDrawObject.FillColor

                    tvisible = .Label.Visible

                    ' The colour encodes Index + 1, and the read-back below subtracts 1 to get the
                    ' row, so the two must stay paired.
                    aColor = IntegerToColor(myObject.Index + 1)

                    ' Line and fill are both set to the code colour and filling is forced on, so a
                    ' polygon's whole area carries its index.
                    .LineColor = aColor
                    .FillColor = aColor
                    .FillPolys = True

                    ' Labels are hidden so their text does not paint stray colours into the grid.
                    .Label.Visible = False

                    .Draw(tparam)

                    ' Each object's original style and label visibility are restored after
                    ' drawing, so the layer looks unchanged afterwards.
                    .FillPolys = TFillPolys
                    .LineColor = tLineColor
                    .FillColor = tFillColor
                    .Label.Visible = tvisible

                End With
            Next

            ' Locking as 24bpp RGB gives three bytes per pixel whatever the bitmap's own format
            ' is.
            tbitdata = newBitMap.LockBits(New Rectangle(0, 0, newBitMap.Width, newBitMap.Height), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)
            Dim bytePtr As IntPtr = tbitdata.Scan0
            ' Stride is the byte length of one row including padding. GDI+ rounds it up to a
            ' multiple of 4.
            Dim bufferLen As Integer = tbitdata.Stride * tbitdata.Height
            Dim byteArray As Byte() = New Byte(bufferLen - 1) {}
            Marshal.Copy(bytePtr, byteArray, 0, bufferLen)

            ReDim valArray(newBitMap.Width - 1, newBitMap.Height - 1)

            For y = 0 To (newBitMap.Height - 1)
                For x = 0 To (newBitMap.Width - 1)
                    ' For a 213-pixel-wide image, a row holds 639 bytes and the stride is 640. The
                    ' pixel at x = 2, y = 1 starts at byte 646.
                    pos = ((y * tbitdata.Stride) + (x * 3))

                    ' The bytes of each pixel come in blue, green, red order.
                    byNewColor_B = byteArray(pos)
                    byNewColor_G = byteArray(pos + 1)

                    byNewColor_R = byteArray(pos + 2)
                    ' RGB packs the channels as R + 256*G + 65536*B, giving the integer that
                    ' identifies the object.
                    intNewVal = RGB(byNewColor_R, byNewColor_G, byNewColor_B)

                    ' Pure white, 16777215, means no object covered the cell, so it receives the
                    ' null value.
                    If intNewVal = RGB(255, 255, 255) Then
                        valArray(x, y) = SingleNullVal
                    Else
                        ' The code minus 1 is used as the row index into the attribute table,
                        ' matching the Index + 1 encoding above.
                        MyRow = myTable.Rows(intNewVal - 1)
                        actualVal = Convert.ToSingle(MyRow.Item(ColIndex))
                        valArray(x, y) = actualVal
                        If actualVal > MaxVal Then MaxVal = actualVal
                        If actualVal < MinVal Then MinVal = actualVal
                    End If
                Next
            Next

            ' The lock was read-only, so unlocking writes nothing back.
            newBitMap.UnlockBits(tbitdata)

            tRaster = New GK_RasterLayer
            ' Called again further down, after the value array is set.
            tRaster.CalcImageValueArray(MinVal, MaxVal)

            tRaster.LayerName = OutputGrid
            tRaster.RasterWidth = newBitMap.Width
            tRaster.RasterHeight = newBitMap.Height
            ' The layer is labelled as a Surfer 6 grid so it can be written with
            ' SaveSurfaceAsSurferGrid.
            tRaster.RasterSource = LayerSource.Surfer6Grid
            tRaster.XResolution = OutputResolution
            tRaster.YResolution = OutputResolution
            tRaster.UpperLeftX = ulx
            tRaster.UpperLeftY = uly
            tRaster.LowerRightX = lrx
            tRaster.LowerRightY = lry
            tRaster.ImgUTMZone = CommonFunctions.mUTMZone
            ' The centre is the midpoint of the padded box. For example, ulx 0 and lrx 1060 give
            ' CenterX 530.
            tRaster.CenterX = ulx + ((lrx - ulx) / 2)
            tRaster.CenterY = uly - ((uly - lry) / 2)
            tRaster.TransparencyDisabled = False
            tRaster.Units = Units
            tRaster.DecimalPrecision = DecimalPrecision
            tRaster.CanGetValue = True

            With tRaster
                ' One band is declared and its order entries are set, with entry 0 holding 1.
                .BandOrder(0) = 1
                .BandOrder(1) = 0
                .BandOrder(2) = 0
                .BandCount = 1

                .Visible = True
                .RasterVals = valArray
                ' The display image is an 8-bit rendering of the value array scaled between MinVal
                ' and MaxVal.
                .emBitmap = Create8BitBitmapFromSingleArray(valArray, MinVal, MaxVal, True)
                .CalcImageValueArray(MinVal, MaxVal)
                .IsDirty = True
            End With

            ' The colour table suffix is always appended here, so ColorTableTitle must be given
            ' without it.
            tRaster.LoadColorPalFromFile(ColorTableTitle & ".COL_TAB")

            Me.RasterCollection.Add(tRaster)
            tRaster.IsDirty = True

            ' The raster is added to the collection first, because saving looks it up by layer
            ' name.
            SaveSurfaceAsSurferGrid(tRaster.LayerName, tRaster.LayerName)

            Me.DrawMap()
            RaiseEvent LayerAdded(tRaster.LayerName)
            ' The name is returned only after the layer is saved, drawn and announced.
            CreateGridFromDrawing = tRaster.LayerName
        Else
            MessageBox.Show("Data Column '" & OutPutField & "' Not Found")
            ' A missing column shows a message and returns Nothing without building anything.
            CreateGridFromDrawing = Nothing
        End If

    End Function

    ''' <summary>
    ''' Builds a triangulated surface grid from the point and polygon samples of a drawing layer.
    ''' The result is written to OutputGridPath, added as a raster layer and shown with a colour
    ''' table.
    ''' </summary>
    Public Sub CreateGridFromTriangluation(ByVal InputDrawing As String, ByVal OutputGridPath As String, ByVal OutputResolution As Double, ByVal OutPutField As Integer, _
                                           ByVal DecimalPrecision As Integer, ByVal Units As String, ByVal ColorTableTitle As String, Optional ByVal GridName As String = "")
        Dim k As Integer
        Dim myDrawingLayer As GK_DrawingLayer

        Dim pt(0) As PointZ
        Dim OutputRaster As GK_RasterLayer

        Dim attr As New DrawingAttributes

        ' Clearing the selection also empties SelectedDrawingObjects.
        ClearSelectedObjects()

        myDrawingLayer = Me.DrawingCollection(InputDrawing)

        Dim PointCount As Integer
        Dim NumCols As Integer
        Dim NumRows As Integer
        Dim dCellSizeX As Double
        Dim dCellSizeY As Double

        Dim tDrawObj As GK_DrawingObject
        Dim tpoly As GK_Polygon

        ' The output folder is created if needed, so a new path can be given.
        Dim outDir As New System.IO.DirectoryInfo(System.IO.Path.GetDirectoryName(OutputGridPath))
        If outDir.Exists = False Then outDir.Create()

        Dim outGrdinfo As New System.IO.FileInfo(OutputGridPath)
        ' On Yes the existing grid set is sent to the recycle bin. On No the method returns before
        ' any work is done or a progress window is shown.
        If outGrdinfo.Exists Then
            Select Case MessageBox.Show("Output File " & OutputGridPath & ".grd Already Exists, Replace It?", "Replace Existing File?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                Case Windows.Forms.DialogResult.Yes
                    SendSurferGridSetToRecycleBin(OutputGridPath)
                Case Windows.Forms.DialogResult.No
                    Exit Sub
            End Select
        End If

        If Not myDrawingLayer Is Nothing Then
            attr.GetFromFile(myDrawingLayer.LayerName)
            Dim OutPutColumn As String = attr.ThematicColumn
            srfTriangulation = New GKSurfacing.Triangulation
            ' The array is sized for every object, but only points and polygons fill slots,
            ' counted by k.
            ReDim pt(myDrawingLayer.Count - 1)
            PointCount = myDrawingLayer.Count

            Dim dLayerExtents As Extents
            For Each myObject As GK_DrawingObject In myDrawingLayer
                tDrawObj = myObject
                ' Points use the first vertex with its Z, which SetDrawingZValues may have filled
                ' from an attribute.
                If tDrawObj.ObjType = Structures.DrawObjectType.Point Or tDrawObj.ObjType = Structures.DrawObjectType.PointZ Then
                    pt(k).X = tDrawObj.Vertices(0).X
                    pt(k).Y = tDrawObj.Vertices(0).Y
                    pt(k).Z = tDrawObj.Vertices(0).Z
                    k = k + 1
                ElseIf tDrawObj.ObjType = Structures.DrawObjectType.Polygon Then
                    tpoly = tDrawObj
                    pt(k).X = tpoly.Centroid.X
                    pt(k).Y = tpoly.Centroid.Y
                    pt(k).Z = tDrawObj.Value
                    k = k + 1
                End If
            Next
            ' Other object types give no sample, so the array is cut to the samples found.
            ReDim Preserve pt(k - 1)

            ' The extents come from the selected objects when the collection holds any, and
            ' otherwise from the layer bounds.
            If Me.SelectedDrawingObjects.Count > 0 Then
                dLayerExtents = Me.GetExtentsOfSelectedObjects
            Else
                dLayerExtents = New Extents
                dLayerExtents.UpperLeftX = myDrawingLayer.UpperLeftX
                dLayerExtents.UpperLeftY = myDrawingLayer.UpperLeftY
                dLayerExtents.LowerRightX = myDrawingLayer.LowerRightX
                dLayerExtents.LowerRightY = myDrawingLayer.LowerRightY
            End If
            ' The extent is padded by 50 units on each side and divided by the resolution, rounded
            ' to whole cells. For example, an extent of 0 to 1000 at resolution 30 spans 1100,
            ' giving 36.67, which rounds to 37 columns.
            NumCols = Convert.ToInt32((((dLayerExtents.LowerRightX + (50)) - (dLayerExtents.UpperLeftX - (50))) / OutputResolution))
            NumRows = Convert.ToInt32(((dLayerExtents.UpperLeftY + (50)) - (dLayerExtents.LowerRightY - (50))) / OutputResolution)

            ' The cell size is recomputed from the rounded count so cells tile the padded box
            ' exactly. In the same example, 1100 / 37 gives about 29.73.
            dCellSizeX = (((dLayerExtents.LowerRightX + (50)) - (dLayerExtents.UpperLeftX - (50))) / NumCols)
            dCellSizeY = ((dLayerExtents.UpperLeftY + (50)) - (dLayerExtents.LowerRightY - (50))) / NumRows

            ' A shared progress form is reused when one exists and created otherwise.
            If CommonFunctions.prgFrm IsNot Nothing Then
                CommonFunctions.prgFrm.Show()
            Else
                CommonFunctions.prgFrm = New frmProgress
                CommonFunctions.prgFrm.Show()
            End If

            CommonFunctions.prgFrm.Label1.Text = "Surfacing Please Wait"
            ' DoEvents lets the progress label paint before the blocking surfacing call.
            Application.DoEvents()
            ' The same 50-unit padding is passed as the grid corners, so they line up with the
            ' cell sizes computed above.
            OutputRaster = srfTriangulation.CreateTriangulationSurface(OutputGridPath, pt, dLayerExtents.UpperLeftX - (50), dLayerExtents.UpperLeftY + (50), _
            dLayerExtents.LowerRightX + (50), dLayerExtents.LowerRightY - (50), dCellSizeX, dCellSizeY, Units, DecimalPrecision, True)

            ' The suffix is appended only when it is missing, so the title may be given with or
            ' without it.
            If ColorTableTitle.EndsWith(".COL_TAB") = False Then ColorTableTitle = ColorTableTitle & ".COL_TAB"

            OutputRaster.IsDirty = True
            ' The raster is added before the palette is loaded and the save runs, since both are
            ' reached through the layer.
            Me.RasterCollection.Add(OutputRaster)
            OutputRaster.LoadColorPalFromFile(ColorTableTitle)

            SaveSurfaceAsSurferGrid(OutputRaster.LayerName, OutputRaster.LayerName)
            Me.DrawMap()

            RaiseEvent LayerAdded(OutputRaster.LayerName)
        Else
            MessageBox.Show("Specified Input Drawing Layer Not Found")
        End If
        ' Runs on both the success and the missing-layer paths. The No answer above returns
        ' earlier, before progress is shown.
        CloseProgress()
    End Sub

    ''' <summary>
    ''' Grids the given x, y, z arrays with inverse-distance weighting over the box from NWX, NWY to
    ''' SEX, SEY. It adds the result as a layer with the default colour table and returns it.
    ''' </summary>
    Public Function CreateGrid_GKInverseDist(ByVal NewLayerName As String, ByVal NWX As Double, ByVal NWY As Double, _
                                             ByVal SEX As Double, ByVal SEY As Double, ByVal DesiredPixRes As Double, _
                                             ByVal xArray() As Double, ByVal yArray() As Double, ByVal zArray() As Double, _
                                             ByVal IDPower As Single, ByVal DataName As String, ByVal Units As String, _
                                             ByVal DecPoints As Integer) As GK_RasterLayer
        ' A fresh surfacing object is created for this call, and the field is set to Nothing once
        ' the grid is produced.
        srfInverseDistance = New GKSurfacing.InverseDistance
        Dim outrast As GK_RasterLayer = srfInverseDistance.GridDataInverseDistance(NewLayerName, NWX, NWY, SEX, SEY, _
                 DesiredPixRes, xArray, yArray, zArray, IDPower, DataName, Units, DecPoints)
        srfInverseDistance = Nothing

        ' The layer is added before the palette is loaded, since LoadColorPalette finds the raster
        ' by its name.
        AddRasterLayer(outrast)

        Dim LoadPal As String
        ' The test is for "COL_TAB" without the dot, so a default name ending in those letters is
        ' used as it stands.
        If CommonFunctions.mDefColorTable.EndsWith("COL_TAB") = False Then
            LoadPal = CommonFunctions.mDefColorTable & ".COL_TAB"
        Else
            LoadPal = CommonFunctions.mDefColorTable
        End If

        LoadColorPalette(LoadPal, outrast.LayerName)

        ' The same raster object that was added to the map is returned, so changes made by the
        ' caller affect the displayed layer.
        Return outrast
    End Function

#End Region

#End Region


End Class
