' Builds and draws the weapon-select screen from one shared vertex buffer of pre-transformed,
' textured screen-space vertices. SetupWeaponSelect locks TextBfr and writes three things: a
' 48-character title row from CusText(0) at vertices 0 to 287, then thirty icon quads showing
' bullet and weapon ownership, then a pointer triangle, and unlocks. RenderWeaponSelect rebuilds
' that buffer on every call, so the screen follows the current Player fields and Selexion. It then
' draws the buffer twice: the text with BlockFont, and the icons with Bitmech(39). SetupSaveFonts
' uses the same glyph layout but fills eight CusText rows.
Option Strict On
Option Explicit On
Option Infer On

Imports System.Drawing.Text
Imports System.Runtime.InteropServices

Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Namespace Project3
Partial Public Class Form1
    Inherits Form
    'Device for the windows

    'Vertex Buffer for 2D Text render

    'Textspots list with array for the text

    'Player Object

    'Selection variable

    Private Sub SetupSaveFonts(ByVal vs As CustomVertex.TransformedColoredTextured(), ByVal vxbf As VertexBuffer, ByVal D9 As Device)
        ' Lays out up to eight rows of up to 48 characters from CusText as quads of six vertices
        ' each, so row iZ starts at vertex iZ*288 and the locked buffer must hold at least 2304
        ' vertices. The incoming vs is replaced by the locked array, so the writes land in the
        ' buffer and not in the caller's array.
        Dim Frame As Single = 16.0F 'Not one pixel unit, but 16 pixels because the bit cells are 16 x 16 pixels
        Dim Frmini As Single = 0.125F '1/8th of the sheet or 16 sqs worth total
        Dim Frmfin As Single = 0.0625F '1/16th of the sheet, the width of one cell

        Dim stream As System.Array

        ' Locking from offset 0 with size 0 exposes the whole buffer as an array. It must be
        ' unlocked before the device draws from it.
        stream = vxbf.Lock(0, LockFlags.None)

        vs = CType(stream, CustomVertex.TransformedColoredTextured())

        Dim ichar As Integer, iZ As Integer, iy As Integer, ix As Integer, charCode As Integer

        For iZ = 0 To 7
            ' Math.Min caps a row at 48 glyphs. An empty string gives an upper bound of -1, so the
            ' row is skipped. Slots past a string's end are not rewritten and keep what the buffer
            ' already held.
            For ichar = 0 To Math.Min(47, CusText(iZ).Length - 1)
                'Set into x and y coords for the pixel ratio, but will need to use for the value transl
                charCode = Convert.ToInt32(CusText(iZ).Chars(ichar))
                ' The glyph sheet is 16 cells wide and 8 high. For 'A' (code 65), iy = 4 and ix =
                ' 1, so the cell spans u 0.0625 to 0.125 and v 0.5 to 0.625. Codes of 128 or more
                ' give v of 1 or more, which is past the sheet.
                iy = charCode \ 16 '128 \ 16
                ix = charCode Mod 16

                'Items going counterclockwise
                vs(iZ * 288 + (ichar * 6)) = New CustomVertex.TransformedColoredTextured(Frame * ichar, Frame * iZ, 0.0F, 1.0F, &HFFFFFFFF, ix / 16.0F, iy / 8.0F) 'Pos initial triangle
                ' The first triangle is top-left, bottom-left, top-right. The colours run from
                ' white at the top-left to grey at the bottom-right, giving each glyph a shaded
                ' look.
                vs(iZ * 288 + (ichar * 6 + 1)) = New CustomVertex.TransformedColoredTextured(Frame * ichar, Frame * (iZ + 1), 0.0F, 1.0F, &HFFDDDDDD, ix / 16.0F, (iy / 8.0F) + Frmini) 'The other triangle of the square
                vs(iZ * 288 + (ichar * 6 + 2)) = New CustomVertex.TransformedColoredTextured(Frame * (ichar + 1), Frame * iZ, 0.0F, 1.0F, &HFFDDDDDD, (ix / 16.0F) + Frmfin, iy / 8.0F)
                vs(iZ * 288 + (ichar * 6 + 3)) = New CustomVertex.TransformedColoredTextured(Frame * (ichar + 1), Frame * (iZ + 1), 0.0F, 1.0F, &HFF888888, (ix / 16.0F) + Frmfin, (iy / 8.0F) + Frmini)
                ' A triangle list shares no vertices, so the second triangle (bottom-right,
                ' top-right, bottom-left) copies two corners already built.
                vs(iZ * 288 + (ichar * 6 + 4)) = vs(iZ * 288 + (ichar * 6 + 2))
                vs(iZ * 288 + (ichar * 6 + 5)) = vs(iZ * 288 + (ichar * 6 + 1))
            Next ichar
        Next iZ

        ' Unlocking commits the written vertices so later DrawPrimitives calls can read them.
        vxbf.Unlock()
    End Sub

    ''' <summary>
    ''' Writes the title row, three columns of ten icons and the selection arrow into the locked
    ''' buffer. The title row uses the same glyph math as SetupSaveFonts, but only for row 0. Each
    ''' icon's colour encodes whether the item is owned and whether it is the current one. Every
    ''' call rebuilds the whole layout from Player and Selexion.
    ''' </summary>
    Private Sub SetupWeaponSelect(ByVal vs As CustomVertex.TransformedColoredTextured(), ByVal vxbf As VertexBuffer, ByVal D9 As Device)
        Dim Frame As Single = 16.0F 'Not one pixel unit, but 16 pixels because the bit cells are 16 x 16 pixels
        Dim Frmini As Single = 0.125F '1/8th of the sheet or 16 sqs worth total
        Dim Frmfin As Single = 0.0625F '1/16th of the sheet, the width of one cell

        ' frameHDiv is both the icon edge length and the vertical pitch between icon rows.
        Dim frameHDiv As Single = FRAMEDIVCONST
        Dim stream As System.Array

        stream = vxbf.Lock(0, LockFlags.None)

        vs = CType(stream, CustomVertex.TransformedColoredTextured())

        Dim ichar As Integer, iZ As Integer, iy As Integer, ix As Integer, charCode As Integer

        ' Only the first CusText row is laid out here, and it fills vertices 0 to 287.
        iZ = 0
        For ichar = 0 To Math.Min(47, CusText(iZ).Length - 1)
            'Set into x and y coords for the pixel ratio, but will need to use for the value transl
            charCode = Convert.ToInt32(CusText(iZ).Chars(ichar))
            iy = charCode \ 16 '128 \ 16
            ix = charCode Mod 16

            'Items going counterclockwise
            vs(6 * ichar) = New CustomVertex.TransformedColoredTextured(Frame * ichar, Frame * iZ, 0.0F, 1.0F, &HFFFFFFFF, ix / 16.0F, iy / 8.0F) 'Pos initial triangle
            vs(6 * ichar + 1) = New CustomVertex.TransformedColoredTextured(Frame * ichar, Frame * (iZ + 1), 0.0F, 1.0F, &HFFDDDDDD, ix / 16.0F, (iy / 8.0F) + Frmini) 'The other triangle of the square
            vs(6 * ichar + 2) = New CustomVertex.TransformedColoredTextured(Frame * (ichar + 1), Frame * iZ, 0.0F, 1.0F, &HFFDDDDDD, (ix / 16.0F) + Frmfin, iy / 8.0F)
            vs(6 * ichar + 3) = New CustomVertex.TransformedColoredTextured(Frame * (ichar + 1), Frame * (iZ + 1), 0.0F, 1.0F, &HFF888888, (ix / 16.0F) + Frmfin, (iy / 8.0F) + Frmini)
            vs(6 * ichar + 4) = vs(6 * ichar + 2)
            vs(6 * ichar + 5) = vs(6 * ichar + 1)
        Next ichar

        Dim offset As Integer

        ' 288 is 48 glyphs times six vertices, the first vertex after the title row.
        ' RenderWeaponSelect's byte offset for the icon draw points here.
        offset = 288

        ' Each pass fills one screen row in all three columns: bullet iZ at x 100, weapon iZ at x
        ' 384 and weapon 10+iZ at x 668.
        For iZ = 0 To 9
            ' There are four colour cases. Owned and current is bright, with a yellow first corner
            ' for bullets. Owned but not current is grey. Not owned but current is dark red.
            ' Neither is near-black.
            If Player.OwnedBullets(iZ) Then
                If iZ = Player.BulletType Then
                    ' The bullet icons take u from 0 to LOWGRAVITY and the 1/16 band of v for row
                    ' iZ. For iZ = 3, that is v 0.1875 to 0.25, drawn from y = 100 + 3*frameHDiv.
                    vs(offset + (6 * iZ)) = New CustomVertex.TransformedColoredTextured(100.0F, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFFFFFF00, 0.0F, iZ / 16.0F)
                    vs(offset + (6 * iZ + 1)) = New CustomVertex.TransformedColoredTextured(100.0F, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFFFFFFFF, 0.0F, (iZ + 1) / 16.0F)
                    vs(offset + (6 * iZ + 2)) = New CustomVertex.TransformedColoredTextured(100.0F + frameHDiv, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFFFFFFFF, LOWGRAVITY, iZ / 16.0F)
                    vs(offset + (6 * iZ + 3)) = New CustomVertex.TransformedColoredTextured(100.0F + frameHDiv, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFFFFFFFF, LOWGRAVITY, (iZ + 1) / 16.0F)
                Else
                    vs(offset + 6 * iZ) = New CustomVertex.TransformedColoredTextured(100.0F, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFF888888, 0.0F, iZ / 16.0F)
                    vs(offset + (6 * iZ + 1)) = New CustomVertex.TransformedColoredTextured(100.0F, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFF888888, 0.0F, (iZ + 1) / 16.0F)
                    vs(offset + (6 * iZ + 2)) = New CustomVertex.TransformedColoredTextured(100.0F + frameHDiv, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFF888888, LOWGRAVITY, iZ / 16.0F)
                    vs(offset + (6 * iZ + 3)) = New CustomVertex.TransformedColoredTextured(100.0F + frameHDiv, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFF888888, LOWGRAVITY, (iZ + 1) / 16.0F)
                End If
            Else
                If iZ = Player.BulletType Then
                    vs(offset + (6 * iZ)) = New CustomVertex.TransformedColoredTextured(100.0F, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFF991111, 0.0F, iZ / 16.0F)
                    vs(offset + (6 * iZ + 1)) = New CustomVertex.TransformedColoredTextured(100.0F, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFF991111, 0.0F, (iZ + 1) / 16.0F)
                    vs(offset + 6 * iZ + 2) = New CustomVertex.TransformedColoredTextured(100.0F + frameHDiv, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFF991111, LOWGRAVITY, iZ / 16.0F)
                    vs(offset + (6 * iZ + 3)) = New CustomVertex.TransformedColoredTextured(100.0F + frameHDiv, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFF991111, LOWGRAVITY, (iZ + 1) / 16.0F)
                Else
                    vs(offset + 6 * iZ) = New CustomVertex.TransformedColoredTextured(100.0F, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFF111111, 0.0F, iZ / 16.0F)
                    vs(offset + (6 * iZ + 1)) = New CustomVertex.TransformedColoredTextured(100.0F, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFF111111, 0.0F, (iZ + 1) / 16.0F)
                    vs(offset + 6 * iZ + 2) = New CustomVertex.TransformedColoredTextured(100.0F + frameHDiv, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFF111111, LOWGRAVITY, iZ / 16.0F)
                    vs(offset + (6 * iZ + 3)) = New CustomVertex.TransformedColoredTextured(100.0F + frameHDiv, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFF111111, LOWGRAVITY, (iZ + 1) / 16.0F)
                End If
            End If


            ' Only corners 0 to 3 differ between the colour cases, so the two shared corners are
            ' copied once after the branch.
            vs(offset + (6 * iZ + 4)) = vs(offset + (6 * iZ + 2))
            vs(offset + (6 * iZ + 5)) = vs(offset + (6 * iZ + 1))

            ' Weapon icons start GROUNDVTXCOUNT vertices after the bullet column and sample u from
            ' LOWGRAVITY to 0.5 of the same icon sheet.
            If Player.OwnedWeapons(iZ) Then
                If iZ = Player.WeaponType Then
                    vs(offset + GROUNDVTXCOUNT + (6 * iZ)) = New CustomVertex.TransformedColoredTextured(384.0F, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFFFFFFFF, LOWGRAVITY, iZ / 16.0F)
                    vs(offset + GROUNDVTXCOUNT + (6 * iZ + 1)) = New CustomVertex.TransformedColoredTextured(384.0F, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFFFFFFFF, LOWGRAVITY, (iZ + 1) / 16.0F)
                    vs(offset + GROUNDVTXCOUNT + (6 * iZ + 2)) = New CustomVertex.TransformedColoredTextured(384.0F + frameHDiv, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFFFFFFFF, 0.5F, iZ / 16.0F)
                    vs(offset + GROUNDVTXCOUNT + (6 * iZ + 3)) = New CustomVertex.TransformedColoredTextured(384.0F + frameHDiv, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFFFFFFFF, 0.5F, (iZ + 1) / 16.0F)
                Else
                    vs(offset + GROUNDVTXCOUNT + (6 * iZ)) = New CustomVertex.TransformedColoredTextured(384.0F, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFF888888, LOWGRAVITY, iZ / 16.0F)
                    vs(offset + GROUNDVTXCOUNT + (6 * iZ + 1)) = New CustomVertex.TransformedColoredTextured(384.0F, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFF888888, LOWGRAVITY, (iZ + 1) / 16.0F)
                    vs(offset + GROUNDVTXCOUNT + (6 * iZ + 2)) = New CustomVertex.TransformedColoredTextured(384.0F + frameHDiv, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFF888888, 0.5F, iZ / 16.0F)
                    vs(offset + GROUNDVTXCOUNT + (6 * iZ + 3)) = New CustomVertex.TransformedColoredTextured(384.0F + frameHDiv, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFF888888, 0.5F, (iZ + 1) / 16.0F)
                End If
            Else
                If iZ = Player.WeaponType Then
                    vs(offset + GROUNDVTXCOUNT + (6 * iZ)) = New CustomVertex.TransformedColoredTextured(384.0F, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFF551111, LOWGRAVITY, iZ / 16.0F)
                    vs(offset + GROUNDVTXCOUNT + (6 * iZ + 1)) = New CustomVertex.TransformedColoredTextured(384.0F, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFF551111, LOWGRAVITY, (iZ + 1) / 16.0F)
                    vs(offset + GROUNDVTXCOUNT + (6 * iZ + 2)) = New CustomVertex.TransformedColoredTextured(384.0F + frameHDiv, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFF551111, 0.5F, iZ / 16.0F)
                    vs(offset + GROUNDVTXCOUNT + (6 * iZ + 3)) = New CustomVertex.TransformedColoredTextured(384.0F + frameHDiv, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFF551111, 0.5F, (iZ + 1) / 16.0F)
                Else
                    vs(offset + GROUNDVTXCOUNT + (6 * iZ)) = New CustomVertex.TransformedColoredTextured(384.0F, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFF111111, LOWGRAVITY, iZ / 16.0F)
                    vs(offset + GROUNDVTXCOUNT + (6 * iZ + 1)) = New CustomVertex.TransformedColoredTextured(384.0F, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFF111111, LOWGRAVITY, (iZ + 1) / 16.0F)
                    vs(offset + GROUNDVTXCOUNT + (6 * iZ + 2)) = New CustomVertex.TransformedColoredTextured(384.0F + frameHDiv, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFF111111, 0.5F, iZ / 16.0F)
                    vs(offset + GROUNDVTXCOUNT + (6 * iZ + 3)) = New CustomVertex.TransformedColoredTextured(384.0F + frameHDiv, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFF111111, 0.5F, (iZ + 1) / 16.0F)
                End If
            End If


            ' This duplicates the corners to finish the weapon quad as two triangles.
            vs(offset + GROUNDVTXCOUNT + (6 * iZ + 4)) = vs(offset + GROUNDVTXCOUNT + (6 * iZ + 2))
            vs(offset + GROUNDVTXCOUNT + (6 * iZ + 5)) = vs(offset + GROUNDVTXCOUNT + (6 * iZ + 1))


            ' The third column shows weapon indices 10 to 19 on the same ten screen rows. It
            ' samples u from 0.5 to 0.75, and its vertices start 2*GROUNDVTXCOUNT past the icon
            ' base.
            If Player.OwnedWeapons(10 + iZ) Then
                If (10 + iZ) = Player.WeaponType Then
                    vs(offset + GROUNDVTXCOUNT * 2 + (6 * iZ)) = New CustomVertex.TransformedColoredTextured(668.0F, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFFFFFFFF, 0.5F, iZ / 16.0F)
                    vs(offset + GROUNDVTXCOUNT * 2 + (6 * iZ + 1)) = New CustomVertex.TransformedColoredTextured(668.0F, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFFFFFFFF, 0.5F, (iZ + 1) / 16.0F)
                    vs(offset + GROUNDVTXCOUNT * 2 + (6 * iZ + 2)) = New CustomVertex.TransformedColoredTextured(668.0F + frameHDiv, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFFFFFFFF, 0.75F, iZ / 16.0F)
                    vs(offset + GROUNDVTXCOUNT * 2 + (6 * iZ + 3)) = New CustomVertex.TransformedColoredTextured(668.0F + frameHDiv, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFFFFFFFF, 0.75F, (iZ + 1) / 16.0F)
                Else
                    vs(offset + GROUNDVTXCOUNT * 2 + (6 * iZ)) = New CustomVertex.TransformedColoredTextured(668.0F, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFF888888, 0.5F, iZ / 16.0F)
                    vs(offset + GROUNDVTXCOUNT * 2 + (6 * iZ + 1)) = New CustomVertex.TransformedColoredTextured(668.0F, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFF888888, 0.5F, (iZ + 1) / 16.0F)
                    vs(offset + GROUNDVTXCOUNT * 2 + (6 * iZ + 2)) = New CustomVertex.TransformedColoredTextured(668.0F + frameHDiv, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFF888888, 0.75F, iZ / 16.0F)
                    vs(offset + GROUNDVTXCOUNT * 2 + (6 * iZ + 3)) = New CustomVertex.TransformedColoredTextured(668.0F + frameHDiv, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFF888888, 0.75F, (iZ + 1) / 16.0F)
                End If
            Else
                If (10 + iZ) = Player.WeaponType Then
                    vs(offset + GROUNDVTXCOUNT * 2 + (6 * iZ)) = New CustomVertex.TransformedColoredTextured(668.0F, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFF551111, 0.5F, iZ / 16.0F)
                    vs(offset + GROUNDVTXCOUNT * 2 + (6 * iZ + 1)) = New CustomVertex.TransformedColoredTextured(668.0F, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFF551111, 0.5F, (iZ + 1) / 16.0F)
                    vs(offset + GROUNDVTXCOUNT * 2 + (6 * iZ + 2)) = New CustomVertex.TransformedColoredTextured(668.0F + frameHDiv, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFF551111, 0.75F, iZ / 16.0F)
                    vs(offset + GROUNDVTXCOUNT * 2 + (6 * iZ + 3)) = New CustomVertex.TransformedColoredTextured(668.0F + frameHDiv, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFF551111, 0.75F, (iZ + 1) / 16.0F)
                Else
                    vs(offset + GROUNDVTXCOUNT * 2 + (6 * iZ)) = New CustomVertex.TransformedColoredTextured(668.0F, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFF111111, 0.5F, iZ / 16.0F)
                    vs(offset + GROUNDVTXCOUNT * 2 + (6 * iZ + 1)) = New CustomVertex.TransformedColoredTextured(668.0F, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFF111111, 0.5F, (iZ + 1) / 16.0F)
                    vs(offset + GROUNDVTXCOUNT * 2 + (6 * iZ + 2)) = New CustomVertex.TransformedColoredTextured(668.0F + frameHDiv, 100.0F + frameHDiv * iZ, 0.0F, 1.0F, &HFF111111, 0.75F, iZ / 16.0F)
                    vs(offset + GROUNDVTXCOUNT * 2 + (6 * iZ + 3)) = New CustomVertex.TransformedColoredTextured(668.0F + frameHDiv, 100.0F + frameHDiv * (iZ + 1), 0.0F, 1.0F, &HFF111111, 0.75F, (iZ + 1) / 16.0F)
                End If
            End If

            ' This completes the second triangle of the quad for weapon 10+iZ.
            vs(offset + GROUNDVTXCOUNT * 2 + (6 * iZ + 4)) = vs(offset + GROUNDVTXCOUNT * 2 + (6 * iZ + 2))
            vs(offset + GROUNDVTXCOUNT * 2 + (6 * iZ + 5)) = vs(offset + GROUNDVTXCOUNT * 2 + (6 * iZ + 1))
        Next iZ

        ' x stays 0 if Selexion is not 0, 1 or 2, because Select Case has no Else branch.
        Dim x As Single
        ' Each Selexion value moves the arrow over the left edge of its column, at the same x
        ' values the icon quads use.
        Select Case Selexion
            Case 0
                x = 100.0F
            Case 1
                x = 384.0F
            Case 2
                x = 668.0F
        End Select

        'The floating arrow, a single triangle
        vs(offset + 60 * 3) = New CustomVertex.TransformedColoredTextured(x, 70.0F, 0.0F, 1.0F, &HFFFFFFFF, 0.5F, 0.5F)
        ' The arrow is written at offset+180, the vertex right after thirty six-vertex quads. All
        ' three corners sample the single texel at (0.5, 0.5), so the arrow shows one colour from
        ' the icon texture.
        vs(offset + 60 * 3 + 1) = New CustomVertex.TransformedColoredTextured(x + FRAMEDIVCONST, 70.0F, 0.0F, 1.0F, &HFFFFFFFF, 0.5F, 0.5F)
        ' The tip sits 20 pixels below the top edge, at x+16, so the arrow points down at the
        ' column.
        vs(offset + 60 * 3 + 2) = New CustomVertex.TransformedColoredTextured(x + 16.0F, 90.0F, 0.0F, 1.0F, &HFFFFFFFF, 0.5F, 0.5F)

        ' This unlock must come before RenderWeaponSelect draws, because a locked buffer cannot be
        ' used as a stream source.
        vxbf.Unlock()
    End Sub

    ''' <summary>
    ''' Renders one frame of the selection screen. It clears to BurlyWood, turns off depth writes
    ''' and turns on alpha blending, then rebuilds the vertices so they match the current state. It
    ''' draws the title glyphs first, then the icons and arrow from the same buffer with a second
    ''' texture, and presents the frame.
    ''' </summary>
    Private Sub RenderWeaponSelect()
        'Clearing the BackBuffer 
        D9.Clear(ClearFlags.Target Or ClearFlags.ZBuffer, Color.BurlyWood, 1.0F, 0)

        ' Everything from here to EndScene forms a single scene, and Present shows it afterwards.
        D9.BeginScene()

        'Below are 2 lines that make a sort of 2D like view instead of 3D like
        D9.RenderState.ZBufferWriteEnable = False
        'Turned on for transparency
        D9.RenderState.AlphaBlendEnable = True

        ' The vertex rebuild must complete, and unlock, before either draw reads TextBfr.
        SetupWeaponSelect(Textspots, TextBfr, D9)

        'Text frame setup mostly
        D9.SetTexture(0, BlockFont)
        ' The vertex format must match the struct the buffer was filled with. These vertices are
        ' already in screen space, so no transform is applied.
        D9.VertexFormat = CustomVertex.TransformedColoredTextured.Format
        D9.SetStreamSource(0, TextBfr, 0)
        ' 2 * 48 = 96 triangles, which is 288 vertices: exactly the single title row and nothing
        ' from the icon region.
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, 2 * 48)


        'The icons and the arrow, drawn as a triangle list from after the text vertices
        D9.SetTexture(0, Bitmech(39))
        ' The stream offset is in bytes: the size of one vertex struct times 288. Vertex 0 of the
        ' next draw is therefore buffer vertex 288.
        D9.SetStreamSource(0, TextBfr, Marshal.SizeOf(CObj(TCVertex)) * (6 * 48))
        ' 61 triangles read 183 vertices from that base, which covers indices 0 to 182 and so
        ' reaches through the arrow's last corner at offset+182.
        D9.DrawPrimitives(PrimitiveType.TriangleList, 0, (3 * 20) + 1)

        ' The scene must end before Present, or the frame is not shown.
        D9.EndScene()

        'Draw onto the screen, close the surface.
        D9.Present()
    End Sub
End Class
End Namespace
