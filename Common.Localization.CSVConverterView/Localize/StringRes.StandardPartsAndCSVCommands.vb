' Writes localized UI texts into a ResX resource writer for one language at a time. It covers
' tooltips and titles for the standard-parts and filter controls, header texts for two grids
' listing CSV elements, message texts for when the automation host is not running or has no open
' part program, and comment fragments for part programs. Every method takes the writer and a
' language code and switches on "de", "gb" or "cz", writing the same keys under each case so that
' the per-language resources line up key for key. The methods share no state and need no order
' among themselves, but the writer must still be open for adding when they run. A code that
' matches no case writes nothing.
Namespace Localize
    Partial Public Class StringRes

        ''' <summary>
        ''' Writes 18 keys per language for the standard-parts and filter controls. There is no Try
        ''' block here, unlike the next three methods, so an exception from AddResource, such as one
        ''' from a writer already generated, reaches the caller. w is passed ByRef but never
        ''' reassigned.
        ''' </summary>
        Private Sub Localize_TheStandardParts(ByRef w As Resources.ResXResourceWriter, sLanguage As String)
            ' Strings are matched exactly, which is case-sensitive under the default binary
            ' comparison. "DE", "en" or "cs" therefore match no case and the method returns
            ' without writing. English and Czech use "gb" and "cz".
            Select Case sLanguage
                Case "de"
                    ' Keys follow a name.Property pattern, for example
                    ' Checkbox_IsBasePlane.Content or Button_FilterApply.ToolTip. Only the values
                    ' change between cases; the key strings must stay identical.
                    w.AddResource("Checkbox_IsBasePlane.Content", "Basisfläche antastbar")
                    w.AddResource("Button_NormteilHinzufügen.ToolTip", "Neues Normteil hinzufügen")
                    w.AddResource("Button_NormteilBearbeiten.ToolTip", "Normteil bearbeiten")
                    w.AddResource("Button_NormteilEntfernen.ToolTip", "Normteil entfernen")
                    w.AddResource("Button_NormteileSpeichern.ToolTip", "Normteile speichern...")
                    w.AddResource("Button_NormteileSpeichernAlsStandard.ToolTip", "Normteile als Standard speichern")
                    w.AddResource("Button_NormteileLaden.ToolTip", "Normteile öffnen")
                    w.AddResource("Button_CSVElementeÜberprüfen.ToolTip", "Alle CSV Elemente auf Normteile überprüfen")
                    w.AddResource("Normteile.Title", "Normteile")
                    w.AddResource("AuswahlPCDElement.Title", "Auswahl Messelement")
                    w.AddResource("Button_FilterSpeichern.ToolTip", "Filter speichern")
                    w.AddResource("Button_FilterStatementHinzufügen.ToolTip", "Filter Bedingung hinzufügen")
                    w.AddResource("Button_FilterGruppeMitStatementsHinzufügen.ToolTip", "Gruppe mit Filter Bedingungen hinzufügen")
                    w.AddResource("Button_FilterBedingungEntfernen.ToolTip", "Filter Bedingung entfernen")
                    w.AddResource("Button_FilterGruppeMitStatementsEntfernen.ToolTip", "Gruppe mit Filter Bedingungen entfernen")
                    w.AddResource("Button_FilterApply.ToolTip", "Filter anwenden")
                    w.AddResource("Button_FilterAlleEnfernen.ToolTip", "Alle Filter entfernen")
                    w.AddResource("Button_FilterOpenFolder.ToolTip", "Filterordner öffnen")
                ' The English keys repeat the German ones one for one, including the umlauts
                ' inside key names such as Button_NormteilHinzufügen, which must match exactly.
                Case "gb"
                    w.AddResource("Checkbox_IsBasePlane.Content", "Measure base plane")
                    w.AddResource("Button_NormteilHinzufügen.ToolTip", "Add new standard part")
                    w.AddResource("Button_NormteilBearbeiten.ToolTip", "Edit standard part")
                    w.AddResource("Button_NormteilEntfernen.ToolTip", "Remove standard part")
                    w.AddResource("Button_NormteileSpeichern.ToolTip", "Save standard parts")
                    w.AddResource("Button_NormteileSpeichernAlsStandard.ToolTip", "Save standard parts as default")
                    w.AddResource("Button_NormteileLaden.ToolTip", "Open standard parts")
                    w.AddResource("Button_CSVElementeÜberprüfen.ToolTip", "Verify all CSV features for standard parts")
                    w.AddResource("Normteile.Title", "Standard Parts")
                    w.AddResource("AuswahlPCDElement.Title", "Select Feature")
                    w.AddResource("Button_FilterSpeichern.ToolTip", "Save filter")
                    w.AddResource("Button_FilterStatementHinzufügen.ToolTip", "Add filter statement")
                    w.AddResource("Button_FilterGruppeMitStatementsHinzufügen.ToolTip", "Add group with filter statements")
                    w.AddResource("Button_FilterBedingungEntfernen.ToolTip", "Delete filter statement")
                    w.AddResource("Button_FilterGruppeMitStatementsEntfernen.ToolTip", "Remove group with filter statements")
                    w.AddResource("Button_FilterApply.ToolTip", "Apply filter")
                    w.AddResource("Button_FilterAlleEnfernen.ToolTip", "Remove all filter")
                    w.AddResource("Button_FilterOpenFolder.ToolTip", "Open filter folder")
                ' The Czech case carries the same 18 keys. A key added to the German or English
                ' case must be added here too, or the Czech resources will lack it.
                Case "cz"
                    'Messung der Basisfläche
                    w.AddResource("Checkbox_IsBasePlane.Content", "Měření základní roviny")
                    'Button Standardteil hinzufügen
                    w.AddResource("Button_NormteilHinzufügen.ToolTip", "Přidat nový standardní díl")
                    'Button Standardteil bearbeiten
                    w.AddResource("Button_NormteilBearbeiten.ToolTip", "Editovat standardní díl")
                    'Button Standardteil entfernen
                    w.AddResource("Button_NormteilEntfernen.ToolTip", "Odstranit standardní díl")
                    'Button Standardteile speichern
                    w.AddResource("Button_NormteileSpeichern.ToolTip", "Uložit standardní díl")
                    'Button Standardteile als Standard speichern
                    w.AddResource("Button_NormteileSpeichernAlsStandard.ToolTip", "Uložit standardní díly jako výchozí")
                    'Button Standardteile laden
                    w.AddResource("Button_NormteileLaden.ToolTip", "Otevřít standardní díly")
                    'Button Prüfe alle CSV Elemente nach Standardteilen
                    w.AddResource("Button_CSVElementeÜberprüfen.ToolTip", "Ověřit všechny prvky CSV pro standardní díly")
                    'Normteile Title
                    w.AddResource("Normteile.Title", "Standardní díly")
                    'PCD Element Auswahl Title
                    w.AddResource("AuswahlPCDElement.Title", "Vybrat prvek")

                    'Button Filter speichern
                    w.AddResource("Button_FilterSpeichern.ToolTip", "Uložit filtr")
                    'Button Filter Statement hinzufügen
                    w.AddResource("Button_FilterStatementHinzufügen.ToolTip", "Přidat prohlášení o filtru")
                    'Button Filter Group mit Statements hinzufügen
                    w.AddResource("Button_FilterGruppeMitStatementsHinzufügen.ToolTip", "Přidejte skupinu pomocí příkazů filtru")
                    'Button Filter Statement Löschen
                    w.AddResource("Button_FilterBedingungEntfernen.ToolTip", "Smazat výpis filtru")
                    'Button Filter Group mit Statements löschen
                    w.AddResource("Button_FilterGruppeMitStatementsEntfernen.ToolTip", "Odebrat skupinu s příkazy filtru")
                    'Button Filter anwenden
                    w.AddResource("Button_FilterApply.ToolTip", "Použít filtr")
                    'Button Filter alle löschen
                    w.AddResource("Button_FilterAlleEnfernen.ToolTip", "Vyjměte veškerý filtr")
                    'Button Open Filter Ordner
                    w.AddResource("Button_FilterOpenFolder.ToolTip", "Otevřete složku filtru")
            End Select
        End Sub

        ''' <summary>
        ''' Writes four keys per language for the list of unsupported CSV elements: one window text,
        ''' two header tooltips and one header value. The keys that begin with DGV.Columns(...)
        ''' carry no dialog prefix.
        ''' </summary>
        Private Sub LocalizeShowTheNotSupportedCSVCommands(ByRef w As Resources.ResXResourceWriter, sLanguage As String)
            ' Any exception from the writer is caught and discarded. Keys written before the
            ' failure stay in w, and the caller gets no signal that the rest are missing.
            Try
                Select Case sLanguage
                    Case "de"
                        w.AddResource("LocalizeShowTheNotSupportedCSVCommands.Text", "Nicht unterstützte CSV Elemente")
                        ' The column name sits inside parentheses in the key, for example
                        ' DGV.Columns(CSVLineNumber).HeaderCell.ToolTipText. The parentheses and
                        ' dots are plain characters of the resource name.
                        w.AddResource("DGV.Columns(CSVLineNumber).HeaderCell.ToolTipText", "Zeilennummer in CSV-Datei")
                        w.AddResource("DGV.Columns(CSVCommandType).HeaderCell.ToolTipText", "Elementname")
                        w.AddResource("DGV.Columns(CSVInputLine).HeaderCell.Value", "Zeile in der CSV Datei")


                    Case "gb"
                        w.AddResource("LocalizeShowTheNotSupportedCSVCommands.Text", "Not supported CSV features")
                        ' This tooltip text equals the CSVLineNumber tooltip written by
                        ' LocalizeShowTheCSVCommandsThatFailedToImport, but it is stored under a
                        ' different key. Editing one leaves the other unchanged.
                        w.AddResource("DGV.Columns(CSVLineNumber).HeaderCell.ToolTipText", "Line nummer in CSV file")
                        w.AddResource("DGV.Columns(CSVCommandType).HeaderCell.ToolTipText", "Feature name")
                        w.AddResource("DGV.Columns(CSVInputLine).HeaderCell.Value", "Line in CSV file")


                    Case "cz"
                        w.AddResource("LocalizeShowTheNotSupportedCSVCommands.Text", "Nepodporované prvky CSV")
                        w.AddResource("DGV.Columns(CSVLineNumber).HeaderCell.ToolTipText", "Číslo řádku v souboru CSV")
                        w.AddResource("DGV.Columns(CSVCommandType).HeaderCell.ToolTipText", "Název prvku")
                        w.AddResource("DGV.Columns(CSVInputLine).HeaderCell.Value", "Řádek v souboru CSV")


                End Select

            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' This method has the same shape as the unsupported-elements method but covers CSV
        ''' elements that failed to import: five keys per language, all prefixed with
        ''' ShowTheCSVCommandsThatFailedToImport. Because of the prefix, its CSVLineNumber tooltip
        ''' key differs from the unprefixed one written by LocalizeShowTheNotSupportedCSVCommands.
        ''' Both can therefore go into one writer under separate names.
        ''' </summary>
        Private Sub LocalizeShowTheCSVCommandsThatFailedToImport(ByRef w As Resources.ResXResourceWriter, sLanguage As String)
            ' As in the method above, writer exceptions are swallowed, and keys already added
            ' remain.
            Try
                Select Case sLanguage
                    Case "de"
                        w.AddResource("ShowTheCSVCommandsThatFailedToImport.Text", "CSV Elemente die nicht eingelesen wurden")
                        w.AddResource("ShowTheCSVCommandsThatFailedToImport.DGV.Columns(CSVLineNumber).HeaderCell.ToolTipText", "Zeilennummer in CSV-Datei")
                        w.AddResource("ShowTheCSVCommandsThatFailedToImport.DGV.Columns(CSVFeatureName).HeaderCell.Value", "Element ID")
                        ' The CSVFeatureName column gets both a header Value and a ToolTipText,
                        ' written as two separate keys.
                        w.AddResource("ShowTheCSVCommandsThatFailedToImport.DGV.Columns(CSVFeatureName).HeaderCell.ToolTipText", "AxisLetter des CSV Elements")
                        w.AddResource("ShowTheCSVCommandsThatFailedToImport.DGV.Columns(CSVReasonWhyItFailedToImport).HeaderCell.Value", "Grund warum das CSV Element nicht eingelesen wurde")
                    Case "gb"
                        w.AddResource("ShowTheCSVCommandsThatFailedToImport.Text", "CSV features that didn't import")
                        w.AddResource("ShowTheCSVCommandsThatFailedToImport.DGV.Columns(CSVLineNumber).HeaderCell.ToolTipText", "Line nummer in CSV file")
                        w.AddResource("ShowTheCSVCommandsThatFailedToImport.DGV.Columns(CSVFeatureName).HeaderCell.Value", "Feature ID")
                        w.AddResource("ShowTheCSVCommandsThatFailedToImport.DGV.Columns(CSVFeatureName).HeaderCell.ToolTipText", "AxisLetter of the CSV feature")
                        w.AddResource("ShowTheCSVCommandsThatFailedToImport.DGV.Columns(CSVReasonWhyItFailedToImport).HeaderCell.Value", "Reason why the CSV feature didn't import")
                    Case "cz"
                        w.AddResource("ShowTheCSVCommandsThatFailedToImport.Text", "CSV prvky, které nebyly importovány")
                        w.AddResource("ShowTheCSVCommandsThatFailedToImport.DGV.Columns(CSVLineNumber).HeaderCell.ToolTipText", "Číslo řádku v souboru CSV")
                        w.AddResource("ShowTheCSVCommandsThatFailedToImport.DGV.Columns(CSVFeatureName).HeaderCell.Value", "ID prvku")
                        w.AddResource("ShowTheCSVCommandsThatFailedToImport.DGV.Columns(CSVFeatureName).HeaderCell.ToolTipText", "Znak osy prvku CSV")
                        w.AddResource("ShowTheCSVCommandsThatFailedToImport.DGV.Columns(CSVReasonWhyItFailedToImport).HeaderCell.Value", "Důvod, proč se prvek CSV nenaimportoval")

                End Select

            Catch ex As Exception

            End Try
        End Sub


        ''' <summary>
        ''' Writes a caption plus two message texts per language: one for when the automation host
        ''' is not running, and one for when no part program is open. Exceptions are swallowed here
        ''' as well.
        ''' </summary>
        Private Sub LocalizeConnectToPCDMIS(ByRef w As Resources.ResXResourceWriter, sLanguage As String)
            Try
                Select Case sLanguage
                    Case "de"
                        w.AddResource("msgPCDMISCaption", "CSV Konverter")
                        ' Multi-line messages are built by concatenating vbNewLine, which is a
                        ' carriage return plus line feed, and two in a row leave an empty line.
                        ' For example, the English "not running" text below yields four text
                        ' lines, with blank lines after the first and the third.
                        w.AddResource("msgPCDMISIsNotRunning", "PC-DMIS läuft nicht auf diesem Rechner." & vbNewLine & vbNewLine & "Der CSV Konverter benutzt die PC-DMIS Automation" & vbNewLine & "und kann nicht ausgeführt werden ohne das PC-DMIS läuft." & vbNewLine & vbNewLine & "Bitte starten Sie PC-DMIS.")
                        ' This German text puts a single vbNewLine before its last sentence, where
                        ' the English and Czech texts put two. The German message therefore has no
                        ' blank line at that point.
                        w.AddResource("msgPCDMISNoActivePP", "Kein aktives Messprogramm geöffnet." & vbNewLine & vbNewLine & "Der CSV Konverter benutzt die PC-DMIS Automation" & vbNewLine & "und setzt voraus, dass ein Messprogramm geöffnet ist in das" & vbNewLine & "geschrieben werden kann" & vbNewLine & "Öffnen Sie ein Messprogramm.")
                    Case "gb"
                        w.AddResource("msgPCDMISCaption", "CSV Converter")
                        w.AddResource("msgPCDMISIsNotRunning", "PC-DMIS is not running on this machine." & vbNewLine & vbNewLine & "The CSV Converter is using PC-DMIS automation" & vbNewLine & "and can not execute without having PC-DMIS running." & vbNewLine & vbNewLine & "Start PC-DMIS first and try again.")
                        w.AddResource("msgPCDMISNoActivePP", "No active part program found." & vbNewLine & vbNewLine & "The CSV Converter is using PC-DMIS automation" & vbNewLine & "and expects that a part program is active to write to." & vbNewLine & vbNewLine & "Open a part program and try again")
                    Case "cz"
                        w.AddResource("msgPCDMISCaption", "CSV konvertor")
                        w.AddResource("msgPCDMISIsNotRunning", "Na tomto počítači není spuštěn program PC-DMIS." & vbNewLine & vbNewLine & "CSV konvertor využívá automatizaci PC-DMIS" & vbNewLine & "a nemůže být spuštěn bez spuštění PC-DMIS." & vbNewLine & vbNewLine & "Nejprve spusťte PC-DMIS a zkuste to znovu.")
                        w.AddResource("msgPCDMISNoActivePP", "Nebyl nalezen žádný aktivní program." & vbNewLine & vbNewLine & "CSV konvertor využívá automatizaci PC-DMIS" & vbNewLine & "a očekává, že bude aktivní nějaký program pro zápis." & vbNewLine & vbNewLine & "Otevřete měřící program a zkuste to znovu")

                End Select

            Catch ex As Exception

            End Try
        End Sub


        ''' <summary>
        ''' This method is Public and takes w ByVal, unlike the others. It writes three comment
        ''' fragments for part programs. It has no Try block, so writer exceptions reach the caller,
        ''' and any sLang other than the three codes writes nothing.
        ''' </summary>
        Public Sub Localize_PartProgramStrings_CSVConverter(w As Resources.ResXResourceWriter, sLang As String)

            Select Case sLang
                Case "de"
                    w.AddResource("Comment_BitteEinstellen", "Bitte einstellen")
                    ' The value begins with the unit and has no leading space or number. Any text
                    ' placed before it must supply its own separator, so a deviation of 0.5 only
                    ' reads "0.5 mm deviation" if the caller adds the space.
                    w.AddResource("Comment_EinstellpunktDeviation", "mm Abweichung")
                    w.AddResource("Comment_FehlerInRPSAusrichtung", "FEHLER in RPS Ausrichtung - Ausrichtung wurde abgebrochen")

                Case "gb"
                    w.AddResource("Comment_BitteEinstellen", "Please adjust")
                    w.AddResource("Comment_EinstellpunktDeviation", "mm deviation")
                    w.AddResource("Comment_FehlerInRPSAusrichtung", "ERROR in RPS alignment - alignment was cancelled")

                ' The Czech case writes the same three keys, so all three languages stay aligned
                ' for this method as well.
                Case "cz"
                    w.AddResource("Comment_BitteEinstellen", "Prosím upravte")
                    w.AddResource("Comment_EinstellpunktDeviation", "odchylku mm")
                    w.AddResource("Comment_FehlerInRPSAusrichtung", "CHYBA při vyrovnání RPS - vyrovnání bylo zrušeno")
            End Select

        End Sub

    End Class
End Namespace
