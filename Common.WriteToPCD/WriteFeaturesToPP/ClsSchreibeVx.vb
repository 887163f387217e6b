Option Explicit On
Option Strict On
Imports System.Windows
Imports Common.ProcessINSFile.ProcessINSFile
Imports PCDLRN

Namespace WriteFeaturesToPP
''' <summary>
''' Shared writers that turn one OPR into part program commands. Each public sub catches its own
''' exceptions and shows them in a message box, so no exception reaches the caller.
''' </summary>
Public Class ClsSchreibeVx
#Region "Public Sub"

    ''' <summary>
    ''' Dispatches on OperationType. A type not listed here falls through the Select and writes
    ''' nothing.
    ''' </summary>
    Public Shared Sub Schreibe_TELRILIN_VA_VB_VC(ByRef cmd As PCDLRN.Command,
                    ByVal curOPR As Common.ProcessINSFile.ProcessINSFile.CSV_OPR)

        Try
            Dim curCSVFeature As ClsCSVFeature = curOPR.CSVFeature
            ' Every branch needs the OPR's own CSV feature. If it is missing, the exception ends
            ' up in the message box below and nothing is written.
            If curCSVFeature Is Nothing Then Throw New Exception("Can find CSV feature: '" & curOPR.Name & "'")

            Select Case curOPR.OperationType
                Case "DIST"
                    'TELRILIN_VA... TELRILIN_VC
                    If Not curOPR.IsAlreadyPresentInPP Then
                        ' Skipped when the operation is already present in the part program, so a
                        ' second run does not write the four distances twice.
                        Schreibe_DMISLikeToPP.Schreibe_AlleVierAbstandMerkmale(cmd, curOPR, curCSVFeature, False)
                    End If
                Case "SYM"
                    ' Nominal midpoint and vector come from the OPR's CSV feature. CDbl throws on
                    ' non-numeric text, which ends in the message box.
                    Dim curP As New Common.Math.WAI.Point(CDbl(curCSVFeature.X), CDbl(curCSVFeature.Y), CDbl(curCSVFeature.Z))
                    Dim curV As New Common.Math.WAI.Vektor3(CDbl(curCSVFeature.I), CDbl(curCSVFeature.J), CDbl(curCSVFeature.K))

                    Dim feature1 As String = curOPR.Features(0)
                    Dim feature2 As String = curOPR.Features(1)

                    'If possible takeover the IDs from the command file
                    Dim cpx_1 As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature = curOPR.FeatureInExecutionOrder(0)
                    ' SYM needs at least two features in execution order. The names read from
                    ' Features above are replaced by the part program names below.
                    Dim cpx_2 As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature = curOPR.FeatureInExecutionOrder(1)
                    feature1 = GiveMe.TheFeatureNameFormPartProgram(cpx_1, cmd.Parent)
                    feature2 = GiveMe.TheFeatureNameFormPartProgram(cpx_2, cmd.Parent)

                    ' Midpoint between the two referenced features. Its tolerance check is written
                    ' next, after the construction.
                    ClsSharedSchreibeFeature.CONST_MID_POINT(cmd, curP, curV, feature1, feature2, curCSVFeature.CSVFeatureName, curCSVFeature.ArmAssignment)
                    Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing)
                Case "PLN"
                    Schreibe_DMISLikeToPP.Schreibe_CONST_BF_PLANE(cmd, curOPR, curCSVFeature.ArmAssignment)
                    Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curCSVFeature, Nothing)


                ' These two delegate to VB and VE, which report their own errors under their own
                ' titles.
                Case "TELRILIN_DIST_PT_PLN"
                    Schreibe_VB(cmd, curOPR)
                Case "TELRILIN_REF"
                    Schreibe_VE(cmd, curOPR)
                ' PROJ and CUT share the reference lookup. The first feature in execution order is
                ' the point and the second is the plane.
                Case "PROJ", "CUT"
                    Dim pointReferenceID As String
                    Dim planeReferenceID As String

                    'If possible takeover the IDs from the command file
                    Dim cpx_1 As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature = curOPR.FeatureInExecutionOrder(0)
                    Dim cpx_2 As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature = curOPR.FeatureInExecutionOrder(1)
                    pointReferenceID = cpx_1.Get_CurrentIDFromPartProgram(cmd.Parent)
                    planeReferenceID = cpx_2.Get_CurrentIDFromPartProgram(cmd.Parent)

                    Dim PointTXTAlternative As New List(Of String)
                    Dim curChangeValueCollector As New ClsVWFeature
                    Dim curCPX As ClsCSVFeature = TryCast(cpx_1.Clone, ClsCSVFeature)
                    ' Cloned so that adding the IP_ or PP_ prefix does not rename the OPR's own
                    ' CSV feature.
                    Dim cpx_2X As ClsCSVFeature = TryCast(curOPR.CSVFeature.Clone, ClsCSVFeature)
                    Select Case curOPR.OperationType
                        Case "CUT"
                            ' CUT: first the point is cloned as CLI_<point name>, then that clone
                            ' is intersected with the plane.
                            Dim curClone As String = "CLI_" & cpx_1.CSVFeatureName
                            PointTXTAlternative.Add(pointReferenceID)
                            Schreibe_DMISLikeToPP.Schreibe_CONST_FEATURE(cmd, OBTYPE.ob_cons_clone, PointTXTAlternative, curOPR.ArmAssignment, curClone, curOPR.CSVFeature, New List(Of PutTextItem), False)
                            ' Cleared so the intersection gets only the clone and the plane as
                            ' inputs, e.g. {CLI_P1, planeID}.
                            PointTXTAlternative.Clear()
                            PointTXTAlternative.Add(curClone)
                            PointTXTAlternative.Add(planeReferenceID)
                            cpx_2X.CSVFeatureName = "IP_" & cpx_2X.CSVFeatureName
                            Schreibe_DMISLikeToPP.Schreibe_CONST_FEATURE(cmd, OBTYPE.ob_cons_itpt, PointTXTAlternative, curOPR.ArmAssignment, cpx_2X.CSVFeatureName, curOPR.CSVFeature, New List(Of PutTextItem), False)
                            ' The tolerance check uses the IP_ name and the OPR name. The
                            ' collector keeps the dimension command that is relabelled below.
                            Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, cpx_2X, curChangeValueCollector, , curOPR.Name)

                        Case "PROJ"
                            Schreibe_DMISLikeToPP.Schreibe_CONST_CAST_PLANE(cmd, cpx_2, cpx_2.ArmAssignment)
                            ' Named CPL_<plane name> so the projection can refer to the cast plane
                            ' by this ID.
                            cmd.ID = "CPL_" & cpx_2.CSVFeatureName
                            PointTXTAlternative.Add(pointReferenceID)
                            ' Reads cmd.ID, so it must come after the rename above.
                            PointTXTAlternative.Add(cmd.ID)
                            Schreibe_DMISLikeToPP.Schreibe_CONST_FEATURE(cmd, OBTYPE.ob_cons_projpt, PointTXTAlternative, curOPR.ArmAssignment, "PP_" & cpx_1.CSVFeatureName, curOPR.CSVFeature, New List(Of PutTextItem), False)
                            ' Gets the same PP_ name the projected point was written under, so the
                            ' tolerance check refers to that point.
                            cpx_2X.CSVFeatureName = "PP_" & cpx_1.CSVFeatureName
                            Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, cpx_2X, curChangeValueCollector, , curOPR.Name)
                    End Select
                    ' Labels the dimension start location with the OPR name. This relies on the
                    ' collector having been filled by the tolerance call in the CUT or PROJ
                    ' branch.
                    curChangeValueCollector.ChangeManagerLocationDimensionCommand.DIMENSION_START_LOCATION.ID = curOPR.Name

            End Select ' OperationType
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Schreibe_VA_VB_VC", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Only operations with exactly two features are handled, and any other count raises "Not yet
    ''' supported". With two features, only names containing "_VB" write anything. Index 0 is the
    ''' reference and index 1 is the input.
    ''' </summary>
    Public Shared Sub Schreibe_VB(ByRef cmd As PCDLRN.Command,
                                  curOPR As Common.ProcessINSFile.ProcessINSFile.CSV_OPR)
        Try
            Dim mReferenceFeature_SubFeatureName As String = String.Empty
            Dim mInputFeature As String = String.Empty
            Dim curFeature As String = String.Empty
            Dim curSchreibeFeature As Common.WriteToPCD.NS_WritePCDCommandsFromOPR.ClsWritePCDCommandsFromOPR = Nothing
            'Typische PCD-Ausgabe für TELRILIN_VB auf der Welle
            '*       PNTDX = /30.883 , PNTDY = / 86.819 , PNTDZ = / 71.359
            '*       PNTRX = / -0.410333 , PNTRY = / 1.035585 , PNTRZ = / -0.492972
            '*       PVECTX = /-0.284388 , PVECTY = / 0.867243 , PVECTZ = / - 0.407216
            ' Einfache Berechnung  
            ' 1.) Toleranz aus OPR wird übernommen
            ' Soweit ich informiert bin ist diese auf 0,01 voreingestellt und kann abgeändert werden
            ' 2.) Messedaten werden automatisch übernommen
            ' 3.)	Auswahl Pkt 1 wird editierbar, so dass eines der PMP / LMP (TELRILIN_M_..) ausgewählt werden kann. 
            ' 4.)	Auswahl Pkt 2 wird editierbar, so dass die entsprechende Welle ausgewählt werden kann. 
            ' 5.)	Ausgabedimension wird vorausgefüllt, editierbar
            ' 6.)	Spiegelpkt wird editierbar


            Dim curCSVFeature As ClsCSVFeature = curOPR.CSVFeature
            Dim curCommands As Commands = cmd.Parent
            If curCSVFeature Is Nothing Then Throw New Exception("Can't find CSV feature: '" & curOPR.Name & "'")

            'Choose VB Instructions
            Dim numberCollector = curOPR.FeatureInExecutionOrder.Count
            Select Case numberCollector
                Case 2
                    curSchreibeFeature = New Common.WriteToPCD.NS_WritePCDCommandsFromOPR.ClsWritePCDCommandsFromOPR(curOPR, m_AsyncWorker)
                    ' Uses the current IDs from the part program, whereas VE and VH use
                    ' IDFullNameInPP.
                    mInputFeature = curOPR.FeatureInExecutionOrder(1).Get_CurrentIDFromPartProgram(curCommands)
                    mReferenceFeature_SubFeatureName = curOPR.FeatureInExecutionOrder(0).Get_CurrentIDFromPartProgram(curCommands)

                    ' normal PL - PNT

                    If curOPR.Name.Contains("_VB") Then
                        ' create the projected Feature Name on the moved PnaturalPt_I1 
                        Dim PPFeatureCommand As Command = Nothing
                        ' The projected point is named after the OPR, e.g. "X_VB" gives "PP_X_VB".
                        Dim PPIDName As String = "PP_" & curOPR.Name
                        ' Line PL - PNT
                        'Takeover: DIST from PL/only PNT and subfeature 
                        'Normaly we dont need the projected point on the best fit

                        PPFeatureCommand = curSchreibeFeature.Schreibe_ProjezierterPunkt(cmd, PPIDName, mReferenceFeature_SubFeatureName, mInputFeature)
                        ' 3D distance from the projected point to the reference, named after the
                        ' OPR. The projection command is passed as the anchor for the distance.
                        Schreibe_DMISLikeToPP.Schreibe_Abstand(PPFeatureCommand, curOPR.Name, PPFeatureCommand.ID, mReferenceFeature_SubFeatureName, curOPR.CSVFeature, "3D", "NONE")
                        ' Punkt-Punkt
                    End If
                Case Else
                    Throw New Exception("Not yet supported :  " & CStr(curOPR.FeatureInExecutionOrder.Count))
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Schreibe_VB", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Two features, and only names containing "_VE" write anything: an alignment, its tolerance
    ''' check, then a switch back to WKS.
    ''' </summary>
    Public Shared Sub Schreibe_VE(ByRef cmd As PCDLRN.Command,
                                  curOPR As Common.ProcessINSFile.ProcessINSFile.CSV_OPR)
        Try
            Dim curCommands As Commands = cmd.Parent
            Dim curCSVFeature As ClsCSVFeature = curOPR.CSVFeature
            If curCSVFeature Is Nothing Then Throw New Exception("Can't find CSV feature: '" & curOPR.Name & "'")


            Dim RefPtPCD As String = String.Empty
            Dim Input1PCD As String = String.Empty
            Dim curFeature As String = String.Empty
            Dim curSchreibeFeature As Common.WriteToPCD.NS_WritePCDCommandsFromOPR.ClsWritePCDCommandsFromOPR = Nothing

            Dim numberCollector = curOPR.FeatureInExecutionOrder.Count
            Select Case numberCollector
                Case 2
                    'Typische PCD-Ausgabe für TELRILIN_HV_W bzw. TELRILIN_HV_W-1
                    '*      CLCAT / IXCR1 , CLTYP / CUT , CLID / TELRILIN_M_ 170_CI_148.TELRILIN_HV
                    '*              ELID / TELRILIN_M_ 170_PL_43.TELRILIN_HV , ELCAT / IXCR1 , ELTYP / PLAN
                    '*              COMP / IN
                    '*      NSDEF / TELRILIN_M_ 170_CI_148.TELRILIN_HV
                    '*      NSID / TELRILIN_M_ 170_CI_148.TELRILIN_HV , NSFROM / TELRILIN_M_ 170_CI_148.TELRILIN_HV , NSROT / ZXY , XA = 0 , YA = 0 , ZA = 0 , ZB = 90 , YC = -1 * TELRILIN_M_ 170_CI_148.TELRILIN_HV.TELRILIN_CutP_W[J], ZC =
                    '*      TELRILIN_M_ 170_CI_148.TELRILIN_HV.TELRILIN_CutP_W[K] , XAL, YAL, ZAL , ZBL , XAS, YAS, ZAS , ZBS
                    curSchreibeFeature = New Common.WriteToPCD.NS_WritePCDCommandsFromOPR.ClsWritePCDCommandsFromOPR(curOPR, m_AsyncWorker)
                    ' Full part program names are used here, not the current IDs that VB looks up.
                    Input1PCD = curOPR.FeatureInExecutionOrder(1).IDFullNameInPP
                    RefPtPCD = curOPR.FeatureInExecutionOrder(0).IDFullNameInPP

                    'Choose VE Technic
                    If curOPR.Name.Contains("_VE") Then
                        Common.WriteToPCD.WriteAusrichtungNS.Module_RMEASAusrichtung.Schreibe_AlignmentForVE(cmd, curOPR)
                        Dim curMeasuredChangeValueCollector As New ClsVWFeature
                        Schreibe_DMISLikeToPP.Schreibe_ZugehörendesQualitätskriteriumFürCSVFeature(cmd, curOPR.CSVFeature, curMeasuredChangeValueCollector)
                        ' Labels the dimension start location with the OPR name, taken from the
                        ' collector filled by the call above.
                        curMeasuredChangeValueCollector.ChangeManagerLocationDimensionCommand.DIMENSION_START_LOCATION.ID = curOPR.Name
                        ' Switches back to WKS after the check, so the VE alignment covers only
                        ' this tolerance check.
                        Schreibe_DMISLikeToPP.Schreibe_RecallAlignmentInternal(cmd, "WKS", curOPR.CSVFeature)
                        Exit Sub
                    End If
                Case Else
                    Throw New Exception("Not yet supported :  " & CStr(curOPR.FeatureInExecutionOrder.Count))
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Schreibe_VE", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as VB, but it uses IDFullNameInPP and names the projected point PP_&lt;reference
    ''' name&gt; instead of PP_&lt;OPR name&gt;. Only "_VH" names write anything.
    ''' </summary>
    Public Shared Sub Schreibe_VH(ByRef cmd As PCDLRN.Command,
                                  curOPR As Common.ProcessINSFile.ProcessINSFile.CSV_OPR)
        Try
            Dim mCurCommands As Commands = cmd.Parent
            Dim mCurCSVFeature As ClsCSVFeature = curOPR.CSVFeature
            If mCurCSVFeature Is Nothing Then Throw New Exception("Can't find CSV feature: '" & curOPR.Name & "'")

            'Typische PCD-Ausgabe für TELRILIN_VB auf der Welle
            '*       PNTDX = /30.883 , PNTDY = / 86.819 , PNTDZ = / 71.359
            '*       PNTRX = / -0.410333 , PNTRY = / 1.035585 , PNTRZ = / -0.492972
            '*       PVECTX = /-0.284388 , PVECTY = / 0.867243 , PVECTZ = / - 0.407216
            ' Einfache Berechnung  
            ' 1.) Toleranz aus OPR wird übernommen
            ' Soweit ich informiert bin ist diese auf 0,01 voreingestellt und kann abgeändert werden
            ' 2.) Messedaten werden automatisch übernommen
            ' 3.)	Auswahl Pkt 1 wird editierbar, so dass eines der PMP / LMP (TELRILIN_M_..) ausgewählt werden kann. 
            ' 4.)	Auswahl Pkt 2 wird editierbar, so dass die entsprechende Welle ausgewählt werden kann. 
            ' 5.)	Ausgabedimension wird vorausgefüllt, editierbar
            ' 6.)	Spiegelpkt wird editierbar


            Dim mInputFeature As String = String.Empty
            Dim mReferenceFeature_SubFeatureName As String = String.Empty
            Dim mPPFeature As String = String.Empty
            'Choose VA...VB Instructions
            Dim numberCollector = curOPR.FeatureInExecutionOrder.Count
            Dim curSchreibeFeature As Common.WriteToPCD.NS_WritePCDCommandsFromOPR.ClsWritePCDCommandsFromOPR = Nothing

            Select Case numberCollector
                Case 2
                    curSchreibeFeature = New Common.WriteToPCD.NS_WritePCDCommandsFromOPR.ClsWritePCDCommandsFromOPR(curOPR, m_AsyncWorker)
                    mInputFeature = curOPR.FeatureInExecutionOrder(1).IDFullNameInPP
                    mReferenceFeature_SubFeatureName = curOPR.FeatureInExecutionOrder(0).IDFullNameInPP

                    ' normal PL - PNT

                    If curOPR.Name.Contains("_VH") Then
                        ' create the projected Feature Name on the moved PnaturalPt_I1 
                        Dim PPFeatureCommand As Command = Nothing
                        '' Line PL - PNT
                        'Takeover: DIST from PL/only PNT and subfeature 
                        'Normaly we dont need the projected point on the best fit
                        PPFeatureCommand = curSchreibeFeature.Schreibe_ProjezierterPunkt(cmd, "PP_" & mReferenceFeature_SubFeatureName, mReferenceFeature_SubFeatureName, mInputFeature)
                        ' 3D distance named after the OPR, from the projected point to the
                        ' reference feature.
                        Schreibe_DMISLikeToPP.Schreibe_Abstand(PPFeatureCommand, curOPR.Name, PPFeatureCommand.ID, mReferenceFeature_SubFeatureName, curOPR.CSVFeature, "3D", "NONE")
                        Exit Sub
                        ' Punkt-Punkt
                    End If
                Case Else
                    Throw New Exception("Not yet supported :  " & CStr(curOPR.FeatureInExecutionOrder.Count))
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Schreibe_VH", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Sub

#End Region ' Public Sub

End Class
End Namespace
