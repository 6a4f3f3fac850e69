' Defines shots and one timed hazard for the level. SelfCorkwheel rolls along surfaces and drops
' off their edges; StoneBullet and SelfStoneBullet bounce back out of solid geometry; Maser slides
' sideways until its time runs out; Plasma and SelfPlasma only supply an ID to their base classes.
' Move is called once per step with a LevelSuite Q, whose rectangle lists supply the collision
' geometry. Each class keeps a private rectangle mr for IntersectsWith and keeps it in step with
' the inherited Loc. Draw writes four vertices starting at index CI.
Option Explicit On 
Imports Microsoft.DirectX.Direct3D

Namespace Project3
''' <summary>
''' Rolls sideways at spd and bounces off the sides of solids. It stays on the span le..re of the
''' surface it stands on and starts falling once it has fully left that span, then falls until it
''' lands.
''' </summary>
Public Class SelfCorkwheel
 Inherits SelfBullet
 ''' <summary>
 ''' mr is the position used for movement and collision, and Loc is copied from it at the end of
 ''' Move.
 ''' </summary>
 Private mr As RectangleF
 Private internalcounter As Integer
 ''' <summary>
 ''' le and re start at 0, so a wheel fired at a positive X has mr.Left &gt;= re and begins falling
 ''' on its first Move.
 ''' </summary>
 Private le, re, spd As Single
 Private falling, onslope As Boolean
 ''' <summary>
 ''' fallspeed is the vertical speed used while falling. It is seeded from Vyo and capped at 40.
 ''' </summary>
 Private fallspeed, fa As Single
 Const MYWIDTH As Integer = 14
 Const MYHEIGHT As Integer = 14
 Const NUMFRAMES As Integer = 8
 Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Vxo As Single, ByVal Vyo As Single, _
         ByVal Axo As Single, ByVal Ayo As Single, ByVal Timeout As Integer)
  MyBase.New(Xo, Yo, Vxo, Vyo, Axo, Ayo, Timeout)
  ' Horizontal motion in Move uses spd, not Veloc.
  spd = Vxo
  fallspeed = Vyo
  mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
 End Sub 'New
 Public Overrides Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer)
  ' internalcounter runs 0..7, so i is 0 or 1, and each frame covers a quarter of the texture
  ' width. For example, a counter of 5 gives i = 1 and u from 0.25 to 0.5.
  Dim i As Integer = internalcounter >> 2
  vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, i * 1 / 4, 0)
  vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, Color.White.ToArgb, i * 1 / 4, 1)
  vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, Color.White.ToArgb, (i + 1) * 1 / 4, 0)
  vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, Color.White.ToArgb, (i + 1) * 1 / 4, 1)
 End Sub 'Draw
 Public Overrides ReadOnly Property ID() As Integer
  Get
   Return 13
  End Get
 End Property 'ID
 Public Overrides Function IntersectsWith(ByVal R As RectangleF) As Boolean
  Return mr.IntersectsWith(R)
 End Function
 ''' <summary>
 ''' Move runs in this order: horizontal step and side bounce, the edge-of-span check, falling and
 ''' landing, then animation, timeout and the Loc sync.
 ''' </summary>
 Public Overrides Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite)
  ' grav is 1.5 times gravity, used as extra slack in the platform crossing test.
  Dim grav As Single = Accel.Y * 1.5
  Dim r1 As RectangleF
  mr.Offset(spd, 0)
  For Each r1 In Q.Walls
   ' Pushes the box out on the side it came from, then reverses. For example, with spd = -3, a
   ' wall Right of 100 and mr.Left of 98, the offset is +2, so mr.Left becomes 100 and spd becomes
   ' 3.
   If mr.IntersectsWith(r1) Then
    If spd < 0 Then
     mr.Offset(r1.Right - mr.Left, 0)
     spd = -spd
    ElseIf spd >= 0 Then
     mr.Offset(r1.Left - mr.Right, 0)
     spd = -spd
    End If
   End If
  Next
  ' The remaining solid lists use the same push-out and reverse rule.
  For Each r1 In Q.Extrawalls
   If mr.IntersectsWith(r1) Then
    If spd < 0 Then
     mr.Offset(r1.Right - mr.Left, 0)
     spd = -spd
    ElseIf spd >= 0 Then
     mr.Offset(r1.Left - mr.Right, 0)
     spd = -spd
    End If
   End If
  Next
  For Each r1 In Q.EyeBeams
   If mr.IntersectsWith(r1) Then
    If spd < 0 Then
     mr.Offset(r1.Right - mr.Left, 0)
     spd = -spd
    ElseIf spd >= 0 Then
     mr.Offset(r1.Left - mr.Right, 0)
     spd = -spd
    End If
   End If
  Next
  For Each r1 In Q.CrossStays
   If mr.IntersectsWith(r1) Then
    If spd < 0 Then
     mr.Offset(r1.Right - mr.Left, 0)
     spd = -spd
    ElseIf spd >= 0 Then
     mr.Offset(r1.Left - mr.Right, 0)
     spd = -spd
    End If
   End If
  Next
  For Each r1 In Q.Groundwalls
   If mr.IntersectsWith(r1) Then
    If spd < 0 Then
     mr.Offset(r1.Right - mr.Left, 0)
     spd = -spd
    ElseIf spd >= 0 Then
     mr.Offset(r1.Left - mr.Right, 0)
     spd = -spd
    End If
   End If
  Next
  For Each r1 In Q.Crates
   If mr.IntersectsWith(r1) Then
    If spd < 0 Then
     mr.Offset(r1.Right - mr.Left, 0)
     spd = -spd
    ElseIf spd >= 0 Then
     mr.Offset(r1.Left - mr.Right, 0)
     spd = -spd
    End If
   End If
  Next
  For Each r1 In Q.Glasses
   If mr.IntersectsWith(r1) Then
    If spd < 0 Then
     mr.Offset(r1.Right - mr.Left, 0)
     spd = -spd
    ElseIf spd >= 0 Then
     mr.Offset(r1.Left - mr.Right, 0)
     spd = -spd
    End If
   End If
  Next
  ' Once the box lies wholly left of le or right of re, the wheel has rolled off its surface.
  If mr.Right <= le OrElse mr.Left >= re Then
   falling = True
  End If
  If falling = True Then
   ' Moves by the current speed plus half the acceleration, then adds the acceleration. For
   ' example, fallspeed 0 and Accel.Y 1 give a drop of 0.5 and a new fallspeed of 1.
   mr.Offset(0, fallspeed + Accel.Y / 2)
   fallspeed = fallspeed + Accel.Y
   If fallspeed >= 40 Then
    fallspeed = 40
   End If
   Dim ri As RectangleF
   For Each ri In Q.Platforms
    ' Platforms only catch a wheel whose bottom crossed their top during this step. For example,
    ' with Accel.Y = 1, fallspeed 5 and bottom 104 over a top of 100, the test gives 104 - 5 - 1.5
    ' = 97.5, which is at most 100, so the wheel lands and is lifted by 4.
    If mr.Bottom >= ri.Top AndAlso mr.Bottom - fallspeed - grav <= ri.Top Then 'If it falls through the Platform, check for it
     ' The wheel must also overlap the platform horizontally.
     If mr.Left < ri.Right AndAlso mr.Right > ri.Left Then
      falling = False
      fallspeed = 0
      ' Taking over the platform's span makes the edge check above follow this surface.
      le = ri.Left
      re = ri.Right
      mr.Offset(0, ri.Top - mr.Bottom) 'Put it on the platform
     End If
    End If
   Next
   ' Solids catch on any overlap, with no crossing test, and the wheel is snapped onto their top
   ' whichever side it touched.
   For Each r1 In Q.Walls
    If mr.IntersectsWith(r1) Then
     falling = False
     fallspeed = 0
     le = r1.Left
     re = r1.Right
     mr.Offset(0, r1.Top - mr.Bottom)
    End If
   Next
   For Each r1 In Q.Extrawalls
    If mr.IntersectsWith(r1) Then
     falling = False
     fallspeed = 0
     le = r1.Left
     re = r1.Right
     mr.Offset(0, r1.Top - mr.Bottom)
    End If
   Next
   For Each r1 In Q.EyeBeams
    If mr.IntersectsWith(r1) Then
     falling = False
     fallspeed = 0
     le = r1.Left
     re = r1.Right
     mr.Offset(0, r1.Top - mr.Bottom)
    End If
   Next
   For Each r1 In Q.CrossStays
    If mr.IntersectsWith(r1) Then
     falling = False
     fallspeed = 0
     le = r1.Left
     re = r1.Right
     mr.Offset(0, r1.Top - mr.Bottom)
    End If
   Next
   For Each r1 In Q.Groundwalls
    If mr.IntersectsWith(r1) Then
     falling = False
     fallspeed = 0
     le = r1.Left
     re = r1.Right
     mr.Offset(0, r1.Top - mr.Bottom)
    End If
   Next
   For Each r1 In Q.Crates
    If mr.IntersectsWith(r1) Then
     falling = False
     fallspeed = 0
     le = r1.Left
     re = r1.Right
     mr.Offset(0, r1.Top - mr.Bottom)
    End If
   Next
   For Each r1 In Q.Glasses
    If mr.IntersectsWith(r1) Then
     falling = False
     fallspeed = 0
     le = r1.Left
     re = r1.Right
     mr.Offset(0, r1.Top - mr.Bottom)
    End If
   Next
  End If
  ' The animation counter wraps at NUMFRAMES.
  internalcounter = internalcounter + 1
  If internalcounter >= NUMFRAMES Then
   internalcounter = 0
  End If
  ' Timeout is counted down here, and Flying is cleared when it reaches 0.
  Timeout = Timeout - 1
  If Timeout <= 0 Then
   Flying = False
  End If
  Veloc.X = Veloc.X + Accel.X
  ' Copying mr into Loc keeps the base position equal to the box that moved.
  Loc.X = mr.X
  Loc.Y = mr.Y
 End Sub 'Move
 Public Overrides ReadOnly Property Height() As Single
  Get
   Return MYHEIGHT
  End Get
 End Property
 Public Overrides ReadOnly Property Width() As Single
  Get
   Return MYWIDTH
  End Get
 End Property 'Width
