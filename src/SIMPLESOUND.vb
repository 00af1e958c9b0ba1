Public Class SIMPLESOUND

#Region " _____Multimedia_DLL_Calls_____ "
  Private Declare Function mciSendString Lib "winmm.dll" Alias "mciSendStringA" ( _
      ByVal lpstrCommand As String, ByVal lpstrReturnString As String, _
      ByVal uReturnLength As Integer, ByVal hwndCallback As Integer) _
      As Integer
  Private Declare Function sndPlaySound Lib "winmm.dll" Alias "sndPlaySoundA" ( _
      ByVal lpszSoundName As String, ByVal uFlags As Integer) As Integer
#End Region


#Region " _____Constants_____ "
  Private Const SND_NOSTOP As Short = &H10S
  Private Const SND_ASYNC As Short = &H1S
  Private Const SND_LOOP As Short = &H8S          '**Used together with ASYNC.  
  Private Const SND_MEMORY As Short = &H4S        '**Used together with ASYNC or SYNC.
  Private Const SND_SYNC As Short = &H0S          '**Cant be used with SND_NOSTOP
#End Region


#Region " Simple Wave-Sound Fucktions "
  ''' <summary>
  ''' SND_ASYNC returns at once. A new call replaces the sound already playing, and SND_LOOP repeats
  ''' it until stopped.
  ''' </summary>
  Public Sub SpieleWave(ByVal Name As String, ByVal Schleife As Boolean)
    ' Starte WaveSound !!!
    If Schleife Then
      Dim z As Integer = sndPlaySound(Name, SND_LOOP Or SND_ASYNC)
    Else
      Dim z As Integer = sndPlaySound(Name, SND_ASYNC)
    End If
  End Sub

  Public Sub StoppeWave()
    ' Stoppe WaveSound
    Dim z As Integer = sndPlaySound((0), SND_ASYNC Or SND_MEMORY)
  End Sub
#End Region


#Region " Simple MIDI-Sound Fucktions "
  Private F As Integer
  Dim MIDIBuffer As String

  Sub LeseMID(ByVal Namen As String)
    ' All MIDI commands share the fixed alias MBuffer, so only one file is open at a time; close
    ' it with LoescheMID before loading another.
    F = mciSendString("open " & Namen & " alias MBuffer", "", 0, 0)
    ' Milliseconds make the position and length read by StatusMID comparable.
    F = mciSendString("set MBuffer time format milliseconds", "", 0, 0)
  End Sub

  Sub LoescheMID()
    F = mciSendString("close MBuffer", "", 0, 0)
  End Sub

  Sub SpieleMID()
    ' Rewinding first makes every call play from the start; play returns without waiting for the
    ' end.
    F = mciSendString("seek MBuffer to 0", "", 0, 0)
    F = mciSendString("play MBuffer", "", 0, 0)
  End Sub

  Public Function StatusMID() As Boolean
    Dim Pos, Lng As Integer
    ' mciSendString writes into this string, so the 40 passed below must not exceed its length.
    MIDIBuffer = "                                        " 'Füllt den String mit 40 Leerzeichen auf
    F = mciSendString("status MBuffer position", MIDIBuffer, 40, 0)
    Pos = Val(MIDIBuffer) 'Wandelt die Positionsangabe aus dem String in Zahl um
    F = mciSendString("status MBuffer length", MIDIBuffer, 40, 0)
    Lng = Val(MIDIBuffer) 'Wandelt die Längenangabe aus dem String in Zahl um
    ' True whenever the position is short of the end, including when stopped partway.
    If Pos = Lng Then 'Wenn Position = Länge ist, ist die MIDI-Datei fertig abgespielt
      StatusMID = False
    Else
      StatusMID = True
    End If
  End Function


  Sub StoppeMID()
    F = mciSendString("stop MBuffer", "", 0, 0)
  End Sub
#End Region

End Class
