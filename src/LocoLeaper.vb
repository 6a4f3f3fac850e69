' A hopping enemy that waits on a surface until the player comes near, then makes a two-hop attack
' and fires projectiles whenever a hop's vertical speed reaches zero. Move runs a small state
' machine over attacking, jumping and goingleft. The proximity test arms the attack, and the next
' call launches a hop. Later calls step the arc and resolve collisions against the level's blocker
' collections, and a landing either turns the leaper for a second hop or ends the attack. Draw,
' Width, Harm and Dead read the shared rectangle mr, the flags and hp, so they reflect whatever
' state the last Move left.
Option Strict On

Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports System.Math
Imports System.Drawing

Namespace Project3
Public Class LocoLeaper
    Implements IMonster

    ''' <summary>
    ''' Hit points start at 4 and can go below zero, because Harm subtracts without clamping and
    ''' Dead tests hp &lt;= 0.
    ''' </summary>
    Dim hp As Integer
    ''' <summary>
    ''' Position and collision rectangle in level units. Its size stays SITWIDTH by MYHEIGHT in
    ''' every state; only Move changes its location.
    ''' </summary>
    Private mr As RectangleF
    ''' <summary>
    ''' True from the call that launches a hop until a landing test clears it.
    ''' </summary>
    Private jumping As Boolean
    ''' <summary>
    ''' Set by the proximity test in Move and cleared only after a landing while goingleft is
    ''' already False.
    ''' </summary>
    Private attacking As Boolean
    ''' <summary>
    ''' Direction of the current hop; Draw also uses it to choose the leftward texture strips.
    ''' </summary>
    Private goingleft As Boolean
    ''' <summary>
    ''' Per-frame displacement during a hop: vx is -1 or 1, and vy starts at -8 and grows by 0.5
    ''' each frame.
    ''' </summary>
    Private vx As Single
    Private vy As Single
    Private Const MYHEIGHT As Single = 21.0F
    Private Const SITWIDTH As Single = 23.0F
    ''' <summary>
    ''' Returned only through Width; mr keeps SITWIDTH even while jumping.
    ''' </summary>
    Private Const JUMPWIDTH As Single = 36.0F
    ''' <summary>
    ''' Never reset, so the four-shot pattern in Move carries on from hop to hop and from attack to
    ''' attack.
    ''' </summary>
    Private internalcounter As Integer
    ''' <summary>
    ''' Detection reach measured between top-left corners. The tests are strict, so a player exactly
    ''' 150 units away horizontally or 60 vertically is not detected.
    ''' </summary>
    Private Const XAZ As Single = 150
    Private Const YAZ As Single = 60
    ''' <summary>
    ''' Places the leaper's bottom edge on Source.Top, shifted Leftoffset units right from
    ''' Source.Left. For example, Source at (100, 300) with offset 5 gives mr = (105, 279, 23, 21).
    ''' </summary>
    Sub New(ByVal Source As RectangleF, ByVal Leftoffset As Single)
        mr = New RectangleF(Source.Left + Leftoffset, Source.Top - MYHEIGHT, SITWIDTH, MYHEIGHT)
        hp = 4
    End Sub
    Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function
    ''' <summary>
    ''' Writes exactly four vertices at CI through CI+3, so the caller must reserve that many slots.
    ''' The quad spans 0 to 2 in X and Y, with the full V range. The U range picks the frame:
    ''' sitting left 0–0.2, jumping left 0.2–0.5, sitting right 0.5–0.7, jumping right 0.7–1.
    ''' </summary>
    Sub Draw(ByRef vs As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(), ByVal CI As Integer) Implements IMonster.Draw
        If jumping Then
            If goingleft Then
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.2, 0)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.2, 1)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5, 0)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5, 1)
            Else
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.7, 0)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.7, 1)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
            End If
        Else
            If goingleft Then
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.2, 0)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.2, 1)
            Else
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, 0)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5, 1)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.7, 0)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.7, 1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Every shot type queues the same ShotHit sound and returns True. Only the damage differs:
    ''' Aquabullet 1, ShockWave 4, Stonebullet and Plasma 10, anything else 2. Against the starting
    ''' 4 hp, that means four Aquabullets, two default shots, or one of the others.
    ''' </summary>
    Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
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
        Return True
    End Function
    ''' <summary>
    ''' Tests against mr, so the wider Width reported while jumping plays no part in hit detection.
    ''' </summary>
    Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return R.IntersectsWith(mr)
    End Function
    ''' <summary>
    ''' R is the player's rectangle and Q supplies the blocker lists and the monster list for new
    ''' shots. Each call advances one frame in one of three branches: idle detection, hop launch, or
    ''' hop in flight.
    ''' </summary>
    Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        If attacking Then
            If jumping Then
                ' The horizontal step is resolved before the vertical one, so the landing tests
                ' see the corrected X. Any overlap snaps the leaper back to the blocker's near edge
                ' and clears goingleft, whichever way the leap was heading, so the next landing
                ' ends the attack.
                mr.X += vx
                Dim Wall As System.Drawing.RectangleF
                For Each Wall In Q.Walls
                    If mr.IntersectsWith(Wall) Then
                        If vx > 0 Then mr.Offset(Wall.Left - mr.Right, 0) Else mr.Offset(Wall.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                For Each Wall In Q.Extrawalls
                    If mr.IntersectsWith(Wall) Then
                        If vx > 0 Then mr.Offset(Wall.Left - mr.Right, 0) Else mr.Offset(Wall.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                For Each Wall In Q.Crates
                    If mr.IntersectsWith(Wall) Then
                        If vx > 0 Then mr.Offset(Wall.Left - mr.Right, 0) Else mr.Offset(Wall.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                For Each Wall In Q.Glasses
                    If mr.IntersectsWith(Wall) Then
                        If vx > 0 Then mr.Offset(Wall.Left - mr.Right, 0) Else mr.Offset(Wall.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                For Each Wall In q.EyeBeams
                    If mr.IntersectsWith(Wall) Then
                        If vx > 0 Then mr.Offset(Wall.Left - mr.Right, 0) Else mr.Offset(Wall.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                For Each Wall In q.CrossStays
                    If mr.IntersectsWith(Wall) Then
                        If vx > 0 Then mr.Offset(Wall.Left - mr.Right, 0) Else mr.Offset(Wall.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                For Each Wall In q.Groundwalls
                    If mr.IntersectsWith(Wall) Then
                        If vx > 0 Then mr.Offset(Wall.Left - mr.Right, 0) Else mr.Offset(Wall.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                ' Gates of both opener collections block sideways movement the same way as walls,
                ' but they are not checked in the vertical pass.
                For Each Opener As OpenerSwitch In Q.RTDs
                    If mr.IntersectsWith(Opener.Gate) Then
                        If vx > 0 Then mr.Offset(Opener.Gate.Left - mr.Right, 0) Else mr.Offset(Opener.Gate.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                For Each Opener As OpenerSwitch In Q.Pneumos
                    If mr.IntersectsWith(Opener.Gate) Then
                        If vx > 0 Then mr.Offset(Opener.Gate.Left - mr.Right, 0) Else mr.Offset(Opener.Gate.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                ' Position moves by the old vy before gravity is added. Starting from -8, the
                ' leaper rises 8 + 7.5 + … + 0.5 = 68 units over 16 frames, after which vy is
                ' exactly 0, since multiples of 0.5 are exact in Single.
                mr.Y += vy
                vy += 0.5F
                For Each Platform As RectangleF In Q.Platforms
                    ' A platform catches the leaper only if its bottom crossed the platform's top this
                    ' frame. vy already holds next frame's speed, so mr.Bottom - vy - 2 is the
                    ' previous bottom minus 2.5, which gives 2.5 units of slack. Platforms and
                    ' ground walls land it whatever the sign of vy.
                    If mr.Bottom >= Platform.Top AndAlso mr.Bottom - vy - 2 <= Platform.Top Then
                        If mr.Left < Platform.Right AndAlso mr.Right > Platform.Left Then
                            mr.Offset(0, Platform.Top - mr.Bottom)
                            jumping = False
                        End If
                    End If
                Next
                ' Solid blockers are two-sided. A falling leaper lands on top, and a rising one is
                ' stopped under the underside. The rising test uses the previous top plus 1.5 as
                ' slack: with old vy -5.5, the new vy is -5, and mr.Top + 5 + 2 is the old top +
                ' 1.5.
                For Each Platform As RectangleF In Q.Walls
                    If (vy > 0 AndAlso mr.Bottom >= Platform.Top AndAlso mr.Bottom - vy - 2 <= Platform.Top) OrElse (vy <= 0 AndAlso mr.Top <= Platform.Bottom AndAlso mr.Top - vy + 2 >= Platform.Bottom) Then
                        If mr.Left < Platform.Right AndAlso mr.Right > Platform.Left Then
                            If vy > 0 Then
                                mr.Offset(0, Platform.Top - mr.Bottom)
                                jumping = False
                            Else
                                ' The extra 2 leaves a gap below the underside. Zeroing vy makes
                                ' the vy = 0 branch below fire a shot on this same frame, just as
                                ' at a natural apex.
                                mr.Offset(0, Platform.Bottom - mr.Top + 2)
                                vy = 0
                            End If
                        End If
                    End If
                Next
                For Each Platform As RectangleF In Q.Extrawalls
                    If (vy > 0 AndAlso mr.Bottom >= Platform.Top AndAlso mr.Bottom - vy - 2 <= Platform.Top) OrElse (vy <= 0 AndAlso mr.Top <= Platform.Bottom AndAlso mr.Top - vy + 2 >= Platform.Bottom) Then
                        If mr.Left < Platform.Right AndAlso mr.Right > Platform.Left Then
                            If vy > 0 Then
                                mr.Offset(0, Platform.Top - mr.Bottom)
                                jumping = False
                            Else
                                mr.Offset(0, Platform.Bottom - mr.Top + 2)
                                vy = 0
                            End If
                        End If
                    End If
                Next
                For Each Platform As RectangleF In Q.Crates
                    If (vy > 0 AndAlso mr.Bottom >= Platform.Top AndAlso mr.Bottom - vy - 2 <= Platform.Top) OrElse (vy <= 0 AndAlso mr.Top <= Platform.Bottom AndAlso mr.Top - vy + 2 >= Platform.Bottom) Then
                        If mr.Left < Platform.Right AndAlso mr.Right > Platform.Left Then
                            If vy > 0 Then
                                mr.Offset(0, Platform.Top - mr.Bottom)
                                jumping = False
                            Else
                                mr.Offset(0, Platform.Bottom - mr.Top + 2)
                                vy = 0
                            End If
                        End If
                    End If
                Next
                ' Ground walls, like platforms, only catch a leaper coming down onto their top;
                ' they have no ceiling case.
                For Each Platform As RectangleF In Q.Groundwalls
                    If mr.Bottom >= Platform.Top AndAlso mr.Bottom - vy - 2 <= Platform.Top Then
                        If mr.Left < Platform.Right AndAlso mr.Right > Platform.Left Then
                            mr.Offset(0, Platform.Top - mr.Bottom)
                            jumping = False
                        End If
                    End If
                Next
                For Each Wall In q.EyeBeams
                    If (vy > 0 AndAlso mr.Bottom >= Wall.Top AndAlso mr.Bottom - vy - 2 <= Wall.Top) OrElse (vy <= 0 AndAlso mr.Top <= Wall.Bottom AndAlso mr.Top - vy + 2 >= Wall.Bottom) Then
                        If mr.Left < Wall.Right AndAlso mr.Right > Wall.Left Then
                            If vy > 0 Then
                                mr.Offset(0, Wall.Top - mr.Bottom)
                                jumping = False
                            Else
                                mr.Offset(0, Wall.Bottom - mr.Top + 2)
                                vy = 0
                            End If
                        End If
                    End If
                Next
                For Each Wall In q.CrossStays
                    If (vy > 0 AndAlso mr.Bottom >= Wall.Top AndAlso mr.Bottom - vy - 2 <= Wall.Top) OrElse (vy <= 0 AndAlso mr.Top <= Wall.Bottom AndAlso mr.Top - vy + 2 >= Wall.Bottom) Then
                        If mr.Left < Wall.Right AndAlso mr.Right > Wall.Left Then
                            If vy > 0 Then
                                mr.Offset(0, Wall.Top - mr.Bottom)
                                jumping = False
                            Else
                                mr.Offset(0, Wall.Bottom - mr.Top + 2)
                                vy = 0
                            End If
                        End If
                    End If
                Next
                For Each Wall In q.Glasses
                    If (vy > 0 AndAlso mr.Bottom >= Wall.Top AndAlso mr.Bottom - vy - 2 <= Wall.Top) OrElse (vy <= 0 AndAlso mr.Top <= Wall.Bottom AndAlso mr.Top - vy + 2 >= Wall.Bottom) Then
                        If mr.Left < Wall.Right AndAlso mr.Right > Wall.Left Then
                            If vy > 0 Then
                                mr.Offset(0, Wall.Top - mr.Bottom)
                                jumping = False
                            Else
                                mr.Offset(0, Wall.Bottom - mr.Top + 2)
                                vy = 0
                            End If
                        End If
                    End If
                Next
                ' A landing with goingleft still True only turns the leaper, so the next call
                ' launches a rightward hop. A landing after the rightward hop, or after a sideways
                ' collision cleared goingleft, ends the attack and returns to proximity detection.
                If Not jumping Then
                    jumping = False
                    If goingleft Then
                        goingleft = False
                    Else
                        attacking = False
                    End If
                ElseIf vy = 0 Then
                    internalcounter += 1
                    Dim leftright As Single
                    ' Aims at the player's side by comparing left edges. Equal X counts as the
                    ' player being on the left.
                    If mr.X < R.X Then leftright = 1.0F Else leftright = -1.0F
                    ' The counter is incremented before the Mod, so the pattern runs 1, 2, 3, 0.
                    ' The fourth argument is -3 on the first shot of a cycle, 0 on the second and
                    ' fourth, and 3 on the third.
                    Select Case internalcounter Mod 4
                        Case 0, 2
                            ' Shots spawn 10 units in from the left edge and 1 unit above the
                            ' bottom (height 21). The third argument, 3 * leftright + 1, is 4
                            ' toward a player on the right and -2 toward one on the left.
                            Q.Monsters.Add(New Aquabullet(mr.X + 10, mr.Y + 20, 3 * leftright + 1, 0, 0, 0, 120))
                        Case 1
                            Q.Monsters.Add(New Aquabullet(mr.X + 10, mr.Y + 20, 3 * leftright + 1, -3, 0, 0, 120))
                        Case 3
                            Q.Monsters.Add(New Aquabullet(mr.X + 10, mr.Y + 20, 3 * leftright + 1, 3, 0, 0, 120))
                    End Select
                End If
            Else
                ' Launch happens on the call after arming or after a landing. No movement is
                ' applied on this frame; the arc starts on the next call.
                jumping = True
                vy = -8.0F
                If goingleft Then
                    vx = -1.0F
                Else
                    vx = 1.0F
                End If
            End If
        Else
            ' Detection is a box test on top-left corners. For example, with mr at (200, 300), a
            ' player at X 51–349 and Y 241–359 arms the attack. The first hop always heads left.
            If R.X - mr.X < XAZ AndAlso mr.X - R.X < XAZ AndAlso R.Y - mr.Y < YAZ AndAlso mr.Y - R.Y < YAZ Then
                attacking = True
                goingleft = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reports the top-left corner of mr with Z fixed at 0.
    ''' </summary>
    ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0)
        End Get
    End Property
    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property
    ''' <summary>
    ''' Reflects only the jumping flag; the collision rectangle's width does not change.
    ''' </summary>
    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            If jumping Then Return JUMPWIDTH Else Return SITWIDTH
        End Get
    End Property
    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    ''' <summary>
    ''' Constant identifier for this monster type; it does not depend on instance state.
    ''' </summary>
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 35
        End Get
    End Property
End Class
End Namespace
