''' <summary>
''' Declares the Form_Sensor class; its body adds no members.
''' </summary>
Public Class Form_Sensor

End Class
