' Defines the level's value-type elements: floaters, boards and data blocks that only hold values,
' walls that move each tick through the shared IWallmove members, a switch whose stored value sets
' a gate's height, and a result record that carries a rectangle or a trapezoid. Each moving wall
' keeps a rectangle, a per-tick velocity (cx, cy) and a bounding rectangle. A caller advances a
' wall through MoveWall, or through MoveHorizontal and MoveVertical. The walls' Offset shifts both
' rectangle and bound, so the pattern travels with the level. Because these are Structures, a copy
' read from a collection or property must be written back after moving, or the change is lost.
Namespace Project3
''''''''''''''''''''''''''''''''''''''''''''
'''NON-COLLIDABLE, NON-MOVEMENT TEMPLATES'''
''''''''''''''''''''''''''''''''''''''''''''

'A LevFloater moves in a sinusoidal pattern between two points.
'
'Important: for FunctionHorizontal/Vertical, Even functions are 0-centered cosines, Odd functions
'are 0-centered sines. If you do not want one particular dimension to move (even if its other
'Frequency is paired with a dimension that moves), give that dimension an EVEN PeriodicDesignation.
'Even Period: 1=Constant, 2=Linear
'Odd Period: 3=HalfCircle, 4=Full Circle
Public Structure LevFloater
 Private rect As RectangleF
 Private horizfxn As PeriodicDesignation
 Private vertfxn As PeriodicDesignation
 Private xrspeed As Integer
 Private yrspeed As Integer
 Private xfreq As Integer
 Private yfreq As Integer
 ''' <summary>
 ''' Stores every argument as given, with no range checks, so a zero frequency or speed is kept as
 ''' zero.
 ''' </summary>
 Sub New(ByVal R As RectangleF, ByVal RadispdX As Integer, ByVal RadispdY As Integer, ByVal FreqX As Integer, ByVal FreqY As Integer, ByVal HFxn As PeriodicDesignation, ByVal VFxn As PeriodicDesignation)
  horizfxn = HFxn
  rect = R
  vertfxn = VFxn
  xfreq = FreqX
  xrspeed = RadispdX
  yfreq = FreqY
  yrspeed = RadispdY
 End Sub
 ''' <summary>
 ''' Only the rectangle shifts; frequencies, speeds and periodic designations stay as they are.
 ''' </summary>
 Public Sub Offset(ByVal dX As Single, ByVal dY As Single)
  rect.Offset(dX, dY)
 End Sub
 Public Property Loc() As RectangleF
  Get
   Return rect
  End Get
  Set(ByVal Value As RectangleF)
   rect = Value
  End Set
 End Property
 Public Property FunctionHorizontal() As PeriodicDesignation
  Get
   Return horizfxn
  End Get
  Set(ByVal Value As PeriodicDesignation)
   horizfxn = Value
  End Set
 End Property
 Public Property FunctionVertical() As PeriodicDesignation
  Get
   Return vertfxn
  End Get
  Set(ByVal Value As PeriodicDesignation)
   vertfxn = Value
  End Set
 End Property
 Public Property RadispeedX() As Integer
  Get
   Return xrspeed
  End Get
  Set(ByVal Value As Integer)
   xrspeed = Value
  End Set
 End Property
 Public Property RadispeedY() As Integer
  Get
   Return yrspeed
  End Get
  Set(ByVal Value As Integer)
   yrspeed = Value
  End Set
 End Property
 Public Property FrequencyX() As Integer
  Get
   Return xfreq
  End Get
  Set(ByVal Value As Integer)
   xfreq = Value
  End Set
 End Property
 Public Property FrequencyY() As Integer
  Get
   Return yfreq
  End Get
  Set(ByVal Value As Integer)
   yfreq = Value
  End Set
 End Property
End Structure

'Projectile Board.
'When the Player collides on the "Top" of the board's rect, it rebounds with an upward velocity
'of ReboundVeloc.
Public Structure JumpingBoard
 Public Loc As RectangleF
 Public ReboundVeloc As Integer
 ''' <summary>
 ''' The integer arguments widen to Single, so the board starts on whole-pixel coordinates.
 ''' </summary>
 Sub New(ByVal X As Integer, ByVal Y As Integer, ByVal W As Integer, ByVal H As Integer, ByVal Rebound As Integer)
  Loc = New RectangleF(X, Y, W, H)
  ReboundVeloc = Rebound
 End Sub
