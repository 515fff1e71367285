Namespace TB.System
Public Module modSystem

    Public Function AppPath() As String
        'Gibt das Anwendungsverzeichnis aus, inclusive des \ Zeichens am ende
        Dim aPath As String = Application.StartupPath
        ' A trailing backslash is guaranteed, so callers can append a file name directly.
        If Right(aPath, 1) <> "\" Then aPath = aPath & "\"
        Return aPath
    End Function

End Module
End Namespace
