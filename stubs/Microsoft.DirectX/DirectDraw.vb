' Stand-in for Managed DirectX 1.1, namespace Microsoft.DirectX.DirectDraw, handing on to
' System.Drawing: a surface holds a 32-bit bitmap, blits copy its pixels (skipping the colour-key
' colour when asked), and Flip shows the back buffer in the cooperative form.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace Microsoft.DirectX.DirectDraw

  Public Enum CooperativeLevelFlags
    Normal = 8
    FullscreenExclusive = 17
  End Enum
  Public Enum ColorKeyFlags
    SourceDraw = 8
  End Enum
  <Flags()> Public Enum DrawFastFlags
    Wait = &H10
    SourceColorKey = &H1
  End Enum
  <Flags()> Public Enum DrawFlags
    Wait = &H1000000
    KeySource = &H8000
  End Enum
  Public Enum FlipFlags
    Wait = 1
  End Enum

  Public Class SurfaceCaps
    Public PrimarySurface, VideoMemory, Flip, Complex, BackBuffer, OffScreenPlain, SystemMemory As Boolean
  End Class

  Public Class SurfaceDescription
    Public ReadOnly SurfaceCaps As New SurfaceCaps
    Public BackBufferCount As Integer
  End Class

  Public Class ColorKey
    Public ColorSpaceLowValue As Integer
    Public ColorSpaceHighValue As Integer
  End Class

  Public Class Device
    Implements IDisposable
    Friend Form As Control
    Friend Width As Integer = 640
    Friend Height As Integer = 480

    Public Sub SetCooperativeLevel(ByVal window As Control, ByVal flags As CooperativeLevelFlags)
      Form = window
    End Sub

    Public Sub SetDisplayMode(ByVal width As Integer, ByVal height As Integer, ByVal bpp As Integer, ByVal refreshRate As Integer, ByVal useStandardVgaMode As Boolean)
      Me.Width = width
      Me.Height = height
    End Sub

    ''' <summary>True while the cooperative form is open.</summary>
    Public Function TestCooperativeLevel() As Boolean
      Return Form IsNot Nothing AndAlso Not Form.IsDisposed
    End Function

    Public Sub RestoreAllSurfaces()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      Form = Nothing
    End Sub
  End Class

  Public Class Surface
    Implements IDisposable
    ''' <summary>The pixels, 32 bits each.</summary>
    Public Image As Bitmap
    Private ReadOnly Owner As Device
    Private Attached As Surface
    Private Key As ColorKey

    Private Sub New(ByVal device As Device, ByVal width As Integer, ByVal height As Integer)
      Owner = device
      Image = New Bitmap(width, height, PixelFormat.Format32bppArgb)
      Using G As Graphics = Graphics.FromImage(Image)
        G.Clear(Color.Black)
      End Using
    End Sub

    ''' <summary>The primary surface at the display mode's size, with its back buffer.</summary>
    Public Sub New(ByVal description As SurfaceDescription, ByVal device As Device)
      Me.New(device, device.Width, device.Height)
      If description.BackBufferCount > 0 Then Attached = New Surface(device, device.Width, device.Height)
    End Sub

    Public Sub New(ByVal image As Bitmap, ByVal description As SurfaceDescription, ByVal device As Device)
      Me.New(device, image.Width, image.Height)
      Using G As Graphics = Graphics.FromImage(Me.Image)
        G.DrawImageUnscaled(image, 0, 0)
      End Using
    End Sub

    ''' <summary>Read through a stream, so backslash paths resolve under MONO_IOMAP.</summary>
    Public Sub New(ByVal fileName As String, ByVal description As SurfaceDescription, ByVal device As Device)
      Me.New(Direct3D.BaseTexture.ReadImage(fileName), description, device)
    End Sub

    Public Function GetAttachedSurface(ByVal caps As SurfaceCaps) As Surface
      Return Attached
    End Function

    Public Sub SetColorKey(ByVal flags As ColorKeyFlags, ByVal key As ColorKey)
      Me.Key = key
    End Sub

    Public Sub ColorFill(ByVal color As Color)
      Using G As Graphics = Graphics.FromImage(Image)
        G.Clear(color)
      End Using
    End Sub

    Public Sub DrawFast(ByVal x As Integer, ByVal y As Integer, ByVal source As Surface, ByVal sourceRectangle As Rectangle, ByVal flags As DrawFastFlags)
      Blit(New Rectangle(x, y, sourceRectangle.Width, sourceRectangle.Height), source, sourceRectangle, (flags And DrawFastFlags.SourceColorKey) <> 0)
    End Sub

    Public Sub Draw(ByVal destinationRectangle As Rectangle, ByVal source As Surface, ByVal sourceRectangle As Rectangle, ByVal flags As DrawFlags)
      Blit(destinationRectangle, source, sourceRectangle, (flags And DrawFlags.KeySource) <> 0)
    End Sub

    ''' <summary>Copies (stretching by nearest pixel) and skips the source's key colour when keyed.</summary>
    Private Sub Blit(ByVal dst As Rectangle, ByVal source As Surface, ByVal src As Rectangle, ByVal keyed As Boolean)
      If dst.Width <= 0 OrElse dst.Height <= 0 OrElse src.Width <= 0 OrElse src.Height <= 0 Then Exit Sub
      Dim S() As Integer = Pixels(source.Image)
      Dim D() As Integer = Pixels(Image)
      Dim SW As Integer = source.Image.Width, SH As Integer = source.Image.Height
      For j As Integer = 0 To dst.Height - 1
        Dim dy As Integer = dst.Y + j
        Dim sy As Integer = src.Y + j * src.Height \ dst.Height
        If dy < 0 OrElse dy >= Image.Height OrElse sy < 0 OrElse sy >= SH Then Continue For
        For i As Integer = 0 To dst.Width - 1
          Dim dx As Integer = dst.X + i
          Dim sx As Integer = src.X + i * src.Width \ dst.Width
          If dx < 0 OrElse dx >= Image.Width OrElse sx < 0 OrElse sx >= SW Then Continue For
          Dim P As Integer = S(sy * SW + sx)
          Dim RGB As Integer = P And &HFFFFFF
          If keyed AndAlso source.Key IsNot Nothing AndAlso RGB >= source.Key.ColorSpaceLowValue AndAlso RGB <= source.Key.ColorSpaceHighValue Then Continue For
          D(dy * Image.Width + dx) = P Or &HFF000000
        Next
      Next
      SetPixels(Image, D)
    End Sub

    Private Shared Function Pixels(ByVal B As Bitmap) As Integer()
      Dim Data As BitmapData = B.LockBits(New Rectangle(0, 0, B.Width, B.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
      Dim P(B.Width * B.Height - 1) As Integer
      Marshal.Copy(Data.Scan0, P, 0, P.Length)
      B.UnlockBits(Data)
      Return P
    End Function

    Private Shared Sub SetPixels(ByVal B As Bitmap, ByVal P() As Integer)
      Dim Data As BitmapData = B.LockBits(New Rectangle(0, 0, B.Width, B.Height), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
      Marshal.Copy(P, 0, Data.Scan0, P.Length)
      B.UnlockBits(Data)
    End Sub

    ''' <summary>Takes the back buffer's pixels and shows them, stretched, in the cooperative form.</summary>
    Public Sub Flip(ByVal targetOverride As Surface, ByVal flags As FlipFlags)
      Using G As Graphics = Graphics.FromImage(Image)
        G.DrawImageUnscaled(targetOverride.Image, 0, 0)
      End Using
      Dim F As Control = Owner.Form
      If F Is Nothing OrElse F.IsDisposed Then Exit Sub
      Dim Old As Image = F.BackgroundImage
      F.BackgroundImageLayout = ImageLayout.Stretch
      F.BackgroundImage = New Bitmap(Image)
      If Old IsNot Nothing Then Old.Dispose()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      Image.Dispose()
    End Sub
  End Class

End Namespace
