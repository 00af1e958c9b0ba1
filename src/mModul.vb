' Shared definitions for the Direct3D program: vertex layouts, small enums for alignment, frame
' timing and rotation axes, and global input and window state. ViewPortForm writes this state and
' other code reads it.
#Region " _____Includes_____ "

Imports System.Math
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports Microsoft.DirectX.DirectDraw
Imports Microsoft.DirectX.DirectSound

#End Region


Public Module mModul

#Region " _____Structs_____ "

  Public Structure D3DVERTEX
    Public X As Single
    Public Y As Single
    Public Z As Single
    Public Nx As Single
    Public Ny As Single
    Public Nz As Single
    Public Tu As Single
    Public Tv As Single
  End Structure

  ''' <summary>
  ''' Same as D3DVERTEX but with two texture coordinate pairs, matching the Texture2 flag in
  ''' mVertex.
  ''' </summary>
  Public Structure D3DVERTEXMULTI
    Public X As Single
    Public Y As Single
    Public Z As Single
    Public Nx As Single
    Public Ny As Single
    Public Nz As Single
    Public Tu0 As Single
    Public Tv0 As Single
    Public Tu1 As Single
    Public Tv1 As Single
  End Structure

  Public Structure D3DVECTOR ' Einfacher Punkt mit Koordinaten
    Public X As Single
    Public Y As Single
    Public Z As Single
  End Structure

#End Region


#Region " _____Constants_____ "
  Public Enum AUSSCHNIT
    Anfang = &H0
    ''' <summary>
    ''' Anfang, Mitte and Ohne are all 0, so AnfangMitte is 0 and MitteEnde equals Ende (1).
    ''' </summary>
    Mitte = &H0
    Ende = &H1
    AnfangMitte = Anfang Or Mitte
    MitteEnde = Mitte Or Ende
    Ohne = &H0
  End Enum

  Public Enum AUSRICHTUNG
    PlusAusrichtung = 1
    KeineAusrichtung = 0
    MinusAusrichtung = -1
  End Enum

  Public Enum AUSRICHTUNGC
    Plus = 1
    Keine = 0
    Minus = -1
  End Enum
#End Region


#Region " _____Enums_____ "
  Public Enum FRAMES
    ''' <summary>
    ''' Each value equals 1000 divided by the rate in its name: 1000 / 25 = 40 and 1000 / 50 = 20.
    ''' </summary>
    Frame25ProSekunde = 40
    Frame50ProSekunde = 20
  End Enum

  Public Enum ROTATEMODE
    ROTATE_X = 0
    ROTATE_Y = 1
    ROTATE_Z = 2
    ''' <summary>
    ''' Short aliases with the same values as ROTATE_X, ROTATE_Y and ROTATE_Z.
    ''' </summary>
    X = ROTATE_X
    Y = ROTATE_Y
    Z = ROTATE_Z
  End Enum
#End Region

#Region"_____Arrays_____"
  ''' <summary>
  ''' Indices 0 to 255, one per key code; ViewPortForm sets an entry True on KeyDown and False on
  ''' KeyUp.
  ''' </summary>
  Public ScannCode(255) As Boolean

#End Region

#Region " _____Variablen_____ "

  'Consts
  Public Const LichtKegelAusenDefault As Integer = 160
  Public Const LichtKegelInnenDefault As Integer = 80
  Public Const COLDicke As Single = 0.1
  Public Const DISCol As Single = 0.5

  'Vars
  Public TestText As String
  Public mVertex As VertexFormats = VertexFormats.Position Or VertexFormats.Normal Or VertexFormats.Texture2
  Public IsWindowClosed As Boolean
  Public IsWeiter As Boolean
  Public KeyAsci As Char
  Public MausX, MausY As Integer
  Public MausB As Byte

#End Region


End Module
