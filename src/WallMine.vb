' Implements a stationary mine that runs a 64-call cycle on one counter. At the start of each
' cycle it checks whether the target is near and, if so, bursts into an explosion plus four Napalm
' shots. Draw picks one of two frames from the same counter. Harm kills it with any hit and also
' bursts it, unless the counter is in its last 16 values. It never collides directly.
Imports Microsoft.DirectX

Namespace Project3
Public Class WallMine
Implements IMonster

    Private mr As RectangleF
    ''' <summary>
    ''' counter cycles from 0 to 63. It gates the proximity check, the animation frame and whether
    ''' Harm bursts.
    ''' </summary>
    Private hp, counter As Integer

    Private Const MYWIDTH As Single = 16
    Private Const MYHEIGHT As Single = 24

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        ' One point of health, so any single hit kills it.
        hp = 1
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Dim tx As Single = 1

        ' Shows the right half of the texture for counter 48 to 63 and the left half otherwise.
        ' That same 16-value window is when Harm kills without bursting.
        If counter >= 48 Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0.5, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2 * tx, 0, Color.White.ToArgb, 0.5, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * tx, 0, 0, Color.White.ToArgb, 1, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * tx, 2 * tx, 0, Color.White.ToArgb, 1, 1)
        Else
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, Color.White.ToArgb, 0, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2 * tx, 0, Color.White.ToArgb, 0, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * tx, 0, 0, Color.White.ToArgb, 0.5, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2 * tx, 2 * tx, 0, Color.White.ToArgb, 0.5, 1)
        End If
    End Sub

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        ' Every shot type does 1 damage and counts as a hit.
        hp -= 1
        Q.SonicEvents.Add(SonicEventType.ShotHit)

        ' Bursting only when counter is below 48 ties the outcome to the frame on screen: a hit
        ' while the right-half frame shows just removes the mine.
        If counter < 48 Then
            ' The blast is centred on the box: 8 is half of MYWIDTH and 12 half of MYHEIGHT.
            Q.AddExplosion(mr.X + 8, mr.Y + 12)
            Q.Monsters.Add(New Napalm(mr.X + 8, mr.Y + 12, -12.8, -12.8, 0, 0, 5))
            Q.Monsters.Add(New Napalm(mr.X + 8, mr.Y + 12, 4, -4, 0, 0, 15))
            Q.Monsters.Add(New Napalm(mr.X + 8, mr.Y + 12, 3, 3, 0, 0, 25))
            Q.Monsters.Add(New Napalm(mr.X + 8, mr.Y + 12, -2, 2, 0, 0, 30))
        End If

        Return True
    End Function

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 89
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        ' Always False; the mine affects others only through the Napalm it spawns.
        Return False
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        Dim vDx, v0, v1 As Vector2
        Dim ux, uy, uz As Single

        ' Proximity is checked only when counter is 0, which is the first call and then every 64th
        ' call.
        If counter = 0 Then
            v0 = New Vector2(R.Left, R.Top)
            v1 = New Vector2(mr.X, mr.Y)
            vDx = Vector2.Subtract(v0, v1)
            ' Compares the squared distance between the two top-left corners with 9000, a radius
            ' of about 94.9 units, without taking a square root. Bursting leaves hp unchanged, so
            ' the mine remains and can burst again 64 calls later.
            If vDx.LengthSq < 90 * 100 Then
                'Explode
                Q.AddExplosion(mr.X + 8, mr.Y + 12)
                Q.Monsters.Add(New Napalm(mr.X + 8, mr.Y + 12, -12.8, -12.8, 0, 0, 5))
                Q.Monsters.Add(New Napalm(mr.X + 8, mr.Y + 12, 4, -4, 0, 0, 15))
                Q.Monsters.Add(New Napalm(mr.X + 8, mr.Y + 12, 3, 3, 0, 0, 25))
                Q.Monsters.Add(New Napalm(mr.X + 8, mr.Y + 12, -2, 2, 0, 0, 30))
            End If
        End If
        counter += 1
        ' Wraps after 63, keeping the cycle at exactly 64 calls.
        If counter >= 64 Then counter = 0
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0)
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
