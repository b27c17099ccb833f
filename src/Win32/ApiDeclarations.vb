Imports System.Text

' Windows declarations of the API functions that the program calls. Off Windows the project
' compiles the stand-ins of stubs\ in their place (see WMR100Test.vbproj).

Partial Public Module FileIOApiDeclarations

    ''' <summary>
    ''' Auto picks the Unicode entry point for the device path; the handle comes back as an Integer,
    ''' so a failed open shows as INVALID_HANDLE_VALUE (-1).
    ''' </summary>
    Public Declare Auto Function CreateFile Lib "kernel32.dll" (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByRef lpSecurityAttributes As SECURITY_ATTRIBUTES, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As Integer) As Integer
    Public Declare Function CloseHandle Lib "kernel32.dll" (ByVal hObject As Integer) As Boolean
    ''' <summary>
    ''' The buffer and OVERLAPPED are raw pointers, so Hid.Transfer's unmanaged blocks stay put
    ''' while a read is pending; Declare sets the last error that Transfer checks for
    ''' ERROR_IO_PENDING.
    ''' </summary>
    Public Declare Function ReadFile Lib "kernel32.dll" (ByVal hFile As Integer, ByVal lpBuffer As IntPtr, ByVal nNumberOfBytesToRead As Integer, ByRef lpNumberOfBytesRead As Integer, ByVal lpOverlapped As IntPtr) As Boolean
    Public Declare Function WriteFile Lib "kernel32.dll" (ByVal hFile As Integer, ByVal lpBuffer As IntPtr, ByVal nNumberOfBytesToWrite As Integer, ByRef lpNumberOfBytesWritten As Integer, ByVal lpOverlapped As IntPtr) As Boolean
    ''' <summary>
    ''' With bWait True the call blocks until the pending transfer ends, then gives its byte count.
    ''' </summary>
    Public Declare Function GetOverlappedResult Lib "kernel32.dll" (ByVal hFile As Integer, ByVal lpOverlapped As IntPtr, ByRef lpNumberOfBytesTransferred As Integer, ByVal bWait As Boolean) As Boolean

End Module

Partial Public Module HidApiDeclarations

    Public Declare Sub HidD_GetHidGuid Lib "hid.dll" (ByRef HidGuid As Guid)
    Public Declare Function HidD_GetAttributes Lib "hid.dll" (ByVal HidDeviceObject As Integer, ByRef Attributes As HIDD_ATTRIBUTES) As Boolean
    ''' <summary>
    ''' The block received must be released with HidD_FreePreparsedData once HidP_GetCaps has read
    ''' it.
    ''' </summary>
    Public Declare Function HidD_GetPreparsedData Lib "hid.dll" (ByVal HidDeviceObject As Integer, ByRef PreparsedData As IntPtr) As Boolean
    Public Declare Function HidD_FreePreparsedData Lib "hid.dll" (ByVal PreparsedData As IntPtr) As Boolean
    ''' <summary>
    ''' Returns a status that equals HIDP_STATUS_SUCCESS when Capabilities was filled.
    ''' </summary>
    Public Declare Function HidP_GetCaps Lib "hid.dll" (ByVal PreparsedData As IntPtr, ByRef Capabilities As HIDP_CAPS) As Integer

End Module

Partial Public Module DeviceManagementApiDeclarations

    ''' <summary>
    ''' ClassGuid is ByRef so a pointer to the GUID is passed; the returned set must be freed with
    ''' SetupDiDestroyDeviceInfoList.
    ''' </summary>
    Public Declare Auto Function SetupDiGetClassDevs Lib "setupapi.dll" (ByRef ClassGuid As Guid, ByVal Enumerator As String, ByVal hwndParent As Integer, ByVal Flags As Integer) As IntPtr
    ''' <summary>
    ''' Returns False once MemberIndex passes the last interface, which ends FindDeviceFromGuid's
    ''' loop.
    ''' </summary>
    Public Declare Function SetupDiEnumDeviceInterfaces Lib "setupapi.dll" (ByVal DeviceInfoSet As IntPtr, ByVal DeviceInfoData As IntPtr, ByRef InterfaceClassGuid As Guid, ByVal MemberIndex As Integer, ByRef DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA) As Boolean
    ''' <summary>
    ''' Auto keeps the character size in step with the CharSet.Auto detail structure and its
    ''' 256-character path.
    ''' </summary>
    Public Declare Auto Function SetupDiGetDeviceInterfaceDetail Lib "setupapi.dll" (ByVal DeviceInfoSet As IntPtr, ByRef DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA, ByRef DeviceInterfaceDetailData As SP_DEVICE_INTERFACE_DETAIL_DATA, ByVal DeviceInterfaceDetailDataSize As Integer, ByRef RequiredSize As Integer, ByVal DeviceInfoData As IntPtr) As Boolean
    Public Declare Function SetupDiDestroyDeviceInfoList Lib "setupapi.dll" (ByVal DeviceInfoSet As IntPtr) As Boolean
    ''' <summary>
    ''' Returns zero on failure; otherwise WM_DEVICECHANGE messages matching the filter go to
    ''' hRecipient.
    ''' </summary>
    Public Declare Auto Function RegisterDeviceNotification Lib "user32.dll" (ByVal hRecipient As IntPtr, ByRef NotificationFilter As DEV_BROADCAST_DEVICEINTERFACE, ByVal Flags As Integer) As IntPtr
    Public Declare Function UnregisterDeviceNotification Lib "user32.dll" (ByVal Handle As IntPtr) As Boolean

End Module

Namespace USB

    Partial Public Module WindowApiDeclarations

        Public Declare Auto Function FindWindow Lib "user32.dll" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
        ''' <summary>
        ''' GW_CHILD gives the first child and GW_HWNDNEXT the next sibling; zero ends a walk.
        ''' </summary>
        Public Declare Function GetWindow Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal uCmd As Integer) As IntPtr
        Public Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
        ''' <summary>
        ''' For WM_GETTEXT, wParam is the StringBuilder's capacity in characters, counting the
        ''' terminating null.
        ''' </summary>
        Public Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As StringBuilder) As IntPtr

    End Module

End Namespace
