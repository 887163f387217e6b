' Inserts the BK sequence of one TELRILIN operation after cmd, choosing between two paths. When
' the feature or the active probe is laser, it builds one nominal cut point by projecting the
' TELRILIN_CUT_PT nominal onto the plane of TELRILIN_FORM_PT1. It writes that point with its
' quality criterion and an auto surface feature, then returns. Otherwise it writes four tactile
' points in a fixed role order, each preceded by a move, plus one closing move. Both paths insert
' through cmd after an insertion point set next to it.
Imports System.Windows
Imports Common.Math
Imports Common.ProcessINSFile.ProcessINSFile
Imports PCDLRN

Namespace WriteFeaturesToPP
    ''' <summary>
    ''' Writes the TELRILIN BK sequence. With a laser it writes a single projected cut point instead of
    ''' the tactile sequence.
    ''' </summary>
    Public Class Schreibe_BK

        Public Shared Sub Schreibe_TELRILIN_BK(ByRef cmd As Command, ByVal curOPR As CSV_OPR)
            Try
                Dim spRMEASSymbol As String = curOPR.CSVFeature.Get_RMEASIDFromPartProgram(cmd.Parent)
                Dim cmmds As Commands = cmd.Parent

                ' Placed before the branch so both the laser and the tactile path insert right
                ' after cmd.
                cmmds.InsertionPointAfter(cmd)

                If VerifyIf.IsLaserFeature(cmd) OrElse VerifyIf.IsLaserProbeActive(cmd) Then
                    ' Both TELRILIN_FORM_PT1 and TELRILIN_CUT_PT are needed here. An exception from a
                    ' missing pair ends in the message box below.
                    Dim pFORM1 As oPair = curOPR.Pairs.FindPairByRoleName("TELRILIN_FORM_PT1")
                    Dim csvf_FORM1 As ClsCSVFeature = pFORM1.CSVFeature
                    Dim Form1_PT As New WAI.Point(csvf_FORM1.X, csvf_FORM1.Y, csvf_FORM1.Z)
                    Dim Form1_VEC As New WAI.Vektor3(csvf_FORM1.I, csvf_FORM1.J, csvf_FORM1.K)
                    ' The plane passes through the FORM_PT1 nominal point and uses its I, J, K
                    ' vector as normal.
                    Dim Form1_Pl As New WAI.Plane(Form1_PT, Form1_VEC)

                    Dim pCUTPT As oPair = curOPR.Pairs.FindPairByRoleName("TELRILIN_CUT_PT")
                    Dim csvf_CUT As ClsCSVFeature = pCUTPT.CSVFeature

                    ' For example, with a plane through (0,0,10) and normal (0,0,1), an orthogonal
                    ' projection takes a cut point at (5,3,12) to (5,3,10).
                    Dim NomCutPT = WAI.Structures.Point3.ProjectPointToPlane(New WAI.Point(csvf_CUT.X, csvf_CUT.Y, csvf_CUT.Z), Form1_Pl)
                    Dim csvf_NomCutPT = New ClsCSVFeature
                    ' The instance from the line above is replaced by the clone. The clone then
                    ' gets the projected coordinates written back as strings and keeps the cut
                    ' point's own vectors.
                    csvf_NomCutPT = TryCast(csvf_CUT.Clone(), ClsCSVFeature)
                    csvf_NomCutPT.CSVFeatureName = csvf_CUT.CSVFeatureName
                    csvf_NomCutPT.X = NomCutPT.X.ToString
                    csvf_NomCutPT.Y = NomCutPT.Y.ToString
                    csvf_NomCutPT.Z = NomCutPT.Z.ToString
                    csvf_NomCutPT.I = csvf_CUT.I
                    csvf_NomCutPT.J = csvf_CUT.J
                    csvf_NomCutPT.K = csvf_CUT.K
                    csvf_NomCutPT.IUnflipped = csvf_CUT.IUnflipped
                    csvf_NomCutPT.JUnflipped = csvf_CUT.JUnflipped
                    csvf_NomCutPT.KUnflipped = csvf_CUT.KUnflipped
                    ' I1, J1, K1 take FORM_PT1's unflipped vector, so the written point carries
                    ' the cut point's vectors together with that second direction.
                    csvf_NomCutPT.I1 = csvf_FORM1.IUnflipped
                    csvf_NomCutPT.J1 = csvf_FORM1.JUnflipped
                    csvf_NomCutPT.K1 = csvf_FORM1.KUnflipped
                    ' MST comes from the operation's own feature rather than from the cut point.
                    csvf_NomCutPT.MST = curOPR.CSVFeature.MST

                    ClsSharedSchreibeFeature.Schreibe_FeatureWithIPDefaults(csvf_NomCutPT, CType(276, OBTYPE), cmd)

                    ' The quality criterion is given the projected clone, so its nominal is the
                    ' point on the FORM_PT1 plane, not the raw cut point.
                    Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, csvf_NomCutPT, Nothing, CType(2, ENUM_DIM_OUTPUTTYPE), Nothing)

                    ' In the laser path the RMEAS symbol is replaced by the cut feature's name
                    ' before FORM_PT1 is written; the tactile path below keeps the symbol read
                    ' from the part program.
                    spRMEASSymbol = csvf_CUT.CSVFeatureName
                    ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, spRMEASSymbol, pFORM1, curOPR.ArmAssignment)

                    ' Leaves without the closing move and without the final InsertionPointAfter
                    ' call of the tactile path.
                    Exit Sub
                End If


                Dim MoveCmdPoint As WAI.Point = Nothing
                ' Computed only for the tactile path; a Nothing point suppresses every move below.
                MoveCmdPoint = Schreibe_DMISLikeToPP.Berechne_BewegungspunktFürTELRILIN_EDGE(curOPR).Point
                '' Start Messung TELRILIN_PRE_PROBING_PT1
                ''-----------------------------------------------------------------
                For Each PAIR In curOPR.Pairs
                    ' Unlike BH, the move is written before the point; only the first pair with
                    ' this role is used, and a missing role writes neither.
                    If PAIR.RoleName = "TELRILIN_PRE_PROBING_PT1" Then
                        '' Bewegungspunkt
                        If Not (MoveCmdPoint Is Nothing) Then Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, MoveCmdPoint.X, MoveCmdPoint.Y, MoveCmdPoint.Z, curOPR.ArmAssignment)
                        ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, spRMEASSymbol, PAIR, curOPR.ArmAssignment)
                        Exit For
                    End If
                Next
                ''Ende Messung TELRILIN_PRE_PROBING_PT1
                ''-----------------------------------------------------------------

                ''Start Messung TELRILIN_PRE_PROBING_CUT_PT
                '' --------------------------------------------------------------
                For Each PAIR In curOPR.Pairs
                    If PAIR.RoleName = "TELRILIN_PRE_PROBING_CUT_PT" Then
                        '' Bewegungspunkt
                        If Not (MoveCmdPoint Is Nothing) Then Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, MoveCmdPoint.X, MoveCmdPoint.Y, MoveCmdPoint.Z, curOPR.ArmAssignment)
                        ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, spRMEASSymbol, PAIR, curOPR.ArmAssignment)
                        Exit For
                    End If
                Next
                '' Ende Messung  TELRILIN_PRE_PROBING_CUT_PT
                ''---------------------------------------------------------------

                ''Start Messung TELRILIN_FORM_PT1
                ''----------------------------------------------------------
                For Each PAIR In curOPR.Pairs
                    If PAIR.RoleName = "TELRILIN_FORM_PT1" Then
                        If Not (MoveCmdPoint Is Nothing) Then Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, MoveCmdPoint.X, MoveCmdPoint.Y, MoveCmdPoint.Z, curOPR.ArmAssignment)
                        ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, spRMEASSymbol, PAIR, curOPR.ArmAssignment)
                        Exit For
                    End If
                Next
                '' Ende Messung TELRILIN_FORM_PT1
                ''----------------------------------------------------------

                ''Start Messung TELRILIN_CUT_PT
                '' --------------------------------------------------------
                For Each PAIR In curOPR.Pairs
                    ' This is the last tactile point. One more move follows outside any loop, so
                    ' that closing move appears even when no role matched, as long as a move point
                    ' exists.
                    If PAIR.RoleName = "TELRILIN_CUT_PT" Then
                        If Not (MoveCmdPoint Is Nothing) Then Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, MoveCmdPoint.X, MoveCmdPoint.Y, MoveCmdPoint.Z, curOPR.ArmAssignment)
                        ClsWriteFeaturesToPP.SchreibeAutoSurfaceFeatureForVWContourPoint(cmd, spRMEASSymbol, PAIR, curOPR.ArmAssignment)
                        Exit For
                    End If
                Next
                '' Ende Messung TELRILIN_CUT_PT
                ''------------------------------------------------------
                If Not (MoveCmdPoint Is Nothing) Then Schreibe_DMISLikeToPP.Schreibe_MoveCommandToPointByXYZ(cmd, MoveCmdPoint.X, MoveCmdPoint.Y, MoveCmdPoint.Z, curOPR.ArmAssignment)
                cmmds.InsertionPointAfter(cmd)
            Catch ex As Exception
                ' Only shown, not rethrown; whatever was inserted before the failure remains in
                ' the program.
                MessageBox.Show(ex.Message, "Schreibe_TELRILIN_BK()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

    End Class
End Namespace
