Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'SET LEVEL
    ''' <summary>
    ''' Loads the level that LevelMajor and LevelMinor name into Q and prepares it. Zone 0 holds
    ''' one level, files\L0.dat; the grid's levels are files\L11.dat to files\L99.dat, zone digit
    ''' then level digit. Past a zone's last level (LevelMinor 10 or 11, as the victory cutscene and
    ''' ToNextLevel leave it, or 2 in zone 0) the next zone's level 1 follows. On a zone's level 8
    ''' its boss joins the monsters. A level whose upgrade was found has no box.
    ''' </summary>
    Private Sub SetLevel()
        If LevelMinor >= 10 OrElse (LevelMajor = 0 AndAlso LevelMinor > 1) Then
            LevelMajor += 1
            LevelMinor = 1
        End If
        If LevelMajor = 0 Then
            CurrentLevelFile = Application.StartupPath & "\files\L0.dat"
        Else
            CurrentLevelFile = Application.StartupPath & "\files\L" & LevelMajor.ToString & LevelMinor.ToString & ".dat"
        End If
        LoadLevel(CurrentLevelFile)
        ' The coins are counted per level: the status line shows them against this level's total
        ' and the exit door keeps the best count of each level.
        Player.Coincount = 0
        If LevelMajor >= 1 Then
            ' A level once reached opens in level select; IsLevelClear counts eight a zone.
            CompletedLev(((LevelMajor - 1) * 8) + (LevelMinor - 1)) = True
        End If
        ' Each boss starts on its own arena: the level 8 files lay their floor under it.
        If LevelMinor = 8 Then
            Select Case LevelMajor
                Case 1 : Q.Monsters.Add(New BossOne(632, 520))
                Case 2 : Q.Monsters.Add(New BossTwo(1200, 376))
                Case 3 : Q.Monsters.Add(New BossThree(1200, 448))
                Case 4 : Q.Monsters.Add(New BossFour(1168, 160))
                Case 5 : Q.Monsters.Add(New BossFive(1204, 448, Ri))
                Case 6 : Q.Monsters.Add(New BossSix(-300, 224))
                Case 7 : Q.Monsters.Add(New BossSeven(1200, 448, Ri))
                Case 8 : Q.Monsters.Add(New PhaseOne(1392, 448))
            End Select
        End If
        NewLevelInit()
        ' A level whose upgrade was found leaves its box out, as GetUpgrade does after the pickup.
        If LevelMajor >= 1 AndAlso HasUpgrade(((LevelMajor - 1) * 9) + (LevelMinor - 1)) Then Upgrade = RectangleF.Empty
    End Sub

    ''' <summary>
    ''' Fills each area's buffer VxB(J) with the static geometry of the objects whose X falls in
    ''' that area (CInt(X) \ 1000, as PopulateKUs counts them), in the order and with the vertex
    ''' counts per object that NewLevelInit sizes and Render draws: the field, then platforms,
    ''' walls, jump boards, ice, backdrops, trapezoid platforms, sloped walls, columns, extra
    ''' walls, bulbs, ladders, ropes, ground, fore, aft and field fences, crates, back crates, eye
    ''' beams and cross stays. Things are emptied by LoadLevel, so plants, statues and pictures
    ''' never have a count here. Normals are left to NormalizeTriangles, as in SetDynamicBufferData.
    ''' </summary>
    Private Sub SetVertexBufferData(ByVal VxBs() As VertexBuffer, ByVal D9 As Device)
        Dim I, K As Integer
        Dim L As Single
        For J As Integer = 0 To KUSize - 1
            Dim Vertices() As CustomVertex.PositionNormalTextured = CType(VxBs(J).Lock(0, LockFlags.None), CustomVertex.PositionNormalTextured())
            I = 0
            ' The field: FIELDTILEWIDTH by FIELDTILEDEPTH floor tiles across the area at the bottom
            ' of the map, from the ground's front to its full depth.
            L = J * 1000.0F
            Dim TW As Single = 1000.0F / FIELDTILEWIDTH, TD As Single = (GROUNDFULLDEPTH - GROUNDCLOSENESS) / FIELDTILEDEPTH
            For X As Integer = 0 To FIELDTILEWIDTH - 1
                For Z As Integer = 0 To FIELDTILEDEPTH - 1
                    SetQuad(Vertices, I, New Vector3(L + X * TW, BACKGROUNDDEPTH, GROUNDCLOSENESS + (Z + 1) * TD), New Vector3(L + X * TW, BACKGROUNDDEPTH, GROUNDCLOSENESS + Z * TD), _
                        New Vector3(L + (X + 1) * TW, BACKGROUNDDEPTH, GROUNDCLOSENESS + (Z + 1) * TD), New Vector3(L + (X + 1) * TW, BACKGROUNDDEPTH, GROUNDCLOSENESS + Z * TD))
                Next
            Next
            For Each Platform In Q.Platforms
                If CInt(Platform.X) \ 1000 = J Then SetBox(Vertices, I, Platform, Platform.Top, Platform.Top, PLATFORMCLOSENESS, PLATFORMDEPTH, PLATFORMVTXCOUNT \ 6)
            Next
            For Each Wall In Q.Walls
                If CInt(Wall.X) \ 1000 = J Then SetBox(Vertices, I, Wall, Wall.Top, Wall.Top, WALLCLOSENESS, WALLDEPTH, WALLVTXCOUNT \ 6)
            Next
            For Each Jumpboard In Q.Jumpboards
                If CInt(Jumpboard.Loc.X) \ 1000 = J Then SetBox(Vertices, I, Jumpboard.Loc, Jumpboard.Loc.Top, Jumpboard.Loc.Top, JBDCLOSENESS, JBDDEPTH, JBDVTXCOUNT \ 6)
            Next
            For Each Ice In Q.Ices
                If CInt(Ice.X) \ 1000 = J Then SetBox(Vertices, I, Ice, Ice.Top, Ice.Top, ICECLOSENESS, ICEDEPTH, ICEVTXCOUNT \ 6)
            Next
            For Each Backdrop In Q.Backdrops
                ' A backdrop is only its front, far back at BACKDROPDEPTH.
                If CInt(Backdrop.X) \ 1000 = J Then SetBox(Vertices, I, Backdrop, Backdrop.Top, Backdrop.Top, BACKDROPDEPTH, BACKDROPDEPTH, BACKDROPVTXCOUNT \ 6)
            Next
            For Each TrapPlatform In Q.TrapPlatforms
                ' The front and the sloped top only.
                If CInt(TrapPlatform.R.X) \ 1000 = J Then SetBox(Vertices, I, TrapPlatform.R, TrapPlatform.LeftHeight, TrapPlatform.RightHeight, TRAPPLATFORMCLOSENESS, TRAPPLATFORMDEPTH, TRAPPLATFORMVTXCOUNT \ 6)
            Next
            For Each Slopedwall In Q.Slopedwalls
                If CInt(Slopedwall.R.X) \ 1000 = J Then SetBox(Vertices, I, Slopedwall.R, Slopedwall.LeftHeight, Slopedwall.RightHeight, SLOPEDWALLCLOSENESS, SLOPEDWALLDEPTH, SLOPEDWALLVTXCOUNT \ 6)
            Next
            For Each Column In Q.Verticals
                ' A six-sided column: walking the corners by HxgnDif steps of Width / 4 in x and z
                ' closes a hexagon inside the Width by Width square, centred on z = 0.
                If CInt(Column.X) \ 1000 = J Then
                    Dim Cx(5), Cz(5) As Single
                    Cx(0) = Column.Left : Cz(0) = -Column.Width / 2
                    For K = 1 To 5
                        Cx(K) = Cx(K - 1) + HxgnDif((K - 1) * 2.0F / 3.0F) * Column.Width / 4
                        Cz(K) = Cz(K - 1) + HxgnDif(3.5F + (K - 1) * 2.0F / 3.0F) * Column.Width / 4
                    Next
                    SetPrism(Vertices, I, Cx, Cz, Column.Top, Column.Bottom)
                End If
            Next
            For Each Wall In Q.Extrawalls
                If CInt(Wall.X) \ 1000 = J Then SetBox(Vertices, I, Wall, Wall.Top, Wall.Top, EXWALLCLOSENESS, EXWALLDEPTH, EXWALLVTXCOUNT \ 6)
            Next
            For Each Backdrop In Q.Bulbs
                ' A bulb is a five-sided disc facing the viewer: five triangles from its centre.
                If CInt(Backdrop.X) \ 1000 = J Then
                    Dim Ctr As New Vector3(Backdrop.Left + Backdrop.Width / 2, Backdrop.Top + Backdrop.Height / 2, BULBCLOSENESS)
                    For K = 0 To 4
                        Vertices(I) = New CustomVertex.PositionNormalTextured(Ctr.X, Ctr.Y, Ctr.Z, 0, 0, 0, 0.5F, 0.5F)
                        Vertices(I + 1) = BulbCorner(Backdrop, Ctr, K)
                        Vertices(I + 2) = BulbCorner(Backdrop, Ctr, K + 1)
                        I += 3
                    Next
                End If
            Next
            For Each Ladder In Q.Ladders
                ' A ladder is one flat face at the rope's depth.
                If CInt(Ladder.X) \ 1000 = J Then SetBox(Vertices, I, Ladder, Ladder.Top, Ladder.Top, ROPECLOSENESS, ROPECLOSENESS, LADDERVTXCOUNT \ 6)
            Next
            For Each Ladder In Q.Ropes
                ' A rope is two strands side by side, each a three-sided prism Width / 2 across.
                ' Walking the corners by TrpzDif steps closes a right triangle; the walk is then
                ' reversed so the faces turn outward like the column's.
                If CInt(Ladder.X) \ 1000 = J Then
                    For S As Integer = 0 To 1
                        Dim Rx(2), Rz(2) As Single
                        Rx(0) = Ladder.Left + S * Ladder.Width / 2 : Rz(0) = ROPECLOSENESS
                        For K = 1 To 2
                            Rx(K) = Rx(K - 1) + TrpzDif(K - 1) * Ladder.Width / 4
                            Rz(K) = Rz(K - 1) + TrpzDif(K) * Ladder.Width / 4
                        Next
                        Array.Reverse(Rx) : Array.Reverse(Rz)
                        SetPrism(Vertices, I, Rx, Rz, Ladder.Top, Ladder.Bottom)
                    Next
                End If
            Next
            For Each Wall In Q.Groundwalls
                ' The ground runs back in two sections: to GROUNDDEPTH, then from GROUNDSECDEPTH to
                ' its full depth.
                If CInt(Wall.X) \ 1000 = J Then
                    SetBox(Vertices, I, Wall, Wall.Top, Wall.Top, GROUNDCLOSENESS, GROUNDDEPTH, GROUNDVTXCOUNT \ 12)
                    SetBox(Vertices, I, Wall, Wall.Top, Wall.Top, GROUNDSECDEPTH, GROUNDFULLDEPTH, GROUNDVTXCOUNT \ 12)
                End If
            Next
            ' Fences are thin panels, each written with both windings so either side faces out.
            For Each Backdrop In Q.ForeFences
                If CInt(Backdrop.X) \ 1000 = J Then
                    SetPanel(Vertices, I, Backdrop, FENCECLOSENESS, FENCECLOSENESS)
                    SetPanel(Vertices, I, New RectangleF(Backdrop.Left, Backdrop.Top, Backdrop.Width, 0), FENCECLOSENESS, FENCEDEPTH)
                End If
            Next
            For Each Backdrop In Q.AftFences
                If CInt(Backdrop.X) \ 1000 = J Then SetPanel(Vertices, I, Backdrop, FENCEDEPTH, FENCEDEPTH)
            Next
            For Each Backdrop In Q.FieldFences
                ' A field fence lies flat along its top, from the fore fences back to the aft ones.
                If CInt(Backdrop.X) \ 1000 = J Then SetPanel(Vertices, I, New RectangleF(Backdrop.Left, Backdrop.Top, Backdrop.Width, 0), FENCECLOSENESS, FENCEDEPTH)
            Next
            For Each Wall In Q.Crates
                If CInt(Wall.X) \ 1000 = J Then SetBox(Vertices, I, Wall, Wall.Top, Wall.Top, CRATECLOSENESS, CRATEDEPTH, CRATEVTXCOUNT \ 6)
            Next
            For Each Wall In Q.Backcrates
                If CInt(Wall.X) \ 1000 = J Then SetBox(Vertices, I, Wall, Wall.Top, Wall.Top, BACKCRATECLOSENESS, BACKCRATEDEPTH, BACKCRATEVTXCOUNT \ 6)
            Next
            For Each Backdrop In Q.EyeBeams
                ' An eye beam is cut into EYEBEAMVTXCOUNT / 12 strips across, each with a face at the
                ' front and one at the back.
                If CInt(Backdrop.X) \ 1000 = J Then
                    Dim SW As Single = Backdrop.Width / (EYEBEAMVTXCOUNT \ 12)
                    For K = 0 To EYEBEAMVTXCOUNT \ 12 - 1
                        Dim Strip As New RectangleF(Backdrop.Left + K * SW, Backdrop.Top, SW, Backdrop.Height)
                        SetBox(Vertices, I, Strip, Strip.Top, Strip.Top, EYEBEAMCLOSENESS, EYEBEAMDEPTH, 1)
                        SetBox(Vertices, I, Strip, Strip.Top, Strip.Top, EYEBEAMDEPTH, EYEBEAMDEPTH, 1)
                    Next
                End If
            Next
            For Each Backdrop In Q.CrossStays
                If CInt(Backdrop.X) \ 1000 = J Then SetBox(Vertices, I, Backdrop, Backdrop.Top, Backdrop.Top, CROSSSTAYCLOSENESS, CROSSSTAYDEPTH, CROSSSTAYVTXCOUNT \ 6)
            Next
            NormalizeTriangles(Vertices, PrimitiveType.TriangleList)
            VxBs(J).Unlock()
        Next
    End Sub

    ''' <summary>
    ''' Writes one face as two triangles at I, in the order the other buffers use: A (top left), B
    ''' (bottom left), C (top right), D (bottom right), then C, B again; I moves on by six.
    ''' </summary>
    Private Sub SetQuad(ByVal Vs() As CustomVertex.PositionNormalTextured, ByRef I As Integer, ByVal A As Vector3, ByVal B As Vector3, ByVal C As Vector3, ByVal D As Vector3)
        Vs(I) = New CustomVertex.PositionNormalTextured(A.X, A.Y, A.Z, 0, 0, 0, 0, 0)
        Vs(I + 1) = New CustomVertex.PositionNormalTextured(B.X, B.Y, B.Z, 0, 0, 0, 0, 1)
        Vs(I + 2) = New CustomVertex.PositionNormalTextured(C.X, C.Y, C.Z, 0, 0, 0, 1, 0)
        Vs(I + 3) = New CustomVertex.PositionNormalTextured(D.X, D.Y, D.Z, 0, 0, 0, 1, 1)
        Vs(I + 4) = Vs(I + 2)
        Vs(I + 5) = Vs(I + 1)
        I += 6
    End Sub

    ''' <summary>
    ''' Writes the first Faces faces of the box over R from z = Zn to Zf, in this order: front
    ''' (at Zn), top, left, right, bottom, back. The top runs from LeftTop on the left to RightTop
    ''' on the right, so a sloped top gives a trapezoid.
    ''' </summary>
    Private Sub SetBox(ByVal Vs() As CustomVertex.PositionNormalTextured, ByRef I As Integer, ByVal R As RectangleF, ByVal LeftTop As Single, ByVal RightTop As Single, ByVal Zn As Single, ByVal Zf As Single, ByVal Faces As Integer)
        Dim LTn As New Vector3(R.Left, LeftTop, Zn), LTf As New Vector3(R.Left, LeftTop, Zf)
        Dim RTn As New Vector3(R.Right, RightTop, Zn), RTf As New Vector3(R.Right, RightTop, Zf)
        Dim LBn As New Vector3(R.Left, R.Bottom, Zn), LBf As New Vector3(R.Left, R.Bottom, Zf)
        Dim RBn As New Vector3(R.Right, R.Bottom, Zn), RBf As New Vector3(R.Right, R.Bottom, Zf)
        If Faces >= 1 Then SetQuad(Vs, I, LTn, LBn, RTn, RBn)
        If Faces >= 2 Then SetQuad(Vs, I, LTf, LTn, RTf, RTn)
        If Faces >= 3 Then SetQuad(Vs, I, LTf, LBf, LTn, LBn)
        If Faces >= 4 Then SetQuad(Vs, I, RTn, RBn, RTf, RBf)
        If Faces >= 5 Then SetQuad(Vs, I, LBn, LBf, RBn, RBf)
        If Faces >= 6 Then SetQuad(Vs, I, RTf, RBf, LTf, LBf)
    End Sub

    ''' <summary>
    ''' Writes a thin panel over R from z = Zn to Zf twice, the second time with the opposite
    ''' winding; twelve vertices.
    ''' </summary>
    Private Sub SetPanel(ByVal Vs() As CustomVertex.PositionNormalTextured, ByRef I As Integer, ByVal R As RectangleF, ByVal Zn As Single, ByVal Zf As Single)
        SetQuad(Vs, I, New Vector3(R.Left, R.Top, Zf), New Vector3(R.Left, R.Bottom, Zn), New Vector3(R.Right, R.Top, Zf), New Vector3(R.Right, R.Bottom, Zn))
        SetQuad(Vs, I, New Vector3(R.Right, R.Top, Zf), New Vector3(R.Right, R.Bottom, Zn), New Vector3(R.Left, R.Top, Zf), New Vector3(R.Left, R.Bottom, Zn))
    End Sub

    ''' <summary>
    ''' Writes the upright sides of a prism whose corners, in x and z, are Cx and Cz: one face from
    ''' each corner to the next and from the last back to the first, between Top and Bottom.
    ''' </summary>
    Private Sub SetPrism(ByVal Vs() As CustomVertex.PositionNormalTextured, ByRef I As Integer, ByVal Cx() As Single, ByVal Cz() As Single, ByVal Top As Single, ByVal Bottom As Single)
        Dim N As Integer
        For K As Integer = 0 To Cx.Length - 1
            N = (K + 1) Mod Cx.Length
            SetQuad(Vs, I, New Vector3(Cx(K), Top, Cz(K)), New Vector3(Cx(K), Bottom, Cz(K)), New Vector3(Cx(N), Top, Cz(N)), New Vector3(Cx(N), Bottom, Cz(N)))
        Next
    End Sub

    ''' <summary>
    ''' Corner K of a bulb's five-sided disc, on the ellipse that fits its rectangle, starting at
    ''' the top and going round by fifths of a turn.
    ''' </summary>
    Private Function BulbCorner(ByVal R As RectangleF, ByVal Ctr As Vector3, ByVal K As Integer) As CustomVertex.PositionNormalTextured
        Dim A As Single = 2 * PiFifth * K - PiHalf
        Return New CustomVertex.PositionNormalTextured(Ctr.X + CSng(Math.Cos(A)) * R.Width / 2, Ctr.Y + CSng(Math.Sin(A)) * R.Height / 2, Ctr.Z, 0, 0, 0, 0.5F + CSng(Math.Cos(A)) / 2, 0.5F + CSng(Math.Sin(A)) / 2)
    End Function

End Class
End Namespace
