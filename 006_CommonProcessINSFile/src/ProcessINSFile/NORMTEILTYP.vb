Namespace ProcessINSFile
''' <summary>
''' UNBEKANNT (5) is not last: TBOLT, HUTMUTTER and MST_PARAMETER follow as 6 to 8.
''' </summary>
Public Enum NORMTEILTYP
    KUGEL
    KEGEL
    ZYLINDER
    GEWINDE
    GEWINDESTIFT
    UNBEKANNT
    TBOLT
    HUTMUTTER
    MST_PARAMETER
    PLANE
    NEBENRPS
    ACTILENO
    BND
    SPA
    UNDEFINIERT
End Enum
End Namespace
