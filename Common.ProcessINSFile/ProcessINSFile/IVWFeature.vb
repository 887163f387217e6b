' Defines the contract for a feature that converts to and from ClsCSVFeature, with identity,
' symmetry, layer, measuring data, write case and an index.
Imports System.Runtime.InteropServices
Imports Common.Helper.ClsGeneralHelper

Namespace ProcessINSFile
Public Interface IVWFeature

    Property ID As String
    Property IsSymmetrical As Boolean
    Property Layer As String
    Property RMeas As oRMEAS
    Property WriteCase As ClsVWFeature.ENUM_WRITECASE

    ''' <summary>
    ''' _PlaneCnt is ByRef, so an implementation can change the caller's counter. It is -1 when
    ''' omitted.
    ''' </summary>
    Function Convert_ToCSVFeature(ByVal Parent As Object, Optional ByRef _PlaneCnt As Integer = -1) As ClsCSVFeature
    Function Create_FromCSVFeature(ByVal CSVFeature As ClsCSVFeature) As IVWFeature

    Property IndexInPP As Integer

End Interface
End Namespace
