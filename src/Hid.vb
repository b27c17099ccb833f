Imports System.Runtime.InteropServices
Imports System.Threading

''' <summary>
''' A HID device: its attributes and capabilities, and its input and output reports.
''' </summary>
Public Class Hid

    Public DeviceAttributes As HidApiDeclarations.HIDD_ATTRIBUTES
    Public Capabilities As HidApiDeclarations.HIDP_CAPS

    Public Function GetDeviceCapabilities(ByVal hidHandle As Integer) As HidApiDeclarations.HIDP_CAPS

        Dim PreparsedData As IntPtr
        Dim MyCapabilities As New HidApiDeclarations.HIDP_CAPS

        If HidApiDeclarations.HidD_GetPreparsedData(hidHandle, PreparsedData) Then
            HidApiDeclarations.HidP_GetCaps(PreparsedData, MyCapabilities)
            HidApiDeclarations.HidD_FreePreparsedData(PreparsedData)
        End If

        Return MyCapabilities
    End Function

    Public Function GetHIDUsage(ByVal MyCapabilities As HidApiDeclarations.HIDP_CAPS) As String
        Return "Usage page " & Hex(MyCapabilities.UsagePage) & ", usage " & Hex(MyCapabilities.Usage)
    End Function

    ''' <summary>
    ''' Reads into or writes from buffer on a handle opened with FILE_FLAG_OVERLAPPED, and waits for
    ''' the transfer to end. The buffer and the OVERLAPPED structure live in unmanaged memory until
    ''' then.
    ''' </summary>
    Private Shared Function Transfer(ByVal bRead As Boolean, ByVal handle As Integer, ByVal buffer() As Byte) As Boolean

        Dim NonManagedBuffer As IntPtr = Marshal.AllocHGlobal(buffer.Length)
        Dim NonManagedOverlapped As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(NativeOverlapped)))
        Dim NumberOfBytes As Integer
        Dim Success As Boolean

        Try
            Marshal.StructureToPtr(New NativeOverlapped, NonManagedOverlapped, False)
            If bRead Then
                Success = FileIOApiDeclarations.ReadFile(handle, NonManagedBuffer, buffer.Length, NumberOfBytes, NonManagedOverlapped)
            Else
                Marshal.Copy(buffer, 0, NonManagedBuffer, buffer.Length)
                Success = FileIOApiDeclarations.WriteFile(handle, NonManagedBuffer, buffer.Length, NumberOfBytes, NonManagedOverlapped)
            End If

            If (Not Success) AndAlso Marshal.GetLastWin32Error = FileIOApiDeclarations.ERROR_IO_PENDING Then
                Success = FileIOApiDeclarations.GetOverlappedResult(handle, NonManagedOverlapped, NumberOfBytes, True)
            End If

            If Success And bRead Then
                Marshal.Copy(NonManagedBuffer, buffer, 0, Math.Min(NumberOfBytes, buffer.Length))
            End If
            Return Success
        Finally
            Marshal.FreeHGlobal(NonManagedBuffer)
            Marshal.FreeHGlobal(NonManagedOverlapped)
        End Try
    End Function

    Public Class InputReport

        ''' <summary>
        ''' Reads one input report into readBuffer. A failed read means the device is gone:
        ''' myDeviceDetected becomes False.
        ''' </summary>
        Public Sub Read(ByVal readHandle As Integer, ByVal hidHandle As Integer, ByVal writeHandle As Integer, ByRef myDeviceDetected As Boolean, ByRef readBuffer() As Byte, ByRef success As Boolean)
            success = Transfer(True, readHandle, readBuffer)
            If Not success Then myDeviceDetected = False
        End Sub

    End Class

    Public Class OutputReport

        Public Function Write(ByVal reportBuffer() As Byte, ByVal deviceHandle As Integer) As Boolean
            Return Transfer(False, deviceHandle, reportBuffer)
        End Function

    End Class

End Class
