' Builds the screen-space vertices for the key-binding menu and writes them straight into a locked
' Direct3D vertex buffer. The first quad is a backdrop over the top half of the form. Below it
' come fifteen text rows, with one 16-by-16-pixel quad per character. Each row's text joins a
' fixed label with the current key field. The row whose index equals Selexion starts with an "@"
' and every other row starts with a space, so a row has the same length whether selected or not.
' Glyphs come from a font atlas of 16 columns by 8 rows, found by splitting the character code. A
' running vertex index carries the write position from row to row, so the rows must be written in
' this order and the buffer must hold the backdrop plus six vertices per character.
Namespace Project3
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills vxbf from start to finish on each call, using the current key fields, Selexion and
    ''' ControlSet. Each quad takes six vertices, two triangles sharing the top-right and
    ''' bottom-left corners, which fits drawing the buffer as a triangle list.
    ''' </summary>
    Private Sub SetControlsGeometry(ByVal vxbf As Microsoft.DirectX.Direct3D.VertexBuffer, ByVal D9 As Microsoft.DirectX.Direct3D.Device)

        'Getting video memory lock
        Dim d As Array = vxbf.Lock(0, CType(0, Microsoft.DirectX.Direct3D.LockFlags))

        'i will keep my definitions in this area
        Dim l_TextureDimensionIncrementTextSpacing As Single
        ' Size of one glyph cell on screen, in pixels. It is both the horizontal step from one
        ' character to the next and the height of each text row.
        Dim l_TextureDimensionIncrementNoText As Single = 16
        ' Height of one glyph in texture coordinates. The atlas has 8 rows of glyphs, so each row
        ' spans 1/8 of v.
        Dim l_TextureDimensionIncrementText As Single = (1.0F / 8.0F)
        ' Width of one glyph in texture coordinates. The atlas has 16 columns, so each spans 1/16
        ' of u. Together with the 1/8 height this covers character codes 0 to 127, and any code of
        ' 128 or more gives a v of 1 or more, past the last atlas row.
        l_TextureDimensionIncrementTextSpacing = (1.0F / 16.0F)

        ' Opaque greys for ordinary rows. The darker one goes on the top corners of each glyph
        ' quad and the lighter one on the bottom corners, so every glyph shades vertically.
        Dim g_left_up_color As Integer = &HFF808080
        Dim g_left_bottom_color As Integer = &HFFC0C0C0
        ' Brighter top and bottom colours, used only for the row that matches Selexion and only
        ' while ControlSet is True.
        Dim g_left_up_color_menu As Integer = &HFFFFFFFF
        Dim g_left_bottom_color_menu As Integer = &HFFEEEEEE

        ' Top-left corner of the backdrop quad, at the form's origin.
        Dim baloon_x As Integer
        Dim baloon_y As Integer


        ' Colours for the top and bottom corners of the row being built. They are set again before
        ' each row.
        Dim color As Integer
        Dim color_bottom As Integer

        ' Besides indexing characters, counter is read after each loop to find how many vertices
        ' the row used.
        Dim counter As Integer


        ' Bottom-right corner of the backdrop quad.
        Dim baloon_x2 As Integer
        Dim baloon_y2 As Integer

        ' Text of the row being built. Its length decides how many quads, and so how many
        ' vertices, the row takes.
        Dim mystr As String

        Dim charCode As Integer

        ' Atlas row and column of the current character.
        Dim vaix, vaiy As Integer

        ' Index of the next free slot in vrtxs. Each row from row 1 on starts writing here and
        ' moves it forward by six per character.
        Dim vtxbndx As Integer

        baloon_x = 0
        baloon_y = 0


        ' The backdrop spans the full form width and the top half of its height. Integer division
        ' truncates, so a height of 601 gives 300. baloon_y2 is also the top edge of the first
        ' text row, so the text starts right under the backdrop.
        baloon_x2 = Me.Width
        baloon_y2 = Me.Height \ 2


        ' Viewing the locked array as TransformedColoredTextured means x and y are screen pixels
        ' with z 0 and rhw 1, so the vertices are drawn where they are placed, with no transform.
        Dim vrtxs As Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured()
        vrtxs = d


        ' Slots 0 to 5 are the backdrop: top-left, bottom-left, top-right, bottom-right. Texture
        ' coordinates run from 0 to 1, so the bound texture is stretched once across the whole
        ' area, with full-white vertex colour.
        vrtxs(0) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(baloon_x, baloon_y, 0.0F, 1.0F, &HFFFFFFFF, 0.0F, 0.0F)
        vrtxs(1) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(baloon_x, baloon_y2, 0.0F, 1.0F, &HFFFFFFFF, 0.0F, 1.0F)
        vrtxs(2) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(baloon_x2, baloon_y, 0.0F, 1.0F, &HFFFFFFFF, 1.0F, 0.0F)
        vrtxs(3) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(baloon_x2, baloon_y2, 0.0F, 1.0F, &HFFFFFFFF, 1.0F, 1.0F)
        ' Slots 4 and 5 repeat the top-right and bottom-left corners. This makes (0,1,2) and
        ' (3,4,5) the two triangles that together cover the rectangle.
        vrtxs(4) = vrtxs(2)
        vrtxs(5) = vrtxs(1)



        ' Colours go back to the default greys before every row, so a highlight from an earlier
        ' row never carries over.
        color = g_left_up_color
        color_bottom = g_left_bottom_color

        ' Row 0. Only the row whose index equals Selexion gets the "@" glyph in front. Both forms
        ' of the text have equal length, so moving the selection changes neither the vertex count
        ' nor any glyph position.
        If Selexion = 0 Then

            mystr = "@UP   -" & UpKey.ToString
            ' The highlight colours apply only when ControlSet is True. Otherwise the selected row
            ' keeps the greys and shows only the "@" marker.
            If ControlSet = True Then
                color = g_left_up_color_menu
                color_bottom = g_left_bottom_color_menu
            Else
                color = g_left_up_color
                color_bottom = g_left_bottom_color
            End If

        Else
            ' The unselected form swaps the "@" for a space, keeping the same number of
            ' characters.
            mystr = " UP   -" + UpKey.ToString
        End If


        ' One quad per character, laid left to right starting at REALFRAMEDIVCONST, 16 pixels
        ' apart. Row 0 writes from index 6, straight after the backdrop's six vertices, which is
        ' why its indices carry a fixed +6.
        For counter = 0 To (mystr.Length - 1)

            ' The character code picks the atlas cell: the code divided by 16 is the atlas row and
            ' the remainder is the column. For "A", code 65, this gives row 4 and column 1, so the
            ' cell's top-left texture corner is u = 1/16 = 0.0625, v = 4/8 = 0.5, and it spans to
            ' u 0.125, v 0.625.
            charCode = Convert.ToInt32(mystr.Chars(counter))
            vaix = charCode \ 16
            vaiy = charCode Mod 16


            ' Top-left corner: x from the character's position, y at the row's top edge, texture
            ' at the cell's top-left, top colour.
            vrtxs(6 * counter + 6) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2, 0.0F, 1.0F, color, vaiy / 16.0F, (vaix / 8.0F))
            ' Bottom-left corner: one glyph height lower on screen (16 pixels) and one cell lower
            ' in the atlas (1/8), with the bottom colour.
            vrtxs(6 * counter + 7) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F, (vaix / 8.0F) + l_TextureDimensionIncrementText)
            ' Top-right corner: uses the next character's x, so neighbouring glyphs touch with no
            ' gap, and moves one cell width (1/16) across in u.
            vrtxs(6 * counter + 8) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2, 0.0F, 1.0F, color, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F))
            ' Bottom-right corner: combines the right-hand x and u with the bottom y and v.
            vrtxs(6 * counter + 9) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F) + l_TextureDimensionIncrementText)

            ' Same triangle split as the backdrop: slots 4 and 5 of each six-vertex block copy the
            ' top-right and bottom-left corners.
            vrtxs(6 * counter + 10) = vrtxs(6 * counter + 8)
            vrtxs(6 * counter + 11) = vrtxs(6 * counter + 7)

        Next counter

        ' When a For loop runs to the end, counter is left at mystr.Length, so this is the first
        ' free index after row 0. If the key text is one character, the row has 8 characters and
        ' this gives 6 * 8 + 6 = 54.
        vtxbndx = 6 * counter + 6

        ' up
        color = g_left_up_color
        color_bottom = g_left_bottom_color


        ' Row 1 spans from 16 to 32 pixels below baloon_y2, right under row 0 with no gap.
        If Selexion = 1 Then

            ' Every label from this row through row 8 is seven characters before the key text.
            ' Spaces pad the short words so the dashes form one column on screen.
            mystr = "@DOWN -" & DownKey.ToString
            If ControlSet = True Then
                color = g_left_up_color_menu
                color_bottom = g_left_bottom_color_menu
            Else
                color = g_left_up_color
                color_bottom = g_left_bottom_color
            End If


        Else
            mystr = " DOWN -" + DownKey.ToString
        End If


        ' Same per-character build as row 0, but indexed from vtxbndx instead of a fixed base of
        ' 6.
        For counter = 0 To (mystr.Length - 1)

            charCode = Convert.ToInt32(mystr.Chars(counter))
            vaix = charCode \ 16
            vaiy = charCode Mod 16
            ' The 16-pixel offset is written here as two added cell heights; later rows state the
            ' same offset as a multiple of one cell height.
            vrtxs(vtxbndx + 6 * counter) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + l_TextureDimensionIncrementNoText + l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F, (vaix / 8.0F) + l_TextureDimensionIncrementText)
            vrtxs(vtxbndx + 6 * counter + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + l_TextureDimensionIncrementNoText + l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F) + l_TextureDimensionIncrementText)

            vrtxs(vtxbndx + 6 * counter + 4) = vrtxs(vtxbndx + 6 * counter + 2)
            vrtxs(vtxbndx + 6 * counter + 5) = vrtxs(vtxbndx + 6 * counter + 1)

        Next
        ' Moves past this row's vertices. Key texts can differ in length, so where each row starts
        ' depends on every row before it.
        vtxbndx = vtxbndx + 6 * counter

        ' Down
        color = g_left_up_color
        color_bottom = g_left_bottom_color


        ' Row 2 sits in band 2 to 3, counted in 16-pixel cell heights below baloon_y2.
        If Selexion = 2 Then

            mystr = "@LEFT -" & LeftKey.ToString
            If ControlSet = True Then
                color = g_left_up_color_menu
                color_bottom = g_left_bottom_color_menu
            Else
                color = g_left_up_color
                color_bottom = g_left_bottom_color
            End If

        Else
            mystr = " LEFT -" + LeftKey.ToString
        End If

        For counter = 0 To (mystr.Length - 1)

            charCode = Convert.ToInt32(mystr.Chars(counter))
            vaix = charCode \ 16
            vaiy = charCode Mod 16
            ' The top edge is 2 cell heights below baloon_y2 and the bottom edge 3. Each later row
            ' adds one to both multipliers, so a row's top edge always equals the bottom edge of
            ' the row above.
            vrtxs(vtxbndx + 6 * counter) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 2.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 3.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F, (vaix / 8.0F) + l_TextureDimensionIncrementText)
            vrtxs(vtxbndx + 6 * counter + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 2.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 3.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F) + l_TextureDimensionIncrementText)

            vrtxs(vtxbndx + 6 * counter + 4) = vrtxs(vtxbndx + 6 * counter + 2)
            vrtxs(vtxbndx + 6 * counter + 5) = vrtxs(vtxbndx + 6 * counter + 1)

        Next
        ' Moves past row 2's vertices to where row 3 starts.
        vtxbndx = vtxbndx + 6 * counter

        ' left
        color = g_left_up_color
        color_bottom = g_left_bottom_color


        ' Row 3, band 3 to 4.
        If Selexion = 3 Then

            ' "RIGHT" fills the padding exactly, so the dash follows it directly and the label
            ' still has seven characters.
            mystr = "@RIGHT-" & RightKey.ToString
            If ControlSet = True Then
                color = g_left_up_color_menu
                color_bottom = g_left_bottom_color_menu
            Else
                color = g_left_up_color
                color_bottom = g_left_bottom_color
            End If

        Else
            mystr = " RIGHT-" + RightKey.ToString
        End If

        For counter = 0 To (mystr.Length - 1)

            charCode = Convert.ToInt32(mystr.Chars(counter))
            vaix = charCode \ 16
            vaiy = charCode Mod 16
            ' The multipliers 3 and 4 follow on from row 2's 2 and 3.
            vrtxs(vtxbndx + 6 * counter) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 3.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 4.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F, (vaix / 8.0F) + l_TextureDimensionIncrementText)
            vrtxs(vtxbndx + 6 * counter + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 3.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 4.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F) + l_TextureDimensionIncrementText)

            vrtxs(vtxbndx + 6 * counter + 4) = vrtxs(vtxbndx + 6 * counter + 2)
            vrtxs(vtxbndx + 6 * counter + 5) = vrtxs(vtxbndx + 6 * counter + 1)

        Next
        vtxbndx = vtxbndx + 6 * counter

        color = g_left_up_color
        color_bottom = g_left_bottom_color


        ' Row 4, band 4 to 5.
        If Selexion = 4 Then

            mystr = "@JUMP -" & JumpKey.ToString
            If ControlSet = True Then
                color = g_left_up_color_menu
                color_bottom = g_left_bottom_color_menu
            Else
                color = g_left_up_color
                color_bottom = g_left_bottom_color
            End If

        Else
            mystr = " JUMP -" + JumpKey.ToString
        End If

        For counter = 0 To (mystr.Length - 1)

            charCode = Convert.ToInt32(mystr.Chars(counter))
            vaix = charCode \ 16
            vaiy = charCode Mod 16
            ' The multipliers 4 and 5 place this row right under row 3.
            vrtxs(vtxbndx + 6 * counter) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 4.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 5.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F, (vaix / 8.0F) + l_TextureDimensionIncrementText)
            vrtxs(vtxbndx + 6 * counter + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 4.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 5.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F) + l_TextureDimensionIncrementText)

            vrtxs(vtxbndx + 6 * counter + 4) = vrtxs(vtxbndx + 6 * counter + 2)
            vrtxs(vtxbndx + 6 * counter + 5) = vrtxs(vtxbndx + 6 * counter + 1)

        Next
        vtxbndx = vtxbndx + 6 * counter



        color = g_left_up_color
        color_bottom = g_left_bottom_color


        ' Row 5, band 5 to 6.
        If Selexion = 5 Then

            mystr = "@FIRE -" & FireKey.ToString
            If ControlSet = True Then
                color = g_left_up_color_menu
                color_bottom = g_left_bottom_color_menu
            Else
                color = g_left_up_color
                color_bottom = g_left_bottom_color
            End If

        Else
            mystr = " FIRE -" + FireKey.ToString
        End If

        For counter = 0 To (mystr.Length - 1)

            charCode = Convert.ToInt32(mystr.Chars(counter))
            vaix = charCode \ 16
            vaiy = charCode Mod 16
            ' The multipliers 5 and 6 place this row right under row 4.
            vrtxs(vtxbndx + 6 * counter) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 5.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 6.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F, (vaix / 8.0F) + l_TextureDimensionIncrementText)
            vrtxs(vtxbndx + 6 * counter + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 5.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 6.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F) + l_TextureDimensionIncrementText)

            vrtxs(vtxbndx + 6 * counter + 4) = vrtxs(vtxbndx + 6 * counter + 2)
            vrtxs(vtxbndx + 6 * counter + 5) = vrtxs(vtxbndx + 6 * counter + 1)

        Next
        vtxbndx = vtxbndx + 6 * counter

        color = g_left_up_color
        color_bottom = g_left_bottom_color


        ' Row 6, band 6 to 7.
        If Selexion = 6 Then

            mystr = "@RUN  -" & RunKey.ToString
            If ControlSet = True Then
                color = g_left_up_color_menu
                color_bottom = g_left_bottom_color_menu
            Else
                color = g_left_up_color
                color_bottom = g_left_bottom_color
            End If

        Else
            ' Two spaces after "RUN" keep the dash in the same column as on the other
            ' seven-character labels.
            mystr = " RUN  -" + RunKey.ToString
        End If

        For counter = 0 To (mystr.Length - 1)

            charCode = Convert.ToInt32(mystr.Chars(counter))
            vaix = charCode \ 16
            vaiy = charCode Mod 16
            vrtxs(vtxbndx + 6 * counter) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 6.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 7.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F, (vaix / 8.0F) + l_TextureDimensionIncrementText)
            vrtxs(vtxbndx + 6 * counter + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 6.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 7.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F) + l_TextureDimensionIncrementText)

            vrtxs(vtxbndx + 6 * counter + 4) = vrtxs(vtxbndx + 6 * counter + 2)
            vrtxs(vtxbndx + 6 * counter + 5) = vrtxs(vtxbndx + 6 * counter + 1)

        Next
        vtxbndx = vtxbndx + 6 * counter


        color = g_left_up_color
        color_bottom = g_left_bottom_color


        ' Row 7, band 7 to 8.
        If Selexion = 7 Then

            mystr = "@MENU -" & MenuKey.ToString
            If ControlSet = True Then
                color = g_left_up_color_menu
                color_bottom = g_left_bottom_color_menu
            Else
                color = g_left_up_color
                color_bottom = g_left_bottom_color
            End If

        Else
            mystr = " MENU -" + MenuKey.ToString
        End If

        For counter = 0 To (mystr.Length - 1)

            charCode = Convert.ToInt32(mystr.Chars(counter))
            vaix = charCode \ 16
            vaiy = charCode Mod 16
            ' The multipliers 7 and 8 place this row right under row 6.
            vrtxs(vtxbndx + 6 * counter) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 7.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 8.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F, (vaix / 8.0F) + l_TextureDimensionIncrementText)
            vrtxs(vtxbndx + 6 * counter + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 7.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 8.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F) + l_TextureDimensionIncrementText)

            vrtxs(vtxbndx + 6 * counter + 4) = vrtxs(vtxbndx + 6 * counter + 2)
            vrtxs(vtxbndx + 6 * counter + 5) = vrtxs(vtxbndx + 6 * counter + 1)

        Next
        vtxbndx = vtxbndx + 6 * counter


        color = g_left_up_color
        color_bottom = g_left_bottom_color


        ' Row 8, band 8 to 9.
        If Selexion = 8 Then

            ' Here + joins two strings, which gives the same result as the & used in the earlier
            ' rows.
            mystr = "@USE  -" + UseDoorKey.ToString
            If ControlSet = True Then
                color = g_left_up_color_menu
                color_bottom = g_left_bottom_color_menu
            Else
                color = g_left_up_color
                color_bottom = g_left_bottom_color
            End If

        Else
            mystr = " USE  -" + UseDoorKey.ToString
        End If

        For counter = 0 To (mystr.Length - 1)

            charCode = Convert.ToInt32(mystr.Chars(counter))
            vaix = charCode \ 16
            vaiy = charCode Mod 16
            vrtxs(vtxbndx + 6 * counter) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 8.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 9.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F, (vaix / 8.0F) + l_TextureDimensionIncrementText)
            vrtxs(vtxbndx + 6 * counter + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 8.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 9.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F) + l_TextureDimensionIncrementText)

            vrtxs(vtxbndx + 6 * counter + 4) = vrtxs(vtxbndx + 6 * counter + 2)
            vrtxs(vtxbndx + 6 * counter + 5) = vrtxs(vtxbndx + 6 * counter + 1)

        Next
        vtxbndx = vtxbndx + 6 * counter



        color = g_left_up_color
        color_bottom = g_left_bottom_color


        ' Row 9, the first of four longer labels.
        If Selexion = 9 Then

            ' The wheel labels are nineteen characters, padded so the colon sits in the same
            ' column in all four. At 16 pixels a glyph, the label alone is 304 pixels wide before
            ' the key text.
            mystr = "@WEAPON WHEEL UP  :" + WeaponNextKey.ToString
            If ControlSet = True Then
                color = g_left_up_color_menu
                color_bottom = g_left_bottom_color_menu
            Else
                color = g_left_up_color
                color_bottom = g_left_bottom_color
            End If

        Else
            mystr = " WEAPON WHEEL UP  :" + WeaponNextKey.ToString
        End If

        For counter = 0 To (mystr.Length - 1)

            charCode = Convert.ToInt32(mystr.Chars(counter))
            vaix = charCode \ 16
            vaiy = charCode Mod 16
            vrtxs(vtxbndx + 6 * counter) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 9.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F, (vaix / 8.0F))
            ' This row's bottom edge uses ICECLOSENESS as its multiplier instead of a literal. Row
            ' 10 uses the same name for its top edge, so the two rows meet whatever that value is.
            vrtxs(vtxbndx + 6 * counter + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + ICECLOSENESS * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F, (vaix / 8.0F) + l_TextureDimensionIncrementText)
            vrtxs(vtxbndx + 6 * counter + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 9.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + ICECLOSENESS * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F) + l_TextureDimensionIncrementText)

            vrtxs(vtxbndx + 6 * counter + 4) = vrtxs(vtxbndx + 6 * counter + 2)
            vrtxs(vtxbndx + 6 * counter + 5) = vrtxs(vtxbndx + 6 * counter + 1)

        Next
        vtxbndx = vtxbndx + 6 * counter

        color = g_left_up_color
        color_bottom = g_left_bottom_color


        ' Row 10.
        If Selexion = 10 Then

            mystr = "@WEAPON WHEEL DOWN:" + WeaponPrevKey.ToString
            If ControlSet = True Then
                color = g_left_up_color_menu
                color_bottom = g_left_bottom_color_menu
            Else
                color = g_left_up_color
                color_bottom = g_left_bottom_color
            End If

        Else
            mystr = " WEAPON WHEEL DOWN:" + WeaponPrevKey.ToString
        End If

        For counter = 0 To (mystr.Length - 1)

            charCode = Convert.ToInt32(mystr.Chars(counter))
            vaix = charCode \ 16
            vaiy = charCode Mod 16
            ' The top edge shares ICECLOSENESS with row 9's bottom edge. The bottom edge at 11
            ' lines up with row 11's top edge.
            vrtxs(vtxbndx + 6 * counter) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + ICECLOSENESS * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 11.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F, (vaix / 8.0F) + l_TextureDimensionIncrementText)
            vrtxs(vtxbndx + 6 * counter + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + ICECLOSENESS * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 11.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F) + l_TextureDimensionIncrementText)

            vrtxs(vtxbndx + 6 * counter + 4) = vrtxs(vtxbndx + 6 * counter + 2)
            vrtxs(vtxbndx + 6 * counter + 5) = vrtxs(vtxbndx + 6 * counter + 1)

        Next
        vtxbndx = vtxbndx + 6 * counter


        color = g_left_up_color
        color_bottom = g_left_bottom_color


        ' Row 11, band 11 to 12.
        If Selexion = 11 Then

            mystr = "@BULLET WHEEL UP  :" + BulletNextKey.ToString
            If ControlSet = True Then
                color = g_left_up_color_menu
                color_bottom = g_left_bottom_color_menu
            Else
                color = g_left_up_color
                color_bottom = g_left_bottom_color
            End If

        Else
            mystr = " BULLET WHEEL UP  :" + BulletNextKey.ToString
        End If

        For counter = 0 To (mystr.Length - 1)

            charCode = Convert.ToInt32(mystr.Chars(counter))
            vaix = charCode \ 16
            vaiy = charCode Mod 16
            ' The multipliers 11 and 12 follow on from row 10's bottom edge.
            vrtxs(vtxbndx + 6 * counter) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 11.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 12.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F, (vaix / 8.0F) + l_TextureDimensionIncrementText)
            vrtxs(vtxbndx + 6 * counter + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 11.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 12.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F) + l_TextureDimensionIncrementText)

            vrtxs(vtxbndx + 6 * counter + 4) = vrtxs(vtxbndx + 6 * counter + 2)
            vrtxs(vtxbndx + 6 * counter + 5) = vrtxs(vtxbndx + 6 * counter + 1)

        Next
        vtxbndx = vtxbndx + 6 * counter

        color = g_left_up_color
        color_bottom = g_left_bottom_color


        ' Row 12, band 12 to 13, the last row that shows a key.
        If Selexion = 12 Then

            mystr = "@BULLET WHEEL DOWN:" + BulletPrevKey.ToString
            If ControlSet = True Then
                color = g_left_up_color_menu
                color_bottom = g_left_bottom_color_menu
            Else
                color = g_left_up_color
                color_bottom = g_left_bottom_color
            End If

        Else
            mystr = " BULLET WHEEL DOWN:" + BulletPrevKey.ToString
        End If

        For counter = 0 To (mystr.Length - 1)

            charCode = Convert.ToInt32(mystr.Chars(counter))
            vaix = charCode \ 16
            vaiy = charCode Mod 16
            ' The multipliers 12 and 13 place this row right under row 11.
            vrtxs(vtxbndx + 6 * counter) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 12.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 13.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F, (vaix / 8.0F) + l_TextureDimensionIncrementText)
            vrtxs(vtxbndx + 6 * counter + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 12.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 13.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F) + l_TextureDimensionIncrementText)

            vrtxs(vtxbndx + 6 * counter + 4) = vrtxs(vtxbndx + 6 * counter + 2)
            vrtxs(vtxbndx + 6 * counter + 5) = vrtxs(vtxbndx + 6 * counter + 1)

        Next
        vtxbndx = vtxbndx + 6 * counter


        color = g_left_up_color
        color_bottom = g_left_bottom_color


        ' Row 13, band 13 to 14.
        If Selexion = 13 Then

            ' This row has no key text, so its size never changes: 8 characters times 6 gives 48
            ' vertices.
            mystr = "@GO BACK"
            If ControlSet = True Then
                color = g_left_up_color_menu
                color_bottom = g_left_bottom_color_menu
            Else
                color = g_left_up_color
                color_bottom = g_left_bottom_color
            End If

        Else
            mystr = " GO BACK"
        End If

        For counter = 0 To (mystr.Length - 1)

            charCode = Convert.ToInt32(mystr.Chars(counter))
            vaix = charCode \ 16
            vaiy = charCode Mod 16
            vrtxs(vtxbndx + 6 * counter) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 13.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 14.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F, (vaix / 8.0F) + l_TextureDimensionIncrementText)
            vrtxs(vtxbndx + 6 * counter + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 13.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 14.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F) + l_TextureDimensionIncrementText)

            vrtxs(vtxbndx + 6 * counter + 4) = vrtxs(vtxbndx + 6 * counter + 2)
            vrtxs(vtxbndx + 6 * counter + 5) = vrtxs(vtxbndx + 6 * counter + 1)

        Next
        vtxbndx = vtxbndx + 6 * counter


        color = g_left_up_color
        color_bottom = g_left_bottom_color


        ' Row 14, the last row, band 14 to 15.
        If Selexion = 14 Then

            ' Fifteen characters with no key text, always 90 vertices.
            mystr = "@SET TO DEFAULT"
            If ControlSet = True Then
                color = g_left_up_color_menu
                color_bottom = g_left_bottom_color_menu
            Else
                color = g_left_up_color
                color_bottom = g_left_bottom_color
            End If

        Else
            mystr = " SET TO DEFAULT"
        End If

        For counter = 0 To (mystr.Length - 1)

            charCode = Convert.ToInt32(mystr.Chars(counter))
            vaix = charCode \ 16
            vaiy = charCode Mod 16
            ' The bottom edge at 15 cell heights puts the end of the text block 240 pixels below
            ' baloon_y2.
            vrtxs(vtxbndx + 6 * counter) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 14.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * counter, baloon_y2 + 15.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F, (vaix / 8.0F) + l_TextureDimensionIncrementText)
            vrtxs(vtxbndx + 6 * counter + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 14.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F))
            vrtxs(vtxbndx + 6 * counter + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.TransformedColoredTextured(REALFRAMEDIVCONST + l_TextureDimensionIncrementNoText * (counter + 1), baloon_y2 + 15.0! * l_TextureDimensionIncrementNoText, 0.0F, 1.0F, color_bottom, vaiy / 16.0F + l_TextureDimensionIncrementTextSpacing, (vaix / 8.0F) + l_TextureDimensionIncrementText)

            vrtxs(vtxbndx + 6 * counter + 4) = vrtxs(vtxbndx + 6 * counter + 2)
            vrtxs(vtxbndx + 6 * counter + 5) = vrtxs(vtxbndx + 6 * counter + 1)

        Next
        ' vtxbndx now holds the total number of vertices written: 6 for the backdrop plus 6 per
        ' character over all fifteen rows. The fixed label text adds up to 162 characters, so the
        ' total is 978 plus 6 for each character of the key texts, and vxbf must be at least that
        ' large.
        vtxbndx = vtxbndx + 6 * counter

        ' Ends the lock taken at the start, which must come after the last write to vrtxs.
        vxbf.Unlock()


    End Sub

End Class
End Namespace
