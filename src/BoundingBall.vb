Option Explicit On
Option Strict On
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3
''' <summary>
''' Each Move call is one frame: the sideways step and its push-out from blockers come first, then
''' the fall step against landing surfaces, then the animation counter.
''' </summary>
Public Class BoundingBall
    Implements IMonster

    '----------------------------------------------------------------------------------------------
    'BoundingBall:
    'The Bounding Ball is a robotic foe that bounces around like "Super Ball", off the ground and
    'the walls.  It cannot, however, go through the walls; if it hits one it automatically switches
    'directions.
    '----------------------------------------------------------------------------------------------

#Region "Constants"
    ''' <summary>
    ''' Harm spawns screwers at X+11 and Y+11, which is the centre only while the size stays 22.
    ''' </summary>
    Private Const MYWIDTH As Single = 22
    Private Const MYHEIGHT As Single = 22
    ''' <summary>
    ''' Move cycles internalcounter through 0 to NUMFRAMES-1, and Draw halves it. The 4 counts
    ''' become two sprite frames of two counts each.
    ''' </summary>
    Private Const NUMFRAMES As Integer = 4
#End Region
#Region "Variables"
    '----------------------------------------------------------------------------------------------
    'Variables:
    'mr is my rectangle.
    'HP is my health points.
    'Leftedge and Rightedge are my left edge and right edge.
    'Spd is my xspeed.
    'Falling: whether I'm in the air.
    'Fallspeed is my yspeed.
    '----------------------------------------------------------------------------------------------
    Private mr As RectangleF
    Private internalcounter As Integer
    Private goingleft As Boolean
    Private hp As Integer
    ''' <summary>
    ''' Fall-off limits: the ball starts falling once it has fully passed one of them. Landing on a
    ''' surface replaces them with that surface's edges.
    ''' </summary>
    Private leftedge As Single
    Private rightedge As Single
    Private spd As Single
    Private falling As Boolean
    Private onslope As Boolean
    ''' <summary>
    ''' Vertical speed, positive downward and negative while rising after a bounce. Move caps it at
    ''' 20.
    ''' </summary>
    Private fallspeed As Single
#End Region
#Region "Constructors"
    ''' <summary>
    ''' Places the ball on top of SourceRect (its bottom at SourceRect.Top), LeftOffset in from the
    ''' left, and limits it to that rectangle's width. Falling starts False, so the ball rolls until
    ''' it passes an edge.
    ''' </summary>
    Public Sub New(ByVal SourceRect As RectangleF, ByVal LeftOffset As Single, ByVal MovingLeft As Boolean, ByVal Speed As Single)
        'Constructor used when a BoundingBall emerges.
        mr = New RectangleF(SourceRect.Left + LeftOffset, SourceRect.Top - MYHEIGHT, MYWIDTH, MYHEIGHT)
        leftedge = SourceRect.Left
        rightedge = SourceRect.Right
        goingleft = MovingLeft
        spd = Speed
        ' Starting at the last frame makes the first Move wrap the counter to 0.
        internalcounter = NUMFRAMES - 1
        ' With 7 points, one Stonebullet or Screwer kills. Aquabullets take four hits, Force Mods
        ' three, and Shockwaves or Plasma seven.
        hp = 7
    End Sub
    ''' <summary>
    ''' LocX and LocY are the top-left corner itself, and LE and RE set the fall-off limits
    ''' directly.
    ''' </summary>
    Public Sub New(ByVal LocX As Single, ByVal LocY As Single, ByVal LE As Single, _
        ByVal RE As Single, ByVal movingleft As Boolean, ByVal Speed As Single)
        'Constructor used when a player defines things with the map editor.
        mr = New RectangleF(LocX, LocY, MYWIDTH, MYHEIGHT)
        leftedge = LE
        rightedge = RE
        goingleft = movingleft
        spd = Speed
        internalcounter = NUMFRAMES - 1
        hp = 7
    End Sub
