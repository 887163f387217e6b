' Inserts alignment command sequences into a PCDLRN part program, each one directly after a given
' command. Every function follows the same pattern: set the insertion point after the current
' command, add a command of a numeric type, assign the feature's arm, fill its fields, and collect
' it in a PCDCommandClass. The new command then becomes the anchor for the next insert. Because
' cmd is passed ByRef, the caller's variable ends on the last inserted command. Exceptions are
' caught locally, shown in a warning message box and signalled by a False or Nothing result
' instead of being rethrown.
Imports Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports PCDLRN


Namespace WriteAusrichtungNS
Public Module Module_RMEASAusrichtung
    ''' <summary>
    ''' Schreibt alle RMEAS Ausrichtungen in das Part Program.
    ''' Zuerst wird die Rückmessdatei durchsucht nach dem entsprechenden CSVFeature. Der Rückmess Merkmalsname wird dann an den Befehl übergeben.
    ''' </summary>
    Public Function Schreibe_RMEASAusrichtung(ByRef cmd As Command, ByVal CSVFeatureRMEAS As ClsCSVFeature, ByVal CSVFeature As ClsCSVFeature, Optional ByRef NominalShiftAlignment As ChangeManager_AlignCmd = Nothing) As Boolean

        ' The result starts as False and becomes True only after every insert and the redraw have
        ' run. Any exception is caught below, shown in a message box titled with StrProzedurname,
        ' and leaves the result False; no step here removes commands that were already inserted.
        Schreibe_RMEASAusrichtung = False
        Dim StrProzedurname As String = String.Format("{0} - {1}()", "Module_RMEASAusrichtung", "Schreibe_RMEASAusrichtung")

        Try
            ' Captures the unique ID of the command passed in before cmd is reassigned below, so
            ' that the same command can be found again and redrawn at the end.
            Dim u As New PCDWrapper.ClsUID(cmd)
            Dim Commands As Commands = cmd.Parent
            Dim _PCDCommand As New PCDCommandClass
            Dim strID As String = String.Empty

            ' This name is taken from the part program for the RMEAS feature and set as the
            ' expression of each of the three following commands, so all three refer to the same
            ' feature.
            Dim strArmAssignmentName As String = GiveMe.TheFeatureNameFormPartProgram(CSVFeatureRMEAS, Commands)

            ' PROBING *****************************************************************
            Commands.InsertionPointAfter(cmd)
            ' Each block sets the insertion point after the current cmd and then replaces cmd with
            ' the new command, so the six commands land in written order. The arm assignment
            ' always comes from CSVFeature, not from CSVFeatureRMEAS.
            cmd = Commands.Add(4, True)
            WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked() = True
            cmd.SetToggleString(2, 132, 0)  ' T - measured 
            cmd.SetExpression(strArmAssignmentName, 3, 0)
            ' Each new command is also collected in _PCDCommand so the whole group can be handed
            ' to NominalShiftAlignment afterwards.
            _PCDCommand.Add(cmd)

            Commands.InsertionPointAfter(cmd)
            cmd = Commands.Add(4, True)
            WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked() = True
            cmd.SetToggleString(3, 132, 0)  ' J - measured 
            cmd.SetExpression(strArmAssignmentName, 3, 0)
            _PCDCommand.Add(cmd)

            Commands.InsertionPointAfter(cmd)
            cmd = Commands.Add(4, True)
            WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked() = True
            cmd.SetToggleString(1, 132, 0)  ' K - measured 
            cmd.SetExpression(strArmAssignmentName, 3, 0)
            _PCDCommand.Add(cmd)


            ' The second group of three uses the same toggle values 2, 3, 1 in the same order as
            ' the first group, but writes a numeric offset into field 74 instead of an expression.
            Commands.InsertionPointAfter(cmd)
            cmd = Commands.Add(5, True)
            WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked() = True
            cmd.SetToggleString(2, 132, 0)
            ' The offset is the nominal coordinate minus the RMEAS coordinate, formatted with six
            ' decimals; e.g. X = 10.5 and RMEAS X = 10.25 give "0.250000". CDbl and ToString both
            ' follow the current culture, so the decimal separator does too.
            cmd.PutText((CDbl(CSVFeature.X) - CDbl(CSVFeatureRMEAS.X)).ToString("F6"), 74, 0)
            _PCDCommand.Add(cmd)

            Commands.InsertionPointAfter(cmd)
            cmd = Commands.Add(5, True)
            WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked() = True
            cmd.SetToggleString(3, 132, 0)
            cmd.PutText((CDbl(CSVFeature.Y) - CDbl(CSVFeatureRMEAS.Y)).ToString("F6"), 74, 0)
            _PCDCommand.Add(cmd)

            Commands.InsertionPointAfter(cmd)
            cmd = Commands.Add(5, True)
            WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked() = True
            cmd.SetToggleString(1, 132, 0)
            cmd.PutText((CDbl(CSVFeature.Z) - CDbl(CSVFeatureRMEAS.Z)).ToString("F6"), 74, 0)
            _PCDCommand.Add(cmd)


            ' The six new commands are passed to the alignment object, starting at index 0, only
            ' when one is supplied; otherwise they simply stay where they were inserted.
            If Not (NominalShiftAlignment Is Nothing) Then
                NominalShiftAlignment.InsertCommandRange(0, _PCDCommand)
            End If

            ' cmd now points to the last inserted command, so the original command is looked up
            ' again by the ID saved at the start and redrawn.
            Dim CmdToRefresh As Command = Commands.FindByUniqueID(u.Hi, u.Lo)
            CmdToRefresh.ReDraw()

            Schreibe_RMEASAusrichtung = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, StrProzedurname, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Function


    ''' <summary>
    ''' Schreibt die Ausrichtung zum Verschieben der Nominal Lage der Merkmale. (Vorlauferstellung für Vermessung und ähnliches)
    ''' </summary>
    Public Function Schreibe_AlignmentForVE(ByRef cmd As Command, ByVal _OprVE As CSV_OPR) As Boolean

        ' Same False-until-done pattern as the function above, but the message box title is a
        ' fixed string.
        Schreibe_AlignmentForVE = False

        Try

            Dim u As New PCDWrapper.ClsUID(cmd)
            Dim _PCDCommand As New PCDCommandClass
            ' Only the first feature of the operation in execution order is used: its part program
            ' ID, arm assignment and dX/dY/dZ drive every command below.
            Dim FirstCSVFeature As ClsCSVFeature = _OprVE.FeatureInExecutionOrder.Item(1)

            Dim Commands As Commands = cmd.Parent
            Dim strID As String = FirstCSVFeature.Get_IDFromPartProgram(Commands)

            ' The first of the two alignment IDs comes from evaluating this expression in the
            ' program. The second is the ID of the alignment that is current at the moment of the
            ' call. Both go into field 3 of the new command, at positions 1 and 2.
            Dim StrSimulation As String = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")").StringValue
            Dim StrCurrAlignment As String = Commands.CurrentAlignment.ID
            Dim StrAlignmentID() As String = {StrSimulation, StrCurrAlignment}


            Commands.InsertionPointAfter(cmd)
            cmd = Commands.Add(1, True)
            WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, FirstCSVFeature.ArmAssignment, False)
            cmd.Marked() = True
            ' The new command's name is built from the operation name; e.g. an operation named
            ' OP10 yields LKS_OP10.
            cmd.PutText("LKS_" & _OprVE.Name, 2, 0)
            cmd.PutText(StrAlignmentID(0), 3, 1)
            cmd.PutText(StrAlignmentID(1), 3, 2)
            cmd.SetToggleString(2, 153, 0)
            _PCDCommand.Add(cmd)


            Commands.InsertionPointAfter(cmd)
            cmd = Commands.Add(4, True)
            WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, FirstCSVFeature.ArmAssignment, False)
            cmd.Marked() = True
            cmd.SetToggleString(2, 132, 0)  ' T - measured 
            cmd.SetExpression(strID, 3, 0)
            _PCDCommand.Add(cmd)


            Commands.InsertionPointAfter(cmd)
            cmd = Commands.Add(4, True)
            WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, FirstCSVFeature.ArmAssignment, False)
            cmd.Marked() = True
            cmd.SetToggleString(3, 132, 0)  ' J - measured 
            cmd.SetExpression(strID, 3, 0)
            _PCDCommand.Add(cmd)


            Commands.InsertionPointAfter(cmd)
            cmd = Commands.Add(4, True)
            WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, FirstCSVFeature.ArmAssignment, False)
            cmd.Marked() = True
            cmd.SetToggleString(1, 132, 0)  ' K - measured 
            cmd.SetExpression(strID, 3, 0)
            _PCDCommand.Add(cmd)


            Commands.InsertionPointAfter(cmd)
            cmd = Commands.Add(5, True)
            WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, FirstCSVFeature.ArmAssignment, False)
            cmd.Marked() = True
            cmd.SetToggleString(2, 132, 0)
            ' Offsets are the negated deviations converted with CStr; e.g. dX = 0.3 gives "-0.3".
            ' Unlike the RMEAS variant there is no fixed six-decimal format, and CStr follows the
            ' current culture.
            cmd.PutText(CStr(-FirstCSVFeature.dX), 74, 0)
            _PCDCommand.Add(cmd)

            Commands.InsertionPointAfter(cmd)
            cmd = Commands.Add(5, True)
            WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, FirstCSVFeature.ArmAssignment, False)
            cmd.Marked() = True
            cmd.SetToggleString(3, 132, 0)
            cmd.PutText(CStr(-FirstCSVFeature.dY), 74, 0)
            _PCDCommand.Add(cmd)

            Commands.InsertionPointAfter(cmd)
            cmd = Commands.Add(5, True)
            WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, FirstCSVFeature.ArmAssignment, False)
            cmd.Marked() = True
            cmd.SetToggleString(1, 132, 0)
            cmd.PutText(CStr(-FirstCSVFeature.dZ), 74, 0)
            _PCDCommand.Add(cmd)

            Commands.InsertionPointAfter(cmd)
            ' The sequence ends with a command of type 19 that receives no field values, only the
            ' arm assignment and the mark.
            cmd = Commands.Add(19, True)
            WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, FirstCSVFeature.ArmAssignment, False)
            cmd.Marked() = True
            _PCDCommand.Add(cmd)

            Dim CmdToRefresh As Command = Commands.FindByUniqueID(u.Hi, u.Lo)
            CmdToRefresh.ReDraw()

            Schreibe_AlignmentForVE = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_RMEASAusrichtung - Schreibe_AlignmentForVE()", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Function

    ''' <summary>
    ''' Schreibt eine Nullpunkt Ausrichtung mit der Verschiebung 0 in allen drei Richtungen.
    ''' </summary>
    Public Function Schreibe_NullpunktAusrichtung(ByRef cmd As Command, ByVal CSVFeature As ClsCSVFeature) As PCDCommandClass

        ' Returns the collected commands on success and Nothing on any exception. Unlike the two
        ' functions above, it does not redraw any command.
        Schreibe_NullpunktAusrichtung = Nothing

        Try
            Dim _PCDCommand As New PCDCommandClass

            Dim Commands As Commands = cmd.Parent
            Dim StrSimulation As String = cmd.SolveExpression("GETSETTING(""LangStr(57002)"")").StringValue
            Dim StrCurrAlignment As String = Commands.CurrentAlignment.ID
            Dim StrAlignmentID() As String = {StrSimulation, StrCurrAlignment}

            ' The new command's name is obtained from GetNextID for this feature with the
            ' AUSRICHTUNG type.
            Dim StrAusrID As String = WriteToPCD.WriteFeaturesToPP.GetID.GetNextID(CSVFeature, WriteToPCD.WriteFeaturesToPP.GetID.ENUM_GETNEXTID_TYPE.AUSRICHTUNG)


            ' Same header as in Schreibe_AlignmentForVE: the name goes into field 2, and the
            ' evaluated setting and the current alignment ID become the two entries of field 3.
            Commands.InsertionPointAfter(cmd)
            cmd = Commands.Add(1, True)
            WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked() = True
            cmd.PutText(StrAusrID, 2, 0)
            cmd.PutText(StrAlignmentID(0), 3, 1)
            cmd.PutText(StrAlignmentID(1), 3, 2)
            cmd.SetToggleString(2, 153, 0)
            _PCDCommand.Add(cmd)


            Commands.InsertionPointAfter(cmd)
            cmd = Commands.Add(5, True)
            WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked() = True
            cmd.SetToggleString(2, 132, 0)
            ' Each of the three offset commands, with toggles 2, 3 and 1, gets the literal text
            ' "0".
            cmd.PutText("0", 74, 0)
            _PCDCommand.Add(cmd)

            Commands.InsertionPointAfter(cmd)
            cmd = Commands.Add(5, True)
            WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked() = True
            cmd.SetToggleString(3, 132, 0)
            cmd.PutText("0", 74, 0)
            _PCDCommand.Add(cmd)

            Commands.InsertionPointAfter(cmd)
            cmd = Commands.Add(5, True)
            WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked() = True
            cmd.SetToggleString(1, 132, 0)
            cmd.PutText("0", 74, 0)
            _PCDCommand.Add(cmd)


            Commands.InsertionPointAfter(cmd)
            ' Unlike in Schreibe_AlignmentForVE, this closing command is not marked.
            cmd = Commands.Add(19, True)
            WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            _PCDCommand.Add(cmd)

            Schreibe_NullpunktAusrichtung = _PCDCommand

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_RMEASAusrichtung - Schreibe_NullpunktAusrichtung()", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Function

    ''' <summary>
    ''' Fügt einer bestehenden Ausrichtung eine Nullpunkt Verschiebung von 0 in allen drei Richtungen hinzu.
    ''' </summary>
    Public Function Schreibe_AddNullpunktAusrichtung(ByRef cmd As Command, ByVal CSVFeature As ClsCSVFeature, ByVal CM_AlignCmd As ChangeManager_AlignCmd) As PCDCommandClass

        ' Returns the three new commands, or Nothing if anything throws.
        Schreibe_AddNullpunktAusrichtung = Nothing

        Try

            Dim _PCDCommand As New PCDCommandClass
            ' Here cmd only supplies the parent command list. The insertion point is the existing
            ' alignment's START_ALIGN, not cmd.
            Dim Commands As Commands = cmd.Parent

            ' The three zero offsets are placed directly after START_ALIGN, before whatever
            ' already followed it. They stay in the order 2, 3, 1 because each following insert
            ' goes after the previous new cmd.
            Commands.InsertionPointAfter(CM_AlignCmd.START_ALIGN)
            cmd = Commands.Add(5, True)
            WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked() = True
            cmd.SetToggleString(2, 132, 0)
            cmd.PutText("0", 74, 0)
            _PCDCommand.Add(cmd)

            Commands.InsertionPointAfter(cmd)
            cmd = Commands.Add(5, True)
            WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked() = True
            cmd.SetToggleString(3, 132, 0)
            cmd.PutText("0", 74, 0)
            _PCDCommand.Add(cmd)

            Commands.InsertionPointAfter(cmd)
            cmd = Commands.Add(5, True)
            WriteToPCD.WriteFeaturesToPP.Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
            cmd.Marked() = True
            cmd.SetToggleString(1, 132, 0)
            cmd.PutText("0", 74, 0)
            _PCDCommand.Add(cmd)

            ' The alignment's start command is redrawn rather than the cmd passed in. Being ByRef,
            ' cmd ends on the third zero-offset command.
            CM_AlignCmd.START_ALIGN.ReDraw()

            Schreibe_AddNullpunktAusrichtung = _PCDCommand

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_RMEASAusrichtung - Schreibe_AddNullpunktAusrichtung()", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Function

End Module
End Namespace
