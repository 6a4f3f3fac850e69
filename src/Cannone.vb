' Implements a stationary shooter that rests on a base rectangle and alternates between a rest
' phase and a shooting phase, both timed by one frame counter. When a shooting phase begins, it
' lobs a Napalm shot at the target rectangle passed to Move. Move advances internalcounter and the
' shooting flag. Draw reads the same two fields to pick one of three texture columns, so it shows
' whatever state the last Move left. Harm changes hp, which Dead tests, and a Screwer hit also
' rewinds the counter so the next Move opens a new shooting phase.
Imports Microsoft.DirectX

Namespace Project3
Public Class Cannone
Implements IMonster

    ''' <summary>
    ''' Collision box, set once in the constructor and never moved afterwards.
    ''' </summary>
    Private mr As RectangleF
    ''' <summary>
    ''' Counts calls since the last phase change; Move increments it, Draw reads it and Harm can
    ''' overwrite it.
    ''' </summary>
    Private internalcounter As Integer
    Private shooting As Boolean
    Private hp As Integer

    Private Const MYWIDTH As Integer = 24
    Private Const MYHEIGHT As Integer = 26
    Private Const TIMEOUT As Integer = 80
    Private Const RESTTIMEOUT As Integer = 20
    Private Const SHOTDX As Single = 5
    Private Const XAZ As Single = 300
    Private Const YAZ As Single = 150

    Public Sub New(ByVal BaseRect As RectangleF, ByVal LeftOffset As Single)
        ' Y is BaseRect.Top minus MYHEIGHT, so the bottom edge rests on the base's top edge; e.g.
        ' a base with Top 200 gives a 24x26 box spanning Y 174 to 200.
        mr = New RectangleF(BaseRect.X + LeftOffset, BaseRect.Top - MYHEIGHT, MYWIDTH, MYHEIGHT)
        ' Two points of health: two 1-point hits, or one ForceMod hit (2 - 3 = -1), make Dead
        ' return True.
        hp = 2
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Const sx As Single = 1

        ' The texture is split into three equal columns: 0-0.333 idle, 0.333-0.667 loading,
        ' 0.667-1 firing. During a shooting phase Move leaves the counter between 1 and 80, so the
        ' first 20 of those calls show loading and the rest show firing.
        If shooting Then
            If internalcounter > RESTTIMEOUT Then
                'Canone - Firing
                vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, System.Drawing.Color.White.ToArgb, 0.667, 0)
                vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2 * sx, 0, System.Drawing.Color.White.ToArgb, 0.667, 1)
                vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * sx, 0, 0, System.Drawing.Color.White.ToArgb, 1, 0)
                vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * sx, 2 * sx, 0, System.Drawing.Color.White.ToArgb, 1, 1)
            Else
                'Canone - Loading
                vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, System.Drawing.Color.White.ToArgb, 0.333, 0)
                vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2 * sx, 0, System.Drawing.Color.White.ToArgb, 0.333, 1)
                vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * sx, 0, 0, System.Drawing.Color.White.ToArgb, 0.667, 0)
                vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * sx, 2 * sx, 0, System.Drawing.Color.White.ToArgb, 0.667, 1)
            End If
        Else
            'Canone
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, System.Drawing.Color.White.ToArgb, 0, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2 * sx, 0, System.Drawing.Color.White.ToArgb, 0, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * sx, 0, 0, System.Drawing.Color.White.ToArgb, 0.333, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * sx, 2 * sx, 0, System.Drawing.Color.White.ToArgb, 0.333, 1)
        End If
    End Sub

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 74
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        Dim xOff, y0, dx As Single

        ' A shooting phase lasts until the counter reaches TIMEOUT, then a rest phase lasts until
        ' it reaches RESTTIMEOUT. Each switch zeroes the counter before the increment at the end
        ' of Move, so a new phase starts counting at 1.
        If shooting Then
            If internalcounter >= TIMEOUT Then
                shooting = False
                internalcounter = 0
            End If
        Else
            If internalcounter >= RESTTIMEOUT Then
                shooting = True
                internalcounter = 0

                ' A shot is attempted only on the call that opens a shooting phase. If the target
                ' is 300 or more units away horizontally, or outside the vertical window, the
                ' phase still runs without firing.
                If (R.Left - mr.Left < XAZ) AndAlso (mr.Left - R.Left < XAZ) Then
                    'Verticle check
                    If (R.Top - mr.Top < YAZ) AndAlso (mr.Top - R.Top - 16 < 100) Then
                        'Fire!
                        y0 = R.Y - mr.Y + 16
                        ' The vertical test above allows the target up to 150 below and less than
                        ' 116 above, which keeps y0 above -100 and so keeps 1600 + 16*y0 positive
                        ' under the root. The result equals 20 + Sqrt(400 + 4*y0), the positive
                        ' root of 0.25*t^2 - 10*t - y0 = 0, using the -10 and 0.5F passed to the
                        ' Napalm. For y0 = 0 it gives 40; for y0 = 84 it gives about 47.1.
                        dx = Convert.ToSingle(40 + Math.Sqrt(1600 + (8 * y0 / 0.5F))) / 2
                        ' The horizontal gap is spread over dx steps; e.g. a target 120 units to
                        ' the right at equal height gives 120 / 40 = 3.
                        xOff = (R.X - mr.X) / dx

                        ' The shot spawns 5 units right of the left edge and 16 above the top, and
                        ' goes into Q.Monsters with the other monsters.
                        Q.Monsters.Add(New Napalm(mr.Left + SHOTDX, mr.Top - 16, xOff, -10, 0, 0.5F, 400))
                    End If
                End If
            End If
        End If

        ' This runs on every call, including one that just reset the counter, so a fresh phase
        ' leaves Move with the counter at 1.
        internalcounter += 1
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            ' Top-left corner of the box, with Z fixed at 0.
            Return New Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        ' Every branch returns True; only the hp change and the queued sound differ. Shot types
        ' not listed fall to the last branch, which leaves hp unchanged.
        If BY = ShotTypes.Aquabullet Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)

            Return True
        ElseIf BY = ShotTypes.Screwer Then
            ' Screwer heals 3 instead of damaging. Setting the counter to RESTTIMEOUT while not
            ' shooting makes the very next Move open a shooting phase and attempt a shot.
            hp += 3
            shooting = False
            internalcounter = RESTTIMEOUT
            Q.SonicEvents.Add(SonicEventType.ShotRavage)
            Return True
        ElseIf BY = ShotTypes.Corkwheel Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)

            Return True
        ElseIf BY = ShotTypes.Stonebullet Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)

            Return True
        ElseIf BY = ShotTypes.ForceMod Then
            hp -= 3
            Q.SonicEvents.Add(SonicEventType.ShotHit)

            Return True
        ElseIf BY = ShotTypes.Napalm Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)

            Return True
        ElseIf BY = ShotTypes.Plasma Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)

            Return True
        Else
            Q.SonicEvents.Add(SonicEventType.ShotDefend)
            Return True
        End If
    End Function

End Class
End Namespace
