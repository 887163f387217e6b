' Inserts alignment commands into a PCDLRN part program, each placed directly after a given
' command and filled either from a source command or from plain values. Every function gets the
' command list through Cmd.Parent, moves the insertion point after Cmd, adds the new command and
' hands it back both as the return value and through ByRef Cmd, so successive calls chain in
' program order. Reference IDs are translated through
' Module_PublicProperties._ListAliasesForTempIDs, which Schreibe_START_ALIGN2 fills, so dependent
' commands only get the new IDs if the start command was written before them. On an exception the
' error goes to GenericExeptionMessage and Nothing is returned.
Option Explicit On
Option Infer On

Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.WriteToPCD.WriteFeaturesToPP
Imports PCDLRN
Module Write_AlignmentCommands

    ''' <summary>
    ''' Writes a START_ALIGN with a fresh per-arm ID, records the source ID against the new one in
    ''' the alias map and fills its two references from the source's first and second reference.
    ''' m_AlignmentID carries the last written ID between calls: it is the fallback for the second
    ''' reference and is replaced by the new ID at the end.
    ''' </summary>
    Public Function Schreibe_START_ALIGN2(ByRef Cmd As PCDLRN.Command, ByVal InnerCmd As PCDLRN.Command,
                                           ByVal ArmAssignment As ENUM_ARMASSIGNMENT) As PCDLRN.Command

        Schreibe_START_ALIGN2 = Nothing
        Try

            Dim Cmds As PCDLRN.Commands = Cmd.Parent
            ' Shared through Module_GlobalDeclarations; of the functions in this module, only this
            ' one stores it.
            Module_GlobalDeclarations.m_Cmds = Cmds
            Cmds.InsertionPointAfter(Cmd)

            Dim AlignCmd As AlignCmnd = InnerCmd.AlignmentCommand

            ' Handle AlignmentID for the start of Aligning

            Cmd = Cmds.Add(PCDLRN.OBTYPE.START_ALIGN, True)
            Dim AlignCmd_write As PCDLRN.AlignCmnd = Cmd.AlignmentCommand
            Cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.ALIGN_LIST, 0)

            Dim ID As String = String.Empty
            ' Each arm uses its own letter and its own counter setting, so L and R IDs are
            ' numbered separately; for any other ArmAssignment, ID stays empty.
            Select Case ArmAssignment
                Case ENUM_ARMASSIGNMENT.ARM_L
                    ID = Common.WriteToPCD.WriteFeaturesToPP.GetID.Get_NextAvailable_IDInPartProgram("L", My.Settings.ConstAlignmentID, My.Settings.CounterAlignment_L, Cmds)
                Case ENUM_ARMASSIGNMENT.ARM_R
                    ID = Common.WriteToPCD.WriteFeaturesToPP.GetID.Get_NextAvailable_IDInPartProgram("R", My.Settings.ConstAlignmentID, My.Settings.CounterAlignment_R, Cmds)
            End Select


            ' Set the Aligment_ID just created
            AlignCmd_write.ID = ID
            ' Registered before the references are filled, so any later command whose source
            ' refers to InnerCmd.ID is written with the new ID instead.
            Module_PublicProperties._ListAliasesForTempIDs.Add(InnerCmd.ID, ID)

            ' Now set the Aligment_ID of the NextAlignment_ID

            Dim AUTO_Temp_ID As String = InnerCmd.GetText(PCDLRN.ENUM_FIELD_TYPES.REF_ID, 1) ' AUTO040
            Dim NEXTAlignment_Temp_ID As String = InnerCmd.GetText(PCDLRN.ENUM_FIELD_TYPES.REF_ID, 2) ' AUTO070

            ' A first reference with no alias is not written raw; it gets the string value of the
            ' GETSETTING expression evaluated on the new command.
            If Module_PublicProperties._ListAliasesForTempIDs.ContainsKey(AUTO_Temp_ID) = True Then
                Cmd.PutText(Module_PublicProperties._ListAliasesForTempIDs.Item(AUTO_Temp_ID), PCDLRN.ENUM_FIELD_TYPES.REF_ID, 1)
            Else
                Dim tc As PCDLRN.Variable
                tc = Cmd.SolveExpression("GETSETTING(""LangStr(57002)"")")
                Cmd.PutText(tc.StringValue, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 1)
            End If

            If Module_PublicProperties._ListAliasesForTempIDs.ContainsKey(NEXTAlignment_Temp_ID) = True Then
                Cmd.PutText(Module_PublicProperties._ListAliasesForTempIDs.Item(NEXTAlignment_Temp_ID), PCDLRN.ENUM_FIELD_TYPES.REF_ID, 2)
            Else
                ' With no alias, the previously written alignment ID is used, and while
                ' m_AlignmentID is still empty the fixed name STARTUP is written.
                If String.IsNullOrEmpty(m_AlignmentID) Then
                    Cmd.PutText("STARTUP", PCDLRN.ENUM_FIELD_TYPES.REF_ID, 2)
                Else
                    Cmd.PutText(m_AlignmentID, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 2)
                End If
            End If

            ' Set only after both references are filled, so reference 2 above still sees the prior
            ' ID. Example: two starts with unaliased second references, producing IDs X then Y,
            ' give X pointing to STARTUP and Y pointing to X.
            m_AlignmentID = ID

            Return Cmd

        Catch ex As Exception
            ' If the failure came after Add, Cmd already points to the new command while the
            ' return value stays Nothing.
            GenericExeptionMessage(ex, "Schreibe_START_ALIGN2")
        End Try
    End Function

    ''' <summary>
    ''' Adds a LEVEL_ALIGN with the given axis toggle; the reference is replaced by its alias when
    ''' sRef_ID is a known temporary ID, else written as given.
    ''' </summary>
    Public Function Schreibe_LEVEL_ALIGN(ByRef Cmd As PCDLRN.Command, ByVal iAXIS As Integer, ByVal sRef_ID As String) As PCDLRN.Command

        Schreibe_LEVEL_ALIGN = Nothing
        Try

            Dim Cmds As PCDLRN.Commands = Cmd.Parent
            Cmds.InsertionPointAfter(Cmd)

            Cmd = Cmds.Add(PCDLRN.OBTYPE.LEVEL_ALIGN, True)
            Cmd.SetToggleString(iAXIS, PCDLRN.ENUM_FIELD_TYPES.AXIS, 0)

            If Module_PublicProperties._ListAliasesForTempIDs.ContainsKey(sRef_ID) = True Then
                Cmd.PutText(Module_PublicProperties._ListAliasesForTempIDs.Item(sRef_ID), PCDLRN.ENUM_FIELD_TYPES.REF_ID, 0)
            Else
                Cmd.PutText(sRef_ID, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 0)
            End If


            Cmd.ReDraw()

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_LEVEL_ALIGN")
        End Try
    End Function

    ''' <summary>
    ''' Copies the axis toggle from the source command and leaves every reference ID to
    ''' Schreibe_Feature_RefIDs, which receives both the new and the source command; no alias lookup
    ''' happens here.
    ''' </summary>
    Public Function Schreibe_RECALL_ALIGN2(ByRef Cmd As PCDLRN.Command, ByVal InnerCmd As PCDLRN.Command,
                                           ByVal ArmAssignment As ENUM_ARMASSIGNMENT) As PCDLRN.Command

        Schreibe_RECALL_ALIGN2 = Nothing
        Try

            Dim iAxis As Integer = InnerCmd.GetToggleValue(PCDLRN.ENUM_FIELD_TYPES.AXIS, 0)
            Dim AlignCmd As AlignCmnd = InnerCmd.AlignmentCommand

            Dim Cmds As PCDLRN.Commands = Cmd.Parent
            Cmds.InsertionPointAfter(Cmd)

            Cmd = Cmds.Add(PCDLRN.OBTYPE.RECALL_ALIGN, True)
            Cmd.SetToggleString(iAxis, PCDLRN.ENUM_FIELD_TYPES.AXIS, 0)

            Call Common.WriteToPCD.Write_FeatureCommands.Write_FeatureCommands.Schreibe_Feature_RefIDs(Cmd, InnerCmd)

            Cmd.ReDraw()

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_RECALL_ALIGN2")
        End Try

    End Function

    ''' <summary>
    ''' The offset arrives as text, so the caller decides its formatting; it is written unchanged
    ''' into OFFSET field index 0.
    ''' </summary>
    Public Function Schreibe_ROTATEOFF_ALIGN(ByRef Cmd As PCDLRN.Command, ByVal iAXIS As Integer, ByVal sOffset As String) As PCDLRN.Command

        Schreibe_ROTATEOFF_ALIGN = Nothing
        Try

            Dim Cmds As PCDLRN.Commands = Cmd.Parent
            Cmds.InsertionPointAfter(Cmd)

            Cmd = Cmds.Add(PCDLRN.OBTYPE.ROTATEOFF_ALIGN, True)
            Cmd.SetToggleString(iAXIS, PCDLRN.ENUM_FIELD_TYPES.AXIS, 0)
            Cmd.PutText(sOffset, PCDLRN.ENUM_FIELD_TYPES.OFFSET, 0)

            Cmd.ReDraw()

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_ROTATEOFF_ALIGN")
        End Try

    End Function

    ''' <summary>
    ''' Same as Schreibe_LEVEL_ALIGN apart from the command type and the parameter order, which here
    ''' is reference ID first and axis second.
    ''' </summary>
    Public Function Schreibe_TRANS_ALIGN(ByRef Cmd As PCDLRN.Command, ByVal sREF_ID As String, ByVal iAXIS As Integer) As PCDLRN.Command

        Schreibe_TRANS_ALIGN = Nothing
        Try

            Dim Cmds As PCDLRN.Commands = Cmd.Parent
            Cmds.InsertionPointAfter(Cmd)

            Cmd = Cmds.Add(PCDLRN.OBTYPE.TRANS_ALIGN, True)

            Cmd.SetToggleString(iAXIS, PCDLRN.ENUM_FIELD_TYPES.AXIS, 0)

            If Module_PublicProperties._ListAliasesForTempIDs.ContainsKey(sREF_ID) = True Then
                Cmd.PutText(Module_PublicProperties._ListAliasesForTempIDs(sREF_ID), PCDLRN.ENUM_FIELD_TYPES.REF_ID, 0)
            Else
                Cmd.PutText(sREF_ID, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 0)
            End If

            Cmd.ReDraw()

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_TRANS_ALIGN")
        End Try

    End Function

    ''' <summary>
    ''' Copies axis and feature from the source alignment; the feature ID goes through the alias map
    ''' so it points at the renamed feature when one was registered.
    ''' </summary>
    Public Function Schreibe_ROTATE_ALIGN(ByRef Cmd As PCDLRN.Command, ByVal InnerCmd As PCDLRN.Command) As PCDLRN.Command

        Schreibe_ROTATE_ALIGN = Nothing
        Try

            Dim Cmds As PCDLRN.Commands = Cmd.Parent
            Cmds.InsertionPointAfter(Cmd)

            Dim AlignCmnd As AlignCmnd = InnerCmd.AlignmentCommand
            Dim ID As String = AlignCmnd.FeatID

            Cmd = Cmds.Add(PCDLRN.OBTYPE.ROTATE_ALIGN, True)
            Dim AlignCmnd_write As AlignCmnd = Cmd.AlignmentCommand
            AlignCmnd_write.AXIS = AlignCmnd.AXIS

            If Module_PublicProperties._ListAliasesForTempIDs.ContainsKey(AlignCmnd.FeatID) = True Then
                AlignCmnd_write.FeatID = Module_PublicProperties._ListAliasesForTempIDs.Item(AlignCmnd.FeatID)
            Else
                AlignCmnd_write.FeatID = AlignCmnd.FeatID
            End If

            Dim iAxis As Integer
            ' Toggle index 2 of the axis field is read from the source's parent command and
            ' written onto the new command's parent, separately from the AXIS property copied
            ' above.
            iAxis = AlignCmnd.Parent.GetToggleValue(PCDLRN.ENUM_FIELD_TYPES.AXIS, 2)
            AlignCmnd_write.Parent.SetToggleString(iAxis, PCDLRN.ENUM_FIELD_TYPES.AXIS, 2)

            Cmd.ReDraw()

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_ROTATE_ALIGN")
        End Try

    End Function

    ''' <summary>
    ''' Counterpart of Schreibe_ROTATEOFF_ALIGN for a translation offset; only the command type
    ''' differs.
    ''' </summary>
    Public Function Schreibe_TRANSOFF_ALIGN(ByRef Cmd As PCDLRN.Command, ByVal iAXIS As Integer, ByVal sOffset As String) As PCDLRN.Command

        Schreibe_TRANSOFF_ALIGN = Nothing
        Try

            Dim Cmds As PCDLRN.Commands = Cmd.Parent
            Cmds.InsertionPointAfter(Cmd)

            Cmd = Cmds.Add(PCDLRN.OBTYPE.TRANSOFF_ALIGN, True)
            Cmd.SetToggleString(iAXIS, PCDLRN.ENUM_FIELD_TYPES.AXIS, 0)
            Cmd.PutText(sOffset, PCDLRN.ENUM_FIELD_TYPES.OFFSET, 0)

            Cmd.ReDraw()

            Return Cmd

        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_TRANSOFF_ALIGN")
        End Try

    End Function

End Module
