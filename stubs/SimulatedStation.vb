' STAND-IN (stubs\): a simulated USB weather station in place of the real one, which is not on
' these machines, and the kernel32, hid, setupapi and user32 functions that the program calls on
' it, written in managed code. Off Windows the project compiles this file in place of the
' declarations of src\Win32\ApiDeclarations.vb.
'
' The station is plugged in while the environment variable STATION_DATA names a file of hex bytes:
' the byte stream that a station sends, frames with their checksums, separated by spaces and line
' breaks. It shows one HID interface, VendorID 0FDE and ProductID CA01, with input and output
' reports of 9 bytes. It answers each output report with one empty input report (byte 1 = 0) and
' otherwise reads the file out as input reports: byte 0 = 0, byte 1 = the count of bytes that
' follow (at most 7), then those bytes. Once the file is read out it is unplugged: the next read
' fails and enumeration no longer finds it.

Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices

Public Module SimulatedStation

    Public Const DEVICE_PATH As String = "\\?\hid#vid_0fde&pid_ca01#simulated#{4d1e55b2-f16f-11cf-88cb-001111000030}"
    Public ReadOnly HID_GUID As New Guid("4d1e55b2-f16f-11cf-88cb-001111000030")
    Friend Const REPORT_LENGTH As Short = 9

    Private oLock As New Object
    Private sDataFile As String = Nothing
    Private oData() As Byte = New Byte() {}
    Private iPosition As Integer = 0
    Private iAnswers As Integer = 0
    Private iLastHandle As Integer = 100
    Private oHandles As New List(Of Integer)

    ''' <summary>
    ''' True while STATION_DATA names a file that is not read out. A file other than the one
    ''' loaded is a new station plugged in.
    ''' </summary>
    Friend Function IsPlugged() As Boolean
        SyncLock oLock
            Dim sFile As String = Environment.GetEnvironmentVariable("STATION_DATA")
            If Not File.Exists(sFile) Then Return False
            If sFile <> sDataFile Then
                sDataFile = sFile
                oData = Array.ConvertAll(File.ReadAllText(sFile).Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries), _
                                         Function(s) Byte.Parse(s, NumberStyles.HexNumber))
                iPosition = 0
                iAnswers = 0
            End If
            Return iPosition < oData.Length
        End SyncLock
    End Function

    Friend Function IsOpen(ByVal iHandle As Integer) As Boolean
        SyncLock oLock
            Return oHandles.Contains(iHandle) AndAlso IsPlugged()
        End SyncLock
    End Function

    Friend Function Open(ByVal sPath As String) As Integer
        SyncLock oLock
            If sPath <> DEVICE_PATH OrElse Not IsPlugged() Then Return FileIOApiDeclarations.INVALID_HANDLE_VALUE
            iLastHandle += 1
            oHandles.Add(iLastHandle)
            Return iLastHandle
        End SyncLock
    End Function

    Friend Function Close(ByVal iHandle As Integer) As Boolean
        SyncLock oLock
            Return oHandles.Remove(iHandle)
        End SyncLock
    End Function

    ''' <summary>
    ''' Fills oReport with the next input report: the answer to an output report, else the next
    ''' bytes of the file.
    ''' </summary>
    Friend Function ReadReport(ByVal iHandle As Integer, ByVal oReport() As Byte) As Boolean
        SyncLock oLock
            If Not IsOpen(iHandle) Then Return False
            Array.Clear(oReport, 0, oReport.Length)
            If iAnswers > 0 Then
                iAnswers -= 1
            Else
                Dim iCount As Integer = Math.Min(REPORT_LENGTH - 2, oData.Length - iPosition)
                oReport(1) = CByte(iCount)
                Array.Copy(oData, iPosition, oReport, 2, iCount)
                iPosition += iCount
            End If
            Return True
        End SyncLock
    End Function

    Friend Function WriteReport(ByVal iHandle As Integer) As Boolean
        SyncLock oLock
            If Not IsOpen(iHandle) Then Return False
            iAnswers += 1
            Return True
        End SyncLock
    End Function

End Module

