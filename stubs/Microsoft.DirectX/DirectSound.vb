' Stand-in for Managed DirectX 1.1, namespace Microsoft.DirectX.DirectSound: a sound device that
' plays nothing. A buffer reads its wave file's header and keeps its play state and settings.
Imports System.IO
Imports System.Windows.Forms

Namespace Microsoft.DirectX.DirectSound

  Public Enum CooperativeLevel
    Normal = 1
  End Enum
  Public Enum BufferPlayFlags
    [Default] = 0
    Looping = 1
  End Enum

  Public Class Device
    Public Sub SetCooperativeLevel(ByVal owner As Control, ByVal level As CooperativeLevel)
    End Sub
  End Class

  Public Class SecondaryBuffer
    Public Frequency As Integer
    Public Volume As Integer
    Public Pan As Integer
    Public Playing As Boolean
    Public Looping As Boolean

    ''' <summary>Reads the RIFF/WAVE header; a missing or other file throws.</summary>
    Public Sub New(ByVal fileName As String, ByVal parent As Device)
      Using R As New BinaryReader(New FileStream(fileName, FileMode.Open, FileAccess.Read))
        Dim Head() As Byte = R.ReadBytes(36)
        If Head.Length < 36 OrElse Text.Encoding.ASCII.GetString(Head, 0, 4) <> "RIFF" OrElse Text.Encoding.ASCII.GetString(Head, 8, 8) <> "WAVEfmt " Then
          Throw New ArgumentException("Not a wave file: " & fileName)
        End If
        Frequency = BitConverter.ToInt32(Head, 24)
      End Using
    End Sub

    Public Sub Play(ByVal priority As Integer, ByVal flags As BufferPlayFlags)
      Playing = True
      Looping = (flags And BufferPlayFlags.Looping) <> 0
    End Sub

    Public Sub [Stop]()
      Playing = False
    End Sub
  End Class

End Namespace
