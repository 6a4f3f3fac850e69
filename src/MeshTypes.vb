' Chooses which primitive the MeshPlus primitive constructor builds; Cylinder is 0 and Sphere 1.
Option Explicit On
Option Strict On
Namespace Project3
    Public Enum MeshTypes As Integer
        Cylinder
        Sphere

    End Enum
End Namespace
