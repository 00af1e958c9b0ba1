Public Class StartTests
  <Fact>
  Public Sub StartCreatesTheSubsystemsBehindTheAboutDialog()
    Dim U As cUserDefault = Game.Start()
    Assert.NotNull(U.MYMK3D)
    Assert.NotNull(U.MYMK2DDRAW)
  End Sub
End Class
