' Four enemy types implement IMonster, each keeping its hit box in a RectangleF and an
' internalcounter that Move advances once per call. Move updates position and timing. Draw writes
' one four-vertex quad into the caller's shared vertex array starting at index CI, and picks
' texture coordinates from internalcounter and the facing so each sprite animates and flips with
' no extra state. Dead, IntersectsWith and Harm tell the caller whether a monster is gone, touched
' or hit: the turret and the bobbing enemy ignore hits, while the two patrolling enemies lose a
' hit point per Harm and queue a ShotHit sound event. The turret also adds new Bullet objects to
' the level's monster list.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3
''' <summary>
''' A fixed turret that alternates between a waiting phase and a firing phase. Dead, IntersectsWith
''' and Harm all return False, so it is never removed, never touched and never hit.
''' </summary>
Public Class Fedulus
    Implements IMonster 'turrets
    'it's not going to support canceling the wait 

    Private leftorient As Boolean
    Private firefrequency As Integer
    Private firerate As Integer
    Private firetime As Integer
    Private waittime As Integer

    Private firing As Boolean 'waiting then firing

    Private mr As RectangleF
    Private internalcounter As Integer 'held a count to repetitions

    Private Const MYHEIGHT As Integer = 16
    Private Const MYWIDTH As Integer = 16

    ''' <summary>
    ''' Waits sets the length of the waiting phase, FiresForThisLong the length of the firing phase
    ''' and ThisOften the spacing between shots, all counted in Move calls. FlameTimer is passed as
    ''' the last argument of every Bullet the turret spawns.
    ''' </summary>
    Sub New(ByVal X As Single, ByVal Y As Single, ByVal Waits As Integer, ByVal FiresForThisLong As Integer, _
        ByVal ThisOften As Integer, ByVal FlameTimer As Integer, ByVal InLeftDirection As Boolean)
        mr = New RectangleF(X, Y, MYWIDTH, MYHEIGHT)

        waittime = Waits
        firerate = FiresForThisLong
        firefrequency = ThisOften
        firetime = FlameTimer

        leftorient = InLeftDirection
    End Sub

    Function Dead() As Boolean Implements IMonster.Dead
        Return False
    End Function

    Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw

        ' Both facings draw a quad with x fixed at 0 and vertices spread over y and z. Facing left
        ' samples the top half of the texture (v 0 to 0.5) and facing right the bottom half (v 0.5
        ' to 1).
        If leftorient Then
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, -1.0!, -1, 0, 0)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 0, 1.0!, -1, 0, 1 / 2)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(0, 2, -1.0!, -1, 1, 0)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(0, 2, 1.0!, -1, 1, 1 / 2)
        Else
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, -1.0!, -1, 0, 1 / 2)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, -1.0!, -1, 1, 1 / 2)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(0, 0, 1.0!, -1, 0, 1)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(0, 2, 1.0!, -1, 1, 1)
        End If
    End Sub
    ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 14
        End Get
    End Property
    Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return False
    End Function
    ''' <summary>
    ''' The counter starts at 0 in the waiting phase. Each phase switch resets it to 0, and the
    ''' increment at the end of the same call makes it 1, so a firing phase sees counts 1 to
    ''' firerate. With firerate 30 and firefrequency 10, bullets spawn at counts 10, 20 and 30,
    ''' three per burst, and the call at 30 also ends the burst. A firefrequency of 0 makes Mod
    ''' throw DivideByZeroException.
    ''' </summary>
    Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        'if it's firing then fire
        If firing Then
            If internalcounter Mod firefrequency = 0 Then
                ' Bullets start at the centre of the 16 by 16 box, offset 8 in x and y, with a
                ' horizontal velocity of -3 or +3 depending on the facing.
                If leftorient Then
                    Q.Monsters.Add(New Bullet(mr.X + 8, mr.Y + 8, -3, 0, 0, 0, firetime))
                Else
                    Q.Monsters.Add(New Bullet(mr.X + 8, mr.Y + 8, +3, 0, 0, 0, firetime))
                End If
            End If
            If internalcounter >= firerate Then
                firing = False
                internalcounter = 0
            End If
        Else
            If internalcounter >= waittime Then
                firing = True
                internalcounter = 0
            End If
        End If

        internalcounter += 1
    End Sub
    ReadOnly Property Position() As Vector3 Implements IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0)
        End Get
    End Property
    ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property

    ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        Return False
    End Function
End Class

