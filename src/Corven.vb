' Builds a monster that rests with its top on a ceiling's bottom. When rectangle R comes within
' range and below it, it swoops down, swings up and down once, and then returns to rest. Move
' drives a five-state machine that changes only Y, through a speed ramped by 0.125 per tick. While
' R is in range but not below, it instead fires a DirectBullet every 300 in-range ticks. Harm
' removes one of its two hit points for any shot type.
Imports System
Imports System.Drawing
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3
Public Class Corven
    Implements IMonster

#Region "Constants"
    Private Const MYHEIGHT As Single = 20
    Private Const MYWIDTH As Single = 32
    ''' <summary>
    ''' Move tests the range on one side only, as mr.X - R.X &lt; 160, which also holds whenever R
    ''' is to the right.
    ''' </summary>
    Private Const ATKRANGE As Single = 160
#End Region

#Region "Variables"
    Private mr As RectangleF
    Private goingleft As Boolean
    Private spd As Single
    Private state As CorvenStates
    Private internalcounter As Integer
    ''' <summary>
    ''' Resting Y, taken from the ceiling's bottom. Rerising snaps back to it.
    ''' </summary>
    Private oy As Single
    ''' <summary>
    ''' Chooses which quarter of the texture strip Draw uses. It starts at 0.
    ''' </summary>
    Private frame As Integer
    Private hp As Integer
#End Region

    Public Sub New(ByVal Ceiling As RectangleF, ByVal LeftOffset As Integer)
        mr = New RectangleF(Ceiling.Left + LeftOffset, Ceiling.Bottom, MYWIDTH, MYHEIGHT)
        oy = Ceiling.Bottom
        hp = 2
        frame = 0
        state = CorvenStates.Waiting
    End Sub
    Private Enum CorvenStates
        Waiting
        Dropping
        Rising
        Redropping
        Rerising
    End Enum

#Region "Properties"
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function
    Public Sub Draw(ByRef vs() As Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' Each frame spans a quarter of the texture width, from 0–0.25 for frame 0 up to 0.75–1
        ' for frame 3. Any other value writes no vertices.
        Select Case frame
            Case 0
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.25, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.25, 1)
            Case 1
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.25, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.25, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.5, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.5, 1)
            Case 2
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.5, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.5, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 0.75, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 0.75, 1)
            Case 3
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0.75, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0.75, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
        End Select
    End Sub
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        ' Every shot type costs one point and reports a hit, so two hits kill.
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
            Return 33
        End Get
    End Property
    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return R.IntersectsWith(mr)
    End Function
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        Select Case state
            Case CorvenStates.Waiting
                If mr.X - R.X < ATKRANGE Then
                    ' A larger Y means R is lower. If R is not below, the counter advances only on
                    ' these in-range ticks, fires at 300 and resets.
                    If mr.Y < R.Y Then
                        state = CorvenStates.Dropping
                    Else
                        internalcounter += 1
                        If internalcounter = 300 Then
                            Q.Monsters.Add(New DirectBullet(mr.X + 10, mr.Y, R, 2, 100))
                            internalcounter = 0
                        End If
                    End If
                End If
            Case CorvenStates.Dropping
                ' Speed starts at 0 and is capped at 4, which takes 32 ticks. The fall continues
                ' until the top reaches R's top Y.
                If spd < 4 Then spd += 0.125
                mr.Y += spd
                If mr.Y >= R.Y Then state = CorvenStates.Rising
            Case CorvenStates.Rising
                ' The speed changes before both the move and the state check, so the switching
                ' tick still moves. Going from 4 to -4 takes 64 ticks and turns the fall into a
                ' rise.
                spd -= 0.125
                If spd <= -4 Then state = CorvenStates.Redropping
                mr.Y += spd
            Case CorvenStates.Redropping
                spd += 0.125
                ' Mirrors Rising: for example, 64 ticks from -4 back to 4.
                If spd >= 4 Then state = CorvenStates.Rerising
                mr.Y += spd
            Case CorvenStates.Rerising
                ' Rises at up to 4 per tick until it passes oy. Zeroing the speed there lets the
                ' next Dropping ramp from 0 again.
                If spd > -4 Then spd -= 0.125
                mr.Y += spd
                If mr.Y <= oy Then
                    state = CorvenStates.Waiting
                    mr.Y = oy
                    spd = 0
                End If
        End Select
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
