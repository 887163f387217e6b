' Builds ClsCSVFeature instances in four ways: with defaults only, from a PMPFeature, from a
' parent ClsCSVFeatures plus a FileInfo, or from a parent ClsCSVFeatures alone. Every constructor
' first runs the same block of default assignments, so collections and helper objects are created,
' flags start False and enumerations start at their undefined values before any source data is
' copied. The overloads then differ only in what they copy inside a Try block: geometry, texts and
' file names from a PMPFeature, or the parent link, the settings and optionally file names from
' the collection. Any exception during that copying is shown in a message box and swallowed. The
' caller then still receives an object in which the assignments before the failing one have run
' and the rest keep their defaults.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Windows.Markup
Imports Common.BasisKlassen
Imports Common.Math.IntersectionCutAB
Imports Common.Math.WAI
Imports Common.ProcessIPDFile
Imports Common.ProcessIPDFile.Classes.CrossSectionGraph
Imports Common.ProcessIPDFile.ProcessIPDFile.BindingClasses
Imports Common.Math
Imports PCDLRN.PCDLRNEnums
Imports Common.ProcessIPDFile.ProcessIPDFile
Imports PCDLRN
Imports Common.PCDWrapper
Imports Common.ProcessThePPCommands
Imports Common.Classes.TextBlock
Imports Common.ProcessINSFile.Classes.PMPObjects

