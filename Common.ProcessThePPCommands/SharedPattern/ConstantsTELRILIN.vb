' Holds alignment names as string constants, fixed at compile time for callers to share.
Namespace SharedPattern
Public Class ConstantsTELRILIN
    Public Const CONST_WKS_ALIGNMENT_TELRILIN As String = "WKS_ALIGNMENT_TELRILIN"
    Public Const CONST_WKS_ALIGNMENT_S As String = "WKS_ALIGNMENT_S"
    Public Const CONST_WKS_ALIGNMENT_E As String = "WKS_ALIGNMENT_E"

End Class
End Namespace
