Imports System.Threading

Public Class WeatherDataManagerTests

    ' 200 ms, in minutes
    Private Const RECENT As Double = 0.2 / 60

    <Fact>
    Public Sub MeanAndMax_KeepToTheirWindow_AndAreNaNWithoutReadings()
        ' A new manager has no readings, so means and maxima are NaN rather than zero.
        Dim oManager As New WeatherDataManager
        Assert.False(oManager.HasData)
        Assert.True(Double.IsNaN(oManager.GetMeanValue(3, 15)))
        Assert.True(Double.IsNaN(oManager.GetMaxValue(3, 15)))

        oManager.Add(3, 10)
        ' The sleep puts the first reading outside the 200 ms window, while the next two fall
        ' inside it.
        Thread.Sleep(300)
        oManager.Add(3, 20)
        oManager.Add(3, 30)

        Assert.True(oManager.HasData)
        ' Over 15 minutes all three readings count: mean (10 + 20 + 30) / 3 = 20, max 30. Over
        ' RECENT only 20 and 30 count, giving a mean of 25.
        Assert.Equal(20, oManager.GetMeanValue(3, 15), 9)
        Assert.Equal(30, oManager.GetMaxValue(3, 15), 9)
        Assert.Equal(25, oManager.GetMeanValue(3, RECENT), 9)
        Assert.Equal(25, oManager.GetPanelValue(3, RECENT, -1), 9)
        ' A slot that never received a reading gives NaN even while other slots hold data.
        Assert.True(Double.IsNaN(oManager.GetMeanValue(4, 15)))
    End Sub

    <Fact>
    Public Sub WindDirectionMean_IsTheMeanDirection()
        Dim oManager As New WeatherDataManager
        oManager.Add(2, 350)
        oManager.Add(2, 10)
        Assert.Equal(0, oManager.GetMeanValue(2, 15), 6)

        oManager.Add(2, 80)
        oManager.Add(2, 100)
        ' With 80° and 100° added, the four unit vectors sum to equal x and y parts of 2 cos 10°,
        ' so the mean is 45°.
        Assert.InRange(oManager.GetMeanValue(2, 15), 44, 46)
    End Sub

    <Fact>
    Public Sub Rain_SumsTheRisesOfItsSpan_AndIsNaNWhenStale()
        Dim oManager As New WeatherDataManager
        Assert.True(Double.IsNaN(oManager.GetRainValue(60, 15)))

        oManager.Add(8, 1.0)
        oManager.Add(8, 1.5)
        ' The station's count falls back: no rain
        oManager.Add(8, 0.2)
        oManager.Add(8, 0.7)
        ' Rises count and falls do not. 1.0 → 1.5 adds 0.5, 1.5 → 0.2 adds nothing, and 0.2 → 0.7
        ' adds 0.5, for a total of 1.0.
        Assert.Equal(1.0, oManager.GetRainValue(60, 15), 9)
        ' The panel's rain value for slot 8 over 60 minutes matches GetRainValue.
        Assert.Equal(1.0, oManager.GetPanelValue(8, 15, 60), 9)

        Thread.Sleep(300)
        oManager.Add(8, 2.0)
        ' Only the rises between readings of the span count
        Assert.Equal(0, oManager.GetRainValue(RECENT, 15), 9)
        Thread.Sleep(50)
        ' The last reading is now about 50 ms old, beyond the 1.2 ms limit given as 0.02 / 60
        ' minutes, so the value is NaN.
        Assert.True(Double.IsNaN(oManager.GetRainValue(60, 0.02 / 60)))
    End Sub

    <Fact>
    Public Sub UpdateIntervalAndQuality_FollowTheReadings()
        Dim oManager As New WeatherDataManager
        ' With fewer than two readings there is no gap, so the interval stays 0. Quality is 0
        ' before any reading and 1 after the first.
        Assert.Equal(0, oManager.GetSensorUpdateInterval(7))
        Assert.Equal(0, oManager.GetSensorQuality(7))

        oManager.Add(7, 1013)
        Assert.Equal(0, oManager.GetSensorUpdateInterval(7))
        Assert.Equal(1, oManager.GetSensorQuality(7))

        Thread.Sleep(300)
        oManager.Add(7, 1013)
        Thread.Sleep(200)
        oManager.Add(7, 1013)
        ' The shortest gap
        Assert.InRange(oManager.GetSensorUpdateInterval(7), 0.15, 0.35)
        ' Quality stays 1 just after a reading.
        Assert.Equal(1, oManager.GetSensorQuality(7))

        ' Overdue readings lower the quality: about 3 received of 1.5 s / 0.2 s expected
        Thread.Sleep(1000)
        Assert.InRange(oManager.GetSensorQuality(7), 0.2, 0.6)
    End Sub

    <Fact>
    Public Sub ValeurHeureArray_HoldsTheSpanOldestFirst()
        Dim oManager As New WeatherDataManager
        oManager.Add(4, 1)
        Thread.Sleep(300)
        oManager.Add(4, 2)
        oManager.Add(5, 50)
        oManager.Add(4, 3)

        ' Here the span is in seconds: 3600 keeps every reading of slot 4, oldest first, and
        ' leaves out slot 5's.
        Dim oValues() As ValeurHeure = oManager.GetValeurHeureArray(4, 3600)
        Assert.Equal({1.0, 2.0, 3.0}, oValues.Select(Function(o) o.Valeur))
        Assert.True(oValues(0).Heure < oValues(1).Heure)
        ' A 0.2 s span drops the reading taken before the 300 ms sleep.
        Assert.Equal({2.0, 3.0}, oManager.GetValeurHeureArray(4, 0.2).Select(Function(o) o.Valeur))
        Assert.Equal(oValues(2).Heure, oManager.GetLastUpdateDate(4))
        ' LastUpdateDate is the time of the latest reading of any slot, here slot 4's. A slot
        ' never read gives Nothing.
        Assert.Equal(oValues(2).Heure, oManager.LastUpdateDate)
        Assert.Equal(Nothing, oManager.GetLastUpdateDate(6))
    End Sub

    <Fact>
    Public Sub ReadThreadAdds_WhileTheUIThreadReads()
        Dim oManager As New WeatherDataManager
        Dim oError As Exception = Nothing
        Dim oWriter As New Thread(Sub()
                                      Try
                                          For i As Integer = 1 To 20000
                                              ' i Mod 9 spreads the readings over slots 0 to 8
                                              ' while this thread keeps reading.
                                              oManager.Add(i Mod 9, i)
                                          Next
                                      Catch ex As Exception
                                          oError = ex
                                      End Try
                                  End Sub)
        oWriter.Start()
        Do While oWriter.IsAlive
            oManager.GetMeanValue(2, 15)
            oManager.GetRainValue(60, 15)
            oManager.GetSensorQuality(4)
        Loop
        Assert.Null(oError)
        ' 20000 = 9 × 2222 + 2, so slot 4 gets 2222 readings, and none may be lost to the
        ' concurrent reads.
        Assert.Equal(20000 \ 9, oManager.GetValeurHeureArray(4, 3600).Length)
    End Sub

End Class
