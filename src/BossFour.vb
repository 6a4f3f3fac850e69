' Runs a boss enemy through three phases timed by one shared countdown. In Attacking it fires one
' of four randomly chosen bullet patterns. In Transiting it slides between six fixed anchor points
' on two rows. In TickedOff, used once HP has fallen to a threshold, it sprays pairs of opposite
' bullets. Move is the per-tick entry point: it adds every projectile to the LevelSuite's Monsters
' list and lowers the counter once at its end, while Harm lowers HP and queues a hit sound, Dead
' reports HP at or below zero, and Draw writes one quad whose texture half alternates every eight
' ticks. The next phase is chosen only when a transit finishes, so crossing the HP threshold
' mid-attack changes nothing until the next arrival.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3
    Public Class BossFour : Implements IMonster

        ''' <summary>
        ''' Hit box and draw origin: X and Y are the top-left corner, and the size stays 96 by 96.
        ''' Transit moves it in 4-pixel Offset steps, and each arrival overwrites X and Y with an
        ''' exact anchor, so any starting drift is corrected there.
        ''' </summary>
        Dim mr As RectangleF

        ''' <summary>
        ''' Fixed size used for the box and reported by Width and Height; the SixteenShot origin
        ''' X+48, Y+48 is its centre.
        ''' </summary>
        Const MYWIDTH As Single = 96

        Const MYHEIGHT As Single = 96

        ''' <summary>
        ''' HP at or below which an arrival switches to TickedOff instead of Attacking. It is
        ''' compared only at the end of a transit, so with HP 70 the boss first finishes its current
        ''' attack or move.
        ''' </summary>
        Const ANGRYBOSSHP As Integer = 72

        ''' <summary>
        ''' Starts at 400 and, within this class, only goes down, through Harm; Dead is true once it
        ''' reaches 0 or below, so overkill that drives it negative still counts.
        ''' </summary>
        Public HP As Integer = 400

        ''' <summary>
        ''' Single countdown shared by every state and by Draw's frame choice. Move reads it and
        ''' subtracts 1 at its very end, so a value set inside Move (80 or 260) is seen one lower,
        ''' 79 or 259, on the next call. Attacking runs it down to 0, TickedOff down to -1, and
        ''' Transiting treats the range 259 down to 3 as a schedule of movement legs.
        ''' </summary>
        Dim internalcounter As Integer = 80

        ''' <summary>
        ''' Anchor the boss is leaving during a transit. It is copied from dest when a transit
        ''' starts and read only by the Transiting branch, so its initial default is never used.
        ''' </summary>
        Dim place As Positions

        ''' <summary>
        ''' Starts in Attacking, so the first call to Move begins an attack cycle with counter 80.
        ''' </summary>
        Dim mystate As BossStates = BossStates.Attacking

        ''' <summary>
        ''' Attacking and TickedOff both end by entering Transiting, and Transiting ends in one of
        ''' the other two depending on HP.
        ''' </summary>
        Private Enum BossStates
            Attacking
            Transiting
            TickedOff
        End Enum

        ''' <summary>
        ''' Declaration order matters: dest is set from Ri.Next(6), so the values 0 to 5 map to
        ''' these six members in this order.
        ''' </summary>
        Private Enum Positions
            UpperLeft
            UpperMiddle
            UpperRight
            LowerLeft
            LowerMiddle
            LowerRight
        End Enum

        ''' <summary>
        ''' Anchor coordinates: XA, XB and XC are the left, middle and right columns, and YA and YB
        ''' the upper and lower rows. The gaps fix the transit timing: XB - XA = 312 = 78 steps of
        ''' 4, XC - XA = 624 = 156 steps, and YB - YA = 200 = 50 steps.
        ''' </summary>
        Const XA As Single = 544
        Const XC As Single = 1168
        Const XB As Single = 856
        Const YA As Single = -40
        Const YB As Single = 160

        ''' <summary>
        ''' Attack patterns. Ri.Next(4) yields 0 to 3, one per member in declaration order, so the
        ''' bound in Move must match the member count.
        ''' </summary>
        Private Enum AtkSetFour
            Serpentine
            SixteenShot
            DirectNape
            HexagonMist
        End Enum

        ''' <summary>
        ''' Pattern chosen at counter 75 and fired at 60 of the same attack cycle; for Serpentine it
        ''' is also read at 58 down to 52.
        ''' </summary>
        Dim atk As AtkSetFour
        ''' <summary>
        ''' Target anchor of the next transit. Its initial LowerRight becomes place on the first
        ''' transit, so that first route is planned as if the boss started at the lower-right
        ''' anchor; the arrival snap still puts it exactly on its new anchor.
        ''' </summary>
        Dim dest As Positions = Positions.LowerRight
        ''' <summary>
        ''' One generator per boss, used for the attack choice, the next destination and the
        ''' TickedOff firing angles.
        ''' </summary>
        Dim Ri As New Random

        ''' <summary>
        ''' Only sets the starting rectangle; state, counter and HP begin from their field
        ''' initializers.
        ''' </summary>
        Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
            mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        End Sub

        Function Dead() As Boolean Implements IMonster.Dead
            Return (HP <= 0)
        End Function

        ''' <summary>
        ''' Fills four consecutive vertices from index CI, so the caller's array must have room up
        ''' to CI + 3. The quad spans 0 to 2 on X and Y at z 0 with colour -1 (all bits set); only
        ''' the texture U range changes between frames.
        ''' </summary>
        Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
            ' Picks one of two side-by-side texture halves and switches every 8 ticks: counters 79
            ' to 72 give the right half (79 Mod 16 = 15, not below 8), and 71 to 64 give the left
            ' half (71 Mod 16 = 7).
            If internalcounter Mod 16 < 8 Then
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5, 1)
            Else
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
            End If
        End Sub

        ''' <summary>
        ''' Damage depends on the shot type, with 3 for any type not listed. Nothing here blocks
        ''' damage while transiting or changes state; Move looks at HP only on arrival.
        ''' </summary>
        Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
            Select Case BY
                Case ShotTypes.ShockWave : HP -= 2
                Case ShotTypes.Aquabullet : HP -= 1
                Case ShotTypes.Napalm : HP -= 2
                Case ShotTypes.Rubberet : HP -= 4
                Case ShotTypes.Screwer : HP -= 3
                Case Else : HP -= 3
            End Select
            ' The sound is queued on the level's SonicEvents list rather than played here, and
            ' True is returned for every shot type.
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        End Function

        ReadOnly Property Height() As Single Implements IMonster.Height
            Get
                Return MYHEIGHT
            End Get
        End Property

        ''' <summary>
        ''' Constant identifier 65 reported through IMonster.
        ''' </summary>
        ReadOnly Property ID() As Integer Implements IMonster.ID
            Get
                Return 65
            End Get
        End Property

        ''' <summary>
        ''' Collision uses the full 96 by 96 box at its current position, including mid-transit.
        ''' </summary>
        Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
            Return mr.IntersectsWith(R)
        End Function

        ''' <summary>
        ''' Advances one tick of the three-state machine. Attacking and TickedOff count down and
        ''' then start a transit; Transiting follows a fixed route from place to dest and, on
        ''' arrival, picks the next state by HP. R's top-left corner is the aim point for DirectNape
        ''' and HexagonMist, and R itself is handed to each DirectBullet.
        ''' </summary>
        Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
            Dim PP As Vector2, PC As Vector2
            Dim Vel As Vector2
            Dim VelX As Single
            Dim VelY As Single
            ' Attack timeline for each cycle, by counter seen on entry: 75 chooses the pattern, 60
            ' fires it, 58, 56, 54 and 52 add Serpentine follow-ups, and 0 starts the transit.
            If mystate = BossStates.Attacking Then
                ' Choosing at 75 ensures atk is set before it is read at 60, since every cycle
                ' enters at 79 or 80.
                If internalcounter = 75 Then
                    atk = Ri.Next(4)
                ElseIf internalcounter = 60 Then
                    ' DirectNape: one Napalm launched from the point (X+50, Y+60) toward where R's
                    ' corner is on this tick.
                    If atk = AtkSetFour.DirectNape Then
                        PP = New Vector2(R.Left, R.Top)
                        PC = New Vector2(mr.X + 50, mr.Y + 60)
                        ' Vector from the spawn point to R's corner, normalised to unit length and
                        ' then scaled, so the speed is 3 whatever the distance.
                        Vel = Vector2.Subtract(PP, PC)
                        Vel.Normalize()
                        VelX = Vel.X * 3
                        VelY = Vel.Y * 3
                        Q.Monsters.Add(New Napalm(PC.X, PC.Y, VelX, VelY, 0, 0, 200))
                    ElseIf atk = AtkSetFour.HexagonMist Then
                        PP = New Vector2(R.Left, R.Top)
                        PC = New Vector2(mr.X + 50, mr.Y + 60)
                        Vel = Vector2.Subtract(PP, PC)
                        Vel.Normalize()
                        VelX = Vel.X * 2.5F
                        VelY = Vel.Y * 2.5F
                        ' Three rings of six CustomShots share the start point. The first uses
                        ' initial velocities (±2,±1) and (0,±2) with 50 as the seventh argument,
                        ' the second doubles them with 10, and the third halves them with 90. Each
                        ' ring points the same six ways: straight up, straight down and four
                        ' diagonals about 26.6 degrees from horizontal (the angle whose tangent is
                        ' 1/2).
                        Q.Monsters.Add(New CustomShot(PC.X, PC.Y, -2, -1, 0, 0, 30, 50, New Aquabullet(0, 0, VelX, VelY, 0, 0, 200)))
                        Q.Monsters.Add(New CustomShot(PC.X, PC.Y, 2, -1, 0, 0, 30, 50, New Aquabullet(0, 0, VelX, VelY, 0, 0, 200)))
                        Q.Monsters.Add(New CustomShot(PC.X, PC.Y, -2, 1, 0, 0, 30, 50, New Aquabullet(0, 0, VelX, VelY, 0, 0, 200)))
                        Q.Monsters.Add(New CustomShot(PC.X, PC.Y, 2, 1, 0, 0, 30, 50, New Aquabullet(0, 0, VelX, VelY, 0, 0, 200)))
                        Q.Monsters.Add(New CustomShot(PC.X, PC.Y, 0, 2, 0, 0, 30, 50, New Aquabullet(0, 0, VelX, VelY, 0, 0, 200)))
                        Q.Monsters.Add(New CustomShot(PC.X, PC.Y, 0, -2, 0, 0, 30, 50, New Aquabullet(0, 0, VelX, VelY, 0, 0, 200)))
                        Q.Monsters.Add(New CustomShot(PC.X, PC.Y, -3, -1.5, 0, 0, 30, 10, New Aquabullet(0, 0, VelX, VelY, 0, 0, 200)))
                        Q.Monsters.Add(New CustomShot(PC.X, PC.Y, 3, -1.5, 0, 0, 30, 10, New Aquabullet(0, 0, VelX, VelY, 0, 0, 200)))
                        Q.Monsters.Add(New CustomShot(PC.X, PC.Y, -3, 1.5, 0, 0, 30, 10, New Aquabullet(0, 0, VelX, VelY, 0, 0, 200)))
                        Q.Monsters.Add(New CustomShot(PC.X, PC.Y, 3, 1.5, 0, 0, 30, 10, New Aquabullet(0, 0, VelX, VelY, 0, 0, 200)))
                        Q.Monsters.Add(New CustomShot(PC.X, PC.Y, 0, 3, 0, 0, 30, 10, New Aquabullet(0, 0, VelX, VelY, 0, 0, 200)))
                        Q.Monsters.Add(New CustomShot(PC.X, PC.Y, 0, -3, 0, 0, 30, 10, New Aquabullet(0, 0, VelX, VelY, 0, 0, 200)))
                        Q.Monsters.Add(New CustomShot(PC.X, PC.Y, -1, -0.5, 0, 0, 30, 90, New Aquabullet(0, 0, VelX, VelY, 0, 0, 200)))
                        Q.Monsters.Add(New CustomShot(PC.X, PC.Y, 1, -0.5, 0, 0, 30, 90, New Aquabullet(0, 0, VelX, VelY, 0, 0, 200)))
                        Q.Monsters.Add(New CustomShot(PC.X, PC.Y, -1, 0.5, 0, 0, 30, 90, New Aquabullet(0, 0, VelX, VelY, 0, 0, 200)))
                        Q.Monsters.Add(New CustomShot(PC.X, PC.Y, 1, 0.5, 0, 0, 30, 90, New Aquabullet(0, 0, VelX, VelY, 0, 0, 200)))
                        Q.Monsters.Add(New CustomShot(PC.X, PC.Y, 0, 1, 0, 0, 30, 90, New Aquabullet(0, 0, VelX, VelY, 0, 0, 200)))
                        Q.Monsters.Add(New CustomShot(PC.X, PC.Y, 0, -1, 0, 0, 30, 90, New Aquabullet(0, 0, VelX, VelY, 0, 0, 200)))
                    ElseIf atk = AtkSetFour.Serpentine Then
                        Q.Monsters.Add(New DirectBullet(mr.X + 50, mr.Y + 60, R, 4, 200))
                    ElseIf atk = AtkSetFour.SixteenShot Then
                        Q.Monsters.Add(New RAShot(mr.X + 48, mr.Y + 48, 4, 0, 0, 0, 240))
                        Q.Monsters.Add(New RAShot(mr.X + 48, mr.Y + 48, 0, 4, 0, 0, 240))
                        Q.Monsters.Add(New RAShot(mr.X + 48, mr.Y + 48, -4, 0, 0, 0, 240))
                        Q.Monsters.Add(New RAShot(mr.X + 48, mr.Y + 48, 0, -4, 0, 0, 240))
                        ' 45-degree diagonals: VelX = VelY ≈ 2.83. Mapping (x, y) to (y, -x) turns
                        ' a vector by 90 degrees, so each group of four covers a full turn from
                        ' one base vector.
                        VelX = Math.Cos(Math.PI / 4) * 4
                        VelY = Math.Sin(Math.PI / 4) * 4
                        Q.Monsters.Add(New RAShot(mr.X + 48, mr.Y + 48, VelX, VelY, 0, 0, 240))
                        Q.Monsters.Add(New RAShot(mr.X + 48, mr.Y + 48, VelY, -VelX, 0, 0, 240))
                        Q.Monsters.Add(New RAShot(mr.X + 48, mr.Y + 48, -VelX, -VelY, 0, 0, 240))
                        Q.Monsters.Add(New RAShot(mr.X + 48, mr.Y + 48, -VelY, VelX, 0, 0, 240))
                        ' 22.5-degree set: (≈3.70, ≈1.53) and its three 90-degree turns point at
                        ' 22.5, 292.5, 202.5 and 112.5 degrees, measured from +X toward +Y.
                        VelX = Math.Cos(Math.PI / 8) * 4
                        VelY = Math.Sin(Math.PI / 8) * 4
                        Q.Monsters.Add(New RAShot(mr.X + 48, mr.Y + 48, VelX, VelY, 0, 0, 240))
                        Q.Monsters.Add(New RAShot(mr.X + 48, mr.Y + 48, VelY, -VelX, 0, 0, 240))
                        Q.Monsters.Add(New RAShot(mr.X + 48, mr.Y + 48, -VelX, -VelY, 0, 0, 240))
                        Q.Monsters.Add(New RAShot(mr.X + 48, mr.Y + 48, -VelY, VelX, 0, 0, 240))
                        ' The base vector mirrored, (VelX, -VelY) at 337.5 degrees, plus its turns
                        ' at 247.5, 157.5 and 67.5, fills the remaining four gaps.
                        Q.Monsters.Add(New RAShot(mr.X + 48, mr.Y + 48, VelX, -VelY, 0, 0, 240))
                        Q.Monsters.Add(New RAShot(mr.X + 48, mr.Y + 48, VelY, VelX, 0, 0, 240))
                        Q.Monsters.Add(New RAShot(mr.X + 48, mr.Y + 48, -VelX, VelY, 0, 0, 240))
                        Q.Monsters.Add(New RAShot(mr.X + 48, mr.Y + 48, -VelY, -VelX, 0, 0, 240))
                    End If
                ElseIf (internalcounter Mod 2 = 0) AndAlso (internalcounter < 60) AndAlso (internalcounter >= 52) Then
                    If atk = AtkSetFour.Serpentine Then
                        Q.Monsters.Add(New DirectBullet(mr.X + 50, mr.Y + 60, R, internalcounter / 15.0F, 200))
                    End If
                ElseIf internalcounter <= 0 Then
                    mystate = BossStates.Transiting
                    place = dest
                    dest = Ri.Next(6)
                    ' 260 is the transit budget. It is seen as 259 on the next tick, and the
                    ' longest route (50 steps up, 156 across, 50 down) arrives at 3, before the
                    ' counter runs out.
                    internalcounter = 80 + 30 + 120 + 30
                End If
            ElseIf mystate = BossStates.TickedOff Then
                ' Starting from counter 79, a pair fires at 75, 70 and so on down to 0: 16 pairs,
                ' 32 bullets. The multiple-of-5 test comes first, so at 0 the pair still fires and
                ' the transit starts one tick later, at -1.
                If internalcounter Mod 5 = 0 Then
                    Dim NewAtk As Integer = Ri.Next(360)
                    VelX = Math.Cos(NewAtk * Math.PI / 180)
                    VelY = Math.Sin(NewAtk * Math.PI / 180)
                    ' Two Rubberets fly in exactly opposite directions at speed 2 from a random
                    ' whole-degree angle between 0 and 359; the last argument is 80 * 3.75 = 300.
                    Q.Monsters.Add(New Rubberet(mr.X + 50, mr.Y + 60, VelX * 2, VelY * 2, 0, 0, 80 * 3.75))
                    Q.Monsters.Add(New Rubberet(mr.X + 50, mr.Y + 60, -(VelX * 2), -(VelY * 2), 0, 0, 80 * 3.75))
                ElseIf internalcounter <= 0 Then
                    mystate = BossStates.Transiting
                    place = dest
                    dest = Ri.Next(6)
                    internalcounter = 80 + 30 + 120 + 30
                End If
            ElseIf mystate = BossStates.Transiting Then
                Select Case place

                    ' From lower-left every route climbs first. To LowerMiddle, for example, it
                    ' moves up at 259 to 210 (200 px), right at 209 to 132 (312 px) and down at
                    ' 131 to 82 (200 px), then arrives at 81.
                    Case Positions.LowerLeft
                        Select Case dest
                            ' Same anchor: there is no travel, and the snap happens on the first
                            ' transit tick.
                            Case Positions.LowerLeft
                                internalcounter = 80
                                mr.X = XA : mr.Y = YB
                                ' The TickedOff choice is made only on arrival; because HP only
                                ' falls within this class, once taken it is taken on every later
                                ' arrival too.
                                If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                            Case Positions.LowerMiddle
                                If internalcounter >= 210 Then
                                    mr.Offset(0, -4)
                                ElseIf internalcounter >= 40 + 60 + 30 + 2 Then
                                    mr.Offset(4, 0)
                                ElseIf internalcounter >= 82 Then
                                    mr.Offset(0, 4)
                                Else
                                    internalcounter = 80
                                    mr.X = XB : mr.Y = YB
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            ' Two column steps: right at 209 to 54 is 156 ticks, 624 px from XA to
                            ' XC, then down at 53 to 4, arriving at 3.
                            Case Positions.LowerRight
                                If internalcounter >= 210 Then
                                    mr.Offset(0, -4)
                                ElseIf internalcounter >= 54 Then
                                    mr.Offset(4, 0)
                                ElseIf internalcounter >= 4 Then
                                    mr.Offset(0, 4)
                                Else
                                    internalcounter = 80
                                    mr.X = XC : mr.Y = YB
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            ' Upper-row targets skip the descent, so arrival comes right after the
                            ' last climb or horizontal band, at 209, 131 or 53.
                            Case Positions.UpperLeft
                                If internalcounter >= 210 Then
                                    mr.Offset(0, -4)
                                Else
                                    internalcounter = 80
                                    mr.X = XA : mr.Y = YA
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            Case Positions.UpperMiddle
                                If internalcounter >= 210 Then
                                    mr.Offset(0, -4)
                                ElseIf internalcounter >= 40 + 60 + 30 + 2 Then
                                    mr.Offset(4, 0)
                                Else
                                    internalcounter = 80
                                    mr.X = XB : mr.Y = YA
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            Case Positions.UpperRight
                                If internalcounter >= 210 Then
                                    mr.Offset(0, -4)
                                ElseIf internalcounter >= 54 Then
                                    mr.Offset(4, 0)
                                Else
                                    internalcounter = 80
                                    mr.X = XC : mr.Y = YA
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                        End Select
                    ' From lower-middle the shape is the same (climb, across, descend), with
                    ' single-column horizontal legs to the left or right at 209 to 132.
                    Case Positions.LowerMiddle
                        Select Case dest
                            Case Positions.LowerLeft
                                If internalcounter >= 210 Then
                                    mr.Offset(0, -4)
                                ElseIf internalcounter >= 40 + 60 + 30 + 2 Then
                                    mr.Offset(-4, 0)
                                ElseIf internalcounter >= 82 Then
                                    mr.Offset(0, 4)
                                Else
                                    internalcounter = 80
                                    mr.X = XA : mr.Y = YB
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            Case Positions.LowerMiddle
                                internalcounter = 80
                                mr.X = XB : mr.Y = YB
                                If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                            Case Positions.LowerRight
                                If internalcounter >= 210 Then
                                    mr.Offset(0, -4)
                                ElseIf internalcounter >= 40 + 60 + 30 + 2 Then
                                    mr.Offset(4, 0)
                                ElseIf internalcounter >= 82 Then
                                    mr.Offset(0, 4)
                                Else
                                    internalcounter = 80
                                    mr.X = XC : mr.Y = YB
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            Case Positions.UpperLeft
                                If internalcounter >= 210 Then
                                    mr.Offset(0, -4)
                                ElseIf internalcounter >= 40 + 60 + 30 + 2 Then
                                    mr.Offset(-4, 0)
                                Else
                                    internalcounter = 80
                                    mr.X = XA : mr.Y = YA
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            Case Positions.UpperMiddle
                                If internalcounter >= 210 Then
                                    mr.Offset(0, -4)
                                Else
                                    internalcounter = 80
                                    mr.X = XB : mr.Y = YA
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            Case Positions.UpperRight
                                If internalcounter >= 210 Then
                                    mr.Offset(0, -4)
                                ElseIf internalcounter >= 40 + 60 + 30 + 2 Then
                                    mr.Offset(4, 0)
                                Else
                                    internalcounter = 80
                                    mr.X = XC : mr.Y = YA
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                        End Select
                    ' From lower-right the routes mirror those from lower-left, moving left;
                    ' two-column legs use 209 to 54.
                    Case Positions.LowerRight
                        Select Case dest
                            Case Positions.LowerLeft
                                If internalcounter >= 210 Then
                                    mr.Offset(0, -4)
                                ElseIf internalcounter >= 54 Then
                                    mr.Offset(-4, 0)
                                ElseIf internalcounter >= 4 Then
                                    mr.Offset(0, 4)
                                Else
                                    internalcounter = 80
                                    mr.X = XA : mr.Y = YB
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            Case Positions.LowerMiddle
                                If internalcounter >= 210 Then
                                    mr.Offset(0, -4)
                                ElseIf internalcounter >= 40 + 60 + 30 + 2 Then
                                    mr.Offset(-4, 0)
                                ElseIf internalcounter >= 82 Then
                                    mr.Offset(0, 4)
                                Else
                                    internalcounter = 80
                                    mr.X = XB : mr.Y = YB
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            Case Positions.LowerRight
                                internalcounter = 80
                                mr.X = XC : mr.Y = YB
                                If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                            Case Positions.UpperLeft
                                If internalcounter >= 210 Then
                                    mr.Offset(0, -4)
                                ElseIf internalcounter >= 54 Then
                                    mr.Offset(-4, 0)
                                Else
                                    internalcounter = 80
                                    mr.X = XA : mr.Y = YA
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            Case Positions.UpperMiddle
                                If internalcounter >= 210 Then
                                    mr.Offset(0, -4)
                                ElseIf internalcounter >= 40 + 60 + 30 + 2 Then
                                    mr.Offset(-4, 0)
                                Else
                                    internalcounter = 80
                                    mr.X = XB : mr.Y = YA
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            Case Positions.UpperRight
                                If internalcounter >= 210 Then
                                    mr.Offset(0, -4)
                                Else
                                    internalcounter = 80
                                    mr.X = XC : mr.Y = YA
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                        End Select
                    ' From the upper row there is no climb: lower-left is a straight 50-tick drop
                    ' at 259 to 210, arriving at 209.
                    Case Positions.UpperLeft
                        Select Case dest
                            Case Positions.LowerLeft
                                If internalcounter >= 210 Then
                                    mr.Offset(0, 4)
                                Else
                                    internalcounter = 80
                                    mr.X = XA : mr.Y = YB
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            ' To LowerMiddle: right at 259 to 182 (78 ticks, 312 px), down at 181
                            ' to 132 (50 ticks), arriving at 131.
                            Case Positions.LowerMiddle
                                If internalcounter >= 182 Then
                                    mr.Offset(4, 0)
                                ElseIf internalcounter >= 132 Then
                                    mr.Offset(0, 4)
                                Else
                                    internalcounter = 80
                                    mr.X = XB : mr.Y = YB
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            ' Two columns: right at 259 to 104 (156 ticks), down at 103 to 54,
                            ' arriving at 53.
                            Case Positions.LowerRight
                                If internalcounter >= 104 Then
                                    mr.Offset(4, 0)
                                ElseIf internalcounter >= 54 Then
                                    mr.Offset(0, 4)
                                Else
                                    internalcounter = 80
                                    mr.X = XC : mr.Y = YB
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            Case Positions.UpperLeft
                                internalcounter = 80
                                mr.X = XA : mr.Y = YA
                                If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                            Case Positions.UpperMiddle
                                If internalcounter >= 182 Then
                                    mr.Offset(4, 0)
                                Else
                                    internalcounter = 80
                                    mr.X = XB : mr.Y = YA
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            Case Positions.UpperRight
                                If internalcounter >= 104 Then
                                    mr.Offset(4, 0)
                                Else
                                    internalcounter = 80
                                    mr.X = XC : mr.Y = YA
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                        End Select
                    ' From upper-middle every horizontal leg is a single column, at 259 to 182,
                    ' followed for lower targets by the drop at 181 to 132.
                    Case Positions.UpperMiddle
                        Select Case dest
                            Case Positions.LowerLeft
                                If internalcounter >= 182 Then
                                    mr.Offset(-4, 0)
                                ElseIf internalcounter >= 132 Then
                                    mr.Offset(0, 4)
                                Else
                                    internalcounter = 80
                                    mr.X = XA : mr.Y = YB
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            ' Directly below: a drop at 259 to 210, arriving at 209.
                            Case Positions.LowerMiddle
                                If internalcounter >= 210 Then
                                    mr.Offset(0, 4)
                                Else
                                    internalcounter = 80
                                    mr.X = XB : mr.Y = YB
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            Case Positions.LowerRight
                                If internalcounter >= 182 Then
                                    mr.Offset(4, 0)
                                ElseIf internalcounter >= 132 Then
                                    mr.Offset(0, 4)
                                Else
                                    internalcounter = 80
                                    mr.X = XC : mr.Y = YB
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            Case Positions.UpperLeft
                                If internalcounter >= 182 Then
                                    mr.Offset(-4, 0)
                                Else
                                    internalcounter = 80
                                    mr.X = XA : mr.Y = YA
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            Case Positions.UpperMiddle
                                internalcounter = 80
                                mr.X = XB : mr.Y = YA
                                If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                            Case Positions.UpperRight
                                If internalcounter >= 182 Then
                                    mr.Offset(4, 0)
                                Else
                                    internalcounter = 80
                                    mr.X = XC : mr.Y = YA
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                        End Select
                    ' From upper-right the routes mirror those from upper-left, moving left.
                    Case Positions.UpperRight
                        Select Case dest
                            Case Positions.LowerLeft
                                If internalcounter >= 104 Then
                                    mr.Offset(-4, 0)
                                ElseIf internalcounter >= 54 Then
                                    mr.Offset(0, 4)
                                Else
                                    internalcounter = 80
                                    mr.X = XA : mr.Y = YB
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            Case Positions.LowerMiddle
                                If internalcounter >= 182 Then
                                    mr.Offset(-4, 0)
                                ElseIf internalcounter >= 132 Then
                                    mr.Offset(0, 4)
                                Else
                                    internalcounter = 80
                                    mr.X = XB : mr.Y = YB
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            Case Positions.LowerRight
                                If internalcounter >= 210 Then
                                    mr.Offset(0, 4)
                                Else
                                    internalcounter = 80
                                    mr.X = XC : mr.Y = YB
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            Case Positions.UpperLeft
                                If internalcounter >= 104 Then
                                    mr.Offset(-4, 0)
                                Else
                                    internalcounter = 80
                                    mr.X = XA : mr.Y = YA
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            Case Positions.UpperMiddle
                                If internalcounter >= 182 Then
                                    mr.Offset(-4, 0)
                                Else
                                    internalcounter = 80
                                    mr.X = XB : mr.Y = YA
                                    If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                                End If
                            Case Positions.UpperRight
                                internalcounter = 80
                                mr.X = XC : mr.Y = YA
                                If HP <= ANGRYBOSSHP Then mystate = BossStates.TickedOff Else mystate = BossStates.Attacking
                        End Select
                End Select
            End If
            ' Runs after every state branch, including an arrival that just set 80, which is why
            ' each new attack cycle is seen starting at 79.
            internalcounter -= 1
        End Sub

        ''' <summary>
        ''' Top-left corner of the box as a 3D vector with z = 0, not its centre.
        ''' </summary>
        ReadOnly Property Position() As Vector3 Implements IMonster.Position
            Get
                Return New Vector3(mr.X, mr.Y, 0)
            End Get
        End Property

        ''' <summary>
        ''' RectangleF is a structure, so callers receive a copy and cannot move the boss through
        ''' it.
        ''' </summary>
        ReadOnly Property Rect() As RectangleF Implements IMonster.Rect
            Get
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
