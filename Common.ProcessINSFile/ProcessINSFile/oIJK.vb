' A serializable direction vector that can be created empty, from three numeric strings converted
' with CDbl, or from the I, J and K of PCD point data.
Namespace ProcessINSFile
    <Serializable>
    Public Class oIJK
        Inherits Common.Math.WAI.Vektor3

        Public Sub New()

        End Sub

        Public Sub New(I As String, J As String, K As String)
            Me.I = CDbl(I)
            Me.J = CDbl(J)
            Me.K = CDbl(K)
        End Sub

        Public Sub New(_PointData As PCDLRN.PointData)
            Me.I = [_PointData].I
            Me.J = [_PointData].J
            Me.K = [_PointData].K
        End Sub

    End Class

End Namespace
