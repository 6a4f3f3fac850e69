' A 22-by-22 monster that walks back and forth along a surface, turns around when it meets solid
' level geometry, falls once it walks fully past the end of that surface, and lands on whatever it
' falls onto. Move is called once per tick with the LevelSuite. It updates the rectangle mr, the
' patrol span (leftedge/rightedge), the falling state and the animation counter. Draw reads that
' counter to choose one of two texture frames. Harm reduces hp according to the shot type and
' queues sound events, and Dead reports when hp has reached zero.
Namespace Project3
Public Class CasukeBall
    Implements IMonster
    ''' <summary>
    ''' Position and collision box; every collision test here and the Position and Rect properties
    ''' use this rectangle.
    ''' </summary>
    Private mr As RectangleF
    ''' <summary>
    ''' Cycles 0 to 3 in Move. Draw halves it, so each of the two frames stays on screen for two
    ''' ticks.
    ''' </summary>
    Dim internalcounter As Integer
    Dim goingleft As Boolean
    ''' <summary>
    ''' Horizontal extent of the surface currently underfoot. Landing replaces both values with the
    ''' extent of the new surface.
    ''' </summary>
    Dim leftedge, rightedge As Single
    Dim spd As Single
    Dim falling As Boolean
    Dim onslope As Boolean
    ''' <summary>
    ''' Grows by 0.8 per falling tick, is capped at 40, and is reset to 0 on landing.
    ''' </summary>
    Dim fallspeed As Single
    Dim hp As Integer
    Private Const MYWIDTH As Single = 22.0F
    Private Const MYHEIGHT As Single = 22.0F
    Private Const NUMFRAMES As Integer = 4
    ''' <summary>
    ''' Stands the monster on top of SourceRect, so its bottom sits at SourceRect.Top. For example,
    ''' a top of 100 gives Y = 78. Its left edge is offset by LeftOffset, and its patrol span is
    ''' SourceRect's horizontal extent.
    ''' </summary>
    Public Sub New(ByVal SourceRect As RectangleF, ByVal LeftOffset As Single, ByVal MovingLeft As Boolean, ByVal Speed As Single)
        mr = New RectangleF(SourceRect.Left + LeftOffset, SourceRect.Top - MYHEIGHT, MYWIDTH, MYHEIGHT)
        leftedge = SourceRect.Left
        rightedge = SourceRect.Right
        goingleft = MovingLeft
        spd = Speed
        ' Starts at 3, so the first Move wraps the counter to 0 before anything is drawn after it.
        internalcounter = 3
        hp = 7
    End Sub
    ''' <summary>
    ''' Takes the top-left corner and patrol span directly, with no snapping onto a surface.
    ''' </summary>
    Public Sub New(ByVal LocX As Single, ByVal LocY As Single, ByVal LE As Single, ByVal RE As Single, ByVal movingleft As Boolean, ByVal Speed As Single)
        mr = New RectangleF(LocX, LocY, MYWIDTH, MYHEIGHT)
        leftedge = LE
        rightedge = RE
        goingleft = movingleft
        spd = Speed
        internalcounter = 3
        hp = 7

    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function
    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' Takes a horizontal step, then pushes out of every obstacle list in turn; any hit also
        ' reverses the direction for the next tick.
        If goingleft Then
            mr.Offset(-spd, 0)
            For Each mw As RectangleF In Q.Walls
                If mr.IntersectsWith(mw) Then
                    ' Makes the left edge flush with the obstacle's right edge. For example, Left
                    ' 95 against a wall whose Right is 100 shifts the monster +5.
                    mr.Offset(mw.Right - mr.Left, 0)
                    goingleft = False
                End If
            Next
            For Each mw As RectangleF In Q.Extrawalls
                If mr.IntersectsWith(mw) Then
                    mr.Offset(mw.Right - mr.Left, 0)
                    goingleft = False
                End If
            Next
            For Each mw As RectangleF In Q.Crates
                If mr.IntersectsWith(mw) Then
                    mr.Offset(mw.Right - mr.Left, 0)
                    goingleft = False
                End If
            Next
            For Each mw As RectangleF In Q.EyeBeams
                If mr.IntersectsWith(mw) Then
                    mr.Offset(mw.Right - mr.Left, 0)
                    goingleft = False
                End If
            Next
            For Each mw As RectangleF In Q.CrossStays
                If mr.IntersectsWith(mw) Then
                    mr.Offset(mw.Right - mr.Left, 0)
                    goingleft = False
                End If
            Next
            For Each mw As RectangleF In Q.Groundwalls
                If mr.IntersectsWith(mw) Then
                    mr.Offset(mw.Right - mr.Left, 0)
                    goingleft = False
                End If
            Next
            ' Gates belonging to OpenerSwitch objects block movement like walls.
            For Each os As OpenerSwitch In Q.RTDs
                If mr.IntersectsWith(os.Gate) Then
                    mr.Offset(os.Gate.Right - mr.Left, 0)
                    goingleft = False
                End If
            Next
            For Each os As OpenerSwitch In Q.Pneumos
                If mr.IntersectsWith(os.Gate) Then
                    mr.Offset(os.Gate.Right - mr.Left, 0)
                    goingleft = False
                End If
            Next
            ' Falling starts only after the whole body has passed the edge, so the monster can
            ' overhang by up to its full width first.
            If mr.Right <= leftedge Then falling = True

        Else
            mr.Offset(spd, 0)
            For Each mw As RectangleF In Q.Walls
                If mr.IntersectsWith(mw) Then
                    ' Mirror of the leftward case: the right edge is made flush with the
                    ' obstacle's left edge, and the monster turns to go left.
                    mr.Offset(mw.Left - mr.Right, 0)
                    goingleft = True
                End If
            Next
            For Each mw As RectangleF In Q.Extrawalls
                If mr.IntersectsWith(mw) Then
                    mr.Offset(mw.Left - mr.Right, 0)
                    goingleft = True
                End If
            Next
            For Each mw As RectangleF In Q.Crates
                If mr.IntersectsWith(mw) Then
                    mr.Offset(mw.Left - mr.Right, 0)
                    goingleft = True
                End If
            Next
            For Each mw As RectangleF In Q.EyeBeams
                If mr.IntersectsWith(mw) Then
                    mr.Offset(mw.Left - mr.Right, 0)
                    goingleft = True
                End If
            Next
            For Each mw As RectangleF In Q.CrossStays
                If mr.IntersectsWith(mw) Then
                    mr.Offset(mw.Left - mr.Right, 0)
                    goingleft = True
                End If
            Next
            For Each mw As RectangleF In Q.Groundwalls
                If mr.IntersectsWith(mw) Then
                    mr.Offset(mw.Left - mr.Right, 0)
                    goingleft = True
                End If
            Next
            For Each os As OpenerSwitch In Q.RTDs
                If mr.IntersectsWith(os.Gate) Then
                    mr.Offset(os.Gate.Left - mr.Right, 0)
                    goingleft = True
                End If
            Next
            For Each os As OpenerSwitch In Q.Pneumos
                If mr.IntersectsWith(os.Gate) Then
                    mr.Offset(os.Gate.Left - mr.Right, 0)
                    goingleft = True
                End If
            Next
            ' Falling starts only once the left side has passed the right end of the span.
            If mr.Left >= rightedge Then falling = True
        End If

        ' Drops by fallspeed + 0.4 and then adds 0.8. Successive drops are 0.4, 1.2, 2.0 and so
        ' on, up to 40.4 once fallspeed is capped.
        If falling Then
            mr.Offset(0, fallspeed + 0.4F)
            fallspeed += 0.8F
            If fallspeed >= 40.0F Then fallspeed = 40.0F
            ' Platforms act only from above. A landing needs the bottom to have reached the top
            ' edge this tick, within a window of the new fallspeed + 1.2, plus strict horizontal
            ' overlap. For example, an old bottom of 98 falls 1.2 to 99.2 with fallspeed now 1.6.
            ' Against a platform top of 99, 99.2 >= 99 and 99.2 - 1.6 - 1.2 = 96.4 <= 99, so the
            ' monster lands and is snapped to 99.
            For Each tw As RectangleF In Q.Platforms
                If mr.Bottom >= tw.Top Then
                    If mr.Bottom - fallspeed - 1.2F <= tw.Top Then
                        If mr.Left < tw.Right Then
                            If mr.Right > tw.Left Then
                                falling = False
                                fallspeed = 0.0F
                                ' The surface landed on becomes the new patrol span, so walking
                                ' off it triggers the next fall.
                                leftedge = tw.Left
                                rightedge = tw.Right
                                mr.Offset(0, tw.Top - mr.Bottom)
                            End If
                        End If
                    End If
                End If
            Next
            ' For solid blocks, any overlap while falling snaps the bottom onto the block's top,
            ' whichever side the overlap came from.
            For Each mw As RectangleF In Q.Walls
                If mr.IntersectsWith(mw) Then
                    falling = False
                    fallspeed = 0.0F
                    leftedge = mw.Left
                    rightedge = mw.Right
                    mr.Offset(0, mw.Top - mr.Bottom)
                End If
            Next
            For Each mw As RectangleF In Q.Extrawalls
                If mr.IntersectsWith(mw) Then
                    falling = False
                    fallspeed = 0.0F
                    leftedge = mw.Left
                    rightedge = mw.Right
                    mr.Offset(0, mw.Top - mr.Bottom)
                End If
            Next
            For Each mw As RectangleF In Q.Groundwalls
                If mr.IntersectsWith(mw) Then
                    falling = False
                    fallspeed = 0.0F
                    leftedge = mw.Left
                    rightedge = mw.Right
                    mr.Offset(0, mw.Top - mr.Bottom)
                End If
            Next

            ' Crates, eye beams and cross stays also serve as landing surfaces, though platforms
            ' are checked first.
            For Each mw As RectangleF In Q.Crates
                If mr.IntersectsWith(mw) Then
                    falling = False
                    fallspeed = 0.0F
                    leftedge = mw.Left
                    rightedge = mw.Right
                    mr.Offset(0, mw.Top - mr.Bottom)
                End If
            Next
            For Each mw As RectangleF In Q.EyeBeams
                If mr.IntersectsWith(mw) Then
                    falling = False
                    fallspeed = 0.0F
                    leftedge = mw.Left
                    rightedge = mw.Right
                    mr.Offset(0, mw.Top - mr.Bottom)
                End If
            Next
            For Each mw As RectangleF In Q.CrossStays
                If mr.IntersectsWith(mw) Then
                    falling = False
                    fallspeed = 0.0F
                    leftedge = mw.Left
                    rightedge = mw.Right
                    mr.Offset(0, mw.Top - mr.Bottom)
                End If
            Next
        End If

        'Animation
        internalcounter += 1
        ' Wraps after NUMFRAMES ticks, keeping the counter in 0 to 3 so that Draw's shift gives
        ' only 0 or 1.
        If internalcounter >= NUMFRAMES Then
            internalcounter = 0
        End If

    End Sub
    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function
    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' frameoffset is 0 or 1, so the U coordinate spans either 0 to 0.5 or 0.5 to 1. This
        ' selects the left or right half of a texture that holds the two frames side by side.
        Dim frameoffset As Integer = internalcounter >> 1
        ' Writes four consecutive vertices starting at CI, forming a 2-by-2 quad in local space
        ' with colour -1 (all bits set, opaque white); the caller's array must have room for CI +
        ' 3.
        vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, (frameoffset * 0.5F), 0)
        vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, (frameoffset * 0.5F), 1)
        vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, ((frameoffset + 1) * 0.5F), 0)
        vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, ((frameoffset + 1) * 0.5F), 1)
    End Sub
    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            ' Fixed type identifier for this monster kind.
            Return 3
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
    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property
    ''' <summary>
    ''' Damage per shot type. Any shot type not listed changes nothing yet still counts as handled,
    ''' because the function returns True on every path.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        If BY = ShotTypes.ShockWave OrElse BY = ShotTypes.Plasma Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
        ElseIf BY = ShotTypes.Aquabullet Then
            hp -= 2
            Q.SonicEvents.Add(SonicEventType.ShotHit)
        ElseIf BY = ShotTypes.Screwer Then
            ' 25 exceeds the starting hp of 7, so this shot kills even an undamaged monster in one
            ' hit.
            hp -= 25
            Q.SonicEvents.Add(SonicEventType.ShotRavage)
            ' Spawns eight Screwer objects at the monster's centre (11 is half of 22). Their third
            ' and fourth arguments are eight vectors of length 4 at 45-degree steps: the four axes
            ' here and the four diagonals below.
            Q.Monsters.Add(New Screwer(mr.X + 11.0F, mr.Y + 11.0F, 4, 0, 0, 0, 60))
            Q.Monsters.Add(New Screwer(mr.X + 11.0F, mr.Y + 11.0F, 0, 4, 0, 0, 60))
            Q.Monsters.Add(New Screwer(mr.X + 11.0F, mr.Y + 11.0F, -4, 0, 0, 0, 60))
            Q.Monsters.Add(New Screwer(mr.X + 11.0F, mr.Y + 11.0F, 0, -4, 0, 0, 60))
            ' 4·cos 45° = 4·sin 45° ≈ 2.83, so each diagonal vector also has length 4.
            Dim X As Single = Convert.ToSingle(4 * Math.Cos(Math.PI / 4))
            Dim Y As Single = Convert.ToSingle(4 * Math.Sin(Math.PI / 4))
            Q.Monsters.Add(New Screwer(mr.X + 11.0F, mr.Y + 11.0F, X, Y, 0, 0, 60))
            Q.Monsters.Add(New Screwer(mr.X + 11.0F, mr.Y + 11.0F, Y, -X, 0, 0, 60))
            Q.Monsters.Add(New Screwer(mr.X + 11.0F, mr.Y + 11.0F, -X, -Y, 0, 0, 60))
            Q.Monsters.Add(New Screwer(mr.X + 11.0F, mr.Y + 11.0F, -Y, X, 0, 0, 60))
        ElseIf (BY = ShotTypes.ForceMod) Then
            hp -= 3
            Q.SonicEvents.Add(SonicEventType.ShotHit)
        ElseIf BY = ShotTypes.Corkwheel Then
            hp -= 4
            Q.SonicEvents.Add(SonicEventType.ShotHit)
        ElseIf BY = ShotTypes.Stonebullet Then
            ' A single hit of this type equals the full starting hp of 7.
            hp -= 7
            Q.SonicEvents.Add(SonicEventType.ShotHit)
        ElseIf BY = ShotTypes.Napalm OrElse BY = ShotTypes.Pearl Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
        End If
        ' Reports the hit as taken for every shot type, including types that did no damage.
        Return True
    End Function
End Class
End Namespace
