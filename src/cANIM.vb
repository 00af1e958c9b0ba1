' Draws a tile-based game screen with GDI+ into off-screen bitmaps and copies the result to a
' window each frame. Fixed lookup tables map a cell number to its pixel origin on the font, icon
' and sprite sheets and on a 20 by 12 map grid. Two byte layers per map cell are loaded from
' files, and MakeMap renders them into a 640x384 map bitmap using the icon sheet. Drawing goes
' either to the back buffer or to a Z buffer twice its size, which SchaueZBuffer then copies into
' the back buffer. A frame runs StartSynchronisation, then the draw calls, then
' EndeSynchronisation, and every drawing method does nothing while IsWindowClosed is true.
Imports UserDefault.mModul

Public Class cANIM
    ''' <summary>
    ''' Win32 Sleep blocks the calling thread for the given number of milliseconds;
    ''' EndeSynchronisation uses it to hold each frame for its Delay.
    ''' </summary>
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Int32)

    ' FontSystem
    Private FontPotX(40) As Int32
    Private FontPotY(40) As Int32
    ''' <summary>
    ''' Font sheet loaded by LoadFont; black pixels are made transparent after loading, so glyphs
    ''' can be drawn over other graphics.
    ''' </summary>
    Private BitMapFontKomplett As System.Drawing.Bitmap
    Private BitMapFontKomplettG As System.Drawing.Graphics
    ''' <summary>
    ''' Fills the font cell table: 2 rows of 20 cells, each 16x16 pixels, numbered row by row. Cell
    ''' K sits at X = (K Mod 20) * 16 and Y = (K \ 20) * 16. For example, K = 25 gives (80, 16), the
    ''' cell ZeichenAusgabe uses for "z".
    ''' </summary>
    Private Sub InitFont()
        Dim I As Int32
        Dim J As Int32
        Dim X As Int32
        Dim Y As Int32
        Dim K As Int32
        Y = 0
        K = 0
        For I = 1 To 2
            X = 0
            For J = 1 To 20
                FontPotX(K) = X
                FontPotY(K) = Y
                X = X + 16
                K = K + 1
            Next J
            Y = Y + 16
        Next I
    End Sub

    ' IconSystem
    Private IconPotX(40) As Int32
    Private IconPotY(40) As Int32
    Private BitMapIconKomplett As System.Drawing.Bitmap
    Private BitMapIconKomplettG As System.Drawing.Graphics
    ''' <summary>
    ''' Fills the icon cell table: 4 rows of 10 cells, each 32x32, so indices 0 to 39 cover a
    ''' 320x128 sheet. For example, index 13 gives (96, 32). MakeMap and KopiereIcon read positions
    ''' from this table.
    ''' </summary>
    Private Sub InitIcon()
        Dim I As Int32
        Dim J As Int32
        Dim X As Int32
        Dim Y As Int32
        Dim K As Int32
        Y = 0
        K = 0
        For I = 1 To 4
            X = 0
            For J = 1 To 10
                IconPotX(K) = X
                IconPotY(K) = Y
                X = X + 32
                K = K + 1
            Next J
            Y = Y + 32
        Next I
    End Sub

    ' SpriteSystem
    Private SpritePotX(60) As Int32
    Private SpritePotY(60) As Int32
    Private BitMapSpriteKomplett As System.Drawing.Bitmap
    Private BitMapSpriteKomplettG As System.Drawing.Graphics
    ''' <summary>
    ''' Fills the sprite cell table: 6 rows of 10 cells, each 32x32, so indices 0 to 59 cover a
    ''' 320x192 sheet. For example, index 47 gives (224, 128).
    ''' </summary>
    Private Sub InitSprite()
        Dim I As Int32
        Dim J As Int32
        Dim X As Int32
        Dim Y As Int32
        Dim K As Int32
        Y = 0
        K = 0
        For I = 1 To 6
            X = 0
            For J = 1 To 10
                SpritePotX(K) = X
                SpritePotY(K) = Y
                X = X + 32
                K = K + 1
            Next J
            Y = Y + 32
        Next I
    End Sub

    ' MapSystem
    Private MapPotX(240) As Int32
    Private MapPotY(240) As Int32
    ''' <summary>
    ''' One byte per map cell, 240 = 20 columns by 12 rows, read row by row. Each value is an index
    ''' into the icon table and picks the tile MakeMap draws in that cell.
    ''' </summary>
    Private MapBuffer(240) As Byte
    ''' <summary>
    ''' A second byte layer that runs parallel to MapBuffer, using the same 240 cell offsets. It is
    ''' filled from its own file and only read back through GetMapAmal; it is never drawn.
    ''' </summary>
    Private AmalBuffer(240) As Byte
    Private BitMapMapKomplett As System.Drawing.Bitmap
    Private BitMapMapKomplettG As System.Drawing.Graphics
    ''' <summary>
    ''' Fills the map cell table: 12 rows of 20 cells, each 32x32, so the grid spans 640x384 pixels,
    ''' the size of the map bitmap made in LoadMap. Offset 22 gives (64, 32). GetMapOffset computes
    ''' the reverse mapping.
    ''' </summary>
    Private Sub InitMap()
        Dim I As Int32
        Dim J As Int32
        Dim X As Int32
        Dim Y As Int32
        Dim K As Int32
        Y = 0
        K = 0
        For I = 1 To 12
            X = 0
            For J = 1 To 20
                MapPotX(K) = X
                MapPotY(K) = Y
                X = X + 32
                K = K + 1
            Next J
            Y = Y + 32
        Next I
    End Sub
    ''' <summary>
    ''' Sets all 240 AmalBuffer cells to one value; FreeMap uses it to reset the layer to 0.
    ''' </summary>
    Private Sub FillAmal(ByVal TheFill As Byte)
        Dim I As Int32
        For I = 0 To 239
            AmalBuffer(I) = TheFill
        Next I
    End Sub
    ''' <summary>
    ''' Returns the AmalBuffer byte for a cell offset from 0 to 239, for example one computed by
    ''' GetMapOffset. An offset outside that range raises an index error.
    ''' </summary>
    Public Function GetMapAmal(ByVal TheOffset As Int32) As Byte
        GetMapAmal = AmalBuffer(TheOffset)
    End Function
    ''' <summary>
    ''' Together with GetMapAmalY, this returns the pixel origin of a map cell from MapPotX/MapPotY,
    ''' so a caller can place something on the cell it just looked up.
    ''' </summary>
    Public Function GetMapAmalX(ByVal TheOffset As Int32) As Int32
        GetMapAmalX = MapPotX(TheOffset)
    End Function
    Public Function GetMapAmalY(ByVal TheOffset As Int32) As Int32
        GetMapAmalY = MapPotY(TheOffset)
    End Function
    ''' <summary>
    ''' Reads 240 single bytes from the start of the file into AmalBuffer, in cell order. On Error
    ''' Resume Next skips any failing step, so a missing or short file leaves the cells it did not
    ''' read at their previous values.
    ''' </summary>
    Private Sub LoadAmal(ByVal DateiName As String)
        On Error Resume Next
        Dim I As Int32
        ' Uses file number 1 as well, which works only because LoadMap has closed its own file 1
        ' before it calls this method.
        FileOpen(1, DateiName, OpenMode.Binary, OpenAccess.Read)
        For I = 0 To 239
            FileGet(1, AmalBuffer(I))
        Next I
        FileClose(1)
    End Sub
    Private Sub FillMap(ByVal TheFill As Byte)
        Dim I As Int32
        For I = 0 To 239
            MapBuffer(I) = TheFill
        Next I
    End Sub
    ''' <summary>
    ''' Changes one cell of the map layer. The map bitmap does not change until MakeMap runs again.
    ''' </summary>
    Public Sub PutMap(ByVal TheWert As Byte, ByVal TheOffset As Int32)
        MapBuffer(TheOffset) = TheWert
    End Sub
    Public Function GetMap(ByVal TheOffset As Int32) As Byte
        GetMap = MapBuffer(TheOffset)
    End Function
    ''' <summary>
    ''' Loads the cell layer, then the second layer, then replaces the 640x384 map bitmap. The new
    ''' bitmap starts empty, so MakeMap must run after this method, with an icon sheet already
    ''' loaded by LoadIcon, before KopiereMap shows anything. Errors are skipped, as in LoadAmal.
    ''' </summary>
    Public Sub LoadMap(ByVal KarteDateiName As String, ByVal AmalDateiName As String)
        On Error Resume Next
        Dim I As Int32
        ' File number 1 has to be closed again before LoadAmal, which opens the same number.
        FileOpen(1, KarteDateiName, OpenMode.Binary, OpenAccess.Read)
        For I = 0 To 239
            FileGet(1, MapBuffer(I))
        Next I
        FileClose(1)
        LoadAmal(AmalDateiName)
        ' Any map bitmap and its Graphics from an earlier LoadMap are released before new ones are
        ' made, so calling LoadMap again for a new level does not keep the old ones around. The
        ' Graphics is disposed before the bitmap it draws on.
        If BitMapMapKomplettG IsNot Nothing Then BitMapMapKomplettG.Dispose()
        If BitMapMapKomplett IsNot Nothing Then BitMapMapKomplett.Dispose()
        BitMapMapKomplett = New System.Drawing.Bitmap(640, 384)
        BitMapMapKomplettG = System.Drawing.Graphics.FromImage(BitMapMapKomplett)
    End Sub
    ''' <summary>
    ''' Releases the map bitmap and resets both layers to 0. It expects a map loaded by LoadMap,
    ''' because it disposes the bitmap fields without checking them.
    ''' </summary>
    Public Sub FreeMap()
        BitMapMapKomplettG.Dispose()
        BitMapMapKomplettG = Nothing
        BitMapMapKomplett.Dispose()
        BitMapMapKomplett = Nothing
        FillMap(0)
        FillAmal(0)
    End Sub
    ''' <summary>
    ''' Renders the whole map layer into the map bitmap, one 32x32 icon per cell, row by row. Each
    ''' cell's byte chooses the source cell on the icon sheet, and MapPotX/MapPotY give the target
    ''' spot. For example, cell 21 with value 13 copies the icon at (96, 32) to (32, 32). Cell
    ''' values must be valid icon indices.
    ''' </summary>
    Public Sub MakeMap()
        If IsWindowClosed Then Exit Sub
        Dim I As Int32
        Dim Rect As System.Drawing.Rectangle
        For I = 0 To 239
            Rect.X = IconPotX(MapBuffer(I))
            Rect.Y = IconPotY(MapBuffer(I))
            Rect.Width = 32
            Rect.Height = 32
            ' Uses the overload that takes a destination point and a source rectangle, so only the
            ' chosen 32x32 cell of the icon sheet is copied.
            BitMapMapKomplettG.DrawImage(BitMapIconKomplett, MapPotX(I), MapPotY(I), Rect, System.Drawing.GraphicsUnit.Pixel)
        Next I
    End Sub
    ''' <summary>
    ''' Loads the icon sheet. Copying the image into a new Bitmap inside Using lets the file image
    ''' be disposed at once, so the file is not held open. Unlike the sprite and font sheets, no
    ''' color is made transparent here, because map tiles are drawn opaque.
    ''' </summary>
    Public Sub LoadIcon(ByVal DateiName As String)
        On Error Resume Next
        Using Bild As System.Drawing.Image = System.Drawing.Image.FromFile(DateiName)
            BitMapIconKomplett = New System.Drawing.Bitmap(Bild)
        End Using
        BitMapIconKomplettG = System.Drawing.Graphics.FromImage(BitMapIconKomplett)
    End Sub
    Public Sub FreeIcon()
        BitMapIconKomplettG.Dispose()
        BitMapIconKomplettG = Nothing
        BitMapIconKomplett.Dispose()
        BitMapIconKomplett = Nothing
    End Sub
    ''' <summary>
    ''' Loads the sprite sheet and its shadow sheet. Each is copied out of the file image, given a
    ''' Graphics, and has black made transparent, so only the non-black pixels of a 32x32 cell are
    ''' drawn. On Error Resume Next skips a file that fails to load and continues with the next
    ''' step.
    ''' </summary>
    Public Sub LoadSprite(ByVal BitMapDateiName As String, ByVal SchadowDateiName As String)
        On Error Resume Next
        Using Bild As System.Drawing.Image = System.Drawing.Image.FromFile(BitMapDateiName)
            BitMapSpriteKomplett = New System.Drawing.Bitmap(Bild)
        End Using
        BitMapSpriteKomplettG = System.Drawing.Graphics.FromImage(BitMapSpriteKomplett)
        ' Black is the key color on both sheets; a sprite drawn onto the buffers keeps the
        ' background wherever its sheet pixel is black.
        BitMapSpriteKomplett.MakeTransparent(System.Drawing.Color.Black)
        Using Bild As System.Drawing.Image = System.Drawing.Image.FromFile(SchadowDateiName)
            BitMapSpriteKomplettShadow = New System.Drawing.Bitmap(Bild)
        End Using
        BitMapSpriteKomplettGShadow = System.Drawing.Graphics.FromImage(BitMapSpriteKomplettShadow)
        BitMapSpriteKomplettShadow.MakeTransparent(System.Drawing.Color.Black)
    End Sub
    ''' <summary>
    ''' Disposes both sprite sheets and their Graphics objects and clears the fields. It expects
    ''' LoadSprite to have run.
    ''' </summary>
    Public Sub FreeSprite()
        BitMapSpriteKomplettGShadow.Dispose()
        BitMapSpriteKomplettGShadow = Nothing
        BitMapSpriteKomplettShadow.Dispose()
        BitMapSpriteKomplettShadow = Nothing
        BitMapSpriteKomplettG.Dispose()
        BitMapSpriteKomplettG = Nothing
        BitMapSpriteKomplett.Dispose()
        BitMapSpriteKomplett = Nothing
    End Sub
    ''' <summary>
    ''' Works like LoadSprite for the 16x16 glyph sheet and its shadow sheet. Init calls it with
    ''' fixed file names, so the font is present once Init has run.
    ''' </summary>
    Public Sub LoadFont(ByVal BitMapDateiName As String, ByVal SchadowDateiName As String)
        On Error Resume Next
        Using Bild As System.Drawing.Image = System.Drawing.Image.FromFile(BitMapDateiName)
            BitMapFontKomplett = New System.Drawing.Bitmap(Bild)
        End Using
        BitMapFontKomplettG = System.Drawing.Graphics.FromImage(BitMapFontKomplett)
        BitMapFontKomplett.MakeTransparent(System.Drawing.Color.Black)
        Using Bild As System.Drawing.Image = System.Drawing.Image.FromFile(SchadowDateiName)
            BitMapFontKomplettShadow = New System.Drawing.Bitmap(Bild)
        End Using
        BitMapFontKomplettGShadow = System.Drawing.Graphics.FromImage(BitMapFontKomplettShadow)
        BitMapFontKomplettShadow.MakeTransparent(System.Drawing.Color.Black)
    End Sub
    ''' <summary>
    ''' Releases both font sheets. DeInit calls it, so an explicit FreeFont before DeInit would
    ''' leave DeInit disposing fields that are already Nothing.
    ''' </summary>
    Public Sub FreeFont()
        BitMapFontKomplettGShadow.Dispose()
        BitMapFontKomplettGShadow = Nothing
        BitMapFontKomplettShadow.Dispose()
        BitMapFontKomplettShadow = Nothing
        BitMapFontKomplettG.Dispose()
        BitMapFontKomplettG = Nothing
        BitMapFontKomplett.Dispose()
        BitMapFontKomplett = Nothing
    End Sub
    ''' <summary>
    ''' Loads a full-screen picture that KopierePic draws at (0, 0). Black is not made transparent,
    ''' so the picture covers whatever is under it.
    ''' </summary>
    Public Sub LoadPic(ByVal DateiName As String)
        On Error Resume Next
        Using Bild As System.Drawing.Image = System.Drawing.Image.FromFile(DateiName)
            BitMapPicKomplett = New System.Drawing.Bitmap(Bild)
        End Using
        BitMapPicKomplettG = System.Drawing.Graphics.FromImage(BitMapPicKomplett)
    End Sub
    ''' <summary>
    ''' Disposes the picture loaded by LoadPic and clears its fields.
    ''' </summary>
    Public Sub FreePic()
        BitMapPicKomplettG.Dispose()
        BitMapPicKomplettG = Nothing
        BitMapPicKomplett.Dispose()
        BitMapPicKomplett = Nothing
    End Sub
    ' GraphicSystem
    Private MyBackBuffer As System.Drawing.Bitmap
    ''' <summary>
    ''' Graphics for the back buffer. Every non-dual draw call, the text output and both clear
    ''' methods go through it.
    ''' </summary>
    Private MyGraphic As System.Drawing.Graphics
    Private MyBreite As Int32
    Private MyHöhe As Int32

    ''' <summary>
    ''' Second drawing surface, twice the back buffer's width and height. Draw calls with
    ''' DualPlayField = True go here; SchaueZBuffer copies one screen-sized window of it into the
    ''' back buffer.
    ''' </summary>
    Private MyZBuffer As System.Drawing.Bitmap
    Private MyZBreite As Int32
    Private MyZHöhe As Int32
    Private MyZGraph As System.Drawing.Graphics

    Private BitMapPicKomplett As System.Drawing.Bitmap
    Private BitMapPicKomplettG As System.Drawing.Graphics

    ''' <summary>
    ''' Creates the back buffer at B x H and the Z buffer at 2B x 2H, each with a Graphics, then
    ''' loads the bitmap font. It must run before any drawing method, since they all draw through
    ''' these Graphics objects.
    ''' </summary>
    Public Sub Init(ByVal B As Int32, ByVal H As Int32)
        MyBreite = B
        MyHöhe = H
        MyBackBuffer = New System.Drawing.Bitmap(MyBreite, MyHöhe)
        MyGraphic = System.Drawing.Graphics.FromImage(MyBackBuffer)
        ' With B = 320 and H = 192, the Z buffer is 640x384, the same size as the map bitmap, so
        ' KopiereMap's dual branch fills it exactly.
        MyZBreite = MyBreite * 2
        MyZHöhe = MyHöhe * 2
        MyZBuffer = New System.Drawing.Bitmap(MyZBreite, MyZHöhe)
        MyZGraph = System.Drawing.Graphics.FromImage(MyZBuffer)
        ' The names are relative, so they resolve against the current directory, not APIPath.
        LoadFont("Font16.BMP", "Font16Shadow.BMP")
    End Sub
    ''' <summary>
    ''' Releases the font and both buffers, in the reverse order of Init.
    ''' </summary>
    Public Sub DeInit()
        FreeFont()
        MyZGraph.Dispose()
        MyZGraph = Nothing
        MyZBuffer.Dispose()
        MyZBuffer = Nothing
        MyGraphic.Dispose()
        MyGraphic = Nothing
        MyBackBuffer.Dispose()
        MyBackBuffer = Nothing
    End Sub
    ''' <summary>
    ''' Fills the whole back buffer with one color. StartSynchronisation already clears it to black
    ''' each frame.
    ''' </summary>
    Public Sub LöscheBackBuffer(ByVal Farbe As System.Drawing.Color)
        If IsWindowClosed Then Exit Sub
        MyGraphic.Clear(Farbe)
    End Sub
    ''' <summary>
    ''' Copies the back buffer to G at its top-left corner, unscaled.
    ''' </summary>
    Public Sub SchaueBackBuffer(ByRef G As System.Drawing.Graphics)
        If IsWindowClosed Then Exit Sub
        G.DrawImage(MyBackBuffer, 0, 0)
    End Sub
    ''' <summary>
    ''' Draws the picture from LoadPic at (0, 0) on the back buffer, or on the Z buffer when
    ''' DualPlayField is True.
    ''' </summary>
    Public Sub KopierePic(ByVal DualPlayField As Boolean)
        If IsWindowClosed Then Exit Sub
        If Not DualPlayField Then
            MyGraphic.DrawImage(BitMapPicKomplett, 0, 0)
        Else
            MyZGraph.DrawImage(BitMapPicKomplett, 0, 0)
        End If
    End Sub
    Private BitMapFontKomplettShadow As System.Drawing.Bitmap
    Private BitMapFontKomplettGShadow As System.Drawing.Graphics
    Private BitMapSpriteKomplettShadow As System.Drawing.Bitmap
    Private BitMapSpriteKomplettGShadow As System.Drawing.Graphics
    ''' <summary>
    ''' Draws sprite cell N (0 to 59) with its top-left at (X, Y), on the back buffer or the Z
    ''' buffer. When Shadow is True, the matching cell of the shadow sheet is drawn first, 2 pixels
    ''' right and down, so the sprite drawn after it covers all but that offset edge.
    ''' </summary>
    Public Sub KopiereSprite(ByVal N As Byte, ByVal X As Int32, ByVal Y As Int32, ByVal DualPlayField As Boolean, ByVal Shadow As Boolean)
        If IsWindowClosed Then Exit Sub
        Dim Rect As System.Drawing.Rectangle
        Rect.X = SpritePotX(N)
        Rect.Y = SpritePotY(N)
        Rect.Width = 32
        Rect.Height = 32
        If Not DualPlayField Then
            If Shadow Then MyGraphic.DrawImage(BitMapSpriteKomplettShadow, X + 2, Y + 2, Rect, System.Drawing.GraphicsUnit.Pixel)
            MyGraphic.DrawImage(BitMapSpriteKomplett, X, Y, Rect, System.Drawing.GraphicsUnit.Pixel)
        Else
            If Shadow Then MyZGraph.DrawImage(BitMapSpriteKomplettShadow, X + 2, Y + 2, Rect, System.Drawing.GraphicsUnit.Pixel)
            MyZGraph.DrawImage(BitMapSpriteKomplett, X, Y, Rect, System.Drawing.GraphicsUnit.Pixel)
        End If
        Rect = Nothing
    End Sub
    ''' <summary>
    ''' Like KopiereSprite, but with 16x16 glyph cells (0 to 39) and a 1-pixel shadow offset. Unlike
    ''' ZeichenAusgabe, it takes the cell number directly and can target the Z buffer.
    ''' </summary>
    Public Sub KopiereFont(ByVal N As Byte, ByVal X As Int32, ByVal Y As Int32, ByVal DualPlayField As Boolean, ByVal Shadow As Boolean)
        If IsWindowClosed Then Exit Sub
        Dim Rect As System.Drawing.Rectangle
        Rect.X = FontPotX(N)
        Rect.Y = FontPotY(N)
        Rect.Width = 16
        Rect.Height = 16
        If Not DualPlayField Then
            If Shadow Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, Rect, System.Drawing.GraphicsUnit.Pixel)
            MyGraphic.DrawImage(BitMapFontKomplett, X, Y, Rect, System.Drawing.GraphicsUnit.Pixel)
        Else
            If Shadow Then MyZGraph.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, Rect, System.Drawing.GraphicsUnit.Pixel)
            MyZGraph.DrawImage(BitMapFontKomplett, X, Y, Rect, System.Drawing.GraphicsUnit.Pixel)
        End If
        Rect = Nothing
    End Sub
    ''' <summary>
    ''' Draws icon cell N (0 to 39) at (X, Y) with no shadow and no transparency. It is useful for
    ''' changing single tiles without running MakeMap again.
    ''' </summary>
    Public Sub KopiereIcon(ByVal N As Byte, ByVal X As Int32, ByVal Y As Int32, ByVal DualPlayField As Boolean)
        If IsWindowClosed Then Exit Sub
        Dim Rect As System.Drawing.Rectangle
        Rect.X = IconPotX(N)
        Rect.Y = IconPotY(N)
        Rect.Width = 32
        Rect.Height = 32
        If Not DualPlayField Then
            MyGraphic.DrawImage(BitMapIconKomplett, X, Y, Rect, System.Drawing.GraphicsUnit.Pixel)
        Else
            MyZGraph.DrawImage(BitMapIconKomplett, X, Y, Rect, System.Drawing.GraphicsUnit.Pixel)
        End If
        Rect = Nothing
    End Sub
    ''' <summary>
    ''' Copies the rendered map bitmap to the top-left of the chosen buffer. The back buffer gets
    ''' only the map's top-left 320x192 area, which is 10 by 6 tiles. The Z buffer gets the whole
    ''' 640x384 map, so SchaueZBuffer can later show any part of it.
    ''' </summary>
    Public Sub KopiereMap(ByVal DualPlayField As Boolean)
        If IsWindowClosed Then Exit Sub
        Dim bX As Int32
        Dim bY As Int32
        Dim _Rect As System.Drawing.Rectangle
        If Not DualPlayField Then
            bX = 0
            bY = 0
            _Rect.X = 0
            _Rect.Y = 0
            _Rect.Width = 320
            _Rect.Height = 192
        Else
            bX = 0
            bY = 0
            _Rect.X = 0
            _Rect.Y = 0
            _Rect.Width = 640
            _Rect.Height = 384
        End If
        If Not DualPlayField Then
            MyGraphic.DrawImage(BitMapMapKomplett, bX, bY, _Rect, System.Drawing.GraphicsUnit.Pixel)
        Else
            MyZGraph.DrawImage(BitMapMapKomplett, bX, bY, _Rect, System.Drawing.GraphicsUnit.Pixel)
        End If
        _Rect = Nothing
    End Sub
    ''' <summary>
    ''' Fills the whole Z buffer with one color. Nothing in this class clears the Z buffer
    ''' automatically, unlike the back buffer.
    ''' </summary>
    Public Sub LöscheZBuffer(ByVal Farbe As System.Drawing.Color)
        If IsWindowClosed Then Exit Sub
        MyZGraph.Clear(Farbe)
    End Sub
    ''' <summary>
    ''' Copies a MyBreite x MyHöhe window of the Z buffer, starting at (X, Y), onto the back buffer
    ''' at (0, 0). This gives a scrolling view: with a 320x192 screen, X = 100 and Y = 50 show Z
    ''' buffer pixels 100 to 419 across and 50 to 241 down.
    ''' </summary>
    Public Sub SchaueZBuffer(ByVal X As Int32, ByVal Y As Int32)
        If IsWindowClosed Then Exit Sub
        Dim RectFrom As System.Drawing.Rectangle
        Dim RectTo As System.Drawing.Rectangle
        RectFrom.X = 0
        RectFrom.Y = 0
        RectFrom.Width = MyBreite
        RectFrom.Height = MyHöhe
        RectTo.X = X
        RectTo.Y = Y
        RectTo.Width = MyBreite
        RectTo.Height = MyHöhe
        ' This DrawImage overload takes the destination rectangle first and the source rectangle
        ' second. So RectFrom is where the window lands on the back buffer, and RectTo is where it
        ' is read from in the Z buffer.
        MyGraphic.DrawImage(MyZBuffer, RectFrom, RectTo, System.Drawing.GraphicsUnit.Pixel)
        RectFrom = Nothing
        RectTo = Nothing
    End Sub
    ''' <summary>
    ''' The four size getters return the sizes set in Init; the Z buffer values are always twice the
    ''' back buffer ones.
    ''' </summary>
    Public Function BackBufferBreite() As Int32
        BackBufferBreite = MyBreite
    End Function
    Public Function BackBufferHöhe() As Int32
        BackBufferHöhe = MyHöhe
    End Function
    Public Function ZBufferBreite() As Int32
        ZBufferBreite = MyZBreite
    End Function
    Public Function ZBufferHöhe() As Int32
        ZBufferHöhe = MyZHöhe
    End Function
    ' Constructor
    Private MyPalette(15) As System.Drawing.Color
    ''' <summary>
    ''' Fixed 16-color table. Index 0 is black and 1 is white, and the others are set by their RGB
    ''' values.
    ''' </summary>
    Private Sub SetColorPalette()
        MyPalette(0) = System.Drawing.Color.FromArgb(0, 0, 0)
        MyPalette(1) = System.Drawing.Color.FromArgb(255, 255, 255)
        MyPalette(2) = System.Drawing.Color.FromArgb(255, 255, 0)
        MyPalette(3) = System.Drawing.Color.FromArgb(255, 200, 0)
        MyPalette(4) = System.Drawing.Color.FromArgb(255, 0, 0)
        MyPalette(5) = System.Drawing.Color.FromArgb(155, 0, 0)
        MyPalette(6) = System.Drawing.Color.FromArgb(125, 0, 0)
        MyPalette(7) = System.Drawing.Color.FromArgb(0, 255, 255)
        MyPalette(8) = System.Drawing.Color.FromArgb(0, 0, 255)
        MyPalette(9) = System.Drawing.Color.FromArgb(0, 0, 175)
        MyPalette(10) = System.Drawing.Color.FromArgb(0, 255, 0)
        MyPalette(11) = System.Drawing.Color.FromArgb(0, 175, 0)
        MyPalette(12) = System.Drawing.Color.FromArgb(200, 200, 200)
        MyPalette(13) = System.Drawing.Color.FromArgb(155, 155, 155)
        MyPalette(14) = System.Drawing.Color.FromArgb(255, 160, 195)
        MyPalette(15) = System.Drawing.Color.FromArgb(255, 0, 255)
    End Sub
    ''' <summary>
    ''' Returns a palette color; Nummer must be 0 to 15, because higher values raise an index error
    ''' on the 16-element array.
    ''' </summary>
    Public Function GetColorPalette(ByVal Nummer As Byte) As System.Drawing.Color
        GetColorPalette = MyPalette(Nummer)
    End Function

    ''' <summary>
    ''' Seeds Rnd from the system timer so Random differs between runs, then builds all cell lookup
    ''' tables and the palette. Graphics and buffers are not created here; Init does that.
    ''' </summary>
    Public Sub New()
        Randomize()
        InitFont()
        InitIcon()
        InitSprite()
        InitMap()
        FillMap(0)
        SetColorPalette()
    End Sub

    ''' <summary>
    ''' Converts a pixel position on the 640x384 map to a cell offset using integer division by the
    ''' 32-pixel tile size. For example, X = 70 and Y = 40 give 2 + 1 * 20 = 22. Positions outside
    ''' the map give offsets outside 0 to 239.
    ''' </summary>
    Public Function GetMapOffset(ByVal X As Int32, ByVal Y As Int32) As Int32
        GetMapOffset = (X \ 32) + (Y \ 32) * 20
    End Function

    Private MyFont As System.Drawing.Font
    Private MyBrush As System.Drawing.SolidBrush
    ''' <summary>
    ''' Creates a system font for SchreibeSystemFont, with its size given in pixels, not points. If
    ''' creation fails, the error is skipped and MyFont keeps its previous value.
    ''' </summary>
    Public Sub LeseSystemFont(ByVal FontName As String, ByVal FontGröße As Int32, ByVal FontStyle As System.Drawing.FontStyle)
        On Error Resume Next
        MyFont = New System.Drawing.Font(FontName, FontGröße, FontStyle, System.Drawing.GraphicsUnit.Pixel)
    End Sub
    Public Sub LöscheSystemFont()
        MyFont.Dispose()
        MyFont = Nothing
    End Sub
    ''' <summary>
    ''' Draws text with the system font on the back buffer only. When Shadow is True, the text is
    ''' drawn first in black 1 pixel right and down, then in Farbe on top. Brushes are made and
    ''' disposed within each call. LeseSystemFont must have run first.
    ''' </summary>
    Public Sub SchreibeSystemFont(ByVal X As Int32, ByVal Y As Int32, ByVal MyText As String, ByVal Farbe As System.Drawing.Color, ByVal Shadow As Boolean)
        If IsWindowClosed Then Exit Sub
        MyBrush = New System.Drawing.SolidBrush(Farbe)
        If Shadow Then
            Dim ShadowBrush As System.Drawing.SolidBrush
            ShadowBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
            MyGraphic.DrawString(MyText, MyFont, ShadowBrush, X + 1, Y + 1)
            ShadowBrush.Dispose()
            ShadowBrush = Nothing
        End If
        MyGraphic.DrawString(MyText, MyFont, MyBrush, X, Y)
        MyBrush.Dispose()
        MyBrush = Nothing
    End Sub

    ''' <summary>
    ''' Draws one character from the bitmap font on the back buffer only. Letters a to z map to
    ''' cells 0 to 25, digits 1 to 9 to cells 26 to 34, 0 to 35, and then ".", space, "|" and "@" to
    ''' 36 to 39. Any other character draws nothing, but still takes up its place in TextAusgabe.
    ''' </summary>
    Public Sub ZeichenAusgabe(ByVal X As Int32, ByVal Y As Int32, ByVal C As Char, ByVal S As Boolean)
        If IsWindowClosed Then Exit Sub
        ' Lowercasing lets upper- and lowercase letters share the same glyph.
        C = StrConv(C, vbLowerCase)
        Dim TempRect As System.Drawing.Rectangle
        Select Case C
            Case "a"
                TempRect.X = FontPotX(0)
                TempRect.Y = FontPotY(0)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "b"
                TempRect.X = FontPotX(1)
                TempRect.Y = FontPotY(1)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "c"
                TempRect.X = FontPotX(2)
                TempRect.Y = FontPotY(2)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "d"
                TempRect.X = FontPotX(3)
                TempRect.Y = FontPotY(3)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "e"
                TempRect.X = FontPotX(4)
                TempRect.Y = FontPotY(4)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "f"
                TempRect.X = FontPotX(5)
                TempRect.Y = FontPotY(5)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "g"
                TempRect.X = FontPotX(6)
                TempRect.Y = FontPotY(6)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "h"
                TempRect.X = FontPotX(7)
                TempRect.Y = FontPotY(7)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "i"
                TempRect.X = FontPotX(8)
                TempRect.Y = FontPotY(8)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "j"
                TempRect.X = FontPotX(9)
                TempRect.Y = FontPotY(9)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "k"
                TempRect.X = FontPotX(10)
                TempRect.Y = FontPotY(10)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "l"
                TempRect.X = FontPotX(11)
                TempRect.Y = FontPotY(11)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "m"
                TempRect.X = FontPotX(12)
                TempRect.Y = FontPotY(12)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "n"
                TempRect.X = FontPotX(13)
                TempRect.Y = FontPotY(13)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "o"
                TempRect.X = FontPotX(14)
                TempRect.Y = FontPotY(14)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "p"
                TempRect.X = FontPotX(15)
                TempRect.Y = FontPotY(15)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "q"
                TempRect.X = FontPotX(16)
                TempRect.Y = FontPotY(16)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "r"
                TempRect.X = FontPotX(17)
                TempRect.Y = FontPotY(17)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "s"
                TempRect.X = FontPotX(18)
                TempRect.Y = FontPotY(18)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "t"
                TempRect.X = FontPotX(19)
                TempRect.Y = FontPotY(19)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "u"
                TempRect.X = FontPotX(20)
                TempRect.Y = FontPotY(20)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "v"
                TempRect.X = FontPotX(21)
                TempRect.Y = FontPotY(21)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "w"
                TempRect.X = FontPotX(22)
                TempRect.Y = FontPotY(22)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "x"
                TempRect.X = FontPotX(23)
                TempRect.Y = FontPotY(23)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "y"
                TempRect.X = FontPotX(24)
                TempRect.Y = FontPotY(24)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "z"
                TempRect.X = FontPotX(25)
                TempRect.Y = FontPotY(25)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "1"
                TempRect.X = FontPotX(26)
                TempRect.Y = FontPotY(26)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "2"
                TempRect.X = FontPotX(27)
                TempRect.Y = FontPotY(27)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "3"
                TempRect.X = FontPotX(28)
                TempRect.Y = FontPotY(28)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "4"
                TempRect.X = FontPotX(29)
                TempRect.Y = FontPotY(29)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "5"
                TempRect.X = FontPotX(30)
                TempRect.Y = FontPotY(30)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "6"
                TempRect.X = FontPotX(31)
                TempRect.Y = FontPotY(31)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "7"
                TempRect.X = FontPotX(32)
                TempRect.Y = FontPotY(32)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "8"
                TempRect.X = FontPotX(33)
                TempRect.Y = FontPotY(33)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "9"
                TempRect.X = FontPotX(34)
                TempRect.Y = FontPotY(34)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "0"
                TempRect.X = FontPotX(35)
                TempRect.Y = FontPotY(35)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "."
                TempRect.X = FontPotX(36)
                TempRect.Y = FontPotY(36)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case " "
                TempRect.X = FontPotX(37)
                TempRect.Y = FontPotY(37)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "|"
                TempRect.X = FontPotX(38)
                TempRect.Y = FontPotY(38)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
            Case "@"
                TempRect.X = FontPotX(39)
                TempRect.Y = FontPotY(39)
                TempRect.Width = 16
                TempRect.Height = 16
                If S Then MyGraphic.DrawImage(BitMapFontKomplettShadow, X + 1, Y + 1, TempRect, System.Drawing.GraphicsUnit.Pixel)
                MyGraphic.DrawImage(BitMapFontKomplett, X, Y, TempRect, System.Drawing.GraphicsUnit.Pixel)
        End Select
    End Sub

    ''' <summary>
    ''' Writes a string with the bitmap font, one 16-pixel cell per character, left to right from X.
    ''' When Center is True, X is ignored and the string is centered across the back buffer width,
    ''' while Y is always used as given.
    ''' </summary>
    Public Sub TextAusgabe(ByVal X As Int32, ByVal Y As Int32, ByVal Text As String, ByVal Center As Boolean, ByVal Shadow As Boolean)
        If IsWindowClosed Then Exit Sub
        Dim bX As Int32
        Dim C As Char
        Dim I As Int16
        Dim L As Int16
        L = Len(Text)
        If Center Then
            ' With a 320-pixel back buffer and 5 characters, this gives 160 - 40 = 120, so the
            ' text covers 120 to 199. CInt rounds the half-pixel case of odd widths.
            bX = CInt(MyBreite / 2 - L * 16 / 2)
        Else
            bX = X
        End If
        X = bX
        For I = 1 To L
            C = Mid(Text, I, 1)
            ZeichenAusgabe(X, Y, C, Shadow)
            X = X + 16
        Next I
    End Sub

    ''' <summary>
    ''' Handles one keystroke of a text field and redraws it. The caller passes the current text in
    ''' FontBackup and must keep the returned string for the next call. Asci = 0 means no key. When
    ''' the window is closed, the function returns Nothing.
    ''' </summary>
    Public Function TextEingabe(ByVal Asci As Int16, ByVal X As Int32, ByVal Y As Int32, ByVal Center As Boolean, ByVal MaxiMal As Byte, ByVal FontBackup As String, ByVal Shadow As Boolean) As String
        If IsWindowClosed Then Exit Function
        ' A key is appended only while the text is shorter than MaxiMal. For example, with MaxiMal
        ' 3, "ab" plus code 99 becomes "abc", and a further code 100 leaves "abc".
        If Len(FontBackup) < MaxiMal Then
            If Asci <> 0 Then
                If Asci <> 8 Then
                    FontBackup = FontBackup & Chr(Asci)
                End If
            End If
        End If
        ' Backspace is handled outside the length check, so it still removes the last character
        ' when the text is full; on an empty text, it does nothing.
        If Asci = 8 Then
            If Len(FontBackup) > 0 Then
                FontBackup = Left(FontBackup, Len(FontBackup) - 1)
            End If
        End If
        Asci = 0
        TextAusgabe(X, Y, FontBackup, Center, Shadow)
        TextEingabe = FontBackup
    End Function

    ''' <summary>
    ''' Starts a frame: processes pending window messages so the window stays responsive, then
    ''' clears the back buffer to black, ready for this frame's draw calls.
    ''' </summary>
    Public Sub StartSynchronisation()
        If IsWindowClosed Then Exit Sub
        Application.DoEvents()
        MyGraphic.Clear(System.Drawing.Color.Black)
    End Sub

    ''' <summary>
    ''' Ends a frame: copies the finished back buffer to Display at (0, 0), then blocks for Delay
    ''' milliseconds. A Delay of 0 returns right away.
    ''' </summary>
    Public Sub EndeSynchronisation(ByRef Display As System.Drawing.Graphics, ByVal Delay As Int32)
        If IsWindowClosed Then Exit Sub
        Display.DrawImage(MyBackBuffer, 0, 0)
        Sleep(Delay)
    End Sub

    ''' <summary>
    ''' Returns a whole number from 1 to Wert, since Rnd is at least 0 and less than 1. For Wert =
    ''' 6, Rnd = 0 gives 1, and Rnd = 0.99 gives Int(6.94) = 6.
    ''' </summary>
    Public Function Random(ByVal Wert As Int32) As Int32
        Random = Int(Wert * Rnd() + 1)
    End Function

    Public Function APIPath() As String
        Dim MyText As String
        ' StartupPath has no trailing separator. The platform's one (a backslash on Windows) is
        ' added so file names can be appended directly.
        MyText = Application.StartupPath & IO.Path.DirectorySeparatorChar
        APIPath = MyText
    End Function

End Class
