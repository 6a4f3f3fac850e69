' Stands in for Managed DirectX 9's Microsoft.DirectX assembly: the vector and matrix math the game
' uses (row vectors, as Direct3D multiplies them), and DirectXException. Only the members the game calls.
Namespace Microsoft.DirectX

    Public Structure Vector2
        Public X, Y As Single
        Public Sub New(ByVal valueX As Single, ByVal valueY As Single)
            X = valueX : Y = valueY
        End Sub
        Public Shared Function Subtract(ByVal left As Vector2, ByVal right As Vector2) As Vector2
            Return New Vector2(left.X - right.X, left.Y - right.Y)
        End Function
        Public Shared Operator -(ByVal left As Vector2, ByVal right As Vector2) As Vector2
            Return Subtract(left, right)
        End Operator
        Public Function LengthSq() As Single
            Return X * X + Y * Y
        End Function
        Public Function Length() As Single
            Return CSng(Math.Sqrt(LengthSq()))
        End Function
        Public Sub Normalize()
            Dim L As Single = Length()
            If L <> 0 Then X /= L : Y /= L
        End Sub
    End Structure

    Public Structure Vector3
        Public X, Y, Z As Single
        Public Sub New(ByVal valueX As Single, ByVal valueY As Single, ByVal valueZ As Single)
            X = valueX : Y = valueY : Z = valueZ
        End Sub
        Public Shared Function Subtract(ByVal left As Vector3, ByVal right As Vector3) As Vector3
            Return New Vector3(left.X - right.X, left.Y - right.Y, left.Z - right.Z)
        End Function
        Public Shared Function Cross(ByVal left As Vector3, ByVal right As Vector3) As Vector3
            Return New Vector3(left.Y * right.Z - left.Z * right.Y, left.Z * right.X - left.X * right.Z, left.X * right.Y - left.Y * right.X)
        End Function
        ''' <summary>
        ''' Dot here and the shared Normalize below are Friend, so only code in this assembly can
        ''' call them. Managed DirectX's Vector3 offers both publicly.
        ''' </summary>
        Friend Shared Function Dot(ByVal left As Vector3, ByVal right As Vector3) As Single
            Return left.X * right.X + left.Y * right.Y + left.Z * right.Z
        End Function
        Public Function Length() As Single
            Return CSng(Math.Sqrt(X * X + Y * Y + Z * Z))
        End Function
        Public Sub Normalize()
            Dim L As Single = Length()
            If L <> 0 Then X /= L : Y /= L : Z /= L
        End Sub
        Friend Shared Function Normalize(ByVal source As Vector3) As Vector3
            source.Normalize()
            Return source
        End Function
    End Structure

    Public Structure Matrix
        Public M11, M12, M13, M14, M21, M22, M23, M24, M31, M32, M33, M34, M41, M42, M43, M44 As Single

        Public Shared ReadOnly Property Identity() As Matrix
            Get
                Dim M As New Matrix()
                M.M11 = 1 : M.M22 = 1 : M.M33 = 1 : M.M44 = 1
                Return M
            End Get
        End Property

        ''' <summary>Product left * right: left's transform first, then right's.</summary>
        Private Shared Function Multiply(ByVal left As Matrix, ByVal right As Matrix) As Matrix
            Dim A(,) As Single = left.ToArray(), B(,) As Single = right.ToArray()
            Dim C(3, 3) As Single
            For R As Integer = 0 To 3
                For K As Integer = 0 To 3
                    For N As Integer = 0 To 3
                        C(R, K) += A(R, N) * B(N, K)
                    Next
                Next
            Next
            Return FromArray(C)
        End Function
        ''' <summary>
        ''' Only this in-place form is public here. Managed DirectX also exposes the shared
        ''' Multiply(left, right) and the * operator for matrices, which this stub keeps private or
        ''' lacks.
        ''' </summary>
        Public Sub Multiply(ByVal source As Matrix)
            SetFrom(Multiply(Me, source).ToArray())
        End Sub

        Public Shared Function Translation(ByVal offsetX As Single, ByVal offsetY As Single, ByVal offsetZ As Single) As Matrix
            Dim M As Matrix = Identity
            M.M41 = offsetX : M.M42 = offsetY : M.M43 = offsetZ
            Return M
        End Function
        Public Shared Function Translation(ByVal v As Vector3) As Matrix
            Return Translation(v.X, v.Y, v.Z)
        End Function
        Public Shared Function Scaling(ByVal sx As Single, ByVal sy As Single, ByVal sz As Single) As Matrix
            Dim M As Matrix = Identity
            M.M11 = sx : M.M22 = sy : M.M33 = sz
            Return M
        End Function
        Public Shared Function Scaling(ByVal v As Vector3) As Matrix
            Return Scaling(v.X, v.Y, v.Z)
        End Function
        Public Shared Function RotationX(ByVal angle As Single) As Matrix
            Dim M As Matrix = Identity, C As Single = CSng(Math.Cos(angle)), S As Single = CSng(Math.Sin(angle))
            M.M22 = C : M.M23 = S : M.M32 = -S : M.M33 = C
            Return M
        End Function
        Public Shared Function RotationY(ByVal angle As Single) As Matrix
            Dim M As Matrix = Identity, C As Single = CSng(Math.Cos(angle)), S As Single = CSng(Math.Sin(angle))
            M.M11 = C : M.M13 = -S : M.M31 = S : M.M33 = C
            Return M
        End Function
        Public Shared Function RotationZ(ByVal angle As Single) As Matrix
            Dim M As Matrix = Identity, C As Single = CSng(Math.Cos(angle)), S As Single = CSng(Math.Sin(angle))
            M.M11 = C : M.M12 = S : M.M21 = -S : M.M22 = C
            Return M
        End Function
        Public Shared Function LookAtRH(ByVal cameraPosition As Vector3, ByVal cameraTarget As Vector3, ByVal cameraUpVector As Vector3) As Matrix
            Dim ZA As Vector3 = Vector3.Normalize(Vector3.Subtract(cameraPosition, cameraTarget))
            Dim XA As Vector3 = Vector3.Normalize(Vector3.Cross(cameraUpVector, ZA))
            Dim YA As Vector3 = Vector3.Cross(ZA, XA)
            Dim M As Matrix = Identity
            M.M11 = XA.X : M.M12 = YA.X : M.M13 = ZA.X
            M.M21 = XA.Y : M.M22 = YA.Y : M.M23 = ZA.Y
            M.M31 = XA.Z : M.M32 = YA.Z : M.M33 = ZA.Z
            M.M41 = -Vector3.Dot(XA, cameraPosition) : M.M42 = -Vector3.Dot(YA, cameraPosition) : M.M43 = -Vector3.Dot(ZA, cameraPosition)
            Return M
        End Function
        Public Shared Function PerspectiveFovRH(ByVal fieldOfViewY As Single, ByVal aspectRatio As Single, ByVal znearPlane As Single, ByVal zfarPlane As Single) As Matrix
            Dim YS As Single = CSng(1 / Math.Tan(fieldOfViewY / 2))
            Dim M As New Matrix()
            M.M11 = YS / aspectRatio : M.M22 = YS
            M.M33 = zfarPlane / (znearPlane - zfarPlane) : M.M34 = -1
            M.M43 = znearPlane * zfarPlane / (znearPlane - zfarPlane)
            Return M
        End Function

        Private Function ToArray() As Single(,)
            Return New Single(,) {{M11, M12, M13, M14}, {M21, M22, M23, M24}, {M31, M32, M33, M34}, {M41, M42, M43, M44}}
        End Function
        Private Shared Function FromArray(ByVal C(,) As Single) As Matrix
            Dim M As New Matrix()
            M.SetFrom(C)
            Return M
        End Function
        Private Sub SetFrom(ByVal C(,) As Single)
            M11 = C(0, 0) : M12 = C(0, 1) : M13 = C(0, 2) : M14 = C(0, 3)
            M21 = C(1, 0) : M22 = C(1, 1) : M23 = C(1, 2) : M24 = C(1, 3)
            M31 = C(2, 0) : M32 = C(2, 1) : M33 = C(2, 2) : M34 = C(2, 3)
            M41 = C(3, 0) : M42 = C(3, 1) : M43 = C(3, 2) : M44 = C(3, 3)
        End Sub
    End Structure

    Public Class DirectXException
        Inherits Exception
    End Class

End Namespace
