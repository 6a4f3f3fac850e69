' Defines five walking enemy types that share the IMonster contract and patrol left and right
' between two ends. Move advances one step, Draw writes four vertices of a textured quad, and Harm
' takes a hit and adds sound events to the LevelSuite passed in. Each type keeps its own
' rectangle, hit points and a 32-step counter that Draw turns into one of eight texture columns.
' The texture's top half is used for leftward motion and its bottom half for rightward motion. The
' types differ in how they turn at an end, by sliding to a stop, jumping or turning at once, and
' in what they add to Q.Monsters when hit or killed.
Option Explicit On 

Imports System.Drawing
Namespace Project3
''' <summary>
''' Patrols between two ends, but instead of turning at once it starts sliding when it passes an
''' inner bound. It then loses 0.25 speed per tick until it stops, and only then turns at full
''' speed.
''' </summary>
Public Class IcyStep : Implements IMonster
    Private mr As RectangleF
    ''' <summary>
    ''' Animation tick kept in 0 to NUMFRAMES-1. Draw groups every four ticks into one of eight
    ''' texture columns.
    ''' </summary>
    Private internalcounter As Integer
    Private goingleft As Boolean
    ''' <summary>
    ''' True from the tick the sprite crosses its inner bound until effspd runs out and it turns.
    ''' </summary>
    Private slipping As Boolean
    ''' <summary>
    ''' le and re are the patrol ends passed in. ls and rs are those ends pulled inward by the slide
    ''' distance, and after construction only ls and rs are read.
    ''' </summary>
    Private le As Single, re As Single, ls As Single, rs As Single
    ''' <summary>
    ''' spd is the cruising speed. effspd is the current per-tick step: it shrinks while slipping
    ''' and is restored to spd on each turn.
    ''' </summary>
    Private spd As Single, effspd As Single
    Private hp As Integer
    Private Const MYWIDTH As Integer = 24
    Private Const MYHEIGHT As Integer = 25
    Private Const NUMFRAMES As Integer = 32

    Public Sub New(ByVal L As Integer, ByVal T As Integer, _
        ByVal LeftEnd As Integer, ByVal RightEnd As Integer, _
        ByVal MovingLeft As Boolean, ByVal Speed As Single, _
        ByVal Pic As Bitmap)

        mr = New RectangleF(L, T, MYWIDTH, MYHEIGHT)
        le = LeftEnd : re = RightEnd
        goingleft = MovingLeft
        spd = Speed : effspd = Speed
        hp = 3
        ' ov is the whole distance covered from the tick that trips slipping until the stop: spd,
        ' then spd-0.25, spd-0.5 and so on down to zero, which sums to spd*(8*spd+2)/4. For Speed
        ' 1 this is 1 + 0.75 + 0.5 + 0.25 = 2.5. The sum is exact only when 4*Speed is a whole
        ' number.
        Dim ov As Single = spd * (8 * spd + 2) / 4
        ' Pulling the trigger points in by ov means that, when 4*Speed is whole, the slide stops
        ' with the edge still short of le or re. The tick that crosses ls overshoots it by less
        ' than spd, and the rest of the slide adds ov - spd.
        ls = le + ov
        rs = re - ov

        ' Starting at NUMFRAMES-1 makes the first Move wrap the counter to 0.
        internalcounter = NUMFRAMES - 1
    End Sub

    ''' <summary>
    ''' Stands the sprite on SourceRect: its bottom edge sits on SourceRect's top, it starts
    ''' LeftOffset in from SourceRect's left side, and it patrols SourceRect's full width.
    ''' </summary>
    Public Sub New(ByVal SourceRect As RectangleF, ByVal LeftOffset As Integer, _
        ByVal MovingLeft As Boolean, ByVal Speed As Single)

        mr = New RectangleF(SourceRect.Left + LeftOffset, SourceRect.Top - MYHEIGHT, _
            MYWIDTH, MYHEIGHT)
        le = SourceRect.Left : re = SourceRect.Right
        goingleft = MovingLeft
        spd = Speed : effspd = Speed
        hp = 3
        Dim ov As Single = spd * (8 * spd + 2) / 4
        ls = le + ov
        rs = re - ov

        internalcounter = NUMFRAMES - 1
    End Sub

    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) _
        Implements IMonster.Move
        ' Speed is reduced before the step, so the first slipping tick already moves at spd-0.25.
        If slipping Then effspd -= 0.25!
        If goingleft Then
            mr.Offset(-effspd, 0)
            ' When effspd has reached zero or below, the step just taken moved nothing or slightly
            ' backward. In that same tick the sprite turns, regains full speed and stops slipping.
            If effspd <= 0 Then
                goingleft = False : effspd = spd : slipping = False
            Else
                ' Crossing ls only starts the slide; the turn waits until effspd runs out.
                If mr.Left < ls Then slipping = True
            End If
        Else
            mr.Offset(effspd, 0)
            If effspd <= 0 Then
                goingleft = True : effspd = spd : slipping = False
            Else
                If mr.Right > rs Then slipping = True
            End If
        End If

        internalcounter += 1
        If internalcounter >= NUMFRAMES Then internalcounter = 0
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return (hp <= 0)
    End Function

    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, _
        ByVal CI As Integer) Implements IMonster.Draw
        ' internalcounter >> 2 maps ticks 0-3 to column 0, ticks 4-7 to column 1, and so on up to
        ' ticks 28-31 for column 7. Multiplying by 1/8 gives the column's left u edge, and each
        ' quad spans 0.125 in u. For counter 13: 13 >> 2 = 3, so u = 0.375.
        Dim u As Single = (internalcounter >> 2) * 1 / 8
        ' Leftward frames take v 0 to 0.5 and rightward frames v 0.5 to 1. The quad spans -1 to 1
        ' around its origin, which matches Position returning the centre. Colour -1 is 0xFFFFFFFF,
        ' opaque white.
        If goingleft Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(-1, -1, 0, -1, u + 0, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(-1, 1, 0, -1, u + 0, 0.5)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(1, -1, 0, -1, u + 0.125, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(1, 1, 0, -1, u + 0.125, 0.5)
        Else
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(-1, -1, 0, -1, u + 0, 0.5)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(-1, 1, 0, -1, u + 0, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(1, -1, 0, -1, u + 0.125, 0.5)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(1, 1, 0, -1, u + 0.125, 1)
        End If
    End Sub

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            ' Integer division gives 12 for both 24 and 25. So this is the exact horizontal centre
            ' but half a unit above the vertical centre.
            Return New Microsoft.DirectX.Vector3(mr.X + MYWIDTH \ 2, _
                mr.Y + MYHEIGHT \ 2, 0)
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            ' Returns the NUMFRAMES constant, 32, so changing the frame count also changes this
            ' ID.
            Return NUMFRAMES
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    ''' <summary>
    ''' Each hit costs one point and queues a ShotHit sound. The result is True whatever BY and ISpd
    ''' are, and the sprite dies after three hits.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        hp -= 1
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True
    End Function
End Class

''' <summary>
''' Patroller that turns as soon as it reaches an end. Each hit speeds it up by one and makes it
''' reverse.
''' </summary>
Public Class SeaStep : Implements IMonster
    Private mr As RectangleF
    Private internalcounter As Integer
    Private goingleft As Boolean
    Private le As Single, re As Single
    Private spd As Single
    Private hp As Integer
    Private Const MYWIDTH As Integer = 24
    Private Const MYHEIGHT As Integer = 25
    Private Const NUMFRAMES As Integer = 32

    Public Sub New(ByVal L As Integer, ByVal T As Integer, _
        ByVal LeftEnd As Integer, ByVal RightEnd As Integer, _
        ByVal MovingLeft As Boolean, ByVal Speed As Single, _
        ByVal Pic As Bitmap)

        mr = New RectangleF(L, T, MYWIDTH, MYHEIGHT)
        le = LeftEnd : re = RightEnd
        goingleft = MovingLeft
        spd = Speed
        hp = 3

        internalcounter = NUMFRAMES - 1
    End Sub

    Public Sub New(ByVal SourceRect As RectangleF, ByVal LeftOffset As Integer, _
        ByVal MovingLeft As Boolean, ByVal Speed As Single)

        mr = New RectangleF(SourceRect.Left + LeftOffset, SourceRect.Top - MYHEIGHT, _
            MYWIDTH, MYHEIGHT)
        le = SourceRect.Left : re = SourceRect.Right
        goingleft = MovingLeft
        spd = Speed
        hp = 3

        internalcounter = NUMFRAMES - 1
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return (hp <= 0)
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, _
        ByVal CI As Integer) Implements IMonster.Draw
        Dim u As Single = (internalcounter >> 2) * 1 / 8
        ' Column and half selection work as in IcyStep, but this quad spans 0 to 2, so its origin
        ' is a corner. That matches Position, which returns mr's top-left.
        If goingleft Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, u + 0, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, u + 0, 0.5)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, u + 0.125, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, u + 0.125, 0.5)
        Else
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, u + 0, 0.5)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, u + 0, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, u + 0.125, 0.5)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, u + 0.125, 1)
        End If
    End Sub

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        ' Speed grows with each hit: three hits take Speed 1 to 4, and the third leaves hp at 0,
        ' so Dead reports True.
        hp -= 1 : spd += 1
        ' The reversal ignores position. If it points the sprite past an end, the next Move takes
        ' one step and the bound test flips it back.
        goingleft = Not goingleft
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
            Return 45
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        If goingleft Then
            mr.Offset(-spd, 0)
            ' The test comes after the step, so the sprite can end up to spd beyond le or re
            ' before turning. Since hits raise spd, this overshoot grows with each hit.
            If mr.Left <= le Then goingleft = False
        Else
            mr.Offset(spd, 0)
            If mr.Right >= re Then goingleft = True
        End If

        internalcounter += 1
        If internalcounter >= NUMFRAMES Then internalcounter = 0
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            ' Top-left corner, unlike IcyStep and SunStep, which report their centre.
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property
End Class

''' <summary>
''' Moves like SeaStep with a fixed speed and four hit points. Each hit also releases a shot.
''' </summary>
Public Class FieryStep : Implements IMonster
    Private mr As RectangleF
    Private internalcounter As Integer
    Private goingleft As Boolean
    Private le As Single, re As Single
    Private spd As Single
    Private hp As Integer
    Private Const MYWIDTH As Integer = 24
    Private Const MYHEIGHT As Integer = 25
    Private Const NUMFRAMES As Integer = 32

    Public Sub New(ByVal L As Integer, ByVal T As Integer, _
        ByVal LeftEnd As Integer, ByVal RightEnd As Integer, _
        ByVal MovingLeft As Boolean, ByVal Speed As Single, _
        ByVal Pic As Bitmap)

        mr = New RectangleF(L, T, MYWIDTH, MYHEIGHT)
        le = LeftEnd : re = RightEnd
        goingleft = MovingLeft
        spd = Speed
        hp = 4

        internalcounter = NUMFRAMES - 1
    End Sub

    Public Sub New(ByVal SourceRect As RectangleF, ByVal LeftOffset As Integer, _
        ByVal MovingLeft As Boolean, ByVal Speed As Single)

        mr = New RectangleF(SourceRect.Left + LeftOffset, SourceRect.Top - MYHEIGHT, _
            MYWIDTH, MYHEIGHT)
        le = SourceRect.Left : re = SourceRect.Right
        goingleft = MovingLeft
        spd = Speed
        hp = 4

        internalcounter = NUMFRAMES - 1
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return (hp <= 0)
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, _
        ByVal CI As Integer) Implements IMonster.Draw
        Dim u As Single = (internalcounter >> 2) * 1 / 8
        If goingleft Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, u + 0, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, u + 0, 0.5)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, u + 0.125, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, u + 0.125, 0.5)
        Else
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, u + 0, 0.5)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, u + 0, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, u + 0.125, 0.5)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, u + 0.125, 1)
        End If
    End Sub

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        hp -= 1
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        ' Every hit, including the fatal one, appends a CustomShot to Q.Monsters, starting 10
        ' units right of mr's left edge at its top. From then on the shot is an entry in the same
        ' list as this monster.
        Q.Monsters.Add(New CustomShot(mr.X + 10, mr.Y, 0, -1, 0, 0, _
             100, 40, New DirectBullet(0, 0, RectangleF.Empty, 2.5, 120)))
        Return True
    End Function

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 53
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        If goingleft Then
            mr.Offset(-spd, 0)
            If mr.Left <= le Then goingleft = False
        Else
            mr.Offset(spd, 0)
            If mr.Right >= re Then goingleft = True
        End If

        internalcounter += 1
        If internalcounter >= NUMFRAMES Then internalcounter = 0
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property
End Class