End Structure

'Ehh. ASCII-Numerical Data Blocks that give information to the player.
Public Structure DataBlock
 Public Loc As RectangleF
 Public Data As Single
 ''' <summary>
 ''' Takes edges rather than a size, so L=10, R=30 gives a width of 20; if R is less than L, the
 ''' width is negative.
 ''' </summary>
 Sub New(ByVal L As Single, ByVal T As Single, ByVal R As Single, ByVal B As Single, ByVal Info As Single)
  Loc = RectangleF.FromLTRB(L, T, R, B)
  Data = Info
 End Sub
End Structure

'''''''''''''''''''''''''''''
'''MOVING OBSTACLE STRUCTS'''
'''''''''''''''''''''''''''''

'A MovingWall moves with a constant Velocity(x and y). Intended for more specific movement patterns.
Public Structure MovingWall
 Implements IWallmove
 Private rect As RectangleF
 Private cx As Single
 Private cy As Single
 ''' <summary>
 ''' Box that the wall's rectangle must stay inside; crossing one of its edges flips the matching
 ''' velocity component.
 ''' </summary>
 Private bound As RectangleF
 Public Property Loc() As RectangleF Implements IWallmove.Loc
  Get
   Loc = rect
  End Get
  Set(ByVal Value As RectangleF)
   rect = Value
  End Set
 End Property
 Public Property dX() As Single Implements IWallmove.dX
  Get
   dX = cx
  End Get
  Set(ByVal Value As Single)
   cx = Value
  End Set
 End Property
 Public Property dY() As Single Implements IWallmove.dY
  Get
   dY = cy
  End Get
  Set(ByVal Value As Single)
   cy = Value
  End Set
 End Property
 Public Property Boundary() As RectangleF Implements IWallmove.Boundary
  Get
   Boundary = bound
  End Get
  Set(ByVal Value As RectangleF)
   bound = Value
  End Set
 End Property
 ''' <summary>
 ''' Speeds arrive as Integers, so a wall starts with whole-pixel steps; the dX and dY setters can
 ''' later set fractional speeds.
 ''' </summary>
 Sub New(ByVal R As RectangleF, ByVal dX As Integer, ByVal dY As Integer, ByVal Boundary As RectangleF)
  rect = R
  cx = dX
  cy = dY
  bound = Boundary
 End Sub
 ''' <summary>
 ''' Moves the rectangle and the bound together, so the bounce range scrolls with the wall instead
 ''' of staying fixed.
 ''' </summary>
 Sub Offset(ByVal dX As Integer, ByVal dY As Integer) Implements IWallmove.Offset
  rect.Offset(dX, dY)
  bound.Offset(dX, dY)
 End Sub
 ''' <summary>
 ''' Moves first and checks afterwards, so the wall can overshoot the bound by up to one step before
 ''' it turns. The tests are strict: with bound.Right=100, a wall whose Right lands exactly on 100
 ''' keeps going one more tick.
 ''' </summary>
 Sub MoveWall() Implements IWallmove.MoveWall
  rect.Offset(cx, cy)
  If rect.Right > bound.Right OrElse rect.Left < bound.Left Then cx = -cx
  If rect.Bottom > bound.Bottom OrElse rect.Top < bound.Top Then cy = -cy
 End Sub
 ''' <summary>
 ''' Uses &gt;= where MoveWall uses &gt;, so touching an edge is enough to reverse cx here.
 ''' </summary>
 Sub MoveHorizontal() Implements IWallmove.MoveHorizontal
  rect.Offset(cx, 0)
  If rect.Right >= bound.Right OrElse rect.Left <= bound.Left Then cx = -cx
 End Sub
 Sub MoveVertical() Implements IWallmove.MoveVertical
  rect.Offset(0, cy)
  If rect.Bottom >= bound.Bottom OrElse rect.Top <= bound.Top Then cy = -cy
 End Sub
End Structure

