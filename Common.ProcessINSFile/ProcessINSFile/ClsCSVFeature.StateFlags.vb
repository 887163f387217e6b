' Holds the state and classification flags of a CSV feature. Most derived flags read the strategy
' name through GetOriginalMessStrategyName and test it against fixed lists. HasMeasuredPlane,
' IsVWPlungedHole and IsCADAccessRequired use overlapping name lists, and HasMeasuredPlane and
' IsMeasuredInDurchzugsRichtung build on IsHole and IsVWPlungedHole. IsMeasuredFeature and
' IsFeatureSupportedAsPCDAutoFeature first branch on the company in CSVSettings. Plain flags only
' store into and return their backing fields, which other processing steps set. Some members have
' side effects: IsHole rewrites its backing field on each read, and the ArmAssignment setter
' copies the value onto an edge operation.
Imports System.Text.RegularExpressions
Imports Common.CommonEnumerations
Imports Common.ProcessThePPCommands.SharedPattern
Imports Common.Helper

Namespace ProcessINSFile

    Partial Public Class ClsCSVFeature
        Implements ICloneable
        Implements System.ComponentModel.INotifyPropertyChanged
        Implements ICSVFeature

        ''' <summary>
        ''' Only the TELRILIN_LE strategy can be judged from its parameters. Any other strategy, or a
        ''' missing MST, gives False. When the check passes, reading this property also replaces
        ''' Normteil.Gewinde with a new object, so every read overwrites thread data set earlier.
        ''' </summary>
        Public ReadOnly Property IsMeasureableFromMSTParameters As Boolean

            Get

                ' Checked first so that reading StrategyName below never touches a missing MST.
                If MST Is Nothing Then
                    Return False
                End If

                Dim strOriginalMessStrategyNameFromCAD As String = MST.StrategyName


                ' Only an exact TELRILIN_LE name enters the parameter check; every other name
                ' falls straight through to the final Return False.
                Select Case strOriginalMessStrategyNameFromCAD
                    Case "TELRILIN_LE"
                        ' String.Equals compares the parameter names ordinally and
                        ' case-sensitively. SingleOrDefault gives Nothing when a name is absent
                        ' but throws InvalidOperationException when the same name occurs twice in
                        ' ParamPairs.
                        Dim oPPARMIB As oParamPair = MST.ParamPairs.Where(Function(x) String.Equals(x.ParamName, "TELRILIN_OFFSET_PROBING_PT")).SingleOrDefault
                        Dim oDPARMIB As oParamPair = MST.ParamPairs.Where(Function(x) String.Equals(x.ParamName, "TELRILIN_DIST_PLANE_PT")).SingleOrDefault
                        Dim DDEPTHIB As oParamPair = MST.ParamPairs.Where(Function(x) String.Equals(x.ParamName, "TELRILIN_DIAMETER")).SingleOrDefault
                        Dim DPITCHIB As oParamPair = MST.ParamPairs.Where(Function(x) String.Equals(x.ParamName, "TELRILIN_THREAD_PITCH")).SingleOrDefault
                        Dim DTHREADL As oParamPair = MST.ParamPairs.Where(Function(x) String.Equals(x.ParamName, "TELRILIN_THREAD_LENGTH")).SingleOrDefault
                        Dim DTHREADT As oParamPair = MST.ParamPairs.Where(Function(x) String.Equals(x.ParamName, "TELRILIN_THREAD_TYPE")).SingleOrDefault
                        ' Only the offset, plane distance and diameter parameters must be present
                        ' for the check to continue.
                        If oPPARMIB Is Nothing OrElse oDPARMIB Is Nothing OrElse
                            DDEPTHIB Is Nothing Then
                            Return False
                        Else
                            ' The offset may be zero, but distance and diameter must be strictly
                            ' positive. Any other combination, including a negative offset,
                            ' reaches the final Return False.
                            If oPPARMIB.dParamValue >= 0 AndAlso oDPARMIB.dParamValue > 0 AndAlso
                                DDEPTHIB.dParamValue > 0 Then

                                ' Normteil itself is not checked, so it must already exist before
                                ' this property is read, or a passing check throws here.
                                Me.Normteil.Gewinde = New Gewinde
                                Me.Normteil.Gewinde.D = DDEPTHIB.dParamValue
                                ' DA is the diameter widened by the plane distance on both sides:
                                ' a diameter of 10 and a distance of 1.5 give DA = 10 + 2 * 1.5 =
                                ' 13.
                                Me.Normteil.Gewinde.DA = Me.Normteil.Gewinde.D + 2 * oDPARMIB.dParamValue

                                Return True
                            End If

                        End If

                End Select
                Return False

            End Get
        End Property

        ''' <summary>
        ''' Pass-through flag required by ICSVFeature. The setter raises no PropertyChanged event
        ''' even though the class implements INotifyPropertyChanged.
        ''' </summary>
        Public Property IsDeletionCandidate As Boolean Implements ICSVFeature.IsDeletionCandidate
            Get
                Return Me._IsDeletionCandidate
            End Get
            Set(value As Boolean)
                Me._IsDeletionCandidate = value
            End Set
        End Property

        ''' <summary>
        ''' Pass-through flag for ICSVFeature. Nothing is validated or derived on set.
        ''' </summary>
        Public Property IsVectorPointAlreadyPresentInPP As Boolean Implements ICSVFeature.IsVectorPointAlreadyPresentInPP
            Get
                Return Me._IsVectorPointAlreadyPresentInPP
            End Get
            Set(value As Boolean)
                Me._IsVectorPointAlreadyPresentInPP = value
            End Set
        End Property
        Public Property IsPOVectorPointInsideAlignmentLoop As Boolean Implements ICSVFeature.IsPOVectorPointInsideAlignmentLoop
            Get
                Return Me._IsPOVectorPointInsideAlignmentLoop
            End Get
            Set(value As Boolean)
                Me._IsPOVectorPointInsideAlignmentLoop = value
            End Set
        End Property

        ''' <summary>
        ''' Pass-through flag for ICSVFeature, stored as given.
        ''' </summary>
        Public Property IsNebenRPS As Boolean Implements ICSVFeature.IsNebenRPS
            Get
                Return Me._IsNebenRPS
            End Get
            Set(value As Boolean)
                Me._IsNebenRPS = value
            End Set
        End Property

        ''' <summary>
        ''' The AndAlso order keeps MeasuringTask from being read when LanromexIDAttributes is
        ''' Nothing. Parent and its CSVFileHeader are read without checks, so the feature must be
        ''' attached to a parent that has a header.
        ''' </summary>
        Public ReadOnly Property IsNewRTRuleForPointLabelActive As Boolean
            Get
                Dim bIsNewRTRuleForPointLabelActive As Boolean = False
                ' The new point-label rule applies only to assemblies not flagged as old that have
                ' Lanromex ID attributes. The measuring task must be one of the listed letters.
                If Me.Parent.CSVFileHeader.LanromexIsOldAssembly = False AndAlso Me.LanromexIDAttributes Is Nothing = False Then

                    ' The match is on the exact single-letter code. Any other value leaves the
                    ' result at its False default.
                    Select Case Me.LanromexIDAttributes.MeasuringTask
                        Case "M", "A", "F", "D", "G", "W", "T"
                            bIsNewRTRuleForPointLabelActive = True
                    End Select

                End If
                Return bIsNewRTRuleForPointLabelActive
            End Get
        End Property

        ''' <summary>
        ''' Unlike the interface flags above, IsRPS is not part of ICSVFeature. Its getter returns
        ''' whatever the setter last stored.
        ''' </summary>
        Public Property IsRPS As Boolean
            Get
                Return Me._IsRPS
            End Get
            Set(ByVal value As Boolean)
                Me._IsRPS = value

                If Me.IsMeasuredAsFeatureInsideAContourPoint = True Then
                End If

            End Set
        End Property

        ''' <summary>
        ''' This flag, and the plain flags after it that have no Implements clause, are class-only
        ''' state that callers set and read directly.
        ''' </summary>
        Public Property IsMarkedForMirrorButExistsAlreadyInCSVList As Boolean
            Get
                Return Me._IsMarkedForMirrorButExistsAlreadyInCSVList
            End Get
            Set(value As Boolean)
                Me._IsMarkedForMirrorButExistsAlreadyInCSVList = value
            End Set
        End Property

        Public Property IsMarkedToReplaceWithATKFeature As Boolean
            Get
                Return Me._IsMarkedToReplaceWithATKFeature
            End Get
            Set(value As Boolean)
                Me._IsMarkedToReplaceWithATKFeature = value
            End Set
        End Property
        Public Property IsMeasuredAsLaserFeature As Boolean
            Get
                Return Me._IsMeasuredAsLaserFeature
            End Get
            Set(value As Boolean)
                Me._IsMeasuredAsLaserFeature = value
            End Set
        End Property

        ''' <summary>
        ''' Pass-through flag for ICSVFeature with no side effects on set.
        ''' </summary>
        Public Property IsFoundInPPButNotPresentInCSVList As Boolean Implements ICSVFeature.IsFoundInPPButNotPresentInCSVList
            Get
                Return Me._IsFoundInPPButNotPresentInCSVList
            End Get
            Set(value As Boolean)
                Me._IsFoundInPPButNotPresentInCSVList = value
            End Set
        End Property
        Public Property IsPresentInCSVMoreThanOnce As Boolean
            Get
                Return Me._IsPresentInCSVMoreThanOnce
            End Get
            Set(value As Boolean)
                Me._IsPresentInCSVMoreThanOnce = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike IsHole, this property has no company fallback: an empty strategy name always
        ''' gives False.
        ''' </summary>
        Public ReadOnly Property IsVWHoleAsMEASFeatureThatReferencesAPlane As Boolean
            Get
                Dim originalMessStrategyNameFromCAD As String = Me.GetOriginalMessStrategyName()
                ' Only TELRILIN_CA and TELRILIN_HA reference a plane. Both also count as holes in IsHole.
                If originalMessStrategyNameFromCAD = "TELRILIN_CA" OrElse originalMessStrategyNameFromCAD = "TELRILIN_HA" Then
                    Return True
                End If
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Returns True when the strategy name is in the fixed list below. For IXVIVAN features
        ''' with no strategy name, it also returns True when the feature type is KRE, LLO or RLO.
        ''' </summary>
        Public ReadOnly Property IsHole As Boolean Implements ICSVFeature.IsHole
            Get
                ' The backing field is reset on each read, so a True from an earlier strategy name
                ' does not carry over. The result depends only on the current name and settings.
                _IsHole = False
                Dim originalMessStrategyNameFromCAD As String = Me.GetOriginalMessStrategyName()
                If originalMessStrategyNameFromCAD = "TELRILIN_CA" OrElse originalMessStrategyNameFromCAD = "TELRILIN_CB" OrElse originalMessStrategyNameFromCAD = "TELRILIN_CC" OrElse originalMessStrategyNameFromCAD = "TELRILIN_CD" OrElse originalMessStrategyNameFromCAD = "TELRILIN_CK" OrElse originalMessStrategyNameFromCAD = "TELRILIN_CO" OrElse originalMessStrategyNameFromCAD = "TELRILIN_HA" OrElse
                    originalMessStrategyNameFromCAD = "TELRILIN_HB" OrElse originalMessStrategyNameFromCAD = "TELRILIN_HC" OrElse originalMessStrategyNameFromCAD = "TELRILIN_HD" OrElse originalMessStrategyNameFromCAD = "TELRILIN_DA" OrElse originalMessStrategyNameFromCAD = "TELRILIN_DB" OrElse originalMessStrategyNameFromCAD = "TELRILIN_DC" OrElse
                        originalMessStrategyNameFromCAD = "TELRILIN_DD" OrElse originalMessStrategyNameFromCAD = "TELRILIN_DE" OrElse originalMessStrategyNameFromCAD = "TELRILIN_DF" OrElse originalMessStrategyNameFromCAD = "TELRILIN_DG" OrElse originalMessStrategyNameFromCAD = "TELRILIN_DH" OrElse originalMessStrategyNameFromCAD = "TELRILIN_DI" OrElse
                        originalMessStrategyNameFromCAD = "TELRILIN_DK" OrElse originalMessStrategyNameFromCAD = "TELRILIN_IA" OrElse originalMessStrategyNameFromCAD = "TELRILIN_IB" OrElse originalMessStrategyNameFromCAD = "TELRILIN_IC" OrElse originalMessStrategyNameFromCAD = "TELRILIN_ID" OrElse originalMessStrategyNameFromCAD = "TELRILIN_IE" OrElse
                        originalMessStrategyNameFromCAD = "TELRILIN_IF" OrElse originalMessStrategyNameFromCAD = "TELRILIN_IG" OrElse originalMessStrategyNameFromCAD = "TELRILIN_IH" OrElse originalMessStrategyNameFromCAD = "TELRILIN_II" OrElse originalMessStrategyNameFromCAD = "TELRILIN_IK" OrElse originalMessStrategyNameFromCAD = "TELRILIN_EA" OrElse
                        originalMessStrategyNameFromCAD = "TELRILIN_EB" OrElse originalMessStrategyNameFromCAD = "TELRILIN_EC" OrElse originalMessStrategyNameFromCAD = "TELRILIN_ED" OrElse originalMessStrategyNameFromCAD = "TELRILIN_EE" OrElse originalMessStrategyNameFromCAD = "TELRILIN_EF" OrElse originalMessStrategyNameFromCAD = "TELRILIN_EG" OrElse
                         originalMessStrategyNameFromCAD = "TELRILIN_EH" OrElse
                         originalMessStrategyNameFromCAD = "TELRILIN_EI" OrElse originalMessStrategyNameFromCAD = "TELRILIN_EK" OrElse originalMessStrategyNameFromCAD = "TELRILIN_GA" OrElse originalMessStrategyNameFromCAD = "TELRILIN_GB" OrElse originalMessStrategyNameFromCAD = "TELRILIN_GC" OrElse originalMessStrategyNameFromCAD = "TELRILIN_GD" OrElse
                        originalMessStrategyNameFromCAD = "TELRILIN_GK" OrElse
                         originalMessStrategyNameFromCAD = "TELRILIN_LA" OrElse originalMessStrategyNameFromCAD = "TELRILIN_LF" OrElse originalMessStrategyNameFromCAD = "TELRILIN_LB" OrElse originalMessStrategyNameFromCAD = "TELRILIN_LG" OrElse originalMessStrategyNameFromCAD = "TELRILIN_LC" OrElse originalMessStrategyNameFromCAD = "TELRILIN_LD" OrElse originalMessStrategyNameFromCAD = "TELRILIN_LE" Then
                    _IsHole = True
                ElseIf originalMessStrategyNameFromCAD = String.Empty Then
                    ' CSVSettings is read here without a Nothing check, unlike in
                    ' IsMeasuredFeature.
                    Select Case CSVSettings.Firma
                        Case Global.Common.CommonEnumerations.ENUM_COMPANIES.IXVIVAN
                            Select Case Me.CSVFeatureType
                                Case "KRE", "LLO", "RLO"
                                    Return True
                                Case Else

                            End Select
                        Case Else
                    End Select
                End If

                Return _IsHole
            End Get
        End Property

        ''' <summary>
        ''' Only IDs longer than 14 characters are tested. Shorter IDs give False without running
        ''' the regex, and ID must not be Nothing because its Length is read.
        ''' </summary>
        Public ReadOnly Property IsHilfspunkt As Boolean
            Get
                Dim m As MatchCollection = Nothing
                If Me.ID.Length > 14 Then
                    ' A new Regex is built from the shared pattern on every read.
                    Dim regexIsHilfspunkt As Regex = New Regex(RegexPattern.PatternVWMPHilfspunkt)
                    m = regexIsHilfspunkt.Matches(Me.ID)
                End If

                ' Exactly one match is required, so zero matches and several matches both give
                ' False.
                If m IsNot Nothing AndAlso m.Count = 1 Then
                    Return True
                Else
                    Return False
                End If

            End Get
        End Property


        ''' <summary>
        ''' Hidden from the debugger's variable windows, so inspecting the feature while debugging
        ''' does not show or evaluate this getter.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Public ReadOnly Property HasMeasuredPlane As Boolean

            Get

                ' Features default to having a measured plane. Only holes or plunged holes with
                ' one of the listed strategies lack one. TELRILIN_HK and TELRILIN_IK are not in the IsHole
                ' list and reach this check only through IsVWPlungedHole.
                If IsHole = True OrElse IsVWPlungedHole = True Then
                    ' Any other strategy, and any feature that is neither a hole nor a plunged
                    ' hole, falls through to True. For example, TELRILIN_CA is a hole but is not
                    ' listed here, so it has a measured plane.
                    Select Case Me.GetOriginalMessStrategyName
                        ' This list matches IsCADAccessRequired except that it omits TELRILIN_IG and
                        ' TELRILIN_IH. Keep the two lists in step.
                        Case "TELRILIN_CD", "TELRILIN_CK", "TELRILIN_DI", "TELRILIN_DK", "TELRILIN_EI", "TELRILIN_EK", "TELRILIN_GD", "TELRILIN_GK", "TELRILIN_HD",
                            "TELRILIN_HK", "TELRILIN_II", "TELRILIN_IK"
                            Return False
                    End Select
                End If


                Return True
            End Get
        End Property

        ''' <summary>
        ''' The result depends on EnumVWMP, not on the strategy name. It is True only for the six
        ''' enum values listed and False for every other value.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Public ReadOnly Property HasHitIdDefinedInCSVFile As Boolean
            Get

                Select Case EnumVWMP
                    Case ENUM_VWMP.CK, ENUM_VWMP.DK, ENUM_VWMP.EK, ENUM_VWMP.GK, ENUM_VWMP.HK, ENUM_VWMP.IK
                        Return True
                    Case Else
                        Return False
                End Select

            End Get
        End Property


        Public ReadOnly Property IsVWPlungedHole As Boolean
            Get
                Dim originalMessStrategyNameFromCAD As String = Me.GetOriginalMessStrategyName()
                Select Case originalMessStrategyNameFromCAD
                    ' TELRILIN_HK and TELRILIN_IK count as plunged holes even though IsHole returns False
                    ' for them.
                    Case "TELRILIN_HA", "TELRILIN_HB", "TELRILIN_HD", "TELRILIN_HK", "TELRILIN_IG", "TELRILIN_IH", "TELRILIN_II", "TELRILIN_IK"
                        Return True
                    Case Else
                        Return False
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Only the strategy name decides this result. IsHole and the company settings play no
        ''' part.
        ''' </summary>
        Public ReadOnly Property IsCADAccessRequired As Boolean
            Get
                Dim originalMessStrategyNameFromCAD As String = Me.GetOriginalMessStrategyName()
                Select Case originalMessStrategyNameFromCAD
                    ' These are the strategies from HasMeasuredPlane plus TELRILIN_IG and TELRILIN_IH. Those
                    ' two need CAD access even though they have a measured plane.
                    Case "TELRILIN_CD", "TELRILIN_CK", "TELRILIN_DI", "TELRILIN_DK", "TELRILIN_EI", "TELRILIN_EK", "TELRILIN_GD", "TELRILIN_GK", "TELRILIN_HD",
                            "TELRILIN_HK", "TELRILIN_II", "TELRILIN_IK", "TELRILIN_IG", "TELRILIN_IH"
                        Return True
                    Case Else
                        Return False
                End Select
            End Get
        End Property


        Public ReadOnly Property IsMeasuredFeature As Boolean Implements ICSVFeature.IsMeasuredFeature

            Get
                ' Without settings, or for any company other than IXVIVAN, no feature counts as
                ' measured.
                If Me.CSVSettings IsNot Nothing Then
                    Select Case Me.CSVSettings.Firma

                        Case Global.Common.CommonEnumerations.ENUM_COMPANIES.IXVIVAN

                            ' Measured status for IXVIVAN is decided by
                            ' IsIXVIVANMeasuredFeature.
                            Return Me.IsIXVIVANMeasuredFeature


                    End Select
                End If

                Return False
            End Get
        End Property

        ''' <summary>
        ''' Pass-through for ICSVFeature. The value is stored and returned with no checks.
        ''' </summary>
        Public Property AlnAxis As PMPAlnAxis Implements ICSVFeature.AlnAxis

            Get
                Return Me._AlnAxis
            End Get
            Set(value As PMPAlnAxis)
                Me._AlnAxis = value
            End Set
        End Property

        Public Property IsMirroredAlready As Boolean
            Get
                Return Me._IsMirroredAlready
            End Get
            Set(value As Boolean)
                Me._IsMirroredAlready = value
            End Set
        End Property

        ''' <summary>
        ''' For plunged holes that have hole-measurement data, the result is the exclusive-or of two
        ''' flags: feature vector equal to the plunge vector, and marked for flip. For example,
        ''' equal vectors with flip set give True, and equal vectors without flip give False.
        ''' </summary>
        Public ReadOnly Property IsMeasuredInDurchzugsRichtung As Boolean

            Get
                ' All three conditions must hold. A plunged hole without Hitpattern or
                ' VWLochMessung takes the MeasureDepth branch instead.
                If Me.Hitpattern IsNot Nothing AndAlso Me.Hitpattern.VWLochMessung IsNot Nothing AndAlso Me.IsVWPlungedHole Then
                    If Me.Hitpattern.VWLochMessung.IsFeatureVektorGleichDurchzugsVektor = True Then
                        If Me.IsMarkedForFlipVector = True Then
                            Return True
                        Else
                            Return False
                        End If

                    Else
                        If Me.IsMarkedForFlipVector = True Then
                            Return False
                        Else
                            Return True
                        End If

                    End If
                Else
                    ' Features outside the branch above count as measured in that direction only
                    ' when their depth is positive. A zero or negative depth falls through to
                    ' False.
                    If Me.MeasureDepth > 0 Then
                        Return True
                    End If
                End If

                Return False
            End Get

        End Property

        Public Property ArmAssignment As ENUM_ARMASSIGNMENT Implements ICSVFeature.ArmAssignment
            Get
                Return Me._ArmAssignment
            End Get
            Set(value As ENUM_ARMASSIGNMENT)
                ' The feature's own field is updated first and always. The operation copy below is
                ' conditional.
                Me._ArmAssignment = value
                ' The arm assignment is mirrored onto the operation only for TELRILIN_EDGE operations,
                ' compared ordinally. It is written only when the value differs.
                If Me.OPR IsNot Nothing AndAlso String.Equals("TELRILIN_EDGE", Me.OPR.OperationType, StringComparison.Ordinal) = True Then
                    If Me.OPR.ArmAssignment <> value Then
                        Me.OPR.ArmAssignment = value
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored as given, with no range enforced, so zero or negative values are kept.
        ''' </summary>
        Public Property LineNumberInPP As Integer
            Get
                Return Me._LineNumberInPP
            End Get
            Set(value As Integer)
                Me._LineNumberInPP = value
            End Set
        End Property
        ''' <summary>
        ''' CSVSettings is dereferenced without a Nothing check, unlike in IsMeasuredFeature, so the
        ''' settings must be assigned before this is read.
        ''' </summary>
        Public ReadOnly Property IsFeatureSupportedAsPCDAutoFeature As Boolean


            Get

                ' Only Lanromex features can be automatic features. Every other company gives False.
                Select Case Me.CSVSettings.Firma
                    Case Global.Common.CommonEnumerations.ENUM_COMPANIES.Lanromex

                        ' A missing MST gives False even for Lanromex, and the strategy name is
                        ' then never read.
                        If Not Me.MST Is Nothing Then
                            Dim originalMessStrategyNameFromCAD As String = Me.GetOriginalMessStrategyName()
                            ' Names outside this list, including any other hole strategy, reach
                            ' the final Return False.
                            Select Case originalMessStrategyNameFromCAD
                                ' TELRILIN_AA is accepted here although it is not in the IsHole list.
                                Case "TELRILIN_CA", "TELRILIN_DG", "TELRILIN_EG", "TELRILIN_HA", "TELRILIN_IG", "TELRILIN_LE", "TELRILIN_LD", "TELRILIN_AA"
                                    Return True
                                Case Else
                            End Select
                        End If
                End Select

                Return False
            End Get
        End Property


    End Class

End Namespace
