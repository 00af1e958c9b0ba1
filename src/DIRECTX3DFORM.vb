''' <summary>
''' Routes this window's keyboard, mouse and close events into the same shared input variables the
''' other form uses. Each event overwrites the previous value, so a reader sees only the newest key,
''' position and button code, and IsWindowClosed turns True once the window has closed.
''' </summary>
Public Class DIRECTX3DFORM

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub DIRECTX3DFORM_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Every load resets the shared input state. The pointer starts at 160,100 and KeyAsci
        ' starts at Chr(0) until real events arrive.
        IsWindowClosed = False
        KeyAsci = Chr(0)
        MausX = 160
        MausY = 100
        MausB = 0
    End Sub

    Private Sub DIRECTX3DFORM_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        IsWindowClosed = True
    End Sub

    Private Sub DIRECTX3DFORM_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        KeyAsci = e.KeyChar
    End Sub

    Private Sub DIRECTX3DFORM_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ScannCode(e.KeyCode) = False
    End Sub

    Private Sub DIRECTX3DFORM_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' The entry for a key stays True from its KeyDown until its KeyUp. KeyCode excludes
        ' modifier bits, which keeps the index within 0 to 255.
        ScannCode(e.KeyCode) = True
    End Sub

    Private Sub DIRECTX3DFORM_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        MausX = e.X
        MausY = e.Y
        If e.Button = MouseButtons.Left Then MausB = 1
        If e.Button = MouseButtons.Right Then MausB = 2
        If e.Button = MouseButtons.Middle Then MausB = 3
    End Sub

    Private Sub DIRECTX3DFORM_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        MausX = e.X
        MausY = e.Y
        ' With no button held, e.Button matches none of the tests, so moving updates only the
        ' position and MausB keeps its last code.
        If e.Button = MouseButtons.Left Then MausB = 1
        If e.Button = MouseButtons.Right Then MausB = 2
        If e.Button = MouseButtons.Middle Then MausB = 3
    End Sub

    Private Sub DIRECTX3DFORM_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

    End Sub
End Class
