' Defines bullet kinds built on Bullet and SelfBullet. Four of them only forward their constructor
' arguments unchanged and replace ID, in pairs where the Bullet and SelfBullet variants report the
' same ID. Napalm runs the base movement, tests its new position against each obstacle collection
' of the level, and adds an explosion when it lands in one or runs out of time. Rubberet replaces
' movement entirely: it steps one axis at a time and reverses that axis on entering an obstacle,
' so it rebounds rather than stopping.
Namespace Project3
''' <summary>
''' Could have made these constants in a more common control, but whatever
''' </summary>
Public Class Aquabullet : Inherits Bullet
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Vxo As Single, ByVal Vyo As Single, ByVal Axo As Single, ByVal Ayo As Single, ByVal Timeout As Integer)
        ' Only ID sets this apart from its base Bullet.
        MyBase.New(Xo, Yo, Vxo, Vyo, Axo, Ayo, Timeout)
    End Sub

#Region "Bullet code"
    Public Overrides ReadOnly Property ID() As Integer
        Get
            ' Same value as SelfAquabullet's ID.
            Return 36
        End Get
    End Property
#End Region
End Class

''' <summary>
''' Could have made these constants in a more common control, but whatever
''' </summary>
Public Class ForceMod : Inherits Bullet
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Vxo As Single, ByVal Vyo As Single, ByVal Axo As Single, ByVal Ayo As Single, ByVal Timeout As Integer)
        MyBase.New(Xo, Yo, Vxo, Vyo, Axo, Ayo, Timeout)
    End Sub

#Region "Bullet code"
    Public Overrides ReadOnly Property ID() As Integer
        Get
            ' Same value as SelfForceMod's ID.
            Return 68
        End Get
    End Property
#End Region
End Class

''' <summary>
''' Could have made these constants in a more common control, but whatever
''' </summary>
Public Class SelfAquabullet : Inherits SelfBullet
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Vxo As Single, ByVal Vyo As Single, ByVal Axo As Single, ByVal Ayo As Single, ByVal Timeout As Integer)
        MyBase.New(Xo, Yo, Vxo, Vyo, Axo, Ayo, Timeout)
    End Sub

#Region "Bullet code"
    Public Overrides ReadOnly Property ID() As Integer
        Get
            ' Matches Aquabullet's ID although the base class differs.
            Return 36
        End Get
    End Property
#End Region
End Class

''' <summary>
''' Could have made these constants in a more common control, but whatever
''' </summary>
Public Class SelfForceMod : Inherits SelfBullet
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Vxo As Single, ByVal Vyo As Single, ByVal Axo As Single, ByVal Ayo As Single, ByVal Timeout As Integer)
        MyBase.New(Xo, Yo, Vxo, Vyo, Axo, Ayo, Timeout)
    End Sub

#Region "Bullet code"
    Public Overrides ReadOnly Property ID() As Integer
        Get
            ' Matches ForceMod's ID although the base class differs.
            Return 68
        End Get
    End Property
#End Region
End Class

''' <summary>
''' Bursts into an explosion when it hits an obstacle or runs out of time.
''' </summary>
Public Class Napalm : Inherits Bullet
    ''' <summary>
    ''' Set by Move when the position lies in an obstacle and never cleared, so one contact is
    ''' final.
    ''' </summary>
    Private crashed As Boolean
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Vxo As Single, ByVal Vyo As Single, ByVal Axo As Single, ByVal Ayo As Single, ByVal Timeout As Integer)
        MyBase.New(Xo, Yo, Vxo, Vyo, Axo, Ayo, Timeout)
    End Sub

#Region "Bullet code"
    Public Overrides Function Dead() As Boolean
        ' Dead once Timeout has run out or the shot has crashed; either alone is enough.
        Return Not (Timeout > 0 AndAlso Not crashed)
    End Function

    Public Overrides Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite)
        ' Base movement runs first, so every obstacle test below uses this step's new position.
        MyBase.Move(R, Q)
        ' Every collection is scanned in full even after a hit, and later hits only set crashed
        ' again, so loop order does not change the outcome.
        For Each RT As RectangleF In Q.Walls
            If RT.Contains(Loc) Then crashed = True
        Next
        For Each RT As RectangleF In Q.Extrawalls
            If RT.Contains(Loc) Then crashed = True
        Next
        For Each RT As RectangleF In Q.Groundwalls
            If RT.Contains(Loc) Then crashed = True
        Next
        For Each RT As RectangleF In Q.Glasses
            If RT.Contains(Loc) Then crashed = True
        Next
        For Each RT As RectangleF In Q.Crates
            If RT.Contains(Loc) Then crashed = True
        Next
        For Each RT As RectangleF In Q.CrossStays
            If RT.Contains(Loc) Then crashed = True
        Next
        For Each c As DataBlock In Q.Conveyors
            If c.Loc.Contains(Loc) Then crashed = True
        Next
        For Each c As IWallmove In Q.Mobilewalls
            If c.Loc.Contains(Loc) Then crashed = True
        Next
        For Each s As OpenerSwitch In Q.RTDs
            ' Both the gate and the switch of each opener count as obstacles; ElseIf just skips
            ' the switch test once the gate matched.
            If s.Gate.Contains(Loc) Then
                crashed = True
            ElseIf s.Switch.Contains(Loc) Then
                crashed = True
            End If
        Next
        For Each s As OpenerSwitch In Q.Pneumos
            If s.Gate.Contains(Loc) Then
                crashed = True
            ElseIf s.Switch.Contains(Loc) Then
                crashed = True
            End If
        Next
        ' In either case the explosion is placed at the current position, and it is added on each
        ' call in which the shot is crashed or out of time.
        If crashed Then
            Q.AddExplosion(Loc.X, Loc.Y)
        ElseIf Timeout <= 0 Then
            Q.AddExplosion(Loc.X, Loc.Y)
        End If
    End Sub

    Public Overrides ReadOnly Property ID() As Integer
        Get
            Return 41
        End Get
    End Property
#End Region
End Class

''' <summary>
''' Accelerates and bounces off obstacles.
''' </summary>
Public Class Rubberet : Inherits Bullet
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Vxo As Single, ByVal Vyo As Single, ByVal Axo As Single, ByVal Ayo As Single, ByVal Timeout As Integer)
        MyBase.New(Xo, Yo, Vxo, Vyo, Axo, Ayo, Timeout)
    End Sub

