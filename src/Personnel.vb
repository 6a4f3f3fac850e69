' Defines the ShotTypes codes and the Friend Personnel record, which gathers position, motion
' flags, health, shots, owned bullet and weapon flags, coin count and ability switches in one
' value type.
Option Explicit On
Option Strict On
Namespace Project3
    ''' <summary>
    ''' Members run 0 to 10 in declaration order; ShockWave, as zero, is what an unset BulletType
    ''' holds.
    ''' </summary>
    Public Enum ShotTypes As Integer
        ShockWave
        Aquabullet
        Napalm
        Rubberet
        Screwer
        ForceMod
        Corkwheel
        Stonebullet
        Plasma
        Pearl
        Homing

    End Enum
    ''' <summary>
    ''' Assignment copies the scalar fields, but Shots, OwnedBullets and OwnedWeapons are array
    ''' references shared by both copies; in a fresh instance those arrays are Nothing and must be
    ''' allocated before indexing.
    ''' </summary>
    Friend Structure Personnel
        Public Loc As RectangleF
        Public Direc As Integer
        Public AnimCycler As Integer
        Public IsJumping As Boolean
        Public IsLongJumping As Boolean
        Public Veloc As Single
        Public HorizontVeloc As Single
        Public OnIce As Boolean
        Public InWater As Boolean
        Public OnSlope As Boolean
        Public WKReady As Boolean
        Public WKActive As Boolean
        Public LeftEnd As Single
        Public RightEnd As Single
        Public LH As Single
        Public RH As Single
        Public IsClimbing As Boolean
        Public LB As Single
        Public Lives As Integer
        Public HP As Integer
        Public TemporarilyInvulnerable As Integer
        Public Shots() As SelfBullet
        Public IsShooting As Boolean
        Public BulletType As ShotTypes
        Public WeaponType As ShotPattern
        Public OwnedBullets() As Boolean
        Public OwnedWeapons() As Boolean
        Public Coincount As Integer
        Public DefenseUp As Boolean
        Public EvadeUp As Boolean
        Public VisionUp As Boolean
        Public ShotTime As Integer
        Public ShotSpeed As Single
        Public LongJumpEnable As Boolean
        Public WallKickEnable As Boolean
        Public DoubleJumpEnable As Boolean
        Public IceStopEnable As Boolean
        Public FlameRetardEnable As Boolean
        Public MysticPowerEnable As Boolean
    End Structure
End Namespace
