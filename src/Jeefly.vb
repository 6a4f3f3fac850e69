' A flying enemy that patrols left and right over a fixed distance, animates through four frames,
' and, while intact, fires an aimed shot and then a two-shot spread on a 320-frame cycle. Harm
' subtracts no health. Instead it switches the enemy into one of two states that Move then plays
' out: a Screwer hit makes it sink slowly and stop firing, and any other hit makes it fall and
' explode on the first level geometry it touches. Dead reports true once kill is set, once the box
' passes the left edge, or once its top drops below 800.
Imports System
Imports System.Drawing
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3
Public Class Jeefly
    Implements IMonster
    Private mr As RectangleF
    Private internalcounter As Integer
    Private goingleft As Boolean
    Private screwed As Boolean
    Private destroy As Boolean
    Private kill As Boolean
    Private spd As Single
    Private range As Integer
    Private rangectr As Single 'after reaching 0, reverse direction
    ''' <summary>
    ''' Frame count for the firing cycle; after destroy is set, it drives the fall speed and a timed
    ''' explosion instead.
    ''' </summary>
    Private shottimer As Integer
    Const MYWIDTH As Integer = 32
    Const MYHEIGHT As Integer = 32
    Public Sub New(ByVal Xo As Integer, ByVal Yo As Integer, ByVal HoverRange As Integer, ByVal Speed As Single)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        range = HoverRange
        spd = Speed
        goingleft = False
        internalcounter = 0
        ' Frames per leg: a range of 64 at speed 2 gives 32 frames of 2 units each, so the enemy
        ' covers 64 units before it turns.
        rangectr = range / spd
    End Sub
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return (mr.Right < 0 OrElse mr.Top > 800 OrElse kill)
    End Function
    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function
    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        If goingleft Then
            mr.Offset(-spd, 0)
        Else
            mr.Offset(spd, 0)
        End If
        ' A Screwer hit adds a steady sink of 1 unit per frame, and the patrol carries on at the
        ' same time.
        If screwed Then
            mr.Offset(0, 1)
        End If
        rangectr -= 1
        If rangectr <= 0 Then
            goingleft = Not goingleft
            rangectr = range / spd
        End If
        ' Cycles from 0 to 7; Draw halves the value, so each of the four frames shows for two
        ' ticks.
        internalcounter += 1
        If internalcounter >= 4 * 2 Then
            internalcounter = 0
        End If
        shottimer += 1
        If destroy Then
            ' Drops shottimer Mod 5 units this frame, from 0 to 4, which gives an uneven fall. An
            ' explosion also plays when the count passes 80, which happens only if the hit came
            ' while shottimer was below 80. The firing branch is skipped from now on.
            mr.Offset(0, shottimer Mod 5)
            If shottimer = 80 Then Q.AddExplosion(mr.X, mr.Y)
            ' Touching any of the six level rectangle lists sets kill. Each overlapping rectangle
            ' adds its own explosion, so a box that touches two walls spawns two.
            For Each [oR] As RectangleF In Q.Walls
                If [oR].IntersectsWith(mr) Then
                    kill = True
                    Q.AddExplosion(mr.X, mr.Y)
                End If
            Next
            For Each [oR] As RectangleF In Q.Extrawalls
                If [oR].IntersectsWith(mr) Then
                    kill = True
                    Q.AddExplosion(mr.X, mr.Y)
                End If
            Next
            For Each [oR] As RectangleF In Q.Groundwalls
                If [oR].IntersectsWith(mr) Then
                    kill = True
                    Q.AddExplosion(mr.X, mr.Y)
                End If
            Next
            For Each [oR] As RectangleF In Q.Crates
                If [oR].IntersectsWith(mr) Then
                    kill = True
                    Q.AddExplosion(mr.X, mr.Y)
                End If
            Next
            For Each [oR] As RectangleF In Q.Glasses
                If [oR].IntersectsWith(mr) Then
                    kill = True
                    Q.AddExplosion(mr.X, mr.Y)
                End If
            Next
            For Each [oR] As RectangleF In Q.CrossStays
                If [oR].IntersectsWith(mr) Then
                    kill = True
                    Q.AddExplosion(mr.X, mr.Y)
                End If
            Next
        Else
            ' The aim uses the difference between the two top-left corners, so the shot, at 3
            ' units per frame, leaves from the enemy's (+16, +16) point and heads toward the
            ' player's corner.
            If shottimer = 160 Then
                Dim dx As Single = R.X - mr.X
                Dim dy As Single = R.Y - mr.Y
                Dim angle As Double = Math.Atan2(dy, dx)
                Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, 3 * Math.Cos(angle), 3 * Math.Sin(angle), 0, 0, 160))
            ElseIf shottimer = 160 + 40 Then
                Dim dx As Single = R.X - mr.X
                Dim dy As Single = R.Y - mr.Y
                Dim angle As Double = Math.Atan2(dy, dx)
                ' Forty frames after the first shot, two shots spread 0.25 radians to either side
                ' of a freshly computed aim; at 320 the cycle starts again.
                Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, 3 * Math.Cos(angle - 0.25), 3 * Math.Sin(angle - 0.25), 0, 0, 160))
                Q.Monsters.Add(New Bullet(mr.X + 16, mr.Y + 16, 3 * Math.Cos(angle + 0.25), 3 * Math.Sin(angle + 0.25), 0, 0, 160))
            ElseIf shottimer = 160 * 2 Then
                shottimer = 0
            End If
        End If
    End Sub
    Public Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Select Case (internalcounter >> 1)
            Case 0
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1 / 4, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1 / 4, 1)
            Case 1
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 1 / 4, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 1 / 4, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 2 / 4, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 2 / 4, 1)
            Case 2
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 2 / 4, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 2 / 4, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 3 / 4, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 3 / 4, 1)
            Case 3
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 3 / 4, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 3 / 4, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 4 / 4, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 4 / 4, 1)
        End Select
    End Sub
    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return MonsterType.Jeefly
        End Get
    End Property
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
        If BY = ShotTypes.Screwer Then
            screwed = True
            ' Setting the timer to 700 puts it past 160, 200 and 320. Because those checks test
            ' for equality while the count keeps rising, this enemy does not fire again.
            shottimer = 700
            Q.SonicEvents.Add(SonicEventType.ShotRavage)
        Else
            ' Any other shot only marks the enemy for destruction and plays no sound here; Move
            ' handles the fall and the explosion.
            destroy = True
        End If
        Return True
    End Function
End Class
End Namespace
