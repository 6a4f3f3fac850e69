' Two enemy types implement IMonster here. FoulBeast stays in place, wakes when the rectangle
' passed to Move comes within horizontal range, then cycles through timed phases while copying its
' state onto a linked FoulBeastTentacle. SeaGatelle fires a timed three-bullet fan toward
' whichever side that rectangle is on. Each Move call advances a per-instance counter, which
' drives both firing and the sprite frame that Draw picks. Harm lowers hit points by shot type and
' queues a hit sound on the LevelSuite, and Dead reports when the monster should be removed.
Namespace Project3
Public Class FoulBeast
    Implements IMonster

    ' ad-hoc value:
    Private mr As RectangleF

    ''' <summary>
    ''' Starts at 80; once it reaches zero or below, Move flags both the beast and its tentacle as
    ''' dead.
    ''' </summary>
    Private hp As Integer

    ''' <summary>
    ''' Linked tentacle that gets this beast's phase flags and counter on every Move, so both
    ''' animate in step.
    ''' </summary>
    Private Arm As FoulBeastTentacle

    ''' <summary>
    ''' Set only in Move, so Dead turns true on the tick after hp runs out, not inside Harm.
    ''' </summary>
    Private kill As Boolean


    ''' <summary>
    ''' Tick count within the current phase. It resets to 0 at each phase change and also drives
    ''' shot timing and the deploying frame.
    ''' </summary>
    Public internalcounter As Integer

    ''' <summary>
    ''' Once set, actuated is never cleared; deploying and charging are exclusive sub-phases that
    ''' Move cycles through.
    ''' </summary>
    Public actuated, deploying, charging As Boolean

    Private Const MYWIDTH As Single = 68
    Private Const MYHEIGHT As Single = 30.5
    ''' <summary>
    ''' Horizontal distance below which Move wakes the beast.
    ''' </summary>
    Private Const XAZ As Single = 380

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal A As FoulBeastTentacle)

        ' The box's Y sits MYHEIGHT beyond the given Yo.
        mr = New RectangleF(Xo, Yo + MYHEIGHT, MYWIDTH, MYHEIGHT)

        hp = 80
        Arm = A
        ' Back-reference so the tentacle can reach the beast that owns it.
        Arm.Host = Me
    End Sub
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return kill
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' The quad is a 2x2 square at the origin, and only the texture coordinates change between
        ' states, each picking a quarter-by-quarter cell of the sheet.
        Dim scale As Single = 1
        ' Idle and plain actuated states share the cell at u 1/2 to 3/4, v 3/4 to 1.
        If Me.deploying = False And Me.charging = False Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, &HFFFFFFFF, 1 / 2, 3 / 4)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2 * scale, 0, &HFFFFFFFF, 1 / 2, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * scale, 0, 0, &HFFFFFFFF, 3 / 4, 3 / 4)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * scale, 2 * scale, 0, &HFFFFFFFF, 3 / 4, 1)
        ElseIf Me.deploying = True Then
            ' Deploying ticks 0 to 7 show one cell; later deploying ticks show the cell to its
            ' left.
            If internalcounter <= 7 Then
                vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, &HFFFFFFFF, 1 / 4, 3 / 4)
                vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2 * scale, 0, &HFFFFFFFF, 1 / 4, 1)
                vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * scale, 0, 0, &HFFFFFFFF, 1 / 2, 3 / 4)
                vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * scale, 2 * scale, 0, &HFFFFFFFF, 1 / 2, 1)
            Else
                vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, &HFFFFFFFF, 0 / 4, 3 / 4)
                vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2 * scale, 0, &HFFFFFFFF, 0 / 4, 1)
                vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * scale, 0, 0, &HFFFFFFFF, 1 / 4, 3 / 4)
                vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * scale, 2 * scale, 0, &HFFFFFFFF, 1 / 4, 1)
            End If
        Else
            ' Charging uses the cell in the sheet's left column at v 1/4 to 1/2.
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, &HFFFFFFFF, 0 / 4, 1 / 4)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2 * scale, 0, &HFFFFFFFF, 0 / 4, 1 / 2)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * scale, 0, 0, &HFFFFFFFF, 1 / 4, 1 / 4)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * scale, 2 * scale, 0, &HFFFFFFFF, 1 / 4, 1 / 2)
        End If
    End Sub

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm

        ' Shot types not listed leave hp unchanged, yet the hit is still sounded and True is
        ' returned.
        Select Case BY
            Case ShotTypes.Pearl, ShotTypes.Aquabullet
                hp -= 1
            Case ShotTypes.Corkwheel
                hp -= 3
            Case ShotTypes.ForceMod
                hp -= 5
            Case ShotTypes.Napalm
                hp -= 4
            Case ShotTypes.Rubberet
                hp -= 2
            Case ShotTypes.Screwer
                hp -= 3
            Case ShotTypes.Stonebullet
                hp -= 15
            Case ShotTypes.Plasma, ShotTypes.ShockWave
                hp -= 2
        End Select
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True
    End Function
    ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 85
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move


        ' Phases run actuated for 512 ticks, then deploying for 64, then charging for 256, then
        ' back to plain actuated. Because actuated stays true, the cycle repeats even after the
        ' target leaves range.
        If Me.charging Then
            internalcounter += 1
            If internalcounter = 256 Then
                charging = False
                deploying = False
                internalcounter = 0
            End If
        ElseIf Me.deploying Then
            internalcounter += 1
            If internalcounter = 64 Then
                Me.charging = True
                Me.deploying = False
                internalcounter = 0
            End If
        ElseIf Me.actuated Then
            internalcounter += 1
            If internalcounter >= 512 Then
                Me.deploying = True
                Me.charging = False
                internalcounter = 0
            End If
        Else
            ' The wake test checks distance in both directions: with mr.X 1000 and R.X 700, both
            ' 300 and -300 are under 380, so the beast activates. Vertical position is ignored.
            If mr.X - R.X < XAZ AndAlso R.X - mr.X < XAZ Then
                actuated = True
            End If
        End If

        'Fire the shots, if we have to at least
        If internalcounter Mod 64 = 1 OrElse internalcounter Mod 64 = 21 Then
            ' Fires at counter 1 and 21 of every 64-tick block, so deploying fires only at 1 and
            ' 21, while charging fires at 1, 21, 65, 85 and so on. An unwoken beast keeps its
            ' counter at 0 and never fires. The shot starts half of MYWIDTH across and MYHEIGHT
            ' down from the box corner.
            Q.Monsters.Add(New RAShot(mr.X + 34, mr.Y + MYHEIGHT, -5, -10, 0, 0, 300))
        End If

        ' if move to death
        If hp <= 0 Then
            ' On death the tentacle is flagged too and stops receiving state.
            kill = True
            Arm.kill = True
        Else
            ' Copied after the phase update, so the tentacle sees this tick's state.
            Arm.actuated = actuated
            Arm.charging = charging
            Arm.deploying = deploying
            Arm.internalcounter = internalcounter
        End If
    End Sub
    ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            ' Reports the box corner, with Z always 0.
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property
    ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property
    ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property

