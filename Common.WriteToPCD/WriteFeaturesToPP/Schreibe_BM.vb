' Inserts the BM sequence of one TELRILIN operation after cmd. It first writes an RMEAS alignment
' when the feature requests it. Then come five required points in a fixed order: two pre-probing
' points, FORM_PT1, TNG_PT and FORM_PT2. Translation offsets are written from the hits of the two
' pre-probing points and FORM_PT1. Moves to a computed point are interleaved only for INNER
' operations not marked for a flipped vector. After WKS is recalled, quality criteria for
' FORM_PT1, TNG_PT and FORM_PT2 close the sequence.
Imports System.Windows
Imports Common.Math
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.ProcessINSFile.VWLochmessung
Imports PCDLRN

Namespace WriteFeaturesToPP
    ''' <summary>
    ''' Writes the TELRILIN BM sequence, with translation offsets from single hits and quality criteria
    ''' at the end.
    ''' </summary>
    Public Class Schreibe_BM

        Public Shared Sub Schreibe_TELRILIN_BM(ByRef cmd As Command, ByVal curOPR As CSV_OPR)
            Try
                Dim spRMEASSymbol As String = curOPR.CSVFeature.Get_RMEASIDFromPartProgram(cmd.Parent)
                Dim cmmds As Commands = cmd.Parent

                cmmds.InsertionPointAfter(cmd)

                ' ausr is used twice: for the optional RMEAS alignment here and for recalling WKS
                ' before the quality criteria.
                Dim ausr = New ClsSchreibeAusrichtung(curOPR.CSVFeature)
                Dim checkMÖGLICH = String.Empty
                ' Only the Boolean result decides whether the RMEAS alignment is written with the
                ' symbol read above.
                If curOPR.CSVFeature.IsRMEASMeasurmentRequested(checkMÖGLICH) Then
                    ausr.RmeasAusrichtung(cmd, spRMEASSymbol)
                End If

                Dim MoveCmdPoint As WAI.Point = Nothing
                ' A flip-marked operation gets no move point; the INNER checks below also exclude
                ' it, so no move is attempted for it.
                If curOPR.IsMarkedForFlipVector Then
                    '' Do Nothing...
                    ''------------------------
                Else
                    MoveCmdPoint = Schreibe_DMISLikeToPP.Berechne_BewegungspunktFürTELRILIN_EDGE(curOPR).Point
                End If

                ' UNDEFINED also clears the move point. Moves are written only for INNER operations
                ' not marked for a flipped vector: one before the first point and one after each later step.
                If curOPR.InnerOuterType = CSV_OPR.ENUM_INNEROUTER.UNDEFINED Then MoveCmdPoint = Nothing

                ' When this holds, the operation is INNER and not flip-marked, so the Else branch
                ' above ran and the UNDEFINED line did not clear MoveCmdPoint.
                If curOPR.InnerOuterType = CSV_OPR.ENUM_INNEROUTER.INNER AndAlso Not curOPR.IsMarkedForFlipVector Then
                    Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, MoveCmdPoint.X, MoveCmdPoint.Y, MoveCmdPoint.Z, curOPR.ArmAssignment)
                End If

                ' Nothing results from these lookups are turned into exceptions below, before any
                ' point is measured.
                Dim PairPPP1 As oPair = curOPR.Pairs.FindPairByRoleName("TELRILIN_PRE_PROBING_PT1")
                Dim PairPPP2 As oPair = curOPR.Pairs.FindPairByRoleName("TELRILIN_PRE_PROBING_PT2")

                Dim PairDP1 As oPair = curOPR.Pairs.FindPairByRoleName("TELRILIN_FORM_PT1")
                Dim PairDP2 As oPair = curOPR.Pairs.FindPairByRoleName("TELRILIN_FORM_PT2")
                Dim PairTNGPT As oPair = curOPR.Pairs.FindPairByRoleName("TELRILIN_TNG_PT")

                Dim VWMP As CSV_VWMP = curOPR.CSVFeature.VWMP

                ' These checks run after the alignment and the first move were written, so a
                ' missing role leaves those commands in the program. The message names the
                ' variable and curOPR.ID, such as "PairPPP2 is Nothing - " followed by the ID.
                If PairPPP1 Is Nothing Then Throw New Exception($"{NameOf(PairPPP1)} is Nothing - {curOPR.ID}")
                If PairPPP2 Is Nothing Then Throw New Exception($"{NameOf(PairPPP2)} is Nothing - {curOPR.ID}")

                If PairDP1 Is Nothing Then Throw New Exception($"{NameOf(PairDP1)} is Nothing - {curOPR.ID}")
                If PairDP2 Is Nothing Then Throw New Exception($"{NameOf(PairDP2)} is Nothing - {curOPR.ID}")

                If PairTNGPT Is Nothing Then Throw New Exception($"{NameOf(PairTNGPT)} is Nothing - {curOPR.ID}")

                ' Points here are written with an empty RMEAS symbol; spRMEASSymbol is used only
                ' for the alignment at the start.
                ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, String.Empty, PairPPP1, curOPR.ArmAssignment)
                Dim VWHIT1 = New clsVWHit(PairPPP1.CSVFeature)
                ' After PPP1 the translation offset comes before the move; after PPP2 the move
                ' comes first and the offset follows.
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, PairPPP1.CSVFeature, VWHIT1, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)

                If curOPR.InnerOuterType = CSV_OPR.ENUM_INNEROUTER.INNER AndAlso Not curOPR.IsMarkedForFlipVector Then
                    Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, MoveCmdPoint.X, MoveCmdPoint.Y, MoveCmdPoint.Z, curOPR.ArmAssignment)
                End If

                ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, String.Empty, PairPPP2, curOPR.ArmAssignment)

                If curOPR.InnerOuterType = CSV_OPR.ENUM_INNEROUTER.INNER AndAlso Not curOPR.IsMarkedForFlipVector Then
                    Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, MoveCmdPoint.X, MoveCmdPoint.Y, MoveCmdPoint.Z, curOPR.ArmAssignment)
                End If

                Dim VWHIT2 = New clsVWHit(PairPPP2.CSVFeature)
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, PairPPP2.CSVFeature, VWHIT2, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)

                ' FORM_PT1, TNG_PT and FORM_PT2 are measured from clones with TG and TXT set to
                ' Nothing. The offset and the quality criteria are given the original PairDP1,
                ' PairTNGPT and PairDP2 features.
                Dim pairDP1VWL_X = New oPair(TryCast(PairDP1.CSVFeature.Clone(), ClsCSVFeature))
                pairDP1VWL_X.CSVFeature.TG = Nothing
                pairDP1VWL_X.CSVFeature.TXT = Nothing

                ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, String.Empty, pairDP1VWL_X, curOPR.ArmAssignment)

                If curOPR.InnerOuterType = CSV_OPR.ENUM_INNEROUTER.INNER AndAlso Not curOPR.IsMarkedForFlipVector Then
                    Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, MoveCmdPoint.X, MoveCmdPoint.Y, MoveCmdPoint.Z, curOPR.ArmAssignment)
                End If

                Dim VWHIT3 = New clsVWHit(PairDP1.CSVFeature)
                Module_AusrichtungTransOffset_VW_HIT.Schreibe_AusrichtungTransOffset_VW_HIT(cmd, PairDP1.CSVFeature, VWHIT3, Module_AusrichtungTransOffset_VW_HIT.TRANS_OFFSET_MODE.POINT_MODE)

                ' pairDP1VWL_1 holds the TNG_PT clone; no translation offset is written after this
                ' point or after FORM_PT2.
                Dim pairDP1VWL_1 = New oPair(TryCast(PairTNGPT.CSVFeature.Clone(), ClsCSVFeature))
                pairDP1VWL_1.CSVFeature.TG = Nothing
                pairDP1VWL_1.CSVFeature.TXT = Nothing

                ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, String.Empty, pairDP1VWL_1, curOPR.ArmAssignment)

                If curOPR.InnerOuterType = CSV_OPR.ENUM_INNEROUTER.INNER AndAlso Not curOPR.IsMarkedForFlipVector Then
                    Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, MoveCmdPoint.X, MoveCmdPoint.Y, MoveCmdPoint.Z, curOPR.ArmAssignment)
                End If

                Dim pairDP2VWL = New oPair(TryCast(PairDP2.CSVFeature.Clone(), ClsCSVFeature))
                pairDP2VWL.CSVFeature.TG = Nothing
                pairDP2VWL.CSVFeature.TXT = Nothing

                ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, String.Empty, pairDP2VWL, curOPR.ArmAssignment)

                If curOPR.InnerOuterType = CSV_OPR.ENUM_INNEROUTER.INNER AndAlso Not curOPR.IsMarkedForFlipVector Then
                    Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, MoveCmdPoint.X, MoveCmdPoint.Y, MoveCmdPoint.Z, curOPR.ArmAssignment)
                End If

                ausr.RecallAlignment(cmd, "WKS")

                ' The three quality criteria are written after the WKS recall, in the measuring
                ' order FORM_PT1, TNG_PT, FORM_PT2.
                Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, PairDP1.CSVFeature, Nothing, CType(2, ENUM_DIM_OUTPUTTYPE), Nothing)
                Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, PairTNGPT.CSVFeature, Nothing, CType(2, ENUM_DIM_OUTPUTTYPE), Nothing)
                Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, PairDP2.CSVFeature, Nothing, CType(2, ENUM_DIM_OUTPUTTYPE), Nothing)

                cmmds.InsertionPointAfter(cmd)
            Catch ex As Exception
                ' Any failure, including a missing role, is only shown and not rethrown; commands
                ' already inserted stay in place.
                MessageBox.Show(ex.Message, "Schreibe_TELRILIN_BM()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

    End Class
End Namespace
