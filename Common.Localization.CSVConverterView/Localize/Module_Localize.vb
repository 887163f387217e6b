Imports System.Resources

Namespace Localize
    ''' <summary>
    ''' Writes the header, title, message box and text entries that the Localize_Header,
    ''' Localize_Title, Localize_MessageBox, Localize_Message, Localize_Text, Localize_Label and
    ''' Localize_Filter sections read and that no other helper writes. Only "de", "gb" and "cz" are
    ''' handled, like the other helpers.
    ''' </summary>
    Friend Module Module_Localize
        ''' <summary>
        ''' Adds the twelve ".Header" string entries for one language to w, each as a name with a
        ''' plain string value. Nothing is read back or checked here. w must still be open and not
        ''' yet generated, because a ResXResourceWriter throws InvalidOperationException on
        ''' AddResource after Generate or Close. The same w may also take the other Localize_
        ''' methods' entries before it is generated.
        ''' </summary>
        Public Sub Localize_Header(ByVal w As ResXResourceWriter, ByVal sLanguage As String)
            ' Codes are matched as whole strings against "de", "gb" and "cz" only. Any other value
            ' skips every branch, and the call returns with nothing written and no error. That
            ' includes the ISO names "en" and "cs", an empty string and Nothing. A Nothing w then
            ' goes unnoticed too, since no AddResource call is reached.
            Select Case sLanguage
                ' The three branches write the same names in the same order and differ only in the
                ' values. A name added to one branch and left out of the others is simply absent
                ' from w for those languages.
                Case "de"
                    w.AddResource("Expander_QualityCriteria.Header", "Qualitätskriterien")
                    w.AddResource("Expander_FeatureDescription.Header", "Elementbeschreibung")
                    w.AddResource("Expander_FeatureAttributes.Header", "Elementattribute")
                    w.AddResource("Expander_MeasurementStrategy.Header", "Messstrategie")
                    ' The whole string, prefix and ".Header" suffix included, is the resource
                    ' name, so a reader must ask for it exactly as written here.
                    w.AddResource("Groupbox_SelectProbeFile.Header", "Tasterdatei auswählen")
                    w.AddResource("MissingFeature.Header", "Fehlendes Element")
                    w.AddResource("Column_LineNumber.Header", "Zeile")
                    w.AddResource("Column_FileName.Header", "Dateiname")
                    w.AddResource("MenuItem_SelectAll.Header", "Alles auswählen")
                    ' The de and cz branches both give "Typ", yet each still writes its own entry,
                    ' because the branches share no values.
                    w.AddResource("Column_Type.Header", "Typ")
                    ' The token OPR is left untranslated in every branch and only the words around
                    ' it change. Word order may differ, as gb "OPR statement" against cz "Příkaz
                    ' OPR" shows.
                    w.AddResource("Column_OPRStatement.Header", "OPR Anweisung")
                    w.AddResource("Grouping_SectionCutPlaneNone.Header", "Keine Schnittebene")
                ' English texts sit under "gb", not an ISO code. A caller holding "en" must pass
                ' "gb" instead, or this call writes nothing.
                Case "gb"
                    w.AddResource("Expander_QualityCriteria.Header", "Quality criteria")
                    w.AddResource("Expander_FeatureDescription.Header", "Feature description")
                    w.AddResource("Expander_FeatureAttributes.Header", "Feature attributes")
                    w.AddResource("Expander_MeasurementStrategy.Header", "Measurement strategy")
                    w.AddResource("Groupbox_SelectProbeFile.Header", "Select probe file")
                    w.AddResource("MissingFeature.Header", "Missing feature")
                    w.AddResource("Column_LineNumber.Header", "Line")
                    w.AddResource("Column_FileName.Header", "File name")
                    w.AddResource("MenuItem_SelectAll.Header", "Select all")
                    w.AddResource("Column_Type.Header", "Type")
                    w.AddResource("Column_OPRStatement.Header", "OPR statement")
                    w.AddResource("Grouping_SectionCutPlaneNone.Header", "No section cut plane")
                ' Czech texts sit under "cz"; the ISO name "cs" would match no branch.
                Case "cz"
                    w.AddResource("Expander_QualityCriteria.Header", "Kritéria kvality")
                    w.AddResource("Expander_FeatureDescription.Header", "Popis prvku")
                    w.AddResource("Expander_FeatureAttributes.Header", "Atributy prvku")
                    w.AddResource("Expander_MeasurementStrategy.Header", "Strategie měření")
                    w.AddResource("Groupbox_SelectProbeFile.Header", "Vybrat soubor snímače")
                    w.AddResource("MissingFeature.Header", "Chybějící prvek")
                    w.AddResource("Column_LineNumber.Header", "Řádek")
                    w.AddResource("Column_FileName.Header", "Název souboru")
                    w.AddResource("MenuItem_SelectAll.Header", "Vybrat vše")
                    ' Same value as the de branch, but the entry is written separately, so editing
                    ' one language never touches the other.
                    w.AddResource("Column_Type.Header", "Typ")
                    w.AddResource("Column_OPRStatement.Header", "Příkaz OPR")
                    w.AddResource("Grouping_SectionCutPlaneNone.Header", "Žádná rovina řezu")
            End Select
        End Sub

        ''' <summary>
        ''' Adds seven ".Title" entries and one ".Filter" entry for one language. It has the same
        ''' writer precondition and the same language matching as Localize_Header, so an unknown
        ''' code writes nothing. Because the filter entry is written here, a caller that skips this
        ''' method also gets no "TxtAllFiles.Filter" in w.
        ''' </summary>
        Public Sub Localize_Title(ByVal w As ResXResourceWriter, ByVal sLanguage As String)
            Select Case sLanguage
                Case "de"
                    ' The name keeps its German stem in every branch and only the value is
                    ' translated, e.g. gb "Properties" and cz "Vlastnosti".
                    w.AddResource("Eigenschaften.Title", "Eigenschaften")
                    w.AddResource("MeasuredFeatures.Title", "Gemessene Elemente")
                    w.AddResource("Normteil.Title", "Normteil")
                    w.AddResource("SelectFileToPrint.Title", "Datei zum Drucken auswählen")
                    w.AddResource("ErrorAndWarnings.Title", "Fehler und Warnungen")
                    ' The format names in parentheses stay identical across branches while the
                    ' word order changes per language. Compare gb "Open CSV (DCA3) file" with cz
                    ' "Otevřít soubor CSV (DCA3)".
                    w.AddResource("OpenCSVFile_DCA3.Title", "CSV (DCA3) Datei öffnen")
                    w.AddResource("OpenCSVFile_BMWIPP.Title", "CSV (BMW IPP) Datei öffnen")
                    ' The value has the description|pattern layout of a file dialog Filter string.
                    ' The text before the bar is what the user reads, and "*.*" after it is the
                    ' wildcard. Each branch translates only the left side. The bar and the pattern
                    ' must stay exactly as they are, because an extra or missing bar changes how
                    ' such a filter string is split into pairs.
                    w.AddResource("TxtAllFiles.Filter", "Alle Dateien (*.*)|*.*")
                Case "gb"
                    w.AddResource("Eigenschaften.Title", "Properties")
                    w.AddResource("MeasuredFeatures.Title", "Measured features")
                    w.AddResource("Normteil.Title", "Standard part")
                    w.AddResource("SelectFileToPrint.Title", "Select file to print")
                    w.AddResource("ErrorAndWarnings.Title", "Errors and warnings")
                    w.AddResource("OpenCSVFile_DCA3.Title", "Open CSV (DCA3) file")
                    w.AddResource("OpenCSVFile_BMWIPP.Title", "Open CSV (BMW IPP) file")
                    w.AddResource("TxtAllFiles.Filter", "All files (*.*)|*.*")
                Case "cz"
                    w.AddResource("Eigenschaften.Title", "Vlastnosti")
                    w.AddResource("MeasuredFeatures.Title", "Měřené prvky")
                    w.AddResource("Normteil.Title", "Standardní díl")
                    w.AddResource("SelectFileToPrint.Title", "Vybrat soubor k tisku")
                    w.AddResource("ErrorAndWarnings.Title", "Chyby a varování")
                    w.AddResource("OpenCSVFile_DCA3.Title", "Otevřít soubor CSV (DCA3)")
                    w.AddResource("OpenCSVFile_BMWIPP.Title", "Otevřít soubor CSV (BMW IPP)")
                    ' The cz value keeps the same "|*.*" tail as the other two branches; only the
                    ' description before the bar differs.
                    w.AddResource("TxtAllFiles.Filter", "Všechny soubory (*.*)|*.*")
            End Select
        End Sub

        ''' <summary>
        ''' Adds 24 entries per language. Ten stems come as ".Message" and ".Caption" pairs, two
        ''' stems have a ".Message" only, and the last two entries are the
        ''' "msgMismatchInNumbersOfMSTParameters" fragments. The message-only stems have no caption
        ''' in any branch, so a reader asking for one gets no text from this method.
        ''' </summary>
        Public Sub Localize_MessageBox(ByVal w As ResXResourceWriter, ByVal sLanguage As String)
            Select Case sLanguage
                Case "de"
                    ' The MTA and IXVIVAN captions have equal text in each branch but are separate
                    ' names, so changing one leaves the other as it was.
                    w.AddResource("MTALicenseIsMissing.Message", "Die Lizenz für MTA fehlt.")
                    w.AddResource("MTALicenseIsMissing.Caption", "Lizenz fehlt")
                    w.AddResource("IXVIVANLicenseIsMissing.Message", "Die Lizenz für IXVIVAN fehlt.")
                    w.AddResource("IXVIVANLicenseIsMissing.Caption", "Lizenz fehlt")
                    w.AddResource("CloseApplication.Message", "Möchten Sie die Anwendung beenden?")
                    w.AddResource("CloseApplication.Caption", "Anwendung beenden")
                    w.AddResource("ApplicationIsRunningAlready.Message", "Die Anwendung läuft bereits.")
                    w.AddResource("ApplicationIsRunningAlready.Caption", "Anwendung läuft bereits")
                    ' The "AsWritten" and "Update" stems share one caption text per language, yet
                    ' each is its own name and is read on its own.
                    w.AddResource("DefaultStandardPartFileAsWritten.Message", "Die Standard-Normteildatei wurde geschrieben.")
                    w.AddResource("DefaultStandardPartFileAsWritten.Caption", "Standard-Normteildatei")
                    w.AddResource("DefaultStandardPartFileUpdate.Message", "Die Standard-Normteildatei wurde aktualisiert.")
                    w.AddResource("DefaultStandardPartFileUpdate.Caption", "Standard-Normteildatei")
                    w.AddResource("SuccessfullyExportedToCSV.Message", "Erfolgreich in die CSV-Datei exportiert.")
                    w.AddResource("SuccessfullyExportedToCSV.Caption", "Export CSV")
                    w.AddResource("SelectedFileDoesNotMatchGenericSpecifications.Message", "Die ausgewählte Datei entspricht nicht den allgemeinen Vorgaben.")
                    w.AddResource("ProductStructureFileIsMissing.Message", "Die Produktstrukturdatei fehlt.")
                    w.AddResource("ProductStructureFileIsMissing.Caption", "Produktstruktur")
                    w.AddResource("DeleteMarkedFeatures.Message", "Möchten Sie die markierten Elemente löschen?")
                    w.AddResource("DeleteMarkedFeatures.Caption", "Markierte Elemente löschen")
                    ' Holds the same texts as the SuccessfullyExportedToCSV pair under another
                    ' stem, in all three branches. The two pairs are independent entries, so
                    ' keeping them alike means editing both.
                    w.AddResource("Message_SuccessfullyExportedToCSV.Message", "Erfolgreich in die CSV-Datei exportiert.")
                    w.AddResource("Message_SuccessfullyExportedToCSV.Caption", "Export CSV")
                    ' w stores names exactly as given, so the reader must use this name character
                    ' for character, its "Messagbox" prefix included. The quoted 'PO' token stays
                    ' untranslated in every branch.
                    w.AddResource("Messagbox_FeatureWithPOPointIsAlreadyPresentInMR.Message", "Das Element mit 'PO' Vektorpunkt ist bereits im Messprogramm vorhanden.")
                    ' Text1 and Text2 are fragments with no trailing space or punctuation. For
                    ' example, gb gives "Mismatch in the number of parameters: MST" and "in line",
                    ' so whatever joins them must supply spacing and anything placed between or
                    ' after them. Every translation keeps this two-part split with Text1 first, as
                    ' cz "Počet parametrů nesouhlasí: MST" and "na řádku" do.
                    w.AddResource("msgMismatchInNumbersOfMSTParameters.Text1", "Die Anzahl der Parameter stimmt nicht überein: MST")
                    w.AddResource("msgMismatchInNumbersOfMSTParameters.Text2", "in Zeile")
                Case "gb"
                    w.AddResource("MTALicenseIsMissing.Message", "The licence for MTA is missing.")
                    w.AddResource("MTALicenseIsMissing.Caption", "Licence missing")
                    w.AddResource("IXVIVANLicenseIsMissing.Message", "The licence for IXVIVAN is missing.")
                    w.AddResource("IXVIVANLicenseIsMissing.Caption", "Licence missing")
                    w.AddResource("CloseApplication.Message", "Do you want to close the application?")
                    w.AddResource("CloseApplication.Caption", "Close application")
                    w.AddResource("ApplicationIsRunningAlready.Message", "The application is already running.")
                    w.AddResource("ApplicationIsRunningAlready.Caption", "Application is already running")
                    w.AddResource("DefaultStandardPartFileAsWritten.Message", "The default standard part file has been written.")
                    w.AddResource("DefaultStandardPartFileAsWritten.Caption", "Default standard part file")
                    w.AddResource("DefaultStandardPartFileUpdate.Message", "The default standard part file has been updated.")
                    w.AddResource("DefaultStandardPartFileUpdate.Caption", "Default standard part file")
                    w.AddResource("SuccessfullyExportedToCSV.Message", "Successfully exported to the CSV file.")
                    w.AddResource("SuccessfullyExportedToCSV.Caption", "Export CSV")
                    w.AddResource("SelectedFileDoesNotMatchGenericSpecifications.Message", "The selected file does not match the generic specifications.")
                    w.AddResource("ProductStructureFileIsMissing.Message", "The product structure file is missing.")
                    w.AddResource("ProductStructureFileIsMissing.Caption", "Product structure")
                    w.AddResource("DeleteMarkedFeatures.Message", "Do you want to delete the marked features?")
                    w.AddResource("DeleteMarkedFeatures.Caption", "Delete marked features")
                    w.AddResource("Message_SuccessfullyExportedToCSV.Message", "Successfully exported to the CSV file.")
                    w.AddResource("Message_SuccessfullyExportedToCSV.Caption", "Export CSV")
                    w.AddResource("Messagbox_FeatureWithPOPointIsAlreadyPresentInMR.Message", "The feature with 'PO' vector point is already present in the measurement routine.")
                    w.AddResource("msgMismatchInNumbersOfMSTParameters.Text1", "Mismatch in the number of parameters: MST")
                    w.AddResource("msgMismatchInNumbersOfMSTParameters.Text2", "in line")
                Case "cz"
                    w.AddResource("MTALicenseIsMissing.Message", "Chybí licence pro MTA.")
                    w.AddResource("MTALicenseIsMissing.Caption", "Chybí licence")
                    w.AddResource("IXVIVANLicenseIsMissing.Message", "Chybí licence pro IXVIVAN.")
                    w.AddResource("IXVIVANLicenseIsMissing.Caption", "Chybí licence")
                    w.AddResource("CloseApplication.Message", "Chcete ukončit aplikaci?")
                    w.AddResource("CloseApplication.Caption", "Ukončit aplikaci")
                    w.AddResource("ApplicationIsRunningAlready.Message", "Aplikace již běží.")
                    w.AddResource("ApplicationIsRunningAlready.Caption", "Aplikace již běží")
                    w.AddResource("DefaultStandardPartFileAsWritten.Message", "Výchozí soubor standardních dílů byl zapsán.")
                    w.AddResource("DefaultStandardPartFileAsWritten.Caption", "Výchozí soubor standardních dílů")
                    w.AddResource("DefaultStandardPartFileUpdate.Message", "Výchozí soubor standardních dílů byl aktualizován.")
                    w.AddResource("DefaultStandardPartFileUpdate.Caption", "Výchozí soubor standardních dílů")
                    w.AddResource("SuccessfullyExportedToCSV.Message", "Úspěšně vyexportováno do souboru CSV.")
                    w.AddResource("SuccessfullyExportedToCSV.Caption", "Export CSV")
                    w.AddResource("SelectedFileDoesNotMatchGenericSpecifications.Message", "Vybraný soubor neodpovídá obecným specifikacím.")
                    w.AddResource("ProductStructureFileIsMissing.Message", "Chybí soubor struktury produktu.")
                    w.AddResource("ProductStructureFileIsMissing.Caption", "Struktura produktu")
                    w.AddResource("DeleteMarkedFeatures.Message", "Chcete smazat označené prvky?")
                    w.AddResource("DeleteMarkedFeatures.Caption", "Smazat označené prvky")
                    w.AddResource("Message_SuccessfullyExportedToCSV.Message", "Úspěšně vyexportováno do souboru CSV.")
                    w.AddResource("Message_SuccessfullyExportedToCSV.Caption", "Export CSV")
                    w.AddResource("Messagbox_FeatureWithPOPointIsAlreadyPresentInMR.Message", "Prvek s vektorovým bodem 'PO' již v měřicím programu existuje.")
                    w.AddResource("msgMismatchInNumbersOfMSTParameters.Text1", "Počet parametrů nesouhlasí: MST")
                    w.AddResource("msgMismatchInNumbersOfMSTParameters.Text2", "na řádku")
            End Select
        End Sub

        ''' <summary>
        ''' Adds 27 entries per language: 23 named with a ".Text" suffix and 4 with ".Content". The
        ''' suffix is part of the name, so "Filter.Content" and a "Filter.Text" would be different
        ''' keys. A reader asking with the wrong suffix gets nothing from this method.
        ''' </summary>
        Public Sub Localize_Text(ByVal w As ResXResourceWriter, ByVal sLanguage As String)
            Select Case sLanguage
                Case "de"
                    w.AddResource("UnDefiniert.Text", "Undefiniert")
                    ' Only the true value has an entry here. No branch of this method writes a
                    ' matching false text.
                    w.AddResource("Wahr.Text", "Wahr")
                    w.AddResource("ChangeFeaturesAll.Text", "Alle")
                    ' "XYZ" is the same in all three branches but is still written by each, since
                    ' a language without it would lack the name entirely.
                    w.AddResource("ChangeFeaturesXYZ.Text", "XYZ")
                    w.AddResource("ChangeFeaturesNoXYZ.Text", "Kein XYZ")
                    w.AddResource("ChangeFeaturesMissingFidesLine.Text", "Fehlende Fideszeile")
                    w.AddResource("ChangeFeaturesTolerance.Text", "Toleranz")
                    w.AddResource("ChangeFeaturesKField.Text", "K-Feld")
                    w.AddResource("ChangeFeaturesReportVector.Text", "Berichtsvektor")
                    w.AddResource("OlderFileStatus.Text", "Älterer Dateistand")
                    w.AddResource("NewerFileStatus.Text", "Neuerer Dateistand")
                    w.AddResource("CompareFiles.Text", "Dateien vergleichen")
                    w.AddResource("Anzahl.Text", "Anzahl")
                    w.AddResource("Suchen.Text", "Suchen")
                    w.AddResource("Laden.Text", "Laden")
                    w.AddResource("ReferencedFeaturesNotFound.Text", "Referenzierte Elemente nicht gefunden")
                    w.AddResource("VorhandeneNormteile.Text", "Vorhandene Normteile")
                    ' The name contains "ö" and is stored exactly as given. A reader must use the
                    ' same character; a spelling with "oe" names a different key.
                    w.AddResource("BenötigteNormteile.Text", "Benötigte Normteile")
                    w.AddResource("Thickness.Text", "Dicke")
                    w.AddResource("RadioButton_CreateNewMeasurementRoutine.Text", "Neues Messprogramm erstellen")
                    w.AddResource("RadioButton_AppendToActiveMeasurementRoutine.Text", "An aktives Messprogramm anhängen")
                    w.AddResource("Typ.Text", "Typ")
                    w.AddResource("Name.Text", "Name")
                    ' The four ".Content" entries come last in each branch. Their position among
                    ' the writes does not matter, because resource entries are looked up by name,
                    ' not by order.
                    w.AddResource("GruppiertNach.Content", "Gruppiert nach")
                    w.AddResource("Filter.Content", "Filter")
                    w.AddResource("Filtername.Content", "Filtername")
                    w.AddResource("CurrentFilter.Content", "Aktueller Filter")
                Case "gb"
                    w.AddResource("UnDefiniert.Text", "Undefined")
                    w.AddResource("Wahr.Text", "True")
                    w.AddResource("ChangeFeaturesAll.Text", "All")
                    w.AddResource("ChangeFeaturesXYZ.Text", "XYZ")
                    w.AddResource("ChangeFeaturesNoXYZ.Text", "No XYZ")
                    w.AddResource("ChangeFeaturesMissingFidesLine.Text", "Missing Fides line")
                    w.AddResource("ChangeFeaturesTolerance.Text", "Tolerance")
                    w.AddResource("ChangeFeaturesKField.Text", "K-field")
                    w.AddResource("ChangeFeaturesReportVector.Text", "Report vector")
                    w.AddResource("OlderFileStatus.Text", "Older file status")
                    w.AddResource("NewerFileStatus.Text", "Newer file status")
                    w.AddResource("CompareFiles.Text", "Compare files")
                    w.AddResource("Anzahl.Text", "Number")
                    w.AddResource("Suchen.Text", "Search")
                    w.AddResource("Laden.Text", "Load")
                    w.AddResource("ReferencedFeaturesNotFound.Text", "Referenced features not found")
                    w.AddResource("VorhandeneNormteile.Text", "Available standard parts")
                    w.AddResource("BenötigteNormteile.Text", "Required standard parts")
                    w.AddResource("Thickness.Text", "Thickness")
                    w.AddResource("RadioButton_CreateNewMeasurementRoutine.Text", "Create new measurement routine")
                    w.AddResource("RadioButton_AppendToActiveMeasurementRoutine.Text", "Append to active measurement routine")
                    w.AddResource("Typ.Text", "Type")
                    w.AddResource("Name.Text", "Name")
                    w.AddResource("GruppiertNach.Content", "Grouped by")
                    w.AddResource("Filter.Content", "Filter")
                    w.AddResource("Filtername.Content", "Filter name")
                    w.AddResource("CurrentFilter.Content", "Current filter")
                Case "cz"
                    w.AddResource("UnDefiniert.Text", "Nedefinováno")
                    w.AddResource("Wahr.Text", "Pravda")
                    w.AddResource("ChangeFeaturesAll.Text", "Vše")
                    w.AddResource("ChangeFeaturesXYZ.Text", "XYZ")
                    w.AddResource("ChangeFeaturesNoXYZ.Text", "Bez XYZ")
                    w.AddResource("ChangeFeaturesMissingFidesLine.Text", "Chybějící řádek Fides")
                    w.AddResource("ChangeFeaturesTolerance.Text", "Tolerance")
                    w.AddResource("ChangeFeaturesKField.Text", "K-pole")
                    w.AddResource("ChangeFeaturesReportVector.Text", "Vektor protokolu")
                    w.AddResource("OlderFileStatus.Text", "Starší stav souboru")
                    w.AddResource("NewerFileStatus.Text", "Novější stav souboru")
                    w.AddResource("CompareFiles.Text", "Porovnat soubory")
                    w.AddResource("Anzahl.Text", "Počet")
                    w.AddResource("Suchen.Text", "Hledat")
                    w.AddResource("Laden.Text", "Načíst")
                    w.AddResource("ReferencedFeaturesNotFound.Text", "Odkazované prvky nenalezeny")
                    w.AddResource("VorhandeneNormteile.Text", "Dostupné standardní díly")
                    w.AddResource("BenötigteNormteile.Text", "Potřebné standardní díly")
                    w.AddResource("Thickness.Text", "Tloušťka")
                    w.AddResource("RadioButton_CreateNewMeasurementRoutine.Text", "Vytvořit nový měřicí program")
                    w.AddResource("RadioButton_AppendToActiveMeasurementRoutine.Text", "Připojit k aktivnímu měřicímu programu")
                    w.AddResource("Typ.Text", "Typ")
                    ' "Name" keeps its text in gb but becomes "Název" in cz. An entry whose value
                    ' equals its stem is still written, because w holds only what is added to it.
                    w.AddResource("Name.Text", "Název")
                    w.AddResource("GruppiertNach.Content", "Seskupeno podle")
                    w.AddResource("Filter.Content", "Filtr")
                    w.AddResource("Filtername.Content", "Název filtru")
                    w.AddResource("CurrentFilter.Content", "Aktuální filtr")
            End Select
        End Sub
    End Module

    ''' <summary>
    ''' Writes the texts of the mapping view (file features matched to part program features) that
    ''' Localize_Label and Localize_ToolTip read.
    ''' </summary>
    Friend Module Module_Mappen
        ''' <summary>
        ''' Adds two ".Content" entries and one ".ToolTip" entry per language for the mapping view.
        ''' It has the same writer precondition as the other methods and writes nothing for an
        ''' unknown code. It sits in its own module, so it must be called on its own for w to hold
        ''' these three names.
        ''' </summary>
        Public Sub Localize_Mappen(ByVal w As ResXResourceWriter, ByVal sLanguage As String)
            Select Case sLanguage
                Case "de"
                    w.AddResource("ElementInMessprogramm.Content", "Element im Messprogramm")
                    w.AddResource("ElementInDatei.Content", "Element in der Datei")
                    ' The ".ToolTip" suffix makes this a separate key from any ".Content" or
                    ' ".Text" entry with the same stem.
                    w.AddResource("ButtonReset.ToolTip", "Abgleich zurücksetzen")
                Case "gb"
                    w.AddResource("ElementInMessprogramm.Content", "Feature in measurement routine")
                    w.AddResource("ElementInDatei.Content", "Feature in file")
                    w.AddResource("ButtonReset.ToolTip", "Reset mapping")
                Case "cz"
                    w.AddResource("ElementInMessprogramm.Content", "Prvek v měřicím programu")
                    w.AddResource("ElementInDatei.Content", "Prvek v souboru")
                    ' The cz branch ends the method; after it, as after an unmatched code, control
                    ' simply returns to the caller with w still open.
                    w.AddResource("ButtonReset.ToolTip", "Obnovit mapování")
            End Select
        End Sub
    End Module

    ''' <summary>
    ''' Writes the message boxes about the state of PC-DMIS that Localize_MessageBox reads.
    ''' </summary>
    Friend Module Module_LocalizationPCDMIS
        ''' <summary>
        ''' Adds three ".Message"/".Caption" pairs per language about the external measuring
        ''' program. Like the other methods, it writes nothing for a code other than "de", "gb" or
        ''' "cz". It also needs w not yet generated.
        ''' </summary>
        Public Sub Localize_PCDMIS(ByVal w As ResXResourceWriter, ByVal sLanguage As String)
            Select Case sLanguage
                Case "de"
                    w.AddResource("PCDMISMussGestartetWerden.Message", "PC-DMIS muss gestartet werden.")
                    ' The caption is the program's name and is the same in all three branches.
                    w.AddResource("PCDMISMussGestartetWerden.Caption", "PC-DMIS")
                    ' The value holds two sentences separated by a single space. Any break between
                    ' them is whatever this string contains, so the text is shown as one paragraph
                    ' unless the value itself changes.
                    w.AddResource("TasterDialogIstOffen.Message", "Der Tasterdialog in PC-DMIS ist offen. Bitte schließen Sie ihn.")
                    w.AddResource("TasterDialogIstOffen.Caption", "Tasterdialog ist offen")
                    ' Like "BenötigteNormteile.Text", this name contains "ö" and must be requested
                    ' with that exact character.
                    w.AddResource("MessprogrammWurdeGeöffnet.Message", "Das Messprogramm wurde geöffnet.")
                    w.AddResource("MessprogrammWurdeGeöffnet.Caption", "Messprogramm")
                Case "gb"
                    w.AddResource("PCDMISMussGestartetWerden.Message", "PC-DMIS must be started.")
                    w.AddResource("PCDMISMussGestartetWerden.Caption", "PC-DMIS")
                    w.AddResource("TasterDialogIstOffen.Message", "The probe dialog in PC-DMIS is open. Please close it.")
                    w.AddResource("TasterDialogIstOffen.Caption", "Probe dialog is open")
                    w.AddResource("MessprogrammWurdeGeöffnet.Message", "The measurement routine has been opened.")
                    w.AddResource("MessprogrammWurdeGeöffnet.Caption", "Measurement routine")
                Case "cz"
                    w.AddResource("PCDMISMussGestartetWerden.Message", "PC-DMIS musí být spuštěn.")
                    w.AddResource("PCDMISMussGestartetWerden.Caption", "PC-DMIS")
                    w.AddResource("TasterDialogIstOffen.Message", "Dialog snímače v PC-DMIS je otevřený. Zavřete jej prosím.")
                    w.AddResource("TasterDialogIstOffen.Caption", "Dialog snímače je otevřený")
                    w.AddResource("MessprogrammWurdeGeöffnet.Message", "Měřicí program byl otevřen.")
                    w.AddResource("MessprogrammWurdeGeöffnet.Caption", "Měřicí program")
            End Select
        End Sub
    End Module
End Namespace
