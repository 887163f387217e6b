Imports System.Text
Imports System.Collections.ObjectModel
Imports System.Windows

Imports System.ComponentModel

Imports System.Text.RegularExpressions

Imports Common.CommonEnumerations
Imports Common.SerializableCommentClasses
Imports Common.PCDWrapper
Imports Common.ProcessThePP2Commands

Imports Common.Math
Imports Common.Math.WAI

Namespace ProcessINSFile
    ''' <summary>
    ''' Shared helpers that read names and IDs from the part program. Each method catches its own
    ''' exceptions, shows them in a message box and returns its default, an empty string or the list
    ''' built so far, so callers never see an exception.
    ''' </summary>
    Public Class GiveMe
        'Const Variablen sichbar für alle innerhalb der Klasse
        Private Const ConstClassName As String = "GiveMe"

        ''' <summary>
        ''' Collects all matches of a regular expression in the comment lines of a feature.
        ''' </summary>
        ''' <param name="CSVFeature">The FEATURE_INS-feature to be checked.</param>
        ''' <param name="curRegex">The regular expression to search with.</param>
        ''' <returns>The found matches, separated by commas.</returns>
        Public Shared Function MatchesFromCommentLines(ByVal CSVFeature As ClsCSVFeature, ByVal curRegex As System.Text.RegularExpressions.Regex) As String
            Dim sThisFunctionsName As String = String.Format("{0} - {1}", ConstClassName, "MatchesFromCommentLines")
            'value of the return variable as default
            Dim sMatchString As String = String.Empty

            ' On any error the message is shown and an empty string is returned.
            Try
                ' NO TXT exit
                If CSVFeature.TXT Is Nothing Then
                    GoTo Exit_Function
                End If

                Dim pickedUpMatches As New List(Of String)
                'Processing of any comment line
                For Each sThisCommentLineElement As String In CSVFeature.TXT.Items
                    'picking up the searched substrings

                    Dim curMatchCollection As MatchCollection = curRegex.Matches(sThisCommentLineElement)

                    'looping through all found matches
                    For Each curMatch As Match In curMatchCollection
                        pickedUpMatches.Add(curMatch.Value)
                    Next
                Next
                ' All matches of all comment lines are joined in line order, e.g. "A1" and "B2"
                ' give "A1, B2". No matches give an empty string.
                sMatchString = String.Join(", ", pickedUpMatches.ToArray)
            Catch ex As Exception
                MessageBox.Show(ex.Message, sThisFunctionsName, MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
Exit_Function:
            Return sMatchString
        End Function

        ''' <summary>
        ''' Determining the feature name for the normal case of using the same FEATURE_INS name fpr only one feature in the part
        ''' </summary>
        ''' <param name="csvFeature">The FEATURE_INS.</param>
        ''' <param name="pcdCommands">The PCD Commands, as for example "PP2Cmds"</param>
        ''' <returns>The string with the data</returns>
        ''' <remarks>Inside the rarely used case in the inside looped case an OPs-name with ".ITEM[FEATURE]" could occure.</remarks>
        Public Shared Function TheFeatureNameFormPartProgram(ByVal csvFeature As ClsCSVFeature,
                                                             ByVal pcdCommands As PCDLRN.Commands) As String

            Dim sThisFunctionsName As String = String.Format("{0} - {1}", ConstClassName,
                                                         "TheFeatureNameFormPartProgram")
            'value of the return variable as default
            Dim PVFeatureName As String = String.Empty

            Try

                'Wenn es sich nicht um ein FEATURES_INS-Mass handelt 
                'oder um ein Raster-Mass handelt  
                'verlasse die Routine
                If (csvFeature.TXT Is Nothing) Then
                    ' Without comment lines the feature is not treated, and an empty name is
                    ' returned.
                    GoTo Exit_Function
                End If

                ' Normal Treatment for inside/outside circles and 4-edges
                Dim RegularPartProgamElement As PCDLRN.Command = pcdCommands.Item(csvFeature.CSVFeatureName)
                If (Not RegularPartProgamElement Is Nothing) Then
                    PVFeatureName = csvFeature.CSVFeatureName
                End If
                ' special Treatment for case of multiple choosing of one feature with the feature named loop
                ' The loop is inside a contour. The loop-name is a valid PCD-Element
                'processing a point inside an outer contour
                If csvFeature.IsMeasuredAsFeatureInsideAContourPoint Then

                    'getting the knwon element name in the partprogram
                    Dim CSVOPR As CSV_OPR = csvFeature.OPR
                    Dim OPRCommand As PCDLRN.Command = pcdCommands.Item(CSVOPR.Name)

                    'is the PCD-feature-element an outer contour based esf ?
                    If Not OPRCommand Is Nothing AndAlso New ClsCommandWrapper(OPRCommand, Nothing).IsESF Then

                        ' For example, operation "OPS1" and feature "F1" give "OPS1.ITEM[F1]".
                        ' ESFInfo parses this same form.
                        PVFeatureName = CSVOPR.Name & ".ITEM[" & csvFeature.CSVFeatureName & "]"
                        Return PVFeatureName
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, sThisFunctionsName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
Exit_Function:
            Return PVFeatureName
        End Function

        ''' <summary>
        ''' Determining the default ID without digits that the part program gives a new command of an obtype
        ''' </summary>
        ''' <param name="_cmds">The PCD Commands, as for example "PP2Cmds"</param>
        ''' <param name="_obtype">an obtype like PCDLRN.OBTYPE.OBTYPE_COPM0095</param>
        ''' <returns>The default ID without digits</returns>
        Public Shared Function TheDefaultIDForAnObtype(ByVal _cmds As PCDLRN.Commands, _
                                                       ByVal _obtype As PCDLRN.OBTYPE) As String

            Dim sThisFunctionsName As String = String.Format("{0} - {1}", ConstClassName,
                                                             "TheDefaultIDForAnObtype")
            'value of the return variable as default
            Dim StandardName As String = String.Empty

            Try

                ' A temporary command of the obtype is added only to learn which ID the part
                ' program would give it. It is removed at once so the program is left unchanged.
                Dim tmpCommand As PCDLRN.Command = _cmds.Add(_obtype, True)
                Dim tmpID As String = tmpCommand.ID
                tmpCommand.Remove()

                Dim sLookingForDigits As String = "\d"
                ' Every digit is removed, not only trailing ones: "PNT12" gives "PNT", "A1B2"
                ' gives "AB".
                StandardName = Regex.Replace(tmpID, sLookingForDigits, "")

            Catch ex As Exception
                MessageBox.Show(ex.Message, sThisFunctionsName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return StandardName
        End Function


        ''' <summary>
        ''' Determining the operations needed for deleting the candidates
        ''' </summary>
        ''' <param name="ICSVFeatureList">a list of all Featurs for one FEATURES_INS that have been selected by the operator for deletion on the list in the INS file viewer/editor</param>
        ''' <returns>The list of operations</returns>
        ''' <remarks></remarks>
        Public Shared Function OperationsFromDeletionCandidates(ByVal ICSVFeatureList As List(Of ICSVFeature), _
                                                                ByVal WrappedCommands As Common.PCDWrapper.ClsCommandsWrapper) As List(Of ICSVFeature)

            Dim sThisFunctionsName As String = String.Format("{0} - {1}", ConstClassName, _
            "OperationsFromDeletionCandidates")
            'value of the return variable as default
            Dim returnList As List(Of ICSVFeature) = New List(Of ICSVFeature)


            Dim featureID As String = String.Empty

            Try
                Dim ICSVFeatureHandled_ As List(Of ICSVFeature) = New List(Of ICSVFeature)

                For Each Ifeature_ As ICSVFeature In ICSVFeatureList
                    featureID = Ifeature_.ID
                    ' Only features with an ID of exactly 14 characters start a group, and
                    ' features already taken into an earlier group are skipped. The suffix filters
                    ' below read characters 12 and 13 of every ID in the list, so each ID there
                    ' must be at least 14 characters long, or the exception ends the loop.
                    If ICSVFeatureHandled_.IndexOf(Ifeature_) = -1 AndAlso Ifeature_.ID.Length = 14 Then

                        ' The two-letter suffix picks the grouping rule, e.g. an ID ending in "B1"
                        ' gives "B1".
                        Dim iPlusSuffix As String = Ifeature_.ID.Substring(12, 2)

                        ' A "B" suffix groups neighbours with the same suffix, walking backwards
                        ' and then forwards from this feature.
                        If iPlusSuffix.StartsWith("B") Then
                            'Leading steps (max 10 allowed) inside a contour
                            Dim featureList_ As List(Of ICSVFeature) = ICSVFeatureList.Where(Function(x) String.Equals(x.ID.Substring(12, 2), iPlusSuffix)).ToList()
                            Dim index_ As Integer = featureList_.IndexOf(Ifeature_)
                            'List including all concerned PP points for one points of the ICSVImportOPSList-List
                            Dim LeadingList As List(Of ICSVFeature) = New List(Of ICSVFeature)


                            ' The backward walk takes at most 10 features. It stops at the start
                            ' of the list, or at the first feature whose RMEAS feature starts with
                            ' "<", which is still taken in.
                            Dim stepsBefore As Integer = 1

                            Do
                                Dim tmpIndex As Integer = index_ - stepsBefore
                                If (tmpIndex = -1) Then
                                    'List ibegin reached
                                    Exit Do
                                End If
                                Dim tmpIFeature As ICSVFeature = featureList_.Item(tmpIndex)
                                If tmpIFeature Is Nothing Then
                                    Exit Do
                                End If
                                ' Each neighbour is looked up in the part program by its ID, and
                                ' its RMEAS feature is read before the check below.
                                Dim tmpICommandWrapper As New ClsCommandWrapper(WrappedCommands.Cmds.Item(tmpIFeature.ID), Nothing)
                                tmpICommandWrapper.WFeature.ReadRmeasFeature()

                                If Not tmpICommandWrapper.WFeature.RMeasFeature Is Nothing AndAlso
                                        tmpICommandWrapper.WFeature.RMeasFeature.StartsWith("<") Then
                                    LeadingList.Add(tmpIFeature)
                                    Exit Do
                                End If
                                LeadingList.Add(tmpIFeature)
                                stepsBefore += 1
                                If (stepsBefore = 11) Then
                                    '10 allowed steps handled
                                    Exit Do
                                End If
                            Loop
                            ' Reversing turns the backward walk into program order, so the
                            ' earliest leading feature comes first.
                            LeadingList.Reverse()

                            ' The collection holds the leading features, then this feature. The
                            ' forward walk compares against the last element, so this order
                            ' decides which feature the next one must reference.
                            Dim ListOfCollectionOfCSVFeature As New CollectionOfCSVFeature(LeadingList.ToArray)

                            ListOfCollectionOfCSVFeature.Add(CType(Ifeature_, ClsCSVFeature))

                            ' The forward walk follows a chain. A feature is taken only if its
                            ' RMEAS feature equals the ID of the feature added just before it. At
                            ' most 10 are taken.
                            Dim stepsBehind As Integer = 1
                            Do
                                Dim tmpIndex As Integer = index_ + stepsBehind
                                If (tmpIndex > featureList_.Count - 1) Then
                                    'List window overload
                                    Exit Do
                                End If
                                Dim tmpIFeature As ICSVFeature = featureList_.Item(tmpIndex)
                                If tmpIFeature Is Nothing Then
                                    Exit Do
                                End If
                                Dim tmpICommandWrapper As New ClsCommandWrapper(WrappedCommands.Cmds.Item(tmpIFeature.ID), Nothing)
                                tmpICommandWrapper.WFeature.ReadRmeasFeature()
                                Dim ActualFeature As ClsCSVFeature = ListOfCollectionOfCSVFeature.Last

                                If Not String.Equals(tmpICommandWrapper.WFeature.RMeasFeature, ActualFeature.ID) Then
                                    Exit Do
                                End If
                                ListOfCollectionOfCSVFeature.Add(CType(tmpIFeature, ClsCSVFeature))
                                ' Followers are marked as handled so they do not start an
                                ' operation of their own. Leading features are not marked.
                                ICSVFeatureHandled_.Add(tmpIFeature)
                                stepsBehind += 1
                                If (stepsBehind = 11) Then
                                    '10 allowed steps handled
                                    Exit Do
                                End If
                            Loop

                            ' One operation is built for each starting feature, from that feature
                            ' and its collected chain.
                            Dim CSVOPR_ As New CSV_OPR(CType(Ifeature_, ClsCSVFeature), ListOfCollectionOfCSVFeature)
                            returnList.Add(CSVOPR_)

                        ElseIf iPlusSuffix.EndsWith("K") Then
                            Dim featureList_ As List(Of ICSVFeature) = ICSVFeatureList.Where(Function(x) String.Equals(x.ID.Substring(12, 2), iPlusSuffix)).ToList()
                            Dim index_ As Integer = featureList_.IndexOf(Ifeature_)
                            'List including all concerned PP points for one points of the ICSVImportOPSList-List
                            Dim equalNameListListOfCollectionOfCSVFeature As List(Of ICSVFeature) = New List(Of ICSVFeature)

                            ' SingleOrDefault throws if two features carry the same "_01" ID. The
                            ' catch then ends the whole grouping.
                            Dim checkIFeature_ As ICSVFeature = featureList_.Where(Function(x) String.Equals(x.ID, Ifeature_.ID & "_01")).SingleOrDefault()
                            If (checkIFeature_ Is Nothing) Then
                                Continue For
                            End If
                            Dim ToDeleteFirstPoint As Integer = ICSVFeatureList.IndexOf(checkIFeature_)
                            Dim ToDeleteLastPoint As Integer = ICSVFeatureList.IndexOf(Ifeature_)

                            Dim CollectionOfCSVFeature_ As New CollectionOfCSVFeature

                            ' If the "_01" feature comes after this feature in the list, the range
                            ' is empty and the operation gets no features.
                            For index As Integer = ToDeleteFirstPoint To ToDeleteLastPoint
                                Dim tmpIi As ICSVFeature = ICSVFeatureList.Item(index)
                                CollectionOfCSVFeature_.Add(CType(tmpIi, ClsCSVFeature))
                            Next

                            'TGHAI derived from the OPS created for the knwon-Featuers
                            Dim CSVOPR_ As New CSV_OPR(CType(Ifeature_, ClsCSVFeature), CollectionOfCSVFeature_)
                            returnList.Add(CSVOPR_)

                        End If


                    End If
                Next


            Catch ex As Exception
                ' The message names the feature being processed when the failure happened.
                ' returnList still holds the operations built before it.
                MessageBox.Show(String.Format("{0}{1}{1}Feature ID = {2}", ex.Message, System.Environment.NewLine, featureID), sThisFunctionsName, MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            Return returnList
        End Function


        ''' <summary>
        ''' Builds the PO point ID for the given company value. Unsupported values show a message
        ''' and return an empty string.
        ''' </summary>
        Public Shared Function PO_PointIDBasedOnCompanyName(ByVal Firma As ENUM_COMPANIES, _
                                                            ByVal ID As String, _
                                                            Optional ByVal IsNebenRPS As Boolean = False) As String
            Dim sThisFunctionsName As String = String.Format("{0} - {1}", ConstClassName, _
                                                             "PO_PointIDBasedOnCompanyName")
            'value of the return variable as default
            Dim returnString As String = String.Empty

            Try

                Select Case Firma
                    Case ENUM_COMPANIES.BaseCompany, ENUM_COMPANIES.VW_Wolfsburg,
                         ENUM_COMPANIES.VW_Kassel, ENUM_COMPANIES.VW_Zwickau
                        ' The ID gets a suffix here, e.g. "X" gives "X_PO".
                        returnString = ID & "_PO"
                    Case Common.CommonEnumerations.ENUM_COMPANIES.Valvivia_Chattanooga,
                         Common.CommonEnumerations.ENUM_COMPANIES.Valvivia_Neckarsulm,
                         Common.CommonEnumerations.ENUM_COMPANIES.Valvivia_Gyoer

                        ' The ID gets a prefix here, e.g. "X" gives "_X".
                        returnString = "_" & ID

                    Case Else
                        Throw New Exception("Not yet supported company: " & Firma.ToString())
                End Select

                ' "_N" is appended to either form, e.g. "X_PO_N" or "_X_N". It is never appended
                ' when the company value is unsupported, because the throw skips this step.
                If IsNebenRPS Then
                    returnString = returnString & "_N"
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, sThisFunctionsName & " : " & Firma.ToString(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return returnString
        End Function

        ''' <summary>
        ''' Splits a ".ITEM[...]" expression into the ESF command name and the internal feature ID,
        ''' and reads that feature's data from the ESF command.
        ''' </summary>
        Public Class ESFInfo
            Private _PCDCmds As PCDLRN.Commands
            <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
            Protected _ESFIdInPP As String
            <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
            Protected _InternalFeatureID As String
            <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
            Protected _Uid As Common.PCDWrapper.ClsUID
            <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
            Protected _InternalFeatureData As ClsVWFeature
            Public Sub New(ByVal sDotItemExpression As String, ByVal _cmds As PCDLRN.Commands)
                Try
                    PCDCmds = _cmds
                    ' "OPS1.ITEM[F1]" splits into "OPS1.ITEM", "F1" and "". Any other shape leaves
                    ' both IDs and Uid unset.
                    Dim tarr() As String = sDotItemExpression.Split(New Char() {"["c, "]"c})
                    If tarr.Length = 3 Then
                        _InternalFeatureID = tarr(1)
                        _ESFIdInPP = tarr(0).Replace(".ITEM", "")

                        Dim esfCmdInPP As PCDLRN.Command = _cmds.Item(ESFIdInPP)

                        If (Not esfCmdInPP Is Nothing) Then
                            ' The unique ID is kept so that ESFCmdInPP finds the command by Uid
                            ' rather than by name. Uid stays Nothing if no command has that name.
                            _Uid = New Common.PCDWrapper.ClsUID(esfCmdInPP, _cmds)
                        End If
                    End If

                Catch ex As Exception
                    MessageBox.Show(ex.Message, "GiveMe - ESFInfo Sub New()", MessageBoxButton.OK, MessageBoxImage.Warning)

                End Try
            End Sub
            Public Property PCDCmds As PCDLRN.Commands
                Get
                    Return _PCDCmds
                End Get
                Set(ByVal value As PCDLRN.Commands)
                    _PCDCmds = value
                End Set
            End Property
            Public Property ESFIdInPP As String
                Get
                    Return _ESFIdInPP
                End Get
                Set(ByVal value As String)
                    _ESFIdInPP = value
                End Set
            End Property
            Public ReadOnly Property ESFCmdInPP() As PCDLRN.Command
                Get
                    ' Returns Nothing unless both the commands and the Uid are set.
                    If (Not PCDCmds Is Nothing And Not Uid Is Nothing) Then
                        Return PCDCmds.FindByUniqueID(Uid.Hi, Uid.Lo)
                    End If
                    Return Nothing
                End Get
            End Property
            Public Property InternalFeatureID As String
                Get
                    Return _InternalFeatureID
                End Get
                Set(ByVal value As String)
                    _InternalFeatureID = value
                End Set
            End Property
            Public ReadOnly Property InternalFeatureSubStringInESD As String
                Get
                    If VerifyIf.IsESFeatureForVW(ESFCmdInPP) Then
                        ' The first of the data points DP1 to DP6 whose FeatureID equals
                        ' InternalFeatureID wins. The result is an empty string if none matches or
                        ' the command is not such an ESF.
                        For Each sDataPoint As String In {"DP1", "DP2", "DP3", "DP4", "DP5", "DP6"}
                            Dim sSearchedFeatureID As String = CStr(ESFCmdInPP.GetToolkitData(sDataPoint & "FeatureID"))
                            If Not String.IsNullOrEmpty(sSearchedFeatureID) _
                                                 AndAlso String.Equals(sSearchedFeatureID, InternalFeatureID) Then
                                Return sDataPoint
                            End If
                        Next
                    End If
                    Return String.Empty
                End Get
            End Property
            Public Property Uid As Common.PCDWrapper.ClsUID
                Get
                    Return _Uid
                End Get
                Set(ByVal value As Common.PCDWrapper.ClsUID)
                    _Uid = value
                End Set
            End Property
            Public ReadOnly Property InternalFeatureData As ClsVWFeature
                Get
                    ' The data is read once and cached. Later changes to InternalFeatureID or Uid
                    ' do not refresh it.
                    If (_InternalFeatureData Is Nothing) Then
                        _InternalFeatureData = ClsVWFeature.Read_VWFeature(InternalFeatureSubStringInESD, ESFCmdInPP)
                    End If

                    Return _InternalFeatureData
                End Get
            End Property

        End Class

    End Class

    ''' <summary>
    ''' The Formerly TorlaRia ID-note attributes
    ''' </summary>
    ''' <remarks>
    ''' 4th digit (essential):
    ''' [C]O[MON]
    ''' [L]EFT[_ONLY] and [N]O[N-RELATED]-[C]OMON
    ''' The ID-name is coded bvased on the schema of a CIL ID-name like
    ''' [RealPointID][ContourPoint]-[FourTyp]-[FourWayFeatureSign]LRC{Optional}
    ''' </remarks>
    <Serializable()> _
        Public Class oTorlaRiaIDAttributes
        Implements ICloneable

        Private Const ConstClassName As String = "oTorlaRiaIDAttributes"

        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Protected _CSVFeature As ClsCSVFeature
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Protected _FeatureLRCLetter As String
        Protected _TypeOfCheck As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Protected _DirectionOfCheck As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Protected _FeatureStatus As ENUM_GM_FEATURESTATUS

        Public Sub New()
            _FeatureLRCLetter = String.Empty
            _TypeOfCheck = String.Empty
            _DirectionOfCheck = String.Empty
            _FeatureStatus = ENUM_GM_FEATURESTATUS.UNKNOWN
        End Sub

        Public Sub New(ByVal _locCSVFeature As ClsCSVFeature)

            'default initialize of public properties
            _FeatureLRCLetter = String.Empty
            _TypeOfCheck = String.Empty
            _DirectionOfCheck = String.Empty
            _FeatureStatus = ENUM_GM_FEATURESTATUS.UNKNOWN

            Dim sThisFunctionsName As String =
                String.Format("{0} - {1}", ConstClassName, "Sub New()")

            Try

                'zuerst die allgemeinen Kopfdaten
                _CSVFeature = _locCSVFeature

                ' The name is read by position. Character 4 gives the type, 5 the LRC letter and 6
                ' the direction. For example "ABCDXLZ" gives type "X", status LEFT_ONLY and
                ' direction "Z".
                If Me.CSVFeature.CSVFeatureName.Length <> 7 Then
                    System.Diagnostics.Debug.WriteLine("Unexpected feature name length: " & Me.CSVFeature.CSVFeatureName)
                End If
                Me.FeatureLRCLetter = Me.CSVFeature.CSVFeatureName.Substring(5, 1)
                Select Case Me.FeatureLRCLetter
                    Case "C"
                        Me.FeatureStatus = ENUM_GM_FEATURESTATUS.COMON
                    Case "L"
                        Me.FeatureStatus = ENUM_GM_FEATURESTATUS.LEFT_ONLY
                    Case "R"
                        Me.FeatureStatus = ENUM_GM_FEATURESTATUS.RIGHT_ONLY
                    ' An unknown letter ends the constructor via the catch. FeatureLRCLetter keeps
                    ' the letter, status stays UNKNOWN, and type and direction stay empty. A name
                    ' shorter than 6 characters ends the same way.
                    Case Else
                        'problems
                        Throw New Exception("Unknow FeatureStatus: " & Me.FeatureLRCLetter)
                End Select

                'Side Effects wie Kollision sind out-of-sope

                ' das siebte Zeichen im FeatureID-Namen die Merkmalsrichtung
                Me.DirectionOfCheck = Me.CSVFeature.CSVFeatureName.Substring(6, 1)

                'FeatureMerkmaltyp
                Me.TypeOfCheck = Me.CSVFeature.CSVFeatureName.Substring(4, 1)

            Catch ex As Exception
                MessageBox.Show(ex.Message, sThisFunctionsName,
                                    MessageBoxButton.OK, MessageBoxImage.Information)
            End Try
        End Sub

        Public Property CSVFeature As ClsCSVFeature
            Get
                Return _CSVFeature
            End Get
            Set(ByVal value As ClsCSVFeature)
                _CSVFeature = value
            End Set
        End Property

        Public Property FeatureLRCLetter As String
            Get
                Return _FeatureLRCLetter
            End Get
            Set(ByVal value As String)
                _FeatureLRCLetter = value
            End Set
        End Property
        Public Property TypeOfCheck As String
            Get
                Return _TypeOfCheck
            End Get
            Set(ByVal value As String)
                _TypeOfCheck = value
            End Set
        End Property
        Public Property DirectionOfCheck As String
            Get
                Return _DirectionOfCheck
            End Get
            Set(ByVal value As String)
                _DirectionOfCheck = value
            End Set
        End Property

        ''' <summary>
        ''' The status of the feature given by the LRC letter of the FEATURE_INS-name
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>
        ''' If the ID has not the known structure of an ID with for exmple the contents and the maintanance meaning it
        ''' is handled as unknown feature-name</remarks>
        Public Property FeatureStatus As ENUM_GM_FEATURESTATUS
            Get
                Return _FeatureStatus
            End Get
            Set(ByVal value As ENUM_GM_FEATURESTATUS)
                _FeatureStatus = value
            End Set
        End Property

        ''' <summary>
        ''' Returns a clone of a oTorlaRiaIDAttributes-instance 
        ''' with only the 2 essential informations copie to the new ocopy- object 
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Clone() As Object Implements System.ICloneable.Clone

            Try
                ' Only the LRC letter and the status are copied. CSVFeature stays Nothing, and
                ' TypeOfCheck and DirectionOfCheck stay empty in the copy.
                Dim CopyOfCarProps As oTorlaRiaIDAttributes = New oTorlaRiaIDAttributes()
                CopyOfCarProps.FeatureLRCLetter = FeatureLRCLetter
                CopyOfCarProps.FeatureStatus = FeatureStatus
                Return CopyOfCarProps

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ClsCSVFeature - Clone()", MessageBoxButton.OK, MessageBoxImage.Warning)
                'in the case of problem returning nothing
                Return Nothing
            End Try

        End Function

        Public Enum ENUM_GM_FEATURESTATUS
            UNKNOWN
            COMON
            LEFT_ONLY
            RIGHT_ONLY
        End Enum
    End Class

    ''' <summary>
    ''' ICSVFeatures as List(Of ICSVFeature)
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
        Public Class ICSVFeatures
        Inherits ObservableCollection(Of ICSVFeature)

        ''' <summary>
        ''' Not serialized, so after deserialization AsyncWorker is Nothing until it is set again.
        ''' </summary>
        <NonSerialized()> _
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Protected _AsyncWorker As BackgroundWorker

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal List As List(Of ICSVFeature))
            MyBase.New(List)
        End Sub

        ''' <summary>
        ''' Covariance lets a List(Of ClsCSVFeature) pass as IEnumerable(Of ICSVFeature). The items
        ''' are copied in, so later changes to that list do not show here.
        ''' </summary>
        Public Sub New(ByVal List As List(Of ClsCSVFeature))
            MyBase.New(List)
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ICSVFeature)
            MyBase.InsertItem(index, item)
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            MyBase.RemoveItem(index)
        End Sub

        Public Property AsyncWorker As BackgroundWorker
            Get
                Return _AsyncWorker
            End Get
            Set(ByVal value As BackgroundWorker)
                _AsyncWorker = value
            End Set
        End Property

    End Class

    <Serializable()> _
    Public Class MathData
        Implements ICloneable

        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Protected _XYZ As Common.Math.WAI.Point
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Protected _IJK As Vektor3
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Protected _IJK_1 As Vektor3
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Protected _IJK_2 As Vektor3

        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Protected _Thick As Double

        Public Sub New()
            Try
                ' Default als Nullvektor belegen
                _XYZ = New Common.Math.WAI.Point()
                _IJK = New Vektor3()
                _IJK_1 = New Vektor3()
                _IJK_2 = New Vektor3()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Class MathData - Sub New()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End Sub
        ''' <summary>
        ''' Returns the Offset of the points in meter
        ''' (!) Handle with care
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Property XYZ As Common.Math.WAI.Point
            Get
                Return _XYZ
            End Get
            Set(ByVal value As Common.Math.WAI.Point)
                _XYZ = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the Normvektor
        ''' which has no lenght
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Property IJK As Vektor3
            Get
                Return _IJK
            End Get
            Set(ByVal value As Vektor3)
                _IJK = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the Vektor 1
        ''' which has also no lenght
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Property IJK_1 As Vektor3
            Get
                Return _IJK_1
            End Get
            Set(ByVal value As Vektor3)
                _IJK_1 = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the Vektor2
        ''' which has also no lenght
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Property IJK_2 As Vektor3
            Get
                Return _IJK_2
            End Get
            Set(ByVal value As Vektor3)
                _IJK_2 = value
            End Set
        End Property

        ''' <summary>
        ''' Holds the Thickness of the Pocket or the Hole
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Property Thick As Double
            Get
                Return _Thick
            End Get
            Set(ByVal value As Double)
                _Thick = value
            End Set
        End Property

        ''' <summary>
        ''' MemberwiseClone copies only the fields. Members of reference type are shared with the
        ''' original, so changing them in place changes both.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return DirectCast(MemberwiseClone(), MathData)
        End Function

    End Class


End Namespace
