Option Explicit On
Option Strict On
Imports Microsoft.DirectX
Namespace Project3
    Public Interface IMonster
        Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite)
        ''' <summary>
        ''' vs is passed ByRef, so an implementation may replace the caller's array, not only fill
        ''' it.
        ''' </summary>
        Sub Draw(ByRef vs() As Direct3D.CustomVertex.PositionColoredTextured, ByVal CI As Integer)
        Function Harm(ByVal Q As LevelSuite, ByVal BY As ShotTypes, ByVal ISpd As Single) As Boolean
        ReadOnly Property Position As Vector3
        ReadOnly Property Width() As Single
        ReadOnly Property Height() As Single
        ReadOnly Property Rect() As RectangleF
        ReadOnly Property ID() As Integer
        Function IntersectsWith(ByVal R As RectangleF) As Boolean
        Function Dead() As Boolean
    End Interface
End Namespace
