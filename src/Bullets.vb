' Three projectile kinds react differently when their point position enters level geometry.
' SelfNapalm lets the base class move it, then tests Loc against the solid collections of the
' LevelSuite Q; on contact or when Timeout has run out, it adds an explosion and stops flying.
' SelfRubberet does its own motion one axis at a time, reverses the velocity on whichever axis
' entered a solid, and counts down its own Timeout. Screwer moves through the base class until it
' hits something, then backs off and only counts down. All three change the inherited Loc, Veloc,
' Flying and Timeout state.
Namespace Project3
Public Class SelfNapalm : Inherits SelfBullet
    ''' <summary>
    ''' Set once Loc is found inside any solid and never cleared, so Dead stays true from then on.
    ''' </summary>
    Private crashed As Boolean
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Vxo As Single, ByVal Vyo As Single, ByVal Axo As Single, ByVal Ayo As Single, ByVal Timeout As Integer)
        MyBase.New(Xo, Yo, vxo, vyo, axo, ayo, timeout)
    End Sub
    ''' <summary>
    ''' Dead does not read Flying, so it reports true as soon as either condition holds.
    ''' </summary>
    Public Overrides Function Dead() As Boolean
        Return Timeout <= 0 OrElse crashed
    End Function
    Public Overrides ReadOnly Property ID() As Integer
        Get
            Return 41
        End Get
    End Property
    ''' <summary>
    ''' Collision is a point test on Loc after the base step. Only where the step ends is checked,
    ''' not the path between.
    ''' </summary>
    Public Overrides Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite)
        MyBase.Move(R, Q)
        ' The loops never exit early. Every hit sets the same flag, so the order of the
        ' collections does not change the outcome.
        For Each wall As RectangleF In Q.Walls
            If wall.Contains(Loc) Then
                crashed = True
            End If
        Next
        For Each wall As RectangleF In Q.Extrawalls
            If wall.Contains(Loc) Then
                crashed = True
            End If
        Next
        For Each wall As RectangleF In Q.Groundwalls
            If wall.Contains(Loc) Then
                crashed = True
            End If
        Next
        For Each wall As RectangleF In Q.Crates
            If wall.Contains(Loc) Then
                crashed = True
            End If
        Next
        For Each wall As RectangleF In Q.CrossStays
            If wall.Contains(Loc) Then
                crashed = True
            End If
        Next
        For Each wall As RectangleF In Q.Glasses
            If wall.Contains(Loc) Then
                crashed = True
            End If
        Next
        For Each block As DataBlock In Q.Conveyors
            If block.Loc.Contains(Loc) Then
                crashed = True
            End If
        Next
        For Each mover As IWallmove In Q.Mobilewalls
            If mover.Loc.Contains(Loc) Then
                crashed = True
            End If
        Next
        ' For opener switches, both the gate and the switch rectangle count as solid. ElseIf only
        ' avoids setting the flag twice.
        For Each opener As OpenerSwitch In Q.RTDs
            If opener.Gate.Contains(Loc) Then
                crashed = True
            ElseIf opener.Switch.Contains(Loc) Then
                crashed = True
            End If
        Next
        For Each opener As OpenerSwitch In Q.Pneumos
            If opener.Gate.Contains(Loc) Then
                crashed = True
            ElseIf opener.Switch.Contains(Loc) Then
                crashed = True
            End If
        Next
        ' Both branches do the same thing. A crash that happens on the same frame the timeout runs
        ' out still adds only one explosion at Loc.
        If crashed Then
            Q.AddExplosion(Loc.X, Loc.Y)
            Flying = False
        ElseIf Timeout <= 0 Then
            Q.AddExplosion(Loc.X, Loc.Y)
            Flying = False
        End If
    End Sub
End Class

