''' <summary>
''' Appends one line to wmr100.csv only during the minute where the current time lands on a multiple
''' of CSVUpdateInterval minutes: with an interval of 10, 12:04 gives 724/10+0.5=72.9, which becomes
''' 720 minutes, or 12:00, and does not match the current minute, so Write returns 1.
''' oNextWriteDate, set to the boundary plus the interval, stops a second write in the same minute.
''' Each line has the yyyyMMddHHmm time and then nine values, one per index from 0 to 8: the maximum
''' for 1, rain for 8 and means for the rest. Values 0 and 1 are multiplied by 3.6, NaN becomes
''' -999, and a decimal comma becomes a dot.
''' </summary>
Public Class WeatherDataWriter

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
        Dim d As Double
        Dim oADate As Double

        oADate = Now().ToOADate
        oADate = Int((oADate * 24 * 60) / oOptions.CSVUpdateInterval + 0.5) / (24 * 60 / oOptions.CSVUpdateInterval)

        If Int(oADate * 24 * 60 + 0.49999) <> Int(Now().ToOADate * 24 * 60) Then Return 1
        If Not IsNothing(oNextWriteDate) Then
            If Now() < oNextWriteDate Then Return 1
        End If
        oNextWriteDate = Date.FromOADate(oADate).AddMinutes(oOptions.CSVUpdateInterval)

        Dim i As Integer

        Dim oWriter As New System.IO.StreamWriter("wmr100.csv", True)

        oWriter.Write(Format(Date.FromOADate(oADate), "yyyyMMddHHmm"))
        For i = 0 To 8
            If i = 1 Then
                d = oWeatherDataManager.GetMaxValue(i, oOptions.CSVUpdateInterval)
            ElseIf i = 8 Then
                d = oWeatherDataManager.GetRainValue(oOptions.CSVUpdateInterval, 5)
            Else
                d = oWeatherDataManager.GetMeanValue(i, oOptions.CSVUpdateInterval)
            End If
            If Double.IsNaN(d) Then
                oWriter.Write(",-999")
            Else
                If i = 1 Or i = 0 Then d = d * 3.6
                oWriter.Write("," & Replace(Format(d, "0.##"), ",", "."))
            End If
        Next
        oWriter.WriteLine()
        oWriter.Close()

        Return 0
    End Function
End Class
