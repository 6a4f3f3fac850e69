' A monster that sits on a surface until the target rectangle passed to Move comes near, then
' leaps straight up under gravity and lands on whichever surface it crosses. Move is the only
' method that changes position or pose; Draw and Width read the jumping and goingleft flags it
' sets, while Harm lowers hp, which Dead reads. A jump counter makes every eighth jump, starting
' with the first, add three DirectBullet monsters to the level's monster list when vertical speed
' reaches zero.
Namespace Project3
Public Class Frogetu
    Implements IMonster
    ''' <summary>
    ''' Starts at 4 and is lowered only by Harm; Dead reports true once it reaches zero or below.
    ''' </summary>
    Private hp As Integer
    ''' <summary>
    ''' Y grows downward here: a jump starts with negative vy, gravity adds to it, and landing
    ''' compares mr.Bottom with a surface's Top.
    ''' </summary>
    Private mr As RectangleF
    Private jumping As Boolean
    Private goingleft As Boolean
    Private vx, vy As Single
    ''' <summary>
    ''' Counts jumps started; Move reads it modulo 8 to choose which jumps fire.
    ''' </summary>
    Private internalcounter As Integer
    ''' <summary>
    ''' MYHEIGHT and SITWIDTH size mr; JUMPWIDTH is only reported by Width.
    ''' </summary>
    Private Const MYHEIGHT As Single = 21.0F, SITWIDTH As Single = 23.0F, JUMPWIDTH As Single = 36.0F
    ''' <summary>
    ''' Horizontal and vertical reach of the trigger range around the target.
    ''' </summary>
    Private Const XAZ As Single = 150.0F, YAZ As Single = 60.0F
    ''' <summary>
    ''' Puts the box's bottom on Source.Top, Leftoffset to the right of Source.Left; e.g. Source.Top
    ''' 100 gives mr.Y 79.
    ''' </summary>
    Public Sub New(ByVal Source As RectangleF, ByVal Leftoffset As Single)
        mr = New RectangleF(Source.Left + Leftoffset, Source.Top - MYHEIGHT, SITWIDTH, MYHEIGHT)
        hp = 4
    End Sub
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function
    ''' <summary>
    ''' Writes one quad into vs(CI) through vs(CI+3), so the caller must leave four free entries.
    ''' Every branch uses the same 2x2 positions and white colour (-1) and changes only the U range,
    ''' picking a frame from a horizontal strip: 0-0.2 sitting left, 0.2-0.5 jumping left, 0.5-0.7
    ''' sitting right, 0.7-1.0 jumping right.
    ''' </summary>
    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        If jumping AndAlso goingleft Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 0.0F, 0.0F, -1, 0.2F, 0.0F)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 2.0F, 0.0F, -1, 0.2F, 1.0F)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F, 0.0F, 0.0F, -1, 0.5F, 0.0F)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F, 2.0F, 0.0F, -1, 0.5F, 1.0F)
        ElseIf jumping Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 0.0F, 0.0F, -1, 0.7F, 0.0F)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 2.0F, 0.0F, -1, 0.7F, 1.0F)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F, 0.0F, 0.0F, -1, 1.0F, 0.0F)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F, 2.0F, 0.0F, -1, 1.0F, 1.0F)
        ElseIf goingleft Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 0.0F, 0.0F, -1, 0.0F, 0.0F)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 2.0F, 0.0F, -1, 0.0F, 1.0F)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F, 0.0F, 0.0F, -1, 0.2F, 0.0F)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F, 2.0F, 0.0F, -1, 0.2F, 1.0F)
        Else
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 0.0F, 0.0F, -1, 0.5F, 0.0F)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 2.0F, 0.0F, -1, 0.5F, 1.0F)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F, 0.0F, 0.0F, -1, 0.7F, 0.0F)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F, 2.0F, 0.0F, -1, 0.7F, 1.0F)
        End If
    End Sub
    ''' <summary>
    ''' Every hit queues the ShotHit sound and returns True; only the damage varies. With hp 4, four
    ''' Aquabullets, two shots of an unlisted type, or one ShockWave, Stonebullet or Plasma shot
    ''' make Dead true.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        If BY = ShotTypes.Aquabullet Then
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            hp -= 1
        ElseIf BY = ShotTypes.ShockWave Then
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            hp -= 4
        ElseIf BY = ShotTypes.Stonebullet Then
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            hp -= 10
        ElseIf BY = ShotTypes.Plasma Then
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            hp -= 10
        Else
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            hp -= 2
        End If
        Return True
    End Function
    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 55
        End Get
    End Property
    ''' <summary>
    ''' Tests against mr, which keeps SITWIDTH in both poses.
    ''' </summary>
    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return R.IntersectsWith(mr)
    End Function
    ''' <summary>
    ''' Each call advances one frame. A sitting monster does nothing until the target is in range; a
    ''' jumping one moves by vy, gains 0.25 of gravity, then resolves collisions against each
    ''' surface list in turn.
    ''' </summary>
    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        If jumping Then
            mr.Y += vy
            ' Gravity is added after the move, so the collision tests below use the speed for the
            ' next frame.
            vy += 0.25F
            For Each B As RectangleF In Q.Platforms
                ' Landing test: the bottom has reached the surface top, yet backed off by vy plus
                ' a 2-unit margin it is still at or above it, so the top was crossed in this step.
                ' The snap aligns mr.Bottom with B.Top; vy is left alone and is reset when the
                ' next jump begins.
                If mr.Bottom >= B.Top AndAlso mr.Bottom - vy - 2.0F <= B.Top Then
                    If mr.Left < B.Right AndAlso mr.Right > B.Left Then
                        mr.Offset(0.0F, B.Top - mr.Bottom)
                        jumping = False
                    End If
                End If
            Next
            ' Solid lists get two tests: falling onto the top lands, and rising into the underside
            ' pushes the box 2 units below it and zeroes vy so gravity brings it back down.
            For Each B As RectangleF In Q.Walls
                If (vy > 0.0F AndAlso mr.Bottom >= B.Top AndAlso mr.Bottom - vy - 2.0F <= B.Top) OrElse (vy <= 0.0F AndAlso mr.Top <= B.Bottom AndAlso mr.Top - vy + 2.0F >= B.Bottom) Then
                    If mr.Left < B.Right AndAlso mr.Right > B.Left Then
                        If vy > 0.0F Then
                            mr.Offset(0.0F, B.Top - mr.Bottom)
                            jumping = False
                        Else
                            mr.Offset(0.0F, B.Bottom - mr.Top + 2.0F)
                            vy = 0.0F
                        End If
                    End If
                End If
            Next
            For Each B As RectangleF In Q.Extrawalls
                If (vy > 0.0F AndAlso mr.Bottom >= B.Top AndAlso mr.Bottom - vy - 2.0F <= B.Top) OrElse (vy <= 0.0F AndAlso mr.Top <= B.Bottom AndAlso mr.Top - vy + 2.0F >= B.Bottom) Then
                    If mr.Left < B.Right AndAlso mr.Right > B.Left Then
                        If vy > 0.0F Then
                            mr.Offset(0.0F, B.Top - mr.Bottom)
                            jumping = False
                        Else
                            mr.Offset(0.0F, B.Bottom - mr.Top + 2.0F)
                            vy = 0.0F
                        End If
                    End If
                End If
            Next
            For Each B As RectangleF In Q.Crates
                If (vy > 0.0F AndAlso mr.Bottom >= B.Top AndAlso mr.Bottom - vy - 2.0F <= B.Top) OrElse (vy <= 0.0F AndAlso mr.Top <= B.Bottom AndAlso mr.Top - vy + 2.0F >= B.Bottom) Then
                    If mr.Left < B.Right AndAlso mr.Right > B.Left Then
                        If vy > 0.0F Then
                            mr.Offset(0.0F, B.Top - mr.Bottom)
                            jumping = False
                        Else
                            mr.Offset(0.0F, B.Bottom - mr.Top + 2.0F)
                            vy = 0.0F
                        End If
                    End If
                End If
            Next
            ' Like Platforms, Groundwalls only have the landing test, with no ceiling case.
            For Each B As RectangleF In Q.Groundwalls
                If mr.Bottom >= B.Top AndAlso mr.Bottom - vy - 2.0F <= B.Top Then
                    If mr.Left < B.Right AndAlso mr.Right > B.Left Then
                        mr.Offset(0.0F, B.Top - mr.Bottom)
                        jumping = False
                    End If
                End If
            Next
            For Each B As RectangleF In Q.EyeBeams
                If (vy > 0.0F AndAlso mr.Bottom >= B.Top AndAlso mr.Bottom - vy - 2.0F <= B.Top) OrElse (vy <= 0.0F AndAlso mr.Top <= B.Bottom AndAlso mr.Top - vy + 2.0F >= B.Bottom) Then
                    If mr.Left < B.Right AndAlso mr.Right > B.Left Then
                        If vy > 0.0F Then
                            mr.Offset(0.0F, B.Top - mr.Bottom)
                            jumping = False
                        Else
                            mr.Offset(0.0F, B.Bottom - mr.Top + 2.0F)
                            vy = 0.0F
                        End If
                    End If
                End If
            Next
            For Each B As RectangleF In Q.CrossStays
                If (vy > 0.0F AndAlso mr.Bottom >= B.Top AndAlso mr.Bottom - vy - 2.0F <= B.Top) OrElse (vy <= 0.0F AndAlso mr.Top <= B.Bottom AndAlso mr.Top - vy + 2.0F >= B.Bottom) Then
                    If mr.Left < B.Right AndAlso mr.Right > B.Left Then
                        If vy > 0.0F Then
                            mr.Offset(0.0F, B.Top - mr.Bottom)
                            jumping = False
                        Else
                            mr.Offset(0.0F, B.Bottom - mr.Top + 2.0F)
                            vy = 0.0F
                        End If
                    End If
                End If
            Next
            For Each B As RectangleF In Q.Glasses
                If (vy > 0.0F AndAlso mr.Bottom >= B.Top AndAlso mr.Bottom - vy - 2.0F <= B.Top) OrElse (vy <= 0.0F AndAlso mr.Top <= B.Bottom AndAlso mr.Top - vy + 2.0F >= B.Bottom) Then
                    If mr.Left < B.Right AndAlso mr.Right > B.Left Then
                        If vy > 0.0F Then
                            mr.Offset(0.0F, B.Top - mr.Bottom)
                            jumping = False
                        Else
                            mr.Offset(0.0F, B.Bottom - mr.Top + 2.0F)
                            vy = 0.0F
                        End If
                    End If
                End If
            Next
            ' vy is exactly 0 at the apex: from -5.25, twenty-one steps of 0.25 reach 0.0, and
            ' both values are exact in binary floating point. A ceiling bump also zeroes vy. The
            ' next frame adds 0.25 before this check, so each zero gives at most one volley.
            If vy = 0.0F Then
                ' True when the counter is 1, 9, 17 and so on: every eighth jump, starting with
                ' the first.
                If internalcounter Mod 8 = 1 Then
                    ' Three bullets start 10 units right of the box's top-left corner, aimed using
                    ' the target rectangle, and differ only in the fourth argument.
                    Q.Monsters.Add(New DirectBullet(mr.X + 10.0F, mr.Y, R, 0.8F, 160))
                    Q.Monsters.Add(New DirectBullet(mr.X + 10.0F, mr.Y, R, 1.6F, 160))
                    Q.Monsters.Add(New DirectBullet(mr.X + 10.0F, mr.Y, R, 2.4F, 160))
                End If
            End If
        Else
            ' Strict test on the top-left corners: a jump starts only if the target's X is within
            ' 150 and its Y within 60 of mr's. E.g. mr.X 300 with R.X 160 passes (140 < 150); R.X
            ' 150 fails.
            If R.X - mr.X < XAZ AndAlso mr.X - R.X < XAZ AndAlso R.Y - mr.Y < YAZ AndAlso mr.Y - R.Y < YAZ Then
                jumping = True
                internalcounter += 1
                ' Faces the target: left when this box lies to the target's right.
                goingleft = mr.X > R.X
                vy = -5.25F
            End If
        End If
    End Sub
    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0.0F)
        End Get
    End Property
    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property
    ''' <summary>
    ''' Reports 36 while jumping and 23 otherwise, though mr stays 23 wide.
    ''' </summary>
    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            If jumping Then
                Return JUMPWIDTH
            Else
                Return SITWIDTH
            End If
        End Get
    End Property
End Class
End Namespace
