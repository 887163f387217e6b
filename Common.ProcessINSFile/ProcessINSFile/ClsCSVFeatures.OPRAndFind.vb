' Builds mirrored copies of OPR operations, orders an OPR's features by role, checks mandatory
' roles, collects standard-part requests from measurement strategy parameters and finds features
' by name. Mirroring clones the OPR and then rewrites every linked feature and ID through
' Get_MirroredFeatureID and Mirror_CSVFeature, linking each mirrored feature back to the clone.
' SortOPRFeaturesInExecutionOrder fills FeatureInExecutionOrder, which the mirroring step later
' walks and replaces in place. The one-argument lookup functions compare against the shared field
' i_IDToFind, which must be set first. Most methods catch exceptions, show a message box and
' return what they had built up to the failure.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports System.Windows

Imports ClassArithmetic
Imports Common.CommonEnumerations
Imports Common.Helper
Imports Common.ProcessIPDFile.ClsFlatIPD_Interface

Namespace ProcessINSFile
    Partial Public Class ClsCSVFeatures
        Inherits ObservableCollection(Of ClsCSVFeature)

#Region "Private Fields"
#End Region
        ''' <summary>
        ''' Returns a clone of the OPR in which names, the MST measure reference, the Features list,
        ''' pair features and execution-order features are all mirrored. Each mirrored feature's OPR
        ''' is pointed at the clone, not at the source. If a step throws, a message is shown and the
        ''' partly mirrored clone is still returned.
        ''' </summary>
        Private Function Mirror_OPR(ByRef OPRToMirror As CSV_OPR) As CSV_OPR
            Dim instance_OPR As New CSV_OPR
            Try
                instance_OPR = New CSV_OPR
                instance_OPR = OPRToMirror.Clone
                instance_OPR.Name = Get_MirroredFeatureID(OPRToMirror.Name)

                instance_OPR.CSVFeature = Mirror_CSVFeature(OPRToMirror.CSVFeature)


                ' IsMirroredAlready stops the same MST from being rewritten twice when it is
                ' reached again through another feature or OPR.
                If instance_OPR.CSVFeature.MST IsNot Nothing Then
                    Dim CorrectValue = instance_OPR.CSVFeature.MST.FindParamValueByRolename("TELRILIN_MEASURE_REF")
                    If Not String.IsNullOrEmpty(CorrectValue) Then
                        If instance_OPR.CSVFeature.MST.IsMirroredAlready = False Then
                            Dim InstancePair = instance_OPR.CSVFeature.MST.FindParamPairByRolename("TELRILIN_MEASURE_REF")
                            If InstancePair IsNot Nothing Then
                                ' The parameter value is changed first, and then the raw input
                                ' line gets the same old-to-new ID swap, so the parsed value and
                                ' the text stay in step.
                                InstancePair.ParamValue = Get_MirroredFeatureID(CorrectValue)
                                ' Only whole occurrences of the old ID in the input line are swapped,
                                ' not those inside a longer name.
                                Dim newCSVInputLine = oCSV_MST.ReplaceWholeID(instance_OPR.CSVFeature.MST.CSVInputLine, CorrectValue, InstancePair.ParamValue)
                                instance_OPR.CSVFeature.MST.CSVInputLine = newCSVInputLine
                                instance_OPR.CSVFeature.MST.IsMirroredAlready = True
                            End If
                        End If
                    End If
                End If

                ' The mirrored feature has to point back to the clone, because Mirror_CSVFeature
                ' returns a new object that is not linked to it yet.
                instance_OPR.CSVFeature.OPR = instance_OPR

                Dim newFeatures = New List(Of String)
                ' Assigning to the loop variable does not change the list, so the mirrored names
                ' go into a new list that then replaces Features.
                For Each aFeature In instance_OPR.Features
                    aFeature = Get_MirroredFeatureID(aFeature)
                    newFeatures.Add(aFeature)
                Next
                instance_OPR.Features = newFeatures

                For Each oPairInst As oPair In instance_OPR.Pairs
                    ' The pair's name is read from its old feature before the next line swaps that
                    ' feature, so the order of these two lines matters.
                    oPairInst.FeatureName = Get_MirroredFeatureID(oPairInst.CSVFeature.CSVFeatureName)
                    oPairInst.CSVFeature = Mirror_CSVFeature(oPairInst.CSVFeature)
                    oPairInst.CSVFeature.OPR = instance_OPR
                Next

                ' The list is changed in place by position. Features that are already flagged as
                ' mirrored are left as they are.
                For i = 0 To instance_OPR.FeatureInExecutionOrder.Count - 1 Step 1
                    Dim curMirrorCSVFeatureFromOPR = instance_OPR.FeatureInExecutionOrder(i)
                    If Not curMirrorCSVFeatureFromOPR.IsMirroredAlready Then
                        Dim curMirroredFeatureInstance = Mirror_CSVFeature(curMirrorCSVFeatureFromOPR)
                        instance_OPR.FeatureInExecutionOrder(instance_OPR.FeatureInExecutionOrder.IndexOf(curMirrorCSVFeatureFromOPR)) = curMirroredFeatureInstance

                        ' The execution-order entry that has the OPR's own mirrored name becomes
                        ' the OPR's main feature.
                        If curMirroredFeatureInstance.CSVFeatureName = instance_OPR.Name Then
                            instance_OPR.CSVFeature = curMirroredFeatureInstance
                            instance_OPR.CSVFeature.OPR = instance_OPR
                        End If

                        ' With no CONSTorDISTFeature, the back-link of the OPR's current main
                        ' feature is set again on each pass.
                        If instance_OPR.CONSTorDISTFeature Is Nothing Then
                            instance_OPR.CSVFeature.OPR = instance_OPR
                        End If

                    End If
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Mirror_OPR : " & OPRToMirror.Name, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return instance_OPR
        End Function
        ''' <summary>
        ''' Appends features to FeatureInExecutionOrder in the order of sExecutionOrder, not in pair
        ''' order. For each role, only the first pair with that role is used. If that pair's feature
        ''' is not found, the scan for that role stops, and no later pair with the same role is
        ''' tried. Roles that no pair carries add nothing. A role listed twice in sExecutionOrder
        ''' adds its feature twice.
        ''' </summary>
        Private Sub SortOPRFeaturesInExecutionOrder(ByRef curOPR As CSV_OPR, ByVal sExecutionOrder() As String)
            Try
                For Each iTELRILIN_Rolename As String In sExecutionOrder
                    For Each curOPRPair As oPair In curOPR.Pairs
                        If curOPRPair.RoleName = iTELRILIN_Rolename Then
                            Dim curExecutionOrderFeature As ClsCSVFeature = Nothing
                            ' Corner planes are looked up among AllPlaneFeatures first. The
                            ' general search is used only when that finds nothing.
                            If iTELRILIN_Rolename = "TELRILIN_CORNER_PLN" Then
                                curExecutionOrderFeature = FindCSVFeatureByName(curOPRPair.FeatureName, AllPlaneFeatures)
                                If curExecutionOrderFeature Is Nothing Then curExecutionOrderFeature = FindCSVFeatureByName(curOPRPair.FeatureName)
                            Else
                                curExecutionOrderFeature = FindCSVFeatureByName(curOPRPair.FeatureName)
                            End If

                            If curExecutionOrderFeature Is Nothing Then
                                Exit For
                            Else
                                ' The found feature gets its parent, role and OPR link here. For
                                ' TELRILIN_EDGE operations it is also flagged as measured inside a
                                ' contour point.
                                curExecutionOrderFeature.Parent = Me
                                curExecutionOrderFeature.RoleName = curOPRPair.RoleName
                                Select Case curOPR.OperationType
                                    Case "TELRILIN_EDGE"
                                        curExecutionOrderFeature.IsMeasuredAsFeatureInsideAContourPoint = True
                                End Select
                                curOPRPair.CSVFeature = curExecutionOrderFeature
                                curOPR.FeatureInExecutionOrder.Add(curExecutionOrderFeature)
                                curExecutionOrderFeature.OPR = curOPR
                                Exit For
                            End If
                        End If
                    Next
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, My.Application.Info.ProductName & vbNewLine & vbNewLine & "SortOPRFeaturesInExecutionOrder", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub
        ''' <summary>
        ''' Every mandatory role is recorded. Roles that no pair carries are also added to
        ''' Missing_TELRILIN_Rolenames. Both lists are appended without a duplicate check.
        ''' </summary>
        Private Sub Verify_IfOPRForMissingMandatoryFeatures(ByRef curOPR As CSV_OPR, ByVal sMandatoryPoints() As String)
            Try
                For Each iTELRILIN_Rolename As String In sMandatoryPoints
                    curOPR.Mandatory_TELRILIN_Rolenames.Add(iTELRILIN_Rolename)
                    ' Despite its name, nowMissing becomes True when a pair carries the role. The
                    ' role is recorded as missing only while it stays False.
                    Dim nowMissing As Boolean = False
                    For Each curOPRPair As oPair In curOPR.Pairs
                        If curOPRPair.RoleName = iTELRILIN_Rolename Then
                            nowMissing = True
                            Exit For
                        End If
                    Next
                    If Not nowMissing Then
                        curOPR.Missing_TELRILIN_Rolenames.Add(iTELRILIN_Rolename)
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, My.Application.Info.ProductName & vbNewLine & vbNewLine & "Verify_IfOPRForMissingMandatoryFeatures", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub
        ''' <summary>
        ''' Exact, case-sensitive match of the feature name against i_IDToFind. Its one-argument
        ''' Boolean shape fits Predicate(Of ClsCSVFeature).
        ''' </summary>
        Private Function FindCSVByID(ByVal locCSV As ClsCSVFeature) As Boolean
            If locCSV.CSVFeatureName = i_IDToFind Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' The result depends only on exact equality with i_IDToFind. Building the Regex still
        ''' throws ArgumentException when i_IDToFind is not a valid pattern.
        ''' </summary>
        Private Function FindCSVByRegex(ByVal locCSV As ClsCSVFeature) As Boolean
            Dim curRegex As Regex = New Regex(i_IDToFind)
            If locCSV.CSVFeatureName = i_IDToFind Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Same exact comparison as FindCSVByID, but against an MST's MSTName.
        ''' </summary>
        Private Function FindMSTByID(ByVal locMST As oCSV_MST) As Boolean
            If locMST.MSTName = i_IDToFind Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Same exact comparison, against an OPR's Name.
        ''' </summary>
        Private Function FindOPRByID(ByVal locCSV As CSV_OPR) As Boolean
            If locCSV.Name = i_IDToFind Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Appends the SET without a duplicate check. Any failure is only shown, not passed on.
        ''' </summary>
        Private Sub Add_LastFeatureSetToAllNonFeatures(ByRef curSET As CSV_SET)
            Try
                allNONFeatures.Add(curSET)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Add_LastFeatureSetToAllNonFeatures", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub
        ''' <summary>
        ''' Only features marked for writing count. Each TELRILIN_STANDARDPART pair yields one entry, and
        ''' entries are not merged. The type is matched by exact full name, so objects of derived
        ''' types fall through to Case Else.
        ''' </summary>
        Private Function Get_BenoetigteNormTeile() As List(Of NormteilBenoetigt)
            Dim locListstandardParts As New List(Of NormteilBenoetigt)
            Try
                For Each typFeat As Object In Me.AllCSVFeaturesAndOperationsInExecutionOrder
                    Dim curNameOfType As String = typFeat.GetType.FullName
                    Select Case curNameOfType
                        Case "Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature"
                            Dim curCSVFeat As ClsCSVFeature = CType(typFeat, ClsCSVFeature)
                            If curCSVFeat.IsMarkedForWriteIt Then
                                If curCSVFeat.MST IsNot Nothing Then
                                    If curCSVFeat.MST.ParamPairs IsNot Nothing Then
                                        For Each omstPair In curCSVFeat.MST.ParamPairs
                                            If omstPair.ParamName = "TELRILIN_STANDARDPART" Then
                                                ' The parameter value becomes the part ID and the
                                                ' feature's name records who needs it. A feature
                                                ' with two such parameters gives two entries.
                                                Dim Norm1 As New NormteilBenoetigt With {.FuerCSVFeature = curCSVFeat.CSVFeatureName, .ID = omstPair.ParamValue}
                                                locListstandardParts.Add(Norm1)
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        Case Else
                    End Select
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Get_BenoetigteNormTeile", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return locListstandardParts
        End Function
        ''' <summary>
        ''' Unlike Get_BenoetigteNormTeile, this ignores IsMarkedForWriteIt. It only considers
        ''' features whose Normteil is missing or of type UNBEKANNT, and it returns a Normteile
        ''' collection.
        ''' </summary>
        Private Function Get_BenoetigteNormTeileNeu() As Normteile
            Dim locListstandardParts As New Normteile
            Try
                For Each typFeat As Object In Me.AllCSVFeaturesAndOperationsInExecutionOrder
                    Dim curNameOfType As String = typFeat.GetType.FullName
                    Select Case curNameOfType
                        Case "Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature"
                            Dim curCSVFeat As ClsCSVFeature = CType(typFeat, ClsCSVFeature)
                            ' A feature whose standard part type is already known is skipped, so
                            ' it adds no request here.
                            If curCSVFeat.Normteil Is Nothing OrElse curCSVFeat.Normteil.Typ = NORMTEILTYP.UNBEKANNT Then
                                Dim curMST = curCSVFeat.GetOriginalMessStrategyName
                                Select Case curMST
                                    Case "TELRILIN_LD"
                                End Select
                                If curCSVFeat.MST IsNot Nothing Then
                                    If curCSVFeat.MST.ParamPairs IsNot Nothing Then
                                        For Each omstPair In curCSVFeat.MST.ParamPairs
                                            If omstPair.ParamName = "TELRILIN_STANDARDPART" Then
                                                Dim Norm1 As New Normteil With {.FuerCSVFeature = curCSVFeat.CSVFeatureName, .ID = omstPair.ParamValue}
                                                locListstandardParts.Add(Norm1)
                                            End If
                                        Next
                                    End If
                                End If
                            End If

                        Case Else
                    End Select
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Get_BenoetigteNormTeileNeu", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return locListstandardParts
        End Function
        ''' <summary>
        ''' Identical to FindCSVByID: exact, case-sensitive match against i_IDToFind.
        ''' </summary>
        Private Function FindID(ByVal locCSV As ClsCSVFeature) As Boolean
            If locCSV.CSVFeatureName = i_IDToFind Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' The item is inserted before the settings are copied, so it stays in the collection even
        ''' if the copy fails. An item without a Parent raises NullReferenceException, which is
        ''' shown and not rethrown. The settings go onto the item's Parent, not the item itself.
        ''' </summary>
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ClsCSVFeature)
            MyBase.InsertItem(index, item)
            Try
                item.Parent.CSVSettings = Me.CSVSettings
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ClsCSVFeatures - InsertItem()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

        'Just add another way to find a Feature by name rather than going through all the collections to do so.
        Public Function Find(ByVal ID As String) As ClsCSVFeature
            ' String.Equals compares ordinally and case-sensitively. The first match in collection
            ' order is returned, and Nothing when no name matches.
            For Each Test In Me
                If String.Equals(Test.CSVFeatureName, ID) Then
                    Return Test
                End If
            Next
            Return Nothing
        End Function

        'Returns the first feature whose name has exactly one match of the pattern, or Nothing.
        Public Function FindMatch(ByVal ID As String) As ClsCSVFeature
            ' ID is a regex pattern, not a literal, and an invalid pattern throws
            ' ArgumentException here. Example: pattern "P1" matches "P12" once, so "P12" is
            ' returned. A name like "P1_P1" has two matches and is skipped.
            Dim regex = New Regex(ID)
            For Each Test In Me
                If regex.Matches(Test.CSVFeatureName).Count = 1 Then
                    Return Test
                End If
            Next
            Return Nothing
        End Function

    End Class
End Namespace
