' Drives the timed story screens of the game: the end credits, the per-stage victory dialogue, the
' opening narration, the main title screen and the death screen. Each loop draws its screen first
' and then advances the shared frame counter CtrTwo. The text loops replace the single caption
' line CusText(0) when the counter hits exact values, usually 150 frames apart. When the last cue
' is reached, most loops hand control to another screen by setting MyMode and setting CtrTwo back
' to 0. Because every cue is an equality test on the absolute count, CtrTwo must be zero when a
' mode starts, or early cues are skipped and the script plays from the middle.
Imports System.Drawing.Drawing2D
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports Microsoft.DirectX.DirectSound
Imports Microsoft.DirectX.AudioVideoPlayback

Namespace Project3
Partial Public Class Form1
    Inherits Form

#Region "Level Editor Vars"

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Objects from other forms
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Variables for conditional handling of particular levels, menus
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Private a As Integer


#End Region


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    ' MAP PROPERTIES

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''



    Private Sub EndCreditLoop()
        ' The screen is drawn before the counter and caption change, so a caption set in this call
        ' shows up on the next render, one frame later.
        RenderEndCredits()

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' Stuff to do before the movie starts
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        CtrTwo += 1
        ' Only slot 0 of CusText is written anywhere in these loops. CusLines is set to 1 on every
        ' frame so the display keeps a single line even if another screen changed it.
        CusLines = 1

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' Movie goes here


        If CtrTwo = 1 Then
            ' The counter enters at 0, so the first call sets it to 1 and this caption appears at
            ' once. The later cues use a 1 + offset form: the third caption starts at frame 301
            ' and the fourth at 601, a 300-frame hold, while most other captions last 150 frames.
            CusText(0) = "Thus bringing an end to Huerz Smith's"
        ElseIf CtrTwo = 1 + 150 Then
            CusText(0) = "diabolical plan of world domination."
        ElseIf CtrTwo = 1 + 300 Then
            CusText(0) = "Mission Accomplished!"
        ElseIf CtrTwo = 1 + 600 Then
            CusText(0) = "    - Debrief -"
        ElseIf CtrTwo = 1 + 750 Then
            CusText(0) = "I was initially dropped off"
        ElseIf CtrTwo = 1 + 900 Then
            CusText(0) = "on the roofs of the Lucadio District."
        ElseIf CtrTwo = 1 + 1050 Then
            CusText(0) = "where all of the members of the mob"
        ElseIf CtrTwo = 1 + 1200 Then
            CusText(0) = "were secretly meeting."
        ElseIf CtrTwo = 1 + 1350 Then
            CusText(0) = "I was detected here - the mob fled"
        ElseIf CtrTwo = 1 + 1500 Then
            CusText(0) = "to the North Hills, with the exception"
        ElseIf CtrTwo = 1 + 1650 Then
            CusText(0) = "of one named Sauitek.  I learned from"
        ElseIf CtrTwo = 1 + 1800 Then
            CusText(0) = "him that they went to the North Hills"
        ElseIf CtrTwo = 1 + 1950 Then
            CusText(0) = "to find a boat that will take them all"
        ElseIf CtrTwo = 1 + 2100 Then
            CusText(0) = "across the ocean where they"
        ElseIf CtrTwo = 1 + 2250 Then
            CusText(0) = "would be able to launch their satellite."
        ElseIf CtrTwo = 1 + 2400 Then
            CusText(0) = "I found Caputaru in the North Hills,"
        ElseIf CtrTwo = 1 + 2550 Then
            CusText(0) = "and I learned that the mob is traveling"
        ElseIf CtrTwo = 1 + 2700 Then
            CusText(0) = "across the ocean within a fleet of ships."
        ElseIf CtrTwo = 1 + 2850 Then
            CusText(0) = "I found Rychyd among the fleet, and I"
        ElseIf CtrTwo = 1 + 3000 Then
            CusText(0) = "learned that the mob still needed"
        ElseIf CtrTwo = 1 + 3150 Then
            CusText(0) = "to construct a satellite fuel system"
        ElseIf CtrTwo = 1 + 3300 Then
            CusText(0) = "for long-term satellite control."
        ElseIf CtrTwo = 1 + 3450 Then
            CusText(0) = "In the factory, I prevented Bobeck from"
        ElseIf CtrTwo = 1 + 3600 Then
            CusText(0) = "building an electrical satellite engine."
        ElseIf CtrTwo = 1 + 3750 Then
            CusText(0) = "In the Clamapi construction zone, I was"
        ElseIf CtrTwo = 1 + 3900 Then
            CusText(0) = "able to stop Notel from adding the solar"
        ElseIf CtrTwo = 1 + 4050 Then
            CusText(0) = "panels to the satellite."
        ElseIf CtrTwo = 1 + 4200 Then
            CusText(0) = "I then learned that the mob was making a"
        ElseIf CtrTwo = 1 + 4350 Then
            CusText(0) = "last ditch effort to use geothermal power"
        ElseIf CtrTwo = 1 + 4500 Then
            CusText(0) = "to power the satellite."
        ElseIf CtrTwo = 1 + 4650 Then
            CusText(0) = "My attempts to stop the magma extraction"
        ElseIf CtrTwo = 1 + 4800 Then
            CusText(0) = "caused the volcano of Hexadiemme Island"
        ElseIf CtrTwo = 1 + 4950 Then
            CusText(0) = "to explode violently."
        ElseIf CtrTwo = 1 + 5100 Then
            CusText(0) = "I awoke to find that the satellite was"
        ElseIf CtrTwo = 1 + 5250 Then
            CusText(0) = "about to be launched in a few minutes."
        ElseIf CtrTwo = 1 + 5400 Then
            CusText(0) = "I arrived too late to stop the launch"
        ElseIf CtrTwo = 1 + 5550 Then
            CusText(0) = "but, I was able to stop Shelis from"
        ElseIf CtrTwo = 1 + 5700 Then
            CusText(0) = "launching the geothermal fuel unit."
        ElseIf CtrTwo = 1 + 5850 Then
            CusText(0) = "I was then able to find Huerz Smith"
        ElseIf CtrTwo = 1 + 6000 Then
            CusText(0) = "leaving for the space station in order to"
        ElseIf CtrTwo = 1 + 6150 Then
            CusText(0) = "control the ray emitter, but I was able"
        ElseIf CtrTwo = 1 + 6300 Then
            CusText(0) = "to subdue him before he used the ray"
        ElseIf CtrTwo = 1 + 6450 Then
            CusText(0) = "emitter."
        ElseIf CtrTwo = 1 + 6600 Then
            CusText(0) = "Yes, I have saved the world. :)"
        ElseIf CtrTwo = 1 + 6750 Then
            CusText(0) = "This game is brought to you by Melvonex"
        ElseIf CtrTwo = 1 + 6900 Then
            CusText(0) = "http://www.melvonex.example/"
        ElseIf CtrTwo = 1 + 7050 Then
            ' This is the last cue. With no later branch the caption stays on screen while CtrTwo
            ' keeps growing, and the loop never leaves the credits on its own.
            CusText(0) = "Thanks for playing! :)"
            ' Because the test is an exact match on frame 7051, the completion flag and the save
            ' run on a single frame, not on every frame after it. The save is written once each
            ' time the credits play through.
            CompletedLev(64) = True
            SaveGame(AutoSaveLevel)
        End If

    End Sub

    ''' <summary>
    ''' Plays the dialogue shown after a stage is won, chosen by LevelMajor. Values 1 to 7 each have
    ''' a script. For any other value no case matches, so only the counter advances and the mode
    ''' stays the same.
    ''' </summary>
    Private Sub VictoryLoop()
        ' Draws with the same transition renderer as the opening narration, so both text screens
        ' share one backdrop routine. The captions come only from CusText.
        RenderMainScreenTransition()

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' Stuff to do before the movie starts
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        CtrTwo += 1
        CusLines = 1


        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' Movie goes here

        Select Case LevelMajor
            Case 1
                ' Unlike the end credits, these cues sit on plain multiples of 150. The first line
                ' shows at frame 1 and the second at 150, so the first line lasts 149 frames and
                ' the rest last 150.
                If CtrTwo = 1 Then
                    CusText(0) = "Chris: Where is your boss?"
                ElseIf CtrTwo = 150 Then
                    CusText(0) = "Sauitek: Dunno what you're talking about."
                ElseIf CtrTwo = 300 Then
                    CusText(0) = "Chris: Tell me where Huerz is, now!"
                ElseIf CtrTwo = 450 Then
                    CusText(0) = "Sauitek: Do it!  I'll never talk."
                ElseIf CtrTwo = MAPHEIGHT Then
                    CusText(0) = "Chris: Hmph."
                ElseIf CtrTwo = 750 Then
                    CusText(0) = "Chris: And now, you'll never walk."
                ElseIf CtrTwo = 900 Then
                    CusText(0) = "Chris: What's this?  An address"
                ElseIf CtrTwo = 1050 Then
                    CusText(0) = "Chris: Deliver equipment to North Hills"
                ElseIf CtrTwo = 1200 Then
                    CusText(0) = "Sauitek: What?  Give me that."
                ElseIf CtrTwo = 1350 Then
                    CusText(0) = "Chris: Well, looks like I've got some..."
                ElseIf CtrTwo = 1500 Then
                    CusText(0) = "...""toys"" to break before I head north."
                ElseIf CtrTwo = 1650 Then
                    ' The frame after the last line's 150-frame hold ends the scene. It moves to
                    ' the level intro and resets CtrTwo so the next screen counts from zero. It
                    ' also sets LevelMinor to 10, the same value every victory script uses on
                    ' exit.
                    MyMode = DisplayMode.LevelIntro
                    CtrTwo = 0
                    LevelMinor = 10
                End If
            ' Same timing pattern as case 1, with its final line at 1500 and its exit at 1650.
            Case 2
                If CtrTwo = 1 Then
                    CusText(0) = "Caputaru: Ugh.  How did you do that?"
                ElseIf CtrTwo = 150 Then
                    CusText(0) = "Chris: Well, I think I'll be taking this."
                ElseIf CtrTwo = 300 Then
                    CusText(0) = "Caputaru: You're gonna take my ship?"
                ElseIf CtrTwo = 450 Then
                    CusText(0) = "Caputaru: Ho ho ho.  This ship is just"
                ElseIf CtrTwo = MAPHEIGHT Then
                    CusText(0) = "a dud.  It doesn't fly, either."
                ElseIf CtrTwo = 750 Then
                    CusText(0) = "Chris: You.  Shut it."
                ElseIf CtrTwo = 900 Then
                    CusText(0) = "Chris: I can fly this at least to the"
                ElseIf CtrTwo = 1050 Then
                    CusText(0) = "pier where Huerz is."
                ElseIf CtrTwo = 1200 Then
                    CusText(0) = "Whoa, there's a lot more people here than"
                ElseIf CtrTwo = 1350 Then
                    CusText(0) = "I expected.  Looks like I'll just have to"
                ElseIf CtrTwo = 1500 Then
                    CusText(0) = "approach from the outside."
                ElseIf CtrTwo = 1650 Then
                    MyMode = DisplayMode.LevelIntro
                    CtrTwo = 0
                    LevelMinor = 10
                End If
            ' Follows the same 150-frame spacing, and its exit at 1650 gives the last line a full
            ' 150-frame hold.
            Case 3
                If CtrTwo = 1 Then
                    CusText(0) = "Rychyd: You puny little worm.  I should"
                ElseIf CtrTwo = 150 Then
                    CusText(0) = "have crushed you underfoot.  You're a"
                ElseIf CtrTwo = 300 Then
                    CusText(0) = "disgrace to the very dirt that covers"
                ElseIf CtrTwo = 450 Then
                    CusText(0) = "your wretched skin."
                ElseIf CtrTwo = MAPHEIGHT Then
                    CusText(0) = "Chris: Whoa, nice to meet you, too."
                ElseIf CtrTwo = 750 Then
                    CusText(0) = "Chris: And what's this thing that you're"
                ElseIf CtrTwo = 900 Then
                    CusText(0) = "resting your stuff on, over here?"
                ElseIf CtrTwo = 1050 Then
                    CusText(0) = "Rychyd: It's air, you miscreant."
                ElseIf CtrTwo = 1200 Then
                    CusText(0) = "The engine and solar panels aren't here!"
                ElseIf CtrTwo = 1350 Then
                    CusText(0) = "Chris: Great, I think I'll do a quick"
                ElseIf CtrTwo = 1500 Then
                    CusText(0) = "drop test of those while I'm here."
                ElseIf CtrTwo = 1650 Then
                    MyMode = DisplayMode.LevelIntro
                    CtrTwo = 0
                    LevelMinor = 10
                End If
            ' Same layout as the earlier cases: ten caption cues and then the hand-off at 1650.
            Case 4
                If CtrTwo = 1 Then
                    CusText(0) = "Bobeck: Even if you defeat me, you won't"
                ElseIf CtrTwo = 150 Then
                    CusText(0) = "stop the Reckoning."
                ElseIf CtrTwo = 300 Then
                    CusText(0) = "Chris: You better recognize."
                ElseIf CtrTwo = 450 Then
                    CusText(0) = "Bobeck: Oh, no!  My control circuits!"
                ElseIf CtrTwo = MAPHEIGHT Then
                    CusText(0) = "Chris: A job well done."
                ElseIf CtrTwo = 750 Then
                    CusText(0) = "Bobeck: Such talking will only get your"
                ElseIf CtrTwo = 900 Then
                    CusText(0) = "goose cooked by the satellite first."
                ElseIf CtrTwo = 1050 Then
                    CusText(0) = "Chris: Not without your engine control."
                ElseIf CtrTwo = 1200 Then
                    CusText(0) = "Bobeck: Darn."
                ElseIf CtrTwo = 1350 Then
                    CusText(0) = "Chris: Something doesn't seem right."
                ElseIf CtrTwo = 1500 Then
                    CusText(0) = "It's time to keep going."
                ElseIf CtrTwo = 1650 Then
                    MyMode = DisplayMode.LevelIntro
                    CtrTwo = 0
                    LevelMinor = 10
                End If
            ' This script has one caption more than cases 1 to 4, so its hand-off moves one step
            ' later.
            Case 5
                If CtrTwo = 1 Then
                    CusText(0) = "Notel: You must have lost your mind."
                ElseIf CtrTwo = 150 Then
                    CusText(0) = "Chris: No, I think you've lost yours."
                ElseIf CtrTwo = 300 Then
                    CusText(0) = "Notel: The solar panels aren't the power"
                ElseIf CtrTwo = 450 Then
                    CusText(0) = "source that you are looking for."
                ElseIf CtrTwo = MAPHEIGHT Then
                    CusText(0) = "Chris: Of course not.  It says so here on"
                ElseIf CtrTwo = 750 Then
                    CusText(0) = "these construction notes on the back."
                ElseIf CtrTwo = 900 Then
                    CusText(0) = "Notel: They didn't get rid of those?"
                ElseIf CtrTwo = 1050 Then
                    CusText(0) = "Anyway, you won't be able to stop the"
                ElseIf CtrTwo = 1200 Then
                    CusText(0) = "volcanic eruption, so you should just"
                ElseIf CtrTwo = 1350 Then
                    CusText(0) = "give up while you're ahead."
                ElseIf CtrTwo = 1500 Then
                    CusText(0) = "Chris: Nope, it's time to visit the"
                ElseIf CtrTwo = 1650 Then
                    ' The last line starts at 1650, which pushes the exit to 1800 so it still
                    ' holds for 150 frames.
                    CusText(0) = "volcanoes and end this madness!"
                ElseIf CtrTwo = 1800 Then
                    MyMode = DisplayMode.LevelIntro
                    CtrTwo = 0
                    LevelMinor = 10
                End If
            ' Also eleven captions, with the exit at 1800.
            Case 6
                If CtrTwo = 1 Then
                    CusText(0) = "Chris: Huerz, your time is up!"
                ElseIf CtrTwo = 150 Then
                    CusText(0) = "Huerz: But you're already too late.  The"
                ElseIf CtrTwo = 300 Then
                    CusText(0) = "volcano ignition is already inside."
                ElseIf CtrTwo = 450 Then
                    CusText(0) = "That means that, in a few minutes, this"
                ElseIf CtrTwo = MAPHEIGHT Then
                    CusText(0) = "beautiful resort is going to be ash."
                ElseIf CtrTwo = 750 Then
                    CusText(0) = "Which is a shame, I'll admit.  The beach"
                ElseIf CtrTwo = 900 Then
                    CusText(0) = "is very clean... not crowded like others"
                ElseIf CtrTwo = 1050 Then
                    CusText(0) = "that I've been to.  And the surf is nice"
                ElseIf CtrTwo = 1200 Then
                    CusText(0) = "but anyway, enough chat.  Ta-ta!"
                ElseIf CtrTwo = 1350 Then
                    CusText(0) = "* rumble *"
                ElseIf CtrTwo = 1500 Then
                    CusText(0) = "Chris: No, it's too late!"
                ElseIf CtrTwo = 1650 Then
                    ' The ellipsis holds the screen for one more 150-frame step before the switch
                    ' to the level intro.
                    CusText(0) = ". . . "
                ElseIf CtrTwo = 1800 Then
                    MyMode = DisplayMode.LevelIntro
                    CtrTwo = 0
                    LevelMinor = 10
                End If
            ' The longest victory script. Its captions run through 1950 and it exits at 2100.
            Case 7
                If CtrTwo = 1 Then
                    CusText(0) = "Shelis: What do you hope to accomplish?"
                ElseIf CtrTwo = 150 Then
                    CusText(0) = "Chris: It's simple: destroying your"
                ElseIf CtrTwo = 300 Then
                    CusText(0) = "geothermal power supply, your satellite's"
                ElseIf CtrTwo = 450 Then
                    CusText(0) = "rays won't be powerful enough to do any"
                ElseIf CtrTwo = MAPHEIGHT Then
                    CusText(0) = "damage.  What I want to know is why your"
                ElseIf CtrTwo = 750 Then
                    CusText(0) = "boss is already in space?"
                ElseIf CtrTwo = 900 Then
                    CusText(0) = "Shelis: Oh, no, he's not."
                ElseIf CtrTwo = 1050 Then
                    CusText(0) = "Chris: Oh, yes, he just left."
                ElseIf CtrTwo = 1200 Then
                    CusText(0) = "Shelis: Well, he's probably got a backup"
                ElseIf CtrTwo = 1350 Then
                    CusText(0) = "plan that you should find out!"
                ElseIf CtrTwo = 1500 Then
                    CusText(0) = "Chris: Don't tell me what to do, or I'll"
                ElseIf CtrTwo = 1650 Then
                    CusText(0) = "leave you here!"
                ElseIf CtrTwo = 1800 Then
                    CusText(0) = "Shelis: You were gonna do that, anyway."
                ElseIf CtrTwo = 1950 Then
                    CusText(0) = "Chris: I'm glad you figured that one out."
                ElseIf CtrTwo = 2100 Then
                    ' The exit lines are the same in every case: level intro mode, counter back to
                    ' 0, LevelMinor set to 10. A new case must repeat all three lines, or the
                    ' scene never ends or the next screen starts partway through.
                    MyMode = DisplayMode.LevelIntro
                    CtrTwo = 0
                    LevelMinor = 10
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Plays the opening narration before the title screen, on the same 150-frame caption schedule
    ''' as the victory scripts.
    ''' </summary>
    Private Sub OpToMainLoop()
        RenderMainScreenTransition()

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' Stuff to do before the movie starts
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        CtrTwo += 1
        CusLines = 1

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' Movie goes here

        If CtrTwo = 1 Then
            ' This caption appears on frame 1, the first call after the counter was set to zero.
            CusText(0) = "After three years of waiting..."
        ElseIf CtrTwo = 150 Then
            CusText(0) = "it is now or never."
        ElseIf CtrTwo = 300 Then
            CusText(0) = "Three years ago, an organized mob, led by"
        ElseIf CtrTwo = 450 Then
            CusText(0) = "Huerz Smith, leader of the mob of eight,"
        ElseIf CtrTwo = MAPHEIGHT Then
            CusText(0) = "stole and modified the plans for a ray"
        ElseIf CtrTwo = 750 Then
            CusText(0) = "emitter mounted on a satellite"
        ElseIf CtrTwo = 900 Then
            CusText(0) = "The ray emitter modification now allows"
        ElseIf CtrTwo = 1050 Then
            CusText(0) = "disruption of the atmosphere above Earth,"
        ElseIf CtrTwo = 1200 Then
            CusText(0) = "altering global weather patterns and"
        ElseIf CtrTwo = 1350 Then
            CusText(0) = "allowing solar radiation to fry"
        ElseIf CtrTwo = 1500 Then
            CusText(0) = "all existing life on Earth."
        ElseIf CtrTwo = 1650 Then
            CusText(0) = "This dangerous mob remained hidden for"
        ElseIf CtrTwo = 1800 Then
            CusText(0) = "the last three years, until recently,"
        ElseIf CtrTwo = 1950 Then
            CusText(0) = "when we determined their dangerous plans."
        ElseIf CtrTwo = 2100 Then
            CusText(0) = "The time has come to stop these plans!"
        ElseIf CtrTwo = 2250 Then
            CusText(0) = "Smith has begun preparations to launch"
        ElseIf CtrTwo = 2400 Then
            CusText(0) = "the satellite - time is running out."
        ElseIf CtrTwo = 2550 Then
            CusText(0) = "I have been training"
        ElseIf CtrTwo = 2700 Then
            CusText(0) = "and waiting to take them down."
        ElseIf CtrTwo = 2850 Then
            CusText(0) = "My name is Chris Sumult..."
        ElseIf CtrTwo = 3000 Then
            ' The final caption is held for 150 frames, until the hand-off at 3150.
            CusText(0) = "and I will save the world."
        ElseIf CtrTwo = 3150 Then
            ' Resetting CtrTwo to 0 here is needed by MainScreenLoop, which does its one-time
            ' setup only while the counter is 0. Without the reset the title music and caption
            ' would never be set. LevelMinor is left as it was.
            MyMode = DisplayMode.Mainscrn
            CtrTwo = 0
        End If

    End Sub

    ''' <summary>
    ''' Draws the title screen on every frame. On the first frame after the counter is reset it also
    ''' starts the music, calls NewShot and sets the window caption.
    ''' </summary>
    Private Sub MainScreenLoop()
        RenderMainScreen()


        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' Stuff to do before the movie starts
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If CtrTwo = 0 Then

            ' The music file path is built from the program's start-up folder, the files
            ' subfolder, a fixed base name and the extension held in Ext. Changing Ext changes
            ' which file format is looked for.
            Bbx.PlayMusic(Application.StartupPath & "\files\PlatformTour" & Ext)

            NewShot()

            ' Sets the form's own title-bar text, which is separate from the CusText captions
            ' drawn on screen.
            Text = SPLASHCAPTION

        End If

        ' The counter is raised after the zero check, so the setup block runs only on the first
        ' frame. It runs again only if some other mode sets CtrTwo back to 0 before returning
        ' here.
        CtrTwo += 1


    End Sub

    ''' <summary>
    ''' Only draws the death screen. It does not touch CtrTwo, the captions or MyMode, so leaving
    ''' this screen depends on code outside this loop.
    ''' </summary>
    Private Sub DiedLoop()
        RenderDeath()
    End Sub

End Class
End Namespace
