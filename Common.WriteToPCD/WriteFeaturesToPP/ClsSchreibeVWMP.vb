' Turns one measurement strategy name into commands written into a PCDLRN part program. The
' function overload places avoidance moves before and after the feature, picks a writer class for
' the strategy group, has it build and write the feature, then assigns the arm. The Sub overload
' sends contour-point strategies taken from a CSV_OPR to Schreibe_ESF_Konturpunkt, with no
' avoidance moves and no result. Both overloads catch exceptions and show them in a warning
' message box.
Imports Common.CommonEnumerations
Imports Common.MathStructures
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.WriteToPCD.LookupTable
Imports Common.WriteToPCD.ProcessThePPCommands
Imports PCDLRN

Namespace WriteFeaturesToPP
Public Class ClsSchreibeVWMP
    ''' <summary>
    ''' Holds the feature of the current function call; each call replaces it, and every step of
    ''' that call reads it from here.
    ''' </summary>
    Dim CSVFeature As ClsCSVFeature
    ''' <summary>
    ''' cmd goes ByRef through the steps in this order: before-move, feature writer, arm assignment,
    ''' after-move.
    ''' </summary>
    Public Function Schreibe_VWMP(ByRef cmd As PCDLRN.Command, _CSVFeature As ClsCSVFeature, ByVal StrategyName As String, ByVal CurArmAssignment As ENUM_ARMASSIGNMENT,
                                  CSVSettings As oCSVSettings,
                                  Optional UpdateCandidate As ClsVWFeature = Nothing,
                                  Optional IsArmAssignmentUnconditioned As Boolean = False) As Boolean
        ' The result stays True unless a feature writer returns False; an exception is shown
        ' in a message box and the caller gets False.
        Schreibe_VWMP = True

        ' Caption for the warning box; the "(1)" tells this overload apart from the Sub, which
        ' uses "(2)".
        Dim Message = $"{NameOf(ClsSchreibeVWMP)} - {NameOf(Schreibe_VWMP)}(1)"
        Try
            Me.CSVFeature = _CSVFeature
            ' Runs before the strategy is matched, so it also happens for a strategy name no case
            ' handles.
            Me.CSVFeature.Schreibe.Move.AvoidanceMoveIfRequired(cmd, ENUM_AUTOMOVE.BeforeMeasuring)

            Select Case StrategyName
                Case "TELRILIN_AA", "TELRILIN_AC"
                    Dim VWFeature = ClsVWFeature.CreateFromCSVFeature(Me.CSVFeature, "")
                    If Not UpdateCandidate Is Nothing Then VWFeature.PCDCommandsWithReferences = UpdateCandidate.PCDCommandsWithReferences
                    Dim SchreibeVW As New VW_Point(VWFeature, CSVSettings)
                    ' An early Return False skips both the arm assignment and the after-measuring
                    ' avoidance move.
                    If Not SchreibeVW.Write_VWPointFeature(cmd, Me.CSVFeature.MST.StrategyName, Me.CSVFeature) Then Return False
                    SchreibeVW.Write_VWPointUpdateReferences(cmd, Me.CSVFeature)
                    ' Only this group uses the caller's arm assignment and the unconditioned flag;
                    ' every other group uses the feature's own ArmAssignment with False.
                    Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, CurArmAssignment, IsArmAssignmentUnconditioned)
                Case "TELRILIN_CA", "TELRILIN_CD", "TELRILIN_HA", "TELRILIN_HD", "TELRILIN_LE"
                    Dim SchreibeVWCA As New VW_CA(CSVSettings)
                    SchreibeVWCA.Create_FromCSVFeature(Me.CSVFeature)
                    If Not SchreibeVWCA.Write_VWCAFeature(cmd, Me.CSVFeature) Then Return False
                    Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, Me.CSVFeature.ArmAssignment, False)
                Case "TELRILIN_CB", "TELRILIN_HB"
                    Dim SchreibeVWCB As New VW_CB(CSVSettings)
                    SchreibeVWCB.Create_FromCSVFeature(Me.CSVFeature)
                    If Not SchreibeVWCB.Write_VWCBFeature(cmd, Me.CSVFeature) Then Return False
                    Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, Me.CSVFeature.ArmAssignment, False)
                Case "TELRILIN_DG", "TELRILIN_DH", "TELRILIN_DI", "TELRILIN_EG", "TELRILIN_EH", "TELRILIN_EI", "TELRILIN_IG", "TELRILIN_IH", "TELRILIN_II"
                    Dim SchreibeVWDG As New VW_DG(CSVSettings)
                    SchreibeVWDG.Create_FromCSVFeature(Me.CSVFeature)
                    If Not SchreibeVWDG.Write_VWDGFeature(cmd, Me.CSVFeature) Then Return False
                    Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, Me.CSVFeature.ArmAssignment, False)
                Case "TELRILIN_GA", "TELRILIN_GB", "TELRILIN_GD"
                    Dim SchreibeVWGA As New VW_GA(CSVSettings)
                    SchreibeVWGA.Create_FromCSVFeature(Me.CSVFeature)
                    If Not SchreibeVWGA.Write_VWGAFeature(cmd, Me.CSVFeature) Then Return False
                    Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, Me.CSVFeature.ArmAssignment, False)
                Case "TELRILIN_LA", "TELRILIN_LB", "TELRILIN_LC", "TELRILIN_LD", "TELRILIN_LG", "TELRILIN_LF"
                    Dim SchreibeVWStandardPart As New ClsVWStandardPart(CSVSettings)
                    SchreibeVWStandardPart.Create_FromCSVFeature(Me.CSVFeature)
                    If Not SchreibeVWStandardPart.Write_VWStandardPartFeature(cmd, Me.CSVFeature) Then Return False
                    Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, Me.CSVFeature.ArmAssignment, False)
                ' An unknown strategy writes no feature, but both avoidance moves still run and
                ' the result stays True.
                Case Else
            End Select
            ' Reached only when no writer returned False and nothing threw.
            Me.CSVFeature.Schreibe.Move.AvoidanceMoveIfRequired(cmd, ENUM_AUTOMOVE.AfterMeasuring)
        Catch ex As Exception
            ' If the exception comes before this point, the after-measuring move is not written.
            Schreibe_VWMP = False
            MessageBox.Show(ex.Message, Message, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Function

    ''' <summary>
    ''' Handles the contour-point strategies, which are written from an operation record rather than
    ''' from a ClsCSVFeature.
    ''' </summary>
    Public Sub Schreibe_VWMP(ByRef locCmd As PCDLRN.Command, _
                               curOPR As CSV_OPR,
                               StrategyName As String,
                               ByVal CurArmAssignment As ENUM_ARMASSIGNMENT,
                               CSVSettings As oCSVSettings,
                               Mode As ENUM_MODE,
                               Optional IsArmAssignmentUnconditioned As Boolean = False)

        Dim Message = $"{NameOf(ClsSchreibeVWMP)} - {NameOf(Schreibe_VWMP)}(2)"
        Try

            ' Each name maps to its own writer, which receives the caller's arm assignment
            ' directly.
            Select Case StrategyName
                Case "TELRILIN_BA"
                    Schreibe_ESF_Konturpunkt.Schreibe_TELRILIN_BA_ESF(curOPR, locCmd, CSVSettings, CurArmAssignment)
                Case "TELRILIN_BF"
                    Schreibe_ESF_Konturpunkt.Schreibe_TELRILIN_BF_ESF(curOPR, locCmd, CSVSettings, CurArmAssignment)
                Case "TELRILIN_BH"
                    Schreibe_ESF_Konturpunkt.Schreibe_TELRILIN_BH_ESF(curOPR, locCmd, CSVSettings, CurArmAssignment)
                Case "TELRILIN_BK"
                    Schreibe_ESF_Konturpunkt.Schreibe_TELRILIN_BK_ESF(curOPR, locCmd, CSVSettings, CurArmAssignment)
                Case "TELRILIN_BM"
                    Schreibe_ESF_Konturpunkt.Schreibe_TELRILIN_BM_ESF(curOPR, locCmd, CSVSettings, CurArmAssignment)
                Case "TELRILIN_BN"
                    Schreibe_ESF_Konturpunkt.Schreibe_TELRILIN_BN_ESF(curOPR, locCmd, CSVSettings, CurArmAssignment)
                Case "TELRILIN_BP"
                    Schreibe_ESF_Konturpunkt.Schreibe_TELRILIN_BP_ESF(curOPR, locCmd, CSVSettings, CurArmAssignment)
                ' An unmatched name does nothing, and the caller gets no signal of that.
                Case Else
            End Select

        Catch ex As Exception
            ' Errors are only displayed; because this is a Sub, the caller cannot tell that the
            ' write failed.
            MessageBox.Show(ex.Message, Message, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub


End Class
End Namespace
