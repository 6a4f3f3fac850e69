' Three bat enemies implement IMonster. Each one hangs from a ceiling until the player comes
' within 100 units horizontally, and the three differ only in how they fly after that. Move
' advances the bat one step from the player's rectangle R, and Draw writes four textured vertices
' into the caller's array starting at CI. Dead, IntersectsWith, Rect and Harm report the bat's hit
' box and status. State is kept in fields plus Static locals inside Move, and internalcounter,
' advanced by Move, picks the sprite frame that Draw samples.
Namespace Project3
''' <summary>
''' SX is one bat frame's width in texture units.
''' </summary>
Friend NotInheritable Class SPRBAT
    ''' <summary>
    ''' Frames 0 to 3 sit side by side from u = 0. Four of them end at 104/113, which leaves a 9/113
    ''' slice up to u = 1 for the perched pose, the same 9 as PERCHWIDTH.
    ''' </summary>
    Public Const SX As Single = 26.0F / 113.0F
End Class
''' <summary>
''' Drops straight down toward the player's height, then flies level in the direction it last faced.
''' </summary>
Public Class BoxBat
    Implements IMonster

    ''' <summary>
    ''' Hit box in level coordinates; its top starts at the ceiling's bottom edge, its Width
    ''' switches from 9 to 26 when the bat leaves the perch, and its height stays 15.
    ''' </summary>
    Private mr As RectangleF
    ''' <summary>
    ''' Animation tick that Move keeps in 0..5; Draw turns it into frame 0 or 1.
    ''' </summary>
    Private internalcounter As Integer
    ''' <summary>
    ''' Chooses both the horizontal direction in Flying and the sprite row offset in Draw.
    ''' </summary>
    Private goingleft As Boolean

    Private Enum BatStates
        Perched 'standard
        Descending
        Swooping    'dives at player
        Flying
    End Enum

    Private state As BatStates
    Private spd As Single
    Private hp As Integer

    ''' <summary>
    ''' Added to the bat's bottom edge in the descent test; negative here, so the bat ends up below
    ''' the player's top before it levels off.
    ''' </summary>
    Private swoopheight As Single
    Private Const PERCHWIDTH As Integer = 9
    Private Const FLYWIDTH As Integer = 26
    Private Const FLYHEIGHT As Integer = 15

    Private Const ATKRANGE As Integer = 100 'trigger range for dense checking and attacking.

    ''' <summary>
    ''' Places the bat hanging under Ceiling, LeftOffset units in from its left edge.
    ''' </summary>
    Public Sub New(ByVal Ceiling As RectangleF, ByVal LeftOffset As Single, ByVal Speed As Single)
        mr = New RectangleF(Ceiling.Left + LeftOffset, Ceiling.Bottom, PERCHWIDTH, FLYHEIGHT)
        state = BatStates.Perched
        spd = Speed
        swoopheight = -8
        hp = 1
    End Sub

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' Static locals in an instance method persist per instance across calls and start at 0.
        Static swx, internalspd, swopcount As Single
        Select Case state
            Case BatStates.Perched
                ' Only a horizontal overlap test widened by ATKRANGE on each side is made. A bat
                ' spanning 300..309 triggers once R.Right >= 200 and R.Left <= 409, whatever the
                ' vertical gap.
                If R.Right >= mr.Left - ATKRANGE AndAlso R.Left <= mr.Right + ATKRANGE Then
                    goingleft = R.Left < mr.Left
                    state = BatStates.Descending
                    mr.Width = FLYWIDTH
                End If
            Case BatStates.Descending   'fly down to height of player
                ' Re-evaluated on every descending step, so the bat turns to follow the player
                ' until it levels off.
                goingleft = R.Left < mr.Left
                mr.Y += spd
                ' With the player's top at 100, the bat keeps descending by spd per step until its
                ' bottom passes 108 (100 + 8).
                If R.Top < mr.Bottom + swoopheight Then
                    state = BatStates.Flying
                    internalspd = spd
                End If
                internalcounter += 1
            Case BatStates.Swooping 'swoop at player
                swopcount += 0.25
                If swopcount >= 2 Then
                    swopcount = 0
                    If goingleft Then
                        swx -= 0.5
                    Else
                        swx += 0.5
                    End If
                    internalspd -= 0.25
                    If internalspd <= 0 Then state = BatStates.Flying
                End If
                mr.Offset(swx, internalspd)
                internalcounter += 1
            Case BatStates.Flying
                ' Moves at twice spd with no vertical motion, using the facing fixed on the last
                ' descending step.
                If goingleft Then
                    mr.Offset(-spd * 2, 0)
                Else
                    mr.Offset(spd * 2, 0)
                End If
                internalcounter += 1
        End Select
        ' Wraps the tick so Draw's frame index stays 0 or 1.
        If internalcounter >= 6 Then internalcounter = 0

    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        ' Only leaving past the left edge (Right < 0) or losing all hit points counts as dead.
        Return (mr.Right < 0) OrElse (hp <= 0)
    End Function

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' Integer division maps ticks 0..2 to frame 0 and ticks 3..5 to frame 1.
        Dim internalanimationframe As Single = internalcounter \ 3
        If state = BatStates.Perched Then
            ' The quad spans 0..2 in local x and y with color -1 (all ARGB bits set, opaque
            ' white). The perched pose samples u from 4*SX to 1.
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, SPRBAT.SX * 4, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, SPRBAT.SX * 4, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
        Else
            ' Right-facing frames are 2 and 3 and left-facing frames are 0 and 1. Each quad spans
            ' one SX-wide column of the strip.
            If goingleft = False Then internalanimationframe += 2
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, internalanimationframe * SPRBAT.SX, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, internalanimationframe * SPRBAT.SX, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, (internalanimationframe + 1) * SPRBAT.SX, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, (internalanimationframe + 1) * SPRBAT.SX, 1)
        End If
    End Sub

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            ' The height is the same in every state, unlike Width.
            Return FLYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            ' All three bat classes report the same ID.
            Return 2
        End Get
    End Property

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            ' Derived from state rather than mr.Width. Both match, because Move widens mr at the
            ' same moment the state leaves Perched.
            If state = BatStates.Perched Then Return PERCHWIDTH Else Return FLYWIDTH
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    ''' <summary>
    ''' Ignores the shot type and speed. Each hit costs one point, which kills the bat at its
    ''' starting hp of 1, queues the ShotHit sound event and reports the hit as taken.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        hp -= 1
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True     'accept each kill
    End Function