'A MovingWallBoxCW moves with a constant speed, but moves clockwise around its Bounding Rectangle.
Public Structure MovingWallBoxCW
 Implements IWallmove
 Private rect As RectangleF
 Private cx As Single
 Private cy As Single
 ''' <summary>
 ''' In steady motion only one of cx and cy is nonzero, so each tick only one of MoveHorizontal and
 ''' MoveVertical actually moves the wall; a caller should run both every tick.
 ''' </summary>
 Private bound As RectangleF
 Public Property Loc() As RectangleF Implements IWallmove.Loc
  Get
   Return rect
  End Get
  Set(ByVal Value As RectangleF)
   rect = Value
  End Set
 End Property
 Public Property dX() As Single Implements IWallmove.dX
  Get
   Return cx
  End Get
  Set(ByVal Value As Single)
   cx = Value
  End Set
 End Property
 Public Property dY() As Single Implements IWallmove.dY
  Get
   Return cy
  End Get
  Set(ByVal Value As Single)
   cy = Value
  End Set
 End Property
 Public Property Boundary() As RectangleF Implements IWallmove.Boundary
  Get
   Return bound
  End Get
  Set(ByVal Value As RectangleF)
   bound = Value
  End Set
 End Property
 Sub New(ByVal R As RectangleF, ByVal dX As Integer, ByVal dY As Integer, ByVal Boundary As RectangleF)
  rect = R
  cx = dX
  cy = dY
  bound = Boundary
 End Sub
 Sub Offset(ByVal dX As Integer, ByVal dY As Integer) Implements IWallmove.Offset
  rect.Offset(dX, dY)
  bound.Offset(dX, dY)
 End Sub
 ''' <summary>
 ''' Empty, so this wall moves only through MoveHorizontal and MoveVertical.
 ''' </summary>
 Sub MoveWall() Implements IWallmove.MoveWall
 End Sub
 ''' <summary>
 ''' On reaching a side, the horizontal speed turns into vertical speed with the same sign. Moving
 ''' right at cx=3 and hitting the right edge gives cy=3, which is downward in screen coordinates;
 ''' moving left turns to up. That makes the path clockwise.
 ''' </summary>
 Sub MoveHorizontal() Implements IWallmove.MoveHorizontal
  If cx = 0 Then Exit Sub
  rect.Offset(cx, 0)
  If rect.Right >= bound.Right OrElse rect.Left <= bound.Left Then
   cy = cx
   cx = 0
  End If
 End Sub
 ''' <summary>
 ''' On reaching the top or bottom, cx becomes -cy. Moving down at 3 and hitting the bottom gives
 ''' cx=-3, so the wall heads left, which continues the clockwise path.
 ''' </summary>
 Sub MoveVertical() Implements IWallmove.MoveVertical
  If cy = 0 Then Exit Sub
  rect.Offset(0, cy)
  If rect.Bottom >= bound.Bottom OrElse rect.Top <= bound.Top Then
   cx = -cy
   cy = 0
  End If
 End Sub
End Structure

