' Runs a small enemy that, while idle, homes toward a height set by R.Top. Once R comes within 400
' units horizontally, it commits to one of four attack patterns and drifts left until it expires.
' internalcounter is the shared clock: its idle value picks the pattern, it is reset when the
' attack starts, and it then paces the repeating patterns. It also bounds the attack to about 600
' Move calls in Dead and selects the animation frame in Draw. Aquabullets pass through without
' damage, and the single hit point means any other hit kills it.
Imports System.Drawing
Namespace Project3
Public Class Cloud : Implements IMonster

        Private mr As RectangleF
        Private hp As Integer
        ''' <summary>
        ''' internalcounter counts Move calls and is reset only once, when the attack begins. atk
        ''' holds the chosen pattern, 0 to 3, and never changes after that.
        ''' </summary>
        Private internalcounter, atk As Integer
        ''' <summary>
        ''' attacking never goes back to False. done keeps the one-time patterns 1 and 3 from firing
        ''' more than once.
        ''' </summary>
        Private attacking, done As Boolean
        ''' <summary>
        ''' The Random comes from the caller, so each draw here advances whatever sequence the
        ''' caller handed in.
        ''' </summary>
        Private RI As Random

        Private Const MYWIDTH As Single = 48
        Private Const MYHEIGHT As Single = 24
        ''' <summary>
        ''' XAZ is the horizontal distance, in either direction, under which the attack starts.
        ''' YDIFF is the offset from R.Top that the idle cloud homes toward.
        ''' </summary>
        Private Const XAZ As Single = 400
        Private Const YDIFF As Single = 200

        Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal RI As Random)
            mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
            ' One hit point, so the first hit from anything other than an Aquabullet kills it.
            hp = 1
            Me.RI = RI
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
                Return 82
            End Get
        End Property

        ''' <summary>
        ''' An Aquabullet hit only queues ShotThru and reaches End Function without a Return, which
        ''' in Visual Basic yields False. Every other shot type costs one hp, queues ShotHit and
        ''' returns True.
        ''' </summary>
        Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
            'takes damage
            If BY = ShotTypes.Aquabullet Then
                Q.SonicEvents.Add(SonicEventType.ShotThru)
            Else
                hp -= 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            End If
        End Function
        Public Function Dead() As Boolean Implements IMonster.Dead
            ' The cloud expires by damage or by age. The Move that starts the attack leaves
            ' internalcounter at 1, so after 600 more attacking Move calls it reaches 601 and this
            ' turns true.
            Return hp <= 0 OrElse (internalcounter > 600 AndAlso attacking)
        End Function
        Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
            'behaves somewhat like a ufo but only attacks when you're close
            If attacking Then
                ' The Select runs only on Moves after the one that set attacking, so the first
                ' attacking pass sees internalcounter = 1. The repeating patterns therefore fire
                ' first at their half-period.
                Select Case atk
                    ' Pattern 0 alternates ForceMods from the left and right edges of the box
                    ' every 16 Moves. With the counter starting at 1, the first spawns at 16 from
                    ' the right edge and the next at 32 from the left edge.
                    Case 0
                        'wind
                        If internalcounter Mod 32 = 0 Then
                            Q.Monsters.Add(New ForceMod(mr.X, mr.Y, 0, 5, 0, 0, 200))
                        ElseIf internalcounter Mod 32 = 16 Then
                            Q.Monsters.Add(New ForceMod(mr.X + MYWIDTH, mr.Y, 0, 5, 0, 0, 200))
                        End If
                    ' Pattern 1 waits until the cloud's left edge is left of R.Left, then drops
                    ' one Napalm from its top-left. The attack began with mr.Left under R.Left +
                    ' 400, and the cloud drifts 1 unit per Move for 600 Moves. So for a stationary
                    ' R the drop happens before Dead turns true.
                    Case 1
                        'napalm
                        If Not done Then
                            If mr.Left < R.Left Then
                                Q.Monsters.Add(New Napalm(mr.X, mr.Y, 0, 3, 0, 0, 70))
                                done = True
                            End If
                        End If
                    ' Pattern 2 fires every 12 Moves, alternating edges. At counter 12 the
                    ' right-edge bullet gets a third argument in [0, 4); at counter 24 the
                    ' left-edge one gets a value in (-4, 0], because NextDouble lies in [0, 1).
                    Case 2
                        'sprays aquabullets
                        If internalcounter Mod 24 = 0 Then
                            Q.Monsters.Add(New Aquabullet(mr.X, mr.Y, Convert.ToSingle(-4 * RI.NextDouble()), -4, 0, 0.05, 200))
                        ElseIf internalcounter Mod 24 = 12 Then
                            Q.Monsters.Add(New Aquabullet(mr.X + MYWIDTH, mr.Y, Convert.ToSingle(4 * RI.NextDouble()), -4, 0, 0.05, 200))
                        End If
                    ' Pattern 3 uses the same one-time trigger as pattern 1, but spawns forty
                    ' CustomShots 500 units off mr.Y, each wrapping its own Aquabullet. Arguments
                    ' are evaluated left to right, so each call draws twice from RI. The third
                    ' argument comes from 12 - 24 * NextDouble, in (-12, 12]; the eighth comes
                    ' from RI.Next(500), in 0 to 499.
                    Case 3
                        'summons an aquabullet rain to get you to move
                        If Not done Then
                            If mr.Left < R.Left Then
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                Q.Monsters.Add(New CustomShot(mr.X, mr.Y - 500, 12 - Convert.ToSingle(24 * RI.NextDouble()), 0, 0, 0, 60, RI.Next(500), New Aquabullet(0, 0, 1, 3, 0, 0.03125, 400)))
                                ' Set only after all forty are queued, so the whole rain goes out
                                ' in a single Move.
                                done = True
                            End If
                        End If
                End Select
                ' While attacking, the cloud only drifts left, 1 unit per Move, and stops
                ' following R vertically.
                mr.Offset(-1, 0)
            Else
                'spots you and starts attacking
                If R.Left - mr.Left < XAZ AndAlso mr.Left - R.Left < XAZ Then
                    ' Both differences must be under XAZ, so R.Left within 400 in either direction
                    ' starts the attack. atk is the idle counter modulo 4: a counter of 13 when R
                    ' comes into range gives atk 1, the napalm drop. Resetting the counter right
                    ' after starts both the pattern timing and the 600-Move lifetime from zero.
                    attacking = True
                    atk = internalcounter Mod 4
                    internalcounter = 0
                End If
                ' This still runs on the Move that starts the attack. The cloud steps 2 units
                ' toward the Y value R.Top - YDIFF. With no dead zone, once it reaches that value
                ' it keeps stepping back and forth by 2 around it.
                If mr.Top < R.Top - YDIFF Then
                    mr.Offset(0, 2)
                Else
                    mr.Offset(0, -2)
                End If
            End If
            ' Incremented on every Move, idle or attacking, so Draw animates in both states.
            internalcounter += 1
        End Sub
        Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
            ' The frame advances every 6 Moves and cycles through the texture quadrants top-left,
            ' top-right, bottom-left, bottom-right. Integer division means internalcounter 20
            ' gives 20 \ 6 = 3, frame 3, and 24 gives 4 Mod 4 = 0, frame 0. The quad is 2 by 2
            ' local units despite the 48-by-24 hit box, and vs must hold CI + 4 elements.
            Select Case (internalcounter \ 6) Mod 4
                Case 0
                    vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
                    vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 0.5)
                    vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5, 0)
                    vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5, 0.5)
                Case 1
                    vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, 0)
                    vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5, 0.5)
                    vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
                    vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 0.5)
                Case 2
                    vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0.5)
                    vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
                    vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5, 0.5)
                    vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5, 1)
                Case 3
                    vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, 0.5)
                    vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5, 1)
                    vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0.5)
                    vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
            End Select
        End Sub
End Class
End Namespace
