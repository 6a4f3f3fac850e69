' Drives a boss enemy that hops between four fixed perches on scripted routes and fires one of
' seven randomly chosen shot patterns while perched, exposing itself to the level through
' IMonster. Each Move call is one tick: a single countdown, internalcounter, times both the
' perched attack phase and the scripted walks and jumps, and Move decrements it at the very end.
' Attack is reached only from the four perch states and pushes new projectiles into Q.Monsters.
' The hop states only flip the goleft, goright and jumping flags, which the shared physics block
' at the end of Move then acts on. Draw reads the same counter and the per-tick attacked flag to
' pick a texture column, and Harm and Dead share the public HP field.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3
Public Class BossOne
    Implements IMonster
#Region "Private Declarations"
    ''' <summary>
    ''' The seven attack patterns. Attack picks one with equal odds through Ri.Next(7), so every
    ''' member needs a Case in both of its Select blocks.
    ''' </summary>
    Private Enum AtkSetOne
        ThreeShots
        HurdledShots
        SixteenPoint
        RightangleShots
        Chartrusen
        Serpentine
        HomingShot
    End Enum
    ''' <summary>
    ''' Four perch states plus twelve scripted hops. A is (ENDPTL, ENDPTT), B is (ENDPTR, ENDPTT), C
    ''' is (ENDPTL, ENDPTB) and D is (ENDPTR, ENDPTB). Every From state ends by snapping mr onto its
    ''' target corner.
    ''' </summary>
    Private Enum StateSetOne
        AtA
        AtB
        AtC
        AtD
        FromAtoB
        FromAtoC
        FromAtoD
        FromBtoA
        FromBtoC
        FromBtoD
        FromCtoA
        FromCtoB
        FromCtoD
        FromDtoA
        FromDtoB
        FromDtoC
    End Enum

    ''' <summary>
    ''' Perch corners. The two columns are 128 apart, exactly 64 ticks at MOVESPEED 2. Because Y
    ''' grows downward here (jumps are negative), the T row sits 200 above the B row.
    ''' </summary>
    Private Const ENDPTL As Single = 504.0!
    Private Const ENDPTT As Single = 320.0!
    Private Const ENDPTR As Single = 632.0!
    Private Const ENDPTB As Single = 520.0!
    ''' <summary>
    ''' Length of a perch phase in ticks. It is also the starting HP, the damage a Stonebullet
    ''' deals, and the base of every hop duration.
    ''' </summary>
    Private Const ATDELAY As Integer = 40
    Private Const MYHEIGHT As Single = 32.0!
    Private Const MYWIDTH As Single = 16.0!
    Private Const MOVESPEED As Single = 2.0!
    ''' <summary>
    ''' With JUMPSPEED -8.38, a jump moves up 8.0, 7.62 and so on per tick. The velocity stays
    ''' negative for 22 ticks, so the boss climbs about 88 units before falling.
    ''' </summary>
    Private Const GRAVITY As Single = 0.38!
    Private Const JUMPSPEED As Single = -8.38!

    ''' <summary>
    ''' Collision box and world position, with X,Y as the top-left corner. Position, Rect and
    ''' IntersectsWith all read it.
    ''' </summary>
    Private mr As RectangleF
    Private mystate As StateSetOne
    Private attackset As AtkSetOne
    ''' <summary>
    ''' Cleared at the start of each Move and set when Attack spawns a shot that tick. Draw uses it
    ''' to shift to the attack columns.
    ''' </summary>
    Private attacked As Boolean
    Private Ri As Random
    ''' <summary>
    ''' Shared countdown. Its meaning depends on mystate: ticks left in a perch, or the position
    ''' within a hop script.
    ''' </summary>
    Private internalcounter As Integer
    ''' <summary>
    ''' True while airborne, whether after Jump or after walking off a surface edge. It gates the
    ''' gravity and landing code in Move.
    ''' </summary>
    Private jumping As Boolean
    Private lookleft As Boolean
    ''' <summary>
    ''' Left and right edges of the last surface landed on, both starting at 0. Walking past either
    ''' edge while not jumping starts a fall with zero velocity.
    ''' </summary>
    Private le As Single
    Private re As Single
    ''' <summary>
    ''' Vertical velocity, where negative means upward. It is integrated only while jumping.
    ''' </summary>
    Private veloc As Single
    ''' <summary>
    ''' Walk flags set by the hop scripts. Move steps MOVESPEED per tick while each one is set.
    ''' </summary>
    Private goleft As Boolean
    Private goright As Boolean

    ''' <summary>
    ''' Starts perched in state D with a full countdown. X,Y are used exactly as given until the
    ''' first hop ends and snaps mr to a corner.
    ''' </summary>
    Public Sub New(ByVal X As Single, ByVal Y As Single)
        mr = New RectangleF(X, Y, MYWIDTH, MYHEIGHT)
        ' HP 40 means forty ordinary hits or a single Stonebullet.
        HP = ATDELAY
        mystate = StateSetOne.AtD

        Ri = New Random
        internalcounter = ATDELAY
    End Sub

#End Region

    ''' <summary>
    ''' HP driven below zero by a heavy hit still reports dead.
    ''' </summary>
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return (HP <= 0)
    End Function

    ''' <summary>
    ''' Writes a 2 by 2 quad at the origin into vs(CI) through vs(CI+3), in strip order, textured
    ''' with one column ty. The caller must leave room for all four entries.
    ''' </summary>
    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Dim rl As Single = 2.0!

        Dim ty As Single = 0.0!

        ' Airborne uses a fixed column: 8 facing left, 9 otherwise. The attacked offset of 20
        ' applies in every branch.
        If jumping Then
            If lookleft Then
                ty = 8.0!
            Else
                ty = 9.0!
            End If

            If attacked Then
                ty += 20.0!
            End If
        Else
            If lookleft Then
                ' On the ground the column follows the countdown through integer division, so it
                ' changes every 4 ticks. For example, internalcounter 13 gives column 3 facing
                ' left, and 4 + 3 = 7 facing right.
                ty = internalcounter \ 4

                If attacked Then
                    ty += 20.0!
                End If
            Else
                ty = 4.0! + internalcounter \ 4

                If attacked Then
                    ty += 20.0!
                End If
            End If
        End If

        ' u runs from ty/32 to (ty+1)/32, so the texture is treated as 32 equal columns, while v
        ' spans the full 0 to 1. Colour -1 has all bits set, which is opaque white.
        vs(CI) = New CustomVertex.PositionColoredTextured(0.0!, 0.0!, 0.0!, -1, ty / MYHEIGHT, 0.0!)
        vs(CI + 1) = New CustomVertex.PositionColoredTextured(0.0!, rl, 0.0!, -1, ty / MYHEIGHT, 1.0!)
        vs(CI + 2) = New CustomVertex.PositionColoredTextured(rl, 0.0!, 0.0!, -1, (ty + 1.0!) / MYHEIGHT, 0.0!)
        vs(CI + 3) = New CustomVertex.PositionColoredTextured(rl, rl, 0.0!, -1, (ty + 1.0!) / MYHEIGHT, 1.0!)
    End Sub

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    ''' <summary>
    ''' Fixed type identifier 30 reported to the level code.
    ''' </summary>
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 30
        End Get
    End Property

    ''' <summary>
    ''' Uses RectangleF.IntersectsWith, so boxes that only touch at an edge do not count as
    ''' overlapping.
    ''' </summary>
    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return R.IntersectsWith(mr)
    End Function

    ''' <summary>
    ''' A Stonebullet removes ATDELAY (40) HP, ending the boss from full health in one hit; every
    ''' other shot type removes 1. A ShotHit sound event is queued on each call, and the result is
    ''' always True.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        If BY = ShotTypes.Stonebullet Then
            HP -= ATDELAY
        Else
            HP -= 1
        End If
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True
    End Function

    ''' <summary>
    ''' Read by Dead and lowered by Harm. Being public, it can also be set from outside.
    ''' </summary>
    Public HP As Integer

    ''' <summary>
    ''' Jump only sets the velocity and flag. The physics block at the end of the same Move applies
    ''' them, because every script calls Jump before that block runs.
    ''' </summary>
    Private Sub Jump()
        veloc = JUMPSPEED
        jumping = True
    End Sub

    ''' <summary>
    ''' Runs one perched tick of the attack timeline, keyed on internalcounter. At 39 a pattern is
    ''' picked and at 38 its opening volley fires. At 28 and 18, ThreeShots and Serpentine add
    ''' follow-up aimed shots, and Serpentine also fires on the remaining even ticks down to 8. The
    ''' order of the ElseIf chain decides which branch wins on a given tick.
    ''' </summary>
    Private Sub Attack(ByVal R As RectangleF, ByVal Q As LevelSuite)
        Dim vs As Vector2
        Dim vm As Vector2
        Dim vr As Vector2

        ' A hop sets the counter to ATDELAY and decrements it in the same Move. The first perched
        ' Attack therefore sees 39, so the choice comes before the first volley.
        If internalcounter = ATDELAY - 1 Then
            ' Ri.Next(7) yields 0 to 6, one value per pattern.
            Select Case Ri.Next(7)
                Case 0
                    attackset = AtkSetOne.Chartrusen
                Case 1
                    attackset = AtkSetOne.HomingShot
                Case 2
                    attackset = AtkSetOne.HurdledShots
                Case 3
                    attackset = AtkSetOne.RightangleShots
                Case 4
                    attackset = AtkSetOne.Serpentine
                Case 5
                    attackset = AtkSetOne.SixteenPoint
                Case 6
                    attackset = AtkSetOne.ThreeShots
            End Select
        ElseIf internalcounter = ATDELAY - 2 Then
            Select Case attackset
                ' Sixteen CustomShots at speed 4 radiate from mr.X + 8, mr.Y + 16, the centre of
                ' the 16 by 32 box (MYWIDTH equals half of MYHEIGHT). Each one carries a
                ' DirectBullet built with the target rectangle R.
                Case AtkSetOne.Chartrusen
                    Dim vx As Single
                    Dim vy As Single

