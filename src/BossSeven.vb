' Drives one boss enemy through a fixed rotation of timed attack patterns, plus its sprite, damage
' handling and platform physics. Each game tick the level calls Move, which advances
' internalcounter, fires whatever the current pattern schedules at that exact count, and then
' moves the box horizontally and under gravity against the level's walls, platforms and crates.
' Patterns hand off to one another by resetting the counter and changing atk; some hand-offs test
' HP, so the deeper patterns only join the rotation as Harm wears HP down. Draw reads the same
' counter and flags to pick an animation frame.
Namespace Project3
Public Class BossSeven
    Implements IMonster
    ''' <summary>
    ''' Position and hit box in one rectangle, 16 wide by 32 tall with X/Y at its top-left corner;
    ''' every spawn offset, collision test and the Position and Rect properties read from it.
    ''' </summary>
    Private mr As New System.Drawing.RectangleF(0, 0, MYWIDTH, MYHEIGHT)
    ''' <summary>
    ''' Public and writable, so outside code can change it directly; Dead reports true once it
    ''' reaches zero or below, and the phase checks in Move compare it against multiples of PHASEHP.
    ''' </summary>
    Public HP As Integer = MAXHP
    ''' <summary>
    ''' Tick count within the current attack pattern; Move adds one before it tests anything and
    ''' each pattern sets it back to 0 when it hands off, so every schedule in Move is measured from
    ''' the start of its own pattern.
    ''' </summary>
    Private internalcounter As Integer
    ''' <summary>
    ''' Supplied by the constructor and shared with the Faruno spawns and with the Plasma spread in
    ''' TornadoBlow.
    ''' </summary>
    Private Ri As System.Random
    ''' <summary>
    ''' Horizontal drive flags; only the Abhorration pattern sets them, and Move shifts the box 4
    ''' units per tick while one is set.
    ''' </summary>
    Private goleft As Boolean
    Private goright As Boolean
    ''' <summary>
    ''' True while airborne; only then does Move apply gravity and look for a landing, so a boss
    ''' that never jumps stays at its spawn height.
    ''' </summary>
    Private jumping As Boolean
    ''' <summary>
    ''' Facing used by Draw; collision with an obstacle flips it, and Abhorration sets it back to
    ''' True when its walk ends.
    ''' </summary>
    Private lookleft As Boolean = True
    ''' <summary>
    ''' Adds 20 to the frame column in Draw when set.
    ''' </summary>
    Private attacked As Boolean
    ''' <summary>
    ''' Vertical speed in units per tick, negative meaning upward; it is set to JUMPSPEED on a jump
    ''' and to 0 on a head bump or when the boss walks off a ledge.
    ''' </summary>
    Private veloc As Single
    ''' <summary>
    ''' Left and right edges of the surface the boss last landed on, copied on every landing; they
    ''' hold 0 until the first landing and feed the ledge checks and the Faruno and Ejectent spawns.
    ''' </summary>
    Private le, re As Single
    ''' <summary>
    ''' With GRAVITY at 0.38 the upward speed is used up after 22 ticks (8.38 / 0.38 is about
    ''' 22.05), a rise of about 88 units.
    ''' </summary>
    Private Const JUMPSPEED As Single = -8.38F
    Private Const MOVESPEED As Single = 4
    Private Const GRAVITY As Single = 0.38F
    Private Const MYWIDTH As Single = 16
    Private Const MYHEIGHT As Single = 32
    ''' <summary>
    ''' Half of MYWIDTH; added to X to reach the horizontal centre for spawns.
    ''' </summary>
    Private Const HALFWIDTH As Single = 8
    Private Const HALFHEIGHT As Single = 16
    ''' <summary>
    ''' One quarter of MAXHP (4 × 360 = 1440); Move opens a deeper pattern at 3×, 2× and 1× this
    ''' value, i.e. HP 1080, 720 and 360.
    ''' </summary>
    Private Const PHASEHP As Integer = 360
    Private Const MAXHP As Integer = 1440
    ''' <summary>
    ''' Attack patterns in rotation order; the commented HP bands match the thresholds Move checks
    ''' before entering Twister, Absolute's follow-up and Abhorration.
    ''' </summary>
    Private Enum AtkSetSeven
        PlasticForceField   '1440 ~1080
        CardinalWind        '1080 ~ 720
        Twister             '720 ~ 360
        Absolute            '360 ~ 0
        ''' <summary>
        ''' These four are reached only from the pattern listed before them, never straight from an
        ''' HP check of their own, except DoubleHandBlaster and Abhorration which follow the 720 and
        ''' 360 tests.
        ''' </summary>
        DoubleHandBlaster
        ScrewSeeker
        Abhorration
        TornadoBlow
    End Enum
    ''' <summary>
    ''' Current pattern; a new boss starts with PlasticForceField at counter 0.
    ''' </summary>
    Private atk As AtkSetSeven = AtkSetSeven.PlasticForceField

    ''' <summary>
    ''' Places the top-left corner at (Xo, Yo) and keeps the shared Random; the boss starts
    ''' grounded, so it stays at Yo until Move first makes it jump.
    ''' </summary>
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal RNG As System.Random)
        mr.X = Xo
        mr.Y = Yo
        Ri = RNG
    End Sub
    ''' <summary>
    ''' True at exactly zero as well, so the final 4-point hit from 4 HP counts as a kill.
    ''' </summary>
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return HP <= 0
    End Function
    ''' <summary>
    ''' Writes one textured quad into vs at slots CI to CI+3; the caller owns the array and must
    ''' leave four free slots from CI.
    ''' </summary>
    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' Quad side in local units; the vertices span (0,0) to (2,2), so any placement at mr is
        ' left to whoever uses the buffer.
        Dim Wid As Single = 2   'width of texture on screen
        Dim tx As Single
        tx = 0.0F
        ' Airborne frames ignore the counter: column 8 facing left, 9 facing right.
        If jumping Then
            If lookleft Then
                tx = 8
            Else
                tx = 9
            End If
            If attacked Then tx += 20
        Else
            If lookleft Then
                ' Walking left cycles columns 0-3, changing every 4 ticks; at counter 37, 37 Mod
                ' 16 = 5 and 5 \ 4 = 1, so column 1.
                tx = (internalcounter Mod 16) \ 4
                If attacked Then tx += 20
            Else
                ' Walking right uses columns 4-7 with the same timing; counter 37 gives column 5.
                tx = 4 + (internalcounter Mod 16) \ 4
                If attacked Then tx += 20
            End If
        End If
        ' Texture U spans one column of a 32-column strip, tx/32 to (tx+1)/32; column 5 maps to U
        ' 0.15625-0.1875. V runs 0 to 1 over the full height, and colour -1 sets every ARGB bit.
        vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, tx / MYHEIGHT, 0)
        vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, Wid, 0, -1, tx / MYHEIGHT, 1)
        vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(Wid, 0, 0, -1, (tx + 1) / MYHEIGHT, 0)
        vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(Wid, Wid, 0, -1, (tx + 1) / MYHEIGHT, 1)
    End Sub

    ''' <summary>
    ''' Handles harm communication.
    ''' </summary>
    ''' <param name="Q">The suite.</param>
    ''' <param name="BY">The bullet type used to hit this particular monster.</param>
    ''' <returns>Returns true if the shot didn't pass thru.</returns>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        ' Most shot types cost 4 HP, so 360 such hits take the boss from 1440 to zero; every
        ' branch that deals damage also queues the ShotHit sound.
        If BY = ShotTypes.ShockWave Then
            HP -= 4
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.Aquabullet Then
            HP -= 4
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.Rubberet Then
            HP -= 4
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.Napalm Then
            ' Napalm leaves HP unchanged and returns False, so the caller sees the shot as passing
            ' through and hears ShotThru instead.
            Q.SonicEvents.Add(SonicEventType.ShotThru)
            Return False
        ElseIf BY = ShotTypes.Screwer Then
            ' Screwer hits deal half the usual damage.
            HP -= 2
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.Corkwheel Then
            HP -= 4
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.ForceMod Then
            HP -= 4
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.Stonebullet Then
            HP -= 4
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        Else
            ' Any shot type not listed deals 1 HP and is still treated as a hit.
            HP -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        End If
    End Function
    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 92
        End Get
    End Property
    ''' <summary>
    ''' Tests the caller's rectangle against the box as it stands after the last Move.
    ''' </summary>
    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    ''' <summary>
    ''' R is the rectangle aimed at this tick; being a RectangleF passed ByVal, every spawn that
    ''' takes R gets this tick's copy rather than a live link.
    ''' </summary>
    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' Incrementing first means the first tick of every pattern sees 1, which is why several
        ' schedules start at 1 rather than 0.
        internalcounter += 1
        Select Case atk
            Case AtkSetSeven.PlasticForceField
                ' Each tick matches at most one branch because the counts are exact values; the
                ' spread fires at 30 between the two jumps at 4 and 64.
                If internalcounter = 30 Then
                    ' The aim point is the centre of the target's top edge, measured from the
                    ' boss's top-left corner rather than its centre.
                    Dim V1 As New Microsoft.DirectX.Vector2(R.Left + HALFWIDTH, R.Top)
                    Dim V2 As New Microsoft.DirectX.Vector2(mr.X, mr.Y)
                    Dim Vx As Microsoft.DirectX.Vector2 = Microsoft.DirectX.Vector2.Subtract(V1, V2)
                    ' Distance rounded to whole units; dLen \ 5 is the number of ticks a shot
                    ' moving 5 units per tick (the normalised vector times 5) needs to cover it,
                    ' e.g. 203 units gives 40.
                    Dim dLen As Integer = Convert.ToInt32(Vx.Length)
                    Vx.Normalize()
                    ' Five groups of five carriers share the same path and the same seventh
                    ' argument; the eighth argument steps 1, 6, 11, 16, 21 between groups, and
                    ' each carries a Rubberet whose fourth argument differs.
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 1, New Rubberet(0, 0, 0, -6, 0, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 1, New Rubberet(0, 0, 0, 6, 0, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 1, New Rubberet(0, 0, 0, -2, 0, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 1, New Rubberet(0, 0, 0, 2, 0, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 1, New Rubberet(0, 0, 0, -4, 0, 0, 300)))

                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 6, New Rubberet(0, 0, 0, -6.5, 0, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 6, New Rubberet(0, 0, 0, 6.5, 0, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 6, New Rubberet(0, 0, 0, -2.5, 0, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 6, New Rubberet(0, 0, 0, 2.5, 0, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 6, New Rubberet(0, 0, 0, -4.5, 0, 0, 300)))

                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 11, New Rubberet(0, 0, 0, -5, 0, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 11, New Rubberet(0, 0, 0, 5, 0, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 11, New Rubberet(0, 0, 0, -3, 0, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 11, New Rubberet(0, 0, 0, 3, 0, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 11, New Rubberet(0, 0, 0, -1, 0, 0, 300)))

                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 16, New Rubberet(0, 0, 0, -5.5, 0, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 16, New Rubberet(0, 0, 0, 5.5, 0, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 16, New Rubberet(0, 0, 0, -3.5, 0, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 16, New Rubberet(0, 0, 0, 3.5, 0, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 16, New Rubberet(0, 0, 0, 1, 0, 0, 300)))

                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 21, New Rubberet(0, 0, 0, -6, 0, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 21, New Rubberet(0, 0, 0, 6, 0, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 21, New Rubberet(0, 0, 0, -2, 0, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 21, New Rubberet(0, 0, 0, 2, 0, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 21, New Rubberet(0, 0, 0, 0, 0, 0, 300)))
                ElseIf internalcounter = 4 Then
                    jumping = True
                    veloc = JUMPSPEED
                ElseIf internalcounter = 64 Then
                    jumping = True
                    veloc = JUMPSPEED
                ElseIf internalcounter = 120 Then
                    internalcounter = 0
                    atk = AtkSetSeven.CardinalWind
                End If
            Case AtkSetSeven.CardinalWind
                ' Ten bullets from the centre on tick 1, then homing carriers at 21-81, three
                ' Faruno at 100-140, a DarkFly at 150, and the HP check at 200.
                If internalcounter = 1 Then
                    ' Paired values ±5 to ±1, each with a third argument of minus one hundredth of
                    ' it (5 with -0.05, -3 with 0.03).
                    Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 5, 0, -0.05, 0, 250))
                    Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -5, 0, 0.05, 0, 250))
                    Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 4, 0, -0.04, 0, 250))
                    Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -4, 0, 0.04, 0, 250))
                    Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 3, 0, -0.03, 0, 250))
                    Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -3, 0, 0.03, 0, 250))
                    Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 2, 0, -0.02, 0, 250))
                    Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -2, 0, 0.02, 0, 250))
                    Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 1, 0, -0.01, 0, 250))
                    Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -1, 0, 0.01, 0, 250))
                ElseIf internalcounter = 21 Then
                    ' The carriers start at fixed offsets 160-240 units above the boss and are
                    ' given this tick's R, so they target where the player was when they spawned.
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y - 200, 0, 0, 0, 0, 400, 0, New DirectAcceleratorBullet(0, 0, R, 0.01, 200)))
                ElseIf internalcounter = 41 Then
                    ' Later volleys grow from 4 to 8 carriers and spread further sideways (±20,
                    ' ±40, ±60, ±80).
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y - 180, 0, 0, 0, 0, 380, 0, New DirectAcceleratorBullet(0, 0, R, 0.01, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH - 20, mr.Y - 200, 0, 0, 0, 0, 380, 0, New DirectAcceleratorBullet(0, 0, R, 0.01, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH + 20, mr.Y - 200, 0, 0, 0, 0, 380, 0, New DirectAcceleratorBullet(0, 0, R, 0.01, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y - 220, 0, 0, 0, 0, 380, 0, New DirectAcceleratorBullet(0, 0, R, 0.01, 200)))
                ElseIf internalcounter = 61 Then
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y - 160, 0, 0, 0, 0, 380, 0, New DirectAcceleratorBullet(0, 0, R, 0.01, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH - 20, mr.Y - 220, 0, 0, 0, 0, 380, 0, New DirectAcceleratorBullet(0, 0, R, 0.01, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH + 20, mr.Y - 220, 0, 0, 0, 0, 380, 0, New DirectAcceleratorBullet(0, 0, R, 0.01, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y - 240, 0, 0, 0, 0, 380, 0, New DirectAcceleratorBullet(0, 0, R, 0.01, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH - 40, mr.Y - 200, 0, 0, 0, 0, 380, 0, New DirectAcceleratorBullet(0, 0, R, 0.01, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH - 20, mr.Y - 180, 0, 0, 0, 0, 380, 0, New DirectAcceleratorBullet(0, 0, R, 0.01, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH + 20, mr.Y - 180, 0, 0, 0, 0, 380, 0, New DirectAcceleratorBullet(0, 0, R, 0.01, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH - 40, mr.Y - 200, 0, 0, 0, 0, 380, 0, New DirectAcceleratorBullet(0, 0, R, 0.01, 200)))
                ElseIf internalcounter = 81 Then
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH - 60, mr.Y - 200, 0, 0, 0, 0, 380, 0, New DirectAcceleratorBullet(0, 0, R, 0.01, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH - 40, mr.Y - 220, 0, 0, 0, 0, 380, 0, New DirectAcceleratorBullet(0, 0, R, 0.01, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH + 40, mr.Y - 220, 0, 0, 0, 0, 380, 0, New DirectAcceleratorBullet(0, 0, R, 0.01, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH - 80, mr.Y - 200, 0, 0, 0, 0, 380, 0, New DirectAcceleratorBullet(0, 0, R, 0.01, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH + 40, mr.Y - 180, 0, 0, 0, 0, 380, 0, New DirectAcceleratorBullet(0, 0, R, 0.01, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH + 60, mr.Y - 200, 0, 0, 0, 0, 380, 0, New DirectAcceleratorBullet(0, 0, R, 0.01, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH + 80, mr.Y - 200, 0, 0, 0, 0, 380, 0, New DirectAcceleratorBullet(0, 0, R, 0.01, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH - 40, mr.Y - 180, 0, 0, 0, 0, 380, 0, New DirectAcceleratorBullet(0, 0, R, 0.01, 200)))
                ElseIf internalcounter = 100 Then
                    ' The spawn area starts at le on the boss's bottom edge and spans the last
                    ' landed surface (re - le wide); the second argument is the boss's offset from
                    ' le, converted with Convert.ToInt32's rounding.
                    Q.Monsters.Add(New Faruno(New System.Drawing.RectangleF(le, mr.Bottom, re - le, mr.Bottom + 4), Convert.ToInt32(mr.Left - le), True, Ri))
                ElseIf internalcounter = 120 Then
                    Q.Monsters.Add(New Faruno(New System.Drawing.RectangleF(le, mr.Bottom, re - le, mr.Bottom + 4), Convert.ToInt32(mr.Left - le), True, Ri))
                ElseIf internalcounter = 140 Then
                    Q.Monsters.Add(New Faruno(New System.Drawing.RectangleF(le, mr.Bottom, re - le, mr.Bottom + 4), Convert.ToInt32(mr.Left - le), True, Ri))
                ElseIf internalcounter = 150 Then
                    ' A single DarkFly 200 units above the boss's top-left plus half its width.
                    Q.Monsters.Add(New DarkFly(mr.X + HALFWIDTH, mr.Y - 200))
                ElseIf internalcounter = 200 Then
                    ' First HP gate: at HP 1080 or less the rotation moves on to Twister,
                    ' otherwise it restarts at PlasticForceField; e.g. HP 1100 loops back, HP 1080
                    ' goes on.
                    internalcounter = 0
                    If HP <= PHASEHP * 3 Then
                        atk = AtkSetSeven.Twister
                    Else
                        atk = AtkSetSeven.PlasticForceField
                    End If
                End If
            Case AtkSetSeven.Twister
                ' Two Corkwheels leave in opposite directions at 4 units on tick 10, a
                ' SweepModular follows at 100, three bullets at 120, and Absolute starts at 200
                ' with no HP check.
                If internalcounter = 10 Then
                    Q.Monsters.Add(New Corkwheel(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 4, 0, 0, 0, 500))
                    Q.Monsters.Add(New Corkwheel(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -4, 0, 0, 0, 500))
                ElseIf internalcounter = 100 Then
                    Q.Monsters.Add(New SweepModular(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, True))
                ElseIf internalcounter = 120 Then
                    ' All three share -1 as their first value and differ by 0, -1, -2 in the
                    ' second, fanning them out.
                    Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -1, 0, 0, 0, 800))
                    Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -1, -1, 0, 0, 800))
                    Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -1, -2, 0, 0, 800))
                ElseIf internalcounter = 200 Then
                    internalcounter = 0
                    atk = AtkSetSeven.Absolute
                End If
            Case AtkSetSeven.Absolute
                ' Same aimed five-by-five spread as PlasticForceField, on tick 25 and with
                ' Aquabullet payloads.
                If internalcounter = 25 Then
                    ' Unlike the first spread, this aims at the target's top-left corner with no
                    ' HALFWIDTH offset.
                    Dim V1 As New Microsoft.DirectX.Vector2(R.Left, R.Top)
                    Dim V2 As New Microsoft.DirectX.Vector2(mr.X, mr.Y)
                    Dim Vx As Microsoft.DirectX.Vector2 = Microsoft.DirectX.Vector2.Subtract(V1, V2)
                    Dim dLen As Integer = Convert.ToInt32(Vx.Length)
                    Vx.Normalize()
                    ' Within each group the payloads differ in their third argument (-1, -0.5, 0,
                    ' 0.5, 1); the fourth goes -6, -5, -4, -3, -2 from the first group to the
                    ' last.
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 1, New Aquabullet(0, 0, -0.5, -6, 0.05, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 1, New Aquabullet(0, 0, 0.5, -6, 0.05, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 1, New Aquabullet(0, 0, -1, -6, 0.05, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 1, New Aquabullet(0, 0, 1, -6, 0.05, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 1, New Aquabullet(0, 0, 0, -6, 0.05, 0, 300)))

                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 6, New Aquabullet(0, 0, -0.5, -5, 0.05, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 6, New Aquabullet(0, 0, 0.5, -5, 0.05, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 6, New Aquabullet(0, 0, -1, -5, 0.05, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 6, New Aquabullet(0, 0, 1, -5, 0.05, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 6, New Aquabullet(0, 0, 0, -5, 0.05, 0, 300)))

                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 11, New Aquabullet(0, 0, -0.5, -4, 0.05, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 11, New Aquabullet(0, 0, 0.5, -4, 0.05, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 11, New Aquabullet(0, 0, -1, -4, 0.05, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 11, New Aquabullet(0, 0, 1, -4, 0.05, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 11, New Aquabullet(0, 0, 0, -4, 0.05, 0, 300)))

                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 16, New Aquabullet(0, 0, -0.5, -3, 0.05, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 16, New Aquabullet(0, 0, 0.5, -3, 0.05, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 16, New Aquabullet(0, 0, -1, -3, 0.05, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 16, New Aquabullet(0, 0, 1, -3, 0.05, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 16, New Aquabullet(0, 0, 0, -3, 0.05, 0, 300)))

                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 21, New Aquabullet(0, 0, -0.5, -2, 0.05, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 21, New Aquabullet(0, 0, 0.5, -2, 0.05, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 21, New Aquabullet(0, 0, -1, -2, 0.05, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 21, New Aquabullet(0, 0, 1, -2, 0.05, 0, 300)))
                    Q.Monsters.Add(New CustomShot(mr.X, mr.Y, Vx.X * 5, Vx.Y * 5, 0, 0, dLen \ 5, 21, New Aquabullet(0, 0, 0, -2, 0.05, 0, 300)))
                ElseIf internalcounter = 100 Then
                    ' Uses the same landed-surface rectangle as the Faruno spawns, but passes the
                    ' offset from le as a Single without rounding.
                    Q.Monsters.Add(New Ejectent(New System.Drawing.RectangleF(le, mr.Bottom, re - le, mr.Bottom + 4), mr.Left - le))
                ElseIf internalcounter = 140 Then
                    Q.Monsters.Add(New Maser(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -1, 800))
                ElseIf internalcounter = 250 Then
                    ' Second HP gate: at 720 or less the rotation continues to DoubleHandBlaster,
                    ' otherwise back to PlasticForceField.
                    internalcounter = 0
                    If HP <= PHASEHP * 2 Then
                        atk = AtkSetSeven.DoubleHandBlaster
                    Else
                        atk = AtkSetSeven.PlasticForceField
                    End If
                End If
            Case AtkSetSeven.DoubleHandBlaster
                ' The branches test exact counts, so listing 5 before 4 changes nothing: the jump
                ' still starts at 4 and the three Masers follow at 5, 10 and 15, each 20 units
                ' higher.
                If internalcounter = 5 Then
                    Q.Monsters.Add(New Maser(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -4, 200))
                ElseIf internalcounter = 4 Then
                    jumping = True
                    veloc = JUMPSPEED
                ElseIf internalcounter = 10 Then
                    Q.Monsters.Add(New Maser(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 20, -4, 200))
                ElseIf internalcounter = 15 Then
                    Q.Monsters.Add(New Maser(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 40, -4, 200))
                ElseIf internalcounter = 30 Then
                    ' Ten carriers start 400 units above the centre in mirrored pairs; each pair's
                    ' eighth argument is 10 for the negative second value and 160 for the positive
                    ' one.
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 400, -0.5, -2, 0, 0, 120, 10, New DirectNape(0, 0, R, 6, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 400, -0.5, 2, 0, 0, 120, 10 + 150, New DirectNape(0, 0, R, 6, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 400, 0.5, -2, 0, 0, 120, 10, New DirectNape(0, 0, R, 6, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 400, 0.5, 2, 0, 0, 120, 10 + 150, New DirectNape(0, 0, R, 6, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 400, -1, -3, 0, 0, 120, 10, New DirectNape(0, 0, R, 6, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 400, -1, 3, 0, 0, 120, 10 + 150, New DirectNape(0, 0, R, 6, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 400, 1, -3, 0, 0, 120, 10, New DirectNape(0, 0, R, 6, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 400, 1, 3, 0, 0, 120, 10 + 150, New DirectNape(0, 0, R, 6, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 400, 0, -3, 0, 0, 120, 10, New DirectNape(0, 0, R, 6, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 400, 0, 3, 0, 0, 120, 10 + 150, New DirectNape(0, 0, R, 6, 200)))

                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 400, -0.5, -4, 0, 0, 120, 10, New DirectNape(0, 0, R, 6, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 400, -0.5, 4, 0, 0, 120, 10 + 150, New DirectNape(0, 0, R, 6, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 400, 0.5, -4, 0, 0, 120, 10, New DirectNape(0, 0, R, 6, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 400, 0.5, 4, 0, 0, 120, 10 + 150, New DirectNape(0, 0, R, 6, 200)))
                    ' The remaining carriers use eighth arguments 40 to 240 in steps of 20; the
                    ' DirectBullet ones start at the boss's centre instead of 400 units above.
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 400, 0, -3, 0, 0, 120, 10 + 30, New DirectNape(0, 0, R, 6, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 0, 3, 0, 0, 120, 10 + 170, New DirectBullet(0, 0, R, 6, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 0, -3, 0, 0, 120, 10 + 50, New DirectBullet(0, 0, R, 6, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 0, 3, 0, 0, 120, 10 + 190, New DirectBullet(0, 0, R, 6, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 0, -3, 0, 0, 120, 10 + 70, New DirectBullet(0, 0, R, 6, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 0, 3, 0, 0, 120, 10 + 210, New DirectBullet(0, 0, R, 6, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 0, -3, 0, 0, 120, 10 + 90, New DirectBullet(0, 0, R, 6, 200)))
                    Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 0, 3, 0, 0, 120, 10 + 230, New DirectBullet(0, 0, R, 6, 200)))
                ElseIf internalcounter = 100 Then
                    ' A second jump at 100, then ScrewSeeker takes over at 200.
                    jumping = True
                    veloc = JUMPSPEED
                ElseIf internalcounter = 200 Then
                    internalcounter = 0
                    atk = AtkSetSeven.ScrewSeeker
                End If
            Case AtkSetSeven.ScrewSeeker
                ' Fires on every multiple of 10 from 10 to 200, twenty Screwers in all, five in
                ' each counter band.
                If internalcounter Mod 10 = 0 Then
                    ' Bands are checked from the smallest bound up, so counts 10-50, 60-100,
                    ' 110-150 and 160-200 each get their own launch values.
                    If internalcounter <= 50 Then
                        Q.Monsters.Add(New Screwer(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 100, -4, 4, 0, -0.05, 200))
                    ElseIf internalcounter <= 100 Then
                        Q.Monsters.Add(New Screwer(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 180, -5, 5, 0, -0.05, 200))
                    ElseIf internalcounter <= 150 Then
                        Q.Monsters.Add(New Screwer(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 180, -3, 6, 0, -0.1, 200))
                    Else
                        Q.Monsters.Add(New Screwer(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 180, -5, 2, 0, -0.01, 200))
                    End If
                ElseIf internalcounter = 205 Then
                    internalcounter = 0
                    ' Third HP gate: at 360 or less Abhorration follows, otherwise back to
                    ' PlasticForceField.
                    If HP <= PHASEHP Then
                        atk = AtkSetSeven.Abhorration
                    Else
                        atk = AtkSetSeven.PlasticForceField
                    End If
                End If
            Case AtkSetSeven.Abhorration
                ' The Squirm spawns on tick 1 and the walk left begins on tick 5; exact counts
                ' make the branch order irrelevant here.
                If internalcounter = 5 Then
                    goleft = True
                ElseIf internalcounter = 1 Then
                    Q.Monsters.Add(New Squirm(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 5))
                ElseIf internalcounter Mod 20 = 10 Then
                    Q.Monsters.Add(New DirectAcceleratorBullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, R, 0.04, 150))
                ElseIf internalcounter = 40 Then
                    jumping = True
                    veloc = JUMPSPEED
                ElseIf internalcounter = 105 Then
                    ' Reverses the walk at 105, so both legs run 100 ticks at 4 units, up to 400
                    ' units each unless an obstacle stops the box.
                    goright = True
                    goleft = False
                    Q.AddExplosion(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT)
                    ' Four Napalms with different directions; their last arguments are 5, 15, 25
                    ' and 30.
                    Q.Monsters.Add(New Napalm(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -12.8, -12.8, 0, 0, 5))
                    Q.Monsters.Add(New Napalm(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 4, -4, 0, 0, 15))
                    Q.Monsters.Add(New Napalm(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 3, 3, 0, 0, 25))
                    Q.Monsters.Add(New Napalm(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -2, 2, 0, 0, 30))
                ElseIf internalcounter = 140 Then
                    jumping = True
                    veloc = JUMPSPEED
                ElseIf internalcounter = 205 Then
                    ' Stops the walk and faces left; the hand-off waits four more ticks, until
                    ' 209.
                    goright = False
                    lookleft = True
                ElseIf internalcounter = 205 + 4 Then
                    internalcounter = 0
                    atk = AtkSetSeven.TornadoBlow
                End If
            Case AtkSetSeven.TornadoBlow
                ' Fires the whole curtain on tick 2, then two stacks of three Rubberets at 40 and
                ' 240, and restarts the rotation at 400 with no HP check.
                If internalcounter = 2 Then
                    ' X steps 5, 10, ..., 400, making 80 carriers whose seventh argument is X.
                    For X As Integer = 5 To 400 Step 5
                        ' Ri.Next(9) gives 0 to 8, so the Plasma's third argument is one of -2.0,
                        ' -1.5, ..., 2.0; e.g. 6 gives 1.0.
                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT + 75, -1, 0, 0, 0, X, 0, New Plasma(0, 0, Ri.Next(9) * 0.5F - 2.0F, -4.5, 0, 0.1, 100)))
                    Next
                ElseIf internalcounter = 40 Then
                    ' Three Rubberets at the centre and 25 and 50 units above it, all with -4 as
                    ' their first value.
                    Q.Monsters.Add(New Rubberet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -4, 0, 0, 0, 800))
                    Q.Monsters.Add(New Rubberet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 25, -4, 0, 0, 0, 800))
                    Q.Monsters.Add(New Rubberet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 50, -4, 0, 0, 0, 800))
                ElseIf internalcounter = 240 Then
                    Q.Monsters.Add(New Rubberet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, -4, 0, 0, 0, 800))
                    Q.Monsters.Add(New Rubberet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 25, -4, 0, 0, 0, 800))
                    Q.Monsters.Add(New Rubberet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 50, -4, 0, 0, 0, 800))
                ElseIf internalcounter = 400 Then
                    internalcounter = 0
                    atk = AtkSetSeven.PlasticForceField
                End If
        End Select
        ' Horizontal motion runs after the pattern step, so a flag set this tick moves the boss
        ' this same tick.
        If goleft Then
            mr.Offset(-MOVESPEED, 0)
            ' Falling starts only once the whole box is past the surface edge: with le = 100 a box
            ' whose right edge moves 104, 100, 96 starts falling at 96, with veloc 0 so it drops
            ' instead of jumping.
            If mr.Right < le AndAlso Not jumping Then
                jumping = True
                veloc = 0
            End If
            ' Each overlapping obstacle pushes the box out so its left edge sits on the obstacle's
            ' right edge, and the boss turns to face right.
            For Each RF As System.Drawing.RectangleF In Q.Walls
                If mr.IntersectsWith(RF) Then
                    mr.Offset(RF.Right - mr.Left, 0)
                    lookleft = False
                End If
            Next
            For Each RF As System.Drawing.RectangleF In Q.Extrawalls
                If mr.IntersectsWith(RF) Then
                    mr.Offset(RF.Right - mr.Left, 0)
                    lookleft = False
                End If
            Next
            For Each RF As System.Drawing.RectangleF In Q.Crates
                If mr.IntersectsWith(RF) Then
                    mr.Offset(RF.Right - mr.Left, 0)
                    lookleft = False
                End If
            Next
        End If
        If goright Then
            mr.Offset(MOVESPEED, 0)
            ' Mirror of the left check: falling starts only when the left edge is beyond re.
            If mr.Left > re AndAlso Not jumping Then
                jumping = True
                veloc = 0
            End If
            ' Each overlapping obstacle pushes the box back so its right edge touches the
            ' obstacle's left edge, and the boss turns to face left.
            For Each RF As System.Drawing.RectangleF In Q.Walls
                If mr.IntersectsWith(RF) Then
                    mr.Offset(RF.Left - mr.Right, 0)
                    lookleft = True
                End If
            Next
            For Each RF As System.Drawing.RectangleF In Q.Extrawalls
                If mr.IntersectsWith(RF) Then
                    mr.Offset(RF.Left - mr.Right, 0)
                    lookleft = True
                End If
            Next
            For Each RF As System.Drawing.RectangleF In Q.Crates
                If mr.IntersectsWith(RF) Then
                    mr.Offset(RF.Left - mr.Right, 0)
                    lookleft = True
                End If
            Next
        End If
        ' Gravity and landing checks run only while airborne, so a grounded boss does not re-test
        ' the surfaces below it.
        If jumping Then
            ' The move uses the already-updated speed (veloc + GRAVITY), so a jump from -8.38
            ' rises 8.0 units on its first tick.
            mr.Offset(0, veloc + GRAVITY)
            veloc += GRAVITY
            ' Rounds Y to three decimals (123.45678 becomes 123.457), keeping the repeated 0.38
            ' steps from piling up fractional error in Single.
            mr.Y = Convert.ToSingle(Math.Round(mr.Top * 1000, 0)) / 1000
            ' Platforms are tested first; the 0.57 is passed straight to PlatformJump and only a
            ' Landing result is acted on.
            Dim LSRX As AutoSuiteReturn = LevelSuite.PlatformJump(Q.Platforms, mr, veloc, 0.57F)
            If LSRX.RetState > 0 Then
                If LSRX.RetState = SuiteReturnType.Landing Then
                    ' A landing records the surface's left and right edges for the ledge checks
                    ' and spawns, and sets the box's bottom flush on the surface top.
                    jumping = False : le = LSRX.IncValue.Left : re = LSRX.IncValue.Right
                    mr.Offset(0, LSRX.IncValue.Top - mr.Bottom)
                End If
            End If
            ' The last argument is True once an earlier check has already landed the boss this
            ' tick, so later checks know it is grounded.
            LSRX = LevelSuite.WallJump(Q.Walls, mr, veloc, Not jumping)
            If LSRX.RetState > 0 Then
                ' Crush pushes the box below the obstacle with an extra 0.6-unit gap and leaves it
                ' falling from rest.
                If LSRX.RetState = SuiteReturnType.Crush Then
                    jumping = True
                    mr.Offset(0, LSRX.IncValue.Bottom - mr.Top + 0.6F)
                    veloc = 0
                ElseIf LSRX.RetState = SuiteReturnType.Landing Then
                    jumping = False : le = LSRX.IncValue.Left : re = LSRX.IncValue.Right
                    mr.Offset(0, LSRX.IncValue.Top - mr.Bottom)
                ElseIf LSRX.RetState = SuiteReturnType.HeadBanger Then
                    mr.Offset(0, LSRX.IncValue.Bottom - mr.Top)
                    veloc = 0
                End If
            End If
            ' Same handling for the extra walls; a landing here replaces le and re from any
            ' earlier landing this tick.
            LSRX = LevelSuite.WallJump(Q.Extrawalls, mr, veloc, Not jumping)
            If LSRX.RetState > 0 Then
                If LSRX.RetState = SuiteReturnType.Crush Then
                    jumping = True
                    mr.Offset(0, LSRX.IncValue.Bottom - mr.Top + 0.6F)
                    veloc = 0
                ElseIf LSRX.RetState = SuiteReturnType.Landing Then
                    jumping = False : le = LSRX.IncValue.Left : re = LSRX.IncValue.Right
                    mr.Offset(0, LSRX.IncValue.Top - mr.Bottom)
                ElseIf LSRX.RetState = SuiteReturnType.HeadBanger Then
                    mr.Offset(0, LSRX.IncValue.Bottom - mr.Top)
                    veloc = 0
                End If
            End If
            ' Ground walls are checked third, with the same three outcomes.
            LSRX = LevelSuite.WallJump(Q.Groundwalls, mr, veloc, Not jumping)
            If LSRX.RetState > 0 Then
                If LSRX.RetState = SuiteReturnType.Crush Then
                    jumping = True
                    mr.Offset(0, LSRX.IncValue.Bottom - mr.Top + 0.6F)
                    veloc = 0
                ElseIf LSRX.RetState = SuiteReturnType.Landing Then
                    jumping = False : le = LSRX.IncValue.Left : re = LSRX.IncValue.Right
                    mr.Offset(0, LSRX.IncValue.Top - mr.Bottom)
                ElseIf LSRX.RetState = SuiteReturnType.HeadBanger Then
                    mr.Offset(0, LSRX.IncValue.Bottom - mr.Top)
                    veloc = 0
                End If
            End If
            ' Crates are checked last, so a crate landing decides le and re when several surfaces
            ' report a landing on one tick.
            LSRX = LevelSuite.WallJump(Q.Crates, mr, veloc, Not jumping)
            If LSRX.RetState > 0 Then
                If LSRX.RetState = SuiteReturnType.Crush Then
                    jumping = True
                    mr.Offset(0, LSRX.IncValue.Bottom - mr.Top + 0.6F)
                    veloc = 0
                ElseIf LSRX.RetState = SuiteReturnType.Landing Then
                    jumping = False : le = LSRX.IncValue.Left : re = LSRX.IncValue.Right
                    mr.Offset(0, LSRX.IncValue.Top - mr.Bottom)
                ElseIf LSRX.RetState = SuiteReturnType.HeadBanger Then
                    mr.Offset(0, LSRX.IncValue.Bottom - mr.Top)
                    veloc = 0
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reports the top-left corner with Z at 0, not the centre.
    ''' </summary>
    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property
    ''' <summary>
    ''' Returns the box as a RectangleF value, so changes made by the caller do not move the boss.
    ''' </summary>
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
