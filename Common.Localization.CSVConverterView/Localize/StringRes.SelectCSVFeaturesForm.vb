' Fills a resource writer with the user-interface text for a CSV feature selection form, in one of
' three languages. A single private method takes the writer and a language code and, through a
' Select Case, queues one fixed set of key/value pairs into it. The German, English and Czech
' branches each add the same 55 keys, so a lookup by key finds text whichever language was
' generated. Creating the writer and producing the .resx output from the queued entries happen
' outside this method, so the writer must still be open when this runs.
Namespace Localize

    Partial Public Class StringRes

#Region "Private Methods"

        ''' <summary>
        ''' Adds this form's localized strings to w for the language named by sLanguage and returns
        ''' nothing; its only effect is the entries queued into w. Only "de", "gb" and "cz" are
        ''' matched. Any other value, Nothing included, falls through the Select Case and adds
        ''' nothing, so the resource file then has no entries for this form. The writer is never
        ''' reassigned here, even though it is passed ByRef.
        ''' </summary>
        Private Sub LocalizeSelectTheCSVFeaturesForm(ByRef w As Resources.ResXResourceWriter, ByVal sLanguage As String)

            ' Every AddResource call is inside this Try, and the Catch below is empty. If one call
            ' throws, the entries added before it stay in the writer, the rest of that branch is
            ' skipped, and the caller is not told.
            Try

                ' Each branch must add the same keys so that a form built from any language's
                ' resources finds every string it asks for. A key added to one branch needs a
                ' counterpart in the other two.
                Select Case sLanguage

                    ' German texts. Their order differs from the other branches around the import
                    ' dialog keys, but that doesn't matter, because resources are looked up by
                    ' name, not by position.
                    Case "de"

                        ' Keys use two styles: control name plus property joined by a dot
                        ' (btn_CreatePP.Text), and names joined only by underscores
                        ' (Lbl_SearchFor_Text). Each must match the string its consumer looks up
                        ' character for character, so renaming a key here means renaming it in
                        ' every branch and at every lookup.
                        w.AddResource("frmSelectPMPFeaturesText", "CSV Elemente auswählen")
                        ' The Text and ToolTipText keys for the same control come in pairs, so the
                        ' button caption and its hover hint are localized together.
                        w.AddResource("btn_CreatePP.Text", "Erstelle PP")
                        w.AddResource("btn_CreatePP.ToolTipText", "Erstellen des Werkstückprogrammes")
                        w.AddResource("btn_CreateIP.Text", "Erstelle IP")
                        w.AddResource("btn_CreateIP.ToolTipText", "Erstellen der IP Datei")
                        w.AddResource("btn_Cancel.ToolTipText", "Dialog mit Abbruch beenden")
                        w.AddResource("IPD_ToolStripButton.ToolTipText", "Auwahl der Standardparameterdatei")
                        ' The two grouping menu items and the two drop-down button tooltips below
                        ' form a pair of on/off states. Each state has its own Text or ToolTipText
                        ' key, so both states need text in every language.
                        w.AddResource("GruppierenEin_ToolStripMenuItem.Text", "Gruppieren")
                        w.AddResource("GruppierenAus_ToolStripMenuItem.Text", "Nicht Gruppieren")
                        w.AddResource("GruppierenEin_ToolStripDropDownButton.ToolTipText", "Die CSV Elemente werden gruppiert")
                        w.AddResource("GruppierenAus_ToolStripDropDownButton.ToolTipText", "Die CSV Elemente werden nicht gruppiert")
                        ' The three search-run options (hole center, shank probing, disabled) each
                        ' get a Text key and a matching ToolTipText key, six entries in total per
                        ' language.
                        w.AddResource("ToolStripMenuItem_Suchlauf1Lochmitte.Text", "Suchlauf 1 Lochmitte")
                        w.AddResource("ToolStripMenuItem_Suchlauf1Schaftantastung.Text", "Suchlauf 1 Schaftantastung")
                        w.AddResource("ToolStripMenuItem_Suchlauf1Deaktiviert.Text", "Suchlauf 1 deaktiviert")
                        w.AddResource("ToolStripMenuItem_Suchlauf1Lochmitte.ToolTipText", "Suchlauf 1 mit manueller Fahrt auf Lochmitte")
                        w.AddResource("ToolStripMenuItem_Suchlauf1Schaftantastung.ToolTipText", "Suchlauf 1 mit Schaftantastung")
                        w.AddResource("ToolStripMenuItem_Suchlauf1Deaktiviert.ToolTipText", "Suchlauf 1 deaktiviert")
                        w.AddResource("ToolStripButton_PPEinlesen.ToolTipText", "Einlesen der Sprungmarken des Werkstückprogramms")
                        w.AddResource("ToolStripButton_ShowNormteile.ToolTipText", "Zeige Normteile")
                        w.AddResource("odlgImportXLSX_Title", "Auswahl der XLSX-Dateien")
                        ' Filter values follow the file dialog format of alternating description
                        ' and pattern separated by "|". Several patterns in one entry are joined
                        ' by ";". For example, the SOL filter below splits into "CSV-Dateien
                        ' (*.csv;*.txt)" matching *.csv and *.txt, and "Alle Dateien (*.*)"
                        ' matching everything. A value with an odd number of parts makes the
                        ' dialog throw when it is assigned to Filter.
                        w.AddResource("odlgImportXLSX_Filter", "XLSX-Dateien (*.xlsx)|*.xlsx")
                        w.AddResource("odlgImportSOL_Filter", "CSV-Dateien (*.csv;*.txt)|*.csv;*.txt|Alle Dateien (*.*)|*.*")
                        w.AddResource("odlgImportINS_Filter", "INS-Dateien (*.ins;*.txt)|*.ins;*.txt|Alle Dateien (*.*)|*.*")
                        w.AddResource("odlgImportSOL_Title", "Auswahl der CSV-Dateien")
                        ' Unlike the other filter keys, this value is a description only, with no
                        ' "|" or pattern. It can't be assigned to a dialog Filter by itself, and a
                        ' pattern has to be added wherever it is used.
                        w.AddResource("SaveAsDialogWriteCSVFile_CSVFilter", "CSV Datei")
                        w.AddResource("SaveAsDialogWriteCSVFile_Title", "Auswahl der CSV-Datei")
                        w.AddResource("odlgImportFUM_Filter", "FUM-Dateien (*.fum;*.txt)|*.fum;*.txt|Alle Dateien (*.*)|*.*")
                        w.AddResource("odlgImportFUM_Title", "Auswahl der Funktionsmass-Datei")
                        w.AddResource("odlgImportPPT_Filter", "PPT Datei (*.pptx)|*.pptx")
                        w.AddResource("odlgImportPPT_Title", "Auswahl der Funktionsmasskataloges")
                        w.AddResource("odlgImportXYZ_Filter", "XYZ Datei (*.xyz)|*.xyz")
                        w.AddResource("odlgImportXYZ_Title", "Auwahl der XYZ Dateien")
                        w.AddResource("odlgImportBFC_Filter", "BFC Datei (*.bfc)|*.bfc")
                        w.AddResource("odlgImportBFC_Title", "Auwahl der BFC Dateien")
                        w.AddResource("odlgImportEBM_Filter", "EBM Datei (*.ebm)|*.ebm")
                        w.AddResource("odlgImportEBM_Title", "Auwahl der EBM Dateien")
                        ' Only the description halves of a filter are translated. The patterns
                        ' after each "|" must stay the same in every language, because the dialog
                        ' matches files against them.
                        w.AddResource("dlgXMLExport_Filter", "XML Dateien (*.xml)|*.xml|Alle Dateien (*.*)|*.*")
                        w.AddResource("dlgXMLExport_Title", "Auswahl der XML Datei")
                        w.AddResource("DlgOverwriteFileResult_TheXMLFileExistAlready", "Die XML Dasti existiert bereits")
                        ' The text tells the user that Yes overwrites the existing file and No
                        ' appends to it, so the dialog showing this message must give those two
                        ' buttons that meaning. The vbCrLf pairs produce blank lines between the
                        ' parts of the message.
                        w.AddResource("DlgOverwriteFileResult_DoYouWantToOverwrite", "Die XML Dasti existiert bereits." & vbCrLf & vbCrLf & "Do you want to overwrite it?" & vbCrLf & "Ja   - Überschreibt die vorhandene Datei" & vbCrLf & "Nein - Es wird an die Datei angehängt" & vbCrLf)
                        w.AddResource("DialogSaveIPFile_Filter", "IP Dateien (*.ip)|*.ip|Alle Dateien (*.*)|*.*")
                        w.AddResource("DialogSaveIPFile_Title", "Auswahl der IP Datei")
                        w.AddResource("Lbl_SearchFor_Text", "Suchen nach:")
                        w.AddResource("lbl_InsertAt.Text", "Einfügen nach:")
                        ' vbCrLf splits the tooltip over two lines, with the note about the LIKE
                        ' operator on the second.
                        w.AddResource("Lbl_SearchForLike_ToolTipText", "Nach einem Element suchen" & vbCrLf & "(mittels des LIKE Operators)")
                        w.AddResource("btn_SearchFor_Ok_Text", "Suchen")
                        w.AddResource("btn_SearchFor_Ok_ToolTipText", "Element suchen")
                        ' The expand and collapse tooltips are separate keys, so the text shown
                        ' can change with the form's current state.
                        w.AddResource("Btn_Expand_ExpandForm_ToolTipText", "Alle Spalten anzeigen")
                        w.AddResource("Btn_Expand_CollpseForm_ToolTipText", "Verkleinern")
                        ' The setting name and section name in brackets are kept untranslated so
                        ' that the user can find them in the settings editor. Only the surrounding
                        ' sentence is localized.
                        w.AddResource("msgTextDMISUseVolkswagenConvention", "Zum Konvertieren der CSV Elemente in ein Messprogramm" & vbCrLf & "muss der Registrieungseintrag [DMISUseVolkswagenConvention]" & vbCrLf & "in der Sektion [DMIS] des Einstellungseditors aktiviert werden." & vbCrLf & vbCrLf & "Soll der Eintrag jetzt aktiviert werden?")
                        w.AddResource("msgCaptionDMISUseVolkswagenConvention", "DMISUseVolkswagenConvention Aktivieren")
                        ' This and the next three values are sentence fragments with no leading or
                        ' trailing spaces. The code that joins them with parameter and part names
                        ' has to add its own separators and punctuation.
                        w.AddResource("msgParameterMissingfor", "Ungenügende Anzahl von Parametern für")
                        w.AddResource("MsgToMeasureStandardpart", "zum Messen von Normteil")
                        w.AddResource("MsgTheseParametersAreMissing", "Folgende Parameter fehlen in der CSV-Datei")
                        w.AddResource("MsgPleaseAddParameterOrSelectAnotherStandardpart", "Bitte die fehlenden Parameter in die CSV Datei eintragen oder ein anderes NORMTEIL auswählen.")

                    ' English texts under the code "gb". This branch adds the same keys as the
                    ' German one, only in a slightly different order around the import dialog
                    ' entries.
                    Case "gb"

                        w.AddResource("frmSelectPMPFeaturesText", "CSV feature selection")
                        w.AddResource("btn_CreatePP.Text", "Create PP")
                        w.AddResource("btn_CreatePP.ToolTipText", "Create the part program")
                        w.AddResource("btn_CreateIP.Text", "Create IP")
                        w.AddResource("btn_CreateIP.ToolTipText", "Create an IP file")
                        w.AddResource("btn_Cancel.ToolTipText", "Cancel the dialog")
                        w.AddResource("IPD_ToolStripButton.ToolTipText", "Select the Standard Parameter File")
                        w.AddResource("GruppierenEin_ToolStripMenuItem.Text", "Group features")
                        w.AddResource("GruppierenAus_ToolStripMenuItem.Text", "Don't Group features")
                        w.AddResource("GruppierenEin_ToolStripDropDownButton.ToolTipText", "The CSV features will get grouped")
                        w.AddResource("GruppierenAus_ToolStripDropDownButton.ToolTipText", "The CSV features will not get grouped")
                        w.AddResource("ToolStripMenuItem_Suchlauf1Lochmitte.Text", "Searchrun 1 center hole")
                        w.AddResource("ToolStripMenuItem_Suchlauf1Schaftantastung.Text", "Searchrun 1 shank")
                        w.AddResource("ToolStripMenuItem_Suchlauf1Deaktiviert.Text", "Searchrun 1 disabled")
                        w.AddResource("ToolStripMenuItem_Suchlauf1Lochmitte.ToolTipText", "Searchrun 1 with manual position in hole center")
                        w.AddResource("ToolStripMenuItem_Suchlauf1Schaftantastung.ToolTipText", "Searchrun 1 with shank measurements")
                        w.AddResource("ToolStripMenuItem_Suchlauf1Deaktiviert.ToolTipText", "Searchrun 1 disabled")
                        w.AddResource("ToolStripButton_PPEinlesen.ToolTipText", "Read part program labels")
                        w.AddResource("ToolStripButton_ShowNormteile.ToolTipText", "Show Standardparts")
                        ' Here the SOL title comes before the SOL filter, while the German branch
                        ' has it the other way round. Both orders produce identical lookups.
                        w.AddResource("odlgImportXLSX_Title", "Selection XLSX files")
                        w.AddResource("odlgImportXLSX_Filter", "XLSX files (*.xlsx)|*.xlsx")
                        w.AddResource("odlgImportSOL_Title", "Selection CSV files")
                        w.AddResource("odlgImportSOL_Filter", "CSV files (*.csv;*.txt)|*.csv;*.txt|All files (*.*)|*.*")
                        w.AddResource("odlgImportINS_Filter", "INS files (*.ins;*.txt)|*.ins;*.txt|All files (*.*)|*.*")
                        w.AddResource("SaveAsDialogWriteCSVFile_CSVFilter", "CSV file")
                        w.AddResource("SaveAsDialogWriteCSVFile_Title", "Selection CSV file")
                        w.AddResource("odlgImportFUM_Filter", "FUM files (*.fum;*.txt)|*.fum;*.txt|All files (*.*)|*.*")
                        w.AddResource("odlgImportFUM_Title", "Selection FUM file")
                        w.AddResource("odlgImportPPT_Filter", "PPT file (*.pptx)|*.pptx")
                        w.AddResource("odlgImportPPT_Title", "Selection of the Funktionsmasskatalog")
                        w.AddResource("odlgImportXYZ_Filter", "XYZ file (*.xyz)|*.xyz")
                        w.AddResource("odlgImportXYZ_Title", "Selection of the XYZ files")
                        w.AddResource("odlgImportBFC_Filter", "BFC file (*.bfc)|*.bfc")
                        w.AddResource("odlgImportBFC_Title", "Selection of the BFC files")
                        w.AddResource("odlgImportEBM_Filter", "EBM file (*.ebm)|*.ebm")
                        w.AddResource("odlgImportEBM_Title", "Selection of the EBM files")
                        ' Same two-entry filter shape as the German one: XML files first, then an
                        ' all-files entry.
                        w.AddResource("dlgXMLExport_Filter", "XML files (*.xml)|*.xml|All files(*.*)|*.*")
                        w.AddResource("dlgXMLExport_Title", "Selection of the XML File")
                        w.AddResource("DlgOverwriteFileResult_TheXMLFileExistAlready", "The XML file exists already")
                        ' The English overwrite prompt keeps the Yes-overwrites, No-appends
                        ' meaning, so the button handling that reads this prompt stays valid for
                        ' either language.
                        w.AddResource("DlgOverwriteFileResult_DoYouWantToOverwrite", "The XML file exists already." & vbCrLf & vbCrLf & "Do you want to overwrite it?" & vbCrLf & "Yes - Overwrites the existing file" & vbCrLf & "No  - Appends to the existing file" & vbCrLf)
                        w.AddResource("DialogSaveIPFile_Filter", "IP file(*.ip)|*.ip|All files (*.*)|*.*")
                        w.AddResource("DialogSaveIPFile_Title", "Selection of the IP file")
                        w.AddResource("Lbl_SearchFor_Text", "Search for:")
                        w.AddResource("lbl_InsertAt.Text", "Insert at:")
                        w.AddResource("Lbl_SearchForLike_ToolTipText", "Search for a feature" & vbCrLf & "(using the LIKE operator)")
                        w.AddResource("btn_SearchFor_Ok_Text", "Search")
                        w.AddResource("btn_SearchFor_Ok_ToolTipText", "Search feature")
                        w.AddResource("Btn_Expand_ExpandForm_ToolTipText", "Expand all columns")
                        w.AddResource("Btn_Expand_CollpseForm_ToolTipText", "Collapse")
                        ' Same content as the German message, but the sentence order differs: here
                        ' the key is named first and the question comes after two line breaks.
                        w.AddResource("msgTextDMISUseVolkswagenConvention", "The registry key [DMISUseVolkswagenConvention]" & vbCrLf & "in section [DMIS] of the Settings Editor" & vbCrLf & "must be set to convert a CSV File to a part program." & vbCrLf & vbCrLf & "Should the key be set now?")
                        w.AddResource("msgCaptionDMISUseVolkswagenConvention", "Enable DMISUseVolkswagenConvention")
                        w.AddResource("msgParameterMissingfor", "Parameter missing for")
                        w.AddResource("MsgToMeasureStandardpart", "to measure standardpart")
                        w.AddResource("MsgTheseParametersAreMissing", "These parameters are missing in the CSV file")
                        w.AddResource("MsgPleaseAddParameterOrSelectAnotherStandardpart", "Please add these parameter(s) to the CSV File or select another STANDARDPART.")

                    ' Czech texts. They follow the English branch's key order, so the two can be
                    ' compared line by line when adding a key.
                    Case "cz"

                        w.AddResource("frmSelectPMPFeaturesText", "Výběr prvku CSV")
                        w.AddResource("btn_CreatePP.Text", "Vytvořit PP")
                        w.AddResource("btn_CreatePP.ToolTipText", "Vytvořit měřící program")
                        w.AddResource("btn_CreateIP.Text", "Vytvořit IP")
                        w.AddResource("btn_CreateIP.ToolTipText", "Vytvořit soubor IP")
                        w.AddResource("btn_Cancel.ToolTipText", "Ukončit dialog")
                        w.AddResource("IPD_ToolStripButton.ToolTipText", "Vyberte soubor standardních parametrů")
                        w.AddResource("GruppierenEin_ToolStripMenuItem.Text", "Seskupin prvky")
                        w.AddResource("GruppierenAus_ToolStripMenuItem.Text", "Neseskupovat prvky")
                        w.AddResource("GruppierenEin_ToolStripDropDownButton.ToolTipText", "Prvky CSV jsou seskupeny")
                        w.AddResource("GruppierenAus_ToolStripDropDownButton.ToolTipText", "CSV prvky nebudou seskupeny")
                        w.AddResource("ToolStripMenuItem_Suchlauf1Lochmitte.Text", "Hledání 1 středového otvoru")
                        w.AddResource("ToolStripMenuItem_Suchlauf1Schaftantastung.Text", "Vyhledávání 1 dříku")
                        w.AddResource("ToolStripMenuItem_Suchlauf1Deaktiviert.Text", "Vyhledávací prvek 1 byl deaktivován")
                        w.AddResource("ToolStripMenuItem_Suchlauf1Lochmitte.ToolTipText", "Vyhledávací prvek 1 s ruční polohou ve středu díry")
                        w.AddResource("ToolStripMenuItem_Suchlauf1Schaftantastung.ToolTipText", "Vyhledávací prvek 1 s měřením dříku")
                        w.AddResource("ToolStripMenuItem_Suchlauf1Deaktiviert.ToolTipText", "Vyhledávací prvek 1 byl deaktivován")
                        w.AddResource("ToolStripButton_PPEinlesen.ToolTipText", "Číst štítky měřícího programu")
                        w.AddResource("ToolStripButton_ShowNormteile.ToolTipText", "Zobrazit standardní díly")
                        w.AddResource("odlgImportXLSX_Title", "Výběr souborů XLSX")
                        w.AddResource("odlgImportXLSX_Filter", "XLSX soubory (*.xlsx)|*.xlsx")
                        w.AddResource("odlgImportSOL_Title", "Výběr souborů CSV")
                        ' The all-files entries in the Czech filters keep English descriptions.
                        ' Only the text before the first "|" is localized, and the patterns are
                        ' unchanged.
                        w.AddResource("odlgImportSOL_Filter", "CSV soubory (*.csv;*.txt)|*.csv;*.txt|All files (*.*)|*.*")
                        w.AddResource("odlgImportINS_Filter", "INS soubory (*.ins;*.txt)|*.ins;*.txt|All files (*.*)|*.*")
                        w.AddResource("SaveAsDialogWriteCSVFile_CSVFilter", "CSV soubor")
                        w.AddResource("SaveAsDialogWriteCSVFile_Title", "Výběr CSV souboru")
                        w.AddResource("odlgImportFUM_Filter", "FUM soubory (*.fum;*.txt)|*.fum;*.txt|All files (*.*)|*.*")
                        w.AddResource("odlgImportFUM_Title", "Výběr souboru FUM")
                        w.AddResource("odlgImportPPT_Filter", "PPT soubor (*.pptx)|*.pptx")
                        w.AddResource("odlgImportPPT_Title", "Výběr katalogu funkčních rozměrů")
                        w.AddResource("odlgImportXYZ_Filter", "XYZ soubor (*.xyz)|*.xyz")
                        w.AddResource("odlgImportXYZ_Title", "Výběr souborů XYZ")
                        w.AddResource("odlgImportBFC_Filter", "BFC soubor (*.bfc)|*.bfc")
                        w.AddResource("odlgImportBFC_Title", "Výběr souborů BFC")
                        w.AddResource("odlgImportEBM_Filter", "EBM soubor (*.ebm)|*.ebm")
                        w.AddResource("odlgImportEBM_Title", "Výběr souborů EBM")
                        w.AddResource("dlgXMLExport_Filter", "XML soubory (*.xml)|*.xml|All files(*.*)|*.*")
                        w.AddResource("dlgXMLExport_Title", "Výběr souboru XML")
                        w.AddResource("DlgOverwriteFileResult_TheXMLFileExistAlready", "Soubor XML již existuje")
                        ' Keeps the same Yes/No meaning as the other languages, so the code that
                        ' handles the answer does not depend on the language that was generated.
                        w.AddResource("DlgOverwriteFileResult_DoYouWantToOverwrite", "Soubor XML již existuje." & vbCrLf & vbCrLf & "Přejete si jej přepsat?" & vbCrLf & "Ano - Přepíše existující soubor" & vbCrLf & "Ne - Připojí k existujícímu souboru" & vbCrLf)
                        w.AddResource("DialogSaveIPFile_Filter", "IP soubor(*.ip)|*.ip|All files (*.*)|*.*")
                        w.AddResource("DialogSaveIPFile_Title", "Výběr souboru IP")
                        w.AddResource("Lbl_SearchFor_Text", "Hledat:")
                        w.AddResource("lbl_InsertAt.Text", "Vložit v:")
                        w.AddResource("Lbl_SearchForLike_ToolTipText", "Vyhledat prvek" & vbCrLf & "(pomocí operátora LIKE)")
                        w.AddResource("btn_SearchFor_Ok_Text", "Hledat")
                        w.AddResource("btn_SearchFor_Ok_ToolTipText", "Hledat prvek")
                        w.AddResource("Btn_Expand_ExpandForm_ToolTipText", "Rozbalit všechny sloupce")
                        w.AddResource("Btn_Expand_CollpseForm_ToolTipText", "Sbalit")
                        ' The bracketed setting and section names stay untranslated here too, so
                        ' that they match the labels the user sees in the settings editor.
                        w.AddResource("msgTextDMISUseVolkswagenConvention", "Klíč registru  [DMISUseVolkswagenConvention]" & vbCrLf & "v sekci [DMIS] Editoru nastavení" & vbCrLf & "musí být nastaven, aby mohlo dojít ke konverzi CSV souboru do měřícího programu." & vbCrLf & vbCrLf & "Mám jej nastaven nyní?")
                        ' This caption is the same as the English one, so the dialog title is not
                        ' translated for this language.
                        w.AddResource("msgCaptionDMISUseVolkswagenConvention", "Enable DMISUseVolkswagenConvention")
                        w.AddResource("msgParameterMissingfor", "Chybí parametr pro")
                        w.AddResource("MsgToMeasureStandardpart", "k měření standardního fílu")
                        w.AddResource("MsgTheseParametersAreMissing", "Tyto parametry chybí v souboru CSV")
                        ' Last entry of the Czech branch. After it control leaves the Select Case,
                        ' and the writer holds the complete set for the chosen language, ready for
                        ' the caller to generate the file.
                        w.AddResource("MsgPleaseAddParameterOrSelectAnotherStandardpart", "Přidejte tento parametr(y) do souboru CSV nebo vyberte jinou položku STANDARDNÍHO DÍLU.")

                End Select

            Catch ex As Exception
            End Try

        End Sub

#End Region

    End Class

End Namespace
