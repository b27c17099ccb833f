Partial Class Form1
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Timer_Update = New System.Windows.Forms.Timer(Me.components)
        Me.Label_DateHeure = New System.Windows.Forms.Label
        Me.GroupBox_Inside = New System.Windows.Forms.GroupBox
        Me.Label_InsideTemperature = New System.Windows.Forms.Label
        Me.Label_InsideHumidity = New System.Windows.Forms.Label
        Me.GroupBox_Outside = New System.Windows.Forms.GroupBox
        Me.Label_OutsideTemperature = New System.Windows.Forms.Label
        Me.Label_OutsideHumidity = New System.Windows.Forms.Label
        Me.GroupBox_Barometer = New System.Windows.Forms.GroupBox
        Me.Label_Barometer = New System.Windows.Forms.Label
        Me.GroupBox_Wind = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label_WindDirection = New System.Windows.Forms.Label
        Me.Label_WindGust = New System.Windows.Forms.Label
        Me.Label_WindSpeed = New System.Windows.Forms.Label
        Me.GroupBox_Rain = New System.Windows.Forms.GroupBox
        Me.Label_LastHourRain = New System.Windows.Forms.Label
        Me.Label_Last24hoursRain = New System.Windows.Forms.Label
        Me.Label_Last5MinutesRain = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.ToolStripMenuItem_File = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem_StartStop = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem_Quit = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem_View = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem_DataMode = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem_SensorMode = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem_Help = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem_About = New System.Windows.Forms.ToolStripMenuItem
        Me.GroupBox_Inside.SuspendLayout()
        Me.GroupBox_Outside.SuspendLayout()
        Me.GroupBox_Barometer.SuspendLayout()
        Me.GroupBox_Wind.SuspendLayout()
        Me.GroupBox_Rain.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Timer_Update
        '
        Me.Timer_Update.Enabled = True
        Me.Timer_Update.Interval = 1000
        '
        'Label_DateHeure
        '
        Me.Label_DateHeure.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_DateHeure.Location = New System.Drawing.Point(6, 339)
        Me.Label_DateHeure.Name = "Label_DateHeure"
        Me.Label_DateHeure.Size = New System.Drawing.Size(203, 16)
        Me.Label_DateHeure.TabIndex = 3
        Me.Label_DateHeure.Text = "--/--/---- --:--:--"
        '
        'GroupBox_Inside
        '
        Me.GroupBox_Inside.Controls.Add(Me.Label_InsideTemperature)
        Me.GroupBox_Inside.Controls.Add(Me.Label_InsideHumidity)
        Me.GroupBox_Inside.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox_Inside.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox_Inside.Location = New System.Drawing.Point(6, 27)
        Me.GroupBox_Inside.Name = "GroupBox_Inside"
        Me.GroupBox_Inside.Size = New System.Drawing.Size(187, 56)
        Me.GroupBox_Inside.TabIndex = 16
        Me.GroupBox_Inside.TabStop = False
        Me.GroupBox_Inside.Text = "Intérieur"
        '
        'Label_InsideTemperature
        '
        Me.Label_InsideTemperature.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_InsideTemperature.Location = New System.Drawing.Point(8, 24)
        Me.Label_InsideTemperature.Name = "Label_InsideTemperature"
        Me.Label_InsideTemperature.Size = New System.Drawing.Size(88, 24)
        Me.Label_InsideTemperature.TabIndex = 11
        Me.Label_InsideTemperature.Text = "--,-°C"
        '
        'Label_InsideHumidity
        '
        Me.Label_InsideHumidity.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_InsideHumidity.Location = New System.Drawing.Point(112, 24)
        Me.Label_InsideHumidity.Name = "Label_InsideHumidity"
        Me.Label_InsideHumidity.Size = New System.Drawing.Size(64, 24)
        Me.Label_InsideHumidity.TabIndex = 10
        Me.Label_InsideHumidity.Text = "--%"
        '
        'GroupBox_Outside
        '
        Me.GroupBox_Outside.Controls.Add(Me.Label_OutsideTemperature)
        Me.GroupBox_Outside.Controls.Add(Me.Label_OutsideHumidity)
        Me.GroupBox_Outside.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox_Outside.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox_Outside.Location = New System.Drawing.Point(6, 83)
        Me.GroupBox_Outside.Name = "GroupBox_Outside"
        Me.GroupBox_Outside.Size = New System.Drawing.Size(187, 56)
        Me.GroupBox_Outside.TabIndex = 17
        Me.GroupBox_Outside.TabStop = False
        Me.GroupBox_Outside.Text = "Extérieur"
        '
        'Label_OutsideTemperature
        '
        Me.Label_OutsideTemperature.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_OutsideTemperature.Location = New System.Drawing.Point(8, 24)
        Me.Label_OutsideTemperature.Name = "Label_OutsideTemperature"
        Me.Label_OutsideTemperature.Size = New System.Drawing.Size(104, 24)
        Me.Label_OutsideTemperature.TabIndex = 12
        Me.Label_OutsideTemperature.Text = "--,-°C"
        '
        'Label_OutsideHumidity
        '
        Me.Label_OutsideHumidity.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_OutsideHumidity.Location = New System.Drawing.Point(112, 24)
        Me.Label_OutsideHumidity.Name = "Label_OutsideHumidity"
        Me.Label_OutsideHumidity.Size = New System.Drawing.Size(64, 24)
        Me.Label_OutsideHumidity.TabIndex = 11
        Me.Label_OutsideHumidity.Text = "--%"
        '
        'GroupBox_Barometer
        '
        Me.GroupBox_Barometer.Controls.Add(Me.Label_Barometer)
        Me.GroupBox_Barometer.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox_Barometer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox_Barometer.Location = New System.Drawing.Point(6, 139)
        Me.GroupBox_Barometer.Name = "GroupBox_Barometer"
        Me.GroupBox_Barometer.Size = New System.Drawing.Size(187, 56)
        Me.GroupBox_Barometer.TabIndex = 18
        Me.GroupBox_Barometer.TabStop = False
        Me.GroupBox_Barometer.Text = "Baromètre"
        '
        'Label_Barometer
        '
        Me.Label_Barometer.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Barometer.Location = New System.Drawing.Point(8, 24)
        Me.Label_Barometer.Name = "Label_Barometer"
        Me.Label_Barometer.Size = New System.Drawing.Size(120, 24)
        Me.Label_Barometer.TabIndex = 12
        Me.Label_Barometer.Text = "---- hPa"
        '
        'GroupBox_Wind
        '
        Me.GroupBox_Wind.Controls.Add(Me.Label3)
        Me.GroupBox_Wind.Controls.Add(Me.Label2)
        Me.GroupBox_Wind.Controls.Add(Me.Label1)
        Me.GroupBox_Wind.Controls.Add(Me.Label_WindDirection)
        Me.GroupBox_Wind.Controls.Add(Me.Label_WindGust)
        Me.GroupBox_Wind.Controls.Add(Me.Label_WindSpeed)
        Me.GroupBox_Wind.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox_Wind.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox_Wind.Location = New System.Drawing.Point(6, 195)
        Me.GroupBox_Wind.Name = "GroupBox_Wind"
        Me.GroupBox_Wind.Size = New System.Drawing.Size(331, 64)
        Me.GroupBox_Wind.TabIndex = 19
        Me.GroupBox_Wind.TabStop = False
        Me.GroupBox_Wind.Text = "Anémomètre"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Label3.Location = New System.Drawing.Point(256, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 12)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Direction"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Label2.Location = New System.Drawing.Point(136, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 12)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Moyenne"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Label1.Location = New System.Drawing.Point(8, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 12)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Rafale"
        '
        'Label_WindDirection
        '
        Me.Label_WindDirection.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_WindDirection.Location = New System.Drawing.Point(256, 32)
        Me.Label_WindDirection.Name = "Label_WindDirection"
        Me.Label_WindDirection.Size = New System.Drawing.Size(64, 24)
        Me.Label_WindDirection.TabIndex = 9
        Me.Label_WindDirection.Text = "---°"
        '
        'Label_WindGust
        '
        Me.Label_WindGust.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_WindGust.Location = New System.Drawing.Point(8, 32)
        Me.Label_WindGust.Name = "Label_WindGust"
        Me.Label_WindGust.Size = New System.Drawing.Size(128, 24)
        Me.Label_WindGust.TabIndex = 8
        Me.Label_WindGust.Text = "--,- km/h"
        '
        'Label_WindSpeed
        '
        Me.Label_WindSpeed.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_WindSpeed.Location = New System.Drawing.Point(136, 32)
        Me.Label_WindSpeed.Name = "Label_WindSpeed"
        Me.Label_WindSpeed.Size = New System.Drawing.Size(128, 24)
        Me.Label_WindSpeed.TabIndex = 7
        Me.Label_WindSpeed.Text = "--,- km/h"
        '
        'GroupBox_Rain
        '
        Me.GroupBox_Rain.Controls.Add(Me.Label_LastHourRain)
        Me.GroupBox_Rain.Controls.Add(Me.Label_Last24hoursRain)
        Me.GroupBox_Rain.Controls.Add(Me.Label_Last5MinutesRain)
        Me.GroupBox_Rain.Controls.Add(Me.Label4)
        Me.GroupBox_Rain.Controls.Add(Me.Label5)
        Me.GroupBox_Rain.Controls.Add(Me.Label6)
        Me.GroupBox_Rain.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox_Rain.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox_Rain.Location = New System.Drawing.Point(6, 259)
        Me.GroupBox_Rain.Name = "GroupBox_Rain"
        Me.GroupBox_Rain.Size = New System.Drawing.Size(331, 64)
        Me.GroupBox_Rain.TabIndex = 20
        Me.GroupBox_Rain.TabStop = False
        Me.GroupBox_Rain.Text = "Pluviomètre"
        '
        'Label_LastHourRain
        '
        Me.Label_LastHourRain.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_LastHourRain.Location = New System.Drawing.Point(216, 32)
        Me.Label_LastHourRain.Name = "Label_LastHourRain"
        Me.Label_LastHourRain.Size = New System.Drawing.Size(104, 24)
        Me.Label_LastHourRain.TabIndex = 17
        Me.Label_LastHourRain.Text = "--,- mm"
        '
        'Label_Last24hoursRain
        '
        Me.Label_Last24hoursRain.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Last24hoursRain.Location = New System.Drawing.Point(112, 32)
        Me.Label_Last24hoursRain.Name = "Label_Last24hoursRain"
        Me.Label_Last24hoursRain.Size = New System.Drawing.Size(104, 24)
        Me.Label_Last24hoursRain.TabIndex = 16
        Me.Label_Last24hoursRain.Text = "--,- mm"
        '
        'Label_Last5MinutesRain
        '
        Me.Label_Last5MinutesRain.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Last5MinutesRain.Location = New System.Drawing.Point(8, 32)
        Me.Label_Last5MinutesRain.Name = "Label_Last5MinutesRain"
        Me.Label_Last5MinutesRain.Size = New System.Drawing.Size(104, 24)
        Me.Label_Last5MinutesRain.TabIndex = 15
        Me.Label_Last5MinutesRain.Text = "--,- mm"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Label4.Location = New System.Drawing.Point(216, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 12)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "1h"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Label5.Location = New System.Drawing.Point(112, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(48, 12)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "24h"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Label6.Location = New System.Drawing.Point(8, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 12)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "5 minutes"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(222, 27)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(99, 168)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 21
        Me.PictureBox1.TabStop = False
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "WMR100"
        Me.NotifyIcon1.Visible = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem_File, Me.ToolStripMenuItem_View, Me.ToolStripMenuItem_Help})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(343, 24)
        Me.MenuStrip1.TabIndex = 22
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolStripMenuItem_File
        '
        Me.ToolStripMenuItem_File.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem_StartStop, Me.ToolStripMenuItem1, Me.ToolStripMenuItem_Quit})
        Me.ToolStripMenuItem_File.Name = "ToolStripMenuItem_File"
        Me.ToolStripMenuItem_File.Size = New System.Drawing.Size(50, 20)
        Me.ToolStripMenuItem_File.Text = "Fichier"
        '
        'ToolStripMenuItem_StartStop
        '
        Me.ToolStripMenuItem_StartStop.Name = "ToolStripMenuItem_StartStop"
        Me.ToolStripMenuItem_StartStop.Size = New System.Drawing.Size(120, 22)
        Me.ToolStripMenuItem_StartStop.Text = "Arrêter"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(117, 6)
        '
        'ToolStripMenuItem_Quit
        '
        Me.ToolStripMenuItem_Quit.Name = "ToolStripMenuItem_Quit"
        Me.ToolStripMenuItem_Quit.Size = New System.Drawing.Size(120, 22)
        Me.ToolStripMenuItem_Quit.Text = "Quitter"
        '
        'ToolStripMenuItem_View
        '
        Me.ToolStripMenuItem_View.CheckOnClick = True
        Me.ToolStripMenuItem_View.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem_DataMode, Me.ToolStripMenuItem_SensorMode})
        Me.ToolStripMenuItem_View.Name = "ToolStripMenuItem_View"
        Me.ToolStripMenuItem_View.Size = New System.Drawing.Size(65, 20)
        Me.ToolStripMenuItem_View.Text = "Affichage"
        '
        'ToolStripMenuItem_DataMode
        '
        Me.ToolStripMenuItem_DataMode.Checked = True
        Me.ToolStripMenuItem_DataMode.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripMenuItem_DataMode.Name = "ToolStripMenuItem_DataMode"
        Me.ToolStripMenuItem_DataMode.Size = New System.Drawing.Size(171, 22)
        Me.ToolStripMenuItem_DataMode.Text = "Données Météo"
        '
        'ToolStripMenuItem_SensorMode
        '
        Me.ToolStripMenuItem_SensorMode.Name = "ToolStripMenuItem_SensorMode"
        Me.ToolStripMenuItem_SensorMode.Size = New System.Drawing.Size(171, 22)
        Me.ToolStripMenuItem_SensorMode.Text = "Réception Sondes"
        '
        'ToolStripMenuItem_Help
        '
        Me.ToolStripMenuItem_Help.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem_About})
        Me.ToolStripMenuItem_Help.Name = "ToolStripMenuItem_Help"
        Me.ToolStripMenuItem_Help.Size = New System.Drawing.Size(24, 20)
        Me.ToolStripMenuItem_Help.Text = "?"
        '
        'ToolStripMenuItem_About
        '
        Me.ToolStripMenuItem_About.Name = "ToolStripMenuItem_About"
        Me.ToolStripMenuItem_About.Size = New System.Drawing.Size(155, 22)
        Me.ToolStripMenuItem_About.Text = "A propos de..."
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(12, 26)
        Me.BackColor = System.Drawing.Color.LightBlue
        Me.ClientSize = New System.Drawing.Size(343, 360)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupBox_Rain)
        Me.Controls.Add(Me.GroupBox_Wind)
        Me.Controls.Add(Me.GroupBox_Barometer)
        Me.Controls.Add(Me.GroupBox_Outside)
        Me.Controls.Add(Me.GroupBox_Inside)
        Me.Controls.Add(Me.Label_DateHeure)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "WMR100"
        Me.GroupBox_Inside.ResumeLayout(False)
        Me.GroupBox_Outside.ResumeLayout(False)
        Me.GroupBox_Barometer.ResumeLayout(False)
        Me.GroupBox_Wind.ResumeLayout(False)
        Me.GroupBox_Rain.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Timer_Update As System.Windows.Forms.Timer
    Friend WithEvents Label_DateHeure As System.Windows.Forms.Label
    Friend WithEvents Label_InsideTemperature As System.Windows.Forms.Label
    Friend WithEvents Label_InsideHumidity As System.Windows.Forms.Label
    Friend WithEvents Label_OutsideTemperature As System.Windows.Forms.Label
    Friend WithEvents Label_OutsideHumidity As System.Windows.Forms.Label
    Friend WithEvents Label_Barometer As System.Windows.Forms.Label
    Friend WithEvents Label_WindDirection As System.Windows.Forms.Label
    Friend WithEvents Label_WindGust As System.Windows.Forms.Label
    Friend WithEvents Label_WindSpeed As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents GroupBox_Inside As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox_Outside As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox_Barometer As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox_Wind As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox_Rain As System.Windows.Forms.GroupBox
    Friend WithEvents Label_LastHourRain As System.Windows.Forms.Label
    Friend WithEvents Label_Last24hoursRain As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMenuItem_File As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_StartStop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem_Quit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_View As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_DataMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_SensorMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_Help As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_About As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label_Last5MinutesRain As System.Windows.Forms.Label
#End Region

End Class
