' Scripts a boss that drifts right one unit per Move call and fires a fixed, tick-numbered
' sequence of projectile patterns at the player rectangle it is given. Move drives everything: it
' shifts mr, advances internalcounter, and one Select Case on that counter decides what is added
' to Q.Monsters on that tick. Draw reads the same counter to choose one of four animation frames,
' so animation and attacks advance together. Harm lowers HP and queues a sound event, while Dead
' only reports whether HP has reached zero. The fields dx and dy carry a target captured at the
' start of a wave into that wave's follow-up ticks.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports Microsoft.DirectX.Direct3DX
Imports Microsoft.DirectX.DirectSound
Imports Microsoft.DirectX.AudioVideoPlayback
Namespace Project3
''' <summary>
''' Boss with 400 HP and a 128 by 256 hitbox; every attack is tied to a value of internalcounter,
''' and the last scripted tick is 4250, after which Move only keeps sliding the boss right.
''' </summary>
Public Class BossSix
    Implements IMonster
    ' Position and hitbox
    Dim mr As RectangleF
    ' We use a constructor to initialize our monster
    ' HP of the monster.
    ' Constructor
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
        ' The hitbox starts with its top-left corner at (Xo, Yo); MYWIDTH and MYHEIGHT are
        ' constants, so using them before their declaration is valid.
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
    End Sub
    ''' <summary>
    ''' Lowered by Harm, 1 per hit and 2 for ForceMod; Dead turns true once it reaches zero or
    ''' below, and nothing stops it going negative.
    ''' </summary>
    Public HP As Integer = 400
    ' Draw the monster based on the frame of animation
    Public Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' Each frame is held for two Move calls because the shift halves the counter, and the four
        ' frames repeat every eight calls; e.g. internalcounter 5 gives 5 >> 1 = 2, Mod 4 = 2, so
        ' texture u runs from 1/2 to 3/4. Before the first Move the counter is 0 and frame 0 is
        ' shown.
        Select Case (internalcounter >> 1) Mod 4
            Case 0
                ' Every case writes the same 2 by 2 quad into slots CI to CI+3 of the caller's
                ' array, with color -1 and v from 0 to 1; only the u range changes, selecting one
                ' quarter of a four-frame strip. VB's / is floating division, so 1 / 4 is 0.25. mr
                ' is not used here.
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1 / 4, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1 / 4, 1)
            Case 1
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 1 / 4, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 1 / 4, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1 / 2, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1 / 2, 1)
            Case 2
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 1 / 2, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 1 / 2, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 3 / 4, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 3 / 4, 1)
            Case 3
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 3 / 4, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 3 / 4, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
        End Select
    End Sub
    ''' <summary>
    ''' Target point shared between Move calls: set from the player's top-left when a wave starts
    ''' (ticks 1, 800, 3000, 3030) and by the aimed Napalm ticks, then reused by a wave's follow-up
    ''' ticks, so those shots aim where the player was when the wave began.
    ''' </summary>
    Dim dx, dy As Single
    Dim ang As Double
    ' Handle getting harmed.
    ' NOTE: doesn't destroy monster if harm causes monster to be out of life. (dead)
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        ' Only the sign of ISpd matters: zero or negative counts as a hit, anything positive is
        ' blocked with a ShotDefend sound and no HP loss. Every path returns True.
        If ISpd <= 0 Then
            ' All shot types cost 1 HP except ForceMod; each hit also queues a ShotHit sound event
            ' on the level.
            Select Case BY
                Case ShotTypes.ShockWave
                    HP -= 1
                    Q.SonicEvents.Add(SonicEventType.ShotHit)
                    Return True
                Case ShotTypes.Aquabullet
                    HP -= 1
                    Q.SonicEvents.Add(SonicEventType.ShotHit)
                    Return True
                Case ShotTypes.Napalm
                    HP -= 1
                    Q.SonicEvents.Add(SonicEventType.ShotHit)
                    Return True
                Case ShotTypes.Rubberet
                    HP -= 1
                    Q.SonicEvents.Add(SonicEventType.ShotHit)
                    Return True
                Case ShotTypes.Screwer
                    HP -= 1
                    Q.SonicEvents.Add(SonicEventType.ShotHit)
                    Return True
                Case ShotTypes.ForceMod
                    ' ForceMod is the only type that removes 2 HP, e.g. 400 falls to 398.
                    HP -= 2
                    Q.SonicEvents.Add(SonicEventType.ShotHit)
                    Return True
                Case Else
                    HP -= 1
                    Q.SonicEvents.Add(SonicEventType.ShotHit)
                    Return True
            End Select
        Else
            ' Positive ISpd: the shot is absorbed without damage, yet True is still returned.
            Q.SonicEvents.Add(SonicEventType.ShotDefend)
            Return True
        End If
    End Function
    ' Width & height of the monster
    Const MYWIDTH As Single = 128
    ''' <summary>
    ''' The hitbox is twice as tall as it is wide; Move uses MYWIDTH both as the right-edge x offset
    ''' and, in several places, as a y offset of 128 below the top.
    ''' </summary>
    Const MYHEIGHT As Single = 256
    ' Usual set of properties ...
    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    ''' <summary>
    ''' Top-left corner of the hitbox with z fixed at 0; it changes on every Move call because mr
    ''' moves right by one.
    ''' </summary>
    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0)
        End Get
    End Property
    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            ' Fixed identifier, the same for every instance.
            Return 86
        End Get
    End Property
    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property
    ''' <summary>
    ''' A pure check on HP; nothing in this class removes the boss when it returns True.
    ''' </summary>
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return HP <= 0
    End Function
    ''' <summary>
    ''' Collision uses the current mr, so it follows the one-unit-per-tick drift.
    ''' </summary>
    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function
    ''' <summary>
    ''' Counts Move calls since construction and drives both the attack script and the Draw frame.
    ''' </summary>
    Private internalcounter As Integer
    ''' <summary>
    ''' Distance from emitter to target, rounded by Convert.ToInt32; some patterns use it as X \ 5
    ''' or scale a velocity by X / 100.
    ''' </summary>
    Dim X As Integer
    ''' <summary>
    ''' Scratch vectors reused by every case: A is the target, B the emitter point on the boss, C
    ''' first the offset A - B and then, after Normalize, its unit direction.
    ''' </summary>
    Dim A, B, C As Vector2
    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' The drift happens before the counter check, so every aim below uses the already-moved
        ' position.
        mr.Offset(1, 0)
        ' Incremented before the Select, so the first call handles tick 1 and tick 0 never fires
        ' anything.
        internalcounter += 1
        ' Select Case runs only the first matching Case, so a tick listed twice fires only the
        ' earlier pattern: tick 2200 appears in both the Aquabullet burst list and the four-way
        ' DirectAcceleratorBullet list, and only the burst happens. Unlisted ticks do nothing
        ' beyond the drift.
        Select Case internalcounter
            ' Opening wave: saves the player's top-left in dx, dy, fires a speed-4 ForceMod from
            ' the bottom-right corner (mr.X + 128, mr.Y + 256), and five CustomShots from the
            ' right edge at y + 128 with x velocity 1 and y velocities 0, -2, -1, 2, 1, each
            ' carrying a DirectBullet given R.
            Case 1
                dx = R.Left
                dy = R.Top
                A = New Vector2(dx, dy)
                B = New Vector2(mr.X + MYWIDTH, mr.Y + MYHEIGHT)
                ' C is target minus emitter; its length is stored in X before Normalize makes C a
                ' unit vector, so 4 * C is a speed-4 velocity toward the target. An offset of
                ' (300, -400) gives X = 500 and velocity (2.4, -3.2).
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New ForceMod(mr.X + MYWIDTH, mr.Y + MYHEIGHT, 4 * C.X, 4 * C.Y, 0, 0, 400))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, 1, 0, 0, 0, 50, 10, New DirectBullet(0, 0, R, 5, 250)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, 1, -2, 0, 0, 50, 10, New DirectBullet(0, 0, R, 5, 250)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, 1, -1, 0, 0, 50, 10, New DirectBullet(0, 0, R, 5, 250)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, 1, 2, 0, 0, 50, 10, New DirectBullet(0, 0, R, 5, 250)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, 1, 1, 0, 0, 50, 10, New DirectBullet(0, 0, R, 5, 250)))
            ' Follow-ups every four ticks move the ForceMod emitter up the right edge by 64: y +
            ' 192 at tick 5, y + 128 at 9, y + 64 at 13 and y + 0 at 17, each aimed from the
            ' boss's moved position at the dx, dy saved on tick 1.
            Case 5
                A = New Vector2(dx, dy)
                B = New Vector2(mr.X + MYWIDTH, mr.Y + 3 * 64)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New ForceMod(mr.X + MYWIDTH, mr.Y + 3 * 64, 4 * C.X, 4 * C.Y, 0, 0, 400))
            Case 9
                A = New Vector2(dx, dy)
                B = New Vector2(mr.X + MYWIDTH, mr.Y + MYWIDTH)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New ForceMod(mr.X + MYWIDTH, mr.Y + MYWIDTH, 4 * C.X, 4 * C.Y, 0, 0, 400))
            Case 13
                A = New Vector2(dx, dy)
                B = New Vector2(mr.X + MYWIDTH, mr.Y + 64)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New ForceMod(mr.X + MYWIDTH, mr.Y + 64, 4 * C.X, 4 * C.Y, 0, 0, 400))
            Case 17
                A = New Vector2(dx, dy)
                B = New Vector2(mr.X + MYWIDTH, mr.Y)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New ForceMod(mr.X + MYWIDTH, mr.Y, 4 * C.X, 4 * C.Y, 0, 0, 400))
            ' Aimed burst from the top-left corner: 25 CustomShots in five groups of five, each
            ' with speed 5 toward the player's current top-left. The groups differ only in the
            ' eighth argument (1, 6, 11, 16, 21); within a group the Aquabullet payloads get third
            ' arguments -1/2, 1/2, -1, 1 and 0. This case reads R directly and leaves dx, dy
            ' untouched.
            Case 147, 890, 940, 1900, 2200, 2450, 2900
                A = New Vector2(R.Left, R.Top)
                B = New Vector2(mr.X, mr.Y)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                ' X \ 5 is integer division of the distance by the speed of 5, the count of 5-unit
                ' steps that cover it; a distance of 503 gives 100.
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 1, New Aquabullet(0, 0, -1 / 2, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 1, New Aquabullet(0, 0, 1 / 2, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 1, New Aquabullet(0, 0, -1, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 1, New Aquabullet(0, 0, +1, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 1, New Aquabullet(0, 0, 0, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 6, New Aquabullet(0, 0, -1 / 2, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 6, New Aquabullet(0, 0, 1 / 2, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 6, New Aquabullet(0, 0, -1, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 6, New Aquabullet(0, 0, +1, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 6, New Aquabullet(0, 0, 0, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 11, New Aquabullet(0, 0, -1 / 2, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 11, New Aquabullet(0, 0, 1 / 2, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 11, New Aquabullet(0, 0, -1, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 11, New Aquabullet(0, 0, +1, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 11, New Aquabullet(0, 0, 0, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 16, New Aquabullet(0, 0, -1 / 2, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 16, New Aquabullet(0, 0, 1 / 2, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 16, New Aquabullet(0, 0, -1, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 16, New Aquabullet(0, 0, +1, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 16, New Aquabullet(0, 0, 0, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 21, New Aquabullet(0, 0, -1 / 2, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 21, New Aquabullet(0, 0, 1 / 2, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 21, New Aquabullet(0, 0, -1, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 21, New Aquabullet(0, 0, +1, -6, 0, 1 / 10, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 21, New Aquabullet(0, 0, 0, -6, 0, 1 / 10, 300)))
            ' Four Aquabullets spawn at the boss's right-edge x and the player's current top
            ' (R.Y), identical except for a third argument stepping from 1 to 4.
            Case 200, 300, 400, 450, 500, 1400, 1700, 2400, 3400, 3500, 3600
                Q.Monsters.Add(New Aquabullet(mr.X + MYWIDTH, R.Y, 1, 0, 0, 0, 400))
                Q.Monsters.Add(New Aquabullet(mr.X + MYWIDTH, R.Y, 2, 0, 0, 0, 400))
                Q.Monsters.Add(New Aquabullet(mr.X + MYWIDTH, R.Y, 3, 0, 0, 0, 400))
                Q.Monsters.Add(New Aquabullet(mr.X + MYWIDTH, R.Y, 4, 0, 0, 0, 400))
            ' Nine single Napalm shots over 70 ticks, each re-aimed at the player's current
            ' top-left from (mr.X + 128, mr.Y + 64) at speed 4; dx, dy are refreshed on every one.
            Case 600, 610, 620, 630, 635, 640, 650, 660, 670
                dx = R.Left
                dy = R.Top
                A = New Vector2(dx, dy)
                B = New Vector2(mr.X + MYWIDTH, mr.Y + 64)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New Napalm(mr.X + MYWIDTH, mr.Y + 64, 4 * C.X, 4 * C.Y, 0, 0, 300))
            ' Repeats the tick-1 wave; its follow-ups at 804 to 816 climb the right edge the same
            ' way, except that tick 808 fires a Napalm instead of a ForceMod.
            Case 800 ' First wave
                dx = R.Left
                dy = R.Top
                A = New Vector2(dx, dy)
                B = New Vector2(mr.X + MYWIDTH, mr.Y + MYHEIGHT)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New ForceMod(mr.X + MYWIDTH, mr.Y + MYHEIGHT, 4 * C.X, 4 * C.Y, 0, 0, 400))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, 1, 0, 0, 0, 50, 10, New DirectBullet(0, 0, R, 5, 250)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, 1, -2, 0, 0, 50, 10, New DirectBullet(0, 0, R, 5, 250)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, 1, -1, 0, 0, 50, 10, New DirectBullet(0, 0, R, 5, 250)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, 1, 2, 0, 0, 50, 10, New DirectBullet(0, 0, R, 5, 250)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, 1, 1, 0, 0, 50, 10, New DirectBullet(0, 0, R, 5, 250)))
            Case 804
                A = New Vector2(dx, dy)
                B = New Vector2(mr.X + MYWIDTH, mr.Y + 3 * 64)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New ForceMod(mr.X + MYWIDTH, mr.Y + 3 * 64, 4 * C.X, 4 * C.Y, 0, 0, 400))
            Case 808
                A = New Vector2(dx, dy)
                B = New Vector2(mr.X + MYWIDTH, mr.Y + MYWIDTH)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New Napalm(mr.X + MYWIDTH, mr.Y + MYWIDTH, 4 * C.X, 4 * C.Y, 0, 0, 400))
            Case 812
                A = New Vector2(dx, dy)
                B = New Vector2(mr.X + MYWIDTH, mr.Y + 64)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New ForceMod(mr.X + MYWIDTH, mr.Y + 64, 4 * C.X, 4 * C.Y, 0, 0, 400))
            Case 816
                A = New Vector2(dx, dy)
                B = New Vector2(mr.X + MYWIDTH, mr.Y)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New ForceMod(mr.X + MYWIDTH, mr.Y, 4 * C.X, 4 * C.Y, 0, 0, 400))
            ' Eight Corkwheels from the top-right corner, identical except for the third argument,
            ' which steps from 8 down to 1.
            Case 1200, 1500, 2000
                Q.Monsters.Add(New Corkwheel(mr.X + MYWIDTH, mr.Y, 8, -4, 0, 1 / 2, 400))
                Q.Monsters.Add(New Corkwheel(mr.X + MYWIDTH, mr.Y, 7, -4, 0, 1 / 2, 400))
                Q.Monsters.Add(New Corkwheel(mr.X + MYWIDTH, mr.Y, 6, -4, 0, 1 / 2, 400))
                Q.Monsters.Add(New Corkwheel(mr.X + MYWIDTH, mr.Y, 5, -4, 0, 1 / 2, 400))
                Q.Monsters.Add(New Corkwheel(mr.X + MYWIDTH, mr.Y, 4, -4, 0, 1 / 2, 400))
                Q.Monsters.Add(New Corkwheel(mr.X + MYWIDTH, mr.Y, 3, -4, 0, 1 / 2, 400))
                Q.Monsters.Add(New Corkwheel(mr.X + MYWIDTH, mr.Y, 2, -4, 0, 1 / 2, 400))
                Q.Monsters.Add(New Corkwheel(mr.X + MYWIDTH, mr.Y, 1, -4, 0, 1 / 2, 400))
            ' Only ticks with remainder 2 fire in this range: 1850, 1854 up to 1974, giving 32
            ' StoneBullets whose spawn y moves down the right edge by 2 per tick, from y + 0 to y
            ' + 248. Tick 1900 is taken by the earlier burst case, but its remainder is 0, so no
            ' StoneBullet is lost.
            Case 1850 To 1974
                If internalcounter Mod 4 = 2 Then
                    Q.Monsters.Add(New StoneBullet(mr.X + MYWIDTH, mr.Y + 2 * (internalcounter - 1850), 4, 0, 0, 0, 400))
                End If
            ' Four-way pattern: targets are points 500 units right, left, below and above the
            ' player's top-left, all fired from (mr.X + 128, mr.Y + 128), with B set once and
            ' reused. Each target gets two CustomShots carrying DirectAcceleratorBullets with
            ' arguments 1/10, 200 and 1/25, 300.
            Case 1111, 2100, 2200, 2250, 2300, 2350
                A = New Vector2(R.Left + 500, R.Top)
                B = New Vector2(mr.X + MYWIDTH, mr.Y + MYWIDTH)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                ' Scaling the unit direction by X / 100 rebuilds about one hundredth of the
                ' offset, so 100 steps at this velocity span it; an offset of (600, 800) gives X =
                ' 1000 and velocity (6, 8).
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, X * C.X / 100, C.Y * X / 100, 0, 0, 100, 10, New DirectAcceleratorBullet(0, 0, R, 1 / 10, 200)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, X * C.X / 100, C.Y * X / 100, 0, 0, 100, 10, New DirectAcceleratorBullet(0, 0, R, 1 / 25, 300)))
                A = New Vector2(R.Left - 500, R.Top)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, C.X * X / 100, C.Y * X / 100, 0, 0, 100, 10, New DirectAcceleratorBullet(0, 0, R, 1 / 10, 200)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, C.X * X / 100, C.Y * X / 100, 0, 0, 100, 10, New DirectAcceleratorBullet(0, 0, R, 1 / 25, 300)))
                A = New Vector2(R.Left, R.Top + 500)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, C.X * X / 100, C.Y * X / 100, 0, 0, 100, 10, New DirectAcceleratorBullet(0, 0, R, 1 / 10, 200)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, C.X * X / 100, C.Y * X / 100, 0, 0, 100, 10, New DirectAcceleratorBullet(0, 0, R, 1 / 25, 300)))
                A = New Vector2(R.Left, R.Top - 500)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, C.X * X / 100, C.Y * X / 100, 0, 0, 100, 10, New DirectAcceleratorBullet(0, 0, R, 1 / 10, 200)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, C.X * X / 100, C.Y * X / 100, 0, 0, 100, 10, New DirectAcceleratorBullet(0, 0, R, 1 / 25, 300)))
            Case 2345
                ' dx becomes a base x speed of 2 here, replacing the saved wave target; tick 2800
                ' sets it again before any follow-up tick reads it.
                dx = 2
                ' The 25 shots form a 5 by 5 grid of start velocities, x from 1.75 to 2.25 and y
                ' from -0.25 to 0.25 in steps of 1/8, all with sixth argument -1/100. The eighth
                ' argument numbers the grid outward from the centre: 1 at (2, 0), 2 to 9 on the
                ' inner ring, 10 to 25 on the outer ring.
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx - 1 / 4, -1 / 4, 0, -1 / 100, 200, 13, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx - 1 / 4, -1 / 8, 0, -1 / 100, 200, 12, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx - 1 / 4, 0, 0, -1 / 100, 200, 11, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx - 1 / 4, 1 / 8, 0, -1 / 100, 200, 10, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx - 1 / 4, 1 / 4, 0, -1 / 100, 200, 25, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx - 1 / 8, -1 / 4, 0, -1 / 100, 200, 14, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx - 1 / 8, -1 / 8, 0, -1 / 100, 200, 3, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx - 1 / 8, 0, 0, -1 / 100, 200, 2, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx - 1 / 8, 1 / 8, 0, -1 / 100, 200, 9, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx - 1 / 8, 1 / 4, 0, -1 / 100, 200, 24, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx, -1 / 4, 0, -1 / 100, 200, 15, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx, -1 / 8, 0, -1 / 100, 200, 4, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx, 0, 0, -1 / 100, 200, 1, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx, 1 / 8, 0, -1 / 100, 200, 8, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx, 1 / 4, 0, -1 / 100, 200, 23, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx + 1 / 8, -1 / 4, 0, -1 / 100, 200, 16, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx + 1 / 8, -1 / 8, 0, -1 / 100, 200, 5, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx + 1 / 8, 0, 0, -1 / 100, 200, 6, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx + 1 / 8, 1 / 8, 0, -1 / 100, 200, 7, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx + 1 / 8, 1 / 4, 0, -1 / 100, 200, 22, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx + 1 / 4, -1 / 4, 0, -1 / 100, 200, 17, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx + 1 / 4, -1 / 8, 0, -1 / 100, 200, 18, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx + 1 / 4, 0, 0, -1 / 100, 200, 19, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx + 1 / 4, 1 / 8, 0, -1 / 100, 200, 20, New DirectBullet(0, 0, R, 4.5F, 300)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYHEIGHT, dx + 1 / 4, 1 / 4, 0, -1 / 100, 200, 21, New DirectBullet(0, 0, R, 4.5F, 300)))
            ' 2600 is a multiple of 4, so the firing ticks are 2602 to 2722: 31 StoneBullets
            ' stepping 3 units per tick, spawn y from y + 6 to y + 366, which runs below the
            ' 256-tall hitbox.
            Case 2600 To 2724
                If internalcounter Mod 4 = 2 Then
                    Q.Monsters.Add(New StoneBullet(mr.X + MYWIDTH, mr.Y + 3 * (internalcounter - 2600), 4, 0, 0, 0, 400))
                End If
            ' Same re-aiming Napalm volley as ticks 600 to 670, but at speed 5 instead of 4.
            Case 2800, 2810, 2820, 2830, 2835, 2840, 2850, 2860, 2870
                dx = R.Left
                dy = R.Top
                A = New Vector2(dx, dy)
                B = New Vector2(mr.X + MYWIDTH, mr.Y + 64)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New Napalm(mr.X + MYWIDTH, mr.Y + 64, 5 * C.X, 5 * C.Y, 0, 0, 300))
            ' Repeats the tick-1 wave, with ForceMod follow-ups at 3004 to 3016 climbing the right
            ' edge.
            Case 3000 ' Second wave
                dx = R.Left
                dy = R.Top
                A = New Vector2(dx, dy)
                B = New Vector2(mr.X + MYWIDTH, mr.Y + MYHEIGHT)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New ForceMod(mr.X + MYWIDTH, mr.Y + MYHEIGHT, 4 * C.X, 4 * C.Y, 0, 0, 400))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, 1, 0, 0, 0, 50, 10, New DirectBullet(0, 0, R, 5, 250)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, 1, -2, 0, 0, 50, 10, New DirectBullet(0, 0, R, 5, 250)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, 1, -1, 0, 0, 50, 10, New DirectBullet(0, 0, R, 5, 250)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, 1, 2, 0, 0, 50, 10, New DirectBullet(0, 0, R, 5, 250)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, 1, 1, 0, 0, 50, 10, New DirectBullet(0, 0, R, 5, 250)))
            Case 3004
                A = New Vector2(dx, dy)
                B = New Vector2(mr.X + MYWIDTH, mr.Y + 3 * 64)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New ForceMod(mr.X + MYWIDTH, mr.Y + 3 * 64, 4 * C.X, 4 * C.Y, 0, 0, 400))
            Case 3008
                A = New Vector2(dx, dy)
                B = New Vector2(mr.X + MYWIDTH, mr.Y + MYWIDTH)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New ForceMod(mr.X + MYWIDTH, mr.Y + MYWIDTH, 4 * C.X, 4 * C.Y, 0, 0, 400))
            Case 3012
                A = New Vector2(dx, dy)
                B = New Vector2(mr.X + MYWIDTH, mr.Y + 64)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New ForceMod(mr.X + MYWIDTH, mr.Y + 64, 4 * C.X, 4 * C.Y, 0, 0, 400))
            Case 3016
                A = New Vector2(dx, dy)
                B = New Vector2(mr.X + MYWIDTH, mr.Y)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New ForceMod(mr.X + MYWIDTH, mr.Y, 4 * C.X, 4 * C.Y, 0, 0, 400))
            ' Starts 30 ticks after the previous wave, after its follow-ups at 3004 to 3016 are
            ' done, and repeats the same climb at 3034 to 3046.
            Case 3030 ' Third wave
                dx = R.Left
                dy = R.Top
                A = New Vector2(dx, dy)
                B = New Vector2(mr.X + MYWIDTH, mr.Y + MYHEIGHT)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New ForceMod(mr.X + MYWIDTH, mr.Y + MYHEIGHT, 4 * C.X, 4 * C.Y, 0, 0, 400))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, 1, 0, 0, 0, 50, 10, New DirectBullet(0, 0, R, 5, 250)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, 1, -2, 0, 0, 50, 10, New DirectBullet(0, 0, R, 5, 250)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, 1, -1, 0, 0, 50, 10, New DirectBullet(0, 0, R, 5, 250)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, 1, 2, 0, 0, 50, 10, New DirectBullet(0, 0, R, 5, 250)))
                Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + MYWIDTH, 1, 1, 0, 0, 50, 10, New DirectBullet(0, 0, R, 5, 250)))
            Case 3034
                A = New Vector2(dx, dy)
                B = New Vector2(mr.X + MYWIDTH, mr.Y + 3 * 64)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New ForceMod(mr.X + MYWIDTH, mr.Y + 3 * 64, 4 * C.X, 4 * C.Y, 0, 0, 400))
            Case 3038
                A = New Vector2(dx, dy)
                B = New Vector2(mr.X + MYWIDTH, mr.Y + MYWIDTH)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New ForceMod(mr.X + MYWIDTH, mr.Y + MYWIDTH, 4 * C.X, 4 * C.Y, 0, 0, 400))
            Case 3042
                A = New Vector2(dx, dy)
                B = New Vector2(mr.X + MYWIDTH, mr.Y + 64)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New ForceMod(mr.X + MYWIDTH, mr.Y + 64, 4 * C.X, 4 * C.Y, 0, 0, 400))
            Case 3046
                A = New Vector2(dx, dy)
                B = New Vector2(mr.X + MYWIDTH, mr.Y)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New ForceMod(mr.X + MYWIDTH, mr.Y, 4 * C.X, 4 * C.Y, 0, 0, 400))
            ' Same as the 2600 range: ticks 3102 to 3222, giving 31 StoneBullets with spawn y from
            ' y + 6 to y + 366.
            Case 3100 To 3224
                If internalcounter Mod 4 = 2 Then
                    Q.Monsters.Add(New StoneBullet(mr.X + MYWIDTH, mr.Y + 3 * (internalcounter - 3100), 4, 0, 0, 0, 400))
                End If
            ' Rubberet burst aimed and grouped like the Aquabullet burst: 25 shots at speed 5
            ' toward the player's current top-left from the top-left corner, groups marked 1, 6,
            ' 11, 16, 21, with the fourth Rubberet argument varied within each group. Tick 4250 is
            ' the last scripted tick.
            Case 1000, 3350, 3550, 3750, 3950, 4150, 4200, 4250
                A = New Vector2(R.Left, R.Top)
                B = New Vector2(mr.X, mr.Y)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 1, New Rubberet(0, 0, 0, -6, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 1, New Rubberet(0, 0, 0, +6, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 1, New Rubberet(0, 0, 0, -2, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 1, New Rubberet(0, 0, 0, +2, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 1, New Rubberet(0, 0, 0, -4, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 6, New Rubberet(0, 0, 0, -6.5, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 6, New Rubberet(0, 0, 0, +6.5, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 6, New Rubberet(0, 0, 0, -2.5, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 6, New Rubberet(0, 0, 0, +2.5, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 6, New Rubberet(0, 0, 0, -4.5, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 11, New Rubberet(0, 0, 0, -5, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 11, New Rubberet(0, 0, 0, +5, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 11, New Rubberet(0, 0, 0, -3, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 11, New Rubberet(0, 0, 0, +3, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 11, New Rubberet(0, 0, 0, -1, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 16, New Rubberet(0, 0, 0, -5.5, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 16, New Rubberet(0, 0, 0, +5.5, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 16, New Rubberet(0, 0, 0, -3.5, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 16, New Rubberet(0, 0, 0, +3.5, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 16, New Rubberet(0, 0, 0, +1, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 21, New Rubberet(0, 0, 0, -6, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 21, New Rubberet(0, 0, 0, +6, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 21, New Rubberet(0, 0, 0, -2, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 21, New Rubberet(0, 0, 0, +2, 0, 0, 300)))
                Q.Monsters.Add(New CustomShot(mr.X, mr.Y, C.X * 5, C.Y * 5, 0, 0, X \ 5, 21, New Rubberet(0, 0, 0, +0, 0, 0, 300)))
            ' Final re-aiming Napalm volley of ten shots at speed 4; the extra tick 4100 comes 30
            ' ticks after the previous shot.
            Case 4000, 4010, 4020, 4030, 4035, 4040, 4050, 4060, 4070, 4100
                dx = R.Left
                dy = R.Top
                A = New Vector2(dx, dy)
                B = New Vector2(mr.X + MYWIDTH, mr.Y + 64)
                C = Vector2.Subtract(A, B)
                X = Convert.ToInt32(C.Length)
                C.Normalize()
                Q.Monsters.Add(New Napalm(mr.X + MYWIDTH, mr.Y + 64, 4 * C.X, 4 * C.Y, 0, 0, 300))
        End Select
    End Sub
End Class
End Namespace
