' Resolves horizontal collisions of a rectangle against the level's obstacle collections in Q,
' keeps the player's height on a slope, sets up the Direct3D present parameters and fills vertex
' buffers and world matrices for coins, the player and the monsters. The two wall checks take the
' rectangle ByRef, push it out of the first obstacle it overlaps and return an AutoSuiteReturn
' describing that contact; a glass hit can also set BreakGlassIndex. AdjustPlayerHeight reads the
' slope ends and heights already stored on Player. SetupBillboard shares slot numbering across
' Bits, Mx and the vertex buffer: slot 0 is the player and slot n+1 is the n-th monster, with four
' vertices per slot.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Namespace Project3
Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Collections are scanned in a fixed order and the first overlap wins, so later collections
    ''' are never examined. Source is shifted right until its left edge sits on the obstacle's right
    ''' edge; for example, Left 100 against Right 104 gives an offset of +4. If nothing overlaps,
    ''' the function ends without a Return and yields the default AutoSuiteReturn value.
    ''' </summary>
    Private Function CheckForWalkingLeftIntoWall(ByRef Source As RectangleF, ByVal CheckGlass As Boolean) As AutoSuiteReturn
        For Each Wall In Q.Walls
            If Source.IntersectsWith(Wall) Then
                Source.Offset(Wall.Right - Source.Left, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, Wall)
            End If
        Next
        For Each Wall In Q.Extrawalls
            If Source.IntersectsWith(Wall) Then
                Source.Offset(Wall.Right - Source.Left, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, Wall)
            End If
        Next
        For Each Wall In Q.Groundwalls
            If Source.IntersectsWith(Wall) Then
                Source.Offset(Wall.Right - Source.Left, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, Wall)
            End If
        Next
        For Each Wall In Q.Crates
            If Source.IntersectsWith(Wall) Then
                Source.Offset(Wall.Right - Source.Left, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, Wall)
            End If
        Next
        For Each Wall In Q.FieldFences
            If Source.IntersectsWith(Wall) Then
                Source.Offset(Wall.Right - Source.Left, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, Wall)
            End If
        Next
        For Each Wall In Q.EyeBeams
            If Source.IntersectsWith(Wall) Then
                Source.Offset(Wall.Right - Source.Left, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, Wall)
            End If
        Next
        For Each Wall In Q.CrossStays
            If Source.IntersectsWith(Wall) Then
                Source.Offset(Wall.Right - Source.Left, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, Wall)
            End If
        Next

        For Each MobileWall In Q.Mobilewalls
            If Source.IntersectsWith(MobileWall.Loc) Then
                Source.Offset(MobileWall.Loc.Right - Source.Left, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, MobileWall.Loc)
            End If
        Next

        ' For each item the gate is tested before the switch, so the gate is reported when both
        ' overlap.
        For Each OpSw In Q.RTDs
            If Source.IntersectsWith(OpSw.Gate) Then
                Source.Offset(OpSw.Gate.Right - Source.Left, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, OpSw.Gate)
            ElseIf Source.IntersectsWith(OpSw.Switch) Then
                Source.Offset(OpSw.Switch.Right - Source.Left, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, OpSw.Switch)
            End If
        Next

        For Each OpSw In Q.Pneumos
            If Source.IntersectsWith(OpSw.Gate) Then
                Source.Offset(OpSw.Gate.Right - Source.Left, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, OpSw.Gate)
            ElseIf Source.IntersectsWith(OpSw.Switch) Then
                Source.Offset(OpSw.Switch.Right - Source.Left, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, OpSw.Switch)
            End If
        Next

        For Each Jumpboard In Q.Jumpboards
            If Source.IntersectsWith(Jumpboard.Loc) Then
                Source.Offset(Jumpboard.Loc.Right - Source.Left, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, Jumpboard.Loc)
            End If
        Next

        For Each Datablk In Q.Conveyors
            If Source.IntersectsWith(Datablk.Loc) Then
                Source.Offset(Datablk.Loc.Right - Source.Left, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, Datablk.Loc)
            End If
        Next

        For Each Slopedwall In Q.Slopedwalls
            If Slopedwall.IntersectsWith(Player.Loc) Then
                ' An up-right slope met with Source's bottom exactly at MiddleValue counts as
                ' climbing: Source is placed past the slope's right edge and MiddleValue is passed
                ' back. Any other overlap moves Source's left edge to the horizontal value
                ' HorValueForRect gives, and the returned AdjustSlope carries the moved rectangle.
                If Slopedwall.Diag = Diagonals.UpRight AndAlso Source.Bottom = Slopedwall.MiddleValue Then
                    Source.Offset(Slopedwall.R.Right - Source.Left, 0)
                    Return New AutoSuiteReturn(SuiteReturnType.SlopeClimbing, Slopedwall, Slopedwall.MiddleValue)
                Else
                    Source.Offset(Slopedwall.HorValueForRect(Source, False) - Source.Left, 0)
                    Return New AutoSuiteReturn(SuiteReturnType.AdjustSlope, Source)
                End If
            End If
        Next

        ' Glass is checked last. When CheckGlass is set, the pane's position in Q.Glasses is
        ' stored. IndexOf returns the first equal rectangle, so identical panes report the earlier
        ' index.
        For Each Wall In Q.Glasses
            If Source.IntersectsWith(Wall) Then
                Source.Offset(Wall.Right - Source.Left, 0)
                Dim ReturnObj As AutoSuiteReturn = New AutoSuiteReturn(SuiteReturnType.Wallkick, Wall)
                If CheckGlass Then BreakGlassIndex = Q.Glasses.IndexOf(Wall)
                Return ReturnObj
            End If
        Next
    End Function
    ''' <summary>
    ''' Mirror of the left check. Source is shifted left until its right edge sits on the obstacle's
    ''' left edge; for example, Right 210 against Left 200 gives an offset of -10.
    ''' </summary>
    Private Function CheckForWalkingRightIntoWall(ByRef Source As RectangleF, ByVal CheckGlass As Boolean) As AutoSuiteReturn
        For Each Wall In Q.Walls
            If Source.IntersectsWith(Wall) Then
                Source.Offset(Wall.Left - Source.Right, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, Wall)
            End If
        Next
        For Each Wall In Q.Extrawalls
            If Source.IntersectsWith(Wall) Then
                Source.Offset(Wall.Left - Source.Right, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, Wall)
            End If
        Next
        For Each Wall In Q.Groundwalls
            If Source.IntersectsWith(Wall) Then
                Source.Offset(Wall.Left - Source.Right, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, Wall)
            End If
        Next
        For Each Wall In Q.Crates
            If Source.IntersectsWith(Wall) Then
                Source.Offset(Wall.Left - Source.Right, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, Wall)
            End If
        Next
        For Each Wall In Q.FieldFences
            If Source.IntersectsWith(Wall) Then
                Source.Offset(Wall.Left - Source.Right, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, Wall)
            End If
        Next
        For Each Wall In Q.EyeBeams
            If Source.IntersectsWith(Wall) Then
                Source.Offset(Wall.Left - Source.Right, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, Wall)
            End If
        Next
        For Each Wall In Q.CrossStays
            If Source.IntersectsWith(Wall) Then
                Source.Offset(Wall.Left - Source.Right, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, Wall)
            End If
        Next

        For Each MobileWall In Q.Mobilewalls
            If Source.IntersectsWith(MobileWall.Loc) Then
                Source.Offset(MobileWall.Loc.Left - Source.Right, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, MobileWall.Loc)
            End If
        Next

        ' For each item the gate is tested before the switch, so the gate is reported when both
        ' overlap.
        For Each OpSw In Q.RTDs
            If Source.IntersectsWith(OpSw.Gate) Then
                Source.Offset(OpSw.Gate.Left - Source.Right, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, OpSw.Gate)
            ElseIf Source.IntersectsWith(OpSw.Switch) Then
                Source.Offset(OpSw.Switch.Left - Source.Right, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, OpSw.Switch)
            End If
        Next

        For Each OpSw In Q.Pneumos
            If Source.IntersectsWith(OpSw.Gate) Then
                Source.Offset(OpSw.Gate.Left - Source.Right, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, OpSw.Gate)
            ElseIf Source.IntersectsWith(OpSw.Switch) Then
                Source.Offset(OpSw.Switch.Left - Source.Right, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, OpSw.Switch)
            End If
        Next

        For Each Jumpboard In Q.Jumpboards
            If Source.IntersectsWith(Jumpboard.Loc) Then
                Source.Offset(Jumpboard.Loc.Left - Source.Right, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, Jumpboard.Loc)
            End If
        Next

        For Each Datablk In Q.Conveyors
            If Source.IntersectsWith(Datablk.Loc) Then
                Source.Offset(Datablk.Loc.Left - Source.Right, 0)
                Return New AutoSuiteReturn(SuiteReturnType.Wallkick, Datablk.Loc)
            End If
        Next

        For Each Slopedwall In Q.Slopedwalls
            If Slopedwall.IntersectsWith(Source) Then
                ' An up-left slope with Source's bottom exactly at MiddleValue counts as climbing
                ' and places Source before the slope's left edge. Otherwise the right edge is
                ' moved to HorValueForRect(Source, True).
                If Slopedwall.Diag = Diagonals.UpLeft AndAlso Source.Bottom = Slopedwall.MiddleValue Then
                    Source.Offset(Slopedwall.R.Left - Source.Right, 0)
                    Return New AutoSuiteReturn(SuiteReturnType.SlopeClimbing, Slopedwall, Slopedwall.MiddleValue)
                Else
                    Source.Offset(Slopedwall.HorValueForRect(Source, True) - Source.Right, 0)
                    Return New AutoSuiteReturn(SuiteReturnType.AdjustSlope, Source)
                End If
            End If
        Next

        For Each Wall In Q.Glasses
            If Source.IntersectsWith(Wall) Then
                Source.Offset(Wall.Left - Source.Right, 0)
                Dim ReturnObj As AutoSuiteReturn = New AutoSuiteReturn(SuiteReturnType.Wallkick, Wall)
                If CheckGlass Then BreakGlassIndex = Q.Glasses.IndexOf(Wall)
                Return ReturnObj
            End If
        Next
    End Function
    ''' <summary>
    ''' Linearly interpolates the player's bottom between LH at LeftEnd and RH at RightEnd. OldPL is
    ''' the rectangle before the move and is read only when the player has passed an end of the
    ''' slope. Nothing happens unless Player.OnSlope is set.
    ''' </summary>
    Private Sub AdjustPlayerHeight(ByVal OldPL As RectangleF)
        If Player.OnSlope Then
            ' When LH exceeds RH, the player's right edge is sampled; otherwise the left edge is
            ' sampled.
            If Player.LH > Player.RH Then
                Dim OldXPoint As Single = Player.Loc.Right
                ' y is the fraction of the way along the slope. Example: LeftEnd 100, RightEnd 164
                ' and Loc.Right 132 give y = 0.5; with LH 200 and RH 168 the bottom becomes 200 +
                ' CInt(0.5 * -32) = 184, so Loc.Y = 184 - Height.
                Dim y As Double = (OldXPoint - Player.LeftEnd) / (Player.RightEnd - Player.LeftEnd)
                If y < 0 Then
                    Player.Loc.Y = Player.LH - Player.Loc.Height
                ElseIf y < 1 Then
                    Player.Loc.Y = Player.LH - Player.Loc.Height + CInt(y * (Player.RH - Player.LH))
                Else
                    ' The player is past the right end. If the previous position was still short
                    ' of it (x < 1), the bottom snaps to RH, LeftEnd is set 16 units left of
                    ' RightEnd and the slope is left; otherwise the bottom stays clamped to RH.
                    Dim x As Double = (OldPL.Right - Player.LeftEnd) / (Player.RightEnd - Player.LeftEnd)
                    If x < 1 Then
                        Player.Loc.Offset(0, Player.RH - Player.Loc.Bottom)
                        Player.LeftEnd = Player.RightEnd - 16
                        Player.OnSlope = False
                    Else
                        Player.Loc.Y = Player.RH - Player.Loc.Height
                    End If
                End If
            Else
                Dim OldXPoint As Single = Player.Loc.Left
                Dim y As Double = (OldXPoint - Player.LeftEnd) / (Player.RightEnd - Player.LeftEnd)
                If y > 1 Then
                    Player.Loc.Y = Player.RH - Player.Loc.Height
                ElseIf y > 0 Then
                    Player.Loc.Y = Player.LH - Player.Loc.Height + CInt(y * (Player.RH - Player.LH))
                Else
                    ' Mirror case past the left end. If the previous position was still right of
                    ' LeftEnd, the bottom snaps to LH, RightEnd becomes LeftEnd + 16 and OnSlope
                    ' is cleared; otherwise the bottom is clamped to LH.
                    Dim x As Double = (OldPL.Left - Player.LeftEnd) / (Player.RightEnd - Player.LeftEnd)
                    If x > 0 Then
                        Player.Loc.Offset(0, Player.LH - Player.Loc.Bottom)
                        Player.RightEnd = Player.LeftEnd + 16
                        Player.OnSlope = False
                    Else
                        Player.Loc.Y = Player.LH - Player.Loc.Height
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The close is not cancelled; the only work done here is clearing Running.
    ''' </summary>
    Private Sub FormD_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Running = False
    End Sub
    ''' <summary>
    ''' Configures a windowed device drawing to this form, with a depth buffer created automatically
    ''' in 16-bit format. With SwapEffect.Discard, back buffer contents are not kept after
    ''' presenting.
    ''' </summary>
    Private Sub SetPresentParams(ByVal PP As PresentParameters)
        PP.DeviceWindow = Me
        PP.Windowed = True
        PP.SwapEffect = SwapEffect.Discard
        PP.EnableAutoDepthStencil = True
        PP.AutoDepthStencilFormat = DepthFormat.D16
    End Sub
    ''' <summary>
    ''' The vs argument is replaced by the locked buffer, so its incoming contents are never read.
    ''' Lock(0, 0) locks the whole buffer. Each coin takes four consecutive vertices in the order
    ''' top-left, top-right, bottom-left, bottom-right, so coin i uses vertices 4i to 4i+3. The
    ''' buffer must hold at least four vertices per coin.
    ''' </summary>
    Private Sub SetCoinSprites(ByVal vs() As CustomVertex.PositionColoredTextured, ByVal vxbf As VertexBuffer, ByVal D9 As Device)
        Dim A As Array = vxbf.Lock(0, 0)
        vs = CType(A, CustomVertex.PositionColoredTextured())
        Dim Count As Integer = 0
        For Each Coin In Q.Coins
            If Not Coin.IsEmpty Then
                vs(Count) = New CustomVertex.PositionColoredTextured(Coin.Left, Coin.Top, -30, &HFFFFFFFF, 0, 0)
                vs(Count + 1) = New CustomVertex.PositionColoredTextured(Coin.Right, Coin.Top, -30, &HFFFFFFFF, 1, 0)
                vs(Count + 2) = New CustomVertex.PositionColoredTextured(Coin.Left, Coin.Bottom, -30, &HFFFFFFFF, 0, 1)
                vs(Count + 3) = New CustomVertex.PositionColoredTextured(Coin.Right, Coin.Bottom, -30, &HFFFFFFFF, 1, 1)
            Else
                vs(Count) = New CustomVertex.PositionColoredTextured(Coin.Left, Coin.Top, -301, &HFFFFFFFF, 0, 0)
                vs(Count + 1) = New CustomVertex.PositionColoredTextured(Coin.Right, Coin.Top, -301, &HFFFFFFFF, 1, 0)
                vs(Count + 2) = New CustomVertex.PositionColoredTextured(Coin.Left, Coin.Bottom, -301, &HFFFFFFFF, 0, 1)
                vs(Count + 3) = New CustomVertex.PositionColoredTextured(Coin.Right, Coin.Bottom, -301, &HFFFFFFFF, 1, 1)
            End If
            Count += 4
        Next
        ' Unlock must follow all writes before the buffer can be drawn.
        vxbf.Unlock()
    End Sub
    ''' <summary>
    ''' Chooses the player's animation frame, writes the player's quad into vertices 0 to 3 as a
    ''' square from -1 to 1, and then refreshes Bits and Mx for every monster. Each monster's Draw
    ''' writes its own four vertices.
    ''' </summary>
    Private Sub SetupBillboard(ByVal vxbf As VertexBuffer, ByVal D9 As Device)
        Dim Dvd As Single
        Dim Wyd As Single = 1
        Dim Hyt As Single = 1

        Dim A As Array = vxbf.Lock(0, 0)
        Dim vs() As CustomVertex.PositionColoredTextured = CType(A, CustomVertex.PositionColoredTextured())
        ' Frame numbers: jumping gives 9 or 8 by direction. Climbing gives 16 + AnimCycler \ 2,
        ' replaced by 31 or 30 while shooting. Otherwise frames start at 4 for Direc = 1 and at 0
        ' for the other direction, plus AnimCycler \ 2. Outside climbing, shooting adds 20.
        ' Example: walking with Direc = 1 and AnimCycler 5 gives 4 + 2 = 6, or 26 while shooting.
        If Player.IsJumping Then
            If Player.Direc = 1 Then
                Dvd = 9
            Else
                Dvd = 8
            End If
            If Player.IsShooting Then Dvd += 20
        ElseIf Player.IsClimbing Then
            Dvd = 16 + Player.AnimCycler \ 2
            If Player.IsShooting Then
                If Player.Direc = 1 Then
                    Dvd = 31
                Else
                    Dvd = 30
                End If
            End If
        Else
            If Player.Direc = 1 Then
                Dvd = 4 + Player.AnimCycler \ 2
                If Player.IsShooting Then Dvd += 20
            Else
                Dvd = Player.AnimCycler \ 2
                If Player.IsShooting Then Dvd += 20
            End If
        End If
        ' Frames sit side by side across the texture. Dividing by FRAMEDIVCONST turns the frame
        ' number into its left U coordinate, and the right edge adds one frame width, 1 /
        ' FRAMEDIVCONST.
        Dvd /= FRAMEDIVCONST
        Const Count As Integer = 0
        vs(Count) = New CustomVertex.PositionColoredTextured(-Wyd, -Hyt, 0, &HFFFFFFFF, Dvd + 0, 0)
        vs(Count + 1) = New CustomVertex.PositionColoredTextured(-Wyd, Hyt, 0, &HFFFFFFFF, Dvd + 0, 1)
        vs(Count + 2) = New CustomVertex.PositionColoredTextured(Wyd, -Hyt, 0, &HFFFFFFFF, Dvd + 1 / FRAMEDIVCONST, 0)
        vs(Count + 3) = New CustomVertex.PositionColoredTextured(Wyd, Hyt, 0, &HFFFFFFFF, Dvd + 1 / FRAMEDIVCONST, 1)
        Dim Mnstr As IMonster
        ' Slot 0 of Bits holds the player's position. The unit quad is stretched by 4 by 16 and
        ' moved there, with Z used as stored, whereas monster matrices negate Z.
        Dim VT As Vector3 = CType(Bits(Count), Vector3)
        Mx(Count) = Matrix.Identity
        Mx(Count).Multiply(Matrix.Scaling(4, 16, 1))
        Mx(Count).Multiply(Matrix.Translation(VT.X, VT.Y, VT.Z))
        Dim Cntr As Integer
        ' Monster n uses slot Aux = n + 1, which starts its vertices at Aux << 2. For example,
        ' monster 2 uses vertices 12 to 15. Bits grows when a slot is missing, but Mx must already
        ' have room for Aux.
        For Cntr = 0 To Q.Monsters.Count - 1
            Mnstr = CType(Q.Monsters.Item(Cntr), IMonster)
            Dim Aux As Integer = Cntr + 1
            If Bits.Count > Aux Then
                Bits.Item(Aux) = Mnstr.Position
            Else
                Bits.Add(Mnstr.Position)
            End If
            VT = CType(Bits.Item(Aux), Vector3)
            Mnstr.Draw(vs, Aux << 2)
            ' For a Kite, the quad corner at (1, 1) is moved to the origin and rotated about Z by
            ' PiHalf - head and about Y by ang, then moved back. It is then scaled by half the
            ' size, because the quad spans two units, and placed at (X, Y, -Z).
            If TypeOf Mnstr Is Kite Then
                Dim Munst As Kite = CType(Mnstr, Kite)
                Mx(Aux) = Matrix.Identity
                Mx(Aux).Multiply(Matrix.Translation(-1, -1, 0))
                Mx(Aux).Multiply(Matrix.RotationZ(PiHalf - Munst.head))
                Mx(Aux).Multiply(Matrix.RotationY(Munst.ang))
                Mx(Aux).Multiply(Matrix.Translation(1, 1, 0))
                Mx(Aux).Multiply(Matrix.Scaling(Mnstr.Width / 2, Mnstr.Height / 2, Mnstr.Height / 2))
                Mx(Aux).Multiply(Matrix.Translation(VT.X, VT.Y, -VT.Z))
            Else

                ' Other monsters are only scaled to half their width and height and placed at (X,
                ' Y, -Z).
                Mx(Aux) = Matrix.Identity
                Mx(Aux).Multiply(Matrix.Scaling(Mnstr.Width / 2, Mnstr.Height / 2, Mnstr.Height / 2))
                Mx(Aux).Multiply(Matrix.Translation(VT.X, VT.Y, -VT.Z))
            End If
        Next
        ' Unlocks the buffer after the player's and all monsters' vertices have been written.
        vxbf.Unlock()
    End Sub
End Class
End Namespace
