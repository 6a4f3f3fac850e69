' Four enemy types share one IMonster contract: a Move call per tick that advances timers and
' pushes new shots into Q.Monsters, a Harm call that applies damage and queues a sound event, and
' a Draw call that fills four textured vertices. ShieldBot must calibrate its walking range
' against Q.Walls over a few Move calls before it starts patrolling and firing. PennyRifle and
' ShieldShock stay put and fire on counters. Canonical alternates between resting and shooting and
' turns toward the rectangle passed to Move. Each enemy keeps its own counters and has no shared
' state.
Namespace Project3
Public Class ShieldBot
    Implements IMonster
    Private Const MYWIDTH As Integer = 32
    Private Const MYHEIGHT As Integer = 32
    Private Const NUMFRAMES As Integer = 32
    ''' <summary>
    ''' Ticks the bot waits at each end of its walk before turning back, counted in internalcounter.
    ''' </summary>
    Private Const TIMEOUT As Integer = 60 ' 1 second

    ''' <summary>
    ''' Move calls between the pair of upward shots; shotctr counts them whether the bot is walking
    ''' or waiting.
    ''' </summary>
    Private Const SHOTTIMEOUT As Integer = 100

    Private mr As RectangleF
    ''' <summary>
    ''' Walk limits in level x units. Calibration replaces them, and mr is turned around when its
    ''' left or right edge reaches them.
    ''' </summary>
    Private le, re As Single ' left and right ends
    Private spd As Single ' how fast we can walk

    Private hp As Integer
    Private internalcounter As Integer
    Private shotctr As Integer
    Private goingleft As Boolean

    ''' <summary>
    ''' True while the bot is paused after reaching an end; it does not move until internalcounter
    ''' reaches TIMEOUT.
    ''' </summary>
    Private intimeout As Boolean

    ''' <summary>
    ''' Stays False until CalibrateWalkingRange returns the same ends twice in a row; until then
    ''' Move only refines le and re.
    ''' </summary>
    Private calibrated As Boolean

    ' Well this sucks. Now I have to calculate platform walkable range,
    ' so this guy doesn't fall off platforms
    Public Sub New(ByVal L As Integer, ByVal T As Integer, ByVal LeftEnd As Integer, ByVal RightEnd As Integer, ByVal MovingLeft As Boolean, ByVal Speed As Single, ByVal Pic As System.Drawing.Bitmap)
        ' Builds the bot from explicit end points, and its walk range starts as LeftEnd..RightEnd.
        ' Starting internalcounter at NUMFRAMES - 1 means the first walking tick wraps it to 0.
        mr = New RectangleF(L, T, MYWIDTH, MYHEIGHT)
        le = LeftEnd
        re = RightEnd
        goingleft = MovingLeft
        spd = Speed
        hp = 3
        internalcounter = NUMFRAMES - 1
    End Sub
    ''' <summary>
    ''' Places the bot on top of SourceRect, LeftOffset in from its left edge, with the platform's
    ''' own left and right edges as the first guess at the walk range. For example, a platform at
    ''' (100, 200, 64, 16) with offset 10 gives mr at (110, 168).
    ''' </summary>
    Public Sub New(ByVal SourceRect As RectangleF, ByVal LeftOffset As Integer, ByVal MovingLeft As Boolean, ByVal Speed As Single)
        mr = New RectangleF(SourceRect.Left + LeftOffset, SourceRect.Top - MYHEIGHT, MYWIDTH, MYHEIGHT)
        le = SourceRect.Left
        re = SourceRect.Right
        goingleft = MovingLeft
        spd = Speed
        hp = 3
        internalcounter = NUMFRAMES - 1
    End Sub


    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function

    ''' <summary>
    ''' The quad spans 0..2 in local units and ignores mr, so placement is up to whoever renders the
    ''' buffer. The upper half of the texture holds the left-facing frames and the lower half the
    ''' right-facing ones. Colour -1 sets every bit, giving an opaque white tint.
    ''' </summary>
    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' Moves the frame window 0.25 every 4 ticks. For example, internalcounter 13 shifts to 3,
        ' giving st 0.75 and u from 0.75 to 1.0.
        Dim st As Single = (internalcounter >> 2) * 0.25!   ' /4

        If goingleft Then
            vs(CI + 0) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0!, 0.0!, 0.0!, -1, st + 0.0!, 0.0!)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0!, 2, 0.0!, -1, st + 0.0!, 0.5!)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0.0!, 0.0!, -1, st + 0.25!, 0.0!)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0.0!, -1, st + 0.25!, 0.5!)
        Else
            vs(CI + 0) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0!, 0.0!, 0.0!, -1, st + 0.0!, 0.5!)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0!, 2, 0.0!, -1, st + 0.0!, 1.0!)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0.0!, 0.0!, -1, st + 0.25!, 0.5!)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0.0!, -1, st + 0.25!, 1.0!)
        End If
    End Sub

    ''' <summary>
    ''' Damage depends only on the sign of the shot's speed. A shot moving the same way the bot
    ''' faces (ISpd &lt;= 0 while going left, &gt;= 0 while going right) costs 1 hp, and a speed of
    ''' exactly 0 counts either way. Any other shot is blocked, plays ShotDefend and does no damage.
    ''' The shot type is ignored, and every path returns True.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        If goingleft AndAlso ISpd <= 0 Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf Not goingleft AndAlso ISpd >= 0 Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        End If

        Q.SonicEvents.Add(SonicEventType.ShotDefend)
        Return True
    End Function

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 56
        End Get
    End Property

    ''' <summary>
    ''' Plain overlap test against the bot's current rectangle.
    ''' </summary>
    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function


    ''' <summary>
    ''' Grows or trims the range LEnd..REnd along a surface at height Surf. A wall whose top equals
    ''' Surf and whose edge exactly touches one end of the range extends the range to that wall's
    ''' far edge. Because Q.Walls is scanned once per call, a chain of touching walls may take
    ''' several calls to absorb, which is why Move repeats the call until nothing changes.
    ''' </summary>
    Public Function CalibrateWalkingRange(ByVal Q As LevelSuite, _
        ByVal Surf As Single, ByVal LEnd As Single, ByVal REnd As Single) As RectangleF
        ' Only Left, Right and Top of rr matter to the callers, which read rr.Left and rr.Right.
        Dim rr As RectangleF = RectangleF.FromLTRB(LEnd, Surf, REnd, Surf * 2)

        For Each R As RectangleF In Q.Walls
            If Surf = R.Top Then
                ' Exact float equality: a wall must share the surface height and butt right
                ' against the range to count. For example, with range 100..200 a wall from 40 to
                ' 100 at the same top turns the range into 40..200.
                If R.Right = rr.Left Then
                    rr = RectangleF.FromLTRB(R.Left, rr.Top, rr.Right, rr.Bottom)
                ElseIf R.Left = rr.Right Then
                    rr = RectangleF.FromLTRB(rr.Left, rr.Top, R.Right, rr.Bottom)
                End If
            Else
                ' A wall rising through the surface blocks the walk: its left edge inside the
                ' range, right of the bot's centre, cuts the right end, and its right edge inside
                ' the range, left of the bot's centre, cuts the left end.
                If R.Top < Surf AndAlso R.Bottom > Surf Then
                    ' Measured from the bot's horizontal centre, so a wall never cuts away the
                    ' ground the bot is standing on.
                    If R.Left > rr.Left AndAlso R.Left < rr.Right AndAlso R.Left >= mr.Left + mr.Width / 2 Then
                        rr = RectangleF.FromLTRB(rr.Left, rr.Top, R.Left, rr.Bottom)
                    End If
                    If R.Right > rr.Left AndAlso R.Right < rr.Right AndAlso R.Right <= mr.Left + mr.Width / 2 Then
                        rr = RectangleF.FromLTRB(R.Right, rr.Top, rr.Right, rr.Bottom)
                    End If
                End If
            End If
        Next

        Return rr
    End Function

    ''' <summary>
    ''' Before calibration each call only refines the walk range. After that it pauses at the ends,
    ''' patrols between le and re at spd per tick, advances the walk frame, and fires on shotctr.
    ''' </summary>
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        If calibrated Then
            ' move around, then every second shoot towards player
            If intimeout Then
                ' Counts up from 0, the value it was reset to on arrival at the end, so the pause
                ' lasts TIMEOUT calls.
                internalcounter += 1

                If internalcounter >= TIMEOUT Then
                    intimeout = False
                End If
            Else
                If goingleft Then
                    ' Reaching an end flips the direction at once and starts the pause. The bot
                    ' may overshoot the limit by up to spd because the offset is applied before
                    ' the check.
                    mr.Offset(-spd, 0)
                    If mr.Left <= le Then
                        goingleft = False
                        intimeout = True
                        internalcounter = 0
                    End If
                Else
                    mr.Offset(spd, 0)
                    If mr.Right >= re Then
                        goingleft = True
                        intimeout = True
                        internalcounter = 0
                    End If
                End If
                internalcounter += 1
                ' Keeps the walk frame index in 0..31 so Draw's st stays within 0..1.75. After a
                ' pause the counter is at 60, so the first walking tick wraps it to 0.
                If internalcounter >= 32 Then internalcounter = 0
            End If

            shotctr += 1
            If shotctr = SHOTTIMEOUT Then
                shotctr = 0
                ' Fires from the bot's horizontal centre (half of the 32 width) at its top edge.
                ' The y speed of -6 points up, since y grows downward here, and the two shots
                ' spread 1.5 to the left and right.
                Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y, -1.5!, -6, 0, 0.25!, 250))
                Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y, 1.5!, -6, 0, 0.25!, 250))
            End If
        Else
            ' Uses the bot's feet (mr.Bottom) as the surface height, so walls are matched against
            ' the platform it stands on.
            Dim rr As RectangleF = CalibrateWalkingRange(Q, mr.Bottom, le, re)

            ' Calibration ends only when a pass changes neither end. The ends are still written
            ' below so the last result is kept.
            If rr.Left = le AndAlso rr.Right = re Then
                calibrated = True
            End If

            le = rr.Left
            re = rr.Right
        End If
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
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

Public Class PennyRifle
    Implements IMonster

    ''' <summary>
    ''' Fixed rectangle: this enemy never moves.
    ''' </summary>
    Private mr As RectangleF
    Private hp As Integer
    ''' <summary>
    ''' Set by a Screwer hit and consumed on the next Move call, which spawns the napalm pair.
    ''' </summary>
    Private screwed As Boolean

    ''' <summary>
    ''' Counts Move calls from 0 to 100. The volley fires on the call where it equals 100, so
    ''' volleys are 101 calls apart.
    ''' </summary>
    Private internalcounter As Integer

    Private Const MYWIDTH As Single = 32
    Private Const MYHEIGHT As Single = 32

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        hp = 3
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function

    ''' <summary>
    ''' One static frame that uses the whole texture, regardless of direction or state.
    ''' </summary>
    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        vs(CI + 0) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.0!, 0.0!)
        vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.0!, 1.0!)
        vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1.0!, 0.0!)
        vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1.0!, 1.0!)
    End Sub

    ''' <summary>
    ''' Damage depends on shot type, with 3 hp to lose. Rubberet removes all 3 at once, and unlisted
    ''' types take 2. ShockWave and Plasma are blocked. Screwer does no damage; it only arms the
    ''' napalm burst for the next Move. Every path returns True.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        If BY = ShotTypes.Aquabullet Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.Screwer Then
            screwed = True
            Q.SonicEvents.Add(SonicEventType.ShotRavage)
            Return True
        ElseIf BY = ShotTypes.Napalm Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.ShockWave OrElse BY = ShotTypes.Plasma Then
            Q.SonicEvents.Add(SonicEventType.ShotDefend)
            Return True
        ElseIf BY = ShotTypes.Rubberet Then
            hp -= 3
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        Else
            hp -= 2
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        End If
    End Function

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 58
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' Resetting the counter here also pushes the next volley back a full cycle. The two napalm
        ' shots leave from the centre, one up (-5) and one down (5).
        If screwed Then
            internalcounter = 0
            Q.Monsters.Add(New Napalm(mr.X + 16, mr.Y + 16, 0, -5, 0, 0, 90))
            Q.Monsters.Add(New Napalm(mr.X + 16, mr.Y + 16, 0, 5, 0, 0, 90))
            screwed = False
        End If

        ' Three CustomShots leave the centre heading left, right and down at speed 2, and each is
        ' given a downward Bullet as its last argument.
        If internalcounter = 100 Then
            Q.Monsters.Add(New CustomShot(mr.X + 16, mr.Y + 16, -2, 0, 0, 0, 32, _
                0, New Bullet(0, 0, 0, 4, 0, 0, 64)))
            Q.Monsters.Add(New CustomShot(mr.X + 16, mr.Y + 16, 2, 0, 0, 0, 32, _
                0, New Bullet(0, 0, 0, 4, 0, 0, 64)))
            Q.Monsters.Add(New CustomShot(mr.X + 16, mr.Y + 16, 0, 2, 0, 0, 32, _
                0, New Bullet(0, 0, 0, 4, 0, 0, 64)))
            internalcounter = 0
        Else
            internalcounter += 1
        End If
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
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

