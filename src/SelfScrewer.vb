' Four moving objects for a level: a bullet that stops and stays put once it enters a solid block,
' a light ball that flies until it hits a wall, crate or gate and reports its on-screen positions
' to the tool that fired it, a bullet that accelerates toward a target rectangle's top-left
' corner, and a wheel that rolls, bounces off blocks and falls between ledges. Each is driven by
' repeated Move calls that take the screen rectangle and the LevelSuite whose block lists it tests
' against. Lightball and Corkwheel count Timeout down on every Move, and SelfScrewer does so once
' crashed. At zero or below each of the three reports itself finished. The objects that draw
' themselves write a four-vertex textured quad at a caller-given index.
Namespace Project3
Public Class SelfScrewer : Inherits SelfBullet

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Vxo As Single, ByVal Vyo As Single, ByVal Axo As Single, ByVal Ayo As Single, ByVal Timeout As Integer)
        MyBase.New(Xo, Yo, Vxo, Vyo, Axo, Ayo, Timeout)
    End Sub
    ''' <summary>
    ''' Set by Move once Loc falls inside any listed block; nothing clears it, so a crashed bullet
    ''' stays crashed.
    ''' </summary>
    Private crashed As Boolean
    Private mr As RectangleF
    Private Const MYWIDTH As Single = 8.0!, HALFWIDTH As Single = 4.0!
    Private Const MYHEIGHT As Single = 8.0!, HALFHEIGHT As Single = 4.0!

    Public Overrides Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As Project3.LevelSuite)
        ' Once crashed, the base movement is skipped, so the bullet holds still while its
        ' remaining Timeout runs down; Flying goes False at zero or below.
        If crashed Then
            Timeout -= 1
            If Timeout <= 0 Then
                Flying = False
            End If
            Exit Sub
        End If
        ' Collision is tested after the base step, using only the point Loc rather than a box.
        MyBase.Move(R, Q)

        ' Every list is scanned even after a hit; a hit in any one of them sets crashed.
        For Each PR As RectangleF In Q.Walls
            If PR.Contains(Loc) Then crashed = True
        Next
        For Each PR As RectangleF In Q.Extrawalls
            If PR.Contains(Loc) Then crashed = True
        Next
        For Each PR As RectangleF In Q.Groundwalls
            If PR.Contains(Loc) Then crashed = True
        Next
        For Each PR As RectangleF In Q.CrossStays
            If PR.Contains(Loc) Then crashed = True
        Next
        For Each PR As RectangleF In Q.EyeBeams
            If PR.Contains(Loc) Then crashed = True
        Next

        For Each PR As RectangleF In Q.Glasses
            If PR.Contains(Loc) Then crashed = True
        Next
        For Each PR As RectangleF In Q.Crates
            If PR.Contains(Loc) Then crashed = True
        Next
        ' for mobile items in the crate configuration, we must handle the crates
        ' a little more carefully.

        For Each Db As DataBlock In Q.Conveyors
            ' Conveyors, mobile walls and opener switches are tested through their Loc, Gate or
            ' Switch rectangles, since the items themselves are not RectangleF values.
            If Db.Loc.Contains(Loc) Then crashed = True

        Next
        For Each W As IWallmove In Q.Mobilewalls
            If W.Loc.Contains(Loc) Then crashed = True
        Next
        For Each O As OpenerSwitch In Q.RTDs
            ' The single-line Else If tests the switch only when the gate misses; a hit on either
            ' one crashes the bullet.
            If O.Gate.Contains(Loc) Then crashed = True Else If O.Switch.Contains(Loc) Then crashed = True

        Next
        For Each O As OpenerSwitch In Q.Pneumos
            If O.Gate.Contains(Loc) Then crashed = True Else If O.Switch.Contains(Loc) Then crashed = True

        Next

        ' On the crash tick the last acceleration is taken back out of Veloc, and Loc is pulled
        ' back by twice the reduced velocity, setting the bullet back along its path. For example,
        ' Veloc (3, 0) and Accel (1, 0) give Veloc (2, 0) and move Loc 4 units back along X.
        If crashed Then
            Veloc.X -= Accel.X
            Veloc.Y -= Accel.Y
            Loc.X -= 2.0F * Veloc.X
            Loc.Y -= 2.0F * Veloc.Y
            ' mr is positioned only here, with its corner HALFWIDTH and HALFHEIGHT up and left of
            ' the pulled-back Loc.
            mr.X = Loc.X - HALFWIDTH
            mr.Y = Loc.Y - HALFHEIGHT
        End If
    End Sub

    ''' <summary>
    ''' Tests mr, so the result depends on where the crash step placed it.
    ''' </summary>
    Public Overrides Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean
        Return mr.IntersectsWith(R)

    End Function

    Public Overrides ReadOnly Property ID() As Integer

        Get
            Return 51
        End Get
    End Property

    ''' <summary>
    ''' Writes four vertices at CI through CI + 3, so vs needs at least CI + 4 entries. The quad
    ''' spans -1 to 1 around the origin with the full texture, and color -1 sets every ARGB bit,
    ''' which is opaque white.
    ''' </summary>
    Public Overrides Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer)
        vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(-1, -1, 0, -1, 0.0F, 0.0F)
        vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(-1, 1, 0, -1, 0.0F, 1.0F)
        vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(1, -1, 0, -1, 1.0F, 0.0F)
        vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(1, 1, 0, -1, 1.0F, 1.0F)
    End Sub