'A MovingWallBoxCCW moves with a constant speed, but moves counter-clockwise around its Bounding Rectangle.
Public Structure MovingWallBoxCCW
 Implements IWallmove
 Private rect As RectangleF
 Private cx As Single
 Private cy As Single
 Private bound As RectangleF
 Public Property Loc() As RectangleF Implements IWallmove.Loc
  Get
   Return rect
  End Get
  Set(ByVal Value As RectangleF)
   rect = Value
  End Set
 End Property
 Public Property dX() As Single Implements IWallmove.dX
  Get
   Return cx
  End Get
  Set(ByVal Value As Single)
   cx = Value
  End Set
 End Property
 Public Property dY() As Single Implements IWallmove.dY
  Get
   Return cy
  End Get
  Set(ByVal Value As Single)
   cy = Value
  End Set
 End Property
 Public Property Boundary() As RectangleF Implements IWallmove.Boundary
  Get
   Return bound
  End Get
  Set(ByVal Value As RectangleF)
   bound = Value
  End Set
 End Property
 Sub New(ByVal R As RectangleF, ByVal dX As Integer, ByVal dY As Integer, ByVal Boundary As RectangleF)
  rect = R
  cx = dX
  cy = dY
  bound = Boundary
 End Sub
 Sub Offset(ByVal dX As Integer, ByVal dY As Integer) Implements IWallmove.Offset
  rect.Offset(dX, dY)
  bound.Offset(dX, dY)
 End Sub
 Sub MoveWall() Implements IWallmove.MoveWall
 End Sub
 ''' <summary>
 ''' Negates the speed on the turn. Moving right at cx=3 and hitting the right edge gives cy=-3,
 ''' which is upward, so the wall goes counter-clockwise on screen.
 ''' </summary>
 Sub MoveHorizontal() Implements IWallmove.MoveHorizontal
  If cx = 0 Then Exit Sub
  rect.Offset(cx, 0)
  If rect.Right >= bound.Right OrElse rect.Left <= bound.Left Then
   cy = -cx
   cx = 0
  End If
 End Sub
 ''' <summary>
 ''' Copies the speed without negating it. Moving up at cy=-3 and hitting the top gives cx=-3, so
 ''' the wall heads left.
 ''' </summary>
 Sub MoveVertical() Implements IWallmove.MoveVertical
  If cy = 0 Then Exit Sub
  rect.Offset(0, cy)
  If rect.Bottom >= bound.Bottom OrElse rect.Top <= bound.Top Then
   cx = cy
   cy = 0
  End If
 End Sub
End Structure

