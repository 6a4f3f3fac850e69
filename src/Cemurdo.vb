' Drives a ground-bound hopping enemy with 3 hit points, 32 by 32 units, that fires a five-way
' spread and then leaps at the rectangle passed to Move. Move is a small state machine over the
' jumping, readytojump and waited fields. A grounded creature in range fires, counts down 50 calls
' and then launches toward R. While airborne it moves sideways and bounces off the level's
' obstacle lists, then applies gravity and resolves vertical hits until it lands. Draw picks the
' texture half and mirroring from the same jumping and goingleft flags.
Namespace Project3
Public Class Cemurdo
    Implements IMonster
    ''' <summary>
    ''' Collision box, whose X and Y also feed Position. Move treats larger Y as upward: gravity
    ''' makes vy negative, and a falling hit snaps the rectangle's Top (its Y) onto the obstacle's
    ''' Bottom.
    ''' </summary>
    Dim mr As RectangleF
    Dim hp As Integer
    ''' <summary>
    ''' Countdown of Move calls between firing and jumping. It is set to 50 when firing and ends
    ''' back at 0, which lets the next volley fire.
    ''' </summary>
    Dim waited As Integer
    ''' <summary>
    ''' True while airborne. The constructor sets it so the creature first drops straight down,
    ''' because vx is still 0, until it lands on something.
    ''' </summary>
    Dim jumping As Boolean
    Dim readytojump As Boolean
    ''' <summary>
    ''' Horizontal direction of the current hop. It is chosen at launch and flipped whenever a
    ''' sideways move runs into an obstacle.
    ''' </summary>
    Dim goingleft As Boolean
    Dim vx As Single
    Dim vy As Single
    Const MYWIDTH As Single = 32
    Const MYHEIGHT As Single = 32
    ''' <summary>
    ''' Half-width of the horizontal trigger band around R.Left. YAZ caps how far R.Bottom may sit
    ''' above mr.Top.
    ''' </summary>
    Const XAZ As Single = 250
    Const YAZ As Single = 400
    ''' <summary>
    ''' Added to vy each airborne call. With a launch vy of 8, the upward steps 8, 7.65 … 0.3 make
    ''' 23 calls and add up to about 95 units of rise.
    ''' </summary>
    Const GRAVITY As Single = -0.35
    Const GRAVITYTH As Single = -0.525
    ''' <summary>
    ''' vy is clamped here. From a launch at 8 this takes (8 + 20) / 0.35 = 80 calls of falling.
    ''' </summary>
    Const TERMINALVELOCITY As Single = -20.0

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        hp = 3
        jumping = True
    End Sub
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return (hp <= 0)
    End Function


    ''' <summary>
    ''' Writes four vertices at CI..CI+3 forming a 2 by 2 local quad with z 0 and colour -1 (all
    ''' bits set). The u coordinates select the left texture half (0–0.5) when grounded and the
    ''' right half (0.5–1) when jumping.
    ''' </summary>
    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Dim ssiz As Single = 1.0
        ' Going left maps u upward from x 0 to x 2. The other branches swap the u ends so the same
        ' frame is drawn mirrored.
        If jumping And goingleft Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured( _
            0, 0, 0, -1, 0.5, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured( _
            0, 2 * ssiz, 0, -1, 0.5, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured( _
            2 * ssiz, 0, 0, -1, 1, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured( _
            2 * ssiz, 2 * ssiz, 0, -1, 1, 1)
        ElseIf jumping Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured( _
            0, 0, 0, -1, 1, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured( _
            0, 2 * ssiz, 0, -1, 1, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured( _
            2 * ssiz, 0, 0, -1, 0.5, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured( _
            2 * ssiz, 2 * ssiz, 0, -1, 0.5, 1)
        ElseIf goingleft Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured( _
            0, 0, 0, -1, 0, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured( _
            0, 2 * ssiz, 0, -1, 0, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured( _
            2 * ssiz, 0, 0, -1, 0.5, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured( _
            2 * ssiz, 2 * ssiz, 0, -1, 0.5, 1)
        Else
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured( _
            0, 0, 0, -1, 0.5, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured( _
            0, 2 * ssiz, 0, -1, 0.5, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured( _
            2 * ssiz, 0, 0, -1, 0, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured( _
            2 * ssiz, 2 * ssiz, 0, -1, 0, 1)
        End If
    End Sub

    ''' <summary>
    ''' Each hit costs one point no matter the shot type or speed, so three hits kill it. The
    ''' ShotHit sound is queued and True is always returned.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        hp -= 1
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True
    End Function

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 91
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return (mr.IntersectsWith(R))
    End Function

    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' The horizontal test is two-sided, so R.Left must lie within 250 of mr.Left either way.
        ' The vertical test is one-sided: with mr.Top 100, an R.Bottom of 450 qualifies (350) but
        ' 520 does not (420), and anything lower always does.
        If (((R.Left - mr.Left) < XAZ) AndAlso ((mr.Left - R.Left) < XAZ)) Then
            If (((R.Bottom - mr.Top) < YAZ)) Then
                'fire five bullets
                If (Not jumping) AndAlso ((waited = 0)) Then
                    ' Reached only when grounded and the countdown is at zero, so no volley fires
                    ' mid-air or during the wait before a jump.
                    readytojump = True
                    waited = 50
                    ' All shots start at the centre (16 is half of 32). The five argument pairs
                    ' (±3,0), (0,3) and (±2.12,2.12) each have length about 3, since 2.12 × √2 ≈
                    ' 3.
                    Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, 3, 0, 0, 0, 200))
                    Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, -3, 0, 0, 0, 200))
                    Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, 0, 3, 0, 0, 200))
                    Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, 2.12, 2.12, 0, 0, 200))
                    Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, -2.12, 2.12, 0, 0, 200))
                End If
            End If
        End If

        ' This runs in the same call that fired, so the 50 count includes that call. While
        ' counting down the creature does not move at all, because the airborne branch is an
        ' ElseIf.
        If (readytojump) Then
            waited -= 1
            If (waited = 0) Then
                ' The direction is taken from where R is at launch time, not when firing. Equal
                ' Left values send it right.
                If (mr.Left > R.Left) Then
                    goingleft = True
                Else : goingleft = False
                End If
                ' Every hop launches with the same speeds: 2 sideways per call and 8 upward,
                ' decaying through GRAVITY.
                vx = 2
                readytojump = False
                jumping = True
                vy = 8
            End If
        
        ElseIf (jumping) Then
            Dim e As RectangleF
            Dim ods1 As OpenerSwitch
            Dim ods2 As OpenerSwitch
            ' Sideways movement comes first and is resolved against each obstacle list in turn, so
            ' a later list can push the box again after an earlier one. Door-like gates are
            ' reached through each item's Gate rectangle.
            If (goingleft) Then
                mr.Offset(-vx, 0)
                For Each e In Q.Walls
                    If (mr.IntersectsWith(e)) Then
                        ' Places the box's left edge on the obstacle's right edge and reverses
                        ' direction. The branch already running still checks the remaining lists
                        ' with left-side snapping.
                        mr.Offset(e.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next e
                For Each e In Q.Extrawalls
                    If (mr.IntersectsWith(e)) Then
                        mr.Offset(e.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next e
                For Each e In Q.Crates
                    If (mr.IntersectsWith(e)) Then
                        mr.Offset(e.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next e
                For Each e In Q.Groundwalls
                    If (mr.IntersectsWith(e)) Then
                        mr.Offset(e.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next e
                For Each e In Q.EyeBeams
                    If (mr.IntersectsWith(e)) Then
                        mr.Offset(e.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next e
                For Each e In Q.CrossStays
                    If (mr.IntersectsWith(e)) Then
                        mr.Offset(e.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next e
                For Each e In Q.Glasses
                    If (mr.IntersectsWith(e)) Then
                        mr.Offset(e.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next e
                For Each ods1 In Q.RTDs
                    If (mr.IntersectsWith(ods1.Gate)) Then
                        mr.Offset(ods1.Gate.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next ods1
                For Each ods2 In Q.Pneumos
                    If (mr.IntersectsWith(ods2.Gate)) Then
                        mr.Offset(ods2.Gate.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next ods2
            Else
                ' Mirror of the left-moving case: the box is snapped so its right edge meets the
                ' obstacle's left edge, and it turns to go left.
                mr.Offset(vx, 0)
                For Each e In Q.Walls
                    If (mr.IntersectsWith(e)) Then
                        mr.Offset(e.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next e
                For Each e In Q.Crates
                    If (mr.IntersectsWith(e)) Then
                        mr.Offset(e.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next e
                For Each e In Q.Extrawalls
                    If (mr.IntersectsWith(e)) Then
                        mr.Offset(e.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next e
                For Each e In Q.Groundwalls
                    If (mr.IntersectsWith(e)) Then
                        mr.Offset(e.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next e
                For Each e In Q.CrossStays
                    If (mr.IntersectsWith(e)) Then
                        mr.Offset(e.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next e
                For Each e In Q.EyeBeams
                    If (mr.IntersectsWith(e)) Then
                        mr.Offset(e.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next e
                For Each e In Q.Glasses
                    If (mr.IntersectsWith(e)) Then
                        mr.Offset(e.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next e
                For Each ods1 In Q.RTDs
                    If (mr.IntersectsWith(ods1.Gate)) Then
                        mr.Offset(ods1.Gate.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next ods1
                For Each ods2 In Q.Pneumos
                    If (mr.IntersectsWith(ods2.Gate)) Then
                        mr.Offset(ods2.Gate.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next ods2
            End If
            ' Vertical motion follows only after the horizontal push-outs, so each axis is
            ' resolved separately and corners settle one axis at a time.
            mr.Offset(0, vy)
            ' Gravity is applied before the collision checks below, so they test the updated sign.
            ' A hit on the call where vy crosses from +0.3 to -0.05 counts as a landing, not a
            ' head bump.
            vy += GRAVITY
            If (vy <= TERMINALVELOCITY) Then vy = TERMINALVELOCITY
            For Each e In Q.Walls
                If (mr.IntersectsWith(e)) Then
                    ' Falling: the box is set on top of the obstacle and jumping ends, which
                    ' returns Move to the firing check on later calls. vx stays at 2 but is not
                    ' used until the next launch.
                    If (vy < 0) Then
                        mr.Offset(0, e.Bottom - mr.Top)
                        jumping = False
                    Else
                        ' Rising into something: the box is pushed below it and vy is zeroed. The
                        ' next call then adds -0.35 and the creature falls while keeping its hop.
                        mr.Offset(0, e.Top - mr.Bottom)
                        vy = 0
                    End If
                End If
            Next e
            For Each e In Q.Extrawalls
                If (mr.IntersectsWith(e)) Then
                    If (vy < 0) Then
                        mr.Offset(0, e.Bottom - mr.Top)
                        jumping = False
                    Else
                        mr.Offset(0, e.Top - mr.Bottom)
                        vy = 0
                    End If
                End If
            Next e
            For Each e In Q.Crates
                If (mr.IntersectsWith(e)) Then
                    If (vy < 0) Then
                        mr.Offset(0, e.Bottom - mr.Top)
                        jumping = False
                    Else
                        mr.Offset(0, e.Top - mr.Bottom)
                        vy = 0
                    End If
                End If
            Next e
            For Each e In Q.Glasses
                If (mr.IntersectsWith(e)) Then
                    If (vy < 0) Then
                        mr.Offset(0, e.Bottom - mr.Top)
                        jumping = False
                    Else
                        mr.Offset(0, e.Top - mr.Bottom)
                        vy = 0
                    End If
                End If
            Next e

            For Each e In Q.EyeBeams
                If (mr.IntersectsWith(e)) Then
                    If (vy < 0) Then
                        mr.Offset(0, e.Bottom - mr.Top)
                        jumping = False
                    Else
                        mr.Offset(0, e.Top - mr.Bottom)
                        vy = 0
                    End If
                End If
            Next e

            For Each e In Q.CrossStays
                If (mr.IntersectsWith(e)) Then
                    If (vy < 0) Then
                        mr.Offset(0, e.Bottom - mr.Top)
                        jumping = False
                    Else
                        mr.Offset(0, e.Top - mr.Bottom)
                        vy = 0
                    End If
                End If
            Next e
            For Each e In Q.Groundwalls
                If (mr.IntersectsWith(e)) Then
                    If (vy < 0) Then
                        mr.Offset(0, e.Bottom - mr.Top)
                        jumping = False
                    Else
                        mr.Offset(0, e.Top - mr.Bottom)
                        vy = 0
                    End If
                End If
            Next e


        End If
    End Sub
    ''' <summary>
    ''' Reports the rectangle's corner as X and Y, not its centre, with z fixed at 0.
    ''' </summary>
    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    ''' <summary>
    ''' RectangleF is a structure, so callers receive a copy and cannot move the creature through
    ''' it.
    ''' </summary>
    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return (mr)
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property

End Class
End Namespace
