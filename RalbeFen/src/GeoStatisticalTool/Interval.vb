' Represents a closed numeric range [Low, High] that rejects reversed bounds and answers inclusive
' containment and overlap queries, all through Less.
Namespace GeoStatisticalTool
Public Class Interval
	' #Region "v Public Attributes"
	Public ReadOnly Low As Double
	Public ReadOnly High As Double
	' #End Region

	' #Region "v Constructors"
	Public Sub New(ByVal low As Double, ByVal high As Double)

		' Equal bounds are allowed and give a single-point interval.
		If Less(high, low) Then
			Throw New ArithmeticException("Illegal argument")
		End If

		Me.Low = low
		Me.High = high
	End Sub
	' #End Region

	' #Region "v Public Functions"
	Public Function Contains(ByVal x As Double) As Boolean
		' Both ends are inclusive, so Contains(Low) and Contains(High) are True.
		Return Not Less(x, Low) AndAlso Not Less(High, x)
	End Function

	''' <summary>
	''' Intervals that only touch, such as [0, 2] and [2, 5], count as intersecting.
	''' </summary>
	Public Function Intersects(ByVal that As Interval) As Boolean
		If Less(High, that.Low) Then
			Return False
		End If

		If Less(that.High, Low) Then
			Return False
		End If

		Return True
	End Function

	Public Overloads Function Equals(ByVal that As Interval) As Boolean
		If Low.Equals(that.Low) Then
			Return High.Equals(that.High)
		End If
		Return False
	End Function

	Public Function Less(ByVal x As Double, ByVal y As Double) As Boolean
		Return x.CompareTo(y) < 0
	End Function


	' example:  [0, 2.54]
	Public Overrides Function ToString() As String
		Return "[" & Low.ToString() & ", " & High.ToString() & "]"
	End Function
	' #End Region
End Class
End Namespace
