' Holds one drawing layer: a list of drawing objects kept side by side with an attribute
' DataTable, where the row at each position belongs to the object at the same position. Add
' numbers and names each object, then grows the layer's bounding box through CalcLayerExtents. The
' Remove overloads and the delete routines take out objects or rows and then call ReIndex, so row
' numbers and object indices run without gaps again. RenderDrawingLayer and the HitTest overloads
' skip objects outside the current view and hand the rest to each object's own Draw or HitTest.
' For drawing, pen width and point size are set for the draw call only. Option Compare Text makes
' every string = in this file, such as name matches and Equals, ignore case.
Option Compare Text

Imports System.IO
Imports GeoAPI.Geometries
Imports NetTopologySuite

''' <summary>
''' A layer is itself the list of its objects, so list order is both drawing order and the order
''' that DataTable rows are paired by; equality between layers rests only on LayerName.
''' </summary>
<Serializable()> Public Class GK_DrawingLayer
    Inherits Generic.List(Of GK_DrawingObject)
    Implements IEquatable(Of GK_DrawingLayer)
    Private _Index As Integer
    Private _Visible As Boolean
    Private _LayerName As String
    Private _LayerSource As Structures.LayerSource
    ''' <summary>
    ''' These four bounds form the layer's bounding box with Y growing upward: UpperLeftY holds the
    ''' largest Y and LowerRightY the smallest.
    ''' </summary>
    Private _UpperLeftX As Double
    Private _LowerRightX As Double
    Private _LowerRightY As Double
    Private _UpperLeftY As Double
    ''' <summary>
    ''' Range of the objects' Value; only the delete routines recompute it.
    ''' </summary>
    Private _zMin As Double
    Private _zMax As Double
    Private _CenterX As Double
    Private _CenterY As Double
    ''' <summary>
    ''' Attribute table; row N must describe object N, because Remove and both delete routines
    ''' address rows and objects by the same position.
    ''' </summary>
    Private _DataTab As DataTable
    Private _FillStyle As System.Drawing.Drawing2D.HatchStyle
    Private _FillPolys As Boolean
    Private _DefaultFillColor As Color
    Private _DefaultLineColor As Color
    Private _DefaultLineWidth As Single
    Private _ThemeRanges As ThematicRanges
    Private _DrawWithTheme As Boolean
    Private _DrawPointsWithWorldSize As Boolean
    Private _PointWorldSize As Single
    Private _PointFixedSize As Integer
    Private _ReadOnly As Boolean = True
    ''' <summary>
    ''' Starts True so a new layer counts as changed; both delete routines set it to True again.
    ''' </summary>
    Private _IsDirty As Boolean = True
    ''' <summary>
    ''' Extents copy of the four bounds, created by the first CalcLayerExtents call and refreshed in
    ''' place on each later one.
    ''' </summary>
    Private _LayerExtents As Extents
    ''' <summary>
    ''' Point size used for the most recently drawn point, exposed through CurrPointSize.
    ''' </summary>
    Private _CurrPointSize As Single
    Private _ThematicColumn As String
    Private _LabelColumn As String
    Private _LabelPrecision As Integer
    Private _PointStyleBase As Structures.PointStyleEnum

    Public Sub New()
        MyBase.New()
        ' The bounds start inverted (minimums at MaxValue, maximums at MinValue), so the first
        ' Math.Min or Math.Max in CalcLayerExtents takes the object's value outright; the same
        ' sentinels mark a layer whose bounds were never set.
        _UpperLeftY = System.Double.MinValue
        _UpperLeftX = System.Double.MaxValue
        _LowerRightX = System.Double.MinValue
        _LowerRightY = System.Double.MaxValue
        _zMin = System.Double.MaxValue
        _zMax = System.Double.MinValue
    End Sub

    Public Sub New(ByVal LayerName As String)
        _LayerName = LayerName
        ' Same inverted starting bounds as the parameterless constructor.
        _UpperLeftY = System.Double.MinValue
        _UpperLeftX = System.Double.MaxValue
        _LowerRightX = System.Double.MinValue
        _LowerRightY = System.Double.MaxValue
        _zMin = System.Double.MaxValue
        _zMax = System.Double.MinValue
    End Sub

    Public Overloads Sub Add(ByVal DrawObj As GK_DrawingObject)
        ' Index is the position the object is about to take, so indices stay 0-based and match
        ' list order: adding a Polygon to a layer of 3 objects gives Index 3 and ObjectName
        ' "Polygon-3". ReIndex renumbers Index but not ObjectName, so after a removal a new name
        ' can repeat one already in use.
        DrawObj.Index = Me.Count
        DrawObj.ObjectName = DrawObj.ObjType.ToString & "-" & DrawObj.Index.ToString
        ' Extents grow before the object joins the list; CalcLayerExtents reads only the object's
        ' stored bounds, so those must already be computed.
        Me.CalcLayerExtents(DrawObj)
        MyBase.Add(DrawObj)
    End Sub
    ''' <summary>
    ''' An out-of-range index shows a message box and returns without throwing. The row at the same
    ''' position is removed, and ReIndex then renumbers GKT_IDX and object Index values.
    ''' Layer extents are left as they are; only the delete-selected routines rebuild them.
    ''' </summary>
    Public Overloads Sub Remove(ByVal index As Integer)
        If index > Me.Count - 1 Or index < 0 Then
            MessageBox.Show("Index not valid!")
            Return
        End If

        ' The object is fetched first so that the list removal and the DataTable row removal both
        ' use the original position index.
        Dim obj As GK_DrawingObject = MyBase.Item(index)
        MyBase.Remove(obj)
        Me._DataTab.Rows.RemoveAt(index)
        ' ReIndex expects the row and the object to have been removed together, keeping both
        ' collections the same length.
        Me.ReIndex()
    End Sub
    Public Overloads Sub Remove(ByVal ObjectName As String)
        'find object and remove as well as data row

        Dim objIdx As Integer = 0

        ' objIdx counts list positions in step with the For Each, giving the position that
        ' Remove(Integer) needs; only the first case-insensitive match is removed.
        For Each obj As GK_DrawingObject In Me

            If obj.ObjectName = ObjectName Then

                Me.Remove(objIdx)
                ' Returning right after the removal leaves the loop before its enumerator sees the
                ' changed list, which would otherwise throw on the next step.
                Return
            End If
            objIdx += 1
        Next

    End Sub

    Public ReadOnly Property CurrPointSize As Single
        Get
            Return Me._CurrPointSize
        End Get
    End Property

    Public ReadOnly Property IsReadOnly As Boolean
        Get
            ' LayerName is used as a file path here; FileInfo.IsReadOnly reports the file's
            ' read-only attribute and is also True when no such file exists.
            Dim FInfo As New System.IO.FileInfo(Me._LayerName)

            Return FInfo.IsReadOnly
        End Get
    End Property
    Public Property IsDirty As Boolean
        Get
            Return _IsDirty
        End Get
        Set(value As Boolean)
            Me._IsDirty = value
        End Set

    End Property
    Public Property LayerDataTable As DataTable
        Get
            Return _DataTab
        End Get
        Set(value As DataTable)
            _DataTab = value
        End Set

    End Property
    Public Property Index As Integer
        Get
            Return _Index
        End Get
        Set(value As Integer)
            _Index = value
        End Set
    End Property
    Public Property Visible() As Boolean
        Get
            Return _Visible
        End Get
        Set(ByVal Value As Boolean)
            _Visible = Value
        End Set
    End Property
    Public Property LayerName() As String
        Get
            Return _LayerName
        End Get
        Set(ByVal Value As String)
            _LayerName = Value
        End Set
    End Property
    Public Property LayerSource As Structures.LayerSource
        Get
            Return _LayerSource
        End Get
        Set(value As Structures.LayerSource)
            _LayerSource = value
        End Set
    End Property
    Public Property UpperLeftX As Double
        Get
            Return _UpperLeftX
        End Get
        Set(value As Double)
            _UpperLeftX = value
        End Set
    End Property
    Public Property LowerRightX As Double
        Get
            Return _LowerRightX
        End Get
        Set(value As Double)
            _LowerRightX = value
        End Set
    End Property
    Public Property LowerRightY As Double
        Get
            Return _LowerRightY
        End Get
        Set(value As Double)
            _LowerRightY = value
        End Set
    End Property
    Public Property UpperLeftY As Double
        Get
            Return _UpperLeftY
        End Get
        Set(value As Double)
            _UpperLeftY = value
        End Set
    End Property
    Public Property CenterX As Double
        Get
            Return _CenterX
        End Get
        Set(value As Double)
            _CenterX = value
        End Set
    End Property
    Public Property CenterY As Double
        Get
            Return _CenterY
        End Get
        Set(value As Double)
            _CenterY = value
        End Set
    End Property
    Public Property ThemeRanges As ThematicRanges
        Get
            Return _ThemeRanges
        End Get
        Set(value As ThematicRanges)
            _ThemeRanges = value
        End Set
    End Property
    Public Property FillPolys As Boolean
        Get
            Return (_FillPolys)
        End Get
        Set(value As Boolean)
            _FillPolys = value
        End Set
    End Property
    Public Overridable Property DrawWithTheme As Boolean
        Get
            Return _DrawWithTheme
        End Get
        Set(value As Boolean)
            _DrawWithTheme = value
        End Set
    End Property
    Public Overridable Property DrawWithWorldSize As Boolean
        Get
            Return _DrawPointsWithWorldSize
        End Get
        Set(value As Boolean)
            _DrawPointsWithWorldSize = value
        End Set
    End Property
    Public Overridable Property PointWorldSize As Single
        Get
            Return _PointWorldSize
        End Get
        Set(value As Single)
            _PointWorldSize = value
        End Set
    End Property
    Public Overridable Property PointFixedSize As Integer
        Get
            Return _PointFixedSize
        End Get
        Set(value As Integer)
            _PointFixedSize = value
        End Set
    End Property
    Public Property DefaultFillColor As Color
        Get
            Return _DefaultFillColor
        End Get
        Set(value As Color)
            _DefaultFillColor = value
        End Set
    End Property
    Public Property DefaultLineColor As Color
        Get
            Return _DefaultLineColor
        End Get
        Set(value As Color)
            _DefaultLineColor = value
        End Set
    End Property
    Public Property DefaultLineWidth As Single
        Get
            Return _DefaultLineWidth
        End Get
        Set(value As Single)
            _DefaultLineWidth = value
        End Set
    End Property
    Public Property LayerExtents As Extents
        Get
            Return _LayerExtents
        End Get
        Set(value As Extents)
            _LayerExtents = value
        End Set
    End Property
    Public Property LabelColumn As String
        Get
            Return _LabelColumn
        End Get
        Set(value As String)
            _LabelColumn = value
        End Set
    End Property
    Public Property LabelPrecision As Integer
        Get
            Return _LabelPrecision
        End Get
        Set(value As Integer)
            _LabelPrecision = value
        End Set
    End Property
    Public Property ThematicColumn As String
        Get
            Return _ThematicColumn
        End Get
        Set(value As String)
            _ThematicColumn = value
        End Set
    End Property
    ''' <summary>
    ''' Grows the layer bounds to cover DrawObject's stored bounds and copies them into
    ''' LayerExtents. Bounds still at their inverted sentinel are skipped, so an object whose
    ''' extents were never computed does not pull the layer out to infinity. Example: a layer with X
    ''' range 10..50 and an object spanning 40..70 gives 10..70. The bounds never shrink here, which
    ''' is why the delete routines reset them first.
    ''' </summary>
    Public Sub CalcLayerExtents(ByVal DrawObject As GK_DrawingObject)
        'Calculate the layer extents


        With DrawObject

            If Not .UpperLeftY = System.Double.MinValue Then _UpperLeftY = Math.Max(.UpperLeftY, _UpperLeftY)
            If Not .UpperLeftX = System.Double.MaxValue Then _UpperLeftX = Math.Min(.UpperLeftX, _UpperLeftX)

            If Not .LowerRightX = System.Double.MinValue Then _LowerRightX = Math.Max(.LowerRightX, _LowerRightX)
            If Not .LowerRightY = System.Double.MaxValue Then _LowerRightY = Math.Min(.LowerRightY, _LowerRightY)
        End With

        ' LayerExtents is created on first use and then updated in place, so every holder of that
        ' same Extents object sees later growth.
        If _LayerExtents Is Nothing Then
            _LayerExtents = New Extents
        End If
        With _LayerExtents
            .UpperLeftX = Me._UpperLeftX
            .UpperLeftY = Me._UpperLeftY
            .LowerRightX = Me._LowerRightX
            .LowerRightY = Me._LowerRightY
        End With
    End Sub
    ''' <summary>
    ''' Draws each object that overlaps the view, in list order, unless the layer is hidden. Line
    ''' widths are multiplied by LineWidthMultiplier for the Draw call only and divided back
    ''' afterwards, so the stored widths stay unscaled. Point sizes are set here from the layer
    ''' settings.
    ''' </summary>
    Public Sub RenderDrawingLayer(ByVal DrawParam As drawParameters, ByVal LineWidthMultiplier As Single)
        Dim currLayerName = Me.LayerName

        If Not Me._Visible Then
            Return
        End If

        For Each Drawo As GK_DrawingObject In Me
            If Drawo.IsInViewPort(DrawParam) Then
                With Drawo
                    Select Case .ObjType
                        Case Structures.DrawObjectType.Point
                            ' World-size points get a size proportional to
                            ' DrawParam.MetersPerGraphicsPixX: PointWorldSize 10 and
                            ' MetersPerGraphicsPixX 2 give 10 / 2 * 2 / 3.28083989501312, about
                            ' 3.05. The pen width is saved and restored around Draw, and the line
                            ' multiplier is not applied in this branch.
                            If Me.DrawWithWorldSize Then
                                Dim dp = CType(Drawo, GK_Point)
                                Dim penw = .PenWidth

                                dp.PointSize = _PointWorldSize / 2 * DrawParam.MetersPerGraphicsPixX / 3.28083989501312
                                Me._CurrPointSize = dp.PointSize

                                dp.Draw(DrawParam)
                                dp.PenWidth = penw
                            Else
                                Dim dp = CType(Drawo, GK_Point)
                                ' A stored size below 1 is raised to 1, and any other size is
                                ' replaced by the layer's fixed size: 0.5 becomes 1, and 4 with a
                                ' fixed size of 8 becomes 8. A point raised to 1 is no longer
                                ' below 1 on the next render, so it takes the fixed size then.
                                If dp.PointSize < 1 Then
                                    dp.PointSize = 1
                                Else
                                    dp.PointSize = Me._PointFixedSize
                                End If
                                Me._CurrPointSize = dp.PointSize

                                .PenWidth *= LineWidthMultiplier
                                .Draw(DrawParam)
                                .PenWidth /= LineWidthMultiplier
                            End If
                        Case Structures.DrawObjectType.PointZ

                            If Me.DrawWithWorldSize Then
                                Dim dp = CType(Drawo, GK_PointZ)
                                Dim penw = .PenWidth

                                dp.PointSize = Me.PointWorldSize / 2 * DrawParam.MetersPerGraphicsPixX / 3.28083989501312

                                Me._CurrPointSize = dp.PointSize
                                dp.Draw(DrawParam)
                                dp.PenWidth = penw
                            Else
                                Dim dp = CType(Drawo, GK_PointZ)
                                ' Unlike the Point case the test is <= 1, so a point at size 1
                                ' stays at 1 on every later render instead of taking the fixed
                                ' size.
                                If dp.PointSize <= 1 Then
                                    dp.PointSize = 1
                                Else
                                    dp.PointSize = Me._PointFixedSize
                                End If
                                Me._CurrPointSize = dp.PointSize

                                .PenWidth *= LineWidthMultiplier
                                .Draw(DrawParam)
                                .PenWidth /= LineWidthMultiplier
                            End If
                        Case Structures.DrawObjectType.PolyLine
                            If Drawo.ObjType = Structures.DrawObjectType.PolyLine Then
                                Dim dp = CType(Drawo, GK_PolyLine)

                                ' The pen width is scaled only around the Draw call; dividing
                                ' afterwards restores the stored width.
                                dp.PenWidth = dp.PenWidth * LineWidthMultiplier
                                dp.Draw(DrawParam)
                                dp.PenWidth = dp.PenWidth / LineWidthMultiplier
                            ElseIf Drawo.ObjType = Structures.DrawObjectType.PolyLineZ Then
                                Dim dp = CType(Drawo, GK_PolyLineZ)

                                dp.PenWidth = dp.PenWidth * LineWidthMultiplier
                                dp.Draw(DrawParam)
                                dp.PenWidth = dp.PenWidth / LineWidthMultiplier
                            End If
                        Case Else
                            ' Polygons and all remaining types get the same temporary pen scaling;
                            ' inside the With block, .PenWidth is Drawo.PenWidth.
                            Drawo.PenWidth = .PenWidth * LineWidthMultiplier
                            Drawo.Draw(DrawParam)
                            Drawo.PenWidth = .PenWidth / LineWidthMultiplier
                    End Select
                End With
            End If

        Next
    End Sub
    ''' <summary>
    ''' Point hit test in screen pixels. Every object in view is tested and a later hit replaces an
    ''' earlier one, so the result is the Index of the last hit object in list order, which is the
    ''' one drawn over the others. The result is -1 when nothing is hit.
    ''' </summary>
    Public Overloads Function HitTest(ByVal X As Integer, ByVal Y As Integer, ByVal DrawParam As drawParameters) As Integer

        Dim RetIdx As Integer
        Dim HitIdx As Integer = -1
        For Each D As GK_DrawingObject In Me
            If D.IsInViewPort(DrawParam) Then
                If D.HitTest(X, Y, DrawParam) <> -1 Then
                    HitIdx = D.Index
                End If
            End If
        Next

        If HitIdx = -1 Then
            RetIdx = -1
        Else
            RetIdx = HitIdx
        End If

        Return RetIdx

    End Function
    ''' <summary>
    ''' Unlike the point overload, this one returns at the first hit in list order, so overlapping
    ''' objects resolve to the one drawn first.
    ''' </summary>
    Public Overloads Function HitTest(ByVal RectRegion As Rectangle, ByVal DrawParam As drawParameters) As Integer
        For Each D As GK_DrawingObject In Me
            If D.IsInViewPort(DrawParam) Then
                If D.HitTest(RectRegion, DrawParam) <> -1 Then
                    Return D.Index
                End If
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Clears the selection flag on every object and redraws it, whether or not the object is in
    ''' view or the layer is visible.
    ''' </summary>
    Public Sub ClearSelectedObjects(DrawParam As drawParameters)

        For Each Obj As GK_DrawingObject In Me
            Obj.Selected = False
            Obj.Draw(DrawParam)
        Next
    End Sub
    ''' <summary>
    ''' Works like DeleteSelectedObjects but keeps every object and row: each selected object's row
    ''' gets its YEFlag column set to 8192, and the bounds and Value range are rebuilt from the
    ''' unselected objects only. AcceptChanges then commits those edits. Selected objects stay in
    ''' the list and still draw and hit-test.
    ''' </summary>
    Public Sub DeleteSelectedObjectsYieldFile(ByVal DrawParam As drawParameters)
        Dim frm As New frmProgress
        Dim RecIdx As Integer


        'reset layer extents
        Me._UpperLeftY = System.Double.MinValue
        Me._UpperLeftX = System.Double.MaxValue
        Me._LowerRightX = System.Double.MinValue
        Me._LowerRightY = System.Double.MaxValue
        Me._zMin = System.Double.MaxValue
        Me._zMax = System.Double.MinValue

        frm.Top = Screen.PrimaryScreen.WorkingArea.Height / 2 - frm.Height / 2
        frm.Left = Screen.PrimaryScreen.WorkingArea.Width / 2 - frm.Width / 2
        frm.Show()
        frm.Label1.Text = "Deleting Objects"
        ' DoEvents lets the progress form paint before the long loop starts.
        Application.DoEvents()

        'Loop through each object
        Dim obj As GK_DrawingObject
        Dim NumRecs As Integer = Me.Count - 1
        ' Walking from the last position down keeps row RecIdx paired with object RecIdx, the same
        ' order DeleteSelectedObjects depends on.
        For RecIdx = NumRecs To 0 Step -1
            obj = MyBase.Item(RecIdx)
            If obj.Selected Then

                'pull out the rows
                ' and mark them for deletion
                Me._DataTab.Rows(RecIdx).Item("YEFlag") = 8192
            Else
                'Since we are deleting the items
                ' we need to reset the extent of the layer.
                Me.CalcLayerExtents(obj)
                'recalc zMin/zMax
                Me._zMin = Math.Min(obj.Value, Me._zMin)
                Me._zMax = Math.Max(obj.Value, Me._zMax)
            End If
            Dim prog As Integer
            If NumRecs > 0 Then
                ' Progress percentage: with NumRecs 200 and RecIdx 150, (200 - 150) / 200 * 100 =
                ' 25. With a single object NumRecs is 0, so the division is skipped.
                prog = CInt((NumRecs - RecIdx) / NumRecs * 100)
            End If

            ' Only values strictly between 1 and 99 reach the bar, and DoEvents runs only on those
            ' steps.
            If prog > 1 And prog < 99 Then
                frm.ProgressBar1.Value = prog
                Application.DoEvents()
            End If

        Next

        ''Delete the rows
        Me._DataTab.AcceptChanges()

        'Reindex the rows
        Me.ReIndex()

        'close the form
        frm.Hide()
        frm.Close()
        frm = Nothing
        Me._IsDirty = True
    End Sub
    ''' <summary>
    ''' Removes each selected object from the list together with its DataTable row, rebuilds the
    ''' layer bounds and Value range from the objects that stay, and renumbers everything through
    ''' ReIndex. If no object stays, the bounds remain at their sentinels and IsInViewPort reports
    ''' the layer as in view.
    ''' </summary>
    Public Sub DeleteSelectedObjects(ByVal DrawParam As drawParameters)
        Dim frm As New frmProgress
        Dim RecIdx As Integer


        'reset layer extents
        Me._UpperLeftY = System.Double.MinValue
        Me._UpperLeftX = System.Double.MaxValue
        Me._LowerRightX = System.Double.MinValue
        Me._LowerRightY = System.Double.MaxValue
        Me._zMin = System.Double.MaxValue
        Me._zMax = System.Double.MinValue

        frm.Top = Screen.PrimaryScreen.WorkingArea.Height / 2 - frm.Height / 2
        frm.Left = Screen.PrimaryScreen.WorkingArea.Width / 2 - frm.Width / 2
        frm.Show()
        frm.Label1.Text = "Deleting Objects"
        Application.DoEvents()

        'Loop through each object
        Dim obj As GK_DrawingObject
        Dim NumRecs As Integer = Me.Count - 1
        ' The loop runs from the end, so removing object RecIdx and its row shifts only positions
        ' already visited, and row and object keep the same index for the rest of the loop.
        For RecIdx = NumRecs To 0 Step -1
            obj = MyBase.Item(RecIdx)
            ' Rows.Delete marks a loaded row as Deleted rather than dropping it; the AcceptChanges
            ' call after the loop removes the marked rows for good before ReIndex renumbers the
            ' rest.
            If obj.Selected Then

                'pull out the rows
                ' and mark them for deletion
                Me._DataTab.Rows(RecIdx).Delete()
                'remove the item from the list
                MyBase.Remove(obj)
            Else
                'Since we are deleting the items
                ' we need to reset the extent of the layer.
                Me.CalcLayerExtents(obj)
                'recalc zMin/zMax
                Me._zMin = Math.Min(obj.Value, Me._zMin)
                Me._zMax = Math.Max(obj.Value, Me._zMax)
            End If
            Dim prog As Integer
            If NumRecs > 0 Then
                prog = CInt((NumRecs - RecIdx) / NumRecs * 100)
            End If

            If prog > 1 And prog < 99 Then
                frm.ProgressBar1.Value = prog
                Application.DoEvents()
            End If

        Next

        ''Delete the rows
        Me._DataTab.AcceptChanges()

        'Reindex the rows
        Me.ReIndex()

        'close the form
        frm.Hide()
        frm.Close()
        frm = Nothing
        ' The layer is flagged dirty even when nothing was selected.
        Me._IsDirty = True
    End Sub
    ''' <summary>
    ''' Renumbers the GKT_IDX column 1-based in row order, skipping rows marked Deleted, then sets
    ''' each object's Index 0-based in list order. After the middle of three rows is deleted,
    ''' GKT_IDX reads 1, 2 and the objects read 0, 1. The column is unlocked only for the
    ''' renumbering. Both _DataTab and a GKT_IDX column must exist, or the column access throws.
    ''' </summary>
    Public Sub ReIndex()
        Dim idx As Integer

        Me._DataTab.Columns("GKT_IDX").ReadOnly = False

        'Here we renumber the ROW_ID for each row
        Dim IdxOrdinal As Integer = _
            _DataTab.Columns("GKT_IDX").Ordinal
        Dim Crow As DataRow

        idx = 1
        For Each Crow In _DataTab.Rows
            If Not Crow.RowState = DataRowState.Deleted Then
                ' A row that rejects the new value still uses up its number, so later rows keep
                ' the number that matches their position.
                Try
                    Crow(IdxOrdinal) = idx
                    idx += 1

                Catch ex As Exception
                    idx += 1
                End Try
            End If
        Next
        Me._DataTab.Columns("GKT_IDX").ReadOnly = True
        'Now we need to renumber the records
        ' inside of the class
        idx = 0
        For Each drawObj As GK_DrawingObject In Me
            drawObj.Index = idx
            idx = idx + 1
        Next
    End Sub
    ''' <summary>
    ''' Easting is passed as X and Northing as Y. Only Polygon, PolyPolygon and PolygonZ objects are
    ''' tested, and the result of the first such object that is hit is returned. A PolygonZ has no case in
    ''' GK_DrawingObject.HitTest and yields -1. The method returns -1 when the layer holds no
    ''' polygon type.
    ''' </summary>
    Public Function GetDrawingIndexFromCoord(ByVal Northing As Double, ByVal Easting As Double, ByVal DP As drawParameters) As Integer
        ' The map coordinate is turned into a screen pixel so that the objects' screen-space
        ' HitTest can be reused.
        Dim P As Point = ConvertToScreenCoord(Easting, Northing, DP)


        For Each DrawObj As GK_DrawingObject In Me
            Select Case DrawObj.ObjType
                Case Structures.DrawObjectType.Polygon, Structures.DrawObjectType.PolyPolygon, Structures.DrawObjectType.PolygonZ
                    Dim HitIdx As Integer = DrawObj.HitTest(P.X, P.Y, DP)
                    If HitIdx <> -1 Then Return HitIdx
                Case Else

            End Select
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Builds WKT text from the layer. Only a layer of exactly one Polygon yields a POLYGON string.
    ''' Its vertices are converted from UTM to geographic coordinates on a cloned array, not on the
    ''' object's own Vertices array. Numbers use the invariant culture, so the decimal separator is
    ''' always a point.
    ''' </summary>
    Public Function GetDrawingAsFODDBoundaryOpenGISWKTString() As String
        Dim strLine As String = ""
        Dim strPolys As String = ""
        Dim strPoly As String
        Dim Verts As Structures.PointZ()
        Dim CurrVert As Structures.PointZ

        If Me.Count = 1 And Me.Item(0).ObjType = Structures.DrawObjectType.Polygon Then
            'Line is "POLYGON (Vertex, vertex, vertex)
            Verts = CType(Me.Item(0).Vertices.Clone, Structures.PointZ())
            CommonFunctions.ConvertUTMtoGEO(Verts, mUTMZone)

            strPolys += "("
            For Each CurrVert In Verts
                ' The opening "(" makes the length 1, so only vertices after the first get a ", "
                ' separator: vertices (1,2) and (3,4) give "POLYGON ((1 2, 3 4))".
                If strPolys.Length > 1 Then strPolys += ", "
                strPoly = CurrVert.X.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & CurrVert.Y.ToString(System.Globalization.CultureInfo.InvariantCulture)
                strPolys += strPoly
            Next
            strPolys += ")"

            strLine = "POLYGON (" & strPolys & ")"

            Return strLine
        ElseIf Me.Count > 1 And Me.Count < 15 Then
            Dim ObjNames As New List(Of String)
            Dim IncludesPolyPolygon As Boolean = False
            Dim IsAFieldBoundary As Boolean = False

            For Each CurrDrawObj As GK_DrawingObject In Me
                If CurrDrawObj.ObjType = Structures.DrawObjectType.PolyPolygon Then
                    IncludesPolyPolygon = True
                End If
                ObjNames.Add(CurrDrawObj.ObjectName)
            Next

            If IncludesPolyPolygon Then
            End If

            Return strLine
        ElseIf Me.Count >= 15 Then
            ' Fifteen or more objects show a message and give an empty string.
            MessageBox.Show("More than 15 Polygons in a Field Boundary File? Not!!")
            Return ""
        Else
            Return ""
        End If


    End Function
    ''' <summary>
    ''' Two layers are equal when their names match without regard to case, because of Option
    ''' Compare Text; no other property is compared.
    ''' </summary>
    Public Overloads Function Equals(ByVal other As GK_DrawingLayer) As Boolean Implements IEquatable(Of GK_DrawingLayer).Equals

        If Me.LayerName = other.LayerName Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' True when the layer's bounds overlap the view of DrawParams. A layer whose bounds were never
    ''' set is left to its objects' own test.
    ''' </summary>
    Public Function IsInViewPort(ByVal DrawParams As drawParameters) As Boolean
        If _UpperLeftX = System.Double.MaxValue Then Return True
        ' Y grows upward, so the top bound UpperLeftY is compared with the view's bottom and
        ' LowerRightY with its top. Example: a layer spanning X 100..200 against a view whose
        ' grScaleLeft is 250 fails the first test and is out of view.
        Return Not (_LowerRightX < DrawParams.grScaleLeft Or _UpperLeftX > DrawParams.grScaleRight Or _UpperLeftY < DrawParams.grScaleBottom Or _LowerRightY > DrawParams.grScaleTop)
    End Function
End Class
