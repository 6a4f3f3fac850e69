' Runs a walking enemy that patrols the top of one block, jumps when it runs into an obstacle and
' falls under gravity, all driven by one Move call per frame against the level's rectangle lists.
' Move first steps sideways and pushes the hit box out of every blocking list. It then decides
' whether to start a fall or jump, turn around, or carry on. While airborne it lands on, or bumps
' its head under, those same rectangles. Draw and Harm only read or change the state Move leaves
' behind: the facing, the animation counter and the hit points.
Imports Microsoft.DirectX

Namespace Project3
Public Class EvilCoffee
    Implements IMonster
    ''' <summary>
    ''' Hit box in level coordinates; its top-left corner is what Position reports, and every
    ''' collision test and push-out below moves this rectangle.
    ''' </summary>
    Private mr As New RectangleF
    Private Const MYWIDTH As Single = 19.0F
    Private Const MYHEIGHT As Single = 34.0F
    ''' <summary>
    ''' Negative because Y grows downward here (falling adds positive speed); with +0.7 gravity per
    ''' frame a jump climbs for 23 frames, since -16 + 23 * 0.7 = 0.1.
    ''' </summary>
    Private Const JUMPSPD As Single = -16.0F
    ''' <summary>
    ''' Length of the walk cycle; Draw divides the counter by 4, so each of the 4 walk frames shows
    ''' for 4 updates.
    ''' </summary>
    Private Const NUMFRAMES As Integer = 16
    Private internalcounter As Integer
    Private goingleft As Boolean
    ''' <summary>
    ''' Horizontal limits of the surface being walked on; crossing the far limit starts a fall, and
    ''' every landing replaces both with the new block's edges.
    ''' </summary>
    Private leftEdge As Single, rightEdge As Single
    Private spd As Single
    Private falling As Boolean
    Private onslope As Boolean
    Private fallspeed As Single
    Private hp As Integer
    ''' <summary>
    ''' X at which the last wall hit triggered a jump, so a second hit at the same X turns the
    ''' monster around instead of jumping again.
    ''' </summary>
    Private collideX As Single

    ''' <summary>
    ''' Stands the monster on top of SourceRect, LeftOffset in from its left edge, and patrols that
    ''' rectangle's width.
    ''' </summary>
    Sub New(ByVal SourceRect As RectangleF, ByVal LeftOffset As Single, ByVal MovingLeft As Boolean, ByVal Speed As Single)
        mr = New RectangleF(SourceRect.Left + LeftOffset, SourceRect.Top - MYHEIGHT, MYWIDTH, MYHEIGHT)
        leftEdge = SourceRect.Left
        rightEdge = SourceRect.Right
        goingleft = MovingLeft
        spd = 1.0F
        ' Starting at 15 makes the first Move wrap the counter to 0.
        internalcounter = 15
        hp = 7
    End Sub
    ''' <summary>
    ''' Places the monster at an explicit top-left point with explicit patrol limits LE and RE; here
    ''' spd takes the Speed argument.
    ''' </summary>
    Sub New(ByVal LocX As Single, ByVal LocY As Single, ByVal LE As Single, ByVal RE As Single, ByVal movingleft As Boolean, ByVal Speed As Single)
        mr = New RectangleF(LocX, LocY, MYWIDTH, MYHEIGHT)
        Me.leftEdge = LE
        Me.rightEdge = RE
        goingleft = movingleft
        spd = Speed
        internalcounter = 15
        hp = 7
    End Sub

    Function Dead() As Boolean Implements IMonster.Dead
        ' Hit points start at 7, so for example one Stonebullet (7) or four Aquabullets (7, 5, 3,
        ' 1, -1) finish it.
        Dead = (hp <= 0)
    End Function

    ''' <summary>
    ''' R is not read here; only the LevelSuite's rectangle lists steer the movement, and fall state
    ''' carries over from frame to frame.
    ''' </summary>
    Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        Dim hitawall As Boolean = False
        Dim w As RectangleF
        If goingleft Then
            mr.Offset(-spd, 0)

            ' Each overlapping rectangle snaps the left side of the box to its right side;
            ' Platforms are absent from these lists, so they never block sideways movement.
            For Each w In Q.Walls
                If mr.IntersectsWith(w) Then
                    mr.Offset(w.Right - mr.Left, 0)
                    hitawall = True
                End If
            Next
            For Each w In Q.Extrawalls
                If mr.IntersectsWith(w) Then
                    mr.Offset(w.Right - mr.Left, 0)
                    hitawall = True
                End If
            Next

            For Each w In Q.EyeBeams
                If mr.IntersectsWith(w) Then
                    mr.Offset(w.Right - mr.Left, 0)
                    hitawall = True
                End If
            Next

            For Each w In Q.CrossStays
                If mr.IntersectsWith(w) Then
                    mr.Offset(w.Right - mr.Left, 0)
                    hitawall = True
                End If
            Next
            For Each w In Q.Groundwalls
                If mr.IntersectsWith(w) Then
                    mr.Offset(w.Right - mr.Left, 0)
                    hitawall = True
                End If
            Next
            For Each w In Q.Glasses
                If mr.IntersectsWith(w) Then
                    mr.Offset(w.Right - mr.Left, 0)
                    hitawall = True
                End If
            Next
            For Each w In Q.Crates
                If mr.IntersectsWith(w) Then
                    mr.Offset(w.Right - mr.Left, 0)
                    hitawall = True
                End If
            Next

            ' Only grounded monsters react: walking off the left edge starts a fall with fallspeed
            ' still 0, while a wall hit starts a jump at JUMPSPD.
            If Not falling Then
                If mr.Right <= leftEdge Then
                    falling = True
                Else
                    If hitawall Then
                        ' Equal X means the last jump came back to the same wall without clearing
                        ' it, so the monster turns and clears collideX to allow a later jump.
                        If mr.X = collideX Then
                            goingleft = False
                            collideX = 0
                        Else
                            collideX = mr.X
                            falling = True
                            fallspeed = JUMPSPD
                        End If
                    End If
                End If
            End If
        Else
            ' Mirror of the left branch: overlaps snap the right side of the box to each
            ' obstacle's left side, and the edge test uses rightEdge.
            mr.Offset(spd, 0)
            ' go the other way
            For Each w In Q.Walls
                If mr.IntersectsWith(w) Then
                    mr.Offset(w.Left - mr.Right, 0)
                    hitawall = True
                End If
            Next
            For Each w In Q.Extrawalls
                If mr.IntersectsWith(w) Then
                    mr.Offset(w.Left - mr.Right, 0)
                    hitawall = True
                End If
            Next
            For Each w In Q.EyeBeams
                If mr.IntersectsWith(w) Then
                    mr.Offset(w.Left - mr.Right, 0)
                    hitawall = True
                End If
            Next
            For Each w In Q.CrossStays
                If mr.IntersectsWith(w) Then
                    mr.Offset(w.Left - mr.Right, 0)
                    hitawall = True
                End If
            Next
            For Each w In Q.Groundwalls
                If mr.IntersectsWith(w) Then
                    mr.Offset(w.Left - mr.Right, 0)
                    hitawall = True
                End If
            Next
            For Each w In Q.Glasses
                If mr.IntersectsWith(w) Then
                    mr.Offset(w.Left - mr.Right, 0)
                    hitawall = True
                End If
            Next
            For Each w In Q.Crates
                If mr.IntersectsWith(w) Then
                    mr.Offset(w.Left - mr.Right, 0)
                    hitawall = True
                End If
            Next
            If Not falling Then
                If mr.Left >= rightEdge Then
                    falling = True
                Else
                    If hitawall Then
                        If mr.X = collideX Then
                            goingleft = True
                            collideX = 0
                        Else
                            collideX = mr.X
                            falling = True
                            fallspeed = JUMPSPD
                        End If
                    End If
                End If
            End If
        End If
        ' Vertical motion also applies during a jump, because a jump is just a fall that starts
        ' with negative speed.
        If falling Then
            ' Moves by the current speed plus half of this frame's gravity step, then adds the
            ' full 0.7 gravity, with speed capped at 40 per frame.
            mr.Offset(0, fallspeed + 0.35F)
            fallspeed += 0.7F
            If fallspeed >= 40.0F Then fallspeed = 40.0F
            Dim w2 As RectangleF

            For Each w2 In Q.Platforms
                ' One-way landing: the bottom must have reached the platform top without having
                ' been more than about one frame's drop below it, and must overlap it
                ' horizontally. Rising through a platform (fallspeed <= 0) does nothing.
                If mr.Bottom >= w2.Top AndAlso mr.Bottom - fallspeed - 1.05F <= w2.Top Then
                    If mr.Left < w2.Right AndAlso mr.Right > w2.Left Then
                        If fallspeed > 0 Then
                            falling = False
                            fallspeed = 0
                            leftEdge = w2.Left
                            rightEdge = w2.Right
                            mr.Offset(0, w2.Top - mr.Bottom)
                        End If
                    End If
                End If
            Next
            ' Solid blocks: overlap while descending lands on the block's top and adopts its edges
            ' as patrol limits; overlap while rising stops the climb and places the top 1 unit
            ' below the block.
            For Each w2 In Q.Walls
                If mr.IntersectsWith(w2) Then
                    If fallspeed > 0 Then
                        falling = False
                        fallspeed = 0
                        leftEdge = w2.Left
                        rightEdge = w2.Right
                        mr.Offset(0, w2.Top - mr.Bottom)
                    Else
                        fallspeed = 0
                        mr.Offset(0, w2.Bottom - mr.Top + 1.0F)
                    End If
                End If
            Next
            For Each w2 In Q.Groundwalls
                If mr.IntersectsWith(w2) Then
                    If fallspeed > 0 Then
                        falling = False
                        fallspeed = 0
                        leftEdge = w2.Left
                        rightEdge = w2.Right
                        mr.Offset(0, w2.Top - mr.Bottom)
                    Else
                        fallspeed = 0
                        mr.Offset(0, w2.Bottom - mr.Top + 1.0F)
                    End If
                End If
            Next
            For Each w2 In Q.Crates
                If mr.IntersectsWith(w2) Then
                    If fallspeed > 0 Then
                        falling = False
                        fallspeed = 0
                        leftEdge = w2.Left
                        rightEdge = w2.Right
                        mr.Offset(0, w2.Top - mr.Bottom)
                    Else
                        fallspeed = 0
                        mr.Offset(0, w2.Bottom - mr.Top + 1.0F)
                    End If
                End If
            Next
            For Each w2 In Q.Glasses
                If mr.IntersectsWith(w2) Then
                    If fallspeed > 0 Then
                        falling = False
                        fallspeed = 0
                        leftEdge = w2.Left
                        rightEdge = w2.Right
                        mr.Offset(0, w2.Top - mr.Bottom)
                    Else
                        fallspeed = 0
                        mr.Offset(0, w2.Bottom - mr.Top + 1.0F)
                    End If
                End If
            Next
            For Each w2 In Q.Extrawalls
                If mr.IntersectsWith(w2) Then
                    If fallspeed > 0 Then
                        falling = False
                        fallspeed = 0
                        leftEdge = w2.Left
                        rightEdge = w2.Right
                        mr.Offset(0, w2.Top - mr.Bottom)
                    Else
                        fallspeed = 0
                        mr.Offset(0, w2.Bottom - mr.Top + 1.0F)
                    End If
                End If
            Next
            For Each w2 In Q.EyeBeams
                If mr.IntersectsWith(w2) Then
                    If fallspeed > 0 Then
                        falling = False
                        fallspeed = 0
                        leftEdge = w2.Left
                        rightEdge = w2.Right
                        mr.Offset(0, w2.Top - mr.Bottom)
                    Else
                        fallspeed = 0
                        mr.Offset(0, w2.Bottom - mr.Top + 1.0F)
                    End If
                End If
            Next
            For Each w2 In Q.CrossStays
                If mr.IntersectsWith(w2) Then
                    If fallspeed > 0 Then
                        falling = False
                        fallspeed = 0
                        leftEdge = w2.Left
                        rightEdge = w2.Right
                        mr.Offset(0, w2.Top - mr.Bottom)
                    Else
                        fallspeed = 0
                        mr.Offset(0, w2.Bottom - mr.Top + 1.0F)
                    End If
                End If
            Next

        End If

        ' Advances the walk animation every update, whether walking or airborne, cycling 0 to 15.
        internalcounter += 1
        If internalcounter >= NUMFRAMES Then internalcounter = 0
    End Sub

    Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        IntersectsWith = mr.IntersectsWith(R)
    End Function

    Sub Draw(ByRef vs() As Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' Picks one of 8 equal columns (0.125 wide) in the texture: 0 to 3 facing left, 4 to 7
        ' facing right. For example, counter 13 facing right gives 3 + 4 = 7, so u runs from 0.875
        ' to 1.0.
        Dim ack As Integer = internalcounter >> 2
        If Not goingleft Then ack += 4
        ' Fills four vertices of a 2x2 unit quad starting at CI with colour -1 (all bits set) and
        ' v from 0 to 1; the caller must leave room for CI + 3.
        vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, ack * 0.125F, 0)
        vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2.0F, 0, -1, ack * 0.125F, 1)
        vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2.0F, 0, 0, -1, (ack + 1) * 0.125F, 0)
        vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2.0F, 2.0F, 0, -1, (ack + 1) * 0.125F, 1)
    End Sub

    ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Height = MYHEIGHT
        End Get
    End Property

    ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 103
        End Get
    End Property

    ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0.0F)
        End Get
    End Property

    ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property

    ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            ' RectangleF is a structure, so callers get a copy and cannot move the monster through
            ' it.
            Return mr
        End Get
    End Property

    ''' <summary>
    ''' Damage depends on the shot type; types not listed do no damage and queue no sound. The
    ''' result is True in every case.
    ''' </summary>
    Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        If BY = ShotTypes.ShockWave Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
        ElseIf BY = ShotTypes.Aquabullet Then
            hp -= 2
            Q.SonicEvents.Add(SonicEventType.ShotHit)
        ElseIf BY = ShotTypes.Screwer Then
            hp -= 25
            Q.SonicEvents.Add(SonicEventType.ShotRavage)
            ' The offset 9.5, 17 is half of 19 by 34, so eight Screwer objects start at the
            ' monster's centre.
            Q.Monsters.Add(New Screwer(mr.X + 9.5F, mr.Y + 17.0F, 4, 0, 0, 0, 60))
            Q.Monsters.Add(New Screwer(mr.X + 9.5F, mr.Y + 17.0F, 0, 4, 0, 0, 60))
            Q.Monsters.Add(New Screwer(mr.X + 9.5F, mr.Y + 17.0F, -4, 0, 0, 0, 60))
            Q.Monsters.Add(New Screwer(mr.X + 9.5F, mr.Y + 17.0F, 0, -4, 0, 0, 60))
            ' cos and sin of 45 degrees scaled by 4 (about 2.83 each) give the four diagonal
            ' pairs, so the eight pairs lie evenly spaced on a circle of radius 4.
            Dim ts As Single = CSng(4 * Math.Cos(Math.PI / 4))
            Dim os As Single = CSng(4 * Math.Sin(Math.PI / 4))
            Q.Monsters.Add(New Screwer(mr.X + 9.5F, mr.Y + 17.0F, ts, os, 0, 0, 60))
            Q.Monsters.Add(New Screwer(mr.X + 9.5F, mr.Y + 17.0F, os, -ts, 0, 0, 60))
            Q.Monsters.Add(New Screwer(mr.X + 9.5F, mr.Y + 17.0F, -ts, -os, 0, 0, 60))
            Q.Monsters.Add(New Screwer(mr.X + 9.5F, mr.Y + 17.0F, -os, ts, 0, 0, 60))
        ElseIf BY = ShotTypes.ForceMod Then
            hp -= 3
            Q.SonicEvents.Add(SonicEventType.ShotHit)
        ElseIf BY = ShotTypes.Corkwheel Then
            hp -= 3
            Q.SonicEvents.Add(SonicEventType.ShotHit)
        ElseIf BY = ShotTypes.Stonebullet Then
            hp -= 7
            Q.SonicEvents.Add(SonicEventType.ShotHit)
        ElseIf BY = ShotTypes.Napalm Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
        End If
        Return True
    End Function
End Class
End Namespace
