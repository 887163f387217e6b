' Lists alignment kinds. IS_ONE_ROTOFFSET is 0 and the default, while NONE comes last with value
' 9.
Namespace ProcessINSFile

    Public Enum ENUM_ALGN_TYPE
        IS_ONE_ROTOFFSET
        IS_ONE_TRANS
        IS_NOMINAL_SHIFT
        IS_ONE_TRANSOFFSET
        HAS_TRANS_ALIGNMENT
        HAS_ROTATE_ALIGNMENT
        IS_LEVEL_FEATURE_AND_ONE_ORIGIN
        IS_SLOT_ALIGNMENT
        IS_ONE_LEVEL_FEATURE
        NONE
    End Enum

End Namespace
