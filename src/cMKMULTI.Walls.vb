' Builds and draws unit-sized level pieces: single wall, floor and ceiling quads, two-quad corners
' and a cube. It also has two helpers that fill a caller's vertex array starting at Count instead
' of drawing. Each Draw method fills a local D3DVERTEX array through the shape builders, creates
' vertex buffer 2 sized to that array and copies the vertices in. It then rotates them about X,
' then Y, then Z around a pivot, selects texture T, renders, and frees buffer 2 before returning.
' Every Draw method creates and frees the same slot 2, so calls must run one after another and
' never interleave.
Imports Microsoft.VisualBasic
Imports System
Imports System.Math
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Partial Public Class cMKMULTI

  ''' <summary>
  ''' Writes 132 vertices, Vertex(Count) through Vertex(Count + 131): 18 quads of 6 vertices, then 8
  ''' triangles of 3, so the array must extend at least that far past Count. The solid stands on Y
  ''' and rises to Y + H. Its footprint is the D by D square starting at (X, Z) with each corner cut
  ''' off by a third of D, giving an eight-sided cross section.
  ''' </summary>
  Private Sub MakeZylinder(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal H As Single, ByVal D As Single, ByRef Vertex() As D3DVERTEX, ByVal Count As Long)
    ' r splits the footprint into a 3 by 3 grid; with D = 3, r = 1 and the grid lines fall at X,
    ' X+1, X+2, X+3 (likewise on Z). The expression Y + r - r used below is simply Y, the base
    ' height.
    Dim r As Single = D / 3
    ' The middle strip along X comes first, in this order: bottom centre square, bottom strip from
    ' X to X+r, straight wall at X facing minus X, top of that strip, top centre. Then come the
    ' bottom, straight wall at X+3r and top for the strip from X+2r to X+3r. The per-axis normal
    ' flags (Keine, Minus, Plus) point each face outward.
    MakeRechteck(X + r, Y + r - r, Z + r, X + r, Y + r - r, Z + r + r, X + r + r, Y + r - r, Z + r + r, X + r + r, Y + r - r, Z + r, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Keine, Vertex, Count + 0)
    MakeRechteck(X + r, Y + r - r, Z + r, X + r - r, Y + r - r, Z + r, X + r - r, Y + r - r, Z + r + r, X + r, Y + r - r, Z + r + r, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Keine, Vertex, Count + 6)
    MakeRechteck(X + r - r, Y + r - r, Z + r, X + r - r, Y + r - r + H, Z + r, X + r - r, Y + r - r + H, Z + r + r, X + r - r, Y + r - r, Z + r + r, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Keine, Vertex, Count + 12)
    MakeRechteck(X + r - r, Y + r - r + H, Z + r, X + r, Y + r - r + H, Z + r, X + r, Y + r - r + H, Z + r + r, X + r - r, Y + r - r + H, Z + r + r, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.Keine, Vertex, Count + 18)
    MakeRechteck(X + r, Y + r - r + H, Z + r, X + r, Y + r - r + H, Z + r + r, X + r + r, Y + r - r + H, Z + r + r, X + r + r, Y + r - r + H, Z + r, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Plus, AUSRICHTUNGC.Keine, Vertex, Count + 24)
    MakeRechteck(X + r + r, Y + r - r, Z + r, X + r + 2 * r, Y + r - r, Z + r, X + r + 2 * r, Y + r - r, Z + r + r, X + r + r, Y + r - r, Z + r + r, AUSRICHTUNGC.Plus, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Keine, Vertex, Count + 30)
    MakeRechteck(X + r + 2 * r, Y + r - r, Z + r, X + r + 2 * r, Y + r - r + H, Z + r, X + r + 2 * r, Y + r - r + H, Z + r + r, X + r + 2 * r, Y + r - r, Z + r + r, AUSRICHTUNGC.Plus, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Keine, Vertex, Count + 36)
    MakeRechteck(X + r + 2 * r, Y + r - r + H, Z + r, X + r + r, Y + r - r + H, Z + r, X + r + r, Y + r - r + H, Z + r + r, X + r + 2 * r, Y + r - r + H, Z + r + r, AUSRICHTUNGC.Plus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.Keine, Vertex, Count + 42)
    ' Strip toward Z + 3r: bottom, straight wall at Z + 3r, top, then the two slanted corner
    ' walls. These run from (X, Z+2r) to (X+r, Z+3r) and from (X+2r, Z+3r) to (X+3r, Z+2r), and
    ' their normals are flagged on both X and Z.
    MakeRechteck(X + r, Y + r - r, Z + r + r, X + r, Y + r - r, Z + r + 2 * r, X + r + r, Y + r - r, Z + r + 2 * r, X + r + r, Y + r - r, Z + r + r, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, Vertex, Count + 48)
    MakeRechteck(X + r, Y + r - r, Z + r + 2 * r, X + r, Y + r - r + H, Z + r + 2 * r, X + r + r, Y + r - r + H, Z + r + 2 * r, X + r + r, Y + r - r, Z + r + 2 * r, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Plus, Vertex, Count + 54)
    MakeRechteck(X + r, Y + r - r + H, Z + r + 2 * r, X + r, Y + r - r + H, Z + r + r, X + r + r, Y + r - r + H, Z + r + r, X + r + r, Y + r - r + H, Z + r + 2 * r, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Plus, AUSRICHTUNGC.Plus, Vertex, Count + 60)
    MakeRechteck(X + r - r, Y + r - r, Z + r + r, X + r - r, Y + r - r + H, Z + r + r, X + r, Y + r - r + H, Z + r + 2 * r, X + r, Y + r - r, Z + r + 2 * r, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Plus, Vertex, Count + 66)
    MakeRechteck(X + r + r, Y + r - r, Z + r + 2 * r, X + r + r, Y + r - r + H, Z + r + 2 * r, X + r + 2 * r, Y + r - r + H, Z + r + r, X + r + 2 * r, Y + r - r, Z + r + r, AUSRICHTUNGC.Plus, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Plus, Vertex, Count + 72)
    ' The same pattern mirrored to the Z side: wall at Z facing minus Z, its bottom and top
    ' strips, and the two slanted walls at the minus-Z corners. The last quad ends at offset Count
    ' + 107.
    MakeRechteck(X + r, Y + r - r, Z + r - r, X + r, Y + r - r + H, Z + r - r, X + r + r, Y + r - r + H, Z + r - r, X + r + r, Y + r - r, Z + r - r, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Minus, Vertex, Count + 78)
    MakeRechteck(X + r, Y + r - r, Z + r, X + r, Y + r - r, Z + r - r, X + r + r, Y + r - r, Z + r - r, X + r + r, Y + r - r, Z + r, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Minus, Vertex, Count + 84)
    MakeRechteck(X + r, Y + r - r + H, Z + r - r, X + r, Y + r - r + H, Z + r, X + r + r, Y + r - r + H, Z + r, X + r + r, Y + r - r + H, Z + r - r, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Plus, AUSRICHTUNGC.Minus, Vertex, Count + 90)
    MakeRechteck(X + r - r, Y + r - r, Z + r, X + r - r, Y + r - r + H, Z + r, X + r, Y + r - r + H, Z + r - r, X + r, Y + r - r, Z + r - r, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Minus, Vertex, Count + 96)
    MakeRechteck(X + r + r, Y + r - r, Z + r - r, X + r + r, Y + r - r + H, Z + r - r, X + r + 2 * r, Y + r - r + H, Z + r, X + r + 2 * r, Y + r - r, Z + r, AUSRICHTUNGC.Plus, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Minus, Vertex, Count + 102)
    ' Eight triangles close the cut corners, placed after the 108 quad vertices: bottom pair then
    ' top pair at the plus-Z corners, then the same at the minus-Z corners. Each has its right
    ' angle at an inner grid point with legs of length r; for example, this one is at (X+r, Z+2r),
    ' with the other vertices at (X, Z+2r) and (X+r, Z+3r).
    MakeDreieck(X + r, Y + r - r, Z + r + r, X + r - r, Y + r - r, Z + r + r, X + r, Y + r - r, Z + r + 2 * r, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Minus, AUSRICHTUNG.PlusAusrichtung, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Count + 108 + 0)
    MakeDreieck(X + r + r, Y + r - r, Z + r + r, X + r + r, Y + r - r, Z + r + 2 * r, X + r + 2 * r, Y + r - r, Z + r + r, AUSRICHTUNGC.Plus, AUSRICHTUNGC.Minus, AUSRICHTUNG.PlusAusrichtung, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Count + 108 + 3)
    ' The top triangles sit at Y + H and use a different texture-region pattern from the bottom
    ' ones: Ohne instead of MitteEnde in their first and fourth texture slots.
    MakeDreieck(X + r - r, Y + r - r + H, Z + r + r, X + r, Y + r - r + H, Z + r + r, X + r, Y + r - r + H, Z + r + 2 * r, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNG.PlusAusrichtung, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Count + 108 + 6)
    MakeDreieck(X + r + r, Y + r - r + H, Z + r + 2 * r, X + r + r, Y + r - r + H, Z + r + r, X + r + 2 * r, Y + r - r + H, Z + r + r, AUSRICHTUNGC.Plus, AUSRICHTUNGC.Plus, AUSRICHTUNG.PlusAusrichtung, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Count + 108 + 9)
    ' The minus-Z corner triangles pass MinusAusrichtung as their third normal flag, where the
    ' plus-Z ones pass PlusAusrichtung.
    MakeDreieck(X + r, Y + r - r, Z + r, X + r - r, Y + r - r, Z + r, X + r, Y + r - r, Z + r - r, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Minus, AUSRICHTUNG.MinusAusrichtung, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Count + 108 + 12)
    MakeDreieck(X + r + r, Y + r - r, Z + r, X + r + r, Y + r - r, Z + r - r, X + r + 2 * r, Y + r - r, Z + r, AUSRICHTUNGC.Plus, AUSRICHTUNGC.Minus, AUSRICHTUNG.MinusAusrichtung, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Count + 108 + 15)
    MakeDreieck(X + r - r, Y + r - r + H, Z + r, X + r, Y + r - r + H, Z + r, X + r, Y + r - r + H, Z + r - r, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNG.MinusAusrichtung, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Count + 108 + 18)
    MakeDreieck(X + r + r, Y + r - r + H, Z + r - r, X + r + r, Y + r - r + H, Z + r, X + r + 2 * r, Y + r - r + H, Z + r, AUSRICHTUNGC.Plus, AUSRICHTUNGC.Plus, AUSRICHTUNG.MinusAusrichtung, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Count + 108 + 21)
  End Sub

  ''' <summary>
  ''' Writes one triangle as three vertices at Vertex(Count), Count + 1 and Count + 2. Each vertex
  ''' takes its position from its vector, plus three per-axis normal flags and two texture-region
  ''' flags, so triangles placed back to back step Count by 3.
  ''' </summary>
  Private Sub MakePolygon(ByVal V1 As D3DVECTOR, ByVal V2 As D3DVECTOR, ByVal V3 As D3DVECTOR, ByVal V1NX As AUSRICHTUNGC, ByVal V1NY As AUSRICHTUNGC, ByVal V1NZ As AUSRICHTUNGC, ByVal V2NX As AUSRICHTUNGC, ByVal V2NY As AUSRICHTUNGC, ByVal V2NZ As AUSRICHTUNGC, ByVal V3NX As AUSRICHTUNGC, ByVal V3NY As AUSRICHTUNGC, ByVal V3NZ As AUSRICHTUNGC, ByVal V1TU As AUSSCHNIT, ByVal V1TV As AUSSCHNIT, ByVal V2TU As AUSSCHNIT, ByVal V2TV As AUSSCHNIT, ByVal V3TU As AUSSCHNIT, ByVal V3TV As AUSSCHNIT, ByRef Vertex() As D3DVERTEX, ByVal Count As Long)
    ' Vertices are written in the order passed, V1 to V3, with no reordering.
    CreateD3DVertex(V1.X, V1.Y, V1.Z, V1NX, V1NY, V1NZ, V1TU, V1TV, Vertex(Count + 0))
    CreateD3DVertex(V2.X, V2.Y, V2.Z, V2NX, V2NY, V2NZ, V2TU, V2TV, Vertex(Count + 1))
    CreateD3DVertex(V3.X, V3.Y, V3.Z, V3NX, V3NY, V3NZ, V3TU, V3TV, Vertex(Count + 2))
  End Sub

  '/ //////////////////////
  '/ ////LINKE-wand/////////
  '/ //////////////////////

  Public Sub DrawLinke(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
    ' Visual Basic gives pV(6) indices 0 to 6; only the quad's six vertices at 0 to 5 are filled
    ' and copied. The quad lies in the plane at X + 1 with a plus normal flag. T must lie in 0 to
    ' 255, because CByte throws OverflowException otherwise.
    Dim pV(6) As D3DVERTEX

    '/VertexBuffer fÅllen
    MakeSeitenRechteck(X + 1, Y, Z, AUSRICHTUNGC.Plus, 1, 1, pV, 0)

    '/VertexBuffer erstellen
    ErstelleVertexBuffer(2, 6)

    'in VertexBuffer kopieren
    ÜbergabeDrawPrimitive(pV, 0, 6, 2)

    '/VertexBuffer drehen
    DreheVertexBuffer(ROTATEMODE.X, New Vector3(X + 1, CSng(Y + 0.5), CSng(Z + 0.5)), XR, 6, 2)
    ' Rotations are applied in the order X, Y, Z, all about the same pivot. Rotations do not
    ' commute, so reordering these calls changes the result whenever more than one angle is
    ' nonzero.
    DreheVertexBuffer(ROTATEMODE.Y, New Vector3(X + 1, CSng(Y + 0.5), CSng(Z + 0.5)), YR, 6, 2)
    DreheVertexBuffer(ROTATEMODE.Z, New Vector3(X + 1, CSng(Y + 0.5), CSng(Z + 0.5)), ZR, 6, 2)

    '/VertexBuffer rendern
    SetzeTextur(CByte(T))
    ' The last argument equals the vertex count divided by three: 6 vertices give 2 here, 12 give
    ' 4 in the corner pieces and 36 give 12 for the cube.
    RenderPolygon(2, 0, 2)

    '/VertexBuffer freigeben
    FreigabeVertexBuffer(2)

  End Sub

  '/ //////////////////////
  '/ ////RECHTE-wand/////////
  '/ //////////////////////

  Public Sub DrawRechte(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
    ' Mirror of DrawLinke: the quad is built in the plane at X with a minus normal flag, and the
    ' pivot moves to that plane.
    Dim pV(6) As D3DVERTEX

    '/VertexBuffer fÅllen
    MakeSeitenRechteck(X, Y, Z, AUSRICHTUNGC.Minus, 1, 1, pV, 0)

    '/VertexBuffer erstellen
    ErstelleVertexBuffer(2, 6)

    'in VertexBuffer kopieren
    ÜbergabeDrawPrimitive(pV, 0, 6, 2)

    '/VertexBuffer drehen
    DreheVertexBuffer(ROTATEMODE.X, New Vector3(X, CSng(Y + 0.5), CSng(Z + 0.5)), XR, 6, 2)
    ' The pivot's X stays on the quad's own plane, half a unit in on Y and Z. Rotations therefore
    ' turn the quad about axes through its plane rather than through the cell centre.
    DreheVertexBuffer(ROTATEMODE.Y, New Vector3(X, CSng(Y + 0.5), CSng(Z + 0.5)), YR, 6, 2)
    DreheVertexBuffer(ROTATEMODE.Z, New Vector3(X, CSng(Y + 0.5), CSng(Z + 0.5)), ZR, 6, 2)

    '/VertexBuffer rendern
    SetzeTextur(CByte(T))
    ' Buffer 2 is freed right after rendering, so the next Draw call can create it again with its
    ' own vertex count.
    RenderPolygon(2, 0, 2)

    '/VertexBuffer freigeben
    FreigabeVertexBuffer(2)

  End Sub

  '/ //////////////////////
  '/ ////VORNE-wand/////////
  '/ //////////////////////

  Public Sub DrawVorne(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
    ' MakeBeschlagRechteck builds this quad in the plane at Z with a minus normal flag, and the
    ' pivot is (X+0.5, Y+0.5, Z).
    Dim pV(6) As D3DVERTEX

    '/VertexBuffer fÅllen
    MakeBeschlagRechteck(X, Y, Z, AUSRICHTUNGC.Minus, 1, 1, pV, 0)

    '/VertexBuffer erstellen
    ErstelleVertexBuffer(2, 6)

    'in VertexBuffer kopieren
    ÜbergabeDrawPrimitive(pV, 0, 6, 2)

    '/VertexBuffer drehen
    DreheVertexBuffer(ROTATEMODE.X, New Vector3(CSng(X + 0.5), CSng(Y + 0.5), Z), XR, 6, 2)
    ' The Y and Z rotations reuse the same pivot as the X rotation, so all three turns share one
    ' fixed point.
    DreheVertexBuffer(ROTATEMODE.Y, New Vector3(CSng(X + 0.5), CSng(Y + 0.5), Z), YR, 6, 2)
    DreheVertexBuffer(ROTATEMODE.Z, New Vector3(CSng(X + 0.5), CSng(Y + 0.5), Z), ZR, 6, 2)

    '/VertexBuffer rendern
    SetzeTextur(CByte(T))
    RenderPolygon(2, 0, 2)

    '/VertexBuffer freigeben
    FreigabeVertexBuffer(2)

  End Sub

  '/ //////////////////////
  '/ ////HINTEN-wand/////////
  '/ //////////////////////

  Public Sub DrawHinten(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
    ' Counterpart of DrawVorne at Z + 1 with a plus normal flag. The pivot moves to Z + 1 with it,
    ' so rotation stays about the quad's plane.
    Dim pV(6) As D3DVERTEX

    '/VertexBuffer fÅllen
    MakeBeschlagRechteck(X, Y, Z + 1, AUSRICHTUNGC.Plus, 1, 1, pV, 0)

    '/VertexBuffer erstellen
    ErstelleVertexBuffer(2, 6)

    'in VertexBuffer kopieren
    ÜbergabeDrawPrimitive(pV, 0, 6, 2)

    '/VertexBuffer drehen
    DreheVertexBuffer(ROTATEMODE.X, New Vector3(CSng(X + 0.5), CSng(Y + 0.5), Z + 1), XR, 6, 2)
    ' Each rotation call works on the 6 vertices already copied into buffer 2, not on pV, so the
    ' copy must come first.
    DreheVertexBuffer(ROTATEMODE.Y, New Vector3(CSng(X + 0.5), CSng(Y + 0.5), Z + 1), YR, 6, 2)
    DreheVertexBuffer(ROTATEMODE.Z, New Vector3(CSng(X + 0.5), CSng(Y + 0.5), Z + 1), ZR, 6, 2)

    '/VertexBuffer rendern
    SetzeTextur(CByte(T))
    RenderPolygon(2, 0, 2)

    '/VertexBuffer freigeben
    FreigabeVertexBuffer(2)

  End Sub

  '/ //////////////////////
  '/ ////BODEN-wand/////////
  '/ //////////////////////

  Public Sub DrawBoden(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
    ' MakePlattformRechteck builds this quad at height Y + 1 with a plus normal flag. The pivot
    ' sits on that height at (X+0.5, Y+1, Z+0.5).
    Dim pV(6) As D3DVERTEX

    '/VertexBuffer fÅllen
    MakePlattformRechteck(X, Y + 1, Z, AUSRICHTUNGC.Plus, 1, 1, pV, 0)

    '/VertexBuffer erstellen
    ErstelleVertexBuffer(2, 6)

    'in VertexBuffer kopieren
    ÜbergabeDrawPrimitive(pV, 0, 6, 2)

    '/VertexBuffer drehen
    DreheVertexBuffer(ROTATEMODE.X, New Vector3(CSng(X + 0.5), Y + 1, CSng(Z + 0.5)), XR, 6, 2)
    ' Only the pivot's Y differs from DrawDecke, matching the plane passed to the builder.
    DreheVertexBuffer(ROTATEMODE.Y, New Vector3(CSng(X + 0.5), Y + 1, CSng(Z + 0.5)), YR, 6, 2)
    DreheVertexBuffer(ROTATEMODE.Z, New Vector3(CSng(X + 0.5), Y + 1, CSng(Z + 0.5)), ZR, 6, 2)

    '/VertexBuffer rendern
    SetzeTextur(CByte(T))
    RenderPolygon(2, 0, 2)

    '/VertexBuffer freigeben
    FreigabeVertexBuffer(2)

  End Sub

  '/ //////////////////////
  '/ ////DECKEN-wand/////////
  '/ //////////////////////

  Public Sub DrawDecke(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
    ' The same builder at height Y with a minus normal flag, so DrawBoden and DrawDecke face
    ' opposite ways from planes one unit apart.
    Dim pV(6) As D3DVERTEX

    '/VertexBuffer fÅllen
    MakePlattformRechteck(X, Y, Z, AUSRICHTUNGC.Minus, 1, 1, pV, 0)

    '/VertexBuffer erstellen
    ErstelleVertexBuffer(2, 6)

    'in VertexBuffer kopieren
    ÜbergabeDrawPrimitive(pV, 0, 6, 2)

    '/VertexBuffer drehen
    DreheVertexBuffer(ROTATEMODE.X, New Vector3(CSng(X + 0.5), Y, CSng(Z + 0.5)), XR, 6, 2)
    ' A nonzero XR or ZR tilts this horizontal quad about the point at its own height, not about
    ' the cell centre.
    DreheVertexBuffer(ROTATEMODE.Y, New Vector3(CSng(X + 0.5), Y, CSng(Z + 0.5)), YR, 6, 2)
    DreheVertexBuffer(ROTATEMODE.Z, New Vector3(CSng(X + 0.5), Y, CSng(Z + 0.5)), ZR, 6, 2)

    '/VertexBuffer rendern
    SetzeTextur(CByte(T))
    RenderPolygon(2, 0, 2)

    '/VertexBuffer freigeben
    FreigabeVertexBuffer(2)

  End Sub

  '/ //////////////////////
  '/ //////WÜRFEL///////////
  '/ //////////////////////

  Public Sub DrawWürfel(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
    ' pV(36) holds the 36 vertices at indices 0 to 35 that MakeWürfel writes with sizes 1, 1, 1.
    ' The pivot for every rotation is the centre of the unit cell, (X+0.5, Y+0.5, Z+0.5).
    Dim pV(36) As D3DVERTEX

    '/VertexBuffer fÅllen
    MakeWürfel(X, Y, Z, 1, 1, 1, pV, 0)

    '/VertexBuffer erstellen
    ErstelleVertexBuffer(2, 36)

    'in VertexBuffer kopieren
    ÜbergabeDrawPrimitive(pV, 0, 36, 2)

    '/VertexBuffer drehen
    DreheVertexBuffer(ROTATEMODE.X, New Vector3(CSng(X + 0.5), CSng(Y + 0.5), CSng(Z + 0.5)), XR, 36, 2)
    DreheVertexBuffer(ROTATEMODE.Y, New Vector3(CSng(X + 0.5), CSng(Y + 0.5), CSng(Z + 0.5)), YR, 36, 2)
    DreheVertexBuffer(ROTATEMODE.Z, New Vector3(CSng(X + 0.5), CSng(Y + 0.5), CSng(Z + 0.5)), ZR, 36, 2)

    '/VertexBuffer rendern
    SetzeTextur(CByte(T))
    ' 36 vertices render as 12 triangles; buffer size, copy count and rotation count all use 36.
    RenderPolygon(2, 0, 12)

    '/VertexBuffer freigeben
    FreigabeVertexBuffer(2)

  End Sub

  '/ //////////////////////
  '/ ////Ecke-wand/////////
  '/ //////////////////////

  Public Sub DrawEckLinkeVorne(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
    ' Corner pieces hold two quads: the side quad at offsets 0 to 5 and the Beschlag quad at 6 to
    ' 11, so buffer size, copy count and rotation count are 12. Here the side quad is at X with a
    ' plus flag and the other at Z + 1 with a minus flag.
    Dim pV(12) As D3DVERTEX

    '/VertexBuffer fÅllen
    MakeSeitenRechteck(X, Y, Z, AUSRICHTUNGC.Plus, 1, 1, pV, 0)
    ' Offset 6 starts right after the first quad's six vertices, so both quads are rotated and
    ' rendered together as one buffer.
    MakeBeschlagRechteck(X, Y, Z + 1, AUSRICHTUNGC.Minus, 1, 1, pV, 6)

    '/VertexBuffer erstellen
    ErstelleVertexBuffer(2, 12)

    'in VertexBuffer kopieren
    ÜbergabeDrawPrimitive(pV, 0, 12, 2)

    '/VertexBuffer drehen
    DreheVertexBuffer(ROTATEMODE.X, New Vector3(CSng(X + 0.5), CSng(Y + 0.5), CSng(Z + 0.5)), XR, 12, 2)
    DreheVertexBuffer(ROTATEMODE.Y, New Vector3(CSng(X + 0.5), CSng(Y + 0.5), CSng(Z + 0.5)), YR, 12, 2)
    ' Unlike the single walls, all corner pieces rotate about the cell centre, since their two
    ' quads lie on different planes.
    DreheVertexBuffer(ROTATEMODE.Z, New Vector3(CSng(X + 0.5), CSng(Y + 0.5), CSng(Z + 0.5)), ZR, 12, 2)

    '/VertexBuffer rendern
    SetzeTextur(CByte(T))
    ' 12 vertices render as 4 triangles, two per quad.
    RenderPolygon(2, 0, 4)

    '/VertexBuffer freigeben
    FreigabeVertexBuffer(2)

  End Sub

  ''' <summary>
  ''' Side quad at X + 1 with a minus flag, Beschlag quad at Z + 1 with a minus flag.
  ''' </summary>
  Public Sub DrawEckVorneRechte(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
    Dim pV(12) As D3DVERTEX

    '/VertexBuffer fÅllen
    MakeSeitenRechteck(X + 1, Y, Z, AUSRICHTUNGC.Minus, 1, 1, pV, 0)
    ' This second quad matches the one in DrawEckLinkeVorne; only the side quad changes plane and
    ' flag.
    MakeBeschlagRechteck(X, Y, Z + 1, AUSRICHTUNGC.Minus, 1, 1, pV, 6)

    '/VertexBuffer erstellen
    ErstelleVertexBuffer(2, 12)

    'in VertexBuffer kopieren
    ÜbergabeDrawPrimitive(pV, 0, 12, 2)

    '/VertexBuffer drehen
    DreheVertexBuffer(ROTATEMODE.X, New Vector3(CSng(X + 0.5), CSng(Y + 0.5), CSng(Z + 0.5)), XR, 12, 2)
    DreheVertexBuffer(ROTATEMODE.Y, New Vector3(CSng(X + 0.5), CSng(Y + 0.5), CSng(Z + 0.5)), YR, 12, 2)
    DreheVertexBuffer(ROTATEMODE.Z, New Vector3(CSng(X + 0.5), CSng(Y + 0.5), CSng(Z + 0.5)), ZR, 12, 2)

    '/VertexBuffer rendern
    SetzeTextur(CByte(T))
    RenderPolygon(2, 0, 4)

    '/VertexBuffer freigeben
    FreigabeVertexBuffer(2)

  End Sub

  ''' <summary>
  ''' Side quad at X with a plus flag, Beschlag quad at Z with a plus flag.
  ''' </summary>
  Public Sub DrawEckLinkeHinten(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
    Dim pV(12) As D3DVERTEX

    '/VertexBuffer fÅllen
    MakeSeitenRechteck(X, Y, Z, AUSRICHTUNGC.Plus, 1, 1, pV, 0)
    ' Both quads start from the same corner (X, Y, Z) but are built by different builders on
    ' different planes.
    MakeBeschlagRechteck(X, Y, Z, AUSRICHTUNGC.Plus, 1, 1, pV, 6)

    '/VertexBuffer erstellen
    ErstelleVertexBuffer(2, 12)

    'in VertexBuffer kopieren
    ÜbergabeDrawPrimitive(pV, 0, 12, 2)

    '/VertexBuffer drehen
    DreheVertexBuffer(ROTATEMODE.X, New Vector3(CSng(X + 0.5), CSng(Y + 0.5), CSng(Z + 0.5)), XR, 12, 2)
    DreheVertexBuffer(ROTATEMODE.Y, New Vector3(CSng(X + 0.5), CSng(Y + 0.5), CSng(Z + 0.5)), YR, 12, 2)
    DreheVertexBuffer(ROTATEMODE.Z, New Vector3(CSng(X + 0.5), CSng(Y + 0.5), CSng(Z + 0.5)), ZR, 12, 2)

    '/VertexBuffer rendern
    SetzeTextur(CByte(T))
    RenderPolygon(2, 0, 4)

    '/VertexBuffer freigeben
    FreigabeVertexBuffer(2)

  End Sub

  ''' <summary>
  ''' Side quad at X + 1 with a minus flag, Beschlag quad at Z with a plus flag.
  ''' </summary>
  Public Sub DrawEckHintenRechte(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal XR As Integer, ByVal YR As Integer, ByVal ZR As Integer, ByVal T As Integer)
    Dim pV(12) As D3DVERTEX

    '/VertexBuffer fÅllen
    MakeSeitenRechteck(X + 1, Y, Z, AUSRICHTUNGC.Minus, 1, 1, pV, 0)
    ' The offset of 6 follows the same two-quad layout as the other corner pieces.
    MakeBeschlagRechteck(X, Y, Z, AUSRICHTUNGC.Plus, 1, 1, pV, 6)

    '/VertexBuffer erstellen
    ErstelleVertexBuffer(2, 12)

    'in VertexBuffer kopieren
    ÜbergabeDrawPrimitive(pV, 0, 12, 2)

    '/VertexBuffer drehen
    DreheVertexBuffer(ROTATEMODE.X, New Vector3(CSng(X + 0.5), CSng(Y + 0.5), CSng(Z + 0.5)), XR, 12, 2)
    DreheVertexBuffer(ROTATEMODE.Y, New Vector3(CSng(X + 0.5), CSng(Y + 0.5), CSng(Z + 0.5)), YR, 12, 2)
    DreheVertexBuffer(ROTATEMODE.Z, New Vector3(CSng(X + 0.5), CSng(Y + 0.5), CSng(Z + 0.5)), ZR, 12, 2)

    '/VertexBuffer rendern
    SetzeTextur(CByte(T))
    ' Nothing is kept between calls: each call rebuilds its vertices from X, Y and Z into a fresh
    ' local array, and recreates and frees buffer 2.
    RenderPolygon(2, 0, 4)

    '/VertexBuffer freigeben
    FreigabeVertexBuffer(2)

  End Sub

End Class
