' Generates PC-DMIS part-program commands through the PCDLRN automation interface for two jobs: a
' search routine that drives into a hole centre, and the approach moves along a plane or feature
' normal. Each method reaches the command list through cmd.Parent and adds commands at the current
' insertion point. It also moves that insertion point, and it returns the last inserted command
' through the ByRef cmd. The search routine calls the plane-normal move in the middle of its
' sequence. The move methods share module-level state: the CAD-to-part matrix, the plane and
' feature normal vectors, and the cached theoretical probe radius.
Imports PCDLRN
Imports Common.Math.NewMathRoutines.ClsMathStatic
Imports Common.Math.NewMathRoutines.Matrix3x3
Imports Common.Math.NewMathRoutines.Vektor3
Imports Common.WriteToPCD.NS_WritePCDCommandsFromCSVFeature
Imports Common.Math.NewMathRoutines.Ebene3D
Imports Common.Math.NewMathRoutines.HelpFunctions
Imports Common.Math.NewMathRoutines.Point3D
Imports Common.Math.NewMathRoutines.Zylinder3D
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports Common.WriteToPCD.ClsWriteToPCD
Imports Common.ProcessINSFile
Imports Common.ProcessINSFile.ProcessINSFile
Imports PCDLRN.ENUM_FIELD_TYPES
Imports Common.PCDWrapper
Imports Common.PCDWrapper.ClsPcdWrapper
Imports Common.ProcessThePPCommands.ProcessThePPCommands

Namespace WriteFeaturesToPP

