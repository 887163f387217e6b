' Three verification passes run over the CSV features and operations, and each returns True only
' when its check passes. The first pass compares each MST strategy line's counted fields with its
' declared parameter count. It also resolves TELRILIN_ZZ references against the PCDLRN part
' program commands, fills IncompleteMSTCommands and MissingReferenceFeatures, and can mark
' reference features for writing. The other two passes walk
' AllCSVFeaturesAndOperationsInExecutionOrder, looking for mirror conflicts and for repeated
' feature names. All three append to StatusFeatures without clearing it, report progress through
' an optional BackgroundWorker, and on an exception show a message box and return False.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports Common.BasisKlassen
Imports Common.CommonEnumerations
Imports Common.Helper.ExtensionMethods
Imports Common.ProcessIPDFile.ProcessIPDFile

Namespace ProcessINSFile

    Partial Public Class ClsCSVFeatures
        Inherits ObservableCollection(Of ClsCSVFeature)

#Region "Constants"
#End Region

#Region "Fields"

#End Region

        ''' <summary>
        ''' Verify if all MST Commands that required the user defined input are defined completely.
        ''' Otherwise a message is given to user to define these informations first before proceeding.
        ''' </summary>
        ''' <param name="Cmds"></param>
        ''' <param name="i_AsyncWorker"></param>
        ''' <returns></returns>
        Function Verify_ThatAllMSTForTELRILINAreDefinedCompletely(ByRef Cmds As PCDLRN.Commands, ByRef _Operation As ENUM_OPERATION, ByRef _ICSVFeatureToExamine As ICSVFeatures, Optional i_AsyncWorker As BackgroundWorker = Nothing) As Boolean
            ' Only features that are not yet in the part program and are marked for writing are
            ' checked. The result is True when no MST line was found with a wrong parameter count
            ' and no TELRILIN_ZZ reference was missing from both the CSV file and the part
            ' program. Each failure is also logged as a warning in StatusFeatures.
            Const ConstSubName As String = "Verify_ThatAllMSTForTELRILINAreDefinedCompletely"
            Dim Cmd As PCDLRN.Command
            Dim ThisCSVFeature As ICSVFeature
            Dim ErrorMessage As String = String.Empty
            Dim StatusBarInfo As ClsStatusBarInfo

            Try

                ' The result starts False and is set True only at the end or by the company
                ' shortcut, so an exception caught below yields False.
                Verify_ThatAllMSTForTELRILINAreDefinedCompletely = False
                ' These class-level lists are emptied on every call, so after return they hold
                ' only this run's incomplete commands, missing references and features already in
                ' the part program.
                IncompleteMSTCommands.Clear()
                MissingReferenceFeatures.Clear()

                FeaturesThatExistsAlreadyInPP.Clear()

                ' Only Standard, TELRILIN_Group and TELRILIN_Brand have TELRILIN strategy commands to check.
                ' Every other company passes at once.
                Select Case CSVSettings.Firma

                    Case ENUM_COMPANIES.Standard,
                         ENUM_COMPANIES.TELRILIN_Group,
                         ENUM_COMPANIES.TELRILIN_Brand

                    Case Else

                        Verify_ThatAllMSTForTELRILINAreDefinedCompletely = True

                        Exit Function


                End Select
                StatusBarInfo = New ClsStatusBarInfo
                StatusBarInfo.IsIndeterminate = False
                ' PGBMaximum is the number of items examined, so the 0-based Value reaches Count -
                ' 1 on the last item.
                StatusBarInfo.PGBMaximum = _ICSVFeatureToExamine.Count
                StatusBarInfo.HasAllDefined = True

                StatusBarInfo.Text = Localize.Activity.Activity_VerifyThatAllMSTStatementsAreDefinedCompletely

                'MST with mismatch between defined numbers of Parameters in CSV File and the actually number of parameters in CSV Standards file
                For Each ThisCSVFeature In _ICSVFeatureToExamine

                    Dim idx As Integer

                    ' IndexOf searches from the start, so an item that occurs twice reports the
                    ' position of its first occurrence.
                    idx = _ICSVFeatureToExamine.IndexOf(ThisCSVFeature)

                    StatusBarInfo.Value = idx

                    ' Progress is reported once per feature, and only while a worker is supplied
                    ' and still busy.
                    If (Not i_AsyncWorker Is Nothing AndAlso i_AsyncWorker.IsBusy) Then i_AsyncWorker.ReportProgress(idx, StatusBarInfo)

                    Dim ThisCSVFeatureType As ClsCSVFeature = Nothing

                    ' An operation is examined through the CSV feature it carries, and a plain
                    ' feature is examined directly. Types are matched by their exact full name, so
                    ' a derived type does not match either case.
                    Select Case ThisCSVFeature.GetType.FullName
                        Case "Common.ProcessINSFile.ProcessINSFile.CSV_OPR"

                            ThisCSVFeatureType = CType(ThisCSVFeature, CSV_OPR).CSVFeature

                        Case "Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature"

                            ThisCSVFeatureType = CType(ThisCSVFeature, ClsCSVFeature)

                        Case Else

                    End Select
                    ' IsAlreadyPresentInPP is refreshed from the part program command looked up by
                    ' CSV feature name, and a Nothing result means the feature is not present.
                    ' When Cmds is Nothing, the flag keeps the value it had before.
                    If Not Cmds Is Nothing Then
                        Cmd = Cmds(ThisCSVFeatureType.CSVFeatureName)
                        If Not Cmd Is Nothing Then
                            'Reset state field
                            ThisCSVFeatureType.IsAlreadyPresentInPP = True
                        Else
                            ' Reset state field
                            ThisCSVFeatureType.IsAlreadyPresentInPP = False
                        End If

                    End If

                    ' The field is cleared for every feature, so a missing reference recorded in
                    ' an earlier run does not stay on a feature that is now skipped or resolves.
                    ThisCSVFeatureType.MissingReferenceFeatures.IDs = ""

                    ' Now check only for CSV Feature that are not already exists in PP and is marked to write it
                    If Not ThisCSVFeatureType.IsAlreadyPresentInPP AndAlso ThisCSVFeatureType.IsMarkedForWriteIt Then

                        ' A feature without an MST command is not checked and cannot make the
                        ' method fail.
                        Dim MSTCommand As oCSV_MST = ThisCSVFeatureType.MST

                        If Not MSTCommand Is Nothing Then

                            Dim ParCount As Integer = 0

                            ' Split keeps empty fields, and the loop below skips them unless the
                            ' Normteil rule is active.
                            Dim Parameters = MSTCommand.CSVInputLine.Split(","c)

                            Dim LookForNormteil As Boolean = False

                            Dim ParCountToSubstract As Integer

                            ' Empty fields are not counted, so a line like "A,,B" counts two
                            ' fields. The field after TELRILIN_STANDARDPART is not judged by its text.
                            ' It counts when the feature has a Normteil with an ID, and for TELRILIN_LE
                            ' and TELRILIN_LC it also counts without one.
                            For Each Par As String In Parameters

                                Dim StrategyName As String

                                ' LookForNormteil is reset only in the Else branch. Once
                                ' TELRILIN_STANDARDPART is seen, every later field on the line, empty
                                ' ones included, is counted by the Normteil rule.
                                If LookForNormteil Then

                                    ' The original strategy name is used here, not the one from
                                    ' GetMessStrategyName.
                                    StrategyName = ThisCSVFeatureType.GetOriginalMessStrategyName
                                    If ThisCSVFeatureType.Normteil IsNot Nothing AndAlso
                                        Not String.IsNullOrEmpty(ThisCSVFeatureType.Normteil.ID) Then
                                        ParCount = ParCount + 1
                                    ElseIf ThisCSVFeatureType.Normteil Is Nothing Then

                                        If StrategyName = "TELRILIN_LE" OrElse
                                                StrategyName = "TELRILIN_LC" Then
                                            ParCount = ParCount + 1
                                        End If

                                    ElseIf String.IsNullOrEmpty(ThisCSVFeatureType.Normteil.ID) AndAlso
                                            (StrategyName = "TELRILIN_LE" OrElse
                                                StrategyName = "TELRILIN_LC") Then
                                        ParCount = ParCount + 1
                                    End If

                                Else

                                    If Par <> String.Empty Then

                                        ParCount = ParCount + 1

                                        ' String.Equals is ordinal and case-sensitive, so only the
                                        ' exact text TELRILIN_STANDARDPART switches on the
                                        ' Normteil rule.
                                        If String.Equals(Par, "TELRILIN_STANDARDPART") Then
                                            LookForNormteil = True
                                        Else
                                            LookForNormteil = False ' reset value
                                        End If

                                    End If

                                End If

                            Next

                            ' The first three counted fields are not parameters. For example,
                            ' "A,B,C,TELRILIN_STANDARDPART,N" counts 4 and gives 1 when the
                            ' Normteil has an empty ID and the strategy is neither TELRILIN_LE nor
                            ' TELRILIN_LC. The same line counts 5 and gives 2 when the Normteil
                            ' has an ID.
                            ParCountToSubstract = ParCount - 3

                            ' The branch is chosen by the MST command's own strategy name, not by
                            ' the feature's.
                            Select Case MSTCommand.StrategyName

                                Case "TELRILIN_ZZ"

                                    ' TELRILIN_ZZ is judged only by its declared NumberOfParameters,
                                    ' which must be exactly 3. The counted fields are not used for
                                    ' it.
                                    If MSTCommand.NumberOfParameters <> 3 Then

                                        Dim MismatchMessage As String

                                        ' Listing the command here makes the method return False,
                                        ' and the warning tells the user which CSV line to
                                        ' complete.
                                        IncompleteMSTCommands.Add(MSTCommand)

                                        ' The message gives the MST name, the 1-based CSV line
                                        ' number (IndexOfLineInCSVFile 4 is shown as 5) and, after
                                        ' a line break, the raw CSV line.
                                        MismatchMessage = Localize.Message.MsgMismatchInNumbersOfMSTParameters_Text1 & " " & MSTCommand.MSTName
                                        MismatchMessage &= " " & Localize.Message.MsgMismatchInNumbersOfMSTParameters_Text2 & " " & CStr(MSTCommand.IndexOfLineInCSVFile + 1)
                                        MismatchMessage &= ": " & vbNewLine & MSTCommand.CSVInputLine

                                        StatusFeatures.Add(New ClsStatusFeature(ThisCSVFeatureType, ENUM_STATUS.STATUS_WARNING, ENUM_STATUS_TYPE.STATUS_MST_MISSINGPARAMETER, MismatchMessage, ""))

                                    Else

                                        ' The first parameter pair holds the ID of the reference
                                        ' feature that TELRILIN_ZZ measures against.
                                        ThisCSVFeatureType.TELRILIN_ZZ = New TELRILIN_ZZ With {.TELRILIN_MEASURE_REF = MSTCommand.ParamPairs.Item(0).ParamValue}

                                        ' The reference ID is also kept in i_IDToFind, which is
                                        ' not local to this method, so it still holds the last
                                        ' TELRILIN_ZZ reference after the loop.
                                        i_IDToFind = ThisCSVFeatureType.TELRILIN_ZZ.TELRILIN_MEASURE_REF


                                        ' Without part program commands, the reference is neither
                                        ' resolved nor reported missing, so a TELRILIN_ZZ with 3
                                        ' parameters passes.
                                        If (Not Cmds Is Nothing) Then

                                            ' The reference is first searched among all CSV
                                            ' features and operations of this file, in execution
                                            ' order.
                                            Dim ThisFeatureOrPR = FindCSVFeatureOrOPRByName(ThisCSVFeatureType.TELRILIN_ZZ.TELRILIN_MEASURE_REF, AllCSVFeaturesAndOperationsInExecutionOrder)

                                            If Not ThisFeatureOrPR Is Nothing Then

                                                ' Is it in PP Part?
                                                Cmd = Cmds(ThisFeatureOrPR.ID)
                                                ' A reference that is in the CSV file but not yet in
                                                ' the part program is marked for writing, so it is
                                                ' written together with the feature that measures
                                                ' against it. A reference already in the part
                                                ' program needs nothing more.
                                                If Cmd Is Nothing Then

                                                    ThisFeatureOrPR.IsMarkedForWriteIt = True

                                                End If


                                            Else

                                                ' Is it in PP Part?
                                                Cmd = Cmds(ThisCSVFeatureType.TELRILIN_ZZ.TELRILIN_MEASURE_REF)
                                                ' When the reference is in neither the CSV file nor
                                                ' the part program, its ID and strategy are stored
                                                ' on the feature and the feature is listed. This
                                                ' makes the method return False.
                                                If Cmd Is Nothing Then

                                                    ThisCSVFeatureType.MissingReferenceFeatures.IDs = ThisCSVFeatureType.TELRILIN_ZZ.TELRILIN_MEASURE_REF
                                                    ThisCSVFeatureType.MissingReferenceFeatures.StrategyName = "TELRILIN_ZZ"
                                                    MissingReferenceFeatures.Add(ThisCSVFeatureType)

                                                End If

                                            End If

                                        End If

                                    End If

                                Case Else

                                    Dim StrategyName = ThisCSVFeatureType.GetMessStrategyName()

                                    If Not Cmds Is Nothing Then

                                        Cmd = Cmds(ThisCSVFeatureType.CSVFeatureName)

                                        Dim CntOfAllCmds = Cmds.Count

                                        If Not Cmd Is Nothing Then

                                            ' Reset state field
                                            ThisCSVFeatureType.IsAlreadyPresentInPP = True

                                            If FeaturesThatExistsAlreadyInPP.IndexOf(ThisCSVFeatureType) = -1 Then
                                                FeaturesThatExistsAlreadyInPP.Add(ThisCSVFeatureType)
                                            End If

                                        End If

                                    End If

                                    ' The counted parameters are compared with the declared count.
                                    ' For example, 6 counted fields give 3, which passes only when
                                    ' NumberOfParameters is 3. Any difference lists the command
                                    ' and adds a warning.
                                    If ParCountToSubstract <> MSTCommand.NumberOfParameters Then

                                        Dim MismatchMessage As String

                                        IncompleteMSTCommands.Add(MSTCommand)

                                        MismatchMessage = Localize.Message.MsgMismatchInNumbersOfMSTParameters_Text1 & " " & MSTCommand.MSTName
                                        MismatchMessage &= " " & Localize.Message.MsgMismatchInNumbersOfMSTParameters_Text2 & " " & CStr(MSTCommand.IndexOfLineInCSVFile + 1)
                                        MismatchMessage &= ": " & vbNewLine & MSTCommand.CSVInputLine

                                        StatusFeatures.Add(New ClsStatusFeature(ThisCSVFeatureType, ENUM_STATUS.STATUS_WARNING, ENUM_STATUS_TYPE.STATUS_MST_MISSINGPARAMETER, MismatchMessage, ""))


                                    End If

                            End Select

                        End If

                    End If
                Next

                ' A count mismatch or a missing reference fails the check. Features found already
                ' in the part program are only collected and do not affect the result.
                If IncompleteMSTCommands.Count = 0 AndAlso MissingReferenceFeatures.Count = 0 Then
                    Verify_ThatAllMSTForTELRILINAreDefinedCompletely = True
                End If

            Catch ex As Exception

                ' ThisCSVFeature is the item being examined when the exception occurred, or
                ' Nothing if it occurred before the loop. Its ID is appended so the user can find
                ' the CSV entry, and the result stays False.
                If Not ThisCSVFeature Is Nothing Then
                    ErrorMessage &= vbNewLine & vbNewLine & ThisCSVFeature.ID
                End If
                MessageBox.Show(ex.Message & ErrorMessage, ConstSubName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function

        Public Function Verify_ThatFeaturesThatWereMarkedToMirrorDidntExists(Optional i_AsyncWorker As BackgroundWorker = Nothing) As Boolean
            ' The result is True when no feature or operation that is marked for writing also
            ' carries IsMarkedForMirrorButExistsAlreadyInCSVList. That flag is only read here, so
            ' it must be set before the call. IsMarkedForWriteIt may also have been set on
            ' reference features by the TELRILIN_ZZ check, which widens the set examined here.
            Const ConstSubName As String = "Verify_ThatFeaturesThatWereMarkedToMirrorDidntExists"
            Dim HasFoundMirror_ButAFeatureAlreadyExist As Boolean
            Dim StrMessage As String
            StrMessage = String.Format("{0} - {1}", ConstClassName, ConstSubName)

            Try
                ' The result starts False, so an exception leaves it False.
                Verify_ThatFeaturesThatWereMarkedToMirrorDidntExists = False

                Dim StatusBarInfo = New ClsStatusBarInfo
                StatusBarInfo.PGBMaximum = AllCSVFeaturesAndOperationsInExecutionOrder.Count
                StatusBarInfo.HasAllDefined = True
                StatusBarInfo.Message = StrMessage


                For Each FeatureOrOpr As Object In AllCSVFeaturesAndOperationsInExecutionOrder

                    Dim Idx As Integer

                    Idx = AllCSVFeaturesAndOperationsInExecutionOrder.IndexOf(FeatureOrOpr)

                    StatusBarInfo.Value = Idx
                    ' FeatureOrOpr is typed Object, so its ID is resolved late-bound at run time.
                    StatusBarInfo.ID_FeatOrPR = FeatureOrOpr.ID

                    If (Not i_AsyncWorker Is Nothing AndAlso i_AsyncWorker.IsBusy) Then
                        StatusBarInfo.ReportProgressAbsoluteInUpdateInterval(i_AsyncWorker, Idx, StatusBarInfo.PGBMaximum)
                    End If

                    ' Types are matched by their short class name, and any other type in the list
                    ' is ignored. For an operation, the warning is attached to the CSV feature it
                    ' carries.
                    Select Case FeatureOrOpr.GetType.Name
                        Case NameOf(CSV_OPR)
                            Dim ThisCSVOperation As CSV_OPR = CType(FeatureOrOpr, CSV_OPR)
                            If ThisCSVOperation.IsMarkedForWriteIt = True Then
                                If ThisCSVOperation.IsMarkedForMirrorButExistsAlreadyInCSVList Then

                                    HasFoundMirror_ButAFeatureAlreadyExist = True
                                    StatusFeatures.Add(New ClsStatusFeature(ThisCSVOperation.CSVFeature, ENUM_STATUS.STATUS_WARNING, ENUM_STATUS_TYPE.STATUS_MARKEDFORMIRROR_BUTISINCSVLISTALREADY, "", ""))
                                End If

                            End If
                        Case NameOf(ClsCSVFeature)
                            Dim ThisIPPDMSType = CType(FeatureOrOpr, ClsCSVFeature)
                            If ThisIPPDMSType.IsMarkedForWriteIt = True Then
                                If ThisIPPDMSType.IsMarkedForMirrorButExistsAlreadyInCSVList Then

                                    HasFoundMirror_ButAFeatureAlreadyExist = True
                                    StatusFeatures.Add(New ClsStatusFeature(ThisIPPDMSType, ENUM_STATUS.STATUS_WARNING, ENUM_STATUS_TYPE.STATUS_MARKEDFORMIRROR_BUTISINCSVLISTALREADY, "", ""))
                                End If

                            End If


                    End Select

                Next

                ' The loop never stops early, so every conflict is logged even though one is
                ' enough to return False, despite being logged only as a warning.
                If HasFoundMirror_ButAFeatureAlreadyExist = False Then
                    Verify_ThatFeaturesThatWereMarkedToMirrorDidntExists = True
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, StrMessage, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

        Public Function Verify_ThatFeaturesInCSVFileExistsOnlyOnce(Optional ByRef i_AsyncWorker As BackgroundWorker = Nothing) As Boolean
            ' The result is True when no feature name occurs more than once across standalone
            ' features and operation members, taken in execution order. The first occurrence of a
            ' name is kept in firstOccurrences. Later ones are flagged with
            ' IsPresentInCSVMoreThanOnce and an error status in StatusFeatures.
            Const ConstSubName As String = "Verify_ThatFeaturesInCSVFileExistsOnlyOnce"
            Dim StrMessage As String
            StrMessage = String.Format("{0} - {1}", ConstClassName, ConstSubName)

            Dim ThereAreManyExistingFeatures As Boolean
            Dim firstOccurrences As ICSVFeatures
            Dim CSVOperations As List(Of CSV_OPR)

            Try

                Verify_ThatFeaturesInCSVFileExistsOnlyOnce = False

                ' Fresh collections on each call, so items from an earlier run are not counted as
                ' duplicates. firstOccurrences holds the first occurrence of each feature name.
                firstOccurrences = New ICSVFeatures
                CSVOperations = New List(Of CSV_OPR)

                Dim StatusBarInfo = New ClsStatusBarInfo
                StatusBarInfo.PGBMaximum = AllCSVFeaturesAndOperationsInExecutionOrder.Count
                StatusBarInfo.HasAllDefined = True
                StatusBarInfo.Message = StrMessage

                For Each FeatureOrOpr In AllCSVFeaturesAndOperationsInExecutionOrder
                    Dim Idx As Integer
                    Idx = AllCSVFeaturesAndOperationsInExecutionOrder.IndexOf(FeatureOrOpr)

                    StatusBarInfo.ID_FeatOrPR = FeatureOrOpr.ID

                    ' Unlike the mirror check, the progress Value is updated only while a busy
                    ' worker is present.
                    If (Not i_AsyncWorker Is Nothing AndAlso i_AsyncWorker.IsBusy) Then
                        StatusBarInfo.Value = Idx
                        StatusBarInfo.ReportProgressAbsoluteInUpdateInterval(i_AsyncWorker, Idx, StatusBarInfo.PGBMaximum)
                    End If

                    Select Case FeatureOrOpr.GetType.Name
                        Case NameOf(CSV_OPR)

                            Dim ThisCSVOperation As CSV_OPR = DirectCast(FeatureOrOpr, CSV_OPR)

                            ' An operation seen a second time, as judged by List.IndexOf, is
                            ' flagged as duplicated and its members are not checked again.
                            If CSVOperations.IndexOf(ThisCSVOperation) = -1 Then

                                CSVOperations.Add(ThisCSVOperation)

                                ' Members of these operation types are neither checked nor added
                                ' to firstOccurrences, so a name they use is not counted against
                                ' later features.
                                Select Case ThisCSVOperation.OperationType

                                    Case "SYM",
                                        "DIST",
                                        "PLN",
                                        "PITCH3",
                                        "PITCH4",
                                        "TELRILIN_DIST_PT_PLN",
                                        "TELRILIN_REF",
                                        "TELRILIN_PROFILE",
                                        "TELRILIN_DIST_PT_2PT",
                                        "TELRILIN_DIST_PT_3PT",
                                        "TELRILIN_POS_SQUARE",
                                        "FRM",
                                        "CUT",
                                        "PROJ"

                                    Case Else

                                        ' For example, with F1 already seen, an operation with
                                        ' members F2 and F1 adds F2 to firstOccurrences. It then
                                        ' flags its own F1 as a duplicate, unless one of the side
                                        ' rules below applies.
                                        For Each ThisElementOfCSVFeatures As ClsCSVFeature In ThisCSVOperation.FeatureInExecutionOrder

                                            Dim ThisCSVFeatureAlreadyExistsInCollection = FindCSVFeatureByName(ThisElementOfCSVFeatures.CSVFeatureName,
                                                                                                  firstOccurrences)

                                            If ThisCSVFeatureAlreadyExistsInCollection Is Nothing Then
                                                firstOccurrences.Add(CType(ThisElementOfCSVFeatures, ICSVFeature))
                                            Else

                                                ' A repeated name whose operation and member lie on
                                                ' opposite sides is logged as a side error instead
                                                ' of a duplicate. These two cases leave
                                                ' ThereAreManyExistingFeatures unchanged, so on
                                                ' their own they do not make the result False.
                                                If ThisCSVOperation.IsLeftSideFeature And ThisElementOfCSVFeatures.IsRightSideFeature Then
                                                    StatusFeatures.Add(
                                                        New ClsStatusFeature(ThisCSVOperation,
                                                                             ThisElementOfCSVFeatures,
                                                                             ENUM_STATUS.STATUS_ERROR,
                                                                             ENUM_STATUS_TYPE.STATUS_RIGHTSIDECSVFEATURE_USEDINSIDE_LEFTSIDEOPERATION,
                                                                             "",
                                                                             ""))
                                                ElseIf ThisCSVOperation.IsRightSideFeature And ThisElementOfCSVFeatures.IsLeftSideFeature Then
                                                    StatusFeatures.Add(
                                                        New ClsStatusFeature(ThisCSVOperation,
                                                                             ThisElementOfCSVFeatures,
                                                                             ENUM_STATUS.STATUS_ERROR,
                                                                             ENUM_STATUS_TYPE.STATUS_LEFTSIDECSVFEATURE_USEDINSIDE_RIGHTSIDEOPERATION,
                                                                             "",
                                                                             ""))
                                                Else

                                                    ThereAreManyExistingFeatures = True
                                                    ThisElementOfCSVFeatures.IsPresentInCSVMoreThanOnce = True

                                                    StatusFeatures.Add(New ClsStatusFeature(ThisElementOfCSVFeatures,
                                                                                         ENUM_STATUS.STATUS_ERROR,
                                                                                         ENUM_STATUS_TYPE.STATUS_FEATURE_EXISTS_MORE_THAN_ONCE,
                                                                                         "",
                                                                                         ""))

                                                End If

                                            End If

                                        Next

                                End Select

                            Else
                                ' The error status for a repeated operation is attached to the CSV
                                ' feature it carries.
                                ThereAreManyExistingFeatures = True
                                ThisCSVOperation.IsPresentInCSVMoreThanOnce = True
                                StatusFeatures.Add(New ClsStatusFeature(ThisCSVOperation.CSVFeature,
                                                                        ENUM_STATUS.STATUS_ERROR,
                                                                        ENUM_STATUS_TYPE.STATUS_FEATURE_EXISTS_MORE_THAN_ONCE,
                                                                        "",
                                                                        ""))
                            End If

                        Case NameOf(ClsCSVFeature)

                            Dim ThisCSVFeature = DirectCast(FeatureOrOpr, ClsCSVFeature)

                            ' Group features are not checked. When IppDmsFeature is Nothing, the
                            ' null-conditional gives Nothing, which matches no Case name, so the
                            ' feature is checked like any other.
                            Select Case ThisCSVFeature.IppDmsFeature?.Type.Name

                                Case NameOf(IppDMSServiceLibraryNS.IppDmsNS.IPE_Group)


                                Case Else

                                    ' Standalone features share firstOccurrences with operation
                                    ' members. A name first seen inside an operation and later on
                                    ' its own is therefore flagged at the standalone feature.
                                    If FindCSVFeatureByName(ThisCSVFeature.CSVFeatureName,
                                                            firstOccurrences) Is Nothing Then

                                        firstOccurrences.Add(CType(ThisCSVFeature, ICSVFeature))

                                    Else

                                        ThereAreManyExistingFeatures = True
                                        ThisCSVFeature.IsPresentInCSVMoreThanOnce = True

                                        StatusFeatures.Add(New ClsStatusFeature(ThisCSVFeature,
                                                                                ENUM_STATUS.STATUS_ERROR,
                                                                                ENUM_STATUS_TYPE.STATUS_FEATURE_EXISTS_MORE_THAN_ONCE,
                                                                                "",
                                                                                ""))
                                    End If

                            End Select


                    End Select

                Next

                ' The result is True only when no duplicate was flagged. The exception path shows
                ' a message box and leaves the result False.
                If ThereAreManyExistingFeatures = False Then
                    Verify_ThatFeaturesInCSVFileExistsOnlyOnce = True
                End If


            Catch ex As Exception
                MessageBox.Show(ex.Message, StrMessage, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Function

    End Class

End Namespace
