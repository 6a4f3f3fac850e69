' Declares what an IWallmove exposes: location and boundary rectangles, per-axis deltas, an
' integer Offset and three move routines.
Option Explicit On
Option Strict On
Namespace Project3
    Public Interface IWallmove
        Property Loc() As RectangleF
        Property dX() As Single
        Property dY() As Single
        Property Boundary() As RectangleF
        Sub Offset(ByVal dx As Integer, ByVal dy As Integer)
        Sub MoveWall()
        Sub MoveHorizontal()
        Sub MoveVertical()
    End Interface
End Namespace
