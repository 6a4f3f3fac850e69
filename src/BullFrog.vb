' Implements an IMonster enemy that waits until a target rectangle comes near, then hops toward
' it, bouncing off side obstacles, landing on floors and firing one projectile at the top of each
' jump. Move is the per-step driver. It advances a small state machine held in the attacking,
' jumping and goingleft flags and the velocity pair vx, vy, and it reads and adds to the
' collections on the LevelSuite it is given. Draw picks one of four texture slices from the flags
' Move sets, and Width reports a wider size while jumping. Harm lowers hp, which both Dead and the
' end of Move test.
Imports System.Drawing
Namespace Project3
''' <summary>
''' Coordinates grow downward here: the constructor puts the box's bottom on Source.Top, and gravity
''' adds positive amounts to vy.
''' </summary>
Public Class BullFrog 'written 10.13.04
    Implements IMonster
    ''' <summary>
    ''' Starts at 8 and only goes down, through Harm; Dead and the death burst at the end of Move
    ''' both treat zero or less as dead.
    ''' </summary>
    Private hp As Integer
    ''' <summary>
    ''' Collision box in level coordinates, used by IntersectsWith, Position, Rect and all collision
    ''' tests in Move; its width stays SITWIDTH even while jumping.
    ''' </summary>
    Private mr As RectangleF
    ''' <summary>
    ''' attacking means a target was seen and jumps are being made, jumping means airborne, and
    ''' goingleft sets both the jump direction and which frames Draw uses.
    ''' </summary>
    Private jumping, attacking, goingleft As Boolean
    ''' <summary>
    ''' Per-step velocity added to mr during a jump; vx is only ever 2 or -2 and changes sign on
    ''' each side bump, while vy starts at -8 and gains 0.5 per step.
    ''' </summary>
    Private vx, vy As Single
    ''' <summary>
    ''' Counts shots fired during jumps; it is only ever incremented.
    ''' </summary>
    Private internalcounter As Integer
    Private Const MYHEIGHT As Single = 21 'edits: width changed 3/11/05

    ''' <summary>
    ''' SITWIDTH is the width mr always has; JUMPWIDTH is only what Width reports while airborne.
    ''' </summary>
    Private Const SITWIDTH As Single = 23
    Private Const JUMPWIDTH As Single = 36
    ''' <summary>
    ''' Half-extents of the detection box: the target's X must be strictly within 350 and its Y
    ''' strictly within 600 of mr's top-left corner.
    ''' </summary>
    Private Const XAZ As Single = 350
    Private Const YAZ As Single = 600
    ''' <summary>
    ''' Places the left edge Leftoffset right of Source.Left and the bottom on Source.Top; for
    ''' example, Source at (100, 300) with offset 10 gives mr at (110, 279), sized 23 by 21.
    ''' </summary>
    Public Sub New(ByVal Source As RectangleF, ByVal Leftoffset As Single)
        mr = New RectangleF(Source.Left + Leftoffset, Source.Top - MYHEIGHT, SITWIDTH, MYHEIGHT)
        hp = 8
    End Sub
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return (hp <= 0)
    End Function
    ''' <summary>
    ''' Writes one quad into vs at CI through CI+3, always the same 2 by 2 square at z 0 with color
    ''' -1. Only the horizontal texture coordinate changes: 0 to 0.2 sitting left, 0.5 to 0.7
    ''' sitting right, 0.2 to 0.5 jumping left, 0.7 to 1 jumping right. The caller must leave four
    ''' slots free from CI onward.
    ''' </summary>
    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        If jumping AndAlso goingleft Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.2, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.2, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5, 1)
        ElseIf jumping Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.7, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.7, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
        ElseIf goingleft Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.2, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.2, 1)
        Else
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.7, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.7, 1)
        End If
    End Sub
    ''' <summary>
    ''' Every shot type plays the same ShotHit sound and removes a fixed amount of hp: Aquabullet 1,
    ''' ShockWave 4, Stonebullet and Plasma 10, anything else 2. From the starting 8 hp, one
    ''' Stonebullet or Plasma, two ShockWaves, four other hits or eight Aquabullets bring it to
    ''' zero.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        If BY = ShotTypes.Aquabullet Then
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            hp -= 1
        ElseIf BY = ShotTypes.ShockWave Then
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            hp -= 4
        ElseIf BY = ShotTypes.Stonebullet Then
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            hp -= 10
        ElseIf BY = ShotTypes.Plasma Then
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            hp -= 10
        Else
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            hp -= 2
        End If
        ' Reports the hit as taken for every shot type, whatever hp remains.
        Return True
    End Function
    ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    ''' <summary>
    ''' Fixed type number 35, the same for every instance.
    ''' </summary>
    ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 35
        End Get
    End Property
    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return R.IntersectsWith(mr)
    End Function
    ''' <summary>
    ''' Called once per step with the target rectangle R. When not attacking, it only checks whether
    ''' R is inside the detection box. When attacking but grounded, it launches a jump toward R.
    ''' When airborne, it moves mr sideways and resolves side hits, then moves it vertically with
    ''' gravity, resolves floors and ceilings, and finally handles the landing or fires at the apex.
    ''' The hp check at the end runs in every case.
    ''' </summary>
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        'Specifically moving, or orienting and starting?
        If attacking Then 'move,jump,toggle attack
            If jumping Then 'we're mid-jump
                ' Horizontal movement comes before vertical movement, so side hits are resolved at
                ' the old height.
                mr.X += vx
                ' The branch is chosen once, from the sign of vx, before the obstacle loops run.
                ' If a bump flips vx, the remaining loops still push right. Every list here,
                ' including the Gate of each RTDs and Pneumos switch, acts as a solid side wall.
                If vx < 0 Then  'nudge me right
                    ' On overlap the box moves so its left edge meets the obstacle's right edge,
                    ' and goingleft and vx both flip. For example, mr.Left 98 against a wall whose
                    ' right edge is 100 moves the box 2 to the right.
                    For Each D As RectangleF In Q.Walls
                        If mr.IntersectsWith(D) Then
                            mr.Offset(D.Right - mr.Left, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each D As RectangleF In Q.Extrawalls
                        If mr.IntersectsWith(D) Then
                            mr.Offset(D.Right - mr.Left, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each D As RectangleF In Q.Crates
                        If mr.IntersectsWith(D) Then
                            mr.Offset(D.Right - mr.Left, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each D As RectangleF In Q.Groundwalls
                        If mr.IntersectsWith(D) Then
                            mr.Offset(D.Right - mr.Left, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each D As RectangleF In Q.EyeBeams
                        If mr.IntersectsWith(D) Then
                            mr.Offset(D.Right - mr.Left, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each D As RectangleF In Q.CrossStays
                        If mr.IntersectsWith(D) Then
                            mr.Offset(D.Right - mr.Left, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each D As RectangleF In Q.Glasses
                        If mr.IntersectsWith(D) Then
                            mr.Offset(D.Right - mr.Left, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each D As OpenerSwitch In Q.RTDs
                        If mr.IntersectsWith(D.Gate) Then
                            mr.Offset(D.Gate.Right - mr.Left, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each D As OpenerSwitch In Q.Pneumos
                        If mr.IntersectsWith(D.Gate) Then
                            mr.Offset(D.Gate.Right - mr.Left, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                Else
                    ' Mirror of the left case: the right edge is placed on the obstacle's left
                    ' edge, and the same flips apply.
                    For Each D As RectangleF In Q.Walls
                        If mr.IntersectsWith(D) Then
                            mr.Offset(D.Left - mr.Right, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each D As RectangleF In Q.Extrawalls
                        If mr.IntersectsWith(D) Then
                            mr.Offset(D.Left - mr.Right, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each D As RectangleF In Q.Crates
                        If mr.IntersectsWith(D) Then
                            mr.Offset(D.Left - mr.Right, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each D As RectangleF In Q.Groundwalls
                        If mr.IntersectsWith(D) Then
                            mr.Offset(D.Left - mr.Right, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each D As RectangleF In Q.EyeBeams
                        If mr.IntersectsWith(D) Then
                            mr.Offset(D.Left - mr.Right, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each D As RectangleF In Q.CrossStays
                        If mr.IntersectsWith(D) Then
                            mr.Offset(D.Left - mr.Right, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each D As RectangleF In Q.Glasses
                        If mr.IntersectsWith(D) Then
                            mr.Offset(D.Left - mr.Right, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each D As OpenerSwitch In Q.RTDs
                        If mr.IntersectsWith(D.Gate) Then
                            mr.Offset(D.Gate.Left - mr.Right, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                    For Each D As OpenerSwitch In Q.Pneumos
                        If mr.IntersectsWith(D.Gate) Then
                            mr.Offset(D.Gate.Left - mr.Right, 0)
                            goingleft = Not goingleft
                            vx = -vx
                        End If
                    Next
                End If
                ' From the launch value -8, vy reaches exactly 0 after 16 airborne steps, because
                ' 0.5 is exact in binary floating point. By then the frog has risen 8 + 7.5 + ...
                ' + 0.5 = 68 units. Since vy is increased after the move, the landing tests below
                ' use the new vy in mr.Bottom - vy - 2.
                mr.Y += vy
                vy += 0.5 'gravity
                ' A floor counts as landed on when the bottom is at or below its top, within vy
                ' plus 2 of it, and the two overlap horizontally. The box then snaps so its bottom
                ' sits on the top, and jumping ends. Platforms, Groundwalls and Conveyors use only
                ' this test, so they never stop upward motion.
                For Each D As RectangleF In Q.Platforms
                    If mr.Bottom >= D.Top AndAlso mr.Bottom - vy - 2 <= D.Top Then
                        If mr.Left < D.Right AndAlso mr.Right > D.Left Then
                            mr.Offset(0, D.Top - mr.Bottom)
                            jumping = False
                        End If
                    End If
                Next
                For Each D As RectangleF In Q.Walls
                    ' Solid blocks are tested in both directions. While falling (vy > 0) the
                    ' landing test applies. While rising or level (vy <= 0) the code checks
                    ' whether the top has just crossed the block's bottom.
                    If (vy > 0 AndAlso mr.Bottom >= D.Top AndAlso mr.Bottom - vy - 2 <= D.Top) OrElse (vy <= 0 AndAlso mr.Top <= D.Bottom AndAlso mr.Top - vy + 2 >= D.Bottom) Then
                        If mr.Left < D.Right AndAlso mr.Right > D.Left Then
                            If vy > 0 Then
                                mr.Offset(0, D.Top - mr.Bottom)
                                jumping = False
                            Else
                                ' Head hit: the box is pushed to 2 below the block and vy becomes
                                ' 0. That also meets the apex test further down, so a ceiling bump
                                ' fires a shot too if the frog is still airborne.
                                mr.Offset(0, D.Bottom - mr.Top + 2)
                                vy = 0
                            End If
                        End If
                    End If
                Next
                For Each D As RectangleF In Q.Extrawalls
                    If (vy > 0 AndAlso mr.Bottom >= D.Top AndAlso mr.Bottom - vy - 2 <= D.Top) OrElse (vy <= 0 AndAlso mr.Top <= D.Bottom AndAlso mr.Top - vy + 2 >= D.Bottom) Then
                        If mr.Left < D.Right AndAlso mr.Right > D.Left Then
                            If vy > 0 Then
                                mr.Offset(0, D.Top - mr.Bottom)
                                jumping = False
                            Else
                                mr.Offset(0, D.Bottom - mr.Top + 2)
                                vy = 0
                            End If
                        End If
                    End If
                Next
                For Each D As RectangleF In Q.Crates
                    If (vy > 0 AndAlso mr.Bottom >= D.Top AndAlso mr.Bottom - vy - 2 <= D.Top) OrElse (vy <= 0 AndAlso mr.Top <= D.Bottom AndAlso mr.Top - vy + 2 >= D.Bottom) Then
                        If mr.Left < D.Right AndAlso mr.Right > D.Left Then
                            If vy > 0 Then
                                mr.Offset(0, D.Top - mr.Bottom)
                                jumping = False
                            Else
                                mr.Offset(0, D.Bottom - mr.Top + 2)
                                vy = 0
                            End If
                        End If
                    End If
                Next
                For Each D As RectangleF In Q.EyeBeams
                    If (vy > 0 AndAlso mr.Bottom >= D.Top AndAlso mr.Bottom - vy - 2 <= D.Top) OrElse (vy <= 0 AndAlso mr.Top <= D.Bottom AndAlso mr.Top - vy + 2 >= D.Bottom) Then
                        If mr.Left < D.Right AndAlso mr.Right > D.Left Then
                            If vy > 0 Then
                                mr.Offset(0, D.Top - mr.Bottom)
                                jumping = False
                            Else
                                mr.Offset(0, D.Bottom - mr.Top + 2)
                                vy = 0
                            End If
                        End If
                    End If
                Next
                For Each D As RectangleF In Q.CrossStays
                    If (vy > 0 AndAlso mr.Bottom >= D.Top AndAlso mr.Bottom - vy - 2 <= D.Top) OrElse (vy <= 0 AndAlso mr.Top <= D.Bottom AndAlso mr.Top - vy + 2 >= D.Bottom) Then
                        If mr.Left < D.Right AndAlso mr.Right > D.Left Then
                            If vy > 0 Then
                                mr.Offset(0, D.Top - mr.Bottom)
                                jumping = False
                            Else
                                mr.Offset(0, D.Bottom - mr.Top + 2)
                                vy = 0
                            End If
                        End If
                    End If
                Next
                For Each D As RectangleF In Q.Glasses
                    If (vy > 0 AndAlso mr.Bottom >= D.Top AndAlso mr.Bottom - vy - 2 <= D.Top) OrElse (vy <= 0 AndAlso mr.Top <= D.Bottom AndAlso mr.Top - vy + 2 >= D.Bottom) Then
                        If mr.Left < D.Right AndAlso mr.Right > D.Left Then
                            If vy > 0 Then
                                mr.Offset(0, D.Top - mr.Bottom)
                                jumping = False
                            Else
                                mr.Offset(0, D.Bottom - mr.Top + 2)
                                vy = 0
                            End If
                        End If
                    End If
                Next
                For Each D As RectangleF In Q.Groundwalls
                    If mr.Bottom >= D.Top AndAlso mr.Bottom - vy - 2 <= D.Top Then
                        If mr.Left < D.Right AndAlso mr.Right > D.Left Then
                            mr.Offset(0, D.Top - mr.Bottom)
                            jumping = False
                        End If
                    End If
                Next
                ' Conveyors are DataBlock items, and their Loc rectangle is used as the floor.
                For Each D As DataBlock In Q.Conveyors
                    If mr.Bottom >= D.Loc.Top AndAlso mr.Bottom - vy - 2 <= D.Loc.Top Then
                        If mr.Left < D.Loc.Right AndAlso mr.Right > D.Loc.Left Then
                            mr.Offset(0, D.Loc.Top - mr.Bottom)
                            jumping = False
                        End If
                    End If
                Next
                ' After landing from a left jump, goingleft is cleared and attacking stays set, so
                ' the next call launches another jump toward R. After landing from a right jump,
                ' attacking is cleared and the next call returns to the detection check.
                If Not jumping Then
                    jumping = False
                    If goingleft Then
                        goingleft = False
                    Else
                        attacking = False
                    End If
                Else
                    ' Exact comparison works because vy only takes multiples of 0.5 or is set to
                    ' 0. It passes at the natural apex after 16 airborne steps, or right after a
                    ' ceiling hit.
                    If vy = 0 Then 'click when at apex
                        internalcounter += 1
                        ' The shot starts at (mr.X + 18, mr.Y + 10.5), which is half of JUMPWIDTH
                        ' across and half of MYHEIGHT down, and receives R.
                        Q.Monsters.Add(New DirectAcceleratorBullet(mr.X + 18, mr.Y + 10.5, R, 0.01, 240))
                    End If
                End If
            Else 'set a jump
                ' Launch sets vy to -8 and vx to 2 toward the side where R's X lies; when mr.X
                ' equals R.X the frog jumps right. No movement happens in this call.
                jumping = True
                vy = -8


                goingleft = (mr.X > R.X)
                If goingleft Then
                    vx = -2
                Else
                    vx = 2
                End If
            End If
        Else 'determine to attack
            ' Only the top-left X and Y of the two rectangles are compared, with strict bounds, so
            ' R.X exactly 350 from mr.X does not trigger an attack.
            If (R.X - mr.X < XAZ AndAlso mr.X - R.X < XAZ AndAlso R.Y - mr.Y < YAZ AndAlso mr.Y - R.Y < YAZ) Then
                attacking = True
            End If
        End If
        ' Runs on every Move call while hp is zero or less. Each such call adds four more
        ' Aquabullets to Q.Monsters at the apex-shot point, with argument pairs (-4, 0), (4, 0),
        ' (-2, -3.48) and (2, -3.48).
        If hp <= 0 Then
            Q.Monsters.Add(New Aquabullet(mr.X + 18, mr.Y + 10.5, -4, 0, 0, 0.1, 140))
            Q.Monsters.Add(New Aquabullet(mr.X + 18, mr.Y + 10.5, 4, 0, 0, 0.1, 140))
            Q.Monsters.Add(New Aquabullet(mr.X + 18, mr.Y + 10.5, -2, -3.48, 0, 0.1, 140))
            Q.Monsters.Add(New Aquabullet(mr.X + 18, mr.Y + 10.5, 2, -3.48, 0, 0.1, 140))
        End If
    End Sub
    ''' <summary>
    ''' Top-left of mr as a vector with z 0.
    ''' </summary>
    ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property
    ''' <summary>
    ''' RectangleF is a structure, so callers get a copy and cannot move the frog through it.
    ''' </summary>
    ReadOnly Property Rect() As RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property
    ''' <summary>
    ''' Reports 36 while airborne and 23 otherwise, independent of mr's own width.
    ''' </summary>
    ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            If jumping Then
                Return JUMPWIDTH
            Else
                Return SITWIDTH
            End If
        End Get
    End Property
End Class
End Namespace
