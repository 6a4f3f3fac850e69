' Builds the vertices for two sprites: the helicopter with the line below it, placed in world
' units and driven by the tick counter CtrTwo, and the options screen, placed in screen pixels.
' Each method locks the whole buffer, writes fixed vertex slots and unlocks it. The caller's
' buffers must hold at least 12 and 204 vertices. Every quad is six vertices, two triangles that
' share the second and third corners, which fits a triangle-list draw.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports System.Math
Namespace Project3
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes two quads: the helicopter body in slots 0 to 5 and a 4-unit-wide line hanging below
    ''' it in slots 6 to 11. Every vertex colour is -1, which is opaque white.
    ''' </summary>
    Private Sub SetHelicopter(ByVal vxbf As VertexBuffer, ByVal D9 As Device)
        Dim vxdt() As CustomVertex.PositionColoredTextured

        vxdt = vxbf.Lock(0, 0)

        ' Picks one of six horizontal bands of the texture, each 1/6 tall, so the sprite steps
        ' through six frames as CtrTwo advances.
        Dim cycle As Integer = CtrTwo Mod 6, xs, ys, xsys As Single

        ' There are three phases. Below 480 the body flies right at 5 units per tick, so
        ' CtrTwo=100 gives xs=500. From 480 to 499 it hovers at 2400 while the line grows 20 units
        ' per tick, so CtrTwo=490 gives 200. From 500 on, the line stays at its full 400.
        If CtrTwo >= 480 And CtrTwo < 500 Then
            xs = 2400
            ys = -1200
            xsys = (CtrTwo - 480.0F) * 20
        ElseIf CtrTwo < 480 Then
            xs = 5.0F * CtrTwo
            ys = -1200
            xsys = 0
        ElseIf CtrTwo >= 500 Then
            xs = 2400
            ys = -1200
            xsys = 400
        End If

        Dim fctr As Integer

        ' From 980 to 1080 the body and line shift right together by 5 units per tick, reaching
        ' 500 at CtrTwo=1080.
        If CtrTwo < 980 Then
            fctr = 0
        ElseIf CtrTwo >= 980 And CtrTwo <= 1080 Then
            fctr = (CtrTwo - 980) * 5
        End If

        'Front
        vxdt(0) = New CustomVertex.PositionColoredTextured((xs + fctr), (ys), 0, -1, 0, 0.16666667F * cycle)
        ' The body quad is 414 by 131 units, and its texture v covers only the current frame band.
        vxdt(1) = New CustomVertex.PositionColoredTextured((xs + fctr), (ys + 131), 0, -1, 0, 0.16666667F * (cycle + 1))
        vxdt(2) = New CustomVertex.PositionColoredTextured((xs + 414 + fctr), (ys), 0, -1, 1, 0.16666667F * cycle)
        vxdt(3) = New CustomVertex.PositionColoredTextured((xs + 414 + fctr), (ys + 131), 0, -1, 1, 0.16666667F * (cycle + 1))
        '-----
        vxdt(4) = vxdt(2)
        ' These slots repeat corners 2 and 1 to close the second triangle of the quad.
        vxdt(5) = vxdt(1)
        '-----

        'Tail
        vxdt(6) = New CustomVertex.PositionColoredTextured((2600 + fctr), (-1100), 0, -1, 0, 0)
        ' The line's v runs from 0 to xsys/400. The texture is revealed in step with the length,
        ' not stretched, so at xsys=200 only the top half is shown.
        vxdt(7) = New CustomVertex.PositionColoredTextured((2600 + fctr), (-1100 + xsys), 0, -1, 0, xsys / 400)
        vxdt(8) = New CustomVertex.PositionColoredTextured((2604 + fctr), (-1100), 0, -1, 1, 0)
        vxdt(9) = New CustomVertex.PositionColoredTextured((2604 + fctr), (-1100 + xsys), 0, -1, 1, xsys / 400)
        '-----
        vxdt(10) = vxdt(8)
        vxdt(11) = vxdt(7)
        '-----

        vxbf.Unlock()
    End Sub
    ''' <summary>
    ''' Lays out the options screen in screen pixels with rhw set to 1. It draws a background over
    ''' the top half of the form, then three text rows stacked one glyph height apart. The first two
    ''' rows each have a volume bar.
    ''' </summary>
    Private Sub SetOptionsGeometry(ByVal vxbf As VertexBuffer, ByVal D9 As Device)
        Dim vxdt() As CustomVertex.TransformedColoredTextured = vxbf.Lock(0, 0)

        ' texDx is the vertical step of the glyph texture (1/8, eight rows) and texHal the
        ' horizontal step (1/16, sixteen columns). texDy is both the glyph size in pixels and the
        ' row spacing.
        Dim i, j, k, xStart, yStart, jj As Integer, texDy = FRAMEDIVCONST, texDx As Single = 1.0F / 8.0F, _
        texHal As Single = 1.0F / 16.0F
        Dim width = Me.Width
        ' Integer division gives half the form height, where the background ends and the text
        ' starts.
        Dim height = (Me.Height) \ 2

        'TEXTURE
        vxdt(0) = New CustomVertex.TransformedColoredTextured(0, 0, 0, 1, -1, 0, 0)
        vxdt(1) = New CustomVertex.TransformedColoredTextured(0, height, 0, 1, -1, 0, 1)
        vxdt(2) = New CustomVertex.TransformedColoredTextured(width, 0, 0, 1, -1, 1, 0)
        vxdt(3) = New CustomVertex.TransformedColoredTextured(width, height, 0, 1, -1, 1, 1)
        '-----------------
        vxdt(4) = vxdt(2)
        vxdt(5) = vxdt(1)
        '-----------------

        '"SFX VOLUME" PIECE
        Dim common() As Integer = {32, 83, 70, 88, 32, 86, 79, 76, 85, 77, 69}

        ' Selexion marks the selected row by swapping that row's leading code from 32 to 64.
        If Selexion = 0 Then
            common(0) = 64
        End If

        ' Each code picks a glyph cell: row k\16, column k Mod 16. For example, 83 gives row 5 and
        ' column 3, so u runs from 3/16 to 4/16 and v from 5/8 to 6/8.
        For jj = 0 To 10
            k = common(jj)
            j = k \ 16
            i = k Mod 16

            ' The top corners get &HFFFF00FF and the bottom corners white, so each glyph is tinted
            ' with a vertical gradient.
            vxdt(6 * jj + 6) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + texDy * jj, height, 0, 1, &HFFFF00FF, texHal * i, texDx * j)
            vxdt(6 * jj + 7) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + texDy * jj, height + texDy, 0, 1, -1, texHal * i, texDx * j + texDx)
            '-----------------
            vxdt(6 * jj + 8) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + texDy * (jj + 1), height, 0, 1, &HFFFF00FF, texHal * i + texHal, texDx * j)
            vxdt(6 * jj + 9) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + texDy * (jj + 1), height + texDy, 0, 1, -1, texHal * i + texHal, texDx * j + texDx)
            '-----------------
            vxdt(6 * jj + 10) = vxdt(6 * jj + 8)
            vxdt(6 * jj + 11) = vxdt(6 * jj + 7)
            '-----------------

        Next jj

        '-----------------
        'BUT HEY, WHAT IS THIS?! ANOTHER PIECE?!?!??!

        vxdt(72) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + texDy * 14, height, 0, 1, -16760577, 0, 0)
        ' The bar starts 14 glyph widths in and is 2*Bbx.WaveVol pixels wide. It always maps the
        ' whole first glyph row across its width, and its top and bottom colours differ.
        vxdt(73) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + texDy * 14, height + texDy, 0, 1, -16744449, 0, 0.125F)
        vxdt(74) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + texDy * 14 + 2 * Bbx.WaveVol, height, 0, 1, -16760577, 1, 0)
        vxdt(75) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + texDy * 14 + 2 * Bbx.WaveVol, height + texDy, 0, 1, -16744449, 1, 0.125F)
        '-----------------
        vxdt(76) = vxdt(74)
        vxdt(77) = vxdt(73)

        '-----------------

        '"BGM VOLUME" PIECE

        common = New Integer() {32, 66, 71, 77, 32, 86, 79, 76, 85, 77, 69}

        If Selexion = 1 Then
            common(0) = 64
        End If

        For jj = 0 To 10
            k = common(jj)
            j = k \ 16
            i = k Mod 16

            ' This row is the same as the first, moved down one glyph height, and it uses slots 78
            ' to 143.
            vxdt(6 * jj + 78) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + texDy * jj, height + texDy, 0, 1, &HFFFF00FF, texHal * i, texDx * j)
            vxdt(6 * jj + 79) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + texDy * jj, height + texDy + texDy, 0, 1, -1, texHal * i, texDx * j + texDx)
            '-----------------
            vxdt(6 * jj + 80) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + texDy * (jj + 1), height + texDy, 0, 1, &HFFFF00FF, texHal * i + texHal, texDx * j)
            vxdt(6 * jj + 81) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + texDy * (jj + 1), height + texDy + texDy, 0, 1, -1, texHal * i + texHal, texDx * j + texDx)
            '-----------------
            vxdt(6 * jj + 82) = vxdt(6 * jj + 80)
            vxdt(6 * jj + 83) = vxdt(6 * jj + 79)
            '-----------------

        Next jj

        '-----------------

        '"BGM VOLUME" SECOND PIECE

        vxdt(144) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + texDy * 14, height + texDy, 0, 1, -16760577, 0, 0)
        ' This bar is drawn like the first, but its width follows Bbx.MusicVol and its bottom
        ' colour is different.
        vxdt(145) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + texDy * 14, height + texDy + texDy, 0, 1, -16711681, 0, 0.125F)
        vxdt(146) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + texDy * 14 + 2 * Bbx.MusicVol, height + texDy, 0, 1, -16760577, 1, 0)
        vxdt(147) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + texDy * 14 + 2 * Bbx.MusicVol, height + texDy + texDy, 0, 1, -16711681, 1, 0.125F)
        '-----------------
        vxdt(148) = vxdt(146)
        vxdt(149) = vxdt(145)
        '-----------------

        '"CONTROLS" PIECE

        common = New Integer() {32, 67, 79, 78, 84, 82, 79, 76, 83}

        If Selexion = 2 Then
            common(0) = 64
        End If

        ' The row has nine codes, so it uses slots 150 to 203, the highest slot written.
        For jj = 0 To 8
            k = common(jj)
            j = k \ 16
            i = k Mod 16

            vxdt(6 * jj + 150) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + texDy * jj, height + texDy + texDy, 0, 1, &HFFFF00FF, texHal * i, texDx * j)
            vxdt(6 * jj + 151) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + texDy * jj, height + texDy + texDy + texDy, 0, 1, -1, texHal * i, texDx * j + texDx)
            '-----------------
            vxdt(6 * jj + 152) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + texDy * (jj + 1), height + texDy + texDy, 0, 1, &HFFFF00FF, texHal * i + texHal, texDx * j)
            vxdt(6 * jj + 153) = New CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + texDy * (jj + 1), height + texDy + texDy + texDy, 0, 1, -1, texHal * i + texHal, texDx * j + texDx)
            '-----------------
            vxdt(6 * jj + 154) = vxdt(6 * jj + 152)
            vxdt(6 * jj + 155) = vxdt(6 * jj + 151)
            '-----------------

        Next jj

        ' The buffer has to be unlocked before the device can draw from it.
        vxbf.Unlock()
    End Sub
End Class
End Namespace
