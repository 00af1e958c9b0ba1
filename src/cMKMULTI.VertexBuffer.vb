' Builds Direct3D vertex data for simple solids and rotates or fills a locked vertex buffer, and
' exposes stored screen and collision values through read-only properties. The Make… helpers write
' triangle-list vertices into a caller-owned D3DVERTEX array starting at a given index, always
' using CreateD3DVertex for each vertex. MakeKugel and the quad helpers reuse MakeRechteck and
' MakeDreieck, so every shape is a run of 3 or 6 vertices per face. ÜbergabeDrawPrimitive then
' copies that array into one of the VertexBuffer entries, and DreheVertexBuffer rotates positions
' inside a buffer in place through DreheVertex.
Imports Microsoft.DirectX.Direct3D
Imports Microsoft.DirectX

Partial Public Class cMKMULTI

  ''' <summary>
  ''' Returns mSchirmBreite unchanged; nothing in this file assigns it, so the value is whatever the
  ''' rest of the class last stored.
  ''' </summary>
  Public ReadOnly Property scrBreite() As Single
    Get
      Return mSchirmBreite
    End Get
  End Property
  Public ReadOnly Property scrHöhe() As Single
    Get
      Return mSchirmHöhe
    End Get
  End Property
  ''' <summary>
  ''' The col… properties return the stored collision values without recomputing them.
  ''' </summary>
  Public ReadOnly Property colDis() As Single
    Get
      Return mCollisionDistanz
    End Get
  End Property
  Public ReadOnly Property colU() As Single
    Get
      Return mCollisionU
    End Get
  End Property
  Public ReadOnly Property colV() As Single
    Get
      Return mCollisionV
    End Get
  End Property
  ''' <summary>
  ''' Exposed as Single even though it is named an index, so callers that need an integer must
  ''' convert it.
  ''' </summary>
  Public ReadOnly Property colFaceIndex() As Single
    Get
      Return mCollisionFaceIndex
    End Get
  End Property


  ''' <summary>
  ''' Rotates one vertex's position by Winkel whole degrees about Mittelpunkt around the axis chosen
  ''' by MODE. It works in three steps: shift the point so the centre is at the origin, rotate, then
  ''' shift back. All three are folded into one matrix product whose translation row is the result.
  ''' Normal and texture fields are carried over from VertexIn by the struct copy and are not
  ''' rotated.
  ''' </summary>
  Private Function DreheVertex(ByVal MODE As ROTATEMODE, ByVal Mittelpunkt As Vector3, ByVal Winkel As Integer, ByVal VertexIn As CustomVertex.PositionNormalTextured) As CustomVertex.PositionNormalTextured
    Dim VertexOut As New CustomVertex.PositionNormalTextured
    VertexOut = VertexIn

    ' RMAT, PMAT and DMAT are not locals, so they are reset on every call. Without this, a
    ' translation row written by an earlier call would stay in the next result, for example when
    ' MODE matches no branch.
    RMAT = Matrix.Identity
    PMAT = Matrix.Identity
    DMAT = Matrix.Identity

    ' The integer degrees are turned into radians by dividing by 180/π. For example, 90 gives
    ' about 1.5708. If MODE is none of the three values, RMAT stays the identity and the vertex
    ' comes back with its position unchanged.
    If MODE = ROTATEMODE.ROTATE_X Then RMAT = Matrix.RotationX(Winkel / 57.29577951308232)
    If MODE = ROTATEMODE.ROTATE_Y Then RMAT = Matrix.RotationY(Winkel / 57.29577951308232)
    If MODE = ROTATEMODE.ROTATE_Z Then RMAT = Matrix.RotationZ(Winkel / 57.29577951308232)

    'umspeichern....
    PMAT.M41 = VertexIn.X - Mittelpunkt.X
    PMAT.M42 = VertexIn.Y - Mittelpunkt.Y
    PMAT.M43 = VertexIn.Z - Mittelpunkt.Z

    ' Putting the centre into RMAT's translation row makes the rotation happen first and the shift
    ' back to the centre happen afterwards, within the same matrix.
    RMAT.M41 = Mittelpunkt.X
    RMAT.M42 = Mittelpunkt.Y
    RMAT.M43 = Mittelpunkt.Z

    ' Direct3D uses row vectors, so row 4 of PMAT×RMAT is (offset,1)·RMAT, which is the rotated
    ' offset plus the centre. Example: vertex (2,0,0), centre (1,0,0), ROTATE_Z, 90 gives offset
    ' (1,0,0). Rotating it gives about (0,1,0), and adding the centre gives (1,1,0).
    DMAT = Matrix.Multiply(PMAT, RMAT)

    ' Only the translation row of the product is read back, because PMAT carried the point as a
    ' pure translation.
    VertexOut.X = DMAT.M41
    VertexOut.Y = DMAT.M42
    VertexOut.Z = DMAT.M43

    Return VertexOut
  End Function

  ''' <summary>
  ''' Rotates the first Anzahl vertices of VertexBuffer(BufferNummer) in place about Mittelpunkt.
  ''' Each vertex goes through DreheVertex with the same mode and angle. An Anzahl of zero or less
  ''' only locks and unlocks the buffer. An Anzahl larger than the buffer's vertex count throws from
  ''' the array indexing.
  ''' </summary>
  Public Sub DreheVertexBuffer(ByVal MODE As ROTATEMODE, ByVal Mittelpunkt As Vector3, ByVal Winkel As Integer, ByVal Anzahl As Integer, ByVal BufferNummer As Byte)
    Dim BufferOut() As CustomVertex.PositionNormalTextured
    ' Offset 0 locks the buffer from its start. The returned array is edited in place, and the
    ' edits take effect in the buffer at Unlock.
    BufferOut = VertexBuffer(BufferNummer).Lock(0, LockFlags.None)

    Dim i As Integer, Temp As New CustomVertex.PositionNormalTextured
    ' Indices 0 to Anzahl-1 are processed, so vertices beyond Anzahl keep their current positions.
    For i = 0 To Anzahl - 1
      Temp = DreheVertex(MODE, Mittelpunkt, Winkel, BufferOut(i))
      BufferOut(i) = Temp
    Next i

    ' Unlock must follow the loop. It hands the edited vertices back to Direct3D, and the buffer
    ' cannot be drawn while it is still locked.
    VertexBuffer(BufferNummer).Unlock()
    BufferOut = Nothing
    Temp = Nothing
  End Sub


  ''' <summary>
  ''' Copies position, normal and texture coordinates from StartVertex into
  ''' VertexBuffer(BufferNummer), element by element at the same index in both arrays. Buffer
  ''' entries outside the copied range are not written here, so several calls can fill different
  ''' slices of one buffer.
  ''' </summary>
  Public Sub ÜbergabeDrawPrimitive(ByVal StartVertex() As D3DVERTEX, ByVal startCount As Integer, ByVal primitiveCount As Integer, ByVal BufferNummer As Byte)
    Dim i As Integer, BufferOut() As CustomVertex.PositionNormalTextured
    BufferOut = VertexBuffer(BufferNummer).Lock(0, LockFlags.None)
    ' primitiveCount acts as an exclusive end index here, not as a count. For example, startCount
    ' 6 and primitiveCount 12 copy indices 6 to 11. If primitiveCount is not greater than
    ' startCount, nothing is copied. Both arrays must hold at least primitiveCount elements.
    For i = startCount To primitiveCount - 1
      BufferOut(i).X = StartVertex(i).X
      BufferOut(i).Y = StartVertex(i).Y
      BufferOut(i).Z = StartVertex(i).Z
      BufferOut(i).Nx = StartVertex(i).Nx
      BufferOut(i).Ny = StartVertex(i).Ny
      BufferOut(i).Nz = StartVertex(i).Nz
      BufferOut(i).Tu = StartVertex(i).Tu
      BufferOut(i).Tv = StartVertex(i).Tv
    Next i
    ' The buffer is unlocked after the copy, so the new data is only in place once the whole range
    ' has been written.
    VertexBuffer(BufferNummer).Unlock()

  End Sub


  ''' <summary>
  ''' Writes one triangle as three vertices at Vertex(Count) to Vertex(Count+2). All three share one
  ''' normal built from VNX, VNY and VNZ, and each vertex gets its own texture pair. The array must
  ''' already hold at least Count+3 elements, because it is only written, never resized.
  ''' </summary>
  Private Sub MakeDreieck(ByVal X1 As Single, ByVal Y1 As Single, ByVal Z1 As Single, _
                          ByVal X2 As Single, ByVal Y2 As Single, ByVal Z2 As Single, _
                          ByVal X3 As Single, ByVal Y3 As Single, ByVal Z3 As Single, _
                          ByVal VNX As AUSRICHTUNGC, _
                          ByVal VNY As AUSRICHTUNGC, _
                          ByVal VNZ As AUSRICHTUNG, _
                          ByVal VTU1 As AUSSCHNIT, _
                          ByVal VTV1 As AUSSCHNIT, _
                          ByVal VTU2 As AUSSCHNIT, _
                          ByVal VTV2 As AUSSCHNIT, _
                          ByVal VTU3 As AUSSCHNIT, _
                          ByVal VTV3 As AUSSCHNIT, _
                          ByRef Vertex() As D3DVERTEX, _
                          ByVal Count As Long _
                          )
    CreateD3DVertex(X1, Y1, Z1, VNX, VNY, VNZ, VTU1, VTV1, Vertex(Count + 0))
    CreateD3DVertex(X2, Y2, Z2, VNX, VNY, VNZ, VTU2, VTV2, Vertex(Count + 1))
    CreateD3DVertex(X3, Y3, Z3, VNX, VNY, VNZ, VTU3, VTV3, Vertex(Count + 2))


  End Sub


  ''' <summary>
  ''' Writes a quad as two triangles, corners 1-2-3 and 1-3-4, which takes six vertices at Count to
  ''' Count+5. Corners 1 and 3 are written twice. The corners must be given in order around the
  ''' quad's edge, or the two triangles overlap instead of tiling it. The texture corners are fixed:
  ''' corner 1 gets (0,1), corner 2 gets (0,0), corner 3 gets (1,0) and corner 4 gets (1,1), so the
  ''' whole texture maps once onto every quad.
  ''' </summary>
  Private Sub MakeRechteck(ByVal X1 As Single, ByVal Y1 As Single, ByVal Z1 As Single, _
                           ByVal X2 As Single, ByVal Y2 As Single, ByVal Z2 As Single, _
                           ByVal X3 As Single, ByVal Y3 As Single, ByVal Z3 As Single, _
                           ByVal X4 As Single, ByVal Y4 As Single, ByVal Z4 As Single, _
                           ByVal VNX As AUSRICHTUNGC, _
                           ByVal VNY As AUSRICHTUNGC, _
                           ByVal VNZ As AUSRICHTUNGC, _
                           ByRef Vertex() As D3DVERTEX, _
                           ByVal Count As Long _
                           )
    ' Rechteck besteht aus zwei Dreiecken
    CreateD3DVertex(X1, Y1, Z1, VNX, VNY, VNZ, 0, 1, Vertex(Count + 0))
    CreateD3DVertex(X2, Y2, Z2, VNX, VNY, VNZ, 0, 0, Vertex(Count + 1))
    CreateD3DVertex(X3, Y3, Z3, VNX, VNY, VNZ, 1, 0, Vertex(Count + 2))
    ' The second triangle reuses corners 1 and 3 in the same rotational direction as the first
    ' triangle, so both triangles face the same way for culling.
    CreateD3DVertex(X1, Y1, Z1, VNX, VNY, VNZ, 0, 1, Vertex(Count + 3))
    CreateD3DVertex(X3, Y3, Z3, VNX, VNY, VNZ, 1, 0, Vertex(Count + 4))
    CreateD3DVertex(X4, Y4, Z4, VNX, VNY, VNZ, 1, 1, Vertex(Count + 5))


  End Sub

  ''' <summary>
  ''' Writes a horizontal quad at height Y covering X to X+Länge and Z to Z+Breite. It uses the same
  ''' six-vertex split and texture corners as MakeRechteck. A supplies only the Y component of the
  ''' normal, and the other components are 0.
  ''' </summary>
  Private Sub MakePlattformRechteck(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal A As AUSRICHTUNGC, _
                               ByVal Länge As Single, _
                               ByVal Breite As Single, _
                               ByRef Vertex() As D3DVERTEX, _
                               ByVal Count As Long _
                               )
    ' Example: X=0, Z=0, Länge=2, Breite=1 gives corners (0,0), (0,1), (2,1), (2,0) in X/Z. The
    ' triangles are (0,0)-(0,1)-(2,1) and (0,0)-(2,1)-(2,0).
    CreateD3DVertex(X, Y, Z, 0, A, 0, 0, 1, Vertex(Count + 0))
    CreateD3DVertex(X, Y, Z + Breite, 0, A, 0, 0, 0, Vertex(Count + 1))
    CreateD3DVertex(X + Länge, Y, Z + Breite, 0, A, 0, 1, 0, Vertex(Count + 2))
    CreateD3DVertex(X, Y, Z, 0, A, 0, 0, 1, Vertex(Count + 3))
    CreateD3DVertex(X + Länge, Y, Z + Breite, 0, A, 0, 1, 0, Vertex(Count + 4))
    CreateD3DVertex(X + Länge, Y, Z, 0, A, 0, 1, 1, Vertex(Count + 5))
  End Sub

  ''' <summary>
  ''' Writes a vertical quad in the plane at fixed X, covering Y to Y+Höhe and Z to Z+Breite. A is
  ''' the normal's X component, and the Y and Z components are 0.
  ''' </summary>
  Private Sub MakeSeitenRechteck(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal A As AUSRICHTUNGC, _
                                 ByVal Breite As Single, _
                                 ByVal Höhe As Single, _
                                ByRef Vertex() As D3DVERTEX, _
                                ByVal Count As Long _
                                )
    'der Count bloibt vorbehalten wird aber hier auch verwendet
    CreateD3DVertex(X, Y, Z, A, 0, 0, 0, 1, Vertex(Count + 0))
    ' The corners go from the base (Y) up to Y+Höhe, across to Z+Breite, then back down. That is
    ' the same corner order MakeRechteck expects.
    CreateD3DVertex(X, Y + Höhe, Z, A, 0, 0, 0, 0, Vertex(Count + 1))
    CreateD3DVertex(X, Y + Höhe, Z + Breite, A, 0, 0, 1, 0, Vertex(Count + 2))
    CreateD3DVertex(X, Y, Z, A, 0, 0, 0, 1, Vertex(Count + 3))
    CreateD3DVertex(X, Y + Höhe, Z + Breite, A, 0, 0, 1, 0, Vertex(Count + 4))
    CreateD3DVertex(X, Y, Z + Breite, A, 0, 0, 1, 1, Vertex(Count + 5))
  End Sub


  ''' <summary>
  ''' Writes a vertical quad in the plane at fixed Z, covering X to X+Länge and Y to Y+Höhe. A is
  ''' the normal's Z component. Like the other quad helpers, it fills six vertices from Count.
  ''' </summary>
  Private Sub MakeBeschlagRechteck(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal A As AUSRICHTUNGC, _
                                  ByVal Länge As Single, _
                                  ByVal Höhe As Single, _
                                  ByRef Vertex() As D3DVERTEX, _
                                  ByVal Count As Long _
                                  )
    'oberer Beschlag
    CreateD3DVertex(X, Y, Z, 0, 0, A, 0, 1, Vertex(Count + 0))
    CreateD3DVertex(X, Y + Höhe, Z, 0, 0, A, 0, 0, Vertex(Count + 1))
    CreateD3DVertex(X + Länge, Y + Höhe, Z, 0, 0, A, 1, 0, Vertex(Count + 2))
    CreateD3DVertex(X, Y, Z, 0, 0, A, 0, 1, Vertex(Count + 3))
    CreateD3DVertex(X + Länge, Y + Höhe, Z, 0, 0, A, 1, 0, Vertex(Count + 4))
    CreateD3DVertex(X + Länge, Y, Z, 0, 0, A, 1, 1, Vertex(Count + 5))
  End Sub


  ''' <summary>
  ''' Writes a box with its minimum corner at (X,Y,Z) and size Länge×Höhe×Tiefe along X, Y and Z. It
  ''' takes 36 vertices in all, six per face, at Count to Count+35. The faces come in fixed order:
  ''' Z-min, Z-max, X-min, X-max, Y-min, Y-max. Each face's normal is the unit axis pointing away
  ''' from the box.
  ''' </summary>
  Private Sub MakeWürfel(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, _
                                  ByVal Länge As Single, _
                                  ByVal Höhe As Single, _
                                  ByVal Tiefe As Single, _
                                  ByRef Vertex() As D3DVERTEX, _
                                  ByVal Count As Long _
                                  )

    'vorne 
    CreateD3DVertex(X, Y, Z, 0, 0, -1, 0, 1, Vertex(Count + 0))
    ' Each face repeats the corner pattern of the single-quad helpers, with triangles (c1,c2,c3)
    ' and (c1,c3,c4). Each face also uses the same texture corners (0,1), (0,0), (1,0) and (1,1).
    CreateD3DVertex(X, Y + Höhe, Z, 0, 0, -1, 0, 0, Vertex(Count + 1))
    CreateD3DVertex(X + Länge, Y + Höhe, Z, 0, 0, -1, 1, 0, Vertex(Count + 2))
    CreateD3DVertex(X, Y, Z, 0, 0, -1, 0, 1, Vertex(Count + 3))
    CreateD3DVertex(X + Länge, Y + Höhe, Z, 0, 0, -1, 1, 0, Vertex(Count + 4))
    CreateD3DVertex(X + Länge, Y, Z, 0, 0, -1, 1, 1, Vertex(Count + 5))

    'hinten 
    CreateD3DVertex(X, Y, Z + Tiefe, 0, 0, 1, 0, 1, Vertex(Count + 6))
    CreateD3DVertex(X, Y + Höhe, Z + Tiefe, 0, 0, 1, 0, 0, Vertex(Count + 7))
    CreateD3DVertex(X + Länge, Y + Höhe, Z + Tiefe, 0, 0, 1, 1, 0, Vertex(Count + 8))
    CreateD3DVertex(X, Y, Z + Tiefe, 0, 0, 1, 0, 1, Vertex(Count + 9))
    CreateD3DVertex(X + Länge, Y + Höhe, Z + Tiefe, 0, 0, 1, 1, 0, Vertex(Count + 10))
    CreateD3DVertex(X + Länge, Y, Z + Tiefe, 0, 0, 1, 1, 1, Vertex(Count + 11))

    'links
    CreateD3DVertex(X, Y, Z, -1, 0, 0, 0, 1, Vertex(Count + 12))
    ' The X-min face lies in the plane X and spans Y and Z. It matches MakeSeitenRechteck with
    ' Breite=Tiefe.
    CreateD3DVertex(X, Y + Höhe, Z, -1, 0, 0, 0, 0, Vertex(Count + 13))
    CreateD3DVertex(X, Y + Höhe, Z + Tiefe, -1, 0, 0, 1, 0, Vertex(Count + 14))
    CreateD3DVertex(X, Y, Z, -1, 0, 0, 0, 1, Vertex(Count + 15))
    CreateD3DVertex(X, Y + Höhe, Z + Tiefe, -1, 0, 0, 1, 0, Vertex(Count + 16))
    CreateD3DVertex(X, Y, Z + Tiefe, -1, 0, 0, 1, 1, Vertex(Count + 17))

    'rechts
    CreateD3DVertex(X + Länge, Y, Z, 1, 0, 0, 0, 1, Vertex(Count + 18))
    CreateD3DVertex(X + Länge, Y + Höhe, Z, 1, 0, 0, 0, 0, Vertex(Count + 19))
    CreateD3DVertex(X + Länge, Y + Höhe, Z + Tiefe, 1, 0, 0, 1, 0, Vertex(Count + 20))
    CreateD3DVertex(X + Länge, Y, Z, 1, 0, 0, 0, 1, Vertex(Count + 21))
    CreateD3DVertex(X + Länge, Y + Höhe, Z + Tiefe, 1, 0, 0, 1, 0, Vertex(Count + 22))
    CreateD3DVertex(X + Länge, Y, Z + Tiefe, 1, 0, 0, 1, 1, Vertex(Count + 23))

    'unten
    CreateD3DVertex(X, Y, Z, 0, -1, 0, 0, 1, Vertex(Count + 24))
    ' The Y-min face spans X and Z in the plane Y. It matches MakePlattformRechteck with
    ' Breite=Tiefe.
    CreateD3DVertex(X, Y, Z + Tiefe, 0, -1, 0, 0, 0, Vertex(Count + 25))
    CreateD3DVertex(X + Länge, Y, Z + Tiefe, 0, -1, 0, 1, 0, Vertex(Count + 26))
    CreateD3DVertex(X, Y, Z, 0, -1, 0, 0, 1, Vertex(Count + 27))
    CreateD3DVertex(X + Länge, Y, Z + Tiefe, 0, -1, 0, 1, 0, Vertex(Count + 28))
    CreateD3DVertex(X + Länge, Y, Z, 0, -1, 0, 1, 1, Vertex(Count + 29))

    'oben 
    CreateD3DVertex(X, Y + Höhe, Z, 0, 1, 0, 0, 1, Vertex(Count + 30))
    CreateD3DVertex(X, Y + Höhe, Z + Tiefe, 0, 1, 0, 0, 0, Vertex(Count + 31))
    CreateD3DVertex(X + Länge, Y + Höhe, Z + Tiefe, 0, 1, 0, 1, 0, Vertex(Count + 32))
    CreateD3DVertex(X, Y + Höhe, Z, 0, 1, 0, 0, 1, Vertex(Count + 33))
    CreateD3DVertex(X + Länge, Y + Höhe, Z + Tiefe, 0, 1, 0, 1, 0, Vertex(Count + 34))
    CreateD3DVertex(X + Länge, Y + Höhe, Z, 0, 1, 0, 1, 1, Vertex(Count + 35))

  End Sub

  ''' <summary>
  ''' Approximates a ball inside the cube from (X,Y,Z) to (X+D,Y+D,Z+D). ViertelKG is D/3, so every
  ''' coordinate lands on a grid of thirds, and each cube edge and corner is cut off. The result is
  ''' 18 quads at Count+0 to Count+102 and 8 corner triangles at Count+108 to Count+129, which makes
  ''' 132 vertices. The array must therefore hold at least Count+132 elements. The term
  ''' Y+ViertelKG-ViertelKG is simply Y. Example: D=3 at the origin gives a first quad of (1,0,1),
  ''' (1,0,2), (2,0,2), (2,0,1), the centre third of the bottom face with normal built from Minus on
  ''' Y.
  ''' </summary>
  Private Sub MakeKugel(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, _
                        ByVal D As Single, _
                        ByRef Vertex() As D3DVERTEX, _
                        ByVal Count As Long _
                        )
    'Wichtig ist die Ausrichtung (links , rechts )

    'Sieht einigermaßen gut aus

    Dim ViertelKG As Single = D / 3
    'oben vorne
    MakeRechteck(X + ViertelKG, Y + ViertelKG - ViertelKG, Z + ViertelKG, X + ViertelKG, Y + ViertelKG - ViertelKG, Z + ViertelKG + ViertelKG, _
                 X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG, Z + ViertelKG + ViertelKG, X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG, Z + ViertelKG, _
                 AUSRICHTUNGC.Keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Keine, Vertex, Count + 0)

    ' This quad and the seven after it form a ring around the middle Z band, ViertelKG to
    ' 2·ViertelKG, going bottom, bevel, X-min side, bevel, top, then the X-max bevels and side.
    ' The normals mix two components, for example Minus/Minus for the bevel between the bottom and
    ' the X-min side.
    MakeRechteck(X + ViertelKG, Y + ViertelKG - ViertelKG, Z + ViertelKG, X + ViertelKG - ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG, _
                 X + ViertelKG - ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG + ViertelKG, X + ViertelKG, Y + ViertelKG - ViertelKG, Z + ViertelKG + ViertelKG, _
                 AUSRICHTUNGC.Minus, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Keine, Vertex, Count + 6)

    MakeRechteck(X + ViertelKG - ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG, X + ViertelKG - ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG, _
                 X + ViertelKG - ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG + ViertelKG, X + ViertelKG - ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG + ViertelKG, _
                 AUSRICHTUNGC.Minus, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Keine, Vertex, Count + 12)

    MakeRechteck(X + ViertelKG - ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG, X + ViertelKG, Y + ViertelKG - ViertelKG + 3 * ViertelKG, Z + ViertelKG, _
                 X + ViertelKG, Y + ViertelKG - ViertelKG + 3 * ViertelKG, Z + ViertelKG + ViertelKG, X + ViertelKG - ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG + ViertelKG, _
                 AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.Keine, Vertex, Count + 18)

    ' This is the centre third of the top face at Y+D, with normal built from Plus on Y. It
    ' mirrors the first quad.
    MakeRechteck(X + ViertelKG, Y + ViertelKG - ViertelKG + 3 * ViertelKG, Z + ViertelKG, X + ViertelKG, Y + ViertelKG - ViertelKG + 3 * ViertelKG, Z + ViertelKG + ViertelKG, _
                 X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + 3 * ViertelKG, Z + ViertelKG + ViertelKG, X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + 3 * ViertelKG, Z + ViertelKG, _
                 AUSRICHTUNGC.Keine, AUSRICHTUNGC.Plus, AUSRICHTUNGC.Keine, Vertex, Count + 24)

    'nach rechts oben 
    MakeRechteck(X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG, Z + ViertelKG, X + ViertelKG + 2 * ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG, _
                 X + ViertelKG + 2 * ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG + ViertelKG, X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG, Z + ViertelKG + ViertelKG, _
                 AUSRICHTUNGC.Plus, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Keine, Vertex, Count + 30)

    ' This is the X-max side of the middle band, at X+D, covering the middle thirds in Y and Z.
    MakeRechteck(X + ViertelKG + 2 * ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG, X + ViertelKG + 2 * ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG, _
                  X + ViertelKG + 2 * ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG + ViertelKG, _
                  X + ViertelKG + 2 * ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG + ViertelKG, _
                  AUSRICHTUNGC.Plus, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Keine, Vertex, Count + 36)

    MakeRechteck(X + ViertelKG + 2 * ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG, X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + 3 * ViertelKG, Z + ViertelKG, _
             X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + 3 * ViertelKG, Z + ViertelKG + ViertelKG, _
             X + ViertelKG + 2 * ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG + ViertelKG, _
             AUSRICHTUNGC.Plus, AUSRICHTUNGC.Plus, AUSRICHTUNGC.Keine, Vertex, Count + 42)

    ' von links unten nach rechts unten 
    MakeRechteck(X + ViertelKG, Y + ViertelKG - ViertelKG, Z + ViertelKG + ViertelKG, X + ViertelKG, Y + ViertelKG - ViertelKG + 1 * ViertelKG, Z + ViertelKG + 2 * ViertelKG, _
                 X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG + 2 * ViertelKG, X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG, Z + ViertelKG + ViertelKG, _
                  AUSRICHTUNGC.Keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, Vertex, Count + 48)

    ' This is the centre square of the Z-max face at Z+D. The quads before and after it bevel this
    ' face to the bottom and top.
    MakeRechteck(X + ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG + 2 * ViertelKG, X + ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG + 2 * ViertelKG, _
             X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG + 2 * ViertelKG, _
             X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG + 2 * ViertelKG, _
              AUSRICHTUNGC.Keine, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Plus, Vertex, Count + 54)

    ' This is the bevel from the Z-max face up to the top square, with normal built from Plus on Y
    ' and Plus on Z.
    MakeRechteck(X + ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG + 2 * ViertelKG, X + ViertelKG, Y + ViertelKG - ViertelKG + 3 * ViertelKG, Z + ViertelKG + ViertelKG, _
             X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + 3 * ViertelKG, Z + ViertelKG + ViertelKG, _
             X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG + 2 * ViertelKG, _
              AUSRICHTUNGC.Keine, AUSRICHTUNGC.Plus, AUSRICHTUNGC.Plus, Vertex, Count + 60)

    'nach links 
    MakeRechteck(X + ViertelKG - ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG + ViertelKG, X + ViertelKG - ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG + ViertelKG, _
             X + ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG + 2 * ViertelKG, _
             X + ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG + 2 * ViertelKG, _
             AUSRICHTUNGC.Minus, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Plus, Vertex, Count + 66)

    ' This is the bevel joining the Z-max face to the X-max side. The previous call is its mirror
    ' toward X-min.
    MakeRechteck(X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG + 2 * ViertelKG, X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG + 2 * ViertelKG, _
             X + ViertelKG + 2 * ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG + ViertelKG, _
             X + ViertelKG + 2 * ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG + ViertelKG, _
             AUSRICHTUNGC.Plus, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Plus, Vertex, Count + 72)

    'vorne
    MakeRechteck(X + ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG - ViertelKG, X + ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG - ViertelKG, _
             X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG - ViertelKG, _
             X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG - ViertelKG, _
             AUSRICHTUNGC.Keine, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Minus, Vertex, Count + 78)

    ' hinten 
    MakeRechteck(X + ViertelKG, Y + ViertelKG - ViertelKG, Z + ViertelKG, X + ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG - ViertelKG, _
             X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG - ViertelKG, _
             X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG, Z + ViertelKG, _
             AUSRICHTUNGC.Keine, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Minus, Vertex, Count + 84)
    ' This is the bevel from the Z-min face (Z) up to the top square. The preceding calls give the
    ' Z-min centre square and its lower bevel.
    MakeRechteck(X + ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG - ViertelKG, X + ViertelKG, Y + ViertelKG - ViertelKG + 3 * ViertelKG, Z + ViertelKG, _
             X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + 3 * ViertelKG, Z + ViertelKG, _
             X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG - ViertelKG, _
             AUSRICHTUNGC.Keine, AUSRICHTUNGC.Plus, AUSRICHTUNGC.Minus, Vertex, Count + 90)

    'links 
    MakeRechteck(X + ViertelKG - ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG, X + ViertelKG - ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG, _
             X + ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG - ViertelKG, _
             X + ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG - ViertelKG, _
             AUSRICHTUNGC.Minus, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Minus, Vertex, Count + 96)
    'rechts
    MakeRechteck(X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG - ViertelKG, X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG - ViertelKG, _
             X + ViertelKG + 2 * ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG, _
             X + ViertelKG + 2 * ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG, _
             AUSRICHTUNGC.Plus, AUSRICHTUNGC.Keine, AUSRICHTUNGC.Minus, Vertex, Count + 102)

    ' DREIECK
    MakeDreieck(X + ViertelKG, Y + ViertelKG - ViertelKG, Z + ViertelKG + ViertelKG, X + ViertelKG - ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG + ViertelKG, _
                X + ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG + 2 * ViertelKG, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Minus, AUSRICHTUNG.PlusAusrichtung, _
                AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Count + 108 + 0)

    ' Each corner triangle closes the gap where three bevels meet. Its normal takes a sign on all
    ' three axes, and its texture coordinates come from AUSSCHNIT values rather than the fixed
    ' quad corners. These four triangles are on the Z-max side; the second one is at X+D and Y.
    MakeDreieck(X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG, Z + ViertelKG + ViertelKG, X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG + 2 * ViertelKG, _
                X + ViertelKG + 2 * ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG + ViertelKG, AUSRICHTUNGC.Plus, AUSRICHTUNGC.Minus, AUSRICHTUNG.PlusAusrichtung, _
                 AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Count + 108 + 3)

    MakeDreieck(X + ViertelKG - ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG + ViertelKG, X + ViertelKG, Y + ViertelKG - ViertelKG + 3 * ViertelKG, Z + ViertelKG + ViertelKG, _
                 X + ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG + 2 * ViertelKG, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNG.PlusAusrichtung, _
                 AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Count + 108 + 6)

    MakeDreieck(X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG + 2 * ViertelKG, X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + 3 * ViertelKG, Z + ViertelKG + ViertelKG, _
             X + ViertelKG + 2 * ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG + ViertelKG, AUSRICHTUNGC.Plus, AUSRICHTUNGC.Plus, AUSRICHTUNG.PlusAusrichtung, _
                AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Count + 108 + 9)

    ' The last four triangles mirror the first four onto the Z-min side, using MinusAusrichtung
    ' for the Z component of the normal.
    MakeDreieck(X + ViertelKG, Y + ViertelKG - ViertelKG, Z + ViertelKG, X + ViertelKG - ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG, _
                X + ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG - ViertelKG, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Minus, AUSRICHTUNG.MinusAusrichtung, _
                AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Count + 108 + 12)

    MakeDreieck(X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG, Z + ViertelKG, X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG - ViertelKG, _
                X + ViertelKG + 2 * ViertelKG, Y + ViertelKG - ViertelKG + ViertelKG, Z + ViertelKG, AUSRICHTUNGC.Plus, AUSRICHTUNGC.Minus, AUSRICHTUNG.MinusAusrichtung, _
                AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Count + 108 + 15)

    MakeDreieck(X + ViertelKG - ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG, X + ViertelKG, Y + ViertelKG - ViertelKG + 3 * ViertelKG, Z + ViertelKG, _
                X + ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG - ViertelKG, AUSRICHTUNGC.Minus, AUSRICHTUNGC.Plus, AUSRICHTUNG.MinusAusrichtung, _
               AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Count + 108 + 18)

    MakeDreieck(X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG - ViertelKG, X + ViertelKG + ViertelKG, Y + ViertelKG - ViertelKG + 3 * ViertelKG, Z + ViertelKG, _
                    X + ViertelKG + 2 * ViertelKG, Y + ViertelKG - ViertelKG + 2 * ViertelKG, Z + ViertelKG, AUSRICHTUNGC.Plus, AUSRICHTUNGC.Plus, AUSRICHTUNG.MinusAusrichtung, _
                    AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Count + 108 + 21)
  End Sub


End Class
