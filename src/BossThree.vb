' A boss enemy that joins the level's monster list through IMonster. Each call to Move runs a
' small state machine, steps the boss sideways, applies gravity and resolves collisions against
' walls, extra walls, crates and platforms, then advances a shared frame counter. That counter
' sets the timing of every state and the walk frame that Draw picks. Move calls Attack at set
' counter values; Attack picks one of four patterns for the current state at random and adds
' projectiles to Q.Monsters. Harm lowers HP by an amount chosen from the shot type, and Dead
' reports when HP has dropped to zero or below.
Namespace Project3
Public Class BossThree
    Implements IMonster

    ''' <summary>
    ''' Collision box of the boss, 16 wide and 32 tall, with its top-left corner as the position.
    ''' Every move offsets it, and Rect, Position and IntersectsWith read it.
    ''' </summary>
    Dim mr As RectangleF
    Dim Ri As New Random
    ''' <summary>
    ''' Frame counter, raised by one at the end of every Move and set to 0 on each state change.
    ''' Draw also reads it to pick the walk frame.
    ''' </summary>
    Dim internalcounter As Integer = 0
    ''' <summary>
    ''' Starting health. Dead reports true once it is 0 or less; for example, two Pearl hits (100
    ''' each) take it from 200 to 0.
    ''' </summary>
    Public HP As Integer = 200
    ''' <summary>
    ''' The movement flags persist between calls. Only the attack states set them, and each attack
    ''' state clears them when it hands back to Waiting.
    ''' </summary>
    Dim goleft As Boolean
    Dim goright As Boolean
    Dim jumping As Boolean
    Dim lookleft As Boolean
    ''' <summary>
    ''' Cleared at the start of every Move and set by Attack, so it is true only for a frame in
    ''' which an attack fired. Draw reads it to pick the attack sprite.
    ''' </summary>
    Dim attacked As Boolean
    ''' <summary>
    ''' Vertical velocity, negative upward. GRAVITY is added to it on every airborne Move.
    ''' </summary>
    Dim veloc As Single
    ''' <summary>
    ''' le and re are the left and right edges of the last surface landed on. Both start at 0, so
    ''' walking right while grounded before any landing starts a fall at once, because mr.Left &gt;
    ''' 0.
    ''' </summary>
    Dim le As Single
    Dim re As Single
    Dim state As Mystates = Mystates.Waiting
    Dim atk As AtkSetThree
    ''' <summary>
    ''' With GRAVITY 0.38, the per-frame step is -8.38 + k*0.38 on airborne frame k. It stays
    ''' negative through k = 22, so a jump rises about 88 units over 22 frames before it starts to
    ''' fall.
    ''' </summary>
    Private Const JUMPSPEED As Single = -8.38
    ''' <summary>
    ''' Horizontal step per Move. Draw also uses it as the side length of its quad.
    ''' </summary>
    Private Const MOVESPEED As Single = 2.0F
    Private Const GRAVITY As Single = 0.38
    Private Const MYWIDTH As Single = 16
    Private Const MYHEIGHT As Single = 32
    ''' <summary>
    ''' Offsets from the top-left corner to the centre, (8, 16), where most projectiles spawn.
    ''' </summary>
    Private Const HALFWIDTH As Single = MYWIDTH / 2
    Private Const HALFHEIGHT As Single = MYHEIGHT / 2
    ''' <summary>
    ''' X and Y give the top-left corner of the collision box.
    ''' </summary>
    Sub New(ByVal X As Single, ByVal Y As Single)
        mr = New RectangleF(X, Y, MYWIDTH, MYHEIGHT)
    End Sub
    ''' <summary>
    ''' Waiting is an idle state that picks one of the other three. Each of those three owns four
    ''' entries of AtkSetThree.
    ''' </summary>
    Private Enum Mystates
        Waiting
        JumpingAttack
        RushAttack
        PatientAttack
    End Enum
    ''' <summary>
    ''' Twelve patterns, in three groups of four; Attack chooses the group from the current state.
    ''' </summary>
    Private Enum AtkSetThree
        SpreadShot
        AdjacentShots
        ReverseCharge
        SlowWheel
        FourLine
        VertigoBomb
        RopeFigure
        SixteenShot
        CWStar
        CCWStar
        RisingAttack
        Gutsy
    End Enum

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return HP <= 0
    End Function

    ''' <summary>
    ''' Writes one four-vertex quad into vs at CI through CI+3 in the caller's buffer. t picks a
    ''' column of a sprite strip; U runs from t/32 to (t+1)/32, so the strip holds 32 columns.
    ''' Columns are 0–3 for walking left, 4–7 for walking right, 8 and 9 for jumping left and right,
    ''' plus 20 on an attack frame. The colour -1 sets every bit of the packed ARGB value.
    ''' </summary>
    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw

        ' The quad spans 0..s on both X and Y, that is 0..2, at local coordinates.
        Dim s As Single = MOVESPEED

        Dim t As Single = 0

        If jumping Then 'if the character is jumping
            If lookleft Then
                t = 8
            Else
                t = 9
            End If
            If attacked Then
                t += 20
            End If
        Else
            If lookleft Then
                ' The frame changes every 4 counter ticks and cycles through 4 frames. For
                ' example, counter 13 gives 13\4 = 3 and 3 Mod 4 = 3, so facing right this yields
                ' t = 7 and U from 7/32 to 8/32.
                t = ((internalcounter \ 4) Mod 4)
                If attacked Then t += 20
            Else
                t = 4 + ((internalcounter \ 4) Mod 4)
                If attacked Then t += 20
            End If
        End If

        vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, t / MYHEIGHT, 0.0F)
        vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, s, 0, -1, t / MYHEIGHT, 1.0F)
        vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(s, 0, 0, -1, (t + 1) / MYHEIGHT, 0.0F)
        vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(s, s, 0, -1, (t + 1) / MYHEIGHT, 1.0F)

    End Sub

    ''' <summary>
    ''' Always returns True. A shot type not listed takes no HP but still queues the hit sound
    ''' event. For example, Corkwheel at 10 per hit needs 20 hits to take the boss from 200 to 0.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm

        If BY = ShotTypes.ShockWave Then
            HP -= 1
        ElseIf BY = ShotTypes.Aquabullet Then
            HP -= 1
        ElseIf BY = ShotTypes.Plasma Then
            HP -= 1
        ElseIf BY = ShotTypes.Rubberet Then
            HP -= 4
        ElseIf BY = ShotTypes.Napalm Then
            HP -= 2
        ElseIf BY = ShotTypes.Screwer Then
            HP -= 2
        ElseIf BY = ShotTypes.Corkwheel Then
            HP -= 10
        ElseIf BY = ShotTypes.ForceMod Then
            HP -= 4
        ElseIf BY = ShotTypes.Stonebullet Then
            HP -= 1
        ElseIf BY = ShotTypes.Pearl Then
            HP -= 100
        End If
        ' Queued on every call, whatever the shot type.
        Q.SonicEvents.Add(SonicEventType.ShotHit)

        Return True

    End Function

    ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 52
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        ' Tests against the live collision box, so the result reflects the position after the last
        ' Move.
        Return mr.IntersectsWith(R)
    End Function

    ''' <summary>
    ''' R is the rectangle passed into Move; FourLine and RopeFigure hand it to their DirectBullets.
    ''' mi is uniform over 0–3, so each pattern in the state's group has a one-in-four chance. A
    ''' call made while Waiting would keep the previous atk, but Move only calls this from the three
    ''' attack states.
    ''' </summary>
    Sub Attack(ByVal R As RectangleF, ByVal Q As LevelSuite)
        Dim mi As Integer = Ri.Next(4)
        If state = Mystates.RushAttack Then
            If mi = 0 Then
                atk = AtkSetThree.AdjacentShots
            ElseIf mi = 1 Then
                atk = AtkSetThree.SlowWheel
            ElseIf mi = 2 Then
                atk = AtkSetThree.SpreadShot
            ElseIf mi = 3 Then
                atk = AtkSetThree.ReverseCharge
            End If
        ElseIf state = Mystates.JumpingAttack Then
            If mi = 0 Then
                atk = AtkSetThree.FourLine
            ElseIf mi = 1 Then
                atk = AtkSetThree.VertigoBomb
            ElseIf mi = 2 Then
                atk = AtkSetThree.SixteenShot
            ElseIf mi = 3 Then
                atk = AtkSetThree.RopeFigure
            End If
        ElseIf state = Mystates.PatientAttack Then
            If mi = 0 Then
                atk = AtkSetThree.CWStar
            ElseIf mi = 1 Then
                atk = AtkSetThree.CCWStar
            ElseIf mi = 2 Then
                atk = AtkSetThree.RisingAttack
            ElseIf mi = 3 Then
                atk = AtkSetThree.Gutsy
            End If
        End If


        ' Declared outside the Select because only SixteenShot fills them, and it reuses them for
        ' two rings.
        Dim a As Single, b As Single
        Select Case atk
            Case AtkSetThree.AdjacentShots
                Dim X As Single = mr.X + HALFWIDTH
                Dim Y As Single = mr.Y + HALFHEIGHT
                ' Left and right volleys differ only in the sign of the first numeric pair,
                ' mirroring the pattern to the facing side.
                If lookleft Then
                    Q.Monsters.Add(New Bullet(X, Y, -5, -2, 0, 0, 200))
                    Q.Monsters.Add(New Bullet(X, Y, -5, 2, 0, 0, 200))
                Else
                    Q.Monsters.Add(New Bullet(X, Y, 5, -2, 0, 0, 200))
                    Q.Monsters.Add(New Bullet(X, Y, 5, 2, 0, 0, 200))
                End If
            Case AtkSetThree.CWStar
                ' Each Screwer starts one quarter turn from the previous one. The CW and CCW
                ' groups differ only in the sign pattern of their last two numbers.
                Q.Monsters.Add(New Screwer(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 4, 0, -0.2, 0.1, 150))
                Q.Monsters.Add(New Screwer(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 0, 4, -0.1, -0.2, 150))
                Q.Monsters.Add(New Screwer(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -4, 0, 0.2, -0.1, 150))
                Q.Monsters.Add(New Screwer(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 0, -4, 0.1, 0.2, 150))
            Case AtkSetThree.CCWStar
                Q.Monsters.Add(New Screwer(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 4, 0, -0.2, -0.1, 150))
                Q.Monsters.Add(New Screwer(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 0, 4, 0.1, -0.2, 150))
                Q.Monsters.Add(New Screwer(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -4, 0, 0.2, 0.1, 150))
                Q.Monsters.Add(New Screwer(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 0, -4, -0.1, 0.2, 150))
            Case AtkSetThree.FourLine
                ' Four DirectBullets from the same point, all given R. The fourth argument doubles
                ' while the last argument halves: 1.5×240, 3×120, 4.5×80 and 6×60 all give 360.
                Q.Monsters.Add(New DirectBullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, R, 1.5, 240))
                Q.Monsters.Add(New DirectBullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, R, 3, 120))
                Q.Monsters.Add(New DirectBullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, R, 4.5, 80))
                Q.Monsters.Add(New DirectBullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, R, 6, 60))
            Case AtkSetThree.Gutsy
                ' Passes le and re, the edges of the surface last landed on, plus True for one
                ' ball and False for the other.
                Q.Monsters.Add(New CasukeBall(mr.X, mr.Y, le, re, True, 3))
                Q.Monsters.Add(New CasukeBall(mr.X, mr.Y, le, re, False, 3))
            Case AtkSetThree.ReverseCharge
                If lookleft Then
                    Q.Monsters.Add(New Aquabullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 2, 0, -0.2, 0, 240))
                Else
                    Q.Monsters.Add(New Aquabullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -2, 0, 0.2, 0, 240))
                End If
            Case AtkSetThree.RisingAttack
                ' Eight CustomShots, with first numbers ±1 to ±4 and second number 1. Each wraps a
                ' Bullet built at (0, 0) with a fixed (0, -3) pair.
                Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 1, 1, 0, 0, 60, 2, New Bullet(0, 0, 0, -3, 0, 0, 150)))
                Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 2, 1, 0, 0, 60, 2, New Bullet(0, 0, 0, -3, 0, 0, 150)))
                Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 3, 1, 0, 0, 60, 2, New Bullet(0, 0, 0, -3, 0, 0, 150)))
                Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 4, 1, 0, 0, 60, 2, New Bullet(0, 0, 0, -3, 0, 0, 150)))
                Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -1, 1, 0, 0, 60, 2, New Bullet(0, 0, 0, -3, 0, 0, 150)))
                Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -2, 1, 0, 0, 60, 2, New Bullet(0, 0, 0, -3, 0, 0, 150)))
                Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -3, 1, 0, 0, 60, 2, New Bullet(0, 0, 0, -3, 0, 0, 150)))
                Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -4, 1, 0, 0, 60, 2, New Bullet(0, 0, 0, -3, 0, 0, 150)))
            Case AtkSetThree.RopeFigure
                ' Eight CustomShots whose first pairs step around the eight directions, while the
                ' second-to-last value rises 20, 24 … 48. Each wraps a DirectBullet aimed with R.
                Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 2, 0, 0, 0, 20, 20, New DirectBullet(0, 0, R, 3, 150)))
                Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 2, 2, 0, 0, 20, 24, New DirectBullet(0, 0, R, 3, 150)))
                Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 0, 2, 0, 0, 20, 28, New DirectBullet(0, 0, R, 3, 150)))
                Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -2, 2, 0, 0, 20, 32, New DirectBullet(0, 0, R, 3, 150)))
                Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -2, 0, 0, 0, 20, 36, New DirectBullet(0, 0, R, 3, 150)))
                Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -2, -2, 0, 0, 20, 40, New DirectBullet(0, 0, R, 3, 150)))
                Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 0, -2, 0, 0, 20, 44, New DirectBullet(0, 0, R, 3, 150)))
                Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 2, -2, 0, 0, 20, 48, New DirectBullet(0, 0, R, 3, 150)))
            Case AtkSetThree.SixteenShot
                Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 4, 0, 0, 0, 180))
                Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 0, 4, 0, 0, 180))
                Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -4, 0, 0, 0, 180))
                Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 0, -4, 0, 0, 180))
                ' At π/4, a = b ≈ 2.83; at π/8, a ≈ 3.70 and b ≈ 1.53. Together with the four axis
                ' pairs, all sixteen (x, y) pairs have length 4 and lie 22.5 degrees apart.
                a = Convert.ToSingle(4 * Math.Cos(Math.PI / 4))
                b = Convert.ToSingle(4 * Math.Sin(Math.PI / 4))
                Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, a, b, 0, 0, 180))
                Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, b, -a, 0, 0, 180))
                Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -a, -b, 0, 0, 180))
                Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -b, a, 0, 0, 180))
                a = Convert.ToSingle(4 * Math.Cos(Math.PI / 8))
                b = Convert.ToSingle(4 * Math.Sin(Math.PI / 8))
                Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, a, b, 0, 0, 180))
                Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, b, -a, 0, 0, 180))
                Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -a, -b, 0, 0, 180))
                Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -b, a, 0, 0, 180))
                Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, a, -b, 0, 0, 180))
                Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, b, a, 0, 0, 180))
                Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -a, b, 0, 0, 180))
                Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -b, -a, 0, 0, 180))
            Case AtkSetThree.SlowWheel
                If lookleft Then
                    Q.Monsters.Add(New Corkwheel(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -1, -6, 0, 0.5, 320))
                Else
                    Q.Monsters.Add(New Corkwheel(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 1, -6, 0, 0.5, 320))
                End If
            Case AtkSetThree.SpreadShot
                If lookleft Then
                    Q.Monsters.Add(New Aquabullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -5, -4, 0, 0, 200))
                    Q.Monsters.Add(New Aquabullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -5, 4, 0, 0, 200))
                    Q.Monsters.Add(New Aquabullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -5, 0, 0, 0, 200))
                Else
                    Q.Monsters.Add(New Aquabullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 5, -4, 0, 0, 200))
                    Q.Monsters.Add(New Aquabullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 5, 4, 0, 0, 200))
                    Q.Monsters.Add(New Aquabullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 5, 0, 0, 0, 200))
                End If
            Case AtkSetThree.VertigoBomb
                Q.Monsters.Add(New Napalm(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 0, -3, 0, 0.05, 200))
        End Select
        ' Makes Draw shift to the attack column (+20) for this frame only, since Move clears the
        ' flag first thing on its next call.
        attacked = True

    End Sub

    ''' <summary>
    ''' Runs the current state's logic first and then the horizontal step, the vertical step and the
    ''' counter increment. State code can therefore start a jump or change direction that takes
    ''' effect in the same call.
    ''' </summary>
    Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        attacked = False
        Select Case state
            Case Mystates.Waiting
                ' Waiting lasts until the counter equals 80. Ri.Next(5) yields 0–4: 0 or 4 means
                ' rush, 1 or 3 means jumping, each with two in five odds, and 2 means patient,
                ' with one in five. Patient keeps the old facing, while the other two turn toward
                ' R.
                If internalcounter = 80 Then
                    internalcounter = 0
                    Dim t As Integer = Ri.Next(5)
                    If t = 0 OrElse t = 4 Then
                        state = Mystates.RushAttack
                        lookleft = R.X < mr.X
                    ElseIf t = 1 OrElse t = 3 Then
                        state = Mystates.JumpingAttack
                        lookleft = R.X < mr.X
                    ElseIf t = 2 Then
                        state = Mystates.PatientAttack
                    End If
                End If
            Case Mystates.RushAttack
                ' goleft and goright are recomputed from lookleft on each call. A wall push that
                ' flips lookleft therefore reverses the rush on the next frame.
                If lookleft Then
                    goleft = True
                    goright = False
                    ' Reaching this 40-wide X window while standing sets veloc to JUMPSPEED once,
                    ' so the boss makes a single jump.
                    If mr.X >= 1040 AndAlso mr.X <= 1080 AndAlso Not jumping Then
                        jumping = True
                        veloc = JUMPSPEED
                    End If
                Else
                    goright = True
                    goleft = False
                    ' Mirror of the left-moving window, for a rush to the right.
                    If mr.X >= 920 AndAlso mr.X <= 960 AndAlso Not jumping Then
                        jumping = True
                        veloc = JUMPSPEED
                    End If
                End If
                ' The counter enters at 1 and attacks fire when Counter Mod 80 = 40, at 40, 120,
                ' 200, 280, 360 and 440. That gives six volleys before the state ends at 480.
                If internalcounter >= 480 Then
                    state = Mystates.Waiting
                    internalcounter = 0
                    goleft = False
                    goright = False
                ElseIf internalcounter Mod 80 = 40 Then
                    Attack(R, Q)
                End If
            Case Mystates.JumpingAttack
                ' Runs in 50-tick cycles: jump at 1, fire at 24, then drift toward the facing side
                ' from 25 to 49. That makes ten jumps and ten volleys before 480. The drift flags
                ' are not cleared between cycles, so drift from one cycle carries into the start
                ' of the next.
                If internalcounter >= 480 Then
                    state = Mystates.Waiting
                    internalcounter = 0
                    goleft = False
                    goright = False
                ElseIf internalcounter Mod 50 = 1 Then
                    jumping = True
                    veloc = JUMPSPEED
                    lookleft = R.X < mr.X
                ElseIf internalcounter Mod 50 = 24 Then
                    ' Tick 24 is the 24th airborne frame; the upward steps end after frame 22, so
                    ' the volley fires right around the top of the jump.
                    Attack(R, Q)
                ElseIf internalcounter Mod 50 >= 25 Then
                    If lookleft Then
                        goleft = True
                        goright = False
                    Else
                        goleft = False
                        goright = True
                    End If

                End If
            Case Mystates.PatientAttack
                ' Fires only while the boss is grounded and the monster list holds more than one
                ' entry. It then jumps at once, so it fires one volley per landing. On level
                ' ground a jump lasts about 44 calls, so the 200-tick window fits roughly four or
                ' five volleys.
                If Q.Monsters.Count > 1 Then
                    If Not jumping Then
                        Attack(R, Q)
                        jumping = True
                        veloc = JUMPSPEED
                    End If
                End If
                If internalcounter >= 200 Then
                    state = Mystates.Waiting
                    internalcounter = 0
                    goleft = False
                    goright = False
                End If

        End Select
        Dim r2 As RectangleF

        If goleft Then
            ' After the step, each overlapping rectangle pushes the box so its left edge meets the
            ' rectangle's right edge. The passes over Walls, Extrawalls and Crates run in order,
            ' and each sees the box as the previous pass left it.
            mr.Offset(-MOVESPEED, 0)
            ' Once the whole box has passed the left edge of the last surface while grounded, a
            ' fall starts from rest (veloc 0).
            If mr.Right < le AndAlso Not jumping Then
                jumping = True
                veloc = 0
            End If
            For Each r2 In Q.Walls
                If mr.IntersectsWith(r2) Then
                    mr.Offset(r2.Right - mr.Left, 0)
                    lookleft = False
                End If
            Next
            For Each r2 In Q.Extrawalls
                If mr.IntersectsWith(r2) Then
                    mr.Offset(r2.Right - mr.Left, 0)
                    lookleft = False
                End If
            Next
            For Each r2 In Q.Crates
                If mr.IntersectsWith(r2) Then
                    mr.Offset(r2.Right - mr.Left, 0)
                    lookleft = False
                End If
            Next
        End If

        If goright Then
            mr.Offset(MOVESPEED, 0)
            ' Same ledge test on the right: the fall starts once the box's left edge is past re.
            If mr.Left > re AndAlso Not jumping Then
                jumping = True
                veloc = 0
            End If

            For Each r2 In Q.Walls
                If mr.IntersectsWith(r2) Then
                    ' Pushes the right edge back to the rectangle's left edge and faces the boss
                    ' left.
                    mr.Offset(r2.Left - mr.Right, 0)
                    lookleft = True
                End If
            Next
            For Each r2 In Q.Extrawalls
                If mr.IntersectsWith(r2) Then
                    mr.Offset(r2.Left - mr.Right, 0)
                    lookleft = True
                End If
            Next
            For Each r2 In Q.Crates
                If mr.IntersectsWith(r2) Then
                    mr.Offset(r2.Left - mr.Right, 0)
                    lookleft = True
                End If
            Next
        End If

        If jumping Then
            ' Steps by the velocity after this frame's gravity has been added, then stores that
            ' velocity. For example, the first frame of a jump moves -8.38 + 0.38 = -8.00.
            mr.Offset(0, veloc + GRAVITY) 'fall down...
            veloc += GRAVITY
            ' Keeps the top to three decimal places; for example, 100.12345 becomes 100.123.
            mr.Y = Convert.ToSingle(Math.Round(mr.Top * 1000, 0)) / 1000
            ' On Landing, the returned rectangle's left and right edges become le and re for ledge
            ' checks, and the box's bottom is set to its top.
            Dim RVJ As AutoSuiteReturn = LevelSuite.PlatformJump(Q.Platforms, mr, veloc, 0.57)
            If RVJ.RetState > 0 Then
                If RVJ.RetState = SuiteReturnType.Landing Then
                    jumping = False
                    le = RVJ.IncValue.Left
                    re = RVJ.IncValue.Right
                    mr.Offset(0, RVJ.IncValue.Top - mr.Bottom)
                End If
            End If
            ' Not jumping tells WallJump whether an earlier pass in this call has already landed
            ' the box. On Crush, the box goes 0.6 below the rectangle's bottom and falls from
            ' rest. On HeadBanger, it is placed flush below and stays airborne with veloc 0.
            ' Extrawalls and crates then get the same handling in turn.
            RVJ = LevelSuite.WallJump(Q.Walls, mr, veloc, Not jumping)
            If RVJ.RetState > 0 Then
                If RVJ.RetState = SuiteReturnType.Crush Then
                    jumping = True
                    mr.Offset(0, RVJ.IncValue.Bottom - mr.Top + 0.6)
                    veloc = 0
                ElseIf RVJ.RetState = SuiteReturnType.Landing Then
                    jumping = False
                    le = RVJ.IncValue.Left
                    re = RVJ.IncValue.Right
                    mr.Offset(0, RVJ.IncValue.Top - mr.Bottom)
                ElseIf RVJ.RetState = SuiteReturnType.HeadBanger Then
                    mr.Offset(0, RVJ.IncValue.Bottom - mr.Top)
                    veloc = 0
                End If
            End If
            RVJ = LevelSuite.WallJump(Q.Extrawalls, mr, veloc, Not jumping)
            If RVJ.RetState > 0 Then
                If RVJ.RetState = SuiteReturnType.Crush Then
                    jumping = True
                    mr.Offset(0, RVJ.IncValue.Bottom - mr.Top + 0.6)
                    veloc = 0
                ElseIf RVJ.RetState = SuiteReturnType.Landing Then
                    jumping = False
                    le = RVJ.IncValue.Left
                    re = RVJ.IncValue.Right
                    mr.Offset(0, RVJ.IncValue.Top - mr.Bottom)
                ElseIf RVJ.RetState = SuiteReturnType.HeadBanger Then
                    mr.Offset(0, RVJ.IncValue.Bottom - mr.Top)
                    veloc = 0
                End If
            End If
            RVJ = LevelSuite.WallJump(Q.Crates, mr, veloc, Not jumping)
            If RVJ.RetState > 0 Then
                If RVJ.RetState = SuiteReturnType.Crush Then
                    jumping = True
                    mr.Offset(0, RVJ.IncValue.Bottom - mr.Top + 0.6)
                    veloc = 0
                ElseIf RVJ.RetState = SuiteReturnType.Landing Then
                    jumping = False
                    le = RVJ.IncValue.Left
                    re = RVJ.IncValue.Right
                    mr.Offset(0, RVJ.IncValue.Top - mr.Bottom)
                ElseIf RVJ.RetState = SuiteReturnType.HeadBanger Then
                    mr.Offset(0, RVJ.IncValue.Bottom - mr.Top)
                    veloc = 0
                End If
            End If
        End If

        ' A state change sets the counter to 0 and this line makes it 1, so the new state's first
        ' call sees 1. That is why JumpingAttack jumps on its very first call (1 Mod 50 = 1).
        internalcounter += 1
    End Sub

    ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            ' Top-left corner of the collision box, with Z fixed at 0.
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            ' RectangleF is a structure, so callers get a copy and cannot move the boss through
            ' it.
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
