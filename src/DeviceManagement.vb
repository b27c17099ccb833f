Imports System.Runtime.InteropServices

''' <summary>
''' Finds the HID interfaces of a device class and follows their arrival and removal.
''' </summary>
Public Class DeviceManagement

    ' WParam of WM_DEVICECHANGE
    Public Const DBT_DEVICEARRIVAL As Integer = &H8000
    Public Const DBT_DEVICEREMOVECOMPLETE As Integer = &H8004

    ''' <summary>
    ''' Puts the paths of the present interfaces of the class myGuid into devicePathName, from index
    ''' 0. True when at least one is found.
    ''' </summary>
    Public Function FindDeviceFromGuid(ByVal myGuid As Guid, ByRef devicePathName() As String) As Boolean

        Dim DeviceInfoSet As IntPtr = SetupDiGetClassDevs(myGuid, Nothing, 0, DIGCF_PRESENT Or DIGCF_DEVICEINTERFACE)
        Dim MyDeviceInterfaceData As New SP_DEVICE_INTERFACE_DATA
        Dim MemberIndex As Integer = 0
        Dim RequiredSize As Integer

        MyDeviceInterfaceData.cbSize = Marshal.SizeOf(MyDeviceInterfaceData)

        Do While MemberIndex <= UBound(devicePathName) AndAlso _
            SetupDiEnumDeviceInterfaces(DeviceInfoSet, IntPtr.Zero, myGuid, MemberIndex, MyDeviceInterfaceData)

            Dim MyDetailData As New SP_DEVICE_INTERFACE_DETAIL_DATA
            ' cbSize is the size of the structure's fixed part: the Integer and one character,
            ' aligned to 8 bytes on a 64-bit process.
            MyDetailData.cbSize = If(IntPtr.Size = 8, 8, 4 + Marshal.SystemDefaultCharSize)

            If SetupDiGetDeviceInterfaceDetail(DeviceInfoSet, MyDeviceInterfaceData, MyDetailData, Marshal.SizeOf(MyDetailData), RequiredSize, IntPtr.Zero) Then
                devicePathName(MemberIndex) = MyDetailData.DevicePath
            End If
            MemberIndex += 1
        Loop

        SetupDiDestroyDeviceInfoList(DeviceInfoSet)

        Return MemberIndex > 0
    End Function

    ''' <summary>
    ''' Asks for WM_DEVICECHANGE messages about the interfaces of the class classGuid, sent to the
    ''' window formHandle.
    ''' </summary>
    Public Function RegisterForDeviceNotifications(ByVal devicePathName As String, ByVal formHandle As IntPtr, ByVal classGuid As Guid, ByRef deviceNotificationHandle As IntPtr) As Boolean

        Dim DevBroadcastDeviceInterface As New DEV_BROADCAST_DEVICEINTERFACE

        DevBroadcastDeviceInterface.dbcc_size = Marshal.SizeOf(DevBroadcastDeviceInterface)
        DevBroadcastDeviceInterface.dbcc_devicetype = DBT_DEVTYP_DEVICEINTERFACE
        DevBroadcastDeviceInterface.dbcc_classguid = classGuid

        deviceNotificationHandle = RegisterDeviceNotification(formHandle, DevBroadcastDeviceInterface, DEVICE_NOTIFY_WINDOW_HANDLE)

        Return deviceNotificationHandle <> IntPtr.Zero
    End Function

    Public Sub StopReceivingDeviceNotifications(ByVal deviceNotificationHandle As IntPtr)
        UnregisterDeviceNotification(deviceNotificationHandle)
    End Sub

    ''' <summary>
    ''' True when the WM_DEVICECHANGE message m is about a device interface whose path is
    ''' mydevicePathName (case ignored).
    ''' </summary>
    Public Function DeviceNameMatch(ByVal m As Message, ByVal mydevicePathName As String) As Boolean

        ' LParam points to a DEV_BROADCAST_DEVICEINTERFACE: dbcc_devicetype at offset 4, dbcc_name
        ' (a Unicode string) at offset 28.
        If Marshal.ReadInt32(m.LParam, 4) <> DBT_DEVTYP_DEVICEINTERFACE Then Return False

        Dim DeviceNameString As String = Marshal.PtrToStringUni(IntPtr.Add(m.LParam, 28))

        Return String.Compare(DeviceNameString, mydevicePathName, True) = 0
    End Function

End Class
