Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Public Class FormMainTests

    ''' <summary>
    ''' Shared frames built with Frame, so the two checksum bytes follow the data bytes.
    ''' </summary>
    Private Shared ReadOnly WIND As String = Frame(&H0, &H48, &HC, &HC, &H34, &HF0, &H1, &H0, &H20)
    Private Shared ReadOnly SENSOR0 As String = Frame(&H0, &H42, &HC0, &HD7, &H0, &H28, &H4A, &H0, &H20, &H0)

    ''' <summary>
    ''' Starts the program's main form on the test thread, runs oAction with it and Form1, then
    ''' closes them.
    ''' </summary>
    Private Shared Sub RunFormMain(ByVal oAction As Action(Of FormMain, Form1))
        ' FormMain opens Form1 itself, so the second form is found among the open forms.
        Using oFormMain As New FormMain
            oFormMain.Show()
            Try
                oAction.Invoke(oFormMain, Application.OpenForms.OfType(Of Form1).Single())
            Finally
                ' Closing in Finally keeps a failed assertion from leaving the form open for the
                ' next test.
                oFormMain.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub StationFrames_ReachBothLogsAndTheManager()
        ' Six frames are sent, so six OK lines are expected in the second log.
        Dim sData As String = Frame(&H30, &H60, &H0, &H0, &H1E, &HE, &H10, &HC, &H1A, &H1) & WIND & SENSOR0 &
            Frame(&H10, &H42, &HC1, &H53, &H0, &H41, &H13, &H0, &H20, &H0) &
            Frame(&H0, &H46, &HF1, &H23, &HF5, &H33) &
            Frame(&H0, &H41, &H0, &H0, &H5, &H0, &H1E, &H0, &HC8, &H0, &H0, &H8, &H1, &H9, &H1A)
        WithStation(sData, Sub() RunFormMain(
            Sub(oFormMain, oForm1)
                ' Form1 opens flush against the right edge of FormMain.
                Assert.Equal(oFormMain.Left + oFormMain.Width, oForm1.Left)
                ' The station is reported lost once its data runs out, so waiting for that line
                ' means every frame has been read and logged.
                Assert.True(Pump(Function() oFormMain.TextBox1.Text.Contains("Device has been lost"), 15))

                Dim sLog1 As String = oFormMain.TextBox1.Text
                Assert.Contains("Device has been detected", sLog1)
                ' The first log shows each frame without its FF FF header but with its checksum.
                ' The bytes of WIND sum to 421, written A5 01 little-endian.
                Assert.Contains(" : 00 48 0C 0C 34 F0 01 00 20 A5 01" & vbCrLf, sLog1)
                Assert.Equal(6, Regex.Matches(oFormMain.TextBox2.Text, " : OK : ").Count)
                For Each sDecoded As String In {"Date/Time : 16/12/26 14:30 ; GMT +01", "Wind : (G) ", "Sensor 0 : ", "Sensor 1 : ",
                                                "Baro : PR=1013mb ; PA=1009mb ; Sunny => Cloudy", "Rain : Rate = 0 mm/h"}
                    Assert.Contains(sDecoded, oFormMain.TextBox2.Text)
                Next

                Dim oManager As WeatherDataManager = oForm1.WeatherDataManager
                Dim dbExpected() As Double = {3.1, 5.2, 270, 21.5, 8.3, 40, 65, 1013, 1.27}
                For i As Integer = 0 To 8
                    ' The mean of each slot over the last hour must equal the value decoded from
                    ' the frames, to six decimals.
                    Assert.Equal(dbExpected(i), oManager.GetMeanValue(i, 60), 6)
                Next
            End Sub))
    End Sub

    <Fact>
    Public Sub MissingStation_LeavesOneRetriedLine_AndQuitterClosesBothForms()
        WithStation(Nothing, Sub() RunFormMain(
            Sub(oFormMain, oForm1)
                ' Over 2.5 s the detection is retried, yet the log must hold only one line.
                Pump(Function() False, 2.5)
                Assert.Matches("^\d\d:\d\d:\d\d : Device not detected\r\n$", oFormMain.TextBox1.Text)

                ' Quit on Form1 must close FormMain as well as itself.
                oForm1.ToolStripMenuItem_Quit.PerformClick()
                Pump(Function() oFormMain.IsDisposed, 2)
                Assert.True(oForm1.IsDisposed)
                Assert.True(oFormMain.IsDisposed)
            End Sub))
    End Sub

    ''' <summary>
    ''' Enough frames with a wrong checksum to fill the 1001-byte frame buffer come before a good one.
    ''' </summary>
    <Fact>
    Public Sub FramesWithAWrongChecksum_AreNotDecoded_AndReadingGoesOn()
        ' The bytes of this frame sum to 642, so Frame ends it with 82 02. Raising the low byte to
        ' 83 breaks the sum and leaves the frame's length unchanged.
        Dim sBadBarometer As String = Frame(&H0, &H46, &HF1, &H23, &HF5, &H33).Replace("82 02", "83 02")
        ' Each bad frame is ten bytes with its FF FF header, so 101 of them make 1010 bytes before
        ' the good SENSOR0 frame. That is more than the buffer holds.
        WithStation(String.Concat(Enumerable.Repeat(sBadBarometer, 101)) & SENSOR0, Sub() RunFormMain(
            Sub(oFormMain, oForm1)
                Assert.True(Pump(Function() oFormMain.TextBox1.Text.Contains("Device has been lost"), 40))
                Assert.Contains("Sensor 0 : ", oFormMain.TextBox2.Text)
                Assert.DoesNotContain("Baro", oFormMain.TextBox2.Text)
                ' No barometer reading reached the manager, so its hourly mean is NaN.
                Assert.True(Double.IsNaN(oForm1.WeatherDataManager.GetMeanValue(7, 60)))
            End Sub))
    End Sub

    <Fact>
    Public Sub DeviceRemoval_ActsOnlyWhenItNamesTheStation()
        WithStation(String.Concat(Enumerable.Repeat(SENSOR0, 30)), Sub() RunFormMain(
            Sub(oFormMain, oForm1)
                ' Waiting for the first decoded frame ensures the three handles are open before
                ' any removal arrives.
                Assert.True(Pump(Function() oFormMain.TextBox2.Text.Contains("Sensor 0"), 10))

                ' A removal naming another device must leave the log and the handles untouched.
                SendRemoval(oFormMain, "\\?\hid#vid_046d&pid_c52b#other#{4d1e55b2-f16f-11cf-88cb-001111000030}")
                Assert.DoesNotContain("Device has been removed", oFormMain.TextBox1.Text)

                ' The three private handles are read by reflection so SimulatedStation can report
                ' whether each is still open.
                Dim iHandles() As Integer = {"HIDHandle", "ReadHandle", "WriteHandle"}.Select(
                    Function(s) CInt(GetType(FormMain).GetField(s, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oFormMain))).ToArray()
                Assert.All(iHandles, Sub(h) Assert.True(SimulatedStation.IsOpen(h)))

                ' A removal naming the station's own path closes all three handles and logs the
                ' removal.
                SendRemoval(oFormMain, SimulatedStation.DEVICE_PATH)
                Assert.Contains("Device has been removed", oFormMain.TextBox1.Text)
                Assert.All(iHandles, Sub(h) Assert.False(SimulatedStation.IsOpen(h)))
            End Sub))
    End Sub

    ''' <summary>
    ''' Hands FormMain a WM_DEVICECHANGE removal whose DEV_BROADCAST_DEVICEINTERFACE names sPath.
    ''' </summary>
    Private Shared Sub SendRemoval(ByVal oFormMain As FormMain, ByVal sPath As String)
        ' DEV_BROADCAST_DEVICEINTERFACE has a 28-byte fixed part: size, device type, reserved and
        ' class GUID. The path follows in UTF-16 with its null terminator, two bytes per
        ' character.
        Dim oBroadcast As IntPtr = Marshal.AllocHGlobal(28 + 2 * (sPath.Length + 1))
        Try
            ' The size field covers the whole buffer, header and name together.
            Marshal.WriteInt32(oBroadcast, 0, 28 + 2 * (sPath.Length + 1))
            Marshal.WriteInt32(oBroadcast, 4, DeviceManagementApiDeclarations.DBT_DEVTYP_DEVICEINTERFACE)
            Marshal.Copy((sPath & ChrW(0)).ToCharArray(), 0, IntPtr.Add(oBroadcast, 28), sPath.Length + 1)
            ' OnDeviceChange is called directly rather than posted, so it runs before the buffer
            ' is freed.
            oFormMain.OnDeviceChange(Message.Create(oFormMain.Handle, WindowsMessages.WM_DEVICECHANGE, New IntPtr(DeviceManagement.DBT_DEVICEREMOVECOMPLETE), oBroadcast))
        Finally
            Marshal.FreeHGlobal(oBroadcast)
        End Try
    End Sub

End Class
