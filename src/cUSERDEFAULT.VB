Public Class cUserDefault
    Inherits System.Object
    ' ***************************************************************************************************************************************************************************************
    ' ***************************************************************************************************************************************************************************************
    ' ***************************************************************************************************************************************************************************************
    ' ***************************************************************************************************************************************************************************************
    ' ... Wichtige Objeckte ..................................................
    Public MYMK2DANIM As MKANIM
    Public MYMK2DDRAW As MKDRAW
    Public MYMK2DMUSIK As MKMUSIK
    Public MYMK2DSOUND As MKSOUND
    Public MYMK3D As cMKMULTI
    ' ... Weitere Objeckte ...................................................
    Public MYFASTVGAANIMATION As New FastVGAAnimation
    Public MYFASTVGASOUND As SIMPLESOUND
    Public MYMK3DMESH As cMKSIMPLEMESH
    Public MYMKKEYCONFIG As New cMKKEYCONFIG
    ' ...........................................................................
    ' ... Intern ...............................................................
    Private oFormOther As ViewPortForm
    Private oFormDirekt2D As DIRECTX2DFORM
    Private oFormDirekt3D As DIRECTX3DFORM
	' ***************************************************************************************************************************************************************************************
	' ***************************************************************************************************************************************************************************************
	' ***************************************************************************************************************************************************************************************
	' ***************************************************************************************************************************************************************************************
	' ... Information .....................................................................................................................................................
	Public Sub Information()
		Dim oFormInfo As INFOFORM
		oFormInfo = New INFOFORM
		Beep()
		oFormInfo.ShowDialog()
		oFormInfo.Dispose()
		oFormInfo = Nothing
	End Sub
	' ***************************************************************************************************************************************************************************************
	' ***************************************************************************************************************************************************************************************
	' ***************************************************************************************************************************************************************************************
	' ***************************************************************************************************************************************************************************************
	' ... User Default System ........................................................................................
	' ... Viewport ..............................................................................................
	Public Sub ShowViewPort()
		oFormOther = New ViewPortForm
		Beep()
		oFormOther.Show()
        IsWeiter = False
	End Sub
	Public Sub CloseViewPort()
        IsWeiter = True
		Beep()
		oFormOther.Close()
	End Sub
	Public Sub DeleteViewPort()
        IsWeiter = True
		oFormOther.Dispose()
		oFormOther = Nothing
	End Sub
	' ..........................................................................................................
	Public Function CheckWeiter() As Boolean
        CheckWeiter = IsWeiter
	End Function
	Public Function CheckViewPort() As Boolean
        CheckViewPort = IsWindowClosed
	End Function
	Public Function GetKeyAsci() As Char
        GetKeyAsci = KeyAsci
        KeyAsci = Chr(0)
	End Function
	Public Function GetKeyScann(ByVal TheKey As Integer) As Boolean
        GetKeyScann = ScannCode(TheKey)
	End Function
	Public Function GetMausX() As Integer
        GetMausX = MausX
	End Function
	Public Function GetMausY() As Integer
        GetMausY = MausY
	End Function
	Public Function GetMausB() As Byte
        GetMausB = MausB
	End Function
	Public Sub ClearKey()
        KeyAsci = Chr(0)
        Dim myLoop As Integer
        For myLoop = 0 To 255
            ScannCode(myLoop) = False
        Next
	End Sub
	Public Sub ClearMaus()
        MausX = 0
        MausY = 0
        MausB = 0
	End Sub
	Public Sub DoEvents()
		Application.DoEvents()
	End Sub
	Public Sub DoWait(ByVal T As Byte)
		System.Threading.Thread.Sleep(T)
	End Sub
	Public Function GetPictureBox() As PictureBox
        If IsWindowClosed = False Then
            GetPictureBox = oFormOther.MYPICTUREBOX
		End If
	End Function
	Public Function GetPictureG() As Graphics
        If IsWindowClosed = False Then
            GetPictureG = oFormOther.MYPICTUREBOX.CreateGraphics()
		End If
	End Function
	' ..........................................................................................................
	' ***************************************************************************************************************************************************************************************
	' ***************************************************************************************************************************************************************************************
	' ***************************************************************************************************************************************************************************************
	' ***************************************************************************************************************************************************************************************
	' ... Directx 2D ............................................................................................
	Public Sub ShowDirectX2DForm()
		oFormDirekt2D = New DIRECTX2DFORM
		Beep()
		oFormDirekt2D.Show()
        IsWeiter = False
	End Sub
	Public Sub CloseDirectX2DForm()
        IsWeiter = True
		Beep()
		oFormDirekt2D.Close()
	End Sub
	Public Sub DeleteDirectX2DForm()
        IsWeiter = True
		oFormDirekt2D.Dispose()
		oFormDirekt2D = Nothing
	End Sub
	Public Function GetDirectX2DForm() As Form
		GetDirectX2DForm = oFormDirekt2D
	End Function
	' ... Maps & Amals ..........................................................................................
	Private IconBuffer() As Byte = New Byte(240) {}
	Private AmalBuffer() As Byte = New Byte(240) {}
	Private IconBufferX() As Integer = New Integer(240) {}
	Private IconBufferY() As Integer = New Integer(240) {}
	Private PotXIcon() As Integer = New Integer(60) {}
	Private PotYIcon() As Integer = New Integer(60) {}
	' .......................................................
	Private Sub InitPositionIcon()
		Dim MyCounter As Integer
		Dim MyCount As Integer = 0
		Dim PZL As Integer
		Dim PXI As Integer = 0
		For PZL = 1 To 6
			Dim PXS As Integer = 0
			For MyCounter = 1 To 10
				PotXIcon(MyCount) = PXS
				PotYIcon(MyCount) = PXI
				PXS = PXS + 32
				MyCount = MyCount + 1
			Next
			PXI = PXI + 32
		Next
	End Sub
	Private Sub InitPositionMap()
		Dim MyCount As Integer
		Dim MyCounter As Integer
		Dim PZL As Integer
		Dim PXI As Integer = 0
		MyCount = 0
		For PZL = 1 To 12
			Dim PXS As Integer = 0
			For MyCounter = 1 To 20
				IconBufferX(MyCount) = PXS
				IconBufferY(MyCount) = PXI
				PXS = PXS + 32
				MyCount = MyCount + 1
			Next
			PXI = PXI + 32
		Next
	End Sub
	Public Function HelpMap(ByVal X As Integer, ByVal Y As Integer) As Integer
		HelpMap = (X \ 32) + (Y \ 32) * 20
	End Function
	Public Sub ClrMap()
		Dim MyCount As Integer
		For MyCount = 0 To 240
			IconBuffer(MyCount) = 0
			AmalBuffer(MyCount) = 0
		Next
	End Sub
	Public Sub PutMap(ByVal TheOffset As Integer, ByVal TheWert As Byte)
		IconBuffer(TheOffset) = TheWert
	End Sub
	Public Function GetMap(ByVal TheOffset As Integer) As Byte
		GetMap = IconBuffer(TheOffset)
	End Function
	Public Sub LoadMap(ByVal DateiName As String)
		Dim MyCount As Integer
		On Error Resume Next
		ClrMap()
		FileOpen(1, DateiName, OpenMode.Binary)
		For MyCount = 0 To 240
			FileGet(1, IconBuffer(MyCount))
			FileGet(1, AmalBuffer(MyCount))
		Next
		FileClose(1)
	End Sub
	Public Sub DrawMapPlayfield(ByVal Nummer As Integer, ByVal Transparent As Boolean)
		Dim IconPosX As Integer
		Dim IconPosY As Integer
		Dim MyHelp As Byte
		Dim MyCount As Integer
		For MyCount = 0 To 239
			MyHelp = IconBuffer(MyCount)
			Dim X As Integer = PotXIcon(MyHelp)
			Dim Y As Integer = PotYIcon(MyHelp)
			IconPosX = IconBufferX(MyCount)
			IconPosY = IconBufferY(MyCount)
			MYMK2DDRAW.KopierePlayFieldBild(Nummer, IconPosX, IconPosY, X, Y, 32, 32, Transparent)
		Next
	End Sub
	Public Function GetAmal(ByVal TheOffset As Integer) As Byte
		GetAmal = AmalBuffer(TheOffset)
	End Function
	Public Function GetAmalX(ByVal TheOffset As Integer) As Integer
		GetAmalX = IconBufferX(TheOffset)
	End Function
	Public Function GetAmalY(ByVal TheOffset As Integer) As Integer
		GetAmalY = IconBufferY(TheOffset)
	End Function
	' ..........................................................................................................
	' ***************************************************************************************************************************************************************************************
	' ***************************************************************************************************************************************************************************************
	' ***************************************************************************************************************************************************************************************
	' ***************************************************************************************************************************************************************************************
	' ... Directx 3D ............................................................................................
	Public Sub ShowDirectX3DForm()
		oFormDirekt3D = New DIRECTX3DFORM
		Beep()
		oFormDirekt3D.Show()
        IsWeiter = False
	End Sub
	Public Sub CloseDirectX3DForm()
        IsWeiter = True
		Beep()
		oFormDirekt3D.Close()
	End Sub
	Public Sub DeleteDirectX3DForm()
        IsWeiter = True
		oFormDirekt3D.Dispose()
		oFormDirekt3D = Nothing
	End Sub
	Public Function GetDirectX3DForm() As Form
		GetDirectX3DForm = oFormDirekt3D
	End Function
	' ... Levels ................................................................................................
	Private BauteilCog(256) As String
	Private BauteilCogXR(256) As Short
	Private BauteilCogYR(256) As Short
	Private BauteilCogZR(256) As Short
	Private BauteilBuffer(256) As Byte
	Private BauteilTextur(256) As Integer
	Private BauteilFlagA(256) As Boolean
	Private BauteilFlagB(256) As Boolean
	Private BauteilPositionX(256) As Single
	Private BauteilPositionY(256) As Single
	Private BauteilPositionZ(256) As Single
	Private BauteilPositionXR(256) As Short
	Private BauteilPositionYR(256) As Short
	Private BauteilPositionZR(256) As Short
	Private LichtRot As Byte
	Private LichtGrün As Byte
	Private LichtBlau As Byte
	Private MaximalTextur As Integer
	' .......................................................................................
	Private BauteilX1(1024) As Single
	Private BauteilY1(1024) As Single
	Private BauteilZ1(1024) As Single
	Private BauteilX2(1024) As Single
	Private BauteilY2(1024) As Single
	Private BauteilZ2(1024) As Single
	Private MaximalBox As Integer
	Private Const ColDicke As Double = 0.1
	' .......................................................................................
	Private Sub InitLevCollsionBox()
        Dim VisibledBox As Boolean
		Dim MyCount As Integer
		Dim MyType As Byte
		Dim PositionX As Single
		Dim PositionY As Single
		Dim PositionZ As Single
		Dim PositionXR As Short
		Dim PositionYR As Short
		Dim PositionZR As Short
		MaximalBox = 0
		For MyCount = 0 To 255
			PositionX = BauteilPositionX(MyCount)
			PositionY = BauteilPositionY(MyCount)
			PositionZ = BauteilPositionZ(MyCount)
			PositionXR = BauteilPositionXR(MyCount)
			PositionYR = BauteilPositionYR(MyCount)
			PositionZR = BauteilPositionZR(MyCount)
			MyType = BauteilBuffer(MyCount)
			VisibledBox = BauteilFlagA(MyCount)
			If VisibledBox Then
				Select Case MyType
					Case 0
						If PositionXR <> 0 Or PositionZR <> 0 Then
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						Else
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY + 1 - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						End If
					Case 1
						If PositionXR <> 0 Or PositionZR <> 0 Then
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						Else
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY + 0 - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 0 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						End If
					Case 2
						BauteilX1(MaximalBox) = PositionX - ColDicke
						BauteilY1(MaximalBox) = PositionY - ColDicke
						BauteilZ1(MaximalBox) = PositionZ - ColDicke
						BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
						BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
						BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
						MaximalBox = MaximalBox + 1
					Case 3
						If PositionXR <> 0 Or PositionYR <> 0 Then
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						Else
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ + 1 - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						End If
					Case 4
						If PositionXR <> 0 Or PositionYR <> 0 Or PositionZR <> 0 Then
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						Else
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + ColDicke
							MaximalBox = MaximalBox + 1
							BauteilX1(MaximalBox) = PositionX + 1 - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						End If
					Case 5
						If PositionXR <> 0 Or PositionYR <> 0 Or PositionZR <> 0 Then
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						Else
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + ColDicke
							MaximalBox = MaximalBox + 1
						End If
					Case 6
						If PositionXR <> 0 Or PositionYR <> 0 Or PositionZR <> 0 Then
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						Else
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ + 1 - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						End If
					Case 7
						If PositionXR <> 0 Or PositionYR <> 0 Or PositionZR <> 0 Then
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						Else
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ + 1 - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
							BauteilX1(MaximalBox) = PositionX + 1 - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						End If
					Case 8
					Case 9
					Case 10
						BauteilX1(MaximalBox) = PositionX - ColDicke
						BauteilY1(MaximalBox) = PositionY - ColDicke
						BauteilZ1(MaximalBox) = PositionZ - ColDicke
						BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
						BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
						BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
						MaximalBox = MaximalBox + 1
					Case 11
						BauteilX1(MaximalBox) = PositionX - ColDicke
						BauteilY1(MaximalBox) = PositionY - ColDicke
						BauteilZ1(MaximalBox) = PositionZ - ColDicke
						BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
						BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
						BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
						MaximalBox = MaximalBox + 1
					Case 12
						If PositionYR <> 0 Or PositionZR <> 0 Then
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						Else
							BauteilX1(MaximalBox) = PositionX + 1 - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						End If
					Case 13
						If PositionYR <> 0 Or PositionZR <> 0 Then
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						Else
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
							BauteilX1(MaximalBox) = PositionX + 1 - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						End If
					Case 14
						BauteilX1(MaximalBox) = PositionX - ColDicke
						BauteilY1(MaximalBox) = PositionY - ColDicke
						BauteilZ1(MaximalBox) = PositionZ - ColDicke
						BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
						BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
						BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
						MaximalBox = MaximalBox + 1
					Case 15
						BauteilX1(MaximalBox) = PositionX - ColDicke
						BauteilY1(MaximalBox) = PositionY - ColDicke
						BauteilZ1(MaximalBox) = PositionZ - ColDicke
						BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
						BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
						BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
						MaximalBox = MaximalBox + 1
					Case 16
						BauteilX1(MaximalBox) = PositionX - ColDicke
						BauteilY1(MaximalBox) = PositionY - ColDicke
						BauteilZ1(MaximalBox) = PositionZ - ColDicke
						BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
						BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
						BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
						MaximalBox = MaximalBox + 1
					Case 17
						BauteilX1(MaximalBox) = PositionX - ColDicke
						BauteilY1(MaximalBox) = PositionY - ColDicke
						BauteilZ1(MaximalBox) = PositionZ - ColDicke
						BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
						BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
						BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
						MaximalBox = MaximalBox + 1
					Case 18
						BauteilX1(MaximalBox) = PositionX - ColDicke
						BauteilY1(MaximalBox) = PositionY - ColDicke
						BauteilZ1(MaximalBox) = PositionZ - ColDicke
						BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
						BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
						BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
						MaximalBox = MaximalBox + 1
					Case 19
						BauteilX1(MaximalBox) = PositionX - ColDicke
						BauteilY1(MaximalBox) = PositionY - ColDicke
						BauteilZ1(MaximalBox) = PositionZ - ColDicke
						BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
						BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
						BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
						MaximalBox = MaximalBox + 1
					Case 20
						BauteilX1(MaximalBox) = PositionX - ColDicke
						BauteilY1(MaximalBox) = PositionY - ColDicke
						BauteilZ1(MaximalBox) = PositionZ - ColDicke
						BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
						BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
						BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
						MaximalBox = MaximalBox + 1
					Case 21
						BauteilX1(MaximalBox) = PositionX - ColDicke
						BauteilY1(MaximalBox) = PositionY - ColDicke
						BauteilZ1(MaximalBox) = PositionZ - ColDicke
						BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
						BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
						BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
						MaximalBox = MaximalBox + 1
					Case 22
						BauteilX1(MaximalBox) = PositionX - ColDicke
						BauteilY1(MaximalBox) = PositionY - ColDicke
						BauteilZ1(MaximalBox) = PositionZ - ColDicke
						BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
						BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
						BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
						MaximalBox = MaximalBox + 1
					Case 23
						BauteilX1(MaximalBox) = PositionX - ColDicke
						BauteilY1(MaximalBox) = PositionY - ColDicke
						BauteilZ1(MaximalBox) = PositionZ - ColDicke
						BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
						BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
						BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
						MaximalBox = MaximalBox + 1
					Case 24
						BauteilX1(MaximalBox) = PositionX - ColDicke
						BauteilY1(MaximalBox) = PositionY - ColDicke
						BauteilZ1(MaximalBox) = PositionZ - ColDicke
						BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
						BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
						BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
						MaximalBox = MaximalBox + 1
					Case 25
						If PositionYR <> 0 Or PositionZR <> 0 Then
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						Else
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						End If
					Case 26
						BauteilX1(MaximalBox) = PositionX - ColDicke
						BauteilY1(MaximalBox) = PositionY - ColDicke
						BauteilZ1(MaximalBox) = PositionZ - ColDicke
						BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
						BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
						BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
						MaximalBox = MaximalBox + 1
					Case 27
						BauteilX1(MaximalBox) = PositionX - ColDicke
						BauteilY1(MaximalBox) = PositionY - ColDicke
						BauteilZ1(MaximalBox) = PositionZ - ColDicke
						BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
						BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
						BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
						MaximalBox = MaximalBox + 1
					Case 28
						BauteilX1(MaximalBox) = PositionX - ColDicke
						BauteilY1(MaximalBox) = PositionY - ColDicke
						BauteilZ1(MaximalBox) = PositionZ - ColDicke
						BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
						BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
						BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
						MaximalBox = MaximalBox + 1
					Case 29
						BauteilX1(MaximalBox) = PositionX - ColDicke
						BauteilY1(MaximalBox) = PositionY - ColDicke
						BauteilZ1(MaximalBox) = PositionZ - ColDicke
						BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
						BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
						BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
						MaximalBox = MaximalBox + 1
					Case 30
						If PositionXR <> 0 Or PositionYR <> 0 Or PositionZR <> 0 Then
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						Else
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + ColDicke
							MaximalBox = MaximalBox + 1
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ + 1 - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
							BauteilX1(MaximalBox) = PositionX + 1 - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						End If
					Case 31
						If PositionXR <> 0 Or PositionYR <> 0 Then
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						Else
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + ColDicke
							MaximalBox = MaximalBox + 1
						End If
					Case 32
						If PositionXR <> 0 Or PositionYR <> 0 Then
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						Else
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + ColDicke
							MaximalBox = MaximalBox + 1
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ + 1 - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						End If
					Case 33
						BauteilX1(MaximalBox) = PositionX - ColDicke
						BauteilY1(MaximalBox) = PositionY - ColDicke
						BauteilZ1(MaximalBox) = PositionZ - ColDicke
						BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
						BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
						BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
						MaximalBox = MaximalBox + 1
					Case 34
						If PositionXR <> 0 Or PositionZR <> 0 Then
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						Else
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY + 0.5 - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						End If
					Case 35
						If PositionXR <> 0 Or PositionZR <> 0 Then
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						Else
							BauteilX1(MaximalBox) = PositionX - ColDicke
							BauteilY1(MaximalBox) = PositionY - ColDicke
							BauteilZ1(MaximalBox) = PositionZ - ColDicke
							BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
							BauteilY2(MaximalBox) = PositionY + 0.5 + ColDicke
							BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
							MaximalBox = MaximalBox + 1
						End If
					Case 36
						BauteilX1(MaximalBox) = PositionX - ColDicke
						BauteilY1(MaximalBox) = PositionY - ColDicke
						BauteilZ1(MaximalBox) = PositionZ - ColDicke
						BauteilX2(MaximalBox) = PositionX + 1 + ColDicke
						BauteilY2(MaximalBox) = PositionY + 1 + ColDicke
						BauteilZ2(MaximalBox) = PositionZ + 1 + ColDicke
						MaximalBox = MaximalBox + 1
				End Select
			End If
		Next
	End Sub
	Public Function LevColCheck(ByVal X As Single, ByVal Y As Single, ByVal Z As Single) As Boolean
		Dim MyCount As Integer
		LevColCheck = False
		For MyCount = 0 To MaximalBox - 1
			If Not (MaximalBox = 0) Then
				If X >= BauteilX1(MyCount) Then
					If Y >= BauteilY1(MyCount) Then
						If Z >= BauteilZ1(MyCount) Then
							If X <= BauteilX2(MyCount) Then
								If Y <= BauteilY2(MyCount) Then
									If Z <= BauteilZ2(MyCount) Then
										LevColCheck = True
									End If
								End If
							End If
						End If
					End If
				End If
			End If
		Next
	End Function
	' .......................................................................................
	Public Function GetLevOffset(ByVal X As Byte, ByVal Z As Byte, ByVal Y As Byte) As Object
		GetLevOffset = X + Z * 8 + Y * 64
	End Function
	' .......................................................................................
	Private Sub InitPosition()
		Dim MyZCount As Integer
		Dim MyYCount As Integer
		Dim MyXCount As Integer
		Dim MyCount As Integer = 0
		Dim MyXHelp As Single
		Dim MyYHelp As Single = 0
		Dim MyZHelp As Single
		For MyYCount = 1 To 4
			MyZHelp = 0
			For MyZCount = 1 To 8
				MyXHelp = 0
				For MyXCount = 1 To 8
					BauteilPositionX(MyCount) = MyXHelp
					BauteilPositionY(MyCount) = MyYHelp
					BauteilPositionZ(MyCount) = MyZHelp
					MyXHelp = MyXHelp + 1
					MyCount = MyCount + 1
				Next
				MyZHelp = MyZHelp + 1
			Next
			MyYHelp = MyYHelp + 1
		Next
	End Sub
	' .......................................................................................
	Public Sub ClrLev()
		Dim MyCount As Integer
		LichtRot = 0
		LichtGrün = 0
		LichtBlau = 0
		For MyCount = 0 To 256
			BauteilCog(MyCount) = ""
			BauteilCogXR(MyCount) = 0
			BauteilCogYR(MyCount) = 0
			BauteilCogZR(MyCount) = 0
			BauteilBuffer(MyCount) = 8
			BauteilTextur(MyCount) = 0
			BauteilFlagA(MyCount) = False
			BauteilFlagB(MyCount) = False
			BauteilPositionXR(MyCount) = 0
			BauteilPositionYR(MyCount) = 0
			BauteilPositionZR(MyCount) = 0
		Next
		MaximalBox = 0
	End Sub
	Public Sub DrawLev()
        Dim BlinkCogs As Boolean
		Dim MyCount As Integer
		Dim MyType As Integer = 0
		Dim MyText As Integer
		Dim PositionX As Single
		Dim PositionY As Single
		Dim PositionZ As Single
		Dim PositionXR As Integer
		Dim PositionYR As Integer
		Dim PositionZR As Integer
		For MyCount = 0 To 255
			PositionX = BauteilPositionX(MyCount)
			PositionY = BauteilPositionY(MyCount)
			PositionZ = BauteilPositionZ(MyCount)
			BlinkCogs = BauteilFlagB(MyCount)
			MyType = BauteilBuffer(MyCount)
			MyText = BauteilTextur(MyCount)
			PositionXR = BauteilPositionXR(MyCount)
			PositionYR = BauteilPositionYR(MyCount)
			PositionZR = BauteilPositionZR(MyCount)
            If Not BlinkCogs Then
				MYMK3D.SetzeMaterial(0)
            Else
                MYMK3D.SetzeMaterial(1)
            End If
			DrawObjecktTemp(MyType, PositionX, PositionY, PositionZ, PositionXR, PositionYR, PositionZR, MyText)
			MYMK3D.SetzeMaterial(0)
		Next
	End Sub
	Private Sub DrawObjecktTemp(ByVal N As Byte, ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal RX As Integer, ByVal RY As Integer, ByVal RZ As Integer, ByVal T As Integer)
		Select Case N
			Case 0
				MYMK3D.DrawBoden(X, Y, Z, RX, RY, RZ, T)
			Case 1
				MYMK3D.DrawDecke(X, Y, Z, RX, RY, RZ, T)
			Case 2
				MYMK3D.DrawDiagonal(X, Y, Z, RX, RY, RZ, T)
			Case 3
				MYMK3D.DrawHinten(X, Y, Z, RX, RY, RZ, T)
			Case 4
				MYMK3D.DrawEckHintenRechte(X, Y, Z, RX, RY, RZ, T)
			Case 5
				MYMK3D.DrawEckLinkeHinten(X, Y, Z, RX, RY, RZ, T)
			Case 6
				MYMK3D.DrawEckLinkeVorne(X, Y, Z, RX, RY, RZ, T)
			Case 7
				MYMK3D.DrawEckVorneRechte(X, Y, Z, RX, RY, RZ, T)
			Case 8
			Case 9
			Case 10
				MYMK3D.DrawKreuz(X, Y, Z, RX, RY, RZ, T)
			Case 11
				MYMK3D.DrawKugel(X, Y, Z, RX, RY, RZ, T)
			Case 12
				MYMK3D.DrawLinke(X, Y, Z, RX, RY, RZ, T)
			Case 13
				MYMK3D.DrawLinkeRechte(X, Y, Z, RX, RY, RZ, T)
			Case 14
				MYMK3D.DrawLOECK(X, Y, Z, RX, RY, RZ, T)
			Case 15
				MYMK3D.DrawLUECK(X, Y, Z, RX, RY, RZ, T)
			Case 16
				MYMK3D.DrawOtherROECK(X, Y, Z, RX, RY, RZ, T)
			Case 17
				MYMK3D.DrawOtherRUECK(X, Y, Z, RX, RY, RZ, T)
			Case 18
				MYMK3D.DrawOtherDiagonal(X, Y, Z, RX, RY, RZ, T)
			Case 19
				MYMK3D.DrawOtherLOECK(X, Y, Z, RX, RY, RZ, T)
			Case 20
				MYMK3D.DrawOtherLUECK(X, Y, Z, RX, RY, RZ, T)
			Case 21
				MYMK3D.DrawOtherROECK(X, Y, Z, RX, RY, RZ, T)
			Case 22
				MYMK3D.DrawOtherRUECK(X, Y, Z, RX, RY, RZ, T)
			Case 23
				MYMK3D.DrawOtherSchräge(X, Y, Z, RX, RY, RZ, T)
			Case 24
				MYMK3D.DrawOtherTriagonal(X, Y, Z, RX, RY, RZ, T)
			Case 25
				MYMK3D.DrawRechte(X, Y, Z, RX, RY, RZ, T)
			Case 26
				MYMK3D.DrawROECK(X, Y, Z, RX, RY, RZ, T)
			Case 27
				MYMK3D.DrawRUECK(X, Y, Z, RX, RY, RZ, T)
			Case 28
				MYMK3D.DrawSchräge(X, Y, Z, RX, RY, RZ, T)
			Case 29
				MYMK3D.DrawTriagonal(X, Y, Z, RX, RY, RZ, T)
			Case 30
				MYMK3D.DrawViereck(X, Y, Z, RX, RY, RZ, T)
			Case 31
				MYMK3D.DrawVorne(X, Y, Z, RX, RY, RZ, T)
			Case 32
				MYMK3D.DrawVorneHinten(X, Y, Z, RX, RY, RZ, T)
			Case 33
				MYMK3D.DrawWürfel(X, Y, Z, RX, RY, RZ, T)
			Case 34
				MYMK3D.DrawWürfelOben(X, Y, Z, RX, RY, RZ, T)
			Case 35
				MYMK3D.DrawWürfelUnten(X, Y, Z, RX, RY, RZ, T)
			Case 36
				MYMK3D.DrawZylinder(X, Y, Z, RX, RY, RZ, T)
		End Select
	End Sub
	Public Sub PutLev(ByVal LevOffset As Integer, ByVal BauteilN As Byte, ByVal BauteilT As Integer, ByVal BauteilX As Single, ByVal BauteilY As Single, ByVal BauteilZ As Single, ByVal BauteilRX As Short, ByVal BauteilRY As Short, ByVal BauteilRZ As Short, ByVal BauteilFA As Boolean, ByVal BauteilFB As Boolean, ByVal NewColAll As Boolean)
		BauteilBuffer(LevOffset) = BauteilN
        BauteilFlagA(LevOffset) = BauteilFA
		BauteilFlagB(LevOffset) = BauteilFB
		BauteilPositionXR(LevOffset) = BauteilRX
		BauteilPositionYR(LevOffset) = BauteilRY
		BauteilPositionZR(LevOffset) = BauteilRZ
		BauteilPositionX(LevOffset) = BauteilX
		BauteilPositionY(LevOffset) = BauteilY
		BauteilPositionZ(LevOffset) = BauteilZ
		BauteilTextur(LevOffset) = BauteilT
		If Not (NewColAll = False) Then
			MaximalBox = 0
			InitLevCollsionBox()
		End If
	End Sub
	Public Function GetLev(ByVal LevOffset As Integer) As Byte
		GetLev = BauteilBuffer(LevOffset)
	End Function
	Public Function GetLevX(ByVal LevOffset As Integer) As Single
		GetLevX = BauteilPositionX(LevOffset)
	End Function
	Public Function GetLevY(ByVal LevOffset As Integer) As Single
		GetLevY = BauteilPositionY(LevOffset)
	End Function
	Public Function GetLevZ(ByVal LevOffset As Integer) As Single
		GetLevZ = BauteilPositionZ(LevOffset)
	End Function
	Public Function GetLevRX(ByVal LevOffset As Integer) As Short
		GetLevRX = BauteilPositionXR(LevOffset)
	End Function
	Public Function GetLevRY(ByVal LevOffset As Integer) As Short
		GetLevRY = BauteilPositionYR(LevOffset)
	End Function
	Public Function GetLevRZ(ByVal LevOffset As Integer) As Short
		GetLevRZ = BauteilPositionZR(LevOffset)
	End Function
	Public Function GetLevT(ByVal LevOffset As Integer) As Integer
		GetLevT = BauteilTextur(LevOffset)
	End Function
    Public Function GetCog(ByVal LevOffset As Integer) As String
		GetCog = BauteilCog(LevOffset)
	End Function
	Public Function GetCogX(ByVal LevOffset As Integer) As Single
		GetCogX = BauteilPositionX(LevOffset)
	End Function
	Public Function GetCogY(ByVal LevOffset As Integer) As Single
		GetCogY = BauteilPositionY(LevOffset)
	End Function
	Public Function GetCogZ(ByVal LevOffset As Integer) As Single
		GetCogZ = BauteilPositionZ(LevOffset)
	End Function
	Public Function GetCogRX(ByVal LevOffset As Integer) As Short
		GetCogRX = BauteilCogXR(LevOffset)
	End Function
	Public Function GetCogRY(ByVal LevOffset As Integer) As Short
		GetCogRY = BauteilCogYR(LevOffset)
	End Function
	Public Function GetCogRZ(ByVal LevOffset As Integer) As Short
		GetCogRZ = BauteilCogZR(LevOffset)
	End Function
	Public Sub LeseTexturListe(ByVal DateiName As String)
		Dim DateiPath As String
		Dim DateiNamechen As String
		Dim TextBreite As Integer
		Dim TextHoehe As Integer
		Dim TextAlpha As Byte
		MaximalTextur = 0
		FileOpen(1, DateiName, OpenMode.Input)
		Do Until EOF(1)
			Input(1, DateiNamechen)
			Input(1, TextBreite)
			Input(1, TextHoehe)
			Input(1, TextAlpha)
			DateiPath = "bmp\" + DateiNamechen
			If TextAlpha = 0 Then
				MYMK3D.LeseTextur(MaximalTextur, DateiPath, TextBreite, TextHoehe, False)
			Else
				MYMK3D.LeseTextur(MaximalTextur, DateiPath, TextBreite, TextHoehe, True)
			End If
			MaximalTextur = MaximalTextur + 1
		Loop
		FileClose(1)
	End Sub
	Public Sub LöscheTexturListe()
		Dim MyCount As Integer
		For MyCount = 0 To MaximalTextur
			MYMK3D.LöscheTextur(MyCount)
		Next
		MaximalTextur = 0
	End Sub
	Public Sub MakeLicht(ByVal UserLicht As Boolean, ByVal Rot As Byte, ByVal Gruen As Byte, ByVal Blau As Byte)
		If UserLicht = False Then
			MYMK3D.SetzeAllgemeinesLicht(Color.FromArgb(LichtRot, LichtGrün, LichtBlau))
		Else
			MYMK3D.SetzeAllgemeinesLicht(Color.FromArgb(Rot, Gruen, Blau))
		End If
	End Sub
	Public Sub LeseLevel(ByVal DateiName As String)
		Dim MyCount As Integer
		On Error Resume Next
		ClrLev()
		InitPosition()
		FileOpen(1, DateiName, OpenMode.Input)
		Input(1, LichtRot)
		Input(1, LichtGrün)
        Input(1, LichtBlau)
		For MyCount = 0 To 256
			Input(1, BauteilCog(MyCount))
			Input(1, BauteilCogXR(MyCount))
			Input(1, BauteilCogYR(MyCount))
			Input(1, BauteilCogZR(MyCount))
			Input(1, BauteilBuffer(MyCount))
			Input(1, BauteilTextur(MyCount))
			Input(1, BauteilFlagA(MyCount))
			Input(1, BauteilFlagB(MyCount))
			Input(1, BauteilPositionX(MyCount))
			Input(1, BauteilPositionY(MyCount))
			Input(1, BauteilPositionZ(MyCount))
			Input(1, BauteilPositionXR(MyCount))
			Input(1, BauteilPositionYR(MyCount))
			Input(1, BauteilPositionZR(MyCount))
		Next
		FileClose(1)
		MakeLicht(False, 0, 0, 0)
		InitLevCollsionBox()
	End Sub
	' ..........................................................................................................
	' ... Level/Gegenstände ....................................................................................
	Private Enabled(256) As Boolean
	Private Visibled(256) As Boolean
	Private Idee(256) As String
	Public Sub SetzeCogEnabled(ByVal Nummer As Byte, ByVal Wert As Boolean)
		Enabled(Nummer) = Wert
	End Sub
	Public Sub SetzeCogVisibled(ByVal Nummer As Byte, ByVal Wert As Boolean)
		Visibled(Nummer) = Wert
	End Sub
	Public Sub SetzeCogIdee(ByVal Nummer As Byte, ByVal Wert As String)
		Idee(Nummer) = Wert
	End Sub
	Public Function LeseCogEnabled(ByVal Nummer As Byte) As Boolean
		LeseCogEnabled = Enabled(Nummer)
	End Function
	Public Function LeseCogVisibled(ByVal Nummer As Byte) As Boolean
		LeseCogVisibled = Visibled(Nummer)
	End Function
	Public Function LeseCogIdee(ByVal Nummer As Byte) As String
		LeseCogIdee = Idee(Nummer)
	End Function
	' ..........................................................................................................
	' ... Allgemein ............................................................................................
	Public Sub SetAppTitel(ByVal Titel As String)
		oFormOther.Text = Titel
	End Sub
	' ..........................................................................................................
	Private Sub Init()
		On Error Resume Next
		Dim MyFileLenFlag As Boolean
		Dim MyFileSummeFlag As Boolean
		Dim MyTempDefault As Boolean
		Dim MyTempFileLenReal As Boolean
		Dim MyTempSummeReal As Boolean
		Dim MyTempFileLen As Integer
		Dim MyTempFileSumme As Integer
		Dim MyDefaultFile As String = "UserDefault.bin"
		Dim MyDefaultSumme As Integer
		Dim MyDefaultLen As Integer
		Dim MyOrgDLLFile As String = "UserDefault.dll"
		FileOpen(1, MyDefaultFile, OpenMode.Binary)
		FileGet(1, MyDefaultSumme)
		FileGet(1, MyDefaultLen)
		FileClose(1)
		MyTempFileLen = GetMKFileLen(MyOrgDLLFile)
		If MyTempFileLen = MyDefaultLen Then
			MyFileLenFlag = True
		Else
			MyFileLenFlag = False
		End If
		MyTempFileSumme = GetMKFileSumme(MyOrgDLLFile)
		If MyTempFileSumme = MyDefaultSumme Then
			MyFileSummeFlag = True
		Else
			MyFileSummeFlag = False
		End If
		If MyDefaultSumme <> 0 Then
			MyTempDefault = True
		Else
			MyTempDefault = False
		End If
		If MyDefaultLen <> 0 Then
			MyTempFileLenReal = True
		Else
			MyTempFileLenReal = False
		End If
		If MyTempFileSumme <> 0 Then
			MyTempSummeReal = True
		Else
			MyTempSummeReal = False
		End If
		If MyFileLenFlag Then
			If MyFileSummeFlag Then
				If MyTempDefault Then
					If MyTempFileLenReal Then
						If MyTempSummeReal Then
							MYFASTVGAANIMATION = New FastVGAAnimation
							MYFASTVGASOUND = New SIMPLESOUND
							MYMK2DANIM = New MKANIM
							MYMK2DDRAW = New MKDRAW
							MYMK2DMUSIK = New MKMUSIK
							MYMK2DSOUND = New MKSOUND
							MYMK3D = New cMKMULTI
							MYMK3DMESH = New cMKSIMPLEMESH
							MYMKKEYCONFIG = New cMKKEYCONFIG
							InitPositionIcon()
							InitPositionMap()
							InitPosition()
							ClrLev()
						End If
					End If
				End If
			End If
		End If
	End Sub
	Private Function GetMKFileLen(ByVal MKPath As String) As Integer
		On Error Resume Next
		Return FileLen(MKPath)
	End Function
	Private Function GetMKFileSumme(ByVal MKPath As String) As Integer
		On Error Resume Next
		Dim MyDhecks As Integer = 0
		Dim MyChecks As Integer
		Dim MySummenLen As Integer = 0
		Dim MyCounter As Integer
		Dim MyChachle As Byte
		MyChecks = GetMKFileLen(MKPath)
		FileOpen(1, MKPath, OpenMode.Binary)
		For MyCounter = 0 To MyChecks - 1
			FileGet(1, MyChachle)
			MySummenLen = MySummenLen + MyChachle
		Next
		FileClose(1)
		MyDhecks = MySummenLen
		Return MyDhecks
	End Function
	Public Enum FRAMES
		Frames18 = 6
		Frames25 = 4
		Frame25ProSekunde = 40
		Frame50ProSekunde = 20
	End Enum
	' ***************************************************************************************************************************************************************************************
	' ***************************************************************************************************************************************************************************************
	' ***************************************************************************************************************************************************************************************
	' ***************************************************************************************************************************************************************************************
	Public Sub New()
		MyBase.New()
		Information()
		Init()
	End Sub
End Class
