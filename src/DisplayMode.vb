' Enumerates the DisplayMode values as integers 0 to 16 in declaration order, so IPIntroscrn is
' the default and reordering shifts later values.
Namespace Project3
    Public Enum DisplayMode As Integer
        IPIntroscrn
        OpenToMainscrn
        Mainscrn
        CloseMainscrn
        GameIntro
        Regular
        YouDied
        LevelIntro
        LoadScreen
        LevelTransfer
        PauseMenu
        SaveScreen
        WeaponSelect
        EndCredits
        OptionsMenu
        ControlsMenu
        VictoryCutscene
    End Enum
End Namespace
