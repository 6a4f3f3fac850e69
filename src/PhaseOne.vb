' A boss enemy that patrols a bounded arena, fires timed bullet patterns and, when shot, runs to
' one of two hiding spots and waits there before resuming. Move is the per-frame driver: it checks
' for death and hands over to PhaseTwo, chooses a direction from the hit state, spawns shots on
' internalcounter milestones, then applies horizontal motion with wall pushback and vertical
' motion against platforms and walls through LevelSuite. Harm only lowers HP and raises
' recentlyhit, which Move consumes on later frames. Draw reads the same lookleft, jumping and
' internalcounter state to pick an animation frame.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3
Public Class PhaseOne
    Implements IMonster
    ''' <summary>
    ''' Hitbox and position in level units; every collision test and shot origin is taken from it.
    ''' </summary>
    Private mr As RectangleF
    Public HP As Integer = 150
    ''' <summary>
    ''' Frame count, advanced once at the end of each Move; it drives shot timing and the walk
    ''' animation.
    ''' </summary>
    Private internalcounter As Integer
    Private Ri As Random
    ''' <summary>
    ''' Horizontal intent for the current frame, recomputed at the start of the movement logic in
    ''' Move.
    ''' </summary>
    Private goleft, goright As Boolean
    Private jumping, lookleft, attacked As Boolean
    ''' <summary>
    ''' recentlyhit is raised by any Harm call and cleared only after the hiding wait. kill is
    ''' raised once HP reaches zero and is reported by Dead.
    ''' </summary>
    Private recentlyhit, kill As Boolean
    Private veloc As Single
    ''' <summary>
    ''' Left and right edges of the surface last landed on; stepping past one while grounded starts
    ''' a fall.
    ''' </summary>
    Private le, re As Single
    ''' <summary>
    ''' Last bullet spawned on a 400-frame boundary; the 25-frame negation step reads its location.
    ''' </summary>
    Private petshot As Bullet
    ''' <summary>
    ''' Frames spent within 4 units of a hiding spot during the current retreat.
    ''' </summary>
    Private hitwaitingtime As Integer

    Private Const MYWIDTH As Single = 16
    Private Const MYHEIGHT As Single = 32

    Private Const MOVESPEED As Single = 4
    ''' <summary>
    ''' Each hiding spot is the midpoint of its pair of jump points: (1032 + 1352) / 2 = 1192 and
    ''' (1432 + 1752) / 2 = 1592. MEDIAN, (1352 + 1432) / 2 = 1392, decides which pair applies.
    ''' </summary>
    Private Const LEFTHIDINGSPOT As Single = 1192
    Private Const LEFTWALL As Single = 800
    Private Const RIGHTWALL As Single = 2000
    Private Const PT1 As Single = 1032
    Private Const PT2 As Single = 1352
    Private Const PT3 As Single = 1432
    Private Const PT4 As Single = 1752
    Private Const RIGHTHIDINGSPOT As Single = 1592
    Private Const MEDIAN As Single = 1392
    ''' <summary>
    ''' With the 0.25 per-frame gravity applied in Move, this start speed rises for about 34 frames
    ''' and roughly 140 units before falling.
    ''' </summary>
    Private Const JUMPSPEED As Single = -8.38
    Private Const HITWAITLENGTH As Integer = 80

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
    End Sub
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return kill
    End Function
    ''' <summary>
    ''' Fills four vertices from vs(CI) to vs(CI + 3) with a 2 by 2 quad at the origin. The u
    ''' coordinates pick one cell of a strip 32 cells wide, so a cell spans 1/32 of the texture.
    ''' Colour -1 sets every ARGB bit, which gives opaque white.
    ''' </summary>
    Public Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Dim SC As Single = 2
        Dim TX As Single

        TX = 0

        ' Cells 0 to 3 are walking left and 4 to 7 walking right, each advancing every 4 frames.
        ' Cell 8 is jumping left and 9 jumping right, and attacked shifts every cell by 20. For
        ' example, internalcounter 37 looking left gives (37 Mod 16) \ 4 = 1, so u runs from 1/32
        ' to 2/32.
        If jumping Then
            If lookleft Then
                TX = 8
            Else
                TX = 9
            End If
            If attacked Then
                TX += 20
            End If
        ElseIf lookleft Then
            TX = (internalcounter Mod 16) \ 4
            If attacked Then
                TX += 20
            End If
        Else
            TX = 4 + (internalcounter Mod 16) \ 4
            If attacked Then
                TX += 20
            End If
        End If

        vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, TX / MYHEIGHT, 0)
        vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, SC, 0, -1, TX / MYHEIGHT, 1)
        vs(CI + 2) = New CustomVertex.PositionColoredTextured(SC, 0, 0, -1, (TX + 1) / MYHEIGHT, 0)
        vs(CI + 3) = New CustomVertex.PositionColoredTextured(SC, SC, 0, -1, (TX + 1) / MYHEIGHT, 1)
    End Sub
    ''' <summary>
    ''' recentlyhit is set before the type check, so even an unmatched shot type makes the boss
    ''' retreat, while the call returns False. Listed types return True. ForceMod costs no HP and
    ''' plays ShotDefend instead of ShotHit. For example, 13 Pearl hits take 150 HP to -6.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        recentlyhit = True
        Select Case BY
            Case ShotTypes.Aquabullet
                HP -= 5
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Corkwheel
                HP -= 2
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.ForceMod
                Q.SonicEvents.Add(SonicEventType.ShotDefend)
                Return True
            Case ShotTypes.Napalm
                HP -= 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Pearl
                HP -= 12
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Plasma
                HP -= 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Rubberet
                HP -= 4
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Screwer
                HP -= 2
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.ShockWave
                HP -= 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Stonebullet
                HP -= 2
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
        End Select
        Return False
    End Function
    ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 104
        End Get
    End Property
    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function
    ''' <summary>
    ''' Called once per frame. The steps run in a fixed order: death check, direction choice, shot
    ''' spawning, horizontal move, then vertical physics. Later steps read the flags the earlier
    ''' ones set.
    ''' </summary>
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        Dim KX As Single
        Dim KY As Single
        ' Once HP reaches zero, this adds a PhaseTwo at (2100, 224) and replaces message slot 0,
        ' then continues the rest of the frame.
        If HP <= 0 Then
            kill = True
            Q.Monsters.Add(New PhaseTwo(2100, 224))
            Q.AutoMessages(0) = New AutoMessage(0, 13)
        End If
        ' While retreating, the boss heads for the hiding spot on its side of MEDIAN and jumps
        ' when it passes the inner jump point. For example, at Left 1300 it goes left, and since
        ' 1300 < 1352 it jumps. From 1300 it needs 27 steps of 4 to reach 1192.
        If recentlyhit Then
            If mr.Left <= MEDIAN Then
                If mr.Left >= LEFTHIDINGSPOT Then
                    goleft = True
                    goright = False
                    lookleft = True
                    If mr.Left < PT2 AndAlso jumping = False Then
                        jumping = True
                        veloc = JUMPSPEED
                    End If
                Else
                    goright = True
                    goleft = False
                    lookleft = False
                    If mr.Left > PT1 AndAlso jumping = False Then
                        jumping = True
                        veloc = JUMPSPEED
                    End If
                End If
            Else
                If mr.Left >= RIGHTHIDINGSPOT Then
                    goleft = True
                    goright = False
                    lookleft = True
                    If mr.Left < PT4 AndAlso jumping = False Then
                        jumping = True
                        veloc = JUMPSPEED
                    End If
                Else
                    goright = True
                    goleft = False
                    lookleft = False
                    If mr.Left > PT3 AndAlso jumping = False Then
                        jumping = True
                        veloc = JUMPSPEED
                    End If
                End If
            End If
            ' Both differences at most 4 means |Left - spot| <= 4. This runs after the direction
            ' choice, so it overrides it and holds the boss still while it waits.
            If mr.Left - LEFTHIDINGSPOT <= 4 AndAlso LEFTHIDINGSPOT - mr.Left <= 4 Then
                goleft = False
                goright = False
                hitwaitingtime += 1
            ElseIf mr.Left - RIGHTHIDINGSPOT <= 4 AndAlso RIGHTHIDINGSPOT - mr.Left <= 4 Then
                goleft = False
                goright = False
                hitwaitingtime += 1
            End If
            ' The wait counts only frames spent at the spot, so 80 such frames end the retreat.
            If hitwaitingtime >= HITWAITLENGTH Then
                recentlyhit = False
                hitwaitingtime = 0
            End If
        Else
            ' Without a recent hit the boss walks the way it faces, and the wall pushback below
            ' flips lookleft so it paces back and forth.
            If lookleft Then
                goleft = True
                goright = False
            Else
                goleft = False
                goright = True
            End If
        End If

        ' At counter 0 the first branch runs first, so petshot is already set when the first
        ' 25-frame negation runs. Multiples of 400 take the first branch and skip the negation. A
        ' remainder of 84 modulo 100 never coincides with a multiple of 25, so the burst runs on
        ' its own schedule.
        If internalcounter Mod 400 = 0 Then
            petshot = Nothing
            ' The bullet starts at the arena wall opposite the facing direction and travels toward
            ' it at MOVESPEED.
            If lookleft Then
                petshot = New Bullet(RIGHTWALL, mr.Y, -MOVESPEED, 0, 0, 0, 400)
                Q.Monsters.Add(petshot)
            Else
                petshot = New Bullet(LEFTWALL, mr.Y, MOVESPEED, 0, 0, 0, 400)
                Q.Monsters.Add(petshot)
            End If
        ElseIf internalcounter Mod 25 = 0 Then
            Q.AddNegation(petshot.Loc.X, petshot.Loc.Y)
        ElseIf internalcounter Mod 100 = 84 Then
            ' Sixteen shots at speed 4 start from the hitbox centre (X + 8, Y + 16), with
            ' directions spaced 22.5 degrees apart. The first four are the axes.
            Q.Monsters.Add(New CustomShot(mr.X + 8, mr.Y + MYWIDTH, 4, 0, 0, 0, 20, 10, New DirectBullet(0, 0, R, 1, 600)))
            Q.Monsters.Add(New CustomShot(mr.X + 8, mr.Y + MYWIDTH, 0, 4, 0, 0, 20, 10, New DirectBullet(0, 0, R, 1, 600)))
            Q.Monsters.Add(New CustomShot(mr.X + 8, mr.Y + MYWIDTH, -4, 0, 0, 0, 20, 10, New DirectBullet(0, 0, R, 1, 600)))
            Q.Monsters.Add(New CustomShot(mr.X + 8, mr.Y + MYWIDTH, 0, -4, 0, 0, 20, 10, New DirectBullet(0, 0, R, 1, 600)))

            ' At 45 degrees KX = KY is about 2.83. Each tuple is the previous one turned 90
            ' degrees, giving the four diagonals.
            KX = Math.Cos(Math.PI / 4) * 4
            KY = Math.Sin(Math.PI / 4) * 4
            Q.Monsters.Add(New CustomShot(mr.X + 8, mr.Y + MYWIDTH, KX, KY, 0, 0, 20, 10, New DirectBullet(0, 0, R, 1, 600)))
            Q.Monsters.Add(New CustomShot(mr.X + 8, mr.Y + MYWIDTH, KY, -KX, 0, 0, 20, 10, New DirectBullet(0, 0, R, 1, 600)))
            Q.Monsters.Add(New CustomShot(mr.X + 8, mr.Y + MYWIDTH, -KX, -KY, 0, 0, 20, 10, New DirectBullet(0, 0, R, 1, 600)))
            Q.Monsters.Add(New CustomShot(mr.X + 8, mr.Y + MYWIDTH, -KY, KX, 0, 0, 20, 10, New DirectBullet(0, 0, R, 1, 600)))

            ' At 22.5 degrees KX is about 3.70 and KY about 1.53. The first four tuples are
            ' 90-degree turns and the last four are their mirror images, filling the remaining
            ' eight directions.
            KX = Math.Cos(Math.PI / 8) * 4
            KY = Math.Sin(Math.PI / 8) * 4
            Q.Monsters.Add(New CustomShot(mr.X + 8, mr.Y + MYWIDTH, KX, KY, 0, 0, 20, 10, New DirectBullet(0, 0, R, 1, 600)))
            Q.Monsters.Add(New CustomShot(mr.X + 8, mr.Y + MYWIDTH, KY, -KX, 0, 0, 20, 10, New DirectBullet(0, 0, R, 1, 600)))
            Q.Monsters.Add(New CustomShot(mr.X + 8, mr.Y + MYWIDTH, -KX, -KY, 0, 0, 20, 10, New DirectBullet(0, 0, R, 1, 600)))
            Q.Monsters.Add(New CustomShot(mr.X + 8, mr.Y + MYWIDTH, -KY, KX, 0, 0, 20, 10, New DirectBullet(0, 0, R, 1, 600)))
            Q.Monsters.Add(New CustomShot(mr.X + 8, mr.Y + MYWIDTH, KX, -KY, 0, 0, 20, 10, New DirectBullet(0, 0, R, 1, 600)))
            Q.Monsters.Add(New CustomShot(mr.X + 8, mr.Y + MYWIDTH, KY, KX, 0, 0, 20, 10, New DirectBullet(0, 0, R, 1, 600)))
            Q.Monsters.Add(New CustomShot(mr.X + 8, mr.Y + MYWIDTH, -KX, KY, 0, 0, 20, 10, New DirectBullet(0, 0, R, 1, 600)))
            Q.Monsters.Add(New CustomShot(mr.X + 8, mr.Y + MYWIDTH, -KY, -KX, 0, 0, 20, 10, New DirectBullet(0, 0, R, 1, 600)))
        End If

        ' Walking off the left edge of the last landing surface while grounded starts a fall with
        ' zero velocity. Any overlap with a wall, extra wall or crate snaps the boss to that
        ' obstacle's right side and turns it around.
        If goleft Then
            mr.Offset(-MOVESPEED, 0)
            If mr.Right < le AndAlso jumping = False Then
                jumping = True
                veloc = 0
            End If
            For Each w As RectangleF In Q.Walls
                If mr.IntersectsWith(w) Then
                    mr.Offset(w.Right - mr.Left, 0)
                    lookleft = False
                End If
            Next
            For Each w As RectangleF In Q.Extrawalls
                If mr.IntersectsWith(w) Then
                    mr.Offset(w.Right - mr.Left, 0)
                    lookleft = False
                End If
            Next
            For Each w As RectangleF In Q.Crates
                If mr.IntersectsWith(w) Then
                    mr.Offset(w.Right - mr.Left, 0)
                    lookleft = False
                End If
            Next
        End If
        ' With re still at its initial 0, the first rightward step starts a fall that lasts until
        ' a landing sets le and re.
        If goright Then
            mr.Offset(MOVESPEED, 0)
            If mr.Left > re AndAlso jumping = False Then
                jumping = True
                veloc = 0
            End If
            For Each w As RectangleF In Q.Walls
                If mr.IntersectsWith(w) Then
                    mr.Offset(w.Left - mr.Right, 0)
                    lookleft = True
                End If
            Next
            For Each w As RectangleF In Q.Extrawalls
                If mr.IntersectsWith(w) Then
                    mr.Offset(w.Left - mr.Right, 0)
                    lookleft = True
                End If
            Next
            For Each w As RectangleF In Q.Crates
                If mr.IntersectsWith(w) Then
                    mr.Offset(w.Left - mr.Right, 0)
                    lookleft = True
                End If
            Next
        End If
        ' Gravity is 0.25 per frame. The displacement uses the velocity plus one gravity step, and
        ' only then is the velocity raised.
        If jumping Then
            mr.Offset(0, veloc + (1 / 2 / 2))
            veloc += CType((1 / 2 / 2), Single)

            ' ALERT - there was a glitch where
            ' the Top of mr ended up being diminutively negative
            mr.Y = CSng(Math.Round(mr.Top * 1000, 0)) / 1000

            ' Platform landing uses a 0.375 tolerance. A landing snaps the bottom to the platform
            ' top and records its edges for the ledge checks.
            Dim SR As AutoSuiteReturn = LevelSuite.PlatformJump(Q.Platforms, mr, veloc, (3 / 2 / 2 / 2))
            If SR.RetState > SuiteReturnType.NoReturn Then
                If SR.RetState = SuiteReturnType.Landing Then
                    jumping = False
                    le = SR.IncValue.Left
                    re = SR.IncValue.Right
                    mr.Offset(0, SR.IncValue.Top - mr.Bottom)
                End If
            End If
            ' The last argument is the comparison jumping = False, so True is passed once an
            ' earlier check has landed the boss this frame. The four surface lists are checked in
            ' turn against the already adjusted hitbox. Crush drops the boss 0.6 below the
            ' obstacle and keeps it falling. HeadBanger puts the top at the obstacle's bottom and
            ' stops upward motion.
            SR = LevelSuite.WallJump(Q.Walls, mr, veloc, jumping = False)
            If SR.RetState > SuiteReturnType.NoReturn Then
                If SR.RetState = SuiteReturnType.Crush Then
                    jumping = True
                    mr.Offset(0, SR.IncValue.Bottom - mr.Top + 0.6F)
                    veloc = 0
                ElseIf SR.RetState = SuiteReturnType.Landing Then
                    jumping = False
                    le = SR.IncValue.Left
                    re = SR.IncValue.Right
                    mr.Offset(0, SR.IncValue.Top - mr.Bottom)
                ElseIf SR.RetState = SuiteReturnType.HeadBanger Then
                    mr.Offset(0, SR.IncValue.Bottom - mr.Top)
                    veloc = 0
                End If
            End If
            SR = LevelSuite.WallJump(Q.Extrawalls, mr, veloc, jumping = False)
            If SR.RetState > SuiteReturnType.NoReturn Then
                If SR.RetState = SuiteReturnType.Crush Then
                    jumping = True
                    mr.Offset(0, SR.IncValue.Bottom - mr.Top + 0.6F)
                    veloc = 0
                ElseIf SR.RetState = SuiteReturnType.Landing Then
                    jumping = False
                    le = SR.IncValue.Left
                    re = SR.IncValue.Right
                    mr.Offset(0, SR.IncValue.Top - mr.Bottom)
                ElseIf SR.RetState = SuiteReturnType.HeadBanger Then
                    mr.Offset(0, SR.IncValue.Bottom - mr.Top)
                    veloc = 0
                End If
            End If
            SR = LevelSuite.WallJump(Q.Groundwalls, mr, veloc, jumping = False)
            If SR.RetState > SuiteReturnType.NoReturn Then
                If SR.RetState = SuiteReturnType.Crush Then
                    jumping = True
                    mr.Offset(0, SR.IncValue.Bottom - mr.Top + 0.6F)
                    veloc = 0
                ElseIf SR.RetState = SuiteReturnType.Landing Then
                    jumping = False
                    le = SR.IncValue.Left
                    re = SR.IncValue.Right
                    mr.Offset(0, SR.IncValue.Top - mr.Bottom)
                ElseIf SR.RetState = SuiteReturnType.HeadBanger Then
                    mr.Offset(0, SR.IncValue.Bottom - mr.Top)
                    veloc = 0
                End If
            End If
            SR = LevelSuite.WallJump(Q.Crates, mr, veloc, jumping = False)
            If SR.RetState > SuiteReturnType.NoReturn Then
                If SR.RetState = SuiteReturnType.Crush Then
                    jumping = True
                    mr.Offset(0, SR.IncValue.Bottom - mr.Top + 0.6F)
                    veloc = 0
                ElseIf SR.RetState = SuiteReturnType.Landing Then
                    jumping = False
                    le = SR.IncValue.Left
                    re = SR.IncValue.Right
                    mr.Offset(0, SR.IncValue.Top - mr.Bottom)
                ElseIf SR.RetState = SuiteReturnType.HeadBanger Then
                    mr.Offset(0, SR.IncValue.Bottom - mr.Top)
                    veloc = 0
                End If
            End If
        End If

        ' Advanced after all timing checks, so the schedule above sees counter values starting at
        ' 0.
        internalcounter += 1
    End Sub
    ReadOnly Property Position() As Vector3 Implements IMonster.Position
        Get
            ' Reports the hitbox's top-left corner, with z fixed at 0.
            Position = New Vector3(mr.X, mr.Y, 0)
        End Get
    End Property
    ReadOnly Property Rect() As RectangleF Implements IMonster.Rect
        Get
            ' RectangleF is a structure, so callers receive a copy and cannot move the hitbox
            ' through this property.
            Return mr
        End Get
    End Property
    ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property
End Class
End Namespace
