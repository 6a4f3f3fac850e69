' Grants the pickup for the current level slot, shows the matching text box, maps level and
' selection numbers to array slots, and runs the per-step checks for horizontal movement.
' GetUpgrade turns LevelMajor and LevelMinor into a slot number and records it in HasUpgrade. It
' then changes Player's weapons, bullets, abilities or shot array and calls Messages with a
' description ID. Messages fills CusText and CusLines and either starts DisplayCounter or raises
' DisplayActive. LeftMovementChecks and RightMovementChecks mirror each other: they detach the
' player from the ground or a climb on leaving the current span, ask the wall checker what the
' step hit, and then apply a slope adjustment, a slope landing or wall-kick readiness. All of
' these work on Form1 state shared across the partial class, such as Player, the attached-object
' index fields and the message buffers.
Option Explicit On

Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports Microsoft.DirectX.DirectSound

Namespace Project3
Partial Public Class Form1
    Inherits System.Windows.Forms.Form




    ''' <summary>
    ''' Runs when the current level's pickup is taken, and works only from LevelMajor and
    ''' LevelMinor. A slot with no Case, such as 7 or 8, is still flagged in HasUpgrade and still
    ''' raises DisplayActive, but it grants nothing and calls no message.
    ''' </summary>
    Private Sub GetUpgrade()
        Dim OldLen As Integer
        Dim A As Integer

        ' Upgrade is emptied for every slot before the grant, including slots that have no Case
        ' below.
        Upgrade = RectangleF.Empty
        ' The slot uses nine entries per major level. Level 2-3 gives (2-1)*9 + (3-1) = 11, which
        ' selects the spreadshot case. The highest handled slot, 69, is level 8-7: 7*9 + 6.
        Dim GRD As Integer = ((LevelMajor - 1) * 9) + (LevelMinor - 1)
        ' HasUpgrade is indexed by the same slot, so it must reach at least index 69 for every
        ' Case below to be recordable.
        HasUpgrade(GRD) = True
        ' DisplayActive is raised here before Messages runs. Messages can raise it again itself
        ' when DisplayCounter is already non-zero.
        DisplayActive = True

        ' Each Case sets one ownership flag or ability on Player, then passes its item description
        ' ID to Messages. Most IDs are literals from 20 to 61, and a few come from named constants
        ' instead.
        Select Case GRD
            Case 0 'Hurdledshot
                Player.OwnedWeapons(1) = True
                Messages(20)
            Case 1 'Vision Upgrade
                Player.VisionUp = True
                Messages(21)
            Case 2 'Sixteenshot
                Player.OwnedWeapons(SHOULDER) = True
                Messages(22)
            Case 3 'Parabolic Shot
                Player.OwnedWeapons(3) = True
                Messages(23)
            Case 5 'Rubberets
                Player.OwnedBullets(3) = True
                Messages(24)
            Case 6 'Elemental Bullets - Shockwave
                Player.OwnedBullets(0) = True
                Messages(25)
            ' These twelve slots each grow the shot array by one.
            Case 4, 9, 14, 18, 28, 29, 31, 36, 37, 49, 58, 65 'AmmoUp
                ' Using the old length as the new upper bound adds exactly one element. For
                ' example, 5 shots with bounds 0..4 become 6 shots with bounds 0..5.
                OldLen = Player.Shots.Length
                ' ReDim without Preserve discards the existing SelfBullet objects. The loop
                ' therefore rebuilds every element, from 0 through the new upper bound OldLen,
                ' with a zeroed SelfBullet, so no entry is left as Nothing.
                ReDim Player.Shots(Player.Shots.Length)
                For A = 0 To OldLen
                    Player.Shots(A) = New SelfBullet(0, 0, 0, 0, 0, 0, 0)
                Next
                ' Message 26 reads Player.Shots.Length, so it has to be called after the resize to
                ' show the new count.
                Messages(26)
            Case 10 'Ice Stop Enable
                Player.IceStopEnable = True
                Messages(27)
            Case 11 'Spreadshot
                Player.OwnedWeapons(2) = True
                Messages(TCTSize)
            ' These three slots grow the shot array by five.
            Case 12, 45, 67 'AmmoUp
                ' Here OldLen is the new upper bound, old length + 4, so the array gains five
                ' elements. For example, 6 shots become bounds 0..10, which is 11 shots. This
                ' matches the "five extra bullets" text of message 29.
                OldLen = Player.Shots.Length + 4
                ReDim Player.Shots(Player.Shots.Length + 4)
                ' As in the single-step case, every element is recreated, because ReDim dropped
                ' the old contents.
                For A = 0 To OldLen
                    Player.Shots(A) = New SelfBullet(0, 0, 0, 0, 0, 0, 0)
                Next
                Messages(29)
            Case 13 'Elemental Bullets - West - Water
                Player.OwnedBullets(1) = True
                Messages(30)
            Case 15 'Verticalshot
                Player.OwnedWeapons(4) = True
                Messages(31)
            Case 19 'Wideshot
                Player.OwnedWeapons(5) = True
                Messages(32)
            Case 20 'Bullet Slow-down Upgrade (Bullet Time - 2 Seconds)
                ' ShotTime is assigned rather than added to, so the value is 120 however often
                ' this case runs.
                Player.ShotTime = 120
                Messages(33)
            Case 21 'Cartridgeshot
                Player.OwnedWeapons(6) = True
                Messages(34)
            Case 22 'Elemental Bullets - Earth (Screwers)
                Player.OwnedBullets(4) = True
                Messages(CHARLINECOUNT)
            Case 23 'Defensive Upgrade
                Player.DefenseUp = True
                Messages(36)
            Case 24 'Splittershot
                Player.OwnedWeapons(7) = True
                Messages(37)
            Case 27 'Long Jump Upgrade
                Player.LongJumpEnable = True
                Messages(38)
            Case 30 'Alphashot
                Player.OwnedWeapons(8) = True
                Messages(39)
            Case 32 'Backhandshot
                Player.OwnedWeapons(9) = True
                Messages(40)
            Case 33 'Elemental Bullets - North - Force
                Player.OwnedBullets(5) = True
                Messages(41)
            Case 38 'Meteorshot
                Player.OwnedWeapons(10) = True
                Messages(42)
            Case 39 'Wall Kick Upgrade
                Player.WallKickEnable = True
                Messages(43)
            Case 40, 54 'Shooting Speedup Upgrade
                ' Slots 40 and 54 each add 2, so collecting both raises ShotSpeed by 4 in total.
                ' Message 44 prints the value after this increase.
                Player.ShotSpeed += 2
                Messages(44)
            Case 41 'Corkwheels
                Player.OwnedBullets(6) = True
                Messages(45)
            Case 42 'Boomerangshot
                Player.OwnedWeapons(12) = True
                Messages(46)
            Case 46 'Sprinkleshot
                Player.OwnedWeapons(11) = True
                Messages(47)
            Case 47 'Elemental Bullets - Northwest - Pyro
                Player.OwnedBullets(2) = True
                Messages(CHARACTERCOUNT)
            Case 48 'Evade Upgrade
                Player.EvadeUp = True
                Messages(49)
            Case 50 'Fiveway
                Player.OwnedWeapons(13) = True
                Messages(50)
            Case 51 'Volleyshot
                Player.OwnedWeapons(14) = True
                Messages(51)
            Case 55 'Elemental Bullets - Southeast - Stone
                Player.OwnedBullets(7) = True
                Messages(52)
            Case 56 'Tetradshot
                Player.OwnedWeapons(BULBVTXCOUNT) = True
                Messages(53)
            Case 57 'Aberrationshot
                Player.OwnedWeapons(16) = True
                Messages(54)
            Case 59 'Highstormshot
                Player.OwnedWeapons(18) = True
                Messages(55)
            Case 60 'Flame Retardant
                Player.FlameRetardEnable = True
                Messages(56)
            Case 63 'High Jump Upgrade
                Player.DoubleJumpEnable = True
                Messages(57)
            Case 64 'Elemental Bullets - East - Plasma
                Player.OwnedBullets(8) = True
                Messages(58)
            Case 66 'Clustershot
                Player.OwnedWeapons(19) = True
                Messages(59)
            Case 68 'Elemental Bullets - Center - Pearl
                Player.OwnedBullets(9) = True
                Messages(GROUNDVTXCOUNT)
            Case 69 'Mystical Mystery Item
                Player.MysticPowerEnable = True
                Messages(61)
        End Select
    End Sub
    ''' <summary>
    ''' Loads one text box into CusText, starting at index 1. CusLines is set to one more than the
    ''' last index filled; for example, ID 14 fills 1..8 and sets 9. Entries above the last index
    ''' filled keep whatever an earlier message left there. Delay is the display time chosen per
    ''' message, and the literal values range from 250 to 2000.
    ''' </summary>
    Private Sub Messages(ByVal ID As Integer)
        ' Delay starts at 0. An ID with no Case, such as 17 through 19, leaves CusText and
        ' CusLines untouched, and if DisplayCounter is 0 it stays 0.
        Dim Delay As Integer

        ' IDs 1 to 16 are tutorial, commentary and story texts. IDs from 20 up describe items and
        ' are reached from GetUpgrade.
        Select Case ID
            Case 1
                CusText(1) = ""
                ' Key prompts are built by calling ToString on the current key fields at call
                ' time, so the text shows whichever key each field holds when the message is
                ' built.
                CusText(2) = "       Press " & JumpKey.ToString & " To Jump"
                CusLines = 3
                Delay = 300
            Case 2
                CusText(1) = ""
                CusText(2) = "       Hold " & RunKey.ToString & " To Run."
                CusText(3) = "       " & RunKey.ToString & " + " & JumpKey.ToString & " + " & LeftKey.ToString & " or " & RightKey.ToString
                CusText(4) = "       To Perform a RUNNING JUMP"
                CusLines = 5
                Delay = 600
            Case 3
                CusText(1) = ""
                CusText(2) = "       Press " & FireKey.ToString & " To Shoot Your Weapon"
                CusText(3) = "       Find Shockwave Bullets Here In Level 1-7"
                CusText(4) = "       Before Going to Level 1-8"
                CusLines = 5
                Delay = 700
            Case 4
                CusText(1) = ""
                CusText(2) = "       Press " & MenuKey.ToString & " To Open The Menu"
                CusLines = 3
                Delay = 300
            Case 5
                CusText(1) = ""
                CusText(2) = "       Stand On the RTD Circuit To Warm The"
                CusText(3) = "       Switch Which Will Open A Gate"
                CusText(4) = "       Stepping Off Of The RTD Circuit Will Cool"
                CusText(5) = "       Off The Switch And Close The Gate"
                CusLines = 6
                Delay = 900
            Case 6
                CusText(1) = ""
                CusText(2) = "       Press " & DownKey.ToString & " + " & JumpKey.ToString & " To Perform A Low Jump"
                CusLines = 3
                Delay = 1200
            Case 7
                CusText(1) = ""
                CusText(2) = "       Find 90% of the Coins in Each Zone"
                CusText(3) = "       To Unlock Level -9.  Each Level -9 Has"
                CusText(4) = "       Extra + Optional Content"
                CusLines = 5
                Delay = 600
            Case 8
                CusText(1) = ""
                CusText(2) = "       This First Area Is Called The Rotunda"
                CusText(3) = "       This Is Where I Did Experiments With"
                CusText(4) = "       Moving Walls, As You Will See Further Up"
                CusLines = 5
                Delay = 600
            Case 9
                CusText(1) = ""
                CusText(2) = "       This Area Is Based On A Level That I Made"
                CusText(3) = "       Over Ten Years Ago - Unfortunately The"
                CusText(4) = "       Design Is Incompatible With This Game"
                CusLines = 5
                Delay = 600
            Case 10
                CusText(1) = ""
                CusText(2) = "       This Area Was Initially Going To Be"
                CusText(3) = "       Level 1-1.  I Removed It Because There"
                CusText(4) = "       Is Too Much Empty Area Between Buildings"
                CusLines = 5
                Delay = 600
            Case 11
                CusText(1) = ""
                CusText(2) = "       This Area Is Called The Crib"
                CusText(3) = "       I Filled It With RTD Circuit Gates"
                CusLines = 4
                Delay = 600
            Case 12
                CusText(1) = ""
                CusText(2) = "       Press " & UseDoorKey.ToString & " To Enter The Exit Doors"
                CusLines = 3
                Delay = 300
            Case 13
                CusText(1) = ""
                ' These speech lines have no leading spaces, unlike the tutorial lines, which are
                ' indented by seven spaces.
                CusText(2) = "Grr... You may be able to beat me one-on-one,"
                CusText(3) = "...but I don't play by your little ethics."
                CusText(4) = "I'm gonna kill you with my emperor robot"
                CusText(5) = "and end this little rampage that you're on"
                CusText(6) = "right here and right now."
                CusLines = 7
                Delay = 1500
            Case 14
                CusText(1) = "Wha... what?  My robot?  I can't believe it."
                CusText(2) = "You destroyed my emperor robot?"
                CusText(3) = "Argh... ... ..."
                CusText(4) = "No matter, I can finish you off with"
                CusText(5) = "the robot's detachable head... it already has"
                CusText(6) = "All the necessary features installed"
                CusText(7) = "and after you're dead, the world will be mine!"
                CusText(8) = "Now die, punk!"
                CusLines = 9
                Delay = 2000
            Case 15
                CusText(1) = ""
                CusText(2) = "Noooooooo!  I can't believe this is happening."
                CusText(3) = "I spent three years trying to realize my dreams"
                CusText(4) = "and this is what it comes to?"
                CusText(5) = "*Cough* *Cough* How could you do this?"
                CusLines = 6
                Delay = 1500
            Case 16
                CusText(1) = ""
                CusText(2) = "To swim, press " & JumpKey.ToString & "."
                CusLines = 3
                Delay = 250
            Case 20 '°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°° Item Descriptions Past This Point
                CusText(1) = ""
                CusText(2) = "This is the hurdledshot.  It shoots two bullets:"
                CusText(3) = "The first bullet fires in front of you normally,"
                CusText(4) = "but the second one is fired from above your head"
                CusText(5) = "You need bullets in order to use it, though..."
                CusLines = 6
                Delay = 1000
            Case 21
                CusText(1) = ""
                CusText(2) = "This is a vision upgrade.  It dramatically"
                CusText(3) = "increases your field of view, which will help"
                CusText(4) = "you avoid incoming attacks."
                CusLines = 5
                Delay = 750
            Case 22
                CusText(1) = ""
                CusText(2) = "This is the sixteenshot.  It shoots sixteen"
                CusText(3) = "bullets outward from you in a circle."
                CusLines = 4
                ' EQUIPMAXTIMER is used as the delay here and for IDs 56 and 61, instead of a
                ' literal.
                Delay = EQUIPMAXTIMER
            Case 23
                CusText(1) = ""
                CusText(2) = "This is the parabolic shot.  It shoots a bullet"
                CusText(3) = "on a parabolic trajectory, almost as if it were"
                CusText(4) = "being pulled down by gravity."
                CusLines = 5
                Delay = 750
            Case 24
                CusText(1) = ""
                CusText(2) = "These are rubberets (short for rubber bullets)."
                CusText(3) = "They bounce around rebounding off of walls,"
                CusText(4) = "and continue until they hit an enemy."
                CusText(5) = "Load into your favorite weapon and enjoy!"
                CusLines = 6
                Delay = 1000
            Case 25
                CusText(1) = ""
                CusText(2) = "This is the shockwave.  You can now load bullets"
                CusText(3) = "into any weapon (icons with blue background)"
                CusText(4) = "and fire shockwave bullets from it by pressing"
                ' A key name is the whole fifth line here, so the sentence begun on line four ends
                ' with the bound fire key.
                CusText(5) = FireKey.ToString & "."
                CusText(6) = "Now, you can defeat the boss of Level 1-8"
                CusLines = 7
                Delay = 1250
            Case 26
                CusText(1) = ""
                CusText(2) = "This is an ammunition upgrade.  It allows you to"
                CusText(3) = "have an extra bullet on the field."
                ' Player.Shots.Length is read when the text is built, which is after GetUpgrade
                ' has already resized the array. Three shots before a one-step upgrade therefore
                ' show as 4 here.
                CusText(4) = "(Now you can have " & Player.Shots.Length & " bullets active.)"
                CusLines = 5
                Delay = 750
            Case 27
                CusText(1) = ""
                CusText(2) = "This is an ice-braking upgrade.  Now, when you"
                CusText(3) = "release " & LeftKey.ToString & " or " & RightKey.ToString & " on the ice,"
                CusText(4) = "you will be stopped automatically.  It does not"
                CusText(5) = "stop you from speeding up on ice."
                CusLines = 6
                Delay = 1000
            Case 28
                CusText(1) = ""
                CusText(2) = "This is the spreadshot.  This weapon will shoot"
                CusText(3) = "three bullets in front of you, much like a"
                CusText(4) = "normal three-way shooting weapon."
                CusLines = 5
                Delay = 750
            Case 29
                CusText(1) = ""
                CusText(2) = "This is an ammunition upgrade.  It allows you to"
                CusText(3) = "have five extra bullets on the field."
                ' Same read as ID 26. After the five-step resize, 6 shots before the upgrade show
                ' as 11.
                CusText(4) = "(Now you can have " & Player.Shots.Length & " bullets active.)"
                CusLines = 5
                Delay = 750
            Case 30
                CusText(1) = ""
                CusText(2) = "This is the aquabullet.  This can be loaded"
                CusText(3) = "into any weapon (icons with blue background)"
                CusText(4) = "to fire aqua bullets from it by pressing"
                CusText(5) = FireKey.ToString & "."
                CusText(6) = "Aquabullets are very effective on machines and"
                CusText(7) = "fire-elemental monsters."
                CusLines = 8
                Delay = 1500
            Case 31
                CusText(1) = ""
                CusText(2) = "This is the verticalshot.  This shoots a single"
                CusText(3) = "bullet straight upwards.  Handy for things that"
                CusText(4) = "are flying overhead."
                CusLines = 5
                Delay = 750
            Case 32
                CusText(1) = ""
                CusText(2) = "This is the wideshot.  This shoots three bullets"
                CusText(3) = "in a straight line in front of you.  It's good"
                CusText(4) = "for larger enemies."
                CusLines = 5
                Delay = 750
            Case 33
                CusText(1) = ""
                CusText(2) = "This is the bullet time upgrade.  Now, your"
                CusText(3) = "bullets can stay active for 2 seconds before"
                CusText(4) = "they lose their power and disappear from the"
                CusText(5) = "field."
                CusLines = 6
                Delay = 1000
            Case 34
                CusText(1) = ""
                CusText(2) = "This is the cartridgeshot.  It shoots three"
                CusText(3) = "bullets in a randomized shotgun pattern in"
                CusText(4) = "front of you.  It's quite useful.  Try it out."
                CusLines = 5
                Delay = 750
            Case 35
                CusText(1) = ""
                CusText(2) = "This is the screwer.  It is a large metal slug"
                CusText(3) = "bullet that causes a varying effect on machines,"
                CusText(4) = "leading to weapons failure or an explosion."
                CusLines = 5
                Delay = 750
            Case 36
                CusText(1) = ""
                CusText(2) = "This is a defensive upgrade.  You now can resist"
                CusText(3) = "all enemy damage by 80% and now can survive 24"
                CusText(4) = "collisions with enemies and their attacks."
                CusLines = 5
                Delay = 750
            Case 37
                CusText(1) = ""
                CusText(2) = "This is the splittershot.  It shoots two bullets"
                CusText(3) = "that fly apart from either due to repulsive"
                CusText(4) = "electric forces.  Maybe there's some use for it?"
                CusLines = 5
                Delay = 750
            Case 38
                CusText(1) = ""
                CusText(2) = "This is the longjump upgrade.  To do a longjump"
                CusText(3) = "press " & DownKey.ToString & " and " & JumpKey.ToString & "."
                CusText(4) = "You will rapidly vault ahead.  A longjump does"
                CusText(5) = "not allow you to jump upwards very high, or to"
                CusText(6) = "slow down mid-jump, so use with care."
                CusLines = 7
                Delay = 1250
            Case 39
                CusText(1) = ""
                CusText(2) = "This is the alphashot.  This weapon shoots two"
                CusText(3) = "bullets that will trace out an alpha symbol."
                CusText(4) = "It works better at point-blank range."
                CusLines = 5
                Delay = 750
            Case 40
                CusText(1) = ""
                CusText(2) = "This is the backhandshot.  This shoots three"
                CusText(3) = "bullets behind you that will accelerate forward"
                CusText(4) = "in a straight-line.  Great for long-distance"
                CusText(5) = "engagements."
                CusLines = 6
                Delay = 1000
            Case 41
                CusText(1) = ""
                CusText(2) = "This is the forcemod.  This can be loaded"
                CusText(3) = "into any weapon (icons with blue background)"
                CusText(4) = "to fire force bullets from it by pressing"
                CusText(5) = FireKey.ToString & "."
                CusText(6) = "Forcemods deal a concussive blow to animals and"
                CusText(7) = "can break certain objects."
                CusLines = 8
                Delay = 1500
            Case 42
                CusText(1) = ""
                CusText(2) = "This is the meteorshot.  This shoots four"
                CusText(3) = "bullets diagonally downward in a square"
                CusText(4) = "formation.  Great for monsters that wait ahead"
                CusText(5) = "but are lower than you."
                CusLines = 6
                Delay = 1000
            Case 43
                CusText(1) = ""
                CusText(2) = "This is the wallkick upgrade.  To bounce off of"
                CusText(3) = "a wall, press " & LeftKey.ToString & " or " & RightKey.ToString
                CusText(4) = "while jumping and then press " & JumpKey.ToString & "."
                CusText(5) = "You will bounce off of the wall in the opposite"
                CusText(6) = "direction.  Use this to climb up to high ledges"
                CusText(7) = "that are near vertical surfaces."
                CusLines = 8
                Delay = 1500
            Case 44
                CusText(1) = ""
                CusText(2) = "This is the shooting speed upgrade.  This causes"
                CusText(3) = "bullets that you shoot ahead to travel forward"
                CusText(4) = "an additional 2 mps (mile per second) faster."
                ' ShotSpeed already includes the +2 that GetUpgrade applied before calling this.
                CusText(5) = "Current speed: " & Player.ShotSpeed.ToString & " mps"
                CusLines = 6
                Delay = 1000
            Case 45
                CusText(1) = ""
                CusText(2) = "This is the corkwheel.  This can be loaded"
                CusText(3) = "into any weapon (icons with blue background)"
                CusText(4) = "to fire corkwheels from it by pressing"
                CusText(5) = FireKey.ToString & "."
                CusText(6) = "Corkwheels are significantly large bullets that"
                CusText(7) = "roll when they land on a surface."
                CusLines = 8
                Delay = 1500
            Case 46
                CusText(1) = ""
                CusText(2) = "This is the boomerangshot.  It shoots three"
                CusText(3) = "bullets ahead that will then accelerate behind"
                CusText(4) = "you.  I'm sure you can find a use for this"
                CusText(5) = "weapon in the name of crowd control."
                CusLines = 6
                Delay = 1000
            Case 47
                CusText(1) = ""
                CusText(2) = "This is the sprinkleshot.  It shoots three"
                CusText(3) = "bullets below you that will then rise upwards in"
                CusText(4) = "front of you."
                CusLines = 5
                Delay = 750
            Case 48
                CusText(1) = ""
                CusText(2) = "These are napalm bullets.  These can be loaded"
                CusText(3) = "into any weapon (icons with blue background)"
                CusText(4) = "to fire napalm bullets from it by pressing"
                CusText(5) = FireKey.ToString & "."
                CusText(6) = "Napalm bullets explode when they come in contact"
                CusText(7) = "with any rigid surface."
                CusLines = 8
                Delay = 1500
            Case 49
                CusText(1) = ""
                CusText(2) = "This is the evasion upgrade.  This upgrade"
                CusText(3) = "dramastically shrinks your hitbox and allows you"
                CusText(4) = "to remain invulnerable for longer after being"
                CusText(5) = "hit from an enemy."
                CusLines = 6
                Delay = 750
            Case 50
                CusText(1) = ""
                CusText(2) = "This is the fiveway shot.  This weapon shoots"
                CusText(3) = "five bullets: three in the shape of the 3-way,"
                CusText(4) = "one directly above, and one directly below."
                CusLines = 5
                Delay = 750
            Case 51
                CusText(1) = ""
                CusText(2) = "This is the volleyshot.  This weapon shoots"
                CusText(3) = "four bullets in a small rectangular pattern"
                CusText(4) = "in front of you.  Good for close encounters."
                CusLines = 5
                Delay = 750
            Case 52
                CusText(1) = ""
                CusText(2) = "These are stone bullets.  These can be loaded"
                CusText(3) = "into any weapon (icons with blue background)"
                CusText(4) = "to fire stone bullets from it by pressing"
                CusText(5) = FireKey.ToString & "."
                CusText(6) = "Stone bullets levitate in place when they come"
                CusText(7) = "in contact with any rigid surface."
                CusLines = 8
                Delay = 1500
            Case 53
                CusText(1) = ""
                CusText(2) = "This is the tetradshot.  This weapon shoots"
                CusText(3) = "four bullets in a T-shaped pattern in front of"
                CusText(4) = "you.  Similar to the 3-way shot."
                CusLines = 5
                Delay = 750
            Case 54
                CusText(1) = ""
                CusText(2) = "This is the aberrationshot.  This shoots five"
                CusText(3) = "bullets in a bizarre pattern in front of you."
                CusLines = 4
                Delay = 750
            Case 55
                CusText(1) = ""
                CusText(2) = "This is the highstormshot.  This shoots six"
                CusText(3) = "bullets: one directly in front of you, and five"
                CusText(4) = "over your head in a sweeping pattern."
                CusLines = 5
                Delay = 750
            Case 56
                CusText(1) = ""
                CusText(2) = "This is the flame retardant.  This will keep you"
                CusText(3) = "protected from lava damage and explosions."
                CusLines = 4
                Delay = EQUIPMAXTIMER
            Case 57
                CusText(1) = ""
                CusText(2) = "This is the highjump upgrade.  To perform, press"
                CusText(3) = UpKey.ToString & " and " & JumpKey.ToString & "."
                CusText(4) = "This will allow you to jump twice your normal"
                CusText(5) = "height, but does not work on long jumps and"
                CusText(6) = "wall kicks."
                CusLines = 7
                Delay = 1250
            Case 58
                CusText(1) = ""
                CusText(2) = "These are plasma bullets.  These can be loaded"
                CusText(3) = "into any weapon (icons with blue background)"
                CusText(4) = "to fire plasma bullets from it by pressing"
                CusText(5) = FireKey.ToString & "."
                CusText(6) = "Plasma bullets travel through all enemies,"
                CusText(7) = "damaging them as long they maintain contact."
                CusLines = 8
                Delay = 1500
            Case 59
                CusText(1) = ""
                CusText(2) = "This is the clustershot.  This shoots six"
                CusText(3) = "bullets, in two sets of three, as a pair of"
                CusText(4) = "cartridge shots."
                CusLines = 5
                Delay = 750
            Case 60
                CusText(1) = ""
                CusText(2) = "These are pearl bullets.  These can be loaded"
                CusText(3) = "into any weapon (icons with blue background)"
                CusText(4) = "to fire pearl bullets from it by pressing"
                CusText(5) = FireKey.ToString & "."
                CusText(6) = "Pearl bullets hit the target with holy power"
                CusText(7) = "which can defeat undead monsters."
                CusLines = 8
                Delay = 1500
            Case 61
                CusText(1) = ""
                CusText(2) = "This is a mystical item, indeed.  Perhaps you'll"
                CusText(3) = "find what it does sometime."
                CusLines = 4
                Delay = EQUIPMAXTIMER
        End Select
        ' A zero DisplayCounter means no timed box is running, so this message's Delay starts the
        ' timer. Otherwise the counter keeps its remaining time and only DisplayActive is raised,
        ' so a message arriving during an active one does not reset the duration.
        If DisplayCounter = 0 Then
            DisplayCounter = Delay
        Else
            DisplayActive = True
        End If
    End Sub
    ''' <summary>
    ''' Completion uses eight entries per major level, unlike the nine that GetUpgrade and the
    ''' Selexion helpers use. For example, level 2-3 maps to (2-1)*8 + (3-1) = 10 in CompletedLev.
    ''' </summary>
    Private Function IsLevelClear(ByVal Mjr As Integer, ByVal Mnr As Integer) As Boolean
        Dim GRD As Integer = ((Mjr - 1) * 8) + (Mnr - 1)
        Return CompletedLev(GRD)
    End Function
    ''' <summary>
    ''' Integer division by 9 gives the zone of a flat selection index. Together with
    ''' SubsecFromSelexionEx it inverts S = zone*9 + subsection, the same layout as GetUpgrade's
    ''' slot with zone = LevelMajor - 1. For example, S = 20 gives zone 2.
    ''' </summary>
    Private Function ZoneFromSelexionEx(ByVal S As Integer) As Integer
        Return S \ 9
    End Function
    ''' <summary>
    ''' The remainder is the position within the zone, so S = 20 gives 2. For a negative S, \
    ''' truncates toward zero and Mod keeps the dividend's sign, so S = -1 gives zone 0 and
    ''' subsection -1.
    ''' </summary>
    Private Function SubsecFromSelexionEx(ByVal S As Integer) As Integer
        Return S Mod 9
    End Function
    ''' <summary>
    ''' Handles one leftward step in three stages. First it decides whether the player leaves the
    ''' ground or a climb. Next it asks CheckForWalkingLeftIntoWall what the step hit. Last, it
    ''' re-tests the ledge, because a slope landing may have replaced LeftEnd.
    ''' </summary>
    Private Sub LeftMovementChecks()

        ' Clamps at the left world edge: offsetting by -Left moves the box to x = 0, so a Left of
        ' -3 shifts it by +3. This is the first branch of the If, so a clamped step skips the fall
        ' and climb tests below on this call.
        If Player.Loc.Left < 0 Then
            Player.Loc.Offset(-Player.Loc.Left, 0)
        ElseIf Player.Loc.Right < Player.LeftEnd AndAlso Player.IsJumping = False Then
            Player.IsJumping = True
            Player.IsClimbing = False
            Player.OnSlope = False
            Player.Veloc = 0
            MobileIndex = -1
            KonveyIndex = -1
            RTDIndex = -1
            PNMIndex = -1
        ElseIf Player.IsClimbing = True Then
            Player.IsClimbing = False
            Player.IsJumping = True
            MobileIndex = -1
            KonveyIndex = -1
            RTDIndex = -1
            PNMIndex = -1
            Player.Veloc = 0
        End If
        ' IsJumping is passed after the block above may have set it, so the wall check treats a
        ' player who has just left a ledge or a climb as airborne.
        Dim Ret As AutoSuiteReturn = CheckForWalkingLeftIntoWall(Player.Loc, Player.IsJumping)
        ' AdjustSlope keeps the player on the current slope and moves them by IncValue through
        ' AdjustPlayerHeight.
        If Ret.RetState = SuiteReturnType.AdjustSlope Then
            AdjustPlayerHeight(Ret.IncValue)
        ElseIf Ret.RetState = SuiteReturnType.SlopeClimbing Then
            Player.IsJumping = False
            Player.IsLongJumping = False
            ' The landing sound's flag uses Veloc as it stands, because this branch does not reset
            ' it. It is False whenever the first block already zeroed Veloc on this call.
            Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
            Player.OnIce = False
            Player.HorizontVeloc = 0
            Player.LeftEnd = Ret.TrpValue.R.Left
            Player.RightEnd = Ret.TrpValue.R.Right
            Player.AnimCycler = 0
            ' Shifts the box vertically so its bottom sits at MiddleValue. For example, Bottom 100
            ' and MiddleValue 92 give an offset of -8.
            Player.Loc.Offset(0, Ret.TrpValue.MiddleValue - Player.Loc.Bottom)
            Player.OnSlope = True
            Player.LH = Ret.TrpValue.LeftHeight
            Player.RH = Ret.TrpValue.RightHeight
        End If
        ' WKReady is recomputed on every call. It is True only while the latest check returned
        ' Wallkick and the player is airborne, and any other outcome clears it.
        Player.WKReady = Ret.RetState = SuiteReturnType.Wallkick AndAlso Player.IsJumping
        ' Repeats the ledge test after the wall check, since a slope landing replaces LeftEnd.
        ' Unlike the first test, this one leaves IsClimbing and the four index fields unchanged.
        If Player.Loc.Right < Player.LeftEnd AndAlso Player.IsJumping = False Then
            Player.IsJumping = True
            Player.OnSlope = False
            Player.Veloc = 0
        End If

    End Sub
    ''' <summary>
    ''' Mirrors LeftMovementChecks for rightward steps, using RightEnd and
    ''' CheckForWalkingRightIntoWall. There is no right-side world-edge clamp, so walking off the
    ''' span is the first test.
    ''' </summary>
    Private Sub RightMovementChecks()

        ' The player leaves the span once the box's left edge is past RightEnd, meaning the whole
        ' box has crossed the end. The fall then starts only if the player was grounded.
        If Player.Loc.Left > Player.RightEnd AndAlso Player.IsJumping = False Then
            Player.IsJumping = True
            Player.IsClimbing = False
            Player.OnSlope = False
            Player.Veloc = 0
            MobileIndex = -1
            KonveyIndex = -1
            RTDIndex = -1
            PNMIndex = -1
        ElseIf Player.IsClimbing = True Then
            Player.IsClimbing = False
            Player.IsJumping = True
            MobileIndex = -1
            KonveyIndex = -1
            RTDIndex = -1
            PNMIndex = -1
            Player.Veloc = 0
        End If
        ' The wall check receives IsJumping after the block above, so a step that just left a
        ' ledge is tested as airborne.
        Dim Ret As AutoSuiteReturn = CheckForWalkingRightIntoWall(Player.Loc, Player.IsJumping)
        If Ret.RetState = SuiteReturnType.AdjustSlope Then
            AdjustPlayerHeight(Ret.IncValue)
        ElseIf Ret.RetState = SuiteReturnType.SlopeClimbing Then
            Player.IsJumping = False
            Player.IsLongJumping = False
            ' The landing sound's flag reads Veloc before any change in this branch, so it is
            ' False if the first block zeroed it.
            Bbx.PlayWave(SonicEventType.Landing, Player.Veloc > 5)
            Player.OnIce = False
            Player.HorizontVeloc = 0
            Player.LeftEnd = Ret.TrpValue.R.Left
            Player.RightEnd = Ret.TrpValue.R.Right
            Player.AnimCycler = 0
            ' Aligns the box's bottom with MiddleValue, the same vertical snap as in
            ' LeftMovementChecks.
            Player.Loc.Offset(0, Ret.TrpValue.MiddleValue - Player.Loc.Bottom)
            Player.OnSlope = True
            Player.LH = Ret.TrpValue.LeftHeight
            Player.RH = Ret.TrpValue.RightHeight
        End If
        ' As on the left, wall-kick readiness needs both a Wallkick result and an airborne player,
        ' and it is cleared otherwise.
        Player.WKReady = Ret.RetState = SuiteReturnType.Wallkick AndAlso Player.IsJumping
        ' Re-tests leaving the span against a RightEnd that a slope landing may just have
        ' replaced. This test does not reset the index fields or IsClimbing.
        If Player.Loc.Left > Player.RightEnd AndAlso Player.IsJumping = False Then
            Player.IsJumping = True
            Player.Veloc = 0
            Player.OnSlope = False
        End If

    End Sub
End Class
End Namespace
