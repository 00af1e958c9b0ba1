' The forms share one message loop and the library's shared state, so tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the library as a game does: from the folder that holds UserDefault.dll, its .bin and the
''' art, with the about dialog closed through its button once it shows.
''' </summary>
Public Module Game
  Public ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory

  Public Function Start() As cUserDefault
    Environment.CurrentDirectory = Folder
    CloseDialogSoon(GetType(INFOFORM))
    Return New cUserDefault
  End Function

  ''' <summary>Clicks the button of the next dialog of that type that opens on this thread.</summary>
  Public Sub CloseDialogSoon(ByVal DialogType As Type)
    Dim T As New Timer With {.Interval = 20}
    AddHandler T.Tick, Sub()
                         For Each F As Form In Application.OpenForms
                           If F.GetType() Is DialogType AndAlso F.Visible Then
                             T.Stop()
                             FindButton(F).PerformClick()
                             Exit For
                           End If
                         Next
                       End Sub
    T.Start()
  End Sub

  Private Function FindButton(ByVal Parent As Control) As Button
    For Each C As Control In Parent.Controls
      If TypeOf C Is Button Then Return C
      Dim B As Button = FindButton(C)
      If B IsNot Nothing Then Return B
    Next
    Return Nothing
  End Function

  ''' <summary>Lets the forms handle what is queued for them.</summary>
  Public Sub Pump(Optional ByVal Milliseconds As Integer = 100)
    Dim Until As Date = Now.AddMilliseconds(Milliseconds)
    Do
      Application.DoEvents()
      Threading.Thread.Sleep(5)
    Loop While Now < Until
  End Sub

  ''' <summary>A private field of one of the library's objects, for what only the stand-in shows.</summary>
  Public Function Field(ByVal Owner As Object, ByVal Name As String) As Object
    Return Owner.GetType().GetField(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Owner)
  End Function
End Module
