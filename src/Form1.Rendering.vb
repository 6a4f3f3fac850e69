' Draws one frame of the game scene with Direct3D. Render clears the target, draws a screen-space
' sky and backdrop, then the level chunks near the player through RenderAllStatics, then per-frame
' dynamic geometry, sprites, coins, filters, translucent volumes and a text overlay, and finally
' presents. Every vertex buffer is packed as consecutive sections with a fixed vertex count per
' object. Each draw binds its section by passing SetStreamSource a byte offset equal to the vertex
' size times the vertices of all earlier sections. The Set and Setup helpers refill their buffers
' just before the draws that read them, so that order must be kept.
Imports System.Runtime.InteropServices
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports Microsoft.VisualBasic

Namespace Project3
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws in a fixed order: sky first without depth writes, depth-tested world geometry next,
    ''' then sprites and translucent geometry, and the overlay last with depth writes off again.
    ''' </summary>
    Private Sub Render()
        ' Clears the colour to LightSkyBlue and depth to 1.0, the farthest value, so the first
        ' geometry on any pixel passes the depth test.
        D9.Clear(ClearFlags.Target Or ClearFlags.ZBuffer, Color.LightSkyBlue, 1.0F, 0)

        D9.BeginScene()
        ' Lighting and SetMatrices run inside the scene and before the first draw, so every draw
        ' below uses their state.
        Lighting()
        SetMatrices()

        'Draw sky
        D9.RenderState.ZBufferWriteEnable = False
        ' SetSky refills SkyBuffer every frame. With depth writes off, its two triangles colour
        ' the background but leave depth at 1.0, so all later geometry draws over them.
        SetSky(SkyBuffer, D9)
        D9.SetTexture(0, SkyTx)
        ' Transformed vertices are already in screen coordinates, so the matrices from SetMatrices
        ' do not move the sky.
        D9.VertexFormat = VertexFormats.Transformed Or VertexFormats.Diffuse Or VertexFormats.Texture1
        D9.SetStreamSource(0, SkyBuffer, 0)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 2)

        'Draw backdrop
        D9.RenderState.ZBufferWriteEnable = True
        ' Depth writes are on again from here, so the backdrop and everything after it occlude one
        ' another by depth.
        D9.SetTexture(0, BackTx)
        ' RenderAllStatics sets no vertex format of its own, so the static chunk buffers are drawn
        ' with this format.
        D9.VertexFormat = VertexFormats.Position Or VertexFormats.Normal Or VertexFormats.Texture1
        D9.SetStreamSource(0, Backgrd, 0)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 2)
        D9.SetTexture(0, Exdo)
        ' The second Backgrd quad starts six vertices in, after the first quad's two triangles,
        ' and uses the Exdo texture.
        D9.SetStreamSource(0, Backgrd, Marshal.SizeOf(Vertex) * 6)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 2)

        'Draw all static geometry
        D9.Material = Wallpaper
        ' RenderAllStatics switches to Luminous partway through and back to Wallpaper, so
        ' Wallpaper is still bound when it returns.
        RenderAllStatics()

        'Draw all dynamic geometry from our vertex buffer
        SetDynamicBufferData(DynaVxB, D9)
        'Draw mobile walls
        D9.SetTexture(0, Mov)
        ' SetDynamicBufferData has just refilled DynaVxB. In order it holds 30 vertices per mobile
        ' wall, 30 per conveyor, 6 per video screen, 96 per RTDs entry, 96 per Pneumos entry, then
        ' 6 for the shoulder cannon.
        D9.SetStreamSource(0, DynaVxB, 0)
        D9.VertexFormat = VertexFormats.Position Or VertexFormats.Normal Or VertexFormats.Texture1
        D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, Q.Mobilewalls.Count * 30))
        'Draw conveyors
        D9.SetTexture(0, Tx(10))
        ' Conveyors start after the mobile walls. For example, with 2 mobile walls they start at
        ' vertex 60, a byte offset of 60 times the Vertex size.
        D9.SetStreamSource(0, DynaVxB, Marshal.SizeOf(Vertex) * Q.Mobilewalls.Count * 30)
        D9.VertexFormat = VertexFormats.Position Or VertexFormats.Normal Or VertexFormats.Texture1
        D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, Q.Conveyors.Count * 30))
        'Draw video screens
        D9.SetTexture(0, Tx(14))
        ' Continuing the example, with 2 mobile walls and 3 conveyors the video screens start at
        ' vertex 60 + 90 = 150.
        D9.SetStreamSource(0, DynaVxB, Marshal.SizeOf(Vertex) * (Q.Mobilewalls.Count * 30 + Q.Conveyors.Count * 30))
        D9.VertexFormat = VertexFormats.Position Or VertexFormats.Normal Or VertexFormats.Texture1
        D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, Q.VideoscreenCount * 6))
        'Draw rotating tread drums
        D9.SetTexture(0, Tx(16))
        D9.SetStreamSource(0, DynaVxB, Marshal.SizeOf(Vertex) * (Q.Mobilewalls.Count * 30 + Q.Conveyors.Count * 30 + Q.VideoscreenCount * 6))
        D9.VertexFormat = VertexFormats.Position Or VertexFormats.Normal Or VertexFormats.Texture1
        D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, Q.RTDs.Count * 96))
        'Draw pneumotubes
        D9.SetTexture(0, Tx(18))
        D9.SetStreamSource(0, DynaVxB, Marshal.SizeOf(Vertex) * (Q.Mobilewalls.Count * 30 + Q.Conveyors.Count * 30 + Q.VideoscreenCount * 6 + Q.RTDs.Count * 96))
        D9.VertexFormat = VertexFormats.Position Or VertexFormats.Normal Or VertexFormats.Texture1
        D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, Q.Pneumos.Count * 96))
        ' The cannon's 6 vertices follow the Pneumos section and are drawn only when Upgrade.Width
        ' is positive.
        If Upgrade.Width > 0 Then 'Draw shoulder cannon
            D9.SetTexture(0, Tx(SHOULDER))
            D9.SetStreamSource(0, DynaVxB, Marshal.SizeOf(Vertex) * (Q.Mobilewalls.Count * 30 + Q.Conveyors.Count * 30 + Q.VideoscreenCount * 6 + Q.RTDs.Count * 96 + Q.Pneumos.Count * 96))
            D9.VertexFormat = VertexFormats.Position Or VertexFormats.Normal Or VertexFormats.Texture1
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, 6))
        End If

        'Draw sprites (monsters, Bitmech, coins, typemonster, gates, effector orbs)
        SetupBillboard(Billboard, D9)
        D9.Material = Luminous
        D9.SetStreamSource(0, Billboard, 0)
        ' Sprites use Luminous and vertices that carry a diffuse colour but no normal.
        D9.VertexFormat = VertexFormats.Position Or VertexFormats.Diffuse Or VertexFormats.Texture1
        Dim I, J, CurTx, Mi As Integer
        CurTx = 0
        I = 0
        I += 1
        For Each Mo As IMonster In Q.Monsters
            ' Bitmech is indexed by monster ID. It is rebound only when the ID differs from the
            ' previous monster's, so runs of equal IDs share one SetTexture call.
            If CurTx <> Mo.ID Then
                CurTx = Mo.ID
                D9.SetTexture(0, Bitmech(CurTx))
            End If
            D9.Transform.World = Mx(I)
            D9.DrawPrimitives(PrimitiveType.TriangleStrip, I << 2, 2)
            I += 1
        Next
        I = 0
        ' The player is drawn only while TemporarilyInvulnerable is even, zero included. An odd
        ' value skips the draw, so alternating odd and even values makes the sprite blink.
        If (Player.TemporarilyInvulnerable Mod 2 = 0) Then
            D9.SetTexture(0, Bitmech(0))
            D9.Transform.World = Mx(I)
            D9.DrawPrimitives(PrimitiveType.TriangleStrip, I << 2, 2)
        End If
        ' Resets the world matrix so the last sprite's matrix does not carry over to coins,
        ' filters and translucent geometry.
        D9.Transform.World = Matrix.Identity

        If Q.Coins.Count > 0 Then
            SetCoinSprites(Spots, PsB, D9)
            D9.VertexFormat = VertexFormats.Position Or VertexFormats.Diffuse Or VertexFormats.Texture1
            ' Selects the coin frame. Tick And &H3F keeps 0–63, and >> 3 maps that to 0–7, so each
            ' of eight PsTx frames lasts 8 ticks. For example, Tick 77 gives 13, which gives frame
            ' 1.
            D9.SetTexture(0, PsTx((Tick And &H3F) >> 3))
            D9.SetStreamSource(0, PsB, 0)
            For I = 0 To Q.Coins.Count - 1
                D9.DrawPrimitives(PrimitiveType.TriangleStrip, I << 2, 2)
            Next I
        End If

        'Draw filters
        D9.SetTexture(0, Fltr)
        ' Each element of MM draws its own subsets while Fltr is bound and the world matrix is
        ' identity.
        For I = 0 To MM.GetUpperBound(0)
            MM(I).DrawAllSubsetsXF(D9, False, False)
        Next

        'Draw X-lucent geometry (lavas, waters and glasses)
        D9.Transform.World = Matrix.Identity
        ' Translucent geometry has no texture, only vertex colour, and its material changes for
        ' each kind.
        D9.SetTexture(0, Nothing)
        D9.VertexFormat = VertexFormats.Position Or VertexFormats.Diffuse
        ' This is a bitwise Or of three integers. It is nonzero, and so True, when any list has
        ' items; otherwise the buffer is neither refilled nor drawn.
        If Q.Lavas.Count Or Q.Waters.Count Or Q.Glasses.Count Then
            SetXlucentBuffer(Xlucent, D9)
            D9.Material = LavaMtrl
            D9.SetStreamSource(0, Xlucent, 0)
            D9.DrawPrimitives(PrimitiveType.TriangleList, 0, GetPrimitiveCount(PrimitiveType.TriangleList, 36 * Q.Lavas.Count))
            D9.Material = WaterMtrl
            ' Xlucent holds 36 PCVertex vertices per lava, then per water, then per glass. Offsets
            ' use the PCVertex size, not the Vertex size. With 2 lavas, waters start at vertex 72.
            D9.SetStreamSource(0, Xlucent, Marshal.SizeOf(PCVertex) * 36 * Q.Lavas.Count)
            D9.DrawPrimitives(PrimitiveType.TriangleList, 0, GetPrimitiveCount(PrimitiveType.TriangleList, 36 * Q.Waters.Count))
            D9.Material = GlasMtrl
            ' Glasses follow both earlier sections. With 2 lavas and 1 water they start at vertex
            ' 108.
            D9.SetStreamSource(0, Xlucent, Marshal.SizeOf(PCVertex) * (36 * Q.Lavas.Count + 36 * Q.Waters.Count))
            D9.DrawPrimitives(PrimitiveType.TriangleList, 0, GetPrimitiveCount(PrimitiveType.TriangleList, 36 * Q.Glasses.Count))
        End If

        'Draw coinbursts, blockdust, ondemand typemonster, and notification text
        D9.RenderState.ZBufferWriteEnable = False
        D9.Material = Luminous
        ' With depth writes off, the overlay does not write depth. SetupFonts refills TextBfr with
        ' screen-space quads each frame.
        SetupFonts(Textspots, TextBfr, D9)
        D9.SetTexture(0, BlockFont)
        D9.VertexFormat = VertexFormats.Transformed Or VertexFormats.Diffuse Or VertexFormats.Texture1
        D9.SetStreamSource(0, TextBfr, 0)
        ' Each character cell is two triangles, so the count is CusLines times CHARACTERCOUNT
        ' times 2. For example, 2 lines of 10 cells give 40 triangles.
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, (CusLines * CHARACTERCOUNT) << 1)

        D9.EndScene()
        ' Present runs only after EndScene closes the scene begun above.
        D9.Present()
    End Sub

    ''' <summary>
    ''' Draws the static geometry of the chunks around the player one section at a time. For each
    ''' kind it binds one texture and loops over all chunks in the window. It relies on the caller's
    ''' vertex format and identity-free world state set before the call.
    ''' </summary>
    Private Sub RenderAllStatics()
        Dim L, H, I As Integer
        ' Integer division gives the player's chunk index; for example, X = 2500 gives 2.
        L = CInt(Player.Loc.X) \ 1000
        If L = 0 Then H = 0 Else H = L - 1
        ' The window is one chunk on each side, clamped. X = 2500 draws chunks 1 to 3 when KUSize
        ' is at least 4, and X = 500 draws 0 to 1. An index above KUSize leaves H greater than L,
        ' so every loop runs zero times.
        If L >= KUSize - 1 Then L = KUSize - 1 Else L += 1

        'Draw force beams
        D9.SetTexture(0, Tx(6))
        For I = H To L
            ' VxB(I) holds chunk I's sections in this order: FIELDVERTEXCOUNT field vertices, then
            ' 24 per platform, 30 per wall, jump and ice, 6 per backdrop, 12 per trap platform, 30
            ' per sloped wall, 36 per column, 30 per extra wall, BULBVTXCOUNT per bulb, 6 per
            ' ladder, 36 per rope, GROUNDVTXCOUNT per ground, and 24 per fore fence. This
            ' AftFenceCount section comes after those. Offsets are recomputed per chunk because
            ' counts differ.
            D9.SetStreamSource(0, VxB(I), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(I).PlatformCount + 30 * KU(I).WallCount + 30 * KU(I).JumpCount + KU(I).IceCount * 30 + KU(I).BackdropCount * 6 + KU(I).TrapPlatformCount * 12 + KU(I).SlopedwallCount * 30 + KU(I).ColumnCount * 36 + KU(I).ExtrawallCount * 30 + KU(I).BulbCount * BULBVTXCOUNT + KU(I).LadderCount * 6 + KU(I).RopeCount * 36 + KU(I).GroundCount * GROUNDVTXCOUNT + KU(I).ForeFenceCount * 24))
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(I).AftFenceCount * 12))
        Next

        'Draw backdrops (the faces that floor tiles sit on)
        D9.SetTexture(0, Tx(5))
        For I = H To L
            ' Backdrops follow field, platform, wall, jump and ice sections. One platform and two
            ' walls with no jumps or ice put them at FIELDVERTEXCOUNT + 24 + 60.
            D9.SetStreamSource(0, VxB(I), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(I).PlatformCount + 30 * KU(I).WallCount + 30 * KU(I).JumpCount + KU(I).IceCount * 30))
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(I).BackdropCount * 6))
        Next

        'Draw skybars
        D9.SetTexture(0, Tx(BULBVTXCOUNT))
        For I = H To L
            ' Draws BackcrateCount times 30 vertices, from the section that follows the crates.
            D9.SetStreamSource(0, VxB(I), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(I).PlatformCount + 30 * KU(I).WallCount + 30 * KU(I).JumpCount + KU(I).IceCount * 30 + KU(I).BackdropCount * 6 + KU(I).TrapPlatformCount * 12 + KU(I).SlopedwallCount * 30 + KU(I).ColumnCount * 36 + KU(I).ExtrawallCount * 30 + KU(I).BulbCount * BULBVTXCOUNT + KU(I).LadderCount * 6 + KU(I).RopeCount * 36 + KU(I).GroundCount * GROUNDVTXCOUNT + KU(I).ForeFenceCount * 24 + KU(I).AftFenceCount * 12 + KU(I).FieldFenceCount * 12 + KU(I).CrateCount * 30))
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(I).BackcrateCount * 30))
        Next

        'Draw field (a solid circle which is drawn over the backdrops to hide the six floor tiles' corners)
        D9.SetTexture(0, Tx(1))
        For I = H To L
            ' This draws the section right after the field vertices, 24 per platform.
            D9.SetStreamSource(0, VxB(I), Marshal.SizeOf(Vertex) * FIELDVERTEXCOUNT)
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(I).PlatformCount * 24))
        Next

        'Draw field fences
        D9.SetTexture(0, Tx(6))
        For I = H To L
            ' Draws the FieldFenceCount section, 12 vertices each, which follows the aft fences.
            D9.SetStreamSource(0, VxB(I), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(I).PlatformCount + 30 * KU(I).WallCount + 30 * KU(I).JumpCount + KU(I).IceCount * 30 + KU(I).BackdropCount * 6 + KU(I).TrapPlatformCount * 12 + KU(I).SlopedwallCount * 30 + KU(I).ColumnCount * 36 + KU(I).ExtrawallCount * 30 + KU(I).BulbCount * BULBVTXCOUNT + KU(I).LadderCount * 6 + KU(I).RopeCount * 36 + KU(I).GroundCount * GROUNDVTXCOUNT + KU(I).ForeFenceCount * 24 + KU(I).AftFenceCount * 12))
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(I).FieldFenceCount * 12))
        Next

        'Draw the reactor tower
        D9.SetTexture(0, Tx(BULBVTXCOUNT))
        For I = H To L
            ' Draws the CrateCount section, 30 vertices each, which follows the field fences.
            D9.SetStreamSource(0, VxB(I), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(I).PlatformCount + 30 * KU(I).WallCount + 30 * KU(I).JumpCount + KU(I).IceCount * 30 + KU(I).BackdropCount * 6 + KU(I).TrapPlatformCount * 12 + KU(I).SlopedwallCount * 30 + KU(I).ColumnCount * 36 + KU(I).ExtrawallCount * 30 + KU(I).BulbCount * BULBVTXCOUNT + KU(I).LadderCount * 6 + KU(I).RopeCount * 36 + KU(I).GroundCount * GROUNDVTXCOUNT + KU(I).ForeFenceCount * 24 + KU(I).AftFenceCount * 12 + KU(I).FieldFenceCount * 12))
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(I).CrateCount * 30))
        Next

        'Draw walls
        D9.SetTexture(0, Tx(2))
        For I = H To L
            ' Walls come directly after the platform section.
            D9.SetStreamSource(0, VxB(I), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(I).PlatformCount))
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(I).WallCount * 30))
        Next

        'Draw extra walls
        D9.SetTexture(0, Tx(9))
        For I = H To L
            ' Extra walls follow the column section.
            D9.SetStreamSource(0, VxB(I), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(I).PlatformCount + 30 * KU(I).WallCount + 30 * KU(I).JumpCount + KU(I).IceCount * 30 + KU(I).BackdropCount * 6 + KU(I).TrapPlatformCount * 12 + KU(I).SlopedwallCount * 30 + KU(I).ColumnCount * 36))
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(I).ExtrawallCount * 30))
        Next

        'Draw guardian beams
        D9.SetTexture(0, Tx(19))
        For I = H To L
            ' Draws the EyeBeamCount section, EYEBEAMVTXCOUNT vertices each, which follows the
            ' back crates.
            D9.SetStreamSource(0, VxB(I), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(I).PlatformCount + 30 * KU(I).WallCount + 30 * KU(I).JumpCount + KU(I).IceCount * 30 + KU(I).BackdropCount * 6 + KU(I).TrapPlatformCount * 12 + KU(I).SlopedwallCount * 30 + KU(I).ColumnCount * 36 + KU(I).ExtrawallCount * 30 + KU(I).BulbCount * BULBVTXCOUNT + KU(I).LadderCount * 6 + KU(I).RopeCount * 36 + KU(I).GroundCount * GROUNDVTXCOUNT + KU(I).ForeFenceCount * 24 + KU(I).AftFenceCount * 12 + KU(I).FieldFenceCount * 12 + KU(I).CrateCount * 30 + KU(I).BackcrateCount * 30))
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(I).EyeBeamCount * EYEBEAMVTXCOUNT))
        Next

        'Draw pyramids
        D9.SetTexture(0, Tx(20))
        For I = H To L
            ' Draws the CrossStayCount section, 30 vertices each, which follows the eye beams.
            D9.SetStreamSource(0, VxB(I), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(I).PlatformCount + 30 * KU(I).WallCount + 30 * KU(I).JumpCount + KU(I).IceCount * 30 + KU(I).BackdropCount * 6 + KU(I).TrapPlatformCount * 12 + KU(I).SlopedwallCount * 30 + KU(I).ColumnCount * 36 + KU(I).ExtrawallCount * 30 + KU(I).BulbCount * BULBVTXCOUNT + KU(I).LadderCount * 6 + KU(I).RopeCount * 36 + KU(I).GroundCount * GROUNDVTXCOUNT + KU(I).ForeFenceCount * 24 + KU(I).AftFenceCount * 12 + KU(I).FieldFenceCount * 12 + KU(I).CrateCount * 30 + KU(I).BackcrateCount * 30 + KU(I).EyeBeamCount * EYEBEAMVTXCOUNT))
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(I).CrossStayCount * 30))
        Next
        ' Jumps, ice and bulbs are drawn with Luminous instead of Wallpaper.
        D9.Material = Luminous
        D9.SetTexture(0, Tx(3))
        For I = H To L
            D9.SetStreamSource(0, VxB(I), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(I).PlatformCount + 30 * KU(I).WallCount))
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(I).JumpCount * 30))
        Next
        D9.SetTexture(0, Tx(4))
        For I = H To L
            D9.SetStreamSource(0, VxB(I), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(I).PlatformCount + 30 * KU(I).WallCount + 30 * KU(I).JumpCount))
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(I).IceCount * 30))
        Next
        ' Bulbs are drawn with no texture, from the section that follows the extra walls.
        D9.SetTexture(0, Nothing)
        For I = H To L
            D9.SetStreamSource(0, VxB(I), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(I).PlatformCount + 30 * KU(I).WallCount + 30 * KU(I).JumpCount + KU(I).IceCount * 30 + KU(I).BackdropCount * 6 + KU(I).TrapPlatformCount * 12 + KU(I).SlopedwallCount * 30 + KU(I).ColumnCount * 36 + KU(I).ExtrawallCount * 30))
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(I).BulbCount * BULBVTXCOUNT))
        Next
        ' Wallpaper is restored for the remaining sections and stays bound after return.
        D9.Material = Wallpaper
        D9.SetTexture(0, Tx(7))
        For I = H To L
            D9.SetStreamSource(0, VxB(I), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(I).PlatformCount + 30 * KU(I).WallCount + 30 * KU(I).JumpCount + KU(I).IceCount * 30 + KU(I).BackdropCount * 6 + KU(I).TrapPlatformCount * 12))
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(I).SlopedwallCount * 30))
        Next
        D9.SetTexture(0, Tx(8))
        For I = H To L
            D9.SetStreamSource(0, VxB(I), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(I).PlatformCount + 30 * KU(I).WallCount + 30 * KU(I).JumpCount + KU(I).IceCount * 30 + KU(I).BackdropCount * 6 + KU(I).TrapPlatformCount * 12 + KU(I).SlopedwallCount * 30))
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(I).ColumnCount * 36))
        Next
        D9.SetTexture(0, Tx(11))
        For I = H To L
            D9.SetStreamSource(0, VxB(I), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(I).PlatformCount + 30 * KU(I).WallCount + 30 * KU(I).JumpCount + KU(I).IceCount * 30 + KU(I).BackdropCount * 6 + KU(I).TrapPlatformCount * 12 + KU(I).SlopedwallCount * 30 + KU(I).ColumnCount * 36 + KU(I).ExtrawallCount * 30 + KU(I).BulbCount * BULBVTXCOUNT))
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(I).LadderCount * 6))
        Next
        D9.SetTexture(0, Tx(12))
        For I = H To L
            D9.SetStreamSource(0, VxB(I), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(I).PlatformCount + 30 * KU(I).WallCount + 30 * KU(I).JumpCount + KU(I).IceCount * 30 + KU(I).BackdropCount * 6 + KU(I).TrapPlatformCount * 12 + KU(I).SlopedwallCount * 30 + KU(I).ColumnCount * 36 + KU(I).ExtrawallCount * 30 + KU(I).BulbCount * BULBVTXCOUNT + KU(I).LadderCount * 6))
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(I).RopeCount * 36))
        Next
        D9.SetTexture(0, Tx(13))
        For I = H To L
            D9.SetStreamSource(0, VxB(I), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(I).PlatformCount + 30 * KU(I).WallCount + 30 * KU(I).JumpCount + KU(I).IceCount * 30 + KU(I).BackdropCount * 6 + KU(I).TrapPlatformCount * 12 + KU(I).SlopedwallCount * 30 + KU(I).ColumnCount * 36 + KU(I).ExtrawallCount * 30 + KU(I).BulbCount * BULBVTXCOUNT + KU(I).LadderCount * 6 + KU(I).RopeCount * 36))
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(I).GroundCount * GROUNDVTXCOUNT))
        Next
        D9.SetTexture(0, Tx(14))
        For I = H To L
            D9.SetStreamSource(0, VxB(I), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(I).PlatformCount + 30 * KU(I).WallCount + 30 * KU(I).JumpCount + KU(I).IceCount * 30 + KU(I).BackdropCount * 6 + KU(I).TrapPlatformCount * 12 + KU(I).SlopedwallCount * 30 + KU(I).ColumnCount * 36 + KU(I).ExtrawallCount * 30 + KU(I).BulbCount * BULBVTXCOUNT + KU(I).LadderCount * 6 + KU(I).RopeCount * 36 + KU(I).GroundCount * GROUNDVTXCOUNT))
            ' Plants use Tx(14). Statues and pictures below set no texture, so they draw with
            ' Tx(14) as well.
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(I).PlantCount * 6))
        Next
        For I = H To L
            D9.SetStreamSource(0, VxB(I), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(I).PlatformCount + 30 * KU(I).WallCount + 30 * KU(I).JumpCount + KU(I).IceCount * 30 + KU(I).BackdropCount * 6 + KU(I).TrapPlatformCount * 12 + KU(I).SlopedwallCount * 30 + KU(I).ColumnCount * 36 + KU(I).ExtrawallCount * 30 + KU(I).BulbCount * BULBVTXCOUNT + KU(I).LadderCount * 6 + KU(I).RopeCount * 36 + KU(I).GroundCount * GROUNDVTXCOUNT + KU(I).PlantCount * 6))
            ' Statues start after the plants, 6 vertices each, and pictures start after the
            ' statues.
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(I).StatueCount * 6))
        Next
        For I = H To L
            D9.SetStreamSource(0, VxB(I), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(I).PlatformCount + 30 * KU(I).WallCount + 30 * KU(I).JumpCount + KU(I).IceCount * 30 + KU(I).BackdropCount * 6 + KU(I).TrapPlatformCount * 12 + KU(I).SlopedwallCount * 30 + KU(I).ColumnCount * 36 + KU(I).ExtrawallCount * 30 + KU(I).BulbCount * BULBVTXCOUNT + KU(I).LadderCount * 6 + KU(I).RopeCount * 36 + KU(I).GroundCount * GROUNDVTXCOUNT + KU(I).PlantCount * 6 + KU(I).StatueCount * 6))
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(I).PictureCount * 6))
        Next
        D9.SetTexture(0, Tx(6))
        For I = H To L
            D9.SetStreamSource(0, VxB(I), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(I).PlatformCount + 30 * KU(I).WallCount + 30 * KU(I).JumpCount + KU(I).IceCount * 30 + KU(I).BackdropCount * 6))
            ' Trap platforms, 12 vertices each, start after the backdrop section.
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(I).TrapPlatformCount * 12))
        Next

        D9.SetTexture(0, Tx(6))
        For I = H To L
            D9.SetStreamSource(0, VxB(I), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(I).PlatformCount + 30 * KU(I).WallCount + 30 * KU(I).JumpCount + KU(I).IceCount * 30 + KU(I).BackdropCount * 6 + KU(I).TrapPlatformCount * 12 + KU(I).SlopedwallCount * 30 + KU(I).ColumnCount * 36 + KU(I).ExtrawallCount * 30 + KU(I).BulbCount * BULBVTXCOUNT + KU(I).LadderCount * 6 + KU(I).RopeCount * 36 + KU(I).GroundCount * GROUNDVTXCOUNT))
            ' Fore fences, 24 vertices each, start from the offset just past the ground section.
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(I).ForeFenceCount * 24))
        Next
    End Sub
End Class
End Namespace
