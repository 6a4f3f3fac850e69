' Reads a binary level file into the game's state: the player start, the scenery lists, moving
' walls, switches, bulbs and monsters, in one fixed order. LoadLevel walks a single BinaryReader
' through the file. Most sections are a count followed by that many fixed-layout records, so every
' read must match the file's field order, or each later section is misread. The results go into
' lists on Q and into Player, Exitdoor and Upgrade. Before Q.Bulbs is replaced, the lights held by
' the previous call's bulbs are switched off, so each call relies on state left by the one before.
Option Strict On
Option Explicit On
Imports System.IO
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports Microsoft.DirectX.Direct3DX
Imports Microsoft.DirectX.DirectSound

Namespace Project3
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Level loading "
    ''' <summary>
    ''' Consumes Filename strictly front to back. There is no header, version or per-record tag
    ''' apart from the monster type code, so only a value's position ties it to a field. Integers
    ''' are little-endian Int32 and flags are one-byte Booleans, as BinaryReader reads them. A short
    ''' file raises EndOfStreamException partway through; the lists assigned before that point then
    ''' hold the new level, and the rest still hold the previous one.
    ''' </summary>
    Private Sub LoadLevel(ByVal Filename As String)
        ' FileMode.Open requires the file to exist. This constructor overload also asks for
        ' read/write access, so a read-only file fails to open here.
        Dim f As New FileStream(Filename, FileMode.Open)
        Dim br As New BinaryReader(f)
        ' Holds the current monster record's type code, which decides how many more fields that
        ' record has.
        Dim monstertype As Integer
        ' First read in our player's location
        With Player
            ' Only the start position comes from the file; the width and height are the fixed
            ' character size. Arguments are evaluated left to right, so the first Int32 is X and
            ' the second is Y. The same rule fixes the field order in every constructor call
            ' below.
            .Loc = New RectangleF(br.ReadInt32, br.ReadInt32, CHARWIDTH, CHARHEIGHT)
            ' LeftEnd and RightEnd are the next two Int32 values, stored on Player exactly as
            ' read.
            .LeftEnd = br.ReadInt32
            .RightEnd = br.ReadInt32
        End With
        ' Now read in the platforms...
        Q.Platforms = New ArrayList(br.ReadInt32())
        ' The count just read becomes the list's initial Capacity, and the loop runs that many
        ' times. ArrayList(n) sizes its store to exactly n, so Capacity equals the stored count,
        ' and a count of 0 gives an empty list with no records read. A negative count throws when
        ' the ArrayList is created.
        For i As Integer = 1 To Q.Platforms.Capacity
            ' FromLTRB takes left, top, right and bottom, so each record is four corner values
            ' rather than a position and a size. For example, 10, 20, 110, 40 gives a 100 by 20
            ' rectangle at (10, 20).
            Q.Platforms.Add(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32))
        Next
        ' The walls...
        Q.Walls = New ArrayList(br.ReadInt32())
        For i As Integer = 1 To Q.Walls.Capacity
            Q.Walls.Add(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32))
        Next
        ' The coins...
        Q.Coins = New ArrayList(br.ReadInt32())
        For i As Integer = 1 To Q.Coins.Capacity
            ' Coins store only their top-left corner as two Int32 values; the size is always
            ' COINSIZE square.
            Q.Coins.Add(New RectangleF(br.ReadInt32, br.ReadInt32, COINSIZE, COINSIZE))
        Next
        ' The lava...
        Q.Lavas = New ArrayList(br.ReadInt32())
        For i As Integer = 1 To Q.Lavas.Capacity
            Q.Lavas.Add(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32))
        Next
        ' The floaters...
        Q.Floaters = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.Floaters.Capacity
            ' Each floater record is eight Int32 values: X and Y (the size is FLOATERSIZE square),
            ' four values passed through unchanged, then two values cast to PeriodicDesignation.
            ' CType does not check that a number is a defined member of the enum.
            Q.Floaters.Add(New LevFloater(New RectangleF(br.ReadInt32, br.ReadInt32, FLOATERSIZE, FLOATERSIZE), br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32, CType(br.ReadInt32, PeriodicDesignation), CType(br.ReadInt32, PeriodicDesignation)))
        Next
        ' Next the jump boards
        Q.Jumpboards = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.Jumpboards.Capacity
            ' Each board is three Int32 values: X, Y, and a final value passed after the fixed
            ' JUMPBOARDSIZE width and height.
            Q.Jumpboards.Add(New JumpingBoard(br.ReadInt32, br.ReadInt32, JUMPBOARDSIZE, JUMPBOARDSIZE, br.ReadInt32))
        Next
        ' Next the RTD's...
        Q.RTDs = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.RTDs.Capacity
            ' Each record is ten Int32 values followed by one Boolean, 41 bytes in all. The
            ' Pneumos section below uses the same OpenerSwitch layout, so the two sections differ
            ' only in which list they fill.
            Q.RTDs.Add(New OpenerSwitch(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadBoolean))
        Next
        ' Next the smashing doors...
        Q.Pneumos = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.Pneumos.Capacity
            Q.Pneumos.Add(New OpenerSwitch(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadBoolean))
        Next
        ' Next the mobile walls
        Q.Mobilewalls = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.Mobilewalls.Capacity
            ' Each record is an LTRB rectangle, two Int32 values, then a second LTRB rectangle:
            ' ten Int32 values in all. Later sections append more moving-wall kinds to this same
            ' list.
            Q.Mobilewalls.Add(New MovingWall(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadInt32, RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32)))
        Next
        ' Ices and Waters have no marker comment but use the same count-then-LTRB layout.
        Q.Ices = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.Ices.Capacity
            Q.Ices.Add(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32))
        Next
        Q.Waters = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.Waters.Capacity
            Q.Waters.Add(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32))
        Next
        ' Next the backdrops
        Q.Backdrops = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.Backdrops.Capacity
            Q.Backdrops.Add(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32))
        Next
        Q.TrapPlatforms = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.TrapPlatforms.Capacity
            ' Each record is an LTRB rectangle, an Int32 cast to Diagonals, and an Int32 lowered
            ' by one before use, so a stored 1 is passed as 0.
            Q.TrapPlatforms.Add(New StandTrapezoid(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), CType(br.ReadInt32, Diagonals), br.ReadInt32 - 1))
        Next
        ' The list is reversed once loading is done, so the last trap platform in the file ends up
        ' first: records A, B, C are held as C, B, A, and any code indexing TrapPlatforms sees
        ' that order. Slopedwalls, below, uses the same record layout but is not reversed.
        Q.TrapPlatforms.Reverse()
        Q.Slopedwalls = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.Slopedwalls.Capacity
            Q.Slopedwalls.Add(New StandTrapezoid(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), CType(br.ReadInt32, Diagonals), br.ReadInt32 - 1))
        Next
        ' The exit and the upgrade are single records with no count. Each is two Int32 position
        ' values, with EXITSIZE and FRAMEDIVCONST giving their fixed sizes.
        Exitdoor = New RectangleF(br.ReadInt32, br.ReadInt32, EXITSIZE, EXITSIZE)
        Upgrade = New RectangleF(br.ReadInt32, br.ReadInt32, FRAMEDIVCONST, FRAMEDIVCONST)
        Q.Verticals = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.Verticals.Capacity
            Q.Verticals.Add(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32))
        Next
        ' Next the extra walls
        Q.Extrawalls = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.Extrawalls.Capacity
            Q.Extrawalls.Add(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32))
        Next
        ' Next the crates
        Q.Crates = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.Crates.Capacity
            Q.Crates.Add(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32))
        Next
        ' Next the crates
        Q.Backcrates = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.Backcrates.Capacity
            Q.Backcrates.Add(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32))
        Next
        ' Next the conveyors
        Q.Conveyors = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.Conveyors.Capacity
            ' Conveyor records are five Int32 values. The last is divided by 2.0F, so it becomes a
            ' Single and odd values keep their half: a stored 7 becomes 3.5.
            Q.Conveyors.Add(New DataBlock(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32 / 2.0F))
        Next
        'Next the Bulbs
        ' The lights the last level's bulbs held above slot 0 go out with them. Slot 0 stays: it
        ' follows the player (Movement) and Lighting sets it again for a torch or a first bulb.
        If Q.Bulbs IsNot Nothing Then
            ' This loop runs over the old list before the assignment below replaces it, so it must
            ' stay ahead of that line. Indexes 1 to Count - 1 are switched off: a previous level
            ' with three bulbs disables lights 1 and 2, and one with zero or one bulb disables
            ' none. On the first load Q.Bulbs is Nothing, so the loop is skipped.
            For i As Integer = 1 To Q.Bulbs.Count - 1
                D9.Lights(i).Enabled = False
            Next
        End If
        Q.Bulbs = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.Bulbs.Capacity
            Q.Bulbs.Add(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32))
        Next
        ' Next the moving crates (then other start working!)
        Q.MovingWallBoxCCWcount = br.ReadInt32
        ' The next four sections have no list of their own. Each reads a count into a Q field and
        ' appends that many objects to Mobilewalls, after the plain moving walls. Mobilewalls
        ' therefore holds plain walls, then CCW boxes, CW boxes, circular walls and pistons, and
        ' the count fields are the only record of how many of each were added. These loops use the
        ' stored count because Mobilewalls already exists and its Capacity no longer matches.
        For i As Integer = 1 To Q.MovingWallBoxCCWcount
            Q.Mobilewalls.Add(New MovingWallBoxCCW(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadInt32, RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32)))
        Next
        Q.MovingWallBoxCWcount = br.ReadInt32
        For i As Integer = 1 To Q.MovingWallBoxCWcount
            Q.Mobilewalls.Add(New MovingWallBoxCW(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadInt32, RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32)))
        Next
        Q.MovingWallCircCount = br.ReadInt32
        For i As Integer = 1 To Q.MovingWallCircCount
            ' The circular wall's sixth field is read with ReadSingle, a four-byte float, not an
            ' Int32. The width is the same, but an integer written there would load as a different
            ' number.
            Q.Mobilewalls.Add(New MovingWallCirc(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadSingle, RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32)))
        Next
        Q.PistonCount = br.ReadInt32
        For i As Integer = 1 To Q.PistonCount
            ' Piston records have one Int32 between the two rectangles instead of two, making nine
            ' Int32 values in all.
            Q.Mobilewalls.Add(New Piston(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32)))
        Next
        Q.Ladders = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.Ladders.Capacity
            Q.Ladders.Add(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32))
        Next
        Q.Ropes = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.Ropes.Capacity
            Q.Ropes.Add(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32))
        Next
        Q.Groundwalls = New ArrayList(br.ReadInt32)
        Dim tempR As RectangleF
        Dim bFixedLeftBorder As Boolean
        ' Visual Basic evaluates the For upper bound once, so raising Capacity inside the loop
        ' adds no iteration. The loop still reads exactly the stored number of records.
        For i As Integer = 1 To Q.Groundwalls.Capacity
            tempR = RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32)
            ' The first ground wall whose left edge is exactly 0 gets a companion running from
            ' -500 to 0 with the same top and bottom, added just before it. For example, a record
            ' 0, 300, 200, 340 adds -500, 300, 0, 340 and then itself. The flag limits this to one
            ' extra wall, so the list can hold one more entry than the stored count.
            If tempR.X = 0 AndAlso bFixedLeftBorder = False Then
                Q.Groundwalls.Capacity = Q.Groundwalls.Capacity + 1
                Q.Groundwalls.Add(RectangleF.FromLTRB(-500, tempR.Top, 0, tempR.Bottom))
                bFixedLeftBorder = True
            End If
            Q.Groundwalls.Add(tempR)
        Next
        Q.ForeFences = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.ForeFences.Capacity
            Q.ForeFences.Add(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32))
        Next
        Q.AftFences = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.AftFences.Capacity
            Q.AftFences.Add(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32))
        Next
        Q.FieldFences = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.FieldFences.Capacity
            Q.FieldFences.Add(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32))
        Next
        Q.EyeBeams = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.EyeBeams.Capacity
            Q.EyeBeams.Add(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32))
        Next
        Q.CrossStays = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.CrossStays.Capacity
            Q.CrossStays.Add(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32))
        Next
        Q.Glasses = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.Glasses.Capacity
            Q.Glasses.Add(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32))
        Next
        Q.Things = New ArrayList(br.ReadInt32)
        For i As Integer = 1 To Q.Things.Capacity
            ' Every Things record is still read in full, five Int32 values each, so the reader
            ' ends up at the start of the monster section.
            Q.Things.Add(New DataBlock(br.ReadInt32(), br.ReadInt32(), br.ReadInt32(), br.ReadInt32(), br.ReadInt32))
        Next
        Q.Things = New ArrayList() ' Just to prevent gremlins...
        ' ArrangeSetThings runs after Things has been set to a new empty list, so it sees none of
        ' the records just read.
        Q.ArrangeSetThings()
        ' Lastly, the monsters.
        Q.Monsters = New ArrayList(br.ReadInt32)
        ' Each monster record starts with an Int32 type code, and the branch it selects decides
        ' how many values follow. A code with no branch reads nothing more, so that record's
        ' fields are then taken as the next type code. Several branches compare against named
        ' constants rather than literals, and those match whatever values the constants hold. Some
        ' records add more than one monster, so Monsters can end up with more entries than the
        ' stored count.
        For i As Integer = 1 To Q.Monsters.Capacity
            monstertype = br.ReadInt32
            If monstertype = 0 Then ' an acidstep
                ' This record and those for DeepStep, IcyStep, SeaStep, FieryStep, ShieldBot,
                ' Electrico, SteelStep, LowStep, SunStep, HighStep, DarkStep, SilverStep and Vokat
                ' share one layout: an LTRB rectangle, an Int32, a Boolean and another Int32, 25
                ' bytes.
                Q.Monsters.Add(New AcidStep(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadBoolean, br.ReadInt32))
            ElseIf monstertype = 1 Then ' a grimleaper
                Q.Monsters.Add(New GrimLeaper(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32))
            ElseIf monstertype = 2 Then ' a deepstep
                Q.Monsters.Add(New DeepStep(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadBoolean, br.ReadInt32))
            ElseIf monstertype = 3 Then ' A Dispatch
                Q.Monsters.Add(New Dispatch(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32))
            ElseIf monstertype = 4 Then ' A Jeefly
                Q.Monsters.Add(New Jeefly(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 5 Then ' A Regbat
                Q.Monsters.Add(New RegBat(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 6 Then ' A Gregbird
                Q.Monsters.Add(New Gregbird(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 7 Then ' A Biotsy
                Q.Monsters.Add(New Biotsy(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 8 Then ' A rollingCamera
                ' Only the horizontal extent of the camera's rectangle comes from the file; its
                ' top and bottom are fixed at 0 and 1. The record is six Int32 values: two before
                ' the rectangle, its left and right, then two after. AssaultCamera uses the same
                ' layout.
                Q.Monsters.Add(New RollingCamera(br.ReadInt32, br.ReadInt32, RectangleF.FromLTRB(br.ReadInt32, 0, br.ReadInt32, 1), br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 9 Then ' A Swivelcamera
                Q.Monsters.Add(New SwivelCamera(br.ReadInt32, br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 10 Then ' A motiondetector
                Q.Monsters.Add(New MotionDetector(br.ReadInt32, br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 11 Then ' A Horion
                ' The record is three Int32 values: X, then the rectangle's height (Y is 0 and the
                ' width is 1), then a last value passed after a literal 0.
                Q.Monsters.Add(New Horion(New RectangleF(br.ReadInt32, 0, 1, br.ReadInt32), 0, br.ReadInt32))
            ElseIf monstertype = 12 Then ' A pelogic
                Q.Monsters.Add(New Pelogic(br.ReadInt32, br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 13 Then ' A Squirm
                Q.Monsters.Add(New Squirm(br.ReadInt32, br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 14 Then ' A Leach
                Q.Monsters.Add(New Leach(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadInt32, br.ReadBoolean))
            ElseIf monstertype = BULBVTXCOUNT Then ' A Casukeball
                Q.Monsters.Add(New CasukeBall(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadBoolean, br.ReadInt32))
            ElseIf monstertype = 16 Then ' A boundingBall
                Q.Monsters.Add(New BoundingBall(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadBoolean, br.ReadInt32))
            ElseIf monstertype = SHOULDER Then ' A Boxbat
                Q.Monsters.Add(New BoxBat(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 18 Then ' A Linearbat
                Q.Monsters.Add(New LinearBat(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 19 Then ' A Sinebat
                Q.Monsters.Add(New SineBat(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 20 Then ' an Icystep
                Q.Monsters.Add(New IcyStep(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadBoolean, br.ReadInt32))
            ElseIf monstertype = 21 Then ' a Corven
                ' Like the Horion record but with no trailing value: only X and the height are
                ' read.
                Q.Monsters.Add(New Corven(New RectangleF(br.ReadInt32, 0, 1, br.ReadInt32), 0))
            ElseIf monstertype = 22 Then ' a Hoiler
                ' The fourth argument is the literal 5, not a stored field, so the record is six
                ' Int32 values.
                Q.Monsters.Add(New Hoiler(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadInt32, 5))
            ElseIf monstertype = 23 Then ' a LocoLeaper
                Q.Monsters.Add(New LocoLeaper(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32))
            ElseIf monstertype = 24 Then ' a Rising Firestep
                Q.Monsters.Add(New RisingFire(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32))
            ElseIf monstertype = 25 Then ' a Salk Scorpion
                Q.Monsters.Add(New SalkScorpion(br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 26 Then ' A Vokat
                Q.Monsters.Add(New Vokat(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadBoolean, br.ReadInt32))
            ElseIf monstertype = 27 Then ' a Modular Thing
                Dim midPt As PointF
                ' One record yields three monsters at the same point: a Modular, then two
                ' ModularBall objects that differ only in the Boolean, added in that order.
                midPt.X = br.ReadInt32 : midPt.Y = br.ReadInt32
                Q.Monsters.Add(New Modular(midPt.X, midPt.Y))
                Q.Monsters.Add(New ModularBall(midPt.X, midPt.Y, False))
                Q.Monsters.Add(New ModularBall(midPt.X, midPt.Y, True))
            ElseIf monstertype = TCTSize Then ' An Seastep
                Q.Monsters.Add(New SeaStep(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadBoolean, br.ReadInt32))
            ElseIf monstertype = 29 Then ' A ShieldTurret
                Q.Monsters.Add(New ShieldTurret(br.ReadInt32, br.ReadInt32, br.ReadBoolean))
            ElseIf monstertype = 30 Then ' A Surprisefish
                Q.Monsters.Add(New SurpriseFish(br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 31 Then ' A Arroglestop
                Q.Monsters.Add(New Arroglestop(br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 32 Then ' An Opeck
                Q.Monsters.Add(New Opeck(br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 33 Then ' an Airstar
                ' The third value is stored as an integer and divided by 150.0F, so a stored 300
                ' becomes 2.0 and 75 becomes 0.5.
                Q.Monsters.Add(New Airstar(br.ReadInt32, br.ReadInt32, br.ReadInt32 / 150.0F, br.ReadInt32))
            ElseIf monstertype = 34 Then ' A Firestep
                Q.Monsters.Add(New FieryStep(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadBoolean, br.ReadInt32))
            ElseIf monstertype = CHARLINECOUNT Then ' An Ejectent
                Q.Monsters.Add(New Ejectent(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32))
            ElseIf monstertype = 36 Then ' A frogetu
                Q.Monsters.Add(New Frogetu(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32))
            ElseIf monstertype = 37 Then ' A Shieldbot
                Q.Monsters.Add(New ShieldBot(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadBoolean, br.ReadInt32))
            ElseIf monstertype = 38 Then ' An Electrico
                Q.Monsters.Add(New Electrico(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadBoolean, br.ReadInt32))
            ElseIf monstertype = 39 Then ' A PennyRifle
                Q.Monsters.Add(New PennyRifle(br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 40 Then ' An ShieldShock
                Q.Monsters.Add(New ShieldShock(br.ReadInt32, br.ReadInt32, br.ReadBoolean))
            ElseIf monstertype = 41 Then ' A Canonical
                Q.Monsters.Add(New Canonical(br.ReadInt32, br.ReadInt32, br.ReadBoolean, br.ReadInt32))
            ElseIf monstertype = 42 Then ' A walldude
                Dim wallStepPt As PointF
                wallStepPt.X = br.ReadInt32 : wallStepPt.Y = br.ReadInt32
                ' The point is read into a local first. The Boolean and Int32 that follow come
                ' after X and Y, the same order the argument list gives.
                Q.Monsters.Add(New WallStep(wallStepPt.X, wallStepPt.Y, br.ReadBoolean, br.ReadInt32))
            ElseIf monstertype = 43 Then ' A Spikestrip
                Q.Monsters.Add(New Spikestrip(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32)))
            ElseIf monstertype = 44 Then ' A Darkfly
                Q.Monsters.Add(New DarkFly(br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 45 Then ' A Exploder
                Q.Monsters.Add(New Exploder(br.ReadInt32, br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 46 Then ' A Pachinko
                Q.Monsters.Add(New Pachinko(br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 47 Then ' A steelstep
                Q.Monsters.Add(New SteelStep(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadBoolean, br.ReadInt32))
            ElseIf monstertype = CHARACTERCOUNT Then ' A lowstep
                Q.Monsters.Add(New LowStep(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadBoolean, br.ReadInt32))
            ElseIf monstertype = 49 Then ' A twisty kite
                ' The last three fields are Singles read with ReadSingle, after two Int32 position
                ' values.
                Q.Monsters.Add(New Kite(br.ReadInt32, br.ReadInt32, br.ReadSingle, br.ReadSingle, br.ReadSingle))
            ElseIf monstertype = 50 Then ' A Pivotgunner
                Q.Monsters.Add(New PivotGunner(br.ReadInt32, br.ReadInt32, br.ReadBoolean))
            ElseIf monstertype = 51 Then ' An ArcGunner
                Q.Monsters.Add(New ArcGunner(br.ReadInt32, br.ReadInt32, br.ReadBoolean))
            ElseIf monstertype = 52 Then ' A gentu
                Q.Monsters.Add(New Gentu(br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 53 Then ' A free modular
                Q.Monsters.Add(New FreeModular(br.ReadInt32, br.ReadInt32, br.ReadBoolean))
            ElseIf monstertype = 54 Then ' A turn modular
                Q.Monsters.Add(New TurnModular(br.ReadInt32, br.ReadInt32, br.ReadBoolean))
            ElseIf monstertype = 55 Then
                Q.Monsters.Add(New SweepModular(br.ReadInt32, br.ReadInt32, br.ReadBoolean)) ' A sweep modular
            ElseIf monstertype = 56 Then ' A Gobblet
                Q.Monsters.Add(New Gobblet(br.ReadInt32, br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 57 Then ' A swingmodule
                Q.Monsters.Add(New SwingModule(br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 58 Then ' A Sunstep
                Q.Monsters.Add(New SunStep(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadBoolean, br.ReadInt32))
            ElseIf monstertype = 59 Then ' A Trebuchet
                Q.Monsters.Add(New Trebuchet(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32))
            ElseIf monstertype = GROUNDVTXCOUNT Then ' A summonerfly
                Q.Monsters.Add(New SummonerFly(br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 61 Then ' A lotsa Ups.
                Dim upsilonPt As PointF
                upsilonPt.X = br.ReadInt32 : upsilonPt.Y = br.ReadInt32
                ' One record places six Upsilon monsters sharing X, at Y, Y - 50 and so on down to
                ' Y - 250. A stored Y of 400 gives 400, 350, 300, 250, 200 and 150.
                Q.Monsters.Add(New Upsilon(upsilonPt.X, upsilonPt.Y))
                Q.Monsters.Add(New Upsilon(upsilonPt.X, upsilonPt.Y - 50))
                Q.Monsters.Add(New Upsilon(upsilonPt.X, upsilonPt.Y - 100))
                Q.Monsters.Add(New Upsilon(upsilonPt.X, upsilonPt.Y - 150))
                Q.Monsters.Add(New Upsilon(upsilonPt.X, upsilonPt.Y - 200))
                Q.Monsters.Add(New Upsilon(upsilonPt.X, upsilonPt.Y - 250))
            ElseIf monstertype = 62 Then ' A sunsaw
                Q.Monsters.Add(New Sunsaws(br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 63 Then ' A StrafisTrack
                ' The rectangle holds X, Y and a height read as the third value, with a width of
                ' 1. The track is added first, then a Strafis on the same line, which also reads a
                ' fourth Int32.
                Dim rectus As RectangleF = New RectangleF(br.ReadInt32, br.ReadInt32, 1, br.ReadInt32)
                Q.Monsters.Add(New StrafisTrack(rectus.X, rectus.Y, rectus.Height))
                Q.Monsters.Add(New Strafis(rectus.X, rectus.Y, rectus.Height, br.ReadInt32))
            ElseIf monstertype = 64 Then ' An Aircan
                ' Unlike most records, this rectangle is built with New RectangleF, so its four
                ' values are X, Y, width and height, not corners. The record is seven Int32
                ' values.
                Q.Monsters.Add(New Aircan(br.ReadInt32, br.ReadInt32, New RectangleF(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32))
            ElseIf monstertype = 65 Then ' A Cloud
                ' Only two values come from the file, and Ri is passed as the third argument.
                ' Pyromist and SpaceRockL also take Ri after their stored fields, and Faruno takes
                ' it where other records have a final Int32.
                Q.Monsters.Add(New Cloud(br.ReadInt32, br.ReadInt32, Ri))
            ElseIf monstertype = 66 Then ' A Highstep
                Q.Monsters.Add(New HighStep(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadBoolean, br.ReadInt32))
            ElseIf monstertype = 67 Then ' A Faruno
                Q.Monsters.Add(New Faruno(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadBoolean, Ri))
            ElseIf monstertype = 68 Then ' A foulbeast
                Dim beastPt As New Point
                Dim tentacle As FoulBeastTentacle
                beastPt.X = br.ReadInt32 : beastPt.Y = br.ReadInt32
                tentacle = New FoulBeastTentacle(beastPt.X, beastPt.Y)
                ' The tentacle is built first so that the FoulBeast can be given it. Both go into
                ' Monsters, the beast before the tentacle.
                Q.Monsters.Add(New FoulBeast(beastPt.X, beastPt.Y, tentacle)) : Q.Monsters.Add(tentacle)
            ElseIf monstertype = 69 Then ' A cannone
                Q.Monsters.Add(New Cannone(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32))
            ElseIf monstertype = 70 Then ' A Darkstep
                Q.Monsters.Add(New DarkStep(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadBoolean, br.ReadInt32))
            ElseIf monstertype = 71 Then ' A Bookooleap
                Q.Monsters.Add(New BookooLeap(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32))
            ElseIf monstertype = 72 Then ' A Wall Mine
                Q.Monsters.Add(New WallMine(br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 73 Then ' A SeaGatelle
                Q.Monsters.Add(New SeaGatelle(br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 74 Then ' A Cemurdo
                Q.Monsters.Add(New Cemurdo(br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = HIGHINVULN Then ' A Bullfrog
                Q.Monsters.Add(New BullFrog(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32))
            ElseIf monstertype = 76 Then ' A Silverstep
                Q.Monsters.Add(New SilverStep(RectangleF.FromLTRB(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32), br.ReadInt32, br.ReadBoolean, br.ReadInt32))
            ElseIf monstertype = 77 Then ' A Dilettante
                ' The third value is scaled by 1.4F, so a stored 100 becomes 140.
                Q.Monsters.Add(New Dilettante(br.ReadInt32, br.ReadInt32, br.ReadInt32 * 1.4F))
            ElseIf monstertype = 78 Then ' A Pyromist
                Q.Monsters.Add(New Pyromist(br.ReadInt32, br.ReadInt32, Ri))
            ElseIf monstertype = 79 Then ' SPaceRockL
                Q.Monsters.Add(New SpaceRockL(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32, Ri))
            ElseIf monstertype = 80 Then ' RemoUzi
                Q.Monsters.Add(New RemoUzi(br.ReadInt32, br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = NUMLEVELSEX Then ' EmoUzi
                Q.Monsters.Add(New EmoUzi(br.ReadInt32, br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 82 Then ' Brass Golem
                ' Four Int32 values are read, and the second is reduced by CHARACTERCOUNT before
                ' it is passed.
                Q.Monsters.Add(New BrassGolem(br.ReadInt32, br.ReadInt32 - CHARACTERCOUNT, br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 83 Then ' Springalaru
                ' Only three values come from the file; the fourth argument is the result of
                ' Ri.Next(40, 200), not a stored field.
                Q.Monsters.Add(New Springalaru(br.ReadInt32, br.ReadInt32, br.ReadInt32, Ri.Next(40, 200)))
            ElseIf monstertype = 84 Then ' AssaultCamera
                Q.Monsters.Add(New AssaultCamera(br.ReadInt32, br.ReadInt32, RectangleF.FromLTRB(br.ReadInt32, 0, br.ReadInt32, 1), br.ReadInt32, br.ReadInt32))
            ElseIf monstertype = 85 Then
                ' The record is four Int32 values, a Boolean and an Int32, the same layout as the
                ' CasukeBall and BoundingBall records.
                Q.Monsters.Add(New EvilCoffee(br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadBoolean, br.ReadInt32))
            End If
        Next
        ' Reached only when every section, through the last monster, has been read without an
        ' exception.
        br.Close()
        f.Close()
    End Sub
#End Region


End Class
End Namespace
