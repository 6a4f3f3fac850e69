' Defines projectile variants and short-lived effect objects that act on level geometry read from
' LevelSuite. SelfPearl runs the inherited bullet movement and then stops flying once its location
' falls inside a wall, extra wall, crate or switch gate. DirectNape and DirectAquaBullet point
' their velocity at a target rectangle's top-left corner at a fixed speed, and re-aim from their
' current position on Refocus. Explosion, Negation and Shard implement IMonster as timed objects
' that Harm never changes: Move counts a timeout down until Dead returns true, and IntersectsWith
' reports overlap only on ticks where the timeout Mod 10 is 1. Shard also slides, falls, bounces
' and spins against the level's lists of rectangles.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3
Public Class SelfPearl
    Inherits SelfBullet
    ''' <summary>
    ''' Set when the pearl's location is found inside a blocking rectangle. Nothing here sets it
    ''' back to False, so once it is True every later Move grounds the pearl again.
    ''' </summary>
    Private attenuate As Boolean

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, _
                ByVal Vxo As Single, ByVal Vyo As Single, ByVal Axo As Single, ByVal Ayo As Single, _
                 ByVal Timeout As Integer)
        MyBase.New(Xo, Yo, Vxo, Vyo, Axo, Ayo, Timeout)

    End Sub

    Public Overrides ReadOnly Property ID() As Integer
        Get
            Return 23
        End Get
    End Property

    ''' <summary>
    ''' Calls the inherited Move first so the test uses the updated Loc. It then walks the five
    ''' lists in lockstep by index I, up to the longest list's count, and stops at the first
    ''' rectangle that contains Loc.
    ''' </summary>
    Public Overrides Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite)
        Dim Z As System.Drawing.RectangleF = Nothing
        Dim W As System.Drawing.RectangleF
        Dim G As System.Drawing.RectangleF
        Dim I As Integer = 0
        MyBase.Move(R, Q)
        ' Largest count among the five lists. Shorter lists are padded with RectangleF.Empty, and
        ' its zero size makes Contains false, so padding never counts as a hit. Example: with 3
        ' walls and 7 crates, sup is 7 and wB is empty for I = 3 to 6.
        Dim sup As Integer = Math.Max(Math.Max(Math.Max(Math.Max(Q.Walls.Count, Q.Extrawalls.Count), Q.Crates.Count), Q.RTDs.Count), Q.Pneumos.Count)
        ' A Do...Loop While body runs at least once. With all lists empty it makes one pass at I =
        ' 0 against empty rectangles and finds nothing.
        Do
            Dim wB As System.Drawing.RectangleF
            Dim wC As System.Drawing.RectangleF
            If I < Q.Walls.Count Then
                wB = DirectCast(Q.Walls(I), System.Drawing.RectangleF)
            Else
                wB = System.Drawing.RectangleF.Empty
            End If
            If I < Q.Extrawalls.Count Then
                wC = DirectCast(Q.Extrawalls(I), System.Drawing.RectangleF)
            Else
                wC = System.Drawing.RectangleF.Empty
            End If
            If I < Q.Crates.Count Then
                W = DirectCast(Q.Crates(I), System.Drawing.RectangleF)
            Else
                W = System.Drawing.RectangleF.Empty
            End If
            If I < Q.RTDs.Count Then
                ' RTDs and Pneumos hold OpenerSwitch objects, and only the Gate rectangle of each
                ' one is tested.
                G = DirectCast(Q.RTDs(I), OpenerSwitch).Gate
            Else
                G = System.Drawing.RectangleF.Empty
            End If
            If I < Q.Pneumos.Count Then
                Z = DirectCast(Q.Pneumos(I), OpenerSwitch).Gate
            Else
                Z = System.Drawing.RectangleF.Empty
            End If
            If wB.Contains(Loc) OrElse wC.Contains(Loc) OrElse W.Contains(Loc) OrElse G.Contains(Loc) OrElse Z.Contains(Loc) Then
                attenuate = True
            End If
            I += 1
        Loop While Not attenuate AndAlso I < sup
        ' Clearing Flying is the only effect of a hit. The pearl's position is left where the base
        ' movement put it.
        If attenuate Then Flying = False
    End Sub
End Class

Public Class DirectNape
    Inherits Napalm
    ''' <summary>
    ''' Kept so that Refocus can give the new direction the same speed.
    ''' </summary>
    Private Spd As Single

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal R As System.Drawing.RectangleF, ByVal Spd As Single, ByVal Timeout As Integer)
        ' The base gets Spd in both velocity components. The lines below then replace Veloc with a
        ' unit vector toward R's top-left corner, scaled by Spd. Example: from (0, 0) toward (30,
        ' 40) at Spd 5, the direction is (0.6, 0.8), which gives Veloc (3, 4).
        MyBase.New(Xo, Yo, Spd, Spd, 0, 0, Timeout)
        Me.Spd = Spd
        Dim RR As Vector2 = New Vector2(R.Left, R.Top)
        Dim LL As Vector2 = New Vector2(Xo, Yo)
        Dim vL As Vector2 = Vector2.Subtract(RR, LL)
        vL.Normalize()
        Veloc.X = vL.X * Spd
        Veloc.Y = vL.Y * Spd
    End Sub

    ''' <summary>
    ''' Re-aims from the current Loc instead of the spawn point. Both velocity components are
    ''' replaced, so any earlier change to the velocity is discarded and the speed returns to Spd.
    ''' </summary>
    Public Overrides Sub Refocus(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite)
        Dim RR As Vector2 = New Vector2(R.Left, R.Top)
        Dim LL As Vector2 = New Vector2(Loc.X, Loc.Y)
        Dim vL As Vector2 = Vector2.Subtract(RR, LL)
        vL.Normalize()
        Veloc.X = vL.X * Spd
        Veloc.Y = vL.Y * Spd
    End Sub
End Class

''' <summary>
''' Uses the same aiming as DirectNape, but on an Aquabullet base: the constructor aims at R's
''' top-left corner and Refocus re-aims from the current Loc.
''' </summary>
Public Class DirectAquaBullet
    Inherits Aquabullet
    Private Spd As Single

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal R As System.Drawing.RectangleF, ByVal Spd As Single, ByVal Timeout As Integer)
        MyBase.New(Xo, Yo, Spd, Spd, 0, 0, Timeout)
        Me.Spd = Spd
        Dim RR As Vector2 = New Vector2(R.Left, R.Top)
        Dim LL As Vector2 = New Vector2(Xo, Yo)
        Dim vL As Vector2 = Vector2.Subtract(RR, LL)
        vL.Normalize()
        Veloc.X = vL.X * Spd
        Veloc.Y = vL.Y * Spd
    End Sub

    Public Overrides Sub Refocus(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite)
        Dim RR As Vector2 = New Vector2(R.Left, R.Top)
        Dim LL As Vector2 = New Vector2(Loc.X, Loc.Y)
        Dim vL As Vector2 = Vector2.Subtract(RR, LL)
        vL.Normalize()
        Veloc.X = vL.X * Spd
        Veloc.Y = vL.Y * Spd
    End Sub
