' Writes an absolute move to the approach position of a hit. It takes a line from the hit, raised
' by prehit plus probe radius along the hit vector, and runs it parallel to the feature normal.
' The move goes where this line meets a plane through the feature center, shifted by dOffset along
' the normal. The point is converted from CAD into part coordinates before it is written. The move
' is inserted at the current insertion point, and the ByRef command then refers to it. It reads
' the shared values m_FeatureNormalVector, m_Prehit, m_TheoProbeRad, m_FeatureCenter and
' m_CadToPartDMISMatrix, which must hold the current feature's data.
Option Strict Off
Option Explicit On

Imports Common
Imports PCDLRN
Imports Common.BasisKlassen
Imports Common.ProcessINSFile

Namespace WriteFeaturesToPP
Module Module_WriteMoves
    '
    Public Sub Move_ToApproachHit_ByOffset(ByRef cmd As Command,
                                           ByVal curCSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature,
                                           ByVal HitOnFeature As Math.WAI.VectorPoint,
                                           ByVal dOffset As Double)
        '
        Try
            Dim PP As Commands = cmd.Parent
            Dim mFeatureNormalVector As Math.WAI.Vektor3 = m_FeatureNormalVector
            '
            Dim ApproachLine As New Math.WAI.Line(HitOnFeature.Point + (m_Prehit + m_TheoProbeRad) * HitOnFeature.Vector, mFeatureNormalVector)
            '
            Dim ProjectionPlane As New Math.WAI.Plane(m_FeatureCenter + dOffset * mFeatureNormalVector, mFeatureNormalVector)
            '
            Dim PointToApproachFrom As New Math.WAI.Point
            ' For example, hit (0,0,0) with vector (1,0,0), prehit 2 and radius 1 gives the line
            ' point (3,0,0). With center (0,0,0), normal (0,0,1) and offset 10 the plane is z=10,
            ' so the result is (3,0,10).
            PointToApproachFrom = Math.WAI.Structures.Point3.IntersectLinePlane(ApproachLine, ProjectionPlane)
            '
            Dim PDataConv As PointData = Math.WAI.Structures.Point3.CreatePointData(PointToApproachFrom)
            ' The intersection is still in CAD coordinates, so it is moved forward through the
            ' CAD-to-part matrix before the values are written.
            m_CadToPartDMISMatrix.TransformDataForward(PDataConv, , ENUM_PLANE_TYPE.ENUM_PLANE_XY)
            PointToApproachFrom = Math.WAI.Structures.Point3.ConvertPointData(PDataConv)
            '
            cmd = PP.Add(OBTYPE.ob_MoveAbs, True)
            Call Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            ' The coordinates are written as text with ten decimals, which keeps the computed
            ' precision in the move command.
            cmd.PutText(PointToApproachFrom.X.ToString("F10"), ENUM_FIELD_TYPES.DPO_XVALUE, 0)
            cmd.PutText(PointToApproachFrom.Y.ToString("F10"), ENUM_FIELD_TYPES.DPO_YVALUE, 0)
            cmd.PutText(PointToApproachFrom.Z.ToString("F10"), ENUM_FIELD_TYPES.DPO_ZVALUE, 0)
            ' Moving the insertion point after the new move puts the next command behind it.
            PP.InsertionPointAfter(cmd)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_WriteMoves - Move_ToApproachHit_ByOffset", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

End Module
End Namespace
