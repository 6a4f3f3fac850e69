' Flies under its own velocity and acceleration until its X falls strictly inside R's horizontal
' span. It then adds a plain Bullet there that moves vertically toward R.Top, and zeroes its own
' Timeout. Draw spins its square as Timeout falls.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3
''' <summary>
''' Turns into a straight vertical bullet once it passes over the target rectangle.
''' </summary>
Public Class RAShot : Inherits Bullet
    Public Sub New(ByVal xo As Single, ByVal yo As Single, ByVal vxo As Single, ByVal vyo As Single, ByVal Axo As Single, ByVal Ayo As Single, ByVal Timeout As Integer)
        MyBase.New(xo, yo, vxo, vyo, Axo, Ayo, Timeout)
    End Sub

#Region "Bullet code"
    Public Overrides Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite)
        Veloc.X += Accel.X
        Veloc.Y += Accel.Y
        Loc.X += Veloc.X
        Loc.Y += Veloc.Y
        Timeout -= 1
        ' Example: Veloc.X of 3 or -3 with R.Top 100 and Loc.Y 150 both yield Y speed -3, and with
        ' Loc.Y 80 both yield +3. The speed is the size of Veloc.X, and the sign points toward
        ' R.Top.
        If Loc.X > R.Left AndAlso Loc.X < R.Right Then
            If Veloc.X >= 0 Then
                If R.Top < Loc.Y Then
                    ' The new bullet has no X motion or acceleration and gets the Timeout left
                    ' after this step's decrement.
                    Q.Monsters.Add(New Bullet(Loc.X, Loc.Y, 0, -Veloc.X, 0, 0, Timeout))
                Else
                    Q.Monsters.Add(New Bullet(Loc.X, Loc.Y, 0, Veloc.X, 0, 0, Timeout))
                End If
            Else
                If R.Top < Loc.Y Then
                    Q.Monsters.Add(New Bullet(Loc.X, Loc.Y, 0, Veloc.X, 0, 0, Timeout))
                Else
                    Q.Monsters.Add(New Bullet(Loc.X, Loc.Y, 0, -Veloc.X, 0, 0, Timeout))
                End If
            End If
            Timeout = 0
        End If
    End Sub

    Public Overrides Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, _
  ByVal CI As Integer)
        ' Angle is Timeout/25 radians, turning 0.04 per Move; the corners sit 2 units out at that
        ' angle, a quarter turn each way, and opposite.
        Dim _X As Single = CSng(System.Math.Cos(Timeout / 25)), _Y As Single = CSng(System.Math.Sin(Timeout / 25))
        vs(CI) = New CustomVertex.PositionColoredTextured(2 * _X, 2 * _Y, 0, -1, 0, 0)
        vs(CI + 1) = New CustomVertex.PositionColoredTextured(2 * _Y, 2 * -_X, 0, -1, 0, 1)
        vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * -_Y, 2 * _X, 0, -1, 1, 0)
        vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * -_X, 2 * -_Y, 0, -1, 1, 1)
    End Sub

    Public Overrides ReadOnly Property ID() As Integer
        Get
            Return 31
        End Get
    End Property
#End Region
End Class
End Namespace
