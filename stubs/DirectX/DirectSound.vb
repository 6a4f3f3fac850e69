' Stands in for Managed DirectX 9's Microsoft.DirectX.DirectSound assembly. No sound card is driven and
' no wave file is read: a buffer keeps its play state and volume. Only the members the game calls.
Namespace Microsoft.DirectX.DirectSound

    Public Enum CooperativeLevel
        Priority = 2
    End Enum
    <Flags()> Public Enum BufferPlayFlags
        [Default] = 0
        Looping = 1
    End Enum

    Public Class Device
        Public Sub SetCooperativeLevel(ByVal owner As IntPtr, ByVal level As CooperativeLevel)
        End Sub
    End Class

    Public Class SecondaryBuffer
        Public Playing As Boolean
        Public Volume As Integer
        Public Sub New(ByVal fileName As String, ByVal parent As Device)
        End Sub
        Public Sub Play(ByVal priority As Integer, ByVal flags As BufferPlayFlags)
            Playing = True
        End Sub
        Public Sub [Stop]()
            Playing = False
        End Sub
        Public Sub SetCurrentPosition(ByVal newPosition As Integer)
        End Sub
        Public Sub Dispose()
            Playing = False
        End Sub
    End Class

End Namespace
