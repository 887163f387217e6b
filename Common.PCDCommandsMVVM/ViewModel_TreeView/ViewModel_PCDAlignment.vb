Imports PCDLRN

Namespace ViewModel_TreeView
''' <summary>
''' Tree node for an alignment command (shown by UserControl_PCDAlignment). ID, type and icon come from
''' ViewModel_PCDCommand_Base.
''' </summary>
Public Class ViewModel_PCDAlignment
    Inherits ViewModel_PCDCommand_Base

    Sub New(PCDCmd As PCDLRN.Command, ByVal parent As ViewModel_TreeView_Base)
        MyBase.New(PCDCmd, parent)
    End Sub

End Class
End Namespace
