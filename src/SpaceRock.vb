' Three sizes of drifting rock that bounce inside a fixed rectangle and break apart when shot: the
' 64-unit rock splits into SpawnCount 32-unit rocks, each of those into SpawnCount 16-unit rocks,
' and each of those into two StoneBullet objects. Harm only lowers hit points and queues a sound
' event. The split happens in the next Move, which adds the children to Q.Monsters and sets the
' flag that Dead reports. The largest rock builds the bounce rectangle around its spawn point, and
' every descendant gets a copy of it, so the whole family stays in one region.
Namespace Project3
''' <summary>
''' Largest rock, and the only one that builds its own bounce rectangle instead of receiving one.
''' </summary>
Public Class SpaceRockL
    Implements IMonster

    Private mr As RectangleF
    Private boundary As RectangleF
    Private hp As Integer
    Private sc As Integer
    Private internalcounter As Integer
    Private spdx As Single
    Private spdy As Single
    ''' <summary>
    ''' Read only when splitting, to pick each child's launch angle, and handed on to the children.
    ''' </summary>
    Private RI As Random
    ''' <summary>
    ''' Set in Move once hit points reach zero and never cleared, so Dead stays False between a
    ''' fatal Harm and the next Move.
    ''' </summary>
    Private kill As Boolean

    Private Const MYWIDTH As Single = 64
    Private Const MYHEIGHT As Single = 64
    Private Const BOUNDWIDTH As Single = 1024
    Private Const BOUNDHEIGHT As Single = 512

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Speed As Single, _
                   ByVal SpawnCount As Integer, _
                   ByVal RNG As Random)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        ' The X offset reuses BOUNDHEIGHT, which is half of BOUNDWIDTH, so the box is centred on
        ' the spawn corner: Xo=100, Yo=50 gives Left -412, Right 612, Top -206, Bottom 306.
        boundary = New RectangleF(mr.X - BOUNDHEIGHT, mr.Y - (BOUNDHEIGHT \ 2), BOUNDWIDTH, BOUNDHEIGHT)

        hp = 1
        RI = RNG
        sc = SpawnCount
        ' Both components share the 0.7 factor, so the rock starts along the +x,+y diagonal (or
        ' its opposite for negative Speed) at about 0.99 of Speed overall.
        spdx = Speed * 0.7F
        spdy = Speed * 0.7F
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return kill
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, _
                    ByVal CI As Integer) Implements IMonster.Draw
        ' The angle in radians is internalcounter/16, so the quad makes one full turn about every
        ' 100 Move calls.
        Dim cx As Single = Math.Cos(internalcounter / 16)
        Dim sx As Single = Math.Sin(internalcounter / 16)
        ' Four corners of a square of half-diagonal 2 in local coordinates, written to vs from
        ' index CI through CI+3. The first and last are opposite corners, as are the middle two.
        ' The colour is -1 and texture coordinates run over the unit square.
        vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * cx, 2 * sx, 0, -1, 0, 0)
        vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * sx, 2 * -cx, 0, -1, 0, 1)
        vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * -sx, 2 * cx, 0, -1, 1, 0)
        vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * -cx, 2 * -sx, 0, -1, 1, 1)
    End Sub

    ''' <summary>
    ''' Every hit counts the same, whatever the shot type or speed, and the result is always True.
    ''' With hp starting at 1, one hit is fatal. Extra hits before the next Move only push hp
    ''' further below zero.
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
            Return 97
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        mr.Offset(spdx, 0)
        If mr.Right > boundary.Right Then
            spdx = -spdx
            mr.Offset(spdx, 0)
        ElseIf mr.Left < boundary.Left Then
            spdx = -spdx
            mr.Offset(spdx, 0)
        End If

        ' Vertical bounce works independently, so hitting a corner reverses both components in one
        ' frame.
        mr.Offset(0, spdy)
        If mr.Bottom > boundary.Bottom Then
            spdy = -spdy
            mr.Offset(0, spdy)
        ElseIf mr.Top < boundary.Top Then
            spdy = -spdy
            mr.Offset(0, spdy)
        End If

        internalcounter += 1

        ' The split uses the position and velocity after this frame's move. If sc is 0 the loop
        ' does not run and the rock just disappears.
        If hp <= 0 Then
            For i As Integer = 1 To sc
                Q.Monsters.Add(New SpaceRockM(mr.X + 16, mr.Y + 16, spdx * 2, _
                                              sc, RI, RI.NextDouble * 3.14, boundary))
            Next
            kill = True
        End If
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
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
''' Medium rock; its velocity comes from a speed and an angle instead of a fixed diagonal.
''' </summary>
Public Class SpaceRockM
    Implements IMonster

    Private mr As RectangleF
    Private boundary As RectangleF
    Private hp As Integer
    Private sc As Integer
    Private internalcounter As Integer
    Private spdx As Single
    Private spdy As Single
    Private RI As Random
    Private kill As Boolean

    Private Const MYWIDTH As Single = 32
    Private Const MYHEIGHT As Single = 32
    Private Const BOUNDWIDTH As Single = 1024
    Private Const BOUNDHEIGHT As Single = 512

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Speed As Single, _
                   ByVal SpawnCount As Integer, ByVal RNG As Random, ByVal Ang As Double, _
                   ByVal Bound As RectangleF)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        ' The rectangle is a structure, so this is the parent's boundary as it was at the split,
        ' not a shared reference.
        boundary = Bound
        hp = 1
        RI = RNG
        sc = SpawnCount
        spdx = Speed * CSng(Math.Cos(Ang))
        spdy = Speed * CSng(Math.Sin(Ang))
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return kill
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, _
                    ByVal CI As Integer) Implements IMonster.Draw
        Dim cx As Single = Math.Cos(internalcounter / 16)
        Dim sx As Single = Math.Sin(internalcounter / 16)
        vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * cx, 2 * sx, 0, -1, 0, 0)
        vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * sx, 2 * -cx, 0, -1, 0, 1)
        vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * -sx, 2 * cx, 0, -1, 1, 0)
        vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * -cx, 2 * -sx, 0, -1, 1, 1)
    End Sub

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
            Return 97
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    ''' <summary>
    ''' Same per-axis bounce as the largest rock, using the inherited boundary.
    ''' </summary>
    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        mr.Offset(spdx, 0)
        If mr.Right > boundary.Right Then
            spdx = -spdx
            mr.Offset(spdx, 0)
        ElseIf mr.Left < boundary.Left Then
            spdx = -spdx
            mr.Offset(spdx, 0)
        End If

        mr.Offset(0, spdy)
        If mr.Bottom > boundary.Bottom Then
            spdy = -spdy
            mr.Offset(0, spdy)
        ElseIf mr.Top < boundary.Top Then
            spdy = -spdy
            mr.Offset(0, spdy)
        End If

        internalcounter += 1

        If hp <= 0 Then
            For i As Integer = 1 To sc
                Q.Monsters.Add(New SpaceRockS(mr.X + 16, mr.Y + 16, spdx * 2, _
                                              sc, RI.NextDouble * 3.14, boundary))
            Next
            kill = True
        End If
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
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
''' Smallest rock; it has no Random because its split does not depend on chance.
''' </summary>
Public Class SpaceRockS
    Implements IMonster

    Private mr As RectangleF
    Private boundary As RectangleF
    Private hp As Integer
    Private sc As Integer
    Private internalcounter As Integer
    Private spdx As Single
    Private spdy As Single
    Private kill As Boolean

    Private Const MYWIDTH As Single = 16
    Private Const MYHEIGHT As Single = 16
    Private Const BOUNDWIDTH As Single = 1024
    Private Const BOUNDHEIGHT As Single = 512

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Speed As Single, _
                   ByVal SpawnCount As Integer, ByVal Ang As Double, ByVal Bound As RectangleF)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        boundary = Bound
        hp = 1
        sc = SpawnCount
        spdx = Speed * CSng(Math.Cos(Ang))
        spdy = Speed * CSng(Math.Sin(Ang))
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return kill
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, _
                    ByVal CI As Integer) Implements IMonster.Draw
        Dim cx As Single = Math.Cos(internalcounter / 16)
        Dim sx As Single = Math.Sin(internalcounter / 16)
        vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * cx, 2 * sx, 0, -1, 0, 0)
        vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * sx, 2 * -cx, 0, -1, 0, 1)
        vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * -sx, 2 * cx, 0, -1, 1, 0)
        vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * -cx, 2 * -sx, 0, -1, 1, 1)
    End Sub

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
            Return 97
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    ''' <summary>
    ''' Same per-axis bounce as the larger rocks.
    ''' </summary>
    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        mr.Offset(spdx, 0)
        If mr.Right > boundary.Right Then
            spdx = -spdx
            mr.Offset(spdx, 0)
        ElseIf mr.Left < boundary.Left Then
            spdx = -spdx
            mr.Offset(spdx, 0)
        End If

        mr.Offset(0, spdy)
        If mr.Bottom > boundary.Bottom Then
            spdy = -spdy
            mr.Offset(0, spdy)
        ElseIf mr.Top < boundary.Top Then
            spdy = -spdy
            mr.Offset(0, spdy)
        End If

        internalcounter += 1

        ' Ignores sc: it always adds exactly two StoneBullet objects at its centre, whose
        ' constructor arguments differ only in the sign of the third.
        If hp <= 0 Then
            Q.Monsters.Add(New StoneBullet(mr.X + 8, mr.Y + 8, -8, 0, 0, 0, 120))
            Q.Monsters.Add(New StoneBullet(mr.X + 8, mr.Y + 8, 8, 0, 0, 0, 120))
            kill = True
        End If
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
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
