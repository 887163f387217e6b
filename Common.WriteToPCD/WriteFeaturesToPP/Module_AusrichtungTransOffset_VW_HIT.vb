Imports PCDLRN
Imports System.Globalization
Imports System.Windows.Forms

Imports Common.BasisKlassen
Imports Common.Math.WAI
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.PCDWrapper
Imports Common.ProcessThePPCommands
Imports Common.ProcessINSFile.VWLochmessung
Imports Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP

Namespace WriteFeaturesToPP
    ''' <summary>
    ''' Inserts an alignment after a given command, then translation and offset commands that move
    ''' the origin onto a single hit, and finally a measure command that closes the block. On
    ''' success, both the return value and the ByRef cmd refer to the new alignment command.
    ''' </summary>
    Public Module Module_AusrichtungTransOffset_VW_HIT

        ''' <summary>
        ''' POINT_MODE moves the origin along the hit's normal axis only, CIRCLE_MODE along the two
        ''' axes perpendicular to it, ALL_AXIS_MODE along X, Y and Z with no offsets.
        ''' </summary>
        Public Enum TRANS_OFFSET_MODE
            POINT_MODE
            CIRCLE_MODE
            ALL_AXIS_MODE
        End Enum

        ''' <summary>
        ''' Schreibt in der Reihenfolge:
        ''' Ausrichtung
        ''' TransOffset
        ''' VW_HIT
        ''' </summary>
        Public Function Schreibe_AusrichtungTransOffset_VW_HIT(ByRef cmd As PCDLRN.Command, ByVal curCSVFeature As ClsCSVFeature,
                                                               ByRef _VWHit As clsVWHit, Optional ByVal _TransOffsetMode As TRANS_OFFSET_MODE = TRANS_OFFSET_MODE.POINT_MODE) As PCDLRN.Command

            ' Returned if anything fails. Commands already added by then stay in the program.
            Dim Cmd_Initial As Command = cmd

            ' Used only as the caption of the warning shown when any step below throws.
            Dim STApp As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}",
                                                     "Module_AusrichtungTransOffset_VW_HIT",
                                                     "Schreibe_AusrichtungTransOffset_VW_HIT")
            Try
                ' Taken from cmd's parent so everything is inserted into the same program as cmd.
                Dim cmds As Commands = cmd.Parent
                ' The first Add below therefore lands directly after the caller's command, so the
                ' new block follows cmd in the part program.
                cmds.InsertionPointAfter(cmd)

                Dim CadToPartrMatrix = cmds.CurrentAlignment.AlignmentCommand.CadToPartMatrix

                Dim VP As Common.Math.WAI.VectorPoint = New Common.Math.WAI.VectorPoint
                VP = _VWHit.VP

                Dim Value1 As Double = 0.0
                Dim sPMPType As ENUM_AXIS_TYPE
                ' All three Select blocks below switch on this axis type, and so does Value1. It
                ' decides which axis toggle each translation and offset gets, and which coordinate
                ' of the hit becomes the offset distance.
                sPMPType = Structures.Vektor3.GetPCDLevelAxisForVW(VP.Vector, False)

                ' Value1 is the negated hit coordinate along the normal axis, for example normal J
                ' with Y = 152.3 gives -152.3. Any other axis type leaves it at 0 and sets no
                ' axis.
                Select Case sPMPType
                    Case ENUM_AXIS_TYPE.AXIS_I1, ENUM_AXIS_TYPE.AXIS_I2
                        Value1 = -VP.Point.X
                    Case ENUM_AXIS_TYPE.AXIS_J1, ENUM_AXIS_TYPE.AXIS_J2
                        Value1 = -VP.Point.Y
                    Case ENUM_AXIS_TYPE.AXIS_K1, ENUM_AXIS_TYPE.AXIS_K2
                        Value1 = -VP.Point.Z
                End Select
                '1. Alignment
                Dim STAlignID As String = cmds.CurrentAlignment.ID
                ' The label text comes from evaluating an expression on cmd. Field 1 of the new
                ' alignment gets that text's StringValue, and field 2 gets the ID of the alignment
                ' active at cmd, read just above.
                Dim AlignmentName As Variable = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
                Dim ArgAlign() As String = (New String() {AlignmentName.StringValue, STAlignID})
                '2. Alignment
                Dim STOffsetID As String = GetID.GetNextID(curCSVFeature, GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)

                ' Every command added by this function is marked and assigned to the feature's
                ' arm, so the whole block carries the same arm assignment.
                cmd = cmds.Add(OBTYPE.OBTYPE_NEW_ALIGNMENT1, True)
                Common.WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                cmd.Marked = True

                ' The unique-ID wrapper lets the alignment be found again after cmd has been
                ' reused for later commands. This search happens twice: right below, and at the
                ' end.
                Dim NeweUID_Cmd1 As Common.PCDWrapper.ClsUID = New Common.PCDWrapper.ClsUID(cmd)
                ' The measure command is added before any translation or offset. Everything
                ' written later is inserted in front of it, so it always closes the block.
                cmd = cmds.Add(OBTYPE.OBTYPE_MEASURE, True)
                cmd.Marked = True
                Dim NewUID_CMD_2 As ClsUID = New ClsUID(cmd)
                ' Go back behind the alignment so that translations and offsets are inserted
                ' between it and the measure command added above.
                cmd = NeweUID_Cmd1.FindCommandAndPositionCursorBehindIt()

                ' cmd is the alignment again here, as returned by the relocation. Its ID and label
                ' fields are therefore set on the alignment and not on the measure command.
                With cmd
                    .ID = STOffsetID
                    .PutText(ArgAlign(0), ENUM_FIELD_TYPES.FIELD_TYPE_LABEL, 1)
                    .PutText(ArgAlign(1), ENUM_FIELD_TYPES.FIELD_TYPE_LABEL, 2)
                    .SetToggleString(1, ENUM_FIELD_TYPES.FIELD_TYPE_ALIGN_LIST, 0)
                    .SetToggleString(2, ENUM_FIELD_TYPES.FIELD_TYPE_ALIGN_LIST, 0)
                End With

                ' Stored in the module-wide m_LastAlignmentUID so the alignment can be found again
                ' later by unique ID.
                cmd.GetUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)

                ' Each branch adds its commands one after the other at the cursor behind the
                ' alignment, so their program order is the order in which this code adds them.
                Select Case _TransOffsetMode
                    Case TRANS_OFFSET_MODE.POINT_MODE
                        ' Point mode writes exactly one translation, and at most one offset on the
                        ' same axis.
                        cmd = cmds.Add(OBTYPE.OBTYPE_TRANSLATION1, True)
                        Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                        cmd.Marked = True

                        Select Case sPMPType
                            Case ENUM_AXIS_TYPE.AXIS_I1, ENUM_AXIS_TYPE.AXIS_I2
                                ' The axis toggle indices used throughout are 2 for X (I), 3 for Y
                                ' (J) and 1 for Z (K).
                                cmd.SetToggleString(2, ENUM_FIELD_TYPES.FIELD_TYPE_AXIS, 0)
                            Case ENUM_AXIS_TYPE.AXIS_J1, ENUM_AXIS_TYPE.AXIS_J2
                                cmd.SetToggleString(3, ENUM_FIELD_TYPES.FIELD_TYPE_AXIS, 0)
                            Case ENUM_AXIS_TYPE.AXIS_K1, ENUM_AXIS_TYPE.AXIS_K2
                                cmd.SetToggleString(1, ENUM_FIELD_TYPES.FIELD_TYPE_AXIS, 0)
                        End Select

                        ' The translation takes its origin from the hit feature's ID.
                        cmd.PutText(_VWHit.ID, ENUM_FIELD_TYPES.FIELD_TYPE_LABEL, 0)

                        ' Offsets of 0.001 or less in magnitude are skipped, so 0.0004 writes no
                        ' offset command.
                        If System.Math.Abs(Value1) > 0.001 Then
                            ' The offset follows the translation in the program and uses the same
                            ' axis toggle, so it shifts the origin that the translation just
                            ' placed on the hit.
                            cmd = cmds.Add(OBTYPE.OBTYPE_OFFSET1, True)
                            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                            cmd.Marked = True
                            Select Case sPMPType
                                Case ENUM_AXIS_TYPE.AXIS_I1, ENUM_AXIS_TYPE.AXIS_I2
                                    cmd.SetToggleString(2, ENUM_FIELD_TYPES.FIELD_TYPE_AXIS, 0)
                                Case ENUM_AXIS_TYPE.AXIS_J1, ENUM_AXIS_TYPE.AXIS_J2
                                    cmd.SetToggleString(3, ENUM_FIELD_TYPES.FIELD_TYPE_AXIS, 0)
                                Case ENUM_AXIS_TYPE.AXIS_K1, ENUM_AXIS_TYPE.AXIS_K2
                                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.FIELD_TYPE_AXIS, 0)
                            End Select
                            cmd.ReDraw()
                            ' F10 gives ten decimals, for example -152.3000000000, formatted with
                            ' the current culture.
                            cmd.PutText(Value1.ToString("F10"), ENUM_FIELD_TYPES.FIELD_TYPE_GENERAL_DISTANCE, 0)
                        End If

                    ' All translations are written first and all offsets after them, each in X, Y,
                    ' Z order. If the axis type matches no case, all three flags stay False and
                    ' nothing is written between the alignment and the measure command.
                    Case TRANS_OFFSET_MODE.CIRCLE_MODE
                        Dim bIsXAxis As Boolean = False
                        Dim bIsYAxis As Boolean = False
                        Dim bIsZAxis As Boolean = False
                        ' Circle mode uses the two axes perpendicular to the normal, so normal K
                        ' translates and offsets X and Y.
                        Select Case sPMPType
                            Case ENUM_AXIS_TYPE.AXIS_I1, ENUM_AXIS_TYPE.AXIS_I2
                                bIsYAxis = True
                                bIsZAxis = True
                            Case ENUM_AXIS_TYPE.AXIS_J1, ENUM_AXIS_TYPE.AXIS_J2
                                bIsXAxis = True
                                bIsZAxis = True
                            Case ENUM_AXIS_TYPE.AXIS_K1, ENUM_AXIS_TYPE.AXIS_K2
                                bIsXAxis = True
                                bIsYAxis = True
                        End Select

                        ' For example, normal K sets bIsXAxis and bIsYAxis. That writes a
                        ' translation with toggle 2 and then one with toggle 3, both labelled with
                        ' the hit ID.
                        If bIsXAxis Then
                            cmd = cmds.Add(OBTYPE.OBTYPE_TRANSLATION1, True)
                            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                            cmd.Marked = True
                            cmd.SetToggleString(2, ENUM_FIELD_TYPES.FIELD_TYPE_AXIS, 0)
                            cmd.PutText(_VWHit.ID, ENUM_FIELD_TYPES.FIELD_TYPE_LABEL, 0)
                        End If
                        If bIsYAxis Then
                            cmd = cmds.Add(OBTYPE.OBTYPE_TRANSLATION1, True)
                            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                            cmd.Marked = True
                            cmd.SetToggleString(3, ENUM_FIELD_TYPES.FIELD_TYPE_AXIS, 0)
                            cmd.PutText(_VWHit.ID, ENUM_FIELD_TYPES.FIELD_TYPE_LABEL, 0)
                        End If
                        If bIsZAxis Then
                            cmd = cmds.Add(OBTYPE.OBTYPE_TRANSLATION1, True)
                            Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                            cmd.Marked = True
                            cmd.SetToggleString(1, ENUM_FIELD_TYPES.FIELD_TYPE_AXIS, 0)
                            cmd.PutText(_VWHit.ID, ENUM_FIELD_TYPES.FIELD_TYPE_LABEL, 0)
                        End If

                        ' Example for normal J with the hit at (12.5, 152.3, 0.0005): the X offset
                        ' is written as -12.5000000000, while the Z value of -0.0005 fails the
                        ' 0.001 test and writes no offset.
                        If bIsXAxis Then
                            ' Value1 is recomputed per axis because the normal-axis value from
                            ' above does not apply here.
                            Value1 = -VP.Point.X
                            If System.Math.Abs(Value1) > 0.001 Then
                                cmd = cmds.Add(OBTYPE.OBTYPE_OFFSET1, True)
                                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                                cmd.Marked = True
                                cmd.SetToggleString(2, ENUM_FIELD_TYPES.FIELD_TYPE_AXIS, 0)
                                cmd.PutText(Value1.ToString("F10"), ENUM_FIELD_TYPES.FIELD_TYPE_GENERAL_DISTANCE, 0)
                                cmd.ReDraw()
                            End If
                        End If
                        If bIsYAxis Then
                            Value1 = -VP.Point.Y
                            If System.Math.Abs(Value1) > 0.001 Then
                                cmd = cmds.Add(OBTYPE.OBTYPE_OFFSET1, True)
                                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                                cmd.Marked = True
                                cmd.SetToggleString(3, ENUM_FIELD_TYPES.FIELD_TYPE_AXIS, 0)
                                cmd.PutText(Value1.ToString("F10"), ENUM_FIELD_TYPES.FIELD_TYPE_GENERAL_DISTANCE, 0)
                                cmd.ReDraw()
                            End If
                        End If
                        If bIsZAxis Then
                            Value1 = -VP.Point.Z
                            If System.Math.Abs(Value1) > 0.001 Then
                                cmd = cmds.Add(OBTYPE.OBTYPE_OFFSET1, True)
                                Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                                cmd.Marked = True
                                cmd.SetToggleString(1, ENUM_FIELD_TYPES.FIELD_TYPE_AXIS, 0)
                                cmd.PutText(Value1.ToString("F10"), ENUM_FIELD_TYPES.FIELD_TYPE_GENERAL_DISTANCE, 0)
                                cmd.ReDraw()
                            End If
                        End If

                    ' This branch ignores sPMPType. It always writes three translations in the
                    ' order X (toggle 2), Y (toggle 3) and Z (toggle 1), each labelled with the
                    ' hit ID.
                    Case TRANS_OFFSET_MODE.ALL_AXIS_MODE

                        cmd = cmds.Add(OBTYPE.OBTYPE_TRANSLATION1, True)
                        Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                        cmd.Marked = True
                        cmd.PutText(_VWHit.ID, ENUM_FIELD_TYPES.FIELD_TYPE_LABEL, 0)
                        cmd.SetToggleString(2, ENUM_FIELD_TYPES.FIELD_TYPE_AXIS, 0)
                        cmd.ReDraw()

                        cmd = cmds.Add(OBTYPE.OBTYPE_TRANSLATION1, True)
                        Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                        cmd.Marked = True
                        cmd.PutText(_VWHit.ID, ENUM_FIELD_TYPES.FIELD_TYPE_LABEL, 0)
                        cmd.SetToggleString(3, ENUM_FIELD_TYPES.FIELD_TYPE_AXIS, 0)
                        cmd.ReDraw()

                        cmd = cmds.Add(OBTYPE.OBTYPE_TRANSLATION1, True)
                        Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)
                        cmd.Marked = True
                        cmd.PutText(_VWHit.ID, ENUM_FIELD_TYPES.FIELD_TYPE_LABEL, 0)
                        cmd.SetToggleString(1, ENUM_FIELD_TYPES.FIELD_TYPE_AXIS, 0)
                        cmd.ReDraw()

                End Select
                ' Wichtig damit der Bildschirm nicht geblinkt wird
                cmd = cmds.FindByUniqueID(m_LastAlignmentUID.Hi, m_LastAlignmentUID.Lo)
                ' cmd still refers to the last translation or offset at this point, so the
                ' alignment is looked up again by the unique ID stored earlier before it is
                ' redrawn.
                cmd.ReDraw()
                ' The command found here, the alignment created above, is the one left in cmd and
                ' returned. The call right after only moves the cursor and does not reassign cmd.
                cmd = cmds.FindByUniqueID(NeweUID_Cmd1.Hi, NeweUID_Cmd1.Lo)
                cmd.ReDraw()
                NeweUID_Cmd1.FindCommandAndPositionCursorBehindIt()
                cmd.ReDraw()
                'Damit neu eingefügter Befehl an die erste Stelle springt nach Abarbeiten
                NewUID_CMD_2.FindCommandAndPositionCursorBehindIt()
                ' The return value is the alignment command, not the last translation or offset
                ' that was written.
                Return cmd
            Catch ex As Exception
                ' The error is shown as a warning and not rethrown, so the caller learns of a
                ' failure only through the returned command.
                MessageBox.Show(ex.Message, STApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            ' This returns the command that was passed in. Because cmd is ByRef, the caller's own
            ' variable may by now refer to whichever command was last assigned before the failure.
            Return Cmd_Initial
        End Function

    End Module
End Namespace