#Region "16 point shot hurdling"
                    'do this multiple times for a bunch of shots
                    'add to monsters list
                    Q.Monsters.Add(New CustomShot(mr.X + 8.0!, mr.Y + MYWIDTH, 4.0!, 0.0!, 0.0!, 0.0!, 20, 10, New DirectBullet(0.0!, 0.0!, R, 4.0!, 60)))
                    Q.Monsters.Add(New CustomShot(mr.X + 8.0!, mr.Y + MYWIDTH, 0.0!, 4.0!, 0.0!, 0.0!, 20, 10, New DirectBullet(0.0!, 0.0!, R, 4.0!, 60)))
                    Q.Monsters.Add(New CustomShot(mr.X + 8.0!, mr.Y + MYWIDTH, -4.0!, 0.0!, 0.0!, 0.0!, 20, 10, New DirectBullet(0.0!, 0.0!, R, 4.0!, 60)))
                    Q.Monsters.Add(New CustomShot(mr.X + 8.0!, mr.Y + MYWIDTH, 0.0!, -4.0!, 0.0!, 0.0!, 20, 10, New DirectBullet(0.0!, 0.0!, R, 4.0!, 60)))

                    ' At 45 degrees vx equals vy (about 2.83). The four sign and swap combinations
                    ' below give the diagonals 45, -45, 225 and 135 degrees, measured from +X
                    ' toward +Y.
                    vx = CSng(4.0# * Math.Cos(Math.PI / 4.0#))
                    vy = CSng(4.0# * Math.Sin(Math.PI / 4.0#))

                    Q.Monsters.Add(New CustomShot(mr.X + 8.0!, mr.Y + MYWIDTH, vx, vy, 0.0!, 0.0!, 20, 10, New DirectBullet(0.0!, 0.0!, R, 4.0!, 60)))
                    Q.Monsters.Add(New CustomShot(mr.X + 8.0!, mr.Y + MYWIDTH, vy, -vx, 0.0!, 0.0!, 20, 10, New DirectBullet(0.0!, 0.0!, R, 4.0!, 60)))
                    Q.Monsters.Add(New CustomShot(mr.X + 8.0!, mr.Y + MYWIDTH, -vx, -vy, 0.0!, 0.0!, 20, 10, New DirectBullet(0.0!, 0.0!, R, 4.0!, 60)))
                    Q.Monsters.Add(New CustomShot(mr.X + 8.0!, mr.Y + MYWIDTH, -vy, vx, 0.0!, 0.0!, 20, 10, New DirectBullet(0.0!, 0.0!, R, 4.0!, 60)))

                    ' At 22.5 degrees vx is about 3.70 and vy about 1.53. The eight combinations
                    ' below give 22.5, -67.5, 202.5, 112.5, -22.5, 67.5, 157.5 and 247.5 degrees,
                    ' filling the gaps between axes and diagonals.
                    vx = CSng(4.0# * Math.Cos(Math.PI / 8.0#))
                    vy = CSng(4.0# * Math.Sin(Math.PI / 8.0#))

                    Q.Monsters.Add(New CustomShot(mr.X + 8.0!, mr.Y + MYWIDTH, vx, vy, 0.0!, 0.0!, 20, 10, New DirectBullet(0.0!, 0.0!, R, 4.0!, 60)))
                    Q.Monsters.Add(New CustomShot(mr.X + 8.0!, mr.Y + MYWIDTH, vy, -vx, 0.0!, 0.0!, 20, 10, New DirectBullet(0.0!, 0.0!, R, 4.0!, 60)))
                    Q.Monsters.Add(New CustomShot(mr.X + 8.0!, mr.Y + MYWIDTH, -vx, -vy, 0.0!, 0.0!, 20, 10, New DirectBullet(0.0!, 0.0!, R, 4.0!, 60)))
                    Q.Monsters.Add(New CustomShot(mr.X + 8.0!, mr.Y + MYWIDTH, -vy, vx, 0.0!, 0.0!, 20, 10, New DirectBullet(0.0!, 0.0!, R, 4.0!, 60)))

                    Q.Monsters.Add(New CustomShot(mr.X + 8.0!, mr.Y + MYWIDTH, vx, -vy, 0.0!, 0.0!, 20, 10, New DirectBullet(0.0!, 0.0!, R, 4.0!, 60)))
                    Q.Monsters.Add(New CustomShot(mr.X + 8.0!, mr.Y + MYWIDTH, vy, vx, 0.0!, 0.0!, 20, 10, New DirectBullet(0.0!, 0.0!, R, 4.0!, 60)))
                    Q.Monsters.Add(New CustomShot(mr.X + 8.0!, mr.Y + MYWIDTH, -vx, vy, 0.0!, 0.0!, 20, 10, New DirectBullet(0.0!, 0.0!, R, 4.0!, 60)))
                    Q.Monsters.Add(New CustomShot(mr.X + 8.0!, mr.Y + MYWIDTH, -vy, -vx, 0.0!, 0.0!, 20, 10, New DirectBullet(0.0!, 0.0!, R, 4.0!, 60)))
#End Region

                    attacked = True
                ' A single homing projectile from the box centre. Unlike the aimed patterns, it is
                ' not given R here.
                Case AtkSetOne.HomingShot
                    'add to monsters list 
                    Q.Monsters.Add(New HomingShot(mr.X + 8.0!, mr.Y + MYWIDTH, 3.0!, 0.08!, 100))

                    attacked = True
                ' Aims from mr's top-left to R's top-left, normalises that to unit length and
                ' scales it to speed 4. Two bullets share this velocity, the second spawned 100
                ' units higher, so they travel as a parallel pair.
                Case AtkSetOne.HurdledShots
                    vr = New Vector2(R.Left, R.Top)
                    vs = New Vector2(mr.X, mr.Y)

                    vm = vr - vs
                    vm.Normalize()

                    'add to monsters list
                    Q.Monsters.Add(New Bullet(mr.X + 8.0!, mr.Y + MYWIDTH, 4.0! * vm.X, 4.0! * vm.Y, 0.0!, 0.0!, 60))
                    Q.Monsters.Add(New Bullet(mr.X + 8.0!, mr.Y - 100.0! + MYWIDTH, 4.0! * vm.X, 4.0! * vm.Y, 0.0!, 0.0!, 60))

                    attacked = True
                ' One horizontal RAShot at speed 4 toward the side where R's left edge lies. Equal
                ' left edges take the left-shooting branch.
                Case AtkSetOne.RightangleShots
                    If R.Left > mr.Left Then
                        'shooting right
                        Q.Monsters.Add(New RAShot(mr.X + 8.0!, mr.Y + MYWIDTH, 4.0!, 0.0!, 0.0!, 0.0!, 180))
                    Else
                        'shooting left
                        Q.Monsters.Add(New RAShot(mr.X + 8.0!, mr.Y + MYWIDTH, -4.0!, 0.0!, 0.0!, 0.0!, 180))
                    End If

                    attacked = True
                ' Opening shot of the Serpentine stream, aimed like ThreeShots. Later ticks
                ' recompute the aim, so the stream tracks R as it moves.
                Case AtkSetOne.Serpentine
                    vr = New Vector2(R.Left, R.Top)
                    vs = New Vector2(mr.X, mr.Y)

                    vm = vr - vs
                    vm.Normalize()

                    'add to monsters list
                    Q.Monsters.Add(New Bullet(mr.X + 8.0!, mr.Y + MYWIDTH, 4.0! * vm.X, 4.0! * vm.Y, 0.0!, 0.0!, 60))

                    attacked = True
                ' The same sixteen directions as Chartrusen, computed the same way, but as plain
                ' Bullets with no DirectBullet payload.
                Case AtkSetOne.SixteenPoint
                    'add to monsters list
                    Q.Monsters.Add(New Bullet(mr.X + 8.0!, mr.Y + MYWIDTH, 4.0!, 0.0!, 0.0!, 0.0!, 60))
                    Q.Monsters.Add(New Bullet(mr.X + 8.0!, mr.Y + MYWIDTH, 0.0!, 4.0!, 0.0!, 0.0!, 60))
                    Q.Monsters.Add(New Bullet(mr.X + 8.0!, mr.Y + MYWIDTH, -4.0!, 0.0!, 0.0!, 0.0!, 60))
                    Q.Monsters.Add(New Bullet(mr.X + 8.0!, mr.Y + MYWIDTH, 0.0!, -4.0!, 0.0!, 0.0!, 60))

                    Dim vvx As Single
                    Dim vvy As Single

                    vvx = CSng(4.0# * Math.Cos(Math.PI / 4.0#))
                    vvy = CSng(4.0# * Math.Sin(Math.PI / 4.0#))

                    Q.Monsters.Add(New Bullet(mr.X + 8.0!, mr.Y + MYWIDTH, vvx, vvy, 0.0!, 0.0!, 60))
                    Q.Monsters.Add(New Bullet(mr.X + 8.0!, mr.Y + MYWIDTH, vvy, -vvx, 0.0!, 0.0!, 60))
                    Q.Monsters.Add(New Bullet(mr.X + 8.0!, mr.Y + MYWIDTH, -vvx, -vvy, 0.0!, 0.0!, 60))
                    Q.Monsters.Add(New Bullet(mr.X + 8.0!, mr.Y + MYWIDTH, -vvy, vvx, 0.0!, 0.0!, 60))

                    vvx = CSng(4.0# * Math.Cos(Math.PI / 8.0#))
                    vvy = CSng(4.0# * Math.Sin(Math.PI / 8.0#))

                    Q.Monsters.Add(New Bullet(mr.X + 8.0!, mr.Y + MYWIDTH, vvx, vvy, 0.0!, 0.0!, 60))
                    Q.Monsters.Add(New Bullet(mr.X + 8.0!, mr.Y + MYWIDTH, vvy, -vvx, 0.0!, 0.0!, 60))
                    Q.Monsters.Add(New Bullet(mr.X + 8.0!, mr.Y + MYWIDTH, -vvx, -vvy, 0.0!, 0.0!, 60))
                    Q.Monsters.Add(New Bullet(mr.X + 8.0!, mr.Y + MYWIDTH, -vvy, vvx, 0.0!, 0.0!, 60))

                    Q.Monsters.Add(New Bullet(mr.X + 8.0!, mr.Y + MYWIDTH, vvx, -vvy, 0.0!, 0.0!, 60))
                    Q.Monsters.Add(New Bullet(mr.X + 8.0!, mr.Y + MYWIDTH, vvy, vvx, 0.0!, 0.0!, 60))
                    Q.Monsters.Add(New Bullet(mr.X + 8.0!, mr.Y + MYWIDTH, -vvx, vvy, 0.0!, 0.0!, 60))
                    Q.Monsters.Add(New Bullet(mr.X + 8.0!, mr.Y + MYWIDTH, -vvy, -vvx, 0.0!, 0.0!, 60))

                    attacked = True
                ' First of three aimed bullets. The 28 and 18 branches below add the other two, 10
                ' ticks apart.
                Case AtkSetOne.ThreeShots
                    vr = New Vector2(R.Left, R.Top)
                    vs = New Vector2(mr.X, mr.Y)

                    vm = vr - vs
                    vm.Normalize()

                    'add to monsters list
                    Q.Monsters.Add(New Bullet(mr.X + 8.0!, mr.Y + MYWIDTH, 4.0! * vm.X, 4.0! * vm.Y, 0.0!, 0.0!, 60))

                    attacked = True
            End Select
        ElseIf internalcounter = ATDELAY - 12 Then
            If attackset = AtkSetOne.Serpentine OrElse attackset = AtkSetOne.ThreeShots Then
                vr = New Vector2(R.Left, R.Top)
                vs = New Vector2(mr.X, mr.Y)

                vm = vr - vs
                vm.Normalize()

                'add to monsters list
                Q.Monsters.Add(New Bullet(mr.X + 8.0!, mr.Y + MYWIDTH, 4.0! * vm.X, 4.0! * vm.Y, 0.0!, 0.0!, 60))

                attacked = True
            End If
        ElseIf internalcounter = ATDELAY - 22 Then
            If attackset = AtkSetOne.Serpentine OrElse attackset = AtkSetOne.ThreeShots Then
                vr = New Vector2(R.Left, R.Top)
                vs = New Vector2(mr.X, mr.Y)

                vm = vr - vs
                vm.Normalize()

                'add to monsters list
                Q.Monsters.Add(New Bullet(mr.X + 8.0!, mr.Y + MYWIDTH, 4.0! * vm.X, 4.0! * vm.Y, 0.0!, 0.0!, 60))

                attacked = True
            End If
        ElseIf attackset = AtkSetOne.Serpentine AndAlso internalcounter Mod 2 = 0 AndAlso internalcounter >= 8 Then
            If attackset = AtkSetOne.Serpentine OrElse attackset = AtkSetOne.ThreeShots Then
                vr = New Vector2(R.Left, R.Top)
                vs = New Vector2(mr.X, mr.Y)

                vm = vr - vs
                vm.Normalize()

                'add to monsters list
                Q.Monsters.Add(New Bullet(mr.X + 8.0!, mr.Y + MYWIDTH, 4.0! * vm.X, 4.0! * vm.Y, 0.0!, 0.0!, 60))

                attacked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' One boss tick. First the Select attacks, starts a hop or advances a hop script. Then a
    ''' shared block applies walking, edge falls, gravity and landings, and finally the countdown is
    ''' decremented. The scripts react to exact counter values, so changing a route length or the
    ''' decrement shifts every scripted event.
    ''' </summary>
    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As Project3.LevelSuite) Implements IMonster.Move
        ' Reset here so Draw shows attack columns only for ticks in which Attack actually spawned
        ' a shot.
        attacked = False

        Dim vs As AutoSuiteReturn
        Dim v As RectangleF

        Select Case mystate
            ' When a perch countdown runs out, one of the three other corners is picked with equal
            ' odds. The new counter is ATDELAY plus a per-route amount: 64 ticks for the flat walk
            ' to C, 92 for the climbs to A and B.
            Case StateSetOne.AtD
                If internalcounter <= 0 Then
                    Dim rz As Integer = Ri.Next(3)

                    If rz = 0 Then
                        mystate = StateSetOne.FromDtoA
                        internalcounter = ATDELAY + 52
                    ElseIf rz = 1 Then
                        mystate = StateSetOne.FromDtoB
                        internalcounter = ATDELAY + 52
                    Else
                        mystate = StateSetOne.FromDtoC
                        internalcounter = ATDELAY + 24
                    End If
                Else
                    Attack(R, Q)
                End If
            Case StateSetOne.AtC
                If internalcounter <= 0 Then
                    Dim rz As Integer = Ri.Next(3)

                    If rz = 0 Then
                        mystate = StateSetOne.FromCtoA
                        internalcounter = ATDELAY + 52
                    ElseIf rz = 1 Then
                        mystate = StateSetOne.FromCtoB
                        internalcounter = ATDELAY + 52
                    Else
                        mystate = StateSetOne.FromCtoD
                        internalcounter = ATDELAY + 24
                    End If
                Else
                    Attack(R, Q)
                End If
            ' From the top row, the routes are 90 ticks to A, 141 to C and 120 to D. Each script's
            ' first event sits at its length minus one, so it fires on the script's first tick.
            Case StateSetOne.AtB
                If internalcounter <= 0 Then
                    Dim rz As Integer = Ri.Next(3)

                    If rz = 0 Then
                        mystate = StateSetOne.FromBtoA
                        internalcounter = ATDELAY + 50
                    ElseIf rz = 1 Then
                        mystate = StateSetOne.FromBtoC
                        internalcounter = ATDELAY + 101
                    Else
                        mystate = StateSetOne.FromBtoD
                        internalcounter = ATDELAY + 80
                    End If
                Else
                    Attack(R, Q)
                End If
            ' Mirror of AtB: 90 ticks to B, 120 to C and 141 to D.
            Case StateSetOne.AtA
                If internalcounter <= 0 Then
                    Dim rz As Integer = Ri.Next(3)

                    If rz = 0 Then
                        mystate = StateSetOne.FromAtoB
                        internalcounter = ATDELAY + 50
                    ElseIf rz = 1 Then
                        mystate = StateSetOne.FromAtoC
                        internalcounter = ATDELAY + 80
                    Else
                        mystate = StateSetOne.FromAtoD
                        internalcounter = ATDELAY + 101
                    End If
                Else
                    Attack(R, Q)
                End If
            ' Hop along the top row. On the first tick (89) the boss starts walking right and
            ' jumps, jumps again at 39, and stops walking at 25. Walking covers ticks 89 to 26,
            ' which is 64 ticks or 128 units, the full column gap.
            Case StateSetOne.FromAtoB
                If internalcounter = 89 Then
                    goright = True

                    Jump()
                ElseIf internalcounter = 39 Then
                    Jump()
                ElseIf internalcounter = 25 Then
                    goright = False
                ElseIf internalcounter <= 0 Then
                    goleft = False
                    goright = False
                    jumping = False

                    mystate = StateSetOne.AtB
                    mr.X = ENDPTR
                    mr.Y = ENDPTT
                    internalcounter = ATDELAY
                End If
            ' Mirror of FromAtoB, walking left with the same timings.
            Case StateSetOne.FromBtoA
                If internalcounter = 89 Then
                    goleft = True

                    Jump()
                ElseIf internalcounter = 39 Then
                    Jump()
                ElseIf internalcounter = 25 Then
                    goleft = False
                ElseIf internalcounter <= 0 Then
                    goleft = False
                    goright = False
                    jumping = False

                    mystate = StateSetOne.AtA
                    mr.X = ENDPTL
                    mr.Y = ENDPTT
                    internalcounter = ATDELAY
                End If
            ' Descent with no Jump call. The boss walks left for ticks 119 to 99, right for 79 to
            ' 38, then left again from 20, so any drop comes from the edge checks in the shared
            ' block.
            Case StateSetOne.FromAtoC
                If internalcounter = 119 Then
                    goleft = True
                ElseIf internalcounter = 98 Then
                    goleft = False
                ElseIf internalcounter = 79 Then
                    goright = True
                ElseIf internalcounter = 37 Then
                    goright = False
                ElseIf internalcounter = 20 Then
                    goleft = True
                ElseIf internalcounter <= 0 Then
                    goleft = False
                    goright = False
                    jumping = False

                    mystate = StateSetOne.AtC
                    mr.X = ENDPTL
                    mr.Y = ENDPTB
                    internalcounter = ATDELAY
                End If
            ' Mirror of FromAtoC with the walk directions swapped.
            Case StateSetOne.FromBtoD
                If internalcounter = 119 Then
                    goright = True
                ElseIf internalcounter = 98 Then
                    goright = False
                ElseIf internalcounter = 79 Then
                    goleft = True
                ElseIf internalcounter = 37 Then
                    goleft = False
                ElseIf internalcounter = 20 Then
                    goright = True
                ElseIf internalcounter <= 0 Then
                    goleft = False
                    goright = False
                    jumping = False

                    mystate = StateSetOne.AtD
                    mr.X = ENDPTR
                    mr.Y = ENDPTB
                    internalcounter = ATDELAY
                End If
            ' Longest route at 141 ticks: right for 140 to 127, left for 114 to 94, then right
            ' from 71 to the end. It again descends only by walking off edges.
            Case StateSetOne.FromAtoD
                If internalcounter = 140 Then
                    goright = True
                ElseIf internalcounter = 126 Then
                    goright = False
                ElseIf internalcounter = 114 Then
                    goleft = True
                ElseIf internalcounter = 93 Then
                    goleft = False
                ElseIf internalcounter = 71 Then
                    goright = True
                ElseIf internalcounter <= 0 Then
                    goleft = False
                    goright = False
                    jumping = False

                    mystate = StateSetOne.AtD
                    mr.X = ENDPTR
                    mr.Y = ENDPTB
                    internalcounter = ATDELAY
                End If
            ' Mirror of FromAtoD with the walk directions swapped.
            Case StateSetOne.FromBtoC
                If internalcounter = 140 Then
                    goleft = True
                ElseIf internalcounter = 126 Then
                    goleft = False
                ElseIf internalcounter = 114 Then
                    goright = True
                ElseIf internalcounter = 93 Then
                    goright = False
                ElseIf internalcounter = 71 Then
                    goleft = True
                ElseIf internalcounter <= 0 Then
                    goleft = False
                    goright = False
                    jumping = False

                    mystate = StateSetOne.AtC
                    mr.X = ENDPTL
                    mr.Y = ENDPTB
                    internalcounter = ATDELAY
                End If
            ' Bottom-row crossing. goleft is reasserted every tick, with a single jump on the
            ' first tick (63). 64 ticks at MOVESPEED 2 is 128 units, the distance from ENDPTR to
            ' ENDPTL.
            Case StateSetOne.FromDtoC
                goleft = True

                If internalcounter = 63 Then
                    Jump()
                ElseIf internalcounter <= 0 Then
                    goleft = False
                    goright = False
                    jumping = False

                    mystate = StateSetOne.AtC
                    mr.X = ENDPTL
                    mr.Y = ENDPTB
                    internalcounter = ATDELAY
                End If
            ' Climb from D to B. The boss jumps in place at 91, jumps while walking right from 61
            ' to 42 (40 units), then jumps while walking left from 34 to 15 (40 units).
            Case StateSetOne.FromDtoB
                If internalcounter = 91 Then
                    Jump()
                ElseIf internalcounter = 61 Then
                    Jump()

                    goright = True
                ElseIf internalcounter = 41 Then
                    goright = False
                ElseIf internalcounter = 34 Then
                    Jump()

                    goleft = True
                ElseIf internalcounter = 14 Then
                    goleft = False
                ElseIf internalcounter <= 0 Then
                    goleft = False
                    goright = False

                    mystate = StateSetOne.AtB
                    mr.X = ENDPTR
                    mr.Y = ENDPTT
                    internalcounter = ATDELAY
                End If
            ' Climb from D to A. The boss jumps with a 4-tick step right at 91, jumps again and
            ' walks left from 66 to the end, and makes a last jump at 39.
            Case StateSetOne.FromDtoA
                If internalcounter = 91 Then
                    Jump()

                    goright = True
                ElseIf internalcounter = 87 Then
                    goright = False
                ElseIf internalcounter = 66 Then
                    Jump()

                    goleft = True
                ElseIf internalcounter = 39 Then
                    Jump()
                ElseIf internalcounter <= 0 Then
                    goleft = False
                    goright = False
                    jumping = False

                    mystate = StateSetOne.AtA
                    mr.X = ENDPTL
                    mr.Y = ENDPTT
                    internalcounter = ATDELAY
                End If
            ' Mirror of FromDtoC, walking right.
            Case StateSetOne.FromCtoD
                goright = True

                If internalcounter = 63 Then
                    Jump()
                ElseIf internalcounter <= 0 Then
                    goleft = False
                    goright = False
                    jumping = False

                    mystate = StateSetOne.AtD
                    mr.X = ENDPTR
                    mr.Y = ENDPTB
                    internalcounter = ATDELAY
                End If
            ' Mirror of FromDtoA with the walk directions swapped.
            Case StateSetOne.FromCtoB
                If internalcounter = 91 Then
                    Jump()

                    goleft = True
                ElseIf internalcounter = 87 Then
                    goleft = False
                ElseIf internalcounter = 66 Then
                    Jump()

                    goright = True
                ElseIf internalcounter = 39 Then
                    Jump()
                ElseIf internalcounter <= 0 Then
                    goleft = False
                    goright = False
                    jumping = False

                    mystate = StateSetOne.AtB
                    mr.X = ENDPTR
                    mr.Y = ENDPTT
                    internalcounter = ATDELAY
                End If
            ' Mirror of FromDtoB with the walk directions swapped.
            Case StateSetOne.FromCtoA
                If internalcounter = 91 Then
                    Jump()
                ElseIf internalcounter = 61 Then
                    Jump()

                    goleft = True
                ElseIf internalcounter = 41 Then
                    goleft = False
                ElseIf internalcounter = 34 Then
                    Jump()

                    goright = True
                ElseIf internalcounter = 14 Then
                    goright = False
                ElseIf internalcounter <= 0 Then
                    goleft = False
                    goright = False

                    mystate = StateSetOne.AtA
                    mr.X = ENDPTL
                    mr.Y = ENDPTT
                    internalcounter = ATDELAY
                End If
        End Select

        ' Step left. If the right edge has passed le while grounded, a fall starts from rest. A
        ' wall overlap pushes mr's left edge to the wall's right edge.
        If goleft Then
            mr.Offset(-MOVESPEED, 0.0!)

            If mr.Right < le AndAlso Not jumping Then
                jumping = True
                veloc = 0.0!
            End If

            For Each v In Q.Walls
                If mr.IntersectsWith(v) Then
                    mr.Offset(v.Right - mr.Left, 0.0!)
                End If
            Next v
        End If

        ' Step right. Passing re while grounded starts a fall, and a wall overlap pushes mr's
        ' right edge back to the wall's left edge.
        If goright Then
            mr.Offset(MOVESPEED, 0.0!)

            If mr.Left > re AndAlso Not jumping Then
                jumping = True
                veloc = 0.0!
            End If

            For Each v In Q.Walls
                If mr.IntersectsWith(v) Then
                    mr.Offset(v.Left - mr.Right, 0.0!)
                End If
            Next v
        End If

        ' Gravity step: move by the velocity after adding GRAVITY, then store that velocity. A
        ' fresh jump's first tick therefore moves up 8.0 rather than 8.38.
        If jumping Then
            mr.Offset(0, veloc + GRAVITY)
            veloc += GRAVITY
            ' Rounds Y to three decimals so single-precision error from the repeated 0.38 steps
            ' does not build up across ticks.
            mr.Y = CType(Math.Round(mr.Top * 1000.0!, 0), Single) / 1000.0!

            ' Platforms are tested first, and only a Landing result is used. It ends the fall,
            ' records the platform's edges for the walk-off checks, and rests mr's bottom on the
            ' platform's top.
            vs = LevelSuite.PlatformJump(Q.Platforms, mr, veloc, 0.57!)

            If vs.RetState > 0 Then
                If vs.RetState = SuiteReturnType.Landing Then
                    jumping = False
                    le = vs.IncValue.Left
                    re = vs.IncValue.Right

                    mr.Offset(0.0!, vs.IncValue.Top - mr.Bottom)
                End If
            End If

            ' Walls are checked next, passing whether the boss already landed this tick. Crush
            ' puts mr 0.6 below the wall and restarts the fall from rest. Landing works as for
            ' platforms. HeadBanger pins mr's top to the wall's bottom and cancels the upward
            ' speed.
            vs = LevelSuite.WallJump(Q.Walls, mr, veloc, Not jumping)

            If vs.RetState > 0 Then
                If vs.RetState = SuiteReturnType.Crush Then
                    jumping = True
                    mr.Offset(0.0!, vs.IncValue.Bottom - mr.Top + 0.6!)
                    veloc = 0.0!
                ElseIf vs.RetState = SuiteReturnType.Landing Then
                    jumping = False
                    le = vs.IncValue.Left
                    re = vs.IncValue.Right

                    mr.Offset(0.0!, vs.IncValue.Top - mr.Bottom)
                ElseIf vs.RetState = SuiteReturnType.HeadBanger Then
                    mr.Offset(0.0!, vs.IncValue.Bottom - mr.Top)
                    veloc = 0.0!
                End If
            End If
        End If

        ' Decremented last, so every test above saw the value left by the previous tick. That is
        ' why scripts begin at their length minus one.
        internalcounter -= 1
    End Sub

#Region "Arbitrary Variables"

    ''' <summary>
    ''' Top-left corner of mr with z 0, not the box centre.
    ''' </summary>
    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0.0!)
        End Get
    End Property

    ''' <summary>
    ''' RectangleF is a structure, so callers receive a copy and cannot move the boss through it.
    ''' </summary>
    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    ''' <summary>
    ''' Constant 16; the collision box never changes size.
    ''' </summary>
    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property
#End Region

End Class
End Namespace
