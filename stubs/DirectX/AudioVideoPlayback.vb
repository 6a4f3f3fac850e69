' Stands in for Managed DirectX 9's Microsoft.DirectX.AudioVideoPlayback assembly. No music is played and
' no file is read: an Audio keeps its file name, volume, play state and a position that runs while it
' plays. Only the members the game calls.
Namespace Microsoft.DirectX.AudioVideoPlayback

    Public Class Audio
        Public Event Ending As EventHandler
        Public Event Pausing As EventHandler
        Public Event Starting As EventHandler
        Public Event Stopping As EventHandler
        Public Event Disposing As EventHandler
        Public FileName As String
        Public Volume As Integer
        Private ReadOnly Clock As New Diagnostics.Stopwatch()
        Private StartAt As Double

        Public Shared Function FromFile(ByVal fileName As String, ByVal autoRun As Boolean) As Audio
            Dim A As New Audio()
            A.Open(fileName, autoRun)
            Return A
        End Function
        Public Sub Open(ByVal fileName As String, ByVal autoRun As Boolean)
            Me.FileName = fileName
            Clock.Reset()
            StartAt = 0
            If autoRun Then Play()
        End Sub
        Public Sub Play()
            RaiseEvent Starting(Me, EventArgs.Empty)
            Clock.Start()
        End Sub
        Public Sub [Stop]()
            RaiseEvent Stopping(Me, EventArgs.Empty)
            Clock.Reset()
            StartAt = 0
        End Sub
        Public ReadOnly Property Playing() As Boolean
            Get
                Return Clock.IsRunning
            End Get
        End Property
        Public ReadOnly Property Stopped() As Boolean
            Get
                Return Not Clock.IsRunning
            End Get
        End Property
        ''' <summary>Seconds from the start of the file.</summary>
        Public Property CurrentPosition() As Double
            Get
                Return StartAt + Clock.Elapsed.TotalSeconds
            End Get
            Set(ByVal value As Double)
                StartAt = value
                If Clock.IsRunning Then Clock.Restart() Else Clock.Reset()
            End Set
        End Property
    End Class

End Namespace
