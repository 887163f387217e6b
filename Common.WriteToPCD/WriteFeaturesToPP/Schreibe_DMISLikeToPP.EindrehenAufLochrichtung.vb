' Writes an alignment that turns the part coordinate system onto a hole's direction, plus a
' variant that levels onto a plane. The first function maps the stored feature centre, normal,
' orientation and plane normal from CAD into part coordinates through m_CadToPartDMISMatrix. It
' places three generic features at that centre, then builds an alignment that levels, rotates and
' translates onto them. The second function reads module state the first writes: two of the
' feature IDs and the rotate axis, so the first must run before it. Each function ends by
' reloading m_CadToPartDMISMatrix from its new alignment, so later transforms use the new system.
Imports Common.ProcessThePPCommands
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports PCDLRN
Imports Common.ProcessIPDFile
Imports Common.Math.WAI
Imports Common.Math.WAI.Structures

Namespace WriteFeaturesToPP
Partial Public Module Schreibe_DMISLikeToPP
    ''' <summary>
    ''' Adds three generic features and a full alignment after cmd. Because cmd is ByRef, the
    ''' caller's cmd points at the END_ALIGN command afterwards. Returns the orientation feature's
    ''' ID, or an empty string if any step throws, since ret is only assigned after the last command
    ''' is added.
    ''' </summary>
    Public Function Schreibe_Ausrichtung_EindrehenÜberGenericFeaturesAufLochrichtung_DMISLike(ByRef cmd As PCDLRN.Command, ByRef curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature) As String
        Dim ret As String = String.Empty
        Try
            Schreibe_KommentarNoReport(cmd, "$$ EINDREHEN IN SOLLAGE", curCSVFeature.ArmAssignment)

            ' Every new command goes into the collection that owns the incoming cmd.
            Dim cmds As Commands = cmd.Parent
            Dim Normalvector As New Common.Math.WAI.Vektor3
            Dim Orientvector As New Common.Math.WAI.Vektor3
            Dim TargetPlaneNormalvector As New Common.Math.WAI.Vektor3
            Dim TargetPoint As New Common.Math.WAI.Point
            ' These transforms use the currently stored matrix. It is overwritten near the end of
            ' this function, so they must run before that.
            Normalvector = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureNormalVector)
            Orientvector = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureOrientVector)
            TargetPoint = Transform_PointForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureCenter)
            TargetPlaneNormalvector = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_PlaneNormalVector)

            'normalized
            Normalvector = Common.Math.WAI.Structures.Vektor3.Normalize(Normalvector)
            Orientvector = Common.Math.WAI.Structures.Vektor3.Normalize(Orientvector)
            TargetPlaneNormalvector = Common.Math.WAI.Structures.Vektor3.Normalize(TargetPlaneNormalvector)

            ' First generic feature: the hole centre with the hole normal. Its ID is the reference
            ' for the level step and for all three translations below.
            cmd = cmds.Add(OBTYPE.CONST_GEN_FEAT, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.ID = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE)
            cmd.Marked = True
            cmd.PutText(TargetPoint.X.ToString(F), ENUM_FIELD_TYPES.THEO_X, 0)
            cmd.PutText(TargetPoint.Y.ToString(F), ENUM_FIELD_TYPES.THEO_Y, 0)
            cmd.PutText(TargetPoint.Z.ToString(F), ENUM_FIELD_TYPES.THEO_Z, 0)

            ' The measured fields get the same numbers as the nominal ones, so the feature holds
            ' the target position without any probing.
            cmd.PutText(TargetPoint.X.ToString(F), ENUM_FIELD_TYPES.MEAS_X, 0)
            cmd.PutText(TargetPoint.Y.ToString(F), ENUM_FIELD_TYPES.MEAS_Y, 0)
            cmd.PutText(TargetPoint.Z.ToString(F), ENUM_FIELD_TYPES.MEAS_Z, 0)

            cmd.PutText(Normalvector.I.ToString(F), ENUM_FIELD_TYPES.THEO_I, 0)
            cmd.PutText(Normalvector.J.ToString(F), ENUM_FIELD_TYPES.THEO_J, 0)
            cmd.PutText(Normalvector.K.ToString(F), ENUM_FIELD_TYPES.THEO_K, 0)

            cmd.PutText(TargetPoint.X.ToString(F), ENUM_FIELD_TYPES.TARG_X, 0)
            cmd.PutText(TargetPoint.Y.ToString(F), ENUM_FIELD_TYPES.TARG_Y, 0)
            cmd.PutText(TargetPoint.Z.ToString(F), ENUM_FIELD_TYPES.TARG_Z, 0)

            cmd.PutText(TargetPoint.X.ToString(F), ENUM_FIELD_TYPES.CAD_X, 0)
            cmd.PutText(TargetPoint.Y.ToString(F), ENUM_FIELD_TYPES.CAD_Y, 0)
            cmd.PutText(TargetPoint.Z.ToString(F), ENUM_FIELD_TYPES.CAD_Z, 0)

            cmd.PutText(Normalvector.I.ToString(F), ENUM_FIELD_TYPES.TARG_I, 0)
            cmd.PutText(Normalvector.J.ToString(F), ENUM_FIELD_TYPES.TARG_J, 0)
            cmd.PutText(Normalvector.K.ToString(F), ENUM_FIELD_TYPES.TARG_K, 0)

            ' All three generic features get identical toggles; only the vector written into them
            ' differs.
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.GENERIC_TYPE, 0)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.GENERIC_ALIGN_DEPENDENT, 0)

            cmd.SetToggleString(1, ENUM_FIELD_TYPES.POLR_RECT, 0)

            cmd.ReDraw()
            ' Kept in module state for the level and translation commands below.
            m_GenericFeatureNormalID = cmd.ID

            ' Second generic feature carries the plane normal. This function never references it.
            ' Its ID is stored for Schreibe_Ausrichtung_EindrehenInsPlaneKS, which levels on it.
            cmd = cmds.Add(OBTYPE.CONST_GEN_FEAT, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            cmd.PutText(GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE), ENUM_FIELD_TYPES.ID, 0)

            cmd.PutText(TargetPoint.X.ToString(F), ENUM_FIELD_TYPES.THEO_X, 0)
            cmd.PutText(TargetPoint.Y.ToString(F), ENUM_FIELD_TYPES.THEO_Y, 0)
            cmd.PutText(TargetPoint.Z.ToString(F), ENUM_FIELD_TYPES.THEO_Z, 0)

            cmd.PutText(TargetPoint.X.ToString(F), ENUM_FIELD_TYPES.MEAS_X, 0)
            cmd.PutText(TargetPoint.Y.ToString(F), ENUM_FIELD_TYPES.MEAS_Y, 0)
            cmd.PutText(TargetPoint.Z.ToString(F), ENUM_FIELD_TYPES.MEAS_Z, 0)

            cmd.PutText(TargetPlaneNormalvector.I.ToString(F), ENUM_FIELD_TYPES.THEO_I, 0)
            cmd.PutText(TargetPlaneNormalvector.J.ToString(F), ENUM_FIELD_TYPES.THEO_J, 0)
            cmd.PutText(TargetPlaneNormalvector.K.ToString(F), ENUM_FIELD_TYPES.THEO_K, 0)

            cmd.PutText(TargetPoint.X.ToString(F), ENUM_FIELD_TYPES.TARG_X, 0)
            cmd.PutText(TargetPoint.Y.ToString(F), ENUM_FIELD_TYPES.TARG_Y, 0)
            cmd.PutText(TargetPoint.Z.ToString(F), ENUM_FIELD_TYPES.TARG_Z, 0)

            cmd.PutText(TargetPoint.X.ToString(F), ENUM_FIELD_TYPES.CAD_X, 0)
            cmd.PutText(TargetPoint.Y.ToString(F), ENUM_FIELD_TYPES.CAD_Y, 0)
            cmd.PutText(TargetPoint.Z.ToString(F), ENUM_FIELD_TYPES.CAD_Z, 0)

            cmd.PutText(TargetPlaneNormalvector.I.ToString(F), ENUM_FIELD_TYPES.TARG_I, 0)
            cmd.PutText(TargetPlaneNormalvector.J.ToString(F), ENUM_FIELD_TYPES.TARG_J, 0)
            cmd.PutText(TargetPlaneNormalvector.K.ToString(F), ENUM_FIELD_TYPES.TARG_K, 0)

            cmd.SetToggleString(2, ENUM_FIELD_TYPES.GENERIC_TYPE, 0)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.GENERIC_ALIGN_DEPENDENT, 0)

            cmd.SetToggleString(1, ENUM_FIELD_TYPES.POLR_RECT, 0)

            cmd.ReDraw()
            m_GenericPlaneNormalID = cmd.ID

            ' Third generic feature carries the orientation vector and is the reference for the
            ' rotate step.
            cmd = cmds.Add(OBTYPE.CONST_GEN_FEAT, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            cmd.PutText(GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE), ENUM_FIELD_TYPES.ID, 0)

            cmd.PutText(TargetPoint.X.ToString(F), ENUM_FIELD_TYPES.THEO_X, 0)
            cmd.PutText(TargetPoint.Y.ToString(F), ENUM_FIELD_TYPES.THEO_Y, 0)
            cmd.PutText(TargetPoint.Z.ToString(F), ENUM_FIELD_TYPES.THEO_Z, 0)

            cmd.PutText(TargetPoint.X.ToString(F), ENUM_FIELD_TYPES.MEAS_X, 0)
            cmd.PutText(TargetPoint.Y.ToString(F), ENUM_FIELD_TYPES.MEAS_Y, 0)
            cmd.PutText(TargetPoint.Z.ToString(F), ENUM_FIELD_TYPES.MEAS_Z, 0)

            cmd.PutText(Orientvector.I.ToString(F), ENUM_FIELD_TYPES.THEO_I, 0)
            cmd.PutText(Orientvector.J.ToString(F), ENUM_FIELD_TYPES.THEO_J, 0)
            cmd.PutText(Orientvector.K.ToString(F), ENUM_FIELD_TYPES.THEO_K, 0)

            cmd.PutText(TargetPoint.X.ToString(F), ENUM_FIELD_TYPES.TARG_X, 0)
            cmd.PutText(TargetPoint.Y.ToString(F), ENUM_FIELD_TYPES.TARG_Y, 0)
            cmd.PutText(TargetPoint.Z.ToString(F), ENUM_FIELD_TYPES.TARG_Z, 0)

            cmd.PutText(TargetPoint.X.ToString(F), ENUM_FIELD_TYPES.CAD_X, 0)
            cmd.PutText(TargetPoint.Y.ToString(F), ENUM_FIELD_TYPES.CAD_Y, 0)
            cmd.PutText(TargetPoint.Z.ToString(F), ENUM_FIELD_TYPES.CAD_Z, 0)

            cmd.PutText(Orientvector.I.ToString(F), ENUM_FIELD_TYPES.TARG_I, 0)
            cmd.PutText(Orientvector.J.ToString(F), ENUM_FIELD_TYPES.TARG_J, 0)
            cmd.PutText(Orientvector.K.ToString(F), ENUM_FIELD_TYPES.TARG_K, 0)

            cmd.SetToggleString(2, ENUM_FIELD_TYPES.GENERIC_TYPE, 0)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.GENERIC_ALIGN_DEPENDENT, 0)

            cmd.SetToggleString(1, ENUM_FIELD_TYPES.POLR_RECT, 0)

            cmd.ReDraw()
            m_GenericFeatureOrientID = cmd.ID

            ' The rotate axis is derived from the transformed, normalized orientation vector. It
            ' is stored in module state and reused by the second function without being
            ' recomputed.
            m_FeaturePCDRotateAxis = Common.Math.WAI.Structures.Vektor3.GetPCDRotateAxisForVW(Orientvector, Nothing)

            ' The string returned by the GETSETTING expression is written as the REF_ID entry at
            ' index 1. The command's UID is saved so it can be found again once the alignment is
            ' complete.
            cmd = cmds.Add(OBTYPE.START_ALIGN, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            cmd.PutText(GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG), ENUM_FIELD_TYPES.ID, 0)
            Dim variable As Variable
            variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
            cmd.PutText(variable.StringValue, ENUM_FIELD_TYPES.REF_ID, 1)
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.ALIGN_LIST, 0)
            cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

            cmd = cmds.Add(OBTYPE.ALIGN_LEVEL, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            ' Axis values are offset by one to form the toggle index; a level axis of 2, for
            ' example, selects toggle 3. m_FeaturePCDLevelAxis is read here but not assigned in
            ' this file.
            cmd.SetToggleString(m_FeaturePCDLevelAxis + 1, ENUM_FIELD_TYPES.AXIS, 0)
            cmd.PutText(m_GenericFeatureNormalID, ENUM_FIELD_TYPES.REF_ID, 0)

            cmd = cmds.Add(OBTYPE.ALIGN_ROTATE, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.SetToggleString(m_FeaturePCDRotateAxis + 1, ENUM_FIELD_TYPES.AXIS, 1)
            cmd.SetToggleString(m_FeaturePCDLevelAxis + 1, ENUM_FIELD_TYPES.AXIS, 2)
            cmd.PutText(m_GenericFeatureOrientID, ENUM_FIELD_TYPES.REF_ID, 0)

            ' The three translations use axis toggles 2, 3 and then 1. All of them reference the
            ' hole-normal feature, whose point is the transformed hole centre.
            cmd = cmds.Add(OBTYPE.ALIGN_TRANS, True)
            cmd.Marked = True
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.AXIS, 0)
            cmd.PutText(m_GenericFeatureNormalID, ENUM_FIELD_TYPES.REF_ID, 0)

            cmd = cmds.Add(OBTYPE.ALIGN_TRANS, True)
            cmd.Marked = True
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.SetToggleString(3, ENUM_FIELD_TYPES.AXIS, 0)
            cmd.PutText(m_GenericFeatureNormalID, ENUM_FIELD_TYPES.REF_ID, 0)

            cmd = cmds.Add(OBTYPE.ALIGN_TRANS, True)
            cmd.Marked = True
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.AXIS, 0)
            cmd.PutText(m_GenericFeatureNormalID, ENUM_FIELD_TYPES.REF_ID, 0)

            ' The UID of END_ALIGN is captured so cmd can be pointed back at it after the start
            ' command has been revisited.
            cmd = cmds.Add(OBTYPE.END_ALIGN, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            Dim aluUid As New oCmdUid

            cmd.GetUniqueID(aluUid.Hi, aluUid.Lo)

            ' The START_ALIGN command is fetched again to read the finished alignment's matrix.
            ' That matrix replaces m_CadToPartDMISMatrix for every later transform in the module.
            cmd = cmds.FindByUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)
            m_CadToPartDMISMatrix = cmd.AlignmentCommand.CadToPartMatrix
            cmd.ReDraw()

            ' cmd is left on END_ALIGN so the caller keeps appending after the alignment.
            cmd = cmds.FindByUniqueID(aluUid.Hi, aluUid.Lo)
            ret = m_GenericFeatureOrientID
        Catch ex As Exception
            ' The exception is reported and the still-empty ret is returned. Commands added before
            ' the failure remain in the collection.
            GenericExeptionMessage(ex, "Schreibe_Ausrichtung_EindrehenÜberGenericFeaturesAufLochrichtung_DMISLike")
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Adds a second alignment that levels on the plane-normal feature and rotates on the
    ''' orientation feature, with no translation step and no new features. It depends on
    ''' m_GenericPlaneNormalID, m_GenericFeatureOrientID and m_FeaturePCDRotateAxis from the first
    ''' function. Called first, it gets whatever those fields already hold.
    ''' </summary>
    Public Function Schreibe_Ausrichtung_EindrehenInsPlaneKS(ByRef cmd As PCDLRN.Command, ByRef curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature) As String
        Dim ret As String = String.Empty
        Try
            Dim cmds As Commands = cmd.Parent
            ' This start command is built the same way as in the first function and also replaces
            ' m_LastAlignmentUID.
            cmd = cmds.Add(OBTYPE.START_ALIGN, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            cmd.PutText(GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG), ENUM_FIELD_TYPES.ID, 0)
            Dim variable As Variable
            variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
            cmd.PutText(variable.StringValue, ENUM_FIELD_TYPES.REF_ID, 1)
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.ALIGN_LIST, 0)
            cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

            cmd = cmds.Add(OBTYPE.ALIGN_LEVEL, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            cmd.SetToggleString(m_FeaturePCDLevelAxis + 1, ENUM_FIELD_TYPES.AXIS, 0)
            ' Leveling uses the plane normal here instead of the hole normal; the axis toggle is
            ' derived the same way.
            cmd.PutText(m_GenericPlaneNormalID, ENUM_FIELD_TYPES.REF_ID, 0)

            ' The rotation is set up exactly as in the first function, on the same orientation
            ' feature and axes.
            cmd = cmds.Add(OBTYPE.ALIGN_ROTATE, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.SetToggleString(m_FeaturePCDRotateAxis + 1, ENUM_FIELD_TYPES.AXIS, 1)
            cmd.SetToggleString(m_FeaturePCDLevelAxis + 1, ENUM_FIELD_TYPES.AXIS, 2)
            cmd.PutText(m_GenericFeatureOrientID, ENUM_FIELD_TYPES.REF_ID, 0)

            ' As before, the end command's UID is kept so cmd can be left on it.
            cmd = cmds.Add(OBTYPE.END_ALIGN, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            Dim aluUid As New oCmdUid
            cmd.GetUniqueID(aluUid.Hi, aluUid.Lo)

            ' Reloads m_CadToPartDMISMatrix from this alignment, so following transforms use the
            ' plane-levelled system.
            cmd = cmds.FindByUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)
            m_CadToPartDMISMatrix = cmd.AlignmentCommand.CadToPartMatrix
            cmd.ReDraw()

            cmd = cmds.FindByUniqueID(aluUid.Hi, aluUid.Lo)
            ' Returns the orientation feature ID from the first function, not an ID created here.
            ret = m_GenericFeatureOrientID
        Catch ex As Exception
            ' On failure the error is reported and an empty string is returned, as in the first
            ' function.
            GenericExeptionMessage(ex, "Schreibe_Ausrichtung_EindrehenInsPlaneKS")
        End Try
        Return ret
    End Function
End Module
End Namespace
