' Checks and resolves the features and operations read from a CSV file before they are written to
' a part program. Verify_All is the entry point: it filters
' AllCSVFeaturesAndOperationsInExecutionOrder by the requested operation, records warnings in
' StatusFeatures, runs a chain of verification steps and combines their outcomes into one Boolean.
' Verify_IfCSVFileIsCorrect walks the same execution order to build a list that is unique by name
' and to fill the shared missing and duplicate lists. The Find methods are the resolvers these
' checks depend on; most search a list passed in, while some search the collection itself or
' allOPRCommands through the shared field i_IDToFind. Exceptions are shown in a message box and
' end in a default result (Nothing, False or NOTDEFINED) rather than propagating.
Option Explicit On
Option Infer On
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Windows
Imports Common.BasisKlassen
Imports Common.CommonEnumerations
Imports Common.MathBase
Imports Common.ProcessIPDFiles
Imports PCDLRN

Imports Common.ProcessTHEPPCommands


Namespace ProcessINSFile

    Partial Public Class ClsCSVFeatures
        Inherits ObservableCollection(Of ClsCSVFeature) 'Collection of ClsCSVFeature

#Region "Constants"

#End Region

#Region "Members"

#Region "Public Members"

#End Region

#Region "Private Members"

#End Region

#End Region

