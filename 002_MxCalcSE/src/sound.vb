''' <summary>
''' A key click: plays a wave file. A missing or unreadable file, or a host without an audio
''' device, plays nothing and the program goes on.
''' </summary>
Public Class sound
    ''' <summary>
    ''' Mono plays through ALSA; without a sound card it falls back to its base AudioDevice, which
    ''' never takes a sample, and SoundPlayer then loops for ever. Asked once per run; Nothing until.
    ''' </summary>
    Private Shared s_NoDevice As Object
    Private m_File As String

    Public Sub New(ByVal file As String)
        m_File = file
    End Sub

    Public Sub Play()
        Try
            If s_NoDevice Is Nothing Then
                Dim dev As Type = GetType(System.Media.SoundPlayer).Assembly.GetType("Mono.Audio.AudioDevice")
                s_NoDevice = False
                If Not dev Is Nothing Then
                    Dim probe As Object = dev.GetMethod("CreateDevice").Invoke(Nothing, New Object() {Nothing})
                    s_NoDevice = probe.GetType() Is dev
                    If TypeOf probe Is IDisposable Then CType(probe, IDisposable).Dispose()
                End If
            End If
            If s_NoDevice Then Exit Sub
            Dim player As New System.Media.SoundPlayer(m_File)
            player.PlaySync()
        Catch
        End Try
    End Sub
End Class
