Option Explicit On
Option Infer Off

Imports Common.Math.WAI
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.CommonEnumerations
Imports PCDLRN
Imports Common.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessINSFile.VWLochmessung
Imports Common.Math
Imports Common.Localization
Imports Common.WriteToPCD.WriteFeaturesToPP.PointsNormalsEtc
Imports Common.CommonFunctions

Namespace WriteFeaturesToPP

Partial Public Module Schreibe_DMISLikeToPP

#Region "Constructed features besteht-fit FESTFIT 3D"

	Public Function Schreibe_ConstructedRoundSlot_Festfit3D(ByRef cmd As Command, curSlotID As String,
															curCSVFeature As ClsCSVFeature, Optional sREF_ID As List(Of String) = Nothing) As String

		' The result stays empty when an exception is caught, so an empty return marks a failed
		' construction.
		Schreibe_ConstructedRoundSlot_Festfit3D = String.Empty
		Try
			' A passed sREF_ID is used as the same list, not a copy. Without it, the projected IDs
			' of the measured edge points are used. An empty list writes no reference points.
			Dim REF_ID As New List(Of String)
			'Wenn AutoREf nicht leer ist, dann SREF_ID mit allen Punkten auffüllen, die für Featurehmessung VERWENDET WURDEN
			If sREF_ID IsNot Nothing Then
				'AutoREF übergeben für Schlitze Besteht FIT
				REF_ID = sREF_ID
			Else
				'gemessene Punkte in tempListe aufnehmen
				For Each p As clsVWEdgePoint In m_VW_PointsForFeatureMeasurement
					REF_ID.Add(p.ProjectedPointsOnPlaneID)
				Next
			End If

			Dim cmds As Commands
			' Parent is read before cmd is reassigned. Because cmd is ByRef, the caller ends up
			' holding the last command added here.
			cmds = cmd.Parent

			Schreibe_KommentarNoReport(cmd, "$$ BERECHNUNG LANGLOCH BESTFIT-3D FUER " & curCSVFeature.CSVFeatureName,
									   curCSVFeature.ArmAssignment)

			If m_IsXMLFileAskedFor Then
				Dim curPoint As WAI.Point
				Dim curVectI, curVectI1 As Vektor3
				' CDbl throws on a non-numeric CSV value. The Catch below handles it, so no XML
				' entry is written and the function returns empty.
				curPoint = New WAI.Point(CDbl(curCSVFeature.X), CDbl(curCSVFeature.Y), CDbl(curCSVFeature.Z))
				curVectI = New Vektor3(CDbl(curCSVFeature.I), CDbl(curCSVFeature.J), CDbl(curCSVFeature.K))
				curVectI1 = New Vektor3(CDbl(curCSVFeature.I1), CDbl(curCSVFeature.J1), CDbl(curCSVFeature.K1))
				Schreibe_PCDCommandsInXMLDatei.XMLSchreibe_ConstructedBestFitRoundSlot(m_XMLTextWriter, curPoint, curVectI, curVectI1,
														curCSVFeature.Var2,
														curCSVFeature.Var1, REF_ID.ToArray, curSlotID)

			Else
				cmd = cmds.Add(COMNA.CONRS, True)
				Sub_AssignArm(cmd, curCSVFeature.ArmAssignment)
				cmd.PutText(curSlotID, PTA2)

				'Referenzpunkte setzen
				cmd.Marked = True
				For i As Integer = 0 To REF_ID.Count - 1
					' PTA3 reference slots are 1-based, hence i + 1.
					cmd.PutText(REF_ID(i), PTA3, i + 1)
				Next

				cmd.SetToggleString(1, PT39)
				cmd.SetToggleString(2, PT40)
				cmd.SetToggleString(3, PT131)
				cmd.SetToggleString(1, PT794)
				cmd.ReDraw()

			End If

			'Add an object to store newly added features as obj
			'VWVerknüpfungen sind nur für gemessene FEATURES
			Dim uid As New Common.ProcessThePPCommands.ProcessThePPCommands.oCmdUid
			' The unique ID is kept in m_AddedFeatures to track which commands were added.
			cmd.GetUniqueID(uid.Hi, uid.Lo)

			'Verwendung der Features mit einem Dictionary aufnehmen
			m_AddedFeatures.Add(uid)

			Schreibe_ConstructedRoundSlot_Festfit3D = curSlotID

		Catch ex As Exception
			GenericExeptionMessage(ex, "Schreibe_ConstructedRoundSlot_Festfit3D")
		End Try

	End Function

	Public Function Schreibe_ConstructedSquareSlot_Festfit3D(ByRef cmd As Command, curSlotID As String,
															 curCSVFeature As ClsCSVFeature,
															 Optional sREF_ID As List(Of String) = Nothing) As String

		Schreibe_ConstructedSquareSlot_Festfit3D = String.Empty
		Try
			Dim REF_ID As New List(Of String)
			'Wenn AutoREf nicht leer ist, dann SREF_ID mit allen Punkten auffüllen, die für Featurehmessung VERWENDET WURDEN
			If sREF_ID IsNot Nothing Then
				'AutoREF übergeben für Schlitze Besteht FIT
				REF_ID = sREF_ID
			Else
				'gemessene Punkte in tempListe aufnehmen
				For Each p As clsVWEdgePoint In m_VW_PointsForFeatureMeasurement
					REF_ID.Add(p.ProjectedPointsOnPlaneID)
				Next
			End If

			Dim cmds As Commands
			cmds = cmd.Parent

			' Unlike the round slot, there is no XML branch here: a command is always added.
			cmd = cmds.Add(COMNA.CORBSL, True)
			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment)
			cmd.PutText(curSlotID, PTA2)

			'Referenzpunkte setzen
			cmd.Marked = True
			For i As Integer = 0 To REF_ID.Count - 1
				cmd.PutText(REF_ID(i), PTA3, i + 1)
			Next

			cmd.SetToggleString(1, PT39)
			cmd.SetToggleString(2, PT40)
			cmd.SetToggleString(3, PT131)
			cmd.SetToggleString(1, PT794)
			cmd.ReDraw()

			'Add an object to store newly added features as obj
			'VWVerknüpfungen sind nur für gemessene FEATURES
			Dim uid As New Common.ProcessThePPCommands.ProcessThePPCommands.oCmdUid
			cmd.GetUniqueID(uid.Hi, uid.Lo)

			'Verwendung der Features mit einem Dictionary aufnehmen
			m_AddedFeatures.Add(uid)

			Schreibe_ConstructedSquareSlot_Festfit3D = curSlotID
		Catch ex As Exception
			GenericExeptionMessage(ex, "Schreibe_ConstructedSquareSlot_Festfit3D")
		End Try

	End Function

