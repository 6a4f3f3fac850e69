' Defines a boss enemy that rests at one of two fixed points, fires timed volleys, then travels to
' the other point, along with a basic projectile and two variants of it. PhaseThree.Move is a
' state machine. The boss first rises to BOTTOMBOUND, then alternates between an attack phase
' timed by secondcounter and a commuting phase in which it climbs, crosses and descends to the
' opposite bound. Harm lowers HP by shot type and cuts the attack short, and Move turns HP at or
' below zero into the kill flag that Dead reports. Every spawned projectile is added to
' Q.Monsters, where Bullet.Move advances it each call and counts down the Timeout that its Dead
' reads.
Option Strict On
Option Explicit On

Imports System.Drawing
Imports Microsoft.DirectX.Direct3D
Imports Microsoft.DirectX
Namespace Project3
Public Class PhaseThree
    Implements IMonster
    ''' <summary>
    ''' internalcounter advances on every Move call and only drives the animation frame in Draw.
    ''' secondcounter is the tick count within the current attack phase and is reset on arrival and
    ''' when the phase ends.
    ''' </summary>
    Private internalcounter, secondcounter As Integer
    ''' <summary>
    ''' specialattack picks which volley timeline runs. commuting is True while travelling between
    ''' bounds. goingleft is the direction of the next trip. kill latches once Move sees HP at or
    ''' below zero.
    ''' </summary>
    Private specialattack, commuting, goingleft, kill As Boolean
    ''' <summary>
    ''' Position and hit box in one value; X and Y are the top-left corner that Draw, Move and
    ''' Position all use.
    ''' </summary>
    Private mr As RectangleF
    ''' <summary>
    ''' Starts at 400 and only Harm lowers it, so it can drop below zero; Move checks it with &lt;=
    ''' 0.
    ''' </summary>
    Public HP As Integer

#Region "Constants"
    ''' <summary>
    ''' Resting spots are (LEFTBOUND, BOTTOMBOUND) and (RIGHTBOUND, BOTTOMBOUND). TOPBOUND is the
    ''' smaller Y the boss climbs to before crossing. The 1128-unit gap divides evenly by
    ''' HORIZSPEED, so a crossing lands exactly on the far bound.
    ''' </summary>
    Const MYWIDTH As Single = 72
    Const MYHEIGHT As Single = 68
    Const BOTTOMBOUND As Single = 108
    Const TOPBOUND As Single = -892
    Const LEFTBOUND As Single = 800
    Const RIGHTBOUND As Single = 1928
    Const HORIZSPEED As Single = 6
#End Region


    ''' <summary>
    ''' goingleft starts True, so the first trip heads for LEFTBOUND. If Yo exceeds BOTTOMBOUND,
    ''' Move raises the box 4 per call first; for example, Yo = 110 becomes 106 and is snapped back
    ''' to 108.
    ''' </summary>
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        hp = 400
        goingleft = True
    End Sub


