' Writes vertex data for the form's quads: a full-window sky, a wide background wall with the exit
' door in front of it, a centred panel that grows, and the title screen with its menu text and its
' closing animation. Each method locks the buffer it is given, overwrites a fixed range of
' vertices and unlocks it. Each quad is six vertices forming two triangles that share the
' top-right and bottom-left corners. Positions come from the form's size and from the shared
' fields CtrTwo, Selexion and Exitdoor as they stand at call time, so a method must run again
' after any of them changes for its quad to follow. The caller must pass a buffer created for the
' matching vertex type and long enough for the highest index written.
Option Explicit On

Imports System.Math
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports Microsoft.DirectX.AudioVideoPlayback
Imports D3DColor = System.Drawing.Color

Namespace Project3
Partial Public Class Form1
    Inherits Form

    ' Exit door rectangle
    ' Menu selection

    Private Const MAPHEIGHT As Integer = 600
    Private Const NUMLEVELSEX As Integer = 81

    '========================================
    '= SetSky - sets the sky geometry
    '========================================
    Private Sub SetSky(ByVal vxbf As VertexBuffer, ByVal D9 As Device)
        Dim VertexData() As CustomVertex.TransformedColoredTextured

        ' Lock(0, 0) locks the whole buffer and returns its contents as an array of this vertex
        ' type; the buffer needs at least six entries.
        VertexData = vxbf.Lock(0, 0)
        ' Transformed vertices are given directly in pixels with rhw 1, so this quad spans the
        ' form's Width by Height regardless of any camera, with the texture stretched once across
        ' it.
        VertexData(0) = New CustomVertex.TransformedColoredTextured(0.0F, 0.0F, 0.0F, 1.0F, D3DColor.White.ToArgb, 0.0F, 0.0F)
        VertexData(1) = New CustomVertex.TransformedColoredTextured(0.0F, Me.Height, 0.0F, 1.0F, D3DColor.White.ToArgb, 0.0F, 1.0F)
        VertexData(2) = New CustomVertex.TransformedColoredTextured(Me.Width, 0.0F, 0.0F, 1.0F, D3DColor.White.ToArgb, 1.0F, 0.0F)
        VertexData(3) = New CustomVertex.TransformedColoredTextured(Me.Width, Me.Height, 0.0F, 1.0F, D3DColor.White.ToArgb, 1.0F, 1.0F)
        ' Vertices 3, 4 and 5 repeat corners 2 and 1, so the second triangle (bottom-right,
        ' top-right, bottom-left) completes the rectangle begun by the first (top-left,
        ' bottom-left, top-right).
        VertexData(4) = VertexData(2)
        VertexData(5) = VertexData(1)
        vxbf.Unlock()

    End Sub

    '========================================
    '= SetBackgrd - sets the background geometry
    '========================================
    Private Sub SetBackgrd(ByVal vxbf As VertexBuffer, ByVal D9 As Device)
        Dim VertexData() As CustomVertex.PositionNormalTextured

        ' Twelve vertices are written: 0 to 5 for the backdrop and 6 to 11 for the exit door.
        VertexData = vxbf.Lock(0, 0)
        ' The backdrop is a world-space quad at z = 600, spanning x from -500 to 15000 and y from
        ' -1000 to 1200, with all normals starting at zero.
        VertexData(0) = New CustomVertex.PositionNormalTextured(-500, -1000, 600, 0, 0, 0, 0, 0)
        VertexData(1) = New CustomVertex.PositionNormalTextured(-500, 1200, 600, 0, 0, 0, 0, 1)
        ' The u coordinate reaches 4 on the right edge, so with wrap addressing the texture
        ' repeats four times along the 15500-unit width instead of stretching once.
        VertexData(2) = New CustomVertex.PositionNormalTextured(15000, -1000, 600, 0, 0, 0, 4, 0)
        VertexData(3) = New CustomVertex.PositionNormalTextured(15000, 1200, 600, 0, 0, 0, 4, 1)
        VertexData(4) = VertexData(2)
        VertexData(5) = VertexData(1)

        ' The exit door quad lies at z = 0, in front of the backdrop, with corners taken from the
        ' Exitdoor rectangle and its texture mapped once; Top gets v = 0 and Bottom gets v = 1.
        VertexData(6) = New CustomVertex.PositionNormalTextured(Exitdoor.Left, Exitdoor.Top, 0, 0, 0, 0, 0, 0)
        VertexData(7) = New CustomVertex.PositionNormalTextured(Exitdoor.Left, Exitdoor.Bottom, 0, 0, 0, 0, 0, 1)
        VertexData(8) = New CustomVertex.PositionNormalTextured(Exitdoor.Right, Exitdoor.Top, 0, 0, 0, 0, 1, 0)
        VertexData(9) = New CustomVertex.PositionNormalTextured(Exitdoor.Right, Exitdoor.Bottom, 0, 0, 0, 0, 1, 1)
        VertexData(10) = VertexData(8)
        VertexData(11) = VertexData(7)
        ' Runs on the finished twelve vertices while the buffer is still locked, so anything it
        ' changes is part of what Unlock commits.
        NormalizeTriangles(VertexData, Direct3D.PrimitiveType.TriangleList)

        vxbf.Unlock()
    End Sub

    '=========================================================================
    '= SetIPGeometry - sets the in progress geometry
    '=========================================================================
    Private Sub SetIPGeometry(ByVal vxbf As VertexBuffer, ByVal D9 As Device)
        Dim VertexData() As CustomVertex.TransformedColoredTextured
        Dim mh As Integer
        Dim hofs As Integer
        Dim hofe As Integer
        Dim vofs As Integer
        Dim vofe As Integer

        ' hofs and vofs are the left and top edges, and hofe and vofe mirror them from the right
        ' and bottom, so the quad stays centred in the form.
        VertexData = vxbf.Lock(0, 0)
        ' The panel stays at zero size while CtrTwo is at most 200; mh counts the steps beyond
        ' that and is clamped so it never goes negative.
        mh = CtrTwo - 200
        If mh < 0 Then mh = 0
        ' Past 600 the panel is held at the centred half-size rectangle, with a quarter-width and
        ' quarter-height margin on each side.
        If CtrTwo > 600 Then
            hofs = Me.Width \ 4
            vofs = Me.Height \ 4
            hofe = Me.Width - hofs
            vofe = Me.Height - vofs
        Else
            ' Multiplication binds tighter than integer division, so this is Width\2 -
            ' (mh*Width)\1600. With Width 800, CtrTwo 400 gives mh 200, hofs 400 - 100 = 300 and
            ' hofe 500; CtrTwo 600 gives mh 400 and hofs 200 = Width\4, matching the other branch,
            ' so the growth has no jump.
            hofs = Me.Width \ 2 - mh * Me.Width \ 1600
            vofs = Me.Height \ 2 - mh * Me.Height \ 1600
            hofe = Me.Width - hofs
            vofe = Me.Height - vofs
        End If
        VertexData(0) = New CustomVertex.TransformedColoredTextured(hofs, vofs, 0.0F, 1.0F, D3DColor.White.ToArgb, 0.0F, 0.0F)
        VertexData(1) = New CustomVertex.TransformedColoredTextured(hofs, vofe, 0.0F, 1.0F, D3DColor.White.ToArgb, 0.0F, 1.0F)
        VertexData(2) = New CustomVertex.TransformedColoredTextured(hofe, vofs, 0.0F, 1.0F, D3DColor.White.ToArgb, 1.0F, 0.0F)
        VertexData(3) = New CustomVertex.TransformedColoredTextured(hofe, vofe, 0.0F, 1.0F, D3DColor.White.ToArgb, 1.0F, 1.0F)
        VertexData(4) = VertexData(2)
        VertexData(5) = VertexData(1)
        vxbf.Unlock()

    End Sub

    '========================================
    '= SetTitleGeometry - sets the Title geometry
    '========================================
    Private Sub SetTitleGeometry(ByVal vxbf As VertexBuffer, ByVal D9 As Device)
        Dim VertexData() As CustomVertex.TransformedColoredTextured
        Dim hofs As Integer
        Dim vofs As Integer
        Dim vofe As Integer
        Dim imgleft As Integer
        Dim imgrght As Integer
        Dim imgtop As Integer
        Dim imgbot As Integer
        Dim charval As Integer
        Dim color As Integer
        Dim i As Integer
        Dim j As Integer
        Dim charrow As Integer
        Dim charcol As Integer
        Dim charheight As Single
        Dim charwidth As Single
        Dim charscr As Single
        ' Each glyph is drawn as a charscr-by-charscr square on screen.
        charscr = FRAMEDIVCONST
        ' The font texture is read as a grid 16 glyphs wide and 8 high: u steps by charheight
        ' (1/16) per column and v by charwidth (1/8) per row, despite what the names suggest.
        charwidth = 1.0F / (8.0F)
        charheight = 1.0F / (16.0F)

        ' 144 vertices are written: 0 to 5 for the title image, then six per glyph for NEW (6 to
        ' 35), LOAD (36 to 65), OPTIONS (66 to 113) and QUIT (114 to 143).
        VertexData = vxbf.Lock(0, 0)
        ' Below 600 the title image slides upward as CtrTwo grows: CtrTwo 100 puts its top at 500
        ' and its bottom at Height\2 + 500, and from 600 on it rests at the top edge with its
        ' bottom at Height\2.
        If CtrTwo < 600 Then
            hofs = 0
            vofs = (600 - CtrTwo)
            vofe = Me.Height \ 2 + vofs
            imgrght = Me.Width
        Else
            hofs = 0
            vofs = 0
            imgrght = Me.Width
            vofe = Me.Height \ 2

        End If
        ' The title spans the full form width; every menu row is anchored to its bottom edge vofe,
        ' so the text slides with it.
        VertexData(0) = New CustomVertex.TransformedColoredTextured((hofs), (vofs), 0.0F, 1.0F, D3DColor.White.ToArgb, 0.0#, 0.0#)
        VertexData(1) = New CustomVertex.TransformedColoredTextured((hofs), (vofe), 0.0F, 1.0F, D3DColor.White.ToArgb, 0.0#, 1.0#)
        VertexData(2) = New CustomVertex.TransformedColoredTextured((imgrght), (vofs), 0.0F, 1.0F, D3DColor.White.ToArgb, 1.0#, 0.0#)
        VertexData(3) = New CustomVertex.TransformedColoredTextured((imgrght), (vofe), 0.0F, 1.0F, D3DColor.White.ToArgb, 1.0#, 1.0#)
        VertexData(4) = VertexData(2)
        VertexData(5) = VertexData(1)
        ' One eight-slot array of character codes is reused for every menu line; slot 0 holds a
        ' blank (32) unless that line is selected.
        Dim key(7) As Integer

        key(0) = 32
        key(1) = Asc("N")
        key(2) = Asc("E")
        key(3) = Asc("W")
        key(4) = 32
        key(5) = 32
        key(6) = 32
        key(7) = 32
        ' Selexion chooses which line gets code 64 in its leading slot as a marker; values 0 to 3
        ' mark NEW, LOAD, OPTIONS and QUIT.
        If Selexion = 0 Then
            key(0) = 64
        End If

        ' Only five slots are drawn for NEW, so the trailing blank in key(4) is rendered and
        ' key(5) to key(7) are not.
        For i = 0 To 4
            charval = key(i)
            ' The character code chooses the glyph cell: row = code \ 16, column = code Mod 16.
            ' For "N" (78) that is row 4, column 14, so the cell's top-left texture coordinate is
            ' u = 14/16 = 0.875, v = 4/8 = 0.5.
            charrow = charval \ 16
            charcol = charval Mod 16
            ' Glyph i starts at x = REALFRAMEDIVCONST + charscr*i; top vertices are blue and
            ' bottom ones cyan, giving each row a vertical colour gradient, and the six vertices
            ' follow the corner order of the title quad.
            VertexData(6 * i + 6) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * i, vofe, 0.0F, 1.0F, D3DColor.Blue.ToArgb, charcol * charheight, charrow * charwidth)
            VertexData(6 * i + 7) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * i, vofe + charscr, 0.0F, 1.0F, D3DColor.Cyan.ToArgb, charcol * charheight, charrow * charwidth _
                + charwidth)
            VertexData(6 * i + 8) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * (i + 1), vofe, 0.0F, 1.0F, D3DColor.Blue.ToArgb, charcol * charheight + charheight, charrow * charwidth)
            VertexData(6 * i + 9) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * (i + 1), vofe + charscr, 0.0F, 1.0F, D3DColor.Cyan.ToArgb, charcol * charheight + charheight, charrow * charwidth + charwidth)
            VertexData(6 * i + 10) = VertexData(6 * i + 8)
            VertexData(6 * i + 11) = VertexData(6 * i + 7)
        Next

        'menu selection
        key(0) = 32
        ' LOAD is the second row, one glyph height below NEW, written from vertex 36 on.
        key(1) = Asc("L")
        key(2) = Asc("O")
        key(3) = Asc("A")
        key(4) = Asc("D")
        key(5) = 32
        key(6) = 32
        key(7) = 32
        If Selexion = 1 Then
            key(0) = 64
        End If

        For i = 0 To 4
            charval = key(i)
            charrow = charval \ 16
            charcol = charval Mod 16
            VertexData(6 * i + 36) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * i, vofe + charscr, 0.0F, 1.0F, D3DColor.Blue.ToArgb, charcol * charheight, charrow * charwidth)
            VertexData(6 * i + 37) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * i, vofe + charscr + charscr, 0.0F, 1.0F, D3DColor.Cyan.ToArgb, charcol * charheight, charrow * charwidth _
                + charwidth)
            VertexData(6 * i + 38) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * (i + 1), vofe + charscr, 0.0F, 1.0F, D3DColor.Blue.ToArgb, charcol * charheight + charheight, charrow * charwidth)
            VertexData(6 * i + 39) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * (i + 1), vofe + charscr + charscr, 0.0F, 1.0F, D3DColor.Cyan.ToArgb, charcol * charheight + charheight, charrow * charwidth + charwidth)
            VertexData(6 * i + 40) = VertexData(6 * i + 38)
            VertexData(6 * i + 41) = VertexData(6 * i + 37)
        Next
        key(0) = 32
        key(1) = Asc("O")
        key(2) = Asc("P")
        key(3) = Asc("T")
        key(4) = Asc("I")
        key(5) = Asc("O")
        key(6) = Asc("N")
        key(7) = Asc("S")
        If Selexion = 2 Then
            key(0) = 64
        End If

        ' OPTIONS is the only eight-letter line, so this loop covers all eight slots and writes 48
        ' vertices, 66 to 113.
        For i = 0 To 7
            charval = key(i)
            charrow = charval \ 16
            charcol = charval Mod 16
            ' Third row, two glyph heights below vofe.
            VertexData(6 * i + 66) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * i, vofe + charscr + charscr, 0.0F, 1.0F, D3DColor.Blue.ToArgb, charcol * charheight, charrow * charwidth)
            VertexData(6 * i + 67) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * i, vofe + charscr + charscr + charscr, 0.0F, 1.0F, D3DColor.Cyan.ToArgb, charcol * charheight, charrow * charwidth _
                + charwidth)
            VertexData(6 * i + 68) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * (i + 1), vofe + charscr + charscr, 0.0F, 1.0F, D3DColor.Blue.ToArgb, charcol * charheight + charheight, charrow * charwidth)
            VertexData(6 * i + 69) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * (i + 1), vofe + charscr + charscr + charscr, 0.0F, 1.0F, D3DColor.Cyan.ToArgb, charcol * charheight + charheight, charrow * charwidth + charwidth)
            VertexData(6 * i + 70) = VertexData(6 * i + 68)
            VertexData(6 * i + 71) = VertexData(6 * i + 67)

        Next

        ' Slots 5 to 7 still hold the tail of OPTIONS, but the loop below stops at slot 4, so they
        ' are not drawn.
        key(0) = 32
        key(1) = Asc("Q")
        key(2) = Asc("U")
        key(3) = Asc("I")
        key(4) = Asc("T")

        If Selexion = 3 Then
            key(0) = 64
        End If

        For i = 0 To 4
            charval = key(i)
            charrow = charval \ 16
            charcol = charval Mod 16
            ' QUIT is the fourth row, three glyph heights below vofe, using the last 30 vertices,
            ' 114 to 143.
            VertexData(6 * i + 114) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * i, vofe + charscr + charscr + charscr, 0.0F, 1.0F, D3DColor.Blue.ToArgb, charcol * charheight, charrow * charwidth)
            VertexData(6 * i + 115) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * i, vofe + charscr + charscr + charscr + charscr, 0.0F, 1.0F, D3DColor.Cyan.ToArgb, charcol * charheight, charrow * charwidth _
                + charwidth)
            VertexData(6 * i + 116) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * (i + 1), vofe + charscr + charscr + charscr, 0.0F, 1.0F, D3DColor.Blue.ToArgb, charcol * charheight + charheight, charrow * charwidth)
            VertexData(6 * i + 117) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * (i + 1), vofe + charscr + charscr + charscr + charscr, 0.0F, 1.0F, D3DColor.Cyan.ToArgb, charcol * charheight + charheight, charrow * charwidth + charwidth)
            VertexData(6 * i + 118) = VertexData(6 * i + 116)
            VertexData(6 * i + 119) = VertexData(6 * i + 115)

        Next

        vxbf.Unlock()
    End Sub

    '========================================
    '= SetCloseTitleGeometry - sets the close Title geometry
    '========================================
    Private Sub SetCloseTitleGeometry(ByVal vxbf As VertexBuffer, ByVal D9 As Device)
        Dim VertexData() As CustomVertex.TransformedColoredTextured
        Dim hofs As Integer
        Dim vofs As Integer
        Dim vofe As Integer
        Dim imgleft As Integer
        Dim imgrght As Integer
        Dim imgtop As Integer
        Dim imgbot As Integer
        Dim charval As Integer
        Dim color As Integer
        Dim i As Integer
        Dim j As Integer
        Dim charrow As Integer
        Dim charcol As Integer
        Dim charheight As Single
        Dim charwidth As Single
        Dim charscr As Single
        charscr = FRAMEDIVCONST
        charwidth = 1.0F / (8.0F)
        charheight = 1.0F / (16.0F)

        ' Only vertices 0 to 35 are written here: the shrinking title image and a single
        ' five-glyph menu line.
        VertexData = vxbf.Lock(0, 0)

        Dim key(4) As Integer


        ' Over the first 200 steps of CtrTwo the title collapses toward the centre. With Width
        ' 800, Height 600 and CtrTwo 100: hofs 200, vofs 75, vofe 225, imgrght 600. At CtrTwo 200,
        ' left and right meet at 400 and top and bottom meet at 150, so the quad has no area.
        If CtrTwo < 200 Then
            hofs = (CtrTwo * Me.Width) \ 400
            vofs = (CtrTwo * Me.Height) \ 800
            vofe = Me.Height \ 2 - vofs
            imgrght = Me.Width - hofs
        Else
            ' From 200 on, all four corners sit at the origin, so the title quad has no area and
            ' the text row is anchored to vofe = 0 at the top of the form.
            hofs = 0
            vofs = 0
            vofe = 0
            imgrght = 0
        End If
        VertexData(0) = New CustomVertex.TransformedColoredTextured((hofs), (vofs), 0.0F, 1.0F, D3DColor.White.ToArgb, 0.0#, 0.0#)
        VertexData(1) = New CustomVertex.TransformedColoredTextured((hofs), (vofe), 0.0F, 1.0F, D3DColor.White.ToArgb, 0.0#, 1.0#)
        VertexData(2) = New CustomVertex.TransformedColoredTextured((imgrght), (vofs), 0.0F, 1.0F, D3DColor.White.ToArgb, 1.0#, 0.0#)
        VertexData(3) = New CustomVertex.TransformedColoredTextured((imgrght), (vofe), 0.0F, 1.0F, D3DColor.White.ToArgb, 1.0#, 1.0#)
        VertexData(4) = VertexData(2)
        VertexData(5) = VertexData(1)

        ' Only the selected item is drawn, always into vertices 6 to 35 and always led by the
        ' marker code 64; its row lies 0, 1 or 2 glyph heights below vofe for Selexion 0, 1 or 2.
        If Selexion = 0 Then
            key(0) = 64
            key(1) = Asc("N")
            key(2) = Asc("E")
            key(3) = Asc("W")
            key(4) = 32
            For i = 0 To 4

                charval = key(i)
                charrow = charval \ 16
                charcol = charval Mod 16
                VertexData(6 * i + 6) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * i, vofe, 0.0F, 1.0F, D3DColor.Blue.ToArgb, charcol * charheight, charrow * charwidth)
                VertexData(6 * i + 7) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * i, vofe + charscr, 0.0F, 1.0F, D3DColor.Cyan.ToArgb, charcol * charheight, charrow * charwidth _
                    + charwidth)
                VertexData(6 * i + 8) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * (i + 1), vofe, 0.0F, 1.0F, D3DColor.Blue.ToArgb, charcol * charheight + charheight, charrow * charwidth)
                VertexData(6 * i + 9) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * (i + 1), vofe + charscr, 0.0F, 1.0F, D3DColor.Cyan.ToArgb, charcol * charheight + charheight, charrow * charwidth + charwidth)
                VertexData(6 * i + 10) = VertexData(6 * i + 8)
                VertexData(6 * i + 11) = VertexData(6 * i + 7)
            Next
        End If

        'menu selection
        If Selexion = 1 Then
            key(0) = 64
            key(1) = Asc("L")
            key(2) = Asc("O")
            key(3) = Asc("A")
            key(4) = Asc("D")
            For i = 0 To 4
                charval = key(i)
                charrow = charval \ 16
                charcol = charval Mod 16
                VertexData(6 * i + 6) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * i, vofe + charscr, 0.0F, 1.0F, D3DColor.Blue.ToArgb, charcol * charheight, charrow * charwidth)
                VertexData(6 * i + 7) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * i, vofe + charscr + charscr, 0.0F, 1.0F, D3DColor.Cyan.ToArgb, charcol * charheight, charrow * charwidth _
                    + charwidth)
                VertexData(6 * i + 8) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * (i + 1), vofe + charscr, 0.0F, 1.0F, D3DColor.Blue.ToArgb, charcol * charheight + charheight, charrow * charwidth)
                VertexData(6 * i + 9) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * (i + 1), vofe + charscr + charscr, 0.0F, 1.0F, D3DColor.Cyan.ToArgb, charcol * charheight + charheight, charrow * charwidth + charwidth)
                VertexData(6 * i + 10) = VertexData(6 * i + 8)
                VertexData(6 * i + 11) = VertexData(6 * i + 7)
            Next
        End If
        ' Selexion 2 draws QUIT here, on the third row. For any Selexion other than 0, 1 or 2,
        ' this call assigns no glyph vertices.
        If Selexion = 2 Then
            key(0) = 64
            key(1) = Asc("Q")
            key(2) = Asc("U")
            key(3) = Asc("I")
            key(4) = Asc("T")
            For i = 0 To 4
                charval = key(i)
                charrow = charval \ 16
                charcol = charval Mod 16
                VertexData(6 * i + 6) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * i, vofe + charscr + charscr, 0.0F, 1.0F, D3DColor.Blue.ToArgb, charcol * charheight, charrow * charwidth)
                VertexData(6 * i + 7) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * i, vofe + charscr + charscr + charscr, 0.0F, 1.0F, D3DColor.Cyan.ToArgb, charcol * charheight, charrow * charwidth _
                    + charwidth)
                VertexData(6 * i + 8) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * (i + 1), vofe + charscr + charscr, 0.0F, 1.0F, D3DColor.Blue.ToArgb, charcol * charheight + charheight, charrow * charwidth)
                VertexData(6 * i + 9) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + charscr * (i + 1), vofe + charscr + charscr + charscr, 0.0F, 1.0F, D3DColor.Cyan.ToArgb, charcol * charheight + charheight, charrow * charwidth + charwidth)
                VertexData(6 * i + 10) = VertexData(6 * i + 8)
                VertexData(6 * i + 11) = VertexData(6 * i + 7)
            Next

        End If

        vxbf.Unlock()

    End Sub

End Class
End Namespace
