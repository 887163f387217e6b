Option Explicit On
Option Strict Off

''' <summary>
''' The company (customer or plant) whose files and rules the converter follows: oCSVSettings.Firma,
''' ConvertToBFC's "-Company" argument (parsed by name) and My.Settings.SelectedFirma.
''' The settings XML stores the member name.
''' </summary>
Public Enum ENUM_COMPANIES
    ''' <summary>No company chosen (zero value; ConvertToBFC resets to it).</summary>
    none = 0
    AKT
    AUDI
    BaseCompany
    BEARBEITUNG_SOLVANO
    BMWR1
    CAT
    CATIA
    CUPRA
    DAIMLER
    DALRODEX
    ENUM_BRADAZA
    ENUM_FIAT
    ENUM_FORDHE
    ENUM_NORMAL
    ENUM_NORRALOR
    ENUM_TORDAVIK_ZC
    Evlelix
    Faro_PCSM
    GALVATEC
    Generisch
    GM
    GMT_DCA_XL1
    GMT_DCA_XL3
    Haas
    Hexagon
    HondaR1
    ITOS_MEDUSA
    IXMETRA
    IXTENEX
    IXVIVAN
    ''' <summary>
    ''' An IXVIVAN IPP CSV is read by Firma IXVIVAN, written with the embedded file and header of
    ''' the IPP export by IXVIVAN_5AXIS and with its labels and tolerances by IXVIVAN_IPP: one company.
    ''' </summary>
    IXVIVAN_5AXIS = IXVIVAN
    IXVIVAN_IPP = IXVIVAN
    IXVIVAN_Muenchen
    IXVIVAN_Wolfsburg
    Jaguar
    JALBEREX
    JLR
    KIARHAPS
    LANRERIA
    LANROMEX
    Lanromex_70
    Lanromex_BC
    Leitz
    LORNEREN_KO
    Mercedes
    MIRABEX
    NOT_SET
    PRIRODEX
    PSA
    RALNOTRA
    SEAT
    SELDAVIK_VALVIVIA
    SELVERIO
    SKODA
    Standard
    SYLARA
    TELRILIN
    TELRILIN_Brand
    TELRILIN_Group
    TELTARA
    TESTCOMPANY
    Torronix
    Torronix_57
    Unknown
    VALVIVIA
    Valvivia_Chattanooga
    Valvivia_Gyoer
    VALVIVIA_IAM
    Valvivia_Neckarsulm
    Velrator_97
    Volkswagen
    VolvoCars
    VW
    VW03
    VW05
    VW_B
    VW_JALNORA
    VW_Kassel
    VW_VISION
    VW_Wolfsburg
    VW_Zwickau
    VWAWT
    VWR1
    VWR2
    VWR3
    WELRIFEN
    Wenzel
    Zeiss
    ''' <summary>
    ''' The GM CSV reader is chosen by Firma GM, its column mapping (Read_DataFromDictionary) by
    ''' TORLARIA, its E-rule set (InitializeERuleDimensions) by GM again, and the GM file carries
    ''' TorlaRia IDs: one company under two names.
    ''' </summary>
    TORLARIA = GM
    ''' <summary>
    ''' The IXVIVAN IPP CSV reader (ClsEinlesenBMWCSV) is chosen by Firma IXVIVAN and its
    ''' IPE.* column mapping by IXVIVAN_ROSSENDORF: one company under two names.
    ''' </summary>
    IXVIVAN_ROSSENDORF = IXVIVAN
    ''' <summary>
    ''' The generic CSV reader (Einlesen_VonStringList, Read_DataFromDictionary) is chosen by
    ''' Firma Generisch, its features are judged by IsFeatureSupported under Generic: one company
    ''' under two names.
    ''' </summary>
    Generic = Generisch
    ''' <summary>
    ''' The IXVIVAN readers and rules go by Firma IXVIVAN, the measured state of an operation
    ''' (CSV_OPR.IsMeasuredFeature) by ENUM_IXVIVAN: one company under two names.
    ''' </summary>
    ENUM_IXVIVAN = IXVIVAN
    ''' <summary>
    ''' The LANROMEX readers go by Firma LANROMEX, the report vector of its tasks A and W (008)
    ''' by ENUM_LANROMEX: one company under two names.
    ''' </summary>
    ENUM_LANROMEX = LANROMEX
    ''' <summary>
    ''' VW, SEAT and SKODA are set by Initialize_GlobalObjects and the readers, the VW group's
    ''' measuring strategies (008) go by eVW, eSEAT and eSKODA: each one company under two names.
    ''' </summary>
    eVW = VW
    eSEAT = SEAT
    eSKODA = SKODA