Partial Public Module FileIOApiDeclarations

    Public Function CreateFile(ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByRef lpSecurityAttributes As SECURITY_ATTRIBUTES, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As Integer) As Integer
        Return SimulatedStation.Open(lpFileName)
    End Function

    Public Function CloseHandle(ByVal hObject As Integer) As Boolean
        Return SimulatedStation.Close(hObject)
    End Function

    ' Every transfer ends at once: none is ever left pending.
    Public Function ReadFile(ByVal hFile As Integer, ByVal lpBuffer As IntPtr, ByVal nNumberOfBytesToRead As Integer, ByRef lpNumberOfBytesRead As Integer, ByVal lpOverlapped As IntPtr) As Boolean
        Dim oReport(nNumberOfBytesToRead - 1) As Byte
        If Not SimulatedStation.ReadReport(hFile, oReport) Then Return False
        Marshal.Copy(oReport, 0, lpBuffer, oReport.Length)
        lpNumberOfBytesRead = oReport.Length
        Return True
    End Function

    Public Function WriteFile(ByVal hFile As Integer, ByVal lpBuffer As IntPtr, ByVal nNumberOfBytesToWrite As Integer, ByRef lpNumberOfBytesWritten As Integer, ByVal lpOverlapped As IntPtr) As Boolean
        If Not SimulatedStation.WriteReport(hFile) Then Return False
        lpNumberOfBytesWritten = nNumberOfBytesToWrite
        Return True
    End Function

    Public Function GetOverlappedResult(ByVal hFile As Integer, ByVal lpOverlapped As IntPtr, ByRef lpNumberOfBytesTransferred As Integer, ByVal bWait As Boolean) As Boolean
        Return False
    End Function

End Module

Partial Public Module HidApiDeclarations

    Public Sub HidD_GetHidGuid(ByRef HidGuid As Guid)
        HidGuid = SimulatedStation.HID_GUID
    End Sub

    Public Function HidD_GetAttributes(ByVal HidDeviceObject As Integer, ByRef Attributes As HIDD_ATTRIBUTES) As Boolean
        If Not SimulatedStation.IsOpen(HidDeviceObject) Then Return False
        Attributes.VendorID = &HFDES
        Attributes.ProductID = &HCA01S
        Return True
    End Function

    Public Function HidD_GetPreparsedData(ByVal HidDeviceObject As Integer, ByRef PreparsedData As IntPtr) As Boolean
        If Not SimulatedStation.IsOpen(HidDeviceObject) Then Return False
        PreparsedData = New IntPtr(HidDeviceObject)
        Return True
    End Function

    Public Function HidD_FreePreparsedData(ByVal PreparsedData As IntPtr) As Boolean
        Return True
    End Function

    Public Function HidP_GetCaps(ByVal PreparsedData As IntPtr, ByRef Capabilities As HIDP_CAPS) As Integer
        Capabilities.InputReportByteLength = REPORT_LENGTH
        Capabilities.OutputReportByteLength = REPORT_LENGTH
        Return HIDP_STATUS_SUCCESS
    End Function

End Module

Partial Public Module DeviceManagementApiDeclarations

    ' The device information set is the station's one interface, found while it is plugged in.
    Public Function SetupDiGetClassDevs(ByRef ClassGuid As Guid, ByVal Enumerator As String, ByVal hwndParent As Integer, ByVal Flags As Integer) As IntPtr
        Return New IntPtr(1)
    End Function

    Public Function SetupDiEnumDeviceInterfaces(ByVal DeviceInfoSet As IntPtr, ByVal DeviceInfoData As IntPtr, ByRef InterfaceClassGuid As Guid, ByVal MemberIndex As Integer, ByRef DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA) As Boolean
        Return MemberIndex = 0 AndAlso InterfaceClassGuid = SimulatedStation.HID_GUID AndAlso SimulatedStation.IsPlugged()
    End Function

    Public Function SetupDiGetDeviceInterfaceDetail(ByVal DeviceInfoSet As IntPtr, ByRef DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA, ByRef DeviceInterfaceDetailData As SP_DEVICE_INTERFACE_DETAIL_DATA, ByVal DeviceInterfaceDetailDataSize As Integer, ByRef RequiredSize As Integer, ByVal DeviceInfoData As IntPtr) As Boolean
        DeviceInterfaceDetailData.DevicePath = SimulatedStation.DEVICE_PATH
        Return True
    End Function

    Public Function SetupDiDestroyDeviceInfoList(ByVal DeviceInfoSet As IntPtr) As Boolean
        Return True
    End Function

    ' The stand-in sends no notification: the registration is a token, the window's own handle.
    Public Function RegisterDeviceNotification(ByVal hRecipient As IntPtr, ByRef NotificationFilter As DEV_BROADCAST_DEVICEINTERFACE, ByVal Flags As Integer) As IntPtr
        Return hRecipient
    End Function

    Public Function UnregisterDeviceNotification(ByVal Handle As IntPtr) As Boolean
        Return Handle <> IntPtr.Zero
    End Function

End Module
