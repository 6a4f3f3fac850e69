' An enemy that stays put until its X is less than 150 past R's X (R to its right counts too) or
' it has one hp left. It then flees diagonally, fires a burst of six shots, releases a homing shot
' and removes itself. Move runs these two states through the fleet flag and internalcounter. The
' same counter picks the animation frame in Draw, so the sprite holds its first frame until
' fleeing starts. Harm lowers hp, which both Move and Dead read.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports System.Drawing

Namespace Project3
Public Class EmoUzi
    Implements IMonster

    Private mr As New RectangleF
    ''' <summary>
    ''' Two hits from any non-Plasma shot bring this to 0; the first hit already makes Move start
    ''' fleeing through the hp = 1 test.
    ''' </summary>
    Private hp As Integer = 2
    ''' <summary>
    ''' Advances only while fleeing; it drives both the shot schedule in Move and the animation
    ''' frame in Draw.
    ''' </summary>
    Private internalcounter As Integer
    Private spd As Single
    Private fleet As Boolean

    Private Const MYWIDTH As Single = 22
    Private Const MYHEIGHT As Single = 32
    ''' <summary>
    ''' Fleeing starts once mr.X - R.X drops below this value, including any negative difference.
    ''' </summary>
    Private Const XAZ As Single = 150

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Speed As Single)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        spd = Speed
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function

    Public Sub Draw(ByRef vs() As Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' Integer division by 4 holds each frame for four counter steps, and Mod 4 cycles frames 0
        ' to 3. Each case writes a 2x2 quad into CI to CI+3 that maps one quarter-wide strip of
        ' the texture (U 0 to 0.25, 0.25 to 0.5, and so on), so the caller's array needs four free
        ' slots from CI.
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
        ' Plasma is blocked without losing hp, yet Harm still returns True, as it does for a
        ' damaging hit.
        If BY = ShotTypes.Plasma Then
            Q.SonicEvents.Add(SonicEventType.ShotDefend)
            Return True
        Else
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        End If
    End Function

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 99
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        If fleet Then
            ' Each fleeing call moves the rectangle by spd along X and -1 along Y.
            mr.Offset(spd, -1)
            internalcounter += 1
            ' Counter values 20 to 25 each add one DirectBullet, six in all. The fourth argument
            ' grows from (20-15)*0.5 = 2.5 to (25-15)*0.5 = 5.0.
            If internalcounter >= 20 AndAlso internalcounter <= 25 Then
                Q.Monsters.Add(New DirectBullet(mr.X, mr.Y, R, (internalcounter - 15) * 0.5F, 500))
            ElseIf internalcounter = 26 Then
                Q.Monsters.Add(New HomingShot(mr.X, mr.Y, spd, 0.02F * spd, 100))
                ' Dead turns true on the same call that adds the homing shot.
                hp = 0
            End If
        Else
            ' Checked on every call while not fleeing. AddNegation runs once, when fleeing begins,
            ' because fleet never returns to False.
            If mr.X - R.X < XAZ OrElse hp = 1 Then
                fleet = True
                Q.AddNegation(mr.X, mr.Y)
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
