' Writes one CSV feature into a PCDLRN part program, starting at a given command and running on a
' BackgroundWorker. Schreibe_CSVFeature decides whether the feature needs writing at all. It then
' sets the probe and writes the structure labels. Next it writes the measurement either step by
' step or as a VWMP number, depending on the feature's write mode. After that it adds the group
' and the RPS adjustment logic, and it passes the final cursor back through its ByRef argument.
' Schreibe_RPSLogic inserts a dimension with per-axis tolerances for adjustment and secondary RPS
' features, plus check and deviation assignments, a conditional operator prompt and a _DO label.
' Both methods show exceptions in a message box instead of rethrowing them, and they report
' success as a Boolean.
Imports Common.IXVIVANTeilemodell
Imports Common.ImportParameters
Imports Common.ProcessINSFile.ProcessINSFile
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Common.PCDWrapper
Imports Common.CommonEnumerations
Imports CSVConverter.Viewmodel.Base
Imports CSVConverter.Viewmodel.Feature

Namespace WriteFeaturesToPP

    ''' <summary>
    ''' The two helper writers are recreated on every Schreibe_CSVFeature call. The read-only fields
    ''' are filled only by the parameterised constructor, while the two write methods take all their
    ''' inputs as arguments.
    ''' </summary>
    Public Class ClsSchreibeCSVFeature

        ''' <summary>
        ''' Replaced by a fresh instance at the start of each Schreibe_CSVFeature call, so nothing
        ''' in these helpers carries over from one feature to the next.
        ''' </summary>
        Dim SchreibeMessprinzip As ClsMessprinzipInEinzelschritten
        Dim SchreibeVWMP As ClsSchreibeVWMP

        'GLOBAL VARIABLE DECLARATION (beginning) **********************************************************************
        Const ConstClassName = "ClsSchreibeCSVFeature"

        ''' <summary>
        ''' Set once by the parameterised constructor. Inside Schreibe_CSVFeature, the parameters
        ''' with the same names shadow these fields, so that method works only with its arguments.
        ''' </summary>
        Dim ReadOnly CSVFeature As ClsCSVFeature
        Dim ReadOnly CmdToInsertAt As PCDLRN.Command
        Dim ReadOnly IsArmAssignmentUnconditioned As Boolean
        Dim ReadOnly AsyncWorker As BackgroundWorker
        Dim ReadOnly StatusBarInfo As BasisKlassen.ClsStatusBarInfo
        'GLOBAL VARIABLE DECLARATION (end) ****************************************************************************

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Only copies the arguments into the read-only fields; the parameterless constructor
        ''' leaves them all Nothing. ByRef on _CmdToInsertAt changes nothing here because the
        ''' parameter is never reassigned.
        ''' </summary>
        Public Sub New(ByVal _CSVFeature As ClsCSVFeature, ByRef _CmdToInsertAt As PCDLRN.Command, ByVal _IsArmAssignmentUnconditioned As Boolean, ByVal _AsyncWorker As BackgroundWorker, ByVal _StatusBarInfo As BasisKlassen.ClsStatusBarInfo)
            Dim ProcName As String = $"{ConstClassName} - Sub New()"

            Try

                CSVFeature = _CSVFeature
                CmdToInsertAt = _CmdToInsertAt
                IsArmAssignmentUnconditioned = _IsArmAssignmentUnconditioned
                AsyncWorker = _AsyncWorker
                StatusBarInfo = _StatusBarInfo

            Catch ex As Exception
                MessageBox.Show(ex.Message, ProcName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

        ''' <summary>
        ''' Returns True when the feature was written or needed no writing. Returns False when the
        ''' step-by-step or VWMP writer fails. On return, CmdToInsertAt holds the command after
        ''' which the next feature should be inserted, except on the failure paths, where it is left
        ''' as passed in.
        ''' </summary>
        Public Function Schreibe_CSVFeature(ByRef _BaseFeaturePresenter As ViewModelBase_Feature, ByRef CSVFeature As ClsCSVFeature, ByRef CmdToInsertAt As PCDLRN.Command, ByVal IsArmAssignmentUnconditioned As Boolean, ByVal AsyncWorker As BackgroundWorker, ByVal e As DoWorkEventArgs, ByVal _StatusBarInfo As BasisKlassen.ClsStatusBarInfo) As Boolean
            Dim rc As Boolean = True

            Dim ProcName As String = $"{ConstClassName} - {NameOf(Schreibe_CSVFeature)} (2)"
            Try

                ' New helper instances for this call; both are used further down depending on the
                ' write mode.
                SchreibeMessprinzip = New ClsMessprinzipInEinzelschritten
                SchreibeVWMP = New ClsSchreibeVWMP

                m_IsArmAssignmentUnconditioned = IsArmAssignmentUnconditioned

                Dim cmd = CmdToInsertAt

                ' cmds is the command list that owns the insertion command. It is stored on the
                ' feature so that later writers insert into the same list.
                Dim cmds = cmd.Parent
                CSVFeature.Cmds = cmds

                Dim Firma As Integer = CSVFeature.Parent.CSVSettings.Firma


                ' The writer is created before the early return below, so even a skipped feature
                ' leaves this call with a Schreibe instance.
                If CSVFeature.Schreibe Is Nothing Then
                    CSVFeature.Schreibe = New ClsSchreibeNachPCD(CSVFeature)
                End If

                ' A feature not marked for writing, or already present in the part program, is
                ' skipped with success and without moving the cursor.
                If CSVFeature.IsMarkedForWriteIt = False OrElse
               CSVFeature.IsAlreadyPresentInPP = True Then
                    Return True
                End If


                Dim oClsWritePCDCommandsFromCSVFeature As New NS_WritePCDCommandsFromCSVFeature.ClsWritePCDCommandsFromCSVFeature(CSVFeature, AsyncWorker)


                Dim CmdUniqueID_AfterFeatureLabel_Lo As Integer
                Dim CmdUniqueID_AfterFeatureLabel_Hi As Integer
                cmd.GetUniqueID(CmdUniqueID_AfterFeatureLabel_Hi, CmdUniqueID_AfterFeatureLabel_Lo)


                ' Strategy name from the standard part. It selects the TELRILIN_ZZ case below and
                ' is only traced when non-empty.
                Dim curStandardPart = CSVFeature.Get_MessStrategyFromStandardPart

                'Messung innerhalb einer TELRILIN_EDGE-Messung
                'Konstruktion von Schleifen und Winkel

                Dim stWriteStartTime As DateTime = DateTime.Now

                ' Inside a contour point, only TELRILIN_EDGE is written here: start label, OPR and RPS
                ' logic, then it returns. No probe, status update or group is written. Other
                ' operation types continue below.
                If CSVFeature.IsMeasuredAsFeatureInsideAContourPoint Then
                    Dim CurOPR = CSVFeature.OPR
                    Select Case CurOPR.OperationType
                        Case "TELRILIN_EDGE"

                            Dim CSVAlignmentFeature = CurOPR.GetCSVFeatureForAlignment

                            ' The OPR is written with the main arm flag off, and the RPS logic is
                            ' then inserted after the same cmd.
                            Dim ArmMain = False
                            CSVFeature.Schreibe.Struktur.StartLabelNebenRPSLogik(cmd)
                            Dim c As New ClsSchreibeOPR
                            c.Schreibe_OPR(_BaseFeaturePresenter, CurOPR, cmd, ArmMain, AsyncWorker, e, _StatusBarInfo)


                            ' Returns with rc still True. The Boolean returned by
                            ' Schreibe_RPSLogic is not checked, and the caller's CmdToInsertAt
                            ' keeps its passed value.
                            Schreibe_RPSLogic(CSVFeature, cmd, AsyncWorker)
                            Return rc

                    End Select
                End If

                ' Progress is reported only when status info is supplied. In that case AsyncWorker
                ' must not be Nothing, because it is called without a check.
                If _StatusBarInfo IsNot Nothing Then

                    Dim curDimensionDMSID = CSVFeature.CSVFeatureName
                    ' The fixed prefix plus the feature name, e.g. MessageFix "Writing" and
                    ' feature "F1" give "Writing - F1".
                    _StatusBarInfo.Message = $"{ _StatusBarInfo.MessageFix} - {curDimensionDMSID}"
                    _StatusBarInfo.AnyKindOfObject = CSVFeature
                    AsyncWorker.ReportProgress(_StatusBarInfo.Value, _StatusBarInfo)
                End If

                If Not String.IsNullOrEmpty(curStandardPart) Then
                    Trace.WriteLine($"Schreibe_CSVFeature - MessStrategie: {curStandardPart}")
                End If


                ' In VB, comparing a string with <> treats Nothing as "", so an empty or missing
                ' strategy also enters the probe block. Only TELRILIN_ZZ skips it.
                If curStandardPart <> "TELRILIN_ZZ" Then
                    'Taster setzen
                    Dim IsLaserFeature = VerifyIf.IsLaserFeature(cmd)
                    Dim IsLaserProbeActive = VerifyIf.IsLaserProbeActive(cmd)
                    Dim IsSettingAlsoModeOnly = True

                    ' Norralor attributes turn off the element-vector probe selection below.
                    If CSVFeature.NorralorAttributes IsNot Nothing Then
                        IsSettingAlsoModeOnly = False
                    End If

                    ' The probe is taken from the element vector only for a tactile feature and
                    ' probe without Norralor attributes. The cursor is repositioned first unless
                    ' the feature replaces an existing one.
                    If IsLaserFeature = False AndAlso IsLaserProbeActive = False AndAlso IsSettingAlsoModeOnly = True Then
                        If CSVFeature.IsInReplaceByFeatureMode = False Then
                            ' cmd is moved to the position derived from the settings, and the
                            ' probe command is then written there instead of at the incoming
                            ' cursor.
                            cmd = PositionCursor.BasedOnSettings(cmds, CSVFeature.CSVSettings, PositionCursor.ENUM_FOR.CosmeticAlloutputCommands)
                        End If

                        CSVFeature.Schreibe.Taster.VomElementvektor(cmd)
                    End If
                End If


                'Sprungmarke Struktur vor Messung
                'Ins NPS - Programm schreiben

                'Sprungmarken werden an dieser Stelle immer geschrieben, um sich den ersten Feature-Namen danach abgelegt zu haben
                'die Sprungmarken sind nur am Ende der Berechnung notwendig

                CSVFeature.Schreibe.Struktur.StartLabelNebenRPSLogik(cmd)

                ' The write mode is derived from the feature and the current cursor. Its
                ' IsEinzelschritte and IsESF flags choose which writer runs below.
                CSVFeature.IsWrittenAs = New ClsWriteMode(CSVFeature, cmd)

                Dim strWriteMessStrategyAsESF_Name As String = String.Empty
                ' ESF writing uses the original strategy name; every other mode uses the current
                ' one. The name is only consumed by the VWMP writer.
                If CSVFeature.IsWrittenAs.IsESF Then
                    strWriteMessStrategyAsESF_Name = CSVFeature.GetOriginalMessStrategyName
                Else
                    strWriteMessStrategyAsESF_Name = CSVFeature.GetMessStrategyName
                End If


                ' When a temporary-group jump label exists, the cursor is moved behind it so that
                ' the measurement is written after that label.
                Dim cmdSprungmarkeTmpGruppe = CSVFeature.Schreibe.Struktur.SprungmarkenTmpGruppe(cmd)
                If cmdSprungmarkeTmpGruppe IsNot Nothing Then
                    cmd = cmdSprungmarkeTmpGruppe.FindCommandAndPositionCursorBehindIt
                End If

                CSVFeature.IsFeatureWrittenAsPCDAutoFeature = False
                ' Reset on every call. Auto features are written only for RALNOTRA, and only when
                ' supported and enabled in the settings.
                If CSVFeature.CSVSettings.Firma = ENUM_COMPANIES.RALNOTRA AndAlso CSVFeature.IsFeatureSupportedAsPCDAutoFeature = True Then
                    CSVFeature.IsFeatureWrittenAsPCDAutoFeature = CSVFeature.CSVSettings.IsWritePCDAutoFeatureIfSupported
                End If

                'Rahmenberechnung
                Dim cmdVierStrukturLabel = CSVFeature.Schreibe.Struktur.VierStrukturLabel(cmd)
                ' A returned frame label means part of the feature's structure already exists, so
                ' the feature is flagged as partially present and progress is reported again.
                If cmdVierStrukturLabel IsNot Nothing Then
                    CSVFeature.IsAlreadyPresentPartially = True


                    If _StatusBarInfo IsNot Nothing Then
                        _StatusBarInfo.AnyKindOfObject = CSVFeature
                        AsyncWorker.ReportProgress(_StatusBarInfo.Value, _StatusBarInfo)
                    End If
                End If


                ' Stays True when neither write branch runs, i.e. a feature that is neither
                ' step-by-step, auto-feature nor ESF still gets its group and RPS logic.
                Dim IsFeatureWrittenToPP = True
                Dim errMessageOfESF_WriteProcess As ClsCommandWrapper = Nothing

                ' Auto features go through the same step-by-step writer as Einzelschritte
                ' features.
                If CSVFeature.IsWrittenAs.IsEinzelschritte OrElse
                CSVFeature.IsFeatureWrittenAsPCDAutoFeature Then

                    'Einzelschritte
                    IsFeatureWrittenToPP = SchreibeMessprinzip.InEinzelschritten(cmd, CSVFeature, errMessageOfESF_WriteProcess, AsyncWorker)


                    If errMessageOfESF_WriteProcess IsNot Nothing Then
                        _BaseFeaturePresenter.UidPCDCmd = errMessageOfESF_WriteProcess.Uid
                    End If

                    Trace.WriteLine($"Schreibe_CSVFeature - IsFeatureWrittenToPP: {IsFeatureWrittenToPP}")
                    ' Success marks the feature as present. The status object is set only if no
                    ' earlier step has set one.
                    If IsFeatureWrittenToPP = True Then
                        CSVFeature.IsAlreadyPresentInPP = IsFeatureWrittenToPP

                        If _StatusBarInfo IsNot Nothing AndAlso _StatusBarInfo.AnyKindOfObject Is Nothing Then
                            _StatusBarInfo.AnyKindOfObject = CSVFeature
                        End If
                    Else
                        ' The jump skips labels, group, RPS logic, the cursor hand-back and the
                        ' cancellation check, so the caller's CmdToInsertAt is left unchanged.
                        rc = False
                        'Abbruch
                        GoTo Schreibe_CSVFeature_Exit
                    End If

                Else
                    ' ESF features are written as a VWMP number. On success the insertion point is
                    ' moved past cmd so that following inserts come after it.
                    If CSVFeature.IsWrittenAs.IsESF Then
                        'VWMP-Nummer schreiben
                        IsFeatureWrittenToPP = SchreibeVWMP.Schreibe_VWMP(cmd, CSVFeature, strWriteMessStrategyAsESF_Name, CSVFeature.ArmAssignment, CSVFeature.CSVSettings, Nothing, False)

                        If IsFeatureWrittenToPP = True Then
                            cmds.InsertionPointAfter(cmd)
                        Else
                            ' Same early exit as the step-by-step failure: rc False and nothing
                            ' more written.
                            rc = False
                            'Abbruch
                            GoTo Schreibe_CSVFeature_Exit
                        End If

                    End If

                End If


                ' When the feature's end label exists, writing continues behind it; if it cannot
                ' be found, cmd stays where it was.
                If CSVFeature.FeatureLabel IsNot Nothing AndAlso
               CSVFeature.FeatureLabel.uidLabel_E IsNot Nothing Then
                    'Cursor positionieren nach FeatureLabel
                    Dim cmdFeatureLabelE = CSVFeature.FeatureLabel.uidLabel_E.FindCommandAndPositionCursorBehindIt
                    If cmdFeatureLabelE IsNot Nothing Then
                        cmd = cmdFeatureLabelE
                    End If
                End If

                ' The group is written at the current cursor, and the RPS logic is then inserted
                ' after the same cmd.
                Dim cmdFeatureLabelA = CSVFeature.Schreibe.Struktur.SchreibeGruppe(cmd)


                Schreibe_RPSLogic(CSVFeature, cmd, AsyncWorker)


                ' The feature is marked present and unmarked only when status info was supplied.
                ' Without it, these flags stay as they were, apart from IsAlreadyPresentInPP set
                ' by the step-by-step branch.
                If IsFeatureWrittenToPP = True Then

                    If _StatusBarInfo IsNot Nothing Then

                        CSVFeature.IsAlreadyPresentInPP = True
                        CSVFeature.IsMarkedForWriteIt = False
                    End If
                End If


                Dim stWriteEndTime As DateTime = DateTime.Now
                ' Elapsed write time for the trace line below, measured from before the
                ' contour-point check.
                Dim span As TimeSpan = New TimeSpan(stWriteEndTime.Ticks - stWriteStartTime.Ticks)


                Dim ANS_Type As String = String.Empty

                ' The trace label is the strategy name when an MST is set, otherwise the CSV
                ' feature type.
                If CSVFeature.MST IsNot Nothing Then
                    ANS_Type = CSVFeature.MST.StrategyName
                Else
                    ANS_Type = CSVFeature.CSVFeatureType
                End If

                ' Hands the final cursor back through the ByRef parameter, so the caller inserts
                ' the next feature after this one.
                CmdToInsertAt = cmd

                Trace.WriteLine($"Schreibe_CSVFeature - AsyncWorker.ReportProgress(m_WrittenFeaturesCounter, StatusBarInfo) - Before")
                Trace.WriteLine($"Schreibe_CSVFeature - AsyncWorker.ReportProgress(m_WrittenFeaturesCounter, StatusBarInfo) - After")
                ' Traces the seconds component padded to two digits and the milliseconds component
                ' padded to three, e.g. 1 s 5 ms gives "01.005".
                Trace.WriteLine($"Schreibe_CSVFeature - {ANS_Type} {CSVFeature.CSVFeatureName}: {span.Seconds.ToString.PadLeft(2, CChar("0"))}.{span.Milliseconds.ToString.PadLeft(3, CChar("0"))}")
                Trace.Flush()

                ' A pending cancellation is only passed on to the DoWork arguments; the feature
                ' itself is already written.
                If AsyncWorker.CancellationPending = True Then
                    e.Cancel = True
                End If

Schreibe_CSVFeature_Exit:

            Catch ex As Exception
                ' An exception is shown rather than rethrown, and the function returns whatever rc
                ' held at that point.
                MessageBox.Show(ex.Message, ProcName, MessageBoxButtons.OK, MessageBoxIcon.Warning)

            End Try


            Return rc
        End Function


        ''' <summary>
        ''' Returns False without writing anything for IPP DMS features, SYM operations or a Nothing
        ''' cursor. Otherwise it returns True, also when the feature needs no RPS logic.
        ''' CmdToInsertAt is read but never reassigned; only the insertion point of its command list
        ''' moves.
        ''' </summary>
        Public Function Schreibe_RPSLogic(ByRef _CSVFeature As ClsCSVFeature, ByRef CmdToInsertAt As PCDLRN.Command, ByVal AsyncWorker As BackgroundWorker) As Boolean

            Dim ProcName As String = $"{ConstClassName} - {NameOf(Schreibe_RPSLogic)}"

            Dim rc = True
            Try

                With _CSVFeature


                    Dim CSVFeatureBefore As ClsCSVFeature = Nothing

                    ' These three guards run before any command is inserted, so an early False
                    ' leaves the program untouched.
                    If .IppDmsFeature IsNot Nothing Then
                        rc = False
                        GoTo Schreibe_RPSLogic_Exit
                    End If
                    If .OPR IsNot Nothing AndAlso String.Equals(.OPR.OperationType, "SYM") Then
                        rc = False
                        GoTo Schreibe_RPSLogic_Exit
                    End If

                    If CmdToInsertAt Is Nothing Then
                        rc = False
                        GoTo Schreibe_RPSLogic_Exit
                    End If

                    ' Inside a contour point, the alignment feature's ID and tolerances are used
                    ' instead of this feature's own.
                    If _CSVFeature.IsMeasuredAsFeatureInsideAContourPoint = True Then
                        CSVFeatureBefore = .OPR.GetCSVFeatureForAlignmentNew
                    End If

                    Dim cmd As PCDLRN.Command = CmdToInsertAt
                    Dim cmds As PCDLRN.Commands = cmd.Parent


                    Dim EinstellpunktAchsen = .GetEinstellpunktAchsenFromAlignmentCommand
                    Dim IsEinstellpunkt = .IsEinstellpunkt

                    Dim IsNebenRPSInAlignment = .IsNebenRPSInWKSAlignmentLoop
                    Dim IsAskedForFixtureAdjustmentDuringMainAlignmentLoop = False

                    If _CSVFeature.IsRPS Then
                        IsAskedForFixtureAdjustmentDuringMainAlignmentLoop = .Parent.CSVSettings.IsAskedForFixtureAdjustmentDuringMainAlignmentLoop
                    End If

                    'Nebenstellen
                    If .IsNebenRPSInWKSAlignmentLoop = True OrElse .IsEinstellpunkt OrElse
                   (.IsRPS AndAlso .Parent.CSVSettings.IsAskedForFixtureAdjustmentDuringMainAlignmentLoop = True) Then

                        ' This block runs for a secondary RPS in the WKS alignment loop, for an
                        ' adjustment point, or for an RPS whose settings ask for fixture
                        ' adjustment during the main alignment loop. In every other case nothing
                        ' is inserted.
                        Trace.WriteLine($"Schreibe_CSVFeature - NebenRPS Logik: {.CSVFeatureName}")
                        Trace.WriteLine($"curCSVFeature.IsNebenRPSInWKSAlignmentLoop: {.IsNebenRPSInWKSAlignmentLoop}")
                        Trace.WriteLine($"curCSVFeature.AlnAxis.IsRPS: {.IsRPS}")
                        Trace.WriteLine($"curCSVFeature.Parent.CSVSettings.IsAskedForFixtureAdjustmentDuringMainAlignmentLoop: {.Parent.CSVSettings.IsAskedForFixtureAdjustmentDuringMainAlignmentLoop}")


                        ' The label ID and several UIDs below are read from and stored on
                        ' FeatureLabel, so it is required. The exception is caught below and shown
                        ' as a message box.
                        If .FeatureLabel Is Nothing Then
                            Throw New Exception("CSVFeature.FeatureLabel Is Nothing")
                        End If

                        ' The dimension ID comes from the feature label. All CHK_, DEV_ and YESNO_
                        ' names below are built from it.
                        .PCDDimensionID = .FeatureLabel.Label_ESPDimension

                        cmds.InsertionPointAfter(cmd)

                        ' The first command in the chain. Each later Add is placed after the
                        ' previously added cmd, so the commands come out in the order they are
                        ' written here.
                        cmd = cmds.Add(1000, True)
                        Sub_AssignArm(cmd, .ArmAssignment, False)

                        ' The UID of this dimension command is kept on the label so that other
                        ' code can find it again.
                        .FeatureLabel.uidLabel_ESPDimension = New ClsUID(cmd)

                        cmd.SetToggleString(4, 165, 0)
                        Dim oWait = cmd.DimensionCommand
                        oWait.ID = .PCDDimensionID
                        If CSVFeatureBefore IsNot Nothing Then
                            ' The dimension refers to the alignment feature when there is one,
                            ' otherwise to this feature's own full name in the part program.
                            cmd.SetExpression(CSVFeatureBefore.IDFullNameInPP, 3, 0)
                        Else
                            cmd.SetExpression(.IDFullNameInPP, 3, 0)
                        End If

                        oWait.Evaluate()

                        ' Default tolerance of ±0.04 on each axis, used when no matching tolerance
                        ' item is found.
                        Dim NDCPlusX As Double = 0.04
                        Dim NDCMinusX As Double = -0.04
                        Dim NDCPlusY As Double = 0.04
                        Dim NDCMinusY As Double = -0.04
                        Dim NDCPlusZ As Double = 0.04
                        Dim NDCMinusZ As Double = -0.04


                        ' The alignment feature's tolerance group wins. If that feature exists but
                        ' has no group, the feature's own group is used. An item with Upper 0.1
                        ' and Lower 0.05 gives Plus 0.1 and Minus -0.05.
                        If CSVFeatureBefore IsNot Nothing AndAlso
                       CSVFeatureBefore.TG IsNot Nothing Then
                            For Each TolItem In CSVFeatureBefore.TG.TolItems
                                Select Case TolItem.Type
                                    Case "10" 'SP_NDC_X
                                        NDCPlusX = TolItem.Upper
                                        NDCMinusX = -TolItem.Lower
                                    Case "11" 'SP_NDC_Y
                                        NDCPlusY = TolItem.Upper
                                        NDCMinusY = -TolItem.Lower
                                    Case "12" 'SP_NDC_Z
                                        NDCPlusZ = TolItem.Upper
                                        NDCMinusZ = -TolItem.Lower
                                End Select
                            Next
                        ElseIf .TG IsNot Nothing Then
                            For Each TolItem In .TG.TolItems
                                Select Case TolItem.Type
                                    Case "10" 'SP_NDC_X
                                        NDCPlusX = TolItem.Upper
                                        NDCMinusX = -TolItem.Lower
                                    Case "11" 'SP_NDC_Y
                                        NDCPlusY = TolItem.Upper
                                        NDCMinusY = -TolItem.Lower
                                    Case "12" 'SP_NDC_Z
                                        NDCPlusZ = TolItem.Upper
                                        NDCMinusZ = -TolItem.Lower
                                End Select
                            Next
                        End If


                        ' One axis command per entry of the adjust axis list, in list order.
                        ' Entries other than X, Y and Z add nothing.
                        For Each AdjustAxis In .RPSAlignmentFeature.AdjustAxisList
                            cmds.InsertionPointAfter(cmd)
                            Select Case AdjustAxis
                                Case "X"
                                    cmd = cmds.Add(1002, True)
                                    Sub_AssignArm(cmd, .ArmAssignment, False)
                                    Dim oNDC = cmd.DimensionCommand
                                    oNDC.Plus = NDCPlusX
                                    oNDC.Minus = NDCMinusX
                                Case "Y"
                                    cmd = cmds.Add(1003, True)
                                    Sub_AssignArm(cmd, .ArmAssignment, False)
                                    Dim oNDC = cmd.DimensionCommand
                                    oNDC.Plus = NDCPlusY
                                    oNDC.Minus = NDCMinusY
                                Case "Z"
                                    cmd = cmds.Add(1004, True)
                                    Sub_AssignArm(cmd, .ArmAssignment, False)
                                    Dim oNDC = cmd.DimensionCommand
                                    oNDC.Plus = NDCPlusZ
                                    oNDC.Minus = NDCMinusZ
                            End Select

                        Next

                        cmds.InsertionPointAfter(cmd)

                        ' Closes the axis commands of the dimension.
                        cmd = cmds.Add(1001, True)
                        Sub_AssignArm(cmd, .ArmAssignment, False)


                        Dim AssignmentList As New List(Of String)
                        Dim CHKList As New List(Of String)
                        Dim CHKString As String = String.Empty
                        Dim i As Integer = 0


                        ' Builds one CHK variable per axis and ORs their "==0" tests. For ID ESP
                        ' and axes X and Z this gives "CHK_ESP_X==0 OR CHK_ESP_Z==0". An empty
                        ' axis list leaves the expression empty.
                        For Each RPSAlignmentAdjustAxis In .RPSAlignmentFeature.AdjustAxisList
                            Dim CHK_ID As String = $"CHK_{.PCDDimensionID}_{RPSAlignmentAdjustAxis}" '"CHK_ESP_X"
                            CHKList.Add(CHK_ID)

                            i = i + 1
                            If i = 1 Then
                                CHKString = $"{CHK_ID}==0"
                            Else
                                CHKString = $"{CHKString} OR {CHK_ID}==0"
                            End If


                            cmds.InsertionPointAfter(cmd)
                            cmd = cmds.Add(195, True)
                            Sub_AssignArm(cmd, .ArmAssignment, False)
                            ' New cmd ASSIGNMENT_CMD
                            Dim NPSAssign = cmd.FlowControlCommand
                            NPSAssign.SetLeftSideOfAssignment(CHK_ID)

                            ' CHK is 0 when the axis is out of tolerance and 1 otherwise, so the
                            ' combined test is true when any axis is out of tolerance.
                            NPSAssign.SetRightSideOfAssignment($"IF({.PCDDimensionID}.{RPSAlignmentAdjustAxis}.OUTTOL,0,1)")

                            cmd.Marked = True

                        Next

                        ' AssignmentList keeps the DEV variable names in axis order; the comment
                        ' lines below read them back by axis index.
                        For Each RPSAlignmentAdjustAxis In .RPSAlignmentFeature.AdjustAxisList
                            Dim DEV_ID As String = $"DEV_{.PCDDimensionID}_{RPSAlignmentAdjustAxis}" '"DEV_ESP_X"
                            AssignmentList.Add(DEV_ID)

                            cmds.InsertionPointAfter(cmd)
                            cmd = cmds.Add(195, True)
                            Sub_AssignArm(cmd, .ArmAssignment, False)
                            ' New cmd ASSIGNMENT_CMD
                            Dim NPSAssign = cmd.FlowControlCommand
                            NPSAssign.SetLeftSideOfAssignment(DEV_ID)

                            NPSAssign.SetRightSideOfAssignment($"{.PCDDimensionID}.{RPSAlignmentAdjustAxis}.DEV")

                            cmd.Marked = True

                        Next

                        ' Conditional command with the combined CHK test. Its UID is kept so the
                        ' cursor can return to it after the closing command is added.
                        cmds.InsertionPointAfter(cmd)
                        cmd = cmds.Add(89, True)
                        Dim uidIfCheck_ESP_X = New ClsUID(cmd)
                        Sub_AssignArm(cmd, .ArmAssignment, False)
                        cmd.FlowControlCommand.Expression = CHKString
                        cmd.Marked = True
                        cmd.ReDraw()

                        cmds.InsertionPointAfter(cmd)
                        cmd = cmds.Add(82, True)
                        Dim uidIfCheck_ESP_X_EndIf = New ClsUID(cmd)
                        cmd.Marked = True
                        cmd.ReDraw()

                        ' The closing command's UID is stored on the label; the _DO jump label is
                        ' later placed behind it.
                        .FeatureLabel.uidLabel_ESPDimension_LastEndIf = New ClsUID(cmd)

                        Dim oClsCommandWrapper = New ClsCommandWrapper(cmd, Nothing)

                        ' Moves back to the conditional command, so the prompt commands below land
                        ' between it and its closing command.
                        cmd = cmds.FindByUniqueID(uidIfCheck_ESP_X.Hi, uidIfCheck_ESP_X.Lo)
                        cmds.InsertionPointAfter(cmd)

                        ' Case 0 adds one command with fixed text. Case 1 first assigns YES_STRING
                        ' from the language setting, then adds a command named YESNO_<dimension
                        ' ID>. For any other value no command is added here, and the calls below
                        ' act on the command cmd still holds.
                        Select Case .CSVSettings.AdjustFixturingCase
                            Case 0
                                cmds.InsertionPointAfter(cmd)
                                cmd = cmds.Add(170, True)
                                Sub_AssignArm(cmd, .ArmAssignment, False)
                                cmd.Marked = True
                                cmd.SetToggleString(1, 190, 0)
                                cmd.SetToggleString(1, 165, 0)
                                cmd.SetToggleString(1, 185, 0)
                                cmd.PutText("NO", 450, 0)
                                cmd.PutText("0", 345, 0)

                            Case 1

                                cmds.InsertionPointAfter(cmd)
                                cmd = cmds.Add(195, True)
                                Sub_AssignArm(cmd, .ArmAssignment, False)
                                Dim NPSAssign = cmd.FlowControlCommand
                                NPSAssign.SetLeftSideOfAssignment("YES_STRING")
                                ' New cmd shortstring YES_STRING
                                NPSAssign.SetRightSideOfAssignment($"GETSETTING(""LangStr(YES)"")")
                                cmd.Marked = True

                                'YESNO_ESP
                                cmd = cmds.Add(170, True)

                                Sub_AssignArm(cmd, .ArmAssignment, False)
                                cmd.Marked = True
                                cmd.SetToggleString(5, 190, 0)
                                cmd.SetToggleString(1, 165, 0)
                                cmd.SetToggleString(1, 185, 0)

                                cmd.PutText($"YESNO_{.PCDDimensionID}", 2, 0)
                                cmd.PutText("NO", 450, 0)
                                cmd.PutText("0", 345, 0)

                        End Select


                        ' 0 and 1 select different values of toggle 185 on the current cmd; other
                        ' values leave the toggle as set above.
                        Select Case .CSVSettings.IsFullScreenComment
                            Case 0
                                'Kein Fullscreen
                                cmd.SetToggleString(2, 185, 0)
                            Case 1
                                'Fullscreen
                                cmd.SetToggleString(1, 185, 0)
                        End Select


                        Dim CSVLangSuffix = .CSVSettings.SelectedLanguage
                        m_res.Read_ResX(CSVLangSuffix, "Comment_EinstellpunktDeviation")
                        m_res.Read_ResX(CSVLangSuffix, "Comment_BitteEinstellen")
                        cmd.SetExpression("Please adjust    /    Bitte einstellen", 189, 1)
                        cmd.SetExpression(" ", 189, 2)
                        cmd.SetExpression($"{.CSVFeatureName}: ", 189, 3)

                        'Regex to remove Einstellpunkt/ Adjustment point inside Comment Lines
                        Dim reRPSIdentifier = New System.Text.RegularExpressions.Regex("RPS_\d\d\d_[HhFfTt][xyz]{1,3}")

                        ' The pattern matches identifiers such as "RPS_012_Hxy": three digits,
                        ' then H, F or T in either case, then one to three of lowercase x, y, z.
                        Dim RPSInfo = GiveMe.MatchesFromCommentLines(_CSVFeature, reRPSIdentifier)

                        Dim idxAssignmentList As Integer = 3
                        If Not String.IsNullOrEmpty(RPSInfo) Then
                            cmd.SetExpression(" ", 189, 4)
                            cmd.SetExpression(RPSInfo, 189, 5)
                            idxAssignmentList = 5
                        End If

                        idxAssignmentList = idxAssignmentList + 1
                        cmd.SetExpression(" ", 189, idxAssignmentList)

                        For Each RPSAlignmentAdjustAxis In .RPSAlignmentFeature.AdjustAxisList
                            ' IndexOf returns the first matching position, which lines up with the
                            ' DEV name built for that axis in the same list order.
                            Dim Axisidx = .RPSAlignmentFeature.AdjustAxisList.IndexOf(RPSAlignmentAdjustAxis)
                            idxAssignmentList = idxAssignmentList + 1
                            ' A PCDLRN expression string, e.g. " X: " + DEV_ESP_X + "  deviation /
                            ' Abweichung", so the deviation is shown at run time.
                            Dim AlnAssignmentString As String = $""" {RPSAlignmentAdjustAxis}: "" + {AssignmentList.Item(Axisidx)} + ""  deviation / Abweichung"""

                            cmd.SetExpression(AlnAssignmentString, 189, idxAssignmentList)
                        Next

                        Select Case .CSVSettings.AdjustFixturingCase
                            Case 0
                                'Do nothing
                            Case 1
                                ' Only for case 1: a second conditional tests the YESNO input
                                ' against YES_STRING, followed by its closing command.
                                cmds.InsertionPointAfter(cmd)
                                cmd = cmds.Add(89, True)
                                Dim uidIfYESNO_ESP = New ClsUID(cmd)
                                Sub_AssignArm(cmd, .ArmAssignment, False)
                                cmd.FlowControlCommand.Expression = $"YESNO_{.PCDDimensionID}.INPUT==YES_STRING"
                                cmd.Marked = True

                                cmds.InsertionPointAfter(cmd)
                                cmd = cmds.Add(82, True)
                                Dim uidIfYESNO_ESP_EndIf = New ClsUID(cmd)
                                Sub_AssignArm(cmd, .ArmAssignment, False)
                                cmd.Marked = True


                                ' Returns the cursor to the YESNO conditional so that any
                                ' following insert lands inside it.
                                cmd = cmds.FindByUniqueID(uidIfYESNO_ESP.Hi, uidIfYESNO_ESP.Lo)
                                cmds.InsertionPointAfter(cmd)


                        End Select

                        Dim IsNebenRPSInAlignmentLoop = False

                        ' The cursor position is saved because the scan below moves cmd forward
                        ' through the program.
                        Dim uidLabelToCheck = New ClsUID(cmd)

                        If .Iterat321Alignment Is Nothing Then

                            ' Scans at most 50 commands forward. Reaching the start label first
                            ' ends the scan with the flag False; reaching the HRPS check label
                            ' first sets it True. The 321-alignment case uses that alignment's own
                            ' label names.
                            For i = 1 To 50
                                cmd.[Next]()
                                If String.Equals(cmd.ID, "WKS_START") Then
                                    Exit For
                                End If

                                'ex Funktion IsNebenRPSInAlignmentLoop
                                If String.Equals(cmd.ID, "WKS_HRPS_CHK") Then
                                    IsNebenRPSInAlignmentLoop = True
                                    Exit For
                                End If

                            Next
                        Else
                            'At this stage of time (YYYY/MM/DD 2020/04/28)
                            'this is called when using a 321alignment for defining the coordinate system

                            'This code is yet only to be inserted at the very end of the Code
                            'Every Feature is marked by the entire complex code segment
                            'This might work, but has to be tested very much

                            'Anyway: this method here
                            'will jump to the very end of coordinate system and thus
                            'the code will check only once, if the coordinate system belongs to NebenRPSInAlignmentLoop or not
                            'This one here works nearly in the same way as the method above for counting
                            'and stops when reaching _DO
                            'Afterwards, the new code has to be inserted, when _DO label is reached

                            With .Iterat321Alignment.AlignmentLabel
                                For i = 1 To 50
                                    cmd.[Next]()
                                    If String.Equals(cmd.ID, .Label_ALG_Start) Then
                                        Exit For
                                    End If

                                    If String.Equals(cmd.ID, .Label_ALG_HRPS_CHK) Then
                                        IsNebenRPSInAlignmentLoop = True
                                        Exit For
                                    End If

                                Next
                            End With
                        End If

                        ' Restores the cursor saved before the scan.
                        cmd = cmds.FindByUniqueID(uidLabelToCheck.Hi, uidLabelToCheck.Lo)
                        cmds.InsertionPointAfter(cmd)

                        Trace.WriteLine($"+------------------------------------------------------------------+")
                        Trace.WriteLine($"+  Schreibe_CSVFeature - ASSIGN/CHK_HRPS_CHG=1                     +")
                        Trace.WriteLine($"+------------------------------------------------------------------+")
                        Trace.WriteLine($"IsNebenPRSInAlignment: {IsNebenRPSInAlignmentLoop}")
                        Trace.WriteLine($"curCSVFeature.AlnAxis.fx: {.AlnAxis.fx}")
                        Trace.WriteLine($"curCSVFeature.AlnAxis.fy: {.AlnAxis.fy}")
                        Trace.WriteLine($"curCSVFeature.AlnAxis.fz: {.AlnAxis.fz}")

                        If IsNebenRPSInAlignmentLoop = True Then

                            ' CHK_HRPS_CHG is set to 1 only inside the alignment loop and only
                            ' when the alignment axis has at least one of fx, fy, fz set.
                            If .AlnAxis.fx OrElse .AlnAxis.fy OrElse .AlnAxis.fz Then
                                Trace.WriteLine("cmd = cmds.Add(ASSIGNMENT, True)")
                                cmd = cmds.Add(195, True)
                                Sub_AssignArm(cmd, .ArmAssignment, False)
                                Dim NPSAssign = cmd.FlowControlCommand
                                NPSAssign.SetLeftSideOfAssignment("CHK_HRPS_CHG")
                                NPSAssign.SetRightSideOfAssignment("1")
                                cmd.Marked = True
                                cmd.ReDraw()
                                Trace.WriteLine("cmd.ReDraw()")
                            End If
                        End If

                        cmds.InsertionPointAfter(cmd)
                        ' Adds the label command named <feature name>_DO, e.g. "ESP_X_DO".
                        cmd = cmds.Add(73, True)
                        cmd.FlowControlCommand.Label = $"{.CSVFeatureName}_DO" '"ESP_X_DO"
                        cmd.Marked = True
                        cmd.ReDraw()

                        ' The cursor moves behind the closing command recorded earlier, and the
                        ' end jump label is written there with its UID stored on the feature
                        ' label.
                        cmd = uidIfCheck_ESP_X_EndIf.FindCommandAndPositionCursorBehindIt
                        'Insert _DO
                        .FeatureLabel.uidLabel_DoEnd = .Schreibe.Struktur.SprungmarkeSchreiben(cmd, .FeatureLabel.Label_DoEnd)
                        cmds.InsertionPointAfter(cmd)

                    End If


                End With


Schreibe_RPSLogic_Exit:

            Catch ex As Exception
                MessageBox.Show(ex.Message, ProcName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            ' True unless a guard returned False; an exception inside the block leaves it True.
            Return rc

        End Function


    End Class

End Namespace