#Region "Interface: IMonster"

    ''' <summary>
    ''' kill is set only inside Move, so a boss that Harm drops to zero still reports alive until
    ''' its next Move.
    ''' </summary>
    Public Function Dead() As Boolean Implements Project3.IMonster.Dead
        Return kill
    End Function

    Public Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements Project3.IMonster.Draw
        ' frame is 0 for internalcounter 0 to 3, 1 for 4 to 7, then 0 again, so the sprite flips
        ' every four Move calls.
        Dim frame As Integer = (internalcounter \ 4) Mod 2
        ' Writes a 2x2 quad into vs(CI) to vs(CI+3) with colour -1 (all bits set). The top half of
        ' the texture is used only when X equals LEFTBOUND exactly, and the bottom half otherwise.
        ' frame chooses the left or right half.
        If mr.X = leftbound Then
            Select Case frame
                Case 0
                    vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
                    vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 0.5)
                    vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5, 0)
                    vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5, 0.5)
                Case 1
                    vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, 0)
                    vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5, 0.5)
                    vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
                    vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 0.5)
            End Select
        Else
            Select Case frame
                Case 0
                    vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0.5)
                    vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
                    vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5, 0.5)
                    vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5, 1)
                Case 1
                    vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, 0.5)
                    vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5, 1)
                    vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0.5)
                    vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Any call while not commuting sets secondcounter to 128. Move then increments it to 129,
    ''' reaches the &gt;= 128 check and starts the trip, and because 129 matches no volley tick
    ''' nothing more is fired.
    ''' </summary>
    Public Function Harm(ByVal Q As Project3.LevelSuite, ByVal BY As Project3.ShotTypes, ByVal ISpd As Single) As Boolean Implements Project3.IMonster.Harm
        If Not commuting Then
            secondcounter = 128
        End If
        ' Damage per hit is 2, 4 or 10; from 400 HP that is 200 Aquabullet hits or 40 ShockWave
        ' hits. Napalm and Plasma deal nothing but still return True. Only unlisted types return
        ' False.
        Select Case BY
            Case ShotTypes.Aquabullet
                HP -= 2
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Corkwheel
                HP -= 2
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.ForceMod
                HP -= 4
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Napalm
                Q.SonicEvents.Add(SonicEventType.ShotDefend)
                Return True
            Case ShotTypes.Pearl
                HP -= 4
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Plasma
                Q.SonicEvents.Add(SonicEventType.ShotDefend)
                Return True
            Case ShotTypes.Rubberet
                HP -= 2
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Screwer
                HP -= 4
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.ShockWave
                HP -= 10
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Stonebullet
                HP -= 4
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
        End Select
        Return False
    End Function

    Public ReadOnly Property Height() As Single Implements Project3.IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    ''' <summary>
    ''' Fixed identifier returned for this enemy kind.
    ''' </summary>
    Public ReadOnly Property ID() As Integer Implements Project3.IMonster.ID
        Get
            Return 106
        End Get
    End Property

    ''' <summary>
    ''' Box-against-box test using the full 72x68 rectangle.
    ''' </summary>
    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements Project3.IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As Project3.LevelSuite) Implements Project3.IMonster.Move
        Dim u As Integer
        Dim angle As Integer
        ' Runs before any movement and assigns the AutoMessages slot again on every call while HP
        ' stays at or below zero. Movement and firing carry on afterwards.
        If hp <= 0 Then
            kill = True
            Q.AutoMessages(4) = New AutoMessage(0, 15)
        End If
        ' Entry rise: for example, from Y = 120 the box goes 116, 112, 108, and it is snapped if a
        ' 4-unit step overshoots BOTTOMBOUND.
        If mr.Top > BOTTOMBOUND Then
            mr.Offset(0, -4)
            If mr.Top < BOTTOMBOUND Then
                mr.Y = BOTTOMBOUND
            End If
        Else
            ' A trip has three legs: climb 10 per call to TOPBOUND, slide 6 per call to the far
            ' bound, then descend 10 per call. From (1928,108) that is 100 + 188 + 100 = 388
            ' calls. If X is already at or past the target bound, the first two legs are skipped
            ' and the descent snaps at once.
            If commuting Then
                'The following few lines chart the path over to the other side
                If goingleft Then
                    'If you are below the top ceiling and to the right of the left bound
                    If mr.Y > TOPBOUND AndAlso mr.X > LEFTBOUND Then
                        mr.Offset(0, -10)
                    ElseIf mr.X > LEFTBOUND Then
                        mr.Offset(-HORIZSPEED, 0)
                    Else
                        mr.Offset(0, 10)
                        ' Descent snaps both coordinates, so the exact X = LEFTBOUND test in Draw
                        ' and Move always holds at the left resting spot.
                        If mr.Top >= BOTTOMBOUND Then
                            mr.Y = BOTTOMBOUND
                            mr.X = LEFTBOUND
                            commuting = False
                            goingleft = False
                            ' Resetting to 0 restarts the volley timeline; the first attack tick
                            ' Move sees is 1.
                            secondcounter = 0
                            ' VB evaluates \ before Mod, so this is ((CInt(R.X + R.Y) \ 24) Mod 2)
                            ' = 0. For example, 100 gives 4, which is even, so specialattack is
                            ' True; 130 gives 5, so it is False. -30 gives -1, and -1 Mod 2 is -1,
                            ' so it is False.
                            specialattack = (CInt(R.X + R.Y) \ 24 Mod 2 = 0)
                        End If
                    End If
                Else
                    'If you are below the top ceiling and to the left of the right bound
                    If mr.Y > TOPBOUND AndAlso mr.X < RIGHTBOUND Then
                        mr.Offset(0, -10)
                    ElseIf mr.X < RIGHTBOUND Then
                        mr.Offset(HORIZSPEED, 0)
                    Else
                        mr.Offset(0, 10)
                        If mr.Top >= BOTTOMBOUND Then
                            mr.Y = BOTTOMBOUND
                            mr.X = RIGHTBOUND
                            commuting = False
                            goingleft = True
                            secondcounter = 0
                            specialattack = (CInt(R.X + R.Y) \ 24 Mod 2 = 0)
                        End If
                    End If
                End If
            Else
                ' Incremented before the checks, so ticks start at 1. Special timeline: a fan at
                ' tick 5, aimed pairs at 50 and Corkwheels at 100. Normal timeline: rings at 2 and
                ' 20, Screwers at 52 and Bullets at 70. Each tick value is tested with equality,
                ' so a skipped value never fires.
                secondcounter += 1
                If specialattack Then
                    If secondcounter = 5 Then
                        ' The sign flips with the resting side: +5 at LEFTBOUND and -5 elsewhere,
                        ' passed as the third CustomShot argument.
                        If mr.Left = LEFTBOUND Then
                            u = 5
                        Else
                            u = -5
                        End If
                        ' The loop spawns 39 shots (angle 6 to 44). The last two numeric arguments
                        ' always sum to 200, running from 48 and 152 up to 352 and -152.
                        For angle = 6 To 44
                            Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, u, 6, 0, -0.09, 8 * angle, 200 - 8 * angle, New DirectNape(0, 0, R, 6, 200)))
                        Next
                    ElseIf secondcounter = 100 Then
                        ' Eight Corkwheels are spawned from the box's right edge and bottom; only
                        ' the third argument differs, stepping from 8 down to 1.
                        Q.Monsters.Add(New Corkwheel(mr.X + MYWIDTH, mr.Bottom, 8, -4, 0, 0.5, 400))
                        Q.Monsters.Add(New Corkwheel(mr.X + MYWIDTH, mr.Bottom, 7, -4, 0, 0.5, 400))
                        Q.Monsters.Add(New Corkwheel(mr.X + MYWIDTH, mr.Bottom, 6, -4, 0, 0.5, 400))
                        Q.Monsters.Add(New Corkwheel(mr.X + MYWIDTH, mr.Bottom, 5, -4, 0, 0.5, 400))
                        Q.Monsters.Add(New Corkwheel(mr.X + MYWIDTH, mr.Bottom, 4, -4, 0, 0.5, 400))
                        Q.Monsters.Add(New Corkwheel(mr.X + MYWIDTH, mr.Bottom, 3, -4, 0, 0.5, 400))
                        Q.Monsters.Add(New Corkwheel(mr.X + MYWIDTH, mr.Bottom, 2, -4, 0, 0.5, 400))
                        Q.Monsters.Add(New Corkwheel(mr.X + MYWIDTH, mr.Bottom, 1, -4, 0, 0.5, 400))
                    ElseIf secondcounter = 50 Then
                        ' Four targets sit 500 units right, left, below and above the target's
                        ' top-left corner. u is the rounded distance, so unit vector times u / 100
                        ' is the offset scaled down by 100; for example, an offset of (300,400)
                        ' gives u = 500, unit (0.6,0.8) and values (3,4).
                        Dim target, location, vector As Vector2
                        target = New Vector2(R.Left + 500, R.Top)
                        location = New Vector2(mr.X + MYWIDTH, mr.Y + 34)
                        vector = Vector2.Subtract(target, location)
                        u = CInt(vector.Length)
                        vector.Normalize()
                        ' Each direction gets two shots that differ only in the
                        ' DirectAcceleratorBullet arguments (0.1, 200) versus (0.04, 300).
                        Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + 34, u * vector.X / 100, vector.Y * u / 100, 0, 0, 100, 10, New DirectAcceleratorBullet(0, 0, R, 0.1, 200)))
                        Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + 34, u * vector.X / 100, vector.Y * u / 100, 0, 0, 100, 10, New DirectAcceleratorBullet(0, 0, R, 0.04, 300)))
                        target = New Vector2(R.Left - 500, R.Top)
                        vector = Vector2.Subtract(target, location)
                        u = CInt(vector.Length)
                        vector.Normalize()
                        Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + 34, vector.X * u / 100, vector.Y * u / 100, 0, 0, 100, 10, New DirectAcceleratorBullet(0, 0, R, 0.1, 200)))
                        Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + 34, vector.X * u / 100, vector.Y * u / 100, 0, 0, 100, 10, New DirectAcceleratorBullet(0, 0, R, 0.04, 300)))
                        target = New Vector2(R.Left, R.Top + 500)
                        vector = Vector2.Subtract(target, location)
                        u = CInt(vector.Length)
                        vector.Normalize()
                        Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + 34, vector.X * u / 100, vector.Y * u / 100, 0, 0, 100, 10, New DirectAcceleratorBullet(0, 0, R, 0.1, 200)))
                        Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + 34, vector.X * u / 100, vector.Y * u / 100, 0, 0, 100, 10, New DirectAcceleratorBullet(0, 0, R, 0.04, 300)))
                        target = New Vector2(R.Left, R.Top - 500)
                        vector = Vector2.Subtract(target, location)
                        u = CInt(vector.Length)
                        vector.Normalize()
                        Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + 34, vector.X * u / 100, vector.Y * u / 100, 0, 0, 100, 10, New DirectAcceleratorBullet(0, 0, R, 0.1, 200)))
                        Q.Monsters.Add(New CustomShot(mr.X + MYWIDTH, mr.Y + 34, vector.X * u / 100, vector.Y * u / 100, 0, 0, 100, 10, New DirectAcceleratorBullet(0, 0, R, 0.04, 300)))
                    End If
                Else 'Screwers and Bullets
                    ' A 16-way ring at speed 4 with directions every 22.5 degrees: four axes, four
                    ' diagonals from PI/4, and eight odd multiples of 22.5 degrees. The last eight
                    ' come from sign and swap permutations of (4cos(PI/8), 4sin(PI/8)), roughly
                    ' (3.70, 1.53).
                    If secondcounter = 2 Then
                        Dim vx, vy As Single
                        Dim n, s, t As Integer
                        n = 50
                        s = 2
                        t = 6
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, 4, 0, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, 0, 4, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, -4, 0, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, 0, -4, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        vx = CSng(4 * Math.Cos(Math.PI / 4))
                        vy = CSng(4 * Math.Sin(Math.PI / 4))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, vx, vy, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, vy, -vx, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, -vx, -vy, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, -vy, vx, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        vx = CSng(4 * Math.Cos(Math.PI / 8))
                        vy = CSng(4 * Math.Sin(Math.PI / 8))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, vx, vy, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, vy, -vx, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, -vx, -vy, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, -vy, vx, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, vx, -vy, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, vy, vx, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, -vx, vy, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, -vy, -vx, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                    ElseIf secondcounter = 20 Then
                        Dim vx, vy As Single
                        Dim n, s, t As Integer
                        n = 60
                        s = 2
                        t = 6
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, 4, 0, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, 0, 4, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, -4, 0, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, 0, -4, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        vx = CSng(4 * Math.Cos(Math.PI / 4))
                        vy = CSng(4 * Math.Sin(Math.PI / 4))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, vx, vy, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, vy, -vx, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, -vx, -vy, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, -vy, vx, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        vx = CSng(4 * Math.Cos(Math.PI / 8))
                        vy = CSng(4 * Math.Sin(Math.PI / 8))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, vx, vy, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, vy, -vx, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, -vx, -vy, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, -vy, vx, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, vx, -vy, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, vy, vx, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, -vx, vy, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                        Q.Monsters.Add(New CustomShot(mr.X + 36, mr.Y + 34, -vy, -vx, 0, 0, n, s, New DirectBullet(0, 0, R, t, 600)))
                    ElseIf secondcounter = 52 Then
                        ' Nine Screwers at speed 4 spread over 0 to 180 degrees in 22.5-degree
                        ' steps, all with non-negative Y velocity, so they fan out only toward
                        ' larger Y.
                        Dim vx, vy As Single
                        Dim n As Integer
                        n = 4
                        Q.Monsters.Add(New Screwer(mr.X + 36, mr.Y + 34, n, 0, 0, 0, 60))
                        Q.Monsters.Add(New Screwer(mr.X + 36, mr.Y + 34, 0, n, 0, 0, 60))
                        Q.Monsters.Add(New Screwer(mr.X + 36, mr.Y + 34, -n, 0, 0, 0, 60))
                        vx = CSng(n * Math.Cos(Math.PI / 4))
                        vy = CSng(n * Math.Sin(Math.PI / 4))
                        Q.Monsters.Add(New Screwer(mr.X + 36, mr.Y + 34, vx, vy, 0, 0, 60))
                        Q.Monsters.Add(New Screwer(mr.X + 36, mr.Y + 34, -vy, vx, 0, 0, 60))
                        vx = CSng(n * Math.Cos(Math.PI / 8))
                        vy = CSng(n * Math.Sin(Math.PI / 8))
                        Q.Monsters.Add(New Screwer(mr.X + 36, mr.Y + 34, vx, vy, 0, 0, 60))
                        Q.Monsters.Add(New Screwer(mr.X + 36, mr.Y + 34, -vy, vx, 0, 0, 60))
                        Q.Monsters.Add(New Screwer(mr.X + 36, mr.Y + 34, vy, vx, 0, 0, 60))
                        Q.Monsters.Add(New Screwer(mr.X + 36, mr.Y + 34, -vx, vy, 0, 0, 60))
                    ElseIf secondcounter = 70 Then
                        ' Same nine-direction half-ring as the Screwers at tick 52, using plain
                        ' Bullets with Timeout 60.
                        Dim vx, vy As Single
                        Dim n As Integer
                        n = 4
                        Q.Monsters.Add(New Bullet(mr.X + 36, mr.Y + 34, n, 0, 0, 0, 60))
                        Q.Monsters.Add(New Bullet(mr.X + 36, mr.Y + 34, 0, n, 0, 0, 60))
                        Q.Monsters.Add(New Bullet(mr.X + 36, mr.Y + 34, -n, 0, 0, 0, 60))
                        vx = CSng(n * Math.Cos(Math.PI / 4))
                        vy = CSng(n * Math.Sin(Math.PI / 4))
                        Q.Monsters.Add(New Bullet(mr.X + 36, mr.Y + 34, vx, vy, 0, 0, 60))
                        Q.Monsters.Add(New Bullet(mr.X + 36, mr.Y + 34, -vy, vx, 0, 0, 60))
                        vx = CSng(n * Math.Cos(Math.PI / 8))
                        vy = CSng(n * Math.Sin(Math.PI / 8))
                        Q.Monsters.Add(New Bullet(mr.X + 36, mr.Y + 34, vx, vy, 0, 0, 60))
                        Q.Monsters.Add(New Bullet(mr.X + 36, mr.Y + 34, -vy, vx, 0, 0, 60))
                        Q.Monsters.Add(New Bullet(mr.X + 36, mr.Y + 34, vy, vx, 0, 0, 60))
                        Q.Monsters.Add(New Bullet(mr.X + 36, mr.Y + 34, -vx, vy, 0, 0, 60))
                    End If
                End If
                ' Ends the attack phase, whether reached by counting or by Harm forcing 128. Trip
                ' direction comes from goingleft, which the previous arrival set.
                If secondcounter >= 128 Then
                    secondcounter = 0
                    commuting = True
                End If
            End If
        End If
        ' Advances on every call, including during the entry rise and after death, so the
        ' animation never pauses.
        internalcounter += 1
    End Sub

    ''' <summary>
    ''' Reports the top-left corner with Z fixed at 0.
    ''' </summary>
    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements Project3.IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    ''' <summary>
    ''' RectangleF is a structure, so callers receive a copy and cannot move the boss through it.
    ''' </summary>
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

#End Region
End Class


''' <summary>
''' A projectile moving as a point: position, velocity and constant acceleration, with a lifetime in
''' Move calls. RADIUS only sets the reported Width and Height; collision tests the single point
''' Loc.
''' </summary>
Public Class Bullet
    Implements IMonster
    Const RADIUS As Integer = 4
    ''' <summary>
    ''' These are public fields rather than properties, which lets Move update Veloc.X and Loc.X in
    ''' place on the structure.
    ''' </summary>
    Public Loc, Veloc, Accel As PointF
    Friend Timeout As Integer
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Vxo As Single, ByVal Vyo As Single, ByVal Axo As Single, ByVal Ayo As Single, ByVal Timeout As Integer)
        Loc = New PointF(Xo, Yo)
        Veloc = New PointF(Vxo, Vyo)
        Accel = New PointF(Axo, Ayo)
        Me.Timeout = Timeout
    End Sub

