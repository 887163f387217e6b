' Turns the parsed features (ClsCSVFeature) and operations (CSV_OPR) of an imported file into the
' ordered lists that later steps work from, in one long method meant to run on a BackgroundWorker.
' Data comes from AllCSVFeaturesAndOperations and allOPRCommands and passes through flags that
' each stage writes and a later stage reads. The main ones are
' IsMeasuredAsFeatureInsideAContourPoint, IsUnsupported, IsSetMember and the OPR, CSVFeature and
' ParentCSV_SET links, so the stages must keep their order. Mirroring, when enabled, extends this
' collection, the plane list and the execution list with mirrored items before set grouping and
' final ordering. Cancellation is polled between items in most loops, and an uncaught exception
' ends the whole run in the outer Catch.
#Region "Imports"

Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Windows
Imports Common.BasisKlassen
Imports Common.Math

#End Region

Namespace ProcessINSFile

    Partial Public Class ClsCSVFeatures
        Inherits ObservableCollection(Of ClsCSVFeature)


        ''' <summary>
        ''' Puts features and operations into execution order in stages. Lanromex clones are inserted
        ''' first. The first pass sorts the points inside each operation, the second links features
        ''' to operations, and the third builds the top-level list. Mirroring is optional. The list
        ''' is then grouped into sets, unsupported items are collected, and the final order is
        ''' applied.
        ''' </summary>
        Public Sub Create_TheExecutionOrderedLists(ByRef i_AsyncWorker As BackgroundWorker, ByRef e As System.ComponentModel.DoWorkEventArgs)
            ' dtStart times the whole method for the final trace line, while dt and dtEnd are
            ' reused for each stage; sFunctionIdentfier becomes the caption of the outer error
            ' box.
            Dim dtStart As DateTime = DateTime.Now
            Const FUNCTION_NAME As String = "Create_TheExecutionOrderedLists"
            Dim sFunctionIdentfier As String = String.Format("{0} - {1}", ConstClassName, FUNCTION_NAME)

            Try
                ' Clearing first means a repeated call rebuilds the execution list instead of
                ' appending to an earlier result. Pass three fills this object, and with mirroring
                ' on the property is later given a new list object altogether.
                Me.AllCSVFeaturesAndOperationsInExecutionOrder.Clear()

                ' ''CATIAGRF-84 Verarbeitungsreihenfolge Soll-Wert Positionen

                ' ''            Mechatronikfelder 09._TELRILIN_POS_Sq__.._TELRILIN_Slot_PLN Positionen
                ' ''            Langlöcher 04._TELRILIN_SLOT_PT__.._TELRILIN_Slot_PlN Distanzen
                ' ''            Bohrung 06._TELRILIN_HOLE_PT . . . . . . . 12._TELRILIN_HOLE_PlN Distanzen


                If Me.CSVSettings.Firma = Common.CommonEnumerations.ENUM_COMPANIES.Zeiss Then
                    ' For the company value tested here, the raw list is swapped for the result of
                    ' FilterTheMeasuredFeatures before anything else runs. Every later pass, the
                    ' clone insertion included, therefore sees only what that filter keeps.
                    Me.AllCSVFeaturesAndOperations = Me.FilterTheMeasuredFeatures(Me.AllCSVFeaturesAndOperations)
                End If

                ' New-style Lanromex assemblies only. A feature with measuring task "M" is paired with
                ' its preceding feature. A "_01" clone of that preceding feature is inserted
                ' directly before it, and both are linked through LANROMEX_RMEAS parameters.
                If Me.CSVSettings.Firma = Common.CommonEnumerations.ENUM_COMPANIES.Lanromex AndAlso Me.CSVFileHeader.LanromexIsOldAssembly = False Then
                    ' 29.05.2023 The Duplicated feature names in Extra Vehicles

                    Dim patternOfCurrentFeature As String = String.Empty

                    ' A fresh list is built instead of inserting into AllCSVFeaturesAndOperations
                    ' while that list is being enumerated. Clones and all original items go into
                    ' it in their final order, and it replaces the original list once the loop
                    ' ends.
                    Dim locAllCSVFeaturesAndOperationsTMP As New Global.Common.ProcessINSFile.ProcessINSFile.ICSVFeatures

                    For Each csvFeatureOrOPR As Global.Common.ProcessINSFile.ProcessINSFile.ICSVFeature In Me.AllCSVFeaturesAndOperations
                        Dim indexOfFeature As Integer = Me.AllCSVFeaturesAndOperations.IndexOf(csvFeatureOrOPR)
                        Dim locCSVFeature As ClsCSVFeature = TryCast(csvFeatureOrOPR, ClsCSVFeature)
                        If locCSVFeature IsNot Nothing Then
                            'jjjccddpoopppb
                            ' jjjjccddpoooppp_01
                            ' 5 Zeichen length

                            Dim csvFeatureName As String = locCSVFeature.CSVFeatureName

                            ' Stays empty for names of four characters or fewer, and then neither
                            ' the letter branch nor the digit branch below adds a predecessor
                            ' marker; a digit found here is only traced, not rejected.
                            Dim letterInFeatureName As String = String.Empty

                            If csvFeatureName.Length > 4 Then
                                letterInFeatureName = csvFeatureName.Substring(4, 1)
                                If System.Text.RegularExpressions.Regex.IsMatch(letterInFeatureName, "\d") = True Then
                                    System.Diagnostics.Trace.WriteLine("sLetterInSequence is Digit")
                                End If
                            End If

                            ' Without Lanromex ID attributes or with a task other than "M", the
                            ' feature passes through unchanged.
                            If locCSVFeature.LanromexIDAttributes IsNot Nothing Then
                                Dim measuringTask As String = locCSVFeature.LanromexIDAttributes.MeasuringTask
                                ' Worked example for a feature named ABCDCFX12345 with task M: the
                                ' prefix is ABCD and the fifth character is C. The letter search
                                ' finds index 2, so the predecessor is B, giving the exact pattern
                                ' ABCDBF[XYZ]12345 and the fallback pattern
                                ' ABCD[A-Z][F][XYZ]12345. Substring(7, 5) needs at least twelve
                                ' characters; a shorter name throws, and the outer Catch ends the
                                ' whole run.
                                If measuringTask = "M" Then
                                    ' Linear search for the zero-based alphabet position of the
                                    ' fifth character, or -1 when it is a digit or anything else.
                                    ' String.Equals is ordinal and case-sensitive, so only
                                    ' capitals match.
                                    Dim arrayOfLetters As String() = New String() {"A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"}

                                    ' The four-character prefix is the part that both search
                                    ' patterns require unchanged.
                                    Dim pattern As String = csvFeatureName.Substring(0, 4)

                                    Dim iIndexOfsPreviousLetter As Integer = -1
                                    For cnt As Integer = 0 To arrayOfLetters.Length - 1
                                        Dim arrayOfItem As String = arrayOfLetters(cnt)
                                        If String.Equals(arrayOfItem, letterInFeatureName) = True Then
                                            iIndexOfsPreviousLetter = cnt
                                            Exit For
                                        End If
                                    Next

                                    ' patternOfCurrentFeature lives outside the loop, but it is
                                    ' reset to the current prefix here before being extended, so
                                    ' nothing carries over from an earlier feature.
                                    patternOfCurrentFeature = pattern

                                    Dim locOriginalFeature As ClsCSVFeature = Nothing
                                    ' Predecessor rules: a letter other than A steps back one
                                    ' letter (D gives C), A maps to B, the digit 0 maps to 1, and
                                    ' any other digit steps back one (5 gives 4); each result is
                                    ' followed by F. The regex is case-sensitive, so for a
                                    ' lowercase fifth character nothing is added and [XYZ] follows
                                    ' the prefix directly.
                                    If System.Text.RegularExpressions.Regex.IsMatch(letterInFeatureName, "[A-Z]") Then
                                        If String.Equals(letterInFeatureName, "A") = False Then
                                            pattern &= arrayOfLetters(iIndexOfsPreviousLetter - 1) & "F"
                                        Else
                                            If String.Equals(letterInFeatureName, "A") = True Then
                                                pattern &= "BF"
                                            End If
                                        End If
                                    Else
                                        If System.Text.RegularExpressions.Regex.IsMatch(letterInFeatureName, "\d") Then
                                            If letterInFeatureName = "0" Then
                                                pattern &= "1F"
                                            Else
                                                ' The single digit character converts to its value,
                                                ' for example "7" becomes 7 and the pattern gains
                                                ' "6F".
                                                Dim iPrevious As Integer = CType(letterInFeatureName, Integer)
                                                pattern &= CStr(iPrevious - 1) & "F"
                                            End If
                                        End If
                                    End If
                                    ' Characters at index 7 to 11 are copied literally into both
                                    ' patterns, so a partner must share that tail. Only index 6
                                    ' may vary, and only among X, Y and Z.
                                    pattern &= "[XYZ]" & csvFeatureName.Substring(7, 5)

                                    ' Unlike the exact pattern, this one accepts any capital at
                                    ' the fifth position; it is used only for the closest-match
                                    ' fallback below.
                                    patternOfCurrentFeature &= "[A-Z][F][XYZ]" & csvFeatureName.Substring(7, 5)

                                    ' The exact predecessor pattern is always tried first; the
                                    ' looser search below runs only after it finds nothing.
                                    locOriginalFeature = Me.FindCSVFeatureByRegex(pattern)

                                    ' The fallback applies only when the fifth character is a
                                    ' letter; for a digit, a miss on the exact pattern means the
                                    ' feature gets no partner.
                                    If System.Text.RegularExpressions.Regex.IsMatch(letterInFeatureName, "[A-Z]") AndAlso locOriginalFeature Is Nothing Then
                                        locOriginalFeature = Me.FindClosestCSVFeatureByRegex(patternOfCurrentFeature, locCSVFeature)
                                    End If

                                    ' Without a partner no clone is made and no LANROMEX_RMEAS
                                    ' parameter is added; the current feature still reaches the
                                    ' new list at the end of the loop body.
                                    If locOriginalFeature IsNot Nothing Then

                                        ' MST objects are created on demand so the LANROMEX_RMEAS
                                        ' pairs can be added.
                                        If locOriginalFeature.MST Is Nothing Then
                                            locOriginalFeature.MST = New oCSV_MST
                                        End If

                                        If locCSVFeature.MST Is Nothing Then
                                            locCSVFeature.MST = New oCSV_MST
                                        End If

                                        'FEAT JJJCCPDTD_01/000000000002/A/L/BASIC/NA/NA/NA/1/1/502/NA/NA/NA/NA/NA/NA/NA/NA/-1/MOD/Y/NA/Y/ /WRKPC_C/N/NA/-1/ / / / / 

                                        ' ''18.01.2023
                                        ' ''Die LANROMEX_RMEAS params werden mit umgedreht:
                                        ' ''CSV_PARAMS JJJCCPDTD_01, LANROMEX_RMEAS JJJCCPDTD, MODE VALUE, DEDUCED_MEAS 0, DIR LEFT, COMMENT Jjj-Cc-DTD -1 L Ga 1
                                        ' ''FEAT JJJCCPDTD_01/000000000002/A/L/BASIC/NA/NA/NA/1/1/502/NA/NA/NA/NA/NA/NA/NA/NA/-1/MOD/Y/NA/Y/ /WRKPC_C/N/NA/-1/ / / / / 
                                        ' ''FEAT JJJCCPDTD/000000000002/A/L/BASIC/NA/NA/NA/1/1/502/NA/NA/NA/NA/NA/NA/NA/NA/-1/MOD/Y/NA/Y/ /WRKPC_C/N/NA/-1/ / / / / 

                                        Dim originalFeatureClone As ClsCSVFeature = New ClsCSVFeature
                                        originalFeatureClone = locOriginalFeature.Clone
                                        ' Example: a partner named ABCDBFX12345 gives the clone
                                        ' ABCDBFX12345_01, and that is the name written into the
                                        ' current feature's LANROMEX_RMEAS parameter below.
                                        originalFeatureClone.CSVFeatureName &= "_01"
                                        ' The clone gets its own fresh attribute object carrying
                                        ' only the partner's measuring task, so the partner's
                                        ' other ID attributes do not travel with the clone.
                                        originalFeatureClone.LanromexIDAttributes = New ClsLanromexIDAttributes
                                        originalFeatureClone.LanromexIDAttributes.MeasuringTask = locOriginalFeature.LanromexIDAttributes.MeasuringTask

                                        ' Cross-link both ways. The found feature gets LANROMEX_RMEAS
                                        ' set to the current name. The current feature gets
                                        ' LANROMEX_RMEAS set to the clone's name, which is the found
                                        ' feature's name plus "_01".
                                        locOriginalFeature.MST.ParamPairs.Add(New oParamPair("LANROMEX_RMEAS", csvFeatureName))
                                        locCSVFeature.MST.ParamPairs.Add(New oParamPair("LANROMEX_RMEAS", originalFeatureClone.CSVFeatureName))

                                        ' MST, TG and TOL are cleared on the clone and its output
                                        ' flags are renewed, so it keeps identity and geometry
                                        ' only. Because MST is cleared, the clone holds no
                                        ' LANROMEX_RMEAS entry of its own; the pairs live on the
                                        ' partner and the current feature.
                                        originalFeatureClone.MST = Nothing
                                        originalFeatureClone.TG = Nothing
                                        originalFeatureClone.TOL = Nothing
                                        originalFeatureClone.OutputFlags = New TG_OutputFlags

                                        ' The clone's current input line is added to its
                                        ' CSVInputLines so that line is listed among the clone's
                                        ' input lines.
                                        originalFeatureClone.CSVInputLines.Add(originalFeatureClone.CSVInputLine)

                                        ' The clone goes into the list before the current item,
                                        ' which is added after the If block. It therefore lands
                                        ' directly in front of the M feature, not next to its
                                        ' partner.
                                        locAllCSVFeaturesAndOperationsTMP.Add(originalFeatureClone)
                                    End If
                                End If
                            End If
                        End If

                        ' Every item, feature or operation, matched or not, is copied, so the new
                        ' list holds all original items in their original order plus the inserted
                        ' clones.
                        locAllCSVFeaturesAndOperationsTMP.Add(csvFeatureOrOPR)
                    Next

                    ' The old collection is cleared and the property then points at the separate
                    ' temporary list, so the clear does not affect the new content.
                    Me.AllCSVFeaturesAndOperations.Clear()
                    Me.AllCSVFeaturesAndOperations = locAllCSVFeaturesAndOperationsTMP
                End If

                'NEX.Lanromex sortieren

                Dim dt As DateTime = Date.Now   ' For get the start time.

                ' One counter serves every progress loop and is reset before each one.
                ' ReportProgress receives counter plus one, so each stage reports 1 up to the item
                ' count given in PGBMaximum.
                Dim iCounter_Processed As Integer = 0

                ' A single status object is reused for all stages; between stages only its
                ' Message, PGBMaximum and indeterminate flag change.
                Dim locStatusBarInfo As New ClsStatusBarInfo
                With locStatusBarInfo
                    .HasAllDefined = True
                    .IsIndeterminate = False
                    ' For passes one and two the maximum is the operation count; later stages set
                    ' it to the length of the list they walk.
                    .PGBMaximum = allOPRCommands.Count
                    .Message = "Sorting features in OPR statements"
                End With

                For Each locCSV_OPR As CSV_OPR In Me.allOPRCommands
                    ' Cancellation is checked only when a busy worker is supplied and e is
                    ' present. On cancel the method returns at once, leaving the lists as far as
                    ' built and skipping every later stage, including set grouping and final
                    ' ordering.
                    If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then
                        i_AsyncWorker.ReportProgress(iCounter_Processed + 1, locStatusBarInfo)
                        If i_AsyncWorker.CancellationPending AndAlso e IsNot Nothing Then
                            e.Cancel = True
                            System.Diagnostics.Trace.WriteLine("ClsCSVFeatures - Create_TheExecutionOrderedLists() - e.Cancel = True")
                            Exit Sub
                        End If
                    End If
                    iCounter_Processed += 1

                    ' Called for every operation before the type dispatch, whatever the type.
                    locCSV_OPR.AssociateImageFromOPRType()

                    ' Pass one: per operation type, decides the order of the operation's own
                    ' points and checks for missing mandatory ones; it also links DIST-like
                    ' operations to their member features.
                    Select Case locCSV_OPR.OperationType
                        Case "TELRILIN_HOLE"
                            Dim locOriginalCsvFeature As ClsCSVFeature = Nothing
                            ' The hole operation and its main feature share a name. Without that
                            ' feature, or without its MST, nothing is sorted or verified for this
                            ' hole, though the feature link is still set when the feature exists.
                            locOriginalCsvFeature = Me.FindCSVFeatureByName(locCSV_OPR.Name)
                            If locOriginalCsvFeature IsNot Nothing Then
                                locCSV_OPR.CSVFeature = locOriginalCsvFeature
                                If locOriginalCsvFeature.MST Is Nothing = False Then
                                    ' Sec.1
                                    ' 15.02.2022: Wunsch 1:
                                    ' Im *.PMD, die Reihenfolge die gleich
                                    '   Vor: PRE, Profiltext, 1.en MID Punkt, TNG 
                                    '    Besserer Reihenfolge: PRE, Profiltext, TNG, 1.en MID Punkt 

                                    Dim surPtFeatures As String() = New String() {}
                                    Dim holePtFeatures As String() = New String() {}

                                    ' The strategy decides the point count. Wall holes use six
                                    ' surface/hole pairs, slotted and round holes four. TELRILIN_EK
                                    ' depends on IsLangesLangloch.
                                    Dim wallHoles As Boolean = False
                                    Dim langlochRundloch As Boolean = False
                                    ' NEX.Lanromex
                                    Select Case locOriginalCsvFeature.MST.StrategyName
                                        Case = "TELRILIN_DK"
                                            ' Beide Punkte: Pre-Probing Pre-Probing Pr Rechteck Eingang Eingang Ecke Ecke 
                                            wallHoles = True
                                        Case "TELRILIN_IK"
                                            ' Alle Punkte: Pre-Probing Pre-Probing Pr Rechteck Eingang Eingang Ecke Ecke 
                                            wallHoles = True
                                        Case "TELRILIN_EK"
                                            ' Alle Punkte: Pre-Probing Pre-Probing Pr Rechteck Eingang Eingang Ecke Ecke 
                                            If locOriginalCsvFeature.IsLangesLangloch = True Then
                                                wallHoles = True
                                            Else
                                                langlochRundloch = True
                                            End If
                                        Case "TELRILIN_CK", "TELRILIN_GK", "TELRILIN_HK"
                                            ' Nur die letzte Punkt: Pre-Probing Pre-Probing Pr Rechteck Eingang Eingang Ecke Ecke 
                                            langlochRundloch = True
                                    End Select

                                    ' The list alternates surface and hole points, so each hole
                                    ' point follows its own surface point in execution order.
                                    If wallHoles Then
                                        surPtFeatures = New String() {"TELRILIN_SUR_PT_01", "TELRILIN_HOLE_PT_01", "TELRILIN_SUR_PT_02", "TELRILIN_HOLE_PT_02", "TELRILIN_SUR_PT_03", "TELRILIN_HOLE_PT_03", "TELRILIN_SUR_PT_04", "TELRILIN_HOLE_PT_04", "TELRILIN_SUR_PT_05", "TELRILIN_HOLE_PT_05", "TELRILIN_SUR_PT_06", "TELRILIN_HOLE_PT_06"}
                                    End If

                                    If langlochRundloch Then
                                        surPtFeatures = New String() {"TELRILIN_SUR_PT_01", "TELRILIN_HOLE_PT_01", "TELRILIN_SUR_PT_02", "TELRILIN_HOLE_PT_02", "TELRILIN_SUR_PT_03", "TELRILIN_HOLE_PT_03", "TELRILIN_SUR_PT_04", "TELRILIN_HOLE_PT_04"}
                                    End If

                                    'Wall holes
                                    '09.03.2023
                                    '*.PMD
                                    'Item Den Verbindungstext in folgender Reihenfolge ausgeben: (siehe Beispiele unten)
                                    '? Form - Hole
                                    '? Form
                                    '? Sur - Form
                                    '? Sur /Hole

                                    Select Case locOriginalCsvFeature.MST.StrategyName
                                        ' Listed strategies pass without a message. Others only
                                        ' warn, and because their point array stayed empty, the
                                        ' sorting and verification below still run on an empty
                                        ' list.
                                        Case = "TELRILIN_DK", "TELRILIN_EK", "TELRILIN_IK", "TELRILIN_CK", "TELRILIN_GK", "TELRILIN_HK"
                                        Case Else
                                            MessageBox.Show("Not yet supported TELRILIN_HOLE: " & locOriginalCsvFeature.MST.StrategyName,
                                                            "ClsCSVFeatures - Create_TheExecutionOrderedLists (1)",
                                                            MessageBoxButton.OK, MessageBoxImage.Exclamation)
                                    End Select

                                    ' The same array instance serves as both the order list and
                                    ' the mandatory list, so every point in the hole order is
                                    ' treated as mandatory.
                                    holePtFeatures = surPtFeatures

                                    ' The array gives the desired order of the operation's points;
                                    ' verification runs afterwards against the mandatory list.
                                    Me.SortOPRFeaturesInExecutionOrder(locCSV_OPR, surPtFeatures)

                                    Me.Verify_IfOPRForMissingMandatoryFeatures(locCSV_OPR, holePtFeatures)

                                End If
                            End If

                        Case "TELRILIN_EDGE"

                            ' Every TELRILIN_EDGE operation is expected to carry a TELRILIN_FORM_PT1 pair. A
                            ' Nothing result here throws, and the outer Catch ends the whole run.
                            Dim locFORM_PT1 As String = locCSV_OPR.Pairs.FindPairByRoleName("TELRILIN_FORM_PT1").FeatureName
                            Dim locCSVFeatureSlot As ClsCSVFeature = Me.FindCSVFeatureByName(locFORM_PT1)
                            ' The slot feature found through the FORM_PT1 pair carries the
                            ' strategy. Without that feature or its MST, Exit Select skips sorting
                            ' and verification for this edge, and the loop moves on normally.
                            If locCSVFeatureSlot Is Nothing OrElse locCSVFeatureSlot.MST Is Nothing Then
                                Exit Select
                            End If

                            ' Both arrays start empty, so an unknown strategy or a BP operation
                            ' with neither checked pair leaves them empty.
                            Dim locSortedListOfPoints As String() = New String() {}
                            Dim locAllMandatoryPoints As String() = New String() {}

                            Select Case locCSVFeatureSlot.MST.StrategyName
                                Case "TELRILIN_BA"
                                    'BA	Beide Punkte	Punktposition Langloch Soll_Pt1

                                    locSortedListOfPoints = KONTOURPOINTS.BA_ExecutionOrder
                                    ' BA is the only strategy whose lists come from the shared
                                    ' KONTOURPOINTS arrays rather than literals, so the BA order
                                    ' is changed there and not here.
                                    locAllMandatoryPoints = KONTOURPOINTS.BA_MandatoryPoints

                                Case "TELRILIN_BD"
                                    'BD	Beide Punkte	Langloch Kante Soll_Pt1
                                    locSortedListOfPoints = New String() {"TELRILIN_PRE_PROBING_PT1", "TELRILIN_PRE_PROBING_PT2", "TELRILIN_FORM_PT1", "TELRILIN_FORM_PT2", "TELRILIN_CORNER_PT", "TELRILIN_CORNER_PLN"}
                                    ' BD orders and requires exactly the same six points.
                                    locAllMandatoryPoints = New String() {"TELRILIN_PRE_PROBING_PT1", "TELRILIN_PRE_PROBING_PT2", "TELRILIN_FORM_PT1", "TELRILIN_FORM_PT2", "TELRILIN_CORNER_PT", "TELRILIN_CORNER_PLN"}
                                Case "TELRILIN_BF"
                                    'BF	1 Punkt	+Aufmaß Langloch Soll_Pt1
                                    locSortedListOfPoints = New String() {"TELRILIN_PRE_PROBING_TNG_PT", "TELRILIN_PRE_PROBING_FORM_PT1", "TELRILIN_TNG_PT", "TELRILIN_FORM_PT1"}

                                    '14.03.2023
                                    ' Pre-Probing (insFile)  entfernen !!!
                                    locAllMandatoryPoints = New String() {"TELRILIN_TNG_PT", "TELRILIN_FORM_PT1"}
                                    ' BF orders four points but requires only TNG_PT and FORM_PT1;
                                    ' CreateClone_ByRoleName is called for these two roles with
                                    ' this collection passed in.
                                    locCSV_OPR.CreateClone_ByRoleName("TELRILIN_TNG_PT", Me)
                                    locCSV_OPR.CreateClone_ByRoleName("TELRILIN_FORM_PT1", Me)

                                Case "TELRILIN_BK"
                                    'BK	Beide Punkte	+Cutout Langloch Soll_Pt1
                                    locSortedListOfPoints = New String() {"TELRILIN_PRE_PROBING_PT1", "TELRILIN_PRE_PROBING_CUT_PT", "TELRILIN_FORM_PT1", "TELRILIN_CUT_PT"}
                                    '14.03.2023
                                    ' Form_Pt1 (PRE_PROBING_CUT_PT)   entfernen !!!
                                    locAllMandatoryPoints = New String() {"TELRILIN_PRE_PROBING_PT1", "TELRILIN_CUT_PT", "TELRILIN_FORM_PT1"}
                                    ' BK: PRE_PROBING_CUT_PT is ordered but not required, and
                                    ' PRE_PROBING_PT1 is required though it is the first ordered
                                    ' point; a clone is made for the CUT_PT role.
                                    locCSV_OPR.CreateClone_ByRoleName("TELRILIN_CUT_PT", Me)

                                Case "TELRILIN_BH"
                                    'BH	Beide Punkte	+Mittenwinkel Langloch Soll_Pt1
                                    locSortedListOfPoints = New String() {"TELRILIN_PRE_PROBING_PT1", "TELRILIN_PRE_PROBING_MID_PT", "TELRILIN_FORM_PT1", "TELRILIN_MID_PT", "TELRILIN_TNG_PT", "TELRILIN_MID_TNG_PT"}
                                    '14.03.2023
                                    ' Form_Pt1 (PRE_PROBING_MID_PT)   entfernen !!!
                                    locAllMandatoryPoints = New String() {"TELRILIN_PRE_PROBING_PT1", "TELRILIN_MID_PT", "TELRILIN_FORM_PT1"}

                                    ' BH orders six points and requires three of them; a clone is
                                    ' made for the MID_PT role.
                                    locCSV_OPR.CreateClone_ByRoleName("TELRILIN_MID_PT", Me)
                                Case "TELRILIN_BN"
                                    'BN	Beide Punkte	+Ecke Langloch Soll_Pt1
                                    locSortedListOfPoints = New String() {"TELRILIN_PRE_PROBING_PT1", "TELRILIN_PRE_PROBING_PT2", "TELRILIN_FORM_PT1", "TELRILIN_TNG_PT", "TELRILIN_FORM_PT2", "TELRILIN_CORNER_TNG_PT", "TELRILIN_CORNER_PLN"}
                                    ' TELRILIN_CORNER_TNG_PT is ordered when present but is not
                                    ' mandatory.
                                    locAllMandatoryPoints = New String() {"TELRILIN_PRE_PROBING_PT1", "TELRILIN_PRE_PROBING_PT2", "TELRILIN_FORM_PT1", "TELRILIN_TNG_PT", "TELRILIN_FORM_PT2", "TELRILIN_CORNER_PLN"}
                                Case "TELRILIN_BM"
                                    'BM Beide Punkte   Langlochmitte Soll_Pt1
                                    locSortedListOfPoints = New String() {"TELRILIN_PRE_PROBING_PT1", "TELRILIN_PRE_PROBING_PT2", "TELRILIN_FORM_PT1", "TELRILIN_TNG_PT", "TELRILIN_FORM_PT2"}
                                    ' BM requires the same five points it orders, listed in a
                                    ' different sequence; the mandatory list carries no order, the
                                    ' sorted list alone decides execution order.
                                    locAllMandatoryPoints = New String() {"TELRILIN_PRE_PROBING_PT1", "TELRILIN_PRE_PROBING_PT2", "TELRILIN_FORM_PT1", "TELRILIN_FORM_PT2", "TELRILIN_TNG_PT"}
                                ' With neither a TELRILIN_MID_PT nor a TELRILIN_FORM_PT2 pair, both arrays
                                ' stay empty. Sorting and verification then run on empty lists and
                                ' show no message.
                                Case "TELRILIN_BP"
                                    '14.03.2023
                                    If locCSV_OPR.Pairs.FindPairByRoleName("TELRILIN_MID_PT") IsNot Nothing Then
                                        ' When both a MID_PT and a FORM_PT2 pair exist, the MID_PT
                                        ' branch wins because it is tested first. It adds
                                        ' EDGE_MID_PT to the BH-like order and makes it mandatory.
                                        locSortedListOfPoints = New String() {"TELRILIN_PRE_PROBING_PT1", "TELRILIN_PRE_PROBING_MID_PT", "TELRILIN_FORM_PT1", "TELRILIN_MID_PT", "TELRILIN_TNG_PT", "TELRILIN_MID_TNG_PT", "TELRILIN_EDGE_MID_PT"}
                                        locAllMandatoryPoints = New String() {"TELRILIN_PRE_PROBING_PT1", "TELRILIN_MID_PT", "TELRILIN_FORM_PT1", "TELRILIN_EDGE_MID_PT"}
                                        locCSV_OPR.CreateClone_ByRoleName("TELRILIN_MID_PT", Me)
                                    ElseIf locCSV_OPR.Pairs.FindPairByRoleName("TELRILIN_FORM_PT2") IsNot Nothing Then
                                        'BP  1 Punkt (+Winkelposition Langloch Soll_Pt2)
                                        '14.03.2023
                                        '_PPC*= TELRILIN_BH (Ist dieser string und einen Punkt aus dem PPC Command TELRILIN_BP dann „Form_Pt2“, „Tng_Pt“, „Form_Pt1“, „Pre-Probing_Pt2“
                                        locSortedListOfPoints = New String() {"TELRILIN_PRE_PROBING_PT1", "TELRILIN_PRE_PROBING_PT2", "TELRILIN_FORM_PT1", "TELRILIN_FORM_PT2", "TELRILIN_CORNER_PT", "TELRILIN_CORNER_PLN"}
                                        ' 14.03.2023
                                        locAllMandatoryPoints = New String() {"TELRILIN_PRE_PROBING_PT1", "TELRILIN_PRE_PROBING_PT2", "TELRILIN_FORM_PT1", "TELRILIN_FORM_PT2", "TELRILIN_CORNER_PT", "TELRILIN_CORNER_PLN"}
                                    End If
                                Case Else
                                    ' Unknown edge strategies only warn; sorting and verification
                                    ' below still run on the empty arrays.
                                    MessageBox.Show("Not yet supported TELRILIN_EDGE: " & locCSVFeatureSlot.MST.StrategyName,
                                                    "ClsCSVFeatures - Create_TheExecutionOrderedLists (1)",
                                                    MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            End Select

                            ' Runs for every edge whose slot feature has an MST, including
                            ' strategies that only produced a warning.
                            Me.SortOPRFeaturesInExecutionOrder(locCSV_OPR, locSortedListOfPoints)

                            Me.Verify_IfOPRForMissingMandatoryFeatures(locCSV_OPR, locAllMandatoryPoints)

                        Case "DIST",
                             "DIST-C",
                             "PLN",
                             "TELRILIN_DIST_PT_3PT",
                             "TELRILIN_REF",
                             "TELRILIN_PROFILE",
                             "TELRILIN_DIST_PT_PLN", "TELRILIN_DIST_PT_2PT", "PITCH3", "PITCH4", "SPT", "SYM",
                             "FRM", "TELRILIN_POS_SQUARE", "ABS", "CUT", "PROJ"

                            ' NEX.Lanromex

                            For Each locFeatureName In locCSV_OPR.Features
                                ' Names resolve against AllCSVFeaturesAndOperations, which holds
                                ' operations as well as features, so a member can itself be an
                                ' operation.
                                Dim locCSVFeatureX As ICSVFeature = FindCSVFeatureOrOPRByName(locFeatureName, Me.AllCSVFeaturesAndOperations)
                                If locCSVFeatureX IsNot Nothing Then
                                    ' Dispatch is on the simple runtime type name, so a subclass
                                    ' of either type would match neither case and be skipped
                                    ' without a message.
                                    Select Case locCSVFeatureX.GetType.Name
                                        Case "CSV_OPR"
                                            Dim locCSV_OPRX As CSV_OPR = TryCast(locCSVFeatureX, CSV_OPR)
                                            ' For a member that is an operation, its own feature
                                            ' from GetCSVFeature enters the order list; nothing is
                                            ' added when it has none.
                                            Dim locCSVFeatureXY As ClsCSVFeature = locCSV_OPRX.GetCSVFeature
                                            If locCSVFeatureXY IsNot Nothing Then
                                                locCSV_OPR.FeatureInExecutionOrder.Add(locCSVFeatureXY)
                                            End If
                                            If String.Equals(locCSV_OPRX.OperationType, "SYM") Then
                                                Continue For
                                            End If
                                        Case "ClsCSVFeature"
                                            ' A direct feature member is added and pointed back to
                                            ' this operation through ParentDistOrSymOPR.
                                            locCSV_OPR.FeatureInExecutionOrder.Add(locCSVFeatureX)
                                            Dim locClsCSVFEaturesX As ClsCSVFeature = TryCast(locCSVFeatureX, ClsCSVFeature)
                                            If locClsCSVFEaturesX IsNot Nothing Then
                                                locClsCSVFEaturesX.ParentDistOrSymOPR = locCSV_OPR
                                            End If
                                    End Select
                                Else
                                    ' Added once for each unresolved name, so an operation with
                                    ' two missing members appears twice in IncompleteOPRCommands.
                                    Me.IncompleteOPRCommands.Add(locCSV_OPR)
                                End If
                            Next

                        ' TELRILIN_ZZ needs no feature linking and deliberately shows no message.
                        Case "TELRILIN_ZZ"

                        ' Construction types such as PT, LN or CIR are not listed in this pass, so
                        ' they arrive here with any unknown type, get IsUnsupported and show this
                        ' message. Pass two then leaves the member features of such operations
                        ' unflagged.
                        Case Else
                            locCSV_OPR.IsUnsupported = True
                            MessageBox.Show("Not yet supported Operation Type: " & locCSV_OPR.OperationType, "ClsCSVFeatures - Create_TheExecutionOrderedLists (2)",
                                            MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    End Select

                    ' Runs for every operation after the main dispatch, acting only on SYM. The
                    ' feature named like the operation is marked as a symmetry point and linked
                    ' both ways; its OPR and ParentDistOrSymOPR both point at the operation.
                    Select Case locCSV_OPR.OperationType
                        Case "SYM"
                            Dim locFeature As ClsCSVFeature = FindCSVFeatureByName(locCSV_OPR.Name, Me.AllCSVFeaturesAndOperations)
                            If locFeature IsNot Nothing Then
                                locFeature.IsSymmetriepunktFeature = True
                                locCSV_OPR.CSVFeature = locFeature
                                locFeature.ParentDistOrSymOPR = locCSV_OPR
                                locFeature.OPR = locCSV_OPR
                            End If
                    End Select
                Next

                Dim dtEnd As DateTime = Date.Now    ' For get the end time.

                Dim ts As TimeSpan = dtEnd - dt

                ' Example: a stage of 15 seconds logs "0.25:15", because TotalMinutes is
                ' fractional and Seconds is only the seconds component.
                System.Diagnostics.Trace.WriteLine("Time for Sorting the feature inside the OPR commands: " & ts.TotalMinutes & ":" & ts.Seconds)

                dt = Date.Now ' For get the start time.

                locStatusBarInfo.PGBMaximum = allOPRCommands.Count
                locStatusBarInfo.Message = "Assigning features to OPR statements"

                iCounter_Processed = 0

                ' Pass two binds features to operations and sets
                ' IsMeasuredAsFeatureInsideAContourPoint. Pass three relies on that flag to keep
                ' consumed features out of the top-level list.
                For Each locCSV_OPR As CSV_OPR In Me.allOPRCommands
                    If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then
                        i_AsyncWorker.ReportProgress(iCounter_Processed + 1, locStatusBarInfo)
                        If i_AsyncWorker.CancellationPending AndAlso e IsNot Nothing Then
                            e.Cancel = True
                            System.Diagnostics.Trace.WriteLine("ClsCSVFeatures - Create_TheExecutionOrderedLists() - e.Cancel = True")
                            Exit Sub
                        End If
                    End If
                    iCounter_Processed += 1

                    Select Case locCSV_OPR.OperationType
                        Case "TELRILIN_EDGE", "TELRILIN_HOLE"
                            Dim locCsvFeatureOrOPR As ClsCSVFeature = Me.FindCSVFeatureByName(locCSV_OPR.Name)
                            ' The feature named like the operation wins. Otherwise the feature in
                            ' the TELRILIN_FORM_PT1 role is used. If neither exists, CSVFeature keeps
                            ' what the first pass set.
                            Dim foundCSVFeature As ClsCSVFeature = If(locCsvFeatureOrOPR, locCSV_OPR.FindCSVFeature_ByRoleName("TELRILIN_FORM_PT1"))
                            If foundCSVFeature IsNot Nothing Then
                                locCSV_OPR.CSVFeature = foundCSVFeature
                            End If

                            ' The flag records whether any resolved pair feature is not a set
                            ' member. The operation is marked a set member only when no such
                            ' feature turns up, which includes an operation whose pair features
                            ' all fail to resolve. Example: pairs A (member) and B (not) leave
                            ' IsSetMember unchanged; pairs A and C, both members, set it True. It
                            ' is never set False here.
                            Dim containsSetMember As Boolean = False
                            For locPairCTR As Integer = 0 To locCSV_OPR.Pairs.Count - 1
                                Dim locFeatureName As String = locCSV_OPR.Pairs(locPairCTR).FeatureName
                                Dim locCSVFeatureX As ClsCSVFeature = Me.FindCSVFeatureByName(locFeatureName, Me.AllCSVFeaturesAndOperations)
                                If locCSVFeatureX IsNot Nothing Then
                                    ' Each resolved pair feature is consumed by the operation: it
                                    ' is flagged, its OPR points at the operation, and it is
                                    ' stored on the pair.
                                    locCSVFeatureX.IsMeasuredAsFeatureInsideAContourPoint = True
                                    locCSVFeatureX.OPR = locCSV_OPR
                                    locCSV_OPR.Pairs(locPairCTR).CSVFeature = locCSVFeatureX
                                    If locCSVFeatureX.IsSetMember = False Then
                                        containsSetMember = True

                                    End If
                                End If
                            Next
                            If containsSetMember = False Then
                                locCSV_OPR.IsSetMember = True
                            End If

                        Case "PT", "BPT", "LN", "CIR", "SLT", "HEX", "ELL", "UDF",
                        "CYL", "SPH", "CON", "ANG", "MOVE", "CORN", "SWP", "ADIS-C"

                            ' A construction operation needs a feature with its own name. Without
                            ' it the operation is skipped in this pass and its members stay
                            ' unflagged.
                            Dim locCSVFeatureOrOPR As ClsCSVFeature = Me.FindCSVFeatureByName(locCSV_OPR.Name)
                            If locCSVFeatureOrOPR Is Nothing Then
                                Continue For
                            End If
                            locCSVFeatureOrOPR.IsMeasuredAsFeatureInsideAContourPoint = True
                            locCSV_OPR.CONSTorDISTFeature = locCSVFeatureOrOPR
                            locCSV_OPR.CSVFeature = locCSVFeatureOrOPR

                            ' Set membership starts from the operation's own feature and is raised
                            ' to True by any member that is a set member; it is never lowered.
                            locCSV_OPR.IsSetMember = locCSVFeatureOrOPR.IsSetMember
                            For Each locFeatureName In locCSV_OPR.Features
                                Dim locCSVFeatureX As ClsCSVFeature = Me.FindCSVFeatureByName(locFeatureName)
                                If locCSVFeatureX IsNot Nothing Then
                                    ' Members of an operation flagged unsupported in pass one are
                                    ' not flagged here, so they keep their own place in the
                                    ' top-level list.
                                    If locCSV_OPR.IsUnsupported = False Then
                                        locCSVFeatureX.IsMeasuredAsFeatureInsideAContourPoint = True
                                    End If

                                    If locCSVFeatureX.IsSetMember Then
                                        locCSV_OPR.IsSetMember = True
                                    End If
                                End If
                            Next

                        ' This list also accepts the hyphenated TELRILIN_DIST-PT-PLN spelling,
                        ' which pass one sends to its Case Else.
                        Case "DIST", "DIST-C", "PLN", "TELRILIN_DIST_PT_3PT", "TELRILIN_PROFILE", "TELRILIN_REF",
                        "TELRILIN_DIST_PT_PLN", "TELRILIN_DIST-PT-PLN", "TELRILIN_DIST_PT_2PT", "PITCH3", "PITCH4", "SPT", "SYM", "FRM",
                        "TELRILIN_POS_SQUARE", "ABS", "CUT", "PROJ"

                            Dim locCsvFeatureOrOPR As ClsCSVFeature = Me.FindCSVFeatureByName(locCSV_OPR.Name)
                            If locCsvFeatureOrOPR IsNot Nothing Then
                                locCsvFeatureOrOPR.IsMeasuredAsFeatureInsideAContourPoint = True
                                locCSV_OPR.CONSTorDISTFeature = locCsvFeatureOrOPR
                                locCSV_OPR.CSVFeature = locCsvFeatureOrOPR
                                ' The feature's input lines are reset to exactly two: the
                                ' operation's line first, then the feature's own line.
                                locCsvFeatureOrOPR.CSVInputLines.Clear()
                                locCsvFeatureOrOPR.CSVInputLines.Add(locCSV_OPR.CSVInputLine)
                                locCsvFeatureOrOPR.CSVInputLines.Add(locCsvFeatureOrOPR.CSVInputLine)
                                ' Any DIST-like operation that has a feature of its own name
                                ' counts as a set member, whatever its members are.
                                locCSV_OPR.IsSetMember = True
                            End If

                        ' Types not listed in this pass, TELRILIN_ZZ included, show this message
                        ' here.
                        Case Else
                            MessageBox.Show("Not yet supported Operation Type: " & locCSV_OPR.OperationType & System.Environment.NewLine & System.Environment.NewLine & locCSV_OPR.Name, "ClsCSVFeatures - Create_TheExecutionOrderedLists (3)",
                                            MessageBoxButton.OK, MessageBoxImage.Exclamation)

                    End Select

                Next

                dtEnd = Date.Now    ' For get the end time.
                ts = dtEnd - dt

                System.Diagnostics.Trace.WriteLine("Time for Assigning features to OPR statements : " & ts.TotalMinutes & ":" & ts.Seconds)

                dt = Date.Now
                locStatusBarInfo.PGBMaximum = Me.AllCSVFeaturesAndOperations.Count
                locStatusBarInfo.Message = "Sorting the features and operations in execution order"

                iCounter_Processed = 0
                ' Pass three keeps the order of AllCSVFeaturesAndOperations. Every operation
                ' enters, and a feature enters only when pass two did not flag it as consumed.
                ' Example: [F1, F2, OPR1] where OPR1 consumed F2 gives [F1, OPR1].
                For Each locCSVFeatureOrOPR In Me.AllCSVFeaturesAndOperations
                    If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then
                        ' The item ID replaces the stage message, so the progress text names the
                        ' current item.
                        locStatusBarInfo.Message = locCSVFeatureOrOPR.ID
                        i_AsyncWorker.ReportProgress(iCounter_Processed + 1, locStatusBarInfo)
                        If i_AsyncWorker.CancellationPending AndAlso e IsNot Nothing Then
                            e.Cancel = True
                            System.Diagnostics.Trace.WriteLine("ClsCSVFeatures - Create_TheExecutionOrderedLists() - e.Cancel = True")
                            Exit Sub
                        End If

                    End If
                    iCounter_Processed += 1

                    Select Case locCSVFeatureOrOPR.GetType.Name
                        Case "CSV_OPR"
                            Dim locCSV_OPR As CSV_OPR = TryCast(locCSVFeatureOrOPR, CSV_OPR)
                            Me.AllCSVFeaturesAndOperationsInExecutionOrder.Add(locCSV_OPR)
                        Case "ClsCSVFeature"
                            Dim locCSVFeature As ClsCSVFeature = TryCast(locCSVFeatureOrOPR, ClsCSVFeature)
                            If locCSVFeature.IsMeasuredAsFeatureInsideAContourPoint = False Then
                                Me.AllCSVFeaturesAndOperationsInExecutionOrder.Add(locCSVFeature)
                            End If
                    End Select

                Next

                dtEnd = Date.Now    ' For get the end time.
                ts = dtEnd - dt

                System.Diagnostics.Trace.WriteLine("Time for Sorting the features and operations in execution order : " & ts.TotalMinutes & ":" & ts.Seconds)

                ' Prepare locMirrorList
                Dim locAllCSVFeaturesAndOperationsInExecutionOrderTMP As Global.Common.ProcessINSFile.ProcessINSFile.ICSVFeatures = New Global.Common.ProcessINSFile.ProcessINSFile.ICSVFeatures

                ' The mirroring stage runs only when IsMirrorDuringImport is set; otherwise the
                ' pass-three list goes straight to the back-link and cleanup loops and then set
                ' grouping.
                If Me.CSVSettings.IsMirrorDuringImport Then

                    locStatusBarInfo.Message = Localize.Activity.Activity_MirrorAllCSVFeatures ' "Mirror all CSV Features"
                    locStatusBarInfo.IsIndeterminate = True
                    locStatusBarInfo.HasAllDefined = True
                    locStatusBarInfo.ProgressMessage = Localize.Activity.Activity_MirrorAllCSVFeatures

                    If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then
                        i_AsyncWorker.ReportProgress(0, locStatusBarInfo)
                    End If

                    System.Windows.Forms.Application.DoEvents()

                    ' allCSVFeatureCommands is rebuilt from this collection's own items, so the
                    ' mirrored features appended later extend a list that starts with exactly the
                    ' current features.
                    Me.allCSVFeatureCommands.Clear()

                    For Each locCSVFeature As ClsCSVFeature In Me
                        Me.allCSVFeatureCommands.Add(locCSVFeature)
                    Next
                    Me.i_ListOfMirroredRefPlanes = New List(Of ClsCSVFeature)
                    ' Only plane features with IsOddLayerDefined are cloned and mirrored. A
                    ' mirrored plane whose name already exists in PlaneFeatureDictionary throws,
                    ' which ends the whole run in the outer Catch. New planes go into both
                    ' AllPlaneFeatures and the dictionary, so the orientation lookup near the end
                    ' can find them.
                    For Each locPlaneFeature As ClsCSVFeature In Me.AllPlaneFeatures
                        If locPlaneFeature.IsOddLayerDefined Then
                            Me.i_ListOfMirroredRefPlanes.Add(CType(locPlaneFeature.Clone, ClsCSVFeature))
                        End If
                    Next
                    For Each locCSVMRP In Me.i_ListOfMirroredRefPlanes
                        Dim tmp_ClsCSVMirroredFeature As New ClsCSVFeature
                        tmp_ClsCSVMirroredFeature = locCSVMRP.Mirror(Me.i_ListOfMirroredRefPlanes, Nothing)
                        If Me.PlaneFeatureDictionary.ContainsKey(tmp_ClsCSVMirroredFeature.CSVFeatureName) Then
                            Throw New Exception("Item already present in Dictionary - " & tmp_ClsCSVMirroredFeature.CSVFeatureName)
                        End If
                        Me.AllPlaneFeatures.Add(tmp_ClsCSVMirroredFeature)
                        Me.PlaneFeatureDictionary.Add(tmp_ClsCSVMirroredFeature.CSVFeatureName, tmp_ClsCSVMirroredFeature)
                    Next

                    Me.i_ListOfMirroredCSVFeatures = New List(Of ClsCSVFeature)
                    ' A consumed feature is judged by the layer of its operation's feature, or by
                    ' its own layer when that operation has no feature; a consumed feature with no
                    ' OPR link is never chosen. Unconsumed features use their own layer. Exit For
                    ' stops at the first matching layer, so a feature is listed at most once.
                    For Each locCSVFeature As ClsCSVFeature In Me
                        For Each locLayer As String In Me.CSVSettings.MirrorLayers
                            If locCSVFeature.IsMeasuredAsFeatureInsideAContourPoint Then
                                Dim locCSVOPR As CSV_OPR = locCSVFeature.OPR
                                If locCSVOPR IsNot Nothing Then
                                    Dim locCSVFeatureX As ClsCSVFeature = locCSVOPR.CSVFeature
                                    If locCSVFeatureX IsNot Nothing Then
                                        If String.Equals(locCSVFeatureX.Layer, locLayer) Then
                                            Me.i_ListOfMirroredCSVFeatures.Add(locCSVFeature)
                                            locCSVFeature.IsMarkedForMirror = True
                                            Exit For
                                        End If
                                    Else
                                        If String.Equals(locCSVFeature.Layer, locLayer) Then
                                            Me.i_ListOfMirroredCSVFeatures.Add(locCSVFeature)
                                            locCSVFeature.IsMarkedForMirror = True
                                            Exit For
                                        End If
                                    End If
                                End If
                            Else
                                If locCSVFeature.Layer = locLayer Then
                                    Me.i_ListOfMirroredCSVFeatures.Add(locCSVFeature)
                                    locCSVFeature.IsMarkedForMirror = True
                                    Exit For
                                End If
                            End If
                        Next
                    Next

                    Dim list_ClsCSV_OPR As New List(Of CSV_OPR)
                    ' Operations are chosen by their own Layer, and those without a layer are
                    ' skipped. A chosen operation without a CSVFeature only triggers a message and
                    ' stays chosen.
                    For Each locCSV_OPR As CSV_OPR In Me.allOPRCommands
                        If locCSV_OPR.Layer IsNot Nothing Then
                            For Each sLayer As String In Me.CSVSettings.MirrorLayers
                                Try
                                    If String.Equals(locCSV_OPR.Layer, sLayer) Then
                                        list_ClsCSV_OPR.Add(locCSV_OPR)
                                        If locCSV_OPR.CSVFeature Is Nothing Then
                                            MessageBox.Show("Create_TheExecutionOrderedLists() - For Each sLayer As String In Me.CSVSettings.MirrorLayers")
                                        End If
                                        Exit For
                                    End If
                                Catch ex As Exception
                                    MessageBox.Show(ex.Message, "Create_TheExecutionOrderedLists() - For Each sLayer As String In Me.CSVSettings.MirrorLayers",
                                                    MessageBoxButton.OK, MessageBoxImage.Exclamation)
                                End Try
                            Next
                        End If
                    Next

                    locStatusBarInfo.Message = String.Format("{0} (1)", Localize.Activity.Activity_MirrorAllCSVFeatures)
                    locStatusBarInfo.IsIndeterminate = False
                    locStatusBarInfo.PGBMaximum = Me.AllCSVFeaturesAndOperationsInExecutionOrder.Count
                    locStatusBarInfo.HasAllDefined = True

                    If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then
                        i_AsyncWorker.ReportProgress(1, locStatusBarInfo)
                        System.Windows.Forms.Application.DoEvents()
                    End If

                    dt = Date.Now
                    ' The execution list and the two chosen lists pass through
                    ' ADObjectCloner.DeepCopy. The chosen lists are replaced by the returned
                    ' objects, while the execution list keeps its object and the returned one is
                    ' held separately for the tolerance/text loop and the rebuild.
                    Dim locAllCSVFeaturesAndOperationsInExecutionOrderClone As Object = ADObjectCloner.DeepCopy(Me.AllCSVFeaturesAndOperationsInExecutionOrder)
                    Me.i_ListOfMirroredCSVFeatures = CType(ADObjectCloner.DeepCopy(Me.i_ListOfMirroredCSVFeatures), List(Of ClsCSVFeature))
                    list_ClsCSV_OPR = CType(ADObjectCloner.DeepCopy(list_ClsCSV_OPR), List(Of CSV_OPR))
                    dtEnd = Date.Now    ' For get the end time.

                    ts = dtEnd - dt

                    System.Diagnostics.Trace.WriteLine("Time for ADObjectCloner.DeepCopy() : " & ts.TotalMinutes & ":" & ts.Seconds)

                    If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then
                        locStatusBarInfo.Message = String.Format("{0} - {1}", Localize.Activity.Activity_MirrorAllCSVFeatures, Localize.Activity.Ready)
                        i_AsyncWorker.ReportProgress(1, locStatusBarInfo)
                        System.Windows.Forms.Application.DoEvents()
                    End If

                    ' Each chosen feature is mirrored against the whole chosen list and appended,
                    ' with Parent set, to this collection and to allCSVFeatureCommands. From here
                    ' on, name lookups through Me also find mirrored features.
                    For Each locMirroredCSVFeature As ClsCSVFeature In Me.i_ListOfMirroredCSVFeatures
                        Dim locMirrorredClsCSVFeature As ClsCSVFeature = locMirroredCSVFeature.Mirror(Me.i_ListOfMirroredCSVFeatures, Nothing)
                        locMirrorredClsCSVFeature.Parent = Me
                        Me.Add(locMirrorredClsCSVFeature)
                        Me.allCSVFeatureCommands.Add(locMirrorredClsCSVFeature)
                    Next

                    Dim list_ClsCSV_MirroredOPR As New List(Of CSV_OPR)
                    ' Mirrored operations replace the chosen ones in list_ClsCSV_OPR; the rebuild
                    ' below looks operations up there by their mirrored ID.
                    For Each locCSV_OPR As CSV_OPR In list_ClsCSV_OPR
                        list_ClsCSV_MirroredOPR.Add(locCSV_OPR.Mirror(Me.i_ListOfMirroredCSVFeatures, Me.allOPRCommands, Me))
                    Next
                    list_ClsCSV_OPR = list_ClsCSV_MirroredOPR


                    dt = Date.Now
                    ' Each item has its own Try, so an exception stops the mirroring of that item
                    ' only. Processing continues after the message.
                    For Each locCSVFeatureOrOperation As ICSVFeature In locAllCSVFeaturesAndOperationsInExecutionOrderClone
                        Try
                            Dim locClsCSV_OPR As CSV_OPR = TryCast(locCSVFeatureOrOperation, CSV_OPR)
                            If locClsCSV_OPR IsNot Nothing Then
                                ' ------------------ TOLERANCE AND TEXT ---------------------------------------
                                If locClsCSV_OPR.CONSTorDISTFeature IsNot Nothing Then
                                    If locClsCSV_OPR.CONSTorDISTFeature.TG IsNot Nothing AndAlso locClsCSV_OPR.CONSTorDISTFeature.TG.IsMirroredAlready = False Then
                                        locClsCSV_OPR.CONSTorDISTFeature.TG.Mirror()
                                    End If
                                    Dim sCONSTorDISTFeatureNameMirrored As String = ClsCSVFeature.Get_MirroredFeatureID(locClsCSV_OPR.CONSTorDISTFeature.CSVFeatureName)
                                    If locClsCSV_OPR.CONSTorDISTFeature.TXT IsNot Nothing Then
                                        locClsCSV_OPR.CONSTorDISTFeature.TXT.Mirror(locClsCSV_OPR.CONSTorDISTFeature.CSVFeatureName, sCONSTorDISTFeatureNameMirrored)
                                    Else
                                        locClsCSV_OPR.CONSTorDISTFeature.TXT = New CSV_TXT
                                        locClsCSV_OPR.CONSTorDISTFeature.TXT.Items.Add("MP " & sCONSTorDISTFeatureNameMirrored)
                                    End If
                                End If

                                ' ---------------------- TOLERANCE text for CSVFeature with Id Consisting of OPR.id PLUS a consecutive letter


                                If locClsCSV_OPR.CSVFeature IsNot Nothing Then
                                    If locClsCSV_OPR.CSVFeature.TG IsNot Nothing AndAlso locClsCSV_OPR.CSVFeature.TG.IsMirroredAlready = False Then
                                        locClsCSV_OPR.CSVFeature.TG.Mirror()
                                    End If
                                    Dim sCSVFeatureNameMirrored As String = ClsCSVFeature.Get_MirroredFeatureID(locClsCSV_OPR.CSVFeature.CSVFeatureName)
                                    If locClsCSV_OPR.CSVFeature.TXT IsNot Nothing Then
                                        locClsCSV_OPR.CSVFeature.TXT.Mirror(locClsCSV_OPR.CSVFeature.CSVFeatureName, sCSVFeatureNameMirrored)
                                    Else
                                        locClsCSV_OPR.CSVFeature.TXT = New CSV_TXT
                                        locClsCSV_OPR.CSVFeature.TXT.Items.Add("MP " & sCSVFeatureNameMirrored)
                                    End If
                                End If

                                ' ---------------------- SetMember TOLERANCE and Text
                                For Each locClsCSVFeature In locClsCSV_OPR.FeatureInExecutionOrder
                                    If locClsCSVFeature IsNot Nothing Then
                                        If locClsCSVFeature.TG IsNot Nothing AndAlso locClsCSVFeature.TG.IsMirroredAlready = False Then
                                            locClsCSVFeature.TG.Mirror()
                                        End If
                                        Dim sCSVFeatureNameMirrored As String = ClsCSVFeature.Get_MirroredFeatureID(locClsCSVFeature.CSVFeatureName)
                                        If locClsCSVFeature.TXT IsNot Nothing Then
                                            locClsCSVFeature.TXT.Mirror(locClsCSVFeature.CSVFeatureName, sCSVFeatureNameMirrored)
                                        Else
                                            locClsCSVFeature.TXT = New CSV_TXT
                                            locClsCSVFeature.TXT.Items.Add("MP " & sCSVFeatureNameMirrored)
                                        End If
                                    End If
                                Next
                            Else
                                ' Plain features also get MST mirrored. When Orient holds exactly
                                ' one reference-plane match, the whole Orient string is replaced
                                ' by its mirrored ID.
                                Dim locClsCSVFeature As ClsCSVFeature = TryCast(locCSVFeatureOrOperation, ClsCSVFeature)
                                ' ---------------------- TOLERANCE and Text
                                If locClsCSVFeature IsNot Nothing Then
                                    If locClsCSVFeature.TG IsNot Nothing AndAlso locClsCSVFeature.TG.IsMirroredAlready = False Then
                                        locClsCSVFeature.TG.Mirror()
                                    End If
                                    Dim sCSVFeatureNameMirrored As String = ClsCSVFeature.Get_MirroredFeatureID(locClsCSVFeature.CSVFeatureName)
                                    If locClsCSVFeature.TXT IsNot Nothing Then
                                        locClsCSVFeature.TXT.Mirror(locClsCSVFeature.CSVFeatureName, sCSVFeatureNameMirrored)
                                    Else
                                        locClsCSVFeature.TXT = New CSV_TXT
                                        locClsCSVFeature.TXT.Items.Add("MP " & sCSVFeatureNameMirrored)
                                    End If
                                    ' ---------------- MST
                                    If locClsCSVFeature.MST IsNot Nothing Then
                                        locClsCSVFeature.MST.Mirror(locClsCSVFeature, sCSVFeatureNameMirrored)
                                    End If
                                    ' ---------------- SetOrientation
                                    If String.IsNullOrWhiteSpace(locClsCSVFeature.Orient) = False Then
                                        Dim locRegEx_VW_RefPlane As New System.Text.RegularExpressions.Regex(ProcessThePPCommands.SharedPattern.RegexPattern.PatternVW_RefPlane)
                                        Dim locMatchCollect As MatchCollection = locRegEx_VW_RefPlane.Matches(locClsCSVFeature.Orient)
                                        If locMatchCollect.Count = 1 Then
                                            locClsCSVFeature.Orient = ClsCSVFeature.Get_MirroredFeatureID(locClsCSVFeature.Orient)
                                        End If
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            MessageBox.Show(ex.Message, "Toleranz- und Textfelder umkehren", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        End Try
                    Next
                    dtEnd = Date.Now    ' For get the end time.

                    ts = dtEnd - dt

                    System.Diagnostics.Trace.WriteLine(String.Format("Time for Toleranz- und Textfelder umkehren: {0:mm\:ss}", ts))

                    dt = Date.Now

                    locStatusBarInfo.PGBMaximum = Me.AllCSVFeaturesAndOperationsInExecutionOrder.Count
                    locStatusBarInfo.HasAllDefined = True
                    ' "Create List With Mirrored Features"
                    locStatusBarInfo.Message = Localize.Activity.Activity_CreateListWithMirroredFeatures
                    locStatusBarInfo.IsIndeterminate = False

                    If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then
                        i_AsyncWorker.ReportProgress(1, locStatusBarInfo)
                        System.Windows.Forms.Application.DoEvents()
                    End If
                    ' The original execution list is walked by index while the copy is read at the
                    ' same index, so both must line up item for item. Items appended to the copy
                    ' during the loop lie past the bound, which VB fixes when the For starts. Each
                    ' original item is appended first, then any mirrored counterpart directly
                    ' after it.
                    For iIndexOfNewAllCSVFeaturesAndOperationsInExecutionOrder As Integer = 0 To Me.AllCSVFeaturesAndOperationsInExecutionOrder.Count - 1
                        Try
                            locAllCSVFeaturesAndOperationsInExecutionOrderTMP.Add(Me.AllCSVFeaturesAndOperationsInExecutionOrder.Item(iIndexOfNewAllCSVFeaturesAndOperationsInExecutionOrder))
                            If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then
                                i_AsyncWorker.ReportProgress(iIndexOfNewAllCSVFeaturesAndOperationsInExecutionOrder + 1, locStatusBarInfo)
                                If i_AsyncWorker.CancellationPending AndAlso e IsNot Nothing Then
                                    e.Cancel = True
                                    System.Diagnostics.Trace.WriteLine("ClsCSVFeatures - Create_TheExecutionOrderedLists() - e.Cancel = True")
                                    Exit Sub
                                End If
                            End If
                            Dim locCSVFeatureOrOperation As ICSVFeature = locAllCSVFeaturesAndOperationsInExecutionOrderClone(iIndexOfNewAllCSVFeaturesAndOperationsInExecutionOrder)
                            Select Case locCSVFeatureOrOperation.GetType.FullName
                                Case "Common.ProcessINSFile.ProcessINSFile.CSV_OPR"
                                    Dim locClsCSV_OPR As CSV_OPR = TryCast(locCSVFeatureOrOperation, CSV_OPR)
                                    ' The operation's CSVFeature is looked up again by name in
                                    ' this collection, which now holds the mirrored features too.
                                    locClsCSV_OPR.CSVFeature = FindCSVFeatureByName(locClsCSV_OPR.Name)
                                    ' Fehlende Symmetrische Punkte/Flächen/Profile erzeugen
                                    ' I.e. Mirrored OPR cointain only one point instead of at least 9 points for the 2 sets of a boring

                                    If locClsCSV_OPR.FeatureInExecutionOrder.Count = 1 AndAlso locClsCSV_OPR.Features.Count = 2 Then
                                        Dim locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_1 As ICSVFeature = FindCSVFeatureOrOPRByName(locClsCSV_OPR.Features.Item(1), Me.AllCSVFeaturesAndOperationsInExecutionOrder)
                                        If locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_1 Is Nothing Then
                                            Dim locAllCSVFeaturesAndOperationsInExecutionOrderClone_Item_1 As ICSVFeature = FindCSVFeatureOrOPRByName(locClsCSV_OPR.Features.Item(1), locAllCSVFeaturesAndOperationsInExecutionOrderClone)
                                            If locAllCSVFeaturesAndOperationsInExecutionOrderClone_Item_1 IsNot Nothing Then
                                                Dim locClsCSV_OPR_X As CSV_OPR = TryCast(locAllCSVFeaturesAndOperationsInExecutionOrderClone_Item_1, CSV_OPR)
                                                If locClsCSV_OPR_X IsNot Nothing Then
                                                    locClsCSV_OPR.FeatureInExecutionOrder.Add(locClsCSV_OPR_X.CSVFeature)
                                                End If
                                                Dim locClsCSVFeature_X As ClsCSVFeature = TryCast(locAllCSVFeaturesAndOperationsInExecutionOrderClone_Item_1, ClsCSVFeature)
                                                If locClsCSVFeature_X IsNot Nothing Then
                                                    locClsCSV_OPR.FeatureInExecutionOrder.Add(locClsCSVFeature_X)
                                                End If
                                            Else
                                                Dim locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_0 As ICSVFeature = FindCSVFeatureOrOPRByName(locClsCSV_OPR.Features.Item(0), Me.AllCSVFeaturesAndOperationsInExecutionOrder)
                                                If locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_0 IsNot Nothing Then
                                                    Dim locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_0_OPR As CSV_OPR = TryCast(locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_0, CSV_OPR)
                                                    If locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_0_OPR IsNot Nothing Then
                                                        Dim locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_0_Mirrored_OPR As CSV_OPR = Me.Mirror_OPR(locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_0_OPR)
                                                        If String.Equals(locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_0_Mirrored_OPR.Name, locClsCSV_OPR.Features.Item(1)) Then
                                                            locClsCSV_OPR.FeatureInExecutionOrder.Add(locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_0_Mirrored_OPR.CSVFeature)
                                                        End If
                                                    End If
                                                    Dim locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_0_CSVFeature As ClsCSVFeature = TryCast(locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_0, ClsCSVFeature)
                                                    If locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_0_CSVFeature IsNot Nothing Then
                                                        Dim locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_0_Mirrored_CSVFeature As ClsCSVFeature = Me.Mirror_CSVFeature(locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_0_CSVFeature)
                                                        If String.Equals(locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_0_Mirrored_CSVFeature.CSVFeatureName, locClsCSV_OPR.Features.Item(1)) Then
                                                            locClsCSV_OPR.FeatureInExecutionOrder.Add(locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_0_Mirrored_CSVFeature)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Else
                                            If locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_1 IsNot Nothing Then
                                                Dim locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_1_OPR As CSV_OPR = TryCast(locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_1, CSV_OPR)
                                                If locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_1_OPR IsNot Nothing Then
                                                    locClsCSV_OPR.FeatureInExecutionOrder.Add(locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_1_OPR.CSVFeature)
                                                End If
                                                Dim locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_1_CSVFeature As ClsCSVFeature = TryCast(locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_1, ClsCSVFeature)
                                                If locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_1_CSVFeature IsNot Nothing Then
                                                    locClsCSV_OPR.FeatureInExecutionOrder.Add(locAllCSVFeaturesAndOperationsInExecutionOrderTMP_Item_1_CSVFeature)
                                                End If
                                            End If
                                        End If
                                        ' The original operation just appended is replaced by its
                                        ' repaired counterpart from the copied list.
                                        locAllCSVFeaturesAndOperationsInExecutionOrderTMP(locAllCSVFeaturesAndOperationsInExecutionOrderTMP.Count - 1) = locClsCSV_OPR
                                    End If

                                    ' For an operation whose feature lies on a mirror layer, the
                                    ' operation stored under the mirrored ID in list_ClsCSV_OPR is
                                    ' appended right after it. If an OPR feature of that name
                                    ' already exists in this collection, the last appended entry
                                    ' is instead marked
                                    ' IsMarkedForMirrorButExistsAlreadyInCSVList. Only the first
                                    ' matching layer counts.
                                    For Each sLayer As String In Me.CSVSettings.MirrorLayers
                                        If locClsCSV_OPR.CSVFeature IsNot Nothing AndAlso String.Equals(locClsCSV_OPR.CSVFeature.Layer, sLayer) Then
                                            Dim locMirroredCSV_OPR As CSV_OPR = CSV_OPR.FindByID(ClsCSVFeature.Get_MirroredFeatureID((locClsCSV_OPR.Name)), list_ClsCSV_OPR)
                                            If Me.FindOPRFeatureByName(locMirroredCSV_OPR.Name) Is Nothing Then
                                                If locClsCSV_OPR.CONSTorDISTFeature IsNot Nothing Then
                                                    Dim locMirroredCSVFeature As CSV_OPR = CSV_OPR.FindByID(ClsCSVFeature.Get_MirroredFeatureID((locClsCSV_OPR.Name)),
                                                                                                            list_ClsCSV_OPR)
                                                    locAllCSVFeaturesAndOperationsInExecutionOrderTMP.Add(locMirroredCSVFeature)
                                                Else
                                                    locAllCSVFeaturesAndOperationsInExecutionOrderTMP.Add(locMirroredCSV_OPR)
                                                End If
                                            Else
                                                DirectCast(locAllCSVFeaturesAndOperationsInExecutionOrderTMP(locAllCSVFeaturesAndOperationsInExecutionOrderTMP.Count - 1), ICSVOPR).IsMarkedForMirrorButExistsAlreadyInCSVList = True
                                            End If
                                            Exit For
                                        End If
                                    Next
                                ' For a plain feature on a mirror layer, its mirrored feature is
                                ' taken from this collection when present. If the copy lacks it
                                ' too, the copy's version of the original is mirrored, added to
                                ' the copy so it is not made twice, and appended. If only the copy
                                ' holds it, nothing is appended.
                                Case "Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature"
                                    Dim locClsCSVFeature As ClsCSVFeature = TryCast(locCSVFeatureOrOperation, ClsCSVFeature)

                                    For Each sLayer As String In Me.CSVSettings.MirrorLayers
                                        If String.Equals(locClsCSVFeature.Layer, sLayer) Then
                                            Dim locMirroredFeatureName As String = Get_MirroredFeatureID(locClsCSVFeature.CSVFeatureName)
                                            Dim locMirroredFeature As ClsCSVFeature = Me.FindCSVFeatureByName(locMirroredFeatureName)
                                            If locMirroredFeature IsNot Nothing Then
                                                locAllCSVFeaturesAndOperationsInExecutionOrderTMP.Add(locMirroredFeature)
                                            Else
                                                Dim locMirroredFeature_fromCopy As ClsCSVFeature = Me.FindCSVFeatureByName(locMirroredFeatureName, locAllCSVFeaturesAndOperationsInExecutionOrderClone)
                                                If locMirroredFeature_fromCopy Is Nothing Then
                                                    Dim locMirroredClsCSVFeature As ClsCSVFeature = Me.Mirror_CSVFeature(Me.FindCSVFeatureByName(locClsCSVFeature.CSVFeatureName, locAllCSVFeaturesAndOperationsInExecutionOrderClone))
                                                    locAllCSVFeaturesAndOperationsInExecutionOrderClone.Add(locMirroredClsCSVFeature)
                                                    locAllCSVFeaturesAndOperationsInExecutionOrderTMP.Add(locMirroredClsCSVFeature)

                                                End If

                                            End If
                                        End If
                                    Next

                            End Select
                        Catch ex As Exception
                            ' A failure affects only the current index; the message names that
                            ' item's ID and the loop goes on with the next index.
                            MessageBox.Show(ex.Message & System.Environment.NewLine & System.Environment.NewLine & Me.AllCSVFeaturesAndOperationsInExecutionOrder.Item(iIndexOfNewAllCSVFeaturesAndOperationsInExecutionOrder).ID,
                                            "Create_TheExecutionOrderedLists() - For I As Integer = 0 To AllCSVFeaturesAndOperationsInExecutionOrder.Count - 1",
                                            MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        End Try
                    Next

                    ' The rebuilt list becomes the execution list as a new object.
                    Me.AllCSVFeaturesAndOperationsInExecutionOrder = locAllCSVFeaturesAndOperationsInExecutionOrderTMP

                    dtEnd = Date.Now    ' For get the end time.

                    ts = dtEnd - dt

                    System.Diagnostics.Trace.WriteLine(String.Format("Time for Create New List with Original and Mirrored Features: {0:mm\:ss}", ts))


                End If

                ' Back-links are set after mirroring, so mirrored members point to mirrored
                ' operations. A feature ordered by several operations keeps the last one in list
                ' order, and operations with IsBerechnungsElement set claim no features here.
                For Each locCSVFeatureOrOperation As ICSVFeature In Me.AllCSVFeaturesAndOperationsInExecutionOrder
                    Dim locClsCSV_OPR As CSV_OPR = TryCast(locCSVFeatureOrOperation, CSV_OPR)
                    If locClsCSV_OPR IsNot Nothing Then
                        If locClsCSV_OPR.IsBerechnungsElement = False Then
                            For Each locFeature As ClsCSVFeature In locClsCSV_OPR.FeatureInExecutionOrder
                                If locFeature IsNot Nothing AndAlso locFeature.IsMeasuredAsFeatureInsideAContourPoint Then
                                    locFeature.OPR = locClsCSV_OPR
                                End If
                            Next
                        End If
                    End If
                Next

                If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then
                    locStatusBarInfo.Message = "Mirror all CSV Features - Transfer OPR completed"
                    i_AsyncWorker.ReportProgress(1, locStatusBarInfo)
                End If

                ' Cleanup pass: EDGE and HOLE operations keep their members as sorted, while
                ' DIST-like operations get their ordered members rebuilt from their names against
                ' the final execution list.
                For Each locFeatureOrOperation As ICSVFeature In Me.AllCSVFeaturesAndOperationsInExecutionOrder
                    Dim locClsCSVFeature As ClsCSVFeature = TryCast(locFeatureOrOperation, ClsCSVFeature)
                    If locClsCSVFeature IsNot Nothing Then
                        If locClsCSVFeature.IppDmsFeature IsNot Nothing Then
                            If locClsCSVFeature.IppDmsFeature.IPESingle IsNot Nothing Then
                                Dim ippDmsFeature_CalculatedElement As Object = locClsCSVFeature.IppDmsFeature.IPESingle.CalculatedElement
                            End If
                        End If
                    End If
                    Dim locClsCSV_OPR As CSV_OPR = TryCast(locFeatureOrOperation, CSV_OPR)
                    Try
                        If locClsCSV_OPR IsNot Nothing Then

                            Dim locListOfCSVFeaturesOfOPR As New List(Of ClsCSVFeature)
                            Dim locListOfCSVFeaturesOfOPRToBeRemoved As New List(Of Integer)

                            Select Case locClsCSV_OPR.OperationType
                                Case "TELRILIN_EDGE", "TELRILIN_HOLE"
                                    ' OK CASE

                                Case "DIST", "DIST-C", "PLN", "TELRILIN_DIST_PT_3PT", "TELRILIN_REF", "TELRILIN_PROFILE",
                                "TELRILIN_DIST_PT_PLN", "TELRILIN_DIST_PT_2PT", "PITCH3", "PITCH4", "SPT", "SYM", "FRM",
                                "TELRILIN_POS_SQUARE", "ABS", "CUT", "PROJ"

                                    Dim locIndexOfFeatureInOPRToBeDeleted As Integer = -1

                                    ' Only names that Find_CSVFeatureByName resolves against the
                                    ' final execution list come back as ordered members.
                                    locClsCSV_OPR.FeatureInExecutionOrder.Clear()
                                    For Each sFeatureName As String In locClsCSV_OPR.Features
                                        Dim locMirroredFeature As ICSVFeature = Me.Find_CSVFeatureByName(sFeatureName, Me.AllCSVFeaturesAndOperationsInExecutionOrder)
                                        If locMirroredFeature IsNot Nothing Then
                                            locClsCSV_OPR.FeatureInExecutionOrder.Add(locMirroredFeature)
                                        End If
                                    Next

                                    ' A member found neither in the execution list nor in
                                    ' allCSVFeatureCommands loses its entry and its name from
                                    ' Features. Removal waits for a second loop because removing
                                    ' during the For Each would disturb the enumeration.
                                    For Each locElement As ClsCSVFeature In locClsCSV_OPR.FeatureInExecutionOrder
                                        locIndexOfFeatureInOPRToBeDeleted += 1
                                        If locElement IsNot Nothing Then
                                            If Me.FindCSVFeatureOrOPRByName(locElement.CSVFeatureName, Me.AllCSVFeaturesAndOperationsInExecutionOrder) Is Nothing AndAlso
                                                Me.FindCSVFeatureOrOPRByName(locElement.CSVFeatureName, Me.allCSVFeatureCommands) Is Nothing Then
                                                locListOfCSVFeaturesOfOPR.Add(locElement)
                                            End If
                                        Else
                                            '5-pkt adjusting spheres_2
                                            locListOfCSVFeaturesOfOPRToBeRemoved.Add(locIndexOfFeatureInOPRToBeDeleted)
                                        End If
                                    Next
                                    For Each locElement As ClsCSVFeature In locListOfCSVFeaturesOfOPR
                                        locClsCSV_OPR.FeatureInExecutionOrder.Remove(locElement)
                                        locClsCSV_OPR.Features.Remove(locElement.CSVFeatureName)
                                    Next
                                    For Each locCounter As Integer In locListOfCSVFeaturesOfOPRToBeRemoved
                                        locClsCSV_OPR.FeatureInExecutionOrder.RemoveAt(locCounter)
                                    Next
                                ' Other types, TELRILIN_ZZ and construction types among them, show
                                ' a message per operation. A failure for one operation is reported
                                ' with its name as caption, and the loop continues.
                                Case Else
                                    MessageBox.Show("Not yet supported Operation Type: " & locClsCSV_OPR.OperationType & System.Environment.NewLine & System.Environment.NewLine & locClsCSV_OPR.Name, "ClsCSVFeatures - Create_TheExecutionOrderedLists (4)",
                                                    MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            End Select

                        End If

                    Catch ex As Exception
                        MessageBox.Show(ex.Message,
                                        locClsCSV_OPR.Name,
                                        MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    End Try

                Next


                If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then
                    locStatusBarInfo.Message = "Mirror all CSV Features - Verify OPR"
                    i_AsyncWorker.ReportProgress(1, locStatusBarInfo)
                End If

                '26.10.2022
                dt = Date.Now ' For get the start time.

                ' Set grouping walks the execution list and emits either single items or CSV_SET
                ' objects holding consecutive items of the same set. CurrentSet and CurrentSetID
                ' hold the open set while the loop runs.
                Dim locNew_AllCSVFeaturesAndOperationsInExecutionOrderOrderedBySets_ICSVFeatures As New ICSVFeatures

                Dim CurrentSetID As String = String.Empty
                Dim CurrentSet As CSV_SET = Nothing
                locNew_AllCSVFeaturesAndOperationsInExecutionOrderOrderedBySets_ICSVFeatures.Clear()


                iCounter_Processed = 0
                locStatusBarInfo.PGBMaximum = Me.AllCSVFeaturesAndOperationsInExecutionOrder.Count

                If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then
                    locStatusBarInfo.Message = "Assigning the features and operations to sets"
                    i_AsyncWorker.ReportProgress(1, locStatusBarInfo)
                End If

                For Each locCSVFeatureOrOperation As ICSVFeature In Me.AllCSVFeaturesAndOperationsInExecutionOrder
                    If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then
                        i_AsyncWorker.ReportProgress(iCounter_Processed + 1, locStatusBarInfo)
                        If i_AsyncWorker.CancellationPending AndAlso e IsNot Nothing Then
                            e.Cancel = True
                            System.Diagnostics.Trace.WriteLine("ClsCSVFeatures - Create_TheExecutionOrderedLists() - e.Cancel = True")
                            Exit Sub
                        End If
                    End If
                    iCounter_Processed += 1

                    Dim localOPR As CSV_OPR = TryCast(locCSVFeatureOrOperation, CSV_OPR)
                    If localOPR IsNot Nothing Then
                        Select Case localOPR.OperationType
                            Case "TELRILIN_EDGE", "TELRILIN_HOLE"
                                ' For EDGE and HOLE operations, the names of the ordered members
                                ' are appended to Features before the scan, so the sorted points
                                ' also count for set membership.
                                For Each localCSVFeature In localOPR.FeatureInExecutionOrder
                                    localOPR.Features.Add(localCSVFeature.CSVFeatureName)
                                Next
                        End Select

                        Select Case localOPR.OperationType
                            Case "TELRILIN_EDGE", "TELRILIN_HOLE",
                                    "DIST", "PLN", "TELRILIN_DIST_PT_3PT", "TELRILIN_REF", "TELRILIN_PROFILE",
                                "TELRILIN_DIST_PT_PLN", "TELRILIN_DIST_PT_2PT", "PITCH3", "PITCH4", "SPT", "SYM", "FRM",
                                "TELRILIN_POS_SQUARE", "ABS", "CUT", "PROJ"

                                Dim containsMemberOfSet As Boolean = False

                                ' The first resolved member decides the placement, and
                                ' containsMemberOfSet then stops the scan. Unresolved names decide
                                ' nothing, so an operation whose names all fail to resolve is not
                                ' emitted into the grouped list.
                                For Each SetOrCSVFeaturerName As String In localOPR.Features
                                    If containsMemberOfSet Then Exit For

                                    Dim locCSVFeature As ClsCSVFeature = Me.FindCSVFeatureByName(SetOrCSVFeaturerName, AllCSVFeaturesAndOperationsInExecutionOrder)

                                    If locCSVFeature IsNot Nothing Then

                                        If locCSVFeature.IsSetMember Then
                                            localOPR.IsSetMember = True
                                            ' IndexOf returns 0 only for the first item of the
                                            ' list, which opens the first set from the member's
                                            ' ParentCSV_SET. Later, an operation joins the open
                                            ' set when the IDs match; otherwise
                                            ' Sub_SaveSetAndCreateNewSetIfNotYetPresent handles
                                            ' the switch to the member's set.
                                            If Me.AllCSVFeaturesAndOperationsInExecutionOrder.IndexOf(locCSVFeatureOrOperation) = 0 Then
                                                ' Neuer Start
                                                CurrentSet = New CSV_SET
                                                CurrentSet = locCSVFeature.ParentCSV_SET
                                                CurrentSet.OperationsOrFeatures.Add(localOPR)
                                                localOPR.ParentCSV_SET = CurrentSet
                                                CurrentSetID = locCSVFeature.ParentCSV_SET.ID
                                                containsMemberOfSet = True
                                            Else
                                                If String.Compare(locCSVFeature.ParentCSV_SET.ID, CurrentSetID) = 0 Then
                                                    CurrentSet.OperationsOrFeatures.Add(localOPR)
                                                    localOPR.ParentCSV_SET = CurrentSet
                                                    containsMemberOfSet = True
                                                Else
                                                    ' New Set
                                                    Sub_SaveSetAndCreateNewSetIfNotYetPresent(locCSVFeature, CurrentSetID, CurrentSet, locNew_AllCSVFeaturesAndOperationsInExecutionOrderOrderedBySets_ICSVFeatures)
                                                    localOPR.ParentCSV_SET = CurrentSet
                                                    containsMemberOfSet = True
                                                End If
                                            End If
                                        Else
                                            ' A member outside any set closes the open set. A
                                            ' non-empty set is emitted, a fresh empty set with an
                                            ' empty ID starts, and the operation is emitted on its
                                            ' own after the closed set.
                                            If CurrentSet IsNot Nothing Then
                                                If CurrentSet.OperationsOrFeatures.Count <> 0 Then
                                                    locNew_AllCSVFeaturesAndOperationsInExecutionOrderOrderedBySets_ICSVFeatures.Add(CurrentSet)
                                                    CurrentSet = New CSV_SET
                                                    CurrentSetID = String.Empty
                                                    containsMemberOfSet = True
                                                End If
                                            End If
                                            locNew_AllCSVFeaturesAndOperationsInExecutionOrderOrderedBySets_ICSVFeatures.Add(localOPR)
                                            containsMemberOfSet = True
                                        End If
                                    Else
                                        ' When a name does not resolve and the operation is
                                        ' already a set member, it takes the set of its own
                                        ' feature without being emitted. DIST-C, CUT, PROJ and
                                        ' TELRILIN_POS_SQUARE are not in this list.
                                        Select Case localOPR.OperationType
                                            Case "DIST", "PLN", "TELRILIN_DIST_PT_3PT", "TELRILIN_REF", "TELRILIN_PROFILE", "ABS",
                                                    "TELRILIN_DIST_PT_PLN", "TELRILIN_DIST_PT_2PT", "PITCH3", "PITCH4", "SPT", "SYM", "FRM"

                                                If localOPR.IsSetMember Then
                                                    If localOPR.CSVFeature IsNot Nothing AndAlso localOPR.CSVFeature.ParentCSV_SET IsNot Nothing Then
                                                        localOPR.ParentCSV_SET = localOPR.CSVFeature.ParentCSV_SET
                                                    End If
                                                End If

                                        End Select
                                    End If
                                Next

                            ' Types not listed above, such as DIST-C, TELRILIN_ZZ or construction
                            ' types like PT, show this message and are not emitted into the
                            ' grouped list.
                            Case Else
                                MessageBox.Show("Not yet supported Operation Type: " & localOPR.OperationType & System.Environment.NewLine & System.Environment.NewLine & localOPR.Name, "ClsCSVFeatures - Create_TheExecutionOrderedLists (5)",
                                                    MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        End Select
                    End If

                    Dim locClsCSVFeatureItem As ClsCSVFeature = TryCast(locCSVFeatureOrOperation, ClsCSVFeature)

                    If locClsCSVFeatureItem IsNot Nothing Then

                        ' Features follow the same rules as operations. Example: [F1 in S1, F2 in
                        ' S1, F3 in no set, F4 in S2]. F1 opens S1, F2 joins, F3 emits S1 and then
                        ' itself, and F4 goes to Sub_SaveSetAndCreateNewSetIfNotYetPresent because
                        ' S2 differs from the now empty current ID.
                        If locClsCSVFeatureItem.IsSetMember Then
                            If Me.AllCSVFeaturesAndOperationsInExecutionOrder.IndexOf(locCSVFeatureOrOperation) = 0 Then
                                ' Neuer Start
                                CurrentSet = New CSV_SET
                                CurrentSet = locClsCSVFeatureItem.ParentCSV_SET
                                CurrentSet.OperationsOrFeatures.Add(locClsCSVFeatureItem)
                                CurrentSetID = locClsCSVFeatureItem.ParentCSV_SET.ID
                            Else
                                If String.Compare(locClsCSVFeatureItem.ParentCSV_SET.ID, CurrentSetID) = 0 Then
                                    CurrentSet.OperationsOrFeatures.Add(locClsCSVFeatureItem)
                                Else
                                    ' New Set
                                    Sub_SaveSetAndCreateNewSetIfNotYetPresent(locClsCSVFeatureItem, CurrentSetID, CurrentSet, locNew_AllCSVFeaturesAndOperationsInExecutionOrderOrderedBySets_ICSVFeatures)
                                End If
                            End If
                        Else
                            If CurrentSet IsNot Nothing Then
                                If CurrentSet.OperationsOrFeatures.Count <> 0 Then
                                    locNew_AllCSVFeaturesAndOperationsInExecutionOrderOrderedBySets_ICSVFeatures.Add(CurrentSet)
                                    CurrentSet = New CSV_SET
                                    CurrentSetID = String.Empty
                                End If
                            End If
                            locNew_AllCSVFeaturesAndOperationsInExecutionOrderOrderedBySets_ICSVFeatures.Add(locClsCSVFeatureItem)
                        End If
                    End If

                Next

                ' The set still open at the end is emitted only when it is non-empty and no set
                ' with its ID is already in the grouped list.
                If CurrentSet IsNot Nothing AndAlso CurrentSet.OperationsOrFeatures.Count <> 0 Then
                    If Me.FindSetByID(CurrentSet.ID, locNew_AllCSVFeaturesAndOperationsInExecutionOrderOrderedBySets_ICSVFeatures) Is Nothing Then
                        locNew_AllCSVFeaturesAndOperationsInExecutionOrderOrderedBySets_ICSVFeatures.Add(CurrentSet)
                    End If
                End If

                dtEnd = Date.Now    ' For get the end time.

                ts = dtEnd - dt

                System.Diagnostics.Trace.WriteLine(String.Format("Time for Assigning the features and operations to sets: {0:mm\:ss}", ts))


                ' The grouped list is stored in its own property; the execution list itself stays
                ' flat.
                Me.AllCSVFeaturesAndOperationsInExecutionOrderOrderedBySets = locNew_AllCSVFeaturesAndOperationsInExecutionOrderOrderedBySets_ICSVFeatures


                For Each csvFeatureOrOPR As ICSVFeature In Me.AllCSVFeaturesAndOperationsInExecutionOrder
                    'Retreive the sOrientFeatureName
                    Dim locCSVFeature As ClsCSVFeature = TryCast(csvFeatureOrOPR, ClsCSVFeature)
                    If locCSVFeature Is Nothing Then
                        Dim locCSV_OPR As CSV_OPR = TryCast(csvFeatureOrOPR, CSV_OPR)
                        If locCSV_OPR IsNot Nothing Then
                            locCSVFeature = locCSV_OPR.CSVFeature
                        End If
                    End If
                    ' For each feature, or the main feature of each operation, an Orient holding
                    ' exactly one reference-plane match has that text looked up in
                    ' AllPlaneFeatures, which after mirroring holds the mirrored planes too. A hit
                    ' becomes SectionCutPlane; a miss leaves it unchanged.
                    If locCSVFeature IsNot Nothing AndAlso String.IsNullOrWhiteSpace(locCSVFeature.Orient) = False Then
                        Dim locRegEx_VW_RefPlane As New System.Text.RegularExpressions.Regex(ProcessThePPCommands.SharedPattern.RegexPattern.PatternVW_RefPlane)
                        Dim locMatchCollect As MatchCollection = locRegEx_VW_RefPlane.Matches(locCSVFeature.Orient)
                        If locMatchCollect.Count = 1 Then
                            Dim locMatch As Match = locMatchCollect.Item(0)
                            Dim sOrientFeatureName As String = locMatch.Value
                            Dim locSubstitute As ClsCSVFeature = Nothing
                            locSubstitute = Me.FindCSVFeatureByName(sOrientFeatureName, Me.AllPlaneFeatures)
                            If locSubstitute IsNot Nothing Then
                                locCSVFeature.SectionCutPlane = locSubstitute
                            End If
                        End If
                    End If

                Next

                locStatusBarInfo.PGBMaximum = Me.AllCSVFeaturesAndOperationsInExecutionOrder.Count
                locStatusBarInfo.Message = Localize.Activity.Activity_UnterstützteElementeSuchen
                ' "Unterstützte Elemente suchen"

                If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then
                    i_AsyncWorker.ReportProgress(1, locStatusBarInfo)
                    System.Windows.Forms.Application.DoEvents()
                End If

                iCounter_Processed = 0

                For Each locCSVFeatureOrOperation As ICSVFeature In Me.AllCSVFeaturesAndOperationsInExecutionOrder
                    If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then
                        i_AsyncWorker.ReportProgress(iCounter_Processed + 1, locStatusBarInfo)
                        If i_AsyncWorker.CancellationPending AndAlso e IsNot Nothing Then
                            e.Cancel = True
                            System.Diagnostics.Trace.WriteLine("ClsCSVFeatures - Create_TheExecutionOrderedLists() - e.Cancel = True")
                            Exit Sub
                        End If
                    End If
                    iCounter_Processed += 1

                    Dim locCSVFeatureOrOperationName = String.Empty


                    Dim locCSV_OPR As CSV_OPR = Nothing
                    Dim locCSVFeature As ClsCSVFeature = Nothing
                    locCSV_OPR = TryCast(locCSVFeatureOrOperation, CSV_OPR)
                    ' Unsupported items are gathered from the flat list through
                    ' IsFeatureSupported. The target list is not cleared in this method, so it
                    ' grows over repeated calls.
                    If locCSV_OPR IsNot Nothing Then
                        If locCSV_OPR.IsFeatureSupported = False Then
                            Me.allNotYetSupportedFeaturesAndOperations.Add(locCSV_OPR)
                        End If
                    End If

                    locCSVFeature = TryCast(locCSVFeatureOrOperation, ClsCSVFeature)
                    If locCSVFeature IsNot Nothing Then
                        locCSVFeatureOrOperationName = locCSVFeature.CSVFeatureName
                        If locCSVFeature.IsFeatureSupported = False Then
                            Me.allNotYetSupportedFeaturesAndOperations.Add(locCSVFeature)
                        End If
                    End If
                Next

                Dim new_ICSVFeatures As New ICSVFeatures
                Dim new_ICSVFeatures_In_PPOrder As New ICSVFeatures

                ' For an IppDMS import, the list from CreateListOfIppDMSFeaturesInPPOrder replaces
                ' the execution list unless it returns Nothing, in which case the grouped-stage
                ' list stays.
                If Me.IsIppDMSImport Then

                    ' Added isIppDMSImport
                    new_ICSVFeatures_In_PPOrder = Me.CreateListOfIppDMSFeaturesInPPOrder(i_AsyncWorker)
                    If new_ICSVFeatures_In_PPOrder IsNot Nothing Then
                        Me.AllCSVFeaturesAndOperationsInExecutionOrder = new_ICSVFeatures_In_PPOrder
                    End If
                Else

                    ' Otherwise two orderings run in sequence. The RMEAS-order list is assigned
                    ' first, so it is the current list while Get_TheSortedFeaturesInThePPOrderList
                    ' runs, and that method's result is what remains.
                    new_ICSVFeatures = Me.Get_ListOfFeaturesInRMEASOrder
                    Me.AllCSVFeaturesAndOperationsInExecutionOrder = new_ICSVFeatures

                    new_ICSVFeatures_In_PPOrder = Me.Get_TheSortedFeaturesInThePPOrderList(i_AsyncWorker)
                    Me.AllCSVFeaturesAndOperationsInExecutionOrder = new_ICSVFeatures_In_PPOrder

                End If

                ' IsWrittenAlready is reset on every item of the final list, so no item starts out
                ' marked as written.
                For Each csvFeatureOrOPR As ICSVFeature In Me.AllCSVFeaturesAndOperationsInExecutionOrder
                    Dim locCSV_OPR As CSV_OPR = TryCast(csvFeatureOrOPR, CSV_OPR)
                    If locCSV_OPR IsNot Nothing Then
                        locCSV_OPR.IsWrittenAlready = False
                    End If
                    Dim locClsCSVFeature As ClsCSVFeature = TryCast(csvFeatureOrOPR, ClsCSVFeature)
                    If locClsCSVFeature IsNot Nothing Then
                        locClsCSVFeature.IsWrittenAlready = False
                    End If
                Next



                If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then
                    locStatusBarInfo.Message = "Create_TheExecutionOrderedLists - Done"
                    i_AsyncWorker.ReportProgress(1, locStatusBarInfo)
                    System.Windows.Forms.Application.DoEvents()
                End If


                Dim dtEndX As DateTime = Date.Now    ' For get the end time.

                Dim tsX As TimeSpan = dtEndX - dtStart

                ' Total duration since dtStart, formatted as minutes and seconds.
                System.Diagnostics.Trace.WriteLine(String.Format("Time for Function {1}: {0:mm\:ss}", tsX, FUNCTION_NAME))


            Catch ex As Exception
                ' An exception not caught inside a stage ends the method here with a message box.
                ' Nothing is rethrown and e.Cancel stays unset, so the worker completes as if
                ' normally while the later stages are skipped.
                MessageBox.Show(ex.Message, sFunctionIdentfier, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

    End Class

End Namespace
