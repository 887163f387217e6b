' Provides the localized texts for the task dialog that asks whether to update the inspection-plan
' files embedded in a measurement routine. The resource keys are built once as shared fields, so
' the writing side and the reading side share identical strings. CreateInstance adds one
' language's texts to a supplied ResXResourceWriter. The constructor later reads each text back
' for a chosen language through m_Res.Read_ResX and assigns it to the dialog's properties.
Namespace ViewModel

    Public Class Localize_TaskDialog_UpdateInspectionFilesComment
        Inherits Localize_TaskDialogBase

        Private w As System.Resources.ResXResourceWriter

        ''' <summary>
        ''' resource-Keys for CSVConverter_View.TaskDialog_UpdateInspectionFilesComment
        ''' </summary>
        Private Shared ReadOnly TaskDialog_UpdateInspectionFilesComment As String = "TaskDialog_UpdateInspectionFilesComment"
        ''' <summary>
        ''' Shared initializers run in textual order, so the prefix field above is set before it is
        ''' used here. The result is the key
        ''' "TaskDialog_UpdateInspectionFilesComment.MainInstruction"; the fields below follow the
        ''' same pattern with their own suffix.
        ''' </summary>
        Private Shared ReadOnly ResMainInstruction = String.Format("{0}.{1}", TaskDialog_UpdateInspectionFilesComment, "MainInstruction")
        Private Shared ReadOnly ResContent = String.Format("{0}.{1}", TaskDialog_UpdateInspectionFilesComment, "Content")
        Private Shared ReadOnly ResExpandedInfo = String.Format("{0}.{1}", TaskDialog_UpdateInspectionFilesComment, "ExpandedInfo")
        Private Shared ReadOnly ResCommandButtonFirst = String.Format("{0}.{1}", TaskDialog_UpdateInspectionFilesComment, "CommandButtonFirst")
        Private Shared ReadOnly ResShowDetails = String.Format("{0}.{1}", TaskDialog_UpdateInspectionFilesComment, "ShowDetails")
        Private Shared ReadOnly ResHideDetails = String.Format("{0}.{1}", TaskDialog_UpdateInspectionFilesComment, "HideDetails")
        Private Shared ReadOnly ResVerificationText = String.Format("{0}.{1}", TaskDialog_UpdateInspectionFilesComment, "VerificationText")
        Private Shared ReadOnly ResFooterText = String.Format("{0}.{1}", TaskDialog_UpdateInspectionFilesComment, "FooterText")

        ''' <summary>
        ''' reading all resources from datei
        ''' </summary>
        Sub New(ByVal _SelectedLanguage As String)
            ' Makes eight separate lookups, one per dialog text. A key missing from the chosen
            ' language's file leaves the property with whatever Read_ResX returns for an absent
            ' key.
            Me.MainInstruction = m_Res.Read_ResX(_SelectedLanguage, ResMainInstruction)
            Me.Content = m_Res.Read_ResX(_SelectedLanguage, ResContent)
            Me.ExpandedInfo = m_Res.Read_ResX(_SelectedLanguage, ResExpandedInfo)
            Me.CommandButtonFirst = m_Res.Read_ResX(_SelectedLanguage, ResCommandButtonFirst)
            Me.ShowDetails = m_Res.Read_ResX(_SelectedLanguage, ResShowDetails)
            Me.HideDetails = m_Res.Read_ResX(_SelectedLanguage, ResHideDetails)
            Me.VerificationText = m_Res.Read_ResX(_SelectedLanguage, ResVerificationText)
            Me.FooterText = m_Res.Read_ResX(_SelectedLanguage, ResFooterText)
        End Sub

        ''' <summary>
        ''' creating a new instance with all languages
        ''' </summary>
        Public Shared Function CreateInstance(ByVal w As Resources.ResXResourceWriter, ByVal SelectedLanguage As String) As Boolean
            Dim Result As Boolean = False
            Select Case SelectedLanguage
                Case "de"
                    ' The order of AddResource calls differs between branches (VerificationText
                    ' comes before ShowDetails here), which is harmless because entries are found
                    ' by key, not by position.
                    w.AddResource(ResMainInstruction, "Eingebettete Prüfplan-Dateien aktualisieren")
                    w.AddResource(ResContent, "Möchten Sie die eingebetteten Prüfplan-Dateien im Messprogramm aktualisieren?")
                    w.AddResource(ResExpandedInfo, "Die ausgewählten und die eingebetteten Prüfplan-Dateien sind unterschiedlich. Der Kommentar mit den eingebetteten Prüfplan-Dateien kann auf Wunsch aktualisiert werden.")
                    w.AddResource(ResCommandButtonFirst, "Prüfplan-Dateien akualisieren")
                    w.AddResource(ResVerificationText, "Nicht mehr anzeigen")
                    w.AddResource(ResShowDetails, "Zeige Details")
                    w.AddResource(ResHideDetails, "Verberge Details")
                    w.AddResource(ResFooterText, "Weitere Informationen")
                Case "gb"
                    w.AddResource(ResMainInstruction, "Update the emdedded inspection files")
                    w.AddResource(ResContent, "Do you want update the embedded inspection files in the measurement routine?")
                    w.AddResource(ResExpandedInfo, "The selected and the embedded inspection files are different. The comment with the embedded inspection files can be updated if desired.")
                    w.AddResource(ResCommandButtonFirst, "Update inspection files")
                    w.AddResource(ResVerificationText, "Do not show me again")
                    w.AddResource(ResShowDetails, "Show details")
                    w.AddResource(ResHideDetails, "Hide details")
                    w.AddResource(ResFooterText, "Further information")
                Case "cz"
                    w.AddResource(ResMainInstruction, "Aktualizace vložených kontrolních souborů")
                    w.AddResource(ResContent, "Chcete aktualizovat vložené kontrolní soubory v měřicím programu?")
                    w.AddResource(ResExpandedInfo, "Vybrané a vložené kontrolní soubory se liší. Komentář s vloženými kontrolními soubory lze v případě potřeby aktualizovat.")
                    w.AddResource(ResCommandButtonFirst, "Aktualizovat kontrolní soubory")
                    w.AddResource(ResVerificationText, "Již nezobrazovat")
                    w.AddResource(ResShowDetails, "Zobrazit detaily")
                    w.AddResource(ResHideDetails, "Skrýt detaily")
                    w.AddResource(ResFooterText, "Další informace")
            End Select
            ' Reached for every language that does not throw, so the returned value is True
            ' whenever the function returns normally.
            Result = True
            Return Result
        End Function
    End Class

End Namespace
