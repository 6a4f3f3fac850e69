' A stationary enemy that counts Move calls while R lies within 1600 units horizontally on either
' side. Every 128th counted call it launches sixteen CustomShot objects from its centre, each
' carrying a Bullet with random X and Y values. Its rectangle is set once in the constructor and
' never moved. The same counter drives Draw's four-frame animation. Harm applies a per-shot-type
' damage table to hp, which Dead reads.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports System.Drawing

Namespace Project3
Public Class Pyromist
    Implements IMonster

    Private mr As New RectangleF
    ''' <summary>
    ''' Five hit points. For example, Aquabullet (3) then Rubberet (2) leaves 0, and Dead turns
    ''' true.
    ''' </summary>
    Private hp As Integer = 5
    Private internalcounter As Integer
    Private screwed As Boolean
    ''' <summary>
    ''' Supplied by the caller and drawn from thirty-two times per volley.
    ''' </summary>
    Private RI As Random
    Private Const MYWIDTH As Single = 32
    Private Const MYHEIGHT As Single = 32
    ''' <summary>
    ''' Horizontal activation range, tested in both directions in Move.
    ''' </summary>
    Private Const XAZ As Single = 1600

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal RNG As Random)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        RI = RNG
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function

    Public Sub Draw(ByRef vs() As Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' Frames change every eight counter steps, so a full cycle takes 32. Move resets the
        ' counter at 128, a multiple of 32, so the animation wraps back to frame 0 without a jump.
        ' Each case writes a 2x2 quad at CI to CI+3 showing one quarter-wide strip of the texture.
        Select Case (internalcounter \ 8) Mod 4
            Case 0
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, Color.White.ToArgb, 0, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, Color.White.ToArgb, 0.25F, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, Color.White.ToArgb, 0.25F, 1)
            Case 1
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.25F, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, Color.White.ToArgb, 0.25F, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, Color.White.ToArgb, 0.5F, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, Color.White.ToArgb, 0.5F, 1)
            Case 2
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.5F, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, Color.White.ToArgb, 0.5F, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, Color.White.ToArgb, 0.75F, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, Color.White.ToArgb, 0.75F, 1)
            Case 3
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.75F, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, Color.White.ToArgb, 0.75F, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, Color.White.ToArgb, 1, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, Color.White.ToArgb, 1, 1)

        End Select
    End Sub

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        ' The damage table is checked in order. ShockWave, Screwer and Napalm take 1; Rubberet,
        ' ForceMod and Stonebullet take 2; Aquabullet takes 3. Each of these adds ShotHit and
        ' returns True. Damage is subtracted without clamping, so hp can fall below 0, which Dead
        ' still counts as dead.
        If BY = ShotTypes.ShockWave Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.Aquabullet Then
            hp -= 3
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.Rubberet Then
            hp -= 2
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.Corkwheel Then
            ' Corkwheel does no damage, adds ShotThru and returns False, the same outcome as any
            ' type not listed.
            Q.SonicEvents.Add(SonicEventType.ShotThru)
            Return False
        ElseIf BY = ShotTypes.Screwer Then
            hp -= 1
            ' Screwer is the only type that also sets screwed.
            screwed = True
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.Napalm Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.ForceMod Then
            hp -= 2
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.Stonebullet Then
            hp -= 2
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        End If

        ' Reached only by shot types with no branch above.
        Q.SonicEvents.Add(SonicEventType.ShotThru)
        Return False
    End Function

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 96
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' Both differences must be under 1600, which means |mr.Left - R.Left| < 1600. Out of range
        ' the counter pauses, so the firing timer resumes where it stopped once R comes back.
        If mr.Left - R.Left < XAZ AndAlso R.Left - mr.Left < XAZ Then
            internalcounter += 1
            ' The counter restarts from 0 before the volley, giving one volley per 128 in-range
            ' calls.
            If internalcounter = 128 Then
                internalcounter = 0
                ' Each shot starts at mr.X + 16, mr.Y + 16, the centre of the 32x32 rectangle.
                ' RI.Next(41) returns 0 to 40, so (n - 20) / 4 ranges from -5 to 5 in steps of
                ' 0.25; for example, n = 33 gives 3.25. The '/' operator divides in floating
                ' point. The two draws are independent, so each of the sixteen Bullets gets its
                ' own pair.
                Q.Monsters.Add(New CustomShot(mr.X + 16, mr.Y + 16, 0, -4, 0, 0, 100, 1, New Bullet(0, 0, ((RI.Next(41) - 20) / 4), ((RI.Next(41) - 20) / 4), 0, 0.3, 256)))
                Q.Monsters.Add(New CustomShot(mr.X + 16, mr.Y + 16, 0, -4, 0, 0, 100, 1, New Bullet(0, 0, ((RI.Next(41) - 20) / 4), ((RI.Next(41) - 20) / 4), 0, 0.3, 256)))
                Q.Monsters.Add(New CustomShot(mr.X + 16, mr.Y + 16, 0, -4, 0, 0, 100, 1, New Bullet(0, 0, ((RI.Next(41) - 20) / 4), ((RI.Next(41) - 20) / 4), 0, 0.3, 256)))
                Q.Monsters.Add(New CustomShot(mr.X + 16, mr.Y + 16, 0, -4, 0, 0, 100, 1, New Bullet(0, 0, ((RI.Next(41) - 20) / 4), ((RI.Next(41) - 20) / 4), 0, 0.3, 256)))
                Q.Monsters.Add(New CustomShot(mr.X + 16, mr.Y + 16, 0, -4, 0, 0, 100, 1, New Bullet(0, 0, ((RI.Next(41) - 20) / 4), ((RI.Next(41) - 20) / 4), 0, 0.3, 256)))
                Q.Monsters.Add(New CustomShot(mr.X + 16, mr.Y + 16, 0, -4, 0, 0, 100, 1, New Bullet(0, 0, ((RI.Next(41) - 20) / 4), ((RI.Next(41) - 20) / 4), 0, 0.3, 256)))
                Q.Monsters.Add(New CustomShot(mr.X + 16, mr.Y + 16, 0, -4, 0, 0, 100, 1, New Bullet(0, 0, ((RI.Next(41) - 20) / 4), ((RI.Next(41) - 20) / 4), 0, 0.3, 256)))
                Q.Monsters.Add(New CustomShot(mr.X + 16, mr.Y + 16, 0, -4, 0, 0, 100, 1, New Bullet(0, 0, ((RI.Next(41) - 20) / 4), ((RI.Next(41) - 20) / 4), 0, 0.3, 256)))
                Q.Monsters.Add(New CustomShot(mr.X + 16, mr.Y + 16, 0, -4, 0, 0, 100, 1, New Bullet(0, 0, ((RI.Next(41) - 20) / 4), ((RI.Next(41) - 20) / 4), 0, 0.3, 256)))
                Q.Monsters.Add(New CustomShot(mr.X + 16, mr.Y + 16, 0, -4, 0, 0, 100, 1, New Bullet(0, 0, ((RI.Next(41) - 20) / 4), ((RI.Next(41) - 20) / 4), 0, 0.3, 256)))
                Q.Monsters.Add(New CustomShot(mr.X + 16, mr.Y + 16, 0, -4, 0, 0, 100, 1, New Bullet(0, 0, ((RI.Next(41) - 20) / 4), ((RI.Next(41) - 20) / 4), 0, 0.3, 256)))
                Q.Monsters.Add(New CustomShot(mr.X + 16, mr.Y + 16, 0, -4, 0, 0, 100, 1, New Bullet(0, 0, ((RI.Next(41) - 20) / 4), ((RI.Next(41) - 20) / 4), 0, 0.3, 256)))
                Q.Monsters.Add(New CustomShot(mr.X + 16, mr.Y + 16, 0, -4, 0, 0, 100, 1, New Bullet(0, 0, ((RI.Next(41) - 20) / 4), ((RI.Next(41) - 20) / 4), 0, 0.3, 256)))
                Q.Monsters.Add(New CustomShot(mr.X + 16, mr.Y + 16, 0, -4, 0, 0, 100, 1, New Bullet(0, 0, ((RI.Next(41) - 20) / 4), ((RI.Next(41) - 20) / 4), 0, 0.3, 256)))
                Q.Monsters.Add(New CustomShot(mr.X + 16, mr.Y + 16, 0, -4, 0, 0, 100, 1, New Bullet(0, 0, ((RI.Next(41) - 20) / 4), ((RI.Next(41) - 20) / 4), 0, 0.3, 256)))
                Q.Monsters.Add(New CustomShot(mr.X + 16, mr.Y + 16, 0, -4, 0, 0, 100, 1, New Bullet(0, 0, ((RI.Next(41) - 20) / 4), ((RI.Next(41) - 20) / 4), 0, 0.3, 256)))

            End If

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
