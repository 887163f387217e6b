' Inserts the BH probing sequence of one TELRILIN operation into a PC-DMIS part program right
' after cmd. A move point is derived from the operation once. A move to it is written first and
' again after each measured point. Six role names are looked up in a fixed order, so the program
' follows that order rather than the order of curOPR.Pairs. For each role only the first matching
' pair is written, and a missing role is skipped without error. New commands go in through cmd and
' the insertion point, which is placed after cmd at the start and again at the end.
Imports System.Windows
Imports Common.Math
Imports Common.ProcessINSFile.ProcessINSFile
Imports PCDLRN

Namespace WriteFeaturesToPP
    ''' <summary>
    ''' Writes the TELRILIN BH sequence into a PC-DMIS part program, directly after the given command.
    ''' </summary>
    Public Class Schreibe_BH

        ''' <summary>
        ''' cmd is the anchor command and is handed to every writer call; curOPR supplies the pairs,
        ''' the arm assignment and the feature whose RMEAS ID is read from the part program.
        ''' </summary>
        Public Shared Sub Schreibe_TELRILIN_BH(ByRef cmd As Command, ByVal curOPR As CSV_OPR)
            Try
                ' The RMEAS symbol is read once and shared by all six point features written
                ' below.
                Dim spRMEASSymbol As String = curOPR.CSVFeature.Get_RMEASIDFromPartProgram(cmd.Parent)
                Dim cmmds As Commands = cmd.Parent
                ' Sets the insertion point so the first new command lands directly after cmd;
                ' every later writer call gets the same cmd.
                cmmds.InsertionPointAfter(cmd)

                Dim MoveCmdPoint As WAI.Point = Nothing
                ' If the computed move point is Nothing, each move below is skipped while the
                ' measurement features are still written.
                MoveCmdPoint = Schreibe_DMISLikeToPP.Berechne_BewegungspunktFürTELRILIN_EDGE(curOPR).Point
                ' This first move comes before any measured point; each point found below is
                ' followed by a further move to the same position.
                If Not (MoveCmdPoint Is Nothing) Then Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, MoveCmdPoint.X, MoveCmdPoint.Y, MoveCmdPoint.Z, curOPR.ArmAssignment)

                '' Start Messung - 'TELRILIN_PRE_PROBING_PT1'
                '' ------------------------------------------------------------------------------------
                For Each PAIR In curOPR.Pairs
                    ' Exit For keeps a duplicate role from being written twice; with no match the
                    ' loop ends without writing a point or a move.
                    If PAIR.RoleName = "TELRILIN_PRE_PROBING_PT1" Then
                        ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, spRMEASSymbol, PAIR, curOPR.ArmAssignment)
                        '' Move Punkt
                        '' -------------------------------------------
                        If Not (MoveCmdPoint Is Nothing) Then Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, MoveCmdPoint.X, MoveCmdPoint.Y, MoveCmdPoint.Z, curOPR.ArmAssignment)
                        Exit For
                    End If
                Next
                '' Ende Messung - 'TELRILIN_PRE_PROBING_PT1'
                '' ------------------------------------------------------------------------------------

                '' Start Messung - 'TELRILIN_PRE_PROBING_MID_PT'
                '' ------------------------------------------------------------------------------------
                For Each PAIR In curOPR.Pairs
                    ' Same pattern as the block above: the move is written only after a point that
                    ' was found, so a missing role also drops its move.
                    If PAIR.RoleName = "TELRILIN_PRE_PROBING_MID_PT" Then
                        ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, spRMEASSymbol, PAIR, curOPR.ArmAssignment)
                        '' Move Punkt
                        '' -------------------------------------------
                        If Not (MoveCmdPoint Is Nothing) Then Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, MoveCmdPoint.X, MoveCmdPoint.Y, MoveCmdPoint.Z, curOPR.ArmAssignment)
                        Exit For
                    End If
                Next
                '' Ende Messung - 'TELRILIN_PRE_PROBING_MID_PT'
                '' ------------------------------------------------------------------------------------

                '' Start Messung - 'TELRILIN_FORM_PT1'
                '' ------------------------------------------------------------------------------------
                For Each PAIR In curOPR.Pairs
                    If PAIR.RoleName = "TELRILIN_FORM_PT1" Then
                        ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, spRMEASSymbol, PAIR, curOPR.ArmAssignment)
                        '' Move Punkt
                        '' -------------------------------------------
                        If Not (MoveCmdPoint Is Nothing) Then Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, MoveCmdPoint.X, MoveCmdPoint.Y, MoveCmdPoint.Z, curOPR.ArmAssignment)
                        Exit For
                    End If
                Next
                '' Ende Messung - 'TELRILIN_FORM_PT1'
                '' ------------------------------------------------------------------------------------

                '' Start Messung - 'TELRILIN_MID_PT'
                '' --------------------------------------------------------------------------------
                For Each PAIR In curOPR.Pairs
                    If PAIR.RoleName = "TELRILIN_MID_PT" Then
                        ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, spRMEASSymbol, PAIR, curOPR.ArmAssignment)
                        '' Move Punkt
                        '' -------------------------------------------
                        If Not (MoveCmdPoint Is Nothing) Then Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, MoveCmdPoint.X, MoveCmdPoint.Y, MoveCmdPoint.Z, curOPR.ArmAssignment)
                        Exit For
                    End If
                Next
                '' Ende Messung - 'TELRILIN_MID_PT'
                '' --------------------------------------------------------------------------------

                '' Start Messung 'TELRILIN_TNG_PT'
                '' --------------------------------------------------------------------------------
                For Each PAIR In curOPR.Pairs
                    ' TNG_PT follows MID_PT here; moving a block changes the measuring order in
                    ' the program.
                    If PAIR.RoleName = "TELRILIN_TNG_PT" Then
                        ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, spRMEASSymbol, PAIR, curOPR.ArmAssignment)
                        '' Move Punkt
                        '' -------------------------------------------
                        If Not (MoveCmdPoint Is Nothing) Then Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, MoveCmdPoint.X, MoveCmdPoint.Y, MoveCmdPoint.Z, curOPR.ArmAssignment)
                        Exit For
                    End If
                Next
                '' Ende Messung 'TELRILIN_TNG_PT'
                '' --------------------------------------------------------------------------------

                '' Start Messung - 'TELRILIN_MID_TNG_PT'
                '' --------------------------------------------------------------------------------
                For Each PAIR In curOPR.Pairs
                    If PAIR.RoleName = "TELRILIN_MID_TNG_PT" Then
                        ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, spRMEASSymbol, PAIR, curOPR.ArmAssignment)
                        '' Move Punkt
                        '' -------------------------------------------
                        If Not (MoveCmdPoint Is Nothing) Then Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, MoveCmdPoint.X, MoveCmdPoint.Y, MoveCmdPoint.Z, curOPR.ArmAssignment)
                        Exit For
                    End If
                Next
                '' Ende Messung 'TELRILIN_MID_TNG_PT'
                '' --------------------------------------------------------------------------------

                cmmds.InsertionPointAfter(cmd)
            Catch ex As Exception
                ' Any failure, including one inside the writer calls, is only shown to the user
                ' and not rethrown, so the caller carries on; commands inserted before the failure
                ' stay in the program.
                MessageBox.Show(ex.Message, "Schreibe_TELRILIN_BH()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

    End Class
End Namespace
