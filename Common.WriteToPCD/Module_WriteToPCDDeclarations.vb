''' <summary>
''' PC-DMIS feature type numbers as PMPFeature.PCDFeaturetyp holds them; the number after the
''' name is the value (e.g. Kante_642 = 642).
''' </summary>
Public Enum PCDObjektTyp
    Kante_642 = 642
    Kreis_648 = 648
    Bohrung_650 = 650
    Zapfen_651 = 651
    Kugel_657 = 657
End Enum

''' <summary>
''' Toggle value of a constructed feature's evaluation (field dtoggstring07).
''' </summary>
Public Enum ENUM_EVALUATIONTYPE_CONST_FEATURE
    NominalWithoutTol = 0
    AvgValueTol = 1
End Enum

''' <summary>
''' Toggle value of a constructed feature's mode (field delement16).
''' </summary>
Public Enum ENUM_AUTO_MAN
    Manuel = 1
End Enum

''' <summary>
''' Toggle values of a constructed feature's level (delement39) and of its use of the raw
''' measured points (delement74).
''' </summary>
Public Enum ENUM_LEVEL_OR_TO_ROUND
    TemporaryLevel = 1
    UseRawMeasuredPoints = 2
End Enum

''' <summary>
''' Test switches of the writers; both stay off, so the extra vector points are written only when
''' a caller sets them.
''' </summary>
Public Module Module_WriteToPCDDeclarations
    ''' <summary>Writes all VW points of a hole as auto vector points (ClsSchreibeTELRILINBlau).</summary>
    Public bWriteANC As Boolean = False
    ''' <summary>Writes the VW points of a bolt as auto vector points before its alignment (ClsSharedSchreibeFeature).</summary>
    Public m_boolUseCyl As Boolean = False
End Module
