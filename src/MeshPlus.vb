' Wraps a Direct3D mesh with per-subset materials, textures and a world matrix. The file
' constructors load the mesh and its ExtendedMaterial list, copy each material with ambient set to
' diffuse, and load any named texture; the primitive constructor builds a cylinder or sphere with
' one default material slot. Both draw methods walk subsets 0 through SubsetsEx, and
' DrawAllSubsetsXF first installs RSTMatrix as the world transform. Dispose frees the textures,
' then the mesh.
Option Explicit On
Option Strict On
Imports Microsoft.DirectX.Direct3D
Imports Microsoft.DirectX
Namespace Project3
    Public Class MeshPlus
        Implements IDisposable
        Public MasterMesh As Mesh
        Public MMMtrls() As Material
        Public MMTxtrs() As Texture
        ''' <summary>
        ''' Highest subset index, not a count: three materials give 2. The primitive constructor
        ''' never assigns it, so it stays 0 there and drawing covers exactly one subset.
        ''' </summary>
        Public ReadOnly SubsetsEx As Integer
        Private Const Pi As Single = 3.1415927!
        Private Const PiHalf As Single = 1.5707964!
        ''' <summary>
        ''' World transform read by DrawAllSubsetsXF; the first constructor leaves it at the
        ''' structure's default, so assign it before drawing through that method.
        ''' </summary>
        Public RSTMatrix As Matrix
        Public Sub New(ByVal Filename As String, ByVal Options As MeshFlags, ByVal D As Device)
            Dim M() As ExtendedMaterial
            MasterMesh = Mesh.FromFile(Filename, Options, D, M)
            SubsetsEx = M.GetUpperBound(0)
            ReDim MMMtrls(SubsetsEx)
            ReDim MMTxtrs(SubsetsEx)
            For I As Integer = 0 To SubsetsEx
                MMMtrls(I) = M(I).Material3D
                ' Copying diffuse into ambient makes each subset reflect scene ambient light in
                ' its own diffuse color instead of the file's ambient value.
                MMMtrls(I).Ambient = MMMtrls(I).Diffuse
                ' Untextured subsets keep a Nothing slot; the name is passed unchanged, so a
                ' relative texture name resolves against the current directory, not the mesh
                ' file's folder.
                If M(I).TextureFilename IsNot Nothing Then
                    MMTxtrs(I) = TextureLoader.FromFile(D, M(I).TextureFilename)
                End If
            Next
        End Sub
        Public Sub New(ByVal Filename As String, ByVal Options As MeshFlags, ByVal D As Device, ByVal Mx As Matrix)
            Dim M() As ExtendedMaterial
            MasterMesh = Mesh.FromFile(Filename, Options, D, M)
            SubsetsEx = M.GetUpperBound(0)
            ReDim MMMtrls(SubsetsEx)
            ReDim MMTxtrs(SubsetsEx)
            For I As Integer = 0 To SubsetsEx
                MMMtrls(I) = M(I).Material3D
                MMMtrls(I).Ambient = MMMtrls(I).Diffuse
                If M(I).TextureFilename IsNot Nothing Then
                    MMTxtrs(I) = TextureLoader.FromFile(D, M(I).TextureFilename)
                End If
            Next
            RSTMatrix = Mx
        End Sub
        Public Sub New(ByVal Filename As String, ByVal Options As MeshFlags, ByVal D As Device, ByVal RotateYZ As Single, ByVal RotateXY As Single, ByVal RotateXZ As Single,
                       ByVal SX As Single, ByVal SY As Single, ByVal SZ As Single, ByVal X As Single, ByVal Y As Single, ByVal Z As Single)
            Dim M() As ExtendedMaterial
            MasterMesh = Mesh.FromFile(Filename, Options, D, M)
            SubsetsEx = M.GetUpperBound(0)
            ReDim MMMtrls(SubsetsEx)
            ReDim MMTxtrs(SubsetsEx)
            For I As Integer = 0 To SubsetsEx
                MMMtrls(I) = M(I).Material3D
                MMMtrls(I).Ambient = MMMtrls(I).Diffuse
                If M(I).TextureFilename IsNot Nothing Then
                    MMTxtrs(I) = TextureLoader.FromFile(D, M(I).TextureFilename)
                End If
            Next
            ' Multiply post-multiplies, giving RotX*RotZ*RotY*Scale*Translate; with Direct3D row
            ' vectors a vertex is rotated about X, then Z, then Y, scaled along world axes, then
            ' moved. With no rotation, scale (2,1,1) and translation (5,0,0), vertex (1,0,0)
            ' becomes (2,0,0), then (7,0,0).
            RSTMatrix = Matrix.RotationX(RotateYZ)
            RSTMatrix.Multiply(Matrix.RotationZ(RotateXY))
            RSTMatrix.Multiply(Matrix.RotationY(RotateXZ))
            RSTMatrix.Multiply(Matrix.Scaling(SX, SY, SZ))
            RSTMatrix.Multiply(Matrix.Translation(X, Y, Z))
        End Sub
        Public Sub New(ByVal Filename As String, ByVal Options As MeshFlags, ByVal D As Device, ByVal RotateYZ As Single, ByVal RotateXY As Single, ByVal RotateXZ As Single,
                       ByVal S As Vector3, ByVal P As Vector3)
            Dim M() As ExtendedMaterial
            MasterMesh = Mesh.FromFile(Filename, Options, D, M)
            SubsetsEx = M.GetUpperBound(0)
            ReDim MMMtrls(SubsetsEx)
            ReDim MMTxtrs(SubsetsEx)
            For I As Integer = 0 To SubsetsEx
                MMMtrls(I) = M(I).Material3D
                MMMtrls(I).Ambient = MMMtrls(I).Diffuse
                If M(I).TextureFilename IsNot Nothing Then
                    MMTxtrs(I) = TextureLoader.FromFile(D, M(I).TextureFilename)
                End If
            Next
            RSTMatrix = Matrix.RotationX(RotateYZ)
            RSTMatrix.Multiply(Matrix.RotationZ(RotateXY))
            RSTMatrix.Multiply(Matrix.RotationY(RotateXZ))
            RSTMatrix.Multiply(Matrix.Scaling(S))
            RSTMatrix.Multiply(Matrix.Translation(P))
        End Sub
        Public Sub New(ByVal MeshType As MeshTypes, ByVal Options As MeshFlags, ByVal D As Device, ByVal RotateYZ As Single, ByVal RotateXY As Single, ByVal RotateXZ As Single,
                       ByVal S As Vector3, ByVal P As Vector3)
            ' Cylinder: radius 1 at one end and 0.5 at the other, length 1, 6 slices, 4 stacks;
            ' the sphere has radius 1 with 4 slices and 4 stacks.
            If MeshType = MeshTypes.Cylinder Then MasterMesh = Mesh.Cylinder(D, 1.0!, 0.5!, 1.0!, 6, 4)
            If MeshType = MeshTypes.Sphere Then MasterMesh = Mesh.Sphere(D, 1.0!, 4, 4)
            ' One slot each, matching SubsetsEx being 0: a default Material and a Nothing texture,
            ' so the single subset draws untextured.
            ReDim MMMtrls(0)
            ReDim MMTxtrs(0)
            Dim M() As ExtendedMaterial
            RSTMatrix = Matrix.RotationX(RotateYZ)
            RSTMatrix.Multiply(Matrix.RotationZ(RotateXY))
            RSTMatrix.Multiply(Matrix.RotationY(RotateXZ))
            RSTMatrix.Multiply(Matrix.Scaling(S))
            RSTMatrix.Multiply(Matrix.Translation(P))
        End Sub
        ''' <summary>
        ''' Leaves the world transform as the caller set it; binding Nothing for untextured subsets
        ''' keeps the previous subset's texture off them.
        ''' </summary>
        Public Sub DrawAllSubsets(ByVal D As Device)
            For I As Integer = 0 To SubsetsEx
                D.Material = MMMtrls(I)
                If MMTxtrs(I) Is Nothing Then
                    D.SetTexture(0, Nothing)
                Else
                    D.SetTexture(0, MMTxtrs(I))
                End If
                MasterMesh.DrawSubset(I)
            Next
        End Sub
        ''' <summary>
        ''' With DrawTxs False the texture stage is untouched, so whatever texture the caller bound
        ''' covers every subset; with UseMtrl False the device keeps the caller's material for the
        ''' whole mesh.
        ''' </summary>
        Public Sub DrawAllSubsetsXF(ByVal D As Device, ByVal DrawTxs As Boolean, ByVal UseMtrl As Boolean)
            D.Transform.World = Me.RSTMatrix
            If DrawTxs = True Then
                For I As Integer = 0 To SubsetsEx
                    If UseMtrl = True Then D.Material = MMMtrls(I)
                    If MMTxtrs(I) Is Nothing Then
                        D.SetTexture(0, Nothing)
                    Else
                        D.SetTexture(0, MMTxtrs(I))
                    End If
                    MasterMesh.DrawSubset(I)
                Next
            Else
                For I As Integer = 0 To SubsetsEx
                    If UseMtrl = True Then D.Material = MMMtrls(I)
                    MasterMesh.DrawSubset(I)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Materials are structures, so only the texture slots and the mesh need releasing.
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            For I As Integer = 0 To SubsetsEx
                If MMTxtrs(I) IsNot Nothing Then MMTxtrs(I).Dispose()
            Next
            MasterMesh.Dispose()
        End Sub
    End Class
End Namespace