Public Class SelfRubberet : Inherits Project3.SelfBullet
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Vxo As Single, ByVal Vyo As Single, ByVal Axo As Single, ByVal Ayo As Single, ByVal Timeout As Integer)
        MyBase.New(Xo, Yo, vxo, vyo, axo, ayo, timeout)
    End Sub
    Public Overrides ReadOnly Property ID() As Integer
        Get
            Return 43
        End Get
    End Property
    ''' <summary>
    ''' MyBase.Move is not called. Velocity takes the acceleration, then position takes the
    ''' velocity, on X first and then on Y, so a hit flips only the axis that caused it. For
    ''' example, with Loc.X 10 and Veloc.X 3, a step into a wall at 13 makes Veloc.X -3 and returns
    ''' Loc.X to 10.
    ''' </summary>
    Public Overrides Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite)
        Veloc.X += Accel.X
        Loc.X += Veloc.X
        ' Each collection is tested at the position left by the collections before it. A point
        ' pushed back into another solid flips and moves again.
        For Each wall As RectangleF In Q.Walls
            If wall.Contains(Loc) Then
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            End If
        Next
        For Each wall As RectangleF In Q.Extrawalls
            If wall.Contains(Loc) Then
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            End If
        Next
        For Each wall As RectangleF In Q.Groundwalls
            If wall.Contains(Loc) Then
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            End If
        Next
        For Each wall As RectangleF In Q.Crates
            If wall.Contains(Loc) Then
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            End If
        Next
        For Each wall As RectangleF In Q.Glasses
            If wall.Contains(Loc) Then
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            End If
        Next
        For Each wall As RectangleF In Q.CrossStays
            If wall.Contains(Loc) Then
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            End If
        Next
        For Each block As DataBlock In Q.Conveyors
            If block.Loc.Contains(Loc) Then
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            End If
        Next
        For Each mover As IWallmove In Q.Mobilewalls
            If mover.Loc.Contains(Loc) Then
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            End If
        Next
        ' Gate and switch rectangles both reflect. ElseIf keeps one opener from reflecting the
        ' same step twice.
        For Each opener As OpenerSwitch In Q.RTDs
            If opener.Gate.Contains(Loc) Then
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            ElseIf opener.Switch.Contains(Loc) Then
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            End If
        Next
        For Each opener As OpenerSwitch In Q.Pneumos
            If opener.Gate.Contains(Loc) Then
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            ElseIf opener.Switch.Contains(Loc) Then
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            End If
        Next

        ' The Y pass runs on the X position the X pass already settled. A corner hit therefore
        ' becomes two separate single-axis bounces.
        Veloc.Y += Accel.Y
        Loc.Y += Veloc.Y
        For Each wall As RectangleF In Q.Walls
            If wall.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            End If
        Next
        For Each wall As RectangleF In Q.Extrawalls
            If wall.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            End If
        Next
        For Each wall As RectangleF In Q.Groundwalls
            If wall.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            End If
        Next
        For Each wall As RectangleF In Q.Crates
            If wall.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            End If
        Next
        For Each wall As RectangleF In Q.Glasses
            If wall.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            End If
        Next
        For Each wall As RectangleF In Q.CrossStays
            If wall.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            End If
        Next
        For Each block As DataBlock In Q.Conveyors
            If block.Loc.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            End If
        Next
        For Each mover As IWallmove In Q.Mobilewalls
            If mover.Loc.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            End If
        Next
        For Each opener As OpenerSwitch In Q.RTDs
            If opener.Gate.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            ElseIf opener.Switch.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            End If
        Next
        For Each opener As OpenerSwitch In Q.Pneumos
            If opener.Gate.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            ElseIf opener.Switch.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            End If
        Next
        ' The countdown is done here because the base Move is skipped. Flying is cleared at zero,
        ' with no explosion.
        Timeout -= 1
        If Timeout <= 0 Then
            Flying = False
        End If
    End Sub
