' Defines the localized texts of the dialog that offers to embed the selected inspection files in
' the measurement program, and how they are read. CreateInstance writes German, English and Czech
' strings into a ResXResourceWriter under keys made from one prefix and a property name. The
' constructor passes the same keys and a language to m_Res.Read_ResX and stores each result in the
' matching base property. The keys must stay identical on both sides, or the dialog gets no text
' for that entry. CommandButtonSecone and CommandButtonThird are neither written nor read here, so
' they stay Nothing.
Imports System.Resources

Namespace ViewModel
    ''' <summary>
    ''' Localize_TaskDialog_CreateInspectionFilesComment
    ''' </summary>
    Public Class Localize_TaskDialog_CreateInspectionFilesComment
        Inherits Localize_TaskDialogBase

        Private w As ResXResourceWriter

        ''' <summary>
        ''' The prefix for every resource key of this dialog; renaming it changes all keys and must
        ''' match resources already written.
        ''' </summary>
        Private Shared ReadOnly TaskDialog_CreateInspectionFilesComment As String = "TaskDialog_CreateInspectionFilesComment"
        ''' <summary>
        ''' Each key joins the prefix and the property name, for example
        ''' "TaskDialog_CreateInspectionFilesComment.MainInstruction", because NameOf gives the bare
        ''' member name. The value is a String even though the field is declared As Object.
        ''' </summary>
        Private Shared ReadOnly ResMainInstruction As Object = $"{TaskDialog_CreateInspectionFilesComment}.{NameOf(MainInstruction)}"
        Private Shared ReadOnly ResContent As Object = $"{TaskDialog_CreateInspectionFilesComment}.{NameOf(Content)}"
        Private Shared ReadOnly ResExpandedInfo As Object = $"{TaskDialog_CreateInspectionFilesComment}.{NameOf(ExpandedInfo)}"
        Private Shared ReadOnly ResCommandButtonFirst As Object = $"{TaskDialog_CreateInspectionFilesComment}.{NameOf(CommandButtonFirst)}"
        Private Shared ReadOnly ResShowDetails As Object = $"{TaskDialog_CreateInspectionFilesComment}.{NameOf(ShowDetails)}"
        Private Shared ReadOnly ResHideDetails As Object = $"{TaskDialog_CreateInspectionFilesComment}.{NameOf(HideDetails)}"
        Private Shared ReadOnly ResVerificationText As Object = $"{TaskDialog_CreateInspectionFilesComment}.{NameOf(VerificationText)}"
        Private Shared ReadOnly ResFooterText As Object = $"{TaskDialog_CreateInspectionFilesComment}.{NameOf(FooterText)}"

        Public Sub New(ByVal _SelectedLanguage As String)
            ' Each text comes from the same language and the key built for its property, so a
            ' property whose key was never written for that language gets whatever Read_ResX
            ' returns for a missing entry.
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
        ''' Shared, so the resource generator can call it without an instance. The caller owns the
        ''' writer and must generate and close it after all dialogs have added their entries.
        ''' </summary>
        Public Shared Function CreateInstance(w As ResXResourceWriter, SelectedLanguage As String) As Boolean
            Dim RetVal As Boolean = False

            ' The language code must match "de", "gb" or "cz" exactly; any other code adds no
            ' entries at all.
            Select Case SelectedLanguage
                Case "de"
                    ' Each branch writes the same eight keys, so every supported language has a
                    ' full set for the constructor to read.
                    w.AddResource(ResMainInstruction, "Prüfplan-Dateien einbetten")
                    w.AddResource(ResContent, "Möchten Sie die ausgewählten Prüfplan-Dateien ins Messprogramm einbetten?")
                    w.AddResource(ResExpandedInfo, "Die ausgewählten Prüfplan-Dateien werden im Messprogramm in einem Kommentar hinterlegt. Das vereinfacht das erneute Einlesen und die Information wird mit dem Messprogramm weitergegeben.")
                    w.AddResource(ResCommandButtonFirst, "Prüfplan-Dateien einbetten")
                    w.AddResource(ResVerificationText, "Nicht mehr anzeigen")

                    ' Show details, hide details and the footer use the same wording as in the
                    ' other task dialogs, only under this dialog's own keys.
                    w.AddResource(ResShowDetails, "Zeige Details")
                    w.AddResource(ResHideDetails, "Verberge Details")
                    w.AddResource(ResFooterText, "Weitere Informationen")

                Case "gb"
                    w.AddResource(ResMainInstruction, "Embed the inspection files")
                    w.AddResource(ResContent, "Do you want to embed the selected inspection files into the measurement routine?")
                    w.AddResource(ResExpandedInfo, "The selected inspection files will embed to a comment in the measurement routine. This simplifies re-reading and the inspection files are passed on with the measurement routine.")
                    w.AddResource(ResCommandButtonFirst, "Embed inspection files")
                    w.AddResource(ResVerificationText, "Do not show me again")

                    w.AddResource(ResShowDetails, "Show details")
                    w.AddResource(ResHideDetails, "Hide details")
                    w.AddResource(ResFooterText, "Further information")

                Case "cz"
                    w.AddResource(ResMainInstruction, "Vložení kontrolních souborů")
                    w.AddResource(ResContent, "Chcete vložit vybrané kontrolní soubory do měřicího programu?")
                    w.AddResource(ResExpandedInfo, "Vybrané kontrolní soubory se vloží do komentáře v měřicí rutině. Tím se zjednoduší opětovné čtení a kontrolní soubory se předají spolu s měřicím programem.")
                    w.AddResource(ResCommandButtonFirst, "Vložit kontrolní soubory")
                    w.AddResource(ResVerificationText, "Již nezobrazovat")

                    w.AddResource(ResShowDetails, "Zobrazit detaily")
                    w.AddResource(ResHideDetails, "Skrýt detaily")
                    w.AddResource(ResFooterText, "Další informace")

            End Select

            ' True is returned whether or not a language case matched; it is not returned only
            ' when AddResource throws.
            RetVal = True
            Return RetVal
        End Function
    End Class
End Namespace
