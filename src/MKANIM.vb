Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class MKANIM	
	'##############################################################################################
	' Bilder-Animation 
	' vom 30.4.2000
	'- Animationsdurchläufe von 1 bis 16 Bilder
	'- Bildwechselgeschwindigkeit von 1 bis 255
	'- Objectbewegung
	'###############################################################################################
	
	Private BILD1 As Byte
	Private BILD2 As Byte
	Private BILD3 As Byte
	Private BILD4 As Byte
	Private BILD5 As Byte
	Private BILD6 As Byte
	Private BILD7 As Byte
	Private BILD8 As Byte
	Private BILD9 As Byte
	Private BILD10 As Byte
	Private BILD11 As Byte
	Private BILD12 As Byte
	Private BILD13 As Byte
	Private BILD14 As Byte
	Private BILD15 As Byte
	Private BILD16 As Byte
	Private DasJetztigeBild As Byte
	Private DasMaxiBild As Byte
	Private DieJetzigeZeit As Byte
	Private DieMaxiZeit As Byte
	Private IstBildZähler As Byte
	Private Identifizierer As String
	''' <summary>
	''' Declared with upper bound 16, so each array has 17 slots, banks 0 to 16.
	''' </summary>
	Private Breite(16) As Integer
	Private Höhe(16) As Integer
	Private ObjectType As Boolean
	Private InSchleife As Boolean
    Private ExestiertDasObject As Boolean
	Private AnimationEnde As Boolean
    Private XHohlPosition(16) As Integer ' 32767
	Private YHohlPosition(16) As Integer ' 32767
	Private XSpeed As Byte ' 255
	Private YSpeed As Byte ' 255
	Private XPot As Integer ' 32767
	Private YPot As Integer ' 32767
	Private Richtung As Byte ' 255
	
	
	''' <summary>
	''' Banks 0 to 16 are valid; a higher index throws IndexOutOfRangeException.
	''' </summary>
	Public Sub SetzeAnimationsObject(ByVal InDieBank As Byte, ByVal VonDerXPosition As Integer, ByVal VonDerYPosition As Integer, ByVal InDerBreite As Integer, ByVal InDerHöhe As Integer) ' ok
		'##############################################################################################
		' jedes Bild wird in ein Array abgelegt
		' Beim Einlesen des Bildes muss die X Position, Y Position
		' die Breite und Höhe angegeben werden
		'###############################################################################################
		XHohlPosition(InDieBank) = VonDerXPosition
		YHohlPosition(InDieBank) = VonDerYPosition
		Breite(InDieBank) = InDerBreite
		Höhe(InDieBank) = InDerHöhe
	End Sub
	
	Public Sub SetzeAnimaton(ByVal B0 As Byte, ByVal B1 As Byte, ByVal B2 As Byte, ByVal B3 As Byte, ByVal B4 As Byte, ByVal B5 As Byte, ByVal B6 As Byte, ByVal B7 As Byte, ByVal B8 As Byte, ByVal B9 As Byte, ByVal BA As Byte, ByVal BB As Byte, ByVal BC As Byte, ByVal BD As Byte, ByVal BE As Byte, ByVal BF As Byte, ByVal ZeitWert As Byte, ByVal AnzahlDerBilder As Byte, ByVal Schleife As Boolean) ' ok
		'##############################################################################################
		'Hier werden die Bilder bis zu 16 gezählt
		'Schleife true oder false
		'max. Zeit im 100stel.
		'Aktualisisert die Variablen
		' 0 soll als Übergang gehandhabt werden
		' 17 erweitern für Oberschleife
		'###############################################################################################
		BILD1 = B0 ' RichtigAufrufen
		BILD2 = B1
		BILD3 = B2
		BILD4 = B3
		BILD5 = B4
		BILD6 = B5
		BILD7 = B6
		BILD8 = B7
		BILD9 = B8
		BILD10 = B9
		BILD11 = BA
		BILD12 = BB
		BILD13 = BC
		BILD14 = BD
		BILD15 = BE
		BILD16 = BF
		
		InSchleife = Schleife
		DieMaxiZeit = ZeitWert
		DasMaxiBild = AnzahlDerBilder
		' Resetting the counter and the end flag restarts the run, so calling this again replays a
		' once-only animation.
		IstBildZähler = 0
		AnimationEnde = False
        ' The first frame is shown at once; with the timer full, the first change comes after
        ' ZeitWert + 1 calls.
        DasJetztigeBild = B0
		DieJetzigeZeit = DieMaxiZeit
	End Sub
	
	
	Public Sub SetzeObject(ByVal Info As String, ByVal StartPositionX As Integer, ByVal StartPositionY As Integer, ByVal XGeschwindigkeit As Byte, ByVal YGeschwindigkeit As Byte, ByVal InDieRichtung As Byte) ' ok
		'#####################################################################################
		'Diverse Werte in Variablen schreiben
		'####################################################################################
		XPot = StartPositionX
		YPot = StartPositionY
		XSpeed = XGeschwindigkeit
		YSpeed = YGeschwindigkeit
		Richtung = InDieRichtung
		Identifizierer = Info
        ExestiertDasObject = True
	End Sub
	
	Public Function ErmittleXPosition() As Integer ' ok
		'##########################################################################
		' Wert uebergabe
		'################################################################################
		ErmittleXPosition = XPot
	End Function
	
	Public Function ErmittleYPosition() As Integer ' ok
		'##########################################################################
		' Wert uebergabe
		'################################################################################
		ErmittleYPosition = YPot
	End Function
	
	''' <summary>
	''' A frame change comes every DieMaxiZeit + 1 calls: with ZeitWert 3 the calls return False,
	''' False, False, True. With 0 every call returns True. The decrement only runs on a nonzero
	''' value, so the Byte cannot wrap below 0.
	''' </summary>
	Private Function ZeitZählen() As Boolean ' ok
		'###############################################################################################
		'zählt die Zeit
		'wenn true, dann ist die Zeit voll und der Bildwechsel kann stattfinden
		'###############################################################################################
		If DieJetzigeZeit = 0 Then
			ZeitZählen = True
			DieJetzigeZeit = DieMaxiZeit
		Else
			ZeitZählen = False
			DieJetzigeZeit = DieJetzigeZeit - 1
		End If
	End Function
	
	''' <summary>
	''' In loop mode the counter runs from 0 up to DasMaxiBild, so AnzahlDerBilder is the highest
	''' frame index, not the count: 3 shows BILD1 to BILD4. AnimationEnde is true only from the wrap
	''' back to 0 until the next advance.
	''' </summary>
	Private Sub BildZähler() ' ok
		'###############################################################################################
		'Die Bilder werden gezählt
		'Wenn das Bild grösser ist als die Bilder danne Schleife => Bild=0 und Animationsende=True
		'Animationsende bedeutet, dass die Animation abgeschlossen ist.
		'###############################################################################################
		If IstBildZähler < DasMaxiBild Then
			AnimationEnde = False
			IstBildZähler = IstBildZähler + 1
		Else
			AnimationEnde = True
			IstBildZähler = 0
		End If
	End Sub
	
	
	''' <summary>
	''' In once mode the counter stops at DasMaxiBild, so the last frame keeps repeating and
	''' AnimationEnde stays true until SetzeAnimaton is called again.
	''' </summary>
	Private Sub BildZählerEinmal() ' ok
		'###############################################################################################
		'Die Bilder werden gezählt
		'Wenn das Bild grösser ist als die Bilder danne Schleife => Bild=0 und Animationsende=True
		'Animationsende bedeutet, dass die Animation abgeschlossen ist.
		'###############################################################################################
		If IstBildZähler < DasMaxiBild Then
			AnimationEnde = False
			IstBildZähler = IstBildZähler + 1
		Else
			AnimationEnde = True
			IstBildZähler = DasMaxiBild
		End If
	End Sub
	
	
	''' <summary>
	''' The frame is picked before the counter advances, so a new frame is returned on the call
	''' after the time runs out. Counter values above 15 match no Case and leave the previous frame
	''' in place.
	''' </summary>
	Private Sub Animiere() ' ok
		'###############################################################################################
		' Bei jedem Durchlauf wird es geprüft 
		' welchen Bild
		'The do loop sucher to slow
		'###############################################################################################
		Select Case IstBildZähler
			Case 0 : DasJetztigeBild = BILD1
			Case 1 : DasJetztigeBild = BILD2
			Case 2 : DasJetztigeBild = BILD3
			Case 3 : DasJetztigeBild = BILD4
			Case 4 : DasJetztigeBild = BILD5
			Case 5 : DasJetztigeBild = BILD6
			Case 6 : DasJetztigeBild = BILD7
			Case 7 : DasJetztigeBild = BILD8
			Case 8 : DasJetztigeBild = BILD9
			Case 9 : DasJetztigeBild = BILD10
			Case 10 : DasJetztigeBild = BILD11
			Case 11 : DasJetztigeBild = BILD12
			Case 12 : DasJetztigeBild = BILD13
			Case 13 : DasJetztigeBild = BILD14
			Case 14 : DasJetztigeBild = BILD15
			Case 15 : DasJetztigeBild = BILD16
		End Select
		If ZeitZählen Then BildZähler()
	End Sub
	
	Private Sub AnimiereEinmal() ' ok
		'###############################################################################################
		' Bei jedem Durchlauf wird es geprüft
		' welchen Bild
		'The do loop sucher to slow =False =0 True=1 1 bpde,
		' Oder man kann es umschreiben mit einem Byte welcher immer 255 hat und wenn die Zeit um ist auf 1 gestzt wird,
		' und der man damit die Schleife sperren kann bis 255 erreicht wurde, danach fängt sie wieder an von 0.
		'###############################################################################################
		Select Case IstBildZähler
			Case 0 : DasJetztigeBild = BILD1
			Case 1 : DasJetztigeBild = BILD2
			Case 2 : DasJetztigeBild = BILD3
			Case 3 : DasJetztigeBild = BILD4
			Case 4 : DasJetztigeBild = BILD5
			Case 5 : DasJetztigeBild = BILD6
			Case 6 : DasJetztigeBild = BILD7
			Case 7 : DasJetztigeBild = BILD8
			Case 8 : DasJetztigeBild = BILD9
			Case 9 : DasJetztigeBild = BILD10
			Case 10 : DasJetztigeBild = BILD11
			Case 11 : DasJetztigeBild = BILD12
			Case 12 : DasJetztigeBild = BILD13
			Case 13 : DasJetztigeBild = BILD14
			Case 14 : DasJetztigeBild = BILD15
			Case 15 : DasJetztigeBild = BILD16
		End Select
		If ZeitZählen Then BildZählerEinmal()
	End Sub
	
    ''' <summary>
    ''' Loop or once is decided by the Schleife value given to SetzeAnimaton.
    ''' </summary>
    Public Function AnimiereObject(ByVal Modus As Boolean) As Byte
        ' ok
		'###############################################################################################
		'je nach Modus false oder true
		'animiert die Bilder in der Schleife oder nur einmal
		'###############################################################################################
		If InSchleife Then
			Animiere()
		Else
			AnimiereEinmal()
		End If
		AnimiereObject = DasJetztigeBild
	End Function
	
	
	''' <summary>
	''' Direction codes follow the numeric keypad: 8 up, 2 down, 4 left, 6 right, and 7, 9 and 1
	''' diagonal. Y grows downward. Codes with no Case leave the position unchanged.
	''' </summary>
	Public Sub MoveObject() ' ok
		'###############################################################################################
        ' überprüft die Richtung und geht dann in die Richtung und die Geschwindigkeit
		'###############################################################################################
		Select Case Richtung
			Case 4 : XPot = XPot - XSpeed ' nach Links
			Case 6 : XPot = XPot + XSpeed ' nach Rechts
			Case 8 : YPot = YPot - YSpeed ' nach Oben
			Case 2 : YPot = YPot + YSpeed ' nach Unten
			Case 7 : XPot = XPot - XSpeed : YPot = YPot - YSpeed 'nach Diagnal links oben
			Case 9 : XPot = XPot + XSpeed : YPot = YPot - YSpeed ' nach Diagnal rechts oben
			Case 1 : XPot = XPot - XSpeed : YPot = YPot + YSpeed ' nach Diagnal links unten
			Case Else
		End Select
	End Sub
	
	Public Function ErmittleAnimationEnde() As Boolean ' ok
		'###############################################################################################
		'ist es auf true, dann sind alle Bilder im Loop dursprungen worden
		'###############################################################################################
		ErmittleAnimationEnde = AnimationEnde
	End Function
	
	Public Function BreiteErmitteln(ByVal VonDerBank As Byte) As Integer ' ok
		'###############################################################################################
		'Breite beim Einladen zu lesen
		'###############################################################################################
		BreiteErmitteln = Breite(VonDerBank)
	End Function
	
	Public Function HöheErmitteln(ByVal VonDerBank As Byte) As Integer ' ok
		'###############################################################################################
		'Höhe beim Einlesen angeben
		'###############################################################################################
		HöheErmitteln = Höhe(VonDerBank)
	End Function
	
	''' <summary>
	''' A hit needs the centre of the first box to lie strictly inside the second. X1 10 and Breite1
	''' 20 give a centre of 20, which hits for X2 0 and Breite2 30 but not for X2 20. The halves are
	''' Double under Option Strict Off, so odd sizes give .5 centres.
	''' </summary>
	Public Function ObjectCollisionErmitteln(ByVal X1Position As Integer, ByVal Y1Position As Integer, ByVal Breite1 As Integer, ByVal Höhe1 As Integer, ByVal X2Position As Integer, ByVal Y2Position As Integer, ByVal Breite2 As Integer, ByVal Höhe2 As Integer) As Boolean ' ok
		'###############################################################################################
		'Prüft ob was zusammen stösst
		'###############################################################################################
		ObjectCollisionErmitteln = False
        If ExestiertDasObject Then
            If X1Position + Breite1 / 2 > X2Position And Y1Position + Höhe1 / 2 > Y2Position Then
                If X1Position + Breite1 / 2 < (X2Position + Breite2) And Y1Position + Höhe1 / 2 < (Y2Position + Höhe2) Then
                    ' A hit is reported only once; later calls return False until SetzeObject sets
                    ' the flag again.
                    ExestiertDasObject = False
                    ObjectCollisionErmitteln = True
                End If
            End If
        End If
	End Function
	
    Public Function ErmittleExestierenEnde() As Boolean ' ok
        '###############################################################################################
        'Gibt zurück das Objekt noch exestiert 
        '###############################################################################################
        ErmittleExestierenEnde = ExestiertDasObject
    End Function

	
	Public Function XHolPositionErmitteln(ByVal VonDerBank As Byte) As Integer ' ok
		'###############################################################################################
		'X Position holen
		'###############################################################################################
		XHolPositionErmitteln = XHohlPosition(VonDerBank)
	End Function
	
	Public Function YHolPositionErmitteln(ByVal VonDerBank As Byte) As Integer ' ok
		'###############################################################################################
		'Y Position holen
		'###############################################################################################
		YHolPositionErmitteln = YHohlPosition(VonDerBank)
	End Function
	
	Public Function ErmittleGeschwindigkeitX() As Byte ' ok
		'###############################################################################################
		'Geschwindigkeit in X Wert
		'###############################################################################################
		ErmittleGeschwindigkeitX = XSpeed
	End Function
	
	Public Function ErmittleGeschwindigkeitY() As Byte ' ok
		'###############################################################################################
		'Geschwindigkeit in Y Wert
		'###############################################################################################
		ErmittleGeschwindigkeitY = YSpeed
	End Function
	
	Public Function ErmittleRichtung() As Byte ' ok
		'###############################################################################################
		' die Richtung holen
		'###############################################################################################
		ErmittleRichtung = Richtung
	End Function
	
	Public Function ErmittleInfo() As String ' ok
		'###############################################################################################
		'ErmittleInfo wird übergeben
		'###############################################################################################
		ErmittleInfo = Identifizierer
	End Function
	
	Public Sub SetzeRichtung(ByVal NeueRichtung As Byte) ' ok
		'###############################################################################################
		'neue Richtung überschreiben
		'###############################################################################################
		Richtung = NeueRichtung
	End Sub
	
	Public Sub SetzeGeschwindigkeit(ByVal XGeschwindigkeit As Byte, ByVal YGeschwindigkeit As Byte) ' ok
		'###############################################################################################
		'neue Geschwindigkeitwerte überschreiben
		'###############################################################################################
		XSpeed = XGeschwindigkeit
		YSpeed = YGeschwindigkeit
	End Sub
	
	''' <summary>
	''' Rnd returns a value from 0 up to but not including 1, so for a positive Zufall the result
	''' lies in 1 to Zufall: Zufall 6 gives 1 to 6. Zufall 0 always gives 1.
	''' </summary>
	Public Function Random(ByVal Zufall As Integer) As Integer ' ok
		'###############################################################################################
		'MKRandom
		' By VB Aktuell CD
		'###############################################################################################
		Random = Int((Zufall * Rnd()) + 1)
	End Function
	
	Public Sub Information() ' ok
		'###############################################################################################
		'Information
		'###############################################################################################
        Dim X As New INFOFORM
        X.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        X.Dispose()
        X = Nothing
	End Sub
	
	
	''' <summary>
	''' Warns when the stored length or sum differs from the file, when either stored value is 0, or
	''' when the computed sum is 0. Under On Error Resume Next a missing check file leaves both
	''' stored values at 0, which also warns.
	''' </summary>
	Private Sub Init()
		' Variablen
		Dim FileSize As Boolean
		Dim FileSumme As Boolean
		Dim FileSuAgain As Boolean
		Dim FileSiAgain As Boolean
		Dim MKSharesOk As Boolean
		Dim MKFile As String
		Dim MKFile2 As String
		Dim MKFileLen As Integer
		Dim MKFileSumme As Integer
		Dim MKFileLenCheck As Integer
		Dim MKFileSummeCheck As Integer
		
		On Error Resume Next
		
		
		MKFile = "cMKANIM.bin" 'Dat-File lesen
		MKFile2 = "cMKANIM.dll" ' um auf die Dll zugreifen zu können
		
		' Relative names resolve against the current directory, not the folder of the assembly.
		FileOpen(1, MKFile, OpenMode.Binary, OpenAccess.Read) ' CheckDatei öffnen
		' The check file holds two Integers, sum first and length second; whatever writes it must
		' use the same order.
		FileGet(1, MKFileSummeCheck) ' Es wir die Dateisumme geholt
		FileGet(1, MKFileLenCheck) ' Es wir die DateiGrösse geholt
		' File number 1 must be closed here because GetMKFileSumme opens number 1 again.
		FileClose(1) ' Datei schliessen
		
		MKFileLen = GetMKFileLen(MKFile2) 'DateiGrösse in Variable
		
		If MKFileLen = MKFileLenCheck Then ' wenn Variable gleich Check DateiGrösse
			FileSize = True
		Else
			FileSize = False
		End If
		MKFileSumme = GetMKFileSumme(MKFile2) 'DateiSumme in Variable
		If MKFileSumme = MKFileSummeCheck Then 'wenn Variable gleich Check DateiSumme
			FileSumme = True
		Else
			FileSumme = False
		End If
		
		
		If MKFileSummeCheck = 0 Then 'Wenn die Check DateiSumme gleich 0 ist
			FileSuAgain = True
		Else
			FileSuAgain = False
		End If
		
		If MKFileLenCheck = 0 Then 'Wenn die Check DateiGrösse gleich 0 ist
			FileSiAgain = True
		Else
			FileSiAgain = False
		End If
		
		If MKFileSumme = 0 Then ' Wenn die DateiSumme gleich 0 ist
			MKSharesOk = True
		Else
			MKSharesOk = False
		End If
		
		If FileSize = False Or FileSumme = False Or FileSuAgain = True Or FileSiAgain = True Or MKSharesOk = True Then
			MsgBox("Datei wurde verändert, vieleicht ist es ein Virus !!!", MsgBoxStyle.Exclamation)
		End If
		
	End Sub
	
	
	Private Function GetMKFileLen(ByVal MKPath As String) As Integer
		'#######################################################################################################################################################
		' Datei grösse
		'#######################################################################################################################################################
		On Error Resume Next
		' On error, such as a missing file, the function returns its default 0.
		GetMKFileLen = FileLen(MKPath)
	End Function
	
	''' <summary>
	''' Adds every byte as an unsigned value: bytes 1, 2 and 255 give 258. A missing file gives
	''' length 0, so the loop does not run and the result is 0.
	''' </summary>
	Private Function GetMKFileSumme(ByVal MKPath As String) As Integer
		On Error Resume Next
		
		Dim MKSumme As Integer
		Dim MKInhalt As Byte
		Dim MKErfolgOk As Integer
		Dim MKScanZahl As Integer
		
		' Variablen werden vorbereitet
		MKSumme = 0
		MKScanZahl = 0
		' Dateiengrösse
		MKErfolgOk = GetMKFileLen(MKPath)
		
		Dim SumoI As Integer
		FileOpen(1, MKPath, OpenMode.Binary, OpenAccess.Read) ' STANDART FileOpen
		For SumoI = 0 To MKErfolgOk - 1 'Durch die Dateiengrösse gehen
			FileGet(1, MKInhalt) ' Immer 1 Byte von der Datei holen
			MKScanZahl = MKScanZahl + MKInhalt ' PfadInhalt Immer Addieren
		Next SumoI
		FileClose(1) ' Datei schliessen
		
		MKSumme = MKScanZahl ' Die ermittelte Summe
		GetMKFileSumme = MKSumme ' Die ermittelte Summe hier übergeben
		
	End Function
	
	Public Sub New()
		MyBase.New()
		
		' Seeds Rnd from the system timer; every new instance reseeds the generator shared by the
		' whole program.
		Randomize()
	End Sub
End Class
