' Holds the per-axis K-field entries of one feature as an ordered collection of ClsKFieldsPerAxis
' and converts between these entries and trace field text. Entries are added either by splitting a
' pipe-separated input string against a ClsCSVFeature, or by parsing the value text of one PCD
' trace field command whose axis segments have the form AXIS=K;K;K. GetTraceFieldValue rebuilds
' that AXIS=K;K;K|... text from the entries, and the two Find methods look entries up by axis
' token. Each method catches its own exceptions and shows them in a message box instead of
' rethrowing, so callers see a False, Nothing or empty result.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Windows
Imports PCDLRN

Imports Common.PCDWrapper.PCDWrp
Imports Common.CommonEnumerations
Imports Common.BasisKlassen
Imports Common.ProcessThePPCommands.ProcessThePPCommands

Namespace ProcessINSFile

    ''' <summary>
    ''' collection of oKFieldsPerAxis
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Public Class ClsKFieldsPerFeature
        Inherits System.Collections.ObjectModel.Collection(Of ClsKFieldsPerAxis)

        ''' <summary>
        ''' Joined with each method's name to form the title of the error message boxes in this
        ''' class.
        ''' </summary>
        Const ConstClassName As String = "ClsKFieldsPerAxis"

        ''' <summary>
        ''' NonSerialized, like the other backing fields here, so serializing the collection keeps
        ''' its entries but not the change manager, command or texts; these are Nothing after
        ''' deserialization.
        ''' </summary>
        <NonSerialized()> Protected _CM_DimCmd As ChangeManager_DimCmd
        Public Property CM_DimCmd As ChangeManager_DimCmd
            Get
                CM_DimCmd = _CM_DimCmd
            End Get
            Set(ByVal value As ChangeManager_DimCmd)
                _CM_DimCmd = value
            End Set
        End Property

        ''' <summary>
        ''' Passed to VerifyIf.IsLanromexTracefieldCmd when a trace field command is read.
        ''' </summary>
        <NonSerialized()> Protected _FeatureIDInTraceField As String 'Range Of Orientation|Of Location  ...'value it in a ClsCSVFeature-instance
        Public Property FeatureIDInTraceField As String
            Get
                FeatureIDInTraceField = _FeatureIDInTraceField
            End Get
            Set(ByVal value As String)
                _FeatureIDInTraceField = value
            End Set
        End Property

        ''' <summary>
        ''' The Command constructor creates this container and adds its one command to it.
        ''' </summary>
        <NonSerialized()> Protected _TraceFields As PCDCommandClass
        Public Property TraceFields As PCDCommandClass
            Get
                TraceFields = _TraceFields
            End Get
            Set(ByVal value As PCDCommandClass)
                _TraceFields = value
            End Set
        End Property 'LANROMEX.FeatureI.D-Commands like:	#IPD.Pla.PP1.A-plane;2=1.2

        ''' <summary>
        ''' Raw value text of the trace field command, in the AXIS=K;K|AXIS=K layout that
        ''' ReadKFieldsFromSinglePCDTraceFieldCommand splits into axis segments.
        ''' </summary>
        <NonSerialized()> Protected _TraceFieldValue As String
        Public Property TraceFieldValue As String
            Get
                TraceFieldValue = _TraceFieldValue
            End Get
            Set(ByVal value As String)
                _TraceFieldValue = value
            End Set
        End Property

        ''' <summary>
        ''' Leaves the collection empty, to be filled later through CreateInstanceFromInputString or
        ''' Add.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Wraps one trace field command and parses its K-fields into this collection; a rejected
        ''' or malformed command leaves the collection partly or wholly empty rather than throwing.
        ''' </summary>
        Public Sub New(ByVal Cmd As Command)
            Const constFunctionName As String = "Sub New()"
            Dim sFullMethodName As String = ConstClassName & " " & constFunctionName

            Try
                ' The backing field starts as Nothing, so it must be created before
                ' Me.TraceFields.Add is called.
                _TraceFields = New PCDCommandClass
                Me.TraceFields.Add(Cmd)
                Me.ReadKFieldsFromSinglePCDTraceFieldCommand(Cmd)
            Catch ex As Exception
                MessageBox.Show(ex.Message, sFullMethodName, MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try
        End Sub

        ''' <summary>
        ''' K-Fields in PCDLRN.TraceCommand
        ''' </summary>
        ''' <param name="_ChangeManager_DimCmd"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal _ChangeManager_DimCmd As ChangeManager_DimCmd)
            Const constFunctionName As String = "Sub New(1)"
            Dim sFullMethodName As String = ConstClassName & " " & constFunctionName

            Try
                ' The manager is kept so the parsed collection can be handed back to it as
                ' KFieldsFromPP; a manager without TraceFields leaves the collection empty.
                Me.CM_DimCmd = _ChangeManager_DimCmd
                If Me.CM_DimCmd.TraceFields Is Nothing Then
                    Exit Sub
                End If
                With Me.CM_DimCmd.TraceFields

                    ' Only a single trace field command is parsed; zero commands pass silently and
                    ' two or more show a notice, and in both cases KFieldsFromPP is not set here.
                    If .Count = 1 Then
                        ' KFieldsFromPP is assigned only when parsing reports success, so a
                        ' rejected command or an unknown axis letter leaves it untouched.
                        If Me.ReadKFieldsFromSinglePCDTraceFieldCommand(.Item(0)) Then
                            Me.CM_DimCmd.KFieldsFromPP = Me
                        End If
                    ElseIf .Count = 0 Then
                        'None supported: #IPD.Orn.RO1.X|Orn.RO1.Y;2=1.2
                    Else
                        MessageBox.Show("Not yet supported: TraceFields.Count = " & CStr(.Count) & vbCrLf & vbCrLf & CStr(Me.CM_DimCmd.cmdPCD.Type), "oCollectionOfKFieldsPerAxis - New(1)", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    End If
                End With

            Catch ex As Exception
                MessageBox.Show(ex.Message, sFullMethodName, MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try
        End Sub

        ''' <summary>
        ''' Splits the input at '|' and appends one ClsKFieldsPerAxis per segment, in input order.
        ''' Returns True only after every segment was added. When the CSV feature reports a
        ''' mismatch, nothing is added and False is returned. An exception partway through leaves
        ''' the entries added so far in place and returns False.
        ''' </summary>
        Public Function CreateInstanceFromInputString(ByVal _CSVFeature As ClsCSVFeature, _
                                                      ByVal _KFieldString As String, _
                                                      ByVal _Operation As ENUM_OPERATION) As Boolean
            Const constFunctionName As String = "CreateInstanceFromInputString"
            Dim sFullMethodName As String = ConstClassName & " " & constFunctionName
            CreateInstanceFromInputString = False
            Try
                ' Example: 'a|b|c' gives three segments. An empty input still gives one empty
                ' segment, because Split never returns an empty array.
                Dim aLines() As String = _KFieldString.Split("|"c)

                If _CSVFeature.Find_MismatchWithAxisNumber(aLines) Then
                    Select Case _Operation
                        ' For INVALID_AxisCombinations the mismatch is expected, so no message is
                        ' shown, but the function still exits with False.
                        Case ENUM_OPERATION.INVALID_AxisCombinations 'created in IIS-file but xls says: K=NONE
                            ' OK: no problem

                        Case Else
                            MessageBox.Show(String.Format("Mismatch between DirectionOfCheck and number of K-field columns{0}{0}{1}         {2}-({3}) <-> {4}-({5})", Environment.NewLine, _
                                                          _CSVFeature.CSVFeatureName, _
                                                          "DirectionOfCheck", _CSVFeature.DirectionOfCheck, _
                                                          "Flags", _CSVFeature.LanromexIDAttributes.Flags), _
                                                          sFullMethodName, MessageBoxButton.OK, MessageBoxImage.Information)

                    End Select
                    Exit Function
                End If

                ' 1-based position handed to each entry, so the first segment gets 1.
                Dim iCounter As Integer = 0
                For Each sLine As String In aLines
                    iCounter += 1

                    Dim oKFieldsPerAxis As New ClsKFieldsPerAxis(sLine, _CSVFeature, iCounter)
                    Me.Add(oKFieldsPerAxis)
                Next
                CreateInstanceFromInputString = True

            Catch ex As Exception
                MessageBox.Show(ex.Message, sFullMethodName, MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try
        End Function

        ''' <summary>
        ''' Returns the first entry that matches any token, trying tokens in array order and, for
        ''' each token, entries in collection order. An entry with a Tol compares Tol.AxisLetter
        ''' with the token. Other entries map AssignedToAxis X, Y, Z to '10', '11', '12' and RT to
        ''' '3' or '1' and compare those. Example: tokens {"11"} return the first Tol-less entry
        ''' assigned to Y. Returns Nothing when no entry matches.
        ''' </summary>
        Public Function FindByAxisLetter(ByVal sType As String()) As ClsKFieldsPerAxis
            Const constFunctionName As String = "FindByAxisLetter"
            Dim sFullMethodName As String = ConstClassName & " " & constFunctionName
            FindByAxisLetter = Nothing
            Try
                ' Reassigned for every Tol-less entry, so a mapping never carries over from one
                ' entry to the next.
                Dim aAssignedToAxis() As String = Nothing

                For R2 = 0 To sType.Length - 1
                    Dim sToken As String = sType(R2)

                    For Each oK In Me
                        'special for see .TolAttribute
                        If oK.Tol IsNot Nothing Then
                            If String.Equals(oK.Tol.AxisLetter, sToken) Then
                                FindByAxisLetter = oK
                                Exit Function
                            End If

                        Else
                            Select Case oK.AssignedToAxis
                                Case "X"
                                    aAssignedToAxis = {"10"} 'original characteristic
                                Case "Y"
                                    aAssignedToAxis = {"11"}
                                Case "Z"
                                    aAssignedToAxis = {"12"}
                                Case "RT"
                                    aAssignedToAxis = {"3", "1"} 'comments and meanwhile diameter
                                Case Else
                                    MessageBox.Show("Unsupported Axis Letter: " & oK.AssignedToAxis, "oKFieldsPerFeature - FindByAxisLetter()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                                    ' An empty array makes the loop below run zero times, so an
                                    ' entry with an unknown axis never matches; its message
                                    ' appears again for each token checked.
                                    aAssignedToAxis = New String() {}
                            End Select

                            'assign Lanromex-Ax-N to array
                            For R1 As Integer = 0 To aAssignedToAxis.Length - 1
                                If aAssignedToAxis(R1).Equals(sToken) Then
                                    FindByAxisLetter = oK
                                    Exit Function
                                End If
                            Next
                        End If
                    Next

                Next

            Catch ex As Exception
                MessageBox.Show(ex.Message, sFullMethodName, MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try
        End Function

        ''' <summary>
        ''' Compares AssignedToAxis directly with each token and considers only entries that have a
        ''' Tol, so entries without a Tol are never returned. The first match wins, in token order
        ''' and then collection order; Nothing if none.
        ''' </summary>
        Public Function FindByAssignedToAxis(ByVal sType As String()) As ClsKFieldsPerAxis
            Const constFunctionName As String = "FindByAssignedToAxis"
            Dim sFullMethodName As String = ConstClassName & " " & constFunctionName
            FindByAssignedToAxis = Nothing
            Try
                For R2 = 0 To sType.Length - 1
                    Dim sToken As String = sType(R2)

                    For Each oK In Me
                        If oK.Tol IsNot Nothing Then
                            If String.Equals(oK.AssignedToAxis, sToken) Then
                                FindByAssignedToAxis = oK
                                Exit Function
                            End If
                        End If
                    Next

                Next

            Catch ex As Exception
                MessageBox.Show(ex.Message, sFullMethodName, MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try
        End Function

        ''' <summary>
        ''' K-fields may be derived from a single PCD-Trace Field Command
        '''  #IPD.Pos.LO2.Z;2=1.2
        '''  #IPD.Pos.LO2.Z|#IPD.Pos.LO2.Y;2=1.2
        ''' </summary>
        ''' <param name="cmdTraceField"></param>
        ''' <returns>True if successful</returns>
        ''' <remarks></remarks>
        Private Function ReadKFieldsFromSinglePCDTraceFieldCommand(ByVal cmdTraceField As Command) As Boolean
            ' Appends each parsed entry to this collection as soon as its segment is done, so an
            ' early exit keeps the entries of earlier segments.
            Const constFunctionName As String = "ReadKFieldsFromSinglePCDTraceFieldCommand"
            Dim sFullMethodName As String = ConstClassName & " " & constFunctionName
            ReadKFieldsFromSinglePCDTraceFieldCommand = False
            Try
                ' TraceFieldValue is filled before the Lanromex check, so it is set even when the
                ' command is then rejected.
                Me.TraceFieldValue = cmdTraceField.GetText(CType(258, ENUM_FIELD_TYPES), 0)
                cmdTraceField.GetText(CType(257, ENUM_FIELD_TYPES), 0)

                ' A rejected command returns False with no message and no entries added.
                If Not VerifyIf.IsLanromexTracefieldCmd(cmdTraceField, Me.FeatureIDInTraceField) Then
                    Exit Function
                End If

                ' Kept index-aligned with aAxNumbers: malformed segments get a Nothing
                ' placeholder, so index R always refers to segment R.
                Dim _KFieldsPerAxisCollection As New List(Of ClsKFieldsPerAxis)
                Dim aAxNumbers As String() = Me.TraceFieldValue.Split("|"c)

                For R = 0 To aAxNumbers.Length - 1
                    ' Example: ' y = a;b ' becomes 'y ' and ' a;b', and after Trim and ToUpper the
                    ' axis is 'Y'. A segment that does not split into exactly two parts at '='
                    ' adds no entry.
                    Dim aSingleAxNumber As String() = aAxNumbers(R).Trim.Split("="c)
                    If aSingleAxNumber.Length = 2 Then
                        _KFieldsPerAxisCollection.Add(New ClsKFieldsPerAxis)

                        Dim sPcdAxisLetter As String = aSingleAxNumber(0).Trim.ToUpper  'X,Y,Z or RT
                        ' An unknown axis letter aborts the whole parse with False, but the
                        ' entries of earlier segments remain in the collection.
                        If Not VerifyIf.IsPCDAxisLetter(sPcdAxisLetter) Then
                            Exit Function
                        Else
                            _KFieldsPerAxisCollection(R).AssignedToAxis = sPcdAxisLetter

                            ' Each K name is looked up in ENUM_K2005, then ENUM_K2006, then
                            ' ENUM_K2434, and the first enum with a member of that name takes the
                            ' value. A name found in none of them is ignored. If two names hit the
                            ' same enum, the later one overwrites the earlier.
                            Dim aSingleKFieldNumbers As String() = aSingleAxNumber(1).Trim.Split(";"c)
                            For K = 0 To aSingleKFieldNumbers.Length - 1 'K-fields K2005.K2006.K2434
                                Dim key As Boolean = False
                                Dim KFieldNumber As String = aSingleKFieldNumbers(K).Trim.ToUpper
                                ' Compares the uppercased K name with each member name using
                                ' case-sensitive String.Equals, so only member names written in
                                ' uppercase can match.
                                For Each sItem As Integer In CType(System.Enum.GetValues(GetType(ENUM_K2005)), Integer())

                                    Dim en_sItem As String = CStr(sItem)
                                    Dim so_sItem As String = CType(System.Enum.Parse(GetType(ENUM_K2005), en_sItem), ENUM_K2005).ToString

                                    If String.Equals(KFieldNumber, so_sItem) Then
                                        _KFieldsPerAxisCollection(R).K2005.Value = CType(System.Enum.Parse(GetType(ENUM_K2005), en_sItem), ENUM_K2005)
                                        key = True
                                        Exit For
                                    End If
                                Next

                                ' Tried only when no ENUM_K2005 name matched.
                                If Not key Then
                                    For Each sItem As Integer In CType(System.Enum.GetValues(GetType(ENUM_K2006)), Integer())

                                        Dim en_sItem As String = CStr(sItem)
                                        Dim so_sItem As String = CType(System.Enum.Parse(GetType(ENUM_K2006), en_sItem), ENUM_K2006).ToString

                                        If String.Equals(KFieldNumber, so_sItem) Then
                                            _KFieldsPerAxisCollection(R).K2006.Value = CType(System.Enum.Parse(GetType(ENUM_K2006), en_sItem), ENUM_K2006)
                                            key = True
                                            Exit For
                                        End If
                                    Next
                                End If

                                ' Tried only when neither earlier enum matched; no flag is set
                                ' afterwards because this is the last lookup.
                                If Not key Then
                                    For Each sItem As Integer In CType(System.Enum.GetValues(GetType(ENUM_K2434)), Integer())

                                        Dim en_sItem As String = CStr(sItem)
                                        Dim so_sItem As String = CType(System.Enum.Parse(GetType(ENUM_K2434), en_sItem), ENUM_K2434).ToString

                                        If String.Equals(KFieldNumber, so_sItem) Then
                                            _KFieldsPerAxisCollection(R).K2434.Value = CType(System.Enum.Parse(GetType(ENUM_K2434), en_sItem), ENUM_K2434)
                                            Exit For
                                        End If
                                    Next
                                End If

                            Next

                            ' Added only after all of this segment's K names have been processed.
                            Me.Add(_KFieldsPerAxisCollection(R))
                        End If
                    Else
                        _KFieldsPerAxisCollection.Add(Nothing)
                    End If

                Next

                ReadKFieldsFromSinglePCDTraceFieldCommand = True

            Catch ex As Exception
                MessageBox.Show(ex.Message, sFullMethodName, MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try
        End Function

        ''' <summary>
        ''' the PCDfile-TraceFieldValue is composed
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>format: A=2;3;0|B=;;0|C=2</remarks>
        Public Function GetTraceFieldValue() As String
            ' Builds AXIS=K;K;K text joined by '|' from entries that have a Tol and at least one K
            ' value other than NONE; every other entry is left out entirely. Within an entry, the
            ' values that are set appear in the order K2005, K2006, K2434, separated by ';' with
            ' no empty slots. Example: an X entry with K2005 and K2434 set and a Y entry with only
            ' K2006 set give 'X=<K2005>;<K2434>|Y=<K2006>'.
            GetTraceFieldValue = String.Empty
            Const constFunctionName As String = "GetTraceFieldValue"
            Dim sFullMethodName As String = ConstClassName & " " & constFunctionName
            Try
                Dim sTraceFieldText As String = String.Empty
                ' Counts written axis segments starting from -1, so the first segment written gets
                ' no leading '|'.
                Dim iNumberOfAxes As Integer = -1
                For Each oKPerAxisItem In Me
                    ' Reset for each entry; -1 means no K value has been written for this axis
                    ' yet, which decides whether a ';' goes before the next value.
                    Dim iNumberOfKFields As Integer = -1
                    If oKPerAxisItem.Tol IsNot Nothing Then
                        If oKPerAxisItem.K2005.Value = ENUM_K2005.NONE AndAlso _
                           oKPerAxisItem.K2006.Value = ENUM_K2006.NONE AndAlso _
                           oKPerAxisItem.K2434.Value = ENUM_K2434.NONE Then
                            Continue For 'no fields found
                        End If

                        iNumberOfAxes += 1
                        If iNumberOfAxes > 0 AndAlso iNumberOfAxes < Me.Count Then
                            'separator between AxesFields
                            sTraceFieldText &= "|"
                        End If
                        sTraceFieldText &= oKPerAxisItem.AssignedToAxis & "="

                        If oKPerAxisItem.K2005.Value <> ENUM_K2005.NONE Then
                            sTraceFieldText &= oKPerAxisItem.K2005.sValue
                            iNumberOfKFields += 1
                        End If 'K-field1

                        If oKPerAxisItem.K2006.Value <> ENUM_K2006.NONE Then
                            If iNumberOfKFields > -1 Then
                                'separator between KFields
                                sTraceFieldText &= ";"
                            End If
                            sTraceFieldText &= oKPerAxisItem.K2006.sValue
                            iNumberOfKFields += 1
                        End If 'K-field2

                        If oKPerAxisItem.K2434.Value <> ENUM_K2434.NONE Then
                            If iNumberOfKFields > -1 Then
                                'separator between KFields
                                sTraceFieldText &= ";"
                            End If
                            sTraceFieldText &= oKPerAxisItem.K2434.sValue
                        End If 'K-field3
                    End If 'Tol isNot Nothing

                Next
                GetTraceFieldValue = sTraceFieldText

            Catch ex As Exception
                MessageBox.Show(ex.Message, sFullMethodName, MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End Try
        End Function
    End Class
End Namespace
