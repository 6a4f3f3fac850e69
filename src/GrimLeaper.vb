' A monster that stands on a surface and hops straight up in place, taking damage only from pearl
' shots. Move alternates a 16-tick wait on the ground with a jump whose velocity starts at -16 and
' gains 1 per tick. It also records which side of the monster the target rectangle R is on. Draw
' then picks one of four texture columns from that jumping and facing state. IntersectsWith tests
' a box shrunk by 4 on every side, while Rect and Position report the full box.
Namespace Project3
Public Class GrimLeaper
    Implements IMonster
    Private mr As System.Drawing.RectangleF ' this is the rectangle itself.
    ''' <summary>
    ''' ir is rebuilt on every IntersectsWith call, so between calls it only holds the box from the
    ''' last test.
    ''' </summary>
    Private ir As System.Drawing.RectangleF ' this is an internal rectangle, used for counters
    ''' <summary>
    ''' Counts Move calls while grounded and is reset to 0 when a jump begins.
    ''' </summary>
    Private internalcounter As Integer
    Private hp As Integer

    Private goingleft As Boolean
    Private jumping As Boolean
    Private onslope As Boolean
    ''' <summary>
    ''' Vertical offset applied on each Move while jumping. It is negative while rising, since a
    ''' jump starts at INITVELOC and GRAVITY adds 1 per tick.
    ''' </summary>
    Private fallspeed As Single
    ''' <summary>
    ''' Bottom edge recorded at take-off. The jump ends when the bottom reaches this value again.
    ''' </summary>
    Private initheight As Single

    Private Const MYWIDTH As Integer = 17
    Private Const MYHEIGHT As Integer = 23
    Private Const STANDHEIGHT As Integer = (MYHEIGHT - 5)
    Private Const DIFFERENCE As Integer = 5
    Private Const GRAVITY As Single = 1
    Private Const INITVELOC As Single = -16
    Private Const TIMEOUT As Integer = 16   '' window before each jump

#Region "public methods"
    Public Sub New(ByVal SourceRect As System.Drawing.RectangleF, ByVal LeftOffset As Single)

        ' The box sits with its bottom on SourceRect.Top, shifted right by LeftOffset. For
        ' example, a SourceRect.Top of 100 gives a Top of 77 and a Bottom of 100.
        mr = New System.Drawing.RectangleF( _
            SourceRect.Left + LeftOffset, _
            SourceRect.Top - MYHEIGHT, _
            MYWIDTH, _
            MYHEIGHT)

        hp = 7

    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        If jumping Then
            ' The velocity steps are -16, -15 and so on, so after n ticks the bottom has moved
            ' -16n + n(n-1)/2. That is -136 at the peak after 16 ticks and 0 again after 33 ticks,
            ' which is when landing triggers.
            mr.Offset(0, fallspeed)
            If Me.mr.Bottom >= Me.initheight Then
                jumping = False
                ' Snaps the bottom exactly onto the take-off height in case the last step went
                ' past it.
                mr.Offset(0, initheight - mr.Bottom)
            End If
            ' Gravity is still added on the landing tick, but the next take-off resets fallspeed
            ' anyway.
            fallspeed += GRAVITY
        Else
            internalcounter += 1
            ' time for a jump, baby
            If internalcounter >= TIMEOUT Then
                Me.jumping = True
                fallspeed = INITVELOC
                initheight = mr.Bottom
                internalcounter = 0
            End If
        End If
        ' Facing is refreshed on every call, airborne or not.
        goingleft = R.Left < mr.Left
    End Sub

    ' ir is used to allow for intersections instead of what looks like intersection
    ' but isn't
    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean _
    Implements IMonster.IntersectsWith
        ' Shrinks the 17 by 23 box by 4 on every side, giving a 9 by 15 hit box.
        Me.ir = System.Drawing.RectangleF.FromLTRB( _
            mr.Left + 4, _
            mr.Top + 4, _
            mr.Right - 4, _
            mr.Bottom - 4)
        Return ir.IntersectsWith(R)
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' Each branch maps the same fixed quad to a different quarter of the texture: 0 to 0.25
        ' standing facing left, 0.25 to 0.5 jumping left, 0.5 to 0.75 standing right, and 0.75 to
        ' 1 jumping right. Entries CI to CI + 3 are overwritten, so the array must reach index CI
        ' + 3.
        If jumping AndAlso goingleft Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0, 0.0, 0.0, -1, 0.25, 0.0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0, 2, 0.0, -1, 0.25, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0.0, 0.0, -1, 0.5, 0.0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0.0, -1, 0.5, 1)
        ElseIf jumping Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0, 0.0, 0.0, -1, 0.75, 0.0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0, 2, 0.0, -1, 0.75, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0.0, 0.0, -1, 1, 0.0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0.0, -1, 1, 1)
        ElseIf goingleft Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0, 0.0, 0.0, -1, 0, 0.0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0, 2, 0.0, -1, 0, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0.0, 0.0, -1, 0.25, 0.0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0.0, -1, 0.25, 1)
        Else
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0, 0.0, 0.0, -1, 0.5, 0.0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0, 2, 0.0, -1, 0.5, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0.0, 0.0, -1, 0.75, 0.0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0.0, -1, 0.75, 1)
        End If
    End Sub

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            ' Reports 23 while airborne and 18 while grounded. The stored rectangle stays 23 tall
            ' either way.
            If jumping Then
                Return MYHEIGHT
            Else
                Return STANDHEIGHT
            End If
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return ShipIDS.GrimLeaper
        End Get
    End Property

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property

    ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Public Function Harm( _
        ByVal Q As Project3.LevelSuite, ByVal BY As Project3.ShotTypes, ByVal ISpd As Single) As Boolean _
    Implements Project3.IMonster.Harm
        ' Implements shot invulnerability
        Select Case BY
            ' Only pearl shots cost hit points, so seven of them kill it. Every other shot type
            ' queues a pass-through sound and returns False.
            Case ShotTypes.Pearl
                hp -= 1
                Q.SonicEvents.Add(Project3.SonicEventType.ShotHit)
                Return True
            Case Else
                Q.SonicEvents.Add(Project3.SonicEventType.ShotThru)
                Return False
        End Select
    End Function
#End Region

End Class
End Namespace
