' Moves a point under constant acceleration for Timeout steps, then holds it in place for the rest
' of Delay, and finally puts the Bullet given to the constructor at that point and adds it to
' Q.Monsters. Move drives both countdowns. Dead turns true once Timeout and Delay are both at or
' below zero. Spawn holds a reference, so the object passed in is the one that gets repositioned
' and added.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3
''' <summary>
''' Shot that releases its spawn bullet once its delay runs out.
''' </summary>
Public Class CustomShot : Implements IMonster
    Private Const RADIUS As Integer = 4
    Public Loc, Veloc, Accel As PointF
    Public Spawn As Bullet
    Friend Timeout, Delay As Integer

    ''' <summary>
    ''' Sets up Whatever it's gonna spew
    ''' </summary>
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Vxo As Single, ByVal Vyo As Single, ByVal Axo As Single, ByVal Ayo As Single, ByVal Timeout As Integer, ByVal Delay As Integer, ByVal Spew As Bullet)
        Loc = New PointF(Xo, Yo)
        Veloc = New PointF(Vxo, Vyo)
        Accel = New PointF(Axo, Ayo)
        Me.Timeout = Timeout
        Me.Delay = Delay
        Spawn = Spew
    End Sub

#Region "Monster code"
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return (Timeout <= 0 AndAlso Delay <= 0)
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' Writes four vertices from CI to CI+3, so vs needs room for them; they form a 4-unit
        ' square centred on the origin, not on Loc, with texture corners in strip order.
        vs(CI) = New CustomVertex.PositionColoredTextured(-RADIUS / 2, -RADIUS / 2, 0, -1, 0, 0)
        vs(CI + 1) = New CustomVertex.PositionColoredTextured(-RADIUS / 2, RADIUS / 2, 0, -1, 0, 1)
        vs(CI + 2) = New CustomVertex.PositionColoredTextured(RADIUS / 2, -RADIUS / 2, 0, -1, 1, 0)
        vs(CI + 3) = New CustomVertex.PositionColoredTextured(RADIUS / 2, RADIUS / 2, 0, -1, 1, 1)
    End Sub

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements _
  IMonster.Harm
        Return False
    End Function

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return RADIUS * 2
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 27
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        ' Tests a single point: true when Loc lies in R; RectangleF.Contains includes the left and
        ' top edges but not the right and bottom ones.
        Return R.Contains(Loc)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' Moving phase: velocity takes Accel before position takes velocity, so from Veloc 0 and
        ' Accel 1 the first step moves 1 and the second 2.
        If Timeout > 0 Then
            Veloc.X += Accel.X
            Veloc.Y += Accel.Y
            Loc.X += Veloc.X
            Loc.Y += Veloc.Y
            Timeout -= 1
            ' Delay loses one step on the same call in which Timeout reaches zero. Example: with
            ' Timeout 3 and Delay 2, calls 1 to 3 move the shot, call 3 leaves Delay at 1, and
            ' call 4 drops it to 0 and releases Spawn.
            If Timeout = 0 Then
                Delay -= 1
                If Delay <= 0 Then
                    Spawn.Loc.X = Loc.X : Spawn.Loc.Y = Loc.Y
                    Spawn.Refocus(R, Q)
                    Q.Monsters.Add(Spawn)
                End If
            End If
        Else
            ' Waiting phase: position stays fixed; a shot built with Timeout 0 starts here.
            Delay -= 1
            If Delay <= 0 Then
                Spawn.Loc.X = Loc.X : Spawn.Loc.Y = Loc.Y
                Spawn.Refocus(R, Q)
                Q.Monsters.Add(Spawn)
            End If
        End If
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Vector3(Loc.X, Loc.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return New RectangleF(Loc, New SizeF(1, 1))
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return RADIUS * 2
        End Get
    End Property
#End Region
End Class
End Namespace