''' <summary>
''' Patroller that turns at each end and then jumps in place for a fixed number of ticks before
''' walking again. It has two hit points.
''' </summary>
Public Class SteelStep : Implements IMonster
    Private mr As RectangleF
    Private internalcounter As Integer
    Private goingleft As Boolean
    ''' <summary>
    ''' True while a jump runs. In that state internalcounter counts jump ticks instead of animation
    ''' ticks.
    ''' </summary>
    Private intimeout As Boolean
    Private le As Single, re As Single
    ''' <summary>
    ''' vt is the vertical velocity during a jump. oy is the standing top recorded at construction
    ''' and restored when a jump ends.
    ''' </summary>
    Private spd As Single, vt As Single, oy As Single
    Private hp As Integer
    Private Const MYWIDTH As Integer = 24
    Private Const MYHEIGHT As Integer = 25
    Private Const NUMFRAMES As Integer = 32
    Private Const TIMEOUT As Integer = 80
    ''' <summary>
    ''' Y grows downward here (the second constructor stands the sprite at Top - MYHEIGHT), so this
    ''' negative start speed moves the sprite up. GRAVITY then adds 0.1 to it each tick.
    ''' </summary>
    Private Const JUMPSPEED As Single = -3.9!
    Private Const GRAVITY As Single = 0.1!

    Public Sub New(ByVal L As Integer, ByVal T As Integer, _
        ByVal LeftEnd As Integer, ByVal RightEnd As Integer, _
        ByVal MovingLeft As Boolean, ByVal Speed As Single, _
        ByVal Pic As Bitmap)

        mr = New RectangleF(L, T, MYWIDTH, MYHEIGHT)
        ' Read after mr is built so that both constructors record the standing height the same
        ' way.
        oy = mr.Top
        le = LeftEnd : re = RightEnd
        goingleft = MovingLeft
        spd = Speed
        hp = 2

        internalcounter = NUMFRAMES - 1
    End Sub

    Public Sub New(ByVal SourceRect As RectangleF, ByVal LeftOffset As Integer, _
        ByVal MovingLeft As Boolean, ByVal Speed As Single)

        mr = New RectangleF(SourceRect.Left + LeftOffset, SourceRect.Top - MYHEIGHT, _
            MYWIDTH, MYHEIGHT)
        oy = mr.Top
        le = SourceRect.Left : re = SourceRect.Right
        goingleft = MovingLeft
        spd = Speed
        hp = 2

        internalcounter = NUMFRAMES - 1
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return (hp <= 0)
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, _
        ByVal CI As Integer) Implements IMonster.Draw
        Dim u As Single = (internalcounter >> 2) * 1 / 8
        If goingleft Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, u + 0, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, u + 0, 0.5)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, u + 0.125, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, u + 0.125, 0.5)
        Else
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, u + 0, 0.5)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, u + 0, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, u + 0.125, 0.5)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, u + 0.125, 1)
        End If
    End Sub

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        hp -= 1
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
            Return 66
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' The turning tick zeroes the counter, and the shared increment at the end of the walking
        ' branch raises it to 1. Jump ticks then run with counter values 2 through 79, 78 steps in
        ' all. vt reaches 0 after 39 steps, about 74.1 units above oy, and the last step ends
        ' about 3.9 below oy.
        If intimeout Then
            internalcounter += 1
            If internalcounter >= TIMEOUT Then
                ' Snapping to oy instead of trusting the summed velocities keeps the height exact
                ' across repeated jumps. The counter is left at TIMEOUT; the next walking tick
                ' pushes it past NUMFRAMES, and the wrap sends it to 0.
                intimeout = False : mr.Y = oy
            Else
                vt += GRAVITY
                ' No horizontal motion happens during a jump; the direction was already flipped
                ' when the jump began.
                mr.Offset(0, vt)
            End If
        Else
            If goingleft Then
                mr.Offset(-spd, 0)
                If mr.Left <= le Then
                    ' Turning, starting the jump and loading JUMPSPEED all happen in the tick that
                    ' reaches the end.
                    goingleft = False : intimeout = True
                    internalcounter = 0 : vt = JUMPSPEED
                End If
            Else
                mr.Offset(spd, 0)
                If mr.Right >= re Then
                    goingleft = True : intimeout = True
                    internalcounter = 0 : vt = JUMPSPEED
                End If
            End If

            internalcounter += 1
            If internalcounter >= NUMFRAMES Then internalcounter = 0
        End If
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property
End Class


