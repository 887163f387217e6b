' Inserts a level alignment that levels on the current feature's normal axis, either as alignment,
' level and end commands in the open part program or as entries through the XML writer. The shared
' feature normal and orientation vectors are first carried into part coordinates through
' m_CadToPartDMISMatrix. From them, the shared rotate and level axes are chosen. In the command
' branch, that matrix is then refreshed from the new alignment so that later transforms use it.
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
Public Module Module_LevelAusrichtung

	Public Function Schreibe_Ausrichtung_RaumacheAufFeatureAchseEindrehen(ByRef cmd As PCDLRN.Command, ByRef curCSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature, ByVal sFeatID As String) As String

		' Stays empty if an exception is caught, so callers get an empty ID on failure.
		Dim sFeatureOrientID As String = String.Empty
		Try

			Schreibe_DMISLikeToPP.Schreibe_KommentarNoReport(cmd, "$$ EINDREHEN IN SOLLAGE", curCSVFeature.ArmAssignment)

			Dim actCMDs As PCDLRN.Commands
			actCMDs = cmd.Parent

			Dim curNormalvector As New Vektor3
			Dim curOrientvector As New Vektor3
			Dim curFeatureNormal As New Vektor3

			Dim curFeaturePNKT As New Point

			curNormalvector = Schreibe_DMISLikeToPP.Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureNormalVector)
			curOrientvector = Schreibe_DMISLikeToPP.Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureOrientVector)
			Schreibe_DMISLikeToPP.Transform_PointForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureCenter)
			curFeatureNormal = Schreibe_DMISLikeToPP.Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_PlaneNormalVector)

			Dim strCurAlignmentID As String
			Dim strAr As Variable

			' For the TELRILIN_LF strategy the normal is reversed, so the level axis picked below
			' points the opposite way.
			Select Case curCSVFeature.MST.StrategyName
				Case "TELRILIN_LF"
					curNormalvector = -curNormalvector
			End Select

			' The normalizing runs after the TELRILIN_LF reversal, so the axis choice below sees
			' the reversed direction.
			curNormalvector = Normalize(curNormalvector)
			curOrientvector = Normalize(curOrientvector)
			curFeatureNormal = Normalize(curFeatureNormal)

			' Both axes go into shared fields, and the level axis is read again by the thickness
			' offset routine when it picks its shift direction.
			m_FeaturePCDRotateAxis = curOrientvector.GetPCDRotateAxisForVW(Nothing)
			m_FeaturePCDLevelAxis = curNormalvector.GetPCDRotateAxisForVW(Nothing)

			strCurAlignmentID = GetNextID(curCSVFeature, ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

			' The string this expression returns becomes the first input of the new alignment in
			' both branches.
			strAr = cmd.SolveExpression("GETSETTING(" & Chr(&H22) & "LangStr(57002)" & Chr(&H22) & ")")
			If m_IsXMLFileAskedFor = True Then
				Schreibe_PCDCommandsInXMLDatei.XMLSchreibe_StartAlignment(m_XMLTextWriter, strCurAlignmentID, New String() {strAr.StringValue}, m_OffsetXML)
				Schreibe_PCDCommandsInXMLDatei.XMLSchreibe_LevelAlignment(m_XMLTextWriter, m_FeaturePCDLevelAxis, sFeatID)
				Schreibe_PCDCommandsInXMLDatei.XMLSchreibe_EndAlignment(m_XMLTextWriter)
			Else

				' Alignment, level and end commands are added one after another at the insertion
				' point, so the level belongs to the new alignment.
				cmd = actCMDs.Add(OBTYPE.OB_TYPE_ALIGNIT, True)
				Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)

				cmd.Marked = True
				cmd.PutText(strCurAlignmentID, PCDLRN.ENUM_FIELD_TYPES.SN_TEXT1, 0)
				cmd.PutText(strAr.StringValue, PCDLRN.ENUM_FIELD_TYPES.SN_VARIABLE1, 1)
				cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.SN_TOGGLE153, 0)

				' Kept in the shared UID so the alignment can be found again after the end command
				' has replaced cmd.
				cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

				cmd = actCMDs.Add(OBTYPE.OB_TYPE_COMATOM, True)
				Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
				cmd.Marked = True

				' The toggle index is the level axis value plus one. The offset routines use the
				' same toggle field.
				cmd.SetToggleString(m_FeaturePCDLevelAxis + 1, PCDLRN.ENUM_FIELD_TYPES.SN_TOGGLE132, 0)
				cmd.PutText(sFeatID, PCDLRN.ENUM_FIELD_TYPES.SN_VARIABLE1, 0)

				cmd = actCMDs.Add(OBTYPE.OB_TYPE_END, True)
				Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
				cmd.Marked = True

				Dim uidFeatureAlign As New oCmdUid
				cmd.GetUniqueID(uidFeatureAlign.Hi, uidFeatureAlign.Lo)

				' Reads the CAD to part matrix after the end command exists, so it reflects the
				' finished level.
				cmd = actCMDs.FindByUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)
				m_CadToPartDMISMatrix = cmd.AlignmentCommand.CadToPartMatrix
				cmd.ReDraw()

				' Leaves the ByRef cmd on the end command, so the caller continues after this
				' block.
				cmd = actCMDs.FindByUniqueID(uidFeatureAlign.Hi, uidFeatureAlign.Lo)
			End If
			' Returned in both branches. The ID comes from a shared field and is not built here.
			sFeatureOrientID = m_GenericFeatureOrientID

		Catch ex As Exception
			Schreibe_DMISLikeToPP.GenericExeptionMessage(ex, "Schreibe_Ausrichtung_RaumacheAufFeatureAchseEindrehen")
		End Try
		Return sFeatureOrientID

	End Function
End Module
End Namespace
