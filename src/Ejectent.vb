' Drives a hopping enemy: Move alternates between a grounded wind-up, counted in ticks, and a
' ballistic jump that collides with the level geometry in LevelSuite, while Draw turns the current
' frame into a textured quad. Move should be called once per tick, since every timer, speed change
' and gravity step advances by a fixed amount per call. Harm is the only thing that sets the
' horizontal speed. Taking damage therefore both lowers hp and adds sideways drift to later jumps.
' Dead reports removal once hp is used up or the rectangle falls to the 800 line.
Namespace Project3
Public Class Ejectent
    Implements IMonster
    ''' <summary>
    ''' Collision box and world position, kept 17 by 23. Every move and push-out offsets this
    ''' rectangle in place.
    ''' </summary>
    Private mr As RectangleF
    ''' <summary>
    ''' Ticks spent on the ground since the last jump began. It drives both the jump timer and the
    ''' wind-up animation.
    ''' </summary>
    Private internalcounter As Integer
    ''' <summary>
    ''' Horizontal heading during a jump. It starts False, so the first drift is to the right, and
    ''' it flips whenever a side collision pushes the box out.
    ''' </summary>
    Private goingleft As Boolean
    ''' <summary>
    ''' Horizontal drift per tick while jumping. It starts at 0, so the enemy hops straight up until
    ''' Harm adds to it.
    ''' </summary>
    Private spd As Single = 0
    ''' <summary>
    ''' Two hits from Harm bring this to 0, which makes Dead true.
    ''' </summary>
    Private hp As Integer = 2
    ''' <summary>
    ''' Animation cell 0 to 3, read by Draw to pick a quarter of the texture strip.
    ''' </summary>
    Private frame As Integer
    Private jumping As Boolean
    Private onslope As Boolean
    ''' <summary>
    ''' Vertical velocity in units per tick. Negative values move up, positive values move down.
    ''' </summary>
    Private fallspeed As Single
    Private initheight As Single

    Const MYWIDTH As Single = 17
    Const MYHEIGHT As Single = 23
    Const STANDHEIGHT As Single = 18
    Const DIFFERENCE As Single = 5
    Const GRAVITY As Single = 1
    Const GRAVITYTH As Single = 1.5
    Const INITVELOC As Single = -16
    Const TIMEOUT As Integer = 32
    Const TERMINALVELOCITY As Single = 20


    Public Sub New(ByVal SourceRect As RectangleF, ByVal LeftOffset As Single)
        ' Sits the enemy on top of SourceRect, with its bottom edge equal to SourceRect.Top and
        ' its left edge shifted right by LeftOffset.
        mr = New RectangleF(SourceRect.Left + LeftOffset, SourceRect.Top - MYHEIGHT, MYWIDTH, MYHEIGHT)
    End Sub
    Public Function Dead() As Boolean Implements IMonster.Dead
        ' The enemy counts as dead once its bottom reaches 800 or below, or once hp runs out.
        Return mr.Bottom >= 800 OrElse hp <= 0
    End Function
    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' Each branch writes four vertices at CI through CI+3 for a 2 by 2 quad at z 0 with color
        ' -1, which has all bits set and so is opaque white in ARGB. Only the texture u range
        ' changes: frame 0 uses 0 to 0.25, frame 1 uses 0.25 to 0.5, frame 3 uses 0.75 to 1, and
        ' any other value falls to 0.5 to 0.75.
        If frame = 1 Then

            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.25, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.25, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5, 1)
        ElseIf frame = 3 Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.75, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.75, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
        ElseIf frame = 0 Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.25, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.25, 1)
        Else
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.75, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.75, 1)
        End If
    End Sub
    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 54
        End Get
    End Property
    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function
    Public Sub Move(ByVal R As System.Drawing.RectangleF, Q As LevelSuite) Implements IMonster.Move
        ' While airborne the order matters: move sideways and resolve side hits first, then move
        ' vertically and resolve floors and ceilings. That way each axis is pushed out against
        ' geometry only along the axis it just moved on.
        If jumping Then
            ' The jump always shows the first cell.
            frame = 0
            ' Each loop below pushes the box so that its left edge sits on the obstacle's right
            ' edge, then turns it rightward. For example, if mr.Left is 98 after the move and a
            ' wall's Right is 100, the box shifts by +2. Several overlapping obstacles each push
            ' in turn.
            If goingleft Then
                mr.Offset(-spd, 0)
                For Each E As RectangleF In Q.Walls
                    If mr.IntersectsWith(E) Then
                        mr.Offset(E.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                For Each E As RectangleF In Q.Extrawalls
                    If mr.IntersectsWith(E) Then
                        mr.Offset(E.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                For Each E As RectangleF In Q.Groundwalls
                    If mr.IntersectsWith(E) Then
                        mr.Offset(E.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                For Each E As RectangleF In Q.Crates
                    If mr.IntersectsWith(E) Then
                        mr.Offset(E.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                For Each E As RectangleF In Q.Glasses
                    If mr.IntersectsWith(E) Then
                        mr.Offset(E.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                For Each E As RectangleF In Q.EyeBeams
                    If mr.IntersectsWith(E) Then
                        mr.Offset(E.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                For Each E As RectangleF In Q.CrossStays
                    If mr.IntersectsWith(E) Then
                        mr.Offset(E.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                ' Switch objects block through their Gate rectangle, handled like any other wall.
                For Each E As OpenerSwitch In Q.RTDs
                    If mr.IntersectsWith(E.Gate) Then
                        mr.Offset(E.Gate.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                For Each E As OpenerSwitch In Q.Pneumos
                    If mr.IntersectsWith(E.Gate) Then
                        mr.Offset(E.Gate.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
            Else
                ' Mirror of the leftward case. Overlap pushes the right edge back to the
                ' obstacle's left edge and turns the enemy leftward.
                mr.Offset(spd, 0)
                For Each E As RectangleF In Q.Walls
                    If mr.IntersectsWith(E) Then
                        mr.Offset(E.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next
                For Each E As RectangleF In Q.Crates
                    If mr.IntersectsWith(E) Then
                        mr.Offset(E.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next
                For Each E As RectangleF In Q.Extrawalls
                    If mr.IntersectsWith(E) Then
                        mr.Offset(E.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next
                For Each E As RectangleF In Q.Groundwalls
                    If mr.IntersectsWith(E) Then
                        mr.Offset(E.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next
                For Each E As RectangleF In Q.Glasses
                    If mr.IntersectsWith(E) Then
                        mr.Offset(E.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next
                For Each E As RectangleF In Q.EyeBeams
                    If mr.IntersectsWith(E) Then
                        mr.Offset(E.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next
                For Each E As RectangleF In Q.CrossStays
                    If mr.IntersectsWith(E) Then
                        mr.Offset(E.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next
                For Each E As OpenerSwitch In Q.RTDs
                    If mr.IntersectsWith(E.Gate) Then
                        mr.Offset(E.Gate.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next
                For Each E As OpenerSwitch In Q.Pneumos
                    If mr.IntersectsWith(E.Gate) Then
                        mr.Offset(E.Gate.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next
            End If
            ' Drift slows by 1/16 per airborne tick, so a speed of 1 from Harm fades after 16
            ' ticks of jumping.
            If spd > 0 Then
                spd -= 1 / 16
            End If
            ' The box moves by the old velocity, and gravity is added afterwards, with the speed
            ' capped at 20. A jump that starts at -16 rises 16, 15, 14 and so on, and tops out
            ' after 16 ticks.
            mr.Offset(0, fallspeed)
            fallspeed += GRAVITY
            If fallspeed >= TERMINALVELOCITY Then fallspeed = TERMINALVELOCITY
            For Each E As RectangleF In Q.Platforms
                ' Platforms only catch a falling box whose bottom was above the platform top a
                ' moment ago. Because fallspeed has already been increased, Bottom - fallspeed -
                ' 1.5 sits 2.5 above the previous bottom. For example, a previous bottom of 100 at
                ' speed 5 moves to 105, and speed becomes 6. A top at 103 passes both tests (105
                ' >= 103 and 97.5 <= 103), so the box snaps to 103. A box coming up from below
                ' skips this test.
                If mr.Bottom >= E.Top AndAlso mr.Bottom - fallspeed - GRAVITYTH <= E.Top AndAlso mr.Left < E.Right AndAlso mr.Right > E.Left Then
                    mr.Offset(0, E.Top - mr.Bottom)
                    jumping = False
                End If
            Next
            For Each E As RectangleF In Q.Walls
                ' Solid blocks act as a floor when moving down and a ceiling when moving up.
                ' Landing snaps the bottom to the top and ends the jump. Fallspeed is left as is,
                ' because the next jump overwrites it.
                If mr.Bottom >= E.Top AndAlso mr.Top <= E.Bottom AndAlso mr.Left < E.Right AndAlso mr.Right > E.Left Then
                    If fallspeed > 0 Then
                        mr.Offset(0, E.Top - mr.Bottom)
                        jumping = False
                    Else
                        ' Head bump: the box is pushed 1.5 below the block's underside and loses
                        ' all upward speed, so on the next tick gravity starts pulling it down.
                        mr.Offset(0, E.Bottom - mr.Top + GRAVITYTH)
                        fallspeed = 0
                    End If
                End If
            Next
            For Each E As RectangleF In Q.Extrawalls
                If mr.Bottom >= E.Top AndAlso mr.Top <= E.Bottom AndAlso mr.Left < E.Right AndAlso mr.Right > E.Left Then
                    If fallspeed > 0 Then
                        mr.Offset(0, E.Top - mr.Bottom)
                        jumping = False
                    Else
                        mr.Offset(0, E.Bottom - mr.Top + GRAVITYTH)
                        fallspeed = 0
                    End If
                End If
            Next
            For Each E As RectangleF In Q.Crates
                If mr.Bottom >= E.Top AndAlso mr.Top <= E.Bottom AndAlso mr.Left < E.Right AndAlso mr.Right > E.Left Then
                    If fallspeed > 0 Then
                        mr.Offset(0, E.Top - mr.Bottom)
                        jumping = False
                    Else
                        mr.Offset(0, E.Bottom - mr.Top + GRAVITYTH)
                        fallspeed = 0
                    End If
                End If
            Next
            For Each E As RectangleF In Q.EyeBeams
                If mr.Bottom >= E.Top AndAlso mr.Top <= E.Bottom AndAlso mr.Left < E.Right AndAlso mr.Right > E.Left Then
                    If fallspeed > 0 Then
                        mr.Offset(0, E.Top - mr.Bottom)
                        jumping = False
                    Else
                        mr.Offset(0, E.Bottom - mr.Top + GRAVITYTH)
                        fallspeed = 0
                    End If
                End If
            Next
            For Each E As RectangleF In Q.CrossStays
                If mr.Bottom >= E.Top AndAlso mr.Top <= E.Bottom AndAlso mr.Left < E.Right AndAlso mr.Right > E.Left Then
                    If fallspeed > 0 Then
                        mr.Offset(0, E.Top - mr.Bottom)
                        jumping = False
                    Else
                        mr.Offset(0, E.Bottom - mr.Top + GRAVITYTH)
                        fallspeed = 0
                    End If
                End If
            Next
            ' Ground walls and glass are only ever landed on. Any overlap, even while rising,
            ' snaps the bottom onto their top and ends the jump.
            For Each E As RectangleF In Q.Groundwalls
                If mr.Bottom >= E.Top AndAlso mr.Top <= E.Bottom AndAlso mr.Left < E.Right AndAlso mr.Right > E.Left Then
                    mr.Offset(0, E.Top - mr.Bottom)
                    jumping = False
                End If
            Next
            For Each E As RectangleF In Q.Glasses
                If mr.Bottom >= E.Top AndAlso mr.Top <= E.Bottom AndAlso mr.Left < E.Right AndAlso mr.Right > E.Left Then
                    mr.Offset(0, E.Top - mr.Bottom)
                    jumping = False
                End If
            Next
            ' Gates use the same floor-or-ceiling rule as solid blocks, applied to their Gate
            ' rectangle.
            For Each E As OpenerSwitch In Q.RTDs
                If mr.Bottom >= E.Gate.Top AndAlso mr.Top <= E.Gate.Bottom AndAlso mr.Left < E.Gate.Right AndAlso mr.Right > E.Gate.Left Then
                    If fallspeed > 0 Then
                        mr.Offset(0, E.Gate.Top - mr.Bottom)
                        jumping = False
                    Else
                        mr.Offset(0, E.Gate.Bottom - mr.Top + GRAVITYTH)
                        fallspeed = 0
                    End If
                End If
            Next
            For Each E As OpenerSwitch In Q.Pneumos
                If mr.Bottom >= E.Gate.Top AndAlso mr.Top <= E.Gate.Bottom AndAlso mr.Left < E.Gate.Right AndAlso mr.Right > E.Gate.Left Then
                    If fallspeed > 0 Then
                        mr.Offset(0, E.Gate.Top - mr.Bottom)
                        jumping = False
                    Else
                        mr.Offset(0, E.Gate.Bottom - mr.Top + GRAVITYTH)
                        fallspeed = 0
                    End If
                End If
            Next
        Else
            ' On the ground the counter ticks each call. At 32 it starts a jump with an upward
            ' speed of 16 and resets to 0. It is not advanced while airborne, so after landing the
            ' count resumes from 0.
            internalcounter += 1
            If internalcounter >= TIMEOUT Then
                jumping = True
                fallspeed = INITVELOC
                initheight = mr.Bottom
                internalcounter = 0
            End If
            ' Wind-up animation by tick: 0 to 15 shows cell 0, 16 to 23 cell 1, 24 to 27 cell 2,
            ' and 28 to 31 cell 3. The tick that launches a jump has already reset the counter, so
            ' it shows cell 0.
            If internalcounter >= 28 Then
                frame = 3
            ElseIf internalcounter >= 24 Then
                frame = 2
            ElseIf internalcounter >= 16 Then
                frame = 1
            Else
                frame = 0
            End If
        End If
    End Sub
    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            ' Top-left corner of the collision box, with z fixed at 0.
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property
    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property
    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            ' Returns the current collision box itself. Since RectangleF is a structure, callers
            ' get a copy.
            Return mr
        End Get
    End Property

    ''' <summary>
    ''' Every hit lands: it always costs one hp, queues the hit sound and reports True. ISpd is
    ''' added to the drift speed, but the direction still comes from goingleft, so a hit changes how
    ''' far later jumps carry the enemy, not which way.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        hp -= 1
        spd += ISpd
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True
    End Function
End Class
End Namespace
