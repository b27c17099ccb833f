<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Sensor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.UserControl_Sensor1 = New WMR100_Test.UserControl_Sensor()
        Me.SuspendLayout()
        '
        'UserControl_Sensor1
        '
        Me.UserControl_Sensor1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserControl_Sensor1.Location = New System.Drawing.Point(0, 0)
        Me.UserControl_Sensor1.Name = "UserControl_Sensor1"
        Me.UserControl_Sensor1.Size = New System.Drawing.Size(484, 81)
        Me.UserControl_Sensor1.TabIndex = 0
        '
        'Form_Sensor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 81)
        Me.Controls.Add(Me.UserControl_Sensor1)
        Me.Name = "Form_Sensor"
        Me.Text = "Réception Sondes"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UserControl_Sensor1 As WMR100_Test.UserControl_Sensor

End Class
