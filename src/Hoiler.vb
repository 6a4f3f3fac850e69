' Builds a monster standing on a rectangle. Once rectangle R comes within range, it waits DELAY
' ticks of Move, then leaps in a ballistic arc and leaves a slower copy of itself behind. Each
' copy carries one fewer remaining spawn, so Count sets how long the chain is. The leap never
' lands: it falls until Y passes 700 and Dead reports true, unless a single hit removes its one
' hit point first.
Imports System
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3
Public Class Hoiler
    Implements IMonster

#Region "Constants"
    Private Const MYWIDTH As Integer = 18
    Private Const MYHEIGHT As Integer = 28
    Private Const ATKRANGE As Single = 120
    Private Const GRAVITY As Single = 0.6
    Private Const DELAY As Integer = 10
#End Region

#Region "Variables"
    Private mr As RectangleF
    Private vy, vx As Single
    Private internalcounter, spawnnum As Integer
    Private hp As Integer
    Private jumping As Boolean
#End Region

    Public Sub New(ByVal SourceRect As RectangleF, ByVal LeftOffset As Integer, ByVal Speed As Single, ByVal Count As Integer)
        ' Its bottom sits on SourceRect's top, LeftOffset from its left edge. Positive Speed moves
        ' it left.
        mr = New RectangleF(SourceRect.Left + LeftOffset, SourceRect.Top - MYHEIGHT, MYWIDTH, MYHEIGHT)
        vx = -Speed
        hp = 1
        spawnnum = Count
    End Sub

#Region "Properties"
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return mr.Y > 700 OrElse hp <= 0
    End Function
    Public Sub Draw(ByRef vs() As Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        If jumping Then
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, 0)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5, 1)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
        Else
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5, 0)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5, 1)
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
            Return 34
        End Get
    End Property
    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' The range is tested on one side only, so R anywhere to the right also counts. The delay
        ' counter advances only while in range and standing.
        If mr.Left - R.Right < ATKRANGE Then
            If Not jumping Then
                internalcounter += 1
                If internalcounter >= DELAY Then
                    jumping = True
                    vy = -15
                    If spawnnum > 0 Then
                        ' A rectangle whose top is this Hoiler's bottom puts the copy exactly
                        ' where this Hoiler stands. The copy's speed is 0.8 times this one's, so
                        ' Speed 5 with Count 2 gives speeds 5, 4 and 3.2 and no further copies.
                        Q.Monsters.Add(New Hoiler(New RectangleF(mr.Left, mr.Top + MYHEIGHT, MYWIDTH, MYHEIGHT), 0, _
                              -0.8F * vx, spawnnum - 1))
                    End If
                End If
            End If
        End If
        If jumping Then
            ' Velocity is applied before gravity. Starting at -15, vy reaches 0 after 25 ticks, by
            ' which time it has risen 195 units (25 × -15 + 0.6 × 300).
            mr.Offset(vx, vy)
            vy += GRAVITY
        End If
    End Sub
    Public ReadOnly Property Position() As Vector3 Implements IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0)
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

#End Region

End Class
End Namespace
