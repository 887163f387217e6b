Namespace Localize
Partial Public Class StringRes

    ''' <summary>
    ''' Adds the menu, header and tooltip texts for one language to w, one string resource per
    ''' AddResource call. The first argument is the resource name and the second is its value.
    ''' Nothing is generated, flushed or closed here, so w has to be open on entry, and saving and
    ''' disposing it stays with the caller. ResXResourceWriter refuses further resources once it has
    ''' been generated. w is passed ByRef but is only called on and never reassigned, so the
    ''' caller's variable is left as it was.
    ''' </summary>
    Private Sub LocalizeTheContextMenuStrips(ByRef w As System.Resources.ResXResourceWriter, ByVal sLanguage As String)
        ' Only the codes "de", "gb" and "cz" write anything. There is no Case Else, so any other
        ' value falls through silently and leaves w untouched. That includes Nothing, an empty
        ' string, or a code such as "en" or "cs". The caller gets no error, and the resulting file
        ' simply lacks these keys. Because w is only used inside a matching Case, a Nothing writer
        ' raises a NullReferenceException only for those three codes. If an AddResource call
        ' throws partway through, the entries already added stay in w, because nothing is rolled
        ' back.
        Select Case sLanguage
            ' German texts. All three branches write the same keys in the same order, so they can
            ' be compared line by line. A key added to only one branch is missing from the files
            ' written for the other two languages.
            Case "de"
                ' Keys have the form element name, dot, property. Here the property is Text, and
                ' further down it is Header, ToolTip or Content. The key string is the only link
                ' between a text and whatever reads it back by name, so keep keys exactly as
                ' written. Renaming an element means changing its key in all three branches.
                w.AddResource("CheckAll_ToolStripMenuItem.Text", "Alle markieren")
                ' UncheckAll and the other five ToolStripMenuItem keys end in .Text, while the
                ' menu keys from MenuItem_MarkSet onward end in .Header. The suffix is part of the
                ' stored name, so a lookup built with the other suffix finds no entry.
                w.AddResource("UncheckAll_ToolStripMenuItem.Text", "Alle Markierungen aufheben")
                w.AddResource("CheckSelected_ToolStripMenuItem.Text", "Auswahl markieren")
                w.AddResource("UncheckSelected_ToolStripMenuItem.Text", "Markierung für Auswahl aufheben")
                w.AddResource("CheckOnlyAlignmentFeatures_ToolStripMenuItem.Text", "Nur Ausrichtung markieren")
                ' Keep key strings such as this one character for character, including their
                ' spelling. The same spelling appears in all three branches, and changing it in
                ' only one branch leaves that language without a text under the name the others
                ' use.
                w.AddResource("CheckAllExecptTheAlignmentFeatuers_ToolStripMenuItem.Text", "Alle außer Ausrichtung markieren")

                ' The key carries the command, not the language. MenuItem_MarkSet.Header is
                ' identical in the German, English and Czech branches and only the second argument
                ' changes, for example Set markieren, Mark Set and Označit sadu.
                w.AddResource("MenuItem_MarkSet.Header", "Set markieren")
                w.AddResource("MenuItem_UnmarkSet.Header", "Markierung für Set aufheben")
                w.AddResource("MenuItem_UseSetForAlignment.Header", "Benutze Set für Ausrichtung")

                w.AddResource("MenuItem_ExpandAll.Header", "Alle öffnen")
                w.AddResource("MenuItem_CollapseAll.Header", "Alle schliessen")

                ' Optisch and Taktil are two separate header entries. The Czech branch stores
                ' Optické and Dotykové under the same two keys.
                w.AddResource("MenuItem_Optical.Header", "Optisch")
                w.AddResource("MenuItem_Tactile.Header", "Taktil")

                ' Values may repeat under different keys. Alle markieren is stored here under
                ' MenuItem_MarkAll.Header and above under CheckAll_ToolStripMenuItem.Text, and
                ' changing one leaves the other as it was.
                w.AddResource("MenuItem_MarkAll.Header", "Alle markieren")
                w.AddResource("MenuItem_Mark.Header", "Markieren")
                w.AddResource("MenuItem_UnmarkAll.Header", "Alle Markierungen aufheben")
                w.AddResource("MenuItem_MarkSelected.Header", "Auswahl markieren")
                w.AddResource("MenuItem_UnmarkSelected.Header", "Markierung für Auswahl aufheben")
                w.AddResource("MenuItem_GroupSelected.Header", "Auswahl in Set gruppieren")
                w.AddResource("MenuItem_MarkCurrentGroup.Header", "Gruppe markieren")
                w.AddResource("MenuItem_UnmarkCurrentGroup.Header", "Markierung für Gruppe aufheben")
                ' The resource name splits at its last dot. UseGroup_Header.Header gives the
                ' element UseGroup_Header and the property Header, so the first Header is part of
                ' the element name. MenuItem_AusCM_Header.Header below is built the same way.
                w.AddResource("UseGroup_Header.Header", "Benutze Gruppe")
                ' MarkCurrentGroupExclusive has no MenuItem_ prefix, like UseGroup_Header. The
                ' prefix is only part of the name, so an entry is found by its full string, and
                ' adding or dropping a prefix here changes which entry a reader gets.
                w.AddResource("MarkCurrentGroupExclusive.Header", "Nur Gruppierung markieren")
                w.AddResource("MenuItem_SelectMarked.Header", "Markierung auswählen")
                w.AddResource("MenuItem_UseMarked.Header", "Benutze Markierung")

                ' The German word in MenuItem_Entferne is part of the key. It stays German in the
                ' English and Czech branches, where only the value is translated.
                w.AddResource("MenuItem_ForAlignment.Header", "Für Ausrichtung")
                w.AddResource("MenuItem_ForFixturingPoints.Header", "Für Einstellpunkte")
                w.AddResource("MenuItem_Entferne.Header", "Aus Messprogramm entfernen")

                w.AddResource("MenuItem_UseMarkedForAlignment.Header", "Benutze Markierung für Ausrichtung")

                w.AddResource("MenuItem_MarkByColor.Header", "Über Farbe markieren")

                ' These five keys name the categories Update, Convertion, Deletion, Addition and
                ' Equal. The German values all start with Elemente, the English ones with Features
                ' and the Czech ones with Prvky.
                w.AddResource("MenuItem_UpdateCandidates.Header", "Elemente zum Aktualisierung")
                w.AddResource("MenuItem_ConvertionCandidates.Header", "Elemente zum Konvertieren")
                w.AddResource("MenuItem_DeletionCandidates.Header", "Elemente zum Löschen")
                w.AddResource("MenuItem_AdditionCandidates.Header", "Elemente zum Hinzufügen")
                w.AddResource("MenuItem_EqualCandidates.Header", "Elemente ohne Änderung")

                w.AddResource("MenuItem_VectorPoints.Header", "Vektorpunkte")

                ' FlipSelected and UnflipSelected are opposite commands kept as two keys. The
                ' English values Flip selected and Unflip selected show the pairing that the
                ' German and Czech values translate.
                w.AddResource("MenuItem_FlipSelected.Header", "Auswahl umkehren")
                w.AddResource("MenuItem_UnflipSelected.Header", "Umkehrung für Auswahl aufheben")

                ' MenuItem_StandartPart.Header and MenuItem_CreateNewStandardPart.Header further
                ' down are different keys that spell the part name differently. Both spellings are
                ' used exactly as written in all three branches.
                w.AddResource("MenuItem_StandartPart.Header", "Normteil zuweisen")
                w.AddResource("MenuItem_MarkByType.Header", "Über Typ markieren")

                ' TK is kept as it stands in this value in every branch and is not expanded in any
                ' translation.
                w.AddResource("MenuItem_MarkAllMarkedTKFeatures.Header", "Alle markierten TK Elemente markieren")

                ' AusCM and EinCM are an Off/On pair, and UpdateXYZOn and UpdateXYZOff below are
                ' another. The state word sits at the start of the first pair's element name but
                ' at the end of the second pair's, so copy such key strings from this list rather
                ' than building them from one pattern.
                w.AddResource("MenuItem_AusCM_Header.Header", "Änderungsmanagment Aus")
                w.AddResource("MenuItem_EinCM_Header.Header", "Änderungsmanagment Ein")

                w.AddResource("MenuItem_UpdateXYZOn.Header", "Änderungsmanagment XYZ Ein")
                w.AddResource("MenuItem_UpdateXYZOff.Header", "Änderungsmanagment XYZ Aus")

                w.AddResource("UseMarkedIndexOrder.Header", "Berücksichtige die Indexreihenfolge der markierten Elemente")

                ' VerifyMarkedFeatures and VerifySelectedFeatures differ only in Marked versus
                ' Selected. That distinction runs through this list: marked keys and selected keys
                ' are separate entries even where their values look alike.
                w.AddResource("VerifyMarkedFeatures.Header", "Überprüfe markierte Elemente")
                w.AddResource("VerifySelectedFeatures.Header", "Überprüfe ausgewählte Elemente")
                w.AddResource("ReplaceMarkedFeatures.Header", "Ersetzte markierte Elemente")

                ' Labels, Workplane, Groups and Comments are each written as a short heading key
                ' followed by keys for their actions.
                w.AddResource("MenuItem_Labels.Header", "Sprungmarken")
                w.AddResource("MenuItem_DeleteStructurLabels.Header", "Struktur-Sprungmarken löschen")

                ' Arbeitsebenen is the value of MenuItem_Workplane.Header and, with hinzufügen
                ' added, of MenuItem_AddWorkplane.Header. The two keys remain separate, so
                ' changing one text leaves the other as it was.
                w.AddResource("MenuItem_Workplane.Header", "Arbeitsebenen")
                w.AddResource("MenuItem_AddWorkplane.Header", "Arbeitsebenen hinzufügen")

                w.AddResource("MenuItem_Groups.Header", "Gruppen")
                w.AddResource("MenuItem_AddGroups.Header", "Gruppen hinzufügen")
                w.AddResource("MenuItem_DeleteGroups.Header", "Gruppen löschen")
                w.AddResource("MenuItem_ExpandGroups.Header", "Gruppen öffnen")
                w.AddResource("MenuItem_CollapseGroups.Header", "Gruppen schließen")

                w.AddResource("MenuItem_Comments.Header", "Kommentare")
                w.AddResource("MenuItem_MessprogrammAnzeigen.Header", "Messprogramm anzeigen")
                ' The ON in MenuItem_CommentsFullDisplayON is upper case, while its partner ends
                ' in Off. ResourceManager lookups are case-sensitive unless IgnoreCase is set, so
                ' keep the casing exactly as written.
                w.AddResource("MenuItem_CommentsFullDisplayON.Header", "Vollbild anzeigen Ein")
                w.AddResource("MenuItem_CommentsFullDisplayOff.Header", "Vollbild anzeigen Aus")

                ' This header is among the longest values here. Each value is stored as one
                ' string, so a long text needs no special handling in this method.
                w.AddResource("CreateMeasurementRoutineWithSectionCutPlanes.Header", "Erstelle Messprogramm mit Schnittebenen")

                w.AddResource("MenuItem_CreateNewStandardPart.Header", "Neues Normteil zuweisen")
                w.AddResource("MenuItem_AssignExistingStandardPart.Header", "Vorhandenes Normteil zuweisen")
                w.AddResource("MenuItem_SwapSymmetry.Header", "Umschalten der Symmetrie")

                ' MenuItem_File.Header here and GridViewColumn_File.Header further down carry the
                ' same text but are separate keys, one per element. Each can therefore be worded
                ' differently without affecting the other.
                w.AddResource("MenuItem_File.Header", "Datei")
                ' MenuItem_Beenden keeps its German element name in every branch. The English and
                ' Czech branches store Exit and Konec under it.
                w.AddResource("MenuItem_Beenden.Header", "Beenden")

                ' Several values in the import headers that follow are the same string in two or
                ' more branches, such as Import FUM and Import XYZ. They are still written in each
                ' branch, because each language's entries come only from its own Case.
                w.AddResource("MenuItem_ReadPP.Header", "Einlesen Messprogramm")
                w.AddResource("MenuItem_Dispatcher.Header", "Zuteiler")
                w.AddResource("MenuItem_ImportFUM.Header", "Import FUM")
                w.AddResource("MenuItem_ImportFunktionsmasskatalog.Header", "Import Funktionsmasskatalog")
                w.AddResource("MenuItem_ImportXYZFile.Header", "Import XYZ")

                ' MenuItem_CompareFiles.Header is followed by three choices: TwoExternal,
                ' ExternalWithInternal and Internal. All four are separate keys, with no link
                ' between them except their place in this list.
                w.AddResource("MenuItem_CompareFiles.Header", "Vergleiche Prüfpläne")
                w.AddResource("MenuItem_CompareTwoExternalFiles.Header", "Zwei externe")
                w.AddResource("MenuItem_CompareExternalWithInternalFiles.Header", "Intern mit Extern")
                w.AddResource("MenuItem_Internal.Header", "Intern")

                w.AddResource("MenuItem_ImportBFCFile.Header", "Import BFC")
                w.AddResource("MenuItem_OpenFile.Header", "Datei öffnen")
                w.AddResource("MenuItem_OpenFileFolder.Header", "Ordnerpfad öffnen")

                w.AddResource("MenuItem_ImportCSV.Header", "Import CSV")
                w.AddResource("MenuItem_ImportIppDmsDialog.Header", "Import I++DMS")
                ' MenuItem_ImportRecent gets a .Header here and a .ToolTip below. The German
                ' wordings differ, Wiederhole letzten Import and Letztes Einlesen wiederholen, for
                ' one element.
                w.AddResource("MenuItem_ImportRecent.Header", "Wiederhole letzten Import")
                w.AddResource("MenuItem_ImportINS.Header", "Import INS")
                w.AddResource("MenuItem_ImportEBM.Header", "Import EBM")
                w.AddResource("MenuItem_ImportCSVFileFromComment.Header", "Import eingebundene CSV-Datei")
                w.AddResource("MenuItem_ImportIppDMSFileFromComment.Header", "Import eingebundene I++DMS-Datei")
                w.AddResource("MenuItem_AddLeftFeatures.Header", "Linke Elemente hinzufügen")
                w.AddResource("MenuItem_CSV.Header", "CSV")

                ' Tooltip keys are written independently of the header keys above and do not
                ' always reuse the header's element name. For example,
                ' MenuItem_ImportIppDms.ToolTip stands beside MenuItem_ImportIppDmsDialog.Header,
                ' and MenuItem_ImportEMB.ToolTip beside MenuItem_ImportEBM.Header. Pair a tooltip
                ' with its element by the key as written, not by position in this list.
                w.AddResource("MenuItem_ImportCSV.ToolTip", "Import von CSV-Dateien")
                w.AddResource("MenuItem_ImportIppDms.ToolTip", "Import von I++DMS Dateien")
                w.AddResource("MenuItem_ImportRecent.ToolTip", "Letztes Einlesen wiederholen")
                ' MenuItem_ImportImbedded.ToolTip has no matching .Header key anywhere in this
                ' method. The nearest headers are the two entries ending in FromComment.
                w.AddResource("MenuItem_ImportImbedded.ToolTip", "Einlesen der eingebetteten Datei(en)")
                w.AddResource("MenuItem_ImportINS.ToolTip", "Import von INS-Dateien")
                w.AddResource("MenuItem_ImportEMB.ToolTip", "Import von EBM-Dateien")
                w.AddResource("MenuItem_ImportCSVFileFromComment.ToolTip", "Import von eingebundenen CSV-Dateien aus dem Messprogramm")
                w.AddResource("MenuItem_AddLeftFeatures.ToolTip", "Erstellen einer Datei die auch die linken CSV Elemente enthält")

                ' One element name can carry two entries, one per property. Here
                ' MenuItem_CompareTwoCSVFiles gets both a .Header and a .ToolTip value, and each
                ' is stored and replaced on its own.
                w.AddResource("MenuItem_CompareTwoCSVFiles.Header", "Vergleiche CSV- Dateien")
                w.AddResource("MenuItem_CompareTwoCSVFiles.ToolTip", "Vergleich zweier CSV-Dateien")

                ' MenuItem_ReadPP gets its .ToolTip here, far from its .Header further up.
                ' Placement in this list only sets the order of entries in the written file.
                w.AddResource("MenuItem_ReadPP.ToolTip", "Einlesen des Messprogramms")

                ' The tooltip key uses the element name MenuItem_DispatcherEinrichten, while the
                ' header uses MenuItem_Dispatcher. As far as the keys go, they are different
                ' elements.
                w.AddResource("MenuItem_DispatcherEinrichten.ToolTip", "Einrichten des PC-DMIS Zuteilers")

                w.AddResource("MenuItem_ImportFUM.ToolTip", "Import von Funktionsmass-Dateien")
                w.AddResource("MenuItem_ImportFunktionsmasskatalog.ToolTip", "Import eines Funktionsmasskataloges")

                ' ControlChars.CrLf puts a carriage return and line feed into the stored value, so
                ' this tooltip shows as two lines. The line continuation in the source only joins
                ' the two literals and adds no break of its own.
                w.AddResource("Button_F9.ToolTip", "Doppelklick springt zum Funktionsmass" & ControlChars.CrLf &
                              "im PC-DMIS Bearbeitungsfenster")

                w.AddResource("Button_Drucken.ToolTip", "Drucken")

                ' The stored value is one string. Its first literal has 43 characters, so CrLf
                ' sits at positions 43 and 44 (counting from 0) and the second line starts at 45.
                ' The second literal adds 31 characters, for 76 in total.
                w.AddResource("DataGridCell_PosNr.ToolTip", "Doppelklick springt im Funktionsmasskatalog" & ControlChars.CrLf &
                              "zur Folie mir dem Funktionsmass")

                ' Schreibe_Funktionsmasse and Verify_Funktionsmasse are tooltip keys. The headers
                ' Verify_SelectedFunktionsmasse and Verify_MarkedFunktionsmasse further down are
                ' separate elements with keys of their own.
                w.AddResource("Schreibe_Funktionsmasse.ToolTip", "Schreibe Funktionsmasse")
                w.AddResource("Verify_Funktionsmasse.ToolTip", "Überprüfe Funktionsmasse")

                w.AddResource("Filter_Fahrzeugstrukturkennzeichen.ToolTip", "Funktionsmasse über Fahreugstrukturkennzeichen filtern")
                w.AddResource("Filter_GruppiereFunktionsmasseMTA.ToolTip", "MTA Funktionsmasse gruppieren")
                w.AddResource("Filter_FeatureAndOperationsInExecutionOrder.ToolTip", "Elemente gruppieren")

                ' There are five ToggleButton_ keys: Level4Schalter, BitOnLayerFilter,
                ' ChangeFeaturesSchalter, RunoutPointIsZero and CenterlineSchalter. Schalter is
                ' part of three of those names and, like the other German words in keys, stays in
                ' the key for every language.
                w.AddResource("ToggleButton_Level4Schalter.ToolTip", "Level 4 Schalter")

                w.AddResource("ToggleButton_BitOnLayerFilter.ToolTip", "Schalter für die Anzeigen der Bit auf Layer Filter")
                ' ComboBox_SelectBitOnLayerFilter is a separate element from the toggle above it.
                ' The two share only the BitOnLayerFilter part of the name.
                w.AddResource("ComboBox_SelectBitOnLayerFilter.ToolTip", "Bit auf Layer Filter auswählen")

                w.AddResource("ToggleButton_ChangeFeaturesSchalter.ToolTip", "Schalter für die Anzeige der Elemente zum Aktualisieren")
                w.AddResource("ToggleButton_RunoutPointIsZero.ToolTip", "Schalter für die Anzeige der Elemente bei denen der Runout Punkt berechnet wurde")

                w.AddResource("ToggleButton_CenterlineSchalter.ToolTip", "Centerline Schalter")

                w.AddResource("Filter_FeatureAndOperationByLevel.ToolTip", "Filtern über Level")

                ' Seven change-feature filters follow. The first four keys start with
                ' Filter_ChangeFeatures and the last three end in ChangeDetected. Six of the
                ' German values share the stem Filtern über die Elemente zum Aktualisieren, while
                ' the first says alle Elemente.
                w.AddResource("Filter_ChangeFeaturesAll.ToolTip", "Filtern über alle Elemente zum Aktualisieren")
                w.AddResource("Filter_ChangeFeaturesXYZ.ToolTip", "Filtern über die Elemente zum Aktualisieren mit Nennwertänderung")
                w.AddResource("Filter_ChangeFeaturesNoXYZ.ToolTip", "Filtern über die Elemente zum Aktualisieren ohne Nennwertänderung")
                w.AddResource("Filter_ChangeFeaturesMissingFidesLine.ToolTip", "Filtern über die Elemente zum Aktualisieren mit fehlender Fideszeile")
                w.AddResource("Filter_ToleranceChangeDetected.ToolTip", "Filtern über die Elemente zum Aktualisieren mit Toleranzänderung")
                w.AddResource("Filter_KFieldChangeDetected.ToolTip", "Filtern über die Elemente zum Aktualisieren mit Änderung auf K-Feld")
                w.AddResource("Filter_ReportVectorChangeDetected.ToolTip", "Filtern über die Elemente zum Aktualisieren mit Änderung auf Reportvektor")

                ' The five Mappen_ tooltips form one set, one text per mapping state. Each branch
                ' writes all five, so a language file never holds only part of the set.
                w.AddResource("Mappen_NotMapped.ToolTip", "Kein Abgleich")
                ' The four mapped states combine two choices, Unique or Multiple and Koordinate or
                ' PointID, giving 2 x 2 = 4 keys. Mappen_NotMapped makes five texts in the set.
                w.AddResource("Mappen_ByUniqueKoordinate.ToolTip", "Abgleich über einzige Koordinate")
                w.AddResource("Mappen_ByMultipleKoordinate.ToolTip", "Abgleich über mehrere Koordinaten")
                w.AddResource("Mappen_ByUniquePointID.ToolTip", "Abgleich über einzigen Elementnamen")
                w.AddResource("Mappen_ByMultiplePointID.ToolTip", "Abgleich über mehrere Elementnamen")

                ' Feature status tooltips. Each key stands for one state and receives one fixed
                ' sentence, with no placeholders filled in at run time.
                w.AddResource("FeatureIsIncompletelyDefined.ToolTip", "Element ist nicht vollständig definiert")
                w.AddResource("FeatureIsAlreadyPresentPartially.ToolTip", "Element ist bereits partiell vorhanden")
                ' IsNormteilMissing and TheAssignedNormteilTypIsNotSupported describe the assigned
                ' standard part, while the other three status keys here describe the feature
                ' itself.
                w.AddResource("IsNormteilMissing.ToolTip", "Das definierte Normteil ist nicht vorhanden")
                w.AddResource("TheAssignedNormteilTypIsNotSupported.ToolTip", "Der zugewiesene Normteiltyp wird nicht unterstützt")
                w.AddResource("FeatureIsNotSupported.ToolTip", "Dieser Elementtyp wird nicht unterstützt")

                ' AlignmentIsPresentPartially and AlignmentIsPresent are the partial and complete
                ' cases of one state. The German value for the complete case adds vollständig,
                ' which separates it from the partial one.
                w.AddResource("AlignmentIsPresentPartially.ToolTip", "Ausrichtung ist bereits partiell vorhanden")
                w.AddResource("AlignmentIsPresent.ToolTip", "Ausrichtung ist bereits vollständig vorhanden")

                w.AddResource("VektorPointAlignmentIsPresent.ToolTip", "Vektorpunkt Ausrichtung ist bereits vorhanden")

                ' The Flipped variants are separate keys from their plain counterparts. Both must
                ' be present in every branch even where the wording differs only by one word.
                w.AddResource("WriteFeature.ToolTip", "Element schreiben")
                w.AddResource("WriteFeatureFlipped.ToolTip", "Element schreiben geflipped")

                w.AddResource("WriteVectorPoint.ToolTip", "Vektorpunkt schreiben")
                w.AddResource("WriteVectorPointFlipped.ToolTip", "Vektorpunkt schreiben geflipped")

                ' Six feature-block tooltips follow: RunCollisionDetection, Delete and Select,
                ' each once for the whole block and once with Partial in the key, so 3 x 2 = 6
                ' entries.
                w.AddResource("RunCollisionDetectionOnFeatureBlock.ToolTip", "Elementblock mit Kollisionserkennung überprüfen")
                w.AddResource("RunCollisionDetectionOnPartialFeatureBlock.ToolTip", "Partiellen Elementblock mit Kollisionserkennung überprüfen")
                w.AddResource("DeleteFeatureBlock.ToolTip", "Elementblock entfernen")
                w.AddResource("DeletePartialFeatureBlock.ToolTip", "Partiellen Elementblock entfernen")
                w.AddResource("SelectFeatureBlock.ToolTip", "Elementblock auswählen")
                w.AddResource("SelectPartialFeatureBlock.ToolTip", "Partiellen Elementblock auswählen")

                ' The alignment-block tooltips pair Delete and Select with three block kinds,
                ' plain, Partial and VectorPoint, giving 2 x 3 = 6 keys.
                w.AddResource("DeleteAlignmentBlock.ToolTip", "Block mit Ausrichtung entfernen")
                w.AddResource("DeletePartialAlignmentBlock.ToolTip", "Block mit partieller Ausrichtung entfernen")
                w.AddResource("DeleteVectorPointAlignmentBlock.ToolTip", "Block mit PO Vektorpunkt Ausrichtung entfernen")
                w.AddResource("SelectAlignmentBlock.ToolTip", "Block mit Ausrichtung auswählen")
                w.AddResource("SelectPartialAlignmentBlock.ToolTip", "Block mit partieller Ausrichtung auswählen")
                w.AddResource("SelectVectorPointAlignmentBlock.ToolTip", "Block mit PO Vektorpunkt Ausrichtung auswählen")

                ' Sortieren and Filtern are German element names used as keys. The English branch
                ' stores Sorting and Filtering under them.
                w.AddResource("Sortieren.ToolTip", "Sortieren")
                w.AddResource("Filtern.ToolTip", "Filtern")

                ' Select_Language.ToolTip is a separate key from MenuItem_Language.Header further
                ' down. Their German values are Sprache wählen and Sprache, so changing one leaves
                ' the other as it was.
                w.AddResource("Select_Language.ToolTip", "Sprache wählen")

                w.AddResource("MenuItem_View.Header", "Ansicht")

                w.AddResource("MenuItem_SaveCMStatus.Header", "Speichern des Änderungszustands")

                ' MenuItem_Settings.Header is followed by three file entries: IPDFile, ProbeFile
                ' and StandardpartFile. StandardpartFile has a lower-case p, unlike StandardPart
                ' in the keys above, and with case-sensitive lookup the two spellings are
                ' different names.
                w.AddResource("MenuItem_Settings.Header", "Einstellungen")
                w.AddResource("MenuItem_IPDFile.Header", "IPD Datei")
                w.AddResource("MenuItem_ProbeFile.Header", "Tasterdatei")
                w.AddResource("MenuItem_StandardpartFile.Header", "Normteile Datei")

                w.AddResource("GridViewColumn_File.Header", "Datei")
                w.AddResource("GridViewColumn_VWMP.Header", "Messprinzip")
                w.AddResource("GridViewColumn_Set.Header", "Set")

                ' Label_Pitch.Content is the only key in this method with the .Content suffix.
                w.AddResource("Label_Pitch.Content", "Steigung")

                w.AddResource("Verify_SelectedFunktionsmasse.Header", "Überprüfe Auswahl")
                w.AddResource("Verify_MarkedFunktionsmasse.Header", "Überprüfe markierte")
                w.AddResource("ToggleFunktionsmassArt.Header", "Funktionsmassart umschalten")

                ' Unlike the keys around them, FzStrukturKz_On, FzStrukturKz_Off and Filter_Typ
                ' have no .Property part. Anything that reads them back has to use the bare name.
                w.AddResource("FzStrukturKz_On", "Ein")
                w.AddResource("FzStrukturKz_Off", "Aus")

                w.AddResource("Filter_Typ", "Typ")

                ' Language names are written in the branch's own language, so the language menu in
                ' each file lists all three languages in that language.
                w.AddResource("MenuItem_Language.Header", "Sprache")
                w.AddResource("MenuItem_German.Header", "Deutsch")
                w.AddResource("MenuItem_English.Header", "Englisch")
                w.AddResource("MenuItem_Czech.Header", "Tschechisch")

                ' MeasurementRoutineHasChanges and MeasurementRoutineWithoutChanges are the texts
                ' for a routine with and without changes. They are the last two calls in every
                ' branch.
                w.AddResource("MeasurementRoutineHasChanges.ToolTip", "Messprogramm hat Änderungen")
                w.AddResource("MeasurementRoutineWithoutChanges.ToolTip", "Messprogramm ohne Änderungen")

            ' English texts are written under the code "gb", not "en". A caller passing "en" gets
            ' nothing written. This branch uses the same keys and order as the "de" branch.
            Case "gb"
                ' The English branch reuses the German-derived keys unchanged, so passing gb
                ' changes only the values. For example, CheckAll_ToolStripMenuItem.Text holds Alle
                ' markieren in the German file and Check all in this one.
                w.AddResource("CheckAll_ToolStripMenuItem.Text", "Check all")
                w.AddResource("UncheckAll_ToolStripMenuItem.Text", "Uncheck all")
                w.AddResource("CheckSelected_ToolStripMenuItem.Text", "Check selected")
                w.AddResource("UncheckSelected_ToolStripMenuItem.Text", "Uncheck selected")
                w.AddResource("CheckOnlyAlignmentFeatures_ToolStripMenuItem.Text", "Check only the alignment")
                w.AddResource("CheckAllExecptTheAlignmentFeatuers_ToolStripMenuItem.Text", "Check all execpt the alignment")

                w.AddResource("MenuItem_MarkSet.Header", "Mark Set")
                w.AddResource("MenuItem_UnmarkSet.Header", "Unmark Set")
                w.AddResource("MenuItem_UseSetForAlignment.Header", "Use Set for Alignment")

                w.AddResource("MenuItem_ExpandAll.Header", "Expand all")
                w.AddResource("MenuItem_CollapseAll.Header", "Collapse all")

                w.AddResource("MenuItem_Optical.Header", "Optical")
                w.AddResource("MenuItem_Tactile.Header", "Tactile")

                ' Mark all here and Check all above are different English words for two keys whose
                ' German values are both Alle markieren. Wording in one language does not have to
                ' follow another.
                w.AddResource("MenuItem_MarkAll.Header", "Mark all")
                w.AddResource("MenuItem_Mark.Header", "Mark")
                w.AddResource("MenuItem_UnmarkAll.Header", "Unmark all")
                w.AddResource("MenuItem_MarkSelected.Header", "Mark selected")
                w.AddResource("MenuItem_UnmarkSelected.Header", "Unmark selected")
                w.AddResource("MenuItem_GroupSelected.Header", "Group selected in Set")
                w.AddResource("MenuItem_MarkCurrentGroup.Header", "Mark group")
                w.AddResource("MenuItem_UnmarkCurrentGroup.Header", "Unmark group")
                w.AddResource("UseGroup_Header.Header", "Use group")
                w.AddResource("MarkCurrentGroupExclusive.Header", "Only mark group")
                w.AddResource("MenuItem_SelectMarked.Header", "Select marked")
                w.AddResource("MenuItem_UseMarked.Header", "Use marked")

                w.AddResource("MenuItem_ForAlignment.Header", "For Alignment")
                w.AddResource("MenuItem_ForFixturingPoints.Header", "For Fixture Points")
                w.AddResource("MenuItem_Entferne.Header", "Delete from measurement routine")

                w.AddResource("MenuItem_UseMarkedForAlignment.Header", "Use marked for Alignment")

                w.AddResource("MenuItem_MarkByColor.Header", "Mark By Color")

                w.AddResource("MenuItem_UpdateCandidates.Header", "Features for Update")
                w.AddResource("MenuItem_ConvertionCandidates.Header", "Features for Convertion")
                w.AddResource("MenuItem_DeletionCandidates.Header", "Features for Deletion")
                w.AddResource("MenuItem_AdditionCandidates.Header", "Features for Addition")
                w.AddResource("MenuItem_EqualCandidates.Header", "Features without Change")

                w.AddResource("MenuItem_VectorPoints.Header", "Vector Points")

                w.AddResource("MenuItem_FlipSelected.Header", "Flip selected")
                w.AddResource("MenuItem_UnflipSelected.Header", "Unflip selected")

                ' In this branch a blank line separates MenuItem_StandartPart and
                ' MenuItem_MarkByType, unlike the German branch. Blank lines have no effect,
                ' because only the sequence of calls decides what is written.
                w.AddResource("MenuItem_StandartPart.Header", "Assign standardpart")

                w.AddResource("MenuItem_MarkByType.Header", "Mark By Type")

                w.AddResource("MenuItem_MarkAllMarkedTKFeatures.Header", "Mark all marked TK Features")

                ' Change Management Off comes before On in all three branches, because the call
                ' order is AusCM and then EinCM. The Off/On words are inside the values and are
                ' not taken from the key.
                w.AddResource("MenuItem_AusCM_Header.Header", "Change Management Off")
                w.AddResource("MenuItem_EinCM_Header.Header", "Change Management On")

                w.AddResource("MenuItem_UpdateXYZOn.Header", "Change Management XYZ On")
                w.AddResource("MenuItem_UpdateXYZOff.Header", "Change Management XYZ Off")

                w.AddResource("UseMarkedIndexOrder.Header", "Use the index order of the marked features")

                w.AddResource("VerifyMarkedFeatures.Header", "Verify marked features")
                w.AddResource("VerifySelectedFeatures.Header", "Verify selected features")
                w.AddResource("ReplaceMarkedFeatures.Header", "Replace marked features")

                w.AddResource("MenuItem_Labels.Header", "Labels")
                w.AddResource("MenuItem_DeleteStructurLabels.Header", "Delete structur labels")

                w.AddResource("MenuItem_Workplane.Header", "Workplanes")
                w.AddResource("MenuItem_AddWorkplane.Header", "Add Workplanes")

                w.AddResource("MenuItem_Groups.Header", "Groups")
                w.AddResource("MenuItem_AddGroups.Header", "Add groups")
                w.AddResource("MenuItem_DeleteGroups.Header", "Delete groups")
                w.AddResource("MenuItem_ExpandGroups.Header", "Expand groups")
                w.AddResource("MenuItem_CollapseGroups.Header", "Collapse groups")

                w.AddResource("MenuItem_Comments.Header", "Comments")
                ' MenuItem_MessprogrammAnzeigen has a German element name with an English value
                ' here. The element name is the same in every branch.
                w.AddResource("MenuItem_MessprogrammAnzeigen.Header", "Show measurement routine")
                w.AddResource("MenuItem_CommentsFullDisplayON.Header", "Display full screen On")
                w.AddResource("MenuItem_CommentsFullDisplayOff.Header", "Display full screen Off")

                w.AddResource("CreateMeasurementRoutineWithSectionCutPlanes.Header", "Create measurement routine with section cut planes")

                w.AddResource("MenuItem_CreateNewStandardPart.Header", "Assign new Standard Part")
                w.AddResource("MenuItem_AssignExistingStandardPart.Header", "Assign existing Standard Part")
                w.AddResource("MenuItem_SwapSymmetry.Header", "Swap Symmetry")

                w.AddResource("MenuItem_File.Header", "File")
                w.AddResource("MenuItem_Beenden.Header", "Exit")

                ' Read part program is the English value under MenuItem_ReadPP.Header. The tooltip
                ' for the same element name is written later as Read the part program.
                w.AddResource("MenuItem_ReadPP.Header", "Read part program")
                w.AddResource("MenuItem_Dispatcher.Header", "Dispatcher")
                w.AddResource("MenuItem_ImportFUM.Header", "Import FUM")
                w.AddResource("MenuItem_ImportFunktionsmasskatalog.Header", "Import Funktionsmasskatalog")
                w.AddResource("MenuItem_ImportXYZFile.Header", "Import XYZ")

                w.AddResource("MenuItem_CompareFiles.Header", "Compare inspection files")
                w.AddResource("MenuItem_CompareTwoExternalFiles.Header", "Two external")
                w.AddResource("MenuItem_CompareExternalWithInternalFiles.Header", "Internal with external")
                w.AddResource("MenuItem_Internal.Header", "Internal")

                w.AddResource("MenuItem_ImportBFCFile.Header", "Import BFC")
                w.AddResource("MenuItem_OpenFile.Header", "Open File")
                w.AddResource("MenuItem_OpenFileFolder.Header", "Open Folder")

                w.AddResource("MenuItem_ImportCSV.Header", "Import CSV")
                w.AddResource("MenuItem_ImportIppDmsDialog.Header", "Import I++DMS")
                w.AddResource("MenuItem_ImportRecent.Header", "Repeat recent Import")
                w.AddResource("MenuItem_ImportINS.Header", "Import INS")
                w.AddResource("MenuItem_ImportEBM.Header", "Import EBM")
                w.AddResource("MenuItem_ImportCSVFileFromComment.Header", "Import imbedded CSV file")
                w.AddResource("MenuItem_ImportIppDMSFileFromComment.Header", "Import imbedded I++DMS file")
                w.AddResource("MenuItem_AddLeftFeatures.Header", "Add left features")
                w.AddResource("MenuItem_CSV.Header", "CSV")

                ' The English tooltips use the same element names as the German branch, including
                ' MenuItem_ImportIppDms and MenuItem_ImportEMB, which differ from their header
                ' names. This keeps each English text under the same key as its German
                ' counterpart.
                w.AddResource("MenuItem_ImportCSV.ToolTip", "Import of CSV files")
                w.AddResource("MenuItem_ImportIppDms.ToolTip", "Import of I++DMS files")
                w.AddResource("MenuItem_ImportRecent.ToolTip", "Repeat the last import")
                w.AddResource("MenuItem_ImportImbedded.ToolTip", "Import from the imbedded file(s)")
                w.AddResource("MenuItem_ImportINS.ToolTip", "Import of INS files")
                w.AddResource("MenuItem_ImportEMB.ToolTip", "Import of EBM files")
                w.AddResource("MenuItem_ImportCSVFileFromComment.ToolTip", "Import of imbedded CSV file from the measurement routine")
                w.AddResource("MenuItem_AddLeftFeatures.ToolTip", "Create a file that contains also the left CSV features")

                w.AddResource("MenuItem_CompareTwoCSVFiles.Header", "Compare CSV files")
                w.AddResource("MenuItem_CompareTwoCSVFiles.ToolTip", "Compare two CSV files")

                w.AddResource("MenuItem_ReadPP.ToolTip", "Read the part program")

                w.AddResource("MenuItem_DispatcherEinrichten.ToolTip", "Setup PC-DMIS dispatcher")

                w.AddResource("MenuItem_ImportFUM.ToolTip", "Import of Funktionsmass files")
                w.AddResource("MenuItem_ImportFunktionsmasskatalog.ToolTip", "Import of a Funktionsmasskatalog")

                ' This is the same two-line tooltip as in the German branch. The spaces before the
                ' second literal are only source indentation, sit outside the quotes, and are not
                ' part of the stored value.
                w.AddResource("Button_F9.ToolTip", "Double click jumps to the Funktionsmass command" & ControlChars.CrLf &
                                                   "in the PC-DMIS edit window")

                w.AddResource("Button_Drucken.ToolTip", "Print")

                ' The CrLf splits this value into two lines, so the first literal ends without a
                ' trailing space. Adding one would leave a stray space at the end of the first
                ' tooltip line.
                w.AddResource("DataGridCell_PosNr.ToolTip", "Double click jumps in the Funktionsmasskatalog" & ControlChars.CrLf &
                                                            "to the slide with the Funktionsmass")

                ' Funktionsmasse stays in the English values as a German term, just as it appears
                ' in the key names.
                w.AddResource("Schreibe_Funktionsmasse.ToolTip", "Write Funktionsmasse")
                w.AddResource("Verify_Funktionsmasse.ToolTip", "Verify Funktionsmasse")

                w.AddResource("Filter_Fahrzeugstrukturkennzeichen.ToolTip", "Filter Funktionsmasse by Fahreugstrukturkennzeichen")
                w.AddResource("Filter_GruppiereFunktionsmasseMTA.ToolTip", "Group MTA Funktionsmasse")
                w.AddResource("Filter_FeatureAndOperationsInExecutionOrder.ToolTip", "Group Features")

                w.AddResource("ToggleButton_Level4Schalter.ToolTip", "Level 4 toggle")

                w.AddResource("ToggleButton_BitOnLayerFilter.ToolTip", "Switch to show the bits on layer filter")
                w.AddResource("ComboBox_SelectBitOnLayerFilter.ToolTip", "Select bit on layer filter")

                w.AddResource("ToggleButton_ChangeFeaturesSchalter.ToolTip", "Change features toggle")
                w.AddResource("ToggleButton_RunoutPointIsZero.ToolTip", "Toggle to show the ESF where the runout point was computed")

                w.AddResource("ToggleButton_CenterlineSchalter.ToolTip", "Centerline toggle")

                w.AddResource("Filter_FeatureAndOperationByLevel.ToolTip", "Filter by Level")

                ' Change features in these English values matches ChangeFeatures in the keys,
                ' while the German values say Elemente zum Aktualisieren for the same filters.
                w.AddResource("Filter_ChangeFeaturesAll.ToolTip", "Filter by all change features")
                w.AddResource("Filter_ChangeFeaturesXYZ.ToolTip", "Filter by change features with change on nominals")
                w.AddResource("Filter_ChangeFeaturesNoXYZ.ToolTip", "Filter by change features without change on nominals")
                w.AddResource("Filter_ChangeFeaturesMissingFidesLine.ToolTip", "Filter by change features where the fides line is missing")
                w.AddResource("Filter_ToleranceChangeDetected.ToolTip", "Filter by change features with change on tolerance")
                w.AddResource("Filter_KFieldChangeDetected.ToolTip", "Filter by change features with change on K-Fields")
                w.AddResource("Filter_ReportVectorChangeDetected.ToolTip", "Filter by change features with change on report vector")

                w.AddResource("Mappen_NotMapped.ToolTip", "Not mapped")
                w.AddResource("Mappen_ByUniqueKoordinate.ToolTip", "Mapped by single coordinate")
                w.AddResource("Mappen_ByMultipleKoordinate.ToolTip", "Mapped by multiple coordinates")
                w.AddResource("Mappen_ByUniquePointID.ToolTip", "Mapped by single feature name")
                w.AddResource("Mappen_ByMultiplePointID.ToolTip", "Mapped by multiple feature names")

                w.AddResource("FeatureIsIncompletelyDefined.ToolTip", "Feature is not defined completely")
                w.AddResource("FeatureIsAlreadyPresentPartially.ToolTip", "Feature is already present partially")
                w.AddResource("IsNormteilMissing.ToolTip", "The defined standard part is not present")
                w.AddResource("TheAssignedNormteilTypIsNotSupported.ToolTip", "The assigned standard part is not supported")
                w.AddResource("FeatureIsNotSupported.ToolTip", "This feature type is not supported")

                w.AddResource("AlignmentIsPresentPartially.ToolTip", "Alignment is already present partially")
                w.AddResource("AlignmentIsPresent.ToolTip", "Alignment is already present")

                w.AddResource("VektorPointAlignmentIsPresent.ToolTip", "Vector point alignment is already present")

                w.AddResource("WriteFeature.ToolTip", "Write feature")
                w.AddResource("WriteFeatureFlipped.ToolTip", "Write feature flipped")

                w.AddResource("WriteVectorPoint.ToolTip", "Write vektor point")
                w.AddResource("WriteVectorPointFlipped.ToolTip", "Write vektor point flipped")

                w.AddResource("RunCollisionDetectionOnFeatureBlock.ToolTip", "Run collision detection on feature block")
                w.AddResource("RunCollisionDetectionOnPartialFeatureBlock.ToolTip", "Run collision detection on partial feature block")
                w.AddResource("DeleteFeatureBlock.ToolTip", "Delete feature block")
                w.AddResource("DeletePartialFeatureBlock.ToolTip", "Delete partial feature block")
                w.AddResource("SelectFeatureBlock.ToolTip", "Select feature block")
                w.AddResource("SelectPartialFeatureBlock.ToolTip", "Select partial feature block")

                w.AddResource("DeleteAlignmentBlock.ToolTip", "Delete block with alignment")
                w.AddResource("DeletePartialAlignmentBlock.ToolTip", "Delete block with partial alignment")
                w.AddResource("DeleteVectorPointAlignmentBlock.ToolTip", "Delete block with PO vektor point alignment")
                w.AddResource("SelectAlignmentBlock.ToolTip", "Select block with alignment")
                w.AddResource("SelectPartialAlignmentBlock.ToolTip", "Select block with partial alignment")
                w.AddResource("SelectVectorPointAlignmentBlock.ToolTip", "Select block with PO vector point alignment")

                w.AddResource("Sortieren.ToolTip", "Sorting")
                w.AddResource("Filtern.ToolTip", "Filtering")

                w.AddResource("Select_Language.ToolTip", "Select language")

                ' View, Save change status and Settings are written after the tooltip block and
                ' before the grid column headers, in the same place in each branch.
                w.AddResource("MenuItem_View.Header", "View")

                w.AddResource("MenuItem_SaveCMStatus.Header", "Save change status")

                w.AddResource("MenuItem_Settings.Header", "Settings")
                w.AddResource("MenuItem_IPDFile.Header", "IPD File")
                w.AddResource("MenuItem_ProbeFile.Header", "Probe File")
                w.AddResource("MenuItem_StandardpartFile.Header", "Standard Parts File")

                ' GridViewColumn_Set.Header holds Set, the same text as the German branch, while
                ' the Czech branch stores Sada. VWMP is used as the element name exactly as it
                ' stands.
                w.AddResource("GridViewColumn_File.Header", "File")
                w.AddResource("GridViewColumn_VWMP.Header", "Measuring Principle")
                w.AddResource("GridViewColumn_Set.Header", "Set")

                w.AddResource("Label_Pitch.Content", "Pitch")

                w.AddResource("Verify_SelectedFunktionsmasse.Header", "Verify selected")
                w.AddResource("Verify_MarkedFunktionsmasse.Header", "Verify marked")
                w.AddResource("ToggleFunktionsmassArt.Header", "Toggle Funktionsmassart")

                ' On and Off here are stored under the bare FzStrukturKz keys. The On and Off in
                ' the change management headers are only parts of longer values under .Header
                ' keys.
                w.AddResource("FzStrukturKz_On", "On")
                w.AddResource("FzStrukturKz_Off", "Off")

                w.AddResource("Filter_Typ", "Type")

                ' The English branch names the languages German, English and Czech.
                ' MenuItem_English.Header therefore reads English in this file, Englisch in the
                ' German file and Angličtina in the Czech file.
                w.AddResource("MenuItem_Language.Header", "Language")
                w.AddResource("MenuItem_German.Header", "German")
                w.AddResource("MenuItem_English.Header", "English")
                w.AddResource("MenuItem_Czech.Header", "Czech")

                w.AddResource("MeasurementRoutineHasChanges.ToolTip", "Measurement routine has changes")
                w.AddResource("MeasurementRoutineWithoutChanges.ToolTip", "Measurement routine without changes")

            ' Czech texts are written under the code "cz", not "cs", and a caller passing "cs"
            ' gets nothing written. This branch uses the same keys and order as the other two.
            Case "cz"
                ' The values here and in the German branch contain diacritics and umlauts. The
                ' source file must stay in an encoding the compiler reads correctly, otherwise the
                ' stored texts change without any compile error.
                w.AddResource("CheckAll_ToolStripMenuItem.Text", "Označit vše")
                ' The Check keys and the Mark keys both take forms of označit here.
                ' CheckAll_ToolStripMenuItem.Text and MenuItem_MarkAll.Header hold the same value,
                ' Označit vše, just as both hold one value in German.
                w.AddResource("UncheckAll_ToolStripMenuItem.Text", "Odznačit vše")
                w.AddResource("CheckSelected_ToolStripMenuItem.Text", "Označit vybrané")
                w.AddResource("UncheckSelected_ToolStripMenuItem.Text", "Odznačit vybrané")
                w.AddResource("CheckOnlyAlignmentFeatures_ToolStripMenuItem.Text", "Označit pouze vyrovnání")
                w.AddResource("CheckAllExecptTheAlignmentFeatuers_ToolStripMenuItem.Text", "Označit vše, kromě vyrovnání")

                w.AddResource("MenuItem_MarkSet.Header", "Označit sadu")
                w.AddResource("MenuItem_UnmarkSet.Header", "Odznačit sadu")
                w.AddResource("MenuItem_UseSetForAlignment.Header", "Použít sadu prov vyrovnání")

                w.AddResource("MenuItem_ExpandAll.Header", "Rozbalit vše")
                w.AddResource("MenuItem_CollapseAll.Header", "Sbalit vše")

                w.AddResource("MenuItem_Optical.Header", "Optické")
                w.AddResource("MenuItem_Tactile.Header", "Dotykové")

                w.AddResource("MenuItem_MarkAll.Header", "Označit vše")
                w.AddResource("MenuItem_Mark.Header", "Označit")
                w.AddResource("MenuItem_UnmarkAll.Header", "Odznačit vše")
                ' MenuItem_MarkSelected stores Označ vybrané, while CheckSelected above stores
                ' Označit vybrané. The keys are independent, so each wording is kept exactly as
                ' written.
                w.AddResource("MenuItem_MarkSelected.Header", "Označ vybrané")
                w.AddResource("MenuItem_UnmarkSelected.Header", "Odznač vybrané")
                w.AddResource("MenuItem_GroupSelected.Header", "Seskupit vybrané do sady")
                w.AddResource("MenuItem_MarkCurrentGroup.Header", "Označit skupinu")
                w.AddResource("MenuItem_UnmarkCurrentGroup.Header", "Odznačit skupinu")
                w.AddResource("UseGroup_Header.Header", "Použít skupinu")
                w.AddResource("MarkCurrentGroupExclusive.Header", "Jen označená skupina")
                w.AddResource("MenuItem_SelectMarked.Header", "Vybrat označené")
                w.AddResource("MenuItem_UseMarked.Header", "Použít označené")

                w.AddResource("MenuItem_ForAlignment.Header", "Pro vyrovnání")
                w.AddResource("MenuItem_ForFixturingPoints.Header", "Pro nastavovací body")
                ' MenuItem_Entferne stays the key in the Czech file too, and Vymazat z měřicího
                ' programu is the value stored under it.
                w.AddResource("MenuItem_Entferne.Header", "Vymazat z měřicího programu")

                w.AddResource("MenuItem_UseMarkedForAlignment.Header", "Použít označené pro vyrovnání")

                w.AddResource("MenuItem_MarkByColor.Header", "Označit podle barvy")

                w.AddResource("MenuItem_UpdateCandidates.Header", "Prvky pro aktualizaci")
                w.AddResource("MenuItem_ConvertionCandidates.Header", "Prvky pro konverzi")
                w.AddResource("MenuItem_DeletionCandidates.Header", "Prvky pro vymazání")
                w.AddResource("MenuItem_AdditionCandidates.Header", "Prvky pro přidání")
                w.AddResource("MenuItem_EqualCandidates.Header", "Prvky bez změny")

                w.AddResource("MenuItem_VectorPoints.Header", "Vektorové body")

                w.AddResource("MenuItem_FlipSelected.Header", "Převrátit vybrané")
                w.AddResource("MenuItem_UnflipSelected.Header", "Obrátit zpět na výběr")

                w.AddResource("MenuItem_StandartPart.Header", "Přiřadit standardní díl")

                w.AddResource("MenuItem_MarkByType.Header", "Označit podle typu")
                ' MarkByType and MarkAllMarkedTKFeatures are adjacent here, as in the German
                ' branch.
                w.AddResource("MenuItem_MarkAllMarkedTKFeatures.Header", "Označit všechny označené prvky TK")

                ' Vyp and Zap are the Czech Off and On. They are also the values stored under
                ' FzStrukturKz_Off and FzStrukturKz_On further down.
                w.AddResource("MenuItem_AusCM_Header.Header", "Správa změn Vyp")
                w.AddResource("MenuItem_EinCM_Header.Header", "Správa změn Zap")

                w.AddResource("MenuItem_UpdateXYZOn.Header", "Správa změn XYZ Zap")
                w.AddResource("MenuItem_UpdateXYZOff.Header", "Správa změn XYZ Vyp")

                w.AddResource("UseMarkedIndexOrder.Header", "Použijte indexové pořadí označených prvků")

                w.AddResource("VerifyMarkedFeatures.Header", "Ověřit označené prvky")
                w.AddResource("VerifySelectedFeatures.Header", "Verify selected features")
                w.AddResource("ReplaceMarkedFeatures.Header", "Nahrazuje označené prvky")

                w.AddResource("MenuItem_Labels.Header", "Štítky")
                w.AddResource("MenuItem_DeleteStructurLabels.Header", "Vymazat štítek struktury")

                w.AddResource("MenuItem_Workplane.Header", "Pracovní rovina")
                w.AddResource("MenuItem_AddWorkplane.Header", "Přidejte pracovní roviny")

                w.AddResource("MenuItem_Groups.Header", "Skupiny")
                w.AddResource("MenuItem_AddGroups.Header", "Přidat skupiny")
                w.AddResource("MenuItem_DeleteGroups.Header", "Vymazat skupiny")
                w.AddResource("MenuItem_ExpandGroups.Header", "Rozbalit skupiny")
                w.AddResource("MenuItem_CollapseGroups.Header", "Sbalit skupiny")

                w.AddResource("MenuItem_Comments.Header", "Komenáře")
                w.AddResource("MenuItem_MessprogrammAnzeigen.Header", "Show measurement routine")
                w.AddResource("MenuItem_CommentsFullDisplayON.Header", "Zobrazit celou obrazovku Zap")
                w.AddResource("MenuItem_CommentsFullDisplayOff.Header", "Zobrazit celou obrazovku Vyp")

                w.AddResource("CreateMeasurementRoutineWithSectionCutPlanes.Header", "Vytvořte rutinu měření s rovinami řezu")

                w.AddResource("MenuItem_CreateNewStandardPart.Header", "Přiřadit nový standardní díl")
                w.AddResource("MenuItem_AssignExistingStandardPart.Header", "Přiřadit existující standardní díl")
                w.AddResource("MenuItem_SwapSymmetry.Header", "Prohodit symetrii")

                ' Soubor is the value of both MenuItem_File.Header and GridViewColumn_File.Header.
                ' It also starts the settings values Soubor IPD, Soubor Probe and Soubor
                ' standardní díl.
                w.AddResource("MenuItem_File.Header", "Soubor")
                w.AddResource("MenuItem_Beenden.Header", "Konec")

                ' MenuItem_ReadPP.Header and MenuItem_ReadPP.ToolTip hold the same Czech value,
                ' Číst měřící program, while the German and English branches word them
                ' differently. Both keys are written either way.
                w.AddResource("MenuItem_ReadPP.Header", "Číst měřící program")
                w.AddResource("MenuItem_Dispatcher.Header", "Odesílatel")
                w.AddResource("MenuItem_ImportFUM.Header", "Import FUM")
                w.AddResource("MenuItem_ImportFunktionsmasskatalog.Header", "Import katalogu funkčních rozměrů")
                w.AddResource("MenuItem_ImportXYZFile.Header", "Import XYZ")

                w.AddResource("MenuItem_CompareFiles.Header", "Porovnání plánů zkoušek")
                w.AddResource("MenuItem_CompareTwoExternalFiles.Header", "Dva externí")
                w.AddResource("MenuItem_CompareExternalWithInternalFiles.Header", "Interní s externí")
                w.AddResource("MenuItem_Internal.Header", "Vnitřně")

                w.AddResource("MenuItem_ImportBFCFile.Header", "Import BFC")
                w.AddResource("MenuItem_OpenFile.Header", "Otevřít soubor")
                w.AddResource("MenuItem_OpenFileFolder.Header", "Otevřít složku")

                w.AddResource("MenuItem_ImportCSV.Header", "Import CSV")
                w.AddResource("MenuItem_ImportIppDmsDialog.Header", "Import I++DMS")
                w.AddResource("MenuItem_ImportRecent.Header", "Repeat recent Import")
                w.AddResource("MenuItem_ImportINS.Header", "Import INS")
                w.AddResource("MenuItem_ImportEBM.Header", "Import EBM")
                w.AddResource("MenuItem_ImportCSVFileFromComment.Header", "Importovat vložený soubor CSV")
                w.AddResource("MenuItem_ImportIppDMSFileFromComment.Header", "Importovat vložený soubor I++DMS")
                w.AddResource("MenuItem_AddLeftFeatures.Header", "Přidat levé prvky")

                ' The blank line before MenuItem_CSV.Header is only layout. The call sequence, and
                ' therefore the key order, matches the other branches.
                w.AddResource("MenuItem_CSV.Header", "CSV")

                w.AddResource("MenuItem_ImportCSV.ToolTip", "Import souborů CSV")
                w.AddResource("MenuItem_ImportIppDms.ToolTip", "Import souborů I++DMS")
                w.AddResource("MenuItem_ImportRecent.ToolTip", "Repeat the last import")
                w.AddResource("MenuItem_ImportImbedded.ToolTip", "Importovat z vložených souborů")
                w.AddResource("MenuItem_ImportINS.ToolTip", "Import souborů INS")
                w.AddResource("MenuItem_ImportEMB.ToolTip", "Import souborů EBM")
                w.AddResource("MenuItem_ImportCSVFileFromComment.ToolTip", "Import vloženého souboru CSV z měřícího programu")
                w.AddResource("MenuItem_AddLeftFeatures.ToolTip", "Vytvořit soubor, který obsahuje také levé prvky CSV")

                w.AddResource("MenuItem_CompareTwoCSVFiles.Header", "Porovnat soubory CSV")
                w.AddResource("MenuItem_CompareTwoCSVFiles.ToolTip", "Porovnat 2 soubory CSV")

                w.AddResource("MenuItem_ReadPP.ToolTip", "Číst měřící program")

                w.AddResource("MenuItem_DispatcherEinrichten.ToolTip", "Nastavit odesílatele PC-DMIS")

                w.AddResource("MenuItem_ImportFUM.ToolTip", "Import souborů s funkčními rozměry")
                w.AddResource("MenuItem_ImportFunktionsmasskatalog.ToolTip", "Import katalogu s funkčními rozměry")

                w.AddResource("Button_F9.ToolTip", "Poklepejte dvakrát na příkaz funkční katalog rozměrů" & ControlChars.CrLf &
                              "v okně pro úpravy PC-DMIS")

                ' Button_Drucken.ToolTip follows the two-line Button_F9 tooltip here, as in the
                ' other branches. Its value, Tisk, is a single line.
                w.AddResource("Button_Drucken.ToolTip", "Tisk")

                ' As in the other branches, CrLf makes this tooltip two lines. Keep the break in
                ' the same place so the tooltip has the same shape in every language.
                w.AddResource("DataGridCell_PosNr.ToolTip", "Dvakrát klikněte pro skok do katalogu funkčních rozměrů" & ControlChars.CrLf &
                              "do snímku s obsahem funkčních rozměrů")

                w.AddResource("Schreibe_Funktionsmasse.ToolTip", "Zapsat funkční rozměry")
                w.AddResource("Verify_Funktionsmasse.ToolTip", "Ověřit funkční rozměry")

                w.AddResource("Filter_Fahrzeugstrukturkennzeichen.ToolTip", "Filtr funkčních rozměrů podle indikátoru struktury jízdy")
                w.AddResource("Filter_GruppiereFunktionsmasseMTA.ToolTip", "Seskupit funkční rozměry MTA")
                w.AddResource("Filter_FeatureAndOperationsInExecutionOrder.ToolTip", "Seskupit prvky")

                w.AddResource("ToggleButton_Level4Schalter.ToolTip", "Přepínač úrovně 4")

                w.AddResource("ToggleButton_BitOnLayerFilter.ToolTip", "Přepnutím zobrazíte bity na filtru vrstev")
                w.AddResource("ComboBox_SelectBitOnLayerFilter.ToolTip", "Vyberte bit na vrstvovém filtru")

                w.AddResource("ToggleButton_ChangeFeaturesSchalter.ToolTip", "Přepínač změny prvku")
                w.AddResource("ToggleButton_RunoutPointIsZero.ToolTip", "Toggle to show the ESF where the runout point was computed")

                w.AddResource("ToggleButton_CenterlineSchalter.ToolTip", "Přepínač středové čáry")

                w.AddResource("Filter_FeatureAndOperationByLevel.ToolTip", "Filtrování podle úrovně")

                w.AddResource("Filter_ChangeFeaturesAll.ToolTip", "Filtrování podle všech změn prvků")
                w.AddResource("Filter_ChangeFeaturesXYZ.ToolTip", "Filtrovat podle změn prvků se změnou na nominální hodnoty")
                w.AddResource("Filter_ChangeFeaturesNoXYZ.ToolTip", "Filtrovat podle změn prvků bez změny na nominální hodnoty")
                w.AddResource("Filter_ChangeFeaturesMissingFidesLine.ToolTip", "Filtrovat podle změn u prvků, kde chybí čára fides line")
                w.AddResource("Filter_ToleranceChangeDetected.ToolTip", "Filtrovat podle změn u prvků se změnou tolerance")
                w.AddResource("Filter_KFieldChangeDetected.ToolTip", "Filtrovat podle změn prvků se změnou na K-polích")
                w.AddResource("Filter_ReportVectorChangeDetected.ToolTip", "Filtrovat podle změn prvků se změnou ve vektoru zprávy")

                ' The five mapping tooltips come in the same order as in the German and English
                ' branches: NotMapped first, then single and multiple coordinate, then single and
                ' multiple feature name.
                w.AddResource("Mappen_NotMapped.ToolTip", "Nemapováno")
                w.AddResource("Mappen_ByUniqueKoordinate.ToolTip", "Mapováno jednou souřadnicí")
                w.AddResource("Mappen_ByMultipleKoordinate.ToolTip", "Mapováno více souřadnicemi")
                w.AddResource("Mappen_ByUniquePointID.ToolTip", "Mapováno podle názvu jednoho prvku")
                w.AddResource("Mappen_ByMultiplePointID.ToolTip", "Mapováno více názvy prvků")

                w.AddResource("FeatureIsIncompletelyDefined.ToolTip", "Prvek není plně definován")
                w.AddResource("FeatureIsAlreadyPresentPartially.ToolTip", "Část prvku již existuje")
                w.AddResource("IsNormteilMissing.ToolTip", "Definovaná standardní část neexistuje")
                w.AddResource("TheAssignedNormteilTypIsNotSupported.ToolTip", "Přiřazený standardní díl není podporován")
                w.AddResource("FeatureIsNotSupported.ToolTip", "Tento typ funkce není podporován")

                w.AddResource("AlignmentIsPresentPartially.ToolTip", "Alignment is already present partially")
                w.AddResource("AlignmentIsPresent.ToolTip", "Alignment is already present")

                w.AddResource("VektorPointAlignmentIsPresent.ToolTip", "Vector point alignment is already present")

                w.AddResource("WriteFeature.ToolTip", "Napište prvek")
                w.AddResource("WriteFeatureFlipped.ToolTip", "Prvek zápisu převrácen")

                w.AddResource("WriteVectorPoint.ToolTip", "Napište vektorový bod")
                w.AddResource("WriteVectorPointFlipped.ToolTip", "Napište vektorový bod převrácený")

                w.AddResource("RunCollisionDetectionOnFeatureBlock.ToolTip", "Run collision detection on feature block")
                w.AddResource("RunCollisionDetectionOnPartialFeatureBlock.ToolTip", "Run collision detection on partial feature block")
                w.AddResource("DeleteFeatureBlock.ToolTip", "Delete feature block")
                w.AddResource("DeletePartialFeatureBlock.ToolTip", "Delete partial feature block")
                w.AddResource("SelectFeatureBlock.ToolTip", "Select feature block")
                w.AddResource("SelectPartialFeatureBlock.ToolTip", "Select partial feature block")

                w.AddResource("DeleteAlignmentBlock.ToolTip", "Delete block with alignment")
                w.AddResource("DeletePartialAlignmentBlock.ToolTip", "Delete block with partial alignment")
                w.AddResource("DeleteVectorPointAlignmentBlock.ToolTip", "Delete block with PO vektor point alignment")
                w.AddResource("SelectAlignmentBlock.ToolTip", "Select block with alignment")
                w.AddResource("SelectPartialAlignmentBlock.ToolTip", "Select block with partial alignment")
                w.AddResource("SelectVectorPointAlignmentBlock.ToolTip", "Select block with PO vector point alignment")

                w.AddResource("Sortieren.ToolTip", "Třídění")
                w.AddResource("Filtern.ToolTip", "Filtrování")

                w.AddResource("Select_Language.ToolTip", "Vybrat jazyk")

                w.AddResource("MenuItem_View.Header", "Zobrazení")

                w.AddResource("MenuItem_SaveCMStatus.Header", "Uložit stav změny")

                w.AddResource("MenuItem_Settings.Header", "Nastavení")
                w.AddResource("MenuItem_IPDFile.Header", "Soubor IPD")
                w.AddResource("MenuItem_ProbeFile.Header", "Soubor Probe")
                w.AddResource("MenuItem_StandardpartFile.Header", "Soubor standardní díl")

                w.AddResource("GridViewColumn_File.Header", "Soubor")
                w.AddResource("GridViewColumn_VWMP.Header", "Měřící principy")
                w.AddResource("GridViewColumn_Set.Header", "Sada")

                w.AddResource("Label_Pitch.Content", "Stoupání")

                w.AddResource("Verify_SelectedFunktionsmasse.Header", "Ověřit vybrané")
                w.AddResource("Verify_MarkedFunktionsmasse.Header", "Ověřit označené")
                w.AddResource("ToggleFunktionsmassArt.Header", "Přepnout funkční opatření")

                w.AddResource("FzStrukturKz_On", "Zap")
                w.AddResource("FzStrukturKz_Off", "Vyp")

                ' Filter_Typ gets Typ in both the German and Czech branches. It is the same
                ' string, written under one key into two different language files.
                w.AddResource("Filter_Typ", "Typ")

                ' These four entries must exist in every branch under the same keys. This keeps
                ' the language menu complete in whichever language file is loaded.
                w.AddResource("MenuItem_Language.Header", "Jazyk")
                w.AddResource("MenuItem_German.Header", "Nĕmčina")
                w.AddResource("MenuItem_English.Header", "Angličtina")
                w.AddResource("MenuItem_Czech.Header", "Český")

                ' These two tooltips are the last calls in the Czech branch, as in the others. End
                ' Select follows, and the method returns with w still open for the caller.
                w.AddResource("MeasurementRoutineHasChanges.ToolTip", "Měřicí program má změny")
                w.AddResource("MeasurementRoutineWithoutChanges.ToolTip", "Program měření beze změn")
        End Select

    End Sub

End Class
End Namespace
