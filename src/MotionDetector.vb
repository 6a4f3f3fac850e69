' A stationary turret that checks the player's position once every 30 Move calls. On the 29th tick
' it stores R. On the 30th it compares R with that snapshot and resets the counter. If the
' position changed and the player's top-left is within dradius of its own top-left, it spawns four
' Bullets into the level. It never collides, and only some shot types damage it.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Namespace Project3

Public Class MotionDetector
    Implements IMonster

    Dim mr As RectangleF
    ''' <summary>
    ''' Counts from 1 to 30 and then resets to 0, so one comparison happens per 30 Move calls.
    ''' </summary>
    Dim internalcounter As Integer
    Dim mem As RectangleF
    Dim hp As Integer
    Dim dradius As Single
    Private Const MYWIDTH As Integer = 32
    Private Const MYHEIGHT As Integer = 32
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal DetectRadius As Single)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        dradius = DetectRadius
        hp = 1
    End Sub

    Function Dead() As Boolean Implements IMonster.Dead
        Return (hp <= 0)
    End Function

    Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
        vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
        vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
        vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
    End Sub

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 22
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return False
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        internalcounter = internalcounter + 1
        If internalcounter = 29 Then
            ' The snapshot is taken one tick before the comparison, so only movement during that
            ' single tick is detected.
            mem = R
        ElseIf internalcounter = 30 Then
            internalcounter = 0
            ' A change in either coordinate counts; no change over that tick means no shots.
            If R.Left <> mem.Left Or R.Top <> mem.Top Then
                ' Moved!
                Dim movo As New Vector2(R.Left, R.Top)
                Dim monstervo As New Vector2(mr.X, mr.Y)
                Dim vo As Vector2 = Vector2.Subtract(movo, monstervo)

                ' Comparing squared lengths avoids a square root. For example, with dradius 100
                ' and the player 60 right and 80 down, 3600 + 6400 is not less than 10000, so a
                ' target exactly at the radius is ignored.
                If vo.LengthSq() < (dradius * dradius) Then
                    vo.Normalize()
                    ' After Normalize, the vector (dirx, diry) has length dradius/60. With dradius
                    ' 120, for example, its length is 2.
                    Dim dirx As Single = dradius * vo.X / 60.0F
                    Dim diry As Single = dradius * vo.Y / 60.0F

                    Q.Monsters.Add(New Bullet(mr.X, mr.Y, dirx, diry, 0, 0, 60))
                    ' The other three bullets use one sixth of the aimed vector with X, Y or both
                    ' negated. This mirrors the aim about the axes, and each passes 360 where the
                    ' aimed bullet passes 60.
                    Q.Monsters.Add(New Bullet(mr.X, mr.Y, -dirx / 6.0F, diry / 6.0F, 0, 0, 360))
                    Q.Monsters.Add(New Bullet(mr.X, mr.Y, dirx / 6.0F, -diry / 6.0F, 0, 0, 360))
                    Q.Monsters.Add(New Bullet(mr.X, mr.Y, -dirx / 6.0F, -diry / 6.0F, 0, 0, 360))
                End If
            End If
        End If
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        ' Only these five shot types take hp, and since hp starts at 1 one such hit kills it. All
        ' other types play ShotThru and return False.
        Select Case BY
            Case ShotTypes.Screwer, ShotTypes.Corkwheel, ShotTypes.Stonebullet, ShotTypes.Plasma, ShotTypes.Rubberet
                hp = hp - 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case Else
                Q.SonicEvents.Add(SonicEventType.ShotThru)
                Return False
        End Select
    End Function
End Class

End Namespace
