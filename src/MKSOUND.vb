' Wraps a DirectSound device and 33 secondary buffers, numbered 0 to 32, each loaded from a sound
' file. Aktiviere must run before LeseSound, because each buffer is created on MyDevice. The play,
' stop, volume, frequency and pan methods then act on a buffer by its number. The two enums give
' volume and pan in hundredths of a decibel. Init repeats MKMUSIK's length and byte-sum
' comparison, using cMKSOUND.bin and cMKSOUND.dll.
Imports Microsoft.DirectX.DirectSound
Public Class MKSOUND

    Private MyDevice As Device
    ''' <summary>
    ''' An upper bound of 32 gives 33 slots. A Nummer of 33 or more throws an index error, and the
    ''' Byte type rules out negative numbers.
    ''' </summary>
    Private MySecondaryBuffer(32) As SecondaryBuffer

    Public Sub Aktiviere(ByVal JourForm As Form)
        MyDevice = New Device()
        ' Normal cooperative level shares the sound device with other applications, using the form
        ' as the owning window.
        MyDevice.SetCooperativeLevel(JourForm, CooperativeLevel.Normal)
    End Sub

    Public Sub DeAktiviere(ByVal JourForm As Form)
        MyDevice.SetCooperativeLevel(JourForm, CooperativeLevel.Normal)
        ' After this, MyDevice is Nothing until Aktiviere runs again.
        MyDevice = Nothing
    End Sub

    ''' <summary>
    ''' Replaces whatever the slot held with a new buffer loaded from DateiName on the current
    ''' device.
    ''' </summary>
    Public Sub LeseSound(ByVal Nummer As Byte, ByVal DateiName As String)
        '
        ' Nummer sollte zwischen 0 bis 32 liegen
        '
        MySecondaryBuffer(Nummer) = New SecondaryBuffer(DateiName, MyDevice)

    End Sub

    Public Sub LöscheSound(ByVal Nummer As Byte)
        ' After this, playing, stopping or setting properties on the slot fails with a null
        ' reference until LeseSound fills it again.
        MySecondaryBuffer(Nummer) = Nothing
    End Sub

    ''' <summary>
    ''' The 0 passed to Play is the priority. Default plays once, while Looping repeats until
    ''' StoppeSound is called.
    ''' </summary>
    Public Sub SpieleSound(ByVal Nummer As Byte, ByVal Schleife As Boolean)
        '
        ' Nummer sollte zwischen 0 bis 32 liegen
        '
        If Schleife = False Then
            MySecondaryBuffer(Nummer).Play(0, BufferPlayFlags.Default)
        Else
            MySecondaryBuffer(Nummer).Play(0, BufferPlayFlags.Looping)
        End If

    End Sub

    ''' <summary>
    ''' Stop keeps the play cursor where it halted, so the next Play continues from there.
    ''' </summary>
    Public Sub StoppeSound(ByVal Nummer As Byte)
        '
        ' Nummer sollte zwischen 0 bis 32 liegen
        '
        MySecondaryBuffer(Nummer).Stop()
    End Sub

    ''' <summary>
    ''' Each step of 100 is 1 dB. Volume0 is 20 dB below full level, and Volume20 is full level.
    ''' </summary>
    Public Enum VOLUMENS As Integer
        Volume0 = -2000
        Volume1 = -1900
        Volume2 = -1800
        Volume3 = -1700
        Volume4 = -1600
        Volume5 = -1500
        Volume6 = -1400
        Volume7 = -1300
        Volume8 = -1200
        Volume9 = -1100
        Volume10 = -1000
        Volume11 = -900
        Volume12 = -800
        Volume13 = -700
        Volume14 = -600
        Volume15 = -500
        Volume16 = -400
        Volume17 = -300
        Volume18 = -200
        Volume19 = -100
        Volume20 = 0
    End Enum
    Public Sub VolumeSound(ByVal Nummer As Byte, ByVal Lautstärke As VOLUMENS)
        ' The enum value is assigned as a plain Integer, so any Integer cast to VOLUMENS reaches
        ' the buffer unchanged.
        MySecondaryBuffer(Nummer).Volume = Lautstärke

    End Sub

    Public Sub FrequenzSound(ByVal Nummer As Byte, ByVal Frequenz As Integer)
        '                                       << 100 >> 
        MySecondaryBuffer(Nummer).Frequency = Frequenz
    End Sub

    ''' <summary>
    ''' Pan runs from -10000, fully left, through 0, centred, to 10000, fully right. Each step of
    ''' 500 lowers the opposite channel by 5 dB.
    ''' </summary>
    Public Enum FADES As Integer
        Fade0 = 0
        Fade1minus = -500
        Fade2minus = -1000
        Fade3minus = -1500
        Fade4minus = -2000
        Fade5minus = -2500
        Fade6minus = -3000
        Fade7minus = -3500
        Fade8minus = -4000
        Fade9minus = -4500
        Fade10minus = -5000
        Fade11minus = -5500
        Fade12minus = -6000
        Fade13minus = -6500
        Fade14minus = -7000
        Fade15minus = -7500
        Fade16minus = -8000
        Fade17minus = -8500
        Fade18minus = -9000
        Fade19minus = -9500
        Fade20minus = -10000
        Fade1plus = 500
        Fade2plus = 1000
        Fade3plus = 1500
        Fade4plus = 2000
        Fade5plus = 2500
        Fade6plus = 3000
        Fade7plus = 3500
        Fade8plus = 4000
        Fade9plus = 4500
        Fade10plus = 5000
        Fade11plus = 5500
        Fade12plus = 6000
        Fade13plus = 6500
        Fade14plus = 7000
        Fade15plus = 7500
        Fade16plus = 8000
        Fade17plus = 8500
        Fade18plus = 9000
        Fade19plus = 9500
        Fade20plus = 10000
    End Enum

    Public Sub FadeSound(ByVal Nummer As Byte, ByVal Fade As FADES)
        ' For example, Fade4minus (-2000) lowers the right channel by 20 dB and leaves the left
        ' channel unchanged.
        MySecondaryBuffer(Nummer).Pan = Fade
    End Sub

    Public Sub Information()
        Dim TheInfo As INFOFORM = New INFOFORM
        TheInfo.ShowDialog()
        TheInfo.Dispose()
        TheInfo = Nothing
    End Sub

    ''' <summary>
    ''' Same check as MKMUSIK.Init. A missing .bin file leaves the stored values at 0, which shows
    ''' the warning.
    ''' </summary>
    Private Sub Init()
        On Error Resume Next
        Dim MKProtect As Integer

        Dim TestDateLen As Boolean
        Dim TestDateCheckSum As Boolean
        Dim TestPos1 As Boolean
        Dim TestPos2 As Boolean
        Dim TestPos3 As Boolean
        Dim MKFileLen As Integer
        Dim MKFileSumme As Integer

        Dim MKFilePath As String = "cMKSOUND.bin"
        Dim DLLPath As String = "cMKSOUND.dll"
        Dim MKDateiLen As Integer

        FileOpen(1, MKFilePath, OpenMode.Binary, OpenAccess.Read)
        ' The stored byte sum comes from bytes 1 to 4 and the stored length from bytes 5 to 8.
        FileGet(1, MKProtect, -1)
        FileGet(1, MKDateiLen, -1)
        FileClose(1)
        MKFileLen = GetMKFileLen(DLLPath)

        If MKDateiLen = MKFileLen Then
            TestDateLen = True
        Else
            TestDateLen = False
        End If

        MKFileSumme = GetMKFileSumme(DLLPath)
        If MKFileSumme = MKProtect Then
            TestDateCheckSum = True
        Else
            TestDateCheckSum = False
        End If

        If MKProtect <> 0 Then
            TestPos1 = True
        Else
            TestPos1 = False
        End If

        If MKDateiLen <> 0 Then
            TestPos2 = True
        Else
            TestPos2 = False
        End If

        If MKFileSumme <> 0 Then
            TestPos3 = True
        Else
            TestPos3 = False
        End If

        ' All five tests are evaluated, and any failure shows the information message box.
        If Not TestDateLen Or Not TestDateCheckSum _
            Or Not TestPos1 Or Not TestPos2 Or Not TestPos3 Then
            MsgBox("Datei wurde verändert, vieleicht ist es ein Virus !!!", 64)
        End If

    End Sub
    ''' <summary>
    ''' Returns 0 when the file cannot be read, because On Error Resume Next skips the Return.
    ''' </summary>
    Private Function GetMKFileLen(ByVal MKPath As String) As Integer
        On Error Resume Next
        Return FileLen(MKPath)
    End Function
    ''' <summary>
    ''' Sums every byte of the file as a value from 0 to 255. File number 1 is free here because
    ''' Init closes it first.
    ''' </summary>
    Private Function GetMKFileSumme(ByVal MKPath As String) As Integer
        On Error Resume Next
        Dim TempTotal As Integer = 0
        Dim TempBuffer As Byte
        Dim TempResult As Integer = 0
        Dim TempFileLen As Integer

        Dim TempCount As Integer

        TempFileLen = GetMKFileLen(MKPath)
        FileOpen(1, MKPath, OpenMode.Binary, OpenAccess.Read)
        For TempCount = 0 To TempFileLen - 1
            FileGet(1, TempBuffer, -1)
            TempResult += TempBuffer
        Next

        FileClose(1)

        TempTotal = TempResult
        Return TempTotal

    End Function
    Public Sub New()
        MyBase.New()
    End Sub

End Class
