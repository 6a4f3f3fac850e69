' Implements a decorative monster: a fixed 24-wide box whose height comes from the caller and
' which cycles through two animation frames. Dead, Harm and IntersectsWith all return False, so it
' is never removed, never damaged and never collides. Move only advances the animation counter
' that Draw reads. It reports ID 79 and draws from the right half of the texture, while Strafis
' reports the same ID and uses the left half.
Imports Microsoft.DirectX

Namespace Project3
Public Class StrafisTrack
Implements IMonster

    Private mr As RectangleF
    Private frame As Integer
    Private internalcounter As Integer

    Private Const MYWIDTH As Single = 24

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Height As Single)
        ' Height comes from the caller rather than a constant, and the Height property returns it.
        mr = New RectangleF(Xo, Yo, MYWIDTH, Height)
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return False
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Const tx As Single = 1

        ' Frame 0 uses the top-right quarter of the texture (u 0.5-1, v 0-0.5); frame 1 uses the
        ' bottom-right quarter.
        If frame = 0 Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.5, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2 * tx, 0, Color.White.ToArgb, 0.5, 0.5)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * tx, 0, 0, Color.White.ToArgb, 1, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * tx, 2 * tx, 0, Color.White.ToArgb, 1, 0.5)
        Else
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.5, 0.5)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2 * tx, 0, Color.White.ToArgb, 0.5, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * tx, 0, 0, Color.White.ToArgb, 1, 0.5)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * tx, 2 * tx, 0, Color.White.ToArgb, 1, 1)
        End If
    End Sub

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        ' Returns False for every shot type and changes no state, so no sound is queued either.
        Return False
    End Function

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return mr.Height
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 79
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        ' Always False, so nothing collides with the track.
        Return False
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        internalcounter += 1
        ' Toggles frame every 8 calls. The track ignores both R and Q.
        If internalcounter >= 8 Then
            frame = 1 - frame
            internalcounter = 0
        End If
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property
End Class
End Namespace
