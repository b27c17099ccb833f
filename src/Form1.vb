' Main window that polls weather data on a timer and shows averaged readings and per-sensor
' reception quality. One WeatherDataManager is created in the constructor and shared by the panel,
' both writers and the optional sensor window. Each Timer_Update tick refreshes the panel and then
' calls the two writers, in that order. If any step throws, the timer is stopped through the same
' handler as the start/stop menu item, and the message is shown. Sensor mode opens a Form_Sensor
' fed from the manager, and data mode closes it.
Imports System.IO


Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so its FormClosed event clears this reference when the user closes that
    ''' window directly.
    ''' </summary>
    Private WithEvents oFormSensor As Form_Sensor = Nothing

    Private oWeatherDataManager As WeatherDataManager = Nothing
    Private oWeatherDataWriter As WeatherDataWriter = Nothing
    Private oWeatherDataWriter_Sensor As WeatherDataWriter_Sensor = Nothing

    ''' <summary>
    ''' The manager must exist before either writer is built, because each writer receives it in its
    ''' constructor.
    ''' </summary>
    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        oOptions = New Options
        oWeatherDataManager = New WeatherDataManager
        oWeatherDataWriter = New WeatherDataWriter(oWeatherDataManager)
        oWeatherDataWriter_Sensor = New WeatherDataWriter_Sensor(oWeatherDataManager)
    End Sub