End Class
''' <summary>
''' Lets the base Move advance Loc, then tests the centre point against solids, conveyors, moving
''' walls, gates and switches. On a hit it steps back and rebounds weakly under gravity.
''' </summary>
Public Class StoneBullet
 Inherits Bullet
 Private crashed As Boolean
 Private mr As RectangleF
 Const MYWIDTH As Single = 12
 Const HALFWIDTH As Single = 6
 Const MYHEIGHT As Single = 12
 Const HALFHEIGHT As Single = 6
 Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Vxo As Single, ByVal Vyo As Single, _
         ByVal Axo As Single, ByVal Ayo As Single, ByVal Timeout As Integer)
  MyBase.New(Xo, Yo, Vxo, Vyo, Axo, Ayo, Timeout)
 End Sub
 Public Overrides Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite)
  MyBase.Move(R, Q)
  ' mr is a 12x12 box centred on Loc.
  mr.X = Loc.X - HALFWIDTH
  mr.Y = Loc.Y - HALFHEIGHT
  mr.Width = MYWIDTH
  mr.Height = MYHEIGHT
  Dim r1 As RectangleF
  For Each r1 In Q.Walls
   ' Only the centre point is tested, so the box can overlap a solid before a crash registers.
   If r1.Contains(Loc) Then
    crashed = True
   End If
  Next
  For Each r1 In Q.Extrawalls
   If r1.Contains(Loc) Then
    crashed = True
   End If
  Next
  For Each r1 In Q.Groundwalls
   If r1.Contains(Loc) Then
    crashed = True
   End If
  Next
  For Each r1 In Q.EyeBeams
   If r1.Contains(Loc) Then
    crashed = True
   End If
  Next
  For Each r1 In Q.CrossStays
   If r1.Contains(Loc) Then
    crashed = True
   End If
  Next
  For Each r1 In Q.Crates
   If r1.Contains(Loc) Then
    crashed = True
   End If
  Next
  Dim d As DataBlock
  For Each d In Q.Conveyors
   If d.Loc.Contains(Loc) Then
    crashed = True
   End If
  Next
  Dim m As IWallmove
  For Each m In Q.Mobilewalls
   If m.Loc.Contains(Loc) Then
    crashed = True
   End If
  Next
  Dim o As OpenerSwitch
  For Each o In Q.RTDs
   ' A hit on either the gate or its switch counts as a crash.
   If o.Gate.Contains(Loc) Then
    crashed = True
   ElseIf o.Switch.Contains(Loc) Then
    crashed = True
   End If
  Next
  For Each o In Q.Pneumos
   If o.Gate.Contains(Loc) Then
    crashed = True
   ElseIf o.Switch.Contains(Loc) Then
    crashed = True
   End If
  Next
  If crashed Then
   ' Rewinds by two velocity steps, reverses at a quarter of the speed and turns on downward
   ' acceleration. For example, Loc (200,50) with Veloc (8,0) becomes Loc (184,50) with Veloc
   ' (-2,0) and Accel.Y 0.5.
   Loc.X = Loc.X - (2 * Veloc.X)
   Loc.Y = Loc.Y - (2 * Veloc.Y)
   Veloc.X = -Veloc.X / 4
   Veloc.Y = -Veloc.Y / 4
   Accel.Y = 0.5
   ' Recentres mr on the rewound Loc.
   mr.X = Loc.X - HALFWIDTH
   mr.Y = Loc.Y - HALFHEIGHT
   ' The flag is cleared so the next step tests again from scratch.
   crashed = False
  End If
 End Sub
 Public Overrides Function IntersectsWith(ByVal R As RectangleF) As Boolean
  Return mr.IntersectsWith(R)
 End Function
 Public Overrides ReadOnly Property ID() As Integer
  Get
   Return 78
  End Get
 End Property
 Public Overrides Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer)
  ' A quad from (-1,-1) to (1,1) mapped to the whole texture.
  vs(CI) = New CustomVertex.PositionColoredTextured(-1, -1, 0, Color.White.ToArgb, 0, 0)
  vs(CI + 1) = New CustomVertex.PositionColoredTextured(-1, 1, 0, Color.White.ToArgb, 0, 1)
  vs(CI + 2) = New CustomVertex.PositionColoredTextured(1, -1, 0, Color.White.ToArgb, 1, 0)
  vs(CI + 3) = New CustomVertex.PositionColoredTextured(1, 1, 0, Color.White.ToArgb, 1, 1)
 End Sub