'A MovingWallCirc moves in a circular path within its Bounding Rectangle.
'It moves clockwise based on its Angle. The distance between Bound and Loc gives Radius.
'Angle is what part of a circle the structure is at in its movement. MovingWallCirc takes a "Period"
'which is how many time units it takes to go around a circle; a period of 0 is treated as 1.
' Also there is a Pi
Public Structure MovingWallCirc
 Implements IWallmove
 Private rect As RectangleF
 Private cx As Single
 Private cy As Single
 ''' <summary>
 ''' Holds the position for the next tick; only its X and Y are used, and cx and cy are the
 ''' difference between it and rect.
 ''' </summary>
 Private nextrect As RectangleF
 Private peri As Integer
 Private bound As RectangleF
 Private T As Integer
 'Time: one unit = one tick of moving
 Private ang As Single
 ''' <summary>
 ''' Radians advanced per tick, 2*Pi divided by the period. A negative period makes this negative
 ''' and runs the circle the other way.
 ''' </summary>
 Private angfreq As Single
 Public Const Pi As Single = 3.1415927F
 Public Property Loc() As RectangleF Implements IWallmove.Loc
  Get
   Return rect
  End Get
  Set(ByVal Value As RectangleF)
   rect = Value
  End Set
 End Property
 Public Property dX() As Single Implements IWallmove.dX
  Get
   Return cx
  End Get
  Set(ByVal Value As Single)
   cx = Value
  End Set
 End Property
 Public Property dY() As Single Implements IWallmove.dY
  Get
   Return cy
  End Get
  Set(ByVal Value As Single)
   cy = Value
  End Set
 End Property
 ''' <summary>
 ''' Setting a period restarts the circle at angle 0 and recomputes position and velocity
 ''' immediately; 0 is replaced by 1.
 ''' </summary>
 Public Property Period() As Integer
  Get
   Period = peri
  End Get
  Set(ByVal Value As Integer)
   peri = Value
   If peri = 0 Then peri = 1
   angfreq = (2 * Pi) / peri
   ang = 0
   UpdatePosVel()
  End Set
 End Property
 ''' <summary>
 ''' Uses only the bound's width. The vertical position formulas also use bound.Width, so the
 ''' bound's height has no effect on the path.
 ''' </summary>
 Public ReadOnly Property Radius() As Single
  Get
   Radius = (bound.Width - rect.Width) / 2
  End Get
 End Property
 ''' <summary>
 ''' Changing the angle does not reposition the wall; rect and nextrect stay put until the next move
 ''' or until Period is set.
 ''' </summary>
 Public Property Angle() As Single
  Get
   Angle = ang
  End Get
  Set(ByVal Value As Single)
   ang = Value
  End Set
 End Property
 Public Property Boundary() As RectangleF Implements IWallmove.Boundary
  Get
   Return bound
  End Get
  Set(ByVal Value As RectangleF)
   bound = Value
  End Set
 End Property
 ''' <summary>
 ''' Normalises a zero period to 1, computes the step, then places the wall at the given angle
 ''' through UpdatePosVel, which overwrites rect's X and Y.
 ''' </summary>
 Sub New(ByVal R As RectangleF, ByVal Period As Integer, ByVal Angle As Single, ByVal Boundary As RectangleF)
  rect = R
  cx = dX
  cy = dY
  peri = Period
  ang = Angle
  bound = Boundary
  If peri = 0 Then peri = 1
  angfreq = (2 * Pi) / peri
  UpdatePosVel()
 End Sub
 Sub Offset(ByVal dX As Integer, ByVal dY As Integer) Implements IWallmove.Offset
  rect.Offset(dX, dY)
  bound.Offset(dX, dY)
 End Sub
 Sub MoveWall() Implements IWallmove.MoveWall
 End Sub
 ''' <summary>
 ''' Only this method advances ang, so it must run before MoveVertical each tick or the vertical
 ''' step reuses the old angle. The wall first jumps to the stored next X, then the following X is
 ''' computed one step ahead.
 ''' </summary>
 Sub MoveHorizontal() Implements IWallmove.MoveHorizontal
  'nextvel = new position - old position; rect = next rect; nextrect = new rect
  ang += angfreq
  rect.X = nextrect.X
  ' Convert.ToInt32 rounds to a whole pixel, so the X positions range from bound.Left to
  ' bound.Left + bound.Width - rect.Width.
  nextrect.X = Convert.ToInt32(bound.Left + ((bound.Width - rect.Width) * (1 + Math.Cos(ang + angfreq))) / 2)
  cx = nextrect.X - rect.X
 End Sub
 ''' <summary>
 ''' Mirrors MoveHorizontal with Sin, and uses the angle that MoveHorizontal has already advanced
 ''' this tick.
 ''' </summary>
 Sub MoveVertical() Implements IWallmove.MoveVertical
  rect.Y = nextrect.Y
  nextrect.Y = Convert.ToInt32(bound.Top + ((bound.Width - rect.Width) * (1 + Math.Sin(ang + angfreq))) / 2)
  cy = nextrect.Y - rect.Y
 End Sub
 'Updates velocity and position values in accordance with angle. (Angle gives absolute position, but velocity
 'requires 2 positions: the current one (rect) and the next one (nextrect).)
 Private Sub UpdatePosVel()
  ' With bound.Left=0, bound.Width=100, rect width 20 and ang=0: X = (80*(1+1))/2 = 80. With
  ' period 4 (a step of Pi/2), the next X is 40, so cx=-40 and cy=40, which starts the motion
  ' toward the bottom.
  rect.X = Convert.ToInt32(bound.Left + ((bound.Width - rect.Width) * (1 + Math.Cos(ang))) / 2)
  rect.Y = Convert.ToInt32(bound.Top + ((bound.Width - rect.Width) * (1 + Math.Sin(ang))) / 2)
  nextrect.X = Convert.ToInt32(bound.Left + ((bound.Width - rect.Width) * (1 + Math.Cos(ang + angfreq))) / 2)
  nextrect.Y = Convert.ToInt32(bound.Top + ((bound.Width - rect.Width) * (1 + Math.Sin(ang + angfreq))) / 2)
  cx = nextrect.X - rect.X
  cy = nextrect.Y - rect.Y
 End Sub
 Private Sub ToNextPosVel()
 End Sub
End Structure

'A Piston is a moving wall which moves down at a constant speed, then quickly moves up to its initial place.
Public Structure Piston
 Implements IWallmove
 Private rect As RectangleF
 Private cx As Single
 Private cy As Single
 Private bound As RectangleF
 ''' <summary>
 ''' True while the piston is returning to the top; False while it descends at downspeed.
 ''' </summary>
 Private up As Boolean
 Private downspeed As Integer
 Public Property Loc() As RectangleF Implements IWallmove.Loc
  Get
   Return rect
  End Get
  Set(ByVal Value As RectangleF)
   rect = Value
  End Set
 End Property
 Public Property dX() As Single Implements IWallmove.dX
  Get
   Return cx
  End Get
  Set(ByVal Value As Single)
   cx = Value
  End Set
 End Property
 Public Property dY() As Single Implements IWallmove.dY
  Get
   Return cy
  End Get
  Set(ByVal Value As Single)
   cy = Value
  End Set
 End Property
 ''' <summary>
 ''' Assigning a speed also restarts the descent at that speed, even in the middle of a rise.
 ''' </summary>
 Public Property DownSpd() As Integer
  Get
   DownSpd = downspeed
  End Get
  Set(ByVal Value As Integer)
   downspeed = Value
   cy = downspeed
   up = False
  End Set
 End Property
 Public Property Boundary() As RectangleF Implements IWallmove.Boundary
  Get
   Boundary = bound
  End Get
  Set(ByVal Value As RectangleF)
   bound = Value
  End Set
 End Property
 Sub New(ByVal R As RectangleF, ByVal Downspd As Integer, ByVal Boundary As RectangleF)
  rect = R
  downspeed = Downspd
  bound = Boundary
  cy = downspeed
  cx = 0
  up = False
 End Sub
 Sub Offset(ByVal dX As Integer, ByVal dY As Integer) Implements IWallmove.Offset
  rect.Offset(dX, dY)
  bound.Offset(dX, dY)
 End Sub
 ''' <summary>
 ''' Bounces like a MovingWall and ignores the up/down cycle; the piston's own motion lives in
 ''' MoveVertical.
 ''' </summary>
 Sub MoveWall() Implements IWallmove.MoveWall
  rect.Offset(cx, cy)
  If rect.Right > bound.Right OrElse rect.Left < bound.Left Then cx = -cx
  If rect.Bottom > bound.Bottom OrElse rect.Top < bound.Top Then cy = -cy
 End Sub
 Sub MoveHorizontal() Implements IWallmove.MoveHorizontal

 End Sub
 ''' <summary>
 ''' Steps first, then updates the speed. Descending at 4, the tick that reaches the bottom sets
 ''' cy=0. The rise then moves by 0, -1, -2, and so on, speeding up by 1 each tick until the top
 ''' edge is reached, which restores downspeed.
 ''' </summary>
 Sub MoveVertical() Implements IWallmove.MoveVertical
  rect.Offset(0, cy)
  If up Then
   cy -= 1
   If rect.Top <= bound.Top Then
    cy = downspeed
    up = False
   End If
  Else
   If rect.Bottom >= bound.Bottom Then
    up = True
    cy = 0
   End If
  End If
 End Sub
