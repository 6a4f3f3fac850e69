' Four enemy types share one IMonster contract: each Move call updates an enemy from a target
' rectangle R and the level object Q, and Draw then reads the flags and counters Move left behind
' to choose a region of a sprite sheet. Each type stores its bounds in mr, which IntersectsWith,
' Rect and Position all read. Move can spawn projectiles by adding them to Q.Monsters. Harm lowers
' hp or sets a special state, always queues a ShotHit sound on Q.SonicEvents and always returns
' True. Dead reports hp at or below zero.
Imports Microsoft.DirectX

Namespace Project3
''' <summary>
''' A turret that never moves. It waits through a rest phase, fires one bullet toward the side where
''' R lies, holds a shooting pose, and then starts resting again.
''' </summary>
Public Class Dispatch
    Implements IMonster
    ''' <summary>
    ''' Set only in the constructor, so the turret stays where it was spawned.
    ''' </summary>
    Private mr As RectangleF
    ''' <summary>
    ''' Counts Move calls within the current phase and is reset to 0 at each phase change. Harm also
    ''' resets it to start the screwed countdown.
    ''' </summary>
    Private internalcounter As Integer
    Private goingleft, shooting, screwed As Boolean
    Private hp As Integer
    Private Const MYWIDTH As Integer = 35
    Private Const MYHEIGHT As Integer = 36
    Private Const TIMEOUT As Integer = 48
    Private Const RESTTIMEOUT As Integer = 16
    Private Const SHOTHEIGHT As Single = 11.0F

    ''' <summary>
    ''' Places the turret so that its bottom edge sits on SourceRect's top edge, shifted right by
    ''' LeftOffset. For example, SourceRect.Top = 200 gives mr.Top = 164.
    ''' </summary>
    Public Sub New(ByVal SourceRect As RectangleF, ByVal LeftOffset As Single)
        mr = New RectangleF(SourceRect.Left + LeftOffset, SourceRect.Top - MYHEIGHT, MYWIDTH, MYHEIGHT)
        hp = 3
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' Facing is recomputed before the branches, so the bullet direction and Draw always use
        ' R's current side.
        goingleft = R.Left < mr.Left
        ' The screwed state takes priority over both phases, so a screwed turret never fires
        ' again.
        If screwed Then
            ' Harm zeroed the counter, so this is true only on the first Move after a Screwer hit.
            ' The increment at the end of Move keeps the explosion from repeating.
            If internalcounter = 0 Then
                hp = 0
                Q.AddExplosion(mr.Left, mr.Top + SHOTHEIGHT)
            End If
        ElseIf shooting Then
            If internalcounter >= TIMEOUT Then
                shooting = False
                internalcounter = 0
            End If
        Else
            ' Because each reset to 0 is followed by the increment below, a full cycle has 1
            ' firing call, 47 shooting calls, 1 call that ends shooting and 15 resting calls.
            ' Shots are therefore 64 Move calls apart, after an initial wait of 16 calls.
            If internalcounter >= RESTTIMEOUT Then
                shooting = True
                internalcounter = 0
                ' The bullet starts at the edge facing R, and the sign of its third argument
                ' follows the facing.
                If goingleft Then
                    Q.Monsters.Add(New Bullet(mr.Left, mr.Top + SHOTHEIGHT, -4, 0, 0, 0, 60))
                Else
                    Q.Monsters.Add(New Bullet(mr.Right, mr.Top + SHOTHEIGHT, 4, 0, 0, 0, 60))
                End If
            End If
        End If
        internalcounter += 1
    End Sub

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    ''' <summary>
    ''' Writes a unit quad into vs(CI) through vs(CI+3), so vs must have room for four entries from
    ''' CI. Colour -1 has every ARGB bit set. The texture is split into horizontal quarters:
    ''' left-facing resting uses 0–0.25, left-facing shooting uses 0.25–0.5, right-facing resting
    ''' uses 0.5–0.75 and right-facing shooting uses 0.75–1.
    ''' </summary>
    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        If goingleft Then
            If shooting Then
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.25, 0)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.25, 1)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5, 0)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5, 1)
            Else
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.25, 0)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.25, 1)
            End If
        Else
            If shooting Then
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.75, 0)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.75, 1)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
            Else
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, 0)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5, 1)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.75, 0)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.75, 1)
            End If
        End If
    End Sub

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 6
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

    ''' <summary>
    ''' RectangleF is a structure, so callers receive a copy, and changing it does not move the
    ''' monster.
    ''' </summary>
    Public ReadOnly Property Rect() As RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    ''' <summary>
    ''' A Screwer shot does no damage; it starts the countdown that kills the turret on the next
    ''' Move. Any other shot type removes 1 hp, so three such hits kill it.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        If BY = ShotTypes.Screwer Then
            screwed = True
            internalcounter = 0
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        End If
        hp -= 1
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True
    End Function
End Class

