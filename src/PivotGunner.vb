' Drives a stationary enemy that waits facing its target and turns round if the target stays
' behind long enough. It fires four CustomShot projectiles per volley, each carrying a fresh
' Bullet, into Q.Monsters. Each tick, Move updates turncounter, chargecounter, atkcounter and
' frame. Draw reads frame and goingleft to pick one of eight cells in a four-by-two sprite sheet,
' with white vertex colour. Harm lowers hp and Dead reads it, and the rectangle fixed at
' construction backs Rect, Position, IntersectsWith, Width and Height. The structure matches
' ArcGunner except for the volley pattern and the vertex colour.
#Region "Imports"

Imports System.Drawing
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

#End Region

Namespace Project3
    Public Class PivotGunner
        Implements IMonster

#Region "Fields"

        ''' <summary>
        ''' Spawn rectangle. Only the constructor writes it, and Move reads X, Right and Y to place
        ''' shots.
        ''' </summary>
        Private mr As RectangleF
        ''' <summary>
        ''' Starts at 2, so the second Harm call makes Dead return True.
        ''' </summary>
        Private hp As Integer = 2

        ''' <summary>
        ''' True selects the top texture row and makes a target with R.Left greater than mr.Left
        ''' count as behind. False uses the bottom row and treats R.Left less than mr.Left as
        ''' behind.
        ''' </summary>
        Private goingleft As Boolean

        ''' <summary>
        ''' Counts consecutive idle ticks with the target behind; 128 of them flip goingleft.
        ''' </summary>
        Private turncounter As Integer
        ''' <summary>
        ''' Idle ticks with the target in front, accumulated across interruptions. At 128 a volley
        ''' begins and the count drops back to 0.
        ''' </summary>
        Private chargecounter As Integer
        ''' <summary>
        ''' 0 while idle. During a volley it counts 1 to 32, and shots leave at 8, 16, 24 and 32.
        ''' </summary>
        Private atkcounter As Integer

        ''' <summary>
        ''' Animation column 0 to 3. Move never sets any other value, which matters because Draw's
        ''' Select Case writes no vertices outside that range.
        ''' </summary>
        Private frame As Integer

        ''' <summary>
        ''' Size of the hit box only; the drawn quad is sized by sizemult in Draw.
        ''' </summary>
        Private Const MYWIDTH As Single = 32.0F
        Private Const MYHEIGHT As Single = 32.0F

#End Region

#Region "Methods"

        ''' <summary>
        ''' goleft sets the initial facing. The counters default to zero, so the first Move call
        ''' starts in the idle, charging state.
        ''' </summary>
        Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal goleft As Boolean)
            mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
            goingleft = goleft

        End Sub

        ''' <summary>
        ''' Also true for negative hp, which repeated hits can produce.
        ''' </summary>
        Public Function Dead() As Boolean Implements IMonster.Dead
            Return hp <= 0
        End Function

        ''' <summary>
        ''' Writes exactly four vertices into the caller's array, starting at index CI, each
        ''' coloured Color.White.ToArgb. With sizemult 1 the corners come in the order (0,0), (0,2),
        ''' (2,0), (2,2), each paired with the matching texture corner.
        ''' </summary>
        Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
            Dim sizemult As Single = 1.0F
            'Draw the lowest point
            If goingleft = True Then

                ' Left-facing cells sit in the upper half of the texture; frame 3, for instance,
                ' spans u 0.75 to 1 and v 0 to 0.5.
                Select Case frame
                    Case 0 'Charging
                        vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.0F, 0)
                        vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * sizemult, 0, Color.White.ToArgb, 0.0F, 0.5F)
                        vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * sizemult, 0, 0, Color.White.ToArgb, 0.25F, 0)
                        vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * sizemult, 2 * sizemult, 0, Color.White.ToArgb, 0.25F, 0.5F)

                    Case 1 'Low Height, charge
                        vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.25F, 0)
                        vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * sizemult, 0, Color.White.ToArgb, 0.25F, 0.5F)
                        vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * sizemult, 0, 0, Color.White.ToArgb, 0.5F, 0)
                        vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * sizemult, 2 * sizemult, 0, Color.White.ToArgb, 0.5F, 0.5F)

                    Case 2 'Med Height, charge
                        vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.5F, 0)
                        vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * sizemult, 0, Color.White.ToArgb, 0.5F, 0.5F)
                        vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * sizemult, 0, 0, Color.White.ToArgb, 0.75F, 0)
                        vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * sizemult, 2 * sizemult, 0, Color.White.ToArgb, 0.75F, 0.5F)

                    Case 3 'High Height, fire
                        vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.75F, 0)
                        vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * sizemult, 0, Color.White.ToArgb, 0.75F, 0.5F)
                        vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * sizemult, 0, 0, Color.White.ToArgb, 1, 0)
                        vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * sizemult, 2 * sizemult, 0, Color.White.ToArgb, 1, 0.5F)
                End Select

            ElseIf goingleft = False Then
                ' Right-facing cells reuse the same columns from the lower half, v 0.5 to 1.
                Select Case frame
                    Case 0 'Charging
                        vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.0F, 0.5F)
                        vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * sizemult, 0, Color.White.ToArgb, 0.0F, 1)
                        vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * sizemult, 0, 0, Color.White.ToArgb, 0.25F, 0.5F)
                        vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * sizemult, 2 * sizemult, 0, Color.White.ToArgb, 0.25F, 1)

                    Case 1 'Low Height, charge
                        vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.25F, 0.5F)
                        vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * sizemult, 0, Color.White.ToArgb, 0.25F, 1)
                        vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * sizemult, 0, 0, Color.White.ToArgb, 0.5F, 0.5F)
                        vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * sizemult, 2 * sizemult, 0, Color.White.ToArgb, 0.5F, 1)

                    Case 2 'Med Height, charge
                        vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.5F, 0.5F)
                        vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * sizemult, 0, Color.White.ToArgb, 0.5F, 1)
                        vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * sizemult, 0, 0, Color.White.ToArgb, 0.75F, 0.5F)
                        vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * sizemult, 2 * sizemult, 0, Color.White.ToArgb, 0.75F, 1)

                    Case 3 'High Height, fire
                        vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.75F, 0.5F)
                        vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * sizemult, 0, Color.White.ToArgb, 0.75F, 1)
                        vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * sizemult, 0, 0, Color.White.ToArgb, 1, 0.5F)
                        vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * sizemult, 2 * sizemult, 0, Color.White.ToArgb, 1, 1)
                End Select

            End If

        End Sub

        ''' <summary>
        ''' Damage is one per hit regardless of BY and ISpd. The ShotHit event goes into
        ''' Q.SonicEvents, and True is always returned.
        ''' </summary>
        Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        End Function

        ''' <summary>
        ''' Per-tick update against the target rectangle R, split by facing into two mirrored
        ''' branches. Each branch first handles idle behaviour (turn or charge) or, once a volley is
        ''' running, only the firing schedule, and then applies the turncounter thresholds. Because
        ''' turncounter resets as soon as the target is in front while idle, a turn needs 128
        ''' unbroken ticks with the target behind.
        ''' </summary>
        Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
            If goingleft = True Then

                'Decide if we shoud start firing
                If atkcounter = 0 Then
                    'Not firing. Are we turning around physically to face SONIC?
                    If R.Left > mr.Left Then

                        'Keep turning around
                        turncounter += 1
                    Else

                        'SONIC is on the left now, maybe start firing?
                        turncounter = 0
                        ' Traced: after 128 ticks in front, atkcounter becomes 1 and chargecounter
                        ' 0, so every volley is preceded by a fresh 128-tick charge.
                        chargecounter += 1

                        'Shoud we start firing?
                        If chargecounter >= 128 Then
                            atkcounter = 1
                            chargecounter = 0
                        End If

                        ' Clears the pose left from a partial turn, such as frame 1 after 40 ticks
                        ' behind, once the target is back in front.
                        frame = 0
                    End If
                Else
                    ' Facing left, the volley lasts 32 ticks, with shots at ticks 8, 16, 24 and
                    ' 32. All use horizontal value -5, and the seventh argument steps down through
                    ' 32, 24, 16 and 8.
                    atkcounter += 1
                    If atkcounter = 8 Then
                        'Fire shots!
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y + 10, -5, 0, 0, 0, 32, 10, New Bullet(0, 0, 0, -4, 0, 0, 200)))
                    ElseIf atkcounter = 16 Then
                        'Fire shots!
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y + 10, -5, 0, 0, 0, 24, 10, New Bullet(0, 0, 0, -4, 0, 0, 200)))
                    ElseIf atkcounter = 24 Then
                        'Fire shots!
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y + 10, -5, 0, 0, 0, 16, 10, New Bullet(0, 0, 0, -4, 0, 0, 200)))

                    ElseIf atkcounter = 32 Then
                        'Fire shots!
                        Q.Monsters.Add(New CustomShot(mr.X, mr.Y + 10, -5, 0, 0, 0, 8, 10, New Bullet(0, 0, 0, -4, 0, 0, 200)))
                        ' Wrapping to 0 right after the fourth shot returns the gunner to idle on
                        ' the next tick.
                        atkcounter = 0
                    End If

                End If
                'Either reset the turncounter, or continue turning around?
                If turncounter = 128 Then
                    'Face the other way
                    goingleft = False
                    ' A completed turn clears turncounter and the pose, while charge progress
                    ' stays.
                    turncounter = 0
                    frame = 0

                ElseIf turncounter = 96 Then
                    ' Only exact thresholds change frame, so the last pose holds between them:
                    ' ticks 32 to 63 show frame 1, 64 to 95 frame 2, and 96 to 127 frame 3.
                    frame = 3
                ElseIf turncounter = 64 Then
                    frame = 2
                ElseIf turncounter = 32 Then
                    frame = 1
                End If
            Else

                'Decide if we shoud start firing
                If atkcounter = 0 Then
                    'Not firing. Are we turning around physically to face SONIC?
                    If R.Left < mr.Left Then

                        'Keep turning around
                        turncounter += 1
                    Else

                        'SONIC is on the right now, maybe start firing?
                        turncounter = 0
                        ' Same charge logic as the left branch. Setting frame before the charge
                        ' check makes no difference, since nothing in between reads it.
                        frame = 0
                        chargecounter += 1

                        'Shoud we start firing?
                        If chargecounter >= 128 Then
                            atkcounter = 1
                            chargecounter = 0
                        End If
                    End If
                Else
                    ' The right-facing volley keeps the same 8-tick spacing but uses horizontal
                    ' value 4 instead of -5. Its seventh argument steps through 40, 32, 24 and 16,
                    ' each 8 higher than the left-facing counterpart.
                    atkcounter += 1
                    If atkcounter = 8 Then
                        'Fire shots!
                        Q.Monsters.Add(New CustomShot(mr.Right, mr.Y + 10, 4, 0, 0, 0, 40, 10, New Bullet(0, 0, 0, -4, 0, 0, 200)))
                    ElseIf atkcounter = 16 Then
                        'Fire shots!
                        Q.Monsters.Add(New CustomShot(mr.Right, mr.Y + 10, 4, 0, 0, 0, 32, 10, New Bullet(0, 0, 0, -4, 0, 0, 200)))
                    ElseIf atkcounter = 24 Then
                        'Fire shots!
                        Q.Monsters.Add(New CustomShot(mr.Right, mr.Y + 10, 4, 0, 0, 0, 24, 10, New Bullet(0, 0, 0, -4, 0, 0, 200)))

                    ElseIf atkcounter = 32 Then
                        'Fire shots!
                        Q.Monsters.Add(New CustomShot(mr.Right, mr.Y + 10, 4, 0, 0, 0, 16, 10, New Bullet(0, 0, 0, -4, 0, 0, 200)))
                        ' Ends the volley after the fourth shot; chargecounter is already 0, so
                        ' the next volley needs another full 128-tick charge.
                        atkcounter = 0
                    End If

                End If
                'Either reset the turncounter, or continue turning around?
                If turncounter = 128 Then
                    'Face the other way
                    goingleft = True
                    ' After this flip, the next tick treats the target as behind when R.Left is
                    ' greater than mr.Left.
                    turncounter = 0
                    frame = 0
                ElseIf turncounter = 96 Then
                    frame = 3
                ElseIf turncounter = 64 Then
                    frame = 2
                ElseIf turncounter = 32 Then
                    frame = 1
                End If

            End If
        End Sub

        ''' <summary>
        ''' RectangleF is a value type, so this hands back a copy of mr.
        ''' </summary>
        Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
            Get
                Return mr
            End Get
        End Property

#End Region

#Region "Properties"

        ''' <summary>
        ''' Built from the rectangle's top-left, with z fixed at 0.
        ''' </summary>
        Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
            Get
                Return New Vector3(mr.X, mr.Y, 0)
            End Get
        End Property

        ''' <summary>
        ''' Plain overlap of the stored rectangle with R.
        ''' </summary>
        Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
            Return mr.IntersectsWith(R)
        End Function

        Public ReadOnly Property Height() As Single Implements IMonster.Height
            Get
                Return MYHEIGHT
            End Get
        End Property

        ''' <summary>
        ''' Same constant 70 as ArcGunner, so this value alone does not tell the two apart.
        ''' </summary>
        Public ReadOnly Property ID() As Integer Implements IMonster.ID
            Get
                Return 70
            End Get
        End Property

        ''' <summary>
        ''' Fixed at 32, matching the rectangle's width.
        ''' </summary>
        Public ReadOnly Property Width() As Single Implements IMonster.Width
            Get
                Return MYWIDTH
            End Get
        End Property

#End Region

    End Class
End Namespace
