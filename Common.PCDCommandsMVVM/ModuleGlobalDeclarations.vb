' Module-wide Friend fields holding the PCDLRN application and part program, shared by all code in
' this assembly.
Imports Common.PCDCommandsMVVM.ViewModel_TreeView

Module ModuleGlobalDeclarations
    Friend m_PCD As PCDLRN.Application
    Friend m_PP As PCDLRN.PartProgram

End Module