''' <summary>
''' Bobs vertically in a fixed column between its spawn Y and FullHeight below it. The bob
''' alternates a slow down-and-up pass with a pass at speed + 2, and one hit of any kind kills it.
''' </summary>
Public Class Biotsy
    Implements IMonster
    Private mr As RectangleF
    Private internalcounter, speed As Integer
    Private goingleft As Boolean
    ''' <summary>
    ''' TopRng bounds mr.Top and BtmRng bounds mr.Bottom. BtmRng is measured from the spawn top, so
    ''' the actual travel is FullHeight minus MYHEIGHT.
    ''' </summary>
    Private hp, TopRng, BtmRng As Integer
    Private state As SpiderStates
    Private Const MYWIDTH As Integer = 24
    Private Const MYHEIGHT As Integer = 24
    Private Enum SpiderStates As Integer
        DropSlow = 0
        RiseSlow = 1
        DropQuick = 2
        RiseQuick = 3
    End Enum

    ''' <summary>
    ''' Example: FullHeight = 100 and Spd = 2 give 76 px of travel, which takes 38 moves on the slow
    ''' pass and 19 on the quick pass.
    ''' </summary>
    Public Sub New(ByVal Xo As Integer, ByVal Yo As Integer, ByVal Spd As Integer, ByVal FullHeight As Integer)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        speed = Spd
        hp = 1
        TopRng = Yo
        BtmRng = Yo + FullHeight
        state = SpiderStates.DropSlow
        internalcounter = 0
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function

    Public Sub Draw(ByRef vs() As Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw

        ' Every 5 Move calls advance one of four animation frames, each a quarter of the texture
        ' width. Move wraps the counter at 20, so the quotient stays between 0 and 3 and every
        ' value has a case.
        Select Case internalcounter \ 5
            Case 0
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.25, 0)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.25, 1)
            Case 1
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.25, 0)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.25, 1)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5, 0)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5, 1)
            Case 2
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, 0)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5, 1)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.75, 0)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.75, 1)
            Case 3
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.75, 0)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.75, 1)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
        End Select
    End Sub

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 19
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' The states run in the fixed order DropSlow, RiseSlow, DropQuick, RiseQuick and then back
        ' to DropSlow. With Spd = 0 the slow passes never move, so the monster stays in DropSlow
        ' unless it already starts at BtmRng.
        Select Case state
            Case SpiderStates.DropSlow
                mr.Offset(0, speed)
                ' The >= and <= tests flip direction after the step that reaches or crosses a
                ' bound. If the travel is not a multiple of the step, the monster overshoots by
                ' less than one step.
                If mr.Bottom >= BtmRng Then state = SpiderStates.RiseSlow
            Case SpiderStates.RiseSlow
                mr.Offset(0, -speed)
                If mr.Top <= TopRng Then state = SpiderStates.DropQuick
            Case SpiderStates.DropQuick
                mr.Offset(0, speed + 2)
                If mr.Bottom >= BtmRng Then state = SpiderStates.RiseQuick
            Case SpiderStates.RiseQuick
                mr.Offset(0, (-speed) - 2)
                If mr.Top <= TopRng Then state = SpiderStates.DropSlow
        End Select
        ' The counter runs from 0 to 19 and drives only the animation, not the movement.
        internalcounter += 1
        If internalcounter >= 20 Then internalcounter = 0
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

    Public ReadOnly Property Rect() As RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        hp -= 1
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True
    End Function
End Class

