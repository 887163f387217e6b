' Defines the two modes, UPDATE as 0 and CREATE as 1, for WriteFeaturesToPP.
Namespace WriteFeaturesToPP
Public Enum ENUM_MODE
    UPDATE = 0
    CREATE = 1
End Enum
End Namespace