#Region "Interface: IMonster"

    ''' <summary>
    ''' A point-in-rectangle test. RectangleF.Contains includes the left and top edges but not the
    ''' right and bottom ones.
    ''' </summary>
    Public Overridable Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements Project3.IMonster.IntersectsWith

        Return R.Contains(Loc)

    End Function

    ''' <summary>
    ''' Velocity is updated before position. For example, from Loc (0,0), Veloc (1,0) and Accel
    ''' (0,0.5), one call gives Veloc (1,0.5) and Loc (1,0.5); a second gives Veloc (1,1) and Loc
    ''' (2,1.5).
    ''' </summary>
    Public Overridable Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As Project3.LevelSuite) Implements Project3.IMonster.Move

        Veloc.X += Accel.X
        Veloc.Y += Accel.Y
        Loc.X += Veloc.X
        Loc.Y += Veloc.Y
        Timeout -= 1

    End Sub

    Public Overridable Function Dead() As Boolean Implements Project3.IMonster.Dead

        ' A Timeout of 60 means dead after 60 Move calls; a starting value of zero or less is dead
        ' before any move.
        Return Timeout <= 0

    End Function

    ''' <summary>
    ''' A 4x4 quad centred on the origin that maps the whole texture.
    ''' </summary>
    Public Overridable Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements Project3.IMonster.Draw

        vs(CI) = New CustomVertex.PositionColoredTextured(-2, -2, 0, -1, 0, 0)
        vs(CI + 1) = New CustomVertex.PositionColoredTextured(-2, 2, 0, -1, 0, 1)
        vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, -2, 0, -1, 1, 0)
        vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
    End Sub

    ''' <summary>
    ''' Both Height and Width are 8, twice RADIUS.
    ''' </summary>
    Public Overridable ReadOnly Property Height() As Single Implements Project3.IMonster.Height
        Get
            Return 2 * RADIUS
        End Get
    End Property

    Public Overridable ReadOnly Property ID() As Integer Implements Project3.IMonster.ID
        Get
            Return 5
        End Get
    End Property

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements Project3.IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(Loc.X, Loc.Y, 0)
        End Get
    End Property

    Public Overridable ReadOnly Property Width() As Single Implements Project3.IMonster.Width
        Get
            Return 2 * RADIUS
        End Get
    End Property

    ''' <summary>
    ''' A 1x1 box at Loc, which matches the point collision used by IntersectsWith.
    ''' </summary>
    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements Project3.IMonster.Rect
        Get
            Return New RectangleF(Loc, New SizeF(1, 1))
        End Get
    End Property

    ''' <summary>
    ''' Bullets cannot be damaged, so every shot type returns False.
    ''' </summary>
    Public Function Harm(ByVal Q As Project3.LevelSuite, ByVal BY As Project3.ShotTypes, ByVal ISpd As Single) As Boolean Implements Project3.IMonster.Harm
        Return False
    End Function

    ''' <summary>
    ''' Does nothing here; DirectBullet overrides it to re-aim toward a new target.
    ''' </summary>
    Public Overridable Sub Refocus(ByVal R As RectangleF, ByVal Q As LevelSuite)

    End Sub
