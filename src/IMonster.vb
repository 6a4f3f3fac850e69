' Declares the monster contract: moving against a rectangle and a LevelSuite, writing vertices
' into an array, taking harm from a shot type and speed, and reporting geometry and death; its
' enums give fixed, non-sequential IDs.
Option Explicit On
Option Strict On
Imports Microsoft.DirectX
Namespace Project3
    Public Interface IMonster
        Sub Move(ByVal R As RectangleF, ByVal Q As LevelSuite)
        ''' <summary>
        ''' vs is ByRef, so an implementation may replace or resize it and the caller then holds the
        ''' new array.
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
    ''' <summary>
    ''' A monster's ID is its texture's index in Form1's Bitmech.
    ''' </summary>
    Public Enum MonsterType
        Jeefly = 18
        Pelogic = 25
        Arroglestop = 48
    End Enum
    Public Enum ShipIDS
        GrimLeaper = 4
        Squirm = 11
    End Enum
End Namespace
