''' <summary>
''' Represents a range of values.
''' </summary>
<Serializable>
Public Class Range(Of T As IComparable(Of T))
	''' <summary>
	''' Default includes both bounds, Strict excludes both, and the other two exclude only the
	''' named bound.
	''' </summary>
	Public Enum RangeOption
		[Default]
		Strict
		EndExclusive
		StartExclusive
	End Enum

	Public Sub New()
	End Sub

	''' <summary>
	''' Start is not checked against end; if start is after end, IsInRange returns False for
	''' every value under every option.
	''' </summary>
	Public Sub New(start As T, [end] As T)
		_start = start
		_end = [end]
	End Sub

	''' <summary>
	''' The bounds are copied, but for a reference type T both ranges share the same bound
	''' objects.
	''' </summary>
	Public Sub New(initialiseFrom As Range(Of T))
		_start = initialiseFrom.Start
		_end = initialiseFrom.End
	End Sub

	''' <summary>
	''' Bounds are compared with CompareTo, not Equals; two null ranges are equal and one null
	''' range is unequal.
	''' </summary>
	Public Shared Operator =(first As Range(Of T), second As Range(Of T)) As Boolean
		If first Is Nothing AndAlso second Is Nothing Then
			Return True
		ElseIf first Is Nothing Or second Is Nothing Then
			Return False
		ElseIf first.Start.CompareTo(second.Start) = 0 And first.End.CompareTo(second.End) = 0 Then
			Return True
		Else
			Return False
		End If
	End Operator

	Public Shared Operator <>(first As Range(Of T), second As Range(Of T)) As Boolean
		Return Not (first = second)
	End Operator

	''' <summary>
	''' Any object that is not a Range of the same T, including Nothing, is unequal.
	''' </summary>
	Public Overrides Function Equals(obj As Object) As Boolean
		Dim objCompare As Range(Of T) = TryCast(obj, Range(Of T))
		If objCompare Is Nothing Then
			Return False
		End If

		Return Me = objCompare
	End Function

	Public Overrides Function GetHashCode() As Integer
		Dim startHash As Integer = If(Start Is Nothing, 0, Start.GetHashCode())
		Dim endHash As Integer = If([End] Is Nothing, 0, [End].GetHashCode())
		Return startHash Xor (endHash << 1)
	End Function

	Public Property [End]() As T
		Get
			Return _end
		End Get
		Set(value As T)
			_end = value
		End Set
	End Property
	Private _end As T

	Public Property Start() As T
		Get
			Return _start
		End Get
		Set(value As T)
			_start = value
		End Set
	End Property
	Private _start As T

	''' <summary>
	''' Tests whether the given value is between the start and end of the range.
	''' </summary>
	''' <param name="valueToCheck">Value to test.</param>
	''' <param name="endInclusive">true for the end of the range to be inclusive.</param>
	''' <returns>true if the value is between the start and end of the range.</returns>
	Public Function IsInRange(valueToCheck As T, Optional endInclusive As Boolean = True) As Boolean
		' Passing False maps to EndExclusive, so the start bound is always included here.
		If Not endInclusive Then
			Return IsInRange(valueToCheck, RangeOption.EndExclusive)
		Else
			Return IsInRange(valueToCheck, RangeOption.[Default])
		End If
	End Function

	''' <summary>
	''' Tests whether the given value is between the start and end of the range.
	''' </summary>
	''' <param name="option">The type of check to perform.</param>
	''' <param name="valueToCheck">Value to test.</param>
	''' <returns>true if the value is between the start and end of the range.</returns>
	Public Function IsInRange(valueToCheck As T, [option] As RangeOption) As Boolean
		Select Case [option]
			Case RangeOption.[Default]
				Return valueToCheck.CompareTo(Start) >= 0 AndAlso valueToCheck.CompareTo([End]) <= 0
			Case RangeOption.[Strict]
				Return valueToCheck.CompareTo(Start) > 0 AndAlso valueToCheck.CompareTo([End]) < 0
			Case RangeOption.EndExclusive
				Return valueToCheck.CompareTo(Start) >= 0 AndAlso valueToCheck.CompareTo([End]) < 0
			Case RangeOption.StartExclusive
				Return valueToCheck.CompareTo(Start) > 0 AndAlso valueToCheck.CompareTo([End]) <= 0
			' An option value outside the enumeration counts as out of range.
			Case Else
				Return False
		End Select
	End Function

	''' <summary>
	''' Determines where two ranges intersect.
	''' </summary>
	''' <param name="other">The other range.</param>
	''' <returns>A new range representing the intersect or null if no intersect.</returns>
	Public Function GetIntersect(other As Range(Of T)) As Range(Of T)
		Return GetIntersect(other, RangeOption.[Default])
	End Function

	''' <summary>
	''' Determines where two ranges intersect.
	''' </summary>
	''' <param name="other">The other range.</param>
	''' <param name="option">The type of check to perform.</param>
	''' <returns>A new range representing the intersect or null if no intersect.</returns>
	Public Function GetIntersect(other As Range(Of T), [option] As RangeOption) As Range(Of T)
		' Example: [1,5] with [3,8] gives [3,5]. [1,5] with [0,10] falls through to the second
		' branch and gives [1,5]. Disjoint ranges return Nothing.
		Dim intersect As Range(Of T) = Nothing

		If IsInRange(other.Start, [option]) Or IsInRange(other.[End], [option]) Then
			intersect = New Range(Of T)()
			If IsInRange(other.Start, [option]) Then
				intersect.Start = other.Start
			Else
				intersect.Start = Me.Start
			End If

			If IsInRange(other.[End], [option]) Then
				intersect.[End] = other.[End]
			Else
				intersect.[End] = Me.[End]
			End If
		ElseIf other.IsInRange(Me.Start, [option]) Or other.IsInRange(Me.[End], [option]) Then
			intersect = New Range(Of T)()
			If other.IsInRange(Me.Start, [option]) Then
				intersect.Start = Me.Start
			Else
				intersect.Start = other.Start
			End If

			If other.IsInRange(Me.[End], [option]) Then
				intersect.[End] = Me.[End]
			Else
				intersect.[End] = other.[End]
			End If
		ElseIf Me = other AndAlso Start.CompareTo([End]) < 0 Then
			intersect = New Range(Of T)(other)
		End If

		Return intersect
	End Function

	''' <summary>
	''' Tests whether this range intersects with another.
	''' </summary>
	''' <param name="other">The other range.</param>
	''' <returns>true if there is an intersect.</returns>
	Public Function Intersects(other As Range(Of T)) As Boolean
		' This uses Default, so [1,5] and [5,8] intersect at [5,5]; under Strict they do not
		' intersect.
		Return GetIntersect(other) IsNot Nothing
	End Function

	''' <summary>
	''' Tests whether this range intersects with another.
	''' </summary>
	''' <param name="other">The other range.</param>
	''' <param name="option">The type of check to perform.</param>
	''' <returns>true if there is an intersect.</returns>
	Public Function Intersects(other As Range(Of T), [option] As RangeOption) As Boolean
		Return GetIntersect(other, [option]) IsNot Nothing
	End Function

	''' <summary>
	''' Tests whether the other range is inside this one.
	''' </summary>
	''' <param name="other">The other range.</param>
	''' <returns>true if <paramref name="other"/> is inside this instance.</returns>
	Public Function Contains(other As Range(Of T), [option] As RangeOption) As Boolean
		' Both bounds are tested with the same option, so under Strict an identical range is
		' not contained.
		Return IsInRange(other.Start, [option]) AndAlso IsInRange(other.[End], [option])
	End Function

	''' <summary>
	''' Tests whether the other range is inside this one.
	''' </summary>
	''' <param name="other">The other range.</param>
	''' <returns>true if <paramref name="other"/> is inside this instance.</returns>
	Public Function Contains(other As Range(Of T)) As Boolean
		Return Contains(other, RangeOption.[Default])
	End Function

End Class
