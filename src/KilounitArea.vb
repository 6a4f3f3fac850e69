' Defines the SuiteReturnType result codes and the KilounitArea tally of per-kind element counts.
' SuiteReturnType numbers its members from zero, so NoReturn is both the first code and the value
' of any unassigned variable of that type.
Option Explicit On
Option Strict On
Namespace Project3
    Public Enum SuiteReturnType As Integer
        NoReturn
        Landing
        HeadBanger
        Crush
        AdjustSlope
        Wallkick
        SlopeClimbing
    End Enum
    ''' <summary>
    ''' A value type of plain Integer counters: a new instance starts with every count at zero, and
    ''' assigning it or passing it ByVal yields an independent copy, so increments on a copy never
    ''' reach the original.
    ''' </summary>
    Public Structure KilounitArea
        Public PlatformCount As Integer
        Public WallCount As Integer
        Public LavaCount As Integer
        Public JumpCount As Integer
        Public IceCount As Integer
        Public BackdropCount As Integer
        Public TrapPlatformCount As Integer
        Public SlopedwallCount As Integer
        Public ColumnCount As Integer
        Public ExtrawallCount As Integer
        Public CrateCount As Integer
        Public BackcrateCount As Integer
        Public LadderCount As Integer
        Public RopeCount As Integer
        Public GroundCount As Integer
        Public BulbCount As Integer
        Public ForeFenceCount As Integer
        Public AftFenceCount As Integer
        Public FieldFenceCount As Integer
        Public EyeBeamCount As Integer
        Public CrossStayCount As Integer
        Public PlantCount As Integer
        Public StatueCount As Integer
        Public PictureCount As Integer
        Public VideoscreenCount As Integer
        Public AshtrayCount As Integer
        Public PhoneBoothCount As Integer
        Public SignCount As Integer
        Public BenchCount As Integer
    End Structure
End Namespace