End Structure

''' <summary>
''' A switch value, Data, drives the gate's height. Below OpenAt the gate keeps its full starting
''' height. From OpenAt to OpenAt+100 the height shrinks linearly. Above that range the gate is
''' nearly or fully gone. OpenAbove is stored but not read here.
''' </summary>
Public Structure OpenerSwitch
 Public Switch As RectangleF
 Public Gate As RectangleF
 Public Data As Single
 Public OpenAt As Single
 Public OpenAbove As Boolean
 Private BottomPoint As Single
 Private FullOpenAt As Single
 Public Sub New(ByVal SX As Integer, ByVal SY As Integer, ByVal SW As Integer, ByVal SH As Integer, ByVal GX As Integer, ByVal GY As Integer, ByVal GW As Integer, ByVal GH As Integer, ByVal CritData As Integer, ByVal OpAt As Integer, ByVal WorksAbove As Boolean)
  Switch = New RectangleF(SX, SY, SW, SH)
  Gate = New RectangleF(GX, GY, GW, GH)
  Data = CritData
  OpenAt = OpAt
  OpenAbove = WorksAbove
  ' The gate's height at construction is its fully closed height, which every height calculation
  ' scales from.
  BottomPoint = Gate.Height
  FullOpenAt = OpenAt + 100
 End Sub
 Public Sub Offset(ByVal dx As Integer, ByVal dy As Integer)
  Switch.Offset(dx, dy)
  Gate.Offset(dx, dy)
 End Sub
 ''' <summary>
 ''' Decays only while Data is above 100 and has no lower clamp, so a large X can take Data below
 ''' 100 in one call. When Data ends exactly at FullOpenAt, no branch matches and the gate keeps its
 ''' previous height.
 ''' </summary>
 Public Sub Decay(ByVal X As Single)
  If Data > 100 Then
   Data -= X
   If Data < FullOpenAt AndAlso Data >= OpenAt Then
    'percent open = (fullopenpoint - datapoint)/100
    'current height =  bottompoint * percentopen
    Gate.Height = ((FullOpenAt - Data) * BottomPoint) / 100
   ElseIf Data < OpenAt Then
    Gate.Height = BottomPoint
   ElseIf Data > FullOpenAt Then
    ' Decay collapses the gate to 0 here, while PowerUp and Setting leave it at 1.
    Gate.Height = 0
   End If
  End If
 End Sub
 ''' <summary>
 ''' Raises Data, clamps it at 500, then resizes the gate with the same bands as Decay. It does
 ''' nothing once Data is already at 500 or more.
 ''' </summary>
 Public Sub PowerUp(ByVal X As Single)
  If Data < 500 Then
   Data += X
   If Data > 500 Then Data = 500
   If Data >= OpenAt AndAlso Data < FullOpenAt Then
    'percent open = (fullopenpoint - datapoint)/100
    'current height =  bottompoint * percentopen
    Gate.Height = ((FullOpenAt - Data) * BottomPoint) / 100
   ElseIf Data < OpenAt Then
    Gate.Height = BottomPoint
   ElseIf Data > FullOpenAt Then
    Gate.Height = 1
   End If
  End If
 End Sub
 ''' <summary>
 ''' Assigns X with no clamp, unlike PowerUp. A value equal to FullOpenAt leaves the height
 ''' unchanged.
 ''' </summary>
 Public Sub Setting(ByVal X As Single)
  Data = X
  If Data >= OpenAt AndAlso Data < FullOpenAt Then
   'percent open = (fullopenpoint - datapoint)/100
   'current height =  bottompoint * percentopen
   Gate.Height = ((FullOpenAt - Data) * BottomPoint) / 100
  ElseIf Data < OpenAt Then
   Gate.Height = BottomPoint
  ElseIf Data > FullOpenAt Then
   Gate.Height = 1
  End If
 End Sub
