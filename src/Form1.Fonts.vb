Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Namespace Project3
Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    '//'PROCEDURE TO SET UP THE VERTEX BUFFER IMAGE FOR THE CUSTOM SCRIPT TEXT
    Private Sub SetupFonts(ByVal vs() As CustomVertex.TransformedColoredTextured, _
        ByVal vxbf As VertexBuffer, ByVal D9 As Device)
        Dim v As System.Array
        Dim chr, j, k, l, cfix As Integer
        Dim CHARWIDTH As Single = 16
        '//'UV TEXTURE COORDINATE NOMINAL DELTA
        Dim uvbyte As Single = 0.125
        ' One cell is 1/16 of the texture wide and 1/8 high.
        Dim uvnibble As Single = 0.0625
        '//'LOCK INDICATED VERTEX BUFFER AND GET THE DATA ARRAY
        v = vxbf.Lock(0, 0)
        ' vs is rebound to the array returned by Lock. The array the caller passed is never
        ' written.
        vs = v
        '//'FOR EACH LINE IN THE TEXT VECTOR (=> EACH LINE IN THE CUSTOM SCRIPT FILE
        For k = 0 To CusLines - 1 Step 1
            '//'  FOR EVERY CHARACTER IN THE CURRENT LINE
            For j = 0 To System.Math.Min(47, CusText(k).Length - 1) Step 1

                '//' CONVERT THE ASCII VALUE TO A UV TEXTURE LOCATION COORDINATE
                chr = Convert.ToInt32(CusText(k).Chars(j))
                ' The glyph texture is a 16 x 8 grid of cells in code order. The row is chr \ 16
                ' and the column is chr Mod 16. For 'A' (65), the row is 4 and the column is 1,
                ' giving u = 0.0625 and v = 0.5. Codes of 128 or more give v of 1 or higher, which
                ' is beyond the grid.
                l = chr \ 16
                cfix = chr Mod 16

                '//'   CREATE V BUFFER ENTRIES FOR GLYPH, 6 VERTICES PER CHARACTER
                vs(288 * k + 6 * j) = New CustomVertex.TransformedColoredTextured( _
                        CHARWIDTH * j, CHARWIDTH * k, 0.0F, 1.0F, &HFFFFFFFF, _
                        cfix / 16, l / 8)
                vs(288 * k + 6 * j + 1) = New CustomVertex.TransformedColoredTextured( _
                        CHARWIDTH * j, CHARWIDTH * (k + 1), 0.0F, 1.0F, &HFFDDDDDD, _
                        cfix / 16, (l / 8) + uvbyte)
                vs(288 * k + 6 * j + 2) = New CustomVertex.TransformedColoredTextured( _
                        CHARWIDTH * (j + 1), CHARWIDTH * k, 0.0F, 1.0F, &HFFDDDDDD, _
                        (cfix / 16) + uvnibble, l / 8)
                vs(288 * k + 6 * j + 3) = New CustomVertex.TransformedColoredTextured( _
                        CHARWIDTH * (j + 1), CHARWIDTH * (k + 1), 0.0F, 1.0F, &HFF888888, _
                        (cfix / 16) + uvnibble, (l / 8) + uvbyte)

                '//'   REPLICATE VERTICES FOR 2ND TRIANGLE THAT MAKES UP GLYPH
                vs(288 * k + 6 * j + 4) = vs(288 * k + 6 * j + 2)
                vs(288 * k + 6 * j + 5) = vs(288 * k + 6 * j + 1)
            Next
        Next

        '//'UNLOCK THE VERTEX BUFFER
        vxbf.Unlock()
    End Sub

    '//'PROCEDURE TO SET UP THE VERTEX BUFFER IMAGE FOR THE loader!
    Private Sub SetupLoaderFonts(ByVal vs() As CustomVertex.TransformedColoredTextured, _
        ByVal vxbf As VertexBuffer, ByVal D9 As Device)
        Dim v As System.Array
        Dim chr, j, k, l, cfix As Integer
        Dim CHARWIDTH As Single = 16
        '//'UV TEXTURE COORDINATE NOMINAL DELTA
        Dim uvbyte As Single = 0.125
        Dim uvnibble As Single = 0.0625
        '//'LOCK INDICATED VERTEX BUFFER AND GET THE DATA ARRAY
        v = vxbf.Lock(0, 0)
        vs = v
        '//'FOR EACH LINE IN THE TEXT VECTOR (=> EACH LINE IN THE CUSTOM SCRIPT FILE
        For k = 0 To 11 Step 1
            '//'  FOR EVERY CHARACTER IN THE CURRENT LINE
            For j = 0 To System.Math.Min(47, CusText(k).Length - 1) Step 1

                '//' CONVERT THE ASCII VALUE TO A UV TEXTURE LOCATION COORDINATE
                chr = Convert.ToInt32(CusText(k).Chars(j))
                l = chr \ 16
                cfix = chr Mod 16
                ' Row k shows list item k + TopIdx - 2. For example, TopIdx 5 and Selexion 4
                ' highlight row 1.
                If k + TopIdx - 2 = Selexion Then '//LIGHT FONT ON RED

                    '//'   CREATE V BUFFER ENTRIES FOR GLYPH, 6 VERTICES PER CHARACTER
                    vs(288 * k + 6 * j) = New CustomVertex.TransformedColoredTextured( _
                            CHARWIDTH * j, CHARWIDTH * k, 0.0F, 1.0F, &HFFFFFF00, cfix / 16, l / 8)
                    ' The selected row uses one flat yellow on all four corners, with no shading.
                    vs(288 * k + 6 * j + 1) = New CustomVertex.TransformedColoredTextured( _
                            CHARWIDTH * j, CHARWIDTH * (k + 1), 0.0F, 1.0F, &HFFFFFF00, _
                            cfix / 16, (l / 8) + uvbyte)
                    vs(288 * k + 6 * j + 2) = New CustomVertex.TransformedColoredTextured( _
                            CHARWIDTH * (j + 1), CHARWIDTH * k, 0.0F, 1.0F, &HFFFFFF00, _
                            (cfix / 16) + uvnibble, l / 8)
                    vs(288 * k + 6 * j + 3) = New CustomVertex.TransformedColoredTextured( _
                            CHARWIDTH * (j + 1), CHARWIDTH * (k + 1), 0.0F, 1.0F, &HFFFFFF00, _
                            (cfix / 16) + uvnibble, (l / 8) + uvbyte)

                    '//'   REPLICATE VERTICES FOR 2ND TRIANGLE THAT MAKES UP GLYPH
                    vs(288 * k + 6 * j + 4) = vs(288 * k + 6 * j + 2)
                    vs(288 * k + 6 * j + 5) = vs(288 * k + 6 * j + 1)
                Else '//DARK FONT ON GREY

                    vs(288 * k + 6 * j) = New CustomVertex.TransformedColoredTextured( _
                            CHARWIDTH * j, CHARWIDTH * k, 0.0F, 1.0F, &HFFFFFFFF, cfix / 16, l / 8)
                    vs(288 * k + 6 * j + 1) = New CustomVertex.TransformedColoredTextured( _
                            CHARWIDTH * j, CHARWIDTH * (k + 1), 0.0F, 1.0F, &HFFDDDDDD, _
                            cfix / 16, (l / 8) + uvbyte)
                    vs(288 * k + 6 * j + 2) = New CustomVertex.TransformedColoredTextured( _
                            CHARWIDTH * (j + 1), CHARWIDTH * k, 0.0F, 1.0F, &HFFDDDDDD, _
                            (cfix / 16) + uvnibble, l / 8)
                    vs(288 * k + 6 * j + 3) = New CustomVertex.TransformedColoredTextured( _
                            CHARWIDTH * (j + 1), CHARWIDTH * (k + 1), 0.0F, 1.0F, &HFF888888, _
                            (cfix / 16) + uvnibble, (l / 8) + uvbyte)

                    '//'   REPLICATE VERTICES FOR 2ND TRIANGLE THAT MAKES UP GLYPH
                    vs(288 * k + 6 * j + 4) = vs(288 * k + 6 * j + 2)
                    vs(288 * k + 6 * j + 5) = vs(288 * k + 6 * j + 1)
                End If
            Next
        Next

        '//'UNLOCK THE VERTEX BUFFER
        vxbf.Unlock()
    End Sub

    '//'PROCEDURE TO SET UP THE VERTEX BUFFER IMAGE FOR THE PAUSE MENU
    Private Sub SetupPauseMenuFonts(ByVal vs() As CustomVertex.TransformedColoredTextured, _
        ByVal vxbf As VertexBuffer, ByVal D9 As Device)
        Dim v As System.Array
        Dim chr, j, k, l, cfix As Integer
        Dim CHARWIDTH As Single = 16
        '//'UV TEXTURE COORDINATE NOMINAL DELTA
        Dim uvbyte As Single = 0.125
        Dim uvnibble As Single = 0.0625
        '//'LOCK INDICATED VERTEX BUFFER AND GET THE DATA ARRAY
        v = vxbf.Lock(0, 0)
        vs = v
        '//'FOR EACH LINE IN THE TEXT VECTOR (=> EACH LINE IN THE CUSTOM SCRIPT FILE
        For k = 0 To 7 Step 1
            '//'  FOR EVERY CHARACTER IN THE CURRENT LINE
            For j = 0 To System.Math.Min(47, CusText(k).Length - 1) Step 1

                '//' CONVERT THE ASCII VALUE TO A UV TEXTURE LOCATION COORDINATE
                chr = Convert.ToInt32(CusText(k).Chars(j))
                l = chr \ 16
                cfix = chr Mod 16
                ' The highlighted row sits two rows below the choice index. Selexion 0 lights row
                ' 2.
                If k = Selexion + 2 Then '//LIGHT FONT ON RED

                    '//'   CREATE V BUFFER ENTRIES FOR GLYPH, 6 VERTICES PER CHARACTER
                    vs(288 * k + 6 * j) = New CustomVertex.TransformedColoredTextured( _
                            CHARWIDTH * j, CHARWIDTH * k, 0.0F, 1.0F, &HFFFFFF00, cfix / 16, l / 8)
                    vs(288 * k + 6 * j + 1) = New CustomVertex.TransformedColoredTextured( _
                            CHARWIDTH * j, CHARWIDTH * (k + 1), 0.0F, 1.0F, &HFFFFFF00, _
                            cfix / 16, (l / 8) + uvbyte)
                    vs(288 * k + 6 * j + 2) = New CustomVertex.TransformedColoredTextured( _
                            CHARWIDTH * (j + 1), CHARWIDTH * k, 0.0F, 1.0F, &HFFFFFF00, _
                            (cfix / 16) + uvnibble, l / 8)
                    vs(288 * k + 6 * j + 3) = New CustomVertex.TransformedColoredTextured( _
                            CHARWIDTH * (j + 1), CHARWIDTH * (k + 1), 0.0F, 1.0F, &HFFFFFF00, _
                            (cfix / 16) + uvnibble, (l / 8) + uvbyte)

                    '//'   REPLICATE VERTICES FOR 2ND TRIANGLE THAT MAKES UP GLYPH
                    vs(288 * k + 6 * j + 4) = vs(288 * k + 6 * j + 2)
                    vs(288 * k + 6 * j + 5) = vs(288 * k + 6 * j + 1)
                Else '//DARK FONT ON GREY

                    vs(288 * k + 6 * j) = New CustomVertex.TransformedColoredTextured( _
                            CHARWIDTH * j, CHARWIDTH * k, 0.0F, 1.0F, &HFFFFFFFF, cfix / 16, l / 8)
                    vs(288 * k + 6 * j + 1) = New CustomVertex.TransformedColoredTextured( _
                            CHARWIDTH * j, CHARWIDTH * (k + 1), 0.0F, 1.0F, &HFFDDDDDD, _
                            cfix / 16, (l / 8) + uvbyte)
                    vs(288 * k + 6 * j + 2) = New CustomVertex.TransformedColoredTextured( _
                            CHARWIDTH * (j + 1), CHARWIDTH * k, 0.0F, 1.0F, &HFFDDDDDD, _
                            (cfix / 16) + uvnibble, l / 8)
                    vs(288 * k + 6 * j + 3) = New CustomVertex.TransformedColoredTextured( _
                            CHARWIDTH * (j + 1), CHARWIDTH * (k + 1), 0.0F, 1.0F, &HFF888888, _
                            (cfix / 16) + uvnibble, (l / 8) + uvbyte)

                    '//'   REPLICATE VERTICES FOR 2ND TRIANGLE THAT MAKES UP GLYPH
                    vs(288 * k + 6 * j + 4) = vs(288 * k + 6 * j + 2)
                    vs(288 * k + 6 * j + 5) = vs(288 * k + 6 * j + 1)
                End If
            Next
        Next

        '//'UNLOCK THE VERTEX BUFFER
        vxbf.Unlock()
    End Sub

    '//'PROCEDURE TO SET UP THE VERTEX BUFFER IMAGE FOR THE INTRO
    Private Sub SetupIntroFonts(ByVal vs() As CustomVertex.TransformedColoredTextured, _
        ByVal vxbf As VertexBuffer, ByVal D9 As Device)
        Dim v As System.Array
        Dim chr, j, k, l, cfix As Integer
        '//'UV TEXTURE COORDINATE NOMINAL DELTA
        Dim uvbyte As Single = 0.125
        Dim uvnibble As Single = 0.0625
        Dim zoneset As Boolean = True
        Dim horizbase As Integer
        ' The intro moves in three phases driven by CtrTwo. Below 45 the banner slides left 16 px
        ' per step from x = 800, reaching 96 at CtrTwo 44. From 45 to 84 it holds at x = 80. From
        ' 85 it slides left again, starting at 80 (800 - 45 * 16) so there is no jump, and reaches
        ' 0 at CtrTwo 90.
        If CtrTwo < 45 Then
            horizbase = MAPWIDTH - (CtrTwo << 4)
        ElseIf CtrTwo < 85 Then
            horizbase = 80
            zoneset = False
        Else
            horizbase = MAPWIDTH - ((CtrTwo - 40) << 4)
        End If
        '//'LOCK INDICATED VERTEX BUFFER AND GET THE DATA ARRAY
        v = vxbf.Lock(0, 0)
        vs = v
        ' The intro draws exactly 10 glyphs, each 64 px square, on one row from y = 160 to 224.
        ' Glyph j starts 64 * j px right of horizbase.
        For j = 0 To 9 Step 1
            ' k is never assigned here and stays 0, so this always reads CusText(0). That line
            ' needs at least 10 characters.
            chr = Convert.ToInt32(CusText(k).Chars(j))
            l = chr \ 16
            cfix = chr Mod 16

            ' While the banner moves, the top edge is shifted 40 px right of the bottom edge, so
            ' glyphs lean forward. While it holds, they stand upright.
            If zoneset Then
                vs(6 * j) = New CustomVertex.TransformedColoredTextured( _
                            horizbase + 64 * j + 40, 160 + 64 * k, 0.0F, 1.0F, _
                            &HFF0000FF, cfix / 16, l / 8)
                vs(6 * j + 1) = New CustomVertex.TransformedColoredTextured( _
                        horizbase + 64 * j, 160 + 64 * (k + 1), 0.0F, 1.0F, &HFF00FFFF, _
                        cfix / 16, (l / 8) + uvbyte)
                vs(6 * j + 2) = New CustomVertex.TransformedColoredTextured( _
                        horizbase + 64 * (j + 1) + 40, 160 + 64 * k, 0.0F, 1.0F, _
                        &HFF0000FF, (cfix / 16) + uvnibble, l / 8)
                vs(6 * j + 3) = New CustomVertex.TransformedColoredTextured( _
                        horizbase + 64 * (j + 1), 160 + 64 * (k + 1), 0.0F, 1.0F, &HFF00FFFF, _
                        (cfix / 16) + uvnibble, (l / 8) + uvbyte)

            Else
                vs(6 * j) = New CustomVertex.TransformedColoredTextured( _
                        horizbase + 64 * j, 160 + 64 * k, 0.0F, 1.0F, _
                        &HFF0000FF, cfix / 16, l / 8)
                vs(6 * j + 1) = New CustomVertex.TransformedColoredTextured( _
                        horizbase + 64 * j, 160 + 64 * (k + 1), 0.0F, 1.0F, &HFF00FFFF, _
                        cfix / 16, (l / 8) + uvbyte)
                vs(6 * j + 2) = New CustomVertex.TransformedColoredTextured( _
                        horizbase + 64 * (j + 1), 160 + 64 * k, 0.0F, 1.0F, _
                        &HFF0000FF, (cfix / 16) + uvnibble, l / 8)
                vs(6 * j + 3) = New CustomVertex.TransformedColoredTextured( _
                        horizbase + 64 * (j + 1), 160 + 64 * (k + 1), 0.0F, 1.0F, &HFF00FFFF, _
                        (cfix / 16) + uvnibble, (l / 8) + uvbyte)
            End If

            '//'   REPLICATE VERTICES FOR 2ND TRIANGLE THAT MAKES UP GLYPH
            vs(6 * j + 4) = vs(288 * k + 6 * j + 2)
            vs(6 * j + 5) = vs(288 * k + 6 * j + 1)
        Next

        '//'UNLOCK THE VERTEX BUFFER
        vxbf.Unlock()
    End Sub
    Private Sub SetupLevelXfer(ByVal vs() As CustomVertex.TransformedColoredTextured, _
        ByVal vxbf As VertexBuffer, ByVal D9 As Device)
        Dim v As System.Array
        Dim chr, j, k, l, cfix As Integer
        Dim CHARWIDTH As Single = 16
        '//'UV TEXTURE COORDINATE NOMINAL DELTA
        Dim uvbyte As Single = 0.125
        Dim uvnibble As Single = 0.0625
        ' Boxes are 32 px squares starting at x = 100 and y = 100, so the grid covers 100 to 356
        ' px on both axes.
        Dim dimension As Single = FRAMEDIVCONST
        '//'LOCK INDICATED VERTEX BUFFER AND GET THE DATA ARRAY
        v = vxbf.Lock(0, 0)
        vs = v
        '//'FOR EVERY CHARACTER IN THE 'COMPLETED' ROW OF BOXES AND 'FINISH'
        k = 0
        For j = 0 To System.Math.Min(47, CusText(k).Length - 1) Step 1

            '//' CONVERT THE ASCII VALUE TO A UV TEXTURE LOCATION COORDINATE
            chr = Convert.ToInt32(CusText(k).Chars(j))
            l = chr \ 16
            cfix = chr Mod 16

            '//'   CREATE V BUFFER ENTRIES FOR GLYPH, 6 VERTICES PER CHARACTER
            vs(6 * j) = New CustomVertex.TransformedColoredTextured( _
                    CHARWIDTH * j, CHARWIDTH * k, 0.0F, 1.0F, &HFFFFFFFF, _
                    cfix / 16, l / 8)
            vs(6 * j + 1) = New CustomVertex.TransformedColoredTextured( _
                    CHARWIDTH * j, CHARWIDTH * (k + 1), 0.0F, 1.0F, &HFFDDDDDD, _
                    cfix / 16, (l / 8) + uvbyte)
            vs(6 * j + 2) = New CustomVertex.TransformedColoredTextured( _
                    CHARWIDTH * (j + 1), CHARWIDTH * k, 0.0F, 1.0F, &HFFDDDDDD, _
                    (cfix / 16) + uvnibble, l / 8)
            vs(6 * j + 3) = New CustomVertex.TransformedColoredTextured( _
                    CHARWIDTH * (j + 1), CHARWIDTH * (k + 1), 0.0F, 1.0F, &HFF888888, _
                    (cfix / 16) + uvnibble, (l / 8) + uvbyte)

            '//'   REPLICATE VERTICES FOR 2ND TRIANGLE THAT MAKES UP GLYPH
            vs(6 * j + 4) = vs(288 * k + 6 * j + 2)
            vs(6 * j + 5) = vs(288 * k + 6 * j + 1)
        Next

        ' Box (k, j) occupies slots dex + 48 * k + 6 * j. A row of 8 boxes uses 8 * 6 = 48 slots,
        ' which is CHARACTERCOUNT.
        Dim dex As Integer = 6 * 48
        For k = 0 To 7 Step 1
            For j = 0 To 7 Step 1
                '//'CREATE FONT FOR EACH BOX, UV TAKING INTO ACCOUNT BOX'S INHERENT POSITION
                If IsLevelClear(k + 1, j + 1) Then
                    ' The four box colors are: white for cleared and selected, grey for cleared,
                    ' dark red for not cleared but selected, and near black for neither.
                    If k = ZoneFromSelexionEx(Selexion) AndAlso j = SubsecFromSelexionEx(Selexion) Then
                        ' Each box spans the full texture width and band k of 8 vertically. All
                        ' boxes in grid row k therefore show the same image strip.
                        vs(dex + 6 * j + Me.CHARACTERCOUNT * k) = New CustomVertex.TransformedColoredTextured( _
                            100 + dimension * j, 100 + dimension * k, 0.0F, 1.0F, _
                            &HFFFFFFFF, 0, k / 8)
                        vs(dex + 6 * j + 1 + Me.CHARACTERCOUNT * k) = New CustomVertex.TransformedColoredTextured( _
                            100 + dimension * j, 100 + dimension * (k + 1), 0.0F, 1.0F, _
                            &HFFFFFFFF, 0, (k + 1) / 8)
                        vs(dex + 6 * j + 2 + Me.CHARACTERCOUNT * k) = New CustomVertex.TransformedColoredTextured( _
                            100 + dimension * (j + 1), 100 + dimension * k, 0.0F, 1.0F, _
                            &HFFFFFFFF, 1, k / 8)
                        vs(dex + 6 * j + 3 + Me.CHARACTERCOUNT * k) = New CustomVertex.TransformedColoredTextured( _
                            100 + dimension * (j + 1), 100 + dimension * (k + 1), 0.0F, 1.0F, _
                            &HFFFFFFFF, 1, (k + 1) / 8)
                    Else
                        vs(dex + 6 * j + Me.CHARACTERCOUNT * k) = New CustomVertex.TransformedColoredTextured( _
                            100 + dimension * j, 100 + dimension * k, 0.0F, 1.0F, _
                            &HFF888888, 0, k / 8)
                        vs(dex + 6 * j + 1 + Me.CHARACTERCOUNT * k) = New CustomVertex.TransformedColoredTextured( _
                            100 + dimension * j, 100 + dimension * (k + 1), 0.0F, 1.0F, _
                            &HFF888888, 0, (k + 1) / 8)
                        vs(dex + 6 * j + 2 + Me.CHARACTERCOUNT * k) = New CustomVertex.TransformedColoredTextured( _
                            100 + dimension * (j + 1), 100 + dimension * k, 0.0F, 1.0F, _
                            &HFF888888, 1, k / 8)
                        vs(dex + 6 * j + 3 + Me.CHARACTERCOUNT * k) = New CustomVertex.TransformedColoredTextured( _
                            100 + dimension * (j + 1), 100 + dimension * (k + 1), 0.0F, 1.0F, _
                            &HFF888888, 1, (k + 1) / 8)
                    End If
                Else
                    If k = ZoneFromSelexionEx(Selexion) AndAlso j = SubsecFromSelexionEx(Selexion) Then
                        vs(dex + 6 * j + Me.CHARACTERCOUNT * k) = New CustomVertex.TransformedColoredTextured( _
                            100 + dimension * j, 100 + dimension * k, 0.0F, 1.0F, _
                            &HFF551111, 0, k / 8)
                        vs(dex + 6 * j + 1 + Me.CHARACTERCOUNT * k) = New CustomVertex.TransformedColoredTextured( _
                            100 + dimension * j, 100 + dimension * (k + 1), 0.0F, 1.0F, _
                            &HFF551111, 0, (k + 1) / 8)
                        vs(dex + 6 * j + 2 + Me.CHARACTERCOUNT * k) = New CustomVertex.TransformedColoredTextured( _
                            100 + dimension * (j + 1), 100 + dimension * k, 0.0F, 1.0F, _
                            &HFF551111, 1, k / 8)
                        vs(dex + 6 * j + 3 + Me.CHARACTERCOUNT * k) = New CustomVertex.TransformedColoredTextured( _
                            100 + dimension * (j + 1), 100 + dimension * (k + 1), 0.0F, 1.0F, _
                            &HFF551111, 1, (k + 1) / 8)
                    Else
                        vs(dex + 6 * j + Me.CHARACTERCOUNT * k) = New CustomVertex.TransformedColoredTextured( _
                            100 + dimension * j, 100 + dimension * k, 0.0F, 1.0F, _
                            &HFF111111, 0, k / 8)
                        vs(dex + 6 * j + 1 + Me.CHARACTERCOUNT * k) = New CustomVertex.TransformedColoredTextured( _
                            100 + dimension * j, 100 + dimension * (k + 1), 0.0F, 1.0F, _
                            &HFF111111, 0, (k + 1) / 8)
                        vs(dex + 6 * j + 2 + Me.CHARACTERCOUNT * k) = New CustomVertex.TransformedColoredTextured( _
                            100 + dimension * (j + 1), 100 + dimension * k, 0.0F, 1.0F, _
                            &HFF111111, 1, k / 8)
                        vs(dex + 6 * j + 3 + Me.CHARACTERCOUNT * k) = New CustomVertex.TransformedColoredTextured( _
                            100 + dimension * (j + 1), 100 + dimension * (k + 1), 0.0F, 1.0F, _
                            &HFF111111, 1, (k + 1) / 8)
                    End If
                End If

                vs(dex + 6 * j + Me.CHARACTERCOUNT * k + 4) = vs(dex + 6 * j + Me.CHARACTERCOUNT * k + 2)
                vs(dex + 6 * j + Me.CHARACTERCOUNT * k + 5) = vs(dex + 6 * j + Me.CHARACTERCOUNT * k + 1)

            Next
        Next
        ' The For loop leaves k at 8, so dex becomes 288 + 48 * 8 = 672. The frame quad therefore
        ' uses slots 672 to 677, and the buffer needs at least 678 vertices.
        dex += Me.CHARACTERCOUNT * k

        ' This frame is a 336 px square from 60 to 396 that maps the whole texture. The signed
        ' colors equal &HFFFFFFFF, &HFFDDDDDD and &HFF888888, giving the same shading as the text.
        vs(dex) = New CustomVertex.TransformedColoredTextured(60, 60, _
                                0.0F, 1.0F, -1, 0.0F, 0.0F)
        vs(dex + 1) = New CustomVertex.TransformedColoredTextured(60, 396, _
                0.0F, 1.0F, -2236963, 0.0F, 1.0F)
        vs(dex + 2) = New CustomVertex.TransformedColoredTextured(396, 60, _
                0.0F, 1.0F, -2236963, 1.0F, 0.0F)
        vs(dex + 3) = New CustomVertex.TransformedColoredTextured(396, 396, _
                0.0F, 1.0F, -7829368, 1.0F, 1.0F)
        vs(dex + 4) = vs(dex + 2)
        vs(dex + 5) = vs(dex + 1)

        '//'UNLOCK THE VERTEX BUFFER
        vxbf.Unlock()
    End Sub

End Class
End Namespace
