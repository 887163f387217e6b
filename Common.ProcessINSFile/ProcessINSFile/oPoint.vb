' Extends the XYZ position of oXYZ with an I, J, K direction held in protected fields that default
' to zero. It can be created empty, from six numeric strings, from PCD point data, or from a
' separate point and vector. Point and Vector return new copies built from the current values.
' ToString describes only the position.
Namespace ProcessINSFile
    <Serializable>
    Public Class oPoint
        Inherits oXYZ

        Protected _I As Double = 0.0
        Protected _J As Double = 0.0
        Protected _K As Double = 0.0

        Public Sub New()
        End Sub

        ''' <summary>
        ''' CDbl parses by the current culture and throws InvalidCastException on text that is not
        ''' numeric.
        ''' </summary>
        Public Sub New(X As String, Y As String, Z As String, I As String, J As String, K As String)
            Me.X = CDbl(X)
            Me.Y = CDbl(Y)
            Me.Z = CDbl(Z)

            Me.I = CDbl(I)
            Me.J = CDbl(J)
            Me.K = CDbl(K)
        End Sub

        ''' <summary>
        ''' Copies only X, Y and Z, so the direction stays (0,0,0).
        ''' </summary>
        Public Sub New(PointData As PCDLRN.PointData)
            X = PointData.X
            Y = PointData.Y
            Z = PointData.Z
        End Sub

        Public Sub New(_Point As Common.Math.WAI.Point, _Vector As Common.Math.WAI.Vektor3)
            X = _Point.X
            Y = _Point.Y
            Z = _Point.Z
            I = _Vector.I
            I = _Vector.I
            J = _Vector.J
            K = _Vector.K
        End Sub

        ''' <summary>
        ''' Each read builds a new object, so changing the result does not change this instance.
        ''' </summary>
        Public ReadOnly Property Point As Common.Math.WAI.Point
            Get
                Return New Common.Math.WAI.Point(X, Y, Z)
            End Get
        End Property

        Public ReadOnly Property Vector As Common.Math.WAI.Vektor3
            Get
                Return New Common.Math.WAI.Vektor3(I, J, K)
            End Get
        End Property

        Property I As Double
            Get
                Return _I
            End Get
            Set(value As Double)
                _I = value
            End Set
        End Property

        Property K As Double
            Get
                Return _K
            End Get
            Set(value As Double)
                _K = value
            End Set
        End Property

        Property J As Double
            Get
                Return _J
            End Get
            Set(value As Double)
                _J = value
            End Set
        End Property

        ''' <summary>
        ''' Only the position is printed; the direction is left out.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Point.ToString
        End Function

    End Class
End Namespace