''' <summary>
''' Bobs up and down around its starting Y, kept in OY. IntersectsWith reports real contact, but
''' Harm ignores hits and Dead is always False.
''' </summary>
Public Class Atacant 'slowly going down
    Implements IMonster

    Private mr As RectangleF
    Private internalcounter As Integer 'held a count to repetitions
    Private goingdown As Boolean
    Private OY As Single
    Private speed As Single
    Private amplitude As Single

    Private Const MYWIDTH As Integer = 18
    Private Const MYHEIGHT As Integer = 18


    Sub New(ByVal X As Single, ByVal Y As Single, ByVal Spd As Single, ByVal Amp As Single)
        mr = New RectangleF(X, Y, MYWIDTH, MYHEIGHT)

        speed = Spd
        amplitude = Amp
        goingdown = True
        OY = Y
    End Sub

    Function Dead() As Boolean Implements IMonster.Dead
        Return False
    End Function

    Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' The frame index is (internalcounter >> 1) Mod 4, so each of four columns 0.25 wide shows
        ' for two Move calls. At internalcounter 5 the frame is 2, so u runs from 0.5 to 0.75.
        Dim left As Single = 0.25F * ((internalcounter >> 1) Mod 4)
        Dim right As Single = 0.25F * (((internalcounter >> 1) Mod 4) + 1)
        vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, left, 0)
        vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, left, 1.0F)
        vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, right, 0)
        vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, right, 1.0F)
    End Sub
    ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 10
        End Get
    End Property
    Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return R.IntersectsWith(mr)
    End Function
    ''' <summary>
    ''' Moves by speed on each call and reverses once its distance from OY reaches amplitude, so it
    ''' can overshoot by up to one step. With speed 2 and amplitude 5 it goes down to OY + 6, then
    ''' up to OY - 6, and then back again.
    ''' </summary>
    Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move

        If goingdown Then
            mr.Y += speed
            If mr.Y - OY >= amplitude Then
                goingdown = False
            End If
        Else
            mr.Y -= speed
            If OY - mr.Y >= amplitude Then
                goingdown = True
            End If
        End If
        internalcounter += 1
    End Sub
    ReadOnly Property Position() As Vector3 Implements IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0)
        End Get
    End Property
    ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property

    ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        Return False
    End Function
End Class

''' <summary>
''' Patrols between le and re, pauses at each end before walking back, and dies after one hit.
''' </summary>
Public Class DeepStep
    Implements IMonster

    Private mr As RectangleF
    Private internalcounter As Integer 'held a count to repetitions
    Private goingleft As Boolean
    Private intimeout As Boolean

    Private le As Single
    Private re As Single
    Private spd As Single
    Private hp As Integer

    Private Const MYWIDTH As Integer = 15
    Private Const MYHEIGHT As Integer = 15
    Private Const NUMFRAMES As Integer = 24
    ''' <summary>
    ''' Each pause is the reversing call plus the next 79 Move calls, which only count
    ''' internalcounter up from 1 until it reaches 80.
    ''' </summary>
    Private Const TIMEOUT As Integer = 24 * 3 + 8


    Sub New(ByVal L As Single, ByVal T As Single, ByVal LeftEnd As Single, ByVal RightEnd As Single, ByVal MovingLeft As Boolean, ByVal Speed As Single)
        mr = New RectangleF(L, T, MYWIDTH, MYHEIGHT)

        le = LeftEnd
        re = RightEnd

        goingleft = MovingLeft
        spd = Speed

        hp = 1

        ' Starting at NUMFRAMES - 1 makes the first moving call wrap the animation counter to 0.
        internalcounter = NUMFRAMES - 1
    End Sub
    ''' <summary>
    ''' Places the enemy on top of SourceRect at LeftOffset from its left edge, with its bottom 4
    ''' units above the surface (top is SourceRect.Top - 19 and height is 15), and patrols the full
    ''' width of SourceRect.
    ''' </summary>
    Sub New(ByVal SourceRect As RectangleF, ByVal LeftOffset As Single, ByVal MovingLeft As Boolean, ByVal Speed As Single)
        'assume that LeftOffset is the x-coordinate of it's top left hand corner
        mr = New RectangleF((SourceRect.Left) + LeftOffset, SourceRect.Top - 15 - 4, MYWIDTH, MYHEIGHT)

        le = SourceRect.Left
        re = SourceRect.Right

        goingleft = MovingLeft
        spd = Speed

        hp = 1

        internalcounter = NUMFRAMES - 1
    End Sub

    ''' <summary>
    ''' The pause and the animation share internalcounter. After a pause the counter stands at 80,
    ''' so the first moving call pushes it past 24 and it wraps to 0.
    ''' </summary>
    Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move

        If intimeout Then
            internalcounter += 1
            If internalcounter >= TIMEOUT Then
                intimeout = False
            End If
            Exit Sub
        End If

        If goingleft Then
            mr.Offset(-spd, 0)
            ' The direction flips on the call that reaches or passes an end, so the box can sit up
            ' to spd beyond le or re. The pause then starts with the new facing already set.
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
        If internalcounter >= 24 Then
            internalcounter = 0
        End If
    End Sub

    Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function
    Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function
    Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' internalcounter >> 2 gives frames 0 to 5 over the 24-count cycle, each held for four
        ' calls, across six columns 1/6 wide. Moving left uses the top half of the texture and
        ' moving right the bottom half.
        Dim whichframe As Integer = internalcounter >> 2

        If goingleft Then
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, whichframe / 6, 0)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, whichframe / 6, 1 / 2)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, (whichframe + 1) / 6, 0)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, (whichframe + 1) / 6, 1 / 2)
        Else
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, whichframe / 6, 1 / 2)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, whichframe / 6, 1)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, (whichframe + 1) / 6, 1 / 2)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, (whichframe + 1) / 6, 1)
        End If
    End Sub
    ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 8
        End Get
    End Property

    ReadOnly Property Position() As Vector3 Implements IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0)
        End Get
    End Property
    ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property

    ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    ''' <summary>
    ''' Every hit counts the same whatever the shot type or speed. With 1 hit point, the first hit
    ''' makes Dead return True. Each call queues a ShotHit sound event and returns True.
    ''' </summary>
    Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        hp -= 1
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True
    End Function
End Class
''' <summary>
''' Patrols between le and re like DeepStep, but turns without pausing and takes two hits.
''' </summary>
Public Class AcidStep
    Implements IMonster

    Private mr As RectangleF
    Private internalcounter As Integer 'held a count to repetitions
    Private goingleft As Boolean

    Private le As Single
    Private re As Single
    Private spd As Single
    Private hp As Integer

    Private Const MYWIDTH As Integer = 24
    Private Const MYHEIGHT As Integer = 25
    ''' <summary>
    ''' 32 counts give 8 animation frames of four calls each, because Draw uses internalcounter
    ''' &gt;&gt; 2 across eight columns 1/8 wide.
    ''' </summary>
    Private Const NUMFRAMES As Integer = 24 + 8

    Sub New(ByVal L As Integer, ByVal T As Integer, ByVal LeftEnd As Integer, ByVal RightEnd As Integer, ByVal MovingLeft As Boolean, ByVal Speed As Single, ByVal Pic As Bitmap)
        mr = New RectangleF(L, T, MYWIDTH, MYHEIGHT)

        le = LeftEnd
        re = RightEnd

        goingleft = MovingLeft
        spd = Speed

        hp = 2
        internalcounter = NUMFRAMES - 1
    End Sub
    ''' <summary>
    ''' Stands the enemy with its bottom flush on top of SourceRect at LeftOffset from its left
    ''' edge, and patrols the full width of SourceRect.
    ''' </summary>
    Sub New(ByVal SourceRect As RectangleF, ByVal LeftOffset As Integer, ByVal MovingLeft As Boolean, ByVal Speed As Single)
        'assume that LeftOffset is the x-coordinate of it's top left hand corner
        mr = New RectangleF(SourceRect.Left + LeftOffset, SourceRect.Top - MYHEIGHT, MYWIDTH, MYHEIGHT)

        le = SourceRect.Left
        re = SourceRect.Right

        goingleft = MovingLeft
        spd = Speed

        hp = 2
        internalcounter = NUMFRAMES - 1
    End Sub
    Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move

        If goingleft Then
            mr.Offset(-spd, 0)
            If mr.Left <= le Then
                goingleft = False
            End If
        Else

            mr.Offset(spd, 0)
            ' The direction reverses on the call that reaches or passes an edge, so the box may
            ' end up as much as spd beyond it before it turns back.
            If mr.Right >= re Then
                goingleft = True
            End If

        End If

        internalcounter += 1
        If internalcounter >= NUMFRAMES Then
            internalcounter = 0
        End If
    End Sub
    Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function

    Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function
    Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' At internalcounter 13 the frame is 3, so u runs from 0.375 to 0.5. Facing left uses v 0
        ' to 0.5 and facing right v 0.5 to 1, on a quad spanning -1 to 1 around its origin.
        Dim left As Single = (internalcounter >> 2) * (1.0F / 8)

        If goingleft Then
            vs(CI) = New CustomVertex.PositionColoredTextured(-1, -1, 0, -1, left + 0.0F, 0)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(-1, 1, 0, -1, left + 0.0F, 1.0F / 2)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(1, -1, 0, -1, left + 1.0F / 8, 0)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(1, 1, 0, -1, left + 1.0F / 8, 1.0F / 2)
        Else
            vs(CI) = New CustomVertex.PositionColoredTextured(-1, -1, 0, -1, left + 0.0F, 1.0F / 2)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(-1, 1, 0, -1, left + 0.0F, 1.0F)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(1, -1, 0, -1, left + 1.0F / 8, 1.0F / 2)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(1, 1, 0, -1, left + 1.0F / 8, 1.0F)
        End If

    End Sub
    ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property

    ''' <summary>
    ''' Adding 12 to both coordinates gives roughly the centre of the 24 by 25 box, which matches
    ''' the quad Draw centres on its origin.
    ''' </summary>
    ReadOnly Property Position() As Vector3 Implements IMonster.Position
        Get
            Return New Vector3(mr.X + 12, mr.Y + 12, 0)
        End Get
    End Property
    ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 1
        End Get
    End Property
    ReadOnly Property Rect() As RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    ''' <summary>
    ''' With 2 hit points, the second Harm call makes Dead return True. Each hit queues a ShotHit
    ''' sound event and returns True.
    ''' </summary>
    Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        hp -= 1
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True
    End Function
End Class


End Namespace
