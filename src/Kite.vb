' Moves a 32-by-32 enemy along a wandering curve. Each Move steps spd units along heading head,
' then turns head by dhead and grows ang by dang, with a 1-in-128 chance per move to reverse
' either rate. Draw shows the left or right half of the texture depending on whether ang has
' reached a quarter turn. A single hit kills it and queues a ShotHit sound event.
Namespace Project3
    Public Class Kite
        Implements IMonster

        Private mr As RectangleF
        Private spd As Single
        Private turn As Single
        Private rotate As Single
        Private hp As Integer
        Private RI As System.Random
        ' vectors
        Public head As Single
        ''' <summary>
        ''' Accumulates dang each move with no wrapping; only compared against PIHALF in Draw.
        ''' </summary>
        Public ang As Single
        Private dhead As Single ' it will be tSpd / 60
        Private dang As Single ' it will be rSpd / 256


        Private Const MYWIDTH As Single = 32
        Private Const MYHEIGHT As Single = 32
        Private Const PI = 3.1415926535898!
        Private Const PIHALF = 1.5707963267949!

        Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal S As Single, ByVal TSpd As Single, ByVal RSpd As Single)
            mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
            spd = S
            turn = TSpd / 60
            rotate = RSpd / 256
            hp = 1
            ' The starting heading of -PI/4 points right and down on screen, since Move negates
            ' the sine: the first step is about (0.707*S, 0.707*S).
            head = -PI / 4
            ' Turn rate in radians per move; TSpd 6 gives 0.1, a full circle in about 63 moves.
            dhead = TSpd / 60
            ang = 0
            dang = RSpd / 256
            ' Each kite gets its own random source for the reversal rolls in Move.
            RI = New System.Random()

        End Sub

        Public Function Dead() As Boolean Implements IMonster.Dead
            Return hp <= 0
        End Function

        Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
            ' Because ang is unbounded, the frame switches whenever ang crosses PI/2 in either
            ' direction.
            If ang < PIHALF Then
                vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
                vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
                vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5, 0)
                vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5, 1)
            Else
                vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, 0)
                vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5, 1)
                vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
                vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
            End If

        End Sub

        Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
            hp = hp - 1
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
                Return 69
            End Get
        End Property

        Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
            Return mr.IntersectsWith(R)
        End Function

        Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
            ' compute cos and sin 
            Dim CT As Single = Convert.ToSingle(Math.Cos(head))
            Dim ST As Single = Convert.ToSingle(Math.Sin(head))
            ' Y is subtracted because screen y grows downward, so a heading of PI/2 moves up.
            mr.Offset(spd * CT, -spd * ST)
            ' Next(128) returns 0 to 127, so each reversal has probability 1/128 per move, rolled
            ' separately for heading and angle.
            Dim Chance As Integer = RI.Next(128)
            If Chance = 0 Then
                dhead = -dhead
            End If
            Chance = RI.Next(128)
            If Chance = 0 Then
                dang = -dang
            End If
            head = head + dhead
            ang = ang + dang
            ' Keeps head within 0 to 2*PI; one correction is enough as long as dhead stays under
            ' 2*PI in size.
            If head > 2 * PI Then
                head = head - 2 * PI
            ElseIf head < 0 Then
                head = head + 2 * PI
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
