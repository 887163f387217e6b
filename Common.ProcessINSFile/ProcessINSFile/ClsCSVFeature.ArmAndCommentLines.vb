' Writes inspection commands into the part program that owns a given command: arm assignment, a
' block of comment lines from TXT, and a dimension group built from the TG tolerance items. Each
' writer inserts its new command directly after the command it was given, then inserts the next
' one after that, so the output keeps the order of the source items. Sub_AssignArm is called on
' every new command and keeps the last chosen arm in i_ActArm. Each public function reports errors
' in a message box and returns False instead of throwing.
Imports System.Enum
Imports System.Math
Imports System.Windows
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Cryptography
Imports Common.BasisKlassen.clsBasisKlassen
Imports Common.Math.clsMathStatic
Imports Common.ProcessINSFile.ProcessINSFile.CSV_TG
Imports Common.ProcessINSFile.ProcessINSFile.CSV_TXT
Imports Common.CommonEnumerations
Imports Common.ProcessINSFile.ProcessINSFile.ClsCSVFeatures
Imports Common.PCDWrapper
Imports LNR = PCDLRN
Namespace ProcessINSFile

	Partial Public Class ClsCSVFeature

		''' <summary>
		''' Returns True once the arm is applied. The part program's CurrentArm is changed only when
		''' the requested arm differs from i_ActArm, so consecutive commands for the same arm do not
		''' switch it again. BOTHARMS updates i_ActArm but leaves CurrentArm as it is.
		''' </summary>
		Public Function Sub_AssignArm(ByRef curCmd As LNR.Command, ByVal ArmAssignment As ENUM_ARMASSIGNMENT, Optional IsArmAssignmentUnconditioned As Boolean = False) As Boolean
			Dim bool_ReturnValue As Boolean = False
			Dim CurArmAssignment As ENUM_ARMASSIGNMENT
			Try
				' The command's parent is its Commands collection, and that collection's parent is
				' the part program.
				Dim p As LNR.PartProgram = curCmd.Parent.Parent

				Dim IsNewCommand As Boolean = False

				CurArmAssignment = ArmAssignment

				If Not i_ActArm = CInt(CurArmAssignment) Then
					i_ActArm = CInt(CurArmAssignment)
					IsNewCommand = True
				End If

				Select Case CurArmAssignment
					Case ENUM_ARMASSIGNMENT.ARM1
						If IsNewCommand Then p.CurrentArm = 1
						curCmd.SetMasterArm()
					Case ENUM_ARMASSIGNMENT.ARM2
						If IsNewCommand Then p.CurrentArm = 2
						curCmd.SetSlaveArm()
					Case ENUM_ARMASSIGNMENT.BOTHARMS
						curCmd.SetBothArms()
				End Select
				curCmd.ReDraw()
				bool_ReturnValue = True

			Catch ex As Exception
				System.Windows.MessageBox.Show(ex.Message, "Sub_AssignArm", 0, MessageBoxImage.Exclamation)
			End Try
			Return bool_ReturnValue
		End Function
		''' <summary>
		''' cmd is ByRef, so on return the caller holds the new comment command and can insert
		''' further commands after it. If TXT is missing or empty, nothing is inserted and the
		''' result is still True.
		''' </summary>
		Public Function Schreibe_KommentarzeilenFürCSVFeature(ByRef cmd As LNR.Command) As Boolean
			Dim bool_ReturnValue As Boolean = False
			Try
				Dim cmds As LNR.Commands = cmd.Parent

				If Not TXT Is Nothing Then
					If Not TXT.Items.Count = 0 Then

						' The new comment is placed directly after the incoming command.
						cmds.InsertionPointAfter(cmd)
						cmd = cmds.Add(LNR.OBTYPE.CMD_COMMENT, True)
						Sub_AssignArm(cmd, ArmAssignment, False)
						cmd.SetToggleString(2, LNR.ENUM_FIELD_TYPES.TOGGLESTRING, 0)

						Dim cmtCurCmd As LNR.Comment = cmd.CommentCommand
						Dim intIndex_CommentLine As Integer = 0

						For idx As Integer = 0 To TXT.Items.Count - 1
							intIndex_CommentLine += 1

							' Empty entries are replaced by a single space in TXT itself, so the
							' source list is changed as well.
							If String.IsNullOrEmpty(TXT.Items(idx)) Then
								TXT.Items(idx) = " "
							End If

							cmtCurCmd.SetLine(intIndex_CommentLine, TXT.Items(idx))

						Next
						cmd.Marked = True
						cmd.ReDraw()
					End If
				End If
				bool_ReturnValue = True
			Catch ex As Exception
				System.Windows.MessageBox.Show(ex.Message, "ClsCSVFeature - Schreibe_KommentarzeilenFürCSVFeature()", 0, MessageBoxImage.Exclamation)
			End Try
			Return bool_ReturnValue
		End Function
		''' <summary>
		''' cmd is ByVal, so the caller's command reference is not moved forward. The function also
		''' stores CurArmAssignment in the ArmAssignment field, which every later Sub_AssignArm call
		''' here uses.
		''' </summary>
		Public Function Schreibe_QualitätsKriteriumFürCSVFeature(ByVal cmd As LNR.Command,
																 ByVal CurArmAssignment As ENUM_ARMASSIGNMENT,
																 ByVal sDimensionID As String) As Boolean

			Dim cmds As LNR.Commands = cmd.Parent
			Dim bool_ReturnValue = False

			Try

				ArmAssignment = CurArmAssignment

				' If the feature name has an underscore at this position, the function ends before
				' anything is inserted and returns False.
				If String.Equals(CSVFeatureName.Substring(11, 1), "_") Then
					Exit Function
				End If

				Dim dim_new As LNR.DimensionCmd

				If Not TG Is Nothing Then
					If Not TG.TolItems.Count = 0 Then

						cmds.InsertionPointAfter(cmd)
						cmd = cmds.Add(LNR.OBTYPE.CMD_DIMENSION, True)
						Sub_AssignArm(cmd, ArmAssignment, False)

						dim_new = cmd.DimensionCommand

						Dim strTemp As String
						Dim strResult As String = ""

						' Only the non-digit characters of the generated ID are kept. For example,
						' "DIM12" becomes "DIM", and with feature name "ABC" the ID becomes
						' "DIM_ABC".
						strTemp = dim_new.ID

						For Each strLetter As Char In strTemp
							If Not Char.IsDigit(strLetter) Then
								strResult = strResult & strLetter
							End If
						Next

						If Not sDimensionID Is Nothing Then
							dim_new.ID = sDimensionID
						Else
							Dim CSVFeatureName_RPS_Corrected As String = CSVFeatureName

							' For an RPS alignment dimension that is not secondary, an underscore
							' is appended to the name and the flag is cleared, so only the next
							' dimension written receives that suffix.
							If Not RPSAlignmentFeature Is Nothing AndAlso Not IsNebenRPS AndAlso RPSAlignmentFeature.IsDimensionInRPSAlignment Then
								CSVFeatureName_RPS_Corrected = CSVFeatureName_RPS_Corrected & "_"
								RPSAlignmentFeature.IsDimensionInRPSAlignment = False
							End If

							dim_new.ID = strResult & "_" & CSVFeatureName_RPS_Corrected
						End If

						Dim csv_FeatureName As String = CSVFeatureName
						' In ESF mode the feature is referenced as an expression of the form
						' NAME.ITEM[NAME] instead of being assigned directly to Feat1.
						If IsWrittenAs.IsESF Then
							csv_FeatureName = CSVFeatureName & ".ITEM[" & CSVFeatureName & "]"
							cmd.PutText(csv_FeatureName, LNR.ENUM_FIELD_TYPES.FIELD_FEATURE1, 0)
							cmd.SetExpression(csv_FeatureName, LNR.ENUM_FIELD_TYPES.FIELD_FEATURE1, 0)
						Else
							dim_new.Feat1 = csv_FeatureName
						End If

						cmd.Marked = True
						' The final ID is stored in PCDDimensionID for use outside this method.
						PCDDimensionID = dim_new.ID

						' Each tolerance item adds one axis or size line after the previous one.
						' Types 10, 11 and 12 become X, Y and Z, 13 becomes a diameter, 4 a
						' diameter or chamfer, and 2 a radius.
						For Each curTOL As CSV_TOL In TG.TolItems
							Select Case curTOL.Type
								Case "10"
									' Axis lines are written when the item's flag is "1", or for
									' every item when the settings make XYZ output unconditional.
									If curTOL.OutputFlag = "1" OrElse Parent.CSVSettings.IsXYZOutputUnconditioned Then
										cmds.InsertionPointAfter(cmd)
										cmd = cmds.Add(LNR.OBTYPE.CMD_DIMENSION_X, True)
										Sub_AssignArm(cmd, ArmAssignment, False)
										dim_new = cmd.DimensionCommand

										Select Case PCDFeatureFeatureType
											Case LNR.OBTYPE.FEAT_LCIR
												' For FEAT_LCIR the nominal is a distance rather
												' than a coordinate. For example, X = 105 and I =
												' 100 give a nominal of 5.
												dim_new.NOMINAL = Abs(X - I)
											Case Else
												dim_new.NOMINAL = X
										End Select

										dim_new.Plus = curTOL.Upper
										' The lower tolerance is negated for Minus, so a Lower
										' value of -0.2 is stored as 0.2.
										dim_new.Minus = -curTOL.Lower

										cmd.ReDraw()
									End If
								Case "11"
									If curTOL.OutputFlag = "1" OrElse Parent.CSVSettings.IsXYZOutputUnconditioned Then
										cmds.InsertionPointAfter(cmd)
										cmd = cmds.Add(LNR.OBTYPE.CMD_DIMENSION_Y, True)
										Sub_AssignArm(cmd, ArmAssignment, False)
										dim_new = cmd.DimensionCommand

										Select Case PCDFeatureFeatureType
											Case LNR.OBTYPE.FEAT_LCIR
												dim_new.NOMINAL = Abs(Y - J)
											Case Else
												dim_new.NOMINAL = Y
										End Select

										dim_new.Plus = curTOL.Upper
										dim_new.Minus = -curTOL.Lower

										cmd.ReDraw()
									End If
								Case "12"
									If curTOL.OutputFlag = "1" OrElse Parent.CSVSettings.IsXYZOutputUnconditioned Then
										cmds.InsertionPointAfter(cmd)
										cmd = cmds.Add(LNR.OBTYPE.CMD_DIMENSION_Z, True)
										Sub_AssignArm(cmd, ArmAssignment, False)
										dim_new = cmd.DimensionCommand

										Select Case PCDFeatureFeatureType
											Case LNR.OBTYPE.FEAT_LCIR
												dim_new.NOMINAL = Abs(Z - K)
											Case Else
												dim_new.NOMINAL = Z
										End Select
										dim_new.Plus = curTOL.Upper
										dim_new.Minus = -curTOL.Lower
										cmd.ReDraw()
									End If

								Case "13"
									' Diameter, chamfer and radius lines depend only on the item's
									' own flag; the unconditional XYZ setting does not apply to
									' them.
									If curTOL.OutputFlag = "1" Then
										cmds.InsertionPointAfter(cmd)
										cmd = cmds.Add(LNR.OBTYPE.CMD_DIMENSION_DIAMETER, True)
										Sub_AssignArm(cmd, ArmAssignment, False)

										dim_new = cmd.DimensionCommand

										dim_new.NOMINAL = Var1
										dim_new.Plus = curTOL.Upper
										dim_new.Minus = -curTOL.Lower

										cmd.ReDraw()
									End If

								Case "4"
									If curTOL.OutputFlag = "1" Then
										cmds.InsertionPointAfter(cmd)
										' For these feature types, type 4 produces a diameter with
										' nominal Var1. For any other feature type it produces a
										' chamfer with nominal Var2.
										Select Case PCDFeatureFeatureType
											Case LNR.OBTYPE.FEAT_GPT3,
												 LNR.OBTYPE.FEAT_GPT5,
												 LNR.OBTYPE.FEAT_LCIR,
												 LNR.OBTYPE.FEAT_UDF_656,
												 LNR.OBTYPE.FEAT_UDF_657
												cmd = cmds.Add(LNR.OBTYPE.CMD_DIMENSION_DIAMETER, True)
												Sub_AssignArm(cmd, ArmAssignment, False)
												dim_new = cmd.DimensionCommand
												dim_new.NOMINAL = Var1

											Case Else
												cmd = cmds.Add(LNR.OBTYPE.CMD_DIMENSION_CHAMFER, True)
												Sub_AssignArm(cmd, ArmAssignment, False)
												dim_new = cmd.DimensionCommand
												dim_new.NOMINAL = Var2

										End Select
										dim_new = cmd.DimensionCommand

										dim_new.Plus = curTOL.Upper
										dim_new.Minus = -curTOL.Lower
										cmd.ReDraw()
									End If
								Case "2"
									If curTOL.OutputFlag = "1" Then
										cmds.InsertionPointAfter(cmd)
										' A radius line receives tolerances only; no nominal is
										' set here.
										cmd = cmds.Add(LNR.OBTYPE.CMD_DIMENSION_RADIUS, True)
										Sub_AssignArm(cmd, ArmAssignment, False)

										dim_new = cmd.DimensionCommand
										dim_new.Plus = curTOL.Upper
										dim_new.Minus = -curTOL.Lower

										cmd.ReDraw()
									End If
								Case Else
									' An unknown type code is shown to the user, and the loop
									' continues with the next item.
									System.Windows.MessageBox.Show("Schreibe_QualitätsKriteriumFürCSVFeature curTOL.Type: " & curTOL.Type)
							End Select
						Next

						' A dimension text command closes the group directly after the last line
						' written.
						cmds.InsertionPointAfter(cmd)
						cmd = cmds.Add(LNR.OBTYPE.CMD_DIMENSION_TEXT, True)
						Sub_AssignArm(cmd, ArmAssignment, False)

					End If
				End If

				bool_ReturnValue = True

			Catch ex As Exception
				System.Windows.MessageBox.Show(ex.Message, "Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature", 0, MessageBoxImage.Exclamation)
			End Try

			Return bool_ReturnValue
		End Function

	End Class

End Namespace
