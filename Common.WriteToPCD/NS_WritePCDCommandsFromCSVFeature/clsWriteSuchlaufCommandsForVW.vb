Imports System.Windows.Forms
Imports PCDLRN
Imports Common.PCDWrapper
Imports Common.WriteToPCD.WriteFeaturesToPP

Namespace NS_WritePCDCommandsFromCSVFeature

    ''' <summary>
    ''' The search-run commands (Suchlauf 1 to 3) of a VW hole measurement, written after cmd.
    ''' </summary>
    Public Class clsWriteSuchlaufCommandsForVW
        Public Property CSVFeature As ClsCSVFeature
        Public Property WritePCDCommandsFromCSVFeature As ClsWritePCDCommandsFromCSVFeature

        Public Sub New(ByVal curCSVFeature As ClsCSVFeature, ByVal curWritePCDCommandsFromCSVFeature As ClsWritePCDCommandsFromCSVFeature)
            CSVFeature = curCSVFeature
            WritePCDCommandsFromCSVFeature = curWritePCDCommandsFromCSVFeature
        End Sub

        ''' <summary>
        ''' Search run 1: the block (run when SL1 = 1) that has the operator move the probe into the
        ''' hole centre and aligns on it. Returns the ID of that alignment.
        ''' </summary>
        Public Function Suchlauf1(ByRef cmd As Command) As String
            Return New ClsSchreibeSuchlauf1().Schreibe_Suchlauf1_ManuelleInLochmitteFahren(cmd, CSVFeature, False)
        End Function

        ''' <summary>
        ''' Writes an IF SL1==2 ... END_IF block (search run switched on, see
        ''' Schreibe_Suchlauf1_VariableSL1) and leaves cmd and the insertion point behind the IF, so
        ''' what follows goes into the block. Returns the UID of the IF command.
        ''' </summary>
        Public Function IfBlockFürSuchlauf2(ByRef cmd As Command) As ClsUID
            IfBlockFürSuchlauf2 = Nothing
            Try
                Dim cmds As Commands = cmd.Parent
                cmds.InsertionPointAfter(cmd)
                cmd = cmds.Add(OBTYPE.IF_, True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd.SetExpression("SL1==2", ENUM_FIELD_TYPES.ENUM_FT_EXPRESSION, 0)
                Dim uidIF As New ClsUID(cmd)
                cmd = cmds.Add(OBTYPE.END_IF, True)
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CSVFeature.ArmAssignment, False)
                cmd.Marked = True
                cmd = uidIF.FindCommandAndPositionCursorBehindIt()
                Return uidIF
            Catch ex As Exception
                MessageBox.Show(ex.Message, "clsWriteSuchlaufCommandsForVW - IfBlockFürSuchlauf2", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Function

        ''' <summary>
        ''' Writes the assignment SL3 = 1 after cmd; the search-run-3 blocks that follow test SL3==1.
        ''' cmd moves on to the assignment.
        ''' </summary>
        Public Sub SchreibeAssignmentForSL3(ByRef cmd As Command)
            Try
                Dim cmdAssign As Command = Write_FlowControlCommands.Schreibe_ASSIGNMENT(cmd, "SL3", "1")
                Schreibe_DMISLikeToPP.Sub_AssignArm(cmdAssign, CSVFeature.ArmAssignment, False)
                cmdAssign.Marked = True
                cmd = cmdAssign
                cmd.Parent.InsertionPointAfter(cmd)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "clsWriteSuchlaufCommandsForVW - SchreibeAssignmentForSL3", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub
    End Class

End Namespace
