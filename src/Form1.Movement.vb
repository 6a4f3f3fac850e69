' Advances the player and the level's moving parts by one step. Horizontal input comes first
' (walking, running, long jumps, ice slides, water), then ladders and ropes. Next the player is
' carried by a ridden mobile wall or conveyor, every mobile wall moves, and pushes and squishes
' are resolved. Gravity follows, and a falling or climbing player is tested against each kind of
' solid in turn. After that come switch gates, water, coins, messages, the camera, every monster
' and projectile, and finally the choice between the death screen and the in-game HUD text. Form
' fields such as Player, MobileIndex, KonveyIndex, RTDIndex, PNMIndex and BreakGlassIndex carry
' state from one step to later ones, so the order of these phases matters.
Imports System.Math
Imports Microsoft.DirectX.DirectSound
Imports Microsoft.DirectX.AudioVideoPlayback
Imports Microsoft.DirectX.Direct3D
Imports Microsoft.DirectX
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Namespace Project3
Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Carries a mobile wall head bump from one call of Movement to the next. The static solid
    ''' checks run before it is cleared, so a static landing that follows such a bump reads it as
    ''' set and kills the player.
    ''' </summary>
    Private MobileHeadBump As Boolean

    ''' <summary>
    ''' Horizontal motion runs before the mobile wall push test, so the push sees the player's new
    ''' X. Gravity and landings run after the walls have moved, so the player lands on their new
    ''' positions. Many branches set Player.HP to 0 instead of returning, and only the check at the
    ''' end reads the final HP, so every later phase still runs in the step the player dies.
    ''' </summary>
    Sub Movement()
        'Below area is the Simplified Movement, Used when static.
        Dim oldloc As RectangleF = Player.Loc
        ' y and x are reused as loop counters by many of the loops below, and y also briefly holds
        ' a glass index when a pane shatters under the player. Each loop sets its own start value,
        ' so none relies on what an earlier loop left in them.
        Dim y, x As Integer
        Dim MobileWall2 As IWallmove
        Dim Boomblast As Explosion
        Dim Deadzone As Negation
        Dim Sharp As Shard
        ' A jump leaves the pane the player stood on, so the index used to drop the player when
        ' that pane is shot is forgotten.
        If Player.IsJumping Then BreakGlassIndex = -1
        Player.WKReady = False
        ' While WKActive is set, the player is pushed 3 units per step in the facing direction,
        ' and the arrow keys and long jump handling below are skipped for this step.
        If Player.WKActive Then
            If Player.Direc = 1 Then
                Player.Loc.Offset(3, 0)
                ' AdjustPlayerHeight is given the position from before the horizontal step, and
                ' the side check runs after it. The same pair follows every horizontal move in
                ' this block.
                AdjustPlayerHeight(oldloc)
                RightMovementChecks()
            Else
                Player.Loc.Offset(-3, 0)
                AdjustPlayerHeight(oldloc)
                LeftMovementChecks()
            End If
            ' Ending the boost at Veloc >= 0 ties it to the rising part of the jump. With Veloc -6
            ' the boost continues, and once gravity brings Veloc to 0 or more it stops.
            If Player.Veloc >= 0 Then Player.WKActive = False
        Else
            ' A long jump ignores the arrow keys and moves 7 units per step in the facing
            ' direction, or 3.5 in water. A Direc other than 0 or 1 moves the player nowhere here.
            If Player.IsLongJumping Then
                If Player.Direc = 1 Then
                    If Player.InWater Then
                        Player.Loc.Offset(3.5F, 0)
                    Else
                        Player.Loc.Offset(7, 0)
                    End If
                    AdjustPlayerHeight(oldloc)
                    RightMovementChecks()
                ElseIf Player.Direc = 0 Then
                    If Player.InWater Then
                        Player.Loc.Offset(-3.5F, 0)
                    Else
                        Player.Loc.Offset(-7, 0)
                    End If
                    AdjustPlayerHeight(oldloc)
                    LeftMovementChecks()
                End If
            Else
                ' Right takes precedence over Left: when both are held, only the right branch
                ' runs.
                If Rght Then
                    If GoFast Then
                        ' On ice the key does not move the player directly. It changes
                        ' HorizontVeloc, which is applied once in the ice block after this if
                        ' chain, and running and walking give the same acceleration there.
                        If Player.OnIce Then
                            ' With IceStopEnable, pressing against the slide snaps the speed to
                            ' ICEUPSPEED in the new direction instead of reversing it gradually.
                            ' For example, sliding at -2 and pressing right gives ICEUPSPEED at
                            ' once; without IceStopEnable the speed becomes -2 + ICEUPSPEED.
                            If Player.IceStopEnable AndAlso Player.HorizontVeloc < 0 Then
                                Player.HorizontVeloc = ICEUPSPEED
                            Else
                                Player.HorizontVeloc += ICEUPSPEED
                            End If
                            ' Caps the rightward slide at ICEMAXSPEED; the left branches cap its
                            ' magnitude the same way.
                            If Player.HorizontVeloc > ICEMAXSPEED Then Player.HorizontVeloc = ICEMAXSPEED
                        Else
                            ' Off ice the player is moved at once by a fixed step, and the SUB
                            ' speeds replace the normal ones in water.
                            If Player.InWater Then
                                Player.Loc.Offset(SUBFASTMOVESPEED, 0)
                            Else
                                Player.Loc.Offset(FASTMOVESPEED, 0)
                            End If
                        End If
                    Else
                        If Player.OnIce Then
                            If Player.IceStopEnable AndAlso Player.HorizontVeloc < 0 Then
                                Player.HorizontVeloc = ICEUPSPEED
                            Else
                                Player.HorizontVeloc += ICEUPSPEED
                            End If
                            If Player.HorizontVeloc > ICEMAXSPEED Then Player.HorizontVeloc = ICEMAXSPEED
                        Else
                            If Player.InWater Then
                                Player.Loc.Offset(SUBMOVESPEED, 0)
                            Else
                                Player.Loc.Offset(MOVESPEED, 0)
                            End If
                        End If
                    End If
                    ' Direc 1 means facing right and 0 facing left, as the long jump and wall kick
                    ' branches above read it.
                    Player.Direc = 1
                    ' And 7 wraps the walk frame through 0 to 7, so 7 + 1 = 8 becomes 0.
                    Player.AnimCycler = (Player.AnimCycler + 1) And 7
                    AdjustPlayerHeight(oldloc)
                    RightMovementChecks()
                Else
                    If Lft Then
                        If GoFast Then
                            If Player.OnIce Then
                                If Player.IceStopEnable AndAlso Player.HorizontVeloc > 0 Then
                                    Player.HorizontVeloc = -ICEUPSPEED
                                Else
                                    Player.HorizontVeloc -= ICEUPSPEED
                                End If
                                ' Comparing the negated speed lets the same positive ICEMAXSPEED
                                ' cap leftward slides, so a speed of -ICEMAXSPEED - 1 is pulled
                                ' back to -ICEMAXSPEED.
                                If -Player.HorizontVeloc > ICEMAXSPEED Then Player.HorizontVeloc = -ICEMAXSPEED
                            Else
                                If Player.InWater Then
                                    Player.Loc.Offset(-SUBFASTMOVESPEED, 0)
                                Else
                                    Player.Loc.Offset(-FASTMOVESPEED, 0)
                                End If
                            End If
                        Else
                            If Player.OnIce Then
                                If Player.IceStopEnable AndAlso Player.HorizontVeloc > 0 Then
                                    Player.HorizontVeloc = -ICEUPSPEED
                                Else
                                    Player.HorizontVeloc -= ICEUPSPEED
                                End If
                                If -Player.HorizontVeloc > ICEMAXSPEED Then Player.HorizontVeloc = -ICEMAXSPEED
                            Else
                                If Player.InWater Then
                                    Player.Loc.Offset(-SUBMOVESPEED, 0)
                                Else
                                    Player.Loc.Offset(-MOVESPEED, 0)
                                End If
                            End If
                        End If
                        Player.Direc = 0
                        Player.AnimCycler = (Player.AnimCycler + 1) And 7
                        AdjustPlayerHeight(oldloc)
                        LeftMovementChecks()
                    Else
                        ' With no horizontal key held, the walk frame resets unless Up or Down is
                        ' held, since those keep the climb animation going.
                        If Not Up AndAlso Not Dwn Then
                            Player.AnimCycler = 0
                        End If
                        ' Releasing the keys on ice stops the slide at once only when
                        ' IceStopEnable is set. Otherwise HorizontVeloc is kept and the player
                        ' keeps gliding.
                        If Player.OnIce AndAlso Player.IceStopEnable Then Player.HorizontVeloc = 0
                    End If
                End If
            End If
        End If
        ' The slide is applied whether or not a key was pressed this step. The side check follows
        ' the sign of the speed, and a zero speed runs no check.
        If Player.OnIce Then
            Player.Loc.Offset(Player.HorizontVeloc, 0)
            If Player.HorizontVeloc < 0 Then
                LeftMovementChecks()
            ElseIf Player.HorizontVeloc > 0 Then
                RightMovementChecks()
            End If
            ' This wraps the frame into 0 to 3 instead of 0 to 7. For example, a walk frame of 5
            ' becomes 6 Mod 4 = 2.
            If Not (Lft AndAlso Rght) Then Player.AnimCycler = (Player.AnimCycler + 1) Mod 4
        End If

        ' RideDy is set only while riding a mobile wall, where it drives the vertical ride further
        ' down; otherwise it stays 0.
        Dim RideDy As Single
        If Up Then
            ' While climbing, Up moves the player 2 units up and sets Veloc to -2. The clamp keeps
            ' the feet at or below LH: with LH at 100 and the feet at 98, the player is pushed 2
            ' down.
            If Player.IsClimbing Then
                Player.Loc.Offset(0, -2)
                Player.Veloc = -2
                If Player.Loc.Bottom < Player.LH Then Player.Loc.Offset(0, Player.LH - Player.Loc.Bottom)
                Player.AnimCycler = (Player.AnimCycler + 1) And 7
            Else
                ' Ropes are checked before ladders, so if both overlap the player, the ladder sets
                ' LB and LH last. Each grab cancels jumping, long jumping, ice and slope states.
                For Each Ladder In Q.Ropes
                    If Player.Loc.IntersectsWith(Ladder) Then
                        ' Ropes centre the player: 8 is half the player width, matching the centre
                        ' the camera follows below. For example, a rope at Left 100 with Width 10 gives X 97.
                        Player.Loc.X = Ladder.Left + Ladder.Width / 2 - 8
                        Player.IsClimbing = True
                        ' LB and LH hold the grabbed ladder's bottom and top, which the climb
                        ' clamps use on later steps.
                        Player.LB = Ladder.Bottom
                        Player.LH = Ladder.Top
                        Player.OnIce = False
                        Player.OnSlope = False
                        Player.IsJumping = False
                        Player.IsLongJumping = False
                    End If
                Next
                For Each Ladder In Q.Ladders
                    If Player.Loc.IntersectsWith(Ladder) Then
                        ' Ladders do not centre the player; they only pull the player horizontally
                        ' inside the ladder. A player at Left 90 on a ladder starting at 95 moves
                        ' to 95, while a player already within the ladder keeps its X.
                        If Player.Loc.Left < Ladder.Left Then
                            Player.Loc.X = Ladder.Left
                        ElseIf Player.Loc.Right > Ladder.Right Then
                            Player.Loc.X = Ladder.Right - Player.Loc.Width
                        End If
                        Player.IsClimbing = True
                        Player.LB = Ladder.Bottom
                        Player.LH = Ladder.Top
                        Player.OnIce = False
                        Player.OnSlope = False
                        Player.IsJumping = False
                        Player.IsLongJumping = False
                    End If
                Next

            End If

        ElseIf Dwn Then
            ' Climbing down mirrors climbing up: 2 units per step, Veloc 2, and the feet clamped
            ' to LB, the bottom of the ladder.
            If Player.IsClimbing Then
                Player.Loc.Offset(0, 2)
                Player.Veloc = 2
                If Player.Loc.Bottom > Player.LB Then Player.Loc.Offset(0, Player.LB - Player.Loc.Bottom)
                Player.AnimCycler = (Player.AnimCycler + 1) And 7
            Else
                ' The box moves 4 units down only for the grab test, so Down can grab a ladder or
                ' rope that starts just under the feet. It is moved back afterwards whether or not
                ' a grab happened.
                Player.Loc.Y += 4
                For Each Ladder In Q.Ropes
                    If Player.Loc.IntersectsWith(Ladder) Then
                        Player.Loc.X = Ladder.Left + Ladder.Width / 2 - 8
                        Player.IsClimbing = True
                        Player.LB = Ladder.Bottom
                        Player.LH = Ladder.Top
                        Player.OnIce = False
                        Player.OnSlope = False
                        Player.IsJumping = False
                        Player.IsLongJumping = False
                    End If
                Next
                For Each Ladder In Q.Ladders
                    If Player.Loc.IntersectsWith(Ladder) Then
                        If Player.Loc.Left < Ladder.Left Then
                            Player.Loc.X = Ladder.Left
                        ElseIf Player.Loc.Right > Ladder.Right Then
                            Player.Loc.X = Ladder.Right - Player.Loc.Width
                        End If
                        Player.IsClimbing = True
                        Player.LB = Ladder.Bottom
                        Player.LH = Ladder.Top
                        Player.OnIce = False
                        Player.OnSlope = False
                        Player.IsJumping = False
                        Player.IsLongJumping = False
                    End If
                Next
                Player.Loc.Y += -4
            End If
        End If
        Dim RideDx As Single
        ' While riding a mobile wall, the ground ends shift with it, so the walk-off test in
        ' the two movement checks follows the wall. The side check in the direction of motion runs first. RideDy
        ' keeps dY for the vertical ride below.
        If MobileIndex >= 0 Then
            MobileWall = Q.Mobilewalls(MobileIndex)
            Player.LeftEnd += MobileWall.dX
            Player.RightEnd += MobileWall.dX
            Player.Loc.Offset(MobileWall.dX, 0)
            ' RideDx records the carry; the conveyor block below overwrites it when the player
            ' also has a conveyor index.
            RideDx = MobileWall.dX
            RideDy = MobileWall.dY
            If RideDx > 0 Then
                RightMovementChecks()
                LeftMovementChecks()
            Else
                LeftMovementChecks()
                RightMovementChecks()
            End If
        End If
        ' A conveyor carries the player by its Data value each step. Only the side check in the
        ' direction of the carry runs, and a Data of 0 runs none.
        If KonveyIndex >= 0 Then
            Datablk = Q.Conveyors(KonveyIndex)
            Player.Loc.Offset(Datablk.Data, 0)
            RideDx = Datablk.Data
            If RideDx < 0 Then
                LeftMovementChecks()
            ElseIf RideDx > 0 Then
                RightMovementChecks()
            End If
        End If
        'Check to see if Mobilewall catches the player
        Dim xUp As Boolean
        ' This loop is where every mobile wall advances horizontally, once per step, whether or
        ' not the player rides it. Storing the wall back into the list after the move keeps its
        ' new position.
        For y = 0 To Q.Mobilewalls.Count - 1
            MobileWall = Q.Mobilewalls(y)
            If MobileWall.dX < 0 Then
                MobileWall.MoveHorizontal()
                ' A wall moving left that overlaps the player after its move shoves the player so
                ' the player's right edge meets the wall's left edge. xUp records the first shove;
                ' a second overlapping wall in the same step means the player is pinched between
                ' two walls and dies.
                If MobileWall.Loc.IntersectsWith(Player.Loc) Then
                    If Not xUp Then
                        Player.Loc.Offset(MobileWall.Loc.Left - Player.Loc.Right, 0)
                        xUp = True
                        ' If the shove pushes a standing player past the end of the current
                        ' ground, the player starts falling from rest and stops riding any mobile
                        ' wall.
                        If Player.Loc.Right < Player.LeftEnd AndAlso Not Player.IsJumping Then
                            Player.IsJumping = True
                            MobileIndex = -1
                            Player.Veloc = 0
                        End If
                    Else
                        Player.HP = 0
                    End If
                End If
            ElseIf MobileWall.dX > 0 Then
                MobileWall.MoveHorizontal()
                If MobileWall.Loc.IntersectsWith(Player.Loc) Then
                    If Not xUp Then
                        Player.Loc.Offset(MobileWall.Loc.Right - Player.Loc.Left, 0)
                        xUp = True
                        If Player.Loc.Left > Player.RightEnd AndAlso Not Player.IsJumping Then
                            Player.IsJumping = True
                            MobileIndex = -1
                            Player.Veloc = 0
                        End If
                    Else
                        Player.HP = 0
                    End If
                End If
            Else
                ' Walls with no horizontal speed still get their MoveHorizontal call.
                MobileWall.MoveHorizontal()
            End If
            Q.Mobilewalls(y) = MobileWall
        Next
        If MobileIndex >= 0 Then
            ' For the vertical ride, the player moves by the ridden wall's dY before the walls
            ' move vertically. Rising into a static wall crushes the player. Otherwise the player
            ' is put on top of that wall, and all ride indices are dropped, including the conveyor
            ' and switch ones.
            Player.Loc.Offset(0, RideDy)
            For Each Wall In Q.Walls
                If Player.Loc.IntersectsWith(Wall) Then
                    If RideDy < 0 Then
                        Player.HP = 0
                    Else
                        Player.IsJumping = False
                        Player.IsLongJumping = False
                        Player.OnIce = False
                        Player.HorizontVeloc = 0
                        Player.LeftEnd = Wall.Left
                        Player.RightEnd = Wall.Right
                        Player.AnimCycler = 0
                        Player.Loc.Offset(0, Wall.Top - Player.Loc.Bottom)
                        MobileIndex = -1 : KonveyIndex = -1 : RTDIndex = -1 : PNMIndex = -1
                    End If
                End If
            Next
            For y = 0 To Q.Mobilewalls.Count - 1
                MobileWall2 = Q.Mobilewalls(y)
                ' Walls moving down faster than the ridden wall kill the player if they overlap
                ' after moving, unless it is the ridden wall itself. The ridden wall has dY equal
                ' to RideDy, so it takes the Else branch and snaps the player's feet back onto its
                ' top each frame.
                If MobileWall2.dY > RideDy Then
                    MobileWall2.MoveVertical()
                    If Player.Loc.IntersectsWith(MobileWall2.Loc) Then
                        If y <> MobileIndex Then
                            Player.HP = 0
                        End If
                    End If
                Else
                    MobileWall2.MoveVertical()
                    If Player.Loc.IntersectsWith(MobileWall2.Loc) Then
                        Player.IsJumping = False
                        Player.IsLongJumping = False
                        Player.OnIce = False
                        Player.HorizontVeloc = 0
                        Player.OnSlope = False
                        Player.LeftEnd = MobileWall2.Loc.Left
                        Player.RightEnd = MobileWall2.Loc.Right
                        ' IndexOf finds the ridden index again from the wall just stood on, so
                        ' another wall whose dY is not above RideDy can take over the ride.
                        MobileIndex = Q.Mobilewalls.IndexOf(MobileWall2)
                        Player.AnimCycler = 0
                        Player.Loc.Offset(0, MobileWall2.Loc.Top - Player.Loc.Bottom)
                    End If
                End If
                Q.Mobilewalls(y) = MobileWall2
            Next
        Else  'Emulate Stationary Gravity
            ' When the player is not riding, every wall still moves vertically here. A descending
            ' wall that overlaps a standing player kills them. A jumping player overlapping a wall
            ' that is rising or still is put on top of it only when Veloc exceeds
            ' SBARINITIALVELOCITY.
            For y = 0 To Q.Mobilewalls.Count - 1
                MobileWall2 = Q.Mobilewalls(y)
                MobileWall2.MoveVertical()
                If Player.Loc.IntersectsWith(MobileWall2.Loc) Then
                    If MobileWall2.dY > 0 Then
                        If Not Player.IsJumping Then Player.HP = 0
                    Else
                        If Player.IsJumping AndAlso Player.Veloc > SBARINITIALVELOCITY Then
                            Player.IsJumping = False
                            Player.IsLongJumping = False
                            Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                            Player.OnIce = False
                            Player.HorizontVeloc = 0
                            Player.OnSlope = False
                            Player.LeftEnd = MobileWall2.Loc.Left
                            Player.RightEnd = MobileWall2.Loc.Right
                            MobileIndex = Q.Mobilewalls.IndexOf(MobileWall2)
                            Player.AnimCycler = 0
                            Player.Loc.Offset(0, MobileWall2.Loc.Top - Player.Loc.Bottom)
                        End If
                    End If
                End If
                Q.Mobilewalls(y) = MobileWall2
            Next
        End If
        ' A horizontal shove is not tested against static solids in the loop above. So any wall,
        ' crate, eye beam, cross stay or conveyor that still overlaps the shoved player squishes
        ' them now.
        If xUp Then
            'still check things that are not affected by mobilewalls
            For Each Wall In Q.Walls
                If Player.Loc.IntersectsWith(Wall) Then Player.HP = 0
            Next
            For Each Wall In Q.Extrawalls
                If Player.Loc.IntersectsWith(Wall) Then Player.HP = 0
            Next
            For Each Wall In Q.Groundwalls
                If Player.Loc.IntersectsWith(Wall) Then Player.HP = 0
            Next
            For Each Wall In Q.CrossStays
                If Player.Loc.IntersectsWith(Wall) Then Player.HP = 0
            Next
            For Each Wall In Q.Crates
                If Player.Loc.IntersectsWith(Wall) Then Player.HP = 0
            Next
            For Each Wall In Q.EyeBeams
                If Player.Loc.IntersectsWith(Wall) Then Player.HP = 0
            Next
            For Each Datablk In Q.Conveyors
                If Player.Loc.IntersectsWith(Datablk.Loc) Then Player.HP = 0
            Next
        End If
        ' From here on xUp is reused to mean the head hit a static ceiling this frame. A mobile
        ' wall head bump further down then counts as a squish.
        xUp = False
        ' JumpHurdle holds each detection result in turn. RetState picks the case, IncValue or
        ' TrpValue gives the surface, and Extra carries a number whose meaning depends on the
        ' call: an index, a surface height or a launch speed.
        Dim JumpHurdle As AutoSuiteReturn
        ' LandedOnTrap is set by a landing on a plain platform or a trapezoid platform in this
        ' step, and is passed to every later collision call.
        Dim LandedOnTrap As Boolean
        ' Only an airborne or climbing player runs gravity and the landing tests. A standing
        ' player only checks mobile walls, in the Else branch at the end of this block.
        If Player.IsJumping OrElse Player.IsClimbing Then

            If Player.IsJumping Then
                ' The player moves by Veloc plus gravity, and the same sum becomes the new Veloc,
                ' so each step moves by the new speed. With Veloc -6 and a gravity of 0.5, the
                ' player rises 5.5 and Veloc becomes -5.5, up to the terminal cap.
                If Player.InWater Then
                    Player.Loc.Offset(0, Player.Veloc + SUBGRAVITY)
                    Player.Veloc += SUBGRAVITY
                    If Player.Veloc >= SUBTERMINAL Then Player.Veloc = SUBTERMINAL
                Else

                    ' Level major 8 uses LOWGRAVITY in place of GRAVITY, and TERMINALVELOCITY caps
                    ' both.
                    If LevelMajor = 8 Then
                        Player.Loc.Offset(0, Player.Veloc + LOWGRAVITY)
                        Player.Veloc += LOWGRAVITY
                    Else
                        Player.Loc.Offset(0, Player.Veloc + GRAVITY)
                        Player.Veloc += GRAVITY
                    End If
                    If Player.Veloc >= TERMINALVELOCITY Then Player.Veloc = TERMINALVELOCITY
                End If

            End If
            ' Rounding to three decimals, for example 12.34567 to 12.346, keeps small Single
            ' residues from building up over many offsets before the collision tests compare
            ' edges.
            Player.Loc.X = Convert.ToSingle(Round(Player.Loc.Left * 1000, 0)) / 1000
            Player.Loc.Y = Convert.ToSingle(Round(Player.Loc.Top * 1000, 0)) / 1000
            If Player.IsJumping Then
                ' Platforms are tested in order: plain platforms, trapezoid platforms, then ice. A
                ' later landing in the same step places the feet again and replaces the earlier
                ' one's ends.
                JumpHurdle = LevelSuite.PlatformJump(Q.Platforms, Player.Loc, Player.Veloc, GRAVITYTH)
                If JumpHurdle.RetState > 0 Then
                    If JumpHurdle.RetState = SuiteReturnType.Landing Then
                        Player.IsJumping = False
                        Player.IsLongJumping = False
                        Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                        Player.LeftEnd = JumpHurdle.IncValue.Left
                        Player.RightEnd = JumpHurdle.IncValue.Right
                        Player.AnimCycler = 0
                        Player.OnIce = False
                        Player.HorizontVeloc = 0
                        Player.Loc.Offset(0, JumpHurdle.IncValue.Top - Player.Loc.Bottom)
                        LandedOnTrap = True
                    End If
                End If

                ' A trapezoid landing uses Extra as the height of the surface under the player. It
                ' records LH and RH, the heights at the two ends, and marks the player as on a
                ' slope.
                JumpHurdle = LevelSuite.TrapPlatformJump(Q.TrapPlatforms, Player.Loc, Player.Veloc, GRAVITYTH)
                If JumpHurdle.RetState = SuiteReturnType.Landing Then
                    Player.IsJumping = False
                    Player.IsLongJumping = False
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.OnIce = False
                    Player.HorizontVeloc = 0
                    Player.LeftEnd = JumpHurdle.TrpValue.R.Left
                    Player.RightEnd = JumpHurdle.TrpValue.R.Right
                    Player.AnimCycler = 0
                    Player.Loc.Offset(0, JumpHurdle.Extra - Player.Loc.Bottom)
                    Player.OnSlope = True
                    Player.LH = JumpHurdle.TrpValue.LeftHeight
                    Player.RH = JumpHurdle.TrpValue.RightHeight
                    LandedOnTrap = True
                End If

                JumpHurdle = LevelSuite.PlatformJump(Q.Ices, Player.Loc, Player.Veloc, GRAVITYTH)
                If JumpHurdle.RetState > 0 Then
                    If JumpHurdle.RetState = SuiteReturnType.Landing Then
                        Player.IsJumping = False
                        Player.IsLongJumping = False
                        Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                        Player.OnIce = True
                        Player.LeftEnd = JumpHurdle.IncValue.Left
                        Player.RightEnd = JumpHurdle.IncValue.Right
                        Player.AnimCycler = 0
                        ' Landing on ice keeps momentum from the held key: 3 when running, 2 when
                        ' walking, negative for left. With no key held, the slide speed keeps
                        ' whatever value it had.
                        If Lft Then
                            If GoFast Then Player.HorizontVeloc = -3 Else Player.HorizontVeloc = -2
                        ElseIf Rght Then
                            If GoFast Then Player.HorizontVeloc = 3 Else Player.HorizontVeloc = 2
                        End If
                        Player.Loc.Offset(0, JumpHurdle.IncValue.Top - Player.Loc.Bottom)
                    End If
                End If
            End If

            'Doing Wall (Effects)
            JumpHurdle = LevelSuite.WallJump(Q.Walls, Player.Loc, Player.Veloc, LandedOnTrap)
            ' Each solid kind below is handled the same way. Crush keeps the player airborne just
            ' under the block, GRAVITYTH lower, with Veloc 0. Landing stands the player on the
            ' block's top and adopts its ends. HeadBanger puts the head against the block's
            ' underside and sets xUp, which makes a later mobile wall head bump fatal.
            If JumpHurdle.RetState > 0 Then
                If JumpHurdle.RetState = SuiteReturnType.Crush Then
                    Player.IsJumping = True
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.OnSlope = False
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top + GRAVITYTH)
                    Player.Veloc = 0
                ElseIf JumpHurdle.RetState = SuiteReturnType.Landing Then
                    Player.IsJumping = False
                    Player.IsLongJumping = False
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.LeftEnd = JumpHurdle.IncValue.Left
                    Player.RightEnd = JumpHurdle.IncValue.Right
                    Player.AnimCycler = 0
                    Player.OnIce = False
                    Player.HorizontVeloc = 0
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Top - Player.Loc.Bottom)
                    ' Landing on a static solid right after a mobile wall pressed the head counts
                    ' as being squeezed.
                    If MobileHeadBump Then Player.HP = 0
                ElseIf JumpHurdle.RetState = SuiteReturnType.HeadBanger Then
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top)
                    Player.Veloc = 0
                    xUp = True
                End If
            End If

            'Doing Extrawall
            JumpHurdle = LevelSuite.WallJump(Q.Extrawalls, Player.Loc, Player.Veloc, LandedOnTrap)
            If JumpHurdle.RetState > 0 Then
                If JumpHurdle.RetState = SuiteReturnType.Crush Then
                    Player.IsJumping = True
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.OnSlope = False
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top + GRAVITYTH)
                    Player.Veloc = 0
                ElseIf JumpHurdle.RetState = SuiteReturnType.Landing Then
                    Player.IsJumping = False
                    Player.IsLongJumping = False
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.LeftEnd = JumpHurdle.IncValue.Left
                    Player.RightEnd = JumpHurdle.IncValue.Right
                    Player.AnimCycler = 0
                    Player.OnIce = False
                    Player.HorizontVeloc = 0
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Top - Player.Loc.Bottom)
                    If MobileHeadBump Then Player.HP = 0
                ElseIf JumpHurdle.RetState = SuiteReturnType.HeadBanger Then
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top)
                    Player.Veloc = 0
                    xUp = True
                End If
            End If

            'Doing Groundwall
            JumpHurdle = LevelSuite.WallJump(Q.Groundwalls, Player.Loc, Player.Veloc, LandedOnTrap)
            If JumpHurdle.RetState > 0 Then
                If JumpHurdle.RetState = SuiteReturnType.Crush Then
                    Player.IsJumping = True
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.OnSlope = False
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top + GRAVITYTH)
                    Player.Veloc = 0
                ElseIf JumpHurdle.RetState = SuiteReturnType.Landing Then
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.IsJumping = False
                    Player.IsLongJumping = False
                    Player.LeftEnd = JumpHurdle.IncValue.Left
                    Player.RightEnd = JumpHurdle.IncValue.Right
                    Player.AnimCycler = 0
                    Player.OnIce = False
                    Player.HorizontVeloc = 0
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Top - Player.Loc.Bottom)
                    If MobileHeadBump Then Player.HP = 0
                ElseIf JumpHurdle.RetState = SuiteReturnType.HeadBanger Then
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top)
                    Player.Veloc = 0
                    xUp = True
                End If
            End If

            'Doing Crates
            JumpHurdle = LevelSuite.WallJump(Q.Crates, Player.Loc, Player.Veloc, LandedOnTrap)
            ' Crates, eye beams and cross stays collide exactly like walls in this step.
            If JumpHurdle.RetState > 0 Then
                If JumpHurdle.RetState = SuiteReturnType.Crush Then
                    Player.IsJumping = True
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.OnSlope = False
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top + GRAVITYTH)
                    Player.Veloc = 0
                ElseIf JumpHurdle.RetState = SuiteReturnType.Landing Then
                    Player.IsJumping = False
                    Player.IsLongJumping = False
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.LeftEnd = JumpHurdle.IncValue.Left
                    Player.RightEnd = JumpHurdle.IncValue.Right
                    Player.AnimCycler = 0
                    Player.OnIce = False
                    Player.HorizontVeloc = 0
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Top - Player.Loc.Bottom)
                    If MobileHeadBump Then Player.HP = 0
                ElseIf JumpHurdle.RetState = SuiteReturnType.HeadBanger Then
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top)
                    Player.Veloc = 0
                    xUp = True
                End If
            End If

            'Doing EyeBeams
            JumpHurdle = LevelSuite.WallJump(Q.EyeBeams, Player.Loc, Player.Veloc, LandedOnTrap)
            If JumpHurdle.RetState > 0 Then

                If JumpHurdle.RetState = SuiteReturnType.Crush Then
                    Player.IsJumping = True
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.OnSlope = False
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top + GRAVITYTH)
                    Player.Veloc = 0
                ElseIf JumpHurdle.RetState = SuiteReturnType.Landing Then
                    Player.IsJumping = False
                    Player.IsLongJumping = False
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.LeftEnd = JumpHurdle.IncValue.Left
                    Player.RightEnd = JumpHurdle.IncValue.Right
                    Player.AnimCycler = 0
                    Player.OnIce = False
                    Player.HorizontVeloc = 0
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Top - Player.Loc.Bottom)
                    If MobileHeadBump Then Player.HP = 0
                ElseIf JumpHurdle.RetState = SuiteReturnType.HeadBanger Then
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top)
                    Player.Veloc = 0
                    xUp = True
                End If
            End If

            'Doing CrossStays
            JumpHurdle = LevelSuite.WallJump(Q.CrossStays, Player.Loc, Player.Veloc, LandedOnTrap)
            If JumpHurdle.RetState > 0 Then
                If JumpHurdle.RetState = SuiteReturnType.Crush Then
                    Player.IsJumping = True
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.OnSlope = False
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top + GRAVITYTH)
                    Player.Veloc = 0
                ElseIf JumpHurdle.RetState = SuiteReturnType.Landing Then
                    Player.IsJumping = False
                    Player.IsLongJumping = False
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.LeftEnd = JumpHurdle.IncValue.Left
                    Player.RightEnd = JumpHurdle.IncValue.Right
                    Player.AnimCycler = 0
                    Player.OnIce = False
                    Player.HorizontVeloc = 0
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Top - Player.Loc.Bottom)
                    If MobileHeadBump Then Player.HP = 0
                ElseIf JumpHurdle.RetState = SuiteReturnType.HeadBanger Then
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top)
                    Player.Veloc = 0
                    xUp = True
                End If
            End If


            'Doing Glasses
            JumpHurdle = LevelSuite.WallJump(Q.Glasses, Player.Loc, Player.Veloc, LandedOnTrap)
            ' Glass uses the glass sounds in place of the landing sound, and a hard enough landing
            ' breaks it.
            If JumpHurdle.RetState > 0 Then
                If JumpHurdle.RetState = SuiteReturnType.Crush Then
                    Player.IsJumping = True
                    Bbx.PlayWave(SonicEventType.HitGlass, Player.Veloc > 5)
                    Player.OnSlope = False
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top + GRAVITYTH)
                    Player.Veloc = 0
                ElseIf JumpHurdle.RetState = SuiteReturnType.Landing Then
                    ' A landing at Veloc 15 or more shatters the pane. The player is placed on it
                    ' and stopped, IsJumping is left as it was, and the next steps fall through
                    ' the gap. At Veloc 14.9 the pane holds and behaves like a wall.
                    If Player.Veloc >= 15 Then
                        Player.Veloc = 0
                        Player.Loc.Offset(0, JumpHurdle.IncValue.Top - Player.Loc.Bottom)
                        Bbx.PlayWave(SonicEventType.BreakGlass, True)
                        y = Q.Glasses.IndexOf(JumpHurdle.IncValue)
                        ' One shard is placed on each edge of the pane: at the left and right
                        ' edges by x, and at the top and bottom edges by y.
                        Q.AddShard(JumpHurdle.IncValue.Left, LOWGRAVITY * JumpHurdle.IncValue.Top + 0.75F * JumpHurdle.IncValue.Bottom, Ri.Next(11) * 0.5F - 2.5F)
                        Q.AddShard(JumpHurdle.IncValue.Right, 0.75F * JumpHurdle.IncValue.Top + LOWGRAVITY * JumpHurdle.IncValue.Bottom, Ri.Next(11) * 0.5F - 2.5F)
                        Q.AddShard(LOWGRAVITY * JumpHurdle.IncValue.Left + 0.75F * JumpHurdle.IncValue.Right, JumpHurdle.IncValue.Top, Ri.Next(11) * 0.5F - 2.5F)
                        Q.AddShard(0.75F * JumpHurdle.IncValue.Left + LOWGRAVITY * JumpHurdle.IncValue.Right, JumpHurdle.IncValue.Bottom, Ri.Next(11) * 0.5F - 2.5F)
                        ' The pane is replaced by a zero-size rectangle at (-1, 1000) rather than
                        ' removed. This keeps the indices of the other panes valid, and
                        ' BreakGlassIndex depends on them.
                        JumpHurdle.IncValue = New RectangleF(-1, 1000, 0, 0)
                        Q.Glasses(y) = JumpHurdle.IncValue
                    Else
                        Player.IsJumping = False
                        Player.IsLongJumping = False
                        Bbx.PlayWave(SonicEventType.HitGlass, Player.Veloc > 5)
                        Player.LeftEnd = JumpHurdle.IncValue.Left
                        Player.RightEnd = JumpHurdle.IncValue.Right
                        Player.AnimCycler = 0
                        Player.OnIce = False
                        Player.HorizontVeloc = 0
                        Player.Loc.Offset(0, JumpHurdle.IncValue.Top - Player.Loc.Bottom)
                        ' This remembers the glass under the feet, so a shot that shatters it
                        ' later drops the player.
                        BreakGlassIndex = Q.Glasses.IndexOf(JumpHurdle.IncValue)
                        If MobileHeadBump Then Player.HP = 0
                    End If
                ElseIf JumpHurdle.RetState = SuiteReturnType.HeadBanger Then
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top)
                    Player.Veloc = 0
                    xUp = True
                End If
            End If

            ' Rounds again after the static landings have moved the player, before the mobile wall
            ' and later tests.
            Player.Loc.X = Convert.ToSingle(Round(Player.Loc.Left * 1000, 0)) / 1000
            Player.Loc.Y = Convert.ToSingle(Round(Player.Loc.Top * 1000, 0)) / 1000
            ' MobileHeadBump is cleared here, just before the mobile wall check, and only the head bump below
            ' sets it again. The static wall checks above therefore see the value from the
            ' previous frame: landing on one of them right after a mobile wall head bump kills the
            ' player.
            MobileHeadBump = False 'Exception for Grounded Mobilewall
            JumpHurdle = LevelSuite.MobileWallJump(Q, Player.Loc, Player.Veloc, LandedOnTrap)
            If JumpHurdle.RetState > 0 Then
                ' Being crushed against a mobile wall from below kills the player outright, unlike
                ' static solids, and Veloc takes Extra.
                If JumpHurdle.RetState = SuiteReturnType.Crush Then
                    Player.IsJumping = True
                    Player.OnSlope = False
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top + GRAVITYTH)
                    Player.Veloc = JumpHurdle.Extra
                    Player.HP = 0
                ElseIf JumpHurdle.RetState = SuiteReturnType.Landing Then
                    Player.IsJumping = False
                    Player.IsLongJumping = False
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.LeftEnd = JumpHurdle.IncValue.Left
                    Player.RightEnd = JumpHurdle.IncValue.Right
                    ' Extra carries the index of the mobile wall landed on, which the ride code at
                    ' the top of the next step uses.
                    MobileIndex = Convert.ToInt32(JumpHurdle.Extra)
                    Player.AnimCycler = 0
                    Player.OnIce = False
                    Player.HorizontVeloc = 0
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Top - Player.Loc.Bottom)
                    ' A player who lands on a rising mobile wall while overlapping a static wall
                    ' dies.
                    For Each Wall In Q.Walls
                        If Player.Loc.IntersectsWith(Wall) Then
                            Dim Somewall As MovingWall = Q.Mobilewalls(Convert.ToInt32(JumpHurdle.Extra))
                            If Somewall.dY < 0 Then Player.HP = 0
                        End If
                    Next
                ElseIf JumpHurdle.RetState = SuiteReturnType.HeadBanger Then
                    ' The head is pushed below the mobile wall by Abs(Extra) more, and Veloc
                    ' becomes Extra + 1. If a static ceiling was hit earlier in this step, the
                    ' player is caught between the two and dies.
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top + Abs(JumpHurdle.Extra))
                    Player.Veloc = JumpHurdle.Extra + 1
                    If xUp Then
                        Player.HP = 0  'squish scenario
                    Else
                        MobileHeadBump = True          ' to disable LevelSuite.WallJump' effects (for demo level bug)
                    End If
                End If
            End If
            ' A conveyor landing stores Extra in KonveyIndex, which the carry code at the top of
            ' Movement applies from the next step on. Conveyor head bumps do not set xUp.
            JumpHurdle = LevelSuite.ConveyorJump(Q, Player.Loc, Player.Veloc, LandedOnTrap)
            If JumpHurdle.RetState > 0 Then
                If JumpHurdle.RetState = SuiteReturnType.Crush Then
                    Player.IsJumping = True
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.OnSlope = False
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top + GRAVITYTH)
                    Player.Veloc = 0
                ElseIf JumpHurdle.RetState = SuiteReturnType.Landing Then
                    Player.IsJumping = False
                    Player.IsLongJumping = False
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.LeftEnd = JumpHurdle.IncValue.Left
                    Player.RightEnd = JumpHurdle.IncValue.Right
                    KonveyIndex = Convert.ToInt32(JumpHurdle.Extra)
                    Player.AnimCycler = 0
                    Player.OnIce = False
                    Player.HorizontVeloc = 0
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Top - Player.Loc.Bottom)
                ElseIf JumpHurdle.RetState = SuiteReturnType.HeadBanger Then
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top)
                    Player.Veloc = 0
                End If
            End If
            ' Sloped walls land like trapezoid platforms: Extra is the height under the player,
            ' and LH and RH are the end heights. LH also serves as the ladder top while climbing,
            ' so these fields change meaning with the player's state.
            JumpHurdle = LevelSuite.SlopeWallJump(Q.Slopedwalls, Player.Loc, Player.Veloc, LandedOnTrap)
            If JumpHurdle.RetState > 0 Then
                If JumpHurdle.RetState = SuiteReturnType.Crush Then
                    Player.IsJumping = True
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.OnSlope = False
                    Player.Loc.Offset(0, Slopedwall.R.Bottom - Player.Loc.Top + GRAVITYTH)
                    Player.Veloc = 0
                ElseIf JumpHurdle.RetState = SuiteReturnType.Landing Then
                    Player.IsJumping = False
                    Player.IsLongJumping = False
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.OnIce = False
                    Player.HorizontVeloc = 0
                    Player.LeftEnd = JumpHurdle.TrpValue.R.Left
                    Player.RightEnd = JumpHurdle.TrpValue.R.Right
                    Player.AnimCycler = 0
                    Player.Loc.Offset(0, JumpHurdle.Extra - Player.Loc.Bottom)
                    Player.OnSlope = True
                    Player.LH = JumpHurdle.TrpValue.LeftHeight
                    Player.RH = JumpHurdle.TrpValue.RightHeight
                ElseIf JumpHurdle.RetState = SuiteReturnType.HeadBanger Then
                    Player.Loc.Offset(0, JumpHurdle.TrpValue.R.Bottom - Player.Loc.Top)
                    Player.Veloc = 0
                End If
            End If
            ' A jumpboard landing does not end the jump. It places the feet on the board and
            ' relaunches with Veloc = Extra / 3.2, so an Extra of -32 gives -10. Here LH and RH
            ' receive the board's left and right X.
            JumpHurdle = LevelSuite.JumpBoxJump(Q.Jumpboards, Player.Loc, Player.Veloc, LandedOnTrap)
            If JumpHurdle.RetState > 0 Then
                If JumpHurdle.RetState = SuiteReturnType.Crush Then
                    Player.IsJumping = True
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.OnSlope = False
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top + GRAVITYTH)
                    Player.Veloc = 0
                ElseIf JumpHurdle.RetState = SuiteReturnType.Landing Then
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.Veloc = JumpHurdle.Extra / 3.2F
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Top - Player.Loc.Bottom)
                    Player.LH = JumpHurdle.IncValue.Left
                    Player.RH = JumpHurdle.IncValue.Right
                ElseIf JumpHurdle.RetState = SuiteReturnType.HeadBanger Then
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top)
                    Player.Veloc = 0
                End If
            End If

            ' A switch landing stores Extra in RTDIndex, and the gate loop after this block powers
            ' that switch while the index stays set.
            JumpHurdle = LevelSuite.OpenSwitchJump(Q.RTDs, Player.Loc, Player.Veloc, LandedOnTrap)
            If JumpHurdle.RetState > 0 Then
                If JumpHurdle.RetState = SuiteReturnType.Crush Then
                    Player.IsJumping = True
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.OnSlope = False
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top + GRAVITYTH)
                    Player.Veloc = 0
                ElseIf JumpHurdle.RetState = SuiteReturnType.Landing Then
                    Player.IsJumping = False
                    Player.IsLongJumping = False
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.OnIce = False
                    Player.HorizontVeloc = 0
                    Player.AnimCycler = 0
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Top - Player.Loc.Bottom)
                    Player.LeftEnd = JumpHurdle.IncValue.Left
                    Player.RightEnd = JumpHurdle.IncValue.Right
                    Player.Veloc = 0
                    RTDIndex = JumpHurdle.Extra
                ElseIf JumpHurdle.RetState = SuiteReturnType.HeadBanger Then
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top)
                    Player.Veloc = 0
                End If
            End If

            ' Pneumos use the same detector as switches. A landing also stores PNMData from
            ' ExtraTwo, scaled by ICECLOSENESS.
            JumpHurdle = LevelSuite.OpenSwitchJump(Q.Pneumos, Player.Loc, Player.Veloc, LandedOnTrap)
            If JumpHurdle.RetState > 0 Then
                If JumpHurdle.RetState = SuiteReturnType.Crush Then
                    Player.IsJumping = True
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.OnSlope = False
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top + GRAVITYTH)
                    Player.Veloc = 0
                ElseIf JumpHurdle.RetState = SuiteReturnType.Landing Then
                    Player.IsJumping = False
                    Player.IsLongJumping = False
                    Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                    Player.OnIce = False
                    Player.HorizontVeloc = 0
                    Player.AnimCycler = 0
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Top - Player.Loc.Bottom)
                    Player.LeftEnd = JumpHurdle.IncValue.Left
                    Player.RightEnd = JumpHurdle.IncValue.Right
                    Player.Veloc = 0
                    PNMIndex = JumpHurdle.Extra
                    ' The pneumo setting is applied every frame after the switches for as long as PNMIndex
                    ' points at it.
                    PNMData = ICECLOSENESS * JumpHurdle.ExtraTwo
                ElseIf JumpHurdle.RetState = SuiteReturnType.HeadBanger Then
                    Player.Loc.Offset(0, JumpHurdle.IncValue.Bottom - Player.Loc.Top)
                    Player.Veloc = 0
                End If
            End If

        Else
            ' A standing player who is not climbing only tests mobile walls here. A descending
            ' wall that overlaps them kills them, and any other overlapping wall becomes the
            ' ground and the ride target.
            For Each MobileWall2 In Q.Mobilewalls
                If Player.Loc.IntersectsWith(MobileWall2.Loc) Then
                    If MobileWall2.dY > 0 Then
                        Player.HP = 0
                    Else
                        Player.IsJumping = False
                        Player.IsLongJumping = False
                        Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
                        Player.OnIce = False
                        Player.HorizontVeloc = 0
                        Player.OnSlope = False
                        Player.LeftEnd = MobileWall2.Loc.Left
                        Player.RightEnd = MobileWall2.Loc.Right
                        MobileIndex = Q.Mobilewalls.IndexOf(MobileWall2)
                        Player.AnimCycler = 0
                        Player.Loc.Offset(0, MobileWall2.Loc.Top - Player.Loc.Bottom)
                    End If
                End If
            Next
        End If
        'Another Player-Placed entities
        For y = 0 To Q.RTDs.Count - 1
            OpSw = Q.RTDs(y)
            ' The switch stood on powers up by 4 per step and plays the gate sound in the step its
            ' Data first reaches 500. The others decay by LOWGRAVITY per step, and their gate
            ' kills a player standing in it, though a jumping player passes through.
            If RTDIndex = y Then
                Dim OldData As Single = OpSw.Data
                OpSw.PowerUp(4)
                Bbx.PlayWave(SonicEventType.GateOpen, OpSw.Data = 500 AndAlso OldData <> 500)
            Else
                OpSw.Decay(LOWGRAVITY)
                If Player.Loc.IntersectsWith(OpSw.Gate) Then
                    If Not Player.IsJumping Then
                        Player.HP = 0
                    End If
                End If
            End If
            ' Each explosion touching a switch powers it by 15, so several explosions add up in
            ' one step.
            For Each Boomblast In Q.Explosions
                If OpSw.Switch.IntersectsWith(Boomblast.Rect) Then
                    OpSw.PowerUp(15)
                    Bbx.PlayWave(SonicEventType.GateOpen, OpSw.Data = 500)
                End If
            Next
            Q.RTDs(y) = OpSw
        Next
        If PNMIndex >= 0 Then
            OpSw = Q.Pneumos(PNMIndex)
            OpSw.Setting(PNMData)
            Q.Pneumos(PNMIndex) = OpSw
        End If
        ' Each water rectangle is trimmed by 16 at the top before the test, so the player counts
        ' as in water only when overlapping it below that top band. The loop stops at the first
        ' water that overlaps the player.
        y = 0
        ' Already in water: InWater is cleared and derived again, so leaving every water turns it
        ' off, and staying in needs no extra handling.
        If Player.InWater Then  'Iffy
            Player.InWater = False
            Do Until y = Q.Waters.Count OrElse Player.InWater
                Water = Q.Waters(y)
                Water.Y += 16
                Water.Height -= 16
                If Player.Loc.IntersectsWith(Water) Then
                    Player.InWater = True
                    Player.IsLongJumping = False
                End If
                y += 1
            Loop
        Else
            ' Entering water from outside divides Veloc by 4, so 8 becomes 2, and the splash
            ' sound's flag is decided from that reduced speed.
            Do Until y = Q.Waters.Count OrElse Player.InWater
                Water = Q.Waters(y)
                Water.Y += 16
                Water.Height -= 16
                If Player.Loc.IntersectsWith(Water) Then
                    Player.InWater = True
                    Player.IsLongJumping = False
                    Player.Veloc = Player.Veloc / 4
                    Bbx.PlayWave(SonicEventType.Splash, Player.Veloc > 2)
                End If
                y += 1
            Loop
        End If
        ' A collected coin is replaced by an empty rectangle rather than removed, so Q.Coins.Count
        ' stays the level's total for the collected/total figure in the HUD.
        For y = 0 To Q.Coins.Count - 1
            Coin = Q.Coins(y)
            If Coin.IntersectsWith(Player.Loc) Then
                Coin = New RectangleF
                Player.Coincount += 1
                Bbx.PlayWave(SonicEventType.Coinage, True)
                Q.Coins(y) = Coin
            End If
        Next
        ' Checks the five message slots. A slot fires once, when the player's X reaches its X, and
        ' is then emptied with MessageID 0. If several fire in one step, the last slot's message
        ' wins.
        For y = 0 To 4
            If Q.AutoMessages(y).MessageID > 0 AndAlso Player.Loc.X >= Q.AutoMessages(y).X Then
                ActiveMessageIndex = Q.AutoMessages(y).MessageID
                Q.AutoMessages(y) = New AutoMessage(0, 0)
            End If
        Next
        ' Messages is called on every step while ActiveMessageIndex is above 0. The HUD block at
        ' the end clears the index when DisplayCounter runs out.
        If ActiveMessageIndex > 0 Then Messages(ActiveMessageIndex)
        ' An Upgrade with zero width counts as absent.
        If Upgrade.Width > 0 Then
            If Upgrade.IntersectsWith(Player.Loc) Then GetUpgrade()
        End If
        ' Bits(0), the camera and its focus follow the player's centre at (X + 8, Y + 16). The
        ' camera sits 20 units higher and 300 back on Z, and the focus point sits 1 unit left of
        ' the centre.
        Bits(0) = New Vector3(Player.Loc.X + 8, Player.Loc.Y + 16, 0)
        Camera = New Vector3((Player.Loc.X + 8), (Player.Loc.Y + 16) - 20, -300)
        FocusPt = New Vector3(((Player.Loc.X + 8) - 1), (Player.Loc.Y + 16) - 20, 0)
        Dim actualplayer As RectangleF
        ' With EvadeUp, monsters test against a box shrunk by 6 on every side, so a 16 by 32
        ' player becomes 4 by 20. Landings and the other tests still use the full box.
        If Player.EvadeUp Then
            actualplayer = New RectangleF(Player.Loc.Left + 6, Player.Loc.Top + 6, Player.Loc.Width - 12, Player.Loc.Height - 12)
        Else
            actualplayer = Player.Loc
        End If
        Dim dahMonster As IMonster
        Dim BossHP, BossMaxHP As Integer
        y = 0
        ' The index advances only when the monster stays. Removing a dead one shifts the next into
        ' slot y. Count is re-read each pass, so shots added inside the loop are handled this frame.
        While y < Q.Monsters.Count
            dahMonster = Q.Monsters(y)
            ' Dead monsters are removed here. On boss stages (LevelMinor 8), a dead boss starts
            ' the victory cutscene and a dead phase switches the music. Dead explosions, negations
            ' and shards also leave their own lists, so their area effects further down stop.
            If dahMonster.Dead Then
                If LevelMinor = 8 Then      'Only Bosses can trigger a cutscene
                    If TypeOf dahMonster Is BossOne Then
                        MyMode = DisplayMode.VictoryCutscene : CtrTwo = 0
                    ElseIf TypeOf dahMonster Is BossTwo Then
                        MyMode = DisplayMode.VictoryCutscene : CtrTwo = 0
                    ElseIf TypeOf dahMonster Is BossThree Then
                        MyMode = DisplayMode.VictoryCutscene : CtrTwo = 0
                    ElseIf TypeOf dahMonster Is BossFour Then
                        MyMode = DisplayMode.VictoryCutscene : CtrTwo = 0
                    ElseIf TypeOf dahMonster Is BossFive Then
                        MyMode = DisplayMode.VictoryCutscene : CtrTwo = 0
                    ElseIf TypeOf dahMonster Is BossSix Then
                        MyMode = DisplayMode.VictoryCutscene : CtrTwo = 0
                    ElseIf TypeOf dahMonster Is BossSeven Then
                        MyMode = DisplayMode.VictoryCutscene : CtrTwo = 0
                    ElseIf TypeOf dahMonster Is PhaseOne Then
                        Bbx.PlayMusic(Application.StartupPath + "\files\iktru" + Ext)
                    ElseIf TypeOf dahMonster Is PhaseTwo Then
                        Bbx.PlayMusic(Application.StartupPath + "\files\PlatformTour" + Ext)
                    ElseIf TypeOf dahMonster Is PhaseThree Then
                        Bbx.PlayMusic(Application.StartupPath + "\files\lurkalurk" + Ext)
                    End If
                End If
                If TypeOf dahMonster Is Explosion Then
                    Q.Explosions.Remove(dahMonster)
                ElseIf TypeOf dahMonster Is Negation Then
                    Q.Negations.Remove(dahMonster)
                ElseIf TypeOf dahMonster Is Shard Then
                    Q.Shards.Remove(dahMonster)
                End If
                Q.Monsters.Remove(dahMonster)
            Else
                ' A live monster moves first. y advances before any shot is removed, so the index
                ' adjustment below works against the position after this monster.
                dahMonster.Move(Player.Loc, Q)
                y += 1
                ' Contact costs 5 HP, or 4 with DefenseUp, then starts an invulnerability window:
                ' HIGHINVULN with EvadeUp, INVULNTIME otherwise. The player's own bullets do no
                ' contact damage, and explosions do none while FlameRetardEnable is set. Tick
                ' parity alternates between the two hit sounds.
                If dahMonster.IntersectsWith(actualplayer) Then
                    If Player.TemporarilyInvulnerable = 0 Then
                        If Not TypeOf dahMonster Is SelfBullet Then
                            If Not (TypeOf dahMonster Is Explosion AndAlso Player.FlameRetardEnable) Then
                                If Player.DefenseUp Then
                                    Player.HP -= 4
                                Else
                                    Player.HP -= 5
                                End If
                                If Player.EvadeUp Then
                                    Player.TemporarilyInvulnerable = HIGHINVULN
                                Else
                                    Player.TemporarilyInvulnerable = INVULNTIME
                                End If
                                If Tick Mod 2 = 0 Then
                                    Bbx.PlayWave(SonicEventType.HitTwo, True)
                                Else
                                    Bbx.PlayWave(SonicEventType.HitOne, True)
                                End If
                            End If
                            ' Touching a negation also fills every idle shot slot with a new
                            ' SelfBullet from the player's centre. These are added to Q.Monsters,
                            ' so the While loop reaches them later in this same step.
                            If TypeOf dahMonster Is Negation Then
                                For x = 0 To Player.Shots.Length - 1
                                    If Not Player.Shots(x).Flying Then
                                        Player.Shots(x) = New SelfBullet(Player.Loc.X + 8, Player.Loc.Y + 16, Player.ShotSpeed / 4, LOWGRAVITY * (Ri.Next(41) - 20), 0, 0.8F, 1000)
                                        Player.Shots(x).Flying = True
                                        Q.Monsters.Add(Player.Shots(x))
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
                Dim Execute As Boolean
                ' Each flying shot whose point lies inside the monster's rectangle calls Harm with
                ' its type and X speed, and Harm's result decides whether the shot is spent.
                ' Plasma shots are never spent here, so one can hit several monsters. Any unlisted
                ' shot type counts as ShockWave.
                For x = 0 To Player.Shots.Length - 1
                    If Player.Shots(x).Flying Then
                        If Not dahMonster.Rect.Contains(Player.Shots(x).Loc) Then Continue For
                        If TypeOf Player.Shots(x) Is SelfAquabullet Then
                            Execute = dahMonster.Harm(Q, ShotTypes.Aquabullet, Player.Shots(x).Veloc.X)
                        ElseIf TypeOf Player.Shots(x) Is SelfScrewer Then
                            Execute = dahMonster.Harm(Q, ShotTypes.Screwer, Player.Shots(x).Veloc.X)
                        ElseIf TypeOf Player.Shots(x) Is SelfRubberet Then
                            Execute = dahMonster.Harm(Q, ShotTypes.Rubberet, Player.Shots(x).Veloc.X)
                        ElseIf TypeOf Player.Shots(x) Is SelfCorkwheel Then
                            Execute = dahMonster.Harm(Q, ShotTypes.Corkwheel, Player.Shots(x).Veloc.X)
                        ElseIf TypeOf Player.Shots(x) Is SelfForceMod Then
                            Execute = dahMonster.Harm(Q, ShotTypes.ForceMod, Player.Shots(x).Veloc.X)
                        ElseIf TypeOf Player.Shots(x) Is SelfNapalm Then
                            Execute = dahMonster.Harm(Q, ShotTypes.Napalm, Player.Shots(x).Veloc.X)
                        ElseIf TypeOf Player.Shots(x) Is SelfStoneBullet Then
                            Execute = dahMonster.Harm(Q, ShotTypes.Stonebullet, Player.Shots(x).Veloc.X)
                        ElseIf TypeOf Player.Shots(x) Is SelfPlasma Then
                            dahMonster.Harm(Q, ShotTypes.Plasma, Player.Shots(x).Veloc.X)
                            Execute = False
                        ElseIf TypeOf Player.Shots(x) Is SelfPearl Then
                            Execute = dahMonster.Harm(Q, ShotTypes.Pearl, Player.Shots(x).Veloc.X)
                        Else
                            Execute = dahMonster.Harm(Q, ShotTypes.ShockWave, Player.Shots(x).Veloc.X)
                        End If
                        If Execute Then
                            Player.Shots(x).Flying = False
                            Dim ShotIndex As Integer = Q.Monsters.IndexOf(Player.Shots(x))
                            ' When the spent shot sits earlier in Q.Monsters than the next index,
                            ' removing it shifts the rest down by one, so y is decreased to keep
                            ' the next monster from being skipped. With the shot at 2 and y at 6,
                            ' the next monster moves to 5 and y becomes 5.
                            If ShotIndex >= 0 AndAlso ShotIndex < y Then y -= 1
                            Q.Monsters.Remove(Player.Shots(x))
                        End If
                    End If
                Next
                ' Area effects hurt every overlapping monster on each step, all with zero speed:
                ' explosions as Napalm, negations as Plasma and shards as Rubberet. An effect does
                ' not hurt others of its own kind.
                If Not TypeOf dahMonster Is Explosion Then
                    x = 0
                    While x < Q.Explosions.Count
                        Boomblast = Q.Explosions(x)
                        If Boomblast.IntersectsWith(dahMonster.Rect) Then dahMonster.Harm(Q, ShotTypes.Napalm, 0)
                        x += 1
                    End While
                End If
                If Not TypeOf dahMonster Is Negation Then
                    x = 0
                    While x < Q.Negations.Count
                        Deadzone = Q.Negations(x)
                        If Deadzone.IntersectsWith(dahMonster.Rect) Then dahMonster.Harm(Q, ShotTypes.Plasma, 0)
                        x += 1
                    End While
                End If
                If Not TypeOf dahMonster Is Shard Then
                    x = 0
                    While x < Q.Shards.Count
                        Sharp = Q.Shards(x)
                        If Sharp.IntersectsWith(dahMonster.Rect) Then dahMonster.Harm(Q, ShotTypes.Rubberet, 0)
                        x += 1
                    End While
                End If
                ' Force and stone projectiles, the player's or not, shatter any glass they touch,
                ' with the same shards and parked rectangle as a hard landing. If the player
                ' stands on that pane, they start falling from rest.
                If TypeOf dahMonster Is SelfForceMod OrElse TypeOf dahMonster Is ForceMod OrElse TypeOf dahMonster Is SelfStoneBullet OrElse TypeOf dahMonster Is StoneBullet Then
                    x = 0
                    While x < Q.Glasses.Count
                        Wall = Q.Glasses(x)
                        If Wall.IntersectsWith(dahMonster.Rect) Then
                            Bbx.PlayWave(SonicEventType.BreakGlass, True)
                            Q.AddShard(Wall.Left, LOWGRAVITY * Wall.Top + 0.75F * Wall.Bottom, Ri.Next(11) * 0.5F - 2.5F)
                            Q.AddShard(Wall.Right, 0.75F * Wall.Top + LOWGRAVITY * Wall.Bottom, Ri.Next(11) * 0.5F - 2.5F)
                            Q.AddShard(LOWGRAVITY * Wall.Left + 0.75F * Wall.Right, Wall.Top, Ri.Next(11) * 0.5F - 2.5F)
                            Q.AddShard(0.75F * Wall.Left + LOWGRAVITY * Wall.Right, Wall.Bottom, Ri.Next(11) * 0.5F - 2.5F)
                            Wall = New RectangleF(-1, 1000, 0, 0)
                            Q.Glasses(x) = Wall
                            If BreakGlassIndex = x AndAlso Not Player.IsJumping Then
                                Player.IsJumping = True
                                Player.Veloc = 0
                            End If
                        End If
                        x += 1
                    End While
                End If
                ' The HUD shows the last live boss reached in the list, and the maximum is fixed
                ' per boss type. With no boss alive, both values stay 0.
                If TypeOf dahMonster Is BossOne Then
                    BossHP = DirectCast(dahMonster, BossOne).HP : BossMaxHP = 40
                ElseIf TypeOf dahMonster Is BossTwo Then
                    BossHP = DirectCast(dahMonster, BossTwo).HP : BossMaxHP = 180
                ElseIf TypeOf dahMonster Is BossThree Then
                    BossHP = DirectCast(dahMonster, BossThree).HP : BossMaxHP = 200
                ElseIf TypeOf dahMonster Is BossFour Then
                    BossHP = DirectCast(dahMonster, BossFour).HP : BossMaxHP = 400
                ElseIf TypeOf dahMonster Is BossFive Then
                    BossHP = DirectCast(dahMonster, BossFive).HP : BossMaxHP = 450
                ElseIf TypeOf dahMonster Is BossSix Then
                    BossHP = DirectCast(dahMonster, BossSix).HP : BossMaxHP = 400
                ElseIf TypeOf dahMonster Is BossSeven Then
                    BossHP = DirectCast(dahMonster, BossSeven).HP : BossMaxHP = 1440
                ElseIf TypeOf dahMonster Is PhaseOne Then
                    BossHP = DirectCast(dahMonster, PhaseOne).HP : BossMaxHP = 150
                ElseIf TypeOf dahMonster Is PhaseTwo Then
                    BossHP = DirectCast(dahMonster, PhaseTwo).HP : BossMaxHP = 2450
                ElseIf TypeOf dahMonster Is PhaseThree Then
                    BossHP = DirectCast(dahMonster, PhaseThree).HP : BossMaxHP = 400
                End If
            End If
        End While
        ' Queued sound events are played and removed from the end backward, so RemoveAt does not
        ' shift entries still to be visited. They therefore play in reverse queue order.
        For y = Q.SonicEvents.Count - 1 To 0 Step -1
            Bbx.PlayWave(Q.SonicEvents(y), True)
            Q.SonicEvents.RemoveAt(y)
        Next
        ' Lava costs 1 HP per step for each lava rectangle touched, so two overlapping lavas cost
        ' 2. FlameRetardEnable skips this entirely.
        If Not Player.FlameRetardEnable Then
            For Each Lava In Q.Lavas
                If Lava.IntersectsWith(Player.Loc) Then
                    Player.HP -= 1
                End If
            Next
        End If
        ' Feet below Y 600 mean the player has fallen out of the level and dies.
        If Player.Loc.Bottom > 600 Then
            Player.HP = 0
        End If
        ' Every HP = 0 case above ends here. The game switches to the death screen and builds a
        ' 19-line text block: the HUD line, 16 blank lines, the failure line and the prompt.
        If Player.HP <= 0 Then
            MyMode = DisplayMode.YouDied
            Bbx.StopMusic()
            CusText(0) = "LEVEL " & LevelMajor.ToString & "-" & LevelMinor.ToString & "  - - - HEALTH " & Player.HP.ToString("000") & "% Coin: " & Player.Coincount & "/" & Q.Coins.Count.ToString("0") & " FPS" & FPS.ToString
            CusText(1) = ""
            CusText(2) = ""
            CusText(3) = ""
            CusText(4) = ""
            CusText(5) = ""
            CusText(6) = ""
            CusText(7) = ""
            CusText(8) = ""
            CusText(9) = ""
            CusText(10) = ""
            CusText(11) = ""
            CusText(12) = ""
            CusText(13) = ""
            CusText(14) = ""
            CusText(15) = ""
            CusText(16) = ""
            CusText(17) = "                    FAILURE!"
            CusText(18) = "PRESS ENTER TO RETRY OR ESC TO QUIT"
            CusLines = 19
            ' Clearing MobileHeadBump keeps a pending head-bump kill from carrying into the retry.
            MobileHeadBump = False
        Else
            'Victory Conditions
            If LevelMinor = 8 Then
                ' Boss stages show the boss's HP in place of the coin count.
                CusText(0) = "LEVEL " & LevelMajor.ToString & "-" & LevelMinor.ToString & "  - - - HEALTH " & Player.HP.ToString("000") & "% Boss: " & BossHP.ToString("0") & "/" & BossMaxHP.ToString("0") & " FPS" & FPS.ToString
            Else
                CusText(0) = "LEVEL " & LevelMajor.ToString & "-" & LevelMinor.ToString & "  - - - HEALTH " & Player.HP.ToString("000") & "% Coin: " & Player.Coincount & "/" & Q.Coins.Count.ToString("0") & " FPS" & FPS.ToString
            End If
            ' While a message is displayed, DisplayCounter counts down each step. When it runs out
            ' the message ends, and message 15 leads to the end credits. Otherwise CusLines shows
            ' one line, or two while EquipTimer counts down.
            If DisplayActive Then
                DisplayCounter -= 1
                If DisplayCounter <= 0 Then
                    DisplayActive = False
                    If ActiveMessageIndex = 15 Then
                        MyMode = DisplayMode.EndCredits : CtrTwo = 0
                    End If
                    ActiveMessageIndex = 0
                End If
            Else
                If EquipTimer = 0 Then
                    CusLines = 1
                Else
                    CusLines = 2
                    EquipTimer -= 1
                End If
            End If
            ' Invulnerability only counts down on steps the player survives.
            If Player.TemporarilyInvulnerable > 0 Then Player.TemporarilyInvulnerable -= 1
        End If
        ' Lights(0) follows the player's top-left corner rather than the centre used for the
        ' camera.
        D9.Lights(0).Position = New Vector3(Player.Loc.X, Player.Loc.Y, 0)

    End Sub
End Class
End Namespace