End Class
Public Class Screwer : Inherits Bullet
    ''' <summary>
    ''' mr is an 8 by 8 box centred on Loc. It is used only by IntersectsWith, while wall contact
    ''' still uses the point Loc.
    ''' </summary>
    Private crashed As Boolean, mr As RectangleF
    Private Const MYWIDTH As Single = 8.0F, HALFWIDTH As Single = 4.0F, MYHEIGHT As Single = 8.0F, HALFHEIGHT As Single = 4.0F
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Vxo As Single, ByVal Vyo As Single, ByVal Axo As Single, ByVal Ayo As Single, ByVal Timeout As Integer)
        MyBase.New(Xo, Yo, vxo, vyo, axo, ayo, timeout)
        ' For example, Xo 100 and Yo 50 give the box (96, 46, 8, 8).
        mr = New RectangleF(Xo - HALFWIDTH, Yo - HALFHEIGHT, MYWIDTH, MYHEIGHT)
    End Sub
    Public Overrides Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite)
        ' Once stuck, the projectile stops moving and does not test collisions again. Each call
        ' after that only decrements Timeout.
        If crashed Then
            Timeout -= 1
            Exit Sub
        End If
        MyBase.Move(R, Q)
        ' The box is re-centred after the base step so that IntersectsWith matches the new Loc.
        mr.X = Loc.X - HALFWIDTH : mr.Y = Loc.Y - HALFHEIGHT
        For Each wall As RectangleF In Q.Walls
            If wall.Contains(Loc) Then
                crashed = True
            End If
        Next
        For Each wall As RectangleF In Q.Extrawalls
            If wall.Contains(Loc) Then
                crashed = True
            End If
        Next
        For Each wall As RectangleF In Q.Groundwalls
            If wall.Contains(Loc) Then
                crashed = True
            End If
        Next
        ' Among these three classes, only Screwer treats EyeBeams as solid.
        For Each wall As RectangleF In Q.EyeBeams
            If wall.Contains(Loc) Then
                crashed = True
            End If
        Next
        For Each wall As RectangleF In Q.CrossStays
            If wall.Contains(Loc) Then
                crashed = True
            End If
        Next
        For Each wall As RectangleF In Q.Glasses
            If wall.Contains(Loc) Then
                crashed = True
            End If
        Next
        For Each wall As RectangleF In Q.Crates
            If wall.Contains(Loc) Then
                crashed = True
            End If
        Next
        For Each block As DataBlock In Q.Conveyors
            If block.Loc.Contains(Loc) Then
                crashed = True
            End If
        Next
        For Each mover As IWallmove In Q.Mobilewalls
            If mover.Loc.Contains(Loc) Then
                crashed = True
            End If
        Next
        For Each opener As OpenerSwitch In Q.RTDs
            If opener.Gate.Contains(Loc) Then
                crashed = True
            ElseIf opener.Switch.Contains(Loc) Then
                crashed = True
            End If
        Next
        For Each opener As OpenerSwitch In Q.Pneumos
            If opener.Gate.Contains(Loc) Then
                crashed = True
            ElseIf opener.Switch.Contains(Loc) Then
                crashed = True
            End If
        Next
        ' Velocity loses one acceleration step, then Loc moves back by twice that velocity, which
        ' puts the point short of the solid it entered. For example, Loc.X 120 with Veloc.X 4 and
        ' zero acceleration ends at 112. The remaining velocity is kept but is never used again,
        ' because later calls exit early.
        If crashed Then
            Veloc.X -= Accel.X
            Veloc.Y -= Accel.Y
            Loc.X -= 2 * Veloc.X
            Loc.Y -= 2 * Veloc.Y
            ' The box is re-centred again so that hit tests use the backed-off position.
            mr.X = Loc.X - HALFWIDTH : mr.Y = Loc.Y - HALFHEIGHT
        End If
    End Sub
    ''' <summary>
    ''' Hits against other rectangles use the 8 by 8 box rather than the point, so a target can
    ''' register a hit up to 4 units from Loc.
    ''' </summary>
    Public Overrides Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean
        Return mr.IntersectsWith(R)
    End Function
    Public Overrides ReadOnly Property ID() As Integer
        Get
            Return 51
        End Get
    End Property
    ''' <summary>
    ''' Four vertices are written at CI through CI + 3, so vs must have room from CI onward. They
    ''' form a square from -1 to +1 at z 0, with texture coordinates 0 or 1 at each corner, and Loc
    ''' is not part of them.
    ''' </summary>
    Public Overrides Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer)
        vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(-1, -1, 0, -1, 0, 0)
        vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(-1, +1, 0, -1, 0, 1)
        vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(+1, -1, 0, -1, 1, 0)
        vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(+1, +1, 0, -1, 1, 1)
    End Sub
End Class
End Namespace
