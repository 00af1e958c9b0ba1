''' <summary>
''' Wraps DirectDraw to run a fixed 320×200, 32-bit fullscreen display with one flipping back
''' buffer, up to 101 numbered image surfaces loaded from bitmap files, an optional off-screen dual
''' playfield twice the screen size, and a 16×16 bitmap font. The constructor only builds the font
''' cell table, and Aktiviere must run next to take over the form, create the surfaces and load the
''' font image into slot 0. Each frame starts with BeginSynchronisation, which clears the back
''' buffer, and ends with EndeSynchronisation, which flips and then waits out the frame time.
''' Drawing calls copy either straight into the back buffer or into the playfield, and
''' ShowDualPlayField then copies a screen-sized window of the playfield to the back buffer.
''' DeAktiviere releases everything in reverse order and must get the same Playfield flag as
''' Aktiviere.
''' </summary>
Public Class MKDRAW
    ''' <summary>
    ''' ShowCursor changes the Win32 display counter, so the 0 in Aktiviere and the 1 in DeAktiviere
    ''' must stay paired for the cursor to come back.
    ''' </summary>
    Private Declare Function ShowCursor Lib "user32" (ByVal bShow As Integer) As Integer
    Private Declare Function GetTickCount Lib "kernel32" () As Integer

    '*** Public ***
    Public SchirmBreite, SchirmHöhe As Integer
    ''' <summary>
    ''' Aktiviere sets these to twice the screen size (640×400), and the clamping in
    ''' ShowDualPlayField relies on that ratio.
    ''' </summary>
    Public PlayFieldBreite, PlayFieldHöhe As Integer
    ''' <summary>
    ''' Values are frame lengths in units of 10 ms as returned by Zeitmessung: Frames25 = 4 gives 40
    ''' ms, at most 25 frames per second, and Frames18 = 6 gives 60 ms, about 16.7 frames per
    ''' second.
    ''' </summary>
    Public Enum FRAMES
        Frames18 = 6
        Frames25 = 4
    End Enum
    '*** Private ***
    Private MessungStart As Long
    '*** Package ***
    Dim MyDevice As Microsoft.DirectX.DirectDraw.Device
    ''' <summary>
    ''' The primary is the visible surface; MyBackBuffer is attached to it in the flip chain and
    ''' receives all screen drawing until EndeSynchronisation flips.
    ''' </summary>
    Dim MyPrimary As Microsoft.DirectX.DirectDraw.Surface
    Dim MyPrimaryDescription As Microsoft.DirectX.DirectDraw.SurfaceDescription
    Dim MyPrimaryCaps As Microsoft.DirectX.DirectDraw.SurfaceCaps
    Dim MyBackBuffer As Microsoft.DirectX.DirectDraw.Surface
    Dim MyBackBufferDescription As Microsoft.DirectX.DirectDraw.SurfaceDescription
    Dim MyBackBufferCaps As Microsoft.DirectX.DirectDraw.SurfaceCaps
    ''' <summary>
    ''' Image slots 0 to 100 are filled by LeseBild; slot 0 holds the font image loaded by
    ''' Aktiviere, so loading another picture there replaces the font glyphs.
    ''' </summary>
    Dim MySurface(100) As Microsoft.DirectX.DirectDraw.Surface
    Dim MySurfaceDescription(100) As Microsoft.DirectX.DirectDraw.SurfaceDescription
    Dim MySurfaceBufferCaps(100) As Microsoft.DirectX.DirectDraw.SurfaceCaps
    Dim MySurfaceColorKey(100) As Microsoft.DirectX.DirectDraw.ColorKey
    Dim MyPlayFieldSurface As Microsoft.DirectX.DirectDraw.Surface
    Dim MyPlayFieldSurfaceDescription As Microsoft.DirectX.DirectDraw.SurfaceDescription
    Dim MyPlayFieldSurfaceBufferCaps As Microsoft.DirectX.DirectDraw.SurfaceCaps
    Dim MyPlayFieldSurfaceColorKey As Microsoft.DirectX.DirectDraw.ColorKey

    ''' <summary>
    ''' The cooperative level must be set on the form before the display mode, and the device must
    ''' exist before any surface is created, including the playfield and the font in slot 0.
    ''' Transparent only affects the playfield here; the font is always loaded with black as its
    ''' color key.
    ''' </summary>
    Public Sub Aktiviere(ByVal JourForm As System.Windows.Forms.Form, ByVal Playfield As Boolean, ByVal Transparent As Boolean)
        ShowCursor(0)
        SchirmBreite = 320
        SchirmHöhe = 200
        PlayFieldBreite = 2 * SchirmBreite
        PlayFieldHöhe = 2 * SchirmHöhe
        MyDevice = New Microsoft.DirectX.DirectDraw.Device()
        With MyDevice
            .SetCooperativeLevel(JourForm, Microsoft.DirectX.DirectDraw.CooperativeLevelFlags.FullscreenExclusive)
            .SetDisplayMode(SchirmBreite, SchirmHöhe, 32, 0, False)
        End With
        ' A complex, flippable primary with BackBufferCount 1 makes DirectDraw build the primary
        ' and its back buffer as one chain in video memory.
        MyPrimaryDescription = New Microsoft.DirectX.DirectDraw.SurfaceDescription()
        With MyPrimaryDescription
            .SurfaceCaps.PrimarySurface = True
            .SurfaceCaps.VideoMemory = True
            .SurfaceCaps.Flip = True
            .SurfaceCaps.Complex = True
            .BackBufferCount = 1
        End With
        MyPrimary = New Microsoft.DirectX.DirectDraw.Surface(MyPrimaryDescription, MyDevice)
        MyBackBufferCaps = New Microsoft.DirectX.DirectDraw.SurfaceCaps()
        MyBackBufferCaps.BackBuffer = True
        MyBackBufferCaps.VideoMemory = True
        ' The back buffer is not created on its own but fetched from the chain; flipping swaps it
        ' with the primary.
        MyBackBuffer = MyPrimary.GetAttachedSurface(MyBackBufferCaps)
        If Playfield Then ErstelleDualPlayfield(PlayFieldBreite, PlayFieldHöhe, Transparent)
        LeseBild(0, "font16.bmp", True)
    End Sub
    ''' <summary>
    ''' Transparent is used only to drop the color key reference. Pass the same Playfield value as
    ''' to Aktiviere, because Dispose is called directly on the playfield surface, which exists only
    ''' if Aktiviere created it.
    ''' </summary>
    Public Sub DeAktiviere(ByVal JourForm As System.Windows.Forms.Form, ByVal Playfield As Boolean, ByVal Transparent As Boolean)
        LöscheBild(0, True)
        If Playfield Then LöscheDualPlayField(Transparent)
        MyBackBuffer.Dispose()
        MyBackBuffer = Nothing
        MyBackBufferCaps = Nothing
        MyPrimary.Dispose()
        MyPrimary = Nothing
        MyPrimaryDescription = Nothing
        ' The cooperative level goes back to normal before the device is disposed, so the form
        ' leaves exclusive fullscreen mode.
        MyDevice.SetCooperativeLevel(JourForm, Microsoft.DirectX.DirectDraw.CooperativeLevelFlags.Normal)
        MyDevice.Dispose()
        MyDevice = Nothing
        ShowCursor(1)
    End Sub

    ''' <summary>
    ''' A blank 32-bit bitmap of the requested size supplies only the dimensions and starting pixels
    ''' for the system-memory surface, and it is disposed right after. With Transparent, pure black
    ''' (low and high key both RGB(0,0,0)) becomes the source color key, so black pixels are skipped
    ''' whenever the playfield is drawn with key flags.
    ''' </summary>
    Private Sub ErstelleDualPlayfield(ByVal Breite As Integer, ByVal Höhe As Integer, ByVal Transparent As Boolean)
        Dim Paramater As New System.Drawing.Bitmap(Breite, Höhe, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
        MyPlayFieldSurfaceDescription = New Microsoft.DirectX.DirectDraw.SurfaceDescription()
        With MyPlayFieldSurfaceDescription
            .SurfaceCaps.OffScreenPlain = True
            .SurfaceCaps.SystemMemory = True
        End With
        MyPlayFieldSurface = New Microsoft.DirectX.DirectDraw.Surface(Paramater, MyPlayFieldSurfaceDescription, MyDevice)
        Paramater.Dispose()
        If Transparent Then
            MyPlayFieldSurfaceColorKey = New Microsoft.DirectX.DirectDraw.ColorKey
            MyPlayFieldSurfaceColorKey.ColorSpaceLowValue = RGB(0, 0, 0)
            MyPlayFieldSurfaceColorKey.ColorSpaceHighValue = RGB(0, 0, 0)
            MyPlayFieldSurface.SetColorKey(Microsoft.DirectX.DirectDraw.ColorKeyFlags.SourceDraw, MyPlayFieldSurfaceColorKey)
        End If
        ' Stores the real size so that the clamping in the playfield drawing methods uses it.
        PlayFieldBreite = Breite
        PlayFieldHöhe = Höhe
    End Sub
    Private Sub LöscheDualPlayField(ByVal Transparent As Boolean)
        If Transparent Then MyPlayFieldSurfaceColorKey = Nothing
        MyPlayFieldSurfaceDescription = Nothing
        MyPlayFieldSurface.Dispose()
        MyPlayFieldSurface = Nothing
    End Sub
    ''' <summary>
    ''' Fills the whole playfield with black; on a transparent playfield this also makes every pixel
    ''' see-through.
    ''' </summary>
    Public Sub ClearDualPlayField()
        MyPlayFieldSurface.ColorFill(System.Drawing.Color.Black)
    End Sub
    ''' <summary>
    ''' Copies a 320×200 window of the playfield, starting at playfield pixel X,Y, to the top-left
    ''' corner of the back buffer. With Transparent, black playfield pixels leave whatever is
    ''' already in the back buffer visible.
    ''' </summary>
    Public Sub ShowDualPlayField(ByVal X As Integer, ByVal Y As Integer, ByVal Transparent As Boolean)
        Dim XPos As Integer = 0
        Dim YPos As Integer = 0
        Dim MyRectangle As New System.Drawing.Rectangle
        Dim VonX As Integer = X
        Dim VonY As Integer = Y
        ' An offset past the last full window is set to SchirmBreite, which equals that last
        ' offset only because the playfield is twice the screen width: X = 500 exceeds 640 − 320 =
        ' 320 and becomes 320. The height check works the same way with 200.
        If VonX > PlayFieldBreite - SchirmBreite Then VonX = SchirmBreite
        If VonX < 0 Then VonX = 0
        If VonY > PlayFieldHöhe - SchirmHöhe Then VonY = SchirmHöhe
        If VonY < 0 Then VonY = 0
        With MyRectangle
            .X = VonX
            .Y = VonY
            .Width = SchirmBreite
            .Height = SchirmHöhe
        End With
        If Not Transparent Then MyBackBuffer.DrawFast(XPos, YPos, MyPlayFieldSurface, MyRectangle, Microsoft.DirectX.DirectDraw.DrawFastFlags.Wait) Else MyBackBuffer.DrawFast(XPos, YPos, MyPlayFieldSurface, MyRectangle, Microsoft.DirectX.DirectDraw.DrawFastFlags.Wait Or Microsoft.DirectX.DirectDraw.DrawFastFlags.SourceColorKey)
        MyRectangle = Nothing
    End Sub
    ''' <summary>
    ''' Copies a Breite×Höhe rectangle from image slot Nummer into the playfield at AnX,AnY without
    ''' scaling. The target position is clamped so the rectangle stays inside the playfield, so AnX
    ''' = 630 with Breite 16 becomes 624; the source rectangle is not checked.
    ''' </summary>
    Public Sub KopierePlayFieldBild(ByVal Nummer As Integer, ByVal AnX As Integer, ByVal AnY As Integer, ByVal VonX As Integer, ByVal VonY As Integer, ByVal Breite As Integer, ByVal Höhe As Integer, ByVal Transparent As Boolean)
        If AnX > PlayFieldBreite - Breite Then AnX = PlayFieldBreite - Breite
        If AnX < 0 Then AnX = 0
        If AnY > PlayFieldHöhe - Höhe Then AnY = PlayFieldHöhe - Höhe
        If AnY < 0 Then AnY = 0
        Dim MyQuelle As New System.Drawing.Rectangle
        With MyQuelle
            .X = VonX
            .Y = VonY
            .Width = Breite
            .Height = Höhe
        End With
        If Not Transparent Then MyPlayFieldSurface.DrawFast(AnX, AnY, MySurface(Nummer), MyQuelle, Microsoft.DirectX.DirectDraw.DrawFastFlags.Wait) Else MyPlayFieldSurface.DrawFast(AnX, AnY, MySurface(Nummer), MyQuelle, Microsoft.DirectX.DirectDraw.DrawFastFlags.Wait Or Microsoft.DirectX.DirectDraw.DrawFastFlags.SourceColorKey)
        MyQuelle = Nothing
    End Sub
    ''' <summary>
    ''' Works like KopierePlayFieldBild but scales the source rectangle to the target size, using
    ''' Draw instead of DrawFast. Only the target position is clamped against the target size; the
    ''' width and height are left as given.
    ''' </summary>
    Public Sub KopierePlayFieldStrechBild(ByVal Nummer As Byte, ByVal AnX As Integer, ByVal AnY As Integer, ByVal AnBreite As Integer, ByVal AnHöhe As Integer, ByVal VonX As Integer, ByVal VonY As Integer, ByVal VonBreite As Integer, ByVal VonHöhe As Integer, ByVal Transparent As Boolean)
        If AnX > PlayFieldBreite - AnBreite Then AnX = PlayFieldBreite - AnBreite
        If AnX < 0 Then AnX = 0
        If AnY > PlayFieldHöhe - AnHöhe Then AnY = PlayFieldHöhe - AnHöhe
        If AnY < 0 Then AnY = 0
        Dim MyZiel As New System.Drawing.Rectangle
        Dim MyQuelle As New System.Drawing.Rectangle
        With MyZiel
            .X = AnX
            .Y = AnY
            .Width = AnBreite
            .Height = AnHöhe
        End With
        With MyQuelle
            .X = VonX
            .Y = VonY
            .Width = VonBreite
            .Height = VonHöhe
        End With
        If Not Transparent Then MyPlayFieldSurface.Draw(MyZiel, MySurface(Nummer), MyQuelle, Microsoft.DirectX.DirectDraw.DrawFlags.Wait) Else MyPlayFieldSurface.Draw(MyZiel, MySurface(Nummer), MyQuelle, Microsoft.DirectX.DirectDraw.DrawFlags.KeySource)
        MyQuelle = Nothing
        MyZiel = Nothing
    End Sub

    ''' <summary>
    ''' Loads the bitmap file into a new system-memory surface in slot Nummer, sized by the file; a
    ''' Nummer above 100 is outside the arrays. With Transparent, pure black becomes the source
    ''' color key. This method does not release a surface already in the slot, so call LöscheBild
    ''' before loading into a used slot.
    ''' </summary>
    Public Sub LeseBild(ByVal Nummer As Byte, ByVal DateiName As String, ByVal Transparent As Boolean)
        MySurfaceDescription(Nummer) = New Microsoft.DirectX.DirectDraw.SurfaceDescription()
        With MySurfaceDescription(Nummer)
            .SurfaceCaps.OffScreenPlain = True
            .SurfaceCaps.SystemMemory = True
        End With
        MySurface(Nummer) = New Microsoft.DirectX.DirectDraw.Surface(DateiName, MySurfaceDescription(Nummer), MyDevice)
        If Transparent Then
            MySurfaceColorKey(Nummer) = New Microsoft.DirectX.DirectDraw.ColorKey
            MySurfaceColorKey(Nummer).ColorSpaceLowValue = RGB(0, 0, 0)
            MySurfaceColorKey(Nummer).ColorSpaceHighValue = RGB(0, 0, 0)
            MySurface(Nummer).SetColorKey(Microsoft.DirectX.DirectDraw.ColorKeyFlags.SourceDraw, MySurfaceColorKey(Nummer))
        End If
    End Sub
    ''' <summary>
    ''' Releases the surface in slot Nummer and clears the slot; the slot must hold a surface, since
    ''' Dispose is called on it directly.
    ''' </summary>
    Public Sub LöscheBild(ByVal Nummer As Byte, ByVal Transparent As Boolean)
        If Transparent Then MySurfaceColorKey(Nummer) = Nothing
        MySurfaceDescription(Nummer) = Nothing
        MySurface(Nummer).Dispose()
        MySurface(Nummer) = Nothing
    End Sub
    ''' <summary>
    ''' Screen counterpart of KopierePlayFieldBild: it copies into the back buffer and clamps the
    ''' target to the 320×200 screen. For example, AnX = 310 with Breite = 16 gives 320 − 16 = 304,
    ''' so a glyph placed there sits at the right edge instead of being cut off.
    ''' </summary>
    Public Sub KopiereBild(ByVal Nummer As Integer, ByVal AnX As Integer, ByVal AnY As Integer, ByVal VonX As Integer, ByVal VonY As Integer, ByVal Breite As Integer, ByVal Höhe As Integer, ByVal Transparent As Boolean)
        If AnX > SchirmBreite - Breite Then AnX = SchirmBreite - Breite
        If AnX < 0 Then AnX = 0
        If AnY > SchirmHöhe - Höhe Then AnY = SchirmHöhe - Höhe
        If AnY < 0 Then AnY = 0
        Dim MyQuelle As New System.Drawing.Rectangle
        With MyQuelle
            .X = VonX
            .Y = VonY
            .Width = Breite
            .Height = Höhe
        End With
        If Not Transparent Then MyBackBuffer.DrawFast(AnX, AnY, MySurface(Nummer), MyQuelle, Microsoft.DirectX.DirectDraw.DrawFastFlags.Wait) Else MyBackBuffer.DrawFast(AnX, AnY, MySurface(Nummer), MyQuelle, Microsoft.DirectX.DirectDraw.DrawFastFlags.Wait Or Microsoft.DirectX.DirectDraw.DrawFastFlags.SourceColorKey)
        MyQuelle = Nothing
    End Sub
    ''' <summary>
    ''' Scaled copy into the back buffer; as in the playfield version, only the target position is
    ''' clamped.
    ''' </summary>
    Public Sub KopiereStrechBild(ByVal Nummer As Byte, ByVal AnX As Integer, ByVal AnY As Integer, ByVal AnBreite As Integer, ByVal AnHöhe As Integer, ByVal VonX As Integer, ByVal VonY As Integer, ByVal VonBreite As Integer, ByVal VonHöhe As Integer, ByVal Transparent As Boolean)
        If AnX > SchirmBreite - AnBreite Then AnX = SchirmBreite - AnBreite
        If AnX < 0 Then AnX = 0
        If AnY > SchirmHöhe - AnHöhe Then AnY = SchirmHöhe - AnHöhe
        If AnY < 0 Then AnY = 0
        Dim MyZiel As New System.Drawing.Rectangle
        Dim MyQuelle As New System.Drawing.Rectangle
        With MyZiel
            .X = AnX
            .Y = AnY
            .Width = AnBreite
            .Height = AnHöhe
        End With
        With MyQuelle
            .X = VonX
            .Y = VonY
            .Width = VonBreite
            .Height = VonHöhe
        End With
        If Not Transparent Then MyBackBuffer.Draw(MyZiel, MySurface(Nummer), MyQuelle, Microsoft.DirectX.DirectDraw.DrawFlags.Wait) Else MyBackBuffer.Draw(MyZiel, MySurface(Nummer), MyQuelle, Microsoft.DirectX.DirectDraw.DrawFlags.KeySource)
        MyQuelle = Nothing
        MyZiel = Nothing
    End Sub
    ''' <summary>
    ''' Blocks while the device has lost exclusive mode, for example after the user switches away,
    ''' and keeps pumping window messages so the form can be restored. If it had to wait, it
    ''' restores all surfaces, beeps and returns True; otherwise it returns False straight away.
    ''' </summary>
    Private Function ProgrammMinimiert() As Boolean
        Dim MyResult As Boolean = False
        Do While ExModeActive() = False
            System.Windows.Forms.Application.DoEvents()
            MyResult = True
        Loop
        If MyResult = True Then
            MyDevice.RestoreAllSurfaces()
            System.Windows.Forms.Application.DoEvents()
            Beep()
        End If
        ProgrammMinimiert = MyResult
    End Function
    Private Function ExModeActive() As Boolean
        ExModeActive = MyDevice.TestCooperativeLevel()
    End Function
    ''' <summary>
    ''' GetTickCount counts milliseconds, and dividing by 10 gives units of 10 ms, rounded on
    ''' assignment to Integer, to match the FRAMES values.
    ''' </summary>
    Private Function Zeitmessung() As Integer
        Zeitmessung = GetTickCount / 10
    End Function
    Private Sub ZeitmessungStart()
        MessungStart = Zeitmessung()
    End Sub
    ''' <summary>
    ''' Busy-waits while processing window messages until FrameRate units have passed since
    ''' ZeitmessungStart. If drawing and flipping already took longer, it returns after the first
    ''' DoEvents.
    ''' </summary>
    Private Sub ZeitmessungEnde(ByVal FrameRate As FRAMES)
        System.Windows.Forms.Application.DoEvents()
        Do While Zeitmessung() - MessungStart < FrameRate
            System.Windows.Forms.Application.DoEvents()
        Loop
    End Sub
    ''' <summary>
    ''' The frame timer starts before any pause for lost exclusive mode, so that pause counts toward
    ''' the frame. The back buffer is then cleared to black, so every frame is drawn from scratch.
    ''' </summary>
    Public Sub BeginSynchronisation()
        ZeitmessungStart()
        System.Windows.Forms.Application.DoEvents()
        Dim Dummy As Boolean = ProgrammMinimiert()
        MyBackBuffer.ColorFill(System.Drawing.Color.Black)
    End Sub
    ''' <summary>
    ''' Flip waits until the swap is accepted, and the rest of the frame time is then spent in
    ''' ZeitmessungEnde.
    ''' </summary>
    Public Sub EndeSynchronisation(ByVal FrameRate As FRAMES)
        MyPrimary.Flip(MyBackBuffer, Microsoft.DirectX.DirectDraw.FlipFlags.Wait)
        ZeitmessungEnde(FrameRate)
    End Sub
    '***
    'Fontroutinen
    '***
    Private XFontHohl(40), YFontHohl(40), FontBreite, FontHöhe, T, I, X, Y, N, L, D As Integer
    ''' <summary>
    ''' Fills the glyph position table with cells numbered from 1, left to right and then top to
    ''' bottom, FontBreite apart across and FontHöhe apart down. With 20 columns of 16 pixels, cell
    ''' 27 is the 7th cell of row 2, at X = 96, Y = 16. Index 0 of the tables is never set. The
    ''' method uses the shared class-level counters I, T, X, Y and N.
    ''' </summary>
    Private Sub SetzeFont(ByVal XRow As Integer, ByVal YRow As Integer)
        Y = 0 : N = 1
        For I = 1 To YRow
            X = 0
            For T = 1 To XRow
                XFontHohl(N) = X
                YFontHohl(N) = Y
                X = X + FontBreite
                N = N + 1
            Next
            Y = Y + FontHöhe
        Next
    End Sub
    ''' <summary>
    ''' Called from the constructor; it needs only these fields and not the device, so the table is
    ''' ready before Aktiviere loads the font image.
    ''' </summary>
    Private Sub AktiviereFont()
        FontBreite = 16
        FontHöhe = 16
        SetzeFont(20, 2)
    End Sub
    ''' <summary>
    ''' Draws the first character of Zeichen from the font in slot 0 as a 16×16 cell. Lowercase
    ''' letters map to cells 1–26, digits 1–9 to cells 27–35, 0 to cell 36 and the period to cell
    ''' 37. A space selects cell 38, since Select Case runs only the first matching case. Any other
    ''' character, uppercase letters included, or an empty string draws nothing. Modus is passed on
    ''' as the transparency flag.
    ''' </summary>
    Public Sub FontZeichen(ByVal AnXP As Integer, ByVal AnYP As Integer, ByVal Zeichen As String, ByVal Modus As Boolean)
        Select Case Mid(Zeichen, 1, 1)
            Case "a"
                KopiereBild(0, AnXP, AnYP, XFontHohl(1), YFontHohl(1), 16, 16, Modus)
            Case "b"
                KopiereBild(0, AnXP, AnYP, XFontHohl(2), YFontHohl(2), 16, 16, Modus)
            Case "c"
                KopiereBild(0, AnXP, AnYP, XFontHohl(3), YFontHohl(3), 16, 16, Modus)
            Case "d"
                KopiereBild(0, AnXP, AnYP, XFontHohl(4), YFontHohl(4), 16, 16, Modus)
            Case "e"
                KopiereBild(0, AnXP, AnYP, XFontHohl(5), YFontHohl(5), 16, 16, Modus)
            Case "f"
                KopiereBild(0, AnXP, AnYP, XFontHohl(6), YFontHohl(6), 16, 16, Modus)
            Case "g"
                KopiereBild(0, AnXP, AnYP, XFontHohl(7), YFontHohl(7), 16, 16, Modus)
            Case "h"
                KopiereBild(0, AnXP, AnYP, XFontHohl(8), YFontHohl(8), 16, 16, Modus)
            Case "i"
                KopiereBild(0, AnXP, AnYP, XFontHohl(9), YFontHohl(9), 16, 16, Modus)
            Case "j"
                KopiereBild(0, AnXP, AnYP, XFontHohl(10), YFontHohl(10), 16, 16, Modus)
            Case "k"
                KopiereBild(0, AnXP, AnYP, XFontHohl(11), YFontHohl(11), 16, 16, Modus)
            Case "l"
                KopiereBild(0, AnXP, AnYP, XFontHohl(12), YFontHohl(12), 16, 16, Modus)
            Case "m"
                KopiereBild(0, AnXP, AnYP, XFontHohl(13), YFontHohl(13), 16, 16, Modus)
            Case "n"
                KopiereBild(0, AnXP, AnYP, XFontHohl(14), YFontHohl(14), 16, 16, Modus)
            Case "o"
                KopiereBild(0, AnXP, AnYP, XFontHohl(15), YFontHohl(15), 16, 16, Modus)
            Case "p"
                KopiereBild(0, AnXP, AnYP, XFontHohl(16), YFontHohl(16), 16, 16, Modus)
            Case "q"
                KopiereBild(0, AnXP, AnYP, XFontHohl(17), YFontHohl(17), 16, 16, Modus)
            Case "r"
                KopiereBild(0, AnXP, AnYP, XFontHohl(18), YFontHohl(18), 16, 16, Modus)
            Case "s"
                KopiereBild(0, AnXP, AnYP, XFontHohl(19), YFontHohl(19), 16, 16, Modus)
            Case "t"
                KopiereBild(0, AnXP, AnYP, XFontHohl(20), YFontHohl(20), 16, 16, Modus)
            Case "u"
                KopiereBild(0, AnXP, AnYP, XFontHohl(21), YFontHohl(21), 16, 16, Modus)
            Case "v"
                KopiereBild(0, AnXP, AnYP, XFontHohl(22), YFontHohl(22), 16, 16, Modus)
            Case "w"
                KopiereBild(0, AnXP, AnYP, XFontHohl(23), YFontHohl(23), 16, 16, Modus)
            Case "x"
                KopiereBild(0, AnXP, AnYP, XFontHohl(24), YFontHohl(24), 16, 16, Modus)
            Case "y"
                KopiereBild(0, AnXP, AnYP, XFontHohl(25), YFontHohl(25), 16, 16, Modus)
            Case "z"
                KopiereBild(0, AnXP, AnYP, XFontHohl(26), YFontHohl(26), 16, 16, Modus)
            Case "1"
                KopiereBild(0, AnXP, AnYP, XFontHohl(27), YFontHohl(27), 16, 16, Modus)
            Case "2"
                KopiereBild(0, AnXP, AnYP, XFontHohl(28), YFontHohl(28), 16, 16, Modus)
            Case "3"
                KopiereBild(0, AnXP, AnYP, XFontHohl(29), YFontHohl(29), 16, 16, Modus)
            Case "4"
                KopiereBild(0, AnXP, AnYP, XFontHohl(30), YFontHohl(30), 16, 16, Modus)
            Case "5"
                KopiereBild(0, AnXP, AnYP, XFontHohl(31), YFontHohl(31), 16, 16, Modus)
            Case "6"
                KopiereBild(0, AnXP, AnYP, XFontHohl(32), YFontHohl(32), 16, 16, Modus)
            Case "7"
                KopiereBild(0, AnXP, AnYP, XFontHohl(33), YFontHohl(33), 16, 16, Modus)
            Case "8"
                KopiereBild(0, AnXP, AnYP, XFontHohl(34), YFontHohl(34), 16, 16, Modus)
            Case "9"
                KopiereBild(0, AnXP, AnYP, XFontHohl(35), YFontHohl(35), 16, 16, Modus)
            Case "0"
                KopiereBild(0, AnXP, AnYP, XFontHohl(36), YFontHohl(36), 16, 16, Modus)
            Case "."
                KopiereBild(0, AnXP, AnYP, XFontHohl(37), YFontHohl(37), 16, 16, Modus)
            Case " "
                KopiereBild(0, AnXP, AnYP, XFontHohl(38), YFontHohl(38), 16, 16, Modus)
            Case " "
                KopiereBild(0, AnXP, AnYP, XFontHohl(39), YFontHohl(39), 16, 16, Modus)
            Case " "
                KopiereBild(0, AnXP, AnYP, XFontHohl(40), YFontHohl(40), 16, 16, Modus)
        End Select
    End Sub
    ''' <summary>
    ''' Lowercased copy of the last text passed to FontText, kept at class level.
    ''' </summary>
    Dim Texter As String
    ''' <summary>
    ''' Draws the text one cell per character, FontBreite apart; lowercasing the text first lets
    ''' uppercase letters match the font cases. With Ausrichtung True, the start is centered on the
    ''' screen, so five characters give 320/2 − 5·16/2 = 120. Text wider than the screen gets a
    ''' negative start, which KopiereBild clamps to 0, so the leading characters pile up at the left
    ''' edge.
    ''' </summary>
    Public Sub FontText(ByVal AnXP As Integer, ByVal AnYP As Integer, ByVal DerText As String, ByVal Ausrichtung As Boolean, ByVal Modus As Boolean)
        Texter = StrConv(DerText, vbLowerCase)
        L = Len(Texter)
        If Not Ausrichtung Then
            For T = 1 To L
                FontZeichen(AnXP, AnYP, Mid(Texter, T, 1), Modus)
                AnXP = AnXP + FontBreite
            Next
        Else
            D = CInt(SchirmBreite / 2 - (L * FontBreite) / 2)
            AnXP = D
            For T = 1 To L
                FontZeichen(AnXP, AnYP, Mid(Texter, T, 1), Modus)
                AnXP = AnXP + FontBreite
            Next
        End If
    End Sub
    ''' <summary>
    ''' Shows the form modally and releases it once it is closed.
    ''' </summary>
    Public Sub Information()
        Dim Info As New INFOFORM
        Info.ShowDialog()
        Info.Dispose()
        Info = Nothing
    End Sub

    Public Sub New()
        AktiviereFont()
    End Sub

    ''' <summary>
    ''' Reads a stored byte sum and then a stored length as two Integers from the key file, and
    ''' compares them with the real length and byte sum of the data file. It shows a message box if
    ''' either pair differs, or if a stored value or the computed sum is zero. Under On Error Resume
    ''' Next, a missing or unreadable file leaves its values at 0, so that case also ends in the
    ''' message.
    ''' </summary>
    Private Sub Init()
        On Error Resume Next
        Dim MKDRAW_KEY As String = "cMKDRAW.bin"
        Dim MKDRAW_DATEN As String = "cMKDRAW.dll"
        Dim MKDRAW_DATEI_SUMME As Integer
        Dim MKDRAW_DATEI_LEN As Integer

        FileOpen(1, MKDRAW_KEY, OpenMode.Binary, OpenAccess.Read, OpenShare.Default)
        FileGet(1, MKDRAW_DATEI_SUMME)
        FileGet(1, MKDRAW_DATEI_LEN)
        ' File number 1 is closed here because GetMKFileSumme opens the same number.
        FileClose(1)

        Dim REAL_MKDRAW_DATEI_LEN As Integer = GetMKFileLen(MKDRAW_DATEN)

        Dim DATEI_LANGE_OKAY As Boolean
        If REAL_MKDRAW_DATEI_LEN = MKDRAW_DATEI_LEN Then DATEI_LANGE_OKAY = True Else DATEI_LANGE_OKAY = False

        Dim REAL_MKDRAW_DATEI_SUMME As Integer = GetMKFileSumme(MKDRAW_DATEN)

        Dim DATEI_SUMME_OKAY As Boolean
        If REAL_MKDRAW_DATEI_SUMME = MKDRAW_DATEI_SUMME Then DATEI_SUMME_OKAY = True Else DATEI_SUMME_OKAY = False

        Dim MKDRAW_DATEI_SUMME_OKAY As Boolean
        If MKDRAW_DATEI_SUMME <> 0 Then MKDRAW_DATEI_SUMME_OKAY = True Else MKDRAW_DATEI_SUMME_OKAY = False

        Dim MKDRAW_DATEI_LEN_OKAY As Boolean
        If MKDRAW_DATEI_LEN <> 0 Then MKDRAW_DATEI_LEN_OKAY = True Else MKDRAW_DATEI_LEN_OKAY = False

        Dim REAL_MKDRAW_DATEI_SUMME_OKAY As Boolean
        If REAL_MKDRAW_DATEI_SUMME <> 0 Then REAL_MKDRAW_DATEI_SUMME_OKAY = True Else REAL_MKDRAW_DATEI_SUMME_OKAY = False

        If Not DATEI_LANGE_OKAY Or Not DATEI_SUMME_OKAY Or Not MKDRAW_DATEI_SUMME_OKAY Or Not MKDRAW_DATEI_LEN_OKAY Or Not REAL_MKDRAW_DATEI_SUMME_OKAY Then
            MsgBox("Datei wurde verändert, vieleicht ist es ein Virus !!!", MsgBoxStyle.Information)
        End If
    End Sub


    Private Function GetMKFileLen(ByVal MKPath As String) As Integer
        On Error Resume Next
        GetMKFileLen = FileLen(MKPath)
    End Function

    ''' <summary>
    ''' Adds every byte of the file, each a value from 0 to 255, into an Integer, reading exactly
    ''' FileLen bytes; a file holding the bytes 1, 2, 3 gives 6. For a missing file, GetMKFileLen
    ''' yields 0, so the loop never runs and the result is 0.
    ''' </summary>
    Private Function GetMKFileSumme(ByVal MKPath As String) As Integer
        On Error Resume Next
        Dim EVS As Integer = 0
        Dim DATEI_LEN As Integer
        Dim ByteLesen As Byte
        Dim I As Integer
        Dim EVSSumme As Integer = 0

        DATEI_LEN = GetMKFileLen(MKPath)

        FileOpen(1, MKPath, OpenMode.Binary, OpenAccess.Read, OpenShare.Default)
        For I = 0 To DATEI_LEN - 1  '<- Größe der zu öffnenden Datei
            FileGet(1, ByteLesen)
            EVSSumme = EVSSumme + ByteLesen
        Next
        FileClose(1)
        EVS = EVSSumme

        GetMKFileSumme = EVS
    End Function

End Class
