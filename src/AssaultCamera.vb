' Builds a monster that patrols along a platform's width, draws itself as a quad rotated to a
' fixed angle, and fires a Lightball along that angle at every 12th tick of Move. Illumination
' interrupts this cycle. It starts an attack that swaps the next two shots for negations placed
' near the rectangle R passed to Move, and afterwards the fixed-angle direction is rebuilt. Only
' Screwer shots harm it; they stop the firing and set Dead once internalcounter passes 24. Draw
' reads internalcounter, which Move advances, to pick one of two texture halves.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3
Public Class AssaultCamera
    Implements IMonster
    Implements IOpticalTool

#Region "Constants"
    ''' <summary>
    ''' The 32 by 32 box stored in mr. HALFWIDTH and HALFHEIGHT locate its centre, which is both
    ''' where shots start and where Illumination aims from.
    ''' </summary>
    Private Const MYWIDTH As Integer = 32
    Private Const MYHEIGHT As Integer = 32
    Private Const HALFWIDTH As Integer = 16
    Private Const HALFHEIGHT As Integer = 16
#End Region

#Region "Variables"
    Private mr As RectangleF
    ''' <summary>
    ''' Counts Move calls. Shots or negations happen at 12 and 24, and it resets to 0 at 24 except
    ''' once screwed, when it keeps climbing.
    ''' </summary>
    Private internalcounter As Integer
    Private goingleft, attacking, screwed, killed As Boolean
    Private atktimer As Integer
    ''' <summary>
    ''' le and re are the patrol bounds. orangle keeps the constructor angle so the firing direction
    ''' can be rebuilt after an attack.
    ''' </summary>
    Private spd, le, re, orangle As Single
    Private xmultiplier, ymultiplier, auxadd, xorient, yorient As Single
#End Region

    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Platform As RectangleF, ByVal Spd As Single, ByVal Angle As Single)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        ' The speed is quartered, so Spd 2 patrols at 0.5 per tick. Zero or negative leaves the
        ' camera still, because Move only patrols when spd > 0.
        Me.spd = Spd / 4
        le = Platform.Left
        re = Platform.Right
        orangle = Angle
        ' Angle is in degrees, with sine on X and cosine on Y: Angle 0 gives direction (0, 1) and
        ' Angle 90 gives (1, 0).
        xmultiplier = Convert.ToSingle(Math.Sin(orangle * Math.PI / 180))
        ymultiplier = Convert.ToSingle(Math.Cos(orangle * Math.PI / 180))
        ' Corner offsets of a 2 by 2 quad centred at (1, 1), rotated by -Angle. For Angle 0,
        ' xorient is -1 and yorient is 1, so Draw's corners are (0,0), (0,2), (2,0), (2,2), the
        ' plain quad the other monsters draw.
        xorient = Convert.ToSingle(Math.Sqrt(2) * Math.Sin((-Angle - 45) * Math.PI / 180))
        yorient = Convert.ToSingle(Math.Sqrt(2) * Math.Cos((-Angle - 45) * Math.PI / 180))
    End Sub

#Region "Properties"
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return killed
    End Function
    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' The quotient is 0 for counts 0–11 and 1 for counts 12–23. A count of 24 or more, reached
        ' only when screwed, matches no case and writes no vertices.
        Select Case internalcounter \ 12
            Case 0
                vs(CI) = New CustomVertex.PositionColoredTextured(1 + xorient, 1 - yorient, 0, -1, 0, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(1 - yorient, 1 - xorient, 0, -1, 0, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(1 + yorient, 1 + xorient, 0, -1, 0.5, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(1 - xorient, 1 + yorient, 0, -1, 0.5, 1)
            Case 1
                vs(CI) = New CustomVertex.PositionColoredTextured(1 + xorient, 1 - yorient, 0, -1, 0.5, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(1 - yorient, 1 - xorient, 0, -1, 0.5, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(1 + yorient, 1 + xorient, 0, -1, 1, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(1 - xorient, 1 + yorient, 0, -1, 1, 1)
        End Select
    End Sub
    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 20
        End Get
    End Property
    ''' <summary>
    ''' Always reports no overlap, so contact tests through this method never hit the camera.
    ''' </summary>
    Public Function IntersectsWith(ByVal R As RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return False
    End Function
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        If spd > 0 Then
            If goingleft Then
                mr.Offset(-spd, 0)
                If mr.Left <= le Then goingleft = False
            Else
                mr.Offset(spd, 0)
                If mr.Right >= re Then goingleft = True
            End If
        End If
        internalcounter += 1
        ' Attacking outranks screwed, so a screwed camera still uses up both negation marks before
        ' its death countdown can run. Each mark places a negation at R's top-left shifted 40 up
        ' and left.
        If attacking Then
            If internalcounter = 24 Then
                internalcounter = 0
                Q.AddNegation(R.Left - 40, R.Top - 40)
                atktimer -= 1
            ElseIf internalcounter = 12 Then
                Q.AddNegation(R.Left - 40, R.Top - 40)
                atktimer -= 1
            End If
            ' The direction is rebuilt from orangle because Illumination overwrote the multipliers
            ' with its aim vector.
            If atktimer = 0 Then
                attacking = False
                xmultiplier = Convert.ToSingle(Math.Sin(orangle * Math.PI / 180))
                ymultiplier = Convert.ToSingle(Math.Cos(orangle * Math.PI / 180))
            End If
        ElseIf Not screwed Then
            If internalcounter = 24 Then
                internalcounter = 0
                ' Shots start from the centre.
                Q.Monsters.Add(New Lightball(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 8 * xmultiplier, 8 * ymultiplier, _
             0, 0, 50, Me))
            ElseIf internalcounter = 12 Then
                Q.Monsters.Add(New Lightball(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 8 * xmultiplier, 8 * ymultiplier, _
             0, 0, 50, Me))
            End If
        Else
            ' Nothing resets the counter here, so death comes once it exceeds 24. For example,
            ' screwed at count 5, it dies 20 Move calls later.
            If internalcounter > 24 Then
                killed = True
            End If
        End If
    End Sub
    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0)
        End Get
    End Property
    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Takes the unit vector from the centre toward P and arms two negation marks. Calling it again
    ''' during an attack restarts that count at 2.
    ''' </summary>
    Public Sub Illumination(ByVal Q As LevelSuite, ByVal P As System.Drawing.PointF) Implements IOpticalTool.Illumination
        Dim origin, destination, relative As Vector2
        origin = New Vector2(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT)
        destination = New Vector2(P.X, P.Y)
        relative = Vector2.Subtract(destination, origin)
        relative.Normalize()
        attacking = True
        atktimer = 2
        xmultiplier = relative.X
        ymultiplier = relative.Y
    End Sub
    Public ReadOnly Property Rect() As RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property
    ''' <summary>
    ''' Screwer shots mark it screwed and return True. Any other type plays the defend sound and
    ''' returns False.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        If BY = ShotTypes.Screwer Then
            screwed = True
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        Else
            Q.SonicEvents.Add(SonicEventType.ShotDefend)
            Return False
        End If
    End Function
End Class
End Namespace
