''' <summary>Real X input through xdotool onto the shown forms, and the pump a game uses.</summary>
Friend Module Input
  Public Function Xdo(ByVal Args As String) As String
    Dim P As New Diagnostics.Process()
    P.StartInfo = New Diagnostics.ProcessStartInfo("xdotool", Args) With {.UseShellExecute = False, .RedirectStandardOutput = True}
    P.Start()
    Dim O As String = P.StandardOutput.ReadToEnd()
    P.WaitForExit()
    Return O.Trim()
  End Function

  ''' <summary>Pumps through the library's own DoEvents and DoWait until Done or a second has passed.</summary>
  Public Sub WaitFor(ByVal U As cUserDefault, ByVal Done As Func(Of Boolean))
    Dim Until As Date = Now.AddSeconds(1)
    Do Until Done() OrElse Now > Until
      U.DoEvents()
      U.DoWait(10)
    Loop
  End Sub

  Public Sub Focus(ByVal F As Form)
    Xdo("windowfocus --sync " & F.Handle.ToInt64())
    Game.Pump(100)
  End Sub

  ''' <summary>Moves the pointer onto client point X,Y of C (screen coordinates from the control).</summary>
  Public Sub MouseTo(ByVal C As Control, ByVal X As Integer, ByVal Y As Integer)
    Dim P As Point = C.PointToScreen(New Point(X, Y))
    Xdo("mousemove --sync " & P.X & " " & P.Y)
  End Sub
End Module

Public Class StartTests
  <Fact>
  Public Sub StartCreatesTheSubsystemsBehindTheAboutDialog()
    Dim U As cUserDefault = Game.Start()
    Assert.NotNull(U.MYMK2DANIM) : Assert.NotNull(U.MYMK2DDRAW) : Assert.NotNull(U.MYMK2DMUSIK)
    Assert.NotNull(U.MYMK2DSOUND) : Assert.NotNull(U.MYMK3D) : Assert.NotNull(U.MYMK3DMESH)
    Assert.NotNull(U.MYFASTVGASOUND)
  End Sub

  ''' <summary>
  ''' Init reads UserDefault.bin and UserDefault.dll from the current folder: a copy of the output
  ''' folder passes, the same copy with its .bin or one byte of its DLL changed is refused.
  ''' </summary>
  <Fact>
  Public Sub StartRefusesWhenBinAndDllDoNotMatch()
    Dim Dir As String = Path.Combine(Path.GetTempPath(), "udstart" & Guid.NewGuid().ToString("N"))
    Directory.CreateDirectory(Dir)
    For Each F As String In Directory.GetFiles(Game.Folder)
      File.Copy(F, Path.Combine(Dir, Path.GetFileName(F)))
    Next
    Dim Bin As String = Path.Combine(Dir, "UserDefault.bin"), Dll As String = Path.Combine(Dir, "UserDefault.dll")
    Dim BinBytes As Byte() = File.ReadAllBytes(Bin)
    Dim Starts = Function() As Boolean
                   Environment.CurrentDirectory = Dir
                   Game.CloseDialogSoon(GetType(INFOFORM))
                   Dim U As New cUserDefault
                   Dim Made As Boolean() = {U.MYMK2DANIM IsNot Nothing, U.MYMK2DDRAW IsNot Nothing, U.MYMK2DMUSIK IsNot Nothing, U.MYMK2DSOUND IsNot Nothing,
                                            U.MYMK3D IsNot Nothing, U.MYMK3DMESH IsNot Nothing, U.MYFASTVGASOUND IsNot Nothing}
                   Assert.True(Made.All(Function(M) M = Made(0)))
                   Return Made(0)
                 End Function
    Try
      Assert.True(Starts())
      Dim Changed As Byte() = BinBytes.Clone()
      Changed(0) = CByte((Changed(0) + 1) Mod 256)
      File.WriteAllBytes(Bin, Changed)
      Assert.False(Starts())
      File.WriteAllBytes(Bin, BinBytes)
      Dim DllBytes As Byte() = File.ReadAllBytes(Dll)
      DllBytes(DllBytes.Length \ 2) = CByte((DllBytes(DllBytes.Length \ 2) + 1) Mod 256)
      File.WriteAllBytes(Dll, DllBytes)
      Assert.False(Starts())
    Finally
      Environment.CurrentDirectory = Game.Folder
      Directory.Delete(Dir, True)
    End Try
  End Sub
End Class

Public Class AboutTests
  ''' <summary>Describes the INFOFORM that Show opens, then closes it through its button.</summary>
  Private Shared Function SeenAbout(ByVal Show As Action) As String
    Dim Seen As String = Nothing
    Dim T As New Timer With {.Interval = 10}
    AddHandler T.Tick, Sub()
                         For Each F As Form In Application.OpenForms
                           If TypeOf F Is INFOFORM AndAlso F.Visible Then
                             T.Stop()
                             Dim Pic As PictureBox = F.Controls(0).Controls.OfType(Of PictureBox)().Single()
                             Seen = F.Text & "|" & F.Modal & "|" & F.Icon.Size.ToString() & "|" & Pic.Image.Size.ToString() & "|" &
                                    String.Join("/", F.Controls(0).Controls.OfType(Of Label)().Select(Function(L) L.Text).OrderBy(Function(S) S))
                             Game.CloseDialogSoon(GetType(INFOFORM))
                             Exit For
                           End If
                         Next
                       End Sub
    T.Start()
    Show()
    T.Dispose()
    Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(F) TypeOf F Is INFOFORM)
    Return Seen
  End Function

  <Fact>
  Public Sub InformationOpensTheAboutDialogAndItsButtonClosesIt()
    Dim U As cUserDefault = Game.Start()
    Dim Seen As String = SeenAbout(AddressOf U.Information)
    Assert.StartsWith("Information|True|{Width=32, Height=32}|{Width=88, Height=128}|Die User-Default DLL", Seen)
    Assert.EndsWith("/User-Default DLL/Version: Beta V.1.0 3D/Warnung: Das Programm ist urheberlich Geschütz, und darf nur Privat genutzt werden !!! ", Seen)
    Assert.Equal(Seen, SeenAbout(AddressOf U.MYMK2DDRAW.Information))
    Assert.Equal(Seen, SeenAbout(AddressOf U.MYMK2DANIM.Information))
    Assert.Equal(Seen, SeenAbout(AddressOf U.MYMK2DSOUND.Information))
    Assert.Equal(Seen, SeenAbout(AddressOf U.MYMK2DMUSIK.Information))
  End Sub
