' Drives a 128×256 enemy with 2450 HP that walks sideways and cycles through seven projectile
' attacks, then replaces itself with a PhaseThree when its HP runs out. Harm lowers HP by shot
' type. Each Move call reads HP to trigger sideways steps, to double the attack timer's pace below
' a quarter of max HP, to pick the next attack from HP Mod 7, and to detect defeat. Attacks are
' timed by exact values of internalcounter and spawn their projectiles by adding them to
' Q.Monsters. The sprite frame is shared: Move advances it only while stepping, and Draw turns it
' into texture coordinates.
Imports Microsoft.DirectX

Namespace Project3
Public Class PhaseTwo
    Implements IMonster
    ''' <summary>
    ''' Attack timer, counted in Move calls since the current attack started; each attack acts on
    ''' exact values and resets it to 0 when the next attack is chosen.
    ''' </summary>
    Private internalcounter As Integer
    ''' <summary>
    ''' Sprite cell 0–7; Move advances it only while a step is in progress and returns it to 0 when
    ''' the step ends, and Draw maps it to a region of the texture.
    ''' </summary>
    Private frame As Integer
    ''' <summary>
    ''' Move calls since the last frame advance; every 4 calls the frame moves on by one.
    ''' </summary>
    Private ifctr As Integer
    ''' <summary>
    ''' Lowered by Harm and read by Move for the step bands, the double-speed timer, the next-attack
    ''' choice and the switch to PhaseThree.
    ''' </summary>
    Public HP As Integer
    Private mr As RectangleF
    ''' <summary>
    ''' Set by Move from the screen edge or the HP bands, and cleared once a step's eighth frame is
    ''' done; stepleft takes precedence when both are set.
    ''' </summary>
    Private stepleft As Boolean
    Private stepright As Boolean
    ''' <summary>
    ''' Reported by Dead; Move sets it when HP reaches zero or below.
    ''' </summary>
    Private kill As Boolean
    ''' <summary>
    ''' Starts at the enum's zero value, so the first attack cycle is always ReflectBeam.
    ''' </summary>
    Private atk As AtkSetEight
    Private Const MYWIDTH As Single = 128.0!
    Private Const MYHEIGHT As Single = 256.0!
    Private Const ATKCOUNT As Integer = 7
    Private Const MAXHP As Integer = 2450
    ''' <summary>
    ''' 2450 / 4 = 612.5, truncated; below this HP the attack timer runs twice as fast.
    ''' </summary>
    Private Const QTRHP As Integer = 612
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
        ' Xo and Yo become the top-left corner of the hit rectangle.
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        HP = MAXHP
    End Sub
    ''' <summary>
    ''' Member order matters: Move assigns HP Mod ATKCOUNT directly to atk, so values 0–6 map in
    ''' this order, and ATKCOUNT equals the seven members.
    ''' </summary>
    Private Enum AtkSetEight
        ReflectBeam
        BeamCannon
        RoomNape
        GuardianSquirm
        MultifacetedBeam
        Chartrusen
        ChromeSpritz
    End Enum
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return kill
    End Function
    ''' <summary>
    ''' Fills four vertices starting at CI, so vs must have room for CI + 3. The quad spans 0–2 in x
    ''' and y and does not depend on mr. The colour -1 sets every ARGB bit.
    ''' </summary>
    Public Sub Draw(ByRef vs() As Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' Column offset in a 4×2 sprite sheet, e.g. frame 6 gives 6 Mod 4 = 2, so u runs from 0.5
        ' to 0.75; frames 4–7 use the lower half (v 0.5–1).
        Dim vx As Single = ((frame Mod 4) * 0.25!)
        If frame < 4 Then
            vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0.0!, 0.0!, 0.0!, -1, vx + 0.0!, 0.0!)
            vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0.0!, 2.0!, 0.0!, -1, vx + 0.0!, 0.5!)
            vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2.0!, 0.0!, 0.0!, -1, vx + 0.25!, 0.0!)
            vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2.0!, 2.0!, 0.0!, -1, vx + 0.25!, 0.5!)
        Else
            vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0.0!, 0.0!, 0.0!, -1, vx + 0.0!, 0.5!)
            vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0.0!, 2.0!, 0.0!, -1, vx + 0.0!, 1.0!)
            vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2.0!, 0.0!, 0.0!, -1, vx + 0.25!, 0.5!)
            vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2.0!, 2.0!, 0.0!, -1, vx + 0.25!, 1.0!)
        End If
    End Sub
    ''' <summary>
    ''' Damage per hit is 4 for ForceMod, 2 for Aquabullet, Corkwheel and Stonebullet, and 1 for the
    ''' other listed types. Each listed type also queues a ShotHit sound and returns True.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        ' A shot type not listed here falls through the Select, so the function returns False with
        ' HP and sounds unchanged.
        Select Case BY
            Case ShotTypes.Aquabullet
                HP -= 2
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Corkwheel
                HP -= 2
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.ForceMod
                HP -= 4
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Napalm
                HP -= 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Pearl
                HP -= 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Plasma
                HP -= 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Rubberet
                HP -= 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Screwer
                HP -= 1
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
    End Function
    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 105
        End Get
    End Property
    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function
    ''' <summary>
    ''' Called once per update. In order, it handles defeat, starts and continues sideways steps,
    ''' advances the attack timer, and runs whichever branch of the current attack matches the
    ''' timer. R is the target rectangle that aimed shots use at the moment they spawn.
    ''' </summary>
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' There is no early exit, so stepping and attacks still run for the rest of this call
        ' after the PhaseThree is added.
        If HP <= 0 Then                             'go to next phase
            kill = True
            Q.Monsters.Add(New PhaseThree(mr.X + 28.0!, 224.0))
            Q.AutoMessages(0) = New AutoMessage(0, 14)
        End If
        ' Only when idle: if the right edge is past x = 2000, a left step starts, which pulls the
        ' enemy back toward the area that right steps are limited to.
        If Not (stepleft Or stepright) Then
            If mr.Right > 2000.0! Then stepleft = True
        End If
        ' The single-line Else If chain checks the exclusive HP bands in order and sets at most
        ' one flag per call. While HP stays inside a band, a new step starts again each time the
        ' previous one finishes.
        If HP < 2150 AndAlso HP > 2100 Then stepleft = True Else If HP < 1620 AndAlso HP > 1600 Then stepright = True Else If HP < 1460 AndAlso HP > 1400 Then stepleft = True Else If HP < 933 AndAlso HP > 900 Then stepright = True Else If HP < 300 AndAlso HP > 275 Then stepleft = True
        ' A step starting from frame 0 and ifctr 0 lasts 8 frames × 4 calls = 32 calls and moves
        ' 32 px left, one pixel per call.
        If stepleft Then
            mr.Offset(-1.0!, 0.0!)
            ifctr += 1
            If ifctr >= 4 Then
                ifctr = 0
                frame += 1
                If frame = 8 Then
                    frame = 0
                    stepleft = False
                End If
            End If
        ElseIf stepright Then
            ' A right step still plays its full animation, but it stops moving once the right edge
            ' reaches x = 2000.
            If mr.Right < 2000.0! Then mr.Offset(1.0!, 0.0!)
            ifctr += 1
            If ifctr >= 4 Then
                ifctr = 0
                frame += 1
                If frame = 8 Then
                    frame = 0
                    stepright = False
                End If
            End If
        End If
        ' Below QTRHP, an even counter gains 2 per call, and an odd one gains 1 once, which makes
        ' it even. Every exact threshold below is even, so none of them is skipped at double
        ' speed.
        If HP < QTRHP AndAlso internalcounter Mod 2 = 0 Then
            internalcounter += 2
        Else
            internalcounter += 1
        End If
        ' Fires Rubberets at speed 4.5 from the point (mr.X + 64, mr.Y + 64) toward (R.X + 8, R.Y
        ' + 8); Xd and Yd are that difference rearranged.
        If atk = AtkSetEight.ReflectBeam Then
            ' At normal pace, multiples of 5 from 100 to 200 give 21 shots over 100 calls; at
            ' double pace, only the even multiples (100, 110, …, 200) are reached, giving 11 shots
            ' in 50 calls.
            If internalcounter >= 100 AndAlso internalcounter <= 200 AndAlso internalcounter Mod 5 = 0 Then
                Dim Xd As Single = R.X - mr.X + 8 - 64.0!
                Dim Yd As Single = R.Y - mr.Y + 8 - 64.0!
                Dim L As Double = Math.Atan2(Yd, Xd)
                Q.Monsters.Add(New Rubberet(mr.X + 64.0!, mr.Y + 64.0!, 4.5 * Math.Cos(L), 4.5 * Math.Sin(L), 0.0!, 0.0!, 800))
            ElseIf internalcounter = 250 Then
                ' The next attack depends on the current HP, e.g. HP 2000 gives 2000 Mod 7 = 5
                ' (Chartrusen), and full HP 2450 gives 0 (ReflectBeam again).
                atk = HP Mod ATKCOUNT
                internalcounter = 0
            End If
        ElseIf atk = AtkSetEight.BeamCannon Then
            ' Three volleys of 8 ForceMods at timer values 50, 100 and 150. Each volley is a
            ' cluster within 48 px of its anchor, anchored 0, 100 and 200 px down the body. All
            ' shots drift left at 1.8–2.2 with a vertical spread of ±0.2.
            If internalcounter = 50 Then
                Q.Monsters.Add(New ForceMod(mr.X + 16.0!, mr.Y, -2.1!, -0.2!, 0.0!, 0.0!, 400))
                Q.Monsters.Add(New ForceMod(mr.X, mr.Y + 16.0!, -2.2!, -0.1!, 0.0!, 0.0!, 400))
                Q.Monsters.Add(New ForceMod(mr.X + 32.0!, mr.Y, -1.9!, -0.2!, 0.0!, 0.0!, 400))
                Q.Monsters.Add(New ForceMod(mr.X, mr.Y + 32.0!, -2.2!, 0.1!, 0.0!, 0.0!, 400))
                Q.Monsters.Add(New ForceMod(mr.X + 16.0!, mr.Y + 48.0!, -2.1!, 0.2!, 0.0!, 0.0!, 400))
                Q.Monsters.Add(New ForceMod(mr.X + 48.0!, mr.Y + 16.0!, -1.8!, -0.1!, 0.0!, 0.0!, 400))
                Q.Monsters.Add(New ForceMod(mr.X + 32.0!, mr.Y + 48.0!, -1.9!, 0.2!, 0.0!, 0.0!, 400))
                Q.Monsters.Add(New ForceMod(mr.X + 48.0!, mr.Y + 32.0!, -1.8!, 0.1!, 0.0!, 0.0!, 400))
            ElseIf internalcounter = 100 Then
                Q.Monsters.Add(New ForceMod(mr.X + 16.0!, mr.Y + 100.0!, -2.1!, -0.2!, 0.0!, 0.0!, 400))
                Q.Monsters.Add(New ForceMod(mr.X, mr.Y + 16.0! + 100.0!, -2.2!, -0.1!, 0.0!, 0.0!, 400))
                Q.Monsters.Add(New ForceMod(mr.X + 32.0!, mr.Y + 100.0!, -1.9!, -0.2!, 0.0!, 0.0!, 400))
                Q.Monsters.Add(New ForceMod(mr.X, mr.Y + 32.0! + 100.0!, -2.2!, 0.1!, 0.0!, 0.0!, 400))
                Q.Monsters.Add(New ForceMod(mr.X + 16.0!, mr.Y + 48.0! + 100.0!, -2.1!, 0.2!, 0.0!, 0.0!, 400))
                Q.Monsters.Add(New ForceMod(mr.X + 48.0!, mr.Y + 16.0! + 100.0!, -1.8!, -0.1!, 0.0!, 0.0!, 400))
                Q.Monsters.Add(New ForceMod(mr.X + 32.0!, mr.Y + 48.0! + 100.0!, -1.9!, 0.2!, 0.0!, 0.0!, 400))
                Q.Monsters.Add(New ForceMod(mr.X + 48.0!, mr.Y + 32.0! + 100.0!, -1.8!, 0.1!, 0.0!, 0.0!, 400))
            ElseIf internalcounter = 150 Then
                Q.Monsters.Add(New ForceMod(mr.X + 16.0!, mr.Y + 200.0!, -2.1!, -0.2!, 0.0!, 0.0!, 400))
                Q.Monsters.Add(New ForceMod(mr.X, mr.Y + 16.0! + 200.0!, -2.2!, -0.1!, 0.0!, 0.0!, 400))
                Q.Monsters.Add(New ForceMod(mr.X + 32.0!, mr.Y + 200.0!, -1.9!, -0.2!, 0.0!, 0.0!, 400))
                Q.Monsters.Add(New ForceMod(mr.X, mr.Y + 32.0! + 200.0!, -2.2!, 0.1!, 0.0!, 0.0!, 400))
                Q.Monsters.Add(New ForceMod(mr.X + 16.0!, mr.Y + 48.0! + 200.0!, -2.1!, 0.2!, 0.0!, 0.0!, 400))
                Q.Monsters.Add(New ForceMod(mr.X + 48.0!, mr.Y + 16.0! + 200.0!, -1.8!, -0.1!, 0.0!, 0.0!, 400))
                Q.Monsters.Add(New ForceMod(mr.X + 32.0!, mr.Y + 48.0! + 200.0!, -1.9!, 0.2!, 0.0!, 0.0!, 400))
                Q.Monsters.Add(New ForceMod(mr.X + 48.0!, mr.Y + 32.0! + 200.0!, -1.8!, 0.1!, 0.0!, 0.0!, 400))
            ElseIf internalcounter = 160 Then
                atk = HP Mod ATKCOUNT
                internalcounter = 0
            End If
        ElseIf atk = AtkSetEight.RoomNape Then
            ' At timer 100, emits 16 shots of speed 4 from (mr.X + 64, mr.Y + 128); MYWIDTH
            ' supplies the 128, which is half of MYHEIGHT, so they start at the rectangle's
            ' centre. Each shot carries a DirectNape built with R.
            If internalcounter = 100 Then
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, 4.0!, 0.0!, 0.0!, 0.0!, 20, 10, New DirectNape(0.0!, 0.0!, R, 1.0!, 600)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, 0.0!, 4.0!, 0.0!, 0.0!, 20, 10, New DirectNape(0.0!, 0.0!, R, 1.0!, 600)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, -4.0!, 0.0!, 0.0!, 0.0!, 20, 10, New DirectNape(0.0!, 0.0!, R, 1.0!, 600)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, 0.0!, -4.0!, 0.0!, 0.0!, 20, 10, New DirectNape(0.0!, 0.0!, R, 1.0!, 600)))
                ' The cardinal vectors, the π/4 pairs and the π/8 pairs with their swapped and
                ' negated forms together cover all 16 multiples of 22.5°; for π/8, X ≈ 3.70 and Y
                ' ≈ 1.53.
                Dim X As Single = CSng(4.0! * Math.Cos(Math.PI / 4.0))
                Dim Y As Single = CSng(4.0! * Math.Sin(Math.PI / 4.0))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, X, Y, 0.0!, 0.0!, 20, 10, New DirectNape(0.0!, 0.0!, R, 1.0!, 600)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, Y, -X, 0.0!, 0.0!, 20, 10, New DirectNape(0.0!, 0.0!, R, 1.0!, 600)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, -X, -Y, 0.0!, 0.0!, 20, 10, New DirectNape(0.0!, 0.0!, R, 1.0!, 600)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, -Y, X, 0.0!, 0.0!, 20, 10, New DirectNape(0.0!, 0.0!, R, 1.0!, 600)))
                X = CSng(4.0! * Math.Cos(Math.PI / 8.0))
                Y = CSng(4.0! * Math.Sin(Math.PI / 8.0))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, X, Y, 0.0!, 0.0!, 20, 10, New DirectNape(0.0!, 0.0!, R, 1.0!, 600)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, Y, -X, 0.0!, 0.0!, 20, 10, New DirectNape(0.0!, 0.0!, R, 1.0!, 600)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, -X, -Y, 0.0!, 0.0!, 20, 10, New DirectNape(0.0!, 0.0!, R, 1.0!, 600)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, -Y, X, 0.0!, 0.0!, 20, 10, New DirectNape(0.0!, 0.0!, R, 1.0!, 600)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, X, -Y, 0.0!, 0.0!, 20, 10, New DirectNape(0.0!, 0.0!, R, 1.0!, 600)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, Y, X, 0.0!, 0.0!, 20, 10, New DirectNape(0.0!, 0.0!, R, 1.0!, 600)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, -X, Y, 0.0!, 0.0!, 20, 10, New DirectNape(0.0!, 0.0!, R, 1.0!, 600)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, -Y, -X, 0.0!, 0.0!, 20, 10, New DirectNape(0.0!, 0.0!, R, 1.0!, 600)))
            ElseIf internalcounter = 250 Then
                atk = HP Mod ATKCOUNT
                internalcounter = 0
            End If
        ElseIf atk = AtkSetEight.GuardianSquirm Then
            ' At timer 10, places 8 Squirms down the left edge, 32 px apart from mr.Y to mr.Y +
            ' 224 (MYWIDTH again supplies 128); the attack ends at 100.
            If internalcounter = 10 Then
                Q.Monsters.Add(New Squirm(mr.X, mr.Y, 3.0!))
                Q.Monsters.Add(New Squirm(mr.X, mr.Y + 32.0!, 3.0!))
                Q.Monsters.Add(New Squirm(mr.X, mr.Y + 64.0!, 3.0!))
                Q.Monsters.Add(New Squirm(mr.X, mr.Y + 96.0!, 3.0!))
                Q.Monsters.Add(New Squirm(mr.X, mr.Y + MYWIDTH, 3.0!))
                Q.Monsters.Add(New Squirm(mr.X, mr.Y + 160.0!, 3.0!))
                Q.Monsters.Add(New Squirm(mr.X, mr.Y + 192.0!, 3.0!))
                Q.Monsters.Add(New Squirm(mr.X, mr.Y + 224.0!, 3.0!))
            ElseIf internalcounter = 100 Then
                atk = HP Mod ATKCOUNT
                internalcounter = 0
            End If
        ElseIf atk = AtkSetEight.MultifacetedBeam Then
            ' Each of the three volleys sends 20 carriers at speed 4 from the centre (mr.X + 64,
            ' mr.Y + 64) toward a fixed point. X / Cos(angl) is the distance to that point, so
            ' steps is the number of calls needed to reach it. Example: mr at (736, 336) aimed at
            ' (500, 0) gives X = -300 and Y = -400, a distance of 500, so steps = 125.
            If internalcounter = 20 Then
                Dim X As Single = 500.0! - mr.X - 64.0!
                Dim Y As Single = 0.0! - mr.Y - 64.0!
                Dim angl As Double = Math.Atan2(Y, X)
                ' The payload direction is fixed at spawn time as the vector (R.X - 600, R.Y + 8);
                ' the later volleys use (R.X - 400, R.Y + 8 - 1000) and (R.X - 1800, R.Y + 100).
                Dim Xd As Single = R.X - 600
                Dim Yd As Single = R.Y + 8 - 0
                Dim L As Double = Math.Atan2(Yd, Xd)
                Dim steps As Integer = CInt(X / Math.Cos(angl)) \ 4
                For i As Integer = 0 To 19
                    ' The 20 carriers in a volley are identical except for the argument 200 + 8 ×
                    ' i, which runs from 200 to 352.
                    Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + 64.0!, 4.0! * Math.Cos(angl), 4.0! * Math.Sin(angl), 0.0!, 0.0!, steps, 200 + 8 * i, New Plasma(0.0!, 0.0!, 5.0! * Math.Cos(L), 5.0! * Math.Sin(L), 0.0!, 0.0!, 500)))
                Next
            ElseIf internalcounter = 40 Then
                Dim X As Single = 500.0! - mr.X - 64.0!
                Dim Y As Single = 1000.0! - mr.Y - 64.0!
                Dim angl As Double = Math.Atan2(Y, X)
                Dim Xd As Single = R.X - 400
                Dim Yd As Single = R.Y + 8 - 1000
                Dim L As Double = Math.Atan2(Yd, Xd)
                Dim steps As Integer = CInt(X / Math.Cos(angl)) \ 4
                For i As Integer = 0 To 19
                    Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + 64.0!, 4.0! * Math.Cos(angl), 4.0! * Math.Sin(angl), 0.0!, 0.0!, steps, 200 + 8 * i, New ForceMod(0.0!, 0.0!, 5.0! * Math.Cos(L), 5.0! * Math.Sin(L), 0.0!, 0.0!, 500)))
                Next
            ElseIf internalcounter = 60 Then
                Dim X As Single = 1800.0! - mr.X - 64.0!
                Dim Y As Single = 0.0! - mr.Y - 64.0!
                Dim angl As Double = Math.Atan2(Y, X)
                Dim Xd As Single = R.X - 1800.0!
                Dim Yd As Single = R.Y + 100 - 0
                Dim L As Double = Math.Atan2(Yd, Xd)
                Dim steps As Integer = CInt(X / Math.Cos(angl)) \ 4
                For i As Integer = 0 To 19
                    Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + 64.0!, 4.0! * Math.Cos(angl), 4.0! * Math.Sin(angl), 0.0!, 0.0!, steps, 200 + 8 * i, New Aquabullet(0.0!, 0.0!, 5.0! * Math.Cos(L), 5.0! * Math.Sin(L), 0.0!, 0.0!, 500)))
                Next
            ElseIf internalcounter = 100 Then
                ' Two DirectBullets built with R from the centre point, at speeds 2.0 and 1.9.
                Q.Monsters.Add(New DirectBullet(mr.X + 64.0!, mr.Y + MYWIDTH, R, 2.0!, 400))
                Q.Monsters.Add(New DirectBullet(mr.X + 64.0!, mr.Y + MYWIDTH, R, 1.9!, 400))
            ElseIf internalcounter = 250 Then
                atk = HP Mod ATKCOUNT
                internalcounter = 0
            End If
        ElseIf atk = AtkSetEight.Chartrusen Then
            ' Fires the same 16-direction ring as RoomNape twice, at 10 and 110. The payload
            ' differs by direction group: DirectBullet on the cardinal directions, DirectNape on
            ' the diagonals and DirectAquaBullet on the π/8 directions, all built with R, 4.0 and
            ' 60.
            If internalcounter = 10 OrElse internalcounter = 110 Then
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, 4.0!, 0.0!, 0.0!, 0.0!, 20, 10, New DirectBullet(0.0!, 0.0!, R, 4.0!, 60)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, 0.0!, 4.0!, 0.0!, 0.0!, 20, 10, New DirectBullet(0.0!, 0.0!, R, 4.0!, 60)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, -4.0!, 0.0!, 0.0!, 0.0!, 20, 10, New DirectBullet(0.0!, 0.0!, R, 4.0!, 60)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, 0.0!, -4.0!, 0.0!, 0.0!, 20, 10, New DirectBullet(0.0!, 0.0!, R, 4.0!, 60)))
                Dim X As Single = CSng(4.0! * Math.Cos(Math.PI / 4.0))
                Dim Y As Single = CSng(4.0! * Math.Sin(Math.PI / 4.0))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, X, Y, 0.0!, 0.0!, 20, 10, New DirectNape(0.0!, 0.0!, R, 4.0!, 60)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, Y, -X, 0.0!, 0.0!, 20, 10, New DirectNape(0.0!, 0.0!, R, 4.0!, 60)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, -X, -Y, 0.0!, 0.0!, 20, 10, New DirectNape(0.0!, 0.0!, R, 4.0!, 60)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, -Y, X, 0.0!, 0.0!, 20, 10, New DirectNape(0.0!, 0.0!, R, 4.0!, 60)))
                X = CSng(4.0! * Math.Cos(Math.PI / 8.0))
                Y = CSng(4.0! * Math.Sin(Math.PI / 8.0))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, X, Y, 0.0!, 0.0!, 20, 10, New DirectAquaBullet(0.0!, 0.0!, R, 4.0!, 60)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, Y, -X, 0.0!, 0.0!, 20, 10, New DirectAquaBullet(0.0!, 0.0!, R, 4.0!, 60)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, -X, -Y, 0.0!, 0.0!, 20, 10, New DirectAquaBullet(0.0!, 0.0!, R, 4.0!, 60)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, -Y, X, 0.0!, 0.0!, 20, 10, New DirectAquaBullet(0.0!, 0.0!, R, 4.0!, 60)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, X, -Y, 0.0!, 0.0!, 20, 10, New DirectAquaBullet(0.0!, 0.0!, R, 4.0!, 60)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, Y, X, 0.0!, 0.0!, 20, 10, New DirectAquaBullet(0.0!, 0.0!, R, 4.0!, 60)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, -X, Y, 0.0!, 0.0!, 20, 10, New DirectAquaBullet(0.0!, 0.0!, R, 4.0!, 60)))
                Q.Monsters.Add(New CustomShot(mr.X + 64.0!, mr.Y + MYWIDTH, -Y, -X, 0.0!, 0.0!, 20, 10, New DirectAquaBullet(0.0!, 0.0!, R, 4.0!, 60)))
            ElseIf internalcounter = 150 Then
                atk = HP Mod ATKCOUNT
                internalcounter = 0
            End If
        ElseIf atk = AtkSetEight.ChromeSpritz Then
            ' Eight Corkwheels at speed 6, one every 20 calls from 20 to 160, each aimed from
            ' (mr.X + 64, mr.Y + 128) at (R.X + 8, R.Y + 8) as R stands at that call. The angular
            ' offsets run -0.3, +0.3, -0.2, +0.2, -0.1, +0.1, -0.1 and finally 0 radians, so the
            ' shots alternate sides and close in on the aim.
            If internalcounter = 20 Then
                Dim Xd As Single = R.X + 8 - mr.X - 64.0!
                Dim Yd As Single = R.Y + 8 - mr.Y - MYWIDTH
                Dim L As Double = Math.Atan2(Yd, Xd)
                Q.Monsters.Add(New Corkwheel(mr.X + 64.0!, mr.Y + MYWIDTH, 6.0! * Math.Cos(L - 0.3), 6.0! * Math.Sin(L - 0.3), 0.0!, 0.0!, 350))
            ElseIf internalcounter = 40 Then
                Dim Xd As Single = R.X + 8 - mr.X - 64.0!
                Dim Yd As Single = R.Y + 8 - mr.Y - MYWIDTH
                Dim L As Double = Math.Atan2(Yd, Xd)
                Q.Monsters.Add(New Corkwheel(mr.X + 64.0!, mr.Y + MYWIDTH, 6.0! * Math.Cos(L + 0.3), 6.0! * Math.Sin(L + 0.3), 0.0!, 0.0!, 350))
            ElseIf internalcounter = 60 Then
                Dim Xd As Single = R.X + 8 - mr.X - 64.0!
                Dim Yd As Single = R.Y + 8 - mr.Y - MYWIDTH
                Dim L As Double = Math.Atan2(Yd, Xd)
                Q.Monsters.Add(New Corkwheel(mr.X + 64.0!, mr.Y + MYWIDTH, 6.0! * Math.Cos(L - 0.2), 6.0! * Math.Sin(L - 0.2), 0.0!, 0.0!, 350))
            ElseIf internalcounter = 80 Then
                Dim Xd As Single = R.X + 8 - mr.X - 64.0!
                Dim Yd As Single = R.Y + 8 - mr.Y - MYWIDTH
                Dim L As Double = Math.Atan2(Yd, Xd)
                Q.Monsters.Add(New Corkwheel(mr.X + 64.0!, mr.Y + MYWIDTH, 6.0! * Math.Cos(L + 0.2), 6.0! * Math.Sin(L + 0.2), 0.0!, 0.0!, 350))
            ElseIf internalcounter = 100 Then
                Dim Xd As Single = R.X + 8 - mr.X - 64.0!
                Dim Yd As Single = R.Y + 8 - mr.Y - MYWIDTH
                Dim L As Double = Math.Atan2(Yd, Xd)
                Q.Monsters.Add(New Corkwheel(mr.X + 64.0!, mr.Y + MYWIDTH, 6.0! * Math.Cos(L - 0.1), 6.0! * Math.Sin(L - 0.1), 0.0!, 0.0!, 350))
            ElseIf internalcounter = 120 Then
                Dim Xd As Single = R.X + 8 - mr.X - 64.0!
                Dim Yd As Single = R.Y + 8 - mr.Y - MYWIDTH
                Dim L As Double = Math.Atan2(Yd, Xd)
                Q.Monsters.Add(New Corkwheel(mr.X + 64.0!, mr.Y + MYWIDTH, 6.0! * Math.Cos(L + 0.1), 6.0! * Math.Sin(L + 0.1), 0.0!, 0.0!, 350))
            ElseIf internalcounter = 140 Then
                Dim Xd As Single = R.X + 8 - mr.X - 64.0!
                Dim Yd As Single = R.Y + 8 - mr.Y - MYWIDTH
                Dim L As Double = Math.Atan2(Yd, Xd)
                Q.Monsters.Add(New Corkwheel(mr.X + 64.0!, mr.Y + MYWIDTH, 6.0! * Math.Cos(L - 0.1), 6.0! * Math.Sin(L - 0.1), 0.0!, 0.0!, 350))
            ElseIf internalcounter = 160 Then
                Dim Xd As Single = R.X + 8 - mr.X - 64.0!
                Dim Yd As Single = R.Y + 8 - mr.Y - MYWIDTH
                Dim L As Double = Math.Atan2(Yd, Xd)
                Q.Monsters.Add(New Corkwheel(mr.X + 64.0!, mr.Y + MYWIDTH, 6.0! * Math.Cos(L), 6.0! * Math.Sin(L), 0.0!, 0.0!, 350))
            ElseIf internalcounter = 200 Then
                atk = HP Mod ATKCOUNT
                internalcounter = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Top-left corner of the hit rectangle, with z fixed at 0.
    ''' </summary>
    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0.0!)
        End Get
    End Property
    ''' <summary>
    ''' RectangleF is a structure, so callers receive a copy and cannot move the enemy through it.
    ''' </summary>
    Public ReadOnly Property Rect() As RectangleF Implements IMonster.Rect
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
