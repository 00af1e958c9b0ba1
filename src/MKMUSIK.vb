''' <summary>
''' Plays one MIDI or other MCI file through the Windows MCI string interface in winmm.dll. LeseMID
''' opens the file under the fixed alias MBuffer and sets milliseconds as the time format.
''' SpieleMID, StatusMID and StoppeMID all address that same alias, and LoescheMID closes it, so the
''' class handles one open file at a time. Every MCI call stores its return code in F. Init reads a
''' stored byte sum and length from cMKMUSIK.bin, computes both over cMKMUSIK.dll and shows a
''' warning if they disagree or any value is zero.
''' </summary>
Public Class MKMUSIK
    '
    '      you must enclose your file names with a double
    '      quotation mark.
    '
    Private Const MCIERR_BASE = 256
    ''' <summary>
    ''' Each MCI error code is an offset from MCIERR_BASE. For example, BAD_CONSTANT is 256 + 34 =
    ''' 290. MCIErrorStatus compares return codes against these values.
    ''' </summary>
    Private Const MCIERR_BAD_CONSTANT = (MCIERR_BASE + 34)
    Private Const MCIERR_BAD_INTEGER = (MCIERR_BASE + 14)
    Private Const MCIERR_DUPLICATE_FLAGS = (MCIERR_BASE + 39)
    Private Const MCIERR_MISSING_COMMAND_STRING = (MCIERR_BASE + 11)
    Private Const MCIERR_MISSING_DEVICE_NAME = (MCIERR_BASE + 36)
    Private Const MCIERR_MISSING_STRING_ARGUMENT = (MCIERR_BASE + 13)
    Private Const MCIERR_NEW_REQUIRES_ALIAS = (MCIERR_BASE + 43)
    Private Const MCIERR_NO_CLOSING_QUOTE = (MCIERR_BASE + 38)
    Private Const MCIERR_NOTIFY_ON_AUTO_OPEN = (MCIERR_BASE + 44)
    Private Const MCIERR_PARAM_OVERFLOW = (MCIERR_BASE + 12)
    Private Const MCIERR_PARSER_INTERNAL = (MCIERR_BASE + 15)
    Private Const MCIERR_UNRECOGNIZED_KEYWORD = (MCIERR_BASE + 3)
    Private F As Integer
    Private MIDIBuffer As String
    ''' <summary>
    ''' The ANSI mciSendStringA takes a command text and writes any reply into lpstrReturnString, up
    ''' to uReturnLength characters. It returns 0 on success or an MCI error code.
    ''' </summary>
    Private Declare Function mciSendString Lib "winmm.dll" Alias "mciSendStringA" (ByVal lpstrCommand As String, ByVal lpstrReturnString As String, ByVal uReturnLength As Integer, ByVal hwndCallback As Integer) As Integer

    ''' <summary>
    ''' Shows a message box naming the matching constant. Any code outside the twelve listed,
    ''' including 0 for success, shows nothing.
    ''' </summary>
    Private Sub MCIErrorStatus(ByVal Fehler As Integer)
        Select Case Fehler
            Case MCIERR_BAD_CONSTANT
                MsgBox("MCIERR_BAD_CONSTANT", vbExclamation, "System-Fehler")
            Case MCIERR_BAD_INTEGER
                MsgBox("MCIERR_BAD_INTEGER", vbExclamation, _
                    "System-Fehler")
            Case MCIERR_DUPLICATE_FLAGS
                MsgBox("MCIERR_DUPLICATE_FLAGS", vbExclamation, _
                    "System-Fehler")
            Case MCIERR_MISSING_COMMAND_STRING
                MsgBox("MCIERR_MISSING_COMMAND_STRING", _
                    vbExclamation, "System-Fehler")
            Case MCIERR_MISSING_DEVICE_NAME
                MsgBox("MCIERR_MISSING_DEVICE_NAME", _
                    vbExclamation, "System-Fehler")
            Case MCIERR_MISSING_STRING_ARGUMENT
                MsgBox("MCIERR_MISSING_STRING_ARGUMENT", _
                    vbExclamation, "System-Fehler")
            Case MCIERR_NEW_REQUIRES_ALIAS
                MsgBox("MCIERR_NEW_REQUIRES_ALIAS", vbExclamation, _
                    "System-Fehler")
            Case MCIERR_NO_CLOSING_QUOTE
                MsgBox("MCIERR_NO_CLOSING_QUOTE", vbExclamation, _
                    "System-Fehler")
            Case MCIERR_NOTIFY_ON_AUTO_OPEN
                MsgBox("MCIERR_NOTIFY_ON_AUTO_OPEN", _
                    vbExclamation, "System-Fehler")
            Case MCIERR_PARAM_OVERFLOW
                MsgBox("MCIERR_PARAM_OVERFLOW", vbExclamation, _
                    "System-Fehler")
            Case MCIERR_PARSER_INTERNAL
                MsgBox("MCIERR_PARSER_INTERNAL", vbExclamation, _
                    "System-Fehler")
            Case MCIERR_UNRECOGNIZED_KEYWORD
                MsgBox("MCIERR_UNRECOGNIZED_KEYWORD", _
                    vbExclamation, "System-Fehler")
        End Select
    End Sub

    Sub LeseMID(ByVal Namen As String)

        ' Namen goes into the command text unquoted, so a path containing spaces must arrive
        ' already wrapped in double quotes.
        F = mciSendString("open " & Namen & " alias MBuffer", "", 0, 0)

        ' Setting milliseconds here makes StatusMID's position and length replies come back in
        ' milliseconds. It has to follow the open, because MBuffer only exists after that.
        F = mciSendString("set MBuffer time format milliseconds", "", 0, 0)
    End Sub

    Sub LoescheMID()
        ' Frees the MBuffer alias so that LeseMID can open another file under the same name.
        F = mciSendString("close MBuffer", "", 0, 0)
    End Sub

    Sub SpieleMID()

        ' Rewinds first, so each call plays from the start rather than from where StoppeMID left
        ' off.
        F = mciSendString("seek MBuffer to 0", "", 0, 0)
        F = mciSendString("play MBuffer", "", 0, 0)
    End Sub

    ''' <summary>
    ''' Returns False once the position equals the length, and True otherwise. For example, position
    ''' 1500 with length 4000 gives True, while 4000 with 4000 gives False.
    ''' </summary>
    Public Function StatusMID() As Boolean
        Dim P As Integer
        Dim L As Integer

        ' The forty spaces give the API room for the up-to-40-character reply it writes into this
        ' string.
        MIDIBuffer = "                                        "
        F = mciSendString("status MBuffer position", MIDIBuffer, 40, 0)
        ' Val reads the leading digits of the reply and ignores the padding after them.
        P = Val(MIDIBuffer)
        F = mciSendString("status MBuffer length", MIDIBuffer, 40, 0)
        L = Val(MIDIBuffer)
        If P = L Then
            StatusMID = False
        Else
            StatusMID = True
        End If

    End Function
    Sub StoppeMID()
        F = mciSendString("stop MBuffer", "", 0, 0)
    End Sub
    ''' <summary>
    ''' Shows INFOFORM modally and disposes of it once the user closes it.
    ''' </summary>
    Public Sub Information()
        Dim TheInfo As INFOFORM = New INFOFORM
        TheInfo.ShowDialog()
        TheInfo.Dispose()
        TheInfo = Nothing
    End Sub

    ''' <summary>
    ''' If the .bin file is missing, On Error Resume Next leaves MKProtect and MKDateiLen at 0, so
    ''' the zero checks trigger the warning.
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

        Dim MKFilePath As String = "cMKMUSIK.bin"
        Dim DLLPath As String = "cMKMUSIK.dll"
        Dim MKDateiLen As Integer

        FileOpen(1, MKFilePath, OpenMode.Binary, OpenAccess.Read)
        ' Each 4-byte Integer is read at the current position: the stored byte sum from bytes 1 to
        ' 4, then the stored length from bytes 5 to 8.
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

        ' Or evaluates all five tests, and any single False shows the message. The value 64 is the
        ' information icon.
        If Not TestDateLen Or Not TestDateCheckSum _
            Or Not TestPos1 Or Not TestPos2 Or Not TestPos3 Then
            MsgBox("Datei wurde verändert, vieleicht ist es ein Virus !!!", 64)
        End If

    End Sub
    ''' <summary>
    ''' Returns the size in bytes. If the file is missing, On Error Resume Next skips the Return, so
    ''' the function returns 0.
    ''' </summary>
    Private Function GetMKFileLen(ByVal MKPath As String) As Integer
        On Error Resume Next
        Return FileLen(MKPath)
    End Function
    ''' <summary>
    ''' Adds each byte as an unsigned value from 0 to 255. For example, bytes 10, 200 and 255 give
    ''' 465. It uses file number 1, which Init has already closed before calling.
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
