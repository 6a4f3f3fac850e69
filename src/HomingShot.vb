' Steers a point toward the centre of the rectangle passed to Move, turning its heading Ang by at
' most AngSpd radians per step and advancing Spd units along it. Each Move computes the goal
' angle, turns the shorter way round, wraps Ang back between -PI and PI, steps the position and
' counts Timeout down. Dead turns true once Timeout reaches zero, and Harm always returns False.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3
''' <summary>
''' Turns toward the center of the target rectangle as it travels.
''' </summary>
Public Class HomingShot : Implements IMonster
    Private Const RADIUS As Integer = 4, PI As Single = Math.PI, HALFPI As Single = Math.PI / 2
    Public Loc As PointF
    ''' <summary>
    ''' Ang is the heading in radians; Spd and AngSpd are per-step amounts.
    ''' </summary>
    Public Spd As Single, Ang As Single, AngSpd As Single
    Private Timeout As Integer

    ''' <summary>
    ''' Initializes the suicide wanders
    ''' </summary>
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Spd As Single, ByVal AngSpd As Single, ByVal Timeout As Integer)
        ' Every shot starts at heading 1.5 radians, whatever its target.
        Loc = New PointF(Xo, Yo) : Me.Spd = Spd : Me.AngSpd = AngSpd : Me.Ang = 1.5 : Me.Timeout = Timeout
    End Sub

#Region "Monster code"
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return Timeout <= 0
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        vs(CI) = New CustomVertex.PositionColoredTextured(-RADIUS / 2, -RADIUS / 2, 0, -1, 0, 0)
        vs(CI + 1) = New CustomVertex.PositionColoredTextured(-RADIUS / 2, RADIUS / 2, 0, -1, 0, 1)
        vs(CI + 2) = New CustomVertex.PositionColoredTextured(RADIUS / 2, -RADIUS / 2, 0, -1, 1, 0)
        vs(CI + 3) = New CustomVertex.PositionColoredTextured(RADIUS / 2, RADIUS / 2, 0, -1, 1, 1)
    End Sub

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return RADIUS * 2
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 24
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return R.Contains(Loc)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' Example: Loc (0,0) and R at (10,-5) sized 10 by 10 give centre (15,0), so GoalAng is 0
        ' and an Ang of 1.5 turns down to 1.4 with AngSpd 0.1.
        Dim GoalAng As Single = CSng(Math.Atan2(R.Y + R.Height / 2 - Loc.Y, R.X + R.Width / 2 - Loc.X))
        ' When Ang and GoalAng differ by PI or more, turning across the PI seam is shorter.
        ' Example: Ang 3.0, GoalAng -3.0, AngSpd 0.1 gives 3.1, then 3.2, which wraps to about
        ' -3.08; Ang -3.0, GoalAng 3.0 gives -3.1, then -3.2, which wraps to about 3.08.
        If Math.Abs(Ang - GoalAng) < PI Then
            ' The turn is always a full AngSpd, so once within AngSpd of GoalAng the heading steps
            ' past it and swings back on the next call instead of settling.
            If Ang > GoalAng Then
                Ang -= AngSpd
            Else
                Ang += AngSpd
            End If
        ElseIf Ang > GoalAng Then
            Ang += AngSpd
        Else
            Ang -= AngSpd
        End If
        ' A single 2*PI correction is enough because Ang starts each call inside the range and
        ' moves by only AngSpd, provided AngSpd is below PI.
        If Ang > PI Then
            Ang -= PI * 2
        ElseIf Ang < -PI Then
            Ang += PI * 2
        End If
        ' Each step covers exactly Spd units along the new heading.
        Dim Cos As Single = CSng(Math.Cos(Ang)), Sin As Single = CSng(Math.Sin(Ang))
        Loc.X += Spd * Cos
        Loc.Y += Spd * Sin
        Timeout -= 1
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Vector3(Loc.X, Loc.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return RADIUS * 2
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return New RectangleF(Loc, New SizeF(1, 1))
        End Get
    End Property

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements _
  IMonster.Harm
        Return False
    End Function
#End Region
End Class
End Namespace
