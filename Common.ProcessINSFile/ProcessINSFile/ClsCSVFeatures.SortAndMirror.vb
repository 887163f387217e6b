' Orders the features and operations read from an ins file into the sequences a measurement
' program needs, and builds mirrored copies of single features. The ordering methods walk a source
' list in execution order and build a fresh ICSVFeatures list. They mostly append an element only
' when it is not already present, by instance or by name, so the first placement of an element
' wins. Referenced or source elements go ahead of the element that needs them:
' TELRILIN_MEASURE_REF targets, operands of calculated IppDms elements, and the member features of
' operations. Flags set here stay on the elements themselves: IsWrittenAlready, IsReferencedByZZ,
' ReferencedZZCSVFeatures and DependentIppFeatureInExecOrderDictionary. Failures are shown in a
' message box rather than thrown, and most methods then return the list built so far.
Option Explicit On

Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Globalization
Imports Common.BasisKlassen
Imports Common.CommonEnumerations
Imports IppDMSServiceLibraryNS.IppDmsNS
Imports Common.Localization
Imports IppDMSServiceLibraryNS.IppDMSwh

Namespace ProcessINSFile
    Partial Public Class ClsCSVFeatures
        Inherits ObservableCollection(Of ClsCSVFeature)
        '====================================================================================================================================================
        ' Zweck:        Klasse, um eine Liste aller in einer ins-Datei enthaltenen Features und OPRs einzulesen und ihnen unter Berücksichtigung
        '               der enthaltenen TELRILIN_ZZ-Messstrategien eine Reihenfolge zu geben
        '====================================================================================================================================================

#Region "Variablendefinition"

        ' Klassenname

#End Region ' Variablendefinition

#Region "Properties"
#End Region

