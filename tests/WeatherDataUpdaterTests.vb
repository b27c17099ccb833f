Imports System.IO

Public Class WeatherDataUpdaterTests

    <Fact>
    Public Sub Update_ReadsTheNewTextOfTheStationWindow()
        ' Each file is the text of one child window. 1.txt is absent, so that window reads as
        ' empty.
        Dim sFolder As String = NewFolder()
        File.WriteAllText(Path.Combine(sFolder, "0.txt"), "barometer = 1013" & vbCrLf & "Indoor temp =21.5" & vbCrLf & "Indoor hum =40" & vbCrLf)
        ' The labels use different separators ("=", "= " and a space alone), and the numbers use a
        ' point even under the French culture set below.
        File.WriteAllText(Path.Combine(sFolder, "2.txt"), "outdoor temp =-3.5" & vbCrLf & "outdoor hum =65" & vbCrLf & "rain =2.4" & vbCrLf &
                          "speed= 3.2" & vbCrLf & "dir 270" & vbCrLf & "average 2.1" & vbCrLf)
        Environment.SetEnvironmentVariable("STATION_WINDOW", sFolder)
        Try
            InFrench(Sub()
                         Dim oManager As New WeatherDataManager
                         Dim oUpdater As New WeatherDataUpdater(oManager)

                         ' Update returns 0 when it found new text and 1 when no window changed.
                         Assert.Equal(0, oUpdater.Update())
                         ' Slots 0 to 8 hold average wind, speed, direction, inside temperature,
                         ' outside temperature, inside humidity, outside humidity, barometer and
                         ' rain.
                         Dim dbExpected() As Double = {2.1, 3.2, 270, 21.5, -3.5, 40, 65, 1013, 2.4}
                         For i As Integer = 0 To 8
                             Assert.Equal(dbExpected(i), oManager.GetMeanValue(i, 60), 6)
                         Next

                         Assert.Equal(1, oUpdater.Update())
                         ' Unchanged text adds no reading, so slot 4 keeps one value.
                         Assert.Single(oManager.GetValeurHeureArray(4, 60))

                         File.AppendAllText(Path.Combine(sFolder, "2.txt"), "outdoor temp =-4.5" & vbCrLf)
                         ' Only the appended line is read, giving a second outside temperature.
                         Assert.Equal(0, oUpdater.Update())
                         Assert.Equal({-3.5, -4.5}, oManager.GetValeurHeureArray(4, 60).Select(Function(o) o.Valeur))

                         ' One window is cleared and written again, shorter than before, while the other grows.
                         File.WriteAllText(Path.Combine(sFolder, "0.txt"), "Indoor temp =22" & vbCrLf)
                         File.AppendAllText(Path.Combine(sFolder, "2.txt"), "outdoor hum =70" & vbCrLf)
                         ' The rewritten, shorter window is read from its start and adds 22 to
                         ' slot 3. The grown window adds only its new humidity line.
                         Assert.Equal(0, oUpdater.Update())
                         Assert.Equal({21.5, 22}, oManager.GetValeurHeureArray(3, 60).Select(Function(o) o.Valeur))
                         Assert.Equal({65.0, 70}, oManager.GetValeurHeureArray(6, 60).Select(Function(o) o.Valeur))
                     End Sub)
        Finally
            ' Clearing the variable removes the station window for later tests.
            Environment.SetEnvironmentVariable("STATION_WINDOW", Nothing)
        End Try
    End Sub

End Class
