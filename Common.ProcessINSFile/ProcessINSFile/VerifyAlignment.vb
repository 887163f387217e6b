Imports System
Imports IppDMSServiceLibrary
Imports System.Windows

Imports PCDLRN

Imports Common.CommonEnumerations
Imports Common.BasisKlassen
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.Math

Namespace ProcessINSFile
Public Class VerifyAlignment
    ''' <summary>
    ''' Used as the first part of the message box caption, so errors name this class.
    ''' </summary>
    Private Const ConstClassName As String = "VerifyAlignment"

    ''' <summary>
    ''' True if reference ID 1 is exactly "WKS" or reference ID 2 contains "WKS". Both checks are
    ''' case-sensitive. Returns False on any error.
    ''' </summary>
    Public Shared Function IsNominalShiftAlignment(cmdStartAlgn As Command) As Boolean
        Dim r As Boolean = False
        Try
            Dim sAlignType1 As String = cmdStartAlgn.GetText(ENUM_FIELD_TYPES.REF_ID, 1)
            Dim sAlignType2 As String = cmdStartAlgn.GetText(ENUM_FIELD_TYPES.REF_ID, 2)
            ' When ID 1 is exactly "WKS", ID 2 is never tested.
            If String.Equals(sAlignType1, "WKS") = True Then
                r = True
            ElseIf sAlignType2.Contains("WKS") = True Then
                r = True
            End If
        Catch ex As Exception
            ' Gives the caption "VerifyAlignment - IsNominalShiftAlignment()". The user sees this
            ' box before False is returned.
            Dim sM As String = String.Format("{0} - {1}", ConstClassName, "IsNominalShiftAlignment()")
            MessageBox.Show(ex.Message, sM, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return r
    End Function

End Class
End Namespace
