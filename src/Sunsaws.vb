' A monster that waits as a small shell until the player comes within a horizontal range, drifts
' down toward the player, and on touching a surface opens into a larger form that walks along that
' surface and falls off its edges. Move runs a three-state machine on the shared flags isout and
' descending: idle shell, descending shell, and out. Move has to be called once per tick, because
' internalcounter, advanced at its end, times both the delays and the animation frame that Draw
' picks. Harm lowers hp according to the shot type, and Dead reports when hp has run out.
Imports Microsoft.DirectX

Namespace Project3
    Public Class Sunsaws
        Implements IMonster

        ''' <summary>
        ''' The hitbox and the position at once: every collision test moves this rectangle, and
        ''' Position and Rect read it back. It starts 8 by 8 at the spawn corner and grows when the
        ''' monster comes out.
        ''' </summary>
        Private mr As RectangleF
        ''' <summary>
        ''' Starts at 4, so one Stonebullet, two Aquabullet or Corkwheel hits, or four 1-damage hits
        ''' bring it to zero.
        ''' </summary>
        Private hp As Integer

        ''' <summary>
        ''' Counts Move calls. It is reset to 0 whenever a delay starts, so delays are measured in
        ''' ticks, and Draw derives the animation frame from it.
        ''' </summary>
        Private internalcounter As Integer
        ''' <summary>
        ''' delayactive means something different in each state: while descending it is the
        ''' overshoot after passing the player, and once out it is the pause after landing.
        ''' </summary>
        Private goingleft, delayactive, descending, isout As Boolean 'when not in shell
        Private falling As Boolean
        ''' <summary>
        ''' le and re are the left and right edges of the surface last landed on; walking fully past
        ''' either edge starts a fall. fallspeed grows while falling and is reset on landing.
        ''' </summary>
        Private le, re, fallspeed As Single

        ''' <summary>
        ''' Xo and Yo become the top-left corner; the monster starts idle in its shell, with every
        ''' other flag at its default of False.
        ''' </summary>
        Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
            mr = New RectangleF(Xo, Yo, WIDTHIN, HEIGHTIN)
            hp = 4
            isout = False
        End Sub
        Public Function Dead() As Boolean Implements IMonster.Dead
            Return hp <= 0
        End Function
        ''' <summary>
        ''' Writes four vertices into vs at CI through CI+3, so the caller must leave room for four.
        ''' Positions are a fixed 2 by 2 local quad that does not depend on mr; only the texture
        ''' coordinates change with state and frame.
        ''' </summary>
        Public Sub Draw(ByRef vs() As Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
            Dim scl As Single = 1.0F
            ' Integer division binds tighter than Mod, so this is (internalcounter \ 4) Mod 3: the
            ' frame advances every 4 ticks and cycles 0, 1, 2. For example, counter 13 gives 3 Mod
            ' 3 = 0.
            Dim i As Integer = internalcounter \ 4 Mod 3
            If isout Then
                ' The out form takes quarter-width columns from the lower half of the texture;
                ' frame 2 spans u from 0.5 to 0.75.
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0.0F * scl, 0.0F * scl, 0.0F, -256, 0.25F * i, 0.5F)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0.0F * scl, 2.0F * scl, 0.0F, -256, 0.25F * i, 1.0F)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2.0F * scl, 0.0F * scl, 0.0F, -256, 0.25F * (i + 1), 0.5F)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2.0F * scl, 2.0F * scl, 0.0F, -256, 0.25F * (i + 1), 1.0F)
            Else
                ' The shell form takes eighth-width columns from the top quarter of the texture;
                ' frame 1 spans u from 0.125 to 0.25.
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0.0F * scl, 0.0F * scl, 0.0F, -256, 0.125F * i, 0.0F)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0.0F * scl, 2.0F * scl, 0.0F, -256, 0.125F * i, 0.25F)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2.0F * scl, 0.0F * scl, 0.0F, -256, 0.125F * (i + 1), 0.0F)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2.0F * scl, 2.0F * scl, 0.0F, -256, 0.125F * (i + 1), 0.25F)
            End If
        End Sub
        ''' <summary>
        ''' Damage depends only on the shot type. Each hit queues a ShotHit sound and returns True,
        ''' so the caller can treat the shot as having landed.
        ''' </summary>
        Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
            If BY = ShotTypes.Aquabullet OrElse BY = ShotTypes.Corkwheel Then
                hp -= 2
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            ElseIf BY = ShotTypes.ShockWave OrElse BY = ShotTypes.ForceMod OrElse BY = ShotTypes.Napalm OrElse BY = ShotTypes.Plasma Then
                hp -= 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            ElseIf BY = ShotTypes.Stonebullet Then
                hp -= 4
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Else
                ' Any other shot type leaves hp untouched, queues a ShotDefend sound and returns
                ' False.
                Q.SonicEvents.Add(SonicEventType.ShotDefend)
                Return False
            End If
        End Function
        Public ReadOnly Property Height() As Single Implements IMonster.Height
            Get
                ' Reports the size of the current form from the constants, not from mr.
                If isout Then Return HEIGHTOUT Else Return HEIGHTIN
            End Get
        End Property
        Public ReadOnly Property ID() As Integer Implements IMonster.ID
            Get
                Return 77
            End Get
        End Property
        Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
            Return mr.IntersectsWith(R)
        End Function
        ''' <summary>
        ''' R is the player's rectangle. Exactly one state branch runs per call, and the counter
        ''' always advances at the end. Collision lists are scanned in a fixed order, and each scan
        ''' sees the rectangle as already moved by the scans before it.
        ''' </summary>
        Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
            Dim Rec As RectangleF
            If isout Then
                ' After landing the counter was set to 0, so the monster stands still for about
                ' 100 ticks before it starts walking.
                If delayactive Then
                    If internalcounter = 100 Then delayactive = False
                Else
                    If goingleft Then
                        ' Walks 4 units per tick. On any overlap the box is pushed right until its
                        ' left edge meets the obstacle's right edge, and it turns around.
                        mr.Offset(-4.0F, 0.0F)
                        For Each Rec In Q.Walls
                            If mr.IntersectsWith(Rec) Then
                                ' For example, Rec.Right = 50 and mr.Left = 47 shifts the box by
                                ' +3 so that it sits flush at 50.
                                mr.Offset(Rec.Right - mr.Left, 0.0F)
                                goingleft = False
                            End If
                        Next
                        For Each Rec In Q.Extrawalls
                            If mr.IntersectsWith(Rec) Then
                                mr.Offset(Rec.Right - mr.Left, 0.0F)
                                goingleft = False
                            End If
                        Next
                        For Each Rec In Q.EyeBeams
                            If mr.IntersectsWith(Rec) Then
                                mr.Offset(Rec.Right - mr.Left, 0.0F)
                                goingleft = False
                            End If
                        Next
                        For Each Rec In Q.CrossStays
                            If mr.IntersectsWith(Rec) Then
                                mr.Offset(Rec.Right - mr.Left, 0.0F)
                                goingleft = False
                            End If
                        Next
                        For Each Rec In Q.Groundwalls
                            If mr.IntersectsWith(Rec) Then
                                mr.Offset(Rec.Right - mr.Left, 0.0F)
                                goingleft = False
                            End If
                        Next
                        For Each Rec In Q.Crates
                            If mr.IntersectsWith(Rec) Then
                                mr.Offset(Rec.Right - mr.Left, 0.0F)
                                goingleft = False
                            End If
                        Next
                        For Each Rec In Q.Glasses
                            If mr.IntersectsWith(Rec) Then
                                mr.Offset(Rec.Right - mr.Left, 0.0F)
                                goingleft = False
                            End If
                        Next
                        ' The whole box has gone past the left edge of the current surface, so it
                        ' starts to fall; walking continues during the fall.
                        If mr.Right <= le Then falling = True
                    Else
                        ' Mirror of the leftward walk: the box is pushed back until its right edge
                        ' meets the obstacle's left edge, and it turns to go left.
                        mr.Offset(4.0F, 0.0F)
                        For Each Rec In Q.Walls
                            If mr.IntersectsWith(Rec) Then
                                mr.Offset(Rec.Left - mr.Right, 0.0F)
                                goingleft = True
                            End If
                        Next
                        For Each Rec In Q.Extrawalls
                            If mr.IntersectsWith(Rec) Then
                                mr.Offset(Rec.Left - mr.Right, 0.0F)
                                goingleft = True
                            End If
                        Next
                        For Each Rec In Q.EyeBeams
                            If mr.IntersectsWith(Rec) Then
                                mr.Offset(Rec.Left - mr.Right, 0.0F)
                                goingleft = True
                            End If
                        Next
                        For Each Rec In Q.CrossStays
                            If mr.IntersectsWith(Rec) Then
                                mr.Offset(Rec.Left - mr.Right, 0.0F)
                                goingleft = True
                            End If
                        Next
                        For Each Rec In Q.Groundwalls
                            If mr.IntersectsWith(Rec) Then
                                mr.Offset(Rec.Left - mr.Right, 0.0F)
                                goingleft = True
                            End If
                        Next
                        For Each Rec In Q.Crates
                            If mr.IntersectsWith(Rec) Then
                                mr.Offset(Rec.Left - mr.Right, 0.0F)
                                goingleft = True
                            End If
                        Next
                        For Each Rec In Q.Glasses
                            If mr.IntersectsWith(Rec) Then
                                mr.Offset(Rec.Left - mr.Right, 0.0F)
                                goingleft = True
                            End If
                        Next
                        ' Triggers only once the left edge has reached or passed the surface's
                        ' right edge, meaning the box has completely left the surface.
                        If mr.Left >= re Then falling = True
                    End If
                    ' The fall runs in the same tick as the horizontal step, so the monster moves
                    ' diagonally off ledges.
                    If falling Then
                        ' Drops by the old speed plus 0.4 and then speeds up by 0.8, capped at 40.
                        ' From speed 0 the drops are 0.4, 1.2, 2.0, and so on.
                        mr.Offset(0.0F, fallspeed + 0.4F)
                        fallspeed += 0.8F
                        If fallspeed >= 40.0F Then fallspeed = 40.0F
                        For Each Rec In Q.Platforms
                            ' Lands only if the bottom crossed the top during this tick. With an
                            ' old speed of 2, the box moved 2.4 and the new speed is 2.8, so the
                            ' window is bottom minus 4.0; this catches the crossing while ignoring
                            ' surfaces already far above the bottom.
                            If mr.Bottom >= Rec.Top AndAlso mr.Bottom - fallspeed - 1.2F <= Rec.Top Then
                                If mr.Left < Rec.Right AndAlso mr.Right > Rec.Left Then
                                    falling = False : fallspeed = 0.0F : le = Rec.Left : re = Rec.Right
                                    mr.Offset(0.0F, Rec.Top - mr.Bottom)
                                End If
                            End If
                        Next
                        ' Ice is landed on the same way as platforms, only from above.
                        For Each Rec In Q.Ices
                            If mr.Bottom >= Rec.Top AndAlso mr.Bottom - fallspeed - 1.2F <= Rec.Top Then
                                If mr.Left < Rec.Right AndAlso mr.Right > Rec.Left Then
                                    falling = False : fallspeed = 0.0F : le = Rec.Left : re = Rec.Right
                                    mr.Offset(0.0F, Rec.Top - mr.Bottom)
                                End If
                            End If
                        Next
                        ' Solid blocks stop the fall on any overlap and snap the bottom onto their
                        ' top, whatever side the overlap is on.
                        For Each Rec In Q.Walls
                            If mr.IntersectsWith(Rec) Then
                                falling = False : fallspeed = 0.0F : le = Rec.Left : re = Rec.Right
                                mr.Offset(0.0F, Rec.Top - mr.Bottom)
                            End If
                        Next
                        For Each Rec In Q.Groundwalls
                            If mr.IntersectsWith(Rec) Then
                                falling = False : fallspeed = 0.0F : le = Rec.Left : re = Rec.Right
                                mr.Offset(0.0F, Rec.Top - mr.Bottom)
                            End If
                        Next
                        For Each Rec In Q.Extrawalls
                            If mr.IntersectsWith(Rec) Then
                                falling = False : fallspeed = 0.0F : le = Rec.Left : re = Rec.Right
                                mr.Offset(0.0F, Rec.Top - mr.Bottom)
                            End If
                        Next
                        For Each Rec In Q.Crates
                            If mr.IntersectsWith(Rec) Then
                                falling = False : fallspeed = 0.0F : le = Rec.Left : re = Rec.Right
                                mr.Offset(0.0F, Rec.Top - mr.Bottom)
                            End If
                        Next
                        For Each Rec In Q.EyeBeams
                            If mr.IntersectsWith(Rec) Then
                                falling = False : fallspeed = 0.0F : le = Rec.Left : re = Rec.Right
                                mr.Offset(0.0F, Rec.Top - mr.Bottom)
                            End If
                        Next
                        For Each Rec In Q.CrossStays
                            If mr.IntersectsWith(Rec) Then
                                falling = False : fallspeed = 0.0F : le = Rec.Left : re = Rec.Right
                                mr.Offset(0.0F, Rec.Top - mr.Bottom)
                            End If
                        Next
                        For Each Rec In Q.Glasses
                            If mr.IntersectsWith(Rec) Then
                                falling = False : fallspeed = 0.0F : le = Rec.Left : re = Rec.Right
                                mr.Offset(0.0F, Rec.Top - mr.Bottom)
                            End If
                        Next
                    End If
                End If
            ElseIf descending Then
                ' The shell drifts 1 unit per tick sideways while sinking 2.
                If goingleft Then
                    mr.Offset(-1.0F, 0.0F)
                    If delayactive Then
                        If internalcounter = 50 Then goingleft = False : delayactive = False
                    ElseIf R.Left > mr.Left Then
                        delayactive = True : internalcounter = 0
                    End If
                Else
                    mr.Offset(1.0F, 0.0F)
                    If delayactive Then
                        If internalcounter = 50 Then goingleft = True : delayactive = False
                    ElseIf R.Left < mr.Left Then
                        delayactive = True : internalcounter = 0
                    End If
                End If
                ' Touching any solid block flips the direction and cancels a pending overshoot.
                ' Touching two blocks in one tick flips it twice.
                For Each Rec In Q.Walls
                    If mr.IntersectsWith(Rec) Then goingleft = Not goingleft : delayactive = False
                Next
                For Each Rec In Q.Extrawalls
                    If mr.IntersectsWith(Rec) Then goingleft = Not goingleft : delayactive = False
                Next
                For Each Rec In Q.Crates
                    If mr.IntersectsWith(Rec) Then goingleft = Not goingleft : delayactive = False
                Next
                For Each Rec In Q.Groundwalls
                    If mr.IntersectsWith(Rec) Then goingleft = Not goingleft : delayactive = False
                Next
                For Each Rec In Q.EyeBeams
                    If mr.IntersectsWith(Rec) Then goingleft = Not goingleft : delayactive = False
                Next
                For Each Rec In Q.CrossStays
                    If mr.IntersectsWith(Rec) Then goingleft = Not goingleft : delayactive = False
                Next
                For Each Rec In Q.Glasses
                    If mr.IntersectsWith(Rec) Then goingleft = Not goingleft : delayactive = False
                Next
                ' Drops 2 units and then checks every surface; the first contact turns the shell
                ' into the out form.
                mr.Offset(0.0F, 2.0F)
                For Each Rec In Q.Walls
                    If mr.IntersectsWith(Rec) Then
                        isout = True : le = Rec.Left : re = Rec.Right
                        ' The shift and the inflate together leave the bottom exactly on the
                        ' surface. For example, Rec.Top = 100 with the bottom at 102 and a height
                        ' of 8: the offset makes the bottom 92, and the inflate adds 8 on every
                        ' side, giving a bottom of 100 and a height of 24.
                        mr.Offset(-4.0F, Rec.Top - mr.Bottom - 8.0F)
                        mr.Inflate(8.0F, 8.0F)
                        delayactive = True : internalcounter = 0
                    End If
                Next
                For Each Rec In Q.Platforms
                    If mr.IntersectsWith(Rec) Then
                        ' Platforms and ice only catch a shell whose top is within 4 units below
                        ' their top; a shell that meets them from below or from the side passes
                        ' through.
                        If mr.Top < Rec.Top + 4.0F Then
                            isout = True : le = Rec.Left : re = Rec.Right
                            mr.Offset(-4.0F, Rec.Top - mr.Bottom - 8.0F)
                            mr.Inflate(8.0F, 8.0F)
                            delayactive = True : internalcounter = 0
                        End If
                    End If
                Next
                For Each Rec In Q.Ices
                    If mr.IntersectsWith(Rec) Then
                        If mr.Top < Rec.Top + 4.0F Then
                            isout = True : le = Rec.Left : re = Rec.Right
                            mr.Offset(-4.0F, Rec.Top - mr.Bottom - 8.0F)
                            mr.Inflate(8.0F, 8.0F)
                            delayactive = True : internalcounter = 0
                        End If
                    End If
                Next
                For Each Rec In Q.Extrawalls
                    If mr.IntersectsWith(Rec) Then
                        isout = True : le = Rec.Left : re = Rec.Right
                        mr.Offset(-4.0F, Rec.Top - mr.Bottom - 8.0F)
                        mr.Inflate(8.0F, 8.0F)
                        delayactive = True : internalcounter = 0
                    End If
                Next
                For Each Rec In Q.Crates
                    If mr.IntersectsWith(Rec) Then
                        isout = True : le = Rec.Left : re = Rec.Right
                        mr.Offset(-4.0F, Rec.Top - mr.Bottom - 8.0F)
                        mr.Inflate(8.0F, 8.0F)
                        delayactive = True : internalcounter = 0
                    End If
                Next
                For Each Rec In Q.Groundwalls
                    If mr.IntersectsWith(Rec) Then
                        isout = True : le = Rec.Left : re = Rec.Right
                        mr.Offset(-4.0F, Rec.Top - mr.Bottom - 8.0F)
                        mr.Inflate(8.0F, 8.0F)
                        delayactive = True : internalcounter = 0
                    End If
                Next
                For Each Rec In Q.EyeBeams
                    If mr.IntersectsWith(Rec) Then
                        isout = True : le = Rec.Left : re = Rec.Right
                        mr.Offset(-4.0F, Rec.Top - mr.Bottom - 8.0F)
                        mr.Inflate(8.0F, 8.0F)
                        delayactive = True : internalcounter = 0
                    End If
                Next
                For Each Rec In Q.CrossStays
                    If mr.IntersectsWith(Rec) Then
                        isout = True : le = Rec.Left : re = Rec.Right
                        mr.Offset(-4.0F, Rec.Top - mr.Bottom - 8.0F)
                        mr.Inflate(8.0F, 8.0F)
                        delayactive = True : internalcounter = 0
                    End If
                Next
                For Each Rec In Q.Glasses
                    If mr.IntersectsWith(Rec) Then
                        isout = True : le = Rec.Left : re = Rec.Right
                        mr.Offset(-4.0F, Rec.Top - mr.Bottom - 8.0F)
                        mr.Inflate(8.0F, 8.0F)
                        delayactive = True : internalcounter = 0
                    End If
                Next
            Else
                ' The idle shell wakes when the player's left edge is within XAZ horizontally,
                ' with vertical distance ignored, and heads toward the player: left if the player
                ' is further left.
                If R.Left - mr.Left < XAZ AndAlso mr.Left - R.Left < XAZ Then
                    goingleft = mr.Left > R.Left : descending = True
                End If
            End If

            ' Runs in every state, which is what drives the delays and the animation.
            internalcounter += 1
        End Sub
        Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
            Get
                ' Top-left corner of the hitbox, at depth 0.
                Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0.0F)
            End Get
        End Property
        Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
            Get
                ' RectangleF is a structure, so callers receive a copy and cannot move the monster
                ' through it.
                Return mr
            End Get
        End Property
        Public ReadOnly Property Width() As Single Implements IMonster.Width
            Get
                If isout Then Return WIDTHOUT Else Return WIDTHIN
            End Get
        End Property


        ''' <summary>
        ''' Size of the shell form; the out form uses the next pair.
        ''' </summary>
        Private Const WIDTHIN As Single = 8.0F
        Private Const HEIGHTIN As Single = 8.0F

        Private Const WIDTHOUT As Single = 16.0F
        Private Const HEIGHTOUT As Single = 16.0F

        ''' <summary>
        ''' Horizontal distance at which the idle shell notices the player.
        ''' </summary>
        Private Const XAZ As Single = 300.0F
    End Class
End Namespace
