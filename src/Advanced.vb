' Five enemy types that share the IMonster contract: each keeps a 32x32 RectangleF as its hitbox
' and changes it once per Move call, judged against the player rectangle R. Move can add new
' projectiles to Q.Monsters, and Harm lowers hp and records a sound in Q.SonicEvents. Draw writes
' four vertices starting at index CI: a fixed 2x2 quad whose texture U range is chosen from an
' animation counter that Move advances. Dead reports when hp is gone or the enemy has left its
' play range, so Move and Harm are what drive it toward death.
Namespace Project3
''' <summary>
''' Waits until the player is within 150 horizontally, then drifts left 2 per call until it is less
''' than 16 right of the player. It then hovers and fires nine aimed bullets, followed later by a
''' pair of opposite side shots. After that it flies left until X drops below 0.
''' </summary>
Public Class DarkFly
    Implements IMonster
    Private mr As System.Drawing.RectangleF
    ''' <summary>
    ''' Wraps 0..7 in Move; Draw halves it, so each of the four frames is held for two calls.
    ''' </summary>
    Private internalcounter As Integer
    ''' <summary>
    ''' Counts Move calls only while overhead is set, and stops counting once done is set.
    ''' </summary>
    Private tick As Integer
    ''' <summary>
    ''' Set at most once; the modes are checked in the order done, overhead, attacking, and each of
    ''' them latches on.
    ''' </summary>
    Private attacking As Boolean
    Private overhead As Boolean
    Private done As Boolean
    Private screwed As Boolean
    Private hp As Integer

    Private spd As Single
    Private range As Integer
    Private rangectr As Single
    Private shottimer As Integer

    Private Const MYWIDTH As Single = 32.0F
    Private Const MYHEIGHT As Single = 32.0F

    ''' <summary>
    ''' Horizontal wake-up distance, tested on both sides of the player; Y is never tested.
    ''' </summary>
    Private Const XAZ As Single = 150.0F
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
        mr = New System.Drawing.RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        ' Aquabullet removes 2 and anything else removes 1, so it dies after two Aquabullets or
        ' three other hits.
        hp = 3
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        ' The test is strict, so a fly at exactly X = 0 is still alive.
        Return (hp <= 0 OrElse mr.X < 0.0F)
    End Function

    ''' <summary>
    ''' Every vertex is opaque white (all four bytes 255), so the texture shows untinted. Positions
    ''' never depend on mr, so each call emits the same quad shape and only the U range changes.
    ''' </summary>
    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' The shift maps counter 0..7 to frames 0..3. For example, counter 5 gives 2, which
        ' selects U from 0.5 to 0.75 over the full V range.
        Select Case internalcounter >> 1
            Case 0
                vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 0.0F, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 255, 0.0F / 4.0F, 0.0F)
                vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 2.0F, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 255, 0.0F / 4.0F, 1.0F)
                vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F, 0.0F, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 255, 1.0F / 4.0F, 0.0F)
                vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F, 2.0F, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 255, 1.0F / 4.0F, 1.0F)
            Case 1
                vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 0.0F, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 255, 1.0F / 4.0F, 0.0F)
                vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 2.0F, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 255, 1.0F / 4.0F, 1.0F)
                vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F, 0.0F, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 255, 2.0F / 4.0F, 0.0F)
                vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F, 2.0F, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 255, 2.0F / 4.0F, 1.0F)
            Case 2
                vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 0.0F, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 255, 2.0F / 4.0F, 0.0F)
                vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 2.0F, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 255, 2.0F / 4.0F, 1.0F)
                vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F, 0.0F, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 255, 3.0F / 4.0F, 0.0F)
                vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F, 2.0F, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 255, 3.0F / 4.0F, 1.0F)
            Case 3
                vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 0.0F, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 255, 3.0F / 4.0F, 0.0F)
                vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 2.0F, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 255, 3.0F / 4.0F, 1.0F)
                vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F, 0.0F, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 255, 1.0F, 0.0F)
                vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F, 2.0F, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 255, 1.0F, 1.0F)
        End Select
    End Sub

    ''' <summary>
    ''' Shot speed ISpd is ignored. Every call plays the hit sound and reports the shot as taken.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        Select Case BY
            Case ShotTypes.Aquabullet
                hp -= 2
            Case Else
                hp -= 1
        End Select
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True
    End Function

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 62
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' Advances on every call, whatever the mode, so the wings animate even while idle.
        internalcounter = (internalcounter + 1) Mod 8
        If done Then
            ' Once done, it only slides left; Dead turns true once X drops below 0.
            mr.Offset(-2.0F, 0.0F)
        Else
            If overhead Then
                ' Ticks 0, 6, 12 ... 48 give nine DirectBullets aimed at R. They spawn at +16,+16,
                ' the middle of the 32x32 box.
                If tick >= 0 AndAlso tick <= 48 AndAlso (tick Mod 6 = 0) Then
                    Q.Monsters.Add(New DirectBullet(mr.X + 16.0F, mr.Y + 16.0F, R, 3.0F, 100))
                ElseIf tick = 100 Then
                    Q.Monsters.Add(New RAShot(mr.X + 16.0F, mr.Y + 16.0F, -4.0F, 0.0F, 0.0F, 0.0F, 225))
                    Q.Monsters.Add(New RAShot(mr.X + 16.0F, mr.Y + 16.0F, +4.0F, 0.0F, 0.0F, 0.0F, 225))
                    done = True
                End If
                tick += 1
            Else
                If attacking Then
                    mr.Offset(-2.0F, 0.0F)
                    ' The test is also true when the fly is already left of the player, so it
                    ' switches to overhead on the first step where X < R.X + 16.
                    If (mr.X - R.X) < 16.0F Then overhead = True
                Else
                    ' Both differences under 150 amount to |mr.X - R.X| < 150. For example, 149
                    ' away on either side triggers the attack, and 150 does not.
                    If (mr.X - R.X) < XAZ AndAlso (R.X - mr.X) < XAZ Then attacking = True
                End If
            End If
        End If

    End Sub
    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0.0F)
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
''' Sits still until the player is close enough, then slides left 3.5 per call. It dies on one hit
''' or when its left edge reaches 0.
''' </summary>
Public Class FreeModular
    Implements IMonster
    Private mr As System.Drawing.RectangleF
    Private goleft As Boolean
    Private hp As Integer
    Private internalcounter As Integer
    Private ox, oy As Single

    Private Const MYWIDTH As Single = 32.0F
    Private Const MYHEIGHT As Single = 32.0F

    Private Const XAZ As Single = 300.0F
    Private Const YAZ As Single = 300.0F
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal FaceLeft As Boolean)
        mr = New System.Drawing.RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        ox = Xo
        oy = Yo
        goleft = FaceLeft
        ' One hit of any shot type removes it, since Harm always subtracts 1.
        hp = 1
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        ' Uses <=, so a left edge of exactly 0 already counts as dead.
        Return (hp <= 0 OrElse mr.Left <= 0.0F)
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' Quad scale; at 1 the quad spans 0..2 like the other enemies.
        Dim GR As Single = 1.0F
        Dim IC As Integer
        ' The counter only grows while moving, so the animation freezes when the player is out of
        ' range. For example, counter 9 gives IC = 4 Mod 4 = 0. Frames use the top half of the
        ' texture (V 0..0.5). The colour bytes give alpha, red and green at 255 and blue at 0, a
        ' yellow tint.
        IC = (internalcounter \ 2) Mod 4
        vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 0.0F, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 0, 1.0F / 4.0F * IC, 0.0F)
        vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 2.0F * GR, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 0, 1.0F / 4.0F * IC, 1.0F / 2.0F)
        vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F * GR, 0.0F, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 0, 1.0F / 4.0F * (IC + 1), 0.0F)
        vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F * GR, 2.0F * GR, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 0, 1.0F / 4.0F * (IC + 1), 1.0F / 2.0F)

    End Sub

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        hp -= 1
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True
    End Function

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 40
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' There is no lower bound on mr.X - R.X, so once the player passes it the enemy keeps
        ' moving. The vertical window is exclusive: ±300.
        If (mr.X - R.X) < XAZ Then
            If (mr.Y - R.Y) < YAZ AndAlso (R.Y - mr.Y) < YAZ Then
                internalcounter += 1
                mr.Offset(-3.5F, 0.0F)
            End If
        End If
    End Sub
    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0.0F)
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
''' Flies left at 3.5 per call. Once it is more than 150 left of the player, it brakes and reverses
''' by 0.0625 per call, turning to face right when its speed becomes positive. It dies once it is
''' back at full rightward speed and more than 300 right of the player, or when its left edge
''' reaches 0.
''' </summary>
Public Class TurnModular
    Implements IMonster
    Private mr As System.Drawing.RectangleF
    Private goleft As Boolean
    Private hp As Integer
    Private internalcounter As Integer
    Private ox, oy As Single
    ''' <summary>
    ''' Horizontal step per Move call; it runs from -3.5 through 0 to a final 3.5625.
    ''' </summary>
    Private vx As Single

    ''' <summary>
    ''' True from the moment the turn begins until the speed reaches 3.5.
    ''' </summary>
    Private slowing As Boolean

    Private Const MYWIDTH As Single = 32.0F
    Private Const MYHEIGHT As Single = 32.0F

    Private Const XAZ As Single = 300.0F
    Private Const YAZ As Single = 300.0F
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal FaceLeft As Boolean)
        mr = New System.Drawing.RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        ox = Xo
        oy = Yo
        ' Starts leftward at 3.5 per call and facing left, set here rather than taken from
        ' FaceLeft.
        vx = -3.5F
        goleft = True
        hp = 1
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return (hp <= 0 OrElse mr.Left <= 0.0F)
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Dim GR As Single = 1.0F
        Dim IC As Integer
        IC = (internalcounter \ 2) Mod 4

        ' Both branches use the same quarter-wide frames; the second swaps the left and right U
        ' values, so the sprite is mirrored. The colour is alpha 255, red 255, green 0, blue 255,
        ' a magenta tint.
        If goleft Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 0.0F, 0.0F, 255 << 24 Or 255 << 16 Or 0 << 8 Or 255, 1.0F / 4.0F * IC, 0.0F)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 2.0F * GR, 0.0F, 255 << 24 Or 255 << 16 Or 0 << 8 Or 255, 1.0F / 4.0F * IC, 1.0F / 2.0F)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F * GR, 0.0F, 0.0F, 255 << 24 Or 255 << 16 Or 0 << 8 Or 255, 1.0F / 4.0F * (IC + 1), 0.0F)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F * GR, 2.0F * GR, 0.0F, 255 << 24 Or 255 << 16 Or 0 << 8 Or 255, 1.0F / 4.0F * (IC + 1), 1.0F / 2.0F)
        Else
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 0.0F, 0.0F, 255 << 24 Or 255 << 16 Or 0 << 8 Or 255, 1.0F / 4.0F * (IC + 1), 0.0F)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 2.0F * GR, 0.0F, 255 << 24 Or 255 << 16 Or 0 << 8 Or 255, 1.0F / 4.0F * (IC + 1), 1.0F / 2.0F)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F * GR, 0.0F, 0.0F, 255 << 24 Or 255 << 16 Or 0 << 8 Or 255, 1.0F / 4.0F * IC, 0.0F)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F * GR, 2.0F * GR, 0.0F, 255 << 24 Or 255 << 16 Or 0 << 8 Or 255, 1.0F / 4.0F * IC, 1.0F / 2.0F)

        End If
    End Sub

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        hp -= 1
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True
    End Function

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 40
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' The end check runs before the increment, so the speed overshoots by one step. Going from
        ' -3.5 to 3.5 takes 112 steps of 0.0625, and the next call sets slowing False while still
        ' adding, which leaves vx at 3.5625.
        If slowing Then
            If vx >= 3.5F Then slowing = False
            vx += 0.0625F
            ' Strictly positive, so at vx = 0 it still faces left. Sweep flips at >= 0.
            If vx > 0.0F Then goleft = False
        End If
        If (mr.X - R.X) < XAZ Then
            If (mr.Y - R.Y) < YAZ AndAlso (R.Y - mr.Y) < YAZ Then
                internalcounter += 1
                mr.Offset(vx, 0.0F)
                ' goleft guards the trigger, so once the enemy has turned right it never starts
                ' braking again.
                If (R.X - mr.X) > XAZ / 2.0F AndAlso goleft Then slowing = True
            End If
        Else
            ' Reached when the enemy is 300 or more right of the player. Before the turn completes
            ' this only freezes it; after the turn it sets hp to 0 so Dead removes it.
            If vx >= 3.5F Then hp = 0
        End If

    End Sub
    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0.0F)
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
''' Follows the same left, brake, turn-right path as the turning variant. In addition, it steps 1
''' per call toward the player's Y from the first braking step onward. Speed, thresholds and the
''' removal rule match that variant.
''' </summary>
Public Class SweepModular
    Implements IMonster
    Private mr As System.Drawing.RectangleF
    Private goleft As Boolean
    Private hp As Integer
    Private internalcounter As Integer
    Private ox, oy As Single
    Private vx As Single

    Private slowing As Boolean

    Private Const MYWIDTH As Single = 32.0F
    Private Const MYHEIGHT As Single = 32.0F

    Private Const XAZ As Single = 300.0F
    Private Const YAZ As Single = 300.0F
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal FaceLeft As Boolean)
        mr = New System.Drawing.RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        ox = Xo
        oy = Yo
        vx = -3.5F
        goleft = True
        ' One hit from any shot removes it.
        hp = 1
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return (hp <= 0 OrElse mr.Left <= 0.0F)
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Dim GR As Single = 1.0F
        Dim IC As Integer
        IC = (internalcounter \ 2) Mod 4

        ' goleft picks the U order: when false the U values are swapped, which mirrors the frame.
        ' &HFF00 << 16 fills the top two bytes with alpha 255 and red 0, and green and blue are
        ' 255, a cyan tint.
        If goleft Then
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 0.0F, 0.0F, &HFF00 << 16 Or 255 << 8 Or 255, 1.0F / 4.0F * IC, 0.0F)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 2.0F * GR, 0.0F, &HFF00 << 16 Or 255 << 8 Or 255, 1.0F / 4.0F * IC, 1.0F / 2.0F)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F * GR, 0.0F, 0.0F, &HFF00 << 16 Or 255 << 8 Or 255, 1.0F / 4.0F * (IC + 1), 0.0F)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F * GR, 2.0F * GR, 0.0F, &HFF00 << 16 Or 255 << 8 Or 255, 1.0F / 4.0F * (IC + 1), 1.0F / 2.0F)
        Else
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 0.0F, 0.0F, &HFF00 << 16 Or 255 << 8 Or 255, 1.0F / 4.0F * (IC + 1), 0.0F)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 2.0F * GR, 0.0F, &HFF00 << 16 Or 255 << 8 Or 255, 1.0F / 4.0F * (IC + 1), 1.0F / 2.0F)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F * GR, 0.0F, 0.0F, &HFF00 << 16 Or 255 << 8 Or 255, 1.0F / 4.0F * IC, 0.0F)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F * GR, 2.0F * GR, 0.0F, &HFF00 << 16 Or 255 << 8 Or 255, 1.0F / 4.0F * IC, 1.0F / 2.0F)
        End If

    End Sub

    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        hp -= 1
        Q.SonicEvents.Add(SonicEventType.ShotHit)
        Return True
    End Function

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 40
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        ' As in the turning variant, vx stops at 3.5625 after 113 increments of 0.0625.
        If slowing Then
            If vx >= 3.5F Then slowing = False
            vx += 0.0625F
            ' Uses >=, so it turns to face right on the step where vx reaches exactly 0.
            If vx >= 0.0F Then goleft = False
        End If
        If (mr.X - R.X) < XAZ Then
            If (mr.Y - R.Y) < YAZ AndAlso (R.Y - mr.Y) < YAZ Then
                internalcounter += 1
                mr.Offset(vx, 0.0F)
                ' -3.5 is only the starting speed, so vertical tracking begins on the first
                ' braking step and never stops afterward.
                If vx > -3.5F Then
                    ' Equal Y falls into the else branch, so when aligned with the player it
                    ' alternates -1 and +1 between calls.
                    If R.Y > mr.Y Then
                        mr.Offset(0.0F, 1.0F)
                    Else
                        mr.Offset(0.0F, -1.0F)
                    End If
                End If
                If (R.X - mr.X) > XAZ / 2.0F AndAlso goleft Then slowing = True
            End If
        Else
            ' Only after a full turn does leaving the 300 range on the right mark it dead.
            If vx >= 3.5F Then hp = 0
        End If

    End Sub
    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0.0F)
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
''' A state machine that runs Perched, Descending, Swooping and then Flying, moving forward only. It
''' fires a DirectAcceleratorBullet every fifth animation cycle and expires after twenty cycles.
''' </summary>
Public Class SwingModule
    Implements IMonster

    Private mr As System.Drawing.RectangleF
    Private state As BatStates
    Private hp As Integer
    ''' <summary>
    ''' internalcounter counts calls from 0 to 5 and then wraps. outctr counts those wraps; its
    ''' value drives both firing and Dead.
    ''' </summary>
    Private internalcounter, outctr As Integer
    Private goingleft As Boolean
    ''' <summary>
    ''' 4 x 32 = 128. Descent stops once the player's top is above the point 128 below the enemy's
    ''' bottom.
    ''' </summary>
    Private swoopheight As Single

    Private Const PERCHWIDTH As Integer = 32
    Private Const FLYWIDTH As Integer = 32
    Private Const FLYHEIGHT As Integer = 32
    ''' <summary>
    ''' Wake-up margin added on each side of the hitbox.
    ''' </summary>
    Private Const ATKRANGE As Integer = 200
    Private Enum BatStates As Integer
        Perched
        Descending
        Swooping
        Flying
    End Enum
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
        mr = New System.Drawing.RectangleF(Xo, Yo, FLYWIDTH, FLYHEIGHT)
        state = BatStates.Perched
        swoopheight = FLYHEIGHT * 4
        hp = 3
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        ' Twenty cycles is about 120 Move calls after waking: 5 calls to the first wrap, then 6
        ' per wrap.
        Return (hp <= 0 OrElse outctr >= 20)
    End Function

    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        Dim GR As Single = 1.0F
        Dim IC As Integer
        ' Move wraps the counter at 6, so IC only takes the values 0,0,1,1,2,2; frame 3 of the
        ' strip is never selected. The colour bytes give a yellow tint.
        IC = (internalcounter \ 2) Mod 4
        vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 0.0F, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 0, 1.0F / 4.0F * IC, 0.0F)
        vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0.0F, 2.0F * GR, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 0, 1.0F / 4.0F * IC, 1.0F / 2.0F)
        vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F * GR, 0.0F, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 0, 1.0F / 4.0F * (IC + 1), 0.0F)
        vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2.0F * GR, 2.0F * GR, 0.0F, 255 << 24 Or 255 << 16 Or 255 << 8 Or 0, 1.0F / 4.0F * (IC + 1), 1.0F / 2.0F)
    End Sub

    ''' <summary>
    ''' Damage per shot: Aquabullet 2, Napalm, Stonebullet and Screwer 3, ForceMod, ShockWave and
    ''' Plasma 1. Rubberet does no damage and plays the defend sound. Any other shot type reaches
    ''' the end and returns the default False, with hp and sound unchanged.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        Select Case BY
            Case ShotTypes.Aquabullet
                hp -= 2
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.ForceMod
                hp -= 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Napalm, ShotTypes.Stonebullet
                hp -= 3
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.Rubberet
                Q.SonicEvents.Add(SonicEventType.ShotDefend)
                Return True
            Case ShotTypes.Screwer
                hp -= 3
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
            Case ShotTypes.ShockWave, ShotTypes.Plasma
                hp -= 1
                Q.SonicEvents.Add(SonicEventType.ShotHit)
                Return True
        End Select
    End Function

    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return FLYHEIGHT
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 40
        End Get
    End Property

    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function

    ''' <summary>
    ''' Swoop state kept across calls: d is the horizontal step, f the vertical step, and h a
    ''' sub-step accumulator. None of them is reset, and the swoop runs only once.
    ''' </summary>
    Private d, f, h As Single
    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        Select Case state
            Case BatStates.Perched
                ' True when the player's horizontal span overlaps the hitbox widened by 200 on
                ' each side. Y is ignored.
                If R.Right >= mr.Left - ATKRANGE AndAlso R.Left <= mr.Right + ATKRANGE Then
                    goingleft = (R.Left < mr.Left)
                    state = BatStates.Descending
                    mr.Width = FLYWIDTH
                    ' Only the waking call counts here, so a perched enemy neither animates nor
                    ' moves toward expiry.
                    internalcounter += 1
                End If
            Case BatStates.Descending
                ' Facing is re-checked on each descending step and is frozen once the swoop
                ' starts.
                goingleft = (R.Left < mr.Left)
                ' Drops 32 / 4 = 8 per call.
                mr.Y += FLYHEIGHT / 4
                If R.Top < mr.Bottom + swoopheight Then
                    state = BatStates.Swooping
                    f = 3.0F
                End If
                internalcounter += 1
            Case BatStates.Swooping
                ' h reaches 2 every 8 calls. At each of those steps d moves 0.5 further toward the
                ' chosen side and f drops by 0.25. Starting from 3, f reaches 0 after 12 steps, or
                ' 96 calls, when d is ±6.
                h += 1.0F / 4.0F
                If h >= 2 Then
                    h = 0.0F
                    If goingleft Then
                        d -= 1.0F / 2.0F
                    Else
                        d += 1.0F / 2.0F
                    End If
                    f -= 1.0F / 4.0F
                    If f <= 0 Then state = BatStates.Flying
                End If
                mr.Offset(d, f)
                internalcounter += 1
            Case BatStates.Flying
                If goingleft Then
                    ' Flying uses a fixed ±3 rather than the swoop's final d.
                    mr.Offset(-3, 0)
                Else
                    mr.Offset(3, 0)
                End If
                internalcounter += 1
        End Select
        ' At outctr 5, 10, 15 and 20 it fires one bullet from its top-left corner toward R, four
        ' in total. The fourth is fired on the same call that makes Dead true.
        If internalcounter >= 6 Then
            internalcounter = 0
            outctr += 1
            If (outctr Mod 5 = 0) Then Q.Monsters.Add(New DirectAcceleratorBullet(mr.X, mr.Y, R, 0.1F, 250))
        End If
    End Sub
    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0.0F)
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return FLYWIDTH
        End Get
    End Property

End Class
End Namespace
