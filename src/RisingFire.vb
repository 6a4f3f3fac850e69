' A fixed emitter standing on top of a base rectangle and alternating between rest and shooting.
' Move counts ticks in internalcounter: after 20 at rest it fires one Bullet and switches to
' shooting, and after 80 it switches back. The first bullet comes on the 21st Move, then one every
' 100 Moves. Draw picks a third of the texture from the same flag and counter. Harm reacts per
' shot type, and one type heals it and restarts the cycle.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Namespace Project3

Public Class RisingFire
    Implements IMonster

    Dim mr As RectangleF
    Dim internalcounter As Integer
    ''' <summary>
    ''' False while resting. Each phase counts internalcounter up from 0.
    ''' </summary>
    Dim shooting As Boolean
    Dim hp As Integer
    Private Const MYWIDTH As Integer = 24
    Private Const MYHEIGHT As Integer = 26
    Private Const TIMEOUT As Integer = 80
    Private Const RESTTIMEOUT As Integer = 20
    Private Const SHOTDX As Single = 5.0F
    Public Sub New(ByVal BaseRect As RectangleF, ByVal LeftOffset As Single)
        ' Its bottom edge sits on BaseRect.Top. For example, BaseRect at (100, 300) with offset 10
        ' gives (110, 274, 24, 26).
        mr = New RectangleF(BaseRect.X + LeftOffset, BaseRect.Top - MYHEIGHT, MYWIDTH, MYHEIGHT)
        hp = 2
    End Sub

    Function Dead() As Boolean Implements IMonster.Dead
        Return (hp <= 0)
    End Function

    Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        If shooting Then
            ' While shooting, counter values up to 20 show the middle third and later values the
            ' right third. Rest always shows the left third.
            If internalcounter > RESTTIMEOUT Then
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.667F, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.667F, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
            Else
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.333F, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.333F, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.667F, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.667F, 1)
            End If
        Else
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.333F, 0)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.333F, 1)
        End If
    End Sub

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 12
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        If shooting Then
            ' The shooting phase ends when the counter reaches 80. The reset to 0 followed by the
            ' increment below leaves the counter at 1 when the next phase begins.
            If internalcounter >= TIMEOUT Then
                shooting = False
                internalcounter = 0
            End If
        Else
            If internalcounter >= RESTTIMEOUT Then
                shooting = True
                internalcounter = 0
                ' The bullet starts 5 units in from the left edge at the top. It also receives
                ' TIMEOUT, the same 80 that bounds the shooting phase.
                Q.Monsters.Add(New Bullet(mr.Left + SHOTDX, mr.Top, 0.0F, -3.0F, 0, 0, TIMEOUT))
            End If
        End If
        ' The increment comes after the checks, so a phase switch and its reset happen on the same
        ' call.
        internalcounter = internalcounter + 1
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0.0F)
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
        Select Case BY
            Case ShotTypes.Aquabullet
                hp = hp - 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Screwer
                ' Screwer raises hp by 3 and puts it back at rest with the counter already at
                ' RESTTIMEOUT, so the next Move fires at once.
                hp = hp + 3
                shooting = False
                internalcounter = RESTTIMEOUT
                Q.SonicEvents.Add(SonicEventType.ShotRavage)
                Return True
            Case ShotTypes.Corkwheel
                hp = hp - 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Stonebullet
                hp = hp - 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.ForceMod
                ' Removing 3 at once is more than the starting 2, so one ForceMod hit is enough.
                hp = hp - 3
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Napalm
                hp = hp - 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Plasma
                hp = hp - 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case Else
                ' Every branch, including this default, returns True, whereas MotionDetector
                ' returns False for types it ignores.
                Q.SonicEvents.Add(SonicEventType.ShotDefend)
                Return True
        End Select
    End Function
End Class

End Namespace