#End Region

#Region "konstruierte Ebene 2 für Parallelen"

	''' <summary>
	''' Builds a second nominal plane parallel to sTheoPlaneID, through a point on the measured
	''' plane. Returns the new plane's ID, or empty on an exception.
	''' </summary>
	Public Function Schreibe_Sollebene2Festlegen(ByRef cmd As Command, sSlotID As String, sTheoPlaneID As String,
												 curCSVFeature As ClsCSVFeature,
												 Optional sREF_ID As List(Of String) = Nothing) As String
		Schreibe_Sollebene2Festlegen = String.Empty
		Try

			Dim cmds As Commands
			cmds = cmd.Parent

			Schreibe_KommentarNoReport(cmd, "SOLLEBENE2 FESTLEGEN FUER " & curCSVFeature.CSVFeatureName,
									   curCSVFeature.ArmAssignment)

			' Each GetNextID call draws the next ID for its type, so changing the order of these
			' calls renames the created features. Only the Case Else branch below uses this point.
			Dim IDConstructedSolLinePointProj As String = String.Empty
			Select Case curCSVFeature.EnumVWMP
				Case ENUM_VWMP.VWMP_Ebene_Parallelebene, ENUM_VWMP.VWMP_RabattebeneZuLochkante, ENUM_VWMP.VWMP_Profillinie
				Case Else
					IDConstructedSolLinePointProj = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
			End Select

			Dim curPoint As WAI.Point
			Dim curIJKVektor As Vektor3
			Dim minDistanceToNewTheoPlane As Double
			curPoint = New WAI.Point(CDbl(curCSVFeature.X), CDbl(curCSVFeature.Y), CDbl(curCSVFeature.Z))
			curIJKVektor = New Vektor3(CDbl(curCSVFeature.I), CDbl(curCSVFeature.J), CDbl(curCSVFeature.K))
			' Used as the length of the nominal line in the Case Else branch. It is also written
			' to PTA36.
			minDistanceToNewTheoPlane = 100

			Dim IDTheoLine2, IDConstructedPointOnIDTheoPlane2, IDConstructedParallelPlane2 As String
			IDTheoLine2 = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.LINE)
			IDConstructedPointOnIDTheoPlane2 = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT)
			IDConstructedParallelPlane2 = String.Empty

			' These types derive the nominal line from the slot feature sSlotID. All other types
			' first project the slot and then build the line from the nominal XYZ/IJK.
			Select Case curCSVFeature.EnumVWMP
				Case ENUM_VWMP.VWMP_Ebene_Parallelebene, ENUM_VWMP.VWMP_RabattebeneZuLochkante,
					 ENUM_VWMP.VWMP_Profillinie

					cmd = cmds.Add(COMNA.COTPRJ, True)
					Sub_AssignArm(cmd, curCSVFeature.ArmAssignment)
					cmd.PutText(IDTheoLine2, PTA2)
					cmd.Marked = True 'Sollelemente werden markiertübergeben, da es von MELLETOR inVW angelegt wurden und Überschreiben oder keine Änderung stattfinden sollen
					cmd.PutText(sSlotID, PTA3)
					cmd.SetToggleString(1, PT39)
					cmd.SetToggleString(0, PT50)
					cmd.SetToggleString(1, PT65)
					cmd.SetToggleString(1, PT794)
					' Evaluated so the line is computed before the next command refers to
					' IDTheoLine2.
					cmd.FeatureCommand.Evaluate(EVALUATION_TYPES.VISIBLE_MODE)
					cmd.ReDraw()

					'Punkt auf IDTheoLine2 konstruieren
					cmd = cmds.Add(COMNA.CO_PTON, True)
					Sub_AssignArm(cmd, curCSVFeature.ArmAssignment)
					cmd.Marked = True 'Sollelemente werden markiertübergeben, da es von MELLETOR inVW angelegt wurden und Überschreiben oder keine Änderung stattfinden sollen
					cmd.PutText(IDConstructedPointOnIDTheoPlane2, PTA2)
					' Reference order matters: the measured plane is first and the nominal line
					' second.
					cmd.PutText(Module_GlobalDeclarations.m_IDMeasPlane, PTA3, 1)
					cmd.PutText(IDTheoLine2, PTA3, 2)

					cmd.SetToggleString(1, PT39)
					cmd.SetToggleString(1, PT794)
					cmd.FeatureCommand.Evaluate(EVALUATION_TYPES.VISIBLE_MODE)
					cmd.ReDraw()

					'Parallelebene konstruieren
					IDConstructedParallelPlane2 = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE)
					cmd = cmds.Add(COMNA.CONPLN, True)
					Sub_AssignArm(cmd, curCSVFeature.ArmAssignment)
					cmd.Marked = True 'Sollelemente werden markiertübergeben, da es von MELLETOR inVW angelegt wurden und Überschreiben oder keine Änderung stattfinden sollen
					cmd.PutText(IDConstructedParallelPlane2, PTA2)
					' The plane is parallel to sTheoPlaneID and passes through the point
					' constructed above.
					cmd.PutText(sTheoPlaneID, PTA3, 1)
					cmd.PutText(IDConstructedPointOnIDTheoPlane2, PTA3, 2)
					cmd.SetToggleString(1, PT39)
					cmd.SetToggleString(1, PT794)
					cmd.FeatureCommand.Evaluate(EVALUATION_TYPES.VISIBLE_MODE)
					cmd.ReDraw()

					' In this branch the result is the ID read back from the plane command. In the
					' other branch it is the generated ID string.
					Schreibe_Sollebene2Festlegen = cmd.ID

				Case Else

					'Kreis loten 
					cmd = cmds.Add(COMNA.CONOPL, True)
					Sub_AssignArm(cmd, curCSVFeature.ArmAssignment)
					cmd.Marked = True 'Sollelemente werden markiertübergeben, da es von MELLETOR inVW angelegt wurden und Überschreiben oder keine Änderung stattfinden sollen
					cmd.PutText(IDConstructedSolLinePointProj, PTA2)
					cmd.PutText(sSlotID, PTA3)
					cmd.SetToggleString(1, PT39)
					cmd.SetToggleString(1, PT794)
					cmd.FeatureCommand.Evaluate(EVALUATION_TYPES.VISIBLE_MODE)
					cmd.ReDraw()

					'Ausrichtung des Kreises muss weg. nur der Mittelpunkt wird 2x gebraucht.
					cmd = cmds.Add(COMNA.COTPRJ, True)
					Sub_AssignArm(cmd, curCSVFeature.ArmAssignment)
					cmd.PutText(IDTheoLine2, PTA2)
					cmd.Marked = True
					' The line starts at the nominal point and is given the same start, end and
					' direction again in the PTA31x/PTA25-27 fields.
					cmd.PutText(curCSVFeature.X, PTA10)
					cmd.PutText(curCSVFeature.Y, PTA11)
					cmd.PutText(curCSVFeature.Z, PTA12)
					' The line runs from the nominal XYZ a distance of 100 along IJK. For example,
					' with Z=5, K=1 the end Z is 105. The length is exactly 100 only if IJK is a
					' unit vector.
					cmd.PutText((CDbl(curCSVFeature.X) + minDistanceToNewTheoPlane * CDbl(curCSVFeature.I)).ToString, PTA13)
					cmd.PutText((CDbl(curCSVFeature.Y) + minDistanceToNewTheoPlane * CDbl(curCSVFeature.J)).ToString, PTA14)
					cmd.PutText(
						(CDbl(curCSVFeature.Z) + minDistanceToNewTheoPlane * CDbl(curCSVFeature.K)).ToString, PTA15)

					cmd.PutText(curCSVFeature.I, PTA16)
					cmd.PutText(curCSVFeature.J, PTA17)
					cmd.PutText(curCSVFeature.K, PTA18)
					cmd.PutText(minDistanceToNewTheoPlane.ToString, PTA36)

					cmd.PutText(curCSVFeature.X, PTA310)
					cmd.PutText(curCSVFeature.Y, PTA311)
					cmd.PutText(curCSVFeature.Z, PTA312)
					cmd.PutText((CDbl(curCSVFeature.X) + minDistanceToNewTheoPlane * CDbl(curCSVFeature.I)).ToString,
								PTA313)
					cmd.PutText((CDbl(curCSVFeature.Y) + minDistanceToNewTheoPlane * CDbl(curCSVFeature.J)).ToString,
								PTA314)
					cmd.PutText(
						(CDbl(curCSVFeature.Z) + minDistanceToNewTheoPlane * CDbl(curCSVFeature.K)).ToString, PTA315)

					cmd.PutText(curCSVFeature.I, PTA25)
					cmd.PutText(curCSVFeature.J, PTA26)
					cmd.PutText(curCSVFeature.K, PTA27)
					cmd.PutText(IDConstructedSolLinePointProj, PTA3)
					cmd.SetToggleString(1, PT39)
					cmd.SetToggleString(0, PT50)
					cmd.SetToggleString(1, PT65)
					cmd.SetToggleString(1, PT794)
					cmd.ReDraw()

					'Punkt auf IDTheoLine2 konstruieren
					cmd = cmds.Add(COMNA.CO_PTON, True)
					Sub_AssignArm(cmd, curCSVFeature.ArmAssignment)

					cmd.Marked = True 'Sollelemente werden markiertübergeben, da es von MELLETOR inVW angelegt wurden und Überschreiben oder keine Änderung stattfinden sollen
					cmd.PutText(IDConstructedPointOnIDTheoPlane2, PTA2)
					cmd.PutText(curCSVFeature.X, PTA7)
					cmd.PutText(curCSVFeature.Y, PTA8)
					cmd.PutText(curCSVFeature.Z, PTA9)
					' The global measured-plane normal is used here, not the feature's IJK.
					cmd.PutText(m_PlaneNormalVector.I.ToString(F), PTA16)
					cmd.PutText(m_PlaneNormalVector.J.ToString(F), PTA17)
					cmd.PutText(m_PlaneNormalVector.K.ToString(F), PTA18)
					cmd.PutText(curCSVFeature.X, PTA22)
					cmd.PutText(curCSVFeature.Y, PTA23)
					cmd.PutText(curCSVFeature.Z, PTA24)
					cmd.PutText(m_PlaneNormalVector.I.ToString(F), PTA25)
					cmd.PutText(m_PlaneNormalVector.J.ToString(F), PTA26)
					cmd.PutText(m_PlaneNormalVector.K.ToString(F), PTA27)
					cmd.PutText(Module_GlobalDeclarations.m_IDMeasPlane, PTA3, 1)
					cmd.PutText(IDTheoLine2, PTA3, 2)
					cmd.SetToggleString(1, PT39)
					cmd.SetToggleString(1, PT794)

					'Parallelebene konstruieren
					IDConstructedParallelPlane2 = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.PLANE)
					' The XML entry is written in addition to the plane command, not instead of
					' it.
					If m_IsXMLFileAskedFor Then
						Schreibe_PCDCommandsInXMLDatei.XMLSchreibe_ConstructedParallelPlane(m_XMLTextWriter, curPoint, curIJKVektor,
															 New String() {sTheoPlaneID, IDConstructedPointOnIDTheoPlane2},
															 IDConstructedParallelPlane2)
					End If

					cmd = cmds.Add(COMNA.CONPLN, True)
					Sub_AssignArm(cmd, curCSVFeature.ArmAssignment)
					cmd.Marked = True 'Sollelemente werden markiertübergeben, da es von MELLETOR inVW angelegt wurden und Überschreiben oder keine Änderung stattfinden sollen
					cmd.PutText(IDConstructedParallelPlane2, PTA2)
					cmd.PutText(curCSVFeature.X, PTA7)
					cmd.PutText(curCSVFeature.Y, PTA8)
					cmd.PutText(curCSVFeature.Z, PTA9)
					cmd.PutText(curCSVFeature.I, PTA16)
					cmd.PutText(curCSVFeature.J, PTA17)
					cmd.PutText(curCSVFeature.K, PTA18)
					cmd.PutText(curCSVFeature.X, PTA22)
					cmd.PutText(curCSVFeature.Y, PTA23)
					cmd.PutText(curCSVFeature.Z, PTA24)
					cmd.PutText(curCSVFeature.I, PTA25)
					cmd.PutText(curCSVFeature.J, PTA26)
					cmd.PutText(curCSVFeature.K, PTA27)
					cmd.PutText(sTheoPlaneID, PTA3, 1)
					cmd.PutText(IDConstructedPointOnIDTheoPlane2, PTA3, 2)
					cmd.SetToggleString(1, PT39)
					cmd.SetToggleString(1, PT185)
					cmd.SetToggleString(1, PT794)

					Schreibe_Sollebene2Festlegen = IDConstructedParallelPlane2

			End Select

		Catch ex As Exception
			GenericExeptionMessage(ex, "Schreibe_Sollebene2Festlegen")
		End Try
	End Function

#End Region

End Module

End Namespace
