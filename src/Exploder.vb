' Drives a 32-by-32 enemy through three states. It waits until the rectangle passed to Move comes
' within 150 units horizontally. It then drops 2 units per move until it is below that rectangle's
' Y, and then flies sideways at its set speed toward the side the rectangle was on. Draw spins its
' quad with the move counter, and one call to Harm kills it and spawns an explosion at its centre.
Namespace Project3
Public Class Exploder
    Implements IMonster

    Private Enum mystates
        Waiting
        Falling
        Flying
    End Enum

    Private mr As RectangleF
    Private spd As Single
    Private hp As Integer
    Private goingleft As Boolean
    Private internalcounter As Integer
    Private mystate As mystates

    Private Const MYWIDTH As Single = 32
    Private Const MYHEIGHT As Single = 32

    Private Const XAZ As Single = 150
    Private Const YAZ As Single = 20

    Public Sub New(ByVal xo As Single, ByVal yo As Single, ByVal s As Single)
        mr = New RectangleF(xo, yo, MYWIDTH, MYHEIGHT)
        spd = s
        hp = 1
        mystate = mystates.Waiting
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' The angle internalcounter/16 radians turns the quad about its centre (1,1), one full
        ' turn about every 100 moves; at counter 0 the corners sit at (2,1), (1,0), (1,2) and
        ' (0,1).
        Dim CT As Single = Convert.ToSingle(Math.Cos(internalcounter / 16.0))
        Dim ST As Single = Convert.ToSingle(Math.Sin(internalcounter / 16.0))
        vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(1 + 1 * CT, 1 + 1 * ST, 0, -1, 0, 0)
        vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(1 + 1 * ST, 1 + 1 * -CT, 0, -1, 0, 1)
        vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(1 + 1 * -ST, 1 + 1 * CT, 0, -1, 1, 0)
        vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(1 + 1 * -CT, 1 + 1 * -ST, 0, -1, 1, 1)
    End Sub

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        hp = hp - 1
        ' 16 is half of the 32-unit size, so the explosion starts at the centre.
        Q.AddExplosion(mr.X + 16, mr.Y + 16)
        Return True
    End Function

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 63
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        If mystate = mystates.Waiting Then
            ' waiting
            ' if close enough...
            If mr.X - R.X < XAZ AndAlso R.X - mr.X < XAZ Then
                mystate = mystates.Falling
            End If
        ElseIf mystate = mystates.Falling Then
            ' then it's falling; check to see if range is adequate to fly
            mr.Offset(0, 2)
            ' True once mr.Y passes R.Y; from mr.Y 50 with R.Y 60 this takes six moves, reaching
            ' 62.
            If R.Y - mr.Y < 0 Then
                mystate = mystates.Flying
                ' Direction is fixed here and never rechecked while flying.
                goingleft = (mr.X > R.X)
            End If

        Else ' flying
            If goingleft Then
                mr.Offset(-spd, 0)
            Else
                mr.Offset(spd, 0)
            End If

        End If

        ' increase internal counter
        internalcounter = internalcounter + 1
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
