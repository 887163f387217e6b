' Declares the enumerations shared by the import and processing code: feature types, status codes,
' arm assignments, measuring-point kinds, steps and update cases. The first three sit outside
' ProcessINSFile and the rest inside it. Option Strict On blocks implicit conversion between
' Integer and these enums, so callers must cast. Many enums give one value several names. Such
' aliases compare equal, and converting that value to text yields only one of its names.
Option Explicit On
Option Infer Off
Option Strict On

''' <summary>
''' NONE is 0, so a field of this type that was never assigned reads as NONE.
''' </summary>
Public Enum ENUM_AVAILABLE_ESFTYPE
    NONE
    POINT
    CONTOURPOINT
    HOLE
    STANDARDPART
End Enum

''' <summary>
''' POSITION is 0 and is therefore the default, not UNBEKANNT, which is 3.
''' </summary>
Public Enum ENUM_MERKMALTYP
    POSITION
    DISTANZ
    SYMMETRIE
    UNBEKANNT
End Enum

''' <summary>
''' Members count up from 0 in order, so POINT is 0 and the default, and COMMENT is 27. Inserting a
''' member in the middle renumbers every member after it.
''' </summary>
Public Enum ENUM_TYPE
    POINT
    EDGEPOINT
    LINE
    PLANE
    CIRCLE
    CYLINDER
    SPHERE
    SQSLOT
    RDSLOT
    CONE
    ELLIPSE
    CORNERPOINT
    ANGLEPOINT
    NTSLOT
    POLYGON
    FLUSHGAP
    GENERIC_FEATURE
    CFEAT
    CFEAT_MID
    CFEAT_PROJ
    DIMENSION_LOCATION
    DIMENSION_DISTANCE
    DIMENSION_ANGLE
    VW_CONTOURPOINT
    VW_DH
    VW_CA
    VW_GA
    COMMENT
End Enum

Namespace ProcessINSFile

