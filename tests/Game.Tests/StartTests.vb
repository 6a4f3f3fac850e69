''' <summary>The start, the title screen, options, controls and error.txt.</summary>
Public Class StartTests

    ''' <summary>
    ''' Reads the audio player held in the game's Bbx._Bbx field and reports the file name with its
    ''' state, e.g. "PlatformTour.mid playing"; backslashes are turned into slashes first so the
    ''' name is split off whichever separator the path uses.
    ''' </summary>
    Private Shared Function Music(ByVal G As GameRun) As String
        Dim Bbx As Microsoft.DirectX.AudioVideoPlayback.Audio = CType(G("Bbx._Bbx"), Microsoft.DirectX.AudioVideoPlayback.Audio)
        Return IO.Path.GetFileName(Bbx.FileName.Replace("\", "/")) & If(Bbx.Playing, " playing", " stopped")
    End Function

    <Fact>
    Public Sub StartShowsIntroThenStoryThenTitleWithItsMusic()
        Dim Seen As New List(Of String)
        ' Returning False lets the run go on and True ends it; a mode is only added when it
        ' differs from the last one, so Seen lists each screen once in the order it was reached.
        GameRun.Run(Function(R)
                        If Seen.Count = 0 OrElse Seen(Seen.Count - 1) <> R.Mode Then Seen.Add(R.Mode)
                        ' Music is sampled only once the title screen is up and CtrTwo has moved
                        ' off zero, so the title's music has had a chance to start before it is
                        ' read.
                        If R.Mode <> "Mainscrn" OrElse CInt(R("CtrTwo")) = 0 Then Return False
                        Seen.Add(Music(R))
                        Return True
                    End Function)
        Assert.Equal(New String() {"IPIntroscrn", "OpenToMainscrn", "Mainscrn", "PlatformTour.mid playing"}, Seen)
    End Sub

    <Fact>
    Public Sub AnyKeySkipsToTheTitle()
        Dim Seen As New List(Of String)
        ' Each step function is retried with the running game until it returns True, then the next
        ' step takes over; here one step records the title screen, its music and the window
        ' caption.
        GameRun.RunSteps(AddressOf GameRun.SkipToTitle, Function(R)
                                                            Seen.Add(R.Mode) : Seen.Add(Music(R)) : Seen.Add(R.Form.Text)
                                                            Return True
                                                        End Function)
        Assert.Equal(New String() {"Mainscrn", "PlatformTour.mid playing", "Platform Tour v1.0.4 (c) 2006-2014 Example Author - http://www.author.example"}, Seen)
    End Sub

    <Fact>
    Public Sub TitleMenuMovesWithinItsFourRowsAndActsAfterTheTransition()
        Dim Rows As New List(Of Integer), Modes As New List(Of String)
        ' Four Downs from row 0 stop at row 3 and four Ups stop at row 0, so the selection clamps
        ' to the four rows rather than wrapping; Down, Down, Enter then picks row 2, the options
        ' entry.
        GameRun.RunSteps(AddressOf GameRun.SkipToTitle,
                         Function(R) R.Press(Keys.Down, Keys.Down, Keys.Down, Keys.Down),
                         Function(R)
                             Rows.Add(CInt(R("Selexion")))
                             Return R.Press(Keys.Up, Keys.Up, Keys.Up, Keys.Up)
                         End Function,
                         Function(R)
                             Rows.Add(CInt(R("Selexion")))
                             Return R.Press(Keys.Down, Keys.Down, Keys.Enter)
                         End Function,
                         Function(R)
                             ' Right after Enter the mode is the closing transition, not the
                             ' options menu, so the chosen action only takes effect once the
                             ' transition ends, which the last step waits for.
                             Modes.Add(R.Mode)
                             Return True
                         End Function,
                         Function(R) R.Mode = "OptionsMenu")
        Assert.Equal(New Integer() {3, 0}, Rows)
        Assert.Equal(New String() {"CloseMainscrn"}, Modes)
    End Sub

    <Theory>
    <InlineData(Keys.Escape, 0)>
    <InlineData(Keys.Enter, 3)>
    Public Sub QuitAndEscapeEndTheGameCleanly(ByVal Last As Keys, ByVal Downs As Integer)
        ' Space skips the intro; on the next call the title menu is showing. Three Downs then
        ' Enter picks the last row, and Escape quits from the top row; either way error.txt must
        ' hold only the End Execution line and the form must be disposed.
        Dim G As GameRun = GameRun.Run(Function(R)
                                           If R.Mode = "IPIntroscrn" Then R.Press(Keys.Space) : Return False
                                           For I As Integer = 1 To Downs
                                               R.Press(Keys.Down)
                                           Next
                                           R.Press(Last)
                                           Return False
                                       End Function)
        Assert.Matches("^End Execution \d+\s*$", GameRun.ErrorTxt())
        Assert.True(G.Form.IsDisposed)
    End Sub

    ''' <summary>
    ''' Element 7 of the Bbx.Trx buffer array is the sound the options menu plays as its volume
    ''' test.
    ''' </summary>
    Private Shared Function TestSound(ByVal G As GameRun) As Microsoft.DirectX.DirectSound.SecondaryBuffer
        Return CType(G("Bbx.Trx"), Microsoft.DirectX.DirectSound.SecondaryBuffer())(7)
    End Function

    <Fact>
    Public Sub OptionsChangeVolumesPlayTheTestSoundAndReturn()
        Dim Seen As New List(Of Object)
        GameRun.RunSteps(AddressOf GameRun.SkipToTitle,
                         Function(R) R.Press(Keys.Down, Keys.Down, Keys.Enter),
                         Function(R) R.Mode = "OptionsMenu",
                         Function(R)
                             ' Wave volume starts at 80; Right, Right, Left gives 81, so each
                             ' press moves it by one. Down moves to the music row, where Left
                             ' drops music from 80 to 79, and the test sound is not playing yet.
                             Seen.Add(R("Bbx.WaveVol"))
                             R.Press(Keys.Right, Keys.Right, Keys.Left, Keys.Down, Keys.Left)
                             Seen.Add(R("Bbx.WaveVol")) : Seen.Add(R("Bbx.MusicVol")) : Seen.Add(TestSound(R).Playing)
                             ' Up returns to the wave row, where Enter starts the test sound, seen
                             ' playing in the next step before Backspace goes back to the title.
                             Return R.Press(Keys.Up, Keys.Enter)
                         End Function,
                         Function(R)
                             Seen.Add(TestSound(R).Playing)
                             Return R.Press(Keys.Back)
                         End Function,
                         Function(R)
                             Seen.Add(R.Mode)
                             Return True
                         End Function)
        Assert.Equal(New Object() {80, 81, 79, False, True, "Mainscrn"}, Seen)
    End Sub

    <Fact>
    Public Sub ControlsRebindSaveToCtrlsTxtAndRestoreDefaults()
        ' ctrls.txt is read up front and written back in Finally, so the rebinding leaves the file
        ' as it was even if a run throws.
        Dim File As String = IO.Path.Combine(GameRun.FilesDir, "ctrls.txt"), Kept As String = IO.File.ReadAllText(File)
        Dim ToControls() As Func(Of GameRun, Boolean) = {AddressOf GameRun.SkipToTitle,
            Function(R) R.Press(Keys.Down, Keys.Down, Keys.Enter), Function(R) R.Mode = "OptionsMenu",
            Function(R) R.Press(Keys.Down, Keys.Down, Keys.Enter)}
        Dim Seen As New List(Of Object)
        Try
            GameRun.RunSteps(ToControls.Concat({
                Function(R) R.Press(Keys.Down, Keys.Enter, Keys.K),
                Function(R)
                    Seen.Add(R("DownKey"))
                    ' Twelve more Downs reach row 13, whose Enter saves the bindings and returns
                    ' to the options menu; the file's second line then reads "K".
                    For I As Integer = 2 To 13
                        R.Press(Keys.Down)
                    Next
                    Return R.Press(Keys.Enter)
                End Function,
                Function(R)
                    Seen.Add(R.Mode)
                    Return True
                End Function}).ToArray())
            Seen.Add(IO.File.ReadAllLines(File)(1))
            GameRun.RunSteps(ToControls.Concat({
                Function(R)
                    ' A fresh run loads DownKey as K from the file; fourteen Downs, then Enter and
                    ' Left, restore the defaults, so the saved line goes back to "Down".
                    Seen.Add(R("DownKey"))
                    For I As Integer = 1 To 14
                        R.Press(Keys.Down)
                    Next
                    Return R.Press(Keys.Enter, Keys.Left)
                End Function}).ToArray())
            Seen.Add(IO.File.ReadAllLines(File)(1))
        Finally
            IO.File.WriteAllText(File, Kept)
        End Try
        Assert.Equal(New Object() {Keys.K, "OptionsMenu", "K", Keys.K, "Down"}, Seen)
    End Sub

    <Fact>
    Public Sub AnErrorInTheLoopLandsInErrorTxt()
        GameRun.Run(Function(R)
                        ' Clearing CusText during the opening transition makes OpToMainLoop throw
                        ' a NullReferenceException; the exception text is then written to
                        ' error.txt, and the run still ends with the End Execution line.
                        If R.Mode = "OpenToMainscrn" Then R("CusText") = Nothing
                        Return False
                    End Function)
        Dim Text As String = GameRun.ErrorTxt()
        Assert.Contains("System.NullReferenceException", Text)
        Assert.Contains("OpToMainLoop", Text)
        Assert.Matches("End Execution \d+\s*$", Text)
    End Sub
End Class
