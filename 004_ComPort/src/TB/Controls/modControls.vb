Imports System.Math
Namespace TB.Controls
''' <summary>
''' Helfer, um Eigenschaften von Controls allgemein zu behandeln
''' </summary>
Public Module modControls
	Public Sub ShowForm(Form As Form)
		Dim Delta As Single, Factor As Integer, StartTime As DateTime

		With Form
			' Starts at 0.1 and adds 0.1 every 20 ms, so full opacity takes nine steps, about 180
			' ms.
			.Opacity = 0.1
			Delta = 0.1
			Factor = 20
			StartTime = Now
			While .Opacity < 1
				If Now.Subtract(StartTime).Milliseconds >= Factor Then
					StartTime = Now
					.Opacity += Delta
				End If
			End While
			' Setting exactly 1 keeps accumulated step error from leaving the form slightly
			' transparent.
			.Opacity = 1
		End With
	End Sub

	Public Sub HideForm(Form As Form)
		Dim Delta As Single = 0.05	    '5% pro Schritt
		Dim Factor As Integer = 200	    'Geschwindigkeit: 200ms pro Schritt
		Dim StartTime As DateTime = Now

		With Form
			' Steps of 0.05 every 200 ms take about 20 steps, roughly 4 s. The form is left at
			' zero opacity, not hidden or closed.
			While .Opacity > 0
				If Now.Subtract(StartTime).Milliseconds >= Factor Then
					StartTime = Now
					.Opacity -= Delta
				End If
			End While
		End With
	End Sub

	''' <summary>
	''' Sucht eine Liste der Unterelemente eines Containers, wie Panel oder TabPage.<br/>
	''' Der Suchstring kann am Anfang oder Ende ein Stern (*) enthalten, um eventuelle Nummerierungen zu überspringen.<br/>
	''' 'L' muss be der Übergabe auf null zurückgesetzt werden, da immer Resultate hinzugefügt werden.<br/>
	''' Es wird True zurückgegeben, wenn etwas gefunden wurde.
	''' </summary>
	Public Function MyGetControl(ByVal BaseControl As Control, ByVal Key As String, ByRef L As List(Of Control), Optional ByVal ReturnAtFirstElement As Boolean = False) As Boolean
		Dim C As Control

		'Instanz anlegen, falls noch keine vorhanden ist
		If L Is Nothing Then
			L = New List(Of Control)
		End If
		Dim flag As Boolean
		Dim found As Boolean = False
		' Matching ignores case. A Key of Nothing matches every control.
		If Key IsNot Nothing Then Key = Key.ToLower
		If BaseControl.HasChildren Then
			For Each C In BaseControl.Controls
				flag = False
				If Key Is Nothing Then
					flag = True
				ElseIf C.Name.Length >= Key.Length Then
					Key = Key.ToLower()
					' A leading star means a suffix match and a trailing star a prefix match; the
					' leading star is checked first. Example: "*_ok" matches "btn_OK".
					If Key.StartsWith("*") Then
						If (Key.Substring(1) = C.Name.ToLower.Substring(C.Name.Length - (Key.Length - 1), Key.Length - 1)) Then
							flag = True
						End If
					ElseIf Key.EndsWith("*") Then
						If (Key.Substring(0, Key.Length - 1) = C.Name.ToLower.Substring(0, Key.Length - 1)) Then
							flag = True
						End If
					ElseIf (Key = C.Name.ToLower) Then
						flag = True
					End If
				End If
				If flag = True Then
					L.Add(C)
					If ReturnAtFirstElement = True Then found = True
				End If
				' After a direct match with ReturnAtFirstElement, no later child is searched into,
				' but siblings at this level are still compared.
				If found = False Then MyGetControl(C, Key, L, False)
			Next
		End If
		' Counts everything in L, including entries passed in, so a reused list returns True even
		' without a new match.
		If L.Count - 1 > -1 Then Return True
		Return False
	End Function
End Module
End Namespace
