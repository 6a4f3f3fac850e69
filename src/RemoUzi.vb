' An enemy that moves through four phases in Move. It drifts diagonally for a fixed number of
' calls, then waits until R comes within a speed-dependent distance. Next it dives along the
' opposite diagonal for a speed-dependent number of calls, and finally it fires bullet volleys
' before exploding and dying. The inposition, deploying and attacking flags select the phase.
' internalcounter resets to 0 at each later phase change, so it times the current phase and also
' serves as Draw's animation clock. Any hit from Harm costs one of its two hp.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports System.Drawing

Namespace Project3
Public Class RemoUzi
    Implements IMonster

    Private mr As New RectangleF
    Private hp As Integer = 2
    Private internalcounter As Integer
    Private spd As Single
    Private lastx, xaz As Single
    ''' <summary>
    ''' With none of the three flags set the enemy is drifting, and with inposition alone it is
    ''' waiting. deploying and attacking are each set only when the phase before them ends.
    ''' </summary>
    Private inposition As Boolean = False
    Private deploying As Boolean = False
    Private attacking As Boolean = False

    Private Const MYWIDTH As Single = 22
    Private Const MYHEIGHT As Single = 32
    ''' <summary>
    ''' Number of Move calls spent drifting before waiting begins.
    ''' </summary>
    Private Const POSTIMER As Integer = 150

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Speed As Single)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        spd = Speed
        xaz = 60
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function

    Public Sub Draw(ByRef vs() As Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' Frame = (counter \ 4) Mod 4. While waiting the counter stays at 150, so the sprite holds
        ' frame (150 \ 4) Mod 4 = 1. Each case writes a 2x2 quad at CI to CI+3 mapping one
        ' quarter-wide texture strip.
        Select Case (internalcounter \ 4) Mod 4
            Case 0
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, Color.White.ToArgb, 0, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, Color.White.ToArgb, 0.25F, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, Color.White.ToArgb, 0.25F, 1)
            Case 1
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.25F, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, Color.White.ToArgb, 0.25F, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, Color.White.ToArgb, 0.5F, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, Color.White.ToArgb, 0.5F, 1)
            Case 2
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.5F, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, Color.White.ToArgb, 0.5F, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, Color.White.ToArgb, 0.75F, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, Color.White.ToArgb, 0.75F, 1)
            Case 3
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.75F, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, Color.White.ToArgb, 0.75F, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, Color.White.ToArgb, 1, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, Color.White.ToArgb, 1, 1)

        End Select
    End Sub

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        ' Every shot type does 1 damage and counts as a hit, so two hits kill it in any phase.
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
            Return 98
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        Dim dX As Single = lastx - R.X
        If deploying Then
            mr.Offset(-spd, spd)
            internalcounter += 1
            ' 300 / spd is a Single division. With spd = 2 the dive lasts 150 calls and covers 300
            ' units on each axis. A Speed of 0 gives an infinite limit, so the dive would never
            ' end.
            If internalcounter >= 300 / spd Then
                attacking = True
                deploying = False
                internalcounter = 0
            End If
        ElseIf attacking Then
            internalcounter += 1
            ' Volleys alternate every 7 calls. Multiples of 14 fire one bullet, and counts of 7
            ' mod 14 fire two, with +0.6 and -0.6 as the fourth argument. From 1 to 99 that makes
            ' 7 single and 7 double volleys, 21 bullets in all. The spawn point mr.X + 11, mr.Y +
            ' 16 is the centre of the 22x32 rectangle.
            If internalcounter Mod 14 = 0 Then
                Q.Monsters.Add(New Bullet(mr.X + 11, mr.Y + 16, -spd, 0, 0, 0, 300))
                Q.SonicEvents.Add(SonicEventType.Shoot)
            ElseIf internalcounter Mod 14 = 7 Then
                Q.Monsters.Add(New Bullet(mr.X + 11, mr.Y + 16, -spd, 0.6D, 0, 0, 300))
                Q.Monsters.Add(New Bullet(mr.X + 11, mr.Y + 16, -spd, -0.6D, 0, 0, 300))
                Q.SonicEvents.Add(SonicEventType.Shoot)
            ElseIf internalcounter = 100 Then
                hp = 0
                Q.AddExplosion(mr.X, mr.Y)
            End If
        Else
            If inposition Then
                dX = R.X - lastx
                ' Recomputed on every waiting call. With spd = 2 it is 60*2+80 = 200, so the dive
                ' starts once mr.X - R.X < 200.
                xaz = 60 * spd + 80
                If mr.X - R.X < xaz Then
                    deploying = True
                    internalcounter = 0
                End If
            Else
                ' The drift moves +2 on X and -2 on Y per call regardless of spd, for POSTIMER
                ' calls, which is 300 units on each axis.
                mr.Offset(2, -2)
                internalcounter += 1
                If internalcounter >= POSTIMER Then
                    inposition = True
                    lastx = R.X
                End If
            End If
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
End Namespace
