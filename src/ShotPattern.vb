' Enumerates twenty ShotPattern values numbered 0 to 19 in declaration order; SingleShot, as zero,
' is the default for an unassigned field such as Personnel.WeaponType.
Option Explicit On
Option Strict On
Namespace Project3
    Public Enum ShotPattern As Integer
        SingleShot
        HurdledShot
        SpreadShot
        ParabolicShot
        VerticalShot
        WideShot
        CartridgeShot
        SplitterShot
        AlphaShot
        BackhandShot
        MeteorShot
        SprinkleShot
        BoomerangShot
        FivewayShot
        VolleyShot
        TetradShot
        AberrationShot
        SixteenShot
        HighstormShot
        ClusterShot
    End Enum
End Namespace