''' <summary>
''' Patroller with five hit points whose death is handled in Move. On the first Move after hp runs
''' out, it marks itself dead and adds five projectiles placed relative to the R passed to Move.
''' </summary>
Public Class SunStep : Implements IMonster
    Private mr As RectangleF
    Private internalcounter As Integer
    Private goingleft As Boolean
    ''' <summary>
    ''' Dead reports kill, not hp, and kill is set only in Move.
    ''' </summary>
    Private kill As Boolean
    Private le As Single, re As Single
    Private spd As Single
    Private hp As Integer
    Private Const MYWIDTH As Integer = 24
    Private Const MYHEIGHT As Integer = 25
    Private Const NUMFRAMES As Integer = 32

    Public Sub New(ByVal L As Integer, ByVal T As Integer, _
        ByVal LeftEnd As Integer, ByVal RightEnd As Integer, _
        ByVal MovingLeft As Boolean, ByVal Speed As Single, _
        ByVal Pic As Bitmap)

        mr = New RectangleF(L, T, MYWIDTH, MYHEIGHT)
        le = LeftEnd : re = RightEnd
        goingleft = MovingLeft
        spd = Speed
        hp = 5

        internalcounter = NUMFRAMES - 1
    End Sub

    Public Sub New(ByVal SourceRect As RectangleF, ByVal LeftOffset As Integer, _
        ByVal MovingLeft As Boolean, ByVal Speed As Single)

        mr = New RectangleF(SourceRect.Left + LeftOffset, SourceRect.Top - MYHEIGHT, _
            MYWIDTH, MYHEIGHT)
        le = SourceRect.Left : re = SourceRect.Right
        goingleft = MovingLeft
        spd = Speed
        hp = 5

        internalcounter = NUMFRAMES - 1
    End Sub

    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        If goingleft Then
            mr.Offset(-spd, 0)
            If mr.Left <= le Then goingleft = False
        Else
            mr.Offset(spd, 0)
            If mr.Right >= re Then goingleft = True
        End If

        internalcounter += 1
        If internalcounter >= NUMFRAMES Then internalcounter = 0

        ' Harm only lowers hp, so the fatal hit takes effect at the next Move; Dead stays False
        ' until then. This block runs on every Move made while hp is at or below zero.
        If hp <= 0 Then
            kill = True
            ' The parity of the monster count, taken before these five are added, picks the side.
            ' An even count places the group 492 left of R.Left with third argument 3. An odd
            ' count places it 508 right of R.Left with -3. Both groups sit 1000 above R.Top.
            If Q.Monsters.Count Mod 2 = 0 Then
                ' Each group is a Napalm at the centre with four StoneBullets 20 units to its
                ' left, right, above and below. On the left side, x offsets -472 and -512 surround
                ' -492, and y offsets -1020 and -980 surround -1000.
                Q.Monsters.Add(New Napalm(R.Left - 492, R.Top - 1000, 3, 6, 0, 0, 350))
                Q.Monsters.Add(New StoneBullet(R.Left - 472, R.Top - 1000, 3, 6, 0, 0, 350))
                Q.Monsters.Add(New StoneBullet(R.Left - 512, R.Top - 1000, 3, 6, 0, 0, 350))
                Q.Monsters.Add(New StoneBullet(R.Left - 492, R.Top - 1020, 3, 6, 0, 0, 350))
                Q.Monsters.Add(New StoneBullet(R.Left - 492, R.Top - 980, 3, 6, 0, 0, 350))
            Else
                Q.Monsters.Add(New Napalm(R.Left + 508, R.Top - 1000, -3, 6, 0, 0, 350))
                Q.Monsters.Add(New StoneBullet(R.Left + 488, R.Top - 1000, -3, 6, 0, 0, 350))
                Q.Monsters.Add(New StoneBullet(R.Left + 528, R.Top - 1000, -3, 6, 0, 0, 350))
                Q.Monsters.Add(New StoneBullet(R.Left + 508, R.Top - 1020, -3, 6, 0, 0, 350))
                Q.Monsters.Add(New StoneBullet(R.Left + 508, R.Top - 980, -3, 6, 0, 0, 350))
            End If
        End If
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        ' Tests kill instead of hp, so removal cannot happen before the Move that adds the
        ' projectiles.
        Return kill
    End Function

    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, _
        ByVal CI As Integer) Implements IMonster.Draw
        Dim u As Single = (internalcounter >> 2) * 1 / 8
        If goingleft Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(-1, -1, 0, -1, u + 0, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(-1, 1, 0, -1, u + 0, 0.5)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(1, -1, 0, -1, u + 0.125, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(1, 1, 0, -1, u + 0.125, 0.5)
        Else
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(-1, -1, 0, -1, u + 0, 0.5)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(-1, 1, 0, -1, u + 0, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(1, -1, 0, -1, u + 0.125, 0.5)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(1, 1, 0, -1, u + 0.125, 1)
        End If
    End Sub

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            ' Same centre calculation as IcyStep, matching this class's quad, which is drawn
            ' around its origin.
            Return New Microsoft.DirectX.Vector3(mr.X + MYWIDTH \ 2, _
                mr.Y + MYHEIGHT \ 2, 0)
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 73
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        ' Only lowers hp and queues the sound. Extra hits before the next Move push hp below zero,
        ' which the <= test in Move still catches.
        hp -= 1
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True
    End Function
End Class

End Namespace
