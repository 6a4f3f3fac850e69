Namespace Project3
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'NEW SHOT
    ''' <summary>
    ''' Fires one volley of the equipped weapon (Player.WeaponType, each ShotPattern as its
    ''' description in Messages tells) loaded with the equipped bullet (Player.BulletType), from
    ''' the middle of the player toward the side it faces (Direc 1 is right). Every bullet takes a
    ''' slot of Player.Shots that is not flying, so a volley never holds more bullets than there
    ''' are free slots: the rest of the pattern is dropped. The bullets join Q.Monsters, where
    ''' Movement moves them, hits with them and frees their slots again. Nothing is fired before
    ''' the Shockwave bullets are owned, so the call on reaching the title screen only resets the
    ''' shots.
    ''' </summary>
    Private Sub NewShot()
        Dim Free As New ArrayList()
        For Idx As Integer = 0 To Player.Shots.Length - 1
            ' A shot still flying when a level was loaded is gone from Q.Monsters, so nothing
            ' would ever land it: its slot is free again.
            If Player.Shots(Idx).Flying AndAlso Not Q.Monsters.Contains(Player.Shots(Idx)) Then Player.Shots(Idx).Flying = False
            If Not Player.Shots(Idx).Flying Then Free.Add(Idx)
        Next
        If Player.OwnedBullets(0) = False Then Exit Sub

        ' F is the facing sign, S the forward speed; X, Y the middle of the player.
        Dim F As Single = 1.0F
        If Player.Direc <> 1 Then F = -1.0F
        Dim S As Single = Player.ShotSpeed
        Dim X As Single = Player.Loc.X + HALFWIDTH, Y As Single = Player.Loc.Y + HALFHEIGHT
        Dim Head As Single = Player.Loc.Top - HALFWIDTH
        ' Each entry is Xo, Yo, Vxo, Vyo, Axo, Ayo of one bullet, in firing order.
        Dim P As New ArrayList()
        Dim k As Integer
        Select Case Player.WeaponType
            Case ShotPattern.SingleShot
                P.Add(New Single() {X, Y, F * S, 0, 0, 0})
            Case ShotPattern.HurdledShot
                ' One in front, one from above the head.
                P.Add(New Single() {X, Y, F * S, 0, 0, 0})
                P.Add(New Single() {X, Head, F * S, 0, 0, 0})
            Case ShotPattern.SpreadShot
                For k = -1 To 1
                    P.Add(New Single() {X, Y, F * S, k * S / 4, 0, 0})
                Next
            Case ShotPattern.ParabolicShot
                P.Add(New Single() {X, Y, F * S, -S, 0, LOWGRAVITY})
            Case ShotPattern.VerticalShot
                P.Add(New Single() {X, Y, 0, -S, 0, 0})
            Case ShotPattern.WideShot
                ' Three in a straight line one above another.
                For k = -1 To 1
                    P.Add(New Single() {X, Y + k * 12, F * S, 0, 0, 0})
                Next
            Case ShotPattern.CartridgeShot
                AddCartridge(P, X, Y, F, S)
            Case ShotPattern.SplitterShot
                ' Side by side, pushed apart up and down.
                P.Add(New Single() {X, Y, F * S, 0, 0, -S / 80})
                P.Add(New Single() {X, Y, F * S, 0, 0, S / 80})
            Case ShotPattern.AlphaShot
                ' Each curves back across the other's path: they cross S * 15 ahead after 30
                ' frames and trail back behind, the loop and the tails of an alpha.
                P.Add(New Single() {X, Y, F * S, -S / 2, -F * S / 30, S / 30})
                P.Add(New Single() {X, Y, F * S, S / 2, -F * S / 30, -S / 30})
            Case ShotPattern.BackhandShot
                ' Thrown behind, then pulled forward ever faster.
                For k = -1 To 1
                    P.Add(New Single() {X, Y + k * 8, -F * S / 2, 0, F * S / 20, 0})
                Next
            Case ShotPattern.MeteorShot
                ' A square of four, diagonally downward.
                For k = 0 To 3
                    P.Add(New Single() {X + F * 8 * (k Mod 2), Y + 8 * (k \ 2), F * S * Cos45, S * Sin45, 0, 0})
                Next
            Case ShotPattern.SprinkleShot
                ' Down from the feet, slowing and rising in front.
                For k = 2 To 4
                    P.Add(New Single() {X, Player.Loc.Bottom, F * S * k / 4, S / 2, 0, -S / 40})
                Next
            Case ShotPattern.BoomerangShot
                ' Ahead, turning back after 20 frames and passing behind.
                For k = -1 To 1
                    P.Add(New Single() {X, Y, F * S, k * S / 8, -F * S / 20, 0})
                Next
            Case ShotPattern.FivewayShot
                For k = -1 To 1
                    P.Add(New Single() {X, Y, F * S, k * S / 4, 0, 0})
                Next
                P.Add(New Single() {X, Y, 0, -S, 0, 0})
                P.Add(New Single() {X, Y, 0, S, 0, 0})
            Case ShotPattern.VolleyShot
                ' A small rectangle of four.
                For k = 0 To 3
                    P.Add(New Single() {X + F * 12 * (k \ 2), Y - 6 + 12 * (k Mod 2), F * S, 0, 0, 0})
                Next
            Case ShotPattern.TetradShot
                ' The bar of the T spreads like the three-way, its stem follows behind.
                For k = -1 To 1
                    P.Add(New Single() {X + F * 12, Y + k * 12, F * S, k * S / 4, 0, 0})
                Next
                P.Add(New Single() {X, Y, F * S, 0, 0, 0})
            Case ShotPattern.AberrationShot
                ' Fanned out and bent back, all five meet again 24 frames on, then fan out
                ' crosswise.
                For k = -2 To 2
                    P.Add(New Single() {X, Y, F * S, k * S / 4, 0, -k * S / 50})
                Next
            Case ShotPattern.SixteenShot
                For k = 0 To 15
                    P.Add(New Single() {X, Y, S * CSng(Math.Cos(k * PiEighth)), S * CSng(Math.Sin(k * PiEighth)), 0, 0})
                Next
            Case ShotPattern.HighstormShot
                ' One in front; five from above the head sweeping from ahead to straight up.
                P.Add(New Single() {X, Y, F * S, 0, 0, 0})
                For k = 0 To 4
                    P.Add(New Single() {X, Head, F * S * CSng(Math.Cos(k * PiEighth)), -S * CSng(Math.Sin(k * PiEighth)), 0, 0})
                Next
            Case ShotPattern.ClusterShot
                ' A pair of cartridge shots, one above the other.
                AddCartridge(P, X, Y - 8, F, S)
                AddCartridge(P, X, Y + 8, F, S)
        End Select

        Dim Fired As Integer = 0
        For Each V As Single() In P
            If Fired >= Free.Count Then Exit For
            Dim Slot As Integer = CInt(Free(Fired))
            Player.Shots(Slot) = LoadShot(V(0), V(1), V(2), V(3), V(4), V(5))
            Player.Shots(Slot).Flying = True
            Q.Monsters.Add(Player.Shots(Slot))
            Fired += 1
        Next
        ' Shows the shooting frame of the player for this frame.
        If Fired > 0 Then Player.IsShooting = True
    End Sub

    ''' <summary>
    ''' Three bullets ahead, each with its own random speed (0.75 to 1.25 of S) and rise or fall
    ''' (up to a quarter of S), a shotgun's spread.
    ''' </summary>
    Private Sub AddCartridge(ByVal P As ArrayList, ByVal X As Single, ByVal Y As Single, ByVal F As Single, ByVal S As Single)
        For k As Integer = 1 To 3
            P.Add(New Single() {X, Y, F * S * CSng(0.75 + Ri.NextDouble() / 2), S * CSng(Ri.NextDouble() - 0.5) / 2, 0, 0})
        Next
    End Sub

    ''' <summary>
    ''' One bullet of the equipped type: its Self class, which Movement maps back to that
    ''' ShotTypes value when it hits. It lasts Player.ShotTime frames.
    ''' </summary>
    Private Function LoadShot(ByVal Xo As Single, ByVal Yo As Single, ByVal Vxo As Single, ByVal Vyo As Single, ByVal Axo As Single, ByVal Ayo As Single) As SelfBullet
        Dim T As Integer = Player.ShotTime
        Select Case Player.BulletType
            Case ShotTypes.Aquabullet
                Return New SelfAquabullet(Xo, Yo, Vxo, Vyo, Axo, Ayo, T)
            Case ShotTypes.Napalm
                Return New SelfNapalm(Xo, Yo, Vxo, Vyo, Axo, Ayo, T)
            Case ShotTypes.Rubberet
                Return New SelfRubberet(Xo, Yo, Vxo, Vyo, Axo, Ayo, T)
            Case ShotTypes.Screwer
                Return New SelfScrewer(Xo, Yo, Vxo, Vyo, Axo, Ayo, T)
            Case ShotTypes.ForceMod
                Return New SelfForceMod(Xo, Yo, Vxo, Vyo, Axo, Ayo, T)
            Case ShotTypes.Corkwheel
                ' Corkwheels fall under gravity and roll once they land.
                Return New SelfCorkwheel(Xo, Yo, Vxo, Vyo, Axo, Ayo + GRAVITY, T)
            Case ShotTypes.Stonebullet
                Return New SelfStoneBullet(Xo, Yo, Vxo, Vyo, Axo, Ayo, T)
            Case ShotTypes.Plasma
                Return New SelfPlasma(Xo, Yo, Vxo, Vyo, Axo, Ayo, T)
            Case ShotTypes.Pearl
                Return New SelfPearl(Xo, Yo, Vxo, Vyo, Axo, Ayo, T)
            Case Else
                Return New SelfBullet(Xo, Yo, Vxo, Vyo, Axo, Ayo, T)
        End Select
    End Function
End Class
End Namespace
