' Defines four enemy types behind IMonster: each advances one tick per Move call, exposes a
' RectangleF for collision tests, and on Draw writes four textured vertices into the caller's
' array starting at index CI. Each keeps a hit-point count that Harm lowers and Dead checks for
' zero or below, plus an internalcounter that picks the animation frame and, in Vokat and
' WallStep, also times pauses. DarkStep and SilverStep patrol between fixed left and right ends.
' Vokat patrols but stands still after each turn. WallStep walks sideways until it touches level
' geometry from the LevelSuite, then shuttles up and down that obstacle and adds Rubberet monsters
' to the level.
Imports Microsoft.DirectX.Direct3D

Namespace Project3
''' <summary>
''' Patrolling monster with 3 hit points; after a counted hit it ignores further hits and blinks for
''' NUMFRAMES Move calls.
''' </summary>
Public Class DarkStep
    Implements IMonster
    Private mr As RectangleF
    Dim internalcounter As Integer
    Dim goingleft As Boolean
    ''' <summary>
    ''' Invulnerability ticks left: Harm sets it to NUMFRAMES, Move counts it down to 0, and Draw
    ''' hides the sprite while it is odd.
    ''' </summary>
    Dim invulnerary As Integer
    ''' <summary>
    ''' le and re are the x bounds of the patrol, and spd is the distance moved on each Move call.
    ''' </summary>
    Private le, re, spd As Single
    Dim hp As Integer
    Const MYWIDTH As Integer = 24
    Const MYHEIGHT As Integer = 25
    ''' <summary>
    ''' One animation cycle is 32 ticks, shown as 8 frames of 4 ticks each.
    ''' </summary>
    Const NUMFRAMES As Integer = 32

    ''' <summary>
    ''' L and T give the top-left corner. internalcounter starts at 31 so that the first Move wraps
    ''' it to 0 and the animation begins at frame 0.
    ''' </summary>
    Public Sub New(ByVal L As Integer, ByVal T As Integer, ByVal LeftEnd As Integer, ByVal RightEnd As Integer, ByVal MovingLeft As Boolean, ByVal Speed As Single, ByVal Pic As Bitmap)

        mr = New RectangleF(L, T, MYWIDTH, MYHEIGHT)
        le = LeftEnd
        re = RightEnd
        goingleft = MovingLeft
        spd = Speed
        hp = 3
        internalcounter = 31
    End Sub
    ''' <summary>
    ''' Stands the monster on top of SourceRect and patrols its full width. For example, a platform
    ''' with Left 100 and Top 200 and LeftOffset 10 gives the rect (110, 175, 24, 25), whose bottom
    ''' edge sits on the platform.
    ''' </summary>
    Public Sub New(ByVal SourceRect As RectangleF, ByVal LeftOffset As Integer, ByVal MovingLeft As Boolean, ByVal Speed As Single)
        mr = New RectangleF(SourceRect.Left + LeftOffset, SourceRect.Top - MYHEIGHT, MYWIDTH, MYHEIGHT)
        le = SourceRect.Left
        re = SourceRect.Right
        goingleft = MovingLeft
        spd = Speed
        hp = 3
        internalcounter = 31
    End Sub
    ''' <summary>
    ''' Turns only after an edge has crossed a bound, so it can overshoot by up to spd. With le =
    ''' 100, Left = 102 and spd = 3, it steps to Left 99, flips, and steps back to 102 on the next
    ''' call.
    ''' </summary>
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move

        If goingleft Then
            mr.Offset(-spd, 0)
            If mr.Left <= le Then goingleft = False
        Else
            mr.Offset(spd, 0)
            If mr.Right >= re Then goingleft = True
        End If

        internalcounter += 1
        ' Keeps the counter in 0..31 so that Draw's frame index stays in range.
        If internalcounter >= NUMFRAMES Then internalcounter = 0
        If invulnerary > 0 Then invulnerary -= 1


    End Sub
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return (hp <= 0)
    End Function
    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function
    ''' <summary>
    ''' Picks a texture column from internalcounter and a row half from the facing direction. The
    ''' caller's array must have room at CI through CI + 3. A colour of -1 is all bits set in ARGB,
    ''' which is opaque white.
    ''' </summary>
    Public Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw

        Dim nx As Single

        ' Shifting right by 2 gives frames 0..7, and each frame is 1/8 of the texture width. For
        ' example, counter 13 gives 13 >> 2 = 3, so u runs from 0.375 to 0.5.
        nx = (internalcounter >> 2) * (4 / NUMFRAMES)

        ' Invulnerary drops by 1 on each Move, so during the 32 ticks after a hit the sprite shows
        ' on even ticks and hides on odd ones, which makes it blink.
        If invulnerary Mod 2 = 0 Then
            If goingleft Then
                ' When moving left, the frame comes from the top half of the texture (v 0 to 1/2).
                ' When moving right, it comes from the bottom half.
                vs(CI) = New CustomVertex.PositionColoredTextured( _
                    -1, -1, 0, -1, nx, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured( _
                    -1, 1, 0, -1, nx, 1 / 2)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured( _
                    1, -1, 0, -1, nx + (1 / 8), 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured( _
                    1, 1, 0, -1, nx + (1 / 8), 1 / 2)
            Else
                vs(CI) = New CustomVertex.PositionColoredTextured( _
                    -1, -1, 0, -1, nx, 1 / 2)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured( _
                    -1, 1, 0, -1, nx, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured( _
                    1, -1, 0, -1, nx + (1 / 8), 1 / 2)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured( _
                    1, 1, 0, -1, nx + (1 / 8), 1)
            End If
        Else
            ' All four positions collapse to the origin, so the quad has no area and nothing is
            ' visible on this tick.
            vs(CI) = New CustomVertex.PositionColoredTextured( _
                0, 0, 0, -1, nx, 1 / 2)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured( _
                0, 0, 0, -1, nx, 1)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured( _
                0, 0, 0, -1, nx + (1 / 8), 1 / 2)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured( _
                0, 0, 0, -1, nx + (1 / 8), 1)
        End If
    End Sub
    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property
    ''' <summary>
    ''' Reports the centre of the rect. Integer division rounds both halves down to 12, so for a
    ''' rect at (110, 175) the result is (122, 187).
    ''' </summary>
    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X + MYWIDTH \ 2, mr.Y + MYHEIGHT \ 2, 0)
        End Get
    End Property
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 87
        End Get
    End Property
    Public ReadOnly Property Rect() As RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property
    ''' <summary>
    ''' A hit counts only when invulnerary is 0. A counted hit starts a 32-tick immunity, and the
    ''' return value tells the caller whether it counted. Killing it from full health takes 3
    ''' counted hits, each at least 32 Move calls apart.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        If invulnerary = 0 Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            invulnerary = NUMFRAMES
            Return True
        End If
        Return False
    End Function

End Class
''' <summary>
''' Patrolling monster with 6 hit points and no immunity. Each hit points it in a new direction and
''' doubles its speed until it next reaches a patrol end.
''' </summary>
Public Class SilverStep
    Implements IMonster
    Private mr As RectangleF
    Dim internalcounter As Integer
    Dim goingleft As Boolean
    ''' <summary>
    ''' Set by Harm and cleared whenever Move turns the monster at le or re.
    ''' </summary>
    Dim speedup As Boolean
    Private le, re, spd As Single
    Dim hp As Integer
    Const MYWIDTH As Integer = 24
    Const MYHEIGHT As Integer = 25
    Const NUMFRAMES As Integer = 32
    Public Sub New(ByVal L As Integer, ByVal T As Integer, ByVal LeftEnd As Integer, ByVal RightEnd As Integer, ByVal MovingLeft As Boolean, ByVal Speed As Single, ByVal Pic As Bitmap)

        mr = New RectangleF(L, T, MYWIDTH, MYHEIGHT)
        le = LeftEnd
        re = RightEnd
        goingleft = MovingLeft
        spd = Speed
        hp = 6
        internalcounter = 31
    End Sub
    Public Sub New(ByVal SourceRect As RectangleF, ByVal LeftOffset As Integer, ByVal MovingLeft As Boolean, ByVal Speed As Single)
        mr = New RectangleF(SourceRect.Left + LeftOffset, SourceRect.Top - MYHEIGHT, MYWIDTH, MYHEIGHT)
        le = SourceRect.Left
        re = SourceRect.Right
        goingleft = MovingLeft
        spd = Speed
        hp = 6
        internalcounter = 31
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return (hp <= 0)
    End Function
    ''' <summary>
    ''' Uses the same 8-frame, half-texture layout as DarkStep, but with positions from 0 to 2 and
    ''' no blinking.
    ''' </summary>
    Public Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw

        Dim nx As Single
        nx = (internalcounter >> 2) * (4 / NUMFRAMES)

        If goingleft Then
            vs(CI) = New CustomVertex.PositionColoredTextured( _
                0, 0, 0, -1, nx, 0)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured( _
                0, 2, 0, -1, nx, 1 / 2)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured( _
                2, 0, 0, -1, nx + (1 / 8), 0)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured( _
                2, 2, 0, -1, nx + (1 / 8), 1 / 2)
        Else
            vs(CI) = New CustomVertex.PositionColoredTextured( _
                0, 0, 0, -1, nx, 1 / 2)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured( _
                0, 2, 0, -1, nx, 1)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured( _
                2, 0, 0, -1, nx + (1 / 8), 1 / 2)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured( _
                2, 2, 0, -1, nx + (1 / 8), 1)
        End If
    End Sub
    ''' <summary>
    ''' Every call costs 1 hp and returns True. A positive ISpd sends the monster left, a negative
    ''' one sends it right, and zero reverses its current direction.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        hp -= 1
        speedup = True
        If ISpd > 0 Then
            goingleft = True
        ElseIf ISpd < 0 Then
            goingleft = False
        Else
            goingleft = Not goingleft
        End If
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
            Return 94
        End Get
    End Property
    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        Dim MOVSPD As Single

        If speedup Then
            ' Doubled speed, so with spd = 1.5 it moves 3 units per call until the next turn.
            MOVSPD = spd + spd
        Else
            MOVSPD = spd
        End If

        If goingleft Then
            mr.Offset(-MOVSPD, 0)
            If mr.Left <= le Then
                goingleft = False
                speedup = False
            End If
        Else
            mr.Offset(MOVSPD, 0)
            If mr.Right >= re Then
                goingleft = True
                speedup = False
            End If
        End If

        internalcounter += 1
        If internalcounter >= NUMFRAMES Then internalcounter = 0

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
''' <summary>
''' Patrolling monster with 5 hit points that stands still for a while after each turn at a patrol
''' end.
''' </summary>
Public Class Vokat
    Implements IMonster
    Private mr As RectangleF
    Dim internalcounter As Integer
    Dim goingleft As Boolean
    ''' <summary>
    ''' While True, Move only counts ticks and leaves the rect where it is. internalcounter serves
    ''' as the pause timer during this time.
    ''' </summary>
    Dim intimeout As Boolean
    Private le, re, spd As Single
    Dim hp As Integer
    Const MYWIDTH As Integer = 15
    Const MYHEIGHT As Integer = 41
    Const NUMFRAMES As Integer = 24
    ''' <summary>
    ''' Length of the pause in counter ticks; Move clears intimeout once internalcounter reaches
    ''' this value.
    ''' </summary>
    Const TIMEOUT As Integer = 80
    Public Sub New(ByVal L As Single, ByVal T As Single, ByVal LeftEnd As Single, ByVal RightEnd As Single, ByVal MovingLeft As Boolean, ByVal Speed As Single)
        mr = New RectangleF(L, T, MYWIDTH, MYHEIGHT)
        le = LeftEnd
        re = RightEnd
        goingleft = MovingLeft
        spd = Speed
        hp = 5
        internalcounter = 23
    End Sub
    Public Sub New(ByVal SourceRect As RectangleF, ByVal LeftOffset As Single, ByVal MovingLeft As Boolean, ByVal Speed As Single)
        ' Stands on SourceRect with a 4-unit gap. A platform with Top 200 gives Top = 200 - 41 - 4
        ' = 155, so the bottom edge is at 196.
        mr = New RectangleF(SourceRect.Left + LeftOffset, SourceRect.Top - MYHEIGHT - 4, MYWIDTH, MYHEIGHT)
        le = SourceRect.Left
        re = SourceRect.Right
        goingleft = MovingLeft
        spd = Speed
        hp = 5
        internalcounter = 23
    End Sub
    ''' <summary>
    ''' Trace of a turn: the counter is reset to 0, then incremented to 1 in the same call. The
    ''' pause then counts 2 through 80 and ends when the counter reaches 80. That makes 79 calls
    ''' standing still, after which it walks back the other way.
    ''' </summary>
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move

        If intimeout Then

            internalcounter += 1
            If internalcounter >= TIMEOUT Then intimeout = False

        Else
            If goingleft Then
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

            ' The wrap to 0..23 happens only in the walking branch. When the pause ends at 80, the
            ' next walking call wraps the counter back to 0.
            internalcounter += 1
            If internalcounter >= NUMFRAMES Then internalcounter = 0

        End If


    End Sub
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return (hp <= 0)
    End Function
    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function
    Public Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Dim nx As Integer
        ' While walking, the counter is 0..23, so nx is 0..5. That gives six columns, each 1/6 of
        ' the texture width, with the top half used when facing left and the bottom half when
        ' facing right.
        nx = internalcounter >> 2
        If goingleft Then

            vs(CI) = New CustomVertex.PositionColoredTextured( _
                0, 0, _
                0, -1, nx / 6, 0)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured( _
                0, 2, _
                0, -1, nx / 6, 1 / 2)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured( _
                2, 0, _
                0, -1, (nx + 1) / 6, 0)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured( _
                2, 2, _
                0, -1, (nx + 1) / 6, 1 / 2)

        Else
            vs(CI) = New CustomVertex.PositionColoredTextured( _
                0, 0, _
                0, -1, nx / 6, 1 / 2)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured( _
                0, 2, _
                0, -1, nx / 6, 1)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured( _
                2, 0, _
                0, -1, (nx + 1) / 6, 1 / 2)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured( _
                2, 2, _
                0, -1, (nx + 1) / 6, 1)

        End If
    End Sub
    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 38
        End Get
    End Property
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
    Public ReadOnly Property Rect() As RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property
    ''' <summary>
    ''' An Aquabullet removes 10 hp, more than the starting 5, so one kills it outright. Any other
    ''' shot removes 1. Every hit plays ShotHit and returns True.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        If BY = ShotTypes.Aquabullet Then
            hp -= 10
            Q.SonicEvents.Add(SonicEventType.ShotHit)
        Else
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
        End If
        Return True
    End Function
End Class
''' <summary>
''' One-hit monster that walks horizontally until it touches level geometry, then moves up and down
''' along that obstacle, pausing at each end.
''' </summary>
Public Class WallStep
    Implements IMonster
    Private mr As RectangleF
    ''' <summary>
    ''' engaged becomes True on the first contact and never goes back to False. goingup starts
    ''' False, so the first vertical move is downward.
    ''' </summary>
    Dim goingleft, goingup, engaged As Boolean
    Private spd As Single
    Dim hp As Integer
    ''' <summary>
    ''' ue and de are the top and bottom of the obstacle the monster attached to, used as its
    ''' vertical bounds.
    ''' </summary>
    Dim ue, de As Single
    Dim internalcounter As Integer
    Dim intimeout As Boolean
    Const MYWIDTH As Single = 12
    Const MYHEIGHT As Single = 15
    Const NUMFRAMES As Integer = 24
    Const TIMEOUT As Integer = 80
    ''' <summary>
    ''' Xo and Yo give the top-left corner. The counter starts at 0 and stays there until the
    ''' monster engages, because only the engaged branch advances it.
    ''' </summary>
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Goleft As Boolean, ByVal Sp As Single)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        goingleft = Goleft
        spd = Sp
        hp = 1
        internalcounter = 0
    End Sub
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return (hp <= 0)
    End Function
    Public Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Dim nx As Integer
        ' Reducing the counter modulo 24 first keeps nx in 0..5 even when the counter runs into
        ' the hundreds. For example, counter 30 gives 6 >> 2 = 1, so u runs from 1/6 to 2/6.
        nx = (internalcounter Mod NUMFRAMES) >> 2
        If goingleft Then
            If goingup Then
                vs(CI) = New CustomVertex.PositionColoredTextured( _
                    0, 0, _
                    0, -1, nx / 6, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured( _
                    0, 2, _
                    0, -1, nx / 6, 1 / 2)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured( _
                    2, 0, _
                    0, -1, (nx + 1) / 6, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured( _
                    2, 2, _
                    0, -1, (nx + 1) / 6, 1 / 2)
            Else
                vs(CI) = New CustomVertex.PositionColoredTextured( _
                    0, 0, _
                    0, -1, nx / 6, 1 / 2)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured( _
                    0, 2, _
                    0, -1, nx / 6, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured( _
                    2, 0, _
                    0, -1, (nx + 1) / 6, 1 / 2)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured( _
                    2, 2, _
                    0, -1, (nx + 1) / 6, 1)
            End If
        Else
            ' For the right-facing case, the left and right u values are swapped, which mirrors
            ' the same frames horizontally. goingup still selects the top half of the texture and
            ' going down selects the bottom half.
            If goingup Then
                vs(CI) = New CustomVertex.PositionColoredTextured( _
                    0, 0, _
                    0, -1, (nx + 1) / 6, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured( _
                    0, 2, _
                    0, -1, (nx + 1) / 6, 1 / 2)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured( _
                    2, 0, _
                    0, -1, nx / 6, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured( _
                    2, 2, _
                    0, -1, nx / 6, 1 / 2)
            Else
                vs(CI) = New CustomVertex.PositionColoredTextured( _
                    0, 0, _
                    0, -1, (nx + 1) / 6, 1 / 2)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured( _
                    0, 2, _
                    0, -1, (nx + 1) / 6, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured( _
                    2, 0, _
                    0, -1, nx / 6, 1 / 2)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured( _
                    2, 2, _
                    0, -1, nx / 6, 1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Starting hp is 1, so the first hit kills it.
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
            Return 60
        End Get
    End Property
    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function
    ''' <summary>
    ''' Before it engages, the monster moves sideways and checks for contact. After it engages, it
    ''' moves vertically and may spawn Rubberets.
    ''' </summary>
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        If engaged Then

            If intimeout Then

                internalcounter += 1
                If internalcounter >= TIMEOUT Then intimeout = False

            Else
                If goingup Then
                    mr.Offset(0, -spd)
                    ' Turns once the rect has moved past the obstacle's top or bottom edge, then
                    ' starts a TIMEOUT pause. The pause lasts 79 calls, the same as Vokat's.
                    If mr.Top < ue Then
                        goingup = False
                        intimeout = True
                        internalcounter = 0
                    End If
                Else
                    mr.Offset(0, spd)
                    If mr.Bottom > de Then
                        goingup = True
                        intimeout = True
                        internalcounter = 0
                    End If
                End If

                internalcounter += 1

                ' A Rubberet is spawned at the top-left corner when the counter, modulo 240,
                ' equals 90. Each turn resets the counter, so this requires at least 89 vertical
                ' steps without a turn.
                If (internalcounter Mod 240) = 90 Then
                    If goingleft Then
                        Q.Monsters.Add(New Rubberet(mr.X, mr.Y, 3, 4, 0, -1 / 8, TIMEOUT))
                    Else
                        Q.Monsters.Add(New Rubberet(mr.X, mr.Y, 3, 4, 0, -1 / 8, TIMEOUT))
                    End If
                End If

            End If
        Else
            If goingleft Then
                mr.Offset(-spd, 0)
                ' Four lists are checked in order: Walls, Extrawalls, Groundwalls, then Crates. On
                ' any overlap the rect snaps flush to the obstacle's right side and takes its
                ' vertical bounds. If several obstacles overlap, the last one checked decides ue
                ' and de.
                For Each TWall As RectangleF In Q.Walls
                    If mr.IntersectsWith(TWall) Then
                        ue = TWall.Top
                        de = TWall.Bottom
                        ' Moves the left edge onto the obstacle's right edge. For example, Left 98
                        ' against an obstacle whose Right is 100 shifts the rect by +2.
                        mr.Offset(TWall.Right - mr.Left, 0)
                        engaged = True
                    End If
                Next TWall
                For Each TWall As RectangleF In Q.Extrawalls
                    If mr.IntersectsWith(TWall) Then
                        ue = TWall.Top
                        de = TWall.Bottom
                        mr.Offset(TWall.Right - mr.Left, 0)
                        engaged = True
                    End If
                Next TWall
                For Each TWall As RectangleF In Q.Groundwalls
                    If mr.IntersectsWith(TWall) Then
                        ue = TWall.Top
                        de = TWall.Bottom
                        mr.Offset(TWall.Right - mr.Left, 0)
                        engaged = True
                    End If
                Next TWall
                For Each TWall As RectangleF In Q.Crates
                    If mr.IntersectsWith(TWall) Then
                        ue = TWall.Top
                        de = TWall.Bottom
                        mr.Offset(TWall.Right - mr.Left, 0)
                        engaged = True
                    End If
                Next TWall
            Else
                mr.Offset(spd, 0)
                ' Same checks while moving right, but the rect's right edge snaps back onto the
                ' obstacle's left edge.
                For Each TWall As RectangleF In Q.Walls
                    If mr.IntersectsWith(TWall) Then
                        ue = TWall.Top
                        de = TWall.Bottom
                        mr.Offset(TWall.Left - mr.Right, 0)
                        engaged = True
                    End If
                Next TWall
                For Each TWall As RectangleF In Q.Extrawalls
                    If mr.IntersectsWith(TWall) Then
                        ue = TWall.Top
                        de = TWall.Bottom
                        mr.Offset(TWall.Left - mr.Right, 0)
                        engaged = True
                    End If
                Next TWall
                For Each TWall As RectangleF In Q.Groundwalls
                    If mr.IntersectsWith(TWall) Then
                        ue = TWall.Top
                        de = TWall.Bottom
                        mr.Offset(TWall.Left - mr.Right, 0)
                        engaged = True
                    End If
                Next TWall
                For Each TWall As RectangleF In Q.Crates
                    If mr.IntersectsWith(TWall) Then
                        ue = TWall.Top
                        de = TWall.Bottom
                        mr.Offset(TWall.Left - mr.Right, 0)
                        engaged = True
                    End If
                Next TWall
            End If

        End If

    End Sub
    ''' <summary>
    ''' Reports the top-left corner of the rect. DarkStep reports its centre instead.
    ''' </summary>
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
End Namespace
