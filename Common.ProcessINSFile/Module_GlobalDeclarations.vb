' Holds one fixed identifier string that the whole assembly can read.
Option Explicit On
Option Infer Off
Option Strict On

Module Module_GlobalDeclarations
    Public m_sCreationGUID As String = "e4c57f1d-2b9f-4660-a077-d02d34ad9026"
End Module
