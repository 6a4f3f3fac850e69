' Defines an enemy that bounces vertically between solid rectangles at 8 units per call and pauses
' after each contact. Once the rectangle passed to Move comes within a set horizontal range, it
' also steps sideways toward it. Move drives all state: a contact starts zipctr, which blocks all
' motion until it reaches ZIPLENGTH and then reverses the vertical direction. Draw reads the same
' counter and direction to pick and mirror an animation frame, so it shows the state left by the
' last Move. Harm lowers hp, and the next Move with hp at or below zero releases five bullets and
' sets the flag that Dead reports.
Option Strict On
Imports Microsoft.DirectX.Direct3D

Namespace Project3
Public Class Springalaru
    Implements IMonster

#Region " Self-Contained AI Functions "
    ''' <summary>
    ''' Position and size of the enemy; every move, collision test and bullet origin is based on
    ''' this rectangle.
    ''' </summary>
    Private mr As RectangleF
    Private hp As Integer
    ''' <summary>
    ''' Pause counter: 0 means free to move, and 1 to ZIPLENGTH - 1 means paused after a vertical
    ''' contact, counting Move calls.
    ''' </summary>
    Private zipctr As Integer
    Private spd, rg As Single
    ''' <summary>
    ''' nearactive is only ever set to True, so once the target has come within range the enemy
    ''' keeps chasing it horizontally.
    ''' </summary>
    Private goingup, kill, nearactive As Boolean

    Private Const MYWIDTH As Single = 32
    Private Const MYHEIGHT As Single = 32
    Private Const ZIPFRAME As Integer = 7
    ''' <summary>
    ''' 7 * 8 = 56, the counter value at which a pause ends; Draw splits this span into animation
    ''' bands of ZIPFRAME calls.
    ''' </summary>
    Private Const ZIPLENGTH As Integer = ZIPFRAME * 8
    Private Const VERTSPD As Single = 8.0F

    ''' <summary>
    ''' hp starts at 2, so two Harm calls bring it to zero; goingup starts False, so the first
    ''' vertical step is downward (+Y).
    ''' </summary>
    Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Speed As Single, ByVal Range As Single)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        hp = 2
        spd = Speed
        rg = Range
    End Sub

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' The bullets are added and kill is set, but the rest of Move still runs in this same
        ' call.
        If hp <= 0 Then
            'Generates Splashbullets
            Q.Monsters.Add(New DirectBullet(mr.X + 16, mr.Y + 16, R, spd + 1, 300))
            ' Offsets 5 and 27 place four bullets 5 units inside each corner of the 32-unit square
            ' (27 = 32 - 5), with the first at the centre (16, 16); each gets R, speed spd + 1 and
            ' 300.
            Q.Monsters.Add(New DirectBullet(mr.X + 27, mr.Y + 5, R, spd + 1, 300))
            Q.Monsters.Add(New DirectBullet(mr.X + 5, mr.Y + 27, R, spd + 1, 300))
            Q.Monsters.Add(New DirectBullet(mr.X + 27, mr.Y + 27, R, spd + 1, 300))
            Q.Monsters.Add(New DirectBullet(mr.X + 5, mr.Y + 5, R, spd + 1, 300))
            kill = True
        End If

        ' Both differences must be below rg, which means the horizontal distance is under rg; e.g.
        ' rg = 200, mr.X = 500, R.X = 350 gives 150 and -150, so the enemy activates. This check
        ' runs even while paused.
        If mr.X - R.X < rg AndAlso R.X - mr.X < rg Then nearactive = True

        ' While paused, the counter advances and nothing moves, horizontally or vertically.
        If zipctr > 0 Then
            zipctr += 1
            ' A contact sets zipctr to 1, so the counter reaches 56 after 55 more calls; it then
            ' resets to 0 and the vertical direction flips for the next step.
            If zipctr >= ZIPLENGTH Then
                zipctr = 0
                goingup = Not goingup
            End If
        Else
            If nearactive Then
                ' When R.X equals mr.X the Else branch runs, so a tie moves the enemy right.
                If R.X < mr.X Then
                    ' Moves first, then checks the seven obstacle lists; any overlap moves the
                    ' rectangle back by spd, cancelling the step.
                    mr.Offset(-spd, 0)
                    For Each w As RectangleF In Q.Walls
                        If mr.IntersectsWith(w) Then mr.Offset(spd, 0)
                    Next
                    For Each e As RectangleF In Q.Extrawalls
                        If mr.IntersectsWith(e) Then mr.Offset(spd, 0)
                    Next
                    For Each Gls As RectangleF In Q.Glasses
                        If mr.IntersectsWith(Gls) Then mr.Offset(spd, 0)
                    Next
                    For Each C As RectangleF In Q.Crates
                        If mr.IntersectsWith(C) Then mr.Offset(spd, 0)
                    Next
                    For Each Eye As RectangleF In Q.EyeBeams
                        If mr.IntersectsWith(Eye) Then mr.Offset(spd, 0)
                    Next
                    For Each Cross As RectangleF In Q.CrossStays
                        If mr.IntersectsWith(Cross) Then mr.Offset(spd, 0)
                    Next
                    For Each y As RectangleF In Q.Groundwalls
                        If mr.IntersectsWith(y) Then mr.Offset(spd, 0)
                    Next
                Else
                    ' Mirror of the leftward step: move right by spd, then push back left on any
                    ' overlap.
                    mr.Offset(spd, 0)
                    For Each w As RectangleF In Q.Walls
                        If mr.IntersectsWith(w) Then mr.Offset(-spd, 0)
                    Next
                    For Each e As RectangleF In Q.Extrawalls
                        If mr.IntersectsWith(e) Then mr.Offset(-spd, 0)
                    Next
                    For Each Gls As RectangleF In Q.Glasses
                        If mr.IntersectsWith(Gls) Then mr.Offset(-spd, 0)
                    Next
                    For Each C As RectangleF In Q.Crates
                        If mr.IntersectsWith(C) Then mr.Offset(-spd, 0)
                    Next
                    For Each Eye As RectangleF In Q.EyeBeams
                        If mr.IntersectsWith(Eye) Then mr.Offset(-spd, 0)
                    Next
                    For Each Cross As RectangleF In Q.CrossStays
                        If mr.IntersectsWith(Cross) Then mr.Offset(-spd, 0)
                    Next
                    For Each y As RectangleF In Q.Groundwalls
                        If mr.IntersectsWith(y) Then mr.Offset(-spd, 0)
                    Next
                End If
            End If

            ' The vertical step is outside the nearactive test, so the enemy bounces up and down
            ' even before the target comes into range.
            If goingup Then
                mr.Offset(0, -VERTSPD)
                For Each w As RectangleF In Q.Walls
                    ' Top and bottom are compared inclusively, so merely touching a surface counts
                    ' as contact; left and right are strict, so a surface that only shares a side
                    ' edge does not stop vertical motion.
                    If mr.Top <= w.Bottom AndAlso mr.Bottom >= w.Top Then
                        If mr.Left < w.Right AndAlso mr.Right > w.Left Then
                            ' Contact starts the pause, and the step back returns the rectangle to
                            ' where it was before this call's vertical move.
                            zipctr = 1
                            mr.Offset(0, VERTSPD)
                        End If
                    End If
                Next
                For Each e As RectangleF In Q.Extrawalls
                    If mr.Top <= e.Bottom AndAlso mr.Bottom >= e.Top Then
                        If mr.Left < e.Right AndAlso mr.Right > e.Left Then
                            zipctr = 1
                            mr.Offset(0, VERTSPD)
                        End If
                    End If
                Next
                For Each Gls As RectangleF In Q.Glasses
                    If mr.Top <= Gls.Bottom AndAlso mr.Bottom >= Gls.Top Then
                        If mr.Left < Gls.Right AndAlso mr.Right > Gls.Left Then
                            zipctr = 1
                            mr.Offset(0, VERTSPD)
                        End If
                    End If
                Next
                For Each C As RectangleF In Q.Crates
                    If mr.Top <= C.Bottom AndAlso mr.Bottom >= C.Top Then
                        If mr.Left < C.Right AndAlso mr.Right > C.Left Then
                            zipctr = 1
                            mr.Offset(0, VERTSPD)
                        End If
                    End If
                Next
                For Each Eye As RectangleF In Q.EyeBeams
                    If mr.Top <= Eye.Bottom AndAlso mr.Bottom >= Eye.Top Then
                        If mr.Left < Eye.Right AndAlso mr.Right > Eye.Left Then
                            zipctr = 1
                            mr.Offset(0, VERTSPD)
                        End If
                    End If
                Next
                For Each Cross As RectangleF In Q.CrossStays
                    If mr.Top <= Cross.Bottom AndAlso mr.Bottom >= Cross.Top Then
                        If mr.Left < Cross.Right AndAlso mr.Right > Cross.Left Then
                            zipctr = 1
                            mr.Offset(0, VERTSPD)
                        End If
                    End If
                Next
                For Each y As RectangleF In Q.Groundwalls
                    If mr.Top <= y.Bottom AndAlso mr.Bottom >= y.Top Then
                        If mr.Left < y.Right AndAlso mr.Right > y.Left Then
                            zipctr = 1
                            mr.Offset(0, VERTSPD)
                        End If
                    End If
                Next
            Else
                ' Mirror of the upward case: step down by VERTSPD and, on contact, start the pause
                ' and step back up.
                mr.Offset(0, VERTSPD)
                For Each w As RectangleF In Q.Walls
                    If mr.Top <= w.Bottom AndAlso mr.Bottom >= w.Top Then
                        If mr.Left < w.Right AndAlso mr.Right > w.Left Then
                            zipctr = 1
                            mr.Offset(0, -VERTSPD)
                        End If
                    End If
                Next
                For Each e As RectangleF In Q.Extrawalls
                    If mr.Top <= e.Bottom AndAlso mr.Bottom >= e.Top Then
                        If mr.Left < e.Right AndAlso mr.Right > e.Left Then
                            zipctr = 1
                            mr.Offset(0, -VERTSPD)
                        End If
                    End If
                Next
                For Each Gls As RectangleF In Q.Glasses
                    If mr.Top <= Gls.Bottom AndAlso mr.Bottom >= Gls.Top Then
                        If mr.Left < Gls.Right AndAlso mr.Right > Gls.Left Then
                            zipctr = 1
                            mr.Offset(0, -VERTSPD)
                        End If
                    End If
                Next
                For Each C As RectangleF In Q.Crates
                    If mr.Top <= C.Bottom AndAlso mr.Bottom >= C.Top Then
                        If mr.Left < C.Right AndAlso mr.Right > C.Left Then
                            zipctr = 1
                            mr.Offset(0, -VERTSPD)
                        End If
                    End If
                Next
                For Each Eye As RectangleF In Q.EyeBeams
                    If mr.Top <= Eye.Bottom AndAlso mr.Bottom >= Eye.Top Then
                        If mr.Left < Eye.Right AndAlso mr.Right > Eye.Left Then
                            zipctr = 1
                            mr.Offset(0, -VERTSPD)
                        End If
                    End If
                Next
                For Each Cross As RectangleF In Q.CrossStays
                    If mr.Top <= Cross.Bottom AndAlso mr.Bottom >= Cross.Top Then
                        If mr.Left < Cross.Right AndAlso mr.Right > Cross.Left Then
                            zipctr = 1
                            mr.Offset(0, -VERTSPD)
                        End If
                    End If
                Next
                For Each y As RectangleF In Q.Groundwalls
                    If mr.Top <= y.Bottom AndAlso mr.Bottom >= y.Top Then
                        If mr.Left < y.Right AndAlso mr.Right > y.Left Then
                            zipctr = 1
                            mr.Offset(0, -VERTSPD)
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills four vertices starting at vs(CI) for one textured quad with local corners at 0 and 2;
    ''' only the texture coordinates change with state.
    ''' </summary>
    Public Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' Not paused: always the fixed frame at u 0.75 to 1.0 in the upper half of the texture (v
        ' 0 to 0.5).
        If zipctr = 0 Then
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.75, 0.0)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, Color.White.ToArgb, 0.75, 0.5)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, Color.White.ToArgb, 1.0, 0.0)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, Color.White.ToArgb, 1.0, 0.5)
        Else
            Dim T, T2 As Single
            ' Paused frames come from the lower half (v 0.5 to 1.0); when goingup is set, v is
            ' reversed so the image is mirrored vertically.
            If goingup Then
                T = 1.0
                T2 = 0.5
            Else
                T = 0.5
                T2 = 1.0
            End If
            ' u bands by counter: 1-6 at 0-0.25, 7-13 at 0.25-0.5, 14-20 at 0.5-0.75, 21-34 at
            ' 0.75-1.0, then back through 0.5-0.75 (35-41) and 0.25-0.5 (42-48).
            If zipctr < ZIPFRAME Then
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.0, T)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, Color.White.ToArgb, 0.0, T2)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, Color.White.ToArgb, 0.25, T)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, Color.White.ToArgb, 0.25, T2)
            ElseIf zipctr < 2 * ZIPFRAME Then
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.25, T)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, Color.White.ToArgb, 0.25, T2)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, Color.White.ToArgb, 0.5, T)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, Color.White.ToArgb, 0.5, T2)
            ElseIf zipctr < 3 * ZIPFRAME Then
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.5, T)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, Color.White.ToArgb, 0.5, T2)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, Color.White.ToArgb, 0.75, T)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, Color.White.ToArgb, 0.75, T2)
            ElseIf zipctr < 5 * ZIPFRAME Then
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.75, T)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, Color.White.ToArgb, 0.75, T2)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, Color.White.ToArgb, 1.0, T)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, Color.White.ToArgb, 1.0, T2)
            ElseIf zipctr < 6 * ZIPFRAME Then
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.5, T)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, Color.White.ToArgb, 0.5, T2)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, Color.White.ToArgb, 0.75, T)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, Color.White.ToArgb, 0.75, T2)
            ElseIf zipctr < 7 * ZIPFRAME Then
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.25, T)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, Color.White.ToArgb, 0.25, T2)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, Color.White.ToArgb, 0.5, T)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, Color.White.ToArgb, 0.5, T2)
            Else
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.0, T)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, Color.White.ToArgb, 0.0, T2)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, Color.White.ToArgb, 0.25, T)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, Color.White.ToArgb, 0.25, T2)
            End If
        End If
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        ' Also reports death once the rectangle's bottom reaches 700 or its top goes above -3000,
        ' whatever hp is.
        If kill OrElse mr.Bottom >= 700 OrElse mr.Top < -3000 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Every hit costs exactly one hp and queues a ShotHit sound, whatever the shot type or speed;
    ''' it always returns True.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        hp -= 1
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True
    End Function

#End Region

#Region " Exposed Properties "
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            ' Fixed identifier 102 returned for this enemy type.
            Return 102
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            ' Reports the top-left corner of the rectangle with Z at 0, not its centre.
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            ' RectangleF is a structure, so callers get a copy and cannot move the enemy through
            ' it.
            Return mr
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

#End Region

End Class
End Namespace
