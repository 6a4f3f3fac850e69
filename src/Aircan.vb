' Runs a 64-by-64 enemy that bounces diagonally inside a fixed rectangle and bursts into eighteen
' aimed shots once destroyed. Harm only lowers hp. On the first Move call after hp reaches zero,
' Move sets kill and pushes the burst into Q.Monsters, so Dead reports true only after that Move
' has run. Draw picks one of four sprite quadrants from the current signs of vx and vy.
Imports System.Drawing
Namespace Project3
Public Class Aircan : Implements IMonster

        ''' <summary>
        ''' mr is the live hit box and moves on every Move call. Bounds is fixed at construction and
        ''' is only used to turn the velocity around; mr is never clamped to it.
        ''' </summary>
        Private mr, bounds As RectangleF  'Bounds indicates how far the aircan can go.
        ''' <summary>
        ''' Both start equal to Speed, so motion is on a 45-degree diagonal and each bounce flips
        ''' the sign of one component.
        ''' </summary>
        Private vx, vy As Single
        ''' <summary>
        ''' Starts at 4, so the fourth Harm call brings it to zero.
        ''' </summary>
        Private hp As Integer
        ''' <summary>
        ''' Set only inside Move, never in Harm, so death lags the killing hit by one Move call.
        ''' </summary>
        Private kill As Boolean

        Private Const MYWIDTH As Single = 64
        Private Const MYHEIGHT As Single = 64

        Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Boundary As RectangleF, ByVal Speed As Single)
            mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
            vx = Speed : vy = Speed : bounds = Boundary
            hp = 4
        End Sub

        Public ReadOnly Property Width() As Single Implements IMonster.Width
            Get
                Return MYWIDTH
            End Get
        End Property
        Public ReadOnly Property Height() As Single Implements IMonster.Height
            Get
                Return MYHEIGHT
            End Get
        End Property
        Public ReadOnly Property Rect() As RectangleF Implements IMonster.Rect
            Get
                Return mr
            End Get
        End Property
        Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
            Get
                Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
            End Get
        End Property
        Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
            Return mr.IntersectsWith(R)
        End Function

        Public ReadOnly Property ID() As Integer Implements IMonster.ID
            Get
                Return 80
            End Get
        End Property

        ''' <summary>
        ''' Every hit counts, whatever BY and ISpd are, and the function always returns True. hp can
        ''' go below zero if several hits land before the next Move.
        ''' </summary>
        Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
            hp -= 1

            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        End Function

        Public Function Dead() As Boolean Implements IMonster.Dead
            Return kill
        End Function

        ''' <summary>
        ''' X and Y are stepped and checked separately, so reaching a corner reverses both
        ''' components in one call. Example: with bounds.Right = 500, mr.Right = 498 and vx = 4,
        ''' mr.Right becomes 502 and vx turns to -4. The next call brings mr.Right back to 498.
        ''' </summary>
        Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
            mr.Offset(vx, 0)
            If mr.Right > bounds.Right Then
                vx = -vx
            ElseIf mr.Left < bounds.Left Then
                vx = -vx
            End If
            mr.Offset(0, vy)
            If mr.Bottom > bounds.Bottom Then
                vy = -vy
            ElseIf mr.Top < bounds.Top Then
                vy = -vy
            End If

            If hp <= 0 Then
                kill = True
                ' Axis is the unit vector from a point inside the box, 50 and 60 from its
                ' top-left, to R's top-left corner, so each child bullet is aimed where R was at
                ' death. Example: R at (200, 100) and mr at (100, 40) give V2 = (150, 100) and
                ' Axis = (1, 0), so SpeedX = 2.5 and SpeedY = 0.
                Dim V1, V2, Axis As Microsoft.DirectX.Vector2
                V1 = New Microsoft.DirectX.Vector2(R.Left, R.Top)
                V2 = New Microsoft.DirectX.Vector2(mr.X + 50, mr.Y + 60)
                Axis = Microsoft.DirectX.Vector2.Subtract(V1, V2)
                Axis.Normalize()
                Dim SpeedX As Single = Axis.X * 2.5F
                Dim SpeedY As Single = Axis.Y * 2.5F
                ' Three rings of six CustomShots leave from V2. In the first ring the third and
                ' fourth arguments are (±2, ±1) and (0, ±2); the next two rings use 1.5 times and
                ' 0.5 times those values. The eighth argument is 50, 10 and 90 for the three
                ' rings, and each shot wraps its own Aquabullet carrying the same aimed SpeedX and
                ' SpeedY.
                Q.Monsters.Add(New CustomShot(V2.X, V2.Y, -2, -1, 0, 0, 30, 50, New Aquabullet(0, 0, SpeedX, SpeedY, 0, 0, 200)))
                Q.Monsters.Add(New CustomShot(V2.X, V2.Y, 2, -1, 0, 0, 30, 50, New Aquabullet(0, 0, SpeedX, SpeedY, 0, 0, 200)))
                Q.Monsters.Add(New CustomShot(V2.X, V2.Y, -2, 1, 0, 0, 30, 50, New Aquabullet(0, 0, SpeedX, SpeedY, 0, 0, 200)))
                Q.Monsters.Add(New CustomShot(V2.X, V2.Y, 2, 1, 0, 0, 30, 50, New Aquabullet(0, 0, SpeedX, SpeedY, 0, 0, 200)))
                Q.Monsters.Add(New CustomShot(V2.X, V2.Y, 0, 2, 0, 0, 30, 50, New Aquabullet(0, 0, SpeedX, SpeedY, 0, 0, 200)))
                Q.Monsters.Add(New CustomShot(V2.X, V2.Y, 0, -2, 0, 0, 30, 50, New Aquabullet(0, 0, SpeedX, SpeedY, 0, 0, 200)))
                Q.Monsters.Add(New CustomShot(V2.X, V2.Y, -3, -1.5, 0, 0, 30, 10, New Aquabullet(0, 0, SpeedX, SpeedY, 0, 0, 200)))
                Q.Monsters.Add(New CustomShot(V2.X, V2.Y, 3, -1.5, 0, 0, 30, 10, New Aquabullet(0, 0, SpeedX, SpeedY, 0, 0, 200)))
                Q.Monsters.Add(New CustomShot(V2.X, V2.Y, -3, 1.5, 0, 0, 30, 10, New Aquabullet(0, 0, SpeedX, SpeedY, 0, 0, 200)))
                Q.Monsters.Add(New CustomShot(V2.X, V2.Y, 3, 1.5, 0, 0, 30, 10, New Aquabullet(0, 0, SpeedX, SpeedY, 0, 0, 200)))
                Q.Monsters.Add(New CustomShot(V2.X, V2.Y, 0, 3, 0, 0, 30, 10, New Aquabullet(0, 0, SpeedX, SpeedY, 0, 0, 200)))
                Q.Monsters.Add(New CustomShot(V2.X, V2.Y, 0, -3, 0, 0, 30, 10, New Aquabullet(0, 0, SpeedX, SpeedY, 0, 0, 200)))
                Q.Monsters.Add(New CustomShot(V2.X, V2.Y, -1, -0.5, 0, 0, 30, 90, New Aquabullet(0, 0, SpeedX, SpeedY, 0, 0, 200)))
                Q.Monsters.Add(New CustomShot(V2.X, V2.Y, 1, -0.5, 0, 0, 30, 90, New Aquabullet(0, 0, SpeedX, SpeedY, 0, 0, 200)))
                Q.Monsters.Add(New CustomShot(V2.X, V2.Y, -1, 0.5, 0, 0, 30, 90, New Aquabullet(0, 0, SpeedX, SpeedY, 0, 0, 200)))
                Q.Monsters.Add(New CustomShot(V2.X, V2.Y, 1, 0.5, 0, 0, 30, 90, New Aquabullet(0, 0, SpeedX, SpeedY, 0, 0, 200)))
                Q.Monsters.Add(New CustomShot(V2.X, V2.Y, 0, 1, 0, 0, 30, 90, New Aquabullet(0, 0, SpeedX, SpeedY, 0, 0, 200)))
                Q.Monsters.Add(New CustomShot(V2.X, V2.Y, 0, -1, 0, 0, 30, 90, New Aquabullet(0, 0, SpeedX, SpeedY, 0, 0, 200)))

            End If
        End Sub
        ''' <summary>
        ''' Writes one quad at vs(CI) to vs(CI + 3), so vs must hold at least CI + 4 elements.
        ''' Positions span 0 to 2 * Sz in local units with colour -1 (all bits set). Positive vx
        ''' selects the right texture half (u 0.5 to 1) and positive vy the lower half (v 0.5 to 1).
        ''' A zero component counts as not positive, so a zero Speed always shows the top-left
        ''' quadrant.
        ''' </summary>
        Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
            Dim Sz As Single = 1
            If vx > 0 Then
                If vy > 0 Then
                    vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, 0.5)
                    vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2 * Sz, 0, -1, 0.5, 1)
                    vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * Sz, 0, 0, -1, 1, 0.5)
                    vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * Sz, 2 * Sz, 0, -1, 1, 1)
                Else
                    vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, 0)
                    vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2 * Sz, 0, -1, 0.5, 0.5)
                    vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * Sz, 0, 0, -1, 1, 0)
                    vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * Sz, 2 * Sz, 0, -1, 1, 0.5)
                End If
            Else
                If vy > 0 Then
                    vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0.5)
                    vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2 * Sz, 0, -1, 0, 1)
                    vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * Sz, 0, 0, -1, 0.5, 0.5)
                    vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * Sz, 2 * Sz, 0, -1, 0.5, 1)
                Else
                    vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
                    vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2 * Sz, 0, -1, 0, 0.5)
                    vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * Sz, 0, 0, -1, 0.5, 0)
                    vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * Sz, 2 * Sz, 0, -1, 0.5, 0.5)
                End If
            End If
        End Sub

End Class
End Namespace
