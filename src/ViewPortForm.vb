''' <summary>
''' Turns window, keyboard and mouse events into shared state in mModul that other code can poll.
''' IsWindowClosed tracks the window's lifetime, ScannCode marks held keys, KeyAsci holds the last
''' typed character, and MausX, MausY and MausB hold the pointer over MYPICTUREBOX. Load resets this
''' state, so values left from an earlier window are cleared.
''' </summary>
Public Class ViewPortForm

  Private Sub ViewPortForm_Load _
      (ByVal sender As System.Object, _
       ByVal e As System.EventArgs _
       ) Handles MyBase.Load
    ' Starts with no typed character, the pointer at (160, 100) and no button held.
    IsWindowClosed = False
    KeyAsci = vbNullChar
    MausX = 160 : MausY = 100 : MausB = 0
  End Sub

  Private Sub ViewPortForm_Closed _
      (ByVal sender As System.Object, _
       ByVal e As System.EventArgs _
       ) Handles MyBase.Closed
    IsWindowClosed = True
  End Sub

  Private Sub ViewPortForm_Closing _
    (ByVal sender As System.Object, _
     ByVal e As System.ComponentModel.CancelEventArgs _
     ) Handles MyBase.Closing
  End Sub

  Private Sub ViewPortForm_KeyPress _
      (ByVal sender As Object, _
       ByVal e As System.Windows.Forms.KeyPressEventArgs _
       ) Handles MyBase.KeyPress
    ' Each key press overwrites the previous character.
    KeyAsci = e.KeyChar
  End Sub

  Private Sub ViewPortForm_KeyUp _
      (ByVal sender As System.Object, _
       ByVal e As System.Windows.Forms.KeyEventArgs _
       ) Handles MyBase.KeyUp
    ScannCode(e.KeyCode) = False
  End Sub

  Private Sub ViewPortForm_KeyDown _
      (ByVal sender As System.Object, _
       ByVal e As System.Windows.Forms.KeyEventArgs _
       ) Handles MyBase.KeyDown
    ' Indexed by key code, so an entry stays True while its key is held until KeyUp resets it.
    ScannCode(e.KeyCode) = True
  End Sub

  Private Sub MYPICTUREBOX_MouseDown _
      (ByVal sender As Object, _
       ByVal e As System.Windows.Forms.MouseEventArgs _
       ) Handles MYPICTUREBOX.MouseDown
    MausX = e.X : MausY = e.Y
    ' Codes are 1 for left, 2 for right and 3 for middle; any other button leaves MausB unchanged.
    If e.Button = MouseButtons.Left Then MausB = 1
    If e.Button = MouseButtons.Right Then MausB = 2
    If e.Button = MouseButtons.Middle Then MausB = 3
  End Sub

  Private Sub MYPICTUREBOX_MouseMove _
      (ByVal sender As Object, _
       ByVal e As System.Windows.Forms.MouseEventArgs _
       ) Handles MYPICTUREBOX.MouseMove
    MausX = e.X : MausY = e.Y
    ' During a move with no button pressed none of these checks match, so MausB keeps its previous
    ' value.
    If e.Button = MouseButtons.Left Then MausB = 1
    If e.Button = MouseButtons.Right Then MausB = 2
    If e.Button = MouseButtons.Middle Then MausB = 3
  End Sub

  Private Sub MYPICTUREBOX_MouseUp _
      (ByVal sender As Object, _
       ByVal e As System.Windows.Forms.MouseEventArgs _
       ) Handles MYPICTUREBOX.MouseUp
    MausX = e.X : MausY = e.Y : MausB = 0
  End Sub

End Class
