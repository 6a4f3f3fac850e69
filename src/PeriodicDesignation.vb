Option Explicit On
Option Strict On
Namespace Project3
    ''' <summary>
    ''' One enum serves several shapes, and the comments inside mark which values belong to which.
    ''' </summary>
    Public Enum PeriodicDesignation As Integer
        '*whether or not rotation is affected by time-state
        Stable
        CosineFxn
        SineFxn
        'for diamondplat:
        Triangle
        Hexagon
        Trapezoid
        Scalene
        'for slopedwall:
        TriangleforSquare
        HexagonforSquare
        TrapezoidforRightTriangle
        ScaleneforWedge
    End Enum
End Namespace
