' Implements a stationary lobbing monster placed on top of a base rectangle. Its rest and shooting
' phases are timed by one counter, and it launches a Corkwheel at the target whenever a shooting
' phase begins. Move advances internalcounter and flips shooting; Draw picks an idle, loading or
' firing texture column from those same fields. Harm adjusts hp, which Dead checks. A Screwer hit
' heals it and presets the counter so the following Move starts a shooting phase at once.
Imports Microsoft.DirectX

Namespace Project3
Public Class Trebuchet
Implements IMonster

    ''' <summary>
    ''' The box is fixed after construction; collision, Position and Rect all read it.
    ''' </summary>
    Private mr As RectangleF
    ''' <summary>
    ''' Calls since the last phase switch; it is shared by Move, Draw and Harm.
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
        ' The bottom edge sits on BaseRect.Top and the left edge is LeftOffset right of the base's
        ' X; e.g. a base at X 100 with offset 40 puts the box at X 140.
        mr = New RectangleF(BaseRect.X + LeftOffset, BaseRect.Top - MYHEIGHT, MYWIDTH, MYHEIGHT)
        ' Health 2: two single-point hits, or one ForceMod (2 - 3 = -1), kill it.
        hp = 2
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Const sx As Single = 1

        ' Three texture columns of width one third. The shooting phase spans counter values 1 to
        ' 80 after Move, so values up to 20 show the loading column and 21 to 80 show the firing
        ' column.
        If shooting Then
            If internalcounter > RESTTIMEOUT Then
                'Trebuchet - Firing
                vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, System.Drawing.Color.White.ToArgb, 0.667, 0)
                vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2 * sx, 0, System.Drawing.Color.White.ToArgb, 0.667, 1)
                vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * sx, 0, 0, System.Drawing.Color.White.ToArgb, 1, 0)
                vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * sx, 2 * sx, 0, System.Drawing.Color.White.ToArgb, 1, 1)
            Else
                'Trebuchet - Loading
                vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, System.Drawing.Color.White.ToArgb, 0.333, 0)
                vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2 * sx, 0, System.Drawing.Color.White.ToArgb, 0.333, 1)
                vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * sx, 0, 0, System.Drawing.Color.White.ToArgb, 0.667, 0)
                vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * sx, 2 * sx, 0, System.Drawing.Color.White.ToArgb, 0.667, 1)
            End If
        Else
            'Trebuchet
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

        ' When a phase ends, the counter is zeroed and then incremented below, so shooting lasts
        ' about 80 calls and rest about 20.
        If shooting Then
            If internalcounter >= TIMEOUT Then
                shooting = False
                internalcounter = 0
            End If
        Else
            If internalcounter >= RESTTIMEOUT Then
                shooting = True
                internalcounter = 0

                ' Aiming happens only on the switch into shooting. The target's left edge must be
                ' within 300 units either side, or the phase passes without a shot.
                If (R.Left - mr.Left < XAZ) AndAlso (mr.Left - R.Left < XAZ) Then
                    'Verticle check
                    If (R.Top - mr.Top < YAZ) AndAlso (mr.Top - R.Top - 16 < 100) Then
                        'Fire!
                        y0 = R.Y - mr.Y + 16
                        ' The vertical test above admits targets under 150 below and under 116
                        ' above, so y0 stays above -100 and the square root gets a positive
                        ' argument. The value equals 20 + Sqrt(400 + 4*y0), the positive root of
                        ' 0.25*t^2 - 10*t - y0 = 0, with -10 and 0.5F matching the shot's
                        ' arguments. For example, y0 = 0 gives 40 and y0 = -64 gives 20 +
                        ' Sqrt(144) = 32.
                        dx = Convert.ToSingle(40 + Math.Sqrt(1600 + (8 * y0 / 0.5F))) / 2
                        ' The horizontal gap divided by dx; e.g. a target 80 units to the left at
                        ' equal height gives -80 / 40 = -2.
                        xOff = (R.X - mr.X) / dx

                        ' Spawned 5 units in from the left edge and 16 above the top, then added
                        ' to Q.Monsters so it is updated alongside every other monster.
                        Q.Monsters.Add(New Corkwheel(mr.Left + SHOTDX, mr.Top - 16, xOff, -10, 0, 0.5F, 400))
                    End If
                End If
            End If
        End If

        ' Always incremented last, so a phase reset earlier in the same call leaves the counter at
        ' 1.
        internalcounter += 1
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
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
        ' Each branch returns True. Listed shot types lower hp; any other type only queues
        ' ShotDefend.
        If BY = ShotTypes.Aquabullet Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)

            Return True
        ElseIf BY = ShotTypes.Screwer Then
            ' Screwer adds 3 health. Forcing the counter to RESTTIMEOUT with shooting off means
            ' the next Move immediately enters shooting and may fire.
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
