' Builds a monster that hangs from a ceiling and drops when rectangle R comes within 60 units
' horizontally. It lands on the first surface it meets in the level's collision lists, then climbs
' back to its ceiling height. Move runs a three-state machine and advances internalcounter on
' every call. Draw uses that counter to alternate between two texture halves, and each landing
' resets it. Only Pearl shots harm it, and three of them kill it.
Imports System
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3
Public Class Horion
    Implements IMonster

#Region "Constants"
    Private Const MYHEIGHT As Single = 18
    Private Const MYWIDTH As Single = 32
    ''' <summary>
    ''' Waiting checks both directions, so the horizontal gap must be under 60 on either side.
    ''' </summary>
    Private Const ATKRANGE As Single = 60
#End Region

#Region "Variables"
    Private mr As RectangleF
    Private goingleft As Boolean
    Private spd As Single
    Private state As HoroStates
    Private internalcounter, hp As Integer
    ''' <summary>
    ''' Resting Y, taken from the ceiling's bottom. Rising stops once Y reaches it.
    ''' </summary>
    Private oy As Single
#End Region

    ''' <summary>
    ''' spd drives both phases: the drop moves 2 * spd per tick and the climb moves spd, so Speed 3
    ''' falls 6 and rises 3 per tick.
    ''' </summary>
    Public Sub New(ByVal Ceiling As RectangleF, ByVal LeftOffset As Single, ByVal Speed As Single)
        mr = New RectangleF(Ceiling.Left + LeftOffset, Ceiling.Bottom, MYWIDTH, MYHEIGHT)
        oy = Ceiling.Bottom
        state = HoroStates.Waiting
        spd = Speed
        hp = 3
    End Sub
    Private Enum HoroStates
        Waiting
        Dropping
        Rising
    End Enum

#Region "Properties"
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function
    Public Sub Draw(ByRef vs() As Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Dim T1, T2 As Single
        ' Counts 0–3 show the left half and counts 4–7 the right half, repeating every 8 ticks.
        If internalcounter Mod 8 >= 4 Then
            T1 = 0.5
            T2 = 1
        Else
            T1 = 0
            T2 = 0.5
        End If
        vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, T1, 0)
        vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, T1, 1)
        vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, T2, 0)
        vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, T2, 1)
    End Sub
    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 17
        End Get
    End Property
    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return R.IntersectsWith(mr)
    End Function
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        Dim rx As Single = mr.X - R.X

        ' The counter advances before the state logic on every call, including while waiting, so
        ' the animation keeps running.
        internalcounter += 1
        Select Case state
            Case HoroStates.Waiting
                If rx < ATKRANGE AndAlso -rx < ATKRANGE Then
                    state = HoroStates.Dropping
                End If
            Case HoroStates.Dropping
                mr.Y += 2 * spd
                For Each Y As RectangleF In Q.Platforms
                    ' Together the two comparisons require this tick's step to have reached or
                    ' crossed Y.Top, so a platform ends the drop whenever a step passes its top. The
                    ' lists below use overlap instead.
                    If mr.Bottom >= Y.Top AndAlso mr.Bottom - 2 * spd <= Y.Top AndAlso mr.Left < Y.Right AndAlso _
                              mr.Right > Y.Left Then
                        state = HoroStates.Rising
                        ' Resetting the counter restarts the animation at its first frame on
                        ' landing.
                        internalcounter = 0
                        ' The offset puts the bottom back on the platform's top.
                        mr.Offset(0, Y.Top - mr.Bottom)
                    End If
                Next
                ' Any overlap, even from the side, lifts the bottom onto that rectangle's top. The
                ' lists are checked in order without stopping, so when several hits occur in one
                ' tick, each later one re-offsets from where the earlier one left it.
                For Each y As RectangleF In Q.Walls
                    If mr.IntersectsWith(y) Then
                        state = HoroStates.Rising
                        internalcounter = 0
                        mr.Offset(0, y.Top - mr.Bottom)
                    End If
                Next
                For Each yy As RectangleF In Q.Crates
                    If mr.IntersectsWith(yy) Then
                        state = HoroStates.Rising
                        internalcounter = 0
                        mr.Offset(0, yy.Top - mr.Bottom)
                    End If
                Next
                For Each yy As RectangleF In Q.Extrawalls
                    If mr.IntersectsWith(yy) Then
                        state = HoroStates.Rising
                        internalcounter = 0
                        mr.Offset(0, yy.Top - mr.Bottom)
                    End If
                Next
                For Each y As RectangleF In Q.Groundwalls
                    If mr.IntersectsWith(y) Then
                        state = HoroStates.Rising
                        internalcounter = 0
                        mr.Offset(0, y.Top - mr.Bottom)
                    End If
                Next
                For Each y As RectangleF In Q.Glasses
                    If mr.IntersectsWith(y) Then
                        state = HoroStates.Rising
                        internalcounter = 0
                        mr.Offset(0, y.Top - mr.Bottom)
                    End If
                Next
                For Each y As RectangleF In Q.EyeBeams
                    If mr.IntersectsWith(y) Then
                        state = HoroStates.Rising
                        internalcounter = 0
                        mr.Offset(0, y.Top - mr.Bottom)
                    End If
                Next
                For Each y As RectangleF In Q.CrossStays
                    If mr.IntersectsWith(y) Then
                        state = HoroStates.Rising
                        internalcounter = 0
                        mr.Offset(0, y.Top - mr.Bottom)
                    End If
                Next
            Case HoroStates.Rising
                mr.Y -= spd
                ' Y is not snapped to oy, so it can end less than spd above oy, and the next drop
                ' starts from there.
                If mr.Y <= oy Then state = HoroStates.Waiting
        End Select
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
    Public ReadOnly Property Rect() As RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        If BY = ShotTypes.Pearl Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        Else
            Q.SonicEvents.Add(SonicEventType.ShotThru)
            Return False
        End If
    End Function

#End Region

End Class
End Namespace
