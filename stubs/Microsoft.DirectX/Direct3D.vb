' Stand-in for Managed DirectX 1.1, namespace Microsoft.DirectX.Direct3D. What the library reads
' back is real: vertex buffers keep their vertices, IntersectTri does the ray/triangle test, and
' textures, surfaces and .x materials are read from their files. The device is a renderer: it
' keeps the states, transforms and draw calls it is given and draws nothing.
Imports System.IO
Imports System.Text
Imports Microsoft.DirectX

Namespace Microsoft.DirectX.Direct3D

  Public Enum VertexFormats
    Position = &H2
    Normal = &H10
    Texture1 = &H100
    Texture2 = &H200
  End Enum
  Public Enum Pool
    [Default] = 0
  End Enum
  Public Enum Usage
    None = 0
  End Enum
  Public Enum Format
    A8R8G8B8 = 21
  End Enum
  Public Enum Filter
    Linear = 3
    Triangle = 4
  End Enum
  Public Enum TextureFilter
    Linear = 2
  End Enum
  Public Enum LockFlags
    None = 0
    [ReadOnly] = &H10
  End Enum
  Public Enum PrimitiveType
    TriangleList = 4
  End Enum
  Public Enum TransformType
    View = 2
    Projection = 3
    World = 256
  End Enum
  Public Enum ClearFlags
    Target = 1
    ZBuffer = 2
  End Enum
  Public Enum DeviceType
    Hardware = 1
  End Enum
  Public Enum CreateFlags
    SoftwareVertexProcessing = &H20
  End Enum
  Public Enum SwapEffect
    Discard = 1
  End Enum
  Public Enum DepthFormat
    D16 = 80
  End Enum
  Public Enum BackBufferType
    Mono = 0
  End Enum
  Public Enum Blend
    One = 2
    SourceAlpha = 5
    InvSourceAlpha = 6
  End Enum
  Public Enum TextureOperation
    Disable = 1
    Add = 7
    BlendFactorAlpha = 14
    MultiplyAdd = 25
  End Enum
  Public Enum TextureArgument
    Current = 1
    TextureColor = 2
  End Enum
  Public Enum MeshFlags
    Managed = &H220
  End Enum
  Public Enum LightType
    Directional = 3
  End Enum

  Public Class CustomVertex
    Public Structure PositionNormalTextured
      Public X, Y, Z As Single
      Public Nx, Ny, Nz As Single
      Public Tu, Tv As Single
      Public Const Format As VertexFormats = VertexFormats.Position Or VertexFormats.Normal Or VertexFormats.Texture1
      Public Function GetPosition() As Vector3
        Return New Vector3(X, Y, Z)
      End Function
    End Structure
  End Class

  Public Structure IntersectInformation
    Public Dist As Single
    Public U As Single
    Public V As Single
    Public FaceIndex As Integer
  End Structure

  Public Structure Material
    Public Diffuse As Color
    Public Ambient As Color
    Public Specular As Color
    Public Emissive As Color
    Public SpecularSharpness As Single
  End Structure

  Public Structure ExtendedMaterial
    Public Material3D As Material
    Public TextureFilename As String
  End Structure

  Public Structure Caps
    Public MaxActiveLights As Integer
  End Structure

  Public Class Manager
    Public Shared Function GetDeviceCaps(ByVal adapter As Integer, ByVal type As DeviceType) As Caps
      Dim C As New Caps
      ' Direct3D reports the adapter's real light limit, but this stub always gives 8, whatever
      ' the adapter and device type.
      C.MaxActiveLights = 8
      Return C
    End Function
  End Class

  Public Class Geometry
    Public Shared Function DegreeToRadian(ByVal degree As Single) As Single
      Return CSng(degree * Math.PI / 180)
    End Function

    ''' <summary>Ray pos + Dist * dir against triangle p0 p1 p2; hit = p0 + U (p1 - p0) + V (p2 - p0).</summary>
    Public Shared Function IntersectTri(ByVal p0 As Vector3, ByVal p1 As Vector3, ByVal p2 As Vector3, ByVal pos As Vector3, ByVal dir As Vector3, ByRef info As IntersectInformation) As Boolean
      Dim e1 As New Vector3(p1.X - p0.X, p1.Y - p0.Y, p1.Z - p0.Z)
      Dim e2 As New Vector3(p2.X - p0.X, p2.Y - p0.Y, p2.Z - p0.Z)
      Dim p As New Vector3(dir.Y * e2.Z - dir.Z * e2.Y, dir.Z * e2.X - dir.X * e2.Z, dir.X * e2.Y - dir.Y * e2.X)
      Dim det As Double = e1.X * p.X + e1.Y * p.Y + e1.Z * p.Z
      If Math.Abs(det) < 0.000000000001 Then Return False
      Dim t As New Vector3(pos.X - p0.X, pos.Y - p0.Y, pos.Z - p0.Z)
      Dim u As Double = (t.X * p.X + t.Y * p.Y + t.Z * p.Z) / det
      If u < 0 OrElse u > 1 Then Return False
      Dim q As New Vector3(t.Y * e1.Z - t.Z * e1.Y, t.Z * e1.X - t.X * e1.Z, t.X * e1.Y - t.Y * e1.X)
      Dim v As Double = (dir.X * q.X + dir.Y * q.Y + dir.Z * q.Z) / det
      If v < 0 OrElse u + v > 1 Then Return False
      Dim d As Double = (e2.X * q.X + e2.Y * q.Y + e2.Z * q.Z) / det
      If d < 0 Then Return False
      info.Dist = CSng(d) : info.U = CSng(u) : info.V = CSng(v)
      Return True
    End Function
  End Class

  Public Class PresentParameters
    Public Windowed As Boolean
    Public SwapEffect As SwapEffect
    Public EnableAutoDepthStencil As Boolean
    Public AutoDepthStencilFormat As DepthFormat
    Public BackBufferWidth As Integer
    Public BackBufferHeight As Integer
  End Class

  Public Class RenderStateManager
    Public SourceBlend As Blend
    Public DestinationBlend As Blend
    Public AlphaBlendEnable As Boolean
    Public TextureFactor As Integer
    Public Lighting As Boolean
    Public ZBufferEnable As Boolean
    Public Ambient As Color
  End Class

  Public Class TextureState
    Public ColorOperation As TextureOperation
    Public ColorArgument0 As TextureArgument
    Public ColorArgument1 As TextureArgument
    Public ColorArgument2 As TextureArgument
    Public TextureCoordinateIndex As Integer
  End Class

  Public Class Transforms
    Public World As Matrix = Matrix.Identity
    Public View As Matrix = Matrix.Identity
    Public Projection As Matrix = Matrix.Identity
  End Class

  Public Class Light
    Public Type As LightType
    Public Diffuse As Color
    Public Direction As Vector3
    Public Enabled As Boolean
  End Class

  ''' <summary>One draw the device was asked for, with the state it was drawn in.</summary>
  Public Class DrawCall
    Public Vertices As Array
    Public StartVertex As Integer
    Public PrimitiveCount As Integer
    Public Texture As BaseTexture
    Public Material As Material
    Public World As Matrix
  End Class

  Public Class Device
    Implements IDisposable
    Public ReadOnly PresentationParameters As PresentParameters
    Public ReadOnly RenderState As New RenderStateManager
    Public ReadOnly Transform As New Transforms
    Public ReadOnly Lights(7) As Light
    Public Material As Material
    Public VertexFormat As VertexFormats
    Public ReadOnly Draws As New List(Of DrawCall)
    Public Frames As Integer
    Public InScene As Boolean
    Private ReadOnly States(7) As TextureState
    Private ReadOnly Textures(7) As BaseTexture
    Private Stream As VertexBuffer
    Private ReadOnly BackBuffer As Surface

    Public Sub New(ByVal adapter As Integer, ByVal type As DeviceType, ByVal renderWindow As System.Windows.Forms.Control, ByVal flags As CreateFlags, ByVal parameters As PresentParameters)
      PresentationParameters = parameters
      For i As Integer = 0 To 7
        States(i) = New TextureState
        Lights(i) = New Light
      Next
      BackBuffer = New Surface(Me, New Bitmap(parameters.BackBufferWidth, parameters.BackBufferHeight), Pool.Default)
    End Sub

    Public ReadOnly Property TextureState(ByVal stage As Integer) As TextureState
      Get
        Return States(stage)
      End Get
    End Property

    Public Function GetTexture(ByVal stage As Integer) As BaseTexture
      Return Textures(stage)
    End Function

    Public Sub SetTexture(ByVal stage As Integer, ByVal texture As BaseTexture)
      Textures(stage) = texture
    End Sub

    Public Sub SetTransform(ByVal state As TransformType, ByVal value As Matrix)
      Select Case state
        Case TransformType.View : Transform.View = value
        Case TransformType.Projection : Transform.Projection = value
        ' Here every type other than View and Projection sets World. Direct3D keeps each transform
        ' type apart, so only World (256) should land here.
        Case Else : Transform.World = value
      End Select
    End Sub

    Public Sub SetStreamSource(ByVal streamNumber As Integer, ByVal source As VertexBuffer, ByVal offset As Integer)
      ' This stub keeps only the buffer and ignores the stream number and byte offset. Direct3D
      ' binds the buffer to that stream, starting at that offset.
      Stream = source
    End Sub

    Public Sub DrawPrimitives(ByVal type As PrimitiveType, ByVal startVertex As Integer, ByVal primitiveCount As Integer)
      Dim D As DrawCall = Record(startVertex)
      D.PrimitiveCount = primitiveCount
      D.Vertices = CType(Stream.Lock(0, LockFlags.ReadOnly).Clone(), Array)
    End Sub

    ''' <summary>A mesh subset drawn; its number stands in StartVertex.</summary>
    Friend Sub DrawSubset(ByVal subset As Integer)
      Record(subset)
    End Sub

    Private Function Record(ByVal start As Integer) As DrawCall
      Dim D As New DrawCall
      D.StartVertex = start
      D.Texture = Textures(0)
      D.Material = Material
      D.World = Transform.World
      Draws.Add(D)
      Return D
    End Function

    Public Sub Clear(ByVal flags As ClearFlags, ByVal color As Color, ByVal zdepth As Single, ByVal stencil As Integer)
      Using G As Graphics = Graphics.FromImage(BackBuffer.Image)
        ' This stub only fills the back buffer with the colour and ignores flags, zdepth and
        ' stencil. Direct3D clears just the targets named in the flags, including depth and
        ' stencil.
        G.Clear(color)
      End Using
    End Sub

    Public Sub BeginScene()
      InScene = True
    End Sub

    Public Sub EndScene()
      InScene = False
    End Sub

    Public Sub Present()
      Frames += 1
    End Sub

    Public Function TestCooperativeLevel() As Boolean
      Return True
    End Function

    Public Function GetBackBuffer(ByVal swapChain As Integer, ByVal backBuffer As Integer, ByVal type As BackBufferType) As Surface
      Return Me.BackBuffer
    End Function

    Public Sub StretchRectangle(ByVal source As Surface, ByVal sourceRectangle As Rectangle, ByVal destination As Surface, ByVal destinationRectangle As Rectangle, ByVal filter As TextureFilter)
      Using G As Graphics = Graphics.FromImage(destination.Image)
        G.DrawImage(source.Image, destinationRectangle, sourceRectangle, GraphicsUnit.Pixel)
      End Using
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

    ''' <summary>Hands out the stored vertices themselves, so what is written stays.</summary>
    Public Function Lock(ByVal offsetToLock As Integer, ByVal flags As LockFlags) As Array
      Return Data
    End Function

    Public Sub Unlock()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
  End Class

  Public MustInherit Class BaseTexture
    Implements IDisposable
    Public Image As Bitmap

    ''' <summary>Reads an image through a stream, so backslash paths resolve under MONO_IOMAP.</summary>
    Friend Shared Function ReadImage(ByVal fileName As String) As Bitmap
      Using S As New FileStream(fileName, FileMode.Open, FileAccess.Read)
        Using B As New Bitmap(S)
          Return New Bitmap(B)
        End Using
      End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
      If Image IsNot Nothing Then Image.Dispose()
      Image = Nothing
    End Sub
  End Class

  Public Class Texture
    Inherits BaseTexture
  End Class

  Public Class Surface
    Inherits BaseTexture
    Public Sub New(ByVal device As Device, ByVal image As Bitmap, ByVal pool As Pool)
      Me.Image = New Bitmap(image)
    End Sub
  End Class

  Public Class TextureLoader
    Public Shared Function FromFile(ByVal device As Device, ByVal srcFile As String) As Texture
      Dim T As New Texture
      T.Image = BaseTexture.ReadImage(srcFile)
      Return T
    End Function

    ''' <summary>Scales to width x height; pixels of colorKey become transparent.</summary>
    Public Shared Function FromFile(ByVal device As Device, ByVal srcFile As String, ByVal width As Integer, ByVal height As Integer, ByVal mipLevels As Integer, ByVal usage As Usage, ByVal format As Format, ByVal pool As Pool, ByVal filter As Filter, ByVal mipFilter As Filter, ByVal colorKey As Integer) As Texture
      Dim T As New Texture
      Using B As Bitmap = BaseTexture.ReadImage(srcFile)
        ' This stub scales to width and height exactly as given, and ignores mipLevels, format and
        ' both filters. Direct3D takes 0 to mean the file's own size, but here a 0 fails in the
        ' Bitmap constructor.
        T.Image = New Bitmap(B, width, height)
      End Using
      T.Image.MakeTransparent(Color.FromArgb(colorKey))
      Return T
    End Function
  End Class

  Public Class Sprite
    Implements IDisposable
    ''' <summary>The textures drawn, in order.</summary>
    Public ReadOnly Drawn As New List(Of Texture)
    ''' <summary>The source rectangle of each draw, in the same order.</summary>
    Public ReadOnly Sources As New List(Of Rectangle)

    Public Sub New(ByVal device As Device)
    End Sub

    Public Sub Draw(ByVal srcTexture As Texture, ByVal srcRectangle As Rectangle, ByVal scaling As Vector2, ByVal rotationCenter As Vector2, ByVal rotationAngle As Single, ByVal position As Vector2, ByVal color As Integer)
      Drawn.Add(srcTexture)
      Sources.Add(srcRectangle)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
  End Class

  Public Class Mesh
    Implements IDisposable
    Private ReadOnly Owner As Device

    Private Sub New(ByVal device As Device)
      Owner = device
    End Sub

    ''' <summary>Reads the Material data blocks of a text .x file (faceColor, power, specularColor, emissiveColor), skipping template declarations.</summary>
    Public Shared Function FromFile(ByVal filename As String, ByVal options As MeshFlags, ByVal device As Device, ByRef materials() As ExtendedMaterial) As Mesh
      Dim Found As New List(Of ExtendedMaterial)
      For Each Block As RegularExpressions.Match In RegularExpressions.Regex.Matches(RegularExpressions.Regex.Replace(File.ReadAllText(filename), "\btemplate\s+\w+\s*\{[^}]*\}", ""), "\bMaterial\b[^{]*\{([^}]*)")
        Dim Numbers As RegularExpressions.MatchCollection = RegularExpressions.Regex.Matches(Block.Groups(1).Value, "-?[0-9]+(\.[0-9]+)?")
        Dim V As Func(Of Integer, Integer) = Function(k) CInt(Single.Parse(Numbers(k).Value, Globalization.CultureInfo.InvariantCulture) * 255)
        Dim E As New ExtendedMaterial
        E.Material3D.Diffuse = Color.FromArgb(V(3), V(0), V(1), V(2))
        E.Material3D.SpecularSharpness = Single.Parse(Numbers(4).Value, Globalization.CultureInfo.InvariantCulture)
        E.Material3D.Specular = Color.FromArgb(V(5), V(6), V(7))
        E.Material3D.Emissive = Color.FromArgb(V(8), V(9), V(10))
        ' TextureFilename is always left Nothing and Ambient is never set. Direct3D also fills
        ' these from the file's TextureFilename block.
        Found.Add(E)
      Next
      materials = Found.ToArray()
      ' The mesh returned holds no geometry, so DrawSubset only records the subset number.
      ' Direct3D loads the vertices and faces from the file.
      Return New Mesh(device)
    End Function

    Public Sub DrawSubset(ByVal attributeID As Integer)
      Owner.DrawSubset(attributeID)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
  End Class

End Namespace
