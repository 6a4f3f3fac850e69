' A stationary enemy that stays asleep until the player comes within horizontal range, then counts
' frames, fires Rubberet shots on a fixed beat, and goes back to sleep when the player moves away.
' Move drives this state, Draw picks one of four texture strips from the same state, and Harm
' either lowers hp or forces sleep. Only the upper half of the body, held in ir, is used for hits
' and for Rect, while mr keeps the full size for spawn points.
Imports System.Drawing
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3
Public Class Arroglestop
    Implements IMonster
    Private mr As RectangleF
    ''' <summary>
    ''' Collision box with the same origin and width as mr but half the height, so only the top 64
    ''' of the 128 units can be touched.
    ''' </summary>
    Private ir As RectangleF
    Private hp As Integer
    Private internalcounter As Integer
    ''' <summary>
    ''' True while dormant; Move clears it only when the player is near, and a Screwer hit in Harm
    ''' sets it again.
    ''' </summary>
    Private standby As Boolean
    Const MYWIDTH As Single = 32
    Const MYHEIGHT As Single = MYWIDTH * 4
    ''' <summary>
    ''' Wake distance of 6.25 * 32 = 200 units, measured between the left edges of the player rect
    ''' and mr.
    ''' </summary>
    Private Const XAZ As Single = 6.25 * MYWIDTH
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        ir = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT / 2)
        hp = 4
        standby = True
    End Sub
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return (hp <= 0)
    End Function
    ''' <summary>
    ''' Writes one four-vertex quad at vs(CI) to vs(CI+3) and changes only the u range, which picks
    ''' a quarter of the texture: 0-0.25 while asleep, 0.25-0.5 for the first 64 awake frames,
    ''' 0.5-0.75 up to frame 127, and 0.75-1 from the first shot onward.
    ''' </summary>
    Public Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        If standby Then 'STAND BY
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.25, 0)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.25, 1)
            Exit Sub
        End If
        If internalcounter < 64 Then
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.25, 0)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.25, 1)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5, 0)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5, 1)
        ElseIf internalcounter < 128 Then
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, 0)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5, 1)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.75, 0)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.75, 1)
        Else
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.75, 0)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.75, 1)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1.0, 0)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1.0, 1)
        End If
    End Sub
    ''' <summary>
    ''' Every shot type returns True. An Aquabullet costs 2 of the 4 hp, so two of them kill; a
    ''' Screwer does no damage but puts the enemy back to sleep and leaves internalcounter as it is;
    ''' any other shot costs 1.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        If BY = ShotTypes.Aquabullet Then
            hp -= 2
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            If hp <= 0 Then
                ' On death, two Napalm pieces spawn 16 units right of the left edge, with mirrored
                ' horizontal speeds of 0.1 and -0.1.
                Q.Monsters.Add(New Napalm(mr.X + 16, mr.Y, 0.1, 0, 0, 0.05, 200))
                Q.Monsters.Add(New Napalm(mr.X + 16, mr.Y, -0.1, 0, 0, 0.05, 200))
            End If
            Return True
        ElseIf BY = ShotTypes.Screwer Then
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            standby = True
            Return True
        Else
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            If hp <= 0 Then
                Q.Monsters.Add(New Napalm(mr.X + 16, mr.Y, 0.1, 0, 0, 0.05, 200))
                Q.Monsters.Add(New Napalm(mr.X + 16, mr.Y, -0.1, 0, 0, 0.05, 200))
            End If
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
            Return MonsterType.Arroglestop
        End Get
    End Property
    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return ir.IntersectsWith(R)
    End Function
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        If standby Then 'STAND BY
            ' Waking needs a distance strictly below XAZ and sleeping needs one strictly above it,
            ' so at exactly 200 units the state does not change.
            If R.X - mr.X < XAZ AndAlso mr.X - R.X < XAZ Then
                standby = False
                internalcounter = 0
            End If
            Exit Sub
        End If
        internalcounter += 1
        ' Fires at counter 128, 192, 256 and so on, and the x speed cycles with counter Mod 5: 128
        ' gives (3-2)*2 = 2, then 192 gives 0, 256 gives -2, 320 gives -4 and 384 gives 4.
        If internalcounter >= 128 AndAlso (internalcounter Mod 64) = 0 Then
            Q.Monsters.Add(New Rubberet(mr.X + 16, mr.Y, ((internalcounter Mod 5) - 2) * 2, 0, 0, 0.05, 256))
        End If
        If R.X - mr.X > XAZ OrElse mr.X - R.X > XAZ Then
            standby = True
        End If
    End Sub
    Public ReadOnly Property Position() As Vector3 Implements IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0)
        End Get
    End Property
    Public ReadOnly Property Rect() As RectangleF Implements IMonster.Rect
        Get
            Return ir
        End Get
    End Property
    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property
End Class
End Namespace
