' Models a right trapezoid inside the rectangle mr: one vertical side spans the full height and
' the other ends at mx, with Diagonals choosing which side and whether the top or bottom edge
' slants. The constructor and MiddleValue clamp mx into mr's vertical span, and every setter
' rebuilds the four cached corners used by Draw and Fill. HeightForRect and HorValueForRect read
' the slanted top edge as a surface, and IntersectsWith pairs the bounding test with that height.
Option Explicit On
Option Strict On
Namespace Project3
    Public Enum Diagonals As Integer
        UpLeft
        UpRight
        DownLeft
        DownRight
    End Enum
    Public Structure StandTrapezoid
        Private mr As RectangleF
        ''' <summary>
        ''' Changing the rectangle keeps mx as it is, even outside the new span, because only
        ''' MiddleValue and the constructor clamp it.
        ''' </summary>
        Public Property R() As RectangleF
            Set(ByVal Value As RectangleF)
                mr = Value
                UpdatePts()
            End Set
            Get
                Return mr
            End Get
        End Property
        Private dg As Diagonals
        Public Property Diag() As Diagonals
            Set(ByVal Value As Diagonals)
                dg = Value
                UpdatePts()
            End Set
            Get
                Return dg
            End Get
        End Property
        Private mx As Single
        Public Property MiddleValue() As Single
            Set(ByVal Value As Single)
                If Value > mr.Bottom Then
                    mx = mr.Bottom
                ElseIf Value < mr.Top Then
                    mx = mr.Top
                Else
                    mx = Value
                End If
                UpdatePts()
            End Set
            Get
                Return mx
            End Get
        End Property
        ''' <summary>
        ''' Interpolates along the top edge, rounding the offset with Convert.ToInt32 (ties to
        ''' even). UpLeft reads R.Right: with mr at left 0, top 0, width 100 and mx 40, R.Right 25
        ''' gives RX 0.25 and height 40 + (-10) = 30. Every other diagonal is treated as UpRight,
        ''' read at R.Left from mr.Top on the left to mx on the right.
        ''' </summary>
        Public Function HeightForRect(ByVal R As RectangleF) As Single
            Dim X As Single, RX As Double
            If dg = Diagonals.UpLeft Then
                X = R.Right
                RX = (X - mr.Left) / mr.Width
                If RX < 1 Then
                    Return mx + Convert.ToInt32(RX * (mr.Top - mx))
                Else
                    Return mr.Top
                End If
            Else
                X = R.Left
                RX = (X - mr.Left) / mr.Width
                If RX > 0 Then
                    Return mr.Top + Convert.ToInt32(RX * (mx - mr.Top))
                Else
                    Return mr.Top
                End If
            End If
        End Function
        ''' <summary>
        ''' Inverts HeightForRect at R.Bottom on the slanted side and returns the plain edge on the
        ''' other. Same numbers with R.Bottom 30: RY is 0.75, so the UpLeft left limit is 100 - 75 =
        ''' 25; once R.Bottom reaches mx the full side is returned.
        ''' </summary>
        Public Function HorValueForRect(ByVal R As RectangleF, ByVal LeftSide As Boolean) As Single
            Dim Y As Single, RY As Double
            If dg = Diagonals.UpLeft Then
                If LeftSide = True Then
                    Y = R.Bottom
                    RY = (Y - mr.Top) / (mx - mr.Top)
                    If RY < 1 Then
                        Return mr.Right - Convert.ToInt32(RY * mr.Width)
                    Else
                        Return mr.Left
                    End If
                Else
                    Return mr.Right
                End If
            Else
                If LeftSide = True Then
                    Return mr.Left
                Else
                    Y = R.Bottom
                    RY = (Y - mr.Top) / (mx - mr.Top)
                    If RY < 1 Then
                        Return mr.Left + Convert.ToInt32(RY * mr.Width)
                    Else
                        Return mr.Right
                    End If
                End If
            End If
        End Function
        ''' <summary>
        ''' Only UpLeft puts mx on the left; every other diagonal reports it on the right.
        ''' </summary>
        Public ReadOnly Property LeftHeight() As Single
            Get
                If dg = Diagonals.UpLeft Then
                    Return mx
                Else
                    Return mr.Top
                End If
            End Get
        End Property
        Public ReadOnly Property RightHeight() As Single
            Get
                If dg = Diagonals.UpLeft Then
                    Return mr.Top
                Else
                    Return mx
                End If
            End Get
        End Property
        ''' <summary>
        ''' Y grows downward, so R must reach below the surface: with a surface of 30, R.Bottom 32
        ''' gives True and 28 False. Overlap guarantees R.Right exceeds mr.Left, so UpLeft never
        ''' sees a negative RX; otherwise the default False is returned.
        ''' </summary>
        Public Function IntersectsWith(ByVal R As RectangleF) As Boolean
            Dim X As Single
            If mr.IntersectsWith(R) = True Then
                X = HeightForRect(R)
                If R.Bottom > X Then Return True
            End If
        End Function
        ''' <summary>
        ''' As an array, the corners are shared between copies of the structure, so Offset or a
        ''' setter on one copy moves the others' points; a default instance has none until a setter
        ''' or the constructor runs.
        ''' </summary>
        Private pts() As PointF
        Public Sub New(ByVal R As RectangleF, ByVal Diag As Diagonals, ByVal MiddleValue As Integer)
            mr = R
            dg = Diag
            If MiddleValue > mr.Bottom Then
                mx = mr.Bottom
            ElseIf MiddleValue < mr.Top Then
                mx = mr.Top
            Else
                mx = MiddleValue
            End If
            UpdatePts()
        End Sub
        ''' <summary>
        ''' Shifting mx by dy keeps the slope in place relative to the rectangle; pts must already
        ''' exist.
        ''' </summary>
        Public Sub Offset(ByVal dx As Single, ByVal dy As Single)
            mr.Offset(dx, dy)
            pts(0).X += dx
            pts(0).Y += dy
            pts(1).X += dx
            pts(1).Y += dy
            pts(2).X += dx
            pts(2).Y += dy
            pts(3).X += dx
            pts(3).Y += dy
            mx += dy
        End Sub
        Public Sub Draw(ByVal GFX As Graphics, ByVal P As Pen)
            GFX.DrawPolygon(P, pts)
        End Sub
        Public Sub Fill(ByVal GFX As Graphics, ByVal B As Brush)
            GFX.FillPolygon(B, pts)
        End Sub
        ''' <summary>
        ''' Corners follow the outline so DrawPolygon closes it; the Up cases put mx on the top
        ''' edge, the Down cases on the bottom edge.
        ''' </summary>
        Private Sub UpdatePts()
            If pts Is Nothing Then ReDim pts(3)
            Select Case dg
                Case Diagonals.UpLeft
                    pts(0) = New PointF(mr.Right, mr.Top)
                    pts(1) = New PointF(mr.Left, mx)
                    pts(2) = New PointF(mr.Left, mr.Bottom)
                    pts(3) = New PointF(mr.Right, mr.Bottom)
                Case Diagonals.UpRight
                    pts(0) = New PointF(mr.Left, mr.Top)
                    pts(1) = New PointF(mr.Left, mr.Bottom)
                    pts(2) = New PointF(mr.Right, mr.Bottom)
                    pts(3) = New PointF(mr.Right, mx)
                Case Diagonals.DownLeft
                    pts(0) = New PointF(mr.Left, mr.Top)
                    pts(1) = New PointF(mr.Right, mr.Top)
                    pts(2) = New PointF(mr.Right, mr.Bottom)
                    pts(3) = New PointF(mr.Left, mx)
                Case Diagonals.DownRight
                    pts(0) = New PointF(mr.Left, mr.Top)
                    pts(1) = New PointF(mr.Left, mr.Bottom)
                    pts(2) = New PointF(mr.Right, mx)
                    pts(3) = New PointF(mr.Right, mr.Top)
            End Select
        End Sub
    End Structure
End Namespace
