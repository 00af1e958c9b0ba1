''' <summary>
''' Closes the form when its button is clicked.
''' </summary>
Public Class INFOFORM

  Private Sub MYBUTTON_Click _
      (ByVal sender As System.Object, _
       ByVal e As System.EventArgs _
       ) Handles MYBUTTON.Click
    Me.Close()
  End Sub
End Class
