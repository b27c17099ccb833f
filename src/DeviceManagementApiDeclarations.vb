Imports System.Runtime.InteropServices

''' <summary>
''' setupapi and user32 functions that find HID interfaces and ask for device notifications: the
''' constants and structures. The functions are declared in Win32\ApiDeclarations.vb (Windows) or
''' by the stand-in in stubs\.
''' </summary>
Partial Public Module DeviceManagementApiDeclarations

    Public Const DIGCF_PRESENT As Integer = &H2
    Public Const DIGCF_DEVICEINTERFACE As Integer = &H10
    Public Const DEVICE_NOTIFY_WINDOW_HANDLE As Integer = 0
    Public Const DBT_DEVTYP_DEVICEINTERFACE As Integer = 5

    <StructLayout(LayoutKind.Sequential)> _
    Public Structure SP_DEVICE_INTERFACE_DATA
        Public cbSize As Integer
        Public InterfaceClassGuid As Guid
        Public Flags As Integer
        Public Reserved As IntPtr
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Public Structure SP_DEVICE_INTERFACE_DETAIL_DATA
        Public cbSize As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=256)> Public DevicePath As String
    End Structure

    ''' <summary>
    ''' Header of the notification filter and of a WM_DEVICECHANGE message's LParam; the device
    ''' path (dbcc_name) follows dbcc_classguid, at offset 28.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure DEV_BROADCAST_DEVICEINTERFACE
        Public dbcc_size As Integer
        Public dbcc_devicetype As Integer
        Public dbcc_reserved As Integer
        Public dbcc_classguid As Guid
        Public dbcc_name As Short
    End Structure

End Module

Public Module WindowsMessages

    Public Const WM_DEVICECHANGE As Integer = &H219

End Module
