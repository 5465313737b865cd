' A line drawing object made of one or more parts, each part a run of vertices that begins at an
' index stored in mStartingVertIndexOfPoly. Draw splits the vertex array into those parts, draws
' each part and its label, and in edit mode rebuilds a square handle region per drawn vertex.
' MouseMove and HitTestHandle map the pointer to a handle index, kept in _VertToEdit. MoveVertice,
' DeleteVertice and InsertVertice then treat that handle index as a vertex index and redraw. The
' convert methods move the coordinates between UTM and geographic form.
Imports RalbeFen.DrawingObjects
Imports GK_GDAL
Imports RalbeFen.CommonFunctions
Imports Google.KML.Office

<Serializable()> _
Public Class GK_PolyLine
    Inherits GK_DrawingObject
    Implements ICloneable
    Private mLineLength As Double
    ''' <summary>
    ''' Number of graphic objects in this polyline object.
    ''' This would be 1 for polylines that have no multisegment lines, but may be
    ''' greater than 1 for polyfiles that have multisegment lines.
    ''' </summary>
    Private mObjectCount As Int32

    ''' <summary>
    ''' For polylines whose vertices are split via a multi-segment command or have enclaves
    ''' (i.e. an outer ring and 1 or more enclosed rings) this gives the index of the starting vertex of each line segment/ring.
    ''' </summary>
    Private mStartingVertIndexOfPoly() As Int32

    Private mCenterPoint As PointZ

    Public Sub New()
    End Sub
    Private _MovingVertice As Boolean

    ''' <summary>
    ''' Index of the handle last hit by HitTestHandle, used as a vertex index by the edit methods;
    ''' -1 means no vertex is chosen, and every edit method then does nothing.
    ''' </summary>
    Private _VertToEdit As Integer
    Public ReadOnly Property VertToEdit As Integer
        Get
            Return _VertToEdit
        End Get
    End Property

    Private _Editing As Boolean
    Public Property Editing As Boolean
        Get
            Return _Editing
        End Get
        Set(ByVal value As Boolean)
            _Editing = value
        End Set
    End Property
    ''' <summary>
    ''' One 6 by 6 pixel region per vertex, centred on its screen point, added in drawing order;
    ''' only built while Editing is on.
    ''' </summary>
    Private _EditHandles As Generic.List(Of Region)

    Public Property MovingVertice As Boolean
        Get
            Return _MovingVertice
        End Get
        Set(ByVal value As Boolean)
            _MovingVertice = value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the vertex array without the chosen vertex, then shifts down each part start above
    ''' it. Example: starts {0,4}, delete vertex 2 gives {0,3}. Deleting vertex 4 leaves start 4, so
    ''' that part now begins at the old vertex 5.
    ''' </summary>
    Public Sub DeleteVertice(ByVal DP As drawParameters)
        Dim i As Int32
        Dim TempList As New Generic.List(Of PointZ)
        If _VertToEdit <> -1 Then
            i = 0
            For Each vert In Vertices
                If i <> _VertToEdit Then
                    TempList.Add(vert)
                End If
                i += 1
            Next
            For j As Int32 = 0 To mStartingVertIndexOfPoly.GetUpperBound(0)
                If mStartingVertIndexOfPoly(j) > _VertToEdit Then mStartingVertIndexOfPoly(j) -= 1
            Next
            Vertices = TempList.ToArray
            Draw(DP)
        End If
    End Sub

    ''' <summary>
    ''' Puts a copy of the chosen vertex straight after it, so the line shape does not change until
    ''' the copy is moved. Starts above the chosen index shift up. Example: starts {0,4}, insert at
    ''' 3 gives {0,5}. Insert at 4 leaves start 4, so the copy joins the second part.
    ''' </summary>
    Public Sub InsertVertice(ByVal DP As drawParameters)
        Dim TempList As New Generic.List(Of PointZ)
        If _VertToEdit <> -1 Then
            For Each vert In Vertices
                TempList.Add(vert)
            Next
            TempList.Insert(_VertToEdit + 1, TempList.Item(_VertToEdit))
            For j As Int32 = 0 To mStartingVertIndexOfPoly.GetUpperBound(0)
                If mStartingVertIndexOfPoly(j) > _VertToEdit Then mStartingVertIndexOfPoly(j) += 1
            Next
            Vertices = TempList.ToArray
            Draw(DP)
        End If
    End Sub

    ''' <summary>
    ''' The move runs before the hit test, so the test uses the handles that Draw rebuilt at the
    ''' vertex's new place. The return value is the handle index under the pointer, or -1.
    ''' </summary>
    Public Function MouseMove(ByVal X As Integer, ByVal Y As Integer, ByVal DP As drawParameters) As Integer
        Dim OnHandle As Integer
        If MovingVertice = True Then
            MoveVertice(X, Y, DP)
        End If
        OnHandle = HitTestHandle(X, Y)
        If OnHandle < 0 Then
            Cursor.Current = System.Windows.Forms.Cursors.Default
            Return OnHandle
        Else 'onhandle 
            Cursor.Current = System.Windows.Forms.Cursors.SizeAll
            Return OnHandle
        End If
    End Function

    ''' <summary>
    ''' Region.IsVisible with a 2 by 2 pixel box around the pointer is true when the box touches the
    ''' handle, and the first handle in drawing order wins. Outside edit mode the result is always
    ''' -1.
    ''' </summary>
    Public Function HitTestHandle(ByVal X As Integer, ByVal Y As Integer) As Integer
        Dim i As Integer = 0
        If _Editing Then
            For Each handle In _EditHandles
                If _EditHandles(i).IsVisible(New Rectangle(X - 1, Y - 1, 2, 2)) Then
                    _VertToEdit = i
                    Return i
                End If
                i += 1
            Next
        End If
        _VertToEdit = -1
        Return -1
    End Function
    ''' <summary>
    ''' Turns pixels into map units by dividing by the MetersPerGraphicsPix factors. X is added to
    ''' the left edge. Y is taken from the top edge because screen Y grows downward. Example:
    ''' grScaleLeft 1000, factor 2, X 50 gives 1025.
    ''' </summary>
    Public Sub MoveVertice(ByVal X As Integer, ByVal Y As Integer, ByVal DP As drawParameters)
        If _VertToEdit = -1 Then Exit Sub
        Dim newX As Double
        Dim newY As Double
        newX = DP.grScaleLeft + (X / DP.MetersPerGraphicsPixX)
        newY = DP.grScaleTop - (Y / DP.MetersPerGraphicsPixY)
        Vertices(_VertToEdit).X = newX
        Vertices(_VertToEdit).Y = newY
        Draw(DP)
    End Sub

    ''' <summary>
    ''' Midpoint of the bounding box, worked out again on each read. Example: upper left (0,10) and
    ''' lower right (4,2) give (2,6).
    ''' </summary>
    Public ReadOnly Property CenterPoint() As PointZ
        Get
            mCenterPoint.X = Me.UpperLeftX + (Me.LowerRightX - Me.UpperLeftX) / 2
            mCenterPoint.Y = Me.LowerRightY + (Me.UpperLeftY - Me.LowerRightY) / 2
            Return mCenterPoint
        End Get
    End Property
    Public Property ObjectCount() As Integer
        Get
            Return MyClass.mObjectCount
        End Get
        Set(ByVal Value As Int32)
            mObjectCount = Value
        End Set
    End Property

    ''' <summary>
    ''' Worked out again from the whole vertex array on every read, so it follows edits without a
    ''' refresh.
    ''' </summary>
    Public ReadOnly Property LineLength() As Double
        Get
            mLineLength = CalcSegmentLength(Vertices)
            Return mLineLength
        End Get
    End Property
    Public Property StartingVertIndexOfPoly() As Int32()
        Get
            Return mStartingVertIndexOfPoly
        End Get
        Set(ByVal Value() As Int32)
            mStartingVertIndexOfPoly = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes the same array as StartingVertIndexOfPoly.
    ''' </summary>
    Public Property LoadNumPointsPerPoly() As Int32()
        Get
            Return MyClass.mStartingVertIndexOfPoly
        End Get
        Set(ByVal Value() As Int32)
            mStartingVertIndexOfPoly = Value
        End Set
    End Property
    Public Sub ThinPoints()
    End Sub

    ''' <summary>
    ''' Needs mStartingVertIndexOfPoly to be ascending and inside the vertex array, because each
    ''' part runs from its start up to the next start, or up to the last vertex.
    ''' </summary>
    Public Overrides Sub Draw(ByVal DrawParam As drawParameters)


        Dim PolyLineIndex As Int32
        Dim CurrSegmentVerts() As PointZ
        Dim CurrSegmentScrnCoord() As System.Drawing.Point
        Dim SegmentCount As Int32
        Dim VertexCount As Int32
        Dim NumVertsInPoly As Int32
        Dim labelStartingDist As Single
        Dim MyPen As Pen
        If Me.Selected Then
            MyPen = New Pen(SelectionColor, PenWidth)
        Else
            MyPen = New Pen(LineColor, PenWidth)
        End If
        ' Both values are upper bounds, not counts, so the loop below runs once per stored start.
        SegmentCount = mStartingVertIndexOfPoly.GetUpperBound(0)
        VertexCount = Vertices.GetUpperBound(0)
        mLineLength = 0
        If Editing Then
            'reset editing handles
            If _EditHandles IsNot Nothing Then
                For Each oldReg In _EditHandles
                    oldReg.Dispose()
                Next
            End If
            _EditHandles = New Generic.List(Of Region)
        End If
        For PolyLineIndex = 0 To SegmentCount
            'loop thru each segment of the multisegment line.  there's actually only
            'one iteration of this loop for "single-segment" lines
            If PolyLineIndex < SegmentCount Then
                NumVertsInPoly = mStartingVertIndexOfPoly(PolyLineIndex + 1) - mStartingVertIndexOfPoly(PolyLineIndex)
            Else
                NumVertsInPoly = VertexCount - mStartingVertIndexOfPoly(PolyLineIndex) + 1
            End If
            ReDim CurrSegmentVerts(NumVertsInPoly - 1)
            Array.Copy(Me.Vertices, mStartingVertIndexOfPoly(PolyLineIndex), CurrSegmentVerts, 0, NumVertsInPoly)
            With DrawParam
                'Draw the line
                If CurrSegmentVerts.GetUpperBound(0) > 0 Then
                    CurrSegmentScrnCoord = CommonFunctions.ConvertToScreenCoord(CurrSegmentVerts, DrawParam)
                    If Editing Then
                        .DestGraphics.DrawLines(MyPen, CurrSegmentScrnCoord)
                        For Each pt In CurrSegmentScrnCoord
                            'draw each vertice with an editing handle
                            Dim r As New Rectangle(pt.X - 3, pt.Y - 3, 6, 6)
                            Dim reg As New Region(r)
                            _EditHandles.Add(reg)
                            DrawParam.DestGraphics.DrawRectangle(Pens.Black, r)
                        Next
                    ElseIf CurrSegmentScrnCoord IsNot Nothing Then
                        .DestGraphics.DrawLines(MyPen, CurrSegmentScrnCoord)
                    End If
                ElseIf Editing AndAlso NumVertsInPoly = 1 Then
                    'a part with a single vertex still gets its editing handle
                    For Each pt In CommonFunctions.ConvertToScreenCoord(CurrSegmentVerts, DrawParam)
                        Dim r As New Rectangle(pt.X - 3, pt.Y - 3, 6, 6)
                        _EditHandles.Add(New Region(r))
                        DrawParam.DestGraphics.DrawRectangle(Pens.Black, r)
                    Next
                End If

                'This code is for drawing text along the side of a line instead of just placing a label in the center
                labelStartingDist = LineLength / 2
                Dim DistanceSoFar As Single
                Dim count As Integer


                If Not Me.Vertices Is Nothing Then
                    If Vertices.Count = 2 Then
                        Label.LabelPoint = MidLine(Vertices(0), Vertices(1))
                        Label.LabelHeading = CalcBearingUTMCoord(Vertices(0).X, Vertices(0).Y, Vertices(1).X, Vertices(1).Y)
                    Else
                        DistanceSoFar = 0.0
                        count = 0
                        ' Adds segment lengths until half the length is reached. Example: segments
                        ' 3, 4 and 5 with half length 6 stop after 3 + 4 = 7, with count 2, so the
                        ' label sits on the segment from vertex 1 to vertex 2.
                        While DistanceSoFar < labelStartingDist
                            DistanceSoFar = DistanceSoFar + DistancePythag(Vertices(count), Vertices(count + 1))
                            count = count + 1
                        End While
                        If Vertices.Count > 1 Then
                            Label.LabelPoint = MidLine(Vertices(count - 1), Vertices(count))
                            Label.LabelHeading = CalcBearingUTMCoord(Vertices(count - 1).X, Vertices(count - 1).Y, Vertices(count).X, Vertices(count).Y)
                        Else
                            Label.LabelPoint = Vertices(count)
                            Label.LabelHeading = 0.0
                        End If
                    End If

                End If


                If Not Label Is Nothing AndAlso Label.Visible Then
                    Label.Draw(DrawParam, Structures.DrawObjectType.PolyLine)
                End If
            End With

            ReDim CurrSegmentScrnCoord(0) 'reset the point array so this object gets recreated on the next iteration of the loop
        Next
        MyPen.Dispose()
    End Sub
    ''' <summary>
    ''' Copies the base fields into a new object. The vertex array is cloned, but the part start
    ''' array is handed over as the same reference. Delete and insert change that array in place, so
    ''' the part starts of the original and the clone move together.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim NewPolyLine As New GK_PolyLine
        NewPolyLine.Parent = Parent
        NewPolyLine.ObjectName = ObjectName
        NewPolyLine.Selected = Selected
        NewPolyLine.ObjType = ObjType
        NewPolyLine.Index = Index
        NewPolyLine.UpperLeftX = UpperLeftX
        NewPolyLine.LowerRightY = LowerRightY
        NewPolyLine.LowerRightX = LowerRightX
        NewPolyLine.UpperLeftY = UpperLeftY
        NewPolyLine.LineColor = LineColor
        NewPolyLine.FillColor = FillColor
        NewPolyLine.PenWidth = PenWidth
        NewPolyLine.Value = Value
        NewPolyLine.Vertices = Vertices.Clone
        NewPolyLine.FillPolys = MyClass.FillPolys
        NewPolyLine.PenWidth = PenWidth
        NewPolyLine.Label = Label
        NewPolyLine.mObjectCount = Me.ObjectCount
        NewPolyLine.StartingVertIndexOfPoly = Me.StartingVertIndexOfPoly
        Return NewPolyLine
    End Function
    ''' <summary>
    ''' Passes each X/Y pair to ConvertUTMtoGEO with the given zone: the vertices, the stored
    ''' centre, both bounding corners and the label point. CenterPoint later rebuilds the centre
    ''' from the corners.
    ''' </summary>
    Public Sub ConvertToLatLon(ByVal UTMZone As Int32)
        Dim Verts() As PointZ = Vertices
        For i As Integer = 0 To Verts.GetUpperBound(0)
            ConvertUTMtoGEO(Verts(i).X, Verts(i).Y, UTMZone)
        Next
        ConvertUTMtoGEO(mCenterPoint.X, mCenterPoint.Y, UTMZone)
        ConvertUTMtoGEO(LowerRightX, LowerRightY, UTMZone)
        ConvertUTMtoGEO(UpperLeftX, UpperLeftY, UTMZone)
        ConvertUTMtoGEO(Label.LabelPoint.X, Label.LabelPoint.Y, UTMZone)
    End Sub
    ''' <summary>
    ''' Runs the same pairs as ConvertToLatLon, through ConvertGeotoUTM.
    ''' </summary>
    Public Sub ConvertToUTM(ByVal UTMZone As Int32)
        Dim Verts() As PointZ = Vertices
        For i As Integer = 0 To Verts.GetUpperBound(0)
            ConvertGeotoUTM(Verts(i).X, Verts(i).Y, UTMZone)
        Next
        ConvertGeotoUTM(mCenterPoint.X, mCenterPoint.Y, UTMZone)
        ConvertGeotoUTM(LowerRightX, LowerRightY, UTMZone)
        ConvertGeotoUTM(UpperLeftX, UpperLeftY, UTMZone)
        ConvertGeotoUTM(Label.LabelPoint.X, Label.LabelPoint.Y, UTMZone)
    End Sub
End Class
