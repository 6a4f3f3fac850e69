' A walking monster that paces between two horizontal bounds and builds up heat each time a shot
' strikes it. Harm adds heat and applies damage by shot type, and enough heat switches it into an
' enraged state. While enraged, Move counts frames and fires five aimed volleys of stone bullets,
' and every shot that hits it is deflected with no damage. Move also picks the walking direction
' from the target's rectangle and cools the heat by one each frame. Draw reads the frame counter
' and the enraged flag to pick one of eight sprite cells.
Imports Microsoft.DirectX.Direct3D
Namespace Project3
Public Class BrassGolem
    Implements IMonster
#Region "Dimensions"
    Const MYWIDTH As Single = 27
    Const MYHEIGHT As Single = 96
#End Region
#Region "I won't be giving you another hint..."
    ''' <summary>
    ''' Hit box and position in one rectangle, kept between le and re by the constructor and Move.
    ''' </summary>
    Dim mr As RectangleF

#End Region
    Dim hp As Integer = 25
    ''' <summary>
    ''' le and re are the horizontal bounds; lastbtm holds the target's bottom edge from the
    ''' previous Move, starting at 0.
    ''' </summary>
    Dim le, re, lastbtm As Single, enraged, advancing As Boolean
    Dim enragedcounter, internalcounter, heatup As Integer
    ''' <summary>
    ''' Five hits with no cooling reach the enrage threshold (5 × 40 = 200); an enraged spell lasts
    ''' 120 Move calls.
    ''' </summary>
    Const HEATPERHIT As Integer = 40, HEATUPENRAGE As Integer = 200, ENRAGETIME As Integer = 120
    Sub New(ByVal Xo As Single, ByVal Yo As Single, ByVal Leftend As Single, ByVal Rightend As Single)
        mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
        le = Leftend : re = Rightend
        ' Only one clamp applies: with Xo=100 and re=120, Right is 127, so the rectangle shifts by
        ' -7 to X=93. If the span is narrower than 27, the left bound wins.
        If mr.X < le Then mr.X = le Else If mr.Right > re Then mr.Offset(re - mr.Right, 0)
    End Sub

#Region "Functions dealing with harm or death"
    Public Function Dead() As Boolean Implements IMonster.Dead
        Return hp <= 0
    End Function
    ''' <summary>
    ''' While enraged, shots are deflected before any heat or damage is counted. Otherwise every
    ''' shot adds heat first, even one that does no damage, so repeated hits can cause enrage.
    ''' </summary>
    Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
        'Return value becomes true if the shot blows up on the monster
        'False if the shot passes through it
        If enraged Then Q.SonicEvents.Add(SonicEventType.ShotDefend) : Return True
        'Enrage tests

        heatup += HEATPERHIT
        ' Heat is not reset here. It only drops in Move, so after a 120-frame spell heat 200 has
        ' cooled to 80, and three more hits enrage again.
        If heatup >= HEATUPENRAGE Then enraged = True : enragedcounter = 0

        If BY = ShotTypes.ShockWave Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.Aquabullet Then
            Q.SonicEvents.Add(SonicEventType.ShotDefend)
            Return True
        ElseIf BY = ShotTypes.Rubberet Then
            hp -= 1
            Return True
        ElseIf BY = ShotTypes.Napalm Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return False
        ElseIf BY = ShotTypes.Screwer Then
            hp -= 2
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.Corkwheel Then
            Q.SonicEvents.Add(SonicEventType.ShotDefend)
            Return True
        ElseIf BY = ShotTypes.ForceMod Then
            hp -= 2
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.Stonebullet Then
            hp -= 1
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        ElseIf BY = ShotTypes.Plasma Then
            hp -= 3
            Q.SonicEvents.Add(SonicEventType.ShotHit)
            Return True
        Else

        End If
    End Function
  
#End Region
    Public ReadOnly Property Height() As Single Implements IMonster.Height
        Get
            Return MYHEIGHT
        End Get
    End Property
    Public ReadOnly Property ID() As Integer Implements IMonster.ID
        Get
            Return 101
        End Get
    End Property
    Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
        Return mr.IntersectsWith(R)
    End Function
    ''' <summary>
    ''' R is the target's rectangle; it sets both the aiming of volleys and the walking direction.
    ''' </summary>
    Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
        internalcounter += 1
        'Behavior when enraged: firing at Sonic in spreads
        If enraged Then
            enragedcounter += 1
            ' Volleys fire on counts 20, 40, 60, 80 and 100. Their angle offsets run -0.3, -0.15,
            ' 0, +0.15 and +0.3 radians, so the spread sweeps across the target's position over 80
            ' frames.
            If enragedcounter = 20 Then
                ' The aim runs from the golem's top-left corner to the target's top-left corner.
                ' Atan2 handles every quadrant and a zero distance.
                Dim difx As Single = R.X - mr.X, dify As Single = R.Y - mr.Y
                Dim theta As Double = Math.Atan2(dify, difx)
                ' Each volley launches three bullets in the same direction at speeds 3, 2 and 4,
                ' so they spread out along the line. They start at the rectangle's centre, half of
                ' 27 by 96.
                Q.Monsters.Add(New StoneBullet(mr.X + 13.5F, mr.Y + 48, CSng(3 * Math.Cos(theta - 0.3)), CSng(3 * Math.Sin(theta - 0.3)), 0, 0, 400))
                Q.Monsters.Add(New StoneBullet(mr.X + 13.5F, mr.Y + 48, CSng(2 * Math.Cos(theta - 0.3)), CSng(2 * Math.Sin(theta - 0.3)), 0, 0, 400))
                Q.Monsters.Add(New StoneBullet(mr.X + 13.5F, mr.Y + 48, CSng(4 * Math.Cos(theta - 0.3)), CSng(4 * Math.Sin(theta - 0.3)), 0, 0, 400))
            ElseIf enragedcounter = HEATPERHIT Then
                Dim difx As Single = R.X - mr.X, dify As Single = R.Y - mr.Y
                Dim theta As Double = Math.Atan2(dify, difx)
                Q.Monsters.Add(New StoneBullet(mr.X + 13.5F, mr.Y + 48, CSng(3 * Math.Cos(theta - 0.15)), CSng(3 * Math.Sin(theta - 0.15)), 0, 0, 400))
                Q.Monsters.Add(New StoneBullet(mr.X + 13.5F, mr.Y + 48, CSng(2 * Math.Cos(theta - 0.15)), CSng(2 * Math.Sin(theta - 0.15)), 0, 0, 400))
                Q.Monsters.Add(New StoneBullet(mr.X + 13.5F, mr.Y + 48, CSng(4 * Math.Cos(theta - 0.15)), CSng(4 * Math.Sin(theta - 0.15)), 0, 0, 400))
            ElseIf enragedcounter = 60 Then
                Dim difx As Single = R.X - mr.X, dify As Single = R.Y - mr.Y
                Dim theta As Double = Math.Atan2(dify, difx)
                Q.Monsters.Add(New StoneBullet(mr.X + 13.5F, mr.Y + 48, CSng(3 * Math.Cos(theta)), CSng(3 * Math.Sin(theta)), 0, 0, 400))
                Q.Monsters.Add(New StoneBullet(mr.X + 13.5F, mr.Y + 48, CSng(2 * Math.Cos(theta)), CSng(2 * Math.Sin(theta)), 0, 0, 400))
                Q.Monsters.Add(New StoneBullet(mr.X + 13.5F, mr.Y + 48, CSng(4 * Math.Cos(theta)), CSng(4 * Math.Sin(theta)), 0, 0, 400))
            ElseIf enragedcounter = 80 Then
                Dim difx As Single = R.X - mr.X, dify As Single = R.Y - mr.Y
                Dim theta As Double = Math.Atan2(dify, difx)
                Q.Monsters.Add(New StoneBullet(mr.X + 13.5F, mr.Y + 48, CSng(3 * Math.Cos(theta + 0.15)), CSng(3 * Math.Sin(theta + 0.15)), 0, 0, 400))
                Q.Monsters.Add(New StoneBullet(mr.X + 13.5F, mr.Y + 48, CSng(2 * Math.Cos(theta + 0.15)), CSng(2 * Math.Sin(theta + 0.15)), 0, 0, 400))
                Q.Monsters.Add(New StoneBullet(mr.X + 13.5F, mr.Y + 48, CSng(4 * Math.Cos(theta + 0.15)), CSng(4 * Math.Sin(theta + 0.15)), 0, 0, 400))
            ElseIf enragedcounter = 100 Then
                Dim difx As Single = R.X - mr.X, dify As Single = R.Y - mr.Y
                Dim theta As Double = Math.Atan2(dify, difx)
                Q.Monsters.Add(New StoneBullet(mr.X + 13.5F, mr.Y + 48, CSng(3 * Math.Cos(theta + 0.3)), CSng(3 * Math.Sin(theta + 0.3)), 0, 0, 400))
                Q.Monsters.Add(New StoneBullet(mr.X + 13.5F, mr.Y + 48, CSng(2 * Math.Cos(theta + 0.3)), CSng(2 * Math.Sin(theta + 0.3)), 0, 0, 400))
                Q.Monsters.Add(New StoneBullet(mr.X + 13.5F, mr.Y + 48, CSng(4 * Math.Cos(theta + 0.3)), CSng(4 * Math.Sin(theta + 0.3)), 0, 0, 400))
            Else

            End If
            ' Ending the spell here leaves enragedcounter at 120; Harm sets it back to 0 on the
            ' next enrage.
            If enragedcounter >= ENRAGETIME Then enraged = False
        End If

        'Movement
        If lastbtm = R.Bottom Then
            ' The golem advances only when the target stands at the same floor level as its own
            ' bottom edge.
            advancing = R.Bottom = mr.Bottom
        End If
        lastbtm = R.Bottom
        If advancing Then
            ' It moves left at 0.8 per frame when advancing and right at 2 otherwise. If a step
            ' would cross a bound, the step is undone, so it stops at the edge.
            mr.Offset(-0.8, 0)
            If mr.Left < le Then mr.Offset(0.8, 0)
        Else
            mr.Offset(2, 0)
            If mr.Right > re Then mr.Offset(-2, 0)
        End If
        ' Heat cools by one per Move call and never drops below zero.
        If heatup > 0 Then heatup -= 1
    End Sub
    Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
        Get
            ' Top-left corner of the hit box, with z fixed at 0.
            Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
        End Get
    End Property
    Public ReadOnly Property Rect() As System.Drawing.RectangleF Implements IMonster.Rect
        Get
            ' RectangleF is a structure, so callers get a copy and cannot move the golem through
            ' it.
            Return mr
        End Get
    End Property

    Public ReadOnly Property Width() As Single Implements IMonster.Width
        Get
            Return MYWIDTH
        End Get
    End Property
    ''' <summary>
    ''' Writes four vertices into vs starting at CI, so vs needs at least CI+4 elements. Vertex
    ''' positions are the same 2-by-2 square every time; only the texture coordinates change. Colour
    ''' -1 sets every bit, giving opaque white.
    ''' </summary>
    Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
        ' The animation frame advances every 16 Move calls and cycles through 4 frames. For
        ' example, internalcounter 37 gives 37 >> 4 = 2, so frame 2.
        Dim Z As Integer = (internalcounter >> 4) Mod 4
        ' The enraged cells use the lower half of the texture (v from 1/2 to 1), and each frame is
        ' a quarter-width column.
        If enraged Then
            Select Case Z
                Case 0
                    vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 1 / 2)
                    vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
                    vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1 / 4, 1 / 2)
                    vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1 / 4, 1)
                Case 1
                    vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 1 / 4, 1 / 2)
                    vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 1 / 4, 1)
                    vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1 / 2, 1 / 2)
                    vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1 / 2, 1)
                Case 2
                    vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 1 / 2, 1 / 2)
                    vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 1 / 2, 1)
                    vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 3 / 4, 1 / 2)
                    vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 3 / 4, 1)
                Case 3
                    vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 3 / 4, 1 / 2)
                    vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 3 / 4, 1)
                    vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 1 / 2)
                    vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
            End Select
        Else
            ' The normal cells use the upper half of the texture (v from 0 to 1/2), in the same
            ' quarter-width columns.
            Select Case Z
                Case 0
                    vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
                    vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1 / 2)
                    vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1 / 4, 0)
                    vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1 / 4, 1 / 2)
                Case 1
                    vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 1 / 4, 0)
                    vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 1 / 4, 1 / 2)
                    vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1 / 2, 0)
                    vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1 / 2, 1 / 2)
                Case 2
                    vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 1 / 2, 0)
                    vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 1 / 2, 1 / 2)
                    vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 3 / 4, 0)
                    vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 3 / 4, 1 / 2)
                Case 3
                    vs(CI) = New CustomVertex.PositionColoredTextured(0, 0, 0, -1, 3 / 4, 0)
                    vs(CI + 1) = New CustomVertex.PositionColoredTextured(0, 2, 0, -1, 3 / 4, 1 / 2)
                    vs(CI + 2) = New CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
                    vs(CI + 3) = New CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1 / 2)
            End Select
        End If
    End Sub


End Class
End Namespace