#End Region
#Region "Functions"
    '----------------------------------------------------------------------------------------------
    'IntersectsWith:
    'Returns true if R intersects my rectangle, returns false otherwise.
    'Draw:
    'Places the vertices in the vertex array and applies the CI.
    'Dead:
    'Returns whether the bounding ball is dead
    '(out of health or gone past the left of the level).
    'Move:
    'Moves the bounding ball, deals with collisions with platforms/Walls.
    'Harm:
    'Deals with hits.
    '----------------------------------------------------------------------------------------------
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        'If we're going left:
        If goingleft Then
            'Try to move this.
            mr.Offset(-spd, 0)
            'Walls:
            Dim WallRect As RectangleF
            ' Every blocker list below repeats the same push-out. The ball's left side snaps to
            ' the blocker's right side and the ball turns around.
            For Each WallRect In Q.Walls
                If mr.IntersectsWith(WallRect) Then
                    mr.Offset(WallRect.Right - mr.Left, 0)
                    goingleft = False
                End If
            Next
            'Extrawalls:
            For Each WallRect In Q.Extrawalls
                If mr.IntersectsWith(WallRect) Then
                    mr.Offset(WallRect.Right - mr.Left, 0)
                    goingleft = False
                End If
            Next
            'Extended Eyebeams:
            For Each WallRect In Q.EyeBeams
                If mr.IntersectsWith(WallRect) Then
                    mr.Offset(WallRect.Right - mr.Left, 0)
                    goingleft = False
                End If
            Next
            'CrossStays:
            For Each WallRect In Q.CrossStays
                If mr.IntersectsWith(WallRect) Then
                    mr.Offset(WallRect.Right - mr.Left, 0)
                    goingleft = False
                End If
            Next
            'Groundwalls:
            For Each WallRect In Q.Groundwalls
                If mr.IntersectsWith(WallRect) Then
                    mr.Offset(WallRect.Right - mr.Left, 0)
                    goingleft = False
                End If
            Next
            'RTDs:
            Dim RTD As OpenerSwitch
            For Each RTD In Q.RTDs
                ' Only the Gate rectangle of each switch blocks the ball.
                If mr.IntersectsWith(RTD.Gate) Then
                    mr.Offset(RTD.Gate.Right - mr.Left, 0)
                    goingleft = False
                End If
            Next
            'Pneumos:
            Dim Z As OpenerSwitch
            For Each Z In Q.Pneumos
                If mr.IntersectsWith(Z.Gate) Then
                    mr.Offset(Z.Gate.Right - mr.Left, 0)
                    goingleft = False
                End If
            Next

            'If I'm past my left edge, fall down:
            If mr.Right <= leftedge Then
                ' The ball falls only once its right side is at or left of leftedge. It overhangs
                ' the ledge by its whole width before dropping.
                falling = True
            End If
        Else 'Going right:
            'Try to move this.
            mr.Offset(spd, 0)
            'Walls:
            Dim WallRect As RectangleF
            For Each WallRect In Q.Walls
                If mr.IntersectsWith(WallRect) Then
                    mr.Offset(WallRect.Left - mr.Right, 0)
                    goingleft = True
                End If
            Next
            'Extrawalls:
            For Each WallRect In Q.Extrawalls
                If mr.IntersectsWith(WallRect) Then
                    mr.Offset(WallRect.Left - mr.Right, 0)
                    goingleft = True
                End If
            Next
            'Extended Eyebeams:
            For Each WallRect In Q.EyeBeams
                If mr.IntersectsWith(WallRect) Then
                    mr.Offset(WallRect.Left - mr.Right, 0)
                    goingleft = True
                End If
            Next
            'CrossStays:
            For Each WallRect In Q.CrossStays
                If mr.IntersectsWith(WallRect) Then
                    mr.Offset(WallRect.Left - mr.Right, 0)
                    goingleft = True
                End If
            Next
            'Groundwalls:
            For Each WallRect In Q.Groundwalls
                If mr.IntersectsWith(WallRect) Then
                    mr.Offset(WallRect.Left - mr.Right, 0)
                    goingleft = True
                End If
            Next
            'RTDs:
            Dim RTD As OpenerSwitch
            For Each RTD In Q.RTDs
                If mr.IntersectsWith(RTD.Gate) Then
                    mr.Offset(RTD.Gate.Left - mr.Right, 0)
                    goingleft = True
                End If
            Next
            'Pneumos:
            Dim Z As OpenerSwitch
            For Each Z In Q.Pneumos
                If mr.IntersectsWith(Z.Gate) Then
                    mr.Offset(Z.Gate.Left - mr.Right, 0)
                    goingleft = True
                End If
            Next
            'If I'm past my right edge, fall down:
            If mr.Left >= rightedge Then
                ' Mirror of the left case: the ball falls once its left side is at or past
                ' rightedge.
                falling = True
            End If
        End If

        'If we're falling down:
        If falling Then
            'Try to fall down.
            mr.Offset(0, (fallspeed + 0.35F))
            ' The step uses the old speed plus 0.35, and then gravity adds 0.7. From rest the
            ' drops are 0.35, 1.05, 1.75 and so on.
            fallspeed += 0.7F
            ' From rest, the cap is reached after 29 increments of 0.7.
            If fallspeed >= 20 Then fallspeed = 20
            'Check collision with the things on which I fall:
            '1. Platforms:
            Dim PlatformRect As RectangleF
            ' Platforms are tested only against the ball's bottom edge and have no head-bump case.
            For Each PlatformRect In Q.Platforms
                If mr.Bottom >= PlatformRect.Top Then
                    ' Crossing test: the bottom is now at or below the top, and it lies within
                    ' fallspeed + 1.05 of it. Fallspeed has already been raised by 0.7 after a
                    ' step of fallspeed - 0.35, so the window is 1.4 wider than the real step.
                    ' Example: with fallspeed 5, bottom 103 and top 100, 103 - 6.05 is at most
                    ' 100, so the ball lands.
                    If mr.Bottom - fallspeed - 1.05F <= PlatformRect.Top Then
                        If mr.Left < PlatformRect.Right Then
                            If mr.Right > PlatformRect.Left Then
                                ' Under 4 the ball settles and then rolls within this platform's
                                ' edges. The speed tested already includes this frame's 0.7 of
                                ' gravity.
                                If fallspeed < 4 Then
                                    falling = False
                                    fallspeed = 0
                                    leftedge = PlatformRect.Left
                                    rightedge = PlatformRect.Right
                                    mr.Offset(0, PlatformRect.Top - mr.Bottom)
                                Else
                                    mr.Offset(0, PlatformRect.Top - mr.Bottom)
                                    ' A bounce keeps 95% of the speed, reversed, so 10 becomes
                                    ' -9.5. The rise and fall run under the same gravity, so each
                                    ' impact is roughly slower than the last until one comes in
                                    ' under 4.
                                    fallspeed = -(fallspeed * 0.95F)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            '2. Walls:
            Dim WallRect As RectangleF
            ' Only platforms and these three wall lists stop a fall. Eyebeams, crossstays and
            ' gates are checked only during the sideways step.
            For Each WallRect In Q.Walls
                If mr.IntersectsWith(WallRect) Then
                    ' A negative fallspeed means the ball is rising, so this overlap is with the
                    ' wall's underside.
                    If fallspeed < 0 Then
                        'I'm hitting my head on a wall; put me below it.
                        mr.Offset(0, WallRect.Bottom - mr.Top)
                        ' Zeroing instead of reversing lets gravity pull the ball back down from
                        ' the next frame.
                        fallspeed = 0.0F
                    ElseIf fallspeed < 4 Then
                        'I've fallen down and I'm not bouncing
                        'put myself on the wall and stop falling
                        falling = False
                        fallspeed = 0
                        ' Landing on a wall makes its top the new surface to roll along, with its
                        ' sides as the fall-off edges.
                        leftedge = WallRect.Left
                        rightedge = WallRect.Right
                        mr.Offset(0, WallRect.Top - mr.Bottom)
                    Else
                        mr.Offset(0, WallRect.Top - mr.Bottom)
                        fallspeed = -(fallspeed * 0.95F)
                    End If
                End If
            Next
            '3. Extrawalls:
            For Each WallRect In Q.Extrawalls
                If mr.IntersectsWith(WallRect) Then
                    If fallspeed < 0 Then
                        'I'm hitting my head on a wall; put me below it.
                        mr.Offset(0, WallRect.Bottom - mr.Top)
                        fallspeed = 0.0F
                    ElseIf fallspeed < 4 Then
                        'I've fallen down and I'm not bouncing
                        'put myself on the wall and stop falling
                        falling = False
                        fallspeed = 0
                        leftedge = WallRect.Left
                        rightedge = WallRect.Right
                        mr.Offset(0, WallRect.Top - mr.Bottom)
                    Else
                        mr.Offset(0, WallRect.Top - mr.Bottom)
                        fallspeed = -(fallspeed * 0.95F)
                    End If
                End If
            Next
            '4. Groundwalls:
            For Each WallRect In Q.Groundwalls
                If mr.IntersectsWith(WallRect) Then
                    If fallspeed < 0 Then
                        'I'm hitting my head on a wall; put me below it.
                        mr.Offset(0, WallRect.Bottom - mr.Top)
                        fallspeed = 0.0F
                    ElseIf fallspeed < 4 Then
                        'I've fallen down and I'm not bouncing
                        'put myself on the wall and stop falling
                        falling = False
                        fallspeed = 0
                        leftedge = WallRect.Left
                        rightedge = WallRect.Right
                        mr.Offset(0, WallRect.Top - mr.Bottom)
                    Else
                        mr.Offset(0, WallRect.Top - mr.Bottom)
                        fallspeed = -(fallspeed * 0.95F)
                    End If

                End If
            Next

        End If
        ' The animation advances every Move, whether the ball is rolling or falling.
        internalcounter += 1
        If internalcounter >= NUMFRAMES Then internalcounter = 0

    End Sub
    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function
    Public Function Dead() As Boolean Implements IMonster.Dead
        ' The ball is dead once it lies entirely left of x = 0 or runs out of health. Leaving on
        ' the right does not count.
        If mr.Right >= 0 Then
            If hp > 0 Then Return False
        End If
        Return True
    End Function
    Public Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' Counter values 0 to 3 become 0, 0, 1, 1, so each half of the texture shows for two
        ' frames.
        Dim internal As Integer = internalcounter >> 1
        ' The quad spans 0 to 2 on X and Y, with colour -1 (all bits set, opaque white). U covers
        ' half the texture, so internal 1 gives 0.5 to 1. Slots CI through CI+3 are written, so vs
        ' needs four entries from CI.
        vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, internal * 0.5F, 0)
        vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, internal * 0.5F, 1)
        vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, (internal + 1) * 0.5F, 0)
        vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, (internal + 1) * 0.5F, 1)

    End Sub
    ''' <summary>
    ''' Always returns True, even for shot types not listed here, which do no damage and raise no
    ''' sound.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        'Shockwaves and plasma do 1.
        If BY = ShotTypes.ShockWave OrElse BY = ShotTypes.Plasma Then
            hp -= 1 : Q.SonicEvents.Add(SonicEventType.ShotHit)
        ElseIf BY = ShotTypes.Aquabullet Then
            'Aquabullets do 2.
            hp -= 2 : Q.SonicEvents.Add(SonicEventType.ShotHit)
        ElseIf BY = ShotTypes.Screwer Then
            ' 25 exceeds the starting 7, so a Screwer always kills.
            hp -= 25 : Q.SonicEvents.Add(SonicEventType.ShotRavage)
            'Screwers explode into a shower of screwers (killing it automatically)
            Q.Monsters.Add(New Screwer(mr.X + 11, mr.Y + 11, 4, 0, 0, 0, 60))
            Q.Monsters.Add(New Screwer(mr.X + 11, mr.Y + 11, 0, 4, 0, 0, 60))
            Q.Monsters.Add(New Screwer(mr.X + 11, mr.Y + 11, -4, 0, 0, 0, 60))
            Q.Monsters.Add(New Screwer(mr.X + 11, mr.Y + 11, 0, -4, 0, 0, 60))
            ' 4·cos 45° = 4·sin 45° ≈ 2.83, so the diagonal screwers also move at speed 4.
            Dim R As Single = Convert.ToSingle(4 * Math.Cos(Math.PI * 0.25))
            Dim S As Single = Convert.ToSingle(4 * Math.Sin(Math.PI * 0.25))
            Q.Monsters.Add(New Screwer(mr.X + 11, mr.Y + 11, R, S, 0, 0, 60))
            Q.Monsters.Add(New Screwer(mr.X + 11, mr.Y + 11, S, -R, 0, 0, 60))
            Q.Monsters.Add(New Screwer(mr.X + 11, mr.Y + 11, -R, -S, 0, 0, 60))
            Q.Monsters.Add(New Screwer(mr.X + 11, mr.Y + 11, -S, R, 0, 0, 60))
        ElseIf BY = ShotTypes.ForceMod Then
            'Force Mods do 3.
            hp -= 3 : Q.SonicEvents.Add(SonicEventType.ShotHit)
        ElseIf BY = ShotTypes.Corkwheel Then
            'Corkwheels do 4.
            hp -= 4 : Q.SonicEvents.Add(SonicEventType.ShotHit)
        ElseIf BY = ShotTypes.Stonebullet Then
            'Stonebullets do 7.
            hp -= 7 : Q.SonicEvents.Add(SonicEventType.ShotHit)
        ElseIf BY = ShotTypes.Napalm OrElse BY = ShotTypes.Pearl Then
            'Napalms or pearls do 1.
            hp -= 1 : Q.SonicEvents.Add(SonicEventType.ShotHit)
        End If
        Return True
    End Function
#End Region
#Region "Properties"
    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 3
        End Get
    End Property
    Public ReadOnly Property Position() As Vector3 Implements IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0)
        End Get
    End Property
    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property
    Public ReadOnly Property Rect() As RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property
#End Region

End Class
End Namespace
