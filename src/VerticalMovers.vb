' Two walkers that pace between a left and a right X limit, stand still for a pause at each end,
' and die to one hit of any shot. Move advances a counter that Draw turns into one of six
' animation columns, using the texture's top half when facing left and its bottom half when facing
' right. LowStep is a short strip that rises 64 units and drops back during each pause. HighStep
' keeps a fixed 100-unit body: its collision test covers all of it, while Rect reports only its
' top 16 units. Each has one constructor with explicit limits and one that stands it on a source
' rectangle.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Namespace Project3
Public Class LowStep
    Implements IMonster

#Region "Private Constants"
    Private Const MYWIDTH As Integer = 15
    ''' <summary>
    ''' The walking counter runs 0 to 23; Draw shows counter/4, which gives six columns of 4 calls
    ''' each.
    ''' </summary>
    Private Const NUMFRAMES As Integer = 24
    Private Const TIMEOUT As Integer = 80   'Number of frames to stand still before switching directions
#End Region
#Region "Private Variables"
    Private mr As RectangleF
    Private internalcounter As Integer
    Private goingleft As Boolean
    ''' <summary>
    ''' True while paused at a limit; during the pause the counter runs up to TIMEOUT.
    ''' </summary>
    Private intimeout As Boolean
    Private le, re As Single
    Private spd As Single
    Private hp As Integer
#End Region
#Region "Constructors"
    Public Sub New(ByVal L As Single, ByVal T As Single, ByVal LeftEnd As Single, ByVal RightEnd As Single, ByVal MovingLeft As Boolean, ByVal Speed As Single)
        ' A 15×4 strip whose bottom edge sits at T + 15.
        mr = New RectangleF(L, T + 11, 15, 4)
        le = LeftEnd
        re = RightEnd
        goingleft = MovingLeft
        spd = Speed
        hp = 1
        ' Starts at 23 so the first walking Move wraps it to 0.
        internalcounter = NUMFRAMES - 1
    End Sub
    Public Sub New(ByVal SourceRect As RectangleF, ByVal LeftOffset As Single, ByVal MovingLeft As Boolean, ByVal Speed As Single)
        ' Stands on SourceRect with its bottom touching the source's top, LeftOffset in from its
        ' left, and patrols the source's full width.
        mr = New RectangleF(SourceRect.Left + LeftOffset, SourceRect.Top - 4, 15, 4)
        le = SourceRect.Left
        re = SourceRect.Right
        goingleft = MovingLeft
        spd = Speed
        hp = 1
        internalcounter = NUMFRAMES - 1
    End Sub
#End Region

#Region "Public Functions"
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function
    Public Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' Counter 13 gives F = 3, so u runs from 0.5 to about 0.667.
        Dim F As Integer = internalcounter >> 2
        If goingleft Then
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, CSng(F / 6), 0)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, CSng(F / 6), 0.5)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, CSng((F + 1) / 6), 0)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, CSng((F + 1) / 6), 0.5)
        Else
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, CSng(F / 6), 0.5)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, CSng(F / 6), 1)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, CSng((F + 1) / 6), 0.5)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, CSng((F + 1) / 6), 1)
        End If
    End Sub
    ''' <summary>
    ''' Any shot removes the single hit point, so one hit makes Dead true.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        hp -= 1
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True
    End Function
#End Region
#Region "Public Properties"
    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            ' Follows mr: 4 while walking, and up to 68 in the middle of a pause.
            Return mr.Height
        End Get
    End Property
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 67
        End Get
    End Property
    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' The bottom edge stays put: from counter 17 to 48 the top rises 2 per call, 32 calls or
        ' 64 units in all, and from 49 to 80 it drops by the same 32 steps, reaching height 4
        ' again as the pause ends.
        If intimeout Then
            internalcounter += 1
            If internalcounter >= 49 Then
                mr.Offset(0, 2)
                mr.Height -= 2
            ElseIf internalcounter >= 17 Then
                mr.Offset(0, -2)
                mr.Height += 2
            End If
            If internalcounter >= TIMEOUT Then intimeout = False
        Else
            If goingleft Then
                mr.Offset(-spd, 0)
                ' The test follows the step, so the walker may pass a limit by up to spd.
                ' goingleft flips at once, so Draw shows the new facing during the pause, and the
                ' increment below starts the pause count at 1.
                If mr.Left <= le Then
                    goingleft = False
                    intimeout = True
                    internalcounter = 0
                End If
            Else
                mr.Offset(spd, 0)
                If mr.Right >= re Then
                    goingleft = True
                    intimeout = True
                    internalcounter = 0
                End If
            End If
            internalcounter += 1
            ' After a pause the counter arrives here at 81 and wraps to 0.
            If internalcounter >= NUMFRAMES Then internalcounter = 0
        End If
    End Sub
    Public ReadOnly Property Position() As Vector3 Implements IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0)
        End Get
    End Property
    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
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
''' <summary>
''' Moves and pauses like LowStep but keeps its size throughout.
''' </summary>
Public Class HighStep
    Implements IMonster

