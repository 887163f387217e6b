' Appends to a PC-DMIS part program the commands that align a hole's secondary axis from stored
' alignment hits. Two hits are mapped from CAD into part coordinates and measured as vector
' points. A best-fit line through them feeds a new alignment that rotates onto the line and
' translates to its center. When four hits exist, two more points and their midpoint shift the
' origin again. The code reads the current alignment and module-wide values (the CAD-to-part
' matrix, level axis and feature normal), and it records the new alignment's unique ID in
' m_LastAlignmentUID.
Imports Common.Math
Imports PCDLRN
Imports Common.WriteToPCD.WriteFeaturesToPP.GetID
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessINSFile.VWLochmessung
Imports Common.Math.WAI
Imports Common.Math.WAI.Structures
Imports Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.ProcessINSFile

Namespace WriteFeaturesToPP
Public Module Module_Ausrichtung_Lochnebenachse

	''' <summary>
	''' Returns the ID of the constructed line, or the current alignment's ID for a VWM1_33 feature
	''' that is not a long rectangular hole, or an empty string when any step throws. Because cmd is
	''' ByRef and is reassigned to each added command, the caller's variable ends up on the last
	''' command written. AlignHits must hold at least two entries.
	''' </summary>
	Public Function Schreibe_Ausrichtung_Lochnebenachse(ByRef cmd As PCDLRN.Command, ByRef curCSVFeature As ClsCSVFeature) As String
		Dim strReturnnID As String = String.Empty
		Try
			' Parent command collection; every alignment command below is added here and lookups
			' by ID or unique ID go through it.
			Dim ocmd As PCDLRN.Commands = cmd.Parent
			Dim oErstAlignmentCmnd As PCDLRN.AlignCmnd = Nothing
			Dim oCadToRefMatrix As PCDLRN.DmisMatrix = Nothing

			'Ermittle die AlignmentCommand der Erstausrichtung
			Dim oErstAlignment As PCDLRN.Command = ocmd.CurrentAlignment
			' The alignment active at the insertion point supplies the CAD-to-part matrix for the
			' cases selected below.
			oErstAlignmentCmnd = oErstAlignment.AlignmentCommand

			Dim m_VWLochmessung As ClsVWLochMessung = curCSVFeature.Hitpattern.VWLochMessung
			' The strategy name is used only to pick the transformation matrix.
			Dim strMessStrategy As String = curCSVFeature.GetMessStrategyName
			' An old hole (VWM1_33) that is not a long rectangle needs no secondary-axis
			' alignment, so the current alignment ID is returned and nothing is written.
			Select Case curCSVFeature.EnumVWMP
				Case ENUM_VWMP.VWM1_33
					'Altes Loch
					If Not curCSVFeature.IsLangesRechteckloch Then
						'is OK
						strReturnnID = oErstAlignment.ID
						'Ausrichtung fand bereits statt
						Exit Try
					End If
			End Select
			' Chooses the matrix that maps CAD hits into part coordinates: VWM2_1, VWM2_2 and the
			' listed TELRILIN strategies use the current alignment's matrix, and every other case
			' uses the module-wide matrix.
			Select Case curCSVFeature.EnumVWMP
				Case ENUM_VWMP.VWM2_1,
					 ENUM_VWMP.VWM2_2
					oCadToRefMatrix = oErstAlignmentCmnd.CadToPartMatrix
				Case Else
					Select Case strMessStrategy
						Case "TELRILIN_HA", "TELRILIN_HB", "TELRILIN_HD", "TELRILIN_IG", "TELRILIN_IH", "TELRILIN_II", "TELRILIN_EI", "TELRILIN_DI"
							oCadToRefMatrix = oErstAlignmentCmnd.CadToPartMatrix
						Case Else
							oCadToRefMatrix = Module_GlobalDeclarations.m_CadToPartDMISMatrix
					End Select
			End Select

			Dim ptCenterOfCircle As New WAI.Vektor3()

			'Bei Beschnittpunkten wird der geschnittene Kreis zweimal gemessen
			'Die VWLochmessung enthäl dann folgende Liste AlignHits
			'AlignHits(0) = vorher gemessener Punkt auf dem aktuellen Kreis
			'AlignHits(1) = zuletzt gemessener Punkt auf dem aktuellen Kreis
			' => mit diesen Punkte wird der Kreisring rekonstruiert

			Select Case curCSVFeature.EnumVWMP
				' The step comments differ by measurement type; only the fallback writes a plain
				' "$$" header line with the feature name.
				Case ENUM_VWMP.VWM2_1,
					 ENUM_VWMP.VWM2_2
					'Lochnebenachsenausrichtung bei bogenförmiger Messung
					Schreibe_KommentarNoReport(cmd,
							   New String() {"Schritt 19: Messung eines Beschnittpunktes in der Lochung, 1 mm vom Auslauf des ersten Halbkreises des",
						   "Langloches bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
							   curCSVFeature,
							   ENUM_SCHRITT.Schritt_19)
				Case ENUM_VWMP.VWM1_14
					' VWM1_14 gets the step-16 text for a surface point instead of the step-19
					' text for the arc measurement.
					Schreibe_KommentarNoReport(cmd,
							   New String() {"Schritt 16: Messung eines Flächenpunktes 1 mm vom Auslauf des ersten Halbkreises des Langloches",
						   "und 2 mm vom Soll-Lochrand"},
							   curCSVFeature,
							   ENUM_SCHRITT.Schritt_16)
				Case Else
					Schreibe_KommentarNoReport(cmd, "$$ BEFEHLSFOLGE AUSRICHTUNG DER LOCHNEBENACHSE FUER " & curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
			End Select

			'Setze Prehit auf den aktuellen Wert
			Dim dPrehit As Double = GetCurrentPrehit(cmd),
				dReTract As Double = GetCurrentRetract(cmd)
			Dim blnPrehitWritten As Boolean = Schreibe_PrehitToItsMaximumPossibleValueIfNeeded(cmd, curCSVFeature)
			Dim blnRetractWritten As Boolean = Schreibe_RetractToItsMaximumPossibleValueIfNeeded(cmd, curCSVFeature)

			'----------------------------------------------------------------------------
			'Schritt 21 und weitere
			Dim ptHit_Vektor_Alignment1 As VWLochmessung.clsVWHit
			Dim ptHit_Vektor_Alignment0 As VWLochmessung.clsVWHit
			' Works on clones of hits 1 and 0; hit 1 is measured first and hit 0 second.
			ptHit_Vektor_Alignment1 = CType(m_VWLochmessung.AlignHits.Item(1).Clone, clsVWHit)
			ptHit_Vektor_Alignment0 = CType(m_VWLochmessung.AlignHits.Item(0).Clone, clsVWHit)
			Dim Trans_Vektor_Alignment1 As New WAI.VectorPoint()
			Dim Trans_Vektor_Alignment0 As New WAI.VectorPoint()

			' The transformed vectors are what get measured; the clones keep their CAD values and
			' only receive the IDs that ContactVectorPoint returns.
			Trans_Vektor_Alignment1 = Transform_VectorPointForward_CADToPart(oCadToRefMatrix, ptHit_Vektor_Alignment1.VP)
			Trans_Vektor_Alignment0 = Transform_VectorPointForward_CADToPart(oCadToRefMatrix, ptHit_Vektor_Alignment0.VP)

			'Hole den Punkt des aktuellen RefPunktes
			ptHit_Vektor_Alignment1.ID = ClsSharedSchreibeFeature.ContactVectorPoint(cmd, Trans_Vektor_Alignment1, curCSVFeature.ArmAssignment, GetID.GetNextID(curCSVFeature, ENUM_GETNEXTID_TYPE.POINT))
			' The step-20 comment sits between the two measured points so it precedes the second
			' one in the program.
			If curCSVFeature.EnumVWMP = ENUM_VWMP.VWM2_1 OrElse
			   curCSVFeature.EnumVWMP = ENUM_VWMP.VWM2_2 Then
				'Lochnebenachsenausrichtung bei bogenförmiger Messung
				Schreibe_KommentarNoReport(cmd,
						New String() {"Schritt 20: Messung eines Beschnittpunktes in der Lochung, 1 mm vom Auslauf des zweiten Halbkreises des",
					"Langloches bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
						curCSVFeature,
						ENUM_SCHRITT.Schritt_20)

			End If
			'Hole den Punkt des aktuellen RefPunktes
			ptHit_Vektor_Alignment0.ID = ClsSharedSchreibeFeature.ContactVectorPoint(cmd, Trans_Vektor_Alignment0, curCSVFeature.ArmAssignment, GetID.GetNextID(curCSVFeature, ENUM_GETNEXTID_TYPE.POINT))
			'Ermittle neu den Prehit-Wert
			If blnPrehitWritten Then
				Schreibe_PrehitDistance(cmd, dPrehit, curCSVFeature.ArmAssignment)
			End If
			If blnRetractWritten Then
				Schreibe_RetractDistance(cmd, dReTract, curCSVFeature.ArmAssignment)
			End If

			If curCSVFeature.EnumVWMP = ENUM_VWMP.VWM2_1 OrElse
			   curCSVFeature.EnumVWMP = ENUM_VWMP.VWM2_2 Then
				'Lochnebenachsenausrichtung bei bogenförmiger Messung
				Schreibe_KommentarNoReport(cmd, New String() {"Schritt 21: Erzeugung einer Linie aus den Beschnittpunkten Istpunkt 6 und Istpunkt 7"}, curCSVFeature, ENUM_SCHRITT.Schritt_21)
			End If

			' The line's ID comes from the PLANE counter. It names the best-fit line through the
			' two measured points, serves as the rotation and translation reference, and is the
			' return value.
			Dim strOrigin As String = GetID.GetNextID(curCSVFeature, ENUM_GETNEXTID_TYPE.PLANE)
			ClsSharedSchreibeFeature.CONST_BF_LINE(cmd, ptHit_Vektor_Alignment0.ID, ptHit_Vektor_Alignment1.ID, strOrigin, curCSVFeature.ArmAssignment)
			' The nominal (target) direction and center of the line drive the axis choices and the
			' offset below.
			Dim u As WAI.Vektor3 = GetVectorFromPCDFeature(ocmd.Item(strOrigin), FVECTOR_TYPES.UNIT_VECTOR, FDATA_DATASET.FDATA_TARG)
			Dim ptCenter As WAI.Point = GetCenterFromPCDFeature(ocmd.Item(strOrigin), FDATA_DATASET.FDATA_TARG)

			' The rotation axis follows the line direction; the translation axis follows the
			' normal of hit 0 in part coordinates.
			Dim eAxisOfRotation As ENUM_AXIS_TYPE = GetPCDRotateAxisForVW(u, Nothing)
			Dim eMeasurableOriginAxisTypes As ENUM_AXIS_TYPE = GetPCDOriginAxisForVW(Trans_Vektor_Alignment0.Vector)
			Dim sOffset As String = String.Empty

			' The offset is the negated center coordinate along the translation axis, e.g. axis K
			' with center Z = 12.5 gives "-12.5"; for any other axis it stays empty.
			Select Case eMeasurableOriginAxisTypes
				Case ENUM_AXIS_TYPE.AXIS_K,
				 ENUM_AXIS_TYPE.AXIS_NEG_K
					sOffset = (-ptCenter.Z).ToString
				Case ENUM_AXIS_TYPE.AXIS_J,
				 ENUM_AXIS_TYPE.AXIS_NEG_J
					sOffset = (-ptCenter.Y).ToString
				Case ENUM_AXIS_TYPE.AXIS_I,
				 ENUM_AXIS_TYPE.AXIS_NEG_I
					sOffset = (-ptCenter.X).ToString
			End Select

			'Language
			Dim oLanguage As PCDLRN.Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
			'für das Part kann nur die Erst-Ausrichtnug aktiv gestellt werden
			'das Part wird üblicherweise bereits mit der Erstausrichtung gemessen!
			Dim strOrigins() As String = {oLanguage.StringValue, GetCurrentAlignmentID(curCSVFeature)}

			Dim strAlignmentID As String = GetID.GetNextID(curCSVFeature, ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

			If curCSVFeature.EnumVWMP = ENUM_VWMP.VWM2_1 OrElse
				  curCSVFeature.EnumVWMP = ENUM_VWMP.VWM2_2 Then
				'Lochnebenachsenausrichtung bei bogenförmiger Messung
				Schreibe_KommentarNoReport(cmd, New String() {"Schritt 22: Ausrichtung einer Ebenenachse des aktuellen KS an Istlinie 1",
												   "Schritt 23: Verschiebung des aktuellen KS in die Istlinie 1 in Richtung der relevanten Koordinatenachse"}, curCSVFeature, ENUM_SCHRITT.Schritt_23)
			End If
			'Befehle:
			cmd = ocmd.Add(OBTYPE.START_ALIGN, True)
			' Each alignment command gets the feature's arm and is marked.
			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
			cmd.Marked = True
			cmd.PutText(strAlignmentID, ENUM_FIELD_TYPES.ID, 0)
			' Recall entries are the string returned by the language-setting expression, followed
			' by the current alignment ID.
			cmd.PutText(strOrigins(0), ENUM_FIELD_TYPES.REF_ID, 1)
			cmd.PutText(strOrigins(1), ENUM_FIELD_TYPES.REF_ID, 2)
			cmd.SetToggleString(2, ENUM_FIELD_TYPES.ALIGN_LIST, 0)
			' The start command's unique ID is stored in the shared m_LastAlignmentUID so the
			' block can be found again after the end command is added.
			cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)
			'ROT/x
			cmd = ocmd.Add(OBTYPE.ROTATE_ALIGN, True)
			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
			cmd.Marked = True
			' Toggle indexes are the axis enum value plus one; the second axis field takes the
			' shared m_FeaturePCDLevelAxis, and the line is the rotation reference.
			cmd.SetToggleString(1 + eAxisOfRotation, ENUM_FIELD_TYPES.AXIS, 1)
			cmd.SetToggleString(1 + m_FeaturePCDLevelAxis, ENUM_FIELD_TYPES.AXIS, 2)
			cmd.PutText(strOrigin, ENUM_FIELD_TYPES.REF_ID, 0)
			'TRANS/x
			cmd = ocmd.Add(OBTYPE.TRANS_ALIGN, True)
			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
			cmd.Marked = True
			' Translates along the origin axis onto the line, then applies the offset computed
			' from the line center on the same axis.
			cmd.SetToggleString(1 + eMeasurableOriginAxisTypes, ENUM_FIELD_TYPES.AXIS, 0)
			cmd.PutText(strOrigin, ENUM_FIELD_TYPES.REF_ID, 0)
			'TRANS_OFFSET/x
			cmd = ocmd.Add(OBTYPE.TRANS_OFFSET_ALIGN, True)
			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
			cmd.Marked = True
			cmd.SetToggleString(1 + eMeasurableOriginAxisTypes, ENUM_FIELD_TYPES.AXIS, 0)
			cmd.PutText(sOffset, ENUM_FIELD_TYPES.OFFSET, 0)
			'END
			cmd = ocmd.Add(OBTYPE.END_ALIGN, True)
			Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
			cmd.Marked = True
			Dim sttMark As New oCmdUid
			' Keeps the end command, redraws the start command found by its stored ID, then moves
			' the insertion point behind the end so later commands follow the alignment block.
			cmd.GetUniqueID(sttMark.Hi, sttMark.Lo)
			cmd = ocmd.FindByUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)
			cmd.ReDraw()
			cmd = ocmd.FindByUniqueID(sttMark.Hi, sttMark.Lo)
			ocmd.InsertionPointAfter(cmd)

			'--------------------------------------Schritt 24----------------------------------------
			'zwei weitere Messpunkte in der Mitte des Langloch
			If m_VWLochmessung.AlignHits.Count = 2 Then
				'Nicht gemessen
				'ENDE
				strReturnnID = strOrigin
				' With exactly two hits the midpoint steps are skipped and the line ID is
				' returned.
				Exit Try
			End If
			Dim ptHit_Vektor_Alignment2 As VWLochmessung.clsVWHit
			Dim ptHit_Vektor_Alignment3 As VWLochmessung.clsVWHit
			' Hit index 3 becomes point 2 and index 2 becomes point 3. Four hits are needed here;
			' with three, Item(3) throws and the catch returns an empty string.
			ptHit_Vektor_Alignment2 = CType(m_VWLochmessung.AlignHits.Item(3).Clone, clsVWHit)
			ptHit_Vektor_Alignment3 = CType(m_VWLochmessung.AlignHits.Item(2).Clone, clsVWHit)

			' VWM2_2 hits are converted into local coordinates of the alignment active at cmd; all
			' others go through the CAD-to-part matrix as before.
			Select Case curCSVFeature.EnumVWMP
				Case ENUM_VWMP.VWM2_2
					ptHit_Vektor_Alignment2.VP = ptHit_Vektor_Alignment2.VP.ToLocalCoordinates(cmd)
				Case Else
					'CAD
					ptHit_Vektor_Alignment2.VP = Transform_VectorPointForward_CADToPart(oCadToRefMatrix, ptHit_Vektor_Alignment2.VP)
			End Select
			' The ID is fixed before measuring and passed into ContactVectorPoint, so its return
			' value is not used.
			ptHit_Vektor_Alignment2.ID = GetID.GetNextID(curCSVFeature, ENUM_GETNEXTID_TYPE.POINT)

			If curCSVFeature.EnumVWMP = ENUM_VWMP.VWM2_1 OrElse
				  curCSVFeature.EnumVWMP = ENUM_VWMP.VWM2_2 Then
				'Lochnebenachsenausrichtung bei bogenförmiger Messung
				Schreibe_KommentarNoReport(cmd,
						   New String() {"Schritt 24: Messung eines Beschnittpunktes in der Lochung, in der Mitte des ersten Halbkreises des Langloches",
					   "bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
						   curCSVFeature,
						   ENUM_SCHRITT.Schritt_24)
			End If
			ClsSharedSchreibeFeature.ContactVectorPoint(cmd, ptHit_Vektor_Alignment2.VP, curCSVFeature.ArmAssignment, ptHit_Vektor_Alignment2.ID)

			If curCSVFeature.EnumVWMP = ENUM_VWMP.VWM2_1 OrElse
				  curCSVFeature.EnumVWMP = ENUM_VWMP.VWM2_2 Then
				'Lochnebenachsenausrichtung bei bogenförmiger Messung
				Schreibe_KommentarNoReport(cmd,
						   New String() {"Schritt 25: Verschiebung des aktuellen KS in den Istpunkt 8 in Richtung der relevanten Ebenenachse"},
						   curCSVFeature, ENUM_SCHRITT.Schritt_25)
			End If

			' Shifts the origin along the relevant plane axis into point 2; for VWM2_2, point 3
			' below is converted after this shift is written.
			Schreibe_AusrichtungTransOffset_VW_HIT(cmd,
												   curCSVFeature,
												   ptHit_Vektor_Alignment2,
												   TRANS_OFFSET_MODE.POINT_MODE)

			'--------------------------------------Schritt 26----------------------------------------
			If curCSVFeature.EnumVWMP = ENUM_VWMP.VWM2_1 OrElse
				  curCSVFeature.EnumVWMP = ENUM_VWMP.VWM2_2 Then
				'Lochnebenachsenausrichtung bei bogenförmiger Messung
				Schreibe_KommentarNoReport(cmd,
						   New String() {"Schritt 26: Messung eines Beschnittpunktes in der Lochung, in der Mitte des zweiten Halbkreises des Langloches",
					   "bei einer Eintauchtiefe von 0,3 mm bei Stahl, 0,5 mm bei Aluminium"},
						   curCSVFeature,
						   ENUM_SCHRITT.Schritt_26)
			End If
			Select Case curCSVFeature.EnumVWMP
				Case ENUM_VWMP.VWM2_2
					'Transformiere zum vorigen VM CS
					ptHit_Vektor_Alignment3.VP = ptHit_Vektor_Alignment3.VP.ToLocalCoordinates(cmd)
				Case Else
					ptHit_Vektor_Alignment3.VP = Schreibe_DMISLikeToPP.Transform_VectorPointForward_CADToPart(oCadToRefMatrix, ptHit_Vektor_Alignment3.VP)
			End Select
			ptHit_Vektor_Alignment3.ID = GetID.GetNextID(curCSVFeature, ENUM_GETNEXTID_TYPE.POINT)
			' Point 3 is measured under the ID assigned just before.
			ClsSharedSchreibeFeature.ContactVectorPoint(cmd, ptHit_Vektor_Alignment3.VP, curCSVFeature.ArmAssignment, ptHit_Vektor_Alignment3.ID)

			'--------------------------------------Schritt 27----------------------------------------
			Dim ptP25 As WAI.Point = 0.5 * (ptHit_Vektor_Alignment2.VP.Point + ptHit_Vektor_Alignment3.VP.Point)
			Dim strIDUnmittelbareLochNebenPoint As String = GetID.GetNextID(curCSVFeature, ENUM_GETNEXTID_TYPE.POINT)
			If curCSVFeature.EnumVWMP = ENUM_VWMP.VWM2_1 OrElse
				  curCSVFeature.EnumVWMP = ENUM_VWMP.VWM2_2 Then
				'Lochnebenachsenausrichtung bei bogenförmiger Messung
				Schreibe_KommentarNoReport(cmd,
						   New String() {"Schritt 27: Erzeugung Symmetriepunkt 3 aus den Istpunkten 8 und 9"},
						   curCSVFeature, ENUM_SCHRITT.Schritt_27)
			End If
			' The constructed midpoint uses the shared feature normal and refers to both measured
			' points by ID.
			ClsSharedSchreibeFeature.CONST_MID_POINT(cmd, ptP25,
								   m_FeatureNormalVector,
								   ptHit_Vektor_Alignment2.ID,
								   ptHit_Vektor_Alignment3.ID,
								   strIDUnmittelbareLochNebenPoint,
								   curCSVFeature.ArmAssignment)
			'Zuordnung VWHit
			Dim ptUnmittelbaresLochNeben_In_Part As New VWLochmessung.clsVWHit(ptP25, ptHit_Vektor_Alignment2.VP.Vector, strIDUnmittelbareLochNebenPoint)

			'--------------------------------------Schritt 28----------------------------------------
			If curCSVFeature.EnumVWMP = ENUM_VWMP.VWM2_1 OrElse
				  curCSVFeature.EnumVWMP = ENUM_VWMP.VWM2_2 Then
				'Lochnebenachsenausrichtung bei bogenförmiger Messung
				Schreibe_KommentarNoReport(cmd,
						   New String() {"Schritt 28: Verschiebung des aktuellen KS in den Symmetriepunkt 3 in Richtung der relevanten Ebenenachse"},
						   curCSVFeature, ENUM_SCHRITT.Schritt_28)

			End If
			' A hit holding the midpoint, point 2's vector and the midpoint's ID drives the second
			' origin shift.
			Schreibe_AusrichtungTransOffset_VW_HIT(cmd,
												   curCSVFeature,
												   ptUnmittelbaresLochNeben_In_Part,
												   TRANS_OFFSET_MODE.POINT_MODE)
			'----------------------------------------------------------------------------
			ocmd.InsertionPointAfter(cmd)
			' The full path returns the line ID, just like the two-hit exit.
			strReturnnID = strOrigin
		Catch ex As Exception
			' The error is reported, and an empty string is returned because the result is only
			' set at the exits.
			GenericExeptionMessage(ex, "Schreibe_Ausrichtung_Lochnebenachse()")
		End Try
		Return strReturnnID
	End Function

End Module
End Namespace
