' A monster driven by a five-state machine in Move: it waits perched until the rectangle passed to
' Move comes near, falls under gravity, and lands on the first qualifying surface. On landing it
' releases eight Aquabullets. It then plays two fixed-length animations, shrinks to its walking
' size, and paces back and forth between the landed surface's left and right edges. Draw reads the
' same state and internalcounter to pick a texture row and frame for each state. Height and Width
' follow the state so they match the rectangle Move keeps. Two Harm calls kill it.
Option Explicit On 

Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D


Namespace Project3
Public Class SalkScorpion
    Implements IMonster

    ''' <summary>
    ''' Move only ever advances in the order Perched, Falling, Deploying, Initializing, Walking. No
    ''' state is returned to.
    ''' </summary>
    Private Enum SalkStates
        Perched
        Falling
        Deploying
        Initializing
        Walking
    End Enum


    Private mr As RectangleF
    Private hp As Integer
    Private state As SalkStates
    Private internalcounter As Integer
    Private fallspeed As Single
    ''' <summary>
    ''' These hold the left and right edges of the surface landed on, and they bound the walk.
    ''' </summary>
    Private le As Single
    Private re As Single
    Private goingleft As Boolean

    Private Const PERCHWIDTH As Single = 24
    Private Const PERCHHEIGHT As Single = 38

    Private Const LANDWIDTH As Single = 30
    Private Const LANDHEIGHT As Single = 22

    Private Const GRAVITY As Single = 0.5

    ''' <summary>
    ''' This sets the half-width and half-height of the box around the perched position that starts
    ''' the fall.
    ''' </summary>
    Private Const XAZ As Single = 72.0F
    Private Const YAZ As Single = 180.0F

    Public Sub New(Xo As Single, Yo As Single)
        mr = New RectangleF(Xo, Yo, PERCHWIDTH, PERCHHEIGHT)
        hp = 2
        state = SalkStates.Perched
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function

    Public Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Dim I As Single

        Select Case state
            Case SalkStates.Perched
                ' The counter cycles through 8 frames of 4 ticks each, with each frame taking 1/8
                ' of the texture width. The row spans the top 38/128 of the height, matching
                ' PERCHHEIGHT.
                I = (internalcounter Mod 32) \ 4
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, &HFFFFFFFF, 0.125F * I, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, &HFFFFFFFF, 0.125F * I, 38.0F / 128)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, &HFFFFFFFF, 0.125F * (I + 1), 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, &HFFFFFFFF, 0.125F * (I + 1), 38 / 128.0F)
            Case SalkStates.Falling
                ' The fall uses one fixed frame, the fifth column from 0.5 to 0.625.
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, &HFFFFFFFF, 0.5F, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, &HFFFFFFFF, 0.5F, 38 / 128.0F)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, &HFFFFFFFF, 5 / 8.0F, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, &HFFFFFFFF, 5 / 8.0F, 38 / 128.0F)
            Case SalkStates.Deploying
                I = internalcounter \ 4
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, &HFFFFFFFF, 0.125F * I, 38 / 128.0F)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, &HFFFFFFFF, 0.125F * I, 76 / 128.0F)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, &HFFFFFFFF, 0.125F * (I + 1), 38 / 128.0F)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, &HFFFFFFFF, 0.125F * (I + 1), 76 / 128.0F)
            Case SalkStates.Initializing
                I = internalcounter \ 4
                ' Frames here are 0.15625 of the texture width. The row from 76/128 to 98/128 is
                ' 22 high, matching LANDHEIGHT.
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, &HFFFFFFFF, 0.15625F * I, 76 / 128.0F)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, &HFFFFFFFF, 0.15625F * I, 98 / 128.0F)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, &HFFFFFFFF, 0.15625F * (I + 1), 76 / 128.0F)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, &HFFFFFFFF, 0.15625F * (I + 1), 98 / 128.0F)
            Case SalkStates.Walking
                If goingleft Then
                    ' Backslash binds tighter than Mod, so this is (internalcounter \ 2) Mod 2.
                    ' The frame flips every 2 ticks: columns 0 and 1 face left, and columns 2 and
                    ' 3 face right.
                    I = internalcounter \ 2 Mod 2
                Else
                    I = 2 + internalcounter \ 2 Mod 2
                End If
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, &HFFFFFFFF, 0.15625F * I, 98.0F / 128)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, &HFFFFFFFF, 0.15625F * I, 120 / 128.0F)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, &HFFFFFFFF, 0.15625F * (I + 1), 98 / 128.0F)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, &HFFFFFFFF, 0.15625F * (I + 1), 120 / 128.0F)
        End Select
    End Sub

    Public Function Harm(Q As LevelSuite, BY As ShotTypes, ISpd As Single) As Boolean Implements IMonster.Harm
        hp = hp - 1
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True
    End Function

    Public ReadOnly Property Height As Single Implements IMonster.Height
        Get
            ' The landed size is reported only once Move has resized the rectangle at the end of
            ' Deploying. During Deploying the rectangle is still 24 by 38.
            If state = SalkStates.Walking OrElse state = SalkStates.Initializing Then Return LANDHEIGHT Else Return PERCHHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID As Integer Implements IMonster.ID
        Get
            Return 37
        End Get
    End Property

    Public Function IntersectsWith(R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(R As RectangleF, Q As LevelSuite) Implements IMonster.Move
        Select Case state
            Case SalkStates.Perched
                internalcounter = internalcounter + 1
                ' The comparison uses the top-left corners of both rectangles with strict bounds.
                ' For example, a gap of 50 horizontally and 100 vertically starts the fall.
                If mr.X - R.X < XAZ AndAlso R.X - mr.X < XAZ AndAlso mr.Y - R.Y < YAZ AndAlso R.Y - mr.Y < YAZ Then state = SalkStates.Falling
            Case SalkStates.Falling
                Dim surface As RectangleF
                ' Speed grows by 0.5 each tick before the move, so the first tick drops 0.5 and
                ' the tenth drops 5.
                fallspeed = fallspeed + GRAVITY
                mr.Offset(0, fallspeed)
                For Each surface In Q.Platforms
                    ' A platform catches the scorpion only if its bottom crossed the platform top
                    ' during this tick, with 0.5 of slack. Example: fallspeed 3 and a bottom
                    ' moving from 98 to 101 over a top at 100 gives 101 >= 100 and 97.5 <= 100. A
                    ' scorpion already below a platform's top falls through it.
                    If mr.Bottom >= surface.Top AndAlso mr.Bottom - fallspeed - GRAVITY <= surface.Top Then
                        If mr.Left < surface.Right AndAlso mr.Right > surface.Left Then
                            state = SalkStates.Deploying
                            fallspeed = 0
                            internalcounter = 0
                            le = surface.Left
                            re = surface.Right
                            ' The bottom snaps exactly onto the surface top, so an overshoot of up
                            ' to one tick's fall is removed.
                            mr.Offset(0, surface.Top - mr.Bottom)
                            ' The spawn point is offset (12, 19) from the top-left, which is the
                            ' centre of the 24 by 38 perched box. Across the eight calls, the
                            ' third and fourth arguments run through unit vectors at 45 degree
                            ' steps.
                            Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, 1, 0, 0, 0, 240))
                            Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, 0, 1, 0, 0, 240))
                            Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, -1, 0, 0, 0, 240))
                            Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, 0, -1, 0, 0, 240))
                            Dim cos45 = CSng(Math.Cos(Math.PI / 4))
                            Dim sin45 = CSng(Math.Sin(Math.PI / 4))
                            Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, cos45, sin45, 0, 0, 240))
                            Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, sin45, -cos45, 0, 0, 240))
                            Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, -cos45, -sin45, 0, 0, 240))
                            Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, -sin45, cos45, 0, 0, 240))
                            ' The first surface landed on ends the fall, so one burst is fired and
                            ' le and re are that surface's.
                            Exit Select
                        End If
                    End If
                Next
                For Each surface In Q.Walls
                    ' Walls, Groundwalls, Extrawalls and EyeBeams are checked with a 4-unit strip
                    ' along the scorpion's bottom, so any overlap lands it regardless of fall
                    ' direction. Exit Select skips every later list, which gives platforms
                    ' priority, then these lists in order.
                    If RectangleF.FromLTRB(mr.Left, mr.Bottom - 4, mr.Right, mr.Bottom).IntersectsWith(surface) Then
                        state = SalkStates.Deploying
                        fallspeed = 0
                        internalcounter = 0
                        le = surface.Left
                        re = surface.Right
                        mr.Offset(0, surface.Top - mr.Bottom)
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, 1, 0, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, 0, 1, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, -1, 0, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, 0, -1, 0, 0, 240))
                        Dim cos45 = CSng(Math.Cos(Math.PI / 4))
                        Dim sin45 = CSng(Math.Sin(Math.PI / 4))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, cos45, sin45, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, sin45, -cos45, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, -cos45, -sin45, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, -sin45, cos45, 0, 0, 240))
                        Exit Select
                    End If
                Next
                For Each surface In Q.Groundwalls
                    If RectangleF.FromLTRB(mr.Left, mr.Bottom - 4, mr.Right, mr.Bottom).IntersectsWith(surface) Then
                        state = SalkStates.Deploying
                        fallspeed = 0
                        internalcounter = 0
                        le = surface.Left
                        re = surface.Right
                        mr.Offset(0, surface.Top - mr.Bottom)
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, 1, 0, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, 0, 1, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, -1, 0, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, 0, -1, 0, 0, 240))
                        Dim cos45 = CSng(Math.Cos(Math.PI / 4))
                        Dim sin45 = CSng(Math.Sin(Math.PI / 4))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, cos45, sin45, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, sin45, -cos45, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, -cos45, -sin45, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, -sin45, cos45, 0, 0, 240))
                        Exit Select
                    End If
                Next
                For Each surface In Q.Extrawalls
                    If RectangleF.FromLTRB(mr.Left, mr.Bottom - 4, mr.Right, mr.Bottom).IntersectsWith(surface) Then
                        state = SalkStates.Deploying
                        fallspeed = 0
                        internalcounter = 0
                        le = surface.Left
                        re = surface.Right
                        mr.Offset(0, surface.Top - mr.Bottom)
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, 1, 0, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, 0, 1, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, -1, 0, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, 0, -1, 0, 0, 240))
                        Dim cos45 = CSng(Math.Cos(Math.PI / 4))
                        Dim sin45 = CSng(Math.Sin(Math.PI / 4))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, cos45, sin45, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, sin45, -cos45, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, -cos45, -sin45, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, -sin45, cos45, 0, 0, 240))
                        Exit Select
                    End If
                Next
                For Each surface In Q.EyeBeams
                    If RectangleF.FromLTRB(mr.Left, mr.Bottom - 4, mr.Right, mr.Bottom).IntersectsWith(surface) Then
                        state = SalkStates.Deploying
                        fallspeed = 0
                        internalcounter = 0
                        le = surface.Left
                        re = surface.Right
                        mr.Offset(0, surface.Top - mr.Bottom)
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, 1, 0, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, 0, 1, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, -1, 0, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, 0, -1, 0, 0, 240))
                        Dim cos45 = CSng(Math.Cos(Math.PI / 4))
                        Dim sin45 = CSng(Math.Sin(Math.PI / 4))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, cos45, sin45, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, sin45, -cos45, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, -cos45, -sin45, 0, 0, 240))
                        Q.Monsters.Add(New Aquabullet(mr.X + 12, mr.Y + 19, -sin45, cos45, 0, 0, 240))
                        Exit Select
                    End If
                Next
            Case SalkStates.Deploying
                internalcounter = internalcounter + 1
                ' The check is made after the increment, so Deploying lasts 17 Move ticks.
                If internalcounter >= 17 Then
                    state = SalkStates.Initializing
                    internalcounter = 0
                    mr.Width = LANDWIDTH
                    mr.Height = LANDHEIGHT
                    ' The height drops from 38 to 22, a difference of 16, so this offset keeps the
                    ' bottom on the surface. The left edge stays put, so the box grows 6 to the
                    ' right.
                    mr.Offset(0, 16)
                End If
            Case SalkStates.Initializing
                internalcounter = internalcounter + 1
                If internalcounter >= 17 Then
                    state = SalkStates.Walking
                    internalcounter = 0
                    ' The walking direction is chosen once, toward the rectangle's X at this
                    ' moment. After that only the surface edges reverse it.
                    goingleft = R.X < mr.X
                End If
            Case SalkStates.Walking
                internalcounter = internalcounter + 1
                If goingleft Then
                    mr.Offset(-1.5F, 0)
                    ' The step is 1.5 with no clamp, so the scorpion can pass an edge by up to 1.5
                    ' before turning on the same tick.
                    If mr.Left <= le Then goingleft = False
                Else
                    mr.Offset(1.5F, 0)
                    If mr.Right >= re Then goingleft = True
                End If
        End Select
    End Sub

    Public ReadOnly Property Position As Vector3 Implements IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Rect As RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Public ReadOnly Property Width As Single Implements IMonster.Width
        Get
            ' Like Height, this follows the state rather than reading the rectangle, and it
            ' matches it in every state.
            If state = SalkStates.Walking OrElse state = SalkStates.Initializing Then Return LANDWIDTH Else Return PERCHWIDTH
        End Get
    End Property
End Class
End Namespace
