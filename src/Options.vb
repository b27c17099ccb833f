Public Class Options

    ''' <summary>
    ''' Période d'écriture des fichiers CSV, en minutes.
    ''' </summary>
    Public CSVUpdateInterval As Integer = 10

End Class

Public Module Globals

    ''' <summary>
    ''' Program-wide options, created by Form1 and read by the CSV writers.
    ''' </summary>
    Public oOptions As Options = Nothing

    ''' <summary>
    ''' The number in s, written with a dot whatever the machine's culture.
    ''' </summary>
    Public Function CDbl_(ByVal s As String) As Double
        Return Double.Parse(s, System.Globalization.CultureInfo.InvariantCulture)
    End Function

End Module
