' Animates a stationary hazard covering the rectangle it was built with, so its size comes from
' that rectangle and not from constants. Move cycles a counter from 0 to 7, and Draw uses it to
' pick one of eight horizontal bands of the texture. It never reports itself dead, and Harm only
' queues a ShotDefend sound event.
Namespace Project3
Public Class Spikestrip
    Implements IMonster

    Private mr As RectangleF
    Private internalcounter As Integer

    Public Sub New(ByVal R As RectangleF)
        mr = R
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return False
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Dim i As Integer = internalcounter
        ' Frame i covers v from i*0.125 to (i+1)*0.125; frame 7 spans 0.875 to 1, and the frame
        ' changes on every move.
        vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, i * 0.125F)
        vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, (i + 1) * 0.125F)
        vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, i * 0.125F)
        vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, (i + 1) * 0.125F)
    End Sub

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        ' No field is touched, so repeated hits have no cumulative effect.
        Q.SonicEvents.Add(SonicEventType.ShotDefend)
        Return True
    End Function

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return mr.Height
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 61
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        internalcounter = internalcounter + 1
        ' Wraps after eight moves, matching the eight 0.125-high bands in Draw.
        If internalcounter >= 8 Then
            internalcounter = 0
        End If
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return mr.Width
        End Get
    End Property
End Class
End Namespace
