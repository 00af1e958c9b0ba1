' Draws single level pieces inside one unit cell: eight two-triangle corner shapes, two
' half-height MakeWürfel blocks, a MakeZylinder shape and a MakeKugel shape. Every Draw method
' follows the same sequence on vertex buffer slot 2. It builds vertices in a local array, creates
' the slot, uploads the array, calls DreheVertexBuffer for axis indices 0, 1 and 2 around the cell
' centre, sets texture T, renders and frees the slot. All of them share slot 2, so one Draw call
' must finish before the next begins. The constructor seeds the random generator and calls
' InitFont.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Partial Public Class cMKMULTI
    ''' <summary>
    ''' The upper bound is 63, so there are 64 slots, 0 to 63.
    ''' </summary>
    Dim TexturBuffer(63) As Texture
    Dim TexturMaterial(1) As Material
    ''' <summary>
    ''' There are three slots, 0 to 2. Every Draw method here passes index 2 to the buffer helpers
    ''' and frees it before returning.
    ''' </summary>
    Dim VertexBuffer(2) As VertexBuffer
    Dim VertexBufferMulti(0) As VertexBuffer
    Dim LightBuffer(2) As Light
    ''' <summary>
    ''' These arrays have 41 entries each, 0 to 40, and are paired with YFontHohl by index.
    ''' </summary>
    Dim XFontHohl(40) As Integer
    Dim YFontHohl(40) As Integer
    ''' <summary>
    ''' This and the next four arrays each have a single element, index 0.
    ''' </summary>
    Dim TexturAnimationBuffer(0) As Integer
    Dim TexturAnimationPause(0) As Integer
    Dim TexturAnimationStart(0) As Integer
    Dim TexturAnimationEnde(0) As Integer
    Dim TexturAnimationZaehler(0) As Integer
    ''' <summary>
    ''' There are 32 slots, 0 to 31.
    ''' </summary>
    Dim SimpleMeshBuffer(31) As cMKSIMPLEMESH
    
    ''' <summary>
    ''' Builds two triangles inside the cell from (X,Y,Z) to (X+1,Y+1,Z+1). All three vertices of a
    ''' triangle share one direction triple, (1,0,0) for the first and (0,0,-1) for the second. The
    ''' last two values, 0 or 1, pick corners of the texture square. The pivot is the cell centre,
    ''' so the shape stays inside its cell whatever XR, YR and ZR are.
    ''' </summary>
    Sub DrawLOECK(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
        ' A VB bound is the upper index, so this array has seven elements, but only 0 to 5 are
        ' filled and six are passed on.
        Dim RenderVertex(6) As D3DVERTEX

        CreateD3DVertex(X, Y, Z, 1, 0, 0, 0, 1, RenderVertex(0))
        CreateD3DVertex(X + 1, Y + 1, Z, 1, 0, 0, 0, 0, RenderVertex(1))
        CreateD3DVertex(X, Y, Z + 1, 1, 0, 0, 1, 1, RenderVertex(2))

        CreateD3DVertex(X, Y, Z + 1, 0, 0, -1, 0, 1, RenderVertex(3))
        CreateD3DVertex(X + 1, Y, Z + 1, 0, 0, -1, 1, 1, RenderVertex(4))
        CreateD3DVertex(X + 1, Y + 1, Z, 0, 0, -1, 1, 0, RenderVertex(5))

        ' The slot is created for 6 vertices and the array is uploaded before rotating.
        ' RenderPolygon then draws 2 primitives from index 0, which covers all 6 vertices at three
        ' per triangle.
        ErstelleVertexBuffer(2, 6)
        ÜbergabeDrawPrimitive(RenderVertex, 0, 6, 2)


        ' The calls run in axis order 0, 1, 2 with XR, YR, ZR. Turns about different axes do not
        ' commute, so reordering them changes where combined angles leave the shape.
        DreheVertexBuffer(0, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), XR, 6, 2)
        DreheVertexBuffer(1, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), YR, 6, 2)
        DreheVertexBuffer(2, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), ZR, 6, 2)

        ' CByte rounds T and throws OverflowException when T lies outside 0 to 255. That happens
        ' before any texture is set, and slot 2 is then not freed.
        SetzeTextur(CByte(T))
        RenderPolygon(2, 0, 2)
        ' Freeing slot 2 lets the next Draw call create it afresh.
        FreigabeVertexBuffer(2)
    End Sub

    ''' <summary>
    ''' Follows the same pipeline as DrawLOECK. The first triangle, with direction (0,0,-1), runs
    ''' from the bottom edge at Z up to the far top corner (X+1,Y+1,Z+1). The second, with direction
    ''' (1,0,0), shares (X,Y,Z) and that corner.
    ''' </summary>
    Sub DrawLUECK(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
        Dim RenderVertex(6) As D3DVERTEX

        CreateD3DVertex(X, Y, Z, 0, 0, -1, 0, 1, RenderVertex(0))
        CreateD3DVertex(X + 1, Y, Z, 0, 0, -1, 1, 1, RenderVertex(1))
        CreateD3DVertex(X + 1, Y + 1, Z + 1, 0, 0, -1, 1, 0, RenderVertex(2))

        CreateD3DVertex(X, Y, Z, 1, 0, 0, 0, 1, RenderVertex(3))
        CreateD3DVertex(X, Y, Z + 1, 1, 0, 0, 1, 1, RenderVertex(4))
        CreateD3DVertex(X + 1, Y + 1, Z + 1, 1, 0, 0, 1, 0, RenderVertex(5))

        ErstelleVertexBuffer(2, 6)
        ÜbergabeDrawPrimitive(RenderVertex, 0, 6, 2)


        DreheVertexBuffer(0, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), XR, 6, 2)
        DreheVertexBuffer(1, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), YR, 6, 2)
        DreheVertexBuffer(2, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), ZR, 6, 2)

        SetzeTextur(CByte(T))
        RenderPolygon(2, 0, 2)
        FreigabeVertexBuffer(2)
    End Sub

    ''' <summary>
    ''' Follows the same pipeline as DrawLOECK. The two triangles share the corners (X+1,Y,Z+1) and
    ''' (X,Y+1,Z), with directions (0,0,-1) and then (-1,0,0).
    ''' </summary>
    Sub DrawROECK(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
        Dim RenderVertex(6) As D3DVERTEX

        CreateD3DVertex(X, Y, Z + 1, 0, 0, -1, 0, 1, RenderVertex(0))
        CreateD3DVertex(X, Y + 1, Z, 0, 0, -1, 0, 0, RenderVertex(1))
        CreateD3DVertex(X + 1, Y, Z + 1, 0, 0, -1, 1, 1, RenderVertex(2))

        CreateD3DVertex(X + 1, Y, Z + 1, -1, 0, 0, 1, 1, RenderVertex(3))
        CreateD3DVertex(X + 1, Y, Z, -1, 0, 0, 0, 1, RenderVertex(4))
        CreateD3DVertex(X, Y + 1, Z, -1, 0, 0, 0, 0, RenderVertex(5))

        ErstelleVertexBuffer(2, 6)
        ÜbergabeDrawPrimitive(RenderVertex, 0, 6, 2)


        DreheVertexBuffer(0, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), XR, 6, 2)
        DreheVertexBuffer(1, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), YR, 6, 2)
        DreheVertexBuffer(2, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), ZR, 6, 2)

        SetzeTextur(CByte(T))
        RenderPolygon(2, 0, 2)
        FreigabeVertexBuffer(2)
    End Sub

    ''' <summary>
    ''' Follows the same pipeline as DrawLOECK. The triangles share (X+1,Y,Z) and (X,Y+1,Z+1), with
    ''' directions (0,0,1) and then (-1,0,0).
    ''' </summary>
    Sub DrawRUECK(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
        Dim RenderVertex(6) As D3DVERTEX

        CreateD3DVertex(X, Y, Z, 0, 0, 1, 0, 1, RenderVertex(0))
        CreateD3DVertex(X + 1, Y, Z, 0, 0, 1, 1, 1, RenderVertex(1))
        CreateD3DVertex(X, Y + 1, Z + 1, 0, 0, 1, 0, 0, RenderVertex(2))

        CreateD3DVertex(X + 1, Y, Z + 1, -1, 0, 0, 1, 1, RenderVertex(3))
        CreateD3DVertex(X + 1, Y, Z, -1, 0, 0, 0, 1, RenderVertex(4))
        CreateD3DVertex(X, Y + 1, Z + 1, -1, 0, 0, 1, 0, RenderVertex(5))

        ErstelleVertexBuffer(2, 6)
        ÜbergabeDrawPrimitive(RenderVertex, 0, 6, 2)


        DreheVertexBuffer(0, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), XR, 6, 2)
        DreheVertexBuffer(1, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), YR, 6, 2)
        DreheVertexBuffer(2, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), ZR, 6, 2)

        SetzeTextur(CByte(T))
        RenderPolygon(2, 0, 2)
        FreigabeVertexBuffer(2)
    End Sub

    ''' <summary>
    ''' Mirrors DrawLOECK in Y within the cell: every Y becomes Y+1 and every Y+1 becomes Y. For
    ''' example, vertex (X+1,Y+1,Z) there becomes (X+1,Y,Z) here. Direction triples and texture
    ''' values are unchanged.
    ''' </summary>
    Sub DrawOtherLOECK(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
        Dim RenderVertex(6) As D3DVERTEX

        CreateD3DVertex(X, Y + 1, Z, 1, 0, 0, 0, 1, RenderVertex(0))
        CreateD3DVertex(X + 1, Y, Z, 1, 0, 0, 0, 0, RenderVertex(1))
        CreateD3DVertex(X, Y + 1, Z + 1, 1, 0, 0, 1, 1, RenderVertex(2))

        CreateD3DVertex(X, Y + 1, Z + 1, 0, 0, -1, 0, 1, RenderVertex(3))
        CreateD3DVertex(X + 1, Y + 1, Z + 1, 0, 0, -1, 1, 1, RenderVertex(4))
        CreateD3DVertex(X + 1, Y, Z, 0, 0, -1, 1, 0, RenderVertex(5))

        ErstelleVertexBuffer(2, 6)
        ÜbergabeDrawPrimitive(RenderVertex, 0, 6, 2)


        DreheVertexBuffer(0, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), XR, 6, 2)
        DreheVertexBuffer(1, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), YR, 6, 2)
        DreheVertexBuffer(2, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), ZR, 6, 2)

        SetzeTextur(CByte(T))
        RenderPolygon(2, 0, 2)
        FreigabeVertexBuffer(2)
    End Sub

    ''' <summary>
    ''' Mirrors DrawLUECK in Y within the cell. For example, its far corner (X+1,Y+1,Z+1) becomes
    ''' (X+1,Y,Z+1).
    ''' </summary>
    Sub DrawOtherLUECK(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
        Dim RenderVertex(6) As D3DVERTEX

        CreateD3DVertex(X, Y + 1, Z, 0, 0, -1, 0, 1, RenderVertex(0))
        CreateD3DVertex(X + 1, Y + 1, Z, 0, 0, -1, 1, 1, RenderVertex(1))
        CreateD3DVertex(X + 1, Y, Z + 1, 0, 0, -1, 1, 0, RenderVertex(2))

        CreateD3DVertex(X, Y + 1, Z, 1, 0, 0, 0, 1, RenderVertex(3))
        CreateD3DVertex(X, Y + 1, Z + 1, 1, 0, 0, 1, 1, RenderVertex(4))
        CreateD3DVertex(X + 1, Y, Z + 1, 1, 0, 0, 1, 0, RenderVertex(5))

        ErstelleVertexBuffer(2, 6)
        ÜbergabeDrawPrimitive(RenderVertex, 0, 6, 2)


        DreheVertexBuffer(0, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), XR, 6, 2)
        DreheVertexBuffer(1, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), YR, 6, 2)
        DreheVertexBuffer(2, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), ZR, 6, 2)

        SetzeTextur(CByte(T))
        RenderPolygon(2, 0, 2)
        FreigabeVertexBuffer(2)
    End Sub

    ''' <summary>
    ''' Mirrors DrawROECK in Y within the cell, so the shared corners become (X+1,Y+1,Z+1) and
    ''' (X,Y,Z).
    ''' </summary>
    Sub DrawOtherROECK(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
        Dim RenderVertex(6) As D3DVERTEX

        CreateD3DVertex(X, Y + 1, Z + 1, 0, 0, -1, 0, 1, RenderVertex(0))
        CreateD3DVertex(X, Y, Z, 0, 0, -1, 0, 0, RenderVertex(1))
        CreateD3DVertex(X + 1, Y + 1, Z + 1, 0, 0, -1, 1, 1, RenderVertex(2))

        CreateD3DVertex(X + 1, Y + 1, Z + 1, -1, 0, 0, 1, 1, RenderVertex(3))
        CreateD3DVertex(X + 1, Y + 1, Z, -1, 0, 0, 0, 1, RenderVertex(4))
        CreateD3DVertex(X, Y, Z, -1, 0, 0, 0, 0, RenderVertex(5))

        ErstelleVertexBuffer(2, 6)
        ÜbergabeDrawPrimitive(RenderVertex, 0, 6, 2)


        DreheVertexBuffer(0, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), XR, 6, 2)
        DreheVertexBuffer(1, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), YR, 6, 2)
        DreheVertexBuffer(2, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), ZR, 6, 2)

        SetzeTextur(CByte(T))
        RenderPolygon(2, 0, 2)
        FreigabeVertexBuffer(2)
    End Sub

    ''' <summary>
    ''' Mirrors DrawRUECK in Y within the cell, so the shared corners become (X+1,Y+1,Z) and
    ''' (X,Y,Z+1).
    ''' </summary>
    Sub DrawOtherRUECK(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
        Dim RenderVertex(6) As D3DVERTEX

        CreateD3DVertex(X, Y + 1, Z, 0, 0, 1, 0, 1, RenderVertex(0))
        CreateD3DVertex(X + 1, Y + 1, Z, 0, 0, 1, 1, 1, RenderVertex(1))
        CreateD3DVertex(X, Y, Z + 1, 0, 0, 1, 0, 0, RenderVertex(2))

        CreateD3DVertex(X + 1, Y + 1, Z + 1, -1, 0, 0, 1, 1, RenderVertex(3))
        CreateD3DVertex(X + 1, Y + 1, Z, -1, 0, 0, 0, 1, RenderVertex(4))
        CreateD3DVertex(X, Y, Z + 1, -1, 0, 0, 1, 0, RenderVertex(5))

        ErstelleVertexBuffer(2, 6)
        ÜbergabeDrawPrimitive(RenderVertex, 0, 6, 2)


        DreheVertexBuffer(0, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), XR, 6, 2)
        DreheVertexBuffer(1, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), YR, 6, 2)
        DreheVertexBuffer(2, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), ZR, 6, 2)

        SetzeTextur(CByte(T))
        RenderPolygon(2, 0, 2)
        FreigabeVertexBuffer(2)
    End Sub

    ''' <summary>
    ''' MakeWürfel fills 36 vertices from index 0, and RenderPolygon draws them as 12 triangles.
    ''' This method passes Y+0.5 where DrawWürfelUnten passes Y, with the same 1, 0.5, 1 values. For
    ''' Y=3 the two start at 3.5 and 3, and both still pivot on Y+0.5 = 3.5.
    ''' </summary>
    Sub DrawWürfelOben(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
        ' The upper bound 36 gives 37 elements, of which 36 are filled and uploaded.
        Dim RenderVertex(36) As D3DVERTEX

        MakeWürfel(X, Y + 0.5, Z, 1, 0.5, 1, RenderVertex, 0)

        ErstelleVertexBuffer(2, 36)
        ÜbergabeDrawPrimitive(RenderVertex, 0, 36, 2)


        DreheVertexBuffer(0, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), XR, 36, 2)
        DreheVertexBuffer(1, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), YR, 36, 2)
        DreheVertexBuffer(2, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), ZR, 36, 2)

        SetzeTextur(CByte(T))
        ' The primitive count must stay at one third of the vertex count, so 36 vertices give 12
        ' triangles.
        RenderPolygon(2, 0, 12)
        FreigabeVertexBuffer(2)
    End Sub

    ''' <summary>
    ''' Identical to DrawWürfelOben except that the start height is Y rather than Y+0.5.
    ''' </summary>
    Sub DrawWürfelUnten(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
        Dim RenderVertex(36) As D3DVERTEX

        MakeWürfel(X, Y, Z, 1, 0.5, 1, RenderVertex, 0)

        ErstelleVertexBuffer(2, 36)
        ÜbergabeDrawPrimitive(RenderVertex, 0, 36, 2)


        DreheVertexBuffer(0, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), XR, 36, 2)
        DreheVertexBuffer(1, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), YR, 36, 2)
        DreheVertexBuffer(2, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), ZR, 36, 2)

        SetzeTextur(CByte(T))
        RenderPolygon(2, 0, 12)
        FreigabeVertexBuffer(2)
    End Sub

    ''' <summary>
    ''' MakeZylinder is given 1.0F twice and fills 132 vertices from index 0. These are drawn as 44
    ''' triangles, since 132 / 3 = 44. The array has upper bound 132, so there is one spare element.
    ''' </summary>
    Sub DrawZylinder(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
        Dim RenderVertex(132) As D3DVERTEX

        MakeZylinder(X, Y, Z, 1.0F, 1.0F, RenderVertex, 0)

        ErstelleVertexBuffer(2, 132)
        ÜbergabeDrawPrimitive(RenderVertex, 0, 132, 2)

        ' The calls use the same cell-centre pivot and axis order as the corner shapes.
        DreheVertexBuffer(0, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), XR, 132, 2)
        DreheVertexBuffer(1, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), YR, 132, 2)
        DreheVertexBuffer(2, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), ZR, 132, 2)

        SetzeTextur(CByte(T))
        RenderPolygon(2, 0, 44)
        FreigabeVertexBuffer(2)
    End Sub

    ''' <summary>
    ''' Uses the same 132-vertex, 44-triangle budget as DrawZylinder. MakeKugel is given a single
    ''' 1.0F. Any change to the vertex count must be made in the array bound, ErstelleVertexBuffer,
    ''' the upload, the three rotate calls and RenderPolygon alike.
    ''' </summary>
    Sub DrawKugel(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
        Dim RenderVertex(132) As D3DVERTEX

        MakeKugel(X, Y, Z, 1.0F, RenderVertex, 0)

        ErstelleVertexBuffer(2, 132)
        ÜbergabeDrawPrimitive(RenderVertex, 0, 132, 2)


        DreheVertexBuffer(0, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), XR, 132, 2)
        DreheVertexBuffer(1, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), YR, 132, 2)
        DreheVertexBuffer(2, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), ZR, 132, 2)

        SetzeTextur(CByte(T))
        RenderPolygon(2, 0, 44)
        FreigabeVertexBuffer(2)
    End Sub

    ''' <summary>
    ''' Randomize seeds the VB random generator from the system timer, so Rnd gives a different
    ''' sequence on each run. InitFont runs once for each new instance.
    ''' </summary>
    Sub New()
        Randomize()
        InitFont()
    End Sub

    ''' <summary>
    ''' Both delegate types take the affected Form as their only argument, so one handler method can
    ''' match either.
    ''' </summary>
    Public Delegate Sub MyDeviceLoostEventHandler(ByVal TheForm As Form)
    Public Delegate Sub MyDeviceResetEventHandler(ByVal TheForm As Form)

End Class