End Enum

''' <summary>
''' What a read, write or check is done for (passed through the readers and writers).
''' </summary>
Public Enum ENUM_OPERATION
    NONE = 0
    Read
    ViewFromNativeImportFile
    ViewFromChangedImportFile
    ViewFromIPDCodeFile
    ENUM_OP_IMPORT_CSV
    IMPORT_IPPDMS
    IMPORT_IPPDMS_MERGE
    IMPORT_IPPDMS_UPDATE
    SELECTIVEEXPORT
    VERIFY_ALL
    VERIFY_VERIFYONLY
    VERIFYANDUPDATESELECTED
    FitFeatureComponent
    INVALID_AxisCombinations
    MESSEN
    TEACH_MESS
    TEACH_BEWEGEN
    ABAS_TEACH_MESS
    CREATE_MP_SLET
    LATHEPROGMODE
    AK_NEWZENTER
    FBHE_AW
    FBHG_AKV
    FBHL_AKV
    FBHL_AW
End Enum

''' <summary>
''' Layout of an inspection file, found by ClsExamineInspectionFileFormat from its header lines.
''' </summary>
Public Enum ENUM_CSVFILE_TYPE
    ''' <summary>
    ''' Zero value: a keyword (SET/TOL/OPR/feature lines) file with no MAP or Vision header. It is
    ''' read line by line by Einlesen_CSVZeile, so it must be neither a rejected type (Unknown,
    ''' TELRILIN_File, Fanuc113_File) nor a 24-column DCA3/REVO type.
    ''' </summary>
    VDA_Felix = 0
    LANROMEX_MTA
    VISION_TEXT_FORDJUNIOR
    VISION_TEXT_FORDKATTIE
    VISION_TEXT_VWJUNIOR
    VISION_TEXT_VWKATTI
    REVO_Style_File
    DCA3_Umlaufend_File
    Unknown
    TELRILIN_File
    Fanuc113_File
End Enum

''' <summary>
''' Kind of avoidance (auto) move of a feature: AutoMoveType of ClsCSVFeature and of the
''' feature wrapper, and the position of a move written around a feature.
''' </summary>
Public Enum ENUM_AUTOMOVE
    ''' <summary>Zero value: a feature whose move type was never read gets no avoidance move.</summary>
    AutoMoveNotDefined = 0
    NO_AUTOMOVE
    RADIUS_ONLY
    SINGLE90_ONLY
    RADIUS_COMBI_SINGLE90
    MOVE_BY_ANGLE
    MOVE_BY_AXIS
    PART_2_CLEAR_PLANE
    NO_PREMOVE
    PREMOVE_ANY_OTHER
    PREMOVE_VECTOR
    PREMOVE_PLANEE_VECTOR
    StartHarmlosBis_AM_A
    StartHarmlosBis_AT_A
    ENDEHarmlos
    BeforeMeasuring
    AfterMeasuring
    Position_Before_New_Feature
    Position_After_New_Feature
    AUTOMOVE_TO_SAFETY
    SAFE_TO_AUTOMOVE
    ''' <summary>
    ''' 0: ClsVWFeature presets the toolkit value "AvoidanceMove" with this member and writes 0
    ''' for it explicitly, so both must agree.
    ''' </summary>
    SKIP_MODE = 0
End Enum

''' <summary>
''' Which alignment the first search run (Suchlauf 1) refers to (My.Settings.Suchlauf1).
''' </summary>
Public Enum ENUM_SL1
    SL1_Default = 0
    SL1_Variabel
    SL1_Verzichten
End Enum

''' <summary>
''' Axis about which an alignment rotation is written (passed as an index).
''' </summary>
Public Enum ENUM_ROTDIR
    K_x = 0
    K_y
    K_z
End Enum
