''' <summary>
''' What a game does with the library: start it (the about dialog shows), open the viewport and,
''' each frame, write the last key and the mouse position with the software engine's system font
''' into its back buffer and show it in the picture box, until the window is closed.
''' </summary>
Module Program
  Sub Main()
    Dim U As New cUserDefault
    U.ShowViewPort()
    U.SetAppTitel("UserDefault example")
    U.MYFASTVGAANIMATION.Aktiviere(320, 200)
    Dim Engine As cANIM = U.MYFASTVGAANIMATION.MYFASTVGA
    Engine.LeseSystemFont("Sans", 14, FontStyle.Regular)
    Dim LetzteTaste As String = ""
    Do Until U.CheckViewPort()
      Dim Taste As Char = U.GetKeyAsci()
      If Taste <> Chr(0) Then LetzteTaste = Taste
      Engine.LöscheBackBuffer(Color.Black)
      Engine.SchreibeSystemFont(10, 10, "Taste: " & LetzteTaste, Color.White, True)
      Engine.SchreibeSystemFont(10, 30, "Maus: " & U.GetMausX() & ", " & U.GetMausY(), Color.Yellow, True)
      Dim G As Graphics = U.GetPictureG()
      If G IsNot Nothing Then
        Engine.SchaueBackBuffer(G)
        G.Dispose()
      End If
      U.DoEvents()
      U.DoWait(20)
    Loop
    U.MYFASTVGAANIMATION.DeAktiviere()
    U.DeleteViewPort()
  End Sub
End Module