#Region "Public Function"

        ' Me serves as resolver, so if during interation of an CSVFeature the resolver is needed u can
        ' call here a method to resolve an ID to CSVFeature etc
        ' tests if a feature that is iterated has already the necessary references to other Features
        Public Function Verify_IfCSVFileIsCorrect(ByRef i_AsyncWorker As BackgroundWorker) As ICSVFeatures

            ' On any exception the message box is shown and, because the Catch has no Return, the
            ' function ends with Nothing as its result.
            Try

                ' Working list of accepted items. A name counts as present only after it has been
                ' added here, so a reference from an operation is satisfied only by an item that
                ' comes earlier in execution order.
                Dim locListOfCSVFeatureAndOPR As ICSVFeatures = New ICSVFeatures()

                ' Both lists are rebuilt on each call. MissingReferenceFeaturesInOPRCommands and
                ' StatusFeatures are only appended to in this method.
                Me.MissingFeaturesInCSVFilesList.Clear()
                Me.DuplicateFeaturesInCSVFilesList.Clear()

                Dim locCurrentIndex As Integer = 0

                ' The maximum is the full item count, so each step of progress stands for one item
                ' of the execution order.
                Dim statPGBValueLine As New Common.BasisKlassen.ClsStatusBarInfo With {.PGBMaximum = Me.AllCSVFeaturesAndOperationsInExecutionOrder.Count}

                ' Fill all locListOfCSVFeatureAndOPR and analyse missing features 
                For Each CSVFeature As Object In Me.AllCSVFeaturesAndOperationsInExecutionOrder
                    ' CSVFeature is declared As Object, so ID and the other members used below are
                    ' resolved at run time.
                    statPGBValueLine.Message = CSVFeature.ID

                    ' Progress goes out only when a worker is given and still busy.
                    ' BackgroundWorker.ReportProgress also throws unless WorkerReportsProgress is
                    ' set, which would land in the Catch below.
                    If i_AsyncWorker IsNot Nothing Then
                        If i_AsyncWorker.IsBusy = True Then
                            ' The value is the fixed offset plus the 1-based position: for the
                            ' third item (locCurrentIndex 2) it is 500003.
                            i_AsyncWorker.ReportProgress(500000 + 1 + locCurrentIndex, statPGBValueLine)
                        End If
                    End If
                    locCurrentIndex = locCurrentIndex + 1

                    ' Dispatch compares the exact runtime type's full name, so an object of a
                    ' derived type matches neither case and is skipped entirely.
                    Select Case CSVFeature.GetType().FullName

                        Case "Common.ProcessINSFile.ProcessINSFile.CSV_OPR"
                            ' The name test below uses FindCSVFeatureOrOPRByName. That method
                            ' first requires an item's ID to equal the name and can also match a
                            ' member feature inside an operation already in the list.
                            Dim locCSV_OPR As CSV_OPR = TryCast(CSVFeature, CSV_OPR)

                            ' if is an operation

                            If Me.FindCSVFeatureOrOPRByName(locCSV_OPR.Name, locListOfCSVFeatureAndOPR) Is Nothing Then
                                ' feature doesn't exists so add 
                                locListOfCSVFeatureAndOPR.Add(locCSV_OPR)
                            Else
                                ' When an operation's name already resolves in the working list,
                                ' it is recorded as a duplicate and left out; the first occurrence
                                ' stays.
                                Me.DuplicateFeaturesInCSVFilesList.Add(locCSV_OPR.Name)
                            End If


                            'Verify dim feature exists already
                            For Each locFeatureName As String In locCSV_OPR.Features
                                ' if is a dimension feature
                                If Me.FindCSVFeatureOrOPRByName(locFeatureName, locListOfCSVFeatureAndOPR) Is Nothing Then

                                    ' Each missing name is reported once. Later operations
                                    ' referring to the same missing name add nothing, so only the
                                    ' first such operation is recorded and gets a status entry.
                                    If Me.MissingFeaturesInCSVFilesList.IndexOf(locFeatureName) = -1 Then
                                        Me.MissingFeaturesInCSVFilesList.Add(locFeatureName)
                                        Me.MissingReferenceFeaturesInOPRCommands.Add(locCSV_OPR)

                                        ' The error is attached to the operation's CSVFeature and
                                        ' carries the operation's MissingReferenceFeatures.IDs,
                                        ' not only the single name found missing here.
                                        Me.StatusFeatures.Add(New clsStatusFeature(
                                                  locCSV_OPR.CSVFeature, ENUM_STATUS.STATUS_ERROR, ENUM_STATUS_TYPE.STATUS_REFERENCEFEATURE_MISSING, locCSV_OPR.MissingReferenceFeatures.IDs))
                                    End If

                                End If

                            Next

                        Case "Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature"
                            Dim locCSVFeature As ClsCSVFeature = TryCast(CSVFeature, ClsCSVFeature)


                            ' Plain features are unique by CSVFeatureName. A repeated name goes to
                            ' DuplicateFeaturesInCSVFilesList and the first instance is kept.
                            If Me.FindCSVFeatureOrOPRByName(locCSVFeature.CSVFeatureName, locListOfCSVFeatureAndOPR) Is Nothing Then
                                ' feature doesn't exists so add 
                                locListOfCSVFeatureAndOPR.Add(locCSVFeature)
                            Else
                                Me.DuplicateFeaturesInCSVFilesList.Add(locCSVFeature.CSVFeatureName)
                            End If


                    End Select
                Next

                ' The result holds the first instance of every name, in execution order.
                Return locListOfCSVFeatureAndOPR

            Catch ex As Exception
                MessageBox.Show(ex.Message, Reflection.MethodInfo.GetCurrentMethod.Name, MessageBoxButton.OK, MessageBoxImage.Error)
            End Try

        End Function

        ''' <summary>
        ''' Chooses an arm from the sign of the feature's Y coordinate, but only when the import
        ''' settings ask for arm assignment; otherwise the result stays NOTDEFINED.
        ''' </summary>
        Public Function Get_ArmAssignment(locCSVFeature As ClsCSVFeature) As ENUM_ARMASSIGNMENT

            Dim locResult As ENUM_ARMASSIGNMENT = ENUM_ARMASSIGNMENT.NOTDEFINED
            Try
                If locCSVFeature Is Nothing Then
                    Return locResult
                End If

                ' An empty or Nothing Y, like a Nothing feature, gives NOTDEFINED without raising
                ' an error.
                If String.IsNullOrEmpty(locCSVFeature.Y) Then
                    Return locResult
                End If

                If locCSVFeature.CSVSettings.IsAssignArmEnvironmentDuringImport = True Then
                    ' Y is text converted with CDbl under the current culture. For example, "-12"
                    ' and "0" give ARM1 and "3" gives ARM2. A non-numeric Y throws, the message
                    ' box appears and NOTDEFINED is returned.
                    If CDbl(locCSVFeature.Y) <= 0.0 Then
                        locResult = ENUM_ARMASSIGNMENT.ARM1
                    Else
                        locResult = ENUM_ARMASSIGNMENT.ARM2
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, Reflection.MethodInfo.GetCurrentMethod.Name, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return locResult
        End Function

        ''' <summary>
        ''' Besides passing ID to Find, this stores it in the shared field i_IDToFind, which keeps
        ''' that value after the call.
        ''' </summary>
        Public Function FindCSVFeatureByName(ID As String) As ClsCSVFeature
            i_IDToFind = ID
            Return Me.Find(ID)

        End Function

        ''' <summary>
        ''' The predicate object carries the ID because List.Find hands CompareNames only the
        ''' element. Find returns the first accepted entry, or Nothing when none matches. A Nothing
        ''' list throws inside the Try and also ends in Nothing after the message box.
        ''' </summary>
        Public Function FindMSTByName(ID As String, ListOfMST As List(Of oCSV_MST)) As oCSV_MST

            Dim locResult As oCSV_MST = Nothing
            Try

                Dim locCSV_MSTPredicate As New MyCSV_MSTPredicate(ID)

                Dim locCSV_MST As oCSV_MST = ListOfMST.Find(AddressOf locCSV_MSTPredicate.CompareNames)

                If locCSV_MST IsNot Nothing Then
                    locResult = locCSV_MST
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, Reflection.MethodInfo.GetCurrentMethod.Name, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return locResult
        End Function

        ''' <summary>
        ''' Same pattern as FindMSTByName for text features: the first CSV_TXT accepted by
        ''' MyCSV_TXTPredicate is returned.
        ''' </summary>
        Public Function FindTXTByName(ID As String, ListOfTXTFeature As List(Of CSV_TXT)) As CSV_TXT

            Dim locResult As CSV_TXT = Nothing
            Try

                Dim locCSV_TXTPredicate As New MyCSV_TXTPredicate(ID)

                Dim locCSV_TXT As CSV_TXT = ListOfTXTFeature.Find(AddressOf locCSV_TXTPredicate.CompareNames)

                If locCSV_TXT IsNot Nothing Then
                    locResult = locCSV_TXT
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, Reflection.MethodInfo.GetCurrentMethod.Name, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return locResult
        End Function

        ''' <summary>
        ''' Same pattern for CSV_TG entries, resolved through MyCSV_TGPredicate.
        ''' </summary>
        Public Function FindTGByName(ID As String, ListOfTG As List(Of CSV_TG)) As CSV_TG

            Dim locResult As CSV_TG = Nothing
            Try

                Dim locCSV_TGPredicate As New MyCSV_TGPredicate(ID)

                Dim locCSV_TG As CSV_TG = ListOfTG.Find(AddressOf locCSV_TGPredicate.CompareNames)

                If locCSV_TG IsNot Nothing Then
                    locResult = locCSV_TG
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, Reflection.MethodInfo.GetCurrentMethod.Name, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return locResult
        End Function

        ''' <summary>
        ''' Same pattern for CSV_TOL entries, resolved through MyCSV_TOLPredicate.
        ''' </summary>
        Public Function FindTOLByName(ID As String, ListOfTOL As List(Of CSV_TOL)) As CSV_TOL

            Dim locResult As CSV_TOL = Nothing
            Try

                Dim locCSV_TOLPredicate As New MyCSV_TOLPredicate(ID)

                Dim locCSV_TOL As CSV_TOL = ListOfTOL.Find(AddressOf locCSV_TOLPredicate.CompareNames)

                If locCSV_TOL IsNot Nothing Then
                    locResult = locCSV_TOL
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, Reflection.MethodInfo.GetCurrentMethod.Name, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return locResult
        End Function

        ''' <summary>
        ''' Collects the features of this collection whose name holds exactly one match of the
        ''' pattern ID. It then returns the one whose Center lies nearest to CSVMarginFeature's
        ''' Center, provided that distance is at most 20.0.
        ''' </summary>
        Public Function FindClosestCSVFeatureByRegex(ID As String, CSVMarginFeature As ClsCSVFeature) As ClsCSVFeature
            Dim locResult As ClsCSVFeature = Nothing
            Try

                Dim locList As New ICSVFeatures

                ' ID is a regular expression, not a literal name, so characters like "." match any
                ' character. An invalid pattern throws ArgumentException, which the Catch handles.
                Dim rx As Regex = New Regex(ID)
                For Each CSVFeature As ClsCSVFeature In Me
                    ' Exactly one match is required. With pattern "B1", the name "B1" qualifies,
                    ' while "B1_B1" (two matches) and "A2" (none) are skipped.
                    If rx.Matches(CSVFeature.CSVFeatureName).Count = 1 Then
                        locList.Add(CSVFeature)
                    End If
                Next

                If locList.Count = 0 Then
                    Return Nothing
                End If

                Dim ShortestDist As Double = Double.MaxValue
                Dim ShortestCSVFeature As ClsCSVFeature = Nothing
                For Each locCSVFeature As ClsCSVFeature In locList
                    ' The distance is the length of the difference between the two centers, so
                    ' CSVMarginFeature must be set once any candidate exists.
                    Dim locDist = (CSVMarginFeature.Center - locCSVFeature.Center).Lenght
                    ' Strict less-than keeps the earlier candidate when two distances are equal.
                    If locDist < ShortestDist Then
                        ShortestDist = locDist
                        ShortestCSVFeature = locCSVFeature
                    End If
                Next

                ' The bound is inclusive: distances of 12.0 and 20.0 return the feature, while
                ' 20.001 does not.
                If ShortestDist <= 20.0 Then
                    Return ShortestCSVFeature
                End If

                ' Beyond the bound, the nearest name and its distance (three decimals) are shown,
                ' and the function falls through to return Nothing.
                Dim LocMessage = String.Format("ShortestDist <= 20{0}{0}{1}{0}{0}Dist = {2}", vbCrLf, ShortestCSVFeature.CSVFeatureName, ShortestDist.ToString("F3"))
                MessageBox.Show(LocMessage, "FindClosestCSVFeatureByRegex()", MessageBoxButton.OK, MessageBoxImage.Information)

            Catch ex As Exception
                MessageBox.Show(ex.Message, "FindClosestCSVFeatureByRegex()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return locResult
        End Function

        ''' <summary>
        ''' Delegates to FindMatch; any exception from it is shown and gives Nothing.
        ''' </summary>
        Public Function FindCSVFeatureByRegex(ID As String) As ClsCSVFeature
            Dim locResult As ClsCSVFeature = Nothing
            Try

                locResult = Me.FindMatch(ID)

            Catch ex As Exception
                MessageBox.Show(ex.Message, "FindCSVFeatureByRegex()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return locResult
        End Function

        ''' <summary>
        ''' Compares the feature that GetCSVFeature yields for each item, so operations take part
        ''' through that feature and items yielding Nothing are skipped. String.Equals is ordinal
        ''' and case-sensitive, and the first hit wins.
        ''' </summary>
        Public Function FindCSVFeatureByName(ID As String, ListOfFeatureAndOperation As Common.ProcessINSFile.ProcessINSFile.ICSVFeatures) As ClsCSVFeature

            Dim locResult As ClsCSVFeature = Nothing
            Try

                For Each locSourceCSVFeature In ListOfFeatureAndOperation
                    Dim locCSVFeature As ClsCSVFeature = locSourceCSVFeature.GetCSVFeature

                    If locCSVFeature IsNot Nothing AndAlso String.Equals(locCSVFeature.CSVFeatureName, ID) Then
                        locResult = locCSVFeature
                        Exit For
                    End If
                Next


            Catch ex As Exception
                MessageBox.Show(ex.Message, Reflection.MethodInfo.GetCurrentMethod.Name, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return locResult

        End Function

        ''' <summary>
        ''' The same ordinal, case-sensitive, first-match search over a plain list of features.
        ''' </summary>
        Public Function FindCSVFeatureByName(ID As String, ListOfCSVFeature As List(Of Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature)) As ClsCSVFeature

            Dim locResult As ClsCSVFeature = Nothing
            Try

                For Each locSourceCSVFeature In ListOfCSVFeature

                    If String.Equals(locSourceCSVFeature.CSVFeatureName, ID) Then
                        locResult = locSourceCSVFeature
                        Exit For
                    End If
                Next

            Catch ex As Exception
                MessageBox.Show(ex.Message, Reflection.MethodInfo.GetCurrentMethod.Name, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return locResult

        End Function

        ''' <summary>
        ''' An item is considered only when its ID equals the searched name. After that, the short
        ''' type name decides how it matches.
        ''' </summary>
        Public Function FindCSVFeatureOrOPRByName(ID As String, ListOfFeatureAndOperation As Common.ProcessINSFile.ProcessINSFile.ICSVFeatures) As ICSVFeature

            Dim locResult As ICSVFeature = Nothing
            Try

                For Each locCSVFeature In ListOfFeatureAndOperation

                    If String.Equals(locCSVFeature.ID, ID) Then
                        Select Case locCSVFeature.GetType.Name

                            Case "CSV_OPR"
                                Dim locCSV_OPR As CSV_OPR = locCSVFeature

                                ' An operation whose own Name equals ID is returned at once and
                                ' ends the search.
                                If String.Equals(locCSV_OPR.Name, ID) Then
                                    locResult = locCSVFeature
                                    Exit For
                                End If

                                ' Only operations without a CONSTorDISTFeature are searched
                                ' through their member features.
                                If locCSV_OPR.CONSTorDISTFeature Is Nothing Then

                                    For Each locSourceCSVFeature In locCSV_OPR.FeatureInExecutionOrder
                                        If locSourceCSVFeature IsNot Nothing AndAlso String.Equals(locSourceCSVFeature.CSVFeatureName, ID) Then

                                            ' Exit For here leaves only the inner loop. The outer
                                            ' loop goes on, so a later item with the same ID can
                                            ' replace the result. For other operation types the
                                            ' inner loop also continues, so the last matching
                                            ' member wins.
                                            Select Case locCSV_OPR.OperationType
                                                ' For TELRILIN_EDGE, the name of one of its features
                                                ' resolves to the operation itself; for other types
                                                ' it resolves to the feature.
                                                Case "TELRILIN_EDGE"
                                                    locResult = locCSV_OPR
                                                    Exit For
                                                Case Else
                                                    locResult = locSourceCSVFeature
                                            End Select
                                        End If
                                    Next
                                End If

                            ' Plain features match on CSVFeatureName and end the search.
                            Case "ClsCSVFeature"
                                If String.Equals(TryCast(locCSVFeature, ClsCSVFeature).CSVFeatureName, ID) Then
                                    locResult = locCSVFeature
                                    Exit For
                                End If

                        End Select
                    End If
                Next

            Catch ex As Exception
                MessageBox.Show(ex.Message, Reflection.MethodInfo.GetCurrentMethod.Name, MessageBoxButton.OK, MessageBoxImage.Error)
            End Try
            Return locResult

        End Function

        ''' <summary>
        ''' Searches operations by their own Name first. Then, for operations without
        ''' CONSTorDISTFeature, it searches by member feature name and returns that member's OPR.
        ''' </summary>
        Public Function FindOPRByName(ID As String, ListOfOperation As List(Of CSV_OPR)) As CSV_OPR

            Dim locResult As CSV_OPR = Nothing
            Try

                For Each locOPR As CSV_OPR In ListOfOperation

                    ' Only entries whose exact type is CSV_OPR are examined; derived types fall
                    ' through the Select.
                    Select Case locOPR.GetType.FullName

                        Case "Common.ProcessINSFile.ProcessINSFile.CSV_OPR"
                            Dim locCSV_OPR As CSV_OPR = locOPR

                            If String.Equals(locCSV_OPR.Name, ID) Then
                                locResult = locCSV_OPR
                                Exit For
                            End If

                            If locCSV_OPR.CONSTorDISTFeature Is Nothing Then
                                For Each locSourceCSVFeature In locCSV_OPR.FeatureInExecutionOrder
                                    If String.Equals(locSourceCSVFeature.CSVFeatureName, ID) Then
                                        If locSourceCSVFeature.OPR IsNot Nothing Then
                                            ' The result is the member's own OPR reference, which
                                            ' need not be the operation being looped over. Exit
                                            ' Try ends the search and goes straight to Return. A
                                            ' matching member without an OPR is passed over and
                                            ' the search continues.
                                            locResult = locSourceCSVFeature.OPR
                                            Exit Try
                                        End If
                                    End If
                                Next
                            End If

                    End Select
                Next

            Catch ex As Exception
                MessageBox.Show(ex.Message, Reflection.MethodInfo.GetCurrentMethod.Name, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return locResult


        End Function

        ''' <summary>
        ''' Predicate(Of T) gives FindOPRByID only the element, so the ID is placed in i_IDToFind
        ''' before allOPRCommands is searched.
        ''' </summary>
        Public Function FindOPRFeatureByName(ID As String) As CSV_OPR

            i_IDToFind = ID

            Return allOPRCommands.Find(AddressOf FindOPRByID)

        End Function

        ''' <summary>
        ''' Untyped variant: only entries whose exact type is CSV_OPR are compared by Name using the
        ''' VB = operator, and ClsCSVFeature or any other type is passed over. The first match is
        ''' returned as Object.
        ''' </summary>
        Public Function FindOPRFeatureByName(ID As String, ListOfFeatureAndOperation As ArrayList) As Object

            Dim locResult As Object = Nothing
            Try


                For Each locSource In ListOfFeatureAndOperation
                    Dim index As Integer = ListOfFeatureAndOperation.IndexOf(locSource)
                    Select Case locSource.GetType.FullName

                        Case "Common.ProcessINSFile.ProcessINSFile.CSV_OPR"
                            Dim locCSV_OPR As CSV_OPR = TryCast(locSource, CSV_OPR)
                            If locCSV_OPR.Name = ID Then
                                locResult = locCSV_OPR
                                Exit For
                            End If

                        Case "Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature"
                            Continue For

                    End Select

                Next

            Catch ex As Exception
                MessageBox.Show(ex.Message, Reflection.MethodInfo.GetCurrentMethod.Name, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return locResult

        End Function

        Public Function FindOPRFeatureByName(ID As String, ListOfOPR As List(Of CSV_OPR)) As CSV_OPR

            Dim locResult As CSV_OPR = Nothing

            Try
                ' As in the single-argument overload, the ID reaches FindOPRByID through
                ' i_IDToFind; here the search runs over the given list, and the first accepted
                ' operation or Nothing is returned.
                i_IDToFind = ID

                locResult = ListOfOPR.Find(AddressOf FindOPRByID)

            Catch ex As Exception
                MessageBox.Show(ex.Message, Reflection.MethodInfo.GetCurrentMethod.Name, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return locResult

        End Function

        ''' <summary>
        ''' Returns True only for a ClsCSVFeature whose NorralorAttributes type is ELEMENTSITZ_S1H.
        ''' Any other object, operations included, and any failure give False. The Object parameter
        ''' fits the Predicate(Of Object) form used by collection view filters.
        ''' </summary>
        Public Function IsElementsitzFilter(de As Object) As Boolean
            Dim locResult As Boolean = False
            Try
                Dim locCSVFeature = TryCast(de, ClsCSVFeature)

                If locCSVFeature IsNot Nothing Then
                    If locCSVFeature.NorralorAttributes IsNot Nothing Then
                        If locCSVFeature.NorralorAttributes.Formelementtyp = oNORRALORAttributes.ENUM_FORMELEMENTTYP.ELEMENTSITZ_S1H Then
                            locResult = True
                        End If
                    End If
                End If

            Catch ex As Exception
                Dim locMethod As String = String.Format("{0} - {1}()", ConstClassName, Reflection.MethodInfo.GetCurrentMethod.Name)
                MessageBox.Show(ex.Message, locMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return locResult
        End Function

        ''' <summary>
        ''' Same test as IsElementsitzFilter, for TIEFLOCHBOHRUNG_S1H. Non-features, features
        ''' without NorralorAttributes, and failures all give False.
        ''' </summary>
        Public Function IsTieflochbohrungFilter(de As Object) As Boolean
            Dim locResult As Boolean = False
            Try
                Dim locCSVFeature = TryCast(de, ClsCSVFeature)

                If locCSVFeature IsNot Nothing Then
                    If locCSVFeature.NorralorAttributes IsNot Nothing Then
                        If locCSVFeature.NorralorAttributes.Formelementtyp = oNORRALORAttributes.ENUM_FORMELEMENTTYP.TIEFLOCHBOHRUNG_S1H Then
                            locResult = True
                        End If
                    End If
                End If

            Catch ex As Exception
                Dim locMethod As String = String.Format("{0} - {1}()", ConstClassName, Reflection.MethodInfo.GetCurrentMethod.Name)
                MessageBox.Show(ex.Message, locMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return locResult
        End Function

        ''' <summary>
        ''' Same test for ELEMENTSTIFT, usable as a Predicate(Of Object) view filter.
        ''' </summary>
        Public Function IsElementstiftFilter(de As Object) As Boolean
            Dim locResult As Boolean = False
            Try
                Dim locCSVFeature = TryCast(de, ClsCSVFeature)

                If locCSVFeature IsNot Nothing Then
                    If locCSVFeature.NorralorAttributes IsNot Nothing Then
                        If locCSVFeature.NorralorAttributes.Formelementtyp = oNORRALORAttributes.ENUM_FORMELEMENTTYP.ELEMENTSTIFT Then
                            locResult = True
                        End If
                    End If
                End If

            Catch ex As Exception
                Dim locMethod As String = String.Format("{0} - {1}()", ConstClassName, Reflection.MethodInfo.GetCurrentMethod.Name)
                MessageBox.Show(ex.Message, locMethod, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return locResult
        End Function

        ''' <summary>
        ''' Runs the whole verification for the given operation. It returns True only if no step
        ''' reports a problem, no feature already exists in the part program, and nothing throws.
        ''' </summary>
        Public Function Verify_All(ByRef i_cmds As Commands, ByRef _Operation As ENUM_OPERATION, Optional ByRef i_AsyncWorker As BackgroundWorker = Nothing) As Boolean

            ' The result starts False, so an exception anywhere leaves it False.
            Verify_All = False

            Dim locMETHOD As String = String.Format("{0} - {1}", ConstClassName, Reflection.MethodInfo.GetCurrentMethod.Name)
            Try

                ' StatusFeatures is cleared first, so each run collects its warnings from scratch.
                Me.StatusFeatures.Clear()

                Trace.WriteLine(String.Format("{0}", locMETHOD))

                Dim AllSelectedCSVFeatures As List(Of ICSVFeature) = New List(Of ICSVFeature)

                For Each CSVFeatureAndOperation As ICSVFeature In AllCSVFeaturesAndOperationsInExecutionOrder

                    If CSVFeatureAndOperation.IsMarkedForWriteIt = True Then
                        AllSelectedCSVFeatures.Add(CSVFeatureAndOperation)
                    End If

                Next


                Dim locCSVFeaturesAndOPRFiltered As New ICSVFeatures

                ' VERIFYANDUPDATESELECTED keeps only the marked items; every other operation keeps
                ' all items in execution order.
                For Each i_CSVFeatureAndOPR As ICSVFeature In AllCSVFeaturesAndOperationsInExecutionOrder

                    Select Case _Operation
                        Case ENUM_OPERATION.VERIFY_ALL, ENUM_OPERATION.VERIFY_VERIFYONLY, ENUM_OPERATION.SELECTIVEEXPORT
                            locCSVFeaturesAndOPRFiltered.Add(i_CSVFeatureAndOPR)

                        Case ENUM_OPERATION.VERIFYANDUPDATESELECTED
                            If i_CSVFeatureAndOPR.IsMarkedForWriteIt = True Then
                                locCSVFeaturesAndOPRFiltered.Add(i_CSVFeatureAndOPR)
                            End If

                        Case Else
                            locCSVFeaturesAndOPRFiltered.Add(i_CSVFeatureAndOPR)
                    End Select


                Next

                Dim statPGBValueLine As New Common.BasisKlassen.ClsStatusBarInfo

                Trace.WriteLine(String.Format("{0} - Step 1", locMETHOD))

                ' Case eine Daten sind in der ListOfFeatures
                statPGBValueLine.IsIndeterminate = False
                statPGBValueLine.PGBMaximum = locCSVFeaturesAndOPRFiltered.Count
                statPGBValueLine.Message = "Analyzing supported Features and Operations ... "
                statPGBValueLine.Visibility = Visibility.Visible
                statPGBValueLine.HasAllDefined = True


                For Each CSVFeatureAndOperation In locCSVFeaturesAndOPRFiltered

                    ' IndexOf plus one gives the 1-based position, so the first item reports 1 of
                    ' Count.
                    Dim itemNumber = locCSVFeaturesAndOPRFiltered.IndexOf(CSVFeatureAndOperation) + 1

                    statPGBValueLine.Value = itemNumber

                    If i_AsyncWorker IsNot Nothing Then
                        If i_AsyncWorker.IsBusy = True Then
                            statPGBValueLine.ReportProgressInPercentage(i_AsyncWorker, itemNumber, locCSVFeaturesAndOPRFiltered.Count, True)
                        End If
                    End If


                    Dim locCSV_OPR As CSV_OPR = TryCast(CSVFeatureAndOperation, CSV_OPR)

                    If locCSV_OPR IsNot Nothing Then

                        ' Unsupported operations are warned about whether or not they are marked.
                        If locCSV_OPR.IsFeatureSupported = False Then
                            Me.StatusFeatures.Add(New clsStatusFeature(
                                 locCSV_OPR.CSVFeature, ENUM_STATUS.STATUS_WARNING, ENUM_STATUS_TYPE.STATUS_TYPENOTYETSUPPORTED, locCSV_OPR.OperationType))
                        End If

                        ' Assure that all Features of the Command that don't exist yet in the part program are marked with IsMarkedForWriteIt = true
                        If locCSV_OPR.IsMarkedForWriteIt = True Then
                            For Each locCSVFeature In locCSV_OPR.FeatureInExecutionOrder
                                ' Each member is looked up in the part program commands by its
                                ' CSVFeatureName. A Nothing result is taken as absent, and the
                                ' member is then marked so that it gets written.
                                Dim locPcdCommand As Object = i_cmds.Item(locCSVFeature.CSVFeatureName)
                                If locPcdCommand Is Nothing Then
                                    ' This marking happens while the loop runs. A member visited
                                    ' after its operation is therefore already marked when the
                                    ' feature check below runs, and may receive an unsupported
                                    ' warning.
                                    locCSVFeature.IsMarkedForWriteIt = True
                                End If
                            Next
                        End If

                    End If

                    Dim locClsCSVFeature As ClsCSVFeature = TryCast(CSVFeatureAndOperation, ClsCSVFeature)

                    If locClsCSVFeature IsNot Nothing Then
                        If locClsCSVFeature.IsMarkedForWriteIt = True Then
                            ' Plain features are warned about only when marked for writing.
                            If locClsCSVFeature.IsFeatureSupported = False Then
                                Me.StatusFeatures.Add(New clsStatusFeature(
                                                      locClsCSVFeature, ENUM_STATUS.STATUS_WARNING, ENUM_STATUS_TYPE.STATUS_TYPENOTYETSUPPORTED, locClsCSVFeature.CSVFeatureType))
                            End If

                        End If
                    End If

                Next

                Trace.WriteLine(String.Format("{0} - Step 2", locMETHOD))

                Dim locErrorFound As Boolean = False

                ' The duplicate check runs only for VERIFY_ALL.
                Select Case _Operation

                    Case ENUM_OPERATION.VERIFY_ALL

                        If Me.Verify_ThatFeaturesInCSVFileExistsOnlyOnce(i_AsyncWorker) = False Then
                            locErrorFound = True
                        End If

                End Select

                ' Steps 3 to 6 always run, even after an earlier failure, so all their findings
                ' are gathered in one pass. A failing step only sets locErrorFound.
                Trace.WriteLine(String.Format("{0} - Step 3", locMETHOD))

                ' Verify missing Featuren. Bspw Feature is part von einem KONT hat aber für die darunter
                ' nicht existiert und auch in der Iteration es noch nicht existiert 
                If Verify_ThatAllNormteileArePresentNew(locCSVFeaturesAndOPRFiltered, False, i_AsyncWorker) = False Then
                    locErrorFound = True
                End If


                Trace.WriteLine(String.Format("{0} - Step 4", locMETHOD))


                ' Unlike steps 3 and 5, this step and step 6 receive no filtered list, only the
                ' worker.
                If Verify_ThatFeaturesThatWereMarkedToMirrorDidntExists(i_AsyncWorker) = False Then
                    locErrorFound = True
                End If

                Trace.WriteLine(String.Format("{0} - Step 5", locMETHOD))

                '' Verify that missing reference Features in Operation commands (Like KONT) 
                '' nicht existiert und auch in der Iteration es noch nicht existiert 
                If Me.Verify_ThatAllOPRAreDefinedCompletely(i_cmds, _Operation, locCSVFeaturesAndOPRFiltered, i_AsyncWorker) = False Then
                    locErrorFound = True
                End If

                Trace.WriteLine(String.Format("{0} - Step 6", locMETHOD))

                ' If in Profile 100mm on the Bild Page both side of the Feature are selected
                ' we verify here that it is important to remove these Features by the DimOperation
                If Verify_ThatAllDimensionOperationsHaveSupportedERule(i_AsyncWorker) = False Then
                    locErrorFound = True
                End If

                Trace.WriteLine(String.Format("{0} - Step 7", locMETHOD))

                ' Any entry in FeaturesThatExistsAlreadyInPP fails the run, even when every other
                ' step passes; that list is not filled in this method.
                If Me.FeaturesThatExistsAlreadyInPP.Count > 0 Then
                    locErrorFound = True
                End If

                If locErrorFound = False Then
                    Verify_All = True
                End If


                Trace.WriteLine(String.Format("{0} - All Done", locMETHOD))
            Catch ex As Exception
                MessageBox.Show(ex.Message, locMETHOD, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return Verify_All
        End Function

#End Region

    End Class
End Namespace