End Class

''' <summary>
''' A point-sized projectile that returns False from Harm and IntersectsWith. It moves by simple
''' Euler steps, dies on its first hit against a wall, crate or gate, and calls its source every
''' tick it is inside the screen rectangle.
''' </summary>
Public Class Lightball : Implements IMonster

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Vxo As Single, ByVal Vyo As Single, ByVal Axo As Single, ByVal Ayo As Single, ByVal Timeout As Integer, ByRef Source As IOpticalTool)
        Loc = New PointF(Xo, Yo)
        Veloc = New PointF(Vxo, Vyo)
        Accel = New PointF(Axo, Ayo)
        Me.Timeout = Timeout
        ' The source is kept so that Move can report each on-screen position to it through
        ' Illumination.
        src = Source
    End Sub
    Public Loc As PointF
    Public Veloc As PointF
    Public Accel As PointF
    ''' <summary>
    ''' Set by Move on the first hit; together with Timeout it decides Dead.
    ''' </summary>
    Private attenuate As Boolean
    Private src As IOpticalTool
    Private Timeout As Integer
    Private Const RADIUS As Integer = 4

    Public Function Dead() As Boolean Implements Project3.IMonster.Dead
        ' Or evaluates both sides; either a hit or an expired timer ends the ball.
        Return attenuate Or Timeout <= 0
    End Function


    ''' <summary>
    ''' Same vertex layout as the other quads, but spanning -2 to 2; vs needs CI + 4 entries.
    ''' </summary>
    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements Project3.IMonster.Draw
        vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(-2, -2, 0, -1, 0.0F, 0.0F)
        vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(-2, 2, 0, -1, 0.0F, 1.0F)
        vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, -2, 0, -1, 1.0F, 0.0F)
        vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1.0F, 1.0F)
    End Sub

    Public ReadOnly Property Height() As Single Implements Project3.IMonster.Height
        Get
            'the physical profile of this beast
            Return 8
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements Project3.IMonster.ID
        Get
            Return 23
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements Project3.IMonster.IntersectsWith
        'Lightballs have no physical profile, so do none of your beastly collision stuff!
        Return False

    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As Project3.LevelSuite) Implements Project3.IMonster.Move
        'Because we have no physical profile, we shall just check if the stuff is absolutely
        'contained within the screen-rectangle.  After doing the movement stuff........
        Veloc.X += Accel.X
        ' Velocity is updated before position, so the acceleration takes effect in the same tick.
        Veloc.Y += Accel.Y
        Loc.X += Veloc.X
        Loc.Y += Veloc.Y
        Timeout -= 1 'since the movement has a timer, there it is!
        Dim I As Integer = 0
        Dim XR, XR2, RTDR, PNR, PX As RectangleF
        Dim RTDLoc As RectangleF
        For I = 0 To Math.Max(Math.Max(Math.Max(Math.Max(Q.Walls.Count, Q.Extrawalls.Count), Q.Crates.Count), Q.RTDs.Count), Q.Pneumos.Count)
            If I < Q.Walls.Count Then XR = Q.Walls(I) Else XR = RectangleF.Empty
            If I < Q.Extrawalls.Count Then XR2 = Q.Extrawalls(I) Else XR2 = RectangleF.Empty
            If I < Q.Crates.Count Then PX = Q.Crates(I) Else PX = RectangleF.Empty
            ' RTD entries are cast to OpenerSwitch so both their gate and their switch can be
            ' tested; for Pneumos only the gate is read.
            If I < Q.RTDs.Count Then RTDR = CType(Q.RTDs(I), OpenerSwitch).Gate Else RTDR = RectangleF.Empty
            If I < Q.RTDs.Count Then RTDLoc = CType(Q.RTDs(I), OpenerSwitch).Switch Else RTDLoc = RectangleF.Empty
            If I < Q.Pneumos.Count Then PNR = CType(Q.Pneumos(I), OpenerSwitch).Gate Else PNR = RectangleF.Empty
            ' Every branch except the final Else falls through to mark the hit; the empty branches
            ' only name which kind of block was struck.
            If XR.Contains(Loc) OrElse XR2.Contains(Loc) Then ''crashed with a wall
            ElseIf PX.Contains(Loc) Then ''crashed with a crate
            ElseIf RTDR.Contains(Loc) OrElse PNR.Contains(Loc) Then 'crashed with an RTD or Pneumo Gate
            ElseIf RTDLoc.Contains(Loc) Then 'crashed with a Switch resting on an RTD
            Else ' continue on! they did not crash
                Continue For 'slightly cheaper than a 'GoTo'
            End If
            ' Exit For stops at the first hit found, since one hit is enough to kill the ball.
            attenuate = True
            Exit For
        Next
        ' Runs even on the tick the ball hits, after the hit test, so its last position inside the
        ' screen is still reported.
        If R.Contains(Loc) Then
            src.Illumination(Q, Loc)
        End If
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements Project3.IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(Loc.X, Loc.Y, 0.0F)
        End Get
    End Property

    Public Event FoundPlayer(ByVal Q As LevelSuite, ByVal P As PointF)

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements Project3.IMonster.Rect
        Get
            ' A 1 by 1 box at Loc, not the 8 by 8 of Width and Height, matching the point-based
            ' hit test in Move.
            Return New RectangleF(Loc, New SizeF(1, 1))
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements Project3.IMonster.Width
        Get
            Return 8.0!
        End Get
    End Property
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As Project3.ShotTypes, ByVal ISpd As Single) As Boolean Implements Project3.IMonster.Harm
        Return False
    End Function
End Class
''' <summary>
''' A bullet that starts at rest and accelerates by a fixed amount toward the top-left corner of a
''' rectangle; Refocus can move that target.
''' </summary>
Public Class DirectAcceleratorBullet : Inherits Bullet
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal R As RectangleF, ByVal Acc As Single, ByVal Timeout As Integer)
        ' The base gets Acc on both axes, which the lines below replace with a unit direction
        ' scaled by Acc.
        MyBase.New(Xo, Yo, 0, 0, Acc, Acc, Timeout)
        Me.Acc = Acc
        Dim Dir As New Microsoft.DirectX.Vector2(R.Left, R.Top)
        Dim V0 As New Microsoft.DirectX.Vector2(Xo, Yo)
        Dim N As Microsoft.DirectX.Vector2 = Microsoft.DirectX.Vector2.Subtract(Dir, V0)
        ' Normalizing keeps the size of the acceleration equal to Acc however far away the target
        ' is. For example, from (0, 0) toward (3, 4) with Acc 2, N is (0.6, 0.8) and Accel is
        ' (1.2, 1.6).
        N.Normalize()
        Accel.X = N.X * Acc
        Accel.Y = N.Y * Acc
    End Sub
    Private Acc As Single
    ''' <summary>
    ''' Aims from the current Loc and leaves Veloc alone, so the bullet curves toward the new target
    ''' rather than turning at once.
    ''' </summary>
    Public Overrides Sub Refocus(ByVal R As System.Drawing.RectangleF, ByVal Q As Project3.LevelSuite)
        'reset the Accels and go.
        Dim Dir As New Microsoft.DirectX.Vector2(R.Left, R.Top)
        Dim V0 As New Microsoft.DirectX.Vector2(Loc.X, Loc.Y)
        Dim N As Microsoft.DirectX.Vector2 = Microsoft.DirectX.Vector2.Subtract(Dir, V0)
        N.Normalize()
        Accel.X = N.X * Acc
        Accel.Y = N.Y * Acc
    End Sub
End Class
''' <summary>
''' A rolling wheel that moves sideways by spd and reverses on solid blocks. It rides a ledge
''' between the recorded edges le and re, and falls at a capped speed once it rolls past them.
''' </summary>
Public Class Corkwheel : Implements IMonster
    Private mr As RectangleF
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Vxo As Single, ByVal Vyo As Single, ByVal Axo As Single, ByVal Ayo As Single, ByVal Timeout As Integer)
        ' mr is the 14 by 14 box whose top-left is the start point; Position reports that same
        ' corner.
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        ' Vxo becomes the rolling speed, Vyo the starting fall speed, and Axo the per-tick change
        ' to spd; Ayo is stored in g.
        spd = Vxo
        fallspeed = Vyo
        g = Ayo
        fa = Axo
        Me.Timeout = Timeout
        ' Starts out falling so that the first Moves look for ground and record le and re.
        falling = True
    End Sub
    Private Timeout As Integer
    Private internalcounter As Integer
    ''' <summary>
    ''' le and re are the edges of whatever surface last stopped a fall; both start at zero.
    ''' </summary>
    Private le, re, spd, g, fa As Single
    Private falling As Boolean, onslope As Boolean
    Private fallspeed As Single
    Private Const MYWIDTH As Integer = 14
    Private Const MYHEIGHT As Integer = 14
    Private Const NUMFRAMES As Integer = 8

    Public Function Dead() As Boolean Implements Project3.IMonster.Dead
        Return Timeout <= 0
    End Function


    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements Project3.IMonster.Draw
        ' internalcounter cycles from 0 to 7, so LI is 0 or 1 and u spans 0 to 0.25 or 0.25 to
        ' 0.5. For example, counter 5 gives LI 1 and u from 0.25 to 0.5.
        Dim LI As Integer = internalcounter \ 4
        ' This quad runs from 0 to 2, anchored at the corner rather than centered like the other
        ' two.
        vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, LI * 0.25F, 0.0F)
        vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, LI * 0.25F, 1.0F)
        vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, (LI + 1) * 0.25F, 0.0F)
        vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, (LI + 1) * 0.25F, 1.0F)
    End Sub

    Public ReadOnly Property Height() As Single Implements Project3.IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements Project3.IMonster.ID
        Get
            Return 13
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements Project3.IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As Project3.LevelSuite) Implements Project3.IMonster.Move
        ' The horizontal move and push-out are done before any vertical work, so a block beside
        ' the wheel is resolved before landing is tested.
        mr.Offset(spd, 0.0F)
        For Each XR As RectangleF In Q.Walls
            If mr.IntersectsWith(XR) Then
                ' A leftward hit pushes the wheel out to the wall's right edge. A rightward hit,
                ' including spd of zero, pushes it out to the left edge. Either reverses spd.
                ' Each list is checked in turn, so a later block can push again.
                If spd < 0 Then
                    mr.Offset(XR.Right - mr.Left, 0.0F)
                    spd = -spd
                ElseIf spd >= 0 Then
                    mr.Offset(XR.Left - mr.Right, 0.0F)
                    spd = -spd
                End If
            End If
        Next
        For Each XR2 As RectangleF In Q.Extrawalls
            If mr.IntersectsWith(XR2) Then
                If spd < 0 Then
                    mr.Offset(XR2.Right - mr.Left, 0.0F)
                    spd = -spd
                ElseIf spd >= 0 Then
                    mr.Offset(XR2.Left - mr.Right, 0.0F)
                    spd = -spd
                End If
            End If
        Next
        For Each XR3 As RectangleF In Q.EyeBeams
            If mr.IntersectsWith(XR3) Then
                If spd < 0 Then
                    mr.Offset(XR3.Right - mr.Left, 0.0F)
                    spd = -spd
                ElseIf spd >= 0 Then
                    mr.Offset(XR3.Left - mr.Right, 0.0F)
                    spd = -spd
                End If
            End If
        Next
        For Each XR4 As RectangleF In Q.CrossStays
            If mr.IntersectsWith(XR4) Then
                If spd < 0 Then
                    mr.Offset(XR4.Right - mr.Left, 0.0F)
                    spd = -spd
                ElseIf spd >= 0 Then
                    mr.Offset(XR4.Left - mr.Right, 0.0F)
                    spd = -spd
                End If
            End If
        Next
        For Each XR5 As RectangleF In Q.Groundwalls
            If mr.IntersectsWith(XR5) Then
                If spd < 0 Then
                    mr.Offset(XR5.Right - mr.Left, 0.0F)
                    spd = -spd
                ElseIf spd >= 0 Then
                    mr.Offset(XR5.Left - mr.Right, 0.0F)
                    spd = -spd
                End If
            End If
        Next
        For Each XR6 As RectangleF In Q.Crates
            If mr.IntersectsWith(XR6) Then
                If spd < 0 Then
                    mr.Offset(XR6.Right - mr.Left, 0.0F)
                    spd = -spd
                ElseIf spd >= 0 Then
                    mr.Offset(XR6.Left - mr.Right, 0.0F)
                    spd = -spd
                End If
            End If
        Next
        For Each XR7 As RectangleF In Q.Glasses
            If mr.IntersectsWith(XR7) Then
                If spd < 0 Then
                    mr.Offset(XR7.Right - mr.Left, 0.0F)
                    spd = -spd
                ElseIf spd >= 0 Then
                    mr.Offset(XR7.Left - mr.Right, 0.0F)
                    spd = -spd
                End If
            End If
        Next
        ' The comparisons include equality, so the wheel counts as off the ledge once it is fully
        ' past an edge. From then on it falls until a surface below stops it.
        If mr.Right <= le Then
            falling = True
        ElseIf mr.Left >= re Then
            falling = True
        End If
        If falling Then
            ' The step uses the old speed plus 0.4; the speed then gains 0.8 and is capped at 40.
            mr.Offset(0.0F, fallspeed + 0.4F)
            fallspeed += 0.8F
            If fallspeed >= 40.0F Then fallspeed = 40.0F

            For Each XR8 As RectangleF In Q.Platforms
                ' With fallspeed 2 before the step and bottom 100, the bottom moves to 102.4 and
                ' fallspeed becomes 2.8. A platform top at 102 passes both tests, since 102.4 -
                ' 2.8 - 1.2 = 98.4, and the wheel is snapped to stand on it.
                If mr.Bottom >= XR8.Top AndAlso mr.Bottom - fallspeed - 1.2! <= XR8.Top Then ' Our bottom was above the top, but after
                    If mr.Left < XR8.Right AndAlso mr.Right > XR8.Left Then 'Standing on a short platform.
                        falling = False
                        fallspeed = 0
                        le = XR8.Left
                        re = XR8.Right
                        mr.Offset(0.0F, XR8.Top - mr.Bottom)
                    End If
                End If
            Next
            ' Solid blocks stop a fall on any overlap and always set the bottom onto the block's
            ' top, taking its edges as the new ledge; a later list can overwrite an earlier one.
            For Each XR9 As RectangleF In Q.Walls
                If mr.IntersectsWith(XR9) Then
                    falling = False
                    fallspeed = 0
                    le = XR9.Left
                    re = XR9.Right
                    mr.Offset(0.0F, XR9.Top - mr.Bottom)
                End If

            Next
            For Each XR10 As RectangleF In Q.Extrawalls
                If mr.IntersectsWith(XR10) Then
                    falling = False
                    fallspeed = 0
                    le = XR10.Left
                    re = XR10.Right
                    mr.Offset(0.0F, XR10.Top - mr.Bottom)
                End If

            Next
            For Each XR11 As RectangleF In Q.EyeBeams
                If mr.IntersectsWith(XR11) Then
                    falling = False
                    fallspeed = 0
                    le = XR11.Left
                    re = XR11.Right
                    mr.Offset(0.0F, XR11.Top - mr.Bottom)
                End If

            Next
            For Each XR12 As RectangleF In Q.CrossStays
                If mr.IntersectsWith(XR12) Then
                    falling = False
                    fallspeed = 0
                    le = XR12.Left
                    re = XR12.Right
                    mr.Offset(0.0F, XR12.Top - mr.Bottom)
                End If

            Next
            For Each XR13 As RectangleF In Q.Groundwalls
                If mr.IntersectsWith(XR13) Then
                    falling = False
                    fallspeed = 0
                    le = XR13.Left
                    re = XR13.Right
                    mr.Offset(0.0F, XR13.Top - mr.Bottom)
                End If

            Next
            For Each XR14 As RectangleF In Q.Crates
                If mr.IntersectsWith(XR14) Then
                    falling = False
                    fallspeed = 0
                    le = XR14.Left
                    re = XR14.Right
                    mr.Offset(0.0F, XR14.Top - mr.Bottom)
                End If

            Next
            For Each XR15 As RectangleF In Q.Glasses
                If mr.IntersectsWith(XR15) Then
                    falling = False
                    fallspeed = 0
                    le = XR15.Left
                    re = XR15.Right
                    mr.Offset(0.0F, XR15.Top - mr.Bottom)
                End If

            Next
        End If
        'Now, for handling movement and stuff

        internalcounter += 1
        ' internalcounter wraps at NUMFRAMES, so LI in Draw stays at 0 or 1.
        If internalcounter >= NUMFRAMES Then internalcounter = 0
        Timeout -= 1
        ' fa is added after the move, so its effect shows on the next tick; a bounce flips spd but
        ' leaves fa unchanged.
        spd += fa
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements Project3.IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0.0F)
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
    ''' <summary>
    ''' Returns False for every shot type and speed.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As Project3.ShotTypes, ByVal ISpd As Single) As Boolean Implements Project3.IMonster.Harm
        Return False
    End Function
End Class
End Namespace
