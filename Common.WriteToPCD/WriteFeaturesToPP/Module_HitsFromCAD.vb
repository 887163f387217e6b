' Finds the measurement hit for a feature point from the CAD model loaded in the part program. It
' reaches the CAD model from the command's parent chain and shoots a line along the inverted
' feature normal onto the first CAD surface. It then projects the surface point onto the nearest
' surface boundary and pulls that point back by the feature's measure depth. Both CAD helpers
' report a CAD result code, and the public function treats anything other than no-error as a
' failure. Failures are shown in a message box instead of being thrown to the caller.
Option Strict Off
Option Explicit On

Imports Common
Imports System.Math
Imports System.Runtime.InteropServices
Imports PCDLRN
Imports Common.BasisKlassen
Imports Common.ProcessINSFile
Imports Common.ProcessThePPCommands

Namespace WriteFeaturesToPP
Module Module_HitsFromCAD
    '
    Public Function Get_HitOnFeatureFromCAD(ByVal VectorPoint As Math.WAI.VectorPoint,
                                            ByVal i_FeatureNormalVector As Math.WAI.Vektor3,
                                            ByVal cmd As Command,
                                            ByVal curCSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature) As Math.WAI.VectorPoint
        ' Stays Nothing whenever a lookup or CAD query fails, because every failure is thrown
        ' inside the Try and ends in the message box below.
        Get_HitOnFeatureFromCAD = Nothing
        Try
            ' The CAD model is reached through Command, then Commands, then PartProgram, and each
            ' level is checked so the message names the feature whose chain broke.
            Dim Cmds As Commands = cmd.Parent
            If Cmds Is Nothing Then
                Throw New Exception("Module_HitsFromCAD - Get_HitFromCAD - Cmds Is Nothing " & curCSVFeature.CSVFeatureName)
            End If
            Dim PP As PartProgram = Cmds.Parent
            If PP Is Nothing Then
                Throw New Exception("Module_HitsFromCAD - Get_HitFromCAD - PP Is Nothing " & curCSVFeature.CSVFeatureName)
            End If
            Dim Cad As CadModel = PP.CadModel
            If Cad Is Nothing Then
                Throw New Exception("Module_HitsFromCAD - Get_HitFromCAD - Cad Is Nothing " & curCSVFeature.CSVFeatureName)
            End If
            Dim PCDApp = PP.Parent.Parent
            '                                                                   Get Point on Surface
            Dim SurfaceVectorPointNormal As New Math.WAI.VectorPoint
            'DCS_CAD
            Dim VP As Math.WAI.VectorPoint = VectorPoint
            Dim HitCadHandle As CadHandle = Cad.GetEmptyCadHandle
            '
            '                                                                         Build Line and Intersect for InterSectionPoint
            Dim PointOnSurface As Math.WAI.Point = VectorPoint.Point - 0.5 * VectorPoint.Vector + 6 * i_FeatureNormalVector
            Dim IntersectedVP As New Math.WAI.VectorPoint
            ' The direction is the negated feature normal, so the line runs from above the feature
            ' down onto it.
            Dim CurLine As New Math.WAI.Line(PointOnSurface, -i_FeatureNormalVector)
            ' Only the first surface hit by the line counts, so a surface lying above the feature
            ' along the normal would be found instead.
            If Module_HitsFromCAD.Get_VectorPointNormalToSurface(Cad, IntersectedVP, CurLine) <> ENUM_CAD_RESULT.CAD_RESULT_NO_ERROR Then
                Throw New Exception("Module_HitsFromCAD - Get_HitFromCAD - Couldn't find InterSectPoint Point 0.5 mm behind Boundary for " & curCSVFeature.CSVFeatureName)
            End If

            Dim ProjectedVP As New Math.WAI.VectorPoint
            ' The surface point is projected onto a surface boundary, so the hit lies on the edge
            ' nearest the intersection rather than on the original input point.
            If (Module_HitsFromCAD.Get_VectorPointNormalToBoundary(Cad, ProjectedVP, IntersectedVP.Point) <> ENUM_CAD_RESULT.CAD_RESULT_NO_ERROR) Then
                Throw New Exception("Module_HitsFromCAD - Get_HitFromCAD - Couldn't find projected Point on Boundary  for " & curCSVFeature.CSVFeatureName)
            End If
            '
            '
            VP.Point = ProjectedVP.Point - curCSVFeature.MeasureDepth * i_FeatureNormalVector
            VP.Vector = VectorPoint.Vector
            ' The boundary point is moved MeasureDepth against the normal, while the hit vector is
            ' kept from the input. For example, boundary point (10,0,0), normal (0,0,1) and depth
            ' 2 give (10,0,-2).
            Get_HitOnFeatureFromCAD = VP
            '
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_HitsFromCAD - Get_HitFromCAD : " & curCSVFeature.CSVFeatureName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Function
    '
    Private Function Get_VectorPointNormalToBoundary(ByVal Cad As CadModel, ByRef PiercedBoundVP As Math.WAI.VectorPoint, ByVal PointToProject As Math.WAI.Point) As ENUM_CAD_RESULT
        ' The generic error code is returned when an exception is caught, so the caller sees a
        ' failure even though no CAD result came back.
        Get_VectorPointNormalToBoundary = ENUM_CAD_RESULT.CAD_RESULT_GENERIC_ERROR
        Try
            Dim OutHandle As CadHandle = Cad.GetEmptyCadHandle
            ' The CAD query is restricted to 3D surfaces through the filter that
            ' Get_CAD_GeometryFilter builds from the object three parent levels above the CAD
            ' model.
            Dim Filter As ENUM_CAD_GEOMETRY_FILTER_FLAGS = Get_CAD_GeometryFilter(Cad.Parent.Parent.Parent, ENUM_CAD_GEOMETRY_FILTER_FLAGS.CAD_FILTER_3D_SURFACE)

            ' The projected point and its nominal vector are passed as the output arguments of
            ' CADProjectPoint, and its CAD result becomes the function's result.
            Get_VectorPointNormalToBoundary = Cad.CADProjectPoint(PointToProject.X, PointToProject.Y, PointToProject.Z, _
                                                        Filter, ENUM_CAD_VECTOR_OPTION.CAD_VECTOR_NOMINAL_ONLY, ENUM_CAD_SURFACE_BOUNDARY_OPTION.CAD_Boundary,
                                                        PiercedBoundVP.Point.X, PiercedBoundVP.Point.Y, PiercedBoundVP.Point.Z, PiercedBoundVP.Vector.I, PiercedBoundVP.Vector.J, PiercedBoundVP.Vector.K, OutHandle)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_HitsFromCAD - Get_VectorPointNormalToBoundary ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Function
    '
    Private Function Get_VectorPointNormalToSurface(ByVal Cad As CadModel, ByRef IntersectedVectorPointOnCADSurface As Math.WAI.VectorPoint,
                                                    ByVal LineToIntersect As Math.WAI.Line) As ENUM_CAD_RESULT
        ' Like the boundary helper, this reports the generic error code if the CAD call throws.
        Get_VectorPointNormalToSurface = ENUM_CAD_RESULT.CAD_RESULT_GENERIC_ERROR
        Try
            Dim CadOutHandle As CadHandle = Cad.GetEmptyCadHandle
            Dim Filter As ENUM_CAD_GEOMETRY_FILTER_FLAGS = Get_CAD_GeometryFilter(Cad.Parent.Parent.Parent, ENUM_CAD_GEOMETRY_FILTER_FLAGS.CAD_FILTER_3D_SURFACE)
            ' The line's start point and direction go to CADIntersectLine, which limits the search
            ' to surface patches and stops at the first surface hit. The nominal surface point and
            ' vector are written into the ByRef VectorPoint.
            Get_VectorPointNormalToSurface = Cad.CADIntersectLine(LineToIntersect.X, LineToIntersect.Y, LineToIntersect.Z, LineToIntersect.I, LineToIntersect.J, LineToIntersect.K,
                                                Filter, ENUM_CAD_VECTOR_OPTION.CAD_VECTOR_NOMINAL_ONLY, ENUM_CAD_SURFACE_BOUNDARY_OPTION.CAD_SURFACE_PATCH, ENUM_CAD_LINE_INTERSECT_FLAGS.ENUM_CAD_LINE_INTERSECT_FIRST_SURFACE_ONLY,
                                                IntersectedVectorPointOnCADSurface.Point.X, IntersectedVectorPointOnCADSurface.Point.Y, IntersectedVectorPointOnCADSurface.Point.Z, IntersectedVectorPointOnCADSurface.Vector.I, IntersectedVectorPointOnCADSurface.Vector.J, IntersectedVectorPointOnCADSurface.Vector.K, CadOutHandle)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_HitsFromCAD - Get_VectorPointNormalToSurface ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Function
End Module
End Namespace
