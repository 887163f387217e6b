' Decides whether an imported CSV feature can be handled, and stores the per-feature flags that
' later processing sets and reads. IsFeatureSupported runs a fixed chain of checks. A PLN feature
' is judged by its ID alone, a feature carrying IppDmsFeature by its type, and every other feature
' by rules chosen through the company in CSVSettings. IsMeasureableWithNormteil is a separate,
' narrower test on the measurement strategy name. The remaining properties wrap backing fields;
' only IsMarkedForWriteIt and IsMarkedForFlipVector raise PropertyChanged, so bound views see
' changes to those two alone.
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports Common.CommonEnumerations
Imports Common.Math.ClsMath
Imports Common.ProcessThePPCommands
Imports Common.ProcessThePPCommands.DMCOrProgram
Imports Common.ProcessThePPCommands.SharedPattern

Namespace ProcessINSFile
    Partial Public Class ClsCSVFeature : Implements ICloneable, INotifyPropertyChanged, ICSVFeature
#Region "Provide IsSupported methods"

        ''' <summary>
        ''' Each check returns as soon as it decides, so their order matters. The PLN test wins over
        ''' the IppDmsFeature test, which wins over the company rules. Moving the company Select
        ''' above them would let company rules decide PLN or IppDms features too.
        ''' </summary>
        Public ReadOnly Property IsFeatureSupported As Boolean Implements ICSVFeature.IsFeatureSupported
            Get

                ' For a PLN feature the answer depends only on whether ID matches
                ' PatternVW_RefPlane. Neither IppDmsFeature nor the company is consulted, so a PLN
                ' feature whose ID does not match is unsupported for every company.
                If Me.CSVFeatureType = "PLN" Then
                    If ProcessThePPCommands.SharedPattern.RegexPattern.IsIDMatchingPattern(Me.ID, RegexPattern.PatternVW_RefPlane) Then
                        Return True
                    Else
                        Return False
                    End If
                End If

                ' A feature with an IppDmsFeature attached skips all company rules, and its
                ' support depends on CSVFeatureType alone.
                If IppDmsFeature IsNot Nothing Then
                    Return VerifyIf.IsSupportedIppDMS(CSVFeatureType)
                End If

                ' A company without a Case here gets no check at all and falls through to the
                ' final Return False.
                Select Case Me.CSVSettings.Firma

                    Case ENUM_COMPANIES.IXVIVAN
                        Return VerifyIf.IsSupportedFeatureForIXVIVAN(Me.CSVFeatureType)

                    Case ENUM_COMPANIES.Daimler
                        Return VerifyIf.IsSupportedFeatureForDAIMLER(Me.CSVFeatureType)

                    Case ENUM_COMPANIES.Lanromex
                        ' Lanromex accepts only these four types. Any other type leaves the Select
                        ' and reaches the final Return False, since VB Case blocks do not fall
                        ' through.
                        Select Case Me.CSVFeatureType
                            Case "PT", "CIR", "SLT", "BPT"
                                Return True
                        End Select

                    Case ENUM_COMPANIES.GM
                        ' GM is the only branch that tests PCDFeatureFeatureType instead of
                        ' CSVFeatureType, so a GM feature's CSV type plays no part in the answer.
                        Return VerifyIf.IsSupportedFeatureForGM(Me.PCDFeatureFeatureType)

                    ' These three companies share one sequence of three tests, tried in order: the
                    ' contour-point flag, then the original strategy name, then a pattern on ID.
                    ' The first test that passes returns True. A failing test does not end the
                    ' search, so a feature with an unlisted strategy can still be accepted by its
                    ' ID.
                    Case ENUM_COMPANIES.Lanromex_BC, ENUM_COMPANIES.Generic, ENUM_COMPANIES.JLR

                        ' When True, this accepts the feature before MST or ID are looked at.
                        If Me.IsMeasuredAsFeatureInsideAContourPoint Then
                            Return True
                        End If


                        ' With no MST, the strategy-name tests are skipped and only the ID pattern
                        ' below can accept the feature.
                        If Me.MST IsNot Nothing Then

                            'Get Name of original Meßstrategie
                            Dim orgMST As String = Me.GetOriginalMessStrategyName()

                            ' Prefix match: any original name starting with "TELRILIN_B" is
                            ' accepted, whatever follows. This is why no TELRILIN_B names appear in
                            ' the list below.
                            If orgMST.StartsWith("TELRILIN_B") Then
                                Return True
                            End If

                            'Select Case on MessStrategieName
                            Select Case orgMST

                                ' These 36 cases compare the whole name, so "TELRILIN_AA" passes
                                ' but a name such as "TELRILIN_AA1" does not and goes on to the ID
                                ' test. Adding a new accepted strategy means adding a Case here,
                                ' unless it starts with TELRILIN_B.
                                Case "TELRILIN_AA" : Return True
                                Case "TELRILIN_AC" : Return True
                                Case "TELRILIN_CA" : Return True
                                Case "TELRILIN_CB" : Return True
                                Case "TELRILIN_CD" : Return True
                                Case "TELRILIN_DG" : Return True
                                Case "TELRILIN_DH" : Return True
                                Case "TELRILIN_DI" : Return True
                                Case "TELRILIN_EG" : Return True
                                Case "TELRILIN_EH" : Return True
                                Case "TELRILIN_EI" : Return True
                                Case "TELRILIN_GA" : Return True
                                Case "TELRILIN_GB" : Return True
                                Case "TELRILIN_GD" : Return True
                                Case "TELRILIN_IG" : Return True
                                Case "TELRILIN_IH" : Return True
                                Case "TELRILIN_II" : Return True
                                Case "TELRILIN_HA" : Return True
                                Case "TELRILIN_HB" : Return True
                                Case "TELRILIN_HD" : Return True
                                Case "TELRILIN_LA" : Return True
                                Case "TELRILIN_LB" : Return True
                                Case "TELRILIN_LC" : Return True
                                Case "TELRILIN_LD" : Return True
                                Case "TELRILIN_LE" : Return True
                                Case "TELRILIN_LF" : Return True
                                Case "TELRILIN_LG" : Return True
                                Case "TELRILIN_ZZ" : Return True
                                Case "TELRILIN_CO" : Return True
                                Case "TELRILIN_CK" : Return True
                                Case "TELRILIN_DK" : Return True
                                Case "TELRILIN_EK" : Return True
                                Case "TELRILIN_GK" : Return True
                                Case "TELRILIN_HK" : Return True
                                Case "TELRILIN_IK" : Return True
                                Case "TELRILIN_VC" : Return True

                            End Select
                        End If

                        ' The pattern is not anchored, so it finds either form anywhere in ID. The
                        ' first form is C, D, E, G, H or I, then "K_" and two digits from 00 to
                        ' 19. The second is "B", any capital letter, "_" and the same two digits.
                        ' For example, "X-CK_07" and "X-BQ_19" each give one match, and "X-CK_27"
                        ' gives none because the first digit must be 0 or 1. A new Regex is built
                        ' on every read of the property.
                        Dim regex = New Regex("[CDEGHI]K_[01]\d|[B][A-Z]_[01]\d")
                        ' Regex.Matches throws ArgumentNullException when its input is Nothing, so
                        ' reaching this line needs a non-null ID.
                        Dim matches = regex.Matches(Me.ID)
                        ' Exactly one match is required. "CK_01_BA_02" yields two non-overlapping
                        ' matches and is rejected, and an ID with no match is rejected too. Extra
                        ' trailing digits do not matter: "CK_012" still counts as one match on
                        ' "CK_01".
                        If matches.Count = 1 Then
                            Return True
                        End If

                End Select

                ' Reached by every company not handled above. It is also reached by Lanromex types
                ' outside the four accepted ones, and by Lanromex_BC, Generic and JLR features
                ' that pass none of their three tests.
                Return False

            End Get

        End Property

        ''' <summary>
        ''' Returns True only when MST is set and its StrategyName is one of the 23 names listed;
        ''' any other name, or no MST, gives False. It reads MST.StrategyName directly, while
        ''' IsFeatureSupported compares the name from GetOriginalMessStrategyName, so the two checks
        ''' can see different names for the same feature.
        ''' </summary>
        Public ReadOnly Property IsMeasureableWithNormteil As Boolean
            Get
                If MST IsNot Nothing Then
                    ' The whole name is compared and there is no prefix rule. Names accepted by
                    ' IsFeatureSupported through the TELRILIN_B prefix, or listed there such as
                    ' TELRILIN_CK and TELRILIN_ZZ, are not measurable here.
                    Select Case MST.StrategyName
                        ' TELRILIN_HM is listed here but not in the strategy list of
                        ' IsFeatureSupported. A feature can therefore be measurable with a
                        ' Normteil without being accepted through its strategy name.
                        Case "TELRILIN_LA",
                             "TELRILIN_LB",
                             "TELRILIN_LC",
                             "TELRILIN_LD",
                             "TELRILIN_LE",
                             "TELRILIN_LF",
                             "TELRILIN_LG",
                             "TELRILIN_CA",
                             "TELRILIN_DG",
                             "TELRILIN_EG",
                             "TELRILIN_HA",
                             "TELRILIN_IG",
                             "TELRILIN_CB",
                             "TELRILIN_DH",
                             "TELRILIN_EH",
                             "TELRILIN_HB",
                             "TELRILIN_IH",
                             "TELRILIN_CD",
                             "TELRILIN_DI",
                             "TELRILIN_EI",
                             "TELRILIN_HD",
                             "TELRILIN_II",
                             "TELRILIN_HM"
                            Return True
                    End Select
                End If
                ' Reached when MST is Nothing or its strategy name is not in the list above.
                Return False
            End Get
        End Property
#End Region
#Region "Feature Properties"


        ''' <summary>
        ''' IsFeatureSupported reads this for Lanromex_BC, Generic and JLR, where True accepts the
        ''' feature outright. The setter raises no PropertyChanged, so a bound view is not told when
        ''' it changes.
        ''' </summary>
        Public Property IsMeasuredAsFeatureInsideAContourPoint As Boolean
            Get
                Return _IsMeasuredAsFeatureInsideAContourPoint
            End Get
            Set(ByVal value As Boolean)
                _IsMeasuredAsFeatureInsideAContourPoint = value
            End Set
        End Property

        ''' <summary>
        ''' Raises PropertyChanged with the literal name on every set, even when the value is
        ''' unchanged. The string must stay equal to the property name, or listeners that filter by
        ''' name will miss the change after a rename.
        ''' </summary>
        Public Property IsMarkedForWriteIt As Boolean Implements ICSVFeature.IsMarkedForWriteIt
            Get
                Return _IsMarkedForWriteIt
            End Get
            Set(ByVal value As Boolean)
                _IsMarkedForWriteIt = value
                Me.OnPropertyChanged("IsMarkedForWriteIt")
            End Set
        End Property


        ''' <summary>
        ''' Follows the same notification pattern as IsMarkedForWriteIt, so its literal name must
        ''' likewise be kept in step with the property name.
        ''' </summary>
        Public Property IsMarkedForFlipVector As Boolean Implements ICSVFeature.IsMarkedForFlipVector
            Get
                Return _IsMarkedForFlipVector
            End Get
            Set(ByVal value As Boolean)
                _IsMarkedForFlipVector = value
                Me.OnPropertyChanged("IsMarkedForFlipVector")
            End Set
        End Property


        ''' <summary>
        ''' AutoMoveType, AutoMoveDistance and AutoMoveDistance2 are stored exactly as given, with
        ''' no range check and no notification; a zero or negative distance is kept unchanged.
        ''' </summary>
        Public Property AutoMoveType As ENUM_AUTOMOVE
            Get
                Return _AutoMoveType
            End Get
            Set(ByVal value As ENUM_AUTOMOVE)
                _AutoMoveType = value
            End Set
        End Property

        Public Property AutoMoveDistance As Double
            Get
                Return _AutoMoveDistance
            End Get
            Set(ByVal value As Double)
                _AutoMoveDistance = value
            End Set
        End Property

        Public Property AutoMoveDistance2 As Double
            Get
                Return _AutoMoveDistance2
            End Get
            Set(ByVal value As Double)
                _AutoMoveDistance2 = value
            End Set
        End Property


        ''' <summary>
        ''' Part of ICSVFeature, but unlike the two Marked properties its setter raises no
        ''' PropertyChanged, so bindings must refresh it some other way.
        ''' </summary>
        Public Property IsSelectedAsAlignmentOrEinstellpunkt As Boolean Implements ICSVFeature.IsSelectedAsAlignmentOrEinstellpunkt
            Get
                Return _IsSelectedAsAlignmentOrEinstellpunkt
            End Get
            Set(ByVal value As Boolean)
                _IsSelectedAsAlignmentOrEinstellpunkt = value
            End Set
        End Property

        ''' <summary>
        ''' IsChangeFeature and the IsChangeOn flags below are plain stores whose setters do not
        ''' touch one another. Setting any IsChangeOn flag therefore leaves IsChangeFeature as it
        ''' was, and the caller must keep the two consistent.
        ''' </summary>
        Public Property IsChangeFeature As Boolean Implements ICSVFeature.IsChangeFeature
            Get
                Return _IsChangeFeature
            End Get
            Set(ByVal value As Boolean)
                _IsChangeFeature = value
            End Set
        End Property

        ''' <summary>
        ''' Most IsChangeOn_ flags have a matching _Reason list in this region. A flag and its list
        ''' are set independently, so code that reads one should not assume the other was filled.
        ''' </summary>
        Public Property IsChangeOn_ID As Boolean
            Get
                Return _IsChangeOn_ID
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_ID = value
            End Set
        End Property

        Public Property IsChangeOn_ReferencedPlane As Boolean
            Get
                Return _IsChangeOn_ReferencedPlane
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_ReferencedPlane = value
            End Set
        End Property

        Public Property IsChangeOn_DimensionID As Boolean
            Get
                Return _IsChangeOn_DimensionID
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_DimensionID = value
            End Set
        End Property

        ''' <summary>
        ''' The getter hands out the stored List itself. Adding to it changes this feature's state
        ''' without going through the setter, and features given the same list by the setter share
        ''' one list.
        ''' </summary>
        Public Property IsChangeOn_ID_Reason As List(Of String)
            Get
                Return _IsChangeOn_ID_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_ID_Reason = value
            End Set
        End Property


        ''' <summary>
        ''' A plain flag with no notification; setting it does not affect IsMeasureableWithNormteil,
        ''' which looks only at MST.
        ''' </summary>
        Public Property IsChangeOn_Normteil As Boolean
            Get
                Return _IsChangeOn_Normteil
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_Normteil = value
            End Set
        End Property

        ''' <summary>
        ''' The X, Y and Z reason lists follow the same by-reference rule as IsChangeOn_ID_Reason.
        ''' </summary>
        Public Property IsChangeOn_X_Reason As List(Of String)
            Get
                Return _IsChangeOn_X_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_X_Reason = value
            End Set
        End Property

        Public Property IsChangeOn_Y_Reason As List(Of String)
            Get
                Return _IsChangeOn_Y_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_Y_Reason = value
            End Set
        End Property

        Public Property IsChangeOn_Z_Reason As List(Of String)
            Get
                Return _IsChangeOn_Z_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_Z_Reason = value
            End Set
        End Property

        ''' <summary>
        ''' The I, J, K lists and the numbered I1 to K2 lists that follow are separate properties
        ''' per component, each replaced whole by its setter.
        ''' </summary>
        Public Property IsChangeOn_I_Reason As List(Of String)
            Get
                Return _IsChangeOn_I_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_I_Reason = value
            End Set
        End Property

        Public Property IsChangeOn_J_Reason As List(Of String)
            Get
                Return _IsChangeOn_J_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_J_Reason = value
            End Set
        End Property

        Public Property IsChangeOn_K_Reason As List(Of String)
            Get
                Return _IsChangeOn_K_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_K_Reason = value
            End Set
        End Property

        Public Property IsChangeOn_I1_Reason As List(Of String)
            Get
                Return _IsChangeOn_I1_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_I1_Reason = value
            End Set
        End Property

        Public Property IsChangeOn_J1_Reason As List(Of String)
            Get
                Return _IsChangeOn_J1_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_J1_Reason = value
            End Set
        End Property

        Public Property IsChangeOn_K1_Reason As List(Of String)
            Get
                Return _IsChangeOn_K1_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_K1_Reason = value
            End Set
        End Property

        Public Property IsChangeOn_I2_Reason As List(Of String)
            Get
                Return _IsChangeOn_I2_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_I2_Reason = value
            End Set
        End Property

        Public Property IsChangeOn_J2_Reason As List(Of String)
            Get
                Return _IsChangeOn_J2_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_J2_Reason = value
            End Set
        End Property

        Public Property IsChangeOn_K2_Reason As List(Of String)
            Get
                Return _IsChangeOn_K2_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_K2_Reason = value
            End Set
        End Property

        ''' <summary>
        ''' The per-coordinate and per-vector-component flags from here on pair by name with the
        ''' reason lists above, and each is stored on its own.
        ''' </summary>
        Public Property IsChangeOn_X As Boolean
            Get
                Return _IsChangeOn_X
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_X = value
            End Set
        End Property

        Public Property IsChangeOn_Y As Boolean
            Get
                Return _IsChangeOn_Y
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_Y = value
            End Set
        End Property

        Public Property IsChangeOn_Z As Boolean
            Get
                Return _IsChangeOn_Z
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_Z = value
            End Set
        End Property


        Public Property IsChangeOn_I As Boolean
            Get
                Return _IsChangeOn_I
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_I = value
            End Set
        End Property

        Public Property IsChangeOn_J As Boolean
            Get
                Return _IsChangeOn_J
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_J = value
            End Set
        End Property

        Public Property IsChangeOn_K As Boolean
            Get
                Return _IsChangeOn_K
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_K = value
            End Set
        End Property

        Public Property IsChangeOn_I1 As Boolean
            Get
                Return _IsChangeOn_I1
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_I1 = value
            End Set
        End Property

        Public Property IsChangeOn_J1 As Boolean
            Get
                Return _IsChangeOn_J1
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_J1 = value
            End Set
        End Property

        Public Property IsChangeOn_K1 As Boolean
            Get
                Return _IsChangeOn_K1
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_K1 = value
            End Set
        End Property

        Public Property IsChangeOn_I2 As Boolean
            Get
                Return _IsChangeOn_I2
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_I2 = value
            End Set
        End Property

        Public Property IsChangeOn_J2 As Boolean
            Get
                Return _IsChangeOn_J2
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_J2 = value
            End Set
        End Property

        Public Property IsChangeOn_K2 As Boolean
            Get
                Return _IsChangeOn_K2
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_K2 = value
            End Set
        End Property


        ''' <summary>
        ''' The upper tolerance items 1 to 5 are separate properties rather than an indexed
        ''' collection, so a sixth item would need a new flag and a new reason list.
        ''' </summary>
        Public Property IsChangeOn_UpTolItem_1 As Boolean
            Get
                Return _IsChangeOn_UpTolItem_1
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_UpTolItem_1 = value
            End Set
        End Property

        Public Property IsChangeOn_UpTolItem_2 As Boolean
            Get
                Return _IsChangeOn_UpTolItem_2
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_UpTolItem_2 = value
            End Set
        End Property

        Public Property IsChangeOn_UpTolItem_3 As Boolean
            Get
                Return _IsChangeOn_UpTolItem_3
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_UpTolItem_3 = value
            End Set
        End Property


        Public Property IsChangeOn_UpTolItem_4 As Boolean
            Get
                Return _IsChangeOn_UpTolItem_4
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_UpTolItem_4 = value
            End Set
        End Property

        Public Property IsChangeOn_UpTolItem_5 As Boolean
            Get
                Return _IsChangeOn_UpTolItem_5
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_UpTolItem_5 = value
            End Set
        End Property


        ''' <summary>
        ''' The upper tolerance reason lists are shared by reference, like the other reason lists in
        ''' this class.
        ''' </summary>
        Public Property IsChangeOn_UpTolItem_1_Reason As List(Of String)
            Get
                Return _IsChangeOn_UpTolItem_1_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_UpTolItem_1_Reason = value
            End Set
        End Property

        Public Property IsChangeOn_UpTolItem_2_Reason As List(Of String)
            Get
                Return _IsChangeOn_UpTolItem_2_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_UpTolItem_2_Reason = value
            End Set
        End Property

        Public Property IsChangeOn_UpTolItem_3_Reason As List(Of String)
            Get
                Return _IsChangeOn_UpTolItem_3_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_UpTolItem_3_Reason = value
            End Set
        End Property


        Public Property IsChangeOn_UpTolItem_4_Reason As List(Of String)
            Get
                Return _IsChangeOn_UpTolItem_4_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_UpTolItem_4_Reason = value
            End Set
        End Property

        Public Property IsChangeOn_UpTolItem_5_Reason As List(Of String)
            Get
                Return _IsChangeOn_UpTolItem_5_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_UpTolItem_5_Reason = value
            End Set
        End Property

        ''' <summary>
        ''' The lower tolerance flags 1 to 5 mirror the upper ones and are set independently of
        ''' them.
        ''' </summary>
        Public Property IsChangeOn_LoTolItem_1 As Boolean
            Get
                Return _IsChangeOn_LoTolItem_1
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_LoTolItem_1 = value
            End Set
        End Property

        Public Property IsChangeOn_LoTolItem_2 As Boolean
            Get
                Return _IsChangeOn_LoTolItem_2
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_LoTolItem_2 = value
            End Set
        End Property

        Public Property IsChangeOn_LoTolItem_3 As Boolean
            Get
                Return _IsChangeOn_LoTolItem_3
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_LoTolItem_3 = value
            End Set
        End Property

        Public Property IsChangeOn_LoTolItem_4 As Boolean
            Get
                Return _IsChangeOn_LoTolItem_4
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_LoTolItem_4 = value
            End Set
        End Property

        Public Property IsChangeOn_LoTolItem_5 As Boolean
            Get
                Return _IsChangeOn_LoTolItem_5
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_LoTolItem_5 = value
            End Set
        End Property


        ''' <summary>
        ''' The lower tolerance reason lists follow the same storage rules as the upper ones.
        ''' </summary>
        Public Property IsChangeOn_LoTolItem_1_Reason As List(Of String)
            Get
                Return _IsChangeOn_LoTolItem_1_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_LoTolItem_1_Reason = value
            End Set
        End Property

        Public Property IsChangeOn_LoTolItem_2_Reason As List(Of String)
            Get
                Return _IsChangeOn_LoTolItem_2_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_LoTolItem_2_Reason = value
            End Set
        End Property

        Public Property IsChangeOn_LoTolItem_3_Reason As List(Of String)
            Get
                Return _IsChangeOn_LoTolItem_3_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_LoTolItem_3_Reason = value
            End Set
        End Property

        Public Property IsChangeOn_LoTolItem_4_Reason As List(Of String)
            Get
                Return _IsChangeOn_LoTolItem_4_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_LoTolItem_4_Reason = value
            End Set
        End Property

        Public Property IsChangeOn_LoTolItem_5_Reason As List(Of String)
            Get
                Return _IsChangeOn_LoTolItem_5_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_LoTolItem_5_Reason = value
            End Set
        End Property

        ''' <summary>
        ''' The T1 to T3 reason lists pair with the T1 to T3 flags that follow.
        ''' </summary>
        Public Property IsChangeOn_T1_Reason As List(Of String)
            Get
                Return _IsChangeOn_T1_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_T1_Reason = value
            End Set
        End Property

        Public Property IsChangeOn_T2_Reason As List(Of String)
            Get
                Return _IsChangeOn_T2_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_T2_Reason = value
            End Set
        End Property

        Public Property IsChangeOn_T3_Reason As List(Of String)
            Get
                Return _IsChangeOn_T3_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_T3_Reason = value
            End Set
        End Property


        Public Property IsChangeOn_T1 As Boolean
            Get
                Return _IsChangeOn_T1
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_T1 = value
            End Set
        End Property

        Public Property IsChangeOn_T2 As Boolean
            Get
                Return _IsChangeOn_T2
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_T2 = value
            End Set
        End Property

        Public Property IsChangeOn_T3 As Boolean
            Get
                Return _IsChangeOn_T3
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_T3 = value
            End Set
        End Property

        ''' <summary>
        ''' The reason lists for Thick, VAR1, VAR2 and Rad are stored by reference like all the
        ''' lists above, and the setter replaces the whole list.
        ''' </summary>
        Public Property IsChangeOn_Thick_Reason As List(Of String)
            Get
                Return _IsChangeOn_Thick_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_Thick_Reason = value
            End Set
        End Property

        Public Property IsChangeOn_VAR1_Reason As List(Of String)
            Get
                Return _IsChangeOn_VAR1_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_VAR1_Reason = value
            End Set
        End Property

        Public Property IsChangeOn_VAR2_Reason As List(Of String)
            Get
                Return _IsChangeOn_VAR2_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_VAR2_Reason = value
            End Set
        End Property

        Public Property IsChangeOn_Rad_Reason As List(Of String)
            Get
                Return _IsChangeOn_Rad_Reason
            End Get
            Set(ByVal value As List(Of String))
                _IsChangeOn_Rad_Reason = value
            End Set
        End Property

        ''' <summary>
        ''' A plain flag without notification, paired by name with IsChangeOn_VAR1_Reason.
        ''' </summary>
        Public Property IsChangeOn_VAR1 As Boolean
            Get
                Return _IsChangeOn_VAR1
            End Get
            Set(ByVal value As Boolean)
                _IsChangeOn_VAR1 = value
            End Set
        End Property


#End Region

    End Class

End Namespace