End Class

Public Class Explosion
    Implements IMonster
    Private mr As System.Drawing.RectangleF
    Private timeout As Integer
    ''' <summary>
    ''' New centres the 128 by 128 box on the spawn point by subtracting half of each size.
    ''' </summary>
    Private Const MYWIDTH As Single = 128
    Private Const MYHEIGHT As Single = 128
    ''' <summary>
    ''' Move subtracts one per call, so 32 ticks give 8 animation frames of 4 ticks each.
    ''' </summary>
    Private Const FULLTIME As Integer = 32

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
        mr = New System.Drawing.RectangleF(Xo - MYWIDTH / 2, Yo - MYHEIGHT / 2, MYWIDTH, MYHEIGHT)
        timeout = FULLTIME
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return (timeout <= 0)
    End Function

    ''' <summary>
    ''' Writes one quad as four vertices starting at CI, so vs must have room up to CI + 3.
    ''' Positions span 0 to 2 in local units, and colour -1 sets every ARGB bit, which is opaque
    ''' white. The texture is read as a sheet of 4 columns and 2 rows.
    ''' </summary>
    Public Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' The frame comes from the remaining time: timeout 31 to 28 gives F = 0, and timeout 3 to
        ' 0 gives F = 7. Example: timeout 22 gives 22 \ 4 = 5, so F = 2, which is the top row with
        ' u from 0.5 to 0.75.
        Dim F As Integer = 7 - (timeout \ 4)
        Dim Scal As Single = 1
        ' Frames 4 to 7 use the lower half of the sheet (v from 0.5 to 1), with the column index
        ' moved back by 4.
        If (F >= 4) Then
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, (F - 4) * 0.25F, 0.5F)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * Scal, 0, -1, (F - 4) * 0.25F, 1.0F)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * Scal, 0, 0, -1, (F - 3) * 0.25F, 0.5F)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * Scal, 2 * Scal, 0, -1, (F - 3) * 0.25F, 1.0F)
        Else
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, F * 0.25F, 0.0F)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * Scal, 0, -1, F * 0.25F, 0.5F)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * Scal, 0, 0, -1, (F + 1) * 0.25F, 0.0F)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * Scal, 2 * Scal, 0, -1, (F + 1) * 0.25F, 0.5F)
        End If
    End Sub

    ''' <summary>
    ''' Changes no state and returns False for every shot type and speed, so a shot does not end the
    ''' explosion early.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        Return False
    End Function

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 42
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        ' Overlap counts only when timeout Mod 10 is 1, which happens at timeout 31, 21, 11 and 1.
        ' A target that stays inside the box is therefore reported on 4 of the 32 ticks.
        Return (timeout Mod 10 = 1) AndAlso mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        timeout -= 1
    End Sub

    ''' <summary>
    ''' Returns the top-left corner of mr, not the centre that was passed to New.
    ''' </summary>
    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property

End Class

''' <summary>
''' Has the same size, lifetime, frame layout, contact ticks and harmlessness as Explosion. Only the
''' ID it reports differs.
''' </summary>
Public Class Negation
    Implements IMonster
    Private mr As System.Drawing.RectangleF
    Private timeout As Integer
    Private Const MYWIDTH As Single = 128
    Private Const MYHEIGHT As Single = 128
    Private Const FULLTIME As Integer = 32

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
        mr = New System.Drawing.RectangleF(Xo - MYWIDTH / 2, Yo - MYHEIGHT / 2, MYWIDTH, MYHEIGHT)
        timeout = FULLTIME
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return (timeout <= 0)
    End Function

    Public Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Dim F As Integer = 7 - (timeout \ 4)
        Dim Scal As Single = 1
        If (F >= 4) Then
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, (F - 4) * 0.25F, 0.5F)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * Scal, 0, -1, (F - 4) * 0.25F, 1.0F)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * Scal, 0, 0, -1, (F - 3) * 0.25F, 0.5F)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * Scal, 2 * Scal, 0, -1, (F - 3) * 0.25F, 1.0F)
        Else
            vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, F * 0.25F, 0.0F)
            vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2 * Scal, 0, -1, F * 0.25F, 0.5F)
            vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * Scal, 0, 0, -1, (F + 1) * 0.25F, 0.0F)
            vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * Scal, 2 * Scal, 0, -1, (F + 1) * 0.25F, 0.5F)
        End If
    End Sub

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        Return False
    End Function

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 100
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return (timeout Mod 10 = 1) AndAlso mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        timeout -= 1
    End Sub

    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property
End Class

Public Class Shard
    Implements IMonster
    Private mr As System.Drawing.RectangleF
    Private timeout As Integer
    ''' <summary>
    ''' The spin angle. Move adds dang to it each tick, and Draw turns the quad by ang / 4 radians.
    ''' </summary>
    Private ang As Single
    ''' <summary>
    ''' Starts at 1 and is halved on every hard landing, so the spin slows with each bounce.
    ''' </summary>
    Private dang As Single
    ''' <summary>
    ''' Vertical speed per tick, positive downward. It is negative while the shard rises after a
    ''' bounce, and it is capped at 20.
    ''' </summary>
    Private fallspeed As Single
    ''' <summary>
    ''' The left edge (le) and right edge (re) of the surface the shard last settled on. Both stay 0
    ''' until the first landing, because the shard starts out falling.
    ''' </summary>
    Private le As Single
    Private re As Single
    Private vx As Single
    Private falling As Boolean
    Private goingleft As Boolean
    Private Const MYWIDTH As Single = 16
    Private Const MYHEIGHT As Single = 16
    Private Const FULLTIME As Integer = 256

    ''' <summary>
    ''' Vxo sets both the speed and the facing. A zero Vxo counts as moving right.
    ''' </summary>
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Vxo As Single)
        mr = New System.Drawing.RectangleF(Xo - MYWIDTH / 2, Yo - MYHEIGHT / 2, MYWIDTH, MYHEIGHT)
        timeout = FULLTIME
        dang = 1.0F
        vx = Vxo
        goingleft = (Vxo < 0)
        falling = True
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return (timeout <= 0)
    End Function

    ''' <summary>
    ''' Builds a square with corners at radius 2, rotated by ang / 4 radians; vertices 0 and 3 are
    ''' opposite corners. Example: ang = 0 gives corners (2, 0), (0, -2), (0, 2) and (-2, 0).
    ''' </summary>
    Public Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Dim X As Single = CSng(Math.Cos(ang / 4))
        Dim Y As Single = CSng(Math.Sin(ang / 4))
        vs(CI) = New CustomVertex.PositionColoredTextured(2 * X, 2 * Y, 0, -1, 0.0F, 0.0F)
        vs(CI + 1) = New CustomVertex.PositionColoredTextured(2 * Y, 2 * -X, 0, -1, 0.0F, 1.0F)
        vs(CI + 2) = New CustomVertex.PositionColoredTextured(2 * -Y, 2 * X, 0, -1, 1.0F, 0.0F)
        vs(CI + 3) = New CustomVertex.PositionColoredTextured(2 * -X, 2 * -Y, 0, -1, 1.0F, 1.0F)

    End Sub

    ''' <summary>
    ''' Returns False and leaves the timeout alone, so shots do not shorten the shard's life.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        Return False
    End Function

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 50
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        ' Overlap counts at timeout 251, 241 and so on down to 1, which is 26 of the 256 ticks.
        Return (timeout Mod 10 = 1) AndAlso mr.IntersectsWith(R)
    End Function

    ''' <summary>
    ''' Each tick counts down, spins, and moves sideways while resolving side collisions. Only while
    ''' falling does it then apply gravity and resolve landings, bounces and hits from below.
    ''' </summary>
    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        Dim E As System.Drawing.RectangleF
        Dim F As System.Drawing.RectangleF
        Dim G As System.Drawing.RectangleF
        Dim H As System.Drawing.RectangleF
        Dim I As System.Drawing.RectangleF
        Dim J As System.Drawing.RectangleF
        Dim K As System.Drawing.RectangleF
        Dim L As System.Drawing.RectangleF
        Dim M As System.Drawing.RectangleF
        Dim N As System.Drawing.RectangleF
        Dim O As System.Drawing.RectangleF
        Dim P As System.Drawing.RectangleF
        Dim Q1 As System.Drawing.RectangleF
        Dim R1 As System.Drawing.RectangleF
        Dim S1 As System.Drawing.RectangleF
        Dim T1 As System.Drawing.RectangleF
        Dim U1 As System.Drawing.RectangleF
        Dim V1 As System.Drawing.RectangleF
        Dim W1 As System.Drawing.RectangleF
        Dim X1 As System.Drawing.RectangleF
        timeout -= 1
        ang += dang
        ' Leftward pass: an overlap with a solid rectangle pushes the shard flush against that
        ' rectangle's right edge and reverses vx and the facing. Platforms are not tested here, so
        ' the shard moves through them sideways.
        If goingleft Then
            mr.Offset(vx, 0)
            For Each E In Q.Walls
                If mr.IntersectsWith(E) Then
                    mr.Offset(E.Right - mr.Left, 0)
                    goingleft = False
                    vx = -vx
                End If
            Next
            For Each F In Q.Extrawalls
                If mr.IntersectsWith(F) Then
                    mr.Offset(F.Right - mr.Left, 0)
                    goingleft = False
                    vx = -vx
                End If
            Next
            For Each G In Q.EyeBeams
                If mr.IntersectsWith(G) Then
                    mr.Offset(G.Right - mr.Left, 0)
                    goingleft = False
                    vx = -vx
                End If
            Next
            For Each H In Q.CrossStays
                If mr.IntersectsWith(H) Then
                    mr.Offset(H.Right - mr.Left, 0)
                    goingleft = False
                    vx = -vx
                End If
            Next
            For Each I In Q.Groundwalls
                If mr.IntersectsWith(I) Then
                    mr.Offset(I.Right - mr.Left, 0)
                    goingleft = False
                    vx = -vx
                End If
            Next
            For Each J In Q.Crates
                If mr.IntersectsWith(J) Then
                    mr.Offset(J.Right - mr.Left, 0)
                    goingleft = False
                    vx = -vx
                End If
            Next
            For Each K In Q.Glasses
                If mr.IntersectsWith(K) Then
                    mr.Offset(K.Right - mr.Left, 0)
                    goingleft = False
                    vx = -vx
                End If
            Next
            ' While resting, the shard starts to fall once its right edge has slid to or past the
            ' left edge of the surface it settled on.
            If mr.Right <= le Then
                falling = True
            End If
        Else
            ' Rightward pass, the mirror of the leftward one: on overlap the shard is pushed flush
            ' against the obstacle's left edge.
            mr.Offset(vx, 0)
            For Each L In Q.Walls
                If mr.IntersectsWith(L) Then
                    mr.Offset(L.Left - mr.Right, 0)
                    goingleft = True
                    vx = -vx
                End If
            Next
            For Each M In Q.Extrawalls
                If mr.IntersectsWith(M) Then
                    mr.Offset(M.Left - mr.Right, 0)
                    goingleft = True
                    vx = -vx
                End If
            Next
            For Each N In Q.EyeBeams
                If mr.IntersectsWith(N) Then
                    mr.Offset(N.Left - mr.Right, 0)
                    goingleft = True
                    vx = -vx
                End If
            Next
            For Each O In Q.CrossStays
                If mr.IntersectsWith(O) Then
                    mr.Offset(O.Left - mr.Right, 0)
                    goingleft = True
                    vx = -vx
                End If
            Next
            For Each P In Q.Groundwalls
                If mr.IntersectsWith(P) Then
                    mr.Offset(P.Left - mr.Right, 0)
                    goingleft = True
                    vx = -vx
                End If
            Next
            For Each Q1 In Q.Crates
                If mr.IntersectsWith(Q1) Then
                    mr.Offset(Q1.Left - mr.Right, 0)
                    goingleft = True
                    vx = -vx
                End If
            Next
            For Each R1 In Q.Glasses
                If mr.IntersectsWith(R1) Then
                    mr.Offset(R1.Left - mr.Right, 0)
                    goingleft = True
                    vx = -vx
                End If
            Next
            ' Starts a fall once the left edge reaches the right edge of the surface the shard
            ' settled on.
            If mr.Left >= re Then
                falling = True
            End If
        End If
        ' The drop uses fallspeed plus 0.35, which is half of this tick's 0.7 increase, before the
        ' speed grows. Example: from rest, the first tick drops 0.35 and leaves fallspeed at 0.7,
        ' and the second drops 1.05 and leaves it at 1.4.
        If falling Then
            mr.Offset(0, fallspeed + 0.35F)
            fallspeed += 0.7F
            If fallspeed >= 20.0F Then fallspeed = 20.0F
            ' A platform only catches the shard when it comes down onto it. The bottom must now be
            ' at or below the platform's top, but the bottom minus this tick's speed and 1.05 must
            ' not be below the top, and the two boxes must overlap horizontally.
            For Each S1 In Q.Platforms
                If mr.Bottom >= S1.Top AndAlso mr.Bottom - fallspeed - 1.05F <= S1.Top AndAlso _
                        mr.Left < S1.Right AndAlso mr.Right > S1.Left Then
                    ' A slow landing (speed under 4) settles the shard: it records the surface
                    ' edges for walking off and snaps the bottom onto the top. A faster landing
                    ' bounces the shard up at 95% of its speed and halves the spin and vx.
                    ' Example: landing at 10 leaves fallspeed at -9.5.
                    If fallspeed < 4 Then
                        falling = False
                        fallspeed = 0
                        le = S1.Left
                        re = S1.Right
                        mr.Offset(0, S1.Top - mr.Bottom)
                    Else
                        mr.Offset(0, S1.Top - mr.Bottom)
                        fallspeed = -(fallspeed * 0.95F)
                        dang *= 0.5F
                        vx *= 0.5F
                    End If
                End If
            Next
            ' During a fall, a solid block is hit from any side. Rising into one (fallspeed below
            ' 0) snaps the shard's top to the block's underside and stops the rise. Coming down
            ' uses the same settle-or-bounce rule as platforms.
            For Each T1 In Q.Walls
                If mr.IntersectsWith(T1) Then
                    If fallspeed < 0 Then
                        mr.Offset(0, T1.Bottom - mr.Top)
                        fallspeed = 0
                    ElseIf fallspeed < 4 Then
                        falling = False
                        fallspeed = 0
                        le = T1.Left
                        re = T1.Right
                        mr.Offset(0, T1.Top - mr.Bottom)
                    Else
                        mr.Offset(0, T1.Top - mr.Bottom)
                        fallspeed = -(fallspeed * 0.95F)
                        dang *= 0.5F
                        vx *= 0.5F
                    End If
                End If
            Next
            ' The remaining lists repeat this rule. EyeBeams and CrossStays block sideways motion
            ' but are not tested during a fall.
            For Each U1 In Q.Groundwalls
                If mr.IntersectsWith(U1) Then
                    If fallspeed < 0 Then
                        mr.Offset(0, U1.Bottom - mr.Top)
                        fallspeed = 0
                    ElseIf fallspeed < 4 Then
                        falling = False
                        fallspeed = 0
                        le = U1.Left
                        re = U1.Right
                        mr.Offset(0, U1.Top - mr.Bottom)
                    Else
                        mr.Offset(0, U1.Top - mr.Bottom)
                        fallspeed = -(fallspeed * 0.95F)
                        dang *= 0.5F
                        vx *= 0.5F
                    End If
                End If
            Next
            For Each V1 In Q.Extrawalls
                If mr.IntersectsWith(V1) Then
                    If fallspeed < 0 Then
                        mr.Offset(0, V1.Bottom - mr.Top)
                        fallspeed = 0
                    ElseIf fallspeed < 4 Then
                        falling = False
                        fallspeed = 0
                        le = V1.Left
                        re = V1.Right
                        mr.Offset(0, V1.Top - mr.Bottom)
                    Else
                        mr.Offset(0, V1.Top - mr.Bottom)
                        fallspeed = -(fallspeed * 0.95F)
                        dang *= 0.5F
                        vx *= 0.5F
                    End If
                End If
            Next
            For Each W1 In Q.Crates
                If mr.IntersectsWith(W1) Then
                    If fallspeed < 0 Then
                        mr.Offset(0, W1.Bottom - mr.Top)
                        fallspeed = 0
                    ElseIf fallspeed < 4 Then
                        falling = False
                        fallspeed = 0
                        le = W1.Left
                        re = W1.Right
                        mr.Offset(0, W1.Top - mr.Bottom)
                    Else
                        mr.Offset(0, W1.Top - mr.Bottom)
                        fallspeed = -(fallspeed * 0.95F)
                        dang *= 0.5F
                        vx *= 0.5F
                    End If
                End If
            Next
            For Each X1 In Q.Glasses
                If mr.IntersectsWith(X1) Then
                    If fallspeed < 0 Then
                        mr.Offset(0, X1.Bottom - mr.Top)
                        fallspeed = 0
                    ElseIf fallspeed < 4 Then
                        falling = False
                        fallspeed = 0
                        le = X1.Left
                        re = X1.Right
                        mr.Offset(0, X1.Top - mr.Bottom)
                    Else
                        mr.Offset(0, X1.Top - mr.Bottom)
                        fallspeed = -(fallspeed * 0.95F)
                        dang *= 0.5F
                        vx *= 0.5F
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the top-left corner of the moving box.
    ''' </summary>
    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property

End Class
End Namespace
