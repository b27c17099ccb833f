' STAND-IN (stubs\): the station program's window (class "TFormwmr100"), which is not on these
' machines, and the user32 functions that WeatherDataUpdater reads it with, written in managed
' code. Off Windows the project compiles this file in place of the user32 declarations of
' src\Win32\ApiDeclarations.vb.
'
' The window exists while the environment variable STATION_WINDOW names a folder. It has three
' child windows whose texts are the files 0.txt, 1.txt and 2.txt of that folder (empty when
' missing), read anew at each message.

Imports System.IO
Imports System.Text

Namespace USB

    Partial Public Module WindowApiDeclarations

        ' Handles: the window, then its three child windows
        Private Const HWND_WINDOW As Integer = 1
        Private Const HWND_FIRST_CHILD As Integer = 10
        Private Const CHILD_COUNT As Integer = 3

        Public Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
            If lpClassName = "TFormwmr100" AndAlso Directory.Exists(Environment.GetEnvironmentVariable("STATION_WINDOW")) Then
                Return New IntPtr(HWND_WINDOW)
            End If
            Return IntPtr.Zero
        End Function

        Public Function GetWindow(ByVal hWnd As IntPtr, ByVal uCmd As Integer) As IntPtr
            Dim iHandle As Integer = hWnd.ToInt32
            If uCmd = GW_CHILD AndAlso iHandle = HWND_WINDOW Then Return New IntPtr(HWND_FIRST_CHILD)
            If uCmd = GW_HWNDNEXT AndAlso iHandle >= HWND_FIRST_CHILD AndAlso iHandle < HWND_FIRST_CHILD + CHILD_COUNT - 1 Then
                Return New IntPtr(iHandle + 1)
            End If
            Return IntPtr.Zero
        End Function

        ' A child window's text: its file, read anew.
        Private Function GetText(ByVal hWnd As IntPtr) As String
            Dim sFile As String = Path.Combine(Environment.GetEnvironmentVariable("STATION_WINDOW"), (hWnd.ToInt32 - HWND_FIRST_CHILD) & ".txt")
            If Not File.Exists(sFile) Then Return ""
            Return File.ReadAllText(sFile)
        End Function

        Public Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
            If Msg <> WM_GETTEXTLENGTH Then Return IntPtr.Zero
            Return New IntPtr(GetText(hWnd).Length)
        End Function

        ' wParam is the room in lParam, the terminating null included.
        Public Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As StringBuilder) As IntPtr
            If Msg <> WM_GETTEXT Then Return IntPtr.Zero
            Dim sText As String = GetText(hWnd)
            If sText.Length > wParam - 1 Then sText = sText.Substring(0, Math.Max(0, wParam - 1))
            lParam.Clear().Append(sText)
            Return New IntPtr(sText.Length)
        End Function

    End Module

End Namespace
