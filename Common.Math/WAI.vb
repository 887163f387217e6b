Option Strict On

Namespace WAI

    ''' <summary>
    ''' The geometry types of Common.Math.WAI. They sit in a module, so both WAI.Point and
    ''' WAI.Structures.Point name the same type (also when a file imports both). Their behaviour
    ''' comes from <see cref="Geometrie(Of TP, TV, TPl, TL, TVP)"/>.
    ''' </summary>
    Public Module Structures

        <Serializable>
        Public Class Vektor3
            Inherits Geometrie(Of Point, Vektor3, Plane, Line, VectorPoint).Vektor3B

            Public Sub New()
            End Sub

            Public Sub New(i As Double, j As Double, k As Double)
                IJK(i, j, k)
            End Sub

            Public Sub New(v As Vektor3)
                IJK(v.I, v.J, v.K)
            End Sub

            Public Sub New(pd As PCDLRN.PointData)
                IJK(pd.I, pd.J, pd.K)
            End Sub
        End Class

        <Serializable>
        Public Class Point
            Inherits Geometrie(Of Point, Vektor3, Plane, Line, VectorPoint).PointB

            Public Sub New()
            End Sub

            Public Sub New(x As Double, y As Double, Optional z As Double = 0)
                XYZ(x, y, z)
            End Sub

            Public Sub New(p As Point)
                XYZ(p.X, p.Y, p.Z)
            End Sub

            Public Sub New(pd As PCDLRN.PointData)
                XYZ(pd.X, pd.Y, pd.Z)
            End Sub

            ''' <summary>The nominal centroid of the feature command cmd.</summary>
            Public Sub New(cmd As PCDLRN.Command)
                Me.New(Geometrie(Of Point, Vektor3, Plane, Line, VectorPoint).FeatureCentroid(cmd))
            End Sub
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

            Public Sub New(x As Double, y As Double, z As Double, i As Double, j As Double, k As Double)
                Me.New(New Point(x, y, z), New Vektor3(i, j, k))
            End Sub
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

            Public Sub New(p As Point, v As Vektor3, dLength As Double, Optional sName As String = "")
                Me.New(p, v)
                Length = dLength
                Name = sName
            End Sub
        End Class

        Public Class Point3
            Inherits Geometrie(Of Point, Vektor3, Plane, Line, VectorPoint).Point3B
            Private Sub New()
            End Sub
        End Class

        ' Cross and the pickers as plain functions, for the callers that call them unqualified.

        Public Function Cross(a As Vektor3, b As Vektor3) As Vektor3
            Return Vektor3.Cross(a, b)
        End Function

        Public Function GetPCDLevelAxisForVW(v As Vektor3, Optional bUmgekehrt As Boolean = False) As PCDLRN.ENUM_AXIS_TYPE
            Return Vektor3.GetPCDLevelAxisForVW(v, bUmgekehrt)
        End Function

        Public Function GetPCDRotateAxisForVW(v As Vektor3, LevelAxis As PCDLRN.ENUM_AXIS_TYPE?) As PCDLRN.ENUM_AXIS_TYPE
            Return Vektor3.GetPCDRotateAxisForVW(v, LevelAxis)
        End Function

        Public Function GetPCDOriginAxisForVW(v As Vektor3) As PCDLRN.ENUM_AXIS_TYPE
            Return Vektor3.GetPCDOriginAxisForVW(v)
        End Function

        ''' <summary>A vector of the feature command cmd (its unit vector, say) from the given data set; the feature vector if that one is not set.</summary>
        Public Function GetVectorFromPCDFeature(cmd As PCDLRN.Command, VectorType As PCDLRN.FVECTOR_TYPES, DataSet As PCDLRN.FDATA_DATASET) As Vektor3
            Dim i, j, k As Double
            If cmd.FeatureCommand.GetVector(VectorType, DataSet, i, j, k) Then Return New Vektor3(i, j, k)
            Dim pd As New PCDLRN.PointData
            cmd.FeatureCommand.GetData(pd, CType(1, PCDLRN.FDATA_TYPES), DataSet)
            Return New Vektor3(pd)
        End Function

        ''' <summary>The centroid of the feature command cmd from the given data set.</summary>
        Public Function GetCenterFromPCDFeature(cmd As PCDLRN.Command, DataSet As PCDLRN.FDATA_DATASET) As Point
            Dim pd As New PCDLRN.PointData
            cmd.FeatureCommand.GetData(pd, CType(0, PCDLRN.FDATA_TYPES), DataSet)
            Return New Point(pd)
        End Function

    End Module

    Public Module Calc

        ''' <summary>A unit copy of v.</summary>
        Public Function Normalize(v As Vektor3) As Vektor3
            Return Vektor3.Normalize(v)
        End Function

    End Module

    ''' <summary>Takes a vector between CAD and the alignment in effect at cmd.</summary>
    Public NotInheritable Class Transform
        Private Sub New()
        End Sub

        Public Shared Function CADtoPART(cmd As PCDLRN.Command, v As Vektor3) As Vektor3
            Return Vektor3.TransformCadToPart.VectorForward(cmd, v)
        End Function

        Public Shared Function PARTtoCAD(cmd As PCDLRN.Command, v As Vektor3) As Vektor3
            Return Vektor3.TransformCadToPart.VectorBackward(cmd, v)
        End Function
    End Class

    Public NotInheritable Class Compute
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The target of a flipped feature: its nominal position in the unflipped data set, taken
        ''' into the alignment in effect at the feature.
        ''' </summary>
        Public Shared Function TargetCoordinatesForFromFeatureCommand(fc As PCDLRN.FeatCmd) As PCDLRN.PointData
            Dim pd As New PCDLRN.PointData
            fc.GetData(pd, PCDLRN.FDATA_TYPES.FD_NOML, PCDLRN.FDATA_DATASET.VP_UNFLIPPED_COORDINATES, PCDLRN.FDATA_COORDSYS.LOC_CLARK, "", PCDLRN.ENUM_PLANE_TYPE.HA_PLANE_XY)
            Return New Point(pd).ToLocalCoordinates(fc.Parent).ToPCDPointData()
        End Function
    End Class

    ''' <summary>A finite cylinder: a point on its axis, the axis direction, the diameter and the depth along the axis.</summary>
    Public Class Cylinder

        Public Property Point As Point
        Public Property Vector As Vektor3
        Public Property Diameter As Double
        Public Property Depth As Double

        Public Sub New(p As Point, v As Vektor3, dDiameter As Double, dDepth As Double)
            Point = p
            Vector = v
            Diameter = dDiameter
            Depth = dDepth
        End Sub

        ''' <summary>
        ''' Where the endless line meets the mantle between the axis point and Depth along the axis,
        ''' the one nearer to the line's point first.
        ''' </summary>
        Public Function IntersectWithLine(l As Line) As List(Of Point)
            Dim result As New List(Of Point)
            Dim a As Vektor3 = Vector.ToNormalizedVector()
            Dim d As Vektor3 = l.Vector.ToNormalizedVector()
            Dim w As Vektor3 = l.Point.Subtract(Point)
            ' The parts normal to the axis.
            Dim dp As Vektor3 = d.GetOrthoganalProjectedVectorToPlane(a, False)
            Dim wp As Vektor3 = w.GetOrthoganalProjectedVectorToPlane(a, False)
            Dim r As Double = Diameter / 2.0
            Dim qa As Double = dp.I * dp.I + dp.J * dp.J + dp.K * dp.K
            If qa < 0.000000001 Then Return Nothing
            Dim qb As Double = 2.0 * (dp.I * wp.I + dp.J * wp.J + dp.K * wp.K)
            Dim qc As Double = wp.I * wp.I + wp.J * wp.J + wp.K * wp.K - r * r
            Dim disc As Double = qb * qb - 4.0 * qa * qc
            If disc < 0 Then Return Nothing
            Dim sq As Double = System.Math.Sqrt(disc)
            Dim ts As New List(Of Double) From {(-qb - sq) / (2.0 * qa)}
            If sq > 0.000000001 Then ts.Add((-qb + sq) / (2.0 * qa))
            For Each t As Double In ts.OrderBy(Function(x) System.Math.Abs(x))
                Dim p As Point = l.Point + t * d
                Dim hv As Vektor3 = p.Subtract(Point)
                Dim h As Double = hv.I * a.I + hv.J * a.J + hv.K * a.K
                If h >= System.Math.Min(0.0, Depth) - 0.000001 AndAlso h <= System.Math.Max(0.0, Depth) + 0.000001 Then result.Add(p)
            Next
            ' Nothing when the line misses the mantle: the callers test for Nothing.
            Return If(result.Count > 0, result, Nothing)
        End Function

    End Class

    ''' <summary>The distance between two points: direct, per axis, and along a direction (dA).</summary>
    Public Class Distance

        Public ReadOnly Property Direct As Double
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        ''' <summary>The distance from p1 to p2 measured along the direction (signed).</summary>
        Public ReadOnly Property dA As Double

        Public Sub New(p1 As Point, p2 As Point, v As Vektor3)
            Dim d As Vektor3 = p2.Subtract(p1)
            Direct = d.Lenght
            X = d.I
            Y = d.J
            Z = d.K
            If v IsNot Nothing AndAlso v.Lenght > 0.000000001 Then
                Dim u As Vektor3 = v.ToNormalizedVector()
                dA = d.I * u.I + d.J * u.J + d.K * u.K
            End If
        End Sub

    End Class

End Namespace
