<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the game's own form, whose Load handler holds the whole frame loop, and calls a step
''' between frames (from a timer the loop's DoEvents serves) until the step returns True and the
''' loop is stopped, or the time runs out. Keys go in through the form's own KeyDown/KeyUp.
''' </summary>
Friend Class GameRun
    Public ReadOnly Form As New Project3.Form1()
    Friend Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>
    ''' The game reads its files beside the running program (Application.StartupPath), which under
    ''' dotnet test is the test host's folder, not this project's output: the output's files/ is
    ''' copied there.
    ''' </summary>
    Public Shared ReadOnly Property FilesDir() As String
        Get
            Static Placed As Boolean
            Dim Dir As String = IO.Path.Combine(Application.StartupPath, "files")
            Dim Built As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "files")
            If Not Placed AndAlso IO.Path.GetFullPath(Built) <> IO.Path.GetFullPath(Dir) Then
                IO.Directory.CreateDirectory(Dir)
                For Each F As String In IO.Directory.GetFiles(Built)
                    IO.File.Copy(F, IO.Path.Combine(Dir, IO.Path.GetFileName(F)), True)
                Next
            End If
            Placed = True
            Return Dir
        End Get
    End Property

    ''' <summary>What the game last wrote to files\error.txt.</summary>
    Public Shared Function ErrorTxt() As String
        Return IO.File.ReadAllText(IO.Path.Combine(FilesDir, "error.txt"))
    End Function

    ''' <summary>Runs the game until Stepper returns True (the loop then ends as on quit) or the form closes itself.</summary>
    Public Shared Function Run(ByVal Stepper As Func(Of GameRun, Boolean), Optional ByVal TimeoutMs As Integer = 60000) As GameRun
        IO.Directory.Exists(FilesDir)
        Microsoft.DirectX.Direct3D.Device.RefreshRate = 1000
        Dim G As New GameRun()
        Dim Clock As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        Dim T As New Timer() With {.Interval = 1}
        AddHandler T.Tick, Sub()
                               If Not CBool(G("Running")) Then Return
                               If Stepper(G) OrElse Clock.ElapsedMilliseconds > TimeoutMs Then G("Running") = False
                           End Sub
        T.Start()
        G.Form.Show()
        T.Stop()
        G.Form.Dispose()
        Assert.True(Clock.ElapsedMilliseconds <= TimeoutMs, "timed out")
        Return G
    End Function

    ''' <summary>
    ''' Runs the game through Steps in turn: each is called between frames until it returns True,
    ''' then the next; after the last the loop is stopped.
    ''' </summary>
    Public Shared Function RunSteps(ByVal ParamArray Steps() As Func(Of GameRun, Boolean)) As GameRun
        Dim At As Integer = 0
        Return Run(Function(G)
                       If Steps(At)(G) Then At += 1
                       Return At = Steps.Length
                   End Function)
    End Function

    ''' <summary>The first step of most runs: any key skips the intro to the title screen.</summary>
    Public Shared Function SkipToTitle(ByVal G As GameRun) As Boolean
        If G.Mode <> "IPIntroscrn" Then Return False
        G.Press(Keys.Space)
        Return True
    End Function

    ''' <summary>Title > New, through the game intro until play starts in L0; then More.</summary>
    Public Shared Function NewGame(ByVal ParamArray More() As Func(Of GameRun, Boolean)) As Func(Of GameRun, Boolean)()
        Return New Func(Of GameRun, Boolean)() {AddressOf SkipToTitle, Function(G) G.Press(Keys.Enter), Function(G) G.Mode = "Regular"}.Concat(More).ToArray()
    End Function

    ''' <summary>A private field of the form, or of an object under it ("Bbx.WaveVol").</summary>
    Default Public Property Item(ByVal Path As String) As Object
        Get
            Dim O As Object = Form
            For Each Name As String In Path.Split("."c)
                O = Field(O, Name).GetValue(O)
            Next
            Return O
        End Get
        Set(ByVal value As Object)
            Dim Names() As String = Path.Split("."c)
            Dim O As Object = Form
            For I As Integer = 0 To Names.Length - 2
                O = Field(O, Names(I)).GetValue(O)
            Next
            Field(O, Names(Names.Length - 1)).SetValue(O, value)
        End Set
    End Property

    Private Shared Function Field(ByVal O As Object, ByVal Name As String) As FieldInfo
        Dim T As Type = O.GetType()
        Do Until T Is Nothing
            Dim F As FieldInfo = T.GetField(Name, Flags)
            If F IsNot Nothing Then Return F
            T = T.BaseType
        Loop
        Throw New MissingFieldException(O.GetType().Name, Name)
    End Function

    Public ReadOnly Property Mode() As String
        Get
            Return Item("MyMode").ToString()
        End Get
    End Property

    ''' <summary>Presses and releases each key in turn on the game's form; True, so a step can end with it.</summary>
    Public Function Press(ByVal ParamArray K() As Keys) As Boolean
        For Each One As Keys In K
            Hold(One, True) : Hold(One, False)
        Next
        Return True
    End Function

    ''' <summary>Holds a key down (KeyDown only), as a player keeps it pressed, or lets it go.</summary>
    Public Sub Hold(ByVal K As Keys, ByVal Down As Boolean)
        GetType(Control).GetMethod(If(Down, "OnKeyDown", "OnKeyUp"), Flags).Invoke(Form, New Object() {New KeyEventArgs(K)})
    End Sub

    ''' <summary>Calls a private method of the form.</summary>
    Public Function [Call](ByVal Name As String, ByVal ParamArray Args() As Object) As Object
        Return Form.GetType().GetMethod(Name, Flags).Invoke(Form, Args)
    End Function

    ''' <summary>
    ''' Sets one field of the Player structure: its boxed copy (held as ValueType, which Visual
    ''' Basic does not copy again when passing it) is changed and written back.
    ''' </summary>
    Public Sub SetPlayer(ByVal Name As String, ByVal Value As Object)
        Dim P As ValueType = CType(Item("Player"), ValueType)
        P.GetType().GetField(Name).SetValue(P, Value)
        Item("Player") = P
    End Sub

    Public ReadOnly Property Monsters() As ArrayList
        Get
            Return CType(Item("Q.Monsters"), ArrayList)
        End Get
    End Property
End Class
