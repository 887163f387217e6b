Imports Common.Math.WAI.Structures
Imports Common.BasisKlassen
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Windows.Forms
Imports Common.PCDWrapper
Imports System.Reflection
Imports Common.ProcessINSFile.ProcessINSFile
Imports Common.WriteToPCD.WriteFeaturesToPP

Namespace WriteFeaturesToPP

    ''' <summary>
    ''' Verantwortlich für das Schreiben der Ebenen, Punkte, etc. in das Messprogramm
    ''' </summary>
    Partial Public Class ClsWriteFeaturesToPP

        ''' <summary>
        ''' Inserts an alignment that is saved as WKS.aln, unless it already follows the given alignment
        ''' </summary>
        ''' <param name="sAlgnID">ID of the alignment to save</param>
        Public Shared Function Schreibe_WKS_SaveAlignment(ByRef cmd As PCDLRN.Command, ByVal sAlgnID As String) As PCDLRN.Command
            ' Caption for the message box in the Catch block, built from the module and method
            ' names so it stays correct after a rename.
            Dim ErrorText As String = $"{NameOf(WriteFeaturesToPP)} - {NameOf(Schreibe_WKS_SaveAlignment)}"
            ' Stays Nothing unless a new alignment is added below, so the caller gets Nothing when
            ' the ID is not found, when a matching save already follows, or when an exception
            ' occurs.
            Dim savedAlignCmd As PCDLRN.Command = Nothing
            Try
                ' The thrown exception is caught below, shown in a message box, and the method
                ' returns Nothing.
                If cmd Is Nothing Then
                    Throw New Exception("cmd Is Nothing")
                End If
                ' Every lookup and insertion works on the command list that owns cmd, so cmd must
                ' already belong to a program.
                Dim cMds As PCDLRN.Commands = cmd.Parent

                Dim curUIDCmd As ClsUID = Nothing

                ' The alignment is looked up by its ID. When the lookup yields Nothing, nothing is
                ' inserted.
                Dim curPcdCmd As PCDLRN.Command = cMds.Item(sAlgnID)
                If curPcdCmd IsNot Nothing Then

                    ' The alignment itself is kept as the fallback anchor for the insertion.
                    Dim curUid As New ClsUID(curPcdCmd)
                    ' Walks at most ten commands past the alignment and moves the insertion point
                    ' behind each one visited. The first DECVR_TYPE command found becomes the
                    ' anchor and ends the walk.
                    For index = 1 To 10
                        curPcdCmd.Next()
                        cMds.InsertionPointAfter(curPcdCmd)
                        If curPcdCmd.Type = PCDLRN.OBTYPE.DECVR_TYPE Then
                            curUIDCmd = New ClsUID(curPcdCmd)
                            Exit For
                        End If
                    Next
                    ' Without a declaration in the ten commands, the saved alignment belongs
                    ' directly behind the alignment itself.
                    If curUIDCmd Is Nothing Then
                        curUIDCmd = curUid
                        ' The loop has advanced curPcdCmd, so it is fetched again to restart the
                        ' check directly behind the alignment.
                        curPcdCmd = cMds.Item(sAlgnID)
                    End If

                    Dim bSaveWKSFound As Boolean = False
                    ' Steps one command past the anchor, which is either the declaration or the
                    ' alignment. Only that single command is checked for an existing save.
                    curPcdCmd.Next()

                    ' A save counts as present only if that command is an alignment whose ID is
                    ' "WKS" and whose save name is "WKS.ALN". Both texts are upper-cased first, so
                    ' "wks" with "Wks.aln" also matches. Any other command type or value leads to
                    ' an insertion.
                    If curPcdCmd.Type = PCDLRN.OBTYPE.ALIGNMENT_TYPE Then
                        Dim progAlgn = curPcdCmd.AlignmentCommand
                        Dim sWks As String = curPcdCmd.GetText(PCDLRN.ENUM_FIELD_TYPES.PCDFLD_ID, 0).ToUpper
                        Dim sSaveWKS As String = curPcdCmd.GetText(PCDLRN.ENUM_FIELD_TYPES.PCDFLD_ALIGNMENT_SAVE_ALIGNMENT_NAME, 0).ToUpper
                        If String.Equals(sWks, "WKS") Then
                            If String.Equals(sSaveWKS, "WKS.ALN") Then
                                bSaveWKSFound = True
                            End If
                        End If
                    End If

                    If bSaveWKSFound = False Then
                        ' Puts the cursor behind the anchor, so the new alignment lands after the
                        ' declaration, or after the alignment when no declaration was found.
                        Call curUIDCmd.FindCommandAndPositionCursorBehindIt()
                        ' cmd is ByRef, so the caller's command is replaced by the newly added
                        ' alignment.
                        cmd = cMds.Add(PCDLRN.OBTYPE.ALIGNMENT_TYPE, True)
                        cmd.Marked = True
                        ' The new command takes the ID passed in as sAlgnID. The save name is
                        ' written as "WKS.aln", which the upper-case comparison above treats as
                        ' equal to "WKS.ALN".
                        cmd.PutText(sAlgnID, PCDLRN.ENUM_FIELD_TYPES.PCDFLD_ID, 0)
                        cmd.PutText("WKS.aln", PCDLRN.ENUM_FIELD_TYPES.PCDFLD_ALIGNMENT_SAVE_ALIGNMENT_NAME, 0)

                        cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.PCDFLD_ALIGNMENT_SAVE_ALIGNMENT_FLAG, 0)
                        cmd.ReDraw()

                        savedAlignCmd = cmd
                        ' Moves the insertion point behind the new alignment, so the next command
                        ' a caller adds follows it.
                        cMds.InsertionPointAfter(cmd)
                    End If
                End If

            Catch ex As Exception
                ' Errors are shown and not rethrown. savedAlignCmd keeps whatever it held when the
                ' error occurred.
                MessageBox.Show(ex.Message, ErrorText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return savedAlignCmd
        End Function

        ''' <summary>
        ''' All the results from an import "CSV-Features to Commands" were stored in ListOfFeaturesPresenter 
        ''' <br>All Features from ListOfFeature(s) marked with "WriteIt" = True will be converted to commands and inserted in the Messprogram</br>
        ''' </summary>
        Public Sub Schreibe_CSVFeaturesInsMessprogramm(ListOfFeaturesPresenter As List(Of CSVConverter.Viewmodel.Base.ViewModelBase_Feature),
                                                       ByRef CSVFeaturesToWrite As ClsCSVFeatures,
                                                       ByRef curCmd As PCDLRN.Command,
                                                       ByRef bElementeGruppieren As Boolean,
                                                       ByVal InsertAtSelectedPosition As Boolean,
                                                       ByVal AddFeaturesInMarkedIndexOrder As Boolean,
                                                       ByRef RecentAddedCommandsList As ObservableCollection(Of ClsCommandWrapper),
                                                       e As System.ComponentModel.DoWorkEventArgs)

            ' Caption used by the message box in the outer Catch.
            Dim ErrorText As String = $"{ConstClassName} - {NameOf(Schreibe_CSVFeaturesInsMessprogramm)}"
            Try

                ' A fresh list is created on every call and handed back through the ByRef
                ' parameter. Each feature below receives this same instance, so all writers append
                ' to one shared list.
                RecentAddedCommandsList = New ObservableCollection(Of ClsCommandWrapper)
                ' cmd is a class member that later writers and the corner-point method also use.
                ' curCmd is taken only when cmd is still Nothing, so a cursor left over from an
                ' earlier call takes precedence.
                If cmd Is Nothing Then cmd = curCmd
                ' Stores the grouping choice in the user setting bGruppieren.
                My.Settings.bGruppieren = bElementeGruppieren

                'Wird in Public Module GlobalDeclarations instanziert
                m_CSVFeaturesToWrite = CSVFeaturesToWrite
                ' Both members point to the same object. The shared function
                ' HasOPRMarkedFeaturesToWrite resolves feature names through m_AllCSVFeatures, so
                ' it depends on this assignment having run.
                m_AllCSVFeatures = CSVFeaturesToWrite

                ' The arm is derived from the program only when the import did not assign it. A
                ' CurrentArm value other than 1 or 2 leaves m_ArmAssignment as it was.
                If Not m_AllCSVFeatures.CSVSettings.IsAssignArmEnvironmentDuringImport Then

                    Select Case m_Pp.CurrentArm
                        Case 1 'Both arms
                            m_ArmAssignment = ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.MainArm
                        Case 2 'Second arm
                            m_ArmAssignment = ProcessINSFile.ProcessINSFile.ENUM_ARMASSIGNMENT.AdditionalArm
                    End Select
                End If

                cmd.SolveExpression("GetSetting(""RMeasMode"")")


                ' Collects every feature or operation flagged as unsupported, in execution order,
                ' on the shared feature object.
                m_CSVFeaturesToWrite.allNotYetSupportedFeaturesAndOperations = (From x In CSVFeaturesToWrite.AllCSVFeaturesAndOperationsInExecutionOrder Where x.IsFeatureSupported = False).ToList

                'Note: This private part FeaturesList only contains features which are not yet be pressent in the program because CSVImportForm run the method  
                Dim FeaturesList As List(Of ICSVFeature) = (From x In CSVFeaturesToWrite.AllCSVFeaturesAndOperationsInExecutionOrder Where x.IsMarkedForWriteIt = True AndAlso x.IsAlreadyPresentInPP = False AndAlso x.IsVectorPointAlreadyPresentInPP = False).ToList

                ' make WKS.ALN present first
                Call Schreibe_DMISLikeToPP.SchreibeAusrichtung.WKSIfNotYetPresent(cmd, "WKS", CSVFeaturesToWrite.CSVSettings.Firma)

                ' The IXVIVAN Ipp export reads the plan's file embedded in comments and the header behind it;
                ' each writer checks the company and the features itself, and a write holds no inspection files.
                Call Schreibe_DMISLikeToPP.Schreibe_IXVIVANIppImportComments(cmds, CSVFeaturesToWrite, m_ArmAssignment, i_AsyncWorker, Nothing)
                ' Receives the first feature in execution order, or Nothing when no feature is
                ' left to write.
                Call Schreibe_DMISLikeToPP.Schreibe_IXVIVANIppHeaderAssignments(cmd, FeaturesList.FirstOrDefault, Nothing)

                ' Reorders the list by the index each feature received when it was marked. OrderBy
                ' is stable, so equal indexes keep their execution order.
                If AddFeaturesInMarkedIndexOrder Then
                    FeaturesList = FeaturesList.OrderBy(Of Integer)(Function(x) x.IndexInMarkedItems).ToList
                End If

                ' The progress maximum is the number of filtered features: marked for writing, not
                ' present in the program, and not a vector point already present.
                Dim statusBarInfo As New ClsStatusBarInfo With {
                    .MessageFix = CSVFeaturesToWrite.Localize.Activity.Activity_WritingAutomationCommandsFor,
                    .PGBMaximum = FeaturesList.Count
                    }

                Dim writeCnt As Integer = 0
                For Each ViewModelBase_Feature In ListOfFeaturesPresenter
                    Dim curFeature As ICSVFeature = ViewModelBase_Feature.FeatureOrOperation
                    Dim bIsFeatureInPP As Boolean = False ' Wird auf True gesetzt, wenn ein Command des Features im Programm gefunden wurde

                    ' The presenter's position drives the 1-based progress value and is used again
                    ' after writing to fetch the same row. For the third row, ix is 2 and intI is
                    ' 3.
                    Dim ix As Integer = ListOfFeaturesPresenter.IndexOf(ViewModelBase_Feature)

                    curFeature.RecentAddedCommandsList = RecentAddedCommandsList
                    Dim intI As Integer = ix + 1

                    statusBarInfo.Value = intI
                    statusBarInfo.AnyKindOfObject = curFeature

                    ' Cancellation is checked before each feature. Features written before the
                    ' cancel stay in the program.
                    If i_AsyncWorker.CancellationPending = True Then
                        e.Cancel = True
                        Exit For
                    End If

                    ' With positioning by settings, the cursor is recomputed for every feature
                    ' instead of following the previously written command.
                    If InsertAtSelectedPosition Then
                        cmd = PositionCursor.BasedOnSettings(cmds, CSVFeaturesToWrite.CSVSettings, PositionCursor.ENUM_FOR.FEATURE)
                    End If

                    Dim CSVFeature As ClsCSVFeature = curFeature.GetCSVFeature
                    Dim ClsWriteMode As New ClsWriteMode(CSVFeature, cmd)
                    ' Cleared on every pass, so a failure flag left from an earlier run does not
                    ' survive a successful pass.
                    ViewModelBase_Feature.IsFeatureCouldNotBeWritten = False
                    ' A feature whose Normteil type is TELRILIN_PRF_INS cannot be written in
                    ' CSVType or FDATAOrRMESSFormat mode. It is flagged and skipped. In any other
                    ' write mode it continues to the writers below.
                    If CSVFeature.Normteil IsNot Nothing Then
                        Select Case CSVFeature.Normteil.Typ
                            Case ProcessINSFile.ProcessINSFile.NORMTEILTYP.TELRILIN_PRF_INS
                                Select Case ClsWriteMode.IsWrittenAS
                                    Case ClsWriteMode.ENUM_WRITTEN_AS.CSVType, ClsWriteMode.ENUM_WRITTEN_AS.FDATAOrRMESSFormat
                                        ' The reason text is filled in only when localization is
                                        ' available. The failure flag is set either way.
                                        If Localize IsNot Nothing Then

                                            ViewModelBase_Feature.ReasonWhyFeatureCouldNotBeWritten =
                                                $"{ClsWriteMode.IsWrittenAS} - {Localize.ToolTip.TheAssignedNormteilTypIsNotSupported} ({ProcessINSFile.ProcessINSFile.NORMTEILTYP.TELRILIN_PRF_INS})"
                                        End If
                                        ViewModelBase_Feature.IsFeatureCouldNotBeWritten = True
                                        ' Skips the rest of this feature, including the writeCnt
                                        ' increment.
                                        Continue For
                                End Select
                        End Select
                    End If

                    Dim Message As String = String.Empty
                    Dim order As CSV_OPR = Nothing
                    Dim curCSVFeature As ClsCSVFeature = Nothing

                    writeCnt += 1
                    ' Only marked features not chosen as an alignment or Einstellpunkt are
                    ' written. All other rows pass through unchanged.
                    If curFeature.IsMarkedForWriteIt AndAlso Not curFeature.IsSelectedAsAlignmentOrEinstellpunkt Then

                        ' An operation is handled by the CSV_OPR branch and a plain feature by the
                        ' ClsCSVFeature branch below. An object of neither type writes nothing.
                        order = TryCast(curFeature, CSV_OPR)
                        If order IsNot Nothing Then
                            ' A True result marks the feature as present. If the writer set a
                            ' cancel, the method returns at once, before this row's bookkeeping.
                            If SchreibeOprFeature.Schreibe_OPR(ViewModelBase_Feature, order, cmd, False, i_AsyncWorker, e, statusBarInfo) = True Then
                                bIsFeatureInPP = True
                            End If
                            If e.Cancel = True Then
                                Return
                            End If

                            If order.CSVFeature.Hitpattern IsNot Nothing Then
                                'Auch wenn das Hitpattern OK ist, ist immer noch der getestet,ob es eine Matrix Zum MP gibt
                                Dim lochMessung As ProcessINSFile.VWLochmessung.ClsVWLochMessung = order.CSVFeature.Hitpattern.VWLochMessung
                                If lochMessung IsNot Nothing Then
                                    If lochMessung.MP.HasErrorsDuringAccessCAD Then
                                        Dim Msg As String = String.Empty
                                        Dim caption As String = String.Empty
                                        Dim question As String = String.Empty
                                        ' Localization is read from the WPF application resources
                                        ' under "AppLocalize". When it is missing, the message,
                                        ' caption and question stay empty.
                                        Dim Localize As Common.Localization.CSVConverterView.ViewModel.Localize = TryCast(System.Windows.Application.Current.TryFindResource("AppLocalize"), Common.Localization.CSVConverterView.ViewModel.Localize)
                                        If Localize IsNot Nothing Then
                                            Msg = $"{Localize.Message.Error_FeatureCannotBeWritten}:{Environment.NewLine}{Environment.NewLine}{order.CSVFeature.CSVFeatureName}"
                                            caption = Localize.Message.Caption_ErrorDuringImport
                                            question = Localize.Message.Question_DoYouWantToContinue
                                        End If

                                        ' Asks whether to continue only while more features
                                        ' follow. With 5 features to write, row 3 gets Yes/No and
                                        ' row 5 only gets OK. Answering No leaves the method, and
                                        ' commands already written stay.
                                        If intI < FeaturesList.Count Then
                                            Msg &= $"{Environment.NewLine}{Environment.NewLine}{question}"
                                            If MessageBox.Show(Msg, caption, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.No Then
                                                Exit Sub
                                            End If
                                        Else
                                            MessageBox.Show(Msg, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        End If
                                    End If
                                End If
                            End If

                        End If

                        ' Only features marked supported are written. A False result skips this
                        ' row's bookkeeping through Continue For.
                        curCSVFeature = TryCast(curFeature, ClsCSVFeature)
                        If curCSVFeature IsNot Nothing Then
                            If curCSVFeature.IsFeatureSupported = True Then
                                If SchreibeCSVFeature.Schreibe_CSVFeature(ViewModelBase_Feature, curCSVFeature, cmd, False, i_AsyncWorker, e, statusBarInfo) = False Then
                                    Continue For
                                Else
                                    If e.Cancel = True Then
                                        Return
                                    End If
                                    bIsFeatureInPP = True
                                    Trace.WriteLine($"{ErrorText}  Feature {curCSVFeature.ID} was written")
                                End If
                            End If
                        End If
                        ' After a successful write, the presenter row is refreshed from the
                        ' program: present, not partial, program file, index and UID. The command
                        ' is looked up by the row's ID. If that ID is not found, only the two
                        ' flags change.
                        If bIsFeatureInPP Then
                            Dim curP As CSVConverter.Viewmodel.Base.ViewModelBase_Feature = ListOfFeaturesPresenter(ix)
                            curP.IsAlreadyPresentInPP = True
                            curP.IsAlreadyPresentPartially = False
                            Dim curPCon As PCDLRN.Command = cmds.Item(curP.ID)
                            If curPCon IsNot Nothing Then
                                ' Parent.Parent is the program that owns the command list, and its
                                ' FullName is that program's file path.
                                curP.FileInfoPP = New IO.FileInfo(curPCon.Parent.Parent.FullName)
                                ' A failing IndexOf is swallowed, so IndexInPP keeps its old value
                                ' and the UID below is still assigned.
                                Try
                                    curP.IndexInPP = cmds.IndexOf(curPCon)
                                Catch ex As Exception

                                End Try
                                ' The UID is built from the command and the command list, so the
                                ' row can find the command again later.
                                curP.UidPCDCmd = New ClsUID(curPCon, cmds)
                            End If
                        End If
                    End If

                Next
            Catch ex As Exception
                ' Any exception ends the whole loop after a message. Rows handled before it keep
                ' their commands and flags.
                MessageBox.Show(ex.Message, ErrorText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' Prüft, ob ein Feature des SETs zum Schreiben markiert ist; nicht unterstützte Features werden dabei abgewählt
        ''' </summary>
        Private Function HasSETMarkedFeaturesToWrite(ByRef curSet As CSV_SET) As Boolean
            ' Visits every feature without stopping early, so all unsupported ones are unmarked as
            ' a side effect. An empty set returns False. For [unsupported and marked, supported
            ' and unmarked], the first is unmarked and the result is False.
            Dim bReturn As Boolean = False
            Try
                For Each curfeature In curSet.Features
                    If Not curfeature.IsFeatureSupported Then
                        curfeature.IsMarkedForWriteIt = False
                    End If
                    If curfeature.IsMarkedForWriteIt Then
                        bReturn = True
                    End If
                Next
            Catch ex As Exception
                ' On an exception, the result found so far is returned.
                Call GenericExeptionMessage(ex, NameOf(HasSETMarkedFeaturesToWrite))
            End Try
            Return bReturn
        End Function


        ''' <summary>
        ''' Prüft, ob ein Feature der OPR zum Schreiben markiert ist (bIsMarkedForWriteIt)
        ''' </summary>
        Public Shared Function HasOPRMarkedFeaturesToWrite(ByRef curOpr As CSV_OPR) As Boolean ' aus VB
            Dim bReturn As Boolean = False
            Try
                ' OperationType is compared as an exact, case-sensitive string.
                Select Case curOpr.OperationType
                        ' Beim Anlegen der Profilreihe TELRILIN_EDGE kann keine Ebene oder Corner-Point angelegt werden (wird nicht unterstützt) nur Line2, Points, Circle
                    Case "TELRILIN_EDGE"

                        ' Für alle Features der OPR die NICHT die Rolle TELRILIN_CORNER_PLN haben 
                        For Each Pair As oPair In curOpr.Pairs
                            ' Returns True at the first pair outside the corner-plane role whose
                            ' feature is marked. When no pair qualifies, the result is False.
                            Select Case Pair.RoleName
                                Case "TELRILIN_CORNER_PLN"
                                Case Else
                                    If Pair.CSVFeature.IsMarkedForWriteIt = True Then
                                        bReturn = True
                                        Exit For
                                    End If

                            End Select
                        Next
                    Case Else

                        ' Ist ein Feature gehakt?
                        For Each sFeature As String In curOpr.Features
                            ' Names are resolved through the shared m_AllCSVFeatures. Names that
                            ' do not resolve are skipped. If that member is still Nothing, the
                            ' resulting exception is shown and False is returned.
                            Dim cSVfeature As ClsCSVFeature = m_AllCSVFeatures.FindCSVFeatureByName(sFeature)
                            If cSVfeature IsNot Nothing AndAlso cSVfeature.IsMarkedForWriteIt = True Then
                                bReturn = True
                                Exit For
                            End If
                        Next
                End Select
            Catch ex As Exception
                ' The message includes the operation name, so the failing operation can be
                ' identified.
                MessageBox.Show(ex.Message & vbCrLf & vbCrLf & curOpr.Name, $"{ConstClassName} - {NameOf(HasOPRMarkedFeaturesToWrite)}()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Return bReturn
        End Function


        ''' <summary>
        ''' With exactly four measured features, writes elements 0 to 3, each of the last three
        ''' linked to its predecessor. It then builds a line from the planes of elements 2 and 3 and
        ''' a point on that line as the corner point. Every write goes through the shared cmd and
        ''' cmds members.
        ''' </summary>
        Sub SchreibenDerFünfCornerpunktElemente(RMeasFeatures As PMPFeatures, ByVal Cornerpunkt As PMPFeature)
            Try
                Dim Winkel0_90_180 As Double = 0
                Dim Winkel0_90_180_E4 As Double = 0
                Dim Vergleich As Boolean = False
                Dim ix As Integer = 0

                Dim PMPFeat1 As New PMPFeature
                Dim PMPFeat2 As New PMPFeature
                ' The comment lines for the first feature are written whatever the count is. For
                ' any count other than four, nothing else is written.
                SchreibeKommentarZeilenCornerpunkt(RMeasFeatures.Item(0))

                If RMeasFeatures.Count = 4 Then

                    ix = ix + 1

                    SchreibeAutoElementKoordinatenUndVektor(RMeasFeatures.Item(0), myVALVIVIAPlanProperties.ZweiarmProgrammJaNein)
                    SchreibeAutoElementKoordinatenUndVektor(RMeasFeatures.Item(1), myVALVIVIAPlanProperties.ZweiarmProgrammJaNein)

                    ' These fields are written on the command cmd holds after the preceding
                    ' writes. Elements 1, 2 and 3 each receive their predecessor's ID in all three
                    ' use slots, forming a chain 0→1→2→3.
                    cmd.PutText(RMeasFeatures.Item(0).ID, PCDLRN.ENUM_FIELD_TYPES.PCDFLD_USE_ID_P1, 0)
                    cmd.PutText(RMeasFeatures.Item(0).ID, PCDLRN.ENUM_FIELD_TYPES.PCDFLD_USE_ID_P2, 0)   'ProcessINS: usePNT
                    cmd.PutText(RMeasFeatures.Item(0).ID, PCDLRN.ENUM_FIELD_TYPES.PCDFLD_USE_ID_P3, 0)

                    SchreibeAutoElementKoordinatenUndVektor(RMeasFeatures.Item(2), myVALVIVIAPlanProperties.ZweiarmProgrammJaNein)

                    cmd.PutText(RMeasFeatures.Item(1).ID, PCDLRN.ENUM_FIELD_TYPES.PCDFLD_USE_ID_P1, 0)
                    cmd.PutText(RMeasFeatures.Item(1).ID, PCDLRN.ENUM_FIELD_TYPES.PCDFLD_USE_ID_P2, 0)
                    cmd.PutText(RMeasFeatures.Item(1).ID, PCDLRN.ENUM_FIELD_TYPES.PCDFLD_USE_ID_P3, 0)

                    SchreibeKommentareZeile(RMeasFeatures.Item(2), myVALVIVIAPlanProperties.ZweiarmProgrammJaNein)

                    'Beide Ebenen einmessen und abhängige Ebenen schreiben
                    SchreibeZugehörendesQualitätskriterium(RMeasFeatures.Item(2), myVALVIVIAPlanProperties.ZweiarmProgrammJaNein, False)

                    SchreibeAutoElementKoordinatenUndVektor(RMeasFeatures.Item(3), myVALVIVIAPlanProperties.ZweiarmProgrammJaNein)

                    cmd.PutText(RMeasFeatures.Item(2).ID, PCDLRN.ENUM_FIELD_TYPES.PCDFLD_USE_ID_P1, 0)
                    cmd.PutText(RMeasFeatures.Item(2).ID, PCDLRN.ENUM_FIELD_TYPES.PCDFLD_USE_ID_P2, 0)
                    cmd.PutText(RMeasFeatures.Item(2).ID, PCDLRN.ENUM_FIELD_TYPES.PCDFLD_USE_ID_P3, 0)
                    ' Redraws after the use fields are set, so the program view shows the links.
                    cmd.ReDraw()

                    SchreibeKommentareZeile(RMeasFeatures.Item(3), myVALVIVIAPlanProperties.ZweiarmProgrammJaNein)
                    SchreibeZugehörendesQualitätskriterium(RMeasFeatures.Item(3), myVALVIVIAPlanProperties.ZweiarmProgrammJaNein, False)

                    Dim Ebene1Vek1stPMPÜ1 As New Common.Math.WAI.Vektor3
                    Dim Ebene2Vek1stPMPÜ1 As New Common.Math.WAI.Vektor3
                    Dim Vek1 As New Common.Math.WAI.Vektor3

                    ' The plane normals of elements 2 and 3 are copied into vectors for the cross
                    ' product below.
                    Ebene1Vek1stPMPÜ1.I = RMeasFeatures.Item(2).XVec
                    Ebene1Vek1stPMPÜ1.J = RMeasFeatures.Item(2).YVec
                    Ebene1Vek1stPMPÜ1.K = RMeasFeatures.Item(2).ZVec

                    Ebene2Vek1stPMPÜ1.I = RMeasFeatures.Item(3).XVec
                    Ebene2Vek1stPMPÜ1.J = RMeasFeatures.Item(3).YVec
                    Ebene2Vek1stPMPÜ1.K = RMeasFeatures.Item(3).ZVec

                    ' The cross product of the two plane normals is the direction of their
                    ' intersection line and becomes the corner point's vector. Normals (0,0,1) and
                    ' (1,0,0) give (0,1,0). Parallel planes give a zero vector.
                    Vek1 = Vektor3.Cross(Ebene1Vek1stPMPÜ1, Ebene2Vek1stPMPÜ1)
                    'Schnittpunkt zweier Ebenen: Schnittpunkt = A + LAMBDA * B

                    Cornerpunkt.XVec = Vek1.I
                    Cornerpunkt.YVec = Vek1.J
                    Cornerpunkt.ZVec = Vek1.K

                    ' The line below refers to the planes by "PLANE_" plus each feature ID, so
                    ' these two planes are written before the line.
                    SchreibeAbhängigeEbeneImElement(RMeasFeatures.Item(2))
                    SchreibeAbhängigeEbeneImElement(RMeasFeatures.Item(3))

                    ' Moves the insertion point behind the last written command, so the line is
                    ' added after it.
                    cmds.InsertionPointAfter(cmd)

                    'von ebene 2 zu ebene 3 Line2 bilden des Cornerpunktes
                    ' Command DecLn für Ebene 2 und 3 für krezprodukt einfügen
                    cmd = cmds.Add(PCDLRN.OBTYPE.DECLN_TYPE, True)
                    cmd.Marked = True
                    cmd.ID = "LINE_" & Cornerpunkt.ID

                    cmd.PutText("PLANE_" & RMeasFeatures.Item(2).ID, PCDLRN.ENUM_FIELD_TYPES.PCDFLD_ID, 1)
                    cmd.PutText("PLANE_" & RMeasFeatures.Item(3).ID, PCDLRN.ENUM_FIELD_TYPES.PCDFLD_ID, 2) 'Die Line2 vom Cornerpunkt auf die erste Ebene zu erhalten; der Schnittpunkt der Ebenen kann dort ausgelesen werden

                    cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.PCDFLD_LINE_ESTIMATESOLUTION, 0)  '31.08.05 neu: Estimate Solution
                    cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.PCDFLD_LINE_CONSTRUCT, 0)
                    cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.PCDFLD_LINE_SOLVE_ITERATIVE, 0) '18.04.2005 new pcd 8.5

                    ' Redraws so the line's inputs and options take effect in the program view.
                    cmd.ReDraw()

                    ' Written before the point because the point below uses "PLANE_" plus the
                    ' corner-point ID as its second input.
                    SchreibeAbhängigeEbeneImElement(Cornerpunkt)

                    ' Places the point directly behind the line it depends on.
                    cmds.InsertionPointAfter(cmd)

                    'Cornerpunkt schreiben
                    cmd = cmds.Add(PCDLRN.OBTYPE.PNT_TYPE, True)
                    cmd.Marked = True
                    cmd.ID = Cornerpunkt.ID
                    cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.PCDFLD_POINT_POINTTYPE, 0)
                    Dim cmdp3 As PCDLRN.FeatCmd = cmd.FeatureCommand

                    cmdp3.PutVector(PCDLRN.FVECTOR_TYPES.FTYPE_IJK, PCDLRN.FDATA_DATASET.DATASET_BASIC, Cornerpunkt.XVec, Cornerpunkt.YVec, Cornerpunkt.ZVec)
                    cmdp3.PutPoint(PCDLRN.FPOINT_TYPES.FTYPE_3DPNT, PCDLRN.FDATA_DATASET.DATASET_BASIC, Cornerpunkt.XVal, Cornerpunkt.YVal, Cornerpunkt.ZVal)

                    ' Inputs are the line built above and the corner-point plane, in slots 1 and
                    ' 2.
                    cmd.PutText("LINE_" & Cornerpunkt.ID, PCDLRN.ENUM_FIELD_TYPES.PCDFLD_ID, 1)
                    cmd.PutText("PLANE_" & Cornerpunkt.ID, PCDLRN.ENUM_FIELD_TYPES.PCDFLD_ID, 2) 'Die Point(Cornerpunkt) liegt auf der LIne2 zwischen den zwei Ebenen
                    cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.PCDFLD_LINE_ESTIMATESOLUTION, 0)  '31.08.05 neu: Estimate Solution
                    cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.PCDFLD_LINE_CONSTRUCT, 0)
                    cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.PCDFLD_LINE_SOLVE_ITERATIVE, 0) '18.04.2005 new pcd 8.5

                    cmd.ReDraw()

                    ' The comment line and quality criterion follow the point, in the same order
                    ' as for elements 2 and 3.
                    SchreibeKommentareZeile(Cornerpunkt, myVALVIVIAPlanProperties.ZweiarmProgrammJaNein)
                    SchreibeZugehörendesQualitätskriterium(Cornerpunkt, myVALVIVIAPlanProperties.ZweiarmProgrammJaNein, False)

                End If

            Catch ex As Exception
                ' Exceptions are reported. Elements written before the failure stay in the
                ' program.
                Call GenericExeptionMessage(ex, NameOf(SchreibenDerFünfCornerpunktElemente))

            End Try

        End Sub

    End Class

End Namespace
