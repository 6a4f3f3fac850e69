' Defines three enemies behind the IMonster interface. Each keeps its collision box in a
' RectangleF that Position, Rect and IntersectsWith report, and a state that Move advances once
' per call. Move receives the player's rectangle R and the LevelSuite Q, and the state machines in
' Upsilon and Gobblet react to where R sits relative to the box. Draw writes one 2-by-2 textured
' quad into four consecutive entries of a shared vertex array starting at CI, and picks texture
' coordinates from the animation counter and state. Harm is where hit points drop and sound events
' are queued on Q.SonicEvents, and Dead reads those hit points, plus position for Gobblet.
Option Strict On
Option Explicit On
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Namespace Project3
''' <summary>
''' Runs once through Perched, Descending, Swooping and Flying, and no branch returns to an earlier
''' state, so each instance swoops only once.
''' </summary>
Public Class Upsilon
    Implements IMonster

    ''' <summary>
    ''' Collision box and position source. PERCHWIDTH and FLYWIDTH are both 32, so setting the width
    ''' on waking leaves it unchanged.
    ''' </summary>
    Private mr As RectangleF
    Private state As BatStates
    Private hp As Integer
    ''' <summary>
    ''' Animation tick. It stays 0 while perched and is wrapped back to 0 at the end of Move once it
    ''' reaches 6.
    ''' </summary>
    Private internalcounter As Integer
    Private outctr As Integer
    Private goingleft As Boolean
    ''' <summary>
    ''' Vertical distance below the bat's bottom edge within which the player's top must be for the
    ''' descent to turn into a swoop.
    ''' </summary>
    Private swoopheight As Single
    Const PERCHWIDTH As Integer = 32
    Const FLYWIDTH As Integer = 32
    Const FLYHEIGHT As Integer = 32
    ''' <summary>
    ''' Horizontal margin added to each side of the box when testing whether the player is close
    ''' enough to wake the bat.
    ''' </summary>
    Const ATKRANGE As Integer = 200
    Private Enum BatStates
        Perched
        Descending
        Swooping
        Flying
    End Enum
    Sub New(ByVal Xo As Single, ByVal Yo As Single)
        MyBase.New()
        mr = New RectangleF(Xo, Yo, FLYWIDTH, FLYHEIGHT)
        state = BatStates.Perched
        swoopheight = 128
        hp = 1
    End Sub

    'Interface functions

    Public Function Dead() As Boolean Implements Project3.IMonster.Dead
        ' One hit is enough, since hp starts at 1 and every Harm call subtracts 1.
        Return hp <= 0 OrElse outctr >= 20
    End Function

    Public Sub Draw(ByRef vs() As Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements Project3.IMonster.Draw
        Dim Mini As Single = 1
        ' Integer division binds tighter than Mod, so this is (internalcounter \ 2) Mod 4. With
        ' the counter kept in 0..5, the frames run 0,0,1,1,2,2, each choosing a quarter-width
        ' column of the texture.
        Dim Frame As Integer = internalcounter \ 2 Mod 4
        ' Colour -1 has every bit set, which is opaque white, so the texture is drawn unmodulated.
        ' The quad is built at the origin spanning 0..2 on both axes.
        vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.25F * Frame, 0)
        vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * Mini, 0, -1, 0.25F * Frame, 1)
        vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * Mini, 0, 0, -1, 0.25F * (Frame + 1), 0)
        vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * Mini, 2 * Mini, 0, -1, 0.25F * (Frame + 1), 1)
    End Sub

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements Project3.IMonster.Harm
        ' Every shot type does one point of damage, and the result is always True.
        hp -= 1
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True
    End Function

    Public ReadOnly Property Height() As Single Implements Project3.IMonster.Height
        Get
            Return FLYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements Project3.IMonster.ID
        Get
            Return 76
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements Project3.IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As Project3.LevelSuite) Implements Project3.IMonster.Move
        Select Case state
            Case BatStates.Perched
                ' Tests horizontal overlap with the box widened by ATKRANGE on both sides and
                ' ignores height. Example: a box from 500 to 532 wakes when R.Right >= 300 and
                ' R.Left <= 732.
                If R.Right >= mr.Left - ATKRANGE AndAlso R.Left <= mr.Right + ATKRANGE Then
                    goingleft = True
                    state = BatStates.Descending
                    mr.Width = FLYWIDTH
                    internalcounter += 1
                End If
            Case BatStates.Descending
                goingleft = True
                mr.Y += 8
                ' Sinks 8 per tick until the player's top is less than swoopheight below the bat's
                ' bottom. If the player is already above that line, the swoop starts after a
                ' single step.
                If R.Top < mr.Bottom + swoopheight Then
                    state = BatStates.Swooping
                    ' swoopvx is not set here, so it keeps its field value, which is zero on the
                    ' first swoop.
                    swoopvy = 3
                End If
                internalcounter += 1
            Case BatStates.Swooping
                ' swoopcounter reaches 2 every 8 ticks. Each time, the sideways speed grows by 0.5
                ' and the downward speed falls by 0.25. Starting from swoopvy = 3, that takes 12
                ' steps (96 ticks) and leaves swoopvx at -6 when Flying takes over.
                swoopcounter += 0.25F
                If swoopcounter >= 2 Then
                    swoopcounter = 0
                    If goingleft Then
                        swoopvx -= 0.5F
                    Else
                        swoopvx += 0.5F
                    End If
                    swoopvy -= 0.25F
                    If swoopvy <= 0 Then state = BatStates.Flying
                End If
                mr.Offset(swoopvx, swoopvy)
                internalcounter += 1
            Case BatStates.Flying
                ' Both waking branches set goingleft True, so here the bat moves left at 3 per
                ' tick.
                If goingleft Then
                    mr.Offset(-3, 0)
                Else
                    mr.Offset(3, 0)
                End If
                internalcounter += 1
        End Select
        If internalcounter >= 6 Then internalcounter = 0
    End Sub

    ''' <summary>
    ''' Swoop timing and velocity, read and written only in the Swooping branch of Move.
    ''' </summary>
    Private swoopcounter As Single
    Private swoopvx As Single
    Private swoopvy As Single

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements Project3.IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements Project3.IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements Project3.IMonster.Width
        Get
            Return FLYWIDTH
        End Get
    End Property
End Class

''' <summary>
''' Waits until the player is near horizontally, flies toward them, arcs upward, then falls onto
''' level geometry. After resting, it climbs back to its spawn height and waits again.
''' </summary>
Public Class Gobblet
    Implements IMonster
    Private mr As RectangleF
    Private goingleft As Boolean
    Private flyspeed As Single
    Private state As GobbletStates
    Private internalcounter As Integer
    ''' <summary>
    ''' Spawn Y. Rising ends once the box is at or above it.
    ''' </summary>
    Private oy As Single
    Private hp As Integer
    Public Enum GobbletStates
        Waiting = 0
        Flying = 1
        Soar = 2
        Dropping = 3
        Dropped = 4
        Rising = 5
    End Enum
    ''' <summary>
    ''' Soar-phase velocity. It is set when Soar begins and stepped by 1 on each tick.
    ''' </summary>
    Private sorx As Single
    Private sory As Single
    Const NEARRANGE As Single = 320
    Const ATKRANGE As Single = 60
    Const SOARSPEED As Single = 11
    Const MYHEIGHT As Single = 16
    Const MYWIDTH As Single = 25
    Sub New(ByVal X As Single, ByVal Y As Single, ByVal Spd As Single)
        MyBase.New()
        mr = New RectangleF(X, Y, MYWIDTH, MYHEIGHT)
        hp = 4
        flyspeed = Spd
        state = GobbletStates.Waiting
        oy = Y
    End Sub
    Function Dead() As Boolean Implements IMonster.Dead
        ' A Y beyond 700 also counts as dead, which covers falling past all geometry without
        ' landing.
        Return hp <= 0 OrElse mr.Y > 700
    End Function

    Sub Draw(ByRef vs() As Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' Dropping and Dropped cycle four frames, each 0.2 of the texture wide. Other states use
        ' the fixed fifth column from 0.8 to 1. Facing left uses the top half of the texture and
        ' facing right the bottom half.
        Dim Fr As Integer = internalcounter Mod 4
        If goingleft Then
            If state = GobbletStates.Dropped OrElse state = GobbletStates.Dropping Then
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, Fr * 0.2F, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, Fr * 0.2F, 0.5F)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, (Fr + 1) * 0.2F, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, (Fr + 1) * 0.2F, 0.5F)
            Else
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.8F, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.8F, 0.5F)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 0.5F)
            End If
        Else
            If state = GobbletStates.Dropped OrElse state = GobbletStates.Dropping Then
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, Fr * 0.2F, 0.5F)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, Fr * 0.2F, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, (Fr + 1) * 0.2F, 0.5F)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, (Fr + 1) * 0.2F, 1)
            Else
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.8F, 0.5F)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.8F, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0.5F)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
            End If
        End If
    End Sub

    Public ReadOnly Property Height() As Single Implements Project3.IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements Project3.IMonster.ID
        Get
            Return 15
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements Project3.IMonster.IntersectsWith
        Return R.IntersectsWith(mr)
    End Function

    Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As Project3.LevelSuite) Implements Project3.IMonster.Move
        ' Positive when the Gobblet's left edge is to the right of the player's, which is how
        ' Waiting chooses goingleft.
        Dim diffX As Single = mr.X - R.X
        ' Fall and rise speed, twice the horizontal flight speed. Being local, it is recomputed on
        ' every call.
        Dim monvy As Single = flyspeed + flyspeed
        ' Counts in every state. The wait in Dropped relies on it being reset to 0 on landing.
        internalcounter += 1
        If state = GobbletStates.Waiting Then
            ' Wakes when the absolute value of diffX is under 320. Example: a Gobblet at 500 with
            ' the player at 200 gives diffX 300, so it flies left.
            If diffX < NEARRANGE AndAlso -diffX < NEARRANGE Then
                state = GobbletStates.Flying
                goingleft = (diffX > 0)
            End If
        ElseIf state = GobbletStates.Flying Then
            If goingleft Then
                mr.X -= flyspeed
                ' diffX < ATKRANGE still holds after passing the player, so overshooting also
                ' starts the soar.
                If diffX < ATKRANGE Then
                    state = GobbletStates.Soar
                    sorx = -SOARSPEED
                    sory = 0
                End If
            Else
                mr.X += flyspeed
                If -diffX < ATKRANGE Then
                    state = GobbletStates.Soar
                    sorx = SOARSPEED
                    sory = 0
                End If
            End If
        ElseIf state = GobbletStates.Soar Then
            If goingleft Then
                ' Going left, sorx climbs from -11 to 0 while sory falls to -11 over 11 ticks.
                ' That moves the box 55 left and 66 up in a slowing arc before Dropping.
                sorx += 1 : sory -= 1 : mr.X += sorx : mr.Y += sory
            Else
                sorx -= 1 : sory -= 1 : mr.X += sorx : mr.Y += sory
            End If
            If sory <= -SOARSPEED Then state = GobbletStates.Dropping
        ElseIf state = GobbletStates.Dropping Then
            ' Each list below snaps the bottom edge to the top of whatever the box touches. A
            ' later match in the same call overrides an earlier one.
            mr.Y += monvy
            'Drop area
            For Each R2 As RectangleF In Q.Platforms
                ' A platform only catches the Gobblet if its bottom crossed the platform top
                ' during this step, so it can pass up through platforms. The other lists use plain
                ' intersection.
                If mr.Bottom >= R2.Top AndAlso mr.Bottom - monvy <= R2.Top Then
                    If mr.Left < R2.Right AndAlso mr.Right > R2.Left Then
                        state = GobbletStates.Dropped
                        monvy = 0
                        internalcounter = 0
                        mr.Offset(0, R2.Top - mr.Bottom)
                    End If
                End If
            Next
            For Each W As RectangleF In Q.Walls
                If mr.IntersectsWith(W) Then
                    state = GobbletStates.Dropped
                    monvy = 0
                    internalcounter = 0
                    mr.Offset(0, W.Top - mr.Bottom)
                End If
            Next
            For Each W As RectangleF In Q.Extrawalls
                If mr.IntersectsWith(W) Then
                    state = GobbletStates.Dropped
                    monvy = 0
                    internalcounter = 0
                    mr.Offset(0, W.Top - mr.Bottom)
                End If
            Next
            For Each GW As RectangleF In Q.Groundwalls
                If mr.IntersectsWith(GW) Then
                    state = GobbletStates.Dropped
                    monvy = 0
                    internalcounter = 0
                    mr.Offset(0, GW.Top - mr.Bottom)
                End If
            Next
            For Each EB As RectangleF In Q.EyeBeams
                If mr.IntersectsWith(EB) Then
                    state = GobbletStates.Dropped
                    monvy = 0
                    internalcounter = 0
                    mr.Offset(0, EB.Top - mr.Bottom)
                End If
            Next
            For Each CS As RectangleF In Q.CrossStays
                If mr.IntersectsWith(CS) Then
                    state = GobbletStates.Dropped
                    monvy = 0
                    internalcounter = 0
                    mr.Offset(0, CS.Top - mr.Bottom)
                End If
            Next
            For Each C As RectangleF In Q.Crates
                If mr.IntersectsWith(C) Then
                    state = GobbletStates.Dropped
                    monvy = 0
                    internalcounter = 0
                    mr.Offset(0, C.Top - mr.Bottom)
                End If
            Next
            For Each G As RectangleF In Q.Glasses
                If mr.IntersectsWith(G) Then
                    state = GobbletStates.Dropped
                    monvy = 0
                    internalcounter = 0
                    mr.Offset(0, G.Top - mr.Bottom)
                End If
            Next
        ElseIf state = GobbletStates.Dropped Then
            ' internalcounter was zeroed on landing, so this waits 160 calls before rising.
            If internalcounter >= 160 Then state = GobbletStates.Rising
        ElseIf state = GobbletStates.Rising Then
            ' Climbs 2*flyspeed per tick and can pass oy by up to that amount, since Y is not
            ' snapped back.
            mr.Y -= monvy
            If mr.Y <= oy Then state = GobbletStates.Waiting
        End If
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements Project3.IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements Project3.IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements Project3.IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        ' ForceMod removes all 4 starting hp at once. Screwer is blocked with a defend sound and
        ' does no damage. Every other type removes 1, and all paths return True.
        If BY = ShotTypes.ForceMod Then
            hp -= 4
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.Screwer Then
            Q.SonicEvents.Add(SonicEventType.ShotDefend)
            Return True
        End If
        hp -= 1
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True
    End Function
End Class


''' <summary>
''' Stores patrol ends le and re, a direction and a speed at construction. hp starts at 2.
''' </summary>
Public Class Electrico2
    Implements IMonster
    Private mr As RectangleF
    Private internalcounter As Integer
    Private goingleft As Boolean
    Private le As Single
    Private re As Single
    Private spd As Single
    Private hp As Integer
    Const MYWIDTH As Integer = 24
    Const MYHEIGHT As Integer = 25
    Const NUMFRAMES As Integer = 32
    Sub New(ByVal L As Integer, ByVal T As Integer, ByVal LeftEnd As Integer, ByVal RightEnd As Integer, ByVal MovingLeft As Boolean, ByVal Speed As Single, ByVal Pic As Bitmap)
        MyBase.New()
        mr = New RectangleF(L, T, MYWIDTH, MYHEIGHT) : le = LeftEnd : re = RightEnd : goingleft = MovingLeft : spd = Speed : hp = 2 : internalcounter = 31
    End Sub
    ''' <summary>
    ''' Stands the box on top of SourceRect, LeftOffset in from its left edge, and uses the
    ''' rectangle's sides as le and re. Example: a source spanning X 100..300 with its top at 400
    ''' and an offset of 50 gives a box at (150, 375).
    ''' </summary>
    Sub New(ByVal SourceRect As RectangleF, ByVal LeftOffset As Integer, ByVal MovingLeft As Boolean, ByVal Speed As Single)
        mr = New RectangleF(SourceRect.Left + LeftOffset, SourceRect.Top - MYHEIGHT, MYWIDTH, MYHEIGHT) : le = SourceRect.Left : re = SourceRect.Right : goingleft = MovingLeft : spd = Speed : hp = 2 : internalcounter = NUMFRAMES - 1
    End Sub
    Public Function Dead() As Boolean Implements Project3.IMonster.Dead
        Return hp <= 0
    End Function

    Public Sub Draw(ByRef vs() As Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements Project3.IMonster.Draw
        ' Pairs of counter values from 0 to 7 select the four quarter-width texture columns. For
        ' any other value, the four vertex entries are left as they were.
        Select Case internalcounter
            Case 0, 1 : vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0) : vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.25F, 0) : vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.25F, 1)
            Case 2, 3 : vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.25F, 0) : vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.25F, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5F, 0) : vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5F, 1)
            Case 4, 5 : vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5F, 0) : vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5F, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.75F, 0) : vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.75F, 1)
            Case 6, 7 : vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.75F, 0) : vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.75F, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0) : vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
        End Select

    End Sub

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements Project3.IMonster.Harm
        ' No shot type changes hp here.
        Return False
    End Function

    Public ReadOnly Property Height() As Single Implements Project3.IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements Project3.IMonster.ID
        Get
            Return 57
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements Project3.IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As Project3.LevelSuite) Implements Project3.IMonster.Move

    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements Project3.IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements Project3.IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements Project3.IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property
End Class


End Namespace
