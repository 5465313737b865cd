Namespace GeoStatisticalTool
''' <summary>
''' A sample point: position, the value worked on (Z) and its row in the working layer.
''' </summary>
<Serializable()>
Public Class Kpoint
    Public X As Double
    Public Y As Double
    Public Z As Double
    Public Id As Integer

    Public Sub New(ByVal x As Double, ByVal y As Double)
        Me.X = x
        Me.Y = y
    End Sub

    Public Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal id As Integer)
        Me.X = x
        Me.Y = y
        Me.Z = z
        Me.Id = id
    End Sub

    Public Function Distance(ByVal other As Kpoint) As Double
        Return Math.Sqrt((other.X - X) ^ 2 + (other.Y - Y) ^ 2)
    End Function
End Class

''' <summary>
''' A point with its distance from a search centre; sorts nearest first.
''' </summary>
Public Class KDistance
    Implements IComparable(Of KDistance)

    Public Point As Kpoint
    Public Distance As Double

    Public Sub New(ByVal point As Kpoint, ByVal distance As Double)
        Me.Point = point
        Me.Distance = distance
    End Sub

    Public Function CompareTo(ByVal other As KDistance) As Integer Implements IComparable(Of KDistance).CompareTo
        Return Distance.CompareTo(other.Distance)
    End Function
End Class

''' <summary>
''' Spatial index of Kpoints: a region quadtree whose cells split in four above 16 points (down to
''' a depth of 24). Query returns the points inside an x and a y Interval.
''' </summary>
Public Class QuadTree
    Private Const Capacity As Integer = 16
    Private Const MaxDepth As Integer = 24

    Private Class Node
        Public MinX, MinY, MaxX, MaxY As Double
        Public Depth As Integer
        Public Items As New List(Of Kpoint)
        Public Children As Node()
    End Class

    Private m_root As Node

    Public Sub New(ByVal minX As Double, ByVal minY As Double, ByVal maxX As Double, ByVal maxY As Double)
        m_root = New Node With {.MinX = minX, .MinY = minY, .MaxX = maxX, .MaxY = maxY}
    End Sub

    Public Sub Insert(ByVal p As Kpoint)
        Dim n As Node = m_root
        Do
            If n.Children Is Nothing Then
                n.Items.Add(p)
                If n.Items.Count > Capacity AndAlso n.Depth < MaxDepth Then Split(n)
                Return
            End If
            n = n.Children(ChildIndex(n, p))
        Loop
    End Sub

    Private Shared Function ChildIndex(ByVal n As Node, ByVal p As Kpoint) As Integer
        Dim mx As Double = (n.MinX + n.MaxX) / 2
        Dim my As Double = (n.MinY + n.MaxY) / 2
        Return If(p.X >= mx, 1, 0) + If(p.Y >= my, 2, 0)
    End Function

    Private Shared Sub Split(ByVal n As Node)
        Dim mx As Double = (n.MinX + n.MaxX) / 2
        Dim my As Double = (n.MinY + n.MaxY) / 2
        n.Children = {New Node With {.MinX = n.MinX, .MinY = n.MinY, .MaxX = mx, .MaxY = my, .Depth = n.Depth + 1},
                      New Node With {.MinX = mx, .MinY = n.MinY, .MaxX = n.MaxX, .MaxY = my, .Depth = n.Depth + 1},
                      New Node With {.MinX = n.MinX, .MinY = my, .MaxX = mx, .MaxY = n.MaxY, .Depth = n.Depth + 1},
                      New Node With {.MinX = mx, .MinY = my, .MaxX = n.MaxX, .MaxY = n.MaxY, .Depth = n.Depth + 1}}
        For Each p As Kpoint In n.Items
            n.Children(ChildIndex(n, p)).Items.Add(p)
        Next
        n.Items.Clear()
    End Sub

    Public Function Query(ByVal xRange As Interval, ByVal yRange As Interval) As List(Of Kpoint)
        Dim out As New List(Of Kpoint)
        Dim stack As New Stack(Of Node)
        stack.Push(m_root)
        While stack.Count > 0
            Dim n As Node = stack.Pop()
            ' Points outside the root box (none are, when it is built from the extent) still sit in
            ' the edge cells, so the root is always searched.
            If n IsNot m_root AndAlso Not (xRange.Intersects(New Interval(n.MinX, n.MaxX)) AndAlso yRange.Intersects(New Interval(n.MinY, n.MaxY))) Then Continue While
            If n.Children Is Nothing Then
                For Each p As Kpoint In n.Items
                    If xRange.Contains(p.X) AndAlso yRange.Contains(p.Y) Then out.Add(p)
                Next
            Else
                For Each c As Node In n.Children
                    stack.Push(c)
                Next
            End If
        End While
        Return out
    End Function
End Class

''' <summary>
''' Running count, sum, minimum and maximum; New Stat(False) is empty and + joins two.
''' </summary>
Public Class Stat
    Private m_count As Integer
    Private m_sum As Double
    Private m_sumSq As Double
    Private m_min As Double = Double.MaxValue
    Private m_max As Double = Double.MinValue

    Public Sub New(ByVal hasValue As Boolean)
    End Sub

    Public Sub New(ByVal value As Double)
        m_count = 1
        m_sum = value
        m_sumSq = value * value
        m_min = value
        m_max = value
    End Sub

    Public Shared Operator +(ByVal a As Stat, ByVal b As Stat) As Stat
        Dim s As New Stat(False)
        s.m_count = a.m_count + b.m_count
        s.m_sum = a.m_sum + b.m_sum
        s.m_sumSq = a.m_sumSq + b.m_sumSq
        s.m_min = Math.Min(a.m_min, b.m_min)
        s.m_max = Math.Max(a.m_max, b.m_max)
        Return s
    End Operator

    Public ReadOnly Property Count() As Integer
        Get
            Return m_count
        End Get
    End Property
    Public ReadOnly Property Max() As Double
        Get
            Return m_max
        End Get
    End Property
    Public ReadOnly Property Min() As Double
        Get
            Return m_min
        End Get
    End Property
    Public ReadOnly Property Mean() As Double
        Get
            Return If(m_count = 0, 0, m_sum / m_count)
        End Get
    End Property
End Class

Public Class Utils
    ''' <summary>
    ''' The point dist away from p on azimuth (radians clockwise from north).
    ''' </summary>
    Public Shared Function AzimuthDist(ByVal p As Kpoint, ByVal azimuth As Double, ByVal dist As Double) As Kpoint
        Return New Kpoint(p.X + dist * Math.Sin(azimuth), p.Y + dist * Math.Cos(azimuth))
    End Function
End Class

Public Class Validator
    Public Shared Function IsDouble(ByVal box As System.Windows.Forms.TextBox) As Boolean
        Dim v As Double
        Return Double.TryParse(box.Text, v)
    End Function
End Class
End Namespace
