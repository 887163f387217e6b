Option Strict On

''' <summary>
''' The geometry of Common.Math, written once for the two names the callers use, WAI and SOLLETIX.
''' WAI.Point and SOLLETIX.Point (and Vektor3, Plane, Line, VectorPoint, Point3) are declared in
''' their own namespace, as the callers' Imports aliases need, and inherit all their behaviour from
''' the nested classes of this generic family; each operation hands back the caller's own kind.
''' A SOLLETIX value converts implicitly into the WAI one and back (see SOLLETIX.Structures).
''' Angles are in degrees.
''' </summary>
Partial Public MustInherit Class Geometrie(Of TP As {Geometrie(Of TP, TV, TPl, TL, TVP).PointB, New},
                                             TV As {Geometrie(Of TP, TV, TPl, TL, TVP).Vektor3B, New},
                                             TPl As {Geometrie(Of TP, TV, TPl, TL, TVP).PlaneB, New},
                                             TL As {Geometrie(Of TP, TV, TPl, TL, TVP).LineB, New},
                                             TVP As {Geometrie(Of TP, TV, TPl, TL, TVP).VectorPointB, New})

    ''' <summary>Below this a length or a dot product counts as zero.</summary>
    Friend Const Epsilon As Double = 0.000000001

    Friend Shared Function NewV(i As Double, j As Double, k As Double) As TV
        Dim v As New TV
        v.IJK(i, j, k)
        Return v
    End Function

    Friend Shared Function NewP(x As Double, y As Double, z As Double) As TP
        Dim p As New TP
        p.XYZ(x, y, z)
        Return p
    End Function

    Friend Shared Function NewPR(Of T As {PunktRichtungB, New})(p As TP, v As TV) As T
        Dim r As New T
        r.Point = p
        r.Vector = v
        Return r
    End Function

    Friend Shared Function Dot(a As Vektor3B, b As Vektor3B) As Double
        Return a.I * b.I + a.J * b.J + a.K * b.K
    End Function

    ''' <summary>The vector from b to a.</summary>
    Friend Shared Function Diff(a As PointB, b As PointB) As TV
        Return NewV(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
    End Function

    Friend Shared Function Plus(p As PointB, d As Double, v As Vektor3B) As TP
        Return NewP(p.X + d * v.I, p.Y + d * v.J, p.Z + d * v.K)
    End Function

#Region "Vektor3"

    ''' <summary>A direction or free vector (I, J, K).</summary>
    <Serializable>
    Partial Public MustInherit Class Vektor3B

        Private _I As Double
        Private _J As Double
        Private _K As Double

        Public Property I As Double
            Get
                Return _I
            End Get
            Set(value As Double)
                _I = value
            End Set
        End Property

        Public Property J As Double
            Get
                Return _J
            End Get
            Set(value As Double)
                _J = value
            End Set
        End Property

        Public Property K As Double
            Get
                Return _K
            End Get
            Set(value As Double)
                _K = value
            End Set
        End Property

        Public Sub IJK(i As Double, j As Double, k As Double)
            _I = i
            _J = j
            _K = k
        End Sub

        Public ReadOnly Property Lenght As Double
            Get
                Return System.Math.Sqrt(_I * _I + _J * _J + _K * _K)
            End Get
        End Property

        Private Function Self() As TV
            Return DirectCast(CObj(Me), TV)
        End Function

        ''' <summary>Scales this vector to length 1 (a zero vector stays zero) and returns it.</summary>
        Public Function Normalize() As TV
            Dim l As Double = Lenght
            If l > Epsilon Then IJK(_I / l, _J / l, _K / l)
            Return Self()
        End Function

        ''' <summary>A unit copy of v; v itself stays as it is.</summary>
        Public Shared Function Normalize(v As TV) As TV
            Return v.Clone().Normalize()
        End Function

        Public Function ToNormalizedVector() As TV
            Return Clone().Normalize()
        End Function

        ''' <summary>Turns this vector round and returns it.</summary>
        Public Function Reverse() As TV
            IJK(-_I, -_J, -_K)
            Return Self()
        End Function

        Public Function Clone() As TV
            Return NewV(_I, _J, _K)
        End Function

        ''' <summary>The point this vector leads to from the origin.</summary>
        Public Function ToPoint() As TP
            Return NewP(_I, _J, _K)
        End Function

        Public Shared Function Cross(a As TV, b As TV) As TV
            Return NewV(a.J * b.K - a.K * b.J, a.K * b.I - a.I * b.K, a.I * b.J - a.J * b.I)
        End Function

        ''' <summary>The angle between a and b, 0 to 180 degrees (0 when one of them is zero).</summary>
        Public Shared Function WinkelZwischen(a As TV, b As TV) As Double
            Dim la As Double = a.Lenght
            Dim lb As Double = b.Lenght
            If la < Epsilon OrElse lb < Epsilon Then Return 0.0
            Dim c As Double = System.Math.Max(-1.0, System.Math.Min(1.0, Dot(a, b) / (la * lb)))
            Return System.Math.Acos(c) * 180.0 / System.Math.PI
        End Function

        ''' <summary>True when this vector points against v, within dToleranzWinkel degrees.</summary>
        Public Function IstGegenläufig(v As TV, dToleranzWinkel As Double) As Boolean
            Return WinkelZwischen(Self(), v) >= 180.0 - dToleranzWinkel - Epsilon
        End Function

        Public Shared Function SindVektorenIdentisch(a As TV, b As TV) As Boolean
            Return System.Math.Abs(a.I - b.I) < Epsilon AndAlso System.Math.Abs(a.J - b.J) < Epsilon AndAlso System.Math.Abs(a.K - b.K) < Epsilon
        End Function

        ''' <summary>True when a and b lie on one line, whichever way they point.</summary>
        Public Shared Function SindVektorenParallel(a As TV, b As TV) As Boolean
            Return Cross(a.ToNormalizedVector(), b.ToNormalizedVector()).Lenght < 0.000001
        End Function

        ''' <summary>The part of a along the direction of b: (a·b) b / |b|².</summary>
        Public Shared Function GetOrthoganalProjectedVector(a As TV, b As TV) As TV
            Dim bb As Double = Dot(b, b)
            If bb < Epsilon Then Return New TV
            Dim f As Double = Dot(a, b) / bb
            Return NewV(f * b.I, f * b.J, f * b.K)
        End Function

        Public Function GetOrthoganalProjectedVector(b As TV) As TV
            Return GetOrthoganalProjectedVector(Self(), b)
        End Function

        ''' <summary>The part of v in the plane with the given normal, made unit length if bNormalize.</summary>
        Public Shared Function GetOrthoganalProjectedVectorToPlane(v As TV, normal As TV, bNormalize As Boolean) As TV
            Dim p As TV = GetOrthoganalProjectedVector(v, normal)
            Dim r As TV = NewV(v.I - p.I, v.J - p.J, v.K - p.K)
            If bNormalize Then r.Normalize()
            Return r
        End Function

        Public Function GetOrthoganalProjectedVectorToPlane(normal As TV, bNormalize As Boolean) As TV
            Return GetOrthoganalProjectedVectorToPlane(Self(), normal, bNormalize)
        End Function

        Public Function ProjectIntoPlane(p As TPl) As TV
            Return GetOrthoganalProjectedVectorToPlane(Self(), p.Vector, False)
        End Function

        Public Function ProjectedToVector(b As TV) As TV
            Return GetOrthoganalProjectedVector(Self(), b)
        End Function

        ''' <summary>Turns v about axis by dWinkel degrees (right hand rule).</summary>
        Public Shared Function RotateVectorAboutVector(v As TV, axis As TV, dWinkel As Double) As TV
            Dim u As TV = axis.ToNormalizedVector()
            Dim a As Double = dWinkel * System.Math.PI / 180.0
            Dim c As Double = System.Math.Cos(a)
            Dim s As Double = System.Math.Sin(a)
            Dim x As TV = Cross(u, v)
            Dim d As Double = (1.0 - c) * Dot(u, v)
            Return NewV(c * v.I + s * x.I + d * u.I, c * v.J + s * x.J + d * u.J, c * v.K + s * x.K + d * u.K)
        End Function

        Public Shared ReadOnly Property ZPlus As TV
            Get
                Return NewV(0, 0, 1)
            End Get
        End Property

        Public Shared Operator -(v As Vektor3B) As TV
            Return NewV(-v.I, -v.J, -v.K)
        End Operator

        Public Shared Operator +(v As Vektor3B) As TV
            Return NewV(v.I, v.J, v.K)
        End Operator

        Public Shared Operator +(a As Vektor3B, b As TV) As TV
            Return NewV(a.I + b.I, a.J + b.J, a.K + b.K)
        End Operator

        Public Shared Operator -(a As Vektor3B, b As TV) As TV
            Return NewV(a.I - b.I, a.J - b.J, a.K - b.K)
        End Operator

        Public Shared Operator *(d As Double, v As Vektor3B) As TV
            Return NewV(d * v.I, d * v.J, d * v.K)
        End Operator

        Public Shared Operator *(v As Vektor3B, d As Double) As TV
            Return NewV(d * v.I, d * v.J, d * v.K)
        End Operator

        Public Shared Operator /(v As Vektor3B, d As Double) As TV
            Return NewV(v.I / d, v.J / d, v.K / d)
        End Operator

        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0} {1} {2}", _I, _J, _K)
        End Function

    End Class

#End Region

#Region "Point"

    ''' <summary>A position (X, Y, Z).</summary>
    <Serializable>
    Partial Public MustInherit Class PointB

        Private _X As Double
        Private _Y As Double
        Private _Z As Double

        Public Property X As Double
            Get
                Return _X
            End Get
            Set(value As Double)
                _X = value
            End Set
        End Property

        Public Property Y As Double
            Get
                Return _Y
            End Get
            Set(value As Double)
                _Y = value
            End Set
        End Property

        Public Property Z As Double
            Get
                Return _Z
            End Get
            Set(value As Double)
                _Z = value
            End Set
        End Property

        Public Sub XYZ(x As Double, y As Double, z As Double)
            _X = x
            _Y = y
            _Z = z
        End Sub

        ''' <summary>Distance from the origin.</summary>
        Public ReadOnly Property Lenght As Double
            Get
                Return System.Math.Sqrt(_X * _X + _Y * _Y + _Z * _Z)
            End Get
        End Property

        Public Function ToVector() As TV
            Return NewV(_X, _Y, _Z)
        End Function

        Public Function ToNormalizedVector() As TV
            Return ToVector().Normalize()
        End Function

        Public Function Clone() As TP
            Return NewP(_X, _Y, _Z)
        End Function

        ''' <summary>The vector from p to this point.</summary>
        Public Function Subtract(p As TP) As TV
            Return Diff(Me, p)
        End Function

        Public Function ProjectToPlane(p As TPl) As TP
            Return Point3B.ProjectPointToPlane(DirectCast(CObj(Me), TP), p)
        End Function

        ''' <summary>The foot of the perpendicular from this point onto the line.</summary>
        Public Function ProjectToLine(l As TL) As TP
            Dim d As TV = l.Vector
            Dim dd As Double = Dot(d, d)
            If dd < Epsilon Then Return l.Point.Clone()
            Return Plus(l.Point, Dot(Diff(Me, l.Point), d) / dd, d)
        End Function

        Public Shared Operator -(p As PointB) As TP
            Return NewP(-p.X, -p.Y, -p.Z)
        End Operator

        Public Shared Operator +(a As PointB, b As TP) As TP
            Return NewP(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
        End Operator

        Public Shared Operator -(a As PointB, b As TP) As TP
            Return NewP(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator

        Public Shared Operator +(p As PointB, v As TV) As TP
            Return Plus(p, 1.0, v)
        End Operator

        Public Shared Operator -(p As PointB, v As TV) As TP
            Return Plus(p, -1.0, v)
        End Operator

        Public Shared Operator *(d As Double, p As PointB) As TP
            Return NewP(d * p.X, d * p.Y, d * p.Z)
        End Operator

        Public Shared Operator *(p As PointB, d As Double) As TP
            Return NewP(d * p.X, d * p.Y, d * p.Z)
        End Operator

        Public Shared Operator /(p As PointB, d As Double) As TP
            Return NewP(p.X / d, p.Y / d, p.Z / d)
        End Operator

        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0} {1} {2}", _X, _Y, _Z)
        End Function

    End Class

#End Region

#Region "VectorPoint, Plane, Line"

    ''' <summary>What VectorPoint, Plane and Line share: a point, a vector, and X..K of the two.</summary>
    <Serializable>
    Public MustInherit Class PunktRichtungB

        Public Property Point As TP = New TP
        Public Property Vector As TV = New TV

        Public Property X As Double
            Get
                Return Point.X
            End Get
            Set(value As Double)
                Point.X = value
            End Set
        End Property

        Public Property Y As Double
            Get
                Return Point.Y
            End Get
            Set(value As Double)
                Point.Y = value
            End Set
        End Property

        Public Property Z As Double
            Get
                Return Point.Z
            End Get
            Set(value As Double)
                Point.Z = value
            End Set
        End Property

        Public Property I As Double
            Get
                Return Vector.I
            End Get
            Set(value As Double)
                Vector.I = value
            End Set
        End Property

        Public Property J As Double
            Get
                Return Vector.J
            End Get
            Set(value As Double)
                Vector.J = value
            End Set
        End Property

        Public Property K As Double
            Get
                Return Vector.K
            End Get
            Set(value As Double)
                Vector.K = value
            End Set
        End Property

    End Class

    ''' <summary>A point with a direction (a hit with its normal).</summary>
    <Serializable>
    Partial Public MustInherit Class VectorPointB
        Inherits PunktRichtungB

        Public Function Clone() As TVP
            Return NewPR(Of TVP)(If(Point Is Nothing, Nothing, Point.Clone()), If(Vector Is Nothing, Nothing, Vector.Clone()))
        End Function

        ''' <summary>The plane through the point with the vector as its normal.</summary>
        Public Function ToPlane() As TPl
            Return NewPR(Of TPl)(Point, Vector)
        End Function

        ''' <summary>The line through the point along the vector.</summary>
        Public Function ToLine() As TL
            Return NewPR(Of TL)(Point, Vector)
        End Function

        ''' <summary>The point and the vector, both projected into p.</summary>
        Public Function ProjectIntoToPlane(p As TPl) As TVP
            Return NewPR(Of TVP)(Point3B.ProjectPointToPlane(Point, p), Vector.ProjectIntoPlane(p))
        End Function

    End Class

    ''' <summary>A plane given by a point in it and its normal.</summary>
    <Serializable>
    Partial Public MustInherit Class PlaneB
        Inherits PunktRichtungB

        ''' <summary>The same plane moved by dOffset along its unit normal.</summary>
        Public Function OffsetVerschiebung(dOffset As Double) As TPl
            Return NewPR(Of TPl)(Plus(Point, dOffset, Vector.ToNormalizedVector()), Vector.Clone())
        End Function

    End Class

    ''' <summary>A line given by a point on it and its direction; Length and Name for writing it.</summary>
    <Serializable>
    Partial Public MustInherit Class LineB
        Inherits PunktRichtungB

        Public Property Length As Double
        Public Property Name As String = String.Empty

        Public Function Intersect(p As TPl) As TP
            Return Point3B.IntersectLinePlane(DirectCast(CObj(Me), TL), p)
        End Function

        Public Function IntersectAsVectorPoint(p As TPl) As TVP
            Return NewPR(Of TVP)(Intersect(p), p.Vector.Clone())
        End Function

    End Class

#End Region

#Region "Point3"

    ''' <summary>Point helpers: projections and intersections.</summary>
    Partial Public MustInherit Class Point3B

        Public Shared ReadOnly Property Origin As TP
            Get
                Return NewP(0, 0, 0)
            End Get
        End Property

        Public Shared Function ProjectPointToPlane(p As TP, pl As TPl) As TP
            Dim n As TV = pl.Vector.ToNormalizedVector()
            Return Plus(p, -Dot(Diff(p, pl.Point), n), n)
        End Function

        ''' <summary>The part of a along the direction of b.</summary>
        Public Shared Function GetOrthoganalProjectedVector(a As TV, b As TV) As TV
            Return Vektor3B.GetOrthoganalProjectedVector(a, b)
        End Function

        ''' <summary>Signed distance of p from the plane, positive on the side its normal points to.</summary>
        Public Shared Function DistancePointPlane(p As TP, pl As TPl) As Double
            Return Dot(Diff(p, pl.Point), pl.Vector.ToNormalizedVector())
        End Function

        ''' <summary>Where the line meets the plane; Nothing when it runs parallel to it.</summary>
        Public Shared Function IntersectLinePlane(l As TL, pl As TPl) As TP
            Dim dn As Double = Dot(l.Vector, pl.Vector)
            If System.Math.Abs(dn) < Epsilon Then Return Nothing
            Return Plus(l.Point, Dot(Diff(pl.Point, l.Point), pl.Vector) / dn, l.Vector)
        End Function

        ''' <summary>The point of l1 nearest to l2 (their crossing when they meet); Nothing for parallel lines.</summary>
        Public Shared Function IntersectLineLine(l1 As TL, l2 As TL) As TP
            Dim d1 As TV = l1.Vector
            Dim d2 As TV = l2.Vector
            Dim w As TV = Diff(l1.Point, l2.Point)
            Dim a As Double = Dot(d1, d1)
            Dim b As Double = Dot(d1, d2)
            Dim c As Double = Dot(d2, d2)
            Dim den As Double = a * c - b * b
            If System.Math.Abs(den) < Epsilon Then Return Nothing
            Return Plus(l1.Point, (b * Dot(d2, w) - c * Dot(d1, w)) / den, d1)
        End Function

    End Class

#End Region

#Region "Axis pickers"

    ''' <summary>
    ''' The machine axis a vector points along most, as PC-DMIS's axis code: 0 +Z, 1 +X, 2 +Y,
    ''' 3 -Z, 4 -X, 5 -Y. The axis of code <paramref name="excluded"/> (either sign) is left out.
    ''' </summary>
    Friend Shared Function AxisNumber(v As Vektor3B, Optional excluded As Integer = -1) As Integer
        Dim comps() As Double = {v.K, v.I, v.J}
        Dim best As Integer = -1
        For n As Integer = 0 To 2
            If excluded >= 0 AndAlso excluded Mod 3 = n Then Continue For
            If best < 0 OrElse System.Math.Abs(comps(n)) > System.Math.Abs(comps(best)) + Epsilon Then best = n
        Next
        Return If(comps(best) < 0, best + 3, best)
    End Function

#End Region

End Class
