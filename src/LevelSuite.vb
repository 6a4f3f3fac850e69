Namespace Project3
''' <summary>
''' The collections are public ArrayLists. The Jump functions are Shared and take a list or a
''' LevelSuite as an argument.
''' </summary>
Public Class LevelSuite
    Public Platforms As ArrayList
    Public Walls As ArrayList
    Public Coins As ArrayList
    Public Lavas As ArrayList
    Public Floaters As ArrayList
    Public Jumpboards As ArrayList
    Public RTDs As ArrayList
    Public Pneumos As ArrayList
    Public Mobilewalls As ArrayList
    Public Ices As ArrayList
    Public Waters As ArrayList
    Public Glasses As ArrayList
    Public Backdrops As ArrayList
    Public Verticals As ArrayList
    Public Bulbs As ArrayList
    Public TrapPlatforms As ArrayList
    Public Slopedwalls As ArrayList
    Public Extrawalls As ArrayList
    Public Crates As ArrayList
    Public Backcrates As ArrayList
    Public ForeFences As ArrayList
    Public AftFences As ArrayList
    Public FieldFences As ArrayList
    Public EyeBeams As ArrayList
    Public CrossStays As ArrayList
    Public Conveyors As ArrayList
    Public Ladders As ArrayList
    Public Ropes As ArrayList
    Public Groundwalls As ArrayList
    ''' <summary>
    ''' An array bound of AUTOMESSNUM gives indexes 0 to 4, so there are five slots.
    ''' </summary>
    Public AutoMessages(AUTOMESSNUM) As AutoMessage
    Public Things As ArrayList
    Public Videoscreens As ArrayList

    ' Moving walls
    Public MovingWallCount As Integer
    Public MovingWallBoxCCWcount As Integer
    Public MovingWallBoxCWcount As Integer
    Public MovingWallCircCount As Integer
    Public PistonCount As Integer
    Public Const AUTOMESSNUM As Integer = 4

    ' Things counters
    Public PlantCount As Integer
    Public StatueCount As Integer
    Public PictureCount As Integer
    Public VideoscreenCount As Integer
    Public AshtrayCount As Integer
    Public PhoneBoothCount As Integer
    Public SignCount As Integer
    Public BenchCount As Integer
    Private ThingsAreSorted As Boolean

    Public Monsters As ArrayList
    Public SonicEvents As ArrayList

    Public Explosions As ArrayList
    Public Negations As ArrayList
    Public Shards As ArrayList

    Shared Function PlatformJump(ByVal Pforms As ArrayList, ByVal Source As RectangleF, _
                ByVal VertSpd As Single, ByVal Buffer As Single) As AutoSuiteReturn
        ' One at a time, check to see if a Sprite is landing on/crossing the top edge of any platform
        For Each R As RectangleF In Pforms
            ' Does Sprite land on the top of this one?
            If VertSpd > 0 Then
                ' If so,
                If Source.Bottom >= R.Top AndAlso Source.Bottom - VertSpd - Buffer <= R.Top Then
                    ' Does the Sprite overlap the platform horizontally?
                    If Source.Left < R.Right AndAlso Source.Right > R.Left Then
                        ' If so, you've found the platform it is landing on.
                        PlatformJump = New AutoSuiteReturn(SuiteReturnType.Landing, R)
                    End If
                End If
            End If
        Next
    End Function


    Shared Function WallJump(ByVal Walls As ArrayList, ByVal Source As RectangleF, _
                ByVal VertSpd As Single, ByVal AlreadyDown As Boolean) As AutoSuiteReturn
        ' Let's have a look at the Walls
        For Each R As RectangleF In Walls
            ' Does it bump up against any wall on any edge?
            If Source.IntersectsWith(R) Then
                ' If so, Which edge?
                If AlreadyDown Then
                    ' It cannot be the top...
                    WallJump = New AutoSuiteReturn(SuiteReturnType.Crush, R)
                Else
                    ' If the bottom...
                    If VertSpd > 0 Then
                        WallJump = New AutoSuiteReturn(SuiteReturnType.Landing, R)
                    Else
                        ' ... or the right or left sides...
                        WallJump = New AutoSuiteReturn(SuiteReturnType.HeadBanger, R)
                    End If
                End If
            End If
        Next
    End Function

    Shared Function JumpBoxJump(ByVal Ws As ArrayList, ByVal Source As RectangleF, _
                ByVal VertSpd As Single, ByVal AlreadyDown As Boolean) As AutoSuiteReturn
        ' Let's have a look at the JumpingBoards
        For Each B As JumpingBoard In Ws
            ' Does it bump up against any wall on any edge?
            If Source.IntersectsWith(B.Loc) Then
                ' If so, Which edge?
                If AlreadyDown Then
                    ' It cannot be the top...
                    JumpBoxJump = New AutoSuiteReturn(SuiteReturnType.Crush, B.Loc, B.ReboundVeloc)
                Else
                    ' If the bottom...
                    If VertSpd > 0 Then
                        JumpBoxJump = New AutoSuiteReturn(SuiteReturnType.Landing, B.Loc, B.ReboundVeloc)
                    Else
                        ' ... or the right or left sides...
                        JumpBoxJump = New AutoSuiteReturn(SuiteReturnType.HeadBanger, B.Loc, B.ReboundVeloc)
                    End If
                End If
            End If
        Next
    End Function
    Shared Function MobileWallJump(ByVal Q As LevelSuite, ByVal Source As RectangleF, _
                ByVal VertSpd As Single, ByVal AlreadyDown As Boolean) As AutoSuiteReturn
        For Each M As IWallmove In Q.Mobilewalls
            If Source.IntersectsWith(M.Loc) Then
                If AlreadyDown Then
                    MobileWallJump = New AutoSuiteReturn(SuiteReturnType.Crush, M.Loc, M.dY)
                Else
                    If VertSpd >= 0 Then
                        ' Unlike the other outcomes, a landing reports the wall's position in
                        ' Mobilewalls instead of its dY. A vertical speed of zero also counts as
                        ' landing here. Reordering Mobilewalls makes an earlier index point to
                        ' another wall.
                        MobileWallJump = New AutoSuiteReturn(SuiteReturnType.Landing, M.Loc, CType(Q.Mobilewalls.IndexOf(M), Single))
                    Else
                        MobileWallJump = New AutoSuiteReturn(SuiteReturnType.HeadBanger, M.Loc, M.dY)
                    End If
                End If
            End If
        Next
    End Function

    Shared Function OpenSwitchJump(ByVal OSS As ArrayList, ByVal source As RectangleF, _
                    ByVal vertspd As Single, ByVal alreadydown As Boolean) As AutoSuiteReturn
        Dim index As Integer = 0
        For Each O As OpenerSwitch In OSS
            If source.IntersectsWith(O.Switch) Then
                If alreadydown Then
                    OpenSwitchJump = New AutoSuiteReturn(SuiteReturnType.Crush, O.Switch)
                Else
                    If vertspd > 0 Then
                        OpenSwitchJump = New AutoSuiteReturn(SuiteReturnType.Landing, O.Switch, index, vertspd)
                    Else
                        OpenSwitchJump = New AutoSuiteReturn(SuiteReturnType.HeadBanger, O.Switch)
                    End If
                End If
            End If
            ' Now, the gate
            If source.IntersectsWith(O.Gate) Then
                If alreadydown Then
                    OpenSwitchJump = New AutoSuiteReturn(SuiteReturnType.Crush, O.Gate)
                Else
                    If vertspd > 0 Then
                        ' A value of -1 marks a gate landing, distinct from switch landings, which
                        ' carry the switch's position.
                        OpenSwitchJump = New AutoSuiteReturn(SuiteReturnType.Landing, O.Gate, -1)
                    Else
                        OpenSwitchJump = New AutoSuiteReturn(SuiteReturnType.HeadBanger, O.Gate)
                    End If
                End If
            End If
            ' The index advances for every item, hit or not, so it always matches the position in
            ' OSS.
            index += 1
        Next
    End Function

    Shared Function ConveyorJump(ByVal Q As LevelSuite, ByVal Source As RectangleF, _
                ByVal VertSpd As Single, ByVal AlreadyDown As Boolean) As AutoSuiteReturn
        ' Let's have a look at the Conveyors
        For Each B As DataBlock In Q.Conveyors
            ' Does it bump up against any wall on any edge?
            If Source.IntersectsWith(B.Loc) Then
                ' If so, Which edge?
                If AlreadyDown Then
                    ' It cannot be the top...
                    ConveyorJump = New AutoSuiteReturn(SuiteReturnType.Crush, B.Loc)
                Else
                    ' If the bottom...
                    If VertSpd > 0 Then
                        ' A landing carries the conveyor's position in Conveyors.
                        ConveyorJump = New AutoSuiteReturn(SuiteReturnType.Landing, B.Loc, Q.Conveyors.IndexOf(B))
                    Else
                        ' ... or the right or left sides...
                        ConveyorJump = New AutoSuiteReturn(SuiteReturnType.HeadBanger, B.Loc)
                    End If
                End If
            End If
        Next
    End Function


    Shared Function TrapPlatformJump(ByVal TPforms As ArrayList, ByVal Source As RectangleF, _
                ByVal VertSpd As Single, ByVal Buffer As Single) As AutoSuiteReturn
        ' One at a time, check to see if a Sprite is landing on/crossing the top edge of any platform
        Dim H As Single
        For Each T As StandTrapezoid In TPforms
            ' The surface height under Source varies along the trapezoid, so it is taken for each
            ' item and passed back with a landing.
            H = T.HeightForRect(Source)
            ' Does Sprite land on the top of this one?
            If VertSpd > 0 Then
                ' If so,
                If Source.Bottom >= H AndAlso Source.Bottom - VertSpd - Buffer <= H Then
                    ' Does the Sprite overlap the platform horizontally?
                    If Source.Left < T.R.Right AndAlso Source.Right > T.R.Left Then
                        ' If so, you've found the platform it is landing on.
                        TrapPlatformJump = New AutoSuiteReturn(SuiteReturnType.Landing, T, H)
                    End If
                End If
            End If
        Next
    End Function

    Shared Function SlopeWallJump(ByVal SWs As ArrayList, ByVal Source As RectangleF, _
                ByVal VertSpd As Single, ByVal AlreadyDown As Boolean) As AutoSuiteReturn
        ' Let's have a look at the Slopewalls
        Dim H As Single
        For Each W As StandTrapezoid In SWs
            ' Does it bump up against any wall on any edge?
            If W.IntersectsWith(Source) Then
                ' If so, Which edge?
                If AlreadyDown Then
                    ' It cannot be the top...
                    SlopeWallJump = New AutoSuiteReturn(SuiteReturnType.Crush, W)
                Else
                    ' If the bottom...
                    If VertSpd > 0 Then
                        H = W.HeightForRect(Source)
                        SlopeWallJump = New AutoSuiteReturn(SuiteReturnType.Landing, W, H)
                    Else
                        ' ... or the right or left sides...
                        SlopeWallJump = New AutoSuiteReturn(SuiteReturnType.HeadBanger, W)
                    End If
                End If
            End If
        Next
    End Function

    Public Sub ArrangeSetThings()
        ' The first call sorts all of Things by Data, ascending, and counts every item. Later
        ' calls only place one new item and add its count.
        If Not ThingsAreSorted Then
            ' Insertion sort just once, reset all counters
            PlantCount = 0
            StatueCount = 0
            PictureCount = 0
            VideoscreenCount = 0
            AshtrayCount = 0
            PhoneBoothCount = 0
            SignCount = 0
            BenchCount = 0
            Dim X, Y As Integer
            Dim D1, D2, D As DataBlock
            ' Main cycle
            For X = 0 To Things.Count - 1
                ' Find location of smallest in rest, if any
                D1 = CType(Things(X), DataBlock)
                ' Each swap puts the smaller Data at X, so after the inner loop X holds the
                ' smallest remaining value and its place is final.
                For Y = X + 1 To Things.Count - 1
                    D2 = CType(Things(Y), DataBlock)
                    If D1.Data > D2.Data Then
                        D = D1
                        D1 = D2
                        D2 = D
                        Things(X) = D1
                        Things(Y) = D2
                    End If
                Next
                ' Either current item or is in correct place; insert increment count
                UpdateCounter(D1.Data)
            Next
            ThingsAreSorted = True
        Else
            ' Just one new item has been added, insert sort just the one item into place
            ' Assume a new thing has been added. Find its proper location and insert it
            If Things.Count >= 1 Then
                ' Once sorted, the rest of Things is assumed to stay in order, with the single new
                ' item at index 0. Only that item is moved and counted.
                Dim D0, D As DataBlock
                D0 = CType(Things(0), DataBlock)
                ' May be just one
                Dim I As Integer = 1
                Dim Found As Boolean
                While I < Things.Count AndAlso Not Found
                    D = CType(Things(I), DataBlock)
                    Found = D0.Data <= D.Data
                    I += 1
                End While
                ' Inserting at I-1 places D0 before the first item with equal or larger Data, then
                ' RemoveAt(0) drops the original copy at the front. For Data 5, 1, 3, 7 the scan
                ' stops with I=4, Insert(3) gives 5, 1, 3, 5, 7, and the removal leaves 1, 3, 5,
                ' 7.
                If Found Then
                    Things.Insert(I - 1, D0)
                    Things.RemoveAt(0)
                Else
                    ' No item has Data at least as large as D0's, so it goes to the end.
                    Things.Add(D0)
                    Things.RemoveAt(0)
                End If
                ' Now, update counter
                UpdateCounter(D0.Data)
            End If
        End If
    End Sub
    Private Sub UpdateCounter(ByVal Data As Single)
        ' Data is a Single. Whole values 0 to 21 map onto the kinds, and a value matching no case
        ' increments nothing. PopulateKUs uses the same grouping.
        Select Case Data
            Case 0 : PlantCount += 1
            Case 1, 2 : StatueCount += 1
            Case 3 To 6 : PictureCount += 1
            Case 7 To 10 : VideoscreenCount += 1
            Case 11 : AshtrayCount += 1
            Case 12 : PhoneBoothCount += 1
            Case 13 To 20 : SignCount += 1
            Case 21 : BenchCount += 1
        End Select
    End Sub

    Public Function GetNextThingIndex(ByVal Idx As Integer) As Integer
        ' This steps to the next variant within the same group, wrapping around. 1 and 2 swap; 3
        ' to 6, 7 to 10 and 13 to 20 cycle; groups with one variant return themselves. Any other
        ' value falls through and returns 0.
        Select Case Idx
            Case 0, 11, 12, 21 : Return Idx
            Case 1, 2 : Return 3 - Idx
            Case 3, 4, 5 : Return Idx + 1
            Case 6 : Return 3
            Case 7, 8, 9 : Return Idx + 1
            Case 10 : Return 7
            Case 13, 14, 15, 16, 17, 18, 19 : Return Idx + 1
            Case 20 : Return 13
        End Select
    End Function


    ''' <summary>
    ''' All counters are reset, so calling this again recounts from scratch. Walls end up grouped by
    ''' kind in rank order MovingWall, BoxCCW, BoxCW, Circ, Piston, and the counts give the length
    ''' of each run.
    ''' </summary>
    Public Sub ArrangeSetMobilewalls()
        ' Insertion sort all Mobilewalls
        MovingWallCount = 0
        MovingWallBoxCCWcount = 0
        MovingWallBoxCWcount = 0
        MovingWallCircCount = 0
        PistonCount = 0
        Dim X, Y As Integer
        ' Main cycle
        Dim M1, M As IWallmove
        Dim Meta1, Meta2 As Integer

        For X = 0 To Mobilewalls.Count - 1
            ' Find location of smallest in rest, if any
            M1 = CType(Mobilewalls(X), IWallmove)
            If TypeOf M1 Is MovingWall Then
                Meta1 = 0
            ElseIf TypeOf M1 Is MovingWallBoxCCW Then
                Meta1 = 1
            ElseIf TypeOf M1 Is MovingWallBoxCW Then
                Meta1 = 2
            ElseIf TypeOf M1 Is MovingWallCirc Then
                Meta1 = 3
            ElseIf TypeOf M1 Is Piston Then
                Meta1 = 4
            End If
            For Y = X + 1 To Mobilewalls.Count - 1
                M = CType(Mobilewalls(Y), IWallmove)
                If TypeOf M Is MovingWall Then
                    Meta2 = 0
                ElseIf TypeOf M Is MovingWallBoxCCW Then
                    Meta2 = 1
                ElseIf TypeOf M Is MovingWallBoxCW Then
                    Meta2 = 2
                ElseIf TypeOf M Is MovingWallCirc Then
                    Meta2 = 3
                ElseIf TypeOf M Is Piston Then
                    Meta2 = 4
                End If
                ' After a swap, Meta1 takes the rank of the new item at X, so later comparisons
                ' use it.
                If Meta1 > Meta2 Then
                    ' MobileWall item has a higher priority than another; switch and recompute
                    Dim Dx As IWallmove = M1
                    M1 = M
                    M = Dx
                    Meta1 = Meta2
                    Mobilewalls(X) = M1
                    Mobilewalls(Y) = M
                End If
            Next
            ' Either current item is lowest or is in correct place; insert increment count
            If Meta1 = 0 Then
                MovingWallCount += 1
            ElseIf Meta1 = 1 Then
                MovingWallBoxCCWcount += 1
            ElseIf Meta1 = 2 Then
                MovingWallBoxCWcount += 1
            ElseIf Meta1 = 3 Then
                MovingWallCircCount += 1
            ElseIf Meta1 = 4 Then
                PistonCount += 1
            End If
        Next

    End Sub
    Public Sub AddExplosion(ByVal Xo As Single, ByVal Yo As Single)
        ' Prepare the Explosion
        Dim E As New Explosion(Xo, Yo)
        ' The same object goes into both Monsters and Explosions, and its sound is queued in
        ' SonicEvents.
        Monsters.Add(E)
        Explosions.Add(E)
        SonicEvents.Add(SonicEventType.Explosion)
    End Sub
    Public Sub AddNegation(ByVal Xo As Single, ByVal Yo As Single)
        Dim N As New Negation(Xo, Yo)
        Monsters.Add(N)
        Negations.Add(N)
        SonicEvents.Add(SonicEventType.Negate)
    End Sub
    ''' <summary>
    ''' Unlike explosions and negations, shards queue no sound.
    ''' </summary>
    Public Sub AddShard(ByVal Xo As Single, ByVal Yo As Single, ByVal Vxo As Single)
        Dim S As New Shard(Xo, Yo, Vxo)
        Monsters.Add(S)
        Shards.Add(S)
    End Sub
    Public Sub PopulateKUs(ByRef KUs() As KilounitArea)
        ' Get index of KU based off Things x coordinate
        Dim KU As Integer
        Dim D As DataBlock
        For Each D In Things
            ' Get case and index
            KU = CType(D.Loc.Left, Integer) \ 1000
            Select Case D.Data
                Case 0 : KUs(KU).PlantCount += 1
                Case 1, 2 : KUs(KU).StatueCount += 1
                Case 3 To 6 : KUs(KU).PictureCount += 1
                Case 7 To 10 : KUs(KU).VideoscreenCount += 1
                Case 11 : KUs(KU).AshtrayCount += 1
                Case 12 : KUs(KU).PhoneBoothCount += 1
                Case 13 To 20 : KUs(KU).SignCount += 1
                Case 21 : KUs(KU).BenchCount += 1
            End Select
        Next
    End Sub

End Class
End Namespace
