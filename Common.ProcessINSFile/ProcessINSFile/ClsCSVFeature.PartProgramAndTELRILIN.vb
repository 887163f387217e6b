' Resolves the part-program identifiers for a CSV feature and for its measurement reference, reads
' and writes TELRILIN_* parameter pairs held on MST, checks whether a measured vector points
' against the nominal one, and resets tolerance-item flags per company. The ID lookups search a
' PCDLRN.Commands collection by name, sometimes retrying with "_PO" or the OPR name. For toolkit
' commands that carry VWMP data, they append ".ITEM[name]". Get_RMEASIDFromPartProgram depends on
' GetTELRILIN_MEASURE_REF, and IsRMEASMeasurmentRequested calls it with Me.Cmds.
' Verify_IfVectorIsFlipped writes shared state: IsFlipped, TransOffset_List, the unflipped
' components, _TargetPoint and _ReportVectorSoll.
Imports System.Windows
Imports Common.CommonEnumerations

Namespace ProcessINSFile

    Partial Public Class ClsCSVFeature
        Implements ICSVFeature, ICloneable, System.ComponentModel.INotifyPropertyChanged


        ''' <summary>
        ''' Builds the result from Cmd.ID rather than from the feature name. For example, if "X1" is
        ''' missing but "X1_PO" exists as a toolkit command with VWMP data, the result is
        ''' "X1_PO.ITEM[X1]". If neither command exists, an empty string is returned.
        ''' </summary>
        Public Function Get_CurrentIDFromPartProgram(Cmds As PCDLRN.Commands) As String
            Dim Result As String = String.Empty

            Try
                If Cmds Is Nothing Then
                    ' The exception is caught below and shown in a message box, so callers receive
                    ' the empty string instead of an error.
                    Throw New Exception("Get_CurrentIDFromPartProgram() - Cmds is Nothing")
                End If

                Dim Cmd As PCDLRN.Command = Cmds.Item(Me.CSVFeatureName)

                If (Cmd Is Nothing) Then
                    Cmd = Cmds.Item(Me.CSVFeatureName & "_PO")
                End If

                If Cmd IsNot Nothing Then
                    Result = Cmd.ID
                    Dim strVWMP As String = Cmd.GetToolkitData("VWMP")

                    ' Only toolkit commands with non-empty VWMP data are addressed as an item of
                    ' the command. Any other command is returned by its plain ID.
                    If Cmd.IsToolkitCommand AndAlso
                        Not String.IsNullOrEmpty(Cmd.GetToolkitData("VWMP")) Then
                        Result = Cmd.ID & ".ITEM[" & Me.CSVFeatureName & "]"
                    End If
                    Return Result
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Class ClsCSVFeature - Get_CurrentIDFromPartProgram()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            ' This point is reached only when no command was found or after an error, because a
            ' found command returns early.
            Return Result
        End Function

        ''' <summary>
        ''' Function get the RMEASID from a PP-Command
        ''' </summary>
        ''' <param name="Cmds">PCDLRN.Commands</param>
        ''' <returns>String - RMEASID</returns>
        ''' <remarks></remarks>
        Public Function Get_RMEASIDFromPartProgram(Cmds As PCDLRN.Commands) As String
            ' The fallback chain is: the reference name, then the name with _PO, then the
            ' referenced feature's OPR name, then that name with _PO. Nothing is returned when no
            ' TELRILIN_MEASURE_REF exists at all. "<Current Alignment>" is returned when it is empty or
            ' cannot be resolved, or when an error occurs.
            Dim Result As String = "<Current Alignment>"
            ' Used as the message-box caption when an error is reported.
            Dim ClassName As String = String.Format("{0} - {1}", ConstClassName, "Get_RMEASIDFromPartProgram")

            Try

                If Cmds Is Nothing Then
                    Throw New Exception("Class ClsCSVFeature - Get_RMEASIDFromPartProgram(): Cmds is Nothing for" & CSVFeatureName)
                End If
                Dim TELRILIN_MEASURE_REF As String = GetTELRILIN_MEASURE_REF()
                ' Nothing means no TELRILIN_MEASURE_REF pair was found, either on MST or through
                ' the OPR fallback. An empty value means the pair exists but has no content, which
                ' the next branch maps to the current alignment.
                If TELRILIN_MEASURE_REF Is Nothing Then Return Nothing

                Dim idFeatureInPP As String = TELRILIN_MEASURE_REF
                If String.IsNullOrEmpty(TELRILIN_MEASURE_REF) Then
                    Return "<Current Alignment>"
                Else
                    ' Anm: Betrifft Features, die zwar vermessen werden, nicht aber als Feature auftauchen, im Objektbaum
                    ' Da im SMALL_LOOP nur die Elemente dran kommen, die als Feature im PP stehen

                    '2017-02-21 suche ich das Aufzeichnungsfeature. das kann auch ein Contour_POINT_OUTSIDE sein...

                    '2017-09-28 das CSV-Feature , dass das verlangte Element enthält, kann durchaus ein Contour_POINT_OUTSIDE sein

                    Dim allFts = Me.Parent.AllCSVFeaturesAndOperationsInExecutionOrder
                    ' The referenced name must belong to a CSV feature of the same parent, because
                    ' its CSVFeatureName and OPR are needed below. An unknown reference falls back
                    ' to the current alignment.
                    Dim CSVFtImMF As ClsCSVFeature = Me.Parent.FindCSVFeatureByName(TELRILIN_MEASURE_REF)

                    If CSVFtImMF Is Nothing Then
                        Return "<Current Alignment>"
                    End If
                    Dim cmd As PCDLRN.Command
                    ' wenn er noch keinen PP-Befehl erstellt hat
                    If Cmds.Item(TELRILIN_MEASURE_REF) Is Nothing Then
                        ' The alternatives are tried only when the plain reference name has no
                        ' command. A command under that exact name always wins.
                        If Cmds.Item(TELRILIN_MEASURE_REF & "_PO") Is Nothing Then
                            ' Example: for the reference "Form_SURFACE_POINT_37.1", neither that
                            ' name nor its "_PO" form exists, but the OPR is named
                            ' "Contour_POINT_OUTSIDE_37.1" and has a command. idFeatureInPP then
                            ' becomes the OPR name.
                            If CSVFtImMF.OPR Is Nothing = False Then
                                Dim OprName = CSVFtImMF.OPR.Name
                                If Cmds.Item(OprName) Is Nothing = True Then

                                    OprName = OprName & "_PO"
                                    If Cmds.Item(OprName) IsNot Nothing Then
                                        idFeatureInPP = OprName
                                    End If
                                Else
                                    idFeatureInPP = OprName
                                End If
                            End If
                        Else
                            idFeatureInPP = TELRILIN_MEASURE_REF & "_PO"
                        End If
                    End If

                    ' If no alternative matched, idFeatureInPP still holds the original reference.
                    ' This lookup then finds nothing, and the function returns the current
                    ' alignment.
                    cmd = Cmds.Item(idFeatureInPP)
                    If cmd Is Nothing Then
                        Return "<Current Alignment>"
                    End If
                    Dim strVWMP As String = cmd.GetToolkitData("VWMP")

                    ' The item suffix uses the referenced feature's name (CSVFtImMF), not this
                    ' feature's own name.
                    If cmd.IsToolkitCommand AndAlso
                        Not String.IsNullOrEmpty(cmd.GetToolkitData("VWMP")) Then

                        'Contour_POINT_OUTSIDE_37.1 -> CSVFeatureName
                        'Form_SURFACE_POINT_37.1 -> found CSVFeature in MEASURE_REF
                        'Form_SURFACE_POINT_37.1_Opr is undefined -> Result = Contour_POINT_OUTSIDE_37.1

                        Result = idFeatureInPP & ".ITEM[" & CSVFtImMF.CSVFeatureName & "]"

                    Else
                        'true FX-Feature
                        Result = idFeatureInPP
                    End If
                    Return Result
                End If

            Catch ex As Exception
                ' After the message, the initial "<Current Alignment>" is returned.
                MessageBox.Show(String.Format("{0}{1}{1}at : {2}", ex.Message, Environment.NewLine, Me.CSVFeatureName), ClassName, MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Function proofs if a MeasurementRequest with a RMEASID (PCDValue VW-Info is requested) 
        ''' otherwise a Current Alignment is requested
        ''' </summary>
        ''' <param name="_outRmeasID">Returns the RMEAS_ID_from_vwinfo</param>
        ''' <returns>True - VW-Info from RMEASID ; False - Current Alignment</returns>
        ''' <remarks></remarks>
        Public Function IsRMEASMeasurmentRequested(ByRef _outRmeasID As String) As Boolean

            '2012-09-26
            ' Abfragen, ob eine TELRILIN_INFO vorhanden ist ( |< Name1 >| )
            Dim result As Boolean = False

            Dim ClassName As String = String.Format("{0} - {1}", ConstClassName, "IsRMEASMeasurmentRequested")
            Try
                ' SingleOrDefault throws when TELRILIN_MEASURE_REF occurs more than once. That error is
                ' caught and False is returned. Only MST's own pairs are checked here, not the OPR
                ' fallback used by GetTELRILIN_MEASURE_REF.
                Dim ppInfo = (From x In Me.MST.ParamPairs Where x.ParamName = "TELRILIN_MEASURE_REF").SingleOrDefault
                ' Returns True whenever the pair exists, even when its value is empty. In that
                ' case _outRmeasID receives "<Current Alignment>". When False is returned,
                ' _outRmeasID is left unchanged.
                If ppInfo IsNot Nothing Then
                    'get ID from part program
                    _outRmeasID = Me.Get_RMEASIDFromPartProgram(Me.Cmds)
                    result = True
                    ' Exit Try jumps straight to the Return, skipping the Catch block.
                    Exit Try
                Else
                    Exit Try
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("{0}{1}{1}at : {2}", ex.Message, Environment.NewLine, Me.CSVFeatureName), ClassName, MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Get ItemID from partprogram
        ''' </summary>
        ''' <param name="Cmds">PCDLRN.Commands</param>
        ''' <returns>String - ID</returns>
        ''' <remarks></remarks>
        Public Function Get_IDFromPartProgram(Cmds As PCDLRN.Commands) As String
            ' Unlike Get_CurrentIDFromPartProgram, this returns the searched name rather than
            ' Cmd.ID, and it has no "_PO" fallback. If the command does not exist, the name itself
            ' is still returned.
            Dim Result As String = String.Empty

            Try
                If Cmds Is Nothing Then
                    Throw New Exception("Class ClsCSVFeature - Get_RMEASIDFromPartProgram(): Cmds is Nothing for" & CSVFeatureName)
                End If

                Dim Cmd As PCDLRN.Command


                Dim strMessID As String = GetMessStrategyName()

                Dim strIDFromPP As String = CSVFeatureName
                If IsMeasuredAsFeatureInsideAContourPoint Then
                    ' Features measured inside a contour point are looked up under the OPR's name.
                    ' If OPR is Nothing here, the resulting error is caught and an empty string is
                    ' returned.
                    strIDFromPP = OPR.Name
                End If

                Cmd = Cmds.Item(strIDFromPP)

                If Cmd Is Nothing Then
                    Result = strIDFromPP
                    ' Jumps past End Try to the Return, so a missing command yields the bare name.
                    GoTo Weiter
                End If
                Dim strVWMP As String = Cmd.GetToolkitData("VWMP")

                If Cmd.IsToolkitCommand AndAlso
                    Not String.IsNullOrEmpty(Cmd.GetToolkitData("VWMP")) Then
                    ' Example: feature "F1" measured inside contour point "C1", where "C1" is a
                    ' toolkit command with VWMP data, gives "C1.ITEM[F1]".
                    Result = strIDFromPP & ".ITEM[" & Me.CSVFeatureName & "]"
                Else
                    Result = strIDFromPP
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Class ClsCSVFeature - Get_IDFromPartProgram() at " & CSVFeatureName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
Weiter:
            Return Result
        End Function

        ''' <summary>
        ''' Returns the value of the first pair named "TELRILIN_OFFSET_PROBING_PT". Returns Nothing
        ''' when MST is Nothing or no such pair exists.
        ''' </summary>
        Public Function GetTELRILIN_OFFSET_PROBING() As String
            Dim Result As String = Nothing

            If Not Me.MST Is Nothing Then
                For Each ParamP As oParamPair In Me.MST.ParamPairs
                    If ParamP.ParamName = "TELRILIN_OFFSET_PROBING_PT" Then
                        Result = ParamP.ParamValue
                        Exit For
                    End If
                Next
            End If
            Return Result
        End Function

        ''' <summary>
        ''' Same first-match lookup as above, for "TELRILIN_PROBE_BALL_RADIUS". Returns Nothing when
        ''' absent.
        ''' </summary>
        Public Function GetTELRILIN_PROBE_BALL_RADIUS() As String
            Dim Result As String = Nothing

            If Not Me.MST Is Nothing Then
                For Each ParamP As oParamPair In Me.MST.ParamPairs
                    If ParamP.ParamName = "TELRILIN_PROBE_BALL_RADIUS" Then
                        Result = ParamP.ParamValue
                        Exit For
                    End If
                Next
            End If
            Return Result
        End Function

        ''' <summary>
        ''' First-match lookup for "TELRILIN_DIST_PLANE_PT". Returns Nothing when MST is Nothing or
        ''' the pair is absent.
        ''' </summary>
        Public Function GetTELRILIN_DIST_PLANE_PT() As String
            Dim result As String = Nothing

            If Me.MST IsNot Nothing Then
                For Each ParamP As oParamPair In Me.MST.ParamPairs
                    If ParamP.ParamName = "TELRILIN_DIST_PLANE_PT" Then
                        result = ParamP.ParamValue
                        Exit For
                    End If
                Next
            End If
            Return result
        End Function

        ''' <summary>
        ''' First-match lookup for "TELRILIN_DIAMETER". Returns Nothing when absent.
        ''' </summary>
        Public Function GetTELRILIN_DIAMETER() As String
            Dim result As String = Nothing

            If Not Me.MST Is Nothing Then
                For Each ParamP As oParamPair In Me.MST.ParamPairs
                    If ParamP.ParamName = "TELRILIN_DIAMETER" Then
                        result = ParamP.ParamValue
                        Exit For
                    End If
                Next
            End If
            Return result
        End Function


        ''' <summary>
        ''' First-match lookup for "TELRILIN_STANDARDPART", the key written by
        ''' SetTELRILIN_STANDARDPART.
        ''' </summary>
        Public Function GetTELRILIN_STANDARDPART() As String
            Dim result As String = Nothing

            If Me.MST IsNot Nothing Then
                For Each ParamP As oParamPair In Me.MST.ParamPairs
                    If ParamP.ParamName = "TELRILIN_STANDARDPART" Then
                        result = ParamP.ParamValue
                        Exit For
                    End If
                Next
            End If
            Return result
        End Function

        ''' <summary>
        ''' Overwrites the first matching pair, or appends a new pair when none exists. Returns True
        ''' only when an existing pair was updated. Returns False both when a pair was added and
        ''' when MST is Nothing, in which case nothing is stored.
        ''' </summary>
        Public Function SetTELRILIN_STANDARDPART(Value As String) As Boolean
            Dim result As Boolean = False
            If Me.MST IsNot Nothing Then
                For Each ParamP As oParamPair In Me.MST.ParamPairs
                    If ParamP.ParamName = "TELRILIN_STANDARDPART" Then
                        ParamP.ParamValue = Value
                        result = True
                        Exit For
                    End If
                Next
                If Not result Then
                    Me.MST.ParamPairs.Add(New oParamPair("TELRILIN_STANDARDPART", Value))
                End If
            End If

            Return result
        End Function


        ''' <summary>
        ''' Searches MST first and returns its first match. Only when MST has no such pair, and the
        ''' feature is measured inside a contour point, does it scan the features of OPR in
        ''' execution order and take the first match found there. Returns Nothing when no source has
        ''' the pair.
        ''' </summary>
        Public Function GetTELRILIN_MEASURE_REF() As String
            Dim result As String = Nothing

            If Not Me.MST Is Nothing Then
                For Each ParamP As oParamPair In Me.MST.ParamPairs
                    If ParamP.ParamName = "TELRILIN_MEASURE_REF" Then
                        result = ParamP.ParamValue
                        Return result
                    End If
                Next
            End If

            ' Operationen, die gar nicht gemessen werden, aber als Strategy-Alias beim Kontur-Punkt hinterlegt sind, werden nicht erst als archtype-Operation in .ins 
            ' aufgeführt. Sie tauchen nur im Kontur-Punkt gesetzt auf. Fahre deshalb auch den STrat-ALias-VERWEIS auf
            If IsMeasuredAsFeatureInsideAContourPoint Then
                ' Without an OPR the fallback is skipped and Nothing is returned.
                If Me.OPR IsNot Nothing Then
                    For Each CSVFt In OPR.FeatureInExecutionOrder
                        If CSVFt.MST IsNot Nothing Then
                            For Each ParamP As oParamPair In CSVFt.MST.ParamPairs
                                If ParamP.ParamName = "TELRILIN_MEASURE_REF" Then
                                    result = ParamP.ParamValue
                                    Return result
                                End If
                            Next
                        End If
                    Next
                End If
            End If
            Return result
        End Function

        Public Function Verify_IfVectorIsFlipped(ByVal dI As Double, ByVal dJ As Double, ByVal dK As Double, ByVal cmd As PCDLRN.Command) As Boolean

            Dim Result As Boolean = False
            ' Per-component tolerance used below when comparing the derived vector with the
            ' negated nominal vector.
            Const cMachineOutletOffset As Double = 0.1

            ' Reset at the start so that a previous result never survives a new check, including
            ' when an error occurs.
            IsFlipped = False
            Try
                TransOffset_List = New List(Of PCDLRN.Command)
                Dim AlignCmnd_List As New List(Of PCDLRN.AlignCmnd)
                Dim VFT As Common.Math.WAI.Vektor3 = New Common.Math.WAI.Vektor3(dI, dJ, dK)
                Dim Cmds As PCDLRN.Commands = cmd.Parent
                Dim VKOO As Common.Math.WAI.Vektor3
                Dim Obtype As String
                Dim otype As PCDLRN.OBTYPE

                If Not Me.IppDmsFeature Is Nothing Then ' Only if the connection to IPPDMS is running we read out vectors from DB
                    Dim VectorFromDB = Me.IppDmsFeature.GetNominalVector
                    If VectorFromDB IsNot Nothing Then
                        IUnflipped = VectorFromDB.x
                        JUnflipped = VectorFromDB.y
                        KUnflipped = VectorFromDB.z
                    End If

                End If
                ' Uses the database vector when one was read, otherwise the IUnflipped, JUnflipped
                ' and KUnflipped values already stored on the feature.
                VKOO = New Common.Math.WAI.Vektor3(IUnflipped, JUnflipped, KUnflipped)
                otype = cmd.Type
                Obtype = otype.ToString

                ' The backward search for alignments runs only for features that are not ES
                ' features, not LASER types, whose IDs do not end in "_PO" or "_PO_N", that are
                ' not DCC features, and whose strategy is one of the listed TELRILIN codes.
                If VerifyIf.IsESFeatureForVW(cmd) = False Then ' for ES-Features we cannot discover the direction so far.
                    If Obtype.StartsWith("LASER") = False Then           ' For Laser Lines we cannot search any further up for sensing Alignment commands.
                        If cmd.ID.EndsWith("_PO") = False Then
                            If cmd.ID.EndsWith("_PO_N") = False Then
                                If cmd.IsDCCFeature = False Then
                                    ' Leave out DCC Features.
                                    Select Case GetMessStrategyName()

                                        Case "TELRILIN_DG", "TELRILIN_DH", "TELRILIN_DI",
                                             "TELRILIN_EG", "TELRILIN_EH", "TELRILIN_EI",
                                             "TELRILIN_IG", "TELRILIN_IH", "TELRILIN_II", "TELRILIN_CA", "TELRILIN_CB", "TELRILIN_CD",
                                              "TELRILIN_GA", "TELRILIN_GB", "TELRILIN_GD",
                                              "TELRILIN_HA", "TELRILIN_HB", "TELRILIN_HD",
                                             "TELRILIN_LD", "TELRILIN_LE",
                                             "TELRILIN_HM"

                                            ' look if there is any Sensing Alignm
                                            Dim ClsCmd As PCDLRN.Command = Nothing
                                            ' but stop search with first ling-Sensing-Alignment , don't parse on further through the WKS-Alg
                                            TransOffset_List.Clear()
                                            Dim t As Integer
                                            ' t starts at 0, so the loop steps back through at
                                            ' most 201 commands.
                                            For t = t To 200
                                                cmd.Prev() ' try to select the next command up from cmd
                                                ' The count is checked after each step back, at the
                                                ' top of the iteration. Reaching two entries returns
                                                ' True at once, which skips the vector comparison
                                                ' below and leaves IsFlipped False and _TargetPoint
                                                ' unchanged.
                                                If TransOffset_List.Count = 2 Then
                                                    Return True
                                                End If

                                                If cmd.IsAlignment Then
                                                    ' An alignment of type value 5 is only remembered.
                                                    ' Continue For skips the reset at the end of the
                                                    ' loop, so it stays available for the next type-1
                                                    ' alignment found further up.
                                                    If cmd.Type = CType(5, PCDLRN.OBTYPE) Then
                                                        Dim UniqueID1, UniqueID2 As Integer
                                                        cmd.GetUniqueID(UniqueID1, UniqueID2)
                                                        ClsCmd = Cmds.FindByUniqueID(UniqueID1, UniqueID2)
                                                        Continue For
                                                    End If

                                                    ' When a type-1 alignment follows a remembered
                                                    ' command, that command is kept in TransOffset_List
                                                    ' if its axis equals the level axis of the unflipped
                                                    ' vector or of its negation.
                                                    If cmd.Type = CType(1, PCDLRN.OBTYPE) Then
                                                        Dim curCmdAlign As PCDLRN.AlignCmnd = cmd.AlignmentCommand

                                                        If ClsCmd IsNot Nothing Then
                                                            Dim VUnflipped As New Common.Math.WAI.Vektor3(IUnflipped, JUnflipped, KUnflipped)
                                                            Dim Axis As PCDLRN.ENUM_AXIS_TYPE =
                                                            Common.Math.WAI.Structures.Vektor3.GetPCDLevelAxisForVW(VUnflipped, False)
                                                            Dim NegAxis As PCDLRN.ENUM_AXIS_TYPE =
                                                            Common.Math.WAI.Structures.Vektor3.GetPCDLevelAxisForVW(-VUnflipped, False)
                                                            If CType(ClsCmd.AlignmentCommand, PCDLRN.IAlignCommand).AXIS = Axis OrElse
                                                           CType(ClsCmd.AlignmentCommand, PCDLRN.IAlignCommand).AXIS = NegAxis Then

                                                                TransOffset_List.Add(ClsCmd)

                                                            End If
                                                        End If
                                                        ' The search stops at the first alignment
                                                        ' initialised from "WKS" or "WKS_", or whose field
                                                        ' text contains "WKS".
                                                        If curCmdAlign.InitID = "WKS" OrElse
                                                       curCmdAlign.InitID = "WKS_" Then
                                                            Exit For
                                                        End If
                                                        If Not cmd.GetText(CType(3, PCDLRN.ENUM_FIELD_TYPES), 2).Contains("WKS") Then Continue For
                                                        Exit For
                                                    End If

                                                    ' Any other alignment type forgets the remembered
                                                    ' command, so it is paired only with a type-1
                                                    ' alignment that has no other alignment in between.
                                                    ' Non-alignment commands do not clear it.
                                                    ClsCmd = Nothing
                                                End If
                                            Next
                                    End Select
                                End If
                            End If
                        End If
                    End If
                End If
                ' VI is derived from the measured vector VFT and the nominal vector VKOO. Each of
                ' its components is then tested against the negated nominal component.
                Dim VI As Common.Math.WAI.Vektor3 = Common.Math.WAI.Structures.Vektor3.GetOrthoganalProjectedVector(VFT, VKOO)
                Dim simI As Boolean = False
                Dim simJ As Boolean = False
                Dim simK As Boolean = False

                ' Example: unflipped (0, 0, 1) and VI (0.02, -0.03, -0.98) give 0.02, 0.03 and
                ' 0.02. All are below 0.1, so the vector counts as flipped.
                If System.Math.Abs(IUnflipped + VI.I) < cMachineOutletOffset Then
                    simI = True
                End If
                If System.Math.Abs(JUnflipped + VI.J) < cMachineOutletOffset Then
                    simJ = True
                End If
                If System.Math.Abs(KUnflipped + VI.K) < cMachineOutletOffset Then
                    simK = True
                End If
                If simI Then
                    If simJ Then
                        If simK Then
                            Result = True

                            Me.IsFlipped = True
                            ' An empty thickness counts as 0. A non-numeric value makes CDbl
                            ' throw, which is caught below and leaves the result False.
                            Dim vThick As Double = If(String.IsNullOrEmpty(Thick), 0, CDbl(Thick))

                            ' Shifts the target point along VI by the thickness. For example, X =
                            ' 10, thickness 2 and VI.I = -1 give 8.
                            _TargetPoint.X = X + vThick * VI.I
                            _TargetPoint.Y = Y + vThick * VI.J
                            _TargetPoint.Z = Z + vThick * VI.K

                            ' The report vector keeps the unflipped nominal direction, not VI.
                            _ReportVectorSoll.I = IUnflipped
                            _ReportVectorSoll.J = JUnflipped
                            _ReportVectorSoll.K = KUnflipped
                        End If
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbCrLf & vbCrLf & CSVFeatureName, "Verify_IfVectorIsFlipped", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return Result
        End Function

