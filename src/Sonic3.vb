' Plays effects and music on two paths. Effects are DirectSound secondary buffers in the Trx slot
' array, loaded by file name on demand or all at once by the second constructor, then replayed by
' slot number. Music goes through one AudioVideoPlayback Audio object, Bbx, reopened per file and
' looped by its Ending handler. Volumes are clamped percentages pushed to every loaded buffer or
' to Bbx, and a constructor must run first because the volume setters and playback read DS and
' Trx.
Option Explicit On
Option Strict On
Namespace Project3
    Public Class Sonic3
        Private Declare Function PlaySound Lib "winmm.dll" Alias "PlaySoundA" (ByVal lpszName As String, ByVal hModule As Integer, ByVal dwFlags As Integer) As Integer

        Public Const SND_APPLICATION As Integer = &H80
        Public Const SND_ALIAS As Integer = &H10000
        Public Const SND_ALIAS_ID As Integer = &H110000
        Public Const SND_ASYNC As Integer = &H1
        Public Const SND_FILENAME As Integer = &H20000
        Public Const SND_LOOP As Integer = &H8
        Public Const SND_MEMORY As Integer = &H4
        Public Const SND_NODEFAULT As Integer = &H2
        Public Const SND_NOSTOP As Integer = &H10
        Public Const SND_NOWAIT As Integer = &H2000
        Public Const SND_PURGE As Integer = &H40
        Public Const SND_RESOURCE As Integer = &H40004
        Public Const SND_SYNC As Integer = &H0

        ''' <summary>
        ''' Disposes the slot's old buffer, loads the file, and reapplies WaveVol to all slots so
        ''' the new buffer starts at the shared level.
        ''' </summary>
        Public Sub PlayWave(ByVal Filename As String, ByVal Trxnum As Integer, ByVal PlayBool As Boolean)
            If Trx(Trxnum) IsNot Nothing Then Trx(Trxnum).Dispose()
            Trx(Trxnum) = New Microsoft.DirectX.DirectSound.SecondaryBuffer(Filename, DS)
            Call SetWaveVolume(WaveVol)
            If PlayBool = True Then Trx(Trxnum).Play(0, Microsoft.DirectX.DirectSound.BufferPlayFlags.Default)
        End Sub
        ''' <summary>
        ''' Rewinds so a sound still running restarts from the beginning; any exception, such as an
        ''' empty slot or an index past the array, is swallowed and nothing plays.
        ''' </summary>
        Public Sub PlayWave(ByVal Trxnum As Integer, ByVal PlayBool As Boolean)
            Try
                If PlayBool = True Then
                    Trx(Trxnum).SetCurrentPosition(0)
                    Trx(Trxnum).Play(0, Microsoft.DirectX.DirectSound.BufferPlayFlags.Default)
                End If
            Catch ex As Exception
            End Try
        End Sub
        Public Sub PlayWaveLoop(ByVal Filename As String, ByVal Trxnum As Integer, ByVal PlayBool As Boolean)
            If Trx(Trxnum) IsNot Nothing Then Trx(Trxnum).Dispose()
            Trx(Trxnum) = New Microsoft.DirectX.DirectSound.SecondaryBuffer(Filename, DS)
            Call SetWaveVolume(WaveVol)
            If PlayBool = True Then Trx(Trxnum).Play(0, Microsoft.DirectX.DirectSound.BufferPlayFlags.Looping)
        End Sub
        ''' <summary>
        ''' No rewind and no exception handling here: the slot must already hold a buffer, and play
        ''' resumes from its current position.
        ''' </summary>
        Public Sub PlayWaveLoop(ByVal trxnum As Integer, ByVal PlayBool As Boolean)
            If PlayBool = True Then Trx(trxnum).Play(0, Microsoft.DirectX.DirectSound.BufferPlayFlags.Looping)
        End Sub
        Public Sub StopWave(ByVal Trxnum As Integer)
            Trx(Trxnum).Stop()
        End Sub
        Private WithEvents Bbx As Microsoft.DirectX.AudioVideoPlayback.Audio
        ''' <summary>
        ''' The stopped track's position is returned even when Prevent is True, which only skips
        ''' starting anything new. The first call creates Bbx with autoplay on; later calls reopen
        ''' it, Playing being False after StopMusic.
        ''' </summary>
        Public Function PlayMusic(ByVal Filename As String) As Double
            Dim CP As Double = StopMusic()
            If Prevent = False Then
                If Bbx Is Nothing Then
                    Bbx = Microsoft.DirectX.AudioVideoPlayback.Audio.FromFile(Filename, True)
                    Mfn = Filename
                    Call SetMusicVolume(MusicVol)
                Else
                    If Bbx.Playing = False Then Bbx.Open(Filename, True) : Mfn = Filename
                End If
            End If
            Return CP
        End Function
        ''' <summary>
        ''' Autoplay is off so CurrentPosition can be set before Play; feeding back a value a
        ''' previous call returned resumes that track, e.g. a track stopped at 42.5 restarts there
        ''' with PlayMusic(name, 42.5).
        ''' </summary>
        Public Function PlayMusic(ByVal Filename As String, ByVal StartAt As Double) As Double
            Dim CP As Double = StopMusic()
            If Prevent = False Then
                If Bbx Is Nothing Then
                    Bbx = Microsoft.DirectX.AudioVideoPlayback.Audio.FromFile(Filename, False)
                    Mfn = Filename
                    Call SetMusicVolume(MusicVol)
                    Bbx.CurrentPosition = StartAt
                    Bbx.Play()
                Else
                    If Bbx.Playing = False Then
                        Bbx.Open(Filename, False)
                        Mfn = Filename
                        Bbx.CurrentPosition = StartAt
                        Bbx.Play()
                    End If
                End If
            End If
            Return CP
        End Function
        ''' <summary>
        ''' Without an Audio object, or when it is already stopped, nothing is assigned and the
        ''' function returns its default 0.
        ''' </summary>
        Public Function StopMusic() As Double
            If Bbx IsNot Nothing Then
                If Bbx.Stopped = False Then
                    StopMusic = Bbx.CurrentPosition
                    Bbx.Stop()
                End If
            End If
        End Function
        Public Prevent As Boolean
        Public MusicVol As Integer
        Public WaveVol As Integer
        Private Mfn As String = String.Empty
        Private DS As Microsoft.DirectX.DirectSound.Device
        Private Trx() As Microsoft.DirectX.DirectSound.SecondaryBuffer
        ''' <summary>
        ''' Maps the clamped percent to DirectSound's hundredths of a decibel: 100 gives 0, 80 gives
        ''' -2000 (-20 dB), 0 gives -10000. Trx must already exist, which is why both constructors
        ''' ReDim it before calling this.
        ''' </summary>
        Public Sub SetWaveVolume(ByVal Percent As Integer)
            Dim SysVol As Integer
            If Percent > 100 Then
                WaveVol = 100
            ElseIf Percent < 0 Then
                WaveVol = 0
            Else
                WaveVol = Percent
            End If
            SysVol = (WaveVol - 100) * 100
            For I As Integer = 0 To Trx.GetUpperBound(0)
                If Trx(I) IsNot Nothing Then Trx(I).Volume = SysVol
            Next
        End Sub
        ''' <summary>
        ''' Uses a factor of 10, so 80 percent gives -200 and 0 gives -1000; file names ending in
        ''' lowercase mid are skipped and keep their volume.
        ''' </summary>
        Public Sub SetMusicVolume(ByVal Percent As Integer)
            Dim SysVol As Integer
            If Percent > 100 Then
                MusicVol = 100
            ElseIf Percent < 0 Then
                MusicVol = 0
            Else
                MusicVol = Percent
            End If
            SysVol = (MusicVol - 100) * 10
            If Bbx IsNot Nothing Then
                If Mfn.EndsWith("mid") = False Then Bbx.Volume = SysVol
            End If
        End Sub
        ''' <summary>
        ''' Calls winmm PlaySound with the purge flag, then stops each loaded buffer and the music;
        ''' the Nothing check keeps StopWave off empty slots.
        ''' </summary>
        Public Sub Silence()
            PlaySound(String.Empty, 0, SND_PURGE)
            For I As Integer = 0 To Trx.GetUpperBound(0)
                If Trx(I) IsNot Nothing Then StopWave(I)
            Next
            StopMusic()
        End Sub
        ''' <summary>
        ''' ReDim Trx(NumTraxEx) yields NumTraxEx + 1 empty slots, 0 through NumTraxEx; both volumes
        ''' then default to 80 percent.
        ''' </summary>
        Public Sub New(ByVal NumTraxEx As Integer, ByVal WindowHandle As IntPtr)
            DS = New Microsoft.DirectX.DirectSound.Device
            DS.SetCooperativeLevel(WindowHandle, Microsoft.DirectX.DirectSound.CooperativeLevel.Priority)
            ReDim Trx(NumTraxEx)
            Call SetWaveVolume(80)
            Call SetMusicVolume(80)
        End Sub
        Public Sub New(ByVal WindowHandle As IntPtr, ByVal TrackNameList() As String)
            DS = New Microsoft.DirectX.DirectSound.Device
            DS.SetCooperativeLevel(WindowHandle, Microsoft.DirectX.DirectSound.CooperativeLevel.Priority)
            ReDim Trx(TrackNameList.GetUpperBound(0))
            For I As Integer = 0 To Trx.GetUpperBound(0)
                Trx(I) = New Microsoft.DirectX.DirectSound.SecondaryBuffer(TrackNameList(I), DS)
            Next
            Call SetWaveVolume(80)
            Call SetMusicVolume(80)
        End Sub
        ''' <summary>
        ''' Rewinding and replaying on Ending loops every track until StopMusic halts it.
        ''' </summary>
        Private Sub Bbx_Ending(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bbx.Ending
            Bbx.CurrentPosition = 0
            Bbx.Play()
        End Sub
        Private Sub Bbx_Pausing(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bbx.Pausing
        End Sub
        Private Sub Bbx_Starting(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bbx.Starting
        End Sub
        Private Sub Bbx_Stopping(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bbx.Stopping
        End Sub
        Private Sub Bbx_Disposing(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bbx.Disposing
        End Sub
    End Class
End Namespace
