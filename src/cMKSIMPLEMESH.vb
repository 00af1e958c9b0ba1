Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
''' <summary>
''' Holds one mesh whose subsets all share one texture. LeseMesh must run before MaleMesh, and
''' LöscheMesh releases the mesh and the texture.
''' </summary>
Public Class cMKSIMPLEMESH

    '
    '   Meshobjekt mit einem Texture
    '
    Private ObjectMesh As Mesh
    Private ObjectExtendedMaterial() As ExtendedMaterial
    Private ObjectMaterial() As Material
    Private MeshTexture As Texture
    Private tMatrix As Matrix
    Private TexturMaterial As Material

    Public Sub LeseMesh(ByVal DateiName As String, ByVal TexturName As String, ByVal TheAbientLight As Color, ByVal TheDevice As Device)
        ' A mesh or texture that cannot be read raises its error to the caller.
        Dim i As Integer

        '
        '   Meshobjekt mit einer Textur
        '
        ObjectMesh = Mesh.FromFile(DateiName, MeshFlags.Managed, TheDevice, ObjectExtendedMaterial)
        ReDim ObjectMaterial(ObjectExtendedMaterial.Length - 1)
        For i = 0 To (ObjectExtendedMaterial.Length - 1)
            ObjectMaterial(i) = ObjectExtendedMaterial(i).Material3D
            ' Material is a structure, so this changes only the copy in ObjectMaterial. Every
            ' subset then takes the caller's ambient colour.
            ObjectMaterial(i).Ambient = TheAbientLight
        Next i

        MeshTexture = TextureLoader.FromFile(TheDevice, TexturName)
        ' TexturMaterial is not used for the subsets. It is left on the device after drawing.
        TexturMaterial = New Material
        TexturMaterial.Ambient = Color.DarkGray
        TexturMaterial.Emissive = Color.Black
        TexturMaterial.Diffuse = Color.Gray
        TexturMaterial.Specular = Color.LightGray
        TexturMaterial.SpecularSharpness = 1.0F

    End Sub

    Public Sub LöscheMesh()
        On Error Resume Next
        TexturMaterial = Nothing
        MeshTexture.Dispose()
        MeshTexture = Nothing
        ObjectMaterial = Nothing
        ObjectExtendedMaterial = Nothing
        ObjectMesh.Dispose()
        ObjectMesh = Nothing
    End Sub

    Public Sub MaleMesh(ByVal Position As Vector3, ByVal Scale As Vector3, _
                        ByVal RotateX As Integer, ByVal RotateY As Integer, _
                        ByVal RotateZ As Integer, ByVal TheDevice As Device)
        On Error Resume Next
        Dim Temp As Matrix
        Dim Material As Material
        Dim l As Integer


        ' The world matrix is saved and then restored, so objects drawn after this one keep their
        ' own placement.
        Temp = TheDevice.Transform.World
        Call MeshTransformation(Position, Scale, RotateX, RotateY, RotateZ, TheDevice)

        ' Texture stage 0 keeps this texture after MaleMesh returns.
        TheDevice.SetTexture(0, MeshTexture)

        For l = 0 To (ObjectMaterial.Length - 1)
            Material = ObjectMaterial(l)
            TheDevice.Material = Material
            ObjectMesh.DrawSubset(l)
        Next l

        TheDevice.Material = TexturMaterial
        TheDevice.Transform.World = Temp
        Temp = Nothing

    End Sub

    ''' <summary>
    ''' Each step is multiplied in on the left, which builds S*Rz*Ry*Rx*T. With DirectX row vectors,
    ''' a vertex is scaled along the figure's own axes, turned about Z, then Y, then X, then moved.
    ''' Example: with RotateZ 90 and Scale (2,1,1), the point (1,0,0) becomes (0,2,0).
    ''' </summary>
    Private Sub MeshTransformation(ByVal Position As Vector3, ByVal Scale As Vector3, _
                                   ByVal RotateX As Integer, ByVal RotateY As Integer, _
                                   ByVal RotateZ As Integer, ByVal TheDevice As Device)

        Dim TempMatrix As Matrix
        Dim TempWorldMatrix As Matrix
        '
        '   Translation der Funktionen
        '   --------------------------
        '
        '   Verschieben, Vergrößern / Verkleinern und Rotieren der Figur
        '   ( Winkel in Grad, umgerechnet mit Geometry.DegreeToRadian )
        '
        '                               Errechnen der Gesamt-Matrix-SUMME
        '
        '   Funktion "Matrix.Multiply ( Figur-Matrix, Gesamt-Re-Matrix )"
        '
        '                           Einstellen der Figur im Device
        '                           ------------------------------
        '
        '   ddevice.Transform.World = zugrunde-liegende-Gesamt-Matrix
        '
        TempMatrix = Matrix.Identity
        TempWorldMatrix = Matrix.Identity

        ' [ Grund Matrix * Position Matrix ]
        TempWorldMatrix.Translate(Position)
        TempMatrix = Matrix.Multiply(TempWorldMatrix, TempMatrix)

        ' [ Grund Matrix * Rotatier Matrix X-Achse ]
        TempWorldMatrix = Matrix.Identity
        ' Angles are whole degrees, so DegreeToRadian(90) gives about 1.5708.
        TempWorldMatrix.RotateX(Geometry.DegreeToRadian(RotateX))
        TempMatrix = Matrix.Multiply(TempWorldMatrix, TempMatrix)

        ' [ Grund Matrix * Rotatier Matrix Y-Achse ]
        TempWorldMatrix = Matrix.Identity
        TempWorldMatrix.RotateY(Geometry.DegreeToRadian(RotateY))
        TempMatrix = Matrix.Multiply(TempWorldMatrix, TempMatrix)

        ' [ Grund Matrix * Rotatier Matrix Z-Achse ]
        TempWorldMatrix = Matrix.Identity
        TempWorldMatrix.RotateZ(Geometry.DegreeToRadian(RotateZ))
        TempMatrix = Matrix.Multiply(TempWorldMatrix, TempMatrix)

        ' [ Grund Matrix * Scalier Matrix ]
        TempWorldMatrix = Matrix.Identity
        TempWorldMatrix.Scale(Scale)
        TempMatrix = Matrix.Multiply(TempWorldMatrix, TempMatrix)

        TheDevice.Transform.World = TempMatrix

    End Sub

    Public Sub New()
        MyBase.New()
    End Sub
End Class
