Option Strict On

Namespace SOLLETIX

    ''' <summary>
    ''' The geometry types under the name Common.Math.SOLLETIX: the same behaviour as WAI (from
    ''' <see cref="Geometrie(Of TP, TV, TPl, TL, TVP)"/>), and each converts implicitly into its WAI
    ''' counterpart and back (as a copy), so values pass between callers of either name.
    ''' </summary>
    Public Module Structures

        ''' <summary>
        ''' Each conversion between this type and WAI.Vektor3 builds a new object from I, J and K,
        ''' so changing the result leaves the source untouched, and a Nothing input converts to
        ''' Nothing.
        ''' </summary>
        <Serializable>
        Public Class Vektor3
            Inherits Geometrie(Of Point, Vektor3, Plane, Line, VectorPoint).Vektor3B

            ''' <summary>
            ''' Leaves I, J and K as the base class initializes them.
            ''' </summary>
            Public Sub New()
            End Sub

            Public Sub New(i As Double, j As Double, k As Double)
                IJK(i, j, k)
            End Sub

            ''' <summary>
            ''' Reads only the I, J and K fields of pd. Its X, Y and Z are ignored.
            ''' </summary>
            Public Sub New(pd As PCDLRN.PointData)
                IJK(pd.I, pd.J, pd.K)
            End Sub

            ''' <summary>
            ''' Widening, so a value of this type passes to any WAI.Vektor3 parameter without a
            ''' cast. For example, (1, 0, 0) becomes a new WAI.Vektor3 (1, 0, 0).
            ''' </summary>
            Public Shared Widening Operator CType(v As Vektor3) As WAI.Vektor3
                Return If(v Is Nothing, Nothing, New WAI.Vektor3(v.I, v.J, v.K))
            End Operator

            Public Shared Widening Operator CType(v As WAI.Vektor3) As Vektor3
                Return If(v Is Nothing, Nothing, New Vektor3(v.I, v.J, v.K))
            End Operator
        End Class

        <Serializable>
        Public Class Point
            Inherits Geometrie(Of Point, Vektor3, Plane, Line, VectorPoint).PointB

            Public Sub New()
            End Sub

            Public Sub New(x As Double, y As Double, z As Double)
                XYZ(x, y, z)
            End Sub

            ''' <summary>
            ''' Reads only the X, Y and Z fields of pd. Its vector fields are ignored.
            ''' </summary>
            Public Sub New(pd As PCDLRN.PointData)
                XYZ(pd.X, pd.Y, pd.Z)
            End Sub

            Public Shared Widening Operator CType(p As Point) As WAI.Point
                Return If(p Is Nothing, Nothing, New WAI.Point(p.X, p.Y, p.Z))
            End Operator

            Public Shared Widening Operator CType(p As WAI.Point) As Point
                Return If(p Is Nothing, Nothing, New Point(p.X, p.Y, p.Z))
            End Operator

            ''' <summary>The vector from the origin to the point.</summary>
            Public Shared Narrowing Operator CType(p As Point) As Vektor3
                ' Narrowing, so under Option Strict On callers must write CType(p, Vektor3)
                ' explicitly. A point (2, 3, 4) gives the vector (2, 3, 4).
                Return If(p Is Nothing, Nothing, p.ToVector())
            End Operator
        End Class

        <Serializable>
        Public Class VectorPoint
            Inherits Geometrie(Of Point, Vektor3, Plane, Line, VectorPoint).VectorPointB

            Public Sub New()
            End Sub

            Public Sub New(p As Point, v As Vektor3)
                Point = p
                Vector = v
            End Sub

            Public Shared Widening Operator CType(vp As VectorPoint) As WAI.VectorPoint
                ' vp.Point and vp.Vector go through the Point and Vektor3 conversions above, so
                ' the WAI object gets newly built point and vector objects instead of sharing
                ' these.
                Return If(vp Is Nothing, Nothing, New WAI.VectorPoint(vp.Point, vp.Vector))
            End Operator

            Public Shared Widening Operator CType(vp As WAI.VectorPoint) As VectorPoint
                Return If(vp Is Nothing, Nothing, New VectorPoint(vp.Point, vp.Vector))
            End Operator
        End Class

        <Serializable>
        Public Class Plane
            Inherits Geometrie(Of Point, Vektor3, Plane, Line, VectorPoint).PlaneB

            Public Sub New()
            End Sub

            Public Sub New(p As Point, v As Vektor3)
                Point = p
                Vector = v
            End Sub

            ''' <summary>
            ''' As with VectorPoint, the point and vector are converted one by one, each into a new
            ''' object.
            ''' </summary>
            Public Shared Widening Operator CType(pl As Plane) As WAI.Plane
                Return If(pl Is Nothing, Nothing, New WAI.Plane(pl.Point, pl.Vector))
            End Operator

            Public Shared Widening Operator CType(pl As WAI.Plane) As Plane
                Return If(pl Is Nothing, Nothing, New Plane(pl.Point, pl.Vector))
            End Operator
        End Class

        <Serializable>
        Public Class Line
            Inherits Geometrie(Of Point, Vektor3, Plane, Line, VectorPoint).LineB

            Public Sub New()
            End Sub

            Public Sub New(p As Point, v As Vektor3)
                Point = p
                Vector = v
            End Sub

            ''' <summary>
            ''' Length and Name are carried across together with the point and vector, through the
            ''' four-argument WAI.Line constructor.
            ''' </summary>
            Public Shared Widening Operator CType(l As Line) As WAI.Line
                Return If(l Is Nothing, Nothing, New WAI.Line(l.Point, l.Vector, l.Length, l.Name))
            End Operator

            Public Shared Widening Operator CType(l As WAI.Line) As Line
                ' Length and Name are set with With after construction, because this class has no
                ' constructor that takes them.
                Return If(l Is Nothing, Nothing, New Line(l.Point, l.Vector) With {.Length = l.Length, .Name = l.Name})
            End Operator
        End Class

        ''' <summary>
        ''' The private constructor means no instance can be created outside the class.
        ''' </summary>
        Public Class Point3
            Inherits Geometrie(Of Point, Vektor3, Plane, Line, VectorPoint).Point3B
            Private Sub New()
            End Sub
        End Class

    End Module

End Namespace
