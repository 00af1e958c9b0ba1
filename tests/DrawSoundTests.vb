''' <summary>
''' MKDRAW (screen, images, dual playfield, font, map tiles), MKSOUND, MKMUSIK and SIMPLESOUND, run
''' as a game calls them on the shown DIRECTX2DFORM. Pixels are read from the form's background
''' image, where the flip shows the 320x200 screen.
''' </summary>
Public Class DrawSoundTests
  Implements IDisposable

  Private ReadOnly Temp As String = Path.Combine(Path.GetTempPath(), "drawsound_" & Guid.NewGuid().ToString("N"))
  Private U As cUserDefault
  Private D As MKDRAW

  Private Shared ReadOnly Red As Color = Color.FromArgb(255, 0, 0)
  Private Shared ReadOnly Blue As Color = Color.FromArgb(0, 0, 255)
  Private Shared ReadOnly Green As Color = Color.FromArgb(0, 255, 0)

  Public Sub New()
    Directory.CreateDirectory(Temp)
    U = Game.Start()
    U.ShowDirectX2DForm()
    D = U.MYMK2DDRAW
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    U.CloseDirectX2DForm()
    U.DeleteDirectX2DForm()
    Directory.Delete(Temp, True)
  End Sub

  ' ---- helpers ----

  ''' <summary>Writes a bitmap: the whole W by H in Back, then each (rectangle, colour) pair.</summary>
  Private Function Bmp(ByVal Name As String, ByVal W As Integer, ByVal H As Integer, ByVal Back As Color, ByVal ParamArray Parts() As Object) As String
    Dim P As String = Path.Combine(Temp, Name)
    Using B As New Bitmap(W, H), G As Graphics = Graphics.FromImage(B)
      G.Clear(Back)
      For I As Integer = 0 To Parts.Length - 1 Step 2
        Using Br As New SolidBrush(Parts(I + 1))
          G.FillRectangle(Br, CType(Parts(I), Rectangle))
        End Using
      Next
      B.Save(P, Imaging.ImageFormat.Bmp)
    End Using
    Return P
  End Function

  ''' <summary>Runs one frame: clears, lets Draw paint, flips; returns the screen on the form.</summary>
  Private Function Frame(ByVal Draw As Action) As Bitmap
    D.BeginSynchronisation()
    Draw()
    D.EndeSynchronisation(MKDRAW.FRAMES.Frames25)
    Return New Bitmap(U.GetDirectX2DForm().BackgroundImage)
  End Function

  Private Shared Sub AssertPixel(ByVal Expected As Color, ByVal Screen As Bitmap, ByVal X As Integer, ByVal Y As Integer)
    Assert.Equal((Expected.ToArgb() And &HFFFFFF).ToString("X6") & " at " & X & "," & Y,
                 (Screen.GetPixel(X, Y).ToArgb() And &HFFFFFF).ToString("X6") & " at " & X & "," & Y)
  End Sub

  ' ---- DirectDraw screen ----

  <Fact>
  Public Sub ScreenShowsTheFlippedBackBufferAndPacesFrames()
    Dim F As Form = U.GetDirectX2DForm()
    D.Aktiviere(F, False, False)
    D.LeseBild(1, Bmp("red.bmp", 8, 8, Red), False)
    Dim S As Bitmap = Frame(Sub() D.KopiereBild(1, 10, 20, 0, 0, 8, 8, False))
    Assert.Equal(New Size(320, 200), S.Size)
    AssertPixel(Red, S, 10, 20)
    AssertPixel(Red, S, 17, 27)
    AssertPixel(Color.Black, S, 18, 28)
    ' The next frame starts from a cleared back buffer.
    AssertPixel(Color.Black, Frame(Sub() Return), 10, 20)

    ' The frame budget, Frames18 = 60 ms, counts from BeginSynchronisation, drawing time included.
    Dim W As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
    D.BeginSynchronisation()
    D.EndeSynchronisation(MKDRAW.FRAMES.Frames18)
    Assert.InRange(W.ElapsedMilliseconds, 50, 200)
    W.Restart()
    D.BeginSynchronisation()
    Threading.Thread.Sleep(50)
    D.EndeSynchronisation(MKDRAW.FRAMES.Frames18)
    Assert.InRange(W.ElapsedMilliseconds, 50, 90)
    ' A frame already over its budget returns at once.
    D.BeginSynchronisation()
    Threading.Thread.Sleep(100)
    W.Restart()
    D.EndeSynchronisation(MKDRAW.FRAMES.Frames18)
    Assert.InRange(W.ElapsedMilliseconds, 0, 30)
    D.LöscheBild(1, False)
    D.DeAktiviere(F, False, False)
  End Sub

  ' ---- 2D images, dual playfield ----

  <Fact>
  Public Sub ImagesAreCopiedAndStretchedWithBlackKeyedOut()
    Dim F As Form = U.GetDirectX2DForm()
    D.Aktiviere(F, False, False)
    D.LeseBild(1, Bmp("blue.bmp", 320, 200, Blue), False)
    ' A red ring: 8x8 with a black 4x4 hole at 2,2.
    D.LeseBild(2, Bmp("ring.bmp", 8, 8, Red, New Rectangle(2, 2, 4, 4), Color.Black), True)
    Dim S As Bitmap = Frame(Sub()
                              D.KopiereBild(1, 0, 0, 0, 0, 320, 200, False)
                              D.KopiereBild(2, 10, 10, 0, 0, 8, 8, True)
                              D.KopiereBild(2, 30, 10, 0, 0, 8, 8, False)
                              D.KopiereStrechBild(2, 50, 10, 16, 16, 0, 0, 8, 8, True)
                              D.KopiereStrechBild(2, 80, 10, 16, 16, 0, 0, 8, 8, False)
                            End Sub)
    AssertPixel(Red, S, 10, 10)
    AssertPixel(Blue, S, 13, 13)
    AssertPixel(Color.Black, S, 33, 13)
    AssertPixel(Red, S, 51, 11)
    AssertPixel(Blue, S, 57, 17)
    AssertPixel(Red, S, 58, 22)
    AssertPixel(Color.Black, S, 87, 17)
    AssertPixel(Red, S, 95, 25)
    AssertPixel(Blue, S, 96, 26)
    D.LöscheBild(2, True)
    ' The slot is free for another picture.
    D.LeseBild(2, Bmp("green.bmp", 4, 4, Green), False)
    AssertPixel(Green, Frame(Sub() D.KopiereBild(2, 0, 0, 0, 0, 4, 4, False)), 3, 3)
    D.LöscheBild(1, False)
    D.LöscheBild(2, False)
    D.DeAktiviere(F, False, False)
  End Sub

  <Fact>
  Public Sub PlayfieldIsDrawnAndScrolledIntoTheScreen()
    Dim F As Form = U.GetDirectX2DForm()
    D.Aktiviere(F, True, False)
    D.LeseBild(1, Bmp("ring.bmp", 16, 16, Red, New Rectangle(4, 4, 8, 8), Color.Black), True)
    D.ClearDualPlayField()
    D.KopierePlayFieldBild(1, 400, 300, 0, 0, 16, 16, False)
    D.KopierePlayFieldStrechBild(1, 500, 250, 32, 32, 0, 0, 16, 16, False)
    ' The window at 320,200 shows playfield 400,300 at 80,100 and 500,250 at 180,50.
    Dim S As Bitmap = Frame(Sub() D.ShowDualPlayField(320, 200, False))
    AssertPixel(Red, S, 80, 100)
    AssertPixel(Color.Black, S, 85, 105)
    AssertPixel(Color.Black, S, 79, 99)
    AssertPixel(Red, S, 180, 50)
    AssertPixel(Color.Black, S, 190, 60)
    AssertPixel(Red, S, 211, 81)
    D.LöscheBild(1, True)
    D.DeAktiviere(F, True, False)
  End Sub

  <Fact>
  Public Sub BlitsAndTheWindowAreKeptInsideScreenAndPlayfield()
    Dim F As Form = U.GetDirectX2DForm()
    D.Aktiviere(F, True, False)
    D.LeseBild(1, Bmp("red.bmp", 16, 16, Red), False)
    Dim S As Bitmap = Frame(Sub()
                              D.KopiereBild(1, 310, 195, 0, 0, 16, 16, False)
                              D.KopiereBild(1, -5, -9, 0, 0, 16, 16, False)
                              D.KopiereStrechBild(1, 300, -4, 32, 32, 0, 0, 16, 16, False)
                            End Sub)
    ' On the screen 310,195 becomes 304,184; -5,-9 becomes 0,0; the stretched 300,-4 becomes 288,0.
    AssertPixel(Red, S, 304, 184)
    AssertPixel(Red, S, 319, 199)
    AssertPixel(Color.Black, S, 303, 183)
    AssertPixel(Red, S, 0, 0)
    AssertPixel(Red, S, 15, 15)
    AssertPixel(Color.Black, S, 16, 16)
    AssertPixel(Red, S, 288, 31)
    AssertPixel(Color.Black, S, 287, 31)
    AssertPixel(Color.Black, S, 300, 32)
    ' In the 640x400 playfield 630,395 becomes 624,384 and the stretched -10,390 becomes 0,368.
    D.ClearDualPlayField()
    D.KopierePlayFieldBild(1, 630, 395, 0, 0, 16, 16, False)
    D.KopierePlayFieldStrechBild(1, -10, 390, 32, 32, 0, 0, 16, 16, False)
    S = Frame(Sub() D.ShowDualPlayField(320, 200, False))
    AssertPixel(Red, S, 304, 184)
    AssertPixel(Red, S, 319, 199)
    AssertPixel(Color.Black, S, 303, 183)
    ' Window offsets beyond the playfield are held at 320,200 and 0,0.
    AssertPixel(Red, Frame(Sub() D.ShowDualPlayField(900, 700, False)), 304, 184)
    S = Frame(Sub() D.ShowDualPlayField(-40, 260, False))
    AssertPixel(Red, S, 0, 168)
    AssertPixel(Color.Black, S, 0, 167)
    D.KopierePlayFieldBild(1, 0, 0, 0, 0, 16, 16, False)
    AssertPixel(Red, Frame(Sub() D.ShowDualPlayField(-40, -3, False)), 0, 0)
    D.LöscheBild(1, False)
    D.DeAktiviere(F, True, False)
  End Sub

  <Fact>
  Public Sub TransparentPlayfieldAndBlitsLetBlackThrough()
    Dim F As Form = U.GetDirectX2DForm()
    D.Aktiviere(F, True, True)
    D.LeseBild(1, Bmp("green.bmp", 320, 200, Green), False)
    D.LeseBild(2, Bmp("ring.bmp", 16, 16, Red, New Rectangle(4, 4, 8, 8), Color.Black), True)
    D.LeseBild(3, Bmp("blue.bmp", 16, 16, Blue), False)
    D.ClearDualPlayField()
    D.KopierePlayFieldBild(2, 10, 10, 0, 0, 16, 16, True)
    D.KopierePlayFieldStrechBild(2, 40, 10, 32, 32, 0, 0, 16, 16, True)
    D.KopierePlayFieldBild(3, 100, 10, 0, 0, 16, 16, False)
    D.KopierePlayFieldBild(2, 100, 10, 0, 0, 16, 16, True)
    D.KopierePlayFieldStrechBild(3, 140, 10, 32, 32, 0, 0, 16, 16, False)
    D.KopierePlayFieldStrechBild(2, 140, 10, 32, 32, 0, 0, 16, 16, True)
    ' Black in the playfield shows the green screen below; the keyed blits leave the blue.
    Dim S As Bitmap = Frame(Sub()
                              D.KopiereBild(1, 0, 0, 0, 0, 320, 200, False)
                              D.ShowDualPlayField(0, 0, True)
                            End Sub)
    AssertPixel(Red, S, 10, 10)
    AssertPixel(Green, S, 15, 15)
    AssertPixel(Green, S, 200, 150)
    AssertPixel(Red, S, 41, 11)
    AssertPixel(Green, S, 56, 26)
    AssertPixel(Red, S, 101, 11)
    AssertPixel(Blue, S, 105, 15)
    AssertPixel(Red, S, 141, 11)
    AssertPixel(Blue, S, 156, 26)
    D.LöscheBild(3, False)
    D.LöscheBild(1, False)
    D.LöscheBild(2, True)
    D.DeAktiviere(F, True, True)
  End Sub

  ' ---- bitmap font ----

  ''' <summary>Colour of font cell N: never black.</summary>
  Private Shared Function CellColour(ByVal N As Integer) As Color
    Return Color.FromArgb(N * 4, 255 - N * 4, 128)
  End Function

  <Fact>
  Public Sub FontDrawsGlyphsFromFont16()
    Dim Shipped As String = Path.Combine(Game.Folder, "font16.bmp")
    Dim Original() As Byte = File.ReadAllBytes(Shipped)
    Try
      ' 20x2 cells of 16 pixels, each in its own colour with a black 4x4 hole at 6,6.
      Dim Parts As New List(Of Object)
      For N As Integer = 1 To 40
        Dim R As New Rectangle(((N - 1) Mod 20) * 16, ((N - 1) \ 20) * 16, 16, 16)
        Parts.AddRange({R, CellColour(N), New Rectangle(R.X + 6, R.Y + 6, 4, 4), Color.Black})
      Next
      File.Copy(Bmp("font.bmp", 320, 32, Color.Black, Parts.ToArray()), Shipped, True)
      Dim F As Form = U.GetDirectX2DForm()
      D.Aktiviere(F, False, False)
      D.LeseBild(1, Bmp("blue.bmp", 320, 200, Blue), False)
      Dim S As Bitmap = Frame(Sub()
                                D.KopiereBild(1, 0, 0, 0, 0, 320, 200, False)
                                D.FontText(0, 0, "Tu0. x", False, False)
                                D.FontText(0, 40, "ab", False, True)
                                D.FontText(99, 80, "abcd", True, False)
                                D.FontZeichen(310, 120, "zq", True)
                              End Sub)
      ' "t" is cell 20, "u" cell 21 (at 0,16 in the font), "0" cell 36, "." cell 37, " " cell 38.
      Dim Cells() As Integer = {20, 21, 36, 37, 38, 24}
      For I As Integer = 0 To 5
        AssertPixel(CellColour(Cells(I)), S, I * 16, 0)
        AssertPixel(Color.Black, S, I * 16 + 7, 7)
      Next
      ' Modus True keys the black hole out.
      AssertPixel(CellColour(1), S, 0, 40)
      AssertPixel(Blue, S, 7, 47)
      AssertPixel(CellColour(2), S, 31, 55)
      ' Centred: 320/2 - 4*16/2 = 128.
      AssertPixel(Blue, S, 127, 80)
      AssertPixel(CellColour(1), S, 128, 80)
      AssertPixel(CellColour(4), S, 191, 95)
      ' Only the first character counts, held inside the screen at 304.
      AssertPixel(CellColour(26), S, 304, 120)
      AssertPixel(Blue, S, 303, 120)
      D.LöscheBild(1, False)
      D.DeAktiviere(F, False, False)
    Finally
      File.WriteAllBytes(Shipped, Original)
    End Try
  End Sub

  ' ---- map tiles into the playfield ----

  <Fact>
  Public Sub MapTilesAreDrawnIntoThePlayfield()
    ' Tile set: 10x6 tiles of 32 pixels, tile T in CellColour(T).
    Dim Parts As New List(Of Object)
    For T As Integer = 0 To 59
      Parts.AddRange({New Rectangle((T Mod 10) * 32, (T \ 10) * 32, 32, 32), CellColour(T + 1)})
    Next
    Dim Tiles As String = Bmp("tiles.bmp", 320, 192, Color.Black, Parts.ToArray())
    ' Map: 241 pairs of icon and amal bytes; cells run 20 to a row.
    Dim Map(481) As Byte
    Map(0) = 1 : Map(2 * 21) = 12 : Map(2 * 239) = 59 : Map(1) = 7
    Dim MapFile As String = Path.Combine(Temp, "level.map")
    File.WriteAllBytes(MapFile, Map)
    U.LoadMap(MapFile)
    Assert.Equal(CByte(12), U.GetMap(21))
    Dim F As Form = U.GetDirectX2DForm()
    D.Aktiviere(F, True, False)
    D.LeseBild(2, Tiles, False)
    D.ClearDualPlayField()
    U.DrawMapPlayfield(2, False)
    Dim S As Bitmap = Frame(Sub() D.ShowDualPlayField(0, 0, False))
    AssertPixel(CellColour(2), S, 5, 5)
    AssertPixel(CellColour(1), S, 40, 5)
    AssertPixel(CellColour(13), S, 40, 40)
    AssertPixel(CellColour(1), S, 100, 100)
    ' Cell 239 is the last of row 12, at 608,352.
    S = Frame(Sub() D.ShowDualPlayField(320, 200, False))
    AssertPixel(CellColour(60), S, 300, 160)
    AssertPixel(CellColour(1), S, 280, 160)
    D.LöscheBild(2, False)
    D.DeAktiviere(F, True, False)
  End Sub

  ' ---- sound effects ----

  Private Function Wave(ByVal Name As String, ByVal Rate As Integer) As String
    Dim P As String = Path.Combine(Temp, Name)
    Using W As New BinaryWriter(File.Create(P))
      W.Write(Text.Encoding.ASCII.GetBytes("RIFF")) : W.Write(36 + 100)
      W.Write(Text.Encoding.ASCII.GetBytes("WAVEfmt ")) : W.Write(16)
      W.Write(CShort(1)) : W.Write(CShort(1)) : W.Write(Rate) : W.Write(Rate) : W.Write(CShort(1)) : W.Write(CShort(8))
      W.Write(Text.Encoding.ASCII.GetBytes("data")) : W.Write(100) : W.Write(New Byte(99) {})
    End Using
    Return P
  End Function

  <Fact>
  Public Sub SoundEffectsReachTheirBuffers()
    Dim S As MKSOUND = U.MYMK2DSOUND
    Dim F As Form = U.GetDirectX2DForm()
    S.Aktiviere(F)
    S.LeseSound(3, Wave("shot.wav", 22050))
    S.LeseSound(32, Wave("boom.wav", 11025))
    Dim Buffers() As Microsoft.DirectX.DirectSound.SecondaryBuffer = Game.Field(S, "MySecondaryBuffer")
    Dim B As Microsoft.DirectX.DirectSound.SecondaryBuffer = Buffers(3)
    Assert.Equal(22050, B.Frequency)
    S.SpieleSound(3, True)
    Assert.True(B.Playing And B.Looping)
    S.StoppeSound(3)
    Assert.False(B.Playing)
    S.SpieleSound(3, False)
    Assert.True(B.Playing And Not B.Looping)
    S.VolumeSound(3, MKSOUND.VOLUMENS.Volume5)
    S.FrequenzSound(3, 44100)
    S.FadeSound(3, MKSOUND.FADES.Fade2minus)
    Assert.Equal({-1500, 44100, -1000}, {B.Volume, B.Frequency, B.Pan})
    Assert.Equal(11025, Buffers(32).Frequency)
    Assert.False(Buffers(32).Playing)
    S.LöscheSound(3)
    Assert.Null(Buffers(3))
    Assert.ThrowsAny(Of Exception)(Sub() S.LeseSound(4, Path.Combine(Temp, "missing.wav")))
    Assert.Null(Buffers(4))
    S.DeAktiviere(F)
  End Sub

  ' ---- MIDI music, wave sound ----

  ''' <summary>A one-track MIDI file at 96 ticks a quarter and 400000 us a quarter; 72 ticks is 300 ms.</summary>
  Private Function Midi(ByVal Name As String) As String
    Dim P As String = Path.Combine(Temp, Name)
    Dim Track() As Byte = {0, &HFF, &H51, 3, &H6, &H1A, &H80, 0, &H90, 60, 100, 72, &H80, 60, 0, 0, &HFF, &H2F, 0}
    Dim Head() As Byte = {&H4D, &H54, &H68, &H64, 0, 0, 0, 6, 0, 0, 0, 1, 0, 96, &H4D, &H54, &H72, &H6B, 0, 0, 0, CByte(Track.Length)}
    File.WriteAllBytes(P, Head.Concat(Track).ToArray())
    Return P
  End Function

  <Fact>
  Public Sub MidiPlaysForThePiecesLengthInBothPlayers()
    Dim Piece As String = """" & Midi("tune.mid") & """"
    For Each M As Object In New Object() {U.MYMK2DMUSIK, U.MYFASTVGASOUND}
      M.LeseMID(Piece)
      M.SpieleMID()
      Assert.True(M.StatusMID())
      Threading.Thread.Sleep(400)
      Assert.False(M.StatusMID())
      ' Playing again starts over from the beginning.
      M.SpieleMID()
      Threading.Thread.Sleep(100)
      Assert.True(M.StatusMID())
      ' Stopped partway, the position stays short of the end.
      M.StoppeMID()
      Threading.Thread.Sleep(300)
      Assert.True(M.StatusMID())
      M.LoescheMID()
      Assert.False(M.StatusMID())
      ' A missing file opens nothing.
      M.LeseMID("""" & Path.Combine(Temp, "missing.mid") & """")
      M.SpieleMID()
      Assert.False(M.StatusMID())
    Next
  End Sub

  <Fact>
  Public Sub WaveSoundStartsLoopsAndStops()
    Dim W As SIMPLESOUND = U.MYFASTVGASOUND
    Dim P As String = Wave("beep.wav", 8000)
    W.SpieleWave(P, False)
    W.SpieleWave(P, True)
    W.StoppeWave()
  End Sub
End Class
