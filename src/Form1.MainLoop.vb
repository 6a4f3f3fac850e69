' Sets up the game window, logging, sound, the Direct3D device and the starting player state, then
' runs the whole game loop from inside the form's Load handler. Each pass dispatches on MyMode to
' one update or render routine, clears the shooting flag, updates the frame rate, pumps window
' messages and advances Tick, until Running goes False. Timed screens share the CtrTwo frame
' counter: each advances it and resets it to zero when it hands off to the next mode. InitBuffers
' creates the level-independent vertex buffers, while NewLevelInit sizes the per-level buffers
' from the counts of the level just loaded. After the loop, the teardown releases each Direct3D
' resource, releasing the conditional ones only under the same conditions that created them.
Imports System.Math
Imports System.Threading
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Namespace Project3
Partial Public Class Form1

    Inherits System.Windows.Forms.Form



    ''''''''''''''''''''''
    'here is a module level variable whose value will persist between rowisions
    'of the level across the surrounding kilounits.  It's ... utility will become
    'apparent below.
    'a pause
    'options (sound and x offset, the sort)
    'controls  (remap desired keys)
    'load and save (7 slots)
    'return to title
    'end game
    '////////////////////////////////////////////////////////////
    '2D array of persistent stuff
    '//////////////////////////////////////////////////////////////////


    Private Sub FormD_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Static locals holding the frame-rate timer. Both start at zero, so on the first frame
        ' TickCount is already past NextSecond and the one-second window opens immediately.
        Static NextSecond, FrameCounter As Integer
        ' Music extension appended when building paths such as the "Vertical" track at the start
        ' of a new game.
        Ext = ".mid"
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.FormBorderStyle = FormBorderStyle.FixedSingle
        Try
            Ri = New Random()
            ' The StreamWriter overwrites error.txt on each run; the Catch and Finally blocks
            ' write to it, so it must exist before anything that can throw later in the Try.
            SR = New System.IO.StreamWriter(Application.StartupPath & "\files\error.txt")
            Dim SoundList() As String = New String() {Application.StartupPath & "\files\metalslap.wav", _
                Application.StartupPath & "\files\metal.wav", Application.StartupPath & "\files\swash.wav", _
                Application.StartupPath & "\files\exposion.wav", Application.StartupPath & "\files\kank.wav", _
                Application.StartupPath & "\files\gravstep.wav", Application.StartupPath & "\files\swim dive.wav", _
                Application.StartupPath & "\files\Gun 5.wav", Application.StartupPath & "\files\creaky fast.wav", _
                Application.StartupPath & "\files\hit window.wav", Application.StartupPath & "\files\Hit garbage.wav", _
                Application.StartupPath & "\files\star.wav", Application.StartupPath & "\files\savepnt.wav", _
                Application.StartupPath & "\files\argh.wav", Application.StartupPath & "\files\augh.wav", _
                Application.StartupPath & "\files\Helicopter loop 1.wav"}
            Bbx = New Sonic3(Handle, SoundList) ' //object for sound playback and volume regulation
            ' Startup begins on the intro screen handled by IPLoop.
            MyMode = DisplayMode.IPIntroscrn
            Me.Size = New Size(800, 600)
            Dim D3 As New PresentParameters()
            Call SetPresentParams(D3)
            ' Adapter 0 as a hardware device with software vertex processing. Everything below
            ' that touches D9, including InitBuffers, needs it to exist first.
            D9 = New Device(0, Microsoft.DirectX.Direct3D.DeviceType.Hardware, Me, CreateFlags.SoftwareVertexProcessing, D3)
            D9.RenderState.CullMode = Cull.None
            ' MSDN: Cull.None  "Supports both clockwise- and counterclockwise-facing triangles."<-will need for buff extended movement phase
            D9.RenderState.ZBufferEnable = True 'depth tracking ...wall gets painted over instead of shared by fence
            D9.RenderState.Lighting = True
            D9.RenderState.Ambient = Color.DarkSlateGray 'maximum saturation of reflected light (pure intensity of diffusion)
            D9.RenderState.ZBufferWriteEnable = True

            ' Point-sprite scaling: sprite size changes with distance and is clamped between 16
            ' and 64 pixels.
            D9.RenderState.PointScaleEnable = True
            D9.RenderState.PointSizeMin = 16.0F
            D9.RenderState.PointSizeMax = 64.0
            D9.RenderState.PointScaleB = 2.0F

            D9.RenderState.AlphaBlendEnable = True
            ' Blended colour = source * alpha + destination * (1 - alpha); a texel with alpha 0.25
            ' keeps 75% of what is already drawn behind it.
            D9.RenderState.SourceBlend = Blend.SourceAlpha : D9.RenderState.DestinationBlend = Blend.InvSourceAlpha ' transparency

            PrT = PrimitiveType.TriangleList
            ' The camera sits 300 units in front of the focus point along Z at the same X and Y.
            ' The up vector is -Y because gravity adds to Y, so screen-down is +Y in this world.
            Camera = New Vector3(0, 548, -300)
            FocusPt = New Vector3(0, 548, 0)
            CamNormal = New Vector3(0, -1, 0)
            Q = New LevelSuite()
            LoadControls()
            LoadLevel(Application.StartupPath & "\files\cellar.dat")

            ' These lists are assigned after the first LoadLevel call, so whatever they held is
            ' replaced by empty lists before play begins.
            Q.SonicEvents = New System.Collections.ArrayList()
            Q.Monsters = New System.Collections.ArrayList()
            Q.Explosions = New System.Collections.ArrayList()
            Q.Negations = New System.Collections.ArrayList()
            Q.Shards = New System.Collections.ArrayList() 'shards and monsters and explosions - completely separate lists for killunit management
            ' Fourteen kilounits; VxB gets one vertex buffer slot per kilounit, and NewLevelInit
            ' relies on this size.
            KUSize = 14
            ReDim VxB(0 To KUSize - 1)

            LevelMajor = 0
            LevelMinor = 1

            ' Three shot slots, each filled with a zeroed SelfBullet so later code never meets a
            ' Nothing entry.
            ReDim Player.Shots(0 To 2)

            For Idx As Integer = 0 To Player.Shots.Length - 1
                Player.Shots(Idx) = New SelfBullet(0, 0, 0, 0, 0, 0, 0)
            Next
            Debug.WriteLine(Player.Shots.Length)
            Player.HP = 100
            Player.Lives = 3
            Player.ShotTime = 60
            ' // framerate / shot speed = lag between shots
            Player.ShotSpeed = 4.0F

            ' ReDim to 9 * 9 gives indices 0 to 81. MaxCoinCount is written nine values to a row,
            ' with the last two columns of each row set to zero.
            ReDim CompletedLev(9 * 9), HasUpgrade(9 * 9), CoinCount(9 * 9)
            MaxCoinCount = New Integer() {76, 103, 86, 163, 71, 78, 137, 0, 0, _
                113, 82, 61, 108, 137, 125, 101, 0, 0, _
                73, 130, 85, 96, 140, 124, 173, 0, 0, _
                136, 105, 135, 121, 178, 159, 145, 0, 0, _
                38, 88, 74, 204, 73, 34, 100, 0, 0, _
                115, 121, 158, 172, 156, 155, 207, 0, 0, _
                188, 166, 122, 221, 68, 93, 157, 0, 0, _
                143, 207, 144, 172, 251, 211, 257, 0, 0, _
                10, 10, 10, 10, 10, 10, 10, 0}

            ' ViewFiles has ten entries, matching the ten file names the load screen shows.
            ReDim RowUnlocked(0 To 8), ViewFiles(0 To 9)

            ReDim Player.OwnedBullets(0 To 9)
            Player.OwnedBullets(0) = False
            ' Twenty weapon flags, of which only the first starts owned, matching the SingleShot
            ' pattern chosen next.
            ReDim Player.OwnedWeapons(0 To 19)
            Player.OwnedWeapons(0) = True
            Player.WeaponType = ShotPattern.SingleShot
            Player.BulletType = ShotTypes.ShockWave
            ''''''''''''''''''''''''''''''''''''''''''''''''
            ReDim CusText(0 To 35) '//this guy is a much better message delivery tool

            ' Level-independent buffers are created once, after the device exists and before the
            ' loop starts drawing.
            InitBuffers()
            TextureMeshSetup()

            ' Mono's Windows Forms maps the window only once Load returns unless it is hidden first.
            Me.Visible = False : Me.Show()
            Me.Focus()
            ' The loop below keeps running until something sets Running to False.
            Running = True

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Do Until Me.Running = False
                ' In regular play Movement runs before Render. If Movement switches the mode to
                ' LevelIntro, ToNextLevel is called in the same frame.
                If MyMode = DisplayMode.Regular Then
                    Movement()
                    Render()
                    If MyMode = DisplayMode.LevelIntro Then ToNextLevel()
                ElseIf MyMode = DisplayMode.VictoryCutscene Then
                    VictoryLoop()
                    ' After the victory loop, reaching minor level 10 sends play into the level
                    ' intro for the next level.
                    If LevelMinor = 10 Then
                        MyMode = DisplayMode.LevelIntro
                        ToNextLevel()
                    End If
                ElseIf MyMode = DisplayMode.LevelIntro Then
                    RenderLevelIntro()
                    ' The counter is tested before it is incremented, so the switch to regular
                    ' play happens on the frame where it has already reached 180.
                    If CtrTwo >= 180 Then MyMode = DisplayMode.Regular
                    CtrTwo += 1
                ElseIf MyMode = DisplayMode.LevelTransfer Then
                    RenderLevelXfer()
                ElseIf MyMode = DisplayMode.WeaponSelect Then
                    ' Header line showing the current bullet and weapon enum names.
                    CusText(0) = Player.BulletType.ToString & " WITH " & Player.WeaponType.ToString & " --------------------------------------------------------------"
                    RenderWeaponSelect()
                ElseIf MyMode = DisplayMode.PauseMenu Then
                    RenderPauseMenu()
                ElseIf MyMode = DisplayMode.OptionsMenu Then
                    RenderOptions()
                ElseIf MyMode = DisplayMode.ControlsMenu Then
                    RenderControls()
                ElseIf MyMode = DisplayMode.SaveScreen Then
                    RenderSaveName()
                ElseIf MyMode = DisplayMode.LoadScreen Then
                    ' Rows 0 and 1 are the header and rule; rows 2 to 11 are the ten names in
                    ' ViewFiles.
                    CusText(0) = "Select game to load."
                    CusText(1) = "--------------------"
                    For Idx As Integer = 0 To 9
                        CusText(Idx + 2) = ViewFiles(Idx)
                    Next
                    RenderLoader()
                ElseIf MyMode = DisplayMode.YouDied Then
                    DiedLoop()
                ElseIf MyMode = DisplayMode.IPIntroscrn Then
                    IPLoop()
                ElseIf MyMode = DisplayMode.OpenToMainscrn Then
                    OpToMainLoop()
                ElseIf MyMode = DisplayMode.EndCredits Then
                    EndCreditLoop()
                ElseIf MyMode = DisplayMode.Mainscrn Then
                    MainScreenLoop()
                ElseIf MyMode = DisplayMode.CloseMainscrn Then
                    RenderCloseMS()
                    ' The closing title screen waits for exactly 2200 frames. Selexion then picks
                    ' the branch: 0 starts a new game from L0.dat, 1 opens the load screen and 2
                    ' opens the options menu.
                    If CtrTwo = 2200 Then
                        If Selexion = 0 Then
                            CurrentLevelFile = Application.StartupPath & "\files\L0.dat"
                            LoadLevel(CurrentLevelFile)
                            ' NewLevelInit creates the Bits list, which the GameIntro branch
                            ' writes into every frame, so it has to run before the mode changes.
                            NewLevelInit()
                            MyMode = DisplayMode.GameIntro
                            Bbx.PlayMusic(Application.StartupPath & "\files\" & "Vertical" & Ext)
                            CtrTwo = 0
                        ElseIf Selexion = 1 Then
                            Selexion = 0
                            ' Lists saved games as .pft files, viewed ten at a time from TopIdx.
                            AllFiles = System.IO.Directory.GetFiles(Application.StartupPath & "\files", "*.pft")
                            TopIdx = 0
                            ' With fewer than ten files the names are copied and the rest is
                            ' padded with dashes. For example, three files give an upper bound of
                            ' 2, so slots 0 to 2 hold names and 3 to 9 hold dashes. With no files
                            ' the bound is -1, the first loop is skipped and all ten slots are
                            ' dashes.
                            If AllFiles.GetUpperBound(0) < 9 Then
                                For Idx As Integer = 0 To AllFiles.GetUpperBound(0)
                                    ViewFiles(Idx) = System.IO.Path.GetFileName(AllFiles(Idx))
                                Next
                                For Idx As Integer = AllFiles.GetUpperBound(0) + 1 To 9
                                    ViewFiles(Idx) = "--------------"
                                Next
                            Else
                                For Idx As Integer = 0 To 9
                                    ViewFiles(Idx) = System.IO.Path.GetFileName(AllFiles(Idx + TopIdx))
                                Next
                            End If
                            MyMode = DisplayMode.LoadScreen
                            CtrTwo = 0
                        ElseIf Selexion = 2 Then
                            MyMode = DisplayMode.OptionsMenu
                            Selexion = 0
                            CtrTwo = 0
                        End If
                    End If
                    CtrTwo += 1
                ElseIf MyMode = DisplayMode.GameIntro Then
                    ' Scripted opening on a frame timeline. Frame 1 places the player and starts
                    ' looping sound 15, the sixteenth entry in SoundList. Frames up to 480 slide
                    ' the player right by 5 per frame: 479 steps from X = 199 reach 2594, the X
                    ' that frame 500 then sets.
                    If CtrTwo = 1 Then
                        SetCusText("All right, I am going to drop you off at the top of this building.  Be careful - I see something flying up ahead and movement on the rooftops.  Good luck.".ToUpper)
                        Bbx.PlayWaveLoop(15, True)
                        Player.Loc.X = 199
                        Player.Loc.Y = -1100
                    ElseIf CtrTwo <= 480 Then
                        Player.Loc.Offset(5, 0)
                    ElseIf CtrTwo = 500 Then
                        Player.Loc.X = 2594
                        Player.IsClimbing = True
                        Player.Direc = 1
                        Player.LB = -800
                        Player.LH = -1105

                        Player.OnIce = False
                        Player.OnSlope = False
                        Player.IsJumping = False
                    ElseIf CtrTwo >= 800 AndAlso CtrTwo < 950 Then
                        CusText(0) = "LEVEL " & LevelMajor.ToString & "-" & LevelMinor.ToString & _
                            "  - - - HEALTH " & Player.HP.ToString("000") & "%"
                        CusLines = 1
                        Player.Loc.Offset(0, 2)
                        Player.Veloc = 2
                        If Player.Loc.Top > Player.LB Then Player.Loc.Offset(0, Player.LH - Player.Loc.Bottom)
                        Player.AnimCycler = (Player.AnimCycler + 1) And 7
                    ElseIf CtrTwo = 950 Then
                        Player.IsClimbing = False
                        Player.IsJumping = True
                        MobileIndex = -1 : KonveyIndex = -1 : RTDIndex = -1 : PNMIndex = -1 : BreakGlassIndex = -1
                        Player.Veloc = 0
                    ElseIf CtrTwo >= 951 AndAlso CtrTwo <= 978 Then
                        If Player.IsJumping Then
                            Player.Loc.Offset(0, Player.Veloc + GRAVITY) : Player.Veloc += GRAVITY
                            If Player.Veloc >= TERMINALVELOCITY Then Player.Veloc = TERMINALVELOCITY
                        End If
                        If Player.IsJumping Then
                            Dim Bnx As AutoSuiteReturn = LevelSuite.WallJump(Q.Walls, Player.Loc, Player.Veloc, False)
                            If Bnx.RetState > 0 Then

                                If Bnx.RetState = SuiteReturnType.Landing Then
                                    Player.IsJumping = False
                                    Player.LeftEnd = Bnx.IncValue.Left
                                    Player.RightEnd = Bnx.IncValue.Right
                                    Player.AnimCycler = 0
                                    Player.OnIce = False
                                    Player.HorizontVeloc = 0
                                    Player.Loc.Offset(0, Bnx.IncValue.Top - Player.Loc.Bottom)
                                End If
                            End If
                        End If
                    ElseIf CtrTwo = 1080 Then
                        Q.AutoMessages(0) = New AutoMessage(2800, 1)
                        Q.AutoMessages(1) = New AutoMessage(6000, 2)
                        Q.AutoMessages(2) = New AutoMessage(10000, 12)
                        MyMode = DisplayMode.Regular
                        Bbx.StopWave(15)
                    End If
                    ' On every intro frame the light and Bits(0) follow the player's centre, 8 and
                    ' 16 units from Loc. The camera stays 300 units back, 20 units toward -Y, and
                    ' looks one unit to the left of its own X.
                    D9.Lights(0).Position = New Vector3(Player.Loc.X, Player.Loc.Y, 0.0)
                    Bits(0) = New Vector3(Player.Loc.X + 8.0F, Player.Loc.Y + 16.0F, 0.0)
                    Camera = New Vector3(Player.Loc.X + 8.0F, Player.Loc.Y + 16.0F - 20.0F, -300)
                    FocusPt = New Vector3(Player.Loc.X + 8.0F - 1.0F, Player.Loc.Y + 16.0F - 20.0F, 0)
                    RenderGameIntro()
                    CtrTwo += 1
                End If

                ' Shooting is treated as a per-frame flag, cleared after the mode's routine has
                ' used it.
                Player.IsShooting = False
                ' At each one-second boundary FPS is the frames counted in that window plus the
                ' current one, and the count restarts.
                If System.Environment.TickCount >= NextSecond Then '1 per second
                    NextSecond = System.Environment.TickCount + 1000
                    FPS = FrameCounter + 1
                    FrameCounter = 0
                Else : FrameCounter += 1 : End If
                ' The loop runs inside the Load handler, so input, painting and closing only get
                ' processed through this call.
                System.Windows.Forms.Application.DoEvents()
                Tick += 1
                ExitTimer -= 1
            Loop

            ' After each caption change, DoEvents repaints the title bar so it shows the current
            ' teardown step.
            Me.Text = "Buffer Dump"
            System.Windows.Forms.Application.DoEvents()
            SkyBuffer.Dispose()
            IPBuffer.Dispose()
            TitleBuffer.Dispose()
            IPPicture.Dispose()
            TitlePicture.Dispose()
            BlockFont.Dispose()

            '//////////////////////////////////////////////////////////////////
            Me.Text = "Bitmech Dump"
            System.Windows.Forms.Application.DoEvents()
            For Idx As Integer = 0 To Bitmech.GetUpperBound(0)
                Bitmech(Idx).Dispose()
            Next
            SkyTx.Dispose()
            '//////////////////////////////////////////////////////////////////
            Me.Text = "Floater Dump"
            System.Windows.Forms.Application.DoEvents()
            For Idx As Integer = 0 To Q.Floaters.Count - 1
                MM(Idx).Dispose()
            Next
            Me.Text = "PsTx Dump"
            System.Windows.Forms.Application.DoEvents()
            For Idx As Integer = 0 To 7
                PsTx(Idx).Dispose()
            Next
            '////////////////////////////////////////////
            Me.Text = "Tx Dump"
            System.Windows.Forms.Application.DoEvents()
            For Idx As Integer = 0 To Tx.GetUpperBound(0)
                Tx(Idx).Dispose()
            Next
            ' Kilounit buffers are released only when play has moved past the main screen and Bits
            ' has been created by NewLevelInit.
            If MyMode <> DisplayMode.Mainscrn AndAlso Not Bits Is Nothing Then
                Me.Text = "KUs VxB Dump"
                System.Windows.Forms.Application.DoEvents()
                For Idx As Integer = 0 To KUSize - 1
                    VxB(Idx).Dispose()
                Next

            End If
            Me.Text = "DynaVxB Dump"
            System.Windows.Forms.Application.DoEvents()
            ' DynaVxB is created only when the level has dynamic objects or an upgrade, so it may
            ' be Nothing here.
            If Not DynaVxB Is Nothing Then DynaVxB.Dispose()
            Me.Text = "Xlucent Dump"
            System.Windows.Forms.Application.DoEvents()
            ' Uses the same condition that created Xlucent in NewLevelInit. Or on the counts is
            ' nonzero when any list is non-empty.
            If CBool(Q.Lavas.Count Or Q.Waters.Count Or Q.Glasses.Count) Then Xlucent.Dispose()
            Me.Text = "Billbds Dump"
            System.Windows.Forms.Application.DoEvents()
            Exdo.Dispose()
            BackTx.Dispose()
            TextBfr.Dispose()
            Billboard.Dispose()
            Me.Text = "PsB Dump"
            System.Windows.Forms.Application.DoEvents()
            ' PsB exists only when the level had coins, mirroring its creation.
            If Q.Coins.Count > 0 Then PsB.Dispose()

            Me.Text = "Removing D9 device from form, please wait."
            System.Windows.Forms.Application.DoEvents()
            D9.Dispose()
            Me.Text = "Stopping Music, closing form"
            System.Windows.Forms.Application.DoEvents()
            Bbx.StopMusic()
        Catch Except As DirectXException
            MessageBox.Show("Error in DirectX 9.  Chances are that your graphics card does not support this version.")
            MessageBox.Show(Except.ToString)
        Catch Exx As Exception
            Me.Text = Exx.Message
            SR.WriteLine(Exx.ToString)
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(2000)
        Finally
            ' The final frame count is logged on every exit path, then the log is closed and the
            ' form shut.
            SR.WriteLine("End Execution " & Tick.ToString)
            SR.Close()
            Me.Close()

        End Try

    End Sub
    Private Sub InitBuffers()
        ' Managed-pool, write-only buffers are allocated once for the form's lifetime. Counts are
        ' vertices: SkyBuffer and IPBuffer hold 6 (two triangles), TitleBuffer 2 * 4 * 18 = 144
        ' and Billboard 256 * 2 * 4 = 2048.
        TextBfr = New VertexBuffer(GetType(CustomVertex.TransformedColoredTextured), TCTSize * 360, D9, Usage.WriteOnly, CustomVertex.TransformedColoredTextured.Format, Pool.Managed)
        Billboard = New VertexBuffer(GetType(CustomVertex.PositionColoredTextured), 256 * 2 * 4, D9, Usage.WriteOnly, CustomVertex.PositionColoredTextured.Format, Pool.Managed)
        SkyBuffer = New VertexBuffer(GetType(CustomVertex.TransformedColoredTextured), 2 * 3, D9, Usage.WriteOnly, CustomVertex.TransformedColoredTextured.Format, Pool.Managed)
        IPBuffer = New VertexBuffer(GetType(CustomVertex.TransformedColoredTextured), 2 * 3, D9, Usage.WriteOnly, CustomVertex.TransformedColoredTextured.Format, Pool.Managed)
        TitleBuffer = New VertexBuffer(GetType(CustomVertex.TransformedColoredTextured), 2 * 4 * 18, D9, Usage.WriteOnly, CustomVertex.TransformedColoredTextured.Format, Pool.Managed)
        OptionBuffer = New VertexBuffer(GetType(CustomVertex.TransformedColoredTextured), 2400, D9, Usage.WriteOnly, CustomVertex.TransformedColoredTextured.Format, Pool.Managed)
        ' ChopBuffer and Backgrd hold 12 vertices each, four triangles.
        ChopBuffer = New VertexBuffer(GetType(CustomVertex.PositionColoredTextured), 2 * 6, D9, Usage.WriteOnly, CustomVertex.PositionColoredTextured.Format, Pool.Managed)
        Backgrd = New VertexBuffer(GetType(CustomVertex.PositionNormalTextured), 2 * 6, D9, Usage.WriteOnly, CustomVertex.PositionNormalTextured.Format, Pool.Managed)

    End Sub
    ''' <summary>
    ''' Rebuilds the per-level state after LoadLevel has filled Q. It must run before anything draws
    ''' the level, because it creates and fills every buffer sized from the level's object counts.
    ''' </summary>
    Private Sub NewLevelInit()

        Me.Text = "Platform Tour"


        MobileIndex = -1
        KonveyIndex = -1
        RTDIndex = -1
        PNMIndex = -1
        ' One kilounit record per VxB slot, filled by PopulateKUs before their counts are read
        ' below.
        ReDim KU(0 To KUSize - 1)

        Bits = New System.Collections.ArrayList()
        ' Bits starts with the player's centre point, the same 8/16 offset used for Bits(0) during
        ' the intro.
        Bits.Add(New Vector3(Player.Loc.X + 8.0F, Player.Loc.Y + 16.0F, 0.0))
        ' Mx has 401 slots beyond the monster count, since the upper bound is Count + 400.
        ReDim Mx(0 To Q.Monsters.Count + 400)
        PopulateKUs()
        ' Each kilounit's buffer is sized exactly from its object counts times vertices per
        ' object. For example, a kilounit with 2 platforms and 1 wall needs FIELDVERTEXCOUNT + 48
        ' + 30 vertices. SetVertexBufferData must write no more than this.
        For Idx As Integer = 0 To KUSize - 1

            'this is the value of the rectangle's dimensions and the indexes for the kilounit vertex buffer
            VertexCount = (FIELDVERTEXCOUNT) + KU(Idx).PlatformCount * 24 + KU(Idx).WallCount * 30 + KU(Idx).JumpCount * 30 + _
            KU(Idx).IceCount * 30 + KU(Idx).BackdropCount * 6 + KU(Idx).TrapPlatformCount * 12 + _
            KU(Idx).SlopedwallCount * 30 + KU(Idx).ColumnCount * 36 + KU(Idx).ExtrawallCount * 30 + _
            KU(Idx).BulbCount * 15 + KU(Idx).LadderCount * 6 + KU(Idx).RopeCount * 36 + _
            KU(Idx).GroundCount * 60 + KU(Idx).ForeFenceCount * 6 * 4 + KU(Idx).AftFenceCount * 3 * 4 + _
            KU(Idx).FieldFenceCount * 3 * 2 * 2 + KU(Idx).EyeBeamCount * 39 * 4 + _
            KU(Idx).CrossStayCount * 30 + KU(Idx).CrateCount * 30 + KU(Idx).BackcrateCount * 30 + _
            KU(Idx).PlantCount * 3 * 2 + KU(Idx).StatueCount * 3 * 2 + KU(Idx).PictureCount * 3 * 2

            VxB(Idx) = New VertexBuffer(GetType(CustomVertex.PositionNormalTextured), VertexCount, D9, Usage.WriteOnly, CustomVertex.PositionNormalTextured.Format, Pool.Managed)
        Next
        ' Four vertices per coin, and only when the level has coins.
        If Q.Coins.Count > 0 Then PsB = New VertexBuffer(GetType(CustomVertex.PositionColoredTextured), Q.Coins.Count * 4, D9, Usage.WriteOnly, CustomVertex.PositionColoredTextured.Format, Pool.Managed)

        ' Created when the level has any moving or animated objects, or when Upgrade has a width.
        ' The count always adds 6 vertices. For example, 2 mobile walls and 1 RTD give 60 + 96 + 6
        ' = 162.
        If (Q.Mobilewalls.Count + Q.Conveyors.Count + Q.VideoscreenCount + Q.RTDs.Count + Q.Pneumos.Count) + Upgrade.Width > 0 Then
            Dim DaCount As Integer = 30 * Q.Mobilewalls.Count + 30 * Q.Conveyors.Count + 6 * Q.VideoscreenCount + 96 * (Q.RTDs.Count) + Q.Pneumos.Count * 96 + 6
            DynaVxB = New VertexBuffer(GetType(CustomVertex.PositionNormalTextured), DaCount, D9, Usage.WriteOnly, CustomVertex.PositionNormalTextured.Format, Pool.Managed)
        End If
        If CBool(Q.Lavas.Count Or Q.Waters.Count Or Q.Glasses.Count) Then
            ' 36 coloured vertices, twelve triangles, for each lava, water and glass object. For
            ' example, one lava and two waters give 108.
            Xlucent = New VertexBuffer(GetType(CustomVertex.PositionColored), 36 * Q.Lavas.Count + 36 * Q.Waters.Count + 36 * Q.Glasses.Count, D9, Usage.WriteOnly, CustomVertex.PositionColored.Format, Pool.Managed)
        End If
        ' Lighting and texture setup run before the freshly created buffers are filled.
        Lighting()
        TextureMeshSetup()
        SetVertexBufferData(VxB, D9)
        If CBool(Q.Lavas.Count Or Q.Waters.Count) Then SetXlucentBuffer(Xlucent, D9)
        SetBackgrd(Backgrd, D9)
    End Sub
    ''' <summary>
    ''' Advances the intro counter before testing it: music starts at 200, stops at 620 and the
    ''' title sequence begins at 900 with the counter reset. The early returns skip tests that
    ''' cannot match on the same frame.
    ''' </summary>
    Private Sub IPLoop()
        RenderIP()
        CtrTwo += 1
        If CtrTwo = 200 Then Bbx.PlayMusic(Application.StartupPath & "\files\" & "IP.mid") : Return
        If CtrTwo = 200 + 420 Then Bbx.StopMusic() : Return
        If CtrTwo = 900 Then
            MyMode = DisplayMode.OpenToMainscrn
            CtrTwo = 0
        End If
    End Sub
End Class
End Namespace
