' Provides a Direct3D helper for a game loop. It drives a first-person camera from Taste codes,
' rotates vertex arrays about a point, clears and presents frames with a scrolling sky backdrop,
' and draws sprites and 16-pixel bitmap-font text. It also has simple point, box and sphere tests
' and countdown-driven texture animation slots. Nearly every method goes through MYDEVICE, and
' mRotatedX/mRotatedY are shared by the camera and the sky. A frame runs StartSynchronisation,
' then camera and drawing calls, then EndeSynchronisation. InitFont must fill the glyph offsets
' before any text is drawn.
Option Strict Off
Option Explicit On

Imports Microsoft.DirectX.Direct3D
Imports Microsoft.DirectX
Imports System.Drawing
Imports System.Math

Partial Public Class cMKMULTI

    ''' <summary>
    ''' Every render-state, transform, texture, surface and scene call goes through this device, so
    ''' it must hold a created device before any of those methods run.
    ''' </summary>
    Private MYDEVICE As Microsoft.DirectX.Direct3D.Device

    ''' <summary>
    ''' Last view matrix built by BerechneCam and handed to the device.
    ''' </summary>
    Private matView As Matrix
    ''' <summary>
    ''' RMAT, PMAT and DMAT are scratch matrices that DreheVertex resets and rebuilds on every call;
    ''' their values matter only inside that call.
    ''' </summary>
    Private RMAT As Matrix
    Private PMAT As Matrix
    Private DMAT As Matrix

    ''' <summary>
    ''' Yaw in degrees, kept by SchaueCam's wrap roughly between SpeedR and 360; it also serves as
    ''' the sky's horizontal offset.
    ''' </summary>
    Private mRotatedX As Short
    ''' <summary>
    ''' Pitch in degrees, stepped within about 0 to 180; it can pass either end by less than SpeedR
    ''' because the check happens before the step. 90 looks level.
    ''' </summary>
    Private mRotatedY As Short

    ''' <summary>
    ''' Eye position in world space: forward and backward moves change X and Z, up and down moves
    ''' change Y.
    ''' </summary>
    Private WeltPositionX, WeltPositionY, WeltPositionZ As Single
    ''' <summary>
    ''' Offset from the eye to the look-at target, written by SetzeViewCam and read by BerechneCam.
    ''' </summary>
    Private ViewPositionX, ViewPositionY, ViewPositionZ As Single
    ''' <summary>
    ''' Screen size in pixels, used as the sky's stretch target and for centred text; it must be set
    ''' before either is used.
    ''' </summary>
    Private mSchirmBreite As Integer
    Private mSchirmHöhe As Integer
    ''' <summary>
    ''' Scratch step components shared by the forward and backward moves.
    ''' </summary>
    Private HilfsViewX As Single
    Private HilfsViewZ As Single
    ''' <summary>
    ''' True gives the usual blend of source times alpha plus destination times one minus alpha.
    ''' False adds source and destination, which only brightens. Either choice takes effect only
    ''' while SetzeAlphaBlendModeSchalter has enabled blending.
    ''' </summary>
    Public Sub SetzeAlphaBlendMode(ByVal Modus As Boolean)
        If Modus Then
            MYDEVICE.RenderState.SourceBlend = Blend.SourceAlpha
            MYDEVICE.RenderState.DestinationBlend = Blend.InvSourceAlpha
        Else
            MYDEVICE.RenderState.SourceBlend = Blend.One
            MYDEVICE.RenderState.DestinationBlend = Blend.One
        End If
    End Sub
    Public Sub SetzeAlphaBlendModeSchalter(ByVal Schalter As Boolean)
        MYDEVICE.RenderState.AlphaBlendEnable = Schalter
    End Sub
    ''' <summary>
    ''' Called once per frame: each action is checked against two Taste codes, the angles are
    ''' updated, the view offset is rebuilt, and then the eye is moved. BerechneCam must still run
    ''' afterwards to push the new view to the device.
    ''' </summary>
    Public Sub SchaueCam(ByVal SpeedM As Single, ByVal SpeedR As Short)

        If Taste(100) Or Taste(37) Then
            ' Wrap example with SpeedR 5: from 355 the sum is 360, which is above 355, so the yaw
            ' resets to 5; turning the other way from 5 gives 0, which is below 5, so it becomes
            ' 360.
            mRotatedX = mRotatedX + SpeedR
            If mRotatedX > 360 - SpeedR Then mRotatedX = SpeedR
        End If
        If Taste(102) Or Taste(39) Then
            mRotatedX = mRotatedX - SpeedR
            If mRotatedX < SpeedR Then mRotatedX = 360
        End If

        ' One pair of codes lowers the pitch and another raises it; the third pair snaps it to 90,
        ' where Cos is 0 and the view is level.
        If Taste(103) Or Taste(33) Then If mRotatedY > 0 Then mRotatedY = mRotatedY - SpeedR
        If Taste(97) Or Taste(34) Then If mRotatedY < 180 Then mRotatedY = mRotatedY + SpeedR
        If Taste(101) Or Taste(67) Then mRotatedY = 90

        ' The view is set before the moves below, and both use the same mRotatedX, so walking follows
        ' the horizontal view direction.
        SetzeViewCam(mRotatedX, mRotatedY)

        ' Vertical moves change only Y, whatever the heading.
        If Taste(105) Or Taste(65) Then SpielerHoch(SpeedM)
        If Taste(99) Or Taste(89) Then SpielerRunter(SpeedM)

        ' Forward and backward steps use the same yaw as the view offset, so movement stays in the
        ' XZ plane along the heading.
        If Taste(104) Or Taste(38) Then SpielerVorwärts(mRotatedX, SpeedM)
        If Taste(98) Or Taste(40) Then SpielerRückwärts(mRotatedX, SpeedM)

    End Sub
    ''' <summary>
    ''' Builds a left-handed look-at matrix from the eye at WeltPosition toward WeltPosition plus
    ''' ViewPosition, with +Y as up, and sets it as the device's view transform. Because it only
    ''' reads the fields, it must run after SchaueCam or SetzeViewCam to reflect their changes.
    ''' </summary>
    Public Sub BerechneCam()

        Dim Eye As Vector3 = New Vector3()
        Dim target As Vector3 = New Vector3()
        Dim Up As Vector3 = New Vector3()

        Eye.X = WeltPositionX
        Eye.Y = WeltPositionY
        Eye.Z = WeltPositionZ

        target.X = WeltPositionX + ViewPositionX
        target.Y = WeltPositionY + ViewPositionY
        target.Z = WeltPositionZ + ViewPositionZ

        Up.X = 0
        Up.Y = 1
        Up.Z = 0

        matView = Matrix.Identity
        matView = Matrix.LookAtLH(Eye, target, Up)

        MYDEVICE.SetTransform(TransformType.View, matView)

        Eye = Nothing
        target = Nothing
        Up = Nothing

    End Sub
    ''' <summary>
    ''' Converts degrees to radians by dividing by 180/pi. The horizontal part has radius 100 and
    ''' follows the yaw: 0 looks along +X and 90 along +Z. The vertical part is 1000 times
    ''' Cos(pitch): 0 gives +1000, 90 gives 0 and 180 gives -1000. The vector is not unit length,
    ''' but LookAtLH only uses its direction.
    ''' </summary>
    Public Sub SetzeViewCam(ByVal RollX As Short, ByVal RollY As Short)
        ViewPositionY = 1000 * Cos(RollY / 57.29577951308232)
        ViewPositionX = 100 * Cos(RollX / 57.29577951308232)
        ViewPositionZ = 100 * Sin(RollX / 57.29577951308232)
    End Sub
    ''' <summary>
    ''' Moves the eye Speed units along the yaw heading in XZ. For example, Roll 90 with Speed 2
    ''' adds about 0 to X and 2 to Z.
    ''' </summary>
    Private Sub SpielerVorwärts(ByVal Roll As Short, ByVal Speed As Single)
        HilfsViewX = Speed * Cos(Roll / 57.29577951308232)
        HilfsViewZ = Speed * Sin(Roll / 57.29577951308232)
        WeltPositionX = WeltPositionX + HilfsViewX
        WeltPositionZ = WeltPositionZ + HilfsViewZ
    End Sub
    ''' <summary>
    ''' Mirror of SpielerVorwärts: subtracts the same heading step, so the eye moves away from the
    ''' view direction.
    ''' </summary>
    Private Sub SpielerRückwärts(ByVal Roll As Short, ByVal Speed As Single)
        HilfsViewX = Speed * Cos(Roll / 57.29577951308232)
        HilfsViewZ = Speed * Sin(Roll / 57.29577951308232)
        WeltPositionX = WeltPositionX - HilfsViewX
        WeltPositionZ = WeltPositionZ - HilfsViewZ
    End Sub
    Private Sub SpielerHoch(ByVal Speed As Single)
        WeltPositionY = WeltPositionY + Speed
    End Sub
    Private Sub SpielerRunter(ByVal Speed As Single)
        WeltPositionY = WeltPositionY - Speed
    End Sub
    ''' <summary>
    ''' Rotates one vertex position by Winkel degrees about Mittelpunkt around a single axis and
    ''' writes only X, Y and Z of the result. If MODE matches none of the three axes, RMAT stays
    ''' identity and the position comes back unchanged.
    ''' </summary>
    Private Function DreheVertex(ByVal MODE As ROTATEMODE, ByVal Mittelpunkt As D3DVECTOR, ByVal Winkel As Integer, ByVal VertexIn As D3DVERTEX) As D3DVERTEX

        Dim HilfsVertex As D3DVERTEX

        HilfsVertex = VertexIn

        RMAT = Matrix.Identity
        PMAT = Matrix.Identity
        DMAT = Matrix.Identity

        ' Only one of these three lines can match; each turns degrees into radians for the
        ' rotation matrix.
        If MODE = ROTATEMODE.ROTATE_X Then RMAT = Matrix.RotationX(Winkel / 57.29577951308232)
        If MODE = ROTATEMODE.ROTATE_Y Then RMAT = Matrix.RotationY(Winkel / 57.29577951308232)
        If MODE = ROTATEMODE.ROTATE_Z Then RMAT = Matrix.RotationZ(Winkel / 57.29577951308232)

        ' PMAT's translation row holds the vertex's offset from the centre, so the product below
        ' starts from that offset.
        PMAT.M41 = VertexIn.X - Mittelpunkt.X
        PMAT.M42 = VertexIn.Y - Mittelpunkt.Y
        PMAT.M43 = VertexIn.Z - Mittelpunkt.Z

        ' The centre is written into RMAT's translation row after the rotation is built, so the
        ' product adds it back once the offset has been rotated.
        RMAT.M41 = Mittelpunkt.X
        RMAT.M42 = Mittelpunkt.Y
        RMAT.M43 = Mittelpunkt.Z

        ' Row-vector order: row 4 of PMAT times RMAT equals the rotated offset plus the centre,
        ' because PMAT.M44 is 1. For example, centre (0,0,0), vertex (1,0,0) and a 90-degree Z
        ' rotation give (0,1,0). Swapping the operands would not produce this.
        DMAT = Matrix.Multiply(PMAT, RMAT)

        HilfsVertex.X = DMAT.M41
        HilfsVertex.Y = DMAT.M42
        HilfsVertex.Z = DMAT.M43

        Return HilfsVertex

    End Function
    ''' <summary>
    ''' For the first Anzahl entries, rotates about X, then Y, then Z, each step working on the
    ''' previous step's result. Rotations do not commute, so this order matters. Only positive
    ''' angles are applied: zero or negative skips that axis. Anzahl 0 does nothing, and Anzahl must
    ''' not exceed the array length.
    ''' </summary>
    Public Sub DreheVertexBuffer(ByVal Mittelpunkt As D3DVECTOR, ByVal WinkelX As Integer, ByVal WinkelY As Integer, ByVal WinkelZ As Integer, ByVal Anzahl As Integer, ByRef ArrayBuffer() As mModul.D3DVERTEX)

        ' Dreht einen Vertex-Buffer

        Dim HilfsVertex As D3DVERTEX

        For a As Integer = 0 To Anzahl - 1

            HilfsVertex = ArrayBuffer(a)

            If WinkelX > 0 Then
                HilfsVertex = DreheVertex(ROTATEMODE.ROTATE_X, Mittelpunkt, WinkelX, ArrayBuffer(a))
                ArrayBuffer(a) = HilfsVertex
            End If
            If WinkelY > 0 Then
                HilfsVertex = DreheVertex(ROTATEMODE.ROTATE_Y, Mittelpunkt, WinkelY, ArrayBuffer(a))
                ArrayBuffer(a) = HilfsVertex
            End If
            If WinkelZ > 0 Then
                HilfsVertex = DreheVertex(ROTATEMODE.ROTATE_Z, Mittelpunkt, WinkelZ, ArrayBuffer(a))
                ArrayBuffer(a) = HilfsVertex
            End If

            ' Writes back either the last rotated result or, when no angle was positive, the
            ' unchanged entry.
            ArrayBuffer(a) = HilfsVertex

        Next a

    End Sub
    ''' <summary>
    ''' TestCooperativeLevel runs before On Error Resume Next, so anything it raises reaches the
    ''' caller. After that, failures in clearing, sky drawing or BeginScene are skipped silently.
    ''' The clear sets colour to black, depth to 1.0 and stencil to 0, and the sky is stretched onto
    ''' the back buffer before the scene so that geometry draws over it.
    ''' </summary>
    Public Sub StartSynchronisation(ByVal TheMode As Boolean)
        MYDEVICE.TestCooperativeLevel()
        On Error Resume Next
        MYDEVICE.Clear(ClearFlags.Target Or ClearFlags.ZBuffer, Color.Black, 1.0F, 0)
        ' mRotatedX and mRotatedY are passed as the sky offsets, so the backdrop scrolls with yaw and
        ' pitch.
        If TheMode = True Then MaleSky(mRotatedX, mRotatedY)
        MYDEVICE.BeginScene()
    End Sub
    ''' <summary>
    ''' Ends the scene and presents it. DoEvents then lets the window process its messages inside
    ''' the game loop, and TheFrame is passed to Thread.Sleep as a millisecond pause. Errors in any
    ''' of these steps are ignored.
    ''' </summary>
    Public Sub EndeSynchronisation(ByVal [TheFrame] As FRAMES)
        On Error Resume Next
        MYDEVICE.EndScene()
        MYDEVICE.Present()
        System.Windows.Forms.Application.DoEvents()
        Threading.Thread.Sleep([TheFrame])
    End Sub

    ''' <summary>
    ''' Lower bound that MaleSky applies to the horizontal sky offset.
    ''' </summary>
    Private TheSkyDrehSpeed As Integer

    ''' <summary>
    ''' Sky image in the default pool, created by LeseSkyBild and released by LöscheSkyBild.
    ''' </summary>
    Private TheSurface As Surface

    ''' <summary>
    ''' Loads the file into a GDI bitmap, copies it into a device surface and releases the bitmap.
    ''' With errors ignored, an unreadable file leaves TheSurface as it was.
    ''' </summary>
    Public Sub LeseSkyBild(ByVal DateiName As String)
        On Error Resume Next
        Dim TheBild As New Bitmap(DateiName)
        TheSurface = New Surface(MYDEVICE, TheBild, Pool.Default)
        TheBild.Dispose()
        TheBild = Nothing
    End Sub
    ''' <summary>
    ''' Releases the sky surface; when none is loaded, the error is ignored.
    ''' </summary>
    Public Sub LöscheSkyBild()
        On Error Resume Next
        TheSurface.Dispose()
        TheSurface = Nothing
    End Sub
    ''' <summary>
    ''' Stretches the Quelle rectangle of the given surface onto the Ziel rectangle of the back
    ''' buffer using linear filtering. The parameter TheSurface hides the field of the same name.
    ''' </summary>
    Private Sub KopiereBild(ByVal ZuX As Integer, ByVal ZuY As Integer, ByVal ZuBreite As Integer, ByVal ZuHöhe As Integer, ByVal VonX As Integer, ByVal VonY As Integer, ByVal VonBreite As Integer, ByVal VonHöhe As Integer, ByVal TheSurface As Surface)
        On Error Resume Next
        Dim Ziel As Rectangle = New Rectangle()
        Dim Quelle As Rectangle = New Rectangle()
        Ziel.X = ZuX
        Ziel.Y = ZuY
        Ziel.Width = ZuBreite
        Ziel.Height = ZuHöhe
        Quelle.X = VonX
        Quelle.Y = VonY
        Quelle.Width = VonBreite
        Quelle.Height = VonHöhe
        MYDEVICE.StretchRectangle(TheSurface, Quelle, MYDEVICE.GetBackBuffer(0, 0, BackBufferType.Mono), Ziel, TextureFilter.Linear)
        Ziel = Nothing
        Quelle = Nothing
    End Sub
    ''' <summary>
    ''' Takes a 360 by 180 source window starting at x = 360 - V and y = H, and stretches it over
    ''' the whole screen. For example, V 90 and H 90 read (270, 90, 360, 180). Across the yaw range,
    ''' x spans about 0 to 360, so the image must be wide and tall enough for the window plus the
    ''' offsets.
    ''' </summary>
    Private Sub MaleSky(ByVal V As Integer, ByVal H As Integer)
        On Error Resume Next
        If V < TheSkyDrehSpeed Then V = TheSkyDrehSpeed
        KopiereBild(0, 0, mSchirmBreite, mSchirmHöhe, -V + 360, H, 360, 180, TheSurface)
    End Sub

    ''' <summary>
    ''' With Modus False the texture keeps the file's own size and default settings. With Modus True
    ''' it is forced to the given size, A8R8G8B8 format, default pool and a full mip chain (levels
    ''' 0), and opaque black becomes transparent through the colour key. Errors are ignored, so on
    ''' failure the caller's TheTextur stays as it was.
    ''' </summary>
    Public Sub LeseSprite(ByVal DateiName As String, ByRef TheTextur As Texture, ByVal BreiteTextur As Integer, ByVal HöheTextur As Integer, ByVal Modus As Boolean)
        On Error Resume Next
        If Modus = False Then
            TheTextur = TextureLoader.FromFile(MYDEVICE, DateiName)
        Else
            TheTextur = TextureLoader.FromFile(MYDEVICE, DateiName, BreiteTextur, HöheTextur, 0, Usage.None, Format.A8R8G8B8, Pool.Default, Filter.Triangle, Filter.Linear, Color.Black.ToArgb)
        End If
    End Sub
    ''' <summary>
    ''' Releases the texture; a Nothing texture raises an error that is ignored.
    ''' </summary>
    Public Sub LöscheSprite(ByVal TheTextur As Texture)
        On Error Resume Next
        TheTextur.Dispose()
        TheTextur = Nothing
    End Sub
    ''' <summary>
    ''' Draws a Breite by Höhe region at VonX, VonY of the texture at scale 1, rotated by Rotate
    ''' degrees (divided by 57.296) about the region's middle, placed at AnX, AnY, with white so
    ''' colours stay unchanged. Sprite.Draw expects TheSprite.Begin to have been called.
    ''' </summary>
    Public Sub KopiereSprite(ByVal TheTextur As Texture, ByVal AnX As Integer, ByVal AnY As Integer, ByVal VonX As Integer, ByVal VonY As Integer, ByVal Breite As Integer, ByVal Höhe As Integer, ByVal Rotate As Integer)
        On Error Resume Next
        Dim TheTarget As New Vector2
        Dim TheFaktor As New Vector2
        Dim TheCenter As New Vector2
        TheTarget.X = AnX
        TheTarget.Y = AnY
        TheFaktor.X = 1.0F
        TheFaktor.Y = 1.0F
        TheCenter.X = Breite / 2
        TheCenter.Y = Höhe / 2
        Dim TheRectangle As New Rectangle()
        TheRectangle.X = VonX
        TheRectangle.Y = VonY
        TheRectangle.Width = Breite
        TheRectangle.Height = Höhe
        TheSprite.Draw(TheTextur, TheRectangle, TheFaktor, TheCenter, Rotate / 57.296, TheTarget, Color.White.ToArgb)
        TheRectangle = Nothing
        TheTarget = Nothing
        TheFaktor = Nothing
        TheCenter = Nothing
    End Sub
    ''' <summary>
    ''' Sprite used by KopiereSprite; it must be created before any sprite or text drawing.
    ''' </summary>
    Private TheSprite As Sprite
    ' Der Zeichensatz
    Private FontBuffer As Texture

    ''' <summary>
    ''' Glyph cell size, set to 16 by 16 in InitFont; it is 0 until then.
    ''' </summary>
    Private FontBreite As Integer
    Private FontHöhe As Integer

    ''' <summary>
    ''' Fills the glyph offset tables for indices 0 to 39 as two rows of 20 cells of 16 pixels, with
    ''' index = row * 20 + column. For example, index 25 is row 1, column 5, giving (80, 16). The
    ''' grid is 320 by 32, matching the forced size in LeseZeichensatz.
    ''' </summary>
    Private Sub InitFont()
        FontBreite = 16
        FontHöhe = 16
        Dim XX, YY As Integer
        Dim ZF As Byte
        YY = 0
        ZF = 0
        For YF As Integer = 1 To 2
            XX = 0
            For XF As Integer = 1 To 20
                XFontHohl(ZF) = XX
                YFontHohl(ZF) = YY
                XX = XX + FontBreite
                ZF = ZF + 1
            Next XF
            YY = YY + FontHöhe
        Next YF
    End Sub
    ''' <summary>
    ''' Unlike the sprite and sky loaders, this has no error trap, so a failed load raises to the
    ''' caller. Modus True forces the 320 by 32 glyph grid, A8R8G8B8 format, linear filters and
    ''' black as the transparent colour key.
    ''' </summary>
    Public Sub LeseZeichensatz(ByVal DateiName As String, ByVal Modus As Boolean)
        If Modus = False Then
            FontBuffer = TextureLoader.FromFile(MYDEVICE, DateiName)
        Else
            FontBuffer = TextureLoader.FromFile(MYDEVICE, DateiName, 320, 32, 0, Usage.None, Format.A8R8G8B8, Pool.Default, Filter.Linear, Filter.Linear, Color.Black.ToArgb)
        End If
    End Sub
    Public Sub LöscheZeichensatz()
        On Error Resume Next
        FontBuffer.Dispose()
        FontBuffer = Nothing
    End Sub
    ''' <summary>
    ''' Lowercases the character so both cases share one glyph, then draws its 16 by 16 cell at X, Y
    ''' without rotation. Any character not listed draws nothing.
    ''' </summary>
    Public Sub ZeichenAusgabe(ByVal X As Integer, ByVal Y As Integer, ByVal C As Char)
        Select Case CChar(StrConv(C, VbStrConv.Lowercase))
            ' Letters a to z take glyph indices 0 to 25 in alphabetical order.
            Case "a"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(0)
                FontRect.Y = YFontHohl(0)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "b"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(1)
                FontRect.Y = YFontHohl(1)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "c"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(2)
                FontRect.Y = YFontHohl(2)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "d"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(3)
                FontRect.Y = YFontHohl(3)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "e"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(4)
                FontRect.Y = YFontHohl(4)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "f"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(5)
                FontRect.Y = YFontHohl(5)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "g"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(6)
                FontRect.Y = YFontHohl(6)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "h"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(7)
                FontRect.Y = YFontHohl(7)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "i"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(8)
                FontRect.Y = YFontHohl(8)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "j"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(9)
                FontRect.Y = YFontHohl(9)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "k"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(10)
                FontRect.Y = YFontHohl(10)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "l"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(11)
                FontRect.Y = YFontHohl(11)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "m"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(12)
                FontRect.Y = YFontHohl(12)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "n"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(13)
                FontRect.Y = YFontHohl(13)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "o"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(14)
                FontRect.Y = YFontHohl(14)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "p"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(15)
                FontRect.Y = YFontHohl(15)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "q"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(16)
                FontRect.Y = YFontHohl(16)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "r"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(17)
                FontRect.Y = YFontHohl(17)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "s"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(18)
                FontRect.Y = YFontHohl(18)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "t"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(19)
                FontRect.Y = YFontHohl(19)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "u"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(20)
                FontRect.Y = YFontHohl(20)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "v"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(21)
                FontRect.Y = YFontHohl(21)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "w"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(22)
                FontRect.Y = YFontHohl(22)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "x"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(23)
                FontRect.Y = YFontHohl(23)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "y"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(24)
                FontRect.Y = YFontHohl(24)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "z"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(25)
                FontRect.Y = YFontHohl(25)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            ' Digits 1 to 9 take indices 26 to 34; 0 follows them at 35.
            Case "1"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(26)
                FontRect.Y = YFontHohl(26)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "2"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(27)
                FontRect.Y = YFontHohl(27)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "3"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(28)
                FontRect.Y = YFontHohl(28)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "4"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(29)
                FontRect.Y = YFontHohl(29)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "5"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(30)
                FontRect.Y = YFontHohl(30)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "6"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(31)
                FontRect.Y = YFontHohl(31)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "7"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(32)
                FontRect.Y = YFontHohl(32)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "8"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(33)
                FontRect.Y = YFontHohl(33)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "9"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(34)
                FontRect.Y = YFontHohl(34)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "0"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(35)
                FontRect.Y = YFontHohl(35)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            ' Period, space, bar and minus fill the last four cells, 36 to 39.
            Case "."
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(36)
                FontRect.Y = YFontHohl(36)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case " "
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(37)
                FontRect.Y = YFontHohl(37)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "|"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(38)
                FontRect.Y = YFontHohl(38)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
            Case "-"
                Dim FontRect As Rectangle
                FontRect.X = XFontHohl(39)
                FontRect.Y = YFontHohl(39)
                FontRect.Width = FontBreite
                FontRect.Height = FontHöhe
                KopiereSprite(FontBuffer, X, Y, FontRect.X, FontRect.Y, FontRect.Width, FontRect.Height, 0)
        End Select
    End Sub
    ''' <summary>
    ''' Advances a fixed 16 pixels per character. With Center True, X is ignored and the start is
    ''' half the screen width minus 8 per character: a width of 640 and "hello" give 320 - 40 = 280.
    ''' The Double result of the division is rounded when stored in an Integer. Empty text draws
    ''' nothing.
    ''' </summary>
    Public Sub TextAusgabe(ByVal X As Integer, ByVal Y As Integer, ByVal Text As String, ByVal Center As Boolean)
        Dim Laenge As Short
        Dim TextChar As Char
        Laenge = Len(Text)
        Dim XN As Integer
        If Center = True Then
            XN = mSchirmBreite / 2 - Laenge * 16 / 2
        Else
            XN = X
        End If
        X = XN
        For K As Short = 1 To Laenge
            TextChar = Mid(Text, K, 1)
            ZeichenAusgabe(X, Y, TextChar)
            X = X + 16
        Next K
    End Sub
    ''' <summary>
    ''' Handles one key value per call. A non-zero value other than 8 is appended while the text is
    ''' shorter than MaxiMal; 8 removes the last character. The text is then drawn and returned, so
    ''' the caller must keep the result. For example, "ab" with 99 and MaxiMal 3 becomes "abc", and
    ''' a further 100 leaves "abc".
    ''' </summary>
    Public Function TextEingabe(ByVal Asci As Short, ByVal X As Integer, ByVal Y As Integer, ByVal Center As Boolean, ByVal MaxiMal As Byte, ByVal FontBackup As String) As String
        If Len(FontBackup) < MaxiMal Then If Asci <> 0 Then If Asci <> 8 Then FontBackup = FontBackup & Chr(Asci)
        If Asci = 8 Then If Len(FontBackup) > 0 Then FontBackup = Left(FontBackup, Len(FontBackup) - 1)
        Asci = 0
        TextAusgabe(X, Y, FontBackup, Center)
        Return FontBackup
    End Function
    ''' <summary>
    ''' True only when Self lies strictly inside the box widened by 0.1 on every side, on all three
    ''' axes. For example, with Min.X 0 and Max.X 1, an X of 1.05 passes and 1.1 fails.
    ''' </summary>
    Public Function VektorCollision(ByVal Min As Vector3, ByVal Max As Vector3, ByVal Self As Vector3) As Boolean
        Dim X As Boolean = False
        If Self.X > Min.X - 0.1F Then If Self.X < Max.X + 0.1F Then If Self.Y > Min.Y - 0.1F Then If Self.Y < Max.Y + 0.1F Then If Self.Z > Min.Z - 0.1F Then If Self.Z < Max.Z + 0.1F Then X = True
        Return X
    End Function
    ''' <summary>
    ''' Compares the squared distance with R squared, which avoids a square root, and counts
    ''' touching as a hit. For example, U (3,4,0), V at the origin and R 5 give 25 &lt;= 25, so the
    ''' result is True. A negative R acts like its absolute value.
    ''' </summary>
    Public Function KugelCollision(ByVal U As Vector3, ByVal V As Vector3, ByVal R As Single) As Boolean
        Dim L As Vector3
        L.X = U.X - V.X
        L.Y = U.Y - V.Y
        L.Z = U.Z - V.Z
        Dim LL As Single
        LL = L.X * L.X + L.Y * L.Y + L.Z * L.Z
        If LL <= R * R Then
            KugelCollision = True
        Else
            KugelCollision = False
        End If
    End Function
    ''' <summary>
    ''' The inverse of a box test: True when Self lies beyond Min or Max on any axis. Points exactly
    ''' on a face count as inside.
    ''' </summary>
    Public Function RaumCollision(ByVal Min As Vector3, ByVal Max As Vector3, ByVal Self As Vector3) As Boolean
        Dim X As Boolean = False

        If Self.X < Min.X Then X = True
        If Self.Y < Min.Y Then X = True
        If Self.Z < Min.Z Then X = True
        If Self.X > Max.X Then X = True
        If Self.Y > Max.Y Then X = True
        If Self.Z > Max.Z Then X = True

        Return X
    End Function


    ''' <summary>
    ''' Initialises one animation slot: the current frame starts at Start and the countdown at
    ''' Pause.
    ''' </summary>
    Public Sub SetzeTexturAnimation(ByVal AnimationNummer As Byte, ByVal Start As Byte, ByVal Ende As Byte, ByVal Pause As Byte)
        TexturAnimationBuffer(AnimationNummer) = Start
        TexturAnimationPause(AnimationNummer) = Pause
        TexturAnimationStart(AnimationNummer) = Start
        TexturAnimationEnde(AnimationNummer) = Ende
        TexturAnimationZaehler(AnimationNummer) = Pause
    End Sub
    ''' <summary>
    ''' Call once per tick. While the countdown is above 0 it decreases. At 0 it reloads Pause and
    ''' the frame advances, or wraps to Start once it has reached Ende. Each frame therefore lasts
    ''' Pause + 1 calls: Start 2, Ende 4 and Pause 1 show 2, 2, 3, 3, 4, 4, 2, and so on. If Start
    ''' is above Ende, the slot stays on Start.
    ''' </summary>
    Public Sub TexturAnimation(ByVal AnimationNummer As Byte)
        If TexturAnimationZaehler(AnimationNummer) <= 0 Then
            TexturAnimationZaehler(AnimationNummer) = TexturAnimationPause(AnimationNummer)
            If TexturAnimationBuffer(AnimationNummer) >= TexturAnimationEnde(AnimationNummer) Then
                TexturAnimationBuffer(AnimationNummer) = TexturAnimationStart(AnimationNummer)
            Else
                TexturAnimationBuffer(AnimationNummer) += 1
            End If
        Else
            TexturAnimationZaehler(AnimationNummer) -= 1
        End If
    End Sub
    ''' <summary>
    ''' Returns the slot's current frame number and changes nothing.
    ''' </summary>
    Public Function SetTexturFromAnimation(ByVal AnimationNummer As Byte) As Integer
        SetTexturFromAnimation = TexturAnimationBuffer(AnimationNummer)
    End Function
End Class
