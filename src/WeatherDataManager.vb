''' <summary>
''' Mesures météo gardées par voie avec leur heure d'arrivée : 0 vent moyen (m/s), 1 rafale (m/s),
''' 2 direction (°), 3 température intérieure, 4 température extérieure, 5 humidité intérieure,
''' 6 humidité extérieure, 7 pression (hPa), 8 pluie (mm).
''' FormMain adds from its read thread while Form1 reads on the UI thread, so every access locks.
''' </summary>
Public Class WeatherDataManager

    ' The longest span asked for is 24 hours (1440 minutes): older readings are dropped.
    Private Const MAX_AGE_MINUTES As Double = 1440

    Private oLock As New Object
    Private oReadings(8) As List(Of ValeurHeure)
    Private oLastUpdateDate As Date = Nothing

    Public Sub New()
        For i As Integer = 0 To oReadings.Length - 1
            oReadings(i) = New List(Of ValeurHeure)
        Next
    End Sub

#Region " Propriétés "

    Public ReadOnly Property HasData() As Boolean
        Get
            Return LastUpdateDate <> Nothing
        End Get
    End Property

    ''' <summary>
    ''' Time of the newest reading of any slot.
    ''' </summary>
    Public ReadOnly Property LastUpdateDate() As Date
        Get
            SyncLock oLock
                Return oLastUpdateDate
            End SyncLock
        End Get
    End Property

#End Region

#Region " Méthodes "

    Public Sub Add(ByVal iSlot As Integer, ByVal dbValue As Double)
        SyncLock oLock
            Dim oNow As Date = Now
            oReadings(iSlot).Add(New ValeurHeure(dbValue, oNow))
            Do While oReadings(iSlot)(0).Heure < oNow.AddMinutes(-MAX_AGE_MINUTES)
                oReadings(iSlot).RemoveAt(0)
            Loop
            oLastUpdateDate = oNow
        End SyncLock
    End Sub

    ''' <summary>
    ''' Time of the slot's newest reading; Nothing while it has none.
    ''' </summary>
    Public Function GetLastUpdateDate(ByVal iSlot As Integer) As Date
        SyncLock oLock
            If oReadings(iSlot).Count = 0 Then Return Nothing
            Return oReadings(iSlot)(oReadings(iSlot).Count - 1).Heure
        End SyncLock
    End Function

    ''' <summary>
    ''' The slot's readings of the last dbSeconds seconds, oldest first.
    ''' </summary>
    Public Function GetValeurHeureArray(ByVal iSlot As Integer, ByVal dbSeconds As Double) As ValeurHeure()
        SyncLock oLock
            Dim oFrom As Date = Now.AddSeconds(-dbSeconds)
            Return oReadings(iSlot).FindAll(Function(o) o.Heure >= oFrom).ToArray()
        End SyncLock
    End Function

    ''' <summary>
    ''' Mean of the slot's readings of the last dbMinutes minutes; NaN when there is none.
    ''' </summary>
    Public Function GetMeanValue(ByVal iSlot As Integer, ByVal dbMinutes As Double) As Double
        Dim oValues() As ValeurHeure = GetValeurHeureArray(iSlot, dbMinutes * 60)
        If oValues.Length = 0 Then Return Double.NaN

        If iSlot = 2 Then
            ' Direction : moyenne des vecteurs, pour que 350° et 10° donnent 0° et non 180°
            Dim dbSin As Double = 0
            Dim dbCos As Double = 0
            For Each o As ValeurHeure In oValues
                dbSin += Math.Sin(o.Valeur * Math.PI / 180)
                dbCos += Math.Cos(o.Valeur * Math.PI / 180)
            Next
            ' Rounding keeps a residue just below 0 from showing as 360.
            Return (Math.Round(Math.Atan2(dbSin, dbCos) * 180 / Math.PI, 6) + 360) Mod 360
        End If

        Return oValues.Average(Function(o) o.Valeur)
    End Function

    ''' <summary>
    ''' Largest of the slot's readings of the last dbMinutes minutes; NaN when there is none.
    ''' </summary>
    Public Function GetMaxValue(ByVal iSlot As Integer, ByVal dbMinutes As Double) As Double
        Dim oValues() As ValeurHeure = GetValeurHeureArray(iSlot, dbMinutes * 60)
        If oValues.Length = 0 Then Return Double.NaN
        Return oValues.Max(Function(o) o.Valeur)
    End Function

    ''' <summary>
    ''' Rain fallen in the last dbMinutes minutes: the sum of the rises between consecutive rain
    ''' readings of that span. NaN when the newest rain reading is older than dbMaxAge minutes.
    ''' </summary>
    Public Function GetRainValue(ByVal dbMinutes As Double, ByVal dbMaxAge As Double) As Double
        If GetLastUpdateDate(8) < Now.AddMinutes(-dbMaxAge) Then Return Double.NaN

        Dim oValues() As ValeurHeure = GetValeurHeureArray(8, dbMinutes * 60)
        Dim dbRain As Double = 0
        For i As Integer = 1 To oValues.Length - 1
            ' Une baisse (compteur de la station remis à zéro) n'ajoute rien
            dbRain += Math.Max(0, oValues(i).Valeur - oValues(i - 1).Valeur)
        Next
        Return dbRain
    End Function

    ''' <summary>
    ''' What the panel shows: the rain of the last dbRainMinutes for slot 8, else the mean.
    ''' </summary>
    Public Function GetPanelValue(ByVal iSlot As Integer, ByVal dbMinutes As Double, ByVal dbRainMinutes As Double) As Double
        If iSlot = 8 Then Return GetRainValue(dbRainMinutes, dbMinutes)
        Return GetMeanValue(iSlot, dbMinutes)
    End Function

    ''' <summary>
    ''' The sensor's update interval in seconds: the shortest gap between two consecutive readings
    ''' of the slot; 0 while it has fewer than two.
    ''' </summary>
    Public Function GetSensorUpdateInterval(ByVal iSlot As Integer) As Double
        SyncLock oLock
            Dim dbInterval As Double = 0
            For i As Integer = 1 To oReadings(iSlot).Count - 1
                Dim dbGap As Double = (oReadings(iSlot)(i).Heure - oReadings(iSlot)(i - 1).Heure).TotalSeconds
                If i = 1 OrElse dbGap < dbInterval Then dbInterval = dbGap
            Next
            Return dbInterval
        End SyncLock
    End Function

    ''' <summary>
    ''' Reception quality from 0 to 1: the readings of the last hour divided by those expected in
    ''' that span at one per update interval.
    ''' </summary>
    Public Function GetSensorQuality(ByVal iSlot As Integer) As Double
        SyncLock oLock
            Dim oValues() As ValeurHeure = GetValeurHeureArray(iSlot, 3600)
            If oValues.Length = 0 Then Return 0

            ' With no interval yet, one reading is expected.
            Dim dbExpected As Double = 1
            Dim dbInterval As Double = GetSensorUpdateInterval(iSlot)
            If dbInterval > 0 Then
                ' The span starts at the slot's first reading while that is less than an hour old.
                dbExpected = Math.Min(3600, (Now - oReadings(iSlot)(0).Heure).TotalSeconds) / dbInterval
            End If
            Return Math.Min(1, oValues.Length / dbExpected)
        End SyncLock
    End Function

#End Region

End Class

''' <summary>
''' Une mesure (Valeur) et son heure d'arrivée (Heure).
''' </summary>
Public Structure ValeurHeure
    Public Valeur As Double
    Public Heure As Date

    Public Sub New(ByVal dbValeur As Double, ByVal oHeure As Date)
        Valeur = dbValeur
        Heure = oHeure
    End Sub
End Structure
