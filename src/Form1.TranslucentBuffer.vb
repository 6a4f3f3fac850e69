' Builds Direct3D geometry for the lava, water and glass rectangles in Q: each rectangle becomes a
' closed, see-through box of white vertices. SetXlucentBuffer locks the whole vertex buffer and
' walks Q.Lavas, then Q.Waters, then Q.Glasses. It writes 36 position-colored vertices per
' rectangle, and each box reaches in z from that material's closeness constant to its depth
' constant. The write index carries over between the three loops. The buffer therefore ends up as
' one packed run ordered lavas, waters, glasses, and any code that draws it must use the same
' order and counts to find each material's range.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    Private Const TCTSize As Integer = 28

    Private Const SHOULDER As Integer = 17 'CUbic Wrapping (Front,Top,Left)
    'Remain (Back,Right,Bottom)
    Private Const BULBVTXCOUNT As Integer = 15 'Missing one Vertex, inorder to preserve Vertex Order
    Private Const CHARLINECOUNT As Integer = 35

    ''' <summary>
    ''' The buffer must already hold at least 36 vertices per rectangle across all three
    ''' collections, because g is never checked against the array length. A smaller buffer raises
    ''' IndexOutOfRangeException partway through the fill. Example: 2 lavas, 3 waters and 1 glass
    ''' need 216 vertices, and the glass box starts at index 180.
    ''' </summary>
    Private Sub SetXlucentBuffer(ByVal vxbf As VertexBuffer, ByVal D9 As Device)
        ' The whole buffer stays locked from offset 0 for the entire fill, so nothing may draw
        ' from it until the Unlock at the end of the method.
        Dim locked As Array = vxbf.Lock(0, LockFlags.None)
        ' g is the running vertex index. It starts at 0 as the Integer default and is never reset,
        ' so each loop continues where the previous one stopped.
        Dim g As Integer
        Dim s As Single
        ' The cast works only if the buffer was created for CustomVertex.PositionColored; a buffer
        ' of another vertex type fails here before any vertex is written.
        Dim verts As CustomVertex.PositionColored() = CType(locked, CustomVertex.PositionColored())
        s = 0
        ' Read three at a time, the 36 entries form 12 triangles, two per face. Entries 0-5 are
        ' the front at LAVACLOSENESS, 6-11 the face along the Top edge, 12-17 the Left edge, 18-23
        ' the Right edge, 24-29 the back at LAVADEPTH, and 30-35 the Bottom edge. Left and Right
        ' give every x; Top and Bottom give every y.
        For Each Lava In Q.Lavas
            ' The color's high byte is the alpha. Lava and water both use &H80, while glass uses
            ' &H50, so glass boxes carry a lower alpha than the other two materials.
            verts(g) = New CustomVertex.PositionColored(Lava.Left, Lava.Top, LAVACLOSENESS, &H80FFFFFF)
            verts(g + 1) = New CustomVertex.PositionColored(Lava.Left, Lava.Bottom, LAVACLOSENESS, &H80FFFFFF)
            verts(g + 2) = New CustomVertex.PositionColored(Lava.Right, Lava.Top, LAVACLOSENESS, &H80FFFFFF)
            verts(g + 3) = New CustomVertex.PositionColored(Lava.Right, Lava.Bottom, LAVACLOSENESS, &H80FFFFFF)
            verts(g + 4) = New CustomVertex.PositionColored(Lava.Right, Lava.Top, LAVACLOSENESS, &H80FFFFFF)
            verts(g + 5) = New CustomVertex.PositionColored(Lava.Left, Lava.Bottom, LAVACLOSENESS, &H80FFFFFF)
            verts(g + 6) = New CustomVertex.PositionColored(Lava.Left, Lava.Top, LAVACLOSENESS, &H80FFFFFF)
            verts(g + 7) = New CustomVertex.PositionColored(Lava.Right, Lava.Top, LAVACLOSENESS, &H80FFFFFF)
            ' From here the side faces pair each corner at LAVACLOSENESS with the same corner at
            ' LAVADEPTH, and this pairing gives the flat rectangle its thickness in z.
            verts(g + 8) = New CustomVertex.PositionColored(Lava.Left, Lava.Top, LAVADEPTH, &H80FFFFFF)
            verts(g + 9) = New CustomVertex.PositionColored(Lava.Right, Lava.Top, LAVADEPTH, &H80FFFFFF)
            verts(g + 10) = New CustomVertex.PositionColored(Lava.Left, Lava.Top, LAVADEPTH, &H80FFFFFF)
            verts(g + 11) = New CustomVertex.PositionColored(Lava.Right, Lava.Top, LAVACLOSENESS, &H80FFFFFF)
            verts(g + 12) = New CustomVertex.PositionColored(Lava.Left, Lava.Top, LAVACLOSENESS, &H80FFFFFF)
            verts(g + 13) = New CustomVertex.PositionColored(Lava.Left, Lava.Top, LAVADEPTH, &H80FFFFFF)
            verts(g + 14) = New CustomVertex.PositionColored(Lava.Left, Lava.Bottom, LAVACLOSENESS, &H80FFFFFF)
            verts(g + 15) = New CustomVertex.PositionColored(Lava.Left, Lava.Bottom, LAVADEPTH, &H80FFFFFF)
            verts(g + 16) = New CustomVertex.PositionColored(Lava.Left, Lava.Bottom, LAVACLOSENESS, &H80FFFFFF)
            verts(g + 17) = New CustomVertex.PositionColored(Lava.Left, Lava.Top, LAVADEPTH, &H80FFFFFF)
            verts(g + 18) = New CustomVertex.PositionColored(Lava.Right, Lava.Top, LAVACLOSENESS, &H80FFFFFF)
            verts(g + 19) = New CustomVertex.PositionColored(Lava.Right, Lava.Bottom, LAVACLOSENESS, &H80FFFFFF)
            verts(g + 20) = New CustomVertex.PositionColored(Lava.Right, Lava.Top, LAVADEPTH, &H80FFFFFF)
            verts(g + 21) = New CustomVertex.PositionColored(Lava.Right, Lava.Bottom, LAVADEPTH, &H80FFFFFF)
            verts(g + 22) = New CustomVertex.PositionColored(Lava.Right, Lava.Top, LAVADEPTH, &H80FFFFFF)
            verts(g + 23) = New CustomVertex.PositionColored(Lava.Right, Lava.Bottom, LAVACLOSENESS, &H80FFFFFF)
            ' The back face uses the same four corners as the front face, all at LAVADEPTH, which
            ' closes the box at its far end.
            verts(g + 24) = New CustomVertex.PositionColored(Lava.Left, Lava.Top, LAVADEPTH, &H80FFFFFF)
            verts(g + 25) = New CustomVertex.PositionColored(Lava.Right, Lava.Top, LAVADEPTH, &H80FFFFFF)
            verts(g + 26) = New CustomVertex.PositionColored(Lava.Left, Lava.Bottom, LAVADEPTH, &H80FFFFFF)
            verts(g + 27) = New CustomVertex.PositionColored(Lava.Right, Lava.Top, LAVADEPTH, &H80FFFFFF)
            verts(g + 28) = New CustomVertex.PositionColored(Lava.Right, Lava.Bottom, LAVADEPTH, &H80FFFFFF)
            verts(g + 29) = New CustomVertex.PositionColored(Lava.Left, Lava.Bottom, LAVADEPTH, &H80FFFFFF)
            verts(g + 30) = New CustomVertex.PositionColored(Lava.Left, Lava.Bottom, LAVACLOSENESS, &H80FFFFFF)
            verts(g + 31) = New CustomVertex.PositionColored(Lava.Left, Lava.Bottom, LAVADEPTH, &H80FFFFFF)
            verts(g + 32) = New CustomVertex.PositionColored(Lava.Right, Lava.Bottom, LAVACLOSENESS, &H80FFFFFF)
            verts(g + 33) = New CustomVertex.PositionColored(Lava.Right, Lava.Bottom, LAVADEPTH, &H80FFFFFF)
            verts(g + 34) = New CustomVertex.PositionColored(Lava.Right, Lava.Bottom, LAVACLOSENESS, &H80FFFFFF)
            verts(g + 35) = New CustomVertex.PositionColored(Lava.Left, Lava.Bottom, LAVADEPTH, &H80FFFFFF)
            ' Advancing by exactly 36 keeps each box's vertices contiguous. Any change to the
            ' per-box vertex count must be matched in the buffer's size and in whatever steps
            ' through the boxes when drawing.
            g += 36
            s += 0.0625F
        Next
        s = 0
        ' Water boxes repeat the lava layout vertex for vertex, with WATERCLOSENESS and WATERDEPTH
        ' as the z range. The first water box begins at 36 times the lava count, for example at
        ' index 108 after three lavas.
        For Each Water In Q.Waters
            verts(g) = New CustomVertex.PositionColored(Water.Left, Water.Top, WATERCLOSENESS, &H80FFFFFF)
            verts(g + 1) = New CustomVertex.PositionColored(Water.Left, Water.Bottom, WATERCLOSENESS, &H80FFFFFF)
            verts(g + 2) = New CustomVertex.PositionColored(Water.Right, Water.Top, WATERCLOSENESS, &H80FFFFFF)
            verts(g + 3) = New CustomVertex.PositionColored(Water.Right, Water.Bottom, WATERCLOSENESS, &H80FFFFFF)
            verts(g + 4) = New CustomVertex.PositionColored(Water.Right, Water.Top, WATERCLOSENESS, &H80FFFFFF)
            verts(g + 5) = New CustomVertex.PositionColored(Water.Left, Water.Bottom, WATERCLOSENESS, &H80FFFFFF)
            verts(g + 6) = New CustomVertex.PositionColored(Water.Left, Water.Top, WATERCLOSENESS, &H80FFFFFF)
            verts(g + 7) = New CustomVertex.PositionColored(Water.Right, Water.Top, WATERCLOSENESS, &H80FFFFFF)
            verts(g + 8) = New CustomVertex.PositionColored(Water.Left, Water.Top, WATERDEPTH, &H80FFFFFF)
            verts(g + 9) = New CustomVertex.PositionColored(Water.Right, Water.Top, WATERDEPTH, &H80FFFFFF)
            verts(g + 10) = New CustomVertex.PositionColored(Water.Left, Water.Top, WATERDEPTH, &H80FFFFFF)
            verts(g + 11) = New CustomVertex.PositionColored(Water.Right, Water.Top, WATERCLOSENESS, &H80FFFFFF)
            verts(g + 12) = New CustomVertex.PositionColored(Water.Left, Water.Top, WATERCLOSENESS, &H80FFFFFF)
            verts(g + 13) = New CustomVertex.PositionColored(Water.Left, Water.Top, WATERDEPTH, &H80FFFFFF)
            verts(g + 14) = New CustomVertex.PositionColored(Water.Left, Water.Bottom, WATERCLOSENESS, &H80FFFFFF)
            verts(g + 15) = New CustomVertex.PositionColored(Water.Left, Water.Bottom, WATERDEPTH, &H80FFFFFF)
            verts(g + 16) = New CustomVertex.PositionColored(Water.Left, Water.Bottom, WATERCLOSENESS, &H80FFFFFF)
            verts(g + 17) = New CustomVertex.PositionColored(Water.Left, Water.Top, WATERDEPTH, &H80FFFFFF)
            verts(g + 18) = New CustomVertex.PositionColored(Water.Right, Water.Top, WATERCLOSENESS, &H80FFFFFF)
            verts(g + 19) = New CustomVertex.PositionColored(Water.Right, Water.Bottom, WATERCLOSENESS, &H80FFFFFF)
            verts(g + 20) = New CustomVertex.PositionColored(Water.Right, Water.Top, WATERDEPTH, &H80FFFFFF)
            verts(g + 21) = New CustomVertex.PositionColored(Water.Right, Water.Bottom, WATERDEPTH, &H80FFFFFF)
            verts(g + 22) = New CustomVertex.PositionColored(Water.Right, Water.Top, WATERDEPTH, &H80FFFFFF)
            verts(g + 23) = New CustomVertex.PositionColored(Water.Right, Water.Bottom, WATERCLOSENESS, &H80FFFFFF)
            verts(g + 24) = New CustomVertex.PositionColored(Water.Left, Water.Top, WATERDEPTH, &H80FFFFFF)
            verts(g + 25) = New CustomVertex.PositionColored(Water.Right, Water.Top, WATERDEPTH, &H80FFFFFF)
            verts(g + 26) = New CustomVertex.PositionColored(Water.Left, Water.Bottom, WATERDEPTH, &H80FFFFFF)
            verts(g + 27) = New CustomVertex.PositionColored(Water.Right, Water.Top, WATERDEPTH, &H80FFFFFF)
            verts(g + 28) = New CustomVertex.PositionColored(Water.Right, Water.Bottom, WATERDEPTH, &H80FFFFFF)
            verts(g + 29) = New CustomVertex.PositionColored(Water.Left, Water.Bottom, WATERDEPTH, &H80FFFFFF)
            verts(g + 30) = New CustomVertex.PositionColored(Water.Left, Water.Bottom, WATERCLOSENESS, &H80FFFFFF)
            verts(g + 31) = New CustomVertex.PositionColored(Water.Left, Water.Bottom, WATERDEPTH, &H80FFFFFF)
            verts(g + 32) = New CustomVertex.PositionColored(Water.Right, Water.Bottom, WATERCLOSENESS, &H80FFFFFF)
            verts(g + 33) = New CustomVertex.PositionColored(Water.Right, Water.Bottom, WATERDEPTH, &H80FFFFFF)
            verts(g + 34) = New CustomVertex.PositionColored(Water.Right, Water.Bottom, WATERCLOSENESS, &H80FFFFFF)
            verts(g + 35) = New CustomVertex.PositionColored(Water.Left, Water.Bottom, WATERDEPTH, &H80FFFFFF)
            g += 36
            s += 0.0625F
        Next
        ' This loop reuses the variable name Water but iterates Q.Glasses. It builds the same
        ' 36-vertex box with GLASSCLOSENESS and GLASSDEPTH, starting right after all lava and
        ' water boxes.
        For Each Water In Q.Glasses
            verts(g) = New CustomVertex.PositionColored(Water.Left, Water.Top, GLASSCLOSENESS, &H50FFFFFF)
            verts(g + 1) = New CustomVertex.PositionColored(Water.Left, Water.Bottom, GLASSCLOSENESS, &H50FFFFFF)
            verts(g + 2) = New CustomVertex.PositionColored(Water.Right, Water.Top, GLASSCLOSENESS, &H50FFFFFF)
            verts(g + 3) = New CustomVertex.PositionColored(Water.Right, Water.Bottom, GLASSCLOSENESS, &H50FFFFFF)
            verts(g + 4) = New CustomVertex.PositionColored(Water.Right, Water.Top, GLASSCLOSENESS, &H50FFFFFF)
            verts(g + 5) = New CustomVertex.PositionColored(Water.Left, Water.Bottom, GLASSCLOSENESS, &H50FFFFFF)
            verts(g + 6) = New CustomVertex.PositionColored(Water.Left, Water.Top, GLASSCLOSENESS, &H50FFFFFF)
            verts(g + 7) = New CustomVertex.PositionColored(Water.Right, Water.Top, GLASSCLOSENESS, &H50FFFFFF)
            verts(g + 8) = New CustomVertex.PositionColored(Water.Left, Water.Top, GLASSDEPTH, &H50FFFFFF)
            verts(g + 9) = New CustomVertex.PositionColored(Water.Right, Water.Top, GLASSDEPTH, &H50FFFFFF)
            verts(g + 10) = New CustomVertex.PositionColored(Water.Left, Water.Top, GLASSDEPTH, &H50FFFFFF)
            verts(g + 11) = New CustomVertex.PositionColored(Water.Right, Water.Top, GLASSCLOSENESS, &H50FFFFFF)
            verts(g + 12) = New CustomVertex.PositionColored(Water.Left, Water.Top, GLASSCLOSENESS, &H50FFFFFF)
            verts(g + 13) = New CustomVertex.PositionColored(Water.Left, Water.Top, GLASSDEPTH, &H50FFFFFF)
            verts(g + 14) = New CustomVertex.PositionColored(Water.Left, Water.Bottom, GLASSCLOSENESS, &H50FFFFFF)
            verts(g + 15) = New CustomVertex.PositionColored(Water.Left, Water.Bottom, GLASSDEPTH, &H50FFFFFF)
            verts(g + 16) = New CustomVertex.PositionColored(Water.Left, Water.Bottom, GLASSCLOSENESS, &H50FFFFFF)
            verts(g + 17) = New CustomVertex.PositionColored(Water.Left, Water.Top, GLASSDEPTH, &H50FFFFFF)
            verts(g + 18) = New CustomVertex.PositionColored(Water.Right, Water.Top, GLASSCLOSENESS, &H50FFFFFF)
            verts(g + 19) = New CustomVertex.PositionColored(Water.Right, Water.Bottom, GLASSCLOSENESS, &H50FFFFFF)
            verts(g + 20) = New CustomVertex.PositionColored(Water.Right, Water.Top, GLASSDEPTH, &H50FFFFFF)
            verts(g + 21) = New CustomVertex.PositionColored(Water.Right, Water.Bottom, GLASSDEPTH, &H50FFFFFF)
            verts(g + 22) = New CustomVertex.PositionColored(Water.Right, Water.Top, GLASSDEPTH, &H50FFFFFF)
            verts(g + 23) = New CustomVertex.PositionColored(Water.Right, Water.Bottom, GLASSCLOSENESS, &H50FFFFFF)
            verts(g + 24) = New CustomVertex.PositionColored(Water.Left, Water.Top, GLASSDEPTH, &H50FFFFFF)
            verts(g + 25) = New CustomVertex.PositionColored(Water.Right, Water.Top, GLASSDEPTH, &H50FFFFFF)
            verts(g + 26) = New CustomVertex.PositionColored(Water.Left, Water.Bottom, GLASSDEPTH, &H50FFFFFF)
            verts(g + 27) = New CustomVertex.PositionColored(Water.Right, Water.Top, GLASSDEPTH, &H50FFFFFF)
            verts(g + 28) = New CustomVertex.PositionColored(Water.Right, Water.Bottom, GLASSDEPTH, &H50FFFFFF)
            verts(g + 29) = New CustomVertex.PositionColored(Water.Left, Water.Bottom, GLASSDEPTH, &H50FFFFFF)
            verts(g + 30) = New CustomVertex.PositionColored(Water.Left, Water.Bottom, GLASSCLOSENESS, &H50FFFFFF)
            verts(g + 31) = New CustomVertex.PositionColored(Water.Left, Water.Bottom, GLASSDEPTH, &H50FFFFFF)
            verts(g + 32) = New CustomVertex.PositionColored(Water.Right, Water.Bottom, GLASSCLOSENESS, &H50FFFFFF)
            verts(g + 33) = New CustomVertex.PositionColored(Water.Right, Water.Bottom, GLASSDEPTH, &H50FFFFFF)
            verts(g + 34) = New CustomVertex.PositionColored(Water.Right, Water.Bottom, GLASSCLOSENESS, &H50FFFFFF)
            verts(g + 35) = New CustomVertex.PositionColored(Water.Left, Water.Bottom, GLASSDEPTH, &H50FFFFFF)
            ' After this loop g equals 36 times the total number of lava, water and glass
            ' rectangles, which is the count of vertices this method wrote.
            g += 36
            s += 0.0625F
        Next
        ' Unlock must come after the last write and before the buffer is drawn. The method reaches
        ' it only when every rectangle was written without an exception.
        vxbf.Unlock()
    End Sub

End Class
End Namespace
