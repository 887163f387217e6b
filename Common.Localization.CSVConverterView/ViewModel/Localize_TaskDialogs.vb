' Groups one localized text object per task dialog, all built for the same language. Creating it
' runs each dialog constructor, so the texts of all three dialogs are read at once and then
' exposed read-only.
Namespace ViewModel
    Public Class Localize_TaskDialogs

        Public ReadOnly Property CreateInspectionFilesComment As Localize_TaskDialog_CreateInspectionFilesComment
        Public ReadOnly Property UpdateInspectionFilesComment As Localize_TaskDialog_UpdateInspectionFilesComment
        Public ReadOnly Property ExportXYZ As Localize_TaskDialog_ExportXYZ

        ''' <summary>
        ''' A new language requires a new instance, because the properties are read-only and are
        ''' only set here.
        ''' </summary>
        Public Sub New(ByVal _SelectedLanguage As String)
            CreateInspectionFilesComment = New Localize_TaskDialog_CreateInspectionFilesComment(_SelectedLanguage)
            UpdateInspectionFilesComment = New Localize_TaskDialog_UpdateInspectionFilesComment(_SelectedLanguage)
            ExportXYZ = New Localize_TaskDialog_ExportXYZ(_SelectedLanguage)
        End Sub

    End Class
End Namespace
