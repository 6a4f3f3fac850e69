' Declares the main window of a Direct3D game as a Windows Forms form, together with the fields
' and constants its game and editor state would use. Main starts the message loop on a new Form1,
' and the constructor's InitializeComponent sets the client size, centres the window and sets its
' caption. Dispose releases the designer component container and then the base form. The physics
' constants come in pairs: the underwater ones are scaled-down copies of the normal ones.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports Microsoft.DirectX.Direct3DX
Imports System.Drawing.Imaging

Namespace Project3
Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' WithEvents lets methods of this form handle the Device's events through Handles clauses.
    ''' Reassigning the field moves those handlers to the new Device.
    ''' </summary>
    Private WithEvents D9 As Device 'Microsoft.DirectX.Direct3D.Device 
    Private components As System.ComponentModel.IContainer
    Private VxB() As VertexBuffer
    Private Xlucent As VertexBuffer
    Private DynaVxB As VertexBuffer
    Private PsB As VertexBuffer
    Private TextBfr As VertexBuffer
    Private Backgrd As VertexBuffer
    Private Billboard As VertexBuffer
    Private SkyBuffer As VertexBuffer
    Private SkyTx As Texture
    Private BackTx As Texture
    Private Exdo As Texture
    'Intro screen:
    Private IPPicture As Texture
    Private IPBuffer As VertexBuffer
    Private TitlePicture As Texture
    Private TitleBuffer As VertexBuffer
    Private OptionBuffer As VertexBuffer
    Private BlockFont As Texture
    'Level properties:
    Private Chopper As Texture
    Private ChopBuffer As VertexBuffer
    ''' <summary>
    ''' These four vertex fields cover the CustomVertex layouts in use: position+normal+texture,
    ''' position+colour, screen-space (pre-transformed) colour+texture, and position+colour+texture.
    ''' </summary>
    Private Vertex As CustomVertex.PositionNormalTextured
    Private PCVertex As CustomVertex.PositionColored
    Private TCVertex As CustomVertex.TransformedColoredTextured
    Private PCTVertex As CustomVertex.PositionColoredTextured
    Private Spots() As CustomVertex.PositionColoredTextured
    Private Running As Boolean, PrT As PrimitiveType
    Private Wallpaper, Luminous, LavaMtrl, WaterMtrl, GlasMtrl As Material
    Private Tx(), PsTx(), Bitmech() As Texture
    Private Fltr, Jumpbd, Mov As Texture
    Private MM() As MeshPlus
    Private Mx() As Matrix
    Private VertexCount As Integer
    Private Camera, FocusPt, CamNormal As Vector3
    Private AnglePl, AngleEv As Double
    Private Up, Lft, Rght, Dwn As Boolean 'Move Keys
    Private Ri As Random
    Private Tick, FPS As Integer
    Private CusText() As String
    Private CusLines As Integer
    Private DisplayActive As Boolean
    Private DisplayCounter As Integer
    Private AllFiles() As String
    Private ViewFiles() As String
    Private TopIdx As Integer
    Private Textspots() As CustomVertex.TransformedColoredTextured
    Private Bits As ArrayList
    Private Bbx As Sonic3

    ''' <summary>
    ''' The ! suffix makes each literal a Single. The Pi fractions below are computed at compile
    ''' time, so PiHalf is about 1.5707964.
    ''' </summary>
    Const Pi As Single = 3.1415927!
    Const PiHalf As Single = Pi / 2
    Const PiThird As Single = Pi / 3
    Const PiFourth As Single = Pi / 4
    Const PiFifth As Single = Pi / 5
    Const PiSixth As Single = Pi / 6
    Const PiEighth As Single = Pi / 8
    Const PiTenth As Single = Pi / 10
    ''' <summary>
    ''' Sin60 and Cos30 share one value because sin 60° = cos 30° = √3/2. Sin45 and Cos45 both equal
    ''' √2/2. RootThree is 2 × Sin60, and RootTwo is 2 × Sin45.
    ''' </summary>
    Const Sin60 As Single = 0.8660254!
    Const Cos30 As Single = 0.8660254!
    Const Sin45 As Single = 0.70710677!
    Const Cos45 As Single = 0.70710677!
    Const RootTwo As Single = 1.4142135!
    Const RootThree As Single = 1.7320508!
    ''' <summary>
    ''' 16 * 2 = 32 bytes, which matches a PositionNormalTextured vertex: eight 4-byte floats (3
    ''' position, 3 normal, 2 texture).
    ''' </summary>
    Const PNTSiez As Integer = 16 * 2
    Const PCTSize As Integer = 16
    Private SR As IO.StreamWriter

    Private Player As Personnel
    Private GoFast As Boolean
    Private Platform, Coin, Wall, Lava As RectangleF
    Private Floater As LevFloater
    Private Jumpboard As JumpingBoard
    Private MobileWall As IWallmove
    Private Datablk As DataBlock
    Private OpSw As OpenerSwitch
    Private Ladder As RectangleF
    Private MobileIndex, KonveyIndex As Integer
    Private RTDIndex, PNMIndex As Integer
    Private PNMData As Single
    Private KUSize As Integer
    Private KU() As KilounitArea
    Private Upgrade, Ice, Water, Backdrop As RectangleF
    Private TrapPlatform, Slopedwall As StandTrapezoid
    Private Exitdoor, Column As RectangleF
    'Beginning of Editor variables:
    'Map Attributes:
    Private LevelMajor, LevelMinor As Integer
    Private Q As LevelSuite
    Private MyMode As DisplayMode
    Private CtrTwo, Selexion As Integer
    Private CurrentLevelFile, AutoSaveLevel As String
    Private ActiveMessageIndex As Integer
    Private CompletedLev(), RowUnlocked(), HasUpgrade() As Boolean
    Private CoinCount(), MaxCoinCount() As Integer
    Private BreakGlassIndex As Integer
    Private Filename As String
    Private Ext As String
    Const MAPWIDTH As Integer = 800
    Const LANDHEIGHT As Integer = 568
    Const CHARWIDTH As Integer = 16
    Const CHARHEIGHT As Integer = 32
    Const HALFHEIGHT As Integer = 16
    Const HALFWIDTH As Integer = 8
    Const MOVESPEED As Single = 2
    Const FASTMOVESPEED As Single = 3
    Const SUBMOVESPEED As Single = 1
    Const SUBFASTMOVESPEED As Single = 1.5
    Const ICEUPSPEED As Single = 0.2
    Const WALKINGFRAMECOUNT As Integer = 4
    Const WALKINGFRAMECOUNTEX As Integer = 3
    ''' <summary>
    ''' Worked value: 3 * 2 + 1 = 7.
    ''' </summary>
    Const EFFWALKINGFRAMECOUNTEX As Integer = WALKINGFRAMECOUNTEX * 2 + 1
    Const FRAMEDIVCONST As Single = CHARHEIGHT
    Const FRAMETIME As Integer = 2
    ''' <summary>
    ''' 32 * 2.0 = 64.
    ''' </summary>
    Const REALFRAMEDIVCONST As Single = FRAMEDIVCONST * 2.0!
    ''' <summary>
    ''' Takes its value from MAPHEIGHT, so changing that constant also moves this one.
    ''' </summary>
    Const BACKGROUNDDEPTH As Single = MAPHEIGHT
    Const CAMERAHIGH As Single = 20
    Const CAMERADOWN As Single = 20
    ''' <summary>
    ''' -600 / 2 = -300.
    ''' </summary>
    Const CAMERADEPTH As Single = -600 / 2
    Const CAMERADISTANCECONSTANT As Single = 300.6659198
    Const FIELDTILEDEPTH As Integer = 6
    Const FIELDTILEWIDTH As Integer = 6
    Const FIELDTILEAREA As Integer = (FIELDTILEWIDTH * FIELDTILEDEPTH)
    ''' <summary>
    ''' VB's / is floating division, so 36 / 6 = 6.0, which converts exactly to the Integer 6. A
    ''' non-multiple of 6 here would be rounded.
    ''' </summary>
    Const FIELDTILEVTXCOUNT As Integer = (FIELDTILEAREA / 6)
    ''' <summary>
    ''' 36 * 6 = 216.
    ''' </summary>
    Const FIELDVERTEXCOUNT As Integer = 36 * 6
    Const SBARINITIALVELOCITY As Single = -8.38!
    Const DOUBLEJUMPVELOCITY As Single = -11.8996!
    Const LOWJUMPVELOCITY As Single = -5.2375!
    Const GRAVITY As Single = 0.38!
    ''' <summary>
    ''' 0.38 * 1.5 = 0.57.
    ''' </summary>
    Const GRAVITYTH As Single = GRAVITY * 1.5
    ''' <summary>
    ''' Smaller than GRAVITY (0.25 versus 0.38).
    ''' </summary>
    Const LOWGRAVITY As Single = 0.25! 'Special variable - abandon platform quickly!
    Const PLATFORMCLOSENESS As Single = 0
    Const PLATFORMDEPTH As Single = 100
    Const PLATFORMVTXCOUNT As Integer = 24
    Const COINSIZE As Integer = 16
    Const COINVTXCOUNT As Integer = 4
    ''' <summary>
    ''' \ is integer division: BULBSIZE = 16 \ 2 = 8, and BULBHALF = 8 \ 2 = 4.
    ''' </summary>
    Const BULBSIZE As Integer = COINSIZE \ 2
    Const BULBHALF As Integer = BULBSIZE \ 2
    Const COINFRAMECOUNT As Integer = 4
    Const WALLCLOSENESS As Single = -80
    Const WALLDEPTH As Single = 120
    ''' <summary>
    ''' Vertex counts are written as products; here 5 * 6 = 30.
    ''' </summary>
    Const WALLVTXCOUNT As Integer = 5 * 6
    Const LAVACLOSENESS As Single = -200
    Const LAVADEPTH As Single = 200
    Const LAVAVTXCOUNT As Integer = 6 * 6
    Const FLOATERSIZE As Integer = 16
    Const FLOATERDEPTH As Integer = -20
    Const FREQUENCYDIVIDER As Integer = 128
    Const TERMINALVELOCITY As Single = 20
    Const JUMPBOARDSIZE As Integer = 16
    Const JBDCLOSENESS As Single = -8
    Const JBDDEPTH As Single = 8
    Const JBDVTXCOUNT As Integer = 30
    Const RTDVTXCOUNT As Integer = 96
    Const PNEUMOVTXCOUNT As Integer = 96
    Const MOVINGWALLCLOSENESS As Single = 0
    Const MOVINGWALLDEPTH As Single = 100
    Const MOVINGWALLVTXCOUNT As Integer = 30
    Const ICECLOSENESS As Single = 10
    Const ICEDEPTH As Single = 100
    Const ICEVTXCOUNT As Integer = WALLVTXCOUNT
    Const ICEMAXSPEED As Single = 4
    Const WATERCLOSENESS As Single = -200
    Const WATERDEPTH As Single = 200
    Const WATERVTXCOUNT As Integer = LAVAVTXCOUNT
    Const GLASSCLOSENESS As Single = WALLCLOSENESS
    Const GLASSDEPTH As Single = WALLDEPTH
    Const GLASSVTXCOUNT As Integer = 6 * 6
    Const BACKDROPDEPTH As Single = GLASSDEPTH
    Const BACKDROPVTXCOUNT As Integer = 6
    Const TRAPPLATFORMCLOSENESS As Single = 0
    Const TRAPPLATFORMDEPTH As Single = PLATFORMDEPTH
    ''' <summary>
    ''' 24 \ 2 = 12.
    ''' </summary>
    Const TRAPPLATFORMVTXCOUNT As Integer = PLATFORMVTXCOUNT \ 2
    Const SLOPEDWALLCLOSENESS As Single = WALLCLOSENESS
    Const SLOPEDWALLDEPTH As Single = WALLDEPTH
    Const SLOPEDWALLVTXCOUNT As Integer = 15 * 2
    Const COLUMNVTXCOUNT As Integer = 6 * 6
    Const EXWALLCLOSENESS As Single = WALLCLOSENESS
    Const EXWALLDEPTH As Single = WALLDEPTH
    Const EXWALLVTXCOUNT As Integer = 15 * 2
    Const CRATECLOSENESS As Single = WALLCLOSENESS
    ''' <summary>
    ''' VB allows a constant to refer to one declared further down, so this resolves to
    ''' BACKCRATECLOSENESS = 50.
    ''' </summary>
    Const CRATEDEPTH As Single = BACKCRATECLOSENESS
    Const CRATEVTXCOUNT As Integer = 5 * 6
    Const BACKCRATECLOSENESS As Single = 50
    Const BACKCRATEDEPTH As Single = 120
    Const BACKCRATEVTXCOUNT As Integer = 5 * 6
    Const KONVEYCLOSENESS As Single = WALLCLOSENESS
    Const KONVEYDEPTH As Single = WALLDEPTH
    Const KONVEYVTXCOUNT As Integer = 5 * 6
    Const ROPECLOSENESS As Single = 40
    Const LADDERVTXCOUNT As Integer = 6
    Const ROPEVTXCOUNT2 As Integer = 36
    Const CLIMBINGFRAMECOUNT As Integer = WALKINGFRAMECOUNT
    Const CLIMBINGFRAMECOUNTEX As Integer = WALKINGFRAMECOUNTEX
    Const EFFCLIMBINGFRAMECOUNTEX As Integer = EFFWALKINGFRAMECOUNTEX
    Const GROUNDCLOSENESS As Single = -300
    Const GROUNDDEPTH As Single = 250
    Const GROUNDSECDEPTH As Single = 350
    Const GROUNDFULLDEPTH As Single = 600
    Const GROUNDVTXCOUNT As Integer = 10 * 6
    Const EYEBEAMCLOSENESS As Single = -10
    Const EYEBEAMDEPTH As Single = 210
    Const EYEBEAMVTXCOUNT As Integer = 26 * 6
    Const CROSSSTAYCLOSENESS As Single = EYEBEAMCLOSENESS
    Const CROSSSTAYDEPTH As Single = 226
    Const CROSSSTAYVTXCOUNT As Integer = 5 * 6
    Const PLANTDEPTH As Single = 40
    Const PLANTVTXCOUNT As Integer = 6
    Const STATUEDEPTH As Single = PLANTDEPTH
    Const STATUEVTXCOUNT As Integer = 6
    Const PICTUREDEPTH As Single = 120
    Const PICTUREVTXCOUNT As Integer = 6
    Const VIDEODEPTH As Single = PICTUREDEPTH
    Const VIDEOVTXCOUNT As Integer = PICTUREVTXCOUNT
    Const BULBDEPTH As Single = 100
    Const BULBCLOSENESS As Single = 0
    Const FENCECLOSENESS As Single = -80
    Const FENCEDEPTH As Single = GROUNDDEPTH
    Const FENCEVTXCOUNT As Integer = 4 * 3
    ''' <summary>
    ''' 2 * (4 * 3) = 24.
    ''' </summary>
    Const FOREFENCEVTXCOUNT As Integer = 2 * FENCEVTXCOUNT

    Const EXITSIZE As Integer = 32
    ''' <summary>
    ''' Under deep water the speed cap drops from TERMINALVELOCITY 20 to 9.
    ''' </summary>
    Const SUBTERMINAL As Single = 9 'When under deep water.
    ''' <summary>
    ''' SUBGRAVITY is 0.171, which is 0.45 × GRAVITY (0.38). The next constant, 0.2565, is 1.5 ×
    ''' 0.171, the same ratio GRAVITYTH has to GRAVITY.
    ''' </summary>
    Const SUBGRAVITY As Single = 0.17099999! 'Special variable
    Const SUBGRAVITYTH As Single = 0.25649998!
    ''' <summary>
    ''' Both underwater jump speeds are 0.75 × their normal ones: -8.38 × 0.75 = -6.285 and -5.2375
    ''' × 0.75 = -3.9281251. Likewise SUBMOVESPEED and SUBFASTMOVESPEED are half of MOVESPEED and
    ''' FASTMOVESPEED.
    ''' </summary>
    Const SUBINITIALVELOCITY As Single = -6.285!
    Const SUBLOWJUMPVELOCITY As Single = -3.9281251!
    ''' <summary>
    ''' Both invulnerability times count frames, not seconds; the longer one is 2.5 times the
    ''' shorter.
    ''' </summary>
    Const INVULNTIME As Integer = 30 '30 frames
    Const HIGHINVULN As Integer = 75 '75 frames
    Const CHARACTERCOUNT As Integer = 48
    Const DISPLAYFILENUMEX As Integer = 9
    ''' <summary>
    ''' These fields bind each action to a System.Windows.Forms.Keys value. Until assigned, each
    ''' holds Keys.None (0).
    ''' </summary>
    Private UpKey As Keys
    Private LeftKey As Keys
    Private RightKey As Keys
    Private DownKey As Keys
    Private JumpKey As Keys
    Private FireKey As Keys
    Private RunKey As Keys
    Private MenuKey As Keys
    Private WeaponNextKey As Keys
    Private WeaponPrevKey As Keys
    Private BulletNextKey As Keys
    Private BulletPrevKey As Keys
    Private UseDoorKey As Keys
    Private ControlSet As Boolean
    'This is used for a very temporary equipment screen to prevent players from going too fast
    Private EquipTimer As Integer
    Private ExitTimer As Integer
    ''' <summary>
    ''' The ceiling for EquipTimer above, in the same counted units.
    ''' </summary>
    Const EQUIPMAXTIMER As Integer = 500
    Const SPLASHCAPTION As String = "Platform Tour v1.0.4 (c) 2006-2014 Example Author - http://www.author.example"

    ''' <summary>
    ''' Windows Forms requires a single-threaded apartment on the UI thread for COM-based features
    ''' such as the clipboard and common dialogs.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        ' Application.Run shows the form and blocks in its message loop until the form closes.
        ' Main then returns, ending the program.
        Application.Run(New Form1)
    End Sub

    ''' <summary>
    ''' InitializeComponent must run first so that the window's size, position and caption are set
    ''' before the form is shown.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' disposing is True only for an explicit Dispose call, so the managed container is released
    ''' only then. A finalizer call (False) skips it.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' components is Nothing unless designer-managed components were added, so the check
            ' avoids calling Dispose on Nothing.
            If (Not (components) Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs whatever disposing is, so the base Form always releases its window handle and
        ' resources.
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(544, 477)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "Form1"
        Me.Text = "Platform Tour"
    End Sub
End Class
End Namespace
