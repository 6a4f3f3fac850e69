' Defines a 32-by-32 monster that patrols sideways between two bounds in surges. In each surge it
' speeds up to a random peak, then slows back to a stop before drawing the next peak. Move is the
' per-update step: it advances the speed profile, shifts the rectangle, bounces off the bounds and
' advances the counter that Draw reads to pick one of 16 sprite-sheet cells. Harm and Dead share
' the hit-point counter, so seven calls to Harm make Dead return True. The Random passed in is
' kept and reused for every new peak.
Imports Microsoft.DirectX

Namespace Project3
Public Class Faruno
    Implements IMonster

    ''' <summary>
    ''' Collision and position rectangle. Its left and top are the monster's world position, and
    ''' Move only ever shifts it horizontally.
    ''' </summary>
    Private mr As RectangleF

    ''' <summary>
    ''' Counts Move calls. Only its half, taken modulo 16, is used, so it drives the animation and
    ''' nothing else.
    ''' </summary>
    Private internalcounter As Integer
    ''' <summary>
    ''' Direction of travel. While this is True and a surge is under way, spd is negative.
    ''' </summary>
    Private goingleft As Boolean
    ''' <summary>
    ''' True while the speed's magnitude grows toward Apeak, and False while it shrinks back toward
    ''' zero.
    ''' </summary>
    Private speedingup As Boolean
    ''' <summary>
    ''' Sprite cell index from 0 to 15, written by Move and read by Draw.
    ''' </summary>
    Private frame As Integer
    Private RI As Random
    ''' <summary>
    ''' Peak speed of the current surge, from 1/8 to 8 in steps of 1/8. The first constructor leaves
    ''' it at zero until Move draws one.
    ''' </summary>
    Private Apeak As Single

    ''' <summary>
    ''' le and re are the left and right limits for mr. spd is the signed horizontal offset applied
    ''' per Move, positive to the right.
    ''' </summary>
    Private le, re, spd As Single
    Private hp As Integer

    Private Const MYWIDTH As Integer = 32
    Private Const MYHEIGHT As Integer = 32
    Private Const TIMEOUT As Integer = 80

    ''' <summary>
    ''' Places the monster at L,T with explicit bounds and a starting speed. The first slowing phase
    ''' runs spd toward zero, and only then is a random peak drawn.
    ''' </summary>
    Public Sub New(ByVal L As Integer, ByVal T As Integer, ByVal LeftEnd As Integer, ByVal RightEnd As Integer, ByVal MovingLeft As Boolean, ByVal Speed As Single, ByVal RI As Random)
        mr = New RectangleF(L, T, MYWIDTH, MYHEIGHT)
        le = LeftEnd
        re = RightEnd
        goingleft = MovingLeft
        spd = Speed
        hp = 7
        Me.RI = RI
    End Sub

    ''' <summary>
    ''' Stands the monster on top of SourceRect, LeftOffset from its left edge, and limits
    ''' patrolling to that rectangle's horizontal extent. spd starts at zero, and a first peak is
    ''' drawn at once.
    ''' </summary>
    Public Sub New(ByVal SourceRect As RectangleF, ByVal LeftOffset As Integer, ByVal MovingLeft As Boolean, ByVal RI As Random)
        mr = New RectangleF(SourceRect.Left + LeftOffset, SourceRect.Top - MYHEIGHT, MYWIDTH, MYHEIGHT)
        le = SourceRect.Left
        re = SourceRect.Right
        goingleft = MovingLeft
        hp = 7
        Me.RI = RI
        ' Next(64) yields 0 to 63, so the peak ranges from 1/8 to 8. For example, 15 gives (15 +
        ' 1) / 8 = 2.
        Apeak = (Me.RI.Next(64) + 1) / 8
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function

    ''' <summary>
    ''' Writes four vertices at vs(CI) through vs(CI + 3), in the corner order top-left,
    ''' bottom-left, top-right, bottom-right of a 2-by-2 local square. Color -1 sets all bits, which
    ''' is opaque white. The sheet is a 4-by-4 grid: frame n uses column n Mod 4 and row n \ 4, each
    ''' a quarter of the texture, so frame 6 maps u 0.5 to 0.75 and v 0.25 to 0.5. A frame outside 0
    ''' to 15 writes nothing.
    ''' </summary>
    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Select Case frame
            Case 0
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 0.25)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.25, 0)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.25, 0.25)
            Case 1
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.25, 0)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.25, 0.25)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5, 0)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5, 0.25)
            Case 2
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, 0)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5, 0.25)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.75, 0)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.75, 0.25)
            Case 3
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.75, 0)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.75, 0.25)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 0.25)
            Case 4
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0.25)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 0.5)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.25, 0.25)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.25, 0.5)
            Case 5
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.25, 0.25)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.25, 0.5)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5, 0.25)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5, 0.5)
            Case 6
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, 0.25)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5, 0.5)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.75, 0.25)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.75, 0.5)
            Case 7
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.75, 0.25)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.75, 0.5)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0.25)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 0.5)
            Case 8
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0.5)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 0.75)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.25, 0.5)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.25, 0.75)
            Case 9
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.25, 0.5)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.25, 0.75)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5, 0.5)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5, 0.75)
            Case 10
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, 0.5)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5, 0.75)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.75, 0.5)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.75, 0.75)
            Case 11
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.75, 0.5)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.75, 0.75)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0.5)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 0.75)
            Case 12
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0.75)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.25, 0.75)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.25, 1)
            Case 13
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.25, 0.75)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.25, 1)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5, 0.75)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5, 1)
            Case 14
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, 0.75)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5, 1)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.75, 0.75)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.75, 1)
            Case 15
                vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.75, 0.75)
                vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.75, 1)
                vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0.75)
                vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
        End Select
    End Sub

    ''' <summary>
    ''' Every hit counts the same whatever the shot type or incoming speed. One hit point is
    ''' removed, a ShotHit sound is queued on the level, and True is returned. Starting from 7, the
    ''' seventh hit makes Dead true.
    ''' </summary>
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
            ' A fixed identifier shared by every instance of this monster.
            Return 84
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' Left-moving surge: accelerating makes spd more negative until it reaches -Apeak, and
        ' decelerating then raises it back. With Apeak 2, that is 16 steps down to -2, then 16
        ' steps back to 0.
        If goingleft Then
            If speedingup Then
                spd -= 1 / 8
                If spd <= -Apeak Then
                    speedingup = False
                End If
            Else
                spd += 1 / 8
                ' Reaching zero ends the surge, so spd is 0 for this Move. The next Move starts a
                ' new surge toward the freshly drawn peak.
                If spd >= 0 Then
                    Apeak = (Me.RI.Next(64) + 1) / 8
                    speedingup = True
                End If
            End If
        Else
            ' Right-moving mirror of the branch above, with spd positive.
            If speedingup Then
                spd += 1 / 8
                If spd >= Apeak Then
                    speedingup = False
                End If
            Else
                spd -= 1 / 8
                If spd <= 0 Then
                    Apeak = (Me.RI.Next(64) + 1) / 8
                    speedingup = True
                End If
            End If
        End If
        ' The step is applied first and undone if it crosses a bound. A rectangle that starts
        ' inside le and re therefore ends every Move inside them.
        mr.Offset(spd, 0)
        If mr.Left < le Then
            mr.Offset(-spd, 0)
            goingleft = False
            ' Bouncing flips the sign of spd but keeps its magnitude and the speedingup phase, so
            ' the surge carries on in the other direction.
            spd = Math.Abs(spd)
        Else
            If mr.Right > re Then
                mr.Offset(-spd, 0)
                goingleft = True
                spd = -Math.Abs(spd)
            End If
        End If
        internalcounter += 1
        ' Each frame lasts two Moves, and the 16-frame cycle repeats every 32 Moves. For example,
        ' internalcounter 9 gives 9 \ 2 = 4, which is frame 4.
        frame = ((internalcounter \ 2) Mod 16)
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            ' The top-left corner of mr, with z fixed at 0.
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Rect() As RectangleF Implements IMonster.Rect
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
End Namespace