''' <summary>
''' STATUS_OK is 0, so an unassigned status reads as OK.
''' </summary>
Public Enum ENUM_STATUS
    STATUS_OK
    STATUS_ERROR
    STATUS_WARNING
    STATUS_MESSAGE
End Enum

Public Enum ENUM_STATUS_TYPE
    STATUS_STANDARTPART_MISSES_PARAMETER
    STATUS_STANDARTPART_MISSING
    STATUS_STANDARTPART_DEFINED_BY_MST_PARAMETER
    STATUS_REFERENCEFEATURE_MISSING
    STATUS_MANDATORYROLENANE_MISSING
    STATUS_TYPENOTYETSUPPORTED
    STATUS_JUSTWRITEABLEASVWMP
    STATUS_MST_MISSINGPARAMETER
    STATUS_MARKEDFORMIRROR_BUTISINCSVLISTALREADY
    STATUS_FEATURE_EXISTS_MORE_THAN_ONCE
    STATUS_UNSUPPORTED_DIMENSIONAXIS
    STATUS_UNSUPPORTED_IPEFEATURETYPE
    STATUS_FEATURE_WILL_NOT_BE_REWRITTEN
    STATUS_SELECTED_CSVFILE_DOESNOTMATCHSPECS
    STATUS_LEFTSIDECSVFEATURE_USEDINSIDE_RIGHTSIDEOPERATION
    STATUS_RIGHTSIDECSVFEATURE_USEDINSIDE_LEFTSIDEOPERATION
End Enum

''' <summary>
''' Values start at 1, so the default 0 matches no member, and a field that was never set holds a
''' value with no name.
''' </summary>
Public Enum ENUM_WORKPLANE
    ZPLUS = 1
    XPLUS = 2
    YPLUS = 3
    ZMINUS = 4
    XMINUS = 5
    YMINUS = 6
End Enum

''' <summary>
''' The four base values are ARM1 0, ARM2 1, BOTHARMS 2 and NOTDEFINED 3. Each later name with an
''' initializer reuses one of them; for example, Left, L and A_Arm are all 0.
''' </summary>
Public Enum ENUM_ARMASSIGNMENT
    ARM1
    ARM2
    BOTHARMS
    NOTDEFINED
    MainArm = ARM1
    AA_MASTER = ARM1
    asMaster = ARM1
    ENUM_MASTER = ARM1
    AdditionalArm = ARM2
    AA_SLAVE = ARM2
    asSlave = ARM2
    ENUM_SLAVE = ARM2
    asBoth = BOTHARMS
    BEIDE = BOTHARMS
    ENUM_BOTH = BOTHARMS
    asUnknown = NOTDEFINED
    NONE = NOTDEFINED
    NICHTEINGEFÜGT = NOTDEFINED
    Left = ARM1
    LeftArm = ARM1
    L = ARM1
    ARM_L = ARM1
    ENUM_ARMASSIGNMENT_LEFT = ARM1
    Rechts = ARM2
    RightArm = ARM2
    R = ARM2
    ARM_R = ARM2
    ENUM_ARMASSIGNMENT_RIGHT = ARM2
    ''' <summary>
    ''' A member without an initializer takes the previous value plus one. ENUM_ARMASSIGNMENT_RIGHT
    ''' is 1, so GERAET is 2 and equals BOTHARMS, KUPPEL is 3 and equals NOTDEFINED, ENUM_ARM_ACTIVE
    ''' is 4 and ENUM_ARM_MOBIL is 5.
    ''' </summary>
    GERAET
    KUPPEL
    ENUM_ARM_ACTIVE
    ENUM_ARM_MOBIL
    A_Arm = ARM1
    B_Arm = ARM2
    C_Arm = BOTHARMS
    ''' <summary>
    ''' Counting on from C_Arm at 2, AutomaticSwitch is 3, AiP_AT is 4 and armNeutral is 5. They
    ''' equal NOTDEFINED, ENUM_ARM_ACTIVE and ENUM_ARM_MOBIL, and comparisons cannot tell them
    ''' apart.
    ''' </summary>
    AutomaticSwitch
    AiP_AT
    armNeutral
End Enum

''' <summary>
''' UNKNOWN is 0 and the default. The other names take consecutive values in the order listed, so
''' reordering or inserting changes the numbers of every member after that point.
''' </summary>
Public Enum ENUM_VWMP
    UNKNOWN

    'MPs
    CA
    CB
    CD
    CK
    DG
    DH
    DK
    EG
    EH
    EK
    GA
    GB
    GK
    HA
    HB
    HK
    IG
    IH
    II
    IK
    LA
    LB
    LC
    LD
    LE
    LF
    LG
    HM
    ''' <summary>
    ''' The colour variants are separate consecutive members, not flags to be combined with GA, GB
    ''' or GK.
    ''' </summary>
    GA_Red
    GA_Green
    GA_Blue
    GB_Red
    GB_Green
    GB_Blue
    GK_Red
    GK_Green
    GK_Blue
    A
    Alignment_BuenzwischenDreiEbenen_Antastung
    Alignment_BuenzwischenDreiEbenen_Antastung_Ausr
    Alignment_BuenzwischenDreiEbenen_Spiralgestastet
    Alignment_BuenzwischenDreiEbenen_Spiralgestastet2
    Alignment_IntersectionPoint_LaserScanner
    Alignment_LinearSpiralgestastet
    Alignment_PlaneAndTransRotationsachse_Spiralgestastet
    Alignment_RadialTasten
    Alignment_TranslatorischeAchse
    Alignment_TranslatorischeAchse_Antastung_Ausr
    Alignment_TranslatorischeAchse_BestFunkt
    Alignment_TranslatorischeAchse_BestFunkt_ZUKO
    Alignment_TranslatorischeAchse_Empty
    AlignmentBuenzwischenDreiEbenen_AntastungFuehrung
    AXISMIDPL
    AXISMIDPLA
    BOHRUNG
    DOPPELTEHALBRUND
    DOPPELTEHALBRUNDPASSE
    Einzel_Ebene_Antastung
    Einzel_Ebene_Potentialgefuehrt
    Einzel_Ebene_Spiralgestastet
    Einzel_Kreis_Winklig_Antastung_Ausr
    ENGEZUSAMMENBAU
    ENGEZUSAMMENBAUPASSE
    GEKRÜMMTEFLÄCHE
    HALBRONDUNDNAHT
    IOK
    KRAGENLANGLOCH
    KRAGENLOCH
    KRAGENLOCH_100_ZIFFERN
    KRAGENLOCH_FAST_SIZE
    KREISAUSSCHNITT
    KREISLOCH
    KREISLOCH_FAST_SIZE
    KREISLOCH_FLAECHENSCHNITTPUNKT
    KZ
    LAGERAUSSENRING
    LAGERINNENRING
    LANGLOCH
    LANGLOCH_FLAECHENSCHNITTPUNKT
    LANGLOCH_SLOTHOLE
    LR
    MarkUpMeasurementVector
    Meßpunkttyp_1
    Meßpunkttyp_11
    Meßpunkttyp_12
    Meßpunkttyp_2
    Meßpunkttyp_4
    Meßpunkttyp_5
    Meßpunkttyp_6
    Meßpunkttyp_8
    NECK_OCTAGON
    NECK_OCTAGON_FAST_SIZE
    NECK_OCTAGON_FLAECHENSCHNITTPUNKT
    NIETL
    Ovallochgueltig
    PLANETODOPPELTEHALBRUND
    PLANETOGTP
    PLANETOPLANE
    PLANETOPLANEOBERKANTE
    Radlochsonderform
    RECHTECKLOCH
    RECHTECKLOCH_FAST_SIZE
    SLOTBEZELLABMT
    SLOTENDGRINDABMT
    SX_VWMP_PERIMETER_HOLE
    SX_VWMP_PERIMETER_HOLE_VDA
    TELRILIN_AA
    TELRILIN_AB
    TELRILIN_AC
    TELRILIN_AC_TMW
    TELRILIN_AD
    TELRILIN_AE
    TELRILIN_AF
    TELRILIN_AG
    TELRILIN_AH
    TELRILIN_AI
    TELRILIN_BA
    TELRILIN_BB
    TELRILIN_BC
    TELRILIN_BD
    TELRILIN_BE
    TELRILIN_BF
    TELRILIN_GA
    TELRILIN_GB
    TELRILIN_PC_FLAECHE_3
    TELRILIN_PC_FLAECHE_3_SAFE
    TELRILIN_PC_FLAECHE_4
    VORMONTAGEBOHRUNG
    VW_GA
    VW_LG
    VWFSlotBezel
    VWKRAGENRUNDLOCH
    VWLANGLOCH
    VWLANGLOCH_KURZ
    VWLANGLOCH_LANG
    VWM1_14
    VWM1_33
    VWM2_1
    VWM2_2
    VWMP_08
    VWMP_09
    VWMP_10
    VWMP_Circle_3D_BESTFIT
    VWMP_CircleBestfit_2D
    VWMP_Ebene_Parallelebene
    VWMP_LCHMSSNG_DREH_SCHRG
    VWMP_PNCT_MSRMNT
    VWMP_Profillinie
    VWMP_RabattebeneZuLochkante
    VWMP_STND_MSSNG
    VWRECHTECKLOCH
    VWRUNDLOCH
    DG_x
    OPTIMIZED_VECTOR
    VW_Fensterkante_Nut_VL
    VW_Fensterkante_loch_oval_VL
    VW_HIT
    VW_HandMessuhr_zylinder3Punkt
    VW_LSR_KST
    VW_Messuhr
    VW_Messuhr_HA
    VW_Messuhr_LB
End Enum

''' <summary>
''' 'K2005		Reference Feature
'                       NONE
'                       1:		Not used
'                       IC:		Reference Feature as Orientation point
'                       SC:		Reference Feature as Scale point
''' </summary>
''' <remarks>_DMISTeilebeschreibung.K2005. = '["IC","SC"]'	char followed by numbers
''' </remarks>
Public Enum ENUM_K2005
    ''' <summary>
    ''' NONE is 0 and NOTUSED_1 is 1, which makes IC 2, SC 3 and CC 4.
    ''' </summary>
    NONE
    NOTUSED_1 'NOT USED
    IC  'Orientation point
    SC  'Scale point
    CC  'Center of circle
    ''' <summary>
    ''' The square brackets let the keyword Nothing serve as a member name; it aliases NONE, value
    ''' 0.
    ''' </summary>
    [Nothing] = NONE
End Enum

''' <summary>
''' K2434		Center of BF Element
'                       NONE
'                       BC:	Clamped feature will be described as BC
''' </summary>
''' <remarks>_DMISTeilebeschreibung.K2434. = '"BC"	char followed by numbers
''' </remarks>
Public Enum ENUM_K2434
    NONE
    BC  'Clamped feature will be described as BC
    ''' <summary>
    ''' [Nothing] is again an alias of NONE, so both are 0.
    ''' </summary>
    [Nothing] = NONE
End Enum

''' <summary>
''' K2006		Contour Tracing with CTQ CTQx;CTQy;CTQz (only in BFs, perpendicularly up to plane)
'                       NONE
'                       CTQ
''' </summary>
''' <remarks>_DMISTeilebeschreibung.K2006. = '"CTQ"	char followed by numbers
''' </remarks>
Public Enum ENUM_K2006
    NONE
    CTQ
    [Nothing] = NONE
