' A growing ball that runs the same Standby, Dropping and Slowing sequence as Modular, with the
' same thresholds. In Firing it swells for 16 ticks instead of waiting: it drifts left, moves 5
' per tick up or down depending on rise, and grows from 4 to 32 square. After that it travels left
' 4 per tick until X < 0 makes it dead. Below width 30, IntersectsWith and Harm both ignore it.
' Position carries the growth into Z so that depth reaches 0 at full size.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Namespace Project3

Public Class ModularBall
    Implements IMonster

    Dim mr As RectangleF
    Dim hp As Integer
    Dim frame As Integer
    Dim state As ModuStates 'subroutine state machine
    Private Enum ModuStates
        Standby = 0
        Dropping = 1
        Slowing = 2
        Firing = 3
    End Enum
    Dim fallspeed As Single
    Dim spd As Single
    ''' <summary>
    ''' Chooses whether Firing moves it up (-5 Y) or down (+5 Y), and the sign of Z in Position.
    ''' </summary>
    Dim rise As Boolean
    Private Const ATKRANGE As Single = 200.0F
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Riser As Boolean)
        ' Initialize placement-related vars
        mr = New RectangleF(Xo, Yo, 4, 4)
        ' One accepted hit is enough to kill it.
        hp = 1
        rise = Riser
    End Sub

    Function Dead() As Boolean Implements IMonster.Dead
        Return (hp <= 0) OrElse (mr.X < 0)
    End Function

    Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' The same four-column frame selection as Modular, but V runs from 0.5 to 1, the lower
        ' half of the texture.
        vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, frame / 4.0F, 0.5F)
        vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, frame / 4.0F, 1.0F)
        vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, (frame + 1) / 4.0F, 0.5F)
        vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, (frame + 1) / 4.0F, 1.0F)
    End Sub

    Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        ' Width is 4 + spd*7, so it first reaches 30 at spd 3.75 (30.25 wide). Before that, shots
        ' are not counted and False is returned.
        If mr.Width >= 30 Then
            hp = hp - 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        Else
            Return False
        End If
    End Function

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            ' Height follows Width because Move keeps the rectangle square.
            Return mr.Height
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 40 ' Modular monster
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        ' Uses the same width threshold as Harm, so a small ball cannot collide.
        If mr.Width >= 30 Then
            Return mr.IntersectsWith(R)
        Else
            Return False
        End If
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        Select Case state
            Case ModuStates.Standby
                If ((mr.X - R.X) < ATKRANGE) AndAlso ((R.X - mr.X) < ATKRANGE) Then
                    state = ModuStates.Dropping
                    fallspeed = 8.0F
                End If
            Case ModuStates.Dropping
                If (R.Y - 72) <= mr.Y Then
                    state = ModuStates.Slowing
                Else
                    mr.Y = mr.Y + fallspeed
                End If
            Case ModuStates.Slowing
                fallspeed = fallspeed - 0.5F
                If fallspeed > 6 Then
                    frame = 0
                ElseIf fallspeed > 4 Then
                    frame = 1
                ElseIf fallspeed > 2 Then
                    frame = 2
                ElseIf fallspeed > 0 Then
                    frame = 3
                Else
                    frame = 0
                    spd = 0.0F
                    state = ModuStates.Firing
                End If
                mr.Y = mr.Y + fallspeed
            Case ModuStates.Firing
                ' spd rises before it is used. The first growth tick gives width 5.75 and the
                ' sixteenth gives 32. Over those ticks X falls by 14 in total and Y shifts by 80.
                If spd >= 4.0F Then
                    mr.X = mr.X - 4
                Else
                    spd = spd + 0.25F
                    ' For a RectangleF, Left equals X, so this simply subtracts 0.875 from X.
                    mr.X = mr.Left - 0.875F
                    If rise Then
                        mr.Y = mr.Top - 5
                    Else
                        mr.Y = mr.Top + 5
                    End If
                    mr.Width = 4 + (spd * 7)
                    ' Copying Width keeps the rectangle square, which Height relies on.
                    mr.Height = mr.Width
                End If
        End Select
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            If rise Then
                ' For a riser, Z goes from -28 at width 4 up to 0 at width 32. For a non-riser it
                ' goes from 28 down to 0.
                Return New Vector3(mr.X, mr.Y, mr.Width - 32)
            Else
                Return New Vector3(mr.X, mr.Y, 32 - mr.Width)
            End If
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return mr.Width
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property
End Class

End Namespace
