''' <summary>The levels: new game, exit door, upgrades, level select, retry, lights, bosses, static geometry.</summary>
Public Class LevelTests
    ''' <summary>
    ''' Reads the Player structure's Loc by walking "Player" then "Loc" through the GameRun indexer.
    ''' RectangleF is a structure, so the value returned is a copy: changing it does not move the
    ''' player, and SetPlayer has to be used for that.
    ''' </summary>
    Private Shared Function Loc(ByVal G As GameRun) As RectangleF
        Return CType(G("Player.Loc"), RectangleF)
    End Function

    ''' <summary>
    ''' Builds a key such as "1-1 L11.dat" from LevelMajor, LevelMinor and the stored level file.
    ''' Backslashes become slashes before GetFileName, so the folder part is cut off whichever
    ''' separator the stored path holds.
    ''' </summary>
    Private Shared Function Level(ByVal G As GameRun) As String
        Return G("LevelMajor").ToString & "-" & G("LevelMinor").ToString & " " & IO.Path.GetFileName(CStr(G("CurrentLevelFile")).Replace("\", "/"))
    End Function

    ''' <summary>Puts the player in front of the exit door, then presses Enter there.</summary>
    Private Shared Function WalkOutOfTheDoor(ByVal G As GameRun) As Boolean
        Dim Door As RectangleF = CType(G("Exitdoor"), RectangleF)
        ' Puts the player 8 in from the door's left edge, with its feet on the door's bottom,
        ' keeping its size. For a door with Left 500 and Bottom 480 and a player 16 by 32, the new
        ' Loc is (508, 448, 16, 32).
        G.SetPlayer("Loc", New RectangleF(Door.Left + 8, Door.Bottom - Loc(G).Height, Loc(G).Width, Loc(G).Height))
        ' Enter is pressed in the same step as the move, so the game handles the key with the
        ' player already at the door. Returning True lets RunSteps move on at the next tick.
        G.Press(Keys.Enter)
        Return True
    End Function

    ''' <summary>Waits through a level intro until play starts again.</summary>
    Private Shared Function NextPlay(ByVal G As GameRun) As Boolean
        ' Stays False while the mode is anything but Regular (for example LevelIntro) or while
        ' Player.IsJumping is set. The next step therefore starts only once play has resumed with
        ' the player not jumping.
        Return G.Mode = "Regular" AndAlso Not CBool(G("Player.IsJumping"))
    End Function

    <Fact>
    Public Sub NewGamePlaysTheIntroThenPlayInL0()
        Dim Seen As New List(Of String)
        Dim Start As Integer
        GameRun.RunSteps(GameRun.NewGame(Function(G)
                                              ' Keeps the game's own Tick at the first Regular
                                              ' step, so the next step waits 120 frames of the
                                              ' game rather than timer ticks.
                                              Start = CInt(G("Tick"))
                                              Seen.Add(Level(G))
                                              Seen.Add(Loc(G).Bottom.ToString & " " & CBool(G("Player.IsJumping")).ToString)
                                              Return True
                                          End Function,
                               Function(G) CInt(G("Tick")) > Start + 120,
                               Function(G)
                                   Seen.Add(G.Mode)
                                   Return True
                               End Function))
        ' Expects level 0-1 loaded from L0.dat, with the player's bottom at -700 and not jumping,
        ' and the mode still Regular 120 ticks later.
        Assert.Equal(New String() {"0-1 L0.dat", "-700 False", "Regular"}, Seen)
    End Sub

    <Fact>
    Public Sub TheExitDoorCountsTheCoinsAndStartsTheNextLevelAfterItsIntro()
        Dim Seen As New List(Of String)
        Dim Modes As New List(Of String)
        GameRun.RunSteps(GameRun.NewGame(AddressOf WalkOutOfTheDoor,
                               Function(G)
                                   ' Recorded one tick after the Enter at L0's door, and only
                                   ' once. A single "LevelIntro" therefore shows that the door
                                   ' leads to the intro first, not straight to play.
                                   Modes.Add(G.Mode)
                                   Return True
                               End Function,
                               AddressOf NextPlay,
                               Function(G)
                                   Seen.Add(Level(G))
                                   ' Gives the player three coins just before leaving 1-1, so the
                                   ' count taken at the door can be checked in 1-2.
                                   G.SetPlayer("Coincount", 3)
                                   Return True
                               End Function,
                               AddressOf WalkOutOfTheDoor, AddressOf NextPlay,
                               Function(G)
                                   Seen.Add(Level(G))
                                   ' Expects CoinCount(0) to hold the 3 coins carried out of 1-1,
                                   ' and the player's own count to be back at 0 on entering 1-2.
                                   Seen.Add(CType(G("CoinCount"), Integer())(0).ToString & " " & G("Player.Coincount").ToString)
                                   Return True
                               End Function))
        Assert.Equal(New String() {"LevelIntro"}, Modes)
        Assert.Equal(New String() {"1-1 L11.dat", "1-2 L12.dat", "3 0"}, Seen)
    End Sub

    <Fact>
    Public Sub WalkingIntoTheUpgradeBoxOwnsItAndShowsItsMessage()
        Dim Seen As New List(Of String)
        GameRun.RunSteps(GameRun.NewGame(AddressOf WalkOutOfTheDoor, AddressOf NextPlay,
                               Function(G)
                                   ' This step repeats every tick until the box is gone, so Seen
                                   ' gets one entry per tick. Only Seen(0), taken before any
                                   ' walking, is the state before the pickup.
                                   Seen.Add(CType(G("Player.OwnedWeapons"), Boolean())(1).ToString)
                                   ' Hold sends only KeyDown, so the key stays down across ticks
                                   ' and the player keeps walking right. The next step must
                                   ' release it, or the walk would go on.
                                   G.Hold(Keys.Right, True)
                                   ' The Upgrade rectangle's width dropping to 0 is taken as the
                                   ' box having been walked into.
                                   Return CType(G("Upgrade"), RectangleF).Width = 0
                               End Function,
                               Function(G)
                                   G.Hold(Keys.Right, False)
                                   ' Expects both OwnedWeapons(1) and HasUpgrade(0) to be True
                                   ' once the box is taken.
                                   Seen.Add(CType(G("Player.OwnedWeapons"), Boolean())(1).ToString & " " & CType(G("HasUpgrade"), Boolean())(0).ToString)
                                   Seen.Add(CType(G("CusText"), String())(2) & " " & CBool(G("DisplayActive")).ToString)
                                   Return True
                               End Function))
        Assert.Equal("False", Seen(0))
        ' The last two entries come from the second step; the asserts count from the end because
        ' the first step added an unknown number of lines.
        Assert.Equal("True True", Seen(Seen.Count - 2))
        Assert.Equal("This is the hurdledshot.  It shoots two bullets: True", Seen(Seen.Count - 1))
    End Sub

    <Fact>
    Public Sub LevelSelectPlaysAClearedLevelAndIgnoresOneNotCleared()
        Dim Seen As New List(Of String)
        GameRun.RunSteps(GameRun.NewGame(AddressOf WalkOutOfTheDoor, AddressOf NextPlay,
                               Function(G)
                                   ' Pause > go to level: the grid opens on 1-1, the level being played.
                                   G.Press(Keys.Back, Keys.Down, Keys.Down, Keys.Enter)
                                   ' Selexion 0 is the 1-1 cell. Right moves the cursor to 1
                                   ' (1-2), but Enter there keeps LevelTransfer because 1-2 was
                                   ' never cleared. Left and Enter then start 1-1's intro.
                                   Seen.Add(G.Mode & " " & G("Selexion").ToString)
                                   ' 1-2 was never reached: Enter does nothing.
                                   G.Press(Keys.Right, Keys.Enter)
                                   Seen.Add(G.Mode & " " & G("Selexion").ToString)
                                   G.Press(Keys.Left, Keys.Enter)
                                   Seen.Add(G.Mode & " " & Level(G))
                                   Return True
                               End Function,
                               AddressOf NextPlay,
                               Function(G)
                                   ' After the replayed intro the player's left edge is at 100,
                                   ' the same start position the retry test checks.
                                   Seen.Add(G.Mode & " " & Loc(G).Left.ToString)
                                   Return True
                               End Function))
        Assert.Equal(New String() {"LevelTransfer 0", "LevelTransfer 1", "LevelIntro 1-1 L11.dat", "Regular 100"}, Seen)
    End Sub

    <Fact>
    Public Sub DyingThenEnterRetriesWithFullHealthAndEscapeQuits()
        Dim Seen As New List(Of String)
        GameRun.RunSteps(GameRun.NewGame(AddressOf WalkOutOfTheDoor, AddressOf NextPlay,
                               Function(G)
                                   ' Run off the right end of the floor and fall below the map.
                                   G.Hold(Keys.Right, True) : G.Hold(Keys.ShiftKey, True)
                                   ' Repeats each tick with Right and Shift held until the game
                                   ' itself switches to YouDied after the fall.
                                   Return G.Mode = "YouDied"
                               End Function,
                               Function(G)
                                   G.Hold(Keys.Right, False) : G.Hold(Keys.ShiftKey, False)
                                   Seen.Add(G("Player.HP").ToString)
                                   G.Press(Keys.Enter)
                                   ' Read right after the Enter press, so the retry is done inside
                                   ' the key handling. Expects mode Regular, HP 100, the same
                                   ' level 1-1 and the player back at left 100.
                                   Seen.Add(G.Mode & " " & G("Player.HP").ToString & " " & Level(G) & " " & Loc(G).Left.ToString)
                                   ' No HP left dies the same way; Escape then quits.
                                   G.SetPlayer("HP", 0)
                                   Return True
                               End Function,
                               Function(G)
                                   If G.Mode <> "YouDied" Then Return False
                                   G.Press(Keys.Escape)
                                   ' Escape clears Running. That is the flag GameRun's timer
                                   ' checks, so the frame loop ends as on quit.
                                   Seen.Add(CBool(G("Running")).ToString)
                                   Return True
                               End Function))
        Assert.Equal(New String() {"0", "Regular 100 1-1 L11.dat 100", "False"}, Seen)
    End Sub

    ''' <summary>Opens level select from a pause in 1-1 on the given cell, as if it had been reached, and enters it.</summary>
    Private Shared Function GoToLevel(ByVal Major As Integer, ByVal Minor As Integer) As Func(Of GameRun, Boolean)
        Return Function(G)
                   ' The two grids are indexed differently: CompletedLev uses 8 cells per major
                   ' level, Selexion 9. GoToLevel(1, 5) marks cell 4 and selects 4; GoToLevel(2,
                   ' 1) marks 8 and selects 9; GoToLevel(8, 8) marks 63 and selects 70. The array
                   ' is changed in place through the reference the indexer returns, so no
                   ' write-back is needed.
                   CType(G("CompletedLev"), Boolean())((Major - 1) * 8 + Minor - 1) = True
                   G.Press(Keys.Back, Keys.Down, Keys.Down, Keys.Enter)
                   ' Selexion is written only after the keys have opened the grid, because opening
                   ' it puts the cursor on the level being played.
                   G("Selexion") = (Major - 1) * 9 + Minor - 1
                   G.Press(Keys.Enter)
                   Return True
               End Function
    End Function

    <Fact>
    Public Sub AReplayedLevelWhoseUpgradeWasFoundDoesNotGiveItAgain()
        Dim Box As RectangleF
        Dim Seen As New List(Of String)
        Dim Start As Integer
        Dim TakeTheBox As Func(Of GameRun, Boolean) =
            Function(G)
                ' On the first visit this remembers the box. On the replay Upgrade is already 0
                ' wide, so Box keeps the first visit's rectangle and the player is put on the same
                ' spot again.
                If CType(G("Upgrade"), RectangleF).Width > 0 Then Box = CType(G("Upgrade"), RectangleF)
                G.SetPlayer("Loc", New RectangleF(Box.Left, Box.Bottom - Loc(G).Height, Loc(G).Width, Loc(G).Height))
                Start = CInt(G("Tick"))
                Return True
            End Function
        Dim ShotsAfterAWhile As Func(Of GameRun, Boolean) =
            Function(G)
                ' Waits 10 game ticks after being moved onto the box before reading the result.
                If CInt(G("Tick")) < Start + 10 Then Return False
                Seen.Add(CType(G("Player.Shots"), Array).Length.ToString & " " & CType(G("Upgrade"), RectangleF).Width.ToString)
                Return True
            End Function
        ' 1-5 holds an AmmoUp: three shots become four.
        GameRun.RunSteps(GameRun.NewGame(AddressOf WalkOutOfTheDoor, AddressOf NextPlay, GoToLevel(1, 5), AddressOf NextPlay, TakeTheBox, ShotsAfterAWhile,
                                         GoToLevel(1, 5), AddressOf NextPlay, TakeTheBox, ShotsAfterAWhile))
        ' Each visit expects a 4-slot shot array and an Upgrade width of 0. The replay leaves four
        ' slots rather than adding a fifth.
        Assert.Equal(New String() {"4 0", "4 0"}, Seen)
    End Sub

    <Fact>
    Public Sub AHeadTorchLevelAfterBulbsInOneOneHasOnlyItsTorchFadingWithDistance()
        Dim Seen As New List(Of String)
        Dim Lights As Func(Of GameRun, String) =
            Function(G)
                Dim D9 As Microsoft.DirectX.Direct3D.Device = CType(G("_D9"), Microsoft.DirectX.Direct3D.Device)
                ' Returns light 0's Enabled and Attenuation2 values, then whether lights 1 and 2
                ' are enabled, joined by spaces.
                Return D9.Lights(0).Enabled & " " & D9.Lights(0).Attenuation2 & " " & D9.Lights(1).Enabled & " " & D9.Lights(2).Enabled
            End Function
        GameRun.RunSteps(GameRun.NewGame(AddressOf WalkOutOfTheDoor, AddressOf NextPlay,
                               Function(G)
                                   ' Three bulbs light 1-1, fading with the square of distance.
                                   G("Q.Bulbs") = New ArrayList(New Object() {New RectangleF(100, 100, 8, 8), New RectangleF(500, 100, 8, 8), New RectangleF(900, 100, 8, 8)})
                                   ' Lighting is called directly after the bulbs are replaced, so
                                   ' the device reflects the three bulbs without a level load.
                                   G.Call("Lighting")
                                   Seen.Add(Lights(G))
                                   Return True
                               End Function,
                               GoToLevel(2, 1), AddressOf NextPlay,
                               Function(G)
                                   Seen.Add(Lights(G))
                                   Return True
                               End Function))
        ' In 1-1 with bulbs, lights 0 to 2 are all on. After entering 2-1, only light 0 is on and
        ' its Attenuation2 is 0.
        Assert.Equal(New String() {"True 5E-06 True True", "True 0 False False"}, Seen)
    End Sub

    <Fact>
    Public Sub TheBossLevelHasItsBossWhoseDeathPlaysTheCutsceneThenTheNextZone()
        Dim Seen As New List(Of String)
        GameRun.RunSteps(GameRun.NewGame(AddressOf WalkOutOfTheDoor, AddressOf NextPlay, GoToLevel(1, 8), AddressOf NextPlay,
                               Function(G)
                                   Seen.Add(Level(G))
                                   ' First throws if no BossOne is in the monster list, which
                                   ' fails the test. HP is set by reflection because the boss is
                                   ' held as Object.
                                   Dim Boss As Object = G.Monsters.ToArray().First(Function(M) TypeOf M Is Project3.BossOne)
                                   Boss.GetType().GetField("HP").SetValue(Boss, 0)
                                   Return True
                               End Function,
                               Function(G) G.Mode = "VictoryCutscene" AndAlso CInt(G("CtrTwo")) >= 160,
                               Function(G)
                                   Seen.Add(CType(G("CusText"), String())(0))
                                   ' Back ends the cutscene; the next step expects 2-1's
                                   ' LevelIntro.
                                   G.Press(Keys.Back)
                                   Return True
                               End Function,
                               Function(G)
                                   Seen.Add(G.Mode & " " & Level(G))
                                   Return True
                               End Function,
                               AddressOf NextPlay,
                               Function(G)
                                   Seen.Add(G.Mode)
                                   Return True
                               End Function))
        Assert.Equal(New String() {"1-8 L18.dat", "Sauitek: Dunno what you're talking about.", "LevelIntro 2-1 L21.dat", "Regular"}, Seen)
    End Sub

    <Fact>
    Public Sub TheFinalBossPhasesCallEachOtherThenTheEndCredits()
        Dim Seen As New List(Of String)
        Dim Kill As Func(Of GameRun, Boolean) =
            Function(G)
                For Each M As Object In G.Monsters
                    Dim Name As String = M.GetType().Name
                    ' Takes the first monster whose class name starts with "Phase" and was not
                    ' handled yet, sets its HP to 0 and returns True. While no new phase is
                    ' present it returns False, so each of the three Kill steps waits for the next
                    ' phase to appear.
                    If Name.StartsWith("Phase") AndAlso Not Seen.Contains(Name) Then
                        Seen.Add(Name)
                        ' IgnoreCase lets the HP field match in any letter case.
                        Dim HP As FieldInfo = M.GetType().GetField("HP", GameRun.Flags Or BindingFlags.IgnoreCase)
                        HP.SetValue(M, 0)
                        Return True
                    End If
                Next
                Return False
            End Function
        GameRun.RunSteps(GameRun.NewGame(AddressOf WalkOutOfTheDoor, AddressOf NextPlay, GoToLevel(8, 8), AddressOf NextPlay,
                               Kill, Kill, Kill,
                               Function(G) G.Mode = "EndCredits"))
        Assert.Equal(New String() {"PhaseOne", "PhaseTwo", "PhaseThree"}, Seen)
    End Sub

    <Fact>
    Public Sub EachAreasPlatformsAndWallsLandInItsBufferOnTheirRectangles()
        Dim Platform As RectangleF = RectangleF.FromLTRB(1200, 300, 1300, 316)
        Dim Walls() As RectangleF = {RectangleF.FromLTRB(0, 480, 900, 544), RectangleF.FromLTRB(1500, 400, 1564, 480)}
        Dim Area1 As Array = Nothing
        GameRun.RunSteps(GameRun.NewGame(Function(G)
                                              ' The geometry is put into Q before NewLevelInit,
                                              ' which builds the vertex buffers from it. The first
                                              ' wall spans X 0 to 900, so it lands outside area 1.
                                              G("Q.Platforms") = New ArrayList(New Object() {Platform})
                                              G("Q.Walls") = New ArrayList(Walls)
                                              G.Call("NewLevelInit")
                                              ' Locks buffer 1 and gets its vertices as an array
                                              ' of PositionNormalTextured values.
                                              Area1 = CType(G("VxB"), Microsoft.DirectX.Direct3D.VertexBuffer())(1).Lock(0, Microsoft.DirectX.Direct3D.LockFlags.None)
                                              Return True
                                          End Function))
        ' Area 1 (X 1000 to 1999): the field, then the platform's 24 vertices, then the second wall's 30.
        Assert.Equal(216 + 24 + 30, Area1.Length)
        ' Every vertex after the field must sit on its rectangle's edges. Indexes 216 to 239
        ' belong to the platform and 240 to 269 to the second wall; each X must be that
        ' rectangle's Left or Right, and each Y its Top or Bottom.
        For I As Integer = 216 To Area1.Length - 1
            Dim V As Microsoft.DirectX.Direct3D.CustomVertex.PositionNormalTextured = CType(Area1.GetValue(I), Microsoft.DirectX.Direct3D.CustomVertex.PositionNormalTextured)
            Dim R As RectangleF = If(I < 240, Platform, Walls(1))
            Assert.True(V.X = R.Left OrElse V.X = R.Right, "x of vertex " & I)
            Assert.True(V.Y = R.Top OrElse V.Y = R.Bottom, "y of vertex " & I)
        Next
    End Sub
End Class
