' Lists fifteen SonicEventType values numbered 0 to 14 in declaration order, so reordering them
' changes their integer values.
Option Explicit On
Option Strict On
Namespace Project3
    Public Enum SonicEventType As Integer
        ShotHit
        ShotDefend
        ShotThru
        Explosion
        ShotRavage
        Landing
        Splash
        Shoot
        GateOpen
        BreakGlass
        HitGlass
        Negate
        Coinage
        HitOne
        HitTwo
    End Enum
End Namespace
