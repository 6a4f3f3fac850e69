' Defines four enemy types that plug into the level through the IMonster interface. The host calls
' Move each step with a reference rectangle and the LevelSuite, Harm when a shot lands, Draw to
' fill four vertices, and Dead to decide removal. Each class keeps its hit box in a RectangleF
' whose top-left corner is the reported Position, attacks by adding new IMonster projectiles to
' Q.Monsters, and reports hits through Q.SonicEvents. Gentu alternates spawning GentuShell and
' HomingShot, GentuShell releases a DirectBullet halfway through its life, SummonerFly fires
' radial bursts, and FoulBeastTentacle shares its charge state with a FoulBeast host through
' public fields.
Imports System.Drawing
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3

    ''' <summary>
    ''' Gentu stays dormant until the reference rectangle comes close enough, then stays active for
    ''' good, firing every 50 steps and taking damage only while active.
    ''' </summary>
    Public Class Gentu : Implements IMonster
        Private mr As RectangleF
        ''' <summary>
        ''' Takes 25 hits while active to die, since each of those Harm calls removes exactly 1.
        ''' </summary>
        Private hp As Integer = 25
        Private Const MYWIDTH As Single = 80
        Private Const MYHEIGHT As Single = 64
        Private active As Boolean
        ''' <summary>
        ''' 0 means the next shot is a GentuShell, 1 means a HomingShot.
        ''' </summary>
        Private state As Integer
        ''' <summary>
        ''' Counts Move calls since the last shot and is reset to 0 each time it reaches 50.
        ''' </summary>
        Private internalcounter As Integer
        ''' <summary>
        ''' Compared against mr.X - R.X, so Gentu wakes once the rectangle is at most 350 units to
        ''' its left, or anywhere to its right.
        ''' </summary>
        Private Const XAZ As Integer = 350
        Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
            mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        End Sub
        Public Function Dead() As Boolean Implements IMonster.Dead
            Return hp <= 0
        End Function
        ''' <summary>
        ''' Writes a 2x2 quad at indices CI through CI+3 with texture coordinates spanning the whole
        ''' texture, so the caller's array needs four free slots starting at CI.
        ''' </summary>
        Public Sub Draw(ByRef vs As CustomVertex.PositionColoredTextured(), ByVal CI As Integer) Implements IMonster.Draw
            Dim round As Single = 1.0F
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.0F, 0.0F)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * round, 0, -1, 0.0F, 1.0F)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * round, 0, 0, -1, 1.0F, 0.0F)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * round, 2 * round, 0, -1, 1.0F, 1.0F)
        End Sub
        ''' <summary>
        ''' Damage ignores the shot type and speed; an inactive Gentu plays the defend sound and
        ''' keeps its hp, yet both branches return True.
        ''' </summary>
        Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
            If active = True Then
                hp -= 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Else
                Q.SonicEvents.Add(SonicEventType.ShotDefend)
                Return True
            End If
        End Function
        Public ReadOnly Property Height() As Single Implements IMonster.Height
            Get
                Return Gentu.MYHEIGHT
            End Get
        End Property
        Public ReadOnly Property ID() As Integer Implements IMonster.ID
            Get
                Return 71
            End Get
        End Property
        Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
            Return mr.IntersectsWith(R)
        End Function
        ''' <summary>
        ''' Example: once active, the 50th Move call spawns a GentuShell, the 100th a HomingShot,
        ''' the 150th another shell, and so on.
        ''' </summary>
        Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
            If active = True Then
                internalcounter += 1
                If internalcounter = 50 Then
                    If state = 0 Then
                        Q.Monsters.Add(New GentuShell(mr.X + 10, mr.Y))
                        state = 1
                    Else
                        Q.Monsters.Add(New HomingShot(mr.X + 30, mr.Y, 2.5F, 0.1F, 120))
                        state = 0
                    End If
                    internalcounter = 0
                End If
            Else
                ' Checked only while inactive, so activation happens at most once and never
                ' reverses.
                If mr.X - R.X <= Gentu.XAZ Then
                    active = True
                End If
            End If
        End Sub
        Public ReadOnly Property Position() As Vector3 Implements IMonster.Position
            Get
                Return New Vector3(mr.X, mr.Y, 0)
            End Get
        End Property
        ''' <summary>
        ''' RectangleF is a structure, so callers get a copy and cannot move the monster through it.
        ''' </summary>
        Public ReadOnly Property Rect() As RectangleF Implements IMonster.Rect
            Get
                Return mr
            End Get
        End Property
        Public ReadOnly Property Width() As Single Implements IMonster.Width
            Get
                Return Gentu.MYWIDTH
            End Get
        End Property
    End Class

    ''' <summary>
    ''' GentuShell drifts up and left for 160 steps, fires one DirectBullet at the reference
    ''' rectangle at its midpoint, and dies by timeout or after a single hit.
    ''' </summary>
    Public Class GentuShell : Implements IMonster
        Private mr As RectangleF
        Private Const MYWIDTH As Single = 16
        Private Const MYHEIGHT As Single = 16
        Private hp As Integer = 1
        ''' <summary>
        ''' Counts down once per Move call; Dead becomes true when it reaches 0, after 160 calls.
        ''' </summary>
        Private timeout As Integer = 160
        Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
            mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        End Sub
        Public Function Dead() As Boolean Implements IMonster.Dead
            Return hp <= 0 Or timeout <= 0
        End Function
        Public Sub Draw(ByRef vs As CustomVertex.PositionColoredTextured(), ByVal CI As Integer) Implements IMonster.Draw
            Dim round As Single = 1.0F
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, &HFF00FF00, 0.0F, 0.0F)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * round, 0, &HFF00FF00, 0.0F, 1.0F)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * round, 0, 0, &HFF00FF00, 1.0F, 0.0F)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * round, 2 * round, 0, &HFF00FF00, 1.0F, 1.0F)
        End Sub
        Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        End Function
        Public ReadOnly Property Height() As Single Implements IMonster.Height
            Get
                Return GentuShell.MYHEIGHT
            End Get
        End Property
        Public ReadOnly Property ID() As Integer Implements IMonster.ID
            Get
                Return 63
            End Get
        End Property
        Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
            Return mr.IntersectsWith(R)
        End Function
        ''' <summary>
        ''' The offset runs before the timeout check, so on the 81st call, when timeout still equals
        ''' 80, the shell has moved 81 times, 121.5 units left and 20.25 up, and fires from there;
        ''' by its last call it has moved 240 left and 40 up.
        ''' </summary>
        Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
            mr.Offset(-1.5F, -0.25F)
            If timeout = 80 Then
                ' Fires only once per shell, because timeout passes through 80 exactly once; R is
                ' handed to DirectBullet along with 6 and 160.
                Q.Monsters.Add(New DirectBullet(mr.X, mr.Y, R, 6.0F, 160))
            End If
            timeout -= 1
        End Sub
        Public ReadOnly Property Position() As Vector3 Implements IMonster.Position
            Get
                Return New Vector3(mr.X, mr.Y, 0)
            End Get
        End Property
        Public ReadOnly Property Rect() As RectangleF Implements IMonster.Rect
            Get
                Return mr
            End Get
        End Property
        Public ReadOnly Property Width() As Single Implements IMonster.Width
            Get
                Return GentuShell.MYWIDTH
            End Get
        End Property
    End Class

    ''' <summary>
    ''' SummonerFly never moves and every 256 Move calls releases 16 projectiles from its centre:
    ''' eight Bullets and eight Aquabullets.
    ''' </summary>
    Public Class SummonerFly : Implements IMonster
        Private mr As RectangleF
        Private Const MYWIDTH As Single = 32
        Private Const MYHEIGHT As Single = 32
        Private hp As Integer = 3
        ''' <summary>
        ''' Drives both the burst timing and the wing animation, and is never reset.
        ''' </summary>
        Private internalcounter As Integer
        Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
            mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        End Sub
        Public Function Dead() As Boolean Implements IMonster.Dead
            Return hp <= 0
        End Function
        Public Sub Draw(ByRef vs As CustomVertex.PositionColoredTextured(), ByVal CI As Integer) Implements IMonster.Draw
            Dim round As Single = 1.0F
            ' Advances one frame every 12 calls and cycles through four frames every 48; for
            ' example, internalcounter 30 gives 30 \ 12 = 2, so U spans 0.5 to 0.75, one quarter
            ' of the texture width.
            Dim flapframe As Integer = (internalcounter \ 12) Mod 4
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, &HFFFFFF00, 0.25F * flapframe, 0.0F)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * round, 0, &HFFFFFF00, 0.25F * flapframe, 1.0F)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * round, 0, 0, &HFFFFFF00, 0.25F * (flapframe + 1), 0.0F)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * round, 2 * round, 0, &HFFFFFF00, 0.25F * (flapframe + 1), 1.0F)
        End Sub
        Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        End Function
        Public ReadOnly Property Height() As Single Implements IMonster.Height
            Get
                Return SummonerFly.MYHEIGHT
            End Get
        End Property
        Public ReadOnly Property ID() As Integer Implements IMonster.ID
            Get
                Return 75
            End Get
        End Property
        Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
            Return mr.IntersectsWith(R)
        End Function
        Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
            ' Checked before the increment, so the first burst comes on the 256th call, when the
            ' counter is 255, and then every 256 calls after that.
            If (internalcounter Mod 256) = 255 Then
                ' The +16 offsets put the origin at the centre of the 32x32 box; these first four
                ' Bullets travel along the axes at speed 4.
                Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, 4, 0, 0, 0, 360))
                Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, 0, 4, 0, 0, 360))
                Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, -4, 0, 0, 0, 360))
                Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, 0, -4, 0, 0, 360))
                ' f and g both come to about 2.83, so the next four Bullets travel at speed 4
                ' along the diagonals, completing eight directions 45 degrees apart.
                Dim f As Single = CSng(4 * Math.Cos(Math.PI / 4))
                Dim g As Single = CSng(4 * Math.Sin(Math.PI / 4))
                Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, f, g, 0, 0, 360))
                Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, g, -f, 0, 0, 360))
                Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, -f, -g, 0, 0, 360))
                Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, -g, f, 0, 0, 360))
                ' With f about 7.39 and g about 3.06, the eight vectors below point along the odd
                ' multiples of 22.5 degrees at speed 8, in between the Bullet directions.
                f = CSng(8 * Math.Cos(Math.PI / 8))
                g = CSng(8 * Math.Sin(Math.PI / 8))
                ' In each Aquabullet call the fifth and sixth arguments are the velocity scaled by
                ' 0.016525 with its sign reversed, a vector of length about 0.132.
                Q.Monsters.Add(New Aquabullet(mr.X + 16, mr.Y + 16, f, g, -0.016525F * f, -0.016525F * g, 160))
                Q.Monsters.Add(New Aquabullet(mr.X + 16, mr.Y + 16, g, -f, -0.016525F * g, 0.016525F * f, 160))
                Q.Monsters.Add(New Aquabullet(mr.X + 16, mr.Y + 16, -f, -g, 0.016525F * f, 0.016525F * g, 160))
                Q.Monsters.Add(New Aquabullet(mr.X + 16, mr.Y + 16, -g, f, 0.016525F * g, -0.016525F * f, 160))
                Q.Monsters.Add(New Aquabullet(mr.X + 16, mr.Y + 16, f, -g, -0.016525F * f, 0.016525F * g, 160))
                Q.Monsters.Add(New Aquabullet(mr.X + 16, mr.Y + 16, g, f, -0.016525F * g, -0.016525F * f, 160))
                Q.Monsters.Add(New Aquabullet(mr.X + 16, mr.Y + 16, -f, g, 0.016525F * f, -0.016525F * g, 160))
                Q.Monsters.Add(New Aquabullet(mr.X + 16, mr.Y + 16, -g, -f, 0.016525F * g, 0.016525F * f, 160))
            End If
            internalcounter += 1
        End Sub
        Public ReadOnly Property Position() As Vector3 Implements IMonster.Position
            Get
                Return New Vector3(mr.X, mr.Y, 0)
            End Get
        End Property
        Public ReadOnly Property Rect() As RectangleF Implements IMonster.Rect
            Get
                Return mr
            End Get
        End Property
        Public ReadOnly Property Width() As Single Implements IMonster.Width
            Get
                Return SummonerFly.MYWIDTH
            End Get
        End Property
    End Class

    ''' <summary>
    ''' FoulBeastTentacle has no hit points; its state flags, counter, host and kill switch are
    ''' public fields set from outside, and the class reads them to pick its sprite, resize its hit
    ''' box and fire. An Aquabullet that lands while it is charging cancels the charge on both the
    ''' tentacle and its Host.
    ''' </summary>
    Public Class FoulBeastTentacle : Implements IMonster
        Private mr As RectangleF
        Private Const MYWIDTH As Single = 68
        ''' <summary>
        ''' Equals 30.5, the hit box height while charging and the value that Height always reports.
        ''' </summary>
        Private Const MAXHEIGHT As Single = 61 / 2
        Private charge As Integer = -1
        Private deploy As Integer
        ''' <summary>
        ''' Current hit box height, copied into mr.Height on each Move; it starts at 0, so the box
        ''' is created with zero height.
        ''' </summary>
        Private H As Single
        ''' <summary>
        ''' Dead returns this flag, so only outside code can remove the tentacle.
        ''' </summary>
        Public kill As Boolean = False
        ''' <summary>
        ''' Read by Move, Draw and Harm, but this class only resets it and never advances it.
        ''' </summary>
        Public internalcounter As Integer
        Public actuated As Boolean
        Public deploying As Boolean
        Public charging As Boolean
        ''' <summary>
        ''' Must be set before an Aquabullet can hit a charging tentacle, because Harm dereferences
        ''' it.
        ''' </summary>
        Public Host As FoulBeast
        Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
            mr = New RectangleF(Xo, Yo, MYWIDTH, H)
        End Sub
        Public Function Dead() As Boolean Implements IMonster.Dead
            Return kill
        End Function
        Public Sub Draw(ByRef vs As CustomVertex.PositionColoredTextured(), ByVal CI As Integer) Implements IMonster.Draw
            Dim round As Single = 1.0F
            ' Deploying wins over charging if both flags are set, because it is tested first.
            If (Not deploying) And (Not charging) Then
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5F, 0.5F)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * round, 0, -1, 0.5F, 0.75F)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * round, 0, 0, -1, 0.75F, 0.5F)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * round, 2 * round, 0, -1, 0.75F, 0.75F)
            ElseIf deploying = True Then
                ' While deploying, the tentacle shows the second cell of the third texture row for
                ' counts 0 to 7 and the first cell from count 8 on, the same count at which Move
                ' raises the height to 9.5.
                If internalcounter <= 7 Then
                    vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.25F, 0.5F)
                    vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * round, 0, -1, 0.25F, 0.75F)
                    vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * round, 0, 0, -1, 0.5F, 0.5F)
                    vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * round, 2 * round, 0, -1, 0.5F, 0.75F)
                Else
                    vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.0F, 0.5F)
                    vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * round, 0, -1, 0.0F, 0.75F)
                    vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * round, 0, 0, -1, 0.25F, 0.5F)
                    vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * round, 2 * round, 0, -1, 0.25F, 0.75F)
                End If
            Else
                ' Charging cycles over eight counts: 0 and 1 use the first top-row cell, 4 and 5
                ' the third, and 2, 3, 6 and 7 the second, giving the pattern A, A, B, B, C, C, B,
                ' B.
                If (internalcounter Mod 8) < 2 Then
                    vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.0F, 0.0F)
                    vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * round, 0, -1, 0.0F, 0.25F)
                    vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * round, 0, 0, -1, 0.25F, 0.0F)
                    vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * round, 2 * round, 0, -1, 0.25F, 0.25F)
                ElseIf ((internalcounter Mod 8) >= 4) And ((internalcounter Mod 8) < 6) Then
                    vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5F, 0.0F)
                    vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * round, 0, -1, 0.5F, 0.25F)
                    vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * round, 0, 0, -1, 0.75F, 0.0F)
                    vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * round, 2 * round, 0, -1, 0.75F, 0.25F)
                Else
                    vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.25F, 0.0F)
                    vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * round, 0, -1, 0.25F, 0.25F)
                    vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * round, 0, 0, -1, 0.5F, 0.0F)
                    vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * round, 2 * round, 0, -1, 0.5F, 0.25F)
                End If
            End If
        End Sub
        Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
            ' Only an Aquabullet that lands while the tentacle is charging has any effect; any
            ' other shot plays ShotThru and returns False.
            If BY = ShotTypes.Aquabullet And charging = True Then
                Q.SonicEvents.Add(SonicEventType.ShotRavage)
                ' Cancels charge and deployment on both the host and the tentacle and zeroes both
                ' counters, so the tentacle drops back to its idle sprite and zero height on its
                ' next Move.
                Host.charging = False
                charging = False
                Host.deploying = False
                deploying = False
                Host.internalcounter = 0
                internalcounter = 0
                Return True
            Else
                Q.SonicEvents.Add(SonicEventType.ShotThru)
                Return False
            End If
        End Function
        Public ReadOnly Property Height() As Single Implements IMonster.Height
            Get
                Return FoulBeastTentacle.MAXHEIGHT
            End Get
        End Property
        Public ReadOnly Property ID() As Integer Implements IMonster.ID
            Get
                Return 85
            End Get
        End Property
        Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
            Return mr.IntersectsWith(R)
        End Function
        Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
            ' Fires only once charging has reached count 192, then on every 8th count, for example
            ' at 192, 200 and 208.
            If (charging = True) And (internalcounter >= 192) Then
                If (internalcounter Mod 8) = 0 Then
                    Dim dx, dy, ang As Double
                    ' Aims from this box's top-left corner to the top-left corner of R; the spawn
                    ' X is offset by 34, half the width.
                    dx = R.X - mr.X
                    dy = R.Y - mr.Y
                    ang = Math.Atan2(dy, dx)
                    ' Three shots at speed 6.5, the centre one on the aim line and the others
                    ' 0.125 radians to either side; for a target straight to the right the
                    ' velocities are (6.5, 0) and about (6.45, 0.81) and (6.45, -0.81).
                    Q.Monsters.Add(New Aquabullet(mr.X + 34, mr.Y, CSng(6.5 * Math.Cos(ang)), CSng(6.5 * Math.Sin(ang)), 0, 0, 160))
                    Q.Monsters.Add(New Aquabullet(mr.X + 34, mr.Y, CSng(6.5 * Math.Cos(ang + 0.125)), CSng(6.5 * Math.Sin(ang + 0.125)), 0, 0, 160))
                    Q.Monsters.Add(New Aquabullet(mr.X + 34, mr.Y, CSng(6.5 * Math.Cos(ang - 0.125)), CSng(6.5 * Math.Sin(ang - 0.125)), 0, 0, 160))
                End If
            End If
            If deploying Then
                ' While deploying below count 8, H keeps whatever value it had before.
                If internalcounter >= 8 Then H = 9.5F
            ElseIf charging Then
                H = MAXHEIGHT
            Else
                H = 0
            End If
            ' Keeps the hit box used by IntersectsWith in step with the current state, while the
            ' Height property still reports MAXHEIGHT.
            mr.Height = H
        End Sub
        Public ReadOnly Property Position() As Vector3 Implements IMonster.Position
            Get
                Return New Vector3(mr.X, mr.Y, 0)
            End Get
        End Property
        Public ReadOnly Property Rect() As RectangleF Implements IMonster.Rect
            Get
                Return mr
            End Get
        End Property
        Public ReadOnly Property Width() As Single Implements IMonster.Width
            Get
                Return FoulBeastTentacle.MYWIDTH
            End Get
        End Property
    End Class

End Namespace
