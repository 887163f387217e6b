' Holds one module-wide, initially empty string-to-string dictionary that every caller shares.
Namespace WriteFeaturesToPP
Public Module Module_PublicProperties
    Public Property _ListAliasesForTempIDs As New Dictionary(Of String, String)
End Module
End Namespace
