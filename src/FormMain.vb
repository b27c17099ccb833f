Option Explicit On
Option Strict Off

Imports System.Globalization
Imports System.Runtime.InteropServices

Public Class FormMain

    Private WithEvents oForm1 As Form1 = Nothing

    Private Const HEXA_LOG_MODE = 2

    '=====================================================================================================
    'Key for the wanted frames
    ' A frame's type is identified by its byte at offset 1.
    Const FRAMEKEY_DATETIME As Integer = &H60
    Const FRAMEKEY_RAIN As Integer = &H41
    Const FRAMEKEY_TEMPERATURE As Integer = &H42
    Const FRAMEKEY_WIND As Integer = &H48
    Const FRAMEKEY_BAROMETER As Integer = &H46
    '=====================================================================================================

    '=====================================================================================================
    'Length of the wanted frames
    ' Each value is the index of the frame's last byte. The frame spans that many bytes plus one,
    ' with the checksum in the last two.
    Const FRAMELENGTH_DATETIME As Integer = 11
    Const FRAMELENGTH_RAIN As Integer = 16
    Const FRAMELENGTH_TEMPERATURE As Integer = 11
    Const FRAMELENGTH_WIND As Integer = 10
    Const FRAMELENGTH_BAROMETER As Integer = 7
    '=====================================================================================================

    '=====================================================================================================
    'Some messages used to initialize and synchronize the HID receiving tool
    ' Start sends CI1, then OnDataRead sends CT1, CI2 and CI3, one per received report.
    Const MSG_CI1 As String = "20 00 08 01 00 C7 F5 C8"
    Const MSG_CI2 As String = "07 A1 01 00 20 A1 01 00"
    Const MSG_CI3 As String = "01 20 01 00 20 A1 01 00"
    Const MSG_CT1 As String = "21 09 00 02 00 00 08 00"
    Const MSG_PCR As String = "01 D0 08 01 00 00 00 00" 'Packet Confirmation Request
    '=====================================================================================================

    Private nNotDetectedMessage As Integer = 0

    ''' <summary>
    ''' Last reception time per frame key, used to show the interval since the previous frame of the
    ''' same kind.
    ''' </summary>
    Private oLastReception As New Collection
    ''' <summary>
    ''' 0 means frames are decoded. 2 to 6 are handshake steps advanced by OnDataRead.
    ''' </summary>
    Private status As Integer = 0
    Private bReading As Boolean = False

    Private Sub GetVendorAndProductIDs(ByRef myVendorID As Short, ByRef myProductID As Short)

        ' ----------------------------------------------------------------------------
        ' Chooses the VendorID and ProductID of the device to find.
        ' ----------------------------------------------------------------------------

        Try
            ' The values should match those in the device's descriptor.

            myVendorID = Val("&h" + Me.TextBox_VendorID.Text)
            myProductID = Val("&h" + Me.TextBox_ProductID.Text)

        Catch ex As Exception

        End Try

    End Sub

    Private HIDHandle As Integer
    Private HIDUsage As String
    Private MyDeviceDetected As Boolean
    Private MyDevicePathName As String
    Private MyHID As Hid = New Hid '' ' Declares a class defined in Hid.vb. Notice that 'New' creates an instance of the class.
    Private ReadHandle As Integer
    Private WriteHandle As Integer
    Private DeviceNotificationHandle As IntPtr
    Private ExclusiveAccess As Boolean
    Private MyDeviceManagement As DeviceManagement = New DeviceManagement '' ' Declares a class defined in DeviceManagement.vb.
    ''' <summary>
    ''' Payload bytes gathered across reports until a complete frame is found. Start sizes it to
    ''' 1001 bytes.
    ''' </summary>
    Private GlobalInputReportBuffer As Byte()
    Private GlobalInputReportBufferLength As Integer

    Private Function FindTheHid() As Boolean

        Try
            Dim DevicePathName(127) As String
            Dim Result As Boolean
            Dim MySecurityAttributes As FileIOApiDeclarations.SECURITY_ATTRIBUTES
            Dim MyGuid As System.Guid
            Dim HidGuidString As String
            Dim MySuccess As Boolean
            Dim MemberIndex As Integer
            Dim MyProductID As Short
            Dim MyVendorID As Short

            ' ----------------------------------------------------------------------------
            ' Find the device and, if found, learn the device's capabilities.
            ' ----------------------------------------------------------------------------

            ' To find VendorID and ProductID in the Device Manager, double-click 
            ' the icon for the device and click the Details tab to view the Device Instance Id.
            ' The Device Instance Id string contains 
            ' the VendorID and ProductID.

            MyGuid = System.Guid.Empty

            Result = False
            MyDeviceDetected = False

            ' ----------------

            MySecurityAttributes.lpSecurityDescriptor = Nothing      '' ' Default to NULL.
            MySecurityAttributes.bInheritHandle = True         '' ' Allow to the handle to be inherited by a child process.
            ' nLength must hold the structure's size before the API reads it.
            MySecurityAttributes.nLength = Len(MySecurityAttributes)


            GetVendorAndProductIDs(MyVendorID, MyProductID)

            ' ----------------------------------------------------------------------------
            ' Do the following to find a device by its Vendor ID and Product ID.

            ' First, get the GUID for HIDClass devices from the API.
            ' ----------------------------------------------------------------------------

            HidApiDeclarations.HidD_GetHidGuid(MyGuid) '' ' Fills MyGuid with the HIDClass GUID.

            ' ----------------------------------------------------------------------------
            ' Fill an array with the device path names of all attached HID devices.
            ' ----------------------------------------------------------------------------

            HidGuidString = MyGuid.ToString                          '' ' For debugging.

            Result = MyDeviceManagement.FindDeviceFromGuid(MyGuid, DevicePathName)

            If (Result = True) Then

                '' ' ----------------------------------------------------------------------------
                '' ' If one or more devices were detected, look for the device that matches the VID and PID.
                '' ' Open each detected device in turn and request its Attributes.
                '' ' (Enumeration ends when there are no more detected devices.)
                '' ' ----------------------------------------------------------------------------

                MemberIndex = 0

                ' Walks all 128 slots of DevicePathName, stopping at the first device whose VID
                ' and PID both match.
                Do                                                   '' ' Do until the end of the device list.

                    ' ----------------------------------------------------------------------------
                    '   Open each detected device in turn and request its Vendor ID.
                    ' ----------------------------------------------------------------------------

                    '   Open the handle without read or write access.
                    '   This enables obtaining info on all HID devices,
                    '   even system keyboard and mouse, without read/write access,
                    '   and thus without interfering with Windows.

                    HIDHandle = FileIOApiDeclarations.CreateFile(DevicePathName(MemberIndex), 0, FileIOApiDeclarations.FILE_SHARE_READ Or FileIOApiDeclarations.FILE_SHARE_WRITE, MySecurityAttributes, FileIOApiDeclarations.OPEN_EXISTING, 0, 0)

                    ' If the handle is valid:

                    If (HIDHandle <> FileIOApiDeclarations.INVALID_HANDLE_VALUE) Then

                        ' Set the Size property before calling HidD_GetAttributes.

                        MyHID.DeviceAttributes.Size = Marshal.SizeOf(MyHID.DeviceAttributes)

                        ' ------------------------------------------------------------------------------
                        '    Get the Vendor ID and Product ID for this device.
                        ' ------------------------------------------------------------------------------

                        MySuccess = HidApiDeclarations.HidD_GetAttributes(HIDHandle, MyHID.DeviceAttributes)

                        If (MySuccess = True) Then

                            ' ----------------------------------------------------------------------------
                            '        Find out if the device matches the one we're looking for.
                            ' ----------------------------------------------------------------------------

                            If (((MyHID.DeviceAttributes.VendorID = MyVendorID) And (MyHID.DeviceAttributes.ProductID = MyProductID))) Then
                                ' The matching device's handle stays open in HIDHandle. It is used
                                ' for capabilities and reads, and Shutdown closes it.
                                MyDeviceDetected = True
                                MyDevicePathName = DevicePathName(MemberIndex)
                            Else

                                ' The device doesn't match. 
                                ' Close the handle and try the next device.

                                MyDeviceDetected = False
                                MySuccess = FileIOApiDeclarations.CloseHandle(HIDHandle)
                            End If
                        Else

                            ' There was a problem in retrieving the information.

                            MyDeviceDetected = False
                            MySuccess = FileIOApiDeclarations.CloseHandle(HIDHandle)
                        End If
                    End If

                    MemberIndex = MemberIndex + 1

                    ' Keep looking until we find the device or there are no more left to examine.

                Loop Until ((MyDeviceDetected = True) Or (MemberIndex = UBound(DevicePathName) + 1))

            End If

            ' The form's Handle is registered so that WM_DEVICECHANGE for this device reaches
            ' WndProc.
            If (MyDeviceDetected = True) Then

                ' ------------------------------------------------------------------------------
                '    Register to receive device notifications.
                ' ------------------------------------------------------------------------------

                ' Request to receive a notification when a device is attached or removed.
                ' (IMPORTANT: use the appropriate dbch_devicetype value for devices other than HID devices.)

                Dim success As Boolean =
                    MyDeviceManagement.RegisterForDeviceNotifications(MyDevicePathName, Handle, _
                        MyGuid, DeviceNotificationHandle)

                ' ------------------------------------------------------------------------------
                '    Learn the capabilities of the device.
                ' ------------------------------------------------------------------------------

                MyHID.Capabilities = MyHID.GetDeviceCapabilities(HIDHandle)

                If (success = True) Then

                    ' ----------------------------------------------------------------------------
                    '   Learn the usage of the device.
                    ' ----------------------------------------------------------------------------

                    HIDUsage = MyHID.GetHIDUsage(MyHID.Capabilities)

                    ' ----------------------------------------------------------------------------
                    '   Open the handles used for asynchronous read and write requests to the HID device.
                    ' ----------------------------------------------------------------------------

                    ReadHandle = FileIOApiDeclarations.CreateFile(MyDevicePathName, FileIOApiDeclarations.GENERIC_READ, _
                                                                  FileIOApiDeclarations.FILE_SHARE_READ Or FileIOApiDeclarations.FILE_SHARE_WRITE, _
                                                                   MySecurityAttributes, FileIOApiDeclarations.OPEN_EXISTING, _
                                                                   FileIOApiDeclarations.GENERIC_WRITE, 0)

                    ' If the read handle can't be opened for shared access, the device needs exclusive access.

                    If (ReadHandle = FileIOApiDeclarations.INVALID_HANDLE_VALUE) Then

                        ' With exclusive access set, WriteHandle is not opened.
                        ExclusiveAccess = True

                    Else

                        WriteHandle = FileIOApiDeclarations.CreateFile(MyDevicePathName, FileIOApiDeclarations.GENERIC_WRITE, _
                              FileIOApiDeclarations.FILE_SHARE_READ Or FileIOApiDeclarations.FILE_SHARE_WRITE, _
                               MySecurityAttributes, FileIOApiDeclarations.OPEN_EXISTING, FileIOApiDeclarations.GENERIC_WRITE, 0)

                    End If
                End If

                ' Reset so the detection message is appended rather than replacing the previous
                ' line.
                nNotDetectedMessage = 0
                MyMarshalToForm("Log1", Format(Now, "HH:mm:ss") & " : Device has been detected" + vbCrLf)
                MyMarshalToForm("Log2", vbCrLf)
            Else
                MyMarshalToForm("Log1", Format(Now, "HH:mm:ss") & " : Device not detected" + vbCrLf)
                MyMarshalToForm("Log2", vbCrLf)
                ' Counted after logging, so the first "not detected" line is appended and later
                ' ones replace it.
                nNotDetectedMessage += 1
            End If

            ' If an exception is thrown, the function returns its default, False.
            FindTheHid = MyDeviceDetected

        Catch ex As Exception
        End Try

    End Function

    Private Sub Shutdown()

        Try
            If (HIDHandle <> 0) Then
                FileIOApiDeclarations.CloseHandle(HIDHandle)
                HIDHandle = 0
            End If

            If (ReadHandle <> 0) Then
                FileIOApiDeclarations.CloseHandle(ReadHandle)
                ReadHandle = 0
            End If

            If (WriteHandle <> 0) Then
                FileIOApiDeclarations.CloseHandle(WriteHandle)
                WriteHandle = 0
            End If

            MyDeviceManagement.StopReceivingDeviceNotifications(DeviceNotificationHandle)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' This is the AsyncCallback for WaitRead and runs on a worker thread, not the UI thread.
    ''' </summary>
    Private Sub GetInputReportData(ByVal ar As IAsyncResult)
        ' ------------------------------------------------------------------------------
        '    Retrieve the information from the completed asynchronous read.
        ' ------------------------------------------------------------------------------
        Dim MyInputReportBuffer() As Byte
        Dim MySuccess As Boolean

        Try
            MyInputReportBuffer = Nothing

            ' The delegate was passed as AsyncState by WaitRead so that it can be ended here.
            Dim MyDelegate As ReadInputReportDelegate = CType(ar.AsyncState, ReadInputReportDelegate)

            '' ' End invoke and get the returned values.
            '' ' Parameters passed by reference or returned as the function's value are returned.
            MyDelegate.EndInvoke(MyDeviceDetected, MyInputReportBuffer, MySuccess, ar)
            '' ' The state of the device could have changed before MyDelegate.EndInvoke returns.
            '' ' Therefore, upon returning, check the device's status again.

            If (MyDeviceDetected = False) Then

                ' Reset so this message is appended rather than replacing the last line.
                nNotDetectedMessage = 0
                MyMarshalToForm("Log1", Format(Now, "HH:mm:ss") & " : Device has been lost" + vbCrLf)
                MyMarshalToForm("Log2", vbCrLf)

                ' On loss the handles are closed, and with MyDeviceDetected now False the timer
                ' retries detection.
                Shutdown()

            End If

            ' A failed or incomplete read is not parsed, and no further read is queued from here.
            If ((ar.IsCompleted = True) And (MySuccess = True)) Then

                OnDataRead(MyInputReportBuffer)

            End If

        Catch ex As Exception
            ' A report whose handling fails ends this read chain. As on loss, the handles are
            ' closed and the timer starts reading again.
            bReading = False
            Shutdown()
            MyDeviceDetected = False
        End Try

    End Sub

    Private Function SendToHID(ByVal sMSG As String) As Boolean

        If (MyDeviceDetected) = False Then
            MyDeviceDetected = FindTheHid()
        End If

        Dim o As Hid.OutputReport
        ' Byte 0 is the report ID, sent as 0, and the message values follow from index 1. An
        ' 8-value message therefore needs an output report length of at least 9.
        Dim OutputReportBuffer(MyHID.Capabilities.OutputReportByteLength - 1) As Byte
        Dim Success As Boolean
        Dim nIndex As Integer

        OutputReportBuffer(0) = 0

        nIndex = 1

        ' Each space-separated item is parsed as a hex byte. A value that is not valid hex throws
        ' here.
        For Each sValue As String In sMSG.Split(" "c)
            OutputReportBuffer(nIndex) = Byte.Parse(sValue, NumberStyles.HexNumber)
            nIndex += 1
        Next

        o = New Hid.OutputReport '' ' Create an instance of the OutputReport class.
        Success = o.Write(OutputReportBuffer, WriteHandle)

        System.Console.WriteLine(Format(Now, "HH:mm:ss") & " : " & "Send " & sMSG)

        SendToHID = Success

    End Function

    Private Sub Start(ByVal bRestart As Boolean)

        ' Only the first start, from Load, enables the retry timer and clears both logs. Restarts
        ' keep the log text.
        If (Not bRestart) Then
            Me.Timer1.Enabled = True

            Me.TextBox1.Text = ""
            Me.TextBox2.Text = ""
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 0
        End If

        If (MyDeviceDetected) = False Then
            MyDeviceDetected = FindTheHid()
        End If

        If (MyDeviceDetected) Then

            '--------------------------------------------------------------------''
            'Commence l'initialisation de la réception des trames
            '--------------------------------------------------------------------''

            ReDim GlobalInputReportBuffer(0 To 1000)
            ' Start discards any partially buffered frame bytes.
            GlobalInputReportBufferLength = 0

            SendToHID(MSG_CI1)
            ' Status 2 means the next received report continues the handshake.
            status = 2

            ' The buffer is sized from the device's input report length and reused for every read
            ' in the chain.
            Dim MyInputReportBuffer(MyHID.Capabilities.InputReportByteLength - 1) As Byte

            'Commence la réception des trames en boucle
            WaitRead(MyInputReportBuffer)

        End If

    End Sub

    ' Declare a delegate for the ReadInputReport function.
    Private Delegate Sub ReadInputReportDelegate(ByVal readHandle As Integer, _
                                                 ByVal hidHandle As Integer, _
                                                 ByVal writeHandle As Integer, _
                                                 ByRef myDeviceDetected As Boolean, _
                                                 ByRef readBuffer As Byte(), _
                                                 ByRef success As Boolean _
                                                 )

    Private Function WaitRead(ByRef InputReportBuffer As Byte()) As Integer
        '' ' ----------------------------------------------------------------------------
        '' ' Routine to set up asynchronous reads.
        '' ' ----------------------------------------------------------------------------

        If (MyDeviceDetected) = False Then
            MyDeviceDetected = FindTheHid()
        End If

        Dim result As IAsyncResult
        Dim MyHidReadParam As New Hid.InputReport
        Dim MySuccess As Boolean
        Dim i As Integer

        '' ' ----------------------------------------------------------------------------
        '' ' (Re)Initialize the buffer that receives the Input report.
        '' ' ----------------------------------------------------------------------------

        For i = 0 To InputReportBuffer.GetUpperBound(0)
            ' The buffer is zeroed so bytes not filled by the next report read as 0.
            InputReportBuffer(i) = 0
        Next

        '' ' Declare a delegate to allow the read to be asynchronous.
        '' ' The delegate can be used for BeginInvoke and EndInvoke calls and 
        '' ' takes the same parameters as the function to be called.

        Dim d As New ReadInputReportDelegate(AddressOf MyHidReadParam.Read)

        '' ' Invoke the delegate to call ReadInputReport asynchronously.
        '' ' (The BeginInvoke method accepts all of the same parameters as the delegate.)
        result = d.BeginInvoke(ReadHandle, HIDHandle, WriteHandle, MyDeviceDetected, InputReportBuffer, _
                           MySuccess, _
                           New AsyncCallback(AddressOf GetInputReportData), d)

        ' When the read completes, GetInputReportData receives the filled buffer
        ' and Success, which is True if a report was received, False if not.

    End Function

    Private Function GetHex(ByRef bytes() As Byte, Optional ByVal n As Integer = -1) As String

        Dim i As Integer
        Dim Res As String = ""
        Dim Value As String

        ' n is the last index printed, inclusive, and -1 means the whole array. {&H5, &HAB} gives
        ' "05 AB".
        If n = -1 Then
            n = bytes.Length - 1
        End If

        For i = 0 To n
            Value = Hex(bytes(i))
            If (Len(Value) < 2) Then
                Value = "0" + Value
            End If

            If (Res <> "") Then
                Res = Res + " "
            End If

            Res = Res + Value
        Next
        GetHex = Res
    End Function

    Private GlobalLastDevice As String

    Private Function OnDataRead(ByRef InputReportBuffer As Byte()) As Integer

        ' Guards against re-entry. A call that arrives while a report is being handled returns at
        ' once, without queuing a new read.
        If bReading Then Exit Function
        bReading = True

        ' While status is above zero, each received report only triggers the next handshake
        ' message and its data is not parsed. The sequence is CI1 (sent by Start), then CT1, CI2,
        ' CT1, CI3, CT1, after which status 0 switches to frame decoding.
        If status > 0 Then
            If status = 2 Then
                SendToHID(MSG_CT1)
                status = 3
            ElseIf status = 3 Then
                SendToHID(MSG_CI2)
                status = 4
            ElseIf status = 4 Then
                SendToHID(MSG_CT1)
                status = 5
            ElseIf status = 5 Then
                SendToHID(MSG_CI3)
                status = 6
            ElseIf status = 6 Then
                SendToHID(MSG_CT1)
                status = 0
            End If
        Else

            Console.WriteLine(Format(Now, "HH:mm:ss") & " : " & "(I) " & GetHex(InputReportBuffer))

            Dim Value As String
            Dim Checksum As Long
            Dim i, j, k As Integer

            Dim CompleteFrames As Integer = 0

            ' Byte 1 of each input report holds the number of payload bytes, which start at index
            ' 2. A report with byte 1 = 3 appends bytes 2 to 4 and adds 3 to
            ' GlobalInputReportBufferLength. Bytes that no frame has claimed are dropped once the
            ' report no longer fits the buffer.
            If GlobalInputReportBufferLength + InputReportBuffer(1) >= GlobalInputReportBuffer.Length Then GlobalInputReportBufferLength = 0
            For i = 2 To 1 + InputReportBuffer(1)
                GlobalInputReportBuffer(GlobalInputReportBufferLength + i - 2) = InputReportBuffer(i)
            Next
            GlobalInputReportBufferLength = GlobalInputReportBufferLength + InputReportBuffer(1)

            Console.WriteLine(Format(Now, "HH:mm:ss") & " : " & "(G) " & GetHex(GlobalInputReportBuffer, GlobalInputReportBufferLength - 1))

            For i = 0 To InputReportBuffer.GetUpperBound(0)
                InputReportBuffer(i) = 0
            Next

            Dim sLine As String = ""

            ' ----------------------------------------------------------------------------
            ' À partir de la fin du buffer, décodage hexa des bytes de la trame image
            ' ----------------------------------------------------------------------------
            For i = GlobalInputReportBufferLength - 1 To 1 Step -1
                If (GlobalInputReportBuffer(i) <> 0) Or (sLine <> "") Then
                    If Len(Hex(GlobalInputReportBuffer(i))) < 2 Then
                        Value = "0" & Hex(GlobalInputReportBuffer(i))
                    Else
                        Value = Hex(GlobalInputReportBuffer(i))
                    End If
                    If (sLine <> "") Then
                        sLine = " " & sLine
                    End If
                    sLine = Value + sLine
                End If
            Next
            ' ----------------------------------------------------------------------------

            ' ----------------------------------------------------------------------------
            ' Définition des clés et des longueurs
            ' ----------------------------------------------------------------------------
            Dim Keys() As Integer
            ReDim Keys(4) : Keys(0) = FRAMEKEY_DATETIME : Keys(1) = FRAMEKEY_RAIN : Keys(2) = FRAMEKEY_TEMPERATURE : Keys(3) = FRAMEKEY_WIND : Keys(4) = FRAMEKEY_BAROMETER
            Dim Lengthes() As Integer
            ReDim Lengthes(4) : Lengthes(0) = FRAMELENGTH_DATETIME : Lengthes(1) = FRAMELENGTH_RAIN : Lengthes(2) = FRAMELENGTH_TEMPERATURE : Lengthes(3) = FRAMELENGTH_WIND : Lengthes(4) = FRAMELENGTH_BAROMETER

            ' ----------------------------------------------------------------------------
            ' Recherche d'une trame dans le buffer
            ' ----------------------------------------------------------------------------
            Dim FoundFrameIndex As Integer = 0
            For i = 0 To GlobalInputReportBufferLength - 1
                For j = 0 To Keys.Length - 1
                    ' The type key sits one byte after the frame start, so i is the frame's first
                    ' byte (the flag byte) and i + 1 its key.
                    If GlobalInputReportBuffer(i + 1) = Keys(j) Then
                        'On cherche si l'on a la longueur entière de cette clé
                        Checksum = 0
                        ' The frame is complete only when its last byte, at i + Lengthes(j), is
                        ' already buffered; otherwise it is left in the buffer for a later report.
                        If i + Lengthes(j) < GlobalInputReportBufferLength Then
                            For k = i To i + Lengthes(j) - 2
                                Checksum = Checksum + GlobalInputReportBuffer(k)
                            Next
                            ' The checksum is the sum of every frame byte before the last two,
                            ' stored little-endian in those two. For a barometer frame (length 7,
                            ' so 8 bytes) bytes 0 to 5 are summed and compared with byte 6 + 256 *
                            ' byte 7.
                            If ((GlobalInputReportBuffer(i + Lengthes(j) - 1) + 256 * GlobalInputReportBuffer(i + Lengthes(j))) = Checksum) Then
                                Dim Frame() As Byte
                                ' A frame holds Lengthes(j) + 1 bytes, indices 0 to Lengthes(j).
                                ' The FRAMELENGTH constants are the index of the last byte, not
                                ' the byte count.
                                ReDim Frame(Lengthes(j))
                                For k = i To i + Lengthes(j)
                                    Frame(k - i) = GlobalInputReportBuffer(k)
                                Next

                                TranslateFrame(Frame)

                                FoundFrameIndex = i + Lengthes(j)
                            End If
                        End If
                    End If
                Next
            Next

            ' Everything up to and including the last byte of the last frame found is dropped, and
            ' the rest is moved to the front. For example, with 20 bytes buffered and a frame
            ' ending at index 10, bytes 11 to 19 become bytes 0 to 8 and the length becomes 9.
            If FoundFrameIndex > 0 Then
                For k = FoundFrameIndex + 1 To GlobalInputReportBufferLength
                    GlobalInputReportBuffer(k - FoundFrameIndex - 1) = GlobalInputReportBuffer(k)
                Next
                GlobalInputReportBufferLength = GlobalInputReportBufferLength - (FoundFrameIndex + 1)
                status = 0
            End If

        End If

        ' The 100 ms pause runs on the read callback thread, before the next read is queued.
        System.Threading.Thread.Sleep(100)

        bReading = False

        ' Each handled report queues the next read, so reading continues as a chain. If a read
        ' fails, GetInputReportData does not call this method and the chain stops.
        WaitRead(InputReportBuffer)

    End Function

    ' Declare a delegate for the AccessForm routine.
    Private Delegate Sub MarshalToForm(ByVal action As String, ByVal textToAdd As String)

    Private Sub MyMarshalToForm(ByVal action As String, ByVal textToDisplay As String)

        Dim args(1) As Object
        args(0) = action
        args(1) = textToDisplay

        Dim d As MarshalToForm = New MarshalToForm(AddressOf Me.AccessForm)
        ' GetInputReportData runs off the UI thread, so text box updates must go through Invoke.
        ' Invoke blocks the calling thread until the UI thread has run AccessForm.
        Me.Invoke(d, args)

    End Sub

    Private Sub AccessForm(ByVal action As String, ByVal formText As String)

        Try
            Dim HideDeviceErrMessage As Boolean
            HideDeviceErrMessage = nNotDetectedMessage >= 1

            Dim oTextbox As TextBox = Nothing
            Select Case action
                Case "Log1"
                    oTextbox = Me.TextBox1
                Case "Log2"
                    oTextbox = Me.TextBox2
            End Select

            If Not IsNothing(oTextbox) Then

                ' Once at least one "not detected" message has been logged, the last line is
                ' replaced instead of appended, so repeated retries leave a single line.
                If HideDeviceErrMessage Then
                    Dim lastindex As Integer
                    ' Searching from Length - 2 skips the text's own trailing CrLf, so the match
                    ' is the break before the last line. Remove(lastindex + 2) keeps that break;
                    ' with a single line there is none (-1) and the whole text is replaced.
                    lastindex = oTextbox.Text.LastIndexOf(ControlChars.CrLf, oTextbox.Text.Length - 2)
                    oTextbox.Text = If(lastindex < 0, "", oTextbox.Text.Remove(lastindex + 2))
                End If

                oTextbox.Text = oTextbox.Text + formText

                oTextbox.SelectionStart = oTextbox.Text.Length
                oTextbox.ScrollToCaret()
            End If

        Catch ex As Exception
        End Try

    End Sub

    Private Function TranslateFrame(ByRef Bytes() As Byte) As Integer

        Dim Checksum As Integer
        Dim i As Integer

        Dim InformationLine As String = ""

        InformationLine = GetHex(Bytes)

        MyMarshalToForm("Log1", Format(Now, "HH:mm:ss") & " : " & InformationLine + vbCrLf)

        ''calcul CheckSum
        Checksum = 0
        For i = 0 To Bytes.Length - 3
            Checksum = Checksum + Bytes(i)
        Next

        Dim ChecksumOK As Boolean = False

        Console.Write(Format(Now, "HH:mm:ss") & " : " & "[ " & InformationLine & " ]")

        If Checksum = (Bytes(Bytes.Length - 2) + 256 * Bytes(Bytes.Length - 1)) Then
            Console.WriteLine(" CheckSum OK")

            ChecksumOK = True
        Else
            Console.WriteLine()
        End If

        If ChecksumOK Then
            InformationLine = "OK : "
        Else
            InformationLine = "     : "
        End If

        Dim sDelta As String = ""

        Dim LastReception As Date = Date.FromOADate(0)
        If ChecksumOK Then
            ' Reception times are keyed by the frame type in hex. Temperature frames append the
            ' sensor number (&H42 from sensor 1 gives "421"), so each sensor has its own interval.
            Dim dtType As String = Hex(Bytes(1))
            If Bytes(1) = FRAMEKEY_TEMPERATURE Then
                dtType = dtType & CStr(Bytes(2) Mod 16)
            End If
            Try
                ' Item throws when the key is absent. LastReception then stays at OADate 0 and no
                ' interval is shown.
                LastReception = CDate(oLastReception.Item(dtType))
            Catch ex As Exception
            End Try

            If (LastReception.ToOADate = 0) Then
                sDelta = " "
            Else
                ' The difference in days is converted to whole seconds, rounded down. 0.0005 day
                ' gives 43s.
                sDelta = CStr(Int((Now.ToOADate - LastReception.ToOADate) * 24 * 60 * 60)) & "s"
            End If

            Try
                ' A Collection key cannot be added twice, so the old entry is removed first.
                ' Remove throws when the key is absent, which is ignored.
                oLastReception.Remove(dtType)
            Catch ex As Exception
            End Try
            oLastReception.Add(Now, dtType)
        End If

        InformationLine = InformationLine & " " & sDelta & " : "

        ''Time and Battery extracting
        If (Bytes(1) = FRAMEKEY_WIND) Or
            (Bytes(1) = FRAMEKEY_DATETIME) Or
            (Bytes(1) = FRAMEKEY_RAIN) Then
            ' Flags come from the high nibble of byte 0. Bit 3 set shows "Secteur débranché", and
            ' bit 2 clear shows "Piles chargées". Byte 0 = &H40 gives nibble 4, showing "Piles
            ' vides" only.
            Dim val As Integer = Bytes(0) \ 16
            Dim Powered As Boolean = (val Mod 8) < 4
            Dim Battery As Boolean = val >= 8
            If Battery Then
                InformationLine = InformationLine & "Secteur débranché ; "
            End If
            If Powered Then
                InformationLine = InformationLine & "Piles chargées ; "
            Else
                InformationLine = InformationLine & "Piles vides ; "
            End If
        End If

        If (Bytes(1) = FRAMEKEY_WIND) Then
            Dim DirWind As Double
            Dim TimeWind As Double
            Dim SpeedWind As Double

            ' Speed is a 12-bit value in tenths: byte 4 plus the low nibble of byte 5 times 256.
            ' Byte 4 = &H1E and byte 5 = &H21 give 30 + 256 = 286, that is 28.6.
            SpeedWind = (Bytes(4) + 256 * (Bytes(5) Mod 16)) * 0.1
            ' This second 12-bit value in tenths combines the high nibble of byte 5 with byte 6
            ' shifted by 4 bits. Byte 5 = &H21 and byte 6 = &H03 give 2 + 48 = 50, that is 5.0.
            TimeWind = ((Bytes(5) \ 16) + Bytes(6) * 16) * 0.1
            ' The low nibble of byte 2 selects one of 16 directions 22.5° apart, so 4 gives 90°.
            DirWind = (Bytes(2) Mod 16) * 360 / 16

            InformationLine = InformationLine + "Wind : "
            InformationLine = InformationLine + "(G) " & CStr(SpeedWind) & " m/s ; "
            InformationLine = InformationLine + "(M) " & CStr(TimeWind) & " m/s ; "
            InformationLine = InformationLine + CStr(DirWind) + "°"

            Debug.WriteLine(Format(Now, "HH:mm:ss") & " : " & InformationLine)

            ''Add at main form
            MyMarshalToForm("Log2", Format(Now, "HH:mm:ss") & " : " & InformationLine + vbCrLf)

            ' Values are recorded only while oForm1 is set.
            If (oForm1 IsNot Nothing) Then
                oForm1.WeatherDataManager.Add(1, SpeedWind)
                oForm1.WeatherDataManager.Add(0, TimeWind)
                oForm1.WeatherDataManager.Add(2, DirWind)
            End If
        End If

        If (Bytes(1) = FRAMEKEY_TEMPERATURE) Then

            Dim SensorNumber As Integer
            Dim SensorTemp As Double
            Dim SensorHumidity As Double
            Dim SensorDiscomfort As Double

            SensorNumber = (Bytes(2) Mod 16)
            ' Temperature and the second value are 16-bit little-endian in tenths. Byte 3 = &HD2
            ' and byte 4 = 0 give 21.0.
            SensorTemp = (Bytes(3) + Bytes(4) * 16 * 16) / 10
            SensorHumidity = Bytes(5)
            SensorDiscomfort = (Bytes(6) + Bytes(7) * 16 * 16) / 10

            ' Comfort is the high nibble of byte 2 (the low nibble is the sensor number), and
            ' trend is the high nibble of byte 0.
            Dim Comfort As Integer = Bytes(2) \ 16
            Dim Trend As Integer = Bytes(0) \ 16

            InformationLine = InformationLine & "Sensor " & CStr(SensorNumber) & " : "
            InformationLine = InformationLine & CStr(SensorTemp) & "°C "
            Select Case Trend
                Case 0 : InformationLine = InformationLine & "(=) ; "
                Case 1 : InformationLine = InformationLine & "(+) ; "
                Case 2 : InformationLine = InformationLine & "(-) ; "
                Case Else : InformationLine = InformationLine & "(" & CStr(Trend) & ") ; "
            End Select
            InformationLine = InformationLine & CStr(SensorHumidity) & "% ; "
            InformationLine = InformationLine & CStr(SensorDiscomfort) & "°C ; "
            InformationLine = InformationLine & "Confort(" & CStr(Comfort) & ") "
            Select Case Comfort
                Case 8 : InformationLine = InformationLine & "Non convenable"
                Case 12 : InformationLine = InformationLine & "Neutre"
                Case Else : InformationLine = InformationLine & "?"
            End Select

            ''Add at main form
            MyMarshalToForm("Log2", Format(Now, "HH:mm:ss") & " : " & InformationLine + vbCrLf)

            If (oForm1 IsNot Nothing) Then
                ' Only sensors 0 and 1 are recorded. Other sensor numbers are only logged.
                If (SensorNumber = 0) Then
                    oForm1.WeatherDataManager.Add(3, SensorTemp)
                    oForm1.WeatherDataManager.Add(5, SensorHumidity)
                End If
                If (SensorNumber = 1) Then
                    oForm1.WeatherDataManager.Add(4, SensorTemp)
                    oForm1.WeatherDataManager.Add(6, SensorHumidity)
                End If
            End If
        End If

        If (Bytes(1) = FRAMEKEY_BAROMETER) Then

            Dim BarometerPB As Double
            Dim BarometerPA As Double

            ' Each pressure is 12 bits: the low byte plus the low nibble of the next byte times
            ' 256. Byte 4 = &HF5 and byte 5 = &H33 give 245 + 768 = 1013. The high nibbles of
            ' bytes 5 and 3 hold the two forecast codes shown next.
            BarometerPB = Bytes(4) + (Bytes(5) Mod 16) * 16 * 16
            BarometerPA = Bytes(2) + (Bytes(3) Mod 16) * 16 * 16

            InformationLine = InformationLine & "Baro : "
            InformationLine = InformationLine & "PR=" & CStr(BarometerPB) & "mb ; "
            InformationLine = InformationLine & "PA=" & CStr(BarometerPA) & "mb ; "

            Select Case (Bytes(5) \ 16)
                Case 0 : InformationLine = InformationLine & "Partly Cloudy"
                Case 1 : InformationLine = InformationLine & "Rainy"
                Case 2 : InformationLine = InformationLine & "Cloudy"
                Case 3 : InformationLine = InformationLine & "Sunny"
                Case 4 : InformationLine = InformationLine & "Snowy"
                Case Else : InformationLine = InformationLine & "?"
            End Select

            InformationLine = InformationLine & " => "

            Select Case (Bytes(3) \ 16)
                Case 0 : InformationLine = InformationLine & "Partly Cloudy"
                Case 1 : InformationLine = InformationLine & "Rainy"
                Case 2 : InformationLine = InformationLine & "Cloudy"
                Case 3 : InformationLine = InformationLine & "Sunny"
                Case 4 : InformationLine = InformationLine & "Snowy"
                Case Else : InformationLine = InformationLine & "?"
            End Select

            ''Add at main form
            MyMarshalToForm("Log2", Format(Now, "HH:mm:ss") & " : " & InformationLine + vbCrLf)

            If (oForm1 IsNot Nothing) Then
                oForm1.WeatherDataManager.Add(7, BarometerPB)
            End If
        End If

        ''===============================================
        ''Rain Gauge Rev2
        If (Bytes(1) = FRAMEKEY_RAIN) Then

            Dim RainRate As Double
            Dim RainH1 As Double
            Dim RainH24 As Double
            Dim RainAccu As Double

            ' Each rain value is 16-bit little-endian in hundredths of an inch, converted to
            ' millimetres. A raw value of 100 is 1.00 in, that is 25.4 mm.
            RainRate = (Bytes(2) + Bytes(3) * 16 * 16) / 100 * 25.4
            RainH1 = (Bytes(4) + Bytes(5) * 16 * 16) / 100 * 25.4
            RainH24 = (Bytes(6) + Bytes(7) * 16 * 16) / 100 * 25.4
            RainAccu = (Bytes(8) + Bytes(9) * 16 * 16) / 100 * 25.4

            InformationLine = InformationLine & "Rain : "
            InformationLine = InformationLine & "Rate = " & CStr(RainRate) & " mm/h ; "
            InformationLine = InformationLine & "1h = " & CStr(RainH1) & " mm ; "
            InformationLine = InformationLine & "24h  = " & CStr(RainH24) & " mm ; "
            InformationLine = InformationLine & "Accum = " & CStr(RainAccu) & " mm "
            ' Bytes 12 to 14 are shown as the start date and bytes 11:10 as hour:minute, all
            ' inside the 17-byte rain frame.
            InformationLine = InformationLine & "since " & Format(Bytes(12), "00") & "/" & Format(Bytes(13), "00") & "/" & Format(Bytes(14), "00") & " "
            InformationLine = InformationLine + Format(Bytes(11), "00") + ":" + Format(Bytes(10), "00")

            ''Add at main form
            MyMarshalToForm("Log2", Format(Now, "HH:mm:ss") & " : " & InformationLine + vbCrLf)

            If (oForm1 IsNot Nothing) Then
                oForm1.WeatherDataManager.Add(8, RainH1)
            End If

        End If
        '===============================================

        If (Bytes(1) = FRAMEKEY_DATETIME) Then

            Dim DateTimeWarning As Integer
            ' The low two bits of byte 0's high nibble give the radio signal level, 0 to 3, so all
            ' four cases are covered.
            DateTimeWarning = (Bytes(0) \ 16) Mod 4

            InformationLine = InformationLine & "Date/Time : "
            InformationLine = InformationLine & Format(Bytes(6), "00") & "/" & Format(Bytes(7), "00") & "/" & Format(Bytes(8), "00") & " "
            InformationLine = InformationLine & Format(Bytes(5), "00") & ":" & Format(Bytes(4), "00") & " ; "
            InformationLine = InformationLine & "GMT "

            ' Bit 7 of byte 9 is the offset's sign and the low 7 bits its size. &H81 shows "-01".
            If Bytes(9) < 128 Then
                InformationLine = InformationLine & "+"
            Else
                InformationLine = InformationLine & "-"
            End If
            InformationLine = InformationLine & Format(Bytes(9) Mod 128, "00") & " ; "

            Select Case DateTimeWarning
                Case 0 : InformationLine = InformationLine & " RadioFreq désactivée"
                Case 1 : InformationLine = InformationLine & " RadioFreq en recherche ou signal faible"
                Case 2 : InformationLine = InformationLine & " RadioFreq signal moyen"
                Case 3 : InformationLine = InformationLine & " RadioFreq signal fort"
            End Select

            ''Add at main form
            MyMarshalToForm("Log2", Format(Now, "HH:mm:ss") & " : " & InformationLine + vbCrLf)

        End If


    End Function

    Private Sub FormMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        If Not IsNothing(oForm1) Then
            oForm1.Close()
        End If

        Me.Timer1.Enabled = False


        Shutdown()


    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Try
            '' The OS sends a WM_DEVICECHANGE message when a device with the DBT_DEVNODES_CHANGED 
            '' event is attached or removed.

            If (m.Msg = WindowsMessages.WM_DEVICECHANGE) Then
                OnDeviceChange(m)
            End If

            ' Every message, including WM_DEVICECHANGE, is still passed to the base form.
            MyBase.WndProc(m)

        Catch ex As Exception

        End Try

    End Sub

    Friend Sub OnDeviceChange(ByVal m As System.Windows.Forms.Message)


        Try
            If (m.WParam.ToInt32 = DeviceManagement.DBT_DEVICEARRIVAL) Then

                '' If WParam contains DBT_DEVICEARRIVAL, a device has been attached.
                '' Find out if it's the device we're communicating with.
                If (MyDeviceManagement.DeviceNameMatch(m, MyDevicePathName)) = True Then
                    ' A reattached device reruns the whole handshake, but without clearing the
                    ' logs.
                    Start(True)
                End If

            ElseIf (m.WParam.ToInt32 = DeviceManagement.DBT_DEVICEREMOVECOMPLETE) Then


                If (MyDeviceManagement.DeviceNameMatch(m, MyDevicePathName)) = True Then
                    '' Set myDeviceDetected False so the program knows to look for the device 
                    ' again, even with the device path unchanged

                    nNotDetectedMessage = 0
                    MyMarshalToForm("Log1", Format(Now, "HH:mm:ss") & " : Device has been removed" + vbCrLf)
                    MyMarshalToForm("Log2", vbCrLf)

                    ' The handles are closed before the flag is cleared. Timer1 then calls Start
                    ' every second until the device is found again.
                    Shutdown()

                    MyDeviceDetected = False

                End If
            End If

        Catch ex As Exception
        End Try

    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Timer1 fires every 1000 ms. It retries only while no device is detected.
        If (Not MyDeviceDetected) Then
            Start(True)
        End If
    End Sub

    Private Sub FormMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        oForm1 = New Form1
        oForm1.Show()
        FormMain_Move(sender, e)
        Start(False)
    End Sub

    ''' <summary>
    ''' Closing oForm1 also closes this form.
    ''' </summary>
    Private Sub oForm1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles oForm1.FormClosed

        Me.oForm1 = Nothing
        Me.Close()

    End Sub

    Private Sub FormMain_Move(sender As Object, e As EventArgs) Handles Me.Move
        If Not IsNothing(oForm1) Then
            ' Keeps oForm1 placed against this form's right edge, top-aligned.
            oForm1.Left = Me.Left + Me.Width
            oForm1.Top = Me.Top
        End If
    End Sub

    Private Sub FormMain_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        If Not IsNothing(oForm1) Then
            oForm1.Left = Me.Left + Me.Width
            oForm1.Top = Me.Top
        End If
    End Sub

End Class
