Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Partial Public Class cMKMULTI
    ''' <summary>
    ''' Starts the Direct3D device on JourForm at its client size, with a depth buffer, the sprite,
    ''' projection and camera view, one directional light and the two materials: 0 normal, 1
    ''' blinking (glowing).
    ''' </summary>
    Public Sub Aktiviere(ByVal JourForm As Form)
        ' Every other member that uses MYDEVICE or TheSprite needs Aktiviere to have run first,
        ' and DeAktiviere sets both back to Nothing.
        Dim Parameter As New PresentParameters
        Parameter.Windowed = True
        Parameter.SwapEffect = SwapEffect.Discard
        ' The 16-bit depth buffer is created with the device, so the Z-buffer switched on below
        ' has a surface to test against.
        Parameter.EnableAutoDepthStencil = True
        Parameter.AutoDepthStencilFormat = DepthFormat.D16
        Parameter.BackBufferWidth = JourForm.ClientSize.Width
        Parameter.BackBufferHeight = JourForm.ClientSize.Height
        MYDEVICE = New Device(0, DeviceType.Hardware, JourForm, CreateFlags.SoftwareVertexProcessing, Parameter)
        mSchirmBreite = Parameter.BackBufferWidth
        mSchirmHöhe = Parameter.BackBufferHeight
        TheSprite = New Sprite(MYDEVICE)
        MYDEVICE.RenderState.ZBufferEnable = True
        ' The aspect ratio comes from the back buffer, for example 800 / 600 = 1.333, with a
        ' 45-degree field of view and depth kept between 0.1 and 1000.
        MYDEVICE.SetTransform(TransformType.Projection, Matrix.PerspectiveFovLH(CSng(Math.PI / 4), mSchirmBreite / mSchirmHöhe, 0.1F, 1000.0F))
        SetzeViewCam(mRotatedX, mRotatedY)
        BerechneCam()

        MYDEVICE.RenderState.Lighting = True
        SetzeAllgemeinesLicht(Color.White)
        For N As Integer = 0 To 2
            ' LightBuffer is filled from all three device light slots, but only entry 0 is set up
            ' below.
            LightBuffer(N) = MYDEVICE.Lights(N)
        Next
        LightBuffer(0).Type = LightType.Directional
        LightBuffer(0).Diffuse = Color.White
        ' This light points down and toward +Z, so faces whose normal has +Y or -Z parts are lit
        ' by it.
        LightBuffer(0).Direction = New Vector3(0, -1, 1)
        LightBuffer(0).Enabled = True

        TexturMaterial(0).Ambient = Color.White
        TexturMaterial(0).Diffuse = Color.White
        TexturMaterial(1) = TexturMaterial(0)
        ' Material 1 keeps material 0's ambient and diffuse and adds a white emissive term, so it
        ' shows bright whatever the light direction.
        TexturMaterial(1).Emissive = Color.White
        SetzeMaterial(0)
    End Sub

    Public Sub DeAktiviere(ByVal JourForm As Form)
        ' The sprite was created on MYDEVICE, so it is disposed before the device.
        TheSprite.Dispose()
        TheSprite = Nothing
        MYDEVICE.Dispose()
        MYDEVICE = Nothing
    End Sub

    Public Sub CreateD3DVertex(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, _
                               ByVal Nx As Single, ByVal Ny As Single, ByVal Nz As Single, _
                               ByVal Tu As Single, ByVal Tv As Single, ByRef v As D3DVERTEX)
        v.X = X
        v.Y = Y
        v.Z = Z
        v.Nx = Nx
        v.Ny = Ny
        v.Nz = Nz
        v.Tu = Tu
        v.Tv = Tv
    End Sub

    ''' <summary>
    ''' Face normal of the triangle V1 V2 V3: (V2 - V1) x (V3 - V1), of length 1.
    ''' </summary>
    Public Function ComputeNormal(ByVal V1 As Vector3, ByVal V2 As Vector3, ByVal V3 As Vector3) As Vector3
        Dim A As New Vector3(V2.X - V1.X, V2.Y - V1.Y, V2.Z - V1.Z)
        Dim B As New Vector3(V3.X - V1.X, V3.Y - V1.Y, V3.Z - V1.Z)
        Dim N As New Vector3(A.Y * B.Z - A.Z * B.Y, A.Z * B.X - A.X * B.Z, A.X * B.Y - A.Y * B.X)
        ' For V1=(0,0,0), V2=(1,0,0), V3=(0,1,0), N is (0,0,1) and L is 1. A degenerate triangle
        ' gives L = 0 and returns the zero vector.
        Dim L As Single = Math.Sqrt(N.X * N.X + N.Y * N.Y + N.Z * N.Z)
        If L > 0 Then N = New Vector3(N.X / L, N.Y / L, N.Z / L)
        Return N
    End Function

    Public Function MakeVector(ByVal X As Single, ByVal Y As Single, ByVal Z As Single) As D3DVECTOR
        MakeVector.X = X
        MakeVector.Y = Y
        MakeVector.Z = Z
    End Function

    Public Sub ErstelleVertexBuffer(ByVal Nummer As Byte, ByVal AnzahlVertexe As Integer)
        ' The layout must match the format RenderPolygon sets and the arrays that
        ' DreheVertexBuffer and ÜbergabeDrawPrimitive lock.
        VertexBuffer(Nummer) = New VertexBuffer(GetType(CustomVertex.PositionNormalTextured), AnzahlVertexe, MYDEVICE, 0, CustomVertex.PositionNormalTextured.Format, Pool.Default)
    End Sub

    Public Sub FreigabeVertexBuffer(ByVal Nummer As Byte)
        VertexBuffer(Nummer).Dispose()
        VertexBuffer(Nummer) = Nothing
    End Sub

    Public Sub RenderPolygon(ByVal Nummer As Byte, ByVal StartVertex As Integer, ByVal AnzahlPolygone As Integer)
        MYDEVICE.SetStreamSource(0, VertexBuffer(Nummer), 0)
        MYDEVICE.VertexFormat = CustomVertex.PositionNormalTextured.Format
        ' A triangle list uses three vertices per triangle. For example, a MakeWürfel box written
        ' at slot 0 is drawn with StartVertex 0 and 12 triangles.
        MYDEVICE.DrawPrimitives(PrimitiveType.TriangleList, StartVertex, AnzahlPolygone)
    End Sub

    Public Sub SetzeTextur(ByVal Nummer As Integer)
        MYDEVICE.SetTexture(0, TexturBuffer(Nummer))
    End Sub

    ''' <summary>
    ''' Without Alpha the image loads at its own size; with Alpha it is scaled to Breite x Höhe
    ''' and black becomes transparent, as LeseSprite and LeseZeichensatz do.
    ''' </summary>
    Public Sub LeseTextur(ByVal Nummer As Integer, ByVal DateiName As String, ByVal Breite As Integer, ByVal Höhe As Integer, ByVal Alpha As Boolean)
        If Alpha = False Then
            TexturBuffer(Nummer) = TextureLoader.FromFile(MYDEVICE, DateiName)
        Else
            ' The mip level count of 0 asks for a full mip chain. The colour key makes every pure
            ' black texel fully transparent.
            TexturBuffer(Nummer) = TextureLoader.FromFile(MYDEVICE, DateiName, Breite, Höhe, 0, Usage.None, Format.A8R8G8B8, Pool.Default, Filter.Linear, Filter.Linear, Color.Black.ToArgb)
        End If
    End Sub

    Public Sub LöscheTextur(ByVal Nummer As Integer)
        ' If the slot holds no texture, the Dispose error is skipped and the slot is still
        ' cleared.
        On Error Resume Next
        TexturBuffer(Nummer).Dispose()
        TexturBuffer(Nummer) = Nothing
    End Sub

    Public Sub SetzeMaterial(ByVal Nummer As Integer)
        ' Only indices 0 and 1 are filled by Aktiviere.
        MYDEVICE.Material = TexturMaterial(Nummer)
    End Sub

    Public Sub SetzeAllgemeinesLicht(ByVal Farbe As Color)
        MYDEVICE.RenderState.Ambient = Farbe
    End Sub
End Class
