Namespace TB.String
Public Module modString

    ''' <summary>
    ''' Keeps only the characters that are in Chars, in their order: "a b/c".TrimToChars("abc") gives "abc".
    ''' </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function TrimToChars(ByVal Text As String, ByVal Chars() As Char) As String
        Return New String(Text.Where(Function(c) Array.IndexOf(Chars, c) >= 0).ToArray)
    End Function

End Module
End Namespace
