' A small shelled creature that grows from a 9 by 9 shell to a 26 by 31 body and back again on a
' fixed frame cycle. It slides sideways toward a target once it comes within 350 units. Move
' handles both the chase and the animation, then resizes the stored rectangle to the new frame's
' Width and Height while keeping its centre in place. Because of that resize, IntersectsWith and
' Rect follow the current frame. Draw reads the same frame and timing values to pick one of seven
' texture columns. Only pearl shots hurt it.
Namespace Project3
Public Class Squirm
    Implements IMonster
    Private mr As System.Drawing.RectangleF
    Private internalcounter As Integer
    Private forwarding As Boolean       ' basically, the monster is chasing us.
    Private goingleft As Boolean

    Private OY As Single

    Private frame As Integer  ' for animation
    Private timing As Integer  ' a timer since changing frames

    Private hp As Integer

    ''' <summary>
    ''' Horizontal distance covered on each Move call while chasing.
    ''' </summary>
    Private spd As Single

    Private Const SHELLTIMER As Integer = 60   '' timeout for the shell retracting
    Private Const FULLTIMER As Integer = 40   '' timeout for the shell retracting
    Private Const ATKRANGE As Single = 350


#Region "public methods"
    Public Sub New(ByVal X As Single, ByVal Y As Single, ByVal spd As Single)

        ' Starts at 9 by 9, which is the frame 0 size, so the first resize in Move leaves it
        ' unchanged.
        mr = New System.Drawing.RectangleF(X, Y, 9, 9)

        Me.spd = spd
        ' Twenty pearl hits are needed to kill it.
        hp = 20

    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        ' Removal happens once the right edge passes x = 0, or once hp runs out.
        Return mr.Right < 0 OrElse hp <= 0   ' Dies when out of bounds or out of hp
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Dim TX1, TX2 As Single
        ' Columns are sevenths of the texture. Frames n and 10 - n share a column, so the growing
        ' sequence plays in reverse while the creature shrinks.
        Select Case frame
            Case 0
                TX1 = 0.0
                TX2 = 0.142857147
            Case 1, 9
                TX1 = 0.142857147
                TX2 = 0.2857143
            Case 2, 8
                TX1 = 0.2857143
                TX2 = 0.428571433
            Case 3, 7
                TX1 = 0.428571433
                TX2 = 0.5714286
            Case 4, 6
                TX1 = 0.5714286
                TX2 = 0.714285731
            Case 5
                ' In the fully open frame, a timing of 0 to 3 shows the sixth column and 4 to 7
                ' shows the seventh, so the image flips every four ticks.
                If (timing >> 2) Mod 2 = 0 Then
                    TX1 = 0.714285731
                    TX2 = 0.857142866
                Else
                    TX1 = 0.857142866
                    TX2 = 1
                End If
        End Select

        ' Positions are fixed and only the horizontal texture coordinates vary. Entries CI to CI +
        ' 3 are written.
        vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0, 0.0, 0.0, -1, TX1, 0.0)
        vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0, 2, 0.0, -1, TX1, 1.0)
        vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0.0, 0.0, -1, TX2, 0.0)
        vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0.0, -1, TX2, 1.0)

    End Sub

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            ' Height and Width depend on frame alone, so they change as soon as Move advances it.
            Select Case frame
                Case 0
                    Return 9
                Case 1, 9
                    Return 10
                Case 2, 8
                    Return 14
                Case 3, 7
                    Return 18
                Case 4, 6
                    Return 27
                Case 5
                    Return 31
            End Select
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return ShipIDS.Squirm
        End Get
    End Property

    ' Self explanatory
    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean _
        Implements IMonster.IntersectsWith
        Return R.IntersectsWith(mr)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        If forwarding Then
            If goingleft Then
                mr.X -= spd
            Else
                mr.X += spd
            End If

        Else    ' Decides whether or not to chase
            ' DX is positive when the monster is to the right of the target, so goingleft points
            ' it toward the target.
            Dim DX As Single = mr.X - R.X
            ' forwarding is never cleared, and goingleft stops updating once it is set. The
            ' monster therefore keeps its first direction even after it passes the target.
            If DX < ATKRANGE AndAlso DX > -ATKRANGE Then forwarding = True
            goingleft = (DX > 0)
        End If
        ' Shifting to the centre before the frame changes, then back by the new half-size
        ' afterwards, keeps the centre fixed. For example, going from frame 4 to frame 5, Y rises
        ' by 13.5 and then falls by 15.5, a net move of 2 up as the height grows from 27 to 31.
        mr.X += Width * 0.5F
        mr.Y += Height * 0.5F
        ' Display timing
        timing += 1
        ' One full cycle runs 60 ticks shelled at frame 0, 2 ticks each for frames 1 to 4, 40
        ' ticks fully open at frame 5, and 2 ticks each for frames 6 to 9. It then returns to
        ' frame 0, for 116 ticks in all.
        Select Case frame
            Case 0
                If timing >= SHELLTIMER Then
                    frame = 1
                    timing = 0
                End If
            Case 1, 2, 3, 4, 6, 7, 8
                If timing >= 2 Then
                    frame += 1
                    timing = 0
                End If
            Case 5
                If timing >= FULLTIMER Then
                    frame = 6
                    timing = 0
                End If
            Case 9
                If timing >= 2 Then
                    frame = 0
                    timing = 0
                End If
        End Select
        mr.X -= Width * 0.5F
        mr.Y -= Height * 0.5F
        ' The stored size is brought in line with the frame so that later collision tests use it.
        mr.Width = Width
        mr.Height = Height
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Select Case frame
                Case 0
                    Return 9
                Case 1, 9
                    Return 15
                Case 2, 8
                    Return 17
                Case 3, 7
                    Return 24
                Case 4, 6
                    Return 26
                Case 5
                    Return 26
            End Select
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
            ' Non-pearl shots queue a defend sound and return False without changing hp.
            Case ShotTypes.Pearl
                hp -= 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case Else
                Q.SonicEvents.Add(SonicEventType.ShotDefend)
                Return False
        End Select
    End Function
#End Region

End Class
End Namespace
