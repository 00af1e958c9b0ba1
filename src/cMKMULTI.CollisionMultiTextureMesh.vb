' Builds geometry, runs ray-triangle collision tests and drives two-stage multi-texturing for a
' Direct3D device held in MYDEVICE, alongside small helpers and camera accessors. MakeZylinder
' fills a caller's vertex array through MakeRechteck and MakeDreieck. The collision functions lock
' a VertexBuffer slot read-only and pass every three consecutive vertices as one triangle to
' Geometry.IntersectTri. The multi-texture path runs ErstelleMultiVertexBuffer first, then
' ErstelleVertexMulti or ÜbergabeDrawPrimitiveMulti to fill the buffer, then SetzeMultiTextur to
' configure stage 1, then PolygoneRedernMulti to draw, which resets stage 1 afterwards.
' ViewPositionX/Y/Z and mRotatedX/Y are shared by SetzeBetrachterView, the camera collision test
' and the cam properties.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Partial Public Class cMKMULTI

  '- Matrizen
  Private BackupWeltPositionX As Single, BackupWeltPositionY As Single, BackupWeltPositionZ As Single
  ''' <summary>
  ''' Win32 key-state query used only by Taste below; its Short result is tested for being nonzero.
  ''' </summary>
  Private Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Integer) As Short
  ''' <summary>
  ''' Filled by VertexBufferStrahlCollision with the hit data of the last triangle it found hit.
  ''' </summary>
  Private mCollisionDistanz As Single, mCollisionU As Single, mCollisionV As Single
  ''' <summary>
  ''' Receives IntersectInformation.FaceIndex of that last hit, converted to Single on assignment.
  ''' </summary>
  Private mCollisionFaceIndex As Single

  ''' <summary>
  ''' Writes an upright octagonal prism of height H whose footprint fits the D by D square starting
  ''' at (X, Z) on the XZ plane at height Y. It builds 18 quads first, six slots apart, then eight
  ''' corner triangles, three slots apart, so the calls use offsets Start through Start+131 in
  ''' Vertex.
  ''' </summary>
  Public Sub MakeZylinder(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal H As Single, ByVal D As Single, ByRef Vertex() As mModul.D3DVERTEX, ByVal Start As Integer)
    ' Diff splits D into thirds, so the grid lines lie at X, X+Diff, X+2*Diff and X+3*Diff (the
    ' same along Z). For example, D = 3 gives Diff = 1 and edges at X, X+1, X+2, X+3. Every Y +
    ' Diff - Diff below is just Y.
    Dim Diff As Single = D / 3

    ' The first quad is the centre bottom square. The following quads add the side strips, their
    ' top and bottom faces, the outer walls at the grid edges and the diagonal walls that cut the
    ' four corners.
    MakeRechteck(X + Diff, Y + Diff - Diff, Z + Diff, _
                 X + Diff, Y + Diff - Diff, Z + Diff + Diff, _
                 X + Diff + Diff, Y + Diff - Diff, Z + Diff + Diff, _
                 X + Diff + Diff, Y + Diff - Diff, Z + Diff, Vertex, Start + 0)
    ' UNTEN vorne
    MakeRechteck(X + Diff, Y + Diff - Diff, Z + Diff, _
                 X + Diff - Diff, Y + Diff - Diff, Z + Diff, _
                 X + Diff - Diff, Y + Diff - Diff, Z + Diff + Diff, _
                 X + Diff, Y + Diff - Diff, Z + Diff + Diff, Vertex, Start + (3 * 2))
    ' Seite rechts vorne
    MakeRechteck(X + Diff - Diff, Y + Diff - Diff, Z + Diff, _
                 X + Diff - Diff, Y + Diff - Diff + H, Z + Diff, _
                 X + Diff - Diff, Y + Diff - Diff + H, Z + Diff + Diff, _
                 X + Diff - Diff, Y + Diff - Diff, Z + Diff + Diff, Vertex, Start + (3 * 4))
    ' Seite hinten
    MakeRechteck(X + Diff - Diff, Y + Diff - Diff + H, Z + Diff, _
                 X + Diff, Y + Diff - Diff + H, Z + Diff, _
                 X + Diff, Y + Diff - Diff + H, Z + Diff + Diff, _
                 X + Diff - Diff, Y + Diff - Diff + H, Z + Diff + Diff, Vertex, Start + (3 * 6))
    ' oben vorne
    MakeRechteck(X + Diff, Y + Diff - Diff + H, Z + Diff, _
                 X + Diff, Y + Diff - Diff + H, Z + Diff + Diff, _
                 X + Diff + Diff, Y + Diff - Diff + H, Z + Diff + Diff, _
                 X + Diff + Diff, Y + Diff - Diff + H, Z + Diff, Vertex, Start + (3 * 8))
    ' Seite rechts vorne
    MakeRechteck(X + Diff + Diff, Y + Diff - Diff, Z + Diff, _
                 X + Diff + 2 * Diff, Y + Diff - Diff, Z + Diff, _
                 X + Diff + 2 * Diff, Y + Diff - Diff, Z + Diff + Diff, _
                 X + Diff + Diff, Y + Diff - Diff, Z + Diff + Diff, Vertex, Start + (3 * 10))
    ' Seite hinten
    MakeRechteck(X + Diff + 2 * Diff, Y + Diff - Diff, Z + Diff, _
                 X + Diff + 2 * Diff, Y + Diff - Diff + H, Z + Diff, _
                 X + Diff + 2 * Diff, Y + Diff - Diff + H, Z + Diff + Diff, _
                 X + Diff + 2 * Diff, Y + Diff - Diff, Z + Diff + Diff, Vertex, Start + (3 * 12))
    ' oben vorne
    MakeRechteck(X + Diff + 2 * Diff, Y + Diff - Diff + H, Z + Diff, _
                 X + Diff + Diff, Y + Diff - Diff + H, Z + Diff, _
                 X + Diff + Diff, Y + Diff - Diff + H, Z + Diff + Diff, _
                 X + Diff + 2 * Diff, Y + Diff - Diff + H, Z + Diff + Diff, Vertex, Start + (3 * 14))
    ' Seite hinten
    MakeRechteck(X + Diff, Y + Diff - Diff, Z + Diff + Diff, _
                 X + Diff, Y + Diff - Diff, Z + Diff + 2 * Diff, _
                 X + Diff + Diff, Y + Diff - Diff, Z + Diff + 2 * Diff, _
                 X + Diff + Diff, Y + Diff - Diff, Z + Diff + Diff, Vertex, Start + (3 * 16))
    ' unten vorne
    MakeRechteck(X + Diff, Y + Diff - Diff, Z + Diff + 2 * Diff, _
                 X + Diff, Y + Diff - Diff + H, Z + Diff + 2 * Diff, _
                 X + Diff + Diff, Y + Diff - Diff + H, Z + Diff + 2 * Diff, _
                 X + Diff + Diff, Y + Diff - Diff, Z + Diff + 2 * Diff, Vertex, Start + (3 * 18))
    ' Seite links vorne
    MakeRechteck(X + Diff, Y + Diff - Diff + H, Z + Diff + 2 * Diff, _
                 X + Diff, Y + Diff - Diff + H, Z + Diff + Diff, _
                 X + Diff + Diff, Y + Diff - Diff + H, Z + Diff + Diff, _
                 X + Diff + Diff, Y + Diff - Diff + H, Z + Diff + 2 * Diff, Vertex, Start + (3 * 20))
    ' Seite rechts vorne
    MakeRechteck(X + Diff - Diff, Y + Diff - Diff, Z + Diff + Diff, _
                 X + Diff - Diff, Y + Diff - Diff + H, Z + Diff + Diff, _
                 X + Diff, Y + Diff - Diff + H, Z + Diff + 2 * Diff, _
                 X + Diff, Y + Diff - Diff, Z + Diff + 2 * Diff, Vertex, Start + (3 * 22))
    ' hinten hoch
    MakeRechteck(X + Diff + Diff, Y + Diff - Diff, Z + Diff + 2 * Diff, _
                 X + Diff + Diff, Y + Diff - Diff + H, Z + Diff + 2 * Diff, _
                 X + Diff + 2 * Diff, Y + Diff - Diff + H, Z + Diff + Diff, _
                 X + Diff + 2 * Diff, Y + Diff - Diff, Z + Diff + Diff, Vertex, Start + (3 * 24))
    ' Seite links hinten
    '---------------------------------------------------------------------------------------------
    MakeRechteck(X + Diff, Y + Diff - Diff, Z + Diff - Diff, _
                 X + Diff, Y + Diff - Diff + H, Z + Diff - Diff, _
                 X + Diff + Diff, Y + Diff - Diff + H, Z + Diff - Diff, _
                 X + Diff + Diff, Y + Diff - Diff, Z + Diff - Diff, Vertex, Start + (3 * 26))
    ' unten vorne
    MakeRechteck(X + Diff, Y + Diff - Diff, Z + Diff, _
                 X + Diff, Y + Diff - Diff, Z + Diff - Diff, _
                 X + Diff + Diff, Y + Diff - Diff, Z + Diff - Diff, _
                 X + Diff + Diff, Y + Diff - Diff, Z + Diff, Vertex, Start + (3 * 28))
    ' Seite links vorne
    MakeRechteck(X + Diff, Y + Diff - Diff + H, Z + Diff - Diff, _
                 X + Diff, Y + Diff - Diff + H, Z + Diff, _
                 X + Diff + Diff, Y + Diff - Diff + H, Z + Diff, _
                 X + Diff + Diff, Y + Diff - Diff + H, Z + Diff - Diff, Vertex, Start + (3 * 30))
    ' oben vorne
    MakeRechteck(X + Diff - Diff, Y + Diff - Diff, Z + Diff, _
                 X + Diff - Diff, Y + Diff - Diff + H, Z + Diff, _
                 X + Diff, Y + Diff - Diff + H, Z + Diff - Diff, _
                 X + Diff, Y + Diff - Diff, Z + Diff - Diff, Vertex, Start + (3 * 32))
    ' Seite rechts vorne
    MakeRechteck(X + Diff + Diff, Y + Diff - Diff, Z + Diff - Diff, _
                 X + Diff + Diff, Y + Diff - Diff + H, Z + Diff - Diff, _
                 X + Diff + 2 * Diff, Y + Diff - Diff + H, Z + Diff, _
                 X + Diff + 2 * Diff, Y + Diff - Diff, Z + Diff, Vertex, Start + (3 * 34))
    ' hinten hoch

    MakeDreieck(X + Diff, Y + Diff - Diff, Z + Diff + Diff, _
              X + Diff - Diff, Y + Diff - Diff, Z + Diff + Diff, _
              X + Diff, Y + Diff - Diff, Z + Diff + 2 * Diff, _
              AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, _
              AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Start + (3 * 36) + 0)
    ' The corner triangles start at Start+108 (3*36). The first four lie at the Z+2*Diff side
    ' (bottom at Y, then top at Y+H), and the last four at the Z side. Together they close the
    ' floor and roof between the cut corners and the side strips.
    MakeDreieck(X + Diff + Diff, Y + Diff - Diff, Z + Diff + Diff, _
              X + Diff + Diff, Y + Diff - Diff, Z + Diff + 2 * Diff, _
              X + Diff + 2 * Diff, Y + Diff - Diff, Z + Diff + Diff, _
              AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, _
              AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Start + (3 * 36) + 3)
    ' hinten gescheiben
    MakeDreieck(X + Diff - Diff, Y + Diff - Diff + H, Z + Diff + Diff, _
                X + Diff, Y + Diff - Diff + H, Z + Diff + Diff, _
                X + Diff, Y + Diff - Diff + H, Z + Diff + 2 * Diff, _
                AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, _
                AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Start + (3 * 36) + 6)
    MakeDreieck(X + Diff + Diff, Y + Diff - Diff + H, Z + Diff + 2 * Diff, _
                X + Diff + Diff, Y + Diff - Diff + H, Z + Diff + Diff, _
                X + Diff + 2 * Diff, Y + Diff - Diff + H, Z + Diff + Diff, _
                AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, _
                AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Start + (3 * 36) + 9)
    ' vorne
    MakeDreieck(X + Diff, Y + Diff - Diff, Z + Diff, _
            X + Diff - Diff, Y + Diff - Diff, Z + Diff, _
            X + Diff, Y + Diff - Diff, Z + Diff - Diff, _
            AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, _
            AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Start + (3 * 36) + 12)
    MakeDreieck(X + Diff + Diff, Y + Diff - Diff, Z + Diff, _
              X + Diff + Diff, Y + Diff - Diff, Z + Diff - Diff, _
              X + Diff + 2 * Diff, Y + Diff - Diff, Z + Diff, _
              AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, _
              AUSSCHNIT.MitteEnde, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Start + (3 * 36) + 15)
    ' vorne gescheiben
    MakeDreieck(X + Diff - Diff, Y + Diff - Diff + H, Z + Diff, _
              X + Diff, Y + Diff - Diff + H, Z + Diff, _
              X + Diff, Y + Diff - Diff + H, Z + Diff - Diff, _
              AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, _
              AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Start + (3 * 36) + 18)
    ' This is the last top corner triangle. It ends at offset Start+131, the highest slot any call
    ' here uses.
    MakeDreieck(X + Diff + Diff, Y + Diff - Diff + H, Z + Diff - Diff, _
            X + Diff + Diff, Y + Diff - Diff + H, Z + Diff, _
            X + Diff + 2 * Diff, Y + Diff - Diff + H, Z + Diff, _
            AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, _
            AUSSCHNIT.Ohne, AUSSCHNIT.MitteEnde, AUSSCHNIT.Ohne, Vertex, Start + (3 * 36) + 21)

  End Sub

  ''' <summary>
  ''' Converts the angles from degrees to radians and places a point on a radius-100 scale: X =
  ''' 100cos(RollX), Z = 100sin(RollX), Y = 100cos(RollY). For example, RollX = 0 and RollY = 180
  ''' give (100, -100, 0). The result is not normalised, so its length can reach about 141.
  ''' </summary>
  Private Sub SetzeBetrachterView(ByVal RollX As Short, ByVal RollY As Short)
    ViewPositionY = (100 * Math.Cos(RollY / (180 / Math.PI)))
    ViewPositionX = (100 * Math.Cos(RollX / (180 / Math.PI)))
    ViewPositionZ = (100 * Math.Sin(RollX / (180 / Math.PI)))
  End Sub

  ''' <summary>
  ''' Returns True if any triangle in the buffer is hit, by TheView or by any of seven fixed
  ''' directions, with U &gt; 0, V &gt; 0 and 0 &lt; Dist &lt; 0.0005. Every triangle is still
  ''' tested after the first hit. Dist is compared raw, so its meaning depends on each direction
  ''' vector's length.
  ''' </summary>
  Public Function VertexStrahlCollisionCam(ByVal ThePosition As Microsoft.DirectX.Vector3, ByVal TheView As Microsoft.DirectX.Vector3, ByVal NummerVertexBuffer As Byte, ByVal AnzahlPolygone As Integer) As Boolean
    Dim backX As Single, backY As Single, backZ As Single
    Dim backRotatedX As Integer, backRotatedY As Integer
    Dim Int As Integer
    Dim Collision As Boolean
    Dim Kollision As Boolean
    Dim Punkt1, Punkt2, Punkt3 As CustomVertex.PositionNormalTextured
    Dim Info() As IntersectInformation
    Dim FaceS As Integer = 0
    ' Gives AnzahlPolygone + 1 entries, of which only indices 0 to AnzahlPolygone - 1 are used.
    ' All eight tests for one triangle write into the same Info(Int).
    ReDim Info(AnzahlPolygone)
    Kollision = False
    ' The view position and both rotation angles are saved here because SetzeBetrachterView
    ' overwrites the view fields inside the loop.
    backX = ViewPositionX
    backY = ViewPositionY
    backZ = ViewPositionZ
    backRotatedX = mRotatedX
    backRotatedY = mRotatedY
    Dim B() As CustomVertex.PositionNormalTextured
    '-Vertex lesen
    B = CType(VertexBuffer(NummerVertexBuffer).Lock(0, LockFlags.ReadOnly), CustomVertex.PositionNormalTextured())
    ' Vertices are read as a plain triangle list, so the buffer needs at least 3 * AnzahlPolygone
    ' vertices. With AnzahlPolygone = 0 the loop never runs and the function returns False.
    For Int = 0 To AnzahlPolygone - 1
      '- Punkte lesen
      Punkt1 = B(FaceS)
      Punkt2 = B(FaceS + 1)
      Punkt3 = B(FaceS + 2)
      ' The first ray uses the caller's TheView unchanged.
      Collision = Geometry.IntersectTri(Punkt1.GetPosition, Punkt2.GetPosition, Punkt3.GetPosition, ThePosition, TheView, Info(Int))
      If Collision = True Then
        ' Multiplying by 100 or 1000 does not change the sign, so these tests mean U > 0, V > 0
        ' and Dist > 0. The inner test means Dist < 0.0005.
        If Info(Int).U * 100 > 0 Then
          If Info(Int).V * 100 > 0 Then
            If Info(Int).Dist * 1000 > 0 Then
              If Info(Int).Dist * 1000 < 0.5 Then
                Kollision = True
              End If
            End If
          End If
        End If
      End If
      ' Besides TheView, seven more rays are cast from ThePosition. Three keep mRotatedX as RollX and
      ' set RollY to 0, 180 and 90. Four keep mRotatedY as RollY and set RollX to 0, 90, 180 and 270.
      ' Each call overwrites ViewPositionX/Y/Z, which is why they were saved above.
      SetzeBetrachterView(mRotatedX, 0)
      ' With RollY = 0, Y is 100, so this ray tilts upward.
      Collision = Geometry.IntersectTri(Punkt1.GetPosition, Punkt2.GetPosition, Punkt3.GetPosition, ThePosition, New Vector3(ViewPositionX, ViewPositionY, ViewPositionZ), Info(Int))
      If Collision = True Then
        If Info(Int).U * 100 > 0 Then
          If Info(Int).V * 100 > 0 Then
            If Info(Int).Dist * 1000 > 0 Then
              If Info(Int).Dist * 1000 < 0.5 Then
                Kollision = True
              End If
            End If
          End If
        End If
      End If
      ' With RollY = 180, Y is -100, so this ray tilts downward.
      SetzeBetrachterView(mRotatedX, 180)
      Collision = Geometry.IntersectTri(Punkt1.GetPosition, Punkt2.GetPosition, Punkt3.GetPosition, ThePosition, New Vector3(ViewPositionX, ViewPositionY, ViewPositionZ), Info(Int))
      If Collision = True Then
        If Info(Int).U * 100 > 0 Then
          If Info(Int).V * 100 > 0 Then
            If Info(Int).Dist * 1000 > 0 Then
              If Info(Int).Dist * 1000 < 0.5 Then
                Kollision = True
              End If
            End If
          End If
        End If
      End If
      ' With RollY = 90, Y is about 0, so this ray lies in the XZ plane along (cos mRotatedX, 0,
      ' sin mRotatedX).
      SetzeBetrachterView(mRotatedX, 90)
      Collision = Geometry.IntersectTri(Punkt1.GetPosition, Punkt2.GetPosition, Punkt3.GetPosition, ThePosition, New Vector3(ViewPositionX, ViewPositionY, ViewPositionZ), Info(Int))
      If Collision = True Then
        If Info(Int).U * 100 > 0 Then
          If Info(Int).V * 100 > 0 Then
            If Info(Int).Dist * 1000 > 0 Then
              If Info(Int).Dist * 1000 < 0.5 Then
                Kollision = True
              End If
            End If
          End If
        End If
      End If
      ' With RollX = 0 the direction is (100, 100cos(mRotatedY), 0).
      SetzeBetrachterView(0, mRotatedY)
      Collision = Geometry.IntersectTri(Punkt1.GetPosition, Punkt2.GetPosition, Punkt3.GetPosition, ThePosition, New Vector3(ViewPositionX, ViewPositionY, ViewPositionZ), Info(Int))
      If Collision = True Then
        If Info(Int).U * 100 > 0 Then
          If Info(Int).V * 100 > 0 Then
            If Info(Int).Dist * 1000 > 0 Then
              If Info(Int).Dist * 1000 < 0.5 Then
                Kollision = True
              End If
            End If
          End If
        End If
      End If
      ' With RollX = 90 the direction is about (0, 100cos(mRotatedY), 100).
      SetzeBetrachterView(90, mRotatedY)
      Collision = Geometry.IntersectTri(Punkt1.GetPosition, Punkt2.GetPosition, Punkt3.GetPosition, ThePosition, New Vector3(ViewPositionX, ViewPositionY, ViewPositionZ), Info(Int))
      If Collision = True Then
        If Info(Int).U * 100 > 0 Then
          If Info(Int).V * 100 > 0 Then
            If Info(Int).Dist * 1000 > 0 Then
              If Info(Int).Dist * 1000 < 0.5 Then
                Kollision = True
              End If
            End If
          End If
        End If
      End If
      ' With RollX = 180 the direction is about (-100, 100cos(mRotatedY), 0).
      SetzeBetrachterView(180, mRotatedY)
      Collision = Geometry.IntersectTri(Punkt1.GetPosition, Punkt2.GetPosition, Punkt3.GetPosition, ThePosition, New Vector3(ViewPositionX, ViewPositionY, ViewPositionZ), Info(Int))
      If Collision = True Then
        If Info(Int).U * 100 > 0 Then
          If Info(Int).V * 100 > 0 Then
            If Info(Int).Dist * 1000 > 0 Then
              If Info(Int).Dist * 1000 < 0.5 Then
                Kollision = True
              End If
            End If
          End If
        End If
      End If
      ' With RollX = 270 the direction is about (0, 100cos(mRotatedY), -100).
      SetzeBetrachterView(270, mRotatedY)
      Collision = Geometry.IntersectTri(Punkt1.GetPosition, Punkt2.GetPosition, Punkt3.GetPosition, ThePosition, New Vector3(ViewPositionX, ViewPositionY, ViewPositionZ), Info(Int))
      If Collision = True Then
        If Info(Int).U * 100 > 0 Then
          If Info(Int).V * 100 > 0 Then
            If Info(Int).Dist * 1000 > 0 Then
              If Info(Int).Dist * 1000 < 0.5 Then
                Kollision = True
              End If
            End If
          End If
        End If
      End If
      ' After every triangle the saved values are put back and then recomputed from mRotatedX and
      ' mRotatedY. On return, ViewPositionX/Y/Z therefore equal what SetzeBetrachterView(mRotatedX,
      ' mRotatedY) gives, not necessarily what they held before the call.
      ViewPositionX = backX
      ViewPositionY = backY
      ViewPositionZ = backZ
      mRotatedX = backRotatedX
      mRotatedY = backRotatedY
      SetzeBetrachterView(mRotatedX, mRotatedY)
      ' Advances by one triangle of three vertices, matching the B(FaceS..FaceS+2) reads above.
      FaceS = FaceS + 3
    Next Int
    ' Releases the read-only lock taken before the loop.
    VertexBuffer(NummerVertexBuffer).Unlock()
    B = Nothing
    Return Kollision
  End Function

  '- Collisionstest und Rückgabe der 3 Punkte
  Public Function VertexBufferStrahlCollision(ByVal NummerVertexBuffer As Byte, ByVal ThePosition As Microsoft.DirectX.Vector3, ByVal TheView As Microsoft.DirectX.Vector3, ByVal AnzahlPolygone As Integer) As Boolean
    Dim N, FaceS As Integer
    Dim Treffer As Boolean
    Dim Punkt1, Punkt2, Punkt3 As CustomVertex.PositionNormalTextured
    Dim Info() As IntersectInformation
    Dim Kollision As Boolean = False

    FaceS = 0
    Treffer = False
    ' The array has one entry more than the loop uses. Each triangle writes only its own entry.
    ReDim Info(AnzahlPolygone)
    Dim B() As CustomVertex.PositionNormalTextured
    '-Vertex lesen
    B = CType(VertexBuffer(NummerVertexBuffer).Lock(0, LockFlags.ReadOnly), CustomVertex.PositionNormalTextured())
    ' The buffer must hold 3 * AnzahlPolygone vertices. Zero polygons returns False and leaves the
    ' m fields untouched.
    For N = 0 To AnzahlPolygone - 1
      Punkt1 = B(FaceS)
      Punkt2 = B(FaceS + 1)
      Punkt3 = B(FaceS + 2)
      Treffer = Geometry.IntersectTri(Punkt1.GetPosition, Punkt2.GetPosition, Punkt3.GetPosition, ThePosition, TheView, Info(N))
      If Treffer = True Then
        Kollision = True
        mCollisionDistanz = Info(N).Dist
        mCollisionU = Info(N).U
        mCollisionV = Info(N).V
        ' This value is whatever IntersectTri put into FaceIndex for this single-triangle test.
        mCollisionFaceIndex = Info(N).FaceIndex
      End If
      FaceS = FaceS + 3
    Next N
    VertexBuffer(NummerVertexBuffer).Unlock()
    B = Nothing
    Return Kollision
  End Function

  '- Erzeugen des Vertex Buffers 
  Public Sub ErstelleMultiVertexBuffer(ByVal Nummer As Byte, ByVal AnzahlVertexe As Integer)
    ' Creates the slot's buffer for AnzahlVertexe D3DVERTEXMULTI entries in Pool.Default with
    ' usage 0. Default-pool buffers must be released and recreated around a device reset, so this
    ' pairs with FreigabeMultiVertexBuffer.
    VertexBufferMulti(Nummer) = New Microsoft.DirectX.Direct3D.VertexBuffer(GetType(mModul.D3DVERTEXMULTI), AnzahlVertexe, MYDEVICE, 0, mModul.mVertex, Microsoft.DirectX.Direct3D.Pool.Default)
  End Sub

  '- Löschen Vertex Buffer
  Public Sub FreigabeMultiVertexBuffer(ByVal Nummer As Byte)
    ' The slot is set to Nothing after Dispose. Freeing the same number twice therefore fails on
    ' the Nothing reference.
    VertexBufferMulti(Nummer).Dispose()
    VertexBufferMulti(Nummer) = Nothing
  End Sub

  '- Vertex aufbauen
  Public Sub ErstelleVertexMulti(ByVal BufferNummer As Byte, _
                            ByVal Nummer As Integer, _
                            ByVal X As Single, ByVal Y As Single, ByVal Z As Single, _
                            ByVal NX As Single, ByVal NY As Single, ByVal NZ As Single, _
                             ByVal TU1 As Single, ByVal TV1 As Single, _
                              ByVal TU2 As Single, ByVal TV2 As Single)
    ' Locks the whole buffer to write one vertex, so Nummer must be less than the buffer's vertex
    ' count. When filling many vertices, ÜbergabeDrawPrimitiveMulti needs only one lock.
    Dim VB As Microsoft.DirectX.Direct3D.VertexBuffer
    Dim VBData() As mModul.D3DVERTEXMULTI
    VB = VertexBufferMulti(BufferNummer)
    VBData = CType(VB.Lock(0, LockFlags.None), mModul.D3DVERTEXMULTI())
    '-
    VBData(Nummer).X = X
    VBData(Nummer).Y = Y
    VBData(Nummer).Z = Z
    VBData(Nummer).Nx = NX
    VBData(Nummer).Ny = NY
    VBData(Nummer).Nz = NZ
    ' The first UV pair feeds texture stage 0. The second pair feeds stage 1, because
    ' SetzeMultiTextur sets that stage's TextureCoordinateIndex to 1.
    VBData(Nummer).Tu0 = TU1   ' Textur-Koordinate U
    VBData(Nummer).Tv0 = TV1   ' Textur-Koordinate V
    VBData(Nummer).Tu1 = TU2   ' Textur-Koordinate U
    VBData(Nummer).Tv1 = TV2   ' Textur-Koordinate V
    '-
    VB.Unlock()
    ' This stores back the same object reference that was read from the slot.
    VertexBufferMulti(BufferNummer) = VB
    VBData = Nothing
    VB = Nothing
  End Sub

  Public Sub PolygoneRedernMulti(ByVal Nummer As Byte, ByVal StartVertex As Integer, ByVal AnzahlPolygone As Integer)
    ' Draws AnzahlPolygone triangles from a triangle list starting at StartVertex, which needs
    ' StartVertex + 3 * AnzahlPolygone vertices. Stage settings must be made by SetzeMultiTextur
    ' beforehand.
    MYDEVICE.SetStreamSource(0, VertexBufferMulti(Nummer), 0)
    MYDEVICE.VertexFormat = mVertex
    MYDEVICE.DrawPrimitives(Microsoft.DirectX.Direct3D.PrimitiveType.TriangleList, StartVertex, AnzahlPolygone)
    '-
    MYDEVICE.TextureState(1).ColorOperation = Microsoft.DirectX.Direct3D.TextureOperation.Disable
    MYDEVICE.TextureState(0).TextureCoordinateIndex = 0
  End Sub

  ''' <summary>
  ''' Mode False picks the stage-1 colour operation by Wert: 0 shows only texture A, 1 adds texture
  ''' B to the current colour, and 2 uses MultiplyAdd on current and B. Any other Wert leaves the
  ''' previous operation in place. Mode True blends by the texture factor's alpha instead.
  ''' </summary>
  Public Sub SetzeMultiTextur(ByVal TexturA As Byte, ByVal TexturB As Byte, ByVal Wert As Byte, ByVal Mode As Boolean)
    MYDEVICE.TextureState(1).TextureCoordinateIndex = 1
    If Mode = False Then
      Select Case Wert
        ' Nur Texturbuffer A anzeigen  0
        Case 0
          MYDEVICE.TextureState(1).ColorOperation = Microsoft.DirectX.Direct3D.TextureOperation.Disable
        Case 1
          ' Texturbuffer A und Textur B addieren
          MYDEVICE.TextureState(1).ColorOperation = Microsoft.DirectX.Direct3D.TextureOperation.Add
          MYDEVICE.TextureState(1).ColorArgument1 = Microsoft.DirectX.Direct3D.TextureArgument.TextureColor ' 2
          MYDEVICE.TextureState(1).ColorArgument2 = Microsoft.DirectX.Direct3D.TextureArgument.Current ' 1
        Case 2
          ' Multiplizieren und Addieren
          MYDEVICE.TextureState(1).ColorOperation = Microsoft.DirectX.Direct3D.TextureOperation.MultiplyAdd
          MYDEVICE.TextureState(1).ColorArgument0 = Microsoft.DirectX.Direct3D.TextureArgument.Current
          MYDEVICE.TextureState(1).ColorArgument1 = Microsoft.DirectX.Direct3D.TextureArgument.TextureColor
          MYDEVICE.TextureState(1).ColorArgument2 = Microsoft.DirectX.Direct3D.TextureArgument.TextureColor
      End Select
    End If
    If Mode = True Then
      ' Wert becomes the alpha of the texture factor; for example, 128 weights the two arguments
      ' about half and half. BlendFactorAlpha uses whatever ColorArgument1 and ColorArgument2
      ' stage 1 already holds, since this branch does not set them.
      MYDEVICE.RenderState.TextureFactor = Color.FromArgb(Wert, 0, 0, 0).ToArgb()
      MYDEVICE.TextureState(1).ColorOperation = Microsoft.DirectX.Direct3D.TextureOperation.BlendFactorAlpha
    End If
    ' TexturA and TexturB are slot indices into TexturBuffer, bound to stages 0 and 1.
    MYDEVICE.SetTexture(0, TexturBuffer(TexturA))
    MYDEVICE.SetTexture(1, TexturBuffer(TexturB))
  End Sub
#Region "MultiData"
  ''' <summary>
  ''' Fills a caller-owned vertex by reference without touching any buffer. It is used to build the
  ''' array that ÜbergabeDrawPrimitiveMulti copies.
  ''' </summary>
  Public Sub CreateD3DVertexMulti(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, _
                                    ByVal Nx As Single, ByVal Ny As Single, ByVal Nz As Single, _
                                    ByVal Tu0 As Single, ByVal Tv0 As Single, ByVal Tu1 As Single, _
                                    ByVal Tv1 As Single, ByRef v As mModul.D3DVERTEXMULTI)
    v.X = X
    v.Y = Y
    v.Z = Z
    v.Nx = Nx
    v.Ny = Ny
    v.Nz = Nz
    v.Tu0 = Tu0
    v.Tv0 = Tv0
    v.Tu1 = Tu1
    v.Tv1 = Tv1
  End Sub

  ''' <summary>
  ''' Copies StartVertex elements from index startCount up to, but not including, primitiveCount
  ''' into the same indices of the buffer. For example, 6 and 12 copy vertices 6 to 11.
  ''' primitiveCount is thus an end vertex index, and if it is not above startCount nothing is
  ''' copied.
  ''' </summary>
  Public Sub ÜbergabeDrawPrimitiveMulti(ByVal StartVertex() As mModul.D3DVERTEXMULTI, ByVal startCount As Integer, ByVal primitiveCount As Integer, ByVal BufferNummer As Byte)
    Dim Punkt As Integer
    Dim VB As Microsoft.DirectX.Direct3D.VertexBuffer
    Dim VBData() As mModul.D3DVERTEXMULTI
    VB = VertexBufferMulti(BufferNummer)
    VBData = CType(VB.Lock(0, LockFlags.None), mModul.D3DVERTEXMULTI())

    For Punkt = startCount To primitiveCount - 1
      VBData(Punkt).X = StartVertex(Punkt).X
      VBData(Punkt).Y = StartVertex(Punkt).Y
      VBData(Punkt).Z = StartVertex(Punkt).Z
      VBData(Punkt).Nx = StartVertex(Punkt).Nx
      VBData(Punkt).Ny = StartVertex(Punkt).Ny
      VBData(Punkt).Nz = StartVertex(Punkt).Nz
      VBData(Punkt).Tu0 = StartVertex(Punkt).Tu0
      VBData(Punkt).Tv0 = StartVertex(Punkt).Tv0
      VBData(Punkt).Tu1 = StartVertex(Punkt).Tu1
      VBData(Punkt).Tv1 = StartVertex(Punkt).Tv1
    Next
    VB.Unlock()
    VertexBufferMulti(BufferNummer) = VB
    VBData = Nothing
    VB = Nothing
  End Sub
#End Region

#Region "Rotation"
  '- Rotation .....
  '- um einen beliebigen Punkt
  Private Function DreheVertexMulti(ByVal MODE As mModul.ROTATEMODE, _
                              ByVal Mittelpunkt As mModul.D3DVECTOR, _
                              ByVal Winkel As Integer, _
                              ByVal VertexIn As mModul.D3DVERTEXMULTI) As mModul.D3DVERTEXMULTI
    ' Only the position is rotated; the normals and UVs are copied unchanged from VertexIn. RMAT,
    ' PMAT and DMAT are shared fields that are reset to identity on each call.
    Dim outV As mModul.D3DVERTEXMULTI
    outV = VertexIn
    RMAT = Matrix.Identity
    PMAT = Matrix.Identity
    DMAT = Matrix.Identity
    ' Winkel is in degrees. If MODE matches none of the three axes, RMAT stays identity and the
    ' vertex keeps its position.
    If MODE = mModul.ROTATEMODE.ROTATE_X Then
      RMAT = Matrix.RotationX(Winkel / (180 / Math.PI))
    End If
    If MODE = mModul.ROTATEMODE.ROTATE_Y Then
      RMAT = Matrix.RotationY(Winkel / (180 / Math.PI))
    End If
    If MODE = mModul.ROTATEMODE.ROTATE_Z Then
      RMAT = Matrix.RotationZ(Winkel / (180 / Math.PI))
    End If
    ' PMAT carries the offset from the centre as its translation row, and RMAT carries the centre
    ' itself. With row vectors, the product's translation row is the offset times the rotation
    ' plus the centre. For example, centre (0,0,0), vertex (1,0,0) and ROTATE_Z 90 give about
    ' (0,1,0).
    PMAT.M41 = VertexIn.X - Mittelpunkt.X
    PMAT.M42 = VertexIn.Y - Mittelpunkt.Y
    PMAT.M43 = VertexIn.Z - Mittelpunkt.Z
    RMAT.M41 = Mittelpunkt.X
    RMAT.M42 = Mittelpunkt.Y
    RMAT.M43 = Mittelpunkt.Z
    DMAT = Matrix.Multiply(PMAT, RMAT)
    outV.X = DMAT.M41
    outV.Y = DMAT.M42
    outV.Z = DMAT.M43
    DreheVertexMulti = outV
    outV = Nothing
  End Function

  ''' <summary>
  ''' Rotates each of the first Anzahl vertices in place about Mittelpunkt: first around X, then Y,
  ''' then Z. Because this order changes the result, reordering these blocks changes the geometry.
  ''' An angle of zero or below skips that axis, so negative angles are never applied.
  ''' </summary>
  Public Sub DreheVertexBufferMulti(ByVal Mittelpunkt As mModul.D3DVECTOR, ByVal WinkelX As Integer, ByVal WinkelY As Integer, ByVal WinkelZ As Integer, ByVal Anzahl As Integer, ByRef ArrayBuffer() As mModul.D3DVERTEXMULTI)
    Dim Zeiger As Integer
    Dim SpeichVertex As mModul.D3DVERTEXMULTI
    '-
    For Zeiger = 0 To Anzahl - 1
      SpeichVertex = ArrayBuffer(Zeiger)
      If WinkelX > 0 Then
        SpeichVertex = DreheVertexMulti(mModul.ROTATEMODE.ROTATE_X, Mittelpunkt, WinkelX, ArrayBuffer(Zeiger))
        ArrayBuffer(Zeiger) = SpeichVertex
      End If
      If WinkelY > 0 Then
        SpeichVertex = DreheVertexMulti(mModul.ROTATEMODE.ROTATE_Y, Mittelpunkt, WinkelY, ArrayBuffer(Zeiger))
        ArrayBuffer(Zeiger) = SpeichVertex
      End If
      If WinkelZ > 0 Then
        SpeichVertex = DreheVertexMulti(mModul.ROTATEMODE.ROTATE_Z, Mittelpunkt, WinkelZ, ArrayBuffer(Zeiger))
        ArrayBuffer(Zeiger) = SpeichVertex
      End If
      ' SpeichVertex holds either the unrotated vertex or the last rotated result, so this line
      ' leaves the element as it already is.
      ArrayBuffer(Zeiger) = SpeichVertex
    Next Zeiger
  End Sub
