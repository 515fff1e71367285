' Reads and writes files as UTF-8 text, as raw bytes taken from an arbitrary object, or as
' binary-serialized objects, and also offers a sharing check and a settings-file name builder. The
' save functions share one pattern: an empty name aborts, and OverWrite False asks the user
' through a message box only when the file already exists. Option Strict Off lets the byte
' overload late-bind Len, indexing and Marshal.Copy on whatever object it receives.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text


Namespace TB.FileSystem
Public Module modFileSystem

#Region "Load/Save Files"


    'Auslesen einer Datei mit UTF8 decodierung (DateiName incl. Pfad)
    Public Function LoadStringFromFile(ByVal DateiName As String) As String
        Dim NewString As String = ""
        ' A missing file gives an empty string rather than an error.
        If Not File.Exists(DateiName) Then Return NewString
        Dim sr As StreamReader = New StreamReader(DateiName, Encoding.UTF8)
        NewString = sr.ReadToEnd()
        sr.Close()
        Return NewString
    End Function

    'Schreiben einer Datei (String oder Byte Array)
    Public Function SaveFile(ByVal Dateiname As String, ByVal NewData As String, Optional ByVal OverWrite As Boolean = True) As Boolean
        If Dateiname = "" Then Return False
        If OverWrite = False Then
            If Dir(Dateiname, FileAttribute.Normal) <> "" Then
                If MsgBox("File already exists. Overwrite file?" & vbCrLf & Dateiname, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    Return False
                End If
            End If
        End If
        Dim sw As StreamWriter = New StreamWriter(Dateiname, False)
        '- "False" overwrites the file while "True" simply adds to what exists in the file already.
        sw.Write(NewData)
        sw.Close()
        ' False comes only from an empty name or a declined overwrite prompt.
        Return True
    End Function

    Public Function SaveFile(ByVal DateiName As String, ByRef NewData As Object, Optional ByVal OverWrite As Boolean = True) As Boolean
        Dim bArr() As Byte
        Dim length As Integer
        Dim ptr As IntPtr

        Dim Saved As Boolean

        ' -1 marks the size as not yet known; each probe below runs only while length is still -1.
        length = -1

        If DateiName = "" Then Exit Function

        If OverWrite = False Then
            If Dir(DateiName, FileAttribute.Normal) <> "" Then
                If MsgBox("File already exists. Overwrite file?" & vbCrLf & DateiName, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    Exit Function
                End If
            End If
        End If

        ' Nothing deletes the file, and Saved stays False, so the call returns False even on this
        ' path.
        If NewData Is Nothing Then
            File.Delete(DateiName)
        Else

            ' A probe that raises is skipped and leaves length at -1, so the first probe that
            ' succeeds decides how many bytes are written.
            On Error Resume Next

            If length = -1 Then length = Len(NewData)
            If length = -1 Then length = Marshal.SizeOf(NewData)
            If length = -1 Then length = Marshal.SizeOf(NewData(0)) * (UBound(NewData) + 1)
            If length = -1 Then length = UBound(NewData) + 1
            ' Only when every probe has failed is NewData read as an UnmanagedMemoryStream. Its
            ' bytes then replace NewData, and because the parameter is ByRef, the caller's
            ' variable now holds the byte array.
            If length = -1 Then
                Dim u As UnmanagedMemoryStream
                u = NewData
                length = u.Length
                Dim bArr1(0 To length - 1) As Byte
                u.Read(bArr1, 0, length)
                NewData = Nothing
                NewData = bArr1
            End If

            On Error GoTo 0

            '*************************************************
            If length > -1 Then

                ReDim bArr(0 To length - 1)
                ptr = Marshal.AllocCoTaskMem(length)
                ' Marshal.Copy is late-bound to the overload that matches NewData's element type,
                ' and the round trip through unmanaged memory turns those elements into plain
                ' bytes.
                Marshal.Copy(NewData, 0, ptr, length) 'Konvertiert in einen Pointer
                Marshal.Copy(ptr, bArr, 0, length)   'Konvertiert wieder retour
                Marshal.FreeCoTaskMem(ptr)


                Dim fs As FileStream
                Dim objWriter As BinaryWriter

                fs = New FileStream(DateiName, FileMode.Create)
                objWriter = New BinaryWriter(fs)
                objWriter.Write(bArr)
                objWriter.Close()
                fs.Close()
                Saved = True

            End If
        End If

        Return Saved

    End Function

    Public Function SaveFile2(ByVal DateiName As String, ByRef Data As Object, Optional ByVal OverWrite As Boolean = True) As Boolean

        If DateiName = "" Then Exit Function

        If OverWrite = False Then
            If Dir(DateiName, FileAttribute.Normal) <> "" Then
                If MsgBox("File already exists. Overwrite file?" & vbCrLf & DateiName, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    Exit Function
                End If
            End If
        End If

        If Data Is Nothing Then
            Kill(DateiName)
        Else
            Dim fs As FileStream = New FileStream(DateiName, FileMode.Create, FileAccess.Write)
            Dim formatter As New Global.System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            ' The file holds BinaryFormatter output, so it can only be read back by deserializing
            ' with that formatter and matching types.
            formatter.Serialize(fs, Data)
            fs.Close()
        End If

        ' True is returned on both the write path and the delete path.
        Return True

    End Function

    'Gibt zurück ob eine Datei benutzt wird
    Public Function FileInUse(ByVal sFilename As String) As Boolean
        Try
            ' Opening for read-write with FileShare.None fails while another handle is open. Every
            ' exception, including a missing file or denied access, is reported as in use.
            Dim f As New FileStream(sFilename, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            f.Close()
            Return False
        Catch ex As Exception
            Return True
        End Try
    End Function

#End Region

    Public Function ConvertToFileName(ByVal SettingName_or_SettingFileName As String, _
                                     ByVal Folder As String, _
                                     Optional ByVal Extension As String = ".ini") As String
        ' Nothing as the folder resolves against the process's current directory.
        If Folder Is Nothing Then Folder = Environment.CurrentDirectory
        Dim FileName As String = SettingName_or_SettingFileName
        If Left(Extension, 1) = "." Then Extension = Mid(Extension, 2)
        ' The extension test ignores case. "Settings.INI" keeps its name, while "Settings" with
        ' folder "cfg" becomes the full path of cfg\Settings.ini under the current directory.
        If Right(LCase(FileName), 1 + Extension.Length) <> "." + LCase(Extension) Then
            FileName = FileName + "." + Extension
        End If
        Dim fi As New FileInfo(Path.Combine(Folder, FileName))
        Return fi.FullName
    End Function

End Module
End Namespace
