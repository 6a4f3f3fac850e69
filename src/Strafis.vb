' Implements a monster that patrols vertically between a top and a bottom limit and switches
' between two animation frames every 10 moves. It fires a Maser sideways at the target whenever
' their bottom edges line up. Move updates position, direction and frame, and adds shots to
' Q.Monsters; Draw reads only frame. Harm lowers hp by an amount that depends on the shot type,
' and Dead reports hp at or below zero.
Imports Microsoft.DirectX

Namespace Project3
Public Class Strafis
Implements IMonster

    Private mr As RectangleF
    ''' <summary>
    ''' spd is the clamped speed. te and be are the patrol limits in Y, checked against the box's
    ''' top and bottom edges respectively.
    ''' </summary>
    Private spd, te, be As Single
    Private internalcounter, frame As Integer
    Private goingup As Boolean
    Private hp As Integer

    Private Const MYWIDTH As Single = 32
    Private Const MYHEIGHT As Single = 32

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Height As Single, ByVal Speed As Single)

        te = Yo
        be = Yo + Height
        spd = Speed
        ' A zero or negative speed becomes 1, so every step in Move is at least 3 units.
        If spd <= 0 Then spd = 1
        ' The start Y uses the raw Speed argument rather than spd, so the box begins that far
        ' below Yo.
        mr = New RectangleF(Xo, Yo + Speed, MYWIDTH, MYHEIGHT)
        ' Nine points of health; e.g. three ForceMod hits (9 - 3*3 = 0) kill it.
        hp = 9
        goingup = False
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Const tx As Single = 1

        ' Frame 0 maps the top-left quarter of the texture and frame 1 the quarter below it; both
        ' stay in the left half (u 0 to 0.5).
        If frame = 0 Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2 * tx, 0, Color.White.ToArgb, 0, 0.5)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * tx, 0, 0, Color.White.ToArgb, 0.5, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * tx, 2 * tx, 0, Color.White.ToArgb, 0.5, 0.5)
        Else
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0, 0.5)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2 * tx, 0, Color.White.ToArgb, 0, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * tx, 0, 0, Color.White.ToArgb, 0.5, 0.5)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * tx, 2 * tx, 0, Color.White.ToArgb, 0.5, 1)
        End If
    End Sub

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        ' Aquabullet is blocked with no damage. Each listed case returns True. Any other shot type
        ' falls out of the Select, and the function returns its default False without touching hp
        ' or queuing a sound.
        Select Case BY
            Case ShotTypes.Aquabullet
                Q.SonicEvents.Add(SonicEventType.ShotDefend)
                Return True
            Case ShotTypes.ShockWave
                hp -= 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Napalm
                hp -= 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Screwer
                hp -= 4
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Corkwheel
                hp -= 3
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Rubberet
                hp -= 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Stonebullet
                hp -= 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.ForceMod
                hp -= 3
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
        End Select
    End Function

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 79
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' Direction flips only after an edge has passed its limit, so the box can overshoot te or
        ' be by up to spd + 2 before it turns; e.g. with spd 1 it moves 3 units per call.
        If goingup Then
            mr.Offset(0, -spd - 2)
            If mr.Top < te Then
                goingup = False
            End If
        Else
            mr.Offset(0, spd + 2)
            If mr.Bottom > be Then
                goingup = True
            End If
        End If

        'Fire at the active tank
        If (mr.Bottom - R.Bottom < 1) AndAlso (R.Bottom - mr.Bottom < 1) Then
            ' The bottoms must be within 1 unit of each other, a window narrower than the 3-unit
            ' minimum step, so a stationary target matches at most once per one-way pass. The
            ' speed is -4 when the monster is right of the target and +4 otherwise. Both spawn
            ' points are 16 left of the box and 8 below its top.
            If mr.Left > R.Left Then
                Q.Monsters.Add(New Maser(mr.X - 16, mr.Y + 8, -4, 300))
            Else
                Q.Monsters.Add(New Maser(mr.X - 16, mr.Y + 8, 4, 300))
            End If
        End If
        internalcounter += 1
        ' Toggles frame between 0 and 1 every 10 calls.
        If internalcounter >= 10 Then
            internalcounter = 0
            frame = 1 - frame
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
