''' <summary>
''' The device registry calls, over Microsoft.Win32.Registry.CurrentUser: key is a path below it
''' ("dorsaTor", "ControlPanel\Owner") and values are strings. The Integer results are 0 on success.
''' </summary>
Public Class registry
    Public Shared Function CreateKey(ByVal key As String) As Integer
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey(key).Close()
        Return 0
    End Function

    Public Shared Function CreateValueString(ByVal key As String, ByVal name As String, ByVal value As String) As Integer
        Return SetValueString(key, name, value)
    End Function

    Public Shared Function SetValueString(ByVal key As String, ByVal name As String, ByVal value As String) As Integer
        Using k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(key)
            k.SetValue(name, value)
        End Using
        Return 0
    End Function

    ''' <summary>
    ''' value gets Nothing when the key or the value does not exist.
    ''' </summary>
    Public Shared Sub GetStringValue(ByVal key As String, ByVal name As String, ByRef value As String)
        Using k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(key)
            If k Is Nothing Then value = Nothing Else value = k.GetValue(name)
        End Using
    End Sub
End Class
