' A boss enemy that stands at one of three fixed spots, fires a randomly chosen bullet pattern,
' then jumps and walks to another spot and starts over. Move drives everything from one tick
' counter. In an attacking state it picks a pattern on tick 1, fires on tick 2 and on some even
' ticks up to 56, and on tick 58 chooses a move. In a moving state it jumps on tick 1 (and on tick
' 126 for the long moves) and snaps to the destination spot when the move ends. After that state
' logic, the same call walks the boss with wall push-out, then applies gravity and landing against
' platforms, walls and crates, while Harm and Draw read and change the same fields.
Imports Microsoft.DirectX

Namespace Project3
Public Class BossFive
    Implements IMonster

    ''' <summary>
    ''' Hit box and position in one rectangle, 16 wide by 32 tall. Every movement step offsets it,
    ''' and collision, aiming and projectile spawn points all read from it.
    ''' </summary>
    Private mr As RectangleF
    ''' <summary>
    ''' Hit points. Harm subtracts 0 to 4 per hit, so 450 takes at least 113 Screwer or Corkwheel
    ''' hits (112 × 4 = 448) or 450 ShockWave hits.
    ''' </summary>
    Public HP As Integer = 450

    ''' <summary>
    ''' Tick counter for the current phase. Move increments it first and resets it to 0 when an
    ''' attack cycle ends (tick 58) or a move ends (tick 126 or 251), so the next call sees 1 again;
    ''' Draw also uses it for the walk animation.
    ''' </summary>
    Private internalcounter As Integer
    ''' <summary>
    ''' goleft and goright are set only by the moving states and cleared when a move finishes, so
    ''' the boss never walks while attacking. jumping means vertical physics is active.
    ''' </summary>
    Private goleft, goright, jumping As Boolean
    ''' <summary>
    ''' Facing, used for the sprite and for the horizontal sign of several patterns. It is aimed at
    ''' R on tick 1 of each attack cycle, forced by each moving state, and flipped by wall
    ''' push-outs.
    ''' </summary>
    Private lookleft As Boolean = True
    ''' <summary>
    ''' Only read by Draw, where it shifts the sprite frame by 20.
    ''' </summary>
    Private attacked As Boolean
    ''' <summary>
    ''' veloc is the vertical speed applied while jumping, with negative meaning up. le and re are
    ''' the left and right edges of the surface last landed on, used to start a fall when the boss
    ''' walks past an edge.
    ''' </summary>
    Private veloc, le, re As Single

    ''' <summary>
    ''' Pattern chosen on tick 1 of each attack cycle and read on every later tick of that cycle.
    ''' </summary>
    Private attack As AtkSetFive
    ''' <summary>
    ''' Starts in the middle attacking state whatever position the constructor is given, so the
    ''' first cycle fires from there and the first move is BtoA or BtoC.
    ''' </summary>
    Private state As MyStates = MyStates.AttackingB

    ''' <summary>
    ''' Generator passed in by the caller; it decides the pattern, the next spot and RainShare's
    ''' random values.
    ''' </summary>
    Private rng As Random

    ''' <summary>
    ''' The ten values run 0 to 9 in order, which is what lets rng.Next(10) in Move reach every
    ''' pattern with equal chance.
    ''' </summary>
    Private Enum AtkSetFive
        RainShare = 0
        Serpentine
        LongitudeFan
        LatitudeFan
        NapalmSpray
        NapalmSpritz
        Spread
        ScrewMeteor
        PlasticBeam
        SleepSquare
    End Enum

    ''' <summary>
    ''' Three attacking states, one per spot, and six moving states named source-to-destination.
    ''' </summary>
    Private Enum MyStates
        AttackingA
        AttackingB
        AttackingC
        AtoB
        AtoC
        BtoA
        BtoC
        CtoA
        CtoB
    End Enum

    ''' <summary>
    ''' Spot A. The three X values are 250 apart, which equals 125 walking ticks times MOVESPEED 2,
    ''' so a one-gap move covers exactly the distance and the A-C moves cover 500 in 250 ticks.
    ''' </summary>
    Private Const PTAX As Single = 954
    Private Const PTAY As Single = -200

    ''' <summary>
    ''' Spot B, which is also the fixed horizontal origin of every RainShare drop.
    ''' </summary>
    Private Const PTBX As Single = 1204
    Private Const PTBY As Single = -224

    Private Const PTCX As Single = 1454
    Private Const PTCY As Single = -200

    ''' <summary>
    ''' Jump impulse and per-tick gravity. Starting at -21.08 and adding 0.38 each tick, the
    ''' per-tick step stays negative for 55 ticks, and those steps sum to a rise of about 574.2
    ''' before the fall begins.
    ''' </summary>
    Private Const JUMPSPEED As Single = -21.08
    Private Const MOVESPEED As Single = 2
    Private Const GRAVITY As Single = 0.38

    ''' <summary>
    ''' Hit box size. MYHEIGHT is also the texture column count in Draw and the outer offset in
    ''' ScrewMeteor.
    ''' </summary>
    Private Const MYWIDTH As Single = 16
    Private Const MYHEIGHT As Single = 32

    ''' <summary>
    ''' Half sizes locate the box centre, the spawn point of most projectiles.
    ''' </summary>
    Private Const HALFWIDTH As Single = 8
    Private Const HALFHEIGHT As Single = 16

    ''' <summary>
    ''' Builds the box at Xo,Yo with the fixed size. The boss starts not jumping, so it stays at
    ''' that height until the first move's jump, or a walk past an edge, turns gravity on.
    ''' </summary>
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Ri As Random)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        internalcounter = 0
        rng = Ri
    End Sub

    ''' <summary>
    ''' Dead once HP reaches zero or below; Harm can push HP negative, for example 1 minus a Screwer
    ''' hit gives -3.
    ''' </summary>
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return (HP <= 0)
    End Function

    ''' <summary>
    ''' Writes one textured quad into vs at CI through CI+3, so the caller must have four slots
    ''' there. The corners span 0 to mysize in local coordinates, and mr is not read here, so these
    ''' vertices carry no position of their own.
    ''' </summary>
    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Dim xval As Single
        Dim mysize As Single = 2
        Dim yval As Single = 0

        ' Frame choice. While airborne it is 8 facing left or 9 facing right. Otherwise it is a
        ' four-frame walk cycle in columns 0-3 (left) or 4-7 (right), each frame held for 4 ticks,
        ' and attacked shifts any of these by 20.
        If jumping Then
            If lookleft Then
                xval = 8
            Else
                xval = 9
            End If
            If attacked Then
                xval += 20
            End If
        Else
            If lookleft Then
                ' Worked example: internalcounter 13 gives 13 Mod 16 = 13, then 13 \ 4 = 3, so
                ' frame 3; tick 16 wraps back to frame 0. The cycle restarts whenever Move resets
                ' the counter.
                xval = (internalcounter Mod 16) \ 4
                If attacked Then
                    xval += 20
                End If
            Else
                xval = 4 + ((internalcounter Mod 16) \ 4)
                If attacked Then
                    xval += 20
                End If
            End If
        End If

        ' U runs from xval/32 to (xval+1)/32, so the sheet is read as 32 equal columns; frame 3
        ' spans 0.09375 to 0.125. V covers the full height from 0 to 1.
        vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, xval / MYHEIGHT, yval)
        vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, mysize, 0, Color.White.ToArgb, xval / MYHEIGHT, yval + 1)
        vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(mysize, 0, 0, Color.White.ToArgb, (xval + 1) / MYHEIGHT, yval)
        vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(mysize, mysize, 0, Color.White.ToArgb, (xval + 1) / MYHEIGHT, yval + 1)
    End Sub

    ''' <summary>
    ''' Every branch plays a sound and returns True. Aquabullet and Rubberet deal no damage and play
    ''' the defend sound; the other listed types deal 1, 3 or 4. ISpd is not read.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        Select Case BY
            Case ShotTypes.ShockWave
                HP -= 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Aquabullet
                Q.SonicEvents.Add(SonicEventType.ShotDefend)
                Return True
            Case ShotTypes.Napalm
                HP -= 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Rubberet
                Q.SonicEvents.Add(SonicEventType.ShotDefend)
                Return True
            Case ShotTypes.Screwer
                HP -= 4
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.ForceMod
                HP -= 3
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Corkwheel
                HP -= 4
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            ' Any ShotTypes value not named above deals 2.
            Case Else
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

    ''' <summary>
    ''' Fixed identifier reported through IMonster.
    ''' </summary>
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 72
        End Get
    End Property

    ''' <summary>
    ''' Plain overlap test against the current hit box.
    ''' </summary>
    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    ''' <summary>
    ''' One simulation tick. R is the rectangle the boss faces and aims at, and Q supplies the
    ''' projectile list, wall sets and platforms. The order matters: state logic runs first and may
    ''' snap mr or start a jump, then horizontal walking, then vertical physics, so a jump started
    ''' this tick already moves this tick.
    ''' </summary>
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move

        ' Incremented before any check, so each phase's first call sees 1.
        internalcounter += 1

        ' Attack cycle. Tick 1 chooses, tick 2 fires the opening volley, even ticks 4 to 24 add
        ' follow-ups for four patterns, even ticks up to 56 continue Serpentine alone, and tick 58
        ' ends the cycle; odd ticks after 1 do nothing.
        If state = MyStates.AttackingA Or state = MyStates.AttackingB Or state = MyStates.AttackingC Then

            If internalcounter = 1 Then
                ' The random Integer 0-9 becomes the pattern through implicit conversion to the
                ' enum.
                Dim t As Integer = rng.Next(10)
                attack = t

                ' Faces left when R starts left of the boss. This facing holds for the whole
                ' cycle, since walking, and with it the push-outs that flip it, is off while
                ' attacking.
                lookleft = (R.Left < mr.Left)
            ElseIf internalcounter = 2 Then
                ' Opening volley on tick 2, one tick after the facing is set.
                Select Case attack
                    Case AtkSetFive.RainShare

                        ' RainShare: 40 identical drops, each with its own random values, all from
                        ' spot B's X at height -500 whichever spot the boss stands on. xs only
                        ' passes the facing to the inner Aquabullet.
                        Dim xs As Single
                        If lookleft Then
                            xs = -1
                        Else
                            xs = 1
                        End If
                        ' 12 - 24 * NextDouble lies in (-12, 12] because NextDouble is in [0, 1).
                        ' rng.Next(500) adds a second random value from 0 to 499 per shot.
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))
                        Q.Monsters.Add(New CustomShot(PTBX, -500, 12 - (CType(24 * rng.NextDouble(), Single)), 0, 0, 0, 60, rng.Next(500), New Aquabullet(0, 0, xs, 3, 0, 0.03125, 400)))

                        Exit Select
                    Case AtkSetFive.Serpentine

                        ' Serpentine: one DirectBullet from the box centre, targeting R with a
                        ' speed argument of 5. The same shot repeats on every even tick through
                        ' 56, 28 shots in all.
                        Q.Monsters.Add(New DirectBullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, R, 5, 300))

                        Exit Select
                    Case AtkSetFive.LongitudeFan

                        ' LongitudeFan: 13 bullets in a vertical column from 150 above to 150
                        ' below the centre, in steps of 25, all moving 3 per tick toward the
                        ' facing side.
                        Dim xs As Single
                        If lookleft Then
                            xs = -3
                        Else
                            xs = 3
                        End If

                        ' The sixth argument is the vertical offset divided by -5000. A shot 50
                        ' above the centre gets 0.01 and one 150 below gets -0.03, so each value
                        ' has the sign opposite its offset and grows with distance.
                        Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs, 0, 0, 0, 250))
                        Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 50, xs, 0, 0, 0.01, 250))
                        Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT + 50, xs, 0, 0, -0.01, 250))
                        Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 25, xs, 0, 0, 0.005, 250))
                        Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT + 25, xs, 0, 0, -0.005, 250))
                        Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 100, xs, 0, 0, 0.02, 250))
                        Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT + 100, xs, 0, 0, -0.02, 250))
                        Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 75, xs, 0, 0, 0.015, 250))
                        Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT + 75, xs, 0, 0, -0.015, 250))
                        Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 150, xs, 0, 0, 0.03, 250))
                        Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT + 150, xs, 0, 0, -0.03, 250))
                        Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 125, xs, 0, 0, 0.025, 250))
                        Q.Monsters.Add(New Bullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT + 125, xs, 0, 0, -0.025, 250))

                        Exit Select

                    Case AtkSetFive.LatitudeFan

                        ' LatitudeFan: 10 bullets from the centre, five each way with horizontal
                        ' speeds 1 to 5, whatever the facing. The fifth argument is minus the
                        ' speed over 100, so 5 gets -0.05 and -3 gets 0.03.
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

                        Exit Select

                    Case AtkSetFive.NapalmSpray

                        ' NapalmSpray: the heading runs from the boss's corner to R's corner
                        ' through Atan2(dy, dx). This first shot is turned 0.2 radians one way and
                        ' the tick 10 shot 0.2 the other way, both at 4.5.
                        Dim xd As Single = R.X - mr.X
                        Dim yd As Single = R.Y - mr.Y
                        Dim hed As Double = Math.Atan2(yd, xd)

                        Q.Monsters.Add(New Napalm(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 4.5 * Math.Cos(hed - 0.2), 4.5 * Math.Sin(hed - 0.2), 0, 0, 350))
                        Exit Select
                    Case AtkSetFive.NapalmSpritz

                        ' NapalmSpritz: each shot starts at a point shifted vertically from the
                        ' boss and is aimed from that shifted point, here 100 above. Later ticks
                        ' use +100, -60, +60, -20 and +20, so six shots reach toward R from
                        ' different heights.
                        Dim xd As Single = R.X - mr.X
                        Dim yd As Single = R.Y - (mr.Y - 100)
                        Dim hed As Double = Math.Atan2(yd, xd)

                        Q.Monsters.Add(New Napalm(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 100, 1.5 * Math.Cos(hed), 1.5 * Math.Sin(hed), 0, 0, 350))

                        Exit Select
                    Case AtkSetFive.Spread

                        ' Spread: the direction to R's corner is normalised and scaled to 5. vel \
                        ' 5 is how many steps of 5 cover the distance; R 300 to the right gives
                        ' direction (1, 0), velocity (5, 0) and 60.
                        Dim pt As New Vector2(R.Left, R.Top)
                        Dim pt2 As New Vector2(mr.X, mr.Y)
                        Dim vec As Vector2 = Vector2.Subtract(pt, pt2)
                        ' The distance converted to Integer, used only for the integer division
                        ' below.
                        Dim vel As Integer = vec.Length
                        vec.Normalize()

                        ' Five groups of five shots share the aimed path and differ only in the
                        ' eighth argument: 1, 6, 11, 16 and 21. Within a group, the inner
                        ' Aquabullets take horizontal values -1, -0.5, 0, 0.5 and 1, each with
                        ' vertical -6.
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 1, New Aquabullet(0, 0, -0.5, -6, 0, 0.1, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 1, New Aquabullet(0, 0, 0.5, -6, 0, 0.1, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 1, New Aquabullet(0, 0, -1, -6, 0, 0.1, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 1, New Aquabullet(0, 0, 1, -6, 0, 0.1, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 1, New Aquabullet(0, 0, 0, -6, 0, 0.1, 300)))

                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 6, New Aquabullet(0, 0, -0.5, -6, 0, 0.1, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 6, New Aquabullet(0, 0, 0.5, -6, 0, 0.1, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 6, New Aquabullet(0, 0, -1, -6, 0, 0.1, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 6, New Aquabullet(0, 0, 1, -6, 0, 0.1, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 6, New Aquabullet(0, 0, 0, -6, 0, 0.1, 300)))

                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 11, New Aquabullet(0, 0, -0.5, -6, 0, 0.1, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 11, New Aquabullet(0, 0, 0.5, -6, 0, 0.1, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 11, New Aquabullet(0, 0, -1, -6, 0, 0.1, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 11, New Aquabullet(0, 0, 1, -6, 0, 0.1, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 11, New Aquabullet(0, 0, 0, -6, 0, 0.1, 300)))

                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 16, New Aquabullet(0, 0, -0.5, -6, 0, 0.1, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 16, New Aquabullet(0, 0, 0.5, -6, 0, 0.1, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 16, New Aquabullet(0, 0, -1, -6, 0, 0.1, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 16, New Aquabullet(0, 0, 1, -6, 0, 0.1, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 16, New Aquabullet(0, 0, 0, -6, 0, 0.1, 300)))

                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 21, New Aquabullet(0, 0, -0.5, -6, 0, 0.1, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 21, New Aquabullet(0, 0, 0.5, -6, 0, 0.1, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 21, New Aquabullet(0, 0, -1, -6, 0, 0.1, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 21, New Aquabullet(0, 0, 1, -6, 0, 0.1, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y, vec.X * 5, vec.Y * 5, 0, 0, vel \ 5, 21, New Aquabullet(0, 0, 0, -6, 0, 0.1, 300)))

                        Exit Select
                    Case AtkSetFive.ScrewMeteor

                        ' ScrewMeteor: eight Screwers in a plus shape around the centre, at 8 and
                        ' at MYHEIGHT (32) to the left, right, above and below. All share the same
                        ' (xs, 4) motion.
                        Dim xs As Single
                        If lookleft Then
                            xs = -3
                        Else
                            xs = 3
                        End If

                        Q.Monsters.Add(New Screwer(mr.X + HALFWIDTH - 8, mr.Y + HALFHEIGHT, xs, 4, 0, 0, 250))
                        Q.Monsters.Add(New Screwer(mr.X + HALFWIDTH + 8, mr.Y + HALFHEIGHT, xs, 4, 0, 0, 250))
                        Q.Monsters.Add(New Screwer(mr.X + HALFWIDTH - MYHEIGHT, mr.Y + HALFHEIGHT, xs, 4, 0, 0, 250))
                        Q.Monsters.Add(New Screwer(mr.X + HALFWIDTH + MYHEIGHT, mr.Y + HALFHEIGHT, xs, 4, 0, 0, 250))

                        Q.Monsters.Add(New Screwer(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 8, xs, 4, 0, 0, 250))
                        Q.Monsters.Add(New Screwer(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT + 8, xs, 4, 0, 0, 250))
                        Q.Monsters.Add(New Screwer(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - MYHEIGHT, xs, 4, 0, 0, 250))
                        Q.Monsters.Add(New Screwer(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT + MYHEIGHT, xs, 4, 0, 0, 250))

                        Exit Select

                    Case AtkSetFive.PlasticBeam
                        ' PlasticBeam: a Rubberet aimed at R at speed 2. Even ticks through 12
                        ' repeat it with a rising sixth argument, and ticks 14 to 24 switch to
                        ' speed 4, for 12 shots in all.
                        Dim pt As New Vector2(R.Left, R.Top)
                        Dim pt2 As New Vector2(mr.X, mr.Y)
                        Dim vec As Vector2 = Vector2.Subtract(pt, pt2)
                        vec.Normalize()

                        Q.Monsters.Add(New Rubberet(mr.X, mr.Y, 2 * vec.X, 2 * vec.Y, 0, 0, 300))

                        Exit Select

                    Case AtkSetFive.SleepSquare

                        ' SleepSquare: 25 shots forming a 5 by 5 grid of velocities around (xs,
                        ' 0), using offsets of 0, ±0.125 and ±0.25 on each axis.
                        Dim xs As Single
                        If lookleft Then
                            xs = -2
                        Else
                            xs = 2
                        End If

                        ' Across the grid, the eighth argument takes each value from 1 to 25
                        ' exactly once, in a mixed order. Each shot carries an inner DirectBullet
                        ' targeting R as passed on this tick.
                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs, 0, 0, 0.01, 200, 1, New DirectBullet(0, 0, R, 4.5, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs - 0.25, 0, 0, 0.01, 200, 11, New DirectBullet(0, 0, R, 4.5, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs + 0.25, 0, 0, 0.01, 200, 19, New DirectBullet(0, 0, R, 4.5, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs - 0.125, 0, 0, 0.01, 200, 2, New DirectBullet(0, 0, R, 4.5, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs + 0.125, 0, 0, 0.01, 200, 6, New DirectBullet(0, 0, R, 4.5, 300)))

                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs, 0.25, 0, 0.01, 200, 23, New DirectBullet(0, 0, R, 4.5, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs - 0.25, 0.25, 0, 0.01, 200, 25, New DirectBullet(0, 0, R, 4.5, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs + 0.25, 0.25, 0, 0.01, 200, 21, New DirectBullet(0, 0, R, 4.5, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs - 0.125, 0.25, 0, 0.01, 200, 24, New DirectBullet(0, 0, R, 4.5, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs + 0.125, 0.25, 0, 0.01, 200, 22, New DirectBullet(0, 0, R, 4.5, 300)))

                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs, -0.25, 0, 0.01, 200, 15, New DirectBullet(0, 0, R, 4.5, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs - 0.25, -0.25, 0, 0.01, 200, 13, New DirectBullet(0, 0, R, 4.5, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs + 0.25, -0.25, 0, 0.01, 200, 17, New DirectBullet(0, 0, R, 4.5, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs - 0.125, -0.25, 0, 0.01, 200, 14, New DirectBullet(0, 0, R, 4.5, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs + 0.125, -0.25, 0, 0.01, 200, 16, New DirectBullet(0, 0, R, 4.5, 300)))

                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs, 0.125, 0, 0.01, 200, 8, New DirectBullet(0, 0, R, 4.5, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs - 0.25, 0.125, 0, 0.01, 200, 10, New DirectBullet(0, 0, R, 4.5, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs + 0.25, 0.125, 0, 0.01, 200, 20, New DirectBullet(0, 0, R, 4.5, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs - 0.125, 0.125, 0, 0.01, 200, 9, New DirectBullet(0, 0, R, 4.5, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs + 0.125, 0.125, 0, 0.01, 200, 7, New DirectBullet(0, 0, R, 4.5, 300)))

                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs, -0.125, 0, 0.01, 200, 4, New DirectBullet(0, 0, R, 4.5, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs - 0.25, -0.125, 0, 0.01, 200, 12, New DirectBullet(0, 0, R, 4.5, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs + 0.25, -0.125, 0, 0.01, 200, 18, New DirectBullet(0, 0, R, 4.5, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs - 0.125, -0.125, 0, 0.01, 200, 3, New DirectBullet(0, 0, R, 4.5, 300)))
                        Q.Monsters.Add(New CustomShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, xs + 0.125, -0.125, 0, 0.01, 200, 5, New DirectBullet(0, 0, R, 4.5, 300)))

                        Exit Select

                End Select

            ElseIf internalcounter = 4 Then

                ' Tick 4 follow-ups. Serpentine and PlasticBeam fire on every even tick from 2 to
                ' 24, while NapalmSpray and NapalmSpritz fire only on ticks 2, 6, 10, 14, 18 and
                ' 22.
                Select Case attack

                    Case AtkSetFive.Serpentine

                        Q.Monsters.Add(New DirectBullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, R, 5, 300))

                    Case AtkSetFive.PlasticBeam

                        Dim pt As New Vector2(R.Left, R.Top)
                        Dim pt2 As New Vector2(mr.X, mr.Y)
                        Dim vec As Vector2 = Vector2.Subtract(pt, pt2)
                        vec.Normalize()

                        ' Second beam shot. The sixth argument goes 0, 0.005, 0.01, 0.015, 0.02,
                        ' 0.025 over ticks 2 to 12.
                        Q.Monsters.Add(New Rubberet(mr.X, mr.Y, 2 * vec.X, 2 * vec.Y, 0, 0.005, 300))

                End Select

            ElseIf internalcounter = 6 Then

                ' Tick 6 adds the second shot of both napalm patterns alongside the two
                ' every-other-tick patterns.
                Select Case attack

                    Case AtkSetFive.Serpentine
                        Q.Monsters.Add(New DirectBullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, R, 5, 300))
                        Exit Select
                    Case AtkSetFive.PlasticBeam
                        Dim pt As New Vector2(R.Left, R.Top)
                        Dim pt2 As New Vector2(mr.X, mr.Y)
                        Dim vec As Vector2 = Vector2.Subtract(pt, pt2)
                        vec.Normalize()

                        Q.Monsters.Add(New Rubberet(mr.X, mr.Y, 2 * vec.X, 2 * vec.Y, 0, 0.01, 300))
                        Exit Select
                    Case AtkSetFive.NapalmSpray

                        Dim xd As Single = R.X - mr.X
                        Dim yd As Single = R.Y - mr.Y
                        Dim hed As Double = Math.Atan2(yd, xd)

                        ' The cosine is scaled by 4.5 and the sine by 1.5, so this shot's
                        ' direction matches the aimed heading only when that heading is
                        ' horizontal. Its final argument is 100, not 350.
                        Q.Monsters.Add(New Napalm(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 4.5 * Math.Cos(hed), 1.5 * Math.Sin(hed), 0, 0, 100))

                        Exit Select
                    Case AtkSetFive.NapalmSpritz

                        Dim xd As Single = R.X - mr.X
                        ' Aimed from 100 below the boss, mirroring the tick 2 shot from 100 above.
                        Dim yd As Single = R.Y - (mr.Y + 100)
                        Dim hed As Double = Math.Atan2(yd, xd)

                        Q.Monsters.Add(New Napalm(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT + 100, 1.5 * Math.Cos(hed), 1.5 * Math.Sin(hed), 0, 0, 350))

                        Exit Select

                End Select

            ElseIf internalcounter = 8 Then

                ' Tick 8: only the two every-other-tick patterns fire.
                Select Case attack

                    Case AtkSetFive.Serpentine

                        Q.Monsters.Add(New DirectBullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, R, 5, 300))

                    Case AtkSetFive.PlasticBeam

                        Dim pt As New Vector2(R.Left, R.Top)
                        Dim pt2 As New Vector2(mr.X, mr.Y)
                        Dim vec As Vector2 = Vector2.Subtract(pt, pt2)
                        vec.Normalize()

                        Q.Monsters.Add(New Rubberet(mr.X, mr.Y, 2 * vec.X, 2 * vec.Y, 0, 0.015, 300))

                End Select

            ElseIf internalcounter = 10 Then

                ' Tick 10 brings the third napalm shots.
                Select Case attack

                    Case AtkSetFive.Serpentine
                        Q.Monsters.Add(New DirectBullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, R, 5, 300))
                        Exit Select
                    Case AtkSetFive.PlasticBeam
                        Dim pt As New Vector2(R.Left, R.Top)
                        Dim pt2 As New Vector2(mr.X, mr.Y)
                        Dim vec As Vector2 = Vector2.Subtract(pt, pt2)
                        vec.Normalize()

                        Q.Monsters.Add(New Rubberet(mr.X, mr.Y, 2 * vec.X, 2 * vec.Y, 0, 0.02, 300))
                        Exit Select
                    Case AtkSetFive.NapalmSpray

                        Dim xd As Single = R.X - mr.X
                        Dim yd As Single = R.Y - mr.Y
                        Dim hed As Double = Math.Atan2(yd, xd)

                        ' Mirror of the tick 2 spray shot, turned +0.2 radians instead of -0.2.
                        Q.Monsters.Add(New Napalm(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 4.5 * Math.Cos(hed + 0.2), 4.5 * Math.Sin(hed + 0.2), 0, 0, 350))

                        Exit Select
                    Case AtkSetFive.NapalmSpritz

                        Dim xd As Single = R.X - mr.X
                        Dim yd As Single = R.Y - (mr.Y - 60)
                        Dim hed As Double = Math.Atan2(yd, xd)

                        Q.Monsters.Add(New Napalm(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 60, 1.5 * Math.Cos(hed), 1.5 * Math.Sin(hed), 0, 0, 350))

                        Exit Select
                End Select

            ElseIf internalcounter = 12 Then

                ' Tick 12 is the last speed-2 beam shot.
                Select Case attack

                    Case AtkSetFive.Serpentine

                        Q.Monsters.Add(New DirectBullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, R, 5, 300))

                    Case AtkSetFive.PlasticBeam

                        Dim pt As New Vector2(R.Left, R.Top)
                        Dim pt2 As New Vector2(mr.X, mr.Y)
                        Dim vec As Vector2 = Vector2.Subtract(pt, pt2)
                        vec.Normalize()

                        Q.Monsters.Add(New Rubberet(mr.X, mr.Y, 2 * vec.X, 2 * vec.Y, 0, 0.025, 300))

                End Select

            ElseIf internalcounter = 14 Then

                ' Tick 14 starts the slower napalm round and the faster beam round.
                Select Case attack

                    Case AtkSetFive.Serpentine
                        Q.Monsters.Add(New DirectBullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, R, 5, 300))
                        Exit Select
                    Case AtkSetFive.PlasticBeam
                        Dim pt As New Vector2(R.Left, R.Top)
                        Dim pt2 As New Vector2(mr.X, mr.Y)
                        Dim vec As Vector2 = Vector2.Subtract(pt, pt2)
                        vec.Normalize()

                        ' From here the beam speed doubles to 4 and the sixth argument starts
                        ' again at 0.
                        Q.Monsters.Add(New Rubberet(mr.X, mr.Y, 4 * vec.X, 4 * vec.Y, 0, 0, 300))
                        Exit Select
                    Case AtkSetFive.NapalmSpray

                        Dim xd As Single = R.X - mr.X
                        Dim yd As Single = R.Y - mr.Y
                        Dim hed As Double = Math.Atan2(yd, xd)

                        ' Ticks 14, 18 and 22 repeat the spray at speed 2 with turns of -0.2, +0.2
                        ' and 0, each with final argument 100.
                        Q.Monsters.Add(New Napalm(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 2 * Math.Cos(hed - 0.2), 2 * Math.Sin(hed - 0.2), 0, 0, 100))

                        Exit Select
                    Case AtkSetFive.NapalmSpritz

                        Dim xd As Single = R.X - mr.X
                        Dim yd As Single = R.Y - (mr.Y + 60)
                        Dim hed As Double = Math.Atan2(yd, xd)

                        Q.Monsters.Add(New Napalm(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT + 60, 1.5 * Math.Cos(hed), 1.5 * Math.Sin(hed), 0, 0, 350))

                        Exit Select
                End Select
            ElseIf internalcounter = 16 Then

                ' Tick 16: beam and Serpentine only.
                Select Case attack

                    Case AtkSetFive.Serpentine

                        Q.Monsters.Add(New DirectBullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, R, 5, 300))

                    Case AtkSetFive.PlasticBeam

                        Dim pt As New Vector2(R.Left, R.Top)
                        Dim pt2 As New Vector2(mr.X, mr.Y)
                        Dim vec As Vector2 = Vector2.Subtract(pt, pt2)
                        vec.Normalize()

                        Q.Monsters.Add(New Rubberet(mr.X, mr.Y, 4 * vec.X, 4 * vec.Y, 0, 0.005, 300))

                End Select

            ElseIf internalcounter = 18 Then

                ' Tick 18: napalm shots at -20 and +0.2, along with beam and Serpentine.
                Select Case attack

                    Case AtkSetFive.Serpentine
                        Q.Monsters.Add(New DirectBullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, R, 5, 300))
                        Exit Select
                    Case AtkSetFive.PlasticBeam
                        Dim pt As New Vector2(R.Left, R.Top)
                        Dim pt2 As New Vector2(mr.X, mr.Y)
                        Dim vec As Vector2 = Vector2.Subtract(pt, pt2)
                        vec.Normalize()

                        Q.Monsters.Add(New Rubberet(mr.X, mr.Y, 4 * vec.X, 4 * vec.Y, 0, 0.001, 300))
                        Exit Select
                    Case AtkSetFive.NapalmSpray

                        Dim xd As Single = R.X - mr.X
                        Dim yd As Single = R.Y - mr.Y
                        Dim hed As Double = Math.Atan2(yd, xd)

                        Q.Monsters.Add(New Napalm(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 2 * Math.Cos(hed + 0.2), 2 * Math.Sin(hed + 0.2), 0, 0, 100))

                        Exit Select
                    Case AtkSetFive.NapalmSpritz

                        Dim xd As Single = R.X - mr.X
                        Dim yd As Single = R.Y - (mr.Y - 20)
                        Dim hed As Double = Math.Atan2(yd, xd)

                        Q.Monsters.Add(New Napalm(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT - 20, 1.5 * Math.Cos(hed), 1.5 * Math.Sin(hed), 0, 0, 350))

                        Exit Select
                End Select
            ElseIf internalcounter = 20 Then

                ' Tick 20: beam and Serpentine only.
                Select Case attack

                    Case AtkSetFive.Serpentine

                        Q.Monsters.Add(New DirectBullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, R, 5, 300))

                    Case AtkSetFive.PlasticBeam

                        Dim pt As New Vector2(R.Left, R.Top)
                        Dim pt2 As New Vector2(mr.X, mr.Y)
                        Dim vec As Vector2 = Vector2.Subtract(pt, pt2)
                        vec.Normalize()

                        Q.Monsters.Add(New Rubberet(mr.X, mr.Y, 4 * vec.X, 4 * vec.Y, 0, 0.015, 300))

                End Select

            ElseIf internalcounter = 22 Then

                ' Tick 22 is the last napalm tick of the cycle.
                Select Case attack

                    Case AtkSetFive.Serpentine
                        Q.Monsters.Add(New DirectBullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, R, 5, 300))
                        Exit Select
                    Case AtkSetFive.PlasticBeam
                        Dim pt As New Vector2(R.Left, R.Top)
                        Dim pt2 As New Vector2(mr.X, mr.Y)
                        Dim vec As Vector2 = Vector2.Subtract(pt, pt2)
                        vec.Normalize()

                        Q.Monsters.Add(New Rubberet(mr.X, mr.Y, 4 * vec.X, 4 * vec.Y, 0, 0.002, 300))
                        Exit Select
                    Case AtkSetFive.NapalmSpray

                        Dim xd As Single = R.X - mr.X
                        Dim yd As Single = R.Y - mr.Y
                        Dim hed As Double = Math.Atan2(yd, xd)

                        Q.Monsters.Add(New Napalm(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 2 * Math.Cos(hed), 2 * Math.Sin(hed), 0, 0, 100))

                        Exit Select
                    Case AtkSetFive.NapalmSpritz

                        Dim xd As Single = R.X - mr.X
                        Dim yd As Single = R.Y - (mr.Y + 20)
                        Dim hed As Double = Math.Atan2(yd, xd)

                        Q.Monsters.Add(New Napalm(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT + 20, 1.5 * Math.Cos(hed), 1.5 * Math.Sin(hed), 0, 0, 350))

                        Exit Select
                End Select

            ElseIf internalcounter = 24 Then

                ' Tick 24 ends every pattern except Serpentine.
                Select Case attack

                    Case AtkSetFive.Serpentine

                        Q.Monsters.Add(New DirectBullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, R, 5, 300))

                    Case AtkSetFive.PlasticBeam

                        Dim pt As New Vector2(R.Left, R.Top)
                        Dim pt2 As New Vector2(mr.X, mr.Y)
                        Dim vec As Vector2 = Vector2.Subtract(pt, pt2)
                        vec.Normalize()

                        Q.Monsters.Add(New Rubberet(mr.X, mr.Y, 4 * vec.X, 4 * vec.Y, 0, 0.025, 300))

                End Select

            ElseIf internalcounter <= 56 AndAlso internalcounter Mod 2 = 0 Then

                ' Even ticks 26 to 56 only keep Serpentine going; no other pattern has shots left.
                If attack = AtkSetFive.Serpentine Then
                    Q.Monsters.Add(New DirectBullet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, R, 5, 300))
                End If

            ElseIf internalcounter = 58 Then
                ' End of cycle. Resetting to 0 makes the first tick of the move see 1 and start
                ' the jump.
                internalcounter = 0

                ' From each spot, one of the other two spots is chosen with equal chance.
                Dim pick As Integer = rng.Next(2)
                If state = MyStates.AttackingA Then
                    If pick = 0 Then 'AtoB
                        state = MyStates.AtoB
                    Else  'AtoC
                        state = MyStates.AtoC
                    End If
                ElseIf state = MyStates.AttackingB Then
                    If pick = 0 Then 'BtoA
                        state = MyStates.BtoA
                    Else  'BtoC
                        state = MyStates.BtoC
                    End If
                ElseIf state = MyStates.AttackingC Then
                    If pick = 0 Then 'CtoA
                        state = MyStates.CtoA
                    Else  'CtoB
                        state = MyStates.CtoB
                    End If
                End If
            End If

        Else

            ' AtoC crosses two gaps. It jumps on ticks 1 and 126, walks right 2 per tick, and ends
            ' on tick 251 after 250 walking ticks, 500 units.
            If state = MyStates.AtoC Then

                goright = True
                goleft = False
                lookleft = False

                ' The jump impulse is applied here and used by the vertical step later in this
                ' same call.
                If internalcounter = 1 Then
                    jumping = True
                    veloc = JUMPSPEED
                ElseIf internalcounter = 126 Then
                    jumping = True
                    veloc = JUMPSPEED
                ElseIf internalcounter = 251 Then

                    ' Reset before changing state, so the next call is tick 1 of AttackingC and
                    ' picks a pattern.
                    internalcounter = 0
                    goright = False

                    state = MyStates.AttackingC

                    ' Snapping to the spot's fixed coordinates removes drift from push-outs or
                    ' landings. jumping is left as it was, so an airborne boss keeps falling from
                    ' there.
                    mr = New RectangleF(PTCX, -200, MYWIDTH, MYHEIGHT)

                End If
            ElseIf state = MyStates.AtoB Then

                ' One-gap move: jump on tick 1, walk 125 ticks, finish on tick 126. The direction
                ' flags are set again on every tick, so a push-out can flip lookleft only until
                ' the next tick.
                goright = True
                goleft = False
                lookleft = False

                If internalcounter = 1 Then
                    jumping = True
                    veloc = JUMPSPEED
                ElseIf internalcounter = 126 Then

                    ' goright is cleared before this tick's horizontal step, so exactly 125 steps
                    ' of 2 were taken, matching the 250 between spots.
                    internalcounter = 0
                    goright = False

                    state = MyStates.AttackingB

                    ' Spot B uses PTBY, 24 higher than the -200 used for spots A and C.
                    mr = New RectangleF(PTBX, PTBY, MYWIDTH, MYHEIGHT)

                End If
            ElseIf state = MyStates.BtoA Then

                ' Same one-gap timing as AtoB, walking left.
                goright = False
                goleft = True
                lookleft = True

                If internalcounter = 1 Then
                    jumping = True
                    veloc = JUMPSPEED
                ElseIf internalcounter = 126 Then
                    internalcounter = 0
                    goleft = False

                    state = MyStates.AttackingA

                    mr = New RectangleF(PTAX, -200, MYWIDTH, MYHEIGHT)

                End If
            ElseIf state = MyStates.BtoC Then

                ' Same one-gap timing, walking right from B to C.
                goright = True
                goleft = False
                lookleft = False

                If internalcounter = 1 Then
                    jumping = True
                    veloc = JUMPSPEED
                ElseIf internalcounter = 126 Then
                    internalcounter = 0
                    goright = False

                    state = MyStates.AttackingC

                    mr = New RectangleF(PTCX, -200, MYWIDTH, MYHEIGHT)

                End If
            ElseIf state = MyStates.CtoA Then

                ' Two-gap mirror of AtoC, walking left with jumps on ticks 1 and 126.
                goright = False
                goleft = True
                lookleft = True

                If internalcounter = 1 Then
                    jumping = True
                    veloc = JUMPSPEED
                ElseIf internalcounter = 126 Then
                    jumping = True
                    veloc = JUMPSPEED
                ElseIf internalcounter = 251 Then
                    internalcounter = 0
                    goleft = False

                    state = MyStates.AttackingA

                    mr = New RectangleF(PTAX, -200, MYWIDTH, MYHEIGHT)

                End If
            ElseIf state = MyStates.CtoB Then

                ' One-gap move walking left from C to B.
                goright = False
                goleft = True
                lookleft = True

                If internalcounter = 1 Then
                    jumping = True
                    veloc = JUMPSPEED
                ElseIf internalcounter = 126 Then
                    internalcounter = 0
                    goleft = False

                    state = MyStates.AttackingB

                    mr = New RectangleF(PTBX, PTBY, MYWIDTH, MYHEIGHT)

                End If
            End If

        End If

        ' Walks left by MOVESPEED. If the box's right edge has passed the left end of the last
        ' surface, a fall starts at zero speed; then overlaps with walls, extra walls or crates
        ' are pushed out.
        If goleft Then

            mr.Offset(-MOVESPEED, 0)

            ' Example: landing on a surface from 900 to 1000 sets le to 900. Once mr.Right drops
            ' below 900 the whole box is past the edge and gravity takes over.
            If mr.Right < le AndAlso Not jumping Then
                jumping = True
                veloc = 0
            End If

            For Each box As RectangleF In Q.Walls
                If mr.IntersectsWith(box) Then
                    ' Moves the box right by exactly the overlap, so its left edge touches the
                    ' wall's right edge; each later box is tested against the corrected position.
                    ' Groundwalls and platforms are not checked sideways.
                    mr.Offset(box.Right - mr.Left, 0)
                    lookleft = False
                End If
            Next

            For Each box As RectangleF In Q.Extrawalls
                If mr.IntersectsWith(box) Then
                    mr.Offset(box.Right - mr.Left, 0)
                    lookleft = False
                End If
            Next

            For Each box As RectangleF In Q.Crates
                If mr.IntersectsWith(box) Then
                    mr.Offset(box.Right - mr.Left, 0)
                    lookleft = False
                End If
            Next

        End If

        ' Mirror for walking right. The fall starts once mr.Left passes re, and overlaps push the
        ' box back to the wall's left edge and turn it to face left.
        If goright Then

            mr.Offset(MOVESPEED, 0)

            If mr.Left > re AndAlso Not jumping Then
                jumping = True
                veloc = 0
            End If

            For Each box As RectangleF In Q.Walls
                If mr.IntersectsWith(box) Then
                    mr.Offset(box.Left - mr.Right, 0)
                    lookleft = True
                End If
            Next

            For Each box As RectangleF In Q.Extrawalls
                If mr.IntersectsWith(box) Then
                    mr.Offset(box.Left - mr.Right, 0)
                    lookleft = True
                End If
            Next

            For Each box As RectangleF In Q.Crates
                If mr.IntersectsWith(box) Then
                    mr.Offset(box.Left - mr.Right, 0)
                    lookleft = True
                End If
            Next

        End If

        ' Vertical physics runs only while airborne. A standing boss skips it entirely, so gravity
        ' resumes only through a jump or a walk past le or re.
        If jumping Then

            ' Moves by the speed after gravity is added, then stores that speed; the first jump
            ' tick moves -21.08 + 0.38 = -20.7.
            mr.Offset(0, veloc + GRAVITY)
            veloc += GRAVITY
            ' Rounds Y to three decimals, so 12.34567 becomes 12.346, keeping positions on a 0.001
            ' grid before the surface checks below.
            mr.Y = Convert.ToSingle(Math.Round(mr.Top * 1000, 0)) / 1000

            ' Platforms are checked first, and 0.57 is passed through unchanged. A landing clears
            ' jumping, records the platform's edges in le and re, and sets the box bottom onto its
            ' top.
            Dim t As AutoSuiteReturn = LevelSuite.PlatformJump(Q.Platforms, mr, veloc, 0.57)

            ' A RetState above 0 means the check reported a contact; for platforms only Landing is
            ' acted on.
            If t.RetState > 0 Then
                If t.RetState = SuiteReturnType.Landing Then

                    jumping = False

                    le = t.IncValue.Left
                    re = t.IncValue.Right

                    mr.Offset(0, t.IncValue.Top - mr.Bottom)

                End If
            End If

            ' Not jumping tells each check whether an earlier one this tick already landed the
            ' boss. The four solid sets are handled alike, in the order Walls, Extrawalls,
            ' Groundwalls, Crates.
            t = LevelSuite.WallJump(Q.Walls, mr, veloc, Not jumping)

            If t.RetState > 0 Then
                If t.RetState = SuiteReturnType.Crush Then

                    jumping = True
                    ' Crush: the box is moved to 0.6 below the wall's bottom with zero speed and
                    ' kept airborne, so it falls clear on the following ticks.
                    mr.Offset(0, t.IncValue.Bottom - mr.Top + 0.6)
                    veloc = 0

                ElseIf t.RetState = SuiteReturnType.Landing Then

                    jumping = False

                    le = t.IncValue.Left
                    re = t.IncValue.Right

                    mr.Offset(0, t.IncValue.Top - mr.Bottom)

                ElseIf t.RetState = SuiteReturnType.HeadBanger Then

                    ' HeadBanger: the top is placed on the wall's bottom and the upward speed is
                    ' dropped, so the next ticks fall while jumping stays unchanged.
                    mr.Offset(0, t.IncValue.Bottom - mr.Top)
                    veloc = 0

                End If
            End If

            ' Same handling for the extra walls, using the position the wall check may have
            ' corrected.
            t = LevelSuite.WallJump(Q.Extrawalls, mr, veloc, Not jumping)

            If t.RetState > 0 Then
                If t.RetState = SuiteReturnType.Crush Then

                    jumping = True
                    mr.Offset(0, t.IncValue.Bottom - mr.Top + 0.6)
                    veloc = 0

                ElseIf t.RetState = SuiteReturnType.Landing Then

                    jumping = False

                    le = t.IncValue.Left
                    re = t.IncValue.Right

                    mr.Offset(0, t.IncValue.Top - mr.Bottom)

                ElseIf t.RetState = SuiteReturnType.HeadBanger Then

                    mr.Offset(0, t.IncValue.Bottom - mr.Top)
                    veloc = 0

                End If
            End If

            ' Same handling for ground walls, which are checked only vertically.
            t = LevelSuite.WallJump(Q.Groundwalls, mr, veloc, Not jumping)

            If t.RetState > 0 Then
                If t.RetState = SuiteReturnType.Crush Then

                    jumping = True
                    mr.Offset(0, t.IncValue.Bottom - mr.Top + 0.6)
                    veloc = 0

                ElseIf t.RetState = SuiteReturnType.Landing Then

                    jumping = False

                    le = t.IncValue.Left
                    re = t.IncValue.Right

                    mr.Offset(0, t.IncValue.Top - mr.Bottom)

                ElseIf t.RetState = SuiteReturnType.HeadBanger Then

                    mr.Offset(0, t.IncValue.Bottom - mr.Top)
                    veloc = 0

                End If
            End If

            ' Crates are checked last, so a crate landing overrides the le and re set by any
            ' earlier landing this tick.
            t = LevelSuite.WallJump(Q.Crates, mr, veloc, Not jumping)

            If t.RetState > 0 Then
                If t.RetState = SuiteReturnType.Crush Then

                    jumping = True
                    mr.Offset(0, t.IncValue.Bottom - mr.Top + 0.6)
                    veloc = 0

                ElseIf t.RetState = SuiteReturnType.Landing Then

                    jumping = False

                    le = t.IncValue.Left
                    re = t.IncValue.Right

                    mr.Offset(0, t.IncValue.Top - mr.Bottom)

                ElseIf t.RetState = SuiteReturnType.HeadBanger Then

                    mr.Offset(0, t.IncValue.Bottom - mr.Top)
                    veloc = 0

                End If
            End If

        End If

    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            ' The box's top-left corner with Z 0.
            Return New Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            ' RectangleF is a structure, so the caller gets a copy and cannot move the boss
            ' through it.
            Return mr
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            ' Width and Height report the size constants, not mr's fields; they agree because mr
            ' is always built with these sizes.
            Return MYWIDTH
        End Get
    End Property

End Class
End Namespace
