' Converts between marshalled structures, raw bytes and ASCII strings by copying through a
' temporary unmanaged block. The string helpers are built on the byte helpers, and every member is
' private to the module.
Imports System.Runtime.InteropServices
Imports System.Text

Namespace TB.CopyMemory
Public Module modCopyMemory

    Private Function StringToStruct(ByVal InString As String, ByVal InType As Type) As Object
        Dim aEncoder As Encoding = New ASCIIEncoding
        Dim aByteArr() As Byte = aEncoder.GetBytes(InString)
        ' ASCII gives one byte per character, so a string shorter than the structure's marshalled
        ' size makes ByteToStruct return Nothing.
        Dim bOut As Object = ByteToStruct(aByteArr, InType, 0)
        Return bOut
    End Function

    Private Function StructToString(ByVal Struct As Object) As String
        Dim aByteArr() As Byte = StructToByte(Struct)
        Dim aEncoder As Encoding = New ASCIIEncoding
        Dim bString As String = aEncoder.GetString(aByteArr)
        ' Null bytes, such as unused space in fixed-length fields, come back as spaces.
        Return bString.Replace(ControlChars.NullChar, " "c)
    End Function

    Private Function StructToByte(ByVal Struct As Object) As Byte()
        Dim SIZE As Integer = Marshal.SizeOf(Struct)
        Dim Point As IntPtr = Marshal.AllocHGlobal(SIZE)
        ' The block is freshly allocated, so there is no old content to release; that is why the
        ' last argument is False.
        Marshal.StructureToPtr(Struct, Point, False)
        Dim bareByte(SIZE - 1) As Byte
        Marshal.Copy(Point, bareByte, 0, SIZE)
        Marshal.FreeHGlobal(Point)
        Return bareByte
    End Function

    Private Function ByteToStruct(ByVal btData As Byte(), ByVal StructureType As Type, Optional ByVal ibyteIndex As Integer = 0) As Object
        Dim iSize As Integer = Marshal.SizeOf(StructureType)
        If iSize > btData.Length Then
            'Fehler!!!
            Return Nothing
        End If
        Dim Point As IntPtr = Marshal.AllocHGlobal(iSize)
        Marshal.Copy(btData, ibyteIndex, Point, iSize)
        Dim bOut As Object = Marshal.PtrToStructure(Point, StructureType)
        Marshal.FreeHGlobal(Point)
        Return bOut
    End Function

End Module
End Namespace
