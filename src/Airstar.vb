' Bobs a 16 by 16 monster up and down around the height it was created at, spinning its sprite as
' it goes, and it never dies. Each frame Move changes a signed speed by a fixed step toward that
' height, clamps it to plus or minus the maximum, and advances a frame counter that Draw turns
' into a rotation angle.
Imports Microsoft.DirectX

Namespace Project3
Public Class Airstar
    Implements IMonster

    Private mr As Drawing.RectangleF
    Private revgrav, spd, maxspeed As Single
    Private internalcounter As Integer
    Private upperhalf As Boolean
    Private Const MYWIDTH As Single = 16, MYHEIGHT As Single = 16
    ''' <summary>
    ''' Starting Y that the bobbing swings around.
    ''' </summary>
    Private oy As Single
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal RG As Single, ByVal Maxspd As Single)   'Needs maximum velocity.

        mr = New RectangleF(Xo, Yo, 16, 16)
        revgrav = RG
        maxspeed = Maxspd
        spd = Maxspd
        upperhalf = False
        oy = mr.Y

    End Sub
    Public Overloads Function Dead() As Boolean Implements IMonster.Dead
        Return False
    End Function
    Public Sub Draw(ByRef vs() As Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' The angle is the frame count divided by 4 in radians, so a full turn takes about 25
        ' frames, and the corners sit on a circle of radius 2 around the origin.
        Dim cosine As Single = Convert.ToSingle(System.Math.Cos(internalcounter / 4))
        Dim sine As Single = Convert.ToSingle(System.Math.Sin(internalcounter / 4))
        vs(CI) = New Direct3D.CustomVertex.PositionColoredTextured(2 * cosine, 2 * sine, 0, -1, 0, 0)
        vs(CI + 1) = New Direct3D.CustomVertex.PositionColoredTextured(2 * sine, 2 * -cosine, 0, -1, 0, 1)
        vs(CI + 2) = New Direct3D.CustomVertex.PositionColoredTextured(2 * -sine, 2 * cosine, 0, -1, 1, 0)
        vs(CI + 3) = New Direct3D.CustomVertex.PositionColoredTextured(2 * -cosine, 2 * -sine, 0, -1, 1, 1) 'Makes it rotate
    End Sub
    Public Overloads Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        ' Shots never hurt: the defend sound is queued and True is returned for any shot type or
        ' speed.
        Q.SonicEvents.Add(SonicEventType.ShotDefend)
        Return True
    End Function
    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 50
        End Get

    End Property
    Public Overloads Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function
    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' upperhalf is set at or above oy and drives the speed downward, and it is cleared below
        ' oy, so the motion overshoots oy both ways. The flag is tested after the speed change, so
        ' it reacts a frame late. With RG 1 and maximum 4 the first frame gives speed 3 and Y = oy
        ' + 3, then the speeds 4, 3, 2, 1, 0 leave Y at oy + 13 before it turns back.
        If upperhalf Then
            spd += revgrav
            If spd > maxspeed Then spd = maxspeed
            If mr.Y >= oy Then
                upperhalf = False
            End If
        Else
            spd -= revgrav
            If spd < -maxspeed Then spd = -maxspeed
            If mr.Y <= oy Then
                upperhalf = True
            End If
        End If
        mr.Offset(0, spd)
        internalcounter += 1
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
