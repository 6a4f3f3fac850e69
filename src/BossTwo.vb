' Runs a boss enemy as a per-tick state machine. Each Move call advances one step of a fixed loop:
' ClosingDoor, Ascending, a horizontal flying state, Descending, OpeningDoor and Attacking, then
' back to ClosingDoor. internalcounter is the shared clock, and every state change resets it to
' zero; Attack reads it to decide which volley fires on which tick. Projectiles go into the
' Monsters list of the LevelSuite passed in, and sounds go into its SonicEvents list. Draw turns
' the state, facing and animation row into a textured quad, and Harm lowers HP, which Ascending
' checks to choose the next flight pattern.
Imports Microsoft.DirectX.Direct3D

Namespace Project3
Public Class BossTwo
    Implements IMonster
    ''' <summary>
    ''' Attack patterns. Attack picks one at random, and each pattern's branch sets how many
    ''' projectiles it fires and on which ticks.
    ''' </summary>
    Private Enum AtkSetTwo
        Spray = 0 'a1, a2, a3, a4
        GridBlast = 1 'a4, a6, a7
        QuickNape = 2 'a2, a5, a6
        Shabom = 3 '(a1&a2)*2
        HomingShot = 4 'a1
        SlowWave = 5 'a2
        RAShots = 6 'a3
        Boomerang = 7
    End Enum
    ''' <summary>
    ''' Phases of the boss loop. The constructor starts in ClosingDoor, so the boss first finishes
    ''' closing and then rises to flying height.
    ''' </summary>
    Private Enum StateSetTwo
        OverheadFlying = 0
        Descending = 1
        OpeningDoor = 2
        Attacking = 3
        ClosingDoor = 4
        Ascending = 5
        FreeFlying = 6
    End Enum
    ''' <summary>
    ''' Public, so other code can read or change it directly. Harm subtracts without clamping, so it
    ''' can go below zero; Dead treats zero or below as dead.
    ''' </summary>
    Public HP As Integer
    ''' <summary>
    ''' One generator serves both the attack choice and the SlowWave angles.
    ''' </summary>
    Private Ri As Random
    Private internalcounter As Integer 'for overall progress in framing and for firing
    Private frame As Integer 'for animation frame (differs from internal)
    ''' <summary>
    ''' Horizontal direction of travel. It also chooses the side that attacks leave from, their
    ''' horizontal sign, and whether the sprite is mirrored.
    ''' </summary>
    Private goingleft As Boolean
    Private state As StateSetTwo
    Private atk As AtkSetTwo
    ''' <summary>
    ''' Bounding box and position. Position, Rect and IntersectsWith all read it, and Move is the
    ''' only code that changes it.
    ''' </summary>
    Private mr As RectangleF
    ''' <summary>
    ''' Muzzle point, set once when the door finishes opening: the left edge if goingleft, otherwise
    ''' the right edge, 30 units below the top. Shabom ignores it and fires from the centre.
    ''' </summary>
    Private atksource As PointF
    Private Const MYHEIGHT As Single = 64
    Private Const MYWIDTH As Single = 64
    ''' <summary>
    ''' Descending and Ascending each move 8 units per tick for 32 ticks, which is 256 units, and
    ''' 120 + 256 = 376. The two tops are therefore exactly one climb apart, and the snaps at the
    ''' end of each climb only remove drift.
    ''' </summary>
    Private Const LANDINGTOP As Single = 376
    Private Const FLYINGTOP As Single = 120
    ''' <summary>
    ''' Horizontal limits for the flying states. OverheadFlying clamps to them and turns around
    ''' there; FreeFlying turns at them but does not clamp.
    ''' </summary>
    Private Const LEFTEND As Single = 416
    Private Const RIGHTEND As Single = 1400
    ''' <summary>
    ''' VB constants may refer to constants declared later, so DIVISIONHP can use MAXHP. 180 \ 3 =
    ''' 60 and MIDHP = 360 \ 3 = 120; these are the HP thresholds tested at the top of each ascent.
    ''' </summary>
    Private Const DIVISIONHP As Integer = MAXHP \ 3, MAXHP As Integer = 180, MIDHP As Integer = 2 * MAXHP \ 3
    ''' <summary>
    ''' Xo and Yo give the top-left corner, and the size is always 64 by 64. internalcounter starts
    ''' at 0, so ClosingDoor runs its full 24 ticks first.
    ''' </summary>
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        HP = MAXHP
        Ri = New Random()
        state = StateSetTwo.ClosingDoor
        goingleft = True
    End Sub
    ''' <summary>
    ''' Move calls this once per Attacking tick after incrementing internalcounter, so it sees the
    ''' values 1 through 32. Tick 1 picks the pattern and tick 2 fires the first shot of every
    ''' pattern. Ticks 8 and 14 fire the later shots of the three-shot patterns, and Spray and
    ''' SlowWave also fire on every other tick below 32.
    ''' </summary>
    Private Sub Attack(ByVal R As RectangleF, ByVal Q As LevelSuite)
        If internalcounter = 1 Then
            ' Next(8) returns 0 to 7, so each of the eight patterns has equal odds. The case
            ' numbers do not follow the enum values.
            Select Case Ri.Next(8)
                Case 0
                    atk = AtkSetTwo.Spray
                Case 1
                    atk = AtkSetTwo.Boomerang
                Case 2
                    atk = AtkSetTwo.GridBlast
                Case 3
                    atk = AtkSetTwo.HomingShot
                Case 4
                    atk = AtkSetTwo.QuickNape
                Case 5
                    atk = AtkSetTwo.RAShots
                Case 6
                    atk = AtkSetTwo.Shabom
                Case 7
                    atk = AtkSetTwo.SlowWave
            End Select
        ElseIf internalcounter = 2 Then
            Select Case atk
                Case AtkSetTwo.Boomerang
                    If goingleft Then
                        ' Passes DIVISIONHP (60) as a plain number. The inner Bullet gets the same
                        ' values as the outer shot with every sign flipped, e.g. -3, -3, 0, 0.1
                        ' against 3, 3, 0, -0.1.
                        Q.Monsters.Add(New CustomShot(atksource.X, atksource.Y, -3, -3, 0, 0.1, DIVISIONHP, 0, New Bullet(0, 0, 3, 3, 0, -0.1, DIVISIONHP)))
                    Else
                        Q.Monsters.Add(New CustomShot(atksource.X, atksource.Y, 3, -3, 0, 0.1, DIVISIONHP, 0, New Bullet(0, 0, -3, 3, 0, -0.1, DIVISIONHP)))
                    End If
                Case AtkSetTwo.GridBlast
                    If goingleft Then
                        ' Three horizontal speeds (0.8, 1.6, 2.4) crossed with three vertical
                        ' values (0, 1, -1) make the nine bullets. goingleft sets the sign of the
                        ' first speed.
                        Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, -0.8, 0, 0, 0, 200))
                        Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, -1.6, 0, 0, 0, 200))
                        Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, -2.4, 0, 0, 0, 200))
                        Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, -0.8, 1, 0, 0, 200))
                        Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, -1.6, 1, 0, 0, 200))
                        Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, -2.4, 1, 0, 0, 200))
                        Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, -0.8, -1, 0, 0, 200))
                        Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, -1.6, -1, 0, 0, 200))
                        Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, -2.4, -1, 0, 0, 200))
                    Else
                        Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, 0.8, 0, 0, 0, 200))
                        Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, 1.6, 0, 0, 0, 200))
                        Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, 2.4, 0, 0, 0, 200))
                        Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, 0.8, 1, 0, 0, 200))
                        Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, 1.6, 1, 0, 0, 200))
                        Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, 2.4, 1, 0, 0, 200))
                        Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, 0.8, -1, 0, 0, 200))
                        Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, 1.6, -1, 0, 0, 200))
                        Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, 2.4, -1, 0, 0, 200))
                    End If 'fires 9 squares. larger columns have less awkward angles to dodge
                Case AtkSetTwo.HomingShot
                    ' First of three homing shots, on ticks 2, 8 and 14, each with different
                    ' arguments; this one passes MAXHP (180) as its last value.
                    Q.Monsters.Add(New HomingShot(atksource.X, atksource.Y, 5, 0.04, MAXHP))
                Case AtkSetTwo.QuickNape
                    If goingleft Then
                        ' First of three napalms. The ones on ticks 8 and 14 use different
                        ' horizontal and vertical values and a different last value.
                        Q.Monsters.Add(New Napalm(atksource.X, atksource.Y, -5, -0.125, 0, 0, 100))
                    Else
                        Q.Monsters.Add(New Napalm(atksource.X, atksource.Y, 5, -0.125, 0, 0, 100))
                    End If
                Case AtkSetTwo.RAShots
                    'vX^2 = vY^2+3^2
                    If goingleft Then
                        ' The three RAShots on ticks 2, 8 and 14 share a horizontal value of 3,
                        ' while the second value goes -3, -2, -1.
                        Q.Monsters.Add(New RAShot(atksource.X, atksource.Y, -3, -3, 0, 0, 400))
                    Else
                        Q.Monsters.Add(New RAShot(atksource.X, atksource.Y, 3, -3, 0, 0, 400))
                    End If
                Case AtkSetTwo.Shabom
                    ' Sixteen Rubberets leave the box centre (32 is half of 64) at speed 4, one
                    ' every 22.5 degrees. The first four follow the axes and the next four the
                    ' pi/4 diagonals. The last eight are the pi/8 offsets, e.g. (4cos(pi/8),
                    ' 4sin(pi/8)) at 22.5 degrees and (4sin(pi/8), -4cos(pi/8)) at -67.5 degrees.
                    ' goingleft has no effect on this pattern.
                    Q.Monsters.Add(New Rubberet(mr.X + 32, mr.Y + 32, 4, 0, 0, 0, 320))
                    Q.Monsters.Add(New Rubberet(mr.X + 32, mr.Y + 32, 0, 4, 0, 0, 320))
                    Q.Monsters.Add(New Rubberet(mr.X + 32, mr.Y + 32, -4, 0, 0, 0, 320))
                    Q.Monsters.Add(New Rubberet(mr.X + 32, mr.Y + 32, 0, -4, 0, 0, 320))
                    Q.Monsters.Add(New Rubberet(mr.X + 32, mr.Y + 32, 4 * Math.Cos(Math.PI / 4), 4 * Math.Sin(Math.PI / 4), 0, 0, 320))
                    Q.Monsters.Add(New Rubberet(mr.X + 32, mr.Y + 32, 4 * Math.Sin(Math.PI / 4), -4 * Math.Cos(Math.PI / 4), 0, 0, 320))
                    Q.Monsters.Add(New Rubberet(mr.X + 32, mr.Y + 32, -4 * Math.Cos(Math.PI / 4), -4 * Math.Sin(Math.PI / 4), 0, 0, 320))
                    Q.Monsters.Add(New Rubberet(mr.X + 32, mr.Y + 32, -4 * Math.Sin(Math.PI / 4), 4 * Math.Cos(Math.PI / 4), 0, 0, 320))
                    Q.Monsters.Add(New Rubberet(mr.X + 32, mr.Y + 32, 4 * Math.Cos(Math.PI / 8), 4 * Math.Sin(Math.PI / 8), 0, 0, 320))
                    Q.Monsters.Add(New Rubberet(mr.X + 32, mr.Y + 32, 4 * Math.Sin(Math.PI / 8), -4 * Math.Cos(Math.PI / 8), 0, 0, 320))
                    Q.Monsters.Add(New Rubberet(mr.X + 32, mr.Y + 32, -4 * Math.Cos(Math.PI / 8), -4 * Math.Sin(Math.PI / 8), 0, 0, 320))
                    Q.Monsters.Add(New Rubberet(mr.X + 32, mr.Y + 32, -4 * Math.Sin(Math.PI / 8), 4 * Math.Cos(Math.PI / 8), 0, 0, 320))
                    Q.Monsters.Add(New Rubberet(mr.X + 32, mr.Y + 32, 4 * Math.Cos(Math.PI / 8), -4 * Math.Sin(Math.PI / 8), 0, 0, 320))
                    Q.Monsters.Add(New Rubberet(mr.X + 32, mr.Y + 32, 4 * Math.Sin(Math.PI / 8), 4 * Math.Cos(Math.PI / 8), 0, 0, 320))
                    Q.Monsters.Add(New Rubberet(mr.X + 32, mr.Y + 32, -4 * Math.Cos(Math.PI / 8), 4 * Math.Sin(Math.PI / 8), 0, 0, 320))
                    Q.Monsters.Add(New Rubberet(mr.X + 32, mr.Y + 32, -4 * Math.Sin(Math.PI / 8), -4 * Math.Cos(Math.PI / 8), 0, 0, 320))
                Case AtkSetTwo.SlowWave
                    ' randradians lies in [-1, 1) radians, so rx = cos lies in about (0.54, 1] and
                    ' ry in about [-0.84, 0.84]. The pair is a unit vector, and since rx is always
                    ' positive, the mirrored twin always goes to the other side.
                    Dim randradians As Double = 2 * Ri.NextDouble() - 1
                    Dim rx As Single = Convert.ToSingle(Math.Cos(randradians))
                    Dim ry As Single = Convert.ToSingle(Math.Sin(randradians))
                    Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, rx, ry, 0, 0, 250))
                    Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, -rx, ry, 0, 0, 250))
                Case AtkSetTwo.Spray
                    If goingleft Then
                        ' On tick 2 the second value is 0, which matches -0.2 * (2 - 2) from the
                        ' formula used on later ticks.
                        Q.Monsters.Add(New Aquabullet(atksource.X, atksource.Y, -2, 0, 0, 0.2, 300))
                    Else
                        Q.Monsters.Add(New Aquabullet(atksource.X, atksource.Y, 2, 0, 0, 0.2, 300))
                    End If
            End Select
        ElseIf internalcounter = 8 Then
            Select Case atk
                Case AtkSetTwo.HomingShot
                    Q.Monsters.Add(New HomingShot(atksource.X, atksource.Y, 3, 0.04, 140))
                Case AtkSetTwo.QuickNape
                    If goingleft Then
                        Q.Monsters.Add(New Napalm(atksource.X, atksource.Y, -0.9, -0.125, 0, 0, 116))
                    Else
                        Q.Monsters.Add(New Napalm(atksource.X, atksource.Y, 0.9, -0.125, 0, 0, 116))
                    End If
                Case AtkSetTwo.RAShots
                    If goingleft Then
                        Q.Monsters.Add(New RAShot(atksource.X, atksource.Y, -3, -2, 0, 0, 400))
                    Else
                        Q.Monsters.Add(New RAShot(atksource.X, atksource.Y, 3, -2, 0, 0, 400))
                    End If
                ' Spray and SlowWave are repeated in the 8 and 14 branches because those ElseIf arms
                ' come before the per-frame branch below. Without them the stream would skip those
                ' two frames.
                Case AtkSetTwo.Spray
                    ' Same Spray formula as the per-tick branch; on tick 8 the second value is
                    ' -0.2 * 6 = -1.2.
                    If goingleft Then
                        Q.Monsters.Add(New Aquabullet(atksource.X, atksource.Y, -2, -0.2F * (internalcounter - 2), 0, 0.2, 300))
                    Else
                        Q.Monsters.Add(New Aquabullet(atksource.X, atksource.Y, 2, -0.2F * (internalcounter - 2), 0, 0.2, 300))
                    End If
                Case AtkSetTwo.SlowWave
                    Dim randradians As Double = 2 * Ri.NextDouble() - 1
                    Dim rx As Single = Convert.ToSingle(Math.Cos(randradians))
                    Dim ry As Single = Convert.ToSingle(Math.Sin(randradians))
                    ' SlowWave pairs after tick 2 pass 600 as the last value instead of 250.
                    Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, rx, ry, 0, 0, 600))
                    Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, -rx, ry, 0, 0, 600))
            End Select
        ElseIf internalcounter = 14 Then
            Select Case atk
                Case AtkSetTwo.HomingShot
                    Q.Monsters.Add(New HomingShot(atksource.X, atksource.Y, 1, 0.1, 250))
                Case AtkSetTwo.QuickNape
                    If goingleft Then
                        Q.Monsters.Add(New Napalm(atksource.X, atksource.Y, -3, -2.4, 0, 0, 90))
                    Else
                        Q.Monsters.Add(New Napalm(atksource.X, atksource.Y, 3, -2.4, 0, 0, 90))
                    End If
                Case AtkSetTwo.RAShots
                    If goingleft Then
                        Q.Monsters.Add(New RAShot(atksource.X, atksource.Y, -3, -1, 0, 0, 400))
                    Else
                        Q.Monsters.Add(New RAShot(atksource.X, atksource.Y, 3, -1, 0, 0, 400))
                    End If
                Case AtkSetTwo.Spray
                    If goingleft Then
                        ' On tick 14 the second value is -0.2 * 12 = -2.4.
                        Q.Monsters.Add(New Aquabullet(atksource.X, atksource.Y, -2, -0.2F * (internalcounter - 2), 0, 0.2, 300))
                    Else
                        Q.Monsters.Add(New Aquabullet(atksource.X, atksource.Y, 2, -0.2F * (internalcounter - 2), 0, 0.2, 300))
                    End If
                Case AtkSetTwo.SlowWave
                    Dim randradians As Double = 2 * Ri.NextDouble() - 1
                    Dim rx As Single = Convert.ToSingle(Math.Cos(randradians))
                    Dim ry As Single = Convert.ToSingle(Math.Sin(randradians))
                    Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, rx, ry, 0, 0, 600))
                    Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, -rx, ry, 0, 0, 600))
            End Select
            'leave as default for spray and wave
        ElseIf internalcounter < 32 Then
            ' Reached on ticks 3 to 31, except 8 and 14. The last Spray shot, on tick 31, gets
            ' -0.2 * 29 = -5.8, so each shot in the stream is steeper than the one before. Tick 32
            ' matches no branch, so nothing fires on the tick where Move ends the attack.
            If atk = AtkSetTwo.Spray Then
                If goingleft Then
                    Q.Monsters.Add(New Aquabullet(atksource.X, atksource.Y, -2, -0.2F * (internalcounter - 2), 0, 0.2, 300))
                Else
                    Q.Monsters.Add(New Aquabullet(atksource.X, atksource.Y, 2, -0.2F * (internalcounter - 2), 0, 0.2, 300))
                End If
            ElseIf atk = AtkSetTwo.SlowWave Then
                Dim randradians As Double = 2 * Ri.NextDouble() - 1
                Dim rx As Single = Convert.ToSingle(Math.Cos(randradians))
                Dim ry As Single = Convert.ToSingle(Math.Sin(randradians))
                Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, rx, ry, 0, 0, 600))
                Q.Monsters.Add(New Bullet(atksource.X, atksource.Y, -rx, ry, 0, 0, 600))
            End If
        End If
    End Sub
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return HP <= 0
    End Function
    ''' <summary>
    ''' Writes four vertices into vs starting at CI: a 2 by 2 quad at the origin with colour -1,
    ''' which as ARGB is opaque white. The texture is read as two columns split at u 0.5 and four
    ''' rows of height 0.25. Flying and climbing states use the left column, door and attack states
    ''' use the right column, and facing right swaps the two u values to mirror the image.
    ''' </summary>
    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' flap follows internalcounter Mod 4, so the row cycles every four counter steps; e.g. a
        ' counter of 6 gives row 2, v 0.5 to 0.75.
        Dim flap As Integer = internalcounter Mod 4
        If goingleft Then
            If state = StateSetTwo.ClosingDoor OrElse state = StateSetTwo.OpeningDoor Then
                ' frame, set by Move in the door states, selects the row; frame 3 gives v 0.75 to
                ' 1.
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5F, 0.25F * frame)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5F, 0.25F * (frame + 1))
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0.25F * frame)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 0.25F * (frame + 1))
            ElseIf state = StateSetTwo.Attacking Then
                ' The attack pose is the bottom cell of the right column. This is the same cell as
                ' door frame 3, which OpeningDoor ends on and ClosingDoor starts from.
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5F, 0.75F)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5F, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0.75F)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
            Else
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0.25F * flap)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 0.25F * (flap + 1))
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5F, 0.25F * flap)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5F, 0.25F * (flap + 1))
            End If
        Else
            If state = StateSetTwo.ClosingDoor OrElse state = StateSetTwo.OpeningDoor Then
                ' Same cells as the left-facing branch, with the two u values swapped to mirror
                ' the image.
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 1, 0.25F * frame)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 1, 0.25F * (frame + 1))
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5F, 0.25F * frame)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5F, 0.25F * (frame + 1))
            ElseIf state = StateSetTwo.Attacking Then
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 1, 0.75F)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 1, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5F, 0.75F)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5F, 1)
            Else
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5F, 0.25F * flap)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5F, 0.25F * (flap + 1))
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0, 0.25F * flap)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0, 0.25F * (flap + 1))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True for the listed shot types, and each of them also queues a sound. Any other type
    ''' returns False, leaves HP alone and queues nothing. Napalm counts as a hit but deals no
    ''' damage and plays the defend sound. Example: starting from 180, nine Plasma hits of 20 reach
    ''' 0 and Dead turns true.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        Dim hit As Boolean
        If BY = ShotTypes.ShockWave Then
            HP = HP - 2
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            hit = True
        ElseIf BY = ShotTypes.Plasma Then
            HP = HP - 20
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            hit = True
        ElseIf BY = ShotTypes.Aquabullet Then
            HP = HP - 3
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            hit = True
        ElseIf BY = ShotTypes.Rubberet Then
            HP = HP - 10
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            hit = True
        ElseIf BY = ShotTypes.Corkwheel Then
            HP = HP - 5
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            hit = True
        ElseIf BY = ShotTypes.ForceMod Then
            HP = HP - 6
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            hit = True
        ElseIf BY = ShotTypes.Screwer Then
            HP = HP - 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            hit = True
        ElseIf BY = ShotTypes.Pearl Then
            HP = HP - 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            hit = True
        ElseIf BY = ShotTypes.Napalm Then
            Q.SonicEvents.Add(SonicEventType.ShotDefend)
            hit = True
        End If
        Return hit
    End Function
    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 44
        End Get
    End Property
    ''' <summary>
    ''' Collision uses the full 64 by 64 box in every state, including while the door is closed.
    ''' </summary>
    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function
    ''' <summary>
    ''' Advances one tick. Attacking, ClosingDoor, OpeningDoor, Ascending and Descending increment
    ''' internalcounter; the two flying states move by position and leave it at the zero set on
    ''' entry. Only R.X is read, to aim the free-flying pattern.
    ''' </summary>
    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        Select Case state
            Case StateSetTwo.Attacking
                ' The increment comes before Attack, so the pattern is chosen on tick 1 rather
                ' than 0.
                internalcounter += 1
                Attack(R, Q)
                If internalcounter >= 32 Then
                    state = StateSetTwo.ClosingDoor
                    internalcounter = 0
                End If
            Case StateSetTwo.ClosingDoor
                internalcounter += 1
                ' The door row steps 3, 2, 1, 0 over ticks 1-12, 13-18, 19-22 and 23-24, so frame
                ' 3 is held longest at the start.
                If internalcounter <= 12 Then
                    frame = 3
                ElseIf internalcounter <= 18 Then
                    frame = 2
                ElseIf internalcounter <= 22 Then
                    frame = 1
                Else
                    frame = 0
                End If
                ' Leaves after 24 ticks, whatever the HP.
                If internalcounter >= 24 Then
                    state = StateSetTwo.Ascending
                    internalcounter = 0
                End If
            Case StateSetTwo.OpeningDoor
                internalcounter += 1
                ' Reverse order: row 0 for ticks 1-2, row 1 for 3-6, row 2 for 7-12, then row 3
                ' until tick 24. The open pose is therefore held for 12 ticks before the attack
                ' starts.
                If internalcounter <= 2 Then
                    frame = 0
                ElseIf internalcounter <= 6 Then
                    frame = 1
                ElseIf internalcounter <= 12 Then
                    frame = 2
                Else
                    frame = 3
                End If
                If internalcounter >= 24 Then
                    state = StateSetTwo.Attacking
                    internalcounter = 0
                    If goingleft Then
                        ' Fixed for the whole attack, since the box does not move while Attacking.
                        atksource = New PointF(mr.X, mr.Y + 30)
                    Else
                        atksource = New PointF(mr.Right, mr.Y + 30)
                    End If
                End If
            Case StateSetTwo.Ascending
                internalcounter += 1
                ' 32 ticks of -8 lift the box 256 units, e.g. from LANDINGTOP 376 up to 120.
                mr.Offset(0, -8)
                If internalcounter >= 32 Then
                    ' HP is checked only here, so damage taken during an attack changes the
                    ' pattern from the next flight onward. The lower threshold must be tested
                    ' first, because HP <= 60 also satisfies HP <= 120.
                    If HP <= DIVISIONHP Then
                        state = StateSetTwo.FreeFlying
                        internalcounter = 0
                        mr.Y = FLYINGTOP
                        ' Heads left when R.X is less than mr.X + 56. Example: with mr.X 800 and
                        ' R.X 850, 794 < 800, so it goes left.
                        goingleft = R.X - 56 < mr.X
                        ' At a third of HP or less, the boss also drops two napalms from its
                        ' centre, one to each side, at the start of every free flight.
                        Q.Monsters.Add(New Napalm(mr.X + 32, mr.Y + 32, -3, 6, 0, 0, 80))
                        Q.Monsters.Add(New Napalm(mr.X + 32, mr.Y + 32, 3, 6, 0, 0, 80))
                    ElseIf HP <= MIDHP Then
                        state = StateSetTwo.FreeFlying
                        internalcounter = 0
                        mr.Y = FLYINGTOP
                        goingleft = R.X - 56 < mr.X
                    Else
                        ' Above MIDHP, goingleft keeps the value set at the last turn, so each
                        ' overhead flight crosses to the opposite end.
                        state = StateSetTwo.OverheadFlying
                        internalcounter = 0
                        mr.Y = FLYINGTOP
                    End If
                End If
            Case StateSetTwo.Descending
                internalcounter += 1
                ' Mirror of Ascending: 32 ticks of +8, then Y snaps to LANDINGTOP.
                mr.Offset(0, 8)
                If internalcounter >= 32 Then
                    state = StateSetTwo.OpeningDoor
                    internalcounter = 0
                    mr.Y = LANDINGTOP
                End If
            Case StateSetTwo.OverheadFlying
                ' Moves 4 units per tick; crossing from 1400 to 416 is 984 units, or 246 ticks. At
                ' the end X is clamped and goingleft flipped, so the attack faces back across the
                ' span.
                If goingleft Then
                    mr.Offset(-4, 0)
                    If mr.X <= LEFTEND Then
                        goingleft = False
                        state = StateSetTwo.Descending
                        mr.X = LEFTEND
                        internalcounter = 0
                    End If
                Else
                    mr.Offset(4, 0)
                    If mr.X >= RIGHTEND Then
                        goingleft = True
                        state = StateSetTwo.Descending
                        mr.X = RIGHTEND
                        internalcounter = 0
                    End If
                End If
            Case StateSetTwo.FreeFlying
                If goingleft Then
                    mr.Offset(-4, 0)
                    ' Also stops once the box has moved past R.X - 28 in its direction of travel,
                    ' and the flip then turns its attacks back toward R. Unlike OverheadFlying, X
                    ' is not clamped here. Example: with R.X 700 while going left, it stops once
                    ' mr.X falls below 672.
                    If mr.X <= LEFTEND OrElse R.X - 28 > mr.X Then
                        goingleft = False
                        state = StateSetTwo.Descending
                        internalcounter = 0
                    End If
                Else
                    mr.Offset(4, 0)
                    If mr.X >= RIGHTEND OrElse R.X - 28 < mr.X Then
                        goingleft = True
                        state = StateSetTwo.Descending
                        internalcounter = 0
                    End If
                End If
        End Select
    End Sub
    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            ' Returns the top-left corner of the box with z set to 0.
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
            Return MYWIDTH
        End Get
    End Property
End Class
End Namespace
