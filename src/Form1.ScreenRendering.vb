' Draws each screen state of the game with the Direct3D 9 device D9. Each Render method clears the
' back buffer, opens a scene, refills one or more vertex buffers through a helper, binds textures
' and vertex formats, draws, and presents. The 3D screens (game intro, death, level intro) share
' one order: sky with depth writes off, backdrop, level geometry, billboards, untextured lava and
' water, then screen-space text with depth writes off again. The menu screens draw pretransformed
' quads and font glyphs from one buffer at fixed vertex offsets, so the offsets and counts here
' must match the layout the helpers write. Device state such as ZBufferWriteEnable, Material and
' Transform.World carries over between calls and between these methods.
Imports System.Runtime.InteropServices
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3
Partial Public Class Form1 : Inherits System.Windows.Forms.Form




    ''' <summary>
    ''' Draws the intro scene. It shows sky, backdrop, platforms, walls and extra walls of the
    ''' segments around the player, the player billboard once a timer runs out, a helicopter, and a
    ''' text overlay.
    ''' </summary>
    Private Sub RenderGameIntro()
        Dim Min As Integer, Max As Integer, Element As Integer, J As Integer
        ' Each KU segment covers 1000 units of X, so Element is the segment holding the player,
        ' and the segments on either side are drawn too. For example, X = 2500 gives Element 2, so
        ' segments 1 to 3 are drawn. Element 0 gives Min 0, and Max is capped at KUSize - 1.
        Element = CInt(Player.Loc.X) \ 1000
        If Element = 0 Then Min = 0 Else Min = Element - 1
        If Element >= KUSize - 1 Then Max = KUSize - 1 Else Max = Element + 1

        ' Clears color and depth, with depth reset to 1.0, the far plane.
        D9.Clear(ClearFlags.Target Or ClearFlags.ZBuffer, Color.LightSkyBlue, 1.0, 0)
        D9.BeginScene()
        Lighting()
        SetMatrices()

        ' The sky is drawn without writing depth, so later world geometry at any distance still
        ' covers it.
        D9.RenderState.ZBufferWriteEnable = False
        SetSky(SkyBuffer, D9)
        D9.SetTexture(0, SkyTx)
        ' Transformed vertices are already in screen coordinates, so the matrices set just above
        ' do not move the sky quad.
        D9.VertexFormat = VertexFormats.Transformed Or VertexFormats.Texture1 Or VertexFormats.Diffuse
        D9.SetStreamSource(0, SkyBuffer, 0)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 2)

        ' Depth writes come back on so the world geometry sorts correctly against itself.
        D9.RenderState.ZBufferWriteEnable = True
        D9.SetTexture(0, BackTx)
        D9.VertexFormat = CustomVertex.PositionNormalTextured.Format
        D9.SetStreamSource(0, Backgrd, 0)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 2)

        D9.Material = Wallpaper
        D9.SetTexture(0, Tx(1))
        For J = Min To Max
            ' The offset is in bytes. Each VxB(J) holds the field vertices first, then 24 per
            ' platform, then 30 per wall, and so on, so the stream must skip the field to reach
            ' the platforms.
            D9.SetStreamSource(0, VxB(J), Marshal.SizeOf(Vertex) * FIELDVERTEXCOUNT) '' Sets platform offset
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(J).PlatformCount * 24))
        Next

        D9.SetTexture(0, Tx(2))
        For J = Min To Max
            ' Walls follow the platforms, so this skips the field plus 24 vertices per platform of
            ' the same segment.
            D9.SetStreamSource(0, VxB(J), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(J).PlatformCount))
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(J).WallCount * 30))
        Next

        D9.SetTexture(0, Tx(9))
        For J = Min To Max
            ' Extra walls come last in the segment buffer. The order before them is field,
            ' platforms (24), walls (30), jumps (30), ice (30), backdrops (6), trap platforms
            ' (12), sloped walls (30) and columns (36). For example, with 2 platforms, 3 walls and
            ' nothing else, the offset is FIELDVERTEXCOUNT + 48 + 90 vertices.
            D9.SetStreamSource(0, VxB(J), Marshal.SizeOf(Vertex) * (FIELDVERTEXCOUNT + 24 * KU(J).PlatformCount + 30 * KU(J).WallCount + 30 * KU(J).JumpCount + KU(J).IceCount * 30 + KU(J).BackdropCount * 6 + KU(J).TrapPlatformCount * 12 + KU(J).SlopedwallCount * 30 + KU(J).ColumnCount * 36))
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, KU(J).ExtrawallCount * 30))
        Next

        ' Each billboard is a 4-vertex triangle strip, so billboard N starts at vertex N << 2 and
        ' is placed by its own world matrix Mx(N). Slot 0 is used for the player.
        SetupBillboard(Billboard, D9)
        D9.Material = Luminous
        D9.SetStreamSource(0, Billboard, 0)
        D9.VertexFormat = VertexFormats.Texture1 Or VertexFormats.Position Or VertexFormats.Diffuse
        Dim N As Integer = 0

        ' The player billboard stays hidden until CtrTwo reaches EQUIPMAXTIMER.
        If CtrTwo >= EQUIPMAXTIMER Then
            D9.SetTexture(0, Bitmech(0))
            D9.Transform.World = Mx(N)
            D9.DrawPrimitives(PrimitiveType.TriangleStrip, N << 2, 2)
        End If
        ' Resets the world matrix so the helicopter's position-format vertices are not moved by
        ' the player's matrix.
        D9.Transform.World = Matrix.Identity

        ' ChopBuffer holds two 6-vertex quads of PCTVertex. The first is drawn with Chopper and
        ' the second, starting at vertex 6, with Tx(12).
        SetHelicopter(ChopBuffer, D9)
        D9.VertexFormat = VertexFormats.Texture1 Or VertexFormats.Position Or VertexFormats.Diffuse
        D9.SetTexture(0, Chopper)
        D9.SetStreamSource(0, ChopBuffer, 0)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 2)
        D9.VertexFormat = VertexFormats.Texture1 Or VertexFormats.Position Or VertexFormats.Diffuse
        D9.SetTexture(0, Tx(12))
        D9.SetStreamSource(0, ChopBuffer, Marshal.SizeOf(PCTVertex) * 6)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 2)

        D9.RenderState.ZBufferWriteEnable = False
        SetupFonts(Textspots, TextBfr, D9)
        D9.SetTexture(0, BlockFont)
        D9.VertexFormat = VertexFormats.Transformed Or VertexFormats.Texture1 Or VertexFormats.Diffuse
        D9.SetStreamSource(0, TextBfr, 0)
        ' Each character is a quad of two triangles, so the triangle count is the character total
        ' doubled. For example, 3 lines of 20 characters give 120 triangles.
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, (CusLines * CHARACTERCOUNT) << 1)

        D9.EndScene()
        D9.Present()
    End Sub

    ''' <summary>
    ''' Draws the title picture plus one of three text blocks picked by Selexion; any other value
    ''' shows the picture alone. The blocks sit back to back after the 6-vertex picture quad: 10
    ''' triangles (30 vertices) from 6 end at 36, and 10 more end at 66, where the 16-triangle block
    ''' starts.
    ''' </summary>
    Private Sub RenderCloseMS()
        D9.Clear(ClearFlags.Target Or ClearFlags.ZBuffer, Color.Black, 1.0, 0)
        D9.BeginScene()
        SetTitleGeometry(TitleBuffer, D9)
        D9.SetTexture(0, TitlePicture)
        D9.VertexFormat = VertexFormats.Transformed Or VertexFormats.Texture1 Or VertexFormats.Diffuse
        D9.SetStreamSource(0, TitleBuffer, 0)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 2)
        If Selexion = 0 Then
            D9.SetTexture(0, BlockFont)
            D9.SetStreamSource(0, TitleBuffer, Marshal.SizeOf(TCVertex) * 6)
            D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 10)

        ElseIf Selexion = 1 Then
            D9.SetTexture(0, BlockFont)
            D9.SetStreamSource(0, TitleBuffer, Marshal.SizeOf(TCVertex) * 36)
            D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 10)
        ElseIf Selexion = 2 Then
            D9.SetTexture(0, BlockFont)
            D9.SetStreamSource(0, TitleBuffer, Marshal.SizeOf(TCVertex) * 66)
            D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 16)
        End If
        D9.EndScene()
        D9.Present()
    End Sub

    ''' <summary>
    ''' The text block, 46 triangles or 23 glyph quads after the picture quad, shows only once
    ''' CtrTwo reaches 800.
    ''' </summary>
    Private Sub RenderMainScreen()
        D9.Clear(ClearFlags.Target Or ClearFlags.ZBuffer, Color.Black, 1.0, 0)
        D9.BeginScene()
        SetTitleGeometry(TitleBuffer, D9)
        D9.SetTexture(0, TitlePicture)
        D9.VertexFormat = VertexFormats.Transformed Or VertexFormats.Texture1 Or VertexFormats.Diffuse
        D9.SetStreamSource(0, TitleBuffer, 0)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 2)
        If CtrTwo >= 800 Then
            D9.SetTexture(0, BlockFont)
            D9.SetStreamSource(0, TitleBuffer, Marshal.SizeOf(TCVertex) * 6)
            D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 46)
        End If
        D9.EndScene()
        D9.Present()

    End Sub
    ''' <summary>
    ''' Draws the options screen: the picture quad, then 68 triangles (34 glyph quads) starting at
    ''' vertex 6 of OptionBuffer.
    ''' </summary>
    Private Sub RenderOptions()
        D9.Clear(ClearFlags.Target Or ClearFlags.ZBuffer, Color.BurlyWood, 1.0, 0)

        D9.BeginScene()
        SetOptionsGeometry(OptionBuffer, D9)
        D9.SetTexture(0, TitlePicture)
        D9.VertexFormat = VertexFormats.Transformed Or VertexFormats.Texture1 Or VertexFormats.Diffuse
        D9.SetStreamSource(0, OptionBuffer, 0)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 2)


        D9.SetTexture(0, BlockFont)
        D9.SetStreamSource(0, OptionBuffer, Marshal.SizeOf(TCVertex) * 6)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 68)
        D9.EndScene()
        D9.Present()
    End Sub

    ''' <summary>
    ''' Shares OptionBuffer with the options screen, so SetControlsGeometry must refill it before
    ''' drawing. The text covers 798 triangles from vertex 6.
    ''' </summary>
    Private Sub RenderControls()
        D9.Clear(ClearFlags.Target Or ClearFlags.ZBuffer, Color.BurlyWood, 1.0, 0)

        D9.BeginScene()
        SetControlsGeometry(OptionBuffer, D9)
        D9.SetTexture(0, TitlePicture)
        D9.VertexFormat = VertexFormats.Transformed Or VertexFormats.Texture1 Or VertexFormats.Diffuse
        D9.SetStreamSource(0, OptionBuffer, 0)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 2)


        D9.SetTexture(0, BlockFont)
        D9.SetStreamSource(0, OptionBuffer, Marshal.SizeOf(TCVertex) * 6)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 266 * 3)
        D9.EndScene()
        D9.Present()
    End Sub
    ''' <summary>
    ''' Draws only text: 96 triangles, or 48 glyph quads, from TextBfr as laid out by SetupFonts.
    ''' </summary>
    Private Sub RenderMainScreenTransition()
        D9.Clear(ClearFlags.Target Or ClearFlags.ZBuffer, Color.Black, 1.0, 0)
        D9.BeginScene()
        SetupFonts(Textspots, TextBfr, D9)
        D9.SetTexture(0, BlockFont)
        D9.VertexFormat = VertexFormats.Transformed Or VertexFormats.Texture1 Or VertexFormats.Diffuse
        D9.SetStreamSource(0, TextBfr, 0)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 96)

        D9.EndScene()
        D9.Present()
    End Sub

    ''' <summary>
    ''' Uses the same draw calls as the main-screen transition. What it shows depends only on what
    ''' SetupFonts writes from the current state.
    ''' </summary>
    Private Sub RenderEndCredits()
        D9.Clear(ClearFlags.Target Or ClearFlags.ZBuffer, Color.Black, 1.0, 0)
        D9.BeginScene()
        SetupFonts(Textspots, TextBfr, D9)
        D9.SetTexture(0, BlockFont)
        D9.VertexFormat = VertexFormats.Transformed Or VertexFormats.Texture1 Or VertexFormats.Diffuse
        D9.SetStreamSource(0, TextBfr, 0)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 96)

        D9.EndScene()
        D9.Present()
    End Sub


    ''' <summary>
    ''' Draws the full level around the player with monsters and coins but no player billboard, then
    ''' the text overlay.
    ''' </summary>
    Private Sub RenderDeath()
        Dim Min As Integer, Max As Integer, Element As Integer, J As Integer
        Element = CInt(Player.Loc.X) \ 1000
        If Element = 0 Then Min = 0 Else Min = Element - 1
        If Element >= KUSize - 1 Then Max = KUSize - 1 Else Max = Element + 1

        D9.Clear(ClearFlags.Target Or ClearFlags.ZBuffer, Color.LightSkyBlue, 1.0, 0)
        D9.BeginScene()
        Lighting()
        SetMatrices()
        D9.RenderState.ZBufferWriteEnable = False
        SetSky(SkyBuffer, D9)
        D9.SetTexture(0, SkyTx)
        D9.VertexFormat = VertexFormats.Transformed Or VertexFormats.Texture1 Or VertexFormats.Diffuse
        D9.SetStreamSource(0, SkyBuffer, 0)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 2)

        D9.RenderState.ZBufferWriteEnable = True
        D9.SetTexture(0, BackTx)
        D9.VertexFormat = CustomVertex.PositionNormalTextured.Format
        D9.SetStreamSource(0, Backgrd, 0)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 2)
        ' Backgrd holds a second quad at vertex 6, drawn with the Exdo texture over the first
        ' backdrop.
        D9.SetTexture(0, Exdo)
        D9.SetStreamSource(0, Backgrd, Marshal.SizeOf(Vertex) * 6)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 2)

        D9.Material = Wallpaper
        RenderAllStatics()

        ' DynaVxB packs 30 vertices per mobile wall, then 30 per conveyor, then 6 per video
        ' screen. For example, with 2 mobile walls and 1 conveyor, conveyors start at vertex 60
        ' and screens at 90. The block is skipped when all three counts are zero.
        If Q.Mobilewalls.Count + Q.Conveyors.Count + Q.VideoscreenCount > 0 Then
            SetDynamicBufferData(DynaVxB, D9)
            D9.SetTexture(0, Mov)
            D9.SetStreamSource(0, DynaVxB, 0)
            D9.VertexFormat = CustomVertex.PositionNormalTextured.Format
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, Q.Mobilewalls.Count * 30))
            D9.SetTexture(0, Tx(10))
            D9.SetStreamSource(0, DynaVxB, Marshal.SizeOf(Vertex) * Q.Mobilewalls.Count * 30)
            D9.VertexFormat = CustomVertex.PositionNormalTextured.Format
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, Q.Conveyors.Count * 30))
            D9.SetTexture(0, Tx(14))
            D9.SetStreamSource(0, DynaVxB, Marshal.SizeOf(Vertex) * (Q.Mobilewalls.Count * 30 + Q.Conveyors.Count * 30))
            D9.VertexFormat = CustomVertex.PositionNormalTextured.Format
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, Q.VideoscreenCount * 6))
        End If

        SetupBillboard(Billboard, D9)
        D9.Material = Luminous
        D9.SetStreamSource(0, Billboard, 0)
        D9.VertexFormat = VertexFormats.Texture1 Or VertexFormats.Position Or VertexFormats.Diffuse
        Dim MnstrID As Integer = 0, M As IMonster
        J = 0
        ' Billboard slots start at 1 because slot 0 is the player's. Monsters take slots 1, 2, and
        ' so on in Q.Monsters order, matching the order SetupBillboard fills Mx and Billboard.
        J += 1
        For Each M In Q.Monsters
            ' The texture is rebound only when the ID changes from the previous monster, so
            ' neighbouring monsters with the same ID share one SetTexture call.
            If MnstrID <> M.ID Then
                MnstrID = M.ID
                D9.SetTexture(0, Bitmech(MnstrID))
            End If
            D9.Transform.World = Mx(J)
            D9.DrawPrimitives(PrimitiveType.TriangleStrip, J << 2, 2)
            J += 1
        Next
        D9.Transform.World = Matrix.Identity

        'Draw coins
        If Q.Coins.Count > 0 Then
            SetCoinSprites(Spots, PsB, D9)
            D9.VertexFormat = VertexFormats.Texture1 Or VertexFormats.Position Or VertexFormats.Diffuse
            ' Picks one of 8 coin animation frames, each lasting 8 ticks: Tick And 63 gives 0 to
            ' 63, and >> 3 gives 0 to 7. For example, Tick 77 gives 13, so frame 1.
            D9.SetTexture(0, PsTx((Tick And 63) >> 3))
            D9.SetStreamSource(0, PsB, 0)
            ' Each coin is a separate 4-vertex strip at vertex J << 2 in PsB.
            For J = 0 To Q.Coins.Count - 1
                D9.DrawPrimitives(PrimitiveType.TriangleStrip, J << 2, 2)
            Next
        End If

        D9.Transform.World = Matrix.Identity
        ' Lava and water are untextured position-colored geometry, lit through their materials.
        D9.SetTexture(0, Nothing)
        D9.VertexFormat = CustomVertex.PositionColored.Format
        ' Counts are not negative, so the bitwise Or is nonzero exactly when either list has
        ' entries. Xlucent holds 36 vertices per lava, then 36 per water starting after the last
        ' lava.
        If (Q.Lavas.Count Or Q.Waters.Count) <> 0 Then
            D9.Material = LavaMtrl
            D9.SetStreamSource(0, Xlucent, 0)
            D9.DrawPrimitives(PrimitiveType.TriangleList, 0, GetPrimitiveCount(PrimitiveType.TriangleList, 36 * Q.Lavas.Count))
            D9.Material = WaterMtrl
            D9.SetStreamSource(0, Xlucent, Marshal.SizeOf(PCVertex) * 36 * Q.Lavas.Count)
            D9.DrawPrimitives(PrimitiveType.TriangleList, 0, GetPrimitiveCount(PrimitiveType.TriangleList, 36 * Q.Waters.Count))
        End If

        ' The overlay is drawn last without depth writes, with Luminous restored after the lava
        ' and water materials.
        D9.RenderState.ZBufferWriteEnable = False
        D9.Material = Luminous
        SetupFonts(Textspots, TextBfr, D9)
        D9.SetTexture(0, BlockFont)
        D9.VertexFormat = VertexFormats.Transformed Or VertexFormats.Texture1 Or VertexFormats.Diffuse
        D9.SetStreamSource(0, TextBfr, 0)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, (CusLines * CHARACTERCOUNT) << 1)

        D9.EndScene()
        D9.Present()
    End Sub

    ''' <summary>
    ''' Draws the loader text: 1152 triangles, or 576 glyph quads, laid out by SetupLoaderFonts.
    ''' </summary>
    Private Sub RenderLoader()
        D9.Clear(ClearFlags.Target Or ClearFlags.ZBuffer, Color.BurlyWood, 1.0, 0)
        D9.BeginScene()
        D9.RenderState.ZBufferWriteEnable = False
        SetupLoaderFonts(Textspots, TextBfr, D9)
        D9.SetTexture(0, BlockFont)
        D9.VertexFormat = VertexFormats.Transformed Or VertexFormats.Texture1 Or VertexFormats.Diffuse
        D9.SetStreamSource(0, TextBfr, 0)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 1152)
        D9.EndScene()
        D9.Present()
    End Sub
    ''' <summary>
    ''' Draws the level-transfer screen. AlphaBlendEnable is turned on here and nothing in this
    ''' method turns it back off.
    ''' </summary>
    Private Sub RenderLevelXfer()
        D9.Clear(ClearFlags.Target Or ClearFlags.ZBuffer, Color.BurlyWood, 1.0, 0)
        D9.BeginScene()
        D9.RenderState.ZBufferWriteEnable = False
        D9.RenderState.AlphaBlendEnable = True
        SetupLevelXfer(Textspots, TextBfr, D9)
        D9.SetTexture(0, BlockFont)
        D9.VertexFormat = VertexFormats.Transformed Or VertexFormats.Texture1 Or VertexFormats.Diffuse
        D9.SetStreamSource(0, TextBfr, 0)
        ' The first 96 triangles (288 vertices) are text, so the second region starts at vertex
        ' 288.
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 96)
        D9.SetTexture(0, Bitmech(29))
        ' This region at vertex 672 uses Bitmech(29). It is drawn before the region at 288, so the
        ' later draw is blended on top of it.
        D9.SetStreamSource(0, TextBfr, Marshal.SizeOf(TCVertex) * 672)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, FREQUENCYDIVIDER >> 6)
        D9.SetTexture(0, Bitmech(TCTSize))
        D9.SetStreamSource(0, TextBfr, Marshal.SizeOf(TCVertex) * 288)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, FREQUENCYDIVIDER)

        D9.EndScene()
        D9.Present()
    End Sub
    ''' <summary>
    ''' Draws the pause menu: 768 triangles, or 384 glyph quads, from SetupPauseMenuFonts.
    ''' </summary>
    Private Sub RenderPauseMenu()
        D9.Clear(ClearFlags.Target Or ClearFlags.ZBuffer, Color.BurlyWood, 1.0, 0)
        D9.BeginScene()
        D9.RenderState.ZBufferWriteEnable = False
        SetupPauseMenuFonts(Textspots, TextBfr, D9)
        D9.SetTexture(0, BlockFont)
        D9.VertexFormat = VertexFormats.Transformed Or VertexFormats.Texture1 Or VertexFormats.Diffuse
        D9.SetStreamSource(0, TextBfr, 0)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 768)
        D9.EndScene()
        D9.Present()
    End Sub

    ''' <summary>
    ''' Uses the pause-menu layout but draws only its first 96 triangles.
    ''' </summary>
    Private Sub RenderSaveName()
        D9.Clear(ClearFlags.Target Or ClearFlags.ZBuffer, Color.BurlyWood, 1.0, 0)
        D9.BeginScene()
        D9.RenderState.ZBufferWriteEnable = False
        SetupPauseMenuFonts(Textspots, TextBfr, D9)
        D9.SetTexture(0, BlockFont)
        D9.VertexFormat = VertexFormats.Transformed Or VertexFormats.Texture1 Or VertexFormats.Diffuse
        D9.SetStreamSource(0, TextBfr, 0)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 96)
        D9.EndScene()
        D9.Present()
    End Sub

    ''' <summary>
    ''' Draws one full picture quad from IPBuffer with depth writes off.
    ''' </summary>
    Private Sub RenderIP()
        D9.Clear(ClearFlags.Target Or ClearFlags.ZBuffer, Color.Black, 1.0, 0)
        D9.BeginScene()
        D9.RenderState.ZBufferWriteEnable = False
        SetIPGeometry(IPBuffer, D9)
        D9.SetTexture(0, IPPicture)
        D9.VertexFormat = VertexFormats.Transformed Or VertexFormats.Texture1 Or VertexFormats.Diffuse
        D9.SetStreamSource(0, IPBuffer, 0)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 2)
        D9.EndScene()
        D9.Present()

    End Sub

    ''' <summary>
    ''' Draws the same scene pass as RenderDeath, but without monsters or coins and with the player
    ''' billboard, then intro text from SetupIntroFonts.
    ''' </summary>
    Private Sub RenderLevelIntro()
        D9.Clear(ClearFlags.Target Or ClearFlags.ZBuffer, Color.LightSkyBlue, 1.0, 0)
        D9.BeginScene()
        Lighting()
        SetMatrices()

        D9.RenderState.ZBufferWriteEnable = False
        SetSky(SkyBuffer, D9)

        D9.SetTexture(0, SkyTx)
        D9.VertexFormat = VertexFormats.Transformed Or VertexFormats.Texture1 Or VertexFormats.Diffuse
        D9.SetStreamSource(0, SkyBuffer, 0)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 2)

        D9.RenderState.ZBufferWriteEnable = True
        D9.SetTexture(0, BackTx)
        D9.VertexFormat = CustomVertex.PositionNormalTextured.Format
        D9.SetStreamSource(0, Backgrd, 0)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 2)
        D9.SetTexture(0, Exdo)
        D9.SetStreamSource(0, Backgrd, Marshal.SizeOf(Vertex) * 6)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 2)

        D9.Material = Wallpaper
        RenderAllStatics()

        If Q.Mobilewalls.Count + Q.Conveyors.Count + Q.VideoscreenCount > 0 Then
            SetDynamicBufferData(DynaVxB, D9)
            D9.SetTexture(0, Mov)
            D9.SetStreamSource(0, DynaVxB, 0)
            D9.VertexFormat = CustomVertex.PositionNormalTextured.Format
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, Q.Mobilewalls.Count * 30))
            D9.SetTexture(0, Tx(10))
            D9.SetStreamSource(0, DynaVxB, Marshal.SizeOf(Vertex) * Q.Mobilewalls.Count * 30)
            D9.VertexFormat = CustomVertex.PositionNormalTextured.Format
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, Q.Conveyors.Count * 30))
            D9.SetTexture(0, Tx(14))
            D9.SetStreamSource(0, DynaVxB, Marshal.SizeOf(Vertex) * (Q.Mobilewalls.Count * 30 + Q.Conveyors.Count * 30))
            D9.VertexFormat = CustomVertex.PositionNormalTextured.Format
            D9.DrawPrimitives(PrT, 0, GetPrimitiveCount(PrT, Q.VideoscreenCount * 6))
        End If

        SetupBillboard(Billboard, D9)
        D9.Material = Luminous
        D9.SetStreamSource(0, Billboard, 0)
        D9.VertexFormat = VertexFormats.Texture1 Or VertexFormats.Position Or VertexFormats.Diffuse
        Dim N As Integer = 0

        ' The player billboard flickers while TemporarilyInvulnerable changes: an even value shows
        ' it and an odd value hides it. For example, 4 shows it and 5 hides it.
        If Player.TemporarilyInvulnerable Mod 2 = 0 Then
            D9.SetTexture(0, Bitmech(0))
            D9.Transform.World = Mx(N)
            D9.DrawPrimitives(PrimitiveType.TriangleStrip, N << 2, 2)
        End If

        'Draw lavas
        D9.Transform.World = Matrix.Identity
        D9.SetTexture(0, Nothing)
        D9.VertexFormat = CustomVertex.PositionColored.Format
        If (Q.Lavas.Count Or Q.Waters.Count) <> 0 Then
            D9.Material = LavaMtrl
            D9.SetStreamSource(0, Xlucent, 0)
            D9.DrawPrimitives(PrimitiveType.TriangleList, 0, GetPrimitiveCount(PrimitiveType.TriangleList, 36 * Q.Lavas.Count))
            D9.Material = WaterMtrl
            D9.SetStreamSource(0, Xlucent, Marshal.SizeOf(PCVertex) * 36 * Q.Lavas.Count)
            D9.DrawPrimitives(PrimitiveType.TriangleList, 0, GetPrimitiveCount(PrimitiveType.TriangleList, 36 * Q.Waters.Count))
        End If
        D9.RenderState.ZBufferWriteEnable = False
        D9.Material = Luminous
        SetupIntroFonts(Textspots, TextBfr, D9)
        D9.SetTexture(0, BlockFont)
        D9.VertexFormat = VertexFormats.Transformed Or VertexFormats.Texture1 Or VertexFormats.Diffuse
        D9.SetStreamSource(0, TextBfr, 0)
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, (CusLines * CHARACTERCOUNT) << 1)
        D9.EndScene()
        D9.Present()
    End Sub

End Class
End Namespace