Partial Public Module Schreibe_DMISLikeToPP

    ''' <summary>
    ''' Writes a search block. The outer pair is a DECI with the expression SL2==1, then an IF.
    ''' Inside it come the MPGF error handler, an increment move, a touch move, a touch measurement,
    ''' a head command, the plane-normal move and a second increment. A second DECI with MPGF==0,
    ''' then an IF, wraps a comment and a jump to the label FeatureName_E. On return, cmd is the
    ''' outer IF and the insertion point is behind it. On an exception, commands that were already
    ''' added stay in the program.
    ''' </summary>
    Public Sub Schreibe_Suchlauf2_CNCSucheLochmitte_DMISLike(ByRef cmd As PCDLRN.Command, ByVal curCSVFeature As ClsCSVFeature)
        Dim CmdChild As PCDLRN.Command
        Try
            Dim Cmds As PCDLRN.Commands = cmd.Parent
            ' Prehit ermitteln
            Dim prehit As Double
            prehit = GetCurrentPrehit(cmd)

            ' Touch target: lAus lies checkdistance behind the feature centre, against the plane
            ' vector. Example: centre (10,0,5), vector (0,0,1), checkdistance 3 gives (10,0,2).
            Dim checkdistance = My.Settings.CheckDistanceLochsuche
            Dim lEinstieg = New Common.Math.SOLLETIX.Vektor3
            Dim lAus As Common.Math.SOLLETIX.Point
            lEinstieg = curCSVFeature.GetPlaneVectorFlipDependent.ToLocalCoordinates(cmd)
            lAus = curCSVFeature.GetFeatureCenterFlipDependent.ToLocalCoordinates(cmd) - checkdistance * lEinstieg

            Dim comment As String = "$$ SUCHLAUF2 IN LOCHMITTE EINFAHREN"
            ' Adding the comment replaces cmd, so from here on cmd always refers to the newest
            ' command, not the caller's original one.
            cmd = Cmds.Add(PCDLRN.OBTYPE.PCD_COMMENT, True)
            cmd.Marked = True

            cmd.SetToggleString(4, ENUM_FIELD_TYPES.LINE_TYPE_COMMENT)
            cmd.PutText(comment, ENUM_FIELD_TYPES.COMMENT_TEXT, 1)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.COMMENT_OUT)

            Dim Uid1 As New Common.ProcessThePPCommands.ProcessThePPCommands.oCmdUid
            Dim Uid2 As New Common.ProcessThePPCommands.ProcessThePPCommands.oCmdUid

            'finde fangmoeglichkeit
            cmd = Cmds.Add(PCDLRN.OBTYPE.PCD_MERGE, True)
            cmd.Marked = True
            ' Sets the variable SL2 to 0 ahead of the DECI built below; the DECI tests SL2==1.
            cmd.PutText("SL2", ENUM_FIELD_TYPES.MERGE_TEXT)
            cmd.PutText("0", ENUM_FIELD_TYPES.DECI_OUT)

            Dim cmdUid_Loop1 As New ClsUID              ' UID
            Dim cmdUid_Loop2 As New ClsUID              ' UID


            ' The DECI and IF are created first as an empty pair and found again later by their
            ' unique IDs. The code cannot rely on cmd, because cmd is overwritten by every Add.
            cmd = Cmds.Add(PCDLRN.OBTYPE.PCD_DECI, True)
            cmd.PutText("1", ENUM_FIELD_TYPES.DECI_OUT)
            cmd.GetUniqueID(cmdUid_Loop1.Hi, cmdUid_Loop1.Lo)

            cmd.Marked = True
            cmd.PutText("3", ENUM_FIELD_TYPES.CODI_TEXT)
            ' With the insertion point after the DECI, the IF is placed directly behind it. The
            ' DECI is looked up again afterwards, so the body can be written between the two.
            Cmds.InsertionPointAfter(cmd)

            cmd = Cmds.Add(PCDLRN.OBTYPE.PCD_IF, True)
            cmd.Marked = True
            cmd.PutText("3", ENUM_FIELD_TYPES.CODI_TEXT)
            cmd.GetUniqueID(cmdUid_Loop2.Hi, cmdUid_Loop2.Lo)

            ' The expression is set only after the IF exists. Everything added after the
            ' InsertionPointAfter below ends up inside the DECI..IF block.
            cmd = Cmds.FindByUniqueID(cmdUid_Loop1.Hi, cmdUid_Loop1.Lo)
            cmd.SetExpression("SL2==1", ENUM_FIELD_TYPES.DECI_OUT)
            Cmds.InsertionPointAfter(cmd)

            Cmds.InsertionPointAfter(cmd)

            'finde fangmoeglichkeit
            cmd = Cmds.Add(PCDLRN.OBTYPE.PCD_MERGE, True)
            cmd.Marked = True
            ' Resets MPGF to 0 before the error command that refers to the label MPGF.
            cmd.PutText("MPGF", ENUM_FIELD_TYPES.MERGE_TEXT)
            cmd.PutText("0", ENUM_FIELD_TYPES.DECI_OUT)

            Dim flipped As Boolean = False
            ' If arm 2 is active, the ERR command is created with arm 1 current. It is then
            ' assigned to the slave arm with SetSlaveArm, and arm 2 is restored; the flag is
            ' cleared again afterwards.
            If Cmds.Parent.CurrentArm = 2 Then
                Cmds.Parent.CurrentArm = 1
                flipped = True
            End If

            cmd = Cmds.Add(PCDLRN.OBTYPE.PCD_ERR, True)
            cmd.Marked = True
            cmd.PutText("MPGF", ENUM_FIELD_TYPES.LABEL_EDT_VAR)
            cmd.ReDraw()
            With cmd.FlowControlCommand
                ' This first handler uses ErrorType 1 with ErrorMode 2 and the label MPGF; the
                ' second handler further down uses ErrorMode 0.
                .ErrorType = 1
                .ErrorMode = 2
            End With

            If flipped Then
                cmd.SetSlaveArm()
                Cmds.Parent.CurrentArm = 2
                flipped = False
            End If


            ' Increment move by the same checkdistance that was used for lAus, with NORMAL_OFFSET
            ' set to 1.
            cmd = Cmds.Add(OBTYPE.PCD_MOVE_INCREMENT, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            cmd.PutText(checkdistance.ToString, ENUM_FIELD_TYPES.MOVE_IN_DISTANCE)
            cmd.PutText("1", ENUM_FIELD_TYPES.NORMAL_OFFSET)


            cmd = Cmds.Add(OBTYPE.PCD_TMOV, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)

            ' The point ID is drawn from the running ID sequence of the CSV feature, so every call
            ' uses up one point number.
            cmd.PutText(GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.POINT), ENUM_FIELD_TYPES.POINT_NUMBER)

            cmd.Marked = True

            If cmd.IsFeature Then
                With cmd.FeatureCommand
                    ' Writes the local plane vector as the vector and lAus as the point, in the
                    ' current alignment. The TMES below receives the same two values.
                    .PutData(lEinstieg.ToPCDPointData, FDATA_TYPES.FDATA_TYPE_ACT_VECTOR_CLS, FDATA_DATASET.FDATA_DATASET_PART_PROGRAM, FDATA_COORDSYS.FDATA_COORDSYS_PHYMES, Cmds.CurrentAlignment.ID, ENUM_PLANE_TYPE.PLANE_WRT_PART_CAD_SYSTEM)
                    .PutData(lAus.ToPCDPointData, FDATA_TYPES.FDATA_TYPE_ACT_CONS_CLS, FDATA_DATASET.FDATA_DATASET_PART_PROGRAM, FDATA_COORDSYS.FDATA_COORDSYS_PHYMES, Cmds.CurrentAlignment.ID, ENUM_PLANE_TYPE.PLANE_WRT_PART_CAD_SYSTEM)
                End With
            End If

            cmd.SetToggleString(1, ENUM_FIELD_TYPES.MOVE_TYPE)
            cmd.PutText("1", ENUM_FIELD_TYPES.AUTO_INCREMENT)
            cmd.ReDraw()

            cmd = Cmds.Add(OBTYPE.PCD_TMES, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True

            If cmd.IsFeature Then
                With cmd.FeatureCommand
                    .PutData(lEinstieg.ToPCDPointData, FDATA_TYPES.FDATA_TYPE_ACT_VECTOR_CLS, FDATA_DATASET.FDATA_DATASET_PART_PROGRAM, FDATA_COORDSYS.FDATA_COORDSYS_PHYMES, Cmds.CurrentAlignment.ID, ENUM_PLANE_TYPE.PLANE_WRT_PART_CAD_SYSTEM)
                    .PutData(lAus.ToPCDPointData, FDATA_TYPES.FDATA_TYPE_ACT_CONS_CLS, FDATA_DATASET.FDATA_DATASET_PART_PROGRAM, FDATA_COORDSYS.FDATA_COORDSYS_PHYMES, Cmds.CurrentAlignment.ID, ENUM_PLANE_TYPE.PLANE_WRT_PART_CAD_SYSTEM)

                End With
            End If

            cmd.ReDraw()

            cmd.SetToggleString(1, ENUM_FIELD_TYPES.PROBE_MODE)
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.NORMAL_TYPE)

            'PROBEHEAD ROTATION
            cmd = Cmds.Add(PCDLRN.OBTYPE.PCD_HEAD, True)
            ' The new head command becomes the anchor for the following move. That method receives
            ' cmd ByRef and hands back the last command it added.
            cmd.Marked = True

            ' Depending on the measurement-point type, this either delegates to
            ' ClsWritePCDCommandsFromCSVFeature or writes a move along the plane normal of length
            ' prehit + probe radius + offset.
            Schreibe_MoveCommandToFeatureCenterAlongPlaneNormalVector(cmd, curCSVFeature.ArmAssignment, curCSVFeature)


            ' This increment uses the setting CheckDistance, not the CheckDistanceLochsuche value
            ' used for the first increment.
            cmd = Cmds.Add(OBTYPE.PCD_MOVE_INCREMENT, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            cmd.PutText(My.Settings.CheckDistance.ToString, ENUM_FIELD_TYPES.MOVE_IN_DISTANCE)
            cmd.PutText("1", ENUM_FIELD_TYPES.NORMAL_OFFSET)


            Dim CmdErrMerkSuche As PCDLRN.Command
            CmdErrMerkSuche = cmd

            flipped = False
            If Cmds.Parent.CurrentArm = 2 Then
                Cmds.Parent.CurrentArm = 1
                flipped = True
            End If

            ' The second ERR command has no label; the arm is switched around it in the same way
            ' as for the first one.
            CmdErrMerkSuche = Cmds.Add(PCDLRN.OBTYPE.PCD_ERR, True)
            CmdErrMerkSuche.Marked = True
            With CmdErrMerkSuche.FlowControlCommand
                .ErrorType = 1
                .ErrorMode = 0
            End With


            If flipped Then
                CmdErrMerkSuche.SetSlaveArm()
                Cmds.Parent.CurrentArm = 2
                flipped = False
            End If

            ' From here on, commands are inserted directly behind this ERR command, in front of
            ' everything that follows it.
            Cmds.InsertionPointAfter(CmdErrMerkSuche)

            Dim Uid_Loop1 As New ClsUID
            Dim Uid_Loop2 As New ClsUID

            ' A temporary PCD_MOVE behind the ERR command. The IF and the DECI are both inserted
            ' after the ERR command, so they land in front of this move: ERR, DECI, IF, move.
            CmdChild = Cmds.Add(OBTYPE.PCD_MOVE, True)
            Cmds.InsertionPointAfter(CmdErrMerkSuche)
            cmd = Cmds.Add(PCDLRN.OBTYPE.PCD_IF, True)

            cmd.GetUniqueID(Uid_Loop2.Hi, Uid_Loop2.Lo)

            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            cmd.PutText("3", ENUM_FIELD_TYPES.CODI_TEXT)

            ' Inserting again after the ERR command puts the DECI in front of the IF that was just
            ' added.
            Cmds.InsertionPointAfter(CmdErrMerkSuche)

            cmd = Cmds.Add(OBTYPE.PCD_DECI, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            cmd.PutText("3", ENUM_FIELD_TYPES.CODI_TEXT)
            cmd.PutText("1", ENUM_FIELD_TYPES.DECI_OUT)

            cmd.GetUniqueID(Uid_Loop1.Hi, Uid_Loop1.Lo)

            Cmds.InsertionPointAfter(cmd)

            cmd = Cmds.FindByUniqueID(Uid_Loop1.Hi, Uid_Loop1.Lo)
            ' After this, the condition tests MPGF==0.
            cmd.SetExpression("MPGF==0", ENUM_FIELD_TYPES.DECI_OUT)

            ' With the DECI expression set, the temporary move is removed. Later inserts go
            ' between the DECI and its IF.
            CmdChild.Remove() ' Ungueltigen Marker loeschen
            Cmds.InsertionPointAfter(cmd)


            '' Kommentatar
            comment = "SUCHLAUF2 NICHT GEMESSEN WURDE: " + curCSVFeature.CSVFeatureName
            ' The comment text contains the feature name. It belongs to the MPGF==0 branch,
            ' together with the jump below.
            cmd = Cmds.Add(PCDLRN.OBTYPE.PCD_COMMENT, True)
            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            cmd.PutText("", PCDLRN.ENUM_FIELD_TYPES.POINT_NUMBER)
            cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.LINE_TYPE_COMMENT)
            cmd.PutText(comment, PCDLRN.ENUM_FIELD_TYPES.COMMENT_TEXT, 1)
            cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.COMMENT_OUT)
            cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.REPNO_COMMENT)
            cmd.PutText("NO", PCDLRN.ENUM_FIELD_TYPES.CONDITIONAL_KEY)
            cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.COMMENT_MESSAGE_NUMBER)

            ' Memerlabel
            Dim BoundryLabelVariabel As String
            BoundryLabelVariabel = curCSVFeature.CSVFeatureName + "_E"
            ' Jump to the label FeatureName_E; for a feature named L12 the target is L12_E. That
            ' label is not created here.
            cmd = Cmds.Add(OBTYPE.PCD_GOTO, True)

            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
            cmd.Marked = True
            cmd.PutText("0", ENUM_FIELD_TYPES.CODI_TEXT)
            cmd.PutText(curCSVFeature.CSVFeatureName + "_E", PCDLRN.ENUM_FIELD_TYPES.LABEL_EDT_VAR)

            ' Moves the insertion point behind the inner IF and then behind the outer IF, so the
            ' caller continues after the whole block.
            cmd = Cmds.FindByUniqueID(Uid_Loop2.Hi, Uid_Loop2.Lo)
            Cmds.InsertionPointAfter(cmd)

            cmd = Cmds.FindByUniqueID(cmdUid_Loop2.Hi, cmdUid_Loop2.Lo)
            Cmds.InsertionPointAfter(cmd)


        Catch ex As System.Exception
            ' Errors are only reported. Nothing is rethrown, so the caller cannot tell a partial
            ' result from a complete one.
            GenericExeptionMessage(ex, "Schreibe_Suchlauf2_CNCSucheLochmitte_DMISLike")
        End Try
    End Sub


    ''' <summary>
    ''' For types 1, 2, 5, 6, 8, 11 and 12 the move is delegated to
    ''' ClsWritePCDCommandsFromCSVFeature. For every other type it writes one PCD_MOVE along the
    ''' transformed plane normal. Its length is prehit + theoretical probe radius + probing offset.
    ''' </summary>
    Public Sub Schreibe_MoveCommandToFeatureCenterAlongPlaneNormalVector(ByRef cmd As PCDLRN.Command, ByVal ArmAssignment As ENUM_ARMASSIGNMENT, ByVal curCSVFeature As ClsCSVFeature)
        ' Cmds = cmd.Parent in den ersten Zeilen!
        Try
            Dim Cmds As PCDLRN.Commands = cmd.Parent

            ' Prehit ermitteln
            Dim prehit As Double
            prehit = GetCurrentPrehit(cmd)

            'Theo. Tastelement dem MELLETOR bekannt machen
            Dim TheoProbeRadCMD As Double
            ' Unlike the feature-normal variant, this reads the probe radius from the program on
            ' every call and leaves the module cache m_TheoProbeRad untouched.
            TheoProbeRadCMD = GetCurrentTheoProbeRad(cmd)



            Dim PcdFeatureNormalVectorLocal = New Common.Math.SOLLETIX.Vektor3

            Dim currentAlignmentCommand As PCDLRN.AlignCmd
            currentAlignmentCommand = Cmds.CurrentAlignment.AlignmentCommand


            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.Meßpunkttyp_1,
                     ENUM_VWMP.Meßpunkttyp_2,
                     ENUM_VWMP.Meßpunkttyp_5,
                     ENUM_VWMP.Meßpunkttyp_6,
                     ENUM_VWMP.Meßpunkttyp_8,
                     ENUM_VWMP.Meßpunkttyp_11,
                     ENUM_VWMP.Meßpunkttyp_12
                    Dim oWritePCDCommandsFromCSVFeature As New ClsWritePCDCommandsFromCSVFeature(curCSVFeature, curCSVFeature.AsyncBackgroundWorker)
                    oWritePCDCommandsFromCSVFeature.SchreibeMove.InElementMitteAufVorhalteabstandZumVektorDerFläche(cmd)
                    ' The delegated writer handles the insertion point and cmd for these types.
                    ' Nothing from the code below applies.
                    Exit Sub

                ' m_PlaneNormalVector and m_CadToPartDMISMatrix are module-level state and must be
                ' set before this call.
                Case Else
                    ' CADTOPART
                    ' Vektor vm csv-Koordinatensystem in das System der PP Datei wandeln
                    PcdFeatureNormalVectorLocal = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_PlaneNormalVector)
                    Dim OffsetProbingPoint As Double = 0.0
                    ' TELRILIN_OFFSET_PROBING_PT
                    If curCSVFeature.MST IsNot Nothing Then
                        ' Only a negative TELRILIN_OFFSET_PROBING_PT is used, with its sign flipped;
                        ' empty or positive values leave the offset at 0. A non-numeric value
                        ' makes CDbl throw, and the catch then leaves no move.
                        Dim sOffsetProbingPt = curCSVFeature.MST.FindParamValueByRolename("TELRILIN_OFFSET_PROBING_PT")
                        If Not String.IsNullOrEmpty(sOffsetProbingPt) Then
                            Dim didOffsetProbingPt As Double = CDbl(sOffsetProbingPt)
                            If didOffsetProbingPt < 0 Then
                                OffsetProbingPoint = -didOffsetProbingPt
                            End If
                        End If
                    End If

                    ' Only the scaled normal goes into the coordinates; no feature centre is
                    ' added. Example: normal (0,0,1), prehit 2, radius 1.5, offset 0.5 gives X=0,
                    ' Y=0, Z=4. The text is formatted with F.
                    Dim MoveXVal As String = (PcdFeatureNormalVectorLocal.I * (prehit + TheoProbeRadCMD + OffsetProbingPoint)).ToString(F)
                    Dim MoveYVal As String = (PcdFeatureNormalVectorLocal.J * (prehit + TheoProbeRadCMD + OffsetProbingPoint)).ToString(F)
                    Dim MoveZVal As String = (PcdFeatureNormalVectorLocal.K * (prehit + TheoProbeRadCMD + OffsetProbingPoint)).ToString(F)
                    Cmds = cmd.Parent
                    ' The move is appended at the current insertion point, and the insertion point
                    ' then moves behind it; cmd returns this move.
                    cmd = Cmds.Add(PCDLRN.OBTYPE.PCD_MOVE, True)
                    Sub_AssignArm(cmd, ArmAssignment, False)
                    cmd.Marked = True
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.PROBE_MODE)
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.MOVE_TYPE)
                    cmd.PutText(MoveXVal, ENUM_FIELD_TYPES.X_COORD)
                    cmd.PutText(MoveYVal, ENUM_FIELD_TYPES.Y_COORD)
                    cmd.PutText(MoveZVal, ENUM_FIELD_TYPES.Z_COORD)

                    Cmds.InsertionPointAfter(cmd)
            End Select

        Catch ex As System.Exception
            GenericExeptionMessage(ex, "Schreibe_MoveCommandToFeatureCenterAlongPlaneNormalVector")
        End Try
    End Sub

    ''' <summary>
    ''' Erzeugt die PCD-Kommandos für das Vorfahren zum Featuremittelpunkt entlang des FeatureNormal Vektors
    ''' </summary>
    Public Sub Schreibe_MoveCommandToFeatureCenterAlongFeatureNormalVector(ByRef cmd As PCDLRN.Command, ByVal ArmAssignment As ENUM_ARMASSIGNMENT, ByVal curCSVFeature As ClsCSVFeature)
        ' Writes one PCD_MOVE at distance prehit + radius + offset along a normal, or delegates
        ' for types 5, 6 and 8. The normal comes from the CSV feature for types 1, 2, 4 and 12,
        ' and from the module vector m_FeatureNormalVector otherwise.
        Try
            Dim Cmds As PCDLRN.Commands = cmd.Parent
            ' The insertion point is set behind the incoming cmd first, so the move follows it
            ' even if the insertion point was elsewhere.
            Cmds.InsertionPointAfter(cmd)


            ' Prehit ermitteln
            Dim prehit As Double
            prehit = GetCurrentPrehit(cmd)


            '' 1. Fall -> Pcd lokal

            Dim PcdFeatureNormalVectorLocal = New Common.Math.SOLLETIX.Vektor3
            Dim PcdFeatureCenterLocal As Common.Math.SOLLETIX.Point
            ' Default values from the module state. For types 1, 2, 4 and 12 the vector is
            ' replaced below, while the centre is only used for type 4.
            PcdFeatureNormalVectorLocal = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_FeatureNormalVector)
            PcdFeatureCenterLocal = curCSVFeature.Point.ToLocalCoordinates(m_CadToPartDMISMatrix)

            'Vektor und Center aus dem INS File verwenden
            Select Case curCSVFeature.EnumVWMP
                Case ENUM_VWMP.Meßpunkttyp_1,
                     ENUM_VWMP.Meßpunkttyp_2,
                     ENUM_VWMP.Meßpunkttyp_4,
                     ENUM_VWMP.Meßpunkttyp_12
                    ' The vector comes from the CSV feature itself, converted to the local system
                    ' of cmd rather than through the DMIS matrix.
                    PcdFeatureNormalVectorLocal = curCSVFeature.Vector.ToLocalCoordinates(cmd)

                Case ENUM_VWMP.Meßpunkttyp_5,
                     ENUM_VWMP.Meßpunkttyp_6,
                     ENUM_VWMP.Meßpunkttyp_8
                    Dim oWritePCDCommandsFromCSVFeature As New ClsWritePCDCommandsFromCSVFeature(curCSVFeature, curCSVFeature.AsyncBackgroundWorker)
                    oWritePCDCommandsFromCSVFeature.SchreibeMove.InElementMitteAufVorhalteabstandZumVektorDerFläche(cmd)

                    Exit Sub
            End Select

            ' A negative TELRILIN_OFFSET_PROBING_PT becomes a positive offset, for example -0.8
            ' becomes 0.8. Empty or positive values leave 0, and non-numeric text throws in CDbl,
            ' so no move is written.
            Dim OffsetProbingPoint As Double = 0.0
            If curCSVFeature.MST IsNot Nothing Then
                Dim sOffsetProbingPt = curCSVFeature.MST.FindParamValueByRolename("TELRILIN_OFFSET_PROBING_PT")
                If Not String.IsNullOrEmpty(sOffsetProbingPt) Then
                    Dim didOffsetProbingPt As Double = CDbl(sOffsetProbingPt)
                    If didOffsetProbingPt < 0 Then
                        OffsetProbingPoint = -didOffsetProbingPt
                    End If
                End If
            End If

            ' The probe radius is cached at module level: it is read from the program only while
            ' the cache is 0. Once it is nonzero, later calls reuse it. If it stays 0, only a
            ' message is shown and the move distance leaves out the radius.
            If m_TheoProbeRad = 0 Then
                'Theo. Tastelement dem MELLETOR bekannt machen
                m_TheoProbeRad = GetCurrentTheoProbeRad(cmd)
                If m_TheoProbeRad = 0 Then
                    MessageBox.Show(" m_TheoProbeRad = 0", "Schreibe_MoveCommandToFeatureCenterAlongFeatureNormalVector", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If

            'Eventuell die Höhe der Hutmutter berücksichtigen
            If curCSVFeature.Normteil IsNot Nothing Then
                ' A cap nut replaces any offset from TELRILIN_OFFSET_PROBING_PT with the nut height H;
                ' the two are not added.
                Select Case curCSVFeature.Normteil.Typ
                    Case NORMTEILTYP.MUTTER
                        OffsetProbingPoint = curCSVFeature.Normteil.Hutmutter.H
                End Select
            End If

            Dim MoveXVal As Double
            Dim MoveYVal As Double
            Dim MoveZVal As Double
            ' All three components use the same length. Example: normal (0,-1,0), prehit 2, radius
            ' 1, offset 0 gives X=0, Y=-3, Z=0.
            MoveXVal = (PcdFeatureNormalVectorLocal.I * (prehit + m_TheoProbeRad + OffsetProbingPoint))
            MoveYVal = (PcdFeatureNormalVectorLocal.J * (prehit + m_TheoProbeRad + OffsetProbingPoint))
            MoveZVal = (PcdFeatureNormalVectorLocal.K * (prehit + m_TheoProbeRad + OffsetProbingPoint))

            Select Case curCSVFeature.EnumVWMP
                ' Only type 4 adds the local feature centre, which makes the move an actual
                ' position. Example: centre (100,50,20), normal (0,0,1), length 3 gives Z=23. For
                ' all other types the coordinates contain only the offset.
                Case ENUM_VWMP.Meßpunkttyp_4
                    'Punkt ohne prehit
                    MoveXVal += PcdFeatureCenterLocal.X
                    MoveYVal += PcdFeatureCenterLocal.Y
                    MoveZVal += PcdFeatureCenterLocal.Z
            End Select
            ' Appended at the insertion point set at the start; the insertion point then moves
            ' behind it, and cmd returns the move.
            cmd = Cmds.Add(PCDLRN.OBTYPE.PCD_MOVE, True)
            Sub_AssignArm(cmd, ArmAssignment, False)
            cmd.Marked = True
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.PROBE_MODE)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.MOVE_TYPE)
            cmd.PutText(MoveXVal.ToString(F), ENUM_FIELD_TYPES.X_COORD)
            cmd.PutText(MoveYVal.ToString(F), ENUM_FIELD_TYPES.Y_COORD)
            cmd.PutText(MoveZVal.ToString(F), ENUM_FIELD_TYPES.Z_COORD)

            Cmds.InsertionPointAfter(cmd)

        Catch ex As System.Exception
            GenericExeptionMessage(ex, "Schreibe_MoveCommandToFeatureCenterAlongFeatureNormalVector")
        End Try
    End Sub

    ''' <summary>
    ''' Writes one PCD_MOVE along the transformed plane normal with the given Distance, raised to at
    ''' least prehit + m_TheoProbeRad. This relies on the cached radius without reading it, so if
    ''' the cache is 0 only the prehit sets the lower bound.
    ''' </summary>
    Public Sub Schreibe_MoveCommandToFeatureCenterAlongPlaneNormalVectorWithDistance(ByRef cmd As PCDLRN.Command, ByVal Distance As Double, ByVal ArmAssignment As ENUM_ARMASSIGNMENT)
        Try
            Dim Cmds As PCDLRN.Commands = cmd.Parent

            ' Prehit ermitteln
            Dim prehit As Double
            prehit = GetCurrentPrehit(cmd)

            Dim PcdFeatureNormalVectorLocal = New Common.Math.SOLLETIX.Vektor3
            ' Uses the same module-level matrix and plane normal as the plane-normal variant.
            PcdFeatureNormalVectorLocal = Transform_VectorForward_CADToPart(m_CadToPartDMISMatrix, m_PlaneNormalVector)


            ' Lower bound for the distance. Example: prehit 2 and radius 1.5 turn a Distance of 3
            ' into 3.5; a Distance of 5 stays 5. At exactly 3.5 the value is reassigned to the
            ' same number.
            If prehit + m_TheoProbeRad >= Distance Then
                Distance = prehit + m_TheoProbeRad
            End If

            Dim MoveXVal = (PcdFeatureNormalVectorLocal.I * Distance).ToString(F)
            Dim MoveYVal = (PcdFeatureNormalVectorLocal.J * Distance).ToString(F)
            Dim MoveZVal = (PcdFeatureNormalVectorLocal.K * Distance).ToString(F)

            ' cmd is replaced by the new move, so the caller receives it through ByRef.
            cmd = Cmds.Add(PCDLRN.OBTYPE.PCD_MOVE, True)
            Sub_AssignArm(cmd, ArmAssignment, False)
            cmd.Marked = True
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.PROBE_MODE)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.MOVE_TYPE)

            ' Each coordinate is the unit normal component times Distance; no feature centre is
            ' added.
            cmd.PutText((PcdFeatureNormalVectorLocal.I * Distance).ToString(F), ENUM_FIELD_TYPES.X_COORD)
            cmd.PutText((PcdFeatureNormalVectorLocal.J * Distance).ToString(F), ENUM_FIELD_TYPES.Y_COORD)
            cmd.PutText((PcdFeatureNormalVectorLocal.K * Distance).ToString(F), ENUM_FIELD_TYPES.Z_COORD)

        Catch ex As System.Exception
            GenericExeptionMessage(ex, "Schreibe_MoveCommandToFeatureCenterAlongPlaneNormalVectorWithDistance")
        End Try
    End Sub

End Module

End Namespace
