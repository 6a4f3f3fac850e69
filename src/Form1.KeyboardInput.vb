' Turns keyboard events into game actions by branching on MyMode, so the same key means different
' things in play, in each menu, and in the save and load screens. During play, KeyDown sets
' held-key flags (Dwn, Lft, Rght, Up, GoFast), and KeyUp clears them; the jump code reads those
' flags, and a shot fires when FireKey is released. Every menu moves the shared Selexion cursor
' within its own range and confirms a choice by assigning a new MyMode, often also resetting
' CtrTwo or filling CusText for display. Running is set to False to end the game, and ToNextLevel
' raises LevelMinor before SetLevel runs.
Option Strict Off
Option Explicit On

Imports Microsoft.DirectX.DirectSound
Imports System.IO
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'True when game is running

    'Determines whether or not character has moved

    'Random integer

    'Custom message text variables

    'Load screen variables

    'True when player is running

    'last wall struck (for use of mobile walls)

    'Indexes of the objects the player stands on, and the exit

    'Level index number (by tens), and subindex

    'Current level set

    'Display mode variable

    'Counter variable, used for random purposes

    'Selexion index

    'Load screen status

    'Dependence on public variables for file saving actions

    'Used for tabulation

    'Control sets configurable through control menu

    'Functions as an input listener

    'True if input option is to be set.

    'Equip indicator timer.


    'FORM KEY DOWN
    'This function captures keyboard inputs made by the player
    'while operating the game.
    Private Sub FormD_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Weapon patterns use indexes 0 to 19 and bullet types 0 to 9, and the cycling loops below
        ' wrap at these counts; the counts also cap how many steps a search may take.
        Const WEAPONPATTERNCOUNT As Integer = 20
        Const BULLETTYPECOUNT = 10

        'Counter
        Dim Ctr As Integer

        'Equip index variable
        Dim Equip As Integer

        'Splits Filename before being saved
        Dim MyString() As String

        'Temporary integer variable to decipher zone/subsection
        Dim ff, gg, hh, mm As Integer

        'If in game mode....
        If MyMode = DisplayMode.Regular Then

            'Press escape twice to quit
            If e.KeyCode = Keys.Escape Then
                If ExitTimer > 0 Then
                    ' A second Escape quits only while ExitTimer is still above zero; otherwise
                    ' the first press just arms it at 120.
                    Running = False
                Else
                    ExitTimer = 120
                End If
            End If
            'Set up equipments
            If e.KeyCode = WeaponPrevKey Then
                Equip = Player.WeaponType
                Do
                    Ctr += 1
                    Equip -= 1
                    ' Steps backward from the current weapon, wrapping from -1 to 19, until an
                    ' owned weapon is found or Ctr reaches 20. Example: holding weapon 2 and
                    ' owning 0 and 15, the loop tries 1, then 0, and stops on 0. If no other
                    ' weapon is owned, twenty steps bring Equip back to the starting weapon.
                    If Equip = -1 Then Equip = WEAPONPATTERNCOUNT - 1
                Loop Until Player.OwnedWeapons(Equip) = True Or Ctr = WEAPONPATTERNCOUNT
                ' The ownership test is repeated because the loop can also end on the step
                ' counter, and an unowned index must never be equipped.
                If Player.OwnedWeapons(Equip) = True Then
                    Player.WeaponType = Equip
                End If
                ' The equip banner is written into CusText(1) only when two or fewer custom lines
                ' are showing, so a longer message already on screen is not overwritten;
                ' EquipTimer is reset each time the banner is written.
                If CusLines <= 2 Then
                    CusText(1) = Player.BulletType.ToString & " WITH " & Player.WeaponType.ToString & _
                    " --------------------------------------------------------------"
                    CusLines = 2
                    EquipTimer = EQUIPMAXTIMER
                End If
            ElseIf e.KeyCode = WeaponNextKey Then
                Equip = Player.WeaponType
                Do
                    Ctr += 1
                    Equip += 1
                    ' Same search as above, but forward, wrapping from 20 back to 0. Example:
                    ' holding 18 and owning 3, the loop tries 19, then 0, 1, 2, 3 and equips 3.
                    If Equip = WEAPONPATTERNCOUNT Then Equip = 0
                Loop Until Player.OwnedWeapons(Equip) = True Or Ctr = WEAPONPATTERNCOUNT
                If Player.OwnedWeapons(Equip) = True Then
                    Player.WeaponType = Equip
                End If
                If CusLines <= 2 Then
                    CusText(1) = Player.BulletType.ToString & " WITH " & Player.WeaponType.ToString & _
                    " --------------------------------------------------------------"
                    CusLines = 2
                    EquipTimer = EQUIPMAXTIMER
                End If
            End If
            If e.KeyCode = BulletPrevKey Then
                Equip = Player.BulletType
                Do
                    Ctr += 1
                    Equip -= 1
                    ' Bullet types cycle the same way over ten slots. Example: holding type 0 with
                    ' types 0 and 7 owned, the loop wraps to 9 and steps down to 7.
                    If Equip = -1 Then Equip = BULLETTYPECOUNT - 1
                Loop Until Player.OwnedBullets(Equip) = True Or Ctr = BULLETTYPECOUNT
                If Player.OwnedBullets(Equip) = True Then
                    Player.BulletType = Equip
                End If
                If CusLines <= 2 Then
                    CusText(1) = Player.BulletType.ToString & " WITH " & Player.WeaponType.ToString & _
                    " --------------------------------------------------------------"
                    CusLines = 2
                    EquipTimer = EQUIPMAXTIMER
                End If
            ElseIf e.KeyCode = BulletNextKey Then
                Equip = Player.BulletType
                Do
                    Ctr += 1
                    Equip += 1
                    ' Forward bullet search wrapping at 10; the Or condition stops it after ten
                    ' steps even if nothing else is owned.
                    If Equip = BULLETTYPECOUNT Then Equip = 0
                Loop Until Player.OwnedBullets(Equip) = True Or Ctr = BULLETTYPECOUNT
                If Player.OwnedBullets(Equip) = True Then
                    Player.BulletType = Equip
                End If
                If CusLines <= 2 Then
                    CusText(1) = Player.BulletType.ToString & " WITH " & Player.WeaponType.ToString & " --------------------------------------------------------------"
                    CusLines = 2
                    EquipTimer = EQUIPMAXTIMER
                End If
            End If

            'Sets keyflag of input to True
            If e.KeyCode = DownKey Then
                ' These flags stay True until the matching KeyUp clears them, so holding a key
                ' keeps the movement active; the jump code below also reads Dwn, Up, Lft and Rght
                ' to choose a jump kind.
                Dwn = True
            ElseIf e.KeyCode = LeftKey Then
                Lft = True
            ElseIf e.KeyCode = RightKey Then
                Rght = True
            ElseIf e.KeyCode = UpKey Then
                Up = True

                'Show menu to user
            ElseIf e.KeyCode = MenuKey Then
                ' The six entries written into CusText(2) to CusText(7) line up with Selexion 0 to
                ' 5, which the PauseMenu branch reads on Enter.
                MyMode = DisplayMode.PauseMenu
                CusText(0) = "PAUSE MENU"
                CusText(1) = "--------------"
                CusText(2) = "CHANGE EQUIP"
                CusText(3) = "RETURN TO GAME"
                CusText(4) = "GO TO LEVEL"
                CusText(5) = "SAVE THIS GAME"
                CusText(6) = "LOAD NEW GAME"
                CusText(7) = "QUIT"
                Selexion = 0

                'Run faster
            ElseIf e.KeyCode = RunKey Then
                GoFast = True

                'Jump
            ElseIf e.KeyCode = JumpKey Then

                'performs different action if the user is in water level
                If Player.InWater = True Then

                    'start jumping
                    Player.IsJumping = True
                    ' In water, a jump may start even while already jumping, because this branch
                    ' does not test IsJumping. Each of the stored object indexes is set to -1 so
                    ' the player is no longer attached to a moving platform, conveyor or glass
                    ' pane. Down gives SUBLOWJUMPVELOCITY, Up with double jump enabled gives 1.42
                    ' times SUBINITIALVELOCITY, and any other case gives SUBINITIALVELOCITY.
                    Player.OnSlope = False
                    MobileIndex = -1
                    KonveyIndex = -1
                    RTDIndex = -1
                    PNMIndex = -1
                    BreakGlassIndex = -1
                    Player.IsClimbing = False
                    If Dwn = True Then
                        Player.Veloc = SUBLOWJUMPVELOCITY
                    ElseIf Up = True And Player.DoubleJumpEnable = True Then
                        Player.Veloc = SUBINITIALVELOCITY * 1.42
                    Else
                        Player.Veloc = SUBINITIALVELOCITY
                    End If
                ElseIf Player.WKReady = True And Player.WallKickEnable = True Then

                    'performs different action if the user might perform a wallkick
                    Player.WKReady = False
                    ' A wall kick uses up WKReady, cancels any long jump and flips Direc with 1 -
                    ' Direc, so a value of 0 becomes 1 and 1 becomes 0. BreakGlassIndex is kept
                    ' here, unlike the other jump branches, so the glass pane being kicked can
                    ' shatter below.
                    Player.WKActive = True
                    Player.IsJumping = True
                    Player.OnSlope = False
                    Player.IsLongJumping = False
                    MobileIndex = -1
                    KonveyIndex = -1
                    RTDIndex = -1
                    PNMIndex = -1
                    Player.IsClimbing = False
                    If Dwn = True Then
                        Player.Veloc = LOWJUMPVELOCITY
                    Else
                        Player.Veloc = SBARINITIALVELOCITY
                    End If

                    'also change direction
                    Player.Direc = 1 - Player.Direc

                    'break glass as well
                    If BreakGlassIndex >= 0 Then

                        'set the wall to be broken
                        Wall = Q.Glasses(BreakGlassIndex)

                        'split the thing
                        Q.AddShard(Wall.Left, LOWGRAVITY * Wall.Top + 0.75F * Wall.Bottom, Ri.Next(11) * 0.5F - 2.5F)
                        ' Four shards are spawned, one on each edge of the pane: the left and
                        ' right edges use the pane's X bounds, and the top and bottom edges use
                        ' its Y bounds, with the other coordinate mixed from both bounds.
                        Q.AddShard(Wall.Right, 0.75F * Wall.Top + LOWGRAVITY * Wall.Bottom, Ri.Next(11) * 0.5F - 2.5F)
                        Q.AddShard(LOWGRAVITY * Wall.Left + 0.75F * Wall.Right, Wall.Top, Ri.Next(11) * 0.5F - 2.5F)
                        Q.AddShard(0.75F * Wall.Left + LOWGRAVITY * Wall.Right, Wall.Bottom, Ri.Next(11) * 0.5F - 2.5F)
                        ' The pane is not removed from Q.Glasses. Its entry is overwritten with an
                        ' empty rectangle at (-1, 1000), so every other pane keeps the same index.
                        ' BreakGlassIndex is then cleared so the pane cannot be broken twice.
                        Wall = New RectangleF(-1, 1000, 0, 0)

                        'also play sound
                        Bbx.PlayWave(SonicEventType.BreakGlass, True)

                        'update level
                        Q.Glasses(BreakGlassIndex) = Wall
                        BreakGlassIndex = -1
                    End If
                ElseIf Player.IsJumping = False Then

                    'if not in water
                    Player.IsJumping = True
                    ' On land, a jump starts only when the player is not already jumping, and the
                    ' same attachment indexes are cleared as in the water case.
                    Player.OnSlope = False
                    MobileIndex = -1
                    KonveyIndex = -1
                    RTDIndex = -1
                    PNMIndex = -1
                    BreakGlassIndex = -1
                    Player.IsClimbing = False
                    ' Holding Down always gives LOWJUMPVELOCITY and also starts a long jump when
                    ' LongJumpEnable is set, whether or not Left or Right is held. Without Down,
                    ' holding Up with double jump enabled gives DOUBLEJUMPVELOCITY; otherwise the
                    ' jump uses SBARINITIALVELOCITY.
                    If Dwn = True Then
                        If Lft = True Or Rght = True Then
                            If Player.LongJumpEnable = True Then
                                Player.IsLongJumping = True
                                Player.Veloc = LOWJUMPVELOCITY
                            Else
                                Player.Veloc = LOWJUMPVELOCITY
                            End If
                        Else
                            If Player.LongJumpEnable = True Then
                                Player.IsLongJumping = True
                                Player.Veloc = LOWJUMPVELOCITY
                            Else
                                Player.Veloc = LOWJUMPVELOCITY
                            End If
                        End If
                    Else
                        If Up = True And Player.DoubleJumpEnable = True Then
                            Player.Veloc = DOUBLEJUMPVELOCITY
                        Else
                            Player.Veloc = SBARINITIALVELOCITY
                        End If
                    End If
                End If

                'Enters the next level
            ElseIf e.KeyCode = UseDoorKey Then
                If Player.Loc.IntersectsWith(Exitdoor) Then
                    ' Coin records are kept in one flat array with nine entries per major level,
                    ' at index (LevelMajor - 1) * 9 + (LevelMinor - 1). Example: level 2-3 maps to
                    ' 9 + 2 = 11. The record only ever goes up, and when LevelMajor is below 1 the
                    ' record and unlocked rows are left unchanged.
                    If LevelMajor >= 1 Then
                        If Player.Coincount > CoinCount((LevelMajor - 1) * 9 + (LevelMinor - 1)) Then _
                        CoinCount((LevelMajor - 1) * 9 + (LevelMinor - 1)) = Player.Coincount
                        UpdateUnlockedRows()
                    End If
                    ' ToNextLevel changes LevelMinor and loads that level; the intro screen then
                    ' starts with CtrTwo at 0.
                    ToNextLevel()
                    MyMode = DisplayMode.LevelIntro
                    CtrTwo = 0
                End If
            End If

            'If in the pre game screen....
        ElseIf MyMode = DisplayMode.Mainscrn Then
            ' Any key on the main screen first raises CtrTwo to at least MAPWIDTH, before the key
            ' itself is handled.
            If CtrTwo < MAPWIDTH Then CtrTwo = MAPWIDTH

            'Keyboard input for mainscreen
            If e.KeyCode = Keys.Up Then
                Selexion -= 1
                ' The main menu has four rows, clamped to 0 through 3. Row 3 quits, while rows 0
                ' to 2 all start the CloseMainscrn transition with CtrTwo at 2000 and leave the
                ' chosen row in Selexion.
                If Selexion < 0 Then Selexion = 0
            ElseIf e.KeyCode = Keys.Down Then
                Selexion += 1
                If Selexion > 3 Then Selexion = 3
            ElseIf e.KeyCode = Keys.Enter Then
                If Selexion = 3 Then
                    Running = False
                Else
                    If Selexion = 0 Or Selexion = 1 Or Selexion = 2 Then
                        MyMode = DisplayMode.CloseMainscrn
                        CtrTwo = 2000
                    End If
                End If
                'Escape key activated
            ElseIf e.KeyCode = Keys.Escape Then
                Running = False
            End If

            'If in the optionssceen.
        ElseIf MyMode = DisplayMode.OptionsMenu Then

            'Player wants to leave the option screen.
            If e.KeyCode = Keys.Escape Then
                ' Options rows: 0 is wave volume, 1 is music volume and 2 opens the controls menu.
                Running = False

                'Go up, go down menu.
            ElseIf e.KeyCode = Keys.Up Then
                Selexion -= 1
                If Selexion < 0 Then Selexion = 0
            ElseIf e.KeyCode = Keys.Down Then
                Selexion += 1
                If Selexion > 2 Then Selexion = 2

                'Changes the volume.
            ElseIf e.KeyCode = Keys.Left Then
                If Selexion = 0 Then
                    ' Volumes move one step per key press and stay within 0 to 100; the range is
                    ' checked before each Set call.
                    If Bbx.WaveVol > 0 Then Bbx.SetWaveVolume(Bbx.WaveVol - 1)
                ElseIf Selexion = 1 Then
                    If Bbx.MusicVol > 0 Then Bbx.SetMusicVolume(Bbx.MusicVol - 1)
                End If
            ElseIf e.KeyCode = Keys.Right Then
                If Selexion = 0 Then
                    If Bbx.WaveVol < 100 Then Bbx.SetWaveVolume(Bbx.WaveVol + 1)
                ElseIf Selexion = 1 Then
                    If Bbx.MusicVol < 100 Then Bbx.SetMusicVolume(Bbx.MusicVol + 1)
                End If
            ElseIf e.KeyCode = Keys.Enter Then
                If Selexion = 0 Then
                    ' Enter on the wave row plays the shot sound, so the new volume can be heard.
                    Bbx.PlayWave(SonicEventType.Shoot, True)
                ElseIf Selexion = 2 Then
                    CtrTwo = 800
                    MyMode = DisplayMode.ControlsMenu
                    ' Selexion is reset because the controls menu uses its own fifteen-row range.
                    Selexion = 0
                End If
            ElseIf e.KeyCode = Keys.Back Then
                ' Back returns to the main screen with CtrTwo at 800, the same value used when
                ' skipping the intro.
                CtrTwo = 800
                MyMode = DisplayMode.MainScrn
            End If

            'Floating on the controls menu...
        ElseIf MyMode = DisplayMode.ControlsMenu Then
            ' The controls menu has two states. When ControlSet is True, the next key is stored as
            ' the binding for row Selexion; otherwise keys move the cursor. Escape is checked
            ' first, so it can never be bound.
            If e.KeyCode = Keys.Escape Then
                Running = False
            ElseIf ControlSet = True Then

                'Record the keystroke here.
                Select Case Selexion
                    ' Rows 0 to 12 each map to one of the thirteen configurable keys. ControlSet
                    ' is cleared right after, so only one keystroke is captured per arming.
                    Case 0
                        UpKey = e.KeyCode
                    Case 1
                        DownKey = e.KeyCode
                    Case 2
                        LeftKey = e.KeyCode
                    Case 3
                        RightKey = e.KeyCode
                    Case 4
                        JumpKey = e.KeyCode
                    Case 5
                        FireKey = e.KeyCode
                    Case 6
                        RunKey = e.KeyCode
                    Case 7
                        MenuKey = e.KeyCode
                    Case 8
                        UseDoorKey = e.KeyCode
                    Case 9
                        WeaponNextKey = e.KeyCode
                    Case 10
                        WeaponPrevKey = e.KeyCode
                    Case 11
                        BulletNextKey = e.KeyCode
                    Case 12
                        BulletPrevKey = e.KeyCode
                End Select

                'Return to original state.
                ControlSet = False
            Else

                'Go up, go down menu.
                If e.KeyCode = Keys.Up Then
                    Selexion -= 1
                    If Selexion < 0 Then Selexion = 0
                ElseIf e.KeyCode = Keys.Down Then
                    Selexion += 1
                    ' Rows 0 to 12 are bindings, row 13 saves and leaves, and row 14 restores the
                    ' default key set.
                    If Selexion > 14 Then Selexion = 14

                    'Set a particular control scheme.
                ElseIf (e.KeyCode = Keys.Right) Or (e.KeyCode = Keys.Enter) Then
                    If Selexion < 13 Then
                        ' Arming ControlSet means the next KeyDown in this mode is recorded
                        ' instead of being treated as navigation.
                        ControlSet = True
                    ElseIf Selexion = 14 Then

                        'Control set 1 key combinations
                        UpKey = Keys.Up
                        DownKey = Keys.Down
                        LeftKey = Keys.Left
                        RightKey = Keys.Right
                        FireKey = Keys.F
                        RunKey = Keys.ShiftKey
                        JumpKey = Keys.Space
                        MenuKey = Keys.Back
                        UseDoorKey = Keys.Enter
                        WeaponPrevKey = Keys.Q
                        WeaponNextKey = Keys.Z
                        BulletPrevKey = Keys.W
                        BulletNextKey = Keys.X
                    ElseIf Selexion = 13 Then

                        'Save controls and go out.
                        SaveControls()
                        ' Selexion is set to 2 so the options cursor returns to the controls row.
                        MyMode = DisplayMode.OptionsMenu
                        Selexion = 2
                        Exit Sub          'Important: control parameters destroyed.
                    End If
                ElseIf (e.KeyCode = Keys.Left) Or (e.KeyCode = Keys.Back) Then

                    'Save controls and go out.
                    SaveControls()
                    ' Left or Back also saves and leaves, so there is no path out of this menu,
                    ' other than Escape, that skips SaveControls.
                    MyMode = DisplayMode.OptionsMenu
                    Selexion = 2
                End If
            End If

            'player is dead
        ElseIf MyMode = DisplayMode.YouDied Then

            'Player wants to quit.
            If e.KeyCode = Keys.Escape Then
                Running = False

                'Retry the level
            ElseIf e.KeyCode = Keys.Enter Then
                ' Retrying reloads the current LevelMajor and LevelMinor through SetLevel and
                ' restores HP to 100 before play resumes.
                SetLevel()
                Player.HP = 100
                MyMode = DisplayMode.Regular
            End If

            'When the user wants to start his game...
        ElseIf MyMode = DisplayMode.LoadScreen Then

            'Down arrow pressed
            If e.KeyCode = Keys.Down Then
                ' The load screen shows a ten-row window of AllFiles in ViewFiles, starting at
                ' TopIdx. Down stops at the last file and scrolls the window by one when the
                ' cursor passes its bottom row. Example: with TopIdx 0, moving from 9 to 10 makes
                ' TopIdx 1, so rows show files 1 to 10.
                Selexion += 1

                'Do not exceed lenght of file
                If Selexion > AllFiles.GetUpperBound(0) Then Selexion = AllFiles.GetUpperBound(0)

                'Scroll if above limit
                If Selexion > TopIdx + 9 Then
                    TopIdx += 1
                    For Ctr = 0 To 9
                        ViewFiles(Ctr) = Path.GetFileName(AllFiles(Ctr + TopIdx))
                    Next Ctr
                End If

                'Up arrow pressed
            ElseIf e.KeyCode = Keys.Up Then
                ' Up stops at 0 and scrolls the window back when the cursor moves above TopIdx, so
                ' the selected file stays visible.
                Selexion -= 1
                If Selexion < 0 Then Selexion = 0

                'Scroll if below limit
                If Selexion < TopIdx Then
                    TopIdx -= 1
                    For Ctr = 0 To 9
                        ViewFiles(Ctr) = Path.GetFileName(AllFiles(Ctr + TopIdx))
                    Next Ctr
                End If

                'Escape key pressed
            ElseIf e.KeyCode = Keys.Escape Then
                Running = False

                'Enter key pressed.  User wants to load save file
            ElseIf e.KeyCode = Keys.Enter AndAlso AllFiles.GetUpperBound(0) >= 0 Then

                'Load game with specified filename
                LoadGame(Application.StartupPath + "\files\" + Path.GetFileName(AllFiles(Selexion)))

                'Create the text
                LevelMajor = 1
                ' Enter works only if at least one file exists, since GetUpperBound is -1 for an
                ' empty list. After loading, the level grid opens on cell 0 (level 1-1), and the
                ' weapon and bullet are reset to SingleShot and ShockWave.
                LevelMinor = 1
                Selexion = 0
                MyMode = DisplayMode.LevelTransfer
                CusText(0) = "SELECT."

                'Reset weapon
                Player.WeaponType = ShotPattern.SingleShot
                Player.BulletType = ShotTypes.ShockWave
            End If

            'If in the pausemenu....
        ElseIf MyMode = DisplayMode.PauseMenu Then

            'Player wants to leave the pause menu.
            If e.KeyCode = Keys.Escape Then
                Running = False

                'Go up, go down menu.
            ElseIf e.KeyCode = Keys.Up Then
                Selexion -= 1
                ' The pause menu has six rows, clamped to 0 through 5, which match the CusText
                ' entries written when the menu opened.
                If Selexion < 0 Then Selexion = 0
            ElseIf e.KeyCode = Keys.Down Then
                Selexion += 1
                If Selexion > 5 Then Selexion = 5

                'Select option
            ElseIf e.KeyCode = Keys.Enter Then
                If Selexion = 5 Then
                    Running = False
                ElseIf Selexion = 0 Then
                    MyMode = DisplayMode.WeaponSelect
                    Selexion = 0
                ElseIf Selexion = 1 Then
                    MyMode = DisplayMode.Regular
                ElseIf Selexion = 2 Then
                    If LevelMajor >= 1 Then
                        ' The level grid opens with its cursor on the current level, using the
                        ' same flat index as the coin records.
                        Selexion = (LevelMajor - 1) * 9 + (LevelMinor - 1)
                        MyMode = DisplayMode.LevelTransfer
                        CusText(0) = "SELECT."
                    End If
                ElseIf Selexion = 3 Then
                    If LevelMajor >= 1 Then
                        ' Filename is cleared so the save screen starts with an empty name; both
                        ' this row and the level row do nothing before a level with LevelMajor of
                        ' at least 1 has been reached.
                        Filename = ""
                        MyMode = DisplayMode.SaveScreen
                    End If
                ElseIf Selexion = 4 Then
                    Selexion = 0
                    ' Lists the .pft files in the files folder. Fewer than ten files leaves the
                    ' spare rows filled with dashes. Example: three files give an upper bound of
                    ' 2, so rows 0 to 2 hold names and rows 3 to 9 hold dashes.
                    AllFiles = Directory.GetFiles(Application.StartupPath & "\files", "*.pft")
                    TopIdx = 0
                    If AllFiles.GetUpperBound(0) < 9 Then
                        For Ctr = 0 To AllFiles.GetUpperBound(0)
                            ViewFiles(Ctr) = Path.GetFileName(AllFiles(Ctr))
                        Next Ctr
                        For Ctr = AllFiles.GetUpperBound(0) + 1 To 9
                            ViewFiles(Ctr) = "--------------"
                        Next Ctr
                    Else
                        For Ctr = 0 To 9
                            ViewFiles(Ctr) = Path.GetFileName(AllFiles(Ctr + TopIdx))
                        Next Ctr
                    End If
                    MyMode = DisplayMode.LoadScreen
                    CtrTwo = 0
                End If
            End If

            'When the user wants to go to another level only
        ElseIf MyMode = DisplayMode.LevelTransfer Then

            'Player wants to quit.
            If e.KeyCode = Keys.Escape Then
                Running = False
                'Player wants to access level, check if it's unlocked already
            ElseIf e.KeyCode = Keys.Enter Then
                ' The grid is nine cells per row, so cell Selexion is shown as row Selexion \ 9 +
                ' 1 and column Selexion Mod 9 + 1. Enter loads the cell only when IsLevelClear
                ' accepts the zone and subsection derived from it.
                If IsLevelClear(ZoneFromSelexionEx(Selexion) + 1, SubsecFromSelexionEx(Selexion) + 1) Then
                    LevelMajor = ZoneFromSelexionEx(Selexion) + 1
                    LevelMinor = SubsecFromSelexionEx(Selexion) + 1
                    SetLevel()
                    MyMode = DisplayMode.LevelIntro
                    CtrTwo = 0
                End If

                'Up arrow pressed
            ElseIf e.KeyCode = Keys.Up Then
                ' Up moves one row (nine cells), wrapping from the top row to the row starting at
                ' 72. The later checks step off cells that are not allowed: 80 becomes 71, row 8
                ' is skipped when RowUnlocked(8) is False, and a column-8 cell is skipped when its
                ' zone's row is locked. Example: from 3, Up gives 75, and with row 8 locked it
                ' gives 66.
                If Selexion <= 8 Then
                    Selexion += 72
                Else
                    Selexion -= 9
                End If
                If Selexion = 80 Then Selexion = 71
                If Selexion >= 72 Then
                    If RowUnlocked(8) = False Then Selexion -= 9
                End If
                If Selexion Mod 9 = 8 Then
                    If RowUnlocked(ZoneFromSelexionEx(Selexion)) = False Then Selexion -= 10
                End If

                'Left arrow pressed
            ElseIf e.KeyCode = Keys.Left Then
                ' Left wraps within the row, so column 0 goes to column 8. Example: 18 goes to 26,
                ' and if that row's column 8 is locked it becomes 25.
                If Selexion Mod 9 = 0 Then
                    Selexion += 8
                Else
                    Selexion -= 1
                End If
                If Selexion = 80 Then Selexion = 79
                If Selexion Mod 9 = 8 Then
                    If RowUnlocked(ZoneFromSelexionEx(Selexion)) = False Then Selexion -= 1
                End If

                'Right arrow pressed
            ElseIf e.KeyCode = Keys.Right Then
                ' Right wraps column 8 back to column 0 of the same row. Example: 25 goes to 26,
                ' and if column 8 is locked it drops by 8 to 18, column 0 of that row.
                If Selexion Mod 9 = 8 Then
                    Selexion -= 8
                Else
                    Selexion += 1
                End If
                If Selexion = 80 Then Selexion = 72
                If Selexion Mod 9 = 8 Then
                    If RowUnlocked(ZoneFromSelexionEx(Selexion)) = False Then Selexion -= 8
                End If

                'Down arrow pressed
            ElseIf e.KeyCode = Keys.Down Then
                ' Down moves nine cells, wrapping from the row at 72 and above back to the top.
                ' Example: 65 goes to 74, and with row 8 locked it becomes 2.
                If Selexion >= 72 Then
                    Selexion -= 72
                Else
                    Selexion += 9
                End If
                If Selexion = 80 Then Selexion = 0
                If Selexion >= 72 Then
                    If RowUnlocked(8) = False Then Selexion -= 72
                End If
                If Selexion Mod 9 = 8 Then
                    If RowUnlocked(ZoneFromSelexionEx(Selexion)) = False Then Selexion -= 8
                End If
            End If
            'Recreate the text
            CusText(0) = "LEVEL " & (Selexion \ 9 + 1).ToString & "-" & (Selexion Mod 9 + 1).ToString & "  "
            If ((Selexion + 1) Mod 9) <> 8 Then
                If HasUpgrade(Selexion) Then
                    CusText(0) = CusText(0) & "UPGRADE FOUND "
                Else
                    CusText(0) = CusText(0) & "UPGRADE NOT FOUND "
                End If
                CusText(0) = CusText(0) & CoinCount(Selexion) & "/" & MaxCoinCount(Selexion)
            End If

            'If floating on the weapon select menu...
        ElseIf MyMode = DisplayMode.WeaponSelect Then

            'Left arrow pressed
            If e.KeyCode = Keys.Left Then
                ' Weapon select has three columns: 0 for bullets, 1 for weapons 0 to 9 and 2 for
                ' weapons 10 to 19. Moving between columns 1 and 2 shifts WeaponType by 10.
                ' Example: weapon 3 becomes 13 when moving right into column 2, and 3 again when
                ' moving back left.
                Selexion -= 1
                If Selexion = 1 Then
                    Player.WeaponType -= 10
                ElseIf Selexion < 0 Then
                    Selexion = 0
                End If

                'Right arrow pressed
            ElseIf e.KeyCode = Keys.Right Then
                Selexion += 1
                If Selexion = 2 Then
                    Player.WeaponType += 10
                ElseIf Selexion > 2 Then
                    Selexion = 2
                ElseIf Selexion = 1 Then
                    ' Entering column 1 from column 0 brings a weapon of 10 or more back into the
                    ' 0 to 9 range.
                    If Player.WeaponType >= 10 Then Player.WeaponType -= 10
                End If

                'Up arrow pressed
            ElseIf e.KeyCode = Keys.Up Then
                If Selexion = 0 Then
                    ' Up lowers the index within the current column. Going past the start of a
                    ' column assigns a fixed enum value instead of wrapping around.
                    Equip = Player.BulletType - 1
                    If Equip < 0 Then
                        Player.BulletType = ShotTypes.ShockWave
                    Else
                        Player.BulletType = Equip
                    End If
                ElseIf Selexion = 1 Then
                    Equip = Player.WeaponType - 1
                    If Equip < 0 Then
                        Player.WeaponType = ShotPattern.SingleShot
                    Else
                        Player.WeaponType = Equip
                    End If
                ElseIf Selexion = 2 Then
                    Equip = Player.WeaponType - 1
                    If Equip < 10 Then
                        Player.WeaponType = ShotPattern.MeteorShot
                    Else
                        Player.WeaponType = Equip
                    End If
                End If

                'Down arrow pressed
            ElseIf e.KeyCode = Keys.Down Then
                If Selexion = 0 Then
                    ' Down raises the index, with each column capped by its own fixed enum value:
                    ' past 9 for bullets and column 1, and past 19 for column 2.
                    Equip = Player.BulletType + 1
                    If Equip > 9 Then
                        Player.BulletType = ShotTypes.Pearl
                    Else
                        Player.BulletType = Equip
                    End If
                ElseIf Selexion = 1 Then
                    Equip = Player.WeaponType + 1
                    If Equip > 9 Then
                        Player.WeaponType = ShotPattern.BackhandShot
                    Else
                        Player.WeaponType = Equip
                    End If
                ElseIf Selexion = 2 Then
                    Equip = Player.WeaponType + 1
                    If Equip > 19 Then
                        Player.WeaponType = ShotPattern.ClusterShot
                    Else
                        Player.WeaponType = Equip
                    End If
                End If

                'User wants to select current instance
            ElseIf e.KeyCode = Keys.Enter Then

                'Make changes and get back!
                If Player.OwnedBullets(Player.BulletType) = False Then Player.BulletType = ShotTypes.ShockWave
                ' Browsing may land on items the player does not own. On Enter, unowned picks fall
                ' back to ShockWave and SingleShot before play resumes.
                If Player.OwnedWeapons(Player.WeaponType) = False Then Player.WeaponType = ShotPattern.SingleShot
                MyMode = DisplayMode.Regular
            End If

            'If in the open to mainscreen menu...
        ElseIf (MyMode = DisplayMode.IPIntroscrn) Or (MyMode = DisplayMode.OpenToMainscrn) Then
            ' Any key skips the intro screens. It jumps to the main screen, starts the title music
            ' from the files folder with the extension Ext, resets the shot with NewShot and sets
            ' the window caption.
            CtrTwo = 800  'Mainsrcn counter
            MyMode = DisplayMode.Mainscrn
            Bbx.PlayMusic(Application.StartupPath + "\files\PlatformTour" & Ext)
            NewShot()     'Reset chracter shot
            Text = SPLASHCAPTION
            'Back button is pressed while in the victory cutscene...
        ElseIf MyMode = DisplayMode.VictoryCutscene Then
            If e.KeyCode = Keys.Back Then
                ' Back during the victory scene resets CtrTwo to 0 and sets LevelMinor to 10.
                CtrTwo = 0
                LevelMinor = 10
            End If

            'End credits: escape quits.
        ElseIf MyMode = DisplayMode.EndCredits Then
            If e.KeyCode = Keys.Escape Then Running = False
            'User is saving level...
        ElseIf MyMode = DisplayMode.SaveScreen Then
            If (e.KeyCode >= Keys.A And e.KeyCode <= Keys.Z) Or (e.KeyCode >= Keys.NumPad0 And e.KeyCode <= Keys.NumPad9) Then
                ' Only letters and number-pad keys are accepted, and each is appended by its Keys
                ' enum name. A letter key adds one character, while a number-pad key adds its full
                ' name, such as NumPad5. The length check is made before appending.
                If Filename.Length < 8 Then
                    Filename = Filename & e.KeyCode.ToString
                    CusText(0) = "TYPE FILENAME :" & Filename
                End If
            ElseIf e.KeyCode = Keys.Back Then
                ' Back on an empty name cancels the save and returns to play; otherwise it removes
                ' the last character.
                If Filename.Length <= 0 Then
                    MyMode = DisplayMode.Regular
                Else
                    Filename = Filename.Substring(0, Filename.Length - 1)
                    CusText(0) = "TYPE FILENAME :" & Filename
                End If
            ElseIf e.KeyCode = Keys.Enter Then
                ' Saves into the same files folder, with the same .pft extension, that the load
                ' screen lists.
                SaveGame(Application.StartupPath & "\files\" & Filename & ".pft")
                MyMode = DisplayMode.Regular
            End If
        End If
    End Sub

    'FORM KEY UP function
    Private Sub FormD_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Releasing a bound key clears the flag that KeyDown set, which ends movement or running.
        ' The checks form one ElseIf chain, so at most one action is handled for each released
        ' key.
        If e.KeyCode = DownKey Then
            Dwn = False
        ElseIf e.KeyCode = LeftKey Then
            Lft = False
        ElseIf e.KeyCode = RightKey Then
            Rght = False
        ElseIf e.KeyCode = UpKey Then
            Up = False
        ElseIf e.KeyCode = RunKey Then
            GoFast = False
        ElseIf e.KeyCode = FireKey Then
            ' Firing happens on release, only during play and only when OwnedBullets(0) is True.
            If MyMode = DisplayMode.Regular Then
                If Player.OwnedBullets(0) = True Then NewShot()
            End If
        End If
    End Sub

    'TO NEXT LEVEL
    'Sets level up for next.
    Private Sub ToNextLevel()
        ' LevelMinor must be raised before SetLevel runs so that the next level is loaded.
        ' Example: level 1-3 becomes 1-4.
        LevelMinor += 1
        SetLevel()
    End Sub

End Class
End Namespace