#End Region
End Class
''' <summary>
''' A Bullet that never collides and clears its public Flying flag when its lifetime runs out.
''' </summary>
Public Class SelfBullet
    Inherits Bullet
    Public Flying As Boolean
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Vxo As Single, ByVal Vyo As Single, ByVal Axo As Single, ByVal Ayo As Single, ByVal Timeout As Integer)
        MyBase.New(Xo, Yo, Vxo, Vyo, Axo, Ayo, Timeout)
    End Sub
#Region "Interface Overrides"

    Public Overrides Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean

        Return False   'This bullet never hits anything

    End Function

    ''' <summary>
    ''' The base Move runs first, so Flying turns False on the same call in which Timeout reaches
    ''' zero or below.
    ''' </summary>
    Public Overrides Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As Project3.LevelSuite)

        MyBase.Move(R, Q)

        If Timeout <= 0 Then
            Flying = False
        End If

    End Sub
#End Region
End Class
''' <summary>
''' A Bullet aimed in a straight line at the top-left corner of the given rectangle, with speed Spd
''' and no acceleration.
''' </summary>
Public Class DirectBullet
    Inherits Bullet
    ''' <summary>
    ''' Kept so that Refocus can rebuild the velocity with the same magnitude.
    ''' </summary>
    Dim Spd As Single
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal R As System.Drawing.RectangleF, ByVal Spd As Single, ByVal Timeout As Integer)
        ' The base gets a placeholder (Spd, Spd) velocity, which the aiming below overwrites. For
        ' example, from (0,0) toward (30,40) with Spd 6, the velocity becomes (3.6, 4.8).
        MyBase.New(Xo, Yo, Spd, Spd, 0, 0, Timeout)
        Me.Spd = Spd
        Dim TV, MV, DV As Vector2
        TV = New Vector2(R.Left, R.Top)
        MV = New Vector2(Xo, Yo)
        DV = Vector2.Subtract(TV, MV)
        DV.Normalize()
        Veloc.X = DV.X * Spd
        Veloc.Y = DV.Y * Spd
    End Sub
    ''' <summary>
    ''' Re-aims from the current Loc rather than the spawn point and keeps the speed at Spd. The
    ''' existing acceleration is left unchanged.
    ''' </summary>
    Public Overrides Sub Refocus(ByVal R As RectangleF, ByVal Q As LevelSuite)
        Dim TV, MV, DV As Vector2
        TV = New Vector2(R.Left, R.Top)
        MV = New Vector2(Loc.X, Loc.Y)
        DV = Vector2.Subtract(TV, MV)
        DV.Normalize()
        Veloc.X = DV.X * Spd
        Veloc.Y = DV.Y * Spd
        Return
    End Sub
End Class
End Namespace
