' Holds geometry and arithmetic helpers for Direct3D drawing, plus a routine that counts level
' objects into buckets 1000 units wide along X. GetPrimitiveCount turns a vertex count into a
' primitive count. NormalizeTriangles calls GetNormal to give each triangle in a list a flat face
' normal. Fmd is a floored remainder that the four step functions below build their repeating
' values on. PopulateKUs adds to the counters already in KU and then passes KU to Q.PopulateKUs,
' so calling it twice without resetting KU doubles every count.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports Microsoft.DirectX.Direct3DX
Imports Microsoft.DirectX.DirectSound
Imports Microsoft.DirectX.AudioVideoPlayback
Namespace Project3
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Euclidean length of V2 minus V1, so argument order does not matter; (0,0,0) and (3,4,0) give
    ''' 5.
    ''' </summary>
    Public Function GetDistance(ByVal V1 As Vector3, ByVal V2 As Vector3) As Single
        Return Vector3.Subtract(V2, V1).Length()
    End Function

    ''' <summary>
    ''' Integer division drops leftover vertices: 7 vertices give 2 for TriangleList and 3 for
    ''' LineList. A primitive type not listed here leaves the function at its default of 0.
    ''' </summary>
    Private Function GetPrimitiveCount(ByVal PrT As PrimitiveType, ByVal VertexNum As Int32) As Int32
        Select Case PrT
            Case PrimitiveType.LineList
                GetPrimitiveCount = VertexNum \ 2
            Case PrimitiveType.LineStrip
                GetPrimitiveCount = VertexNum - 1
            Case PrimitiveType.PointList
                GetPrimitiveCount = VertexNum
            Case PrimitiveType.TriangleFan
                GetPrimitiveCount = VertexNum - 2
            Case PrimitiveType.TriangleList
                GetPrimitiveCount = VertexNum \ 3
            Case PrimitiveType.TriangleStrip
                GetPrimitiveCount = VertexNum - 2
        End Select
    End Function

    ''' <summary>
    ''' The array is changed in place. Every vertex of a triangle gets the same normal, so shading
    ''' is flat rather than smoothed. The loop visits the last index of each group (2, 5, 8, …), so
    ''' one or two trailing vertices that do not make a full triangle keep their old normals.
    ''' </summary>
    Private Sub NormalizeTriangles(ByRef vs() As CustomVertex.PositionNormalTextured, ByVal PrT As PrimitiveType)
        If PrT <> PrimitiveType.TriangleList Then Exit Sub 'Dont do this for other types
        Dim i As Int32
        For i = 2 To vs.GetUpperBound(0) Step 3
            Dim Normal As Vector3 = GetNormal(vs(i - 2).Position, vs(i - 1).Position, vs(i).Position)
            ' Normalizing is needed because the raw cross product from GetNormal is as long as
            ' twice the triangle's area, which would scale lighting.
            Normal.Normalize()
            vs(i - 2).Normal = Normal
            vs(i - 1).Normal = Normal
            vs(i).Normal = Normal
        Next
    End Sub

    ''' <summary>
    ''' Not normalized. The direction follows vertex order through (B−A)×(C−A), so swapping two
    ''' vertices flips the normal: A=(0,0,0), B=(1,0,0), C=(0,1,0) gives (0,0,1).
    ''' </summary>
    Private Function GetNormal(ByVal A As Vector3, ByVal B As Vector3, ByVal C As Vector3) As Vector3
        Dim U As Vector3 = Vector3.Subtract(B, A)
        Dim V As Vector3 = Vector3.Subtract(C, A)
        Return Vector3.Cross(U, V)
    End Function

    ''' <summary>
    ''' IEEERemainder computes Nume − Denom·round(Nume/Denom), which can be negative; adding Denom
    ''' brings it into [0, Denom) for positive Denom. Fmd(5,3): 5/3≈1.67 rounds to 2, 5−6=−1,
    ''' −1+3=2. Fmd(−1,2): −0.5 rounds to even 0, remainder −1, result 1.
    ''' </summary>
    Private Function Fmd(ByVal Nume As Single, ByVal Denom As Single) As Single
        Dim Frem As Double = System.Math.IEEERemainder(Nume, Denom)
        If Frem < 0 Then Frem = Denom + Frem
        Fmd = CSng(Frem)
    End Function

    ''' <summary>
    ''' Square wave with period 2: +1 on the first unit of each period and −1 on the second. N=2.5
    ''' gives Y=0.5 and returns 1; N=3.5 gives Y=1.5 and returns −1.
    ''' </summary>
    Private Function TrglDif(ByVal N As Single) As Single
        Dim Y As Single = Fmd(N, 2)
        If Y >= 0 AndAlso Y < 1 Then
            TrglDif = 1
        Else
            TrglDif = -1
        End If
    End Function

    ''' <summary>
    ''' Period 4 with the pattern 2, 0, −2, 0 over each unit, so one full period sums to zero.
    ''' N=6.5: 6.5/4=1.625 rounds to 2, 6.5−8=−1.5, +4 gives 2.5, which returns −2.
    ''' </summary>
    Private Function HxgnDif(ByVal N As Single) As Single
        Dim Y As Single = Fmd(N, 4)
        If Y >= 0 AndAlso Y < 1 Then
            Return 2
        ElseIf Y >= 1 AndAlso Y < 2 Then
            Return 0
        ElseIf Y >= 2 AndAlso Y < 3 Then
            Return -2
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Period 3 with the pattern 0, 2, −2. N=4.2: 4.2/3=1.4 rounds to 1, so Y=1.2, which returns 2.
    ''' </summary>
    Private Function TrpzDif(ByVal N As Single) As Single
        Dim Y As Single = Fmd(N, 3)
        If Y >= 0 AndAlso Y < 1 Then
            Return 0
        ElseIf Y >= 1 AndAlso Y < 2 Then
            Return 2
        Else
            Return -2
        End If
    End Function

    ''' <summary>
    ''' Period 3: 2 on the first unit and −1 on the next two, so one period sums to zero. N=7 gives
    ''' Z=1 exactly, which falls in the Else and returns −1.
    ''' </summary>
    Private Function SclnDif(ByVal N As Single) As Single
        Dim Z As Single = Fmd(N, 3)
        If Z >= 0 AndAlso Z < 1 Then
            SclnDif = 2
        Else
            SclnDif = -1
        End If
    End Function

    ''' <summary>
    ''' Each object lands in exactly one bucket, chosen only by its X, so an object that spans a
    ''' 1000-unit boundary is counted only where its X lies. Objects past the last bucket are
    ''' written to the debug output and left uncounted.
    ''' </summary>
    Public Sub PopulateKUs()
        Dim KUFork As Integer
        For Each Platform In Q.Platforms
            ' CInt rounds to the nearest integer, with halves going to even, before the integer
            ' division truncates. X=2499.6 becomes 2500, which is bucket 2; X=999.5 becomes 1000,
            ' which is bucket 1.
            KUFork = CInt(Platform.X) \ 1000
            If KUFork >= KUSize Then
                Debug.WriteLine("Platform " & Platform.ToString & " cannot fit in KUSize of " & KUSize.ToString)
            Else
                KU(KUFork).PlatformCount += 1
            End If
        Next
        For Each Wall In Q.Walls 'Number of walls = Walls.length, loop handles that
            KUFork = CInt(Wall.X) \ 1000 'KUFork tells me what KilounitArea# to increment
            If KUFork >= KUSize Then 'But we need some way to not segfault
                Debug.WriteLine("Wall " & Wall.ToString & " cannot fit in KUSize of " & KUSize.ToString)
            Else
                KU(KUFork).WallCount += 1
            End If
        Next
        For Each Lava In Q.Lavas
            KUFork = CInt(Lava.X) \ 1000
            If KUFork >= KUSize Then
                Debug.WriteLine("Lava " & Lava.ToString & " cannot fit in KUSize of " & KUSize.ToString)
            Else
                KU(KUFork).LavaCount += 1
            End If
        Next
        For Each Jumpboard In Q.Jumpboards
            ' Jumpboards are bucketed by the X of their Loc instead of an X of their own.
            KUFork = CInt(Jumpboard.Loc.X) \ 1000
            If KUFork >= KUSize Then
                Debug.WriteLine("Jumpboard " & Jumpboard.Loc.ToString & " cannot fit in KUSize of " & KUSize.ToString)
            Else
                KU(KUFork).JumpCount += 1
            End If
        Next
        For Each Ice In Q.Ices
            KUFork = CInt(Ice.X) \ 1000
            If KUFork >= KUSize Then
                Debug.WriteLine("Ice " & Ice.ToString & " cannot fit in KUSize of " & KUSize.ToString)
            Else
                KU(KUFork).IceCount += 1
            End If
        Next
        For Each Backdrop In Q.Backdrops
            KUFork = CInt(Backdrop.X) \ 1000
            If KUFork >= KUSize Then
                Debug.WriteLine("Backdrop " & Backdrop.ToString & " cannot fit in KUSize of " & KUSize.ToString)
            Else
                KU(KUFork).BackdropCount += 1
            End If
        Next
        For Each TrapPlatform In Q.TrapPlatforms
            ' Trapezoid platforms and sloped walls use the X of their rectangle R, which is its
            ' left edge.
            Dim R As RectangleF = TrapPlatform.R
            KUFork = CInt(R.X) \ 1000
            If KUFork >= KUSize Then
                Debug.WriteLine("Trapezoid Platform " & TrapPlatform.ToString & " cannot fit in KUSize of " & KUSize.ToString)
            Else
                KU(KUFork).TrapPlatformCount += 1
            End If
        Next
        For Each Slopedwall In Q.Slopedwalls
            Dim R As RectangleF = Slopedwall.R
            KUFork = CInt(R.X) \ 1000
            If KUFork >= KUSize Then
                Debug.WriteLine("Sloped Wall " & Slopedwall.ToString & " cannot fit in KUSize of " & KUSize.ToString)
            Else
                KU(KUFork).SlopedwallCount += 1
            End If
        Next
        ' Verticals are tallied under ColumnCount.
        For Each Column In Q.Verticals
            KUFork = CInt(Column.X) \ 1000
            If KUFork >= KUSize Then
                Debug.WriteLine("Column " & Column.ToString & " cannot fit in KUSize of " & KUSize.ToString)
            Else
                KU(KUFork).ColumnCount += 1
            End If
        Next
        ' The loop reuses the name Backdrop, but these are bulbs and go to BulbCount.
        For Each Backdrop In Q.Bulbs
            KUFork = CInt(Backdrop.X) \ 1000
            If KUFork >= KUSize Then
                Debug.WriteLine("Bulb " & Backdrop.ToString & " cannot fit in KUSize of " & KUSize.ToString)
            Else
                KU(KUFork).BulbCount += 1
            End If
        Next
        For Each Wall In Q.Extrawalls
            KUFork = CInt(Wall.X) \ 1000
            If KUFork >= KUSize Then
                Debug.WriteLine("Extra wall " & Wall.ToString & " cannot fit in KUSize of " & KUSize.ToString)
            Else
                KU(KUFork).ExtrawallCount += 1
            End If
        Next
        For Each Wall In Q.Crates
            KUFork = CInt(Wall.X) \ 1000
            If KUFork >= KUSize Then
                Debug.WriteLine("Crate " & Wall.ToString & " cannot fit in KUSize of " & KUSize.ToString)
            Else
                KU(KUFork).CrateCount += 1
            End If
        Next
        For Each Wall In Q.Backcrates
            KUFork = CInt(Wall.X) \ 1000
            If KUFork >= KUSize Then
                Debug.WriteLine("Backcrate " & Wall.ToString & " cannot fit in KUSize of " & KUSize.ToString)
            Else
                KU(KUFork).BackcrateCount += 1
            End If
        Next
        For Each Ladder In Q.Ladders
            KUFork = CInt(Ladder.X) \ 1000
            If KUFork >= KUSize Then
                Debug.WriteLine("Ladder " & Ladder.ToString & " cannot fit in KUSize of " & KUSize.ToString)
            Else
                KU(KUFork).LadderCount += 1
            End If
        Next
        ' Ropes reuse the Ladder variable name but go to their own RopeCount.
        For Each Ladder In Q.Ropes
            KUFork = CInt(Ladder.X) \ 1000
            If KUFork >= KUSize Then
                Debug.WriteLine("Rope " & Ladder.ToString & " cannot fit in KUSize of " & KUSize.ToString)
            Else
                KU(KUFork).RopeCount += 1
            End If
        Next
        For Each Wall In Q.Groundwalls
            KUFork = CInt(Wall.X) \ 1000
            If KUFork >= KUSize Then
                Debug.WriteLine("Ground " & Wall.ToString & " cannot fit in KUSize of " & KUSize.ToString)
            Else
                KU(KUFork).GroundCount += 1
            End If
        Next
        For Each Backdrop In Q.ForeFences
            KUFork = CInt(Backdrop.X) \ 1000
            If KUFork >= KUSize Then
                Debug.WriteLine("forefence " & Backdrop.ToString & " cannot fit in KUSize of " & KUSize.ToString)
            Else
                KU(KUFork).ForeFenceCount += 1
            End If
        Next
        For Each Backdrop In Q.AftFences
            KUFork = CInt(Backdrop.X) \ 1000
            If KUFork >= KUSize Then
                Debug.WriteLine("aftfence " & Backdrop.ToString & " cannot fit in KUSize of " & KUSize.ToString)
            Else
                KU(KUFork).AftFenceCount += 1
            End If
        Next
        For Each Backdrop In Q.FieldFences
            KUFork = CInt(Backdrop.X) \ 1000
            If KUFork >= KUSize Then
                Debug.WriteLine("fieldfence " & Backdrop.ToString & " cannot fit in KUSize of " & KUSize.ToString)
            Else
                KU(KUFork).FieldFenceCount += 1
            End If
        Next
        For Each Backdrop In Q.EyeBeams
            KUFork = CInt(Backdrop.X) \ 1000
            If KUFork >= KUSize Then
                Debug.WriteLine("eyebeam " & Backdrop.ToString & " cannot fit in KUSize of " & KUSize.ToString)
            Else
                KU(KUFork).EyeBeamCount += 1
            End If
        Next
        For Each Backdrop In Q.CrossStays
            KUFork = CInt(Backdrop.X) \ 1000
            If KUFork >= KUSize Then
                Debug.WriteLine("cross stay " & Backdrop.ToString & " cannot fit in KUSize of " & KUSize.ToString)
            Else
                KU(KUFork).CrossStayCount += 1
            End If
        Next
        ' KU is passed on only after every collection above has been tallied, so Q.PopulateKUs
        ' receives complete counts.
        Q.PopulateKUs(KU)
    End Sub

End Class
End Namespace
