' Builds the .resx resource file for one UI language. A two-letter code picks the
' ResXResourceWriter target and the block of core strings to write. The same open writer is then
' handed to a long chain of helper routines, each of which also receives the language code.
' Control runs straight through: the Select Case creates the writer and adds the main window's
' keys, each helper call gets the writer next, and the final Close completes the output. The
' writer is the only state these steps share, so the order is fixed: it must exist before the
' first helper call and be closed only after the last one.
Imports System.IO
Imports System.Resources
Imports Common.Localization.CSVConverterView.ViewModel
Imports MeasureTheAssembly
Imports System.ComponentModel
Imports System.Reflection

Namespace Localize

    Partial Public Class StringRes

    #Region "Make_ResX(curLanguage)"

        ''' <summary>
        ''' Takes the language code that selects both the output target and the translation set.
        ''' Only "de", "gb" and "cz" are matched and there is no Case Else. With any other code the
        ''' writer is still Nothing when the helper calls start and when Close is reached, and
        ''' calling Close on Nothing raises NullReferenceException. Callers therefore have to pass
        ''' one of these three codes.
        ''' </summary>
        Sub Make_ResX(curLanguage As String)

            ' Starts as Nothing and is assigned only inside a matching Case. This single instance
            ' is shared by the whole method, so everything added here and by the helpers lands in
            ' the one output for the chosen language.
            Dim resxFileWriter As System.Resources.ResXResourceWriter = Nothing

            ''' RESX File generieren
            Select Case curLanguage

                ' German branch. Keys combine an element name with a property suffix such as
                ' .Header, .Title, .ToolTip or .ToolTipText, plus some bare keys for dialog and
                ' message texts. The "gb" and "cz" branches write the same keys in the same order.
                ' A key added here should also be added to both other branches so the three files
                ' stay aligned.
                Case "de" ''' Deutsch Sprache
                    ' MakeRESX_de supplies the German output target for the writer. The XML behind
                    ' it only becomes a complete resx document once the writer generates it, which
                    ' happens through the Close call at the very end of the method.
                    resxFileWriter = New System.Resources.ResXResourceWriter(MakeRESX_de)

                    ' AddResource(String, String) stores the value as a plain string entry under
                    ' the given name. The name is what lookup code asks for, so renaming a key
                    ' here changes what every consumer of the old name receives.
                    resxFileWriter.AddResource("frmMainText", "CSV Konverter")
                    resxFileWriter.AddResource("MenuItem_View.Header", "Ansicht")
                    resxFileWriter.AddResource("MenuItem_ViewESFs.Header", "Zeige ESF")
                    resxFileWriter.AddResource("MenuItem_ViewMeasurementRoutine.Header", "Messprogramm")
                    resxFileWriter.AddResource("LizenzInformationen.Header", "Lizenz")
                    resxFileWriter.AddResource("MenuItem_FilterLayerBits.Header", "Layerbit Filter")
                    resxFileWriter.AddResource("MenuItem_SectionCutPlanes.Header", "Schnittebenen")
                    resxFileWriter.AddResource("MenuItem_ProductStructure.Header", "Produktstruktur")
                    resxFileWriter.AddResource("MenuItem_Logfile.Header", "Öffne Logdatei")
                    resxFileWriter.AddResource("MenuItem_OpenApplicationFolder.Header", "Öffne Anwendungsordner")
                    resxFileWriter.AddResource("MenuItem_LicenseInfo.Header", "Zeige Informationen zur Lizenz")
                    resxFileWriter.AddResource("MenuItem_ViewSortedLists.Header", "Sortierte Listen")

                    ' Pane and document titles, all ending in .Title. Resource names are matched
                    ' by name, so mixed German and English parts and characters such as the umlaut
                    ' in Prüfplan are part of the key and have to be used exactly as written.
                    resxFileWriter.AddResource("DocumentContent_OrderedBySets.Title", "Sortiert nach Sets")
                    resxFileWriter.AddResource("DocumentContent_OrderedByFile.Title", "Sortiert nach Dateien")
                    resxFileWriter.AddResource("DocumentContent_FeaturesAndOperation.Title", "Elemente")
                    ' The value "ESF" is the same in all three branches, but the key is still
                    ' written per language so each generated file holds it.
                    resxFileWriter.AddResource("DocumentContent_Prüfplan.Title", "ESF")
                    resxFileWriter.AddResource("DocumentContent_ESFMatchCAD.Title", "Abgleich mit CAD")
                    resxFileWriter.AddResource("DocumentContent_InListenSortiert.Title", "Sortiert in Listen")
                    ' Both the DocumentContent_ and the LayoutDocument_ prefixes occur. The prefix
                    ' belongs to the key itself, so changing it breaks the link to whatever asks
                    ' for that name.
                    resxFileWriter.AddResource("LayoutDocument_CSVFeatures.Title", "CSV Liste")
                    resxFileWriter.AddResource("DocumentContent_ErrorWarningMessage.Title", "Fehlerliste")
                    resxFileWriter.AddResource("DocumentContent_Alignment.Title", "Ausrichtung")
                    resxFileWriter.AddResource("DocumentContent_Einstellpunkte.Title", "Einstellpunkte")
                    resxFileWriter.AddResource("DocumentContent_Normteile.Title", "Normteile")
                    resxFileWriter.AddResource("DocumentContent_FilterBitOnLayerPane.Title", "Filter Layerbit")
                    resxFileWriter.AddResource("LayoutDocument_OrderedByLayer.Title", "Sortiert nach Layern")
                    resxFileWriter.AddResource("Kopfdaten.Title", "Kopfdaten")
                    resxFileWriter.AddResource("CSVDateiKopfdaten.Title", "CSV-Datei Kopfdaten")
                    ' Text shown for a set that has no definition. It sits next to the two
                    ' header-data titles and keeps the same .Title suffix.
                    resxFileWriter.AddResource("CSVDateiUndefiniertesSet.Title", "Nicht definiert")

                    ' The OPR pair: a short title for the layout document and a longer one for the
                    ' window that lists the referenced elements not found in OPR statements.
                    resxFileWriter.AddResource("LayoutDocument_MissingReferenceFeaturesOnOPR.Title", "Unvollständige OPR")
                    resxFileWriter.AddResource("Window_MissingReferenceFeaturesInOPRCommands.Title", "Fehlende Referenzelemente in OPR Anweisung")
                    '''18.10.2017
                    resxFileWriter.AddResource("AddNewStandardPart.Title", "Neues Normteil hinzufügen")
                    ' Paired with the add-new title above. The same standard-part editor can be
                    ' titled for either creating or editing, depending on which key the caller
                    ' reads.
                    resxFileWriter.AddResource("EditExistingStandardPart.Title", "Vorhandenes Normteil bearbeiten")

                    ' CommonDialog_ keys hold texts for file dialogs. The _Filter values further
                    ' down carry only descriptive text, with no '|' separator or wildcard pattern
                    ' in the stored string.
                    resxFileWriter.AddResource("CommonDialog_OpenINSFile", "Einlesen INS-Datei")
                    ''Resources for ToLoCalize Importieren and Exportieren
                    resxFileWriter.AddResource("Öffnen_ToolStripButton_Text", "Öffnen CSV (DCA3) Datei")
                    resxFileWriter.AddResource("Öffnen_XLSX_Files.Title", "Öffnen XLSX Datei")
                    ' Separate keys for opening an old and a new CSV (DCA3) file. The two texts
                    ' differ only in the adjective, so a translation must keep them
                    ' distinguishable.
                    resxFileWriter.AddResource("Öffnen_AlterDatenstand_Text", "Öffnen alte CSV (DCA3) Datei")
                    resxFileWriter.AddResource("Öffnen_NeuerDatenstand_Text", "Öffnen neue CSV (DCA3) Datei")

                    ' Filter descriptions for CSV files and for the standard-part library. The
                    ' library's open and save dialog titles follow as a matching pair.
                    resxFileWriter.AddResource("CommonDialog_CSV_Filter", "CSV Datei")
                    resxFileWriter.AddResource("CommonDialog_Normteil_Filter", "Normteile")

                    resxFileWriter.AddResource("CommonDialog_OpenNormteil", "Öffnen Normteilbibliothek")
                    resxFileWriter.AddResource("CommonDialog_SaveNormteil", "Speichern Normteilbibliothek")

                    ' Tooltip companion to the Öffnen_ToolStripButton_Text entry above. Text and
                    ' tooltip are separate keys, so each can be translated independently.
                    resxFileWriter.AddResource("Öffnen_ToolStripButton_ToolTipText", "Einlesen einer CSV (DCA3) Datei")
                    resxFileWriter.AddResource("Button_PCDVisible.ToolTipText", "PC-DMIS sichtbar schalten")
                    ' The names of the language choices are themselves translated: "Englisch"
                    ' here, "English" in the gb branch and "Angličtina" in the cz branch. The menu
                    ' therefore shows language names in the current UI language. Only the Deutsch_
                    ' and Englisch_ menu texts are written as keys.
                    resxFileWriter.AddResource("Deutsch_ToolStripMenuItem_Text", "Deutsch")
                    resxFileWriter.AddResource("Englisch_ToolStripMenuItem_Text", "Englisch")
                    resxFileWriter.AddResource("Sprache_Auswählen.ToolTip", "Sprache auswählen")

                    ' Visible and Invisible menu entries come as text/tooltip pairs. The tooltips
                    ' tie visibility to speed during import: visible is marked slow, invisible
                    ' fast.
                    resxFileWriter.AddResource("Sichtbar_ToolStripMenuItem_Text", "Sichtbar")
                    resxFileWriter.AddResource("Sichtbar_ToolStripMenuItem_ToolTipText", "PC-DMIS ist sichtbar beim Einlesen (langsam)")
                    resxFileWriter.AddResource("Unsichtbar_ToolStripMenuItem_Text", "Unsichtbar")
                    resxFileWriter.AddResource("Unsichtbar_ToolStripMenuItem_ToolTipText", "PC-DMIS ist unsichtbar beim Einlesen (schnell)")
                    ' Each of the two VisibleEinAus tooltips is built from two sentences joined by
                    ' vbCrLf, so the stored value contains a CR LF pair and shows as two lines.
                    ' The first line states the current state and the second what pressing the
                    ' button changes, so the key to show is the one matching the current
                    ' visibility.
                    resxFileWriter.AddResource("VisibleEinAus_NowPCDIsInVisible_ToolTipText", "PC-DMIS ist nicht sichtbar beim Einlesen (schnell)" & vbCrLf & "Die Taste drücken um PC-DMIS sichbar zu machen")
                    resxFileWriter.AddResource("VisibleEinAus_NowPCDIsVisible_ToolTipText", "PC-DMIS ist sichtbar beim Einlesen (langsam)" & vbCrLf & "Die Taste drücken um PC-DMIS nicht sichbar zu machen")
                    ' 21.10.2017
                    resxFileWriter.AddResource("Button_HealPP.ToolTipText", "Heilt das Messprogramm nach einen externen XML Import")
                    ' Tooltips for the group-command buttons: create, delete, expand and collapse.
                    ' The delete, expand and collapse texts speak of all groups, create does not.
                    resxFileWriter.AddResource("Button_CreateGroups.ToolTipText", "Fügt Gruppenbefehle zum Messprogramm hinzu")
                    resxFileWriter.AddResource("Button_DeleteGroups.ToolTipText", "Entfernt alle Gruppenbefehle aus dem Messprogramm")
                    resxFileWriter.AddResource("Button_ExpandGroups.ToolTipText", "Alle Gruppenbefehle im Messprogramm öffnen")
                    resxFileWriter.AddResource("Button_CollapseGroups.ToolTipText", "Alle Gruppenbefehle im Messprogramm schließen")
                    ' Tooltips for the output paths: writing through Automation, exporting to XML
                    ' and writing 'PO' vector points. The quoted 'PO' is kept literally in all
                    ' three languages.
                    resxFileWriter.AddResource("Button_WritePCDCommands.ToolTipText", "Einlesen nach PC-DMIS über Automation")
                    resxFileWriter.AddResource("Button_WriteXML.ToolTipText", "Export in XML Datei")
                    resxFileWriter.AddResource("Button_WriteIP.ToolTipText", "Elemente und Operations als 'PO' Vektorpunkte ins Messprogramm schreiben")
                    resxFileWriter.AddResource("Button_WriteSortedFeatures.ToolTipText", "Elemente und Operations in der 'PO' Vektorpunkte Reihenfolge ins Messprogramm schreiben")
                    resxFileWriter.AddResource("Button_SelectByLikeOperator.ToolTipText", "Auswählen mit dem Like-Operator")
                    resxFileWriter.AddResource("Button_StandardPart.ToolTipText", "Auswahl der Normteile")

                    ' VerifyAll and ÜberprüfenAller are distinct keys with similar texts; the
                    ' first names CSV elements, the second says only "all".
                    resxFileWriter.AddResource("Button_VerifyAll.ToolTipText", "Überprüfung aller CSV Elemente")
                    resxFileWriter.AddResource("Button_ÜberprüfenAller.ToolTipText", "Überprüfung aller")
                    ' Tooltips for the side filter combo. The left/right texts embed the sign
                    ' convention (-Y left, +Y right), which every translation repeats unchanged.
                    resxFileWriter.AddResource("ComboBox_ShowBySide.ToolTip", "Fahrzeugseitige Anzeige der Elemente")
                    resxFileWriter.AddResource("ComboBoxItem_ShowAll.ToolTip", "Elemente beider Fahrzeugseiten anzeigen")
                    resxFileWriter.AddResource("ComboBoxItem_ShowLeft.ToolTip", "Nur Elemente der linken Fahrzeugseite anzeigen (-Y)")
                    resxFileWriter.AddResource("ComboBoxItem_ShowRight.ToolTip", "Nur Elemente der rechten Fahrzeugseite anzeigen (+Y)")

                    ' Label text for a combo item keyed as the program-end entry. The key keeps
                    ' its German suffix in every branch.
                    resxFileWriter.AddResource("ComboPCDLabelsItem1AmProgrammende", "Programmende")

                    ' Three messages about the same 'MTA Converter' license option: one for
                    ' startup, one for a refused operation and a short one. The option name stays
                    ' in quotes and untranslated in every language.
                    resxFileWriter.AddResource("TheLicenseIsMissing", "Auf diesem Dongle fehlt die Lizenzoption 'MTA Converter'. Ohne diese Option kann der CSV-Konverter nicht benutzt werden.")
                    resxFileWriter.AddResource("msgOperationNotAllowedWithoutMTALicense", "Die Lizenzoption 'MTA Converter' ist nicht vorhanden. Ohne diese Option kann der Vorgang nicht ausgeführt werden.")
                    resxFileWriter.AddResource("msgDongleOptionMTAIsMissing", "Lizenzoption 'MTA Converter' fehlt")
                    resxFileWriter.AddResource("TheApplicationWillNotLaunch", "Der Programmstart wird abgebrochen.")
                    ' Caption and Message are separate keys under the MessageBox. prefix, so a
                    ' message box reads its title and its body from two entries.
                    resxFileWriter.AddResource("MessageBox.ApplicationWillRestart.Caption", "Anwendung wird neu gestartet.")
                    resxFileWriter.AddResource("MessageBox.ApplicationWillRestart.Message", "Die Anwendung wird jetzt neu gestartet.")
                    resxFileWriter.AddResource("MessageBox.Caption_RPSAlignmentExists", "RPS Ausrichtung schon vorhanden!")
                    ' Two vbCrLf in a row leave an empty line between the statement and the
                    ' explanation. The alignment name 'WKS' is quoted literally and appears
                    ' unchanged in all three languages.
                    resxFileWriter.AddResource("MessageBox.Text_RPSAlignmentExists", "Das Werkstückprogramm enthält schon eine RPS Ausrichtung namens 'WKS'." & vbCrLf & vbCrLf & "Es ist nicht möglich erneut eine RPS Ausrichtung zu schreiben.")
                    resxFileWriter.AddResource("MessageBox.Caption_ErrorSelectionRPSAlignment", "Fehler in der Auswahl für RPS Ausrichtung")
                    ' The _1 and _2 texts are the opening and closing halves of one sentence:
                    ' "Folgende Elemente ... ausgewählt" followed later by "stehen aber schon im
                    ' Werkstückprogramm.". Content has to be placed between them, and each
                    ' translation keeps the same split so both halves still read correctly around
                    ' it.
                    resxFileWriter.AddResource("MessageBox.Text_ErrorSelectionRPSAlignment_1", "Folgende Elemente sind zum Erstellen einer RPS Ausrichtung ausgewählt")
                    resxFileWriter.AddResource("MessageBox.Text_ErrorSelectionRPSAlignment_2", "stehen aber schon im Werkstückprogramm.")

                    ' Single words stored on their own, with no placeholder such as {0}. Any
                    ' numbers or names have to be joined around them outside this resource.
                    resxFileWriter.AddResource("MessageBox.Zeile", "Zeile")
                    resxFileWriter.AddResource("Message_Of", "von")

                    ' Tooltip for the QDAS K-field element. The "K" is kept in every language.
                    resxFileWriter.AddResource("QDASKField.ToolTip", "QDAS K-Felder")

                ' English branch under the code "gb". It carries the same keys as the German one;
                ' only the values differ, including some line layouts.
                Case "gb" ''' Englisch Sprache
                    ' MakeRESX_gb is the English output target; nothing else in the branch differs
                    ' from the German setup.
                    resxFileWriter = New System.Resources.ResXResourceWriter(MakeRESX_gb)

                    ' The English main caption. Every value in this branch replaces its German
                    ' counterpart under an identical key.
                    resxFileWriter.AddResource("frmMainText", "CSV Converter")
                    resxFileWriter.AddResource("MenuItem_View.Header", "View")
                    resxFileWriter.AddResource("MenuItem_ViewESFs.Header", "Show ESF")
                    resxFileWriter.AddResource("MenuItem_ViewMeasurementRoutine.Header", "Measurement routine")
                    resxFileWriter.AddResource("LizenzInformationen.Header", "License")
                    resxFileWriter.AddResource("MenuItem_FilterLayerBits.Header", "Layer bit filter")
                    resxFileWriter.AddResource("MenuItem_SectionCutPlanes.Header", "Section cut planes")
                    resxFileWriter.AddResource("MenuItem_ProductStructure.Header", "Product structure")
                    resxFileWriter.AddResource("MenuItem_Logfile.Header", "Open Logfile")
                    resxFileWriter.AddResource("MenuItem_OpenApplicationFolder.Header", "Open application folder")
                    resxFileWriter.AddResource("MenuItem_LicenseInfo.Header", "Show license related information")
                    ' The same text "Sorted in Lists" is stored under two different keys, this
                    ' menu header and the InListenSortiert title. Each key still needs its own
                    ' entry.
                    resxFileWriter.AddResource("MenuItem_ViewSortedLists.Header", "Sorted in Lists")

                    resxFileWriter.AddResource("DocumentContent_OrderedBySets.Title", "Ordered by Sets")
                    resxFileWriter.AddResource("DocumentContent_OrderedByFile.Title", "Ordered by Files")
                    resxFileWriter.AddResource("DocumentContent_FeaturesAndOperation.Title", "Features and Operations")
                    resxFileWriter.AddResource("DocumentContent_Prüfplan.Title", "ESF")
                    resxFileWriter.AddResource("DocumentContent_ESFMatchCAD.Title", "ESF match CAD")
                    resxFileWriter.AddResource("DocumentContent_InListenSortiert.Title", "Sorted in Lists")
                    resxFileWriter.AddResource("LayoutDocument_CSVFeatures.Title", "CSV List")

                    resxFileWriter.AddResource("DocumentContent_ErrorWarningMessage.Title", "Error List")
                    resxFileWriter.AddResource("DocumentContent_Alignment.Title", "Alignment")
                    resxFileWriter.AddResource("DocumentContent_Einstellpunkte.Title", "Fixturing Points")
                    resxFileWriter.AddResource("DocumentContent_Normteile.Title", "Standard Parts")
                    resxFileWriter.AddResource("DocumentContent_FilterBitOnLayerPane.Title", "Filter Layer Bit")
                    resxFileWriter.AddResource("LayoutDocument_OrderedByLayer.Title", "Ordered By Layer")
                    resxFileWriter.AddResource("Kopfdaten.Title", "Header Data")
                    resxFileWriter.AddResource("CSVDateiKopfdaten.Title", "CSV File Header Data")
                    resxFileWriter.AddResource("CSVDateiUndefiniertesSet.Title", "Not defined")

                    resxFileWriter.AddResource("LayoutDocument_MissingReferenceFeaturesOnOPR.Title", "Incomplete OPR")
                    resxFileWriter.AddResource("Window_MissingReferenceFeaturesInOPRCommands.Title", "Missing reference features on OPR statements")

                    resxFileWriter.AddResource("AddNewStandardPart.Title", "Add new standard part")
                    resxFileWriter.AddResource("EditExistingStandardPart.Title", "Edit existing standard part")

                    resxFileWriter.AddResource("CommonDialog_OpenINSFile", "Import INS file")
                    resxFileWriter.AddResource("Öffnen_ToolStripButton_Text", "Open CSV (DCA3) file")
                    resxFileWriter.AddResource("Öffnen_XLSX_Files.Title", "Open XLSX file")
                    resxFileWriter.AddResource("Öffnen_AlterDatenstand_Text", "Open old CSV (DCA3) file")
                    resxFileWriter.AddResource("Öffnen_NeuerDatenstand_Text", "Open new CSV (DCA3) file")

                    ' English dialog filter and library texts. As in German, the filter values
                    ' hold only the description part.
                    resxFileWriter.AddResource("CommonDialog_CSV_Filter", "CSV file")
                    resxFileWriter.AddResource("CommonDialog_Normteil_Filter", "Standard Parts")
                    resxFileWriter.AddResource("CommonDialog_OpenNormteil", "Open Standard Part Library")
                    resxFileWriter.AddResource("CommonDialog_SaveNormteil", "Save Standard Part Library")

                    resxFileWriter.AddResource("Öffnen_ToolStripButton_ToolTipText", "Imports a CSV (DCA3) file")
                    resxFileWriter.AddResource("Button_PCDVisible.ToolTipText", "Switch PC-DMIS to visible")
                    resxFileWriter.AddResource("Deutsch_ToolStripMenuItem_Text", "German")
                    resxFileWriter.AddResource("Englisch_ToolStripMenuItem_Text", "English")
                    resxFileWriter.AddResource("Sprache_Auswählen.ToolTip", "Select language")

                    resxFileWriter.AddResource("Sichtbar_ToolStripMenuItem_Text", "Visible")
                    resxFileWriter.AddResource("Sichtbar_ToolStripMenuItem_ToolTipText", "PC-DMIS is visible during import (slow)")
                    resxFileWriter.AddResource("Unsichtbar_ToolStripMenuItem_Text", "Invisible")
                    resxFileWriter.AddResource("Unsichtbar_ToolStripMenuItem_ToolTipText", "PC-DMIS is invisible during import (fast)")
                    ' The English toggle tooltips phrase the second line as check/uncheck, which
                    ' matches a toggle button whose pressed state reflects visibility.
                    resxFileWriter.AddResource("VisibleEinAus_NowPCDIsInVisible_ToolTipText", "Now PC-DMIS is invisible during feature import (fast)" & vbCrLf & "Check this button to make PC-DMIS visible")
                    resxFileWriter.AddResource("VisibleEinAus_NowPCDIsVisible_ToolTipText", "Now PC-DMIS is visible during feature import (slow)" & vbCrLf & "Uncheck this button to make PC-DMIS invisible")

                    resxFileWriter.AddResource("Button_HealPP.ToolTipText", "Heals the part program after an external XML Import")
                    resxFileWriter.AddResource("Button_CreateGroups.ToolTipText", "Adds group commands to the part program")
                    resxFileWriter.AddResource("Button_DeleteGroups.ToolTipText", "Removes all group commands from the part program")
                    resxFileWriter.AddResource("Button_ExpandGroups.ToolTipText", "Expand all group commands")
                    resxFileWriter.AddResource("Button_CollapseGroups.ToolTipText", "Collapse all group commands")
                    resxFileWriter.AddResource("Button_WritePCDCommands.ToolTipText", "Automation Import to PC-DMIS")
                    resxFileWriter.AddResource("Button_WriteXML.ToolTipText", "Export to XML file")

                    resxFileWriter.AddResource("Button_WriteIP.ToolTipText", "Write Features and Operations as 'PO' Vector Points to the part program")
                    resxFileWriter.AddResource("Button_WriteSortedFeatures.ToolTipText", "Write Features and Operations in the 'PO' Vector Points order")
                    resxFileWriter.AddResource("Button_SelectByLikeOperator.ToolTipText", "Select using the Like-Operator")
                    resxFileWriter.AddResource("Button_StandardPart.ToolTipText", "Select Standardpart")

                    resxFileWriter.AddResource("Button_VerifyAll.ToolTipText", "Verify all CSV features")
                    resxFileWriter.AddResource("Button_ÜberprüfenAller.ToolTipText", "Verify all")
                    resxFileWriter.AddResource("ComboBox_ShowBySide.ToolTip", "Show features by car side")
                    resxFileWriter.AddResource("ComboBoxItem_ShowAll.ToolTip", "Show features from both car sides")
                    resxFileWriter.AddResource("ComboBoxItem_ShowLeft.ToolTip", "Only show features from the left car side (-Y)")
                    resxFileWriter.AddResource("ComboBoxItem_ShowRight.ToolTip", "Only show features from the right car side (+Y)")

                    resxFileWriter.AddResource("ComboPCDLabelsItem1AmProgrammende", "End of program")

                    ' The English startup license message. The parallel German text mentions the
                    ' dongle, while this one names only the license option.
                    resxFileWriter.AddResource("TheLicenseIsMissing", "The license option 'MTA Converter' is missing. Without this option the CSV-Converter can not get used.")
                    resxFileWriter.AddResource("msgOperationNotAllowedWithoutMTALicense", "The license option 'MTA Converter' is missing. Without this option the operation can not get executed.")
                    resxFileWriter.AddResource("msgDongleOptionMTAIsMissing", "License option 'MTA Converter' is missing")
                    resxFileWriter.AddResource("TheApplicationWillNotLaunch", "The application will not launch.")
                    resxFileWriter.AddResource("MessageBox.ApplicationWillRestart.Caption", "Application will restart.")
                    resxFileWriter.AddResource("MessageBox.ApplicationWillRestart.Message", "The application will restart now.")
                    resxFileWriter.AddResource("MessageBox.Caption_RPSAlignmentExists", "RPS alignment exists already!")
                    ' Here the message is split into three lines by vbCrLf, one more than the
                    ' German value. Line layout can therefore vary per language without affecting
                    ' the key.
                    resxFileWriter.AddResource("MessageBox.Text_RPSAlignmentExists", "The part program has already a RPS alignment named 'WKS'." & vbCrLf & vbCrLf & "It's not possible to write a PRS alignment to a part program" & vbCrLf & "where it exists already.")
                    resxFileWriter.AddResource("MessageBox.Caption_ErrorSelectionRPSAlignment", "Error in Selection for RPS Alignment")
                    resxFileWriter.AddResource("MessageBox.Text_ErrorSelectionRPSAlignment_1", "These features are selected to create an PRS alignment")
                    resxFileWriter.AddResource("MessageBox.Text_ErrorSelectionRPSAlignment_2", "but already exists in the part program.")

                    ' English counterparts of the single-word fragments: "Row" and "of".
                    resxFileWriter.AddResource("MessageBox.Zeile", "Row")
                    resxFileWriter.AddResource("Message_Of", "of")

                    resxFileWriter.AddResource("QDASKField.ToolTip", "QDAS K-Fields")

                ' Czech branch under the code "cz", again with the same key list and order as the
                ' other two.
                Case "cz" ''' Tschechisch Sprache
                    ' MakeRESX_cz is the Czech output target.
                    resxFileWriter = New System.Resources.ResXResourceWriter(MakeRESX_cz)

                    resxFileWriter.AddResource("frmMainText", "CSV Konvertor")
                    resxFileWriter.AddResource("MenuItem_View.Header", "Zobrazení")
                    resxFileWriter.AddResource("MenuItem_ViewESFs.Header", "Zobrazit ESF")
                    resxFileWriter.AddResource("MenuItem_ViewMeasurementRoutine.Header", "Měřicí program")
                    resxFileWriter.AddResource("LizenzInformationen.Header", "licence")
                    ' A few Czech values are identical to the English ones. The key must still be
                    ' present so the Czech file holds an entry for it.
                    resxFileWriter.AddResource("MenuItem_FilterLayerBits.Header", "Layer bit filter")
                    resxFileWriter.AddResource("MenuItem_SectionCutPlanes.Header", "Roviny řezu řezu")
                    resxFileWriter.AddResource("MenuItem_ProductStructure.Header", "Struktura produktu")
                    resxFileWriter.AddResource("MenuItem_Logfile.Header", "Otevřít soubor log")
                    resxFileWriter.AddResource("MenuItem_OpenApplicationFolder.Header", "Otevřete složku aplikace")
                    resxFileWriter.AddResource("MenuItem_LicenseInfo.Header", "Zobrazit informace o licenci")
                    resxFileWriter.AddResource("MenuItem_ViewSortedLists.Header", "Řadit v seznamech")

                    resxFileWriter.AddResource("DocumentContent_OrderedBySets.Title", "Řadit dle sad")
                    resxFileWriter.AddResource("DocumentContent_OrderedByFile.Title", "Řadit dle souborů")
                    resxFileWriter.AddResource("DocumentContent_FeaturesAndOperation.Title", "Prvky a operace")
                    resxFileWriter.AddResource("DocumentContent_Prüfplan.Title", "ESF")
                    resxFileWriter.AddResource("DocumentContent_ESFMatchCAD.Title", "ESF match CAD")
                    resxFileWriter.AddResource("DocumentContent_InListenSortiert.Title", "Řadit v seznamech")
                    resxFileWriter.AddResource("LayoutDocument_CSVFeatures.Title", "Seznam CSV")
                    resxFileWriter.AddResource("DocumentContent_ErrorWarningMessage.Title", "Seznam chyb")
                    resxFileWriter.AddResource("DocumentContent_Alignment.Title", "Vyrovnání")
                    resxFileWriter.AddResource("DocumentContent_Einstellpunkte.Title", "Nastavovací body")
                    resxFileWriter.AddResource("DocumentContent_Normteile.Title", "Standardní díly")
                    resxFileWriter.AddResource("DocumentContent_FilterBitOnLayerPane.Title", "Filter Layer Bit")
                    resxFileWriter.AddResource("LayoutDocument_OrderedByLayer.Title", "Řadit podle vrstev")
                    resxFileWriter.AddResource("Kopfdaten.Title", "Údaje hlavičky")
                    resxFileWriter.AddResource("CSVDateiKopfdaten.Title", "Údaje hlavičky souboru CSV")
                    resxFileWriter.AddResource("CSVDateiUndefiniertesSet.Title", "Není definováno")

                    resxFileWriter.AddResource("LayoutDocument_MissingReferenceFeaturesOnOPR.Title", "Nekompletní OPR")
                    resxFileWriter.AddResource("Window_MissingReferenceFeaturesInOPRCommands.Title", "Chybí referenční prvek v příkazech OPR")
                    '''18.10.2017
                    resxFileWriter.AddResource("AddNewStandardPart.Title", "Přidat nový standardní díl")
                    resxFileWriter.AddResource("EditExistingStandardPart.Title", "Editovat standardní díl")

                    resxFileWriter.AddResource("CommonDialog_OpenINSFile", "Import souboru INS")
                    resxFileWriter.AddResource("Öffnen_ToolStripButton_Text", "Otevřít soubor CSV (DCA3)")
                    resxFileWriter.AddResource("Öffnen_XLSX_Files.Title", "Otevřít soubor XLSX")
                    resxFileWriter.AddResource("Öffnen_AlterDatenstand_Text", "Otevřít starý soubor CSV (DCA3)")
                    resxFileWriter.AddResource("Öffnen_NeuerDatenstand_Text", "Otevřít nový soubor CSV (DCA3)")

                    resxFileWriter.AddResource("CommonDialog_CSV_Filter", "CSV soubor")
                    resxFileWriter.AddResource("CommonDialog_Normteil_Filter", "Standardní díly")

                    resxFileWriter.AddResource("CommonDialog_OpenNormteil", "Otevřít knihovnu standardních dílů")
                    resxFileWriter.AddResource("CommonDialog_SaveNormteil", "Uložit knihovnu standardních dílů")

                    resxFileWriter.AddResource("Öffnen_ToolStripButton_ToolTipText", "Import souboru CSV (DCA3)")
                    resxFileWriter.AddResource("Button_PCDVisible.ToolTipText", "Přepnout PC-DMIS na viditelný")
                    resxFileWriter.AddResource("Deutsch_ToolStripMenuItem_Text", "Němčina")
                    resxFileWriter.AddResource("Englisch_ToolStripMenuItem_Text", "Angličtina")
                    resxFileWriter.AddResource("Sprache_Auswählen.ToolTip", "Výběr jazyka")

                    resxFileWriter.AddResource("Sichtbar_ToolStripMenuItem_Text", "Viditelný")
                    resxFileWriter.AddResource("Sichtbar_ToolStripMenuItem_ToolTipText", "PC-DMIS je během importu viditelný (pomalé)")
                    resxFileWriter.AddResource("Unsichtbar_ToolStripMenuItem_Text", "Neviditelný")
                    resxFileWriter.AddResource("Unsichtbar_ToolStripMenuItem_ToolTipText", "PC-DMIS je během importu neviditelný (rychlejší)")
                    ' The Czech toggle tooltips also use vbCrLf, giving the same two-line layout
                    ' as the other languages.
                    resxFileWriter.AddResource("VisibleEinAus_NowPCDIsInVisible_ToolTipText", "Nyní je PC-DMIS během importu prvků neviditelný (rychlejší)" & vbCrLf & "Zaškrtněte toto tlačítko, aby byl PC-DMIS viditelný")
                    resxFileWriter.AddResource("VisibleEinAus_NowPCDIsVisible_ToolTipText", "Nyní je PC-DMIS během importu prvků viditelný (pomalé)" & vbCrLf & "Zrušte zaškrtnutí tohoto tlačítka, aby byl PC-DMIS neviditelný")

                    resxFileWriter.AddResource("Button_HealPP.ToolTipText", "Léčí měřící program po externím importu XML")
                    resxFileWriter.AddResource("Button_CreateGroups.ToolTipText", "Přidá příkaz seskupení do měřícího programu")
                    resxFileWriter.AddResource("Button_DeleteGroups.ToolTipText", "Odstraní všechny příkazy seskupení z měřícího programu")
                    resxFileWriter.AddResource("Button_ExpandGroups.ToolTipText", "Rozbalí všechny skupiny")
                    resxFileWriter.AddResource("Button_CollapseGroups.ToolTipText", "Sbalí všechny skupiny")
                    resxFileWriter.AddResource("Button_WritePCDCommands.ToolTipText", "Automatický import do PC-DMIS")
                    resxFileWriter.AddResource("Button_WriteXML.ToolTipText", "Export do souboru XML")

                    resxFileWriter.AddResource("Button_WriteIP.ToolTipText", "Zapsat prvky a operace jako vektorové 'PO' body do měřícho programu")
                    resxFileWriter.AddResource("Button_WriteSortedFeatures.ToolTipText", "Zapsat prvky a operace v pořadí vektorových 'PO' bodů")
                    resxFileWriter.AddResource("Button_SelectByLikeOperator.ToolTipText", "Vybrat použitím Like-Operator")
                    resxFileWriter.AddResource("Button_StandardPart.ToolTipText", "Výběr standardního dílu")

                    resxFileWriter.AddResource("Button_VerifyAll.ToolTipText", "Ověřit všechny prvky CSV")
                    resxFileWriter.AddResource("Button_ÜberprüfenAller.ToolTipText", "Ověřte vše")
                    resxFileWriter.AddResource("ComboBox_ShowBySide.ToolTip", "Ukázat prvky dle strany auta")
                    resxFileWriter.AddResource("ComboBoxItem_ShowAll.ToolTip", "Ukázat prvky z obou stran auta")
                    resxFileWriter.AddResource("ComboBoxItem_ShowLeft.ToolTip", "Zobrazit pouze funkce z levé strany vozu (-Y)")
                    resxFileWriter.AddResource("ComboBoxItem_ShowRight.ToolTip", "Zobrazit pouze prvky z pravé strany vozu (+Y)")

                    resxFileWriter.AddResource("ComboPCDLabelsItem1AmProgrammende", "Konec programu")

                    resxFileWriter.AddResource("TheLicenseIsMissing", "Chybí licence 'MTA Converter'. Bez této volby nelze používat konvertor CSV.")
                    resxFileWriter.AddResource("msgOperationNotAllowedWithoutMTALicense", "Možnost licence 'MTA Converter' chybí. Bez této možnosti nelze operaci provést.")
                    resxFileWriter.AddResource("msgDongleOptionMTAIsMissing", "Možnost licence 'MTA Converter' chybí")
                    resxFileWriter.AddResource("TheApplicationWillNotLaunch", "Aplikace se nespustí.")
                    resxFileWriter.AddResource("MessageBox.ApplicationWillRestart.Caption", "Aplikace se restartuje.")
                    resxFileWriter.AddResource("MessageBox.ApplicationWillRestart.Message", "Aplikace se nyní restartuje.")
                    resxFileWriter.AddResource("MessageBox.Caption_RPSAlignmentExists", "RPS vyrovnání již existuje!")
                    ' The Czech text uses the same three-line layout as the English one, with an
                    ' empty line after the first sentence.
                    resxFileWriter.AddResource("MessageBox.Text_RPSAlignmentExists", "Měřící program již obsahuje RPS vyrovnání s názvem 'WKS'." & vbCrLf & vbCrLf & "Není možné zapsat RPS vyrovnání do měřícho programu," & vbCrLf & "protože již existuje.")
                    resxFileWriter.AddResource("MessageBox.Caption_ErrorSelectionRPSAlignment", "Chyba ve výběru pro RPS vyrovnání")
                    ' The Czech first half ends with a comma and the second half starts with
                    ' "ale", so the split sentence reads as one when joined around the inserted
                    ' content.
                    resxFileWriter.AddResource("MessageBox.Text_ErrorSelectionRPSAlignment_1", "Tyto prvky jsou vybrány pro vytvoření RSP vyrovnání,")
                    resxFileWriter.AddResource("MessageBox.Text_ErrorSelectionRPSAlignment_2", "ale již existují v měřícím programu.")

                    ' Czech single-word fragments, again without placeholders.
                    resxFileWriter.AddResource("MessageBox.Zeile", "Řada")
                    resxFileWriter.AddResource("Message_Of", "z")

                    resxFileWriter.AddResource("QDASKField.ToolTip", "QDAS K-pole")
            End Select

            ' ============================== Hier aus Container Form  Click Button ==============================
            Localize_Hauptaktivitäten(resxFileWriter, curLanguage)
            '39
            Localize_UserControl_ErrorWarningMessageTab(resxFileWriter, curLanguage)
            '40
            Localize_UserControl_FeaturesThatCouldNotBeWritten(resxFileWriter, curLanguage)
            '41
            Localize_UserControl_ErrorWarningMessage(resxFileWriter, curLanguage)
            '46
            Localize_UserControl_CSVFeature(resxFileWriter, curLanguage)
            '47
            Localize_UserControl_CSVFeaturesTreeByLayer(resxFileWriter, curLanguage)
            ' Each helper call from here on gets the writer that the Select Case opened and the
            ' same language code, so it can add its own translations. All their entries share one
            ' key space with the core strings added above.
            LocalizeTheSelectCSVFeaturesDGV_HeaderLinesToolTips(resxFileWriter, curLanguage)

            '50
            LocalizeSelectTheCSVFeaturesForm(resxFileWriter, curLanguage)

            '51
            LocalizeThePropertyGrid(resxFileWriter, curLanguage)
            ' A module-qualified call rather than a StringRes member; it receives the same writer
            ' object as the unqualified calls.
            Module_PropertyGrid.Localize_AudiplanProperties(resxFileWriter, curLanguage)

            '53
            LocalizeTheContextMenuStrips(resxFileWriter, curLanguage)

            ' SelectCSVFeatures_View.xaml
            '54
            LocalizeTheSelectCSVFeaturesDGV_CellsToolTips(resxFileWriter, curLanguage)

            '60
            LocalizeShowTheNotSupportedCSVCommands(resxFileWriter, curLanguage)

            '61
            LocalizeShowTheCSVCommandsThatFailedToImport(resxFileWriter, curLanguage)

            ''65
            LocalizeConnectToPCDMIS(resxFileWriter, curLanguage)
            '66
            Localize_PartProgramStrings_CSVConverter(resxFileWriter, curLanguage)

            ' Standard parts, the CSV feature view model and the failed-features window each add
            ' their strings to the same writer.
            Localize_TheStandardParts(resxFileWriter, curLanguage)
            Localize_ViewModel_CSVFeatures(resxFileWriter, curLanguage)
            Localize_Window_FeaturesThatFailed(resxFileWriter, curLanguage)


            ' Toolbar and PowerPoint automation strings, again written into the current language's
            ' file.
            Localize_ToolBar_Main(resxFileWriter, curLanguage)
            Localize_AutomationAccessToPowerPoint(resxFileWriter, curLanguage)

            ' Module
            Localize_Enumerations(resxFileWriter, curLanguage)

            'Start Local Save_As_Dialog
            Localize_SaveAsDialog_SelectFUMFile(resxFileWriter, curLanguage)
            ' Start MainPresenter
            Localize_DataGrid_FeaturesAndOperation(resxFileWriter, curLanguage)
            ' Alignment data-grid strings follow the features-and-operations grid, both on the
            ' same writer.
            Localize_DataGrid_Ausrichtungen(resxFileWriter, curLanguage)

            '#4989
            Module_LocalizeTaskDialog.Localize_RMEASTaskDialog(resxFileWriter, curLanguage)
            ' The task-dialog modules add their localized texts here. Each must run before Close,
            ' because after the writer is closed it accepts no more entries.
            Module_LocalizeTaskDialog.Localize_FeatureAlreadsExistsTaskDialog(resxFileWriter, curLanguage)
            'End 4989

            ' 3396
            Module_RMEASCircularTaskDialog.Localize_RMEASCircularTaskDialog(resxFileWriter, curLanguage)

            'Neu
            Module_RMEASFeatureMissingTaskDialog.Localize_RMEASFeatureMissingTaskDialog(resxFileWriter, curLanguage)

            '4992
            Module_NotAbleToWriteRMEASFeature.Localize_NotAbleToWriteRMEASFeatureTaskDialog(resxFileWriter, curLanguage)

            '2373 vom 24.07.2015
            Module_TaskDialog_UnsupportedFeatures.Localize_TaskDialog_UnsupportedLaserFeatures(resxFileWriter, curLanguage)

            '20481 add method Geometry.IsLaserPoint
            Module_TaskDialog_UnsupportedFeatures.Localize_TaskDialog_UnsupportedTaktilSpaghettiCodedFeatures(resxFileWriter, curLanguage)

            '19034 - Überprüfen VertikalAcht
            Module_TaskDialog_UnsupportedFeatures.Localize_TaskDialog_UnsupportedStandardPartsFound(resxFileWriter, curLanguage)

            '20541 - Entfernen des Sonderbehandlung für Bezugskreise.
            Module_TaskDialog_UnsupportedFeatures.Localize_TaskDialog_UnsupportedBKFeatures(resxFileWriter, curLanguage)

            'Part 1 : Implementieren des Messplan-Baums. Für dieses Element muss ein Messplan erzeugt werden
            Module_TaskDialog_UnsupportedFeatures.Localize_TaskDialog_UnsupportedFeaturesForFlipOperation(resxFileWriter, curLanguage)

            'Part 3-4 : Baugruppe "Farborganisator" nur als Info-Item ausgeben.
            Module_TaskDialog_UnsupportedFeatures.Localize_TaskDialog_DimensionsAboveFeatures(resxFileWriter, curLanguage)

            ' Dialog strings for opening files or folders from two different modules, both writing
            ' to this writer.
            Module_TaskDialogs.Localize_TaskDialog_OpenIXVIVANIppFileOrFolder(resxFileWriter, curLanguage)
            Module_Dialogs.Localize_IppDmsFileOpen(resxFileWriter, curLanguage)

            '20.03.17
            ViewModel.Localize_TaskDialog_CreateInspectionFilesComment.CreateInstance(resxFileWriter, curLanguage)
            ' CreateInstance is called as a statement on these ViewModel types with the writer and
            ' language code, so any returned instance is not kept here.
            ViewModel.Localize_TaskDialog_UpdateInspectionFilesComment.CreateInstance(resxFileWriter, curLanguage)
            ViewModel.Localize_TaskDialog_ExportXYZ.CreateInstance(resxFileWriter, curLanguage)
            ' Strings grouped under the PC-DMIS localization module are added to the same file.
            Module_LocalizationPCDMIS.Localize_PCDMIS(resxFileWriter, curLanguage)

            ' Strings for writing selected items to a CSV file.
            Localize_WriteSelectedToCSVFile(resxFileWriter, curLanguage)

            ' Module_Enumerations.Localize_Enumerations is a separate call site from the
            ' unqualified Localize_Enumerations earlier. Which member the unqualified name binds
            ' to depends on StringRes and the imported namespaces.
            Module_TaskDialog_IPDDefaults.Localize_TaskDialog(resxFileWriter, curLanguage)
            Module_Enumerations.Localize_Enumerations(resxFileWriter, curLanguage)
            Module_Mappen.Localize_Mappen(resxFileWriter, curLanguage)

            ' Button strings join the same output before the Module_Localize groups.
            Localize_Buttons(resxFileWriter, curLanguage)

            ''#4997
            Module_Localize.Localize_Header(resxFileWriter, curLanguage)
            ' Module_Localize adds header, title, message-box and text groups in four separate
            ' calls, all into the same writer.
            Module_Localize.Localize_Title(resxFileWriter, curLanguage)
            Module_Localize.Localize_MessageBox(resxFileWriter, curLanguage)
            Module_Localize.Localize_Text(resxFileWriter, curLanguage)

            ' Dies sollte die letzte Zeile im Code sein
            ValidationErrorMessages.Create(resxFileWriter, curLanguage)
            ' Validation and error/warning message sets are the last entries added. Nothing may be
            ' added after the Close that follows.
            ErrorsWarningsMessages.Create(resxFileWriter, curLanguage)
            ' ResXResourceWriter.Close generates the resource XML if Generate has not run yet and
            ' releases the target. After that AddResource throws InvalidOperationException, which
            ' is why every helper call has to come first. There is no Try/Finally, so an exception
            ' in any earlier call leaves the method before this line and the writer is not closed.
            resxFileWriter.Close()

        End Sub

    #End Region

    End Class

End Namespace
