''' <summary>
''' Appends one line to sensor_wmr100.csv only during the minute where the current time, rounded to
''' the nearest multiple of CSVUpdateInterval minutes, matches the current minute; otherwise Write
''' returns 1. oNextWriteDate, set to that rounded time plus the interval, stops a second line in
''' the same minute. Each line has the yyyyMMddHHmm time and then the qualities of sensors 3, 4, 7,
''' 0 and 8, in that order. Each quality is multiplied by 100 and cut to a whole number, so 0.876 is
''' written as 87.
''' </summary>
Public Class WeatherDataWriter_Sensor

    Protected oWeatherDataManager As WeatherDataManager = Nothing

    Property WeatherDataManager() As WMR100_Test.WeatherDataManager
        Get
            Return oWeatherDataManager
        End Get
        Set(ByVal Value As WMR100_Test.WeatherDataManager)
            oWeatherDataManager = Value
        End Set
    End Property

    Private oNextWriteDate As Date = Nothing

    Sub New(ByRef oWeatherDataManager As WeatherDataManager)
        Me.WeatherDataManager = oWeatherDataManager
    End Sub

    Public Function Write() As Integer
        Dim oADate As Double
        oADate = Now().ToOADate

        oADate = Int((oADate * 24 * 60) / oOptions.CSVUpdateInterval + 0.5) / (24 * 60 / oOptions.CSVUpdateInterval)

        If Int(oADate * 24 * 60 + 0.49999) <> Int(Now().ToOADate * 24 * 60) Then Return 1
        If Not IsNothing(oNextWriteDate) Then
            If Now() < oNextWriteDate Then Return 1
        End If
        oNextWriteDate = Date.FromOADate(oADate).AddMinutes(oOptions.CSVUpdateInterval)

        Dim oWriter As New System.IO.StreamWriter("sensor_wmr100.csv", True)

        oWriter.Write(Format(Date.FromOADate(oADate), "yyyyMMddHHmm"))
        oWriter.Write("," & Int(oWeatherDataManager.GetSensorQuality(3) * 100))
        oWriter.Write("," & Int(oWeatherDataManager.GetSensorQuality(4) * 100))
        oWriter.Write("," & Int(oWeatherDataManager.GetSensorQuality(7) * 100))
        oWriter.Write("," & Int(oWeatherDataManager.GetSensorQuality(0) * 100))
        oWriter.Write("," & Int(oWeatherDataManager.GetSensorQuality(8) * 100))
        oWriter.WriteLine()
        oWriter.Close()

        Return 0
    End Function
End Class