#Region "Ausgabe der in PP-Reihenfolge sortierten Feature-Liste"
        ''' <summary>
        ''' Orders the features so that every feature named in a TELRILIN_MEASURE_REF value comes before
        ''' the feature naming it, following chains of references. Otherwise the input order is
        ''' kept. On an exception the list built so far is returned.
        ''' </summary>
        Private Function Get_ListOfFeaturesInRMEASOrder() As ICSVFeatures

            Dim ListOfFeaturesInRMEASOrder As ICSVFeatures
            ListOfFeaturesInRMEASOrder = New ICSVFeatures

            Try
                Dim CSV_OPR As ICSVFeature
                Dim NewListToInsert As List(Of ICSVFeature)
                Dim CSVFeature As ClsCSVFeature

                ' Each element is visited once in execution order. Its chain of referenced
                ' elements is built in NewListToInsert and appended first, and the element itself
                ' goes last.
                For Each CSV_OPR In AllCSVFeaturesAndOperationsInExecutionOrder
                    NewListToInsert = New List(Of ICSVFeature)

                    Dim strMeasureRefValue As String = String.Empty

                    ' When GetCSVFeature yields Nothing, the reference value stays empty and the
                    ' element is treated as referring to nothing.
                    CSVFeature = CSV_OPR.GetCSVFeature()
                    If CSVFeature IsNot Nothing Then
                        strMeasureRefValue = CSVFeature.GetTELRILIN_MEASURE_REF
                    End If

                    'Inserted?
                    If String.IsNullOrEmpty(strMeasureRefValue) Then
                        ' An element without a reference may already have been pulled in by an
                        ' earlier element's chain. It is then not added again: it falls through,
                        ' the loop below ends at once, and nothing further is appended.
                        If ListOfFeaturesInRMEASOrder.IndexOf(CSV_OPR) = -1 Then
                            'Alles was kein Wert in TELRILIN_MEASURE_REF hat, wird so eingefügt
                            ListOfFeaturesInRMEASOrder.Add(CSV_OPR)
                            Continue For
                        End If
                    End If

                    ' Follows the chain of references name by name, and Insert(0) puts each
                    ' further target in front, so the deepest target comes first. For A→B→C with C
                    ' unreferenced, NewListToInsert becomes [B] and then [C, B], and the final
                    ' order is C, B, A.
                    Do Until (String.IsNullOrEmpty(strMeasureRefValue))
                        Dim NewFeatureToInsert As ICSVFeature = FindCSVFeatureOrOPRByName(strMeasureRefValue, AllCSVFeaturesAndOperationsInExecutionOrder)

                        If NewFeatureToInsert IsNot Nothing Then

                            ' A name met twice in one chain ends the walk. For A→B→A the list
                            ' becomes [A, B] and then stops at B, so a circular reference cannot
                            ' loop forever.
                            If NewListToInsert.IndexOf(NewFeatureToInsert) = -1 Then

                                NewListToInsert.Insert(0, NewFeatureToInsert)

                                Dim NextCSVFeature As ClsCSVFeature = NewFeatureToInsert.GetCSVFeature()
                                strMeasureRefValue = If(NextCSVFeature IsNot Nothing, NextCSVFeature.GetTELRILIN_MEASURE_REF(), String.Empty)
                            Else
                                Exit Do
                            End If
                        Else
                            ' A name that matches no element stops the chain, and the targets
                            ' found so far are still placed.
                            Exit Do
                        End If

                    Loop

                    'Neue Liste einfügen
                    For Each newITEMS As ICSVFeature In NewListToInsert
                        ' Targets already placed by an earlier chain keep their first position and
                        ' are not moved.
                        If ListOfFeaturesInRMEASOrder.IndexOf(newITEMS) = -1 Then
                            ListOfFeaturesInRMEASOrder.Add(newITEMS)
                        End If
                    Next

                    'Zum Schluss immer den Meßstrategie-Aufruf
                    If ListOfFeaturesInRMEASOrder.IndexOf(CSV_OPR) = -1 Then
                        ListOfFeaturesInRMEASOrder.Add(CSV_OPR)
                    End If

                Next

                Return ListOfFeaturesInRMEASOrder
            Catch ex As Exception
                Windows.MessageBox.Show(ex.Message, NameOf(Get_ListOfFeaturesInRMEASOrder), Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
            Finally
            End Try

            Return ListOfFeaturesInRMEASOrder

        End Function
#End Region ' Ausgabe der in PP-Reihenfolge sortierten Feature-Liste

#Region "Arbeitsvorschrift für Maschinen zur Prüfung zusammenstellen"
        ''' <summary>
        ''' Erstellt die Feature-Liste in Ausführungsreihenfolge, wobei die Elemente, aus denen ein Element berechnet wird, vor diesem eingefügt werden.
        ''' </summary>
        ''' <param name="_AsyncWorker"></param>
        ''' <returns></returns>
        ''' <remarks>Klasse: ClsCSVFeatures;  Modul_1: Abwachung\CSVImportClasses</remarks>
        Private Function CreateListOfIppDMSFeaturesInPPOrder(ByRef _AsyncWorker As BackgroundWorker) As ICSVFeatures
            ' Stays Nothing unless the loop finishes, so any exception makes the method return
            ' Nothing rather than a partial list.
            Dim ListOfFeaturesAndOPRinPPOrder As ICSVFeatures = Nothing

            Dim ProcedureName As String = String.Format("{0} - {1}", ConstClassName, NameOf(CreateListOfIppDMSFeaturesInPPOrder))
            Dim CSVFeatureID As String = String.Empty

            Try

                Dim ListOfFeaturesInExecOrder As ICSVFeatures = New ICSVFeatures

                Dim Zaehler As Integer = 0

                ' PGBMaximum is the element count, so the progress reports map Zaehler onto the
                ' full bar.
                Dim mStatusbarInfo As New ClsStatusBarInfo With {
                        .PGBMaximum = AllCSVFeaturesAndOperationsInExecutionOrder.Count,
                        .Message = "Sorting all features and operations in the execution order",
                        .IsIndeterminate = False,
                        .HasAllDefined = True
                    }

                ' Maps IppDms uuids to features so the recursive pass can resolve calculation
                ' operands. DirectCast and Dictionary.Add require every element to be a
                ' ClsCSVFeature with an IppDmsFeature and a distinct uuid. An operation element or
                ' a repeated uuid raises an exception here, which ends the method with Nothing.
                Dim ListOfCSVFeaturesInExecOrder As New Dictionary(Of String, ClsCSVFeature)
                For Each CSVFeature As ICSVFeature In AllCSVFeaturesAndOperationsInExecutionOrder
                    Dim ippfeat As IppDmsFeature = DirectCast(CSVFeature, ClsCSVFeature).IppDmsFeature()
                    ListOfCSVFeaturesInExecOrder.Add(ippfeat.SystemID.uuid, DirectCast(CSVFeature, ClsCSVFeature))
                Next

                Dim _FormstarFeatures As New Dictionary(Of String, ClsCSVFeature)

                For Each CSVFeature As ICSVFeature In AllCSVFeaturesAndOperationsInExecutionOrder

                    Zaehler += 1
                    ' Declared outside the Try so the message box can name the feature being
                    ' processed when an exception occurs.
                    CSVFeatureID = CSVFeature.ID

                    mStatusbarInfo.ReportProgressAbsoluteInUpdateInterval(_AsyncWorker, Zaehler, AllCSVFeaturesAndOperationsInExecutionOrder.Count)

                    ' Elements already pulled in as operands of an earlier feature are skipped,
                    ' because the recursive pass adds to this same list.
                    If ListOfFeaturesInExecOrder.IndexOf(CSVFeature) = -1 Then

                        Dim ClsCSVFeature As ClsCSVFeature = TryCast(CSVFeature, ClsCSVFeature)
                        ' Turns a missing feature or IppDmsFeature into an exception with a
                        ' readable message instead of a null dereference further on.
                        If ClsCSVFeature Is Nothing Then Throw New Exception("CSVFeature Is Nothing")

                        Dim IppFeature As IppDmsFeature = ClsCSVFeature.IppDmsFeature
                        If IppFeature Is Nothing Then Throw New Exception("IppDmsFeature Is Nothing")

                        Dim _ID As String = IppFeature.SystemID.uuid
                        Dim ippdmsFeatureTypeName As String = IppFeature.IPE.GetType.Name

                        Select Case ippdmsFeatureTypeName
                            Case "IPE_RoundHole"
                            Case "IPE_Group"
                            Case "IPE_SurfacePoint"
                            Case "IPE_CutPoint"
                            Case "IPE_OblongHole"
                            Case "IPE_SymmetricPoint"
                            Case "IPE_Angle"
                            Case "IPE_Line"
                        End Select


                        ' The feature is passed both as the outermost IppDmsFeature and as the
                        ' current feature. The recursion appends its operands and then the feature
                        ' itself to ListOfFeaturesInExecOrder.
                        CreateFeatureListInExecutionOrderRecursive(ClsCSVFeature.IppDmsFeature, ClsCSVFeature, IppDmsPlan, ListOfCSVFeaturesInExecOrder, ListOfFeaturesInExecOrder)

                    End If
                Next

                ListOfFeaturesAndOPRinPPOrder = ListOfFeaturesInExecOrder

            Catch ex As Exception
                Windows.MessageBox.Show($"{ex.Message}{Environment.NewLine}{Environment.NewLine}Feature ID = {CSVFeatureID}", ProcedureName, Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
            Finally
            End Try

            Return ListOfFeaturesAndOPRinPPOrder

        End Function

        ''' <summary>
        ''' Appends the operands of a calculated element and then the element itself, and collects
        ''' the IppDms elements each feature depends on into
        ''' DependentIppFeatureInExecOrderDictionary. _MainIppDmsFeature stays the feature the
        ''' outermost call started with, while _CSVFeature changes per level, so dependencies found
        ''' at any depth are merged into the outermost feature's dictionary. Only IPE_Single
        ''' elements flagged CalculatedElement have operands; any other element is just appended.
        ''' </summary>
        Public Sub CreateFeatureListInExecutionOrderRecursive(_MainIppDmsFeature As IppDMSServiceLibraryNS.IppDMSwh.IppDmsFeature, _CSVFeature As ClsCSVFeature, _IppDmsPlan As IppDMSServiceLibraryNS.IppDMSwh.IPlan, _DictionaryCSVFeatures As Dictionary(Of String, ClsCSVFeature), ByRef _ListOfFeaturesAndOPRinPPOrder As ICSVFeatures)

            Dim ProcedureName As String = String.Format("{0} - {1}", ConstClassName, NameOf(CreateFeatureListInExecutionOrderRecursive))

            Dim CSVFeature As ClsCSVFeature,
                MainIppDmsFeature As IppDMSServiceLibraryNS.IppDMSwh.IppDmsFeature,
                DictionaryCSVFeatures As Dictionary(Of String, ClsCSVFeature),
                ListOfFeaturesAndOPRinPPOrder As ICSVFeatures

            Dim _IPE_Single As IPE_Single
            Dim id As String

            Try

                CSVFeature = _CSVFeature
                MainIppDmsFeature = CSVFeature.IppDmsFeature
                Dim _IPE As IppDMSServiceLibraryNS.IppDmsNS.IPE = MainIppDmsFeature.IPE
                DictionaryCSVFeatures = _DictionaryCSVFeatures
                ListOfFeaturesAndOPRinPPOrder = _ListOfFeaturesAndOPRinPPOrder

                _IPE_Single = TryCast(_IPE, IPE_Single)

                If _IPE_Single IsNot Nothing Then
                    id = _IPE_Single.SystemID.uuid

                    If _IPE_Single.CalculatedElement Then
                        ' Created on the current feature only when needed. In nested calls this is
                        ' the operand's IppDmsFeature, which is why the merge below checks for
                        ' Nothing.
                        If MainIppDmsFeature.DependentIppFeatureInExecOrderDictionary Is Nothing Then MainIppDmsFeature.DependentIppFeatureInExecOrderDictionary = New Dictionary(Of String, IppDMSServiceLibraryNS.IppDmsNS.IPE)

                        For Each Calc As IppDMSServiceLibraryNS.IppDmsNS.Calculation_NominalElement In _IPE_Single.Calculation_NominalElement

                            For Each op In Calc.Operand
                                ' Only the first geometric reference of each operand is used, and
                                ' its uuid is the key into the dictionary built by the caller.
                                ' Operands whose uuid is not in that dictionary are ignored.
                                id = op.IPE_Geometric_ref(0).uuid

                                Dim FoundCSVFeature As ClsCSVFeature = Nothing

                                If DictionaryCSVFeatures.TryGetValue(id, FoundCSVFeature) Then

                                    ' The operand is appended before recursing into it, so its own
                                    ' operands follow it. When X (calculated from Y, which is
                                    ' calculated from Z) is reached before Y and Z, the list
                                    ' becomes Y, Z, X.
                                    If ListOfFeaturesAndOPRinPPOrder.IndexOf(FoundCSVFeature) = -1 Then
                                        ListOfFeaturesAndOPRinPPOrder.Add(FoundCSVFeature)
                                    End If

                                    ' The recursion uses the operand as the current feature but
                                    ' keeps the outermost feature as the merge target.
                                    CreateFeatureListInExecutionOrderRecursive(_MainIppDmsFeature, FoundCSVFeature, _IppDmsPlan, DictionaryCSVFeatures, ListOfFeaturesAndOPRinPPOrder)

                                    ' After the recursion, the operand's collected dependencies
                                    ' are copied into the outermost feature's dictionary, and the
                                    ' operand records itself under its own uuid. Assigning through
                                    ' the indexer overwrites existing keys instead of throwing on
                                    ' them.
                                    If FoundCSVFeature.IppDmsFeature.DependentIppFeatureInExecOrderDictionary IsNot Nothing Then
                                        For Each item As KeyValuePair(Of String, IPE) In FoundCSVFeature.IppDmsFeature.DependentIppFeatureInExecOrderDictionary
                                            _MainIppDmsFeature.DependentIppFeatureInExecOrderDictionary(item.Key) = item.Value
                                        Next
                                        FoundCSVFeature.IppDmsFeature.DependentIppFeatureInExecOrderDictionary(id) = FoundCSVFeature.IppDmsFeature
                                    End If
                                    ' A uuid is recorded once per feature, even when several
                                    ' operands or features refer to one element.
                                    MainIppDmsFeature.DependentIppFeatureInExecOrderDictionary(id) = FoundCSVFeature.IppDmsFeature
                                End If
                            Next

                        Next

                    End If

                End If

                ' Appended last, after all operands found at this level.
                If ListOfFeaturesAndOPRinPPOrder.IndexOf(CSVFeature) = -1 Then
                    ' einfügen:
                    ListOfFeaturesAndOPRinPPOrder.Add(CSVFeature)
                End If

            Catch ex As Exception
                ' An exception aborts only the current level, and the caller's loop continues with
                ' its next operand.
                Windows.MessageBox.Show(ex.Message, ProcedureName, Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
            Finally
            End Try
        End Sub

        ''' <summary>
        ''' Liefert die ICSVFeatures-Liste, welche die ClsCSVfeatures und CSV_ops in PP-Reihenfolge enthält.
        ''' </summary>
        ''' <returns>
        ''' ICSVFeatures
        ''' </returns>
        ''' <remarks>Klasse: ClsCSVFeatures;  Modul_1: Abwachung\CSVImportClasses</remarks>
        Private Function Get_TheSortedFeaturesInThePPOrderList(ByRef i_AsyncWorker As BackgroundWorker) As ICSVFeatures
            Dim TheSortedFeaturesAndOperationsInPPOrder As ICSVFeatures = Nothing
            Dim ListOfFeaturesAndOPRinPPOrder As New ICSVFeatures
            Dim ProcedureName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, NameOf(Get_TheSortedFeaturesInThePPOrderList))
            Dim CSVFeatureID As String = String.Empty

            Try
                Dim Zaehler As Integer = 0
                Dim mStatusbarInfo As New ClsStatusBarInfo With {
                        .PGBMaximum = AllCSVFeaturesAndOperationsInExecutionOrder.Count,
                        .Message = "Sorting all features and operations in the execution order",
                        .IsIndeterminate = False,
                        .HasAllDefined = True
                    }

                '### 23.06.2014 : neue Version, sollte sich auch um Operationties kümmern, die nur aufgesetzt sind.
                For Each CSVFeature As ICSVFeature In AllCSVFeaturesAndOperationsInExecutionOrder
                    ' Progress is reported only while the worker is running, and the value is the
                    ' 1-based position of the element.
                    If ((i_AsyncWorker IsNot Nothing) AndAlso (i_AsyncWorker.IsBusy)) Then i_AsyncWorker.ReportProgress(Zaehler + 1, mStatusbarInfo)

                    Zaehler += 1
                    CSVFeatureID = CSVFeature.ID
                    ' Only FBHE_AW and FBHL_AW build an ordering. For every other operation the
                    ' loop adds nothing and an empty list is returned.
                    Select Case Me.Operation
                        Case ENUM_OPERATION.FBHE_AW, ENUM_OPERATION.FBHL_AW
                            ' IsWrittenAlready is set whenever an element is appended here.
                            ' Elements placed earlier as members or references of another element
                            ' are therefore skipped when their own turn comes.
                            If (Not CSVFeature.IsWrittenAlready) AndAlso (ListOfFeaturesAndOPRinPPOrder.IndexOf(CSVFeature) = -1) Then
                                ' Dispatch uses the runtime type name, so only elements whose
                                ' class is exactly CSV_OPR or ClsCSVFeature are placed; others are
                                ' left out of the result.
                                Select Case CSVFeature.GetType().Name

                                    Case "CSV_OPR"
                                        Dim CSVOperation As CSV_OPR = TryCast(CSVFeature, CSV_OPR)

                                        'Nur Operationen vearbeiten
                                        If Not (CSVOperation.OperationType.StartsWith("TELRILIN_")) Then
                                            ' TELRILIN_ operations skip member processing and are
                                            ' only appended below. PLN operations add no members.
                                            Select Case CSVOperation.OperationType
                                                Case "PLN"
                                                    Exit Select
                                                ' For these operation types, the member features are
                                                ' placed before the operation itself.
                                                Case "DIST", "SYM", "FRM", "SPT"

                                                    For Each ClsCSVFeature As ClsCSVFeature In CSVOperation.FeatureInExecutionOrder
                                                        If ClsCSVFeature IsNot Nothing Then
                                                            ' Ordinary members are appended by instance when
                                                            ' their name occurs in the full list but not yet in
                                                            ' the result. Symmetry-point members and members
                                                            ' measured inside a contour point take the branch
                                                            ' below.
                                                            If (Not ClsCSVFeature.IsSymmetriepunktFeature) AndAlso (Not ClsCSVFeature.IsMeasuredAsFeatureInsideAContourPoint) Then
                                                                Dim lok_CSVFeature As ClsCSVFeature = FindCSVFeatureOrOPRByName(ClsCSVFeature.CSVFeatureName, AllCSVFeaturesAndOperationsInExecutionOrder)
                                                                If lok_CSVFeature IsNot Nothing Then
                                                                    ' The name comparison keeps a second feature with
                                                                    ' the same name out of the list even when it is a
                                                                    ' different instance.
                                                                    If (FindCSVFeatureOrOPRByName(ClsCSVFeature.CSVFeatureName, ListOfFeaturesAndOPRinPPOrder) Is Nothing) Then
                                                                        ListOfFeaturesAndOPRinPPOrder.Add(ClsCSVFeature)
                                                                        ClsCSVFeature.IsWrittenAlready = True
                                                                    End If
                                                                End If
                                                            Else
                                                                ' For symmetry-point and contour-point members, the
                                                                ' element of that name in the full list is used, and
                                                                ' that element may be an operation rather than a
                                                                ' feature.
                                                                Dim FeatureToInsert As ICSVFeature = FindCSVFeatureOrOPRByName(ClsCSVFeature.CSVFeatureName, AllCSVFeaturesAndOperationsInExecutionOrder)
                                                                If FeatureToInsert IsNot Nothing Then
                                                                    If ((FindCSVFeatureOrOPRByName(ClsCSVFeature.CSVFeatureName, ListOfFeaturesAndOPRinPPOrder) Is Nothing) AndAlso (ListOfFeaturesAndOPRinPPOrder.IndexOf(FeatureToInsert) = -1)) AndAlso (Not FeatureToInsert.IsWrittenAlready) Then
                                                                        Select Case FeatureToInsert.GetType().Name
                                                                            Case "ClsCSVFeature"
                                                                                Dim CSV_Feature As ClsCSVFeature = CType(FeatureToInsert, ClsCSVFeature)
                                                                                ' A feature measured inside a contour point is
                                                                                ' represented by its OPR, which is appended unless
                                                                                ' the OPR's own feature name is already present.
                                                                                ' When the OPR has no feature, the symmetry
                                                                                ' recursion places the referenced elements instead.
                                                                                If CSV_Feature.IsMeasuredAsFeatureInsideAContourPoint Then
                                                                                    If Not CSV_Feature.OPR.CSVFeature Is Nothing Then
                                                                                        If (FindCSVFeatureOrOPRByName(CSV_Feature.OPR.CSVFeature.CSVFeatureName, ListOfFeaturesAndOPRinPPOrder) Is Nothing) Then
                                                                                            ListOfFeaturesAndOPRinPPOrder.Add(CSV_Feature.OPR)
                                                                                            CSV_Feature.OPR.IsWrittenAlready = True
                                                                                        End If
                                                                                    Else
                                                                                        Add_SYMFeatureToSortedListRecursive(ListOfFeaturesAndOPRinPPOrder, AllCSVFeaturesAndOperationsInExecutionOrder, CSV_Feature)
                                                                                    End If
                                                                                ElseIf (FindCSVFeatureOrOPRByName(CSV_Feature.CSVFeatureName, ListOfFeaturesAndOPRinPPOrder) Is Nothing) Then
                                                                                    ListOfFeaturesAndOPRinPPOrder.Add(CSV_Feature)
                                                                                    CSV_Feature.IsWrittenAlready = True
                                                                                End If
                                                                            ' The name resolves to an element that is not a
                                                                            ' ClsCSVFeature, such as an operation. Depending on
                                                                            ' CSVSettings.Firma, either the recursion expands
                                                                            ' its members before it or the element itself is
                                                                            ' appended. In both cases it is marked written.
                                                                            Case Else
                                                                                If (FindCSVFeatureOrOPRByName(FeatureToInsert.ID, ListOfFeaturesAndOPRinPPOrder) Is Nothing) AndAlso (Not FeatureToInsert.IsWrittenAlready) Then
                                                                                    If CSVSettings.Firma = ENUM_COMPANIES.SELDAVIK_VALVIVIA Then
                                                                                        Add_SYMFeatureToSortedListRecursive(ListOfFeaturesAndOPRinPPOrder, AllCSVFeaturesAndOperationsInExecutionOrder, ClsCSVFeature)
                                                                                    Else
                                                                                        ListOfFeaturesAndOPRinPPOrder.Add(FeatureToInsert)
                                                                                    End If

                                                                                    FeatureToInsert.IsWrittenAlready = True
                                                                                End If
                                                                        End Select

                                                                    End If
                                                                End If

                                                            End If
                                                        End If
                                                    Next
                                                Case Else
                                                    ' Any other operation type throws. The Catch shows
                                                    ' the message and the Finally still returns what was
                                                    ' placed so far, so the remaining elements are not
                                                    ' processed.
                                                    Throw New Exception($"Not yet supported OPR type: {CSVOperation.OperationType}")
                                            End Select
                                        End If

                                        ' The operation is placed after its members.
                                        If (ListOfFeaturesAndOPRinPPOrder.IndexOf(CSVOperation) = -1) Then
                                            'Die Operation schon mal in die Liste hinzufügen

                                            If Me.Operation = ENUM_OPERATION.FBHE_AW AndAlso FindCSVFeatureOrOPRByName(CSVOperation.Name, ListOfFeaturesAndOPRinPPOrder) IsNot Nothing Then
                                                ' Under FBHE_AW, an operation whose name is already
                                                ' taken in the list is skipped entirely and stays
                                                ' unmarked.
                                                Continue For
                                            End If

                                            ListOfFeaturesAndOPRinPPOrder.Add(CSVOperation)
                                            CSVOperation.IsWrittenAlready = True
                                        End If

                                    Case "ClsCSVFeature"
                                        Dim _CSVFeature As ClsCSVFeature = CType(CSVFeature, ClsCSVFeature)
                                        Dim OrginalFeature As ICSVFeature = Nothing
                                        Select Case Me.Operation
                                            Case ENUM_OPERATION.FBHL_AKV, ENUM_OPERATION.FBHG_AKV 'bei Komplettausprägung alle Features reinnehmen
                                                Exit Select
                                            Case Else
                                                '##ReferenceErrorNumber GrundeinstellungenForm.xaml.cs 002
                                                OrginalFeature = FindCSVFeatureOrOPRByName(_CSVFeature.CSVFeatureName, ListOfFeaturesAndOPRinPPOrder)
                                        End Select

                                        ' An element already placed under the same name blocks
                                        ' this feature.
                                        If (OrginalFeature Is Nothing) Then    ' OrginalFeature wurde noch nicht in der Liste gefunden
                                            ' The strategy name decides placement: TELRILIN_ZZ
                                            ' features first pull in the element named by
                                            ' TELRILIN_MEASURE_REF.
                                            Dim OriginalMessStrategieName As String = _CSVFeature.GetOriginalMessStrategyName()
                                            Select Case OriginalMessStrategieName
                                                Case "TELRILIN_ZZ"
                                                    Dim MEASURE_REF As String = _CSVFeature.MST.FindParamValueByRolename("TELRILIN_MEASURE_REF")

                                                    If Not String.IsNullOrEmpty(MEASURE_REF) Then
                                                        ' The referenced feature or operation is placed
                                                        ' ahead of the TELRILIN_ZZ feature that refers to it, and
                                                        ' it records that feature in
                                                        ' ReferencedZZCSVFeatures.
                                                        Dim ErrorFeature As ICSVFeature = FindCSVFeatureOrOPRByName(MEASURE_REF, AllCSVFeaturesAndOperationsInExecutionOrder)

                                                        If ErrorFeature IsNot Nothing Then
                                                            'Füge die Error CSV-Feature in die Liste ein
                                                            ErrorFeature.IsReferencedByZZ = True
                                                            ' The link is kept on the referenced element so
                                                            ' every ZZ feature pointing at it can be found
                                                            ' later. A referenced element that was written
                                                            ' earlier still gets the link but is not added
                                                            ' again.
                                                            ErrorFeature.ReferencedZZCSVFeatures.Add(_CSVFeature)

                                                            If Not ErrorFeature.IsWrittenAlready Then
                                                                ListOfFeaturesAndOPRinPPOrder.Add(ErrorFeature)
                                                                ErrorFeature.IsWrittenAlready = True
                                                            End If

                                                            'Hier werden jetzt alle Einzel-Errorfeatures der TELRILIN_ZZ markiert
                                                            Dim _NewZZOpr As CSV_OPR = TryCast(ErrorFeature, CSV_OPR)
                                                            ' When the reference names an operation, its member
                                                            ' features with that same name are flagged and
                                                            ' linked too.
                                                            If _NewZZOpr IsNot Nothing Then
                                                                For Each ErrorFeaturesInsideOPRZZ In _NewZZOpr.FeatureInExecutionOrder
                                                                    If String.Equals(MEASURE_REF, ErrorFeaturesInsideOPRZZ.CSVFeatureName) Then
                                                                        ErrorFeaturesInsideOPRZZ.IsReferencedByZZ = True
                                                                        ErrorFeaturesInsideOPRZZ.ReferencedZZCSVFeatures.Add(_CSVFeature)
                                                                    End If
                                                                Next
                                                            End If
                                                        End If
                                                    End If
                                                    ' The ZZ feature itself is appended after its
                                                    ' referenced element, even when no reference value
                                                    ' is set or the name is not found.
                                                    _CSVFeature.IsReferencedByZZ = True
                                                    ListOfFeaturesAndOPRinPPOrder.Add(_CSVFeature)
                                                    _CSVFeature.IsWrittenAlready = True
                                                    Exit Select

                                                ' Every other strategy is appended directly, and
                                                ' IsReferencedByZZ is set for it just as in the ZZ
                                                ' branch.
                                                Case Else
                                                    'Da nur noch ClsCSVFeatures und keine CSV_Rollen mehr im Plan sind, ist es egal, ob es sich um geschachtelte Rollen/Features handelt: wenn sie nicht in der Error-Liste sind, einfach einfügen
                                                    _CSVFeature.IsReferencedByZZ = True
                                                    ListOfFeaturesAndOPRinPPOrder.Add(_CSVFeature)
                                                    _CSVFeature.IsWrittenAlready = True
                                                    Exit Select
                                            End Select
                                        End If
                                End Select
                            End If

                        Case ENUM_OPERATION.FBHL_AKV, ENUM_OPERATION.FBHG_AKV

                        Case Else
                    End Select
                Next

            Catch ex As Exception
                Windows.MessageBox.Show($"{ex.Message}{Environment.NewLine}{Environment.NewLine}Feature ID = {CSVFeatureID}", ProcedureName, Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
            Finally
                ' Assigned in Finally so the list built so far is returned even after an
                ' exception.
                TheSortedFeaturesAndOperationsInPPOrder = ListOfFeaturesAndOPRinPPOrder
            End Try

            Return TheSortedFeaturesAndOperationsInPPOrder

        End Function

#End Region ' Arbeitsvorschrift für Maschinen zur Prüfung zusammenstellen

#Region "Methoden zur Sortierung nach Konstruktionszeichnung"

        ''' <summary>
        ''' Stellt die Quellfeatures der SYM- und DIST-Operationen vor die jeweilige Operation. 
        ''' </summary>
        ''' <param name="locAllCSVFeaturesAndOperationsInExecutionOrder"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Get_ReferenceSortedFeaturesForSYMorDIST(ByRef locAllCSVFeaturesAndOperationsInExecutionOrder As ICSVFeatures) As ICSVFeatures

            Dim locListOfFeaturesAndOPRinPPOrder As New ICSVFeatures

            Try

                For Each FeatureOrOPR In locAllCSVFeaturesAndOperationsInExecutionOrder
                    ' Matching on the full type name means only these two exact classes are
                    ' copied; elements of any other type do not appear in the result.
                    Dim FORName As String = FeatureOrOPR.GetType().FullName

                    Select Case FORName
                        Case "Common.ProcessINSFile.ProcessINSFile.CSV_OPR"
                            Dim CSVOperation As CSV_OPR = TryCast(FeatureOrOPR, CSV_OPR)

                            'Nur Operationen vearbeiten
                            Select Case CSVOperation.OperationType

                                ' Example: for [F1, SYM(F3, F4), F3] the result is [F1, F3, F4,
                                ' SYM], and the later F3 is skipped because it is already present.
                                Case "SYM", "DIST"
                                    'Finde die Quellfeatures

                                    For Each CSVFeat As ClsCSVFeature In CSVOperation.FeatureInExecutionOrder
                                        Dim Find As Object = FindCSVFeatureOrOPRByName(CSVFeat.CSVFeatureName, locListOfFeaturesAndOPRinPPOrder)
                                        If Find Is Nothing Then
                                            ' The instance from the full list is added, not the
                                            ' member object itself. A member name that is absent
                                            ' from the full list is left out.
                                            Find = FindCSVFeatureOrOPRByName(CSVFeat.CSVFeatureName, locAllCSVFeaturesAndOperationsInExecutionOrder)
                                            If Find IsNot Nothing Then
                                                locListOfFeaturesAndOPRinPPOrder.Add(CType(Find, ICSVFeature))
                                            End If
                                        End If
                                    Next

                            End Select

                            If locListOfFeaturesAndOPRinPPOrder.IndexOf(FeatureOrOPR) = -1 Then
                                locListOfFeaturesAndOPRinPPOrder.Add(FeatureOrOPR)
                            End If

                        Case "Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature"
                            Dim CSVFeature As ClsCSVFeature = TryCast(FeatureOrOPR, ClsCSVFeature)

                            If locListOfFeaturesAndOPRinPPOrder.IndexOf(CSVFeature) = -1 Then
                                locListOfFeaturesAndOPRinPPOrder.Add(CSVFeature)
                            End If

                    End Select

                Next

            Catch ex As Exception
                Windows.MessageBox.Show(ex.Message, NameOf(Get_ReferenceSortedFeaturesForSYMorDIST), Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
            Finally
            End Try

            Return locListOfFeaturesAndOPRinPPOrder

        End Function

        ''' <summary>
        ''' Places the element named by CSVFeat and, when that name belongs to an operation, first
        ''' the operation's member features, depth first. Lookups are by name against the full list,
        ''' and elements already present in the result by name are not added twice. Each element
        ''' added here is marked IsWrittenAlready.
        ''' </summary>
        Private Function Add_SYMFeatureToSortedListRecursive(ByRef locListOfFeaturesAndOPRinPPOrder As ICSVFeatures,
                                                             ByRef locAllCSVFeaturesAndOperationsInExecutionOrder As ICSVFeatures,
                                                             CSVFeat As ClsCSVFeature) As Boolean

            Dim AlreadyAdded As Boolean = False

            Try

                Dim Find As Object = FindCSVFeatureOrOPRByName(CSVFeat.CSVFeatureName, locAllCSVFeaturesAndOperationsInExecutionOrder)
                If Find IsNot Nothing Then
                    Select Case Find.GetType().Name
                        Case "CSV_OPR"
                            Dim CSV_OPR As CSV_OPR = CType(Find, CSV_OPR)
                            For Each OprFeature As ClsCSVFeature In CSV_OPR.FeatureInExecutionOrder
                                ' Members are placed before the operation itself, which is added
                                ' below once the recursion returns.
                                Add_SYMFeatureToSortedListRecursive(locListOfFeaturesAndOPRinPPOrder, locAllCSVFeaturesAndOperationsInExecutionOrder, OprFeature)
                            Next
                        Case "ClsCSVFeature"

                    End Select
                End If

                Dim CSVFeature As ICSVFeature = FindCSVFeatureOrOPRByName(CSVFeat.CSVFeatureName, locListOfFeaturesAndOPRinPPOrder)
                If CSVFeature Is Nothing Then
                    ' The full-list instance is added, so the object placed may differ from
                    ' CSVFeat.
                    CSVFeature = FindCSVFeatureOrOPRByName(CSVFeat.CSVFeatureName, locAllCSVFeaturesAndOperationsInExecutionOrder)
                    If CSVFeature IsNot Nothing Then
                        locListOfFeaturesAndOPRinPPOrder.Add(CSVFeature)
                        CSVFeature.IsWrittenAlready = True
                        Dim SymFeature As ClsCSVFeature = TryCast(CSVFeature, ClsCSVFeature)
                        If (SymFeature IsNot Nothing) AndAlso (SymFeature.IsSymmetriepunktFeature = True) Then
                            Add_SYMFeatureToSortedListRecursive(locListOfFeaturesAndOPRinPPOrder, locAllCSVFeaturesAndOperationsInExecutionOrder, CSVFeature)
                        End If
                    End If
                End If

            Catch ex As Exception
                Windows.MessageBox.Show(ex.Message, NameOf(Add_SYMFeatureToSortedListRecursive), Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
            Finally
            End Try

            Return AlreadyAdded

        End Function


#End Region ' Methoden zur Sortierung nach Konstruktionszeichnung

#Region "Methoden zum Spiegeln von Features"

        ''' <summary>
        ''' Returns a clone of the feature mirrored in the XZ plane: the Y coordinate and every J
        ''' direction component are negated, and the name is replaced by Get_MirroredFeatureID. The
        ''' code writes only to the clone, never to FeatureToMirror, and empty values stay empty.
        ''' </summary>
        Private Function Mirror_CSVFeature(FeatureToMirror As ClsCSVFeature) As ClsCSVFeature
            Dim FeatureMirror As ClsCSVFeature = DirectCast(FeatureToMirror.Clone(), ClsCSVFeature)

            Try

                ' A clone of an already mirrored feature is returned unchanged, so mirroring twice
                ' does not flip the values back.
                If FeatureMirror.IsMirroredAlready Then Exit Try

                'Name ändern
                FeatureMirror.CSVFeatureName = Get_MirroredFeatureID(FeatureToMirror.CSVFeatureName)

                '###ReferenceErrorNumber Abwicklung 051
                If Not String.IsNullOrEmpty(FeatureToMirror.Y) Then
                    ' Conversion and formatting use the current culture, and Y keeps three
                    ' decimals. With a period as decimal separator, "12.5" becomes "-12.500".
                    Dim mirroredValue As Double = -CType(FeatureToMirror.Y, Double)
                    FeatureMirror.Y = mirroredValue.ToString("F3")
                End If

                If Not String.IsNullOrEmpty(FeatureToMirror.J) Then
                    Dim mirroredValue As Double = -CType(FeatureToMirror.J, Double)
                    ' Direction components keep seven decimals, so 0.7071068 becomes -0.7071068.
                    FeatureMirror.J = mirroredValue.ToString("F7")
                End If

                If Not String.IsNullOrEmpty(FeatureToMirror.JUnflipped) Then
                    Dim mirroredValue As Double = -CType(FeatureToMirror.JUnflipped, Double)
                    FeatureMirror.JUnflipped = mirroredValue.ToString("F7")
                    ' UnflippedSurfaceVector.J is refreshed from the new text. No vector is
                    ' updated here for the other J fields.
                    FeatureMirror.UnflippedSurfaceVector.J = CDbl(FeatureMirror.JUnflipped)
                End If

                If Not String.IsNullOrEmpty(FeatureToMirror.J1) Then
                    Dim mirroredValue As Double = -CType(FeatureToMirror.J1, Double)
                    FeatureMirror.J1 = mirroredValue.ToString("F7")
                End If

                If Not String.IsNullOrEmpty(FeatureToMirror.J1Unflipped) Then
                    Dim mirroredValue As Double = -CType(FeatureToMirror.J1Unflipped, Double)
                    FeatureMirror.J1Unflipped = mirroredValue.ToString("F7")
                End If

                If Not String.IsNullOrEmpty(FeatureToMirror.J2) Then
                    Dim mirroredValue As Double = -CType(FeatureToMirror.J2, Double)
                    FeatureMirror.J2 = mirroredValue.ToString("F7")
                End If

                If Not String.IsNullOrEmpty(FeatureToMirror.J2Unflipped) Then
                    Dim mirroredValue As Double = -CType(FeatureToMirror.J2Unflipped, Double)
                    FeatureMirror.J2Unflipped = mirroredValue.ToString("F7")
                End If

                ' Set only after every value has been converted. An exception leaves the flag
                ' unset while earlier fields of the clone are already changed, and that clone is
                ' still returned.
                FeatureMirror.IsMirroredAlready = True

            Catch ex As Exception
                Windows.MessageBox.Show(ex.Message, NameOf(Mirror_CSVFeature), Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
            End Try

            Return FeatureMirror
        End Function

#End Region ' Methoden zum Spiegeln von Features

    End Class

End Namespace
