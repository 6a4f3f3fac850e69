Imports Microsoft.DirectX

Namespace Project3
''' <summary>
''' Stays idle until the player comes within range, then attacks with a hop left, a hop right and a
''' water shot at the top of each hop, walking the level's obstacle lists itself to bounce and land.
''' </summary>
Public Class BookooLeap
    Implements IMonster
    ''' <summary>
    ''' Every Boolean field starts False, so a new body is idle and sitting, and Draw shows it
    ''' facing right until an attack begins.
    ''' </summary>
    Public Sub New(ByVal Source As RectangleF, ByVal Leftoffset As Single)
        ' The bottom edge rests on the top of Source, shifted right by Leftoffset.
        mr = New RectangleF(Source.Left + Leftoffset, Source.Top - MYHEIGHT, SITWIDTH, MYHEIGHT)
        hp = 4
    End Sub


    ''' <summary>
    ''' Reduced only by Harm and nothing raises or clamps it, so heavy hits leave it below zero: 4 -
    ''' 10 gives -6, which Dead still reports as dead.
    ''' </summary>
    Private hp As Integer
    ''' <summary>
    ''' Collision box whose width stays SITWIDTH in every pose; Move offsets it, while Rect,
    ''' Position and IntersectsWith read it.
    ''' </summary>
    Private mr As RectangleF
    ''' <summary>
    ''' Set at takeoff and cleared when a landing snaps the bottom onto a top edge; Draw and Width
    ''' also read it to pick the jumping pose.
    ''' </summary>
    Private jumping As Boolean
    ''' <summary>
    ''' Gives both the direction of the next takeoff and the facing Draw uses; a side bounce flips
    ''' it together with vx.
    ''' </summary>
    Private goingleft As Boolean
    ''' <summary>
    ''' Set by the proximity test and cleared only after a landing while goingleft is False, which
    ''' ends one attack.
    ''' </summary>
    Private attacking As Boolean
    ''' <summary>
    ''' Per-call velocity: vx is set to plus or minus 6 at takeoff and only changes sign on bounces,
    ''' while vy starts at -8 and gains 0.5 each jumping call.
    ''' </summary>
    Private vx, vy As Single
    ''' <summary>
    ''' Counts volleys and is never reset, so the shot pattern carries on from one attack to the
    ''' next.
    ''' </summary>
    Private internalcounter As Integer


    ''' <summary>
    ''' Height of mr, also reported by Height in every pose.
    ''' </summary>
    Const MYHEIGHT As Single = 21.0F
    Const SITWIDTH As Single = 23.0F
    ''' <summary>
    ''' Used only by Width; the collision box does not grow to it.
    ''' </summary>
    Const JUMPWIDTH As Single = 36.0F
    ''' <summary>
    ''' Horizontal half-range of the proximity test in Move.
    ''' </summary>
    Const XAZ As Single = 350.0F
    ''' <summary>
    ''' Vertical half-range of the proximity test in Move.
    ''' </summary>
    Const YAZ As Single = 200.0F


    ''' <summary>
    ''' Any hp at or below zero counts, so overshooting hits such as -6 still read as dead.
    ''' </summary>
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function

    ''' <summary>
    ''' Writes four vertices at CI to CI+3 in a fixed 2 by 2 local square, so vs must hold at least
    ''' CI+4 entries and placement comes from elsewhere. The texture is split across u: 0 to 0.2
    ''' sitting left, 0.2 to 0.5 jumping left, 0.5 to 0.7 sitting right, 0.7 to 1 jumping right.
    ''' </summary>
    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        If jumping AndAlso goingleft Then
            ' Each vertex is x, y, z, colour, u, v; colour -1 sets every bit of the packed ARGB
            ' value (opaque white), and v runs from 0 at y 0 to 1 at y 2.
            vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.2F, 0)
            vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.2F, 1)

            vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5F, 0)
            vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5F, 1)
        ElseIf jumping Then
            vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.7F, 0)
            vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.7F, 1)

            vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
            vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
        ElseIf goingleft Then
            'looking left
            vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
            vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)

            vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.2F, 0)
            vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.2F, 1)
        Else
            'looking right
            vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5F, 0)
            vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5F, 1)

            vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.7F, 0)
            vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.7F, 1)
        End If
    End Sub

    ''' <summary>
    ''' Starting from 4 hp, four Aquabullet hits, two hits of an unlisted kind, or one hit of any
    ''' other listed kind leave it dead. Every kind plays the same sound and the result is always
    ''' True.
    ''' </summary>
    Public Overloads Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        ' Every branch queues the same ShotHit event, so only the hp loss depends on BY.
        If BY = ShotTypes.Aquabullet Then
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            hp -= 1
        ElseIf BY = ShotTypes.ShockWave Then
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            hp -= 4
        ElseIf BY = ShotTypes.Stonebullet Then
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            ' Stonebullet and Plasma both take 10 from a body that starts at 4, so one hit ends at
            ' -6.
            hp -= 10
        ElseIf BY = ShotTypes.Plasma Then
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            hp -= 10
        Else
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            hp -= 2
        End If
        Return True
    End Function

    ''' <summary>
    ''' Stays 21 whatever the pose, unlike Width.
    ''' </summary>
    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    ''' <summary>
    ''' Same fixed value for every instance.
    ''' </summary>
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 88
        End Get
    End Property

    ''' <summary>
    ''' Tests against mr, so a jumping body is still hit with its 23-wide box even though Width
    ''' reports 36.
    ''' </summary>
    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return R.IntersectsWith(mr)
    End Function

    ''' <summary>
    ''' Each call is one frame of a small state machine: idle runs the proximity test, attacking but
    ''' grounded takes off, and jumping moves sideways, resolves side hits, moves vertically,
    ''' resolves floors and ceilings, then lands or may fire.
    ''' </summary>
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' Holds plus or minus 1 for the player's side when a volley fires; unused on other paths.
        Dim facecombine As Single
        If attacking Then
            If jumping Then ''CONTINUE MOVING
                ' The sideways step is applied and resolved before the vertical step, so side
                ' pushes use the height from before this frame's fall.
                mr.X += vx
                ' The push direction is picked from the sign of vx once per frame; a flip inside
                ' these loops does not switch the later loops to the other edge.
                If vx < 0 Then ''GOING LEFT
                    ' Moving left, any overlap puts the left edge on the obstacle's right edge,
                    ' for example Left 98 against Right 100 gives an offset of +2. If the body
                    ' still overlaps a later rectangle after a push, it flips again and the two
                    ' flips cancel.
                    For Each RR As RectangleF In Q.Walls
                        If mr.IntersectsWith(RR) Then
                            mr.Offset(RR.Right - mr.Left, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each RR As RectangleF In Q.Extrawalls
                        If mr.IntersectsWith(RR) Then
                            mr.Offset(RR.Right - mr.Left, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each RR As RectangleF In Q.Crates
                        If mr.IntersectsWith(RR) Then
                            mr.Offset(RR.Right - mr.Left, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each RR As RectangleF In Q.Groundwalls
                        If mr.IntersectsWith(RR) Then
                            mr.Offset(RR.Right - mr.Left, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each RR As RectangleF In Q.EyeBeams
                        If mr.IntersectsWith(RR) Then
                            mr.Offset(RR.Right - mr.Left, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each RR As RectangleF In Q.CrossStays
                        If mr.IntersectsWith(RR) Then
                            mr.Offset(RR.Right - mr.Left, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each RR As RectangleF In Q.Glasses
                        If mr.IntersectsWith(RR) Then
                            mr.Offset(RR.Right - mr.Left, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    ' For these switches only their Gate rectangle blocks the body; the switch
                    ' itself is ignored.
                    For Each OSS As OpenerSwitch In Q.RTDs
                        If mr.IntersectsWith(OSS.Gate) Then
                            mr.Offset(OSS.Gate.Right - mr.Left, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each OSS As OpenerSwitch In Q.Pneumos
                        If mr.IntersectsWith(OSS.Gate) Then
                            mr.Offset(OSS.Gate.Right - mr.Left, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                Else
                    ' This branch also covers vx = 0 and puts the right edge on the obstacle's
                    ' left edge, for example Right 105 against Left 102 gives -3.
                    For Each RR As RectangleF In Q.Walls
                        If mr.IntersectsWith(RR) Then
                            mr.Offset(RR.Left - mr.Right, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each RR As RectangleF In Q.Extrawalls
                        If mr.IntersectsWith(RR) Then
                            mr.Offset(RR.Left - mr.Right, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each RR As RectangleF In Q.Crates
                        If mr.IntersectsWith(RR) Then
                            mr.Offset(RR.Left - mr.Right, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each RR As RectangleF In Q.Groundwalls
                        If mr.IntersectsWith(RR) Then
                            mr.Offset(RR.Left - mr.Right, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each RR As RectangleF In Q.EyeBeams
                        If mr.IntersectsWith(RR) Then
                            mr.Offset(RR.Left - mr.Right, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each RR As RectangleF In Q.CrossStays
                        If mr.IntersectsWith(RR) Then
                            mr.Offset(RR.Left - mr.Right, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each RR As RectangleF In Q.Glasses
                        If mr.IntersectsWith(RR) Then
                            mr.Offset(RR.Left - mr.Right, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each OSS As OpenerSwitch In Q.RTDs
                        If mr.IntersectsWith(OSS.Gate) Then
                            mr.Offset(OSS.Gate.Left - mr.Right, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each OSS As OpenerSwitch In Q.Pneumos
                        If mr.IntersectsWith(OSS.Gate) Then
                            mr.Offset(OSS.Gate.Left - mr.Right, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                End If
                ' The vertical step uses the speed from before this frame's gravity, so a hop's
                ' path is -8, -7.5, and so on.
                mr.Y += vy
                ' Gravity is added after the move, so the landing tests below already use next
                ' frame's speed.
                vy += 0.5
                ' Platforms and ground walls never push down, so they only ever act as floors.
                For Each RR As RectangleF In Q.Platforms
                    ' Landing window: the bottom must be at or below the top edge now, and no more
                    ' than this frame's fall plus 2 above it. With vy at 4.5 and the bottom at
                    ' 104, a top edge from 97.5 to 104 counts as a landing.
                    If mr.Bottom >= RR.Top AndAlso mr.Bottom - vy - 2.0F <= RR.Top Then
                        ' The overlap test is strict, so a body whose right edge equals the
                        ' platform's left edge drops past it.
                        If mr.Left < RR.Right AndAlso mr.Right > RR.Left Then
                            ' Only the position and flag change; vy keeps its value until the next
                            ' takeoff sets it again.
                            mr.Offset(0, RR.Top - mr.Bottom)
                            jumping = False
                        End If
                    End If
                Next
                For Each RR As RectangleF In Q.Walls
                    ' For a rising body the window is mirrored: with vy at -3 after gravity and
                    ' the top at 50, a block bottom from 50 to 55 counts. A vy of exactly 0 falls
                    ' into this rising branch.
                    If (vy > 0.0F AndAlso mr.Bottom >= RR.Top AndAlso mr.Bottom - vy - 2.0F <= RR.Top) OrElse (vy <= 0.0F AndAlso mr.Top <= RR.Bottom AndAlso mr.Top - vy + 2.0F >= RR.Bottom) Then
                        If mr.Left < RR.Right AndAlso mr.Right > RR.Left Then
                            ' Only a falling body lands on these blocks; a rising one is pushed 2
                            ' units below the block and loses its upward speed.
                            If vy > 0.0F Then
                                mr.Offset(0, RR.Top - mr.Bottom)
                                jumping = False
                            Else
                                mr.Offset(0, RR.Bottom - mr.Top + 2)
                                vy = 0.0F
                            End If
                        End If
                    End If
                Next
                ' Each list is tested against mr as earlier loops already moved it, so an earlier
                ' snap can lift or drop the body out of a later window.
                For Each RR As RectangleF In Q.Extrawalls
                    If (vy > 0.0F AndAlso mr.Bottom >= RR.Top AndAlso mr.Bottom - vy - 2.0F <= RR.Top) OrElse (vy <= 0.0F AndAlso mr.Top <= RR.Bottom AndAlso mr.Top - vy + 2.0F >= RR.Bottom) Then
                        If mr.Left < RR.Right AndAlso mr.Right > RR.Left Then
                            If vy > 0.0F Then
                                mr.Offset(0, RR.Top - mr.Bottom)
                                jumping = False
                            Else
                                mr.Offset(0, RR.Bottom - mr.Top + 2)
                                vy = 0.0F
                            End If
                        End If
                    End If
                Next
                For Each RR As RectangleF In Q.Crates
                    If (vy > 0.0F AndAlso mr.Bottom >= RR.Top AndAlso mr.Bottom - vy - 2.0F <= RR.Top) OrElse (vy <= 0.0F AndAlso mr.Top <= RR.Bottom AndAlso mr.Top - vy + 2.0F >= RR.Bottom) Then
                        If mr.Left < RR.Right AndAlso mr.Right > RR.Left Then
                            If vy > 0.0F Then
                                mr.Offset(0, RR.Top - mr.Bottom)
                                jumping = False
                            Else
                                mr.Offset(0, RR.Bottom - mr.Top + 2)
                                vy = 0.0F
                            End If
                        End If
                    End If
                Next
                For Each RR As RectangleF In Q.EyeBeams
                    If (vy > 0.0F AndAlso mr.Bottom >= RR.Top AndAlso mr.Bottom - vy - 2.0F <= RR.Top) OrElse (vy <= 0.0F AndAlso mr.Top <= RR.Bottom AndAlso mr.Top - vy + 2.0F >= RR.Bottom) Then
                        If mr.Left < RR.Right AndAlso mr.Right > RR.Left Then
                            If vy > 0.0F Then
                                mr.Offset(0, RR.Top - mr.Bottom)
                                jumping = False
                            Else
                                mr.Offset(0, RR.Bottom - mr.Top + 2)
                                vy = 0.0F
                            End If
                        End If
                    End If
                Next
                For Each RR As RectangleF In Q.CrossStays
                    If (vy > 0.0F AndAlso mr.Bottom >= RR.Top AndAlso mr.Bottom - vy - 2.0F <= RR.Top) OrElse (vy <= 0.0F AndAlso mr.Top <= RR.Bottom AndAlso mr.Top - vy + 2.0F >= RR.Bottom) Then
                        If mr.Left < RR.Right AndAlso mr.Right > RR.Left Then
                            If vy > 0.0F Then
                                mr.Offset(0, RR.Top - mr.Bottom)
                                jumping = False
                            Else
                                mr.Offset(0, RR.Bottom - mr.Top + 2)
                                vy = 0.0F
                            End If
                        End If
                    End If
                Next
                For Each RR As RectangleF In Q.Groundwalls
                    ' The sign of vy is not tested here, so a slowly rising body can also land:
                    ' with vy at -1, a bottom from the top edge to 1 below it counts.
                    If mr.Bottom >= RR.Top AndAlso mr.Bottom - vy - 2.0F <= RR.Top Then
                        If mr.Left < RR.Right AndAlso mr.Right > RR.Left Then
                            mr.Offset(0, RR.Top - mr.Bottom)
                            jumping = False
                        End If
                    End If
                Next
                For Each RR As RectangleF In Q.Glasses
                    If (vy > 0.0F AndAlso mr.Bottom >= RR.Top AndAlso mr.Bottom - vy - 2.0F <= RR.Top) OrElse (vy <= 0.0F AndAlso mr.Top <= RR.Bottom AndAlso mr.Top - vy + 2.0F >= RR.Bottom) Then
                        If mr.Left < RR.Right AndAlso mr.Right > RR.Left Then
                            If vy > 0.0F Then
                                mr.Offset(0, RR.Top - mr.Bottom)
                                jumping = False
                            Else
                                mr.Offset(0, RR.Bottom - mr.Top + 2)
                                vy = 0.0F
                            End If
                        End If
                    End If
                Next
                ' Reached in the same call as any landing above, so a hop never fires on the frame
                ' it lands.
                If jumping = False Then
                    jumping = False
                    ' A hop that starts left is followed by one to the right; landing from that
                    ' hop ends the attack and waits for the proximity test again. A wall bounce
                    ' flips goingleft mid-air and so changes which step comes next.
                    If goingleft Then
                        ' The next call sees attacking with jumping False and takes off again,
                        ' this time to the right.
                        goingleft = False
                    Else
                        ' Back to idle; the next call runs the proximity test and, if the player
                        ' is still close, starts a new left hop.
                        attacking = False
                    End If
                ElseIf vy = 0.0F Then ''FIRE AT THE PLAYER
                    ' Fires only while vy is exactly 0 after gravity. From -8 in steps of 0.5 that
                    ' is the 16th frame of a hop, once per uninterrupted hop, and it also happens
                    ' right after a ceiling push sets vy to 0.
                    internalcounter += 1
                    ' facecombine makes the third argument 4 when the player is to the right and
                    ' -2 when not.
                    If mr.X < R.X Then
                        facecombine = 1.0F
                    Else
                        facecombine = -1.0F
                    End If
                    ' The counter rises once per volley, so the fourth argument cycles -3, 0, 3, 0
                    ' across jumps.
                    Select Case (internalcounter Mod 4)
                        Case 0, 2
                            ' The shot starts 10 right of the left edge and 20 below the top, 1
                            ' above the bottom edge since MYHEIGHT is 21, and goes into the
                            ' level's Monsters list.
                            Q.Monsters.Add(New Aquabullet(mr.X + 10, mr.Y + 20, 3 * facecombine + 1, 0, 0, 0, 120))
                        Case 1
                            Q.Monsters.Add(New Aquabullet(mr.X + 10, mr.Y + 20, 3 * facecombine + 1, -3, 0, 0, 120))
                        Case 3
                            Q.Monsters.Add(New Aquabullet(mr.X + 10, mr.Y + 20, 3 * facecombine + 1, 3, 0, 0, 120))
                    End Select
                End If
            Else
                ' Taking off uses a whole call; no move happens until the next one.
                jumping = True
                ' With 0.5 gravity per call the hop rises for 16 calls, by 8 + 7.5 + ... + 0.5 =
                ' 68 units, and at 6 per call covers 96 units sideways before the apex.
                vy = -8.0F
                If goingleft Then
                    vx = -6.0F
                Else : vx = 6.0F
                End If
            End If
        Else
            ' Compares the left and top edges of the player with this body's, strictly inside 350
            ' sideways and 200 vertically in either direction.
            If R.X - mr.X < XAZ AndAlso mr.X - R.X < XAZ AndAlso R.Y - mr.Y < YAZ AndAlso mr.Y - R.Y < YAZ Then
                ' This call only changes state; the left takeoff happens on the next call.
                attacking = True
                ' Every attack opens with a hop to the left.
                goingleft = True
            End If
        End If
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            ' This is the top-left corner of mr, with z fixed at 0.
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0.0F)
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            ' RectangleF is a structure, so callers get a copy and changing it does not move this
            ' body.
            Return mr
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            ' Reports 36 while jumping and 23 otherwise; mr itself keeps the sitting width.
            If jumping Then Return JUMPWIDTH Else Return SITWIDTH
        End Get
    End Property
End Class
End Namespace
