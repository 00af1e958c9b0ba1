' Keeps a table of 256 sprite slots, numbered 0 to 255. Each slot holds a position, speed,
' direction, animation frame range, two delay counters, a four-point path and game flags. A caller
' picks a free slot with ObjektReservieren, claims it with SetzeIdee, then fills it with
' SetzeObjekt, SetzeAnimation and SetzePath. Each frame, the caller calls MoveObjekt or MovePath
' and then Animation, which steps the frame number and draws it through MYFASTVGA. Aktiviere must
' run before Animation or DeAktiviere, and ObjektFreigabe wipes a slot back to its defaults.
Option Explicit On 

Public Class FastVGAAnimation

    ''' <summary>
    ''' This is the highest slot index; arrays declared with it have 256 elements, so every Byte
    ''' slot number is in range.
    ''' </summary>
    Const ObjektMax As Byte = 255
    Private Structure ObjektType
        Public Visibled As Boolean
        Public Enabled As Boolean
        Public Pause As Byte
        Public PauseI As Byte
        Public AnimS As Byte
        Public AnimE As Byte
        Public AnimI As Byte
        Public AnimF As Boolean
        Public XSP As Integer
        Public YSP As Integer
        Public XB As Integer
        Public YB As Integer
        Public X As Integer
        Public Y As Integer
        Public R As Byte
        Public Exist As Boolean
        Public Explode As Boolean
        Public Schleife As Boolean
        Public Steuerrung As Boolean
        Public Shoot As Boolean
        Public Atack As Boolean
        Public Energie As Integer
        Public Power As Integer
        ''' <summary>
        ''' Both path arrays are Nothing in a fresh slot until Initialize gives them four entries, 0
        ''' to 3.
        ''' </summary>
        Public PathX() As Integer
        Public PathY() As Integer
        Public PathN As Byte
        Public Intervall As Byte
        Public OtherIntervall As Byte
        Public Idee As String
        Public Info As String
        Public Breite As Integer
        Public Höhe As Integer
        Public Sub Initialize()
            'Initialisiere Path()
            ReDim PathX(3)
            ReDim PathY(3)
        End Sub
    End Structure

    Private Objekt(ObjektMax) As ObjektType
    Public MYFASTVGA As cANIM

    Private ObjektBildX(ObjektMax) As Integer
    Private ObjektBildY(ObjektMax) As Integer
    Private ObjektBildBreite(ObjektMax) As Integer
    Private ObjektBildHöhe(ObjektMax) As Integer

    Public Sub Aktiviere(ByVal B As Integer, ByVal H As Integer) 
        ' Each call makes a new cANIM, which replaces the reference held so far.
        MYFASTVGA = New cANIM
        MYFASTVGA.Init(B, H)
    End Sub

    Public Sub DeAktiviere() 
        ' This throws if Aktiviere has not run, because MYFASTVGA is then Nothing.
        MYFASTVGA.DeInit()
        MYFASTVGA = Nothing
    End Sub

    Public Sub SetzeObjektBild(ByVal Kanal As Byte, ByVal X As Integer, ByVal Y As Integer, ByVal Breite As Integer, ByVal Höhe As Integer) 
        ObjektBildX(Kanal) = X
        ObjektBildY(Kanal) = Y
        ObjektBildBreite(Kanal) = Breite
        ObjektBildHöhe(Kanal) = Höhe
    End Sub

    Public Sub SetzeAnimation(ByVal Start As Byte, ByVal Ende As Byte, ByVal Pause As Byte, ByVal Schleife As Boolean, ByVal ObjektNummer As Byte) 
        Objekt(ObjektNummer).AnimS = Start
        Objekt(ObjektNummer).AnimE = Ende
        ' Playback restarts at Start with a full pause, so the Start frame is drawn Pause times
        ' before the first step, and every later frame Pause+1 times.
        Objekt(ObjektNummer).AnimI = Start
        Objekt(ObjektNummer).Pause = Pause 
        Objekt(ObjektNummer).PauseI = Pause
        Objekt(ObjektNummer).AnimF = False
        Objekt(ObjektNummer).Schleife = Schleife
    End Sub

    Public Sub SetzeObjekt(ByVal X As Integer, ByVal Y As Integer, ByVal SXP As Integer, ByVal SYP As Integer, ByVal Richtung As Byte, ByVal Breite As Integer, ByVal Höhe As Integer, ByVal ObjektNummer As Byte) 
        ' This turns the slot on and zeroes both delay counters. It leaves the animation, path and
        ' flags such as Exist or Idee untouched.
        Objekt(ObjektNummer).Enabled = True
        Objekt(ObjektNummer).Visibled = True
        Objekt(ObjektNummer).X = X
        Objekt(ObjektNummer).Y = Y
        Objekt(ObjektNummer).XSP = SXP
        Objekt(ObjektNummer).YSP = SYP
        Objekt(ObjektNummer).R = Richtung
        Objekt(ObjektNummer).Intervall = 0
        Objekt(ObjektNummer).OtherIntervall = 0
        Objekt(ObjektNummer).Breite = Breite
        Objekt(ObjektNummer).Höhe = Höhe
    End Sub

    Public Sub MoveObjekt(ByVal ObjektNummer As Byte) 
        If Objekt(ObjektNummer).Enabled = False Then Exit Sub
        ' Direction codes follow the numeric keypad: 8 up, 2 down, 4 left, 6 right, and 7, 9, 1
        ' and 3 for the diagonals. Y grows downward, and any other code, such as 0 or 5, leaves
        ' the position unchanged. For example, R=9 at 50,40 with speed 3,2 moves to 53,38.
        Select Case Objekt(ObjektNummer).R
            Case 8 'Up
                Objekt(ObjektNummer).Y -= Objekt(ObjektNummer).YSP
            Case 2 'Down
                Objekt(ObjektNummer).Y += Objekt(ObjektNummer).YSP
            Case 4 'Left
                Objekt(ObjektNummer).X -= Objekt(ObjektNummer).XSP
            Case 6 'Right
                Objekt(ObjektNummer).X += Objekt(ObjektNummer).XSP
            Case 7 'Left-Up
                Objekt(ObjektNummer).Y -= Objekt(ObjektNummer).YSP
                Objekt(ObjektNummer).X -= Objekt(ObjektNummer).XSP
            Case 9 'Right-Up
                Objekt(ObjektNummer).Y -= Objekt(ObjektNummer).YSP
                Objekt(ObjektNummer).X += Objekt(ObjektNummer).XSP
            Case 1 'Left-Down
                Objekt(ObjektNummer).Y += Objekt(ObjektNummer).YSP
                Objekt(ObjektNummer).X -= Objekt(ObjektNummer).XSP
            Case 3 'Right-Down
                Objekt(ObjektNummer).Y += Objekt(ObjektNummer).YSP
                Objekt(ObjektNummer).X += Objekt(ObjektNummer).XSP
        End Select
    End Sub

    ''' <summary>
    ''' One-shot playback counts PauseI down to 0, then steps one frame and reloads the pause. Once
    ''' AnimI reaches AnimE, it sets AnimF and every later call returns at once until SetzeAnimation
    ''' clears it. With Start 5, End 7 and Pause 2, the frames drawn are 5,5,6,6,6,7,7,7, and AnimF
    ''' is set on the ninth call.
    ''' </summary>
    Private Sub AnimationN(ByVal ObjektNummer As Byte)
        If Objekt(ObjektNummer).AnimF Then Exit Sub
        If Objekt(ObjektNummer).PauseI > 0 Then
            Objekt(ObjektNummer).PauseI -= 1
        Else
            If Objekt(ObjektNummer).AnimI < Objekt(ObjektNummer).AnimE Then
                Objekt(ObjektNummer).AnimI += 1
            Else
                Objekt(ObjektNummer).AnimF = True
                Objekt(ObjektNummer).AnimI = Objekt(ObjektNummer).AnimE
            End If

            Objekt(ObjektNummer).PauseI = Objekt(ObjektNummer).Pause
        End If
    End Sub

    Private Sub AnimationL(ByVal ObjektNummer As Byte) 
        ' AnimF is cleared on every call, so in looping mode LeseAnimation sees True only for the
        ' one call in which the End frame wraps back to AnimS.
        Objekt(ObjektNummer).AnimF = False
        If Objekt(ObjektNummer).PauseI > 0 Then
            Objekt(ObjektNummer).PauseI -= 1
        Else
            If Objekt(ObjektNummer).AnimI < Objekt(ObjektNummer).AnimE Then
                Objekt(ObjektNummer).AnimI += 1
            Else
                Objekt(ObjektNummer).AnimF = True
                Objekt(ObjektNummer).AnimI = Objekt(ObjektNummer).AnimS
            End If

            Objekt(ObjektNummer).PauseI = Objekt(ObjektNummer).Pause
        End If
    End Sub

    Public Sub Animation(ByVal ObjektNummer As Byte, ByVal DualPlayField As Boolean, ByVal Shadow As Boolean) 
        ' A disabled slot neither advances nor draws. A hidden but enabled slot keeps advancing,
        ' so it reappears at whatever frame it has reached.
        If Objekt(ObjektNummer).Enabled = False Then Exit Sub
        If Objekt(ObjektNummer).Schleife Then
            AnimationL(ObjektNummer)
        Else
            AnimationN(ObjektNummer)
        End If
        If Objekt(ObjektNummer).Visibled = False Then Exit Sub

        ' This draws the current frame number at the slot position, and DualPlayField and Shadow
        ' pass through unchanged.
        MYFASTVGA.KopiereSprite(Objekt(ObjektNummer).AnimI, Objekt(ObjektNummer).X, Objekt(ObjektNummer).Y, DualPlayField, Shadow)
    End Sub

    Public Sub SetzeSteuerrung(ByVal Wert As Boolean, ByVal ObjektNummer As Byte)
        Objekt(ObjektNummer).Steuerrung = Wert
    End Sub

    Public Sub SetzeVisibled(ByVal Wert As Boolean, ByVal ObjektNummer As Byte)
        Objekt(ObjektNummer).Visibled = Wert
    End Sub

    Public Sub SetzeEnabled(ByVal Wert As Boolean, ByVal ObjektNummer As Byte)
        Objekt(ObjektNummer).Enabled = Wert
    End Sub

    Public Function LeseSteuerrung(ByVal ObjektNummer As Byte) As Boolean
        Return Objekt(ObjektNummer).Steuerrung
    End Function

    Public Function LeseVisibled(ByVal ObjektNummer As Byte) As Boolean
        Return Objekt(ObjektNummer).Visibled
    End Function

    Public Function LeseEnabled(ByVal ObjektNummer As Byte) As Boolean
        Return Objekt(ObjektNummer).Enabled
    End Function

    Public Function LeseAnimation(ByVal ObjektNummer As Byte) As Boolean
        Return Objekt(ObjektNummer).AnimF
    End Function

    Public Sub SetzeRichtung(ByVal Wert As Byte, ByVal ObjektNummer As Byte)
        Objekt(ObjektNummer).R = Wert
    End Sub

    Public Function LeseRichtung(ByVal ObjektNummer As Byte) As Byte
        Return Objekt(ObjektNummer).R
    End Function

    Public Function LeseObjektX(ByVal ObjektNummer As Byte) As Integer
        Return Objekt(ObjektNummer).X
    End Function

    Public Function LeseObjektY(ByVal ObjektNummer As Byte) As Integer
        Return Objekt(ObjektNummer).Y
    End Function

    Public Sub SetzeObjektXY(ByVal X As Integer, ByVal Y As Integer, ByVal ObjektNummer As Byte)
        Objekt(ObjektNummer).X = X
        Objekt(ObjektNummer).Y = Y
    End Sub

    Public Sub SetzeObjektSpeedXY(ByVal X As Integer, ByVal Y As Integer, ByVal ObjektNummer As Byte)
        Objekt(ObjektNummer).XSP = X
        Objekt(ObjektNummer).YSP = Y
    End Sub

    Public Sub SetzeExist(ByVal Wert As Boolean, ByVal ObjektNummer As Byte)
        Objekt(ObjektNummer).Exist = Wert
    End Sub

    Public Function LeseExist(ByVal ObjektNummer As Byte) As Boolean
        Return Objekt(ObjektNummer).Exist
    End Function

    Public Sub SetzeAtack(ByVal Wert As Boolean, ByVal ObjektNummer As Byte)
        Objekt(ObjektNummer).Atack = Wert
    End Sub

    Public Function LeseAtack(ByVal ObjektNummer As Byte) As Boolean
        Return Objekt(ObjektNummer).Atack
    End Function

    Public Sub SetzeIdee(ByVal Wert As String, ByVal ObjektNummer As Byte)
        Objekt(ObjektNummer).Idee = Wert
    End Sub

    Public Function LeseIdee(ByVal ObjektNummer As Byte) As String
        Return Objekt(ObjektNummer).Idee
    End Function

    Public Sub SetzePath(ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByVal X3 As Integer, ByVal Y3 As Integer, ByVal X4 As Integer, ByVal Y4 As Integer, ByVal ObjektNummer As Byte)
        ' The path arrays are created on first use and reused afterwards, and every new path
        ' restarts at waypoint 0.
        If Objekt(ObjektNummer).PathX Is Nothing OrElse Objekt(ObjektNummer).PathY Is Nothing Then Objekt(ObjektNummer).Initialize()
        Objekt(ObjektNummer).PathX(0) = X1
        Objekt(ObjektNummer).PathY(0) = Y1
        Objekt(ObjektNummer).PathX(1) = X2
        Objekt(ObjektNummer).PathY(1) = Y2
        Objekt(ObjektNummer).PathX(2) = X3
        Objekt(ObjektNummer).PathY(2) = Y3
        Objekt(ObjektNummer).PathX(3) = X4
        Objekt(ObjektNummer).PathY(3) = Y4
        Objekt(ObjektNummer).PathN = 0
    End Sub

    Public Sub MovePath(ByVal ObjektNummer As Byte)
        If Objekt(ObjektNummer).Enabled = False Then Exit Sub
        ' This indexes the path arrays unchecked, so SetzePath must have run since the slot was
        ' last freed. Each axis steps by its speed toward the waypoint, does not move when already
        ' equal, and is not clipped, so it can overshoot.
        If Objekt(ObjektNummer).X < Objekt(ObjektNummer).PathX(Objekt(ObjektNummer).PathN) Then Objekt(ObjektNummer).X += Objekt(ObjektNummer).XSP Else If Objekt(ObjektNummer).X > Objekt(ObjektNummer).PathX(Objekt(ObjektNummer).PathN) Then Objekt(ObjektNummer).X -= Objekt(ObjektNummer).XSP
        If Objekt(ObjektNummer).Y < Objekt(ObjektNummer).PathY(Objekt(ObjektNummer).PathN) Then Objekt(ObjektNummer).Y += Objekt(ObjektNummer).YSP Else If Objekt(ObjektNummer).Y > Objekt(ObjektNummer).PathY(Objekt(ObjektNummer).PathN) Then Objekt(ObjektNummer).Y -= Objekt(ObjektNummer).YSP
        ' A waypoint counts as reached when both axes are within 3 of it after this call's step,
        ' and then PathN cycles 0,1,2,3,0. For example, X moving from 10 toward 20 at speed 3 goes
        ' 13,16,19 and arrives. From 0 toward 5 at speed 10, it alternates between 10 and 0 and
        ' never arrives.
        If (Objekt(ObjektNummer).X - 4 < Objekt(ObjektNummer).PathX(Objekt(ObjektNummer).PathN)) AndAlso (Objekt(ObjektNummer).X + 4 > Objekt(ObjektNummer).PathX(Objekt(ObjektNummer).PathN)) AndAlso (Objekt(ObjektNummer).Y - 4 < Objekt(ObjektNummer).PathY(Objekt(ObjektNummer).PathN)) AndAlso (Objekt(ObjektNummer).Y + 4 > Objekt(ObjektNummer).PathY(Objekt(ObjektNummer).PathN)) Then
            If Objekt(ObjektNummer).PathN < 3 Then
                Objekt(ObjektNummer).PathN += 1
            Else
                Objekt(ObjektNummer).PathN = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tests whether the first slot's centre point lies inside the second slot's rectangle, edges
    ''' included, and only when both slots are enabled. Visibility is not checked, and swapping the
    ''' arguments can change the answer. For example, X 10 with width 16 gives a centre of 18, which
    ''' is inside X 0 with width 18, because 18 &lt;= 18.
    ''' </summary>
    Public Function LeseObjektCollision(ByVal SelfObjektNummer As Byte, ByVal OtherObjektNummer As Byte) As Boolean
        Dim O1Breite As Integer
        Dim O1Höhe As Integer
        Dim O2Breite As Integer
        Dim O2Höhe As Integer
        Dim R As Boolean

        With Objekt(SelfObjektNummer)
            O1Breite = .Breite
            O1Höhe = .Höhe
        End With
        With Objekt(OtherObjektNummer)
            O2Breite = .Breite
            O2Höhe = .Höhe
        End With

        'Collision Rectangle
        R = False
        With Objekt(SelfObjektNummer)
            If (.Enabled AndAlso Objekt(OtherObjektNummer).Enabled) AndAlso (.X + O1Breite / 2 >= Objekt(OtherObjektNummer).X) AndAlso (.X + O1Breite / 2 <= Objekt(OtherObjektNummer).X + O2Breite) AndAlso (.Y + O1Höhe / 2 >= Objekt(OtherObjektNummer).Y) AndAlso (.Y + O1Höhe / 2 <= Objekt(OtherObjektNummer).Y + O2Höhe) Then
                R = True
            End If
        End With
        Return R
    End Function

    Public Function ObjekteMaximal() As Byte
        ' Returns the highest index, 255, not the slot count.
        Return ObjektMax
    End Function

    Public Sub ObjektFreigabe(ByVal ObjektNummer As Byte)
        ' A fresh structure resets every member, including the Nothing path arrays, so SetzePath
        ' must run again before MovePath.
        Dim t As New ObjektType
        Objekt(ObjektNummer) = t
    End Sub

    Public Function ObjektReservieren() As Byte
        ' The counter is a Short because a Byte counter would overflow when the loop steps past
        ' 255.
        Dim i As Short

        ObjektReservieren = 0
        ' Slot 0 is never searched, so a result of 0 means slots 1 to 255 all have an Idee. The
        ' slot is not claimed here, so the caller must set a non-empty Idee, or the next call
        ' returns the same slot.
        For i = 1 To ObjektMax
            If Objekt(i).Idee = "" Then
                ObjektReservieren = CByte(i)
                Exit For
            End If
        Next
    End Function

    Public Function IntervallTimer(ByVal Delay As Byte, ByVal ObjektNummer As Byte) As Boolean
        ' Returns True on every (Delay+1)th call and then restarts. For example, Delay 3 gives
        ' False, False, False, True, and Delay 0 gives True on every call.
        If Objekt(ObjektNummer).Intervall < Delay Then
            Objekt(ObjektNummer).Intervall += 1
            IntervallTimer = False
        Else
            Objekt(ObjektNummer).Intervall = 0
            IntervallTimer = True
        End If
    End Function

    Public Sub SetzeExplode(ByVal Wert As Boolean, ByVal ObjektNummer As Byte)
        Objekt(ObjektNummer).Explode = Wert
    End Sub

    Public Function LeseExplode(ByVal ObjektNummer As Byte) As Boolean
        Return Objekt(ObjektNummer).Explode
    End Function

    Public Sub SetzeShoot(ByVal Wert As Boolean, ByVal ObjektNummer As Byte)
        Objekt(ObjektNummer).Shoot = Wert
    End Sub

    Public Function LeseShoot(ByVal ObjektNummer As Byte) As Boolean
        Return Objekt(ObjektNummer).Shoot
    End Function

    Public Sub SetzeInfo(ByVal Wert As String, ByVal ObjektNummer As Byte)
        Objekt(ObjektNummer).Info = Wert
    End Sub

    Public Function LeseInfo(ByVal ObjektNummer As Byte) As String
        Return Objekt(ObjektNummer).Info
    End Function

    Public Sub SetzeEnergie(ByVal Wert As Integer, ByVal ObjektNummer As Byte)
        Objekt(ObjektNummer).Energie = Wert
    End Sub

    Public Function LeseEnergie(ByVal ObjektNummer As Byte) As Integer
        Return Objekt(ObjektNummer).Energie
    End Function

    Public Sub SetzePower(ByVal Wert As Integer, ByVal ObjektNummer As Byte)
        Objekt(ObjektNummer).Power = Wert
    End Sub

    Public Function LesePower(ByVal ObjektNummer As Byte) As Integer
        Return Objekt(ObjektNummer).Power
    End Function

    Public Function OtherIntervallTimer(ByVal Delay As Byte, ByVal ObjektNummer As Byte) As Boolean
        ' This uses the same scheme on a second counter, so each slot can run two independent
        ' delays.
        If Objekt(ObjektNummer).OtherIntervall < Delay Then
            Objekt(ObjektNummer).OtherIntervall += 1
            OtherIntervallTimer = False
        Else
            Objekt(ObjektNummer).OtherIntervall = 0
            OtherIntervallTimer = True
        End If
    End Function

    Public Sub BackupPosition(ByVal ObjektNummer As Byte)
        ' The saved values feed RestorePosition. In a fresh slot, XB and YB are 0, so restoring
        ' before any backup moves the object to 0,0.
        Objekt(ObjektNummer).XB = Objekt(ObjektNummer).X
        Objekt(ObjektNummer).YB = Objekt(ObjektNummer).Y
    End Sub

    Public Sub RestorePosition(ByVal ObjektNummer As Byte)
        Objekt(ObjektNummer).X = Objekt(ObjektNummer).XB
        Objekt(ObjektNummer).Y = Objekt(ObjektNummer).YB
    End Sub

End Class
