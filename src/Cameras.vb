' Camera enemies that the level advances once per call to Move, renders through Draw, and alerts
' through Illumination with the player's position. Each fires Lightballs into Q.Monsters on a
' cadence set by its counter until a Screwer shot reaches Harm, and Illumination makes it add
' HomingShots as well. RollingCamera patrols a platform and aims at a fixed angle, while
' SwivelCamera stays put and sweeps its aim between -90 and +90 degrees. The counter that Move
' advances also chooses which texture half Draw maps. Neither camera ever reports Dead or a
' contact hit.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Namespace Project3
''' <summary>
''' Patrols a platform, firing a Lightball every 12 Move calls along its construction angle; after
''' Illumination it fires two HomingShots instead, then resumes.
''' </summary>
Public Class RollingCamera
    Implements IMonster
    Implements IOpticalTool
#Region "Private Constants"
    Private Const MYWIDTH As Integer = 32
    Private Const MYHEIGHT As Integer = 32
    Private Const HALFWIDTH As Integer = 16 '1 unit of width = 1 unit height
    Private Const HALFHEIGHT As Integer = 16
#End Region

#Region "Private Variables"
    Private mr As RectangleF
    ''' <summary>
    ''' Shared by Move and Draw; Move wraps it at 24, so Draw sees 0 to 23, and 12 and 24 are the
    ''' firing frames.
    ''' </summary>
    Private internalcounter As Integer
    Private goingleft As Boolean
    Private attacking As Boolean
    ''' <summary>
    ''' Homing shots left in an attack: Illumination sets 2, each shot takes one, and 0 ends the
    ''' attack.
    ''' </summary>
    Private atktimer As Integer
    ''' <summary>
    ''' Set by a Screwer hit and never cleared; it stops Lightball fire but not the Illumination
    ''' attack.
    ''' </summary>
    Private screwed As Boolean
    Private rollspd As Single
    Private le, re As Single
    Private orangle As Single
    ''' <summary>
    ''' Unit Lightball direction from orangle in degrees: angle 0 gives (0, 1) and 90 gives (1, 0).
    ''' Illumination overwrites it, and the end of an attack restores it.
    ''' </summary>
    Private xmultiplier, ymultiplier As Single
    Private auxadd As Single 'used to locate proper corner during rotation frames

    ''' <summary>
    ''' Corner offsets from the quad centre (1, 1), fixed in the constructor. Angle 0 gives
    ''' √2·sin(-45°) = -1 and √2·cos(-45°) = 1, so Draw puts the corners at (0,0), (0,2), (2,0) and
    ''' (2,2), the unrotated square; other angles turn it about its centre.
    ''' </summary>
    Private xorient, yorient As Single 'used to simulate rapid rotation during movement frames

#End Region

#Region "Constructors"
    ''' <summary>
    ''' Spd is quartered, so Spd 8 moves 2 units per Move, and Spd 0 or less keeps the camera still;
    ''' Platform only supplies the patrol limits.
    ''' </summary>
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Platform As RectangleF, ByVal Spd As Single, ByVal Angle As Single)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        rollspd = Spd / 4.0F
        le = Platform.Left
        re = Platform.Right
        orangle = Angle
        xmultiplier = CSng(Math.Sin(orangle * Math.PI / 180))
        ymultiplier = CSng(Math.Cos(orangle * Math.PI / 180))
        xorient = CSng(Math.Sqrt(2) * Math.Sin((-Angle - 45) * Math.PI / 180))
        yorient = CSng(Math.Sqrt(2) * Math.Cos((-Angle - 45) * Math.PI / 180))
    End Sub
#End Region

#Region "Public Functions"
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return False
    End Function
    ''' <summary>
    ''' Counter 0 to 11 maps the left texture half (u 0 to 0.5) and 12 to 23 the right half; any
    ''' other value writes nothing.
    ''' </summary>
    Public Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        'InternalCounter < 24
        Select Case internalcounter \ 12
            Case 0
                vs(CI) = New CustomVertex.PositionColoredTextured(1 + xorient, 1 - yorient, 0, -1, 0, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(1 - yorient, 1 - xorient, 0, -1, 0, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(1 + yorient, 1 + xorient, 0, -1, 0.5F, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(1 - xorient, 1 + yorient, 0, -1, 0.5F, 1)
            Case 1 'Pivot around center so texture doesn't flop around oddly
                vs(CI) = New CustomVertex.PositionColoredTextured(1 + xorient, 1 - yorient, 0, -1, 0.5F, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(1 - yorient, 1 - xorient, 0, -1, 0.5F, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(1 + yorient, 1 + xorient, 0, -1, 1, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(1 - xorient, 1 + yorient, 0, -1, 1, 1)
        End Select
    End Sub
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        If rollspd > 0 Then
            ' Starts rightward; the edge test follows the step, so the camera can pass a limit by
            ' up to rollspd before turning.
            If goingleft Then
                mr.Offset(-rollspd, 0)
                If mr.Left <= le Then goingleft = False
            Else
                mr.Offset(rollspd, 0)
                If mr.Right >= re Then goingleft = True
            End If
        End If
        internalcounter += 1
        ' Checked before screwed, so an illuminated camera still fires after a Screwer hit; the
        ' two shots leave at the next counter 12 or 24 and the one after that, 12 calls apart.
        If attacking Then
            If internalcounter = 24 Then
                internalcounter = 0
                Q.Monsters.Add(New HomingShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 8, 0.04, 120))
                atktimer -= 1
            ElseIf internalcounter = 12 Then
                Q.Monsters.Add(New HomingShot(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 8, 0.04, 120))
                atktimer -= 1
            End If
            If atktimer = 0 Then
                attacking = False
                xmultiplier = CSng(Math.Sin(orangle * Math.PI / 180))
                ymultiplier = CSng(Math.Cos(orangle * Math.PI / 180))
            End If
        ElseIf Not screwed Then
            If internalcounter = 24 Then
                internalcounter = 0
                ' Speed 8 from the centre along the stored aim; angle 0 gives velocity (0, 8).
                Q.Monsters.Add(New Lightball(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 8 * xmultiplier, 8 * ymultiplier, 0, 0, 50, Me))
            ElseIf internalcounter = 12 Then
                Q.Monsters.Add(New Lightball(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 8 * xmultiplier, 8 * ymultiplier, 0, 0, 50, Me))
            End If
        Else
            If internalcounter >= 24 Then internalcounter = 0
        End If
    End Sub
#End Region

#Region "Public Properties"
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
    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return False
    End Function
    Public ReadOnly Property Position() As Vector3 Implements IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0)
        End Get
    End Property
    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property
    ''' <summary>
    ''' Aims from the camera centre toward P, normalised to length 1, and starts a two-shot attack;
    ''' a call during an attack resets atktimer to 2.
    ''' </summary>
    Public Sub Illumination(ByVal Q As LevelSuite, ByVal P As System.Drawing.PointF) Implements IOpticalTool.Illumination
        Dim myv As New Vector2(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT)
        Dim playerv As New Vector2(P.X, P.Y)
        Dim dv As Vector2 = Vector2.Subtract(playerv, myv)
        dv.Normalize()
        attacking = True
        atktimer = 2
        xmultiplier = dv.X
        ymultiplier = dv.Y
    End Sub
    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property
    ''' <summary>
    ''' Only Screwer counts: it sets screwed, queues ShotHit and returns True; other shots queue
    ''' ShotDefend and return False. Neither outcome makes Dead true.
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
#End Region
End Class
''' <summary>
''' Fixed camera whose aim sweeps from 0 to +90 degrees, pauses, then swings to -90 and back, firing
''' a Lightball every 6 Move calls.
''' </summary>
Public Class SwivelCamera
    Implements IMonster
    Implements IOpticalTool