Namespace ProcessINSFile
    Partial Public Class ClsCSVFeature
        Implements ICloneable
        Implements INotifyPropertyChanged
        Implements ICSVFeature

        ''' <summary>
        ''' Parameterless constructor: it sets only the defaults and does not assign Parent,
        ''' CSVSettings or the file names, so callers that need them must set them afterwards. The
        ''' default block is repeated verbatim in all four constructors, so a new field needs its
        ''' default added to each of them, or its starting value will depend on which overload
        ''' created the object.
        ''' </summary>
        Public Sub New()
            ' These three references start as Nothing, unlike most other members, so code that
            ' reads them must test for Nothing first.
            _WrappedPOPunkt = Nothing
            _IppDmsFeature = Nothing
            _AvailableESFOptical = Nothing
            ' The parent OPR and SET objects are created empty rather than left as Nothing, so
            ' their members can be read before a real parent is linked.
            _ParentDistOrSymOPR = New CSV_OPR()
            _IsInReplaceByFeatureMode = False
            _ParentCSV_SET = New CSV_SET()
            ' Input lines and part program lines start as empty lists, so later code can add to
            ' them without a Nothing check.
            _CSVInputLines = New List(Of String)()
            _PartProgramList = New List(Of String)()
            _RoleName = String.Empty
            _TXT = New CSV_TXT()
            _OutputFlags = New TG_OutputFlags()
            _OPR = New CSV_OPR()
            _MissingReferenceFeatures = New MissingReferenceFeatures()
            _FeatureData = New MathData()
            ' Thickness starts as the text "0" (CStr of the integer 0), while radius starts empty,
            ' so a test for an empty string treats the two differently.
            _Thick = CStr(0)
            _Rad = String.Empty
            ' The unflipped strings for the main vector and both secondary vectors all start
            ' empty; only the PMPFeature constructor fills the main and first secondary sets.
            _IUnflipped = String.Empty
            _JUnflipped = String.Empty
            _KUnflipped = String.Empty
            _I1Unflipped = String.Empty
            _J1Unflipped = String.Empty
            _K1Unflipped = String.Empty
            _I2Unflipped = String.Empty
            _J2Unflipped = String.Empty
            _K2Unflipped = String.Empty
            _VectorUnflipped = New Vektor3()
            _ReferencedZZCSVFeatures = New List(Of ICSVFeature)()
            ' The status flags from here on all start False, so an overload that sets none of them
            ' produces a feature with no markings.
            _IsIncompletelyDefined = False
            _IsNormteilMissing = False
            _IsDeletionCandidate = False
            _IsMarkedToReplaceWithATKFeature = False
            _IsMeasuredAsLaserFeature = False
            _IsFoundInPPButNotPresentInCSVList = False
            _AlnAxis = New PMPAlnAxis()
            ' Arm assignment starts at NOTDEFINED and i_ActArm at -1 at the end of the block, so
            ' neither holds an actual arm until something sets it.
            _ArmAssignment = ENUM_ARMASSIGNMENT.NOTDEFINED
            _IsMeasuredAsFeatureInsideAContourPoint = False
            _IsMarkedForWriteIt = False
            _IsMarkedForFlipVector = False
            _AutoMoveType = Nothing
            _IsSelectedAsAlignmentOrEinstellpunkt = False
            ' There is one reason list for each editable value: ID, coordinates, each vector
            ' component, five upper and five lower tolerance items, T1 to T3, thickness, VAR1,
            ' VAR2, radius and the Fides lines. Each starts empty, so an empty list means no
            ' reason has been recorded for that value.
            _IsChangeOn_ID_Reason = New List(Of String)()
            _IsChangeOn_X_Reason = New List(Of String)()
            _IsChangeOn_Y_Reason = New List(Of String)()
            _IsChangeOn_Z_Reason = New List(Of String)()
            _IsChangeOn_I_Reason = New List(Of String)()
            _IsChangeOn_J_Reason = New List(Of String)()
            _IsChangeOn_K_Reason = New List(Of String)()
            _IsChangeOn_I1_Reason = New List(Of String)()
            _IsChangeOn_J1_Reason = New List(Of String)()
            _IsChangeOn_K1_Reason = New List(Of String)()
            _IsChangeOn_I2_Reason = New List(Of String)()
            _IsChangeOn_J2_Reason = New List(Of String)()
            _IsChangeOn_K2_Reason = New List(Of String)()
            _IsChangeOn_UpTolItem_1_Reason = New List(Of String)()
            _IsChangeOn_UpTolItem_2_Reason = New List(Of String)()
            _IsChangeOn_UpTolItem_3_Reason = New List(Of String)()
            _IsChangeOn_UpTolItem_4_Reason = New List(Of String)()
            _IsChangeOn_UpTolItem_5_Reason = New List(Of String)()
            _IsChangeOn_LoTolItem_1_Reason = New List(Of String)()
            _IsChangeOn_LoTolItem_2_Reason = New List(Of String)()
            _IsChangeOn_LoTolItem_3_Reason = New List(Of String)()
            _IsChangeOn_LoTolItem_4_Reason = New List(Of String)()
            _IsChangeOn_LoTolItem_5_Reason = New List(Of String)()
            _IsChangeOn_T1_Reason = New List(Of String)()
            _IsChangeOn_T2_Reason = New List(Of String)()
            _IsChangeOn_T3_Reason = New List(Of String)()
            _IsChangeOn_Thick_Reason = New List(Of String)()
            _IsChangeOn_VAR1_Reason = New List(Of String)()
            _IsChangeOn_VAR2_Reason = New List(Of String)()
            _IsChangeOn_Rad_Reason = New List(Of String)()
            _IsChangeOn_FidesLines_Reason = New List(Of String)()
            _TargetPoint = New Common.Math.WAI.Point()
            _ReportVectorSoll = New Vektor3()
            _UnflippedSurfaceVector = New Vektor3()
            _TransOffset_List = New List(Of PCDLRN.Command)()
            ' The thickness offset starts at -99.0 rather than 0, so a comparison with any offset
            ' that is actually written will differ until a value is stored here.
            _ThicknessOffsetWritten = -99.0
            ' The recall alignment ID starts as the fixed text "WKS" rather than empty, so a
            ' feature from any overload refers to that alignment name until it is changed.
            _RecallAlignmentID = "WKS"
            _RRSAlignmentFeature = New o321AlignmentFeature()
            _WritePOPointCase = ENUM_WRITEPOPOINTCASE.NotDefined
            ' The import dictionary starts empty and the import source UNDEFINED.
            _ImportDictionary = New Dictionary(Of String, String)()
            _ImportType = ENUM_IMPORT_FROM.UNDEFINED
            _EnumVWMP = ENUM_VWMP.UNKNOWN
            _EnumSchritt = ENUM_SCHRITT.UNKNOWN
            i_ActArm = -1
        End Sub

        ''' <summary>
        ''' Copies a PMPFeature into CSV form: identity, type, coordinates and vectors become
        ''' strings, and the three texts go into a new TXT object. The argument is not checked. If
        ''' it is Nothing, Attr1 is still cleared, the first member access in the With block throws,
        ''' the message box appears, and only the defaults remain.
        ''' </summary>
        Public Sub New(PMPFeature As PMPFeature)
            _WrappedPOPunkt = Nothing
            _IppDmsFeature = Nothing
            _AvailableESFOptical = Nothing
            _ParentDistOrSymOPR = New CSV_OPR()
            _IsInReplaceByFeatureMode = False
            _ParentCSV_SET = New CSV_SET()
            _CSVInputLines = New List(Of String)()
            _PartProgramList = New List(Of String)()
            _RoleName = String.Empty
            _TXT = New CSV_TXT()
            _OutputFlags = New TG_OutputFlags()
            _OPR = New CSV_OPR()
            _MissingReferenceFeatures = New MissingReferenceFeatures()
            _FeatureData = New MathData()
            _Thick = CStr(0)
            _Rad = String.Empty
            _IUnflipped = String.Empty
            _JUnflipped = String.Empty
            _KUnflipped = String.Empty
            _I1Unflipped = String.Empty
            _J1Unflipped = String.Empty
            _K1Unflipped = String.Empty
            _I2Unflipped = String.Empty
            _J2Unflipped = String.Empty
            _K2Unflipped = String.Empty
            _VectorUnflipped = New Vektor3()
            _ReferencedZZCSVFeatures = New List(Of ICSVFeature)()
            _IsIncompletelyDefined = False
            _IsNormteilMissing = False
            _IsDeletionCandidate = False
            _IsMarkedToReplaceWithATKFeature = False
            _IsMeasuredAsLaserFeature = False
            _IsFoundInPPButNotPresentInCSVList = False
            _AlnAxis = New PMPAlnAxis()
            _ArmAssignment = ENUM_ARMASSIGNMENT.NOTDEFINED
            _IsMeasuredAsFeatureInsideAContourPoint = False
            _IsMarkedForWriteIt = False
            _IsMarkedForFlipVector = False
            _AutoMoveType = Nothing
            _IsSelectedAsAlignmentOrEinstellpunkt = False
            _IsChangeOn_ID_Reason = New List(Of String)()
            _IsChangeOn_X_Reason = New List(Of String)()
            _IsChangeOn_Y_Reason = New List(Of String)()
            _IsChangeOn_Z_Reason = New List(Of String)()
            _IsChangeOn_I_Reason = New List(Of String)()
            _IsChangeOn_J_Reason = New List(Of String)()
            _IsChangeOn_K_Reason = New List(Of String)()
            _IsChangeOn_I1_Reason = New List(Of String)()
            _IsChangeOn_J1_Reason = New List(Of String)()
            _IsChangeOn_K1_Reason = New List(Of String)()
            _IsChangeOn_I2_Reason = New List(Of String)()
            _IsChangeOn_J2_Reason = New List(Of String)()
            _IsChangeOn_K2_Reason = New List(Of String)()
            _IsChangeOn_UpTolItem_1_Reason = New List(Of String)()
            _IsChangeOn_UpTolItem_2_Reason = New List(Of String)()
            _IsChangeOn_UpTolItem_3_Reason = New List(Of String)()
            _IsChangeOn_UpTolItem_4_Reason = New List(Of String)()
            _IsChangeOn_UpTolItem_5_Reason = New List(Of String)()
            _IsChangeOn_LoTolItem_1_Reason = New List(Of String)()
            _IsChangeOn_LoTolItem_2_Reason = New List(Of String)()
            _IsChangeOn_LoTolItem_3_Reason = New List(Of String)()
            _IsChangeOn_LoTolItem_4_Reason = New List(Of String)()
            _IsChangeOn_LoTolItem_5_Reason = New List(Of String)()
            _IsChangeOn_T1_Reason = New List(Of String)()
            _IsChangeOn_T2_Reason = New List(Of String)()
            _IsChangeOn_T3_Reason = New List(Of String)()
            _IsChangeOn_Thick_Reason = New List(Of String)()
            _IsChangeOn_VAR1_Reason = New List(Of String)()
            _IsChangeOn_VAR2_Reason = New List(Of String)()
            _IsChangeOn_Rad_Reason = New List(Of String)()
            _IsChangeOn_FidesLines_Reason = New List(Of String)()
            _TargetPoint = New Common.Math.WAI.Point()
            _ReportVectorSoll = New Vektor3()
            _UnflippedSurfaceVector = New Vektor3()
            _TransOffset_List = New List(Of PCDLRN.Command)()
            _ThicknessOffsetWritten = -99.0
            _RecallAlignmentID = "WKS"
            _RRSAlignmentFeature = New o321AlignmentFeature()
            _WritePOPointCase = ENUM_WRITEPOPOINTCASE.NotDefined
            _ImportDictionary = New Dictionary(Of String, String)()
            _ImportType = ENUM_IMPORT_FROM.UNDEFINED
            _EnumVWMP = ENUM_VWMP.UNKNOWN
            _EnumSchritt = ENUM_SCHRITT.UNKNOWN
            i_ActArm = -1
            ' Property setters are used from here on instead of backing fields, so whatever logic
            ' the setters contain runs for each value during construction.
            Try
                With PMPFeature
                    Attr1 = String.Empty
                    CSVFeatureName = .ID
                    CSVFeatureType = .Featuretyp
                    ' Main vector components are formatted with "F7", fixed-point with seven
                    ' decimals in the current culture; for example, 0.5 becomes "0.5000000" and 1
                    ' becomes "1.0000000".
                    I = .XHauptVec.ToString("F7")
                    ' The I1/J1/K1 set comes from the Nebenachse components in the same F7 format,
                    ' assigned interleaved with the main vector axis by axis.
                    I1 = .XNebenachseVec.ToString("F7")
                    ' The second secondary vector has no source in PMPFeature and is left empty.
                    I2 = String.Empty
                    J = .YHauptVec.ToString("F7")
                    J1 = .YNebenachseVec.ToString("F7")
                    J2 = String.Empty
                    K = .ZHauptVec.ToString("F7")
                    K1 = .ZNebenachseVec.ToString("F7")
                    K2 = String.Empty
                    ' TXT is assigned a newly created CSV_TXT here, so the texts below are added
                    ' to a fresh object and not to the one created in the default block.
                    MST = New oCSV_MST()
                    TG = New CSV_TG()
                    TOL = New CSV_TOL()
                    TXT = New CSV_TXT()
                    ' Each of T1, T2 and T3 adds exactly one item, with an empty string in place
                    ' of Nothing. This keeps three entries in that order, so the position of each
                    ' text never shifts when an earlier one is missing.
                    If .T1 Is Nothing Then
                        TXT.Items.Add(String.Empty)
                    Else
                        TXT.Items.Add(.T1)
                    End If
                    If .T2 Is Nothing Then
                        TXT.Items.Add(String.Empty)
                    Else
                        TXT.Items.Add(.T2)
                    End If
                    If .T3 Is Nothing Then
                        TXT.Items.Add(String.Empty)
                    Else
                        TXT.Items.Add(.T3)
                    End If
                    ' TXTName is cleared even though the texts were just copied.
                    TXTName = String.Empty
                    IUnflipped = CStr(.XHauptVec)
                    JUnflipped = CStr(.YHauptVec)
                    KUnflipped = CStr(.ZHauptVec)
                    I1Unflipped = CStr(.XNebenachseVec)
                    J1Unflipped = CStr(.YNebenachseVec)
                    K1Unflipped = CStr(.ZNebenachseVec)
                    ' As with I2/J2/K2, the unflipped second secondary vector stays empty.
                    I2Unflipped = String.Empty
                    J2Unflipped = String.Empty
                    K2Unflipped = String.Empty
                    ' Coordinates also use CStr, not a fixed number of decimals, so their string
                    ' length follows the value itself.
                    X = CStr(.XVal)
                    Y = CStr(.YVal)
                    Z = CStr(.ZVal)
                    ' If this conversion throws, the picture and both file names below are not
                    ' assigned.
                    PCDFeatureFeatureType = CType(.PCDFeaturetyp, PCDLRN.OBTYPE)
                    PCDFeatureTypePicture = .BMP
                    ' The file name and full path are the last assignments, so an exception
                    ' anywhere earlier in the block leaves both unset.
                    CSVFileName = .InspectionFileName
                    CSVFullFileName = .InspectionFullFileName
                End With
            Catch ex As Exception
                ' The exception is reported and not rethrown, so the returned object does not show
                ' that copying stopped partway. The caption is the same in every overload, so it
                ' does not say which overload failed.
                System.Windows.MessageBox.Show(ex.Message, "Sub New()", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' Links the new feature to its owning collection and to a file, and takes the settings
        ''' from the collection. The assignment order decides what survives a failure. If
        ''' CSVFeatures is Nothing, Parent becomes Nothing, both file names are still set, and
        ''' reading CSVSettings throws. If the FileInfo is Nothing, Parent is set but the names and
        ''' settings are not.
        ''' </summary>
        Public Sub New(CSVFeatures As ClsCSVFeatures, _FI As FileInfo)
            _WrappedPOPunkt = Nothing
            _IppDmsFeature = Nothing
            _AvailableESFOptical = Nothing
            _ParentDistOrSymOPR = New CSV_OPR()
            _IsInReplaceByFeatureMode = False
            _ParentCSV_SET = New CSV_SET()
            _CSVInputLines = New List(Of String)()
            _PartProgramList = New List(Of String)()
            _RoleName = String.Empty
            _TXT = New CSV_TXT()
            _OutputFlags = New TG_OutputFlags()
            _OPR = New CSV_OPR()
            _MissingReferenceFeatures = New MissingReferenceFeatures()
            _FeatureData = New MathData()
            _Thick = CStr(0)
            _Rad = String.Empty
            _IUnflipped = String.Empty
            _JUnflipped = String.Empty
            _KUnflipped = String.Empty
            _I1Unflipped = String.Empty
            _J1Unflipped = String.Empty
            _K1Unflipped = String.Empty
            _I2Unflipped = String.Empty
            _J2Unflipped = String.Empty
            _K2Unflipped = String.Empty
            _VectorUnflipped = New Vektor3()
            _ReferencedZZCSVFeatures = New List(Of ICSVFeature)()
            _IsIncompletelyDefined = False
            _IsNormteilMissing = False
            _IsDeletionCandidate = False
            _IsMarkedToReplaceWithATKFeature = False
            _IsMeasuredAsLaserFeature = False
            _IsFoundInPPButNotPresentInCSVList = False
            _AlnAxis = New PMPAlnAxis()
            _ArmAssignment = ENUM_ARMASSIGNMENT.NOTDEFINED
            _IsMeasuredAsFeatureInsideAContourPoint = False
            _IsMarkedForWriteIt = False
            _IsMarkedForFlipVector = False
            _AutoMoveType = Nothing
            _IsSelectedAsAlignmentOrEinstellpunkt = False
            _IsChangeOn_ID_Reason = New List(Of String)()
            _IsChangeOn_X_Reason = New List(Of String)()
            _IsChangeOn_Y_Reason = New List(Of String)()
            _IsChangeOn_Z_Reason = New List(Of String)()
            _IsChangeOn_I_Reason = New List(Of String)()
            _IsChangeOn_J_Reason = New List(Of String)()
            _IsChangeOn_K_Reason = New List(Of String)()
            _IsChangeOn_I1_Reason = New List(Of String)()
            _IsChangeOn_J1_Reason = New List(Of String)()
            _IsChangeOn_K1_Reason = New List(Of String)()
            _IsChangeOn_I2_Reason = New List(Of String)()
            _IsChangeOn_J2_Reason = New List(Of String)()
            _IsChangeOn_K2_Reason = New List(Of String)()
            _IsChangeOn_UpTolItem_1_Reason = New List(Of String)()
            _IsChangeOn_UpTolItem_2_Reason = New List(Of String)()
            _IsChangeOn_UpTolItem_3_Reason = New List(Of String)()
            _IsChangeOn_UpTolItem_4_Reason = New List(Of String)()
            _IsChangeOn_UpTolItem_5_Reason = New List(Of String)()
            _IsChangeOn_LoTolItem_1_Reason = New List(Of String)()
            _IsChangeOn_LoTolItem_2_Reason = New List(Of String)()
            _IsChangeOn_LoTolItem_3_Reason = New List(Of String)()
            _IsChangeOn_LoTolItem_4_Reason = New List(Of String)()
            _IsChangeOn_LoTolItem_5_Reason = New List(Of String)()
            _IsChangeOn_T1_Reason = New List(Of String)()
            _IsChangeOn_T2_Reason = New List(Of String)()
            _IsChangeOn_T3_Reason = New List(Of String)()
            _IsChangeOn_Thick_Reason = New List(Of String)()
            _IsChangeOn_VAR1_Reason = New List(Of String)()
            _IsChangeOn_VAR2_Reason = New List(Of String)()
            _IsChangeOn_Rad_Reason = New List(Of String)()
            _IsChangeOn_FidesLines_Reason = New List(Of String)()
            _TargetPoint = New Common.Math.WAI.Point()
            _ReportVectorSoll = New Vektor3()
            _UnflippedSurfaceVector = New Vektor3()
            _TransOffset_List = New List(Of PCDLRN.Command)()
            _ThicknessOffsetWritten = -99.0
            _RecallAlignmentID = "WKS"
            _RRSAlignmentFeature = New o321AlignmentFeature()
            _WritePOPointCase = ENUM_WRITEPOPOINTCASE.NotDefined
            _ImportDictionary = New Dictionary(Of String, String)()
            _ImportType = ENUM_IMPORT_FROM.UNDEFINED
            _EnumVWMP = ENUM_VWMP.UNKNOWN
            _EnumSchritt = ENUM_SCHRITT.UNKNOWN
            i_ActArm = -1
            Try
                Parent = CSVFeatures
                ' Name is the file name with extension and without its folder; for
                ' D:\Parts\body.csv it is "body.csv", while FullName is the complete path.
                CSVFileName = _FI.Name
                CSVFullFileName = _FI.FullName
                ' The settings are read from the collection once, at this point.
                CSVSettings = CSVFeatures.CSVSettings
            Catch ex As Exception
                ' With this overload, a failure can leave the feature linked to a parent but
                ' missing its file names or settings.
                System.Windows.MessageBox.Show(ex.Message, "Sub New()", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' Same as the previous overload but without file information, so CSVFileName and
        ''' CSVFullFileName are not assigned here and keep whatever value they start with.
        ''' </summary>
        Public Sub New(CSVFeatures As ClsCSVFeatures)
            _WrappedPOPunkt = Nothing
            _IppDmsFeature = Nothing
            _AvailableESFOptical = Nothing
            _ParentDistOrSymOPR = New CSV_OPR()
            _IsInReplaceByFeatureMode = False
            _ParentCSV_SET = New CSV_SET()
            _CSVInputLines = New List(Of String)()
            _PartProgramList = New List(Of String)()
            _RoleName = String.Empty
            _TXT = New CSV_TXT()
            _OutputFlags = New TG_OutputFlags()
            _OPR = New CSV_OPR()
            _MissingReferenceFeatures = New MissingReferenceFeatures()
            _FeatureData = New MathData()
            _Thick = CStr(0)
            _Rad = String.Empty
            _IUnflipped = String.Empty
            _JUnflipped = String.Empty
            _KUnflipped = String.Empty
            _I1Unflipped = String.Empty
            _J1Unflipped = String.Empty
            _K1Unflipped = String.Empty
            _I2Unflipped = String.Empty
            _J2Unflipped = String.Empty
            _K2Unflipped = String.Empty
            _VectorUnflipped = New Vektor3()
            _ReferencedZZCSVFeatures = New List(Of ICSVFeature)()
            _IsIncompletelyDefined = False
            _IsNormteilMissing = False
            _IsDeletionCandidate = False
            _IsMarkedToReplaceWithATKFeature = False
            _IsMeasuredAsLaserFeature = False
            _IsFoundInPPButNotPresentInCSVList = False
            _AlnAxis = New PMPAlnAxis()
            _ArmAssignment = ENUM_ARMASSIGNMENT.NOTDEFINED
            _IsMeasuredAsFeatureInsideAContourPoint = False
            _IsMarkedForWriteIt = False
            _IsMarkedForFlipVector = False
            _AutoMoveType = Nothing
            _IsSelectedAsAlignmentOrEinstellpunkt = False
            _IsChangeOn_ID_Reason = New List(Of String)()
            _IsChangeOn_X_Reason = New List(Of String)()
            _IsChangeOn_Y_Reason = New List(Of String)()
            _IsChangeOn_Z_Reason = New List(Of String)()
            _IsChangeOn_I_Reason = New List(Of String)()
            _IsChangeOn_J_Reason = New List(Of String)()
            _IsChangeOn_K_Reason = New List(Of String)()
            _IsChangeOn_I1_Reason = New List(Of String)()
            _IsChangeOn_J1_Reason = New List(Of String)()
            _IsChangeOn_K1_Reason = New List(Of String)()
            _IsChangeOn_I2_Reason = New List(Of String)()
            _IsChangeOn_J2_Reason = New List(Of String)()
            _IsChangeOn_K2_Reason = New List(Of String)()
            _IsChangeOn_UpTolItem_1_Reason = New List(Of String)()
            _IsChangeOn_UpTolItem_2_Reason = New List(Of String)()
            _IsChangeOn_UpTolItem_3_Reason = New List(Of String)()
            _IsChangeOn_UpTolItem_4_Reason = New List(Of String)()
            _IsChangeOn_UpTolItem_5_Reason = New List(Of String)()
            _IsChangeOn_LoTolItem_1_Reason = New List(Of String)()
            _IsChangeOn_LoTolItem_2_Reason = New List(Of String)()
            _IsChangeOn_LoTolItem_3_Reason = New List(Of String)()
            _IsChangeOn_LoTolItem_4_Reason = New List(Of String)()
            _IsChangeOn_LoTolItem_5_Reason = New List(Of String)()
            _IsChangeOn_T1_Reason = New List(Of String)()
            _IsChangeOn_T2_Reason = New List(Of String)()
            _IsChangeOn_T3_Reason = New List(Of String)()
            _IsChangeOn_Thick_Reason = New List(Of String)()
            _IsChangeOn_VAR1_Reason = New List(Of String)()
            _IsChangeOn_VAR2_Reason = New List(Of String)()
            _IsChangeOn_Rad_Reason = New List(Of String)()
            _IsChangeOn_FidesLines_Reason = New List(Of String)()
            _TargetPoint = New Common.Math.WAI.Point()
            _ReportVectorSoll = New Vektor3()
            _UnflippedSurfaceVector = New Vektor3()
            _TransOffset_List = New List(Of PCDLRN.Command)()
            _ThicknessOffsetWritten = -99.0
            _RecallAlignmentID = "WKS"
            _RRSAlignmentFeature = New o321AlignmentFeature()
            _WritePOPointCase = ENUM_WRITEPOPOINTCASE.NotDefined
            _ImportDictionary = New Dictionary(Of String, String)()
            _ImportType = ENUM_IMPORT_FROM.UNDEFINED
            _EnumVWMP = ENUM_VWMP.UNKNOWN
            _EnumSchritt = ENUM_SCHRITT.UNKNOWN
            i_ActArm = -1
            Try
                ' If CSVFeatures is Nothing, Parent is set to Nothing first and the next line
                ' throws, which leaves CSVSettings unset. The failure surfaces only as the message
                ' box.
                Parent = CSVFeatures
                CSVSettings = CSVFeatures.CSVSettings
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "Sub New()", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try
        End Sub

    End Class
End Namespace
