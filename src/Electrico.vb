' Moves a small 15-by-15 crawler along the outside edges of the rectangle held in around, turning
' at each corner either clockwise or counterclockwise. Move first steps along the current side and
' snaps to the corner once the crawler has passed it. It then checks every wall in the level, and
' on overlap it adopts that wall as the new rectangle to circle, pushes the crawler flush against
' it and turns. The counter that Move advances picks one of four animation frames in Draw.
Namespace Project3
    Public Class Electrico
        Implements IMonster


        ''' <summary>
        ''' Directions are named by travel; each corner or wall turn maps one of these to the next
        ''' according to CW.
        ''' </summary>
        Enum Dirs
            L
            U
            R
            D
        End Enum

        Private mr As RectangleF
        Private internalcounter As Integer
        Private CW As Boolean ' clockwise if true; counterclockwise if false
        Private D As Dirs ' Indicates the direction the monster is moving
        ''' <summary>
        ''' Rectangle whose outline is being followed; replaced by any wall the crawler bumps into.
        ''' </summary>
        Private around As RectangleF
        Private spd As Single

        Private Const MYWIDTH = 15
        Private Const MYHEIGHT = 15
        Private Const NUMFRAMES = 4

        Public Sub New(ByVal SourceRect As RectangleF, ByVal LeftOffset As Single, ByVal MovingLeft As Boolean, ByVal Speed As Single)
            ' Starts on top of SourceRect, LeftOffset in from its left edge, with its bottom flush
            ' on the top edge; SourceRect (100,200,50,50) and offset 10 give mr at (110,185).
            mr = New RectangleF(SourceRect.Left + LeftOffset, SourceRect.Top - MYWIDTH, MYWIDTH, MYHEIGHT)
            around = SourceRect
            ' A crawler on the top edge moving left goes left, down, right, up, which is
            ' counterclockwise with y growing downward, so MovingLeft means CW is False.
            CW = Not MovingLeft
            If MovingLeft Then D = Dirs.L Else D = Dirs.R
            spd = Speed
        End Sub

        ''' <summary>
        ''' Always False, so nothing in this class ever reports it dead.
        ''' </summary>
        Public Function Dead() As Boolean Implements IMonster.Dead
            Return False
        End Function


        Public Sub Move(ByVal R As System.Drawing.RectangleF, ByVal Q As LevelSuite) Implements IMonster.Move
            ' first, move based on direction
            If D = Dirs.L Then
                mr.Offset(-spd, 0)
                ' then check for CW turn (left --> up)
                If mr.Right <= around.Left Then
                    mr.Offset(around.Left - mr.Right, 0)
                    ' then, depending on whether it's going CW or CCW, make the new direction
                    If CW Then D = Dirs.U Else D = Dirs.D
                End If

            ElseIf D = Dirs.U Then
                mr.Offset(0, -spd)
                If mr.Bottom <= around.Top Then
                    mr.Offset(0, around.Top - mr.Bottom)
                    ' then, depending on whether it's going CW or CCW, make the new direction
                    If CW Then D = Dirs.R Else D = Dirs.L
                End If

            ElseIf D = Dirs.R Then
                mr.Offset(spd, 0)
                If mr.Left >= around.Right Then
                    mr.Offset(around.Right - mr.Left, 0)
                    ' then, depending on whether it's going CW or CCW, make the new direction
                    If CW Then D = Dirs.D Else D = Dirs.U
                End If

            ElseIf D = Dirs.D Then
                mr.Offset(0, spd)
                If mr.Top >= around.Bottom Then
                    mr.Offset(0, around.Bottom - mr.Top)
                    ' then, depending on whether it's going CW or CCW, make the new direction
                    If CW Then D = Dirs.L Else D = Dirs.R
                End If
            End If


            ' check for block collision
            Dim wall As RectangleF
            ' Each wall is tested after the corner step; if several overlap, the last one checked
            ' becomes around.
            For Each wall In Q.Walls
                ' RectangleF.IntersectsWith uses strict comparisons, so the flush position set
                ' below no longer counts as overlapping and the same wall does not turn the
                ' crawler again on the next move.
                If mr.IntersectsWith(wall) Then
                    ' change direction
                    ' save wall in "around" so we can orient back to something else.
                    around = wall

                    ' Hitting a wall while moving down leaves the crawler riding on the wall's
                    ' top, so it turns the opposite way from a corner turn: clockwise goes right
                    ' here, where passing a bottom corner clockwise goes left.
                    If D = Dirs.D Then
                        mr.Offset(0, wall.Top - mr.Bottom)
                        If CW Then D = Dirs.R Else D = Dirs.L

                    ElseIf D = Dirs.L Then
                        mr.Offset(wall.Right - mr.Left, 0)
                        If CW Then D = Dirs.D Else D = Dirs.U

                    ElseIf D = Dirs.R Then
                        mr.Offset(wall.Left - mr.Right, 0)
                        If CW Then D = Dirs.U Else D = Dirs.D

                    ElseIf D = Dirs.U Then
                        mr.Offset(0, wall.Bottom - mr.Top)
                        If CW Then D = Dirs.L Else D = Dirs.R
                    End If
                End If
            Next

            ' internal counter
            internalcounter = internalcounter + 1
            ' Counter runs 0 to 15; Draw divides it by 4, so each of the four frames lasts four
            ' moves.
            If internalcounter >= (NUMFRAMES * 4) Then internalcounter = 0

        End Sub

        Public Function IntersectsWith(ByVal R As System.Drawing.RectangleF) As Boolean Implements IMonster.IntersectsWith
            Return mr.IntersectsWith(R)
        End Function

        Public Sub Draw(ByRef vs() As Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer) Implements IMonster.Draw

            Dim IC As Integer = internalcounter >> 2 ' equal to currentframe = internalcounter\4
            ' Frame IC selects a quarter-width column of the texture, u from IC*0.25 to
            ' (IC+1)*0.25; frame 3 spans 0.75 to 1.
            vs(CI) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 0, 0, -1, (IC) * 0.25F, 0)
            vs(CI + 1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(0, 2, 0, -1, (IC) * 0.25F, 1)
            vs(CI + 2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 0, 0, -1, (IC + 1) * 0.25F, 0)
            vs(CI + 3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionColoredTextured(2, 2, 0, -1, (IC + 1) * 0.25F, 1)
        End Sub

        Public ReadOnly Property Height() As Single Implements IMonster.Height
            Get
                Return MYHEIGHT
            End Get
        End Property

        Public ReadOnly Property ID() As Integer Implements IMonster.ID
            Get
                Return 57
            End Get
        End Property

        Public ReadOnly Property Position() As Microsoft.DirectX.Vector3 Implements IMonster.Position
            Get
                Return New Microsoft.DirectX.Vector3(mr.X, mr.Y, 0)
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
            Return False
        End Function
    End Class
End Namespace
