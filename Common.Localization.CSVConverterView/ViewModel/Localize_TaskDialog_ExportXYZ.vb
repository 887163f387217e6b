' Defines the localized texts of the dialog shown after the XYZ files have been created, which
' offers to open their folder. The shared CreateInstance adds German, English and Czech strings to
' a ResXResourceWriter under keys of the form prefix plus property name. The constructor reads the
' same keys for one language through m_Res.Read_ResX into the base class properties. Writer and
' reader depend on building identical keys.
Imports System.Resources

Namespace ViewModel
    ''' <summary>
    ''' Localize_TaskDialog_ExportXYZ
    ''' </summary>
    Public Class Localize_TaskDialog_ExportXYZ
        Inherits Localize_TaskDialogBase

        Private ReadOnly w As ResXResourceWriter

        ''' <summary>
        ''' Unlike the other dialog, this prefix keeps "Localize_", so keys look like
        ''' "Localize_TaskDialog_ExportXYZ.Content"; resources already written use this exact text.
        ''' </summary>
        Private Shared ReadOnly TaskDialog_ExportXYZ As String = "Localize_TaskDialog_ExportXYZ"
        ''' <summary>
        ''' Typed As Object but holds the joined key string.
        ''' </summary>
        Private Shared ReadOnly ResMainInstruction As Object = $"{TaskDialog_ExportXYZ}.{NameOf(MainInstruction)}"
        Private Shared ReadOnly ResContent As Object = $"{TaskDialog_ExportXYZ}.{NameOf(Content)}"
        Private Shared ReadOnly ResExpandedInfo As Object = $"{TaskDialog_ExportXYZ}.{NameOf(ExpandedInfo)}"
        Private Shared ReadOnly ResCommandButtonFirst As Object = $"{TaskDialog_ExportXYZ}.{NameOf(CommandButtonFirst)}"
        Private Shared ReadOnly ResShowDetails As Object = $"{TaskDialog_ExportXYZ}.{NameOf(ShowDetails)}"
        Private Shared ReadOnly ResHideDetails As Object = $"{TaskDialog_ExportXYZ}.{NameOf(HideDetails)}"
        Private Shared ReadOnly ResVerificationText As Object = $"{TaskDialog_ExportXYZ}.{NameOf(VerificationText)}"
        Private Shared ReadOnly ResFooterText As Object = $"{TaskDialog_ExportXYZ}.{NameOf(FooterText)}"

        Public Sub New(ByVal _SelectedLanguage As String)
            ' Reads all eight texts for the given language. CommandButtonSecone and
            ' CommandButtonThird are not read and remain Nothing.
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
        ''' The w used inside this Shared function is always the parameter, because a Shared member
        ''' cannot reach the instance field of the same name.
        ''' </summary>
        Public Shared Function CreateInstance(w As ResXResourceWriter, SelectedLanguage As String) As Boolean
            ' Starts as False by default and is set to True only after the Select finishes.
            Dim RetVal As Boolean

            ' Only "de", "gb" and "cz" add entries; any other value leaves the writer untouched
            ' for this dialog.
            Select Case SelectedLanguage
                Case "de"
                    ' The German, English and Czech branches each add the same eight keys, so each
                    ' language is complete for the constructor.
                    w.AddResource(ResMainInstruction, "Die XYZ Dateien wurden erstellt")
                    w.AddResource(ResContent, "Möchten Sie den XYZ Ordner öffen?")
                    w.AddResource(ResExpandedInfo, "Der Ordner mit den XYZ Dateien kann auf Wunsch geöffnet werden.")
                    w.AddResource(ResCommandButtonFirst, "XYZ Ordner öffen")
                    w.AddResource(ResVerificationText, "Nicht mehr anzeigen")

                    w.AddResource(ResShowDetails, "Zeige Details")
                    w.AddResource(ResHideDetails, "Verberge Details")
                    w.AddResource(ResFooterText, "Weitere Informationen")

                Case "gb"
                    w.AddResource(ResMainInstruction, "The XYZ files have been created")
                    w.AddResource(ResContent, "Do you want to open the XYZ folder?")
                    w.AddResource(ResExpandedInfo, "The folder with the XYZ files can be opened if desired.")
                    w.AddResource(ResCommandButtonFirst, "Open XYZ folder")
                    w.AddResource(ResVerificationText, "Do not show me again")

                    w.AddResource(ResShowDetails, "Show details")
                    w.AddResource(ResHideDetails, "Hide details")
                    w.AddResource(ResFooterText, "Further information")

                Case "cz"
                    w.AddResource(ResMainInstruction, "Soubory XYZ byly vytvořeny")
                    w.AddResource(ResContent, "Chcete otevřít složku XYZ?")
                    w.AddResource(ResExpandedInfo, "Složku se soubory XYZ lze v případě potřeby otevřít.")
                    w.AddResource(ResCommandButtonFirst, "Otevřete složku XYZ")
                    w.AddResource(ResVerificationText, "Již nezobrazovat")

                    w.AddResource(ResShowDetails, "Zobrazit detaily")
                    w.AddResource(ResHideDetails, "Skrýt detaily")
                    w.AddResource(ResFooterText, "Další informace")


            End Select

            ' The result does not tell whether a language matched, because it is True for unknown
            ' codes too.
            RetVal = True
            Return RetVal
        End Function
    End Class
End Namespace
