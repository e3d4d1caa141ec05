Public Class ProcessInfo
    Public hProcess As IntPtr
    Public hThread As IntPtr
    Public ProcessID As IntPtr
    Public ThreadID As IntPtr
    ''' <summary>
    ''' CreateProcess is imported from coredll.dll. The ProcessInfo instance passed as pi is meant
    ''' to receive the new process and thread handles and IDs.
    ''' </summary>
    Protected Declare Function CreateProcess Lib "coredll.dll" _
        (ByVal imageName As String, _
        ByVal cmdLine As String, _
        ByVal lpProcessAttributes As IntPtr, _
        ByVal lpThreadAttributes As IntPtr, _
        ByVal boolInheritHandles As Int32, _
        ByVal dwCreationFlags As Int32, _
        ByVal lpEnvironment As IntPtr, _
        ByVal lpCurrentDir As IntPtr, _
        ByVal si() As Byte, _
        ByVal pi As ProcessInfo) As Int32

    Private Declare Function CloseHandle Lib "coredll.dll" (ByVal hObject As IntPtr) As Int32

    ''' <summary>
    ''' Starts peghelp.exe with "MxCalc12C.htm" as its command line. si is a 129-byte block (indices
    ''' 0 to 128). On success the returned process and thread handles are closed.
    ''' </summary>
    Sub Help()
        Dim si(128) As Byte
        Dim pi As New ProcessInfo()
        If CreateProcess("peghelp.exe", "MxCalc12C.htm", IntPtr.Zero, IntPtr.Zero, 0, 0, _
                      IntPtr.Zero, IntPtr.Zero, si, pi) <> 0 Then
            CloseHandle(pi.hThread)
            CloseHandle(pi.hProcess)
        End If
    End Sub 'Help

End Class
