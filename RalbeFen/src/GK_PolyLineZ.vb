''' <summary>
''' Holds several polylines in one vertex array and draws each as its own connected line.
''' StartingVertIndexOfPoly records where each part begins in Vertices. Draw slices the array with
''' it, converts each slice to pixels, draws it and draws the label once per part. Length and centre
''' are recomputed from the vertices and bounding box when read. The conversion methods pass every
''' vertex, the cached centre, the bounds and the label point to the CommonFunctions coordinate
''' routines for one UTM zone.
''' </summary>
<Serializable()> Public Class GK_PolyLineZ
    Inherits GK_DrawingObject
    Implements ICloneable
    Private mLineLength As Double
    Private mObjectCount As Integer
    ''' <summary>
    ''' Start index in Vertices of each part, ascending; a part runs up to the next start minus one,
    ''' and the last part runs to the end of Vertices.
    ''' </summary>
    Private mStartingVertIndexOfPoly() As Integer
    ''' <summary>
    ''' Cached bounding-box midpoint, refreshed only when CenterPoint is read.
    ''' </summary>
    Private mCenterPoint As Structures.PointZ
    Public Sub New()
        MyBase.New()
    End Sub
    Public ReadOnly Property CenterPoint() As Structures.PointZ
        Get
            ' Midpoint of the bounds, e.g. left 0, right 4, top 10, bottom 2 gives (2, 6).
            mCenterPoint.X = UpperLeftX + ((LowerRightX - UpperLeftX) / 2)
            mCenterPoint.Y = LowerRightY + ((UpperLeftY - LowerRightY) / 2)

            Return mCenterPoint
        End Get
    End Property

    Public Property ObjectCount() As Integer
        Get
            ObjectCount = mObjectCount
        End Get
        Set(ByVal value As Integer)
            mObjectCount = value
        End Set
    End Property

    Public Property LineLength() As Double
        Get
            ' Recomputed from the vertices on every read, so a value given to the setter lasts
            ' only until the next read.
            mLineLength = CommonFunctions.CalcSegmentLength(Me.Vertices)
            LineLength = mLineLength
        End Get
        Set(ByVal value As Double)
            mLineLength = value
        End Set
    End Property

    Public Property StartingVertIndexOfPoly() As Integer()
        Get
            Return mStartingVertIndexOfPoly
        End Get
        Set(ByVal value() As Integer)
            mStartingVertIndexOfPoly = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the same array as StartingVertIndexOfPoly.
    ''' </summary>
    Public Property LoadNumPointsPerPoly() As Integer()
        Get
            Return mStartingVertIndexOfPoly
        End Get
        Set(ByVal value() As Integer)
            mStartingVertIndexOfPoly = value
        End Set
    End Property

    Public Sub ThinPoints()

    End Sub

    Public Overrides Sub Draw(ByVal DrawParam As drawParameters)
        Dim J As Integer, I As Integer
        Dim Pen As Pen
        Dim TempPoints() As Structures.PointZ
        Dim numPntsInLine As Integer
        Dim lastLine As Integer
        Dim VertsInPix() As Point

        If Selected = True Then
            Pen = New Pen(SelectionColor, Me.PenWidth)
        Else
            Pen = New Pen(Me.LineColor, Me.PenWidth)
        End If

        ' Needs StartingVertIndexOfPoly set before drawing; an empty array draws nothing. Starts
        ' {0, 4, 7} over ten vertices give parts of 4, 3 and 3 points.
        lastLine = mStartingVertIndexOfPoly.GetUpperBound(0)
        J = Me.Vertices.GetUpperBound(0)
        mLineLength = 0
        For I = 0 To lastLine
            If I = lastLine Then
                'handle last polyline in the array
                numPntsInLine = J - mStartingVertIndexOfPoly(I) + 1
            Else
                'handle all other polylines
                numPntsInLine = mStartingVertIndexOfPoly(I + 1) - mStartingVertIndexOfPoly(I)
            End If

            ' Copies just this part so the conversion and DrawLines see only its points, and
            ' separate parts are never joined by a line.
            ReDim TempPoints(numPntsInLine - 1)
            Array.Copy(Me.Vertices, mStartingVertIndexOfPoly(I), TempPoints, 0, numPntsInLine)

            With DrawParam
                VertsInPix = ConvertToScreenCoord(TempPoints, DrawParam)
                .DestGraphics.DrawLines(Pen, VertsInPix)
                If Me.Label.Visible Then Me.Label.Draw(DrawParam, Structures.DrawObjectType.PolyLine)
            End With
            ReDim VertsInPix(0)

        Next
        Pen.Dispose()

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Initialize a new object.
        Dim objTGt As New GK_PolyLineZ

        objTGt.Parent = Me.Parent
        objTGt.ObjectName = Me.ObjectName
        objTGt.Selected = Me.Selected
        objTGt.ObjType = Me.ObjType
        objTGt.Index = Index
        objTGt.UpperLeftX = Me.UpperLeftX
        objTGt.LowerRightY = Me.LowerRightY
        objTGt.LowerRightX = Me.LowerRightX
        objTGt.UpperLeftY = Me.UpperLeftY
        objTGt.LineColor = Me.LineColor
        objTGt.FillColor = Me.FillColor
        objTGt.PenWidth = Me.PenWidth
        objTGt.Value = Me.Value
        objTGt.Vertices = Me.Vertices.Clone
        objTGt.FillPolys = Me.FillPolys
        objTGt.PenWidth = Me.PenWidth
        ' Carries the last cached length, which Draw leaves at 0; the copy's getter recomputes
        ' from its own vertices anyway.
        objTGt.LineLength = mLineLength
        objTGt.Label = Me.Label
        objTGt.mObjectCount = Me.ObjectCount
        ' The array is assigned, not cloned, so both objects share one starting-index array.
        objTGt.StartingVertIndexOfPoly = Me.StartingVertIndexOfPoly

        Return objTGt

    End Function

    ''' <summary>
    ''' The centre passed here is whatever the last CenterPoint read stored, not a fresh midpoint.
    ''' </summary>
    Public Sub ConvertToLatLon(ByVal UTMZone As Integer)
        'convert each vertice of the polyline
        For I As Integer = 0 To Me.Vertices.GetUpperBound(0)
            CommonFunctions.ConvertUTMtoGEO(Me.Vertices(I).X, Me.Vertices(I).Y, UTMZone)
        Next

        'convert the center point
        CommonFunctions.ConvertUTMtoGEO(mCenterPoint.X, mCenterPoint.Y, UTMZone)

        'convert the bounds
        CommonFunctions.ConvertUTMtoGEO(Me.LowerRightX, Me.LowerRightY, UTMZone)
        CommonFunctions.ConvertUTMtoGEO(Me.UpperLeftX, Me.UpperLeftY, UTMZone)

        'convert the label
        CommonFunctions.ConvertUTMtoGEO(Me.Label.LabelPoint.X, Me.Label.LabelPoint.Y, UTMZone)

    End Sub
    Public Sub ConvertToUTM(ByVal UTMZone As Integer)
        'convert each vertice of the polyline
        For I As Integer = 0 To Me.Vertices.GetUpperBound(0)
            CommonFunctions.ConvertGeotoUTM(Me.Vertices(I).X, Me.Vertices(I).Y, UTMZone)
        Next

        'convert the center point
        CommonFunctions.ConvertGeotoUTM(mCenterPoint.X, mCenterPoint.Y, UTMZone)

        'convert the bounds
        CommonFunctions.ConvertGeotoUTM(Me.LowerRightX, Me.LowerRightY, UTMZone)
        CommonFunctions.ConvertGeotoUTM(Me.UpperLeftX, Me.UpperLeftY, UTMZone)

        'convert the label
        CommonFunctions.ConvertGeotoUTM(Me.Label.LabelPoint.X, Me.Label.LabelPoint.Y, UTMZone)

    End Sub

End Class