#Region " Propriétés "

    ''' <summary>
    ''' Gives outside code the same manager instance that the panel and writers use.
    ''' </summary>
    Public ReadOnly Property WeatherDataManager() As WeatherDataManager
        Get
            Return oWeatherDataManager
        End Get
    End Property

#End Region

#Region " Control des évènements "

    ''' <summary>
    ''' The menu text is the only record of the running state: "Démarrer" means stopped. The tick
    ''' handler's error path also calls this handler to stop the timer.
    ''' </summary>
    Private Sub Button_StartStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_StartStop.Click

        If Me.ToolStripMenuItem_StartStop.Text = "Démarrer" Then
            Me.ToolStripMenuItem_StartStop.Text = "Arrêter"
            ' Lets the new caption repaint before the timer starts firing.
            Application.DoEvents()
            Timer_Update.Start()
        Else
            Timer_Update.Stop()
            Application.DoEvents()
            Me.ToolStripMenuItem_StartStop.Text = "Démarrer"
        End If
    End Sub
    Private Sub Timer_Update_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_Update.Tick

        Dim oReader As StreamReader = Nothing

        Try
            SetPanel()
            ' Writers run after SetPanel. An exception from SetPanel therefore skips both writes
            ' for that tick.
            oWeatherDataWriter.Write()
            oWeatherDataWriter_Sensor.Write()
        Catch ex As Exception
            ' Only toggles while the timer runs. When stopped, the caption reads "Démarrer", and
            ' calling the handler would start the timer instead of stopping it.
            If Timer_Update.Enabled = True Then Button_StartStop_Click(Me, New EventArgs)
            MsgBox(ex.Message)
        Finally
            'Fermer le stream si besoin
            If oReader IsNot Nothing Then oReader.Close()
            Application.DoEvents()
        End Try

    End Sub
    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' When minimized, the form leaves the taskbar and is reachable only through the notify
        ' icon, until NotifyIcon1_DoubleClick restores it.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.NotifyIcon1.Visible = True
            Me.ShowInTaskbar = False
        Else
            Me.NotifyIcon1.Visible = False
            Me.ShowInTaskbar = True
        End If
    End Sub
    Private Sub NotifyIcon1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIcon1.DoubleClick
        Me.WindowState = FormWindowState.Normal
        Me.BringToFront()
        Me.Activate()
    End Sub
    Private Sub ToolStripMenuItem_SensorMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_SensorMode.Click
        ' Does nothing if this mode is already checked, so the two mode items stay mutually
        ' exclusive and the sensor window is not rebuilt needlessly.
        If Not Me.ToolStripMenuItem_SensorMode.Checked = True Then
            Me.ToolStripMenuItem_SensorMode.Checked = True
            Me.ToolStripMenuItem_DataMode.Checked = False
            Me.SetMode(Me.ToolStripMenuItem_DataMode.Checked)
        End If
    End Sub
    Private Sub ToolStripMenuItem_DataMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_DataMode.Click
        If Not Me.ToolStripMenuItem_DataMode.Checked = True Then
            Me.ToolStripMenuItem_DataMode.Checked = True
            Me.ToolStripMenuItem_SensorMode.Checked = False
            Me.SetMode(Me.ToolStripMenuItem_DataMode.Checked)
        End If
    End Sub
    ''' <summary>
    ''' Any open sensor window is closed first, so switching modes never leaves two windows open. A
    ''' new window is created only when bDataMode is False. The return value is always 0.
    ''' </summary>
    Private Function SetMode(ByVal bDataMode As Boolean) As Integer

        If Not IsNothing(Me.oFormSensor) Then
            ' Close raises FormClosed, whose handler already clears the field. The explicit
            ' Nothing below covers the case in either order.
            Me.oFormSensor.Close()
            Me.oFormSensor = Nothing
        End If

        If bDataMode = False Then
            Me.oFormSensor = New Form_Sensor

            'Sonde 1
            Me.oFormSensor.UserControl_Sensor1.UpdateInterval = Me.oWeatherDataManager.GetSensorUpdateInterval(4)
            ' Sensor index 4 is the same index SetPanel uses for the outside temperature and the
            ' Extérieur group.
            Me.oFormSensor.UserControl_Sensor1.ValeurHeureArray = Me.oWeatherDataManager.GetValeurHeureArray(4, 3600)

            Me.oFormSensor.Show()
        End If

        Return 0
    End Function
    Private Sub ToolStripMenuItem_About_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_About.Click
        MsgBox(My.Application.Info.ProductName & " " & My.Application.Info.Version.ToString, MsgBoxStyle.Information, "A propos de...")
    End Sub
    Private Sub ToolStripMenuItem_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_Quit.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Clearing the field here keeps SetMode from calling Close on a window the user has already
    ''' closed.
    ''' </summary>
    Private Sub oFormSensor_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles oFormSensor.FormClosed
        oFormSensor = Nothing
    End Sub

#End Region

#Region " Méthodes "

    ''' <summary>
    ''' Does nothing while HasData is False, so the labels keep their previous text. Each reading
    ''' comes from GetPanelValue(index, 15, x), and a NaN result shows a dashed placeholder. The
    ''' third argument is -1 for every reading except rain.
    ''' </summary>
    Public Sub SetPanel()

        If Me.oWeatherDataManager.HasData = True Then


            ' LastUpdateDate is shown with day first and a 24-hour clock, for example "05/03/2024
            ' 14:07:09".
            Me.Label_DateHeure.Text = Format(Me.oWeatherDataManager.LastUpdateDate, "dd/MM/yyyy HH:mm:ss")

            'Récupération direction, vitesse et rafale de vent moyens sur une période de 15 minutes
            Dim dbValue As Double

            dbValue = Me.oWeatherDataManager.GetPanelValue(0, 15, -1)
            If Double.IsNaN(dbValue) = False Then
                ' The value is scaled by 3.6 for a km/h display. For example, 5.0 becomes "18.0
                ' km/h". The gust label uses the same scaling.
                Me.Label_WindSpeed.Text = Format(dbValue * 3.6, "0.0") & " km/h"
            Else
                Me.Label_WindSpeed.Text = "--,- km/h"
            End If

            dbValue = Me.oWeatherDataManager.GetPanelValue(1, 15, -1)
            If Double.IsNaN(dbValue) = False Then
                Me.Label_WindGust.Text = Format(dbValue * 3.6, "0.0") & " km/h"
            Else
                Me.Label_WindGust.Text = "--,- km/h"
            End If

            dbValue = Me.oWeatherDataManager.GetPanelValue(2, 15, -1)
            If Double.IsNaN(dbValue) = False Then
                ' Direction is rounded to whole degrees with no unit conversion.
                Me.Label_WindDirection.Text = Format(dbValue, "0") & "°"
            Else
                Me.Label_WindDirection.Text = "---°"
            End If

            'Récupération des humidités et températures
            dbValue = Me.oWeatherDataManager.GetPanelValue(5, 15, -1)
            If Double.IsNaN(dbValue) = False Then
                Me.Label_InsideHumidity.Text = Format(dbValue, "0") & "%"
            Else
                Me.Label_InsideHumidity.Text = "--%"
            End If

            dbValue = Me.oWeatherDataManager.GetPanelValue(6, 15, -1)
            If Double.IsNaN(dbValue) = False Then
                Me.Label_OutsideHumidity.Text = Format(dbValue, "0") & "%"
            Else
                Me.Label_OutsideHumidity.Text = "--%"
            End If

            dbValue = Me.oWeatherDataManager.GetPanelValue(3, 15, -1)
            If Double.IsNaN(dbValue) = False Then
                Me.Label_InsideTemperature.Text = Format(dbValue, "0.0") & "°C"
            Else
                Me.Label_InsideTemperature.Text = "--,-°C"
            End If

            dbValue = Me.oWeatherDataManager.GetPanelValue(4, 15, -1)
            If Double.IsNaN(dbValue) = False Then
                Me.Label_OutsideTemperature.Text = Format(dbValue, "0.0") & "°C"
            Else
                Me.Label_OutsideTemperature.Text = "--,-°C"
            End If

            'Récupération de la pression atmosphérique
            dbValue = Me.oWeatherDataManager.GetPanelValue(7, 15, -1)
            If Double.IsNaN(dbValue) = False Then
                Me.Label_Barometer.Text = Format(dbValue, "0") & " hPa"
            Else
                Me.Label_Barometer.Text = "---- hPa"
            End If

            'Récupération de la pluviométrie sur les 5 dernières minutes / 1h / 24h
            dbValue = Me.oWeatherDataManager.GetPanelValue(8, 15, 5)
            ' Rain uses the same index with 5, 60 and 1440 as the last argument, matching the
            ' comment's 5 minutes, 1 hour and 24 hours (1440 = 24 × 60).
            If Double.IsNaN(dbValue) = False Then
                Me.Label_Last5MinutesRain.Text = Format(dbValue, "0.0") & " mm"
            Else
                Me.Label_Last5MinutesRain.Text = "--,- mm"
            End If

            dbValue = Me.oWeatherDataManager.GetPanelValue(8, 15, 60)
            If Double.IsNaN(dbValue) = False Then
                Me.Label_LastHourRain.Text = Format(dbValue, "0.0") & " mm"
            Else
                Me.Label_LastHourRain.Text = "--,- mm"
            End If

            dbValue = Me.oWeatherDataManager.GetPanelValue(8, 15, 1440)
            If Double.IsNaN(dbValue) = False Then
                Me.Label_Last24hoursRain.Text = Format(dbValue, "0.0") & " mm"
            Else
                Me.Label_Last24hoursRain.Text = "--,- mm"
            End If

            'Récupération des qualités de reception
            Dim dbSensorAge As Double

            'Intérieur
            dbSensorAge = (Now.ToOADate - Me.oWeatherDataManager.GetLastUpdateDate(3).ToOADate) * 24 * 60 * 60

            ' The sensor age on the line above is the OLE Automation date difference in days times
            ' 86400, which gives seconds. Quality is multiplied by 100 for a percentage, so 0.87
            ' shows as "Intérieur (87%)".
            Me.GroupBox_Inside.Text = "Intérieur (" & Format(Me.oWeatherDataManager.GetSensorQuality(3) * 100, "0") & "%)"

            'Affichage du last Update
            If dbSensorAge >= Me.oWeatherDataManager.GetSensorUpdateInterval(3) * 2.5 AndAlso dbSensorAge >= 60 Then
                ' The elapsed time is appended only when the age is at least 2.5 times the
                ' sensor's update interval and at least 60 seconds. With a 16-second interval, 2.5
                ' × 16 = 40, so the 60-second floor decides. Dividing the age by 86400 turns it
                ' back into days for HH:mm formatting: 5400 s gives 0.0625 day, shown as "01:30".
                ' Ages of 24 hours or more wrap around in this format.
                Me.GroupBox_Inside.Text &= " (" & Format(Date.FromOADate(dbSensorAge / 86400), "HH:mm") & ")"
            End If

            'Extérieur
            dbSensorAge = (Now.ToOADate - Me.oWeatherDataManager.GetLastUpdateDate(4).ToOADate) * 24 * 60 * 60

            Me.GroupBox_Outside.Text = "Extérieur (" & Format(Me.oWeatherDataManager.GetSensorQuality(4) * 100, "0") & "%)"

            'Affichage du last Update
            If dbSensorAge >= Me.oWeatherDataManager.GetSensorUpdateInterval(4) * 2.5 AndAlso dbSensorAge >= 60 Then
                ' Same rule as the inside group, using sensor index 4.
                Me.GroupBox_Outside.Text &= " (" & Format(Date.FromOADate(dbSensorAge / 86400), "HH:mm") & ")"
            End If

            'Barometre
            dbSensorAge = (Now.ToOADate - Me.oWeatherDataManager.GetLastUpdateDate(7).ToOADate) * 24 * 60 * 60

            Me.GroupBox_Barometer.Text = "Baromètre (" & Format(Me.oWeatherDataManager.GetSensorQuality(7) * 100, "0") & "%)"

            'Affichage du last Update
            If dbSensorAge >= Me.oWeatherDataManager.GetSensorUpdateInterval(7) * 2.5 AndAlso dbSensorAge >= 60 Then
                ' Same rule, using the barometer's index 7.
                Me.GroupBox_Barometer.Text &= " (" & Format(Date.FromOADate(dbSensorAge / 86400), "HH:mm") & ")"
            End If

            'Anémomètre
            dbSensorAge = (Now.ToOADate - Me.oWeatherDataManager.GetLastUpdateDate(1).ToOADate) * 24 * 60 * 60

            Me.GroupBox_Wind.Text = "Anémomètre (" & Format(Me.oWeatherDataManager.GetSensorQuality(1) * 100, "0") & "%)"

            'Affichage du last Update
            If dbSensorAge >= Me.oWeatherDataManager.GetSensorUpdateInterval(1) * 2.5 AndAlso dbSensorAge >= 60 Then
                ' The wind group takes its age, interval and quality from index 1, although the
                ' wind readings above come from indices 0 to 2.
                Me.GroupBox_Wind.Text &= " (" & Format(Date.FromOADate(dbSensorAge / 86400), "HH:mm") & ")"
            End If

            'Pluviometre
            dbSensorAge = (Now.ToOADate - Me.oWeatherDataManager.GetLastUpdateDate(8).ToOADate) * 24 * 60 * 60

            Me.GroupBox_Rain.Text = "Pluviomètre (" & Format(Me.oWeatherDataManager.GetSensorQuality(8) * 100, "0") & "%)"

            'Affichage du last Update
            If dbSensorAge >= Me.oWeatherDataManager.GetSensorUpdateInterval(8) * 2.5 AndAlso dbSensorAge >= 60 Then
                ' Same rule, using the rain index 8.
                Me.GroupBox_Rain.Text &= " (" & Format(Date.FromOADate(dbSensorAge / 86400), "HH:mm") & ")"
            End If

            ' Lets the updated labels repaint before the tick handler goes on to the writers.
            Application.DoEvents()

        End If
    End Sub

#End Region


End Class