#Region "Tol item Processing"

        ''' <summary>
        ''' Clears all five ERule flags, then lets the company-specific routine set them. A Nothing
        ''' feature name skips the method entirely, leaving the flags untouched.
        ''' </summary>
        Public Sub InitializeERuleDimensions()

            Try
                If CSVFeatureName Is Nothing Then
                    Exit Sub
                End If

                Me.OutputFlags.Is_TolItem_1_ERuleDimension = False
                Me.OutputFlags.Is_TolItem_2_ERuleDimension = False
                Me.OutputFlags.Is_TolItem_3_ERuleDimension = False
                Me.OutputFlags.Is_TolItem_4_ERuleDimension = False
                Me.OutputFlags.Is_TolItem_5_ERuleDimension = False
                Select Case CSVSettings.Firma
                    Case ENUM_COMPANIES.VW, ENUM_COMPANIES.AUDI, ENUM_COMPANIES.SKODA
                        If Not Me.TG Is Nothing Then
                            For Each Tol As CSV_TOL In TG.TolItems
                                ' Each tolerance item is passed with MP and its position in
                                ' TG.TolItems.
                                ProcessTOLItem(Tol, MP, Me.TG.TolItems.IndexOf(Tol))
                            Next
                        End If

                    Case ENUM_COMPANIES.LANROMEX
                        ProcessTOLItemLanromex()
                    Case ENUM_COMPANIES.DAIMLER
                        ProcessTOLItemEvlelix()
                    Case ENUM_COMPANIES.GM
                        ProcessTOLItemGM()
                    ' VolvoCars matches deliberately, so no routine runs and no warning is shown.
                    ' All five flags stay False.
                    Case ENUM_COMPANIES.VolvoCars
                    Case Else
                        MessageBox.Show("Not yet suported company: " & Parent.CSVSettings.Firma,
                                        "InitializeERuleDimensions", MessageBoxButton.OK, MessageBoxImage.Warning)
                End Select
            Catch ex As Exception
                ' After any error the flags may be only partly set, because processing stops at
                ' the failing item.
                MessageBox.Show(ex.Message, "InitializeERuleDimensions", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End Sub


#End Region
    End Class
End Namespace