End Class
''' <summary>
''' Same crash-and-rebound logic as StoneBullet, on the SelfBullet base.
''' </summary>
Public Class SelfStoneBullet
 Inherits SelfBullet
 Private crashed As Boolean
 Private mr As RectangleF
 Const MYWIDTH As Single = 12
 Const HALFWIDTH As Single = 6
 Const MYHEIGHT As Single = 12
 Const HALFHEIGHT As Single = 6
 Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Vxo As Single, ByVal Vyo As Single, _
         ByVal Axo As Single, ByVal Ayo As Single, ByVal Timeout As Integer)
  MyBase.New(Xo, Yo, Vxo, Vyo, Axo, Ayo, Timeout)
 End Sub
 Public Overrides Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite)
  MyBase.Move(R, Q)
  mr.X = Loc.X - HALFWIDTH
  mr.Y = Loc.Y - HALFHEIGHT
  ' Checked after the base Move, so the shot stops flying once Timeout is 0 or less.
  If Timeout <= 0 Then
   Flying = False
  End If
  Dim r1 As RectangleF
  For Each r1 In Q.Walls
   If r1.Contains(Loc) Then
    crashed = True
   End If
  Next
  For Each r1 In Q.Extrawalls
   If r1.Contains(Loc) Then
    crashed = True
   End If
  Next
  For Each r1 In Q.Groundwalls
   If r1.Contains(Loc) Then
    crashed = True
   End If
  Next
  For Each r1 In Q.EyeBeams
   If r1.Contains(Loc) Then
    crashed = True
   End If
  Next
  For Each r1 In Q.CrossStays
   If r1.Contains(Loc) Then
    crashed = True
   End If
  Next
  For Each r1 In Q.Crates
   If r1.Contains(Loc) Then
    crashed = True
   End If
  Next
  Dim d As DataBlock
  For Each d In Q.Conveyors
   If d.Loc.Contains(Loc) Then
    crashed = True
   End If
  Next
  Dim m As IWallmove
  For Each m In Q.Mobilewalls
   If m.Loc.Contains(Loc) Then
    crashed = True
   End If
  Next
  Dim o As OpenerSwitch
  For Each o In Q.RTDs
   If o.Gate.Contains(Loc) Then
    crashed = True
   ElseIf o.Switch.Contains(Loc) Then
    crashed = True
   End If
  Next
  For Each o In Q.Pneumos
   If o.Gate.Contains(Loc) Then
    crashed = True
   ElseIf o.Switch.Contains(Loc) Then
    crashed = True
   End If
  Next
  If crashed Then
   Loc.X = Loc.X - (2 * Veloc.X)
   Loc.Y = Loc.Y - (2 * Veloc.Y)
   Veloc.X = -Veloc.X / 4
   Veloc.Y = -Veloc.Y / 4
   Accel.Y = 0.5
   mr.X = Loc.X - HALFWIDTH
   mr.Y = Loc.Y - HALFHEIGHT
   crashed = False
  End If
 End Sub
 Public Overrides Function IntersectsWith(ByVal R As RectangleF) As Boolean
  Return mr.IntersectsWith(R)
 End Function
 Public Overrides ReadOnly Property ID() As Integer
  Get
   ' Shares ID 78 with StoneBullet.
   Return 78
  End Get
 End Property 'Self ID
 Public Overrides Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer)
  vs(CI) = New CustomVertex.PositionColoredTextured(-1, -1, 0, Color.White.ToArgb, 0, 0)
  vs(CI + 1) = New CustomVertex.PositionColoredTextured(-1, 1, 0, Color.White.ToArgb, 0, 1)
  vs(CI + 2) = New CustomVertex.PositionColoredTextured(1, -1, 0, Color.White.ToArgb, 1, 0)
  vs(CI + 3) = New CustomVertex.PositionColoredTextured(1, 1, 0, Color.White.ToArgb, 1, 1)
 End Sub
End Class
''' <summary>
''' A 64x16 hazard that slides by velx each Move and reports Dead after TimeOut steps.
''' </summary>
Public Class Maser
 Implements IMonster
 Private mr As RectangleF
 Private velx As Single
 Private timeleft As Integer
 Const MYWIDTH As Single = 64
 Const MYHEIGHT As Single = 16
 Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Vx As Single, ByVal TimeOut As Integer)
  mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
  velx = Vx
  timeleft = TimeOut
 End Sub 'New
 Public Function Dead() As Boolean Implements IMonster.Dead
  ' A TimeOut of 0 or less makes it dead before its first Move.
  Return timeleft <= 0
 End Function 'Dead
 Public Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
  vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0, 0)
  vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, Color.White.ToArgb, 0, 1)
  vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, Color.White.ToArgb, 1, 0)
  vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, Color.White.ToArgb, 1, 1)
 End Sub 'Draw
 ''' <summary>
 ''' Ignores every shot type and speed, so hits never affect it.
 ''' </summary>
 Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
  Return False
 End Function 'Harm
 Public ReadOnly Property Height() As Single Implements IMonster.Height
  Get
   Return MYHEIGHT
  End Get
 End Property 'Height
 Public ReadOnly Property ID() As Integer Implements IMonster.ID
  Get
   Return 81
  End Get
 End Property 'ID
 Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
  Return mr.IntersectsWith(R)
 End Function 'IntersectsWith
 Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
  ' Moves only horizontally, and the time is spent on every call whatever R and Q hold.
  mr.Offset(velx, 0)
  timeleft = timeleft - 1
 End Sub 'Move
 Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
  Get
   ' The top-left corner of mr, with z at 0.
   Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
  End Get
 End Property 'Position
 Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
  Get
   Return mr
  End Get
 End Property 'Rect
 Public ReadOnly Property Width() As Single Implements IMonster.Width
  Get
   Return MYWIDTH
  End Get
 End Property 'Width
End Class
''' <summary>
''' Keeps all movement and drawing from Bullet and only sets ID 93.
''' </summary>
Public Class Plasma
 Inherits Bullet
 Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Vxo As Single, ByVal Vyo As Single, _
   ByVal Axo As Single, ByVal Ayo As Single, ByVal Timeout As Integer)
  MyBase.new(Xo, Yo, Vxo, Vyo, Axo, Ayo, Timeout)
 End Sub
 Public Overrides ReadOnly Property ID() As Integer
  Get
   Return 93
  End Get
 End Property
End Class
''' <summary>
''' Keeps all movement and drawing from SelfBullet and uses the same ID 93 as Plasma.
''' </summary>
Public Class SelfPlasma
 Inherits SelfBullet
 Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Vxo As Single, ByVal Vyo As Single, _
   ByVal Axo As Single, ByVal Ayo As Single, ByVal Timeout As Integer)
  MyBase.new(Xo, Yo, Vxo, Vyo, Axo, Ayo, Timeout)
 End Sub
 Public Overrides ReadOnly Property ID() As Integer
  Get
   Return 93
  End Get
 End Property
End Class
End Namespace
