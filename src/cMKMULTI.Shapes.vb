' Writes triangle-list vertices for simple solids into a caller-supplied D3DVERTEX array, starting
' at index Start and touching only a fixed run of slots per routine. Every routine ends in
' CreateD3DVertex calls, each taking a position, a normal, a U/V pair and the array element to
' fill. The general triangle and four-corner routines derive flat normals from ComputeNormal. The
' axis-aligned rectangles and the box use fixed unit normals whose sign Ausricht selects.
' MakeKugel builds its 26-face solid purely from calls to the quad and triangle routines. Callers
' size the array and advance Start themselves: the routines fill 3, 6, 6, 6, 6, 36 and 132 slots
' respectively.
Partial Public Class cMKMULTI
    ''' <summary>
    ''' Writes one triangle to Vertex(Start) through Vertex(Start+2), in the corner order given. The
    ''' U/V pair of each corner is passed straight through as AUSSCHNIT values, so the caller
    ''' chooses texture placement per corner.
    ''' </summary>
    Sub MakeDreieck(ByVal X1 As Single, ByVal Y1 As Single, ByVal Z1 As Single, ByVal X2 As Single, ByVal Y2 As Single, ByVal Z2 As Single, ByVal X3 As Single, ByVal Y3 As Single, ByVal Z3 As Single, ByVal VTU1 As AUSSCHNIT, ByVal VTV1 As AUSSCHNIT, ByVal VTU2 As AUSSCHNIT, ByVal VTV2 As AUSSCHNIT, ByVal VTU3 As AUSSCHNIT, ByVal VTV3 As AUSSCHNIT, ByRef Vertex() As D3DVERTEX, ByVal Start As Integer)
        Dim Normale As Microsoft.DirectX.Vector3
        Dim V1 As Microsoft.DirectX.Vector3
        V1.x = X1
        V1.y = Y1
        V1.z = Z1
        Dim V2 As Microsoft.DirectX.Vector3
        V2.x = X2
        V2.y = Y2
        V2.z = Z2
        Dim V3 As Microsoft.DirectX.Vector3
        V3.x = X3
        V3.y = Y3
        V3.z = Z3
        ' All three corners receive this one normal, so the triangle shades flat instead of
        ' blending with its neighbours; since it is derived from corners 1, 2, 3 in that order,
        ' swapping two corners may change its result.
        Normale = ComputeNormal(V1, V2, V3)
        Call CreateD3DVertex(X1, Y1, Z1, Normale.X, Normale.Y, Normale.Z, VTU1, VTV1, Vertex(Start + 0))
        Call CreateD3DVertex(X2, Y2, Z2, Normale.X, Normale.Y, Normale.Z, VTU2, VTV2, Vertex(Start + 1))
        Call CreateD3DVertex(X3, Y3, Z3, Normale.X, Normale.Y, Normale.Z, VTU3, VTV3, Vertex(Start + 2))
    End Sub
    ''' <summary>
    ''' Writes a four-corner quad as two triangles in six slots, Start..Start+5: corners 1-2-3, then
    ''' 1-3-4, splitting along the 1–3 diagonal. Corners must run in order around the perimeter; if
    ''' 1 and 3 are adjacent instead of opposite, the two triangles overlap rather than tiling the
    ''' quad. Texture coordinates are fixed, not passed in: corner 1 gets (0,1), 2 gets (0,0), 3
    ''' gets (1,0) and 4 gets (1,1), so one full texture spans the quad.
    ''' </summary>
    Sub MakeRechteck(ByVal X1 As Single, ByVal Y1 As Single, ByVal Z1 As Single, ByVal X2 As Single, ByVal Y2 As Single, ByVal Z2 As Single, ByVal X3 As Single, ByVal Y3 As Single, ByVal Z3 As Single, ByVal X4 As Single, ByVal Y4 As Single, ByVal Z4 As Single, ByRef Vertex() As D3DVERTEX, ByVal Start As Integer)
        Dim Normale As Microsoft.DirectX.Vector3
        Dim V1 As Microsoft.DirectX.Vector3
        V1.x = X1
        V1.y = Y1
        V1.z = Z1
        Dim V2 As Microsoft.DirectX.Vector3
        V2.x = X2
        V2.y = Y2
        V2.z = Z2
        Dim V3 As Microsoft.DirectX.Vector3
        V3.x = X3
        V3.y = Y3
        V3.z = Z3
        ' The first triangle's normal comes from corners 1, 2, 3; the second is computed
        ' separately below, so a non-planar quad shades as two visible facets.
        Normale = ComputeNormal(V1, V2, V3)
        Call CreateD3DVertex(X1, Y1, Z1, Normale.X, Normale.Y, Normale.Z, 0, 1, Vertex(Start + 0))
        Call CreateD3DVertex(X2, Y2, Z2, Normale.X, Normale.Y, Normale.Z, 0, 0, Vertex(Start + 1))
        Call CreateD3DVertex(X3, Y3, Z3, Normale.X, Normale.Y, Normale.Z, 1, 0, Vertex(Start + 2))
        ' V1..V3 are reloaded with corners 1, 3, 4 for the second triangle's normal; V1 receives
        ' the same values it already held.
        V1.x = X1
        V1.y = Y1
        V1.z = Z1
        V2.x = X3
        V2.y = Y3
        V2.z = Z3
        V3.x = X4
        V3.y = Y4
        V3.z = Z4
        ' For a planar quad both normals agree; for example, corners (0,0,0), (0,1,0), (1,1,0),
        ' (1,0,0) all lie in z=0, so both triangles get the same normal along Z.
        Normale = ComputeNormal(V1, V2, V3)
        ' Corners 1 and 3 repeat with the same U/V as in the first triangle, so the texture runs
        ' unbroken across the diagonal.
        Call CreateD3DVertex(X1, Y1, Z1, Normale.X, Normale.Y, Normale.Z, 0, 1, Vertex(Start + 3))
        Call CreateD3DVertex(X3, Y3, Z3, Normale.X, Normale.Y, Normale.Z, 1, 0, Vertex(Start + 4))
        Call CreateD3DVertex(X4, Y4, Z4, Normale.X, Normale.Y, Normale.Z, 1, 1, Vertex(Start + 5))
    End Sub
    ''' <summary>
    ''' Horizontal rectangle in the plane at height Y, spanning X..X+Länge and Z..Z+Breite, in six
    ''' slots from Start. For example, X=0, Y=2, Z=0, Länge=4, Breite=3 gives corners (0,2,0),
    ''' (0,2,3), (4,2,3), (4,2,0). A negative Länge or Breite mirrors the rectangle to the other
    ''' side of (X,Z).
    ''' </summary>
    Sub MakePlattformRechteck(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal Länge As Single, ByVal Breite As Single, ByRef Vertex() As D3DVERTEX, ByVal Start As Integer, ByVal Ausricht As Boolean)
        If Ausricht = False Then
            ' Triangles are (X,Z)→(X,Z+Breite)→(X+Länge,Z+Breite) and
            ' (X,Z)→(X+Länge,Z+Breite)→(X+Länge,Z), split on that diagonal; (X,Z) maps to U/V
            ' (0,1) and the far corner to (1,0). The normal is +Y here.
            Call CreateD3DVertex(X, Y, Z, 0, 1, 0, 0, 1, Vertex(Start + 0))
            Call CreateD3DVertex(X, Y, Z + Breite, 0, 1, 0, 0, 0, Vertex(Start + 1))
            Call CreateD3DVertex(X + Länge, Y, Z + Breite, 0, 1, 0, 1, 0, Vertex(Start + 2))
            Call CreateD3DVertex(X, Y, Z, 0, 1, 0, 0, 1, Vertex(Start + 3))
            Call CreateD3DVertex(X + Länge, Y, Z + Breite, 0, 1, 0, 1, 0, Vertex(Start + 4))
            Call CreateD3DVertex(X + Länge, Y, Z, 0, 1, 0, 1, 1, Vertex(Start + 5))
        Else
            ' Same positions, order and U/V as the other branch; only the normal's Y sign is
            ' negated, and the triangle winding is not reversed.
            Call CreateD3DVertex(X, Y, Z, 0, -1, 0, 0, 1, Vertex(Start + 0))
            Call CreateD3DVertex(X, Y, Z + Breite, 0, -1, 0, 0, 0, Vertex(Start + 1))
            Call CreateD3DVertex(X + Länge, Y, Z + Breite, 0, -1, 0, 1, 0, Vertex(Start + 2))
            Call CreateD3DVertex(X, Y, Z, 0, -1, 0, 0, 1, Vertex(Start + 3))
            Call CreateD3DVertex(X + Länge, Y, Z + Breite, 0, -1, 0, 1, 0, Vertex(Start + 4))
            Call CreateD3DVertex(X + Länge, Y, Z, 0, -1, 0, 1, 1, Vertex(Start + 5))
        End If
    End Sub
    ''' <summary>
    ''' Vertical rectangle in the plane at X, spanning Y..Y+Höhe and Z..Z+Breite, in six slots from
    ''' Start, split on the diagonal from (Y,Z) to (Y+Höhe,Z+Breite). U grows with Z, while V is 1
    ''' at Y and 0 at Y+Höhe, so the texture's top row sits at the rectangle's top edge. The normal
    ''' is +X when Ausricht is False.
    ''' </summary>
    Sub MakeSeitenRechteck(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal Breite As Single, ByVal Höhe As Single, ByRef Vertex() As D3DVERTEX, ByVal Start As Integer, ByVal Ausricht As Boolean)
        If Ausricht = False Then
            Call CreateD3DVertex(X, Y, Z, 1, 0, 0, 0, 1, Vertex(Start + 0))
            Call CreateD3DVertex(X, Y + Höhe, Z, 1, 0, 0, 0, 0, Vertex(Start + 1))
            Call CreateD3DVertex(X, Y + Höhe, Z + Breite, 1, 0, 0, 1, 0, Vertex(Start + 2))
            Call CreateD3DVertex(X, Y, Z, 1, 0, 0, 0, 1, Vertex(Start + 3))
            Call CreateD3DVertex(X, Y + Höhe, Z + Breite, 1, 0, 0, 1, 0, Vertex(Start + 4))
            Call CreateD3DVertex(X, Y, Z + Breite, 1, 0, 0, 1, 1, Vertex(Start + 5))
        Else
            ' Only the normal flips to -X; positions, order and U/V match the other branch.
            Call CreateD3DVertex(X, Y, Z, -1, 0, 0, 0, 1, Vertex(Start + 0))
            Call CreateD3DVertex(X, Y + Höhe, Z, -1, 0, 0, 0, 0, Vertex(Start + 1))
            Call CreateD3DVertex(X, Y + Höhe, Z + Breite, -1, 0, 0, 1, 0, Vertex(Start + 2))
            Call CreateD3DVertex(X, Y, Z, -1, 0, 0, 0, 1, Vertex(Start + 3))
            Call CreateD3DVertex(X, Y + Höhe, Z + Breite, -1, 0, 0, 1, 0, Vertex(Start + 4))
            Call CreateD3DVertex(X, Y, Z + Breite, -1, 0, 0, 1, 1, Vertex(Start + 5))
        End If
    End Sub
    ''' <summary>
    ''' Vertical rectangle in the plane at Z, spanning X..X+Länge and Y..Y+Höhe, in six slots from
    ''' Start. U grows with X and V runs from 1 at Y to 0 at Y+Höhe. The normal is +Z when Ausricht
    ''' is False and -Z otherwise, with vertex order unchanged.
    ''' </summary>
    Sub MakeBeschlagRechteck(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal Länge As Single, ByVal Höhe As Single, ByRef Vertex() As D3DVERTEX, ByVal Start As Integer, ByVal Ausricht As Boolean)
        If Ausricht = False Then
            Call CreateD3DVertex(X, Y, Z, 0, 0, 1, 0, 1, Vertex(Start + 0))
            Call CreateD3DVertex(X, Y + Höhe, Z, 0, 0, 1, 0, 0, Vertex(Start + 1))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z, 0, 0, 1, 1, 0, Vertex(Start + 2))
            Call CreateD3DVertex(X, Y, Z, 0, 0, 1, 0, 1, Vertex(Start + 3))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z, 0, 0, 1, 1, 0, Vertex(Start + 4))
            Call CreateD3DVertex(X + Länge, Y, Z, 0, 0, 1, 1, 1, Vertex(Start + 5))
        Else
            Call CreateD3DVertex(X, Y, Z, 0, 0, -1, 0, 1, Vertex(Start + 0))
            Call CreateD3DVertex(X, Y + Höhe, Z, 0, 0, -1, 0, 0, Vertex(Start + 1))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z, 0, 0, -1, 1, 0, Vertex(Start + 2))
            Call CreateD3DVertex(X, Y, Z, 0, 0, -1, 0, 1, Vertex(Start + 3))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z, 0, 0, -1, 1, 0, Vertex(Start + 4))
            Call CreateD3DVertex(X + Länge, Y, Z, 0, 0, -1, 1, 1, Vertex(Start + 5))
        End If
    End Sub
    ''' <summary>
    ''' Axis-aligned box from (X,Y,Z) to (X+Länge,Y+Höhe,Z+Tiefe), written as six faces of six
    ''' vertices each, Start..Start+35. The faces come in fixed order: at Z, at Z+Tiefe, at X, at
    ''' X+Länge, at Y, at Y+Höhe. With positive sizes and Ausricht False, every normal points into
    ''' the box (the face at Z gets +Z, toward Z+Tiefe); True negates each one, so all point
    ''' outward.
    ''' </summary>
    Sub MakeWürfel(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal Länge As Single, ByVal Höhe As Single, ByVal Tiefe As Single, ByRef Vertex() As D3DVERTEX, ByVal Start As Integer, ByVal Ausricht As Boolean)
        If Ausricht = False Then
            ' This first face holds exactly the six vertices
            ' MakeBeschlagRechteck(X,Y,Z,Länge,Höhe,…,False) would write; the faces at X and Y
            ' likewise match MakeSeitenRechteck and MakePlattformRechteck with Breite set to
            ' Tiefe.
            Call CreateD3DVertex(X, Y, Z, 0, 0, 1, 0, 1, Vertex(Start + 0))
            Call CreateD3DVertex(X, Y + Höhe, Z, 0, 0, 1, 0, 0, Vertex(Start + 1))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z, 0, 0, 1, 1, 0, Vertex(Start + 2))
            Call CreateD3DVertex(X, Y, Z, 0, 0, 1, 0, 1, Vertex(Start + 3))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z, 0, 0, 1, 1, 0, Vertex(Start + 4))
            Call CreateD3DVertex(X + Länge, Y, Z, 0, 0, 1, 1, 1, Vertex(Start + 5))

            ' The first face's corners shifted by Tiefe along Z, in the same order and with the
            ' same U/V; only the normal's sign differs.
            Call CreateD3DVertex(X, Y, Z + Tiefe, 0, 0, -1, 0, 1, Vertex(Start + 6))
            Call CreateD3DVertex(X, Y + Höhe, Z + Tiefe, 0, 0, -1, 0, 0, Vertex(Start + 7))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z + Tiefe, 0, 0, -1, 1, 0, Vertex(Start + 8))
            Call CreateD3DVertex(X, Y, Z + Tiefe, 0, 0, -1, 0, 1, Vertex(Start + 9))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z + Tiefe, 0, 0, -1, 1, 0, Vertex(Start + 10))
            Call CreateD3DVertex(X + Länge, Y, Z + Tiefe, 0, 0, -1, 1, 1, Vertex(Start + 11))

            ' Face at X; the rectangle runs along Z to Z+Tiefe and up to Y+Höhe, with U following
            ' Z.
            Call CreateD3DVertex(X, Y, Z, 1, 0, 0, 0, 1, Vertex(Start + 12))
            Call CreateD3DVertex(X, Y + Höhe, Z, 1, 0, 0, 0, 0, Vertex(Start + 13))
            Call CreateD3DVertex(X, Y + Höhe, Z + Tiefe, 1, 0, 0, 1, 0, Vertex(Start + 14))
            Call CreateD3DVertex(X, Y, Z, 1, 0, 0, 0, 1, Vertex(Start + 15))
            Call CreateD3DVertex(X, Y + Höhe, Z + Tiefe, 1, 0, 0, 1, 0, Vertex(Start + 16))
            Call CreateD3DVertex(X, Y, Z + Tiefe, 1, 0, 0, 1, 1, Vertex(Start + 17))

            ' Same corners as the face at X, moved to X+Länge, with the normal reversed.
            Call CreateD3DVertex(X + Länge, Y, Z, -1, 0, 0, 0, 1, Vertex(Start + 18))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z, -1, 0, 0, 0, 0, Vertex(Start + 19))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z + Tiefe, -1, 0, 0, 1, 0, Vertex(Start + 20))
            Call CreateD3DVertex(X + Länge, Y, Z, -1, 0, 0, 0, 1, Vertex(Start + 21))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z + Tiefe, -1, 0, 0, 1, 0, Vertex(Start + 22))
            Call CreateD3DVertex(X + Länge, Y, Z + Tiefe, -1, 0, 0, 1, 1, Vertex(Start + 23))

            ' Bottom face at Y; U follows X, and V is 1 at Z and 0 at Z+Tiefe.
            Call CreateD3DVertex(X, Y, Z, 0, 1, 0, 0, 1, Vertex(Start + 24))
            Call CreateD3DVertex(X, Y, Z + Tiefe, 0, 1, 0, 0, 0, Vertex(Start + 25))
            Call CreateD3DVertex(X + Länge, Y, Z + Tiefe, 0, 1, 0, 1, 0, Vertex(Start + 26))
            Call CreateD3DVertex(X, Y, Z, 0, 1, 0, 0, 1, Vertex(Start + 27))
            Call CreateD3DVertex(X + Länge, Y, Z + Tiefe, 0, 1, 0, 1, 0, Vertex(Start + 28))
            Call CreateD3DVertex(X + Länge, Y, Z, 0, 1, 0, 1, 1, Vertex(Start + 29))

            ' Top face at Y+Höhe, a copy of the bottom face raised by Höhe with the normal
            ' reversed.
            Call CreateD3DVertex(X, Y + Höhe, Z, 0, -1, 0, 0, 1, Vertex(Start + 30))
            Call CreateD3DVertex(X, Y + Höhe, Z + Tiefe, 0, -1, 0, 0, 0, Vertex(Start + 31))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z + Tiefe, 0, -1, 0, 1, 0, Vertex(Start + 32))
            Call CreateD3DVertex(X, Y + Höhe, Z, 0, -1, 0, 0, 1, Vertex(Start + 33))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z + Tiefe, 0, -1, 0, 1, 0, Vertex(Start + 34))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z, 0, -1, 0, 1, 1, Vertex(Start + 35))
        Else
            ' Every normal below is the negation of its counterpart above, while positions, order
            ' and U/V stay identical. Each face keeps its slot range in both branches; for
            ' example, the face at Y+Höhe always occupies Start+30..Start+35.
            Call CreateD3DVertex(X, Y, Z, 0, 0, -1, 0, 1, Vertex(Start + 0))
            Call CreateD3DVertex(X, Y + Höhe, Z, 0, 0, -1, 0, 0, Vertex(Start + 1))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z, 0, 0, -1, 1, 0, Vertex(Start + 2))
            Call CreateD3DVertex(X, Y, Z, 0, 0, -1, 0, 1, Vertex(Start + 3))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z, 0, 0, -1, 1, 0, Vertex(Start + 4))
            Call CreateD3DVertex(X + Länge, Y, Z, 0, 0, -1, 1, 1, Vertex(Start + 5))

            Call CreateD3DVertex(X, Y, Z + Tiefe, 0, 0, 1, 0, 1, Vertex(Start + 6))
            Call CreateD3DVertex(X, Y + Höhe, Z + Tiefe, 0, 0, 1, 0, 0, Vertex(Start + 7))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z + Tiefe, 0, 0, 1, 1, 0, Vertex(Start + 8))
            Call CreateD3DVertex(X, Y, Z + Tiefe, 0, 0, 1, 0, 1, Vertex(Start + 9))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z + Tiefe, 0, 0, 1, 1, 0, Vertex(Start + 10))
            Call CreateD3DVertex(X + Länge, Y, Z + Tiefe, 0, 0, 1, 1, 1, Vertex(Start + 11))

            Call CreateD3DVertex(X, Y, Z, -1, 0, 0, 0, 1, Vertex(Start + 12))
            Call CreateD3DVertex(X, Y + Höhe, Z, -1, 0, 0, 0, 0, Vertex(Start + 13))
            Call CreateD3DVertex(X, Y + Höhe, Z + Tiefe, -1, 0, 0, 1, 0, Vertex(Start + 14))
            Call CreateD3DVertex(X, Y, Z, -1, 0, 0, 0, 1, Vertex(Start + 15))
            Call CreateD3DVertex(X, Y + Höhe, Z + Tiefe, -1, 0, 0, 1, 0, Vertex(Start + 16))
            Call CreateD3DVertex(X, Y, Z + Tiefe, -1, 0, 0, 1, 1, Vertex(Start + 17))

            Call CreateD3DVertex(X + Länge, Y, Z, 1, 0, 0, 0, 1, Vertex(Start + 18))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z, 1, 0, 0, 0, 0, Vertex(Start + 19))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z + Tiefe, 1, 0, 0, 1, 0, Vertex(Start + 20))
            Call CreateD3DVertex(X + Länge, Y, Z, 1, 0, 0, 0, 1, Vertex(Start + 21))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z + Tiefe, 1, 0, 0, 1, 0, Vertex(Start + 22))
            Call CreateD3DVertex(X + Länge, Y, Z + Tiefe, 1, 0, 0, 1, 1, Vertex(Start + 23))

            Call CreateD3DVertex(X, Y, Z, 0, -1, 0, 0, 1, Vertex(Start + 24))
            Call CreateD3DVertex(X, Y, Z + Tiefe, 0, -1, 0, 0, 0, Vertex(Start + 25))
            Call CreateD3DVertex(X + Länge, Y, Z + Tiefe, 0, -1, 0, 1, 0, Vertex(Start + 26))
            Call CreateD3DVertex(X, Y, Z, 0, -1, 0, 0, 1, Vertex(Start + 27))
            Call CreateD3DVertex(X + Länge, Y, Z + Tiefe, 0, -1, 0, 1, 0, Vertex(Start + 28))
            Call CreateD3DVertex(X + Länge, Y, Z, 0, -1, 0, 1, 1, Vertex(Start + 29))

            Call CreateD3DVertex(X, Y + Höhe, Z, 0, 1, 0, 0, 1, Vertex(Start + 30))
            Call CreateD3DVertex(X, Y + Höhe, Z + Tiefe, 0, 1, 0, 0, 0, Vertex(Start + 31))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z + Tiefe, 0, 1, 0, 1, 0, Vertex(Start + 32))
            Call CreateD3DVertex(X, Y + Höhe, Z, 0, 1, 0, 0, 1, Vertex(Start + 33))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z + Tiefe, 0, 1, 0, 1, 0, Vertex(Start + 34))
            Call CreateD3DVertex(X + Länge, Y + Höhe, Z, 0, 1, 0, 1, 1, Vertex(Start + 35))
        End If
    End Sub
    ''' <summary>
    ''' Builds a closed 26-face solid inside the cube from (X,Y,Z) to (X+D,Y+D,Z+D), with the cube
    ''' cut into thirds of size W. There are six W×W squares centred on the cube's faces, twelve
    ''' quads bevelling its edges and eight triangles cutting its corners. The 18 quads take 108
    ''' slots (Start..Start+107) and the 8 triangles take 24 more (Start+108..Start+131), so the
    ''' array must reach index Start+131. Normals come from MakeRechteck and MakeDreieck, so their
    ''' direction follows each call's corner order.
    ''' </summary>
    Sub MakeKugel(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal D As Single, ByRef Vertex() As D3DVERTEX, ByVal Start As Integer)
        Dim W As Single
        ' In the calls below, the recurring "Y + W - W" equals Y up to Single rounding, as do "X +
        ' W - W" for X and "Z + W - W" for Z, so every offset is 0, W, 2W or 3W. With D=3, W=1 and
        ' the corners land on whole-number offsets 0 to 3.
        W = D / 3
        ' Bottom square at offset 0 on Y; in W units its corners are (1,0,1), (1,0,2), (2,0,2),
        ' (2,0,1).
        Call MakeRechteck(X + W, Y + W - W, Z + W, X + W, Y + W - W, Z + W + W, X + W + W, Y + W - W, Z + W + W, X + W + W, Y + W - W, Z + W, Vertex, Start + 0)

        ' This and the following seven quads form the ring around the Z axis between Z+W and Z+2W:
        ' bevel (1,0)→(0,1) in X/Y, left square at X, bevel to the top, top square at Y+3W, then
        ' the mirrored right side.
        Call MakeRechteck(X + W, Y + W - W, Z + W, X + W - W, Y + W - W + W, Z + W, X + W - W, Y + W - W + W, Z + W + W, X + W, Y + W - W, Z + W + W, Vertex, Start + 6)
        Call MakeRechteck(X + W - W, Y + W - W + W, Z + W, X + W - W, Y + W - W + 2 * W, Z + W, X + W - W, Y + W - W + 2 * W, Z + W + W, X + W - W, Y + W - W + W, Z + W + W, Vertex, Start + 12)
        Call MakeRechteck(X + W - W, Y + W - W + 2 * W, Z + W, X + W, Y + W - W + 3 * W, Z + W, X + W, Y + W - W + 3 * W, Z + W + W, X + W - W, Y + W - W + 2 * W, Z + W + W, Vertex, Start + 18)

        Call MakeRechteck(X + W, Y + W - W + 3 * W, Z + W, X + W, Y + W - W + 3 * W, Z + W + W, X + W + W, Y + W - W + 3 * W, Z + W + W, X + W + W, Y + W - W + 3 * W, Z + W, Vertex, Start + 24)
        Call MakeRechteck(X + W + W, Y + W - W, Z + W, X + W + 2 * W, Y + W - W + W, Z + W, X + W + 2 * W, Y + W - W + W, Z + W + W, X + W + W, Y + W - W, Z + W + W, Vertex, Start + 30)
        Call MakeRechteck(X + W + 2 * W, Y + W - W + W, Z + W, X + W + 2 * W, Y + W - W + 2 * W, Z + W, X + W + 2 * W, Y + W - W + 2 * W, Z + W + W, X + W + 2 * W, Y + W - W + W, Z + W + W, Vertex, Start + 36)

        Call MakeRechteck(X + W + 2 * W, Y + W - W + 2 * W, Z + W, X + W + W, Y + W - W + 3 * W, Z + W, X + W + W, Y + W - W + 3 * W, Z + W + W, X + W + 2 * W, Y + W - W + 2 * W, Z + W + W, Vertex, Start + 42)
        ' Back ring at Z+2W..Z+3W: bottom bevel (1,0,2)→(1,1,3), back square at Z+3W, top bevel,
        ' then left and right bevels joining the side squares.
        Call MakeRechteck(X + W, Y + W - W, Z + W + W, X + W, Y + W - W + 1 * W, Z + W + 2 * W, X + W + W, Y + W - W + W, Z + W + 2 * W, X + W + W, Y + W - W, Z + W + W, Vertex, Start + 48)
        Call MakeRechteck(X + W, Y + W - W + W, Z + W + 2 * W, X + W, Y + W - W + 2 * W, Z + W + 2 * W, X + W + W, Y + W - W + 2 * W, Z + W + 2 * W, X + W + W, Y + W - W + W, Z + W + 2 * W, Vertex, Start + 54)

        Call MakeRechteck(X + W, Y + W - W + 2 * W, Z + W + 2 * W, X + W, Y + W - W + 3 * W, Z + W + W, X + W + W, Y + W - W + 3 * W, Z + W + W, X + W + W, Y + W - W + 2 * W, Z + W + 2 * W, Vertex, Start + 60)
        Call MakeRechteck(X + W - W, Y + W - W + W, Z + W + W, X + W - W, Y + W - W + 2 * W, Z + W + W, X + W, Y + W - W + 2 * W, Z + W + 2 * W, X + W, Y + W - W + W, Z + W + 2 * W, Vertex, Start + 66)
        Call MakeRechteck(X + W + W, Y + W - W + W, Z + W + 2 * W, X + W + W, Y + W - W + 2 * W, Z + W + 2 * W, X + W + 2 * W, Y + W - W + 2 * W, Z + W + W, X + W + 2 * W, Y + W - W + W, Z + W + W, Vertex, Start + 72)

        ' Front counterpart: square at offset 0 on Z, then bevels to the bottom, top, left and
        ' right squares, mirroring the back ring across the cube's middle.
        Call MakeRechteck(X + W, Y + W - W + W, Z + W - W, X + W, Y + W - W + 2 * W, Z + W - W, X + W + W, Y + W - W + 2 * W, Z + W - W, X + W + W, Y + W - W + W, Z + W - W, Vertex, Start + 78)
        Call MakeRechteck(X + W, Y + W - W, Z + W, X + W, Y + W - W + W, Z + W - W, X + W + W, Y + W - W + W, Z + W - W, X + W + W, Y + W - W, Z + W, Vertex, Start + 84)
        Call MakeRechteck(X + W, Y + W - W + 2 * W, Z + W - W, X + W, Y + W - W + 3 * W, Z + W, X + W + W, Y + W - W + 3 * W, Z + W, X + W + W, Y + W - W + 2 * W, Z + W - W, Vertex, Start + 90)

        Call MakeRechteck(X + W - W, Y + W - W + W, Z + W, X + W - W, Y + W - W + 2 * W, Z + W, X + W, Y + W - W + 2 * W, Z + W - W, X + W, Y + W - W + W, Z + W - W, Vertex, Start + 96)
        Call MakeRechteck(X + W + W, Y + W - W + W, Z + W - W, X + W + W, Y + W - W + 2 * W, Z + W - W, X + W + 2 * W, Y + W - W + 2 * W, Z + W, X + W + 2 * W, Y + W - W + W, Z + W, Vertex, Start + 102)

        ' Each triangle closes one cube corner where three bevel quads meet. This one joins
        ' (1,0,2), (0,1,2), (1,1,3) in W units, near corner (X,Y,Z+D); its sides are each √2·W
        ' long. Triangles sit three slots apart from Start+108.
        Call MakeDreieck(X + W, Y + W - W, Z + W + W, X + W - W, Y + W - W + W, Z + W + W, X + W, Y + W - W + W, Z + W + 2 * W, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Start + 108 + 0)
        Call MakeDreieck(X + W + W, Y + W - W, Z + W + W, X + W + W, Y + W - W + W, Z + W + 2 * W, X + W + 2 * W, Y + W - W + W, Z + W + W, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Start + 108 + 3)
        ' Triangles touching Y+3W use the AUSSCHNIT pattern (Ohne,MitteEnde), (Ohne,Ohne),
        ' (MitteEnde,Ohne). Those touching Y use (MitteEnde,MitteEnde), (Ohne,MitteEnde),
        ' (MitteEnde,Ohne).
        Call MakeDreieck(X + W - W, Y + W - W + 2 * W, Z + W + W, X + W, Y + W - W + 3 * W, Z + W + W, X + W, Y + W - W + 2 * W, Z + W + 2 * W, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Start + 108 + 6)
        Call MakeDreieck(X + W + W, Y + W - W + 2 * W, Z + W + 2 * W, X + W + W, Y + W - W + 3 * W, Z + W + W, X + W + 2 * W, Y + W - W + 2 * W, Z + W + W, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Start + 108 + 9)
        ' The front four corners mirror the back four, with Z offsets 2 and 3 replaced by 1 and 0;
        ' for example, (1,0,1), (0,1,1), (1,1,0) for the corner near (X,Y,Z).
        Call MakeDreieck(X + W, Y + W - W, Z + W, X + W - W, Y + W - W + W, Z + W, X + W, Y + W - W + W, Z + W - W, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Start + 108 + 12)
        Call MakeDreieck(X + W + W, Y + W - W, Z + W, X + W + W, Y + W - W + W, Z + W - W, X + W + 2 * W, Y + W - W + W, Z + W, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Start + 108 + 15)
        Call MakeDreieck(X + W - W, Y + W - W + 2 * W, Z + W, X + W, Y + W - W + 3 * W, Z + W, X + W, Y + W - W + 2 * W, Z + W - W, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Start + 108 + 18)
        Call MakeDreieck(X + W + W, Y + W - W + 2 * W, Z + W - W, X + W + W, Y + W - W + 3 * W, Z + W, X + W + 2 * W, Y + W - W + 2 * W, Z + W, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Start + 108 + 21)
    End Sub
End Class
