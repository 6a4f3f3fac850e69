' A flying monster that bobs up and down at its spawn height until the rectangle passed to Move
' comes within 350 units horizontally. It then commits to one horizontal direction and flies that
' way at a fixed speed. A single tick counter, advanced once per Move, drives both the vertical
' bob and the animation frame that Draw picks. Each Harm call costs one of three hit points and
' spawns an Opeck at the bird's current position.
Option Explicit On 

Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3
Public Class Gregbird
    Implements IMonster

    Private mr As RectangleF
    Private internalcounter As Integer
    Private hp As Integer
    ''' <summary>
    ''' Move recomputes this every tick while waiting. Once forwarding is set it is never touched
    ''' again, so the direction chosen on the trigger tick holds for the rest of the flight.
    ''' </summary>
    Private goingleft As Boolean
    Private forwarding As Boolean
    Private amplitude As Single
    Private spd As Single
    ''' <summary>
    ''' This is the spawn Y and the centre line that the sine bob in Move swings around.
    ''' </summary>
    Private OY As Single

    Private Const MYWIDTH As Integer = 32
    Private Const MYHEIGHT As Integer = 26

    Private Const ATKRANGE As Integer = 350

    Public Sub New(ByVal X As Single, ByVal Y As Single, ByVal Spd As Single, ByVal Amp As Single)
        mr = New RectangleF(X, Y, MYWIDTH, MYHEIGHT)
        Me.spd = Spd
        Me.amplitude = Amp
        OY = Y
        hp = 3
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        ' A forward-flying bird counts as dead once its right edge is left of x = 0. Any bird
        ' counts as dead once Harm has run three times from the starting hp of 3.
        Return (forwarding AndAlso mr.Right < 0) OrElse (hp = 0)
    End Function

    Public Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Dim al, ar, at, ab As Single
        If goingleft Then
            at = 0
            ab = 0.5F
        Else
            at = 0.5F
            ab = 1.0F
        End If
        ' Each frame is held for 8 ticks, and the column sequence 0, 1, 2, 1 repeats every 32
        ' ticks. For example, internalcounter = 20 gives 20 >> 3 = 2, which selects the right
        ' third of the texture.
        Select Case (internalcounter >> 3) Mod 4
            Case 0
                al = 0
                ar = 0.333F
            Case 2
                al = 0.667F
                ar = 1.0F
            Case 1, 3
                al = 0.333F
                ar = 0.667F
        End Select
        ' Four corners of a 2 by 2 quad are written from index CI: top-left, bottom-left,
        ' top-right, bottom-right. The facing picks the top or bottom half of the texture.
        vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, &HFFFFFFFF, al, at)
        vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, &HFFFFFFFF, al, ab)
        vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, &HFFFFFFFF, ar, at)
        vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, &HFFFFFFFF, ar, ab)
    End Sub

    Public ReadOnly Property Height As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID As Integer Implements IMonster.ID
        Get
            Return 9
        End Get
    End Property

    Public Function IntersectsWith(R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return R.IntersectsWith(mr)
    End Function

    Public Sub Move(R As RectangleF, Q As LevelSuite) Implements IMonster.Move
        If forwarding Then
            If goingleft Then
                mr.X -= spd
            Else
                mr.X += spd
            End If
        Else
            Dim dx = mr.X - R.X
            ' The bounds are strict, so dx of exactly ±350 does not trigger. Example: bird X =
            ' 500, R.X = 300 gives dx = 200, so the bird starts forwarding and faces left on this
            ' same tick.
            If dx < ATKRANGE AndAlso dx > -ATKRANGE Then forwarding = True
            goingleft = dx > 0
        End If
        ' The offset is amplitude times the sine of 0.025 per tick, so one full bob takes about
        ' 251 ticks.
        mr.Y = OY + amplitude * CSng(Math.Sin(internalcounter * 0.025F))
        internalcounter = internalcounter + 1
    End Sub

    Public ReadOnly Property Position As Vector3 Implements IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Width As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property

    Public ReadOnly Property Rect As RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Public Function Harm(Q As LevelSuite, BY As ShotTypes, ISpd As Single) As Boolean Implements IMonster.Harm
        hp = hp - 1
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        ' The Opeck is added even on the hit that takes hp to 0.
        Q.Monsters.Add(New Opeck(mr.X, mr.Y))
        Return True
    End Function
End Class
End Namespace