#Region "Bullet code"
    ''' <summary>
    ''' Each axis is moved and checked on its own, so entering a wall from the side reverses only
    ''' the horizontal velocity.
    ''' </summary>
    Public Overrides Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite)
        'By horizontal
        Veloc.X += Accel.X
        Loc.X += Veloc.X
        For Each RT As RectangleF In Q.Walls
            If RT.Contains(Loc) Then
                ' Bounce: flip the velocity and step back with it. Example: Loc.X 98 and Veloc.X 4
                ' reach 102 inside a wall starting at 100, and the bounce leaves Veloc.X -4 and
                ' Loc.X 98.
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            End If
        Next
        ' Later rectangles test the already corrected position, and each one still containing it
        ' flips the velocity again, so overlapping obstacles can reverse it twice in one pass.
        For Each RT As RectangleF In Q.Extrawalls
            If RT.Contains(Loc) Then
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            End If
        Next
        For Each RT As RectangleF In Q.Groundwalls
            If RT.Contains(Loc) Then
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            End If
        Next
        For Each RT As RectangleF In Q.Crates
            If RT.Contains(Loc) Then
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            End If
        Next
        For Each RT As RectangleF In Q.Glasses
            If RT.Contains(Loc) Then
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            End If
        Next
        For Each RT As RectangleF In Q.CrossStays
            If RT.Contains(Loc) Then
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            End If
        Next
        For Each c As DataBlock In Q.Conveyors
            If c.Loc.Contains(Loc) Then
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            End If
        Next
        For Each c As IWallmove In Q.Mobilewalls
            If c.Loc.Contains(Loc) Then
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            End If
        Next
        ' Gate and switch each reflect, but per opener only one of them can act on this axis
        ' because of ElseIf.
        For Each s As OpenerSwitch In Q.RTDs
            If s.Gate.Contains(Loc) Then
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            ElseIf s.Switch.Contains(Loc) Then
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            End If
        Next
        For Each s As OpenerSwitch In Q.Pneumos
            If s.Gate.Contains(Loc) Then
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            ElseIf s.Switch.Contains(Loc) Then
                Veloc.X = -Veloc.X
                Loc.X += Veloc.X
            End If
        Next
        'By vertical
        Veloc.Y += Accel.Y
        ' The vertical pass starts from the X that the horizontal pass settled, so a corner hit
        ' can reverse both axes in one call.
        Loc.Y += Veloc.Y
        For Each RT As RectangleF In Q.Walls
            If RT.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            End If
        Next
        For Each RT As RectangleF In Q.Extrawalls
            If RT.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            End If
        Next
        For Each RT As RectangleF In Q.Crates
            If RT.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            End If
        Next
        For Each RT As RectangleF In Q.CrossStays
            If RT.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            End If
        Next
        For Each RT As RectangleF In Q.Groundwalls
            If RT.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            End If
        Next
        For Each RT As RectangleF In Q.Glasses
            If RT.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            End If
        Next
        For Each c As DataBlock In Q.Conveyors
            If c.Loc.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            End If
        Next
        For Each c As IWallmove In Q.Mobilewalls
            If c.Loc.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            End If
        Next
        For Each s As OpenerSwitch In Q.RTDs
            If s.Gate.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            ElseIf s.Switch.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            End If
        Next
        For Each s As OpenerSwitch In Q.Pneumos
            If s.Gate.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            ElseIf s.Switch.Contains(Loc) Then
                Veloc.Y = -Veloc.Y
                Loc.Y += Veloc.Y
            End If
        Next
        ' Timeout falls once per call however many bounces occurred; the base Move is never called
        ' here.
        Timeout -= 1
    End Sub

    Public Overrides ReadOnly Property ID() As Integer
        Get
            Return 43
        End Get
    End Property
#End Region
End Class
End Namespace