End Class

Public Class ViewPortTests
  <Fact>
  Public Sub ViewPortShowsTitledPictureBoxAndCloses()
    Dim U As cUserDefault = Game.Start()
    U.ShowViewPort()
    U.SetAppTitel("UD viewport A")
    Game.Pump(200)
    Assert.NotEqual("", Xdo("search --onlyvisible --name ""UD viewport A"""))
    Assert.False(U.CheckViewPort()) : Assert.False(U.CheckWeiter())
    Dim Box As PictureBox = U.GetPictureBox()
    ' 320 by 200 as designed; on Load the form scales widths by its font against AutoScaleBaseSize
    ' 5,13 (MS Sans Serif), and Mono's DejaVu Sans is wider, so here the box comes out wider.
    Assert.Equal(200, Box.Height)
    Assert.InRange(Box.Width, 320, 420)
    Assert.Equal("UD viewport A", Box.FindForm().Text)
    Using G As Graphics = U.GetPictureG()
      Assert.Equal(Box.ClientSize, Size.Round(G.VisibleClipBounds.Size))
    End Using
    U.CloseViewPort()
    Game.Pump(50)
    Assert.True(U.CheckViewPort()) : Assert.True(U.CheckWeiter())
    Assert.Null(U.GetPictureBox())
    Assert.Equal("", Xdo("search --onlyvisible --name ""UD viewport A"""))
    U.DeleteViewPort()
    Assert.True(Box.IsDisposed)
  End Sub

  <Fact>
  Public Sub KeysAndMouseOnTheViewPortReachTheGame()
    Dim U As cUserDefault = Game.Start()
    U.ShowViewPort()
    Game.Pump(200)
    Dim Box As PictureBox = U.GetPictureBox()
    Focus(Box.FindForm())
    Xdo("keydown a")
    WaitFor(U, Function() U.GetKeyScann(Keys.A))
    Assert.Equal("a"c, U.GetKeyAsci())
    Assert.Equal(Chr(0), U.GetKeyAsci())
    Xdo("keyup a")
    Game.Pump(50)
    Xdo("keydown b")
    WaitFor(U, Function() U.GetKeyScann(Keys.B))
    Assert.True(U.GetKeyScann(Keys.B))
    Xdo("keyup b")
    WaitFor(U, Function() Not U.GetKeyScann(Keys.B))
    Assert.False(U.GetKeyScann(Keys.B))
    MouseTo(Box, 30, 40)
    Xdo("mousedown 3")
    WaitFor(U, Function() U.GetMausB() <> 0)
    Assert.Equal({30, 40, 2}, {U.GetMausX(), U.GetMausY(), CInt(U.GetMausB())})
    Xdo("mouseup 3")
    WaitFor(U, Function() U.GetMausB() = 0)
    Assert.Equal(0, U.GetMausB())
    U.CloseViewPort() : U.DeleteViewPort()
  End Sub

  ''' <summary>
  ''' Held keys count each on its own; ClearKey and ClearMaus drop them; a drag with the left button
  ''' follows the pointer; a new form starts with the mouse at the centre.
  ''' </summary>
  <Fact>
  Public Sub HeldKeysDragsAndClearing()
    Dim U As cUserDefault = Game.Start()
    Xdo("mousemove --sync 0 0")
    U.ShowViewPort()
    Game.Pump(200)
    Assert.Equal({160, 100, 0}, {U.GetMausX(), U.GetMausY(), CInt(U.GetMausB())})
    Dim Box As PictureBox = U.GetPictureBox()
    Focus(Box.FindForm())
    Xdo("keydown Left keydown Up")
    WaitFor(U, Function() U.GetKeyScann(Keys.Left) AndAlso U.GetKeyScann(Keys.Up))
    Assert.True(U.GetKeyScann(Keys.Left) AndAlso U.GetKeyScann(Keys.Up))
    Xdo("keyup Left")
    WaitFor(U, Function() Not U.GetKeyScann(Keys.Left))
    Assert.Equal({False, True}, {U.GetKeyScann(Keys.Left), U.GetKeyScann(Keys.Up)})
    U.ClearKey()
    Assert.False(U.GetKeyScann(Keys.Up))
    Xdo("keyup Up")
    Game.Pump(50)
    MouseTo(Box, 10, 10)
    Xdo("mousedown 1")
    MouseTo(Box, 200, 150)
    WaitFor(U, Function() U.GetMausX() = 200)
    Assert.Equal({200, 150, 1}, {U.GetMausX(), U.GetMausY(), CInt(U.GetMausB())})
    U.ClearMaus()
    Assert.Equal({0, 0, 0}, {U.GetMausX(), U.GetMausY(), CInt(U.GetMausB())})
    Xdo("mouseup 1")
    Game.Pump(100)
    Dim Watch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
    U.DoWait(60)
    Assert.InRange(Watch.ElapsedMilliseconds, 55, 1000)
    U.CloseViewPort() : U.DeleteViewPort()
  End Sub
