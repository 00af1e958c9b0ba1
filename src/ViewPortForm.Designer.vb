<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ViewPortForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Public WithEvents MYPICTUREBOX As System.Windows.Forms.PictureBox

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ViewPortForm))
        Me.MYPICTUREBOX = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'MYPICTUREBOX
        '
        Me.MYPICTUREBOX.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MYPICTUREBOX.Location = New System.Drawing.Point(8, 8)
        Me.MYPICTUREBOX.Name = "MYPICTUREBOX"
        Me.MYPICTUREBOX.Size = New System.Drawing.Size(320, 200)
        Me.MYPICTUREBOX.TabIndex = 0
        Me.MYPICTUREBOX.TabStop = False
        '
        'ViewPortForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(338, 215)
        Me.Controls.Add(Me.MYPICTUREBOX)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "ViewPortForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub

End Class
