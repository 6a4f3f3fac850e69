' An enemy that stays still until the player's rectangle R comes within 200 units horizontally. It
' then drops at 8 per tick until it is no more than 72 units above R, and brakes by 0.5 per tick
' while picking a sprite frame from its fall speed. After that it waits 16 ticks and slides left 4
' per tick. Move runs the state machine one step per call, and Draw turns the current frame into
' texture coordinates. Dead becomes true once hp reaches zero or X goes below 0.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Namespace Project3

Public Class Modular
    Implements IMonster

    Dim mr As RectangleF
    Dim hp As Integer
    Dim frame As Integer
    ''' <summary>
    ''' The state only advances: Standby, then Dropping, then Slowing, then Firing. No branch ever
    ''' moves it back.
    ''' </summary>
    Dim state As ModuStates 'subroutine state machine
    Private Enum ModuStates
        Standby = 0
        Dropping = 1
        Slowing = 2
        Firing = 3
    End Enum
    ''' <summary>
    ''' Set to 8 when leaving Standby and reduced by 0.5 on each Slowing tick.
    ''' </summary>
    Dim fallspeed As Single
    ''' <summary>
    ''' Used only in Firing, as a wait counter that rises 0.25 per tick until it reaches 4.
    ''' </summary>
    Dim spd As Single
    Private Const MYWIDTH As Single = 32
    Private Const MYHEIGHT As Single = 32
    Private Const ATKRANGE As Single = 200.0F
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
        ' Initialize placement-related vars
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        ' Harm subtracts one per call, so the second hit makes Dead true.
        hp = 2
        state = ModuStates.Standby
    End Sub

    Function Dead() As Boolean Implements IMonster.Dead
        ' The X < 0 test also reports it dead after it has slid past the left edge while Firing.
        Return (hp <= 0) OrElse (mr.X < 0)
    End Function

    Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' U runs from frame/4 to (frame+1)/4, so frames 0 to 3 pick one of four columns. V runs
        ' from 0 to 0.5, the upper half. A colour of -1 has every ARGB bit set, which is opaque
        ' white.
        vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, frame / 4.0F, 0)
        vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, frame / 4.0F, 0.5F)
        vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, (frame + 1) / 4.0F, 0)
        vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, (frame + 1) / 4.0F, 0.5F)
    End Sub

    Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        ' The shot type and speed are ignored: every hit costs one hp and returns True.
        hp = hp - 1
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
            Return 40 ' Modular monster
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        Select Case state
            Case ModuStates.Standby
                ' Both differences must be under 200, which means |mr.X - R.X| < 200. For example,
                ' mr.X 500 and R.X 350 give 150 and -150, so it triggers. Vertical distance plays
                ' no part.
                If ((mr.X - R.X) < ATKRANGE) AndAlso ((R.X - mr.X) < ATKRANGE) Then
                    state = ModuStates.Dropping
                    fallspeed = 8.0F
                End If
            Case ModuStates.Dropping
                ' For example, with R.Y at 300 it stops once mr.Y >= 228. The tick that switches
                ' state does not move it.
                If (R.Y - 72) <= mr.Y Then
                    state = ModuStates.Slowing
                Else
                    mr.Y = mr.Y + fallspeed
                End If
            Case ModuStates.Slowing
                ' Starting from 8, the speed reaches 0 after 16 ticks, giving frames 0, 1, 2 and
                ' then 3 as it passes 6, 4 and 2. It keeps descending by the reduced speed each
                ' tick, about 60 more units in total.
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
                ' spd steps 0, 0.25 … 4, all exact in binary, so the wait lasts exactly 16 ticks
                ' before the leftward slide begins.
                If spd >= 4.0F Then
                    mr.X = mr.X - 4
                Else
                    spd = spd + 0.25F
                End If
        End Select
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0.0F)
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property
End Class

End Namespace
