' Fills a ResXResourceWriter with the user-interface strings of one language, chosen by a short
' code that each method matches against "de", "gb" and "cz". Each method is a single Select Case
' whose three branches add the same resource keys with text in the matching language, so a
' resource file built for any of the three codes offers the same lookups. A code that matches none
' of the three adds nothing and raises no error. The writer only collects the entries here;
' whoever owns it has to generate or close it after these calls for anything to reach a file.
Imports System.Resources

Namespace Localize
Partial Public Class StringRes


    ''' <summary>
    ''' Adds the tooltips, menu headers, dialog titles and file-filter captions of the features
    ''' view. Keys follow the pattern element name, a dot, then the property, for example
    ''' "ExportToIP.ToolTip" or "IP_Datei.Filter". Whatever reads the resources looks them up by
    ''' that exact string, so renaming a key means renaming it in all three branches and where it is
    ''' used. w is passed ByRef but never reassigned, so the caller's variable still points at the
    ''' same writer afterwards.
    ''' </summary>
    Private Sub Localize_ViewModel_CSVFeatures(ByRef w As ResXResourceWriter, ByVal sLanguage As String)
        ' An exception from AddResource, for example from a writer that has already been generated
        ' or closed, stops the branch at that entry. Entries added before it stay in the writer
        ' and the rest are skipped. The empty Catch hides this from the caller, who sees a normal
        ' return.
        Try
            ' The whole code string is compared with each Case value, so only the three values
            ' listed select a branch. For example, "en" or "de-DE" adds no entries, and the
            ' resulting resource file lacks every key of this method.
            Select Case sLanguage
                ' German branch. It adds all 68 keys in the same order as the "gb" and "cz"
                ' branches, so comparing the branches side by side shows at once any key that is
                ' missing or extra in one language.
                Case "de"
                    w.AddResource("ExportToIP.ToolTip", "Export in eine PC-DMIS Inspection Planner Datei")
                    w.AddResource("ExportToIXVIVANIpp.ToolTip", "Export des Messprogrammes in eine IXVIVANIpp Datei")
                    w.AddResource("ExportToDCA3Plus.ToolTip", "Export des Messprogrammes in eine DCA3+ Datei")

                    w.AddResource("ExportToCoreView.ToolTip", "Export in CoreView Datei")

                    ' Menu headers and the tooltips above use separate keys, so a header can be
                    ' reworded without changing the longer tooltip text.
                    w.AddResource("MenuItem_ExportToIP.Header", "Export in IP Datei")
                    w.AddResource("MenuItem_ExportToCoreView.Header", "Export nach CoreView")

                    ' The "ToIP" keys and the general export keys carry identical text in every
                    ' branch but stay distinct, so either menu's wording can change on its own.
                    ' Merging them would mean changing every lookup of the removed key.
                    w.AddResource("MenuItem_ExportAllToIP.Header", "Exportiere alle Elemente")
                    w.AddResource("MenuItem_ExportAll.Header", "Exportiere alle Elemente")

                    w.AddResource("MenuItem_ExportMarkedToIP.Header", "Exportiere markierte Elemente")
                    w.AddResource("MenuItem_ExportMarked.Header", "Exportiere markierte Elemente")

                    ' The single quotes around PO are part of the stored value and appear as
                    ' written in the tooltip.
                    w.AddResource("WritePOVectorPoints.ToolTip", "Schreibt die Elemente als 'PO' Vektorpunkte ins Messprogramm")
                    w.AddResource("WriteFeaturesInPOVectorPointsOrder.ToolTip", "Ersetzt alle 'PO' Vektorpunkte im Messprogramm")
                    ' vbCrLf splits the value into two lines. The stored text is the first part, a
                    ' carriage-return line-feed pair, then the second part, so the tooltip shows
                    ' "Ersetzt nur die 'PO' Vektorpunkte im Messprogramm" on line one and the view
                    ' name on line two. An edit must keep the concatenation, because "vbCrLf"
                    ' typed inside the quotes would appear as literal text.
                    w.AddResource("WriteFeaturesInPOVectorPointsOrderForFixturingPointView.ToolTip", "Ersetzt nur die 'PO' Vektorpunkte im Messprogramm" & vbCrLf & "die in der Einstellpunkte Ansicht angezeigt werden")
                    w.AddResource("WriteFeaturesInPOVectorPointsOrderForAlignmentView.ToolTip", "Ersetzt nur die 'PO' Vektorpunkte im Messprogramm" & vbCrLf & "die in der Ausrichtung Ansicht angezeigt werden")
                    w.AddResource("ReplaceSinglePOVectorPoint.ToolTip", "Ersetzt diesen 'PO' Vektorpunkt im Messprogramm")

                    w.AddResource("ExportToFumFile.ToolTip", "Export in eine VW FUM Datei")
                    w.AddResource("MenuItem_ExportToFUMFile.Header", "Export in FUM Datei")

                    ' The "(en)" suffix is only caption text. These entries hold no logic about
                    ' how many files an export writes.
                    w.AddResource("MenuItem_ExportToXYZFile.Header", "Export in XYZ Datei(en)")
                    w.AddResource("MenuItem_ExportToIGSFile.Header", "Export in IGS Datei(en)")
                    w.AddResource("MenuItem_ExportToCSVFile.Header", "Export in CSV Datei")

                    w.AddResource("MenuItem_ExportToIXVIVANIpp.Header", "Export in IXVIVANIpp Datei")
                    w.AddResource("MenuItem_ExportToDCA3Plus.Header", "Export in DCA3+ Datei")

                    w.AddResource("ExportToXYZFiles.ToolTip", "Export der CSV Elemente in XYZ Dateien")
                    w.AddResource("ExportToCSVFile.ToolTip", "Export der ESFs von PC-DMIS in eine CSV Datei")

                    ' The "Zeige", "Einlesen", "Abgleich" and "Aktualisiere" identifiers are used
                    ' as keys in every branch, including the English and Czech ones. Only the
                    ' value changes with the language, never the key.
                    w.AddResource("ZeigeESFs.ToolTip", "Anzeigen aller ESFs des geöffneten Messprogramms")
                    w.AddResource("ZeigeMessprogramm.ToolTip", "Anzeigen des geöffneten Messprogramms")
                    w.AddResource("ZeigeLayerbitFilter.ToolTip", "Anzeigen aller Filter die nach dem Bit des Layers filtern")
                    w.AddResource("ZeigeSchnittebenen.ToolTip", "Anzeigen aller Schnittebenen")
                    w.AddResource("ZeigeProductStructure.ToolTip", "Anzeigen der Produktstruktur")

                    w.AddResource("OpenLogfile.ToolTip", "Öffnen der Logdatei")

                    w.AddResource("ZeigeNormteile.ToolTip", "Anzeigen aller benötigte und vorhandener Normteile")

                    w.AddResource("ZeigeSortedLists.ToolTip", "Anzeigen der Elemente in sortierten Listen")

                    w.AddResource("EinlesenMessprogramm.ToolTip", "Einlesen des geöffneten Messprogramm")
                    ' This key contains the character "ä", so a lookup must pass exactly the same
                    ' non-ASCII string. A spelling with "ae" finds nothing.
                    w.AddResource("AnzeigenDerAngehängtenMessprogramme.ToolTip", "Anzeige aller angehängten Messprogramme")
                    w.AddResource("EinlesenESFAusMessprogramm.ToolTip", "Einlesen der ESFs aus dem geöffneten Messprogramm")

                    w.AddResource("AbgleichESFMitCAD.ToolTip", "Abgleich der ESFs mit dem CAD")
                    w.AddResource("CADInfo.ToolTip", "CAD Info")
                    w.AddResource("CADInfoPlungedHole.ToolTip", "CAD Info Kragenrundloch")
                    w.AddResource("AktualisiereESFMitCAD.ToolTip", "Aktualisieren der ESFs vom CAD")
                    w.AddResource("ShowESFMatchCAD.ToolTip", "Zeige alle ESF für die ein Abgleich mit dem CAD möglich ist")

                    w.AddResource("SearchFeature.ToolTip", "Elemente suchen")

                    w.AddResource("SearchOnComments.ToolTip", "Nach Kommentaren suchen")

                    ' The trailing " ..." is part of the value and is shown as written.
                    w.AddResource("WriteCSVFile.ToolTip", "Markierte ESFs in CSV Datei schreiben ...")

                    w.AddResource("RemoveAllSets.ToolTip", "Löschen aller Sets")
                    w.AddResource("CreateSets.ToolTip", "Erstelle Sets")

                    w.AddResource("ImportXYZFile.ToolTip", "Import von XYZ Dateien nach PC-DMIS")
                    w.AddResource("ImportBFCFile.ToolTip", "Import von BFC Dateien")
                    w.AddResource("CompareTwoInspectionFiles.ToolTip", "Vergleiche zwei Prüfplane")
                    w.AddResource("CompareTwoExternalInspectionFiles.ToolTip", "Vergleiche zwei externe Prüfplane")
                    w.AddResource("CompareInternalWithExternalInspectionFile.ToolTip", "Vergleiche den internen mit einem externen Prüfplan")
                    w.AddResource("MarkByColor.ToolTip", "Markieren über Farbe")

                    ' Keys ending in ".Filter" hold only a description, with no "|" separator and
                    ' no wildcard pattern. Code that builds a dialog filter string from them has
                    ' to add the pattern part itself.
                    w.AddResource("IPD_Datei.ToolTip", "IPD Technologiedatei auswählen")
                    w.AddResource("IPD_Datei.Filter", "IPD Datei")
                    w.AddResource("IP_Datei.Title", "IP Datei auswählen")
                    w.AddResource("IP_Datei.Filter", "IP Datei")
                    w.AddResource("SaveAsDialog_IXVIVANIppDatei.Title", "IXVIVANIpp Datei auswählen")
                    w.AddResource("SaveAsDialog_IXVIVANIppDatei.Filter", "IXVIVANIpp Datei")
                    w.AddResource("SaveAsDialog_IXVIVANIppDMSDatei.Title", "I++DMS Datei auswählen")
                    w.AddResource("SaveAsDialog_IXVIVANIppDMSDatei.Filter", "I++DMS Datei")
                    ' The doubled "SaveAsDialog_" prefix is part of both key names and must be
                    ' matched exactly as written by any lookup.
                    w.AddResource("SaveAsDialog_SaveAsDialog_DCA3Plus.Title", "DCA3+ Datei auswählen")
                    w.AddResource("SaveAsDialog_SaveAsDialog_DCA3Plus.Filter", "DCA3+ Datei")
                    w.AddResource("CoreView_Datei.Title", "CoreView Datei auswählen")
                    w.AddResource("CoreView_Datei.Filter", "CoreView Datei")
                    ' "Normteil_StandardDatei.ToolTip" is a separate key from
                    ' "Normteil_Datei.ToolTip", so the two controls keep independent texts even
                    ' though both concern the standard-parts file.
                    w.AddResource("Normteil_Datei.ToolTip", "Normteile Datei auswählen")
                    w.AddResource("Normteil_StandardDatei.ToolTip", "Standart Normteile Datei")
                    w.AddResource("Normteil_Datei.Filter", "Normteile Datei")
                    w.AddResource("Tasterdatei.ToolTip", "PRB Taterdatei auswählen")
                    w.AddResource("Tasterdatei.Filter", "PRB Datei")

                ' English branch, with the same 68 keys in the same order as the German one.
                Case "gb"
                    w.AddResource("ExportToIP.ToolTip", "Export to a PC-DMIS Inspection Planner file")
                    w.AddResource("ExportToIXVIVANIpp.ToolTip", "Export the measurement routine to a IXVIVANIpp file")
                    w.AddResource("ExportToDCA3Plus.ToolTip", "Export the measurement routine to a DCA3+ file")

                    w.AddResource("ExportToCoreView.ToolTip", "Export to CoreView file")


                    w.AddResource("MenuItem_ExportToIP.Header", "Export to IP file")
                    w.AddResource("MenuItem_ExportToCoreView.Header", "Export to CoreView")

                    w.AddResource("MenuItem_ExportAllToIP.Header", "Export all Features")
                    w.AddResource("MenuItem_ExportAll.Header", "Export all Features")

                    w.AddResource("MenuItem_ExportMarkedToIP.Header", "Export marked Features")
                    w.AddResource("MenuItem_ExportMarked.Header", "Export marked Features")

                    w.AddResource("WritePOVectorPoints.ToolTip", "Write the features as 'PO' Vector Points to the part program")
                    w.AddResource("WriteFeaturesInPOVectorPointsOrder.ToolTip", "Replace all 'PO' Vector Points in the part program")
                    ' Same two-line layout as the German branch: a single vbCrLf between the
                    ' replacement sentence and the clause naming the view.
                    w.AddResource("WriteFeaturesInPOVectorPointsOrderForFixturingPointView.ToolTip", "Replace only the 'PO' Vector Points in the part program" & vbCrLf & "that are listed in the Fixturing Points view")
                    w.AddResource("WriteFeaturesInPOVectorPointsOrderForAlignmentView.ToolTip", "Replace only the 'PO' Vector Points in the part program" & vbCrLf & "that are listed in the Alignment view")
                    w.AddResource("ReplaceSinglePOVectorPoint.ToolTip", "Replace this 'PO' vector point in the part program")

                    w.AddResource("ExportToFumFile.ToolTip", "Export to a VW FUM file")
                    w.AddResource("MenuItem_ExportToFUMFile.Header", "Export to FUM file")

                    w.AddResource("MenuItem_ExportToXYZFile.Header", "Export to XYZ file(s)")
                    w.AddResource("MenuItem_ExportToIGSFile.Header", "Export to IGS file(s)")
                    w.AddResource("MenuItem_ExportToCSVFile.Header", "Export to CSV file")

                    w.AddResource("MenuItem_ExportToIXVIVANIpp.Header", "Export to IXVIVANIpp file")
                    w.AddResource("MenuItem_ExportToDCA3Plus.Header", "Export to DCA3+ file")


                    ' "ExportToXYZFiles.ToolTip" differs from the menu key
                    ' "MenuItem_ExportToXYZFile.Header" by the final "s" and the prefix. A lookup
                    ' that drops or adds the "s" does not find the entry.
                    w.AddResource("ExportToXYZFiles.ToolTip", "Export the CSV features to XYZ files")
                    w.AddResource("ExportToCSVFile.ToolTip", "Export the ESFs from PC-DMIS to a CSV file")

                    w.AddResource("ZeigeESFs.ToolTip", "Show all ESFs from the active part program")
                    w.AddResource("ZeigeMessprogramm.ToolTip", "Show the active part program")
                    w.AddResource("ZeigeLayerbitFilter.ToolTip", "Show all filter that filters for the bits of the layer")
                    w.AddResource("ZeigeSchnittebenen.ToolTip", "Show all section cut planes")
                    w.AddResource("ZeigeProductStructure.ToolTip", "Show the product structure")

                    w.AddResource("OpenLogfile.ToolTip", "Open the Logfile")

                    w.AddResource("ZeigeNormteile.ToolTip", "Show all requested and present standardparts")

                    w.AddResource("ZeigeSortedLists.ToolTip", "Shows the features in sorted lists")

                    w.AddResource("EinlesenMessprogramm.ToolTip", "Read the active measurement routine")
                    w.AddResource("AnzeigenDerAngehängtenMessprogramme.ToolTip", "Show all attached measurement routines")
                    w.AddResource("EinlesenESFAusMessprogramm.ToolTip", "Import of the ESFs from the active measurement routine")

                    w.AddResource("AbgleichESFMitCAD.ToolTip", "Match the ESFs with the CAD")
                    w.AddResource("CADInfo.ToolTip", "CAD Info")
                    w.AddResource("CADInfoPlungedHole.ToolTip", "CAD Info Plunged Hole")
                    w.AddResource("AktualisiereESFMitCAD.ToolTip", "Update the ESFs from CAD")
                    w.AddResource("ShowESFMatchCAD.ToolTip", "Show all ESF that can match with the CAD model")

                    w.AddResource("SearchFeature.ToolTip", "Search features")

                    w.AddResource("SearchOnComments.ToolTip", "Search on comments")

                    w.AddResource("WriteCSVFile.ToolTip", "Write selected ESFs to CSV file ...")

                    w.AddResource("RemoveAllSets.ToolTip", "Remove all Sets")
                    w.AddResource("CreateSets.ToolTip", "Erstelle Sets")

                    w.AddResource("ImportXYZFile.ToolTip", "Import of XYZ files to PC-DMIS")
                    w.AddResource("ImportBFCFile.ToolTip", "Import of BFC files")
                    w.AddResource("CompareTwoInspectionFiles.ToolTip", "Compare two inspection files")
                    w.AddResource("CompareTwoExternalInspectionFiles.ToolTip", "Compare two external inspection files")
                    w.AddResource("CompareInternalWithExternalInspectionFile.ToolTip", "Compare the internal with an external inspection file")
                    w.AddResource("MarkByColor.ToolTip", "Mark by Color")

                    w.AddResource("IPD_Datei.ToolTip", "Select a IPD technology file")
                    w.AddResource("IPD_Datei.Filter", "IPD File")
                    w.AddResource("IP_Datei.Title", "Select IP file")
                    w.AddResource("IP_Datei.Filter", "IP File")
                    w.AddResource("SaveAsDialog_IXVIVANIppDatei.Title", "Select IXVIVANIpp file")
                    w.AddResource("SaveAsDialog_IXVIVANIppDatei.Filter", "IXVIVANIpp file")
                    w.AddResource("SaveAsDialog_IXVIVANIppDMSDatei.Title", "Select I++DMS file")
                    w.AddResource("SaveAsDialog_IXVIVANIppDMSDatei.Filter", "I++DMS file")
                    w.AddResource("SaveAsDialog_SaveAsDialog_DCA3Plus.Title", "Select DCA3+ file")
                    w.AddResource("SaveAsDialog_SaveAsDialog_DCA3Plus.Filter", "DCA3+ file")
                    w.AddResource("CoreView_Datei.Title", "Select CoreView file")
                    w.AddResource("CoreView_Datei.Filter", "CoreView File")
                    w.AddResource("Normteil_Datei.ToolTip", "Select standard parts file")
                    w.AddResource("Normteil_StandardDatei.ToolTip", "Default standart parts file")
                    w.AddResource("Normteil_Datei.Filter", "Standard parts file")
                    w.AddResource("Tasterdatei.ToolTip", "Select a PRB probe file")
                    w.AddResource("Tasterdatei.Filter", "PRB File")


                ' Czech branch, with the same 68 keys in the same order. Values contain characters
                ' such as "ě" and "ř", which pass to the writer unchanged as ordinary .NET
                ' strings.
                Case "cz"
                    w.AddResource("ExportToIP.ToolTip", "Export do souboru PC-DMIS Inspection Planner")
                    w.AddResource("ExportToIXVIVANIpp.ToolTip", "Export měřícího programu do souboru IXVIVANIpp")
                    w.AddResource("ExportToDCA3Plus.ToolTip", "Export měřícího programu do souboru DCA3+")

                    w.AddResource("ExportToCoreView.ToolTip", "Export do souboru CoreView")

                    w.AddResource("MenuItem_ExportToIP.Header", "Export do souboru IP")
                    w.AddResource("MenuItem_ExportToCoreView.Header", "Export do CoreView")

                    w.AddResource("MenuItem_ExportAllToIP.Header", "Exportovat všechny prvky")
                    w.AddResource("MenuItem_ExportAll.Header", "Exportovat všechny prvky")

                    w.AddResource("MenuItem_ExportMarkedToIP.Header", "Exportovat označené prvky")
                    w.AddResource("MenuItem_ExportMarked.Header", "Exportovat označené prvky")

                    w.AddResource("WritePOVectorPoints.ToolTip", "Zapisuje prvky jako vektorové 'PO' body do měřícího programu")
                    w.AddResource("WriteFeaturesInPOVectorPointsOrder.ToolTip", "Nahrazuje všechny vektorové 'PO' body v měřícím programu")
                    ' Here the first line ends with a comma before vbCrLf. The result is still a
                    ' two-line tooltip, laid out like those in the other branches.
                    w.AddResource("WriteFeaturesInPOVectorPointsOrderForFixturingPointView.ToolTip", "Nahrazuje pouze vektorové 'PO' body v měřícím programu," & vbCrLf & "které jsou uvedeny v zobrazení Nastavovací body")
                    w.AddResource("WriteFeaturesInPOVectorPointsOrderForAlignmentView.ToolTip", "Nahrazuje pouze vektorové 'PO' body v měřícím programu," & vbCrLf & "které jsou uvedeny v zobrazení Vyrovnání")
                    w.AddResource("ReplaceSinglePOVectorPoint.ToolTip", "Nahrazuje tento vektorové 'PO' body v měřícím programu")

                    w.AddResource("ExportToFumFile.ToolTip", "Exportovat do souboru VW FUM")
                    w.AddResource("MenuItem_ExportToFUMFile.Header", "Export do souboru FUM")

                    w.AddResource("MenuItem_ExportToXYZFile.Header", "Export do souboru(ů) XYZ")
                    w.AddResource("MenuItem_ExportToIGSFile.Header", "Export do souboru(ů) IGS")
                    w.AddResource("MenuItem_ExportToCSVFile.Header", "Exportovat do souboru CSV")

                    w.AddResource("MenuItem_ExportToIXVIVANIpp.Header", "Export do souboru IXVIVANIpp")
                    ' Header and tooltip for this export are separate keys, so the texts of the
                    ' two can differ without affecting each other.
                    w.AddResource("MenuItem_ExportToDCA3Plus.Header", "Export do souboru DAC3+")

                    w.AddResource("ExportToXYZFiles.ToolTip", "Exportujte funkce CSV do souborů XYZ")
                    w.AddResource("ExportToCSVFile.ToolTip", "Export ESF z PC-DMIS do souboru CSV")

                    w.AddResource("ZeigeESFs.ToolTip", "Zobrazit všechny ESF z aktivního měřícího programu")
                    w.AddResource("ZeigeMessprogramm.ToolTip", "Zobrazení aktivního programu měření")
                    w.AddResource("ZeigeLayerbitFilter.ToolTip", "Zobrazit všechny filtry, které filtruje bity vrstvy")
                    w.AddResource("ZeigeSchnittebenen.ToolTip", "Zobrazit všechny roviny řezu")
                    w.AddResource("ZeigeProductStructure.ToolTip", "Zobrazit strukturu produktu")

                    w.AddResource("OpenLogfile.ToolTip", "Otevřít logovací soubor")

                    w.AddResource("ZeigeNormteile.ToolTip", "Zobrazit všechny požadované a současné standardní díly")

                    w.AddResource("ZeigeSortedLists.ToolTip", "Zobrazuje funkce v seřazených seznamech")

                    w.AddResource("EinlesenMessprogramm.ToolTip", "Odečet v aktuálním programu měření")
                    w.AddResource("AnzeigenDerAngehängtenMessprogramme.ToolTip", "Show all attached measurement routines")
                    w.AddResource("EinlesenESFAusMessprogramm.ToolTip", "Import ESF z aktivního měřícího programu")

                    w.AddResource("AbgleichESFMitCAD.ToolTip", "Match the ESFs with the CAD")
                    w.AddResource("CADInfo.ToolTip", "CAD Info")
                    w.AddResource("CADInfoPlungedHole.ToolTip", "CAD Info Plunged Hole")
                    w.AddResource("AktualisiereESFMitCAD.ToolTip", "Update the ESFs from CAD")
                    w.AddResource("ShowESFMatchCAD.ToolTip", "Show all ESF that can match with the CAD model")

                    w.AddResource("SearchFeature.ToolTip", "Funkce vyhledávání")

                    w.AddResource("SearchOnComments.ToolTip", "Hledejte v komentářích")

                    w.AddResource("WriteCSVFile.ToolTip", "Zapsat vybrané ESF do souboru CSV ...")

                    w.AddResource("RemoveAllSets.ToolTip", "Odstranit všechny sady")
                    w.AddResource("CreateSets.ToolTip", "Vytvořit sady")

                    w.AddResource("ImportXYZFile.ToolTip", "Import souborů XYZ do PC-DMIS")
                    w.AddResource("ImportBFCFile.ToolTip", "Import souborů BFC")
                    w.AddResource("CompareTwoInspectionFiles.ToolTip", "Compare two inspection files")
                    w.AddResource("CompareTwoExternalInspectionFiles.ToolTip", "Compare two external inspection files")
                    w.AddResource("CompareInternalWithExternalInspectionFile.ToolTip", "Compare the internal with an external inspection file")
                    w.AddResource("MarkByColor.ToolTip", "Označit podle barvy")

                    ' The dialog and file-selection entries at the end of each branch use the same
                    ' seventeen keys in all three languages.
                    w.AddResource("IPD_Datei.ToolTip", "Vyberte soubor s technologií IPD")
                    w.AddResource("IPD_Datei.Filter", "Soubor IPD")
                    w.AddResource("IP_Datei.Title", "Vabrat soubor IP")
                    w.AddResource("IP_Datei.Filter", "Soubor IP")
                    w.AddResource("SaveAsDialog_IXVIVANIppDatei.Title", "Vybrat soubor IXVIVANIpp")
                    w.AddResource("SaveAsDialog_IXVIVANIppDatei.Filter", "Soubor IXVIVANIpp")
                    w.AddResource("SaveAsDialog_IXVIVANIppDMSDatei.Title", "Vybrat soubor I++DMS")
                    w.AddResource("SaveAsDialog_IXVIVANIppDMSDatei.Filter", "Soubor I++DMS")
                    w.AddResource("SaveAsDialog_SaveAsDialog_DCA3Plus.Title", "Vybrat soubor DCA3+")
                    w.AddResource("SaveAsDialog_SaveAsDialog_DCA3Plus.Filter", "Soubor DCA3+")
                    w.AddResource("CoreView_Datei.Title", "Vybrat soubor CoreView")
                    w.AddResource("CoreView_Datei.Filter", "Soubor CoreView")
                    w.AddResource("Normteil_Datei.ToolTip", "Vybrat soubor standardní")
                    w.AddResource("Normteil_StandardDatei.ToolTip", "Soubor standardních dílů")
                    w.AddResource("Normteil_Datei.Filter", "Soubor standardní")
                    w.AddResource("Tasterdatei.ToolTip", "Vybrat soubor PRB")
                    w.AddResource("Tasterdatei.Filter", "Soubor PRB")

            End Select

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds the texts for the window that lists CSV features which failed to import or to export:
    ''' two window titles, two explanatory text blocks and two button captions. Each branch adds
    ''' exactly these six keys. Like the method above, it is Private, takes the writer ByRef without
    ''' reassigning it, and drops any exception.
    ''' </summary>
    Private Sub Localize_Window_FeaturesThatFailed(ByRef w As ResXResourceWriter, ByVal sLanguage As String)
        ' An exception from the writer stops at the failing entry and is swallowed. The window can
        ' then find fewer than the six keys, with no error reported here.
        Try
            Select Case sLanguage

                Case "de"

                    ' There is one title key for each kind of failure. Every branch adds both, so
                    ' whichever title the window picks exists in all three languages.
                    w.AddResource("FailedToImport.Title", "CSV Elemente die nicht eingelesen wurden")
                    w.AddResource("FailedToIPExport.Title", "CSV Elemente die nicht nach IP exportiert wurden")

                    ' Each text-block key pairs with one title above: the IP-export text with
                    ' "FailedToIPExport.Title", and the CSV-import text with
                    ' "FailedToImport.Title".
                    w.AddResource("TextBlock_TheseFeaturesDidntExportToIP.Text", "Folgende Elemente wurden nicht in die IP Datei exportiert")
                    w.AddResource("TextBlock_TheseFeaturesDidntImportFromCSV.Text", "Folgende Elemente wurden nicht aus der CSV Datei eingelesen")

                    ' Button captions use the ".Content" suffix, text blocks use ".Text" and the
                    ' window captions use ".Title". A lookup has to use the suffix that matches
                    ' each element.
                    w.AddResource("Button_PrintList.Content", "Liste drucken")
                    w.AddResource("Button_Close.Content", "Schließen")

                Case "gb"

                    w.AddResource("FailedToImport.Title", "CSV Features that didn't Import")
                    w.AddResource("FailedToIPExport.Title", "CSV Features that didn't Export to IP")

                    w.AddResource("TextBlock_TheseFeaturesDidntExportToIP.Text", "These Features didn't Export to IP File")
                    w.AddResource("TextBlock_TheseFeaturesDidntImportFromCSV.Text", "These Features didn't Import from CSV File")

                    w.AddResource("Button_PrintList.Content", "Print List")
                    w.AddResource("Button_Close.Content", "Close")

                Case "cz"

                    w.AddResource("FailedToImport.Title", "Prvky CSV, které nebyly importovány")
                    w.AddResource("FailedToIPExport.Title", "CSV prvky, které nebyly exportovány do IP")

                    w.AddResource("TextBlock_TheseFeaturesDidntExportToIP.Text", "Tyto prvky nebyly exportovány do souboru IP")
                    w.AddResource("TextBlock_TheseFeaturesDidntImportFromCSV.Text", "Tyto prvky nebyly načtené ze souboru CSV")

                    w.AddResource("Button_PrintList.Content", "Tisk seznamu")
                    w.AddResource("Button_Close.Content", "Zavřít")


            End Select

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds a caption and four messages for failures to connect to an external application. Unlike
    ''' the two methods above, it is Public, takes the writer ByVal and has no Try block. An
    ''' exception from AddResource therefore reaches the caller, and the remaining entries of that
    ''' branch are not added. The parameter is named sLang here but is matched against the same
    ''' three codes.
    ''' </summary>
    Public Sub Localize_AutomationAccessToPowerPoint(ByVal w As ResXResourceWriter, ByVal sLang As String)

        ' As in the other methods, a code other than the three listed falls through, and none of
        ' the five keys are added.
        Select Case sLang

            Case "de"
                ' The first key holds only a short caption. The four keys after it hold the
                ' message bodies, and every key in this method starts with "msg".
                w.AddResource("msgPowerpointCaption", "PowerPoint Verbindungsfehler")
                ' Two vbCrLf in a row produce an empty line and a single one produces a line
                ' break. This value therefore shows the first clause, a blank line, the second
                ' clause, and then the request on the next line directly below.
                w.AddResource("msgPowerpointIsRunningButHandleNotAccessible", "Powerpoint läuft zwar auf diesem Rechner," & vbCrLf & vbCrLf & "aber die Prozess-Handle ist nicht zugänglich." & vbCrLf & "Bitte Starten Sie Powerpoint und den CSV-Konverter unter dem gleichen Benutzer.")
                w.AddResource("msgPowerpointCannotConnect", "Fehler bei Verbinden." & vbCrLf & vbCrLf & "Die Verbindung zu Powerpoint kann nicht hergestellt werden.")
                ' The two bitness keys differ only in which side is named as 64-bit and which as
                ' 32-bit. Each repeats the general cannot-connect text, then adds a blank line and
                ' one sentence describing the mismatch. Which key to show is left entirely to the
                ' caller.
                w.AddResource("msgPowerpointCannotConnect_PowerpointIs64Bit_CSVIs32Bit", "Fehler beim Verbinden." & vbCrLf & vbCrLf & "Die Verbindung zu Powerpoint kann nicht hergestellt werden." & vbCrLf & vbCrLf & "Powerpoint läuft als 64-Bit Prozess während der CSV-Konverter als 32-Bit Prozess läuft.")
                w.AddResource("msgPowerpointCannotConnect_PowerpointIs32Bit_CSVIs64Bit", "Fehler beim Verbinden." & vbCrLf & vbCrLf & "Die Verbindung zu Powerpoint kann nicht hergestellt werden." & vbCrLf & vbCrLf & "Powerpoint läuft als 32-Bit Prozess während der CSV-Konverter als 64-Bit Prozess läuft.")

            ' English branch, adding the same five keys with the same line-break layout.
            Case "gb"
                w.AddResource("msgPowerpointCaption", "Powerpoint Connect Error")
                w.AddResource("msgPowerpointIsRunningButHandleNotAccessible", "Powerpoint is running on this machine," & vbCrLf & vbCrLf & "but its process handle is not accessible." & vbCrLf & "Please start Powerpoint and this application from the same user.")
                w.AddResource("msgPowerpointCannotConnect", "Cannot connect." & vbCrLf & vbCrLf & "Cannot get the connection to Powerpoint.")
                w.AddResource("msgPowerpointCannotConnect_PowerpointIs64Bit_CSVIs32Bit", "Cannot connect." & vbCrLf & vbCrLf & "Cannot get the connection to Powerpoint." & vbCrLf & vbCrLf & "Powerpoint runs as 64-bit process while the CSV converter is a 32-bit process.")
                w.AddResource("msgPowerpointCannotConnect_PowerpointIs32Bit_CSVIs64Bit", "Cannot connect." & vbCrLf & vbCrLf & "Cannot get the connection to PC-DMIS." & vbCrLf & vbCrLf & "Powerpoint runs as 32-bit process while the CSV converter is a 64-bit process.")

            ' Czech branch, adding the same five keys with the same line-break layout. Its values
            ' contain diacritics, stored unchanged like the other strings.
            Case "cz"
                w.AddResource("msgPowerpointCaption", "Chyba připojení k aplikaci Powerpoint")
                w.AddResource("msgPowerpointIsRunningButHandleNotAccessible", "Powerpoint běží na tomto počítači," & vbCrLf & vbCrLf & "ale jeho proces není dostupný." & vbCrLf & "Spusťte aplikaci Powerpoint a tuto aplikaci pod stejným uživatelem.")
                w.AddResource("msgPowerpointCannotConnect", "Nelze spojit." & vbCrLf & vbCrLf & "Nelze získat připojení k aplikaci Powerpoint.")
                w.AddResource("msgPowerpointCannotConnect_PowerpointIs64Bit_CSVIs32Bit", "Nelze spojit." & vbCrLf & vbCrLf & "Nelze získat připojení k aplikaci Powerpoint." & vbCrLf & vbCrLf & "Powerpoint běží jako 64bitový proces, zatímco konvertor CSV je 32bitový proces.")
                w.AddResource("msgPowerpointCannotConnect_PowerpointIs32Bit_CSVIs64Bit", "Nelze spojit." & vbCrLf & vbCrLf & "Nelze získat připojení k PC-DMIS." & vbCrLf & vbCrLf & "Powerpoint běží jako 32bitový proces, zatímco konvertor CSV je 64bitový proces.")
        End Select

    End Sub

End Class
End Namespace
