' Stands in for Managed DirectX 9's Microsoft.DirectX.DirectSound assembly. No sound card is driven and
' no wave file is read: a buffer keeps its play state, position and volume. Only the members the game calls.
Namespace Microsoft.DirectX.DirectSound

    Public Enum CooperativeLevel
        Priority = 2
    End Enum
    <Flags()> Public Enum BufferPlayFlags
        [Default] = 0
        Looping = 1
    End Enum

    Public Class Device
        Public Level As CooperativeLevel
        Public Sub SetCooperativeLevel(ByVal owner As IntPtr, ByVal level As CooperativeLevel)
            Me.Level = level
        End Sub
    End Class

    Public Class SecondaryBuffer
        Public ReadOnly FileName As String
        Public Playing, Looping As Boolean
        Public Position As Integer
        Public Volume As Integer
        ''' <summary>How many times Play was called.</summary>
        Public PlayCount As Integer
        Public Sub New(ByVal fileName As String, ByVal parent As Device)
            Me.FileName = fileName
        End Sub
        Public Sub Play(ByVal priority As Integer, ByVal flags As BufferPlayFlags)
            Playing = True
            Looping = (flags And BufferPlayFlags.Looping) <> 0
            PlayCount += 1
        End Sub
        Public Sub [Stop]()
            Playing = False
        End Sub
        Public Sub SetCurrentPosition(ByVal newPosition As Integer)
            Position = newPosition
        End Sub
    End Class

End Namespace
