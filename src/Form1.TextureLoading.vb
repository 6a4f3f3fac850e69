Imports Microsoft.DirectX.Direct3D

Namespace Project3
Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' This method loads every shared sprite first, then the sky, backdrop and tile textures for
    ''' the current LevelMajor and LevelMinor, then one mesh per floater in Q. It needs D9 created,
    ''' the level numbers set and Q loaded before it is called. Every load throws when its file is
    ''' missing or unreadable. That stops the method at that point, and every slot after the failing
    ''' one is left as Nothing.
    ''' </summary>
    Private Sub TextureMeshSetup()
        ' This check runs before either array is touched, so a missing device leaves Bitmech, PsTx
        ' and Tx exactly as they were. Every FromFile call below needs a live device.
        If D9 Is Nothing Then
            ' This throw and a failed load further down both leave the method through an
            ' exception. Only this one fires before Bitmech, PsTx and Tx are reallocated. A plain
            ' Exception has no type of its own, so a caller that must react differently to a
            ' missing device can only tell the cases apart by the message text.
            Throw New Exception("This doesn't make any sense, but your device is nothing")
        End If
        ' Bitmech gets 107 slots, indexed 0 to 106, and the last load below writes index 106.
        ' Adding a sprite means raising this bound as well. The ReDim runs before any load, so a
        ' failure on the first file leaves a whole array of Nothing rather than the previous
        ' textures.
        ReDim Bitmech(106)
        ' PsTx gets eight slots, 0 to 7, and is reallocated before its first load. Bitmech was
        ' reallocated one line earlier, so a missing c0.bmp leaves both arrays full of Nothing. Tx
        ' still holds the previous level's textures, because its ReDim comes much later in the
        ' method.
        ReDim PsTx(7)
        ' One counter serves both loops in this method. A For loop that runs to completion leaves
        ' its counter one past the upper bound, so after the PsTx loop index holds 8.
        Dim index As Integer
        ' The loop bound 7 must match ReDim PsTx(7) above. Files c0.bmp through c7.bmp must all
        ' exist, named from the loop index. For example, index 3 reads c3.bmp. These are the only
        ' loads that pass Filter.None as the mip filter; every other texture here uses
        ' Filter.Linear.
        For index = 0 To 7
            ' Each PsTx texture is 64 by 64 and keyed on pure magenta. Any magenta pixel in c0
            ' through c7 becomes transparent.
            PsTx(index) = TextureLoader.FromFile(D9, _
                                Application.StartupPath & "\files\c" & index.ToString & ".bmp", _
                                64, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.None, Color.FromArgb(255, 255, 0, 255).ToArgb)
        Next

        ' Arguments to FromFile, in order: device, path, width, height, mip levels, usage, format,
        ' pool, filter, mip filter, colour key. Width and height set the texture size, and the
        ' bitmap is resampled with the linear filter when the file differs. Mip levels 0 asks for
        ' a full mip chain. Managed pool keeps a system-memory copy, so these textures survive a
        ' device reset without reloading. A8B8G8R8 carries an 8-bit alpha channel. Every opaque
        ' pixel exactly equal to the colour key becomes transparent black. Here the key is
        ' magenta, so artwork for this slot must avoid pure magenta.
        Bitmech(0) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\sumult.bmp", _
                                512, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 0, 255).ToArgb)
        ' FREQUENCYDIVIDER serves as a texture dimension here and in dozens of loads below, as
        ' width, height or both. Changing its value resizes all of those textures at once. Any
        ' code that turns sprite frames into texture coordinates has to agree with it.
        Bitmech(1) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\proto.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' A pure green key is the most common in this table. Sprites keyed this way must avoid
        ' exact green in their visible parts.
        Bitmech(2) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\bat.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' A pure white colour key means any exact white pixel in this artwork turns transparent.
        ' Highlights must stay slightly off white to remain visible.
        Bitmech(3) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\casukeball.bmp", _
                                64, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' grimleaper.bmp uses the most common shape in this table, FREQUENCYDIVIDER by 32.
        ' Thirty-two Bitmech slots share those exact dimensions, so a new sprite of that shape can
        ' copy this call and change only the index, the file name and the colour key. The path is
        ' plain string concatenation. With a startup folder named Game it reads
        ' Game\files\grimleaper.bmp, so the files folder has to sit directly beside the
        ' executable.
        Bitmech(4) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\grimleaper.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' A pure black colour key clears the background of small effect sprites. Any exact black
        ' pixel inside the artwork vanishes with it.
        Bitmech(5) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\shockwave.bmp", _
                                16, 16, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 0, 0).ToArgb)
        ' If dispatch.bmp is not exactly FREQUENCYDIVIDER by 32 pixels, the linear filter
        ' stretches or shrinks it to that size. Frame boundaries drawn in the file therefore land
        ' in proportionally scaled positions, not at their original pixel columns.
        Bitmech(6) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\dispatch.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' 64 by 16 is a wide, short strip shared only with rim.bmp, the second electrico.bmp load
        ' in slot 57, and maser.bmp. Its full mip chain has seven levels: 64 by 16, 32 by 8, 16 by
        ' 4, 8 by 2, 4 by 1, 2 by 1 and 1 by 1. Each side stops halving once it reaches 1.
        Bitmech(7) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\electrico.bmp", _
                                64, 16, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' If deepstep.bmp is missing, the exception leaves Bitmech 8 to 106 as Nothing. Fltr,
        ' Exdo, IPPicture, TitlePicture, BlockFont, Chopper, SkyTx, BackTx and the whole Tx array
        ' keep whatever they held before the call, because none of them has been touched yet.
        Bitmech(8) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\deepstep.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' greg.bmp is one of twelve FREQUENCYDIVIDER by 64 slots, twice the height of the common
        ' strip. Like casukeball.bmp it is keyed on white. As an Integer that key is -1, since
        ' Color.FromArgb(255, 255, 255, 255).ToArgb packs to hexadecimal FFFFFFFF.
        Bitmech(9) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\greg.bmp", _
                                FREQUENCYDIVIDER, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' atacant.bmp is keyed on magenta, unlike its green-keyed neighbours deepstep and squirm.
        ' The key is fixed per call, not per file, so moving a file into another slot means
        ' checking that slot's key too. The magenta key packs to FFFF00FF, which is -65281 as a
        ' signed Integer.
        Bitmech(10) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\atacant.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 0, 255).ToArgb)
        ' squirm.bmp uses the pure green key. Color.FromArgb(255, 0, 255, 0).ToArgb packs to
        ' hexadecimal FF00FF00, the Integer -16711936. Only pixels with exactly that value are
        ' cleared; a green one step darker stays opaque.
        Bitmech(11) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\squirm.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' risingfire.bmp is another FREQUENCYDIVIDER by 32 white-keyed strip. Since no other
        ' argument differs from grimleaper.bmp's call, the two textures end up with identical
        ' size, format and mip count.
        Bitmech(12) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\risingfire.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' rim.bmp shares the 64 by 16 green-keyed shape with both electrico.bmp loads. At four
        ' bytes per pixel in A8B8G8R8, its top level holds 64 × 16 × 4 = 4,096 bytes.
        Bitmech(13) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rim.bmp", _
                                64, 16, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' fedulus.bmp is the only Bitmech slot that is taller than it is wide at 16 by 32. Its
        ' chain has six levels: 16 by 32, 8 by 16, 4 by 8, 2 by 4, 1 by 2 and 1 by 1.
        Bitmech(14) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\fedulus.bmp", _
                                16, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' This slot sits between indices 14 and 16, so the table stays gap-free only while
        ' BULBVTXCOUNT equals 15. If that constant changes, this texture moves to another index,
        ' either overwriting a neighbour or leaving index 15 as Nothing. The same constant picks a
        ' Tx slot in every level case below.
        Bitmech(BULBVTXCOUNT) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\gobblet.bmp", _
                                FREQUENCYDIVIDER, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 0, 0).ToArgb)
        Bitmech(16) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\canonical.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' SHOULDER fills the gap between 16 and 18, so it must equal 17 for Bitmech to stay
        ' contiguous. Tx(SHOULDER) is also the per-level upgrade icon chosen by LevelMinor below,
        ' so a change to SHOULDER moves both tables at once.
        Bitmech(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\horolum.bmp", _
                                64, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' fly.bmp here, darkfly.bmp in slot 62 and seancefly.bmp in slot 75 all load at
        ' FREQUENCYDIVIDER by 32 with the white key. The three textures therefore have identical
        ' dimensions and mip chains.
        Bitmech(18) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\fly.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' spiderd.bmp is one of thirteen magenta-keyed Bitmech slots: 0, 10, 19, 30, 48, 50, 52,
        ' 65, 71, 72, 85, 92 and 104. Green and white keys are each used far more often.
        Bitmech(19) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\spiderd.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 0, 255).ToArgb)
        ' Slots 20 and 21 load two different files with identical arguments, 64 by 32 on the white
        ' key. A full chain for that size is seven levels, ending 4 by 2, 2 by 1 and 1 by 1.
        Bitmech(20) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rollingcamera.bmp", _
                                64, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        Bitmech(21) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\swivelcamera.bmp", _
                                64, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' motiondetect.bmp is 32 by 32 with the white key. A full chain has six levels, 32, 16, 8,
        ' 4, 2 and 1 pixels square, for 1,365 pixels in all. At four bytes each that is 5,460
        ' bytes.
        Bitmech(22) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\motiondetect.bmp", _
                                32, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' liteball.bmp is 16 by 16 and black-keyed. Ten of the thirteen 16 by 16 slots use black.
        ' The exceptions are toggof.bmp with no key, golrb.bmp with green and wallmine.bmp with
        ' white. The black key packs to FF000000, the Integer -16777216, which is not the same
        ' value as the key 0 used elsewhere.
        Bitmech(23) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\liteball.bmp", _
                                16, 16, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 0, 0).ToArgb)
        ' homer.bmp has a 16 × 16 × 4 = 1,024-byte top level. The whole five-level chain covers
        ' 256 + 64 + 16 + 4 + 1 = 341 pixels, or 1,364 bytes.
        Bitmech(24) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\homer.bmp", _
                                16, 16, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 0, 0).ToArgb)
        ' pelogic.bmp is a green-keyed FREQUENCYDIVIDER by 32 strip. Its texture height stays 32
        ' whatever value FREQUENCYDIVIDER holds, because only the width is tied to the constant.
        Bitmech(25) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\pelogic.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        Bitmech(26) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\leach.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' paint.bmp is 16 by 16 on black, the same arguments as homer.bmp and liteball.bmp above.
        ' Any of these three files can be swapped without touching the call.
        Bitmech(27) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\paint.bmp", _
                                16, 16, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 0, 0).ToArgb)
        ' TCTSize stands where index 28 belongs, between 27 and 29, and must keep that value or
        ' the table gains a hole. The colour key is 0, which turns colour keying off, so no pixel
        ' of zone.bmp is made transparent by keying.
        Bitmech(TCTSize) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\zone.bmp", _
                                32, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
        ' gradibox.bmp is 256 by 256 with key 0, so keying clears nothing and the whole square is
        ' drawn. Its top level is 262,144 bytes, and a full chain has nine levels, from 256 down
        ' to 1.
        Bitmech(29) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\gradibox.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
        ' sauitek.bmp has the same 512 by 32 shape and magenta key as sumult.bmp in slot 0. All
        ' six 512 by 32 slots in this table, 0, 30, 52, 72, 92 and 104, use magenta. The chain has
        ' ten levels: 512 by 32, 256 by 16, 128 by 8, 64 by 4, 32 by 2, 16 by 1, then 8, 4, 2 and
        ' 1 by 1.
        Bitmech(30) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\sauitek.bmp", _
                                512, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 0, 255).ToArgb)
        ' toggof.bmp is the only 16 by 16 slot with key 0. Black pixels that would vanish in its
        ' black-keyed neighbours stay visible here.
        Bitmech(31) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\toggof.bmp", _
                                16, 16, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
        ' icio.bmp is a green-keyed FREQUENCYDIVIDER by 32 strip, loaded between the key-0
        ' toggof.bmp and the white-keyed corven.bmp. Each call names its key explicitly and none
        ' is inherited from the previous line.
        Bitmech(32) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\icio.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        Bitmech(33) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\corven.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' hoiol.bmp is 64 by 32 on white. Its full chain has seven levels: 64 by 32, 32 by 16, 16
        ' by 8, 8 by 4, 4 by 2, 2 by 1 and 1 by 1.
        Bitmech(34) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\hoiol.bmp", _
                                64, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' CHARLINECOUNT fills the slot between 34 and 36, so the table relies on it equalling 35.
        Bitmech(CHARLINECOUNT) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\locoleaper.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' extinguish.bmp is 16 by 16 on black, the sixth such load so far, after shockwave,
        ' liteball, homer, paint and the unkeyed toggof. It repeats the arguments of those
        ' black-keyed calls.
        Bitmech(36) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\extinguish.bmp", _
                                16, 16, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 0, 0).ToArgb)
        ' This one has the usual proportions turned around: 256 wide and FREQUENCYDIVIDER tall.
        Bitmech(37) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\sscorpi.bmp", _
                                256, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' vokat.bmp is the first of seven square FREQUENCYDIVIDER by FREQUENCYDIVIDER slots: 38,
        ' 48, 61, 65, 80, 101 and 106. Both sides of these textures follow the constant.
        Bitmech(38) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\vokat.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' This texture is FREQUENCYDIVIDER wide and 512 tall, with no colour key, so every pixel
        ' of upglist.bmp is drawn.
        Bitmech(39) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\upglist.bmp", _
                                FREQUENCYDIVIDER, 512, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
        ' modular.bmp is FREQUENCYDIVIDER by 64 with green, the same arguments as sheltur.bmp,
        ' shelshok.bmp, kite.bmp, cloud.bmp and strongcoffee.bmp.
        Bitmech(40) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\modular.bmp", _
                                FREQUENCYDIVIDER, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        Bitmech(41) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\nape.bmp", _
                                16, 16, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 0, 0).ToArgb)
        ' explosio.bmp is 512 by 256 on white. Its top level alone is 524,288 bytes. It is one of
        ' three slots of this size, with forklift.bmp in 86 and negation.bmp in 100.
        Bitmech(42) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\explosio.bmp", _
                                512, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        Bitmech(43) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\shabom.bmp", _
                                16, 16, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 0, 0).ToArgb)
        ' caputaru.bmp is 256 by 256 with green, the same arguments as ragladia.bmp in slot 84.
        ' Four Bitmech slots are 256 square: 29 unkeyed, 44 and 84 green, and 85 magenta.
        Bitmech(44) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\caputaru.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        Bitmech(45) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\seso.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        Bitmech(46) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\sheltur.bmp", _
                                FREQUENCYDIVIDER, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' surprisefish.bmp is 64 by 64 with green. Its top level is 16,384 bytes, and the full
        ' chain has seven levels down to 1 by 1.
        Bitmech(47) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\surprisefish.bmp", _
                                64, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' CHARACTERCOUNT fills the slot between 47 and 49, so the table relies on it equalling 48.
        Bitmech(CHARACTERCOUNT) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\arroglestop.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 0, 255).ToArgb)
        ' The five 32 by 32 Bitmech slots use four different keys: white for 22 and 58, green
        ' here, magenta for 50 and black for 63. Key choice is not tied to size.
        Bitmech(49) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\birdd.bmp", _
                                32, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        Bitmech(50) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\asterisk.bmp", _
                                32, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 0, 255).ToArgb)
        ' golrb.bmp is the one 16 by 16 sprite keyed on green rather than black.
        Bitmech(51) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\golrb.bmp", _
                                16, 16, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' rychyd.bmp is a 512 by 32 magenta strip. At four bytes per pixel its top level is 65,536
        ' bytes, the same as any other 512 by 32 slot.
        Bitmech(52) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rychyd.bmp", _
                                512, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 0, 255).ToArgb)
        Bitmech(53) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\sorry.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        Bitmech(54) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\ejectent.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        Bitmech(55) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\locus.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' sheila.bmp is FREQUENCYDIVIDER by 64 on white, matching greg.bmp, turnscan.bmp and
        ' sprangala.bmp.
        Bitmech(56) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\sheila.bmp", _
                                FREQUENCYDIVIDER, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' This is the same file with the same arguments as Bitmech(7), but the call creates a
        ' second, independent texture. Editing electrico.bmp changes both slots.
        Bitmech(57) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\electrico.bmp", _
                                64, 16, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        Bitmech(58) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\pennygun.bmp", _
                                32, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' shelshok.bmp is FREQUENCYDIVIDER by 64 with green. Like every Bitmech load it uses
        ' Usage.None, so the texture is filled once at load time and not written as a render
        ' target.
        Bitmech(59) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\shelshok.bmp", _
                                FREQUENCYDIVIDER, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' GROUNDVTXCOUNT fills the slot between 59 and 61, so the table relies on it equalling 60.
        Bitmech(GROUNDVTXCOUNT) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\wallstep.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' shish.bmp is square at FREQUENCYDIVIDER on white. Along with aircanis.bmp and final.bmp
        ' it is one of three square FREQUENCYDIVIDER slots keyed on white.
        Bitmech(61) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\shish.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        Bitmech(62) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\darkfly.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' exploda.bmp is the only 32 by 32 slot keyed on black.
        Bitmech(63) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\exploda.bmp", _
                                32, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 0, 0).ToArgb)
        ' pachinko.bmp is 64 by 64 on white, one of two such slots with strafer.bmp in 79.
        Bitmech(64) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\pachinko.bmp", _
                                64, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        Bitmech(65) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\bobeck.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 0, 255).ToArgb)
        Bitmech(66) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\roto.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' lowstep.bmp, deepstep.bmp in slot 8 and wallstep.bmp in slot 60 all load at
        ' FREQUENCYDIVIDER by 32 with green. highstep.bmp in slot 83 differs at FREQUENCYDIVIDER
        ' by 256.
        Bitmech(67) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\lowstep.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        Bitmech(68) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\forcemod.bmp", _
                                16, 16, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 0, 0).ToArgb)
        Bitmech(69) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\kite.bmp", _
                                FREQUENCYDIVIDER, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        Bitmech(70) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\turnscan.bmp", _
                                FREQUENCYDIVIDER, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' gentu.bmp is the only FREQUENCYDIVIDER by 64 slot keyed on magenta. The other eleven of
        ' that shape use white, green or, for gobblet.bmp, black.
        Bitmech(71) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\gentu.bmp", _
                                FREQUENCYDIVIDER, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 0, 255).ToArgb)
        Bitmech(72) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\notel.bmp", _
                                512, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 0, 255).ToArgb)
        ' hoper.bmp is a green-keyed FREQUENCYDIVIDER by 32 strip. gasgene.bmp, seancefly.bmp and
        ' upsilon.bmp after it switch to white.
        Bitmech(73) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\hoper.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        Bitmech(74) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\gasgene.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' HIGHINVULN fills the slot between 74 and 76, so the table relies on it equalling 75.
        Bitmech(HIGHINVULN) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\seancefly.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        Bitmech(76) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\upsilon.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' sunsaws.bmp is the only 64 by 32 slot keyed on black. The other eight of that size use
        ' white or green.
        Bitmech(77) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\sunsaws.bmp", _
                                64, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 0, 0).ToArgb)
        Bitmech(78) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\stone.bmp", _
                                16, 16, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 0, 0).ToArgb)
        ' strafer.bmp is 64 by 64 on white. A full chain covers 4,096 + 1,024 + 256 + 64 + 16 + 4
        ' + 1 = 5,461 pixels, or 21,844 bytes.
        Bitmech(79) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\strafer.bmp", _
                                64, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        Bitmech(80) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\aircanis.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' NUMLEVELSEX fills the slot between 80 and 82, so the table relies on it equalling 81.
        Bitmech(NUMLEVELSEX) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\maser.bmp", _
                                64, 16, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 0, 0).ToArgb)
        Bitmech(82) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\cloud.bmp", _
                                FREQUENCYDIVIDER, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' highstep.bmp is FREQUENCYDIVIDER wide and 256 tall, one of the few tall textures in this
        ' table, with zone.bmp at 32 by 256 and upglist.bmp at FREQUENCYDIVIDER by 512.
        Bitmech(83) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\highstep.bmp", _
                                FREQUENCYDIVIDER, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        Bitmech(84) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\ragladia.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' foulbeast.bmp is 256 by 256 on magenta, while ragladia.bmp just above has the same size
        ' with green. Textures of equal size can need different keys.
        Bitmech(85) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\foulbeast.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 0, 255).ToArgb)
        ' forklift.bmp is the only 512 by 256 slot keyed on green. explosio.bmp and negation.bmp
        ' of the same size use white.
        Bitmech(86) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\forklift.bmp", _
                                512, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        Bitmech(87) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\stroper.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        Bitmech(88) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\locolol.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' wallmine.bmp is the only 16 by 16 sprite keyed on white.
        Bitmech(89) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\wallmine.bmp", _
                                16, 16, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' 192 is the only width in this table that is not a power of two. On a device that needs
        ' power-of-two textures, D3DX enlarges the surface, so texture-coordinate math should not
        ' assume an exact 192-pixel width.
        Bitmech(90) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\seagat.bmp", _
                                192, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' cemurdo.bmp is 64 by 32 with green, the only 64 by 32 green slot besides horolum.bmp at
        ' SHOULDER.
        Bitmech(91) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\cemurdo.bmp", _
                                64, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        Bitmech(92) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\shelis.bmp", _
                                512, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 0, 255).ToArgb)
        ' plasma.bmp is 16 by 16 on black, the last of the ten black-keyed 16 by 16 sprites in
        ' this table.
        Bitmech(93) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\plasma.bmp", _
                                16, 16, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 0, 0).ToArgb)
        Bitmech(94) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\silvo.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' duletant.bmp is 64 by 64 with green, sharing its arguments exactly with surprisefish.bmp
        ' in slot 47.
        Bitmech(95) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\duletant.bmp", _
                                64, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        Bitmech(96) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\pyromist.bmp", _
                                FREQUENCYDIVIDER, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' spcrock.bmp is the only 64 by 64 slot keyed on black.
        Bitmech(97) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\spcrock.bmp", _
                                64, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 0, 0).ToArgb)
        ' remouzi.bmp here and emouzi.bmp in slot 99 share the 64 by 32 size and the white key, so
        ' the two textures match in every dimension.
        Bitmech(98) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\remouzi.bmp", _
                                64, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        Bitmech(99) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\emouzi.bmp", _
                                64, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' negation.bmp is 512 by 256 on white, with the same arguments as explosio.bmp in slot 42.
        Bitmech(100) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\negation.bmp", _
                                512, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        Bitmech(101) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\brassgol.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' sprangala.bmp and strongcoffee.bmp on the next load are both FREQUENCYDIVIDER by 64 and
        ' differ only in key, white here and green there.
        Bitmech(102) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\sprangala.bmp", _
                                FREQUENCYDIVIDER, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        Bitmech(103) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\strongcoffee.bmp", _
                                FREQUENCYDIVIDER, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' smith.bmp is the sixth and last 512 by 32 magenta strip in the table.
        Bitmech(104) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\smith.bmp", _
                                512, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 0, 255).ToArgb)
        ' homunc.bmp is 512 by 512 on white, the same size as Chopper and as Tx(14). Its top level
        ' alone is 1,048,576 bytes, and its full chain has ten levels down to 1 by 1.
        Bitmech(105) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\homunc.bmp", _
                                512, 512, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' final.bmp closes the table with a square FREQUENCYDIVIDER texture on white. After this
        ' line every Bitmech index from 0 to 106 has been assigned, provided the named constants
        ' used as indices hold 15, 17, 28, 35, 48, 60, 75 and 81.
        Bitmech(106) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\final.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)

        ' mystry.bmp is loaded here at 16 by 16. Level 8 also loads it at 32 by 32 as a fallback
        ' upgrade icon. These are separate textures with their own sizes.
        Fltr = TextureLoader.FromFile(D9, Application.StartupPath & "\files\mystry.bmp", _
                                16, 16, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' Colour key 0, so the exit picture keeps all of its pixels.
        Exdo = TextureLoader.FromFile(D9, Application.StartupPath & "\files\exit.bmp", _
                                32, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
        ' IPPicture and TitlePicture are both 256 by 256 but keyed differently: green here and
        ' white on the next load. Swapping their files would change which pixels vanish.
        IPPicture = TextureLoader.FromFile(D9, Application.StartupPath & "\files\ip.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' TitlePicture is loaded after every Bitmech slot, so a missing platform3.bmp still leaves
        ' the whole sprite table filled. BlockFont, Chopper and everything level-specific would
        ' then keep their earlier values.
        TitlePicture = TextureLoader.FromFile(D9, Application.StartupPath & "\files\platform3.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
        ' The font sheet is 256 wide and FREQUENCYDIVIDER tall, keyed on pure green. Glyph
        ' placement elsewhere depends on both dimensions.
        BlockFont = TextureLoader.FromFile(D9, Application.StartupPath & "\files\nofade.bmp", _
                                256, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
        ' Chopper is the largest load in the table at 512 by 512, keyed on pure white.
        Chopper = TextureLoader.FromFile(D9, Application.StartupPath & "\files\chpz.bmp", _
                                512, 512, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)

        ' ReDim without Preserve replaces any earlier Tx array, so the previous level's tile
        ' textures are no longer reachable through Tx. The 21 slots run from 0 to 20, and each
        ' level case below must fill every slot that later drawing code reads. Slot 17 is written
        ' through SHOULDER.
        ReDim Tx(20)
        ' Only LevelMajor values 0 to 8 have a case here. For any other value no branch runs, so
        ' SkyTx and BackTx keep whatever they held before this call. Every Tx entry also stays
        ' Nothing, because the ReDim above has just replaced the array. LevelMajor and LevelMinor
        ' must therefore be set before this method is called.
        Select Case LevelMajor
            ' Each level case reloads every Tx slot from disk, even where the file and arguments
            ' match the previous level, because the ReDim above has already dropped the old Tx
            ' array.
            Case 0
                ' Every sky texture uses key 0, so skies never get transparent areas from keying.
                SkyTx = TextureLoader.FromFile(D9, Application.StartupPath & "\files\sky9.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' BackTx is keyed on pure green only for levels 0, 1 and 2. From level 3 on, the
                ' backdrops use key 0 and draw fully opaque.
                BackTx = TextureLoader.FromFile(D9, Application.StartupPath & "\files\johanne.bmp", _
                                512, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
                ' Levels 0 to 2 load green066.jpg at 32 by 32 for slot 0. Level 5 loads the same
                ' file at FREQUENCYDIVIDER size into slot 13, as a separate texture.
                Tx(0) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\green066.jpg", _
                                32, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' The colour keys across all level cases follow one pattern. Slots 1 and 6 are
                ' keyed on pure green, slot 11 on pure white and slot 14 on pure yellow. Every
                ' other Tx slot, plus SkyTx, uses key 0 and shows every pixel. A replacement
                ' texture for a slot must follow that slot's key to keep its transparent areas.
                Tx(1) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\metalism.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
                ' Whatever lands in slot 2 also becomes Mov after the Select, so in level 0 Mov
                ' refers to the built.bmp texture.
                Tx(2) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\built.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' uonlyp.bmp is loaded at 32 by 32 with no key in all nine level cases, so slot 3
                ' never changes between levels.
                Tx(3) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\uonlyp.bmp", _
                                32, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' Levels 0 and 1 use lblue065p.bmp in slot 4. Levels 2 to 5 switch to rock179i.bmp
                ' and levels 6 to 8 to iceknoll.bmp, both at 256 by 256 instead of
                ' FREQUENCYDIVIDER square.
                Tx(4) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\lblue065p.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' rock179.jpg fills slot 5 in levels 0 to 2. Level 3 uses birch.jpg and levels 4
                ' to 8 use forfloor.jpg. The size is FREQUENCYDIVIDER square in every case.
                Tx(5) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rock179.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' metalism.bmp also fills slot 1 at square FREQUENCYDIVIDER size. Here it is
                ' FREQUENCYDIVIDER by 256, a second texture from the same file.
                Tx(6) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\metalism.bmp", _
                                FREQUENCYDIVIDER, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
                ' Slot 7 holds brick041q.bmp only in levels 0 and 1. Levels 2 to 6 use
                ' back-702.jpg, level 7 uses back-705.jpg and level 8 uses back-817.jpg, all at
                ' 256 by 256.
                Tx(7) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\brick041q.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' back-817.jpg is loaded square at FREQUENCYDIVIDER here. Level 8 reads the same
                ' file at 256 by 256 for slots 2 and 7, and at FREQUENCYDIVIDER for slot 13.
                Tx(8) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\back-817.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' floorafa.bmp covers slot 9 for levels 0 to 2. Levels 3 to 5 use discreet.jpg and
                ' levels 6 to 8 use brick041p.bmp, all at 256 by 256.
                Tx(9) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\floorafa.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' kver.bmp, at FREQUENCYDIVIDER by 256 with no key, is identical in every level
                ' case, so slot 10 looks the same throughout.
                Tx(10) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\kver.bmp", _
                                FREQUENCYDIVIDER, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' Levels 0, 1, 2, 4 and 5 load ld32.bmp into slot 11, and levels 3, 6, 7 and 8
                ' load red32.bmp. Both are 32 by 64 on the white key. A full chain for that size
                ' is seven levels, ending 1 by 2 and 1 by 1.
                Tx(11) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\ld32.bmp", _
                                32, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
                ' roping.bmp fills slot 12 in levels 0 to 2, and grayrope.bmp does from level 3
                ' on. Both are 16 by 32 with a six-level chain and no key.
                Tx(12) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\roping.bmp", _
                                16, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' Slot 13 is earthen.bmp at 256 square in levels 0 and 1 and gtile1.jpg at 256 in
                ' level 2. Later levels use moonsurf.jpg, green066.jpg, sandwave.jpg or
                ' back-817.jpg at FREQUENCYDIVIDER square. Code drawing this slot cannot assume
                ' one fixed texture size across levels.
                Tx(13) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\earthen.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' The key Color.FromArgb(255, 255, 255, 0) is opaque pure yellow, so yellow pixels
                ' in pictoria.bmp become transparent. Every level loads this slot the same way.
                Tx(14) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\pictoria.bmp", _
                                512, 512, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 0).ToArgb)
                ' crating.bmp at 256 by 64 appears only in levels 0 and 1. Its top level is 65,536
                ' bytes. From level 2 this slot holds square FREQUENCYDIVIDER textures:
                ' back-943.jpg, metal028.jpg or metal025.jpg.
                Tx(BULBVTXCOUNT) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\crating.bmp", _
                                256, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' Slot 16 is rtdguard.bmp in levels 0 to 2 and rtdboat.bmp from level 3 on. Both
                ' are 256 by 256 with no key.
                Tx(16) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rtdguard.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' In level 0 the upgrade icon is fixed, whatever LevelMinor holds.
                Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\shkwvupg.bmp", _
                                32, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' In level 0, slots 16 and 18 both load rtdguard.bmp with the same arguments,
                ' giving two independent textures. From level 1 on, slot 18 holds pnmboat.bmp.
                Tx(18) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rtdguard.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' IB.bmp and IB2.bmp fill slots 19 and 20 with the same arguments in all nine
                ' level cases.
                Tx(19) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\IB.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' In level 0 this is the last load of the case. A missing IB2.bmp therefore leaves
                ' only slot 20 unset, since slot 17 was filled earlier. In levels 1 to 8 the icon
                ' is loaded after this line and would be left Nothing as well.
                Tx(20) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\IB2.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
            ' Levels 1 to 8 each finish with a LevelMinor switch after the tile loads. Level 0
            ' never reads LevelMinor.
            Case 1
                ' sky5.jpg is the sky for levels 1, 4 and 8. jetsky.bmp serves levels 2, 5 and 6,
                ' sunseat.jpg serves levels 3 and 7, and sky9.bmp appears only in level 0.
                SkyTx = TextureLoader.FromFile(D9, Application.StartupPath & "\files\sky5.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' Level 1 keeps most of level 0's tiles. It differs in the sky, the backdrop,
                ' slots 1, 2 and 18, and the per-sub-level icon.
                BackTx = TextureLoader.FromFile(D9, Application.StartupPath & "\files\cinite.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
                ' From level 3 onward this slot holds moonsurf.jpg at FREQUENCYDIVIDER square
                ' instead of green066.jpg at 32 by 32.
                Tx(0) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\green066.jpg", _
                                32, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' Slot 1 holds metalism.bmp in level 0, wood090p2.bmp here, then rock179s.bmp,
                ' wood035.jpg, metal069.bmp for levels 4, 5 and 8, grasnoll.bmp and blkgrs.bmp. It
                ' keeps the green key throughout, but grows from FREQUENCYDIVIDER square in levels
                ' 0 and 1 to 256 square from level 2.
                Tx(1) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\wood090p2.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
                ' brick041p.bmp fills slot 2 here, so Mov uses it in level 1. The same file
                ' returns as slot 9 in levels 6 to 8.
                Tx(2) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\brick041p.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(3) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\uonlyp.bmp", _
                                32, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(4) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\lblue065p.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(5) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rock179.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' Slot 6 rotates among metalism.bmp in levels 0, 1, 7 and 8, rock179.jpg in levels
                ' 2 to 4 and forfloor.jpg in levels 5 and 6. It is always FREQUENCYDIVIDER by 256
                ' and always green-keyed.
                Tx(6) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\metalism.bmp", _
                                FREQUENCYDIVIDER, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
                Tx(7) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\brick041q.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(8) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\back-817.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(9) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\floorafa.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(10) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\kver.bmp", _
                                FREQUENCYDIVIDER, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(11) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\ld32.bmp", _
                                32, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
                Tx(12) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\roping.bmp", _
                                16, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(13) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\earthen.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' pictoria.bmp at 512 by 512 is reloaded in every case with identical arguments.
                ' Its 1,048,576-byte top level is read, converted and mip-filtered again on each
                ' call to this method.
                Tx(14) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\pictoria.bmp", _
                                512, 512, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 0).ToArgb)
                Tx(BULBVTXCOUNT) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\crating.bmp", _
                                256, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(16) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rtdguard.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(18) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\pnmboat.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(19) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\IB.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(20) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\IB2.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' Case Else catches LevelMinor 0 and every value above 6, so Tx(SHOULDER) is
                ' always filled once LevelMajor is between 1 and 8. Level 0 has no such switch;
                ' its icon is set inline among the other tiles.
                Select Case LevelMinor
                    ' Every icon is 32 by 32 with key 0, so no pixel of an icon file is cleared by
                    ' keying. In level 1 each sub-level from 1 to 6 gets a different file.
                    Case 1
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\hdlshupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 2
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\vizonupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 3
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\sxtshupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 4
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\pblshupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    ' ammoupg.bmp is the most reused icon. It appears in each of levels 1 to 8 for
                    ' at least one sub-level, here for sub-level 5.
                    Case 5
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\ammoupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 6
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\shabmupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    ' Negative LevelMinor values also land in this branch. In level 1 the fallback
                    ' is shkwvupg.bmp, the same icon level 0 uses regardless of sub-level.
                    Case Else
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\shkwvupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                End Select
            ' Compared with level 1, level 2 changes the sky, the backdrop and slots 1, 2, 4, 6,
            ' 7, 8, 13 and 15, and keeps every other slot's file.
            Case 2
                SkyTx = TextureLoader.FromFile(D9, Application.StartupPath & "\files\jetsky.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' tundra2.jpg is keyed on pure green, as cinite.jpg is in level 1. JPEG
                ' compression can shift exact colour values, so only pixels that decode to exactly
                ' 0, 255, 0 become transparent.
                BackTx = TextureLoader.FromFile(D9, Application.StartupPath & "\files\tundra2.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
                Tx(0) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\green066.jpg", _
                                32, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' Slot 1 grows from FREQUENCYDIVIDER square in levels 0 and 1 to 256 by 256 from
                ' this level on.
                Tx(1) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rock179s.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
                ' back-702.jpg fills both slot 2 and slot 7 in this level, as two separate
                ' textures read from one file. Level 7 does the same with back-705.jpg and level 8
                ' with back-817.jpg.
                Tx(2) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\back-702.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(3) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\uonlyp.bmp", _
                                32, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(4) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rock179i.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(5) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rock179.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' rock179.jpg is loaded twice in this level: square with no key in slot 5, and
                ' FREQUENCYDIVIDER by 256 with the green key in slot 6. The key applies only to
                ' this second copy.
                Tx(6) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rock179.jpg", _
                                FREQUENCYDIVIDER, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
                Tx(7) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\back-702.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' back-943.jpg also fills slot 15 in this level with identical arguments, so slots
                ' 8 and 15 are two textures with the same content.
                Tx(8) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\back-943.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(9) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\floorafa.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(10) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\kver.bmp", _
                                FREQUENCYDIVIDER, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(11) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\ld32.bmp", _
                                32, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
                Tx(12) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\roping.bmp", _
                                16, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' gtile1.jpg is used in level 2 only.
                Tx(13) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\gtile1.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(14) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\pictoria.bmp", _
                                512, 512, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 0).ToArgb)
                Tx(BULBVTXCOUNT) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\back-943.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(16) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rtdguard.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(18) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\pnmboat.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(19) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\IB.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(20) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\IB2.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Select Case LevelMinor
                    ' LevelMinor 1 and 6 share one icon in this level.
                    Case 1, 6
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\ammoupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    ' In level 2, sub-level 2 gets icebtupg.bmp and sub-level 3 gets sprshupg.bmp.
                    ' Neither file appears in any other level.
                    Case 2
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\icebtupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 3
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\sprshupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 4
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\ammo5upg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 5
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\aqbltupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    ' In level 2 the fallback vrtshupg.bmp covers 0, negative values and values
                    ' above 6. A LevelMinor of 6 is caught by the Case 1, 6 branch and never
                    ' reaches here.
                    Case Else
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\vrtshupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                End Select
            ' Relative to level 2, only slots 3, 4, 6, 7, 10, 14, 18, 19 and 20 keep their files
            ' in level 3. Every other slot, the sky and the backdrop change.
            Case 3
                SkyTx = TextureLoader.FromFile(D9, Application.StartupPath & "\files\sunseat.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' From level 3 onward, slot 0 and slot 13 draw on the same kinds of ground files
                ' as each other. Only slots 1 and 6 keep the green key.
                BackTx = TextureLoader.FromFile(D9, Application.StartupPath & "\files\ocean3.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' moonsurf.jpg fills slot 0 and slot 13 here, as separate textures with identical
                ' arguments. Level 4 repeats the same pairing.
                Tx(0) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\moonsurf.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(1) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\wood035.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
                ' wood037.jpg becomes slot 2, and therefore Mov's texture, in level 3 only.
                Tx(2) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\wood037.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(3) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\uonlyp.bmp", _
                                32, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(4) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rock179i.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' birch.jpg fills slots 5 and 8 in this level with the same arguments. From level
                ' 4, slot 5 moves to forfloor.jpg, while slot 8 keeps birch.jpg through level 7.
                Tx(5) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\birch.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(6) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rock179.jpg", _
                                FREQUENCYDIVIDER, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
                Tx(7) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\back-702.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(8) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\birch.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' discreet.jpg takes slot 9 in levels 3 to 5, replacing floorafa.bmp.
                Tx(9) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\discreet.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(10) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\kver.bmp", _
                                FREQUENCYDIVIDER, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(11) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\red32.bmp", _
                                32, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
                Tx(12) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\grayrope.bmp", _
                                16, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(13) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\moonsurf.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(14) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\pictoria.bmp", _
                                512, 512, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 0).ToArgb)
                ' metal028.jpg fills slot 15 in levels 3 to 5. Levels 6 and 7 go back to
                ' back-943.jpg, and level 8 uses metal025.jpg.
                Tx(BULBVTXCOUNT) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\metal028.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(16) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rtdboat.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(18) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\pnmboat.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(19) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\IB.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(20) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\IB2.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Select Case LevelMinor
                    ' Level 3 gives each sub-level from 1 to 6 a different icon. ammoupg.bmp
                    ' appears only for sub-level 1.
                    Case 1
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\ammoupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 2
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\widshupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 3
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\timeupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 4
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\shtgnupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 5
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\scrwrupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 6
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\dfensupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    ' spltrupg.bmp is used only as level 3's fallback, for sub-level 0, negatives
                    ' and values above 6.
                    Case Else
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\spltrupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                End Select
            ' Level 4 differs from level 3 only in the sky, the backdrop, slots 1, 2, 5 and 11,
            ' and the icon table.
            Case 4
                SkyTx = TextureLoader.FromFile(D9, Application.StartupPath & "\files\sky5.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                BackTx = TextureLoader.FromFile(D9, Application.StartupPath & "\files\gawsall.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(0) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\moonsurf.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' metal069.bmp is the only slot 1 file shared by more than one level: it is used
                ' in levels 4, 5 and 8.
                Tx(1) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\metal069.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
                ' metal055.jpg appears in level 4 only, so Mov refers to it only there.
                Tx(2) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\metal055.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(3) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\uonlyp.bmp", _
                                32, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(4) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rock179i.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' forfloor.jpg takes over slot 5 here and keeps it through level 8.
                Tx(5) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\forfloor.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(6) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rock179.jpg", _
                                FREQUENCYDIVIDER, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
                Tx(7) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\back-702.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(8) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\birch.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(9) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\discreet.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(10) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\kver.bmp", _
                                FREQUENCYDIVIDER, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(11) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\ld32.bmp", _
                                32, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
                Tx(12) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\grayrope.bmp", _
                                16, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(13) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\moonsurf.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(14) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\pictoria.bmp", _
                                512, 512, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 0).ToArgb)
                Tx(BULBVTXCOUNT) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\metal028.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(16) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rtdboat.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(18) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\pnmboat.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(19) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\IB.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(20) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\IB2.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Select Case LevelMinor
                    Case 1
                        ' lgjmpupg.bmp appears only here, for level 4 sub-level 1.
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\lgjmpupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 2
                        ' Sub-levels 2, 3 and 5 all use ammoupg.bmp here. Only one branch runs per
                        ' call, so the file is read once.
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\ammoupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 3
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\ammoupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 4
                        ' alpshupg.bmp is the only icon in level 4 for sub-level 4. It is not
                        ' loaded by any other level.
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\alpshupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 5
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\ammoupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 6
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\bkhshupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    ' frmodupg.bmp is level 4's fallback for sub-level 0, negatives and values
                    ' above 6.
                    Case Else
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\frmodupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                End Select
            ' Level 5 is level 4 with a new sky and backdrop and changes to slots 2, 6 and 13.
            ' Every other tile slot keeps its file.
            Case 5
                SkyTx = TextureLoader.FromFile(D9, Application.StartupPath & "\files\jetsky.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' From this level on the backdrop is 512 by 512. That is four times the pixels of
                ' the 256-square backdrops in levels 1 to 4, and twice level 0's 512 by 256.
                BackTx = TextureLoader.FromFile(D9, Application.StartupPath & "\files\coness.jpg", _
                                512, 512, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(0) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\moonsurf.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(1) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\metal069.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
                ' lgray.bmp appears only in level 5.
                Tx(2) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\lgray.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(3) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\uonlyp.bmp", _
                                32, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(4) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rock179i.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(5) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\forfloor.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' forfloor.jpg fills slots 5 and 6 here. Slot 5 is square with no key, and slot 6
                ' is FREQUENCYDIVIDER by 256 with the green key.
                Tx(6) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\forfloor.jpg", _
                                FREQUENCYDIVIDER, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
                Tx(7) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\back-702.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(8) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\birch.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(9) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\discreet.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(10) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\kver.bmp", _
                                FREQUENCYDIVIDER, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(11) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\ld32.bmp", _
                                32, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
                Tx(12) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\grayrope.bmp", _
                                16, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(13) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\green066.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(14) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\pictoria.bmp", _
                                512, 512, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 0).ToArgb)
                Tx(BULBVTXCOUNT) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\metal028.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(16) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rtdboat.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(18) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\pnmboat.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(19) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\IB.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(20) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\IB2.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Select Case LevelMinor
                    ' Sub-levels 1 and 2 share ammoupg.bmp here but sit in separate branches.
                    ' Level 2 groups its shared pair into one Case 1, 6 line instead.
                    Case 1
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\ammoupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 2
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\ammoupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 3
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\mtoshupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 4
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\wljmpupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 5
                        ' fastupg.bmp also serves level 7 sub-level 1, so the same file shows up
                        ' in two levels under different sub-levels.
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\fastupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 6
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\bladeupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    ' bmrngupg.bmp is used only as level 5's fallback.
                    Case Else
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\bmrngupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                End Select
            ' Level 6 changes slots 1, 2, 4, 9, 11, 13 and 15 and the backdrop from level 5. It
            ' keeps the jetsky.bmp sky.
            Case 6
                SkyTx = TextureLoader.FromFile(D9, Application.StartupPath & "\files\jetsky.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                BackTx = TextureLoader.FromFile(D9, Application.StartupPath & "\files\boatview.jpg", _
                                512, 512, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(0) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\moonsurf.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' grasnoll.bmp is used for slot 1 in level 6 only.
                Tx(1) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\grasnoll.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
                ' back-703.jpg is used in level 6 only, so Mov refers to it only in this level.
                Tx(2) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\back-703.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(3) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\uonlyp.bmp", _
                                32, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(4) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\iceknoll.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(5) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\forfloor.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(6) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\forfloor.jpg", _
                                FREQUENCYDIVIDER, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
                Tx(7) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\back-702.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(8) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\birch.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(9) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\brick041p.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(10) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\kver.bmp", _
                                FREQUENCYDIVIDER, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(11) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\red32.bmp", _
                                32, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
                Tx(12) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\grayrope.bmp", _
                                16, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' sandwave.jpg fills slot 13 in levels 6 and 7.
                Tx(13) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\sandwave.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(14) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\pictoria.bmp", _
                                512, 512, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 0).ToArgb)
                ' back-943.jpg returns to slot 15 here, as in level 2, and stays through level 7.
                Tx(BULBVTXCOUNT) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\back-943.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(16) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rtdboat.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(18) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\pnmboat.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(19) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\IB.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(20) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\IB2.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Select Case LevelMinor
                    ' ammo5upg.bmp goes to sub-level 1 here. Level 2 gives it to sub-level 4 and
                    ' level 8 to sub-level 5.
                    Case 1
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\ammo5upg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 2
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\sprtzupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 3
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\naplmupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 4
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\evadeupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 5
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\ammoupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 6
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\fivshupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    ' vlyshupg.bmp is used only as level 6's fallback.
                    Case Else
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\vlyshupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                End Select
            ' Level 7 differs from level 6 in the sky, the backdrop and slots 1, 2, 6 and 7. Every
            ' other tile slot keeps its file.
            Case 7
                SkyTx = TextureLoader.FromFile(D9, Application.StartupPath & "\files\sunseat.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                BackTx = TextureLoader.FromFile(D9, Application.StartupPath & "\files\burnup3.jpg", _
                                512, 512, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(0) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\moonsurf.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' blkgrs.bmp is used for slot 1 in level 7 only.
                Tx(1) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\blkgrs.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
                Tx(2) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\back-705.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(3) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\uonlyp.bmp", _
                                32, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(4) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\iceknoll.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(5) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\forfloor.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' metalism.bmp returns to slot 6 for levels 7 and 8, with the same
                ' FREQUENCYDIVIDER by 256 size and green key it had in levels 0 and 1.
                Tx(6) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\metalism.bmp", _
                                FREQUENCYDIVIDER, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
                Tx(7) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\back-705.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(8) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\birch.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(9) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\brick041p.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(10) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\kver.bmp", _
                                FREQUENCYDIVIDER, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(11) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\red32.bmp", _
                                32, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
                Tx(12) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\grayrope.bmp", _
                                16, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(13) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\sandwave.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(14) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\pictoria.bmp", _
                                512, 512, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 0).ToArgb)
                Tx(BULBVTXCOUNT) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\back-943.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(16) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rtdboat.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(18) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\pnmboat.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(19) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\IB.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(20) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\IB2.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Select Case LevelMinor
                    Case 1
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\fastupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 2
                        ' stoneupg.bmp, tetshupg.bmp, abeshupg.bmp and htrshupg.bmp appear only in
                        ' this level's icon switch.
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\stoneupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 3
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\tetshupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 4
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\abeshupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 5
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\ammoupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 6
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\htrshupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    ' flmpfupg.bmp is used only as level 7's fallback.
                    Case Else
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\flmpfupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                End Select
            ' Level 8 is the highest LevelMajor with a case. A higher value falls through with
            ' nothing loaded for the level.
            Case 8
                ' Level 8 differs from level 7 in the sky, the backdrop and slots 1, 2, 7, 8, 13
                ' and 15.
                SkyTx = TextureLoader.FromFile(D9, Application.StartupPath & "\files\sky5.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                BackTx = TextureLoader.FromFile(D9, Application.StartupPath & "\files\skypure.jpg", _
                                512, 512, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(0) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\moonsurf.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(1) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\metal069.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
                ' back-817.jpg is loaded three times in level 8: slots 2 and 7 at 256 by 256, and
                ' slot 13 at FREQUENCYDIVIDER square. Each load is a separate texture.
                Tx(2) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\back-817.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(3) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\uonlyp.bmp", _
                                32, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(4) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\iceknoll.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(5) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\forfloor.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(6) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\metalism.bmp", _
                                FREQUENCYDIVIDER, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 0, 255, 0).ToArgb)
                Tx(7) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\back-817.jpg", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                ' In level 8, slot 8 moves from birch.jpg to forfloor.jpg. Slots 5 and 8 then have
                ' identical arguments but remain two textures.
                Tx(8) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\forfloor.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(9) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\brick041p.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(10) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\kver.bmp", _
                                FREQUENCYDIVIDER, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(11) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\red32.bmp", _
                                32, 64, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 255).ToArgb)
                Tx(12) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\grayrope.bmp", _
                                16, 32, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(13) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\back-817.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(14) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\pictoria.bmp", _
                                512, 512, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, Color.FromArgb(255, 255, 255, 0).ToArgb)
                ' metal025.jpg appears only in level 8.
                Tx(BULBVTXCOUNT) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\metal025.jpg", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(16) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\rtdboat.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(18) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\pnmboat.bmp", _
                                256, 256, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(19) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\IB.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Tx(20) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\IB2.bmp", _
                                FREQUENCYDIVIDER, FREQUENCYDIVIDER, 0, Usage.None, Format.A8B8G8R8, Pool.Managed, Filter.Linear, _
                                Filter.Linear, 0)
                Select Case LevelMinor
                    Case 1
                        ' dbljpupg.bmp, plsmaupg.bmp, srmshupg.bmp and lightupg.bmp are loaded
                        ' only in this level's icon switch.
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\dbljpupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 2
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\plsmaupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 3
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\ammoupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 4
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\srmshupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 5
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\ammo5upg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    Case 6
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\lightupg.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                    ' This branch sits in the last level case, so its load is the method's final
                    ' texture load before Mov and the meshes are set. If it throws, Mov keeps its
                    ' previous value and MM is not rebuilt for the new level.
                    Case Else
                        ' The fallback icon reuses mystry.bmp, the same file loaded into Fltr, but
                        ' at 32 by 32.
                        Tx(SHOULDER) = TextureLoader.FromFile(D9, Application.StartupPath & "\files\mystry.bmp", 32, 32, 0, Usage.None, _
                                        Format.A8B8G8R8, Pool.Managed, Filter.Linear, Filter.Linear, 0)
                End Select
        End Select

        ' Mov and Tx(2) name the same texture object, so anything done to one is seen through the
        ' other. This must stay after the Select, because Tx(2) is only filled inside it. If
        ' LevelMajor matched no case, Tx(2) is Nothing and so is Mov.
        Mov = Tx(2)
        ' When Q.Floaters.Count is 0 this becomes ReDim MM(-1), a zero-length array.
        ' GetUpperBound(0) is then -1 and the loop below never runs. Q and Q.Floaters must already
        ' be loaded for the current level; the Count read fails if either is Nothing.
        ReDim MM(Q.Floaters.Count - 1)
        ' index is reused from the PsTx loop. Its earlier value does not matter, because For
        ' resets it to 0 here.
        For index = 0 To MM.GetUpperBound(0)
            ' Floater is a field, not a loop local. After this method it refers to the last entry
            ' of Q.Floaters, or keeps its earlier value when the list is empty.
            Floater = Q.Floaters(index)
            ' Each floater loads its own copy of dball.x, which is read from the startup folder
            ' itself rather than from the files folder. Three floaters therefore mean three
            ' separate file loads and three meshes. The last three arguments shift the level-data
            ' location by 8 on X and on Y and pin depth at -20. For example, a floater at Loc (3,
            ' 5) is built at (11, 13, -20). 4.712389F is 3π/2 written to float precision.
            MM(index) = New MeshPlus((Application.StartupPath & "\dball.x"), MeshFlags.Managed, D9, 4.712389F, 0.0F, PiHalf, 4, 4, 1.0F, 8.0F + Floater.Loc.X, 8.0F + Floater.Loc.Y, -20.0F)
        Next index
    End Sub

End Class
End Namespace
