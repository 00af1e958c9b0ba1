''' <summary>
''' cMKMULTI (MYMK3D), cMKSIMPLEMESH and the 3D level drawing of cUserDefault, as a game calls
''' them: Game.Start, the 3D form, MYMK3D.Aktiviere on it. Draws and device states are read from
''' the Direct3D stand-in (the private MYDEVICE and TheSprite), late bound.
''' </summary>
Public Class MultiTests
  Implements IDisposable

  ''' <summary>
  ''' A fresh folder per instance, made unique by a GUID, so images written by one test never meet
  ''' another's; the constructor creates it and Dispose deletes it with everything in it.
  ''' </summary>
  Private ReadOnly Temp As String = Path.Combine(Path.GetTempPath(), "multitests" & Guid.NewGuid().ToString("N"))
  Private U As cUserDefault
  Private M As cMKMULTI

  ''' <summary>
  ''' xUnit builds a new instance for each test, so every test gets its own empty Temp folder.
  ''' </summary>
  Public Sub New()
    Directory.CreateDirectory(Temp)
  End Sub

  ''' <summary>
  ''' Undoes Start3D in reverse: the device is released only while the MYDEVICE field still holds
  ''' one, because a test may already have called DeAktiviere; then the form is closed and deleted.
  ''' Tests that never call Start3D leave U Nothing and skip all of this.
  ''' </summary>
  Public Sub Dispose() Implements IDisposable.Dispose
    If U IsNot Nothing AndAlso U.GetDirectX3DForm() IsNot Nothing Then
      If Game.Field(M, "MYDEVICE") IsNot Nothing Then M.DeAktiviere(U.GetDirectX3DForm())
      U.CloseDirectX3DForm()
      U.DeleteDirectX3DForm()
    End If
    ' Some tests move the current directory into Temp or Game.Folder; it is put back before Temp
    ' is deleted recursively.
    Environment.CurrentDirectory = Game.Folder
    Directory.Delete(Temp, True)
  End Sub

  ''' <summary>Starts the library, shows the 3D form and starts the device on it.</summary>
  Private Sub Start3D()
    U = Game.Start()
    M = U.MYMK3D
    U.ShowDirectX3DForm()
    M.Aktiviere(U.GetDirectX3DForm())
  End Sub

  ''' <summary>
  ''' Read anew on each call rather than cached, since DeAktiviere sets the field to Nothing.
  ''' </summary>
  Private Function Dev() As Object
    Return Game.Field(M, "MYDEVICE")
  End Function

  ''' <summary>
  ''' Every draw call appends one record to the late-bound Draws list, so the last element is the
  ''' newest draw; this throws if nothing has been drawn yet.
  ''' </summary>
  Private Function LastDraw() As Object
    Return Dev().Draws(Dev().Draws.Count - 1)
  End Function

  Private Shared Function V(ByVal X As Single, ByVal Y As Single, ByVal Z As Single) As Microsoft.DirectX.Vector3
    Return New Microsoft.DirectX.Vector3(X, Y, Z)
  End Function

  ''' <summary>
  ''' When Name is rooted, Path.Combine returns it unchanged, which lets the level test write
  ''' straight into Game.Folder's bmp folder. Any subfolders in Name are created first.
  ''' </summary>
  Private Function Img(ByVal Name As String, ByVal W As Integer, ByVal H As Integer, ByVal C As Color) As String
    Dim P As String = Path.Combine(Temp, Name)
    Directory.CreateDirectory(Path.GetDirectoryName(P))
    Using B As New Bitmap(W, H)
      Using G As Graphics = Graphics.FromImage(B)
        G.Clear(C)
      End Using
      B.Save(P, Imaging.ImageFormat.Bmp)
    End Using
    Return P
  End Function

  ''' <summary>
  ''' An absolute tolerance of 0.001 absorbs single-precision rounding from the trigonometry.
  ''' </summary>
  Private Shared Sub Near(ByVal Expected As Double, ByVal Actual As Double)
    Assert.InRange(Actual, Expected - 0.001, Expected + 0.001)
  End Sub

  ''' <summary>
  ''' Late bound, so the same check works on D3DVERTEX, Vector3 and the vertices of draw records.
  ''' </summary>
  Private Shared Sub NearXYZ(ByVal Vx As Object, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
    Near(X, Vx.X) : Near(Y, Vx.Y) : Near(Z, Vx.Z)
  End Sub

  ''' <summary>Holds a key in the X server for a second (one xdotool run, so it stays down).</summary>
  Private Shared Function Hold(ByVal Key As String) As Process
    Return Process.Start(New ProcessStartInfo("xdotool", "keydown " & Key & " sleep 1 keyup " & Key) With {.UseShellExecute = False})
  End Function

  ' ---- 3D device and frame ----

  <Fact>
  Public Sub DeviceStartsOnTheFormRunsAFrameAndSetsBlending()
    Start3D()
    Dim D As Object = Dev()
    Dim F As Form = U.GetDirectX3DForm()
    Assert.Equal(CSng(F.ClientSize.Width), M.scrBreite)
    Assert.Equal(CSng(F.ClientSize.Height), M.scrHöhe)
    Assert.Equal(F.ClientSize.Width, CInt(D.PresentationParameters.BackBufferWidth))

    ' With False the frame opens a scene without the sky; ending it closes the scene and counts
    ' exactly one frame.
    M.StartSynchronisation(False)
    Assert.True(D.InScene)
    M.EndeSynchronisation(FRAMES.Frame50ProSekunde)
    Assert.False(D.InScene)
    Assert.Equal(1, CInt(D.Frames))

    ' True selects ordinary alpha blending and False additive One One. The Schalter call only
    ' switches blending on and off and leaves both factors alone.
    M.SetzeAlphaBlendMode(True)
    Assert.Equal("SourceAlpha InvSourceAlpha", D.RenderState.SourceBlend.ToString() & " " & D.RenderState.DestinationBlend.ToString())
    M.SetzeAlphaBlendMode(False)
    Assert.Equal("One One", D.RenderState.SourceBlend.ToString() & " " & D.RenderState.DestinationBlend.ToString())
    M.SetzeAlphaBlendModeSchalter(True)
    Assert.True(D.RenderState.AlphaBlendEnable)
    M.SetzeAlphaBlendModeSchalter(False)
    Assert.False(D.RenderState.AlphaBlendEnable)

    ' Dispose sees the field as Nothing after this and skips its own DeAktiviere.
    M.DeAktiviere(F)
    Assert.Null(Game.Field(M, "MYDEVICE"))
  End Sub

  ' ---- camera ----

  <Fact>
  Public Sub CameraViewFromPositionAndAngleAndTurnsAndWalksOnKeys()
    Start3D()
    M.camWeltPositionX = 1 : M.camWeltPositionY = 2 : M.camWeltPositionZ = 3
    ' With both angles at 90 the view vector comes out as (0, 0, 100): length 100 along +Z.
    M.SetzeViewCam(90, 90)
    M.BerechneCam()
    Near(0, M.camViewX) : Near(0, M.camViewY) : Near(100, M.camViewZ)
    ' Looking along +Z from (1, 2, 3): the view matrix is the identity moved by -eye.
    Dim W As Object = Dev().Transform.View
    Near(1, W.M11) : Near(1, W.M22) : Near(1, W.M33)
    Near(-1, W.M41) : Near(-2, W.M42) : Near(-3, W.M43)

    ' Left turns by SpeedR; the view follows the yaw.
    M.camRotatedX = 90 : M.camRotatedY = 90
    ' SchaueCam reads the keys on each call. The loop stops at the first change, so exactly one
    ' turn step is applied even though the key stays down for a second.
    Dim P As Process = Hold("Left")
    Dim Until As Date = Now.AddSeconds(3)
    Do
      M.SchaueCam(2, 5)
    Loop While M.camRotatedX = 90 AndAlso Now < Until
    P.WaitForExit()
    ' The yaw rose from 90 to 95, so the second SchaueCam argument (5) is the turn step. 57.2957…
    ' is degrees per radian, giving a view of about (-8.72, 0, 99.62).
    Assert.Equal(95S, M.camRotatedX)
    Near(100 * Math.Cos(95 / 57.29577951308232), M.camViewX)
    Near(100 * Math.Sin(95 / 57.29577951308232), M.camViewZ)

    ' Up walks SpeedM along the yaw, height unchanged.
    M.camRotatedX = 90
    ' Walking along yaw 90 adds 2, the first SchaueCam argument, to Z (3 to 5); X stays at 1
    ' because cos 90° is 0.
    P = Hold("Up")
    Until = Now.AddSeconds(3)
    Do
      M.SchaueCam(2, 5)
    Loop While M.camWeltPositionZ = 3 AndAlso Now < Until
    P.WaitForExit()
    Near(1, M.camWeltPositionX) : Near(2, M.camWeltPositionY) : Near(5, M.camWeltPositionZ)
    Assert.Equal(90S, M.camRotatedX)
  End Sub

  ' ---- level parts ----

  <Fact>
  Public Sub DrawWürfelDrawsItsTurnedCubeWithTextureT()
    Start3D()
    ' Loads the 8x4 red image into texture slot 1, the slot that the last DrawWürfel argument
    ' names.
    M.LeseTextur(1, Img("t1.bmp", 8, 4, Color.Red), 0, 0, False)
    M.DrawWürfel(2, 0, 3, 0, 90, 0, 1)
    Dim D As Object = LastDraw()
    ' 12 triangles of 3 vertices give the 36 vertices of a triangle list, one draw starting at
    ' vertex 0.
    Assert.Equal(12, D.PrimitiveCount)
    Assert.Equal(0, D.StartVertex)
    Assert.Equal(36, D.Vertices.Length)
    Assert.Equal(8, D.Texture.Image.Width)
    ' The front corner (2, 0, 3) turned by 90 degrees about Y around the cube centre.
    NearXYZ(D.Vertices(0), 2, 0, 4)
    ' After the turn every vertex still lies in the unit cell from (2, 3) to (3, 4) on X and Z.
    For Each Vx As Object In D.Vertices
      Assert.InRange(CSng(Vx.X), 1.999F, 3.001F) : Assert.InRange(CSng(Vx.Z), 2.999F, 4.001F)
    Next
  End Sub

  ''' <summary>
  ''' Every part in the cell (5, 6, 7): as many vertices as its triangles need, all of them written
  ''' into the cell with a normal; parts turned about the cell centre stay in the cell.
  ''' </summary>
  <Fact>
  Public Sub EveryPartFillsItsCellAndTurnsInIt()
    Start3D()
    ' Face parts are drawn only unturned; each cell part is drawn four times, once for each entry
    ' of Turns.
    Dim FaceParts As String() = {"DrawLinke", "DrawRechte", "DrawVorne", "DrawHinten", "DrawBoden", "DrawDecke"}
    Dim CellParts As String() = {"DrawWürfel", "DrawEckLinkeVorne", "DrawEckVorneRechte", "DrawEckLinkeHinten", "DrawEckHintenRechte",
      "DrawViereck", "DrawDiagonal", "DrawOtherDiagonal", "DrawKreuz", "DrawTriagonal", "DrawOtherTriagonal", "DrawSchräge",
      "DrawOtherSchräge", "DrawVorneHinten", "DrawLinkeRechte", "DrawLOECK", "DrawLUECK", "DrawROECK", "DrawRUECK", "DrawOtherLOECK",
      "DrawOtherLUECK", "DrawOtherROECK", "DrawOtherRUECK", "DrawWürfelOben", "DrawWürfelUnten", "DrawZylinder", "DrawKugel"}
    ' No turn, then 90 degrees about X, about Y and about Z, one axis at a time.
    Dim Turns As Integer()() = {New Integer() {0, 0, 0}, New Integer() {90, 0, 0}, New Integer() {0, 90, 0}, New Integer() {0, 0, 90}}
    For Each Name As String In FaceParts.Concat(CellParts)
      For Each R As Integer() In If(Array.IndexOf(FaceParts, Name) >= 0, {Turns(0)}, Turns)
        ' Every part shares the argument order X, Y, Z, turn X, turn Y, turn Z, texture, which is
        ' what allows the late-bound call by name.
        CallByName(M, Name, CallType.Method, 5.0F, 6.0F, 7.0F, R(0), R(1), R(2), 3)
        Dim D As Object = LastDraw()
        Dim Where As String = Name & " " & String.Join(",", R)
        Assert.True(D.Vertices.Length = 3 * D.PrimitiveCount, Where)
        For Each Vx As Object In D.Vertices
          ' The cell runs from (5, 6, 7) to (6, 7, 8), with 0.001 of slack on each side.
          Dim Inside As Boolean = Vx.X > 4.999 And Vx.X < 6.001 And Vx.Y > 5.999 And Vx.Y < 7.001 And Vx.Z > 6.999 And Vx.Z < 8.001
          Assert.True(Inside, Where & String.Format(" vertex {0} {1} {2}", Vx.X, Vx.Y, Vx.Z))
          ' A squared normal length above 0.5 rules out the zero normals of vertices that were
          ' never written.
          Assert.True(Vx.Nx * Vx.Nx + Vx.Ny * Vx.Ny + Vx.Nz * Vx.Nz > 0.5, Where & " normal")
        Next
      Next
    Next
    ' 6 + 4 × 27 = 114 draws in total: each part call makes exactly one draw, and Start3D itself
    ' makes none.
    Assert.Equal(FaceParts.Length + 4 * CellParts.Length, CInt(Dev().Draws.Count))
  End Sub

  ' ---- own geometry ----

  <Fact>
  Public Sub BuildersWriteKnownVerticesAndTurningTurnsThem()
    Start3D()
    Dim Box(35) As D3DVERTEX
    ' The first three arguments are the corner and the next three the extents: the last vertex
    ' sits at (1+2, 2+3, 3).
    M.MakeWürfel(1, 2, 3, 2, 3, 4, Box, 0, False)
    NearXYZ(Box(0), 1, 2, 3) : Assert.Equal(1.0F, Box(0).Nz)
    NearXYZ(Box(35), 3, 5, 3) : Assert.Equal(-1.0F, Box(35).Ny)
    ' A quad facing -Z: corners 1 2 3 4, normal from the corners' order.
    Dim Q(5) As D3DVERTEX
    ' The four corners come in the order (0,0,0), (0,1,0), (1,1,0), (1,0,0); the sixth vertex is
    ' corner 4, carrying texture coordinates (1, 1).
    M.MakeRechteck(0, 0, 0, 0, 1, 0, 1, 1, 0, 1, 0, 0, Q, 0)
    NearXYZ(Q(5), 1, 0, 0)
    Assert.Equal(New Single() {0, 0, -1, 0, 0, -1}, New Single() {Q(0).Nx, Q(0).Ny, Q(0).Nz, Q(5).Nx, Q(5).Ny, Q(5).Nz})
    Assert.Equal(New Single() {1, 1}, New Single() {Q(5).Tu, Q(5).Tv})

    ' Array form: (2, 1, 0) a quarter turn about Z around (1, 1, 0) comes to (1, 2, 0).
    Dim A(0) As D3DVERTEX
    ' Position, normal and texture coordinates in that order, written into A(0) by reference.
    M.CreateD3DVertex(2, 1, 0, 0, 0, 1, 0.5, 0.5, A(0))
    ' Array form: the turn centre, the X, Y and Z angles, how many vertices to turn, then the
    ' array.
    M.DreheVertexBuffer(M.MakeVector(1, 1, 0), 0, 0, 90, 1, A)
    NearXYZ(A(0), 1, 2, 0) : Assert.Equal(1.0F, A(0).Nz)

    ' Buffer form, seen through the draw of the buffer.
    M.ErstelleVertexBuffer(0, 3)
    Dim T(2) As D3DVERTEX
    M.CreateD3DVertex(2, 1, 0, 0, 0, 1, 0, 0, T(0))
    M.ÜbergabeDrawPrimitive(T, 0, 3, 0)
    M.DreheVertexBuffer(ROTATEMODE.ROTATE_Z, V(1, 1, 0), 90, 1, 0)
    M.RenderPolygon(0, 0, 1)
    NearXYZ(LastDraw().Vertices(0), 1, 2, 0)
    M.FreigabeVertexBuffer(0)
  End Sub

  <Fact>
  Public Sub TurnsGoXThenYThenZAndSkipAnglesNotAboveZero()
    Start3D()
    Dim A(1) As D3DVERTEX
    ' Two identical vertices at (1, 0, 0). With a count of 1 only the first is turned, so A(1)
    ' shows the untouched start.
    M.CreateD3DVertex(1, 0, 0, 0, 0, 0, 0, 0, A(0))
    M.CreateD3DVertex(1, 0, 0, 0, 0, 0, 0, 0, A(1))
    ' X first leaves (1, 0, 0); Z then brings it to (0, 1, 0). Z first and X then would give (0, 0, 1).
    M.DreheVertexBuffer(M.MakeVector(0, 0, 0), 90, 0, 90, 1, A)
    NearXYZ(A(0), 0, 1, 0)
    NearXYZ(A(1), 1, 0, 0)
    ' The -90 degree X turn is skipped because it is not above zero, so A(0) stays at (0, 1, 0)
    ' even though the count now covers both vertices.
    M.DreheVertexBuffer(M.MakeVector(0, 0, 0), -90, 0, 0, 2, A)
    NearXYZ(A(0), 0, 1, 0)
  End Sub

  <Fact>
  Public Sub RoundBuildersFillAll132VerticesInsideTheirBox()
    Start3D()
    ' Sphere and cylinder each take 132 vertices.
    Dim K(131) As D3DVERTEX
    ' (5, 6, 7) acts as a corner and 3 as a size, so the shapes fill the box from 5..8, 6..9 and
    ' 7..10, with unit normals.
    M.MakeKugel(5, 6, 7, 3, K, 0)
    Dim Z(131) As D3DVERTEX
    M.MakeZylinder(5, 6, 7, 3, 3, Z, 0)
    For Each Vx As D3DVERTEX In K.Concat(Z)
      Assert.InRange(Vx.X, 4.999F, 8.001F) : Assert.InRange(Vx.Y, 5.999F, 9.001F) : Assert.InRange(Vx.Z, 6.999F, 10.001F)
      Assert.InRange(Vx.Nx * Vx.Nx + Vx.Ny * Vx.Ny + Vx.Nz * Vx.Nz, 0.999F, 1.001F)
    Next
  End Sub

  ' ---- multi-texture buffers ----

  <Fact>
  Public Sub MultiBufferIsFilledTurnedTexturedAndDrawn()
    Start3D()
    Dim D As Object = Dev()
    M.LeseTextur(0, Img("a.bmp", 2, 2, Color.Red), 0, 0, False)
    M.LeseTextur(1, Img("b.bmp", 4, 4, Color.Blue), 0, 0, False)
    ' Multi buffer slot 0 holds three vertices, each carrying two texture coordinate pairs.
    M.ErstelleMultiVertexBuffer(0, 3)
    ' Writes vertex 1 of buffer 0 directly: position (1, 2, 3), normal (0, 1, 0) and pairs (0.1,
    ' 0.2), (0.3, 0.4).
    M.ErstelleVertexMulti(0, 1, 1, 2, 3, 0, 1, 0, 0.1, 0.2, 0.3, 0.4)
    Dim A(2) As D3DVERTEXMULTI
    M.CreateD3DVertexMulti(2, 1, 0, 0, 0, 1, 0.5, 0.6, 0.7, 0.8, A(0))
    ' A quarter turn about Z around (1, 1, 0) moves (2, 1, 0) to (1, 2, 0).
    M.DreheVertexBufferMulti(M.MakeVector(1, 1, 0), 0, 0, 90, 1, A)
    ' Copies vertex 0 only (the end is exclusive), so vertex 1 stays as written above.
    M.ÜbergabeDrawPrimitiveMulti(A, 0, 1, 0)
    ' Mode 1 without the alpha flag sets stage 1 to Add with texture 1 (4 wide) and coordinate set
    ' 1.
    M.SetzeMultiTextur(0, 1, 1, False)
    Assert.Equal("Add", D.TextureState(1).ColorOperation.ToString())
    Assert.Equal("TextureColor Current", D.TextureState(1).ColorArgument1.ToString() & " " & D.TextureState(1).ColorArgument2.ToString())
    Assert.Equal(1, D.TextureState(1).TextureCoordinateIndex)
    Assert.Equal(4, D.GetTexture(1).Image.Width)
    ' The first stage draws with texture 0, 2 wide; after the draw, stage 1 is switched back to
    ' Disable.
    M.PolygoneRedernMulti(0, 0, 1)
    Dim Dr As Object = LastDraw()
    Assert.Equal(2, Dr.Texture.Image.Width)
    NearXYZ(Dr.Vertices(0), 1, 2, 0)
    Assert.Equal(New Single() {0.5, 0.6, 0.7, 0.8}, New Single() {Dr.Vertices(0).Tu0, Dr.Vertices(0).Tv0, Dr.Vertices(0).Tu1, Dr.Vertices(0).Tv1})
    NearXYZ(Dr.Vertices(1), 1, 2, 3)
    Assert.Equal(New Single() {0.1, 0.2, 0.3, 0.4}, New Single() {Dr.Vertices(1).Tu0, Dr.Vertices(1).Tv0, Dr.Vertices(1).Tu1, Dr.Vertices(1).Tv1})
    Assert.Equal("Disable", D.TextureState(1).ColorOperation.ToString())

    ' With the flag True the stage blends by the texture factor, whose alpha is taken from the
    ' third argument, 128.
    M.SetzeMultiTextur(0, 1, 128, True)
    Assert.Equal("BlendFactorAlpha", D.TextureState(1).ColorOperation.ToString())
    Assert.Equal(128, Color.FromArgb(D.RenderState.TextureFactor).A)
    M.SetzeMultiTextur(0, 1, 2, False)
    Assert.Equal("MultiplyAdd", D.TextureState(1).ColorOperation.ToString())
    ' Mode 9 gives the same MultiplyAdd as mode 2.
    M.SetzeMultiTextur(0, 1, 9, False)
    Assert.Equal("MultiplyAdd", D.TextureState(1).ColorOperation.ToString())

    M.FreigabeMultiVertexBuffer(0)
    ' Once released, the slot is empty, and a second release throws.
    Assert.Throws(Of NullReferenceException)(Sub() M.FreigabeMultiVertexBuffer(0))
  End Sub

  ' ---- ray collision ----

  <Fact>
  Public Sub RaysHitAndMissAKnownTriangle()
    Start3D()
    Dim T(2) As D3DVERTEX
    ' Triangle in the plane Z = 5 with corners (0,0,5), (0,10,5) and (10,0,5).
    M.CreateD3DVertex(0, 0, 5, 0, 0, -1, 0, 0, T(0))
    M.CreateD3DVertex(0, 10, 5, 0, 0, -1, 0, 0, T(1))
    M.CreateD3DVertex(10, 0, 5, 0, 0, -1, 0, 0, T(2))
    M.ErstelleVertexBuffer(1, 3)
    M.ÜbergabeDrawPrimitive(T, 0, 3, 1)

    ' The hit at (2, 3, 5) equals corner 0 + 0.3 × (corner 1 − corner 0) + 0.2 × (corner 2 −
    ' corner 0), so colU is 3/10, colV is 2/10 and the distance is 5.
    Assert.True(M.VertexBufferStrahlCollision(1, V(2, 3, 0), V(0, 0, 1), 1))
    Near(5, M.colDis) : Near(0.3, M.colU) : Near(0.2, M.colV)
    ' A miss leaves the last hit in place.
    Assert.False(M.VertexBufferStrahlCollision(1, V(2, 3, 0), V(0, 0, -1), 1))
    ' At X 20 the point lies outside the triangle (x + y > 10); colDis still holds the 5 of the
    ' earlier hit.
    Assert.False(M.VertexBufferStrahlCollision(1, V(20, 3, 0), V(0, 0, 1), 1))
    Near(5, M.colDis)

    ' The camera test counts only a touch: the hit must lie closer than 0.0005 of the view ray.
    Assert.True(M.VertexStrahlCollisionCam(V(2, 3, 4.9999), V(0, 0, 1), 1, 1))
    ' From Z 4 the hit lies a whole unit away, far more than a touch.
    Assert.False(M.VertexStrahlCollisionCam(V(2, 3, 4), V(0, 0, 1), 1, 1))
    M.FreigabeVertexBuffer(1)
  End Sub

  ' ---- box and sphere collision ----

  <Fact>
  Public Sub BoxAndSphereCollision()
    ' No device is started: the collision tests are plain arithmetic on vectors.
    M = New cMKMULTI
    ' True means the point is inside the box.
    Assert.True(M.VektorCollision(V(0, 0, 0), V(10, 10, 10), V(5, 5, 5)))
    ' The points are √2 ≈ 1.41 apart, within radius 2.
    Assert.True(M.KugelCollision(V(0, 0, 0), V(1, 1, 0), 2))
    ' The room test is the reverse: a point inside gives False.
    Assert.False(M.RaumCollision(V(0, 0, 0), V(10, 10, 10), V(5, 5, 5)))
  End Sub

  <Fact>
  Public Sub CollisionEdges()
    M = New cMKMULTI
    ' The box test has a 0.1 margin and is strict.
    Assert.True(M.VektorCollision(V(0, 0, 0), V(10, 10, 10), V(10.05, 5, -0.05)))
    Assert.False(M.VektorCollision(V(0, 0, 0), V(10, 10, 10), V(5, 10.2, 5)))
    Assert.False(M.VektorCollision(V(0, 0, 0), V(10, 10, 10), V(5, 5, -0.2)))
    ' R is the radius: 1.5 apart is inside radius 2, 2.5 apart is not.
    Assert.True(M.KugelCollision(V(1, 1, 1), V(2.5, 1, 1), 2))
    ' Exactly 2 apart with radius 2 still counts as a hit, so the edge is inclusive.
    Assert.True(M.KugelCollision(V(0, 0, 0), V(0, 0, 2), 2))
    Assert.False(M.KugelCollision(V(0, 0, 0), V(0, 2.5, 0), 2))
    ' The room test is True once the point is out on any axis; its faces count as inside.
    Assert.False(M.RaumCollision(V(0, 0, 0), V(10, 10, 10), V(10, 0, 10)))
    ' 0.01 past the far Z face is already outside.
    Assert.True(M.RaumCollision(V(0, 0, 0), V(10, 10, 10), V(5, 5, 10.01)))
    Assert.True(M.RaumCollision(V(0, 0, 0), V(10, 10, 10), V(-0.01, 5, 5)))
  End Sub

  ' ---- sky, sprites, 3D text ----

  <Fact>
  Public Sub SkySpritesAndText()
    Start3D()
    Dim D As Object = Dev()
    ' The back buffer bitmap is taken once and reread after each frame.
    Dim Back As Bitmap = D.GetBackBuffer(0, 0, 0).Image
    ' Only source 440-460, 140-160 is red: the centre of the 360x180 window at 270,60 that yaw
    ' 90 and pitch 60 show.
    Dim P As String = Path.Combine(Temp, "sky.bmp")
    ' 1440x720 black with a 20x20 red square.
    Using B As New Bitmap(1440, 720), G As Graphics = Graphics.FromImage(B)
      G.Clear(Color.Black)
      G.FillRectangle(Brushes.Red, 440, 140, 20, 20)
      B.Save(P, Imaging.ImageFormat.Bmp)
    End Using
    M.LeseSkyBild(P)
    M.camRotatedX = 90
    M.camRotatedY = 60
    ' A frame started with True fills the back buffer from the sky image at the current yaw and
    ' pitch.
    M.StartSynchronisation(True)
    M.EndeSynchronisation(FRAMES.Frame50ProSekunde)
    Assert.Equal(Color.Red.ToArgb(), Back.GetPixel(Back.Width \ 2, Back.Height \ 2).ToArgb())
    M.LöscheSkyBild()
    M.StartSynchronisation(True)
    M.EndeSynchronisation(FRAMES.Frame50ProSekunde)
    ' Once the sky is removed, the centre is black.
    Assert.Equal(Color.Black.ToArgb(), Back.GetPixel(Back.Width \ 2, Back.Height \ 2).ToArgb())

    ' The sprite's late-bound Drawn list records each texture it draws, in order.
    Dim Drawn As IList = Game.Field(M, "TheSprite").Drawn
    Dim S As Microsoft.DirectX.Direct3D.Texture = Nothing
    ' The 8x8 image is loaded at the requested 32x16.
    M.LeseSprite(Img("sprite.bmp", 8, 8, Color.Green), S, 32, 16, True)
    Assert.Equal(New Size(32, 16), S.Image.Size)
    M.KopiereSprite(S, 1, 2, 0, 0, 8, 8, 0)
    Assert.Same(S, Drawn(0))
    ' The sprite's image is released, and S.Image becomes Nothing.
    M.LöscheSprite(S)
    Assert.Null(S.Image)

    ' A 64x64 image becomes a 320x32 font buffer.
    M.LeseZeichensatz(Img("font.bmp", 64, 64, Color.White), True)
    Dim Font As Object = Game.Field(M, "FontBuffer")
    Assert.Equal(New Size(320, 32), Font.Image.Size)
    Drawn.Clear()
    ' Each glyph is a 16x16 cell of the font buffer; the cell for Q starts at X 256 in row 0.
    M.ZeichenAusgabe(0, 0, "Q"c)
    Dim Sources As IList = Game.Field(M, "TheSprite").Sources
    Assert.Equal(New Rectangle(256, 0, 16, 16), Sources(Sources.Count - 1))
    ' Six characters give six sprite draws, the space included, all from the font buffer.
    M.TextAusgabe(0, 20, "Ab 1.#", False)
    Assert.Equal(6, Drawn.Count)
    Assert.All(Drawn.Cast(Of Object), Sub(T) Assert.Same(Font, T))
    Drawn.Clear()
    ' Arguments are key, position, a flag, the maximum length and the text: a printable key is
    ' appended below the maximum, 8 deletes the last character, and at the maximum nothing is
    ' added.
    Assert.Equal("abx", M.TextEingabe(Asc("x"), 0, 0, True, 5, "ab"))
    Assert.Equal("ab", M.TextEingabe(8, 0, 0, True, 5, "abc"))
    Assert.Equal("ab", M.TextEingabe(Asc("x"), 0, 0, True, 2, "ab"))
    Assert.Equal("", M.TextEingabe(8, 0, 0, True, 5, ""))
    ' The four TextEingabe calls draw seven glyphs between them.
    Assert.Equal(7, Drawn.Count)
    M.LöscheZeichensatz()
    Assert.Null(Game.Field(M, "FontBuffer"))
  End Sub

  ' ---- texture animation ----

  <Fact>
  Public Sub TextureAnimationRunsFromStartToEndAndWraps()
    ' A bare instance is enough; the animation keeps only counters.
    M = New cMKMULTI
    ' Slot 0 runs textures 3 to 5 with the last argument 2: each texture is read three times, the
    ' first reading plus two steps, and after 5 it wraps back to 3.
    M.SetzeTexturAnimation(0, 3, 5, 2)
    Dim Seen As New List(Of Integer) From {M.SetTexturFromAnimation(0)}
    For N As Integer = 1 To 9
      M.TexturAnimation(0)
      Seen.Add(M.SetTexturFromAnimation(0))
    Next
    Assert.Equal(New Integer() {3, 3, 3, 4, 4, 4, 5, 5, 5, 3}, Seen.ToArray())
  End Sub

  ' ---- mesh ----

  <Fact>
  Public Sub MeshDrawsEachMaterialAndRestoresTheWorld()
    Start3D()
    Dim X As String = Path.Combine(Temp, "box.x")
    ' One triangle and a list declaring two materials, with the single face using material 0.
    File.WriteAllText(X, "xof 0302txt 0032" & vbLf &
      "template Material { <3D82AB4D-62DA-11CF-AB39-0020AF71E433> ColorRGBA faceColor; FLOAT power; ColorRGB specularColor; ColorRGB emissiveColor; [...] }" & vbLf &
      "Mesh { 3; 0.0;0.0;0.0;, 1.0;0.0;0.0;, 0.0;1.0;0.0;; 1; 3;0,1,2;;" & vbLf &
      " MeshMaterialList { 2; 1; 0;;" & vbLf &
      "  Material { 1.0;0.0;0.0;1.0;; 5.0; 1.0;1.0;1.0;; 0.0;0.0;0.0;; }" & vbLf &
      "  Material { 0.0;0.0;1.0;1.0;; 2.0; 0.0;0.0;0.0;; 0.0;1.0;0.0;; }" & vbLf & " }" & vbLf & "}" & vbLf)
    M.LeseMeshSimple(0, X, Img("skin.bmp", 6, 6, Color.Gray))
    Dim D As Object = Dev()
    Dim Before As Integer = CInt(D.Draws.Count)
    M.RenderMeshSimple(0, V(1, 2, 3), 100, 0, 0, 0)
    ' Two draws, one for each declared material, even though only material 0 is used by a face.
    Assert.Equal(Before + 2, CInt(D.Draws.Count))
    Dim A As Object = D.Draws(Before), B As Object = D.Draws(Before + 1)
    Assert.Equal(Color.FromArgb(255, 255, 0, 0).ToArgb(), A.Material.Diffuse.ToArgb())
    Assert.Equal(Color.FromArgb(255, 0, 0, 255).ToArgb(), B.Material.Diffuse.ToArgb())
    Assert.Equal(Color.FromArgb(0, 255, 0).ToArgb(), B.Material.Emissive.ToArgb())
    ' Ambient is LightGray; the file gives no ambient color.
    Assert.Equal(Color.LightGray.ToArgb(), A.Material.Ambient.ToArgb())
    Assert.Equal(6, A.Texture.Image.Width)
    ' The world translation equals the position passed to RenderMeshSimple.
    Near(1, A.World.M41) : Near(2, A.World.M42) : Near(3, A.World.M43)
    ' After drawing, the device's world transform is back to identity.
    Assert.Equal(Microsoft.DirectX.Matrix.Identity, D.Transform.World)
    ' Scale (2, 1, 1) stretches the figure along its own X axis before the turn, so with Z turned
    ' 90 the point (1, 0, 0) comes to (0, 2, 0).
    Dim Mesh As cMKSIMPLEMESH = Game.Field(M, "SimpleMeshBuffer")(0)
    Mesh.MaleMesh(V(0, 0, 0), V(2, 1, 1), 0, 0, 90, D)
    Near(0, LastDraw().World.M11) : Near(2, LastDraw().World.M12)
    ' A missing file surfaces as FileNotFoundException.
    Assert.Throws(Of FileNotFoundException)(Sub() M.LeseMeshSimple(1, Path.Combine(Temp, "missing.x"), Img("skin.bmp", 6, 6, Color.Gray)))
    M.LöscheMeshSimple(0)
    ' Deleting twice throws, as the slot is already empty.
    Assert.Throws(Of NullReferenceException)(Sub() M.LöscheMeshSimple(0))
  End Sub

  ' ---- 3D level drawing ----

  ''' <summary>Writes a level as LeseLevel reads it: light, then 257 parts of 14 fields each.</summary>
  Private Function LevelFile(ByVal Parts As Dictionary(Of Integer, Object())) As String
    Dim P As String = Path.Combine(Temp, "level.lev")
    ' WriteLine writes comma-separated fields with quoted strings and #TRUE#/#FALSE#, the format
    ' that Input reads.
    Dim F As Integer = FreeFile()
    FileOpen(F, P, OpenMode.Output)
    ' The first line is the ambient light as red, green, blue.
    WriteLine(F, 10, 20, 30)
    For N As Integer = 0 To 256
      ' A filler part is type 8 with texture 0, flag B False, at (0, 0, 0); an entry holds type,
      ' texture, flag B, then X, Y, Z.
      Dim Part As Object() = If(Parts.ContainsKey(N), Parts(N), New Object() {8, 0, False, 0, 0, 0})
      ' Cog name and turns, type, texture, flag A (collision box), flag B (blinking), position, turns.
      WriteLine(F, "", 0, 0, 0, Part(0), Part(1), False, Part(2), Part(3), Part(4), Part(5), 0, 0, 0)
    Next
    FileClose(F)
    Return P
  End Function

  Private Function ListFile(ByVal ParamArray Lines As Object()()) As String
    Dim P As String = Path.Combine(Temp, "list.txt")
    Dim F As Integer = FreeFile()
    FileOpen(F, P, OpenMode.Output)
    For Each L As Object() In Lines
      ' Each row is image name, width, height and texture number.
      WriteLine(F, L)
    Next
    FileClose(F)
    Return P
  End Function

  <Fact>
  Public Sub LevelPartsAreDrawnWithTheirTexturesMaterialsAndLight()
    Start3D()
    Dim D As Object = Dev()
    ' The listed images go into the bmp folder of Game.Folder, with the current directory set
    ' there, which is where LeseTexturListe finds them.
    Dim Bmp As String = Path.Combine(Game.Folder, "bmp")
    ' Remembers whether this test created the folder, so cleanup deletes only what it made.
    Dim MadeBmp As Boolean = Not Directory.Exists(Bmp)
    Try
      Environment.CurrentDirectory = Game.Folder
      Img(Path.Combine(Bmp, "multitests0.bmp"), 4, 4, Color.Red)
      Img(Path.Combine(Bmp, "multitests1.bmp"), 5, 5, Color.Blue)
      U.LeseTexturListe(ListFile(New Object() {"multitests0.bmp", 4, 4, 0}, New Object() {"multitests1.bmp", 16, 8, 1}))
      U.LeseLevel(LevelFile(New Dictionary(Of Integer, Object()) From {
        {0, New Object() {33, 0, True, 1, 0, 1}}, {1, New Object() {0, 1, False, 2, 0, 1}}, {2, New Object() {12, 1, False, 3, 0, 1}}}))
      ' LeseLevel sets the ambient light from the file's first line.
      Assert.Equal(Color.FromArgb(10, 20, 30).ToArgb(), D.RenderState.Ambient.ToArgb())
      ' MakeLicht overrides the ambient light from the level.
      U.MakeLicht(True, 1, 2, 3)
      Assert.Equal(Color.FromArgb(1, 2, 3).ToArgb(), D.RenderState.Ambient.ToArgb())

      U.DrawLev()
      ' Only three draws: the type 8 filler parts draw nothing.
      Assert.Equal(3, CInt(D.Draws.Count))
      Dim Cube As Object = D.Draws(0), Floor As Object = D.Draws(1), Wall As Object = D.Draws(2)
      Assert.Equal(New Integer() {12, 2, 2}, New Integer() {Cube.PrimitiveCount, Floor.PrimitiveCount, Wall.PrimitiveCount})
      Assert.Equal(4, Cube.Texture.Image.Width)
      ' The floor texture is loaded at the list's 16x8, not at the 5x5 size of the file.
      Assert.Equal(New Size(16, 8), Floor.Texture.Image.Size)
      ' The part with flag B True is drawn with white emissive.
      Assert.Equal(Color.White.ToArgb(), Cube.Material.Emissive.ToArgb())
      Assert.NotEqual(Color.White.ToArgb(), Floor.Material.Emissive.ToArgb())
      NearXYZ(Cube.Vertices(0), 1, 0, 1) : NearXYZ(Floor.Vertices(0), 2, 1, 1) : NearXYZ(Wall.Vertices(0), 4, 0, 1)

      U.LöscheTexturListe()
      ' LöscheTexturListe releases the images, so even earlier draw records lose theirs.
      Assert.Null(Cube.Texture.Image)
      U.DrawLev()
      Assert.Null(LastDraw().Texture)

      ' A list naming an image that is not there fails at that image.
      Assert.ThrowsAny(Of IOException)(Sub() U.LeseTexturListe(ListFile(New Object() {"multitestsmissing.bmp", 4, 4, 0})))
    Finally
      ' LeseTexturListe left its list open on file number 1; LeseLevel closes number 1 at its end.
      U.LeseLevel(Path.Combine(Temp, "none.lev"))
      File.Delete(Path.Combine(Bmp, "multitests0.bmp"))
      File.Delete(Path.Combine(Bmp, "multitests1.bmp"))
      If MadeBmp Then Directory.Delete(Bmp)
    End Try
  End Sub

  ' ---- utilities ----

  <Fact>
  Public Sub Utilities()
    Start3D()
    Dim Seen As New HashSet(Of Integer)
    For N As Integer = 1 To 300
      Seen.Add(M.Random(6))
    Next
    Assert.Equal(New Integer() {1, 2, 3, 4, 5, 6}, Seen.OrderBy(Function(N) N).ToArray())
    ' A limit of 0 gives 1.
    Assert.Equal(1, M.Random(0))

    ' 40 is the Windows virtual-key code for the Down arrow.
    Assert.False(M.Taste(40))
    Dim P As Process = Hold("Down")
    Dim Until As Date = Now.AddSeconds(3)
    Do While Not M.Taste(40) AndAlso Now < Until
      Threading.Thread.Sleep(10)
    Loop
    Assert.True(M.Taste(40))
    ' Once the xdotool run has ended the key is up again, so Taste must read False.
    P.WaitForExit()
    Assert.False(M.Taste(40))

    Directory.CreateDirectory(Path.Combine(Temp, "game", "bin"))
    Environment.CurrentDirectory = Path.Combine(Temp, "game", "bin")
    ' With the current directory at Temp/game/bin, APIPath returns its parent, Temp/game, ending
    ' in a separator.
    Assert.Equal(Path.Combine(Temp, "game") & Path.DirectorySeparatorChar, M.APIPath())
    Environment.CurrentDirectory = Game.Folder

    ' Eight lights are reported.
    Assert.Equal(8, M.LeseAnzahlLichter())
  End Sub
End Class
