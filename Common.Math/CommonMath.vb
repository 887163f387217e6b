Option Strict On

''' <summary>
''' Math.Abs, Math.Sqrt ... written in the callers' Common.* namespaces find this namespace
''' Common.Math before System.Math; these members hand such calls on to System.Math.
''' </summary>
Public Module BasicMath

    Public Const PI As Double = System.Math.PI

    Public Function Abs(value As Double) As Double
        Return System.Math.Abs(value)
    End Function

    Public Function Abs(value As Integer) As Integer
        Return System.Math.Abs(value)
    End Function

    Public Function Sign(value As Double) As Integer
        Return System.Math.Sign(value)
    End Function

    Public Function Round(value As Double) As Double
        Return System.Math.Round(value)
    End Function

    Public Function Round(value As Double, digits As Integer) As Double
        Return System.Math.Round(value, digits)
    End Function

    Public Function Sqrt(value As Double) As Double
        Return System.Math.Sqrt(value)
    End Function

    Public Function Cos(value As Double) As Double
        Return System.Math.Cos(value)
    End Function

    Public Function Atan(value As Double) As Double
        Return System.Math.Atan(value)
    End Function

End Module

''' <summary>Angles between vectors, in degrees.</summary>
Public NotInheritable Class Winkel

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The angle that turns vVon into vNach about vAchse (right hand rule), -180 to 180 degrees.
    ''' Both are taken as seen along the axis, i.e. projected into the plane normal to it.
    ''' </summary>
    Public Shared Function GetWinkelToVector(vAchse As WAI.Vektor3, vVon As WAI.Vektor3, vNach As WAI.Vektor3) As Double
        Dim a As WAI.Vektor3 = vAchse.ToNormalizedVector()
        Dim v1 As WAI.Vektor3 = vVon.GetOrthoganalProjectedVectorToPlane(a, False)
        Dim v2 As WAI.Vektor3 = vNach.GetOrthoganalProjectedVectorToPlane(a, False)
        Dim c As WAI.Vektor3 = WAI.Vektor3.Cross(v1, v2)
        Dim sinPart As Double = c.I * a.I + c.J * a.J + c.K * a.K
        Dim cosPart As Double = v1.I * v2.I + v1.J * v2.J + v1.K * v2.K
        Return System.Math.Atan2(sinPart, cosPart) * 180.0 / System.Math.PI
    End Function

End Class

''' <summary>
''' The turn from the coordinate system Matrix1 to Matrix2 as three angles in degrees: first about
''' Z (K), then about the new Y (J), then about the newest X (I).
''' </summary>
Public Class AnglesBetweenMatricies

    Public Property Matrix1 As PCDLRN.DmisMatrix
    Public Property Matrix2 As PCDLRN.DmisMatrix

    ''' <summary>I, J, K: the angles about X, Y and Z that turn Matrix1's axes onto Matrix2's.</summary>
    Public Function AnglesForward() As PCDLRN.PointData
        Dim a1 As PCDLRN.PointData() = {Matrix1.PrimaryAxis, Matrix1.SecondaryAxis, Matrix1.TertiaryAxis}
        Dim a2 As PCDLRN.PointData() = {Matrix2.PrimaryAxis, Matrix2.SecondaryAxis, Matrix2.TertiaryAxis}
        ' M(r, c): axis c of Matrix2 expressed in Matrix1's axes.
        Dim M(2, 2) As Double
        For r As Integer = 0 To 2
            For c As Integer = 0 To 2
                M(r, c) = a1(r).I * a2(c).I + a1(r).J * a2(c).J + a1(r).K * a2(c).K
            Next
        Next
        ' M = Rz(K) * Ry(J) * Rx(I)
        Dim j As Double = System.Math.Asin(System.Math.Max(-1.0, System.Math.Min(1.0, -M(2, 0))))
        Dim i As Double
        Dim k As Double
        If System.Math.Abs(System.Math.Cos(j)) > 0.000000001 Then
            i = System.Math.Atan2(M(2, 1), M(2, 2))
            k = System.Math.Atan2(M(1, 0), M(0, 0))
        Else
            i = 0
            k = System.Math.Atan2(-M(0, 1), M(1, 1))
        End If
        Dim result As New PCDLRN.PointData
        result.IJK(i * 180.0 / System.Math.PI, j * 180.0 / System.Math.PI, k * 180.0 / System.Math.PI)
        Return result
    End Function

End Class
