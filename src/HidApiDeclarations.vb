Imports System.Runtime.InteropServices

''' <summary>
''' hid.dll functions: the structures. The functions are declared in Win32\ApiDeclarations.vb
''' (Windows) or by the stand-in in stubs\.
''' </summary>
Partial Public Module HidApiDeclarations

    Public Const HIDP_STATUS_SUCCESS As Integer = &H110000

    <StructLayout(LayoutKind.Sequential)> _
    Public Structure HIDD_ATTRIBUTES
        Public Size As Integer
        Public VendorID As Short
        Public ProductID As Short
        Public VersionNumber As Short
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Public Structure HIDP_CAPS
        Public Usage As Short
        Public UsagePage As Short
        Public InputReportByteLength As Short
        Public OutputReportByteLength As Short
        Public FeatureReportByteLength As Short
        ' Reserved words and the counts of button, value and data caps, not used here
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=27)> Public Reserved() As Short
    End Structure

End Module
