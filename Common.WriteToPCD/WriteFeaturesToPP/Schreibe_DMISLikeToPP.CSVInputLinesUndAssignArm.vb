Imports System.Windows.Forms
Imports Common.WriteToPCD.WriteFeaturesToPP.Module_GlobalDeclarations
Imports PCDLRN

Namespace WriteFeaturesToPP
Partial Public Module Schreibe_DMISLikeToPP
#Region "Blöcke zum machen - vielleicht benötigt"
#End Region

#Region "Neu aufbereiten"

    ''' <summary>
    ''' Writes an MTA start/end hook pair with the jump labels _CSV_S and _CSV_E between them. No
    ''' CSV comment lines are written between the labels here.
    ''' </summary>
    Public Sub Schreibe_CSVInputLinesForFeature_2(ByRef cmd As PCDLRN.Command, ByVal curCSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature)

        Try

            'Schreiben des Input Bereiches neu für LANVIZO-Like-Syntax
            'Datum: 17.12.2013

            'CSV-Input-Zeilen als Kommentar schreiben. Dabei müssen die Zeilen für ein Merkmal für Operation zugeordnet werden. Errechnen wir uns. 
            'Wenn noch nicht vorhanden: Semikolon hinzufügen. 
            'Anführungszeichen als Delimiter hinzufügen

            Dim oCmds As PCDLRN.Commands = cmd.Parent

            'MTA_START Block schreiben
            cmd = oCmds.Add(PCDLRN.OBTYPE.T_TB_TCHOOK_EXTENSION, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment)
            cmd.Marked = True
            cmd.PutText(curCSVFeature.CSVFeatureName & "_MTA_S", PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_REMARK, 0)
            cmd.ReDraw()

            Dim tmp_MTA_Start_Hi, tmp_MTA_Start_Lo As Integer

            ' cmd is reassigned for every new command, so the start and end hooks are found again
            ' later by these unique IDs.
            cmd.GetUniqueID(tmp_MTA_Start_Hi, tmp_MTA_Start_Lo)

            oCmds.InsertionPointAfter(cmd)

            cmd = oCmds.Add(PCDLRN.OBTYPE.T_TB_ENDHOOK_EXTENSION, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment)
            cmd.Marked = True
            cmd.ReDraw()

            Dim tmp_MTA_End_Hi, tmp_MTA_End_Lo As Integer

            cmd.GetUniqueID(tmp_MTA_End_Hi, tmp_MTA_End_Lo)

            'Zurück auf den Anfang stellen
            cmd = oCmds.FindByUniqueID(tmp_MTA_Start_Hi, tmp_MTA_Start_Lo)
            cmd.ReDraw()

            ' Inserting after the start hook places the jump labels between the start and end
            ' hooks.
            oCmds.InsertionPointAfter(cmd)

            'Sprungmarke vor dem CSV-Start des Merkmals schreiben.
            Schreibe_Sprungmarke(cmd, curCSVFeature.CSVFeatureName & "_CSV_S", curCSVFeature.ArmAssignment)

            'Cursor zurückstellen
            oCmds.InsertionPointAfter(cmd)

            'Sprungmarke hinter dem CSV-Input des Merkmals schreiben
            Schreibe_Sprungmarke(cmd, curCSVFeature.CSVFeatureName & "_CSV_E", curCSVFeature.ArmAssignment)

            'MTA_Start-Befehl ausklappen
            cmd = oCmds.FindByUniqueID(tmp_MTA_Start_Hi, tmp_MTA_Start_Lo)
            cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_IF_CONDITION, 0)

            'Cursor zurückstellen
            cmd = oCmds.FindByUniqueID(tmp_MTA_End_Hi, tmp_MTA_End_Lo)
            ' Leaves the insertion point after the end hook, so the caller's next command goes
            ' behind the whole block; cmd ends on the end hook.
            oCmds.InsertionPointAfter(cmd)


        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_CSVInputLinesForFeature")
        End Try

    End Sub

    ''' <summary>
    ''' Same block as Schreibe_CSVInputLinesForFeature_2, but the operation's CSV input line goes
    ''' between the two jump labels as a comment.
    ''' </summary>
    Public Sub Schreibe_CSVInputLinesForOperation(ByRef cmd As PCDLRN.Command, ByVal curOPR As ProcessINSFile.ProcessINSFile.CSV_OPR)

        Try

            'Schreiben des Input Bereiches neu für LANVIZO-Like-Syntax
            'Datum: 17.12.2013

            'CSV-Input-Zeilen als Kommentar schreiben. Dabei müssen die Zeilen für ein Merkmal für Operation zugeordnet werden. Errechnen wir uns. 
            'Wenn noch nicht vorhanden: Semikolon hinzufügen. 
            'Anführungszeichen als Delimiter hinzufügen

            Dim oCmds As PCDLRN.Commands = cmd.Parent

            'MTA_START Block schreiben
            cmd = oCmds.Add(PCDLRN.OBTYPE.T_TB_TCHOOK_EXTENSION, True)
            Sub_AssignArm(cmd, curOPR.ArmAssignment)
            cmd.Marked = True
            cmd.PutText(curOPR.Name & "_MTA_S", PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_REMARK, 0)
            cmd.ReDraw()

            Dim tmp_MTA_Start_Hi, tmp_MTA_Start_Lo As Integer

            cmd.GetUniqueID(tmp_MTA_Start_Hi, tmp_MTA_Start_Lo)

            oCmds.InsertionPointAfter(cmd)

            cmd = oCmds.Add(PCDLRN.OBTYPE.T_TB_ENDHOOK_EXTENSION, True)
            Sub_AssignArm(cmd, curOPR.ArmAssignment)
            cmd.Marked = True
            cmd.ReDraw()

            Dim tmp_MTA_End_Hi, tmp_MTA_End_Lo As Integer

            cmd.GetUniqueID(tmp_MTA_End_Hi, tmp_MTA_End_Lo)

            'Zurück auf den Anfang stellen
            cmd = oCmds.FindByUniqueID(tmp_MTA_Start_Hi, tmp_MTA_Start_Lo)
            cmd.ReDraw()

            oCmds.InsertionPointAfter(cmd)

            'Sprungmarke vor dem CSV-Start des Merkmals schreiben.
            Schreibe_Sprungmarke(cmd, curOPR.Name & "_CSV_S", curOPR.ArmAssignment)

            'Cursor zurückstellen
            oCmds.InsertionPointAfter(cmd)

            'Kommentarblöcke für CSV-Input
            Schreibe_KommentarNoReport(cmd, curOPR.CSVInputLine, curOPR.ArmAssignment)

            'Sprungmarke hinter dem CSV-Input des Merkmals schreiben
            'Neue Forderung: die Sprungmarken für OPR immer einbauen
            Schreibe_Sprungmarke(cmd, curOPR.Name & "_CSV_E", curOPR.ArmAssignment)

            'MTA_Start-Befehl ausklappen
            cmd = oCmds.FindByUniqueID(tmp_MTA_Start_Hi, tmp_MTA_Start_Lo)
            cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_IF_CONDITION, 0)

            'Cursor zurückstellen
            cmd = oCmds.FindByUniqueID(tmp_MTA_End_Hi, tmp_MTA_End_Lo)
            oCmds.InsertionPointAfter(cmd)


        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_CSVInputLinesForOperation")
        End Try

    End Sub

    ''' <summary>
    ''' Writes a check-alignment block that translates along the feature's level axis by the signed
    ''' thickness. Thick must already hold the adjusted value.
    ''' </summary>
    Public Sub Schreibe_Ausrichtung_Offset(ByRef cmd As PCDLRN.Command,
                                                                       ByVal curCSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature,
                                                                       ByVal IsNegative As Boolean)
        Try

            'Neue variante. Fälle spielen nur eine Rolle in den Überschriften
            'Annahme: bei mehr als einen Fall spielt nur der erste eine Rolle (Flip variabel aber nur für die Eindeutigkeit von Parameter-Satz)

            Dim oCmds As PCDLRN.Commands = cmd.Parent

            'Grundidee: wir machen einen Align für die Messung bei der Measurements letztlich liegen
            'Dann wieder die Flip-Aligns davor
            'Der Wert muss hier schon angepasst sein (Thick() In Stapel drin)


            'Warum eigentlich immer Y?
            'Letztlich muss hier aber die Lage des Merkmals im Koordinatenssystem berücksichtigt werden!

            Dim tmpOffset As String = curCSVFeature.ThicknessOffset
            ' CDbl and ToString both use the current culture, so Thick must use the system decimal
            ' separator. A non-numeric Thick throws here, before any command is added.
            Dim dThickness = CDbl(curCSVFeature.Thick)

            Select Case m_FeaturePCDLevelAxis

                Case PCDLRN.ENUM_AXIS_TYPE.PCDAXIS_X,
                     PCDLRN.ENUM_AXIS_TYPE.PCDAXIS_Z

                    ' For the X and Z level axes the thickness is negated before IsNegative is
                    ' applied; Y and the move_ axes keep its sign. Example: Thick 2.5 on Z gives
                    ' -2.5, or 2.5 with IsNegative; on Y it gives 2.5, or -2.5 with IsNegative.
                    dThickness = dThickness * (-1)

            End Select

            If IsNegative = True Then
                tmpOffset = (-dThickness).ToString()
            Else
                tmpOffset = dThickness.ToString()
            End If

            Dim tmpNumberOfAxis As Integer

            ' For any other level axis tmpNumberOfAxis stays 0, and 0 is passed as the alignment
            ' mode toggle.
            Select Case m_FeaturePCDLevelAxis
                Case PCDLRN.ENUM_AXIS_TYPE.PCDAXIS_X, PCDLRN.ENUM_AXIS_TYPE.PCDAXIS_move_X
                    tmpNumberOfAxis = 1

                Case PCDLRN.ENUM_AXIS_TYPE.PCDAXIS_Y, PCDLRN.ENUM_AXIS_TYPE.PCDAXIS_move_Y
                    tmpNumberOfAxis = 2

                Case PCDLRN.ENUM_AXIS_TYPE.PCDAXIS_Z, PCDLRN.ENUM_AXIS_TYPE.PCDAXIS_move_Z
                    tmpNumberOfAxis = 3
            End Select
            Dim tmp_Fall As PCDLRN.Variable
            ' The value of this expression becomes the first alignment parameter. tmpIDs must be
            ' filled before m_AlignmentID_LearnMode is overwritten, or the previous ID is lost.
            tmp_Fall = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")

            'Neue Variante
            'Vorherige Alignment-ID Setzen
            Dim tmpIDs() As String = {tmp_Fall.StringValue, m_AlignmentID_LearnMode}
            'Neue Alignment-ID Generieren
            m_AlignmentID_LearnMode = GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

            ' Block order is CHECK_ALIGNMENT, TRANSLATE, END_CHECK_ALIGNMENT, each marked and on
            ' the feature's arm.
            cmd = oCmds.Add(PCDLRN.OBTYPE.T_TB_CHECK_ALIGNMENT, True)
            'Arm zuweisen
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment)
            cmd.Marked = True
            cmd.PutText(m_AlignmentID_LearnMode, PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_REMARK, 0)
            cmd.PutText(tmpIDs(0), PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_OTHER_PARAMETER, 1)
            cmd.PutText(tmpIDs(1), PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_OTHER_PARAMETER, 2)
            cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_PARAMETER, 0)

            cmd = oCmds.Add(PCDLRN.OBTYPE.T_TB_TRANSLATE, True)
            'Arm zuweisen
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment)
            cmd.Marked = True
            cmd.SetToggleString(tmpNumberOfAxis, PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_ALIGNMENT_MODE, 0)
            cmd.PutText(tmpOffset, PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_TRANSLATE, 0)

            cmd = oCmds.Add(PCDLRN.OBTYPE.T_TB_END_CHECK_ALIGNMENT, True)
            'Arm zuweisen
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment)
            cmd.Marked = True

            Dim LocalCMD As New ProcessThePPCommands.ProcessThePPCommands.oCmdUid
            ' The end command's ID is kept because cmd is reassigned for the redraw. cmd finally
            ' returns to END_CHECK_ALIGNMENT so the caller continues after the block.
            cmd.GetUniqueID(LocalCMD.Hi, LocalCMD.Lo)

            ' m_LastAlignmentUID is set outside this method, so this redraws that earlier
            ' alignment, not the block just added.
            cmd = oCmds.FindByUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)
            cmd.ReDraw()

            'ab an die ursprüngliche Stelle gehen
            cmd = oCmds.FindByUniqueID(LocalCMD.Hi, LocalCMD.Lo)


        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_AusrichtungZurMessungGegenlaeufig")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a check-alignment block whose coordinate change refers to sMeasFeatureID on the level
    ''' axis. It redraws its own start command, not m_LastAlignmentUID.
    ''' </summary>
    Public Sub Schreibe_Ausrichtung_Trans(ByRef cmd As PCDLRN.Command, ByVal curCSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature, ByVal sMeasFeatureID As String)

        Try

            'Neue variante. Fälle spielen nur eine Rolle in den Überschriften
            'Annahme: bei mehr als einen Fall spielt nur der erste eine Rolle (Flip variabel aber nur für die Eindeutigkeit von Parameter-Satz)
            Dim oCmds As PCDLRN.Commands = cmd.Parent

            'Warum eigentlich immer Y?
            'Letztlich muss hier aber die Lage des Merkmals im Koordinatenssystem berücksichtigt werden!

            Dim tmpNumberOfAxis As Integer

            Select Case m_FeaturePCDLevelAxis
                Case PCDLRN.ENUM_AXIS_TYPE.PCDAXIS_X, PCDLRN.ENUM_AXIS_TYPE.PCDAXIS_move_X
                    tmpNumberOfAxis = 1
                Case PCDLRN.ENUM_AXIS_TYPE.PCDAXIS_Y, PCDLRN.ENUM_AXIS_TYPE.PCDAXIS_move_Y
                    tmpNumberOfAxis = 2
                Case PCDLRN.ENUM_AXIS_TYPE.PCDAXIS_Z, PCDLRN.ENUM_AXIS_TYPE.PCDAXIS_move_Z
                    tmpNumberOfAxis = 3
            End Select

            Dim tmp_Fall As PCDLRN.Variable
            tmp_Fall = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")

            ' The ID list is built before the new alignment ID is generated, so the second
            ' parameter is the previous ID, as in Schreibe_Ausrichtung_Offset.
            Dim tmpIDs() As String = {tmp_Fall.StringValue, m_AlignmentID_LearnMode}

            'Neue Alignment-ID Generieren
            m_AlignmentID_LearnMode = GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

            cmd = oCmds.Add(PCDLRN.OBTYPE.T_TB_CHECK_ALIGNMENT, True)

            'Ausrichtung wird bei Lanvizo-Like-Richtung speziell gesetzt

            Dim CMDCopyUID As New ProcessThePPCommands.ProcessThePPCommands.oCmdUid
            cmd.GetUniqueID(CMDCopyUID.Hi, CMDCopyUID.Lo)

            'Arm zuweisen
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment)
            cmd.Marked = True
            cmd.PutText(m_AlignmentID_LearnMode, PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_REMARK, 0)
            cmd.PutText(tmpIDs(0), PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_OTHER_PARAMETER, 1)
            cmd.PutText(tmpIDs(1), PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_OTHER_PARAMETER, 2)
            cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_PARAMETER, 0)

            cmd = oCmds.Add(PCDLRN.OBTYPE.T_TB_CHANGE_COORDINATES, True)
            cmd.PutText(sMeasFeatureID, PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_OTHER_PARAMETER, 1)

            'Arm zuweisen
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment)
            cmd.Marked = True

            cmd.SetToggleString(tmpNumberOfAxis, PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_ALIGNMENT_MODE, 0)
            cmd.ReDraw()

            cmd = oCmds.Add(PCDLRN.OBTYPE.T_TB_END_CHECK_ALIGNMENT, True)
            'Arm zuweisen
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment)

            cmd.Marked = True
            Dim LocalCMD As New ProcessThePPCommands.ProcessThePPCommands.oCmdUid
            cmd.GetUniqueID(LocalCMD.Hi, LocalCMD.Lo)

            cmd = oCmds.FindByUniqueID(CMDCopyUID.Hi, CMDCopyUID.Lo)
            cmd.ReDraw()

            'ab an die ursprüngliche Stelle gehen
            cmd = oCmds.FindByUniqueID(LocalCMD.Hi, LocalCMD.Lo)

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_Ausrichtung_Trans")
        End Try

    End Sub

    Public Sub Schreibe_VariableFlipMessungGegenlaeufig_DMISLike(ByRef cmd As PCDLRN.Command, ByVal curCSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature)

        Try

            Dim oCmds As PCDLRN.Commands = cmd.Parent

            ' In XML mode only the heading comment goes to the XML writer; no command is added and
            ' cmd is unchanged.
            If m_IsXMLFileAskedFor = True Then

                Schreibe_PCDCommandsInXMLDatei.XMLSchreibe_KommentarNoReport_XML(m_XMLTextWriter, "$$ GEGENLAEUFIG")

            Else

                'Die Anweisungen:
                'Fall $$ GEGENLAEUFIG
                'ROTATE VALUE = 180
                'End
                '

                'Variable Flip
                cmd = oCmds.Add(PCDLRN.OBTYPE.T_TB_REM, True)

                'Arm zuweisen
                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment)

                cmd.Marked = True
                cmd.SetToggleString(4, PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_CASE_IN_WORKPIECE, 0)

                cmd.PutText("$$ GEGENLAEUFIG", PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_SYSTEM_VARIABLE_OPERAND, 1)
                cmd.PutText("ROTATE VALUE = 180", PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_SYSTEM_VARIABLE_OPERAND, 2)
                ' Thick is inserted as text without conversion, unlike the offset alignment, which
                ' parses it.
                cmd.PutText("THICKNESS    = " & curCSVFeature.Thick, PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_SYSTEM_VARIABLE_OPERAND, 3)
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_OPERAND2_ARM, 0)

            End If

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_VariableFlipMessungGegenlaeufig_DMISLike")
        End Try

    End Sub

    Public Sub Schreibe_Variable_TELRILINStandardPart(ByRef cmd As PCDLRN.Command, ByVal CurCSVFeature As ProcessINSFile.ProcessINSFile.ClsCSVFeature)
        Try

            'Sonderfall:
            'in Sao sind hier auch OPR-Sätze dabei, die es so in NewMac nicht gibt. Im Rahmen von GetFeatureSteps kommen diese OPR-Sätze nicht mit. Daher hier nur wegholen, wenn ID.0 gefüllt ist. 
            If String.IsNullOrEmpty(CurCSVFeature.Normteil.ID) = True Then Exit Sub

            Dim oCmds As PCDLRN.Commands = cmd.Parent

            ' Inserting after cmd first puts the variable directly behind the caller's command.
            ' The second insertion point keeps later commands behind the variable.
            oCmds.InsertionPointAfter(cmd)

            'Die Anweisungen:
            'TELRILIN_STANDARDPART
            '
            '
            'End
            '
            'Dabei steht in TELRILIN_STANDARDPART in der Zeile darunter die Normteil.ID.0 in Anführungszeichen: "ABC"

            cmd = oCmds.Add(PCDLRN.OBTYPE.T_TB_USER_VARIABLE, True)

            'Arm zuweisen
            Sub_AssignArm(cmd, CurCSVFeature.ArmAssignment)
            cmd.Marked = True
            cmd.PutText("TELRILIN_STANDARDPART", PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_VARIABLE, 0)
            ' The ID is wrapped in double quotes so the expression is a string literal, for
            ' example ID ABC gives "ABC".
            cmd.PutText("""" & CurCSVFeature.Normteil.ID & """", PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_EXPRESSION, 0)

            oCmds.InsertionPointAfter(cmd)

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_Variable_TELRILINStandardPart")
        End Try
    End Sub


#End Region

#Region "Sub_AssignArm"
    Public Function Sub_AssignArm(ByRef curCmd As PCDLRN.Command,
                                         ByVal ArmAssignment As ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT,
                                         Optional ByVal IsArmAssignmentUnconditioned As Boolean = False) As Boolean

        ' True only when every step ran; on an exception a message box is shown and the result
        ' stays False, with the command possibly half assigned.
        Sub_AssignArm = False

        Try

            Dim oPP As PartProgram = curCmd.Parent.Parent
            Dim i_StartArm As Integer = oPP.CurrentArm
            Dim i_CurrentArm As Integer = oPP.CurrentArm

            Dim oParentPP As PartProgram = curCmd.Parent.Parent
            Dim l_Chg_Arm As Boolean = False

            Select Case ArmAssignment
                Case ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.A_Arm
                    ' Only A and B update i_ActArm, and CurrentArm is switched only when the
                    ' requested arm differs from the last A or B request. A C or automatic command
                    ' in between does not reset it, so returning to the same arm sets no new
                    ' CurrentArm.
                    If i_ActArm <> ArmAssignment Then
                        i_ActArm = ArmAssignment
                        l_Chg_Arm = True
                    End If

                Case ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.B_Arm
                    If i_ActArm <> ArmAssignment Then
                        i_ActArm = ArmAssignment
                        l_Chg_Arm = True
                    End If

            End Select

            Select Case ArmAssignment
                Case ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.A_Arm

                    If l_Chg_Arm = True Then oParentPP.CurrentArm = 1
                    curCmd.SetMasterArm()

                Case ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.B_Arm

                    ' The mode is toggled only while the program reports no slave connection, so
                    ' later B commands skip this.
                    If oPP.ConnectedToSlave = False Then
                        'sollte passieren, wenn Arm-Umschaltung aufgrund eines Befehls notwendig.
                        'Aufgrund von  ePPStartup14.ConnectedToSlave = true ;  schaltet DMIS in Carm-Mode
                        oPP.ToggleMasterSlaveMode()
                        m_IsMultipleArm = True
                    End If

                    If l_Chg_Arm = True Then oParentPP.CurrentArm = 2
                    curCmd.SetSlaveArm()

                Case ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.C_Arm
                    curCmd.SetBothArms()

                ' Follows the part program's current arm; any value other than 1 or 2 leaves the
                ' command's arm as it was. Other assignment values set no arm, but the command is
                ' still redrawn and True returned.
                Case ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.AutomaticSwitch
                    Select Case oPP.CurrentArm
                        Case 1
                            curCmd.SetMasterArm()
                        Case 2
                            curCmd.SetSlaveArm()
                    End Select
            End Select

            curCmd.ReDraw()
            Sub_AssignArm = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Sub_AssignArm", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Function

#End Region

End Module
End Namespace
