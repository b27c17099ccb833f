Namespace USB

    ''' <summary>
    ''' user32 functions that read another program's windows: the constants. The functions are
    ''' declared in Win32\ApiDeclarations.vb (Windows) or by the stand-in in stubs\.
    ''' </summary>
    Partial Public Module WindowApiDeclarations

        Public Const GW_HWNDNEXT As Integer = 2
        Public Const GW_CHILD As Integer = 5
        Public Const WM_GETTEXT As Integer = &HD
        Public Const WM_GETTEXTLENGTH As Integer = &HE

    End Module

End Namespace
