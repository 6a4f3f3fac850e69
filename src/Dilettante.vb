' Runs a three-phase 40 by 40 enemy with 2 hit points. It first holds a vertical gap of 600 below
' R's Y while waiting for R to move more than 100 to its right. It then drops 5 per call until
' within 200 of R.Top. Finally it slides sideways by the speed given to it, firing a 16-plasma
' column each time it passes an 80-unit threshold; the fourth crossing makes it shatter, which
' sets hp to 0.
Namespace Project3
Public Class Dilettante
    Implements IMonster
    Const MYWIDTH As Single = 40
    Const MYHEIGHT As Single = 40
    Const XAZ As Single = 100
    ''' <summary>
    ''' Vertical gap at which descent stops. WAITHIGH is the gap kept while waiting, and XDIVIDER is
    ''' the step between attack thresholds.
    ''' </summary>
    Const ATKYDIFF As Single = 200
    Const WAITHIGH As Single = 600
    Const XDIVIDER As Single = 80
    Dim spd As Single
    Dim targetx As Single
    Dim mr As RectangleF
    Dim hp As Integer
    Dim atkcounter As Integer
    Dim waiting As Boolean
    Dim descending As Boolean
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Speed As Single)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        hp = 2
        ' Both flags start true, so the phases always run in the order waiting, descending,
        ' attacking and never go back.
        waiting = True
        descending = True
        spd = Speed
    End Sub

    Public Function Dead() As Boolean Implements IMonster.Dead
        Return (hp <= 0)
    End Function

    ''' <summary>
    ''' One fixed 2 by 2 quad using the whole texture (u and v from 0 to 1), with no mirroring or
    ''' animation state.
    ''' </summary>
    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured( _
        0, 0, 0, -1, 0, 0)
        vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured( _
        0, 2, 0, -1, 0, 1)
        vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured( _
        2, 0, 0, -1, 1, 0)
        vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured( _
        2, 2, 0, -1, 1, 1)
    End Sub
    ''' <summary>
    ''' Same hit rule as the other shooters: one point per hit, so two hits kill it. A sound event
    ''' is queued and True is returned.
    ''' </summary>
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
            Return 95
        End Get
    End Property
    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return (mr.IntersectsWith(R))
    End Function

    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        If (waiting) Then
            ' A gap above 600 closes by 1 per call, and one below 600 opens by 2. From 599 it goes
            ' to 601 and then 600 and stays there while R is still.
            If (R.Y - mr.Y) > WAITHIGH Then
                mr.Offset(0, 1)
            ElseIf (R.Y - mr.Y) < WAITHIGH Then
                mr.Offset(0, -2)
            End If
            If (R.X - mr.X) > XAZ Then
                waiting = False
            End If
        ElseIf (descending) Then
            ' Each call closes the Top gap by 5. From a 600 gap, 81 calls bring it under 200.
            mr.Offset(0, 5)
            If ((R.Top - mr.Top) < ATKYDIFF) Then
                descending = False
                targetx = XDIVIDER
            End If
        Else
            ' Thresholds go 80, 0, -80. When a threshold is crossed the creature does not move
            ' that call, and if R keeps the gap below the next threshold too, volleys fire on
            ' consecutive calls.
            If (R.Left - mr.Left) < targetx Then
                atkcounter += 1
                If (atkcounter <= 3) Then
                    ' Sixteen plasmas start at the centre (20 is half of 40), with the fourth
                    ' argument rising from 0 to 6 in steps of 0.4.
                    Q.Monsters.Add(New Plasma(mr.X + 20, mr.Y + 20, 0, 0, 0, 0, 120))
                    Q.Monsters.Add(New Plasma(mr.X + 20, mr.Y + 20, 0, 0.4, 0, 0, 120))
                    Q.Monsters.Add(New Plasma(mr.X + 20, mr.Y + 20, 0, 0.8, 0, 0, 120))
                    Q.Monsters.Add(New Plasma(mr.X + 20, mr.Y + 20, 0, 1.2, 0, 0, 120))
                    Q.Monsters.Add(New Plasma(mr.X + 20, mr.Y + 20, 0, 1.6, 0, 0, 120))
                    Q.Monsters.Add(New Plasma(mr.X + 20, mr.Y + 20, 0, 2, 0, 0, 120))
                    Q.Monsters.Add(New Plasma(mr.X + 20, mr.Y + 20, 0, 2.4, 0, 0, 120))
                    Q.Monsters.Add(New Plasma(mr.X + 20, mr.Y + 20, 0, 2.8, 0, 0, 120))
                    Q.Monsters.Add(New Plasma(mr.X + 20, mr.Y + 20, 0, 3.2, 0, 0, 120))
                    Q.Monsters.Add(New Plasma(mr.X + 20, mr.Y + 20, 0, 3.6, 0, 0, 120))
                    Q.Monsters.Add(New Plasma(mr.X + 20, mr.Y + 20, 0, 4, 0, 0, 120))
                    Q.Monsters.Add(New Plasma(mr.X + 20, mr.Y + 20, 0, 4.4, 0, 0, 120))
                    Q.Monsters.Add(New Plasma(mr.X + 20, mr.Y + 20, 0, 4.8, 0, 0, 120))
                    Q.Monsters.Add(New Plasma(mr.X + 20, mr.Y + 20, 0, 5.2, 0, 0, 120))
                    Q.Monsters.Add(New Plasma(mr.X + 20, mr.Y + 20, 0, 5.6, 0, 0, 120))
                    Q.Monsters.Add(New Plasma(mr.X + 20, mr.Y + 20, 0, 6, 0, 0, 120))
                    targetx -= XDIVIDER
                Else
                    ' The fourth crossing, after the gap falls below -160, ends it: three shards
                    ' and a breaking-glass sound, and hp is set to 0 so Dead reports true.
                    Q.AddShard(mr.X + 20, mr.Y + 20, -2)
                    Q.AddShard(mr.X + 20, mr.Y + 20, 2)
                    Q.AddShard(mr.X + 20, mr.Y + 20, 0)
                    Q.SonicEvents.Add(SonicEventType.BreakGlass)
                    hp = 0
                End If
            Else
                ' Moves right for a positive speed, which shrinks R.Left - mr.Left toward the next
                ' threshold. A negative speed moves it away.
                mr.Offset(spd, 0)
            End If
        End If
    End Sub
    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property

    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return (mr)
        End Get
    End Property
    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property
End Class
End Namespace
