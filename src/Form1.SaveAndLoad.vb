' Persists player progress and key bindings between sessions, and splits long text into
' fixed-width lines for display. SaveGame and LoadGame write and read one binary file field by
' field with no header or length prefix, so both must list the same fields in the same order with
' the same types. LoadGame ends by calling UpdateUnlockedRows, which works out which level rows
' are open from the coin totals it has just restored. SaveControls and LoadControls handle
' thirteen key bindings the same way, as key names, one per line, in a text file in the files
' folder under the startup path.
Option Strict On
Option Explicit On

Imports System.Math
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports Microsoft.DirectX.Direct3DX
Imports Microsoft.DirectX.DirectSound
Imports System.IO
Imports Microsoft.DirectX.AudioVideoPlayback
Namespace Project3
Partial Public Class Form1

    Inherits System.Windows.Forms.Form


    'controls
    'End controls

    Private Sub SetCusText(ByVal FullText As String)
        Dim Counter As Integer = 0
        ' Nothing sets the line count to zero and leaves the existing CusText entries as they
        ' were.
        If FullText Is Nothing Then
            CusLines = 0
        Else
            ' Text that fits in one line is stored whole. Longer text is cut into chunks of
            ' CHARACTERCOUNT characters, and only the last chunk may be shorter.
            If FullText.Length <= CHARACTERCOUNT Then
                CusText(0) = FullText
                CusLines = 1
            Else
                CusLines = 0
                ' Chunk n starts at n * CHARACTERCOUNT, so Counter \ CHARACTERCOUNT is its slot in
                ' CusText. If CHARACTERCOUNT were 40, a 95-character text would fill slots 0, 1
                ' and 2 with 40, 40 and 15 characters and give CusLines 3. CusText needs a slot
                ' for every chunk, or the assignment throws IndexOutOfRangeException.
                Do While Counter < FullText.Length
                    ' Substring(Counter, CHARACTERCOUNT) throws when fewer than CHARACTERCOUNT
                    ' characters remain, so the tail takes the rest of the string instead.
                    If FullText.Length < Counter + CHARACTERCOUNT Then
                        CusText(Counter \ CHARACTERCOUNT) = FullText.Substring(Counter)
                    Else
                        CusText(Counter \ CHARACTERCOUNT) = FullText.Substring(Counter, CHARACTERCOUNT)
                    End If
                    Counter += CHARACTERCOUNT
                    CusLines += 1
                Loop
                If CusLines >= CHARLINECOUNT Then CusLines = 34
            End If
        End If
    End Sub

    ''' <summary>
    ''' FileMode.Create truncates any existing file at the path, so each save replaces the previous
    ''' one completely.
    ''' </summary>
    Private Sub SaveGame(ByVal Filename As String)
        Dim IM As New FileStream(Filename, FileMode.Create)
        Dim BW As New BinaryWriter(IM)
        Dim Counter As Integer
        AutoSaveLevel = Filename   ' AutoSave Level

        ' Writes three fields per level, interleaved, for levels 0 through NUMLEVELSEX. LoadGame
        ' reads CoinCount back with ReadInt32, so these values must be written as 4-byte integers.
        For Counter = 0 To NUMLEVELSEX
            BW.Write(CompletedLev(Counter))
            BW.Write(CoinCount(Counter))
            BW.Write(HasUpgrade(Counter))
        Next

        ' Weapons 0-9, weapons 10-19 and bullets 0-9 are interleaved by index rather than written
        ' as blocks. LoadGame must use the same interleaving.
        For Counter = 0 To 9 'the 10 extra special weapons
            BW.Write(Player.OwnedWeapons(Counter))
            BW.Write(Player.OwnedWeapons(10 + Counter))
            BW.Write(Player.OwnedBullets(Counter))
        Next

        ' Only the upper bound of the shot array is stored, not the shots themselves.
        BW.Write(Player.Shots.GetUpperBound(0))
        BW.Write(Player.ShotTime)
        BW.Write(Player.ShotSpeed)

        BW.Write(Player.LongJumpEnable)
        BW.Write(Player.DefenseUp)
        BW.Write(Player.EvadeUp)

        BW.Write(Player.VisionUp)
        BW.Write(Player.IceStopEnable)
        BW.Write(Player.FlameRetardEnable)

        BW.Write(Player.WallKickEnable)
        BW.Write(Player.DoubleJumpEnable)
        BW.Write(Player.MysticPowerEnable)

        BW.Write(False)

        ' Closing the writer flushes its buffered bytes and closes the underlying stream. Without
        ' it the end of the save could be missing.
        BW.Close()
        IM.Close()
    End Sub
    ''' <summary>
    ''' Reads fields in exactly the order SaveGame writes them, so a field added, removed or moved
    ''' must change both methods together. A missing file throws FileNotFoundException, and a
    ''' short file makes a read throw EndOfStreamException.
    ''' </summary>
    Private Sub LoadGame(ByVal Filename As String)
        Dim IM As New FileStream(Filename, FileMode.Open)
        Dim BR As New BinaryReader(IM)
        Try
        Dim Counter As Integer
        AutoSaveLevel = Filename  ' AutoSave Level

        For Counter = 0 To NUMLEVELSEX
            CompletedLev(Counter) = BR.ReadBoolean
            CoinCount(Counter) = BR.ReadInt32
            HasUpgrade(Counter) = BR.ReadBoolean
        Next

        For Counter = 0 To 9 'the 10 extra special weapons
            Player.OwnedWeapons(Counter) = BR.ReadBoolean
            Player.OwnedWeapons(10 + Counter) = BR.ReadBoolean
            Player.OwnedBullets(Counter) = BR.ReadBoolean
        Next

        ' H is the saved upper bound, so ReDim creates H + 1 slots; a saved 2 gives slots 0 to 2.
        ' Each slot gets a new zeroed SelfBullet, so only the array size comes back from the file,
        ' not any shot state.
        Dim H As Integer = BR.ReadInt32
        ReDim Player.Shots(H)
        For Counter = 0 To H
            Player.Shots(Counter) = New SelfBullet(0, 0, 0, 0, 0, 0, 0)
        Next
        Player.ShotTime = BR.ReadInt32
        Player.ShotSpeed = BR.ReadSingle

        Player.LongJumpEnable = BR.ReadBoolean
        Player.DefenseUp = BR.ReadBoolean
        Player.EvadeUp = BR.ReadBoolean

        Player.VisionUp = BR.ReadBoolean
        Player.IceStopEnable = BR.ReadBoolean
        Player.FlameRetardEnable = BR.ReadBoolean

        Player.WallKickEnable = BR.ReadBoolean
        Player.DoubleJumpEnable = BR.ReadBoolean
        Player.MysticPowerEnable = BR.ReadBoolean

        ' Must run after the CoinCount loop, because unlocks are derived from the coin counts just
        ' read.
        UpdateUnlockedRows()

        Finally
        ' Runs even when a read throws, so a truncated save still has its file closed.
        BR.Close()
        IM.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Levels form 8 rows of 9, with level index Col + 9 * z covering 0 to 71. A row unlocks when
    ''' its coins exceed 90% of its maximum, rounded by Convert.ToInt32 with halves going to the
    ''' even neighbour. For example, a row maximum of 45 gives 40.5, which rounds to 40, so 41 coins
    ''' are needed. The method only ever sets RowUnlocked to True, so a row unlocked earlier stays
    ''' unlocked even after loading a save with fewer coins.
    ''' </summary>
    Sub UpdateUnlockedRows()
        Dim CC, MC As Integer

        'i could have just done this every time, but this works good as well
        Dim Counter, Col As Integer
        For z As Integer = 0 To 7
            CC = 0
            MC = 0
            For Col = 0 To 8
                Counter = Col + (9 * z)
                CC += CoinCount(Counter)
                MC += MaxCoinCount(Counter)
            Next
            If Convert.ToInt32(MC * 0.9) < CC Then
                RowUnlocked(z) = True
            End If
        Next

    End Sub

    ''' <summary>
    ''' Reads thirteen key names, one per line, in the order SaveControls writes them. A name that
    ''' is not a Keys member makes Enum.Parse throw ArgumentException. A file with too few lines
    ''' makes ReadLine return Nothing, and Enum.Parse then throws ArgumentNullException. Bindings
    ''' parsed before the failure keep their new values.
    ''' </summary>
    Private Sub LoadControls()

        Dim FS2 As StreamReader = New StreamReader(Application.StartupPath & "\files\ctrls.txt")
        Dim Temp As String
        Try

        Temp = FS2.ReadLine
        UpKey = CType(System.Enum.Parse(GetType(Keys), Temp), Keys)
        Temp = FS2.ReadLine
        DownKey = CType(System.Enum.Parse(GetType(Keys), Temp), Keys)
        Temp = FS2.ReadLine
        LeftKey = CType(System.Enum.Parse(GetType(Keys), Temp), Keys)
        Temp = FS2.ReadLine
        RightKey = CType(System.Enum.Parse(GetType(Keys), Temp), Keys)
        Temp = FS2.ReadLine
        JumpKey = CType(System.Enum.Parse(GetType(Keys), Temp), Keys)
        Temp = FS2.ReadLine
        FireKey = CType(System.Enum.Parse(GetType(Keys), Temp), Keys)
        Temp = FS2.ReadLine
        RunKey = CType(System.Enum.Parse(GetType(Keys), Temp), Keys)
        Temp = FS2.ReadLine
        MenuKey = CType(System.Enum.Parse(GetType(Keys), Temp), Keys)
        Temp = FS2.ReadLine
        UseDoorKey = CType(System.Enum.Parse(GetType(Keys), Temp), Keys)
        Temp = FS2.ReadLine
        WeaponPrevKey = CType(System.Enum.Parse(GetType(Keys), Temp), Keys)
        Temp = FS2.ReadLine
        WeaponNextKey = CType(System.Enum.Parse(GetType(Keys), Temp), Keys)
        Temp = FS2.ReadLine
        BulletPrevKey = CType(System.Enum.Parse(GetType(Keys), Temp), Keys)
        Temp = FS2.ReadLine
        BulletNextKey = CType(System.Enum.Parse(GetType(Keys), Temp), Keys)

        Finally
        ' Closes the file even when parsing throws.
        FS2.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Writes each binding as its Keys name, which Enum.Parse in LoadControls turns back into the
    ''' same value. Only the line order ties each line to its binding.
    ''' </summary>
    Private Sub SaveControls()

        Dim FS2 As StreamWriter = New StreamWriter(Application.StartupPath & "\files\ctrls.txt")

        FS2.WriteLine(UpKey.ToString)
        FS2.WriteLine(DownKey.ToString)
        FS2.WriteLine(LeftKey.ToString)
        FS2.WriteLine(RightKey.ToString)
        FS2.WriteLine(JumpKey.ToString)
        FS2.WriteLine(FireKey.ToString)
        FS2.WriteLine(RunKey.ToString)
        FS2.WriteLine(MenuKey.ToString)
        FS2.WriteLine(UseDoorKey.ToString)
        FS2.WriteLine(WeaponPrevKey.ToString)
        FS2.WriteLine(WeaponNextKey.ToString)
        FS2.WriteLine(BulletPrevKey.ToString)
        FS2.WriteLine(BulletNextKey.ToString)

        ' Closing flushes the writer's buffer; without it the file could be left empty or partial.
        FS2.Close()
    End Sub

End Class

End Namespace