End Structure

Public Structure AutoMessage
 Public MessageID As Integer
 Public X As Integer
 ''' <summary>
 ''' Stores an x coordinate and a message identifier as given.
 ''' </summary>
 Public Sub New(ByVal X As Integer, ByVal ID As Integer)
  Me.X = X
  MessageID = ID
 End Sub
End Structure

''' <summary>
''' Each constructor fills only the fields it takes. The rest keep their defaults: a zero rectangle
''' or Single, and a default StandTrapezoid. So a reader should pick IncValue or TrpValue according
''' to the constructor path behind RetState.
''' </summary>
Public Structure AutoSuiteReturn
 Public RetState As SuiteReturnType
 Public IncValue As RectangleF
 Public TrpValue As StandTrapezoid
 Public Extra As Single
 Public ExtraTwo As Single
 Public Sub New(ByVal S As SuiteReturnType, ByVal Vl As RectangleF)
  RetState = S
  IncValue = Vl
 End Sub
 Public Sub New(ByVal S As SuiteReturnType, ByVal Vl As RectangleF, ByVal Ex As Single)
  RetState = S
  IncValue = Vl
  Extra = Ex
 End Sub
 Public Sub New(ByVal S As SuiteReturnType, ByVal Vl As RectangleF, ByVal Ex As Single, ByVal Ex2 As Single)
  RetState = S
  IncValue = Vl
  Extra = Ex
  ExtraTwo = Ex2
 End Sub
 Public Sub New(ByVal S As SuiteReturnType, ByVal TpVl As StandTrapezoid)
  RetState = S
  TrpValue = TpVl
 End Sub
 Public Sub New(ByVal S As SuiteReturnType, ByVal TpVl As StandTrapezoid, ByVal Ex As Single)
  RetState = S
  TrpValue = TpVl
  Extra = Ex
 End Sub
End Structure
End Namespace
