' Fades forms in and out by stepping Opacity inside polling loops that block the caller until the
' fade finishes, and collects controls from a control tree whose names match a key with an
' optional leading or trailing "*" wildcard.
Imports System.Windows.Forms


Namespace TB.Controls
Public Module modControls
	Public Sub ShowForm(ByVal Form As Form)
		With Form
			.Opacity = 0.1
			Dim i As Single = 0.1
			Dim LastTime As DateTime = Now
			Dim ms As Int32 = 20

			' Busy-waits on the clock; each step adds 0.1, so starting at 0.1 it takes about nine
			' steps.
			While .Opacity < 1
				If Now.Subtract(LastTime).Milliseconds >= ms Then
					LastTime = Now

					.Opacity += i
				End If
			End While

			' Pins the value to exactly 1 after the repeated additions.
			.Opacity = 1
		End With
	End Sub

	Public Sub HideForm(ByVal Form As Form)
		Dim i As Single = 0.05
		Dim LastTime As DateTime = Now
		Dim ms As Int32 = 200

		With Form
			While .Opacity > 0
				If Now.Subtract(LastTime).Milliseconds >= ms Then
					LastTime = Now

					.Opacity -= i
				End If
			End While
		End With
	End Sub

	Public Function MyGetControl(ByVal BaseControl As Control, ByVal Key As String, ByRef L As List(Of Control), Optional ByVal ReturnAtFirstElement As Boolean = False) As Boolean

		If L Is Nothing Then L = New List(Of Control)

		Dim Retrieved As Boolean = False

		' Both the key and the names are lowercased, so matching ignores case.
		If Not Key Is Nothing Then Key = Key.ToLower()

		If BaseControl.HasChildren Then
			For Each Control As Control In BaseControl.Controls
				Dim AddControl As Boolean = False
				If Key Is Nothing Then
					AddControl = True
				ElseIf Control.Name.Length >= Key.Length Then
					Key = Key.ToLower()
					' A leading "*" matches on the suffix, so "*ok" matches "btnOk".
					If Key.StartsWith("*") Then
						If Key.Substring(1) = Control.Name.ToLower.Substring(Control.Name.Length - (Key.Length - 1), Key.Length - 1) Then AddControl = True
					ElseIf Key.EndsWith("*") Then
						If Key.Substring(0, Key.Length - 1) = Control.Name.ToLower.Substring(0, Key.Length - 1) Then AddControl = True
					Else
						If Key = Control.Name.ToLower Then AddControl = True
					End If
				End If
				If AddControl = True Then
					L.Add(Control)

					If ReturnAtFirstElement Then Retrieved = True
				End If
				' Recursion shares L, so matches from all depths end up in one list.
				If Not Retrieved Then MyGetControl(Control, Key, L)
				If Retrieved Then Exit For
			Next
		End If

		' This also returns True if L already held controls when it was passed in.
		If L.Count - 1 > -1 Then Return True
		Return False
	End Function
End Module
End Namespace
