' Writes one CSV operation into a part program at a given command, choosing by company and
' operation type which measurement and construction commands to emit. Schreibe_OPR is the entry
' point. It resolves the main feature, moves the insertion cursor, writes structure labels and
' optional avoidance moves, and dispatches to a type-specific writer. It then closes the group and
' flags the operation and its feature as present, so a later call returns early. The IXVIVAN
' helpers build intersection points, pitch points, feature sets and axis-wise distance dimensions
' from the IDInAttachPP values of the operation's features. Errors are shown in message boxes
' instead of being thrown.
Imports CSVConverter.Viewmodel
Imports CSVConverter.Viewmodel.Base
Imports PCDLRN
Imports Common.BasisKlassen
Imports Common.CommonEnumerations
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.PCDWrapper
Imports Common.ProcessThePPCommands.SharedPattern.SharedStrings

Namespace WriteFeaturesToPP
Public Class ClsSchreibeOPR
    ''' <summary>
    ''' Taken from the operation's feature collection on each Schreibe_OPR call and handed to most
    ''' ESF edge writers, so it always belongs to the operation currently being written.
    ''' </summary>
    Private csvSettings As oCSVSettings
    ''' <summary>
    ''' Feature collection of the current operation, set at the start of each Schreibe_OPR call; the
    ''' Case Else main-feature lookup searches it by the operation name.
    ''' </summary>
    Private allCSVFeatures As ClsCSVFeatures
    ''' <summary>
    ''' Created once in the constructor and reused for the TELRILIN_HOLE delegation and the RPS
    ''' logic step. If construction failed, it stays Nothing and the first use throws inside
    ''' Schreibe_OPR's Try.
    ''' </summary>
    Private ReadOnly SchreibeCSVFeature As ClsSchreibeCSVFeature
    ''' <summary>
    ''' Created in the constructor; Schreibe_OPR uses it to write the tip for the operation before
    ''' any structure labels.
    ''' </summary>
    Private ReadOnly SchreibeTip As ClsSchreibeTip


    ' Alter Module_SchreibeOPR.vb 
#Region "  ClsSchreibeOPR "


    ''' <summary>
    ''' Used as the prefix of message box titles, so a shown error names this class.
    ''' </summary>
    Private Const ConstClassName As String = "ClsSchreibeOPR"

    ''' <summary>
    ''' Builds the two helper writers. A failure is shown as a warning instead of being thrown, so
    ''' construction always completes, possibly with those fields left as Nothing.
    ''' </summary>
    Public Sub New()
        ' Built before the Try so the catch block can use it as the message box title.
        Dim sMsg As String = String.Format("{0} - {1}", ConstClassName, "Sub New()")

        Try
            SchreibeCSVFeature = New ClsSchreibeCSVFeature
            SchreibeTip = New ClsSchreibeTip

        Catch ex As Exception
            MessageBox.Show(ex.Message, sMsg, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub ' New

    ''' <summary>
    ''' Returns True when the operation was written, and also for TELRILIN_HOLE after delegating. Returns
    ''' False when skipped, when cancelled during IXVIVAN measuring, for an unsupported IXVIVAN type, or
    ''' when an exception was shown.
    ''' </summary>
    Public Function Schreibe_OPR(ByRef _BaseFeaturePresenter As ViewModelBase_Feature, ByRef curOPR As CSV_OPR, ByRef CmdToInsertAt As Command, ByVal IsArmAssignmentUnconditioned As Boolean, _
        ByVal AsyncWorker As System.ComponentModel.BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs, ByVal _StatusBarInfo As ClsStatusBarInfo) As Boolean
        Dim bRetVal As Boolean = False

        Try
            ' Stored in a shared field before anything is written, so every writer called below
            ' during this operation sees the same arm-assignment mode.
            m_IsArmAssignmentUnconditioned = IsArmAssignmentUnconditioned

            ' An operation that is not marked, or is already in the program, writes nothing.
            ' Because the end of this method clears the mark and sets the present flag, a second
            ' call for the same operation stops here.
            If curOPR.IsMarkedForWriteIt = False OrElse curOPR.IsAlreadyPresentInPP = True Then Return False
            Me.allCSVFeatures = curOPR.CSVFeatures

            csvSettings = Me.allCSVFeatures.CSVSettings


            ' Records on the operation the command list it is being written into, which is the
            ' parent of the insertion command.
            curOPR.Cmds = CmdToInsertAt.Parent

            Dim starttime As Date = Date.Now

            Dim curMainCSVFeature As ClsCSVFeature = Nothing

            Select Case curOPR.OperationType

                ' A hole operation is written as a single CSV feature by the shared feature
                ' writer. It returns True at once, so none of the grouping, avoidance or flag
                ' updates below run for it.
                Case "TELRILIN_HOLE"

                    Me.SchreibeCSVFeature.Schreibe_CSVFeature(_BaseFeaturePresenter, curOPR.CSVFeature, CmdToInsertAt, IsArmAssignmentUnconditioned, AsyncWorker, e, _StatusBarInfo)
                    Return True

                Case "TELRILIN_EDGE"

                    ' With no pair in the TELRILIN_FORM_PT1 role, the last pair supplies the main
                    ' feature.
                    Dim iIndex As Integer = curOPR.Pairs.Count - 1
                    ' Only the first pair with the FORM_PT1 role counts. Example: pairs [A, B, C]
                    ' with none in that role give index 2 and use C; B in that role gives index 1.
                    ' An empty Pairs list gives index -1, so the access below throws and the
                    ' method returns False.
                    For Each Pair In curOPR.Pairs
                        If Pair.RoleName = "TELRILIN_FORM_PT1" Then
                            iIndex = curOPR.Pairs.IndexOf(Pair)
                            Exit For
                        End If
                    Next Pair

                    curMainCSVFeature = curOPR.Pairs(iIndex).CSVFeature

                Case Else
                    ' May yield Nothing. Only the TELRILIN_EDGE branch below reads
                    ' curMainCSVFeature, and there a Nothing raises the "Can't find MST"
                    ' exception.
                    curMainCSVFeature = allCSVFeatures.FindCSVFeatureByName(curOPR.Name)
            End Select

            ' A local copy is moved forward while commands are written. The ByRef parameter
            ' receives it only at the end, so an early Return leaves the caller's command
            ' unchanged.
            Dim curCmdToInsertAt = CmdToInsertAt
            Dim curCmds As Commands = curCmdToInsertAt.Parent
            curCmds.InsertionPointAfter(curCmdToInsertAt)

            ' Retract, prehit and theoretical probe radius are read at the insertion point before
            ' anything new is inserted, so they reflect the program state in front of this
            ' operation.
            m_Retract = Schreibe_DMISLikeToPP.GetCurrentRetract(curCmdToInsertAt)
            m_Prehit = Schreibe_DMISLikeToPP.GetCurrentPrehit(curCmdToInsertAt)
            m_TheoProbeRad = Schreibe_DMISLikeToPP.GetCurrentTheoProbeRad(curCmdToInsertAt)

            Select Case curOPR.OperationType

                Case "DIST", "SYM", "PLN", "PITCH3", "PITCH4", "PROJ", "CUT", "SPT"
                    ' ok

                Case Else
                    If curOPR.IsMarkedForWriteIt = False Then Return False
            End Select

            If curOPR.IsAlreadyPresentInPP = True Then Return False

            ' Dereferences curOPR.CSVFeature.Parent. An operation without a CSV feature throws
            ' here and ends in the catch block, returning False.
            Dim btFirma As ENUM_COMPANIES = curOPR.CSVFeature.Parent.CSVSettings.Firma

            ' The status bar object is optional. When it is given, AsyncWorker must also be set,
            ' because ReportProgress is called on it.
            If _StatusBarInfo IsNot Nothing Then
                _StatusBarInfo.Message = String.Format("{0} - {1}", _StatusBarInfo.MessageFix, curOPR.Name)
                AsyncWorker.ReportProgress(_StatusBarInfo.Value, _StatusBarInfo)
            End If

            Me.SchreibeTip.BasedOnOPR(curOPR.CSVFeature.Parent, curCmdToInsertAt, curOPR)

            ' Decides the write mode for this operation at this position. Its IsESF flag chooses
            ' between the ESF writer and the plain writer in the edge strategies below.
            curOPR.IsWrittenAs = ClsWriteMode.Read_WriteMode(curOPR, curCmdToInsertAt)


            Dim curCSVFeature As ClsCSVFeature = curOPR.CSVFeature

            With curCSVFeature

                ' A fresh structure writer is attached to the feature for this operation. All the
                ' Struktur calls that follow, up to SchreibeGruppe, go through this same instance.
                .Schreibe = New ClsSchreibeNachPCD(curCSVFeature)

                .Schreibe.Struktur.StartLabelNebenRPSLogik(curCmdToInsertAt)

                ' When temporary jump marks yield a UID, writing continues behind the command that
                ' UID identifies instead of the original insertion command.
                Dim uid As ClsUID = .Schreibe.Struktur.SprungmarkenTmpGruppe(curCmdToInsertAt)
                If uid IsNot Nothing Then
                    curCmdToInsertAt = uid.FindCommandAndPositionCursorBehindIt()
                End If

                ' A non-Nothing result from the four structure labels triggers a progress report
                ' with AnyKindOfObject cleared, so the listener gets an update that carries no
                ' feature.
                If .Schreibe.Struktur.VierStrukturLabel(curCmdToInsertAt) IsNot Nothing Then

                    If _StatusBarInfo IsNot Nothing Then
                        _StatusBarInfo.AnyKindOfObject = Nothing
                        AsyncWorker.ReportProgress(_StatusBarInfo.Value, _StatusBarInfo)
                    End If

                End If

                .Schreibe.Struktur.RmeasLegacy(curCmdToInsertAt)

                ' AUDI, IXVIVAN, CUPRA and IXVIVAN_IPP get no avoidance moves. Other companies move to
                ' safety before measuring and back after the group, each only without an active
                ' laser probe.
                Select Case btFirma

                    Case Common.CommonEnumerations.ENUM_COMPANIES.AUDI,
                        Common.CommonEnumerations.ENUM_COMPANIES.IXVIVAN,
                        Common.CommonEnumerations.ENUM_COMPANIES.CUPRA,
                        Common.CommonEnumerations.ENUM_COMPANIES.IXVIVAN_IPP

                        ' ok

                    Case Else

                        If VerifyIf.IsLaserProbeActive(curCmdToInsertAt) = False Then
                            ClsWriteFeaturesToPP.Write_AvoidanceMove(curCmdToInsertAt, curOPR, ENUM_AUTOMOVE.AUTOMOVE_TO_SAFETY)
                        End If
                End Select

                ' Re-anchors the insertion point after curCmdToInsertAt, which the structure calls
                ' and the avoidance move may have moved, so that the measurement commands follow
                ' them.
                curCmds.InsertionPointAfter(curCmdToInsertAt)


                Select Case btFirma

                    ' IXVIVAN operations measure every feature in execution order first. The
                    ' construction below then refers to them by their IDs in the part program.
                    Case Common.CommonEnumerations.ENUM_COMPANIES.IXVIVAN,
                         Common.CommonEnumerations.ENUM_COMPANIES.IXVIVAN_IPP

                        'Jetzt das Feature messen
                        For Each curIXVIVANIppFeature In curOPR.FeatureInExecutionOrder

                            If _StatusBarInfo IsNot Nothing Then
                                ' Progress is the 1-based position in execution order; for three
                                ' features it reports 1, 2, 3. IndexOf finds the first occurrence,
                                ' so a feature listed twice reports its first position both times.
                                _StatusBarInfo.Value = curOPR.FeatureInExecutionOrder.IndexOf(curIXVIVANIppFeature) + 1
                            End If

                            Dim curCSVFeature_Rund As ClsCSVFeature = curIXVIVANIppFeature
                            If curCSVFeature_Rund Is Nothing = False Then

                                ' A new feature writer is created for each feature instead of
                                ' reusing the SchreibeCSVFeature field.
                                Dim cSchreibCSVFeature As New ClsSchreibeCSVFeature
                                cSchreibCSVFeature.Schreibe_CSVFeature(
                                    _BaseFeaturePresenter,
                                    curCSVFeature_Rund,
                                    curCmdToInsertAt,
                                    IsArmAssignmentUnconditioned,
                                    AsyncWorker,
                                    e, _StatusBarInfo)

                                ' Cancellation is checked after each feature. On cancel, the
                                ' method returns with e.Cancel set, before the construction, the
                                ' group close or the flag updates.
                                If AsyncWorker.CancellationPending Then
                                    e.Cancel = True
                                    Return False
                                ElseIf _StatusBarInfo IsNot Nothing Then
                                    AsyncWorker.ReportProgress(_StatusBarInfo.Value, _StatusBarInfo)
                                End If

                            End If


                        Next curIXVIVANIppFeature

                        Select Case curOPR.OperationType

                            Case "SPT"

                                Me.Schreibe_SchnittpunktFürIXVIVAN(curCmdToInsertAt, curOPR)

                            Case "SYM"

                                Me.Schreibe_PitchPunkt(curCmdToInsertAt, curOPR)

                            Case "DIST"

                                Me.Schreibe_DistanceDimensionIXVIVAN(curCmdToInsertAt, curOPR)

                            Case "FRM"

                                Me.Schreibe_FRMFeatureForIXVIVAN(curCmdToInsertAt, curOPR)

                            ' An unsupported IXVIVAN type returns here, so no group is written and the
                            ' operation is not flagged as written.
                            Case Else

                                ' The operation is also recorded in the shared list of unsupported
                                ' items before returning.
                                m_CSVFeaturesToWrite.allNotYetSupportedFeaturesAndOperations.Add(curOPR)
                                Return False

                        End Select

                    Case Common.CommonEnumerations.ENUM_COMPANIES.AUDI,
                         Common.CommonEnumerations.ENUM_COMPANIES.CUPRA


                        Select Case curOPR.OperationType

                            Case "DIST", "PITCH3", "PITCH4", "SYM"

                                ' DIST, PITCH3, PITCH4 and SYM all go through the pitch-point
                                ' writer; it chooses its construction from the number of features
                                ' in execution order.
                                Me.Schreibe_PitchPunkt(curCmdToInsertAt, curOPR)

                            Case Else
                                ' Unlike the IXVIVAN case the method goes on, so the operation is
                                ' still grouped and flagged as written below.
                                m_CSVFeaturesToWrite.allNotYetSupportedFeaturesAndOperations.Add(curOPR)

                        End Select

                    Case Else

                        'Jetzt das Feature messen
                        Select Case curOPR.OperationType

                            Case "TELRILIN_EDGE"

                                'Das Feature ist eine Kante
                                Dim curMST As oCSV_MST = Nothing
                                ' Only the TELRILIN_EDGE operation type sets curMainCSVFeature
                                ' from a pair. The MST of that feature decides which edge strategy
                                ' is written.
                                If curMainCSVFeature IsNot Nothing Then
                                    curMST = curMainCSVFeature.MST
                                End If

                                If curMST Is Nothing Then
                                    Throw New Exception("Can't find MST for " & curOPR.Name)
                                End If

                                Dim bIsESF As Boolean = curOPR.IsWrittenAs.IsESF

                                ' Each strategy has an ESF variant, which takes the settings and
                                ' the operation's arm assignment, and a plain variant, which takes
                                ' only the insertion command and the operation.
                                Select Case curMST.StrategyName

                                    Case "TELRILIN_BA"
                                        If curOPR.IsWrittenAs.IsESF Then
                                            Schreibe_ESF_Konturpunkt.Schreibe_TELRILIN_BA_ESF(curOPR, curCmdToInsertAt, Me.allCSVFeatures.CSVSettings, curOPR.ArmAssignment)
                                        Else
                                            Schreibe_BA.Schreibe_TELRILIN_BA(curCmdToInsertAt, curOPR)
                                        End If

                                    Case "TELRILIN_BD" 'Kante

                                        If curOPR.IsWrittenAs.IsESF Then
                                            Schreibe_ESF_Konturpunkt.Schreibe_TELRILIN_BD_ESF(curOPR, curCmdToInsertAt, csvSettings, curOPR.ArmAssignment)
                                        Else
                                            Schreibe_BD.Schreibe_TELRILIN_BD(curCmdToInsertAt, curOPR)
                                        End If

                                    Case "TELRILIN_BF"

                                        If curOPR.IsWrittenAs.IsESF Then
                                            Schreibe_ESF_Konturpunkt.Schreibe_TELRILIN_BF_ESF(curOPR, curCmdToInsertAt, csvSettings, curOPR.ArmAssignment)
                                        Else
                                            Schreibe_BF.Schreibe_TELRILIN_BF(curCmdToInsertAt, curOPR)
                                        End If

                                    Case "TELRILIN_BK"

                                        If curOPR.IsWrittenAs.IsESF Then
                                            Schreibe_ESF_Konturpunkt.Schreibe_TELRILIN_BK_ESF(curOPR, curCmdToInsertAt, csvSettings, curOPR.ArmAssignment)
                                        Else
                                            Schreibe_BK.Schreibe_TELRILIN_BK(curCmdToInsertAt, curOPR)
                                        End If

                                    Case "TELRILIN_BH"

                                        If curOPR.IsWrittenAs.IsESF Then
                                            Schreibe_ESF_Konturpunkt.Schreibe_TELRILIN_BH_ESF(curOPR, curCmdToInsertAt, csvSettings, curOPR.ArmAssignment)
                                        Else
                                            Schreibe_BH.Schreibe_TELRILIN_BH(curCmdToInsertAt, curOPR)
                                        End If


                                    Case "TELRILIN_BM"

                                        If curOPR.IsWrittenAs.IsESF Then
                                            Schreibe_ESF_Konturpunkt.Schreibe_TELRILIN_BM_ESF(curOPR, curCmdToInsertAt, csvSettings, curOPR.ArmAssignment)
                                        Else
                                            Schreibe_BM.Schreibe_TELRILIN_BM(curCmdToInsertAt, curOPR)
                                        End If


                                    Case "TELRILIN_BN"

                                        If curOPR.IsWrittenAs.IsESF Then
                                            Schreibe_ESF_Konturpunkt.Schreibe_TELRILIN_BN_ESF(curOPR, curCmdToInsertAt, csvSettings, curOPR.ArmAssignment)
                                        Else
                                            Schreibe_BN.Schreibe_TELRILIN_BN(curCmdToInsertAt, curOPR)
                                        End If


                                    Case "TELRILIN_BP"
                                        If curOPR.IsWrittenAs.IsESF Then
                                            Schreibe_ESF_Konturpunkt.Schreibe_TELRILIN_BP_ESF(curOPR, curCmdToInsertAt, csvSettings, curOPR.ArmAssignment)
                                        Else
                                            Schreibe_BD.Schreibe_TELRILIN_BD(curCmdToInsertAt, curOPR)
                                        End If

                                    Case Else
                                        ' An unknown strategy is recorded both as an unsupported
                                        ' operation and as a feature that did not import. Writing
                                        ' then goes on, so the group still closes and the
                                        ' operation is flagged as written.
                                        m_CSVFeaturesToWrite.allNotYetSupportedFeaturesAndOperations.Add(curOPR)
                                        m_CSVFeaturesToWrite.allCSVFeaturesThatDidNotImport.Add(curOPR.CSVFeature)

                                End Select

                                ' Places the insertion point after the last command the edge
                                ' writer left, so the group close follows the edge commands.
                                curCmds.InsertionPointAfter(curCmdToInsertAt)

                            Case "DIST", "SYM", "PLN", "TELRILIN_DIST_PT_PLN", "TELRILIN_REF", "PROJ", "CUT"

                                ' These construction and distance types share one writer for the
                                ' other companies.
                                ClsSchreibeVx.Schreibe_TELRILIN_VA_VB_VC(curCmdToInsertAt, curOPR)

                            Case Else
                                m_CSVFeaturesToWrite.allNotYetSupportedFeaturesAndOperations.Add(curOPR)

                        End Select

                End Select


                ' Closes the structure group opened by the labels above. It runs for every branch
                ' that did not return early, including those that recorded the operation as
                ' unsupported.
                .Schreibe.Struktur.SchreibeGruppe(curCmdToInsertAt)

                Select Case btFirma

                    Case Common.CommonEnumerations.ENUM_COMPANIES.AUDI,
                        Common.CommonEnumerations.ENUM_COMPANIES.IXVIVAN,
                        Common.CommonEnumerations.ENUM_COMPANIES.CUPRA,
                        Common.CommonEnumerations.ENUM_COMPANIES.IXVIVAN_IPP

                        ' ok

                    Case Else

                        If VerifyIf.IsLaserProbeActive(curCmdToInsertAt) = False Then
                            ' Mirror of the earlier avoidance move, here in the direction from
                            ' safety back to automove, again skipped for the four listed companies
                            ' and whenever a laser probe is active.
                            ClsWriteFeaturesToPP.Write_AvoidanceMove(curCmdToInsertAt, curOPR, ENUM_AUTOMOVE.SAFE_TO_AUTOMOVE)
                        End If
                End Select

                ' RPS logic for the feature is written after the group and the return move, at the
                ' current insertion command.
                SchreibeCSVFeature.Schreibe_RPSLogic(curCSVFeature, curCmdToInsertAt, AsyncWorker)

                curCmds.InsertionPointAfter(curCmdToInsertAt)

                ' Hands the final insertion command back through the ByRef parameter, so the
                ' caller's next write continues after this operation's commands.
                CmdToInsertAt = curCmdToInsertAt

                ' Both the operation and its CSV feature are flagged as fully present and
                ' unmarked. This makes the guard at the top of this method, and
                ' HasOPRMarkedFeaturesToWrite for this feature, treat the item as done.
                curOPR.IsAlreadyPresentPartially = False
                curOPR.IsAlreadyPresentInPP = True

                curOPR.IsMarkedForWriteIt = False

                .IsAlreadyPresentInPP = True
                .IsAlreadyPresentPartially = False

                .IsMarkedForWriteIt = False

                If _StatusBarInfo IsNot Nothing Then
                    _StatusBarInfo.AnyKindOfObject = curCSVFeature
                    AsyncWorker.ReportProgress(_StatusBarInfo.Value, _StatusBarInfo)
                End If

                Dim endtime As Date = Date.Now

                Dim differenz As New TimeSpan(endtime.Ticks - starttime.Ticks)
                ' Logs the elapsed time as seconds and milliseconds, each zero-padded; a span of
                ' 1.25 s prints 01.250. Only the seconds component of the TimeSpan is used, not
                ' TotalSeconds.
                Trace.WriteLine("SchreibeDasKompletteOPR - " & curOPR.OperationType & " " & curOPR.Name & ": " & differenz.Seconds.ToString.PadLeft(2, "0"c) & "." & differenz.Milliseconds.ToString.PadLeft(3, "0"c))
                Trace.Flush()

                ' A cancellation noticed here still returns True, because the operation was
                ' already fully written and flagged.
                If AsyncWorker.CancellationPending Then
                    e.Cancel = True
                End If
            End With 'CurCSVFeature

            bRetVal = True

        Catch ex As Exception
            ' Any exception in the steps above, including a Nothing operation feature or an empty
            ' Pairs list, is shown as a warning, and the method returns False.
            MessageBox.Show(ex.Message, "Module_SchreibeOPR - Schreibe_OPR()", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        Return bRetVal
    End Function

    ''' <summary>
    ''' Builds an intersection point from the first two features in execution order, so at least two
    ''' are required. Two generic features become an intersection line; a plane is made from that
    ''' line and a second plane through the second feature's ID; the point named after the operation
    ''' is where that plane meets the line. Each step's result ID feeds the next.
    ''' </summary>
    Sub Schreibe_SchnittpunktFürIXVIVAN(ByRef cmd As Command, curOPR As CSV_OPR)

        Dim sFncName As String = String.Format("{0} - {1}", ConstClassName, "Schreibe_SchnittpunktFürIXVIVAN")

        Try

            Dim curCSVFeature As ClsCSVFeature = curOPR.CSVFeature
            Dim cmds As Commands = cmd.Parent

            If curCSVFeature Is Nothing Then Throw New Exception("Can't find CSV feature: '" & curOPR.Name & "'")

            ' Default IDs for a generic feature and for a line feature. They serve as label
            ' prefixes in the form prefix_ID_01, e.g. for feature "A" the generic feature is named
            ' prefix_A_01.
            Dim sPlaneLabel1 As String = GiveMe.TheDefaultIDForAnObtype(cmds, OBTYPE.OBTYPE_GENERICFEATURE)
            Dim sLineLabel As String = GiveMe.TheDefaultIDForAnObtype(cmds, OBTYPE.OBTYPE_LINEFEATURE)

            Dim sPlaneLabel2 As String = String.Empty
            Dim sPlaneID2 As String = String.Empty

            Dim btFirma As ENUM_COMPANIES = curOPR.CSVFeature.Parent.CSVSettings.Firma

            Dim sPlaneID1 As String

            ' The command writers get the shared m_AsyncWorker, not a worker passed in as a
            ' parameter.
            Dim cWriteOPR As New NS_WritePCDCommandsFromOPR.ClsWritePCDCommandsFromOPR(curOPR, m_AsyncWorker)
            Dim cWriteCSVFeature As New NS_WritePCDCommandsFromCSVFeature.ClsWritePCDCommandsFromCSVFeature(curOPR.CSVFeature, m_AsyncWorker)

            sPlaneID1 = curOPR.FeatureInExecutionOrder(0).IDInAttachPP
            sPlaneID2 = curOPR.FeatureInExecutionOrder(1).IDInAttachPP

            Dim sLine1 As String
            Dim sLine2 As String

            cWriteOPR.Schreibe_FeatureLabel(cmd)
            cWriteOPR.Schreibe_Comment(cmd)

            ' Despite their names, sLine1 and sLine2 hold the IDs of the two generic features
            ' written from the first and second execution-order features.
            sLine1 = cWriteOPR.Schreibe_GenericPlaneInFeature(cmd, curOPR.FeatureInExecutionOrder(0), String.Format("{0}_{1}_01", sPlaneLabel1, curOPR.FeatureInExecutionOrder(0).ID)).ID
            sLine2 = cWriteOPR.Schreibe_GenericPlaneInFeature(cmd, curOPR.FeatureInExecutionOrder(1), String.Format("{0}_{1}_01", sPlaneLabel1, curOPR.FeatureInExecutionOrder(1).ID)).ID

            ' The intersection line is named with the line-feature prefix and the operation name,
            ' as prefix_Name_01.
            Dim curCmd_SchnittGerade As ClsCommandWrapper = cWriteOPR.Schreibe_SchnittGerade(cmd, String.Format("{0}_{1}_01", sLineLabel, curOPR.Name), sLine1, sLine2)

            Dim ClsLine2 As ClsCommandWrapper
            ClsLine2 = cWriteOPR.Schreibe_EbeneImSchwerpunkt(cmd, String.Format("{0}_{1}_01", sPlaneLabel1, curOPR.Name), curCmd_SchnittGerade.ID)
            ' The second plane gets suffix _02 so that its name differs from the first plane,
            ' which uses the same prefix and operation name with _01.
            Dim curClsLine2 As ClsCommandWrapper = cWriteOPR.Schreibe_EbeneParallelZu(cmd, String.Format("{0}_{1}_02", sPlaneLabel1, curOPR.Name), ClsLine2.ID, sPlaneID2)


            Dim curCmd As ClsCommandWrapper = cWriteOPR.Schreibe_SchnittPunkt(cmd, curOPR.Name, curClsLine2.ID, curCmd_SchnittGerade.ID)

            ' Dimensions are written only when the point was created, dimension creation is
            ' enabled and the feature has a TG. The cursor is moved to the value position only
            ' when CSV groups are not being written.
            If curCmd IsNot Nothing Then

                If curCSVFeature.CSVSettings.CreateDimensions = True Then

                    If curCSVFeature.TG Is Nothing = False Then

                        If curCSVFeature.CSVSettings.IsWriteCSVGroup = False Then
                            cmd = PositionCursor.BasedOnSettings(cmds, curCSVFeature.CSVSettings, PositionCursor.ENUM_FOR.VALUE)
                        End If

                        ' Each writer returns the command it wrote, and cmd is reassigned each
                        ' time, so tracefield, comment and dimension follow one another. Because
                        ' cmd is ByRef, the caller ends at the dimension.
                        cmd = cWriteCSVFeature.Schreibe_Tracefield(cmd)
                        cmd = cWriteCSVFeature.Schreibe_DimensionComment(cmd)
                        cmd = cWriteCSVFeature.Schreibe_Dimension(cmd)

                    End If

                End If

            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, sFncName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' Chooses a construction by the number of features in execution order. Four features give a
    ''' pitch-4 plane and the fourth feature. Three give a pitch-3 midpoint and the third feature.
    ''' Two give the first and second features. Other counts throw and show a warning. Those two
    ''' references then feed one generic feature and, if enabled, its dimension.
    ''' </summary>
    Sub Schreibe_PitchPunkt(ByRef cmd As Command, curOPR As CSV_OPR)

        Try

            Dim curCSVFeature As ClsCSVFeature = curOPR.CSVFeature
            Dim cmds As Commands = cmd.Parent

            If curCSVFeature Is Nothing Then Throw New Exception("Can't find CSV feature: '" & curOPR.Name & "'")

            Dim sPlaneID1 As String = String.Empty
            Dim sPlaneLabel2 As String = String.Empty
            Dim sPlaneLabel1 As String = String.Empty

            Dim cWriteOPR As NS_WritePCDCommandsFromOPR.ClsWritePCDCommandsFromOPR = Nothing

            Dim curFirma As ENUM_COMPANIES = curOPR.CSVFeature.Parent.CSVSettings.Firma


            ' The SYM and PAR paths of the two-feature case write everything themselves and exit.
            ' All other cases fall through to the common generic feature below.
            Select Case curOPR.FeatureInExecutionOrder.Count

                Case 4

                    ' Pitch 4
                    cmds.Item(sPlaneLabel2)

                    cWriteOPR = New NS_WritePCDCommandsFromOPR.ClsWritePCDCommandsFromOPR(curOPR, m_AsyncWorker)
                    ' In the four-feature case, the first reference is the ID of the newly written
                    ' pitch-4 plane, and the second is the fourth feature's program ID.
                    sPlaneLabel2 = cWriteOPR.Schreibe_Pitch4ConstPlaneFeature(cmd).ID
                    sPlaneID1 = curOPR.FeatureInExecutionOrder(3).IDInAttachPP


                Case 3

                    ' Pitch 3

                    sPlaneID1 = curOPR.FeatureInExecutionOrder(2).IDInAttachPP

                    cmds.Item(sPlaneLabel2)

                    cWriteOPR = New NS_WritePCDCommandsFromOPR.ClsWritePCDCommandsFromOPR(curOPR, m_AsyncWorker)
                    ' In the three-feature case, the first reference is the ID of the newly
                    ' written pitch-3 midpoint, and the second is the third feature's program ID.
                    sPlaneLabel2 = cWriteOPR.Schreibe_Pitch3MidPointFeature(cmd).ID


                Case 2

                    ' Pitch
                    cWriteOPR = New NS_WritePCDCommandsFromOPR.ClsWritePCDCommandsFromOPR(curOPR, m_AsyncWorker)

                    Dim cWriteCSVFeature As New NS_WritePCDCommandsFromCSVFeature.ClsWritePCDCommandsFromCSVFeature(curOPR.CSVFeature, m_AsyncWorker)

                    sPlaneID1 = curOPR.FeatureInExecutionOrder(1).IDInAttachPP

                    sPlaneLabel2 = curOPR.FeatureInExecutionOrder(0).IDInAttachPP

                    ' A symmetry operation is recognised either by "SYM" in its name or by its
                    ' type. It writes a midpoint of the two features instead of the generic
                    ' feature.
                    If curOPR.Name.Contains("SYM") OrElse String.Equals(curOPR.OperationType, "SYM") Then
                        cWriteOPR.Schreibe_FeatureLabel(cmd)
                        cWriteOPR.Schreibe_Comment(cmd)

                        Dim curCmd As Command = cWriteOPR.Schreibe_MidPointFeature(cmd)
                        If curCmd IsNot Nothing Then
                            If curCSVFeature.CSVSettings.CreateDimensions = True Then
                                If curCSVFeature.TG Is Nothing = False Then
                                    If curCSVFeature.CSVSettings.IsWriteCSVGroup = False Then
                                        cmd = PositionCursor.BasedOnSettings(cmds, curCSVFeature.CSVSettings, PositionCursor.ENUM_FOR.VALUE)
                                    End If

                                    cmd = cWriteCSVFeature.Schreibe_Tracefield(cmd)
                                    cmd = cWriteCSVFeature.Schreibe_DimensionComment(cmd)
                                    cmd = cWriteCSVFeature.Schreibe_Dimension(cmd)
                                End If
                            End If

                        End If

                        Exit Sub


                    ElseIf curOPR.Name.Contains("PAR") AndAlso VerifyIf.IsSupportedPARCase(curCSVFeature.DirectionOfCheck) Then
                        cWriteOPR = New NS_WritePCDCommandsFromOPR.ClsWritePCDCommandsFromOPR(curOPR, m_AsyncWorker)
                        cWriteOPR.Schreibe_RTDimensionsForPAR(cmd)
                        cWriteOPR.Schreibe_Comment(cmd)
                        cWriteOPR.Schreibe_GenericFeatureFromRTDimensionsForPAR(cmd)
                        cWriteOPR.Schreibe_Tracefield(cmd)
                        cWriteOPR.Schreibe_Dimension(cmd)
                        Exit Sub
                    End If

                Case Else

                    Throw New Exception("Not yet supported :  " & curOPR.FeatureInExecutionOrder.Count)

            End Select


            ' IXVIVAN writes a two-point-vector generic feature, other companies the PIT variant, both
            ' from sPlaneLabel2 and sPlaneID1.
            Select Case curCSVFeature.CSVSettings.Firma

                ' Only the exact IXVIVAN value takes the two-point-vector path. IXVIVAN_IPP falls
                ' to Case Else and gets the PIT variant.
                Case Common.CommonEnumerations.ENUM_COMPANIES.IXVIVAN

                    cWriteOPR.Schreibe_Comment(cmd)
                    ' 2PntVec
                    cWriteOPR.Schreibe_GenericFeatureForVA(cmd, sPlaneLabel2, sPlaneID1, 1)

                Case Else

                    cWriteOPR.Schreibe_Comment(cmd)
                    cWriteOPR.Schreibe_GenericFeatureForPIT(cmd, sPlaneLabel2, sPlaneID1, 1)

            End Select


            ' Unlike the SYM path, this always moves the cursor to the value position when
            ' dimensions are enabled, whatever the CSV-group setting, and does not check TG.
            If curCSVFeature.CSVSettings.CreateDimensions = True Then
                cmd = PositionCursor.BasedOnSettings(cmds, curCSVFeature.CSVSettings, PositionCursor.ENUM_FOR.VALUE)
                cWriteOPR.Schreibe_Tracefield(cmd)
                cWriteOPR.Schreibe_Dimension(cmd)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Schreibe_PitchPunkt", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the operation as a labelled feature set and, when dimensions are enabled, profile
    ''' dimensions for it. Label and set go at the label position chosen from the settings; the
    ''' dimensions go at the separate value position.
    ''' </summary>
    Sub Schreibe_FRMFeatureForIXVIVAN(ByRef cmd As Command, curOPR As CSV_OPR)

        Try

            Dim curCSVFeature As ClsCSVFeature = curOPR.CSVFeature
            Dim cmds As Commands = cmd.Parent

            If curCSVFeature Is Nothing Then Throw New Exception("Can't find CSV feature: '" & curOPR.Name & "'")

            Dim cWriteOPR As NS_WritePCDCommandsFromOPR.ClsWritePCDCommandsFromOPR = Nothing

            cWriteOPR = New NS_WritePCDCommandsFromOPR.ClsWritePCDCommandsFromOPR(curOPR, m_AsyncWorker)


            ' The cursor is moved by the settings, not taken from the caller's command. Because
            ' cmd is ByRef, the caller continues from these positions afterwards.
            cmd = PositionCursor.BasedOnSettings(cmds, curCSVFeature.CSVSettings, PositionCursor.ENUM_FOR.LABEL)

            cWriteOPR.Schreibe_FeatureLabel(cmd)
            cWriteOPR.Schreibe_FeatureSet(cmd)

            ' Anchors insertion after the feature set before the value position is chosen for the
            ' dimensions.
            cmds.InsertionPointAfter(cmd)

            If curCSVFeature.CSVSettings.CreateDimensions = True Then
                cmd = PositionCursor.BasedOnSettings(cmds, curCSVFeature.CSVSettings, PositionCursor.ENUM_FOR.VALUE)

                cWriteOPR.Schreibe_ProfileDimensionsFürFRM(cmd)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Schreibe_FRMFeatureForIXVIVAN", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' Writes X, Y, Z and 3D distance dimensions between the two circles in execution order. If the
    ''' operation asks for it, it also writes a DA distance from a plane cast from the first circle
    ''' to the second. Any other feature count returns without writing anything.
    ''' </summary>
    Sub Schreibe_DistanceDimensionIXVIVAN(ByRef cmd As Command, curOPR As CSV_OPR)

        Try

            Dim curCSVFeature As ClsCSVFeature = curOPR.CSVFeature
            Dim cmds As Commands = cmd.Parent

            If curCSVFeature Is Nothing Then Throw New Exception("Can't find CSV feature: '" & curOPR.Name & "'")

            ' Abstand zwischen den Kreisen zurückgeben
            ' Nur für 1 zu 1
            '----------------------------------------
            If curOPR.FeatureInExecutionOrder.Count <> 2 Then Exit Sub

            Dim cWriteOPR As New NS_WritePCDCommandsFromOPR.ClsWritePCDCommandsFromOPR(curOPR, m_AsyncWorker)

            cmd = PositionCursor.BasedOnSettings(cmds, curCSVFeature.CSVSettings, PositionCursor.ENUM_FOR.VALUE)

            cWriteOPR.Schreibe_FeatureLabel(cmd)
            cWriteOPR.Schreibe_Comment(cmd)

            Dim c1 As String = curOPR.FeatureInExecutionOrder(0).IDInAttachPP
            Dim c2 As String = curOPR.FeatureInExecutionOrder(1).IDInAttachPP

            ' Each call skips its dimension when no tolerance is found for its prefix and company,
            ' so this block can write anywhere from none to all four. Through the ByRef cmd, each
            ' written dimension becomes the anchor for the next.
            Schreibe_AbstandIXVIVAN(cmd, "X_", c1, c2, curCSVFeature, "2D", "XAXIS")
            Schreibe_AbstandIXVIVAN(cmd, "Y_", c1, c2, curCSVFeature, "2D", "YAXIS")
            Schreibe_AbstandIXVIVAN(cmd, "Z_", c1, c2, curCSVFeature, "2D", "ZAXIS")
            Schreibe_AbstandIXVIVAN(cmd, "3D_", c1, c2, curCSVFeature, "3D")

            If curOPR.IsAbstandDeltaA Then

                ' The cast plane is written from the first feature with that feature's arm
                ' assignment. It is renamed CP_ followed by the first circle's ID, and that name
                ' is the first reference of the DA dimension.
                cmd = Schreibe_DMISLikeToPP.Schreibe_CONST_CAST_PLANE(cmd, curOPR.FeatureInExecutionOrder(0), curOPR.FeatureInExecutionOrder(0).ArmAssignment)
                cmd.ID = "CP_" & c1

                Schreibe_AbstandIXVIVAN(cmd, "DA_", cmd.ID, c2, curCSVFeature, "3D")
            End If


            ' Leaves the insertion point after the last command written, the last dimension or the
            ' cast plane, so that the caller's group close follows.
            cmds.InsertionPointAfter(cmd)


        Catch ex As Exception
            MessageBox.Show(ex.Message, "ClsWriteFeaturesToPP - Schreibe_DistanceDimensionIXVIVAN()", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' Writes one 2D or 3D distance dimension between two referenced features and returns its ID.
    ''' It returns an empty string when no tolerance exists or when an error is shown. The label is
    ''' the prefix plus the feature name, e.g. "X_" and "F1" give "X_F1", and IXVIVAN_IPP adds its
    ''' indicator in front. cmd is replaced by the new dimension.
    ''' </summary>
    Function Schreibe_AbstandIXVIVAN(ByRef cmd As Command, _
                                  sAxisPrefix As String, _
                                  sRefFeat1 As String, _
                                  sRefFeat2 As String, _
                                  curCSVFeature As ClsCSVFeature, _
                                  sType2D3D As String, _
                                  Optional sAxis As String = "NONE") As String

        Dim retCMDLabel As String = String.Empty
        Try

            ' The defaults take effect only when just one bound is found. Example: only a lower
            ' bound "-1,2" gives LOW "-1.2" and UPP "5.0".
            Dim LOW As String = "-5.0"
            Dim UPP As String = "5.0"

            Dim sFeatureLabel As String = sAxisPrefix & curCSVFeature.CSVFeatureName
            Dim sLowerTolerance As String = String.Empty
            Dim sUpperTolerance As String = String.Empty

            Dim curFirma As ENUM_COMPANIES = curCSVFeature.CSVSettings.Firma

            Select Case curFirma

                Case Common.CommonEnumerations.ENUM_COMPANIES.IXVIVAN_IPP
                    ' IXVIVAN_IPP labels carry the shared indicator in front of the prefix.
                    sFeatureLabel = Common.ProcessThePPCommands.SharedPattern.SharedStrings.IXVIVANIppFeatureLabelIndicator & sAxisPrefix & curCSVFeature.CSVFeatureName
            End Select

            ' Tolerance sources by prefix. For IXVIVAN they come from TolItems of type "10" (X), "11"
            ' (Y), "12" (Z) and "4" (3D). For IXVIVAN_IPP, the same company, a feature read from the
            ' IPP CSV takes them from import keys TolCharacteristic2 (X), 3 (Y), 4 (Z), 1 (3D) and 5
            ' (DA). Other companies get none.
            Select Case sAxisPrefix

                Case "X_"

                    Select Case curFirma


                        Case Common.CommonEnumerations.ENUM_COMPANIES.IXVIVAN
                            ' Features of this import type take the bounds from the import
                            ' dictionary. The others fall back to the TG tolerance items, and a
                            ' missing TG, item list or matching item leaves both bounds empty.
                            If curCSVFeature.ImportType = ENUM_IMPORT_FROM.BMWIPP Then
                                sLowerTolerance = curCSVFeature.ImportDictionary("TolCharacteristic2.LowerToleranceValue")
                                sUpperTolerance = curCSVFeature.ImportDictionary("TolCharacteristic2.UpperToleranceValue")
                                Exit Select
                            End If
                            If curCSVFeature.TG Is Nothing Then Exit Select
                            If curCSVFeature.TG.TolItems Is Nothing Then Exit Select

                            Dim curTol As CSV_TOL = curCSVFeature.TG.TolItems.FindByType("10")
                            If curTol Is Nothing Then Exit Select

                            sLowerTolerance = curTol.Lower
                            sUpperTolerance = curTol.Upper

                    End Select

                Case "Y_"

                    Select Case curFirma

                        Case Common.CommonEnumerations.ENUM_COMPANIES.IXVIVAN
                            If curCSVFeature.ImportType = ENUM_IMPORT_FROM.BMWIPP Then
                                sLowerTolerance = curCSVFeature.ImportDictionary("TolCharacteristic3.LowerToleranceValue")
                                sUpperTolerance = curCSVFeature.ImportDictionary("TolCharacteristic3.UpperToleranceValue")
                                Exit Select
                            End If
                            If curCSVFeature.TG Is Nothing Then Exit Select
                            If curCSVFeature.TG.TolItems Is Nothing Then Exit Select

                            Dim curTolItem As CSV_TOL = curCSVFeature.TG.TolItems.FindByType("11")
                            If curTolItem Is Nothing Then Exit Select
                            sLowerTolerance = curTolItem.Lower
                            sUpperTolerance = curTolItem.Upper

                    End Select


                Case "Z_"

                    Select Case curFirma


                        Case Common.CommonEnumerations.ENUM_COMPANIES.IXVIVAN
                            If curCSVFeature.ImportType = ENUM_IMPORT_FROM.BMWIPP Then
                                sLowerTolerance = curCSVFeature.ImportDictionary("TolCharacteristic4.LowerToleranceValue")
                                sUpperTolerance = curCSVFeature.ImportDictionary("TolCharacteristic4.UpperToleranceValue")
                                Exit Select
                            End If
                            If curCSVFeature.TG Is Nothing Then Exit Select
                            If curCSVFeature.TG.TolItems Is Nothing Then Exit Select

                            Dim curTol As CSV_TOL = curCSVFeature.TG.TolItems.FindByType("12")
                            If curTol Is Nothing Then Exit Select

                            sLowerTolerance = curTol.Lower
                            sUpperTolerance = curTol.Upper

                    End Select

                Case "3D_"

                    Select Case curFirma

                        Case Common.CommonEnumerations.ENUM_COMPANIES.IXVIVAN
                            If curCSVFeature.ImportType = ENUM_IMPORT_FROM.BMWIPP Then
                                sLowerTolerance = curCSVFeature.ImportDictionary("TolCharacteristic1.LowerToleranceValue")
                                sUpperTolerance = curCSVFeature.ImportDictionary("TolCharacteristic1.UpperToleranceValue")
                                Exit Select
                            End If
                            If curCSVFeature.TG Is Nothing Then Exit Select
                            If curCSVFeature.TG.TolItems Is Nothing Then Exit Select

                            Dim curTol As CSV_TOL = curCSVFeature.TG.TolItems.FindByType("4")
                            If curTol Is Nothing Then Exit Select

                            sLowerTolerance = curTol.Lower
                            sUpperTolerance = curTol.Upper

                    End Select

                Case "DA_"

                    Select Case curFirma

                        ' Only IXVIVAN_IPP has a DA_ tolerance source. For any other company the
                        ' DA_ dimension is skipped.
                        Case Common.CommonEnumerations.ENUM_COMPANIES.IXVIVAN_IPP

                            sLowerTolerance = curCSVFeature.ImportDictionary("TolCharacteristic5.LowerToleranceValue")
                            sUpperTolerance = curCSVFeature.ImportDictionary("TolCharacteristic5.UpperToleranceValue")

                    End Select

            End Select

            Dim bContinue As Boolean = False

            If String.IsNullOrEmpty(sLowerTolerance) = False Then
                ' Commas are replaced with periods before the value is written, e.g. "0,5" becomes
                ' "0.5".
                LOW = sLowerTolerance.Replace(Chr(44), Chr(46))
                bContinue = True
            End If

            If String.IsNullOrEmpty(sUpperTolerance) = False Then
                UPP = sUpperTolerance.Replace(Chr(44), Chr(46))
                bContinue = True
            End If

            ' With no tolerance for this prefix and company, nothing is written and an empty label
            ' is returned.
            If bContinue = False Then
                Return String.Empty
            End If


            ' X_ sets a Z-axis workplane, Y_ an X-axis one and Z_ a Y-axis one, each with the
            ' feature's arm assignment. 3D_ and DA_ change no workplane.
            Select Case sAxisPrefix

                Case "X_", "XY_"
                    Schreibe_DMISLikeToPP.Schreibe_ActiveWorkplane(cmd, ENUM_AXIS_TYPE.AXIS_TYPE_Z_AXIS, curCSVFeature.ArmAssignment)

                Case "Y_", "YZ_"
                    Schreibe_DMISLikeToPP.Schreibe_ActiveWorkplane(cmd, ENUM_AXIS_TYPE.AXIS_TYPE_X_AXIS, curCSVFeature.ArmAssignment)

                Case "Z_", "ZX_"
                    Schreibe_DMISLikeToPP.Schreibe_ActiveWorkplane(cmd, ENUM_AXIS_TYPE.AXIS_TYPE_Y_AXIS, curCSVFeature.ArmAssignment)

            End Select

            Dim cmds As Commands = cmd.Parent

            Select Case sType2D3D

                Case "2D"
                    ' The dimension is added at the current insertion point, and cmd now refers to
                    ' it. The arm assignment of the feature is then applied to it.
                    cmd = cmds.Add(OBTYPE.DIMENSION_2D_DISTANCE, True)
                    Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)

                Case "3D"
                    cmd = cmds.Add(OBTYPE.DIMENSION_3D_DISTANCE, True)
                    Schreibe_DMISLikeToPP.Sub_AssignArm(cmd, curCSVFeature.ArmAssignment, False)


                Case Else
                    ' An unknown type is caught below, shown as a warning, and gives an empty
                    ' return value.
                    Throw New Exception("Unknown sType2D3D: " & sType2D3D)

            End Select

            cmd.Marked = True

            Dim CMD_XY As PCDLRN.DimensionCmd = cmd.DimensionCommand

            ' With the default "NONE", or for 3D calls that pass no axis, the axis type is set to
            ' none. A value outside the four cases leaves the axis unchanged.
            Select Case sAxis

                Case "XAXIS"
                    CMD_XY.AXIS = PCDLRN.ENUM_DIM_AXISTYPE.DIMENSION_AXIS_TYPE_XAXIS

                Case "YAXIS"
                    CMD_XY.AXIS = PCDLRN.ENUM_DIM_AXISTYPE.DIMENSION_AXIS_TYPE_YAXIS

                Case "ZAXIS"
                    CMD_XY.AXIS = PCDLRN.ENUM_DIM_AXISTYPE.DIMENSION_AXIS_TYPE_ZAXIS

                Case "NONE"
                    CMD_XY.AXIS = PCDLRN.ENUM_DIM_AXISTYPE.DIMENSION_AXIS_TYPE_NONE

            End Select

            cmds.Item(sFeatureLabel)

            ' The label from above becomes the dimension's ID. Its two references are set by
            ' expression in order: the first referenced feature, then the second.
            cmd.PutText(sFeatureLabel, ENUM_FIELD_TYPES.ID, 0)

            cmd.SetExpression(sRefFeat1, ENUM_FIELD_TYPES.REF_ID, 1)
            cmd.SetExpression(sRefFeat2, ENUM_FIELD_TYPES.REF_ID, 2)


            cmd.SetToggleString(2, ENUM_FIELD_TYPES.FIELD_TYPE_FIRST_FEATURE_COUNTERPART, 0)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.FIELD_TYPE_SECOND_FEATURE_COUNTERPART, 0)
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.FIELD_TYPE_FIRST_HIT_OPPOSITION, 0)

            cmd.SetToggleString(1, ENUM_FIELD_TYPES.FIELD_TYPE_DIMTYPE_PARENT, 0)
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.FIELD_TYPE_2D3D_PARENT, 0)
            cmd.SetToggleString(4, ENUM_FIELD_TYPES.FIELD_TYPE_DIM_PARENT, 0)


            ' Nominal begin and both tolerances are written as text, with the tolerances in their
            ' converted form.
            cmd.PutText("M", ENUM_FIELD_TYPES.FIELD_TYPE_NOMINAL_BEGIN, 0)

            cmd.PutText(UPP, ENUM_FIELD_TYPES.FIELD_TYPE_UPPER_TOL, 0)
            cmd.PutText(LOW, ENUM_FIELD_TYPES.FIELD_TYPE_LOWER_TOL, 0)

            ' The ID is read back from the command, so the return value is what the command
            ' finally holds.
            retCMDLabel = cmd.ID

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ClsWriteFeaturesToPP - Schreibe_AbstandIXVIVAN", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        Return retCMDLabel

    End Function

    ''' <summary>
    ''' Returns True as soon as one member feature is still marked for writing. An edge operation
    ''' checks the features of its pairs, skipping the corner-plane role. Other types look up each
    ''' feature name in the shared m_AllCSVFeatures list. Unknown names are skipped, and an empty
    ''' list gives False.
    ''' </summary>
    Function HasOPRMarkedFeaturesToWrite(ByRef curOpr As CSV_OPR) As Boolean
        Dim bRetVal As Boolean = False

        Try

            Select Case curOpr.OperationType

                Case "TELRILIN_EDGE"
                    For Each curPair In curOpr.Pairs

                        Select Case curPair.RoleName

                            Case "TELRILIN_CORNER_PLN"
                                ' do nothing

                            Case Else

                                ' Reads the pair's CSV feature directly; a pair without one throws
                                ' and, after the warning, False is returned.
                                If curPair.CSVFeature.IsMarkedForWriteIt = True Then
                                    bRetVal = True
                                    Exit For
                                End If

                        End Select

                    Next curPair

                Case Else

                    For Each sFeature In curOpr.Features
                        ' The lookup uses the shared m_AllCSVFeatures field, not this instance's
                        ' allCSVFeatures, so it works even before any Schreibe_OPR call.
                        Dim curCSVFeature As ClsCSVFeature = m_AllCSVFeatures.FindCSVFeatureByName(sFeature)

                        If curCSVFeature Is Nothing = False Then

                            If curCSVFeature.IsMarkedForWriteIt = True Then
                                bRetVal = True
                                Exit For
                            End If

                        End If

                    Next sFeature

            End Select


        Catch ex As Exception
            ' The operation name is appended to the message so the warning shows which operation
            ' failed. The method then returns False.
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & curOpr.Name, "ClsWriteFeaturesToPP - HasOPRMarkedFeaturesToWrite()", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        Return bRetVal
    End Function

#End Region

End Class

End Namespace
