' PCDLRN stand-in: the field, toggle and command-type codes that Common.WriteToPCD (008) names
' beyond those written for the other callers. Each code is given as the stand-in's own enum
' member of the same meaning where one exists (an ID field as ENUM_FIELD_TYPES.ID, so the command
' takes the ID), else as a field number of its own, so every field keeps its value apart.

Namespace PCDLRN

    ''' Field codes of the constructions written by Schreibe_DMISLikeToPP (PTA* text fields,
    ''' PT* toggle fields), of the constructions of ClsWritePCDCommandsFromOPR (PCD_FIELD_*) and
    ''' the teach evaluation of constructed features.
    Partial Public Module WriteToPCDFieldCodes
        Public Const PTA2 As ENUM_FIELD_TYPES = ENUM_FIELD_TYPES.ID
        Public Const PTA3 As ENUM_FIELD_TYPES = ENUM_FIELD_TYPES.REF_ID
        Public Const PTA7 As ENUM_FIELD_TYPES = CType(10007, ENUM_FIELD_TYPES)
        Public Const PTA8 As ENUM_FIELD_TYPES = CType(10008, ENUM_FIELD_TYPES)
        Public Const PTA9 As ENUM_FIELD_TYPES = CType(10009, ENUM_FIELD_TYPES)
        Public Const PTA10 As ENUM_FIELD_TYPES = CType(10010, ENUM_FIELD_TYPES)
        Public Const PTA11 As ENUM_FIELD_TYPES = CType(10011, ENUM_FIELD_TYPES)
        Public Const PTA12 As ENUM_FIELD_TYPES = CType(10012, ENUM_FIELD_TYPES)
        Public Const PTA13 As ENUM_FIELD_TYPES = CType(10013, ENUM_FIELD_TYPES)
        Public Const PTA14 As ENUM_FIELD_TYPES = CType(10014, ENUM_FIELD_TYPES)
        Public Const PTA15 As ENUM_FIELD_TYPES = CType(10015, ENUM_FIELD_TYPES)
        Public Const PTA16 As ENUM_FIELD_TYPES = CType(10016, ENUM_FIELD_TYPES)
        Public Const PTA17 As ENUM_FIELD_TYPES = CType(10017, ENUM_FIELD_TYPES)
        Public Const PTA18 As ENUM_FIELD_TYPES = CType(10018, ENUM_FIELD_TYPES)
        Public Const PTA22 As ENUM_FIELD_TYPES = CType(10022, ENUM_FIELD_TYPES)
        Public Const PTA23 As ENUM_FIELD_TYPES = CType(10023, ENUM_FIELD_TYPES)
        Public Const PTA24 As ENUM_FIELD_TYPES = CType(10024, ENUM_FIELD_TYPES)
        Public Const PTA25 As ENUM_FIELD_TYPES = CType(10025, ENUM_FIELD_TYPES)
        Public Const PTA26 As ENUM_FIELD_TYPES = CType(10026, ENUM_FIELD_TYPES)
        Public Const PTA27 As ENUM_FIELD_TYPES = CType(10027, ENUM_FIELD_TYPES)
        Public Const PTA36 As ENUM_FIELD_TYPES = CType(10036, ENUM_FIELD_TYPES)
        Public Const PTA310 As ENUM_FIELD_TYPES = CType(10310, ENUM_FIELD_TYPES)
        Public Const PTA311 As ENUM_FIELD_TYPES = CType(10311, ENUM_FIELD_TYPES)
        Public Const PTA312 As ENUM_FIELD_TYPES = CType(10312, ENUM_FIELD_TYPES)
        Public Const PTA313 As ENUM_FIELD_TYPES = CType(10313, ENUM_FIELD_TYPES)
        Public Const PTA314 As ENUM_FIELD_TYPES = CType(10314, ENUM_FIELD_TYPES)
        Public Const PTA315 As ENUM_FIELD_TYPES = CType(10315, ENUM_FIELD_TYPES)
        Public Const PT39 As ENUM_FIELD_TYPES = CType(11039, ENUM_FIELD_TYPES)
        Public Const PT40 As ENUM_FIELD_TYPES = CType(11040, ENUM_FIELD_TYPES)
        Public Const PT50 As ENUM_FIELD_TYPES = CType(11050, ENUM_FIELD_TYPES)
        Public Const PT65 As ENUM_FIELD_TYPES = CType(11065, ENUM_FIELD_TYPES)
        Public Const PT131 As ENUM_FIELD_TYPES = CType(11131, ENUM_FIELD_TYPES)
        Public Const PT185 As ENUM_FIELD_TYPES = CType(11185, ENUM_FIELD_TYPES)
        Public Const PT794 As ENUM_FIELD_TYPES = CType(11794, ENUM_FIELD_TYPES)

        Public Const PCD_FIELD_TARGET_FEATURE_1 As ENUM_FIELD_TYPES = ENUM_FIELD_TYPES.FIELD_FEAT_1
        Public Const PCD_FIELD_DFXON As ENUM_FIELD_TYPES = CType(12001, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_TARGET_CREATE_POINT As ENUM_FIELD_TYPES = CType(12002, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_FEATURE_X As ENUM_FIELD_TYPES = CType(12003, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_FEATURE_Y As ENUM_FIELD_TYPES = CType(12004, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_FEATURE_Z As ENUM_FIELD_TYPES = CType(12005, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_FEATURE_D As ENUM_FIELD_TYPES = CType(12006, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_FEATURE_L As ENUM_FIELD_TYPES = CType(12007, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_FEATURE_DTX As ENUM_FIELD_TYPES = CType(12008, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_FEATURE_DTY As ENUM_FIELD_TYPES = CType(12009, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_FEATURE_DTZ As ENUM_FIELD_TYPES = CType(12010, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_FEATURE_DTD As ENUM_FIELD_TYPES = CType(12011, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_FEATURE_DTL As ENUM_FIELD_TYPES = CType(12012, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_FTYPE As ENUM_FIELD_TYPES = CType(12013, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_FTYPE_CAD As ENUM_FIELD_TYPES = CType(12014, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_LEFT_SIDE_ASSIGNMENT As ENUM_FIELD_TYPES = CType(12015, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_RIGHT_SIDE_ASSIGNMENT As ENUM_FIELD_TYPES = CType(12016, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_NOMINAL_I As ENUM_FIELD_TYPES = CType(12017, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_NOMINAL_J As ENUM_FIELD_TYPES = CType(12018, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_NOMINAL_K As ENUM_FIELD_TYPES = CType(12019, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_NOMINAL_NX As ENUM_FIELD_TYPES = CType(12020, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_NOMINAL_NY As ENUM_FIELD_TYPES = CType(12021, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_NOMINAL_NZ As ENUM_FIELD_TYPES = CType(12022, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_PARTPLANE_AUTO_TOGGLE As ENUM_FIELD_TYPES = CType(12023, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_CREATE_VECTOR_CALCULATED_BY_AVG_PLANE As ENUM_FIELD_TYPES = CType(12024, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_PLANE_ROTATION_DIRECTION As ENUM_FIELD_TYPES = CType(12025, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_LENGTH_COMPENSATING As ENUM_FIELD_TYPES = CType(12026, ENUM_FIELD_TYPES)
        Public Const PCD_FIELD_DCLS_MODE As ENUM_FIELD_TYPES = CType(12027, ENUM_FIELD_TYPES)

        Public Const FCMD_TEACH As EVALUATION_TYPES = EVALUATION_TYPES.EvalPlanFeatureMeasurePoint
    End Module

    ''' Command types of the slots and planes written by Schreibe_DMISLikeToPP's Festfit3D and Sollebene2 writers.
    Partial Public NotInheritable Class COMNA
        Public Const CONRS As OBTYPE = OBTYPE.ROUND_SLOT_CONST_SLOT_FEAT
        Public Const CORBSL As OBTYPE = OBTYPE.RECT_SLOT_CONST_SLOT_FEAT
        Public Const COTPRJ As OBTYPE = OBTYPE.kLine
        Public Const CO_PTON As OBTYPE = OBTYPE.PIERCE_RP_ON_PLNE_CONST_FEAT
        Public Const CONPLN As OBTYPE = OBTYPE.kPlane
        Public Const CONOPL As OBTYPE = OBTYPE.ob_cons_projpt
    End Class

    ''' Toggle values of the auto-feature fields set by Schreibe_DMISLikeToPP's Schreibe_AutoVectorFeature writers.
    Partial Public NotInheritable Class Cmd_Toggles
        Public Const PCD_TOG_NO As Integer = 0
        Public Const PCD_SYMBOL_NO As Integer = 0
        Public Const PCD_MA_COORD As Integer = 1
        Public Const PCD_FEAT_ANGLE As Integer = 1
        Public Const PCD_BESTFIT_LS As Integer = 1
        Public Const PCD_VECT_BASED_ONE_PT As Integer = 1
        Public Const PCD_VECT_BASED_TWO_PTS As Integer = 2
    End Class

    ''' Command types by which Schreibe_DMISLikeToPP's Schreibe_*Command writers copy toolkit-internal commands.
    Partial Public NotInheritable Class CMD_TypeConstants
        Public Const CMD_START_ALIGN As OBTYPE = OBTYPE.START_ALIGN
        Public Const CMD_END_ALIGN As OBTYPE = OBTYPE.END_ALIGN
        Public Const CMD_LEVEL_ALIGN As OBTYPE = OBTYPE.LEVEL_ALIGN
        Public Const CMD_ROT_ALIGN As OBTYPE = OBTYPE.ROTATE_ALIGN
        Public Const CMD_ROTOFF_ALIGN As OBTYPE = OBTYPE.ROTATEOFF_ALIGN
        Public Const CMD_TRANS_ALIGN As OBTYPE = OBTYPE.TRANS_ALIGN
        Public Const CMD_TRANSOFF_ALIGN As OBTYPE = OBTYPE.TRANSOFF_ALIGN
        Public Const CMD_RECALL_ALIGN As OBTYPE = OBTYPE.RECALL_ALIGN
        Public Const CMD_PREHIT_DISTANCE As OBTYPE = OBTYPE.PREHIT_DISTANCE
        Public Const CMD_RETRACT_DISTANCE As OBTYPE = OBTYPE.RETRACT_DISTANCE
        Public Const CMD_COMMENT As OBTYPE = OBTYPE.COMMENTCMD
        Public Const CMD_DIMENSION_START_LOCATION As OBTYPE = OBTYPE.DIMENSION_START_LOCATION
        Public Const CMD_DIMENSION_END_LOCATION As OBTYPE = OBTYPE.DIMENSION_END_LOCATION
        Public Const CMD_DIMENSION_X As OBTYPE = OBTYPE.DIMENSION_X_LOCATION
        Public Const CMD_DIMENSION_Y As OBTYPE = OBTYPE.DIMENSION_Y_LOCATION
        Public Const CMD_DIMENSION_Z As OBTYPE = OBTYPE.DIMENSION_Z_LOCATION
        Public Const CMD_DIMENSION_D As OBTYPE = OBTYPE.DIMENSION_D_LOCATION
        Public Const CMD_DIMENSION_LINE As OBTYPE = OBTYPE.DIMENSION_L_LOCATION
        Public Const CMD_DIMENSION_TANGENT_PLANE As OBTYPE = OBTYPE.DIMENSION_T_LOCATION
        Public Const CMD_DIMENSION_ROUND_TRACE As OBTYPE = OBTYPE.DIMENSION_RT_LOCATION
        Public Const CMD_DECISION_ASSIGNMENT As OBTYPE = OBTYPE.ASSIGNMENT
        Public Const CMD_DECISION_CONDITIONAL_GOTO As OBTYPE = OBTYPE.cIF_GOTO_CMD
        Public Const CMD_DECISION_GOTO As OBTYPE = OBTYPE.GOTO_STMT
        Public Const CMD_DECISION_LABEL_DEF As OBTYPE = OBTYPE.LABEL
        Public Const CMD_ONERROR As OBTYPE = OBTYPE.ON_ERROR
    End Class

End Namespace
