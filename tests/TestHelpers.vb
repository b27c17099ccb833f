Imports System.Globalization
Imports System.IO
Imports System.Threading

' The forms share the test thread's message loop, the working folder and the environment.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module TestHelpers

    ''' <summary>
    ''' Pumps the test thread's messages (timers, Invoke from the read thread) until bDone is True
    ''' or dbSeconds have passed.
    ''' </summary>
    Friend Function Pump(ByVal bDone As Func(Of Boolean), ByVal dbSeconds As Double) As Boolean
        Dim oEnd As Date = Now.AddSeconds(dbSeconds)
        Do
            Application.DoEvents()
            If bDone.Invoke() Then Return True
            Thread.Sleep(20)
        Loop While Now < oEnd
        Return bDone.Invoke()
    End Function

    Friend Function NewFolder() As String
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(sFolder)
        Return sFolder
    End Function

    ''' <summary>
    ''' A frame as a station sends it: FF FF, its bytes, then their sum little-endian.
    ''' </summary>
    Friend Function Frame(ByVal ParamArray iBytes() As Integer) As String
        Dim iSum As Integer = iBytes.Sum()
        Return "FF FF " & String.Join(" ", iBytes.Concat({iSum Mod 256, iSum \ 256}).Select(Function(b) b.ToString("X2"))) & vbCrLf
    End Function

    Friend Sub InFrench(ByVal oAction As Action)
        Dim oCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Try
            oAction.Invoke()
        Finally
            Thread.CurrentThread.CurrentCulture = oCulture
        End Try
    End Sub

    Friend Sub InFolder(ByVal sFolder As String, ByVal oAction As Action)
        Dim sCurrent As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = sFolder
        Try
            oAction.Invoke()
        Finally
            Environment.CurrentDirectory = sCurrent
        End Try
    End Sub

    ''' <summary>
    ''' Runs oAction with the simulated station plugged in, sending sHex (no station when Nothing).
    ''' </summary>
    Friend Sub WithStation(ByVal sHex As String, ByVal oAction As Action)
        Dim sFile As String = Nothing
        If sHex IsNot Nothing Then
            sFile = Path.Combine(NewFolder(), "station.txt")
            File.WriteAllText(sFile, sHex)
        End If
        Environment.SetEnvironmentVariable("STATION_DATA", sFile)
        Try
            oAction.Invoke()
        Finally
            Environment.SetEnvironmentVariable("STATION_DATA", Nothing)
        End Try
    End Sub

End Module
