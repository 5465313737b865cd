' Stores a latitude and longitude pair as Angle values and passes every assignment, whether in the
' constructor or through either property setter, through Canonicalize. Instances sort by longitude
' first and latitude second, and equality checks both fields.
Imports System

Namespace Geodesy
<Serializable()>
Partial Public Structure GlobalCoordinates
    Implements IComparable(Of GlobalCoordinates)

    Private mLatitude As Angle
    Private mLongitude As Angle

    Public Sub New(ByVal latitude As Angle, ByVal longitude As Angle)
        mLatitude = latitude
        mLongitude = longitude
        Canonicalize()
    End Sub

    Public Property Latitude() As Angle
        Get
            Return mLatitude
        End Get
        Set(ByVal value As Angle)
            mLatitude = value
            Canonicalize()
        End Set
    End Property
    Public Property Longitude() As Angle
        Get
            Return mLongitude
        End Get
        Set(ByVal value As Angle)
            mLongitude = value
            Canonicalize()
        End Set
    End Property
    ''' <summary>
    ''' Latitude only breaks ties, so any point with a smaller longitude sorts first, whatever its
    ''' latitude.
    ''' </summary>
    Public Function CompareTo(ByVal other As GlobalCoordinates) As Integer
        If (mLongitude < other.mLongitude) Then
            Return -1
        ElseIf (mLongitude > other.mLongitude) Then
            Return +1
        ElseIf (mLatitude < other.mLatitude) Then
            Return -1
        ElseIf (mLatitude > other.mLatitude) Then
            Return +1
        Else
            Return 0
        End If

    End Function
    Public Overrides Function GetHashCode() As Integer
        ' The arithmetic runs in Long so the multiply cannot overflow Integer, then Mod brings it
        ' back into range; for hash codes 2 and 5 this gives 2*1000033+5+1021 = 2001092.
        Return CInt((CLng(Longitude.GetHashCode()) * 1000033L + CLng(Latitude.GetHashCode()) + 1021L) Mod Integer.MaxValue)

    End Function
    Public Overrides Function Equals(ByVal obj As Object) As Boolean

        If TypeOf obj Is GlobalCoordinates Then
            Dim rhs As GlobalCoordinates = DirectCast(obj, GlobalCoordinates)
            Return mLongitude = rhs.mLongitude AndAlso mLatitude = rhs.mLatitude
        Else
            Return False
        End If

    End Function
    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder
        ' Each part is written as its absolute value plus a hemisphere letter, with zero counting
        ' as N or E, and each part ends with a semicolon.
        sb.Append(mLatitude.Abs().ToString())
        sb.Append(If(mLatitude >= Angle.Zero, "N"c, "S"c))
        sb.Append(";"c)
        sb.Append(mLongitude.Abs().ToString())
        sb.Append(If(mLongitude >= Angle.Zero, "E"c, "W"c))
        sb.Append(";"c)
        Return sb.ToString
    End Function
    ''' <summary>
    ''' The interface member forwards here, so both callers get the same ordering.
    ''' </summary>
    Public Function CompareTo1(ByVal other As GlobalCoordinates) As Integer Implements IComparable(Of GlobalCoordinates).CompareTo
        Return CompareTo(other)
    End Function
End Structure
End Namespace
