Option Explicit On
Option Strict On

Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3
''' <summary>
''' Cycle: the turret stays closed at least DELAYTIME frames and opens when the player is within XAZ
''' horizontally. It then stays open OPERATIONTIME frames, firing every DELAYTIME frames, and closes
''' again.
''' </summary>
Public Class ShieldTurret
    Implements IMonster

    '----------------------------------------------------------------------------------------------
    'ShieldTurret:
    'The shield turret is an enemy that has two modes: Opened and Closed.
    'When closed, it is immune to damage.
    'When opened, it is vulnerable to damage and shoots in the direction it faces.
    'A Screwer that hits it while it is open stops it from shooting.
    '----------------------------------------------------------------------------------------------
#Region "Constants"
    Private Const MYWIDTH As Single = 32
    Private Const MYHEIGHT As Single = 32
    ''' <summary>
    ''' Open frames per cycle. Shots fall at counts 64, 128 and 192, so the turret fires three times
    ''' per opening.
    ''' </summary>
    Private Const OPERATIONTIME As Integer = 256
    ''' <summary>
    ''' This is both the minimum closed time before reopening and the interval between shots.
    ''' </summary>
    Private Const DELAYTIME As Integer = 64
    ''' <summary>
    ''' Only horizontal distance is checked, so the player's height does not matter.
    ''' </summary>
    Private Const XAZ As Single = 120 'X range of awareness
#End Region
#Region "Variables"
    '----------------------------------------------------------------------------------------------
    'Variables:
    'mr is my rectangle.
    'Hp is my health points (1).
    'Goingleft: Whether I'm facing left (and shooting left).
    'Operating: Whether I'm in OPERATION mode or not.
    'Screwed: (used in special cases) Whether I've been screwed.
    '----------------------------------------------------------------------------------------------
    Private mr As RectangleF
    Private goingleft As Boolean
    Private hp As Integer
    Private internalcounter As Integer
    ''' <summary>
    ''' Once set, this is never cleared here. A screwed turret keeps opening and closing but never
    ''' fires again.
    ''' </summary>
    Private screwed As Boolean
    Private operating As Boolean
#End Region
#Region "Constructors"
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Facingleft As Boolean)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        goingleft = Facingleft
        ' With one point, any non-Screwer hit while the turret is open kills it.
        hp = 1
        operating = False
    End Sub
#End Region
#Region "Functions"
    '----------------------------------------------------------------------------------------------
    'IntersectsWith:
    'Returns true if R intersects my rectangle, returns false otherwise.
    'Draw:
    'Places the vertices in the vertex array and applies the CI.
    'Dead:
    'Returns whether the shield turret is killed (out of health).
    'Move:
    'Opens the shield turret when the player comes near, shoots while open,
    'and closes it again after a while.
    'Harm:
    'Damages the shield turret if it's open; deflects the shot if it's closed.
    '----------------------------------------------------------------------------------------------
    Public Function Dead() As Boolean Implements IMonster.Dead
        ' Only health counts; position never makes the turret dead.
        If hp <= 0 Then Return True
        Return False
    End Function
    Public Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' nergia stays 1, so the quad always spans 0 to 2.
        Dim nergia As Single = 1
        Dim T As Single, B As Single
        ' Facing left uses the top half of the texture (V 0 to 0.5), and facing right uses the
        ' bottom half.
        If goingleft Then
            T = 0.0F : B = 0.5F
        Else
            T = 0.5F : B = 1
        End If
        If operating Then
            ' Counts 1 and 2 just after opening, and 254 and 255 just before closing, show the two
            ' in-between frames. All other open counts show the fully open frame (U 0.75 to 1).
            If internalcounter = 1 OrElse internalcounter = 255 Then
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.25, T)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * nergia, 0, -1, 0.25, B)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * nergia, 0, 0, -1, 0.5, T)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * nergia, 2 * nergia, 0, -1, 0.5, B)

            ElseIf internalcounter = 2 OrElse internalcounter = 254 Then
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, T)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * nergia, 0, -1, 0.5, B)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * nergia, 0, 0, -1, 0.75, T)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * nergia, 2 * nergia, 0, -1, 0.75, B)
            Else
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.75, T)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * nergia, 0, -1, 0.75, B)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * nergia, 0, 0, -1, 1, T)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * nergia, 2 * nergia, 0, -1, 1, B)
            End If
        Else
            ' The closed frame uses U 0 to 0.25.
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, T)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * nergia, 0, -1, 0, B)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * nergia, 0, 0, -1, 0.25, T)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * nergia, 2 * nergia, 0, -1, 0.25, B)

        End If
    End Sub
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm

        ' While closed, every shot, Screwer included, is deflected with no effect.
        If operating Then
            If BY = ShotTypes.Screwer Then
                ' A Screwer stops firing but does no damage.
                screwed = True
                Q.SonicEvents.Add(SonicEventType.ShotRavage)
                Return True
            Else
                hp -= 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            End If
        End If
        ' Nothing happened; set the sonic event to "Deflect", deal with it
        Q.SonicEvents.Add(SonicEventType.ShotDefend)
        ' Always returns True, whatever happened.
        Return True

    End Function
#End Region
#Region "Properties"
    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 46
        End Get
    End Property
    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        If Not operating Then
            If internalcounter >= DELAYTIME Then
                ' Both comparisons are strict, so a player exactly 120 away does not trigger the
                ' turret.
                If mr.X - R.X < XAZ AndAlso R.X - mr.X < XAZ Then
                    operating = True
                    ' The counter is reset to 0 and then raised to 1 below, so the open phase
                    ' starts at 1, which Draw's opening frames depend on.
                    internalcounter = 0
                End If
            End If
            internalcounter += 1
        Else
            ' This fires at counts 64, 128 and 192. The 256th count closes the turret before a
            ' fourth shot.
            If (internalcounter Mod DELAYTIME = 0) AndAlso internalcounter <> 0 Then
                If screwed = False Then
                    If goingleft Then
                        ' Bullets leave the centre (16 is half of 32) at 6 per frame in the facing
                        ' direction.
                        Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, -6, 0, 0, 0, 50))
                    Else
                        Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, 6, 0, 0, 0, 50))
                    End If
                End If
            End If
            internalcounter += 1
            ' Closing resets the counter, so the turret must then stay closed DELAYTIME frames
            ' before it can reopen.
            If internalcounter >= OPERATIONTIME Then
                operating = False
                internalcounter = 0
            End If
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