#Region "Private Constants"
    Private Const HALFPI As Double = Math.PI / 2.0
    Private Const MYWIDTH As Integer = 32
    Private Const MYHEIGHT As Integer = 32
#End Region

#Region "Private Variables"
    Private mr As RectangleF
    Private internalcounter As Integer
    Private goingleft As Boolean
    Private screwed As Boolean
    ''' <summary>
    ''' Aim in radians, starting at 0; angspd is the per-call step converted from degrees.
    ''' </summary>
    Private ang, angspd As Double
    ''' <summary>
    ''' Pause frames left at an end of the sweep; while it is nonzero the angle stays frozen at
    ''' ±HALFPI.
    ''' </summary>
    Private timeover As Integer
    Private suppressattack As Integer
#End Region

#Region "Constructors"
    Public Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal AngleSpeed As Single)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        ' AngleSpeed 3 gives π/60 per call: 30 calls from 0 to +90 degrees, and 60 for a full
        ' swing.
        angspd = AngleSpeed * Math.PI / 180
    End Sub
#End Region

#Region "Public Functions"
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return False
    End Function
    ''' <summary>
    ''' The quad never turns; counter 0 to 5 maps the left texture half and 6 to 11 the right.
    ''' </summary>
    Public Sub Draw(ByRef vs() As CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        'InternalCounter < 12
        Select Case internalcounter \ 6
            Case 0
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1 / 2, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1 / 2, 1)
            Case 1
                vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 1 / 2, 0)
                vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 1 / 2, 1)
                vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
                vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
        End Select
    End Sub
    ''' <summary>
    ''' Ignores screwed; adds a HomingShot from the centre, then blocks another for the next 6 Move
    ''' calls.
    ''' </summary>
    Public Sub Illumination(ByVal Q As LevelSuite, ByVal P As System.Drawing.PointF) Implements IOpticalTool.Illumination
        If suppressattack = 0 Then
            Dim myv As New Vector2(mr.X + 16, mr.Y + 16)
            Dim playerv As New Vector2(P.X, P.Y)
            Dim dv As Vector2 = Vector2.Subtract(playerv, myv)
            dv.Normalize()
            Q.Monsters.Add(New HomingShot(mr.X + 16, mr.Y + 16, 8, 0.04, 120))
            suppressattack = 6
        End If
    End Sub
    Public Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        'Movement...
        If timeover = 0 Then
            If goingleft Then
                ang -= angspd
                ' Clamping to exactly ±HALFPI keeps a step that does not divide 90 degrees from
                ' overshooting.
                If ang <= -HALFPI Then
                    timeover = 60
                    ang = -HALFPI
                End If
            Else
                ang += angspd
                If ang >= HALFPI Then
                    timeover = 60
                    ang = HALFPI
                End If
            End If
        Else
            timeover -= 1
            ' After 60 paused calls the direction flips, and the sweep resumes on the next call.
            If timeover = 0 Then goingleft = Not goingleft
        End If
        If suppressattack <> 0 Then suppressattack -= 1
        'Attack Lightballs...
        internalcounter += 1
        If screwed AndAlso internalcounter >= 12 Then internalcounter = 0
        If Not screwed Then
            If internalcounter >= 12 Then
                internalcounter = 0
                ' At an end the shot is horizontal, ±8 on X, matching 8·sin and 8·cos of ±HALFPI;
                ' mid-sweep it follows ang. Lightballs start at the top-left corner, while
                ' HomingShots start at the centre.
                If timeover > 0 Then
                    If goingleft Then
                        Q.Monsters.Add(New Lightball(mr.X, mr.Y, -8, 0, 0, 0, 50, Me))
                    Else
                        Q.Monsters.Add(New Lightball(mr.X, mr.Y, 8, 0, 0, 0, 50, Me))
                    End If
                Else
                    Q.Monsters.Add(New Lightball(mr.X, mr.Y, 8 * CSng(Math.Sin(ang)), 8 * CSng(Math.Cos(ang)), 0, 0, 50, Me))
                End If
            ElseIf internalcounter = 6 Then
                If timeover > 0 Then
                    If goingleft Then
                        Q.Monsters.Add(New Lightball(mr.X, mr.Y, -8, 0, 0, 0, 50, Me))
                    Else
                        Q.Monsters.Add(New Lightball(mr.X, mr.Y, 8, 0, 0, 0, 50, Me))
                    End If
                Else
                    Q.Monsters.Add(New Lightball(mr.X, mr.Y, 8 * CSng(Math.Sin(ang)), 8 * CSng(Math.Cos(ang)), 0, 0, 50, Me))
                End If
            End If
        End If
    End Sub
#End Region

#Region "Public Properties"
    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 21
        End Get
    End Property
    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return False
    End Function
    Public ReadOnly Property Position() As Vector3 Implements IMonster.Position
        Get
            Return New Vector3(mr.X, mr.Y, 0)
        End Get
    End Property
    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property
    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            Return mr
        End Get
    End Property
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
#End Region

End Class
End Namespace
