' Written for the build: the Win32 structure that frmMDI.WndProc reads from a WM_COPYDATA message,
' under the namespace frmMDI names (no part declares it).
Namespace Global.WmuxSnmpMng.Win32

    ''' <summary>The COPYDATASTRUCT of a WM_COPYDATA message (quick-launch requests, frmMDI.WndProc).</summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)>
    Public Structure CopyDataStruct
        Public dwData As IntPtr
        Public cbData As Integer
        Public lpData As IntPtr
    End Structure

End Namespace
