' Runs a hopping enemy that waits on the ground, then jumps in an arc, moving sideways only while
' airborne and turning around when it runs into something solid. Move switches on jumping: while
' grounded it only counts frames, and while airborne it first resolves sideways collisions against
' the LevelSuite's solid lists, then applies gravity and resolves vertical ones. Draw picks one of
' four texture strips from jumping and goingleft, and Harm and Dead make only pearl shots wear it
' down.
Imports Microsoft.DirectX

Namespace Project3
Public Class Leach
    Implements IMonster
    Private mr As RectangleF
    Private internalcounter, hp As Integer
    Private goingleft As Boolean
    Private speed As Single
    Private jumping As Boolean
    Private onslope As Boolean
    Private fallspeed, initheight As Single
    Private Const MYWIDTH As Single = 17, MYHEIGHT As Single = 23, STANDHEIGHT As Single = 18, DIFFERENCE As Single = 5
    Private Const GRAVITY As Single = 1
    ''' <summary>
    ''' Slack added in the one-way platform test, and the gap left below a ceiling that the leach
    ''' hits from underneath.
    ''' </summary>
    Private Const GRAVITYTH As Single = 1.5   'Gravity threshold
    ''' <summary>
    ''' Starting vertical speed of a hop, where negative is upward; with GRAVITY 1 the leach rises
    ''' 16 + 15 + ... + 1 = 136 units over 16 frames before it starts to come down.
    ''' </summary>
    Private Const INITVELOC As Single = -16
    ''' <summary>
    ''' Number of frames spent grounded before each hop.
    ''' </summary>
    Private Const TIMEOUT As Integer = 16
    Private Const TERMINALVELOCITY As Single = 20
    Public Sub New(ByVal SourceRect As RectangleF, ByVal LeftOffset As Single, ByVal Spd As Single, ByVal TotheLeft As Boolean)

        ' The leach starts standing on top of SourceRect with its left edge LeftOffset in from
        ' SourceRect's left; jumping starts False, so the first hop comes after TIMEOUT frames.
        mr = New RectangleF(SourceRect.Left + LeftOffset, SourceRect.Top - MYHEIGHT, MYWIDTH, MYHEIGHT)
        speed = Spd
        goingleft = TotheLeft
        ' Seven pearl hits kill it, since Harm takes one hp per pearl.
        hp = 7

    End Sub
    Public Overloads Function Dead() As Boolean Implements IMonster.Dead
        ' It also counts as dead once it has fallen far enough that its bottom reaches Y 800.
        Return mr.Bottom >= 800 OrElse hp <= 0
    End Function
    Public Sub Draw(ByRef vs() As Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' The texture is cut into four equal strips: standing left 0 to 0.25, jumping left 0.25 to
        ' 0.5, standing right 0.5 to 0.75 and jumping right 0.75 to 1; the quad spans 0 to 2 in
        ' local units.
        If jumping AndAlso goingleft Then
            vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.25, 0)
            vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.25, 1)
            vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5, 0)
            vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5, 1)
        ElseIf jumping Then
            vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.75, 0)
            vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.75, 1)
            vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
            vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
        ElseIf goingleft Then
            vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
            vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
            vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.25, 0)
            vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.25, 1)
        Else
            vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, 0)
            vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5, 1)
            vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.75, 0)
            vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.75, 1)
        End If

    End Sub
    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 26
        End Get
    End Property
    Public Overloads Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' Only the airborne branch moves the leach, and no gravity is applied while grounded, so
        ' it holds its place until the next hop.
        If jumping Then  'I just found a fun way to do the leech's movement. :D
            If goingleft Then
                ' It steps left first, then pushes out of anything it overlaps: snapping its left
                ' edge to the obstacle's right edge leaves the edges only touching, which
                ' IntersectsWith does not count as overlap, and the direction flips for the next
                ' hop.
                mr.Offset(-speed, 0)
                For Each WL As RectangleF In Q.Walls
                    If mr.IntersectsWith(WL) Then
                        mr.Offset(WL.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                For Each EWL As RectangleF In Q.Extrawalls
                    If mr.IntersectsWith(EWL) Then
                        mr.Offset(EWL.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                For Each GWL As RectangleF In Q.Groundwalls
                    If mr.IntersectsWith(GWL) Then
                        mr.Offset(GWL.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                For Each GL As RectangleF In Q.Glasses
                    If mr.IntersectsWith(GL) Then
                        mr.Offset(GL.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                For Each CR As RectangleF In Q.Crates
                    If mr.IntersectsWith(CR) Then
                        mr.Offset(CR.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                For Each EB As RectangleF In Q.EyeBeams
                    If mr.IntersectsWith(EB) Then
                        mr.Offset(EB.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                For Each CS As RectangleF In Q.CrossStays
                    If mr.IntersectsWith(CS) Then
                        mr.Offset(CS.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                ' The gates of both switch lists block it just like walls.
                For Each WG As OpenerSwitch In Q.RTDs
                    If mr.IntersectsWith(WG.Gate) Then
                        mr.Offset(WG.Gate.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
                For Each WG As OpenerSwitch In Q.Pneumos
                    If mr.IntersectsWith(WG.Gate) Then
                        mr.Offset(WG.Gate.Right - mr.Left, 0)
                        goingleft = False
                    End If
                Next
            Else
                ' This mirrors the left case: the right edge snaps to the obstacle's left edge and
                ' the leach turns to face left.
                mr.Offset(speed, 0)
                For Each WL As RectangleF In Q.Walls
                    If mr.IntersectsWith(WL) Then
                        mr.Offset(WL.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next
                For Each CR As RectangleF In Q.Crates
                    If mr.IntersectsWith(CR) Then
                        mr.Offset(CR.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next
                For Each EWL As RectangleF In Q.Extrawalls
                    If mr.IntersectsWith(EWL) Then
                        mr.Offset(EWL.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next
                For Each GL As RectangleF In Q.Glasses
                    If mr.IntersectsWith(GL) Then
                        mr.Offset(GL.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next
                For Each GWL As RectangleF In Q.Groundwalls
                    If mr.IntersectsWith(GWL) Then
                        mr.Offset(GWL.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next
                For Each CS As RectangleF In Q.CrossStays
                    If mr.IntersectsWith(CS) Then
                        mr.Offset(CS.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next
                For Each EB As RectangleF In Q.EyeBeams
                    If mr.IntersectsWith(EB) Then
                        mr.Offset(EB.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next
                For Each WG As OpenerSwitch In Q.RTDs
                    If mr.IntersectsWith(WG.Gate) Then
                        mr.Offset(WG.Gate.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next
                For Each WG As OpenerSwitch In Q.Pneumos
                    If mr.IntersectsWith(WG.Gate) Then
                        mr.Offset(WG.Gate.Left - mr.Right, 0)
                        goingleft = True
                    End If
                Next
            End If
            'Then, I must take care of falling :D
            mr.Offset(0, fallspeed)
            ' Gravity is added after the vertical move, so the tests below see next frame's speed;
            ' the cap keeps a descent to at most 20 units per frame.
            fallspeed += GRAVITY
            If fallspeed >= TERMINALVELOCITY Then fallspeed = TERMINALVELOCITY
            For Each PF As RectangleF In Q.Platforms
                ' Platforms are one-way: the leach lands only if its bottom is now at or past the
                ' top and, allowing GRAVITYTH of slack, was not past it before this move. For
                ' example, bottom 98 with fallspeed 4 moves to 102 and fallspeed becomes 5;
                ' against a top of 100, 102 - 5 - 1.5 = 95.5 is not past 100, so it lands and is
                ' snapped to bottom 100.
                If mr.Bottom >= PF.Top AndAlso mr.Bottom - fallspeed - GRAVITYTH <= PF.Top Then
                    If mr.Left < PF.Right AndAlso mr.Right > PF.Left Then
                        mr.Offset(0, PF.Top - mr.Bottom)
                        jumping = False
                    End If
                End If
            Next
            For Each WL As RectangleF In Q.Walls
                ' Walls, extra walls, crates, eye beams, cross stays and both gate lists are solid
                ' from above and below, and touching edges count here. When falling (fallspeed
                ' above 0) it lands on the top; when rising or at zero speed it hits the
                ' underside, is pushed GRAVITYTH below it and has its speed zeroed so gravity
                ' turns it back down. Landing leaves fallspeed as it is, because the next hop
                ' overwrites it with INITVELOC.
                If mr.Bottom >= WL.Top AndAlso mr.Top <= WL.Bottom Then
                    If mr.Left < WL.Right AndAlso mr.Right > WL.Left Then
                        If fallspeed > 0 Then
                            mr.Offset(0, WL.Top - mr.Bottom)
                            jumping = False
                        Else
                            mr.Offset(0, WL.Bottom - mr.Top + GRAVITYTH)
                            fallspeed = 0
                        End If
                    End If
                End If
            Next
            For Each EWL As RectangleF In Q.Extrawalls
                If mr.Bottom >= EWL.Top AndAlso mr.Top <= EWL.Bottom Then
                    If mr.Left < EWL.Right AndAlso mr.Right > EWL.Left Then
                        If fallspeed > 0 Then
                            mr.Offset(0, EWL.Top - mr.Bottom)
                            jumping = False
                        Else
                            mr.Offset(0, EWL.Bottom - mr.Top + GRAVITYTH)
                            fallspeed = 0
                        End If
                    End If
                End If
            Next
            For Each CR As RectangleF In Q.Crates
                If mr.Bottom >= CR.Top AndAlso mr.Top <= CR.Bottom Then
                    If mr.Left < CR.Right AndAlso mr.Right > CR.Left Then
                        If fallspeed > 0 Then
                            mr.Offset(0, CR.Top - mr.Bottom)
                            jumping = False
                        Else
                            mr.Offset(0, CR.Bottom - mr.Top + GRAVITYTH)
                            fallspeed = 0
                        End If
                    End If
                End If
            Next
            For Each EB As RectangleF In Q.EyeBeams
                If mr.Bottom >= EB.Top AndAlso mr.Top <= EB.Bottom Then
                    If mr.Left < EB.Right AndAlso mr.Right > EB.Left Then
                        If fallspeed > 0 Then
                            mr.Offset(0, EB.Top - mr.Bottom)
                            jumping = False
                        Else
                            mr.Offset(0, EB.Bottom - mr.Top + GRAVITYTH)
                            fallspeed = 0
                        End If
                    End If
                End If
            Next
            For Each CS As RectangleF In Q.CrossStays
                If mr.Bottom >= CS.Top AndAlso mr.Top <= CS.Bottom Then
                    If mr.Left < CS.Right AndAlso mr.Right > CS.Left Then
                        If fallspeed > 0 Then
                            mr.Offset(0, CS.Top - mr.Bottom)
                            jumping = False
                        Else
                            mr.Offset(0, CS.Bottom - mr.Top + GRAVITYTH)
                            fallspeed = 0
                        End If
                    End If
                End If
            Next
            ' Ground walls and glass can only be landed on: the leach is snapped onto their top
            ' whichever way it is moving, even when it rises into them from below.
            For Each GWL As RectangleF In Q.Groundwalls
                If mr.Bottom >= GWL.Top AndAlso mr.Top <= GWL.Bottom Then
                    If mr.Left < GWL.Right AndAlso mr.Right > GWL.Left Then
                        mr.Offset(0, GWL.Top - mr.Bottom)
                        jumping = False
                    End If
                End If
            Next
            For Each GL As RectangleF In Q.Glasses
                If mr.Bottom >= GL.Top AndAlso mr.Top <= GL.Bottom Then
                    If mr.Left < GL.Right AndAlso mr.Right > GL.Left Then
                        mr.Offset(0, GL.Top - mr.Bottom)
                        jumping = False
                    End If
                End If
            Next
            For Each WG As OpenerSwitch In Q.RTDs
                If mr.Bottom >= WG.Gate.Top AndAlso mr.Top <= WG.Gate.Bottom Then
                    If mr.Left < WG.Gate.Right AndAlso mr.Right > WG.Gate.Left Then
                        If fallspeed > 0 Then
                            mr.Offset(0, WG.Gate.Top - mr.Bottom)
                            jumping = False
                        Else
                            mr.Offset(0, WG.Gate.Bottom - mr.Top + GRAVITYTH)
                            fallspeed = 0
                        End If
                    End If
                End If
            Next
            For Each WG As OpenerSwitch In Q.Pneumos
                If mr.Bottom >= WG.Gate.Top AndAlso mr.Top <= WG.Gate.Bottom Then
                    If mr.Left < WG.Gate.Right AndAlso mr.Right > WG.Gate.Left Then
                        If fallspeed > 0 Then
                            mr.Offset(0, WG.Gate.Top - mr.Bottom)
                            jumping = False
                        Else
                            mr.Offset(0, WG.Gate.Bottom - mr.Top + GRAVITYTH)
                            fallspeed = 0
                        End If
                    End If
                End If
            Next
        Else
            ' While grounded it counts frames and launches a hop every TIMEOUT frames, then
            ' restarts the counter from zero.
            internalcounter += 1
            If internalcounter >= TIMEOUT Then
                jumping = True
                fallspeed = INITVELOC
                initheight = mr.Bottom
                internalcounter = 0
            End If
        End If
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

    Public Overloads Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        ' Only pearl shots hurt: each takes one hp, plays the hit sound and returns True, while
        ' any other shot plays the pass-through sound and returns False.
        If BY = ShotTypes.Pearl Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        Else
            Q.SonicEvents.Add(SonicEventType.ShotThru)
            Return False
        End If
    End Function
End Class
End Namespace
