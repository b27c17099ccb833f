Imports System.IO
Imports System.Reflection

Public Class Form1Tests

    ''' <summary>
    ''' Feeds one or two readings to each slot except 4 and 6, so the outside sensors stay
    ''' unreceived. Slot 2 gets 350 then 10, and slot 8 gets 1.0 then 3.4.
    ''' </summary>
    Private Shared Sub AddReadings(ByVal oManager As WeatherDataManager)
        oManager.Add(0, 5)
        oManager.Add(1, 10)
        oManager.Add(2, 350)
        oManager.Add(2, 10)
        oManager.Add(3, 21.5)
        oManager.Add(5, 40)
        oManager.Add(7, 1013)
        oManager.Add(8, 1.0)
        oManager.Add(8, 3.4)
    End Sub

    <Fact>
    Public Sub Panel_ShowsTheReadingsEachSecond()
        ' The labels are checked under the French culture, so decimals carry a comma.
        InFrench(Sub()
                     Using oForm1 As New Form1
                         oForm1.Show()
                         AddReadings(oForm1.WeatherDataManager)
                         ' The panel refreshes on a one-second timer, so the barometer label is
                         ' awaited for up to 3 s. The other labels are read after it.
                         Assert.True(Pump(Function() oForm1.Label_Barometer.Text = "1013 hPa", 3))

                         Assert.Equal(Format(oForm1.WeatherDataManager.LastUpdateDate, "dd/MM/yyyy HH:mm:ss"), oForm1.Label_DateHeure.Text)
                         ' Wind readings are multiplied by 3.6 for display: 5 in slot 0 becomes
                         ' 18,0 km/h and 10 in slot 1 becomes 36,0 km/h.
                         Assert.Equal("18,0 km/h", oForm1.Label_WindSpeed.Text)
                         Assert.Equal("36,0 km/h", oForm1.Label_WindGust.Text)
                         ' 350° and 10° average to 0°, not to the arithmetic 180°, because slot 2
                         ' is averaged as directions.
                         Assert.Equal("0°", oForm1.Label_WindDirection.Text)
                         Assert.Equal("21,5°C", oForm1.Label_InsideTemperature.Text)
                         Assert.Equal("40%", oForm1.Label_InsideHumidity.Text)
                         ' Slots 4 and 6 never received a reading, so their labels show dashes.
                         Assert.Equal("--,-°C", oForm1.Label_OutsideTemperature.Text)
                         Assert.Equal("--%", oForm1.Label_OutsideHumidity.Text)
                         ' Rain is the rise of slot 8 within each span: 3.4 − 1.0 = 2.4 mm for all
                         ' three spans.
                         Assert.Equal("2,4 mm", oForm1.Label_Last5MinutesRain.Text)
                         Assert.Equal("2,4 mm", oForm1.Label_LastHourRain.Text)
                         Assert.Equal("2,4 mm", oForm1.Label_Last24hoursRain.Text)
                         ' A sensor has quality 1 right after its first reading, shown as 100%.
                         Assert.Equal("Intérieur (100%)", oForm1.GroupBox_Inside.Text)
                         Assert.Equal("Baromètre (100%)", oForm1.GroupBox_Barometer.Text)
                         Assert.Equal("Anémomètre (100%)", oForm1.GroupBox_Wind.Text)
                         ' A sensor never received is overdue: its age follows its quality
                         Assert.StartsWith("Extérieur (0%) (", oForm1.GroupBox_Outside.Text)
                     End Using
                 End Sub)
    End Sub

    ''' <summary>
    ''' With a one-minute interval each minute is a slot, written during its first half.
    ''' </summary>
    Private Shared Function WriteOneSlot(ByVal sFile As String) As String()
        Dim sLines() As String = Nothing
        InFolder(NewFolder(), Sub()
                                  Using oForm1 As New Form1
                                      ' The interval is set before Show, so the first ticks
                                      ' already use one-minute slots.
                                      oOptions.CSVUpdateInterval = 1
                                      AddReadings(oForm1.WeatherDataManager)
                                      oForm1.Show()
                                      ' Up to 40 s are allowed because a line is written only
                                      ' while the clock is in the first half of a minute.
                                      Assert.True(Pump(Function() File.Exists(sFile), 40))
                                      ' The next ticks are in the same slot
                                      Pump(Function() False, 2.2)
                                      ' The 2.2 s wait lets at least two more one-second ticks
                                      ' pass, so a single line shows that they wrote nothing new.
                                      sLines = File.ReadAllLines(sFile)
                                  End Using
                              End Sub)
        Return sLines
    End Function

    <Fact>
    Public Sub WeatherCsv_GetsOneLineASlot()
        Dim sLines() As String = WriteOneSlot("wmr100.csv")
        Assert.Single(sLines)
        ' The file uses a point as decimal separator and -999 for a slot without readings. Its
        ' values follow the panel's: speeds in km/h, direction 0, rain 2.4.
        Assert.Matches("^\d{12},18,36,0,21.5,-999,40,-999,1013,2.4$", sLines(0))
        ' The first twelve characters stamp the slot to the minute, which here is the current
        ' minute.
        Assert.Equal(Format(Now, "yyyyMMddHHmm"), sLines(0).Substring(0, 12))
    End Sub

    <Fact>
    Public Sub SensorCsv_GetsOneLineASlot()
        Dim sLines() As String = WriteOneSlot("sensor_wmr100.csv")
        Assert.Single(sLines)
        ' Quality of slots 3, 4, 7, 0 and 8
        Assert.Matches("^\d{12},100,0,100,100,\d+$", sLines(0))
    End Sub

    <Fact>
    Public Sub StartStop_StopsAndRestartsTheUpdates()
        Using oForm1 As New Form1
            oForm1.Show()
            ' The first click stops the updates and relabels the item with its start text.
            oForm1.ToolStripMenuItem_StartStop.PerformClick()
            Assert.Equal("Démarrer", oForm1.ToolStripMenuItem_StartStop.Text)

            oForm1.WeatherDataManager.Add(7, 1013)
            ' A reading added while stopped must not reach the panel over more than one tick, so
            ' the barometer keeps its dashed form.
            Pump(Function() False, 1.5)
            Assert.Equal("---- hPa", oForm1.Label_Barometer.Text)

            oForm1.ToolStripMenuItem_StartStop.PerformClick()
            Assert.Equal("Arrêter", oForm1.ToolStripMenuItem_StartStop.Text)
            ' The second click restarts the updates, and the pending reading appears within a tick
            ' or two.
            Assert.True(Pump(Function() oForm1.Label_Barometer.Text = "1013 hPa", 3))
        End Using
    End Sub

    <Fact>
    Public Sub About_ShowsTheNameAndVersion()
        Dim sShown As String = Nothing
        ' The timer runs on the test thread, so its ticks are handled inside the modal box's own
        ' message loop.
        Using oForm1 As New Form1, oTimer As New Timer With {.Interval = 300}
            ' The box is modal: the timer reads it and closes it.
            AddHandler oTimer.Tick, Sub()
                                        For Each oForm As Form In Application.OpenForms
                                            If oForm.Text = "A propos de..." Then
                                                ' All private string fields of the box are joined,
                                                ' so the name and version are found whichever field
                                                ' holds them.
                                                sShown = String.Join("|", oForm.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic) _
                                                                     .Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) f.GetValue(oForm)))
                                                oForm.Close()
                                                Exit For
                                            End If
                                        Next
                                    End Sub
            oForm1.Show()
            ' The timer starts before the click because PerformClick does not return until the box
            ' is closed.
            oTimer.Start()
            oForm1.ToolStripMenuItem_About.PerformClick()
        End Using
        Dim oName As AssemblyName = GetType(Form1).Assembly.GetName()
        ' The box must show the assembly's name and full version, separated by a space.
        Assert.Contains(oName.Name & " " & oName.Version.ToString, sShown)
    End Sub

    <Fact>
    Public Sub SensorMode_OpensTheOutdoorReception_DataModeClosesIt()
        Using oForm1 As New Form1
            oForm1.Show()
            ' Two readings of slot 4, 200 ms apart, give the sensor a measured update interval and
            ' two values to draw.
            oForm1.WeatherDataManager.Add(4, 8.3)
            Threading.Thread.Sleep(200)
            oForm1.WeatherDataManager.Add(4, 8.5)

            oForm1.ToolStripMenuItem_SensorMode.PerformClick()
            Dim oView As Form_Sensor = Application.OpenForms.OfType(Of Form_Sensor).Single()
            ' The view takes its interval and its readings from the manager when it opens.
            Assert.Equal(oForm1.WeatherDataManager.GetSensorUpdateInterval(4), oView.UserControl_Sensor1.UpdateInterval)
            Assert.Equal({8.3, 8.5}, oView.UserControl_Sensor1.ValeurHeureArray.Select(Function(o) o.Valeur))

            oForm1.ToolStripMenuItem_DataMode.PerformClick()
            Assert.Empty(Application.OpenForms.OfType(Of Form_Sensor))

            ' Closed by its own box, then the menu again
            oForm1.ToolStripMenuItem_SensorMode.PerformClick()
            Application.OpenForms.OfType(Of Form_Sensor).Single().Close()
            ' Data mode after the view has closed itself must not fail, and sensor mode then opens
            ' exactly one new view.
            oForm1.ToolStripMenuItem_DataMode.PerformClick()
            oForm1.ToolStripMenuItem_SensorMode.PerformClick()
            Assert.Single(Application.OpenForms.OfType(Of Form_Sensor))
        End Using
    End Sub

    <Fact>
    Public Sub SensorView_FillsTheSlotsWhereReadingsArrived()
        Using oControl As New UserControl_Sensor With {.Size = New Size(608, 80)}
            ' Six slots of ten minutes, 100 pixels each; readings in the 3rd and the last
            oControl.UpdateInterval = 600
            ' Readings 1900 s and 100 s old fall in the 1800–2400 s and 0–600 s slots counted from
            ' the right. Those are the third and sixth slots from the left.
            oControl.ValeurHeureArray = {New ValeurHeure(1, Now.AddSeconds(-1900)), New ValeurHeure(1, Now.AddSeconds(-100))}
            Using oBitmap As New Bitmap(608, 80)
                oControl.DrawToBitmap(oBitmap, New Rectangle(0, 0, 608, 80))
                ' x = 54 + 100 i samples one point inside each slot at a fixed height. A slot
                ' counts as filled when that pixel is sea green.
                Dim bFilled() As Boolean = Enumerable.Range(0, 6).Select(Function(i) oBitmap.GetPixel(54 + i * 100, 50).ToArgb = Color.SeaGreen.ToArgb).ToArray()
                Assert.Equal({False, False, True, False, False, True}, bFilled)
            End Using
        End Using
    End Sub

End Class
