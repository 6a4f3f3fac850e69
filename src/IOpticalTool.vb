' Declares a single Illumination method that takes a LevelSuite and a point.
Option Explicit On
Option Strict On
Namespace Project3
    Public Interface IOpticalTool
        Sub Illumination(ByVal Q As LevelSuite, ByVal P As PointF)
    End Interface
End Namespace
