Imports Microsoft.Build.Framework

''' <summary>
''' Build task of UserDefault.vbproj (not part of UserDefault.dll): writes UserDefault.bin, which
''' cUserDefault.Init reads with FileGet: the byte sum of UserDefault.dll as GetMKFileSumme computes
''' it, then the file length, as two little-endian Int32.
''' </summary>
Public Class WriteUserDefaultBin
  Implements ITask

  Public Property BuildEngine As IBuildEngine Implements ITask.BuildEngine
  Public Property HostObject As ITaskHost Implements ITask.HostObject

  <Required()> Public Property DllPath As String
  <Required()> Public Property BinPath As String

  Public Function Execute() As Boolean Implements ITask.Execute
    Dim Bytes As Byte() = System.IO.File.ReadAllBytes(DllPath)
    Dim Summe As Long = 0
    For Each B As Byte In Bytes
      ' GetMKFileSumme adds in checked Integer under On Error Resume Next, so an addition that
      ' would overflow is skipped.
      If Summe + B <= Integer.MaxValue Then Summe = Summe + B
    Next
    Using W As New System.IO.BinaryWriter(System.IO.File.Create(BinPath))
      W.Write(CInt(Summe))
      W.Write(Bytes.Length)
    End Using
    Return True
  End Function
End Class
