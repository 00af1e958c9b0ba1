' Stand-in for Managed DirectX 1.1, namespace Microsoft.DirectX: vector and matrix math, real,
' in DirectX's row-vector convention (a point is a row, translation lives in M41..M43).
Namespace Microsoft.DirectX

  Public Structure Vector2
    Public X As Single
    Public Y As Single
  End Structure

  Public Structure Vector3
    Public X As Single
    Public Y As Single
    Public Z As Single
    Public Sub New(ByVal valueX As Single, ByVal valueY As Single, ByVal valueZ As Single)
      X = valueX : Y = valueY : Z = valueZ
    End Sub
  End Structure

  Public Structure Matrix
    Public M11, M12, M13, M14 As Single
    Public M21, M22, M23, M24 As Single
    Public M31, M32, M33, M34 As Single
    Public M41, M42, M43, M44 As Single

    Public Shared ReadOnly Property Identity() As Matrix
      Get
        Dim M As New Matrix
        M.M11 = 1 : M.M22 = 1 : M.M33 = 1 : M.M44 = 1
        Return M
      End Get
    End Property

    Private Function Row(ByVal i As Integer) As Single()
      Select Case i
        Case 0 : Return New Single() {M11, M12, M13, M14}
        Case 1 : Return New Single() {M21, M22, M23, M24}
        Case 2 : Return New Single() {M31, M32, M33, M34}
        Case Else : Return New Single() {M41, M42, M43, M44}
      End Select
    End Function

    Private Shared Function FromRows(ByVal r()() As Single) As Matrix
      Dim M As New Matrix
      M.SetRows(r)
      Return M
    End Function

    Private Sub SetRows(ByVal r()() As Single)
      M11 = r(0)(0) : M12 = r(0)(1) : M13 = r(0)(2) : M14 = r(0)(3)
      M21 = r(1)(0) : M22 = r(1)(1) : M23 = r(1)(2) : M24 = r(1)(3)
      M31 = r(2)(0) : M32 = r(2)(1) : M33 = r(2)(2) : M34 = r(2)(3)
      M41 = r(3)(0) : M42 = r(3)(1) : M43 = r(3)(2) : M44 = r(3)(3)
    End Sub

    ''' <summary>left * right: with row vectors, left is applied first.</summary>
    Public Shared Function Multiply(ByVal left As Matrix, ByVal right As Matrix) As Matrix
      Dim r(3)() As Single
      For i As Integer = 0 To 3
        Dim a() As Single = left.Row(i)
        r(i) = New Single(3) {}
        For j As Integer = 0 To 3
          Dim s As Single = 0
          For k As Integer = 0 To 3
            s += a(k) * right.Row(k)(j)
          Next
          r(i)(j) = s
        Next
      Next
      Return FromRows(r)
    End Function

    Public Shared Function RotationX(ByVal angle As Single) As Matrix
      Dim M As Matrix = Identity
      M.M22 = CSng(Math.Cos(angle)) : M.M23 = CSng(Math.Sin(angle))
      M.M32 = -M.M23 : M.M33 = M.M22
      Return M
    End Function

    Public Shared Function RotationY(ByVal angle As Single) As Matrix
      Dim M As Matrix = Identity
      M.M11 = CSng(Math.Cos(angle)) : M.M13 = -CSng(Math.Sin(angle))
      M.M31 = -M.M13 : M.M33 = M.M11
      Return M
    End Function

    Public Shared Function RotationZ(ByVal angle As Single) As Matrix
      Dim M As Matrix = Identity
      M.M11 = CSng(Math.Cos(angle)) : M.M12 = CSng(Math.Sin(angle))
      M.M21 = -M.M12 : M.M22 = M.M11
      Return M
    End Function

    ''' <summary>Left-handed view matrix looking from eye at target.</summary>
    Public Shared Function LookAtLH(ByVal eye As Vector3, ByVal target As Vector3, ByVal up As Vector3) As Matrix
      Dim z As Vector3 = Normal(New Vector3(target.X - eye.X, target.Y - eye.Y, target.Z - eye.Z))
      Dim x As Vector3 = Normal(Cross(up, z))
      Dim y As Vector3 = Cross(z, x)
      Dim M As Matrix = Identity
      M.M11 = x.X : M.M12 = y.X : M.M13 = z.X
      M.M21 = x.Y : M.M22 = y.Y : M.M23 = z.Y
      M.M31 = x.Z : M.M32 = y.Z : M.M33 = z.Z
      M.M41 = -Dot(x, eye) : M.M42 = -Dot(y, eye) : M.M43 = -Dot(z, eye)
      Return M
    End Function

    ''' <summary>Left-handed perspective projection.</summary>
    Public Shared Function PerspectiveFovLH(ByVal fieldOfViewY As Single, ByVal aspectRatio As Single, ByVal znearPlane As Single, ByVal zfarPlane As Single) As Matrix
      Dim yScale As Single = CSng(1 / Math.Tan(fieldOfViewY / 2))
      Dim M As New Matrix
      M.M11 = yScale / aspectRatio
      M.M22 = yScale
      M.M33 = zfarPlane / (zfarPlane - znearPlane)
      M.M34 = 1
      M.M43 = -znearPlane * M.M33
      Return M
    End Function

    Private Shared Function Cross(ByVal a As Vector3, ByVal b As Vector3) As Vector3
      Return New Vector3(a.Y * b.Z - a.Z * b.Y, a.Z * b.X - a.X * b.Z, a.X * b.Y - a.Y * b.X)
    End Function

    Private Shared Function Dot(ByVal a As Vector3, ByVal b As Vector3) As Single
      Return a.X * b.X + a.Y * b.Y + a.Z * b.Z
    End Function

    Private Shared Function Normal(ByVal a As Vector3) As Vector3
      Dim l As Single = CSng(Math.Sqrt(Dot(a, a)))
      Return New Vector3(a.X / l, a.Y / l, a.Z / l)
    End Function

    ''' <summary>The instance builders replace this matrix, as in DirectX.</summary>
    Public Sub Translate(ByVal v As Vector3)
      Assign(Identity)
      M41 = v.X : M42 = v.Y : M43 = v.Z
    End Sub

    Public Sub Scale(ByVal v As Vector3)
      Assign(Identity)
      M11 = v.X : M22 = v.Y : M33 = v.Z
    End Sub

    Private Sub Assign(ByVal M As Matrix)
      SetRows(New Single()() {M.Row(0), M.Row(1), M.Row(2), M.Row(3)})
    End Sub

    Public Sub RotateX(ByVal angle As Single)
      Assign(RotationX(angle))
    End Sub

    Public Sub RotateY(ByVal angle As Single)
      Assign(RotationY(angle))
    End Sub

    Public Sub RotateZ(ByVal angle As Single)
      Assign(RotationZ(angle))
    End Sub
  End Structure

End Namespace
