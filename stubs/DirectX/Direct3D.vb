' Stands in for Managed DirectX 9's Microsoft.DirectX.Direct3D assembly. No renderer is rebuilt: drawing
' calls show nothing and no texture or mesh file is read, but what the game reads back is kept (vertex
' buffers hold real arrays of their vertex type, render states, lights, transforms), and Present paces
' the loop to about 60 frames a second as a display's refresh would. Only the members the game calls.

Namespace Microsoft.DirectX.Direct3D

    Public Enum DeviceType
        Hardware = 1
    End Enum
    <Flags()> Public Enum CreateFlags
        SoftwareVertexProcessing = &H20
    End Enum
    Public Enum SwapEffect
        Discard = 1
    End Enum
    Public Enum DepthFormat
        D16 = 80
    End Enum
    <Flags()> Public Enum ClearFlags
        Target = 1
        ZBuffer = 2
    End Enum
    Public Enum Cull
        None = 1
    End Enum
    Public Enum Blend
        SourceAlpha = 5
        InvSourceAlpha = 6
    End Enum
    Public Enum PrimitiveType
        PointList = 1
        LineList = 2
        LineStrip = 3
        TriangleList = 4
        TriangleStrip = 5
        TriangleFan = 6
    End Enum
    <Flags()> Public Enum VertexFormats
        Position = 2
        Transformed = 4
        Normal = 16
        Diffuse = 64
        Texture1 = 256
    End Enum
    <Flags()> Public Enum Usage
        None = 0
        [WriteOnly] = 8
    End Enum
    Public Enum Pool
        Managed = 1
    End Enum
    <Flags()> Public Enum LockFlags
        None = 0
    End Enum
    Public Enum Format
        A8B8G8R8 = 32
    End Enum
    Public Enum Filter
        None = 1
        Linear = 3
    End Enum
    <Flags()> Public Enum MeshFlags
        Managed = &H220
    End Enum
    Public Enum LightType
        Point = 1
    End Enum

    Public Class PresentParameters
        Public DeviceWindow As Control
        Public Windowed As Boolean
        Public SwapEffect As SwapEffect
        Public EnableAutoDepthStencil As Boolean
        Public AutoDepthStencilFormat As DepthFormat
    End Class

    Public Class RenderStates
        Public CullMode As Cull
        Public ZBufferEnable, ZBufferWriteEnable, Lighting, PointScaleEnable, AlphaBlendEnable As Boolean
        Public Ambient As Color
        Public PointSizeMin, PointSizeMax, PointScaleB As Single
        Public SourceBlend, DestinationBlend As Blend
    End Class

    Public Class Transforms
        Public World As Matrix = Matrix.Identity
        Public View As Matrix = Matrix.Identity
        Public Projection As Matrix = Matrix.Identity
    End Class

    Public Class Light
        Public Type As LightType
        Public Direction, Position As Vector3
        Public Ambient, Diffuse, Specular As Color
        Public Attenuation0, Attenuation1, Attenuation2, Range, InnerConeAngle, OuterConeAngle As Single
        Public Enabled As Boolean
    End Class

    Public Class Lights
        Private ReadOnly Items As New Dictionary(Of Integer, Light)
        Default Public ReadOnly Property Item(ByVal index As Integer) As Light
            Get
                If Not Items.ContainsKey(index) Then Items(index) = New Light()
                Return Items(index)
            End Get
        End Property
    End Class

    Public Structure Material
        Public Ambient, Diffuse, Emissive As Color
    End Structure

    Public Class Device
        Implements IDisposable
        Public ReadOnly RenderState As New RenderStates()
        Public ReadOnly Transform As New Transforms()
        Public ReadOnly Lights As New Lights()
        Public Material As Material
        Public VertexFormat As VertexFormats
        Private ReadOnly Clock As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        Private NextFrame As Double
        ''' <summary>The display's refresh rate in Hz, which Present waits for.</summary>
        Public Shared RefreshRate As Double = 60

        ''' <summary>
        ''' The constructor ignores every argument and touches no adapter or window, so it cannot
        ''' fail here, unlike Direct3D, where creating a device throws when the adapter, window or
        ''' parameters are refused.
        ''' </summary>
        Public Sub New(ByVal adapter As Integer, ByVal deviceType As DeviceType, ByVal renderWindow As Control, ByVal behaviorFlags As CreateFlags, ByVal presentationParameters As PresentParameters)
        End Sub
        Public Sub Clear(ByVal flags As ClearFlags, ByVal color As Color, ByVal zdepth As Single, ByVal stencil As Integer)
        End Sub
        Public Sub BeginScene()
        End Sub
        Public Sub EndScene()
        End Sub
        Public Sub SetStreamSource(ByVal streamNumber As Integer, ByVal streamData As VertexBuffer, ByVal offsetInBytes As Integer)
        End Sub
        Public Sub SetTexture(ByVal stage As Integer, ByVal texture As Texture)
        End Sub
        ''' <summary>
        ''' No check is made that the call falls between BeginScene and EndScene, which Direct3D
        ''' requires of a draw call and rejects otherwise.
        ''' </summary>
        Public Sub DrawPrimitives(ByVal primitiveType As PrimitiveType, ByVal startVertex As Integer, ByVal primitiveCount As Integer)
        End Sub
        ''' <summary>Waits for the display's next refresh.</summary>
        Public Sub Present()
            ' Unlike Direct3D, which blocks on the display's vertical retrace, this sleeps until a
            ' schedule kept on the stopwatch. At 60 Hz a frame is 16.67 ms, so a call at 10 ms
            ' with NextFrame at 16.67 sleeps ceil(6.67) = 7 ms and moves NextFrame to 33.33. A
            ' call already past NextFrame waits for nothing and restarts the schedule one frame
            ' from now, as the first call does with NextFrame at 0. A late frame is therefore not
            ' made up by shorter ones.
            Dim FRAMEMS As Double = 1000.0 / RefreshRate
            Dim Now As Double = Clock.Elapsed.TotalMilliseconds
            If NextFrame > Now Then
                Threading.Thread.Sleep(CInt(Math.Ceiling(NextFrame - Now)))
                NextFrame += FRAMEMS
            Else
                NextFrame = Now + FRAMEMS
            End If
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class VertexBuffer
        Implements IDisposable
        Private ReadOnly Data As Array
        Public Sub New(ByVal typeVertexType As Type, ByVal numVerts As Integer, ByVal device As Device, ByVal usage As Usage, ByVal vertexFormat As VertexFormats, ByVal pool As Pool)
            Data = Array.CreateInstance(typeVertexType, numVerts)
        End Sub
        ''' <summary>The buffer's own array: what the caller writes into it stays.</summary>
        Public Function Lock(ByVal offsetToLock As Integer, ByVal flags As LockFlags) As Array
            ' offsetToLock and flags are ignored, so the whole array from vertex 0 comes back
            ' whatever offset is asked. Direct3D instead starts the lock at the given byte offset.
            Return Data
        End Function
        Public Sub Unlock()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Texture
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public NotInheritable Class TextureLoader
        Public Shared Function FromFile(ByVal device As Device, ByVal srcFile As String) As Texture
            Return New Texture()
        End Function
        Public Shared Function FromFile(ByVal device As Device, ByVal srcFile As String, ByVal width As Integer, ByVal height As Integer, ByVal mipLevels As Integer, ByVal usage As Usage, ByVal format As Format, ByVal pool As Pool, ByVal filter As Filter, ByVal mipFilter As Filter, ByVal colorKey As Integer) As Texture
            Return New Texture()
        End Function
    End Class

    Public Structure ExtendedMaterial
        Public Material3D As Material
        Public TextureFilename As String
    End Structure

    ''' <summary>A mesh of one subset with a plain white material; no file is read.</summary>
    Public Class Mesh
        Implements IDisposable
        Public Shared Function FromFile(ByVal filename As String, ByVal options As MeshFlags, ByVal device As Device, ByRef materials() As ExtendedMaterial) As Mesh
            Dim M As New ExtendedMaterial()
            M.Material3D.Diffuse = Color.White
            materials = New ExtendedMaterial() {M}
            Return New Mesh()
        End Function
        Public Shared Function Sphere(ByVal device As Device, ByVal radius As Single, ByVal slices As Integer, ByVal stacks As Integer) As Mesh
            Return New Mesh()
        End Function
        Public Shared Function Cylinder(ByVal device As Device, ByVal radius1 As Single, ByVal radius2 As Single, ByVal length As Single, ByVal slices As Integer, ByVal stacks As Integer) As Mesh
            Return New Mesh()
        End Function
        Public Sub DrawSubset(ByVal attributeID As Integer)
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public NotInheritable Class CustomVertex
        <StructLayout(LayoutKind.Sequential)> Public Structure PositionNormalTextured
            Public X, Y, Z, Nx, Ny, Nz, Tu, Tv As Single
            Public Const Format As VertexFormats = VertexFormats.Position Or VertexFormats.Normal Or VertexFormats.Texture1
            Public Sub New(ByVal xvalue As Single, ByVal yvalue As Single, ByVal zvalue As Single, ByVal nxvalue As Single, ByVal nyvalue As Single, ByVal nzvalue As Single, ByVal u As Single, ByVal v As Single)
                X = xvalue : Y = yvalue : Z = zvalue : Nx = nxvalue : Ny = nyvalue : Nz = nzvalue : Tu = u : Tv = v
            End Sub
            Public Property Position() As Vector3
                Get
                    Return New Vector3(X, Y, Z)
                End Get
                Set(ByVal value As Vector3)
                    X = value.X : Y = value.Y : Z = value.Z
                End Set
            End Property
            Public Property Normal() As Vector3
                Get
                    Return New Vector3(Nx, Ny, Nz)
                End Get
                Set(ByVal value As Vector3)
                    Nx = value.X : Ny = value.Y : Nz = value.Z
                End Set
            End Property
        End Structure
        <StructLayout(LayoutKind.Sequential)> Public Structure PositionColored
            Public X, Y, Z As Single
            Public Color As Integer
            Public Const Format As VertexFormats = VertexFormats.Position Or VertexFormats.Diffuse
            Public Sub New(ByVal xvalue As Single, ByVal yvalue As Single, ByVal zvalue As Single, ByVal c As Integer)
                X = xvalue : Y = yvalue : Z = zvalue : Color = c
            End Sub
        End Structure
        <StructLayout(LayoutKind.Sequential)> Public Structure PositionColoredTextured
            Public X, Y, Z As Single
            Public Color As Integer
            Public Tu, Tv As Single
            Public Const Format As VertexFormats = VertexFormats.Position Or VertexFormats.Diffuse Or VertexFormats.Texture1
            Public Sub New(ByVal xvalue As Single, ByVal yvalue As Single, ByVal zvalue As Single, ByVal c As Integer, ByVal u As Single, ByVal v As Single)
                X = xvalue : Y = yvalue : Z = zvalue : Color = c : Tu = u : Tv = v
            End Sub
        End Structure
        <StructLayout(LayoutKind.Sequential)> Public Structure TransformedColoredTextured
            Public X, Y, Z, Rhw As Single
            Public Color As Integer
            Public Tu, Tv As Single
            Public Const Format As VertexFormats = VertexFormats.Transformed Or VertexFormats.Diffuse Or VertexFormats.Texture1
            Public Sub New(ByVal xvalue As Single, ByVal yvalue As Single, ByVal zvalue As Single, ByVal rhwvalue As Single, ByVal c As Integer, ByVal u As Single, ByVal v As Single)
                X = xvalue : Y = yvalue : Z = zvalue : Rhw = rhwvalue : Color = c : Tu = u : Tv = v
            End Sub
        End Structure
    End Class

End Namespace