#End Region

#Region "Simple Mesh"
  Public Sub LeseMeshSimple(ByVal MeshNummer As Byte, ByVal DateiName As String, ByVal TexturName As String)
    ' The slot always gets a new mesh object, replacing whatever reference it held before.
    SimpleMeshBuffer(MeshNummer) = New cMKSIMPLEMESH
    Call SimpleMeshBuffer(MeshNummer).LeseMesh(DateiName, TexturName, Color.LightGray, MYDEVICE)
  End Sub

  ''' <summary>
  ''' The slot must hold a mesh, otherwise the LöscheMesh call fails on Nothing.
  ''' </summary>
  Public Sub LöscheMeshSimple(ByVal MeshNummer As Byte)
    Call SimpleMeshBuffer(MeshNummer).LöscheMesh()
    SimpleMeshBuffer(MeshNummer) = Nothing
  End Sub

  Public Sub RenderMeshSimple(ByVal MeshNummer As Byte, ByVal Position As Vector3, ByVal Scale As Short, ByVal RotateX As Single, ByVal RotateY As Single, ByVal RotateZ As Single)
    '- temporären Vektor (zur Aufnahme der Daten)
    Dim SclVec As New Vector3

    ' Scale is a percentage applied evenly on all axes; for example, 150 becomes 1.5.
    SclVec.X = Scale * 0.01
    SclVec.Y = Scale * 0.01
    SclVec.Z = Scale * 0.01

    ' CInt rounds the rotation values to whole numbers, using banker's rounding at .5 (2.5 becomes
    ' 2).
    Call SimpleMeshBuffer(MeshNummer).MaleMesh(Position, SclVec, CInt(RotateX), CInt(RotateY), CInt(RotateZ), MYDEVICE)
    '- den temporären Vektor wieder freigeben
    SclVec = Nothing
  End Sub
#End Region

  ''' <summary>
  ''' Cuts the last three characters from the current directory, so "...\bin" becomes "...\". A path
  ''' shorter than three characters makes Mid throw on the negative length.
  ''' </summary>
  Public Function APIPath() As String
    Dim path As String
    path = CurDir() ' Get path
    path = Mid(path, 1, Len(path) - 3)

    Return path
  End Function
  Public Sub DoEvents()
    ' Processes pending window messages so a long-running loop keeps the form responsive.
    System.Windows.Forms.Application.DoEvents()
  End Sub
  '- Zufalls Zahl 
  '- RWert = Zahl bis zu der gewürfelt wird
  '- Rückgabewert
  Public Function Random(ByVal RWert As Integer) As Integer
    ' Rnd lies in [0, 1), so Int(RWert * Rnd + 1) falls in 1 to RWert; for example, 6 gives 1 to
    ' 6. RWert = 0 always gives 1.
    Return Int(RWert * Rnd() + 1)
  End Function

  Public Function Taste(ByVal Key As Integer) As Boolean
    ' Any nonzero key state counts as pressed, including the low bit that marks a press since an
    ' earlier query.
    If GetAsyncKeyState(Key) Then
      Return True
    Else
      Return False
    End If
  End Function

  Public Function LeseAnzahlLichter() As Integer
    Dim DevCap As Caps
    Dim MaxLight As Integer
    ' Queries hardware capabilities of adapter 0, not of MYDEVICE. The result is the number of
    ' lights that can be enabled at once.
    DevCap = Manager.GetDeviceCaps(0, DeviceType.Hardware)
    MaxLight = DevCap.MaxActiveLights
    DevCap = Nothing
    Return MaxLight
  End Function
  Public Property camWeltPositionX() As Single
    Get
      ' These accessors pass the world position fields straight through without any checks.
      Return WeltPositionX
    End Get

    Set(ByVal Value As Single)
      WeltPositionX = Value
    End Set
  End Property

  Public Property camWeltPositionY() As Single
    Get
      Return WeltPositionY
    End Get
    Set(ByVal Value As Single)
      WeltPositionY = Value
    End Set
  End Property

  Public Property camWeltPositionZ() As Single
    Get
      Return WeltPositionZ
    End Get
    Set(ByVal Value As Single)
      WeltPositionZ = Value
    End Set
  End Property

  Public Property camWeltPositionXBackup() As Single
    Get
      ' The backup values are only stored here; nothing in this file copies them to or from the
      ' live position.
      Return BackupWeltPositionX
    End Get
    Set(ByVal Value As Single)
      BackupWeltPositionX = Value
    End Set
  End Property
  Public Property camWeltPositionYBackup() As Single
    Get
      Return BackupWeltPositionY
    End Get
    Set(ByVal Value As Single)
      BackupWeltPositionY = Value
    End Set
  End Property
  Public Property camWeltPositionZBackup() As Single
    Get
      Return BackupWeltPositionZ
    End Get
    Set(ByVal Value As Single)
      BackupWeltPositionZ = Value
    End Set
  End Property

  Public Property camRotatedX() As Short
    Get
      ' VertexStrahlCollisionCam reads these angles to aim its extra rays and to recompute the
      ' view position.
      Return mRotatedX
    End Get
    Set(ByVal Value As Short)
      mRotatedX = Value
    End Set
  End Property

  Public Property camRotatedY() As Short
    Get
      Return mRotatedY
    End Get
    Set(ByVal Value As Short)
      mRotatedY = Value
    End Set
  End Property

  Public ReadOnly Property camViewX() As Single
    Get
      ' After VertexStrahlCollisionCam has tested at least one triangle, these values equal
      ' SetzeBetrachterView(mRotatedX, mRotatedY).
      Return ViewPositionX
    End Get

  End Property

  Public ReadOnly Property camViewY() As Single
    Get
      Return ViewPositionY
    End Get

  End Property

  Public ReadOnly Property camViewZ() As Single
    Get
      Return ViewPositionZ
    End Get

  End Property

End Class