''' <summary>
''' Rests at spawn height oy until R comes within XAZ horizontally and above it. It then leaps up,
''' fires a three-shot spread at the top of the jump and falls back to oy.
''' </summary>
Public Class SurpriseFish
    Implements IMonster
    Private mr As RectangleF
    Private hp As Integer
    Private jumping As Boolean
    ''' <summary>
    ''' spd is the vertical velocity during a jump; it is negative while the fish rises. oy is the
    ''' resting Y that a landing snaps back to.
    ''' </summary>
    Private spd, oy As Single
    Private goingleft As Boolean
    Private Const MYWIDTH As Single = 30
    Private Const MYHEIGHT As Single = 20
    ''' <summary>
    ''' Both horizontal differences must be below 80, so R must be strictly within 80 px on either
    ''' side to trigger a jump.
    ''' </summary>
    Private Const XAZ As Single = 80

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        hp = 8
        oy = Yo
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function

    ''' <summary>
    ''' The rows of the texture select facing: the top half for left and the bottom half for right.
    ''' The columns select the pose: 0–0.5286 for resting and 0.5286–1 for jumping.
    ''' </summary>
    Public Sub Draw(ByRef vs() As Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        If goingleft Then
            If jumping Then
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5286, 0)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5286, 0.5)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 0.5)
            Else
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 0.5)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5286, 0)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5286, 0.5)
            End If
        Else
            If jumping Then
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5286, 0.5)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5286, 1)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0.5)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
            Else
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0.5)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5286, 0.5)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5286, 1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' hp starts at 8. An Aquabullet removes 1 and a ShockWave removes 8, so one ShockWave kills
    ''' from full health. Any other type removes 3, so three such hits take hp from 8 to -1.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        If BY = ShotTypes.Aquabullet Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.ShockWave Then
            hp -= 8
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        End If
        hp -= 3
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
            Return 47
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' The fish moves by the current velocity before the velocity is updated, so each step uses
        ' the previous speed.
        If jumping Then
            mr.Offset(0, spd)
            ' Deceleration applies only while the fish's top is above R's top. Until then it keeps
            ' rising at 8 px per move.
            If mr.Y < R.Y Then spd += 0.5
            If spd > -8 Then
                ' -8 plus sixteen steps of 0.5 reaches exactly 0, because 0.5 is exact in binary
                ' floating point. The apex is therefore detected by equality.
                If spd = 0 Then
                    Dim X, Y, A As Double
                    X = R.X - mr.X
                    Y = R.Y - mr.Y
                    ' The angle runs from the fish's corner to R's corner. Each bullet starts at
                    ' the fish's centre (15, 10) and gets the components of a 1.5-length vector.
                    ' The side shots are offset by ±0.25 radians.
                    A = Math.Atan2(Y, X)
                    Q.Monsters.Add(New Aquabullet(mr.X + 15, mr.Y + 10, 1.5 * Math.Cos(A), 1.5 * Math.Sin(A), 0, 0, 160))
                    Q.Monsters.Add(New Aquabullet(mr.X + 15, mr.Y + 10, 1.5 * Math.Cos(A + 0.25), 1.5 * Math.Sin(A + 0.25), 0, 0, 160))
                    Q.Monsters.Add(New Aquabullet(mr.X + 15, mr.Y + 10, 1.5 * Math.Cos(A - 0.25), 1.5 * Math.Sin(A - 0.25), 0, 0, 160))
                ElseIf spd > 8 Then
                    spd = 8
                End If
            End If
            ' Landing happens once the fish drops below oy. It snaps back to oy, so resting height
            ' does not drift between jumps.
            If mr.Y > oy Then
                mr.Y = oy
                jumping = False
            End If
        Else
            ' A jump starts only when R is within range horizontally and its top is above the
            ' fish's top.
            If mr.X - R.X < XAZ AndAlso R.X - mr.X < XAZ Then
                If R.Y < mr.Y Then
                    jumping = True
                    spd = -8
                End If
            End If
        End If
        ' Facing is updated after the jump logic, so Draw always uses R's side from this move.
        goingleft = R.X < mr.X
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Rect() As RectangleF Implements IMonster.Rect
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
''' Floats up and down with a velocity that swings smoothly between about +4 and -4. It flaps its
''' wings by alternating rows every two moves, faces R and dies from any single hit.
''' </summary>
Public Class Opeck
    Implements IMonster
    Private mr As RectangleF
    Private oy, spd As Single
    Private upperhalf, goingleft As Boolean
    Private internalcounter As Integer
    Private hp As Integer
    Private Const MYWIDTH As Single = 16
    Private Const MYHEIGHT As Single = 16
    ''' <summary>
    ''' TURNSPEED is the speed at which the direction of acceleration reverses. REVERSEGRAV is the
    ''' change in speed per move, so each half swing takes roughly 80 moves.
    ''' </summary>
    Private Const TURNSPEED As Single = 4
    Private Const REVERSEGRAV As Single = 0.1

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        oy = Yo
        spd = TURNSPEED
        upperhalf = False
        hp = 1
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function

    ''' <summary>
    ''' Columns select facing: the left half of the texture for left and the right half for right.
    ''' internalcounter Mod 4 switches between the top and bottom rows every two moves, giving a
    ''' two-frame flap.
    ''' </summary>
    Public Sub Draw(ByRef vs() As Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        If goingleft Then
            If internalcounter Mod 4 >= 2 Then
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 0.5)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5, 0)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5, 0.5)
            Else
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0.5)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5, 0.5)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5, 1)
            End If
        Else
            If internalcounter Mod 4 >= 2 Then
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, 0)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5, 0.5)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 0.5)
            Else
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, 0.5)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5, 1)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0.5)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' hp starts at 1, so any shot type kills it.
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
            Return 49
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' The velocity changes by REVERSEGRAV every move. It starts at +4 and falls until it
        ' passes -4, then rises until it passes +4, so the monster moves back and forth around a
        ' drifting centre with no fixed bounds.
        If upperhalf Then
            spd += REVERSEGRAV
            If spd > TURNSPEED Then upperhalf = False
        Else
            spd -= REVERSEGRAV
            If -spd > TURNSPEED Then
                upperhalf = True
            End If
        End If
        ' The move is applied after the speed update, so the first move uses 3.9 rather than 4.
        mr.Offset(0, spd)
        internalcounter += 1
        ' Facing is recomputed from R on every move, and Draw uses it to choose a texture half.
        goingleft = R.X < mr.X
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Rect() As RectangleF Implements IMonster.Rect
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
