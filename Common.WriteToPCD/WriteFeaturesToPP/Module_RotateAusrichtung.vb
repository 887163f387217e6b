' Computes how far the current alignment must be turned about a chosen axis so that the probe
' shank points along the feature's orientation, and writes that rotation into the part program. It
' walks backwards from the given command to the nearest active-tip command for the feature's arm
' and reads that tip's shank vector. It projects the shank into the feature plane and measures the
' signed angle to the module-level feature orientation vector, so that vector and the feature
' normal must be set before the call. It stores the angle on the feature and then writes three
' commands: a new alignment, an axis-rotation offset and an auto-alignment command.
Imports Common
Imports PCDLRN
Imports Common.Math
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports Common.Math.WAI.Vektor3
Imports Common.PCDWrapper
Imports Common.Math.WAI
Imports Common.ProcessINSFile.ProcessINSFile

Namespace WriteFeaturesToPP
Public Module Module_RotateAusrichtung

    ''' <summary>
    ''' Ausrichtung wird um Achse Rotiert um Winkel Offset so das die Tastspitze 
    ''' in folgende Richtung zeigt die gewünscht wird.
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <param name="curRotateAxisAbout"></param>
    ''' <param name="curCSVFeature"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Schreibe_RotationDesAchsensytemsAufTastspitze(ByRef cmd As Command, _
                                                              curRotateAxisAbout As ENUM_AXIS_TYPE, _
                                                              curCSVFeature As ClsCSVFeature) As Boolean

        ' Stays False when the Catch block reports an exception; only the end of the Try block
        ' returns True.
        Schreibe_RotationDesAchsensytemsAufTastspitze = False

        Try

            Dim langVar As Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
            ' These are the two reference IDs the new alignment recalls: the setting string and
            ' the current alignment ID.
            Dim tstr As String() = {langVar.StringValue, GetCurrentAlignmentID(curCSVFeature)}
            m_AlignmentID_LearnMode = GetNextID(curCSVFeature, ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

            Schreibe_KommentarNoReport(cmd, "$$ ROTATION DES ACHSENSYSTEMS AUF TASTSPITZE", curCSVFeature.ArmAssignment)


            Dim prn As Commands = cmd.Parent
            Dim AxisSystemOffsetVector As New WAI.Vektor3
            Dim newFeatureOrientation As WAI.Vektor3 = New WAI.Vektor3(curCSVFeature.I, curCSVFeature.J, curCSVFeature.K).Normalize
            ' Get ToolAxis or Tip orientation for Point Align
            Dim curUID As New ClsUID(cmd)

            ' Steps cmd backwards until Prev returns False or an active-tip command's arm flag
            ' matches the feature's arm assignment, so cmd no longer points at the original
            ' command afterwards.
            Dim curAT As ActiveTip = Nothing
            Do
                If Not cmd.Prev() Then Exit Do
                Dim tstID = New ClsUID(cmd)
                If cmd.IsActiveTip Then
                    If cmd.MasterArm AndAlso curCSVFeature.ArmAssignment = ENUM_ARMASSIGNMENT.ENUM_ARM_ACTIVE Then
                        curAT = cmd.ActiveTipCommand
                        Exit Do
                    ElseIf cmd.SlaveArm AndAlso curCSVFeature.ArmAssignment = ENUM_ARMASSIGNMENT.ENUM_ARM_MOBIL Then
                        curAT = cmd.ActiveTipCommand
                        Exit Do
                    End If
                End If
            Loop

            prn.InsertionPointAfter(cmd)
            ' Without a matching tip, the shank vector keeps its constructed value and the angle
            ' below is built from that.
            If Not curAT Is Nothing Then
                curAT.GetShankVector(AxisSystemOffsetVector.I, AxisSystemOffsetVector.J, AxisSystemOffsetVector.K)
                Dim tid = curAT.TipID
                curAT.TipID = tid
                curAT.GetShankVector(AxisSystemOffsetVector.I, AxisSystemOffsetVector.J, AxisSystemOffsetVector.K)
                cmd.ReDraw()
            End If

            prn.InsertionPointAfter(cmd)
            Dim newShankVektor As WAI.Vektor3 = New Vektor3(AxisSystemOffsetVector.I, AxisSystemOffsetVector.J, AxisSystemOffsetVector.K)

            'Find Ausrichtung and InsertionPoint after
            cmd = prn.FindByUniqueID(curUID.Hi, curUID.Lo)
            ' The backward search moved cmd, so it is looked up again by its saved UID and the new
            ' commands are inserted after the original command.
            prn.InsertionPointAfter(cmd)

            ' The shank goes forward into part coordinates while the feature vectors go backward,
            ' then the shank is projected onto the plane normal to the feature normal so both
            ' vectors lie in that plane before the angle is measured.
            Dim lastVectorForAxisRotation As WAI.Vektor3 =
                WAI.Vektor3.TransformCadToPart.VectorForward(cmd, newShankVektor)
            Dim projectedVektorTip As New WAI.Vektor3
            Dim vectorFeatureNormal As New WAI.Vektor3
            vectorFeatureNormal = WAI.Vektor3.TransformCadToPart.VectorBackward(cmd, m_FeatureNormalVector)
            projectedVektorTip = WAI.Vektor3.TransformCadToPart.VectorBackward(cmd, m_FeatureOrientVector)
            Dim projectedVektorAxis As New WAI.Vektor3
            projectedVektorAxis = WAI.Vektor3.GetOrthoganalProjectedVectorToPlane(lastVectorForAxisRotation, vectorFeatureNormal, True)

            Dim WinkelForPointALign As Double = WAI.Vektor3.WinkelZwischen(projectedVektorTip, projectedVektorAxis)
            Dim dotProduct As Double = 0

            ' The sign comes from the cross-product component along the rotation axis. For Z with
            ' axis (1,0,0) and tip (0,1,0): 0*0 - 1*1 = -1, so an angle of 90 becomes -90.
            Select Case curRotateAxisAbout
                Case ENUM_AXIS_TYPE.ENUM_AXIS_Z_POS, ENUM_AXIS_TYPE.ENUM_AXIS_Z_NEG
                    dotProduct = projectedVektorAxis.J * projectedVektorTip.I - projectedVektorAxis.I * projectedVektorTip.J

                Case ENUM_AXIS_TYPE.ENUM_AXIS_Y_POS, ENUM_AXIS_TYPE.ENUM_AXIS_Y_NEG
                    dotProduct = projectedVektorAxis.I * projectedVektorTip.K - projectedVektorAxis.K * projectedVektorTip.I

                Case ENUM_AXIS_TYPE.ENUM_AXIS_X_POS, ENUM_AXIS_TYPE.ENUM_AXIS_X_NEG

                    dotProduct = projectedVektorAxis.K * projectedVektorTip.J - projectedVektorAxis.J * projectedVektorTip.K


            End Select
            If dotProduct < 0 Then WinkelForPointALign *= -1.0#

            ' Stored on the feature and read back below as the rotation offset.
            curCSVFeature.WinkelToRotateToForStandardParts = WinkelForPointALign

            cmd = prn.Add(OBTYPE.ENUM_OBTYPE_ALIGNMENT, True)
            Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)

            cmd.PutText(m_AlignmentID_LearnMode, ENUM_FIELD_TYPES.ENUM_FT_ID, 0)
            cmd.PutText(tstr(0), ENUM_FIELD_TYPES.ENUM_FT_REF_ID, 1)
            cmd.PutText(tstr(1), ENUM_FIELD_TYPES.ENUM_FT_REF_ID, 2)

            Dim uidCommandAlign1 As New ProcessThePPCommands.ProcessThePPCommands.oCmdUid
            cmd.GetUniqueID(uidCommandAlign1.Hi, uidCommandAlign1.Lo)

            cmd = prn.Add(OBTYPE.ENUM_OBTYPE_AXISROTATION_OFFSET, True)
            Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            Dim alignCmd As AlignCmnd = cmd.AlignmentCommand
            ' The axis toggle is the axis enum value plus one.
            cmd.SetToggleString(1 + curRotateAxisAbout, ENUM_FIELD_TYPES.ENUM_FT_AXIS_TOGGLE, 0)
            alignCmd.Offset = curCSVFeature.WinkelToRotateToForStandardParts

            ' Closes the alignment block; its UID is kept so it can be found again after the
            ' redraw.
            cmd = prn.Add(OBTYPE.ENUM_OBTYPE_AUTO_ALIGNMENT, True)
            Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            Dim uidAuotAlign As New ProcessThePPCommands.ProcessThePPCommands.oCmdUid
            cmd.GetUniqueID(uidAuotAlign.Hi, uidAuotAlign.Lo)

            'Executes
            cmd.ReDraw()
            'Find new Ausrichtungs UID
            cmd = prn.FindByUniqueID(uidAuotAlign.Hi, uidAuotAlign.Lo)


            Return True

        Catch ex As Exception
            GenericExeptionMessage(ex, NameOf(Schreibe_RotationDesAchsensytemsAufTastspitze))
        End Try

    End Function

End Module
End Namespace
