Imports System

Namespace Geodesy
''' <summary>
''' An angle held in degrees, with its radians, absolute value and comparisons.
''' </summary>
<Serializable()>
Public Structure Angle
    Implements IComparable(Of Angle)

    ''' <summary>
    ''' Multiplying degrees by this factor gives radians, and dividing radians by it gives degrees;
    ''' for example, 180 degrees times this factor is π.
    ''' </summary>
    Private Const PiOver180 As Double = Math.PI / 180.0

    ''' <summary>
    ''' The angle's only state. Equality, ordering, hashing and text all read it. It is never
    ''' wrapped into a range, so 370 and 10 are different angles.
    ''' </summary>
    Private mDegrees As Double

    Public Shared ReadOnly Zero As Angle = New Angle(0)

    Public Sub New(ByVal degrees As Double)
        mDegrees = degrees
    End Sub

    Public Property Degrees() As Double
        Get
            Return mDegrees
        End Get
        Set(ByVal value As Double)
            mDegrees = value
        End Set
    End Property

    Public Property Radians() As Double
        Get
            Return mDegrees * PiOver180
        End Get
        Set(ByVal value As Double)
            ' Radians are converted back to degrees before storing, so Degrees sees the new value
            ' at once.
            mDegrees = value / PiOver180
        End Set
    End Property

    Public Shared Function FromRadians(ByVal radians As Double) As Angle
        Return New Angle(radians / PiOver180)
    End Function

    Public Function Abs() As Angle
        Return New Angle(Math.Abs(mDegrees))
    End Function

    Public Function CompareTo(ByVal other As Angle) As Integer Implements IComparable(Of Angle).CompareTo
        ' Double.CompareTo places NaN before every other value, so a NaN angle sorts first.
        Return mDegrees.CompareTo(other.mDegrees)
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' CInt rounds the scaled degrees to the nearest integer. Angles closer than about a
        ' millionth of a degree can therefore share a hash, and equal angles always do.
        Return CInt(mDegrees * 1000033)
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If TypeOf obj Is Angle Then
            ' This is an exact comparison with no tolerance. Any object that is not an Angle is
            ' unequal.
            Return mDegrees = DirectCast(obj, Angle).mDegrees
        End If
        Return False
    End Function

    Public Overrides Function ToString() As String
        Return mDegrees.ToString()
    End Function

    Public Shared Operator =(ByVal lhs As Angle, ByVal rhs As Angle) As Boolean
        Return lhs.mDegrees = rhs.mDegrees
    End Operator
    Public Shared Operator <>(ByVal lhs As Angle, ByVal rhs As Angle) As Boolean
        Return lhs.mDegrees <> rhs.mDegrees
    End Operator
    Public Shared Operator <(ByVal lhs As Angle, ByVal rhs As Angle) As Boolean
        Return lhs.mDegrees < rhs.mDegrees
    End Operator
    Public Shared Operator >(ByVal lhs As Angle, ByVal rhs As Angle) As Boolean
        Return lhs.mDegrees > rhs.mDegrees
    End Operator
    Public Shared Operator <=(ByVal lhs As Angle, ByVal rhs As Angle) As Boolean
        Return lhs.mDegrees <= rhs.mDegrees
    End Operator
    Public Shared Operator >=(ByVal lhs As Angle, ByVal rhs As Angle) As Boolean
        Return lhs.mDegrees >= rhs.mDegrees
    End Operator
End Structure
End Namespace
