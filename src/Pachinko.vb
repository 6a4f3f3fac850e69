' Runs a 40-by-40 enemy in a two-phase cycle driven by internalcounter. While not attacking, it
' creeps one unit per move toward the target rectangle along a single axis. Once the counter
' reaches 100 it stops and adds ten Rubberet projectiles to Q.Monsters, sweeping the aim across
' and back around the target's direction. It then resets, switches axis and walks again. Draw
' spins the quad while walking and holds it still while attacking.
Namespace Project3
	Public Class Pachinko
		Implements IMonster

		Private mr As RectangleF
		Private hp As Integer
		Private internalcounter As Integer
		Private attacking As Boolean
		Private horizontal As Boolean

		Private Const MYWIDTH As Single = 40
		Private Const MYHEIGHT As Single = 40
		Private Const HALFWIDTH As Single = 20
		Private Const HALFHEIGHT As Single = 20

		Public Sub New(ByVal Xo As Single, ByVal Yo As Single)
			mr = New RectangleF(Xo, Yo, MYWIDTH, MYHEIGHT)
			' Three ordinary hits kill it; a single Rubberet hit, worth 5, kills it from full
			' health.
			hp = 3
		End Sub

		Public Function Dead() As Boolean Implements IMonster.Dead
			Return hp <= 0
		End Function

		Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw
			If (attacking) Then
				vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, 0, 0)
				vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, 0, 1)
				vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, 1, 0)
				vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, 1, 1)
				Return
			End If
			Dim CT As Single = Convert.ToSingle(Math.Cos(internalcounter / 16.0))
			Dim ST As Single = Convert.ToSingle(Math.Sin(internalcounter / 16.0))
			' 1.41 is about the square root of 2, so the corners lie on a circle of that radius
			' around (1,1) and the spinning square keeps the 2-by-2 size of the still attack quad.
			vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(1 + 1.41F * CT, 1 + 1.41F * ST, 0, -1, 0, 0)
			vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(1 + 1.41F * ST, 1 + 1.41F * -CT, 0, -1, 0, 1)
			vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(1 + 1.41F * -ST, 1 + 1.41F * CT, 0, -1, 1, 0)
			vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(1 + 1.41F * -CT, 1 + 1.41F * -ST, 0, -1, 1, 1)
		End Sub

		Public Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean Implements IMonster.Harm
			' Rubberet hits cost 5 hit points, any other shot type costs 1.
			If BY = ShotTypes.Rubberet Then
				hp = hp - 5
			Else
				hp = hp - 1
			End If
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
				Return 64
			End Get
		End Property

		Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
			Return mr.IntersectsWith(R)
		End Function

		Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
			If attacking Then
				Dim DX As Single
				Dim DY As Single
				Dim ang As Double
				' The attack phase starts at counter 100; shots fire every 4 moves from 104 to
				' 140, with offsets -0.3, -0.15, 0, +0.15, +0.3 radians and then back from +0.3 to
				' -0.3.
				Select Case internalcounter
					Case 104, 140
						' Aim uses the top-left corners of both rectangles, while the shot starts
						' at this enemy's centre; each shot's velocity has length 3.
						DX = R.X - mr.X
						DY = R.Y - mr.Y
						ang = Math.Atan2(DY, DX)
						Q.Monsters.Add(New Rubberet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 3.0 * Math.Cos(ang - 0.3), 3.0 * Math.Sin(ang - 0.3), 0, 0, 160))
					Case 108, 136
						DX = R.X - mr.X
						DY = R.Y - mr.Y
						ang = Math.Atan2(DY, DX)
						Q.Monsters.Add(New Rubberet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 3.0 * Math.Cos(ang - 0.15), 3.0 * Math.Sin(ang - 0.15), 0, 0, 160))
					Case 112, 132
						DX = R.X - mr.X
						DY = R.Y - mr.Y
						ang = Math.Atan2(DY, DX)
						Q.Monsters.Add(New Rubberet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 3.0 * Math.Cos(ang), 3.0 * Math.Sin(ang), 0, 0, 160))
					Case 116, 128
						DX = R.X - mr.X
						DY = R.Y - mr.Y
						ang = Math.Atan2(DY, DX)
						Q.Monsters.Add(New Rubberet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 3.0 * Math.Cos(ang + 0.15), 3.0 * Math.Sin(ang + 0.15), 0, 0, 160))
					Case 120, 124
						DX = R.X - mr.X
						DY = R.Y - mr.Y
						ang = Math.Atan2(DY, DX)
						Q.Monsters.Add(New Rubberet(mr.X + HALFWIDTH, mr.Y + HALFHEIGHT, 3.0 * Math.Cos(ang + 0.3), 3.0 * Math.Sin(ang + 0.3), 0, 0, 160))
					Case Is >= 144
						' The reset happens before the increment below, so the next walk starts at
						' counter 1 and lasts 99 moves, against 100 for the first walk from 0.
						internalcounter = 0
						attacking = False
						' Alternates the chasing axis between attacks.
						horizontal = Not horizontal
				End Select
				internalcounter = internalcounter + 1
			Else  ' not attacking
				If horizontal Then
					If R.X < mr.X Then
						mr.Offset(-1, 0)
					Else
						mr.Offset(1, 0)
					End If
				Else
					If R.Y < mr.Y Then
						mr.Offset(0, -1)
					Else
						mr.Offset(0, 1)
					End If
				End If
				internalcounter = internalcounter + 1
				' The counter is 100 on the first attacking move, so there is a four-move pause
				' before the first shot at 104.
				If internalcounter >= 100 Then attacking = True
			End If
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
End Namespace