End Class

Public Class DirectXFormTests
  ''' <summary>Shows a DirectX form, sends a key and a middle click onto it, closes and deletes it.</summary>
  Private Shared Sub ShowInputClose(ByVal U As cUserDefault, ByVal Show As Action, ByVal GetForm As Func(Of Form), ByVal Close As Action, ByVal Delete As Action)
    Show()
    Game.Pump(200)
    Dim F As Form = GetForm()
    Assert.True(F.Visible)
    Assert.False(U.CheckViewPort()) : Assert.False(U.CheckWeiter())
    Focus(F)
    Xdo("keydown z")
    WaitFor(U, Function() U.GetKeyScann(Keys.Z))
    Assert.Equal("z"c, U.GetKeyAsci())
    Assert.True(U.GetKeyScann(Keys.Z))
    Xdo("keyup z")
    Game.Pump(50)
    MouseTo(F, 50, 60)
    Xdo("mousedown 2")
    WaitFor(U, Function() U.GetMausB() <> 0)
    Assert.Equal({50, 60, 3}, {U.GetMausX(), U.GetMausY(), CInt(U.GetMausB())})
    Xdo("mouseup 2")
    Game.Pump(50)
    Close()
    Game.Pump(50)
    Assert.True(U.CheckViewPort()) : Assert.True(U.CheckWeiter())
    Delete()
    Assert.True(F.IsDisposed)
    Assert.Null(GetForm())
  End Sub

  <Fact>
  Public Sub DirectX2DFormShowsTakesInputAndCloses()
    Dim U As cUserDefault = Game.Start()
    ShowInputClose(U, AddressOf U.ShowDirectX2DForm, AddressOf U.GetDirectX2DForm, AddressOf U.CloseDirectX2DForm, AddressOf U.DeleteDirectX2DForm)
  End Sub

  <Fact>
  Public Sub DirectX3DFormShowsTakesInputAndCloses()
    Dim U As cUserDefault = Game.Start()
    ShowInputClose(U, AddressOf U.ShowDirectX3DForm, AddressOf U.GetDirectX3DForm, AddressOf U.CloseDirectX3DForm, AddressOf U.DeleteDirectX3DForm)
  End Sub
End Class

Public Class MapTests
  ''' <summary>
  ''' A map file as LoadMap reads it: 241 pairs of bytes, the icon number then the amal byte of each
  ''' 32x32 cell of the 20x12 screen, row by row.
  ''' </summary>
  <Fact>
  Public Sub LoadMapReadsIconsAndAmalsOfTheCells()
    Dim U As cUserDefault = Game.Start()
    Dim FileName As String = Path.GetTempFileName()
    Try
      Dim Bytes(481) As Byte
      For I As Integer = 0 To 240
        Bytes(2 * I) = CByte(I Mod 60) : Bytes(2 * I + 1) = CByte(I Mod 7)
      Next
      File.WriteAllBytes(FileName, Bytes)
      U.LoadMap(FileName)
      Dim Cell As Integer = U.HelpMap(100, 70)
      Assert.Equal(43, Cell)
      Assert.Equal({43, 1, 96, 64}, {CInt(U.GetMap(Cell)), CInt(U.GetAmal(Cell)), U.GetAmalX(Cell), U.GetAmalY(Cell)})
      Assert.Equal({0, 2, 608, 352}, {CInt(U.GetMap(240)), CInt(U.GetAmal(240)), U.GetAmalX(239), U.GetAmalY(239)})
      U.PutMap(Cell, 9)
      Assert.Equal(9, U.GetMap(Cell))
      U.ClrMap()
      Assert.Equal({0, 0}, {CInt(U.GetMap(Cell)), CInt(U.GetAmal(Cell))})
      ' A short file: LoadMap clears first, so the cells the file does not reach stay 0.
      U.LoadMap(FileName)
      File.WriteAllBytes(FileName, {5, 6, 7, 8})
      U.LoadMap(FileName)
      Assert.Equal({5, 6, 7, 8, 0, 0}, {U.GetMap(0), U.GetAmal(0), U.GetMap(1), U.GetAmal(1), U.GetMap(Cell), U.GetAmal(Cell)}.Select(Function(B) CInt(B)))
    Finally
      File.Delete(FileName)
    End Try
  End Sub
End Class

Public Class LevelTests
  ''' <summary>One line of a level file as LeseLevel reads it with Input.</summary>
  Private Shared Function Part(ByVal Cog As String, ByVal CogR As String, ByVal Type As Integer, ByVal Textur As Integer, ByVal FlagA As Boolean, ByVal FlagB As Boolean, ByVal Offset As Integer, ByVal Rot As String) As String
    Return """" & Cog & """," & CogR & "," & Type & "," & Textur & "," & If(FlagA, "#TRUE#", "#FALSE#") & "," & If(FlagB, "#TRUE#", "#FALSE#") & "," &
           (Offset Mod 8) & "," & (Offset \ 64) & "," & ((Offset \ 8) Mod 8) & "," & Rot
  End Function

  <Fact>
  Public Sub LeseLevelReadsThePartsOfALevelFile()
    Dim U As cUserDefault = Game.Start()
    Dim FileName As String = Path.GetTempFileName()
    Try
      Dim Lines As New List(Of String) From {"10,20,30"}
      Dim Door As Integer = U.GetLevOffset(2, 3, 1)
      Assert.Equal(90, Door)
      For I As Integer = 0 To 256
        If I = Door Then
          Lines.Add(Part("Door", "0,90,0", 33, 4, True, True, I, "0,0,0"))
        ElseIf I = 5 Then
          Lines.Add(Part("", "0,0,0", 12, 2, False, False, I, "0,90,0"))
        Else
          Lines.Add(Part("", "0,0,0", 8, 0, False, False, I, "0,0,0"))
        End If
      Next
      File.WriteAllLines(FileName, Lines)
      U.LeseLevel(FileName)
      Assert.Equal({"Door", "0", "90", "0", "33", "4", "2", "1", "3"},
                   {U.GetCog(Door), U.GetCogRX(Door), U.GetCogRY(Door), U.GetCogRZ(Door), U.GetLev(Door), U.GetLevT(Door), U.GetCogX(Door), U.GetCogY(Door), U.GetCogZ(Door)}.Select(Function(V) CStr(V)))
      Assert.Equal({12, 2, 5, 0, 0, 0, 90, 0}, {U.GetLev(5), U.GetLevT(5), U.GetLevX(5), U.GetLevY(5), U.GetLevZ(5), U.GetLevRX(5), U.GetLevRY(5), U.GetLevRZ(5)}.Select(Function(V) CInt(V)))
      Assert.True(U.LevColCheck(2.5, 1.5, 3.5))
      Assert.False(U.LevColCheck(5.5, 0.5, 0.5))
      U.SetzeCogEnabled(Door, True) : U.SetzeCogVisibled(Door, True) : U.SetzeCogIdee(Door, "key")
      Assert.Equal({"True", "True", "key"}, {CStr(U.LeseCogEnabled(Door)), CStr(U.LeseCogVisibled(Door)), U.LeseCogIdee(Door)})
      U.ClrLev()
      Assert.Equal({"", "8", "False"}, {U.GetCog(Door), CStr(U.GetLev(Door)), CStr(U.LevColCheck(2.5, 1.5, 3.5))})
    Finally
      File.Delete(FileName)
    End Try
  End Sub

  ''' <summary>
  ''' The collision boxes follow the parts: each wall of a four-wall block is solid at its face and
  ''' the room inside is free; PutLev changes them only when asked to rebuild, and a part made
  ''' non-solid stops colliding.
  ''' </summary>
  <Fact>
  Public Sub CollisionBoxesFollowThePartsOnRebuild()
    Dim U As cUserDefault = Game.Start()
    U.ClrLev()
    U.PutLev(0, 30, 0, 2, 0, 2, 0, 0, 0, True, False, True)
    Assert.Equal({True, True, True, True, False},
                 {U.LevColCheck(2.5, 0.5, 2), U.LevColCheck(2.5, 0.5, 3), U.LevColCheck(2, 0.5, 2.5), U.LevColCheck(3, 0.5, 2.5), U.LevColCheck(2.5, 0.5, 2.5)})
    U.PutLev(3, 33, 0, 5, 0, 5, 0, 0, 0, True, False, False)
    Assert.False(U.LevColCheck(5.5, 0.5, 5.5))
    U.PutLev(2, 31, 0, 5, 0, 0, 90, 0, 0, True, False, True)
    Assert.True(U.LevColCheck(5.5, 0.5, 5.5))
    Assert.True(U.LevColCheck(5.5, 0.5, 0.5))
    ' The cube held the last box; with it gone, nothing may be left of it.
    U.PutLev(3, 33, 0, 5, 0, 5, 0, 0, 0, False, False, True)
    Assert.False(U.LevColCheck(5.5, 0.5, 5.5))
    Assert.True(U.LevColCheck(5.5, 0.5, 0.5))
  End Sub
End Class

Public Class KeyConfigTests
  ''' <summary>A key file as read_co reads it: a label and a value for each of the eleven bindings.</summary>
  <Fact>
  Public Sub ReadCoReadsElevenBindings()
    Dim U As cUserDefault = Game.Start()
    Dim Dir As String = Path.GetTempPath()
    Dim Name As String = "udkeys" & Guid.NewGuid().ToString("N") & ".cfg"
    Dim Values As String() = {"W", "S", "A", "D", "C", "Space", "Ctrl", "Alt", "PgUp", "PgDn", "E"}
    File.WriteAllLines(Path.Combine(Dir, Name), Values.Select(Function(V, I) """key" & I & """,""" & V & """"))
    Try
      Dim K As cMKKEYCONFIG = U.MYMKKEYCONFIG
      K.path_of_config = Dir : K.name_of_config = Name
      K.read_co()
      Assert.Equal(Values, {K.forward_co, K.backward_co, K.moveleft_co, K.moveright_co, K.duck_co, K.jump_co, K.firstfire_co, K.seconfire_co, K.lokup_co, K.lokdown_co, K.use_co})
    Finally
      File.Delete(Path.Combine(Dir, Name))
    End Try
  End Sub

  ''' <summary>
  ''' A file with three bindings: read_co throws at its end with those three read, and leaves the
  ''' library's file number 1 open, so the next read_co fails too until a FileClose(1) in the library.
  ''' </summary>
  <Fact>
  Public Sub ShortKeyFileThrowsAndLeavesTheFileOpen()
    Dim U As cUserDefault = Game.Start()
    Dim Dir As String = Path.GetTempPath()
    Dim Name As String = "udkeys" & Guid.NewGuid().ToString("N") & ".cfg"
    File.WriteAllText(Path.Combine(Dir, Name), """fwd"",""Up""" & vbCrLf & """back"",""Down""" & vbCrLf & """left"",""Left""" & vbCrLf)
    Try
      Dim K As cMKKEYCONFIG = U.MYMKKEYCONFIG
      K.path_of_config = Dir : K.name_of_config = Name
      K.forward_co = Nothing : K.moveright_co = Nothing
      Assert.Throws(Of EndOfStreamException)(AddressOf K.read_co)
      Assert.Equal({"Up", "Down", "Left", Nothing}, {K.forward_co, K.backward_co, K.moveleft_co, K.moveright_co})
      Assert.Throws(Of IOException)(AddressOf K.read_co)
    Finally
      ' LoadMap's FileClose(1), under its On Error Resume Next, closes the file read_co left open.
      U.LoadMap(Path.Combine(Dir, Name))
      File.Delete(Path.Combine(Dir, Name))
    End Try
  End Sub
End Class
