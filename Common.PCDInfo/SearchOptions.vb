''' <summary>
''' Plain holder of file search options for alignments, probes and subroutines. The -1/0 notes match
''' VB, where CInt(True) is -1.
''' </summary>
Public Class SearchOptions
    Public Property DefaultPartProgram_Foldername As String
    Public Property RecallAlignment_SearchesInCurrentDirectory As Boolean '-1 = Yes  0 = No
    Public Property RecallAlignment_SearchesInUserDirectory As Boolean '-1 = Yes  0 = No
    Public Property RecallAlignment_SearchesInCurrentDirectoryFirst As Boolean '-1 = Yes  0 = No, Search /u if not found
    Public Property RecallAlign_UserSearchDirectory As String
    Public Property LoadProbe_SearchesInCurrentDirectory As Boolean '-1 = Yes  0 = No
    Public Property LoadProbe_SearchesInUserDirectory As Boolean '-1 = Yes  0 = No
    Public Property LoadProbe_SearchesInCurrentDirectoryFirst As Boolean '-1 = Yes  0 = No, Search /u first
    Public Property LoadProbe_UserSearchDirectory As String

    Public Property Subroutine_SearchesInCurrentDirectory As Boolean '-1 = Yes  0 = No
    Public Property Subroutine_SearchesInUserDirectory As Boolean '-1 = Yes  0 = No
    Public Property Subroutine_SearchesInCurrentDirectoryFirst As Boolean '-1 = Yes  0 = No, Search /u first
    Public Property Subroutine_UserSearchDirectory As String
End Class
