' Rebuilds the contents of a Direct3D vertex buffer as a triangle list. It covers every entry in
' Q.Mobilewalls, Q.Conveyors, Q.RTDs and Q.Pneumos, then adds one quad for Upgrade when its width
' is positive. A single running index carries through the loops in that fixed order, so each kind
' of item fills a contiguous run of the buffer. Walls and conveyors take 30 vertices each, RTD and
' Pneumo entries 96 each, and Upgrade 6 at the end. Conveyor texture offsets and the Upgrade
' quad's depth are recomputed from Tick, so those parts change from call to call. Once all
' vertices are written, NormalizeTriangles runs over the array while the buffer is still locked,
' and then the buffer is unlocked.
Imports Microsoft.DirectX.Direct3D
Imports Microsoft.DirectX
Imports System.Math
Imports Microsoft.DirectX.Direct3DX
Imports Microsoft.DirectX.DirectSound
Imports Microsoft.DirectX.AudioVideoPlayback

Namespace Project3
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The buffer passed in must have been created over CustomVertex.PositionNormalTextured. It
    ''' must also hold at least 30 × (walls + conveyors) + 96 × (RTD entries + Pneumo entries)
    ''' vertices, plus 6 more when Upgrade.Width &gt; 0. For example, 2 walls, 1 conveyor, 1 RTD
    ''' entry and no upgrade need 30 × 3 + 96 = 186 slots. Fewer slots make an assignment throw
    ''' IndexOutOfRangeException while the buffer is locked. Slots past the last one written are not
    ''' touched here. D9 is not read by the body.
    ''' </summary>
    Private Sub SetDynamicBufferData(ByVal vxbf As VertexBuffer, ByVal D9 As Direct3D.Device)
        ' Locks the whole buffer (offset 0, no flags) for writing and receives it as an array.
        ' Every assignment below goes into that array, and the lock is held until the Unlock at
        ' the very end.
        Dim InData As System.Array = vxbf.Lock(0, 0)
        ' Running vertex index shared by every loop. It starts at 0 and is never reset, so each
        ' section begins exactly where the previous one stopped. Any drawing that picks sub-ranges
        ' out of this buffer depends on that order and on the per-item counts.
        Dim i As Integer
        ' Added to the z of the wall vertices that lie on the near plane. Nothing in this method
        ' changes it from 0, so those vertices sit at z = 0.
        Dim incz As Single = 0.0!

        ' The cast succeeds only if the locked array really holds PositionNormalTextured elements.
        ' Each constructor call below takes x, y, z, then a normal's x, y, z, then the texture u,
        ' v. Every normal is written as zero.
        Dim Vertices() As CustomVertex.PositionNormalTextured = CType(InData, CustomVertex.PositionNormalTextured())
        ' Each wall becomes an open-backed box: one face at the near plane plus four side faces.
        ' That is 10 triangles, written to slots i through i+29.
        For Each MobileWall In Q.Mobilewalls
            ' Slots i to i+5 are two triangles, (Left,Top)(Left,Bottom)(Right,Top) and
            ' (Right,Bottom)(Right,Top)(Left,Bottom), covering Loc at z = 0 with the full texture,
            ' u and v from 0 to 1. They share the diagonal from (Right,Top) to (Left,Bottom), so
            ' the rectangle has no gap.
            Vertices(i) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Left, MobileWall.Loc.Top, 0.0F + incz, 0, 0, 0, 0, 0)
            Vertices(i + 1) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Left, MobileWall.Loc.Bottom, 0.0F + incz, 0, 0, 0, 0, 1)
            Vertices(i + 2) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Right, MobileWall.Loc.Top, 0.0F + incz, 0, 0, 0, 1, 0)
            Vertices(i + 3) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Right, MobileWall.Loc.Bottom, 0.0F + incz, 0, 0, 0, 1, 1)

            Vertices(i + 4) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Right, MobileWall.Loc.Top, 0.0F + incz, 0, 0, 0, 1, 0)
            Vertices(i + 5) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Left, MobileWall.Loc.Bottom, 0.0F + incz, 0, 0, 0, 0, 1)
            ' From slot i+6 the triangles join the near plane to z = 100. Slots 6–11 form the top
            ' edge, 12–17 the left edge, 18–23 the right edge and 24–29 the bottom edge. No face
            ' is written at z = 100, so the box is 100 deep and open at the far end.
            Vertices(i + 6) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Left, MobileWall.Loc.Top, 0.0F + incz, 0, 0, 0, 0, 0)
            Vertices(i + 7) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Right, MobileWall.Loc.Top, 0.0F + incz, 0, 0, 0, 0, 1)


            Vertices(i + 8) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Left, MobileWall.Loc.Top, 100.0F, 0, 0, 0, 1, 0)
            Vertices(i + 9) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Right, MobileWall.Loc.Top, 100.0F, 0, 0, 0, 1, 1)
            Vertices(i + 10) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Left, MobileWall.Loc.Top, 100.0F, 0, 0, 0, 1, 0)
            Vertices(i + 11) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Right, MobileWall.Loc.Top, 0.0F + incz, 0, 0, 0, 0, 1)
            Vertices(i + 12) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Left, MobileWall.Loc.Top, 0.0F + incz, 0, 0, 0, 0, 0)
            Vertices(i + 13) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Left, MobileWall.Loc.Top, 100.0F, 0, 0, 0, 1, 0)
            Vertices(i + 14) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Left, MobileWall.Loc.Bottom, 0.0F + incz, 0, 0, 0, 0, 1)

            ' Some slots here and in the loops below are addressed through named constants instead
            ' of literals. Their values decide where these vertices land, so they must keep
            ' matching the gap between the neighbouring literal offsets, or a slot is skipped or
            ' overwritten.
            Vertices(i + BULBVTXCOUNT) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Left, MobileWall.Loc.Bottom, 100.0F, 0, 0, 0, 1, 1)
            Vertices(i + 16) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Left, MobileWall.Loc.Bottom, 0.0F + incz, 0, 0, 0, 0, 1)
            Vertices(i + SHOULDER) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Left, MobileWall.Loc.Top, 100.0F, 0, 0, 0, 1, 0)
            Vertices(i + 18) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Right, MobileWall.Loc.Top, 0.0F + incz, 0, 0, 0, 1, 0)
            Vertices(i + 19) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Right, MobileWall.Loc.Bottom, 0.0F + incz, 0, 0, 0, 1, 1)
            Vertices(i + 20) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Right, MobileWall.Loc.Top, 100.0F, 0, 0, 0, 0, 0)
            Vertices(i + 21) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Right, MobileWall.Loc.Bottom, 100.0F, 0, 0, 0, 0, 1)
            Vertices(i + 22) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Right, MobileWall.Loc.Top, 100.0F, 0, 0, 0, 0, 0)
            Vertices(i + 23) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Right, MobileWall.Loc.Bottom, 0.0F + incz, 0, 0, 0, 1, 1)
            Vertices(i + 24) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Left, MobileWall.Loc.Bottom, 0.0F + incz, 0, 0, 0, 0, 0)

            Vertices(i + 25) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Left, MobileWall.Loc.Bottom, 100.0F, 0, 0, 0, 1, 0)
            Vertices(i + 26) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Right, MobileWall.Loc.Bottom, 0.0F + incz, 0, 0, 0, 0, 1)
            Vertices(i + 27) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Right, MobileWall.Loc.Bottom, 100.0F, 0, 0, 0, 1, 1)

            Vertices(i + TCTSize) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Right, MobileWall.Loc.Bottom, 0.0F + incz, 0, 0, 0, 0, 1)
            Vertices(i + 29) = New CustomVertex.PositionNormalTextured _
             (MobileWall.Loc.Left, MobileWall.Loc.Bottom, 100.0F, 0, 0, 0, 1, 0)
            ' The stride has to equal the number of slots written for one wall. With two walls,
            ' the first uses i = 0 to 29 and the second 30 to 59, and the conveyors start at 60.
            i += 30
        Next
        ' Recomputed per conveyor and used as a horizontal texture shift on that conveyor's side
        ' faces.
        Dim zoff As Single
        ' Each conveyor uses the same 30-slot box layout as a wall, but its front sits at z = -80
        ' and its sides run to z = +120, 200 deep in all.
        For Each Datablk In Q.Conveyors
            ' Fmd of Tick × Data and the width is divided by the width and negated, turning it
            ' into a fraction of one texture repeat. For instance, a result of 16 with a width of
            ' 64 gives zoff = -0.25, so the side faces sample u from -0.25 to 0.75. Because Tick
            ' feeds in, this shift changes between calls and makes the sides appear to move. In
            ' Visual Basic, / is floating-point division, so a zero width yields infinity or NaN
            ' here rather than an exception.
            zoff = -Fmd(Tick * Datablk.Data, Datablk.Loc.Width) / Datablk.Loc.Width
            ' The front face (slots 0–5) takes u from 0 to 1 and v from 0.5 to 1, the lower half
            ' of the texture. It has no zoff, so it stays still while the sides move.
            Vertices(i) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Left, Datablk.Loc.Top, -80, 0, 0, 0, 0.0, 0.5)
            Vertices(i + 1) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Left, Datablk.Loc.Bottom, -80, 0, 0, 0, 0.0, 1.0)
            Vertices(i + 2) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Right, Datablk.Loc.Top, -80, 0, 0, 0, 1.0, 0.5)
            Vertices(i + 3) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Right, Datablk.Loc.Bottom, -80, 0, 0, 0, 1.0, 1.0)

            Vertices(i + 4) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Right, Datablk.Loc.Top, -80, 0, 0, 0, 1.0, 0.5)
            Vertices(i + 5) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Left, Datablk.Loc.Bottom, -80, 0, 0, 0, 0.0, 1.0)
            ' Slots 6–29 follow the same edge order as a wall: top, left, right, bottom. They span
            ' z from -80 to +120. Their v runs between 0 and 0.5, the upper half of the texture,
            ' and every u carries zoff.
            Vertices(i + 6) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Left, Datablk.Loc.Top, -80, 0, 0, 0, zoff, 0.5)
            Vertices(i + 7) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Right, Datablk.Loc.Top, -80, 0, 0, 0, 1.0F + zoff, 0.5)

            Vertices(i + 8) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Left, Datablk.Loc.Top, +120, 0, 0, 0, zoff, 0.0)
            Vertices(i + 9) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Right, Datablk.Loc.Top, +120, 0, 0, 0, 1.0F + zoff, 0.0)
            Vertices(i + 10) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Left, Datablk.Loc.Top, +120, 0, 0, 0, zoff, 0.0)
            Vertices(i + 11) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Right, Datablk.Loc.Top, -80, 0, 0, 0, 1.0F + zoff, 0.5)
            Vertices(i + 12) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Left, Datablk.Loc.Top, -80, 0, 0, 0, 1.0F + zoff, 0.5)
            Vertices(i + 13) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Left, Datablk.Loc.Top, +120, 0, 0, 0, 1.0F + zoff, 0.0)
            Vertices(i + 14) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Left, Datablk.Loc.Bottom, -80, 0, 0, 0, zoff, 0.5)

            Vertices(i + BULBVTXCOUNT) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Left, Datablk.Loc.Bottom, +120, 0, 0, 0, zoff, 0.0)
            Vertices(i + 16) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Left, Datablk.Loc.Bottom, -80, 0, 0, 0, zoff, 0.5)


            Vertices(i + SHOULDER) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Left, Datablk.Loc.Top, +120, 0, 0, 0, 1.0F + zoff, 0.0)
            Vertices(i + 18) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Right, Datablk.Loc.Top, -80, 0, 0, 0, zoff, 0.5)
            Vertices(i + 19) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Right, Datablk.Loc.Bottom, -80, 0, 0, 0, 1.0F + zoff, 0.5)
            Vertices(i + 20) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Right, Datablk.Loc.Top, +120, 0, 0, 0, zoff, 0.0)
            Vertices(i + 21) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Right, Datablk.Loc.Bottom, +120, 0, 0, 0, 1.0F + zoff, 0.0)
            Vertices(i + 22) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Right, Datablk.Loc.Top, +120, 0, 0, 0, zoff, 0.0)
            Vertices(i + 23) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Right, Datablk.Loc.Bottom, -80, 0, 0, 0, 1.0F + zoff, 0.5)
            Vertices(i + 24) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Left, Datablk.Loc.Bottom, -80, 0, 0, 0, 1.0F + zoff, 0.0)

            Vertices(i + 25) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Left, Datablk.Loc.Bottom, +120, 0, 0, 0, 1.0F + zoff, 0.5)
            Vertices(i + 26) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Right, Datablk.Loc.Bottom, -80, 0, 0, 0, zoff, 0.0)
            Vertices(i + 27) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Right, Datablk.Loc.Bottom, +120, 0, 0, 0, zoff, 0.5)

            Vertices(i + TCTSize) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Right, Datablk.Loc.Bottom, -80, 0, 0, 0, zoff, 0.0)
            Vertices(i + 29) = New CustomVertex.PositionNormalTextured _
             (Datablk.Loc.Left, Datablk.Loc.Bottom, +120, 0, 0, 0, 1.0F + zoff, 0.5)
            ' Same 30-slot stride as the wall loop, so the RTD entries begin right after the last
            ' conveyor.
            i += 30
        Next

        ' Each entry takes 96 slots. Slots 0–29 form a box around Switch, 30–59 a box around Gate,
        ' and 60–95 a chain of thin strips running from the switch back to z = -110, across to the
        ' gate and forward to the gate's front. Every step reads only Switch and Gate.
        For Each OpSw In Q.RTDs
            ' Switch front face at z = -8 (slots 0–5). It uses u from 0 to 0.5, the left half of
            ' the texture, and v from 0 to 1.
            Vertices(i) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Top, -8, 0, 0, 0, 0.0, 0.0)
            Vertices(i + 1) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Bottom, -8, 0, 0, 0, 0.0, 1.0)
            Vertices(i + 2) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Top, -8, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 3) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Bottom, -8, 0, 0, 0, 0.5, 1.0)

            Vertices(i + 4) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Top, -8, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 5) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Bottom, -8, 0, 0, 0, 0.0, 1.0)
            ' Slots 6–29 are the switch's four sides, in the same top, left, right, bottom order
            ' as the walls. They reach from z = -8 to z = +8, so the switch box is only 16 deep.
            ' Their u alternates between 0 and 0.5.
            Vertices(i + 6) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Top, -8, 0, 0, 0, 0.0, 0.0)
            Vertices(i + 7) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Top, -8, 0, 0, 0, 0.0, 1.0)

            Vertices(i + 8) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Top, +8, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 9) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Top, +8, 0, 0, 0, 0.5, 1.0)
            Vertices(i + 10) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Top, +8, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 11) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Top, -8, 0, 0, 0, 0.0, 1.0)
            Vertices(i + 12) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Top, -8, 0, 0, 0, 0.0, 0.0)
            Vertices(i + 13) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Top, +8, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 14) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Bottom, -8, 0, 0, 0, 0.0, 1.0)

            Vertices(i + BULBVTXCOUNT) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Bottom, +8, 0, 0, 0, 0.5, 1.0)
            Vertices(i + 16) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Bottom, -8, 0, 0, 0, 0.0, 1.0)

            Vertices(i + SHOULDER) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Top, +8, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 18) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Top, -8, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 19) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Bottom, -8, 0, 0, 0, 0.5, 1.0)
            Vertices(i + 20) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Top, +8, 0, 0, 0, 0.0, 0.0)
            Vertices(i + 21) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Bottom, +8, 0, 0, 0, 0.0, 1.0)
            Vertices(i + 22) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Top, +8, 0, 0, 0, 0.0, 0.0)
            Vertices(i + 23) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Bottom, -8, 0, 0, 0, 0.5, 1.0)
            Vertices(i + 24) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Bottom, -8, 0, 0, 0, 0.0, 0.0)

            Vertices(i + 25) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Bottom, +8, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 26) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Bottom, -8, 0, 0, 0, 0.0, 1.0)
            Vertices(i + 27) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Bottom, +8, 0, 0, 0, 0.5, 1.0)

            Vertices(i + TCTSize) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Bottom, -8, 0, 0, 0, 0.0, 1.0)
            Vertices(i + 29) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Bottom, +8, 0, 0, 0, 0.5, 0.0)

            ' Gate front face at z = -80 (slots 30–35). It uses u from 0.5 to 1, the right half of
            ' the texture, so the switch and the gate show different halves of one image.
            Vertices(i + 30) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Top, -80, 0, 0, 0, 0.5, 0)
            Vertices(i + 31) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Bottom, -80, 0, 0, 0, 0.5, 1.0)
            Vertices(i + 32) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Top, -80, 0, 0, 0, 1.0, 0)
            Vertices(i + 33) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Bottom, -80, 0, 0, 0, 1.0, 1.0)
            Vertices(i + 34) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Top, -80, 0, 0, 0, 1.0, 0)
            Vertices(i + CHARLINECOUNT) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Bottom, -80, 0, 0, 0, 0.5, 1.0)
            ' Slots 36–59 are the gate's sides from z = -80 to z = 120, again in top, left, right,
            ' bottom order.
            Vertices(i + 36) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Top, -80, 0, 0, 0, 0.5, 0)
            Vertices(i + 37) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Top, -80, 0, 0, 0, 0.5, 1.0)
            Vertices(i + 38) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Top, 120, 0, 0, 0, 1, 0)
            Vertices(i + 39) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Top, 120, 0, 0, 0, 1, 1)
            Vertices(i + 40) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Top, 120, 0, 0, 0, 1, 0)

            Vertices(i + 41) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Top, -80, 0, 0, 0, 0.5, 1.0)
            Vertices(i + 42) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Top, -80, 0, 0, 0, 0.5, 0)
            Vertices(i + 43) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Top, 120, 0, 0, 0, 1, 0)
            Vertices(i + 44) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Bottom, -80, 0, 0, 0, 0.5, 1.0)
            Vertices(i + 45) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Bottom, 120, 0, 0, 0, 1, 1)
            Vertices(i + 46) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Bottom, -80, 0, 0, 0, 0.5, 1.0)
            Vertices(i + 47) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Top, 120, 0, 0, 0, 1, 0)

            Vertices(i + CHARACTERCOUNT) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Top, -80, 0, 0, 0, 1, 0)
            Vertices(i + 49) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Bottom, -80, 0, 0, 0, 1, 1)

            Vertices(i + 50) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Top, 120, 0, 0, 0, 0.5, 0)
            Vertices(i + 51) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Bottom, 120, 0, 0, 0, 0.5, 1.0)
            Vertices(i + 52) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Top, 120, 0, 0, 0, 0.5, 0)
            Vertices(i + 53) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Bottom, -80, 0, 0, 0, 1, 1)
            Vertices(i + 54) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Bottom, -80, 0, 0, 0, 0.5, 0)
            Vertices(i + 55) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Bottom, 120, 0, 0, 0, 1, 0)

            Vertices(i + 56) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Bottom, -80, 0, 0, 0, 0.5, 1)
            Vertices(i + 57) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Bottom, 120, 0, 0, 0, 1, 1)
            Vertices(i + 58) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Bottom, -80, 0, 0, 0, 0.5, 1)
            Vertices(i + 59) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Bottom, 120, 0, 0, 0, 1, 0)

            ' Slots 60–65 are a strip in the plane x = Switch.Left + 8. It spans y from Switch.Top
            ' + 6 to Switch.Top + ICECLOSENESS and runs from the switch's front (z = -8) back to z
            ' = -110. All connector strips use v from 0 to 0.125 of the texture.
            Vertices(i + GROUNDVTXCOUNT) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + 6, -8, 0, 0, 0, 0.0, 0.0)
            Vertices(i + 61) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + ICECLOSENESS, -8, 0, 0, 0, 0.0, 0.125)
            Vertices(i + 62) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + 6, -110, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 63) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.5, 0.125)

            Vertices(i + 64) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + 6, -110, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 65) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + ICECLOSENESS, -8, 0, 0, 0, 0.0, 0.125)
            ' Slots 66–71 cover the same rectangle again with the opposite winding. Worked in (y,
            ' z), the first triangle of slots 60–62 and the triangle of slots 66–68 turn in
            ' opposite directions. The strip therefore has a face toward each side whichever way
            ' back faces are culled.
            Vertices(i + 66) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + 6, -110, 0, 0, 0, 0.0, 0.0)
            Vertices(i + 67) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.0, 0.125)

            Vertices(i + 68) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + 6, -8, 0, 0, 0, 0.5, 0)
            Vertices(i + 69) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + ICECLOSENESS, -8, 0, 0, 0, 0.5, 0.125)
            Vertices(i + 70) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + 6, -8, 0, 0, 0, 0.5, 0)
            Vertices(i + 71) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.0, 0.125)

            ' Slots 72–77 are a flat strip at z = -110 between Switch.Left + 8 and the gate's left
            ' edge, at the switch's height. Moving the far end to the other side of the switch
            ' reverses the strip's direction in x. To compensate, the two branches swap slots
            ' 73/74 and 76/77, which reverses the vertex order, so the strip keeps facing the same
            ' way in both cases.
            If OpSw.Switch.Left > OpSw.Gate.Left Then
                Vertices(i + 72) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Switch.Left + 8, OpSw.Switch.Top + 6, -110, 0, 0, 0, 0.0, 0.0)
                Vertices(i + 73) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Switch.Left + 8, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.0, 0.125)
                Vertices(i + 74) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + 6, OpSw.Switch.Top + 6, -110, 0, 0, 0, 0.5, 0.0)
                Vertices(i + HIGHINVULN) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + ICECLOSENESS, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.5, 0.125)
                Vertices(i + 76) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + 6, OpSw.Switch.Top + 6, -110, 0, 0, 0, 0.5, 0.0)
                Vertices(i + 77) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Switch.Left + 8, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.0, 0.125)
            Else
                ' Mirror of the case above: slots 73 and 74, and 76 and 77, trade places with
                ' those of the first branch.
                Vertices(i + 72) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Switch.Left + 8, OpSw.Switch.Top + 6, -110, 0, 0, 0, 0.0, 0.0)
                Vertices(i + 73) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + 6, OpSw.Switch.Top + 6, -110, 0, 0, 0, 0.5, 0.0)
                Vertices(i + 74) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Switch.Left + 8, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.0, 0.125)
                Vertices(i + HIGHINVULN) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + ICECLOSENESS, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.5, 0.125)

                Vertices(i + 76) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Switch.Left + 8, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.0, 0.125)
                Vertices(i + 77) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + 6, OpSw.Switch.Top + 6, -110, 0, 0, 0, 0.5, 0.0)

            End If


            ' Slots 78–83 are a flat strip at z = -110 near Gate.Left. It runs in y between the
            ' switch's height and Gate.Top. This branch swaps 79/80 and 82/83 for the same reason
            ' as the x strip: when the gate is above or below the switch, the y direction flips,
            ' and the swap keeps the winding consistent.
            If OpSw.Switch.Top < OpSw.Gate.Top Then
                Vertices(i + 78) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + 6, OpSw.Gate.Top, -110, 0, 0, 0, 0.0, 0.0)
                Vertices(i + 79) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + 6, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.0, 0.125)
                Vertices(i + 80) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + ICECLOSENESS, OpSw.Gate.Top, -110, 0, 0, 0, 0.5, 0.0)
                Vertices(i + NUMLEVELSEX) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + ICECLOSENESS, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.5, 0.125)

                Vertices(i + 82) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + ICECLOSENESS, OpSw.Gate.Top, -110, 0, 0, 0, 0.5, 0.0)
                Vertices(i + 83) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + 6, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.0, 0.125)
            Else
                ' Opposite vertical order from the branch above, with the middle vertices of each
                ' triangle swapped.
                Vertices(i + 78) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + 6, OpSw.Gate.Top, -110, 0, 0, 0, 0.0, 0.0)
                Vertices(i + 79) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + ICECLOSENESS, OpSw.Gate.Top, -110, 0, 0, 0, 0.5, 0.0)
                Vertices(i + 80) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + 6, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.0, 0.125)
                Vertices(i + NUMLEVELSEX) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + ICECLOSENESS, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.5, 0.125)

                Vertices(i + 82) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + 6, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.0, 0.125)
                Vertices(i + 83) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + ICECLOSENESS, OpSw.Gate.Top, -110, 0, 0, 0, 0.5, 0.0)
            End If

            ' Slots 84–95 are the last strip, in the plane x = Gate.Left + 8 and 4 units tall from
            ' Gate.Top. It joins the connector's depth of -110 to the gate's front at -80. Like
            ' slots 60–71, it is written twice with opposite windings so it shows from both sides.
            Vertices(i + 84) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top, -80, 0, 0, 0, 0.0, 0.0)
            Vertices(i + 85) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top + 4, -80, 0, 0, 0, 0.0, 0.125)
            Vertices(i + 86) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top, -110, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 87) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top + 4, -110, 0, 0, 0, 0.5, 0.125)
            Vertices(i + 88) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top, -110, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 89) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top + 4, -80, 0, 0, 0, 0.0, 0.125)
            Vertices(i + 90) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top, -110, 0, 0, 0, 0.0, 0.0)
            Vertices(i + 91) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top + 4, -110, 0, 0, 0, 0.0, 0.125)
            Vertices(i + 92) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top, -80, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 93) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top + 4, -80, 0, 0, 0, 0.5, 0.125)
            Vertices(i + 94) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top, -80, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 95) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top + 4, -110, 0, 0, 0, 0, 0.125)

            ' Stride of 96 matches slots 0–95 above. With one RTD entry starting at 60, the next
            ' begins at 156.
            i += 96
        Next

        ' Writes exactly the same 96-vertex layout as the RTD loop, from the same Switch and Gate
        ' fields. A layout change made in only one of the two loops would give entries of the same
        ' count but different shapes.
        For Each OpSw In Q.Pneumos
            ' Switch box, slots 0–29: front at z = -8 with the left texture half, sides out to z =
            ' +8.
            Vertices(i) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Top, -8, 0, 0, 0, 0.0, 0.0)
            Vertices(i + 1) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Bottom, -8, 0, 0, 0, 0.0, 1.0)
            Vertices(i + 2) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Top, -8, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 3) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Bottom, -8, 0, 0, 0, 0.5, 1.0)

            Vertices(i + 4) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Top, -8, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 5) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Bottom, -8, 0, 0, 0, 0.0, 1.0)
            Vertices(i + 6) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Top, -8, 0, 0, 0, 0.0, 0.0)
            Vertices(i + 7) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Top, -8, 0, 0, 0, 0.0, 1.0)

            Vertices(i + 8) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Top, +8, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 9) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Top, +8, 0, 0, 0, 0.5, 1.0)
            Vertices(i + 10) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Top, +8, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 11) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Top, -8, 0, 0, 0, 0.0, 1.0)
            Vertices(i + 12) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Top, -8, 0, 0, 0, 0.0, 0.0)
            Vertices(i + 13) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Top, +8, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 14) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Bottom, -8, 0, 0, 0, 0.0, 1.0)

            Vertices(i + BULBVTXCOUNT) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Bottom, +8, 0, 0, 0, 0.5, 1.0)
            Vertices(i + 16) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Bottom, -8, 0, 0, 0, 0.0, 1.0)

            Vertices(i + SHOULDER) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Top, +8, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 18) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Top, -8, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 19) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Bottom, -8, 0, 0, 0, 0.5, 1.0)
            Vertices(i + 20) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Top, +8, 0, 0, 0, 0.0, 0.0)
            Vertices(i + 21) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Bottom, +8, 0, 0, 0, 0.0, 1.0)
            Vertices(i + 22) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Top, +8, 0, 0, 0, 0.0, 0.0)
            Vertices(i + 23) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Bottom, -8, 0, 0, 0, 0.5, 1.0)
            Vertices(i + 24) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Bottom, -8, 0, 0, 0, 0.0, 0.0)

            Vertices(i + 25) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Bottom, +8, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 26) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Bottom, -8, 0, 0, 0, 0.0, 1.0)
            Vertices(i + 27) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Bottom, +8, 0, 0, 0, 0.5, 1.0)

            Vertices(i + TCTSize) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Right, OpSw.Switch.Bottom, -8, 0, 0, 0, 0.0, 1.0)
            Vertices(i + 29) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left, OpSw.Switch.Bottom, +8, 0, 0, 0, 0.5, 0.0)

            ' Gate box, slots 30–59: front at z = -80 with the right texture half, sides out to z
            ' = 120.
            Vertices(i + 30) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Top, -80, 0, 0, 0, 0.5, 0)
            Vertices(i + 31) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Bottom, -80, 0, 0, 0, 0.5, 1.0)
            Vertices(i + 32) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Top, -80, 0, 0, 0, 1.0, 0)
            Vertices(i + 33) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Bottom, -80, 0, 0, 0, 1.0, 1.0)
            Vertices(i + 34) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Top, -80, 0, 0, 0, 1.0, 0)
            Vertices(i + CHARLINECOUNT) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Bottom, -80, 0, 0, 0, 0.5, 1.0)
            Vertices(i + 36) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Top, -80, 0, 0, 0, 0.5, 0)
            Vertices(i + 37) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Top, -80, 0, 0, 0, 0.5, 1.0)
            Vertices(i + 38) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Top, 120, 0, 0, 0, 1, 0)
            Vertices(i + 39) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Top, 120, 0, 0, 0, 1, 1)
            Vertices(i + 40) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Top, 120, 0, 0, 0, 1, 0)

            Vertices(i + 41) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Top, -80, 0, 0, 0, 0.5, 1.0)
            Vertices(i + 42) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Top, -80, 0, 0, 0, 0.5, 0)
            Vertices(i + 43) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Top, 120, 0, 0, 0, 1, 0)
            Vertices(i + 44) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Bottom, -80, 0, 0, 0, 0.5, 1.0)
            Vertices(i + 45) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Bottom, 120, 0, 0, 0, 1, 1)
            Vertices(i + 46) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Bottom, -80, 0, 0, 0, 0.5, 1.0)
            Vertices(i + 47) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Top, 120, 0, 0, 0, 1, 0)

            Vertices(i + CHARACTERCOUNT) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Top, -80, 0, 0, 0, 1, 0)
            Vertices(i + 49) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Bottom, -80, 0, 0, 0, 1, 1)

            Vertices(i + 50) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Top, 120, 0, 0, 0, 0.5, 0)
            Vertices(i + 51) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Bottom, 120, 0, 0, 0, 0.5, 1.0)
            Vertices(i + 52) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Top, 120, 0, 0, 0, 0.5, 0)
            Vertices(i + 53) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Bottom, -80, 0, 0, 0, 1, 1)
            Vertices(i + 54) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Bottom, -80, 0, 0, 0, 0.5, 0)
            Vertices(i + 55) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Bottom, 120, 0, 0, 0, 1, 0)

            Vertices(i + 56) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Bottom, -80, 0, 0, 0, 0.5, 1)
            Vertices(i + 57) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Bottom, 120, 0, 0, 0, 1, 1)
            Vertices(i + 58) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Right, OpSw.Gate.Bottom, -80, 0, 0, 0, 0.5, 1)
            Vertices(i + 59) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left, OpSw.Gate.Bottom, 120, 0, 0, 0, 1, 0)

            ' Two-sided strip from the switch back to z = -110, slots 60–71, identical to the RTD
            ' version.
            Vertices(i + GROUNDVTXCOUNT) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + 6, -8, 0, 0, 0, 0.0, 0.0)
            Vertices(i + 61) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + ICECLOSENESS, -8, 0, 0, 0, 0.0, 0.125)
            Vertices(i + 62) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + 6, -110, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 63) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.5, 0.125)

            Vertices(i + 64) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + 6, -110, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 65) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + ICECLOSENESS, -8, 0, 0, 0, 0.0, 0.125)
            Vertices(i + 66) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + 6, -110, 0, 0, 0, 0.0, 0.0)
            Vertices(i + 67) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.0, 0.125)

            Vertices(i + 68) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + 6, -8, 0, 0, 0, 0.5, 0)
            Vertices(i + 69) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + ICECLOSENESS, -8, 0, 0, 0, 0.5, 0.125)
            Vertices(i + 70) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + 6, -8, 0, 0, 0, 0.5, 0)
            Vertices(i + 71) = New CustomVertex.PositionNormalTextured _
             (OpSw.Switch.Left + 8, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.0, 0.125)

            ' Horizontal connector at z = -110. The slot order swaps by the relative x of Switch
            ' and Gate so the facing stays the same.
            If OpSw.Switch.Left > OpSw.Gate.Left Then
                Vertices(i + 72) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Switch.Left + 8, OpSw.Switch.Top + 6, -110, 0, 0, 0, 0.0, 0.0)
                Vertices(i + 73) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Switch.Left + 8, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.0, 0.125)
                Vertices(i + 74) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + 6, OpSw.Switch.Top + 6, -110, 0, 0, 0, 0.5, 0.0)
                Vertices(i + HIGHINVULN) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + ICECLOSENESS, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.5, 0.125)
                Vertices(i + 76) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + 6, OpSw.Switch.Top + 6, -110, 0, 0, 0, 0.5, 0.0)
                Vertices(i + 77) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Switch.Left + 8, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.0, 0.125)
            Else
                Vertices(i + 72) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Switch.Left + 8, OpSw.Switch.Top + 6, -110, 0, 0, 0, 0.0, 0.0)
                Vertices(i + 73) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + 6, OpSw.Switch.Top + 6, -110, 0, 0, 0, 0.5, 0.0)
                Vertices(i + 74) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Switch.Left + 8, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.0, 0.125)
                Vertices(i + HIGHINVULN) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + ICECLOSENESS, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.5, 0.125)

                Vertices(i + 76) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Switch.Left + 8, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.0, 0.125)
                Vertices(i + 77) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + 6, OpSw.Switch.Top + 6, -110, 0, 0, 0, 0.5, 0.0)

            End If


            ' Vertical connector at z = -110. The slot order swaps by the relative y of Switch and
            ' Gate.
            If OpSw.Switch.Top < OpSw.Gate.Top Then
                Vertices(i + 78) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + 6, OpSw.Gate.Top, -110, 0, 0, 0, 0.0, 0.0)
                Vertices(i + 79) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + 6, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.0, 0.125)
                Vertices(i + 80) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + ICECLOSENESS, OpSw.Gate.Top, -110, 0, 0, 0, 0.5, 0.0)
                Vertices(i + NUMLEVELSEX) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + ICECLOSENESS, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.5, 0.125)

                Vertices(i + 82) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + ICECLOSENESS, OpSw.Gate.Top, -110, 0, 0, 0, 0.5, 0.0)
                Vertices(i + 83) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + 6, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.0, 0.125)
            Else
                Vertices(i + 78) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + 6, OpSw.Gate.Top, -110, 0, 0, 0, 0.0, 0.0)
                Vertices(i + 79) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + ICECLOSENESS, OpSw.Gate.Top, -110, 0, 0, 0, 0.5, 0.0)
                Vertices(i + 80) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + 6, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.0, 0.125)
                Vertices(i + NUMLEVELSEX) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + ICECLOSENESS, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.5, 0.125)

                Vertices(i + 82) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + 6, OpSw.Switch.Top + ICECLOSENESS, -110, 0, 0, 0, 0.0, 0.125)
                Vertices(i + 83) = New CustomVertex.PositionNormalTextured _
                 (OpSw.Gate.Left + ICECLOSENESS, OpSw.Gate.Top, -110, 0, 0, 0, 0.5, 0.0)
            End If

            ' Two-sided strip from z = -110 forward to the gate's front at -80, 4 units tall.
            Vertices(i + 84) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top, -80, 0, 0, 0, 0.0, 0.0)
            Vertices(i + 85) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top + 4, -80, 0, 0, 0, 0.0, 0.125)
            Vertices(i + 86) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top, -110, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 87) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top + 4, -110, 0, 0, 0, 0.5, 0.125)
            Vertices(i + 88) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top, -110, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 89) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top + 4, -80, 0, 0, 0, 0.0, 0.125)
            Vertices(i + 90) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top, -110, 0, 0, 0, 0.0, 0.0)
            Vertices(i + 91) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top + 4, -110, 0, 0, 0, 0.0, 0.125)
            Vertices(i + 92) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top, -80, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 93) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top + 4, -80, 0, 0, 0, 0.5, 0.125)
            Vertices(i + 94) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top, -80, 0, 0, 0, 0.5, 0.0)
            Vertices(i + 95) = New CustomVertex.PositionNormalTextured _
             (OpSw.Gate.Left + 8, OpSw.Gate.Top + 4, -110, 0, 0, 0, 0, 0.125)

            ' Pneumo entries continue the same index, so the Upgrade quad, if present, starts
            ' after the last of them.
            i += 96
        Next

        ' A zero or negative width writes nothing and leaves the last section ending at i. Nothing
        ' is written after this block, so i is not advanced.
        If (Upgrade.Width > 0) Then
            ' Fmd of Tick and 60 is scaled by 1/30. For example, a result of 45 gives 1.5, and a
            ' result of 12 gives 0.4.
            Dim upz As Single = Fmd(Tick, 60.0F) / 30.0F
            ' Folds values of 1 or more back down, so 1.5 becomes 0.5. When the Fmd result lies in
            ' [0, 60), upz stays in [0, 1] and rises then falls as Tick advances, instead of
            ' jumping back.
            If upz >= 1.0F Then
                upz = 2.0F - upz
            End If

            ' A single quad of 6 slots with the full texture and no sides. Its depth 60 × upz - 30
            ' runs from -30 at upz = 0 to +30 at upz = 1, so an upz of 0.5 puts it at z = 0.
            Vertices(i) = New CustomVertex.PositionNormalTextured _
             (Upgrade.Left, Upgrade.Top, 60.0F * upz - 30.0F, 0, 0, 0, 0, 0)
            Vertices(i + 1) = New CustomVertex.PositionNormalTextured _
             (Upgrade.Left, Upgrade.Bottom, 60.0F * upz - 30.0F, 0, 0, 0, 0, 1)
            Vertices(i + 2) = New CustomVertex.PositionNormalTextured _
             (Upgrade.Right, Upgrade.Top, 60.0F * upz - 30.0F, 0, 0, 0, 1, 0)
            Vertices(i + 3) = New CustomVertex.PositionNormalTextured _
             (Upgrade.Right, Upgrade.Bottom, 60.0F * upz - 30.0F, 0, 0, 0, 1, 1)

            Vertices(i + 4) = New CustomVertex.PositionNormalTextured _
             (Upgrade.Right, Upgrade.Top, 60.0F * upz - 30.0F, 0, 0, 0, 1, 0)
            Vertices(i + 5) = New CustomVertex.PositionNormalTextured _
             (Upgrade.Left, Upgrade.Bottom, 60.0F * upz - 30.0F, 0, 0, 0, 0, 1)

        End If
        ' Runs on the same array before Unlock, so it sees the vertices just written, in
        ' triangle-list grouping of three. Every normal written above is zero, so any nonzero
        ' normal in those slots afterwards comes from this call. The array spans the whole buffer,
        ' so slots past i are passed too.
        NormalizeTriangles(Vertices, PrimitiveType.TriangleList)
        ' Ends the lock taken at the top. It is reached only if no assignment above threw, and the
        ' buffer's contents are meant to be used only after this point.
        vxbf.Unlock()

    End Sub

End Class
End Namespace
