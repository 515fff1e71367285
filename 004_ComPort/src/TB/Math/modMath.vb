' Provides helpers for comparing strings by character code, swapping values, sorting an index
' array by a parallel key array, converting frequencies to and from unit-suffixed text, and
' clamping numbers to a range. The three BubbleSort overloads call Swap on both arrays together so
' they stay aligned, and the String overload ranks keys with IsLarger.
Imports System.Math
Namespace TB.Math
''' <summary>
''' Diverse Mathefunktionen
''' </summary>
Public Module modMath
	''' <summary>
	''' Compares the two strings character by character only up to the shorter length, so "ab" and
	''' "abc" both yield False against each other.
	''' </summary>
	Public Function IsLarger(V1 As String, V2 As String) As Boolean
		Dim Max As Integer
		Max = V1.Length
		If V2.Length < Max Then Max = V2.Length
		For I = 1 To Max
			If Asc(Mid(V1, I, 1)) > Asc(Mid(V2, I, 1)) Then
				Return True
			ElseIf Asc(Mid(V1, I, 1)) < Asc(Mid(V2, I, 1)) Then
				' A smaller character code at the first differing position ends the function with
				' the default result False.
				Exit Function
			End If
		Next
		Return False
	End Function

	Public Sub Swap(ByRef V1 As Object, ByRef V2 As Object)
		Dim T As Object

		T = V1
		V1 = V2
		V2 = T
	End Sub

	''' <summary>
	''' Orders SortKeyArray and moves each myArray entry along with its key, so myArray ends up as
	''' the indices in key order. Example, ascending keys {3,1,2}: I=0 swaps 3 and 1 giving {1,3,2};
	''' I=1 swaps 3 and 2 giving {1,2,3}.
	''' </summary>
	Public Sub BubbleSort(ByRef myArray() As Integer, SortKeyArray() As Double, Optional ByVal ASC As Boolean = True)
		Dim I As Integer, J As Integer, K As Integer

		' Sizes myArray to the key array's bounds, keeping existing entries, so the paired swaps
		' below stay within range.
		ReDim Preserve myArray(UBound(SortKeyArray))

		For I = 0 To UBound(SortKeyArray)
			K = I + 1
			For J = K To UBound(SortKeyArray)
				If ASC = True Then
					If SortKeyArray(I) > SortKeyArray(J) Then
						Swap(myArray(I), myArray(J))
						Swap(SortKeyArray(I), SortKeyArray(J))
					End If
				ElseIf SortKeyArray(I) < SortKeyArray(J) Then
					Swap(myArray(I), myArray(J))
					Swap(SortKeyArray(I), SortKeyArray(J))
				End If
			Next J
		Next I
	End Sub
	Public Sub BubbleSort(ByRef myArray() As Integer, SortKeyArray() As String, Optional ByVal ASC As Boolean = True)
		Dim I As Integer, J As Integer, K As Integer

		ReDim Preserve myArray(UBound(SortKeyArray))

		For I = 0 To UBound(SortKeyArray)
			K = I + 1
			For J = K To UBound(SortKeyArray)
				If ASC = True Then
					If IsLarger(SortKeyArray(I), SortKeyArray(J)) Then
						Swap(myArray(I), myArray(J))
						Swap(SortKeyArray(I), SortKeyArray(J))
					End If
				ElseIf Not IsLarger(SortKeyArray(I), SortKeyArray(J)) Then
					Swap(myArray(I), myArray(J))
					Swap(SortKeyArray(I), SortKeyArray(J))
				End If
			Next J
		Next I
	End Sub
	Public Sub BubbleSort(ByRef myArray() As Integer, SortKeyArray() As DateTime, Optional ByVal ASC As Boolean = True)
		Dim I As Integer, J As Integer, K As Integer

		ReDim Preserve myArray(UBound(SortKeyArray))

		For I = 0 To UBound(SortKeyArray)
			K = I + 1
			For J = K To UBound(SortKeyArray)
				If ASC = True Then
					If SortKeyArray(I) > SortKeyArray(J) Then
						Swap(myArray(I), myArray(J))
						Swap(SortKeyArray(I), SortKeyArray(J))
					End If
				ElseIf SortKeyArray(I) < SortKeyArray(J) Then
					Swap(myArray(I), myArray(J))
					Swap(SortKeyArray(I), SortKeyArray(J))
				End If
			Next J
		Next I
	End Sub

	''' <summary>
	''' Wandelt den Hertz-Wert in einen sprechenden String um.<br/>
	''' Beispiel: HzToKhzMhz(123456789, 2) ergibt "123,46MHz"
	''' </summary>
	Public Function HzToKhzMhz(Hertz As Single, Optional ByVal Digits As Integer = 1) As String
		Dim SingleValue As Single = 0
		Dim StringValue As String = ""

		' The cases are tested in order, so each value lands in the first range it fits. Negative
		' values count as Hz, and values of 1e12 and above fall to Case Else and stay in plain Hz.
		Select Case Hertz
			Case Is < 1000
				SingleValue = Hertz
				StringValue = "Hz"
			Case Is < 1000000
				SingleValue = Hertz / 1000
				StringValue = "kHz"
			Case Is < 1000000000
				SingleValue = Hertz / 1000000
				StringValue = "MHz"
			Case Is < 1000000000000
				SingleValue = Hertz / 1000000000
				StringValue = "GHz"
			Case Else
				SingleValue = Hertz
				StringValue = "Hz"
		End Select
		' Example: 123456789 falls in the MHz range, becomes 123.456789, and is rounded to 123.46
		' before "MHz" is appended; the decimal separator follows the current culture.
		StringValue = Round(SingleValue, Digits) & StringValue
		Return StringValue
	End Function
	''' <summary>
	''' Enthält der ValueString zusätzlich zur Zahl noch den Einheitssuffix
	''' Hz, kHz oder MHz, wird der Wert in Hertz zurückgegeben.<br/>
	''' Ist gar kein Text enthalten, so entspricht der Zahlenwert Hertz.<br/>
	''' Bsp: "123.456 kHz" ergibt 123456, "12 MHz" ergibt 12000000, "0.5" ergibt 0.5
	''' </summary>
	Public Function kHzMhzToHz(ValueString As String) As Single
		Dim Index As Short, SingleValue As Single = 0, Suffix As String = ""

		' Scans backwards for the last digit, so everything after it becomes the suffix. Example:
		' "12 MHz" gives Val("12") = 12 and suffix " MHz", which yields 12000000.
		For Index = ValueString.Length To 1 Step -1
			If IsNumeric(Mid(ValueString, Index, 1)) Then
				Suffix = Mid(ValueString, Index + 1)
				SingleValue = Val(Left(ValueString, Index))
				Exit For
			End If
		Next
		' Suffix matching is case-sensitive after trimming. An unknown suffix leaves the number
		' unscaled, and text with no digit returns 0.
		Select Case Trim(Suffix)
			Case "Hz"
				SingleValue = SingleValue
			Case "kHz"
				SingleValue = SingleValue * 1000
			Case "MHz"
				SingleValue = SingleValue * 1000000
			Case "GHz"
				SingleValue = SingleValue * 1000000000
		End Select
		Return SingleValue
	End Function

	''' <summary>
	''' Clamps by taking Min of Val and Max first and then Max with Min, so when Min exceeds Max the
	''' result is Min.
	''' </summary>
	Public Function myTrim(ByVal Val As Integer, ByVal Min As Byte, ByVal Max As Byte) As Byte
		Return System.Math.Max(System.Math.Min(Val, Max), Min)
	End Function
	Public Function myTrim(ByVal Val As Integer, ByVal Min As Integer, ByVal Max As Integer) As Integer
		Return System.Math.Max(System.Math.Min(Val, Max), Min)
	End Function
	Public Function myTrim(ByVal Val As Single, ByVal Min As Single, ByVal Max As Single) As Single
		Return System.Math.Max(System.Math.Min(Val, Max), Min)
	End Function
	Public Function myTrim(ByVal Val As Double, ByVal Min As Double, ByVal Max As Double) As Double
		Return System.Math.Max(System.Math.Min(Val, Max), Min)
	End Function
	Public Function myTrim(ByVal Val As Long, ByVal Min As Long, ByVal Max As Long) As Long
		Return System.Math.Max(System.Math.Min(Val, Max), Min)
	End Function

End Module
End Namespace
