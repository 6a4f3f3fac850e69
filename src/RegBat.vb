' Runs a bat that hangs from a ceiling until the player comes within horizontal range, then drops,
' curves into a swoop and flies straight off. Move is a per-frame state machine over Perched,
' Descending, Swooping and Flying, with the player rectangle R driving both the triggers and the
' facing. Draw and Width switch between the folded perched frame and the wider flying frames
' depending on that state.
Imports Microsoft.DirectX

Namespace Project3
Public Class RegBat
    Implements IMonster
    Private mr As New RectangleF
    Private internalcounter As Integer
    Private Const PERCHWIDTH As Integer = 9
    Private Const FLYWIDTH As Integer = 26
    Private Const FLYHEIGHT As Integer = 15
    ''' <summary>
    ''' Horizontal trigger distance: the bat wakes when the player's rectangle comes within 100
    ''' units of either side of its own.
    ''' </summary>
    Private Const ATKRANGE As Integer = 100
    Private goingleft As Boolean
    Private state As BatStates
    Private spd As Single
    Private hp As Integer
    Private swoopheight As Single

    Private Enum BatStates
        Perched = 0
        Descending = 1
        Swooping = 2
        Flying = 3
    End Enum

    Sub New(ByVal Ceiling As RectangleF, ByVal LeftOffset As Single, ByVal Speed As Single)
        ' Hangs from the ceiling's bottom edge with its narrow perched width; Move widens it to
        ' FLYWIDTH on waking.
        mr = New RectangleF(Ceiling.Left + LeftOffset, Ceiling.Bottom, PERCHWIDTH, FLYHEIGHT)
        state = BatStates.Perched
        spd = Speed
        ' Vertical gap at which the descent turns into a swoop; Speed 1 gives 16 + 3 - 16 = 3, and
        ' Speed 2 gives 64 + 6 - 16 = 54.
        swoopheight = 16.0F * Speed * Speed + 3F * Speed - 16.0F
        hp = 1
    End Sub

    Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        Select Case state
            Case BatStates.Perched
                If R.Right >= mr.Left - ATKRANGE AndAlso R.Left <= mr.Right + ATKRANGE Then
                    goingleft = (R.Left < mr.Left)
                    state = BatStates.Descending
                    mr.Width = FLYWIDTH
                End If
            Case BatStates.Descending
                goingleft = (R.Left < mr.Left)
                mr.Y += spd
                ' Y grows downward, so this fires once the bat's bottom is within swoopheight
                ' above the player's top; the descent speed becomes the first vertical swoop
                ' speed.
                If R.Top < mr.Bottom + swoopheight Then
                    state = BatStates.Swooping
                    ydisp = spd
                End If
                internalcounter += 1
            Case BatStates.Swooping
                ' Every 8 frames (8 * 0.25 = 2) the bat gains 0.5 horizontal speed toward its
                ' facing and loses 0.25 vertical speed; with spd 1 it levels out after 4 steps,
                ' that is 32 frames.
                internali += 0.25F
                If internali >= 2.0F Then
                    internali = 0.0F
                    If goingleft Then
                        xdisp -= 0.5F
                    Else
                        xdisp += 0.5F
                    End If
                    ydisp -= 0.25F
                    If ydisp <= 0 Then
                        state = BatStates.Flying
                    End If
                End If
                mr.Offset(xdisp, ydisp)
                internalcounter += 1
            Case BatStates.Flying
                If goingleft Then
                    ' Flying ignores the swoop velocity and travels straight at twice spd, keeping
                    ' the facing from the last Descending frame.
                    mr.Offset(-spd * 2.0F, 0)
                Else
                    mr.Offset(spd * 2.0F, 0)
                End If
                internalcounter += 1
        End Select
        ' Animation counter cycles 0 to 5 and does not advance while perched.
        If internalcounter >= 6 Then internalcounter = 0
    End Sub
    Function Dead() As Boolean Implements IMonster.Dead
        ' The bat also counts as dead once it has flown entirely off the left side of the level.
        Return (mr.Right < 0.0F OrElse hp <= 0)
    End Function

    Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    ''' <summary>
    ''' Swoop state: the current horizontal and vertical speed and the frame timer for their next
    ''' change.
    ''' </summary>
    Dim xdisp As Single
    Dim ydisp As Single
    Dim internali As Single
    Sub Draw(ByRef vs() As Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' Integer division turns counter 0 to 5 into wing frame 0 or 1; facing right shifts that
        ' to frame 2 or 3.
        Dim usedi As Single = internalcounter \ 3
        If state = BatStates.Perched Then
            ' The perched image is the last texture strip, from u 0.920354 to 1, just past the
            ' four flying frames (4 * 0.2300885 is about 0.92).
            vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.920354F, 0)
            vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2.0F, 0, -1, 0.920354F, 1)
            vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2.0F, 0, 0, -1, 1, 0)
            vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2.0F, 2.0F, 0, -1, 1, 1)
        Else
            If Not goingleft Then usedi += 2
            vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, usedi * 0.2300885F, 0)
            vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2.0F, 0, -1, usedi * 0.2300885F, 1)
            vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2.0F, 0, 0, -1, (usedi + 1) * 0.2300885F, 0)
            vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2.0F, 2.0F, 0, -1, (usedi + 1) * 0.2300885F, 1)
        End If
    End Sub

    ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return FLYHEIGHT
        End Get
    End Property

    ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 2
        End Get
    End Property

    ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0.0F)
        End Get
    End Property

    ReadOnly Property Width() As Single Implements IMonster.Width
        Get

            ' Matches the hit box, which is narrow until the bat wakes.
            If state = BatStates.Perched Then
                Return PERCHWIDTH
            End If
            Return FLYWIDTH
        End Get
    End Property

    ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        ' Hit points start at 1, so any shot type kills the bat.
        hp -= 1
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True
    End Function
End Class
End Namespace