End Enum

''' <summary>
''' UNDEFINED is 0, so an import source that was never set reads as UNDEFINED.
''' </summary>
Public Enum ENUM_IMPORT_FROM
    UNDEFINED
    BMWIPP
    IPPDMS
    NORRALOR_CSV
    TXT_EXCEL_FILE
End Enum


''' <summary>
''' LEFT_FEATURES_FOUND is 0, so a variable left unassigned reads as LEFT_FEATURES_FOUND and not as
''' NO_ERRORS_FOUND.
''' </summary>
Public Enum ENUM_IMPORT_ERRORS
    LEFT_FEATURES_FOUND
    NO_ERRORS_FOUND
End Enum

''' <summary>
''' UNKNOWN takes 0, so each SCHRITT_nn equals its own number; for example, SCHRITT_29 is 29 and
''' SCHRITT_68 is 68.
''' </summary>
Public Enum ENUM_SCHRITT
    UNKNOWN
    SCHRITT_01
    SCHRITT_02
    SCHRITT_03
    SCHRITT_04
    SCHRITT_05
    SCHRITT_06
    SCHRITT_07
    SCHRITT_08
    SCHRITT_09
    SCHRITT_10
    SCHRITT_11
    SCHRITT_12
    SCHRITT_13
    SCHRITT_14
    SCHRITT_15
    SCHRITT_16
    SCHRITT_17
    SCHRITT_18
    SCHRITT_19
    SCHRITT_20
    SCHRITT_21
    SCHRITT_22
    SCHRITT_23
    SCHRITT_24
    SCHRITT_25
    SCHRITT_26
    SCHRITT_27
    SCHRITT_28
    SCHRITT_29
    SCHRITT_30
    SCHRITT_31
    SCHRITT_32
    SCHRITT_33
    SCHRITT_34
    SCHRITT_35
    SCHRITT_36
    SCHRITT_37
    SCHRITT_38
    SCHRITT_39
    SCHRITT_40
    SCHRITT_41
    SCHRITT_42
    SCHRITT_43
    SCHRITT_44
    SCHRITT_45
    SCHRITT_46
    SCHRITT_47
    SCHRITT_48
    SCHRITT_49
    SCHRITT_50
    SCHRITT_51
    SCHRITT_52
    SCHRITT_53
    SCHRITT_54
    SCHRITT_55
    SCHRITT_56
    SCHRITT_57
    SCHRITT_58
    SCHRITT_59
    SCHRITT_60
    SCHRITT_61
    SCHRITT_62
    SCHRITT_63
    SCHRITT_64
    SCHRITT_65
    SCHRITT_66
    SCHRITT_67
    SCHRITT_68
    ''' <summary>
    ''' Every member from here on has an initializer naming an earlier SCHRITT_nn, so the enum still
    ''' spans only 0 to 68. For example, Schritt6, Schritt_6 and SCHRITT_06 are all 6.
    ''' </summary>
    eSchritt16 = SCHRITT_16
    eSchritt17 = SCHRITT_17
    eSchritt18 = SCHRITT_18
    eSchritt19 = SCHRITT_19
    eSchritt20 = SCHRITT_20
    eSchritt21 = SCHRITT_21
    eSchritt22 = SCHRITT_22
    eSchritt23 = SCHRITT_23
    eSchritt24 = SCHRITT_24
    eSchritt25 = SCHRITT_25
    eSchritt26 = SCHRITT_26
    eSchritt27 = SCHRITT_27
    eSchritt28 = SCHRITT_28
    eSchritt29 = SCHRITT_29
    eSchritt30 = SCHRITT_30
    eSchritt31 = SCHRITT_31
    eSchritt32 = SCHRITT_32
    eSchritt33 = SCHRITT_33
    Schritt10 = SCHRITT_10
    Schritt11 = SCHRITT_11
    Schritt12 = SCHRITT_12
    Schritt13 = SCHRITT_13
    Schritt14 = SCHRITT_14
    Schritt15 = SCHRITT_15
    Schritt16 = SCHRITT_16
    Schritt17 = SCHRITT_17
    Schritt18 = SCHRITT_18
    Schritt19 = SCHRITT_19
    Schritt20 = SCHRITT_20
    Schritt21 = SCHRITT_21
    Schritt22 = SCHRITT_22
    Schritt23 = SCHRITT_23
    Schritt24 = SCHRITT_24
    Schritt25 = SCHRITT_25
    Schritt26 = SCHRITT_26
    Schritt27 = SCHRITT_27
    SCHRITT28 = SCHRITT_28
    SCHRITT29 = SCHRITT_29
    SCHRITT3 = SCHRITT_03
    Schritt30 = SCHRITT_30
    Schritt31 = SCHRITT_31
    Schritt32 = SCHRITT_32
    Schritt33 = SCHRITT_33
    Schritt34 = SCHRITT_34
    SCHRITT35 = SCHRITT_35
    SCHRITT36 = SCHRITT_36
    SCHRITT37 = SCHRITT_37
    SCHRITT38 = SCHRITT_38
    SCHRITT39 = SCHRITT_39
    SCHRITT40 = SCHRITT_40
    SCHRITT41 = SCHRITT_41
    SCHRITT42 = SCHRITT_42
    SCHRITT43 = SCHRITT_43
    SCHRITT44 = SCHRITT_44
    SCHRITT_3 = SCHRITT_03
    Schritt6 = SCHRITT_06
    Schritt7 = SCHRITT_07
    Schritt8 = SCHRITT_08
    Schritt9 = SCHRITT_09
    ''' <summary>
    ''' Descriptive names also alias step numbers: this one is 29 and the next is 2.
    ''' </summary>
    STP_29_Messung_Drehschrauben_Langloch = SCHRITT_29
    VERSCHIEBEN_IN_DEN_SOLL_MITTELPUNKT_DES_FEATURES = SCHRITT_02
    Schritt4 = SCHRITT_04
    Schritt5 = SCHRITT_05
    Schritt45 = SCHRITT_45
    Schritt46 = SCHRITT_46
    Schritt47 = SCHRITT_47
    Schritt48 = SCHRITT_48
    Schritt49 = SCHRITT_49
    Schritt50 = SCHRITT_50
    Schritt_6 = SCHRITT_06
    Schritt_7 = SCHRITT_07
    Schritt_8 = SCHRITT_08
    Schritt_9 = SCHRITT_09
End Enum

''' <summary>
''' The ordered members run from 0 (IsNotSupported, the default) to 26. IsNoUpdateCase is set to
''' -999, which places it outside that range.
''' </summary>
Public Enum ENUM_UPDATE_CASE
    IsNotSupported
    IsAutoFeatureByUser
    IsToolkit
    IsCmdIsDCCFeature_CONTACT_VECTOR_POINT_FEATURE
    IsLC
    IsLDUndAlleAnderenStandardparts
    IsCAGeflipped
    IsDGGeflipped
    IsEGGeflipped
    IsDIundII
    IsCA
    IsVC
    IsVP
    IsDG
    IsEG
    IsBD
    IsDH
    IsEH
    IsDMISElementUnd_MEASURED_POINT_CONST_PIERCE_POINT_CONST_BF_SLOT
    Is_VA_VB_VC
    IsOldBH
    IsLaserFeature
    IsDMISElementOfTypeContourPoint
    IsLanromexConstructedFeature
    IsConstructedFeature
    IsLaserFeatureByUser
    IsIXVIVANProfileDimension
    IsNoUpdateCase = -999
End Enum

End Namespace
