' A stationary enemy with 10 hp that fires at the player every 80 frames, but only when it sits
' above the player and within Atkrange horizontally. It guards one side at a time. internalcounter
' drives both the firing and the guarding: Draw shows one of four frames, each for 20 ticks, and
' Harm blocks shots from one direction during frames 0 and 2 and from the other direction during
' frames 1 and 3. Contact never counts, because IntersectsWith always returns False.
Option Explicit On

Imports System.Drawing
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3
Public Class Pelogic
    Implements IMonster
    Private mr As RectangleF
    Private Atkrange As Single
    Private internalcounter As Integer
    ''' <summary>
    ''' Set by a Screwer hit and never cleared; it mirrors the horizontal aim so that shots go away
    ''' from the player.
    ''' </summary>
    Private screwed As Boolean
    Private hp As Integer
    Const MYWIDTH As Single = 32
    Const MYHEIGHT As Single = 32
    Public Sub New(ByVal X As Single, ByVal Y As Single, ByVal Range As Single)
        mr = New RectangleF(X, Y, MYWIDTH, MYHEIGHT)
        Atkrange = Range
        hp = 10
    End Sub
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return (hp <= 0)
    End Function
    Public Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Dim x1, x2 As Single
        x1 = ((internalcounter \ 20) Mod 4) / 4
        x2 = x1 + 0.25
        vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, x1, 0)
        vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, x1, 1)
        vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, x2, 0)
        vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, x2, 1)
    End Sub
    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return MonsterType.Pelogic
        End Get
    End Property
    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return False
    End Function
    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' Fires at most once every 80 calls. The counter resets before the range checks, so a
        ' missed chance waits a full cycle.
        If internalcounter >= 4 * 20 Then
            internalcounter = 0
            If mr.Y < R.Y Then
                If mr.X > R.X - Atkrange AndAlso mr.X < R.X + Atkrange Then
                    ' The horizontal speed is dx divided by n, the positive root of n(n+1)/2 = dy,
                    ' where dy is the vertical gap. For example, dy 10 gives sqrt(20.25) - 0.5 =
                    ' 4, so a gap of 40 yields a speed of 10. The mr.Y < R.Y guard keeps dy
                    ' positive, which keeps n above zero.
                    If screwed Then
                        Q.Monsters.Add(New Bullet(mr.X + MYWIDTH / 4, mr.Y + MYHEIGHT / 2, (mr.X - R.X) / (CSng(Math.Sqrt(1 / 4 + 2 * (R.Y - mr.Y))) - 0.5F), 0, 0, 1, 4 * 25))
                    Else
                        Q.Monsters.Add(New Bullet(mr.X + MYWIDTH / 4, mr.Y + MYHEIGHT / 2, (R.X - mr.X) / (CSng(Math.Sqrt(1 / 4 + 2 * (R.Y - mr.Y))) - 0.5F), 0, 0, 1, 4 * 25))
                    End If
                End If
            End If
        End If
        internalcounter += 1
    End Sub
    Public ReadOnly Property Position() As Vector3 Implements IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0)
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
        ' A Screwer hit costs no hp.
        If BY = ShotTypes.Screwer Then
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            screwed = True
            Return True
        Else
            ' Mod 40 < 20 covers counters 0-19 and 40-59, the same ticks on which Draw shows
            ' frames 0 and 2. During these ticks, shots with negative ISpd are deflected; in the
            ' other half, positive ones are, and an ISpd of 0 always hurts. Every branch returns
            ' True.
            If (internalcounter Mod 40) < 20 Then
                If ISpd < 0 Then
                    Q.SonicEvents.Add(SonicEventType.ShotDefend)
                    Return True
                Else
                    hp -= 1
                    Q.SonicEvents.Add(SonicEventType.ShotHit)
                    Return True
                End If
            Else
                If ISpd > 0 Then
                    Q.SonicEvents.Add(SonicEventType.ShotDefend)
                    Return True
                Else
                    hp -= 1
                    Q.SonicEvents.Add(SonicEventType.ShotHit)
                    Return True
                End If
            End If
        End If
    End Function
End Class
End Namespace