End Class


Public Class SeaGatelle
    Implements IMonster

    ' ad-hoc value:
    Private mr As RectangleF

    ''' <summary>
    ''' Ticks since creation; drives both the volley schedule and the walking animation.
    ''' </summary>
    Private internalcounter As Integer

    Private hp As Integer

    ''' <summary>
    ''' Facing direction, refreshed only at mid-cycle in Move.
    ''' </summary>
    Private goingleft As Boolean

    Private Const MYWIDTH As Single = 48
    Private Const MYHEIGHT As Single = 64

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        ' Dead reads hp directly, so death shows as soon as Harm brings it to zero.
        hp = 8

    End Sub
    Public Function Dead() As Boolean Implements IMonster.Dead
        If hp <= 0 Then
            Return True
        End If
        Return False
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Dim scale As Single = 1

        If goingleft Then
            ' The frame changes every 4 ticks and loops over four quarter-width columns; counter
            ' 13 gives 13\4 = 3, so frame 3 spans u 0.75 to 1.
            Dim f As Integer = (internalcounter \ 4) Mod 4 '0,1,2,3

            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, &HFFFFFFFF, 1 / 4 * f, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2 * scale, 0, &HFFFFFFFF, 1 / 4 * f, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * scale, 0, 0, &HFFFFFFFF, 1 / 4 * (f + 1), 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * scale, 2 * scale, 0, &HFFFFFFFF, 1 / 4 * (f + 1), 1)
        Else
            Dim f As Integer = (internalcounter \ 4) Mod 4 '0,1,2,3
            ' Swapping the left and right u values mirrors the same frame for the other facing.
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, &HFFFFFFFF, 1 / 4 * (f + 1), 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2 * scale, 0, &HFFFFFFFF, 1 / 4 * (f + 1), 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * scale, 0, 0, &HFFFFFFFF, 1 / 4 * f, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * scale, 2 * scale, 0, &HFFFFFFFF, 1 / 4 * f, 1)
        End If
    End Sub

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm

        Select Case BY
            Case ShotTypes.ShockWave, ShotTypes.Aquabullet
                hp -= 1
            Case ShotTypes.Napalm
                hp -= 3
            Case ShotTypes.Rubberet
                hp -= 4
            ' Every shot type not named above costs 2.
            Case Else
                hp -= 2
        End Select
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True
    End Function
    ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 90
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        internalcounter += 1
        'Shots
        If goingleft Then
            If internalcounter Mod 128 = 0 Then
                Q.Monsters.Add(New Bullet(mr.X + 24, mr.Y + 32, -2.16, -5.52, 0, 0, 150))
            ElseIf internalcounter Mod 128 = 126 Then
                Q.Monsters.Add(New Bullet(mr.X + 24, mr.Y + 32, -4.24, -4.24, 0, 0, 150))
            ElseIf internalcounter Mod 128 = 124 Then
                Q.Monsters.Add(New Bullet(mr.X + 24, mr.Y + 32, -5.52, -2.16, 0, 0, 150))
            End If
        Else
            If internalcounter Mod 128 = 0 Then
                Q.Monsters.Add(New Bullet(mr.X + 24, mr.Y + 32, 2.16, -5.52, 0, 0, 150))
            ElseIf internalcounter Mod 128 = 126 Then
                Q.Monsters.Add(New Bullet(mr.X + 24, mr.Y + 32, 4.24, -4.24, 0, 0, 150))
            ElseIf internalcounter Mod 128 = 124 Then
                Q.Monsters.Add(New Bullet(mr.X + 24, mr.Y + 32, 5.52, -2.16, 0, 0, 150))
            End If
        End If

        ' Facing updates at tick 64, halfway between volleys, so a fan never switches side
        ' mid-burst. goingleft becomes true when R lies left of this monster's X.
        If internalcounter Mod 128 = 64 Then
            goingleft = R.X < mr.X
        End If

    End Sub
    ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property
    ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property
    ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property
End Class
End Namespace