#Region "Private Constants"
    Private Const MYWIDTH As Integer = 15
    Private Const MYHEIGHT As Integer = 100
    Private Const NUMFRAMES As Integer = 24
    Private Const TIMEOUT As Integer = 80   'Number of frames to stand still before switching directions
#End Region
#Region "Private Variables"
    ''' <summary>
    ''' mr is the 15×100 body used by IntersectsWith; ir is its top 16 units, returned by Rect.
    ''' </summary>
    Private mr, ir As RectangleF
    Private internalcounter As Integer
    Private goingleft As Boolean
    Private intimeout As Boolean
    Private le, re As Single
    Private spd As Single
    Private hp As Integer
#End Region
#Region "Constructors"
    Public Sub New(ByVal L As Single, ByVal T As Single, ByVal LeftEnd As Single, ByVal RightEnd As Single, ByVal MovingLeft As Boolean, ByVal Speed As Single)
        mr = New RectangleF(L, T, 15, 100)
        ' The initial top strip shares the body's top-left corner and is 16 units tall.
        ir = New RectangleF(L, T, 15, 16)
        le = LeftEnd
        re = RightEnd
        goingleft = MovingLeft
        spd = Speed
        hp = 1
        internalcounter = NUMFRAMES - 1
    End Sub
    Public Sub New(ByVal SourceRect As RectangleF, ByVal LeftOffset As Single, ByVal MovingLeft As Boolean, ByVal Speed As Single)
        ' The top sits at SourceRect.Top - 104, so the body's bottom is 4 units above the source's
        ' top edge.
        mr = New RectangleF(SourceRect.Left + LeftOffset, SourceRect.Top - 100 - 4, 15, 100)
        ir = New RectangleF(mr.X, mr.Y, mr.Width, 16)
        le = SourceRect.Left
        re = SourceRect.Right
        goingleft = MovingLeft
        spd = Speed
        hp = 1
        internalcounter = NUMFRAMES - 1
    End Sub
#End Region

#Region "Public Functions"
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function
    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' The pause only counts up to TIMEOUT; the body does not change size.
        If intimeout Then
            internalcounter += 1
            If internalcounter >= TIMEOUT Then intimeout = False
        Else
            If goingleft Then
                mr.Offset(-spd, 0)
                If mr.Left <= le Then
                    goingleft = False
                    intimeout = True
                    internalcounter = 0
                End If
            Else
                mr.Offset(spd, 0)
                If mr.Right >= re Then
                    goingleft = True
                    intimeout = True
                    internalcounter = 0
                End If
            End If
            internalcounter += 1
            If internalcounter >= NUMFRAMES Then internalcounter = 0
        End If
        ' Rebuilt on every call so the top strip follows the body after any step.
        ir = New RectangleF(mr.X, mr.Y, mr.Width, 16)
    End Sub
    Public Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Dim F As Integer = internalcounter >> 2
        If goingleft Then
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, CSng(F / 6), 0)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, CSng(F / 6), 0.5)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, CSng((F + 1) / 6), 0)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, CSng((F + 1) / 6), 0.5)
        Else
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, CSng(F / 6), 0.5)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, CSng(F / 6), 1)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, CSng((F + 1) / 6), 0.5)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, CSng((F + 1) / 6), 1)
        End If
    End Sub
#End Region
#Region "Public Properties"
    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 83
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
            Return ir
        End Get
    End Property
    ''' <summary>
    ''' As in LowStep, any shot type removes the single hit point.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        hp -= 1
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True
    End Function
#End Region

End Class
End Namespace