Public Class ShieldShock
    Implements IMonster

    Private mr As RectangleF
    ''' <summary>
    ''' Chosen once in the constructor and never changed, so the shield always faces the same way.
    ''' </summary>
    Private goingleft As Boolean
    Private hp As Integer
    Private internalcounter As Integer
    Private screwed As Boolean
    ''' <summary>
    ''' False while idle, when every hit is blocked. True for OPERATIONTIME ticks, when the enemy
    ''' can be hurt and fires once.
    ''' </summary>
    Private operating As Boolean

    Private Const MYWIDTH As Single = 32
    Private Const MYHEIGHT As Single = 32

    ''' <summary>
    ''' Length of the vulnerable firing phase in ticks. internalcounter runs 0..255 during it.
    ''' </summary>
    Private Const OPERATIONTIME As Integer = 256
    ''' <summary>
    ''' Minimum idle ticks before the proximity check can start a new firing phase.
    ''' </summary>
    Private Const DELAYTIME As Integer = 64
    ''' <summary>
    ''' Half-width of the trigger zone: the x distance to R.X must be strictly less than this on
    ''' either side.
    ''' </summary>
    Private Const XAZ As Single = 120

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Facingleft As Boolean)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        goingleft = Facingleft
        hp = 5
        operating = False
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function

    ''' <summary>
    ''' Column 0 is the idle frame. Columns 1 and 2 are the opening and closing frames at the first
    ''' and last two ticks of operation, and column 3 is the open frame in between. The top half is
    ''' used when facing left.
    ''' </summary>
    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Dim ub, ut As Single
        Dim sc As Single = 1
        If goingleft Then
            ut = 0.0!
            ub = 0.5!
        Else
            ut = 0.5!
            ub = 1.0!
        End If

        If operating Then
            ' Move sets the counter to 0 and then adds 1 before Draw sees it, so operation starts
            ' drawing at 1, then 2, then the open frame. It ends at 254 and 255, just before the
            ' reset at 256.
            If internalcounter = 1 OrElse internalcounter = 255 Then
                vs(CI + 0) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0!, 0.0!, 0.0!, -1, 0.25!, ut)
                vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0!, 2 * sc, 0.0!, -1, 0.25!, ub)
                vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * sc, 0.0!, 0.0!, -1, 0.5!, ut)
                vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * sc, 2 * sc, 0.0!, -1, 0.5!, ub)
            ElseIf internalcounter = 2 OrElse internalcounter = 254 Then
                vs(CI + 0) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0!, 0.0!, 0.0!, -1, 0.5!, ut)
                vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0!, 2 * sc, 0.0!, -1, 0.5!, ub)
                vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * sc, 0.0!, 0.0!, -1, 0.75!, ut)
                vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * sc, 2 * sc, 0.0!, -1, 0.75!, ub)
            Else
                vs(CI + 0) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0!, 0.0!, 0.0!, -1, 0.75!, ut)
                vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0!, 2 * sc, 0.0!, -1, 0.75!, ub)
                vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * sc, 0.0!, 0.0!, -1, 1.0!, ut)
                vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * sc, 2 * sc, 0.0!, -1, 1.0!, ub)
            End If
        Else
            vs(CI + 0) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0!, 0.0!, 0.0!, -1, 0.0!, ut)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0!, 2 * sc, 0.0!, -1, 0.0!, ub)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * sc, 0.0!, 0.0!, -1, 0.25!, ut)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * sc, 2 * sc, 0.0!, -1, 0.25!, ub)
        End If
    End Sub

    ''' <summary>
    ''' Blocked entirely while idle. While operating, a Screwer only suppresses the volley and does
    ''' no damage, and anything else costs 1 of the 5 hp.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        If operating Then
            If BY = ShotTypes.Screwer Then
                screwed = True
                Q.SonicEvents.Add(SonicEventType.ShotRavage)
                Return True
            End If

            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        End If

        Q.SonicEvents.Add(SonicEventType.ShotDefend)
        Return True
    End Function

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 59
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        If Not operating Then
            ' Distance is compared only along x, and the counter keeps rising while the target
            ' stays out of range, so the check passes as soon as it comes within reach.
            If internalcounter >= DELAYTIME Then

                If mr.X - R.X < XAZ AndAlso R.X - mr.X < XAZ Then
                    operating = True
                    internalcounter = 0
                End If
            End If
            internalcounter += 1
        Else
            ' Within 0..255 the only nonzero multiple of 128 is 128, so each operating phase fires
            ' at most one volley, halfway through.
            If internalcounter Mod 128 = 0 AndAlso internalcounter <> 0 Then
                ' Nothing in this class clears screwed, so after one Screwer hit during operation
                ' this enemy fires no more volleys.
                If Not screwed Then
                    If goingleft Then
                        ' Two fast, short-lived shots at a shallow angle (±2 against 6) plus two
                        ' slow, longer-lived diagonal ones, all from the centre toward the facing
                        ' side.
                        Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, -6, -2, 0, 0, 50))
                        Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, -6, 2, 0, 0, 50))
                        Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, -2, -2, 0, 0, 150))
                        Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, -2, 2, 0, 0, 150))
                    Else
                        Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, 6, -2, 0, 0, 50))
                        Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, 6, 2, 0, 0, 50))
                        Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, 2, -2, 0, 0, 150))
                        Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, 2, 2, 0, 0, 150))
                    End If
                End If
            End If

            internalcounter += 1
            ' The counter is reset to 0, so the full DELAYTIME must pass again before the next
            ' proximity check.
            If internalcounter >= OPERATIONTIME Then
                operating = False
                internalcounter = 0
            End If
        End If
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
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

Public Class Canonical
    Implements IMonster

    Private mr As RectangleF
    Private internalcounter As Integer
    Private goingleft As Boolean
    Private spd As Single

    ''' <summary>
    ''' True for the TIMEOUT-long phase right after a Corkwheel is fired; False while resting for
    ''' RESTTIMEOUT ticks.
    ''' </summary>
    Private shooting As Boolean
    Private hp As Integer

    Private Const MYWIDTH As Integer = 28
    Private Const MYHEIGHT As Integer = 22

    Private Const TIMEOUT As Integer = 80 ' time between firing
    Private Const RESTTIMEOUT As Integer = 20

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal MovingLeft As Boolean, ByVal Speed As Single)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        goingleft = MovingLeft
        spd = Speed
        hp = 10
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function

    ''' <summary>
    ''' The texture is split into six 1/6-wide columns, and le adds 0.5 to pick the right-facing
    ''' half. Resting shows column 0. Shooting shows column 1 for its first RESTTIMEOUT ticks and
    ''' column 2 after that.
    ''' </summary>
    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Dim ua, le As Single
        le = If(goingleft, 0.0!, 0.5!)
        If shooting Then
            If internalcounter > (RESTTIMEOUT) Then
                vs(CI + 0) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0!, 0.0!, 0.0!, -1, (0.333!) + (le), 0.0!)
                vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0!, 2, 0.0!, -1, (0.333!) + (le), 1.0!)
                vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0.0!, 0.0!, -1, (0.5!) + (le), 0.0!)
                vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0.0!, -1, (0.5!) + (le), 1.0!)
            Else
                vs(CI + 0) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0!, 0.0!, 0.0!, -1, (0.167!) + (le), 0.0!)
                vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0!, 2, 0.0!, -1, (0.167!) + (le), 1.0!)
                vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0.0!, 0.0!, -1, (0.333!) + (le), 0.0!)
                vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0.0!, -1, (0.333!) + (le), 1.0!)
            End If
        Else
            vs(CI + 0) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0!, 0.0!, 0.0!, -1, (0.0!) + (le), 0.0!)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0!, 2, 0.0!, -1, (0.0!) + (le), 1.0!)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0.0!, 0.0!, -1, (0.167!) + (le), 0.0!)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0.0!, -1, (0.167!) + (le), 1.0!)
        End If
    End Sub

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 16
        End Get
    End Property

    ''' <summary>
    ''' Reports no overlap with any rectangle, so contact through this test never involves this
    ''' enemy.
    ''' </summary>
    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return False
    End Function

    ''' <summary>
    ''' The counter is shared between both phases and incremented at the end of every call. From the
    ''' start it reaches 20 on the 21st call, firing then and switching to shooting. Shooting lasts
    ''' until the counter reaches 80 again.
    ''' </summary>
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        If shooting Then
            If internalcounter >= TIMEOUT Then
                shooting = False ' go back to resting
                internalcounter = 0
            End If
            ' The facing only updates while shooting, so each Corkwheel goes in the direction
            ' decided during the previous shooting phase. The first shot uses the constructor's
            ' direction.
            goingleft = mr.X > R.X
        Else
            If internalcounter >= RESTTIMEOUT Then
                shooting = True ' go to shooting
                internalcounter = 0
                If goingleft Then
                    ' Fires from the top corner on the facing side, with x speed spd, away from
                    ' the body.
                    Q.Monsters.Add(New Corkwheel(mr.Left, mr.Top, -spd, 2, 0, 0.5!, 200))
                Else
                    Q.Monsters.Add(New Corkwheel(mr.Right, mr.Top, spd, 2, 0, 0.5!, 200))
                End If
            End If
        End If

        internalcounter += 1
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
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
            Return mr
        End Get
    End Property

    ''' <summary>
    ''' hp starts at 10, so a Screwer at 50 destroys it in one hit and ShockWave or Plasma needs
    ''' ten. Each listed type queues ShotHit and returns True.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        If BY = ShotTypes.ShockWave OrElse BY = ShotTypes.Plasma Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.Aquabullet OrElse BY = ShotTypes.Stonebullet Then
            hp -= 2
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.Rubberet Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.Screwer Then
            hp -= 50
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.ForceMod OrElse BY = ShotTypes.Corkwheel Then
            hp -= 3
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.Napalm Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        Else
        End If
    End Function
End Class
End Namespace
