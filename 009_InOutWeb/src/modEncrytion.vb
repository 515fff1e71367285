''' <summary>
''' Obscures strings reversibly in two optional layers: a shift of each character code by 15, and
''' AES encryption keyed by the MD5 hash of a fixed password. TB_Encode applies the shift first and
''' then EncryptAes, while TB_Decode runs DecryptAes first and then reverses the shift, so the
''' layers unwind in the opposite order. The encrypted form is Base64 of a random 16-byte IV
''' followed by the ciphertext, and DecryptAes depends on exactly that layout.
''' </summary>
Module modEncrytion

#Region " Public Functions "

    Public Function TB_Encode(ByVal Wort As String, Optional ByVal OptionFlag As Integer = 0) As String

        Dim C As String = ""
        Dim I As Integer

        ' OptionFlag 0 applies both layers, 1 applies only the shift and 2 applies only AES; any
        ' other value returns an empty string.
        If OptionFlag = 0 Or OptionFlag = 1 Then
            For I = 1 To Wort.Length
                Dim W As Char = Mid(Wort, I, 1)
                Dim CodeWort As Short = Asc(W)
                CodeWort += 15
                ' Codes past 255 wrap to the low end: "A" (65) becomes 80, but 250 becomes 265 and
                ' then 10. TB_Decode turns 10 back into 250.
                If CodeWort > 255 Then CodeWort -= 255
                W = Chr(CodeWort)
                C &= W
            Next
        End If

        If OptionFlag = 0 Or OptionFlag = 2 Then
            ' With flag 2 the shift loop was skipped, so the raw input is encrypted.
            If OptionFlag = 2 Then C = Wort
            C = EncryptAes(C)
        End If

        Return C

    End Function

    Public Function TB_Decode(ByVal Wort As String, Optional ByVal OptionFlag As Integer = 0) As String

        Dim C As String = ""
        Dim I As Integer

        ' With flag 0 the Base64 text is decrypted before the shift is undone, which mirrors the
        ' order in TB_Encode. With flag 1 only the shift is reversed.
        If OptionFlag = 0 Or OptionFlag = 2 Then
            Wort = DecryptAes(Wort)
        End If

        If OptionFlag = 0 Or OptionFlag = 1 Then
            For I = 1 To Wort.Length
                Dim W As Char = Mid(Wort, I, 1)
                Dim CodeWort As Short = Asc(W)
                CodeWort -= 15
                ' This is the inverse of the wrap in TB_Encode: 10 - 15 = -5, plus 255 gives 250.
                If CodeWort < 1 Then CodeWort += 255
                W = Chr(CodeWort)
                C &= W
            Next
        End If

        Return C

    End Function


#End Region

#Region " Private Functions "

    Private Function EncryptAes(ByVal Wort As String) As String


        'Declare the RijndaelManaged object
        'used to encrypt the data.
        Dim aesAlg As Security.Cryptography.RijndaelManaged
        aesAlg = New Security.Cryptography.RijndaelManaged()

        Dim passWord As String = "PLACEHOLDER_PASSWORD"
        'Generate the key from the password

        Dim md5 As New Security.Cryptography.MD5CryptoServiceProvider()
        Dim key() As Byte
        ' MD5 yields 16 bytes, so the AES key is 128 bits. DecryptAes derives the same key from
        ' the same password, which is required for decryption to succeed.
        key = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(passWord))

        md5.Clear()
        aesAlg.Key = key

        'Generate random "Initialization Vector (IV)".
        aesAlg.GenerateIV()

        Dim iv() As Byte
        iv = aesAlg.IV

        'Declare a new MemoryStream.
        Dim mstream As New System.IO.MemoryStream

        'Write the IV in front of the encrypted data.
        mstream.Write(iv, 0, iv.Length)

        'Declare a CryptoStream to encrypt data.

        Dim cryptStream As Security.Cryptography.CryptoStream
        cryptStream = New Security.Cryptography.CryptoStream(mstream, aesAlg.CreateEncryptor(), Security.Cryptography.CryptoStreamMode.Write)

        Dim plainMessage As Byte()

        plainMessage = System.Text.Encoding.UTF8.GetBytes(Wort)
        cryptStream.Write(plainMessage, 0, plainMessage.Length)
        ' Pushes the padded last block into the memory stream; without it ToArray would miss the
        ' end of the ciphertext. For example, 5 plaintext bytes pad to one 16-byte block, giving
        ' 32 bytes with the IV, or 44 Base64 characters.
        cryptStream.FlushFinalBlock()
        Dim encrypted As Byte()

        encrypted = mstream.ToArray()

        EncryptAes = Convert.ToBase64String(encrypted)

        cryptStream.Close()
        aesAlg.Clear()

    End Function

    Private Function DecryptAes(ByVal Wort As String) As String


        'Declare the RijndaelManaged object
        'used to decrypt the data.
        Dim aesAlg As Security.Cryptography.RijndaelManaged
        aesAlg = New Security.Cryptography.RijndaelManaged()

        Dim passWord As String = "PLACEHOLDER_PASSWORD"
        Dim md5 As New Security.Cryptography.MD5CryptoServiceProvider()
        Dim key() As Byte
        key = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(passWord))

        md5.Clear()
        Dim message() As Byte
        message = Convert.FromBase64String(Wort)

        'Declare a new MemoryStream.
        Dim mstream As New System.IO.MemoryStream(message)

        Const ivSize As Integer = 16
        Dim iv(ivSize - 1) As Byte

        ' Reads the IV that EncryptAes wrote ahead of the ciphertext, which leaves the stream
        ' positioned at the first ciphertext byte for the CryptoStream.
        mstream.Read(iv, 0, ivSize)

        aesAlg.IV = iv
        aesAlg.Key = key

        'Declare a CryptoStream to decrypt data.
        Dim cryptStream As Security.Cryptography.CryptoStream
        cryptStream = New Security.Cryptography.CryptoStream(mstream, aesAlg.CreateDecryptor(), Security.Cryptography.CryptoStreamMode.Read)


        ' The buffer is sized from the ciphertext length, which is at least the plaintext length
        ' once padding is removed. Only the first plainTextBytes bytes are decoded as UTF-8.
        Dim encrypted(mstream.Length - ivSize) As Byte
        Dim plainTextBytes As Integer = cryptStream.Read(encrypted, 0, encrypted.Length)
        Dim PlainMsg As String
        PlainMsg = System.Text.Encoding.UTF8.GetString(encrypted, 0, plainTextBytes)

        cryptStream.Close()

        'Clear the RijndaelManaged object.
        aesAlg.Clear()
        Return PlainMsg

    End Function

#End Region

End Module