End Class

''' <summary>
''' Same perch and descent as BoxBat, but it levels off higher and then flies along a sine wave.
''' </summary>
Public Class SineBat
    Implements IMonster

    Private mr As RectangleF
    Private internalcounter As Integer
    Private goingleft As Boolean

    Private Enum BatStates
        Perched 'standard
        Descending
        Swooping    'dives at player
        Flying
    End Enum

    Private state As BatStates
    Private spd As Single
    Private hp As Integer
    Private ang As Single
    Private swoopheight As Single
    Private Const PERCHWIDTH As Integer = 9
    Private Const FLYWIDTH As Integer = 26
    Private Const FLYHEIGHT As Integer = 15

    Private Const ATKRANGE As Integer = 100 'trigger range for dense checking and attacking.

    Public Sub New(ByVal Ceiling As RectangleF, ByVal LeftOffset As Single, ByVal Speed As Single)
        mr = New RectangleF(Ceiling.Left + LeftOffset, Ceiling.Bottom, PERCHWIDTH, FLYHEIGHT)
        state = BatStates.Perched
        spd = Speed
        ' Positive, so the descent ends while the bat's bottom is still up to 16 units above the
        ' player's top.
        swoopheight = 16
        hp = 1
    End Sub
    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' Per instance and persistent across calls. Here internalspd carries the vertical step of
        ' the wave.
        Static swx, internalspd, swopcount As Single
        Select Case state
            Case BatStates.Perched
                If R.Right >= mr.Left - ATKRANGE AndAlso R.Left <= mr.Right + ATKRANGE Then
                    goingleft = R.Left < mr.Left
                    state = BatStates.Descending
                    mr.Width = FLYWIDTH
                End If
            Case BatStates.Descending   'fly down to height of player
                goingleft = R.Left < mr.Left
                mr.Y += spd
                ' With the player's top at 100, the descent stops once the bat's bottom passes 84
                ' (100 - 16).
                If R.Top < mr.Bottom + swoopheight Then
                    state = BatStates.Flying
                    internalspd = spd
                End If
                internalcounter += 1
            Case BatStates.Swooping 'swoop at player
                swopcount += 0.25
                If swopcount >= 2 Then
                    swopcount = 0
                    If goingleft Then
                        swx -= 0.5
                    Else
                        swx += 0.5
                    End If
                    internalspd -= 0.25
                    If internalspd <= 0 Then state = BatStates.Flying
                End If
                mr.Offset(swx, internalspd)
                internalcounter += 1
            Case BatStates.Flying
                ' The vertical step runs from -8 to 8. Because ang starts at 0, the first half
                ' cycle moves the bat in the same +Y direction as the descent.
                internalspd = 8 * CSng(Math.Sin(ang))
                If goingleft Then
                    mr.Offset(-spd * 2, internalspd)
                Else
                    mr.Offset(spd * 2, internalspd)
                End If
                ' At 0.1 per step a full wave takes about 63 steps. Over the first 31 or so the
                ' bat drifts about 160 units in +Y (8 × 2 / 0.1), then it returns.
                ang += 0.1
                internalcounter += 1
        End Select
        ' Frames only advance in states that increment the tick, so a perched bat never animates.
        If internalcounter >= 6 Then internalcounter = 0
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        ' Same rule as BoxBat: off the left edge or out of hit points.
        Return (mr.Right < 0) OrElse (hp <= 0)
    End Function

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' Shares BoxBat's frame layout: left frames 0 and 1, right frames 2 and 3, and the perched
        ' slice at the end of the strip.
        Dim internalanimationframe As Single = internalcounter \ 3
        If state = BatStates.Perched Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, SPRBAT.SX * 4, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, SPRBAT.SX * 4, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
        Else
            If goingleft = False Then internalanimationframe += 2
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, internalanimationframe * SPRBAT.SX, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, internalanimationframe * SPRBAT.SX, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, (internalanimationframe + 1) * SPRBAT.SX, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, (internalanimationframe + 1) * SPRBAT.SX, 1)
        End If
    End Sub

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return FLYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 2
        End Get
    End Property

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            ' Derived from state; kept in step with mr.Width by the perch transition in Move.
            If state = BatStates.Perched Then Return PERCHWIDTH Else Return FLYWIDTH
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        ' One hit kills, whatever the shot, and queues the ShotHit sound.
        hp -= 1
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True     'accept each kill
    End Function
End Class

''' <summary>
''' Skips the descent. On trigger it fixes one heading toward the player's top-left corner and flies
''' that straight line.
''' </summary>
Public Class LinearBat
    Implements IMonster

    Private mr As RectangleF
    Private internalcounter As Integer
    Private goingleft As Boolean

    Private Enum BatStates
        Perched 'standard
        Watching
        Swooping    'dives at player
        Flying
    End Enum

    Private state As BatStates
    Private spd As Single
    Private hp As Integer

    Private swoopheight As Single
    Private Const PERCHWIDTH As Integer = 9
    Private Const FLYWIDTH As Integer = 26
    Private Const FLYHEIGHT As Integer = 15

    Private Const ATKRANGE As Integer = 100 'trigger range for dense checking and attacking.

    Public Sub New(ByVal Ceiling As RectangleF, ByVal LeftOffset As Single, ByVal Speed As Single)
        mr = New RectangleF(Ceiling.Left + LeftOffset, Ceiling.Bottom, PERCHWIDTH, FLYHEIGHT)
        state = BatStates.Perched
        spd = Speed
        swoopheight = 16
        hp = 1
    End Sub

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' Per instance and persistent. swx and internalspd hold the fixed per-step velocity once
        ' it is computed.
        Static swx, internalspd, tx As Single
        Select Case state
            Case BatStates.Perched
                ' Same widened horizontal test as the other bats, but it goes straight to Flying.
                If R.Right >= mr.Left - ATKRANGE AndAlso R.Left <= mr.Right + ATKRANGE Then
                    goingleft = R.Left < mr.Left
                    state = BatStates.Flying
                    mr.Width = FLYWIDTH
                    ' A zero vertical speed marks the heading as not yet computed, so Flying will
                    ' compute it once.
                    internalspd = 0
                    tx = R.Left
                End If
            Case BatStates.Flying
                ' Vertical speed is spd and horizontal speed is scaled so the path passes the
                ' player's corner. From (200, 50) toward (140, 150) with spd 2, swx = -60 × 2 /
                ' 100 = -1.2, which reaches x 140 after 50 steps. Equal tops would divide by zero,
                ' so the bat keeps its previous velocity (zero on the first pass) and retries next
                ' step.
                If internalspd = 0 AndAlso R.Top <> mr.Top Then
                    swx = ((R.Left - mr.Left) * spd / (R.Top - mr.Top))

                    internalspd = spd
                End If
                    ' The same vector is applied every step, so the path stays straight no matter
                    ' where the player moves afterward.
                    mr.Offset(swx, internalspd)
                    internalcounter += 1
        End Select
        ' Keeps the animation tick in 0..5 for Draw.
        If internalcounter >= 6 Then internalcounter = 0
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        ' Dead only when off the left edge or out of hit points.
        Return (mr.Right < 0) OrElse (hp <= 0)
    End Function

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' Same frame selection as the other bats. Facing stays as set on trigger, which matches
        ' the sign of swx computed from the same R.
        Dim internalanimationframe As Single = internalcounter \ 3
        If state = BatStates.Perched Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, SPRBAT.SX * 4, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, SPRBAT.SX * 4, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
        Else
            If goingleft = False Then internalanimationframe += 2
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, internalanimationframe * SPRBAT.SX, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, internalanimationframe * SPRBAT.SX, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, (internalanimationframe + 1) * SPRBAT.SX, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, (internalanimationframe + 1) * SPRBAT.SX, 1)
        End If
    End Sub

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return FLYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 2
        End Get
    End Property

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            ' Returns 9 while perched and 26 afterwards, matching mr.Width.
            If state = BatStates.Perched Then Return PERCHWIDTH Else Return FLYWIDTH
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        ' Every hit is accepted and costs one point, killing the bat at hp 1, and queues the
        ' ShotHit sound.
        hp -= 1
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True     'accept each kill
    End Function
End Class
End Namespace
