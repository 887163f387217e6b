Option Explicit On
Option Infer Off
Option Strict On

Imports System.Text.RegularExpressions
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.WriteToPCD.ProcessPCDCommands
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports PCDLRN

Namespace WriteFeaturesToPP
Partial Public Module Schreibe_DMISLikeToPP

#Region "Schreibe Ausrichtung EindrehenInsFeatureKS"
	''' <summary>
	'''  Schreibe Ausrichtung EindrehenInsFeatureKS
	''' </summary>
	''' <returns>String mit dem Ursprung oder String.Empty</returns>
	''' <remarks></remarks>
	Public Function Schreibe_Ausrichtung_EindrehenInsFeatureKS(ByRef cmd As Command, ByRef curCSVFeature As ClsCSVFeature) As String

		Dim sOrigin As String = String.Empty
		Dim newUID As oCmdUid
		Dim commands As Commands

		Try
			'aktuelle Kommandosammlung bestimmen
			commands = cmd.Parent
			'Die neue Ausrichtung in die PCD schreiben
			cmd = commands.Add(OBTYPE.START_ALIGN, True)

			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)

			cmd.Marked = True

			cmd.PutText(GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG), ENUM_FIELD_TYPES.ID, 0)
			Dim myVar As Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
			cmd.PutText(myVar.StringValue, ENUM_FIELD_TYPES.REF_ID, 1)

			cmd.SetToggleString(2, ENUM_FIELD_TYPES.ALIGN_LIST, 0)

			' cmd is reassigned for every step, so the UID of START_ALIGN is kept to find it again
			' for its matrix.
			cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

			'Level XY
			cmd = commands.Add(OBTYPE.LEVEL_ALIGN, True)

			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)

			cmd.Marked = True

			'level = 1+1 = 2 = X, Y
			cmd.SetToggleString(1 + m_FeaturePCDLevelAxis, ENUM_FIELD_TYPES.AXIS, 0)
			cmd.PutText(m_GenericPlaneNormalID, ENUM_FIELD_TYPES.REF_ID, 0)

			'Drehung um X
			cmd = commands.Add(OBTYPE.ROTATE_ALIGN, True)

			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)

			cmd.Marked = True

			cmd.SetToggleString(1 + m_FeaturePCDRotateAxis, ENUM_FIELD_TYPES.AXIS, 1)
			' The second rotate field uses the feature level axis, as the level step above does.
			cmd.SetToggleString(1 + m_FeaturePCDLevelAxis, ENUM_FIELD_TYPES.AXIS, 2)

			cmd.PutText(m_GenericFeatureOrientID, ENUM_FIELD_TYPES.REF_ID, 0)

			'Ausrichtung abschließen
			cmd = commands.Add(OBTYPE.END_ALIGN, True)

			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)

			cmd.Marked = True

			'UID des Abschlusses merken
			newUID = New oCmdUid()
			cmd.GetUniqueID(newUID.Hi, newUID.Lo)

			'Ich brauche auch noch die aktuelle Alignment-Matrix, damit die INS Punkte gleich die richtige Lage erhalten.
			cmd = commands.FindByUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

			' The matrix is read from START_ALIGN only after END_ALIGN exists, so it reflects the
			' whole level and rotate sequence.
			m_CadToPartDMISMatrix = cmd.AlignmentCommand.CadToPartMatrix

			cmd.ReDraw()

			'UID wieder auf den Befehl dahinter setzen
			cmd = commands.FindByUniqueID(newUID.Hi, newUID.Lo)

			' Set only after every step has succeeded. On an exception the caller gets
			' String.Empty.
			sOrigin = m_GenericFeatureOrientID

		Catch ex As Exception
			' The exception is only reported. Commands added before the failure stay in the part
			' program.
			GenericExeptionMessage(ex, "Schreibe_Ausrichtung_EindrehenInsFeatureKS")
		End Try

		Return sOrigin

	End Function
#End Region

#Region "Schreibt Ausrichtung mit Nullverschiebung WKS"
	''' <summary>
	'''  Schreibe_Ausrichtung_WKSMitNullverschiebung
	''' </summary>
	''' <remarks></remarks>
	Friend Sub Schreibe_Ausrichtung_WKSMitNullverschiebung(ByRef cmd As Command,
														   ByVal sAlignID As String)

		Dim commands As Commands
		Dim newUID As oCmdUid

		Try
			'aktuelle Kommandosammlung bestimmen
			commands = cmd.Parent
			' Each Add is preceded by InsertionPointAfter on the last command, so the comment and
			' the alignment steps follow cmd in the order they are written.
			commands.InsertionPointAfter(cmd)
			Dim curPartProgram As PartProgram = commands.Parent

			Dim curArm As Integer = curPartProgram.CurrentArm()
			Dim armAssignment As ENUM_ARMASSIGNMENT = ENUM_ARMASSIGNMENT.ENUM_ARMASSIGNMENT_LEFT

			' The arm is the right one only when the program is connected to a slave; otherwise it
			' is the left one.
			If curPartProgram.ConnectedToSlave Then
				armAssignment = ENUM_ARMASSIGNMENT.ENUM_ARMASSIGNMENT_RIGHT
			End If

			Schreibe_KommentarNoReport(cmd, "$$ WKS ERSTELLEN", armAssignment)

			'und nach dem Kommentar eine Ausrichtung lernen
			commands.InsertionPointAfter(cmd)

			'Die neue Ausrichtung in die PCD schreiben
			cmd = commands.Add(OBTYPE.START_ALIGN, True)

			Sub_AssignArm(cmd, armAssignment, True)
			cmd.Marked = True

			cmd.PutText(sAlignID, ENUM_FIELD_TYPES.ID, 0)
			Dim myVar As Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
			cmd.PutText(myVar.StringValue, ENUM_FIELD_TYPES.REF_ID, 1)

			cmd.SetToggleString(2, ENUM_FIELD_TYPES.ALIGN_LIST, 0)

			cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

			'X
			commands.InsertionPointAfter(cmd)

			cmd = commands.Add(OBTYPE.TRANS_OFFSET_ALIGN, True)
			cmd.Marked = True

			' Axis toggles 2, 3 and 1 stand for X, Y and Z as the comments mark. Each offset is 0,
			' so the origin is set with no shift.
			cmd.SetToggleString(2, ENUM_FIELD_TYPES.AXIS, 0)
			cmd.PutText("0", ENUM_FIELD_TYPES.OFFSET, 0)

			'Y
			commands.InsertionPointAfter(cmd)

			cmd = commands.Add(OBTYPE.TRANS_OFFSET_ALIGN, True)
			cmd.Marked = True

			cmd.SetToggleString(3, ENUM_FIELD_TYPES.AXIS, 0)
			cmd.PutText("0", ENUM_FIELD_TYPES.OFFSET, 0)

			'Z
			commands.InsertionPointAfter(cmd)

			cmd = commands.Add(OBTYPE.TRANS_OFFSET_ALIGN, True)
			cmd.Marked = True

			cmd.SetToggleString(1, ENUM_FIELD_TYPES.AXIS, 0)
			cmd.PutText("0", ENUM_FIELD_TYPES.OFFSET, 0)

			commands.InsertionPointAfter(cmd)
			cmd = commands.Add(OBTYPE.END_ALIGN, True)

			cmd.Marked = True

			'UID des Abschlusses merken
			newUID = New oCmdUid()
			cmd.GetUniqueID(newUID.Hi, newUID.Lo)

			'Ich brauche auch noch die aktuelle Alignment-Matrix, damit die INS Punkte gleich die richtige Lage erhalten.
			cmd = commands.FindByUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)
			m_CadToPartDMISMatrix = cmd.AlignmentCommand.CadToPartMatrix
			cmd.ReDraw()

			'UID wieder auf den Befehl dahinter setzen
			cmd = commands.FindByUniqueID(newUID.Hi, newUID.Lo)

		Catch ex As Exception
			' Failures are only reported; the Sub returns nothing and the caller cannot tell
			' whether the alignment is complete.
			GenericExeptionMessage(ex, "Schreibe_Ausrichtung_WKSMitNullverschiebung")

		End Try

	End Sub
#End Region

	''' <summary>
	''' Schreibt Ausrichtung Eindrehen zum Feature
	''' Die Methode schreibt die Ausrichtung auf den Punkt
	''' </summary>
	''' <param name="cmd">Kommando, hinter dem die Ausrichtung eingefügt wird</param>
	''' <param name="sTheoFeatureID">Die Feature-ID, auf die die Ausrichtung angewendet werden soll</param>
	''' <param name="curCSVFeature">Das CSV-Feature</param>
	''' <returns>boolean</returns>
	Private Function Schreibe_AusrichtungEindrehenAufFeature(ByVal cmd As Command,
															 ByVal sTheoFeatureID As String,
															 curCSVFeature As ClsCSVFeature) As Boolean

		Dim bRetval As Boolean = False
		Dim newUID As oCmdUid
		Dim commands As Commands

		Try
			'aktuelle Kommandosammlung bestimmen
			commands = cmd.Parent
			'Die neue Ausrichtung in die PCD schreiben
			cmd = commands.Add(OBTYPE.START_ALIGN, True)

			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)

			cmd.Marked = True

			cmd.PutText(GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG), ENUM_FIELD_TYPES.ID, 0)
			cmd.SetToggleString(2, ENUM_FIELD_TYPES.ALIGN_LIST, 0)
			Dim myVar As Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
			cmd.PutText(myVar.StringValue, ENUM_FIELD_TYPES.REF_ID, 1)

			cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

			'Level XY
			cmd = commands.Add(OBTYPE.LEVEL_ALIGN, True)

			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
			cmd.Marked = True

			cmd.SetToggleString(1 + m_FeaturePCDLevelAxis, ENUM_FIELD_TYPES.AXIS, 0)
			cmd.PutText(sTheoFeatureID, ENUM_FIELD_TYPES.REF_ID, 0)

			'Drehung um X
			cmd = commands.Add(OBTYPE.ROTATE_ALIGN, True)

			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
			cmd.Marked = True

			cmd.SetToggleString(1 + m_FeaturePCDRotateAxis, ENUM_FIELD_TYPES.AXIS, 1)
			' The second rotate field uses the feature level axis, as the level step above does.
			cmd.SetToggleString(1 + m_FeaturePCDLevelAxis, ENUM_FIELD_TYPES.AXIS, 2)
			cmd.PutText(m_GenericFeatureOrientID, ENUM_FIELD_TYPES.REF_ID, 0)

			'Ausrichtung abschließen
			cmd = commands.Add(OBTYPE.END_ALIGN, True)

			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)

			cmd.Marked = True

			'UID des Abschlusses merken
			newUID = New oCmdUid()
			cmd.GetUniqueID(newUID.Hi, newUID.Lo)

			'Ich brauche auch noch die aktuelle Alignment-Matrix, damit die INS Punkte gleich die richtige Lage erhalten.
			cmd = commands.FindByUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

			m_CadToPartDMISMatrix = cmd.AlignmentCommand.CadToPartMatrix
			cmd.ReDraw()

			'UID wieder auf den Befehl dahinter setzen
			cmd = commands.FindByUniqueID(newUID.Hi, newUID.Lo)

			' True only when every step, including reading the matrix, has succeeded.
			bRetval = True

		Catch ex As Exception
			GenericExeptionMessage(ex, "Schreibe_AusrichtungEindrehenAufFeature")

		End Try

		Return bRetval

	End Function

#Region "Schreibt Rotation des Achsensystems DMISLike mit 4 Befehlen"

	''' <summary>
	''' Rotation des Achsensystems DMISLike
	''' </summary>
	''' <param name="curRotateAngle"></param>
	''' <param name="curRotateAxisAbout"></param>
	''' <param name="curCSVFeature">curCSVFeature</param>
	''' <returns></returns>
	Private Function Schreibe_RotationDesAchsensytems_DMISLike_Neu(ByRef cmd As Command,
																   ByVal curRotateAngle As Double,
																   ByVal curRotateAxisAbout As ENUM_AXIS_TYPE,
																   ByVal curCSVFeature As ClsCSVFeature,
																   Optional sAlignmentID As String = Nothing) As Boolean

		Dim retVal As Boolean = False
		Dim sID(1) As String

		Dim alignUID As oCmdUid
		Dim newUID As oCmdUid

		Try
			'Bestimmen, wie ich den Text benennen will
			sID(0) = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")").StringValue
			' The current alignment ID goes into reference field 2 of the new START_ALIGN.
			sID(1) = GetCurrentAlignmentID(curCSVFeature)
			'Falls eine neue AlignemtID mit übergben wird, z.B. für eine Shifted-CoordSys berechnet wird,
			'diese übernehmen. Ansonsten die oben ermittelte AlignmentID benutzen

			If Not sAlignmentID Is Nothing Then
				Dim mcAlignPartNumber As MatchCollection = Nothing
				'eine Gruppe aus Ziffern definieren
				Dim sRegEx As String = "\d+" 'http://www.codeproject.com/Articles/5146/Regular-expressions-using-NET-Part-I
				'Define the Reg Ex Object
				Dim oRegEx As Regex = New Regex(sRegEx)

				mcAlignPartNumber = oRegEx.Matches(sAlignmentID)

				If mcAlignPartNumber.Count = 1 Then
					'wenn es die gesuchte Anzahl an Zahlen gibt, die hochzählnummer ändern (Module_GlocalDeclarations)
					My.Settings.CounterAlignment_L = CInt(mcAlignPartNumber(0).Value)
					My.Settings.CounterAlignment_R = CInt(mcAlignPartNumber(0).Value)
				End If
			End If

			' Runs after the counter update, so an ID taken from those counters starts from the
			' number set above.
			m_AlignmentID_LearnMode = GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

			Schreibe_KommentarNoReport(cmd, "$$ ROTATION DES ACHSENSYSTEMS", curCSVFeature.ArmAssignment)

			'aktuelle Kommandosammlung bestimmen
			Dim commands As Commands = cmd.Parent

			cmd = commands.Add(OBTYPE.START_ALIGN, True)

			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)

			cmd.PutText(m_AlignmentID_LearnMode, ENUM_FIELD_TYPES.ID, 0)
			cmd.PutText(sID(0), ENUM_FIELD_TYPES.REF_ID, 1)
			cmd.PutText(sID(1), ENUM_FIELD_TYPES.REF_ID, 2)

			alignUID = New oCmdUid()
			cmd.GetUniqueID(alignUID.Hi, alignUID.Lo)

			cmd = commands.Add(OBTYPE.ROTATE_OFFSET_ALIGN, True)

			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)

			Dim alignCmd As AlignCmnd = cmd.AlignmentCommand

			' Toggle entries start at 1, so the axis enum value is shifted by one.
			cmd.SetToggleString(1 + curRotateAxisAbout, ENUM_FIELD_TYPES.AXIS, 0)
			alignCmd.Offset = curRotateAngle

			'Ausrichtung abschließen
			cmd = commands.Add(OBTYPE.END_ALIGN, True)

			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)

			newUID = New oCmdUid()
			cmd.GetUniqueID(newUID.Hi, newUID.Lo)

			cmd = commands.FindByUniqueID(alignUID.Hi, alignUID.Lo)

			' The stored matrix is rotated locally instead of being read back from the machine. It
			' stays correct only if the angle and axis match those written to the
			' ROTATE_OFFSET_ALIGN above.
			m_CadToPartDMISMatrix.RotateByAngle(curRotateAngle, curRotateAxisAbout)

			cmd.ReDraw()

			cmd = commands.FindByUniqueID(newUID.Hi, newUID.Lo)

			retVal = True

		Catch ex As Exception
			GenericExeptionMessage(ex, "Schreibe_RotationDesAchsensytems_DMISLike_Neu")
		End Try

		Return retVal

	End Function

	''' <summary>
	''' Rotation des Achsensystems DMISLike
	''' </summary>
	''' <param name="cmd"></param>
	''' <param name="curRotateAngle"></param>
	''' <param name="curRotateAxisAbout"></param>
	''' <param name="VW_Feature">VW_Feature</param>
	''' <returns></returns>
	Private Function Schreibe_RotationDesAchsensytems_Two(ByRef cmd As Command,
														   ByVal curRotateAngle As Double,
														   ByVal curRotateAxisAbout As ENUM_AXIS_TYPE,
														   ByRef VW_Feature As ClsVWFeature,
														   indexInRotOffAligns As Integer) As Boolean
		Dim bRetval As Boolean = False

		Try

			'Sammelkommando erzeugen, dass als Anhang an die PCD alle zu 
			'ändernden Kommandos sammeln soll.
			'Checken, ob dieses Sammeldings bereits existiert
			Dim curCommands As Commands = cmd.Parent

			Dim CM_VWFeatureInPCD As ChangeManager_VWFeatureInPCD = VW_Feature.CM_VWFeatureInPCD

			'Hier kommt der Verweis auf das aktuelle PP-Command Objekt
			Dim CM_AlignCmds As ChangeManager_AlignCmds = CM_VWFeatureInPCD?.CM_AlignCmds

			'<ChangeManager>
			Dim CM_PPCmds As PCDCommandClass = CM_VWFeatureInPCD?.CM_PPCmds
			Dim curCSVFeature As ClsCSVFeature = VW_Feature.CSVFeature

			curCommands.InsertionPointAfter(cmd)

			' Captured before new commands are inserted, so it names the alignment that was active
			' before this rotation.
			Dim PCD_Alignment_NVM_ID As String = curCommands.CurrentAlignment.ID()
			' The index is read before any command is added, so the three new alignment commands
			' are later inserted at the place cmd had in the tracked list.
			Dim PCD_Alignment_NVM_CommandIndex As Integer = If(CM_PPCmds?.IndexOf(cmd), -1)
			'start Rotate=1 x / y / z axis about angle
			'Der Matrix-Updater verlangt, dass vor dem ersten RotateMove ein Align da sein muss.

			Dim sCommentText() As String = {"", curCommands.CurrentAlignment.ID()}
			Dim alignCmdList As PCDCommandClass
			Dim newUID As oCmdUid

			'Bestimmen, wie ich den Text benennen will
			sCommentText(0) = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")").StringValue

			' Only an ID with exactly one digit group moves both counters to that number, e.g. an
			' ID with the single group "12" sets both to 12. IDs with no or several groups leave
			' the counters unchanged. A digit run too large for Integer makes CInt throw, and the
			' catch below handles it.
			If Not PCD_Alignment_NVM_ID Is Nothing Then
				Dim mcAlignPartNumber As MatchCollection = Nothing
				'eine Gruppe aus Ziffern definieren
				Dim sRegEx As String = "\d+"

				'Define the Reg Ex Object
				Dim oRegEx As Regex = New Regex(sRegEx)

				mcAlignPartNumber = oRegEx.Matches(PCD_Alignment_NVM_ID)

				If mcAlignPartNumber.Count = 1 Then
					'wenn es die gesuchte Anzahl an Zahlen gibt, die hochzählnummer ändern (Module_GlocalDeclarations)
					My.Settings.CounterAlignment_L = CInt(mcAlignPartNumber(0).Value)
					My.Settings.CounterAlignment_R = CInt(mcAlignPartNumber(0).Value)
				End If
			End If
			m_AlignmentID_LearnMode = GetNextID(curCSVFeature,
												GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)
			Schreibe_KommentarNoReport(cmd, "$$ ROTATION DES ACHSENSYSTEMS", curCSVFeature.ArmAssignment)

			'Ich brauche eine PCDCommandClass, um diese zu sichern und einem CM-Objekt zu übergeben
			alignCmdList = New PCDCommandClass()

			'Kommandozeile bestimmen
			curCommands.InsertionPointAfter(cmd)

			'Die neue Ausrichtung in die PCD schreiben
			cmd = curCommands.Add(OBTYPE.START_ALIGN, True)

			curCommands.InsertionPointAfter(cmd)
			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
			cmd.PutText(m_AlignmentID_LearnMode, ENUM_FIELD_TYPES.ID, 0)
			cmd.PutText(sCommentText(0), ENUM_FIELD_TYPES.REF_ID, 1)
			cmd.PutText(sCommentText(1), ENUM_FIELD_TYPES.REF_ID, 2)

			newUID = New oCmdUid()
			cmd.GetUniqueID(newUID.Hi, newUID.Lo)

			'cmd gleich noch sichern
			alignCmdList.Add(cmd)

			' Rotation des Achsensystems anlegen
			cmd = curCommands.Add(OBTYPE.ROTATE_OFFSET_ALIGN, True)
			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
			Dim alignCmd As AlignCmnd = cmd.AlignmentCommand

			cmd.SetToggleString(1 + curRotateAxisAbout, ENUM_FIELD_TYPES.AXIS, 0)
			alignCmd.Offset = curRotateAngle

			'wird hier gerettet.
			alignCmdList.Add(cmd)

			'Ausrichtung abschließen
			cmd = curCommands.Add(OBTYPE.END_ALIGN, True)
			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)

			Dim endUID As New Common.PCDWrapper.ClsUID(cmd)

			alignCmdList.Add(cmd)

			' The redraw is done from START_ALIGN, found by its UID because cmd now points at
			' END_ALIGN.
			cmd = curCommands.FindByUniqueID(newUID.Hi, newUID.Lo)

			cmd.ReDraw()


			If Not CM_VWFeatureInPCD Is Nothing AndAlso Not CM_AlignCmds Is Nothing Then
				' Runs only when both change-manager objects exist; otherwise the commands are in
				' the part program but not in the tracked list.
				CM_PPCmds.InsertCommandRange(PCD_Alignment_NVM_CommandIndex, alignCmdList)
				'Jetzt bekommt das ChangeManager Objekt noch die Befehle, die später korrigiert werden müssen.
				'</ChangeManager>

				Dim changeObj As New ChangeManager_RotateOffset_AlignCmd(alignCmdList,
					CM_VWFeatureInPCD)
			End If


			' The list always holds START, ROTATE_OFFSET and END in that order, so the last entry
			' is END_ALIGN and the ByRef caller carries on after the finished alignment.
			cmd = alignCmdList.Item(alignCmdList.Count - 1)

			bRetval = True

		Catch ex As Exception
			GenericExeptionMessage(ex, "Schreibe_RotationDesAchsensytems_Two")
		End Try
		Return bRetval
	End Function

#End Region

End Module
End Namespace
