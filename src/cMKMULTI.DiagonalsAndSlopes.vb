' Draws non-cube shapes inside the unit cell at (X, Y, Z): a four-sided frame, vertical and sloped
' diagonal planes, a crossed pair of planes, and pairs of opposite faces. Every method runs the
' same pipeline. It fills a local D3DVERTEX array with triangles, creates vertex buffer 2 at that
' size, copies the array in, rotates it about the cell centre, binds texture T, renders, and frees
' buffer 2. Each method creates and frees the same slot 2, so one call must finish before another
' draw uses that slot.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Partial Public Class cMKMULTI
#Region "Anderes"
    Public Sub DrawViereck(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
        Dim Daten(24) As D3DVERTEX

        ' Four rectangles of six vertices each fill Daten from offsets 0, 6, 12 and 18.
        ' MakeSeitenRechteck is called at X and X+1, and MakeBeschlagRechteck at Z+1 and Z, with
        ' each pair given opposite AUSRICHTUNGC values.
        MakeSeitenRechteck(X, Y, Z, AUSRICHTUNGC.Minus, 1, 1, Daten, 0)
        MakeBeschlagRechteck(X, Y, Z + 1, AUSRICHTUNGC.Minus, 1, 1, Daten, 6)

        MakeSeitenRechteck(X + 1, Y, Z, AUSRICHTUNGC.Plus, 1, 1, Daten, 12)
        MakeBeschlagRechteck(X, Y, Z, AUSRICHTUNGC.Plus, 1, 1, Daten, 18)

        ' Every count below must match the vertices written. That is 24 for the buffer, the copy
        ' and each rotation, and 24 / 3 = 8 triangles for RenderPolygon, so changing the geometry
        ' means changing all of them together.
        ErstelleVertexBuffer(2, 24)
        ÜbergabeDrawPrimitive(Daten, 0, 24, 2)
        ' The rotation is about the cell centre (X+0.5, Y+0.5, Z+0.5), so the shape turns in place
        ' inside its cell. XR drives the z-axis turn, YR the y-axis turn and ZR the x-axis turn.
        ' The order z, y, x matters, because two turns about different axes give a different
        ' result when applied the other way round.
        DreheVertexBuffer(ROTATEMODE.z, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), XR, 24, 2)
        DreheVertexBuffer(ROTATEMODE.y, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), YR, 24, 2)
        DreheVertexBuffer(ROTATEMODE.x, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), ZR, 24, 2)
        SetzeTextur(T)

        RenderPolygon(2, 0, 8)
        ' Slot 2 is freed right after drawing, so the next Draw call can create it again with its
        ' own vertex count.
        FreigabeVertexBuffer(2)
    End Sub
    ''' <summary>
    ''' Two triangles form one vertical plane through the cell's diagonal, x − X = z − Z. With X = Y
    ''' = Z = 0 they are (0,0,0),(0,1,0),(1,1,1) and (1,1,1),(1,0,1),(0,0,0). They share the edge
    ''' (0,0,0)–(1,1,1) and together span from the vertical edge at x=0,z=0 to the one at x=1,z=1.
    ''' </summary>
    Public Sub DrawDiagonal(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
        Dim PunktA, PunktB, PunktC As D3DVECTOR
        Dim Daten(6) As D3DVERTEX

        PunktA = MakeVector(X, Y, Z)
        PunktB = MakeVector(X, Y + 1, Z)
        PunktC = MakeVector(X + 1, Y + 1, Z + 1)
        ' The nine AUSRICHTUNGC values are the group Plus, keine, Minus given three times, with
        ' keine in the y position, the axis this plane runs along. The second triangle's six
        ' AUSSCHNIT values are the first triangle's with Ohne and MitteEnde swapped. The last
        ' argument is the start index in Daten: 0 here, 3 below.
        MakePolygon(PunktA, PunktB, PunktC, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Daten, 0)

        PunktA = MakeVector(X + 1, Y + 1, Z + 1)
        PunktB = MakeVector(X + 1, Y, Z + 1)
        PunktC = MakeVector(X, Y, Z)
        MakePolygon(PunktA, PunktB, PunktC, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, Daten, 3)

        ' Two triangles give six vertices, so the buffer, copy and rotations use 6 and
        ' RenderPolygon gets 6 / 3 = 2.
        ErstelleVertexBuffer(2, 6)
        ÜbergabeDrawPrimitive(Daten, 0, 6, 2)
        DreheVertexBuffer(ROTATEMODE.z, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), XR, 6, 2)
        DreheVertexBuffer(ROTATEMODE.y, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), YR, 6, 2)
        DreheVertexBuffer(ROTATEMODE.x, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), ZR, 6, 2)
        SetzeTextur(T)
        RenderPolygon(2, 0, 2)
        FreigabeVertexBuffer(2)
    End Sub
    ''' <summary>
    ''' This is the mirror of DrawDiagonal, on the plane x − X = 1 − (z − Z). At the origin the
    ''' triangles are (0,0,1),(0,1,1),(1,1,0) and (1,1,0),(1,0,0),(0,0,1), sharing the edge
    ''' (0,0,1)–(1,1,0). The MakePolygon flags are the same as in DrawDiagonal.
    ''' </summary>
    Public Sub DrawOtherDiagonal(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
        Dim PunktA, PunktB, PunktC As D3DVECTOR
        Dim Daten(6) As D3DVERTEX

        PunktA = MakeVector(X, Y, Z + 1)
        PunktB = MakeVector(X, Y + 1, Z + 1)
        PunktC = MakeVector(X + 1, Y + 1, Z)
        MakePolygon(PunktA, PunktB, PunktC, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Daten, 0)

        PunktA = MakeVector(X + 1, Y + 1, Z)
        PunktB = MakeVector(X + 1, Y, Z)
        PunktC = MakeVector(X, Y, Z + 1)
        MakePolygon(PunktA, PunktB, PunktC, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, Daten, 3)

        ErstelleVertexBuffer(2, 6)
        ÜbergabeDrawPrimitive(Daten, 0, 6, 2)
        DreheVertexBuffer(ROTATEMODE.z, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), XR, 6, 2)
        DreheVertexBuffer(ROTATEMODE.y, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), YR, 6, 2)
        DreheVertexBuffer(ROTATEMODE.x, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), ZR, 6, 2)
        SetzeTextur(T)
        RenderPolygon(2, 0, 2)
        FreigabeVertexBuffer(2)
    End Sub
    ''' <summary>
    ''' Both diagonal planes go into one buffer as four triangles written at offsets 0, 3, 6 and 9.
    ''' The planes x = z and x = 1 − z (relative to X, Z) meet at x = z = 0.5, so they cross along
    ''' the vertical line through the cell centre.
    ''' </summary>
    Public Sub DrawKreuz(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
        Dim PunktA, PunktB, PunktC As D3DVECTOR
        Dim Daten(12) As D3DVERTEX

        PunktA = MakeVector(X, Y, Z)
        PunktB = MakeVector(X, Y + 1, Z)
        PunktC = MakeVector(X + 1, Y + 1, Z + 1)
        MakePolygon(PunktA, PunktB, PunktC, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Daten, 0)

        PunktA = MakeVector(X + 1, Y + 1, Z + 1)
        PunktB = MakeVector(X + 1, Y, Z + 1)
        PunktC = MakeVector(X, Y, Z)
        MakePolygon(PunktA, PunktB, PunktC, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, Daten, 3)

        PunktA = MakeVector(X, Y, Z + 1)
        PunktB = MakeVector(X, Y + 1, Z + 1)
        PunktC = MakeVector(X + 1, Y + 1, Z)
        MakePolygon(PunktA, PunktB, PunktC, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Daten, 6)

        PunktA = MakeVector(X + 1, Y + 1, Z)
        PunktB = MakeVector(X + 1, Y, Z)
        PunktC = MakeVector(X, Y, Z + 1)
        MakePolygon(PunktA, PunktB, PunktC, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, Daten, 9)

        ' One buffer holds both planes, so there is a single create, copy, rotate and free cycle.
        ' Adding a triangle means raising 12 and 4 together.
        ErstelleVertexBuffer(2, 12)
        ÜbergabeDrawPrimitive(Daten, 0, 12, 2)
        DreheVertexBuffer(ROTATEMODE.z, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), XR, 12, 2)
        DreheVertexBuffer(ROTATEMODE.y, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), YR, 12, 2)
        DreheVertexBuffer(ROTATEMODE.x, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), ZR, 12, 2)
        SetzeTextur(T)
        RenderPolygon(2, 0, 4)
        FreigabeVertexBuffer(2)
    End Sub
    ''' <summary>
    ''' A plane through the diagonal of the x–y square, x − X = y − Y, running the full depth in z.
    ''' At the origin the triangles are (0,0,0),(1,1,0),(1,1,1) and (1,1,1),(0,0,1),(0,0,0), sharing
    ''' the edge (0,0,0)–(1,1,1).
    ''' </summary>
    Public Sub DrawTriagonal(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
        Dim PunktA, PunktB, PunktC As D3DVECTOR
        Dim Daten(6) As D3DVERTEX

        PunktA = MakeVector(X, Y, Z)
        PunktB = MakeVector(X + 1, Y + 1, Z)
        PunktC = MakeVector(X + 1, Y + 1, Z + 1)
        ' Here the repeated AUSRICHTUNGC group is Minus, Plus, keine, with keine in the z
        ' position. The AUSSCHNIT values split by triangle: the first triangle has MitteEnde in
        ' its first three slots, and the second has it in its last three.
        MakePolygon(PunktA, PunktB, PunktC, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, Daten, 0)

        PunktA = MakeVector(X + 1, Y + 1, Z + 1)
        PunktB = MakeVector(X, Y, Z + 1)
        PunktC = MakeVector(X, Y, Z)
        MakePolygon(PunktA, PunktB, PunktC, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, Daten, 3)

        ErstelleVertexBuffer(2, 6)
        ÜbergabeDrawPrimitive(Daten, 0, 6, 2)
        DreheVertexBuffer(ROTATEMODE.z, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), XR, 6, 2)
        DreheVertexBuffer(ROTATEMODE.y, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), YR, 6, 2)
        DreheVertexBuffer(ROTATEMODE.x, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), ZR, 6, 2)
        SetzeTextur(T)
        RenderPolygon(2, 0, 2)
        FreigabeVertexBuffer(2)
    End Sub
    ''' <summary>
    ''' The other x–y diagonal, (x − X) + (y − Y) = 1. At the origin the triangles are
    ''' (1,0,0),(0,1,0),(0,1,1) and (0,1,1),(1,0,1),(1,0,0), sharing the edge (1,0,0)–(0,1,1). The
    ''' flags are the same as in DrawTriagonal.
    ''' </summary>
    Public Sub DrawOtherTriagonal(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
        Dim PunktA, PunktB, PunktC As D3DVECTOR
        Dim Daten(6) As D3DVERTEX

        PunktA = MakeVector(X + 1, Y, Z)
        PunktB = MakeVector(X, Y + 1, Z)
        PunktC = MakeVector(X, Y + 1, Z + 1)
        MakePolygon(PunktA, PunktB, PunktC, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, Daten, 0)

        PunktA = MakeVector(X, Y + 1, Z + 1)
        PunktB = MakeVector(X + 1, Y, Z + 1)
        PunktC = MakeVector(X + 1, Y, Z)
        MakePolygon(PunktA, PunktB, PunktC, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, Daten, 3)

        ErstelleVertexBuffer(2, 6)
        ÜbergabeDrawPrimitive(Daten, 0, 6, 2)
        DreheVertexBuffer(ROTATEMODE.z, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), XR, 6, 2)
        DreheVertexBuffer(ROTATEMODE.y, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), YR, 6, 2)
        DreheVertexBuffer(ROTATEMODE.x, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), ZR, 6, 2)
        SetzeTextur(T)
        RenderPolygon(2, 0, 2)
        FreigabeVertexBuffer(2)
    End Sub
    ''' <summary>
    ''' A slope running along x on the plane y − Y = z − Z. It rises from the bottom edge at z = Z
    ''' to the top edge at z = Z+1. At the origin the triangles are (0,0,0),(0,1,1),(1,1,1) and
    ''' (1,1,1),(1,0,0),(0,0,0), sharing the edge (0,0,0)–(1,1,1).
    ''' </summary>
    Public Sub DrawSchräge(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
        Dim PunktA, PunktB, PunktC As D3DVECTOR
        Dim Daten(6) As D3DVERTEX

        PunktA = MakeVector(X, Y, Z)
        PunktB = MakeVector(X, Y + 1, Z + 1)
        PunktC = MakeVector(X + 1, Y + 1, Z + 1)
        ' The AUSRICHTUNGC group here is keine, Minus, Plus, with keine in the x position the
        ' slope runs along. The AUSSCHNIT pattern is the same as in DrawDiagonal.
        MakePolygon(PunktA, PunktB, PunktC, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Daten, 0)

        PunktA = MakeVector(X + 1, Y + 1, Z + 1)
        PunktB = MakeVector(X + 1, Y, Z)
        PunktC = MakeVector(X, Y, Z)
        MakePolygon(PunktA, PunktB, PunktC, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, Daten, 3)

        ErstelleVertexBuffer(2, 6)
        ÜbergabeDrawPrimitive(Daten, 0, 6, 2)
        DreheVertexBuffer(ROTATEMODE.z, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), XR, 6, 2)
        DreheVertexBuffer(ROTATEMODE.y, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), YR, 6, 2)
        DreheVertexBuffer(ROTATEMODE.x, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), ZR, 6, 2)
        SetzeTextur(T)
        RenderPolygon(2, 0, 2)
        FreigabeVertexBuffer(2)
    End Sub
    ''' <summary>
    ''' The slope the other way round, y − Y = 1 − (z − Z). It rises from the bottom edge at z = Z+1
    ''' to the top edge at z = Z. At the origin the triangles are (0,0,1),(0,1,0),(1,1,0) and
    ''' (1,1,0),(1,0,1),(0,0,1). The flags are the same as in DrawSchräge.
    ''' </summary>
    Public Sub DrawOtherSchräge(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
        Dim PunktA, PunktB, PunktC As D3DVECTOR
        Dim Daten(6) As D3DVERTEX

        PunktA = MakeVector(X, Y, Z + 1)
        PunktB = MakeVector(X, Y + 1, Z)
        PunktC = MakeVector(X + 1, Y + 1, Z)
        MakePolygon(PunktA, PunktB, PunktC, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Daten, 0)

        PunktA = MakeVector(X + 1, Y + 1, Z)
        PunktB = MakeVector(X + 1, Y, Z + 1)
        PunktC = MakeVector(X, Y, Z + 1)
        MakePolygon(PunktA, PunktB, PunktC, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, Daten, 3)

        ErstelleVertexBuffer(2, 6)
        ÜbergabeDrawPrimitive(Daten, 0, 6, 2)
        DreheVertexBuffer(ROTATEMODE.z, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), XR, 6, 2)
        DreheVertexBuffer(ROTATEMODE.y, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), YR, 6, 2)
        DreheVertexBuffer(ROTATEMODE.x, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), ZR, 6, 2)
        SetzeTextur(T)
        RenderPolygon(2, 0, 2)
        FreigabeVertexBuffer(2)
    End Sub
    ''' <summary>
    ''' Only the two MakeBeschlagRechteck faces of DrawViereck, with the same positions and
    ''' AUSRICHTUNGC pairing: Z+1 with Minus, Z with Plus. Offsets 0 and 6 give 12 vertices and 4
    ''' triangles.
    ''' </summary>
    Public Sub DrawVorneHinten(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
        Dim Daten(12) As D3DVERTEX

        MakeBeschlagRechteck(X, Y, Z + 1, AUSRICHTUNGC.Minus, 1, 1, Daten, 0)
        MakeBeschlagRechteck(X, Y, Z, AUSRICHTUNGC.Plus, 1, 1, Daten, 6)

        ErstelleVertexBuffer(2, 12)
        ÜbergabeDrawPrimitive(Daten, 0, 12, 2)
        DreheVertexBuffer(ROTATEMODE.z, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), XR, 12, 2)
        DreheVertexBuffer(ROTATEMODE.y, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), YR, 12, 2)
        DreheVertexBuffer(ROTATEMODE.x, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), ZR, 12, 2)
        SetzeTextur(T)

        RenderPolygon(2, 0, 4)
        FreigabeVertexBuffer(2)
    End Sub
    ''' <summary>
    ''' Only the two MakeSeitenRechteck faces, but with the AUSRICHTUNGC values swapped relative to
    ''' DrawViereck. Here X gets Plus and X+1 gets Minus, where DrawViereck uses Minus at X and Plus
    ''' at X+1. Offsets 0 and 6 give 12 vertices and 4 triangles.
    ''' </summary>
    Public Sub DrawLinkeRechte(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
        Dim Daten(12) As D3DVERTEX

        MakeSeitenRechteck(X, Y, Z, AUSRICHTUNGC.Plus, 1, 1, Daten, 0)
        MakeSeitenRechteck(X + 1, Y, Z, AUSRICHTUNGC.Minus, 1, 1, Daten, 6)

        ErstelleVertexBuffer(2, 12)
        ÜbergabeDrawPrimitive(Daten, 0, 12, 2)
        DreheVertexBuffer(ROTATEMODE.z, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), XR, 12, 2)
        DreheVertexBuffer(ROTATEMODE.y, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), YR, 12, 2)
        DreheVertexBuffer(ROTATEMODE.x, New Vector3(X + 0.5, Y + 0.5, Z + 0.5), ZR, 12, 2)
        SetzeTextur(T)

        RenderPolygon(2, 0, 4)
        FreigabeVertexBuffer(2)
    End Sub
#End Region
End Class
