Imports System.Runtime.InteropServices

''' <summary>
''' kernel32 file functions used on the HID device: the constants and structures. The functions are
''' declared in Win32\ApiDeclarations.vb (Windows) or by the stand-in in stubs\.
''' </summary>
Partial Public Module FileIOApiDeclarations

    Public Const GENERIC_READ As Integer = &H80000000
    Public Const GENERIC_WRITE As Integer = &H40000000
    Public Const FILE_SHARE_READ As Integer = &H1
    Public Const FILE_SHARE_WRITE As Integer = &H2
    Public Const OPEN_EXISTING As Integer = 3
    Public Const INVALID_HANDLE_VALUE As Integer = -1
    Public Const ERROR_IO_PENDING As Integer = 997

    <StructLayout(LayoutKind.Sequential)> _
    Public Structure SECURITY_ATTRIBUTES
        Public nLength As Integer
        Public lpSecurityDescriptor As Integer
        Public bInheritHandle As Integer
    End Structure

End Module
