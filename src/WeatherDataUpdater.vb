Imports WMR100_Test.USB

Public Class WeatherDataUpdater

    Protected oWeatherDataManager As WeatherDataManager = Nothing

    Property WeatherDataManager() As WMR100_Test.WeatherDataManager
        Get
            Return oWeatherDataManager
        End Get
        Set(ByVal Value As WMR100_Test.WeatherDataManager)
            oWeatherDataManager = Value
        End Set
    End Property

    'weather data
    Private bInitWD As Boolean = False
    Private hwnd_WD As IntPtr = IntPtr.Zero

    ' for comparing window text
    Private sOldWDText1 As String = ""
    Private sOldWDText2 As String = ""

    Private bNewData As Boolean = False

    Sub New(ByRef oWeatherDataManager As WeatherDataManager)
        Me.WeatherDataManager = oWeatherDataManager
    End Sub

    ''' <summary>
    ''' Returns 0 when at least one reading was parsed from newly appended window text, otherwise 1.
    ''' </summary>
    Public Function Update() As Integer
        bNewData = False
        GetWDData()
        If bNewData Then Return 0
        Return 1
    End Function

    Private Function InitWDData() As Integer
        ' The window handle is looked up once and reused on every later call.
        If bInitWD = True Then Exit Function

        hwnd_WD = FindWindow("TFormwmr100", Nothing)
        ' Nothing can be read without the station program's window, so the application stops.
        If hwnd_WD.Equals(IntPtr.Zero) Then
            MsgBox("Fenêtre WD non trouvée")
            Application.Exit()
        End If

        bInitWD = True
    End Function

    ' Get weather data
    Private Function GetWDData() As Integer
        Try
            InitWDData()

            ' Get the first child window.
            Dim hwndChild As IntPtr = GetWindow(hwnd_WD, GW_CHILD)

            Dim iCount As Integer

            Dim sWD1 As String = ""
            Dim sWD2 As String = ""

            iCount = 0
            ' Only the first and third child windows (index 0 and 2) are read; the others are only
            ' counted past.
            While Not hwndChild.Equals(IntPtr.Zero)
                If iCount = 0 Then sWD1 = GetWindowText(hwndChild)
                If iCount = 2 Then sWD2 = GetWindowText(hwndChild)
                hwndChild = GetWindow(hwndChild, GW_HWNDNEXT)
                iCount += 1
            End While

            ' A text shorter than the saved one has been cleared or replaced, so it is read again
            ' from its start.
            If Len(sWD1) < Len(sOldWDText1) Then sOldWDText1 = ""
            If Len(sWD2) < Len(sOldWDText2) Then sOldWDText2 = ""

            'check for changes
            If Len(sOldWDText1) < Len(sWD1) Or Len(sOldWDText2) < Len(sWD2) Then
                'get changed text
                Dim sChangedWD1 As String = sWD1.Substring(Len(sOldWDText1))
                ' Only text appended since the last pass is parsed, so a reading is not added
                ' twice. The old text is saved only after both parts are parsed.
                Dim sChangedWD2 As String = sWD2.Substring(Len(sOldWDText2))

                'analyse
                AnalyseWDText(sChangedWD1)
                AnalyseWDText(sChangedWD2)

                'save
                sOldWDText1 = sWD1
                sOldWDText2 = sWD2
            End If

        Catch ex As ArgumentOutOfRangeException
            ' A window text that became shorter no longer reaches here: it is read again from its
            ' start.
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ' Get the text stored in a given window.
    Function GetWindowText(ByVal WindowHandle As IntPtr) As String
        ' Get the size of the string required to hold the window text.

        Dim Length As System.IntPtr

        Length = SendMessage(WindowHandle, WM_GETTEXTLENGTH, _
                IntPtr.Zero, IntPtr.Zero)

        ' Create a StringBuilder of the required size, add one
        ' to the length for the terminating NULL.
        Dim sb As New System.Text.StringBuilder(Length.ToInt32 + 1)

        ' Get the window text.
        Dim result As IntPtr = SendMessage(WindowHandle, _
            WM_GETTEXT, Length.ToInt32 + 1, sb)

        ' Return the text to the calling procedure.
        Return sb.ToString()
    End Function


    Private Function AnalyseWDText(ByVal sText As String) As Integer

        If sText = "" Then Return 1

        ' Or, not OrElse, so every label is still parsed and added after an earlier one matched.
        ' The number is the manager slot for that reading.
        bNewData = bNewData Or AnalyseWDData(sText, "barometer = ", 7) = 0
        bNewData = bNewData Or AnalyseWDData(sText, "Indoor temp =", 3) = 0
        bNewData = bNewData Or AnalyseWDData(sText, "Indoor hum =", 5) = 0

        bNewData = bNewData Or AnalyseWDData(sText, "outdoor temp =", 4) = 0
        bNewData = bNewData Or AnalyseWDData(sText, "outdoor hum =", 6) = 0

        bNewData = bNewData Or AnalyseWDData(sText, "rain =", 8) = 0

        bNewData = bNewData Or AnalyseWDData(sText, "speed= ", 1) = 0
        bNewData = bNewData Or AnalyseWDData(sText, "dir ", 2) = 0
        bNewData = bNewData Or AnalyseWDData(sText, "average ", 0) = 0

    End Function

    Private Function AnalyseWDData(ByVal sText As String, ByVal sSearchText As String, ByVal iData As Integer) As Integer
        Dim lPos As Integer
        Dim i As Integer

        ' InStrRev returns the last occurrence, 1-based, so only the latest reading per label in
        ' the new text is kept.
        lPos = InStrRev(sText, sSearchText)
        If lPos = 0 Then Return 1

        ' Turns the 1-based match into the 0-based index just past the label: "rain =12.5" gives 1
        ' + 6 - 1 = 6, and Substring(6) is "12.5".
        lPos += Len(sSearchText) - 1

        Dim sSubStr As String
        sSubStr = sText.Substring(lPos)

        ' Accepts digits and dots, with a minus only as the first character. If every character
        ' qualifies, i ends at Len(sSubStr) and the whole rest is taken.
        For i = 0 To Len(sSubStr) - 1
            If (sSubStr(i) >= "0" And sSubStr(i) <= "9") Then Continue For
            If sSubStr(i) = "." Then Continue For
            If i = 0 Then
                If sSubStr(i) = "-" Then Continue For
            End If
            Exit For
        Next i

        ' With no Return, the function yields 0, the Integer default, which AnalyseWDText counts
        ' as new data.
        oWeatherDataManager.Add(iData, CDbl_(sSubStr.Substring(0, i)))


    End Function

End Class
