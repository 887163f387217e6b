Option Explicit On
Option Infer Off
Option Strict On

Public Enum ENUM_AVAILABLE_ESFTYPE
    NONE
    POINT
    CONTOURPOINT
    HOLE
    STANDARDPART
End Enum

Public Enum ENUM_MERKMALTYP
    POSITION
    DISTANZ
    SYMMETRIE
    UNBEKANNT
End Enum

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
''' The enums from here on live in Common.ProcessINSFile.ProcessINSFile, not in
''' Common.ProcessINSFile like those above.
''' </summary>
Public Enum ENUM_STATUS
    ''' <summary>
    ''' STATUS_OK is 0, so an uninitialised status reads as OK.
    ''' </summary>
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
''' Numbering starts at 1, so a default ENUM_WORKPLANE value of 0 matches no member. Keep these
''' explicit numbers stable wherever values are cast from integers.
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
''' ARM1 is 0, so an unset assignment reads as ARM1, not NOTDEFINED.
''' </summary>
Public Enum ENUM_ARMASSIGNMENT
    ARM1
    ARM2
    BOTHARMS
    NOTDEFINED
End Enum

Public Enum ENUM_VWMP
    ''' <summary>
    ''' UNKNOWN is 0 and therefore the default. The other members are in declaration order, not
    ''' alphabetical.
    ''' </summary>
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
    ''' The values are NONE = 0, NOTUSED_1 = 1, IC = 2, SC = 3 and CC = 4. Removing NOTUSED_1
    ''' would shift IC, SC and CC.
    ''' </summary>
    NONE
    NOTUSED_1 'NOT USED
    IC  'Orientation point
    SC  'Scale point
    CC  'Center of circle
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
End Enum

Public Enum ENUM_IMPORT_FROM
    UNDEFINED
    BMWIPP
    IPPDMS
    NORRALOR_CSV
End Enum


''' <summary>
''' LEFT_FEATURES_FOUND is 0, so an unset value means that, not NO_ERRORS_FOUND.
''' </summary>
Public Enum ENUM_IMPORT_ERRORS
    LEFT_FEATURES_FOUND
    NO_ERRORS_FOUND
End Enum

''' <summary>
''' UNKNOWN is 0, so each SCHRITT_nn has the underlying value nn, for example SCHRITT_07 = 7.
''' Insert nothing before them or this mapping breaks.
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
End Enum

''' <summary>
''' Members without explicit values are numbered from 0 in declaration order, so inserting one
''' shifts every later value.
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
    ''' <summary>
    ''' Pinned at -999 so it stays apart from the implicit values 0 to 26 above and does not
    ''' move when members are added.
    ''' </summary>
    IsNoUpdateCase = -999
End Enum

End Namespace
