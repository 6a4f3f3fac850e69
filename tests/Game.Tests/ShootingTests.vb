''' <summary>Shooting (NewShot), weapons and bullets, weapon select, save and load.</summary>
Public Class ShootingTests
    ''' <summary>
    ''' Sets the given indexes of one of the Player's Boolean arrays in place. Own(R,
    ''' "OwnedBullets", 0, 4) marks bullets 0 and 4. The array is a reference, so no SetPlayer
    ''' write-back is needed.
    ''' </summary>
    Private Shared Sub Own(ByVal G As GameRun, ByVal List As String, ByVal ParamArray Idx() As Integer)
        For Each I As Integer In Idx
            CType(G("Player." & List), Boolean())(I) = True
        Next
    End Sub

    Private Shared Function Shots(ByVal G As GameRun) As Project3.SelfBullet()
        ' Returns the player's shot array itself, so changing one of its bullets changes the
        ' game's.
        Return CType(G("Player.Shots"), Project3.SelfBullet())
    End Function

    ''' <summary>The class of each flying shot, slot by slot.</summary>
    Private Shared Function Flying(ByVal G As GameRun) As String
        ' Lists only flying slots, in slot order. It gives "" when none fly, which the steps use
        ' to wait until every slot is free again.
        Return String.Join(",", Shots(G).Where(Function(S) S.Flying).Select(Function(S) S.GetType().Name))
    End Function

    Private Shared Function Equipped(ByVal G As GameRun) As String
        ' Gives enum names such as "SpreadShot/ShockWave".
        Return G("Player.WeaponType").ToString() & "/" & G("Player.BulletType").ToString()
    End Function

    ''' <summary>
    ''' Title > New, through the game intro to play; then the title screen's own level (cellar.dat:
    ''' a floor from 0 to 1000 with its top at 500, the player at 100, 468) is loaded with the
    ''' game's LoadLevel and NewLevelInit, so each test stands on known ground, facing right.
    ''' </summary>
    Private Shared Function InPlay(ByVal ParamArray Rest() As Func(Of GameRun, Boolean)) As Func(Of GameRun, Boolean)()
        Dim Steps As Func(Of GameRun, Boolean)() = GameRun.NewGame(
            Function(R)
                ' LoadLevel is followed by NewLevelInit, as the game does. Direc and HP are set
                ' afterwards so each test starts facing right with full health.
                R.Call("LoadLevel", IO.Path.Combine(GameRun.FilesDir, "cellar.dat"))
                R.Call("NewLevelInit")
                R.SetPlayer("Direc", 1)
                R.SetPlayer("HP", 100)
                Return True
            End Function)
        Return Steps.Concat(Rest).ToArray()
    End Function

    <Fact>
    Public Sub FiringSendsThePatternOfTheBulletIntoFreeSlotsWhereItHarmsByItsType()
        ' Seen holds Objects because it mixes class lists, a Boolean and a count.
        Dim Seen As New List(Of Object), T0 As Integer
        ' 40 ahead of the player's middle; only screwers and a few others harm it, shockwaves pass.
        Dim Detector As New Project3.MotionDetector(148, 468, 0)
        GameRun.RunSteps(InPlay(
            Function(R)
                ' Owns bullets 0 and 4 and weapon 2. BulletType is left as it is, and its shots
                ' show up as the plain SelfBullet class.
                Own(R, "OwnedBullets", 0, 4) : Own(R, "OwnedWeapons", 2)
                R.SetPlayer("WeaponType", Project3.ShotPattern.SpreadShot)
                R.Monsters.Add(Detector)
                R.Press(Keys.F)
                ' Read right after the key press: the spread shot fills three slots at once.
                Seen.Add(Flying(R))
                T0 = CInt(R("Tick"))
                Return True
            End Function,
            Function(R) CInt(R("Tick")) > T0 + 30,
            Function(R)
                ' After 30 ticks the detector must still be in the monster list, because the first
                ' volley passed it.
                Seen.Add(R.Monsters.Contains(Detector))
                Return True
            End Function,
            Function(R) Flying(R) = "",
            Function(R)
                R.SetPlayer("WeaponType", Project3.ShotPattern.SingleShot)
                R.SetPlayer("BulletType", Project3.ShotTypes.Screwer)
                R.Press(Keys.F)
                Seen.Add(Flying(R))
                Return True
            End Function,
            Function(R) Not R.Monsters.Contains(Detector),
            Function(R)
                ' Expects no flying slot and no SelfBullet left in the monster list afterwards.
                Seen.Add(Flying(R)) : Seen.Add(R.Monsters.OfType(Of Project3.SelfBullet)().Count())
                Return True
            End Function))
        Assert.Equal(New Object() {"SelfBullet,SelfBullet,SelfBullet", True, "SelfScrewer", "", 0}, Seen)
    End Sub

    <Fact>
    Public Sub QAndZChangeTheWeaponWAndXTheBulletAmongThoseOwned()
        Dim Seen As New List(Of String)
        GameRun.RunSteps(InPlay(
            Function(R)
                ' Owns bullets 0 and 3 and weapons 2 and 17. The expected list shows only
                ' SingleShot, SpreadShot and SixteenShot are visited, so unowned weapons are
                ' skipped.
                Own(R, "OwnedBullets", 0, 3) : Own(R, "OwnedWeapons", 2, 17)
                For Each K As Keys In {Keys.Z, Keys.Z, Keys.Z, Keys.Q, Keys.X, Keys.X, Keys.W}
                    R.Press(K)
                    ' Recorded after each key. Z steps SingleShot, SpreadShot, SixteenShot and
                    ' wraps back to SingleShot, and Q goes the other way. X and W switch between
                    ' ShockWave and Rubberet.
                    Seen.Add(Equipped(R))
                Next
                Return True
            End Function))
        Assert.Equal(New String() {"SpreadShot/ShockWave", "SixteenShot/ShockWave", "SingleShot/ShockWave", "SixteenShot/ShockWave",
                                   "SixteenShot/Rubberet", "SixteenShot/ShockWave", "SixteenShot/Rubberet"}, Seen)
    End Sub

    <Fact>
    Public Sub WeaponSelectEquipsOwnedItemsAndFallsBackFromOthers()
        Dim Seen As New List(Of String)
        GameRun.RunSteps(InPlay(
            Function(R)
                Own(R, "OwnedBullets", 0, 1) : Own(R, "OwnedWeapons", 2)
                ' Pause > change equip; bullet column down to the aquabullet, weapon column down twice.
                R.Press(Keys.Back, Keys.Enter, Keys.Down, Keys.Right, Keys.Down, Keys.Down)
                Seen.Add(R.Mode)
                ' Expects WeaponSelect before this Enter, and Regular afterwards with
                ' SpreadShot/Aquabullet equipped.
                R.Press(Keys.Enter)
                Seen.Add(R.Mode) : Seen.Add(Equipped(R))
                ' Napalm and the parabolic shot are not owned.
                R.Press(Keys.Back, Keys.Enter, Keys.Down, Keys.Right, Keys.Down, Keys.Enter)
                ' Choosing the unowned napalm and parabolic shot leaves SingleShot/ShockWave
                ' equipped instead.
                Seen.Add(Equipped(R))
                Return True
            End Function))
        Assert.Equal(New String() {"WeaponSelect", "Regular", "SpreadShot/Aquabullet", "SingleShot/ShockWave"}, Seen)
    End Sub

    <Fact>
    Public Sub PauseSaveWritesTheTypedNameAndBackWithNoNameReturns()
        Dim Saved As String = IO.Path.Combine(GameRun.FilesDir, "ZQSAVE.pft"), Seen As New List(Of String)
        ' Any earlier file is deleted first, so the length check is about this run's save.
        IO.File.Delete(Saved)
        Try
            GameRun.RunSteps(InPlay(
                Function(R)
                    R("LevelMajor") = 1
                    R.Press(Keys.Back, Keys.Down, Keys.Down, Keys.Down, Keys.Enter)
                    Seen.Add(R.Mode)
                    ' Back with no name typed leaves the save screen for Regular without saving.
                    R.Press(Keys.Back)
                    Seen.Add(R.Mode)
                    ' The typed letters name the file ZQSAVE.pft, which Enter writes.
                    R.Press(Keys.Back, Keys.Down, Keys.Down, Keys.Down, Keys.Enter, Keys.Z, Keys.Q, Keys.S, Keys.A, Keys.V, Keys.E, Keys.Enter)
                    Seen.Add(R.Mode)
                    Return True
                End Function))
            Assert.Equal(New String() {"SaveScreen", "Regular", "Regular"}, Seen)
            ' 82 levels of 6 bytes, 20 weapons and 10 bullets, 3 shot numbers, 9 abilities, 1 spare.
            Assert.Equal(82 * 6 + 30 + 12 + 10, New IO.FileInfo(Saved).Length)
        Finally
            ' The save is removed so it does not appear in other tests' load lists.
            IO.File.Delete(Saved)
        End Try
    End Sub

    <Fact>
    Public Sub LoadListsTenSavesAtATimeAndBringsTheChosenOneBackToPlayAndShoot()
        Dim Saved As String = IO.Path.Combine(GameRun.FilesDir, "ZQLOAD.pft"), Seen As New List(Of Object), T0 As Integer
        Try
            GameRun.RunSteps(AddressOf GameRun.SkipToTitle,
                Function(R)
                    ' A game with more owned, saved by the game, then a fresh start as the program begins it.
                    Own(R, "OwnedBullets", 0, 7) : Own(R, "OwnedWeapons", 2, 17)
                    ' A five-slot shot array (indexes 0 to 4), so the load can be seen restoring
                    ' five slots.
                    R.SetPlayer("Shots", New Project3.SelfBullet(4) {})
                    R.SetPlayer("ShotTime", 120) : R.SetPlayer("LongJumpEnable", True)
                    CType(R("CompletedLev"), Boolean())(0) = True : CType(R("HasUpgrade"), Boolean())(0) = True
                    R.Call("SaveGame", Saved)
                    For Each C As Char In "ABCDEFGHIJ"
                        ' Ten copies plus the original give at least eleven saves, so the list
                        ' needs more than one window of ten.
                        IO.File.Copy(Saved, IO.Path.Combine(GameRun.FilesDir, "ZQLOAD" & C & ".pft"), True)
                    Next
                    ' Puts back the state of a fresh start: only weapon 0 owned, no bullets, three
                    ' empty slots. The load then has to restore everything itself.
                    R.SetPlayer("OwnedBullets", New Boolean(9) {}) : R.SetPlayer("OwnedWeapons", Enumerable.Range(0, 20).Select(Function(I) I = 0).ToArray())
                    R.SetPlayer("Shots", Enumerable.Range(0, 3).Select(Function(I) New Project3.SelfBullet(0, 0, 0, 0, 0, 0, 0)).ToArray())
                    R.SetPlayer("ShotTime", 60) : R.SetPlayer("LongJumpEnable", False)
                    CType(R("CompletedLev"), Boolean())(0) = False : CType(R("HasUpgrade"), Boolean())(0) = False
                    ' Down and Enter on the title screen open the load screen.
                    Return R.Press(Keys.Down, Keys.Enter)
                End Function,
                Function(R) R.Mode = "LoadScreen",
                Function(R)
                    Dim All() As String = CType(R("AllFiles"), String())
                    For I As Integer = 1 To 10
                        R.Press(Keys.Down)
                    Next
                    ' After ten Downs the window has scrolled by one: TopIdx is 1, and the tenth
                    ' visible name is AllFiles(10).
                    Seen.Add(R("TopIdx")) : Seen.Add(CType(R("ViewFiles"), String())(9) = IO.Path.GetFileName(All(10)))
                    Dim Target As Integer = Array.IndexOf(All.Select(Function(F) IO.Path.GetFileName(F)).ToArray(), "ZQLOAD.pft")
                    ' Presses Up or Down one at a time, checking Selexion after each, until the
                    ' cursor reaches the original save.
                    Do Until CInt(R("Selexion")) = Target
                        R.Press(If(CInt(R("Selexion")) < Target, Keys.Down, Keys.Up))
                    Loop
                    R.Press(Keys.Enter)
                    ' Loading leads to LevelTransfer. Expects weapons 0, 2 and 17, bullets 0 and
                    ' 7, five slots, ShotTime 120 and the long jump.
                    Seen.Add(R.Mode) : Seen.Add(Equipped(R))
                    Seen.Add(String.Concat(CType(R("Player.OwnedWeapons"), Boolean()).Select(Function(B) If(B, "1", "0"))))
                    Seen.Add(String.Concat(CType(R("Player.OwnedBullets"), Boolean()).Select(Function(B) If(B, "1", "0"))))
                    Seen.Add(Shots(R).Count(Function(S) S IsNot Nothing)) : Seen.Add(R("Player.ShotTime")) : Seen.Add(R("Player.LongJumpEnable"))
                    ' Level select opens on 1-1, cleared in the save.
                    Return R.Press(Keys.Enter)
                End Function,
                Function(R) R.Mode = "Regular",
                Function(R)
                    R.Press(Keys.F)
                    T0 = CInt(R("Tick"))
                    Return True
                End Function,
                Function(R) CInt(R("Tick")) > T0 + 5,
                Function(R)
                    ' One SelfBullet in play five ticks after firing shows the loaded game can
                    ' shoot.
                    Seen.Add(R.Monsters.OfType(Of Project3.SelfBullet)().Count())
                    Return True
                End Function)
        Finally
            ' Removes the original and all ten copies even if the run failed.
            For Each F As String In IO.Directory.GetFiles(GameRun.FilesDir, "ZQLOAD*.pft")
                IO.File.Delete(F)
            Next
        End Try
        Assert.Equal(New Object() {1, True, "LevelTransfer", "SingleShot/ShockWave", "10100000000000000100", "1000000100", 5, 120, True, 1}, Seen)
        ' error.txt must not mention an exception after this run.
        Assert.DoesNotContain("Exception", GameRun.ErrorTxt())
    End Sub

    <Fact>
    Public Sub LoadWithNoSavesStaysOnTheLoadScreen()
        Dim Aside As String = IO.Path.Combine(IO.Path.GetTempPath(), "NoSaves"), Seen As New List(Of String)
        IO.Directory.CreateDirectory(Aside)
        ' Every save is moved to a temp folder for the test and moved back in Finally, so the load
        ' list starts empty.
        For Each F As String In IO.Directory.GetFiles(GameRun.FilesDir, "*.pft")
            IO.File.Move(F, IO.Path.Combine(Aside, IO.Path.GetFileName(F)))
        Next
        Try
            GameRun.RunSteps(AddressOf GameRun.SkipToTitle, Function(R) R.Press(Keys.Down, Keys.Enter), Function(R) R.Mode = "LoadScreen",
                Function(R)
                    ' Neither Enter alone nor Down then Enter leaves the load screen when there is
                    ' nothing to load.
                    R.Press(Keys.Enter) : Seen.Add(R.Mode)
                    R.Press(Keys.Down, Keys.Enter) : Seen.Add(R.Mode)
                    Return True
                End Function)
        Finally
            For Each F As String In IO.Directory.GetFiles(Aside)
                IO.File.Move(F, IO.Path.Combine(GameRun.FilesDir, IO.Path.GetFileName(F)))
            Next
        End Try
        Assert.Equal(New String() {"LoadScreen", "LoadScreen"}, Seen)
    End Sub

    <Fact>
    Public Sub AmmoUpAddsASlotTheNextVolleyUses()
        Dim Seen As New List(Of Object)
        GameRun.RunSteps(InPlay(
            Function(R)
                ' Level 1-5 holds an AmmoUp; its box stands where the player does.
                R("LevelMajor") = 1 : R("LevelMinor") = 5
                ' Level 1-5 is set so the box counts as that level's AmmoUp. The box is put where
                ' cellar.dat places the player, at 100, 468.
                R("Upgrade") = New RectangleF(100, 468, 16, 32)
                Return True
            End Function,
            Function(R) Shots(R).Length = 4,
            Function(R)
                Seen.Add(CType(R("CusText"), String())(4))
                Own(R, "OwnedBullets", 0) : Own(R, "OwnedWeapons", 17)
                R.SetPlayer("WeaponType", Project3.ShotPattern.SixteenShot)
                R.Press(Keys.F)
                ' SixteenShot fires into only the four slots there are.
                Seen.Add(Shots(R).Count(Function(S) S.Flying))
                Return True
            End Function))
        Assert.Equal(New Object() {"(Now you can have 4 bullets active.)", 4}, Seen)
    End Sub

    ''' <summary>A form that is not run, with the state NewShot reads, facing right with Slots slots.</summary>
    Private Shared Function Armed(ByVal Slots As Integer) As GameRun
        ' The form is never shown, so its Load handler and frame loop never run. Every field
        ' NewShot reads is set by hand, and pressing F goes straight to the form's KeyDown
        ' handling.
        Dim G As New GameRun()
        G("Q") = New Project3.LevelSuite()
        G("Q.Monsters") = New ArrayList()
        ' A fixed seed keeps any random spread the same from run to run.
        G("Ri") = New Random(1)
        G("MyMode") = Project3.DisplayMode.Regular
        G("FireKey") = Keys.F
        G.SetPlayer("Shots", Enumerable.Range(0, Slots).Select(Function(I) New Project3.SelfBullet(0, 0, 0, 0, 0, 0, 0)).ToArray())
        G.SetPlayer("OwnedBullets", Enumerable.Repeat(True, 10).ToArray())
        G.SetPlayer("ShotSpeed", 4.0F) : G.SetPlayer("ShotTime", 60) : G.SetPlayer("Direc", 1)
        Return G
    End Function

    <Fact>
    Public Sub EachPatternFiresAsItsTextTellsAndEachBulletIsItsOwnClass()
        Dim G As GameRun = Armed(20), Counts As New List(Of Integer), Kinds As New List(Of String)
        For P As Integer = 0 To 19
            G.SetPlayer("WeaponType", CType(P, Project3.ShotPattern))
            ' Twenty fresh slots before each press, so no pattern is held back by slots still
            ' flying from the previous one.
            G.SetPlayer("Shots", Enumerable.Range(0, 20).Select(Function(I) New Project3.SelfBullet(0, 0, 0, 0, 0, 0, 0)).ToArray())
            G.Press(Keys.F)
            Counts.Add(Shots(G).Count(Function(S) S.Flying))
        Next
        Assert.Equal(New Integer() {1, 2, 3, 1, 1, 3, 3, 2, 2, 3, 4, 3, 3, 5, 4, 4, 5, 16, 6, 6}, Counts)
        G.SetPlayer("WeaponType", Project3.ShotPattern.SingleShot)
        For B As Integer = 0 To 9
            G.SetPlayer("BulletType", CType(B, Project3.ShotTypes))
            ' Even B gives Direc 0 and odd B gives 1. The expected "<" and ">" marks show that 0
            ' fires left and 1 fires right.
            G.SetPlayer("Direc", B Mod 2)
            G.Press(Keys.F)
            ' The newest bullet is taken as the last one added to Monsters.
            Dim Last As Project3.SelfBullet = CType(G.Monsters(G.Monsters.Count - 1), Project3.SelfBullet)
            Kinds.Add(Last.GetType().Name & If(Last.Veloc.X > 0, ">", "<"))
        Next
        Assert.Equal(New String() {"SelfBullet<", "SelfAquabullet>", "SelfNapalm<", "SelfRubberet>", "SelfScrewer<", "SelfForceMod>",
                                   "SelfCorkwheel<", "SelfStoneBullet>", "SelfPlasma<", "SelfPearl>"}, Kinds)
    End Sub

    <Fact>
    Public Sub AVolleyTakesOnlyFreeSlotsAndSlotsLeftByALevelLoadComeFree()
        Dim G As GameRun = Armed(3)
        G.SetPlayer("WeaponType", Project3.ShotPattern.SpreadShot)
        Dim Busy As Project3.SelfBullet = Shots(G)(1)
        ' Slot 1 is marked as flying and put in play, as if it were still in flight.
        Busy.Flying = True : G.Monsters.Add(Busy)
        G.Press(Keys.F)
        Assert.Same(Busy, Shots(G)(1))
        ' The three-shot spread fills only slots 0 and 2, leaving two new bullets plus the busy
        ' one.
        Assert.Equal(3, G.Monsters.Count)
        Assert.Equal(3, Shots(G).Count(Function(S) S.Flying))
        ' A level load makes a new monster list: the shots still flying are gone from play.
        G("Q.Monsters") = New ArrayList()
        ' All three slots are still marked flying, yet none of them is in the new list. All three
        ' are reused, so 3 new shots are in play.
        G.Press(Keys.F)
        Assert.Equal(3, G.Monsters.Count)
        ' Before the Shockwave bullets are owned (as on reaching the title screen) nothing fires.
        G("Q.Monsters") = New ArrayList()
        ' BulletType is still 0 here, so no owned bullet is equipped.
        CType(G("Player.OwnedBullets"), Boolean())(0) = False
        G.Call("NewShot")
        Assert.Equal(0, G.Monsters.Count)
        Assert.Equal(0, Shots(G).Count(Function(S) S.Flying))
    End Sub

    ''' <summary>
    ''' A right-angle shot passing over the player turns down at it; a homing shot heading left just
    ''' above the -PI seam, with the player left of it and lower, turns across the seam to it.
    ''' </summary>
    <Fact>
    Public Sub MonsterShotsTurnTowardThePlayer()
        Dim Turned As Project3.Bullet = Nothing, T0 As Integer
        ' An Ang of -3.0 sits just above -PI.
        Dim Homing As New Project3.HomingShot(316, 464, 1, 0.1F, 300) With {.Ang = -3.0F}
        GameRun.RunSteps(InPlay(
            Function(R)
                ' A right-angle shot starts left of the player and moves right at 4 per tick.
                R.Monsters.Add(New Project3.RAShot(60, 400, 4, 0, 0, 0, 100))
                R.Monsters.Add(Homing)
                T0 = CInt(R("Tick"))
                Return True
            End Function,
            Function(R)
                ' The first plain Bullet to appear is taken as the right-angle shot after its
                ' turn.
                If Turned Is Nothing Then Turned = R.Monsters.OfType(Of Project3.Bullet)().FirstOrDefault(Function(B) B.GetType() Is GetType(Project3.Bullet))
                Return Turned IsNot Nothing AndAlso CInt(R("Tick")) > T0 + 10
            End Function))
        ' Y grows downward here (the floor's top at 500 is below the player at 468), so a positive
        ' Y means it turned down toward the player.
        Assert.True(Turned.Veloc.Y > 0, "turned up")
        ' A cosine below -0.95 means a heading within about 18 degrees of straight left. The shot
        ' crossed the seam instead of swinging round through 0.
        Assert.True(Math.Cos(Homing.Ang) < -0.95, "heading " & Homing.Ang)
    End Sub

    ''' <summary>
    ''' A scorpion dropping onto two platforms that meet fires one burst of eight; a wheel rolling
    ''' left into a wall rolls back, as one rolling right does.
    ''' </summary>
    <Fact>
    Public Sub AScorpionFiresOneBurstAndAWheelRollsBackFromAWallOnItsLeft()
        Dim Scorpion As New Project3.SalkScorpion(900, 300), Wheel As New Project3.Corkwheel(300, 480, -4, 0, 0, 0, 500)
        Dim Burst, T0 As Integer
        GameRun.RunSteps(InPlay(
            Function(R)
                R.SetPlayer("Loc", New RectangleF(900, 468, 16, 32))
                ' The two platforms meet at X 910, under where the scorpion lands.
                R("Q.Platforms") = New ArrayList(New Object() {RectangleF.FromLTRB(820, 400, 910, 416), RectangleF.FromLTRB(910, 400, 1000, 416)})
                ' A floor, plus a wall from X 0 to 40 on the wheel's left.
                R("Q.Walls") = New ArrayList(New Object() {RectangleF.FromLTRB(0, 500, 1000, 564), RectangleF.FromLTRB(0, 300, 40, 500)})
                R.Monsters.Add(Scorpion) : R.Monsters.Add(Wheel)
                T0 = CInt(R("Tick"))
                Return True
            End Function,
            Function(R)
                ' Counted on the first tick the scorpion's bottom reaches 400, the platforms' top.
                ' After that the test waits 120 ticks.
                If Burst = 0 AndAlso Scorpion.Rect.Bottom = 400 Then Burst = R.Monsters.OfType(Of Project3.Aquabullet)().Count()
                Return Burst > 0 AndAlso CInt(R("Tick")) > T0 + 120
            End Function))
        ' Landing across both platforms fires exactly eight, not one burst per platform.
        Assert.Equal(8, Burst)
        ' The wheel starts at X 300 moving left. Its left edge past 100 after 120 ticks shows it
        ' turned back from the wall.
        Assert.True(Wheel.Rect.Left > 100, "wheel at " & Wheel.Rect.Left)
    End Sub
End Class
