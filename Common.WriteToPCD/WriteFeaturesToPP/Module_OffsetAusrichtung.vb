' Inserts alignments that add a translation offset along a single axis, each built as an alignment
' command, an offset command and an end command. One routine places an offset for a pre-probe. Its
' axis comes from the active probe tip's shank vector, projected onto the plane of the feature
' normal. The other routine shifts along the shared level axis by the feature's thickness offset
' and keeps m_OffsetXML and, optionally, m_CadToPartDMISMatrix in step. The ID of each new
' alignment is kept in m_AlignmentID_LearnMode, and the thickness routine recalls that ID before
' replacing it, which chains the two routines.
Option Strict Off
Option Explicit On

Imports PCDLRN
Imports Common.ProcessINSFile
Imports Common.Math.WAI
Imports Common.ProcessThePPCommands
Imports Common.Math.WAI.Structures
Imports Common.Math.WAI.Calc
Imports Common.PCDWrapper
Namespace WriteFeaturesToPP
Public Module Module_OffsetAusrichtung

	''' <summary>
	''' Returns True only when every command has been added. Any exception is reported and gives
	''' False.
	''' </summary>
	Public Function Schreibe_OffsetAusrichtungFürVorantastung(ByRef cmd As PCDLRN.Command, ByVal curRotateAxisAbout As PCDLRN.ENUM_AXIS_TYPE, _
														   ByVal curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature, _
														   ByVal dOffsetValue As Double) As Boolean

		Dim bOK As Boolean = False

		Try

			Dim strAr = cmd.SolveExpression("GETSETTING(" & Chr(&H22) & "LangStr(57002)" & Chr(&H22) & ")")

			' The alignment recalls the setting string and then the feature's current alignment
			' ID, in that order.
			Dim sTextInputsAusrichtung() As String = New String() {strAr.StringValue, _
																   GetCurrentAlignmentID(curCSVFeature)}

			' Stored in the shared field so a later thickness offset can recall this alignment.
			m_AlignmentID_LearnMode = GetNextID(curCSVFeature, ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

			Dim actCMDs As PCDLRN.Commands
			actCMDs = cmd.Parent

			Dim vecPtrTipVector As New Vektor3

			Dim vecFeatureNormal As Vektor3
			Dim curMasterTipVector As New Vektor3(curCSVFeature.I, curCSVFeature.J, curCSVFeature.K)
			curMasterTipVector = curMasterTipVector.Normalize

			' Remembers the starting command, because the backward search below moves cmd itself.
			Dim uidFeature As New ClsUID(cmd)
			Dim curTip As PCDLRN.ActiveTip

			curTip = Nothing

			' Walks back to the nearest active-tip command on the same arm as the feature. The
			' loop ends when one is found or at the first command.
			Do
				' Walking back stops at the first command, in which case curTip stays Nothing.
				If Not cmd.Prev() Then Exit Do
				If cmd.IsActiveTip Then
					If cmd.MasterArm AndAlso curCSVFeature.ArmAssignment = Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.AA_MASTER Then
						curTip = cmd.ActiveTipCommand
						Exit Do
					ElseIf cmd.SlaveArm AndAlso curCSVFeature.ArmAssignment = Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.AA_SLAVE Then
						curTip = cmd.ActiveTipCommand
						Exit Do
					End If
				End If
			Loop

			' With no tip found, vecPtrTipVector keeps the value it got from New Vektor3.
			If curTip IsNot Nothing Then
				curTip.GetShankVector(vecPtrTipVector.I, vecPtrTipVector.J, vecPtrTipVector.K)
			End If

			actCMDs.InsertionPointAfter(cmd)

			Dim vektorMasterTippCAD As New Vektor3(vecPtrTipVector.I, vecPtrTipVector.J, vecPtrTipVector.K)
			Dim vecMasterTip_PartKS As Vektor3
			' The shank vector passes through the coordinate system at the tip command. After cmd
			' returns to the feature, it passes back through the system there, so the vector ends
			' up in the frame in force at the feature.
			vecMasterTip_PartKS = Transform.PARTtoCAD(cmd, vektorMasterTippCAD)

			cmd = actCMDs.FindByUniqueID(uidFeature.Hi, uidFeature.Lo)
			actCMDs.InsertionPointAfter(cmd)

			Dim vecMasterTip_CadKS As Vektor3
			vecMasterTip_CadKS = Transform.CADtoPART(cmd, vecMasterTip_PartKS)

			Dim vecRotationAxis As New Vektor3
			Select Case curMasterTipVector.GetPCDLevelAxisForVW(False)
				Case PCDLRN.ENUM_AXIS_TYPE.X_AXIS, PCDLRN.ENUM_AXIS_TYPE.MINUS_X_AXIS
					vecRotationAxis = New Vektor3(1, 0, 0)
				Case PCDLRN.ENUM_AXIS_TYPE.Y_AXIS, PCDLRN.ENUM_AXIS_TYPE.MINUS_Y_AXIS
					vecRotationAxis = New Vektor3(0, 1, 0)
				Case PCDLRN.ENUM_AXIS_TYPE.Z_AXIS, PCDLRN.ENUM_AXIS_TYPE.MINUS_Z_AXIS
					vecRotationAxis = New Vektor3(0, 0, 1)
			End Select

			vecFeatureNormal = Transform.CADtoPART(cmd, m_FeatureNormalVector)

			Dim vecProjectedTip As New Vektor3
			' Removes the component along the feature normal. For example, with normal (0,0,1) and
			' tip (0.6,0,0.8), the projection is (0.6,0,0), so the offset axis lies in the feature
			' plane.
			vecProjectedTip = vecMasterTip_CadKS.GetOrthoganalProjectedVectorToPlane(vecFeatureNormal, True)
			Dim iAxisOff As PCDLRN.ENUM_AXIS_TYPE = vecProjectedTip.GetPCDLevelAxisForVW(False)

			cmd = actCMDs.Add(OBTYPE.OB_TYPE_ALIGNIT, True)
			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
			cmd.PutText(m_AlignmentID_LearnMode, PCDLRN.ENUM_FIELD_TYPES.SN_TEXT1, 0)
			cmd.PutText(sTextInputsAusrichtung(0), PCDLRN.ENUM_FIELD_TYPES.SN_VARIABLE1, 1)
			cmd.PutText(sTextInputsAusrichtung(1), PCDLRN.ENUM_FIELD_TYPES.SN_VARIABLE1, 2)
			Dim uidAlign As New oCmdUid
			cmd.GetUniqueID(uidAlign.Hi, uidAlign.Lo)

			cmd = actCMDs.Add(OBTYPE.OB_TYPE_OFFSET, True)
			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
			cmd.Marked = True
			' Uses the same axis value plus one indexing as the level command.
			cmd.SetToggleString(1 + iAxisOff, PCDLRN.ENUM_FIELD_TYPES.SN_TOGGLE132, 0)
			cmd.PutText(dOffsetValue.ToString, PCDLRN.ENUM_FIELD_TYPES.SN_NUMBER1, 0)

			cmd = actCMDs.Add(OBTYPE.OB_TYPE_END, True)
			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
			cmd.Marked = True
			Dim uidOffset As New oCmdUid
			cmd.GetUniqueID(uidOffset.Hi, uidOffset.Lo)
			cmd.ReDraw()

			' Moves the insertion point past the end command, so the next commands follow this
			' block.
			cmd = actCMDs.FindByUniqueID(uidOffset.Hi, uidOffset.Lo)
			actCMDs.InsertionPointAfter(cmd)

			bOK = True

		Catch ex As Exception
			GenericExeptionMessage(ex, "Schreibe_OffsetAusrichtungFürVorantastung")
		End Try

		Return bOK

	End Function


	''' <summary>
	''' Shifts along the level axis by the feature's ThicknessOffset. The first call, with
	''' IsInitialTransOffsetShift set, records the shift it applied. Later calls apply the opposite
	''' of that recorded value.
	''' </summary>
	Public Sub Schreibe_Ausrichtung_Offset_Thickness(ByRef cmd As PCDLRN.Command, ByVal curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature, _
								   ByVal IsInitialTransOffsetShift As Boolean, _
								   ByVal IsTranslateCadToPartMatrix As Boolean, _
								   ByVal IsTranslateCadToPartMatrixXML As Boolean)
		Dim iAxis As Integer
		Try
			Dim actCMD As PCDLRN.Commands
			actCMD = cmd.Parent

			Dim strX As String = "0"
			Dim strY As String = "0"
			Dim strZ As String = "0"

			Dim strOffset As String = curCSVFeature.ThicknessOffset
			' A non-numeric ThicknessOffset throws here, and the catch then skips adding any
			' commands.
			Dim dOffset As Double = CDbl(strOffset)

			' The sign depends on the axis direction. ThicknessOffset 2 on Z_AXIS gives dOffset
			' -2, while on MINUS_Z_AXIS it stays 2.
			Select Case m_FeaturePCDLevelAxis
				Case PCDLRN.ENUM_AXIS_TYPE.X_AXIS, PCDLRN.ENUM_AXIS_TYPE.Y_AXIS, PCDLRN.ENUM_AXIS_TYPE.Z_AXIS
					dOffset = dOffset * -1
			End Select
			If IsInitialTransOffsetShift = True Then
				' Continuing the example, on Z_AXIS the recorded value is 2 and strOffset is "2".
				' A later non-initial call writes "-2" and undoes the shift.
				curCSVFeature.ThicknessOffsetWritten = -dOffset
				strOffset = (-1 * dOffset).ToString
			Else
				strOffset = (-curCSVFeature.ThicknessOffsetWritten).ToString
			End If

			Dim tempm_CurM2PKS As Point
			Dim tempM_CurSurfacePoint As Point

			' Unlike the other routines, iAxis is used directly as the toggle index, with 1, 2 or
			' 3. If the level axis matches none of these cases, iAxis stays 0 and every string
			' stays "0".
			Select Case m_FeaturePCDLevelAxis
				Case PCDLRN.ENUM_AXIS_TYPE.X_AXIS, PCDLRN.ENUM_AXIS_TYPE.MINUS_X_AXIS
					iAxis = 1
					strX = strOffset
				Case PCDLRN.ENUM_AXIS_TYPE.Y_AXIS, PCDLRN.ENUM_AXIS_TYPE.MINUS_Y_AXIS
					iAxis = 2
					strY = strOffset
				Case PCDLRN.ENUM_AXIS_TYPE.Z_AXIS, PCDLRN.ENUM_AXIS_TYPE.MINUS_Z_AXIS
					iAxis = 3
					strZ = strOffset
			End Select

			m_OffsetXML = New Point(m_CadToPartDMISMatrix.Offset.X, _
												m_CadToPartDMISMatrix.Offset.Y, _
												m_CadToPartDMISMatrix.Offset.Z)

			' Option Strict Off lets the offset strings convert to numbers here, so only the level
			' axis coordinate moves.
			tempM_CurSurfacePoint = New Point(m_CadToPartDMISMatrix.Offset.X + strX, _
												m_CadToPartDMISMatrix.Offset.Y + strY, _
												m_CadToPartDMISMatrix.Offset.Z + strZ)

			tempm_CurM2PKS = New Point(m_CurM2PKS.Offset.X + strX, _
												m_CurM2PKS.Offset.Y + strY, _
												m_CurM2PKS.Offset.Z + strZ)
			If IsTranslateCadToPartMatrixXML = True Then
				m_OffsetXML = tempM_CurSurfacePoint
			End If

			If IsTranslateCadToPartMatrix = True Then
				' This is a provisional shift. When the same flag is set, it is replaced below by
				' the offset PC-DMIS computes for the new alignment.
				m_CadToPartDMISMatrix.Offset = tempM_CurSurfacePoint.ToPCDPointData
			End If

			Dim sTextInputsAusrichtung() As String

			' this is done to be sure, that exactly the same alignment input values are used in learn & referencemode
			'e.g. IPW M1 CENTERDRILL TCP_Nr 60 TELRILIN_LF_PF-1
			Dim strCurrentAlignment As String
			strCurrentAlignment = Common.ProcessINSFile.ExpressionPCD.UseActiveAlignmentLocalized(cmd)
			sTextInputsAusrichtung = New String() {strCurrentAlignment, _
																	m_AlignmentID_LearnMode}
			m_AlignmentID_LearnMode = GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

			cmd = actCMD.Add(OBTYPE.OB_TYPE_ALIGNIT, True)
			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
			cmd.Marked = True
			cmd.PutText(m_AlignmentID_LearnMode, PCDLRN.ENUM_FIELD_TYPES.SN_TEXT1, 0)
			cmd.PutText(sTextInputsAusrichtung(0), PCDLRN.ENUM_FIELD_TYPES.SN_VARIABLE1, 1)
			cmd.PutText(sTextInputsAusrichtung(1), PCDLRN.ENUM_FIELD_TYPES.SN_VARIABLE1, 2)
			cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.SN_TOGGLE153, 0)
			' Stored so the alignment can be found again after the end command is added.
			cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

			cmd = actCMD.Add(OBTYPE.OB_TYPE_OFFSET, True)
			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
			cmd.Marked = True
			cmd.SetToggleString(iAxis, PCDLRN.ENUM_FIELD_TYPES.SN_TOGGLE132, 0)
			cmd.PutText(strOffset, PCDLRN.ENUM_FIELD_TYPES.SN_NUMBER1, 0)

			cmd = actCMD.Add(OBTYPE.OB_TYPE_END, True)
			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
			cmd.Marked = True
			Dim uidOffAlign As New oCmdUid
			cmd.GetUniqueID(uidOffAlign.Hi, uidOffAlign.Lo)

			cmd = actCMD.FindByUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

			If IsTranslateCadToPartMatrix = True Then
				' Copies only the offset. The rotation part of the shared matrix stays as it was.
				m_CadToPartDMISMatrix.Offset = cmd.AlignmentCommand.CadToPartMatrix.Offset
			End If

			cmd.ReDraw()
			' Leaves the ByRef cmd on the end command for the caller.
			cmd = actCMD.FindByUniqueID(uidOffAlign.Hi, uidOffAlign.Lo)
		Catch ex As Exception
			GenericExeptionMessage(ex, "Schreibe_Ausrichtung_Offset_Thickness")
		End Try
	End Sub
End Module
End Namespace
