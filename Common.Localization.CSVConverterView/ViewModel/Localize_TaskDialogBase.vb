' Holds the text of one task dialog as plain string properties: the instruction, content, expanded
' info, up to three command buttons, the show and hide details labels, the verification text and
' the footer. Derived dialog classes fill these properties from localized resources.
Imports System.ComponentModel

Namespace ViewModel
    ''' <summary>
    ''' Localize_TaskDialogBase
    ''' </summary>
    Public Class Localize_TaskDialogBase

        Private ReadOnly SelectedLanguage As String
        Private ReadOnly w As System.Resources.ResXResourceWriter

        Public Property MainInstruction As String
        Public Property Content As String
        Public Property ExpandedInfo As String
        Public Property CommandButtonFirst As String
        Public Property CommandButtonSecone As String
        Public Property CommandButtonThird As String
        Public Property ShowDetails As String
        Public Property HideDetails As String
        Public Property VerificationText As String
        Public Property FooterText As String

        ''' <summary>
        ''' Sets nothing, so every property stays Nothing until a derived constructor assigns it.
        ''' </summary>
        Public Sub New()

        End Sub

    End Class
End Namespace
