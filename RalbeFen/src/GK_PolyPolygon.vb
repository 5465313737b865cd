' Represents a shape made of several rings stored end to end in one flat vertex array, with a
' second array giving the index where each ring starts. Most methods walk that start array the
' same way. Each ring's length is the gap to the next start, and the last ring runs to the end of
' the vertex array. The sign of each ring's computed area marks it as an island (negative) or an
' exterior ring (zero or above). Those scans also rewrite the shared _Island and _Area fields, so
' both reflect whichever scan ran last. Draw renders the rings and, in edit mode, builds the
' vertex handles that HitTestHandle, MouseMove and MoveVertice use to drag a vertex, while the
' explode methods split the rings into separate polygons.
Option Explicit On

Imports Microsoft.Win32
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.Collections
Imports MyMapCrtl
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.Runtime.Serialization.Formatters.Binary
Imports OSGeo.OSR
<Serializable()> Partial Public Class GK_PolyPolygon
    Inherits GK_DrawingObject
    Implements ICloneable
    ''' <summary>
    ''' polygon area.
    ''' </summary>
    Private _Area As Double
    ''' <summary>
    ''' polygon circumference
    ''' </summary>
    Private _Circumference As Double
    ''' <summary>
    ''' poly poly  object count
    ''' </summary>
    Private _ObjectCount As Integer
    ''' <summary>
    ''' an array of integers of the starting vertici index for each polygon in the polypoly poly
    ''' </summary>
    Private _StartingVertIndexOfPoly As Integer()
    ''' <summary>
    ''' an array of boolian values for each poly in poly poly, 
    ''' if member i is true than poly is island or false it is exterior.
    ''' </summary>
    Private _Island As Boolean()
    ''' <summary>
    ''' island brush color.
    ''' </summary>
    Private _IslandBrushColor As Color
    ''' <summary>
    ''' Center Point
    ''' </summary>
    Private _CenterPoint As Structures.PointZ
    ''' <summary>
    ''' Centroid Point
    ''' </summary>
    Private _Centroid As Structures.PointZ
    ''' <summary>
    ''' indictes that vectex moving is in progress
    ''' </summary>
    Private _MovingVertice As Boolean
    ''' <summary>
    '''  vertic number to move
    ''' </summary>
    Private _VertToEdit As Integer
    ''' <summary>
    ''' editing
    ''' </summary>
    Private _Editing As Boolean
    ''' <summary>
    ''' private vetices class
    ''' </summary>
    Private _Vertices() As Point
    ''' <summary>
    ''' edit handles
    ''' </summary>
    Private _EditHandles As List(Of Region)

    ''' <summary>
    ''' Creates an empty object whose ring start and island arrays stay Nothing until assigned;
    ''' every ring scan reads the start array, so it must be set before Draw, the ring getters,
    ''' GetRegion or the explode methods run.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Index into the vertex array of the handle last hit by HitTestHandle, or -1 when none was
    ''' hit; MoveVertice does nothing while it is -1.
    ''' </summary>
    ReadOnly Property VertToEdit() As Integer
        Get
            Return _VertToEdit
        End Get

    End Property
    ''' <summary>
    ''' When true, Draw also builds and draws a square handle around each vertex, and HitTestHandle
    ''' only searches handles while this is true.
    ''' </summary>
    Property Editing() As Boolean
        Get
            Return _Editing
        End Get
        Set(ByVal Value As Boolean)
            _Editing = Value
        End Set
    End Property
    ''' <summary>
    ''' Set by the caller while a vertex drag is in progress; MouseMove moves the selected vertex on
    ''' each call only while it is true.
    ''' </summary>
    Property MovingVertice() As Boolean
        Get
            Return _MovingVertice
        End Get
        Set(ByVal Value As Boolean)
            _MovingVertice = Value
        End Set
    End Property
    ''' <summary>
    ''' Drags first, then hit tests. When a drag is active, the vertex chosen by the previous hit
    ''' test is moved to the pointer and redrawn, which rebuilds the handles at the new position.
    ''' Only then is the pointer tested against those handles to pick the cursor. Returns the hit
    ''' handle index or -1.
    ''' </summary>
    Public Function MouseMove(ByVal X As Integer, ByVal Y As Integer, ByVal DP As drawParameters) As Integer
        Dim hitHandle As Integer
        If Me._MovingVertice = True Then Me.MoveVertice(X, Y, DP)

        hitHandle = Me.HitTestHandle(X, Y)

        If hitHandle >= 0 Then
            System.Windows.Forms.Cursor.Current = Cursors.SizeAll
        Else
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End If

        Return hitHandle
    End Function
    'this function returns the index of the vertices that were clicked on
    'if no verticies were clicked on it returns -1
    Public Function HitTestHandle(ByVal X As Integer, ByVal Y As Integer) As Integer
        ' Handles are searched in list order with a 2 by 2 pixel box starting one pixel up and
        ' left of the pointer. The first handle that box touches wins, so with overlapping handles
        ' the lower vertex index is returned. The list is filled by Draw in edit mode, so Draw
        ' must have run with Editing set before this is called.
        Dim counter As Integer = 0

        If Me._Editing = True Then

            For Each handle As Region In Me._EditHandles

                If Me._EditHandles(counter).IsVisible(New Rectangle(X - 1, Y - 1, 2, 2)) Then
                    Me._VertToEdit = counter
                    Return counter
                End If
                counter += 1
            Next
        End If
        ' A miss, or not editing, clears the selection so a later MoveVertice does nothing.
        Me._VertToEdit = -1
        Return -1

    End Function
    Public Sub MoveVertice(ByVal X As Integer, ByVal Y As Integer, ByVal DP As drawParameters)
        Dim X_Coord As Double
        Dim Y_Coord As Double

        If Me._VertToEdit = -1 Then Exit Sub
        ' Converts the pixel position to map coordinates measured from the view's left and top
        ' edges; Y is subtracted because screen rows grow downward while map Y grows upward.
        ' Example: grScaleLeft 1000, X 50 and MetersPerGraphicsPixX 2 give 1025; grScaleTop 500, Y
        ' 40 and MetersPerGraphicsPixY 2 give 480.
        X_Coord = DP.grScaleLeft + X / DP.MetersPerGraphicsPixX
        Y_Coord = DP.grScaleTop - Y / DP.MetersPerGraphicsPixY

        ' The array element is written directly, so the change lands in the stored vertices; only
        ' X and Y of that one vertex change, and the extent fields are left as they were.
        Me.Vertices(Me._VertToEdit).X = X_Coord
        Me.Vertices(Me._VertToEdit).Y = Y_Coord
        ' Redrawing also rebuilds the edit handles, so the next HitTestHandle sees the vertex at
        ' its new spot.
        Me.Draw(DP)

    End Sub
    Public ReadOnly Property CenterPoint() As Structures.PointZ
        Get
            ' Midpoint of the bounding box, recomputed on every read from the extent fields and
            ' kept in _CenterPoint, which Draw reads for the label. Example: UpperLeftX 10,
            ' LowerRightX 30, LowerRightY 5 and UpperLeftY 25 give (20, 15).
            Me._CenterPoint.X = UpperLeftX + (Me.LowerRightX - Me.UpperLeftX) / 2
            Me._CenterPoint.Y = Me.LowerRightY + (Me.UpperLeftY - Me.LowerRightY) / 2

            Return Me._CenterPoint
        End Get

    End Property
    Public ReadOnly Property Centroid() As Structures.PointZ
        Get
            ' Returns the value last stored; only the Area getter and the coordinate conversions
            ' update it, so read Area first to get a current centroid.
            Return Me._Centroid
        End Get
    End Property
    Public Property IslandBrushColor() As Color
        Get
            Return Me._IslandBrushColor
        End Get
        Set(ByVal value As Color)
            Me._IslandBrushColor = value
        End Set
    End Property
    Public ReadOnly Property Circumference() As Double
        Get
            ' Measures the whole flat vertex array in one call, so all rings are treated as one
            ' path in array order.
            Me._Circumference = CommonFunctions.CalcSegmentLength(Me.Vertices())
            Return Me._Circumference
        End Get
    End Property
    Public ReadOnly Property Area() As Double
        Get
            Dim CentroidPoint As Structures.PointZ
            ' Area and centroid come from one call that takes the ring start indexes; the centroid
            ' comes back through the out argument and is copied into _Centroid, which is why
            ' reading Area refreshes Centroid.
            Me._Area = CommonFunctions.CalcPolyPolygonArea(Me.Vertices, Me._StartingVertIndexOfPoly, CentroidPoint)
            Me._Centroid.X = CentroidPoint.X
            Me._Centroid.Y = CentroidPoint.Y

            Return Me._Area
        End Get
    End Property
    Public Property ObjectCount() As Integer
        Get
            Return Me._ObjectCount
        End Get
        Set(ByVal Value As Integer)
            Me._ObjectCount = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes the ring start index at Index, not a point count; an Index outside the
    ''' start array throws.
    ''' </summary>
    Default Public Property PointsPerPoly(ByVal Index As Integer) As Integer
        Get
            Return Me._StartingVertIndexOfPoly(Index)
        End Get
        Set(ByVal Value As Integer)
            Me._StartingVertIndexOfPoly(Index) = Value
        End Set
    End Property
    ''' <summary>
    ''' Hands out and takes in the start index array itself, not a copy, so changes through either
    ''' reference affect this object. Entries must ascend, and each ring runs from its start to one
    ''' before the next start.
    ''' </summary>
    Public Property NumPointsPerPoly() As Integer()
        Get
            Return Me._StartingVertIndexOfPoly
        End Get
        Set(ByVal Value As Integer())
            Me._StartingVertIndexOfPoly = Value
        End Set
    End Property
    ''' <summary>
    ''' Exposes the island flag array by reference. Draw, the ring getters and GetRegion each
    ''' replace it with a freshly computed array, so values set here last only until the next scan.
    ''' </summary>
    Public Property LoadIslands() As Boolean()
        Get
            Return Me._Island
        End Get
        Set(ByVal Value As Boolean())
            Me._Island = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads or writes one island flag; the array must exist, either set through LoadIslands or
    ''' created by a scan, and Index must be within it.
    ''' </summary>
    Public Property Island(ByVal Index As Integer) As Boolean
        Get
            Return Me._Island(Index)
        End Get
        Set(ByVal Value As Boolean)
            Me._Island(Index) = Value
        End Set
    End Property
    ''' <summary>
    ''' Builds a separate layer with a new empty table holding every exterior ring followed by every
    ''' island ring as independent closed polygons. No attribute rows are added, and this object
    ''' changes only in the island and area fields that the two scans rewrite.
    ''' </summary>
    Public Function Explode() As GK_DrawingLayer
        Dim TempLyr As New GK_DrawingLayer
        Dim Polys As List(Of GK_Polygon) = Me.GetExteriorPolysFromPolyPolygon()
        Dim InteriorPolys As List(Of GK_Polygon) = Me.GetInteriorPolysFromPolyPolygon()

        TempLyr.LayerDataTable = New DataTable
        For Each Poly As GK_Polygon In Polys
            'Set Poly as single layer to be returned
            TempLyr.Add(Poly)
        Next
        For Each InteriorPoly As GK_Polygon In InteriorPolys
            'Set Poly as single layer to be returned
            TempLyr.Add(InteriorPoly)
        Next
        Return TempLyr
    End Function

    ''' <summary>
    ''' Needs a row at Me.Index; the columns GKT_IDX, GKT_Area and GKT_Length are added to the
    ''' layer table where missing. The multi-ring object's own row stays in place; each ring gets a
    ''' copy of its attribute values.
    ''' </summary>
    Public Sub ExplodeToCurrentLayer(ByVal ParentLayer As GK_DrawingLayer)
        Dim Polys As List(Of GK_Polygon) = Me.GetExteriorPolysFromPolyPolygon()
        Dim InteriorPolys As List(Of GK_Polygon) = Me.GetInteriorPolysFromPolyPolygon()
        ' The source row is found by this object's Index, so the object's position in the layer
        ' must match its table row.
        Dim ParentLayerPolyPolyDataRow As DataRow = ParentLayer.LayerDataTable.Rows(Me.Index)
        ' A layer made by AddDrawingLayer starts without the columns a loaded shapefile has.
        For Each ColName As String In {"GKT_IDX", "GKT_Area", "GKT_Length"}
            ' Columns are added before any NewRow call, so each new row is created with them and
            ' the Item writes below cannot fail for a missing column.
            If Not ParentLayer.LayerDataTable.Columns.Contains(ColName) Then ParentLayer.LayerDataTable.Columns.Add(ColName, If(ColName = "GKT_IDX", GetType(Integer), GetType(Double)))
        Next
        For Each Poly As GK_Polygon In Polys
            Dim NewRow As DataRow = ParentLayer.LayerDataTable.NewRow
            Poly.LineColor = Me.LineColor
            Poly.PenWidth = Me.PenWidth
            ParentLayer.Add(Poly)

            ' Copy the data from the PolyPoly row to the exterior polygons
            NewRow.ItemArray = ParentLayerPolyPolyDataRow.ItemArray
            ' The ItemArray is copied first, so only the three derived columns differ from the
            ' source row. The index is read before the row is added, giving the row's 1-based
            ' position: with 4 rows the new row gets 5.
            NewRow.Item("GKT_IDX") = ParentLayer.LayerDataTable.Rows.Count + 1
            ' Abs makes the stored area positive for both ring kinds; the value is converted from
            ' square meters to the current area unit and rounded to one decimal.
            NewRow.Item("GKT_Area") = Math.Round(CommonFunctions.UOMConvert.ConvertArea(Math.Abs(CommonFunctions.CalcPolygonArea(Poly.Vertices, Poly.Centroid)), UOM.AreaMeasureUnit.SquareMeters, CommonFunctions.mAreaMeasureUnit), 1)
            ' Perimeter of the closed ring, converted from meters to the current linear unit and
            ' rounded to one decimal.
            NewRow.Item("GKT_Length") = Math.Round(CommonFunctions.UOMConvert.ConvertLinear(CommonFunctions.CalcSegmentLength(Poly.Vertices), UOM.LinearMeasureUnit.Meter, CommonFunctions.mLinearMeasureUnit), 1)

            ParentLayer.LayerDataTable.Rows.Add(NewRow)
        Next
        ' Island rings are appended after all exterior rings, each with the same attribute copy
        ' and derived columns.
        For Each InteriorPoly As GK_Polygon In InteriorPolys
            Dim NewRow As DataRow = ParentLayer.LayerDataTable.NewRow
            InteriorPoly.LineColor = Me.LineColor
            InteriorPoly.PenWidth = Me.PenWidth
            ParentLayer.Add(InteriorPoly)

            ' Copy the data from the PolyPoly row to the interior polygons
            NewRow.ItemArray = ParentLayerPolyPolyDataRow.ItemArray
            NewRow.Item("GKT_IDX") = ParentLayer.LayerDataTable.Rows.Count + 1
            NewRow.Item("GKT_Area") = Math.Round(CommonFunctions.UOMConvert.ConvertArea(Math.Abs(CommonFunctions.CalcPolygonArea(InteriorPoly.Vertices, InteriorPoly.Centroid)), UOM.AreaMeasureUnit.SquareMeters, CommonFunctions.mAreaMeasureUnit), 1)
            NewRow.Item("GKT_Length") = Math.Round(CommonFunctions.UOMConvert.ConvertLinear(CommonFunctions.CalcSegmentLength(InteriorPoly.Vertices), UOM.LinearMeasureUnit.Meter, CommonFunctions.mLinearMeasureUnit), 1)

            ParentLayer.LayerDataTable.Rows.Add(NewRow)
        Next

    End Sub

    ''' <summary>
    ''' Renders all rings in one call using per-ring vertex counts, recomputes the island flags and
    ''' the signed area sum, places the label and, in edit mode, rebuilds the vertex handles.
    ''' </summary>
    Public Overrides Sub Draw(ByVal DrawParam As drawParameters)
        ' This is used when drawing the polygon
        Dim Label As New Structures.PointZ
        Dim Value_ As Double
        Dim LastIntendedPolyIdx As Integer
        Dim LastObjIdx As Integer
        Dim CenterPoint As Structures.PointZ
        Dim AreaCentroid As Structures.PointZ
        Dim Line As Structures.PointZ()
        Dim ScrnVert As Point()
        Dim NumPointsInPoly As Integer
        Dim ExtG As New drwExtGraphics(DrawParam.DestGraphics)
        Dim FillBrush As Brush
        Dim DrawPen As Pen
        Dim OldFill As Boolean
        ' Selection temporarily forces filling, using a hatch in the selection color over a fully
        ' transparent background; the saved flag is restored at the end, so selection does not
        ' change the stored fill setting.
        OldFill = Me.FillPolys
        If Me.Selected = True Then
            Me.FillPolys = True
            DrawPen = New Pen(CommonFunctions.SelectionColor, Me.PenWidth)
            FillBrush = New Drawing2D.HatchBrush(CommonFunctions.SelectionFillStyle, CommonFunctions.SelectionColor, Color.FromArgb(0, 0, 0, 0))
        Else
            DrawPen = New Pen(Me.LineColor, Me.PenWidth)
            FillBrush = New SolidBrush(Me.FillColor)
        End If
        ' Call the method to calulate the area of the polypoly
        Me._Area = CommonFunctions.CalcPolygonArea(Me.Vertices(), AreaCentroid)
        ' Refreshes _CenterPoint from the bounds, which the label placement below reads.
        CenterPoint = Me.CenterPoint
        LastIntendedPolyIdx = Me._StartingVertIndexOfPoly.GetUpperBound(0)
        LastObjIdx = Me.Vertices.GetUpperBound(0)
        Me._Area = 0
        ' This is dimmed each time since each polygon can be different
        Me._Island = New Boolean(LastIntendedPolyIdx) {}
        ' This is dimmed each time since each polygon can be different
        Dim NumOfVertPerPoly() As Integer = New Integer(LastIntendedPolyIdx) {}
        ' Each ring's vertex count is the distance to the next start, and the last ring ends at
        ' the last vertex. Example: starts {0, 5, 9} with 13 vertices give counts 5, 4 and 4.
        For ObjIdx As Integer = 0 To LastIntendedPolyIdx

            If ObjIdx = LastIntendedPolyIdx Then
                NumPointsInPoly = LastObjIdx - Me._StartingVertIndexOfPoly(ObjIdx) + 1
                NumOfVertPerPoly(ObjIdx) = NumPointsInPoly
            Else
                NumPointsInPoly = Me._StartingVertIndexOfPoly(ObjIdx + 1) - Me._StartingVertIndexOfPoly(ObjIdx)
                NumOfVertPerPoly(ObjIdx) = NumPointsInPoly
            End If

            ReDim Line(NumPointsInPoly - 1)


            Array.Copy(Me.Vertices(), _StartingVertIndexOfPoly(ObjIdx), Line, 0, NumPointsInPoly)
            ' Calc the area of this poly
            Value_ = CommonFunctions.CalcPolygonArea(Line, CenterPoint)
            ' A negative signed area marks an island; zero or positive counts as exterior.
            If Value_ < 0 Then
                Me._Island(ObjIdx) = True

            Else
                Me._Island(ObjIdx) = False

                ' The label choice follows the running area sum. While nothing has been summed
                ' yet, the box center is used; otherwise the stored centroid is used. Example:
                ' areas 100, -20 and 50 put the label at the center for ring 0 and then at the
                ' centroid for ring 2, which is the final position.
                If Me._Area = 0 Then
                    Label.X = Me._CenterPoint.X
                    Label.Y = Me._CenterPoint.Y
                Else

                    Label.X = Me._Centroid.X
                    Label.Y = Me._Centroid.Y
                End If
                'Set the new labeling data.
                Me.Label.LabelPoint = Label

            End If

            ' After the loop, _Area is the sum of the signed ring areas, so areas of 100, -20 and
            ' 50 leave 130.
            Me._Area += Value_
            Value_ = 0

            ' Create local copy of ScrnVert created for each poly
            ReDim ScrnVert(0)
        Next


        ' define needed parameters

        ScrnVert = CommonFunctions.ConvertToScreenCoord(Me.Vertices(), DrawParam)
        ' Both branches draw the rings the same way from the whole screen array and the per-ring
        ' counts; edit mode then adds the handles.
        If Me._Editing = False Then
            If Me.FillPolys = True Then
                ExtG.FillPolyPolygon(DrawPen, FillBrush, ScrnVert, NumOfVertPerPoly)

            Else
                ExtG.DrawPolyPolygon(DrawPen, ScrnVert, NumOfVertPerPoly)
            End If

        Else
            If Me.FillPolys = True Then
                ExtG.FillPolyPolygon(DrawPen, FillBrush, ScrnVert, NumOfVertPerPoly)
            Else
                ExtG.DrawPolyPolygon(DrawPen, ScrnVert, NumOfVertPerPoly)
            End If

            ' Old handle regions are disposed before the list is replaced, so their graphics
            ' resources are released on every redraw.
            If Me._EditHandles IsNot Nothing Then
                For Each oldHandle As Region In Me._EditHandles
                    oldHandle.Dispose()
                Next
            End If
            Me._EditHandles = New List(Of Region)
            ' One 6 by 6 pixel square is centered on each screen vertex, so a handle's list
            ' position equals its vertex index for HitTestHandle and MoveVertice.
            For Each vertex As Point In ScrnVert

                Dim handle As New Rectangle(vertex.X - 3, vertex.Y - 3, 6, 6)
                Dim handleRegion As New System.Drawing.Region(handle)
                Me._EditHandles.Add(handleRegion)
                DrawParam.DestGraphics.DrawRectangle(Pens.Black, handle)
            Next
        End If
        If Me.Label.Visible Then

            Me.Label.Draw(DrawParam, Structures.DrawObjectType.PolyPolygon)
        End If

        Me.FillPolys = OldFill
        ' Pen and brush are created on every call and disposed here.
        DrawPen.Dispose()
        FillBrush.Dispose()

    End Sub
    ''' <summary>
    ''' Gives the same list as the parameterless overload, and also recomputes the island flags and
    ''' _Area as a side effect.
    ''' </summary>
    Public Function GetExteriorPolysFromPolyPolygon(ByVal DrawParam As drawParameters) As List(Of GK_Polygon)
        Dim Value_ As Double
        Dim LastIntendedPolyIdx As Integer
        Dim LastObjIdx As Integer
        Dim CenterPoint As Structures.PointZ
        Dim Line As Structures.PointZ()
        Dim ScrnVert As Point()
        Dim NumPointsInPoly As Integer
        Dim ExtG As New drwExtGraphics(DrawParam.DestGraphics)
        Dim GK_Polyg As GK_Polygon
        Dim PolygList As New List(Of GK_Polygon)


        LastIntendedPolyIdx = Me._StartingVertIndexOfPoly.GetUpperBound(0)
        LastObjIdx = Me.Vertices.GetUpperBound(0)
        Me._Area = 0
        ' This is dimmed each time since each polygon can be different
        Me._Island = New Boolean(LastIntendedPolyIdx) {}
        Dim NumOfVertPerPoly(LastIntendedPolyIdx) As Integer

        For ObjIdx As Integer = 0 To LastIntendedPolyIdx

            If ObjIdx = LastIntendedPolyIdx Then
                NumPointsInPoly = LastObjIdx - Me._StartingVertIndexOfPoly(ObjIdx) + 1
                NumOfVertPerPoly(ObjIdx) = NumPointsInPoly
            Else
                NumPointsInPoly = Me._StartingVertIndexOfPoly(ObjIdx + 1) - Me._StartingVertIndexOfPoly(ObjIdx)
                NumOfVertPerPoly(ObjIdx) = NumPointsInPoly
            End If

            ReDim Line(NumPointsInPoly - 1)

            Array.Copy(Me.Vertices(), _StartingVertIndexOfPoly(ObjIdx), Line, 0, NumPointsInPoly)

            ' Calc the area of this poly
            Value_ = CommonFunctions.CalcPolygonArea(Line, CenterPoint)
            If Value_ < 0 Then
                Me._Island(ObjIdx) = True

            Else
                Me._Island(ObjIdx) = False
                GK_Polyg = Me.PolygonBuilder(Line)
                PolygList.Add(GK_Polyg)

            End If

            Me._Area += Value_
            Value_ = 0

            ' Create local copy of ScrnVert created for each poly
            ReDim ScrnVert(0)
        Next

        Return PolygList

    End Function
    ''' <summary>
    ''' Returns each exterior ring (signed area zero or above) as a closed polygon in ring order,
    ''' recomputing the island flags and the signed area sum as it goes.
    ''' </summary>
    Public Function GetExteriorPolysFromPolyPolygon() As List(Of GK_Polygon)
        Dim Value_ As Double
        Dim LastIntendedPolyIdx As Integer
        Dim LastObjIdx As Integer
        Dim CenterPoint As Structures.PointZ
        Dim Line As Structures.PointZ()
        Dim NumPointsInPoly As Integer
        Dim GK_Polyg As GK_Polygon
        Dim PolygList As New List(Of GK_Polygon)


        LastIntendedPolyIdx = Me._StartingVertIndexOfPoly.GetUpperBound(0)
        LastObjIdx = Me.Vertices.GetUpperBound(0)
        Me._Area = 0
        ' This is dimmed each time since each polygon can be different
        Me._Island = New Boolean(LastIntendedPolyIdx) {}
        Dim NumOfVertPerPoly(LastIntendedPolyIdx) As Integer

        For ObjIdx As Integer = 0 To LastIntendedPolyIdx

            If ObjIdx = LastIntendedPolyIdx Then
                NumPointsInPoly = LastObjIdx - Me._StartingVertIndexOfPoly(ObjIdx) + 1
                NumOfVertPerPoly(ObjIdx) = NumPointsInPoly
            Else
                NumPointsInPoly = Me._StartingVertIndexOfPoly(ObjIdx + 1) - Me._StartingVertIndexOfPoly(ObjIdx)
                NumOfVertPerPoly(ObjIdx) = NumPointsInPoly
            End If

            ReDim Line(NumPointsInPoly - 1)

            Array.Copy(Me.Vertices(), _StartingVertIndexOfPoly(ObjIdx), Line, 0, NumPointsInPoly)
            ' Calc the area of this poly
            Value_ = CommonFunctions.CalcPolygonArea(Line, CenterPoint)
            If Value_ < 0 Then
                Me._Island(ObjIdx) = True

            Else
                Me._Island(ObjIdx) = False
                GK_Polyg = Me.PolygonBuilder(Line)
                PolygList.Add(GK_Polyg)

            End If

            Me._Area += Value_
            Value_ = 0

            ' Create local copy of ScrnVert created for each poly
            Dim ScrnVert(0) As Point
        Next

        Return PolygList

    End Function
    ''' <summary>
    ''' Mirror of the exterior getter: returns only rings with negative area, closed and in ring
    ''' order, with the same side effects on the island flags and _Area.
    ''' </summary>
    Public Function GetInteriorPolysFromPolyPolygon() As List(Of GK_Polygon)
        Dim Value_ As Double
        Dim LastIntendedPolyIdx As Integer
        Dim LastObjIdx As Integer
        Dim CenterPoint As Structures.PointZ
        Dim Line As Structures.PointZ()
        Dim NumPointsInPoly As Integer
        Dim GK_Polyg As GK_Polygon
        Dim PolygList As New List(Of GK_Polygon)


        LastIntendedPolyIdx = Me._StartingVertIndexOfPoly.GetUpperBound(0)
        LastObjIdx = Me.Vertices.GetUpperBound(0)
        Me._Area = 0
        ' This is dimmed each time since each polygon can be different
        Me._Island = New Boolean(LastIntendedPolyIdx) {}
        Dim NumOfVertPerPoly(LastIntendedPolyIdx) As Integer

        For ObjIdx As Integer = 0 To LastIntendedPolyIdx

            If ObjIdx = LastIntendedPolyIdx Then
                NumPointsInPoly = LastObjIdx - Me._StartingVertIndexOfPoly(ObjIdx) + 1
                NumOfVertPerPoly(ObjIdx) = NumPointsInPoly
            Else
                NumPointsInPoly = Me._StartingVertIndexOfPoly(ObjIdx + 1) - Me._StartingVertIndexOfPoly(ObjIdx)
                NumOfVertPerPoly(ObjIdx) = NumPointsInPoly
            End If

            ReDim Line(NumPointsInPoly - 1)
            Array.Copy(Me.Vertices(), _StartingVertIndexOfPoly(ObjIdx), Line, 0, NumPointsInPoly)
            ' Calc the area of this poly
            Value_ = CommonFunctions.CalcPolygonArea(Line, CenterPoint)
            If Value_ < 0 Then
                Me._Island(ObjIdx) = True
                GK_Polyg = Me.PolygonBuilder(Line)
                PolygList.Add(GK_Polyg)


            Else
                Me._Island(ObjIdx) = False

            End If

            Me._Area += Value_
            Value_ = 0


            ' Create local copy of ScrnVert created for each poly
            Dim ScrnVert(0) As Point
        Next

        Return PolygList

    End Function
    ''' <summary>
    ''' Closes the ring when its first and last points differ in X or Y by appending a copy of the
    ''' first, so 4 open points become 5. ReDim Preserve makes a new array for the parameter only,
    ''' so the caller's array keeps its length. An empty array throws on the first index.
    ''' </summary>
    Private Function PolygonBuilder(ByVal PointArray() As Structures.PointZ) As GK_Polygon
        Dim GK_Polyg As New GK_Polygon
        Dim NumOfVertices As Integer = PointArray.GetLength(0)
        ' The ring is closed by appending its first point when its first and last points
        ' differ in X or Y.
        If (PointArray(0).X <> PointArray(NumOfVertices - 1).X) OrElse (PointArray(0).Y <> PointArray(NumOfVertices - 1).Y) Then
            ReDim Preserve PointArray(NumOfVertices)
            PointArray(NumOfVertices) = PointArray(0)

        End If

        ' Extents are calculated after the final vertices are set, so they include the closing
        ' point.
        GK_Polyg.Vertices = PointArray
        GK_Polyg.ObjType = Structures.DrawObjectType.Polygon
        GK_Polyg.CalcDrawingObjectExtents()
        Return GK_Polyg
    End Function

    ''' <summary>
    ''' Rasterizes each consecutive pair of screen vertices across the whole flat array, so the last
    ''' point of one ring is joined to the first point of the next. Example: 4 vertices give 3
    ''' segments. With fewer than two vertices the loop does not run and an empty list is returned.
    ''' </summary>
    Private Function GetPointsUnderPolygonRing(ByVal DrawParam As drawParameters) As ArrayList
        Dim LineNdx As Integer
        Dim ScrnVert() As Point
        Dim TempPtsInLine As ArrayList
        Dim PointsUnderRing As New ArrayList

        ScrnVert = CommonFunctions.ConvertToScreenCoord(Me.Vertices(), DrawParam)

        For LineNdx = 0 To ScrnVert.GetUpperBound(0) - 1

            TempPtsInLine = CommonFunctions.LineDDAInteger(ScrnVert(LineNdx).X, ScrnVert(LineNdx).Y, ScrnVert(LineNdx + 1).X, ScrnVert(LineNdx + 1).Y, 1, 1)

            TempPtsInLine.TrimToSize()
            PointsUnderRing.AddRange(TempPtsInLine)
        Next

        Return PointsUnderRing
    End Function
    ''' <summary>
    ''' Builds a screen region from the exterior rings only; island rings are skipped, so they cut
    ''' no holes. Also recomputes the island flags and _Area.
    ''' </summary>
    Public Function GetRegion(ByVal DrawParam As drawParameters) As Drawing.Region
        Dim Value_ As Double
        Dim LastIntendedPolyIdx As Integer
        Dim LastObjIdx As Integer
        Dim CenterPoint As Structures.PointZ
        Dim Line As Structures.PointZ()
        Dim ScrnVert() As Point
        Dim NumPointsInPoly As Integer
        Dim ExtG As New drwExtGraphics(DrawParam.DestGraphics)
        Dim GraphPath As Drawing2D.GraphicsPath
        Dim Region As Region = Nothing


        LastIntendedPolyIdx = Me._StartingVertIndexOfPoly.GetUpperBound(0)
        LastObjIdx = Me.Vertices.GetUpperBound(0)
        Me._Area = 0
        ' This is dimmed each time since each polygon can be different
        Me._Island = New Boolean(LastIntendedPolyIdx) {}
        Dim NumOfVertPerPoly(LastIntendedPolyIdx) As Integer
        GraphPath = New Drawing2D.GraphicsPath

        For ObjIdx As Integer = 0 To LastIntendedPolyIdx

            If ObjIdx = LastIntendedPolyIdx Then
                NumPointsInPoly = LastObjIdx - Me._StartingVertIndexOfPoly(ObjIdx) + 1
                NumOfVertPerPoly(ObjIdx) = NumPointsInPoly
            Else
                NumPointsInPoly = Me._StartingVertIndexOfPoly(ObjIdx + 1) - Me._StartingVertIndexOfPoly(ObjIdx)
                NumOfVertPerPoly(ObjIdx) = NumPointsInPoly
            End If

            ReDim Line(NumPointsInPoly - 1)

            Array.Copy(Me.Vertices(), _StartingVertIndexOfPoly(ObjIdx), Line, 0, NumPointsInPoly)
            ' Calc the area of this poly
            Value_ = CommonFunctions.CalcPolygonArea(Line, CenterPoint)
            If Value_ < 0 Then
                Me._Island(ObjIdx) = True


            Else
                Me._Island(ObjIdx) = False

                ' Each exterior ring is added to one path, and the region is rebuilt from the
                ' whole path after each addition while the previous region is disposed. The final
                ' region therefore covers every exterior ring. The path keeps its default
                ' alternate fill mode, so areas where exterior rings overlap drop out.
                ScrnVert = CommonFunctions.ConvertToScreenCoord(Line, DrawParam)
                GraphPath.AddPolygon(ScrnVert)
                If Region IsNot Nothing Then Region.Dispose()
                Region = New Region(GraphPath)

            End If

            Me._Area += Value_
            Value_ = 0

            Dim EmptyVert(0) As Point
        Next

        GraphPath.Dispose()
        ' Returns Nothing when no ring has an area of zero or above.
        Return Region
    End Function

    ' Clone the polygon object.
    Public Function Clone() As Object Implements ICloneable.Clone
        ' The vertex array is cloned, so editing the copy's vertices leaves this object untouched.
        ' The ring start and island arrays are assigned directly and are therefore shared with the
        ' original, and Label is assigned rather than cloned. Area, centroid, edit state and
        ' handles are not copied.
        Dim newPolyPoly As New GK_PolyPolygon
        newPolyPoly.Parent = Me.Parent
        newPolyPoly.Selected = Me.Selected
        newPolyPoly.ObjectName = Me.ObjectName
        newPolyPoly.ObjType = Me.ObjType
        newPolyPoly.Index = Me.Index
        newPolyPoly.UpperLeftX = Me.UpperLeftX
        newPolyPoly.LowerRightY = Me.LowerRightY
        newPolyPoly.LowerRightX = Me.LowerRightX
        newPolyPoly.UpperLeftY = Me.UpperLeftY
        newPolyPoly.LineColor = Me.LineColor
        newPolyPoly.FillColor = Me.FillColor
        newPolyPoly.PenWidth = Me.PenWidth
        newPolyPoly.Value = Me.Value
        newPolyPoly.Vertices = CType(Me.Vertices.Clone, Structures.PointZ())
        newPolyPoly.FillPolys = Me.FillPolys
        newPolyPoly.PenWidth = Me.PenWidth


        newPolyPoly.Label = Me.Label
        newPolyPoly._ObjectCount = Me.ObjectCount
        newPolyPoly.NumPointsPerPoly = Me._StartingVertIndexOfPoly
        newPolyPoly.LoadIslands = Me._Island
        newPolyPoly.IslandBrushColor = Me._IslandBrushColor

        Return newPolyPoly
    End Function

    ''' <summary>
    ''' A point is inside when at least one exterior ring contains it and no island ring does.
    ''' Example: a point inside an outer ring and inside one hole gives false, while one inside an
    ''' outer ring only gives true. Island rings are checked only after an exterior hit, and both
    ''' scans rewrite the island flags and _Area.
    ''' </summary>
    Public Function PointInPolygon(ByVal X As Double, ByVal Y As Double) As Boolean

        Dim VertCount As Integer = Vertices.Count
        Dim PointInPoly As Boolean
        Dim CountableRings As Integer = 0

        Dim ExteriorPolys As List(Of GK_Polygon) = Me.GetExteriorPolysFromPolyPolygon()

        For Each Poly As GK_Polygon In ExteriorPolys
            If Poly.IsPointInPolygon(X, Y) Then
                CountableRings += 1
            End If
        Next
        If CountableRings > 0 Then

            Dim InteriorPolys As List(Of GK_Polygon) = Me.GetInteriorPolysFromPolyPolygon()
            Dim ExclusionCount As Integer = 0
            For Each Rings As GK_Polygon In InteriorPolys
                If Rings.IsPointInPolygon(X, Y) Then
                    ExclusionCount += 1
                End If
            Next
            If ExclusionCount > 0 Then
                PointInPoly = False
            Else
                PointInPoly = True
            End If
        Else
            PointInPoly = False
        End If

        Return PointInPoly
    End Function
    ''' <summary>
    ''' Converts every vertex, the stored centroid, both bounding corners and the label point from
    ''' UTM in the given zone to geographic coordinates. Verts refers to the stored vertex array, so
    ''' each converted element stays in it. The label point is read into a local, converted and
    ''' written back through the property. CenterPoint needs no conversion because its getter
    ''' recomputes from the converted bounds.
    ''' </summary>
    Public Sub ConvertToLatLon(ByVal UTMZone As Int32)
        Dim Verts() As Structures.PointZ = Vertices()
        For VertIdx As Integer = 0 To Verts.GetUpperBound(0)
            CommonFunctions.ConvertUTMtoGEO(Verts(VertIdx).X, Verts(VertIdx).Y, UTMZone)
        Next
        CommonFunctions.ConvertUTMtoGEO(Me._Centroid.X, Me._Centroid.Y, UTMZone)
        CommonFunctions.ConvertUTMtoGEO(LowerRightX, LowerRightY, UTMZone)
        CommonFunctions.ConvertUTMtoGEO(UpperLeftX, UpperLeftY, UTMZone)
        Dim LabelPt As Structures.PointZ = Label.LabelPoint
        CommonFunctions.ConvertUTMtoGEO(LabelPt.X, LabelPt.Y, UTMZone)
        Label.LabelPoint = LabelPt
    End Sub
    ''' <summary>
    ''' Reverse of ConvertToLatLon, converting the same items in the same order from geographic
    ''' coordinates to UTM in the given zone.
    ''' </summary>
    Public Sub ConvertToUTM(ByVal UTMZone As Int32)
        Dim Verts() As Structures.PointZ = Vertices()
        For VertIdx As Integer = 0 To Verts.GetUpperBound(0)
            CommonFunctions.ConvertGeotoUTM(Verts(VertIdx).X, Verts(VertIdx).Y, UTMZone)
        Next
        CommonFunctions.ConvertGeotoUTM(Me._Centroid.X, Me._Centroid.Y, UTMZone)
        CommonFunctions.ConvertGeotoUTM(LowerRightX, LowerRightY, UTMZone)
        CommonFunctions.ConvertGeotoUTM(UpperLeftX, UpperLeftY, UTMZone)
        Dim LabelPt As Structures.PointZ = Label.LabelPoint
        CommonFunctions.ConvertGeotoUTM(LabelPt.X, LabelPt.Y, UTMZone)
        Label.LabelPoint = LabelPt
    End Sub

End Class
